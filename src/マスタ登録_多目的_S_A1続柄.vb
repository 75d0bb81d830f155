' Configures a master-data grid of code, host code and name rows, driven by hooks the base class
' calls. Input limits, checks and default keys all use the same two configured lengths. A fresh
' table is seeded with one row built on the cleared new-row defaults.
Option Compare Text

Public Class マスタ登録_多目的_S_A1続柄

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        '前処理
        Dim myResult As Boolean = True  '返値
        Dim intHostLength As Integer

        '列別にチェック
        Dim strColName As String = Me.DgvEdit.Columns(intCol).Name
        ' Columns other than c_key and c_skey, such as c_data, are not checked and return True.
        Select Case strColName
            Case "c_key"    '続柄コード
                myResult = Me.IsInputValueXCode(intRow, intCol, strValue, AppGlobal.System.RelationSystemCode)

            Case "c_skey"    'ホストコード
                intHostLength = AppGlobal.System.RelationHostCode
                myResult = Me.IsInputValueExist(intRow, intCol, strValue, intHostLength, intHostLength)

        End Select

        '処理終了
        Return myResult

    End Function

    Protected Overrides Sub InitializeSetting()

        ' Caps typing at the lengths that the checks and padding also use.
        CType(Me.DgvEdit.Columns("c_key"), DataGridViewTextBoxColumn).MaxInputLength = AppGlobal.System.RelationSystemCode
        CType(Me.DgvEdit.Columns("c_skey"), DataGridViewTextBoxColumn).MaxInputLength = AppGlobal.System.RelationHostCode

    End Sub

    Protected Overrides Sub SetAddRowDefault(ByRef datRow As System.Data.DataRow)

        MyBase.SetAddRowDefault(datRow)
        ' Runs after the base defaults so the key, host code and name start empty.
        datRow("c_key") = DBNull.Value
        datRow("c_skey") = DBNull.Value
        datRow("c_data") = DBNull.Value

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)

        Dim datRow As DataRow = datTable.NewRow
        ' Reuses the new-row defaults, then overwrites all three fields.
        SetAddRowDefault(datRow)
        ' If the lengths were 3 and 2, the seeded row would get "000" and "01".
        datRow("c_key") = "0".PadLeft(AppGlobal.System.RelationSystemCode, "0"c)
        datRow("c_skey") = "1".PadLeft(AppGlobal.System.RelationHostCode, "0"c)    'ゼロパディング
        datRow("c_data") = "世帯主"

        datTable.Rows.Add(datRow)

    End Sub

End Class
