' Supplies the hooks for a master-registration screen whose table maps integer keys to fixed text
' values. CheckInputData validates only the c_key column, InitializeSetting names c_key as the
' lock column, and SetTableDefault fills an empty table with three starter rows.
Option Compare Text
Public Class マスタ登録_多目的_S_R6不在受理方法

    ''' <summary>
    ''' 入力チェック用オーバーライド関数
    ''' </summary>
    ''' <param name="intRow">例外発生時の行番号を返却します</param>
    ''' <param name="intCol">例外発生時の列番号を返却します</param>
    ''' <param name="strValue">例外発生時の値を返却します</param>
    ''' <returns>true成功/false失敗</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim bln As Boolean = True

        ' Only the c_key column is checked; edits in any other column leave bln True and pass.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            bln = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return bln
    End Function

    ''' <summary>
    ''' 初期処理用オーバーライド関数
    ''' ITEMLOCK_USE,LOCK_COLUMNは必ず設定してください
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"c_key"}
        ITEMLOCK_USE = True
    End Sub

    ''' <summary>
    ''' 空テーブルに初期値をセット
    ''' </summary>
    ''' <param name="datTable">Table参照渡し</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        For i As Integer = 0 To 2
            Dim result As DataRow

            result = datTable.NewRow
            ' Defaults are applied first, so the c_key and c_data assignments below overwrite
            ' whatever defaults set for those two columns.
            SetAddRowDefault(result)

            Dim strKey As String = i.ToString
            Dim strData As String = String.Empty
            ' For example, i = 1 gives key "1" with 郵送; the loop never leaves strData empty.
            Select Case i
                Case 0
                    strData = "直接"
                Case 1
                    strData = "郵送"
                Case 2
                    strData = "ファクシミリ"
            End Select
            result("c_key") = strKey
            result("c_data") = strData

            ' Rows are added in key order 0, 1, 2.
            datTable.Rows.Add(result)
        Next

    End Sub

End Class
