' Declares the public result fields, constants, form-level state and disposal for the 施設一覧 form,
' which derives from FormBasis. Option Compare Text makes plain string comparisons in this file
' ignore case.
Option Compare Text

Imports System.Drawing.SystemIcons
Imports ex = ExcelCreator.XlsxCreator
Imports Microsoft.Office.Interop
Imports Mirenia.DB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class 施設一覧

    Inherits FormBasis

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public, so code outside the class can read or set these fields directly.
    ''' </summary>
    Public ResultCode As String
    Public ResultName As String
    Public HomeData() As String

#Region "定数定義"

    Private Const CODE_受付区分_不在施設 As String = "12"
    Private Const CODE_施設区分_国外団体 As String = "9"

#End Region

#Region "フォームスコープ変数定義"

    ''' <summary>使用可能フラグ</summary>
    Dim mEnabled As Boolean

    ''' <summary>押下されたボタン</summary>
    Dim mResult As DialogResult

    ''' <summary>一覧種別</summary>
    Dim mTarget As TargetKind

    ''' <summary>基準年月日</summary>
    Dim mExeDay As Date

    ''' <summary>選択可能フラグ</summary>
    Dim mf_All As Boolean


    Private DistrictIndex As Integer
    Private FacilitiesIndex As Integer

    Private mMstHome As DataTable


    ''' <summary>施設マスタ 分類</summary>
    Private Const CID_MST_HOME_CLS As String = "07"
    ''' <summary>施設マスタ ID</summary>
    Private Const CID_MST_HOME_DEV As String = "16" ' デバッグ用


    Private Const HONORIFIC_SAMA As String = "様"
    Private Const HONORIFIC_DONO As String = "殿"
    Private Const HONORIFIC_ONCHU As String = "御中"

    ''' <summary>
    ''' Each code shares its suffix with one honorific string above: 0 with 様, 1 with 殿, 2 with 御中.
    ''' </summary>
    Private Const HONORIFIC_SAMA_CD As Integer = 0
    Private Const HONORIFIC_DONO_CD As Integer = 1
    Private Const HONORIFIC_ONCHU_CD As Integer = 2

    Private mHonorificMaster As DataTable

#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose call, and only when the container
        ' exists. The base Dispose still runs in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
