' Supports work spread over several transactions at once, each paired with the command at the same
' array index, all obtained from AppGlobal.DB. BeginTransEx opens the connection and fills both
' arrays. The statement helpers run SQL on one of those commands and let exceptions propagate.
' EndTransEx commits or rolls back the transactions, closes the connection, and disposes and
' clears both arrays. 実行SQL is reset to empty only after a statement succeeds, so after an
' exception it still holds the statement that raised it.
Option Compare Text

Imports System.Data.Common
Imports System.Globalization

''' <summary>
''' 管理処理の基底クラス（複数トランザクション対応）
''' </summary>
Public Class C管理ベース2

#Region " 変数定義 "

    ''' <summary>
    ''' Names the current stage of connection and transaction handling and is never reset. After an
    ''' exception it shows the last stage reached.
    ''' </summary>
    Protected 処理内容 As String = ""
    Protected mstrエラー内容 As String
    Protected mobjTransaction() As DbTransaction = Nothing
    Protected mobjCommand() As DbCommand = Nothing
    Private mintSQL処理件数 As Integer
    ''' <summary>
    ''' The statement helpers clear this on entry. EndTransEx stores its own exception here only if
    ''' nothing is already stored.
    ''' </summary>
    Friend 発生例外 As Exception = Nothing
    Friend 実行SQL As String = ""

#End Region

#Region " コンストラクタ "

    Public Sub New()
    End Sub

#End Region

#Region " プロパティ "

    Public ReadOnly Property エラー内容() As String
        Get
            Return mstrエラー内容
        End Get
    End Property

#End Region

#Region " メソッド（サブルーチン） "

    ''' <summary>
    ''' Opens the connection, then binds transaction i to command i. The loop needs the command
    ''' array to be at least as long as the transaction array. Isolation is Serializable, and
    ''' exceptions are not caught.
    ''' </summary>
    Protected Sub BeginTransEx(ByRef objTransaction() As DbTransaction, ByRef objCommand() As DbCommand)
        Dim intIdx As Integer

        処理内容 = "ＤＢ接続の開始"
        AppGlobal.DB.OpenConnection(False)

        処理内容 = "トランザクションの設定"
        objTransaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
        objCommand = AppGlobal.DB.GetDataCommand()

        For intIdx = 0 To objTransaction.Length - 1
            objCommand(intIdx).Transaction = objTransaction(intIdx)
        Next
    End Sub

    ''' <summary>
    ''' Reads through AppGlobal.DB.GetDataTable rather than through one of the transaction commands.
    ''' </summary>
    Protected Sub データ抽出EX(ByVal strSql As String, ByRef objDataTable As DataTable)
        実行SQL = strSql
        発生例外 = Nothing
        objDataTable = AppGlobal.DB.GetDataTable(strSql)
        実行SQL = ""
    End Sub

    ''' <summary>
    ''' Runs on the given command, so it joins whatever transaction BeginTransEx bound to it.
    ''' ExecuteScalar yields the first column of the first row, or Nothing when there are no rows.
    ''' </summary>
    Protected Sub データ抽出ScalarEX(ByRef objCommand As DbCommand, ByVal strSql As String, ByRef objValue As Object, Optional ByVal intCommandTimeout As Integer = 30)
        実行SQL = strSql
        発生例外 = Nothing
        With objCommand
            .CommandText = strSql
            .CommandTimeout = intCommandTimeout
            objValue = .ExecuteScalar()
        End With
        実行SQL = ""
    End Sub

#End Region

#Region " メソッド（ファンクション） "

    ''' <summary>
    ''' If one Commit or Rollback throws, the rest of the indexes are skipped and the result is
    ''' False. The cleanup below runs either way, and passing Nothing for objTransaction counts as
    ''' success.
    ''' </summary>
    Protected Function EndTransEx(ByVal blnCommit As Boolean, ByRef objTransaction() As DbTransaction, ByRef objCommand() As DbCommand) As Boolean
        Dim blnResult As Boolean = False
        Dim intIdx As Integer

        Try
            If objTransaction IsNot Nothing Then
                For intIdx = 0 To objTransaction.Length - 1
                    If blnCommit Then
                        objTransaction(intIdx).Commit()
                    Else
                        objTransaction(intIdx).Rollback()
                    End If
                Next
            End If
            blnResult = True
        Catch ex As Exception
            If 発生例外 Is Nothing Then
                発生例外 = ex
            End If
            mstrエラー内容 = "トランザクションの終了でエラーが発生しました。"
        End Try

        処理内容 = "ＤＢ接続の終了"
        ' Guarded by IsOpened, so reaching this point with the connection already closed does not
        ' attempt a second close.
        If AppGlobal.DB.IsOpened() Then
            AppGlobal.DB.CloseConnection(False)
        End If

        ' The arrays are ByRef, so setting them to Nothing clears the caller's variables, and a
        ' repeated EndTransEx call skips both loops.
        If objCommand IsNot Nothing Then
            For intIdx = 0 To objCommand.Length - 1
                objCommand(intIdx).Dispose()
                objCommand(intIdx) = Nothing
            Next
            objCommand = Nothing
        End If

        If objTransaction IsNot Nothing Then
            For intIdx = 0 To objTransaction.Length - 1
                objTransaction(intIdx).Dispose()
                objTransaction(intIdx) = Nothing
            Next
            objTransaction = Nothing
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Returns ExecuteNonQuery's affected-row count. Unlike SQL実行C, it neither stores the count nor
    ''' catches errors.
    ''' </summary>
    Protected Function SQL実行EX(ByRef objCommand As DbCommand, ByVal strSql As String, Optional ByVal intCommandTimeout As Integer = 30) As Integer
        Dim intResult As Integer = 0
        実行SQL = strSql
        発生例外 = Nothing
        With objCommand
            .CommandText = strSql
            .CommandTimeout = intCommandTimeout
            intResult = objCommand.ExecuteNonQuery()
        End With
        実行SQL = ""
        Return intResult
    End Function

    Friend Function SqlNumeric(ByVal strValue As String) As String
        Dim strResult As String
        Dim decValue As Decimal
        If strValue = "" Then
            strResult = "NULL"
        ElseIf Decimal.TryParse(strValue, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, decValue) Then
            strResult = decValue.ToString(CultureInfo.InvariantCulture)
        Else
            ' Callers also pass SQL expressions such as ValueUpdateTime (Now() / GETDATE()), which go
            ' into the statement unchanged, as does any other text.
            strResult = strValue
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Nothing becomes the unquoted keyword NULL, while "" becomes '' without an N prefix. With
    ''' blnユニコード対応 set, "abc" becomes N'abc', whatever the database kind.
    ''' </summary>
    Friend Function SqlString(ByVal strValue As String, Optional ByVal blnユニコード対応 As Boolean = False) As String
        If strValue Is Nothing Then
            strValue = "NULL"
        Else
            strValue = Replace(strValue, "'", "''")
            strValue = "'" & strValue & "'"
            If blnユニコード対応 AndAlso strValue <> "''" Then
                strValue = "N" & strValue
            End If
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Nothing and "" both give NULL here. Quoting is delegated with False so that the N prefix is
    ''' added exactly once.
    ''' </summary>
    Friend Function SqlSpaceToNULL(ByVal strValue As String, Optional ByVal blnユニコード対応 As Boolean = False) As String
        Dim strResult As String = "NULL"
        If strValue <> "" Then
            strResult = SqlString(strValue, False)
            If blnユニコード対応 Then
                strResult = "N" & strResult
            End If
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Only DBNull.Value becomes ""; Nothing and every other value are returned unchanged.
    ''' </summary>
    Friend Function NullToSpace(ByVal var As Object) As Object
        Dim objResult As Object
        If IsDBNull(var) Then
            objResult = ""
        Else
            objResult = var
        End If
        Return objResult
    End Function

#End Region

End Class
