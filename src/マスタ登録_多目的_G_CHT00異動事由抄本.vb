' Sets up the master screen for change-reason codes. InitializeSetting locks the CodeI and CodeS
' columns and binds the CodeS drop-down to one entry per ChangeCodeID member. SetTableDefault
' seeds default rows from three enums. CheckInputData validates only CodeS edits.
Option Compare Text
''' <summary>
''' 異動関連の事由コードを設定する画面
''' </summary>
Partial Public Class マスタ登録_多目的_G_CHT00異動事由抄本
    Inherits マスタ登録_多目的_Basis汎用マスタ
    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <param name="intRow">対象データレコード</param>
    ''' <param name="intCol">対象データカラム</param>
    ''' <param name="strValue">入力データ</param>
    ''' <returns>妥当性の確認結果 True:OK False:NG</returns>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnIsOK As Boolean = True
        ' Only the CodeS column is validated; edits in any other column return True unchecked.
        If DgvEdit.Columns(intCol).Name.Equals("CodeS") Then
            blnIsOK = Me.IsInputValueAlphabetNumber(intRow, intCol, strValue, 5)
        End If
        Return blnIsOK
    End Function
    ''' <summary>
    ''' 画面表示時に各種設定を初期化する
    ''' </summary>
    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = {"CodeI", "CodeS"}
        ITEMLOCK_USE = True
        initializeDataGridView()
    End Sub
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        ' Rows are added type by type in this order, and within each type in the order GetValues
        ' returns.
        Dim ts As Type() = New Type() {GetType(ChangeCodeKind00), GetType(ChangeCodeKind01), GetType(ChangeCodeKind91)}

        For Each t As Type In ts
            For Each day As Integer In [Enum].GetValues(t)
                Dim CodeS As String = String.Empty
                Dim DataS As String = [Enum].GetName(t, day)
                If t Is GetType(ChangeCodeKind00) Then
                    CodeS = ChangeCode.GetCodeID(ChangeCodeID.Kind_00)
                ElseIf t Is GetType(ChangeCodeKind01) Then
                    CodeS = ChangeCode.GetCodeID(ChangeCodeID.Kind_01)
                    ' Values 21 and 33 get fixed display text instead of the member name; for
                    ' example, ChangeCodeKind01 value 21 stores "１１条".
                    Select Case day
                        Case 21
                            DataS = "１１条"
                        Case 33
                            DataS = "４ヶ月抹消"
                    End Select
                ElseIf t Is GetType(ChangeCodeKind91) Then
                    CodeS = ChangeCode.GetCodeID(ChangeCodeID.Kind_91)
                    Select Case day
                        Case 21
                            DataS = "４条"
                    End Select
                End If
                ' Members named NONE are skipped, as is any type whose code comes back empty.
                If Not String.IsNullOrEmpty(CodeS) And Not DataS.Equals("NONE") Then
                    Dim drAdd As System.Data.DataRow = datTable.NewRow
                    ' SetAddRowDefault fills the base defaults first; CodeS, CodeI and DataS are
                    ' then overwritten.
                    SetAddRowDefault(drAdd)
                    drAdd("CodeS") = CodeS
                    drAdd("CodeI") = day
                    drAdd("DataS") = DataS
                    datTable.Rows.Add(drAdd)
                End If
            Next
        Next
    End Sub
    Private mSourceIDs() As CodeItemString
    ''' <summary>
    ''' DgvEditの各種設定を初期化する
    ''' </summary>
    Private Sub initializeDataGridView()
        mSourceIDs = Nothing
        '異動種別列のComboBoxCellのセットをする
        Dim ct As Type = GetType(ChangeCodeID)
        Dim names As Array = [Enum].GetValues(ct)
        ' The list is rebuilt on each call and sized to the number of ChangeCodeID members.
        ReDim mSourceIDs(names.Length - 1)
        Dim idx As Integer = 0
        ' Each ChangeCodeID value must fit in a Byte for this loop.
        For Each day As Byte In names
            mSourceIDs(idx) = New CodeItemString([Enum].GetName(ct, day), ChangeCode.GetCodeID(day))
            idx += 1
        Next
        Dim dgv As DataGridViewComboBoxColumn = CType(DgvEdit.Columns.Item("CodeS"), DataGridViewComboBoxColumn)
        dgv.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        dgv.DataSource = mSourceIDs
        dgv.DisplayMember = "ItemText"
        ' Each cell stores the GetCodeID string, the same value SetTableDefault writes into CodeS,
        ' so seeded rows show their member name.
        dgv.ValueMember = "Code"
        dgv.ValueType = GetType(String)
    End Sub

End Class
