' Produces a one-person proxy-voting clerical record from a small form whose three buttons print,
' preview or just close. Print and preview set p_pre and call PrintData, which runs CreateTempData
' and then calls AcPrint only if data was written. CreateTempData reads the voter named by p_pNo,
' p_sDayVal and p_Mkbn, together with the matching live vote record, from the main database. It
' then appends one row to a table in a newly created print database. The shared errorNo field
' records which stage was running, so PrintData's handler can choose the message and close the
' print connection.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports vb = Microsoft.VisualBasic

Partial Public Class _35_代理投票事務処理簿
    Inherits 帳票_Basis

    '============================================================================
    '	機能　　：代理投票事務処理簿を出力する
    '	処理概要：
    '	備考　　：
    '	戻り値　：
    '----------------------------------------------------------------------------
    '	履歴　　：2003/03/06
    '============================================================================

    '印刷プレビュー
    '   p_pre=0：プレビューしない
    '   p_pre=1：プレビューする
    Public p_pre As Short = 0

    '個人を一意に特定する情報が渡される
    '-------------------------------------
    '   p_pNo：  個人番号
    '   p_sDayVal：執行日
    '   p_Mkbn：  名簿区分
    '-------------------------------------
    Public p_pNo As String = ""
    ''' <summary>
    ''' Left at Date.MinValue if the caller never sets it; the query's execution-date filter then
    ''' uses that value unchanged.
    ''' </summary>
    Public p_sDayVal As Date = Date.MinValue
    Public p_Mkbn As String

    '印刷データベース
    Private F_TEMP_TBL As String    'テンポラリテーブル

    '取得したSQL文
    Private MySql As String
    Private Syori As Short

    Private mDatabase As clsOperateMDB  '印刷データベース 
    ''' <summary>
    ''' The adapter, data set and table persist across print runs; CreateTempData clears and refills
    ''' the table on each call.
    ''' </summary>
    Private mAdapter As New OleDbDataAdapter
    Private mDataSet As New DataSet
    Private mDataTable As New DataTable
    Private mDataRow As DataRow

    Private SenkyoInf() As ElectionData
    ''' <summary>
    ''' Holds GetUpperBound(0), one less than the number of entries; for example, three elections
    ''' give 2.
    ''' </summary>
    Private mSenCNT As Short

    ''' <summary>
    ''' Set to 2 while querying the main database, 1 while creating and opening the print database,
    ''' and 3 while writing the row; PrintData's catch block reads it.
    ''' </summary>
    Private errorNo As Short                        'エラー発生ポイント

    '============================================================================
    '	機能　　：ボタン　クリック処理
    '	処理概要：
    '	備考　　：
    '	戻り値　：
    '----------------------------------------------------------------------------
    '	履歴　　：2003/03/06
    '============================================================================
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click, _Command1_2.Click
        Dim Index As Short
        ' If no sender matches, Index keeps its default of 0.
        If eventSender.Equals(_Command1_0) Then
            Index = 0
        ElseIf eventSender.Equals(_Command1_1) Then
            Index = 1
        ElseIf eventSender.Equals(_Command1_2) Then
            Index = 2
        End If
        ' Case 2 does nothing, so the third button only closes; the form closes after every
        ' button, including after print or preview.
        Select Case Index
            Case 0
                '印刷プレビューしない
                p_pre = 0
                ' PrintData catches its own exceptions, so the cursor is restored to Arrow
                ' afterwards.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Call PrintData()
                System.Windows.Forms.Cursor.Current = Cursors.Arrow
            Case 1
                '印刷プレビューする
                p_pre = 1
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Call PrintData()
                System.Windows.Forms.Cursor.Current = Cursors.Arrow
            Case 2
        End Select
        Me.Close()
    End Sub

    Private Sub Command1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _Command1_0.KeyUp, _Command1_1.KeyUp, _Command1_2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Enter on a focused button raises its Click through PerformClick, so keyboard and mouse
        ' share Command1_Click.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            If eventSender.Equals(_Command1_0) Then
                _Command1_0.PerformClick()
            ElseIf eventSender.Equals(_Command1_1) Then
                _Command1_1.PerformClick()
            ElseIf eventSender.Equals(_Command1_2) Then
                _Command1_2.PerformClick()
            End If
        End If
    End Sub

    Private Sub _35_代理投票事務処理簿_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Releases the error box set up by InitializeErrorBox in Load.
        DisposeErrorBox()
    End Sub

    '============================================================================
    '	機能　　：フォームロード　処理
    '	処理概要：各種テーブルオープン処理
    '	備考　　：
    '	戻り値　：
    '----------------------------------------------------------------------------
    '	履歴　　：2003/03/06
    '============================================================================
    Private Sub _35_代理投票事務処理簿_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SenkyoInf() As ElectionData
        Dim fa As FormBasisAccept
        Dim c As System.Windows.Forms.Control
        ' Theme colours are applied only when the owner is a FormBasisAccept; otherwise the
        ' designer colours stay.
        If Me.Owner IsNot Nothing AndAlso TypeOf Me.Owner Is FormBasisAccept Then
            fa = DirectCast(Me.Owner, FormBasisAccept)
            Me.BackColor = fa.ThemaSubBackColor
            For Each c In Me.Controls
                If TypeOf c Is ControlBasisButton Then
                    Dim Button As ControlBasisButton = DirectCast(c, ControlBasisButton)
                    Button.BackColor = fa.ThemaColor
                    Button.ForeColor = fa.ThemaSubForeColor
                    Button.BackFocus = fa.ThemaColor
                    Button.ForeFocusColor = fa.ThemaFocusColor
                End If
            Next
        End If

        ' Must run before any ShowErrorBox call, including those in GetBarInf handling and
        ' PrintData.
        Call MyBase.InitializeErrorBox(Me, AppGlobal.System)
        '各登録者数(MAX 7人)取得
        SenkyoInf = AppGlobal.Election.GetElectionDataArray    'SELECT文実行
        mSenCNT = SenkyoInf.GetUpperBound(0)           '登録人数

        'バーコード設定情報の取得()
        Try
            ' A failure here is reported, but loading continues and the form stays usable.
            Call GetBarInf()
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "バーコード設定情報の取得中にエラーが発生しました。", ex)
        End Try
        Syori = 0
    End Sub

    Private Sub PrintData()
        ' Disabling the form blocks further clicks while printing; it is re-enabled on both the
        ' normal and error paths.
        Me.Enabled = False

        Try
            ' AcPrint runs only when data was written, and the completion message appears only for
            ' direct printing that AcPrint reports as successful.
            If CreateTempData() = True Then
                If AcPrint("09_代理投票事務処理簿", p_pre, 1) = True Then
                    If p_pre = 0 Then
                        ShowInformationBox(Me, "出力しました。")
                    End If
                End If
            End If
        Catch ex As Exception
            If errorNo = 1 Then
                ShowErrorBox(AppGlobal.User, "印刷用MDB操作中にエラーが発生しました。", ex)
                ' Stage 1 can fail before OpenConnection finishes, so both the database object and
                ' its connection are checked before closing.
                If mDatabase IsNot Nothing AndAlso mDatabase.mConnection IsNot Nothing Then
                    mDatabase.mConnection.Close()
                End If
            End If
            If errorNo = 2 Then
                ' The failing SQL text is attached to the message when one was built.
                If MySql <> "" Then
                    ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", ex, MySql)
                Else
                    ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", ex)
                End If
                If mDatabase IsNot Nothing Then
                    mDatabase.mConnection.Close()
                End If
            End If
            If errorNo = 3 Then
                ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。", ex)
                If mDatabase IsNot Nothing Then
                    mDatabase.mConnection.Close()
                End If
            End If
            Me.Enabled = True
        End Try
        Me.Enabled = True
    End Sub


    '============================================================================
    '	機能　　：印刷用データ作成
    '	処理概要：
    '	備考　　：
    '	戻り値　：
    '----------------------------------------------------------------------------
    '	履歴　　：2003/03/03
    '============================================================================
    Private Function CreateTempData() As Boolean
        Dim iLoop As Short
        Dim ret As Object
        Dim s As String
        Dim buff() As String

        Dim MyCommand As OleDbCommand

        'メニュー件数取得
        Dim Index As Short
        Dim cnt As Integer

        ' Query stage; failures inside the retry loop are shown there and do not reach PrintData's
        ' handler.
        errorNo = 2

        '取得用SQL文の編集
        MySql = "SELECT DISTINCT 選挙人台帳.*, 投票情報.代理補助者氏名１, 投票情報.代理補助者氏名２"
        MySql = MySql & ", 代理事由マスタ.c_data AS 代理事由名"
        MySql = MySql & ", 投票区マスタ.c_data AS 投票区名"
        MySql = MySql & " FROM ((選挙人台帳 INNER JOIN 投票情報"
        MySql = MySql & " ON 選挙人台帳.個人番号 = 投票情報.個人番号"
        MySql = MySql & " AND 選挙人台帳.名簿区分 = 投票情報.名簿区分"
        MySql = MySql & " AND 選挙人台帳.執行日 = 投票情報.執行日)"
        MySql = MySql & " LEFT JOIN 代理事由マスタ ON 代理事由マスタ.c_key = 投票情報.代理事由)"
        MySql = MySql & " LEFT JOIN 投票区マスタ ON 投票区マスタ.c_key = 選挙人台帳.投票区コード"
        ' The inner join pairs ledger and vote rows on person number, list class and execution
        ' date. The left joins add the reason and district names, so a voter whose code is missing
        ' from a master table is still returned with a null name.
        MySql = MySql & " WHERE 選挙人台帳.執行日 =" & GetSqlDayValue(p_sDayVal) & ""
        ' Val turns the number text into a numeric literal; for example, "00123" becomes 123 and
        ' non-numeric text becomes 0.
        MySql = MySql & " AND 選挙人台帳.個人番号 =" & Val(p_pNo)
        ' Single quotes are doubled so the value cannot end the SQL string early.
        MySql = MySql & " AND 選挙人台帳.名簿区分 ='" & Replace(p_Mkbn, "'", "''") & "'"

        '2007/11/27 表示されているコード 編集  -------------------------------------------->>>>>
        MySql = MySql & " AND 投票情報.取消日時 IS NULL"
        MySql = MySql & " AND 投票情報.投票方法 = '3'"
        MySql = MySql & " AND 投票情報.投票状態 IN ('1','2','6','7');"
        '<<<<------------------------------------------------------------------------------

        'SQL文の実行
        Dim ErrCode As Integer
        Dim oTable As DataTable = Nothing
        cnt = Integer.MinValue
        ' Retry loop: a successful read leaves ErrCode at MinValue and exits. A
        ' MessageDialogErrorException supplies a database index, and the loop repeats only when
        ' SwitchAliveDatabase returns Yes.
        Do
            ErrCode = Integer.MinValue
            Try
                oTable = AppGlobal.DB.GetDataTable(MySql)
                cnt = oTable.Rows.Count
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", ex, MySql)
                '戻り値を初期化
                cnt = Integer.MinValue
                'テーブルオブジェクトの解放
                If oTable IsNot Nothing Then
                    oTable.Dispose()
                    oTable = Nothing
                End If
                If TypeOf ex Is MessageDialogErrorException Then
                    ErrCode = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            End Try
            If ErrCode = Integer.MinValue OrElse SwitchAliveDatabase(ErrCode) <> System.Windows.Forms.DialogResult.Yes Then
                Exit Do
            End If
            ' Reset so a retry starts from the failure marker.
            cnt = Integer.MinValue
        Loop
        ' MinValue means the read failed (already reported) and 0 means no matching record, which
        ' shows message A015; either way nothing is printed.
        If cnt <= 0 Then
            CreateTempData = False
            If cnt = 0 Then
                ShowInformationBox(Me, gMsgBox("", "A015", Index))
            End If
            '2007/04/24 解放処理追加 -------------------------------------------------------------->>>>>
            If oTable IsNot Nothing Then
                oTable.Dispose()
                oTable = Nothing
            End If
            ''<<<<------------------------------------------------------------------------------------
            Exit Function
        End If

        '印刷データベースのパスを作成
        errorNo = 1
        PrnDbName = CreateReportFile("printdborg1")

        'OPEN文の実行(印刷データベースをＯＰＥＮ)
        mDatabase = New clsOperateMDB
        mDatabase.OpenConnection(PrnDbName)

        'テンポラリの出力先テーブル名設定  (不在者投票)
        F_TEMP_TBL = "TBL_SNKP211k"

        'OPEN文の実行(出力ファイルテーブルオープン)
        mDataTable.Clear()

        'データセットに台帳ファイルのテーブルをセット
        MySql = "SELECT * FROM " & F_TEMP_TBL & ";"
        ' Loads the existing rows of the output table so that the command builder can derive an
        ' INSERT from this SELECT.
        MyCommand = New OleDbCommand(MySql, mDatabase.mConnection)
        mAdapter.SelectCommand = MyCommand
        Call mAdapter.Fill(mDataSet, F_TEMP_TBL)
        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        'データの書込み
        errorNo = 3

        ' Eight slots are allocated, but only the first four (district, book, page, line) feed the
        ' list number.
        ReDim buff(7)
        'リスト番号の編集
        s = ""
        ' Only the first result row is used; any further rows are ignored.
        buff(0) = DispString(oTable.Rows(0).Item("投票区コード"), 1, 0)
        buff(1) = DispString(oTable.Rows(0).Item("簿冊番号"), 1, 0)
        buff(2) = DispString(oTable.Rows(0).Item("頁番号"), 1, 0)
        buff(3) = DispString(oTable.Rows(0).Item("行番号"), 1, 0)
        s = MakeListNumber(buff, True)
        ' Caps the list number at 13 characters and then drops a trailing hyphen; for example, a
        ' 15-character number cut to 13 that ends in "-" becomes 12 characters.
        If Len(s) > 13 Then
            s = vb.Left(s, 13)
        End If
        If vb.Right(s, 1) = "-" Then
            s = vb.Left(s, vb.Len(s) - 1)
        End If
        mDataRow = mDataTable.NewRow

        'タイトルとリスト番号をセット
        mDataRow.Item("TP_PrnDay") = PrintTime(0)               '印刷月日
        mDataRow.Item("TP_TOKn") = DispString(oTable.Rows(0).Item("投票区コード"), 1, 0)   '投票区CODE
        mDataRow.Item("TP_TOK") = DispString(oTable.Rows(0).Item("投票区名"), 1, 0)      '投票区名
        mDataRow.Item("TP_s_key") = s                               '投票人の表示

        mDataRow.Item("TP_kana") = DispString(oTable.Rows(0).Item("カナ氏名"), 1, 0)    '氏名
        mDataRow.Item("TP_kanji") = DispString(oTable.Rows(0).Item("漢字氏名"), 1, 0)      '氏名
        ' Any value other than 1, including zero, is printed as 女.
        mDataRow.Item("TP_sex") = IIf(DispNumber(oTable.Rows(0).Item("性別")) = 1, "男", "女")  '性別
        '2003/03/05 代理投票者の補助者名を追加 ---------------------->>>>>
        mDataRow.Item("TP_hoj1") = DispString(oTable.Rows(0).Item("代理補助者氏名１"), 1, 0)
        mDataRow.Item("TP_hoj2") = DispString(oTable.Rows(0).Item("代理補助者氏名２"), 1, 0)
        '2003/03/05 代理投票者の補助者名を追加 ---------------------->>>>>

        mDataRow.Item("TP_jiyu") = DispString(oTable.Rows(0).Item("代理事由名"), 1, 0)             '事由

        ' All seven election columns are filled with empty strings.
        For iLoop = 1 To 7
            mDataRow.Item("TP_SENK" & iLoop) = ""
        Next

        mDataTable.Rows.Add(mDataRow)

        Dim MyBuilder As OleDbCommandBuilder
        ' The builder generates the INSERT that Update uses to write the single added row to the
        ' print database.
        MyBuilder = New OleDbCommandBuilder(mAdapter)
        ret = mAdapter.Update(mDataSet, F_TEMP_TBL)

        ' Clears and reloads the table so that the in-memory copy matches what was written.
        mDataTable.Clear()
        mAdapter.Fill(mDataSet, F_TEMP_TBL)
        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        'CLOSE文の実行(各テーブルのクローズ)
        MyBuilder.Dispose()
        MyCommand.Dispose()
        ' The success result is set before the print connection closes, and AcPrint then reads the
        ' closed file.
        CreateTempData = True

        'DB接続クローズ処理 2004/01/26-------------------------->>>>>
        Call mDatabase.mConnection.Close()
        ''<<<<------------------------------------------------------------------

    End Function

End Class
