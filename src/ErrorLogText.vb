Option Compare Text

''' <summary>
''' One entry of the error log file written by MessageDialogError. ToLogText gives the whole
''' entry as text; items that were not set are left out, and the entry ends with a separator
''' line so that entries can be told apart in the file.
''' </summary>
Public Class ErrorLogText

    Private Const LOG_TRACE_PAUSE As String = "----------"

    ''' <summary>発生日時</summary>
    Public Property OccurTime As String
    ''' <summary>操作ユーザーID</summary>
    Public Property OperateID As String
    ''' <summary>エラー分類</summary>
    Public Property ErrorKind As String
    ''' <summary>ダイアログタイトル</summary>
    Public Property MessageTitle As String
    ''' <summary>表示メッセージ</summary>
    Public Property MessageText As String
    ''' <summary>エラー出力元</summary>
    Public Property MessageSource As String
    ''' <summary>例外メッセージ</summary>
    Public Property ExMessage As String
    ''' <summary>例外スタックトレース</summary>
    Public Property ExStackTrace As String
    ''' <summary>実行中だったSQL</summary>
    Public Property SqlCmdText As String
    ''' <summary>SQLパラメータ名(SqlCmdParameterValueと同じ添字)</summary>
    Public SqlCmdParameterName() As String
    ''' <summary>SQLパラメータ値</summary>
    Public SqlCmdParameterValue() As String

    ''' <summary>ログファイルに書き込む文字列を作成します。</summary>
    Public Function ToLogText() As String
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine(OccurTime & vbTab & OperateID & vbTab & ErrorKind)
        appendItem(sb, "タイトル", MessageTitle)
        appendItem(sb, "メッセージ", MessageText)
        appendItem(sb, "出力元", MessageSource)
        appendItem(sb, "例外", ExMessage)
        appendItem(sb, "スタックトレース", ExStackTrace)
        appendItem(sb, "SQL", SqlCmdText)
        If SqlCmdParameterName IsNot Nothing Then
            For i As Integer = 0 To SqlCmdParameterName.Length - 1
                Dim strValue As String = Nothing
                If SqlCmdParameterValue IsNot Nothing AndAlso i < SqlCmdParameterValue.Length Then strValue = SqlCmdParameterValue(i)
                sb.AppendLine("パラメータ" & vbTab & SqlCmdParameterName(i) & "=" & strValue)
            Next
        End If
        sb.Append(LOG_TRACE_PAUSE)

        Return sb.ToString()
    End Function

    Private Sub appendItem(ByVal sb As System.Text.StringBuilder, ByVal strName As String, ByVal strValue As String)
        If String.IsNullOrEmpty(strValue) Then Return
        sb.AppendLine(strName & vbTab & strValue)
    End Sub

End Class
