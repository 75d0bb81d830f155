' Keeps an editable table with one row per member of the PrintButtonList enumeration, filling in
' base-class editing hooks. InitializeSetting locks the CodeI column, turns off row adding, and
' binds the CodeI combo column to the enum's names. SetTableDefault and AdjustTable both create
' rows through addDefaultNewRow, which seeds each row from its enum code. Validation limits DataI
' to 1 through the member count and rejects duplicate CodeI or DataI values.
Option Compare Text
Public Class マスタ登録_多目的_G_PBT12当日帳票投票数関連

    ''' <summary>
    ''' 印刷ボタンのリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum PrintButtonList As Byte
        年代別投票者数 = 1
        地区別投票者数一覧 = 2
        時間別投票状況表 = 3
        投票結果報告書 = 4
        年齢別当日有権者統計表 = 5
        年齢別投票者統計表 = 6
        時間別報告状況 = 7
        投票区別投票者数一覧 = 8
    End Enum

    ''' <summary>
    ''' Name/code pairs built from the enum by initializeDataGridView and used as the CodeI combo
    ''' column's data source.
    ''' </summary>
    Private mSourceButtons() As CodeItemString

    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)
        'キーが未登録の場合補う
        For Each intCode As Byte In [Enum].GetValues(GetType(PrintButtonList))
            ' For example, a table holding codes 1 to 6 gets default rows for 7 and 8 appended.
            If datTable.Select("[CodeI]=" & intCode.ToString).Length < 1 Then
                addDefaultNewRow(datTable, intCode)
            End If
        Next
    End Sub

    Protected Overrides Function CheckInputData() As Boolean
        Dim blnRes As Boolean = MyBase.CheckInputData()
        If blnRes = True Then
            ' Each uniqueness check runs only if every earlier check passed, so the first failure
            ' stops validation.
            blnRes = IsInputColumnsNoDuplicate("CodeI")
        End If
        If blnRes = True Then
            blnRes = IsInputColumnsNoDuplicate("DataI")
        End If
        Return blnRes
    End Function

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRes As Boolean = True
        If DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            ' The upper bound is the enum's member count (8 here), so adding a member widens the
            ' allowed range.
            blnRes = IsInputValueIntegerScope(intRow, intCol, strValue, 1, [Enum].GetValues(GetType(PrintButtonList)).Length)
        End If
        Return blnRes
    End Function

    Protected Overrides Sub InitializeSetting()
        ' Locking CodeI and disabling row adding keeps the row set as built from the enum.
        LOCK_COLUMN = {"CodeI"}
        ITEMLOCK_USE = True
        ADD_ROW_USE = False

        initializeDataGridView()

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        For Each intCode As Byte In [Enum].GetValues(GetType(PrintButtonList))
            addDefaultNewRow(datTable, intCode)
        Next
    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intCode As Byte)
        Dim datRow As DataRow = datTable.NewRow
        SetAddRowDefault(datRow)
        datRow("CodeI") = intCode
        ' CodeS is stored as the checkbox column's TrueValue in string form, so new rows start
        ' checked.
        datRow("CodeS") = CStr(CType(DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        datRow("DataI") = intCode
        ' For example, code 3 gets DataS 時間別投票状況表.
        datRow("DataS") = [Enum].GetName(GetType(PrintButtonList), intCode)
        datTable.Rows.Add(datRow)
    End Sub

    Private Sub initializeDataGridView()
        mSourceButtons = Nothing

        Dim intCount As Integer
        Dim intButtonType As System.Type = GetType(PrintButtonList)
        Dim objList As System.Array = [Enum].GetValues(intButtonType)

        ReDim mSourceButtons(objList.Length - 1)
        intCount = 0
        For Each intCode As Byte In objList
            ' The code is stored as a numeric string such as "3", matching the String ValueType
            ' set on the combo column below.
            mSourceButtons(intCount) = New CodeItemString([Enum].GetName(intButtonType, intCode), intCode.ToString) '各値のリスト

            intCount += 1
        Next

        Dim cmbButtons As DataGridViewComboBoxColumn = CType(DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
        cmbButtons.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        cmbButtons.DataSource = mSourceButtons
        cmbButtons.DisplayMember = "ItemText"
        cmbButtons.ValueMember = "Code"
        cmbButtons.ValueType = GetType(String)
    End Sub
End Class
