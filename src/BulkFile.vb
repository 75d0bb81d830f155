' Writes rows for one database table into a Unicode CSV file under the error-log directory and
' builds the BULK INSERT statement that loads that file into the table. Callers construct it with
' the table name, call OpenFile, call FileOutput once per line, call CloseFile, and then run the
' text from SqlBulkinsert. Each method reports failure by returning False and leaving the message
' in エラー内容.
Option Compare Text

Imports System.IO
Imports System.Text

Public Class BulkFile
    Private mobjBulkFile As Cテキスト作成
    Private mstrテーブル名 As String
    Private mstrBulkFilePath As String
    Private mint出力件数 As Integer = 0
    Public エラー内容 As String = String.Empty
    Public 発生例外 As MessageDialogErrorException = Nothing

    Public ReadOnly Property ファイルパス() As String
        Get
            Return mstrBulkFilePath
        End Get
    End Property


    ' 出力件数
    Public ReadOnly Property 出力件数() As Integer
        Get
            Return mint出力件数
        End Get
    End Property

    Sub New(ByVal テーブル名 As String)
        ' テーブル名
        mstrテーブル名 = テーブル名

        ' Bulkinsert用ファイルパスを設定
        mstrBulkFilePath = AppGlobal.System.ErrorLogDirFullPath & "\bulk" & mstrテーブル名 & ".csv"

        ' 出力件数クリア
        mint出力件数 = 0

    End Sub

    ''' <summary>
    ''' ファイル オープン
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function OpenFile() As Boolean

        Dim blnRc As Boolean = True

        ' A new writer is created before the delete. If the delete or open then fails,
        ' mobjBulkFile is still set, so CloseFile will call Close on it.
        mobjBulkFile = New Cテキスト作成

        ' Bulkinsert用ファイルの削除
        Try
            ' Deleting first makes each run start from an empty file. File.Delete raises no error
            ' when the file is simply absent.
            File.Delete(mstrBulkFilePath)
        Catch ex As Exception
            blnRc = False
            エラー内容 = "Bulkinsert用ファイルの削除でエラーが発生しました。"
            エラー内容 &= ControlChars.NewLine & ex.Message
            エラー内容 &= ControlChars.NewLine & mstrBulkFilePath
        End Try

        ' Bulkinsert用ファイルのOPEN
        If blnRc = True Then
            ' The open is only tried after the delete succeeds. The Unicode encoding here must
            ' agree with DATAFILETYPE ='widechar' in SqlBulkinsert.
            blnRc = mobjBulkFile.Open(mstrBulkFilePath, Mirenia.Cテキストベース.EncodingEnum.Unicode)
            If blnRc = False Then
                エラー内容 = "Bulkinsert用ファイルのOPENでエラーが発生しました。"
                エラー内容 &= ControlChars.NewLine & mobjBulkFile.エラー内容
                エラー内容 &= ControlChars.NewLine & mstrBulkFilePath
            End If
        End If

        Return blnRc

    End Function

    ''' <summary>
    ''' ファイル クローズ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function CloseFile() As Boolean

        Dim blnRc As Boolean = True

        If IsNothing(mobjBulkFile) = False Then
            Try
                ' The field is cleared only after Close returns, so a Close that throws leaves the
                ' object in place for another try. With nothing open, CloseFile just returns True.
                mobjBulkFile.Close()
                mobjBulkFile = Nothing
            Catch ex As Exception
                blnRc = False
                エラー内容 = "Bulkinsert用ファイルのCloseでエラーが発生しました。"
                エラー内容 &= ControlChars.NewLine & ex.Message
            End Try
        End If

        Return blnRc

    End Function

    Function FileOutput(ByVal strData As String) As Boolean
        ' OpenFile must have succeeded first; otherwise mobjBulkFile is Nothing and this call
        ' throws.
        Dim blnRc As Boolean = mobjBulkFile.テキスト１行出力(strData, True)
        If blnRc = False Then
            エラー内容 = "Bulkinsert用ファイルへのデータ出力でエラーが発生しました。"
            エラー内容 &= ControlChars.NewLine & mobjBulkFile.エラー内容
        Else
            ' Only lines that were written are counted. Only the constructor resets the count;
            ' reopening does not.
            mint出力件数 += 1
        End If
        Return blnRc
    End Function

    ''' <summary>
    ''' For table T1 this yields BULK INSERT T1 FROM '...\bulkT1.csv' WITH (FIELDTERMINATOR =',',
    ''' DATAFILETYPE ='widechar', ROWTERMINATOR = '\n', MAXERRORS = 0);. The file is read by the
    ''' database server, so the path must be reachable from the server. MAXERRORS = 0 makes any bad
    ''' row fail the whole load.
    ''' </summary>
    Function SqlBulkinsert() As String
        Dim strSql As New StringBuilder
        strSql.Append("BULK INSERT " & mstrテーブル名)
        strSql.Append(" FROM")
        strSql.Append(" '" & ファイルパス & "'")
        strSql.Append(" WITH (")
        strSql.Append("FIELDTERMINATOR =','")
        strSql.Append(", DATAFILETYPE ='widechar'")
        strSql.Append(", ROWTERMINATOR = '\n'")
        strSql.Append(", MAXERRORS = 0")
        strSql.Append(");")
        Return strSql.ToString()
    End Function

End Class
