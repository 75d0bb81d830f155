' Validates and edits a grid of numbered time-of-day rows, each with an integer code and a time.
' The whole-table check runs the base check and the duplicate-time check first. It then sorts the
' rows by code and requires codes to step by exactly one and times to rise in the same order,
' stopping at the first bad pair. Single-cell edits are checked only in the time column, and a new
' table starts with six rows.
Option Compare Text
Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic
Public Class マスタ登録_多目的_G_TIM20速報集計時刻当日

    Protected Overrides Function CheckInputData() As Boolean
        CheckInputData = MyBase.CheckInputData
        If CheckInputData Then
            CheckInputData = IsInputColumnsNoDuplicate("DataD")
        End If
        If CheckInputData Then
            Dim lst As New ArrayList()
            For i As Integer = 0 To DgvEdit.RowCount - 1
                lst.Add(New InputValue( _
                    AppGlobal.Format.ParseInteger(DirectCast(DgvEdit("CodeI", i).Value, String)), _
                    AppGlobal.Format.ParseDate(DirectCast(DgvEdit("DataD", i).Value, String)), _
                    i))
            Next
            ' Sorting by code means gaps and duplicates show up between neighbours; codes 1, 2, 4
            ' fail at 4 minus 2 = 2, and two rows coded 3 fail at 0.
            lst.Sort(New InputValue())
            ' Starts at the second item, so with zero or one row no pair is compared and the
            ' earlier result stands.
            For i As Integer = 1 To lst.Count - 1
                Dim objPrevValue As InputValue = CType(lst(i - 1), InputValue)
                Dim objNowValue As InputValue = CType(lst(i), InputValue)
                CheckInputData = (objNowValue.CodeI - objPrevValue.CodeI) = 1
                If Not CheckInputData Then
                    ShowInformationBox(Me, DgvEdit.Columns("CodeI").HeaderText & "は連番で設定してください。")
                End If
                If CheckInputData Then
                    ' The comparison is strict, so equal times on consecutive codes fail here.
                    CheckInputData = objPrevValue.DataD < objNowValue.DataD
                    If Not CheckInputData Then
                        ShowInformationBox(Me, DgvEdit.Columns("DataD").HeaderText & "は" & DgvEdit.Columns("CodeI").HeaderText & "と同じ順番で設定してください。")
                    End If
                End If
                If Not CheckInputData Then
                    ' RowIndex maps the sorted item back to its grid position, so the cursor lands
                    ' on the later row of the failing pair.
                    DgvEdit.CurrentCell = DgvEdit("CodeI", objNowValue.RowIndex)
                    Exit For
                End If
            Next
            lst.Clear()
            lst = Nothing
        End If
    End Function

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        CheckInputData = True
        If DgvEdit.Columns(intCol).Name.Equals("DataD") Then
            CheckInputData = IsInputValueTime(intRow, intCol, strValue)
        End If
    End Function

    Protected Overrides Function GetViewDateText(ByRef objValue As Object) As String
        ' A database null shows as blank instead of reaching the cast to Date.
        If IsDBNull(objValue) Then
            Return String.Empty
        End If
        Return DirectCast(objValue, Date).ToString("HH:mm", AppGlobal.Format.FormatGG)
    End Function
    Protected Overrides Sub InitializeSetting()
        ADD_ROW_VOTED_ENABLED = True
        DELETE_ROW_VOTED_ENABLED = True
        ALL_ROW_DELETE_SAVE = True
    End Sub
    ''' <summary>
    ''' デフォルト値を設定します
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        For i As Integer = 1 To 6
            Dim datRow As DataRow = datTable.NewRow
            SetAddRowDefault(datRow)
            datRow("CodeI") = i
            ' Hours step by two from 9, so codes 1 to 6 get 09:00 through 19:00, which already
            ' passes the sequence and order check.
            datRow("DataD") = #12:00:00 AM#.AddHours(9 + (i - 1) * 2)
            datTable.Rows.Add(datRow)
        Next
    End Sub

    ''' <summary>
    ''' Holds one row's parsed code, time and grid index, and also acts as the comparer that orders
    ''' these by code alone.
    ''' </summary>
    Private Class InputValue
        Implements IComparer
        Public CodeI As Integer = Integer.MinValue
        Public DataD As DateTime = Date.MinValue
        Public RowIndex As Integer = Integer.MinValue
        Public Sub New()
        End Sub
        Public Sub New(ByRef intCode As Integer, ByRef datData As DateTime, ByRef intRowIndex As Integer)
            Me.CodeI = intCode
            Me.DataD = datData
            Me.RowIndex = intRowIndex
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If TypeOf (x) Is InputValue And TypeOf (y) Is InputValue Then
                Dim xtmp As InputValue = CType(x, InputValue)
                Dim ytmp As InputValue = CType(y, InputValue)
                ' A code difference puts smaller codes first; rows with equal codes have no fixed
                ' order.
                Return xtmp.CodeI - ytmp.CodeI
            Else
                Dim objTmp As New CaseInsensitiveComparer
                Return objTmp.Compare(y, x)
            End If
        End Function
    End Class
End Class
