' Edits which function keys each user group may use, in a grid with one row per group and one
' check box column per key, named like KF3 or TC11. Only groups at or below the signed-in user's
' level get a row. On load, captions and hidden columns come from the FNC10/FNC20 and WKU10/WKU20
' rows of 汎用マスタ, and the ticks come from the GRF10/GRF20 rows. Saving writes the ticks back
' through DisplayToMaster inside one transaction per adapter. The changed flag is raised by cell
' edits, cleared after loading and after a successful save, and left raised when a save fails.
' Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text

Imports System.Data.Common

Public Class Fキー設定
    Inherits 設定_Basis

    ''' <summary>
    ''' Group names and levels read in Load. One grid row is added per table row in the same order,
    ''' so grid row idx matches table row idx while the rows are filled.
    ''' </summary>
    Private groups As DataTable

    Private Sub Fキー設定_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DB.OpenConnection(False)
        ' CStr(User.Level) is concatenated into the SQL, and only groups whose レベル does not exceed
        ' it are listed.
        groups = DB.GetDataTable("SELECT [グループ], [レベル] FROM [グループ情報] WHERE [レベル] <= " + CStr(User.Level))
        ' Fetches the caption rows (FNC10/FNC20) whose CodeS is empty, null, '100' or '200', plus
        ' the WKU10/WKU20 rows with CodeI 0 or 2 that decide the third key columns.
        Dim funcs = DB.GetDataTable("SELECT [ID], [CodeS], [CodeI], [DataI], [DataS] FROM [汎用マスタ] WHERE ([ID] IN ('FNC10', 'FNC20') AND ([CodeS] IN ('', '" + 100.ToString + "', '" + 200.ToString + "') OR [CodeS] IS NULL)) OR ([ID] IN ('WKU10', 'WKU20') AND [CodeI] IN (0, 2))")
        DB.CloseConnection(False)

        dgvFunctionKey.AutoGenerateColumns = False
        With GroupName.HeaderCell.Style
            .Alignment = DataGridViewContentAlignment.BottomRight
            .Padding = New Padding(0, 0, 0, 3)
        End With

        'GROUP表示
        Dim groupsCount As Integer = groups.Rows.Count
        dgvFunctionKey.Rows.Add(groupsCount)
        For idx As Integer = 0 To groupsCount - 1
            dgvFunctionKey.Rows(idx).Cells(GroupName.Index).Value = groups.Rows(idx).Field(Of String)("グループ")
            ' Groups at level 20 get a fixed set of cells greyed out and made read-only, and
            ' rowCheckAll skips those cells.
            If groups.Rows(idx).Field(Of Byte)("レベル") = 20 Then
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KF2.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KF5.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KF9.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KF11.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KC2.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KC5.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KC7.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KC8.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KC10.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(KC11.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TF5.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TF10.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TF11.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TC2.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TC5.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TC7.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TC8.Index))
                setCellDisabled(dgvFunctionKey.Rows(idx).Cells(TC9.Index))
            End If
        Next

        'Label
        Dim labels() As DataRow = funcs.Select("[ID] IN ('FNC10', 'FNC20')")

        For Each ro As DataRow In labels
            ' A row with an empty or null CodeS is a default caption. It is skipped when another
            ' row with the same ID and CodeI has a CodeS, so the more specific caption wins
            ' whatever the row order.
            If ro.IsNull("CodeS") OrElse ro.Field(Of String)("CodeS") = "" Then
                If labels.Any(Function(row) row.Field(Of String)("ID") = ro.Field(Of String)("ID") And
                              row.Field(Of Byte)("CodeI") = ro.Field(Of Byte)("CodeI") And
                              Not row.IsNull("CodeS") AndAlso
                              Not String.IsNullOrEmpty(row.Field(Of String)("CodeS"))) Then Continue For

            End If

            Dim label As String = ro.Field(Of String)("ID")
            Dim labelString As String = ""
            Select Case label
                Case "FNC10"
                    labelString = "K"
                Case "FNC20"
                    labelString = "T"
            End Select

            Dim idx As String = "F"
            ' CodeI encodes the column: a value above 100 means a C column keyed by the remainder.
            ' For example, FNC20 with CodeI 105 targets TC5, and FNC10 with CodeI 3 targets KF3.
            Dim num As Integer = ro.Field(Of Byte)("CodeI")
            If num > 100 Then
                idx = "C"
                num = num Mod 100
            End If
            Dim target As DataGridViewColumn = dgvFunctionKey.Columns(labelString + idx + num.ToString)
            ' A null or empty DataS leaves the designer's header text in place.
            If ro.IsNull("DataS") Then Continue For
            If ro.Field(Of String)("DataS") = "" Then Continue For
            target.HeaderText = ro.Field(Of String)("DataS")
        Next
        ' KF2 is hidden after the captions are applied, so any caption given to it is cleared by
        ' DisableColumn.
        DisableColumn(KF2)

        'CheckBox
        Dim checkBoxText As String = ""
        'KF3,KC3
        Dim wkUserInput As DataRow() = funcs.Select("[ID] = 'WKU10'")
        If wkUserInput.Length > 0 Then
            ' The CodeI 0 row picks the caption: 2 is birth-date clear, 1 is name clear, 0 hides
            ' both columns, and other values leave the headers as designed. Whenever any WKU10 row
            ' exists, a CodeI 0 row must exist too, because the FirstOrDefault result is
            ' dereferenced directly.
            Select Case wkUserInput.FirstOrDefault(Function(row) row.Field(Of Byte)("CodeI") = 0).Field(Of Short)("DataI")
                Case 2
                    checkBoxText = "生年月日クリア"
                    KF3.HeaderText = checkBoxText
                    KC3.HeaderText = checkBoxText
                Case 1
                    checkBoxText = "カナ氏名クリア"
                    ' For the name-clear caption, a CodeI 2 row with DataI 1 switches the katakana
                    ' カナ to hiragana かな. That row must exist in this case for the same reason.
                    If wkUserInput.FirstOrDefault(Function(row) row.Field(Of Byte)("CodeI") = 2).Field(Of Short)("DataI") = 1 Then
                        checkBoxText = checkBoxText.Replace("カナ", "かな")
                    End If
                    KF3.HeaderText = checkBoxText
                    KC3.HeaderText = checkBoxText
                Case 0
                    DisableColumn(KF3)
                    DisableColumn(KC3)
            End Select
        End If

        'TF3,TC3
        Dim wkUserCheck As DataRow() = funcs.Select("[ID] = 'WKU20'")
        If wkUserCheck.Length > 0 Then
            ' Same rules as for WKU10, applied to TF3 and TC3 from the WKU20 rows.
            Select Case wkUserCheck.FirstOrDefault(Function(row) row.Field(Of Byte)("CodeI") = 0).Field(Of Short)("DataI")
                Case 2
                    checkBoxText = "生年月日クリア"
                    TF3.HeaderText = checkBoxText
                    TC3.HeaderText = checkBoxText
                Case 1
                    checkBoxText = "カナ氏名クリア"
                    If wkUserCheck.FirstOrDefault(Function(row) row.Field(Of Byte)("CodeI") = 2).Field(Of Short)("DataI") = 1 Then
                        checkBoxText = checkBoxText.Replace("カナ", "かな")
                    End If
                    TF3.HeaderText = checkBoxText
                    TC3.HeaderText = checkBoxText
                Case 0
                    DisableColumn(TF3)
                    DisableColumn(TC3)
            End Select
        End If

        ' Runs after the columns are disabled above, so the default tick-all in rowCheckAll skips
        ' the hidden and read-only cells just set.
        DataGridView1_LoadSettingData()

        selectAll.DefaultCellStyle.BackColor = My.Forms.設定_Basis.BUTTON_BACK_COLOR
        selectAll.DefaultCellStyle.SelectionBackColor = My.Forms.設定_Basis.BUTTON_FORCUS_BACK_COLOR
        removeAll.DefaultCellStyle.BackColor = My.Forms.設定_Basis.BUTTON_BACK_COLOR
        removeAll.DefaultCellStyle.SelectionBackColor = My.Forms.設定_Basis.BUTTON_FORCUS_BACK_COLOR

        '表示位置・大きさの初期化
        scrollableLeft = dgvFunctionKey.GetColumnDisplayRectangle(removeAll.Index, True).Right + dgvFunctionKey.Left
        ' SumColumnWidth counts only visible columns, so these widths must be taken after the
        ' columns are hidden. Together with scrollableLeft they anchor the caption boxes that
        ' DataGridView1_Scroll repositions.
        txtKijitsuzenMaxWidth = SumColumnWidth(KF1.Index, KC11.Index) + 1
        txtKizenSubMaxWidth = SumColumnWidth(KF1.Index, KF11.Index) + 1     '標準幅
        txtTouSubMaxWidth = SumColumnWidth(TF1.Index, TF11.Index) + 1
        ' Mono's AutoSize leaves the header padding (where the caption boxes sit) and the wrapped
        ' text out of the header height, so the boxes would cover the first row; measured here.
        Dim hdrStyle As DataGridViewCellStyle = dgvFunctionKey.ColumnHeadersDefaultCellStyle
        Dim hdrHeight As Integer = dgvFunctionKey.ColumnHeadersHeight
        For Each col As DataGridViewColumn In dgvFunctionKey.Columns
            ' Each visible header needs its padding plus 6 plus the height of its text wrapped to
            ' the column width less 6. For example, padding 20 and two text lines of 15 give 56.
            ' The tallest header wins, and the result never drops below the current height.
            If col.Visible Then hdrHeight = Math.Max(hdrHeight, hdrStyle.Padding.Vertical + 6 + TextRenderer.MeasureText(col.HeaderText, hdrStyle.Font, New Size(col.Width - 6, 0), TextFormatFlags.WordBreak).Height)
        Next
        ' Resizing is disabled so that AutoSize does not recompute the measured height afterwards.
        dgvFunctionKey.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dgvFunctionKey.ColumnHeadersHeight = hdrHeight

    End Sub

    Private Sub setCellDisabled(ByVal pCell As DataGridViewCell)
        ' KC3's default back colour serves as the disabled colour, and ReadOnly makes rowCheckAll
        ' skip the cell.
        pCell.Style.BackColor = KC3.DefaultCellStyle.BackColor
        pCell.ReadOnly = True
    End Sub

    ''' <summary>
    ''' ReadOnly keeps rowCheckAll from ticking the column's cells, and because the column is no
    ''' longer Visible, DisplayToMaster deletes its stored rows on save.
    ''' </summary>
    Private Sub DisableColumn(ByVal col As DataGridViewColumn)
        col.ReadOnly = True
        col.Visible = False
        col.HeaderText = ""
    End Sub

    '指定範囲の列の表示幅を計算し、返す
    Private Function SumColumnWidth(ByVal startIndex As Integer, ByVal endIndex As Integer) As Integer
        ' Both indexes are inclusive and hidden columns add nothing. For example, widths 60, 60
        ' and a hidden 80 give 120.
        Dim result As Integer = 0
        For idx As Integer = startIndex To endIndex
            Dim col As DataGridViewColumn = dgvFunctionKey.Columns(idx)
            If col.Visible = False Then Continue For
            result += col.Width
        Next
        Return result
    End Function

#Region "設定の取得"

    Private Sub DataGridView1_LoadSettingData()
        ' Every editable check box starts ticked, and the stored rows read below then override
        ' individual cells, so a key with no stored row shows as allowed.
        For count As Integer = labelBottom To dgvFunctionKey.RowCount - 1
            rowCheckAll(count, True)
        Next

        Dim adapters As DbDataAdapter() = GetMasterAdapters()
        Dim ds As New DataSet
        Try
            ' Only the first adapter's data fills the grid, and every adapter is disposed even if
            ' Fill throws.
            adapters(0).Fill(ds)
        Finally
            For Each adapter In adapters
                adapter.Dispose()
            Next
        End Try
        Dim view As DataView = ds.Tables(0).DefaultView
        ' Sorting by CodeS keeps each group's rows together, so the grid row search below runs
        ' once per group.
        view.Sort = "CodeS, ID, CodeI"

        Dim rowView As DataRowView
        Dim gridRow As DataGridViewRow = Nothing
        Dim labelTarget As String = Nothing
        For Each rowView In view
            ' ToString turns DBNull into an empty string. When the group changes, the grid row is
            ' searched by name, and rows for groups not shown in the grid are skipped because
            ' gridRow stays Nothing.
            If labelTarget <> rowView("CodeS").ToString Then
                labelTarget = rowView("CodeS").ToString
                gridRow = Nothing
                For Each row As DataGridViewRow In dgvFunctionKey.Rows
                    If row.Cells(GroupName.Index).Value.ToString = labelTarget Then
                        gridRow = row
                        Exit For
                    End If
                Next
            End If
            If gridRow Is Nothing Then Continue For


            Dim funcs As String = "K"

            ' GRF10 maps to the K columns and GRF20 to the T columns, and any other ID falls back
            ' to K.
            Select Case rowView("ID").ToString
                Case "GRF10"
                    funcs = "K"
                Case "GRF20"
                    funcs = "T"
            End Select

            ' CodeI uses the same encoding as the captions, so GRF10 with CodeI 111 sets KC11. A
            ' name with no matching column makes the Cells lookup throw.
            Dim num As Integer = rowView("CodeI")
            Dim idx As String = "F"
            If num > 100 Then
                idx = "C"
                num = num Mod 100
            End If
            Dim targetName As String = funcs + idx + num.ToString
            ' Stored as a Boolean like rowCheckAll's values; Mono's check box cell shows a number as unchecked.
            gridRow.Cells(targetName).Value = (CInt(rowView("DataI")) <> 0)
        Next

        ' Cleared last because rowCheckAll and the value assignments above raise CellValueChanged,
        ' which sets changed.
        changed = False
    End Sub

#End Region

#Region "値更新"

    ''' <summary>
    ''' True when the grid has been edited since the last load or successful save, and also left
    ''' True after a failed save.
    ''' </summary>
    Private changed As Boolean = False

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFunctionKey.CellContentClick
        ' Rows above labelBottom are ignored, and each select or remove button acts only on its
        ' own row.
        If e.RowIndex < labelBottom Then
            Exit Sub
        End If
        Select Case e.ColumnIndex
            Case selectAll.Index
                rowCheckAll(e.RowIndex, True)
            Case removeAll.Index
                rowCheckAll(e.RowIndex, False)
        End Select

    End Sub

    Private Sub rowCheckAll(ByVal rowIndex As Integer, ByVal value As Boolean)
        ' Only check box cells that are not read-only change, so disabled level-20 cells and
        ' hidden columns keep their values.
        For Each cell As DataGridViewCheckBoxCell In dgvFunctionKey.Rows(rowIndex).Cells.OfType(Of DataGridViewCheckBoxCell)
            If cell.ReadOnly Then Continue For
            cell.Value = value
        Next
    End Sub

    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFunctionKey.CellValueChanged
        ' A RowIndex of -1 is the header row.
        If e.RowIndex = -1 Then Exit Sub
        If e.RowIndex < labelBottom Then Exit Sub
        ' Editing an F3 or F4 column copies the value to its C3 or C4 partner. The copy raises
        ' CellValueChanged again for the C column, which only sets changed, so the sync does not
        ' loop.
        Select Case e.ColumnIndex
            Case KF3.Index
                syncCheck(e.RowIndex, KF3.Index, KC3.Index)
            Case KF4.Index
                syncCheck(e.RowIndex, KF4.Index, KC4.Index)
            Case TF3.Index
                syncCheck(e.RowIndex, TF3.Index, TC3.Index)
            Case TF4.Index
                syncCheck(e.RowIndex, TF4.Index, TC4.Index)
        End Select

        changed = True
    End Sub

    Private Sub syncCheck(ByVal rowIndex As Integer, ByVal fromIndex As Integer, ByVal toIndex As Integer)
        With dgvFunctionKey.Rows(rowIndex)
            ' The raw value is copied, and a read-only target cell still accepts this programmatic
            ' set.
            .Cells(toIndex).Value = .Cells(fromIndex).Value
        End With
    End Sub

    ''' <summary>
    ''' Each adapter from GetMasterAdapters gets its own transaction: the stored GRF rows are read,
    ''' the grid is applied with DisplayToMaster, and only the changed rows are sent. A failure is
    ''' recorded in fatalError, and the remaining adapters are still tried.
    ''' </summary>
    Private Sub UpdateFunctionEnable()
        Dim adapters As DbDataAdapter() = GetMasterAdapters()
        Dim fatalError As Boolean = False

        For Each adapter In adapters
            If adapter Is Nothing Then Continue For
            Dim trans As DbTransaction = Nothing
            Dim con As DbConnection = Nothing
            Try
                Dim ds As New DataSet
                con = adapter.SelectCommand.Connection
                ' The connection is opened here if it is closed, and it is closed again in
                ' Finally.
                If con.State = ConnectionState.Closed Then con.Open()
                trans = con.BeginTransaction()
                adapter.SelectCommand.Transaction = trans
                adapter.Fill(ds)
                Dim people As DataTable = ds.Tables(0)
                DisplayToMaster(people)
                Dim updatePeople As DataTable = people.GetChanges()

                ' Continue For still runs the Finally block, which disposes the uncommitted
                ' transaction and closes the connection.
                If updatePeople Is Nothing OrElse updatePeople.Rows.Count = 0 Then Continue For
                ' The commands are built on the same connection and enlisted in the same
                ' transaction as the select. Update then runs insert, update or delete for each
                ' row according to the row state DisplayToMaster left.
                adapter.InsertCommand = CreateMasterInsertCommand(con)
                adapter.InsertCommand.Transaction = trans
                adapter.UpdateCommand = CreateMasterUpdateCommand(con)
                adapter.UpdateCommand.Transaction = trans
                adapter.DeleteCommand = CreateMasterDeleteCommand(con)
                adapter.DeleteCommand.Transaction = trans

                adapter.Update(updatePeople)

                trans.Commit()
            Catch ex As DBConcurrencyException
                trans.Commit()
                fatalError = True
            Catch ex As DbException
                ' changed is set True so the caller reports the failure.
                fatalError = True
                ' trans is Nothing when the failure happened before BeginTransaction.
                If trans IsNot Nothing Then trans.Rollback()
            Finally
                If trans IsNot Nothing Then trans.Dispose()
                adapter.Dispose()
                If con IsNot Nothing Then con.Close()
            End Try
        Next

        ' The outcome of all adapters is folded into changed only after the loop.
        If fatalError Then
            changed = True
            Exit Sub
        End If
        changed = False
    End Sub

    '変更前値取得用
    Private Function GetMasterAdapters() As DbDataAdapter()
        '変更前値取得用
        Dim selectMasterSQL As String = "SELECT [ID], [CodeI], [CodeS], [設定端末], [DataI] FROM [汎用マスタ] WHERE [ID] IN ('GRF10', 'GRF20')"

        '変更前値取得用
        Dim AMasterAdapters As DbDataAdapter() = DB.GetDataAdapter(selectMasterSQL)

        ' Adapter i is paired with DB.GetConnection(i) whenever it lacks a select command or a
        ' connection. Slots that are Nothing stay Nothing, and UpdateFunctionEnable skips them.
        For i = 0 To AMasterAdapters.Length - 1
            If AMasterAdapters(i) Is Nothing Then Continue For
            Try
                Dim conn As DbConnection = Nothing
                Dim selectCmd As DbCommand = AMasterAdapters(i).SelectCommand
                If selectCmd Is Nothing Then
                    conn = DB.GetConnection(i)
                    selectCmd = conn.CreateCommand()
                    AMasterAdapters(i).SelectCommand = selectCmd
                End If
                ' An existing select text is kept, and only an empty one gets the GRF10/GRF20
                ' query.
                If String.IsNullOrEmpty(selectCmd.CommandText) Then selectCmd.CommandText = selectMasterSQL
                If selectCmd.Connection Is Nothing Then
                    If conn Is Nothing Then conn = DB.GetConnection(i)
                    selectCmd.Connection = conn
                End If
            Finally
            End Try
        Next
        Return AMasterAdapters
    End Function

    Private Function CreateMasterInsertCommand(ByVal con As DbConnection) As DbCommand
        Dim comm As DbCommand = con.CreateCommand
        ' UpdateTime comes from the server clock expression. The other values bind from the
        ' changed row through SourceColumn, except @user, which is fixed to the current user.
        comm.CommandText = "INSERT INTO [汎用マスタ] ([ID], [CodeI], [CodeS], [DataI], [UpdateTime], [UpdateUser]) VALUES (@form, @key, @group, @value, " + DB.GetServerNowSql() + ", @user)"

        ' Parameters are added in the order they appear in the SQL, which keeps binding correct
        ' for providers that bind by position.
        Dim formParam As DbParameter = comm.CreateParameter()
        formParam.ParameterName = "@form"
        formParam.SourceColumn = "ID"
        comm.Parameters.Add(formParam)

        Dim keyParam As DbParameter = comm.CreateParameter()
        keyParam.ParameterName = "@key"
        keyParam.SourceColumn = "CodeI"
        comm.Parameters.Add(keyParam)

        Dim groupParam As DbParameter = comm.CreateParameter()
        groupParam.ParameterName = "@group"
        groupParam.SourceColumn = "CodeS"
        comm.Parameters.Add(groupParam)

        Dim dataParam As DbParameter = comm.CreateParameter()
        dataParam.ParameterName = "@value"
        dataParam.SourceColumn = "DataI"
        comm.Parameters.Add(dataParam)

        Dim userParam As DbParameter = comm.CreateParameter()
        userParam.ParameterName = "@user"
        userParam.Value = User.UserID
        comm.Parameters.Add(userParam)

        Return comm
    End Function

    Private Function CreateMasterUpdateCommand(ByVal con As DbConnection) As DbCommand
        Dim comm As DbCommand = con.CreateCommand
        ' Rows are matched on ID, CodeS and CodeI, the same key DisplayToMaster uses to find them.
        comm.CommandText = "UPDATE [汎用マスタ] SET [DataI] = @value, [UpdateTime] = " + DB.GetServerNowSql() + ", [UpdateUser] = @user WHERE [ID] = @form AND [CodeS] = @group AND [CodeI] = @key"

        ' Same ordering rule: @value and @user come first, then the WHERE keys in text order.
        Dim dataParam As DbParameter = comm.CreateParameter()
        dataParam.ParameterName = "@value"
        dataParam.SourceColumn = "DataI"
        comm.Parameters.Add(dataParam)

        Dim userParam As DbParameter = comm.CreateParameter()
        userParam.ParameterName = "@user"
        userParam.Value = User.UserID
        comm.Parameters.Add(userParam)

        Dim formParam As DbParameter = comm.CreateParameter()
        formParam.ParameterName = "@form"
        formParam.SourceColumn = "ID"
        comm.Parameters.Add(formParam)

        Dim groupParam As DbParameter = comm.CreateParameter()
        groupParam.ParameterName = "@group"
        groupParam.SourceColumn = "CodeS"
        comm.Parameters.Add(groupParam)

        Dim keyParam As DbParameter = comm.CreateParameter()
        keyParam.ParameterName = "@key"
        keyParam.SourceColumn = "CodeI"
        comm.Parameters.Add(keyParam)

        Return comm
    End Function

    Private Function CreateMasterDeleteCommand(ByVal con As DbConnection) As DbCommand
        Dim comm As DbCommand = con.CreateCommand
        ' Removes the stored rows that DisplayToMaster marked deleted for hidden columns. The
        ' parameters follow the text order.
        comm.CommandText = "DELETE FROM [汎用マスタ] WHERE [ID] = @form AND [CodeI] = @key AND [CodeS] = @group"

        Dim formParam As DbParameter = comm.CreateParameter()
        formParam.ParameterName = "@form"
        formParam.SourceColumn = "ID"
        comm.Parameters.Add(formParam)

        Dim keyParam As DbParameter = comm.CreateParameter()
        keyParam.ParameterName = "@key"
        keyParam.SourceColumn = "CodeI"
        comm.Parameters.Add(keyParam)

        Dim groupParam As DbParameter = comm.CreateParameter()
        groupParam.ParameterName = "@group"
        groupParam.SourceColumn = "CodeS"
        comm.Parameters.Add(groupParam)

        Return comm
    End Function

    ''' <summary>
    ''' Applies the grid to the fetched table. For each check box column and group row, it finds the
    ''' row keyed by form ID, key number and group name, then inserts or updates DataI as 1 or 0 for
    ''' visible columns and deletes the stored row for hidden ones, leaving row states for
    ''' GetChanges.
    ''' </summary>
    Private Sub DisplayToMaster(ByVal dt As DataTable)
        dt.DefaultView.Sort = "[CodeS], [ID], [CodeI]"
        Dim rows = dgvFunctionKey.Rows

        For Each col As DataGridViewCheckBoxColumn In dgvFunctionKey.Columns.OfType(Of DataGridViewCheckBoxColumn)
            Dim colName As String = col.Name
            Dim form As String = ""
            ' The first letter of the column name picks the form, K for GRF10 and T for GRF20. A
            ' second letter C adds 100 to the number after it, so TC11 becomes GRF20 with key 111
            ' and KF3 becomes GRF10 with key 3.
            Select Case colName.First
                Case "K"c
                    form = "GRF10"
                Case "T"c
                    form = "GRF20"
            End Select
            ' Every check box column name must be two letters followed by digits, or Byte.Parse
            ' throws.
            Dim key As Byte = Byte.Parse(colName.Substring(2))
            If colName(1) = "C"c Then
                key += 100
            End If
            For Each row As DataGridViewRow In rows
                If row.Index < labelBottom Then
                    Continue For
                End If
                Dim rowGroupName As String = row.Cells("GroupName").Value.ToString()
                ' Single quotes in the group name are doubled so the DataTable.Select filter stays
                ' valid, for example a'b becomes a''b.
                Dim target As DataRow = dt.Select("[ID] = '" + form + "' AND [CodeI] = " + key.ToString + " AND [CodeS] = '" + rowGroupName.Replace("'", "''") + "'").FirstOrDefault
                ' Visibility decides, not read-only state, so a disabled level-20 cell in a
                ' visible column is still saved with its current value.
                If col.Visible Then
                    If target Is Nothing Then
                        target = dt.NewRow()
                        target.SetField("ID", form)
                        target.SetField("CodeI", key)
                        target.SetField("CodeS", rowGroupName)
                        dt.Rows.Add(target)
                    End If
                    Dim datas As Int16 = 1
                    ' The cell value is converted to Boolean at run time, and a Nothing value
                    ' counts as False and is saved as 0.
                    If row.Cells(col.Index).Value Then
                        datas = 1
                    Else
                        datas = 0
                    End If
                    target.SetField("DataI", datas)
                Else
                    If target IsNot Nothing Then
                        ' Delete marks a fetched row as Deleted, so Update sends the DELETE
                        ' command for it.
                        target.Delete()
                    End If
                End If
            Next row
        Next col

    End Sub

    Private Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        ' Cancel leaves both the grid and changed untouched.
        If MessageBox.Show("設定を更新します。", "ファンクションキー設定", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' The form stays disabled during the save, so no edit or second click can run in the
        ' middle of it.
        Enabled = False
        Cursor = Cursors.WaitCursor
        UpdateFunctionEnable()
        ' changed is True after the call only when UpdateFunctionEnable hit a database error or
        ' conflict, so it doubles as the failure flag here.
        If changed Then
            MessageBox.Show("更新中にエラーが発生しました。")
        Else
            MessageBox.Show("更新が完了しました。", "ファンクションキー設定", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Cursor = Cursors.Default
        Enabled = True
    End Sub
#End Region

#Region "Form操作関連"
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The prompt appears only when changed is set. Either answer lets the form close, and after a
    ''' Yes the form closes even if the save fails, with no message.
    ''' </summary>
    Private Sub Fキー設定_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not changed Then Exit Sub
        If MessageBox.Show("保存されていないデータがあります。保存しますか？", "ファンクションキー設定", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Exit Sub
        End If

        UpdateFunctionEnable()
        Exit Sub
    End Sub

    Private txtKijitsuzenMaxWidth As Integer = 0
    Private txtKizenSubMaxWidth As Integer = 0
    Private txtTouSubMaxWidth As Integer = 0
    Private scrollableLeft As Integer = 0
    Private labelBottom As Integer = 0
    ''' <summary>
    ''' Keeps the header caption boxes aligned with the columns during horizontal scrolling: boxes
    ''' over the scrolled columns shrink by the scroll offset, and the boxes to their right follow.
    ''' </summary>
    Private Sub DataGridView1_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvFunctionKey.Scroll
        If e.ScrollOrientation <> ScrollOrientation.HorizontalScroll Then Exit Sub
        Dim scrollableRight As Integer = dgvFunctionKey.Right
        Dim toujitsuLeft As Integer
        Dim rightEdge As Integer

        ' For example, a maximum width of 500 scrolled by 120 gives 380, and the T box then starts
        ' 379 pixels right of scrollableLeft.
        Dim kijitsuzenWidth As Integer = txtKijitsuzenMaxWidth - e.NewValue
        txtKijitsuzen.Width = kijitsuzenWidth
        toujitsuLeft = scrollableLeft + kijitsuzenWidth - 1
        Dim toujitsuWidth As Integer = scrollableRight - toujitsuLeft
        txtToujitsu.Width = toujitsuWidth
        txtToujitsu.Left = toujitsuLeft - 1

        txtKizenSub.Width = txtKizenSubMaxWidth - e.NewValue
        rightEdge = txtKizenSub.Right
        ' The box over the KC columns keeps a fixed width, all K columns minus the KF ones plus 1.
        ' It is pinned at scrollableLeft once the KF box has scrolled out of view.
        txtKizenSubCtrl.Width = txtKijitsuzenMaxWidth - txtKizenSubMaxWidth + 1
        txtKizenSubCtrl.Left = (If(rightEdge <= scrollableLeft, scrollableLeft, rightEdge)) - 1

        ' The TF caption box is capped by the width left for the T area.
        txtTouSub.Width = If(toujitsuWidth > txtTouSubMaxWidth, txtTouSubMaxWidth, toujitsuWidth)
        txtTouSub.Left = toujitsuLeft - 1

        rightEdge = txtTouSub.Right
        txtTouSubCtrl.Width = scrollableRight - rightEdge
        ' A leftover one-pixel width is collapsed to zero.
        If txtTouSubCtrl.Width = 1 Then txtTouSubCtrl.Width = 0

        txtTouSubCtrl.Left = rightEdge - 1

        Refresh()

    End Sub

    Private Sub txtKijitsuzen_Enter(sender As Object, e As EventArgs) _
        Handles txtKizenSubCtrl.Enter, txtKizenSub.Enter, _
                txtKijitsuzen.Enter, txtTouSub.Enter, txtToujitsu.Enter,
                txtTouSubCtrl.Enter
        ' The caption boxes never keep focus, and entering one hands focus back to the grid.
        Call dgvFunctionKey.Focus()
    End Sub

    Private Sub dgvFunctionKey_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvFunctionKey.CurrentCellDirtyStateChanged
        ' Columns at or left of removeAll are skipped. A check box edit is committed at once, so
        ' CellValueChanged and the C-column sync fire on the click rather than when the cell loses
        ' focus.
        If dgvFunctionKey.CurrentCellAddress.X <= removeAll.Index Then Exit Sub
        dgvFunctionKey.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

#End Region

End Class
