' Declares the designer part of a form class derived from Mirenia.ホスト連携_Basis: its disposal of
' designer components, plus private fields for colors, row height, batch pattern selection and an
' import record array.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.OleDb
Imports system.Text
Imports System.ComponentModel
Imports ExcelCreator.XlsxCreator

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ホスト連携_データ取込Basis
    Inherits Mirenia.ホスト連携_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on explicit disposal; when disposing is False, only
        ' the base class cleanup runs.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base class is disposed last, after its owned components.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' 取込用データテーブル

    ' 一覧エラー背景色
    Private エラー背景色 As Color

    Private 警告背景色 As Color

    ' 一覧背景色
    Private 正常背景色 As Color
    Private 選択背景色 As Color
    Private 一覧１行高さ As Integer

    Private mobjホスト連携管理 As Cホスト連携管理
    Private Const mc必須項目マーク As String = "○"
    Private mintMeTop As Integer
    Private mstrデフォルト設定項目 As String

    Private mstr選択バッチパターン番号 As String
    Private mint選択バッチパターンIndex As Integer

    Protected mint新規異動区分 As 新規異動区分enum

    ''' <summary>
    ''' The array is declared without bounds, so it stays Nothing until assigned.
    ''' </summary>
    Private mobj取込データ情報() As st取込データ情報


End Class
