' Sets up a key/data list grid: on input, only the c_key column is checked as an integer, c_key is
' listed as a locked column with item locking on, and a new table is seeded with three fixed rows
' keyed 1 to 3.
Option Compare Text

Public Class マスタ登録_多目的_S_03投票方法

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnRet As Boolean = True

        ' Only c_key cells are validated; edits to any other column, such as c_data, return True
        ' unchecked.
        If Me.DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            blnRet = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If

        Return blnRet

    End Function

    Protected Overrides Sub InitializeSetting()
        Me.LOCK_COLUMN = {"c_key"}
        Me.ITEMLOCK_USE = True

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        For i As Integer = 1 To 3
            Dim dr As DataRow = datTable.NewRow
            ' Defaults are applied before c_key and c_data are set, so these two assignments win
            ' over any defaults for them; keys are stored as text, so pass 2 gives "2" with 点字票.
            SetAddRowDefault(dr)
            Dim intKey As String = i.ToString
            Dim strData As String = String.Empty
            Select Case i
                Case 1
                    strData = "一般票"
                Case 2
                    strData = "点字票"
                Case 3
                    strData = "代理票"
            End Select
            '初期データ
            dr.Item("c_key") = intKey
            dr.Item("c_data") = strData
            datTable.Rows.Add(dr)
        Next
    End Sub
End Class
