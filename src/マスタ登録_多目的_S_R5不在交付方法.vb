''' <summary>
''' Sets up a master-data screen for absence delivery methods. It checks that edits to the c_key
''' column are integers and seeds the table with two default rows, keyed 0 and 1.
''' </summary>
Public Class マスタ登録_多目的_S_R5不在交付方法

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True     '返却用
        ' チェック対象が対象列である場合
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            ' Only c_key is validated; edits to any other column leave blnResult True and pass.
            blnResult = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnResult
    End Function

    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = {"c_key"}
        ITEMLOCK_USE = True
    End Sub


    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        ' Exactly two rows are built: key "0" gets 直接 and key "1" gets 郵送.
        For i As Integer = 0 To 1
            Dim drNewRow As DataRow
            drNewRow = datTable.NewRow
            ' Defaults are applied first so that the c_key and c_data assignments below override
            ' them.
            Call SetAddRowDefault(drNewRow)

            Dim strValue As String = i.ToString
            Dim strContent As String = String.Empty
            Select Case i
                Case 0
                    strContent = "直接"
                Case 1
                    strContent = "郵送"

            End Select

            drNewRow("c_key") = strValue
            drNewRow("c_data") = strContent

            datTable.Rows.Add(drNewRow)

        Next
    End Sub
End Class
