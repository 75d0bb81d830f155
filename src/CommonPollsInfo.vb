''' <summary>
''' 共通投票区の情報を管理するクラス
''' </summary>
Public Class CommonPollsInfo

    ''' <summary>
    ''' コード桁数（共通）
    ''' </summary>
    Public Const CODE_LENGTH_DEFAULT As Integer = 3

    ''' <summary>
    ''' コード（半角数字 3 桁）
    ''' </summary>
    Public Code As String = String.Empty
    ''' <summary>
    ''' 名称
    ''' </summary>
    Public Name As String = String.Empty
    ''' <summary>
    ''' 色
    ''' </summary>
    Public Color As Drawing.Color = Drawing.Color.Empty

    ''' <summary>
    ''' 含まれる投票区
    ''' </summary>
    ''' <value>ArrayList: PollsInfo</value>
    Public Polls As New ArrayList

    ''' <summary>
    ''' 含まれるすべての投票区についてコード順上位の連続した番号を含むか
    ''' </summary>
    ''' <remarks>未使用</remarks>
    Public HasAllPolls As Boolean = False


    ''' <summary>
    ''' IsCodeFormat accepts a code whose first letter, in upper case, is one of these two header
    ''' characters; the rest of the code is not checked for length or digits, so "a12" passes as
    ''' "A12" while "B12" fails.
    ''' </summary>
    Private Const CODE_FIX_HEADER_CHAR_1 As String = "A"
    Private Const CODE_FIX_HEADER_CHAR_2 As String = "S"
    ''' <summary>
    ''' This reserved code is compared case-insensitively, so "mss" also counts as the code for SE.
    ''' </summary>
    Private Const CODE_FIX_SE As String = "MSS"
    Private Const NAME_FIX_SE As String = "(選挙SE専用)"
    Public Shared ReadOnly Property NameForSE() As String
        Get
            Return NAME_FIX_SE
        End Get
    End Property
    Public Shared ReadOnly Property CodeForSE() As String
        Get
            Return CODE_FIX_SE
        End Get
    End Property

    ''' <summary>
    ''' コードの固定ヘッダー文字を返す
    ''' </summary>
    Public Shared Function GetCodeFixHeader() As String()
        Return New String() {CODE_FIX_HEADER_CHAR_1, CODE_FIX_HEADER_CHAR_2}
    End Function

    ''' <summary>
    ''' 共通投票区コード形式に適しているかを返す
    ''' </summary>
    ''' <param name="strCode"></param>
    Public Shared Function IsCodeFormat(ByRef strCode As String) As Boolean
        ' A null or empty code is never a valid format, and this guard also keeps the Substring
        ' call below from running on an empty string.
        If String.IsNullOrEmpty(strCode) Then
            Return False
        End If
        ' The reserved code is tested first because it starts with neither header character and
        ' would otherwise be rejected.
        Dim ret As Boolean = IsCodeForSE(strCode)
        If Not ret Then
            Dim strheader As String = strCode.ToUpper
            Dim headers As String() = GetCodeFixHeader()
            For i As Integer = 0 To headers.Length - 1
                ' Only a prefix as long as each header is compared; with one-character headers and
                ' a non-empty code, Substring stays in range.
                If headers(i).Equals(strheader.Substring(0, headers(i).Length)) Then
                    ret = True
                    Exit For
                End If
            Next
            headers = Nothing
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 選挙SE専用のコードなのか
    ''' </summary>
    ''' <param name="strCode"></param>
    Public Shared Function IsCodeForSE(ByRef strCode As String) As Boolean
        If String.IsNullOrEmpty(strCode) Then
            Return False
        End If
        ' The input is upper-cased before comparing, and strCode itself is left unchanged despite
        ' being ByRef.
        If CODE_FIX_SE.Equals(strCode.ToUpper) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
