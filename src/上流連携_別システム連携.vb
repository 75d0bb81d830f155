' Imports election data from a user-chosen Access MDB file into the server database, covering
' election info, the voter register and voting records. At load, the form reads the server
' election-kind master and the code-conversion dictionaries. Choosing an MDB checks that it has
' its three tables, loads its M_選挙名 rows and fills the execution-date combo. The import button
' runs each checked step in order. Each step deletes the server rows first and then inserts rows
' mapped through the MDB masters and the server conversion dictionaries, logging rows that fail to
' map. A stop flag, set through DoEvents, is polled between rows. Option Compare Text makes every
' = and Select Case string comparison in this file case-insensitive.
Option Compare Text

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text

''' <summary>
''' The form keeps state across events: the server dictionaries loaded once at Load, the MDB rows
''' loaded at validation, the cached validated path, and the logs of the last run.
''' </summary>
Public Class 上流連携_別システム連携

    '****************************************************************
    'モジュール定数定義
    '****************************************************************

#Region " モジュール定数定義 "

    ''' <summary>
    ''' One M_選挙名 row from the MDB, with its server election kind and roster class resolved.
    ''' 選挙名マスタ取得 builds it; it feeds the combo, the election-code filter and the 選挙情報 insert.
    ''' </summary>
    Private Structure stM_選挙名

        Dim 選挙コード As Integer
        Dim 選挙正式名称 As String
        Dim 選挙名 As String
        Dim 告示日 As Date
        Dim 投票日 As Date
        ''' <summary>
        ''' Filled from mdic選挙コード_名簿区分 by election code, not from an MDB column; Nothing when the
        ''' code is not mapped.
        ''' </summary>
        Dim 名簿区分 As String
        ''' <summary>
        ''' Left at its default (Nothing strings, 0 back-calc days) when the election code has no
        ''' kind in mdic選挙コード_選挙種別 or the kind is not in mlst選挙種別情報.
        ''' </summary>
        Dim 選挙種別情報 As 上流連携_別システム連携.st選挙種別情報

    End Structure

    '****************************************************************
    'モジュール定数定義
    '****************************************************************

#End Region

    '****************************************************************
    '列挙型定義
    '****************************************************************

#Region " 列挙型定義 "

    ''' <summary>
    ''' Stored on the register as its numeric string through ToString("d"), so 南極 becomes "5".
    ''' </summary>
    Private Enum 選挙人属性enum As Integer

        一般 = 1
        船員 = 2
        南極 = 5

    End Enum

    '****************************************************************
    '列挙型定義
    '****************************************************************

#End Region

    ''' <summary>
    ''' Result record returned by nearly every step here; a default instance (Isエラー False) means
    ''' success, and callers chain steps by checking Isエラー before running the next.
    ''' </summary>
    Private Structure stエラー情報

        Dim Isエラー As Boolean
        Dim strメッセージ As String
        Dim objException As Exception
        Dim strエラーSql As String

    End Structure

    Private Structure st論理エラー情報

        Dim Isエラー As Boolean
        Dim strメッセージ As String
        Dim strエラーSql As String

    End Structure

    ''' <summary>
    ''' One row of the server 選挙種別マスタ, kept in mlst選挙種別情報 and looked up by 選挙種別.
    ''' </summary>
    Private Structure st選挙種別情報

        Dim 選挙種別 As String
        Dim 選挙名称 As String
        Dim 選挙短縮名 As String
        Dim 選挙略称 As String
        ''' <summary>
        ''' Number of days before the voting day used to derive 告示日 when the MDB leaves it empty;
        ''' negative or missing master values are replaced by the kind's default.
        ''' </summary>
        Dim 公示日逆算値 As Integer

    End Structure

    ''' <summary>
    ''' Result of the server master load at Load; Load disables the panels when it failed, and Shown
    ''' displays it.
    ''' </summary>
    Private mobjエラー情報 As 上流連携_別システム連携.stエラー情報

    ''' <summary>
    ''' Last path that passed full validation; ＭＤＢファイルチェック returns True at once for the same path
    ''' without re-reading the file, and resets this to "" on any failure.
    ''' </summary>
    Private mstrMDBPath As String = ""
    ''' <summary>
    ''' Set by the stop button, cleared at the start of each import, and polled after every row and
    ''' before every import step.
    ''' </summary>
    Private mbln取込中止 As Boolean

    ''' <summary>
    ''' MDB-side masters, cleared and reloaded from the chosen MDB on every import; the key is the
    ''' value found in T_投票's column and the value comes from the master's code column.
    ''' </summary>
    Private mdicM_請求方法 As New Dictionary(Of String, String)
    Private mdicM_交付方法 As New Dictionary(Of String, String)
    Private mdicM_間接投票区分 As New Dictionary(Of String, String)
    Private mdicM_事由 As New Dictionary(Of String, String)
    Private mdicM_投票方法 As New Dictionary(Of String, String)
    Private mdicM_投票場所 As New Dictionary(Of String, String)

    ''' <summary>
    ''' Server-side lookups, loaded once at Load from 名簿区分マスタ and 汎用マスタ (CodeS to DataS); they map
    ''' MDB codes to server codes.
    ''' </summary>
    Private mdic名簿区分 As New Dictionary(Of String, String)
    Private mdic転出区分_異動事由 As New Dictionary(Of String, String)
    Private mdic選挙コード_選挙種別 As New Dictionary(Of String, String)
    Private mdic選挙コード_名簿区分 As New Dictionary(Of String, String)
    Private mdic事由_投票事由 As New Dictionary(Of String, String)
    Private mdic間接投票区分_受付区分 As New Dictionary(Of String, String)
    Private mdic投票方法_投票方法 As New Dictionary(Of String, String)
    Private mdic投票方法_不在受理結果 As New Dictionary(Of String, String)
    Private mdic交付方法_不在交付方法 As New Dictionary(Of String, String)
    Private mdic請求方法_請求区分 As New Dictionary(Of String, String)
    Private mdic申出区分_不在請求者区分 As New Dictionary(Of String, String)
    Private mdic代理投票事由_代理事由 As New Dictionary(Of String, String)
    Private mdic投票場所_施設 As New Dictionary(Of String, String)

    ''' <summary>
    ''' A new main log is created for every run. The registration-error log object is created too,
    ''' but its file is only named and headed on the first error written through 登録エラーログ出力.
    ''' </summary>
    Private mlog取り込み As Cホストデータ取り込みログ
    Private mlog登録エラー As Cホストデータ取り込みログ

    ''' <summary>
    ''' Run header (start time, MDB, date) written at the top of the main log and copied to the top
    ''' of the error log when that file is started.
    ''' </summary>
    Private mstrログヘッダー As String = ""

    Private Const mstrログ名_取込 As String = "イートスＭＤＢ取込"
    Private Const mstrログ名_登録エラー As String = "イートスＭＤＢ取込登録エラー"


    ''' <summary>
    ''' Filled at Load by 選挙種別マスタ取得 and searched linearly by 選挙種別情報取得.
    ''' </summary>
    Private mlst選挙種別情報 As New List(Of st選挙種別情報)
    ''' <summary>
    ''' Cleared and refilled by 選挙名マスタ取得 each time a new MDB path is validated; ordered by 投票日 then
    ''' 選挙コード.
    ''' </summary>
    Private mlstM_選挙名 As New List(Of stM_選挙名)

    Private Const mstrログ区切り線1 As String = "*****************************************************"
    Private Const mstrログ区切り線2 As String = "----------------------------------------"

#Region "フォームコントロールイベント処理"

    ''' <summary>
    ''' Loads the server masters before anything else; if they fail, the MDB, date and data panels
    ''' and the import and log buttons stay disabled, so no import can start. The stop button is
    ''' placed over the import button so that the two swap through Visible.
    ''' </summary>
    Private Sub 上流連携_別システム連携_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strMessage As String = ""
        Dim objエラー As New stエラー情報

        'エラーラベル初期化
        InitializeErrorBox(Me, AppGlobal.System)

        ' The error is kept in mobjエラー情報 and shown in Shown, after the form is visible, not here.
        mobjエラー情報 = Me.Serverマスタ取得() '選挙種別マスタ、CSVコード変換マスタの取得

        cmb執行日.Items.Clear()

        With Me.cmd中止
            .Top = Me.cmd取込.Top
            .Left = Me.cmd取込.Left
            .Visible = False
        End With

        '作成初期値設定
        txtＭＤＢPath.Text = "C:\"

        件数クリア()

        If mobjエラー情報.Isエラー Then
            Me.pnlＭＤＢ.Enabled = False
            Me.pnl執行日.Enabled = False
            Me.pnlデータ.Enabled = False
            Me.cmd取込.Enabled = False
            Me.cmdログ.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Shows the Load-time master error once the form is on screen; otherwise puts the cursor in
    ''' the path box.
    ''' </summary>
    Private Sub 上流連携_別システム連携_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        If mobjエラー情報.Isエラー Then
            ShowErrorBox(AppGlobal.User, mobjエラー情報.strメッセージ, mobjエラー情報.objException, mobjエラー情報.strエラーSql)
        Else
            txtＭＤＢPath.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Validates the path and the data choice, asks for confirmation, locks the UI and reads the
    ''' date and roster class from the combo. It then writes the log header, runs 取り込み実行, appends
    ''' the result block, closes the logs, reports the outcome and unlocks the UI.
    ''' </summary>
    Private Sub cmd取込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd取込.Click


        Dim strMessage As String = ""
        Dim strMDBPath As String
        Dim str取込対象選挙別種類 As String
        Dim dat執行日 As Date
        Dim str名簿区分 As String
        Dim objエラー As New stエラー情報
        Dim sb取込情報 As StringBuilder

        strMDBPath = txtＭＤＢPath.Text.Trim
        件数クリア()

        ' Re-validates on every click; a path differing from the cached one is re-read and the
        ' combo refilled, which resets the selection to the last item.
        If ＭＤＢファイルチェック(strMDBPath) Then
        Else
            objエラー.Isエラー = True
        End If

        If (objエラー.Isエラー = False) Then

            ' At least one of the three checkboxes must be set; otherwise nothing is imported.
            If chk選挙名マスタ.Checked = False AndAlso chk有権者データ.Checked = False AndAlso chk投票データ.Checked = False Then
                ShowInformationBox(Me, "取り込むデータを指定してください。")
                objエラー.Isエラー = True
            End If

        End If

        If (objエラー.Isエラー = False) Then

            '取り込みの可否を確認
            str取込対象選挙別種類 = cmb執行日.Text
            strMessage = "指定されたＭＤＢから「" & str取込対象選挙別種類 & "」のデータを取り込みます。"
            strMessage &= vbNewLine
            strMessage &= vbNewLine & "取り込みを開始して宜しいですか？"

            ' Declining returns before any control is disabled or any log is created.
            If ShowQuestionBox(Me, strMessage, False) = False Then Exit Sub

            pnlＭＤＢ.Enabled = False
            Me.pnl執行日.Enabled = False
            Me.pnlデータ.Enabled = False
            cmd取込.Enabled = False
            cmdログ.Enabled = False
            cmd戻る.Enabled = False

            ' Nothing for a Date is Date.MinValue; both values are overwritten from the combo on
            ' the next call.
            dat執行日 = Nothing
            str名簿区分 = ""

            Me.Cursor = Cursors.WaitCursor
            ' Parses the date from the first 13 characters of the combo text and takes the roster
            ' class code from SelectedValue.
            Me.執行日コンボ表示データ取得(dat執行日, str名簿区分)

            sb取込情報 = New StringBuilder
            sb取込情報.Append("取込開始日時" & vbTab & AppGlobal.Format.ToGG(Now(), "yyyy/MM/dd HH:mm:ss"))
            sb取込情報.Append(vbNewLine & "取込対象ＭＤＢ" & vbTab & strMDBPath)
            sb取込情報.Append(vbNewLine & "取込対象執行日" & vbTab & cmb執行日.Text)

            mstrログヘッダー = sb取込情報.ToString

            ' A fresh log object for each run, so the log button opens this run's files.
            mlog取り込み = New Cホストデータ取り込みログ
            With mlog取り込み
                .ファイル名指定初期設定(mstrログ名_取込, "")
                .単純ログ出力(sb取込情報.ToString)
            End With

            ' Only created here; 登録エラーログ出力 opens its file on the first registration error.
            mlog登録エラー = New Cホストデータ取り込みログ

            ' Runs on the UI thread; the form stays responsive only through the DoEvents calls in
            ' 取り込み実行 and 進捗表示.
            objエラー = 取り込み実行(strMDBPath, dat執行日, str名簿区分)
            Me.Cursor = Cursors.Default

            ' The header was already written, so the builder is emptied and reused for the
            ' end-of-run block.
            sb取込情報.Length = 0
            sb取込情報.Append(vbNewLine & "取込終了日時" & vbTab & AppGlobal.Format.ToGG(Now(), "yyyy/MM/dd HH:mm:ss"))

            If (objエラー.Isエラー = False) Then

                ' A stop is not an error: the result is reported as 中止 with an information box,
                ' not an error box.
                If mbln取込中止 = False Then

                    sb取込情報.Append(vbNewLine & "処理結果" & vbTab & "正常終了")
                    処理状態表示("終了しました。")
                    strMessage = "データ取り込みが完了しました。"

                Else

                    sb取込情報.Append(vbNewLine & "処理結果" & vbTab & "中止")
                    処理状態表示("中止しました。")
                    strMessage = "データ取り込みを中止しました。"

                End If

            Else

                ' For a failure, the log records the message, then the SQL if any, then the
                ' exception's message, source and stack trace.
                sb取込情報.Append(vbNewLine & "処理結果" & vbTab & "異常終了")
                sb取込情報.Append(vbNewLine & "エラー内容" & vbTab & objエラー.strメッセージ)

                If objエラー.strエラーSql <> "" Then

                    sb取込情報.Append(vbNewLine & "実行SQL" & vbTab & objエラー.strエラーSql)

                End If

                If IsNothing(objエラー.objException) = False Then

                    sb取込情報.Append(vbNewLine & "メッセージ" & vbTab & objエラー.objException.Message)
                    sb取込情報.Append(vbNewLine & "ソース" & vbTab & objエラー.objException.Source)
                    sb取込情報.Append(vbNewLine & "スタックトレース" & vbTab & objエラー.objException.StackTrace)

                End If

                処理状態表示("エラーが発生しました。")

            End If

            mlog取り込み.単純ログ出力(sb取込情報.ToString)
            sb取込情報 = Nothing

            mlog取り込み.ファイルClose()

            ' The error log is closed only when a file was started, which happens only after at
            ' least one registration error.
            With mlog登録エラー
                If .パス_取込ログ <> "" Then
                    .ファイルClose()
                End If
            End With

            If (objエラー.Isエラー = False) Then

                ShowInformationBox(Me, strMessage)

            Else

                ShowErrorBox(AppGlobal.User, objエラー.strメッセージ, objエラー.objException, objエラー.strエラーSql)

            End If


            ' The controls are unlocked on both the success and the error path of the run.
            pnlＭＤＢ.Enabled = True
            Me.pnl執行日.Enabled = True
            Me.pnlデータ.Enabled = True
            cmd取込.Enabled = True
            cmdログ.Enabled = True
            cmd戻る.Enabled = True

        End If
    End Sub
    ''' <summary>
    ''' Only raises the flag. The running import sees it after the current row, and 取り込み実行 sees it
    ''' before the next step; the click is delivered by the DoEvents calls during the import.
    ''' </summary>
    Private Sub cmd中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd中止.Click

        mbln取込中止 = True

    End Sub
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' Opens each log file of the last run that has a path; both can open, one after the other.
    ''' </summary>
    Private Sub cmdログ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdログ.Click

        If IsNothing(mlog取り込み) = False Then
            If mlog取り込み.パス_取込ログ <> "" Then
                ログ表示(mlog取り込み.パス_取込ログ)
            End If
        End If

        If IsNothing(mlog登録エラー) = False Then
            With mlog登録エラー
                If .パス_取込ログ <> "" Then
                    ログ表示(mlog登録エラー.パス_取込ログ)
                End If
            End With
        End If

    End Sub
    ''' <summary>
    ''' Loads the roster class master, then twelve 汎用マスタ subsets selected by ID. It stops at the
    ''' first failure and returns it, so the later dictionaries keep their earlier contents (empty
    ''' at first load).
    ''' </summary>
    Private Function 変換マスタ取得() As 上流連携_別システム連携.stエラー情報

        Dim objエラー As New 上流連携_別システム連携.stエラー情報

        objエラー = ServerマスタToDic("名簿区分マスタ", "c_key", "c_data", "", mdic名簿区分)

        If objエラー.Isエラー = False Then
            ' Each ID selects one code-conversion set from 汎用マスタ; the target dictionary is named
            ' after the MDB item and the server item it maps between.
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH09'", mdic請求方法_請求区分)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR5'", mdic交付方法_不在交付方法)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR7'", mdic間接投票区分_受付区分)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH04'", mdic事由_投票事由)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR4'", mdic申出区分_不在請求者区分)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH03'", mdic投票方法_投票方法)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH31'", mdic投票方法_不在受理結果)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH00'", mdic転出区分_異動事由)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCHR2'", mdic選挙コード_選挙種別)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH25'", mdic選挙コード_名簿区分)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH37'", mdic代理投票事由_代理事由)
        End If

        If objエラー.Isエラー = False Then
            objエラー = ServerマスタToDic("汎用マスタ", "CodeS", "DataS", "ID = 'MCH08'", mdic投票場所_施設)
        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Builds SELECT col1,col2 FROM table [WHERE filter] ORDER BY col1, clears the dictionary and
    ''' adds one entry per row. A repeated col1 value makes Dictionary.Add throw, which is returned
    ''' as an error with the SQL; entries added before the failure stay in the dictionary.
    ''' </summary>
    Private Function ServerマスタToDic(ByVal strTable As String, ByVal str列1 As String, ByVal str列2 As String, ByVal strWhere As String, ByRef dic As Dictionary(Of String, String)) As 上流連携_別システム連携.stエラー情報

        Dim tbl As DataTable
        Dim i As Integer
        Dim strSql As String
        Dim objエラー As New 上流連携_別システム連携.stエラー情報

        tbl = Nothing
        strSql = ""
        strSql = "SELECT " & str列1 & "," & str列2
        strSql = strSql & " FROM " & strTable
        ' strWhere is raw SQL appended as is; an empty filter reads the whole table.
        If strWhere <> "" Then
            strSql = strSql & " WHERE " & strWhere
        End If
        strSql = strSql & " ORDER BY " & str列1

        dic.Clear()

        Try
            tbl = AppGlobal.DB.GetDataTable(strSql)

            With tbl
                If .Rows.Count > 0 Then
                    For i = 0 To .Rows.Count - 1
                        dic.Add(GetString(.Rows(i)(str列1)), GetString(.Rows(i)(str列2)))
                    Next
                End If

            End With

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = "サーバー側マスタデータの取得でエラーが発生しました。"
            objエラー.strエラーSql = strSql
            objエラー.objException = ex
        Finally
            ' Runs on both paths, so the table is disposed whether or not the query failed.
            If IsNothing(tbl) = False Then
                tbl.Dispose()
                tbl = Nothing
            End If
        End Try

        Return objエラー

    End Function
    ''' <summary>
    ''' Loads the six MDB masters over the shared command and stops at the first failure. 取り込み実行
    ''' does not check the result at once, but every step requires Isエラー False, so a failure here
    ''' blocks all steps.
    ''' </summary>
    Private Function MDBマスタ読込(ByRef cmdMdb As OleDbCommand) As 上流連携_別システム連携.stエラー情報

        Dim objエラー As New 上流連携_別システム連携.stエラー情報

        objエラー = MDBマスタ取得(cmdMdb, "M_請求方法", "請求方法", "請求方法コード", mdicM_請求方法)

        If objエラー.Isエラー = False Then
            objエラー = MDBマスタ取得(cmdMdb, "M_交付方法", "交付方法", "交付方法コード", mdicM_交付方法)
        End If

        If objエラー.Isエラー = False Then
            objエラー = MDBマスタ取得(cmdMdb, "M_間接投票区分", "間接投票区分", "間接投票区分コード", mdicM_間接投票区分)
        End If

        If objエラー.Isエラー = False Then
            objエラー = MDBマスタ取得(cmdMdb, "M_事由", "事由", "事由コード", mdicM_事由)
        End If

        If objエラー.Isエラー = False Then
            objエラー = MDBマスタ取得(cmdMdb, "M_投票方法", "投票方法", "投票コード", mdicM_投票方法)
        End If

        If objエラー.Isエラー = False Then
            objエラー = MDBマスタ取得(cmdMdb, "M_投票場所", "投票場所", "投票場所コード", mdicM_投票場所)
        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Reads table.col1 and col2 with no filter or order, clearing the dictionary first. A repeated
    ''' col1 value, or a null one (DbDataString gives Nothing and Dictionary.Add rejects a null
    ''' key), throws and is returned as an error.
    ''' </summary>
    Private Function MDBマスタ取得(ByRef cmdMdb As OleDbCommand, ByVal strTable As String, ByVal str列1 As String, ByVal str列2 As String, ByRef dic As Dictionary(Of String, String)) As 上流連携_別システム連携.stエラー情報

        Dim drdMdb As DbDataReader
        Dim strSql As String
        Dim objエラー As New 上流連携_別システム連携.stエラー情報

        drdMdb = Nothing

        dic.Clear()

        strSql = ""
        strSql = "SELECT " & str列1 & "," & str列2
        strSql = strSql & " FROM " & strTable

        Try

            cmdMdb.CommandText = strSql
            drdMdb = cmdMdb.ExecuteReader()

            Do While drdMdb.Read

                dic.Add(DbDataString(drdMdb(str列1)), DbDataString(drdMdb(str列2)))

            Loop

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = "指定されたＭＤＢからのマスタデータの取得でエラーが発生しました。"
            objエラー.objException = ex
            objエラー.strエラーSql = strSql
        End Try

        ' The reader is closed after the Try on both paths; the same command runs further queries
        ' next, and they need this reader closed.
        If IsNothing(drdMdb) = False Then
            drdMdb.Close()
        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Opens the server connection and commands, opens the MDB, loads its masters and collects the
    ''' election codes for the chosen date and roster class. It then runs the checked steps in the
    ''' order 選挙名, 有権者, 投票 for each server command. A step runs only if its checkbox is set, no
    ''' earlier step failed and no stop was requested, so the first error ends the run and is
    ''' returned after the connections are closed and the commands disposed.
    ''' </summary>
    Private Function 取り込み実行(ByVal strMDBPath As String, ByVal dat執行日 As Date, ByVal str名簿区分 As String) As 上流連携_別システム連携.stエラー情報

        Dim strLog As String = ""
        Dim cmdMdb As OleDbCommand
        Dim cmdServer() As DbCommand
        Dim b登録成功 As Boolean
        Dim objMDB As clsOperateMDB
        Dim lst選挙コード As List(Of Integer)
        Dim objエラー As New 上流連携_別システム連携.stエラー情報
        Dim i As Integer

        cmdMdb = New OleDbCommand
        cmdServer = Nothing
        b登録成功 = True

        AppGlobal.DB.OpenConnection(False)
        cmdServer = AppGlobal.DB.GetDataCommand()

        'ＭＤＢ接続
        objMDB = New clsOperateMDB
        objMDB.OpenConnection(strMDBPath)
        cmdMdb.Connection = objMDB.mConnection

        'ＭＤＢマスタデータ設定
        objエラー = MDBマスタ読込(cmdMdb)

        ' The same code list restricts both the 選挙情報 inserts and the T_投票 query.
        lst選挙コード = 取込対象選挙コード取得(dat執行日, str名簿区分)

        ' The stop button replaces the import button for the duration of the run.
        Me.cmd中止.Visible = True
        Me.cmd取込.Visible = False

        ' Lets the button swap paint before the long-running work begins.
        System.Windows.Forms.Application.DoEvents()

        '登録処理
        mbln取込中止 = False

        ' The whole step sequence runs once per command returned by GetDataCommand; each step
        ' deletes its server tables before inserting.
        For i = 0 To cmdServer.Length - 1

            'T_選挙名登録
            If chk選挙名マスタ.Checked = True AndAlso objエラー.Isエラー = False AndAlso mbln取込中止 = False Then

                objエラー = M_選挙名取り込み(cmdServer(i), lst選挙コード)

            End If

            'T_有権者登録
            If chk有権者データ.Checked = True AndAlso objエラー.Isエラー = False AndAlso mbln取込中止 = False Then

                objエラー = T_有権者取り込み(cmdServer(i), cmdMdb, dat執行日, str名簿区分)

            End If

            'T_投票登録
            If chk投票データ.Checked = True AndAlso objエラー.Isエラー = False AndAlso mbln取込中止 = False Then

                objエラー = T_投票取り込み(cmdServer(i), cmdMdb, dat執行日, str名簿区分, lst選挙コード)

            End If

        Next

        ' Closes the MDB connection after all steps, including after a failed or stopped step.
        If IsNothing(objMDB) = False Then
            objMDB.mConnection.Close()
        End If

        If AppGlobal.DB.IsOpened() Then
            'サーバ接続クローズ
            AppGlobal.DB.CloseConnection(False)
        End If

        ' Disposes every server command and drops the array after the server connection is closed.
        If IsNothing(cmdServer) = False Then

            For i = 0 To cmdServer.Length - 1
                cmdServer(i).Dispose()
                cmdServer(i) = Nothing
            Next
            cmdServer = Nothing
        End If

        Me.cmd取込.Visible = True
        Me.cmd中止.Visible = False

        Return objエラー

    End Function
    ''' <summary>
    ''' Scans the loaded M_選挙名 rows for those whose roster class and voting day both equal the
    ''' chosen ones, keeping list order. For example, codes 10 and 11 on the chosen day and class
    ''' plus code 12 on another day give [10, 11]; no match gives an empty list.
    ''' </summary>
    Private Function 取込対象選挙コード取得(ByVal dat執行日 As Date, ByVal str名簿区分 As String) As List(Of Integer)

        Dim lst選挙コード As New List(Of Integer)
        Dim objM_選挙名 As stM_選挙名

        For Each objM_選挙名 In mlstM_選挙名

            If objM_選挙名.名簿区分 = str名簿区分 AndAlso objM_選挙名.投票日 = dat執行日 Then

                lst選挙コード.Add(objM_選挙名.選挙コード)

            End If
        Next

        Return lst選挙コード

    End Function
    ''' <summary>
    ''' Deletes every 選挙情報 row with a plain DELETE, then inserts one row for each loaded election
    ''' whose code is in the list, building literal SQL through GetSqlDayValue and
    ''' GetSqlStringValue. Any exception ends the loop, is logged to the error log with the failing
    ''' SQL, and is returned.
    ''' </summary>
    Private Function M_選挙名取り込み(ByRef cmdServer As DbCommand, ByVal lst選挙コード As List(Of Integer)) As 上流連携_別システム連携.stエラー情報

        Dim i_ico As Integer
        Dim i_read As Integer
        Dim i_norm As Integer
        Dim strTableName As String
        Dim strSql As String
        Dim stractSql As String
        Dim sb登録エラー As New StringBuilder
        Dim objエラー As New 上流連携_別システム連携.stエラー情報
        Dim strMessage As String = ""
        Dim strログ作成日時 As String
        Dim objM_選挙名 As stM_選挙名

        strSql = ""
        stractSql = ""
        strTableName = ""
        strログ作成日時 = ""

        i_norm = 0
        i_read = 0

        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        sb登録エラー.Append(vbNewLine & "選挙名マスタ取り込み開始" & vbTab & 現在日時())
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        mlog取り込み.単純ログ出力(sb登録エラー.ToString)
        '1.M_選挙名のクリア
        Try
            strMessage = "サーバー側の選挙情報の削除"
            処理状態表示(strMessage)
            strSql = "DELETE FROM 選挙情報"
            cmdServer.CommandText = strSql
            i_ico = cmdServer.ExecuteNonQuery()

            strMessage = "サーバー側の選挙情報の登録"
            strSql = "INSERT INTO 選挙情報"
            strSql &= "(ID"
            strSql &= ",執行日"
            strSql &= ",選挙種別"
            strSql &= ",選挙正式名称"
            strSql &= ",選挙名称"
            strSql &= ",選挙略称"
            strSql &= ",公示告示日"
            strSql &= ",在外交付開始日"
            strSql &= ",交付開始日"
            strSql &= ",交付終了日"
            strSql &= ",受理開始日"
            strSql &= ",期日前開始日"
            strSql &= ",登録基準日"
            strSql &= ",執行日満年齢"
            strSql &= ",予備１"
            strSql &= ",予備２"
            strSql &= ",予備３"
            strSql &= ",UpdateTime"
            strSql &= ",UpdateUser"
            strSql &= ")  VALUES ("

            ' Rows not in the list are skipped but still pass through the counter display below.
            For Each objM_選挙名 In mlstM_選挙名

                If lst選挙コード.Contains(objM_選挙名.選挙コード) Then

                    i_read += 1

                    stractSql = ""
                    stractSql &= objM_選挙名.選挙コード.ToString
                    ' Derived dates, for 告示日 on day 10 and 投票日 on day 21: 交付開始日 day 8, 交付終了日 day
                    ' 19, 受理開始日 day 10, 期日前開始日 day 11, 登録基準日 day 9. 在外交付開始日 stays Null and 執行日満年齢
                    ' is 18.
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.投票日)
                    stractSql &= "," & Me.GetSqlStringValue(objM_選挙名.選挙種別情報.選挙種別)
                    stractSql &= "," & Me.GetSqlStringValue(objM_選挙名.選挙正式名称)
                    ' The 選挙名称 column receives the kind's 選挙略称, and the next value, 選挙短縮名, goes to
                    ' the 選挙略称 column.
                    stractSql &= "," & Me.GetSqlStringValue(objM_選挙名.選挙種別情報.選挙略称)
                    stractSql &= "," & Me.GetSqlStringValue(objM_選挙名.選挙種別情報.選挙短縮名)
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.告示日)
                    stractSql &= ",Null"
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.告示日.AddDays(-2))
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.投票日.AddDays(-2))
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.告示日)
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.告示日.AddDays(1))
                    stractSql &= "," & Me.GetSqlDayValue(objM_選挙名.告示日.AddDays(-1))
                    stractSql &= ",18"
                    stractSql &= ",Null"
                    stractSql &= ",Null"
                    stractSql &= ",Null"
                    ' The update time is the server's own current time expression, not the client
                    ' clock.
                    stractSql &= "," & AppGlobal.DB.GetServerNowSql
                    stractSql &= "," & Me.GetSqlStringValue(AppGlobal.User.UserID)
                    stractSql &= ")"

                    cmdServer.CommandText = strSql & stractSql

                    i_ico = cmdServer.ExecuteNonQuery()

                    i_norm += 1

                End If

                ' The counters refresh for every loaded row, including skipped ones; this step
                ' never counts logic or registration errors, so those labels show 0.
                Me.処理件数表示(lbl読込件数_選挙名, i_read)
                Me.処理件数表示(lbl正常件数_選挙名, i_norm)
                Me.処理件数表示(lbl論理エラー件数_選挙名, 0)
                Me.処理件数表示(lbl登録エラー件数_選挙名, 0)

            Next

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = strMessage & "でエラーが発生しました。"
            objエラー.objException = ex
            objエラー.strエラーSql = strSql & stractSql
            ' The failing statement (prefix plus the values of the current row) goes to the
            ' registration-error log as a one-element SQL list.
            Dim sb厳密エラー As New StringBuilder
            Dim objstrSql() As String
            objstrSql = {objエラー.strエラーSql}
            登録エラーログ編集(sb厳密エラー, objエラー.strメッセージ, objエラー.objException, objstrSql)
            登録エラーログ出力(sb厳密エラー.ToString)
        End Try

        sb登録エラー.Length = 0
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        sb登録エラー.Append(vbNewLine & "選挙名マスタ取り込み終了" & vbTab & 現在日時())
        sb登録エラー.Append(vbNewLine & "読み込み件数" & vbTab & i_read.ToString)
        sb登録エラー.Append(vbNewLine & "正常件数" & vbTab & i_norm.ToString)
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        mlog取り込み.単純ログ出力(sb登録エラー.ToString)
        Return objエラー

    End Function

#End Region

#Region "投票取り込み処理"

    ''' <summary>
    ''' Deletes every server 投票情報 row, then reads T_投票 rows for the listed election codes, maps each
    ''' through 投票情報登録データ設定 and registers it with 投票データ登録実行2. Each finished row adds to exactly one
    ''' of the normal, logic-error and registration-error counters. An exception ends the step and
    ''' is returned with the current SQL.
    ''' </summary>
    Private Function T_投票取り込み(ByRef cmdServer As DbCommand, ByRef cmdMdb As OleDbCommand, ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal lst選挙コード As List(Of Integer)) As 上流連携_別システム連携.stエラー情報

        Dim drdMdb As DbDataReader
        Dim i_ico As Integer
        Dim i_read As Integer
        Dim i_norm As Integer
        Dim i_lerr As Integer
        Dim i_enor As Integer
        Dim i_count As Integer
        Dim b_succes As Boolean
        Dim strTableName As String
        Dim strSql As String
        Dim sb登録エラー As New StringBuilder
        Dim sb論理エラー As New StringBuilder
        Dim sb計算log As New StringBuilder
        Dim objエラー As New 上流連携_別システム連携.stエラー情報
        Dim objTouhyouData As New C投票情報管理.st投票情報2
        Dim canTouhyou As New C投票情報管理
        Dim strMessage As String = ""
        Dim strログ作成日時 As String
        Dim strWhere As String = ""
        Dim tmpWhere As String = ""
        Dim i選挙コード As Integer


        i_read = 0
        i_count = 0
        i_norm = 0
        i_lerr = 0
        i_enor = 0
        b_succes = False
        strSql = ""
        strTableName = ""
        strログ作成日時 = ""
        drdMdb = Nothing

        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        sb登録エラー.Append(vbNewLine & "投票情報取り込み開始" & vbTab & 現在日時())
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        mlog取り込み.単純ログ出力(sb登録エラー.ToString)

        '1.T_投票のクリア
        Try

            strMessage = "サーバー側の投票情報の削除"
            処理状態表示(strMessage)

            ' Uses TRUNCATE on SQL Server and DELETE on other servers, through SqlDeleteAll.
            strSql = SqlDeleteAll("投票情報")
            cmdServer.CommandText = strSql
            i_ico = cmdServer.ExecuteNonQuery()

            strWhere = " WHERE 選挙コード IN ("
            tmpWhere = ""

            ' tmpWhere is empty before the first code and "," after it, so [10, 11] gives " WHERE
            ' 選挙コード IN (10,11 )".
            For Each i選挙コード In lst選挙コード

                strWhere &= tmpWhere & i選挙コード.ToString
                tmpWhere = ","

            Next

            strWhere &= " )"

            strMessage = "指定されたＭＤＢからの投票情報の件数読み込み"
            処理状態表示(strMessage)
            strSql = "SELECT COUNT(*) AS cnt FROM T_投票"
            strSql &= strWhere
            cmdMdb.CommandText = strSql
            ' The count only sizes the progress bar; the loop below reads until the reader ends.
            i_count = DbDataInt32(cmdMdb.ExecuteScalar())

            進捗表示(0, i_count)

            strMessage = "指定されたＭＤＢからの投票情報の読み込み"
            処理状態表示(strMessage)
            strSql = "SELECT * FROM T_投票"
            strSql &= strWhere

            cmdMdb.CommandText = strSql
            drdMdb = cmdMdb.ExecuteReader()

            Do While drdMdb.Read

                i_read += 1

                strMessage = "指定されたＭＤＢからの投票情報の読み込み"

                sb論理エラー.Length = 0
                sb計算log.Length = 0

                ' Returns False only when 個人コード is missing; every other mapping problem only
                ' appends text to sb論理エラー.
                b_succes = Me.投票情報登録データ設定(drdMdb, objTouhyouData, sb論理エラー)

                ' Logic errors are logged. A row that is not a target counts as 論理エラー and is not
                ' sent for registration; any other row is still sent.
                If sb論理エラー.Length <> 0 Then
                    sb登録エラー.Length = 0
                    sb登録エラー.Append(vbNewLine & mstrログ区切り線2)
                    sb登録エラー.Append(vbNewLine & "個人コード「" & objTouhyouData.個人番号 & "」")
                    sb登録エラー.Append(vbTab & "選挙コード「" & objTouhyouData.選挙ID.ToString() & "」")
                    sb論理エラー.Insert(0, sb登録エラー.ToString)
                    mlog取り込み.単純ログ出力(sb論理エラー.ToString)

                End If

                If b_succes = False Then

                    i_lerr += 1

                Else

                    strMessage = "サーバー側の投票情報の登録"

                    With canTouhyou

                        ' The row's 個人番号 and its 処理ID ("0") are passed with the chosen date and
                        ' roster class on the shared server command.
                        b_succes = .投票データ登録実行2(dat執行日, str名簿区分, objTouhyouData.個人番号, objTouhyouData.処理ID, objTouhyouData, cmdServer, True)

                        If b_succes Then

                            ' A row that registered but produced logic messages counts as a logic
                            ' error, not as normal.
                            If sb論理エラー.Length <> 0 Then
                                i_lerr += 1
                            Else
                                i_norm += 1
                            End If

                        Else

                            ' The manager's error text, exception and SQL go to the
                            ' registration-error log for this row.
                            i_enor += 1
                            登録エラーログ編集(sb計算log, .エラー内容, .発生例外, .実行SQL)
                            登録エラーログ出力(sb計算log.ToString)

                        End If

                    End With

                End If

                進捗表示(i_read)
                Me.処理件数表示(lbl読込件数_投票, i_read)
                Me.処理件数表示(lbl正常件数_投票, i_norm)
                Me.処理件数表示(lbl論理エラー件数_投票, i_lerr)
                Me.処理件数表示(lbl登録エラー件数_投票, i_enor)

                ' Checked after the row's counters are shown, so the row being processed at the
                ' stop is fully counted.
                If mbln取込中止 Then
                    Exit Do
                End If

            Loop

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = strMessage & "でエラーが発生しました。"
            objエラー.objException = ex
            objエラー.strエラーSql = strSql
        End Try

        ' Closed here so that the next step can reuse the MDB command.
        If IsNothing(drdMdb) = False Then
            drdMdb.Close()
        End If

        sb登録エラー.Length = 0
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        sb登録エラー.Append(vbNewLine & "投票情報取り込み終了" & vbTab & 現在日時())
        sb登録エラー.Append(vbNewLine & "読み込み件数" & vbTab & i_read.ToString)
        sb登録エラー.Append(vbNewLine & "正常件数" & vbTab & i_norm.ToString)
        sb登録エラー.Append(vbNewLine & "論理エラー件数" & vbTab & i_lerr.ToString)
        sb登録エラー.Append(vbNewLine & "登録エラー件数" & vbTab & i_enor.ToString)
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        mlog取り込み.単純ログ出力(sb登録エラー.ToString)

        Return objエラー

    End Function
    ''' <summary>
    ''' Maps one T_投票 row into the vote structure and returns whether it may be registered. A row is
    ''' absentee when 間接投票区分 is present or 不在者直接投票FLG is true. For an absentee row, 投票状態 is "3" with
    ''' a 返還日, else "2" with a 受理日, else "1"; any other row is "6". Failed code mappings are
    ''' appended to sb論理エラー.
    ''' </summary>
    Private Function 投票情報登録データ設定(ByRef ddrMdb As DbDataReader, ByRef obj投票情報 As C投票情報管理.st投票情報2, ByRef sb論理エラー As StringBuilder) As Boolean

        Dim 登録対象 As Boolean
        Dim str間接投票区分 As String
        Dim is間投有り As Boolean
        Dim is不在者直接 As Boolean
        Dim 投票日 As Date
        Dim 返還日 As Date
        Dim 受理日 As Date
        Dim 交付日 As Date
        Dim str端末 As String

        登録対象 = True

        str間接投票区分 = DbDataString(ddrMdb("間接投票区分"))
        is不在者直接 = False

        ' DbDataString returns Nothing only for DBNull, so an empty string still counts as an
        ' indirect-vote class.
        is間投有り = IsNothing(str間接投票区分) = False

        If (is間投有り = False) Then

            ' The direct-absentee flag is read only when 間接投票区分 is null; a row with both set is
            ' treated as indirect, not direct.
            is不在者直接 = DbDataBoolean(ddrMdb("不在者直接投票FLG"))

            If (is不在者直接) Then
                is間投有り = True
            End If

        End If

        投票日 = DbDataDate(ddrMdb("投票日"))
        返還日 = DbDataDate(ddrMdb("返還日"))
        受理日 = DbDataDate(ddrMdb("受理日"))
        交付日 = DbDataDate(ddrMdb("交付日"))
        ' The machine name is stamped as the processing terminal on every date that is set below.
        str端末 = Me.端末値()

        ' Resets every field, because the caller reuses one structure for all rows and values from
        ' the previous row must not carry over.
        obj投票情報 = Nothing

        obj投票情報.個人番号 = DbDataString(ddrMdb("個人コード"))

        If IsNothing(obj投票情報.個人番号) Then

            ' The placeholder "Null" keeps the log line readable; returning False keeps the row
            ' out of registration.
            obj投票情報.個人番号 = "Null"
            sb論理エラー.Append(論理エラー情報編集("個人コード", "Null", "必須項目データ未設定"))

            登録対象 = False

        End If

        ' A null 選挙コード becomes Integer.MinValue.
        obj投票情報.選挙ID = DbDataInt32(ddrMdb("選挙コード"))

        obj投票情報.処理ID = "0"
        If (is間投有り) Then

            If (返還日 <> Date.MinValue) Then

                obj投票情報.投票状態 = "3"
                obj投票情報.不在交付場所 = "99"
                obj投票情報.返票受付場所 = "99"

            ElseIf (受理日 <> Date.MinValue) Then

                obj投票情報.投票状態 = "2"
                obj投票情報.不在交付場所 = "99"
                obj投票情報.不在受理場所 = "99"

            Else

                obj投票情報.投票状態 = "1"
                obj投票情報.不在交付場所 = "99"

            End If

        Else

            ' Early-vote rows drop 受理日, so 不在受理日 below stays MinValue and no acceptance time or
            ' terminal is set.
            obj投票情報.投票状態 = "6"
            受理日 = Date.MinValue

        End If

        ' 投票方法 is mapped in two stages: MDB master, then the server conversion table.
        obj投票情報.投票方法 = データ変換(ddrMdb, "投票方法", mdicM_投票方法, "投票方法", mdic投票方法_投票方法, "投票方法→投票方法", sb論理エラー)

        If (is間投有り) Then


            If (is不在者直接) Then
                '不在者直接
                obj投票情報.受付区分 = "11"

            Else

                ' The indirect-vote class is mapped to the server reception class; an unmapped
                ' value becomes "" instead of Nothing.
                obj投票情報.受付区分 = データ変換(ddrMdb, "間接投票区分", mdicM_間接投票区分, "間接投票区分", mdic間接投票区分_受付区分, "間接投票区分→受付区分", sb論理エラー)

                If IsNothing(obj投票情報.受付区分) Then
                    obj投票情報.受付区分 = ""
                End If

                ' Only the class "施設" (compared case-insensitively) gets a facility number, mapped
                ' from 投票場所.
                If str間接投票区分 = "施設" Then
                    obj投票情報.不在施設番号 = データ変換(ddrMdb, "投票場所", mdicM_投票場所, "投票場所", mdic投票場所_施設, "投票場所→施設", sb論理エラー)
                End If

            End If

            ' Absentee rows store the mapped 不在受理結果 here; early-vote rows store the same mapping
            ' in 投票結果 below.
            obj投票情報.不在受理結果 = データ変換(ddrMdb, "投票方法", mdicM_投票方法, "投票方法", mdic投票方法_不在受理結果, "投票方法→不在受理結果", sb論理エラー)

        Else

            obj投票情報.受付区分 = "01"
            ' The voting, processing and roll-check timestamps are set only when 投票日 is present;
            ' MinValue means null.
            If (投票日 <> Date.MinValue) Then
                obj投票情報.投票日 = 投票日
                obj投票情報.投票処理日時 = 投票日
                obj投票情報.投票処理端末 = str端末
                obj投票情報.名簿対照処理日時 = obj投票情報.投票日
                obj投票情報.名簿対照処理端末 = str端末
            End If

            obj投票情報.投票結果 = データ変換(ddrMdb, "投票方法", mdicM_投票方法, "投票方法", mdic投票方法_不在受理結果, "投票方法→不在受理結果", sb論理エラー)

            obj投票情報.投票場所 = DbDataString(ddrMdb("期日前投票所コード"))
            If Not IsNothing(obj投票情報.投票場所) Then
                ' The early-voting place code is left-padded with zeros to CodeLenAccept, so "7"
                ' with length 3 becomes "007".
                obj投票情報.投票場所 = obj投票情報.投票場所.PadLeft(AppGlobal.System.CodeLenAccept, "0"c)
            End If

        End If

        obj投票情報.投票事由 = データ変換(ddrMdb, "事由", mdicM_事由, "事由", mdic事由_投票事由, "事由→投票事由", sb論理エラー)

        obj投票情報.不在請求日 = DbDataDate(ddrMdb("請求日"))
        obj投票情報.不在請求方法 = データ変換(ddrMdb, "請求方法", mdicM_請求方法, "請求方法", mdic請求方法_請求区分, "請求方法→不在請求方法", sb論理エラー)
        ' With no MDB master, the raw 申出区分 value goes straight to the server conversion table.
        obj投票情報.不在請求者区分 = データ変換(ddrMdb, "申出区分", Nothing, "", mdic申出区分_不在請求者区分, "申出区分→不在請求者区分", sb論理エラー)

        obj投票情報.不在交付日 = 交付日

        If (obj投票情報.不在交付日 <> Date.MinValue) Then
            ' Takes the date part of 交付日 and the time of 交付時間; a null time gives 00:00:00.
            obj投票情報.不在交付処理日時 = Me.日時値(交付日, DbDataDate(ddrMdb("交付時間")))
            obj投票情報.不在交付処理端末 = str端末
        End If

        obj投票情報.不在交付方法 = データ変換(ddrMdb, "交付方法", mdicM_交付方法, "交付方法", mdic交付方法_不在交付方法, "交付方法→不在交付方法", sb論理エラー)
        obj投票情報.不在受理日 = 受理日

        If (obj投票情報.不在受理日 <> Date.MinValue) Then
            obj投票情報.不在受理処理日時 = Me.日時値(受理日, DbDataDate(ddrMdb("受理時間")))
            obj投票情報.不在受理処理端末 = str端末
        End If

        obj投票情報.投票立会人１ = DbDataString(ddrMdb("投票立会人1"))
        obj投票情報.投票立会人２ = DbDataString(ddrMdb("投票立会人2"))

        ' 代理投票事由 also skips the MDB master and is converted directly.
        obj投票情報.代理事由 = データ変換(ddrMdb, "代理投票事由", Nothing, "", mdic代理投票事由_代理事由, "代理投票事由→代理事由", sb論理エラー)
        obj投票情報.代理補助者氏名１ = DbDataString(ddrMdb("補助者1"))
        obj投票情報.代理補助者氏名２ = DbDataString(ddrMdb("補助者2"))

        obj投票情報.返票受付日 = 返還日

        If (obj投票情報.返票受付日 <> Date.MinValue) Then
            ' The return processing time is the 返還日 value alone, with no time column combined.
            obj投票情報.返票受付処理日時 = 返還日
            obj投票情報.返票受付処理端末 = str端末
        End If

        Return 登録対象

    End Function

#End Region

#Region "選挙人台帳取り込み処理"

    ''' <summary>
    ''' Builds a register manager for the server kind, bound to the shared command, roster class and
    ''' date. It deletes every 選挙人台帳, 選挙人異動情報 and 入場券返送情報 row, then reads the whole of T_有権者 with no
    ''' election filter. Each row is mapped by 選挙人台帳登録データ設定 and registered, with the same counter
    ''' rules as the vote import.
    ''' </summary>
    Private Function T_有権者取り込み(ByRef cmdServer As DbCommand, ByRef cmdMdb As OleDbCommand, ByVal dat執行日 As Date, ByVal str名簿区分 As String) As 上流連携_別システム連携.stエラー情報

        Dim drdMdb As DbDataReader
        Dim i_ico As Integer
        Dim i_read As Integer
        Dim i_norm As Integer
        Dim i_lerr As Integer
        Dim i_enor As Integer
        Dim i_count As Integer
        Dim b_succes As Boolean
        Dim strSql As String
        Dim sb登録エラー As New StringBuilder
        Dim sb論理エラー As New StringBuilder
        Dim sb計算log As New StringBuilder
        Dim objエラー As New 上流連携_別システム連携.stエラー情報
        Dim objSenkyonintaiData As New C選挙人台帳管理.st選挙人台帳
        Dim objAdoDB As CDB
        Dim objSenkyoTaichou As C選挙人台帳管理
        Dim strMessage As String = ""
        Dim strGaku As String = ""

        i_read = 0
        i_count = 0
        i_norm = 0
        i_lerr = 0
        i_enor = 0
        b_succes = False
        i_ico = 0
        strSql = ""

        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        sb登録エラー.Append(vbNewLine & "有権者情報取り込み開始" & vbTab & 現在日時())
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        mlog取り込み.単純ログ出力(sb登録エラー.ToString)

        objAdoDB = Nothing
        ' "S" selects the SQL Server accessor and "J" the Jet accessor for the manager.
        If (AppGlobal.DB.Kind = DatabaseKind.SqlServer) Then
            AdoDB設定("S", objAdoDB)
        Else
            AdoDB設定("J", objAdoDB)
        End If

        objSenkyoTaichou = New C選挙人台帳管理(objAdoDB)
        With objSenkyoTaichou
            .SetDbCommand(cmdServer)
            .名簿区分 = str名簿区分
            .執行日 = dat執行日
        End With

        objSenkyonintaiData = Nothing
        strSql = ""
        drdMdb = Nothing

        Try

            strMessage = "サーバー側の選挙人台帳の削除"
            処理状態表示(strMessage)
            strGaku = Now.ToLongTimeString & "選挙人台帳　全件削除開始"
            strSql = SqlDeleteAll("選挙人台帳")
            cmdServer.CommandText = strSql
            i_ico = cmdServer.ExecuteNonQuery()
            strGaku = strGaku & vbNewLine & Now.ToLongTimeString & "選挙人台帳　全件削除終了 " & i_ico.ToString & " 件"

            strMessage = "サーバー側の選挙人異動情報の削除"
            処理状態表示(strMessage)
            strGaku &= vbNewLine & Now.ToLongTimeString & "選挙人異動情報 全件削除開始"
            strSql = SqlDeleteAll("選挙人異動情報")
            cmdServer.CommandText = strSql
            i_ico = cmdServer.ExecuteNonQuery()
            strGaku &= vbNewLine & Now.ToLongTimeString & "選挙人異動情報 全件削除終了 " & i_ico.ToString & " 件"

            strMessage = "サーバー側の入場券返送情報の削除"
            処理状態表示(strMessage)
            strGaku &= vbNewLine & Now.ToLongTimeString & "入場券返送情 全件削除開始"
            strSql = SqlDeleteAll("入場券返送情報")
            cmdServer.CommandText = strSql
            i_ico = cmdServer.ExecuteNonQuery()
            strGaku &= vbNewLine & Now.ToLongTimeString & "入場券返送情 全件削除終了 " & i_ico.ToString & " 件"

            strMessage = "指定されたＭＤＢからの有権者情報の件数読み込み"
            処理状態表示(strMessage)
            strGaku &= vbNewLine & Now.ToLongTimeString & "T_有権者 件数取得開始"

            strSql = "SELECT COUNT(*) AS cnt FROM T_有権者"
            cmdMdb.CommandText = strSql
            i_count = DbDataInt32(cmdMdb.ExecuteScalar())
            strGaku &= vbNewLine & Now.ToLongTimeString & "T_有権者 件数取得終了 " & i_count.ToString & " 件"

            進捗表示(0, i_count)

            strMessage = "指定されたＭＤＢからの有権者情報の読み込み"

            処理状態表示(strMessage)
            strGaku &= vbNewLine & Now.ToLongTimeString & "T_有権者 読込開始"

            strSql = "SELECT * FROM T_有権者"
            cmdMdb.CommandText = strSql
            drdMdb = cmdMdb.ExecuteReader()

            Do While drdMdb.Read

                i_read += 1

                If i_read Mod 10000 = 0 Then
                    strGaku &= vbNewLine & Now.ToLongTimeString & "T_有権者 読込終了 " & i_read.ToString & " 件"
                End If
                strMessage = "指定されたＭＤＢからの有権者情報の読み込み"
                sb論理エラー.Length = 0
                sb計算log.Length = 0

                ' Returns False only for a missing 個人コード; missing required fields other than this
                ' are logged, and the row is still registered.
                b_succes = Me.選挙人台帳登録データ設定(drdMdb, objSenkyonintaiData, sb論理エラー)

                If sb論理エラー.Length <> 0 Then
                    sb登録エラー.Length = 0
                    sb登録エラー.Append(vbNewLine & mstrログ区切り線2)
                    sb登録エラー.Append(vbNewLine & "個人コード「" & objSenkyonintaiData.個人番号 & "」")
                    sb論理エラー.Insert(0, sb登録エラー.ToString)
                    mlog取り込み.単純ログ出力(sb論理エラー.ToString)

                End If

                If b_succes = False Then

                    i_lerr += 1

                Else

                    strMessage = "サーバー側の選挙人台帳の登録"

                    With objSenkyoTaichou

                        b_succes = .選挙人台帳登録(objSenkyonintaiData, False, False)

                        If b_succes Then
                            ' A registered row with logic messages counts as a logic error rather
                            ' than normal.
                            If sb論理エラー.Length <> 0 Then
                                i_lerr += 1

                            Else
                                i_norm += 1

                            End If

                        Else

                            i_enor += 1

                            Dim エラー内容 As String

                            エラー内容 = .エラー内容

                            ' When the exception message equals the error text, a generic text is
                            ' used so that the log's detail line does not repeat it.
                            If IsNothing(.発生例外) = False AndAlso (.発生例外.Message = エラー内容) Then
                                エラー内容 = "有権者情報の登録でエラーが発生しました。"
                            End If

                            登録エラーログ編集(sb計算log, エラー内容, .発生例外, .実行SQL)
                            登録エラーログ出力(sb計算log.ToString)

                        End If

                    End With

                End If

                '処理中件数更新
                進捗表示(i_read)
                Me.処理件数表示(lbl読込件数_有権者, i_read)
                Me.処理件数表示(lbl正常件数_有権者, i_norm)
                Me.処理件数表示(lbl論理エラー件数_有権者, i_lerr)
                Me.処理件数表示(lbl登録エラー件数_有権者, i_enor)

                ' Checked after the counters are shown, so a stop takes effect between rows.
                If mbln取込中止 Then
                    Exit Do
                End If
            Loop

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = strMessage & "でエラーが発生しました。"
            objエラー.objException = ex
            objエラー.strエラーSql = strSql
        End Try

        ' Closed on both paths before the summary is written, so the MDB command can be reused.
        If IsNothing(drdMdb) = False Then
            drdMdb.Close()
        End If
        strGaku &= vbNewLine & Now.ToLongTimeString & "T_有権者 読込終了 " & i_read.ToString & " 件"

        sb登録エラー.Length = 0
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        sb登録エラー.Append(vbNewLine & "有権者情報取り込み終了" & vbTab & 現在日時())
        sb登録エラー.Append(vbNewLine & "読み込み件数" & vbTab & i_read.ToString)
        sb登録エラー.Append(vbNewLine & "正常件数" & vbTab & i_norm.ToString)
        sb登録エラー.Append(vbNewLine & "論理エラー件数" & vbTab & i_lerr.ToString)
        sb登録エラー.Append(vbNewLine & "登録エラー件数" & vbTab & i_enor.ToString)
        sb登録エラー.Append(vbNewLine & mstrログ区切り線1)
        mlog取り込み.単純ログ出力(sb登録エラー.ToString)
        Return objエラー

    End Function
    ''' <summary>
    ''' Codes other than "S" and "J" leave objAdoDB unchanged.
    ''' </summary>
    Private Sub AdoDB設定(ByVal strDbType As String, ByRef objAdoDB As CDB)

        Select Case strDbType

            Case "S"

                objAdoDB = New CDB_SqlServer

            Case "J"

                objAdoDB = New CDB_Jet

        End Select

    End Sub
    ''' <summary>
    ''' Maps one T_有権者 row into the register structure and returns whether it may be registered.
    ''' Only a missing 個人コード returns False. Missing 投票区, 番号, 性別, names, address or birth date only
    ''' add log lines. The attribute, movement entries and admission-ticket return date are derived
    ''' from the row's flags and dates.
    ''' </summary>
    Private Function 選挙人台帳登録データ設定(ByRef ddrMdb As DbDataReader, ByRef obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳, ByRef sb論理エラー As StringBuilder) As Boolean

        Dim 登録対象 As Boolean
        Dim dat選生年月日 As Date
        Dim dat選生年月日_YMD As String
        Dim int選挙人属性 As Integer
        Dim strtmp As Object

        登録対象 = True

        dat選生年月日_YMD = Nothing
        strtmp = Nothing

        ' Resets every field so values from the previous row do not carry over; the caller reuses
        ' one structure.
        obj選挙人台帳 = Nothing
        obj選挙人台帳.データ設定 = True
        ' Starts with an empty array so 異動情報追加 can use Length as the next index.
        obj選挙人台帳.異動情報 = {}

        obj選挙人台帳.個人番号 = DbDataString(ddrMdb("個人コード"))

        If IsNothing(obj選挙人台帳.個人番号) Then
            obj選挙人台帳.個人番号 = "Null"
            sb論理エラー.Append(論理エラー情報編集("個人コード", "Null", "必須項目データ未設定"))
            登録対象 = False
        End If


        obj選挙人台帳.投票区 = DbDataString(ddrMdb("投票区"))

        If IsNothing(obj選挙人台帳.投票区) Then
            sb論理エラー.Append(論理エラー情報編集("投票区", "Null", "必須項目データ未設定"))
        Else
            ' The voting district is left-padded with zeros to PlacePollsCode, so "5" with length
            ' 3 becomes "005".
            obj選挙人台帳.投票区 = obj選挙人台帳.投票区.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
        End If

        obj選挙人台帳.頁番号 = DbDataString(ddrMdb("頁"))

        obj選挙人台帳.行番号 = DbDataString(ddrMdb("番号"))

        If IsNothing(obj選挙人台帳.行番号) Then
            sb論理エラー.Append(論理エラー情報編集("番号", "Null", "必須項目データ未設定"))
        End If

        obj選挙人台帳.性別 = DbDataString(ddrMdb("性別"))

        If IsNothing(obj選挙人台帳.性別) Then
            sb論理エラー.Append(論理エラー情報編集("性別", "Null", "必須項目データ未設定"))
        End If

        obj選挙人台帳.カナ氏名 = DbDataString(ddrMdb("カナ氏名"))

        If IsNothing(obj選挙人台帳.カナ氏名) Then
            sb論理エラー.Append(論理エラー情報編集("カナ氏名", "Null", "必須項目データ未設定"))
        End If

        obj選挙人台帳.漢字氏名 = DbDataString(ddrMdb("氏名"))

        If IsNothing(obj選挙人台帳.漢字氏名) Then
            sb論理エラー.Append(論理エラー情報編集("氏名", "Null", "必須項目データ未設定"))
        End If

        obj選挙人台帳.現住所１ = DbDataString(ddrMdb("現住所地"))

        If IsNothing(obj選挙人台帳.現住所１) Then
            sb論理エラー.Append(論理エラー情報編集("現住所地", "Null", "必須項目データ未設定"))
        End If

        dat選生年月日 = DbDataDate(ddrMdb("生年月日"))

        If dat選生年月日 = Date.MinValue Then

            sb論理エラー.Append(論理エラー情報編集("生年月日", "Null", "必須項目データ未設定"))

        Else

            ' The birth date is stored as text with format yyyyMMdd; a null date leaves it unset.
            obj選挙人台帳.生年月日 = AppGlobal.Format.ToGG(dat選生年月日, "yyyyMMdd")

        End If

        obj選挙人台帳.現住所郵便番号 = DbDataString(ddrMdb("郵便番号"))

        If IsNothing(obj選挙人台帳.現住所郵便番号) = False Then

            '全てのハイフンを排除
            obj選挙人台帳.現住所郵便番号 = obj選挙人台帳.現住所郵便番号.Replace("-", "")

        End If

        obj選挙人台帳.異動先住所１ = DbDataString(ddrMdb("転出先現住所地"))
        obj選挙人台帳.メモ = DbDataString(ddrMdb("メモ"))

        ' The flags are checked in priority order: 南極 wins over 船員, and a row with neither is 一般.
        If DbDataBoolean(ddrMdb("南極FLG")) Then

            int選挙人属性 = 選挙人属性enum.南極

        ElseIf DbDataBoolean(ddrMdb("船員登録者FLG")) Then

            int選挙人属性 = 選挙人属性enum.船員

        Else

            int選挙人属性 = 選挙人属性enum.一般

        End If

        obj選挙人台帳.選挙人属性 = int選挙人属性.ToString("d")

        '異動項目の設定
        Me.異動情報設定(ddrMdb, obj選挙人台帳, sb論理エラー)

        ' The birth-date variable is reused for the admission-ticket return date.
        dat選生年月日 = DbDataDate(ddrMdb("入場券返送日"))

        If dat選生年月日 <> Date.MinValue Then

            ' The return item is marked present only when the date is set, stored as yyyy/MM/dd.
            obj選挙人台帳.Is入場券返送項目あり = True
            obj選挙人台帳.入場券返送日 = AppGlobal.Format.ToGG(dat選生年月日, "yyyy/MM/dd")

        End If

        obj選挙人台帳.データ設定 = False

        Return 登録対象


    End Function
    ''' <summary>
    ''' Adds one movement entry for each true status flag and for a mapped non-zero 転出区分, then
    ''' checks that entries and 転出日 agree. Entries without 転出日 give one log line per cause. A 転出日
    ''' without entries gives one line. 異動処理日 is set only when entries exist.
    ''' </summary>
    Private Sub 異動情報設定(ByRef ddrMdb As DbDataReader, ByRef obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳, ByRef sb論理エラー As StringBuilder)

        Dim dat異動日 As Date
        Dim dat異動更新日 As Date
        Dim int転出区分 As Integer
        Dim str異動事由コード As String = ""
        Dim lst異動事由 As New List(Of String)

        If DbDataBoolean(ddrMdb("失権者FLG")) Then

            ' Each entry carries a reason code from the enum and a kind, "1" or "0", as the two
            ' arguments show.
            Me.異動情報追加(ChangeCodeKind01.十一条.ToString("d"), "1", obj選挙人台帳)
            lst異動事由.Add("失権者FLG")

        End If

        If DbDataBoolean(ddrMdb("死亡者FLG")) Then

            異動情報追加(ChangeCodeKind00.死亡.ToString("d"), "0", obj選挙人台帳)
            lst異動事由.Add("死亡者FLG")

        End If

        If DbDataBoolean(ddrMdb("二重登録者FLG")) Then

            異動情報追加(ChangeCodeKind01.新住所地.ToString("d"), "1", obj選挙人台帳)
            lst異動事由.Add("二重登録者FLG")

        End If

        If DbDataBoolean(ddrMdb("成年後被後見人FLG")) Then

            異動情報追加(ChangeCodeKind91.四条.ToString("d"), "1", obj選挙人台帳)
            lst異動事由.Add("成年後被後見人FLG")

        End If

        ' Zero and Integer.MinValue both mean there is no move-out class.
        int転出区分 = GetInteger(ddrMdb("転出区分"))

        If int転出区分 <> 0 AndAlso int転出区分 <> Integer.MinValue Then

            ' An unmapped class is logged and adds no entry, so it does not count as a movement
            ' below.
            If mdic転出区分_異動事由.TryGetValue(int転出区分.ToString, str異動事由コード) = False Then

                sb論理エラー.Append(論理エラー情報編集("転出区分", int転出区分.ToString, "変換マスタ(転出区分→異動事由)に未登録"))

            Else

                異動情報追加(str異動事由コード, "0", obj選挙人台帳)
                lst異動事由.Add("転出区分")

            End If

        End If

        dat異動日 = DbDataDate(ddrMdb("転出日"))
        dat異動更新日 = DbDataDate(ddrMdb("異動更新日"))

        If obj選挙人台帳.異動情報.Length = 0 Then

            If dat異動日 <> Date.MinValue Then

                sb論理エラー.Append(論理エラー情報編集("異動日", AppGlobal.Format.ToGG(dat異動日, "yyyy/MM/dd"), "異動日設定あり　異動フラグ設定なし"))

            End If

        Else

            If dat異動更新日 <> Date.MinValue Then

                obj選挙人台帳.異動処理日 = AppGlobal.Format.ToGG(dat異動更新日, "yyyy/MM/dd")

            End If

            ' Example: 死亡者FLG true and 転出区分 3 mapped, with 転出日 null, give two lines, 死亡者FLG with
            ' data "True" and 転出区分 with data "3".
            If (dat異動日 = Date.MinValue) Then

                str異動事由コード = ""

                For Each strDate As String In lst異動事由

                    If strDate = "転出区分" Then

                        str異動事由コード = int転出区分.ToString()

                    Else

                        str異動事由コード = "True"

                    End If

                    sb論理エラー.Append(論理エラー情報編集(strDate, str異動事由コード, "異動日設定なし　異動フラグ設定あり"))

                Next

            Else

                ' With entries and a 転出日, the date is stored as yyyyMMdd.
                obj選挙人台帳.異動日 = AppGlobal.Format.ToGG(dat異動日, "yyyyMMdd")

            End If

        End If

    End Sub
    ''' <summary>
    ''' Grows the movement array by one with ReDim Preserve and fills the new last slot; entries
    ''' keep the order in which they were added.
    ''' </summary>
    Private Sub 異動情報追加(ByVal str異動事由コード As String, ByVal str異動事由種別 As String, ByRef obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳)

        Dim i異動数 As Integer

        i異動数 = obj選挙人台帳.異動情報.Length

        ReDim Preserve obj選挙人台帳.異動情報(i異動数)

        With obj選挙人台帳.異動情報(i異動数)

            .異動事由種別 = str異動事由種別
            .異動事由コード = str異動事由コード

        End With

    End Sub

#End Region

    ''' <summary>
    ''' Timestamp text used in the start and end lines of each step's log block.
    ''' </summary>
    Private Function 現在日時() As String

        Return AppGlobal.Format.ToGG(Now, "yyyy/MM/dd HH:mm:ss")

    End Function

#Region "エラーログ処理"

    ''' <summary>
    ''' The first call names the error-log file and writes the run header; every later call only
    ''' appends, so the file appears only if an error occurs.
    ''' </summary>
    Private Sub 登録エラーログ出力(ByVal strログデータ As String)

        With mlog登録エラー
            If .パス_取込ログ = "" Then
                .ファイル名指定初期設定(mstrログ名_登録エラー, "")
                .単純ログ出力(mstrログヘッダー)
            End If
            .単純ログ出力(strログデータ)
        End With

    End Sub
    ''' <summary>
    ''' Wraps the single SQL string in a one-element array and calls the array overload.
    ''' </summary>
    Private Sub 登録エラーログ編集(ByRef sb登録エラー As StringBuilder, ByVal strエラー内容 As String, ByRef 発生例外 As MessageDialogErrorException, ByRef 実行SQL As String)

        Dim objstrSql() As String

        objstrSql = {実行SQL}

        登録エラーログ編集(sb登録エラー, strエラー内容, 発生例外, objstrSql)

    End Sub
    ''' <summary>
    ''' Appends a separator, the error text, the exception message when there is one, and the SQL
    ''' lines. The first SQL follows the label on the same line, and every further SQL starts a new
    ''' line indented by a tab.
    ''' </summary>
    Private Sub 登録エラーログ編集(ByRef sb登録エラー As StringBuilder, ByVal strエラー内容 As String, ByRef 発生例外 As Exception, ByRef 実行SQL() As String)

        Dim j As Integer

        sb登録エラー.Append(vbNewLine & "----------------------------------------")
        sb登録エラー.Append(vbNewLine & "エラー内容" & vbTab & strエラー内容)

        If IsNothing(発生例外) = False Then
            sb登録エラー.Append(vbNewLine & "エラー詳細" & vbTab & 発生例外.Message)
        End If

        If 実行SQL.Length >= 1 Then

            sb登録エラー.Append(vbNewLine & "実行SQL" & vbTab)

            For j = 0 To 実行SQL.Length - 1

                If j >= 1 Then
                    sb登録エラー.Append(vbNewLine & vbTab)
                End If
                sb登録エラー.Append(実行SQL(j))

            Next

        End If

    End Sub
    ''' <summary>
    ''' Builds one log line; for example ("番号", "Null", "必須項目データ未設定") gives a newline, a tab, then
    ''' 列「番号」, データ「Null」 and エラー内容「必須項目データ未設定」 separated by tabs.
    ''' </summary>
    Private Function 論理エラー情報編集(ByVal str列 As String, ByVal strデータ As String, ByVal strエラー内容 As String) As String

        Return vbNewLine & vbTab & "列「" & str列 & "」" & vbTab & "データ「" & strデータ & "」" & vbTab & "エラー内容「" & strエラー内容 & "」"

    End Function
    ''' <summary>
    ''' Converts a column in two stages: the MDB master first, then the server conversion table.
    ''' Passing Nothing for either stage skips it. A null source returns Nothing with no message. A
    ''' miss in the first stage logs one line and skips the second, and a miss in the second logs
    ''' one line; both return Nothing. Example: "A" with master "A" to "01" and table "01" to "2"
    ''' returns "2".
    ''' </summary>
    Private Function データ変換(ByRef ddrMdb As DbDataReader, ByVal str列名 As String, ByRef dicマスタ As Dictionary(Of String, String), ByVal strマスタ名 As String, ByRef dic変換テーブル As Dictionary(Of String, String), ByVal str変換テーブル名 As String, ByRef sb論理エラー As StringBuilder) As String

        Dim strMDB変換元 As String
        Dim strMDB変換後 As String = Nothing
        Dim strCSV変換後 As String = Nothing

        strMDB変換元 = DbDataString(ddrMdb(str列名))

        If IsNothing(strMDB変換元) = False Then
            'ＭＤＢマスタからデータ取得

            If IsNothing(dicマスタ) = False Then

                If dicマスタ.TryGetValue(strMDB変換元, strMDB変換後) = False Then

                    sb論理エラー.Append(論理エラー情報編集(str列名, strMDB変換元, "ＭＤＢ側" & strマスタ名 & "マスタに未登録"))

                End If

            Else

                strMDB変換後 = strMDB変換元

            End If

            'コード変換
            If IsNothing(strMDB変換後) = False Then

                If IsNothing(dic変換テーブル) = False Then

                    If dic変換テーブル.TryGetValue(strMDB変換後, strCSV変換後) = False Then

                        sb論理エラー.Append(論理エラー情報編集(str列名, strMDB変換元, "変換マスタ(" & str変換テーブル名 & ")に未登録"))

                    End If

                Else

                    strCSV変換後 = strMDB変換後

                End If

            End If

        End If

        Return strCSV変換後

    End Function
    ''' <summary>
    ''' Combines the date part of one value with the time part of another, milliseconds included; a
    ''' 15th date and a 14:30:05 time give the 15th at 14:30:05.
    ''' </summary>
    Private Function 日時値(ByVal datDate As Date, ByVal datTime As Date) As Date

        Dim ans As Date

        ans = New Date(datDate.Year, datDate.Month, datDate.Day, datTime.Hour, datTime.Minute, datTime.Second, datTime.Millisecond)

        Return ans

    End Function
    ''' <summary>
    ''' Returns the machine name, which is recorded as the processing terminal.
    ''' </summary>
    Private Function 端末値() As String

        Return SystemInformation.ComputerName

    End Function

#End Region

#Region "進捗表示"

    ''' <summary>
    ''' Refresh repaints the label at once, because the UI thread is busy with the import.
    ''' </summary>
    Private Sub 処理状態表示(ByVal str処理状態 As String)

        lbl状態1.Text = str処理状態
        lbl状態1.Refresh()

    End Sub
    ''' <summary>
    ''' A non-zero maximum resets the bar to 0 with that maximum; any other call sets Value only
    ''' when it does not exceed Maximum, which a ProgressBar requires. A total of zero cannot be
    ''' told from an omitted one, so an empty table keeps the previous maximum. DoEvents lets paint
    ''' events and the stop click through.
    ''' </summary>
    Private Sub 進捗表示(ByVal intカウント As Integer, Optional ByVal int最大値 As Integer = 0)

        With pgb処理1

            If int最大値 <> 0 Then
                .Value = 0
                .Maximum = int最大値
            Else
                If .Maximum >= intカウント Then
                    .Value = intカウント
                End If
            End If

        End With

        System.Windows.Forms.Application.DoEvents()

    End Sub

#End Region

#Region "DbCommonDatabase派生削除"

    Private Function SqlDeleteAll(ByVal strTable As String) As String

        Dim strDeleteAll As String = ""

        ' TRUNCATE empties the table on SQL Server; on other servers a DELETE is used instead.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            strDeleteAll = "TRUNCATE TABLE " & strTable
        Else
            strDeleteAll = "DELETE FROM " & strTable
        End If

        Return strDeleteAll

    End Function

#End Region

#Region "DataReader戻り値変換関数"

    ''' <summary>
    ''' DBNull becomes Nothing; callers treat Nothing as "missing", while an empty string counts as
    ''' a value.
    ''' </summary>
    Private Function DbDataString(ByVal objValue As Object) As String

        Dim str戻り値 As String = Nothing

        If IsDBNull(objValue) = False Then

            str戻り値 = Convert.ToString(objValue)

        End If

        Return str戻り値

    End Function
    ''' <summary>
    ''' DBNull becomes Date.MinValue, which every caller treats as "no date".
    ''' </summary>
    Private Function DbDataDate(ByVal objValue As Object) As Date

        Dim dat戻り値 As Date = Date.MinValue

        If IsDBNull(objValue) = False Then

            dat戻り値 = Convert.ToDateTime(objValue)

        End If

        Return dat戻り値

    End Function
    ''' <summary>
    ''' DBNull becomes Integer.MinValue, so 0 stays a real value.
    ''' </summary>
    Private Function DbDataInt32(ByVal objValue As Object) As Integer

        Dim int戻り値 As Integer = Integer.MinValue

        If IsDBNull(objValue) = False Then

            int戻り値 = Convert.ToInt32(objValue)

        End If

        Return int戻り値

    End Function
    ''' <summary>
    ''' DBNull becomes False, so a null flag is the same as an unset flag.
    ''' </summary>
    Private Function DbDataBoolean(ByVal objValue As Object) As Boolean

        Dim bln戻り値 As Boolean = False

        If IsDBNull(objValue) = False Then

            bln戻り値 = Convert.ToBoolean(objValue)

        End If

        Return bln戻り値

    End Function
#End Region

    ''' <summary>
    ''' Loads the election kinds first and the conversion dictionaries only if that succeeded; the
    ''' first error is returned.
    ''' </summary>
    Private Function Serverマスタ取得() As 上流連携_別システム連携.stエラー情報

        Dim objエラー As New 上流連携_別システム連携.stエラー情報

        objエラー = 選挙種別マスタ取得()

        If objエラー.Isエラー = False Then

            objエラー = 変換マスタ取得()

        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Reads every row of 選挙種別マスタ into mlst選挙種別情報, resolving each kind's back-calc days. One
    ''' structure is reused for every row, but List.Add stores a copy of the value, so earlier
    ''' entries are not affected. An exception stops the loop, leaving the rows read so far in the
    ''' list.
    ''' </summary>
    Private Function 選挙種別マスタ取得() As 上流連携_別システム連携.stエラー情報

        Dim tbl As DataTable = Nothing
        Dim row As DataRow
        Dim stret As New 上流連携_別システム連携.st選挙種別情報
        Dim objエラー As New 上流連携_別システム連携.stエラー情報
        Dim strSql As String
        Dim ErrMsg As String

        objエラー = Nothing
        ErrMsg = ""

        '選挙種別マスタ取得
        strSql = ""
        strSql &= "SELECT"
        strSql &= " c_key AS [選挙種別]"
        strSql &= ",c_data AS [名称]"
        strSql &= ",c_wk AS [選挙区分]"
        strSql &= ",c_swk AS [名簿区分]"
        strSql &= ",c_ad AS [短縮名]"
        strSql &= ",c_seki AS [略称]"
        strSql &= ",c_ad1 AS [公示日逆算]"
        strSql &= "FROM 選挙種別マスタ"

        Try

            tbl = AppGlobal.DB.GetDataTable(strSql)
            For Each row In tbl.Rows

                With Me

                    stret.選挙種別 = .GetString(row("選挙種別"))
                    stret.選挙名称 = .GetString(row("名称"))
                    stret.選挙短縮名 = .GetString(row("短縮名"))
                    stret.選挙略称 = .GetString(row("略称"))
                    ' A missing or negative master value is replaced by the default for the kind.
                    stret.公示日逆算値 = 公示日逆算値(stret.選挙種別, row("公示日逆算"))

                End With

                mlst選挙種別情報.Add(stret)

            Next row

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = "サーバー側選挙種別マスタの取得でエラーが発生しました。"
            objエラー.strエラーSql = strSql
            objエラー.objException = ex

        End Try

        If IsNothing(tbl) = False Then
            tbl.Dispose()
            tbl = Nothing
        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Reads the master value with Integer.MinValue as the default, so a null or negative value
    ''' takes ElectionInformation's default for the kind. The kind text must convert to Integer;
    ''' otherwise CType throws into the caller's Catch.
    ''' </summary>
    Private Function 公示日逆算値(ByVal str選挙種別 As String, ByVal obj公示日逆算値 As Object) As Integer

        Dim int公示日逆算値 As Integer

        int公示日逆算値 = GetInteger(obj公示日逆算値, Integer.MinValue)

        '未設定なら規定値とる
        If int公示日逆算値 < 0 Then
            int公示日逆算値 = ElectionInformation.GetDefaultNoticeBackCalc(CType(str選挙種別, Integer))
        End If

        Return int公示日逆算値

    End Function
    ''' <summary>
    ''' Returns the first entry whose kind equals the given text. With no match it returns a default
    ''' structure: Nothing strings and 0 back-calc days.
    ''' </summary>
    Private Function 選挙種別情報取得(ByVal str選挙種別 As String) As 上流連携_別システム連携.st選挙種別情報

        Dim stret As New 上流連携_別システム連携.st選挙種別情報

        For Each stItem As 上流連携_別システム連携.st選挙種別情報 In mlst選挙種別情報

            If stItem.選挙種別 = str選挙種別 Then

                stret = stItem
                Exit For

            End If

        Next

        Return stret

    End Function

    ''' <summary>
    ''' Opens the log path with its associated application through the shell; any failure is shown
    ''' as an error box.
    ''' </summary>
    Private Sub ログ表示(ByVal strパス_ログ As String)

        Try
            System.Diagnostics.Process.Start(strパス_ログ)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "ログの表示でエラーが発生しました。", ex)
        End Try

    End Sub

#Region "ＭＤＢファイル選択処理"

    ''' <summary>
    ''' Starts the file dialog in the folder part of the current path: "C:\data\a.mdb" gives
    ''' "C:\data" and the default "C:\" gives "C:". A chosen file goes into the text box and is
    ''' validated at once. A cancelled dialog shows an error only when the dialog reported one.
    ''' </summary>
    Private Sub cmd参照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照.Click

        Dim objF As Cファイルダイアログ
        Dim strInitPath As String = ""
        Dim strMDBPath As String = ""
        Dim i As Integer
        Dim strPath As String = txtＭＤＢPath.Text

        i = strPath.LastIndexOf("\")

        ' A backslash at index 0, or none at all, leaves the start folder empty.
        If i > 0 Then
            strInitPath = strPath.Substring(0, i)
        End If

        objF = New Cファイルダイアログ

        With objF
            If .ファイル選択(strInitPath, strMDBPath) Then

                txtＭＤＢPath.Text = strMDBPath
                If ＭＤＢファイルチェック(strMDBPath) Then
                Else
                    Exit Sub
                End If

            Else

                If .strエラー情報 <> "" Then

                    Me.ShowErrorBox(AppGlobal.User, "ファイル選択時にエラーが発生しました" & vbNewLine & "(" & .strエラー情報 & ")")

                End If

            End If

        End With

    End Sub
    ''' <summary>
    ''' Opens the MDB and counts how many of M_選挙名, T_投票 and T_有権者 appear among its user tables;
    ''' fewer than three rejects the file. The connection is closed and disposed whatever the
    ''' result.
    ''' </summary>
    Private Function MDB定義確認(ByVal strMDBパス As String) As 上流連携_別システム連携.stエラー情報

        Dim int1 As Integer
        Dim intCount As Integer
        Dim objMDB As clsOperateMDB
        Dim tbl As DataTable
        Dim objエラー As New 上流連携_別システム連携.stエラー情報
        Dim str As String

        objMDB = Nothing
        tbl = Nothing

        intCount = 0

        Try

            objMDB = New clsOperateMDB
            objMDB.OpenConnection(strMDBパス)

            ' The fourth restriction is the table type, so only user tables are listed and views
            ' and system tables are left out.
            tbl = objMDB.mConnection.GetSchema("Tables", {Nothing, Nothing, Nothing, "TABLE"})

            For int1 = 0 To tbl.Rows.Count - 1

                With tbl.Rows(int1)

                    str = tbl.Rows(int1)("TABLE_NAME").ToString.ToUpper

                    Select Case str

                        Case "M_選挙名", "T_投票", "T_有権者"

                            intCount += 1

                    End Select

                    ' The scan stops once all three names are found.
                    If intCount = 3 Then
                        Exit For
                    End If

                End With

            Next

            If intCount <> 3 Then

                objエラー.Isエラー = True
                objエラー.strメッセージ = "指定されたファイルには選挙名マスタ等がありません。"
                objエラー.strメッセージ &= vbNewLine & "取り込み対象のＭＤＢとは異なるようです。"

            End If


        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = "指定されたＭＤＢからのテーブル情報の取得でエラーが発生しました。"
            objエラー.objException = ex
        End Try


        If IsNothing(objMDB) = False Then
            objMDB.mConnection.Close()
            objMDB.Dispose()
        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Reads the M_選挙名 rows whose 選挙FLG is true, ordered by 投票日 then 選挙コード, and resolves each code
    ''' to a kind and a roster class. Problems are only flagged while reading and every row is kept.
    ''' After reading, the file is refused when it has no rows, then when any code is unmapped, then
    ''' when any 投票日 is missing, in that order.
    ''' </summary>
    Private Function 選挙名マスタ取得(ByVal strMDBPath As String) As 上流連携_別システム連携.stエラー情報

        Dim b_succes As Boolean
        Dim b日付 As Boolean
        Dim b選挙種別 As Boolean
        Dim cmd As OleDbCommand
        Dim objMDB As clsOperateMDB
        Dim drResult As DbDataReader
        Dim objM_選挙名 As stM_選挙名
        Dim objエラー As New stエラー情報
        Dim strsql As String

        mlstM_選挙名.Clear()

        cmd = New OleDbCommand
        objMDB = New clsOperateMDB
        objMDB.OpenConnection(strMDBPath)
        cmd.Connection = objMDB.mConnection

        strsql = ""
        b日付 = False
        b選挙種別 = False
        b_succes = False
        drResult = Nothing

        Try
            strsql = "SELECT * FROM M_選挙名"
            strsql &= " WHERE 選挙FLG = True"
            strsql &= " ORDER BY 投票日,選挙コード"

            cmd.CommandText = strsql
            drResult = cmd.ExecuteReader()

            Dim strkey As String
            Dim strdata As String

            Do While drResult.Read

                strdata = ""
                strkey = ""

                With objM_選挙名

                    ' Resets every field so values from the previous row do not carry over.
                    objM_選挙名 = Nothing
                    .選挙コード = Me.GetInteger(drResult("選挙コード"))

                    ' An unmapped code only raises a flag, so the remaining rows are still read
                    ' and the file is refused after the loop.
                    If mdic選挙コード_選挙種別.TryGetValue(.選挙コード.ToString, strdata) = False Then
                        b選挙種別 = True

                    Else

                        .選挙種別情報 = Me.選挙種別情報取得(strdata)

                    End If

                    ' TryGetValue writes straight into 名簿区分. On a miss it is set to Nothing, and
                    ' the MDB is refused below.
                    If mdic選挙コード_名簿区分.TryGetValue(.選挙コード.ToString, .名簿区分) = False Then
                        b_succes = True
                    End If

                    .投票日 = Me.GetDate(drResult("投票日"))

                    If .投票日 = Date.MinValue Then
                        b日付 = True
                    End If

                    .告示日 = Me.GetDate(drResult("告示日"))

                    ' Derives 告示日 as 投票日 minus the kind's back-calc days, so 12 days before day 21
                    ' gives day 9. When the kind is unknown its 選挙種別 is Nothing, which VB treats
                    ' as equal to "", so no date is derived.
                    If .告示日 = Date.MinValue AndAlso .選挙種別情報.選挙種別 <> "" AndAlso .投票日 <> Date.MinValue Then
                        .告示日 = .投票日.AddDays(.選挙種別情報.公示日逆算値 * -1)
                    End If

                    .選挙正式名称 = Me.GetString(drResult("選挙正式名称"))
                    .選挙名 = Me.GetString(drResult("選挙名"))

                    mlstM_選挙名.Add(objM_選挙名)

                End With

            Loop

            ' The reader is closed only on the success path; on an exception the connection is
            ' closed below.
            If IsNothing(drResult) = False Then
                drResult.Close()
            End If

        Catch ex As Exception
            objエラー.Isエラー = True
            objエラー.strメッセージ = "指定されたＭＤＢからの選挙名マスタの読み込みでエラーが発生しました。"
            objエラー.objException = ex
            objエラー.strエラーSql = strsql
        End Try


        If IsNothing(objMDB) = False Then
            objMDB.mConnection.Close()
        End If

        ' The checks run in priority order, so only one message is returned even when several
        ' problems exist.
        If objエラー.Isエラー = False Then

            If (mlstM_選挙名.Count <= 0) Then

                objエラー.Isエラー = True
                objエラー.strメッセージ = "指定されたＭＤＢには選挙名マスタが登録されていません。"

            ElseIf b選挙種別 OrElse b_succes Then

                objエラー.Isエラー = True
                objエラー.strメッセージ = "指定されたＭＤＢには、選挙コード変換マスタに未登録の選挙コードの選挙が登録されています。"

            ElseIf b日付 Then

                objエラー.Isエラー = True
                objエラー.strメッセージ = "指定されたＭＤＢには、投票日が未登録の選挙が登録されています。"

            End If

        End If

        Return objエラー

    End Function
    ''' <summary>
    ''' Blanks all twelve counter labels and the status label, and sets the progress bar to 0.
    ''' </summary>
    Private Sub 件数クリア()

        lbl読込件数_選挙名.Text = ""
        lbl読込件数_投票.Text = ""
        lbl読込件数_有権者.Text = ""
        lbl正常件数_選挙名.Text = ""
        lbl正常件数_投票.Text = ""
        lbl正常件数_有権者.Text = ""
        lbl論理エラー件数_選挙名.Text = ""
        lbl論理エラー件数_投票.Text = ""
        lbl論理エラー件数_有権者.Text = ""
        lbl登録エラー件数_選挙名.Text = ""
        lbl登録エラー件数_投票.Text = ""
        lbl登録エラー件数_有権者.Text = ""
        lbl状態1.Text = ""
        pgb処理1.Value = 0

    End Sub
    ''' <summary>
    ''' Formats with thousands separators, so 12345 shows as "12,345".
    ''' </summary>
    Private Sub 処理件数表示(ByRef lbl As Label, ByVal int件数 As Integer)

        lbl.Text = int件数.ToString("#,##0")

    End Sub
    ''' <summary>
    ''' Leaving the path box re-runs the same check as the import button.
    ''' </summary>
    Private Sub txtＭＤＢPath_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtＭＤＢPath.Validated

        Dim strMDBPath As String

        strMDBPath = txtＭＤＢPath.Text.Trim

        ＭＤＢファイルチェック(strMDBPath)

    End Sub
    ''' <summary>
    ''' Checks the path in order: not empty, has a file name, exists. It then checks the MDB's
    ''' tables and loads its election rows, and fills the combo when both pass. Messages are shown
    ''' here, so callers only need the Boolean. A path equal to the cached one (case-insensitively)
    ''' passes at once without re-reading.
    ''' </summary>
    Private Function ＭＤＢファイルチェック(ByVal strMDBPath As String) As Boolean

        Dim b_success As Boolean
        Dim objエラー As New 上流連携_別システム連携.stエラー情報

        b_success = False

        If strMDBPath = "" Then
            ShowInformationBox(Me, "取り込むＭＤＢファイルを指定してください。")
        Else

            ' GetName returns "" for a path ending in a separator, such as the default "C:\".
            If My.Computer.FileSystem.GetName(strMDBPath) = "" Then
                ShowInformationBox(Me, "取り込むＭＤＢファイルを指定してください。")
            Else
                If My.Computer.FileSystem.FileExists(strMDBPath) = False Then
                    ShowInformationBox(Me, "【" & strMDBPath & "】が見つかりません。")
                Else

                    If mstrMDBPath = strMDBPath Then
                        b_success = True
                    Else
                        objエラー = MDB定義確認(strMDBPath)

                        If objエラー.Isエラー = False Then
                            'エラーが無い場合
                            objエラー = 選挙名マスタ取得(strMDBPath)
                        End If

                        If objエラー.Isエラー = False Then
                            'エラーが無い場合
                            Me.執行日コンボ設定(cmb執行日)
                            b_success = True
                        Else
                            ShowErrorBox(AppGlobal.User, objエラー.strメッセージ, objエラー.objException, objエラー.strエラーSql)

                        End If

                    End If

                End If
            End If
        End If

        If b_success = True Then
            mstrMDBPath = strMDBPath
        Else
            ' Any failure clears the combo and the cached path, so the next check re-reads the
            ' file and the import cannot use a stale date list.
            With Me.cmb執行日
                .DataSource = Nothing
                .Items.Clear()
            End With
            mstrMDBPath = ""
            txtＭＤＢPath.Focus()
        End If

        Return b_success

    End Function

#End Region

#Region "執行日選択処理"

    ''' <summary>
    ''' Adds one combo item per loaded election row. The display text is the Japanese-formatted
    ''' date, five spaces and the roster class name; the value is the roster class code. The last
    ''' item is selected, which is the latest voting day because the rows are ordered by 投票日.
    ''' </summary>
    Private Sub 執行日コンボ設定(ByRef cboObj As ControlBasisCombobox)

        Dim cboitem As Cコンボアイテム
        Dim dat執行日 As Date
        Dim objM_選挙名 As stM_選挙名
        Dim str執行日 As String
        Dim str名簿区分 As String

        cboitem = New Cコンボアイテム

        For Each objM_選挙名 In mlstM_選挙名

            dat執行日 = objM_選挙名.投票日
            str名簿区分 = ""
            ' An unknown roster class leaves the name Nothing, which & treats as an empty string,
            ' so the item shows only the date.
            mdic名簿区分.TryGetValue(objM_選挙名.名簿区分, str名簿区分)
            str執行日 = Me.執行日コンボ表示データ編集(dat執行日, str名簿区分)
            cboitem.アイテム追加(str執行日, objM_選挙名.名簿区分, False)

        Next

        With cboObj
            .DataSource = Nothing
            .Items.Clear()
            If mlstM_選挙名.Count >= 1 Then
                cboitem.コンボ設定(cboObj)
                .SelectedIndex = -1

                If .Items.Count >= 1 Then
                    .SelectedIndex = .Items.Count - 1
                End If

            End If
        End With

    End Sub
    ''' <summary>
    ''' 執行日コンボ表示データ取得 reads the date back from the first 13 characters of this text.
    ''' </summary>
    Private Function 執行日コンボ表示データ編集(ByVal dat執行日 As Date, ByVal str名簿区分名 As String) As String

        Dim str執行日Data As String

        str執行日Data = AppGlobal.Format.ToJP(dat執行日) & "     " & str名簿区分名

        Return str執行日Data

    End Function
    ''' <summary>
    ''' Reads back what 執行日コンボ設定 stored: the roster class code from SelectedValue, and the date
    ''' parsed from the trimmed first 13 characters of the display text. This relies on the
    ''' formatted date plus padding filling at least 13 characters.
    ''' </summary>
    Private Sub 執行日コンボ表示データ取得(ByRef dat執行日 As Date, ByRef str名簿区分 As String)

        str名簿区分 = Convert.ToString(cmb執行日.SelectedValue)
        dat執行日 = AppGlobal.Format.ParseDate(cmb執行日.Text.Substring(0, 13).Trim)

    End Sub

#End Region

End Class
