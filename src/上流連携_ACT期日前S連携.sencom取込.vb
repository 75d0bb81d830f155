' Imports several kinds of code master data from the tormedex table of a given ActDB into the
' server-side tormedex table and the related master tables, with one function per kind. Each
' import function clears its counts, writes a start log, reads a digit-count header row and passes
' its c_sb1 as c_ad to sencom桁数更新, deletes the server rows, then reads the source rows and
' registers them one at a time. Each failing row is counted in 登録エラー and logged, and the loop goes
' on. Any other exception sets Isエラー on the returned stエラー情報 and is logged through 例外時処理. The
' updated str処理内容 names the stage in either message, and the counts are always added into 累積,
' shown on the 各種マスタ labels, and written to the end log.
Option Compare Text

Partial Public Class 上流連携_ACT期日前S連携

    Inherits 上流連携_Basis

    ''' <summary>
    ''' Only builds the INSERT text and executes nothing. The ID column always gets mstr汎用ID_執行日ID,
    ''' and the other values go in as SQL literals through GetSqlStringValue and GetSqlDayValue.
    ''' </summary>
    Private Function Sql_執行日IDマスタ登録(ByVal dat執行日 As DateTime, ByVal int執行日ID As Integer _
                          , ByVal str執行日MEMO As String) As String
        Dim Sql As String

        Sql = "INSERT INTO [執行日IDマスタ] ([ID],[CodeI],[DataS],[DataD],[UpdateTime],[UpdateUser]) "
        Sql &= " VALUES ("
        Sql &= "  " & GetSqlStringValue(mstr汎用ID_執行日ID)
        Sql &= ", " & int執行日ID.ToString
        Sql &= ", " & GetSqlStringValue(str執行日MEMO)
        Sql &= ", " & GetSqlDayValue(dat執行日)
        ' This is concatenated as SQL text, so the timestamp is taken by the database when the
        ' statement runs, not from the client clock.
        Sql &= ", " & AppGlobal.DB.GetServerNowSql()
        Sql &= ", " & GetSqlStringValue(AppGlobal.User.UserID)
        Sql &= ")"

        Return Sql

    End Function


    ''' <summary>
    ''' Builds an INSERT of all eleven stTormedex columns, each written as a string literal through
    ''' GetSqlStringValue. The structure is passed ByRef but is only read.
    ''' </summary>
    Private Function Sql_sencomコピー(ByRef objTormedex As stTormedex) As String
        Dim Sql As String

        Sql = "INSERT INTO tormedex"
        Sql &= " (c_id, c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki, c_scd, c_ad1, c_ad2)"

        Sql &= " VALUES ("
        Sql &= " " & GetSqlStringValue(objTormedex.c_id)
        Sql &= "," & GetSqlStringValue(objTormedex.c_key)
        Sql &= "," & GetSqlStringValue(objTormedex.c_skey)
        Sql &= "," & GetSqlStringValue(objTormedex.c_data)
        Sql &= "," & GetSqlStringValue(objTormedex.c_wk)
        Sql &= "," & GetSqlStringValue(objTormedex.c_swk)
        Sql &= "," & GetSqlStringValue(objTormedex.c_ad)
        Sql &= "," & GetSqlStringValue(objTormedex.c_seki)
        Sql &= "," & GetSqlStringValue(objTormedex.c_scd)
        Sql &= "," & GetSqlStringValue(objTormedex.c_ad1)
        Sql &= "," & GetSqlStringValue(objTormedex.c_ad2)
        Sql &= ")"

        Return Sql

    End Function

    ''' <summary>
    ''' Adds this run's counts into 累積 and then shows the cumulative totals, not the run's own. For
    ''' example, 累積.読込 of 10 plus a run that read 3 shows 13. Each import function calls this once,
    ''' after its Try block, so calling it again for the same run would add the run twice.
    ''' </summary>
    Private Sub 処理件数表示_各種マスタ(ByRef obj処理件数 As st処理件数)

        obj処理件数.累積.読込 += obj処理件数.読込
        obj処理件数.累積.正常登録 += obj処理件数.正常登録
        obj処理件数.累積.論理エラー += obj処理件数.論理エラー
        obj処理件数.累積.登録エラー += obj処理件数.登録エラー

        処理件数表示(lbl読込件数_各種マスタ, obj処理件数.累積.読込)
        処理件数表示(lbl正常件数_各種マスタ, obj処理件数.累積.正常登録)
        処理件数表示(lbl論理エラー件数_各種マスタ, obj処理件数.累積.論理エラー)
        処理件数表示(lbl登録エラー件数_各種マスタ, obj処理件数.累積.登録エラー)

    End Sub

    ''' <summary>
    ''' Imports one tormedex ID from ActDB into the server tormedex table. Isエラー is set only when a
    ''' failure escapes the per-row handling; the counts and the end log are written in both cases.
    ''' </summary>
    Private Function M_sencom取り込み(ByRef obj処理件数 As st処理件数 _
                                      , ByRef ActDB As CDbRead _
                                      , ByVal strTormedexID As String _
                                      , ByVal strTormedexHeader As String _
                                      , ByVal strデータ種別 As String _
                                      , ByVal bln入れ替え登録 As Boolean _
                                       ) As stエラー情報
        Dim dbread1 As Data.Common.DbDataReader
        Dim Sql As New System.Text.StringBuilder
        Dim SqlErr As New System.Text.StringBuilder
        Dim intResult As Integer
        Dim objTormedex As stTormedex
        Dim objエラー情報 As New stエラー情報

        Dim strSQL As String = ""
        Dim str処理内容 As String = ""
        Dim strファイル名 As String = ""
        Dim str受付場所コード As String = ""
        dbread1 = Nothing
        ' Keeps the kind without the suffix for the digit-count messages; for example "投票区" stays
        ' here while strデータ種別 becomes "投票区情報".
        Dim strコード種別 As String = strデータ種別
        '「データ種別 & 情報」がsencom.c_kata に入っているため、より厳密に限定
        strデータ種別 = strデータ種別 & "情報"
        ' Resets the per-run counts before anything is read, so the end log and the 累積 addition
        ' cover this call only.
        obj処理件数.クリア()
        Me.取り込み開始時処理(strデータ種別)

        str処理内容 = strデータ種別 & "の取り込み"
        Me.処理状態表示(str処理内容)

        ' One stTormedex is built with this ID and reused for the header update, the delete and
        ' every row.
        objTormedex = New stTormedex(strTormedexID)
        Try

            ' In replace mode the header digit count is refreshed and the server rows for this ID
            ' are deleted before registering with sencom登録. Otherwise nothing is deleted and each
            ' row goes through sencom更新.
            If bln入れ替え登録 = True Then
                '-----------------------------------------
                '対象DBから各種情報の変更コード桁数情報の読み込み
                '-----------------------------------------
                str処理内容 = "指定されたＤＢからの" & strコード種別 & "コード桁数情報の読み込み"
                strSQL = "SELECT * FROM tormedex"
                ' The header row uses c_hd '00' with strTormedexHeader as c_id and the ID as c_key.
                ' The data query below puts strTormedexHeader in c_hd and the ID in c_id.
                strSQL &= " WHERE c_hd = '00'"
                strSQL &= " AND c_id = " & GetSqlStringValue(strTormedexHeader)
                strSQL &= " AND c_key = " & GetSqlStringValue(strTormedexID)        '各種情報用のID 02:投票区ID
                dbread1 = ActDB.DbReadStart(strSQL)

                ' A missing header row is only logged; the code goes on to the delete and the data
                ' read.
                If dbread1.Read = True Then
                    '-----------------------------------------
                    'サーバー側の tormedex の各種情報の変更コード桁数情報の更新
                    '-----------------------------------------
                    str処理内容 = "サーバー側の" & strコード種別 & "コード桁数情報の更新"
                    ' The header's c_sb1 is carried as c_ad. It is still set on objTormedex when
                    ' sencom削除 is called just below.
                    objTormedex.c_ad = GetString(dbread1("c_sb1"))
                    intResult = mDbMirenia.sencom桁数更新(objTormedex)

                Else
                    mlog取り込み.単純ログ出力(strデータ種別 & "の取り込み")
                    mlog取り込み.単純ログ出力("指定されたＤＢにヘッダデータが未登録")
                End If

                ' Closed here because dbread1 is reassigned at the data query, and the Finally
                ' block can only close the reader it last holds.
                dbread1.Close()

                '-----------------------------------------
                'サーバー側の tormedex の各種データの削除
                '-----------------------------------------
                str処理内容 = "サーバー側の" & strデータ種別 & "の削除"
                ' This runs whether or not the header row was found. Nothing in this function
                ' undoes it if a later step throws.
                intResult = mDbMirenia.sencom削除(objTormedex)
            End If

            '-----------------------------------------
            '対象DBから各種情報の読み込み
            '-----------------------------------------
            str処理内容 = "指定されたＤＢからの" & strデータ種別 & "の読み込み"
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = " & GetSqlStringValue(strTormedexHeader)
            strSQL &= " AND c_id = " & GetSqlStringValue(strTormedexID)        '各種情報用のID 02:投票区ID
            ' Here the source reader is opened after the server delete, which is the reverse of
            ' the other import functions below.
            dbread1 = ActDB.DbReadStart(strSQL)

            '-----------------------------------------
            'サーバー側の tormedex に各種情報登録
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strデータ種別 & "の登録"


            ' 読込 goes up before registration, and each row then adds to exactly one of 正常登録 or
            ' 登録エラー. A column read that throws leaves the loop through the outer Catch with 読込
            ' already counted.
            While dbread1.Read = True

                obj処理件数.読込 += 1
                ' 対象DBから各種情報を読む

                objTormedex.Init()
                ' Only these three columns are copied per row; c_id stays the ID given to the
                ' constructor.
                objTormedex.c_key = GetString(dbread1("c_key")) '02:投票区 06:受付場所 等
                objTormedex.c_skey = GetString(dbread1("c_skey"))                '投票区 06:受付場所 等
                objTormedex.c_data = GetString(dbread1("c_data"))                '投票区 06:受付場所 等

                ' Catching per row lets the remaining rows still be registered after one fails.
                Try
                    '登録
                    If bln入れ替え登録 = True Then
                        intResult = mDbMirenia.sencom登録(objTormedex)
                    Else
                        intResult = mDbMirenia.sencom更新(objTormedex)
                    End If

                    obj処理件数.正常登録 += 1

                Catch ex As Exception
                    obj処理件数.登録エラー += 1

                    Dim objEx As Exception = ex
                    ' Read right after the failing call so the log carries mDbMirenia.実行SQL as it
                    ' stands at that moment.
                    Dim strSqls() As String = {mDbMirenia.実行SQL}
                    ' SqlErr is shared across rows, so it is emptied first to keep each log entry
                    ' to this row's error alone.
                    SqlErr.Length = 0
                    Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                    Me.登録エラーログ出力(SqlErr.ToString)
                End Try


            End While


        Catch ex As Exception

            ' Reached for failures outside the per-row Try, such as the header read, the delete or
            ' opening the reader. str処理内容 still holds the stage that was running, which makes the
            ' message name it.
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理内容 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = mDbMirenia.実行SQL
            Me.例外時処理(objエラー情報)

        Finally
            ' Close may run again on a reader already closed in the Try, which DbDataReader
            ' allows.
            If IsNothing(dbread1) = False Then dbread1.Close()
        End Try

        ' Runs after both success and an outer exception, so partial counts are always shown and
        ' logged.
        Me.処理件数表示_各種マスタ(obj処理件数)

        '各所属の終了処理
        Me.取り込み終了時処理(strデータ種別, obj処理件数)

        Return objエラー情報
    End Function

    ''' <summary>
    ''' Builds two server rows from three source reads: the code row under '10'/'B1' and the name
    ''' rows under '17' and '18'. The prefecture row under mstrTormedexID_ｼｽﾃﾑ導入都道府県 gets the first
    ''' two characters of the code, and the municipality row gets the full code. Only the two name
    ''' reads add to 読込, so 読込 is at most 2.
    ''' </summary>
    Private Function M_sencom取り込み_システム導入自治体情報(ByRef obj処理件数 As st処理件数 _
                                      , ByRef ActDB As CDbRead _
                                       ) As stエラー情報
        Dim dbread1 As Data.Common.DbDataReader
        Dim Sql As New System.Text.StringBuilder
        Dim SqlErr As New System.Text.StringBuilder
        Dim intResult As Integer
        Dim objエラー情報 As New stエラー情報

        Dim strSQL As String = ""
        Dim str処理内容 As String = ""
        Dim strファイル名 As String = ""
        dbread1 = Nothing
        Dim strコード種別 As String = "システム導入自治体情報"
        obj処理件数.クリア()
        Me.取り込み開始時処理(strコード種別)

        str処理内容 = strコード種別 & "の取り込み"
        Me.処理状態表示(str処理内容)
        '-----------------------------------------
        '対象DBから情報の読み込み
        '-----------------------------------------
        Dim strシステム導入自治体コード As String = Nothing
        ' These stay Nothing when their source row is missing, and are then registered as they
        ' are.
        Dim str都道府県名 As String = Nothing
        Dim str市区町村名 As String = Nothing
        Dim objTormedex As stTormedex
        Dim objTormedex1 As stTormedex
        Try
            str処理内容 = "指定されたＤＢからのシステム導入自治体コード情報の読み込み"
            Me.処理状態表示(str処理内容)
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '10' AND c_id = 'B1'"
            dbread1 = ActDB.DbReadStart(strSQL)

            ' Only the first matching row is used; any further rows are ignored.
            If dbread1.Read = True Then
                strシステム導入自治体コード = GetString(dbread1("c_data"))
            End If
            dbread1.Close()

            str処理内容 = "指定されたＤＢからのシステム導入都道府県名情報の読み込み"
            ' The '17' and '18' literals here and below match mstrTormedexID_ｼｽﾃﾑ導入都道府県 and
            ' mstrTormedexID_ｼｽﾃﾑ導入市町村 and must stay in step with them.
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '20' AND c_id = '17'"
            dbread1 = ActDB.DbReadStart(strSQL)

            If dbread1.Read = True Then
                '対象DBからヘッダデータを読む
                str都道府県名 = GetString(dbread1("c_data"))
                obj処理件数.読込 += 1
            End If
            dbread1.Close()

            str処理内容 = "指定されたＤＢからのシステム導入市区町村名情報の読み込み"
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '20' AND c_id = '18'"
            dbread1 = ActDB.DbReadStart(strSQL)

            If dbread1.Read = True Then
                '対象DBからヘッダデータを読む
                str市区町村名 = GetString(dbread1("c_data"))
                obj処理件数.読込 += 1
            End If
            dbread1.Close()


            objTormedex = New stTormedex(mstrTormedexID_ｼｽﾃﾑ導入都道府県)
            objTormedex.c_key = "1"
            objTormedex.c_skey = "0"
            objTormedex.c_data = str都道府県名
            ' Strings.Left returns the first two characters, for example "123456" gives "12". It
            ' returns an empty string when the code is Nothing or empty.
            objTormedex.c_wk = Strings.Left(strシステム導入自治体コード, 2)


            '-----------------------------------------
            'サーバー側の tormedex のシステム導入自治体情報の削除
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の削除"
            ' Both deletes run before either registration. A delete that throws goes to the outer
            ' Catch and skips both registrations.
            intResult = mDbMirenia.sencom削除(objTormedex)

            objTormedex1 = New stTormedex(mstrTormedexID_ｼｽﾃﾑ導入市町村)
            objTormedex1.c_key = "1"
            objTormedex1.c_skey = "0"
            objTormedex1.c_data = str市区町村名
            objTormedex1.c_wk = strシステム導入自治体コード

            str処理内容 = "サーバー側のシステム導入市町村情報の削除"
            intResult = mDbMirenia.sencom削除(objTormedex1)

            '-----------------------------------------
            'サーバー側の tormedex に情報登録
            '-----------------------------------------
            Try
                str処理内容 = "サーバー側の" & strコード種別 & "の登録"
                ' Each registration has its own Try, so a failure on the prefecture row still lets
                ' the municipality row be registered.
                intResult = mDbMirenia.sencom登録(objTormedex)
                obj処理件数.正常登録 += 1
            Catch ex As Exception
                obj処理件数.登録エラー += 1
                Dim objEx As Exception = ex
                Dim strSqls() As String = {mDbMirenia.実行SQL}
                SqlErr.Length = 0
                Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                Me.登録エラーログ出力(SqlErr.ToString)
            End Try

            Try

                str処理内容 = "サーバー側のシステム導入市町村情報の登録"
                intResult = mDbMirenia.sencom登録(objTormedex1)
                obj処理件数.正常登録 += 1
            Catch ex As Exception
                obj処理件数.登録エラー += 1
                Dim objEx As Exception = ex
                Dim strSqls() As String = {mDbMirenia.実行SQL}
                SqlErr.Length = 0
                Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                Me.登録エラーログ出力(SqlErr.ToString)
            End Try

        Catch ex As Exception

            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理内容 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = mDbMirenia.実行SQL
            Me.例外時処理(objエラー情報)

        Finally
            If IsNothing(dbread1) = False Then dbread1.Close()
        End Try

        Me.処理件数表示_各種マスタ(obj処理件数)

        '各所属の終了処理
        Me.取り込み終了時処理(strコード種別, obj処理件数)

        Return objエラー情報
    End Function

    ''' <summary>
    ''' Turns the single saved SQL into a one-element array so the outer-failure log uses the same
    ''' 登録エラーログ編集 layout as the per-row logs.
    ''' </summary>
    Private Sub 例外時処理(ByRef objエラー情報 As stエラー情報)
        Dim sqlErr As New System.Text.StringBuilder

        Me.登録エラーログ編集(sqlErr, objエラー情報.strメッセージ _
                          , objエラー情報.objException, {objエラー情報.strエラーSql})

        Me.登録エラーログ出力(sqlErr.ToString)

    End Sub

    Private Sub 取り込み開始時処理(ByVal strデータ種別 As String, Optional ByVal bln区切り線1 As Boolean = False)
        ' IIf evaluates both separators and returns Object, hence ToString. Every caller in this
        ' file uses the default False, so mstrログ区切り線3 is used.
        Dim str区切り線 As String = IIf(bln区切り線1, mstrログ区切り線1, mstrログ区切り線3).ToString

        Dim SqlErr As New System.Text.StringBuilder
        With SqlErr
            ' 先頭に空白行をとる
            .Append(vbCrLf & str区切り線)
            .Append(vbCrLf & strデータ種別 & "取り込み開始" & vbTab & 現在日時())
            .Append(vbCrLf & str区切り線)

            mlog取り込み.単純ログ出力(.ToString)
        End With

    End Sub


    Private Sub 取り込み終了時処理(ByVal strデータ種別 As String _
                                   , ByRef obj処理件数 As st処理件数 _
                                   , Optional ByVal bln区切り線1 As Boolean = False)
        ' Writes the run summary framed by the same separator as the start log. 正常登録 is printed as
        ' "論理エラーなし", and 論理エラー as "論理エラーあり".
        Dim str区切り線 As String = IIf(bln区切り線1, mstrログ区切り線1, mstrログ区切り線3).ToString

        Dim SqlErr As New System.Text.StringBuilder

        With SqlErr
            .Length = 0

            .Append(vbCrLf & str区切り線)
            .Append(vbCrLf & strデータ種別 & "取り込み終了" & vbTab & 現在日時())
            .Append(vbCrLf & "読み込み件数" & vbTab & obj処理件数.読込.ToString)
            .Append(vbCrLf & "登録件数")
            .Append(vbCrLf & " 論理エラーなし" & vbTab & obj処理件数.正常登録.ToString)
            .Append(vbCrLf & " 論理エラーあり" & vbTab & obj処理件数.論理エラー.ToString)
            .Append(vbCrLf & "登録エラー件数" & vbTab & obj処理件数.登録エラー.ToString)

            .Append(vbCrLf & str区切り線)

            mlog取り込み.単純ログ出力(.ToString)
        End With

    End Sub


    ''' <summary>
    ''' Same pattern as the generic import, with the header key '06' and the data under '20'/'06'.
    ''' The server rows are replaced through 受付場所情報削除 and 受付場所情報登録 instead of sencom削除 and sencom登録.
    ''' </summary>
    Private Function M_sencom取り込み_受付場所情報(ByRef obj処理件数 As st処理件数 _
                                      , ByRef ActDB As CDbRead _
                                       ) As stエラー情報
        Dim dbread1 As Data.Common.DbDataReader
        Dim Sql As New System.Text.StringBuilder
        Dim SqlErr As New System.Text.StringBuilder
        Dim intResult As Integer
        Dim objエラー情報 As New stエラー情報

        Dim strSQL As String = ""
        Dim str処理内容 As String = ""
        Dim strファイル名 As String = ""
        Dim str受付場所コード As String = ""
        dbread1 = Nothing
        Dim str支所桁数 As String = Nothing
        Dim strコード種別 As String = "受付場所情報"           'データ種別名
        obj処理件数.クリア()
        Me.取り込み開始時処理(strコード種別)

        str処理内容 = "支所情報→受付場所情報の取り込み"
        Me.処理状態表示(str処理内容)
        '-----------------------------------------
        '対象DBから情報の読み込み
        '-----------------------------------------
        Dim str支所コード As String = Nothing
        Dim str支所名 As String = Nothing
        Dim strMdata As String = Nothing
        Dim objTormedex As stTormedex
        Try
            str処理内容 = "指定されたＤＢからの支所コード桁数情報の読み込み"
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '00' AND c_id = '20' AND c_key = '06'"
            dbread1 = ActDB.DbReadStart(strSQL)

            ' If no header row exists, str支所桁数 stays Nothing and is still passed to sencom桁数更新 as
            ' c_ad.
            If dbread1.Read = True Then
                '対象DBからヘッダデータを読む
                str支所桁数 = GetString(dbread1("c_sb1"))

            End If
            dbread1.Close()


            objTormedex = New stTormedex(mstrTormedexID_受付場所)

            '-----------------------------------------------------------------------
            '  コード桁数の修正
            '-----------------------------------------------------------------------
            Try
                ' Unlike 投票区情報, a failed digit-count update here is caught, counted in 登録エラー, and
                ' the import continues. For example, 3 rows all registered plus a failed update
                ' logs 読込 3, 正常登録 3 and 登録エラー 1.
                str処理内容 = "サーバー側の受付場所コード桁数情報の更新"

                objTormedex.c_ad = str支所桁数
                intResult = mDbMirenia.sencom桁数更新(objTormedex)

            Catch ex As Exception

                obj処理件数.登録エラー += 1
                Dim objEx As Exception = ex
                Dim strSqls() As String = {mDbMirenia.実行SQL}
                SqlErr.Length = 0
                Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                Me.登録エラーログ出力(SqlErr.ToString)
            End Try


            str処理内容 = "指定されたＤＢからの支所情報の読み込み"
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '20' AND c_id = '06'"
            ' The source reader is opened before the server delete, so a failing delete reaches
            ' the outer Catch with this reader still open for the Finally to close.
            dbread1 = ActDB.DbReadStart(strSQL)

            '-----------------------------------------
            'サーバー側の 情報の削除
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の削除"
            intResult = mDbMirenia.受付場所情報削除()

            '-----------------------------------------
            'サーバー側の 情報登録
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の登録"
            While dbread1.Read = True

                obj処理件数.読込 += 1 ' 対象DBから各種情報を読む
                ' c_key becomes the code and c_data the name passed to 受付場所情報登録.
                str受付場所コード = GetString(dbread1("c_key")) '受付場所コードに対応する
                strMdata = GetString(dbread1("c_data"))         '受付場所名

                Try
                    '登録
                    intResult = mDbMirenia.受付場所情報登録(str受付場所コード, strMdata)
                    obj処理件数.正常登録 += 1

                Catch ex As Exception
                    obj処理件数.登録エラー += 1
                    Dim objEx As Exception = ex
                    Dim strSqls() As String = {mDbMirenia.実行SQL}
                    SqlErr.Length = 0
                    Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                    Me.登録エラーログ出力(SqlErr.ToString)
                End Try


            End While
            dbread1.Close()

        Catch ex As Exception

            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理内容 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = mDbMirenia.実行SQL
            Me.例外時処理(objエラー情報)

        Finally
            If IsNothing(dbread1) = False Then dbread1.Close()
        End Try

        Me.処理件数表示_各種マスタ(obj処理件数)

        '各所属の終了処理
        Me.取り込み終了時処理(strコード種別, obj処理件数)

        Return objエラー情報
    End Function

    ''' <summary>
    ''' Same flow as the 受付場所情報 import, with the header key '02' and the data under '20'/'02'. The
    ''' digit-count update has no Try of its own, so its failure goes to the outer Catch and the
    ''' delete and registration never run.
    ''' </summary>
    Private Function M_sencom取り込み_投票区情報(ByRef obj処理件数 As st処理件数 _
                                      , ByRef ActDB As CDbRead _
                                       ) As stエラー情報
        Dim dbread1 As Data.Common.DbDataReader
        Dim Sql As New System.Text.StringBuilder
        Dim SqlErr As New System.Text.StringBuilder
        Dim intResult As Integer
        Dim objエラー情報 As New stエラー情報

        Dim strSQL As String = ""
        Dim str処理内容 As String = ""
        Dim strファイル名 As String = ""
        Dim str受付場所コード As String = ""
        dbread1 = Nothing
        Dim str支所桁数 As String = Nothing
        Dim strコード種別 As String = "投票区情報"           'データ種別名
        obj処理件数.クリア()
        Me.取り込み開始時処理(strコード種別)

        str処理内容 = "投票区情報→投票区情報の取り込み"
        Me.処理状態表示(str処理内容)
        '-----------------------------------------
        '対象DBから情報の読み込み
        '-----------------------------------------
        Dim str支所コード As String = Nothing
        Dim str支所名 As String = Nothing
        Dim strMdata As String = Nothing
        Dim strMdata2 As String = Nothing
        Dim objTormedex As stTormedex
        Try
            str処理内容 = "指定されたＤＢからの投票区コード桁数情報の読み込み"
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '00' AND c_id = '20' AND c_key = '02'"
            dbread1 = ActDB.DbReadStart(strSQL)

            If dbread1.Read = True Then
                '対象DBからヘッダデータを読む
                str支所桁数 = GetString(dbread1("c_sb1"))

            End If
            dbread1.Close()


            str処理内容 = "サーバー側の投票区コード桁数情報の更新"
            objTormedex = New stTormedex(mstrTormedexID_投票区)
            objTormedex.c_ad = str支所桁数
            ' c_ad is Nothing here when the '02' header row was not found.
            intResult = mDbMirenia.sencom桁数更新(objTormedex)

            str処理内容 = "指定されたＤＢからの" & strコード種別 & "の読み込み"
            strSQL = "SELECT * FROM tormedex"
            strSQL &= " WHERE c_hd = '20' AND c_id = '02'"
            dbread1 = ActDB.DbReadStart(strSQL)

            '-----------------------------------------
            'サーバー側の 情報の削除
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の削除"
            intResult = mDbMirenia.投票区情報削除()

            '-----------------------------------------
            'サーバー側の 情報登録
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の登録"
            While dbread1.Read = True

                obj処理件数.読込 += 1 ' 対象DBから各種情報を読む
                str受付場所コード = GetString(dbread1("c_key"))
                strMdata = GetString(dbread1("c_data"))
                ' c_ssdata is passed as the third value, which the 受付場所情報 import does not read.
                strMdata2 = GetString(dbread1("c_ssdata"))

                Try
                    '登録
                    intResult = mDbMirenia.投票区情報登録(str受付場所コード, strMdata, strMdata2)
                    obj処理件数.正常登録 += 1

                Catch ex As Exception
                    obj処理件数.登録エラー += 1
                    Dim objEx As Exception = ex
                    Dim strSqls() As String = {mDbMirenia.実行SQL}
                    SqlErr.Length = 0
                    Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                    Me.登録エラーログ出力(SqlErr.ToString)
                End Try


            End While
            dbread1.Close()

        Catch ex As Exception

            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理内容 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = mDbMirenia.実行SQL
            Me.例外時処理(objエラー情報)

        Finally
            If IsNothing(dbread1) = False Then dbread1.Close()
        End Try

        Me.処理件数表示_各種マスタ(obj処理件数)

        '各所属の終了処理
        Me.取り込み終了時処理(strコード種別, obj処理件数)

        Return objエラー情報
    End Function


    ''' <summary>
    ''' The digit count is fixed at "2" instead of being read from a header row. The data comes from
    ''' '20'/'92' with DISTINCT on c_skey and c_data, so repeated pairs register once. For example,
    ''' rows (01,A), (01,A), (02,B) give 読込 2.
    ''' </summary>
    Private Function M_sencom取り込み_開票区情報(ByRef obj処理件数 As st処理件数 _
                                      , ByRef ActDB As CDbRead _
                                       ) As stエラー情報
        Dim dbread1 As Data.Common.DbDataReader
        Dim Sql As New System.Text.StringBuilder
        Dim SqlErr As New System.Text.StringBuilder
        Dim intResult As Integer
        Dim objエラー情報 As New stエラー情報

        Dim strSQL As String = ""
        Dim str処理内容 As String = ""
        Dim strファイル名 As String = ""
        Dim str受付場所コード As String = ""
        dbread1 = Nothing
        Dim str支所桁数 As String = Nothing
        Dim strコード種別 As String = "開票区情報"           'データ種別名
        obj処理件数.クリア()
        Me.取り込み開始時処理(strコード種別)

        str処理内容 = "開票区情報→開票区情報の取り込み"
        Me.処理状態表示(str処理内容)
        '-----------------------------------------
        '対象DBから情報の読み込み
        '-----------------------------------------
        Dim str支所コード As String = Nothing
        Dim str支所名 As String = Nothing
        Dim strMdata As String = Nothing
        Dim strMdata2 As String = Nothing
        Try
            str処理内容 = "サーバー側の開票区コード桁数情報の更新"
            Dim objTormedex As stTormedex
            str支所桁数 = "2"
            objTormedex = New stTormedex(mstrTormedexID_開票区)
            objTormedex.c_ad = str支所桁数
            ' This update is not in its own Try, so its failure goes to the outer Catch and skips
            ' the delete and the registration.
            intResult = mDbMirenia.sencom桁数更新(objTormedex)

            str処理内容 = "指定されたＤＢからの" & strコード種別 & "の読み込み"
            strSQL = "SELECT DISTINCT c_skey, c_data FROM tormedex"
            strSQL &= " WHERE c_hd = '20' AND c_id = '92'"
            dbread1 = ActDB.DbReadStart(strSQL)

            '-----------------------------------------
            'サーバー側の 情報の削除
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の削除"
            intResult = mDbMirenia.開票区情報削除()

            '-----------------------------------------
            'サーバー側の 情報登録
            '-----------------------------------------
            str処理内容 = "サーバー側の" & strコード種別 & "の登録"
            While dbread1.Read = True

                obj処理件数.読込 += 1 ' 対象DBから各種情報を読む
                ' The code comes from c_skey here, not c_key as in the other imports, because only
                ' c_skey and c_data are selected.
                str受付場所コード = GetString(dbread1("c_skey"))
                strMdata = GetString(dbread1("c_data"))

                Try
                    '登録
                    intResult = mDbMirenia.開票区情報登録(str受付場所コード, strMdata)
                    obj処理件数.正常登録 += 1

                Catch ex As Exception
                    obj処理件数.登録エラー += 1
                    Dim objEx As Exception = ex
                    Dim strSqls() As String = {mDbMirenia.実行SQL}
                    SqlErr.Length = 0
                    Me.登録エラーログ編集(SqlErr, str処理内容 & "でエラーが発生しました。", objEx, strSqls)
                    Me.登録エラーログ出力(SqlErr.ToString)
                End Try


            End While
            dbread1.Close()

        Catch ex As Exception

            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理内容 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = mDbMirenia.実行SQL
            Me.例外時処理(objエラー情報)

        Finally
            If IsNothing(dbread1) = False Then dbread1.Close()
        End Try

        Me.処理件数表示_各種マスタ(obj処理件数)

        '各所属の終了処理
        Me.取り込み終了時処理(strコード種別, obj処理件数)

        Return objエラー情報
    End Function

End Class
