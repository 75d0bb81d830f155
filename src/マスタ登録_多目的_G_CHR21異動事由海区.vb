''' <summary>
''' Supplies the validation and setup for a grid-based master-entry form. The whole-form check runs
''' the base check, then rejects duplicates in the CodeI column and then in the DataI column,
''' stopping at the first failure. The per-cell check validates CodeS and DataI cells, and setup
''' locks the CodeI column.
''' </summary>
Public Class マスタ登録_多目的_G_CHR21異動事由海区

    Protected Overrides Function CheckInputData() As Boolean

        Dim Ret As Boolean = MyBase.CheckInputData()

        If Ret = True Then
            ' This runs only when the base check passed, and once Ret is False each later check is
            ' skipped.
            Ret = IsInputColumnsNoDuplicate("CodeI")
        End If

        If Ret = True Then
            Ret = IsInputColumnsNoDuplicate("DataI")
        End If

        CheckInputData = Ret

    End Function
    '------------------------------------------------------------------------------------------
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        ' Cells in columns other than CodeS and DataI keep this True and are accepted without a
        ' check.
        Dim Ret As Boolean = True

        If DgvEdit.Columns(intCol).Name.Equals("CodeS") = True Then
            Ret = IsInputValueXCode(intRow, intCol, strValue)
        End If
        If DgvEdit.Columns(intCol).Name.Equals("DataI") = True Then
            Ret = IsInputValueExist(intRow, intCol, strValue)
        End If

        CheckInputData = Ret

    End Function
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub InitializeSetting()

        LOCK_COLUMN = New String() {"CodeI"}
        ITEMLOCK_USE = True

    End Sub
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

    End Sub
    '------------------------------------------------------------------------------------------
End Class
