' Prints one voter's reissued entry ticket without user input. Load collects the elections held on
' p_sDayVal, the 不可能選挙マスタ pairs and the report name. The first Activated event calls F1, which
' runs Get_PrintData and then AcPrint, and closes the form in every case. Get_PrintData reads the
' voter's roster row joined with change records, the vote records and the polling place, builds
' one row in a table of the report database, and writes it back through an OleDb adapter;
' getBarcodeText builds that row's barcode from the layout GetMasterDataBarcode loads. The public
' p_ fields pick the voter and day and are read during Load and the first activation, and Option
' Compare Text makes every string comparison here compare as text rather than binary.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' The form does all its work in Load and the first Activated event, then closes itself.
''' </summary>
Public Class _38_入場券再発行
    Inherits FormBasis

#Region "変数の設定 "

    Private F_INTBARCODELEN(5) As Short
    ''' <summary>
    ''' Name of the report-database table that Get_PrintData reads, fills and writes back. It is set
    ''' just before the adapter first uses it.
    ''' </summary>
    Private F_TEMP_TBL As String

    Private Prn_tk As String
    ''' <summary>
    ''' Age bands read by the SMD and INZ branches of Get_PrintData. Column 1 holds the bound being
    ''' compared, column 2 the label that is printed, and rows are scanned from index 1.
    ''' </summary>
    Private Nen(20, 2) As String

    Private PDF_path(20) As String
    Private WkPa As String
    ''' <summary>
    ''' Holds the last SQL statement built. The error boxes in Load and Get_PrintData show it, so it
    ''' identifies which query failed.
    ''' </summary>
    Private MySql As String

    ''' <summary>
    ''' Set to 0 in Load and to 1 on the first activation. Activated fires each time the form
    ''' regains focus, so this makes F1 run only once.
    ''' </summary>
    Private Syori As Short '処理

    '画面の取り込み入力項目
    Private SenkyoInf() As ElectionData
    ''' <summary>
    ''' Highest valid index into SenkyoInf, or -1 when it is empty. Get_PrintData may lower it to
    ''' the number of election columns the report has.
    ''' </summary>
    Private mSenCNT As Short            '登録されている選挙数-1
    ''' <summary>
    ''' Group size in Get_PrintData: when cntTK reaches this value, a new TP_SORT group starts.
    ''' </summary>
    Private P_jMax As Short
    ''' <summary>
    ''' Report name handed to AcPrint. When the layout master gives a blank name, Load sets a fixed
    ''' one.
    ''' </summary>
    Private Repo_Name As String ' 帳票名 
    ''' <summary>
    ''' Connection to the report database file whose table is filled for printing.
    ''' </summary>
    Private mDatabase As clsOperateMDB
    ''' <summary>
    ''' Its SelectCommand reads F_TEMP_TBL. The OleDbCommandBuilder made in Get_PrintData derives
    ''' the write commands that Update uses.
    ''' </summary>
    Private mAdapter As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Holds the F_TEMP_TBL table that the adapter fills.
    ''' </summary>
    Private mDataSet As New DataSet
    ''' <summary>
    ''' Refers to the F_TEMP_TBL table inside mDataSet once Get_PrintData has filled it.
    ''' </summary>
    Private mDataTable As New DataTable
    ''' <summary>
    ''' Row currently being built for a voter. It is added to mDataTable after all its columns are
    ''' set.
    ''' </summary>
    Private mDataRow As DataRow

    '例外
    Private mException As MessageDialogErrorException = Nothing

    ''' <summary>
    ''' Voter's personal number as text. CLng converts it before it goes into the SQL, so text that
    ''' is not a number raises an error inside Get_PrintData's Try.
    ''' </summary>
    Public p_pNo As String = ""
    ''' <summary>
    ''' Execution day. It picks the elections in Load and filters the roster, change and vote
    ''' queries.
    ''' </summary>
    Public p_sDayVal As Date = #12:00:00 AM#
    ''' <summary>
    ''' Passed to F1 and then to AcPrint as its second argument.
    ''' </summary>
    Public p_sw As Short = 0
    ''' <summary>
    ''' Roster kind. Single quotes are doubled before the value is placed inside SQL string
    ''' literals.
    ''' </summary>
    Public p_Mkbn As String
    '選挙人台帳
    Private Structure 選挙人台帳情報
        Dim 個人番号 As Long                 ' 個人番号
        Dim 投票区コード As String
        Dim 投票区名 As String
        Dim 開票区コード As String
        Dim 簿冊番号 As Integer
        Dim 頁番号 As Integer
        Dim 行番号 As Integer
        Dim バーコード As String
        Dim 性別 As Short
        Dim 住所コード As String
        Dim 町丁目 As String
        Dim 世帯コード As Long
        Dim 続柄コード As String
        Dim カナ氏名 As String
        Dim 漢字氏名 As String
        Dim 生年月日 As Integer             ' 生年月日（和暦日付）
        Dim 郵便番号 As String
        Dim 現住所１ As String
        Dim 現住所２ As String
        Dim 異動先郵便番号 As String
        Dim 異動先住所１ As String
        Dim 異動先住所２ As String
        Dim 選挙人属性 As String
        Dim 異動事由種別() As Short          ' 異動事由種別
        Dim 異動事由コード() As String       ' 異動事由コード
        Dim 異動日() As Integer              ' 異動日（和暦日付）
        Dim 異動事由優先順() As Short        ' 異動事由の優先順
        Dim 異動事由抄本表記() As String     ' 異動事由の抄本表記
    End Structure
    ''' <summary>
    ''' Voters to print. Get_PrintData sizes it to exactly one element.
    ''' </summary>
    Private SendaiInfo() As 選挙人台帳情報
    ''' <summary>
    ''' Rows of 不可能選挙マスタ: column 0 is CodeI, compared later with election IDs, and column 1 is
    ''' CodeS, compared with a 開票区コード. It starts as one blank row, which matches no nonblank code
    ''' when the master is empty.
    ''' </summary>
    Dim FukaSenkyoInf(0, 1) As String

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

#Region "フォーム・イベント "

    Private Sub _38_入場券再発行_Activated( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.Activated

        ' Syori is changed before any work is done, so another activation while printing does not
        ' start the job again.
        If Syori = 0 Then
            Syori = 1
            ' Load has already shown the error, so the form closes without printing.
            If mException IsNot Nothing Then
                Close()
                Return
            End If

            ' p_sw is a Short, but F1 takes a ByRef Byte, so the value is narrowed for the call
            ' and copied back afterwards.
            Call F1(p_sw)
            Return
        End If

    End Sub

    Private Sub _38_入場券再発行_FormClosed( _
    sender As Object, _
    e As System.Windows.Forms.FormClosedEventArgs _
    ) Handles Me.FormClosed

        ' Pairs with the InitializeErrorBox call made in Load.
        DisposeErrorBox()

    End Sub

    Private Sub _38_入場券再発行_Load( _
    ByVal eventSender As System.Object, _
    ByVal eventArgs As System.EventArgs ) Handles MyBase.Load
        Dim vMsg As String
        Dim vWork As String
        Dim vKyuu As String
        Dim nen_flg As Short
        Dim Sen_seikyu_rangai_flg As Short
        Dim I As Short

        ' Resetting Syori lets the next Activated event run the print job.
        Syori = 0

        '例外の準備
        InitializeErrorBox(Me, AppGlobal.System)

        '登録されているバーコードの種類が１か２かを見て、
        '算出式を確定する
        If AppGlobal.System.BarcodeCount = True Then
            BARCODE_ELECTION_ID_FORMAT = "00"
        Else
            BARCODE_ELECTION_ID_FORMAT = "0"
        End If

        Dim senArray() As ElectionData = AppGlobal.Election.GetElectionDataArray
        '選挙情報を取得する
        Dim SenCnt As Short = 0
        ' Keeps only elections on p_sDayVal, growing SenkyoInf by one slot per match. For example,
        ' three matches give SenCnt 3 and mSenCNT 2.
        For I = 0 To senArray.GetUpperBound(0)
            If senArray(I).ExecuteDay = p_sDayVal Then
                ReDim Preserve SenkyoInf(SenCnt)
                SenkyoInf(SenCnt) = senArray(I)
                SenCnt = SenCnt + 1
            End If
        Next
        mSenCNT = SenCnt - 1

        Dim dtbFukaSnk As DataTable = Nothing
        Try
            MySql = "SELECT * FROM 不可能選挙マスタ;"
            dtbFukaSnk = AppGlobal.DB.GetDataTable(MySql)
            ' With one or more rows, the array is rebuilt to one row per master row. With none,
            ' the blank placeholder row stays.
            If dtbFukaSnk.Rows.Count <> 0 Then
                '不可能選挙の配列にデータを設定する
                ReDim FukaSenkyoInf(dtbFukaSnk.Rows.Count - 1, 1)
                For I = 0 To FukaSenkyoInf.GetUpperBound(0)
                    FukaSenkyoInf(I, 0) = DispNumber(dtbFukaSnk.Rows(I)("CodeI"))
                    FukaSenkyoInf(I, 1) = DispString(dtbFukaSnk.Rows(I)("CodeS"), 1, 0)
                Next
            Else
                'なにもしない
            End If
        Catch ex As MessageDialogErrorException
            ' Errors are stored rather than thrown, so Load shows a single message and Activated
            ' can close the form.
            mException = ex
        Catch ex As Exception
            mException = New ExceptionDbSelect(ex.Message, ex)
        End Try

        Repo_Name = ""

        ' The report name is read only when the first query succeeded. It comes from DataS of the
        ' layout row whose CodeI is 113.
        If mException Is Nothing Then
            Try
                MySql = "SELECT DataS, DataI FROM 帳票レイアウトマスタ"
                MySql += " WHERE CodeI = 113;"
                dtbFukaSnk = AppGlobal.DB.GetDataTable(MySql)
                If dtbFukaSnk.Rows.Count > 0 Then
                    Repo_Name = DispString(dtbFukaSnk.Rows(0)("DataS"), 1, 0)
                End If

            Catch ex As MessageDialogErrorException
                mException = ex
            Catch ex As Exception
                mException = New ExceptionDbSelect(ex.Message, ex)
            End Try
        End If

        ' Both Nothing and a blank name fall back to the fixed report name.
        If Repo_Name Is Nothing Then
            Repo_Name = "38_再発行入場券"
        Else
            If Repo_Name.Trim = "" Then
                Repo_Name = "38_再発行入場券"
            End If
        End If

        ' MySql still holds the statement that failed, and it is shown with the error.
        If mException IsNot Nothing Then
            ShowErrorBox( _
                AppGlobal.User, _
                "マスターデータの取得中にエラーが発生しました。", _
                mException, _
                MySql)
        End If

        If dtbFukaSnk IsNot Nothing Then
            dtbFukaSnk.Dispose()
            dtbFukaSnk = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The form closes whether printing succeeded or not. Get_PrintData shows its own message
    ''' before returning False.
    ''' </summary>
    Private Sub F1(ByRef sw As Byte)

        If Get_PrintData() = True Then
            If AcPrint(Repo_Name, sw, 1) = True Then
                Close()
                Return
            End If
        End If

        Close()

    End Sub
#End Region

#Region "印刷用情報取り込み編集"
    '******************************************************************************
    'PROCEDURE NAME : プリントデータ取得
    '概      要    :
    '   PrintData（印刷情報）を選挙人台帳から取り込みます。
    '　　（ＳＱＬ文字列が一行１０２４バイトの制限に対応した。）
    '******************************************************************************

    Private Function Get_PrintData() As Boolean
        Dim MySQL1 As String
        Dim MySQL2 As String

        Dim sSetai_addr As String
        Dim sSetai_tel As String

        Dim Mode1 As Short
        Dim id_n As Short
        Dim i As Integer
        Dim j_key() As Short
        Dim I_KNMK As Short
        Dim KAI_CD As String
        Dim TEMP_KAICD As String

        Dim cntTK As Short
        Dim ID_Tk() As Integer

        Dim Str_S_addr1 As String
        Dim Str_S_addr2 As String

        Dim sSetai As String
        Dim sHosaku As String

        Dim wRetBoolean As Boolean

        Dim WkFukaID As Integer
        Dim sKihyou As String   '記表
        Dim sFuka As String     '不可

        Dim sHisCho As String   '被疑者の町名
        Dim sHanc As String
        Dim Str_Hanto_opt As String

        Dim sGohTel As String
        Dim Title As String       '印刷した日付と時間
        Dim sPage As String
        Dim sPpage As String
        Dim Key_Code As String    '台帳キーコード
        Dim TEMP_KEYCD As String
        Dim sBosCode As String
        Dim sHPcode As String
        Dim Chk_boskri As Short

        Dim dtbSenkyoInf As DataTable = Nothing
        Dim dtbTohyo As DataTable = Nothing

        Dim sBosCNT As Integer

        Dim sHBos_No As String
        Dim sHPage_No As String

        Dim sMainChokumatsu As String
        Dim sRenrakusaki As String
        Dim sTourokuTotei As String


        Dim sMemo As String
        Dim sMemoFu As String
        Dim s_Teihansho As String '訂正箇所
        Dim t_Teihansho As String
        Dim WkTitle As String '発行日付と時間
        Dim sSyoriTNM As String '処理した人名
        Dim sSak_kbn As String   ' s作成区分
        Dim DBDATE As String

        Dim sHigasi_cd As String
        Dim Str_bosNo As String
        Dim Str_pageNo As String
        Dim ps_gycd As String
        Dim sH_page As String
        Dim Nan_tyou_cd As String
        Dim Kei As String
        Dim s_addr1 As String
        Dim s_addr2 As String
        Dim Nen_Num As String
        Dim wkHB_Hj As String
        Dim sKome As String
        Dim wChangeKind00 As ChangeCodeKind00
        Dim wChangeKind01 As ChangeCodeKind01

        sMemo = ""
        sMemoFu = ""
        Title = ""
        sHisCho = ""
        sHBos_No = ""
        sHPage_No = ""
        sPage = ""
        sPpage = ""
        sKihyou = ""
        sGohTel = ""
        Str_Hanto_opt = ""

        ReDim ID_Tk(-1)
        MySQL1 = ""
        MySQL2 = ""

        sMainChokumatsu = ""   '住所
        sRenrakusaki = ""      '連絡先
        sTourokuTotei = ""     '登録見込み

        sHosaku = ""
        Str_S_addr1 = ""
        Str_S_addr2 = ""
        sSetai_addr = ""
        sSetai_tel = ""

        WkTitle = ""
        sSyoriTNM = ""

        sSak_kbn = "" '作成区分
        s_Teihansho = ""
        t_Teihansho = ""

        wRetBoolean = False

        ReDim j_key(2)

        With AppGlobal.Format
            ' Print timestamp: today's date in the system print format with upper-case era text,
            ' followed by the current time.
            WkTitle = .ToJP(Today(), AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER) & " " & VB6.Format(Now(), "hh:mm:ss")
        End With

        ' Era date format used for the change dates read in the election loop below.
        DBDATE = "gggyy年MM月dd日"   '西暦、和暦表記

        Dim EraNameKind As EraNameTextKind = EraNameTextKind.NORMAL

        Try
            ' 選挙人台帳と選挙人異動情報結合

            MySQL1 = "SELECT 選挙人台帳.*, 町丁目マスタ.c_data AS 町丁目 "
            MySQL1 &= " ,選挙人異動情報.異動事由種別, 選挙人異動情報.異動事由コード, 選挙人異動情報.異動日 "
            MySQL1 &= " ,異動事由コードマスタ.優先順位, 異動事由コードマスタ.抄本表記, 異動事由コードマスタ.名称 "
            MySQL1 &= " ,投票区マスタ.c_data AS 投票区名, 投票区マスタ.c_swk AS 開票区コード, 執行日IDマスタ.CodeI AS 執行日ID "
            ' The joins are nested in parentheses because Jet requires this when more than two
            ' tables are joined, and SQL Server accepts the same form.
            MySQL1 &= " FROM ((((選挙人台帳 "
            MySQL1 &= " LEFT JOIN 町丁目マスタ "
            ' The town code is the first PlaceAddCodeTown characters of 住所コード; LEFT on SQL Server
            ' and MID from position 1 on Jet give the same prefix. For example, a setting of 5
            ' with code 1234567890 joins on 12345. Any other database kind gets no ON clause.
            If (AppGlobal.DB.Kind = DatabaseKind.SqlServer) Then
                MySQL1 &= " ON 町丁目マスタ.c_key = LEFT(選挙人台帳.住所コード," & AppGlobal.System.PlaceAddCodeTown & "))"
            ElseIf (AppGlobal.DB.Kind = DatabaseKind.MdbJet) Or (AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble) Then
                MySQL1 &= " ON 町丁目マスタ.c_key = MID(選挙人台帳.住所コード, 1," & AppGlobal.System.PlaceAddCodeTown & "))"
            End If
            ' Change records are matched on personal number, roster kind and day. A voter with
            ' several change records therefore returns several result rows.
            MySQL1 &= " LEFT JOIN 選挙人異動情報 "
            MySQL1 &= " ON 選挙人台帳.個人番号 = 選挙人異動情報.個人番号 "
            MySQL1 &= " AND 選挙人台帳.名簿区分 = 選挙人異動情報.名簿区分 "
            MySQL1 &= " AND 選挙人台帳.執行日 = 選挙人異動情報.執行日 "
            MySQL1 &= ")"
            MySQL1 &= " LEFT JOIN 異動事由コードマスタ "
            MySQL1 &= " ON 選挙人異動情報.名簿区分 = 異動事由コードマスタ.名簿区分 "
            MySQL1 &= " AND 選挙人異動情報.異動事由種別 = 異動事由コードマスタ.異動事由種別 "
            MySQL1 &= " AND 選挙人異動情報.異動事由コード = 異動事由コードマスタ.異動事由コード )"
            MySQL1 &= " LEFT JOIN 投票区マスタ ON 投票区マスタ.c_key = 選挙人台帳.投票区コード )"
            MySQL1 &= " LEFT JOIN 執行日IDマスタ ON 執行日IDマスタ.DataD = 選挙人台帳.執行日 "

            ' CLng keeps the personal number as a bare numeric literal. If the conversion fails,
            ' Mode1 is still 0 and the Catch reports it.
            MySQL2 = " WHERE 選挙人台帳.個人番号 = " & CLng(p_pNo)

            MySQL2 &= " AND 選挙人台帳.名簿区分 ='" & Replace(p_Mkbn, "'", "''") & "'"
            MySQL2 &= " AND 選挙人台帳.執行日 = " & GetSqlDayValue(p_sDayVal) & ""

            ' Only row 0 is read below, so this ordering decides which change record ends up in
            ' entry 0.
            MySQL2 &= " ORDER BY 選挙人台帳.投票区コード,選挙人台帳.簿冊番号,選挙人台帳.頁番号,選挙人台帳.行番号;"

            MySql = MySQL1 & MySQL2

            dtbSenkyoInf = AppGlobal.DB.GetDataTable(MySql)

            ' No roster row for this voter and day: the A015 message is shown and False is
            ' returned, so F1 closes without printing.
            If dtbSenkyoInf.Rows.Count < 1 Then
                ShowInformationBox(Me, gMsgBox("", "A015", 0))
                Get_PrintData = False
                dtbSenkyoInf.Dispose()
                Exit Function
            End If

            ' A single voter slot. The ReDim Preserve to index 0 below keeps it at one element.
            ReDim SendaiInfo(0)

            MySql = ""
            Dim WHERE_SQL_VAL As String = ""

            Dim sNo As Integer = 0
            Dim jj As Short = 0
            ReDim Preserve SendaiInfo(sNo)

            ' Each change array gets indexes 0 to 20, the same range the priority loops scan
            ' later. Entries that are not filled stay 0 or Nothing.
            ReDim Preserve SendaiInfo(sNo).異動事由種別(20)    ' 異動事由種別
            ReDim Preserve SendaiInfo(sNo).異動事由コード(20)  ' 異動事由コード
            ReDim Preserve SendaiInfo(sNo).異動日(20)          ' 異動日
            ReDim Preserve SendaiInfo(sNo).異動事由優先順(20)  ' 異動事由の優先順
            ReDim Preserve SendaiInfo(sNo).異動事由抄本表記(20)  ' 異動事由の抄本表記

            SendaiInfo(sNo).個人番号 = DispLong(dtbSenkyoInf.Rows(0)("個人番号"))
            SendaiInfo(sNo).投票区コード = DispString(dtbSenkyoInf.Rows(0)("投票区コード"), 1, 0)
            SendaiInfo(sNo).投票区名 = DispString(dtbSenkyoInf.Rows(0)("投票区名"), 1, 0)
            SendaiInfo(sNo).開票区コード = DispString(dtbSenkyoInf.Rows(0)("開票区コード"), 1, 0)
            SendaiInfo(sNo).簿冊番号 = DispNumber(dtbSenkyoInf.Rows(0)("簿冊番号"))
            SendaiInfo(sNo).頁番号 = DispNumber(dtbSenkyoInf.Rows(0)("頁番号"))
            SendaiInfo(sNo).行番号 = DispNumber(dtbSenkyoInf.Rows(0)("行番号"))

            ' The barcode is built from the raw joined row with election ID 0. The row also
            ' carries the 執行日ID column that some barcode items need.
            SendaiInfo(sNo).バーコード = getBarcodeText(dtbSenkyoInf.Rows(0), 0)

            SendaiInfo(sNo).性別 = CShort(DispNumber(dtbSenkyoInf.Rows(0)("性別")))
            SendaiInfo(sNo).住所コード = DispString(dtbSenkyoInf.Rows(0)("住所コード"), 1, 0)
            SendaiInfo(sNo).町丁目 = DispString(dtbSenkyoInf.Rows(0)("町丁目"), 1, 0)
            SendaiInfo(sNo).世帯コード = DispLong(dtbSenkyoInf.Rows(0)("世帯コード"))
            SendaiInfo(sNo).続柄コード = DispString(dtbSenkyoInf.Rows(0)("続柄コード"), 1, 0)
            SendaiInfo(sNo).カナ氏名 = DispString(dtbSenkyoInf.Rows(0)("カナ氏名"), 1, 0)
            SendaiInfo(sNo).漢字氏名 = DispString(dtbSenkyoInf.Rows(0)("漢字氏名"), 1, 0)
            SendaiInfo(sNo).生年月日 = DispNumber(dtbSenkyoInf.Rows(0)("生年月日"))
            SendaiInfo(sNo).郵便番号 = DispString(dtbSenkyoInf.Rows(0)("郵便番号"), 1, 0)
            SendaiInfo(sNo).現住所１ = DispString(dtbSenkyoInf.Rows(0)("現住所１"), 1, 0)
            SendaiInfo(sNo).現住所２ = DispString(dtbSenkyoInf.Rows(0)("現住所２"), 1, 0)
            SendaiInfo(sNo).異動先郵便番号 = DispString(dtbSenkyoInf.Rows(0)("異動先郵便番号"), 1, 0)
            SendaiInfo(sNo).異動先住所１ = DispString(dtbSenkyoInf.Rows(0)("異動先住所１"), 1, 0)
            SendaiInfo(sNo).異動先住所２ = DispString(dtbSenkyoInf.Rows(0)("異動先住所２"), 1, 0)
            SendaiInfo(sNo).選挙人属性 = DispString(dtbSenkyoInf.Rows(0)("選挙人属性"), 1, 0)

            SendaiInfo(sNo).異動事由種別(jj) = CShort(DispNumber(dtbSenkyoInf.Rows(0)("異動事由種別")))
            SendaiInfo(sNo).異動事由コード(jj) = DispString(dtbSenkyoInf.Rows(0)("異動事由コード"), 1, 0)
            SendaiInfo(sNo).異動日(jj) = DispNumber(dtbSenkyoInf.Rows(0)("異動日"))
            SendaiInfo(sNo).異動事由優先順(jj) = CShort(DispNumber(dtbSenkyoInf.Rows(0)("優先順位")))

            ' The extract label falls back to the reason's full name when 抄本表記 is blank.
            If DispString(dtbSenkyoInf.Rows(0)("抄本表記"), 1, 0) <> "" Then
                SendaiInfo(sNo).異動事由抄本表記(jj) = DispString(dtbSenkyoInf.Rows(0)("抄本表記"), 1, 0)
            Else
                SendaiInfo(sNo).異動事由抄本表記(jj) = DispString(dtbSenkyoInf.Rows(0)("名称"), 1, 0)
            End If


            jj = jj + 1
            ' Mode1 records the stage for the Catch block: 1 is database reads, 2 is the report
            ' database, 3 is building rows, and 4 is writing back.
            Mode1 = 1

            '選挙人台帳と投票情報を結合する

            MySQL1 = "SELECT 選挙人台帳.個人番号, 投票情報.選挙ID, 投票情報.不在受理日, 投票情報.投票日 "
            ' Vote state names come from the vote records left-joined to the roster row for the
            ' same voter, kind and day.
            MySQL1 &= " ,投票状態マスタ.c_data AS 投票状態名称 "
            MySQL1 &= " FROM ((選挙人台帳 LEFT JOIN 投票情報 ON 選挙人台帳.個人番号 = 投票情報.個人番号"
            MySQL1 &= " AND 選挙人台帳.名簿区分 = 投票情報.名簿区分"
            MySQL1 &= " AND 選挙人台帳.執行日 = 投票情報.執行日)"
            MySQL1 &= " LEFT JOIN 投票状態マスタ ON 投票情報.投票状態 = 投票状態マスタ.c_key)"

            MySQL2 = " WHERE 選挙人台帳.執行日=" & GetSqlDayValue(p_sDayVal) & ""
            MySQL2 &= " AND 選挙人台帳.名簿区分 ='" & Replace(p_Mkbn, "'", "''") & "'"
            MySQL2 &= " AND 選挙人台帳.個人番号 = " & CLng(p_pNo)

            ' IS NULL keeps uncancelled votes. It also keeps the one unmatched row a voter with no
            ' votes produces, whose 選挙ID is NULL and matches no election.
            MySQL2 &= " AND 投票情報.取消日時 IS NULL "

            MySQL2 &= " ORDER BY 選挙人台帳.個人番号;"

            MySql = MySQL1 & MySQL2

            dtbTohyo = AppGlobal.DB.GetDataTable(MySql)

            Dim A(6) As String
            ' The subquery returns the voter's own 投票区コード, so only that district's polling-place
            ' rows come back.
            A(0) = "SELECT [投票区コード], [投票区名], [投票所名] AS [開設場所], [住所] AS [開設場所住所], [開設時間帯] FROM [投票区情報] WHERE [投票区コード] IN (SELECT [投票区コード] FROM [選挙人台帳] WHERE [執行日] = "
            A(1) = GetSqlDayValue(p_sDayVal)
            A(2) = " AND [名簿区分] = '"
            A(3) = Replace(p_Mkbn, "'", "''")
            A(4) = "' AND [個人番号] = "
            A(5) = CStr(CLng(p_pNo))
            A(6) = ")"
            Dim MySQL_002 As String
            MySQL_002 = String.Concat(A)
            MySql = MySQL_002
            Dim dtb_tohyo As DataTable
            dtb_tohyo = AppGlobal.DB.GetDataTable(MySql)

            ' Only the first matching district row is used.
            If dtb_tohyo.AsEnumerable().Any() = True Then
                sHosaku = DispString(dtb_tohyo.Rows(0)("開設場所"), 1, 0)
                Dim Hosaku_addr() As String
                ' Only the text before the first comma of the address is printed. Beyond 15
                ' characters it is split over two lines, so a 20-character address prints 15
                ' characters, then 5.
                Hosaku_addr = Split(DispString(dtb_tohyo.Rows(0)("開設場所住所"), 1, 0), ",")

                If Hosaku_addr(0).Trim <> "" Then
                    If Microsoft.VisualBasic.Len(Hosaku_addr(0)) > 15 Then
                        Str_S_addr1 = (Hosaku_addr(0)).Substring(0, 15)
                        Str_S_addr2 = (Hosaku_addr(0)).Substring(15)
                    Else
                        Str_S_addr1 = Hosaku_addr(0)
                    End If
                End If
                ' A blank polling-place name falls back to the district name.
                If sHosaku = "" Then
                    sHosaku = DispString(dtb_tohyo.Rows(0)("投票区名"), 1, 0)
                End If

                ' The opening hours are printed later in the TP_PRINT_YMD column.
                Str_Hanto_opt = DispString(dtb_tohyo.Rows(0)("開設時間帯"), 1, 0)
            End If

            MySql = ""
            Chk_boskri = 0
            cntTK = 0

            ' Seeds the grouping state with the first row's district and page, so the first voter
            ' has values to compare against.
            TEMP_KAICD = RTrim(dtbSenkyoInf.Rows(0)("投票区コード").ToString)

            sHPage_No = DispString(dtbSenkyoInf.Rows(0)("頁番号"), 1, 0)

            sHigasi_cd = DispString(dtbSenkyoInf.Rows(0)("世帯コード"), 1, 0)

            Mode1 = 2

            Dim animate() As String

            ' The report database path is kept in PrnDbName, and mDatabase opens its connection.
            PrnDbName = CreateReportFile("tellacp2K")
            mDatabase = New clsOperateMDB
            mDatabase.OpenConnection(PrnDbName)

            F_TEMP_TBL = "TBL_SNKP210a"

            ' Filling from F_TEMP_TBL loads the rows already stored there and the schema that
            ' supplies the TP_ columns used below.
            mDataTable.Clear()
            MySql = "SELECT * FROM " & F_TEMP_TBL & ";"
            Dim cmb As New OleDb.OleDbCommand(MySql, mDatabase.mConnection)
            mAdapter.SelectCommand = cmb
            mAdapter.Fill(mDataSet, F_TEMP_TBL)
            mDataTable = mDataSet.Tables(F_TEMP_TBL)
            Dim TempCollumns As DataColumnCollection = mDataTable.Columns

            ' The report has one TP_s_sen_seN column per election slot, and the first missing N
            ' caps mSenCNT. With 5 elections and columns only up to TP_s_sen_se3, N = 4 is
            ' missing, so mSenCNT becomes 2 and elections 0 to 2 print.
            For id_n = 1 To mSenCNT + 1
                If TempCollumns.Contains("TP_s_sen_se" & id_n) = False Then
                    ShowInformationBox(Me, "登録されている選挙数が帳票に表示できる最大数を超えています")
                    mSenCNT = id_n - 2
                    Exit For
                End If
            Next

            '帳票に展開するデータを作成します
            Mode1 = 3

            ' Runs once per voter in SendaiInfo, which holds one voter here.
            For I = 0 To SendaiInfo.GetUpperBound(0)

                'タイトル印字のための準備
                cntTK = cntTK + 1
                ' Indexes 0 to 4 are passed to MakeBarCode; 5 to 7 stay Nothing. The result is the
                ' key compared with TEMP_KAICD below.
                ReDim animate(7)
                animate(0) = SendaiInfo(I).投票区コード
                animate(1) = SendaiInfo(I).簿冊番号
                animate(2) = SendaiInfo(I).頁番号
                animate(3) = SendaiInfo(I).行番号
                animate(4) = SendaiInfo(I).性別
                KAI_CD = MakeBarCode(animate, False)
                ' The IDs of elections listed as impossible for the voter's 開票区コード are collected
                ' into ID_Tk. The per-election loop skips those elections.
                If RTrim(SendaiInfo(I).開票区コード) <> "" Then
                    ReDim ID_Tk(-1)
                    GetFukaID(RTrim(SendaiInfo(I).開票区コード), ID_Tk)
                End If

                '  バーコード合成 県計印字ユーティリティから編集した場合
                If UOP_sdai = "MNT" Then
                    KAI_CD = DispNumber(SendaiInfo(I).投票区コード)
                End If

                '現在の選択もーコードでの比較対象項目の選定
                Str_bosNo = SendaiInfo(I).簿冊番号
                Str_pageNo = SendaiInfo(I).頁番号


                ' The row number is padded to B_cd.gy digits, so with gy = 3 row 7 becomes 007.
                ps_gycd = Format(SendaiInfo(I).行番号, StrDup(B_cd.gy, "0"))
                sH_page = SendaiInfo(I).頁番号

                ' A new group starts on a change of district key, book number or page, or when
                ' P_jMax rows are reached. Each new group increments Chk_boskri, written to
                ' TP_SORT, and resets cntTK to 1; only the district change also rebuilds ID_Tk.
                If TEMP_KAICD <> KAI_CD Then
                    TEMP_KAICD = SendaiInfo(I).投票区コード
                    sHBos_No = SendaiInfo(I).簿冊番号
                    sHPage_No = SendaiInfo(I).頁番号
                    cntTK = 1
                    Chk_boskri = Chk_boskri + 1

                    If RTrim(SendaiInfo(I).開票区コード) <> "" Then
                        ReDim ID_Tk(-1)
                        GetFukaID(RTrim(SendaiInfo(I).開票区コード), ID_Tk)
                    End If

                ElseIf Str_bosNo <> sHBos_No Then
                    TEMP_KAICD = SendaiInfo(I).投票区コード
                    sHBos_No = SendaiInfo(I).簿冊番号
                    sHPage_No = SendaiInfo(I).頁番号
                    Chk_boskri = Chk_boskri + 1
                    cntTK = 1
                ElseIf sH_page <> sHPage_No Then
                    TEMP_KAICD = SendaiInfo(I).投票区コード
                    sHBos_No = SendaiInfo(I).簿冊番号
                    sHPage_No = SendaiInfo(I).頁番号
                    Chk_boskri = Chk_boskri + 1
                    cntTK = 1
                ElseIf cntTK = P_jMax Then
                    TEMP_KAICD = SendaiInfo(I).投票区コード
                    sHBos_No = SendaiInfo(I).簿冊番号
                    sHPage_No = SendaiInfo(I).頁番号
                    Chk_boskri = Chk_boskri + 1
                    cntTK = 1
                End If

                ' Same town prefix as in the SQL join: the first PlaceAddCodeTown characters of
                ' 住所コード.
                Nan_tyou_cd = Microsoft.VisualBasic.Left(SendaiInfo(I).住所コード, AppGlobal.System.PlaceAddCodeTown)
                Kei = ""

                mDataRow = mDataTable.NewRow

                mDataRow("TP_SORT") = Chk_boskri

                mDataRow("TP_s_key") = SendaiInfo(I).バーコード
                mDataRow("TP_d_TOHYO") = TEMP_KAICD
                mDataRow("TP_d_BOS") = Val(Str_bosNo)
                mDataRow("TP_d_PAGE") = Val(Str_pageNo)
                mDataRow("TP_d_GYO") = ps_gycd
                mDataRow("TP_d_CHIKU_CD") = Nan_tyou_cd
                mDataRow("TP_d_CHIKU") = SendaiInfo(I).町丁目

                mDataRow("TP_d_kana") = SendaiInfo(I).カナ氏名
                mDataRow("TP_d_kanji") = SendaiInfo(I).漢字氏名
                With AppGlobal.Format
                    ' The integer birth date is first formatted with the mask 0000/00/00 and then
                    ' converted to the print format with a one-character era.
                    mDataRow("TP_d_bday") = .ToJP(.ToStringNumber(SendaiInfo(I).生年月日, "0000/00/00"), AppGlobal.System.PrtDateFormat, EraNameTextKind.ONE_CHAR)
                End With
                ' With HideSex set, TP_d_sex is left unset. Otherwise code 1 prints 男 and any
                ' other code prints 女.
                If AppGlobal.System.HideSex = True Then
                ElseIf SendaiInfo(I).性別 = 1 Then
                    mDataRow("TP_d_sex") = "男"
                Else
                    mDataRow("TP_d_sex") = "女"
                End If

                ' Addresses are converted to full-width characters before being trimmed into the
                ' row.
                s_addr1 = StrConv(SendaiInfo(I).現住所１, VbStrConv.Wide, 0)
                s_addr2 = StrConv(SendaiInfo(I).現住所２, VbStrConv.Wide, 0)

                mDataRow("TP_d_ad1") = Trim(s_addr1)
                mDataRow("TP_d_ad2") = Trim(s_addr2)
                ' The postal code is split after its third character, so 1234567 prints as
                ' 123-4567.
                mDataRow("TP_d_post") = Microsoft.VisualBasic.Left(SendaiInfo(I).郵便番号, 3) & "-" & Mid(SendaiInfo(I).郵便番号, 4)


                ' What TP_d_Setai holds depends on UOP_sdai: a mark for a household head, the
                ' household code, an age band, a birth-date mark, or by default the relationship
                ' code.
                If UOP_sdai = "HGY" Then    ' 世帯主編集は世帯主印字
                    If Microsoft.VisualBasic.Left(SendaiInfo(I).続柄コード, 3) = "世帯主" Then
                        mDataRow("TP_d_Setai") = "○"
                    Else
                        mDataRow("TP_d_Setai") = ""
                    End If

                ElseIf UOP_sdai = "HSN" Or UOP_sdai = "NSR" Or UOP_sdai = "TND" Or UOP_sdai = "MMB" Or UOP_sdai = "WAK" Or UOP_sdai = "KAT" Then
                    ' 世帯コード印字
                    mDataRow("TP_d_Setai") = SendaiInfo(I).世帯コード & "'"
                ElseIf UOP_sdai = "SMD" Then   ' 展開色で年令を印字する
                    ' 年令設定

                    Dim Dt_day As Short
                    Dim gg_Birthday As String
                    Dim j As Short

                    ' The age on the election day comes from gAge. The first Nen row whose bound
                    ' is at least that age gives the label, so age 34 with bounds 20, 40 and 60
                    ' takes row 2's label.
                    gg_Birthday = AppGlobal.Format.ToGG(SendaiInfo(I).生年月日, "yyyy/MM/dd")
                    Dt_day = gAge(gg_Birthday, AppGlobal.Format.ToJP(p_sDayVal, "yyyy/MM/dd"))
                    Nen_Num = ""
                    For j = 1 To 20
                        If Trim(Nen(j, 1)) = "" And IsDBNull(Nen(j, 1)) Then Exit For

                        If Dt_day <= CShort(Nen(j, 1)) Then
                            Nen_Num = Nen(j, 2)
                            Exit For
                        End If
                    Next
                    mDataRow("TP_d_Setai") = Nen_Num

                ElseIf UOP_sdai = "INZ" Then  ' Ｈ１８年生まれ以降であれば "*" を表示
                    Nen_Num = " "

                    ' Compares the birth date and Nen(1, 1) as text, under Option Compare Text.
                    If DispString(SendaiInfo(I).生年月日, 1, 0) >= Nen(1, 1) Then
                        Nen_Num = "*"
                    End If

                    mDataRow("TP_d_Setai") = Nen_Num
                Else
                    mDataRow("TP_d_Setai") = SendaiInfo(I).続柄コード
                End If

                If UOP_sdai = "MNT" Or UOP_sdai = "YHJ" Then
                    If Microsoft.VisualBasic.Left(SendaiInfo(I).選挙人属性, 1) = "2" Then
                        sKihyou = "船員登録"
                    ElseIf Microsoft.VisualBasic.Left(SendaiInfo(I).選挙人属性, 1) = "3" Then
                        sKihyou = "在宅登録"
                    End If
                End If


                ' The polling place, its address lines, the election day in era form, the opening
                ' hours and LocalName are the same for every row.
                mDataRow("TP_THO") = sHosaku
                mDataRow("TP_THO_ad1") = Str_S_addr1

                mDataRow("TP_THO_ad2") = Str_S_addr2
                mDataRow("TP_SYO_YMD") = AppGlobal.Format.ToJP(p_sDayVal, "gggy年M月d日")
                mDataRow("TP_PRINT_YMD") = Str_Hanto_opt

                mDataRow("TP_JITI") = AppGlobal.System.LocalName

                ' For each election slot it skips elections listed in ID_Tk, evaluates the
                ' top-priority change record, looks up the vote state and writes the election name
                ' to TP_s_sen_seN, where N = id_n + 1.
                For id_n = 0 To mSenCNT
                    Dim sWK_syoumei As String = ""
                    Dim sWK_hendo_Hj As String = ""
                    Dim sWK_hendo_syu As String = ""
                    Dim sWK_hendo_Jyu As String = ""
                    Dim j As Short

                    If ID_Tk.GetUpperBound(0) > -1 Then
                        For WkFukaID = 0 To ID_Tk.GetUpperBound(0)
                            ' GoTo Airi jumps to the end of this iteration, so a skipped
                            ' election's name column stays empty.
                            If SenkyoInf(id_n).ID = ID_Tk(WkFukaID) Then GoTo Airi
                        Next
                    End If

                    ' The election's WorkKindCode picks the "1", "2" or "3" branch used for
                    ' move-out reasons below.
                    sMainChokumatsu = SenkyoInf(id_n).WorkKindCode

                    '初期化
                    sWK_syoumei = ""
                    sWK_hendo_Hj = ""

                    ' 優先順位が最上位である異動事由を取得する
                    Dim YusenMin As Short = 20       ' まず優先順位の最大値を設定する
                    For j = 0 To 20     ' 異動事由の最大数

                        If SendaiInfo(I).異動事由優先順(j) > 0 And SendaiInfo(I).異動事由優先順(j) < YusenMin Then
                            YusenMin = SendaiInfo(I).異動事由優先順(j)
                        End If

                    Next

                    For j = 0 To 20     ' 異動事由の最大数

                        ' Only the first entry with the winning priority is handled, because Exit
                        ' For ends the scan after it.
                        If SendaiInfo(I).異動事由優先順(j) = YusenMin Then  ' 優先順位が最上位である異動事由

                            If SendaiInfo(I).異動事由種別(j) = 0 Then  ' 異動事由種別が登録であれば

                                wChangeKind00 = ChangeCode.GetChangeKind00(SendaiInfo(I).異動事由コード(j))
                                Select Case wChangeKind00
                                    ' For move-out reasons, each WorkKindCode branch gathers the
                                    ' change date, label and destination address. HasSuffrage00
                                    ' then decides on ×, and branch "2" sets ▲ when suffrage
                                    ' remains.
                                    Case ChangeCodeKind00.国外転出, ChangeCodeKind00.県外転出, ChangeCodeKind00.県内転出
                                        Select Case sMainChokumatsu

                                            Case "1" ' 転出者表に登録完了している人

                                                wkHB_Hj = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(SendaiInfo(I).異動日(j), "0000/00/00"), DBDATE, EraNameKind)

                                                sWK_hendo_Hj = wkHB_Hj
                                                sWK_hendo_syu = SendaiInfo(I).異動事由抄本表記(j)
                                                sWK_hendo_Jyu = SendaiInfo(I).異動先郵便番号 & " " & SendaiInfo(I).異動先住所１ & SendaiInfo(I).異動先住所２
                                                ' For 国審 elections, HasSuffrage00 also receives the
                                                ' election's KindCode.
                                                If SenkyoInf(id_n).KindCode = ElectionKind.国審 Then
                                                    If ChangeCode.HasSuffrage00(wChangeKind00, ElectionWorkKind.国政, AppGlobal.System, SenkyoInf(id_n).KindCode) = False Then
                                                        sWK_syoumei = "×"
                                                    End If
                                                Else
                                                    If ChangeCode.HasSuffrage00(wChangeKind00, ElectionWorkKind.国政, AppGlobal.System) = False Then
                                                        sWK_syoumei = "×"
                                                    End If
                                                End If

                                            Case "2"
                                                wkHB_Hj = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(SendaiInfo(I).異動日(j), "0000/00/00"), DBDATE, EraNameKind)
                                                sWK_hendo_Hj = wkHB_Hj
                                                sWK_hendo_syu = SendaiInfo(I).異動事由抄本表記(j)
                                                sWK_hendo_Jyu = SendaiInfo(I).異動先郵便番号 & " " & SendaiInfo(I).異動先住所１ & SendaiInfo(I).異動先住所２

                                                If ChangeCode.HasSuffrage00(wChangeKind00, ElectionWorkKind.県政, AppGlobal.System) = False Then
                                                    sWK_syoumei = "×"
                                                Else
                                                    sWK_syoumei = "▲"
                                                End If
                                            Case "3"
                                                wkHB_Hj = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(SendaiInfo(I).異動日(j), "0000/00/00"), DBDATE, EraNameKind)
                                                sWK_hendo_Hj = wkHB_Hj
                                                sWK_hendo_syu = SendaiInfo(I).異動事由抄本表記(j)
                                                sWK_hendo_Jyu = SendaiInfo(I).異動先郵便番号 & " " & SendaiInfo(I).異動先住所１ & SendaiInfo(I).異動先住所２
                                                If ChangeCode.HasSuffrage00(wChangeKind00, ElectionWorkKind.市政, AppGlobal.System) = False Then
                                                    sWK_syoumei = "×"
                                                End If
                                        End Select
                                    Case Else   ' その他の異動

                                        ' 選挙資格があり得ない場合
                                        If ChangeCode.HasSuffrage00(wChangeKind00, ElectionWorkKind.NONE, AppGlobal.System) = False Then

                                            sWK_syoumei = "×"

                                            sKome = "-"

                                            wkHB_Hj = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(SendaiInfo(I).異動日(j), "0000/00/00"), DBDATE, EraNameKind)

                                            sWK_hendo_syu = SendaiInfo(I).異動事由抄本表記(j)

                                        End If

                                End Select

                            ElseIf SendaiInfo(I).異動事由種別(j) = 1 Then  ' 異動事由種別が除外であれば

                                ' Exclusion reasons get × only when HasSuffrage01 returns False;
                                ' the Select has only a Case Else branch.
                                wChangeKind01 = ChangeCode.GetChangeKind01(SendaiInfo(I).異動事由コード(j))
                                Select Case wChangeKind01
                                    Case Else
                                        ' 選挙資格があり得ない場合
                                        If ChangeCode.HasSuffrage01(wChangeKind01) = False Then

                                            sWK_syoumei = "×"

                                            sKome = "-"

                                            wkHB_Hj = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(SendaiInfo(I).異動日(j), "0000/00/00"), DBDATE, EraNameKind)

                                            sWK_hendo_syu = SendaiInfo(I).異動事由抄本表記(j)
                                        End If
                                End Select
                            ElseIf SendaiInfo(I).異動事由種別(j) = 9 Then  ' 対象以外であれば
                            End If

                            Exit For
                        End If
                    Next

                    Dim sWK_sentai As String = ""
                    Dim DR As DataRow()

                    ' DataTable.Select returns an empty array when nothing matches, so the loop
                    ' then does not run.
                    DR = dtbTohyo.Select("個人番号 = '" & SendaiInfo(I).個人番号 & "'")
                    If DR IsNot Nothing Then
                        For j = 0 To DR.GetUpperBound(0)
                            ' The first vote row whose 選挙ID equals this election's ID gives the
                            ' state name.
                            If (SenkyoInf(id_n).ID = DispNumber(DR(j)("選挙ID"))) Then
                                sWK_sentai = DispString(DR(j)("投票状態名称"), 1, 0)
                                Exit For
                            End If
                        Next
                    End If

                    ' The column index is one-based: election 0 is written to TP_s_sen_se1.
                    mDataRow("TP_s_sen_se" & id_n + 1) = SenkyoInf(id_n).Name

Airi:
                Next

                ' The row is added once all election columns for this voter are set.
                mDataTable.Rows.Add(mDataRow)

            Next

            'mdbへの蓄積・更新
            Mode1 = 4

            ' The command builder creates insert and update commands from the SelectCommand. It
            ' must exist before Update so the added row can be written back to F_TEMP_TBL.
            Dim cb As New OleDb.OleDbCommandBuilder(mAdapter)
            Dim updateRecords As Integer = mAdapter.Update(mDataSet, F_TEMP_TBL)

            ' Clears the table and reloads it from the report database after the write.
            mDataTable.Clear()
            mAdapter.Fill(mDataSet, F_TEMP_TBL)
            mDataTable = mDataSet.Tables(F_TEMP_TBL)

            dtbSenkyoInf.Dispose()
            dtbTohyo.Dispose()

            cmb.Dispose()
            cb.Dispose()

            ' The report database connection is closed before returning True, that is, before F1
            ' calls AcPrint.
            mDatabase.mConnection.Close()


            Return True

        Catch ex As Exception
            ' Mode1 picks the message and the cleanup for the stage that failed. In stages 0 and 1
            ' the tables may still be Nothing, so they are checked first.
            Select Case Mode1
                Case 0, 1
                    If MySql <> "" Then
                        ShowErrorBox( _
                            AppGlobal.User, _
                            "印刷情報取得時にエラーが発生しました。", _
                            ex, _
                            MySql)
                    Else
                        ShowErrorBox(AppGlobal.User, "印刷情報取得時にエラーが発生しました。", ex)
                    End If

                    If dtbSenkyoInf IsNot Nothing Then
                        dtbSenkyoInf.Dispose()
                        dtbSenkyoInf = Nothing
                    End If
                    If dtbTohyo IsNot Nothing Then
                        dtbTohyo.Dispose()
                        dtbTohyo = Nothing
                    End If

                ' The failure happened while opening or reading the report database; the
                ' connection is closed if it exists.
                Case 2
                    ShowErrorBox(AppGlobal.User, "印刷用MDBファイル操作時にエラーが発生しました。", ex)
                    dtbSenkyoInf.Dispose()
                    dtbTohyo.Dispose()
                    If mDatabase IsNot Nothing AndAlso mDatabase.mConnection IsNot Nothing Then
                        mDatabase.mConnection.Close()
                    End If
                Case 3, 4

                    ShowErrorBox(AppGlobal.User, "印刷情報書込み時にエラーが発生しました。", ex)
                    dtbSenkyoInf.Dispose()
                    dtbTohyo.Dispose()
                    mDatabase.mConnection.Close()
            End Select

            ' Returning False makes F1 close the form without printing.
            Get_PrintData = False

        End Try
    End Function

#End Region

#Region "不可能選挙の取得"
    ''' <summary>
    ''' Appends to pID the column-0 ID of each FukaSenkyoInf row whose column 1 equals pKaiCD.
    ''' Callers reset pID with ReDim (-1), so it stays empty when nothing matches. Rows (5, "01"),
    ''' (7, "02") and (9, "01") with "01" give {5, 9}.
    ''' </summary>
    Private Sub GetFukaID(ByVal pKaiCD As String, ByRef pID() As Integer)
        Dim I As Short = 0
        Dim j As Integer = 0

        For j = 0 To FukaSenkyoInf.GetUpperBound(0)
            If (FukaSenkyoInf((j), 1) = pKaiCD) Then
                ReDim Preserve pID(I)
                pID(I) = CInt(FukaSenkyoInf((j), 0))
                I = I + 1
            End If
        Next

    End Sub
#End Region

#Region "マスタデータの読み込み（バーコード）"

    ''' <summary>
    ''' True when the barcode design master has an enabled IRREGULAR item. getBarcodeText then uses
    ''' the stored バーコード column.
    ''' </summary>
    Private IrregularBarcode As Boolean
    ''' <summary>
    ''' Total barcode length computed by GetMasterDataBarcode.
    ''' </summary>
    Private DigitNumBarcode As Integer

    ''' <summary>
    ''' Item kinds, formats and enabled flags are parallel arrays with the same index. They are
    ''' ordered by 設定順, then by item code.
    ''' </summary>
    Private Mstバーコード項目() As BarcodeItemKind
    Private Mstバーコード書式() As String
    ''' <summary>
    ''' An item is enabled when its 設定順 is not NULL.
    ''' </summary>
    Private Mstバーコード項目使用可否() As Boolean

    ''' <summary>
    ''' Roster kind codes and the barcode text each one maps to.
    ''' </summary>
    Private Mstバーコード名簿区分() As CodeItemInteger

    ''' <summary>
    ''' Set in Load to "00" or "0" depending on BarcodeCount.
    ''' </summary>
    Private BARCODE_ELECTION_ID_FORMAT As String = String.Empty

    ''' <summary>
    ''' Builds the barcode: the stored value in irregular mode, otherwise the enabled items' texts
    ''' joined in master order. It then optionally appends the election ID and adds the configured
    ''' prefix and suffix. It returns an empty string on any length mismatch or error, after showing
    ''' a message.
    ''' </summary>
    Private Function getBarcodeText(ByRef datVoter As DataRow, ByVal intElectionID As Integer) As String
        Dim retText As String = String.Empty

        ' The local mException is Nothing, so the barcode master is reloaded on every call.
        Dim mException As MessageDialogErrorException = Nothing
        If mException Is Nothing Then
            GetMasterDataBarcode()
        End If

        ' A missing row gives an empty barcode without any message.
        If datVoter Is Nothing = True Then
            '何もせず正常終了
            Return String.Empty
        End If

        '実行
        Try
            '■不規則バーコード利用時
            If IrregularBarcode = True Then
                '別仕様のため空文字列はありえない
                retText = GetString(datVoter("バーコード"))
            End If

            '■標準バーコード
            If retText.Length < 1 Then

                For i As Integer = 0 To Mstバーコード項目.Length - 1

                    Dim text As String = Nothing

                    If Mstバーコード項目使用可否(i) = True Then
                        Dim getLong As Long = Long.MinValue

                        Select Case Mstバーコード項目(i)

                            Case BarcodeItemKind.投票区コード
                                ' The district code is trimmed and padded with zeros to the
                                ' format's length, so format 0000 with code 12 gives 0012.
                                text = GetString(datVoter("投票区コード")).Trim.PadLeft(Mstバーコード書式(i).Length, "0"c)

                            Case BarcodeItemKind.簿冊番号
                                text = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("簿冊番号")), Mstバーコード書式(i))

                            Case BarcodeItemKind.頁番号
                                text = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("頁番号")), Mstバーコード書式(i))

                            Case BarcodeItemKind.行番号
                                text = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("行番号")), Mstバーコード書式(i))

                            Case BarcodeItemKind.性別コード
                                text = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("性別")), Mstバーコード書式(i))

                            Case BarcodeItemKind.執行日ID

                                text = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("執行日ID")), Mstバーコード書式(i))

                            Case BarcodeItemKind.個人番号
                                text = AppGlobal.Format.ToStringNumber(Me.GetLong(datVoter("個人番号")), Mstバーコード書式(i))

                            Case BarcodeItemKind.名簿区分
                                Dim ret As Integer = GetInteger(datVoter("名簿区分"))

                                ' The roster kind becomes its mapped text. With no match, text
                                ' stays Nothing and the item adds nothing.
                                For n As Integer = 0 To Mstバーコード名簿区分.Length - 1
                                    If ret = Mstバーコード名簿区分(n).Code Then
                                        text = Mstバーコード名簿区分(n).Text
                                        Exit For
                                    End If
                                Next

                            ' yyyyMMdd has 8 characters. Longer formats pad it with zeros on the
                            ' left; shorter ones keep the rightmost characters, so a 6-character
                            ' format keeps yyMMdd.
                            Case BarcodeItemKind.執行日西暦
                                '執行日
                                text = AppGlobal.Format.ToGG(GetDate(datVoter("執行日")), "yyyyMMdd")

                                Dim size As Integer = Mstバーコード書式(i).Length
                                Select Case size
                                    Case Is > 8
                                        text = text.PadLeft(size, "0"c)
                                    Case 8
                                        '実体と同じ

                                    Case Else
                                        '実体の右側の部分
                                        text = text.Substring(text.Length - size, size)
                                End Select

                            ' gyyMMdd with a numeric era has 7 characters. Longer formats pad it
                            ' with zeros on the left; shorter ones keep the rightmost characters,
                            ' so a 6-character format drops the era digit.
                            Case BarcodeItemKind.執行日和暦
                                '執行日
                                text = AppGlobal.Format.ToJP(GetDate(datVoter("執行日")), "gyyMMdd", EraNameTextKind.NUMBER)

                                Dim size As Integer = Mstバーコード書式(i).Length
                                Select Case size
                                    Case Is > 7
                                        text = text.PadLeft(size, "0"c)
                                    Case 7
                                        '実体と同じ
                                    Case Else
                                        '実体の右側の部分
                                        text = text.Substring(text.Length - size, size)
                                End Select

                            Case Else
                                '何もしない

                        End Select

                    End If

                    ' If any item's text length differs from its format length, the whole barcode
                    ' is dropped with a message. An example is 4 characters against a 3-character
                    ' format.
                    If text Is Nothing = False Then
                        If text.Length <> Mstバーコード書式(i).Length Then

                            '指定桁数に収まりきる値が設定されていない

                            ShowErrorBox( _
                                AppGlobal.User, _
                                "バーコードに変換できない値が設定されています。↓" & _
                                "次の値は指定された範囲に桁数を整えることができません。↓" & _
                                Mstバーコード項目(i).ToString & "(" & text & ")")

                            text = Nothing
                            retText = String.Empty
                            Return retText

                        Else
                            retText &= text
                        End If
                    End If

                Next

            End If

            ' The election ID is appended only when BarcodeUseElectionID is ALWAYS, and a negative
            ' ID is replaced by 0.
            Dim idUse As Boolean = False
            '選挙IDを利用
            Select Case AppGlobal.System.BarcodeUseElectionID
                Case UseIDKind.ALWAYS
                    idUse = True
                Case Else
                    idUse = False
            End Select

            If idUse = True Then
                If intElectionID < 0 Then
                    intElectionID = 0
                End If
                retText &= AppGlobal.Format.ToStringNumber(intElectionID, BARCODE_ELECTION_ID_FORMAT)
            End If

            ' The configured prefix and suffix wrap the barcode after the election ID has been
            ' added.
            If AppGlobal.System.BarcodeCharBefore.Length > 0 Then
                retText = AppGlobal.System.BarcodeCharBefore & retText
            End If
            If AppGlobal.System.BarcodeCharAfter.Length > 0 Then
                retText &= AppGlobal.System.BarcodeCharAfter
            End If

        Catch ex As Exception
            ' Any other error is shown, and an empty barcode is returned.
            MyBase.ShowErrorBox(AppGlobal.User, "バーコードの情報取得中にエラーが発生しました。", ex)
            retText = String.Empty
        End Try

        Return retText
    End Function

    ''' <summary>
    ''' Loads the barcode layout and the roster kind texts, then computes DigitNumBarcode. It
    ''' returns False with no database or on a query error; on error it also empties the item arrays
    ''' and clears IrregularBarcode.
    ''' </summary>
    Protected Function GetMasterDataBarcode() As Boolean

        If AppGlobal.DB Is Nothing Then
            Return False
        End If

        ' The local exception makes each later stage skip after an earlier one fails.
        Dim mException As MessageDialogErrorException = Nothing
        Dim sql As String = String.Empty
        Dim dt As DataTable = Nothing

        '▼バーコード項目取得
        If mException Is Nothing Then
            sql = "SELECT " & _
                    "[CodeI]AS[項目]," & _
                    "[DataS]AS[書式]," & _
                    "[DataI]AS[設定順]" & _
                    " FROM [バーコード設計マスタ]" & _
                    " ORDER BY [DataI]ASC,[CodeI]ASC;"
            Try
                dt = AppGlobal.DB.GetDataTable(sql)

                ' Cleared before the scan, so only an enabled IRREGULAR row turns it on.
                IrregularBarcode = False

                If dt.Rows.Count > 0 Then

                    ReDim Mstバーコード項目(dt.Rows.Count - 1)
                    ReDim Mstバーコード書式(dt.Rows.Count - 1)
                    ReDim Mstバーコード項目使用可否(dt.Rows.Count - 1)

                    For i As Integer = 0 To dt.Rows.Count - 1

                        ' A row that fails to convert becomes a disabled NONE item instead of
                        ' stopping the load.
                        Try
                            Mstバーコード項目(i) = GetInteger(dt.Rows(i)("項目"))
                            Mstバーコード書式(i) = GetString(dt.Rows(i)("書式"))
                            Mstバーコード項目使用可否(i) = Not IsDBNull(dt.Rows(i)("設定順"))
                        Catch ex As Exception
                            Mstバーコード項目(i) = BarcodeItemKind.NONE
                            Mstバーコード書式(i) = String.Empty
                            Mstバーコード項目使用可否(i) = False
                        End Try

                        ' The flag follows this row's enabled state. If several IRREGULAR rows
                        ' exist, the last one decides.
                        If Mstバーコード項目(i) = BarcodeItemKind.IRREGULAR Then
                            IrregularBarcode = Mstバーコード項目使用可否(i)
                        End If

                    Next

                Else
                    ' Zero-length arrays make the item loops in getBarcodeText and below run no
                    ' times.
                    ReDim Mstバーコード項目(-1)
                    ReDim Mstバーコード書式(-1)
                    ReDim Mstバーコード項目使用可否(-1)

                End If

                ' Clearing sql on success means the final error box shows only a statement that
                ' actually failed.
                sql = String.Empty
            Catch ex As MessageDialogErrorException
                mException = ex
            Catch ex As Exception
                mException = New ExceptionDbSelect(ex.Message, ex)
            Finally
                If dt Is Nothing = False Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try
        End If

        '▼名簿区分
        If mException Is Nothing = True Then

            '桁数を知る
            Dim digit As Integer = 1
            ' Width of the roster kind text: 1 unless a 名簿区分 item exists, in which case its format
            ' length is used.
            For i As Integer = 0 To Mstバーコード項目.Length - 1
                If Mstバーコード項目(i) = BarcodeItemKind.名簿区分 Then
                    digit = Mstバーコード書式(i).Length
                    Exit For
                End If
            Next

            ' The system data kind picks the roster kind codes: a single code from 1 to 4, or 0
            ' and 9 by default.
            Select Case AppGlobal.System.SystemData
                Case SystemDataKind.農業委員会
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = 1
                Case SystemDataKind.海区
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = 2
                Case SystemDataKind.財産区
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = 3
                Case SystemDataKind.土地改良区
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = 4
                Case Else
                    ReDim Mstバーコード名簿区分(1)

                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = 0
                    Mstバーコード名簿区分(1) = New CodeItemInteger
                    Mstバーコード名簿区分(1).Code = 9

            End Select

            ' The default text is the code padded with zeros to the width, so a width of 2 turns 9
            ' into 09.
            For i As Integer = 0 To Mstバーコード名簿区分.Length - 1
                Mstバーコード名簿区分(i).Text = Mstバーコード名簿区分(i).Code.ToString.PadLeft(digit, "0"c)
            Next

            ' Rows of the host conversion master override the text of matching codes. Codes
            ' without a row keep their padded default.
            sql = "SELECT [CodeS]AS[内部コード],[DataS]AS[ホストコード] FROM [ホスト変換名簿区分マスタ] WHERE "
            If Mstバーコード名簿区分.Length > 0 Then
                sql &= "[CodeS] IN ("
                For i As Integer = 0 To Mstバーコード名簿区分.Length - 1
                    If i > 0 Then
                        sql &= ",'" & Mstバーコード名簿区分(i).Code & "'"
                    Else
                        sql &= "'" & Mstバーコード名簿区分(i).Code & "'"
                    End If
                Next
                sql &= ")"
            Else
                sql &= "[CodeS]='" & Mstバーコード名簿区分(0).Code & "'"
            End If
            sql &= " ORDER BY [CodeS]ASC;"
            Try
                dt = AppGlobal.DB.GetDataTable(sql)

                If dt.Rows.Count > 0 Then

                    Dim item As Integer

                    For i As Integer = 0 To dt.Rows.Count - 1
                        item = GetInteger(dt.Rows(i)("内部コード"))
                        For n As Integer = 0 To Mstバーコード名簿区分.Length - 1
                            If item = Mstバーコード名簿区分(n).Code Then
                                ' The host code is trimmed and padded with zeros to the same
                                ' width.
                                Mstバーコード名簿区分(n).Text = GetString(dt.Rows(i)("ホストコード")).Trim.PadLeft(digit, "0"c)
                                Exit For
                            End If
                        Next
                    Next

                End If
                sql = String.Empty
            Catch ex As MessageDialogErrorException
                mException = ex
            Catch ex As Exception
                mException = New ExceptionDbSelect(ex.Message, ex)
            Finally
                If dt Is Nothing = False Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try

        End If

        '▼バーコードの総桁数
        DigitNumBarcode = 11
        ' Starts from the default of 11 set just above, which stays when loading failed or there
        ' are no items. Otherwise the enabled format lengths are summed, so formats 000, 00 and
        ' 0000 give 9. An enabled IRREGULAR item replaces the sum with its own length and ends the
        ' loop.
        If mException Is Nothing _
        AndAlso Mstバーコード項目.Length > 0 Then
            Dim isIrregular As Boolean = False

            DigitNumBarcode = 0
            For i As Integer = 0 To Mstバーコード書式.Length - 1
                If Mstバーコード項目使用可否(i) = True Then
                    Select Case Mstバーコード項目(i)
                        Case BarcodeItemKind.NONE
                            '何もしない

                        Case BarcodeItemKind.IRREGULAR
                            isIrregular = True
                            DigitNumBarcode = Mstバーコード書式(i).Length
                            Exit For

                        Case Else
                            DigitNumBarcode += Mstバーコード書式(i).Length
                    End Select
                End If
            Next
        End If
        ' When the election ID is used, its format length is added, for example 2 for the format
        ' 00.
        Select Case AppGlobal.System.BarcodeUseElectionID
            Case UseIDKind.ALWAYS
                DigitNumBarcode += BARCODE_ELECTION_ID_FORMAT.Length
            Case Else
                '何もしない
        End Select

        '終了
        If mException Is Nothing = False Then
            '例外があるのなら台帳のないという事なので
            If AppGlobal.DB.IsCreated = True Then
                ShowErrorBox(AppGlobal.User, "マスターデータの取得中にエラーが発生しました。", mException, sql)
            End If

            ' Emptied arrays leave getBarcodeText with no standard items, so it returns only the
            ' optional election ID and prefix and suffix.
            ReDim Mstバーコード項目(-1)
            ReDim Mstバーコード書式(-1)
            ReDim Mstバーコード項目使用可否(-1)

            IrregularBarcode = False

            Return False
        End If

        Return True
    End Function

#End Region


End Class
