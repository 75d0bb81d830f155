' Saves settings to the database through retried, serializable transactions, and supplies the
' conversion and SQL-building helpers that the save callbacks use. A caller hands ActionSaveTable
' or ActionSavePropaty one or more callbacks. ActionSave opens the connection, binds each command
' to its transaction and runs the callbacks in order, then commits, rolls back or retries
' according to what they return or throw. The UpdateTable callbacks compare an edit buffer with
' its before-image and emit updates, inserts and deletes through ExecuteSql, which builds on
' getSqlText and the GetSql*Value formatters. mDbKind is set by ActionSave and read later by
' getSqlText, so SQL built inside a save reflects the current database kind; Option Compare Text
' makes the = string tests here case-insensitive.
Option Compare Text

Public Class SettingBasis
    ''' <summary>使用中のデータベースの種類を保持します。デフォルトEmpty</summary>
    Protected mDbKind As DatabaseKind = DatabaseKind.None

    ''' <summary>
    ''' Callback shape used by ActionSave whenever the edit buffer or the before-image is Nothing.
    ''' Returning True lets the next callback run; returning False without throwing makes ActionSave
    ''' roll back, wait and run the whole list again with intRetryCount raised by one; throwing ends
    ''' the save with a rollback.
    ''' </summary>
    Protected Delegate Function SetPropatyCall(ByRef strComputerName As String, ByRef dbCommand As Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean

    ''' <summary>
    ''' Callback shape used when both DataTables are supplied, with the same True/False/throw
    ''' contract as SetPropatyCall; UpdateTableG and UpdateTableS match this signature.
    ''' </summary>
    Protected Delegate Function UpdateTableCall(ByRef dbCommand As Common.DbCommand(), ByRef intRetryCount As Integer, ByRef datUpdate As DataTable, ByRef datBefore As DataTable) As Boolean

    ''' <summary>データベース接続を開き、handlerのメソッドを実行します。</summary>
    ''' <param name="dbOperate">データベース接続用クラス</param>
    ''' <param name="lstCall">データベース処理メソッドのコレクション</param>
    ''' <param name="datUpdate">部分開始クラスの保有する編集バッファ</param>
    ''' <remarks>データベースの変更が終わりましたら必ずデータベースを閉じます。</remarks>
    ''' <history>
    ''' 0.1 2009/11/27   ロジック分離及びコードをテンプレートへ分離
    ''' </history>
    Protected Function ActionSave(ByRef dbOperate As Database, ByRef lstCall As ArrayList, ByRef datUpdate As DataTable, ByRef datBefore As DataTable) As MessageDialogErrorException

        ' Forwards with an empty computer name, which the callbacks receive unchanged.
        Return ActionSave(dbOperate, String.Empty, lstCall, datUpdate, datBefore)

    End Function

    ''' <summary>データベース接続を開き、handlerのメソッドを実行します。</summary>
    ''' <param name="dbOperate">データベース接続用クラス</param>
    ''' <param name="strComputerName">コンピュータ名</param>
    ''' <param name="lstCall">データベース処理メソッドのコレクション</param>
    ''' <param name="datUpdate">部分開始クラスの保有する編集バッファ</param>
    ''' <remarks>データベースの変更が終わりましたら必ずデータベースを閉じます。</remarks>
    ''' <history>
    ''' 0.1 2009/11/27   ロジック分離及びコードをテンプレートへ分離
    ''' 0.2 2011/07/05   頒布開始に伴うデータベース処理及び認証処理の見直し
    ''' </history>
    Protected Function ActionSave(ByRef dbOperate As Database, ByRef strComputerName As String, ByRef lstCall As ArrayList, ByRef datUpdate As DataTable, ByRef datBefore As DataTable) As MessageDialogErrorException

        Dim msg As String
        ' These checks return an error object instead of throwing, so callers test the result for
        ' Nothing to learn whether the save succeeded.
        If dbOperate Is Nothing Then
            msg = "データベース接続用クラスが準備されていません。"
            Return New ExceptionCommon(msg)
        End If
        If Not dbOperate.IsCreated Then
            msg = "データベース接続が行われていません。"
            Return New ExceptionCommon(msg)
        End If

        ' Recorded before any callback runs so that getSqlText, called from inside the callbacks,
        ' decides on the SQL Server Unicode prefix for this connection.
        mDbKind = dbOperate.Kind
        Dim excUpdate As MessageDialogErrorException = Nothing
        Dim dbTransaction As Common.DbTransaction() = Nothing
        Dim dbCommand As Common.DbCommand() = Nothing
        ' The callback list is read as SetPropatyCall delegates if either table is Nothing,
        ' otherwise as UpdateTableCall; a list of the other kind fails in DirectCast and comes
        ' back through the generic Exception handler as an ExceptionDbUpdate.
        Dim isPropatyUpdate As Boolean = (datUpdate Is Nothing) Or (datBefore Is Nothing)

        Try
            Dim i As Integer
            Dim blnLoopOut As Boolean = False
            Dim intRetryCount As Integer = 0
            ' Each pass opens a fresh connection and transactions; the loop ends only when every
            ' callback in a pass returns True, or when something throws. When callbacks report
            ' failure only through ExecuteSql, passes with intRetryCount 0, 1 and 2 may return
            ' False and retry, while the pass at 3 throws instead, so at most four passes and
            ' three waits occur.
            Do Until blnLoopOut
                dbOperate.OpenConnection(False)
                ' GetDataTransaction and GetDataCommand return arrays; command i is paired with
                ' transaction i, so the command array must be at least as long as the transaction
                ' array.
                dbTransaction = dbOperate.GetDataTransaction(IsolationLevel.Serializable)
                dbCommand = dbOperate.GetDataCommand
                For i = 0 To dbTransaction.Length - 1
                    dbCommand(i).Transaction = dbTransaction(i)
                Next
                Dim ii As Integer
                ' Callbacks run in list order against the same commands and transactions; the
                ' first False stops the pass, so later callbacks do not run against a transaction
                ' that is about to be rolled back.
                For ii = 0 To lstCall.Count - 1
                    If isPropatyUpdate Then
                        blnLoopOut = DirectCast(lstCall(ii), SettingBasis.SetPropatyCall).Invoke(strComputerName, dbCommand, intRetryCount)
                    Else
                        blnLoopOut = DirectCast(lstCall(ii), SettingBasis.UpdateTableCall).Invoke(dbCommand, intRetryCount, datUpdate, datBefore)
                    End If
                    If Not blnLoopOut Then
                        Exit For
                    End If
                Next
                ' A failed pass is rolled back and its objects released before the next one, so
                ' each retry starts on a new connection with new transactions.
                If Not blnLoopOut Then
                    For i = 0 To dbTransaction.Length - 1
                        dbTransaction(i).Rollback()
                    Next
                    dbOperate.CloseConnection(False)
                    For i = 0 To dbCommand.Length - 1
                        dbCommand(i).Dispose()
                        dbCommand(i) = Nothing
                    Next
                    dbCommand = Nothing
                    For i = 0 To dbTransaction.Length - 1
                        dbTransaction(i).Dispose()
                        dbTransaction(i) = Nothing
                    Next
                    dbTransaction = Nothing
                    ' Waits 500 ms before the next pass; the raised intRetryCount tells the
                    ' callbacks which pass they are in.
                    intRetryCount += 1
                    System.Threading.Thread.Sleep(500)
                End If
            Loop
        Catch excDbUp As ExceptionDbUpdate
            ' An ExceptionDbUpdate from ExecuteSql or an UpdateTable callback already carries its
            ' message and SQL text and is kept as is; any other exception is wrapped.
            excUpdate = excDbUp
        Catch exc As Exception
            msg = exc.Message
            excUpdate = New ExceptionDbUpdate(msg, exc)
        End Try

        Try
            ' After a success or a thrown callback, dbTransaction still holds the last pass's
            ' transactions: they are committed only when no exception was recorded, otherwise
            ' rolled back.
            If Not (dbTransaction Is Nothing) Then
                Dim i As Integer
                For i = 0 To dbTransaction.Length - 1
                    If (excUpdate Is Nothing) Then
                        dbTransaction(i).Commit()
                    Else
                        dbTransaction(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            msg = ex.Message
            ' A failed commit or rollback replaces any earlier error, so the caller then sees a
            ' connection error.
            excUpdate = New ExceptionDbConnect(msg, ex)
        End Try

        ' Closing and disposing sit outside both Try blocks so they run on success and failure
        ' alike; commands are disposed before transactions, as in the retry path.
        If dbOperate.IsOpened Then
            dbOperate.CloseConnection(False)
        End If

        If Not (dbCommand Is Nothing) Then
            Dim i As Integer
            For i = 0 To dbCommand.Length - 1
                dbCommand(i).Dispose()
                dbCommand(i) = Nothing
            Next
            dbCommand = Nothing
        End If

        If Not (dbTransaction Is Nothing) Then
            Dim i As Integer
            For i = 0 To dbTransaction.Length - 1
                dbTransaction(i).Dispose()
                dbTransaction(i) = Nothing
            Next
            dbTransaction = Nothing
        End If

        ' Nothing means every callback succeeded and the transactions were committed.
        Return excUpdate

    End Function

    ''' <summary>保存ボタンを押したときの処理分岐</summary>
    ''' <param name="callUpdateTable">ICodeTableライブラリの関数ハンドラ</param>
    ''' <param name="datUpdate">部分開始クラスの保有する編集バッファ</param>
    ''' <history>
    ''' 0.1 2009/11/27   ロジック分離
    ''' </history>
    Protected Function ActionSaveTable(ByRef dbOperate As Database, ByRef callUpdateTable As UpdateTableCall, ByRef datUpdate As DataTable, ByRef datBefore As DataTable) As MessageDialogErrorException

        ' Wraps one table callback in a list; datUpdate and datBefore must both be non-Nothing, or
        ' ActionSave treats the delegate as a SetPropatyCall.
        Dim lstCall As New ArrayList()
        lstCall.Add(callUpdateTable)

        Dim ret As MessageDialogErrorException = ActionSave(dbOperate, lstCall, datUpdate, datBefore)

        lstCall.Clear()
        lstCall = Nothing

        Return ret

    End Function

    ''' <summary>端末ローカル設定を更新します</summary>
    ''' <history>
    ''' 0.1 2009/11/30   作成
    ''' 0.2 2011/07/05   頒布開始に伴うデータベース処理及び認証処理の見直し
    ''' </history>
    Protected Function ActionSavePropaty(ByRef dbOperate As Database, ByRef lstSetPropaty As ArrayList) As MessageDialogErrorException

        ' Passing Nothing for both tables selects the SetPropatyCall reading of the list, and the
        ' shorter ActionSave overload supplies an empty computer name.
        Return ActionSave(dbOperate, lstSetPropaty, Nothing, Nothing)

    End Function

    ''' <summary>端末ローカル設定を更新します</summary>
    ''' <param name="strComputerName">コンピュータ名</param>
    ''' <history>
    ''' 0.1 2009/11/30   作成
    ''' 0.2 2011/07/05   頒布開始に伴うデータベース処理及び認証処理の見直し
    ''' </history>
    Protected Function ActionSavePropaty(ByRef dbOperate As Database, ByRef strComputerName As String, ByRef lstSetPropaty As ArrayList) As MessageDialogErrorException

        ' Forwards the computer name, which each SetPropatyCall receives ByRef.
        Return ActionSave(dbOperate, strComputerName, lstSetPropaty, Nothing, Nothing)

    End Function

    ''' <summary>データベースのテーブルを更新するためのSQL文を発行します。</summary>
    ''' <param name="dbCommand">データベースに対する命令を保持するデータコマンド</param>
    ''' <param name="intRetryCount">リトライ回数</param>
    ''' <param name="strUpdate">SQL文</param>
    ''' <param name="strInsert">上記SQL文の結果更新できなかった場合のSQL文</param>
    ''' <param name="strDelete">強制優先削除の場合のSQL文</param>
    ''' <returns>SQL文が成功した場合True</returns>
    ''' <remarks>SQL文が使用されるシチュエーションは必ずしもInsertやUpdateとは限りません</remarks>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function ExecuteSql(ByRef dbCommand As Common.DbCommand(), ByRef intRetryCount As Integer, ByRef strUpdate As String, ByRef strInsert As String, ByRef strDelete As String) As Boolean

        Dim ret As Boolean = True
        Dim excDbUp As ExceptionDbUpdate = Nothing

        Dim strSql As String = String.Empty
        Try

            ' Delete text takes precedence over update, and update over insert; the insert runs
            ' first only when neither of the others is given.
            If Not String.IsNullOrEmpty(strDelete) Then
                strSql = strDelete
            ElseIf Not String.IsNullOrEmpty(strUpdate) Then
                strSql = strUpdate
            Else
                strSql = strInsert
            End If

            Dim i As Integer
            ' The chosen statement is executed once per command, that is, once per transaction
            ' opened by ActionSave.
            For i = 0 To dbCommand.Length - 1

                Dim intRecord As Integer = AppGlobal.DB.ExecuteCommandSql(dbCommand(i), strSql)
                ' When an update touches no row and an insert was also supplied, the insert is
                ' tried on the same command, giving update-or-insert behaviour. Equals here is the
                ' ordinal String.Equals rather than the = operator, so Option Compare Text does
                ' not affect these tests.
                If intRecord = 0 And strSql.Equals(strUpdate) And Not String.IsNullOrEmpty(strInsert) Then
                    strSql = strInsert
                    intRecord = AppGlobal.DB.ExecuteCommandSql(dbCommand(i), strSql)
                End If

                '戻る時True
                Dim blnisSyncError As Boolean = False
                ' An insert or update must affect exactly one row; a delete must affect at least
                ' one. Example: UpdateTableG sends only an update guarded by UpdateUser; if
                ' another user saved the row meanwhile, it matches 0 rows, strInsert is empty,
                ' blnisSyncError is True and the conflict message is thrown. If both texts were
                ' given and the insert also fails to affect one row, the plain failure message is
                ' used.
                If Not strSql.Equals(strDelete) And intRecord <> 1 Then
                    ret = False
                    blnisSyncError = (String.IsNullOrEmpty(strUpdate) Or String.IsNullOrEmpty(strInsert))
                End If
                If strSql.Equals(strDelete) And intRecord = 0 Then
                    ret = False
                    blnisSyncError = True
                End If

                ' Any failure ends the loop over commands and is thrown after the Try block, so
                ' the caller receives an ExceptionDbUpdate carrying the failing SQL text.
                If Not ret Then
                    If blnisSyncError Then
                        Dim msg As String = "更新しようとしている設定が他のユーザーにより変更されている可能性があります。↓" & My.Resources.Title & "の再起動を行って状態を確認してください。"
                        excDbUp = New ExceptionDbUpdate(msg, Nothing, strSql)
                    Else
                        Dim msg As String = "設定を更新できませんでした。"
                        excDbUp = New ExceptionDbUpdate(msg, Nothing, strSql)
                    End If
                    Exit For
                End If

            Next

        Catch exc As OleDb.OleDbException
            ' Only OleDb errors are classified, by the native code of their first error. The first
            ' pair of codes produces the busy message: while intRetryCount is below 3 the method
            ' returns False without an exception, so ActionSave rolls back, waits and retries;
            ' from 3 on it throws.
            Select Case exc.Errors.Item(0).NativeError
                Case -544083682, -67306500
                    If intRetryCount < 3 Then
                        ret = False
                    Else
                        Dim msg As String = "他の端末がデータにアクセス中です。↓しばらく待ってから再度実行してください。"
                        excDbUp = New ExceptionDbUpdate(msg, exc, strSql)
                        ret = False
                    End If
                ' This code gives the changed-setting message at once, without a retry.
                Case -105121349
                    Dim msg As String = "更新しようとしている設定が変更されている可能性があります。↓" & My.Resources.Title & "の再起動を行って状態を確認してください。"
                    excDbUp = New ExceptionDbUpdate(msg, exc, strSql)
                    ret = False
                Case Else
                    Dim msg As String = exc.Message
                    excDbUp = New ExceptionDbUpdate(msg, exc, strSql)
                    ret = False
            End Select

        Catch exc As MessageDialogErrorException
            ' Errors already meant for a dialog are wrapped again so that the SQL text travels
            ' with them.
            Dim msg As String = exc.Message
            excDbUp = New ExceptionDbUpdate(msg, exc, strSql)
            ret = False
        Catch exc As Exception
            Dim msg As String = exc.Message
            excDbUp = New ExceptionDbUpdate(msg, exc, strSql)
            ret = False
        End Try

        ' Thrown outside the Try so the handlers above do not catch it a second time.
        If Not (excDbUp Is Nothing) Then
            Throw excDbUp
        End If

        Return ret

    End Function

    ''' <summary>整数値から色情報をデコードします。</summary>
    ''' <param name="objValue">データベースから取得した、整数値により色を表す数値</param>
    ''' <returns>読み取れなかった場合Color.Emptyが返却されます。</returns>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetColor(ByRef objValue As Object) As System.Drawing.Color

        ' DBNull gives Color.Empty, which GetSqlColorValue turns back into NULL.
        If IsDBNull(objValue) Then
            Return Color.Empty
        End If

        Dim intColor As Integer = Integer.MinValue
        ' AppGlobal.Format does the parsing when it is set, and plain Integer.TryParse is used
        ' otherwise; a failure from either gives Color.Empty.
        If AppGlobal.Format Is Nothing Then
            If Integer.TryParse(objValue.ToString, intColor) = False Then
                Return Color.Empty
            End If
        Else
            If AppGlobal.Format.TryParseInteger(objValue.ToString, intColor) = False Then
                Return Color.Empty
            End If
        End If
        ' Only 0 to &HFFFFFF is accepted; the literal &HFF000000 is the Integer -16777216, so
        ' adding it sets the alpha byte. Example: 255 becomes -16776961, ARGB FF0000FF, opaque
        ' blue. Negative or larger values give Color.Empty.
        If (intColor >= 0) And (intColor <= &HFFFFFF) Then
            Return Color.FromArgb(&HFF000000 + intColor)
        End If

        Return Color.Empty

    End Function

    ''' <summary>日付データを取得します</summary>
    ''' <param name="objValue">データベースから取得した日付情報Object</param>
    ''' <history>
    ''' 0.1 2009/07/01   作成
    ''' </history>
    Protected Function GetDate(ByRef objValue As Object) As Date

        ' Nothing, DBNull and values CDate cannot convert all return Nothing, which for Date is
        ' the minimum Date value; GetSqlDateValue turns that value back into NULL.
        If Not objValue Is Nothing Then
            If IsDBNull(objValue) Then
                Return Nothing
            End If
            Try
                Return CDate(objValue)
            Catch exc As Exception
                Return Nothing
            End Try
        End If

        Return Nothing

    End Function

    ''' <summary>パスが絶対パスでない場合、実行パスをベースとした絶対パスを返します。</summary>
    ''' <param name="strCheckPath">検査するパス文字列</param>
    ''' <history>
    ''' 0.1 2009/12/03   作成
    ''' </history>
    Protected Function GetFullPath(ByRef strCheckPath As String) As String

        ' A rooted path, including one that starts with a backslash but has no drive, is returned
        ' unchanged; otherwise it is joined to the folder of the running executable, so data\x.txt
        ' becomes StartupPath\data\x.txt.
        If IO.Path.IsPathRooted(strCheckPath) Then
            Return strCheckPath
        End If

        Return IO.Path.Combine(System.Windows.Forms.Application.StartupPath, strCheckPath)

    End Function

    ''' <summary>Object変数から整数データを値を取得します</summary>
    ''' <param name="objValue">データベースから取得した整数Object</param>
    ''' <history>
    ''' 0.1 2009/07/01   作成
    ''' </history>
    Protected Function GetInteger(ByRef objValue As Object) As Integer

        ' Integer.MinValue is the result for DBNull or unparsable input.
        Return GetInteger(objValue, Integer.MinValue)

    End Function

    ''' <summary>Object変数から整数データを値を取得します</summary>
    ''' <param name="objValue">データベースから取得した整数Object</param>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetInteger(ByRef objValue As Object, ByRef intErrorValue As Integer) As Integer

        If IsDBNull(objValue) Then
            Return intErrorValue
        End If

        Dim intValue As Integer = intErrorValue
        If AppGlobal.Format Is Nothing Then
            If Integer.TryParse(objValue.ToString, intValue) = False Then
                ' Reset because Integer.TryParse writes 0 to its output on failure; without this
                ' line an unparsable value would come back as 0 instead of intErrorValue.
                intValue = intErrorValue
            End If
        Else
            If AppGlobal.Format.TryParseInteger(objValue.ToString, intValue) = False Then
                intValue = intErrorValue
            End If
        End If

        Return intValue

    End Function

    ''' <summary>データベース格納用の色情報を文字列にして返します。</summary>
    ''' <param name="objColor">色情報</param>
    ''' <returns>文字列に変換された色情報</returns>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetSqlColorValue(ByRef objColor As Color) As String

        ' Color.Empty becomes unquoted NULL. Otherwise, subtracting &HFF000000 removes the alpha
        ' byte of an opaque color, the inverse of GetColor: Color.Blue's ToArgb value -16776961
        ' gives "255".
        If objColor.Equals(Color.Empty) Then
            Return "NULL"
        End If
        Return (objColor.ToArgb() - &HFF000000).ToString()

    End Function

    ''' <summary>DateTime形式を文字列にして返します。</summary>
    ''' <param name="datValue">日時情報</param>
    ''' <returns>文字列に変換された日時情報</returns>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetSqlDateValue(ByVal datValue As Date, ByRef isOnlyTime As Boolean) As String

        ' Nothing is the minimum Date, so that value, including what GetDate returns for missing
        ' data, becomes unquoted NULL; other values are formatted by AppGlobal.DB with isOnlyTime
        ' passed through.
        If datValue = Nothing Then
            Return "NULL"
        End If
        Return AppGlobal.DB.GetSqlTimeValue(datValue, isOnlyTime)

    End Function

    ''' <summary>文字列をデータベース格納用の文字列にして返します。</summary>
    ''' <param name="strWord">文字列</param>
    ''' <returns>文字列に変換された文字列</returns>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetSqlStringValue(ByVal strWord As String) As String

        ' Nothing gives unquoted NULL, while an empty string gives the quoted literal ''. Single
        ' quotes are doubled before quoting, so it's becomes 'it''s'.
        If strWord Is Nothing Then
            strWord = "NULL"
        Else
            If strWord.IndexOf("'"c) >= 0 Then
                strWord = strWord.Replace("'", "''")
            End If
            strWord = "'" & strWord & "'"
        End If

        Return strWord

    End Function

    ''' <summary>SQL Deleteステートメントを生成します。</summary>
    ''' <param name="strTable">対象テーブル</param>
    ''' <param name="strWheres">テーブルの更新条件</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' 詳細については<see cref="getSqlText">getSqlText</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2009/12/07   作成
    ''' </history>
    Protected Function GetSqlTextForDelete(ByRef strTable As String, ByRef strWheres As String) As String

        ' With no fields, getSqlText produces DELETE FROM table WHERE ...; an empty strWheres
        ' yields Nothing.
        Return getSqlText(strTable, Nothing, Nothing, Nothing, Nothing, strWheres)

    End Function

    ''' <summary>汎用マスタに対するInsert文を生成します。</summary>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' 詳細については<see cref="getSqlTextForInsert">getSqlTextForInsert</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2009/12/07   作成
    ''' </history>
    Protected Function GetSqlTextForInsertG(ByRef strFields() As String, ByRef strValues() As String) As String

        ' Passing the database and user adds UpdateTime and UpdateUser to the statement. The
        ' TORMEDEX variants pass Nothing and leave them out.
        Return getSqlTextForInsert("汎用マスタ", AppGlobal.DB, AppGlobal.User, strFields, strValues)

    End Function

    ''' <summary>SENCOMに対するInsert文を生成します。</summary>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' 詳細については<see cref="getSqlTextForInsert">getSqlTextForInsert</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2009/12/07   作成
    ''' </history>
    Protected Function GetSqlTextForInsertS(ByRef strFields() As String, ByRef strValues() As String) As String

        Return getSqlTextForInsert("TORMEDEX", Nothing, Nothing, strFields, strValues)

    End Function

    ''' <summary>汎用マスタに対するUpdate文を生成します。</summary>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <param name="strWhere">Where句</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' 詳細については<see cref="getSqlTextForUpdate">getSqlTextForUpdate</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2009/12/07   作成
    ''' </history>
    Protected Function GetSqlTextForUpdateG(ByRef strFields() As String, ByRef strValues() As String, ByRef strWhere As String) As String

        ' The database and user are passed as for the insert, so each UPDATE also rewrites
        ' UpdateTime and UpdateUser, which UpdateTableG later uses as its concurrency guard.
        Return getSqlTextForUpdate("汎用マスタ", AppGlobal.DB, AppGlobal.User, strFields, strValues, strWhere)

    End Function

    ''' <summary>SENCOMに対するUpdate文を生成します。</summary>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <param name="strWhere">Where句</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' 詳細については<see cref="getSqlTextForUpdate">getSqlTextForUpdate</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2009/12/07   作成
    ''' </history>
    Protected Function GetSqlTextForUpdateS(ByRef strFields() As String, ByRef strValues() As String, ByRef strWhere As String) As String

        Return getSqlTextForUpdate("TORMEDEX", Nothing, Nothing, strFields, strValues, strWhere)

    End Function

    ''' <summary>String変数にデータを値を取得します</summary>
    ''' <param name="objValue">データベースから取得した文字列オブジェクト</param>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetString(ByRef objValue As Object) As String

        ' DBNull becomes an empty string here; callers that need NULL in SQL use the two-argument
        ' form with Nothing.
        Return GetString(objValue, String.Empty)

    End Function

    ''' <summary>String変数にデータを値を取得します</summary>
    ''' <param name="objValue">データベースから取得した文字列オブジェクト</param>
    ''' <history>
    ''' 0.1 2009/06/xx   作成
    ''' </history>
    Protected Function GetString(ByRef objValue As Object, ByRef strNullValue As String) As String

        If IsDBNull(objValue) Then
            Return strNullValue
        End If

        Try
            ' Non-string values fail the DirectCast and fall back to ToString; for example, an
            ' Integer 5 gives "5".
            Return DirectCast(objValue, String)
        Catch exc As Exception
            Return objValue.ToString
        End Try

    End Function

    ''' <summary>文字列配列が未作成または要素が0件の場合Trueを返します</summary>
    ''' <param name="strArray">検査したい文字列配列</param>
    Private Function IsNullOrEmptyArray(ByRef strArray() As String) As Boolean
        ' getSqlText uses this test to choose between INSERT/UPDATE and DELETE.
        Return (strArray Is Nothing) OrElse strArray.Length < 1
    End Function

    ''' <summary>汎用マスタの更新処理を行います。</summary>
    ''' <param name="dbCommand">更新に使用するデータコマンド</param>
    ''' <param name="intRetryCount">同時アクセスの場の組織</param>
    ''' <param name="datUpdate">挿入及び更新するデータが格納されているデータテーブル</param>
    ''' <param name="datBefore">更新前のデータを格納しているデータテーブル</param>
    ''' <history>
    ''' 0.1 2010/05/31   作成(GetSqlTextForInsert,GetSqlTextForUpdateに分解)
    ''' </history>
    Protected Function UpdateTableG(ByRef dbCommand As Common.DbCommand(), ByRef intRetryCount As Integer, ByRef datUpdate As DataTable, ByRef datBefore As DataTable) As Boolean

        ' Writes every row of datUpdate, then deletes the datBefore rows that are missing from
        ' datUpdate, all through ExecuteSql on the current pass's commands. A False from
        ' ExecuteSql stops the work and is returned so that ActionSave can retry.
        Dim ret As Boolean = True
        Dim excUpdate As ExceptionDbUpdate = Nothing
        Try

            Dim i As Integer
            For i = 0 To datUpdate.Rows.Count - 1

                Dim eachFields() As String = New String() {"ID", "CodeI", "CodeS", "DataI", "DataS", "DataD"}
                Dim eachValues(eachFields.Length - 1) As String
                Dim ii As Integer
                For ii = 0 To eachFields.Length - 1
                    Select Case eachFields(ii).Chars(eachFields(ii).Length - 1)
                        Case "I"c
                            eachValues(ii) = GetString(datUpdate.Rows(i)(eachFields(ii)))
                            ' An empty integer value becomes unquoted NULL, because the raw text
                            ' goes into SQL without quotes.
                            If String.IsNullOrEmpty(eachValues(ii)) Then
                                eachValues(ii) = "NULL"
                            End If
                        Case "D"c
                            If eachFields(ii).Equals("ID") Then
                                eachValues(ii) = GetSqlStringValue(GetString(datUpdate.Rows(i)(eachFields(ii)), Nothing))
                            Else
                                Dim datValue As Date = GetDate(datUpdate.Rows(i)(eachFields(ii)))
                                ' isOnlyTime is True when removing the time of day leaves the
                                ' minimum Date, meaning the value carries only a time; for
                                ' example, 10:30 on that first day is sent as a time only.
                                eachValues(ii) = GetSqlDateValue(datValue, (datValue.Subtract(datValue.TimeOfDay) = Nothing))
                            End If
                        Case Else
                            Dim strValue As String = GetString(datUpdate.Rows(i)(eachFields(ii)), Nothing)
                            eachValues(ii) = GetSqlStringValue(strValue)
                    End Select
                Next

                ' The key (ID, CodeI, CodeS) is rendered as an expression that DataTable.Select
                ' also accepts, so one string both finds the before-image row and targets the
                ' database row, for example ID='A1' AND CodeI=3 AND CodeS IS NULL.
                Dim strKeyWhere As String = getSqlWhereFromDataRow(New String() {"ID", "CodeI", "CodeS"}, datUpdate.Rows(i))
                Dim strUpdates() As DataRow = datBefore.Select(strKeyWhere)
                If strUpdates.Length > 0 Then
                    ' The update matches only while the stored UpdateUser still equals the value
                    ' read earlier; if another user saved the row in between, no row is affected
                    ' and ExecuteSql throws the conflict message. A row absent from datBefore is
                    ' sent as an insert only, with no update fallback.
                    strKeyWhere &= " AND UpdateUser" & If(IsDBNull(strUpdates(0)("UpdateUser")), " IS NULL", "=" & GetSqlStringValue(GetString(strUpdates(0)("UpdateUser"))))
                    ret = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(eachFields, eachValues, strKeyWhere), Nothing, Nothing)
                Else
                    ret = ExecuteSql(dbCommand, intRetryCount, Nothing, GetSqlTextForInsertG(eachFields, eachValues), Nothing)
                End If

                If Not ret Then
                    Exit For
                End If
            Next

            ' Deletes run only after every upsert has succeeded. A before-row with no key match in
            ' datUpdate is deleted under the same UpdateUser guard, so a row changed by someone
            ' else matches 0 rows and fails.
            If ret Then
                For i = 0 To datBefore.Rows.Count - 1
                    Dim strKeyWhere As String = getSqlWhereFromDataRow(New String() {"ID", "CodeI", "CodeS"}, datBefore.Rows(i))
                    Dim strUpdates() As DataRow = datUpdate.Select(strKeyWhere)
                    If strUpdates.Length < 1 Then
                        strKeyWhere &= " AND UpdateUser" & If(IsDBNull(datBefore.Rows(i)("UpdateUser")), " IS NULL", "=" & GetSqlStringValue(GetString(datBefore.Rows(i)("UpdateUser"))))
                        ret = ExecuteSql(dbCommand, intRetryCount, Nothing, Nothing, GetSqlTextForDelete("汎用マスタ", strKeyWhere))
                    End If
                    If Not ret Then
                        Exit For
                    End If
                Next
            End If

        Catch excDbUpdate As ExceptionDbUpdate
            excUpdate = excDbUpdate
        Catch exc As Exception
            Dim msg As String = exc.Message
            excUpdate = New ExceptionDbUpdate(msg, exc)
        End Try

        ' Exceptions are rethrown rather than returned as False, so ActionSave rolls back without
        ' retrying; only ExecuteSql's lock case returns False without an exception.
        If Not (excUpdate Is Nothing) Then
            ret = False
            Throw excUpdate
        End If

        Return ret

    End Function

    ''' <summary>SENCOMマスタの更新処理を行います。</summary>
    ''' <param name="dbCommand">更新に使用するデータコマンド</param>
    ''' <param name="intRetryCount">同時アクセスの場の組織</param>
    ''' <param name="datUpdate">挿入及び更新するデータが格納されているデータテーブル</param>
    ''' <param name="datBefore">更新前のデータを格納しているデータテーブル</param>
    ''' <history>
    ''' 0.1 2010/05/31   作成(GetSqlTextForInsert,GetSqlTextForUpdateに分解)
    ''' </history>
    Protected Function UpdateTableS(ByRef dbCommand As Common.DbCommand(), ByRef intRetryCount As Integer, ByRef datUpdate As DataTable, ByRef datBefore As DataTable) As Boolean

        ' Same two-phase flow as UpdateTableG, for table TORMEDEX keyed on c_id, c_key and c_skey,
        ' with no audit columns.
        Dim ret As Boolean = True
        Dim excUpdate As ExceptionDbUpdate = Nothing
        Try

            Dim i As Integer
            For i = 0 To datUpdate.Rows.Count - 1

                Dim eachFields() As String = New String() {"c_id", "c_key", "c_skey", "c_data", "c_wk", "c_swk", "c_ad", "c_seki", "c_scd", "c_ad1", "c_ad2"}
                Dim eachValues(eachFields.Length - 1) As String
                Dim ii As Integer
                For ii = 0 To eachFields.Length - 1
                    ' Every TORMEDEX field, keys included, is written as a quoted string or NULL.
                    eachValues(ii) = GetSqlStringValue(GetString(datUpdate.Rows(i)(eachFields(ii)), Nothing))
                Next

                Dim strKeyWhere As String = getSqlWhereFromDataRow(New String() {"c_id", "c_key", "c_skey"}, datUpdate.Rows(i))
                Dim strUpdates() As DataRow = datBefore.Select(strKeyWhere)
                If strUpdates.Length > 0 Then
                    ' TORMEDEX has no UpdateUser guard, so a conflicting edit is detected only when
                    ' the row's keys no longer exist.
                    ret = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(eachFields, eachValues, strKeyWhere), Nothing, Nothing)
                Else
                    ret = ExecuteSql(dbCommand, intRetryCount, Nothing, GetSqlTextForInsertS(eachFields, eachValues), Nothing)
                End If

                If Not ret Then
                    Exit For
                End If
            Next

            If ret Then
                For i = 0 To datBefore.Rows.Count - 1
                    Dim strKeyWhere As String = getSqlWhereFromDataRow(New String() {"c_id", "c_key", "c_skey"}, datBefore.Rows(i))
                    Dim strUpdates() As DataRow = datUpdate.Select(strKeyWhere)
                    If strUpdates.Length < 1 Then
                        ' Deletes here are keyed only, so a row already removed by someone else
                        ' affects 0 rows and ExecuteSql throws the conflict message.
                        ret = ExecuteSql(dbCommand, intRetryCount, Nothing, Nothing, GetSqlTextForDelete("TORMEDEX", strKeyWhere))
                    End If
                    If Not ret Then
                        Exit For
                    End If
                Next
            End If

        Catch excDbUpdate As ExceptionDbUpdate
            excUpdate = excDbUpdate
        Catch exc As Exception
            Dim msg As String = exc.Message
            excUpdate = New ExceptionDbUpdate(msg, exc)
        End Try

        If Not (excUpdate Is Nothing) Then
            ret = False
            Throw excUpdate
        End If

        Return ret

    End Function

    ''' <summary>SQL Insert/Update/Delete文を生成します。</summary>
    ''' <param name="strTable">対象テーブル</param>
    ''' <param name="dbOperate">データベース接続用クラス</param>
    ''' <param name="usrAccount">認証済ユーザー情報クラス</param>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <param name="strWheres">Where句</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' 更新項目があってWhere句が無い場合Insert文、両方ある場合Update文、
    ''' Where句のみの場合Delete文を生成します。
    ''' </remarks>
    Private Function getSqlText(ByRef strTable As String, ByRef dbOperate As Database, ByRef usrAccount As UserAccount, ByRef strFields() As String, ByRef strValues() As String, ByRef strWheres As String) As String

        Dim intUpper As Integer
        ' Both the database and the user must be non-Nothing for UpdateTime and UpdateUser to be
        ' written.
        Dim isUpdateInfo As Boolean = Not (dbOperate Is Nothing) And Not (usrAccount Is Nothing)
        Dim strSql As String
        Dim strWhere As String = Nothing
        If Not String.IsNullOrEmpty(strWheres) Then
            strWhere = " WHERE " & strWheres
        End If

        intUpper = 0
        If Not (strFields Is Nothing) Then
            intUpper = UBound(strFields)
        End If
        ' strEditValues is a separate array, so adding the N prefix below leaves the caller's
        ' strValues unchanged; strValues must hold at least as many items as strFields.
        Dim strEditValues(intUpper) As String

        Dim i As Integer
        If Not (strFields Is Nothing) Then
            For i = 0 To UBound(strFields)
                strEditValues(i) = strValues(i)
            Next
            ' On SQL Server, the listed text columns of the two known tables get an N prefix on
            ' quoted literals, so 'abc' becomes N'abc' and is sent as a Unicode literal; NULL and
            ' unquoted values are left alone. The table names are compared under Option Compare
            ' Text, so case does not matter.
            If mDbKind = DatabaseKind.SqlServer Then
                Dim strUnicodeFields As String = ""
                If strTable = "TORMEDEX" Then
                    strUnicodeFields = "c_data,c_wk,c_swk,c_ad,c_seki,c_scd,c_ad1,c_ad2"
                End If
                If strTable = "汎用マスタ" Then
                    strUnicodeFields = "DataS"
                End If
                For i = 0 To UBound(strFields)
                    If strUnicodeFields.IndexOf(strFields(i)) >= 0 Then
                        Dim intLength As Integer = Len(strEditValues(i))
                        ' Requiring a length of at least 2 keeps a lone quote character from
                        ' counting as both ends of a literal.
                        If intLength >= 2 And Right(strEditValues(i), 1) = "'" And Left(strEditValues(i), 1) = "'" Then
                            strEditValues(i) = "N" & strEditValues(i)
                        End If
                    End If
                Next
            End If
        End If

        strSql = Nothing
        ' Fields without WHERE give INSERT, fields with WHERE give UPDATE, WHERE alone gives
        ' DELETE, and neither returns Nothing. For example, fields {c_id, c_key} with values {'1',
        ' 'A'} and no WHERE give INSERT INTO TORMEDEX(c_id,c_key)VALUES('1','A');
        If Not IsNullOrEmptyArray(strFields) And String.IsNullOrEmpty(strWhere) Then
            strSql = "INSERT INTO " & strTable & "(" & strFields(0)
            For i = 1 To strFields.Length - 1
                strSql = strSql & "," & strFields(i)
            Next
            If isUpdateInfo Then
                strSql &= ",UpdateTime,UpdateUser"
            End If
            strSql = strSql & ")VALUES(" & strEditValues(0)
            For i = 1 To strFields.Length - 1
                strSql = strSql & "," & strEditValues(i)
            Next
            If isUpdateInfo Then
                ' The time value is whatever SQL fragment dbOperate.GetServerNowSql returns, and
                ' the user ID is quoted with GetSqlStringValue.
                strSql = strSql & "," & dbOperate.GetServerNowSql() & "," & GetSqlStringValue(usrAccount.UserID)
            End If
            strSql &= ");"
        End If

        If Not IsNullOrEmptyArray(strFields) And Not String.IsNullOrEmpty(strWhere) Then
            ' Example: fields {c_id, c_data} with values {'1', 'x'} and WHERE c_id='1' give UPDATE
            ' TORMEDEX SET c_id='1',c_data='x' WHERE c_id='1'; and on SQL Server c_data's value
            ' becomes N'x'.
            strSql = "UPDATE " & strTable & " SET " & strFields(0) & "=" & strEditValues(0)
            For i = 1 To strFields.Length - 1
                strSql = strSql & "," & strFields(i) & "=" & strEditValues(i)
            Next
            If isUpdateInfo Then
                strSql = strSql & ",UpdateTime=" & dbOperate.GetServerNowSql() & ",UpdateUser=" & GetSqlStringValue(usrAccount.UserID)
            End If
            strSql = strSql & strWhere & ";"
        End If

        ' With no fields and no WHERE, none of the three cases applies and Nothing is returned.
        If IsNullOrEmptyArray(strFields) And Not String.IsNullOrEmpty(strWhere) Then
            strSql = "DELETE FROM " & strTable & strWhere & ";"
        End If

        Return strSql

    End Function

    ''' <summary>SQL Insert文を生成します。</summary>
    ''' <param name="strTable">対象テーブル</param>
    ''' <param name="dbOperate">データベース接続クラス</param>
    ''' <param name="usrAccount">認証済ユーザー情報クラス</param>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' エラー時投入されたデータは返却されない事があります。
    ''' 詳細については<see cref="getSqlText">getSqlText</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2009/12/07   作成
    ''' </history>
    Private Function getSqlTextForInsert(ByRef strTable As String, ByRef dbOperate As Database, ByRef usrAccount As UserAccount, ByRef strFields() As String, ByRef strValues() As String) As String

        ' A Nothing WHERE clause makes getSqlText build an INSERT whenever fields are given.
        Return getSqlText(strTable, dbOperate, usrAccount, strFields, strValues, Nothing)

    End Function

    ''' <summary>SQL Updateステートメントを生成します。</summary>
    ''' <param name="strTable">対象テーブル</param>
    ''' <param name="dbOperate">データベース接続用クラス</param>
    ''' <param name="usrAccount">認証済ユーザー情報クラス</param>
    ''' <param name="strFields">更新項目の配列</param>
    ''' <param name="strValues">更新項目の値</param>
    ''' <param name="strWhere">Where句</param>
    ''' <returns>生成されるSQL文</returns>
    ''' <remarks>
    ''' エラー時投入されたデータは返却されない事があります。
    ''' 詳細については<see cref="getSqlText">getSqlText</see>を参照
    ''' </remarks>
    ''' <history>
    ''' 0.1 2010/05/31  getSqlText()のエイリアスに変更
    ''' </history>
    Private Function getSqlTextForUpdate(ByRef strTable As String, ByRef dbOperate As Database, ByRef usrAccount As UserAccount, ByRef strFields() As String, ByRef strValues() As String, ByRef strWhere As String) As String

        ' With an empty field array and a WHERE clause, the same call yields a DELETE instead.
        Return getSqlText(strTable, dbOperate, usrAccount, strFields, strValues, strWhere)

    End Function

    ''' <summary>DataRowのkey値から単一のレコードを更新するためのwhere文を生成します。</summary>
    ''' <param name="strFields">検索に使用する項目の配列</param>
    ''' <param name="datRow">対象レコード</param>
    ''' <returns>入力されたkeyを元に生成されたwhere文</returns>
    ''' <history>
    ''' 0.1 2009/12/14   作成
    ''' </history>
    Private Function getSqlWhereFromDataRow(ByRef strFields As String(), ByRef datRow As DataRow) As String

        Dim strWhere As String = String.Empty

        Dim i As Integer
        For i = 0 To strFields.Length - 1
            Dim matcher As String
            ' Each key column becomes one condition: DBNull gives IS NULL, strings are quoted,
            ' dates use the database format with both date and time, and other values such as
            ' numbers are written by ToString without quotes.
            If IsDBNull(datRow.Item(strFields(i))) Then
                matcher = " IS NULL"
            ElseIf TypeOf datRow.Item(strFields(i)) Is String Then
                matcher = "=" & GetSqlStringValue(DirectCast(datRow.Item(strFields(i)), String))
            ElseIf TypeOf datRow.Item(strFields(i)) Is Date Then
                matcher = "=" & GetSqlDateValue(DirectCast(datRow.Item(strFields(i)), Date), False)
            Else
                matcher = "=" & GetString(datRow.Item(strFields(i)))
            End If
            ' The first condition has no leading AND; an empty key list returns an empty string.
            If String.IsNullOrEmpty(strWhere) Then
                strWhere = strFields(i) & matcher
            Else
                strWhere &= " AND " & strFields(i) & matcher
            End If
        Next

        Return strWhere

    End Function

End Class
