''' <summary>
''' Builds and validates a master-registration grid whose rows come from the ChangeCodeKind00 enum.
''' SetTableDefault adds one row per nonzero enum value, holding the value, its two-digit text, a
''' mapped DataI number and the member name. InitializeSetting sets CodeI in LOCK_COLUMN and turns
''' ITEMLOCK_USE on. Whole-grid checks reject duplicate CodeI or DataI values, and per-cell checks
''' test CodeS and DataI.
''' </summary>
Public Class マスタ登録_多目的_G_CHR00異動事由住基
    Protected Overrides Function CheckInputData() As Boolean

        ' The base checks run first, and each later check runs only if every earlier one passed,
        ' so the first failure ends the chain.
        Dim bln As Boolean = MyBase.CheckInputData

        If bln Then bln = Me.IsInputColumnsNoDuplicate("CodeI")
        If bln Then bln = Me.IsInputColumnsNoDuplicate("DataI")

        Return bln

    End Function

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        '固有チェック


        Dim bln As Boolean
        bln = True


        ' Only CodeS and DataI get extra checks; a cell in any other column passes.
        If Me.DgvEdit.Columns(intCol).Name.Equals("CodeS") Then
            bln = Me.IsInputValueXCode(intRow, intCol, strValue)
        End If

        If Me.DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            bln = Me.IsInputValueExist(intRow, intCol, strValue)
        End If

        Return bln

    End Function


    Protected Overrides Sub InitializeSetting()
        Me.LOCK_COLUMN = {"CodeI"}
        Me.ITEMLOCK_USE = True
    End Sub
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)


        Dim intValue As Integer
        Dim strName As String
        Dim intData As Integer

        Dim datRow As DataRow

        For Each i In [Enum].GetValues(GetType(ChangeCodeKind00))

            intValue = CInt(i)

            If intValue <> 0 Then '未設定は登録除外

                datRow = datTable.NewRow
                Me.SetAddRowDefault(datRow)

                ' Enum values with no case below keep Integer.MinValue as their DataI.
                intData = Integer.MinValue
                strName = [Enum].GetName(GetType(ChangeCodeKind00), intValue)

                ' For example, value 14 maps to DataI 10 and value 41 maps to 2.
                Select Case intValue
                    Case 11
                        intData = 11
                    Case 12
                        intData = 12
                    Case 13
                        intData = 13
                    Case 14
                        intData = 10

                    Case 41
                        intData = 2
                    Case 42
                        intData = 3
                    Case 43
                        intData = 4

                    Case 51
                        intData = 8
                    Case 52
                        intData = 7
                End Select

                datRow("CodeI") = intValue
                ' The value is zero-padded to two digits, so 5 becomes "05", while 100 stays
                ' "100".
                datRow("CodeS") = intValue.ToString.PadLeft(2, "0"c)
                datRow("DataI") = intData
                datRow("DataS") = strName

                datTable.Rows.Add(datRow)

            End If

        Next

    End Sub

End Class
