''' <summary>
''' まるめん専用：端末番号・紐づく一般区番号・既設定済み開票区CD候補
''' </summary>
Public Class TerminalInfo
    ''' <summary>
    ''' Ward and Counting are untyped ArrayLists; this class fixes no element type.
    ''' </summary>
    Public Name As String = String.Empty
    Public Ward As New ArrayList
    Public Counting As New ArrayList
End Class
