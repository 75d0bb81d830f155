' Copies each row of the メッセージマスタ table from the AppGlobal.DB database into the same-named table
' behind the class-level OleDb adapter, dataset and connection, then writes them all with one
' adapter Update. exportMessageMaster first reads the source rows into a local DataTable. It then
' fills mdbDataSet with the destination's current rows so that a command builder can generate the
' insert. Nullable columns use marker values to stand for a missing source value: "NULL" for
' strings, Integer.MinValue for integers and midnight for dates; each marker is written as DBNull.
' Under Option Compare Text the "NULL" string checks ignore letter case.
Option Compare Text

Imports Mirenia.CommonConst

Imports System.Data.OleDb

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    '***------------------------------------------------------------------------------------***
    '   メンバー変数定義
    '***------------------------------------------------------------------------------------***

    '***************************************************************************************************
    '   機能；メッセージマスタファイルの出力
    '   引数；日時、実行ID
    '***************************************************************************************************
    Private Function exportMessageMaster(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        ' Without a created database there is nothing to read, so the export reports failure
        ' before touching the destination.
        If AppGlobal.DB Is Nothing = True Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        '-------------------------------------------------------------------------------
        '   定数定義
        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '   変数定義
        '-------------------------------------------------------------------------------
        Dim wSQL As String                                      'SQL文
        Dim wCount As Integer
        Dim wDt As DataTable = Nothing                          'データテーブル
        Dim wStr As String

        '----------------------------------------------------------------------------
        '   メッセージマスタのデータを取得する
        '----------------------------------------------------------------------------
        wSQL = "SELECT * FROM [メッセージマスタ]"
        wSQL &= "  ;"
        Try
            wDt = AppGlobal.DB.GetDataTable(wSQL)
        Catch ex As Exception
            ' The SQL text is passed along for diagnosis, and False tells the caller that nothing
            ' was written.
            ShowErrorBox(AppGlobal.User, "メッセージマスタテーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If wDt Is Nothing = False Then
                wDt.Dispose()
                wDt = Nothing
            End If
            Return False
        End Try

        Dim mdbCommandBuilder As OleDbCommandBuilder = Nothing
        Dim mdbCommand As OleDbCommand = Nothing
        Try

            ' The builder generates the INSERT from the adapter's SelectCommand when Update runs,
            ' so the select set just below must be in place before Update is called.
            mdbCommandBuilder = New OleDbCommandBuilder(mdbAdapter)         'コマンドビルダー生成
            wStr = "SELECT * FROM メッセージマスタ;"                  '現状のテーブルをフィル
            mdbCommand = New OleDbCommand(wStr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mdbCommand
            ' Fill gives the table its schema and loads the existing rows as Unchanged, so Update
            ' sends inserts only for the rows added in the loop.
            mdbAdapter.Fill(mdbDataSet, "メッセージマスタ")
            mdbDataTable = mdbDataSet.Tables("メッセージマスタ")

            '新しいレコードに取得ＤＢ内容を上書きする
            For wCount = 0 To wDt.Rows.Count - 1

                ' No lookup by ID is made, and each source row becomes a new Added row regardless
                ' of what Fill loaded.
                mdbDataRow = mdbDataTable.NewRow()
                ' These columns are copied with no marker check, so whatever GetInteger or
                ' GetString returns for a missing value is written as it is.
                mdbDataRow("ID") = GetInteger(wDt.Rows(wCount)("ID"))
                mdbDataRow("画面種別") = GetInteger(wDt.Rows(wCount)("画面種別"))
                mdbDataRow("表示状態") = GetInteger(wDt.Rows(wCount)("表示状態"))
                mdbDataRow("メッセージ") = GetString(wDt.Rows(wCount)("メッセージ"))
                mdbDataRow("アイコン種別") = GetInteger(wDt.Rows(wCount)("アイコン種別"))
                ' GetString falls back to "NULL" here, which marks a missing value; a null source
                ' path gives "NULL" and is stored as DBNull, while any real text is copied.
                If GetString(wDt.Rows(wCount)("アイコンファイルパス"), "NULL") <> "NULL" Then
                    mdbDataRow("アイコンファイルパス") = GetString(wDt.Rows(wCount)("アイコンファイルパス"))
                Else
                    mdbDataRow("アイコンファイルパス") = DBNull.Value
                End If
                mdbDataRow("フラッシュ回数") = GetInteger(wDt.Rows(wCount)("フラッシュ回数"))
                ' Integer.MinValue is the marker for a missing number; for example, a null
                ' interval gives MinValue and is written as DBNull rather than as that extreme
                ' value.
                If GetInteger(wDt.Rows(wCount)("フラッシュ間隔")) <> Integer.MinValue Then
                    mdbDataRow("フラッシュ間隔") = GetInteger(wDt.Rows(wCount)("フラッシュ間隔"))
                Else
                    mdbDataRow("フラッシュ間隔") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(wCount)("フラッシュ色1")) <> Integer.MinValue Then
                    mdbDataRow("フラッシュ色1") = GetInteger(wDt.Rows(wCount)("フラッシュ色1"))
                Else
                    mdbDataRow("フラッシュ色1") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(wCount)("フラッシュ色2")) <> Integer.MinValue Then
                    mdbDataRow("フラッシュ色2") = GetInteger(wDt.Rows(wCount)("フラッシュ色2"))
                Else
                    mdbDataRow("フラッシュ色2") = DBNull.Value
                End If
                mdbDataRow("音声種別") = GetInteger(wDt.Rows(wCount)("音声種別"))
                If GetString(wDt.Rows(wCount)("音声ファイルパス"), "NULL") <> "NULL" Then
                    mdbDataRow("音声ファイルパス") = GetString(wDt.Rows(wCount)("音声ファイルパス"))
                Else
                    mdbDataRow("音声ファイルパス") = DBNull.Value
                End If
                If GetString(wDt.Rows(wCount)("ボックスタイトル"), "NULL") <> "NULL" Then
                    mdbDataRow("ボックスタイトル") = GetString(wDt.Rows(wCount)("ボックスタイトル"))
                Else
                    mdbDataRow("ボックスタイトル") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(wCount)("ボックス背景色")) <> Integer.MinValue Then
                    mdbDataRow("ボックス背景色") = GetInteger(wDt.Rows(wCount)("ボックス背景色"))
                Else
                    mdbDataRow("ボックス背景色") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(wCount)("ボックス文字色")) <> Integer.MinValue Then
                    mdbDataRow("ボックス文字色") = GetInteger(wDt.Rows(wCount)("ボックス文字色"))
                Else
                    mdbDataRow("ボックス文字色") = DBNull.Value
                End If
                ' #12:00:00 AM# is the default Date (midnight, 1 January 0001), used as the marker
                ' for no timestamp.
                If GetDate(wDt.Rows(wCount)("UpdateTime")) <> #12:00:00 AM# Then
                    mdbDataRow("UpdateTime") = GetDate(wDt.Rows(wCount)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                If GetString(wDt.Rows(wCount)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(wDt.Rows(wCount)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                'レコードを追加する
                mdbDataTable.Rows.Add(mdbDataRow)

            Next wCount

            'レコードを更新する
            wCount = mdbAdapter.Update(mdbDataSet, "メッセージマスタ")
            'リソースを開放する
            mdbCommand.Dispose()
            ' Clearing the rows keeps the shared dataset from carrying this run's rows into a
            ' later Fill or Update.
            mdbCommandBuilder.Dispose()
            mdbDataSet.Tables("メッセージマスタ").Clear()

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mdbCommand Is Nothing = False Then mdbCommand.Dispose()
            If mdbCommandBuilder Is Nothing = False Then mdbCommandBuilder.Dispose()
            ' Contains guards the case where the failure happened before Fill created the table.
            If mdbDataSet.Tables.Contains("メッセージマスタ") Then mdbDataSet.Tables("メッセージマスタ").Clear()
            Return False
        End Try

        ' True is reached only after Update has finished and the shared table has been cleared.
        Return True

    End Function

End Class
