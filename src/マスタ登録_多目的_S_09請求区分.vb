''' <summary>
''' Sets up a master-registration grid for billing categories: it checks edits, locks the key column
''' and fills the table with four fixed rows. Only edits in the c_key column are checked, through
''' IsInputValueInteger; edits in every other column pass. SetTableDefault applies SetAddRowDefault
''' to each new row before setting c_key and c_data.
''' </summary>
Public Class マスタ登録_多目的_S_09請求区分
    ''' <summary>
    ''' データグリット入力チェック
    ''' </summary>
    ''' <param name="intRow">対象行(参照渡し)</param>
    ''' <param name="intCol">対象列(参照渡し)</param>
    ''' <param name="strValue">入力値(参照渡し)</param>
    ''' <returns>True:OK/False:NG</returns>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        '入力値チェック
        Dim blnRtn As Boolean = True

        ' Select Case True runs the first Case whose condition is True. No Case matches other
        ' columns, so blnRtn stays True.
        Select Case True

            Case DgvEdit.Columns(intCol).Name.Equals("c_key")
                blnRtn = IsInputValueInteger(intRow, intCol, strValue, 1)

        End Select

        Return blnRtn

    End Function

    ''' <summary>
    ''' マスタ登録固有の初期設定
    ''' </summary>
    Protected Overrides Sub InitializeSetting()
        'KEY項目のロック
        LOCK_COLUMN = New String(0) {"c_key"}
        ITEMLOCK_USE = True

    End Sub

    ''' <summary>
    ''' 開始時のテーブルデータ設定処理
    ''' </summary>
    ''' <param name="datTable">対象テーブルデータ(参照渡し)</param>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)

        ' Each number becomes a key. For example, i = 3 gives key "3" with data "使者".
        For i As Integer = 1 To 4

            Dim datRow As DataRow = datTable.NewRow()

            '初期設定
            SetAddRowDefault(datRow)

            Dim strkey As String = i.ToString
            Dim strData As String = String.Empty

            Select Case i
                Case 1
                    strData = "直接"
                Case 2
                    strData = "郵便"
                Case 3
                    strData = "使者"
                Case 4
                    strData = "代理人"

            End Select

            '設定
            datRow.Item("c_key") = strkey
            datRow.Item("c_data") = strData
            ' The row stays detached until Rows.Add, so its values are filled in first.
            datTable.Rows.Add(datRow)
        Next
    End Sub

End Class
