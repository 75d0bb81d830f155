' Holds the constants, working state and screen controls for a form that brings data over from the
' database held in mDbAct. The constants give the two-character ID for each master category, the
' connection-information master ID, the TCP port range and the log names and divider lines. The
' fields hold two database handles, connection and error records, a stop flag, code-mapping
' dictionaries, two log objects and lists of election data. The constructor builds the controls
' through InitializeComponent, and Dispose releases them. With Option Compare Text, the =, <>,
' Like and StrComp string comparisons in this file ignore case and follow the text sort order.
Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class 上流連携_ACT期日前S連携
    Inherits 上流連携_Basis
#Region "定数定義部"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 投票区マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:02</remarks>
    Private Const mstrTormedexID_投票区 As String = "02"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 受付場所マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:06</remarks>
    Private Const mstrTormedexID_受付場所 As String = "06"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 開票区マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:92</remarks>
    Private Const mstrTormedexID_開票区 As String = "92"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : ｼｽﾃﾑ導入都道府県マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:17</remarks>
    Private Const mstrTormedexID_ｼｽﾃﾑ導入都道府県 As String = "17"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : ｼｽﾃﾑ導入市町村マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:18</remarks>
    Private Const mstrTormedexID_ｼｽﾃﾑ導入市町村 As String = "18"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 施設マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:08</remarks>
    Private Const mstrTormedexID_施設 As String = "08"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 投票事由マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:04</remarks>
    Private Const mstrTormedexID_投票事由 As String = "04"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 施設分類マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:07</remarks>
    Private Const mstrTormedexID_施設分類 As String = "07"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 投票券返送理由マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:13</remarks>
    Private Const mstrTormedexID_投票券返送理由 As String = "13"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 委員長名マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:19</remarks>
    Private Const mstrTormedexID_委員長名 As String = "19"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 事務局長名マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:20</remarks>
    Private Const mstrTormedexID_事務局長名 As String = "20"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 個人番号の桁数
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:35</remarks>
    Private Const mstrTormedexID_個人番号の桁数 As String = "35"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 代理投票の事由
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:37</remarks>
    Private Const mstrTormedexID_代理投票の事由 As String = "37"
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 続柄マスタ取り込み
    ' ********************************************************************************
    ''' </summary>
    ''' <remarks>TormedexID:A1</remarks>
    Private Const mstrTormedexID_続柄 As String = "A1"

    '*** 2015/06/19 [連携仕様書_Ver.1.3.0_2015.06.14 f_連携仕様書_Ver.1.3改定情報（事後改定）.xls により修正/START ***'
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 最小ポート番号
    ' ********************************************************************************
    ''' </summary>
    Private Const PORT_NUMBER_MIN As Integer = 0
    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : 最大ポート番号
    ' ********************************************************************************
    ''' </summary>
    Private Const PORT_NUMBER_MAX As Integer = 65535
    '*** 2015/06/19 [連携仕様書_Ver.1.3.0_2015.06.14 f_連携仕様書_Ver.1.3改定情報（事後改定）.xls により修正/ END ***'

    Private Const 汎用マスタID_アクト社期日前Ｓ連携用接続情報 As String = "DCI00"
#End Region

#Region "メンバー変数定義部"
    ''' <summary>
    ''' Edit flag that starts False, because Boolean fields default to False.
    ''' </summary>
    Private mFlagEdit As Boolean

    ''' <summary>
    ''' Database handle for the source side. It stays Nothing until it is assigned, so any use
    ''' before a connection exists raises a null reference error.
    ''' </summary>
    Private mDbAct As Database
    ''' <summary>
    ''' Second database handle, of type てラビットDB. It is kept apart from mDbAct so the form can hold
    ''' both ends of the transfer at the same time.
    ''' </summary>
    Private mDbMirenia As てラビットDB
    ''' <summary>
    ''' Starts as Nothing, the default value of its type, until error details are stored.
    ''' </summary>
    Private mobjエラー情報 As stエラー情報 = Nothing
    ''' <summary>
    ''' Connection settings record, also Nothing until it is filled in.
    ''' </summary>
    Private mobj接続情報 As st接続情報 = Nothing
    ''' <summary>
    ''' Stop flag for the import. It is False when the form is created and does not reset itself.
    ''' </summary>
    Private mbln取込中止 As Boolean = False
    ''' <summary>
    ''' Each dictionary is created empty with the form and is keyed by string. Dictionary keys use
    ''' ordinal, case-sensitive matching, so Option Compare Text does not make lookups ignore case.
    ''' Add throws ArgumentException on a duplicate key, while assigning through the indexer
    ''' overwrites the old value. Reading a missing key through the indexer throws
    ''' KeyNotFoundException, whereas TryGetValue returns False.
    ''' </summary>
    Private mdic名簿区分 As New Dictionary(Of String, String)
    ''' <summary>
    ''' From here on, each name joins two items around the underscore: the key side comes before it
    ''' and the mapped side after it.
    ''' </summary>
    Private mdic選挙種別_選挙種別 As New Dictionary(Of String, String)
    Private mdic施設区分_施設区分 As New Dictionary(Of String, String)
    Private mdic交付区分_不在交付方法 As New Dictionary(Of String, String)
    Private mdic投票区分_受付区分 As New Dictionary(Of String, String)
    Private mdic投票事由_投票事由 As New Dictionary(Of String, String)
    Private mdic投票方法_投票方法 As New Dictionary(Of String, String)
    Private mdic請求区分_請求区分 As New Dictionary(Of String, String)
    ''' <summary>
    ''' Uses the same key item, 請求区分, as mdic請求区分_請求区分, but maps to a different item. The two maps
    ''' must therefore stay separate and must not be merged.
    ''' </summary>
    Private mdic請求区分_不在請求者区分 As New Dictionary(Of String, String)
    Private mdic受理事由_不在受理結果 As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps 受理区分 codes to 投票状態. This map is separate from mdic受理事由_不在受理結果, even though the two
    ''' names look alike.
    ''' </summary>
    Private mdic受理区分_投票状態 As New Dictionary(Of String, String)
    Private mdic異動事由_異動事由 As New Dictionary(Of String, String)
    Private mdic属性_選挙人属性 As New Dictionary(Of String, String)
    Private mdic修正事由_修正理由 As New Dictionary(Of String, String)

    '*** 2014/08/08 [期日前投票システム連携02ログ不整合対応] 連携ログをクラス化 START ***'
    Private mlog取り込み As Cホストデータ取り込みログ
    ''' <summary>
    ''' Second log object of the same class as mlog取り込み. Keeping registration errors in their own
    ''' instance matches the two log-name constants mstrログ名_取込 and mstrログ名_登録エラー.
    ''' </summary>
    Private mlog登録エラー As Cホストデータ取り込みログ
    '*** 2014/08/08 [期日前投票システム連携02ログ不整合対応] 連携ログをクラス化 END ***'

    ''' <summary>
    ' ********************************************************************************
    ' * 機能      : ログヘッダ用文字列
    ' ********************************************************************************
    ''' </summary>
    Private mstrログヘッダー As String = ""

#End Region

#Region "定数定義部"
    ''' <summary>
    ''' 機能       : 選挙情報取込ログファイル名
    ''' </summary>
    Private Const mstrログ名_取込 As String = "ACT期日前SＤＢ取込"
    ''' <summary>
    ''' 機能       : 選挙情報取込登録エラーログファイル名
    ''' </summary>
    Private Const mstrログ名_登録エラー As String = "ACT期日前SＤＢ取込登録エラー"
#End Region
#Region "メンバー変数定義部"

    ''' <summary>
    ''' 機能       : 選挙種別情報
    ''' </summary>
    Private mlst選挙種別情報 As New List(Of st選挙種別情報)

    ''' <summary>
    ''' 機能       : 選挙名マスタ
    ''' </summary>
    Private mlstM_選挙名 As New List(Of stM_選挙名)
#End Region

#Region "定数定義部"
    ''' <summary>
    ''' 機能       : ログ行区切り線１
    ''' </summary>
    Private Const mstrログ区切り線1 As String = "***********************************************************"

    ''' <summary>
    ''' 機能       : ログ行区切り線２
    ''' </summary>
    Private Const mstrログ区切り線2 As String = "----------------------------------------"

    ''' <summary>
    ''' 機能       : ログ行区切り線３
    ''' </summary>
    Private Const mstrログ区切り線3 As String = "+++++++++++++++++++++++++++++++++++++++++++++++++++++"

    '*** 2013/06/13 MDB2007移行準備） 汎用マスタテーブルテキストフィールドサイズ変更に伴う対応 START
    Private Const mstr汎用ID_執行日ID As String = "EXD00"
    '*** 2013/06/13 MDB2007移行準備） 汎用マスタテーブルテキストフィールドサイズ変更に伴う対応 END
#End Region

    ''' <summary>
    ''' InitializeComponent has to run first, so that every WithEvents control field below exists
    ''' before any code touches it. Any setup added to this constructor belongs after that call.
    ''' </summary>
    Public Sub New()
        'この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the form has no non-visual components, and this check
        ' prevents a null reference. When disposing is False, the call comes from finalization,
        ' and managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then
            ' Releases every component registered in the container together.
            components.Dispose()
        End If
        ' The base class Dispose runs whether disposing is True or False, so 上流連携_Basis always
        ' gets to release its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents on these fields lets Handles clauses attach event handlers to the controls.
    ''' Reassigning a field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents pnl執行日 As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' The progress bar and the status label next to it show import progress on screen.
    ''' </summary>
    Friend WithEvents pgb処理1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lbl状態1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The action buttons use the shared Mirenia.ControlBasisButton type rather than the plain
    ''' Windows Forms button.
    ''' </summary>
    Friend WithEvents cmd戻る As Mirenia.ControlBasisButton
    Friend WithEvents cmd取込 As Mirenia.ControlBasisButton
    Friend WithEvents cmdログ As Mirenia.ControlBasisButton
    ''' <summary>
    ''' Check boxes for the data groups: 選挙情報マスタ, 有権者データ, 投票データ and, further down, 多目的マスタ.
    ''' </summary>
    Friend WithEvents chk選挙情報マスタ As System.Windows.Forms.CheckBox
    Friend WithEvents chk有権者データ As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票データ As System.Windows.Forms.CheckBox
    Friend WithEvents pnlデータ As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' The count labels form a grid of four counts (読込, 正常, 論理エラー, 登録エラー) for each of four groups
    ''' (選挙名, 有権者, 投票, 各種マスタ), which makes 16 labels. lbl読込件数_選挙名 is declared here, apart from the
    ''' other three 選挙名 labels.
    ''' </summary>
    Friend WithEvents lbl読込件数_選挙名 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' All four 投票 counts are declared together, from 登録エラー down to 読込.
    ''' </summary>
    Friend WithEvents lbl登録エラー件数_投票 As System.Windows.Forms.Label
    Friend WithEvents lbl論理エラー件数_投票 As System.Windows.Forms.Label
    Friend WithEvents lbl正常件数_投票 As System.Windows.Forms.Label
    Friend WithEvents lbl読込件数_投票 As System.Windows.Forms.Label
    ''' <summary>
    ''' The 有権者 counts follow the same order as the 投票 counts above.
    ''' </summary>
    Friend WithEvents lbl登録エラー件数_有権者 As System.Windows.Forms.Label
    Friend WithEvents lbl論理エラー件数_有権者 As System.Windows.Forms.Label
    Friend WithEvents lbl正常件数_有権者 As System.Windows.Forms.Label
    Friend WithEvents lbl読込件数_有権者 As System.Windows.Forms.Label
    Friend WithEvents lbl登録エラー件数_選挙名 As System.Windows.Forms.Label
    Friend WithEvents lbl論理エラー件数_選挙名 As System.Windows.Forms.Label
    Friend WithEvents lbl正常件数_選挙名 As System.Windows.Forms.Label
    ''' <summary>
    ''' Stop and connect buttons. cmd中止 sits alongside the mbln取込中止 flag declared earlier.
    ''' </summary>
    Friend WithEvents cmd中止 As Mirenia.ControlBasisButton
    Friend WithEvents cmd接続 As Mirenia.ControlBasisButton
    ''' <summary>
    ''' Group of SQL connection settings: server, catalog, port, login mode, user ID and password.
    ''' </summary>
    Friend WithEvents GrpSql As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Password text box. It uses the shared ControlBasisTextbox type, as the other SQL entry
    ''' fields do.
    ''' </summary>
    Friend WithEvents TxtSqlPassword As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlPassword As System.Windows.Forms.Label
    Friend WithEvents TxtSqlUserID As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlUserID As System.Windows.Forms.Label
    ''' <summary>
    ''' Login-mode radio buttons. Radio buttons in the same container clear each other automatically
    ''' when one is chosen.
    ''' </summary>
    Friend WithEvents RdoSqlLoginServer As System.Windows.Forms.RadioButton
    Friend WithEvents RdoSqlLoginWindows As System.Windows.Forms.RadioButton
    Friend WithEvents LblSqlLogin As System.Windows.Forms.Label
    Friend WithEvents TxtSqlCatalog As Mirenia.ControlBasisTextbox
    ''' <summary>
    ''' A TCP port must lie between PORT_NUMBER_MIN and PORT_NUMBER_MAX, that is 0 to 65535, the
    ''' full unsigned 16-bit range. The port check box sits beside this field.
    ''' </summary>
    Friend WithEvents TxtSqlPort As Mirenia.ControlBasisTextbox
    Friend WithEvents ChkSqlPort As System.Windows.Forms.CheckBox
    Friend WithEvents LblSqlCatalog As System.Windows.Forms.Label
    Friend WithEvents TxtSqlServer As Mirenia.ControlBasisTextbox
    Friend WithEvents LblSqlServer As System.Windows.Forms.Label
    ''' <summary>
    ''' The fourth data-group check box. Its counts are the 各種マスタ labels that follow.
    ''' </summary>
    Friend WithEvents chk多目的マスタ As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Counts for the 各種マスタ group, in the same 登録エラー, 論理エラー, 正常, 読込 order used for 投票 and 有権者.
    ''' </summary>
    Friend WithEvents lbl登録エラー件数_各種マスタ As System.Windows.Forms.Label
    Friend WithEvents lbl論理エラー件数_各種マスタ As System.Windows.Forms.Label
    Friend WithEvents lbl正常件数_各種マスタ As System.Windows.Forms.Label
    Friend WithEvents lbl読込件数_各種マスタ As System.Windows.Forms.Label
    ''' <summary>
    ''' Plain group box container with a designer default name.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Change button, the last control field declared on the form.
    ''' </summary>
    Friend WithEvents cmd変更 As Mirenia.ControlBasisButton

End Class
