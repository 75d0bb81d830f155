' Checks the general-purpose master's grid for duplicate codes, building the key only from the
' code columns that are shown. Each new row gets this master's ID, with every other column set to
' null.
Option Compare Text

Partial Public Class マスタ登録_多目的_Basis汎用マスタ

    Inherits Mirenia.マスタ登録_多目的_Basis

    ''' <summary>
    ''' 入力値のエラーチェックを行う
    ''' </summary>
    ''' <returns>True:エラー無し、False:エラー有り</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean

        ' A hidden code column is left out of the key. With CodeI hidden, only CodeS must be
        ' unique. With both shown, the pair forms the key, so rows 1/"A" and 1/"B" both pass.
        If (Me.IsColumnVisible("CodeI") = False) Then
            Return Me.IsInputColumnsNoDuplicate("CodeS")
        ElseIf (Me.IsColumnVisible("CodeS") = False) Then
            Return Me.IsInputColumnsNoDuplicate("CodeI")
        Else
            Return Me.IsInputColumnsNoDuplicate("CodeI", "CodeS")
        End If

    End Function


    ''' <summary>
    ''' 新規行にデフォルト値を設定する
    ''' </summary>
    ''' <param name="datRow">新規行</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetAddRowDefault(ByRef datRow As DataRow)

        datRow("ID") = Me.MasterID
        datRow("設定端末") = System.DBNull.Value
        datRow("CodeI") = System.DBNull.Value
        datRow("CodeS") = System.DBNull.Value
        datRow("DataI") = System.DBNull.Value
        datRow("DataS") = System.DBNull.Value
        datRow("DataD") = System.DBNull.Value
        datRow("UpdateTime") = System.DBNull.Value
        datRow("UpdateUser") = System.DBNull.Value

    End Sub
End Class
