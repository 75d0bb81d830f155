' Sets up a multipurpose master-edit grid for association codes: the c_key column is capped at the
' configured code length and checked on input, and a new table starts with one zero-padded sample
' row.
Option Compare Text

Public Class マスタ登録_多目的_S_AB自治会

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnReuslt As Boolean = True
        Dim colName As String = DgvEdit.Columns(intCol).Name

        ' Only the key column is checked; every other column passes with True.
        If colName = "c_key" Then '自治会CD
            blnReuslt = IsInputValueXCode(intRow, intCol, strValue, AppGlobal.System.CodeLenAssociation)

        End If

        Return blnReuslt

    End Function

    Protected Overrides Sub InitializeSetting()

        'CD桁数
        CType(DgvEdit.Columns("c_key"), DataGridViewTextBoxColumn).MaxInputLength = AppGlobal.System.CodeLenAssociation

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        '初期行
        Dim datRow As DataRow = datTable.NewRow
        SetAddRowDefault(datRow)

        ' With a code length of 4 this gives "0001".
        datRow("c_key") = "1".PadLeft(AppGlobal.System.CodeLenAssociation, "0"c)
        datRow("c_data") = "○○自治会"
        datRow("c_ad") = "ﾏﾙﾏﾙｼﾞﾁｶｲ"

        datTable.Rows.Add(datRow)
    End Sub

End Class
