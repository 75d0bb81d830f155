' Builds the default contents of a master table of list kinds and checks edits to it: the base
' screen calls these hooks, the c_key column must hold an integer, and the default table gets one
' row per list kind code with its display name.
Option Compare Text

Public Class マスタ登録_多目的_S_25名簿区分

    ' The codes of the global ElectionListKind under the names this screen was written with.
    Private Enum ElectionListKind
        KIHON = 0
        NOUKAI = 1
        KAIKU = 2
        ZAISAN = 3
        TOKAI = 4
        ''' <summary>
        ''' The codes run 0 to 4 and then jump to 9, so the keys written to the table are not
        ''' contiguous.
        ''' </summary>
        KOKUMIN = 9
    End Enum

    ' 入力データがマスタの規定を満たしているかを確認する（継承先側に記述）
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim flg As Boolean = True

        ' 検査
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            ' Only c_key is checked, and every other column is accepted as entered.
            flg = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If

        Return flg
    End Function

    ' 明細画面の初期設定を実施（継承先側に記述）
    Protected Overrides Sub InitializeSetting()

        ' logic settings
        LOCK_COLUMN = {"c_key"}
        ITEMLOCK_USE = True

    End Sub

    ' マスタのデフォルト作成（継承先側に記述）
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)

        ' ENUM のメンバーを全て取得する
        Dim enumType = GetType(ElectionListKind)
        Dim key As Integer
        Dim str As String

        ' Rows are added in ascending code order (0, 1, 2, 3, 4, 9), with each value taken as an
        ' Integer.
        For Each key In System.Enum.GetValues(enumType)

            If key <> Integer.MinValue Then ' 最後の括弧業をスキップさせる

                Dim datRow As System.Data.DataRow = datTable.NewRow
                SetAddRowDefault(datRow)

                str = String.Empty
                Select Case key
                    Case ElectionListKind.KIHON
                        str = "通常選挙"
                    Case ElectionListKind.NOUKAI
                        str = "農業委員会選挙"
                    Case ElectionListKind.KAIKU
                        str = "海区選挙"
                    Case ElectionListKind.ZAISAN
                        str = "財産区選挙"
                    Case ElectionListKind.TOKAI
                        str = "土地改良区選挙"
                    Case ElectionListKind.KOKUMIN
                        str = "国民投票"
                    ' This branch is reached only by a member with no case above, and it falls
                    ' back to the member's own name.
                    Case Else
                        str = System.Enum.GetName(enumType, key)
                End Select

                ' The key is stored as text, so KOKUMIN becomes "9".
                datRow("c_key") = key.ToString
                datRow("c_data") = str
                datTable.Rows.Add(datRow)
            End If
        Next

    End Sub

End Class
