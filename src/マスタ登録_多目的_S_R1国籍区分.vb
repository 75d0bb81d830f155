' Sets up a two-column key/data master table whose c_key column is locked and checked as an
' integer on input, with two fixed default rows.
Option Compare Text

Public Class マスタ登録_多目的_S_R1国籍区分

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean = True
        ' Only c_key is validated; input in any other column is accepted as True.
        If DgvEdit.Columns.Item(intCol).Name.Equals("c_key") = True Then
            blnRet = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnRet
    End Function

    Protected Overrides Sub InitializeSetting()
        Me.LOCK_COLUMN = {"c_key"}
        ITEMLOCK_USE = True
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        ' Builds two rows. The loop index becomes the key string, so "0" maps to 日本人 and "1" to
        ' 外国人.
        For i As Integer = 0 To 1
            Dim datRow As DataRow = datTable.NewRow
            ' Row defaults are applied before c_key and c_data are set, so these two values win
            ' over any default for those columns.
            Call SetAddRowDefault(datRow)
            Dim id As String = i.ToString
            Dim value As String = String.Empty
            Select Case i
                Case 0
                    value = "日本人"
                Case 1
                    value = "外国人"
            End Select
            datRow("c_key") = id
            datRow("c_data") = value
            datTable.Rows.Add(datRow)
        Next
    End Sub

End Class
