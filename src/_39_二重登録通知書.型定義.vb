' Declares the enums and structures used by this partial class, plus two helpers. The enums name
' notice kinds, Excel report kinds and field positions, and the structures bundle error details
' and a pair of strings. setTodokedeDateRange reads the election selected in Bx_senkyo and writes
' two dates, derived by month offsets, to _i_day_0 and _i_day_1. UpdateData runs one SQL statement
' through every transaction that AppGlobal.DB hands out. It then commits or rolls back all of
' those transactions together, and releases the connection, commands and transactions before
' returning.
Partial Public Class _39_二重登録通知書
    Inherits Mirenia.帳票_Basis

    Enum enm二重登録通知書種類
        通知書 = 0
        照会回答書 = 1
    End Enum

    ''' <summary>
    ''' Excel出力帳票種類を定めます
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum mReportKind
        通知書_照会回答書 = 0
        確認リスト_市区町村別 = 1
        確認リスト_投票区別 = 2
    End Enum

    ''' <summary>
    ''' Index constants for reading municipality fields by position; 都道府県コード sits at 3 here, after
    ''' the names, while idx都道府県 puts it at 0, so the two layouts are not interchangeable.
    ''' </summary>
    Private Enum idx市区町村
        自治体コード = 0
        市区町村名 = 1
        都道府県名 = 2
        都道府県コード = 3
    End Enum
    Private Enum idx都道府県
        都道府県コード = 0
        都道府県名 = 1
    End Enum

    ''' <summary>
    ''' Bundles an error outcome so one value can carry the flag, the caught exception, the SQL
    ''' being run and the message to show.
    ''' </summary>
    Private Structure stエラー情報
        Public Isエラー As Boolean
        Public objEx As Exception
        Public strSql As String
        Public strメッセージ As String
    End Structure

    Private Structure stTormedex96
        Public strSenkyo As String
        Public strBunsyoBangou As String
    End Structure

    ''' <summary>
    ''' 選択された選挙情報からチェック、表示する投票期間を設定します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setTodokedeDateRange()
        ' Both dates come from the SenkyoInf entry at the selected index, so Bx_senkyo must have a
        ' selection whose index lines up with SenkyoInf.
        Dim startDay As Date = SenkyoInf(Bx_senkyo.SelectedIndex).VoteStart
        Dim registerDate As Date = SenkyoInf(Bx_senkyo.SelectedIndex).EntryDatum
        ' Comparing a Date with Nothing tests for the default Date value, which marks an unset
        ' date here; the two checks are independent, so one missing date still lets the other
        ' label be filled.
        If startDay = Nothing Then
            ShowErrorBox(AppGlobal.User, "期日前投票開始日が登録されていません")
        Else
            '' 4ヶ月前
            _i_day_0.Text = AppGlobal.Format.ToJP(DateAdd(DateInterval.Month, -4, startDay), "gggy年M月d日")
        End If
        ' DateAdd by months keeps the day of month but clamps it to the target month's length, so
        ' a 31st moved back into a 30-day month lands on the 30th; on a missing date the label
        ' keeps its previous text.
        If registerDate = Nothing Then
            ShowErrorBox(AppGlobal.User, "登録基準日が登録されていません")
        Else
            '' 3ヶ月前
            _i_day_1.Text = AppGlobal.Format.ToJP(DateAdd(DateInterval.Month, -3, registerDate), "gggy年M月d日")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if no execution affected more than one row and no exception occurred; zero
    ''' affected rows still counts as success, and strItemName is used only in error text.
    ''' </summary>
    Private Function UpdateData(ByVal strSql As String, ByVal strItemName As String) As Boolean

        ' 戻り値となるリターンコード
        Dim mblnReturn As Boolean = True

        ' 結果格納用
        Dim mResultCD As Integer

        ' トランザクション
        Dim mTransactions As System.Data.Common.DbTransaction() = Nothing
        ' コマンドオブジェクト
        Dim cmdResult As System.Data.Common.DbCommand() = Nothing

        Try

            '-------------------------------------------------
            ' データベースオープン 
            '-------------------------------------------------
            AppGlobal.DB.OpenConnection(False)

            '-------------------------------------------------
            ' トランザクション、コマンドオブジェクトの設定
            '-------------------------------------------------
            mTransactions = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmdResult = AppGlobal.DB.GetDataCommand()
            ' Commands and transactions are paired by index, so GetDataCommand must return at
            ' least as many commands as there are transactions.
            For i As Integer = 0 To mTransactions.Length - 1
                cmdResult(i).Transaction = mTransactions(i)
            Next

            '-------------------------------------------------
            ' SQL実行(発行されたSQLステートメントの件数を取得)
            '-------------------------------------------------
            For i As Integer = 0 To mTransactions.Length - 1
                cmdResult(i).CommandText = strSql
                ' Example: with two transactions, if the first run touches 1 row and the second
                ' touches 3, the second is reported, the loop stops, and both transactions are
                ' rolled back below.
                mResultCD = cmdResult(i).ExecuteNonQuery()
                ' 更新されたのが一件以下である場合
                If mResultCD <= 1 Then
                    mblnReturn = True
                Else
                    mblnReturn = False
                    ShowErrorBox(AppGlobal.User, strItemName & "を更新できませんでした。", Nothing, cmdResult(i))
                    Exit For
                End If
            Next

        Catch eMsg As MessageDialogErrorException
            ShowErrorBox(AppGlobal.User, strItemName & "の更新中にエラーが発生しました。", eMsg, strSql)
            mblnReturn = False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, strSql)
            mblnReturn = False
        End Try

        ' Commit or rollback sits in its own Try so it still runs after an exception above; it is
        ' skipped when the failure came before any transactions were obtained.
        Try
            '-------------------------------------------------
            ' トランザクション処理
            '-------------------------------------------------
            If mTransactions IsNot Nothing Then
                For i As Integer = 0 To mTransactions.Length - 1
                    If mblnReturn = True Then
                        mTransactions(i).Commit()
                    Else
                        mTransactions(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            mblnReturn = False
        End Try

        '-------------------------------------------------
        ' 各オブジェクト開放
        '-------------------------------------------------
        If AppGlobal.DB.IsOpened() Then
            ' Cleanup runs on every path: the connection is closed first, then commands and
            ' transactions are disposed and their references cleared.
            AppGlobal.DB.CloseConnection(False)
        End If
        If cmdResult IsNot Nothing Then
            For i As Integer = 0 To cmdResult.Length - 1
                cmdResult(i).Dispose()
                cmdResult(i) = Nothing
            Next
            cmdResult = Nothing
        End If
        If mTransactions IsNot Nothing Then
            For i As Integer = 0 To mTransactions.Length - 1
                mTransactions(i).Dispose()
                mTransactions(i) = Nothing
            Next
            mTransactions = Nothing
        End If
        Return mblnReturn
    End Function

End Class
