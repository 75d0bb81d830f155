' Gives this master-registration screen its default rows and input check: SetTableDefault seeds
' two rows with keys "0" and "1" and fixed reason texts, and CheckInputData checks only the c_key
' column.
Imports System.Data.OleDb

Public Class マスタ登録_多目的_S_R3拒否理由

#Region " 初期値設定 "

    ''' <summary>
    ''' テーブルのデフォルト値を設定
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        ' The loop index is also the key, so index 0 becomes key "0" with the first text.
        For index As Integer = 0 To 1
            Dim NewRow = datTable.NewRow
            ' The key and text are set after this call, so they override any defaults it assigns.
            SetAddRowDefault(NewRow)
            Dim NewCode As String = index.ToString
            Dim NewText As String = String.Empty
            Select Case index
                Case 0
                    NewText = "本人と認められない"
                Case 1
                    NewText = "挙動不審"
            End Select
            NewRow("c_key") = NewCode
            NewRow("c_data") = NewText
            datTable.Rows.Add(NewRow)
        Next
    End Sub

    Protected Overrides Sub InitializeSetting()
    End Sub

    ''' <summary>
    ''' 入力値をチェックする
    ''' </summary>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True
        ' Columns other than c_key always pass this check.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") = True Then
            blnResult = Me.IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnResult
    End Function


#End Region

End Class
