' Declares the state of a report form built on 帳票_Basis: its buttons, text boxes, date box, panel
' and group boxes, report names with row limits, an OleDb adapter with a data set and table, and
' prefecture and municipality tables. Option Compare Text makes every string comparison in this
' file ignore letter case.
Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class _39_二重登録通知書
    Inherits 帳票_Basis

    'デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Command1 As Mirenia.ControlBasisButton
    Friend WithEvents _Command2_1 As Mirenia.ControlBasisButton
    Friend WithEvents _Command2_0 As Mirenia.ControlBasisButton
    Friend WithEvents _i_tok_1 As Mirenia.ControlBasisTextbox
    Friend WithEvents _i_tok_0 As Mirenia.ControlBasisTextbox
    Friend WithEvents pnl自治体 As CustomPanel
    Friend WithEvents _command3_1 As Mirenia.ControlBasisButton
    Friend WithEvents i_day_soufu As Mirenia.ControlBasisTextboxDate
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _CommandList_1 As Mirenia.ControlBasisButton
    Friend WithEvents _CommandList_0 As Mirenia.ControlBasisButton

    Dim frm_sw As Byte
    Dim nTouyouKb As String
    Dim nJyuriKb As String
    Dim sinm As String
    Dim Repo_Name As String
    Dim MaxRow As Integer
    Dim Repo2_Name As String = Nothing
    Dim Repo2_MaxRow As Integer = 15
    '新文字出力のためPerformanceを1に設定(名票用)PL080529替え玉投票用追加
    Dim RepoListCity_Name As String = Nothing
    ''' <summary>
    ''' Each report row limit starts at 15, the same as Repo2_MaxRow, while MaxRow starts at zero.
    ''' </summary>
    Dim RepoListCity_MaxRow As Integer = 15
    Dim RepoListTou_Name As String = Nothing
    Dim RepoListTou_MaxRow As Integer = 15

    ''' <summary>
    ''' These three objects are created along with the form, so they are never Nothing when its code
    ''' runs.
    ''' </summary>
    Private mAdapter As New System.Data.OleDb.OleDbDataAdapter
    Private mDataSet As New System.Data.DataSet
    Private mDataTable As New System.Data.DataTable

    Public p_sDay As String = ""    '印刷時指定日付文字列(住登外照会一覧専用・照会回答書のヘッダ会期中哀悼・補欠の場合の日付などに使用)
    ''' <summary>
    ''' DateTime.MinValue serves as the initial value until a print date is assigned.
    ''' </summary>
    Public p_sDayVal As DateTime = DateTime.MinValue

    Public mcd都道府県 As String = String.Empty
    Public mcd市区町村 As String = String.Empty

    ''' <summary>
    ''' Defaults to 通知書 unless a caller assigns another kind.
    ''' </summary>
    Public p_Syurui As enm二重登録通知書種類 = enm二重登録通知書種類.通知書

    Private SenkyoInfALL() As ElectionData
    Private mSenCNT As Short
    Private chk_sw As Byte
    Private wk_iin As String = String.Empty
    Private wk_city As String = String.Empty

    Private Const mintMaxDropDownItems As Integer = 8

    Private mdtb都道府県 As System.Data.DataTable = Nothing
    Private mdtb市区町村 As System.Data.DataTable = Nothing

    Const mstrID As String = "96"

    Private m異動事由名_県外転出 As String = ""
    Private m異動事由名_県内転出 As String = ""

    ''' <summary>
    ''' The control fields above stay Nothing until InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if disposing components throws.
        Try
            ' Components are released only on an explicit Dispose call, and only when a component
            ' list exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
