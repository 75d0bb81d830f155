' Edits the polling-district grid and the related jurisdiction tables, then writes them all back
' in one database transaction. Initialize loads election kinds, then all ten tables, into the
' inherited Data* lists and fills DgvPolls from DataPolls. DecisionData validates the grid,
' rebuilds DataPolls and calls saveToDatabase, which deletes and reinserts every table. Other
' buttons open child forms that edit the shared Data* lists, and holding Ctrl swaps some buttons
' to alternate actions. Option Compare Text only affects =, <> and Like on strings; most
' comparisons here use String.Equals, which stays ordinal and case-sensitive.
Option Compare Text

Imports System.IO
Imports System.Text

Partial Public Class マスタ登録_管轄区
    Inherits マスタ登録_管轄区Basis

    ''' <summary>
    ''' Holds per-column settings for CSV items; every field starts with a default, and MaxLength
    ''' starts at Integer.MinValue rather than zero.
    ''' </summary>
    Private Shadows Class csvItemInfo
        Public GridColumnName As String = String.Empty
        Public FixText As String = String.Empty
        Public MaxLength As Integer = Integer.MinValue
    End Class

    ''' <summary>
    ''' The "\n" is a literal backslash and n, not a line break; Form_Load replaces it with vbLf so
    ''' the Ctrl caption of BtnToAccept shows on two lines.
    ''' </summary>
    Private Const CONTROL_BUTTON_TEXT_TOACCEPT As String = "共通投票所の\n設定"
    ''' <summary>
    ''' This value is added to the button's font size in Form_Load, so the Ctrl variant is one unit
    ''' smaller; for example, a 9-point font becomes 8-point.
    ''' </summary>
    Private Const CONTROL_BUTTON_FONTSIZE_TOACCEPT As Single = -1

    ''' <summary>
    ''' Slot 0 holds the normal caption captured in Form_Load and slot 1 holds the Ctrl caption;
    ''' changeButtonView picks the slot from the Ctrl state, and BtnToAccept_Click compares against
    ''' slot 1 to decide which form to open.
    ''' </summary>
    Private TOACCEPT_TEXT() As String = New String() {Nothing, Nothing}
    ''' <summary>
    ''' These are paired with TOACCEPT_TEXT: slot 0 is the designer font and slot 1 is the smaller
    ''' copy built in Form_Load.
    ''' </summary>
    Private TOACCEPT_FONT() As Font = New Font() {Nothing, Nothing}
    Private TOACCEPT_FOCUSFONT() As Font = New Font() {Nothing, Nothing}
    
    ''' <summary>
    ''' This is the current way of setting elections that cannot be held, read from AppGlobal.System
    ''' in Initialize and changed only by ShowFormElection after the new value is saved.
    ''' </summary>
    Private mWayOffNoElection As WayOfNoElectionKind = WayOfNoElectionKind.NONE

    ''' <summary>
    ''' Both paths are handed to the backup dialog and read back when it closes, so each time it
    ''' opens it starts from the last paths the user chose.
    ''' </summary>
    Private mBackupFilePathToSave As String = Nothing
    Private mBackupFilePathToRead As String = Nothing

    ''' <summary>
    ''' This is a pattern string passed with the current time to AppGlobal.Format.ToGG, and the
    ''' result becomes the suggested file name in ShowSaveCsv.
    ''' </summary>
    Private Const EXPORT_CSV_DEFAULT_FILENAME As String = "投票区情報yyyyMMdd"
    Private Const EXPORT_CSV_DELIMITER_CHAR As Char = ","c
    ''' <summary>
    ''' Any comma inside a cell value is replaced with this full-width comma, so a value can never
    ''' split into two CSV fields; values are not quoted.
    ''' </summary>
    Private Const EXPORT_CSV_DELIMITER_CHAR_SUBSTITUTE As Char = "，"c
    
    ''' <summary>
    ''' Opens the editor for elections that cannot be held, in the mode intKind asks for. Switching
    ''' between the counting-district mode and the constituency mode needs the user's consent and
    ''' wipes the existing data first. A NONE request is turned into a concrete mode before anything
    ''' is saved.
    ''' </summary>
    Public Sub ShowFormElection(ByVal intKind As WayOfNoElectionKind)
        Dim blnIsClearNoElectionData As Boolean = False

        ' The two explicit modes only ask for confirmation when switching from the other mode;
        ' asking for the current mode goes straight on to open its form.
        Select Case intKind
            Case WayOfNoElectionKind.CONSTITUENCY
                If Me.mWayOffNoElection = WayOfNoElectionKind.COUNTING Then
                    If Not Me.ShowQuestionBox(Me, "不可能選挙の設定方法を、開票区ごとの指定から選挙区ごとの指定に変更します。↓現在の設定は初期化されます。↓設定方法を変更しますか？", False) Then
                        Exit Sub
                    End If
                    blnIsClearNoElectionData = True
                End If
            Case WayOfNoElectionKind.COUNTING
                If Me.mWayOffNoElection = WayOfNoElectionKind.CONSTITUENCY Then
                    If Not Me.ShowQuestionBox(Me, "不可能選挙の設定方法を、選挙区ごとの指定から開票区ごとの指定に変更します。↓現在の設定は初期化されます。↓設定方法を変更しますか？", False) Then
                        Exit Sub
                    End If
                    blnIsClearNoElectionData = True
                End If
            Case WayOfNoElectionKind.NONE
                ' Existing rows in 不可能選挙マスタ force the counting-district mode, as do counting
                ' districts with no constituencies; only when neither applies is the user asked to
                ' choose.
                If Me.hasNoElectionData Then
                    intKind = WayOfNoElectionKind.COUNTING
                Else
                    If Me.DataCounting.Count > 0 AndAlso Me.DataConstituency.Count = 0 Then
                        intKind = WayOfNoElectionKind.COUNTING
                    Else
                        Dim ofrm As マスタ登録_不可能選挙設定方法選択 = New マスタ登録_不可能選挙設定方法選択
                        ofrm.ShowDialog(Me)
                        ' If the selection dialog is closed without a choice, intKind stays NONE.
                        ' When the current mode is also NONE, nothing below saves, closes or opens
                        ' anything.
                        If ofrm.SelectKind <> WayOfNoElectionKind.NONE Then
                            intKind = ofrm.SelectKind
                        End If
                        If Not ofrm.IsDisposed Then ofrm.Dispose()
                        ofrm = Nothing
                    End If
                End If
        End Select

        ' Clearing happens before the new mode is saved, so if the DELETE fails the old mode and
        ' its data stay as they were.
        If blnIsClearNoElectionData Then
            If Not Me.clearNoElectionData() Then Exit Sub
        End If

        ' The old data is cleared before the new mode is saved. A save error is shown, and no
        ' form opens.
        If Me.mWayOffNoElection <> intKind Then
            Try
                ' The global setting is set first because SaveWayOfSetNoElection takes only the
                ' connection; each catch below puts the old value back, so memory and database
                ' stay in step.
                AppGlobal.System.WayOfNoElection = intKind
                AppGlobal.System.SaveWayOfSetNoElection(AppGlobal.DB)
            Catch oe As MessageDialogErrorException
                AppGlobal.System.WayOfNoElection = Me.mWayOffNoElection
                Me.ShowErrorBox(AppGlobal.User, "不可能選挙の設定方法の保存中にエラーが発生しました。", oe, oe.SqlString)
                Exit Sub
            Catch ex As Exception
                AppGlobal.System.WayOfNoElection = Me.mWayOffNoElection
                Me.ShowErrorBox(AppGlobal.User, "不可能選挙の設定方法の保存中にエラーが発生しました。", ex)
                Exit Sub
            End Try
        End If

        ' This only runs on a real switch away from a mode that was set. It finds the first owned
        ' form that belongs to the old mode, closes it and disposes it.
        If Me.mWayOffNoElection <> intKind And Me.mWayOffNoElection <> WayOfNoElectionKind.NONE Then
            Dim ofrmCloseTarget As Form = Nothing
            For i As Integer = 0 To Me.OwnedForms.Length - 1
                Select Case Me.mWayOffNoElection
                    Case WayOfNoElectionKind.COUNTING
                        If TypeOf Me.OwnedForms(i) Is マスタ登録_不可能選挙 Then
                            ofrmCloseTarget = Me.OwnedForms(i)
                            Exit For
                        End If
                    Case WayOfNoElectionKind.CONSTITUENCY
                        If TypeOf Me.OwnedForms(i) Is マスタ登録_不可能選挙選挙区 Then
                            ofrmCloseTarget = Me.OwnedForms(i)
                            Exit For
                        End If
                End Select
            Next
            If ofrmCloseTarget IsNot Nothing Then
                ofrmCloseTarget.Close()
                If Not ofrmCloseTarget.IsDisposed Then ofrmCloseTarget.Dispose()
                ofrmCloseTarget = Nothing
            End If
        End If

        ' The field is updated only after a successful save, because every earlier failure path
        ' exits with the old mode still in place.
        Me.mWayOffNoElection = intKind

        ' Each editor runs as a modal dialog owned by this form and is disposed here once it
        ' closes; a NONE mode opens nothing.
        Select Case Me.mWayOffNoElection
            Case WayOfNoElectionKind.COUNTING
                Dim ofrm As マスタ登録_不可能選挙 = New マスタ登録_不可能選挙()
                ofrm.ShowDialog(Me)
                If Not ofrm.IsDisposed Then ofrm.Dispose()
                ofrm = Nothing
            Case WayOfNoElectionKind.CONSTITUENCY
                Dim ofrm As マスタ登録_不可能選挙選挙区 = New マスタ登録_不可能選挙選挙区()
                ofrm.ShowDialog(Me)
                If Not ofrm.IsDisposed Then ofrm.Dispose()
                ofrm = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Validates every grid row in order and stops at the first error, which InputError reports
    ''' against the failing cell. DataPolls is replaced, and saveToDatabase runs, only when every
    ''' row passes. The return value is False on any validation or save failure.
    ''' </summary>
    Protected Overrides Function DecisionData() As Boolean
        Dim sglTransactionCount As Integer = 0
        ' The uncommitted new row at the bottom of the grid is not counted, so a grid with only
        ' that row fails with the "at least one" message.
        For i As Integer = 0 To Me.DgvPolls.RowCount - 1
            If Not Me.DgvPolls.Rows(i).IsNewRow Then sglTransactionCount += 1
        Next
        If sglTransactionCount < 1 Then
            Me.ShowInformationBox(Me, "投票区を1つ以上設定してください。")
            Return False
        End If

        If AppGlobal.DB Is Nothing Then
            Me.ShowErrorBox(AppGlobal.User, "データベース接続用クラスが準備されていません。")
            Return False
        End If
        If Not AppGlobal.DB.IsCreated Then
            Me.ShowErrorBox(AppGlobal.User, "データベース接続が行われていません。")
            Return False
        End If

        Dim isData As Boolean = True

        Dim listPolls As ArrayList = New ArrayList()
        For index As Integer = 0 To Me.DgvPolls.RowCount - 1
            Dim objRow As DataGridViewRow = Me.DgvPolls.Rows(index)
            If objRow.IsNewRow Then Continue For

            Dim strCode As String = Me.GetString(objRow.Cells("ColCode").Value).Trim()
            Dim strName As String = Me.GetString(objRow.Cells("ColName").Value).Trim()

            If String.IsNullOrEmpty(strCode) Then
                Me.InputError(objRow.Index, objRow.Cells("ColCode").ColumnIndex, "#を入力してください。")
                isData = False : Exit For
            ElseIf CommonPollsInfo.IsCodeFormat(strCode) Then
                Me.InputError(objRow.Index, objRow.Cells("ColCode").ColumnIndex, "共通投票所コードで使用される値は#として入力できません。")
                isData = False : Exit For
            End If
            If String.IsNullOrEmpty(strName) Then
                Me.InputError(objRow.Index, objRow.Cells("ColName").ColumnIndex, "#を入力してください。")
                isData = False : Exit For
            End If

            ' Padding happens before the duplicate check, so "7" and "007" clash; for example,
            ' with CodeLengthPolls = 3, "7" is stored as "007".
            strCode = strCode.PadLeft(Me.CodeLengthPolls, "0"c)

            ' Each row is checked only against rows already accepted into listPolls. Exit For here
            ' leaves only this inner loop, which is why isData is tested again just below.
            For indexForDuplication As Integer = 0 To listPolls.Count - 1
                Dim listValue As ArrayList = DirectCast(listPolls(indexForDuplication), ArrayList)
                If strCode.Equals(DirectCast(listValue.Item(0), String)) Then
                    Me.InputError(objRow.Index, objRow.Cells("ColCode").ColumnIndex, "#には重複しない値を入力してください。")
                    isData = False : Exit For
                End If
                If strName.Equals(DirectCast(listValue.Item(1), String)) Then
                    Me.InputError(objRow.Index, objRow.Cells("ColName").ColumnIndex, "#には重複しない値を入力してください。")
                    isData = False : Exit For
                End If
            Next
            If Not isData Then
                Exit For
            End If

            Dim strCounting As String = Me.GetString(objRow.Cells("ColCountingName").Value).Trim()
            Dim strCountingCode As String = String.Empty

            ' A blank counting district is allowed only with a single ward and no counting
            ' districts at all. Otherwise the name must match item 1 of a DataCounting entry, and
            ' its item 0 code is what gets stored.
            If String.IsNullOrEmpty(strCounting) Then
                If AppGlobal.System.PluralWard Or Me.DataCounting.Count > 0 Then
                    Me.InputError(objRow.Index, objRow.Cells("ColCountingName").ColumnIndex, "#を入力してください。")
                    isData = False : Exit For
                End If
            Else
                For indexOfCounting As Integer = 0 To Me.DataCounting.Count - 1
                    Dim listData As ArrayList = DirectCast(Me.DataCounting(indexOfCounting), ArrayList)
                    If strCounting.Equals(DirectCast(listData(1), String)) Then
                        strCountingCode = DirectCast(listData(0), String)
                        Exit For
                    End If
                Next

                If String.IsNullOrEmpty(strCountingCode) Then
                    Me.InputError(objRow.Index, objRow.Cells("ColCountingName").ColumnIndex, "#に使用できない値が入力されています。")
                    isData = False : Exit For
                End If
            End If

            Dim isSpecify As Boolean = CBool(objRow.Cells("ColSpecify").Value)
            ' At most one row per counting-district code may have the specify flag. Rows with a
            ' blank counting district all share the code "", so two such rows with the flag set
            ' also clash.
            If isSpecify Then
                For indexForDuplication As Integer = 0 To listPolls.Count - 1
                    Dim listValue As ArrayList = DirectCast(listPolls(indexForDuplication), ArrayList)
                    If strCountingCode.Equals(DirectCast(listValue.Item(7), String)) AndAlso DirectCast(listValue.Item(8), Boolean) Then
                        Me.InputError(objRow.Index, objRow.Cells("ColSpecify").ColumnIndex, "#は1つの開票区に対して1つしか指定できません。")
                        isData = False : Exit For
                    End If
                Next
            End If
            If Not isData Then
                Exit For
            End If

            ' The list is padded with Nothing up to the grid's column count so items 0 to 9 can be
            ' assigned by index. The ArrayList indexer only replaces existing items, so this needs
            ' at least ten columns.
            Dim valueList As ArrayList = New ArrayList(Me.DgvPolls.ColumnCount)
            For i As Integer = 0 To valueList.Capacity - 1
                valueList.Add(Nothing)
            Next

            valueList(0) = strCode
            valueList(1) = strName
            valueList(2) = Me.GetString(objRow.Cells("ColPlaceName").Value).Trim()
            valueList(3) = Me.GetString(objRow.Cells("ColTimeZone").Value).Trim()
            valueList(4) = Me.GetString(objRow.Cells("ColPlaceAdd").Value).Trim()
            valueList(5) = Me.GetString(objRow.Cells("ColPlaceTel").Value).Trim()
            valueList(6) = Me.GetString(objRow.Cells("ColPlaceFax").Value).Trim()
            valueList(7) = strCountingCode
            valueList(8) = isSpecify
            ' The layout matches what getFromDatabase puts into DataPolls, with item 7 the
            ' counting code, item 8 the specify flag and item 9 the colour. Initialize and
            ' saveToDatabase read the same positions.
            valueList(9) = DirectCast(objRow.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color

            listPolls.Add(valueList)
        Next

        If isData Then
            Me.DataPolls = Me.CopyDataList(listPolls)
        End If

        If isData Then
            isData = Me.saveToDatabase()
        End If

        Return isData
    End Function

    ''' <summary>
    ''' Reloads everything from the database and rebuilds the grid; on False the grid stays empty
    ''' and the buttons are left as they were.
    ''' </summary>
    Protected Overrides Function Initialize() As Boolean
        Me.mWayOffNoElection = AppGlobal.System.WayOfNoElection

        Me.DgvPolls.Rows.Clear()

        If AppGlobal.DB Is Nothing Then
            Me.ShowErrorBox(AppGlobal.User, "データベース接続用クラスが準備されていません。")
            Return False
        End If
        If Not AppGlobal.DB.IsCreated Then
            Me.ShowErrorBox(AppGlobal.User, "データベース接続が行われていません。")
            Return False
        End If

        ' getMasterData must succeed before getFromDatabase runs, and getFromDatabase must run
        ' before the code column's MaxInputLength is set, because it reads CodeLengthPolls from
        ' 目次マスタ.
        Dim isData As Boolean = Me.getMasterData()
        If isData Then
            isData = Me.getFromDatabase()
        End If

        If isData Then
            DirectCast(Me.DgvPolls.Columns("ColCode"), DataGridViewTextBoxColumn).MaxInputLength = Me.CodeLengthPolls

            For index As Integer = 0 To Me.DataPolls.Count - 1
                Dim listValue As ArrayList = DirectCast(Me.DataPolls(index), ArrayList)

                ' The grid was cleared above, so the row added for DataPolls(index) always lands
                ' at position index.
                Me.DgvPolls.Rows.Add()
                Dim objRow As DataGridViewRow = Me.DgvPolls.Rows(index)

                objRow.Cells("ColCode").Value = DirectCast(listValue.Item(0), String)
                objRow.Cells("ColName").Value = DirectCast(listValue.Item(1), String)
                objRow.Cells("ColPlaceName").Value = DirectCast(listValue.Item(2), String)
                objRow.Cells("ColTimeZone").Value = DirectCast(listValue.Item(3), String)
                objRow.Cells("ColPlaceAdd").Value = DirectCast(listValue.Item(4), String)
                objRow.Cells("ColPlaceTel").Value = DirectCast(listValue.Item(5), String)
                objRow.Cells("ColPlaceFax").Value = DirectCast(listValue.Item(6), String)
                objRow.Cells("ColSpecify").Value = DirectCast(listValue.Item(8), Boolean)
                ' The stored counting code is turned back into its display name, the reverse of
                ' the lookup in DecisionData; a code with no matching counting district shows as
                ' blank.
                Dim strCounting As String = DirectCast(listValue.Item(7), String)
                Dim strCountingName As String = String.Empty
                For indexOfCounting As Integer = 0 To Me.DataCounting.Count - 1
                    Dim listData As ArrayList = DirectCast(Me.DataCounting(indexOfCounting), ArrayList)
                    If strCounting.Equals(DirectCast(listData.Item(0), String)) Then
                        strCountingName = DirectCast(listData.Item(1), String)
                        Exit For
                    End If
                Next
                objRow.Cells("ColCountingName").Value = strCountingName
                DirectCast(objRow.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color = DirectCast(listValue.Item(9), Color)
            Next

            ' Backup depends on the user level. The constituency and ward buttons are enabled when
            ' there are several wards or any counting district. The elections button is visible
            ' under the same condition but only enabled when counting districts exist.
            Me.BtnBackup.Enabled = Not AppGlobal.User.IsLevelReader(False)
            Me.BtnToAccept.Enabled = True
            Me.BtnToCounting.Enabled = True
            Me.BtnToConstituency.Enabled = (AppGlobal.System.PluralWard OrElse Me.DataCounting.Count > 0)
            Me.BtnToWard.Enabled = (AppGlobal.System.PluralWard OrElse Me.DataCounting.Count > 0)
            Me.BtnToElection.Visible = (AppGlobal.System.PluralWard OrElse Me.DataCounting.Count > 0)
            Me.BtnToElection.Enabled = (Me.DataCounting.Count > 0)
        End If

        Return isData
    End Function

    ''' <summary>
    ''' The backup dialog may restore the whole database, including the PluralWard setting, so that
    ''' value is recorded before the dialog opens and compared afterwards.
    ''' </summary>
    Private Sub BtnBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBackup.Click
        Dim isControl As Boolean = AppGlobal.System.PluralWard

        Dim ofrm As マスタ登録_管轄区バックアップ = New マスタ登録_管轄区バックアップ(Me.mBackupFilePathToSave, Me.mBackupFilePathToRead)
        ofrm.ShowDialog(Me)

        Me.mBackupFilePathToSave = ofrm.FilePathToBackup
        Me.mBackupFilePathToRead = ofrm.FilePathToRestore

        Dim isChangeWard As Boolean = (AppGlobal.System.PluralWard <> isControl)

        Dim isRestore As Boolean = ofrm.IsExecutedRestore
        ofrm.Dispose()
        ofrm = Nothing

        ' A change in PluralWard makes this form close and the login form close with mCloseFlg
        ' set. Otherwise a restore that did not change it only reloads the screen through
        ' ViewInitialize.
        If isChangeWard Then
            Me.ShowInformationBox(Me, "保存された設定を反映するために " & My.Resources.Title & " を終了します。")
            Me.Close()

            Login.mCloseFlg = True
            AppGlobal.LoginRef.Close()
        ElseIf isRestore Then
            Me.ViewInitialize()
        End If
    End Sub

    Private Sub BtnToAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnToAccept.Click
        Dim result As DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' The caption shown when the button was clicked decides the form: the Ctrl caption opens
        ' the common polling place settings, and the normal caption opens the acceptance place
        ' settings.
        If Me.BtnToAccept.Text.Equals(Me.TOACCEPT_TEXT(1)) Then
            Dim ofrm As マスタ登録_管轄区共通投票所設定 = New マスタ登録_管轄区共通投票所設定()
            result = ofrm.ShowDialog(Me)
            If Not ofrm.IsDisposed Then ofrm.Dispose()
            ofrm = Nothing
        Else
            Dim ofrm As マスタ登録_管轄区受付場所設定 = New マスタ登録_管轄区受付場所設定()
            result = ofrm.ShowDialog(Me)
            If Not ofrm.IsDisposed Then ofrm.Dispose()
            ofrm = Nothing
        End If

        ' The normal, non-Ctrl button view is restored after the dialog closes, whatever the user
        ' did in it.
        Me.changeButtonView(False)
    End Sub
    Private Sub BtnToConstituency_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnToConstituency.Click
        Dim ofrm As マスタ登録_管轄区選挙区設定 = New マスタ登録_管轄区選挙区設定()
        Dim result As DialogResult = ofrm.ShowDialog(Me)
        If Not ofrm.IsDisposed Then ofrm.Dispose()
        ofrm = Nothing
    End Sub
    ''' <summary>
    ''' This handles the single-ward case where at most one counting district exists, so
    ''' polling-district rows follow a rename, addition or removal of that district.
    ''' </summary>
    Private Sub BtnToCounting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnToCounting.Click
        Dim strCountingCodeOfSingle As String = Nothing
        If Not (AppGlobal.System.PluralWard) AndAlso Me.DataCounting.Count = 1 Then
            ' Item 1 of a DataCounting entry is the district name, which is what the grid's
            ' ColCountingName cells hold, despite the variable's name.
            strCountingCodeOfSingle = DirectCast(DirectCast(Me.DataCounting(0), ArrayList).Item(1), String)
        End If
        Dim ofrm As マスタ登録_管轄区開票区設定 = New マスタ登録_管轄区開票区設定()
        Dim result As DialogResult = ofrm.ShowDialog(Me)
        If Not ofrm.IsDisposed Then ofrm.Dispose()
        ofrm = Nothing

        If Not AppGlobal.System.PluralWard AndAlso Me.DataCounting.Count <= 1 Then
            Dim strCounting As String = String.Empty
            If Me.DataCounting.Count = 1 Then strCounting = DirectCast(DirectCast(Me.DataCounting(0), ArrayList).Item(1), String)
            ' Rows are updated only if the single district's name changed. A row is updated when
            ' its cell is blank or shows the old name. For example, if "A" is renamed to "B", rows
            ' showing "A" or blank become "B"; if "A" is deleted, rows showing "A" become blank.
            If Not strCounting.Equals(strCountingCodeOfSingle) Then
                For index As Integer = 0 To Me.DgvPolls.RowCount - 1
                    Dim objRow As DataGridViewRow = Me.DgvPolls.Rows(index)
                    If objRow.IsNewRow Then Continue For

                    Dim strPlacePolls As String = Me.GetString(objRow.Cells("ColCountingName").Value).Trim()
                    Dim isMatch As Boolean = String.IsNullOrEmpty(strPlacePolls)
                    If Not isMatch AndAlso Not String.IsNullOrEmpty(strCountingCodeOfSingle) Then isMatch = strCountingCodeOfSingle.Equals(strPlacePolls)
                    If isMatch Then
                        objRow.Cells("ColCountingName").Value = strCounting
                    End If
                Next
            End If
        End If
    End Sub
    Private Sub BtnToElection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnToElection.Click
        Me.ShowFormElection(Me.mWayOffNoElection)
    End Sub
    Private Sub BtnToWard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnToWard.Click
        Dim ofrm As マスタ登録_管轄区行政区設定 = New マスタ登録_管轄区行政区設定()
        Dim result As DialogResult = ofrm.ShowDialog(Me)
        If Not ofrm.IsDisposed Then ofrm.Dispose()
        ofrm = Nothing
    End Sub

    ''' <summary>
    ''' Ctrl must be held for this button to be visible. The export view is reset afterwards, as
    ''' after the other dialogs.
    ''' </summary>
    Private Sub BtnExportCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExportCSV.Click
        'CSV出力するファイル名をユーザに選んでもらう
        If Me.ShowSaveCsv = DialogResult.OK Then
            If Me.CreateExportCsvFile Then
                Me.ShowInformationBox(Me, "CSV出力が完了しました。")
            End If
        End If

        Me.changeButtonView(False)
    End Sub

    'CSV出力用のファイル選択ダイアログ表示
    Private Function ShowSaveCsv() As DialogResult
        ' The dialog object keeps its settings between calls, so the folder set at the end of one
        ' export becomes the starting folder of the next.
        With Me.SaveCsvDialog

            ' This falls back to the process's current directory the first time, or whenever the
            ' remembered folder came back empty.
            If String.IsNullOrEmpty(.InitialDirectory) Then
                .InitialDirectory = Directory.GetCurrentDirectory
            End If

            .FileName = AppGlobal.Format.ToGG(Now, EXPORT_CSV_DEFAULT_FILENAME)
            ' FilterIndex is 1-based, so this selects the second entry of the dialog's
            ' designer-set Filter.
            .FilterIndex = 2
            .RestoreDirectory = True

            'ダイアログを表示する
            Dim dlgResult As DialogResult = .ShowDialog()

            'ディレクトリを覚えておく
            .InitialDirectory = IO.Path.GetDirectoryName(.FileName)

            Return dlgResult
        End With
    End Function

    'CSV出力ファイル生成
    Private Function CreateExportCsvFile() As Boolean
        'ファイルオープン
        Dim st As Stream = Nothing, writer As StreamWriter = Nothing
        Try
            Try
                ' OpenFile opens the file the user picked for writing; both a thrown exception and
                ' a Nothing result are reported with the same message.
                st = Me.SaveCsvDialog.OpenFile
            Catch ex As Exception
                Me.ShowInformationBox(Me, "ファイルを使用することができません。")
                Return False
            End Try
            If st Is Nothing Then
                Me.ShowInformationBox(Me, "ファイルを使用することができません。")
                Return False
            End If

            Try
                'ファイル書き込み
                writer = New StreamWriter(st, System.Text.Encoding.Default)
                ' This walks DgvPolls.Rows in row order and skips the uncommitted new row, writing
                ' one CSV line per remaining row.
                For Each r As DataGridViewRow In Me.DgvPolls.Rows
                    'カレント行が空白なら次へ
                    If r.IsNewRow Then Continue For

                    Dim strs() As String = Me.GetDGVRowTexts(r)
                    writer.WriteLine(String.Join(EXPORT_CSV_DELIMITER_CHAR, strs))
                Next
                ' The Return inside this Try still runs the Finally block below, which closes the
                ' writer and then the stream.
                writer.Flush()
                Return True
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "ファイルの作成中にエラーが発生しました。", ex)
                Return False
            End Try
        Finally
            If writer IsNot Nothing Then
                writer.Close()
                writer.Dispose()
            End If

            If st IsNot Nothing Then
                st.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This maps every cell in the row's Cells collection, which follows column index order rather
    ''' than display order, including cells of hidden columns.
    ''' </summary>
    Private Function GetDGVRowTexts(ByVal row As DataGridViewRow) As String()
        Return row.Cells.OfType(Of DataGridViewCell).Select(Function(c) Me.EscapeCsvValue(Me.FormatCellValue(c))).ToArray
    End Function

    'データグリッドビューのセルの書式によってテキスト化した値を返す
    Private Function FormatCellValue(ByVal cell As DataGridViewCell) As String
        ' The format is chosen from the column's CellType. Text cells give their value as is, with
        ' Nothing becoming an empty field, and check boxes give "0" or "1", with an unset value
        ' counting as "0". Colour cells use ColorText, and any other type uses Value.ToString().
        Dim type As Type = Me.DgvPolls.Columns(cell.ColumnIndex).CellType
        If type Is GetType(DataGridViewTextBoxCell) Then
            Return CStr(cell.Value)
        ElseIf type Is GetType(DataGridViewCheckBoxCell) Then
            If Not CBool(cell.Value) Then
                Return "0"
            Else
                Return "1"
            End If
        ElseIf type Is GetType(ControlEditDataGridColorButtonCell) Then
            Return DirectCast(cell, ControlEditDataGridColorButtonCell).ColorText
        Else
            Return cell.Value.ToString()
        End If
    End Function

    'CSV出力される値内にCSVの区切り文字が含まれる場合、対象文字を代替文字に置き換える
    Private Function EscapeCsvValue(ByVal str As String) As String
        ' Nothing and empty strings are returned unchanged; String.Join writes a Nothing element
        ' as an empty field.
        If String.IsNullOrEmpty(str) OrElse Not str.Contains(EXPORT_CSV_DELIMITER_CHAR) Then
            Return str
        End If

        Return str.Replace(EXPORT_CSV_DELIMITER_CHAR, EXPORT_CSV_DELIMITER_CHAR_SUBSTITUTE)
    End Function

    ''' <summary>
    ''' This runs on both key down and key up. While Ctrl is held, KeyData carries the Control
    ''' modifier, so the alternate view shows; when Ctrl is released, the key-up event no longer
    ''' carries it and the normal view returns.
    ''' </summary>
    Private Sub Form_KeyAction(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, Me.KeyUp
        Me.changeButtonView((e.KeyData And Keys.Control) = Keys.Control)
    End Sub
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The designer's caption and fonts are captured as slot 0 before any swap, so
        ' changeButtonView(False) can restore them exactly.
        Me.TOACCEPT_TEXT(0) = Me.BtnToAccept.Text
        Me.TOACCEPT_FONT(0) = Me.BtnToAccept.Font
        Me.TOACCEPT_FOCUSFONT(0) = Me.BtnToAccept.FocusFont

        Me.TOACCEPT_TEXT(1) = CONTROL_BUTTON_TEXT_TOACCEPT.Replace("\n", Microsoft.VisualBasic.vbLf)
        ' The new fonts keep the family, style and unit of the originals and only lower the size
        ' by the constant's amount.
        Me.TOACCEPT_FONT(1) = New Font(Me.TOACCEPT_FONT(0).FontFamily, Me.TOACCEPT_FONT(0).Size + CONTROL_BUTTON_FONTSIZE_TOACCEPT, Me.TOACCEPT_FONT(0).Style, Me.TOACCEPT_FONT(0).Unit)
        Me.TOACCEPT_FOCUSFONT(1) = New Font(Me.TOACCEPT_FOCUSFONT(0).FontFamily, Me.TOACCEPT_FOCUSFONT(0).Size + CONTROL_BUTTON_FONTSIZE_TOACCEPT, Me.TOACCEPT_FOCUSFONT(0).Style, Me.TOACCEPT_FOCUSFONT(0).Unit)
    End Sub

    ''' <summary>
    ''' The Backup and CSV export buttons are always in opposite states: one is visible and enabled
    ''' and the other is hidden. A reader-level user gets both disabled whatever the key state.
    ''' </summary>
    Private Sub changeButtonView(ByRef isControlKeyPress As Boolean)
        Dim i As Integer = 0
        If isControlKeyPress Then i = 1

        Me.BtnToAccept.Text = Me.TOACCEPT_TEXT(i)
        Me.BtnToAccept.Font = Me.TOACCEPT_FONT(i)
        Me.BtnToAccept.FocusFont = Me.TOACCEPT_FOCUSFONT(i)
        Me.BtnBackup.Visible = Not isControlKeyPress
        Me.BtnBackup.Enabled = Not isControlKeyPress
        Me.BtnExportCSV.Visible = isControlKeyPress
        Me.BtnExportCSV.Enabled = isControlKeyPress

        If AppGlobal.User.IsLevelReader() Then
            Me.BtnBackup.Enabled = False
            Me.BtnExportCSV.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Deletes every row of 不可能選挙マスタ in a serializable transaction and retries on the two listed
    ''' OleDb native error codes. It returns True only when the DELETE commits, and shows its own
    ''' error box otherwise.
    ''' </summary>
    Private Function clearNoElectionData() As Boolean
        Dim dbException As MessageDialogErrorException = Nothing
        Dim dbCommands() As Data.Common.DbCommand = Nothing
        Dim transaction() As Data.Common.DbTransaction = Nothing
        Dim sql As String = String.Empty
        Dim blnIsComplete As Boolean = False

        Dim sglCount As Integer = 0

        While Not blnIsComplete And dbException Is Nothing
            Try
                AppGlobal.DB.OpenConnection(False)
                ' GetDataTransaction and GetDataCommand return parallel arrays; command i is bound
                ' to transaction i, and each transaction is committed or rolled back as a set
                ' below.
                transaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)

                dbCommands = AppGlobal.DB.GetDataCommand()

                For i As Integer = 0 To transaction.Length - 1
                    dbCommands(i).Transaction = transaction(i)
                Next

                sql = "DELETE FROM 不可能選挙マスタ;"
                AppGlobal.DB.ExecuteCommandSql(dbCommands, sql)

                blnIsComplete = True
            Catch odb As Data.OleDb.OleDbException
                ' The two listed native errors are not turned into an exception until sglCount
                ' reaches 3. Counting attempts from 0, the fourth failing attempt is reported,
                ' after three waits of 500 ms, 1.5 s in all. Any other error stops the loop at
                ' once.
                If odb.Errors(0).NativeError = -544083682 OrElse _
                    odb.Errors(0).NativeError = -67306500 Then
                    If sglCount >= 3 Then
                        dbException = New ExceptionDbUpdate("他の端末がデータにアクセス中です。↓しばらく待ってから再度実行してください。", odb, sql)
                    End If
                Else
                    dbException = New ExceptionDbUpdate(odb.Message, odb, sql)
                End If
            Catch ex As Exception
                dbException = New ExceptionDbUpdate(ex.Message, ex, sql)
            End Try

            Try
                If transaction IsNot Nothing Then
                    For i As Integer = 0 To transaction.Length - 1
                        ' Commit happens only when the DELETE finished without any exception. A
                        ' waiting retry, where the exception is still Nothing but the work is not
                        ' complete, also rolls back before the next attempt.
                        If dbException Is Nothing And blnIsComplete Then
                            transaction(i).Commit()
                        Else
                            transaction(i).Rollback()
                        End If
                    Next
                End If
            Catch ex As Exception
                ' A failed commit or rollback replaces any earlier exception with a connection
                ' error, which also ends the loop.
                dbException = New ExceptionDbConnect(ex.Message, ex)
            End Try
            If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)

            '******** Disposes ********
            If dbCommands IsNot Nothing Then
                ' Commands and transactions are disposed on every pass, so each retry gets new
                ' ones from AppGlobal.DB.
                For i As Integer = 0 To dbCommands.Length - 1
                    dbCommands(i).Dispose() : dbCommands(i) = Nothing
                Next
                dbCommands = Nothing
            End If
            If transaction IsNot Nothing Then
                For i As Integer = 0 To transaction.Length - 1
                    transaction(i).Dispose() : transaction(i) = Nothing
                Next
                transaction = Nothing
            End If
            '******** Disposes ********

            'ロックエラー時は0.5秒間隔でリトライ
            If Not dbException Is Nothing Or blnIsComplete Then Continue While 'ExceptionがNothing以外、blnIsCompleteがTrue(完了)

            System.Threading.Thread.Sleep(500)
            sglCount = sglCount + 1
        End While

        If dbException IsNot Nothing Then Me.ShowErrorBox(AppGlobal.User, "情報の保存中にエラーが発生しました。", dbException, dbException.SqlString)

        Return (dbException Is Nothing)
    End Function
    ''' <summary>
    ''' Reads the ten tables named by Constituency.TableNames into the Data* lists, then reads code
    ''' lengths from 目次マスタ. The first name in each Index* enum is used as that table's key column
    ''' and sort order. Any exception shows an error box with the last SQL and returns False.
    ''' </summary>
    Private Function getFromDatabase() As Boolean
        Dim isData As Boolean = True

        Dim namesPolls() As String = [Enum].GetNames(GetType(IndexPolls))
        Dim namesCounting() As String = [Enum].GetNames(GetType(IndexCounting))
        Dim namesConstituency() As String = [Enum].GetNames(GetType(IndexConstituency))
        Dim namesAccept() As String = [Enum].GetNames(GetType(IndexAccept))
        Dim namesWard() As String = [Enum].GetNames(GetType(IndexWard))
        Dim namesCommonPolls() As String = [Enum].GetNames(GetType(IndexCommonPolls))

        Dim tableName() As String = [Enum].GetNames(GetType(Constituency.TableNames))

        Dim sql As String = Nothing
        Dim dtData As DataTable = Nothing

        Try
            ' The loop index is tied to the enum order of TableNames. The link tables 5 to 7 use
            ' lists filled earlier in the same loop: counting (1), constituencies (2), acceptance
            ' places (3) and wards (4). Those tables must come first.
            For i As Integer = 0 To tableName.Length - 1
                sql = "SELECT * FROM [" & tableName(i) & "] ORDER BY "
                Select Case i
                    Case 0
                        sql &= "[" & namesPolls(0) & "]ASC;"
                    Case 1
                        sql &= "[" & namesCounting(0) & "]ASC;"
                    Case 2
                        sql &= "[" & namesConstituency(0) & "]ASC;"
                    Case 3
                        sql &= "[" & namesAccept(0) & "]ASC;"
                    Case 4
                        sql &= "[" & namesWard(0) & "]ASC;"
                    Case 5
                        sql &= "[" & namesConstituency(0) & "]ASC,[" & namesCounting(0) & "]ASC;"
                    Case 6
                        sql &= "[" & namesWard(0) & "]ASC,[" & namesCounting(0) & "]ASC;"
                    Case 7
                        sql &= "[" & namesAccept(0) & "]ASC,[" & namesCounting(0) & "]ASC;"
                    Case 8
                        sql &= "[" & namesCommonPolls(0) & "]ASC;"
                    Case 9
                        sql &= "[" & namesCommonPolls(0) & "]ASC,[" & namesPolls(0) & "]ASC;"
                End Select
                dtData = AppGlobal.DB.GetDataTable(sql)

                Select Case i
                    Case 0
                        For index As Integer = 0 To dtData.Rows.Count - 1
                            Dim objRowData As DataRow = dtData.Rows(index)

                            ' Each list is pre-filled with Nothing to its field count, so the base
                            ' fields sit at fixed positions 0 to IndexPollsLength-1 and can be set
                            ' by index.
                            Dim objControlValueList As ArrayList = New ArrayList(Me.IndexPollsLength)
                            For listIndex As Integer = 0 To objControlValueList.Capacity - 1
                                objControlValueList.Add(Nothing)
                            Next

                            objControlValueList(0) = Me.GetString(objRowData(namesPolls(0)))
                            objControlValueList(1) = Me.GetString(objRowData(namesPolls(1)))
                            objControlValueList(2) = Me.GetString(objRowData(namesPolls(2)))
                            objControlValueList(3) = Me.GetString(objRowData(namesPolls(3)))
                            objControlValueList(4) = Me.GetString(objRowData(namesPolls(4)))
                            objControlValueList(5) = Me.GetString(objRowData(namesPolls(5)))
                            objControlValueList(6) = Me.GetString(objRowData(namesPolls(6)))
                            objControlValueList(7) = Me.GetString(objRowData(namesPolls(7)))
                            ' The stored integer becomes a Boolean, where 1 means True and any
                            ' other value, or a value GetInteger cannot read, means False.
                            objControlValueList(8) = Me.GetInteger(objRowData(namesPolls(8))) = 1
                            objControlValueList(9) = Me.GetColor(objRowData(namesPolls(9)))

                            Me.DataPolls.Add(objControlValueList)
                        Next
                    Case 1
                        For index As Integer = 0 To dtData.Rows.Count - 1
                            Dim objRowData As DataRow = dtData.Rows(index)

                            Dim objControlValueList As ArrayList = New ArrayList(Me.IndexCountingLength)
                            For listIndex As Integer = 0 To objControlValueList.Capacity - 1
                                objControlValueList.Add(Nothing)
                            Next

                            objControlValueList(0) = Me.GetString(objRowData(namesCounting(0)))
                            objControlValueList(1) = Me.GetString(objRowData(namesCounting(1)))
                            objControlValueList(2) = Me.GetString(objRowData(namesCounting(2)))
                            objControlValueList(3) = Me.GetString(objRowData(namesCounting(3)))
                            objControlValueList(4) = Me.GetColor(objRowData(namesCounting(4)))

                            Me.DataCounting.Add(objControlValueList)
                        Next
                    Case 2
                        For index As Integer = 0 To dtData.Rows.Count - 1
                            Dim objRowData As DataRow = dtData.Rows(index)

                            Dim objControlValueList As ArrayList = New ArrayList(Me.IndexConstituencyLength)
                            For listIndex As Integer = 0 To objControlValueList.Capacity - 1
                                objControlValueList.Add(Nothing)
                            Next

                            objControlValueList(0) = Me.GetString(objRowData(namesConstituency(0)))
                            objControlValueList(1) = Me.GetElectionKind(objRowData(namesConstituency(1)))
                            objControlValueList(2) = Me.GetString(objRowData(namesConstituency(2)))
                            objControlValueList(3) = Me.GetString(objRowData(namesConstituency(3)))
                            objControlValueList(4) = Me.GetColor(objRowData(namesConstituency(4)))

                            Me.DataConstituency.Add(objControlValueList)
                        Next
                    Case 3
                        For index As Integer = 0 To dtData.Rows.Count - 1
                            Dim objRowData As DataRow = dtData.Rows(index)

                            Dim objControlValueList As ArrayList = New ArrayList(Me.IndexAcceptLength)
                            For listIndex As Integer = 0 To objControlValueList.Capacity - 1
                                objControlValueList.Add(Nothing)
                            Next

                            objControlValueList(0) = Me.GetString(objRowData(namesAccept(0)))
                            objControlValueList(1) = Me.GetString(objRowData(namesAccept(1)))
                            objControlValueList(2) = Me.GetColor(objRowData(namesAccept(2)))

                            Me.DataAccept.Add(objControlValueList)
                        Next
                    Case 4
                        For index As Integer = 0 To dtData.Rows.Count - 1
                            Dim objRowData As DataRow = dtData.Rows(index)

                            Dim objControlValueList As ArrayList = New ArrayList(Me.IndexWardLength)
                            For listIndex As Integer = 0 To objControlValueList.Capacity - 1
                                objControlValueList.Add(Nothing)
                            Next

                            objControlValueList(0) = Me.GetString(objRowData(namesWard(0)))
                            objControlValueList(1) = Me.GetString(objRowData(namesWard(1)))
                            objControlValueList(2) = Me.GetString(objRowData(namesWard(2)))
                            objControlValueList(3) = Me.GetColor(objRowData(namesWard(3)))

                            Me.DataWard.Add(objControlValueList)
                        Next
                    ' For each constituency, one (counting code, Boolean) pair per counting
                    ' district is appended after its base fields, in DataCounting order. For
                    ' example, with 3 counting districts, a constituency list grows by 6 items,
                    ' which saveToDatabase reads at IndexConstituencyLength + k*2.
                    Case 5
                        For index As Integer = 0 To Me.DataConstituency.Count - 1
                            Dim objControlValueList As ArrayList = DirectCast(Me.DataConstituency(index), ArrayList)
                            Dim strCodeOfConstituency As String = DirectCast(objControlValueList.Item(0), String)

                            For indexBuff As Integer = 0 To Me.DataCounting.Count - 1
                                Dim strCodeOfCounting As String = DirectCast(DirectCast(Me.DataCounting(indexBuff), ArrayList).Item(0), String)

                                sql = "[" & namesConstituency(0) & "]='" & strCodeOfConstituency & "' AND [" & namesCounting(0) & "]='" & strCodeOfCounting & "'"

                                objControlValueList.Add(strCodeOfCounting)
                                objControlValueList.Add(dtData.Select(sql).Length > 0)
                            Next
                        Next
                    Case 6
                        For index As Integer = 0 To Me.DataWard.Count - 1
                            Dim objControlValueList As ArrayList = DirectCast(Me.DataWard(index), ArrayList)
                            Dim strCodeOfWard As String = DirectCast(objControlValueList.Item(0), String)

                            For indexBuff As Integer = 0 To Me.DataCounting.Count - 1
                                Dim strCodeOfCounting As String = DirectCast(DirectCast(Me.DataCounting(indexBuff), ArrayList).Item(0), String)

                                sql = "[" & namesWard(0) & "]='" & strCodeOfWard & "' AND [" & namesCounting(0) & "]='" & strCodeOfCounting & "'"

                                objControlValueList.Add(strCodeOfCounting)
                                objControlValueList.Add(dtData.Select(sql).Length > 0)
                            Next
                        Next
                    ' Unlike the other link tables, an empty acceptance link table leaves every
                    ' pair True, so every acceptance place is treated as accepting every counting
                    ' district.
                    Case 7
                        For index As Integer = 0 To Me.DataAccept.Count - 1
                            Dim objControlValueList As ArrayList = DirectCast(Me.DataAccept(index), ArrayList)
                            Dim strCodeOfAccept As String = DirectCast(objControlValueList.Item(0), String)

                            For indexBuff As Integer = 0 To Me.DataCounting.Count - 1
                                Dim strCodeOfCounting As String = DirectCast(DirectCast(Me.DataCounting(indexBuff), ArrayList).Item(0), String)

                                Dim isFind As Boolean = True
                                If dtData.Rows.Count > 0 Then
                                    sql = "[" & namesAccept(0) & "]='" & strCodeOfAccept & "' AND [" & namesCounting(0) & "]='" & strCodeOfCounting & "'"

                                    isFind = dtData.Select(sql).Length > 0
                                End If

                                objControlValueList.Add(strCodeOfCounting)
                                objControlValueList.Add(isFind)
                            Next
                        Next
                    Case 8
                        For index As Integer = 0 To dtData.Rows.Count - 1
                            Dim objRowData As DataRow = dtData.Rows(index)

                            Dim objControlValueList As ArrayList = New ArrayList(Me.IndexCommonPollsLength)
                            For listIndex As Integer = 0 To objControlValueList.Capacity - 1
                                objControlValueList.Add(Nothing)
                            Next

                            objControlValueList(0) = Me.GetString(objRowData(namesCommonPolls(0)))
                            objControlValueList(1) = Me.GetString(objRowData(namesCommonPolls(1)))
                            objControlValueList(2) = Me.GetColor(objRowData(namesCommonPolls(2)))

                            Me.DataCommonPolls.Add(objControlValueList)
                        Next
                End Select

                dtData.Dispose()
                dtData = Nothing
            Next

            '桁数取得
            sql = "SELECT [c_key]AS[ID],[c_ad]AS[桁数] FROM [目次マスタ] WHERE ([c_key]IN('02','06','91','92')) AND ([c_ad]IS NOT NULL)AND(NOT [c_ad]='') ORDER BY [c_key]ASC;"
            dtData = AppGlobal.DB.GetDataTable(sql)

            For index As Integer = 0 To dtData.Rows.Count - 1
                Dim objRowData As DataRow = dtData.Rows(index)

                Dim strKey As String = Me.GetString(objRowData("ID"))

                If strKey.Equals("02") Then
                    Me.CodeLengthPolls = Me.GetInteger(objRowData("桁数"), Me.CodeLengthPolls)
                ElseIf strKey.Equals("06") Then
                    Me.CodeLengthAccept = Me.GetInteger(objRowData("桁数"), Me.CodeLengthAccept)
                ElseIf strKey.Equals("91") Then
                    Me.CodeLengthConstituency = Me.GetInteger(objRowData("桁数"), Me.CodeLengthConstituency)
                ElseIf strKey.Equals("92") Then
                    Me.CodeLengthCounting = Me.GetInteger(objRowData("桁数"), Me.CodeLengthCounting)
                End If
            Next

            ' The ward code length does not come from 目次マスタ; it is always 5.
            Me.CodeLengthWard = 5
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "管轄区の情報取得中にエラーが発生しました。", ex, sql)
            isData = False
        Finally
            If dtData IsNot Nothing Then
                dtData.Dispose()
                dtData = Nothing
            End If
        End Try

        Return isData
    End Function
    ''' <summary>
    ''' Builds MstElectionKind from 選挙種別マスタ with one extra leading entry, "(共通)", keyed by
    ''' Integer.MinValue. For example, 3 rows give an array of 4 with the rows at indexes 1 to 3.
    ''' Any failure leaves MstElectionKind as Nothing, and so returns False.
    ''' </summary>
    Private Function getMasterData() As Boolean
        Dim sql As String = Nothing
        Dim dtElectionKind As DataTable = Nothing

        Me.MstElectionKind = Nothing
        Try
            sql = "SELECT [c_key]AS[Code],[c_seki]AS[Name] FROM [選挙種別マスタ] ORDER BY [c_key]ASC;"
            dtElectionKind = AppGlobal.DB.GetDataTable(sql)

            ' In VB the array bound is the upper index, so Rows.Count gives Rows.Count + 1 slots,
            ' one more than the rows, which leaves room for the leading entry.
            Me.MstElectionKind = New CodeItemInteger(dtElectionKind.Rows.Count) {}
            Me.MstElectionKind(0) = New CodeItemInteger("(共通)", Integer.MinValue)

            For index As Integer = 0 To dtElectionKind.Rows.Count - 1
                Dim ekind As ElectionKind = Me.GetElectionKind(dtElectionKind.Rows(index).Item("Code"))
                Dim ename As String = Me.GetString(dtElectionKind.Rows(index).Item("Name"))

                Me.MstElectionKind(index + 1) = New CodeItemInteger(ename, CInt(ekind))
            Next
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "選挙種別の情報取得中にエラーが発生しました。", ex, sql)
            Me.MstElectionKind = Nothing
        Finally
            If dtElectionKind IsNot Nothing Then
                dtElectionKind.Dispose() : dtElectionKind = Nothing
            End If
        End Try

        Return (Not Me.MstElectionKind Is Nothing)
    End Function
    ''' <summary>
    ''' Color.Empty is stored as SQL NULL. Any other colour is ToArgb() plus 16777216. For an opaque
    ''' colour this drops the alpha byte; for example, opaque red gives ToArgb() = -65536, and
    ''' -65536 + 16777216 = 16711680, which is 0xFF0000.
    ''' </summary>
    Private Function getSqlColorValue(ByRef objColor As Color) As String
        If objColor.Equals(Color.Empty) Then
            Return "NULL"
        Else
            Return (objColor.ToArgb - (-16777216)).ToString()
        End If
    End Function
    ''' <summary>
    ''' A query error is only logged through OnlyOutputError and treated as "no data".
    ''' ShowFormElection then goes on to its other checks instead of stopping.
    ''' </summary>
    Private Function hasNoElectionData() As Boolean
        Dim hasData As Boolean = False

        Dim sql As String = "SELECT TOP 1 * FROM 不可能選挙マスタ;"
        Dim dtCounting As DataTable = Nothing
        Try
            dtCounting = AppGlobal.DB.GetDataTable(sql)

            hasData = (dtCounting.Rows.Count > 0)
        Catch ex As Exception
            Me.OnlyOutputError(AppGlobal.User, Nothing, ex, sql)

            hasData = False
        Finally
            If dtCounting IsNot Nothing Then
                dtCounting.Dispose()
                dtCounting = Nothing
            End If
        End Try

        Return hasData
    End Function
    ''' <summary>
    ''' Rewrites all ten jurisdiction tables from the Data* lists in a single serializable
    ''' transaction: each table is emptied and reinserted, and any failure rolls back every table.
    ''' Lock errors are retried as in clearNoElectionData. It shows the success or error box itself.
    ''' </summary>
    Private Function saveToDatabase() As Boolean


        Dim tableName() As String = [Enum].GetNames(GetType(Constituency.TableNames))

        Dim namesPolls() As String = [Enum].GetNames(GetType(IndexPolls))
        Dim namesCounting() As String = [Enum].GetNames(GetType(IndexCounting))
        Dim namesConstituency() As String = [Enum].GetNames(GetType(IndexConstituency))
        Dim namesAccept() As String = [Enum].GetNames(GetType(IndexAccept))
        Dim namesWard() As String = [Enum].GetNames(GetType(IndexWard))
        Dim namesCommonPolls() As String = [Enum].GetNames(GetType(IndexCommonPolls))

        Dim dbException As MessageDialogErrorException = Nothing
        Dim dbCommands() As Data.Common.DbCommand = Nothing
        Dim transaction() As Data.Common.DbTransaction = Nothing
        Dim sql As String = String.Empty
        Dim blnIsComplete As Boolean = False

        Dim sglCount As Integer = 0

        Dim strType As String = ""

        While Not blnIsComplete And dbException Is Nothing
            Try
                AppGlobal.DB.OpenConnection(False)
                transaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)

                dbCommands = AppGlobal.DB.GetDataCommand()

                For i As Integer = 0 To transaction.Length - 1
                    dbCommands(i).Transaction = transaction(i)
                Next

                ' Each table is deleted just before it is filled, all in one transaction. A
                ' failure on any table rolls back the deletes of the earlier tables too.
                For absIndex As Integer = 0 To tableName.Length - 1
                    sql = "DELETE FROM [" & tableName(absIndex) & "];"
                    AppGlobal.DB.ExecuteCommandSql(dbCommands, sql)

                    Dim primaryName() As String = Nothing
                    Dim dataCount As Integer = 0

                    ' strType is set before any insert, so the error box can name the table being
                    ' written when a failure happens.
                    Select Case absIndex
                        Case 0
                            strType = "投票区情報"
                            primaryName = namesPolls
                            dataCount = Me.DataPolls.Count
                        Case 1
                            strType = "開票区情報"
                            primaryName = namesCounting
                            dataCount = Me.DataCounting.Count
                        Case 2
                            strType = "選挙区情報"
                            primaryName = namesConstituency
                            dataCount = Me.DataConstituency.Count
                        Case 3
                            strType = "受付場所情報"
                            primaryName = namesAccept
                            dataCount = Me.DataAccept.Count
                        Case 4
                            strType = "行政区情報"
                            primaryName = namesWard
                            dataCount = Me.DataWard.Count
                        Case 5
                            strType = "選挙区内開票区情報"
                            primaryName = New String() {namesConstituency(0), namesCounting(0)}
                            ' The link tables loop over every (parent, counting district) pair:
                            ' dataCount is parents × counting districts. When there are no
                            ' counting districts, dataCount is 0, so the division below never runs
                            ' with a zero divisor.
                            dataCount = Me.DataConstituency.Count * Me.DataCounting.Count
                        Case 6
                            strType = "行政区内開票区情報"
                            primaryName = New String() {namesWard(0), namesCounting(0)}
                            dataCount = Me.DataWard.Count * Me.DataCounting.Count
                        Case 7
                            strType = "受付可能開票区情報"
                            primaryName = New String() {namesAccept(0), namesCounting(0)}
                            dataCount = Me.DataAccept.Count * Me.DataCounting.Count
                        Case 8
                            strType = "共通投票所情報"
                            primaryName = namesCommonPolls
                            dataCount = Me.DataCommonPolls.Count
                        Case 9
                            strType = "共通投票所投票区情報"
                            primaryName = New String() {namesAccept(0), namesCounting(0)}
                            dataCount = Me.DataCommonPolls.Count * Me.DataPolls.Count
                    End Select

                    ' data is sized to the key-column count, and its items map one to one onto the
                    ' column list of the INSERT; the polls case writes indexes 0 to 9.
                    Dim data(primaryName.Length - 1) As String
                    For index As Integer = 0 To dataCount - 1
                        Dim target As Boolean = True

                        Select Case absIndex
                            Case 0
                                Dim objValueList As ArrayList = Me.DataPolls(index)

                                data(0) = Me.GetSqlStringValue(DirectCast(objValueList(0), String))
                                data(1) = Me.GetSqlStringValueUnicode(DirectCast(objValueList(1), String))
                                data(2) = Me.GetSqlStringValueUnicode(DirectCast(objValueList(2), String))
                                data(3) = Me.GetSqlStringValue(DirectCast(objValueList(3), String))
                                data(4) = Me.GetSqlStringValueUnicode(DirectCast(objValueList(4), String))
                                data(5) = Me.GetSqlStringValue(DirectCast(objValueList(5), String))
                                data(6) = Me.GetSqlStringValue(DirectCast(objValueList(6), String))
                                data(7) = Me.GetSqlStringValue(DirectCast(objValueList(7), String))
                                data(9) = Me.getSqlColorValue(DirectCast(objValueList(9), Color))
                                If DirectCast(objValueList(8), Boolean) Then
                                    data(8) = "1"
                                Else
                                    data(8) = "0"
                                End If
                            Case 1
                                Dim objValueList As ArrayList = Me.DataCounting(index)

                                data(0) = Me.GetSqlStringValue(DirectCast(objValueList(0), String))
                                data(1) = Me.GetSqlStringValue(DirectCast(objValueList(1), String))
                                data(2) = Me.GetSqlStringValue(DirectCast(objValueList(2), String))
                                data(3) = Me.GetSqlStringValue(DirectCast(objValueList(3), String))
                                data(4) = Me.getSqlColorValue(DirectCast(objValueList(4), Color))
                            Case 2
                                Dim objValueList As ArrayList = Me.DataConstituency(index)

                                data(0) = Me.GetSqlStringValue(DirectCast(objValueList(0), String))
                                data(2) = Me.GetSqlStringValue(DirectCast(objValueList(2), String))
                                data(3) = Me.GetSqlStringValue(DirectCast(objValueList(3), String))
                                data(4) = Me.getSqlColorValue(DirectCast(objValueList(4), Color))

                                Dim eKind As ElectionKind = DirectCast(objValueList(1), ElectionKind)
                                If eKind = ElectionKind.NONE Then
                                    data(1) = "NULL"
                                Else
                                    ' An election kind is stored as a two-digit, zero-padded code,
                                    ' so kind 3 becomes "03", and NONE becomes NULL.
                                    data(1) = (CInt(eKind)).ToString.PadLeft(2, "0"c)
                                End If
                            Case 3
                                Dim objValueList As ArrayList = Me.DataAccept(index)

                                data(0) = Me.GetSqlStringValue(DirectCast(objValueList(0), String))
                                data(1) = Me.GetSqlStringValueUnicode(DirectCast(objValueList(1), String))
                                data(2) = Me.getSqlColorValue(DirectCast(objValueList(2), Color))
                            Case 4
                                Dim objValueList As ArrayList = Me.DataWard(index)

                                data(0) = Me.GetSqlStringValue(DirectCast(objValueList(0), String))
                                data(1) = Me.GetSqlStringValue(DirectCast(objValueList(1), String))
                                data(2) = Me.GetSqlStringValueUnicode(DirectCast(objValueList(2), String))
                                data(3) = Me.getSqlColorValue(DirectCast(objValueList(3), Color))
                            Case 5
                                ' index is split into a parent position and a counting position.
                                ' For example, with 3 counting districts, index 4 gives parent 4 \
                                ' 3 = 1 and pair 4 Mod 3 = 1. The code is then read at
                                ' IndexConstituencyLength + 2 and the flag at
                                ' IndexConstituencyLength + 3, the pair layout getFromDatabase
                                ' appended.
                                Dim objData As ArrayList = Me.DataConstituency(index \ Me.DataCounting.Count)

                                Dim indexBuff As Integer = IndexConstituencyLength + (index Mod Me.DataCounting.Count) * 2
                                target = DirectCast(objData(indexBuff + 1), Boolean)

                                ' Only pairs whose flag is True become rows; for a False pair,
                                ' target stays False and no INSERT is built.
                                If target Then
                                    data(0) = Me.GetSqlStringValue(DirectCast(objData(0), String))
                                    data(1) = Me.GetSqlStringValue(DirectCast(objData(indexBuff), String))
                                End If
                            Case 6
                                Dim objData As ArrayList = Me.DataWard(index \ Me.DataCounting.Count)

                                Dim indexBuff As Integer = IndexWardLength + (index Mod Me.DataCounting.Count) * 2
                                target = DirectCast(objData(indexBuff + 1), Boolean)

                                If target Then
                                    data(0) = Me.GetSqlStringValue(DirectCast(objData(0), String))
                                    data(1) = Me.GetSqlStringValue(DirectCast(objData(indexBuff), String))
                                End If
                            Case 7
                                Dim objData As ArrayList = Me.DataAccept(index \ Me.DataCounting.Count)

                                Dim indexBuff As Integer = IndexAcceptLength + (index Mod Me.DataCounting.Count) * 2
                                target = DirectCast(objData(indexBuff + 1), Boolean)

                                If target Then
                                    data(0) = Me.GetSqlStringValue(DirectCast(objData(0), String))
                                    data(1) = Me.GetSqlStringValue(DirectCast(objData(indexBuff), String))
                                End If
                            Case 8
                                Dim objValueList As ArrayList = Me.DataCommonPolls(index)

                                data(0) = Me.GetSqlStringValue(DirectCast(objValueList(0), String))
                                data(1) = Me.GetSqlStringValueUnicode(DirectCast(objValueList(1), String))
                                data(2) = Me.getSqlColorValue(DirectCast(objValueList(2), Color))
                            Case 9
                                Dim objData As ArrayList = Me.DataCommonPolls(index \ Me.DataPolls.Count)

                                Dim indexBuff As Integer = Me.IndexCommonPollsLength + (index Mod Me.DataPolls.Count) * 2
                                target = False
                        End Select

                        ' The statement lists the key columns, then UpdateTime and UpdateUser.
                        ' Values follow in the same order: the already-formatted data items, the
                        ' server-side current time expression, and the user ID.
                        If target Then
                            sql = "INSERT INTO [" & tableName(absIndex) & "]("
                            For keyIndex As Integer = 0 To primaryName.Length - 1
                                sql &= "[" & primaryName(keyIndex) & "],"
                            Next
                            sql &= "[UpdateTime],[UpdateUser])VALUES("
                            For valueIndex As Integer = 0 To data.Length - 1
                                sql &= data(valueIndex) & ","
                            Next
                            sql &= AppGlobal.DB.GetServerNowSql & ","

                            'ユーザーIDで格納
                            sql &= Me.GetSqlStringValue(AppGlobal.User.UserID) & ");"
                            AppGlobal.DB.ExecuteCommandSql(dbCommands, sql)
                        End If
                    Next
                Next

                ' After the rewrite, rows of 不可能選挙マスタ are kept only if their CodeS is one of the
                ' remaining counting codes, each formatted by GetSqlStringValue. With no counting
                ' districts, every row is deleted.
                If Me.DataCounting.Count < 1 Then
                    sql = "DELETE FROM 不可能選挙マスタ;"
                Else
                    sql = "DELETE FROM 不可能選挙マスタ WHERE [CodeS] NOT IN("
                    For indexOfCounting As Integer = 0 To Me.DataCounting.Count - 1
                        Dim listValue As ArrayList = Me.DataCounting(indexOfCounting)
                        If indexOfCounting > 0 Then sql &= ","
                        sql &= Me.GetSqlStringValue(DirectCast(listValue(0), String))
                    Next
                    sql &= ");"
                End If
                AppGlobal.DB.ExecuteCommandSql(dbCommands, sql)

                blnIsComplete = True
            Catch odb As Data.OleDb.OleDbException
                ' Same retry rule as clearNoElectionData: the two listed native errors are retried
                ' until sglCount reaches 3, so four attempts in all, and any other error ends the
                ' loop with the failing SQL attached.
                If odb.Errors(0).NativeError = -544083682 OrElse _
                    odb.Errors(0).NativeError = -67306500 Then
                    If sglCount >= 3 Then
                        dbException = New ExceptionDbUpdate("他の端末がデータにアクセス中です。↓しばらく待ってから再度実行してください。", odb, sql)
                    End If
                Else
                    dbException = New ExceptionDbUpdate(odb.Message, odb, sql)
                End If
            Catch ex As Exception
                dbException = New ExceptionDbUpdate(ex.Message, ex, sql)
            End Try

            Try
                If transaction IsNot Nothing Then
                    For i As Integer = 0 To transaction.Length - 1
                        ' Commit needs both a finished pass and no exception. A pending retry
                        ' rolls back, so the next attempt starts from the state before the
                        ' deletes.
                        If dbException Is Nothing And blnIsComplete Then
                            transaction(i).Commit()
                        Else
                            transaction(i).Rollback()
                        End If
                    Next
                End If
            Catch ex As Exception
                dbException = New ExceptionDbConnect(ex.Message, ex)
            End Try
            If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)

            '******** Disposes ********
            If dbCommands IsNot Nothing Then
                For i As Integer = 0 To dbCommands.Length - 1
                    dbCommands(i).Dispose() : dbCommands(i) = Nothing
                Next
                dbCommands = Nothing
            End If
            If transaction IsNot Nothing Then
                For i As Integer = 0 To transaction.Length - 1
                    transaction(i).Dispose() : transaction(i) = Nothing
                Next
                transaction = Nothing
            End If
            '******** Disposes ********

            'ロックエラー時は0.5秒間隔でリトライ
            If dbException IsNot Nothing OrElse blnIsComplete Then Continue While 'ExceptionがNothing以外、blnIsCompleteがTrue(完了)

            System.Threading.Thread.Sleep(500)
            sglCount = sglCount + 1
        End While

        If dbException IsNot Nothing Then
            ' The error box adds the table type that was last being processed, together with the
            ' exception's SQL.
            Me.ShowErrorBox(AppGlobal.User, "情報の保存中にエラーが発生しました。" & Microsoft.VisualBasic.vbCrLf & "【" & strType & "】", dbException, dbException.SqlString)
        Else
            Me.ShowInformationBox(Me, "管轄区の情報を保存しました。")
        End If

        Return (dbException Is Nothing)
    End Function

End Class
