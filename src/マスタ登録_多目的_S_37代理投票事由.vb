''' <summary>
''' Supplies a master-registration screen with a validation rule and a default table. CheckInputData
''' requires only the c_key column to hold an integer and passes every other column. SetTableDefault
''' fills the given table with two keyed rows. InitializeSetting adds nothing.
''' </summary>
Public Class マスタ登録_多目的_S_37代理投票事由
    Inherits Mirenia.マスタ登録_多目的_BasisTormedex

    '---------------------------------------------------------------------
    '機能：マスタ登録処理
    '戻値：True -   OK
    '      False- NG
    '機能：値チェックを行う
    '引数：エラーのあったコントロールの位置（行、列）を返します
    '条件：
    '備考：
    '---------------------------------------------------------------------
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, _
                                       ByRef intCol As Integer, _
                                       ByRef strValue As String) As Boolean
        Dim bolRtn As Boolean = True

        ' Only the c_key column is checked; any other column returns True unchanged.
        If Me.DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            '区分コードは数値であること
            bolRtn = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If

        CheckInputData = bolRtn
    End Function

    '---------------------------------------------------------------------
    '機能：マスタ登録画面の初期化
    '戻値：
    '機能：
    '引数：
    '備考：
    '---------------------------------------------------------------------
    Protected Overrides Sub InitializeSetting()

    End Sub

    '---------------------------------------------------------------------
    '機能：データをセットする
    '戻値：
    '機能：
    '引数：datTable   データをセットするテーブル
    '備考：
    '---------------------------------------------------------------------
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        Dim intIdx As Integer
        Dim datRow As DataRow
        Dim strKey As String
        Dim strValue As String

        For intIdx = 1 To 2
            datRow = datTable.NewRow
            ' Base defaults are applied first, so the c_key and c_data assignments below take
            ' precedence over anything it sets for them.
            Me.SetAddRowDefault(datRow)

            ' The loop counter doubles as the key: row 1 gets key "1" with 文盲, and row 2 gets key
            ' "2" with 身体故障.
            strKey = intIdx.ToString
            ' Empty is only a fallback, since each counter value in 1 To 2 matches a Case.
            strValue = String.Empty
            Select Case intIdx
                Case 1
                    strValue = "文盲"
                Case 2
                    strValue = "身体故障"
            End Select

            datRow.Item("c_key") = strKey
            datRow.Item("c_data") = strValue
            datTable.Rows.Add(datRow)
        Next
    End Sub

End Class
