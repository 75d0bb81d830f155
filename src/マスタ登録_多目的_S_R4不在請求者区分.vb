''' <summary>
''' Defines the grid's editing rules for a key/label master table. Only c_key values are checked, as
''' integers. The c_key column is locked. A new table is seeded with three fixed rows.
''' </summary>
Public Class マスタ登録_多目的_S_R4不在請求者区分
    ''' ===============================================================================
    ''' <summary>入力チェック</summary>
    ''' ===============================================================================
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean = True

        ' Cells in any other column skip the check and are accepted as entered.
        If Me.DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            blnRet = Me.IsInputValueInteger(intRow, intCol, strValue, 1)
        End If

        Return blnRet
    End Function
    Protected Overrides Sub InitializeSetting()
        Me.LOCK_COLUMN = New String() {"c_key"}
        Me.ITEMLOCK_USE = True
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        Dim intRow As Integer = 0
        ' Runs for 0, 1 and 2, so exactly three rows are added; the counter is also the key, so
        ' row 1 gets key "1" and "不在者投票管理者".
        Do While intRow <= 2
            Dim datRow As DataRow = datTable.NewRow

            ' Defaults are applied first, so the key and label set below overwrite any values it
            ' gives them.
            Me.SetAddRowDefault(datRow)

            Dim Key As String = intRow.ToString
            Dim Value As String = String.Empty
            Select Case intRow
                Case 0 : Value = "本人"
                Case 1 : Value = "不在者投票管理者"
                Case 2 : Value = "代理人"
            End Select

            datRow.Item("c_key") = Key
            datRow.Item("c_data") = Value

            datTable.Rows.Add(datRow)
            intRow += 1
        Loop
    End Sub

End Class
