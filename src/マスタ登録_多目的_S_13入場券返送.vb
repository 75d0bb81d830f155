''' <summary>
''' Seeds the six return-reason rows (keys 0 to 5) for a master editing form it inherits from,
''' checks that c_key input is an integer, and sets up locking on c_key with the value "0".
''' </summary>
Public Class マスタ登録_多目的_S_13入場券返送
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim ret As Boolean = True

        ' Only the c_key column is checked; any other column is accepted with ret left True.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            ret = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If

        Return ret
    End Function
    Protected Overrides Sub InitializeSetting()
        ' These two arrays pair by index: column c_key with value "0", which is the 未送付 row seeded
        ' below.
        LOCK_CELL_COLUMN = New String() {"c_key"}
        LOCK_CELL_VALUE = New String() {"0"}
        ITEMLOCK_USE = True
    End Sub
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        For i As Integer = 0 To 5

            Dim addRow As DataRow = datTable.NewRow()
            SetAddRowDefault(addRow)

            ' The key is the loop index as text, so i = 3 gives key "3" with 本人棄権返送; keys and
            ' labels stay paired only while the Select cases cover exactly 0 to 5.
            Dim strKey As String = i.ToString()
            Dim strData As String = String.Empty
            Select Case i
                Case 0
                    strData = "未送付"
                Case 1
                    strData = "宛先不明"
                Case 2
                    strData = "未着"
                Case 3
                    strData = "本人棄権返送"
                Case 4
                    strData = "転出先住所不明"
                Case 5
                    strData = "本人紛失"
            End Select

            addRow.Item("c_key") = strKey
            addRow.Item("c_data") = strData
            datTable.Rows.Add(addRow)
        Next

    End Sub
End Class
