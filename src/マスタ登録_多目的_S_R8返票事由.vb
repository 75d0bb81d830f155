Public Class マスタ登録_多目的_S_R8返票事由

#Region " 初期値設定 "

    ''' <summary>
    ''' テーブルのデフォルト値を設定
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        ' Code "0" is the one row Login renames from 棄権返送 to 棄権, so only that row is seeded.
        Dim NewRow = datTable.NewRow
        SetAddRowDefault(NewRow)
        NewRow("c_key") = "0"
        NewRow("c_data") = "棄権"
        datTable.Rows.Add(NewRow)
    End Sub

    Protected Overrides Sub InitializeSetting()
    End Sub

    ''' <summary>
    ''' 入力値をチェックする
    ''' </summary>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True
        If DgvEdit.Columns(intCol).Name.Equals("c_key") = True Then
            blnResult = Me.IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnResult
    End Function


#End Region

End Class
