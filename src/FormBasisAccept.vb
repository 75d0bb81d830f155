' Declares the fields, constants and disposal logic of a voter-acceptance form derived from
' FormBasisAcceptBase. These include designer-created timers, grid columns and a checkbox, and
' public key fields that identify a voter and an execution day. It also holds cached voter and
' ticket data, and constants for vote-method codes, window size, key captions and search-button
' texts. Dispose releases the designer component container before the base class disposes the
' form. Option Compare Text makes string comparisons and Like in this file ignore case.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

#Region " Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call (disposing True); on
        ' the finalizer path they are skipped because they may already have been collected.
        If disposing Then
            ' The container stays Nothing when no component needing it was created, so this check
            ' avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This runs whether or not disposing is True, so the base form always gets to release its
        ' own resources and window handle.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these timers' Tick events through Handles clauses; both are
    ''' Nothing until an instance is assigned.
    ''' </summary>
    Friend WithEvents TimAcceptBlink As System.Windows.Forms.Timer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' colSelect is the only checkbox column among these grid columns; the rest hold text.
    ''' </summary>
    Friend WithEvents colSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colEnabled As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選挙ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colElection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAccerptKind As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAcceptDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeliveryDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPlace As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colElectionGrounds As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colElectionWay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWitness1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWitness2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeputy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeputyName1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeputyName2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chk公証住所 As System.Windows.Forms.CheckBox
#End Region


    Public JGyo As String

    '--- 選挙人コード（ステート）
    Public KeyPersonNumber As Long

    '--- 選挙人名簿抄本区分コード（ステート）
    Public KeyListKindCode As String

    '--- 当日投票・期日前投票を特定する為に入場券受付日付をキーとする
    '--- 期日前投票（1票目）
    '--- 当日投票（1票目）
    '--- 当日投票（2票目）
    Public KeyExecuteDay As DateTime

    '--- 選挙人１票ごとの確定する為に投票選挙I.D.をキーとする（禁止区分付与投票用）

    '--------------------------------------------------------
    '   グローバル変数定義
    '--------------------------------------------------------
    Public AcceptElectionID As ArrayList

    '--- 1票目　投票理由（電話、連記）
    Public VoteReason As String

    '--- 1票目　投票方法（一般、点字、代理）
    Public VoteWay As String

#Region "[定数］（投票方法）"
    '--- 一般
    Protected Const CODE_投票方法_一般 As String = "1"
    ''' <summary>
    ''' The vote-method codes are single-digit strings, so the case-insensitive comparison mode has
    ''' no effect on matching them.
    ''' </summary>
    Protected Const CODE_投票方法_点字 As String = "2"
    Protected Const CODE_投票方法_代理 As String = "3"
#End Region

#Region "[定数］（清掃条件削除後に検索を行った場合のメニューの検索リンクの表記区分）"
    ''' <summary>
    ''' メニュー上で発行可能選挙検索のリンクにカーソルをあてた時の表示情報区分です。
    ''' </summary>
    Private Const IS_CURRENT_SEARCH_COND As Boolean = True
#End Region

#Region "[定数] フォームの状態区分"
    ''' <summary>
    ''' Client area size in pixels: 900 wide by 650 high.
    ''' </summary>
    Private Const CLIANT_WIDTH As Integer = 900
    Private Const CLIANT_HEIGHT As Integer = 650
#End Region

#Region "[定数] （ファンクションボタンの表示区分）"
    ''' <summary>
    ''' Captions for function keys; F12 reads "終了".
    ''' </summary>
    Private Const FUNCTION_TEXT_F12 As String = "終了"
    Private Const FUNCTION_TEXT_TRK As String = "投票履歴"
#End Region

#Region "[定数] （検索処理後の検索ボタンを区分）"
    ''' <summary>
    ''' 通常の検索状態を表示する検索ボタンの区分です。（ローカルで使用）
    ''' </summary>
    Private Const SEARCH_TEXT_NORMAL As String = "検索"
    ''' <summary>
    ''' 検索条件を修正する為に検索を行った場合の状態を表示する検索ボタンの区分です。（ローカルで使用）
    ''' </summary>
    Private Const SEARCH_TEXT_CONTROL As String = "再検索"
#End Region

#Region "[定数] （検索処理後の検索ボタンを区分）"
    ''' <summary>
    ''' 通常の検索状態を表示する検索ボタンの区分です。（ローカルで使用）
    ''' </summary>
    Private SEARCH_FONT_NORMAL As Font
    ''' <summary>
    ''' 検索条件を修正する為に検索を行った場合の状態を表示する検索ボタンの区分です。（ローカルで使用）
    ''' </summary>
    Private SEARCH_FONT_CONTROL As Font
    ''' <summary>
    ''' Fonts cannot be Const, so these are plain fields that stay Nothing until a Font object is
    ''' assigned at run time.
    ''' </summary>
    Private SEARCH_FOCUSFONT_NORMAL As Font
    Private SEARCH_FOCUSFONT_CONTROL As Font
#End Region

    ' 印刷処理の待ち時間
    Private Const PRINT_SLEEP As Integer = 1000                                 ' 印刷処理の待ち時間

    ''' <summary>
    ''' One voter is held as a single DataRow, while related data is held as whole tables.
    ''' </summary>
    Protected DataVoter As DataRow
    Protected DataChanges As DataTable
    Protected DataTicket As DataTable
    Protected DataVoteInfo As DataTable
    Protected VoterFamilyCode As Long
    Protected VoterState As InfoVoterState
    ''' <summary>
    ''' The array is Nothing until it is sized, so code must check it before reading its length.
    ''' </summary>
    Protected ElectionState() As InfoElectionState
    Protected VoterFamilyBarCode As String

    Protected CANCEL_ENABLED_投票状態() As String

    '--- 検索条件(検索項目の制約)

    '--- ログトレースファイル出力フラグ


    Protected CtlPreAcceptFocus As Control

    ''' <summary>
    ''' The date textbox field starts as Nothing, like every control field here that is not created
    ''' by the designer.
    ''' </summary>
    Protected TxtAcceptCheckDay As ControlBasisTextboxDate

#Region "[変数]（このフォームの用途を表すフラグ）"
    ''' <summary>
    ''' A Boolean field defaults to False, so the form does not act as acceptance until this is set.
    ''' </summary>
    Protected IsAccept As Boolean

#End Region

    Protected IsHasEnabledElection As Boolean

#Region "[定数] （選挙人の状態区分）"


#End Region

    ''' <summary>
    ''' These defaults mirror the types of the public Key fields: a Long, a String and a DateTime.
    ''' </summary>
    Private mDefaultKeyPersonNumber As Long
    Private mDefaultKeyListKindCode As String
    Private mDefaultKeyExecuteDay As DateTime


    Private mTxtBarcode As ControlBasisTextbox
    Private mTopTxtBarcode As ControlBasisTextbox
    Private mTxtListNumberEnd As ControlBasisTextbox
    Private mLblMemo1 As Label
    Private mLblMemo2 As Label

    ''' <summary>
    ''' The counter starts at 0 and the time at DateTime.MinValue until they are assigned.
    ''' </summary>
    Private mAcceptButtonKeyCount As Integer
    Private mAcceptButtonKeyTime As DateTime

    ''' <summary>選挙人検索の一時保存条件(WhereSQL)</summary>
    Private mCurrentSearchCondSqlWhere As String
    ''' <summary>選挙人検索の一時保存条件（OrderSQL)</summary>
    Private mCurrentSearchCondSqlOrder As String
    ''' <summary>ツールヒント</summary>
    Private mToolTipEx As ToolTipEx

#Region "変数：クローズ時のプロセス関連"

    ''' <summary>
    ''' Both flags start False.
    ''' </summary>
    Private mSavedLocalVoterInfo As Boolean
    Private mChangePrintLabelEnable As Boolean


#End Region


    ''' <summary>投票所番号表示をしないときの「管内名」表示幅（文字数）</summary>
    Private mDefaultPollsNameWidth As Integer
    ''' <summary>受付情報バー開始位置</summary>
    Private mDefaultStateBarLeft As Integer
    ''' <summary>受付情報バー終了位置</summary>
    Private mDefaultStateBarRight As Integer

    ''' <summary>
    ''' The guidance texts are public constants, so other classes can read them without an instance
    ''' of the form.
    ''' </summary>
    Public Const m_GuideAuto As String = "交付機と接続中です。投票用紙を発行出来ます。"
    Public Const m_GuideBusy As String = "用紙取り出し待ち、または本体処理中です。しばらくお待ち下さい。"
    Public Const m_ErrGuide1 As String = "交付機に接続できません。"
    Public m_Status As clsBa7nIf.T_STATUS
    Public m_Action As clsBa7nIf.T_ACTION
    Public m_WaitDeliver As Boolean
    ''' <summary>
    ''' This timer is declared without WithEvents, so a Handles clause cannot bind to it; its Tick
    ''' handler must be attached with AddHandler.
    ''' </summary>
    Public m_WiatBusyTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' This Integer starts at 0.
    ''' </summary>
    Public m_ErrGuideTimer As Integer

    ''' <summary>
    ''' Because comparisons ignore case in this file, a value "z" compares equal to
    ''' VoteReasonEx_NotSelected.
    ''' </summary>
    Protected Const VoteReasonEx_No4 As String = "4"
    Protected Const VoteReasonEx_No5 As String = "5"
    Protected Const VoteReasonEx_NotSelected As String = "Z"
    Protected Const VoteReasonEx_NotRequired As String = ""

End Class
