' Shared helpers for backup and restore: zipping and unzipping with DotNetZip (Ionic.Zip), storing
' the backup destination in the 汎用マスタ row with ID BUP00 and CodeI 0, marking which requested
' tables exist in the database, and reading the zip password. Most methods catch their exceptions
' and return an stエラー情報 whose Isエラー is True and whose message names the failing step; the default
' value means success. The constructor runs DB接続情報編集, so IsSqlServer and サーバー接続文字列 are filled as
' soon as an instance exists.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System
Imports System.Data

Public Class バックアップリストア共通


    ''' <summary>
    ''' Set by DB接続情報編集; True only when the configured kind, or the fallback chosen for an unknown
    ''' kind, is SQL Server.
    ''' </summary>
    Friend IsSqlServer As Boolean = False
    Friend サーバー接続文字列 As String = ""


#Region "Const宣言"
    ''' <summary>
    ''' テーブル存在チェック prefixes this mark to each requested table name it finds in the database.
    ''' </summary>
    Friend Const バックアップ対象マーク As String = "●"
#End Region

#Region "Private定数リスト"
    ''' <summary>
    ''' Key of the 汎用マスタ row that holds the backup destination, used together with CodeI 0.
    ''' </summary>
    Private Const mstrID_バックアップ As String = "BUP00"
#End Region

#Region "共通構造体"

    ''' <summary>
    ''' A value initialised to Nothing has Isエラー False and its other members empty, which is what
    ''' the methods return on success.
    ''' </summary>
    Friend Structure stエラー情報
        '--------------------------------------------------------------------------
        '共通
        Dim Isエラー As Boolean
        Dim strメッセージ As String
        Dim objException As Exception
        Dim strエラーSql As String
        '--------------------------------------------------------------------------
    End Structure

#End Region

#Region "Zip関連"
    ''' <summary>
    ''' filePaths and fileNames are parallel arrays: entry i reads filePaths(i) from disk and is
    ''' stored inside the archive as fileNames(i). A shorter fileNames raises IndexOutOfRange, which
    ''' is reported as an error at the ＺＩＰ圧縮 step.
    ''' </summary>
    Friend Function Zip圧縮( _
        ByVal zipPath As String, _
        ByVal filePaths() As String, _
        ByVal fileNames() As String, _
        Optional ByVal password As String = Nothing _
        ) As stエラー情報

        Dim stError As stエラー情報 = Nothing

        ' Tracks the current step so the error message can say where the exception happened.
        Dim strProcess As String = ""
        Dim strLogメッセージ As String = ""

        'ZIP圧縮/解凍量によっては、
        'フリーズしたように見えるほど処理時間がかかるため
        '時間測定済みの処理

        Try

            strProcess = "ＺＩＰ圧縮の準備"

            ' Entry names are written in shift-jis, and AlternateEncodingUsage Always applies that
            ' encoding to every entry, not only to names that need it.
            Using _
            zip As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile(System.Text.Encoding.GetEncoding("shift-jis"))

                strProcess = "ＺＩＰ圧縮の準備1"
                'シフトJISで圧縮
                zip.AlternateEncodingUsage = Ionic.Zip.ZipOption.Always
                strProcess = "ＺＩＰ圧縮の準備2"
                '最高レベルで圧縮
                zip.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
                strProcess = "ＺＩＰ圧縮の準備3"
                'ファイルサイズが大きくても圧縮できるようにする
                zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary
                strProcess = "ＺＩＰ圧縮の準備4"
                '同期圧縮・展開
                zip.ParallelDeflateThreshold = -1
                ' Nothing (no password) leaves the entries unencrypted; it must be set before AddFile.
                zip.Password = password

                strProcess = "ＺＩＰ圧縮"
                Dim _
                entry As Ionic.Zip.ZipEntry = Nothing
                For _
                intCnt As Integer = 0 To filePaths.Length - 1

                    Dim _
                    strFilePath As String = filePaths(intCnt)
                    Dim _
                    strFileName As String = fileNames(intCnt)

                    entry = Nothing

                    strLogメッセージ &= vbCrLf & Now.ToLongTimeString & " :AddFile"

                    entry = zip.AddFile(strFilePath)

                    ' Renaming the entry only sets its path inside the archive; the source file on
                    ' disk is not touched.
                    entry.FileName = strFileName

                    strLogメッセージ &= " " & Now.ToLongTimeString

                Next
                strLogメッセージ &= vbCrLf & Now.ToLongTimeString & " :Save"
                ' Nothing reaches disk before Save, and Using releases the archive even if Save
                ' throws.
                zip.Save(zipPath)
                strLogメッセージ &= vbCrLf & Now.ToLongTimeString & " :Save End"

            End Using

        Catch _
        ex As Exception

            With stError
                .Isエラー = True
                .strメッセージ = strProcess & "でエラーが発生しました。"
                .strメッセージ &= vbCrLf & ex.Message
                .objException = ex
                .strエラーSql = ""
            End With

        End Try

        Return stError


    End Function
    ''' <summary>
    ''' Looks up one entry by bare file name and reports in isExists whether it exists. Only when
    ''' filePath is given is the entry renamed to fileName and extracted into the filePath folder.
    ''' isExists is set before extraction, so it can be True even when an error is returned.
    ''' </summary>
    Friend Function Zip解凍( _
        ByVal zipPath As String, _
        ByVal extractFileName As String, _
        ByRef isExists As Boolean, _
        Optional ByVal filePath As String = "", _
        Optional ByVal fileName As String = "", _
        Optional ByVal password As String = Nothing _
        ) As stエラー情報

        Dim strProcess As String = ""

        Dim stError As stエラー情報 = Nothing
        isExists = False

        'ZIP圧縮/解凍量によっては、
        'フリーズしたように見えるほど処理時間がかかるため
        '時間測定済みの処理

        Try

            strProcess = "ＺＩＰ解凍の準備"

            Dim _
            stReadOption As Ionic.Zip.ReadOptions

            stReadOption = New Ionic.Zip.ReadOptions

            ' Entry names are decoded with code page 932 when the archive is read.
            stReadOption.Encoding = System.Text.Encoding.GetEncoding(932)
            'デバッグテスト用
            stReadOption.StatusMessageWriter = System.Console.Out

            Using _
            zipView As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zipPath, stReadOption)

                'すでに解凍先に同名のファイルが存在しても、上書き解凍できる
                zipView.ExtractExistingFile = Ionic.Zip.ExtractExistingFileAction.OverwriteSilently
                ' A wrong password surfaces when Extract runs, and the error is reported at the
                ' ＺＩＰファイルの解凍 step.
                zipView.Password = password

                strProcess = "ＺＩＰ内のファイルチェック"

                ' Path.GetFileName strips folders from extractFileName, so only an entry stored
                ' under that bare name matches; for example, a\b.dat looks up b.dat.
                Dim _
                entryView As Ionic.Zip.ZipEntry = zipView(System.IO.Path.GetFileName(extractFileName))

                If IsNothing(entryView) = False Then

                    isExists = True

                    If filePath <> "" Then

                        strProcess = "ＺＩＰファイルの解凍"

                        ' The new name decides the output file name; the archive is never saved,
                        ' so the zip on disk stays unchanged.
                        entryView.FileName = fileName
                        entryView.Extract(filePath)

                    End If

                End If

            End Using

        Catch _
        ex As Exception

            With stError
                .Isエラー = True
                .strメッセージ = strProcess & "でエラーが発生しました。"
                .objException = ex
                .strエラーSql = ""
            End With

        End Try

        Return stError

    End Function

    ''' <summary>
    ''' The password the code gives its password zips (汎用マスタ WKU00/17 DataS, set on the split screen and used by
    ''' 接続解除): Nothing when none is stored. Trimmed, as パスワード確認 trims what is typed.
    ''' </summary>
    Friend Function Zipパスワード取得() As String
        Using tblData As DataTable = AppGlobal.DB.GetDataTable("SELECT DataS FROM 汎用マスタ WHERE ID = 'WKU00' AND CodeI = 17")
            ' No row, a DBNull, or a value that is blank after trimming all return Nothing; for
            ' example, " abc " returns abc.
            If tblData.Rows.Count = 0 OrElse IsDBNull(tblData.Rows(0)(0)) OrElse tblData.Rows(0)(0).ToString.Trim = "" Then Return Nothing
            Return tblData.Rows(0)(0).ToString.Trim
        End Using
    End Function

    ''' <summary>
    ''' Treats lngEpoch as milliseconds at 10,000 ticks each, so 1000 adds one second to the epoch
    ''' start. The resulting DateTime has no kind, so ToLocalTime treats it as UTC and shifts it to
    ''' local time.
    ''' </summary>
    Private Function EpochToDate(ByVal lngEpoch As Long) As DateTime

        ' Under Option Strict Off, this string is parsed into a DateTime at run time using the
        ' current culture.
        Dim dtm As DateTime = "1970/01/01 00:00:00.000"
        Dim start As Long = dtm.Ticks

        Dim inc As Long = lngEpoch * 10000
        Dim ticks As Long = start + inc
        Dim dtmResult As System.DateTime = New System.DateTime(ticks)
        Return dtmResult.ToLocalTime()
    End Function

    ''' <summary>
    ''' Does the reverse of EpochToDate: converts to UTC, subtracts the epoch start, and
    ''' integer-divides the ticks by 10,000, dropping sub-millisecond parts; for example, 2.5
    ''' seconds past the epoch gives 2500.
    ''' </summary>
    Private Function DateToEpoch( _
            ByVal datDate As DateTime) As Long

        Dim dtm As DateTime = "1970/01/01 00:00:00.000"
        Dim start As Long = dtm.Ticks

        Dim _
        ticks As Long = datDate.ToUniversalTime.Ticks

        DateToEpoch = (ticks - start) \ 10000

    End Function

#End Region

    ''' <summary>
    ''' Marks in place each name in strテーブル名 that matches a base table by prefixing バックアップ対象マーク;
    ''' names with no match stay as they were. Array.IndexOf uses ordinal equality rather than
    ''' Option Compare Text, and database names are upper-cased first, so only upper-case entries
    ''' can match; for example, {"T1","x"} with both tables present becomes {"●T1","x"}.
    ''' </summary>
    Friend Function テーブル存在チェック(ByRef strテーブル名() As String) As stエラー情報

        Dim stError As New stエラー情報

        Dim intCnt As Integer

        Dim strTable As String = ""
        Dim objConnection As System.Data.Common.DbConnection = Nothing
        Dim dtSchema As DataTable = Nothing

        Try

            AppGlobal.DB.OpenConnection(False)
            objConnection = AppGlobal.DB.GetConnection

            ' The fourth restriction limits the listing to entries of type BASE TABLE.
            dtSchema = objConnection.GetSchema(
                collectionName:="Tables",
                restrictionValues:=New String() {Nothing, Nothing, Nothing, "BASE TABLE"}
                )
            For intCnt = 0 To dtSchema.Rows.Count - 1
                With dtSchema.Rows(intCnt)
                    strTable = dtSchema.Rows(intCnt).Item("TABLE_NAME").ToString.ToUpper
                    Dim _
                    int As Integer

                    int = Array.IndexOf(strテーブル名, strTable)
                    If int >= 0 Then
                        ' Once marked, an entry no longer equals the bare name, so it cannot be
                        ' matched again.
                        strテーブル名(int) = バックアップ対象マーク & strテーブル名(int)
                    End If
                End With
            Next

        Catch _
        ex As Exception
            With stError
                .Isエラー = True
                .strメッセージ = strTable & "テーブル情報の取得でエラーが発生しました。"
                .objException = ex
                .strエラーSql = ""
            End With

        End Try

        ' Runs after both success and failure, so the connection opened above is closed either
        ' way.
        If AppGlobal.DB.IsOpened = True Then AppGlobal.DB.CloseConnection(False)
        If Not objConnection Is Nothing Then
            objConnection = Nothing
        End If
        If Not dtSchema Is Nothing Then
            dtSchema.Dispose()
            dtSchema = Nothing
        End If

        Return stError

    End Function


    ''' <summary>
    ''' Writes strバックアップ先 into the BUP00 / CodeI 0 row through each command of the arrays
    ''' AppGlobal.DB returns. An existing row is updated and a missing one inserted. Commits run
    ''' only after every statement succeeded; on an exception, each transaction is rolled back.
    ''' </summary>
    Friend Function バックアップ先保存(ByVal strバックアップ先 As String) As stエラー情報

        Dim stError As New stエラー情報
        Dim blnRet As Boolean = True
        Dim objException As System.Exception = Nothing
        Dim intCnt As Integer
        Dim strsql As String = ""

        Dim strProgress As String = ""
        Dim objTransaction() As System.Data.Common.DbTransaction = Nothing
        Dim objCommand() As System.Data.Common.DbCommand = Nothing

        Dim int変更件数 As Integer
        Dim strID As String
        Dim strデータ As String
        Dim str現在日時 As String
        Dim strユーザー As String

        Try
            strProgress = "バックアップ先の保存準備中にエラーが発生しました。"

            AppGlobal.DB.OpenConnection(False)
            objTransaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            objCommand = AppGlobal.DB.GetDataCommand

            ' Transactions and commands come back as parallel arrays, and command i must be
            ' enlisted in transaction i before it executes.
            For intCnt = 0 To objTransaction.Length - 1
                objCommand(intCnt).Transaction = objTransaction(intCnt)
            Next

            strID = "'" & mstrID_バックアップ & "'"
            ' Single quotes are doubled so the value can sit inside a SQL literal; for example,
            ' a'b becomes 'a''b'.
            strデータ = "'" & Replace(strバックアップ先, "'", "''") & "'"
            ' This is a SQL expression for the server's current time, so it is concatenated
            ' without quotes.
            str現在日時 = AppGlobal.DB.GetServerNowSql()
            strユーザー = "'" & Replace(AppGlobal.User.UserID, "'", "''") & "'"

            strProgress = "バックアップ先の保存中にエラーが発生しました。"
            For intCnt = 0 To objTransaction.Length - 1

                strsql = "UPDATE [汎用マスタ] SET"
                strsql &= " [DataS]=" & strデータ
                strsql &= ",[UpdateTime]= " & str現在日時
                strsql &= ",[UpdateUser]= " & strユーザー
                strsql &= " WHERE [ID]=" & strID
                strsql &= " AND [CodeI]= " & 0

                objCommand(intCnt).CommandText = strsql

                int変更件数 = objCommand(intCnt).ExecuteNonQuery()

                ' Zero updated rows means the key row is missing, so the same values are inserted;
                ' on the next save, the UPDATE finds that row.
                If int変更件数 < 1 Then
                    '対象データがない場合、挿入をトライする
                    strsql = "INSERT INTO [汎用マスタ]"
                    strsql &= " (ID,CodeI,DataS,UpdateTime,UpdateUser)"
                    strsql &= " VALUES("
                    strsql &= strID
                    strsql &= "," & 0
                    strsql &= "," & strデータ
                    strsql &= "," & str現在日時
                    strsql &= "," & strユーザー
                    strsql &= ")"
                    objCommand(intCnt).CommandText = strsql
                    '更新処理実行
                    int変更件数 = objCommand(intCnt).ExecuteNonQuery()

                End If

            Next

            If objTransaction IsNot Nothing Then
                For intCnt = 0 To objTransaction.Length - 1
                    objTransaction(intCnt).Commit()
                Next
            End If

        Catch _
        ex As Exception
            blnRet = False
            With stError
                .Isエラー = True
                .strメッセージ = strProgress
                .objException = ex
                .strエラーSql = ""
            End With

        End Try

        ' Under Option Strict Off, False equals 0, so this branch runs only after the Catch above.
        If blnRet = 0 Then
            If objTransaction IsNot Nothing Then

                ' A failed rollback is ignored so the caller sees the original error in stError.
                Try

                    For intCnt = 0 To objTransaction.Length - 1
                        objTransaction(intCnt).Rollback()
                    Next

                Catch _
                exRoolback As Exception

                End Try
            End If
        End If

        ' Cleanup runs on every path: the connection is closed first, then each command and
        ' transaction is disposed.
        If AppGlobal.DB.IsOpened = True Then AppGlobal.DB.CloseConnection(False)

        If Not objCommand Is Nothing Then
            For intCnt = 0 To objCommand.Length - 1
                objCommand(intCnt).Dispose()
                objCommand(intCnt) = Nothing
            Next
            objCommand = Nothing
        End If
        If Not objTransaction Is Nothing Then
            For intCnt = 0 To objTransaction.Length - 1
                objTransaction(intCnt).Dispose()
                objTransaction(intCnt) = Nothing
            Next
            objTransaction = Nothing
        End If

        Return stError

    End Function

    ''' <summary>
    ''' Reads the destination saved by バックアップ先保存 into the ByRef argument. With no row, the argument
    ''' keeps the caller's value; a DBNull gives "". The result is returned by assigning the
    ''' function name and stays the default, meaning success, unless the Catch runs.
    ''' </summary>
    Friend Function バックアップ先取得(ByRef strバックアップ先 As String) As stエラー情報

        Dim strsql As String = ""

        Dim objException As Exception = Nothing
        Dim tblData As DataTable = Nothing

        バックアップ先取得 = New stエラー情報
        Dim strWork As Object = Nothing

        strsql = "SELECT DataS FROM 汎用マスタ "
        ' Uses the same key as mstrID_バックアップ, with CodeI 0, so it reads the row the save writes.
        strsql &= " WHERE ID = 'BUP00'"
        strsql &= " AND CodeI = 0"

        Try

            tblData = AppGlobal.DB.GetDataTable(strsql)

            If tblData.Rows.Count > 0 Then
                strWork = tblData.Rows(0)(0)
                If IsDBNull(strWork) Then
                    strバックアップ先 = ""
                Else
                    strバックアップ先 = strWork.ToString
                End If
            End If

        Catch _
        ex As Exception

            With バックアップ先取得
                .Isエラー = True
                .strメッセージ = "バックアップ先の取得でエラーが発生しました。"
                .objException = ex
                .strエラーSql = ""
            End With

        Finally
            If tblData IsNot Nothing Then
                tblData.Dispose()
                tblData = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' SqlServer, MdbJet and MdbJetDouble are kept as configured. Any other kind becomes SqlServer
    ''' when AppGlobal.System.SystemBefore is True and MdbJet otherwise, so only a SqlServer result
    ''' sets IsSqlServer.
    ''' </summary>
    Private Sub DB接続情報編集()

        Dim enuDB区分 As DatabaseKind
        Dim strサーバー接続文字列 As String = ""


        enuDB区分 = AppGlobal.DB.GetSettingDatabaseKind(False)
        Select Case enuDB区分
            Case DatabaseKind.SqlServer

            Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble

            Case Else
                If AppGlobal.System.SystemBefore = True Then
                    enuDB区分 = DatabaseKind.SqlServer
                Else
                    enuDB区分 = DatabaseKind.MdbJet
                End If
        End Select

        Dim db_sql As System.Data.SqlClient.SqlConnectionStringBuilder
        Dim db_mdb As System.Data.OleDb.OleDbConnectionStringBuilder

        If enuDB区分 = DatabaseKind.SqlServer Then

            db_sql = AppGlobal.DB.GetConnectionStringSql(-1)

            With db_sql

                ' For example, server S and database D give odbc;Driver=sql
                ' server;server=S;database=D; followed by the login part.
                strサーバー接続文字列 = "odbc;Driver=sql server;"
                strサーバー接続文字列 &= "server=" & .DataSource & ";"
                strサーバー接続文字列 &= "database=" & .InitialCatalog & ";"
                ' Integrated security adds SSPI and no user name; otherwise the user ID and
                ' password from the settings are appended.
                If .IntegratedSecurity = True Then
                    strサーバー接続文字列 &= "Integrated Security=SSPI;"
                Else
                    strサーバー接続文字列 &= "uid=" & .UserID & ";"
                    strサーバー接続文字列 &= "pwd=" & .Password & ";"
                End If

            End With

        Else
            db_mdb = AppGlobal.DB.GetConnectionStringMdb(0, False)

            ' For Access, only the data source location is kept, not a full connection string.
            strサーバー接続文字列 = db_mdb.DataSource

        End If

        Me.IsSqlServer = (enuDB区分 = DatabaseKind.SqlServer)

        Me.サーバー接続文字列 = strサーバー接続文字列


    End Sub

    Public Sub New()

        ' The connection info is computed once per instance, so later setting changes are not seen
        ' by this object.
        DB接続情報編集()

    End Sub


End Class
