' Orders ListViewItems by the text of one subitem column, for use as a ListView sorter. Setting
' Column to the column already in use flips the direction, while a different column restarts
' ascending. Each comparison uses string, integer or date rules, taken from the per-column mode
' array when it covers the column. The result is negated for descending order.
Imports System
Imports System.Collections
Imports System.Windows.Forms

Public Class ListViewItemComparer
    Implements IComparer

    Public Enum ComparerMode
        [String]
        [Integer]
        DateTime
    End Enum

    Private _column As Integer
    Private _order As SortOrder
    Private _mode As ComparerMode


    ''' <summary>
    ''' Optional mode for each column index; when it is set and long enough to cover the column, it
    ''' overrides Mode during Compare.
    ''' </summary>
    Private _columnModes() As ComparerMode

    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            ' Setting the same column again toggles direction: column 2 ascending, set to 2 again,
            ' becomes descending, while setting 3 restarts at ascending. An order of None stays
            ' None.
            If _column = value Then
                If _order = SortOrder.Ascending Then
                    _order = SortOrder.Descending
                ElseIf _order = SortOrder.Descending Then
                    _order = SortOrder.Ascending
                End If
            Else
                _order = SortOrder.Ascending
            End If
            _column = value
        End Set
    End Property
    Public Property Order() As SortOrder
        Get
            Return _order
        End Get
        Set(ByVal value As SortOrder)
            _order = value
        End Set
    End Property

    Public Property Mode() As ComparerMode
        Get
            Return _mode
        End Get
        Set(ByVal value As ComparerMode)
            _mode = value
        End Set
    End Property

    Public WriteOnly Property ColumnModes() As ComparerMode()
        Set(ByVal value As ComparerMode())
            _columnModes = value
        End Set
    End Property

    Public Sub New(ByVal col As Integer, ByVal ord As SortOrder, ByVal cmod As ComparerMode)

        _column = col
        _order = ord
        _mode = cmod

    End Sub

    Public Sub New()

        _column = 0
        _order = SortOrder.Ascending
        _mode = ComparerMode.String

    End Sub


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        ' With no order, every pair reports equal and no column text is read.
        If _order = SortOrder.None Then
            Return 0
        End If

        Dim compareResult As Integer = 0
        Dim listviewX As Windows.Forms.ListViewItem
        Dim listviewY As Windows.Forms.ListViewItem


        ' CType throws InvalidCastException if either argument is not a ListViewItem.
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)

        ' The looked-up mode is written into _mode, so Mode afterwards reports the mode of the
        ' last column compared. Columns past the array's end keep the current Mode.
        If _columnModes IsNot Nothing AndAlso _columnModes.Length > _column Then
            _mode = _columnModes(_column)
        End If

        Dim cX As String = listviewX.SubItems(_column).Text
        Dim cY As String = listviewY.SubItems(_column).Text


        Select Case _mode

            Case ComparerMode.String

                ' Uses culture-sensitive, case-sensitive text order.
                compareResult = String.Compare(listviewX.SubItems(_column).Text, listviewY.SubItems(_column).Text)

            Case ComparerMode.Integer

                Dim intX As Integer
                Dim intY As Integer

                ' Integers sort before non-integer text; non-integer text sorts shorter first,
                ' then plain text order; "9" precedes "10a".
                Dim isIntX As Boolean = Integer.TryParse(cX, intX)
                Dim isIntY As Boolean = Integer.TryParse(cY, intY)
                If isIntX AndAlso isIntY Then
                    compareResult = intX.CompareTo(intY)
                ElseIf isIntX Then
                    compareResult = -1
                ElseIf isIntY Then
                    compareResult = 1
                Else
                    ' When both cells are non-numeric, length alone decides: "ab" against "abc"
                    ' gives -1. Only equal lengths fall through to the text comparison.
                    compareResult = compareLength(cX, cY)

                    If (compareLength(cX, cY) = 0) Then
                        compareResult = String.Compare(cX, cY)
                    End If
                End If

            Case ComparerMode.DateTime

                ' Each cell must parse under the current culture; otherwise DateTime.Parse raises
                ' FormatException, which escapes out of the sort.
                compareResult = System.DateTime.Compare(DateTime.Parse(listviewX.SubItems(_column).Text), _
                DateTime.Parse(listviewY.SubItems(_column).Text))

        End Select


        ' Direction is applied once, after the mode-specific comparison, so every mode reverses
        ' the same way.
        If _order = SortOrder.Descending Then
            compareResult = -compareResult
        End If


        Return compareResult

    End Function

    ''' <summary>
    ''' Returns -1, 0 or 1 by length only, ignoring the characters themselves.
    ''' </summary>
    Private Function compareLength(ByVal s1 As String, ByVal s2 As String) As Integer
        If (s1.Length > s2.Length) Then
            Return 1
        ElseIf (s1.Length < s2.Length) Then
            Return -1
        End If
        Return 0
    End Function
End Class
