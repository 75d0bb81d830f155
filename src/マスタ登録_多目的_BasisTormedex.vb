' Requires each c_key to be unique across the grid's rows. Fills each newly added row with this
' master's ID, a c_skey of "0" and nulls in every other column, so c_key is the value the user
' must enter before the uniqueness check.
Option Compare Text

Partial Public Class マスタ登録_多目的_BasisTormedex

    ''' <summary>
    ''' 入力値のエラーチェックを行う
    ''' </summary>
    ''' <returns>True:エラー無し、False:エラー有り</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean

        Return IsInputColumnsNoDuplicate("c_key")

    End Function

    ''' <summary>
    ''' 新規行にデフォルト値を設定する
    ''' </summary>
    ''' <param name="datRow">新規行</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetAddRowDefault(ByRef datRow As DataRow)

        datRow("c_id") = Me.MasterID
        datRow("c_key") = System.DBNull.Value
        datRow("c_skey") = "0"
        datRow("c_data") = System.DBNull.Value
        datRow("c_wk") = System.DBNull.Value
        datRow("c_ad") = System.DBNull.Value
        datRow("c_seki") = System.DBNull.Value
        datRow("c_scd") = System.DBNull.Value
        datRow("c_ad1") = System.DBNull.Value
        datRow("c_ad2") = System.DBNull.Value

    End Sub

End Class
