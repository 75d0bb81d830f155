''' <summary>
''' Keeps a grid of report layout settings with one row per print kind, where each row's CodeS combo
''' cell offers choices that depend on the row's CodeI print kind. InitializeSetting calls
''' initializeDataGridView, which builds the print-kind list from the enum and loads the
''' election-type and roster-category lists from the database. Each of those lists is headed by a
''' "(共通)" entry. AdjustViewRow swaps a row's CodeS list when its kind changes, driven by the
''' SelectedIndexChanged handler that OnEditingControlShowing attaches to the CodeI editor.
''' CheckInputData guards DataI, SetTableDefault seeds one row per kind, and DisposeValue drops the
''' four lists.
''' </summary>
Public Class マスタ登録_多目的_G_PLY00帳票レイアウト

    ''' <summary>
    ''' This text and code pair form the first entry of every CodeS list, and AdjustViewRow sets
    ''' this code as the default before applying any saved value.
    ''' </summary>
    Private Const SOUSE_EMPTY_TEXT As String = "(共通)"
    Private Const SOUSE_EMPTY_CODE As String = ""

    ''' <summary>
    ''' Holds one entry per enum member in GetValues order, with the member name as text and its
    ''' number as code; it is the CodeI column's source.
    ''' </summary>
    Private mSourcePrint() As CodeItemString
    ''' <summary>
    ''' Holds the common entry followed by one entry per election-type row, or only the common entry
    ''' if the query fails.
    ''' </summary>
    Private mSourceElection() As CodeItemString
    ''' <summary>
    ''' Holds the common entry followed by one entry per roster-category row, or only the common
    ''' entry if the query fails.
    ''' </summary>
    Private mSourceList() As CodeItemString
    ''' <summary>
    ''' A one-entry list for kinds that take no source choice; it is also the CodeS column's own
    ''' source.
    ''' </summary>
    Private mSourceEmpty() As CodeItemString

    ''' <summary>
    ''' CodeI cells store these values as decimal strings, and this order sets the order of both the
    ''' CodeI dropdown and the rows from SetTableDefault.
    ''' </summary>
    Public Enum LayoutPrintKindItem As Byte
        期日前投票録 = 100
        選挙人名簿抄本 = 101
        不在者投票証明書 = 102
        病院施設送付書 = 103
        事務処理簿 = 104
        滞在地送付書 = 105
        宣誓書発行レイアウト = 106
        期日前投票録在外 = 107
        不在者投票調書 = 108
        当日有権者一覧 = 109
        バーコードラベル = 110
        再発行入場券 = 113
        投票状況一覧 = 114
        二重登録通知書 = 115
        在宅送付書 = 116
        国外施設送付書 = 117
        二重登録照会回答書 = 118
        二重登録確認ﾘｽﾄ市区町村別 = 119
        二重登録確認ﾘｽﾄ投票区別 = 120
        宛名ラベル = 121
        期日前宣誓書用ラベル = 122
        当日投票録 = 200
        当日投票録在外 = 201
    End Enum

    ''' <summary>
    ''' Uses the same mapping as AdjustViewRow: "101" gives mSourceList, "113" or "114" give
    ''' mSourceEmpty, and any other number, even one outside the enum such as "999", gives
    ''' mSourceElection. Text that does not parse gives mSourceEmpty.
    ''' </summary>
    Public Function GetSourceByPrintKind(ByVal strKind As String) As CodeItemString()
        Dim intKind As Integer
        If AppGlobal.Format.TryParseInteger(strKind, intKind) = False Then
            Return Me.mSourceEmpty
        End If

        Select Case intKind
            Case LayoutPrintKindItem.投票状況一覧, _
                    LayoutPrintKindItem.再発行入場券
                Return Me.mSourceEmpty
            Case LayoutPrintKindItem.選挙人名簿抄本
                Return Me.mSourceList
            Case Else
                Return Me.mSourceElection
        End Select
    End Function

    Public Function GetEmpty() As CodeItemString()
        Return Me.mSourceEmpty
    End Function

    Protected Overrides Sub AdjustViewRow(ByRef objRow As System.Windows.Forms.DataGridViewRow, _
                                            ByRef strValues() As String)

        Dim cellSousre As DataGridViewComboBoxCell = DirectCast(objRow.Cells("CodeS"), DataGridViewComboBoxCell)

        Dim strKind As String = ""
        ' While CodeI is being edited, its cell value still holds the committed code. The kind is
        ' therefore read from the editing combo, which lets the SelectedIndexChanged handler
        ' refresh CodeS before the edit ends.
        If objRow.Cells("CodeI").IsInEditMode Then
            Dim cmb As ComboBox = Me.DgvEdit.EditingControl
            If cmb.SelectedItem IsNot Nothing Then
                Dim cis As CodeItemString = DirectCast(cmb.SelectedItem, CodeItemString)
                strKind = cis.Code
            Else
                strKind = ""
            End If
        Else
            strKind = CStr(objRow.Cells("CodeI").Value)
        End If

        ' Integer.MinValue marks a missing or non-numeric kind, which is routed to the column's
        ' own data source.
        Dim intKind As Integer = Integer.MinValue
        If AppGlobal.Format.TryParseInteger(strKind, intKind) = False Then
            intKind = Integer.MinValue
        End If

        Dim srcCurrent As Object = cellSousre.DataSource
        Dim colSource As DataGridViewComboBoxColumn = DirectCast(Me.DgvEdit.Columns(cellSousre.ColumnIndex), DataGridViewComboBoxColumn)
        Dim srcChange As Object
        Select Case intKind
            Case Integer.MinValue
                srcChange = colSource.DataSource
            Case LayoutPrintKindItem.投票状況一覧, _
                    LayoutPrintKindItem.再発行入場券
                srcChange = Me.mSourceEmpty
            Case LayoutPrintKindItem.選挙人名簿抄本
                srcChange = mSourceList
            Case Else
                srcChange = mSourceElection
        End Select

        ' Arrays compare by reference here, so the cell is reset only when the kind maps to a
        ' different list; switching between two election-list kinds keeps the chosen CodeS value.
        If srcCurrent.Equals(srcChange) = False Then
            ' Clearing first keeps a code from the old list from being matched against the new
            ' one.
            cellSousre.Value = Nothing

            cellSousre.DataSource = srcChange
            ' The cell takes its column's bindings so that its own data source shows Text and
            ' stores Code as the column does.
            cellSousre.DisplayMember = colSource.DisplayMember
            cellSousre.DisplayStyle = colSource.DisplayStyle
            cellSousre.ValueMember = colSource.ValueMember
            cellSousre.ValueType = colSource.ValueType

            ' デフォルトをセットしておく
            cellSousre.Value = SOUSE_EMPTY_CODE

            ' strValues is indexed by column index. For example, with CodeS at column 3 and five
            ' values, strValues(3) replaces the default. The selection handler passes Nothing, so
            ' its rows keep the common entry.
            If strValues IsNot Nothing Then
                If cellSousre.ColumnIndex < strValues.Length Then
                    cellSousre.Value = strValues(cellSousre.ColumnIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only DataI is validated. The check runs when CodeI parses to 101 or 115 and DataS is
    ''' non-empty. For kind 101 with DataS filled, a DataI of "0" shows the message and returns
    ''' False, but the same "0" passes if DataS is empty.
    ''' </summary>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim result As Boolean = True

        If Me.DgvEdit.Columns(intCol).Name.Equals("DataI") = False Then
            Return True
        End If


        ' blChack stays False whenever CodeI is missing, empty or non-numeric, or DataS is empty,
        ' and then any DataI text is accepted.
        Dim blChack As Boolean = False
        If Me.DgvEdit.Rows(intRow).Cells("CodeI").Value IsNot Nothing Then
            Dim strKind As String = CStr(Me.DgvEdit.Rows(intRow).Cells("CodeI").Value)
            If String.IsNullOrEmpty(strKind) = False Then
                Dim intKind As Integer = Integer.MinValue
                If AppGlobal.Format.TryParseInteger(strKind, intKind) Then
                    If intKind = LayoutPrintKindItem.選挙人名簿抄本 OrElse _
                            intKind = LayoutPrintKindItem.二重登録通知書 Then
                        If Me.DgvEdit.Rows(intRow).Cells("DataS").Value IsNot Nothing Then
                            blChack = String.IsNullOrEmpty( _
                                        CStr(Me.DgvEdit.Rows(intRow).Cells("DataS").Value)) = False
                        End If
                    End If
                End If
            End If
        End If

        If blChack Then
            ' The text is parsed only after IsInputValueInteger accepts it with Integer.MaxValue
            ' as the limit; zero and negative values are then rejected.
            result = Me.IsInputValueInteger(intRow, intCol, strValue, Integer.MaxValue)
            If result Then
                Dim intValue As Integer = AppGlobal.Format.ParseInteger(strValue)
                result = intValue >= 1
                If result = False Then
                    Me.ShowInformationBox(Me, Me.DgvEdit.Columns(intCol).HeaderText & "には1以上の数字を入力してください。")
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' After this runs, GetSourceByPrintKind and GetEmpty return Nothing until
    ''' initializeDataGridView runs again.
    ''' </summary>
    Protected Overrides Sub DisposeValue()

        Me.mSourcePrint = Nothing
        Me.mSourceElection = Nothing
        Me.mSourceList = Nothing
        Me.mSourceEmpty = Nothing

    End Sub

    Protected Overrides Sub InitializeSetting()
        ' 行追加・行削除ロック列の設定
        Me.LOCK_COLUMN = New String() {"CodeI"}
        ' CodeS is allowed to be empty, in line with the empty code that heads each of its lists.
        Me.CAN_EMPTY_COLUMN = New String() {"CodeS"}
        Me.ITEMLOCK_USE = True
        Me.initializeDataGridView()
        Me.DgvEdit.Tag = Me
    End Sub

    ''' <summary>
    ''' DataGridView reuses its editing controls across cells. The handler is therefore removed
    ''' every time and re-added only for CodeI, so that a CodeS edit does not trigger AdjustViewRow
    ''' and the handler is never attached twice.
    ''' </summary>
    Protected Overrides Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is ComboBox Then
            Dim cmb As ComboBox = DirectCast(e.Control, ComboBox)
            RemoveHandler cmb.SelectedIndexChanged, AddressOf DgvEditCodeI_SelectedIndexChanged
            If Me.DgvEdit.Columns(Me.DgvEdit.CurrentCell.ColumnIndex).Name.Equals("CodeI") Then
                AddHandler cmb.SelectedIndexChanged, AddressOf DgvEditCodeI_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each row first gets SetAddRowDefault's values and then its CodeI. DataI is preset to 23 for
    ''' kind 101 and to 15 for kinds 115 and 118; all other kinds keep the default.
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)

        For Each layout As Object In [Enum].GetValues(GetType(LayoutPrintKindItem))
            Dim intLayout As Integer = CInt(layout)
            Dim newRow As DataRow = datTable.NewRow
            'デフォルト値設定
            Me.SetAddRowDefault(newRow)

            newRow("CodeI") = intLayout
            Select Case intLayout
                Case LayoutPrintKindItem.選挙人名簿抄本
                    newRow("DataI") = 23
                Case LayoutPrintKindItem.二重登録通知書
                    newRow("DataI") = 15
                Case LayoutPrintKindItem.二重登録照会回答書
                    newRow("DataI") = 15
            End Select
            datTable.Rows.Add(newRow)


        Next

    End Sub

    Private Sub DgvEditCodeI_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing is passed for the values, so a changed list leaves CodeS at the common entry.
        Me.AdjustViewRow(Me.DgvEdit.CurrentRow, Nothing)
    End Sub

    Private Sub initializeDataGridView()

        Me.mSourcePrint = Nothing
        Me.mSourceElection = Nothing
        Me.mSourceList = Nothing
        Me.mSourceEmpty = Nothing

        ' 項目の設定行の追加（EnumでLayoutPrintKindItemを列挙しているので、それに倣う）
        Dim enItem As Type = GetType(LayoutPrintKindItem)
        Dim eitems As Array = System.Enum.GetValues(enItem)

        Dim intIndex As Integer = 0
        ' The array is sized to the member count, and intIndex fills it in GetValues order.
        ReDim mSourcePrint(eitems.Length - 1)
        For Each it In eitems
            Dim intItem As Integer = CInt(it)
            Dim strName As String = System.Enum.GetName(enItem, intItem)
            Dim strValue As String = intItem.ToString()
            mSourcePrint(intIndex) = New CodeItemString(strName, strValue)
            intIndex += 1
        Next

        Dim strSelect As String
        Dim dt As DataTable = Nothing

        ' 選挙種別の取得
        strSelect = "SELECT [c_key]AS[Code],[c_ad]AS[Text],[c_data]AS[Text2] FROM 選挙種別マスタ" & _
                " ORDER BY [c_key] ASC;"
        Try
            dt = AppGlobal.DB.GetDataTable(strSelect)

            ' A VB array declared with upper bound Rows.Count has one extra slot: three rows give
            ' four elements, with slot 0 for the common entry and row i stored at i + 1.
            Me.mSourceElection = New CodeItemString(dt.Rows.Count) {}
            Me.mSourceElection(0) = New CodeItemString( _
                                                            SOUSE_EMPTY_TEXT, _
                                                            SOUSE_EMPTY_CODE)
            If dt.Rows.Count > 0 Then
                Dim strCode As String
                Dim strText As String
                For i As Integer = 0 To dt.Rows.Count - 1
                    strCode = Me.GetString(dt.Rows(i)("Code"))
                    strText = Me.GetString(dt.Rows(i)("Text")).Trim
                    ' When c_ad is blank after trimming, untrimmed c_data is used and cut to its
                    ' first two characters.
                    If String.IsNullOrEmpty(strText) Then
                        strText = Me.GetString(dt.Rows(i)("Text2"))
                        If strText.Length > 2 Then
                            strText = strText.Substring(0, 2)
                        End If

                    End If
                    Me.mSourceElection(i + 1) = New CodeItemString(strText, strCode)
                Next
            End If

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "選挙種別の取得中にエラーが発生しました。", ex, strSelect)
            ' The partly filled array is dropped here, and the check after the Try replaces it
            ' with a list holding only the common entry, so CodeS always has at least one choice.
            Me.mSourceElection = Nothing
        Finally
            If dt IsNot Nothing Then
                dt.Dispose()
                ' Resetting dt keeps the next query's Finally from disposing this table a second
                ' time if that GetDataTable call throws.
                dt = Nothing
            End If
        End Try
        If Me.mSourceElection Is Nothing Then
            Me.mSourceElection = New CodeItemString() {New CodeItemString( _
                                                            SOUSE_EMPTY_TEXT, _
                                                            SOUSE_EMPTY_CODE)}
        End If


        ' 名簿区分の取得
        strSelect = "SELECT [c_key]AS[Code],[c_data]AS[Text] FROM 名簿区分マスタ" & _
        " ORDER BY [c_key] ASC;"

        Try
            dt = AppGlobal.DB.GetDataTable(strSelect)
            Me.mSourceList = New CodeItemString(dt.Rows.Count) {}
            Me.mSourceList(0) = New CodeItemString( _
                                                            SOUSE_EMPTY_TEXT, _
                                                            SOUSE_EMPTY_CODE)

            If dt.Rows.Count > 0 Then
                Dim strCode As String
                Dim strText As String
                For i As Integer = 0 To dt.Rows.Count - 1
                    strCode = Me.GetString(dt.Rows(i)("Code"))
                    strText = Me.GetString(dt.Rows(i)("Text")).Trim
                    ' Roster-category text is always cut to two characters, and there is no
                    ' fallback column.
                    If strText.Length > 2 Then
                        strText = strText.Substring(0, 2)
                    End If
                    Me.mSourceList(i + 1) = New CodeItemString(strText, strCode)
                Next
            End If

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "名簿区分の取得中にエラーが発生しました。", ex, strSelect)
            Me.mSourceList = Nothing
        Finally
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        If Me.mSourceList Is Nothing Then
            Me.mSourceList = New CodeItemString() {New CodeItemString( _
                                                            SOUSE_EMPTY_TEXT, _
                                                            SOUSE_EMPTY_CODE)}
        End If
        Me.mSourceEmpty = New CodeItemString() {New CodeItemString( _
                                                            SOUSE_EMPTY_TEXT, _
                                                            SOUSE_EMPTY_CODE)}

        ' CodeI values are stored as strings such as "101", which AdjustViewRow and CheckInputData
        ' read back with CStr and parse.
        Dim cmbKind As DataGridViewComboBoxColumn = Me.DgvEdit.Columns("CodeI")
        cmbKind.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        cmbKind.DataSource = Me.mSourcePrint
        cmbKind.DisplayMember = "Text"
        cmbKind.ValueMember = "Code"
        cmbKind.ValueType = GetType(String)

        Dim cmbSenkyoType As DataGridViewComboBoxColumn = Me.DgvEdit.Columns("CodeS")
        cmbSenkyoType.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        ' Rows get their own CodeS sources from AdjustViewRow, and a row whose kind is unreadable
        ' falls back to this column source.
        cmbSenkyoType.DataSource = Me.mSourceEmpty
        cmbSenkyoType.DisplayMember = "Text"
        cmbSenkyoType.ValueMember = "Code"
        cmbSenkyoType.ValueType = GetType(String)

    End Sub

End Class
