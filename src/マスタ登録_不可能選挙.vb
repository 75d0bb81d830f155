''' <summary>
''' Sets the grid to show counting items against elections, with checks passed through unchanged and
''' every cell enabled.
''' </summary>
Public Class マスタ登録_不可能選挙

    Protected Overrides Function ConvertChecks(ByRef bolToShow As Boolean, ByRef bolChecks(,) As Boolean) As Boolean(,)
        Return bolChecks
    End Function
    Protected Overrides Function GetDataShowItems() As CodeItemString()
        Return ItemCountings
    End Function
    Protected Overrides Function GetShowChecksEnabled() As Boolean(,)
        ' Rows are the show items and columns are the elections. For example, 3 items and 2
        ' elections give a 3-by-2 array, all True.
        Dim ChkDatabase(ShowItems.Count - 1, ItemElections.Count - 1) As Boolean
        For intIndexElection As Integer = 0 To ItemElections.Count - 1
            For intIndexCounting As Integer = 0 To ShowItems.Count - 1
                ChkDatabase(intIndexCounting, intIndexElection) = True
            Next
        Next
        Return ChkDatabase
    End Function

End Class
