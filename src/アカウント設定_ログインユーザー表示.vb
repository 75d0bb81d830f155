Option Compare Text

Imports System.IO
Imports System.Text
''' <summary>
''' Form for maintaining login users. DGVAccount lists rows from the user and group tables, and
''' cmbGroup filters them by group. Rows the user ticks in the first column are validated, then
''' inserted, updated or deleted through transactional SQL. The list can also be exported to CSV or
''' merged from CSV. mIsEdit tracks unsaved grid changes, and every path that would discard them
''' asks first. Option Compare Text makes the string = operator here ignore case, but the Equals,
''' Contains and IndexOf calls used on IDs and groups stay ordinal and case-sensitive.
''' </summary>
Public Class アカウント設定_ログインユーザー表示

    ' /*==========================================================================*/
    ' Name    : アカウント設定_ログインユーザー表示
    ' Content : ログインユーザー設定の一覧およびグループ設定
    '                    Rev.No         : 1.00
    '                    Creation date  : 2011/04/01
    '                    Last revision  : 2011/04/01
    ' Update at 2011/04/01 ver 1.00
    ' /*==========================================================================*/
#Region " メンバー定数 "

    ''' <summary>
    ''' Field order expected in each imported CSV line. The member count (nine) is the minimum
    ''' number of fields a line must split into before it is used. The import checks index the
    ''' fields by position, so ID is 0 and the group is 2, matching this order.
    ''' </summary>
    Private Enum InportCsvLayout As Integer
        ID
        パスワード
        グループ
        担当者コード
        担当者名
        組織コード
        組織名
        役職コード
        役職名
    End Enum

    ''' <summary>
    ''' Field order of each exported CSV line. The member count sizes the per-row array and each
    ''' member is its slot. The order is the same as the import layout, so an exported file can be
    ''' read back by the import button.
    ''' </summary>
    Private Enum ExportCsvLayout As Integer
        ID
        パスワード
        グループ
        担当者コード
        担当者名
        組織コード
        組織名
        役職コード
        役職名
    End Enum

    Private Const CSV_DIALOG_TITLE_INPORT As String = "ファイルを選択してください"
    Private Const CSV_DIALOG_TITLE_EXPORT As String = "ファイルを選択してください"
    ''' <summary>
    ''' The filter holds two entries, text files then CSV files. FilterIndex is 1-based, so the
    ''' index of 2 below preselects the CSV entry in both dialogs.
    ''' </summary>
    Private Const CSV_DIALOG_FILTER As String = "テキスト ファイル|*.txt|CSVファイル|*.csv"
    Private Const CSV_DIALOG_FILTER_INDEX As Integer = 2
    Private Const CSV_DELIMITER_CHAR As Char = ","c

    ''' <summary>
    ''' Passed with the current time to AppGlobal.Format.ToGG to build the file name suggested by
    ''' the save dialog.
    ''' </summary>
    Private Const CSV_DEFAULT_FILENAME_EXPORT As String = "ログインユーザー情報yyyyMMdd"

    Private Const CSV_ERROR_LOG_FILENAME_HEADER_INPORT As String = "アカウント設定CSV取込"
    Private Const CSV_ERROR_LOG_FILENAME_HEADER_EXPORT As String = "アカウント設定CSV出力"
    ''' <summary>
    ''' The "[処理日時]" placeholder is replaced with the processing time, formatted with the header
    ''' date format, to form the first line of the import error log.
    ''' </summary>
    Private Const CSV_ERROR_LOG_HEADER_INPORT As String = "アカウント設定 CSV取込 [処理日時]"
    Private Const CSV_ERROR_LOG_HEADER_EXPORT As String = "アカウント設定 CSV出力 [処理日時]"
    ''' <summary>
    ''' Format of the timestamp handed to OutputLog together with the file-name header when an
    ''' import error log is written.
    ''' </summary>
    Private Const CSV_ERROR_LOG_FILENAME_FORMAT As String = "yyyyMMddHHmmss"
    Private Const CSV_ERROR_LOG_HEADER_DATE_FORMAT As String = "yyyy/MM/dd HH:mm:ss"
    ''' <summary>
    ''' Separator line written before each rejected CSV line in the import error log, so each error
    ''' is its own block.
    ''' </summary>
    Private Const CSV_ERROR_LOG_DELIMITER As String = "-----------------------------"

#End Region

#Region " メンバー変数 "

    ''' <summary>
    ''' The two remembered folders are each other's fallback. Each dialog tries its own folder
    ''' first, then the other's, then the process current directory, and keeps only folders that
    ''' still exist.
    ''' </summary>
    Private mInportedDirectoryCSV As String = Nothing    ' CSV取込したフォルダパス記憶用
    Private mExportedDirectoryCSV As String = Nothing    ' CSV出力したフォルダパス記憶用

    ''' <summary>
    ''' Shared by removeOverlap, which appends every value it finds repeated, and dgvCheck, which
    ''' reads it to colour duplicate IDs red and then clears it. Every removeOverlap call adds to
    ''' it, including the one made for group names in clearControls.
    ''' </summary>
    Private doubleCountArray As ArrayList = New ArrayList    ' DGVの重複データ格納用
    ''' <summary>
    ''' Set by any cell value change and by a successful CSV import. Cleared after each reload from
    ''' the database. Closing the form, switching group and importing all ask before discarding when
    ''' it is set.
    ''' </summary>
    Private mIsEdit As Boolean
    ''' <summary>
    ''' Index shown before the last group change. When the user declines to discard edits, the combo
    ''' is put back to this index.
    ''' </summary>
    Private mGroupIndex As Integer                      ' 直前に表示したグループのインデックス
#End Region

#Region " コンストラクタ "
    ' /*==========================================================================*/
    ' Name    : アカウント設定_ログインユーザー表示()
    ' Content : コンストラクタ
    '           Update 2011/04/06
    ' /*==========================================================================*/
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region " フォームイベント "
    ' /*==========================================================================*/
    ' Name    : アカウント設定_ログインユーザー表示_Load(イベントハンドラ) 
    ' Content : フォームのロードイベント
    '           Update 2011/04/06
    ' /*==========================================================================*/
    Private Sub アカウント設定_ログインユーザー表示_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' エラーログ用クラスの使用準備(モーダレスのため)
        InitializeErrorBox(Me, AppGlobal.System)

        ' 本画面がフォームを表示するまで処理停止
        Me.Enabled = False
        ' The form is disabled and shows a wait cursor until Shown finishes.
        ' cmbGroup_SelectedIndexChanged treats exactly this combination as "still initialising"
        ' and skips its reload.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub

    ' /*==========================================================================*/
    ' Name    : アカウント設定_ログインユーザー表示_Shown(イベントハンドラ) 
    ' Content : フォーム表示イベント
    '           Update 2011/04/06
    ' /*==========================================================================*/
    Private Sub アカウント設定_ログインユーザー表示_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' データグリッドビューの初期化
        Call initializeDataGridView()

        ' 一覧表示の初期化
        Call clearControls()

        ' ステータスを「入力可」に設定
        Me.UseWaitCursor = False
        ' initializeDataGridView must run before clearControls, because clearControls writes rows
        ' into the columns by name. clearControls sets the combo to index 0, and that change fires
        ' while the form is still disabled, so the grid is filled once, by clearControls.
        ' Re-enabling here ends the initialising state, so later group changes reload the list.
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ' /*==========================================================================*/
    ' Name    : Form_FormClosing(イベントハンドラ)
    ' Content : フォームの閉じるイベント
    '           Update 2011/04/06
    ' /*==========================================================================*/
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        Dim Ret As Boolean  ' 戻り値

        ' Every way of closing passes through here, including btnClose and the window's own close
        ' box. Declining the question cancels the close and leaves the edits in the grid.
        If mIsEdit Then
            Ret = Me.ShowQuestionBox(Me, "設定中の情報を反映せずに画面を閉じますか？", False)
            If Not Ret Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

#End Region

#Region "画面内操作イベント"
    ' /*==========================================================================*/
    ' Name    :  cmbGroup_SelectedIndexChanged(イベントハンドラ) 
    ' Content : Group変更時用  
    ' /*==========================================================================*/
    Private Sub cmbGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGroup.SelectedIndexChanged
        ' 初期処理時にも呼ばれる

        If Not Me.Enabled And Me.Cursor = Cursors.WaitCursor And Me.UseWaitCursor = True Then
            ' Taken while Load has disabled the form with a wait cursor and Shown has not yet
            ' re-enabled it. clearControls then fills the grid itself, so reloading here would
            ' only duplicate the work.
            Exit Sub
        End If

        ' 編集中の場合は確認し、破棄しない場合は元のグループに戻す
        If mIsEdit AndAlso Me.cmbGroup.SelectedIndex >= 0 Then
            ' Choosing the index already shown does nothing. This also catches the event raised by
            ' the restore below, so putting the old index back does not ask the question a second
            ' time.
            If Me.cmbGroup.SelectedIndex = mGroupIndex Then
                Exit Sub
            End If
            If Not Me.ShowQuestionBox(Me, "編集中の情報を破棄してグループを切り替えますか？", False) Then
                ' Declining restores the previous group and leaves the grid and mIsEdit unchanged.
                Me.cmbGroup.SelectedIndex = mGroupIndex
                Exit Sub
            End If
        End If
        ' The new index is recorded before the reload so that the next change can be compared with
        ' it.
        mGroupIndex = Me.cmbGroup.SelectedIndex

        ' データグリッドビューの値を全てクリア
        DGVAccount.Rows.Clear()

        Dim dt As DataTable = Nothing

        ' getUserInformationData reads cmbGroup's index and text, so the rows fetched here belong
        ' to the newly selected group. Index 0 means all groups. If the query fails or returns
        ' nothing, the grid stays empty.
        dt = Me.getUserInformationData()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Call showUserInformationData(dt)
        End If

        ' Filling the grid writes cell values, and those raise CellValueChanged, which sets the
        ' flag. It is reset after the fill so that freshly loaded data does not count as an edit.
        mIsEdit = False

    End Sub

    ' /*==========================================================================*/
    ' Name    : btnInportCSV_Click(イベントハンドラ)
    ' Content : CSV取込ボタン用  
    ' /*==========================================================================*/
    Private Sub btnInportCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnInportCSV.Click

        ' ------------------------------------------
        ' ボタンのクリックイベント処理
        ' ------------------------------------------

        Dim strDialogCSV As String
        Dim openFileDialog As OpenFileDialog
        Dim strFilePath As String
        Dim ret As Boolean

        ' Pending grid edits are replaced by the file's contents, so the user must agree before
        ' the dialog opens.
        If Me.mIsEdit Then
            ret = Me.ShowQuestionBox(Me, "編集中の情報を破棄してファイルを読み込みますか？", False)
            If ret = False Then
                Exit Sub
            End If
            ' The flag is cleared before the group is reset to index 0. That switch then reloads
            ' the full unfiltered list without a second question, and the import merges against
            ' every row the user is allowed to see.
            Me.mIsEdit = False
        End If

        ' 初期表示に戻す
        Me.cmbGroup.SelectedIndex = 0

        ' ファイルを選択させてそのパスを返してもらう
        strDialogCSV = Me.mInportedDirectoryCSV

        ' Folder for the open dialog. The last import folder is used if it still exists, otherwise
        ' the last export folder, otherwise the current directory. For example, after an export to
        ' a folder that was later deleted and no import yet, the dialog opens in the current
        ' directory.
        If Not String.IsNullOrEmpty(strDialogCSV) Then
            If Not Directory.Exists(strDialogCSV) Then
                strDialogCSV = Nothing
            End If
        End If

        If String.IsNullOrEmpty(strDialogCSV) Then
            If Not String.IsNullOrEmpty(Me.mExportedDirectoryCSV) Then
                If Directory.Exists(Me.mExportedDirectoryCSV) Then
                    strDialogCSV = Me.mExportedDirectoryCSV
                End If
            End If
        End If

        If String.IsNullOrEmpty(strDialogCSV) Then
            strDialogCSV = Directory.GetCurrentDirectory()
        End If

        ' RestoreDirectory puts the process current directory back after the dialog closes, so the
        ' current-directory fallback above stays the same between calls.
        openFileDialog = New OpenFileDialog()
        openFileDialog.Title = CSV_DIALOG_TITLE_INPORT

        openFileDialog.InitialDirectory = strDialogCSV
        openFileDialog.FileName = String.Empty
        openFileDialog.Filter = CSV_DIALOG_FILTER
        openFileDialog.FilterIndex = CSV_DIALOG_FILTER_INDEX
        openFileDialog.RestoreDirectory = True

        ' OK ボタンがクリックされたとき、選択されたファイル名を表示する
        ret = (openFileDialog.ShowDialog() = DialogResult.OK)
        ' ファイルパスを代入
        strFilePath = openFileDialog.FileName

        ' 後片付け
        openFileDialog.Dispose()
        openFileDialog = Nothing

        ' The folder is remembered only when readInportCSVFile reports success. A cancelled dialog
        ' or a rejected file keeps the previously remembered folder.
        If ret Then
            ret = Me.readInportCSVFile(strFilePath)
            If ret Then
                ' 取込した場所を記憶
                Me.mInportedDirectoryCSV = Path.GetDirectoryName(strFilePath)
            End If
        End If

    End Sub

    ' /*==========================================================================*/
    ' Name    : btnExportCSV_Click(イベントハンドラ)
    ' Content : CSV出力ボタン用  
    ' /*==========================================================================*/
    Private Sub btnExportCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnExportCSV.Click

        ' ------------------------------------------
        ' ボタンのクリックイベント処理
        ' ------------------------------------------

        ' ファイル保存ダイアログより、保存するファイルパス(strFilePath)を受け取る
        Dim strDialogCSV As String
        Dim saveFileDialog As SaveFileDialog
        Dim strFilePath As String
        Dim ret As Boolean

        ' Mirror of the import dialog's folder choice, but the last export folder takes priority
        ' over the last import folder.
        strDialogCSV = Me.mExportedDirectoryCSV

        If Not String.IsNullOrEmpty(strDialogCSV) Then
            If Not Directory.Exists(strDialogCSV) Then
                strDialogCSV = Nothing
            End If
        End If

        If String.IsNullOrEmpty(strDialogCSV) Then
            If Not String.IsNullOrEmpty(Me.mInportedDirectoryCSV) Then
                If Directory.Exists(Me.mInportedDirectoryCSV) Then
                    strDialogCSV = Me.mInportedDirectoryCSV
                End If
            End If
        End If

        If String.IsNullOrEmpty(strDialogCSV) Then
            strDialogCSV = Directory.GetCurrentDirectory()
        End If

        saveFileDialog = New SaveFileDialog()
        saveFileDialog.Title = CSV_DIALOG_TITLE_EXPORT
        saveFileDialog.InitialDirectory = strDialogCSV
        ' Suggested name built from the export file-name constant and the current time. The user
        ' can change it in the dialog.
        saveFileDialog.FileName = AppGlobal.Format.ToGG(Date.Now, CSV_DEFAULT_FILENAME_EXPORT)
        saveFileDialog.Filter = CSV_DIALOG_FILTER
        saveFileDialog.FilterIndex = CSV_DIALOG_FILTER_INDEX
        saveFileDialog.RestoreDirectory = True

        ' OK ボタンがクリックされたとき、選択されたファイル名を表示する
        ret = (saveFileDialog.ShowDialog() = DialogResult.OK)
        ' ファイルパスを代入
        strFilePath = saveFileDialog.FileName

        ' 後片付け
        saveFileDialog.Dispose()
        saveFileDialog = Nothing

        If ret Then
            ' The export writes the rows currently in the grid, which means the selected group
            ' only and including edits not yet saved to the database. The folder is remembered and
            ' a message shown only when the file was written.
            ret = Me.createExportCSVFile(strFilePath)
            If ret Then

                Me.ShowInformationBox(Me, "CSV出力が完了しました。")
                ' 出力した場所を記憶
                Me.mExportedDirectoryCSV = Path.GetDirectoryName(strFilePath)

            End If
        End If

    End Sub

    ' /*==========================================================================*/
    ' Name    : btnUpdate_Click(イベントハンドラ)
    ' Content : ユーザー情報の登録及び更新
    ' /*==========================================================================*/
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnUpdate.Click

        ' Only True checkbox values are added, and CBool of an empty cell is False. The list
        ' therefore holds one True per ticked row and is empty when nothing is ticked.
        Dim getCheck As ArrayList = New ArrayList()    ' チェックボックスの値
        Dim dt As DataTable                             ' 読み込み用Table
        Dim result As Boolean                           ' メッセージボックスの格納

        For i As Integer = 0 To DGVAccount.RowCount - 1
            If CBool(DGVAccount.Rows(i).Cells("chSelect").Value) = True Then
                getCheck.Add(DGVAccount.Rows(i).Cells("chSelect").Value)
            End If
        Next

        ' IndexOf returns -1 only when the list is empty, meaning no row is ticked.
        Dim index As Integer = getCheck.IndexOf(True)

        If index.Equals(-1) Then
            Me.ShowInformationBox(Me, "登録対象を指定してください。")
            Exit Sub
        End If

        ' データグリッドビューの値のチェック
        If Not Me.dgvCheck() Then
            ' dgvCheck colours bad cells and shows its own messages, so nothing more is reported
            ' here. No SQL has been built yet at this point.
            Exit Sub
        End If

        ' SQL文の構築
        Dim sqlUpdate As String                         ' UPDATE文
        Dim sqlUpdateLog As ArrayList                   ' UPDATE文の格納先
        Dim sqlRelation As String                       ' 関連テーブルのUPDATE文
        Dim sqlRelationLog As ArrayList                 ' 関連テーブルのUPDATE文の格納先
        Dim sqlInsert As String                         ' INSERT文
        Dim sqlInsertLog As ArrayList                   ' INSERT文の格納先

        ' SQL文の初期化
        sqlUpdateLog = New ArrayList
        ' Three separate lists are filled: user-row UPDATEs, related-table UPDATEs and INSERTs.
        ' executeSQL runs them in that order inside one transaction set.
        sqlUpdate = String.Empty
        sqlRelationLog = New ArrayList
        sqlRelation = String.Empty
        sqlInsertLog = New ArrayList
        sqlInsert = String.Empty

        ' 登録・更新処理
        For i As Integer = 0 To DGVAccount.RowCount - 1

            ' チェックが入っている場合
            If CBool(DGVAccount.Rows(i).Cells("chSelect").Value) = True Then

                ' 登録済みのユーザーとチェックしようとしているユーザーが同じかどうかをチェック
                dt = Me.getUserData(DGVAccount.Rows(i).Cells("col_ID").Value.ToString.Trim)

                Dim resultArray As ArrayList = New ArrayList

                ' When the ID cell differs from the ID the row was loaded with, the row is being
                ' renamed or is new (a new row has no loaded ID). The new ID must not exist yet.
                ' Any failed row stops the whole button action before anything is written.
                ' dgvCheck has already rejected ticked rows whose ID cell is empty.
                If DGVAccount.Rows(i).Cells("col_ID").Value.Equals(DGVAccount.Rows(i).Cells("col_BeforeID").Value) = False Then
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Me.ShowInformationBox(Me, "既に同じＩＤが登録されています。")
                        Exit Sub
                    End If
                End If

                ' IDをチェック
                ' 固定のユーザーIDは登録できない
                If AppGlobal.User.IsFixUserID(DGVAccount.Rows(i).Cells("col_ID").Value.ToString.Trim) Then
                    ' IDs reserved by AppGlobal.User.IsFixUserID are refused with the same message
                    ' as a duplicate ID.
                    Me.ShowInformationBox(Me, "既に同じＩＤが登録されています。")
                    Exit Sub
                End If

                ' The chosen group must still exist in the group table. If the query fails,
                ' getGroupData returns Nothing, and this condition then lets the row through.
                dt = Me.getGroupData(CStr(DGVAccount.Rows(i).Cells("col_Group").Value))
                If dt IsNot Nothing AndAlso dt.Rows.Count < 1 Then
                    Me.ShowInformationBox(Me, "既にグループ情報が変更されています。")
                    Exit Sub
                End If

                ' 更新する
                If Not DGVAccount.Rows(i).Cells("col_BeforeID").Value Is Nothing Then
                    ' An UPDATE keyed on the loaded ID (col_BeforeID), so one statement both
                    ' renames the ID and rewrites the other fields. Every value is passed through
                    ' GetSqlStringValue. The update time comes from the server-side expression and
                    ' the updater is the logged-in user.
                    sqlUpdate = "UPDATE [ユーザー情報] SET"
                    sqlUpdate &= " [ID] = " & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_ID").Value.ToString.Trim())

                    ' An empty password cell is stored as an empty string literal rather than
                    ' NULL.
                    If DGVAccount.Rows(i).Cells("col_Pass").Value Is Nothing Then
                        sqlUpdate &= ",[パスワード]=''"
                    Else
                        sqlUpdate &= ",[パスワード]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_Pass").Value.ToString.Trim())
                    End If

                    sqlUpdate &= ",[グループ]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_Group").Value.ToString.Trim())
                    sqlUpdate &= ",[担当者コード]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_ChargeCode").Value.ToString.Trim())
                    sqlUpdate &= ",[担当者名]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_ChargeName").Value.ToString.Trim())
                    sqlUpdate &= ",[組織コード]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_FormCode").Value.ToString.Trim())
                    sqlUpdate &= ",[組織名]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_FormName").Value.ToString.Trim())
                    sqlUpdate &= ",[役職コード]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_PositionCode").Value.ToString.Trim())
                    sqlUpdate &= ",[役職名]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_PositionName").Value.ToString.Trim())
                    sqlUpdate &= ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql()
                    sqlUpdate &= ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)
                    ' Matching on the old ID is what lets the row be found after its ID cell has
                    ' been edited. For example, a row loaded as "u01" and retyped as "u02" updates
                    ' the record whose ID is "u01".
                    sqlUpdate &= " WHERE [ID]=" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_BeforeID").Value.ToString.Trim())

                    ' SQL文をArrayListに入れる
                    '  更新
                    sqlUpdateLog.Add(sqlUpdate)
                    ' createUpdate returns statements that rewrite UpdateUser from the old ID to
                    ' the new one in the related tables. The list is empty when the ID is
                    ' unchanged. The related-table list includes the user table itself, so
                    ' UpdateUser values naming the renamed user are rewritten there too.
                    Dim tmp As ArrayList = createUpdate(DGVAccount.Rows(i).Cells("col_BeforeID").Value.ToString.Trim, DGVAccount.Rows(i).Cells("col_ID").Value.ToString.Trim)
                    For j As Integer = 0 To tmp.Count - 1
                        sqlRelationLog.Add(tmp.Item(j))
                    Next

                ElseIf DGVAccount.Rows(i).Cells("col_BeforeID").Value Is Nothing Then

                    ' SQL文の追加（登録）
                    sqlInsert = "INSERT INTO [ユーザー情報]([ID],[パスワード],[グループ]"
                    ' Rows with no loaded ID become INSERTs. These are rows typed into the grid
                    ' and rows appended by CSV import, which never fills col_BeforeID.
                    sqlInsert &= ",[担当者コード],[担当者名],[組織コード],[組織名]"
                    sqlInsert &= ",[役職コード],[役職名]"
                    sqlInsert &= ",[UpdateTime],[UpdateUser]"
                    sqlInsert &= ")VALUES("

                    sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_ID").Value.ToString.Trim()) & ","

                    If DGVAccount.Rows(i).Cells("col_Pass").Value Is Nothing Then
                        ' Each empty cell is inserted as an empty string literal, so the stored
                        ' columns hold empty strings rather than NULL. Only ID and group are
                        ' required, and dgvCheck enforces that.
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_Pass").Value.ToString.Trim()) & ","
                    End If

                    sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_Group").Value.ToString.Trim()) & ","

                    If DGVAccount.Rows(i).Cells("col_ChargeCode").Value Is Nothing Then
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_ChargeCode").Value.ToString.Trim()) & ","
                    End If

                    If DGVAccount.Rows(i).Cells("col_ChargeName").Value Is Nothing Then
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_ChargeName").Value.ToString.Trim()) & ","
                    End If

                    If DGVAccount.Rows(i).Cells("col_FormCode").Value Is Nothing Then
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_FormCode").Value.ToString.Trim()) & ","
                    End If

                    If DGVAccount.Rows(i).Cells("col_FormName").Value Is Nothing Then
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_FormName").Value.ToString.Trim()) & ","
                    End If

                    If DGVAccount.Rows(i).Cells("col_PositionCode").Value Is Nothing Then
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_PositionCode").Value.ToString.Trim()) & ","
                    End If

                    If DGVAccount.Rows(i).Cells("col_PositionName").Value Is Nothing Then
                        sqlInsert &= "''" & ","
                    Else
                        sqlInsert &= GetSqlStringValue(DGVAccount.Rows(i).Cells("col_PositionName").Value.ToString.Trim()) & ","
                    End If

                    ' The insert takes its update time from the server expression and its updater
                    ' from the logged-in user, the same as the UPDATE branch.
                    sqlInsert &= AppGlobal.DB.GetServerNowSql() & ","
                    sqlInsert &= GetSqlStringValue(AppGlobal.User.UserID.ToString.Trim()) & ")"

                    ' SQL文をArrayListに入れる
                    '  登録
                    sqlInsertLog.Add(sqlInsert)

                End If

            End If

        Next

        ' The question comes after every statement has been built and validated. Declining here
        ' leaves the database untouched and keeps the grid as it is.
        result = Me.ShowQuestionBox(Me, "指定したユーザー情報を登録・更新します。↓宜しいですか？", False)

        If result = False Then Exit Sub

        ' ステータスを「入力不可」に設定
        Me.Enabled = False
        ' The form is disabled during the write. This disable does not set the initialising
        ' combination while the combo might change, because the cursor and UseWaitCursor are
        ' restored together below.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        ' 登録・更新処理の実行
        result = Me.executeSQL(sqlUpdateLog, sqlRelationLog, sqlInsertLog)

        ' ステータスを「入力可」に設定
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        ' Whatever the result, the grid is reloaded from the database below. Unsaved grid edits
        ' and ticks are dropped even when the write failed and was rolled back.
        If result Then
            Me.ShowInformationBox(Me, "ユーザー情報を更新しました。")
        End If

        ' データグリッドビューの値を全てクリア
        Me.DGVAccount.Rows.Clear()

        dt = Nothing
        ' The reload uses the currently selected group as its filter.
        dt = Me.getUserInformationData()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Call showUserInformationData(dt)
        End If

        ' The reload leaves every row unticked, so the toggle button goes back to its "select all"
        ' label.
        btnAllCheck.Text = "全選択"
        mIsEdit = False
    End Sub

    ' /*==========================================================================*/
    ' Name    : btnDelete_Click(イベントハンドラ)
    ' Content : ユーザー情報の削除
    ' /*==========================================================================*/
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim getSelect As ArrayList = New ArrayList      ' DGVのチェックボックスの情報を格納
        Dim getID As ArrayList = New ArrayList          ' DGVのIDを格納
        Dim sql As String                               ' SQL文格納用
        Dim dt As DataTable                             ' DB読み込み用Table
        Dim result As Boolean                           ' 登録フラグ
        Dim getUpdateTime As ArrayList = New ArrayList
        Dim getUpdateUser As ArrayList = New ArrayList

        ' 削除できるデータがあるかチェック
        For i As Integer = 0 To DGVAccount.RowCount - 1
            ' For each ticked row, the current ID and the hidden update time and updater are
            ' collected. Rows typed by hand leave the hidden cells empty, so they contribute only
            ' an ID.
            If CBool(DGVAccount.Rows(i).Cells("chSelect").Value) = True Then
                getSelect.Add(DGVAccount.Rows(i).Cells("chSelect").Value)
                If Not DGVAccount.Rows(i).Cells("col_ID").Value Is Nothing Then
                    getID.Add(DGVAccount.Rows(i).Cells("col_ID").Value)
                End If
                If Not DGVAccount.Rows(i).Cells("col_UpdateTime").Value Is Nothing Then
                    getUpdateTime.Add(DGVAccount.Rows(i).Cells("col_UpdateTime").Value)
                End If
                If Not DGVAccount.Rows(i).Cells("col_UpdateUser").Value Is Nothing Then
                    getUpdateUser.Add(DGVAccount.Rows(i).Cells("col_UpdateUser").Value)
                End If

            End If
        Next

        ' 一件以上の削除対象がないか判断したい
        If (getID.Count.Equals(0) Or (getUpdateTime.Count.Equals(0) And getUpdateUser.Count.Equals(0))) Then
            ' Shown when no ticked row has an ID, or when no ticked row has either hidden update
            ' column. A selection made only of hand-typed rows ends here.
            Me.ShowInformationBox(Me, "削除できるデータがありません。")
            Exit Sub
        End If

        ' 削除する対象のチェック
        Dim index As Integer = getSelect.IndexOf(True)

        ' 削除データが無い場合処理終了
        If index.Equals(-1) Then
            Me.ShowInformationBox(Me, "削除対象を指定してください。")
            Exit Sub
        End If

        ' Contains compares the current ID cells of the ticked rows with the logged-in user ID
        ' using Equals. It is case-sensitive and looks at the cell as edited, not the loaded ID.
        If getID.Contains(AppGlobal.User.UserID) Then
            Me.ShowInformationBox(Me, "ログイン中のユーザーIDを削除することはできません。")
            Exit Sub
        End If

        ' 削除するデータを選択する
        result = Me.ShowQuestionBox(Me, "指定したユーザー情報を全て削除します。↓削除して宜しいですか？", False)

        If result Then
            ' checkNowSaveData runs only after the user agrees. It re-reads each ticked row by its
            ' loaded ID and updater and stops the delete if any of them no longer matches the
            ' database.
            result = Me.checkNowSaveData()
        End If

        If Not result Then Exit Sub

        ' ステータスを「入力不可」に設定
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim sqlArray As ArrayList = New ArrayList    ' SQL文をArrayListに入れる
        Dim strSql As String                         ' SQL文格納用

        ' SQL文の追加（削除）
        For i As Integer = 0 To DGVAccount.RowCount - 1
            ' DELETEs are built only for rows loaded from the database, and they are keyed on the
            ' loaded ID. A row whose ID cell was retyped but not saved still deletes the stored
            ' record.
            If CBool(DGVAccount.Rows(i).Cells("chSelect").Value) = True And DGVAccount.Rows(i).Cells("col_BeforeID").Value Is Nothing = False Then
                strSql = "DELETE FROM ユーザー情報"
                strSql += " WHERE [ID] = "
                strSql &= "" & GetSqlStringValue(DGVAccount.Rows(i).Cells("col_BeforeID").Value.ToString.Trim()) & ""

                sqlArray.Add(strSql)

            End If
        Next

        ' 削除処理の実行
        result = ClearUserIDData(sqlArray)

        ' ステータスを「入力可」に設定
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        If result Then
            Me.ShowInformationBox(Me, "指定したユーザー情報を削除しました。")
        End If

        ' グループフィールドに入った値を記憶
        Dim index2 As Integer = Me.cmbGroup.SelectedIndex

        ' データグリッドビューの値を全てクリア
        DGVAccount.Rows.Clear()

        dt = Nothing
        ' As after an update, the grid is rebuilt from the database whatever the outcome, filtered
        ' by the current group.
        dt = Me.getUserInformationData()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Call showUserInformationData(dt)
        End If

        btnAllCheck.Text = "全選択"
        ' The combo index saved before the reload is written back. Assigning the index it already
        ' has raises no change event.
        cmbGroup.SelectedIndex = index2
        mIsEdit = False
    End Sub

    ' /*==========================================================================*/
    ' Name    : btnGroupEdit_Click(イベントハンドラ)
    ' Content : グループ設定モーダルフォーム起動
    ' /*==========================================================================*/
    Private Sub btnGroupEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroupEdit.Click

        ' 選択中のグループを記憶
        Dim Group As String = CStr(cmbGroup.SelectedItem)
        ' モーダルフォームのオープン
        Dim Form As アカウントグループ設定old

        ' The group dialog may add, rename or remove groups. After it closes, the combo, the grid
        ' columns (whose group drop-down is filled from the database) and the rows are all
        ' rebuilt. Grid edits are dropped here without the mIsEdit question.
        Form = New アカウントグループ設定old
        ' The dialog edits the group named in its text box; "（新規登録）" asks it for a new group.
        Form.GroupTextbox.Text = If(cmbGroup.SelectedIndex > 0, Group, "（新規登録）")
        Form.StartPosition = FormStartPosition.CenterParent
        Form.ShowDialog(Me)
        Form.Dispose()

        ' Clearing the items leaves the combo with no selection. clearControls, which fetches the
        ' list before choosing an index, therefore builds an unfiltered query.
        cmbGroup.Items.Clear()

        ' DGVを再生成
        Me.DGVAccount.Columns.Clear()
        ' The columns are removed first because initializeDataGridView adds every column by fixed
        ' name. Removing them also means the group drop-down column is re-created from the current
        ' group table.
        Call Me.initializeDataGridView()

        ' 一覧表示の初期化
        Call Me.clearControls()

        ' Group is Nothing when no combo item was selected before the dialog opened.
        If Group Is Nothing Then
            Exit Sub
        End If

        ' The previous group is selected again only if it still exists after the dialog. Selecting
        ' it raises SelectedIndexChanged, which reloads the grid for that group.
        If Me.cmbGroup.Items.Contains(Group) Then
            Me.cmbGroup.SelectedItem = CObj(Group)
        End If

    End Sub

    ' /*==========================================================================*/
    ' Name    : btnClose_Click(イベントハンドラ)
    ' Content : フォーム終了 
    '           Update 2011/04/05
    ' /*==========================================================================*/
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnClose.Click

        ' フォームを閉じる処理
        Me.Close()

    End Sub

#End Region

#Region "チェックボックス選択処理"

    ' /*==========================================================================*/
    ' Name    : btnAllCheck_Click(イベントハンドラ)
    ' Content : 表内のデータを全選択する
    ' /*==========================================================================*/
    Private Sub btnAllCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllCheck.Click

        ' チェックされているところの数
        Dim count As Integer = 0

        ' Stops at the first ticked row. Cells that were never ticked hold Nothing, so their
        ' Equals call throws, and the empty Catch treats that as unticked.
        For Each data As DataGridViewRow In DGVAccount.Rows
            Try
                ' チェックが入っているか確認
                If data.Cells(0).Value.Equals(True) = True Then
                    count += 1
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next

        ' チェックがあったらすべてを解除する
        Dim selectedValue As Boolean
        selectedValue = True
        ' A toggle. If any row is ticked, every row is unticked; if none is ticked, every row is
        ' ticked. The button label then names the next action. For example, with 1 of 5 rows
        ' ticked, one click clears all 5.
        If count > 0 Then
            selectedValue = False
            btnAllCheck.Text = "全選択"
        Else
            btnAllCheck.Text = "全解除"
        End If

        ' Stops one short of the last row, which this form treats elsewhere as the empty new-entry
        ' row. Each assignment raises CellValueChanged and so sets mIsEdit.
        For i As Integer = 0 To DGVAccount.RowCount - 2
            DGVAccount(0, i).Value = selectedValue
        Next

        ' コントロールの更新
        Me.DGVAccount.VirtualMode = True
        Me.DGVAccount.VirtualMode = False

    End Sub


#End Region


#Region "データベース関連"
    ' /*==========================================================================*/
    ' Name    : getUserData
    ' Content : IDの取得
    ' /*==========================================================================*/
    Private Function getUserData(ByRef UserID As String) As DataTable

        Dim sql As String
        Dim dt As DataTable
        dt = Nothing

        ' Looks up a single user by ID. btnUpdate only tests whether rows come back. A query error
        ' is reported and Nothing is returned, and the caller treats Nothing like an empty result.
        ' The ByRef argument is not modified.
        sql = "SELECT * FROM ユーザー情報"
        sql &= " WHERE [ID] = " & GetSqlStringValue(UserID) & ""

        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "ユーザーID取得中にエラーが発生しました。", ex, sql)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        ' Nothing when the query threw. Otherwise a table with zero rows means the ID is free.
        Return dt

    End Function

    ' /*==========================================================================*/
    ' Name    : getGroupData
    ' Content : グループ名の取得
    ' /*==========================================================================*/
    Private Function getGroupData(ByRef Group As String) As DataTable

        Dim sql As String
        Dim dt As DataTable
        dt = Nothing

        ' Same pattern as getUserData, for the group table. btnUpdate treats zero rows as "the
        ' group has been changed".
        sql = "SELECT * FROM [グループ情報]"
        sql &= " WHERE [グループ] = " & GetSqlStringValue(Group) & ""

        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "グループ情報の取得中にエラーが発生しました。", ex, sql)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        Return dt

    End Function

    ' /*==========================================================================*/
    ' Name    : createUpdate
    ' Content : アカウントID関連テーブルのID update文の生成
    ' /*==========================================================================*/
    Private Function createUpdate(ByVal BeforeUserName As String, _
                                  ByVal UserName As String) As ArrayList

        ' アカウントIDを関連テーブルのIDとして持つテーブルの配列
        Dim relationTables() As String = { _
                "選挙人台帳", _
                "選挙人異動情報", _
                "入場券返送情報", _
                "選挙情報", _
                "投票者数情報", _
                "投票録情報", _
                "投票立会人情報", _
                "投票録集計情報", _
                "投票録投票者情報", _
                "投票情報", _
                "ユーザー情報", _
                "グループ情報", _
                "汎用マスタ", _
                "ホスト取込設定情報", _
                "ホスト取込項目情報", _
                "ホスト転送設定情報", _
                "ホスト転送項目情報", _
                "外字変換マスタ", _
                "メッセージマスタ", _
                "選挙人台帳付帯情報"}

        ' 返り値用配列
        Dim updateSQLArray As New ArrayList

        ' SQL文
        Dim sql As String = String.Empty

        ' SET句（共通）
        Dim updTail As String = " SET [UpdateUser] = " & GetSqlStringValue(UserName) & ""
        ' Example: renaming "u01" to "u02" gives, for each matching table, UPDATE <table> SET
        ' [UpdateUser] = <u02> WHERE [UpdateUser] = <u01>, with both values passed through
        ' GetSqlStringValue.
        updTail &= " WHERE [UpdateUser] = " & GetSqlStringValue(BeforeUserName) & ""

        ' 関連テーブルの全てにupdateをかけると処理に時間がかかるため、
        ' IDを変更する場合のみupdateをかける
        If BeforeUserName.Equals(UserName) Then
            ' When the ID is unchanged, no related table is touched and the returned list is
            ' empty. Equals is case-sensitive, so changing only the letter case counts as a
            ' rename.
            Return updateSQLArray
        End If

        ' Only the two database kinds below build statements. For any other kind the Select
        ' matches nothing and the empty list is returned.
        Select Case AppGlobal.DB.GetSettingDatabaseKind(False)

            Case DatabaseKind.MdbJet

                Dim dt As DataTable = Nothing
                ' The Jet path opens its own OleDb connection from the mdb connection string
                ' rather than the shared one. It reads the schema for objects of type TABLE only.
                Dim cn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection()

                ' Access の場合
                Try
                    cn.ConnectionString = AppGlobal.DB.GetConnectionStringMdb(0, False).ConnectionString
                    cn.Open()

                    ' テーブル情報を取得する
                    dt = cn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, _
                        New Object() {Nothing, Nothing, Nothing, "TABLE"})

                    ' アカウントIDを関連テーブルのIDとして持つ全てのテーブルに対しSQL文作成
                    For i As Integer = 0 To dt.Rows.Count - 1

                        ' The schema name is upper-cased and then looked up in the fixed list with
                        ' an ordinal comparison. A table that exists in the database but is not
                        ' listed gets no statement, and a listed table missing from the database
                        ' is skipped as well.
                        If relationTables.Contains(dt.Rows(i)("TABLE_NAME").ToString.ToUpper) Then
                            sql = "UPDATE " & dt.Rows(i)("TABLE_NAME").ToString.ToUpper & ""
                            sql &= updTail

                            ' SQL文を格納
                            updateSQLArray.Add(sql)
                        End If

                    Next

                Catch ex As Exception
                    ' エラー時
                    Me.ShowErrorBox(AppGlobal.User, "テーブル情報取得中にエラーが発生しました。", ex)
                    ' On any failure, the whole list is cleared, so no partial set of
                    ' related-table updates is returned. Closing the connection a second time just
                    ' after the Try is harmless.
                    cn.Close()
                    updateSQLArray.Clear()
                End Try

                cn.Close()

            ' The SQL Server path borrows the shared AppGlobal connection. It asks GetSchema for
            ' entries whose table type is BASE TABLE and filters them through the same name list.
            Case DatabaseKind.SqlServer

                Dim cn As System.Data.Common.DbConnection = Nothing
                Dim dt As DataTable = Nothing

                ' SQL Server の場合
                Try
                    AppGlobal.DB.OpenConnection(False)
                    ' The connection is fetched after OpenConnection, so the schema query runs on
                    ' an open connection.
                    cn = AppGlobal.DB.GetConnection()
                    ' テーブル情報を取得する
                    dt = cn.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "BASE TABLE"})

                    ' アカウントIDを関連テーブルのIDとして持つ全てのテーブルに対しSQL文作成
                    For inx As Integer = 0 To dt.Rows.Count - 1

                        If relationTables.Contains(dt.Rows(inx)("TABLE_NAME").ToString.ToUpper) Then
                            sql = "UPDATE " & dt.Rows(inx)("TABLE_NAME").ToString.ToUpper & ""
                            sql &= updTail

                            ' SQL文を格納
                            updateSQLArray.Add(sql)
                        End If

                    Next

                Catch ex As Exception
                    ' エラー時
                    Me.ShowErrorBox(AppGlobal.User, "テーブル情報取得中にエラーが発生しました。", ex)
                    ' The list is cleared only when the schema table was obtained. If GetSchema
                    ' itself threw, dt is still Nothing, but no statement has been added yet
                    ' either.
                    If dt IsNot Nothing Then
                        dt.Dispose()
                        dt = Nothing
                        updateSQLArray.Clear()
                    End If

                End Try
                ' The shared connection is closed here because this method opened it. executeSQL
                ' opens it again later for the actual writes.
                If AppGlobal.DB.IsOpened() Then
                    AppGlobal.DB.CloseConnection(False)
                End If
                If cn IsNot Nothing Then
                    cn = Nothing
                End If
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
        End Select

        ' Contains one statement per matching table, or is empty when the ID did not change, the
        ' kind is unknown or reading the schema failed.
        Return updateSQLArray

    End Function

    ' /*==========================================================================*/
    ' Name    : executeSQL
    ' Content : アカウントの更新
    ' /*==========================================================================*/
    Private Function executeSQL(ByRef updateDataArray As ArrayList,
                                ByRef updateTableArray As ArrayList,
                                ByRef insertDataArray As ArrayList) As Boolean

        Dim ret As Boolean
        Dim i As Integer
        Dim Cnt As Integer
        Dim sql As String

        ' ret starts True, so empty statement lists lead straight to a commit.
        ret = True

        ' 戻り値用
        Dim dt As DataTable = Nothing

        ' トランザクション
        Dim trans() As Common.DbTransaction = Nothing

        ' コマンドオブジェクト
        Dim cm() As Common.DbCommand = Nothing

        ' コマンド生成
        cm = Nothing

        Try

            ' データベースを開く
            AppGlobal.DB.OpenConnection(False)

            ' トランザクション設定
            trans = AppGlobal.DB.GetDataTransaction(Data.IsolationLevel.Serializable)

            ' コマンド生成
            cm = AppGlobal.DB.GetDataCommand()

            ' GetDataTransaction and GetDataCommand return arrays that are paired by index. Every
            ' statement is executed on every pair, and all pairs are committed or rolled back
            ' together at the end.
            For i = 0 To trans.Length - 1
                ' DBコマンドにトランザクションを設定
                cm(i).Transaction = trans(i)
            Next

            If updateDataArray.Count > 0 Then

                For k As Integer = 0 To trans.Length - 1
                    For j As Integer = 0 To updateDataArray.Count - 1
                        cm(k).CommandTimeout = 0
                        Cnt = AppGlobal.DB.ExecuteCommandSql(cm(k), DirectCast(updateDataArray.Item(j), String))
                        ' Each user-row UPDATE must change exactly one row. Zero rows means the
                        ' loaded ID no longer exists, or has already been changed, in the
                        ' database. More than one row gets the generic failure message.
                        ret = (Cnt = 1)

                        If Not ret Then
                            ' Exit For leaves only the statement loop of the current transaction
                            ' pair. ret stays False, so everything is rolled back at the end.
                            If Cnt < 1 Then
                                sql = "該当するユーザー情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                            Else
                                sql = String.Concat("ユーザー情報を更新できませんでした。")
                            End If

                            Me.ShowErrorBox(AppGlobal.User, sql, Nothing, cm(k))
                            Exit For
                        End If
                    Next
                Next
            End If


            ' The related-table updates run only if every user-row UPDATE succeeded. Their row
            ' counts are ignored because a table may hold any number of rows, including none, by
            ' that updater. Only an exception fails this step.
            If ret = True And updateTableArray.Count > 0 Then

                Try
                    For k As Integer = 0 To trans.Length - 1
                        For j As Integer = 0 To updateTableArray.Count - 1
                            cm(k).CommandTimeout = 0
                            Cnt = AppGlobal.DB.ExecuteCommandSql(cm(k), DirectCast(updateTableArray.Item(j), String))
                        Next
                    Next
                Catch ex As MessageDialogErrorException
                    Me.ShowErrorBox(AppGlobal.User, "ユーザー情報の更新中にエラーが発生しました。", ex)
                    ret = False
                Catch ex As Exception
                    Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex)
                    ret = False
                End Try

            End If

            ' INSERTs run only if everything before them succeeded. Each one must add exactly one
            ' row.
            If ret AndAlso insertDataArray.Count > 0 Then

                For k As Integer = 0 To trans.Length - 1
                    For j As Integer = 0 To insertDataArray.Count - 1
                        cm(k).CommandTimeout = 0
                        Cnt = AppGlobal.DB.ExecuteCommandSql(cm(k), DirectCast(insertDataArray.Item(j), String))
                        ret = (Cnt = 1)

                        If Not ret Then
                            If Cnt < 1 Then
                                sql = "ユーザー情報が既に登録されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                            Else
                                sql = String.Concat("ユーザー情報を登録できませんでした。")
                            End If
                            Me.ShowErrorBox(AppGlobal.User, sql, Nothing, cm(k))
                            Exit For
                        End If
                    Next
                Next

            End If

        Catch ex As MessageDialogErrorException
            Me.ShowErrorBox(AppGlobal.User, "処理中にエラーが発生しました。", ex)
            ret = False

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "処理中にエラーが発生しました。", ex)
            ret = False

        End Try

        ' All transactions are committed when ret is still True and all are rolled back otherwise.
        ' An exception while committing is reported and turns the result into failure.
        Try
            ' トランザクションコミット
            If Not trans Is Nothing Then
                For i = 0 To trans.Length - 1
                    If ret Then
                        trans(i).Commit()
                    Else
                        trans(i).Rollback()
                    End If
                Next
            End If

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "処理中にエラーが発生しました。", ex)
            ret = False
        End Try

        ' データベースを閉じる
        If AppGlobal.DB.IsOpened() Then
            ' The connection is closed and every command and transaction is disposed on success
            ' and failure alike. The arrays can be Nothing if opening the connection failed.
            AppGlobal.DB.CloseConnection(False)
        End If

        If cm IsNot Nothing Then
            For i = 0 To cm.Length - 1
                cm(i).Dispose()
                cm(i) = Nothing
            Next
            cm = Nothing
        End If

        If trans IsNot Nothing Then
            For i = 0 To trans.Length - 1
                trans(i).Dispose()
                trans(i) = Nothing
            Next
            trans = Nothing
        End If

        Return ret

    End Function

    ' /*==========================================================================*/
    ' Name    : checkNowSaveData
    ' Content : 選択されたデータが変更されていないか調べる(IDとUpdateUserのcheck)
    ' /*==========================================================================*/
    Private Function checkNowSaveData() As Boolean

        ' Each exit path restores the Enabled state the form had on entry, so a caller that has
        ' already disabled the form stays disabled.
        Dim FormEnableOnStart As Boolean = Me.Enabled   ' フォームの入力許可の状態を保存しておく

        ' データベースからデータを取得するため、
        ' ステータスを「入力不可」に設定
        Me.Enabled = False

        ' With no database object, or one that has not been created, the check fails, and
        ' btnDelete then stops without deleting.
        If AppGlobal.DB Is Nothing Then
            ' 状態復帰
            Me.Enabled = FormEnableOnStart
            Return False
        End If

        If AppGlobal.DB.IsCreated() = False Then
            ' 状態復帰
            Me.Enabled = FormEnableOnStart
            Return False
        End If

        Dim dt As DataTable = Nothing

        For i As Integer = 0 To DGVAccount.RowCount - 1

            If CBool(DGVAccount.Rows(i).Cells("chSelect").Value) = True Then

                ' Looks each ticked row up by loaded ID and updater. Zero rows means the record
                ' was deleted or updated by someone else since the list was loaded. For a ticked
                ' row with no loaded ID, CStr gives Nothing, so getUserInformationData builds its
                ' full-list query instead, and the row passes whenever that list is not empty.
                dt = getUserInformationData(CStr(DGVAccount.Rows(i).Cells("col_BeforeID").Value),
                                            CStr(DGVAccount.Rows(i).Cells("col_UpdateUser").Value))

                ' データ数のチェック
                If dt Is Nothing OrElse dt.Rows.Count < 1 Then
                    ' The first mismatch stops the check and returns False. Rows after it are not
                    ' examined.
                    Me.ShowInformationBox(Me, "該当する情報が変更されている可能性があります。↓この画面を閉じた後、↓状態を確認してください。")
                    ' 状態復帰
                    Me.Enabled = FormEnableOnStart
                    Return False
                End If

            End If

        Next

        ' 状態復帰
        Me.Enabled = FormEnableOnStart

        Return True

    End Function


    ' /*==========================================================================*/
    ' Name    : ClearUserIDData
    ' Content : ユーザー情報の削除
    ' /*==========================================================================*/
    Private Function ClearUserIDData(ByRef deleteArray As ArrayList) As Boolean

        Dim ret As Boolean
        Dim i As Integer
        Dim Cnt As Integer
        Dim sql As String

        ret = True

        ' 戻り値用
        Dim dt As DataTable = Nothing

        ' トランザクション
        Dim trans() As Common.DbTransaction = Nothing

        ' コマンドオブジェクト
        Dim cm() As Common.DbCommand = Nothing

        ' コマンド生成
        cm = Nothing

        Try

            ' データベースを開く
            AppGlobal.DB.OpenConnection(False)

            ' トランザクション設定
            trans = AppGlobal.DB.GetDataTransaction(Data.IsolationLevel.Serializable)

            ' コマンド生成
            cm = AppGlobal.DB.GetDataCommand()

            For i = 0 To trans.Length - 1
                ' DBコマンドにトランザクションを設定
                cm(i).Transaction = trans(i)
            Next

            ' 削除処理
            For k As Integer = 0 To trans.Length - 1
                ' Every DELETE must remove at least one row. Zero rows means the record is already
                ' gone, and then everything is rolled back. An empty list executes nothing and
                ' commits.
                For j As Integer = 0 To deleteArray.Count - 1
                    cm(k).CommandTimeout = 0
                    Cnt = AppGlobal.DB.ExecuteCommandSql(cm(k), DirectCast(deleteArray.Item(j), String))
                    ret = (Cnt > 0)

                    If Not ret Then
                        sql = "該当するユーザー情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                        Me.ShowErrorBox(AppGlobal.User, sql, Nothing, cm(k))
                        Exit For
                    End If
                Next
            Next

        Catch ex As MessageDialogErrorException
            Me.ShowErrorBox(AppGlobal.User, "ユーザー情報の削除中にエラーが発生しました。", ex)
            ret = False

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "削除中にエラーが発生しました。", ex)
            ret = False

        End Try

        Try
            ' トランザクションコミット
            If Not trans Is Nothing Then
                For i = 0 To trans.Length - 1
                    ' Commit and rollback follow the same all-or-nothing rule as executeSQL.
                    If ret Then
                        trans(i).Commit()
                    Else
                        trans(i).Rollback()
                    End If
                Next
            End If

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "削除処理中にエラーが発生しました。", ex)
            ret = False
        End Try

        ' データベースを閉じる
        If AppGlobal.DB.IsOpened() Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If cm IsNot Nothing Then
            For i = 0 To cm.Length - 1
                cm(i).Dispose()
                cm(i) = Nothing
            Next
            cm = Nothing
        End If

        If trans IsNot Nothing Then
            For i = 0 To trans.Length - 1
                trans(i).Dispose()
                trans(i) = Nothing
            Next
            trans = Nothing
        End If

        Return ret

    End Function

#End Region

#Region " 初期化処理・ユーザー定義のメソッド"
    ' /*==========================================================================*/
    ' Name    : initializeDataGridView
    ' Content : DataGridViewの設定

    ' /*==========================================================================*/
    Private Sub initializeDataGridView()

        ' 行削除無効
        Me.DGVAccount.AllowUserToDeleteRows = False

        ' チェックボックスの作成
        Dim ch As New DataGridViewCheckBoxColumn

        ' チェックボックスの場所の設定をする
        Me.DGVAccount.Columns.Add(ch)

        ' チェックボックスのカラム名を決める
        ch.Name = "chSelect"

        ' ヘッダーの名前
        Me.DGVAccount.Columns("chSelect").HeaderText = "選択"
        ' The checkbox column is added first, so it sits at index 0. The select-all button, the
        ' dirty-state handler and the toggle loop all address it by that index rather than by
        ' name.
        Me.DGVAccount.Columns("chSelect").Width = 45

        ' ID格納カラム追加
        Me.DGVAccount.Columns.Add("col_ID", "ID")
        ' Columns are not sortable, which keeps grid row positions equal to the order the rows
        ' were loaded in. The CSV merge writes back by row position and relies on this.
        Me.DGVAccount.Columns("col_ID").SortMode = DataGridViewColumnSortMode.NotSortable

        ' パスワード格納カラム追加
        Me.DGVAccount.Columns.Add("col_Pass", "パスワード")
        Me.DGVAccount.Columns("col_Pass").SortMode = DataGridViewColumnSortMode.NotSortable


        ' --------------------------------------
        ' グループコンボボックスの作成
        ' --------------------------------------
        ' コンボボックスの作成
        Dim cb As New DataGridViewComboBoxColumn

        ' DBからデータを取得
        Dim dt As DataTable = Nothing

        ' Groups offered in the drop-down. Administrators get every group and masters get every
        ' group except level 255. Any other user also gets the unfiltered query, because that
        ' branch adds no condition.
        Dim sql As String = "SELECT [グループ],[レベル] FROM グループ情報"
        If AppGlobal.User.IsAdministrator Then
            ' 管理者であれば全てのグループを登録、更新できる
        ElseIf AppGlobal.User.IsMaster Then
            ' マスターであればレベルが一般者と同等のグループを登録、更新できる
            sql &= " WHERE [レベル] <> " & CStr(255)
        Else
            ' それ以外の場合なし
        End If

        Try
            dt = AppGlobal.DB.GetDataTable(sql)

            If dt.Rows.Count > 0 Then

                ' コンボボックスに取得したデータを追加
                For inx As Integer = 0 To dt.Rows.Count - 1
                    ' A grid cell whose value is not in this list cannot be displayed by the combo
                    ' column. getUserInformationData applies the same level-255 exclusion for
                    ' masters, so the loaded rows match the list.
                    cb.Items.Add(Me.GetString(dt.Rows(inx)("グループ")))
                Next
            End If

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "選挙情報取得中にエラーが発生しました。", ex, sql)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If

        End Try

        ' データグリッドビューのコンボボックスに作成したコンボボックスを追加
        Me.DGVAccount.Columns.Insert(Me.DGVAccount.Columns("col_Pass").Index + 1, cb)
        ' The column is inserted directly after the password column and then named. Lookups by
        ' "col_Group" work only after this line.
        cb.Name = "col_Group"
        ' カラムの表示名
        Me.DGVAccount.Columns("col_Group").HeaderText = "グループ"
        Me.DGVAccount.Columns("col_Group").Width = 130
        Me.DGVAccount.Columns.Add("col_ChargeCode", "担当者コード")
        Me.DGVAccount.Columns("col_ChargeCode").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVAccount.Columns("col_ChargeCode").Width = 90

        Me.DGVAccount.Columns.Add("col_ChargeName", "担当者名")
        Me.DGVAccount.Columns("col_ChargeName").SortMode = DataGridViewColumnSortMode.NotSortable

        Me.DGVAccount.Columns.Add("col_FormCode", "組織コード")
        Me.DGVAccount.Columns("col_FormCode").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVAccount.Columns("col_FormCode").Width = 75

        Me.DGVAccount.Columns.Add("col_FormName", "組織名")
        Me.DGVAccount.Columns("col_FormName").SortMode = DataGridViewColumnSortMode.NotSortable

        Me.DGVAccount.Columns.Add("col_PositionCode", "役職コード")
        Me.DGVAccount.Columns("col_PositionCode").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVAccount.Columns("col_PositionCode").Width = 75

        Me.DGVAccount.Columns.Add("col_PositionName", "役職名")
        Me.DGVAccount.Columns("col_PositionName").SortMode = DataGridViewColumnSortMode.NotSortable

        Me.DGVAccount.Columns.Add("col_UpdateTime", "更新日")
        Me.DGVAccount.Columns("col_UpdateTime").SortMode = DataGridViewColumnSortMode.NotSortable
        ' The hidden update time and updater carry the values checkNowSaveData compares against
        ' the database.
        Me.DGVAccount.Columns("col_UpdateTime").Visible = False
        Me.DGVAccount.Columns.Add("col_UpdateUser", "更新者")
        Me.DGVAccount.Columns("col_UpdateUser").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVAccount.Columns("col_UpdateUser").Visible = False

        ' The hidden loaded ID marks a row as stored. Its value is the key for UPDATE and DELETE;
        ' when it is empty, the row is INSERTed.
        Me.DGVAccount.Columns.Add("col_BeforeID", "変更前のID")
        Me.DGVAccount.Columns("col_BeforeID").SortMode = DataGridViewColumnSortMode.NotSortable
        Me.DGVAccount.Columns("col_BeforeID").Visible = False

        ' データグリッドビューのフォント設定
        Me.DGVAccount.Font = New Font(Me.DGVAccount.Font.Name, 10)
        ' 名前、組織名、役職名は個人用のフォントを使う
        If Not GetFontFamilyForPersonal() Is Nothing Then
            ' The name, organisation-name and position-name columns use the personal font at size
            ' 10 when one is available. The rest of the grid keeps its own font family at size 10.
            Me.DGVAccount.Columns("col_ChargeName").DefaultCellStyle.Font =
                New Font(GetFontFamilyForPersonal, 10, FontStyle.Regular)
            Me.DGVAccount.Columns("col_FormName").DefaultCellStyle.Font =
                New Font(GetFontFamilyForPersonal, 10, FontStyle.Regular)
            Me.DGVAccount.Columns("col_PositionName").DefaultCellStyle.Font =
                New Font(GetFontFamilyForPersonal, 10, FontStyle.Regular)
        End If

    End Sub


    ' /*==========================================================================*/
    ' Name     : clearControls
    ' Content : 各コントロールの状態クリア処理(初期化処理)
    ' /*==========================================================================*/
    Private Sub clearControls()

        Dim arr As ArrayList
        Dim dt As DataTable = Nothing

        dt = Me.getUserInformationData()

        ' When no rows come back, the panels and both write buttons are disabled and the combo
        ' keeps its old items. For example, with an empty group table, the LEFT JOIN in
        ' getUserInformationData returns no rows and this branch is taken.
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then

            ' The message is shown whether the database was missing, the query failed or the table
            ' was simply empty.
            Me.ShowInformationBox(Me, "一覧表示できるユーザー情報がありません。")
            mIsEdit = False
            Me.pnlGroup.Enabled = False
            Me.pnlDGV.Enabled = False
            btnUpdate.Enabled = False
            btnDelete.Enabled = False
            Exit Sub

        ElseIf dt.Rows.Count > 0 Then
            Me.pnlGroup.Enabled = True
            Me.pnlDGV.Enabled = True
            btnUpdate.Enabled = True
            btnDelete.Enabled = True
        End If

        ' The flag is cleared before the index change below, so that the change it raises reloads
        ' without asking. During Shown, that change is skipped by the initialising check.
        mIsEdit = False                     ' 一覧を作り直すため編集状態を破棄（グループ切替の確認を出さない）
        Me.cmbGroup.Items.Clear()
        Me.cmbGroup.Items.Add("全てのグループ")    ' 初期値グループを追加
        Me.cmbGroup.SelectedIndex = 0       ' cmbGroupのデフォルトを全てのグループに設定

        arr = New ArrayList

        ' The query sorts by group, so repeated names are adjacent and removeOverlap can drop
        ' them. For example, groups A, A, B become A, B. A group with no users still appears once
        ' because of the LEFT JOIN, so it is listed too.
        For i As Integer = 0 To dt.Rows.Count - 1
            arr.Add(Me.GetString(dt.Rows(i)("グループ")))
        Next
        ' removeOverlap also appends the repeated names, such as "A" above, to doubleCountArray.
        arr = removeOverlap(arr)

        ' アカウントを追加(グループごとに追加)
        For inx As Integer = 0 To arr.Count - 1
            Me.cmbGroup.Items.Add(arr.Item(inx))
        Next

        ' データグリッドビューの値を全てクリア
        DGVAccount.Rows.Clear()

        ' データグリッドビューに取得したデータを設定
        Call showUserInformationData(dt)

        ' Filling the grid raises CellValueChanged, so the flag is cleared once more after the
        ' fill.
        mIsEdit = False

    End Sub

    ' /*==========================================================================*/
    ' Name    : getUserInformationData
    ' Content : ユーザー情報の取得
    ' /*==========================================================================*/
    Private Function getUserInformationData(Optional ByVal wUserID As String = Nothing,
                                            Optional ByVal wUpdateUser As String = Nothing) As DataTable

        ' データベースがまだ作成されていない場合はNothing
        If AppGlobal.DB Is Nothing Then
            ' Without a created database, Nothing is returned and the callers show the "no users"
            ' message.
            Return Nothing
        End If

        If AppGlobal.DB.IsCreated() = False Then
            Return Nothing
        End If

        Dim sql As String
        Dim dt As DataTable

        ' SQL文生成
        sql = "SELECT ユーザー情報.[ID],ユーザー情報.[パスワード],グループ情報.[グループ],"
        sql &= " グループ情報.[レベル],ユーザー情報.[担当者コード],ユーザー情報.[担当者名],"
        sql &= " ユーザー情報.[組織コード],ユーザー情報.[組織名],ユーザー情報.[役職コード],"
        sql &= " ユーザー情報.[役職名],ユーザー情報.[UpdateTime],ユーザー情報.[UpdateUser]"
        ' The join starts from the group table. A group without users yields one row whose user
        ' columns are empty, and showUserInformationData removes rows whose ID cell ends up as an
        ' empty string.
        sql &= " FROM グループ情報 LEFT JOIN ユーザー情報"
        sql &= " ON グループ情報.[グループ] = ユーザー情報.[グループ]"

        ' Called without arguments, this builds the list query for the grid; with an ID, it builds
        ' the single-row check used before deletion. Under VB string comparison, an empty string
        ' also equals Nothing and selects the list query.
        If wUserID = Nothing Then
            ' 編集対象の元のデータをDBから取得する場合 ここから↓
            ' 管理者であれば全てのユーザー情報を取得できる
            ' マスターであれば一般者と同等のユーザー情報を取得できる
            If AppGlobal.User.IsAdministrator Then
                ' Index 0 is "all groups", so only a later index adds the group filter, and the
                ' combo text is used as the group name.
                If cmbGroup.SelectedIndex > 0 Then
                    sql &= " WHERE グループ情報.[グループ] = " & GetSqlStringValue(cmbGroup.Text)
                End If
            ElseIf AppGlobal.User.IsMaster Then
                ' Masters never see users in level-255 groups, either in the list or in the combo
                ' built from it.
                sql &= " WHERE [レベル] <> " & CStr(255)     ' レベル255のグループの情報を取得しない
                If cmbGroup.SelectedIndex > 0 Then
                    sql &= " AND グループ情報.[グループ] = " & GetSqlStringValue(cmbGroup.Text)
                End If
            Else
                ' 一般者は、ユーザー情報の参照しかできないため、ここでは扱わない
            End If
            ' Any other user gets no WHERE clause, only the ordering, so the whole join is
            ' returned.
            sql &= " ORDER BY グループ情報.[グループ] ASC;"
            ' 編集対象の元のデータをDBから取得する場合 ここまで↑
        Else
            ' 上で作成したSQL文に続けて
            ' ユーザーIDとユーザー情報登録者はユーザー名が一致するもの というWHERE句を指定する
            sql &= " WHERE ユーザー情報.[ID] = " & GetSqlStringValue(wUserID)
            ' Filtering on user columns also removes group rows that have no users, so a match
            ' means a user with that exact ID and updater still exists.
            sql &= " AND ユーザー情報.[UpdateUser] = " & GetSqlStringValue(wUpdateUser)
            sql &= " ;"
        End If

        ' SQL文実行
        dt = Nothing
        Try
            ' A query error is reported and Nothing is returned, and every caller treats Nothing
            ' like an empty result.
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "ユーザー情報の取得中にエラーが発生しました。", ex, sql)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        Return dt

    End Function

    ' /*==========================================================================*/
    ' Name    : showUserInformationData
    ' Content :　ログインユーザー情報表示
    ' /*==========================================================================*/
    Private Function showUserInformationData(ByVal wTable As DataTable) As Boolean

        Dim result As Boolean   ' チェック用
        Dim i As Integer            ' 一時格納用

        result = False

        ' Rows are addressed by the same index i as the table row. This holds only when the grid
        ' starts with no data rows, and every caller clears the rows first.
        For i = 0 To wTable.Rows.Count - 1

            ' 一行追加
            DGVAccount.Rows.Add()

            ' DGVに貼付
            DGVAccount.Rows(i).Cells("col_ID").Value = Me.GetString(wTable.Rows(i)("ID"))
            DGVAccount.Rows(i).Cells("col_Pass").Value = Me.GetString(wTable.Rows(i)("パスワード"))
            DGVAccount(("col_Group"), i).Value = Me.GetString(wTable.Rows(i)("グループ"))
            DGVAccount.Rows(i).Cells("col_ChargeCode").Value = Me.GetString(wTable.Rows(i)("担当者コード"))
            DGVAccount.Rows(i).Cells("col_ChargeName").Value = Me.GetString(wTable.Rows(i)("担当者名"))
            DGVAccount.Rows(i).Cells("col_FormCode").Value = Me.GetString(wTable.Rows(i)("組織コード"))
            DGVAccount.Rows(i).Cells("col_FormName").Value = Me.GetString(wTable.Rows(i)("組織名"))
            DGVAccount.Rows(i).Cells("col_PositionCode").Value = Me.GetString(wTable.Rows(i)("役職コード"))
            DGVAccount.Rows(i).Cells("col_PositionName").Value = Me.GetString(wTable.Rows(i)("役職名"))
            DGVAccount.Rows(i).Cells("col_UpdateTime").Value = Me.GetString(wTable.Rows(i)("UpdateTime"))
            DGVAccount.Rows(i).Cells("col_UpdateUser").Value = Me.GetString(wTable.Rows(i)("UpdateUser"))
            ' The loaded ID is copied into the hidden column. Later edits to the visible ID leave
            ' this value alone, so the stored record can still be found.
            DGVAccount.Rows(i).Cells("col_BeforeID").Value = Me.GetString(wTable.Rows(i)("ID"))


            Dim resultID As String = AppGlobal.User.UserID  ' 比較用の変数（ログイン中のユーザー）
            Dim ID As String = Me.GetString(wTable.Rows(i)("ID"))   ' 比較用の変数（データベース）

            ' The logged-in user's own row gets read-only, grey ID and group cells. The CSV merge
            ' reads the read-only flag of the ID cell to refuse group changes for this row.
            If resultID.Equals(ID) Then
                ' 編集不能に設定
                DGVAccount.Rows(i).Cells("col_ID").ReadOnly = True
                DGVAccount.Rows(i).Cells("col_Group").ReadOnly = True

                ' 背景色を変える
                DGVAccount.Rows(i).Cells("col_ID").Style.BackColor = Color.DarkGray
                DGVAccount.Rows(i).Cells("col_ID").Style.SelectionBackColor = Color.DarkGray
                DGVAccount.Rows(i).Cells("col_ID").Style.SelectionForeColor = Color.SpringGreen

                DGVAccount.Rows(i).Cells("col_Group").Style.BackColor = Color.DarkGray
                DGVAccount.Rows(i).Cells("col_Group").Style.SelectionBackColor = Color.DarkGray
                DGVAccount.Rows(i).Cells("col_Group").Style.SelectionForeColor = Color.SpringGreen

            End If

            result = True

        Next

        Dim indexID As Integer
        indexID = 0

        ' Removes rows whose ID is an empty string, which are the empty groups from the LEFT JOIN.
        ' After a removal the index steps back so the row that moved up is checked next. Example:
        ' rows a, "", b, new → a kept, "" removed, b kept. The index then rests on the trailing
        ' new row, whose ID is Nothing and is never advanced past.
        For j As Integer = 0 To DGVAccount.Rows.Count - 1
            If Not DGVAccount.Rows(indexID).Cells("col_ID").Value Is Nothing Then
                If DGVAccount.Rows(indexID).Cells("col_ID").Value.Equals(String.Empty) Then
                    DGVAccount.Rows.RemoveAt(indexID)
                    indexID -= 1
                End If
                indexID += 1
            End If

        Next

        ' コントロールの更新
        Me.DGVAccount.VirtualMode = True
        Me.DGVAccount.VirtualMode = False

        ' データがあればTrueを返す
        Return result

    End Function

    ' /*==========================================================================*/
    ' Name    : DGVAccount_CellValueChanged(イベントハンドラ)
    ' Content : データグリッドビューの値が変わった時に呼ばれる

    ' /*==========================================================================*/
    Private Sub DGVAccount_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DGVAccount.CellValueChanged

        ' Raised for values set in code as well as by typing, which is why each reload clears the
        ' flag again afterwards.
        mIsEdit = True

    End Sub

    ' /*==========================================================================*/
    ' Name    : DGVAccount_CurrentCellDirtyStateChanged(イベントハンドラ)
    ' Content : データグリッドビュー内のチェックボックスのチェック
    ' チェックボックスの設定を許可する（1クリック目でチェックを入れられるようにする） 

    ' /*==========================================================================*/
    Private Sub DGVAccount_CurrentCellDirtyStateChanged(ByVal sender As System.Object, _
                                                        ByVal e As System.EventArgs) _
                                                        Handles DGVAccount.CurrentCellDirtyStateChanged
        ' A tick would otherwise stay uncommitted until the cell loses focus. Committing here
        ' makes the first click change the value and lets the button label be worked out right
        ' away.
        Dim count As Integer

        ' セルがチェックボックスの列の場合
        If DGVAccount.CurrentCellAddress.X = 0 AndAlso DGVAccount.IsCurrentCellDirty Then
            ' CommitEdit stores the checkbox value and raises CellValueChanged, so ticking a row
            ' also counts as an edit.
            DGVAccount.CommitEdit(DataGridViewDataErrorContexts.Commit)

            ' Same scan as the select-all button. Any ticked row makes the button offer "clear
            ' all", and none makes it offer "select all".
            count = 0
            For Each data As DataGridViewRow In DGVAccount.Rows
                Try
                    ' チェックが入っているか確認
                    If data.Cells(0).Value.Equals(True) = True Then
                        count += 1
                        Exit For

                    End If
                Catch ex As Exception
                End Try
            Next

            If count > 0 Then
                btnAllCheck.Text = "全解除"
            Else
                btnAllCheck.Text = "全選択"
            End If

        End If

    End Sub

    ' /*==========================================================================*/
    ' Name    : DGVAccount_CellEnter(イベントハンドラ)
    ' Content : セル選択時にそのセルのIME設定を変更
    '           （名前フォームでひらがなを打ってから
    '             ID、パスワードフォームに行った場合にiMEをOFFにする
    ' /*==========================================================================*/
    Private Sub DGVAccount_CellEnter(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles DGVAccount.CellEnter

        ' The Case expressions are column indexes looked up at run time, since the columns are
        ' created in code.
        Select Case e.ColumnIndex

            Case Me.DGVAccount.Columns("col_ID").Index, Me.DGVAccount.Columns("col_Pass").Index, Me.DGVAccount.Columns("col_ChargeCode").Index,
             Me.DGVAccount.Columns("col_FormCode").Index, Me.DGVAccount.Columns("col_PositionCode").Index
                ' Code, ID and password columns switch the IME off so Latin input is not
                ' converted.
                Me.DGVAccount.ImeMode = System.Windows.Forms.ImeMode.Disable
                Exit Select

            Case Me.DGVAccount.Columns("col_ChargeName").Index, Me.DGVAccount.Columns("col_FormName").Index, Me.DGVAccount.Columns("col_PositionName").Index
                ' Name columns switch to hiragana input. Any other column keeps whatever mode the
                ' previous cell left.
                Me.DGVAccount.ImeMode = System.Windows.Forms.ImeMode.Hiragana
                Exit Select
            Case Else

        End Select

    End Sub

    ' /*==========================================================================*/
    ' Name    : DGVAccount_CellPainting(イベントハンドラ)
    ' Content : 行ヘッダー行番号カラーリング
    ' /*==========================================================================*/
    Private Sub DGVAccount_CellPainting(ByVal sender As Object,
                                        ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
    Handles DGVAccount.CellPainting

        ' 行ヘッダー用ペイント処理
        If ((e.ColumnIndex < 0) And (e.RowIndex >= 0)) Then

            ' 背景の描画
            ' e.PaintBackgroundでは行ヘッダーの線が消えてしまう
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            ' ディスプレイに描画する範囲を決定する
            Dim r As Rectangle = e.CellBounds
            ' The cell is shrunk by 2 pixels on each side so the right-aligned number does not
            ' touch the header border. Row index 0 is drawn as 1.
            r.Inflate(-2, -2)

            ' 行番号（RowIndex + 1）を描画する
            TextRenderer.DrawText(e.Graphics,
            (e.RowIndex + 1).ToString(),
            e.CellStyle.Font,
            r,
            e.CellStyle.ForeColor,
            TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            ' ペイント処理が完了したことを知らせる
            e.Handled = True

        End If

    End Sub

    ' /*==========================================================================*/
    ' Name    : dgvCheck
    ' Content : データグリッドビューの値のエラーチェック
    ' /*==========================================================================*/
    Private Function dgvCheck() As Boolean

        ' ret ends up False when any field check or the duplicate check fails. Both messages can
        ' appear in a single call.
        Dim ret As Boolean = True               ' DBへのアクセス及び更新をするための確認用
        Dim isOK As Boolean = True              ' データグリッドビューの全てのエラーチェックが完了するまでの確認用
        Dim resultArray As ArrayList            ' IDの重複を避けるための配列
        Dim i, j As Integer                     ' カウンタ

        isOK = True
        ret = True

        resultArray = New ArrayList

        ' Only ticked rows are checked, and the last row is left out. Each checked row is first
        ' reset to white, so red marks from an earlier check disappear.
        For i = 0 To DGVAccount.Rows.Count - 2
            If CBool(DGVAccount.Rows(i).Cells("chSelect").Value) = True Then

                ''背景色を白色に（入力可）
                Me.DGVAccount.Rows(i).Cells("col_ID").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_Pass").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_Group").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_ChargeCode").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_ChargeName").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_FormCode").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_FormName").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_PositionCode").Style.BackColor = Color.White
                Me.DGVAccount.Rows(i).Cells("col_PositionName").Style.BackColor = Color.White

                ' 1列目IDのチェック
                If Me.DGVAccount.Rows(i).Cells("col_ID").Value Is Nothing Then
                    ' ID is required and limited to 20 characters. A 21-character ID is marked
                    ' red, and only IDs that pass are collected for the duplicate test.
                    Me.DGVAccount.Rows(i).Cells("col_ID").Style.BackColor = Color.Red
                    isOK = False
                ElseIf Me.DGVAccount.Rows(i).Cells("col_ID").Value.ToString.Length > 20 Then
                    Me.DGVAccount.Rows(i).Cells("col_ID").Style.BackColor = Color.Red
                    isOK = False
                Else
                    ' Only valid IDs of ticked rows go into the duplicate test, so an unticked row
                    ' can never make a ticked row count as a duplicate.
                    resultArray.Add(CStr(DGVAccount.Rows(i).Cells("col_ID").Value))
                End If

                ' 2列目パスワードのチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_Pass").Value Is Nothing Then
                    ' Limits checked: password 200, person code 15, person name 30, organisation
                    ' code 10, organisation name 20, position code 10, position name 20. Empty
                    ' cells pass every limit.
                    If Me.DGVAccount.Rows(i).Cells("col_Pass").Value.ToString.Length > 200 Then
                        Me.DGVAccount.Rows(i).Cells("col_Pass").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If

                ' 3列目選択されているグループのチェック
                If Me.DGVAccount(("col_Group"), i).Value Is Nothing Then
                    ' The group is required. A cell left empty is marked red.
                    Me.DGVAccount.Rows(i).Cells("col_Group").Style.BackColor = Color.Red
                    isOK = False
                End If

                ' 4列目担当者コードのチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_ChargeCode").Value Is Nothing Then
                    If Me.DGVAccount.Rows(i).Cells("col_ChargeCode").Value.ToString.Length > 15 Then
                        Me.DGVAccount.Rows(i).Cells("col_ChargeCode").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If

                ' 5列目担当者名のチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_ChargeName").Value Is Nothing Then
                    If Me.DGVAccount.Rows(i).Cells("col_ChargeName").Value.ToString.Length > 30 Then
                        Me.DGVAccount.Rows(i).Cells("col_ChargeName").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If

                ' 6列目組織コードのチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_FormCode").Value Is Nothing Then
                    If Me.DGVAccount.Rows(i).Cells("col_FormCode").Value.ToString.Length > 10 Then
                        Me.DGVAccount.Rows(i).Cells("col_FormCode").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If

                ' 7列目組織名のチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_FormName").Value Is Nothing Then
                    If Me.DGVAccount.Rows(i).Cells("col_FormName").Value.ToString.Length > 20 Then
                        Me.DGVAccount.Rows(i).Cells("col_FormName").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If

                ' 8列目役職コードのチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_PositionCode").Value Is Nothing Then
                    If Me.DGVAccount.Rows(i).Cells("col_PositionCode").Value.ToString.Length > 10 Then
                        Me.DGVAccount.Rows(i).Cells("col_PositionCode").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If

                ' 9列目役職名のチェック
                If Not Me.DGVAccount.Rows(i).Cells("col_PositionName").Value Is Nothing Then
                    If Me.DGVAccount.Rows(i).Cells("col_PositionName").Value.ToString.Length > 20 Then
                        Me.DGVAccount.Rows(i).Cells("col_PositionName").Style.BackColor = Color.Red
                        isOK = False
                    End If
                End If


            End If
        Next

        ' Field errors do not stop the method, so duplicate IDs are still marked in the same call.
        If isOK = False Then
            Me.ShowInformationBox(Me, "登録できない情報が含まれています")
            ret = False
        End If

        ' 設定された値をソート
        resultArray.Sort()

        ' 配列の中に重複した値がある場合
        If Not (Me.removeOverlap(resultArray).Count.Equals(resultArray.Count)) Then
            ' After sorting, duplicates are adjacent, so removeOverlap returns fewer items and
            ' records each repeated value. Example: b, a, b → a, b, b → a, b with [b] recorded.
            ' Every row whose ID equals a recorded value turns red, ticked or not.
            For j = 0 To DGVAccount.Rows.Count - 2
                If doubleCountArray.Contains(DGVAccount.Rows(j).Cells("col_ID").Value) Then
                    Me.DGVAccount.Rows(j).Cells("col_ID").Style.BackColor = Color.Red
                End If
            Next
            Me.ShowInformationBox(Me, "重複した値が含まれています")
            ret = False
        End If
        ' Cleared on every exit, so values recorded by one call, or by clearControls, are not
        ' matched by the next call.
        doubleCountArray.Clear()
        Return ret

    End Function

    ' /*==========================================================================*/
    ' Name    : removeOverlap
    ' Content : ソート済みの値から重複を除く（重複した値は doubleCountArray に記録）
    ' /*==========================================================================*/
    Private Function removeOverlap(ByRef numArray As ArrayList) As ArrayList

        ' 返り値
        Dim numArray2 As ArrayList = New ArrayList

        ' 配列の中に値がある場合
        If numArray.Count > 0 Then

            ' 配列の一つ目の要素は必ず配列2に追加
            numArray2.Add(numArray(0))

            ' 配列の要素が一個より多かった場合
            If numArray.Count > 1 Then
                ' Only adjacent values are compared, so the input must already be sorted. A value
                ' that appears three times is recorded twice. Example: a, a, a → returns a and
                ' records a, a.
                For i As Integer = 0 To numArray.Count - 2

                    ' 比較する数と前の数字が違う場合は追加(重複を避ける)
                    If Not numArray(i).Equals(numArray(i + 1)) Then
                        numArray2.Add(numArray(i + 1))
                    Else
                        ' The value is added even when the list is sorted group names and not IDs,
                        ' which is why dgvCheck clears the list at the end.
                        doubleCountArray.Add(numArray(i))
                    End If

                Next
            End If

        End If

        ' Empty input returns an empty list. A single item is returned unchanged.
        Return numArray2
    End Function


#End Region

#Region "外部ファイル（CSV）入出力処理"

    ' /*==========================================================================*/
    ' Name    : createExportCSVFile
    ' Content : アカウント一覧データのCSV出力
    ' /*==========================================================================*/
    Private Function createExportCSVFile(ByRef strFilePath As String) As Boolean

        Dim ret As Boolean = True

        ' 既に開かれていないことを確認してから開く
        Dim fileStream As System.IO.FileStream = Nothing
        Try
            ' The write probe fails, and the export stops with a message, when the file is locked
            ' or the path cannot be written. It creates the file if it does not exist yet.
            fileStream = File.OpenWrite(strFilePath)
            fileStream.Close()

        Catch ex As Exception
            Me.ShowInformationBox(Me, "ファイルを使用することができません。")
            ret = False

        Finally
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
                fileStream = Nothing
            End If
        End Try

        ' The writer opens with append False, so an existing file is replaced. Encoding.Default is
        ' the system ANSI code page, and the import reads with the same encoding.
        If ret Then

            ' StreamWriterクラスの新しいインスタンスを初期化する
            Dim sw As StreamWriter = Nothing
            Try
                ' 文字コードを指定してファイルを書き込む
                sw = New StreamWriter(strFilePath, False, Encoding.Default)

                ' Nine columns, one per layout member. No header line is written, so every line of
                ' the file is data.
                Dim cols As Integer = [System].Enum.GetValues(GetType(ExportCsvLayout)).Length

                Dim strDatas As String()
                For row As Integer = 0 To DGVAccount.RowCount - 1
                    ' The trailing new-entry row is skipped. Every other grid row is written,
                    ' ticked or not.
                    If DGVAccount.Rows(row).IsNewRow Then
                        Continue For
                    End If
                    strDatas = New String(cols - 1) {}
                    strDatas(ExportCsvLayout.ID) = Me.GetString(DGVAccount.Rows(row).Cells("col_ID").Value).Trim()
                    strDatas(ExportCsvLayout.パスワード) = Me.GetString(DGVAccount.Rows(row).Cells("col_Pass").Value).Trim()
                    strDatas(ExportCsvLayout.グループ) = Me.GetString(DGVAccount.Rows(row).Cells("col_Group").Value).Trim()
                    strDatas(ExportCsvLayout.担当者コード) = Me.GetString(DGVAccount.Rows(row).Cells("col_ChargeCode").Value).Trim()
                    strDatas(ExportCsvLayout.担当者名) = Me.GetString(DGVAccount.Rows(row).Cells("col_ChargeName").Value).Trim()
                    strDatas(ExportCsvLayout.組織コード) = Me.GetString(DGVAccount.Rows(row).Cells("col_FormCode").Value).Trim()
                    strDatas(ExportCsvLayout.組織名) = Me.GetString(DGVAccount.Rows(row).Cells("col_FormName").Value).Trim()
                    strDatas(ExportCsvLayout.役職コード) = Me.GetString(DGVAccount.Rows(row).Cells("col_PositionCode").Value).Trim()
                    strDatas(ExportCsvLayout.役職名) = Me.GetString(DGVAccount.Rows(row).Cells("col_PositionName").Value).Trim()
                    ' Each field is trimmed, passed through quoteCsvField and joined with commas.
                    ' Example: ID u1 with organisation name a,b gives u1,...,"a,b",..., which
                    ' splitCsvLine reads back as a single field.
                    sw.WriteLine(String.Join(CSV_DELIMITER_CHAR, Array.ConvertAll(strDatas, New Converter(Of String, String)(AddressOf quoteCsvField))))
                Next

                ' The writer is closed inside the Try, so a failure while flushing is reported and
                ' the export counts as failed.
                sw.Close()

            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "ファイルの作成中にエラーが発生しました。", ex)
                ' 例外が発生した時の処理
                ret = False
            Finally
                If Not sw Is Nothing Then
                    sw.Dispose()
                    sw = Nothing
                End If
            End Try
        End If

        Return ret

    End Function

    ' /*==========================================================================*/
    ' Name    : readInportCSVFile
    ' Content : アカウント一覧データのCSV取込
    ' /*==========================================================================*/
    Private Function readInportCSVFile(ByRef strFilePath As String) As Boolean

        Dim errorText As StringBuilder = New StringBuilder
        Dim DateNow As DateTime = Date.Now ' 現在の日付時刻

        ' 既に開かれていないことを確認してから開く
        Dim fileStream As System.IO.FileStream = Nothing
        Dim ret As Boolean = True

        Try
            ' Opening with FileShare.None fails while any other program holds the file open, so a
            ' file still open elsewhere is refused before reading starts.
            fileStream = File.Open(strFilePath, FileMode.Open, FileAccess.Read, FileShare.None)
            fileStream.Close()

        Catch ex As Exception
            Me.ShowInformationBox(Me, "ファイルを使用することができません。")
            ret = False

        Finally
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
                fileStream = Nothing
            End If
        End Try

        ' csvファイルの読み込み
        Dim FileArray As ArrayList = Nothing

        If ret Then

            ' 読み込み
            '  ファイル内容を文字コード指定して読み込む
            Dim sr As StreamReader = Nothing
            Try
                ' Read with the same default encoding the export writes with.
                sr = New StreamReader(strFilePath, System.Text.Encoding.Default)

                ' Lines splitting into fewer than nine fields are skipped without a log entry.
                ' Extra fields are kept, but only the first nine are used.
                Dim cols As Integer = [System].Enum.GetValues(GetType(InportCsvLayout)).Length
                FileArray = New ArrayList
                Dim readLine As String = sr.ReadLine()

                While readLine IsNot Nothing
                    ' The line is trimmed before splitting. Blank lines produce no fields and are
                    ' skipped.
                    readLine = readLine.Trim
                    Dim subItems As String() = Nothing
                    If Not String.IsNullOrEmpty(readLine) Then
                        subItems = Me.splitCsvLine(readLine)
                    End If
                    ' Example: "u1,pw,G1" splits into 3 fields, fewer than 9, and is ignored.
                    If subItems IsNot Nothing AndAlso subItems.Length >= cols Then
                        ' 左右のスペースを除去（各要素）
                        For i As Integer = 0 To subItems.Length - 1
                            ' Trimming runs after the quotes are removed, so spaces inside a
                            ' quoted value are trimmed as well.
                            subItems(i) = subItems(i).Trim()
                        Next
                        FileArray.Add(subItems)
                    End If
                    readLine = sr.ReadLine()
                End While

                sr.Close()

            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "CSVファイルの取込中にエラーが発生しました。", ex)
                ' 例外が発生した時の処理
                ret = False
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                    sr = Nothing
                End If
            End Try
        End If

        ' A file whose lines were all skipped is treated as having no data and nothing is changed.
        If ret AndAlso FileArray.Count < 1 Then

            ' メッセージレベル エラー時に表示するダイアログ
            Me.ShowErrorBox(AppGlobal.User, "CSVファイル内に使用できるデータがありません。")
            ret = False

        End If

        ' Failures up to this point have already shown their own message, so the method returns
        ' without writing a log.
        If Not ret Then
            Return ret
        End If

        ' データのチェック
        errorText.AppendLine(CSV_ERROR_LOG_HEADER_INPORT.Replace("[処理日時]", AppGlobal.Format.ToGG(DateNow, CSV_ERROR_LOG_HEADER_DATE_FORMAT)))
        ' checkError records whether any line was rejected. The other counter records how many
        ' lines were accepted.
        Dim checkError As Boolean = False
        Dim checkedInhalte As Integer = 0       ' チェック済み内容の数

        ' グループ一覧を使うためにデータグリッドビュー内の列を直接参照している
        Dim subsCombo As DataGridViewComboBoxColumn = DirectCast(DGVAccount.Columns("col_Group"), DataGridViewComboBoxColumn)

        ' データグリッドビュー内の全てのデータを列挙する
        Dim DGVLines As ArrayList = New ArrayList
        Dim DGVLine As Hashtable
        Dim DGVLockID As Hashtable
        Dim DGVLockgroup As Hashtable

        ' A snapshot of the grid in row order. Each entry keeps the trimmed values, the row
        ' position, whether the ID cell is locked, and whether a CSV line has already been merged
        ' into it.
        For i As Integer = 0 To DGVAccount.RowCount - 1
            If DGVAccount.Rows(i).IsNewRow Then
                Continue For
            End If
            DGVLine = New Hashtable
            DGVLine("ID") = Me.GetString(DGVAccount.Rows(i).Cells("col_ID").Value).Trim()
            DGVLine("パスワード") = Me.GetString(DGVAccount.Rows(i).Cells("col_Pass").Value).Trim()
            DGVLine("グループ") = Me.GetString(DGVAccount.Rows(i).Cells("col_Group").Value).Trim()
            DGVLine("担当者コード") = Me.GetString(DGVAccount.Rows(i).Cells("col_ChargeCode").Value).Trim()
            DGVLine("担当者名") = Me.GetString(DGVAccount.Rows(i).Cells("col_ChargeName").Value).Trim()
            DGVLine("組織コード") = Me.GetString(DGVAccount.Rows(i).Cells("col_FormCode").Value).Trim()
            DGVLine("組織名") = Me.GetString(DGVAccount.Rows(i).Cells("col_FormName").Value).Trim()
            DGVLine("役職コード") = Me.GetString(DGVAccount.Rows(i).Cells("col_PositionCode").Value).Trim()
            DGVLine("役職名") = Me.GetString(DGVAccount.Rows(i).Cells("col_PositionName").Value).Trim()
            DGVLine("編集前ID") = Me.GetString(DGVAccount.Rows(i).Cells("col_BeforeID").Value).Trim()

            ' Read-only marks the logged-in user's own row, set by showUserInformationData.
            DGVLine("LockID") = DGVAccount.Rows(i).Cells("col_ID").ReadOnly
            DGVLine("Index") = i
            DGVLine("InportData") = CObj(False)

            DGVLines.Add(DGVLine)

        Next

        ' CSVデータのチェック
        For i As Integer = 0 To FileArray.Count - 1

            ' Each line goes through empty ID, empty group, unknown group and ID matching, in that
            ' order. The first failure logs the line and skips it.
            Dim inhalte As String() = DirectCast(FileArray.Item(i), String())
            Dim lineCheck As Boolean = True

            ' ID 空欄チェック
            If lineCheck Then
                ' Field 0 is the ID in the import layout.
                If String.IsNullOrEmpty(inhalte(0)) Then
                    Me.readInportCSVFile_AppendError("IDが設定されていません。", inhalte, errorText)
                    checkError = True
                    lineCheck = False
                End If
            End If

            ' group 空欄チェック
            If lineCheck Then
                ' Field 2 is the group in the import layout.
                If String.IsNullOrEmpty(inhalte(2)) Then
                    Me.readInportCSVFile_AppendError("グループが設定されていません。", inhalte, errorText)
                    checkError = True
                    lineCheck = False
                End If
            End If

            ' group 値チェック
            If lineCheck Then
                ' The match is case-sensitive. Example: with a group "G1", the value "g1" is
                ' rejected as unregistered.
                lineCheck = False
                For j As Integer = 0 To subsCombo.Items.Count - 1
                    If DirectCast(subsCombo.Items(j), String).Equals(inhalte(2)) Then
                        lineCheck = True
                        Exit For
                    End If
                Next
                If Not lineCheck Then
                    Me.readInportCSVFile_AppendError("登録されていないグループ """ & inhalte(2) & """ が設定されています。", inhalte, errorText)
                    checkError = True
                End If
            End If

            ' ID重複チェック
            If lineCheck Then
                Dim addData As Boolean = True
                ' Every snapshot entry whose ID equals the line's ID is considered, including
                ' entries added by earlier lines. An entry already filled by an earlier line means
                ' the file repeats that ID, and the later line is rejected.
                For j As Integer = 0 To DGVLines.Count - 1
                    DGVLockID = DirectCast(DGVLines.Item(j), Hashtable)
                    If DirectCast(DGVLockID("ID"), String).Equals(inhalte(0)) Then
                        ' The first line for an ID wins, and later lines for the same ID are
                        ' logged as duplicates.
                        If DirectCast(DGVLockID("InportData"), Boolean) Then
                            ' 同じIDは取込できない
                            Me.readInportCSVFile_AppendError("同じID """ & inhalte(0) & """ が設定されています。", inhalte, errorText)
                            checkError = True
                            lineCheck = False
                            Exit For
                        End If
                        If lineCheck Then
                            ' The logged-in user's own row may take new values from the file, but
                            ' not a different group.
                            If DirectCast(DGVLockID("LockID"), Boolean) Then
                                ' ロックされているIDのグループ変更不可
                                If Not (DirectCast(DGVLockID("グループ"), String).Equals(inhalte(2))) Then
                                    Me.readInportCSVFile_AppendError("グループ """ & DirectCast(DGVLockID("グループ"), String) & """ を """ & inhalte(2) & """ に変更できません。", inhalte, errorText)
                                    checkError = True
                                    lineCheck = False
                                    Exit For
                                End If
                            End If
                            If lineCheck Then
                                ' 更新データの値を一覧データに書込
                                DGVLockID("ID") = inhalte(0)
                                DGVLockID("パスワード") = inhalte(1)
                                DGVLockID("グループ") = inhalte(2)
                                DGVLockID("担当者コード") = inhalte(3)
                                DGVLockID("担当者名") = inhalte(4)
                                DGVLockID("組織コード") = inhalte(5)
                                DGVLockID("組織名") = inhalte(6)
                                DGVLockID("役職コード") = inhalte(7)
                                DGVLockID("役職名") = inhalte(8)
                                DGVLockID("InportData") = CObj(True)
                                addData = False
                                checkedInhalte += 1
                            End If
                        End If
                    End If
                Next
                ' An ID not in the grid becomes a new entry at the end, unlocked. With no loaded
                ' ID, saving it later produces an INSERT.
                If lineCheck AndAlso addData Then
                    DGVLockgroup = New Hashtable
                    DGVLockgroup("ID") = inhalte(0)
                    DGVLockgroup("パスワード") = inhalte(1)
                    DGVLockgroup("グループ") = inhalte(2)
                    DGVLockgroup("担当者コード") = inhalte(3)
                    DGVLockgroup("担当者名") = inhalte(4)
                    DGVLockgroup("組織コード") = inhalte(5)
                    DGVLockgroup("組織名") = inhalte(6)
                    DGVLockgroup("役職コード") = inhalte(7)
                    DGVLockgroup("役職名") = inhalte(8)
                    DGVLockgroup("LockID") = CObj(False)
                    DGVLockgroup("Index") = DGVLines.Count
                    DGVLockgroup("InportData") = CObj(True)
                    DGVLines.Add(DGVLockgroup)
                    checkedInhalte += 1
                End If
            End If

        Next

        ' A file where every line was rejected changes nothing. The error log is still written
        ' below.
        If checkedInhalte < 1 Then
            Me.ShowErrorBox(AppGlobal.User, "取込できるデータがありません。")
            ret = False
        End If

        If ret Then
            If checkError Then
                ' Declining keeps the grid as it was. The log of rejected lines is written either
                ' way.
                If Me.ShowQuestionBox(Me, "取込データの一部に問題があります。問題のないデータのみ反映しますか？", False) = False Then
                    ret = False   ' キャンセルの場合、チェック結果をfalse
                End If
            End If
        End If

        If ret Then
            ' Merged entries are written back by position. Existing rows keep their place and new
            ' entries follow them.
            For i As Integer = 0 To DGVLines.Count - 1
                DGVLockgroup = DirectCast(DGVLines.Item(i), Hashtable)
                If DirectCast(DGVLockgroup("InportData"), Boolean) Then
                    ' When the position lands on the trailing new-entry row, Rows.Add inserts a
                    ' fresh row in front of it. Example: 3 data rows plus the new row → entry 3
                    ' gets a fresh row 3, and entry 4 again meets the new row, now at index 4.
                    If i = DGVAccount.RowCount - 1 Then
                        If DGVAccount.Rows(i).IsNewRow Then
                            DGVAccount.Rows.Add()
                        End If
                    ElseIf i >= DGVAccount.RowCount Then
                        DGVAccount.Rows.Add()
                    End If
                    ' Only the nine data cells are written. The tick column is left alone, so
                    ' imported rows still have to be ticked before they are saved.
                    DGVAccount.Rows(i).Cells("col_ID").Value = DGVLockgroup("ID")
                    DGVAccount.Rows(i).Cells("col_Pass").Value = DGVLockgroup("パスワード")
                    DGVAccount.Rows(i).Cells("col_Group").Value = DGVLockgroup("グループ")
                    DGVAccount.Rows(i).Cells("col_ChargeCode").Value = DGVLockgroup("担当者コード")
                    DGVAccount.Rows(i).Cells("col_ChargeName").Value = DGVLockgroup("担当者名")
                    DGVAccount.Rows(i).Cells("col_FormCode").Value = DGVLockgroup("組織コード")
                    DGVAccount.Rows(i).Cells("col_FormName").Value = DGVLockgroup("組織名")
                    DGVAccount.Rows(i).Cells("col_PositionCode").Value = DGVLockgroup("役職コード")
                    DGVAccount.Rows(i).Cells("col_PositionName").Value = DGVLockgroup("役職名")
                End If
            Next
        End If

        If checkError Then
            ' The collected error text is handed to OutputLog with the import file-name header,
            ' the processing time, its file-name format and "log".
            Call Me.OutputLog(CSV_ERROR_LOG_FILENAME_HEADER_INPORT, DateNow,
                                    CSV_ERROR_LOG_FILENAME_FORMAT, errorText.ToString, "log")
        End If

        If ret Then
            If checkError Then
                Me.ShowInformationBox(Me, "取込データを反映しました。↓詳細はログファイルを確認してください。")
            Else
                Me.ShowInformationBox(Me, "取込データを反映しました。")
            End If
            ' Imported values exist only in the grid, so leaving or switching group now asks
            ' first.
            mIsEdit = True
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Each rejected line is added as a blank line, the separator, the message and then the line's
    ''' fields joined with commas. The fields are not re-quoted in the log.
    ''' </summary>
    Private Sub readInportCSVFile_AppendError(ByRef strError As String,
                                              ByRef strTargetData As String(),
                                              ByRef strErrorLogText As StringBuilder)
        strErrorLogText.AppendLine()
        strErrorLogText.AppendLine(CSV_ERROR_LOG_DELIMITER)
        strErrorLogText.AppendLine(strError)
        strErrorLogText.AppendLine(String.Join(CSV_DELIMITER_CHAR, strTargetData))
    End Sub

    ' 区切り文字または引用符を含む値を引用符で囲む
    Private Function quoteCsvField(ByVal value As String) As String
        ' Only values containing a comma or a double quote are quoted, and inner quotes are
        ' doubled. Example: a"b becomes "a""b", while plain abc is written unchanged.
        If value.IndexOf(CSV_DELIMITER_CHAR) >= 0 OrElse value.IndexOf(""""c) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    ' 引用符で囲まれた値を考慮して1行を分割する
    Private Function splitCsvLine(ByVal line As String) As String()
        ' Splits one line on commas outside quotes. Example: "a,b",c gives a,b and c. A quote
        ' opens a quoted field only when nothing but spaces precede it in that field; otherwise it
        ' is kept as an ordinary character.
        Dim items As New System.Collections.Generic.List(Of String)
        Dim sb As New StringBuilder
        Dim inQuote As Boolean = False
        Dim i As Integer = 0
        While i < line.Length
            Dim c As Char = line(i)
            If inQuote Then
                ' Inside quotes, a doubled quote becomes one literal quote and a single quote ends
                ' the quoted part. Characters after the closing quote and before the next comma
                ' are added to the same field.
                If c = """"c Then
                    If i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                        sb.Append(c)
                        i += 1
                    Else
                        inQuote = False
                    End If
                Else
                    sb.Append(c)
                End If
            ElseIf c = """"c AndAlso sb.ToString().Trim().Length = 0 Then
                ' Spaces read before the opening quote are discarded. If the quote is never
                ' closed, the rest of the line, commas included, becomes one field.
                sb.Length = 0
                inQuote = True
            ElseIf c = CSV_DELIMITER_CHAR Then
                ' A comma outside quotes ends the current field, so two commas in a row give an
                ' empty field.
                items.Add(sb.ToString())
                sb.Length = 0
            Else
                sb.Append(c)
            End If
            i += 1
        End While
        ' The last field is always added. Example: "a," gives a and an empty string, two fields.
        items.Add(sb.ToString())
        Return items.ToArray()
    End Function

#End Region

End Class
