' Declares the designer-managed side of a correction form built on 情報修正_Basis: its controls, the
' cleanup of its component container, and the private state that the rest of the partial class
' works from. That state covers the public voter row and constituency master, fixed button texts
' and era-based date formats, and a set of key fields that identify the record being corrected.
' Option Compare Text makes string comparisons with = and Like in this file case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On
Option Infer Off

Imports Mirenia.SystemClass
Imports Mirenia.SystemControlBasis
Imports System.ComponentModel
Imports System.Collections.Generic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class 情報修正_投票情報修正
    Inherits Mirenia.情報修正_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit Dispose call, where disposing is
        ' True. On the finalizer path, other managed objects may already have been collected. The
        ' field also stays Nothing when the designer added no components, which the IsNot check
        ' covers.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both the explicit and the finalizer path, so that 情報修正_Basis and
        ' the underlying form release their own handles.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PnlElectionList As CustomPanel
    Friend WithEvents LblExeDayIDPicture As System.Windows.Forms.Label
    Friend WithEvents LblSexCodePicture As System.Windows.Forms.Label
    Friend WithEvents LblLineNumPicture As System.Windows.Forms.Label
    Friend WithEvents LblPageNumPicture As System.Windows.Forms.Label
    Friend WithEvents LblPollsCodePicture As System.Windows.Forms.Label
    Friend WithEvents LblBookNumPicture As System.Windows.Forms.Label
    Friend WithEvents TxtBirthday As ControlBasisTextboxDate
    Friend WithEvents TxtNameKana As ControlBasisTextbox
    ''' <summary>
    ''' The three grid columns are declared WithEvents, so handlers in the partial class can attach
    ''' to them with Handles clauses.
    ''' </summary>
    Friend WithEvents colSelect As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEnabled As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colElection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CmbCopy As Mirenia.ControlBasisCombobox
    Friend WithEvents PnlCopy As Mirenia.CustomPanel
    Friend WithEvents LblCopy As System.Windows.Forms.Label

#Region "プロパティ"

    ''' <summary>有権者情報を保持する</summary>
    ''' <remarks></remarks>
    Public VoteInfo As DataRow
    ''' <summary>実行区分マスタ</summary>
    ''' <remarks></remarks>
    Public MstConstituency As Constituency

#End Region

#Region "定数宣言"

    ''' <summary>機能ボタン「戻る」のボタンテキスト</summary>
    ''' <remarks></remarks>
    Private Const RETURN_BUTTON_TEXT_FIX As String = "戻る"
    ''' <summary>機能ボタン「閉じる」のボタンテキスト</summary>
    ''' <remarks></remarks>
    Private Const RETURN_BUTTON_TEXT_SEARCH As String = "閉じる"

    ''' <summary>個人ボーダー枠番組想定色</summary>
    ''' <remarks></remarks>
    Private PERSONAL_BORDER_COLOR As System.Drawing.Color
    ''' <summary>個人ボーダー枠番組想定幅</summary>
    ''' <remarks></remarks>
    Private PERSONAL_BORDER_WIDTH As Integer
    ''' <summary>個人ラベル想定色</summary>
    ''' <remarks></remarks>
    Private PERSONAL_LABEL_COLOR As System.Drawing.Color

    ''' <summary>執行日項目ラベル選択中の表示形式</summary>
    ''' <remarks></remarks>
    Private Const SELECT_FORMAT As String = "gyy/MM/dd執行"
    ''' <summary>執行日項目ラベル選択中の表示形式（元号）</summary>
    ''' <remarks></remarks>
    Private Const SELECT_FORMAT_ERA As EraNameTextKind = EraNameTextKind.ONE_CHAR
    ''' <summary>執行日項目ラベル確定後の表示形式</summary>
    ''' <remarks></remarks>
    Private Const SETTLED_FORMAT As String = "gy年M月d日 HH:mm:ss.fff"
    ''' <summary>執行日項目ラベル確定後の表示形式（元号）</summary>
    ''' <remarks></remarks>
    Private Const SETTLED_FORMAT_ERA As EraNameTextKind = EraNameTextKind.NORMAL

#End Region


    '**************************************************
    '* Macro Name   : mKeyPersonNumber
    '* Description  : キー項目の個人番号
    '***************************************************
    Private mKeyPersonNumber As Long

    ''' <summary>
    ''' The list kind, execution day and election ID keys hold plain values. A Date left unassigned
    ''' is DateTime.MinValue, and the String is Nothing. The keys that follow hold references to
    ''' text box controls, so reading them gives the control's current contents rather than a copy.
    ''' </summary>
    Private mKeyListKindCode As String   'リスト種別コード
    Private mKeyExecuteDay As Date       '執行日
    Private mKeyElectionID As Integer    '選挙ID
    Private mKeyPollsCode As ControlBasisTextbox '投票所コード
    Private mKeyBookNum As ControlBasisTextbox   '冊番号
    Private mKeyPageNum As ControlBasisTextbox   'ページ番号
    Private mKeyLineNum As ControlBasisTextbox   '行番号
    Private mKeySexCode As ControlBasisTextbox    '性別コード
    Private mKeyExeDayID As ControlBasisTextbox   '執行日ID
    Private mKeyBarCode As ControlBasisTextbox    'バーコード
    Private mKeyNameKana As ControlBasisTextbox   'フリガナ
    Private mKeyBirthday As ControlBasisTextboxDate '生年月日

    '項目ごと
    '個人情報
    '自動表示項目

    Private mExeDateIDMaster As DataTable '执行日IDマスタ
    ''' <summary>
    ''' This is held as a DialogResult rather than a Boolean, and it is DialogResult.None until it
    ''' is assigned.
    ''' </summary>
    Private mUpdated As System.Windows.Forms.DialogResult   'データを更新したかどうか

    '個人の存否確定の実行フラグ
    Private mIsPersonFix As Boolean

#Region "集計チェック機能追加のため"
    '投票の有無

#End Region

#Region "削除チェック機能追加のため"
#End Region


    Private mTxtLastNum As ControlBasisTextbox
    ''' <summary>
    ''' Because this is an untyped ArrayList, Option Strict On requires an explicit cast on each
    ''' element that is read back.
    ''' </summary>
    Private mTxtLastArray As ArrayList
    ''' <summary>
    ''' Like mExeDateIDMaster, this table stays Nothing until something in the class assigns it.
    ''' </summary>
    Private _mstDisableVote As DataTable


End Class
