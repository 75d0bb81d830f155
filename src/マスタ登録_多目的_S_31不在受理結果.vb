' Overrides three base-class hooks for a grid-edited master table: cell validation, column locking
' at setup, and seeding a table with three fixed rows, each pairing a numeric key in c_key with a
' label in c_data.
Option Compare Text

Public Class マスタ登録_多目的_S_31不在受理結果
    ''' <summary>
    ''' 入力内容のチェック
    ''' </summary>
    ''' <param name="intRow">呼出元の行インデックス</param>
    ''' <param name="intCol">呼出元の列インデックス</param>
    ''' <param name="strValue">セル値</param>
    ''' <returns>判定結果</returns>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True

        Select Case True
            ' Only the c_key column is validated, so any other column keeps the initial True
            ' result and is accepted unchecked.
            Case DgvEdit.Columns(intCol).Name.Equals("c_key")
                blnResult = IsInputValueInteger(intRow, intCol, strValue, 1)

        End Select
        Return blnResult
    End Function

    ''' <summary>
    ''' 初期表示設定
    ''' </summary>
    Protected Overrides Sub InitializeSetting()
        ' c_key is the sole entry in LOCK_COLUMN.
        LOCK_COLUMN = {"c_key"}
        ITEMLOCK_USE = True
    End Sub

    ''' <summary>
    ''' テーブルにデフォルト値をセット
    ''' </summary>
    ''' <param name="datTable">対象のデータテーブル</param>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        For ii As Integer = 1 To 3
            Dim intKey As String
            Dim strDspNm As String
            Dim datRow As DataRow = datTable.NewRow()

            ' デフォルト値設定
            SetAddRowDefault(datRow)

            ' The key is the loop counter as text, e.g. ii = 2 gives "2" paired with "未受理".
            intKey = ii.ToString
            strDspNm = String.Empty
            Select Case ii
                Case 1
                    strDspNm = "受理"
                Case 2
                    strDspNm = "未受理"
                Case 3
                    strDspNm = "仮投票"
            End Select
            datRow("c_key") = intKey
            datRow("c_data") = strDspNm
            datTable.Rows.Add(datRow)
        Next
    End Sub


End Class
