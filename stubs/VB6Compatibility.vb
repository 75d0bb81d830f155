' Stands in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 upgrade support library of the .NET
' Framework), which Mono does not ship. Only the members the program calls are here: Support.Format,
' GetItemString, GetItemData, SetItemData and TwipsToPixelsX, written as `VB6.X` or
' `Compatibility.VB6.Support.X`. They behave like the originals: Format reads the style with VB6's
' meaning of the date letters (hh = 24-hour hour, mm = month unless it stands next to an hour or a
' second, nn = minute), and item data lives in a ListBoxItem that replaces the plain item.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ' A list item carrying VB6's ItemData; it shows its text.
    Public Class ListBoxItem
        Public ItemString As String
        Public ItemData As Integer

        Public Sub New(ByVal ItemString As String, ByVal ItemData As Integer)
            Me.ItemString = ItemString
            Me.ItemData = ItemData
        End Sub

        Public Overrides Function ToString() As String
            Return ItemString
        End Function
    End Class

    Public Module Support

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If TypeOf Expression Is String Then
                If IsNumeric(Expression) Then
                    Expression = CDbl(Expression)
                ElseIf IsDate(Expression) Then
                    Expression = CDate(Expression)
                Else
                    Return CStr(Expression)
                End If
            End If
            If TypeOf Expression Is Date AndAlso Style <> "" Then
                Return CDate(Expression).ToString(ToNetDateStyle(Style))
            End If
            Return Strings.Format(Expression, Style)
        End Function

        ' Rewrites a VB6 user-defined date/time style (no AM/PM) as a .NET custom format.
        Private Function ToNetDateStyle(ByVal Style As String) As String
            Dim result As New System.Text.StringBuilder()
            Dim lastWasHour As Boolean = False
            Dim i As Integer = 0
            While i < Style.Length
                Dim c As Char = Style(i)
                Dim n As Integer = 1
                If Char.IsLetter(c) Then
                    While i + n < Style.Length AndAlso Char.ToLower(Style(i + n)) = Char.ToLower(c)
                        n += 1
                    End While
                End If
                Select Case Char.ToLower(c)
                    Case "h"c
                        result.Append("H"c, Math.Min(n, 2))
                        lastWasHour = True
                    Case "n"c
                        result.Append("m"c, Math.Min(n, 2))
                        lastWasHour = False
                    Case "m"c
                        Dim nextIsSecond As Boolean = Style.Substring(i + n).TrimStart(":"c, " "c).StartsWith("s", StringComparison.OrdinalIgnoreCase)
                        If n <= 2 AndAlso (lastWasHour OrElse nextIsSecond) Then
                            result.Append("m"c, n)
                        Else
                            result.Append("M"c, Math.Min(n, 4))
                        End If
                        lastWasHour = False
                    Case "s"c
                        result.Append("s"c, Math.Min(n, 2))
                        lastWasHour = False
                    Case "d"c, "y"c
                        result.Append(Char.ToLower(c), Math.Min(n, 4))
                        lastWasHour = False
                    Case "/"c, ":"c
                        result.Append(c)
                    Case Else
                        ' Everything else is literal text in VB6.
                        For k As Integer = 0 To n - 1
                            result.Append("\"c).Append(Style(i + k))
                        Next
                End Select
                i += n
            End While
            Return result.ToString()
        End Function

        Public Function GetItemString(ByVal LB As ListBox, ByVal Index As Integer) As String
            Return LB.GetItemText(LB.Items(Index))
        End Function

        Public Function GetItemString(ByVal CB As ComboBox, ByVal Index As Integer) As String
            Return CB.GetItemText(CB.Items(Index))
        End Function

        Public Function GetItemData(ByVal CB As ComboBox, ByVal Index As Integer) As Integer
            Dim item As ListBoxItem = TryCast(CB.Items(Index), ListBoxItem)
            Return If(item Is Nothing, 0, item.ItemData)
        End Function

        Public Sub SetItemData(ByVal CB As ComboBox, ByVal Index As Integer, ByVal ItemData As Integer)
            Dim item As ListBoxItem = TryCast(CB.Items(Index), ListBoxItem)
            If item Is Nothing Then
                CB.Items(Index) = New ListBoxItem(CB.GetItemText(CB.Items(Index)), ItemData)
            Else
                item.ItemData = ItemData
            End If
        End Sub

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return X * g.DpiX / 1440
            End Using
        End Function

    End Module

End Namespace
