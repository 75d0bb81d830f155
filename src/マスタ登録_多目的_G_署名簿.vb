''' <summary>
''' 署名簿の無効事由 (汎用マスタ ID=SGJ00 署名人 / SGJ01 代筆者) の編集画面。
''' </summary>
''' <remarks>
''' It is shown through its My.Forms default instance with p_TTL and p_ID set by the caller, not
''' through the menu buttons, so the table settings the buttons would pass are made here.
''' </remarks>
Public Class マスタ登録_多目的_G_署名簿

    ''' <summary>項目名</summary>
    Public p_TTL As String
    ''' <summary>汎用マスタのID</summary>
    Public p_ID As String
    '------------------------------------------------------------------------------------------
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim Ret As Boolean = True

        ' 照合 0 is a valid signature and the reports take CodeI > 0 as the reasons, so codes start
        ' at 1.
        If DgvEdit.Columns(intCol).Name.Equals("CodeI") = True Then
            Ret = IsInputValueIntegerScope(intRow, intCol, strValue, 1, Byte.MaxValue)
        End If
        If DgvEdit.Columns(intCol).Name.Equals("DataS") = True Then
            Ret = IsInputValueExist(intRow, intCol, strValue)
        End If

        CheckInputData = Ret

    End Function
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub InitializeSetting()

        ' Runs on every load, so the default instance follows the p_ID set before each ShowDialog.
        Me.SqlMasterID = p_ID
        Me.SqlMasterName = "汎用マスタ"
        Me.SqlOrderField = "CodeI"
        SQL_WHERE = "[ID]='" & p_ID.Replace("'", "''") & "'"
        Me.ItemName = p_TTL

    End Sub
    '------------------------------------------------------------------------------------------
End Class
