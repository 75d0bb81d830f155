''' <summary>
''' Gives a five-row key/label master table its validation and defaults: edits to c_key are checked
''' with IsInputValueInteger, c_key is named in LOCK_COLUMN with ITEMLOCK_USE on, and a table is
''' seeded with keys 1 to 5 and their labels.
''' </summary>
Public Class マスタ登録_多目的_S_15選挙人属性

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnRet As Boolean

        blnRet = True

        Select Case True

            ' Only c_key is checked; any other column passes because blnRet stays True.
            Case DgvEdit.Columns(intCol).Name.Equals("c_key")

                blnRet = IsInputValueInteger(intRow, intCol, strValue, 1)

        End Select

        Return blnRet

    End Function

    Protected Overrides Sub InitializeSetting()

        LOCK_COLUMN = New String() {"c_key"}

        ITEMLOCK_USE = True

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        Dim i As Integer
        Dim datRow As DataRow

        Dim strKey As String
        Dim strData As String

        ' The counter is also the key, so i = 3 stores the string "3" with label 在宅.
        For i = 1 To 5

            datRow = datTable.NewRow()

            ' This runs first, so the c_key and c_data values set below replace anything it put
            ' there.
            SetAddRowDefault(datRow)

            strKey = i.ToString

            strData = String.Empty

            Select Case i
                Case 1
                    strData = "一般"
                Case 2
                    strData = "船員"
                Case 3
                    strData = "在宅"
                Case 4
                    strData = "在宅代理"
                Case 5
                    strData = "南極"
            End Select

            datRow("c_key") = strKey
            datRow("c_data") = strData

            Call datTable.Rows.Add(datRow)

        Next

    End Sub

End Class
