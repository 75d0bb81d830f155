''' <summary>
''' Fills a new facility-category table with fixed key and text rows, locks the key column, and
''' accepts grid edits only when a key passes the integer check.
''' </summary>
Public Class マスタ登録_多目的_S_16施設区分

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean = True
        ' Only c_key is validated, and any other column's value is accepted as entered.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            blnRet = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnRet
    End Function

    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"c_key"}
        ITEMLOCK_USE = True
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        ' Keys 6 to 8 match no case, so their text stays empty and the check below skips them;
        ' rows are created for 1 to 5 and 9.
        For i As Integer = 1 To 9
            Dim strKey As String = i.ToString()
            Dim strNaiyo As String = String.Empty

            Select Case i
                Case 1 : strNaiyo = "病院"
                Case 2 : strNaiyo = "老人ホーム"
                Case 3 : strNaiyo = "養護施設"
                Case 4 : strNaiyo = "監獄・代用牢獄"
                Case 5 : strNaiyo = "少年院"
                Case 9 : strNaiyo = "国外団体"
            End Select

            If Not String.IsNullOrEmpty(strNaiyo) Then
                Dim newRow As System.Data.DataRow = datTable.NewRow()
                ' Key and text are assigned after the row defaults, so they replace anything those
                ' defaults put in these columns.
                SetAddRowDefault(newRow)
                newRow("c_key") = strKey
                newRow("c_data") = strNaiyo
                datTable.Rows.Add(newRow)
            End If
        Next
    End Sub

End Class
