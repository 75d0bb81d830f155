''' <summary>
''' Maintains a fixed set of master rows, one for each member of PrintButtonList, identified by
''' CodeI and given a button number in DataI. InitializeSetting locks CodeI, turns off row adding
''' and binds the CodeI combo column to a list built from the enum. SetTableDefault seeds one row
''' per member, and AdjustTable adds a row only for members whose code has none; both build rows
''' through addDefaultNewRow. Edits are rejected when DataI is outside 1 to the member count, or
''' when any CodeI or DataI value is repeated.
''' </summary>
Public Class マスタ登録_多目的_G_PBT04期日前帳票その他
    Inherits マスタ登録_多目的_Basis汎用マスタ

    Private Enum PrintButtonList As Byte

        施設宛名 = 1
        選挙人宛名 = 2
        滞在地宛名 = 3

    End Enum

    Private mSourceButtons() As CodeItemString

    Protected Overrides Sub AdjustTable(ByRef datTable As System.Data.DataTable)

        For Each bytCode As Byte In [Enum].GetValues(GetType(PrintButtonList))
            ' A filter such as "[CodeI]=2" finds rows with that code, and existing rows are kept
            ' unchanged.
            If datTable.Select("[CodeI]=" & bytCode.ToString).Length < 1 Then
                addDefaultNewRow(datTable, bytCode)
            End If
        Next

    End Sub

    Protected Overrides Function CheckInputData() As Boolean

        Dim blnReturn As Boolean = MyBase.CheckInputData
        If blnReturn Then blnReturn = IsInputColumnsNoDuplicate("CodeI")
        If blnReturn Then blnReturn = IsInputColumnsNoDuplicate("DataI")
        Return blnReturn

    End Function

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnReturn As Boolean = True
        If DgvEdit.Columns.Item(intCol).Name.Equals("DataI") Then
            ' The upper bound follows the enum size, so with three members DataI must be 1 to 3.
            blnReturn = IsInputValueIntegerScope(intRow, intCol, strValue, 1, [Enum].GetValues(GetType(PrintButtonList)).Length)
        End If
        Return blnReturn

    End Function

    Protected Overrides Sub InitializeSetting()

        LOCK_COLUMN = New String() {"CodeI"}
        ITEMLOCK_USE = True
        ADD_ROW_USE = False
        initializeDataGridView()

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)

        For Each bytCode As Byte In [Enum].GetValues(GetType(PrintButtonList))
            addDefaultNewRow(datTable, bytCode)
        Next

    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intCode As Byte)

        Dim datRow As System.Data.DataRow = datTable.NewRow
        SetAddRowDefault(datRow)
        datRow("CodeI") = intCode
        ' Using the check box column's TrueValue makes each seeded row start in the checked state.
        datRow("CodeS") = CStr(DirectCast(DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        ' Each seeded row points at its own button, so the DataI duplicate check passes on
        ' defaults.
        datRow("DataI") = intCode
        datRow("DataS") = [Enum].GetName(GetType(PrintButtonList), intCode)
        datTable.Rows.Add(datRow)

    End Sub

    Private Sub initializeDataGridView()

        mSourceButtons = Nothing

        Dim btnType As Type = GetType(PrintButtonList)
        Dim evaList As Array = [Enum].GetValues(btnType)
        ReDim mSourceButtons(evaList.Length - 1)
        Dim intCount As Integer = 0
        For Each bytCode As Byte In evaList
            ' Codes are stored as strings to match the column's String ValueType.
            mSourceButtons(intCount) = New CodeItemString([Enum].GetName(btnType, bytCode), bytCode.ToString)
            intCount += 1
        Next

        Dim cbCType As DataGridViewComboBoxColumn = DirectCast(DgvEdit.Columns.Item("CodeI"), DataGridViewComboBoxColumn)
        cbCType.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        cbCType.DataSource = mSourceButtons
        cbCType.DisplayMember = "ItemText"
        cbCType.ValueMember = "Code"
        cbCType.ValueType = GetType(String)

    End Sub

End Class
