Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Text
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal

Partial Public Class 上流連携_ACT期日前S連携
	Inherits 上流連携_Basis

    ''' <summary>
    ''' Replaces the stored connection settings in every database connection. Each transaction is
    ''' paired with its command by index, all with Serializable isolation. On each connection the
    ''' old 汎用マスタ rows for the connection-info ID are deleted, then every statement from 接続情報登録Sql
    ''' is run. All transactions are committed when no error was recorded, otherwise all are rolled
    ''' back. The connection is then closed, commands and transactions are disposed, and a message
    ''' box is shown. Returns True only when no error was recorded.
    ''' </summary>
    Private Function 接続情報更新(ByRef obj接続情報 As st接続情報) As Boolean

        Dim ex As Exception = Nothing
        Dim cmd As DbCommand = Nothing
        Dim strSql As String
        Dim rc As Integer
        Dim lstSql As List(Of String)
        Dim tran() As DbTransaction = Nothing
        Dim cmds() As DbCommand = Nothing

        lstSql = 接続情報登録Sql(obj接続情報)

        Try
            AppGlobal.DB.OpenConnection(False)
            ' The command array is indexed with the transaction array's bounds, so GetDataCommand
            ' must return at least as many commands as there are transactions, in matching order.
            tran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmds = AppGlobal.DB.GetDataCommand

            For ii As Integer = 0 To tran.Length - 1
                cmds(ii).Transaction = tran(ii)
            Next

            ' The same delete-then-insert runs on every connection, so each database ends up with
            ' the same set of rows.
            For ii As Integer = 0 To tran.Length - 1
                cmd = cmds(ii)

                '***** 連携ＤＢ ＊＊＊
                strSql = "DELETE FROM 汎用マスタ " _
                       & "WHERE [ID] = " & GetSqlStringValue(汎用マスタID_アクト社期日前Ｓ連携用接続情報)
                cmds(ii).CommandText = strSql
                ' The delete count is not checked, because zero rows is normal when nothing has
                ' been registered yet.
                rc = cmds(ii).ExecuteNonQuery

                For Each strSql In lstSql
                    cmds(ii).CommandText = strSql
                    rc = cmds(ii).ExecuteNonQuery
                    ' Each insert must affect exactly one row. Any other count is recorded in ex
                    ' instead of being thrown, and the commit block below then chooses Rollback.
                    If rc <> 1 Then
                        ex = New Exception("連携ＤＢ情報の更新で登録件数に不整合がありました。")
                        Exit For
                    End If
                Next
            Next
        Catch ex2 As Exception
            ex = ex2
        End Try

        ' The Commit-or-Rollback choice comes from the single shared ex, so one error on any
        ' connection rolls back every connection.
        Try
            If Not tran Is Nothing Then
                For ii As Integer = 0 To tran.Length - 1
                    If IsNothing(ex) Then
                        tran(ii).Commit()
                    Else
                        tran(ii).Rollback()
                    End If
                Next
            End If
        Catch ex2 As Exception
            ' A failure while committing or rolling back only replaces ex when no earlier error
            ' exists, so the first cause is the one reported.
            If IsNothing(ex) Then
                ex = New Exception("接続情報の更新確定処理でエラーが発生しました。")
            End If
        End Try
        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If Not cmds Is Nothing Then
            For ii As Integer = 0 To cmds.Length - 1
                cmds(ii).Dispose()
                cmds(ii) = Nothing
            Next
            cmds = Nothing
        End If

        If Not tran Is Nothing Then
            For ii As Integer = 0 To tran.Length - 1
                tran(ii).Dispose()
                tran(ii) = Nothing
            Next
            tran = Nothing
        End If

        If Not IsNothing(ex) Then
            ' cmd is the last command assigned in the loop, or Nothing if the loop never ran. It
            ' is passed along with the exception.
            Call ShowErrorBox(AppGlobal.User, "接続情報の更新でエラーが発生しました。", ex, cmd)
        Else
            Call ShowInformationBox(Me, "接続情報を更新しました。")
        End If

        Return IsNothing(ex)

    End Function

    ''' <summary>
    ''' Blanks the four counters (read, normal, logical error, registration error) for each of the
    ''' four data kinds, plus the status label and progress bar. Runs on load and before each
    ''' import, so figures from an earlier run are never shown next to a new one.
    ''' </summary>
    Private Sub 件数クリア()

        lbl読込件数_各種マスタ.Text = ""
        lbl読込件数_選挙名.Text = ""
        lbl読込件数_投票.Text = ""
        lbl読込件数_有権者.Text = ""

        lbl正常件数_各種マスタ.Text = ""
        lbl正常件数_選挙名.Text = ""
        lbl正常件数_投票.Text = ""
        lbl正常件数_有権者.Text = ""

        lbl論理エラー件数_各種マスタ.Text = ""
        lbl論理エラー件数_選挙名.Text = ""
        lbl論理エラー件数_投票.Text = ""
        lbl論理エラー件数_有権者.Text = ""

        lbl登録エラー件数_各種マスタ.Text = ""
        lbl登録エラー件数_選挙名.Text = ""
        lbl登録エラー件数_投票.Text = ""
        lbl登録エラー件数_有権者.Text = ""

        lbl状態1.Text = ""
        pgb処理1.Value = 0

    End Sub

    ''' <summary>
    ''' mDbAct is disposed only when it was created, so closing the form before any connection
    ''' attempt does not fail.
    ''' </summary>
    Private Sub 上流連携_ACT期日前S連携_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not IsNothing(mDbAct) Then
            mDbAct.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Prepares the form without showing any messages. Controls stay disabled until a connection is
    ''' confirmed. The server master and the stored connection info are loaded, and any failure is
    ''' kept in mobjエラー情報 so the Shown handler can report it once the form is visible.
    ''' </summary>
    Private Sub 上流連携_ACT期日前S連携_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strMsg As String = ""
        Dim stErr As stエラー情報 = Nothing
        Dim stInfo As st接続情報 = Nothing

        If AppGlobal.DB Is Nothing Then
            Exit Sub
        End If

        Call InitializeErrorBox(Me, AppGlobal.System)

        cmdログ.Visible = False

        GrpSql.Enabled = False
        cmd接続.Enabled = False
        GroupBox1.Enabled = False
        cmd取込.Enabled = False
        cmdログ.Enabled = False

        cmb執行日.Items.Clear()

        ' The cancel button is placed exactly over the import button. 取り込み実行 swaps their
        ' visibility, so only one of the two is ever visible at that spot.
        With cmd中止
            .Top = cmd取込.Top
            .Left = cmd取込.Left
            .Visible = False
        End With

        Call 件数クリア()
        Call 接続情報クリア()

        ' The calls are chained: connection info is read only if the server master loaded, and the
        ' first failure stays in mobjエラー情報.
        mobjエラー情報 = Serverマスタ取得()

        If Not mobjエラー情報.Isエラー Then
            mobjエラー情報 = 接続情報取得(stInfo)
            If Not mobjエラー情報.Isエラー Then
                Call 接続情報表示(stInfo)
            End If
        End If

        If mobjエラー情報.Isエラー Then
            strMsg = mobjエラー情報.strメッセージ
        End If
        mFlagEdit = False
        Call 画面状態設定(enm画面状態.接続情報変更)

    End Sub

    ''' <summary>
    ''' Reports any error deferred from Load. Otherwise it enables the connection controls and, when
    ''' a server name is stored, validates the stored settings and tries to connect straight away. A
    ''' successful connection moves the screen to 接続確認済み and sets up the import options. A failed
    ''' one returns the screen to 接続情報変更 for editing.
    ''' </summary>
    Private Sub 上流連携_ACT期日前S連携_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim strMsg As String = Nothing

        If mobjエラー情報.Isエラー Then
            Call ShowErrorBox(AppGlobal.User, mobjエラー情報.strメッセージ, mobjエラー情報.objException, mobjエラー情報.strエラーSql)
            Exit Sub
        End If

        GrpSql.Enabled = True
        cmd接続.Enabled = True

        Dim stInfo As st接続情報 = Nothing

        strMsg = Nothing
        ' An empty server name means no settings are stored, so the user is left to type them in.
        ' No connection attempt is made.
        If TxtSqlServer.Text = "" Then
            TxtSqlServer.Focus()
            Exit Sub
        End If

        strMsg = 接続情報入力チェック(stInfo)

        If strMsg <> "" Then
            strMsg = "登録済みの連携ＤＢ情報に異常があります。↓" & strMsg
            Call ShowErrorBox(AppGlobal.User, strMsg)
            Exit Sub
        End If

        Call 画面状態設定(enm画面状態.接続確認中)

        If 接続実行(stInfo) Then
            Call 画面状態設定(enm画面状態.接続確認済み)
            Call 取り込み状態設定()
        Else
            Call 画面状態設定(enm画面状態.接続情報変更)
            Return
        End If

    End Sub

    ''' <summary>
    ''' Runs one import. At least one data kind must be ticked, and the user must confirm. The
    ''' screen is locked in 接続確認中 while the import runs. A header (start time, target server and
    ''' catalog, execution date) is written to a new import log. 取り込み実行 runs, and a footer records
    ''' the end time and one of three outcomes: normal end, cancelled, or error with details. The
    ''' logs are closed and the result is shown.
    ''' </summary>
    Private Sub cmd取込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd取込.Click

        Dim stErr As stエラー情報 = Nothing
        Dim strMsg As String = ""

        件数クリア()

        If Not chk多目的マスタ.Checked AndAlso
                Not chk選挙情報マスタ.Checked AndAlso
                Not chk有権者データ.Checked AndAlso
                Not chk投票データ.Checked Then
            ShowInformationBox(Me, "取り込むデータを指定してください。")
            ' stErr serves only as a flag here. Setting Isエラー makes the next check return before
            ' anything runs.
            stErr.Isエラー = True
        End If

        If stErr.Isエラー Then
            Return
        End If

        Dim str執行日 As String = cmb執行日.Text

        strMsg = "指定されたＤＢから「" & str執行日 & "」のデータを取り込みます。"
        strMsg &= vbNewLine
        strMsg &= vbNewLine & "取り込みを開始して宜しいですか？"
        If Not ShowQuestionBox(Me, strMsg, False) Then
            Return
        End If

        Call 画面状態設定(enm画面状態.接続確認中)

        Dim dat執行日 As New Date
        Dim strKey執行日 = ""

        Me.Cursor = Cursors.WaitCursor

        ' The date and key left in these variables after this call are passed to 取り込み実行, where the
        ' key is used as the 名簿区分 for selecting elections.
        Call 執行日コンボ表示データ取得(dat執行日, strKey執行日)

        Dim sb As StringBuilder

        sb = New StringBuilder

        With sb
            .Append("取込開始日時" & vbTab & AppGlobal.Format.ToGG(Now, "yyyy/MM/dd HH:mm:ss"))
            .Append(vbNewLine & "取込対象ＤＢ" & vbTab & mobj接続情報.SqlServer & " " & mobj接続情報.SqlCatalog)
            .Append(vbNewLine & "取込対象執行日" & vbTab & cmb執行日.Text)
        End With

        ' The header is kept in mstrログヘッダー before sb is reused for the footer.
        mstrログヘッダー = sb.ToString

        ' A fresh log object is created for each run, so the log button always opens this run's
        ' files.
        mlog取り込み = New Cホストデータ取り込みログ
        With mlog取り込み
            .ファイル名指定初期設定(mstrログ名_取込, "")
            .単純ログ出力(sb.ToString)
        End With

        ' The registration-error log is created without a file name. It is closed afterwards only
        ' if a path was set during the import.
        mlog登録エラー = New Cホストデータ取り込みログ
        cmdログ.Visible = True

        stErr = 取り込み実行(dat執行日, strKey執行日)

        Me.Cursor = Cursors.Default

        With sb
            ' Setting Length to 0 empties the builder so the footer is written as a separate log
            ' entry after the header.
            .Length = 0
            .Append(vbNewLine & "取込終了日時" & vbTab & AppGlobal.Format.ToGG(Now, "yyyy/MM/dd HH:mm:ss"))
            If Not stErr.Isエラー Then
                ' With no error, mbln取込中止 tells a finished run from one stopped by the cancel
                ' button. Cancelling is therefore reported as a normal outcome, not as an error.
                If Not mbln取込中止 Then
                    .Append(vbNewLine & "処理結果" & vbTab & "正常終了")
                    処理状態表示("終了しました。")
                    strMsg = "データ取り込みが完了しました。"
                Else
                    .Append(vbNewLine & "処理結果" & vbTab & "中止")
                    処理状態表示("中止しました。")
                    strMsg = "データ取り込みを中止しました。"
                End If
            Else
                .Append(vbNewLine & "処理結果" & vbTab & "異常終了")
                .Append(vbNewLine & "エラー内容" & vbTab & stErr.strメッセージ)
                ' The SQL line and the exception details are added only when present. An error
                ' with just a message produces a shorter footer.
                If stErr.strエラーSql <> "" Then
                    .Append(vbNewLine & "実行SQL" & vbTab & stErr.strエラーSql)
                End If
                If Not IsNothing(stErr.objException) Then
                    .Append(vbNewLine & "メッセージ" & vbTab & stErr.objException.Message)
                    .Append(vbNewLine & "ソース" & vbTab & stErr.objException.Source)
                    .Append(vbNewLine & "スタックトレース" & vbTab & stErr.objException.StackTrace)
                End If
                処理状態表示("エラーが発生しました。")
            End If
        End With
        With mlog取り込み
            .単純ログ出力(sb.ToString)
            .ファイルClose()
        End With
        With mlog登録エラー
            If .パス_取込ログ <> "" Then
                .ファイルClose()
            End If
        End With

        If stErr.Isエラー Then
            エラーメッセージ表示(stErr)
        Else
            Call ShowInformationBox(Me, strMsg)
        End If

        ' The screen returns to the connected state, so another import can start without
        ' reconnecting.
        Call 画面状態設定(enm画面状態.接続確認済み)

    End Sub

    Private Sub cmd中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd中止.Click
        ' Only sets the flag; 取り込み実行 checks it before each stage. The import runs on the UI
        ' thread, so this click is handled only while messages are being pumped, for example
        ' through Application.DoEvents.
        mbln取込中止 = True
    End Sub

    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens the import log first, then the registration-error log, skipping any log that was never
    ''' created or never given a path.
    ''' </summary>
    Private Sub cmdログ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdログ.Click

        If Not IsNothing(mlog取り込み) AndAlso mlog取り込み.パス_取込ログ <> "" Then
            Call ログ表示(mlog取り込み.パス_取込ログ)
        End If
        If Not IsNothing(mlog登録エラー) AndAlso mlog登録エラー.パス_取込ログ <> "" Then
            Call ログ表示(mlog登録エラー.パス_取込ログ)
        End If

    End Sub


#Region "マスタデータ取得"

    ''' <summary>
    ''' Loads 14 code-to-text dictionaries in turn: one from 名簿区分マスタ and 13 from 汎用マスタ rows filtered
    ''' by ID. The first failure stops the chain and is returned, and dictionaries after that point
    ''' are left untouched.
    ''' </summary>
    Private Function 変換マスタ取得() As stエラー情報

        Dim stErr As stエラー情報

        stErr = New stエラー情報

        stErr = ServerマスタToDic("名簿区分マスタ", "c_key", "c_data", "", mdic名簿区分)

        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR2'", mdic選挙種別_選挙種別)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH16'", mdic施設区分_施設区分)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR5'", mdic交付区分_不在交付方法)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR7'", mdic投票区分_受付区分)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH04'", mdic投票事由_投票事由)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH03'", mdic投票方法_投票方法)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH09'", mdic請求区分_請求区分)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR4'", mdic請求区分_不在請求者区分)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH31'", mdic受理事由_不在受理結果)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH12'", mdic受理区分_投票状態)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH00'", mdic異動事由_異動事由)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH15'", mdic属性_選挙人属性)
        End If
        If Not stErr.Isエラー Then
            stErr = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH14'", mdic修正事由_修正理由)
        End If

        Return stErr

    End Function

    ''' <summary>
    ''' Builds "SELECT col1,col2 FROM table [WHERE cond] ORDER BY col1" and fills dic with col1 as
    ''' the key and col2 as the value. For example, ("汎用マスタ", "CodeS", "DataS", "ID = 'MCH16'")
    ''' gives "SELECT CodeS,DataS FROM 汎用マスタ WHERE ID = 'MCH16' ORDER BY CodeS". An empty strWhere
    ''' leaves out the WHERE clause.
    ''' </summary>
    Private Function ServerマスタToDic(ByVal strTable As String,
                                       ByVal str列1 As String,
                                       ByVal str列2 As String,
                                       ByVal strWhere As String,
                                       ByRef dic As Dictionary(Of String, String)) As stエラー情報

        Dim stErr As stエラー情報
        Dim dt As DataTable

        stErr = New stエラー情報
        dt = Nothing

        Dim strSql As String = ""

        strSql = "SELECT " & str列1 & "," & str列2
        strSql &= " FROM " & strTable
        If strWhere <> "" Then
            strSql &= " WHERE " & strWhere
        End If
        strSql &= " ORDER BY " & str列1

        ' The dictionary is cleared before the query, so a failed load leaves it empty or partly
        ' filled rather than holding old entries. This Clear sits outside the Try, so dic must not
        ' be Nothing.
        dic.Clear()

        Try
            dt = AppGlobal.DB.GetDataTable(strSql)
            With dt
                If .Rows.Count > 0 Then
                    For ii As Integer = 0 To .Rows.Count - 1
                        ' A repeated col1 value makes Add throw. The Catch turns that into an
                        ' error result, and the rows added before it remain in dic.
                        dic.Add(GetString(.Rows(ii)(str列1)), GetString(.Rows(ii)(str列2)))
                    Next
                End If
            End With
        Catch ex As Exception
            stErr.Isエラー = True
            stErr.strメッセージ = "サーバー側マスタデータの取得でエラーが発生しました。"
            stErr.strエラーSql = strSql
            stErr.objException = ex
        Finally
            ' The Finally disposes the table on both the success and error paths.
            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        Return stErr

    End Function

    ''' <summary>
    ''' Same result as ServerマスタToDic, but read row by row through the given OleDb command, with no
    ''' filter or ordering. Values pass through DbDataString with Nothing as the second argument.
    ''' The command's CommandText is overwritten.
    ''' </summary>
    Private Function MDBマスタ取得(ByRef cmdMdb As OleDbCommand,
                                   ByVal strTable As String,
                                   ByVal str列1 As String,
                                   ByVal str列2 As String,
                                   ByRef dic As Dictionary(Of String, String)) As stエラー情報

        Dim stErr As stエラー情報
        Dim rd As DbDataReader

        stErr = New stエラー情報
        rd = Nothing

        dic.Clear()

        Dim strSql As String = ""

        strSql = "SELECT " & str列1 & "," & str列2
        strSql &= " FROM " & strTable

        Try
            cmdMdb.CommandText = strSql
            rd = cmdMdb.ExecuteReader
            Do While rd.Read
                dic.Add(DbDataString(rd(str列1), Nothing), DbDataString(rd(str列2), Nothing))
            Loop

        Catch ex As Exception
            stErr.Isエラー = True
            stErr.strメッセージ = "指定されたＭＤＢからのマスタデータの取得でエラーが発生しました。"
            stErr.objException = ex
            stErr.strエラーSql = strSql
        End Try
        ' The reader is closed outside the Try, so it is released after an error in the read loop
        ' too. It stays Nothing if ExecuteReader itself failed.
        If Not rd Is Nothing Then
            rd.Close()
        End If

        Return stErr

    End Function

    ''' <summary>
    ''' Runs "select * from tormedex" on the given command and closes the reader without reading any
    ''' rows. Any exception goes to the caller, and CommandText is left changed.
    ''' </summary>
    Private Sub dummyread(ByRef cmdMdb As DbCommand)

        Dim rd As DbDataReader

        rd = Nothing

        Dim strSql As String = "select * from tormedex"
        cmdMdb.CommandText = strSql
        rd = cmdMdb.ExecuteReader
        rd.Close()

    End Sub

#End Region


#Region "取り込み"

    ''' <summary>
    ''' Opens the server connection, gets one command per connection, and starts a read on mDbAct
    ''' through CDbRead. The resulting command is the source for voter and vote data. For each
    ''' server command, the ticked stages run in a fixed order: masters, elections, voters, votes. A
    ''' stage is skipped once an error is recorded or cancel is pressed. Afterwards the connection
    ''' is closed, the commands are disposed, and the buttons are restored. The first error is
    ''' returned.
    ''' </summary>
    Private Function 取り込み実行(ByVal dat執行日 As Date,
                                 ByVal str名簿区分 As String) As stエラー情報

        Dim str As String = ""
        Dim stErr As New stエラー情報
        Dim flagInit As Boolean = True
        Dim cmdServer As DbCommand
        Dim cmds() As DbCommand = Nothing
        Dim clsRead As CDbRead
        Dim lst選挙コード As List(Of Integer)

        AppGlobal.DB.OpenConnection(False)
        cmds = AppGlobal.DB.GetDataCommand
        clsRead = New CDbRead(mDbAct)

        cmdServer = clsRead.DbReadStart2

        ' The election codes are worked out once, and the same list goes to every stage and every
        ' pass.
        lst選挙コード = 取込対象選挙コード取得(dat執行日, str名簿区分)

        cmd中止.Visible = True
        cmd取込.Visible = False
        ' DoEvents lets the button swap paint before the long-running work blocks the UI thread.
        Application.DoEvents()
        ' Cleared so that a cancel left over from a previous run does not stop this one.
        mbln取込中止 = False

        For ii As Integer = 0 To cmds.Length - 1

            ' mDbMirenia is replaced on each pass with a new wrapper around the current command.
            mDbMirenia = New てラビットDB(cmds(ii))

            If chk多目的マスタ.Checked AndAlso Not stErr.Isエラー AndAlso Not mbln取込中止 Then
                stErr = M_各種マスタ取り込み(cmds(ii), clsRead, dat執行日, lst選挙コード)
            End If

            If chk選挙情報マスタ.Checked AndAlso Not stErr.Isエラー Then
                Threading.Thread.Sleep(100)
                If Not mbln取込中止 Then
                    stErr = M_選挙名取り込み(cmds(ii), dat執行日, lst選挙コード)
                End If
            End If

            If chk有権者データ.Checked AndAlso Not stErr.Isエラー Then
                Threading.Thread.Sleep(100)
                If Not mbln取込中止 Then
                    stErr = T_有権者取り込み(cmds(ii), cmdServer, dat執行日, str名簿区分)
                End If
            End If

            If chk投票データ.Checked AndAlso Not stErr.Isエラー Then
                Threading.Thread.Sleep(100)
                If Not mbln取込中止 Then
                    stErr = T_投票取り込み(cmds(ii), cmdServer, dat執行日, str名簿区分, lst選挙コード)
                End If
            End If
        Next

        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If Not cmds Is Nothing Then
            For ii As Integer = 0 To cmds.Length - 1
                cmds(ii).Dispose()
                cmds(ii) = Nothing
            Next
            cmds = Nothing
        End If

        cmd取込.Visible = True
        cmd中止.Visible = False

        Return stErr

    End Function

    ''' <summary>
    ''' Returns the codes of loaded elections whose 名簿区分 equals str名簿区分 and whose 投票日 equals dat執行日.
    ''' For example, two elections on that date with the same 名簿区分 give a two-item list. No match
    ''' gives an empty list, and duplicate codes in mlstM_選挙名 would appear twice.
    ''' </summary>
    Private Function 取込対象選挙コード取得(ByVal dat執行日 As Date, ByVal str名簿区分 As String) As List(Of Integer)

        Dim lst選挙コード As New List(Of Integer)

        For Each stM In mlstM_選挙名
            If stM.選挙種別情報.名簿区分 = str名簿区分 AndAlso
                    stM.投票日 = dat執行日 Then
                lst選挙コード.Add(stM.選挙コード)
            End If
        Next

        Return lst選挙コード

    End Function

#Region "選挙情報"

    ''' <summary>
    ''' Rebuilds the server's election data for one execution date. First the execution-date ID rows
    ''' in 汎用マスタ and every row of 選挙情報 are deleted. Then each loaded election matching the date and
    ''' code list is inserted, and the first match also registers the execution-date ID. Counts are
    ''' shown after each element, and any exception becomes the returned error with the failing SQL
    ''' attached.
    ''' </summary>
    Private Function M_選挙名取り込み(ByRef cmdServer As DbCommand,
                                     ByVal dat執行日 As Date,
                                     ByVal lst選挙コード As List(Of Integer)) As stエラー情報

        Dim rc As Integer
        Dim stErr As New stエラー情報
        Dim sb As New StringBuilder
        Dim str初期SQL As String = ""
        Dim str各レコードSql As String = ""
        Dim str処理名称 As String = ""
        Dim str処理状態 As String = ""
        Dim stCnt As New st処理件数

        取り込み開始時処理("", True)
        進捗表示(0, 1)

        Try
            str処理名称 = "サーバー側の執行日ID情報の削除"
            処理状態表示(str処理名称)
            str初期SQL = "DELETE FROM 汎用マスタ"
            str初期SQL &= " WHERE ID = " & GetSqlStringValue(mstr汎用ID_執行日ID)
            cmdServer.CommandText = str初期SQL
            rc = cmdServer.ExecuteNonQuery

            str処理名称 = "サーバー側の選挙情報の削除"
            処理状態表示(str処理名称)
            ' There is no WHERE clause, so after this method 選挙情報 holds only the elections
            ' inserted below.
            str初期SQL = "DELETE FROM 選挙情報"
            cmdServer.CommandText = str初期SQL
            rc = cmdServer.ExecuteNonQuery

            ' The INSERT prefix names 19 columns. The values built per record below must stay in
            ' the same order and number.
            str初期SQL = "INSERT INTO 選挙情報"
            str初期SQL &= "(ID"
            str初期SQL &= ",執行日"
            str初期SQL &= ",選挙種別"
            str初期SQL &= ",選挙正式名称"
            str初期SQL &= ",選挙名称"
            str初期SQL &= ",選挙略称"
            str初期SQL &= ",公示告示日"
            str初期SQL &= ",在外交付開始日"
            str初期SQL &= ",交付開始日"
            str初期SQL &= ",交付終了日"
            str初期SQL &= ",受理開始日"
            str初期SQL &= ",期日前開始日"
            str初期SQL &= ",登録基準日"
            str初期SQL &= ",執行日満年齢"
            str初期SQL &= ",予備１"
            str初期SQL &= ",予備２"
            str初期SQL &= ",予備３"
            str初期SQL &= ",UpdateTime"
            str初期SQL &= ",UpdateUser"
            str初期SQL &= ")  VALUES ("

            For Each stM In mlstM_選挙名
                If stM.投票日 = dat執行日 AndAlso lst選挙コード.Contains(stM.選挙コード) Then
                    'クリア
                    sb.Length = 0

                    stCnt.読込 += 1

                    str処理状態 = ""
                    ' Only the first matching election registers the execution-date ID, using that
                    ' election's 執行日ID and 執行日ID名.
                    If stCnt.読込 = 1 Then
                        str処理名称 = "サーバー側の執行日ID情報の登録"
                        処理状態表示(str処理名称)
                        With stM
                            ' The prefix is saved and restored because str初期SQL briefly holds the
                            ' ID registration SQL. That way an error there reports the statement
                            ' that actually ran.
                            Dim strSql As String = str初期SQL
                            str初期SQL = Sql_執行日IDマスタ登録(dat執行日, .執行日ID, .執行日ID名)
                            cmdServer.CommandText = str初期SQL
                            rc = cmdServer.ExecuteNonQuery
                            str初期SQL = strSql
                        End With
                    End If

                    'レコード毎の処理
                    str処理名称 = "サーバー側の選挙情報の登録"
                    str各レコードSql = ""
                    With stM
                        str各レコードSql &= .選挙コード.ToString
                        str各レコードSql &= "," & GetSqlDayValue(.投票日)
                        str各レコードSql &= "," & GetSqlStringValue(.選挙種別)
                        ' 文字数制限取り込み applies the limits of 20, 20 and 2 characters. Its notes on
                        ' shortened items collect in sb, which was emptied for this record.
                        str各レコードSql &= "," & GetSqlStringValue(文字数制限取り込み("選挙正式名称", 20, .選挙正式名称, sb))
                        str各レコードSql &= "," & GetSqlStringValue(文字数制限取り込み("選挙名称", 20, .選挙名, sb))
                        str各レコードSql &= "," & GetSqlStringValue(文字数制限取り込み("選挙略称", 2, .選挙略名, sb))
                        str各レコードSql &= "," & GetSqlDayValue(.基準日.AddDays(1)) '公示告示日 = 登録基準日 + 1
                        '在外開始日 = 投票日 -(期日前投票期間 + 在外投票可能日)
                        If .在外投票可能日 = 0 Then
                            str各レコードSql &= "," & "Null"
                        Else
                            ' With 期日前投票期間 = 11 and 在外投票可能日 = 5, this date is 16 days before 投票日.
                            ' A value of 0 stores Null instead.
                            str各レコードSql &= "," & GetSqlDayValue(.投票日.AddDays((.期日前投票期間 + .在外投票可能日) * -1))
                        End If
                        '交付開始日 = 投票日 -(期日前投票期間 + 交付可能日)
                        str各レコードSql &= "," & GetSqlDayValue(.投票日.AddDays((.期日前投票期間 + .交付可能日) * -1))
                        '交付終了日 = 投票日 -１
                        str各レコードSql &= "," & GetSqlDayValue(.投票日.AddDays(-1))
                        '受理開始日 = 期日前開始日
                        str各レコードSql &= "," & GetSqlDayValue(.投票日.AddDays(.期日前投票期間 * -1))
                        '期日前開始日 = 投票日 - 期日前投票期間
                        str各レコードSql &= "," & GetSqlDayValue(.投票日.AddDays(.期日前投票期間 * -1))
                        str各レコードSql &= "," & GetSqlDayValue(.基準日)
                        ' 投票可能年齢 is stored as 執行日満年齢. The three 予備 columns that follow are always
                        ' Null.
                        str各レコードSql &= "," & .投票可能年齢.ToString
                        str各レコードSql &= "," & "Null"
                        str各レコードSql &= "," & "Null"
                        str各レコードSql &= "," & "Null"
                        str各レコードSql &= "," & AppGlobal.DB.GetServerNowSql
                        str各レコードSql &= "," & GetSqlStringValue(AppGlobal.User.UserID)
                        str各レコードSql &= ")"
                    End With

                    '文字数制限で削った項目があるのならログへ
                    If sb.Length > 0 Then
                        Call mlog取り込み.単純ログ出力(mstrログ区切り線2)
                        Call mlog取り込み.単純ログ出力("選挙コード「" & stM.選挙コード.ToString & "」" & sb.ToString)
                    End If

                    '1レコード追加処理
                    cmdServer.CommandText = str初期SQL & str各レコードSql
                    ' The affected-row count is not checked, so every insert that does not throw
                    ' counts as a normal registration. Both error counters are always shown as 0.
                    rc = cmdServer.ExecuteNonQuery
                    stCnt.正常登録 += 1
                End If

                処理件数表示(lbl読込件数_選挙名, stCnt.読込)
                処理件数表示(lbl正常件数_選挙名, stCnt.正常登録)
                処理件数表示(lbl論理エラー件数_選挙名, 0)
                処理件数表示(lbl登録エラー件数_選挙名, 0)
            Next

            進捗表示(1, 0)

        Catch ex As Exception
            ' The message uses the step name that was active when the error occurred. For a failed
            ' delete, str各レコードSql is still empty, so the stored SQL is just the delete statement.
            stErr.Isエラー = True
            stErr.strメッセージ = str処理名称 & "でエラーが発生しました。"
            stErr.objException = ex
            stErr.strエラーSql = str初期SQL & str各レコードSql
            例外時処理(stErr)
        End Try

        ' Runs on both success and error, so end-of-stage handling always happens with the counts
        ' reached.
        Call 取り込み終了時処理("選挙名マスタ", stCnt, True)

        Return stErr

    End Function

#End Region


#End Region


End Class
