' Declares the designer-managed half of a partial form class that derives from
' Mirenia.マスタ登録_Basis. It holds the disposal override, the grid columns, labels, text box and
' buttons exposed WithEvents, and the constants and private fields shared with the class's other
' partial declarations. Everything declared here is reachable from every part of the class, so
' renaming or removing a member means matching the code that uses it. Option Compare Text makes
' string comparisons with =, <> and Like in this file ignore case, following the system's text
' sort order.
Option Compare Text

Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class マスタ登録_選挙
    Inherits Mirenia.マスタ登録_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on explicit disposal (disposing True), because on
        ' the finalizer path they may already have been collected; components stays Nothing when
        ' the designer added no container-owned components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the inherited form's own cleanup is never skipped,
        ' and it comes after the container so those components are released first.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these columns through Handles clauses, and the numbered
    ''' names stay as the designer assigned them.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ずらしButton As ControlBasisButton
    Friend WithEvents Label_TxtBeforeDayE As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 執行日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選挙種別 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選挙正式名称 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選挙名称 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選挙略称 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 公示告示日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 在外交付開始日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 交付開始日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 交付終了日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 受理開始日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 期日前開始日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 登録基準日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 執行日満年齢 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 予備１ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 予備２ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 予備３ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 更新済 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ＣＤ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 執行選挙名 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選挙区分 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 投票期間 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label_ずらし As System.Windows.Forms.Label
    Friend WithEvents 更新Counttxt As ControlBasisTextbox
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents BtnToElection As ControlBasisButton

    ''' <summary>
    ''' 最大選挙数
    ''' </summary>
    Private Const COUNT_ELECTION_MAX As Integer = 99

    ''' <summary>
    ''' 新規作成時のダミーアイテムのテキスト
    ''' </summary>
    Private Const ADD_ITEM_TEXT As String = "（新規登録）"

    ''' <summary>
    ''' 新規作成時のダミーアイテムのID
    ''' </summary>
    Private Const ADD_ITEM_ID As Integer = Integer.MinValue

    ''' <summary>
    ''' 最終文書を選択の書式
    ''' </summary>
    Private Const SELECT_FORMAT As String = "gyy/MM/dd執行"

    ''' <summary>
    ''' 最終文書を選択する時の「元号」の表示種別
    ''' </summary>
    Private Const SELECT_FORMAT_ERA As EraNameTextKind = EraNameTextKind.ONE_CHAR

    ''' <summary>
    ''' These are format strings for Integer.ToString: "00" pads to at least two digits, so 5
    ''' becomes "05" while 123 stays "123".
    ''' </summary>
    Private Const PLACE_FORMAT_選挙種別 As String = "00"
    ''' <summary>
    ''' "0" writes at least one digit with no padding, so 0 gives "0" and 12 gives "12"; the 名簿区分
    ''' format on the next line follows the same rule.
    ''' </summary>
    Private Const PLACE_FORMAT_選挙区分 As String = "0"
    Private Const PLACE_FORMAT_名簿区分 As String = "0"
    Private Const DEFAULT_AGE As Integer = 18

    ''' <summary>
    ''' As instance fields these tables live as long as the form, so whatever fills them keeps its
    ''' contents between events until it is replaced.
    ''' </summary>
    Private mMst選挙種別 As DataTable '表示用
    Private mMst執行日ID As DataTable '表示用

    Private mEditData As ElectionData
    Private mEditData_ID As ElectionData

    ''' <summary>
    ''' A Boolean field starts as False, so the flag reads as not edited until code sets it.
    ''' </summary>
    Private 選挙区分flag As Boolean    '選挙区分を編集したかどうか

    Private mElectionSave_wTable As DataTable

End Class
