''' <summary>
''' Sets up a master-registration grid for election categories. InitializeSetting locks the c_key
''' column, CheckInputData requires c_key entries to be integers, and SetTableDefault seeds one row
''' per ElectionWorkKind value so each key exists before editing.
''' </summary>
Public Class マスタ登録_多目的_S_21選挙区分

#Region "入力チェック"

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <param name="intRow">チェック中の行インデックス </param>
    ''' <param name="intCol">チェック中の列インデックス </param>
    ''' <param name="strValue">チェック中の文字列 </param>
    ''' <returns>True：問題なし、False：エラーあり</returns>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean = True
        ' Only the c_key column is validated; edits to any other column always pass.
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            blnRet = IsInputValueInteger(intRow, intCol, strValue, 1)
        End If
        Return blnRet
    End Function
#End Region

#Region "テーブル初期化"

    ''' <summary>
    ''' 初期設定
    ''' </summary>
    Protected Overrides Sub InitializeSetting()

        Me.LOCK_COLUMN = {"c_key"}                  '初期データがあるので、事前に区分コードを設定して固定する

        Me.ITEMLOCK_USE = True

    End Sub

    ''' <summary>
    ''' データセットテーブルの初期化
    ''' </summary>
    ''' <param name="datTable">データセットテーブル</param>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        For Each element As Integer In [Enum].GetValues(GetType(ElectionWorkKind))
            ' An enum member whose value is Integer.MinValue gets no row.
            If element <> Integer.MinValue Then
                Dim dr As System.Data.DataRow = datTable.NewRow
                SetAddRowDefault(dr)
                Dim strDisp As String = String.Empty
                ' Values 1 to 3 get fixed Japanese labels; any other value shows its enum member
                ' name instead.
                Select Case element
                    Case 1
                        strDisp = "国政選挙"
                    Case 2
                        strDisp = "都道府県政選挙"
                    Case 3
                        strDisp = "市区町村政選挙"
                    Case Else
                        strDisp = [Enum].GetName(GetType(ElectionWorkKind), element)
                End Select
                ' The key is stored as text, so value 2 becomes "2".
                dr("c_key") = element.ToString()
                dr("c_data") = strDisp
                datTable.Rows.Add(dr)
            End If
        Next
    End Sub
#End Region

End Class
