' Turns a generic master-table editor into an editor for the PrintButtonList buttons, with one row
' per enum member and a locked CodeI combo box listing the member names. InitializeSetting binds
' that combo to the enum. SetTableDefault builds rows for every member, and AdjustTable adds rows
' only for codes that are absent. The two CheckInputData overloads reject duplicate CodeI rows and
' out-of-range or duplicate DataI values. Option Compare Text makes the string equality test in
' the cell check case-insensitive.
Option Compare Text

Public Class マスタ登録_多目的_G_PBT05期日前帳票カスタマイズ
    Inherits マスタ登録_多目的_Basis汎用マスタ

    Public Enum PrintButtonList As Byte
        年齢別当日有権者数統計表 = 1
        日別年代別投票者数
        代理継紙
        不在最終チェック
        特殊投票状況一覧
        簡易投票録
        お知らせ送付対象者一覧
    End Enum
    ''' <summary>
    ''' Combo data source, rebuilt on each initialization: one CodeItemString per enum member, with
    ''' the member name as text and its numeric value as a string code.
    ''' </summary>
    Private mSourceButtons() As CodeItemString

    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"CodeI"}
        ITEMLOCK_USE = True
        ADD_ROW_USE = False
        initializeDataGridView()
    End Sub

    Private Sub initializeDataGridView()
        Dim pType As Type = GetType(PrintButtonList)
        Dim pArray As Array = System.Enum.GetValues(pType)
        Dim pIndex As Integer
        mSourceButtons = Nothing
        ReDim mSourceButtons(0 To pArray.Length - 1)
        pIndex = 0
        ' GetValues returns the members in ascending order, so index 0 holds code "1" and the last
        ' entry holds code "7".
        For Each i As Byte In pArray
            mSourceButtons(pIndex) = New CodeItemString(System.Enum.GetName(pType, i), i.ToString)
            pIndex += 1
        Next

        With DirectCast(DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            .DataSource = mSourceButtons
            .DisplayMember = "ItemText"
            .ValueMember = "Code"
            ' ValueType String matches the string codes, so a stored CodeI such as "3" resolves to
            ' its member name in the drop-down.
            .ValueType = GetType(String)
        End With
    End Sub

    Protected Overrides Sub AdjustTable(ByRef datTable As System.Data.DataTable)
        Dim i As Byte
        For Each i In System.Enum.GetValues(GetType(PrintButtonList))
            ' Uses a filter such as "[CodeI]=3". Each missing code gets a default row, and rows
            ' that already exist are left unchanged.
            If datTable.Select("[CodeI]=" & i.ToString).Length < 1 Then
                addDefaultNewRow(datTable, i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one row per member without looking at rows already in the table.
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        Dim i As Byte
        For Each i In System.Enum.GetValues(GetType(PrintButtonList))
            addDefaultNewRow(datTable, i)
        Next
    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intCode As Byte)
        Dim pRow As DataRow
        pRow = datTable.NewRow
        Me.SetAddRowDefault(pRow)
        ' CodeI and DataI both take the enum value, so the initial DataI equals the code. CodeS
        ' gets the checkbox column's TrueValue, and DataS gets the member name.
        pRow("CodeI") = intCode
        pRow("CodeS") = CStr(DirectCast(DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        pRow("DataI") = intCode
        pRow("DataS") = [Enum].GetName(GetType(PrintButtonList), intCode)
        datTable.Rows.Add(pRow)
    End Sub

    Protected Overrides Function CheckInputData() As Boolean
        Dim blnRet As Boolean = MyBase.CheckInputData
        If blnRet Then
            ' Runs only after the base checks pass, and requires CodeI to be unique across rows.
            blnRet = IsInputColumnsNoDuplicate("CodeI")
        End If
        Return blnRet
    End Function

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean = True
        If DgvEdit.Columns(intCol).Name.Equals("DataI") And Not String.IsNullOrEmpty(strValue) Then
            ' DataI must be an integer from 1 to the member count, which is 7 here. An empty value
            ' skips every check.
            blnRet = IsInputValueIntegerScope(intRow, intCol, strValue, 1, System.Enum.GetValues(GetType(PrintButtonList)).Length)
            If blnRet Then
                Dim i As Integer
                Dim targetValue As Object
                ' Compares the value as text with every other row's cell. The first match shows
                ' the duplicate message, selects the clashing cell and returns False.
                For i = 0 To DgvEdit.Rows.Count - 1
                    If i <> intRow Then
                        targetValue = DgvEdit.Rows(i).Cells(intCol).Value
                        If targetValue IsNot Nothing Then
                            If strValue = targetValue.ToString Then
                                ShowInformationBox(Me, DgvEdit.Columns(intCol).HeaderText + "が重複しています。")
                                DgvEdit.Rows(i).Cells(intCol).Selected = True
                                Return False
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return blnRet
    End Function
End Class
