' Declares the designer half of a partial Windows Forms class derived from Mirenia.上流連携_Basis: its
' child controls, one constant, the fields its methods share, and a constructor. Option Compare
' Text makes string comparisons with = and Like in this file ignore case and use text sort order.
' Each control is declared WithEvents, so methods with Handles clauses can attach to its events
' once InitializeComponent has created it.
Option Compare Text

Imports System.Data.OleDb
Imports DBAccess.DataBaseControl
Imports Mirenia.clsComFunc
Imports Mirenia.CommonConst
Imports Mirenia.CommonConst.DB_COMMON
Imports Mirenia.CommonConst.DB_MDBDATABASE
Imports Mirenia.CommonConst.FILE_DEF
Imports Mirenia.CommonConst.MSG_NO
Imports Mirenia.TeraFunctions
Imports System.Runtime.InteropServices
Imports ExcelCreator

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class 上流連携_当日用分割処理
    Inherits Mirenia.上流連携_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call passes disposing as True, and components stays Nothing
        ' when no component needed a container, so both checks are needed before releasing it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base dispose runs on both paths, so the inherited form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ExecuteDatePanel As System.Windows.Forms.Panel
    Friend WithEvents ExecuteDayLabel As System.Windows.Forms.Label
    Friend WithEvents OutputDBButton As Mirenia.ControlBasisButton
    Friend WithEvents CloseButton As Mirenia.ControlBasisButton
    Friend WithEvents ConditionExtractPanel As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents VoteSelectPanel As System.Windows.Forms.Panel
    Friend WithEvents ProglessPanel As System.Windows.Forms.Panel
    Friend WithEvents ProcessingLabel As System.Windows.Forms.Label
    Friend WithEvents ProcessingPGB As System.Windows.Forms.ProgressBar
    Friend WithEvents ConditionOutputPanel As System.Windows.Forms.Panel
    Friend WithEvents PrmDBDirLabel As System.Windows.Forms.Label
    Friend WithEvents PrmDBameLabel As System.Windows.Forms.Label
    Friend WithEvents PrmDBDirReferButton As Mirenia.ControlBasisButton
    Friend WithEvents PrmDBDirTextbox As Mirenia.ControlBasisTextbox
    Friend WithEvents SubDBCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConditionOutputLabel As System.Windows.Forms.Label
    Friend WithEvents SubDBNameTextbox As Mirenia.ControlBasisTextbox
    Friend WithEvents SubDBDirLabel As System.Windows.Forms.Label
    Friend WithEvents SubDBNameLabel As System.Windows.Forms.Label
    Friend WithEvents SubDBDirReferButton As Mirenia.ControlBasisButton
    Friend WithEvents SubDBDirTextbox As Mirenia.ControlBasisTextbox
    Friend WithEvents ReleaseAllButton As Mirenia.ControlBasisButton
    Friend WithEvents SelectAllButton As Mirenia.ControlBasisButton
    Friend WithEvents AllVoteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents VoteSelectLabel As System.Windows.Forms.Label
    Friend WithEvents SubDBPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanel As Mirenia.CustomPanel
    Friend WithEvents DetailPanel As Mirenia.CustomPanel
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents OptimizedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SpeedOutputDBButton As Mirenia.ControlBasisButton
    Friend WithEvents TableSelectLabel As System.Windows.Forms.Label
    Friend WithEvents chSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents col_Num As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_VoteName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_Count As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_Progress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblRevision As System.Windows.Forms.Label
    Friend WithEvents BtnImport As Mirenia.ControlBasisButton
    Friend WithEvents LblZipPass As System.Windows.Forms.Label
    Friend WithEvents TxtZipPass As Mirenia.ControlBasisTextbox

#Region "定数宣言"
    ''' <summary>
    ''' 選挙日区分（執行日選択 : EXD00)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CID_MST_EXECDAY As String = "EXD00"
#End Region

#Region "メンバー変数"
    'MDBデータベースへのアクセスオブジェクト

    Private mdbAdapter As OleDbDataAdapter = New OleDbDataAdapter()
    ''' <summary>
    ''' Both DataSets are created with the instance, so code can fill them without checking for
    ''' Nothing.
    ''' </summary>
    Private mdbDataSet As DataSet = New DataSet()
    Private mdbDataSet2 As DataSet = New DataSet()

    '本番MDB用データテーブル
    Private mdbDataTable As DataTable = New DataTable
    'MDBデータ行
    ''' <summary>登録処理か、変更処理か</summary>
    Private mIsEdit As Boolean                          'TRUE：変更処理、FALSE:登録処理


    'Ａ票作成用
    Private mBaseDbcnt As Integer = 0

    ''' <summary>
    ''' Both counters start at zero for each new form instance.
    ''' </summary>
    Private mWorkDbcnt As Integer = 0

    ''' <summary>
    ''' The stopwatch is created but not started, and the flag starts True.
    ''' </summary>
    Private mBenchSw As New System.Diagnostics.Stopwatch
    Private mBenchFlg As Boolean = True

    ''' <summary>
    ''' A Dim field in a class is Private, and this array holds 33 table names at indexes 0 to 32,
    ''' in a fixed order that any loop over it follows.
    ''' </summary>
    Dim tableName() As String = _
        {"KEN_ADD2", "KEN_ADD", "選挙人台帳", "選挙人台帳付帯情報", "選挙人異動情報", _
         "入場券返送情報", "選挙情報", "投票者数情報", "投票録情報", "投票立会人情報", _
         "投票録集計情報", "投票録投票者情報", "投票情報", "ユーザー情報", _
         "グループ情報", "汎用マスタ", "ホスト取込設定情報", "ホスト取込項目情報", _
         "ホスト連携情報", "ホスト転送設定情報", "ホスト転送項目情報", "外字変換マスタ", "メッセージマスタ", _
         "TORMEDEX", "投票区情報", "開票区情報", "選挙区情報", "受付場所情報", "選挙区内開票区情報", "受付可能開票区情報", "行政区情報", "行政区内開票区情報", "共通投票所情報"}

    ''' <summary>
    ''' The ArrayList is untyped, so each element comes back as Object and must be converted when
    ''' read.
    ''' </summary>
    Dim rowCountArray As New ArrayList()
    Dim numCount As Integer = 0

#End Region

#Region "変数宣言"
    ''' <summary>
    ''' Declared without a size, the array is Nothing until it is assigned or ReDim'd, so indexing
    ''' it earlier throws.
    ''' </summary>
    Private mElection() As ElectionData
#End Region
    ''' <summary>
    ''' Until assigned, this holds DateTime.MinValue.
    ''' </summary>
    Dim NowDateTime As DateTime

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls the WithEvents fields
    ''' refer to.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
