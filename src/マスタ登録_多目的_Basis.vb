' Edits one master table in a grid: it builds a SELECT from the configured table, filter and sort
' field, shows the rows as strings, validates every cell when saving, checks that the database
' still matches a snapshot, and writes the grid back through the system save routines. The form
' keeps two tables. mSaveTable is the working copy, adjusted by subclass hooks, and it supplies
' both the display and the save schema. mOldTable is the raw snapshot used to detect changes and
' to compare against when saving. OnLoad finds the grid and sets up the buttons, and OnShown loads
' the data and then attaches the grid handlers. Update reloads everything, and closing detaches
' the handlers. The mIsInit and mIsNoError flags gate every handler, so filling the grid from code
' never counts as a user edit.
Option Compare Text
Public Class マスタ登録_多目的_Basis

    ''' <summary>
    ''' OnLoad shows the unlock button only when ITEMLOCK_USE is True, a user is logged in and that
    ''' user's Level is at least ITEMLOCK_UNLOCK_LEVEL; with the default of 255 only the top level
    ''' qualifies.
    ''' </summary>
    Protected ITEMLOCK_USE As Boolean = False                       ' [項目保護解除] ボタン使用
    Protected ITEMLOCK_UNLOCK_LEVEL As Integer = 255                ' [項目保護解除] 使用可能レベル
    Protected ADD_ROW_USE As Boolean = True                         ' 追加行ボタン使用
    ''' <summary>
    ''' getUseAddRow reads this flag to allow adding rows after voting. setEnabledRowDelete reads it
    ''' too, but there it allows deleting only while item protection is unlocked.
    ''' </summary>
    Protected ADD_ROW_VOTED_ENABLED As Boolean = False              ' 投票時の行追加・削除ボタン使用
    Protected DELETE_ROW_VOTED_ENABLED As Boolean = False           ' 投票時の行削除ボタン使用
    ''' <summary>
    ''' When this is False and row adding is in use, checkInput refuses to save a grid with no rows.
    ''' </summary>
    Protected ALL_ROW_DELETE_SAVE As Boolean = False                ' 行全削除での保存を許可

    ''' <summary>
    ''' Each name must exist as a grid column. showDataTable locks and greys these cells in every
    ''' row, and while protection is on, setEnabledRowDelete blocks deleting any row, because those
    ''' cells are always read-only.
    ''' </summary>
    Protected LOCK_COLUMN() As String = Nothing                     ' 項目を保護する列名
    ''' <summary>
    ''' This array is paired by index with LOCK_CELL_VALUE, so both arrays need the same length; a
    ''' cell is locked only where its value equals the entry at the same position.
    ''' </summary>
    Protected LOCK_CELL_COLUMN() As String = Nothing                ' 項目を保護するセルの列名
    Protected LOCK_CELL_VALUE() As Object = Nothing                 ' 項目を保護するセルの値
    ''' <summary>
    ''' checkInput compares these names with String.Equals, which ignores Option Compare Text, so
    ''' they must match the grid column names exactly, including case.
    ''' </summary>
    Protected CAN_EMPTY_COLUMN() As String = Nothing                ' 空文字可項目
    ''' <summary>
    ''' getDataTableSql appends this text unchanged after WHERE, and only when it is non-empty.
    ''' </summary>
    Protected SQL_WHERE As String = Nothing                         ' データ取得のSQL文 Where句
    Protected SQL_ORDER As String = Nothing                         ' データ取得のSQL文 Order by句
    ''' <summary>
    ''' addViewRow compares this against mFormName, the type name of the grid's Tag; when they
    ''' match, combo columns get their code lists from that layout object instead of from their own
    ''' DataSource.
    ''' </summary>
    Protected FORMNAME_G_PLY00 As String = "マスタ登録_多目的_G_PLY00帳票レイアウト"  ' 帳票項目切換処理の動作クラス名

    Private COLOR_ITEMUNLOCK_BACK As Color = Color.Gray                         ' [項目保護解除] ボタンの背景色
    Private COLOC_LOCKCELL_BACK As Color = Color.FromArgb(224, 224, 224)        ' 保護セルの背景色

#Region "初期設定用"
    ''' <summary>
    ''' The setter refreshes the title label and the window caption only when the value actually
    ''' changes; the constructor starts the backing field as an empty string so that Equals always
    ''' has an instance to call.
    ''' </summary>
    Public Property ItemName() As String        ' 項目名
        Get
            Return Me.mItemName
        End Get
        Set(ByVal value As String)
            If (Me.mItemName.Equals(value) = False) Then
                Me.mItemName = value
                Me.LblTitle.Text = Me.getItemText()
                Me.Text = "マスタ登録 " + Me.mItemName
            End If
        End Set
    End Property
    Private mItemName As String

    ''' <summary>
    ''' Unlike ItemName, changing this updates only the title label, whose text getItemText builds
    ''' from both values.
    ''' </summary>
    Public Property ItemCodeText() As String    ' 項目内コード
        Get
            Return Me.mItemCodeText
        End Get
        Set(ByVal value As String)
            If (Me.mItemCodeText.Equals(value) = False) Then
                Me.mItemCodeText = value
                Me.LblTitle.Text = Me.getItemText()
            End If
        End Set
    End Property
    Private mItemCodeText As String

    ''' <summary>
    ''' Subclasses read this value back through the read-only MasterID property.
    ''' </summary>
    Public WriteOnly Property SqlMasterID() As String
        Set(ByVal value As String)
            Me.mSqlMasterID = value
        End Set
    End Property
    Private mSqlMasterID As String

    ''' <summary>
    ''' getDataTableSql uses this as the table name after FROM.
    ''' </summary>
    Public WriteOnly Property SqlMasterName() As String
        Set(ByVal value As String)
            Me.mSqlMasterName = value
        End Set
    End Property
    Private mSqlMasterName As String

    ''' <summary>
    ''' getDataTableSql always appends this after ORDER BY. checkDataChange compares rows by
    ''' position, so this order must be stable between reads.
    ''' </summary>
    Public WriteOnly Property SqlOrderField() As String
        Set(ByVal value As String)
            Me.mSqlOrderField = value
        End Set
    End Property
    Private mSqlOrderField As String

    ''' <summary>
    ''' Every string backing field starts empty so that the property setters, getItemText and the
    ''' mFormName comparison in addViewRow never work on Nothing.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Me.mItemCodeText = String.Empty
        Me.mItemName = String.Empty
        Me.mSqlMasterID = String.Empty
        Me.mSqlMasterName = String.Empty
        Me.mSqlOrderField = String.Empty
        Me.mFormName = String.Empty

    End Sub

#End Region

#Region "フォーム用（一般）"
    ''' <summary>
    ''' The flag is always stored, but the Update and Cancel buttons follow it only when no error
    ''' has occurred or when editing ends; after a failed load, setting True leaves both buttons
    ''' disabled.
    ''' </summary>
    Protected Property IsEdit() As Boolean            ' データ編集中判定
        Get
            Return Me.mIsEdit
        End Get
        Set(ByVal value As Boolean)
            Me.mIsEdit = value
            If (Me.mIsNoError = True Or value = False) Then
                Me.BtnUpdate.Enabled = value
                Me.BtnCancel.Enabled = value
            End If
        End Set
    End Property
    Private mIsEdit As Boolean

    ''' <summary>
    ''' This is True while the grid is filled from code or torn down. Every grid handler and button
    ''' handler returns early while it is set, so loading data does not mark the form as edited.
    ''' </summary>
    Protected ReadOnly Property IsInit() As Boolean   ' フォーム初期化中判定
        Get
            Return Me.mIsInit
        End Get
    End Property
    Private mIsInit As Boolean

    ''' <summary>
    ''' OnShown sets this once from getStateVoted. It limits adding and deleting rows unless the
    ''' VOTED flags allow it.
    ''' </summary>
    Protected ReadOnly Property IsVoted() As Boolean
        Get
            Return Me.mIsVoted
        End Get
    End Property
    Private mIsVoted As Boolean

    Protected ReadOnly Property MasterID() As String
        Get
            Return Me.mSqlMasterID
        End Get
    End Property

    ''' <summary>
    ''' This becomes False when no grid is found or when loading or display fails. Every button and
    ''' grid handler checks it and then does nothing, which leaves the form effectively read-only.
    ''' </summary>
    Private mIsNoError As Boolean
    ''' <summary>
    ''' This is set when the user confirms unlocking and cleared by Cancel or by a successful
    ''' update. While it is True, showDataTable leaves locked cells editable and setEnabledRowDelete
    ''' skips the lock checks.
    ''' </summary>
    Private mIsItemUnlock As Boolean
    ''' <summary>
    ''' True when the grid has a "c_id" column. It selects the c_ column rules in checkInput and
    ''' SaveTableDataTormedex when saving.
    ''' </summary>
    Private mIsTormedex As Boolean
    ''' <summary>
    ''' This is set after any successful save during the session; OnFormClosed turns it into
    ''' DialogResult OK even if later edits were discarded.
    ''' </summary>
    Private mIsUpdated As Boolean
    ''' <summary>
    ''' setDataTable sets this when SetTableDefault or AdjustTable changed the row count compared
    ''' with the snapshot; those rows are unsaved, so Update stays enabled right after loading.
    ''' </summary>
    Private mIsDefaultAdd As Boolean
    Private mFormName As String
    ''' <summary>
    ''' OnLoad fills this with the first DataGridView found on PnlEdit.
    ''' </summary>
    Private mDataGrid As DataGridView
    ''' <summary>
    ''' The working table: it is fetched, then adjusted by hooks, then shown; Cancel redisplays from
    ''' it, and updateData clones its schema. Grid edits never write back into it.
    ''' </summary>
    Private mSaveTable As DataTable
    ''' <summary>
    ''' The raw copy taken right after fetching, before any hook runs. checkDataChange compares it
    ''' with a fresh read, and the save routines receive it as the old data.
    ''' </summary>
    Private mOldTable As DataTable

    ' 抽象メソッド
    Protected Overridable Sub AdjustTable(ByRef datTable As System.Data.DataTable)
        ' データ取得結果を編集します。
    End Sub

    ''' <summary>
    ''' addViewRow calls this after each row is added, passing the new grid row and the string
    ''' values it was built from.
    ''' </summary>
    Protected Overridable Sub AdjustViewRow(ByRef objRow As DataGridViewRow, ByRef strValues() As String)
        ' 表示用データレコードの表示後編集をします。
    End Sub

    ''' <summary>
    ''' checkInput calls this once, after every cell has passed; returning False stops the update.
    ''' </summary>
    Protected Overridable Function CheckInputData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' checkInput calls this per cell after the built-in checks pass. strValue is ByRef, and
    ''' checkInput writes whatever it ends up as back into the cell before saving.
    ''' </summary>
    Protected Overridable Function CheckInputData(ByRef intRow As Integer, _
                                      ByRef intCol As Integer, _
                                      ByRef strValue As String) As Boolean
        Return True
    End Function

    Protected Overridable Sub DisposeValue()
        ' フォーム終了時に必要な処理をします。
    End Sub

    ''' <summary>
    ''' OnShown calls this before the voting state and the table are read; returning False leaves
    ''' the form in error mode with nothing loaded.
    ''' </summary>
    Protected Overridable Function GetNeedData() As Boolean
        ' テーブル以外の必要な初期データを取得します。
        Return True
    End Function

    ''' <summary>
    ''' addViewRow uses this only for DateTime values, to turn them into the text shown in the cell.
    ''' </summary>
    Protected Overridable Function GetViewDateText(ByRef objValue As Object) As String
        ' DB用の日付情報を帳票表示用文字列に変換します。
        Return MyBase.GetString(objValue)
    End Function

    ''' <summary>
    ''' OnLoad calls this before it reads the protected configuration fields, so a subclass can set
    ''' ITEMLOCK_USE, ADD_ROW_USE, LOCK_COLUMN and the others here.
    ''' </summary>
    Protected Overridable Sub InitializeSetting()
        ' フォームに必要な設定を初期化します。
    End Sub

    '' 親イベント調整

    Protected Overridable Sub OnDataGridCellValueChanged(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    End Sub

    Protected Overridable Sub OnDataGridCurrentCellDirtyStateChanged(ByVal e As System.EventArgs)
    End Sub

    Protected Overridable Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
    End Sub

    Protected Overridable Sub OnDataGridSelectionChanged(ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' BtnAddRow_Click calls this on a fresh row from mSaveTable.NewRow(); the row only feeds the
    ''' grid display and is never added to mSaveTable.
    ''' </summary>
    Protected Overridable Sub SetAddRowDefault(ByRef datRow As DataRow)
        ' 追加処理時に使用する新レコードのデフォルト（nullの場合）値を設定します。
    End Sub

    ''' <summary>
    ''' setDataTable calls this only when the fetched table has no rows. Any rows added here change
    ''' the row count and so set mIsDefaultAdd.
    ''' </summary>
    Protected Overridable Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        ' テーブル取得を編集します。
    End Sub

    ''' <summary>
    ''' The IsInputValue helpers use this for their messages. When the header text is empty it falls
    ''' back to the column Name, and when there is no grid or the index is out of range it returns
    ''' an empty string.
    ''' </summary>
    Protected Function ColumnHeaderText(ByRef intCol As Integer) As String
        ' 対象セルの表示された列タイトルを返します。
        If (Me.mDataGrid IsNot Nothing) Then
            If (intCol >= 0 AndAlso intCol < Me.mDataGrid.ColumnCount) Then
                Dim strReturn As String = Me.mDataGrid.Columns(intCol).HeaderText
                If (String.IsNullOrEmpty(strReturn) = True) Then strReturn = Me.mDataGrid.Columns(intCol).Name
                Return strReturn
            End If
        End If

        Return String.Empty
    End Function

    Protected Function ColumnHeaderText(ByRef strColName As String) As String
        ' 対象カラムの表示された列タイトルを返します。
        If (Me.mDataGrid IsNot Nothing) Then
            Dim colCurrent As DataGridViewColumn = Me.mDataGrid.Columns(strColName)
            If (colCurrent IsNot Nothing) Then
                Dim strReturn As String = colCurrent.HeaderText
                If (String.IsNullOrEmpty(strReturn) = True) Then strReturn = colCurrent.Name
                Return strReturn
            End If
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' This returns False both for a hidden column and for a name the grid does not have.
    ''' </summary>
    Protected Function IsColumnVisible(ByRef strColName As String) As Boolean
        If (Me.mDataGrid IsNot Nothing) Then
            Dim colCurrent As DataGridViewColumn = Me.mDataGrid.Columns(strColName)
            If (colCurrent IsNot Nothing) Then Return colCurrent.Visible
        End If

        Return False

    End Function

    ''' <summary>
    ''' Every row is compared with every later row using case-sensitive String.Equals. At the first
    ''' match the method reports the column header, moves focus to the later row's cell and returns
    ''' False. For example, with values A, B, A the third row is focused.
    ''' </summary>
    Protected Function IsInputColumnsNoDuplicate(ByRef strColName As String) As Boolean
        Dim intCol As Integer = Me.mDataGrid.Columns(strColName).Index
        Dim strCurrentValue As String
        Dim intRow2 As Integer
        For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
            strCurrentValue = CType(Me.mDataGrid(intCol, intRow).Value, String)
            For intRow2 = intRow + 1 To Me.mDataGrid.RowCount - 1
                If (strCurrentValue.Equals(CType(Me.mDataGrid(intCol, intRow2).Value, String)) = True) Then
                    ' 重複
                    Me.ShowInformationBox(Me, Me.mDataGrid.Columns(intCol).HeaderText + "が重複しています。")
                    Me.mDataGrid.Select()
                    Me.mDataGrid.CurrentCell = Me.mDataGrid(intCol, intRow2)
                    Return False
                End If
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' For each row the values of the visible columns among the two are joined with a tab, so the
    ''' pairs 1/23 and 12/3 give different keys. Hidden columns are left out of the key.
    ''' </summary>
    Protected Function IsInputColumnsNoDuplicate(ByRef strColName1 As String, _
                                                 ByRef strColName2 As String) As Boolean
        Dim arrCol() As Integer = {Me.mDataGrid.Columns(strColName1).Index, _
                                   Me.mDataGrid.Columns(strColName2).Index}
        Dim intRow2 As Integer
        Dim strCurrentValue As String = Nothing
        Dim strNextValue As String
        Dim i As Integer
        For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
            strCurrentValue = Nothing
            For i = 0 To arrCol.Length - 1
                If (Me.mDataGrid.Columns(arrCol(i)).Visible = True) Then
                    If (strCurrentValue Is Nothing) Then
                        strCurrentValue = CType(Me.mDataGrid(arrCol(i), intRow).Value, String)
                    Else
                        strCurrentValue += vbTab + CType(Me.mDataGrid(arrCol(i), intRow).Value, String)
                    End If
                End If
            Next
            ' When neither column is visible there is no key, so the check ends as passed at the
            ' first row.
            If (strCurrentValue Is Nothing) Then Return True

            For intRow2 = intRow + 1 To Me.mDataGrid.RowCount - 1
                strNextValue = Nothing
                For i = 0 To arrCol.Length - 1
                    If (Me.mDataGrid.Columns(arrCol(i)).Visible = True) Then
                        If (strNextValue Is Nothing) Then
                            strNextValue = CType(Me.mDataGrid(arrCol(i), intRow2).Value, String)
                        Else
                            strNextValue += vbTab + CType(Me.mDataGrid(arrCol(i), intRow2).Value, String)
                        End If
                    End If
                Next
                If (strCurrentValue.Equals(strNextValue) = True) Then
                    ' 重複
                    Dim intErrorCol As Integer = arrCol(0)
                    For i = 0 To arrCol.Length - 1
                        If (Me.mDataGrid.Columns(arrCol(i)).Visible = True) Then
                            intErrorCol = arrCol(i)
                            Exit For
                        End If
                    Next


                    Dim strHeaderText As String
                    strHeaderText = Me.mDataGrid.Columns(intErrorCol).HeaderText
                    If (String.IsNullOrEmpty(strHeaderText) = True) Then
                        strHeaderText = Me.mDataGrid.Columns(intErrorCol).Name
                    End If

                    Me.ShowInformationBox(Me, strHeaderText + "が重複しています。")
                    Me.mDataGrid.Select()
                    Me.mDataGrid.CurrentCell = Me.mDataGrid(intErrorCol, intRow2)
                    Return False
                End If
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' strValue is converted to half-width, trimmed and written back through ByRef. Because the
    ''' length must equal intLength, the unanchored pattern of intLength alphanumeric characters has
    ''' to cover the whole value. For example, with intLength 3, a full-width a1B becomes a1B and
    ''' passes.
    ''' </summary>
    Protected Function IsInputValueAlphabetNumber(ByRef intRow As Integer, _
                                                  ByRef intCol As Integer, _
                                                  ByRef strValue As String, _
                                                  ByRef intLength As Integer) As Boolean
        ' 半角英数字を指定桁数入力されているかを返します。

        strValue = StrConv(strValue, VbStrConv.Narrow).Trim()
        Dim reg As Text.RegularExpressions.Regex = _
            New Text.RegularExpressions.Regex("[a-zA-Z0-9]{" + intLength.ToString() + "}")
        Dim blnReturn As Boolean = (strValue.Length = intLength _
                                    AndAlso reg.IsMatch(strValue))
        If (blnReturn = False) Then
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "には" + intLength.ToString() + "桁の英数字を入力してください。")
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' The trimmed value is written back to the caller, so a value of only spaces fails and comes
    ''' back empty.
    ''' </summary>
    Protected Function IsInputValueExist(ByRef intRow As Integer, _
                                         ByRef intCol As Integer, _
                                         ByRef strValue As String) As Boolean
        ' 値がnullか空白でないかを返します。
        strValue = strValue.Trim()
        Dim blnReturn As Boolean = (String.IsNullOrEmpty(strValue) = False)

        If (blnReturn = False) Then
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "に値を入力してください。")
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' This overload sets the minimum length to 1, so any non-blank value up to intLength
    ''' characters passes.
    ''' </summary>
    Protected Function IsInputValueExist(ByRef intRow As Integer, _
                                         ByRef intCol As Integer, _
                                         ByRef strValue As String, _
                                         ByRef intLength As Integer) As Boolean
        ' 値がnullか空白でなく、intLengthの長さであるかを返します。[overload]
        Return Me.IsInputValueExist(intRow, intCol, strValue, intLength, 1)
    End Function

    ''' <summary>
    ''' The bounds are clamped in place, and because they are ByRef the caller's variables change
    ''' too. Both bounds are raised to at least 1 and the minimum is cut to the maximum; with
    ''' intLength 4 and intLengthMin 6 the range becomes exactly 4, and with 2 and 4 the message
    ''' shows 2～4.
    ''' </summary>
    Protected Function IsInputValueExist(ByRef intRow As Integer, _
                                         ByRef intCol As Integer, _
                                         ByRef strValue As String, _
                                         ByRef intLength As Integer, _
                                         ByRef intLengthMin As Integer) As Boolean
        ' 値がnullか空白でなく、intLengthの長さ以下であるかを返します。
        strValue = strValue.Trim()
        Dim blnReturn As Boolean = (String.IsNullOrEmpty(strValue) = False)
        If (blnReturn = True) Then
            If (intLength < 1) Then intLength = 1
            If (intLengthMin < 1) Then intLengthMin = 1
            If (intLengthMin > intLength) Then intLengthMin = intLength
            blnReturn = (strValue.Length >= intLengthMin And strValue.Length <= intLength)
        End If

        If (blnReturn = False) Then
            Dim strLength As String = intLength.ToString()
            If (intLength <> intLengthMin) Then
                strLength = intLengthMin.ToString() + "～" + strLength
            End If
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "には" + strLength + "桁の値を入力してください。")
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' Integer.MaxValue means no length limit and no padding, so leading zeros are stripped
    ''' instead.
    ''' </summary>
    Protected Function IsInputValueInteger(ByRef intRow As Integer, _
                                           ByRef intCol As Integer, _
                                           ByRef strValue As String) As Boolean
        ' 値が数値かを返します。[overload]
        Return Me.IsInputValueInteger(intRow, intCol, strValue, Integer.MaxValue, False)

    End Function

    ''' <summary>
    ''' Padding is switched on whenever more than one digit is allowed.
    ''' </summary>
    Protected Function IsInputValueInteger(ByRef intRow As Integer, _
                                           ByRef intCol As Integer, _
                                           ByRef strValue As String, _
                                           ByRef intLength As Integer) As Boolean
        ' 値が数値かつ intLengthの長さであるかを返します。[overload]
        Return IsInputValueInteger(intRow, intCol, strValue, intLength, (intLength > 1))

    End Function

    Protected Function IsInputValueInteger(ByRef intRow As Integer, _
                                           ByRef intCol As Integer, _
                                           ByRef strValue As String, _
                                           ByRef intLength As Integer, _
                                           ByRef isPadLeft As Boolean) As Boolean
        ' 値が数値かつ intLengthの長さであるかつ数値の左にゼロ補正をするかを返します。[overload]
        Return Me.IsInputValueInteger(intRow, intCol, strValue, intLength, 1, isPadLeft)

    End Function

    ''' <summary>
    ''' The value is converted to half-width and trimmed, then checked for length; the pattern of
    ''' exactly that many digits makes every character a digit. An accepted value is then rewritten:
    ''' padded with zeros when padding is on and a limit exists, for example 12 with intLength 5
    ''' becomes 00012, and otherwise stripped of leading zeros, for example 0012 becomes 12. An
    ''' empty value fails because the minimum length is at least 1.
    ''' </summary>
    Protected Function IsInputValueInteger(ByRef intRow As Integer, _
                                           ByRef intCol As Integer, _
                                           ByRef strValue As String, _
                                           ByRef intLength As Integer, _
                                           ByRef intLengthMin As Integer, _
                                           ByRef isPadLeft As Boolean) As Boolean
        ' 値が数値かつ intLengthの長さ以下であるかつ数値の左にゼロ補正をするかを返します。
        If (intLength < 1) Then intLength = 1
        If (intLengthMin < 1) Then intLengthMin = 1
        If (intLengthMin > intLength) Then intLengthMin = intLength

        strValue = StrConv(strValue, VbStrConv.Narrow).Trim()

        Dim blnReturn As Boolean = (strValue.Length >= intLengthMin And strValue.Length <= intLength)

        If (blnReturn = True) Then
            Dim reg As Text.RegularExpressions.Regex = _
            New Text.RegularExpressions.Regex("[0-9]{" + strValue.Length.ToString() + "}")
            blnReturn = reg.IsMatch(strValue)
        End If
        If (blnReturn = True) Then
            If (isPadLeft = True And intLength < Integer.MaxValue) Then
                strValue = strValue.PadLeft(intLength, "0"c)
            ElseIf (strValue.Length > 1) Then
                strValue = New Text.RegularExpressions.Regex("^0+").Replace(strValue, String.Empty)
            End If
        End If

        If (blnReturn = False) Then
            Dim strLength As String = String.Empty
            ' With no length limit the message leaves out the digit count and just asks for a
            ' number.
            If (intLength <> Integer.MaxValue) Then
                strLength = intLength.ToString()
                If (intLength <> intLengthMin) Then
                    strLength = intLengthMin.ToString() + "～" + strLength
                End If
                strLength += "桁の"
            End If
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "には" + strLength + "数字を入力してください。")
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' The value is converted to half-width and trimmed, parsed with
    ''' AppGlobal.Format.TryParseInteger, and accepted when it lies within the inclusive range. It
    ''' is then replaced with the parsed number's ToString text. For example, with a range of 1 to
    ''' 10, the value 10 passes and 11 fails.
    ''' </summary>
    Protected Function IsInputValueIntegerScope(ByRef intRow As Integer, _
                                                ByRef intCol As Integer, _
                                                ByRef strValue As String, _
                                                ByVal intMinValue As Integer, _
                                                ByVal intMaxValue As Integer) As Boolean
        ' 値が数値で 値がintMinValue以上intMaxValueであるかを返します。
        strValue = StrConv(strValue, VbStrConv.Narrow).Trim()
        Dim blnReturn As Boolean = (String.IsNullOrEmpty(strValue) = False)
        Dim intValue As Integer = Integer.MinValue
        If (blnReturn = True) Then
            blnReturn = AppGlobal.Format.TryParseInteger(strValue, intValue)
        End If
        If (blnReturn = True) Then
            blnReturn = intValue >= intMinValue And intValue <= intMaxValue
        End If
        If (blnReturn = True) Then strValue = intValue.ToString()

        If (blnReturn = False) Then
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "には" + intMinValue.ToString() + "から" + intMaxValue.ToString() + "の数値を入力してください。")
        End If

        Return blnReturn

    End Function

    Protected Function IsInputValueXCode(ByRef intRow As Integer, _
                                         ByRef intCol As Integer, _
                                         ByRef strValue As String) As Boolean
        ' 値が半角かつ intLengthの長さであるかを返します。[overload]
        Return Me.IsInputValueXCode(intRow, intCol, strValue, Integer.MaxValue)

    End Function

    ''' <summary>
    ''' Unlike the other helpers, this one does not trim. With a length limit the value must have
    ''' exactly that many characters; the character class allows printable ASCII and half-width
    ''' katakana. With no limit an empty value passes, because the pattern step is skipped.
    ''' </summary>
    Protected Function IsInputValueXCode(ByRef intRow As Integer, _
                                         ByRef intCol As Integer, _
                                         ByRef strValue As String, _
                                         ByRef intLength As Integer) As Boolean
        ' 値が半角かつ intLengthの長さであるかを返します。
        If (intLength < 1) Then intLength = 1

        strValue = StrConv(strValue, VbStrConv.Narrow)
        Dim blnReturn As Boolean = (intLength = Integer.MaxValue Or strValue.Length = intLength)
        If (blnReturn = True And String.IsNullOrEmpty(strValue) = False) Then
            Dim reg As Text.RegularExpressions.Regex = _
                New Text.RegularExpressions.Regex("[ -~｡-ﾟ]{" + strValue.Length.ToString() + "}")
            blnReturn = reg.IsMatch(strValue)
        End If

        If (blnReturn = False) Then
            Dim strLength As String = String.Empty
            If (intLength <> Integer.MaxValue) Then strLength = intLength.ToString() + "桁の"
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "には" + strLength + "半角の文字を入力してください。")
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' An empty value fails. Otherwise the value passes only when re-parsing the short time text of
    ''' the parsed Date gives that same Date, so any part the short time text cannot carry, such as
    ''' seconds, makes it fail.
    ''' </summary>
    Protected Function IsInputValueTime(ByRef intRow As Integer, _
                                    ByRef intCol As Integer, _
                                    ByRef strValue As String) As Boolean
        ' 時刻かを返します。
        Dim blnReturn As Boolean = _
            (String.IsNullOrEmpty(strValue) = False)
        If (blnReturn = True) Then
            Dim dat As Date = Date.MinValue
            blnReturn = AppGlobal.Format.TryParseDate(strValue, dat)
            blnReturn = (AppGlobal.Format.ParseDate(dat.ToShortTimeString()).Equals(dat) = True)
        End If

        If (blnReturn = False) Then
            Me.ShowInformationBox(Me, Me.ColumnHeaderText(intCol) + "には分までの時刻を入力してください。")
        End If

        Return blnReturn
    End Function
#End Region


#Region "フォームイベント（一般）"
    ''' <summary>
    ''' The new row is built from mSaveTable's schema and defaults but is added only to the grid. It
    ''' reaches the database because updateData rebuilds the whole table from the grid rows.
    ''' </summary>
    Private Sub BtnAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddRow.Click
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return

        ' Clearing the selection first leaves the new row as the only selected row, which is the
        ' one getDeleteTargetRow would then pick.
        Me.mDataGrid.ClearSelection()
        Try
            Dim datRow As DataRow = Me.mSaveTable.NewRow()
            Me.SetAddRowDefault(datRow)
            Dim intRow As Integer = Me.addViewRow(datRow)
            Me.mDataGrid.Select()
            Me.mDataGrid.Rows(intRow).Selected = True
            For i As Integer = 0 To Me.mDataGrid.ColumnCount - 1
                If (Me.mDataGrid.Columns(i).Visible = True) Then
                    ' Focus goes to the first visible column, because hidden columns cannot hold
                    ' the current cell.
                    Me.mDataGrid.CurrentCell = Me.mDataGrid(i, intRow)
                    Exit For
                End If
            Next
            Me.IsEdit = True
            Me.setEnabledRowDelete()

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "行の追加処理中にエラーが発生しました。", ex)

        End Try

    End Sub

    ''' <summary>
    ''' The grid holds strings and is not bound to mSaveTable, so drawing it again from mSaveTable
    ''' discards every grid edit. Unlock is cleared before the redraw so that showDataTable applies
    ''' the cell locks again.
    ''' </summary>
    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' キャンセル
        If (Me.mIsNoError = False) Then Return
        Dim blnRecoverUnlock As Boolean = False
        If (Me.mIsItemUnlock = True) Then
            blnRecoverUnlock = True
            Me.mIsItemUnlock = False
        End If
        Me.IsEdit = False
        ' Raising mIsInit around the redraw keeps the grid handlers from marking the refilled
        ' cells as edits.
        Me.mIsInit = True
        Me.mIsNoError = Me.showDataTable(Me.mSaveTable)
        Me.mIsInit = False
        ' Default rows added by SetTableDefault or AdjustTable are still unsaved, so Update stays
        ' available after cancelling.
        If (Me.mIsNoError = True And Me.mIsDefaultAdd = True) Then
            Me.BtnUpdate.Enabled = True
        End If
        If (Me.mIsNoError = True) Then
            Me.BtnItemUnlock.Enabled = Me.isReadOnlyCell()
        End If
        If (Me.mIsNoError = True And blnRecoverUnlock = True) Then
            Me.ShowInformationBox(Me, "項目の保護を回復しました。")
        End If

        Me.setEnabledRowDelete()

    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Enablement is recomputed first, because the selection may have changed since the button
    ''' state was last set. The row leaves only the grid; the database sees the change when
    ''' updateData saves the grid contents.
    ''' </summary>
    Private Sub BtnDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDeleteRow.Click
        ' 行削除
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return

        Me.setEnabledRowDelete()
        If (Me.BtnDeleteRow.Enabled = False) Then Return

        Dim datRow As DataGridViewRow = Me.getDeleteTargetRow()
        If (datRow Is Nothing = True) Then Return

        Me.mDataGrid.Rows.Remove(datRow)
        datRow = Nothing

        Me.IsEdit = True
        Me.setEnabledRowDelete()

    End Sub

    ''' <summary>
    ''' Unlocking needs a Yes from the confirmation dialog. It then clears ReadOnly on every cell of
    ''' the visible columns, while hidden columns stay locked. Cancel is enabled afterwards because
    ''' redrawing through Cancel is the way to restore protection.
    ''' </summary>
    Private Sub BtnItemUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnItemUnlock.Click
        ' 項目保護解除
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return

        Dim fomDialog As マスタ登録_多目的_項目保護解除確認 = New マスタ登録_多目的_項目保護解除確認()
        Dim Paulownia As Boolean
        ' Paulownia records whether the dialog returned Yes; the dialog is disposed before the
        ' result is acted on.
        Paulownia = fomDialog.ShowDialog(Me) = Windows.Forms.DialogResult.Yes
        If fomDialog.IsDisposed = False Then
            fomDialog.Dispose()
        End If
        fomDialog = Nothing

        If (Paulownia = False) Then Return

        Me.BtnItemUnlock.Enabled = False
        Me.mIsItemUnlock = True

        For i As Integer = 0 To Me.mDataGrid.ColumnCount - 1
            If (Me.mDataGrid.Columns(i).Visible = True) Then
                For j As Integer = 0 To Me.mDataGrid.RowCount - 1
                    If (Me.mDataGrid(i, j).ReadOnly = True) Then
                        Me.mDataGrid(i, j).ReadOnly = False
                    End If
                Next
            End If
        Next

        Me.setEnabledRowDelete()

        Me.ShowInformationBox(Me, "項目の保護を解除しました。↓" + _
                              "背景色＝灰色で設定されている項目においては、↓" + _
                              "入力値の論理チェック等の保護も原則としてありませんので、↓" + _
                              "動作保証の対象外であることを前提として、慎重な入力をお勧めします。↓↓" + _
                              "[キャンセル]ボタンで編集前の状態に戻し、↓" + _
                              "項目の保護を回復することができます。")
        Me.BtnCancel.Enabled = True
        Me.BtnCancel.Select()

    End Sub

    ''' <summary>
    ''' The form is disabled during the update. The steps run in order: checkInput, which may
    ''' rewrite cell values; checkDataChange; a confirmation; then updateData. Any False stops the
    ''' sequence and leaves the user's edits in place.
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click
        ' 更新
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return

        Me.Enabled = False
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor

        Dim blnReturn As Boolean = Me.checkInput()
        If (blnReturn = True) Then blnReturn = Me.checkDataChange()

        Dim strMessage As String

        If (blnReturn = True) Then
            strMessage = Me.ItemName + "を更新します。↓更新して宜しいですか？"
            blnReturn = MyBase.ShowQuestionBox(Me, strMessage, True)
        End If
        If (blnReturn = True) Then blnReturn = Me.updateData()

        If (blnReturn = True) Then
            strMessage = Me.mItemName + "を更新しました。"
            MyBase.ShowInformationBox(Me, strMessage)
            Me.mIsUpdated = True
            Me.IsEdit = False
            Me.mIsItemUnlock = False
            ' After a save, both tables are fetched again and the grid is redrawn, so the next
            ' update compares against the data just written. mIsInit hides the redraw from the
            ' handlers.
            Me.mIsInit = True
            Me.mIsNoError = Me.setDataTable()
            If (Me.mIsNoError = True) Then
                Me.mIsNoError = Me.showDataTable(Me.mSaveTable)
            End If
            If (Me.mIsNoError = True) Then
                Me.BtnItemUnlock.Enabled = Me.isReadOnlyCell()
            End If
            If (Me.mIsNoError = True And Me.mIsDefaultAdd = True) Then
                Me.BtnUpdate.Enabled = True
            End If
            Me.mIsInit = False
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' The index checks drop events for header cells, whose index is -1, and for rows that no
    ''' longer exist.
    ''' </summary>
    Private Sub DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return
        If (e.ColumnIndex < 0 Or e.ColumnIndex >= Me.mDataGrid.ColumnCount) Then Return
        If (e.RowIndex < 0 Or e.RowIndex >= Me.mDataGrid.RowCount) Then Return

        ' This runs before the subclass hook, so OnDataGridCellValueChanged sees the item value
        ' rather than the display text.
        Me.setComboCellValue(Me.mDataGrid(e.ColumnIndex, e.RowIndex))
        Me.OnDataGridCellValueChanged(e)
        Me.IsEdit = True
    End Sub

    ''' <summary>
    ''' Mono's grid keeps the text a combo cell shows, not the item's ValueMember value; the item
    ''' showing that text gives the value back. A value that is already an item's value stays.
    ''' </summary>
    Private Sub setComboCellValue(ByVal objCell As DataGridViewCell)
        Dim cmbCell As DataGridViewComboBoxCell = TryCast(objCell, DataGridViewComboBoxCell)
        If cmbCell Is Nothing OrElse Not TypeOf cmbCell.DataSource Is IList OrElse String.IsNullOrEmpty(cmbCell.ValueMember) Then Return
        Dim objValue As Object = cmbCell.Value
        Dim strValue As String = Me.GetString(objValue)
        Dim objFound As Object = Nothing
        For Each objItem As Object In DirectCast(cmbCell.DataSource, IList)
            ' An exact value match ends the method before any display-text match is considered.
            ' When setComboCellValue stores a value, CellValueChanged fires again, and that second
            ' pass ends here with no further change.
            If Me.GetString(CallByName(objItem, cmbCell.ValueMember, CallType.Get)).Equals(strValue) Then Return
            ' When several items show the same text, the first one in the list wins.
            If objFound Is Nothing AndAlso Me.GetString(CallByName(objItem, cmbCell.DisplayMember, CallType.Get)).Equals(strValue) Then objFound = objItem
        Next
        If objFound IsNot Nothing Then cmbCell.Value = CallByName(objFound, cmbCell.ValueMember, CallType.Get)
    End Sub

    ''' <summary>
    ''' This fires as soon as a cell becomes dirty, before the value is committed, so Update and
    ''' Cancel switch on at the first keystroke.
    ''' </summary>
    Private Sub DataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return

        Me.IsEdit = True
        Me.OnDataGridCurrentCellDirtyStateChanged(e)
    End Sub

    Private Sub DataGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return
        Me.OnEditingControlShowing(e)
    End Sub

    Private Sub DataGrid_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (Me.mIsInit = True Or Me.mIsNoError = False) Then Return

        Me.setEnabledRowDelete()
        Me.OnDataGridSelectionChanged(e)
    End Sub

    ''' <summary>
    ''' Both tables are disposed here. DialogResult is set only after the base call, and it is OK
    ''' whenever an update succeeded during the session.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        '- Object の破棄
        Me.DisposeValue()
        If (Me.mSaveTable IsNot Nothing) Then Me.mSaveTable.Dispose()
        If (Me.mOldTable IsNot Nothing) Then Me.mOldTable.Dispose()
        Me.mSaveTable = Nothing
        Me.mOldTable = Nothing
        Me.mDataGrid = Nothing
        MyBase.OnFormClosed(e)

        '- 終了時の戻り値の設定
        If (Me.mIsUpdated = True) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    ''' <summary>
    ''' Answering No keeps the form open, and the flags are left untouched. Otherwise mIsInit
    ''' silences the handlers during teardown, and the handlers attached in OnShown are removed.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If (Me.mIsEdit = True) Then
            If (MyBase.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False) = False) Then
                e.Cancel = True
                Return
            End If
        End If
        Me.mIsInit = True
        If (Me.mDataGrid IsNot Nothing) Then
            RemoveHandler Me.mDataGrid.CellValueChanged, AddressOf Me.DataGrid_CellValueChanged
            RemoveHandler Me.mDataGrid.CurrentCellDirtyStateChanged, AddressOf Me.DataGrid_CurrentCellDirtyStateChanged
            RemoveHandler Me.mDataGrid.EditingControlShowing, AddressOf Me.DataGrid_EditingControlShowing
            RemoveHandler Me.mDataGrid.SelectionChanged, AddressOf Me.DataGrid_SelectionChanged
        End If
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' InitializeSetting runs before the configuration fields are read, so subclass values take
    ''' effect for button visibility. The form is left disabled with a wait cursor, and OnShown
    ''' restores it after loading.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' 初期化
        MyBase.InitializeErrorBox(Me, AppGlobal.System)

        Me.InitializeSetting()

        '- フォームコントロールの状態
        Me.mDataGrid = Nothing
        Me.mSaveTable = Nothing
        Me.mIsNoError = True
        Me.mIsInit = True
        Me.mIsItemUnlock = False
        Me.mIsVoted = False
        Me.mIsUpdated = False
        Me.mIsDefaultAdd = False

        Me.IsEdit = False

        '' 使用コントロールの設定
        Dim blnItemLockUse As Boolean = False
        ' When no user is logged in, the unlock button stays hidden.
        If (Me.ITEMLOCK_USE = True And AppGlobal.User IsNot Nothing) Then
            blnItemLockUse = (AppGlobal.User.Level >= Me.ITEMLOCK_UNLOCK_LEVEL)
        End If
        Me.BtnItemUnlock.Visible = blnItemLockUse
        Me.BtnItemUnlock.BackColor = Me.COLOR_ITEMUNLOCK_BACK
        Me.BtnItemUnlock.BackFocus = Me.COLOR_ITEMUNLOCK_BACK
        Me.BtnAddRow.Visible = Me.ADD_ROW_USE
        Me.BtnDeleteRow.Visible = Me.ADD_ROW_USE

        '' DataGridViewコントロールの特定
        For Each ccCurrent As Control In Me.PnlEdit.Controls
            If (TypeOf ccCurrent Is DataGridView) Then
                Me.mDataGrid = CType(ccCurrent, DataGridView)
                ' Scroll bars stay off while rows are added; showDataTable turns them back on when
                ' it finishes.
                Me.mDataGrid.ScrollBars = ScrollBars.None
                Exit For
            End If
        Next

        '' 閉鎖制御
        If (Me.mDataGrid Is Nothing = True) Then

            Me.mIsNoError = False
            Me.BtnUpdate.Enabled = False
            Me.BtnCancel.Enabled = False
            Me.BtnAddRow.Enabled = False
            Me.BtnDeleteRow.Enabled = False
            Me.BtnItemUnlock.Enabled = False


        End If

        '' フォーム表示時の挙動調整
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        ' The Tag's type name is compared with FORMNAME_G_PLY00 in addViewRow; if it cannot be
        ' read, mFormName stays empty.
        Try
            If (Me.mDataGrid.Tag IsNot Nothing) Then
                Me.mFormName = Me.mDataGrid.Tag.GetType().Name
            End If

        Catch

        End Try

    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' With no database, or a database that has not been created, the method returns before the
        ' base OnShown and loads nothing.
        If AppGlobal.DB Is Nothing Then Exit Sub

        If AppGlobal.DB.IsCreated() = False Then
            Return
        End If
        MyBase.OnShown(e)

        If (Me.mIsNoError = True) Then
            Me.mIsNoError = Me.GetNeedData()
        End If

        If (Me.mIsNoError = True) Then

            ' The voting state is read before the data, because the row add and delete rules that
            ' follow depend on it.
            Me.mIsVoted = Me.getStateVoted()


            ' データの取得
            Me.mIsNoError = Me.setDataTable()
            If (Me.mIsNoError = True) Then Me.mIsNoError = Me.showDataTable(Me.mSaveTable)

            '' データ表示処理後のイベント挿入
            If (Me.mIsNoError = True) Then
                ' The handlers are attached only after the first display, so filling the grid does
                ' not fire them.
                AddHandler Me.mDataGrid.CellValueChanged, AddressOf Me.DataGrid_CellValueChanged
                AddHandler Me.mDataGrid.CurrentCellDirtyStateChanged, AddressOf Me.DataGrid_CurrentCellDirtyStateChanged
                AddHandler Me.mDataGrid.EditingControlShowing, AddressOf Me.DataGrid_EditingControlShowing
                AddHandler Me.mDataGrid.SelectionChanged, AddressOf Me.DataGrid_SelectionChanged
            End If

        End If


        If (Me.mIsNoError = True) Then
            Try
                ' The presence of a c_id column picks the c_ column rules in checkInput and the
                ' matching save routine.
                Me.mIsTormedex = Not Me.mDataGrid.Columns("c_id") Is Nothing
            Catch ex As Exception
                Me.mIsTormedex = False
            End Try
        End If

        If (Me.mIsNoError = True And Me.mIsDefaultAdd = True) Then
            Me.BtnUpdate.Enabled = True
        End If

        ' mIsInit must be cleared before setEnabledRowDelete runs, because that method reports
        ' disabled while initialising.
        Me.mIsInit = False

        If (Me.mIsNoError = True) Then Me.setEnabledRowDelete()
        Me.BtnAddRow.Enabled = Me.getUseAddRow()
        If (Me.mIsNoError = True And Me.mIsDefaultAdd = True) Then
            Me.BtnUpdate.Enabled = True
        End If

        ' ボタン制御の調整
        If (Me.mIsNoError = True) Then
            Me.BtnItemUnlock.Enabled = Me.isReadOnlyCell()
        End If

        '' 読み込み専用権限の制限
        If AppGlobal.User.IsLevelReader(False) = True Then
            Me.BtnAddRow.Enabled = False
            Me.BtnDeleteRow.Enabled = False
            Me.BtnUpdate.Enabled = False
            Me.BtnItemUnlock.Enabled = False
            Me.mDataGrid.ReadOnly = True
        End If

        '' マウスポインタの表示を戻す。
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub
#End Region


#Region "フォーム用（メソッド）"
    ''' <summary>
    ''' Every grid column name must exist in datRow, since each cell is looked up by name. Combo
    ''' columns keep a value only when it appears as a code in their list, and otherwise the cell
    ''' gets an empty string. Checkbox columns normalise to TrueValue when the text matches it
    ''' ignoring case and spaces, and otherwise to FalseValue or empty. The result is added as a row
    ''' of strings.
    ''' </summary>
    Private Function addViewRow(ByRef datRow As DataRow) As Integer
        ' 行を表示テーブルに追加します。
        Dim intReturn As Integer
        Dim strRow(Me.mDataGrid.ColumnCount - 1) As String

        ' In the layout form the CodeS list depends on the CodeI value already found in the same
        ' row, so CodeI must come before CodeS. For example, CodeI 3 sets strPrintKind to 3, and
        ' CodeS is then checked against GetSourceByPrintKind("3").
        Dim strPrintKind As String = ""
        Dim strCellCode As String
        Dim strCellView As String
        For intCol As Integer = 0 To Me.mDataGrid.ColumnCount - 1
            strCellCode = Me.mDataGrid.Columns(intCol).Name
            If (TypeOf datRow(Me.mDataGrid.Columns(intCol).Name) Is DateTime) Then
                strCellView = Me.GetViewDateText(datRow(Me.mDataGrid.Columns(intCol).Name))
            Else
                strCellView = Me.GetString(datRow(Me.mDataGrid.Columns(intCol).Name))
            End If

            If (TypeOf Me.mDataGrid.Columns(intCol) Is DataGridViewCheckBoxColumn) Then
                Dim chkColumn As DataGridViewCheckBoxColumn = Me.mDataGrid.Columns(intCol)
                Dim strTrue As String = CType(chkColumn.TrueValue, String).Trim()

                If (strCellView.Trim().ToUpper().Equals(strTrue.ToUpper()) = True) Then
                    strRow(intCol) = strTrue
                Else
                    If (chkColumn.FalseValue Is Nothing = False) Then
                        strRow(intCol) = CType(chkColumn.FalseValue, String).Trim()
                    Else
                        strRow(intCol) = String.Empty
                    End If
                End If

            ElseIf (TypeOf Me.mDataGrid.Columns(intCol) Is DataGridViewComboBoxColumn) Then
                ' 管理用コードの設定
                If (Me.mFormName.Equals(Me.FORMNAME_G_PLY00) = True) Then
                    Dim itmKind() As CodeItemString = CType(Me.mDataGrid.Tag, マスタ登録_多目的_G_PLY00帳票レイアウト).GetEmpty()

                    Select Case strCellCode
                        Case "CodeI"
                            Dim objColumn As DataGridViewComboBoxColumn = Me.mDataGrid.Columns(intCol)
                            itmKind = CType(objColumn.DataSource, CodeItemString())
                        Case "CodeS"
                            itmKind = CType(Me.mDataGrid.Tag, マスタ登録_多目的_G_PLY00帳票レイアウト).GetSourceByPrintKind(strPrintKind)
                    End Select

                    For Each itmCurrent As CodeItemString In itmKind
                        If (itmCurrent.Code.Equals(strCellView) = True) Then
                            strRow(intCol) = strCellView
                            If (strCellCode = "CodeI") Then
                                strPrintKind = strCellView
                            End If
                            Exit For
                        End If
                    Next


                Else
                    strRow(intCol) = String.Empty
                    If (String.IsNullOrEmpty(strCellView) = False) Then
                        Dim cmbColumn As DataGridViewComboBoxColumn = Me.mDataGrid.Columns(intCol)
                        If (TypeOf cmbColumn.DataSource Is CodeItemString()) Then
                            For Each itmCurrent As CodeItemString In CType(cmbColumn.DataSource, CodeItemString())
                                If (itmCurrent.Code.Equals(strCellView) = True) Then
                                    strRow(intCol) = strCellView
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

            Else
                strRow(intCol) = strCellView
            End If
        Next
        ' Rows.Add returns the index of the new row, which is used for the hook call and returned
        ' to the caller.
        intReturn = Me.mDataGrid.Rows.Add(strRow)
        '' セルに表示後の編集処理
        Me.AdjustViewRow(Me.mDataGrid.Rows(intReturn), strRow)

        Return intReturn

    End Function

    ''' <summary>
    ''' The same SQL is run again and compared with mOldTable: the row counts must match, and each
    ''' snapshot cell is compared with Object.Equals against the column of the same name in the row
    ''' at the same position. Any difference, or an error, shows a message and returns False. The
    ''' snapshot comes from before the hooks ran, so default rows do not count as changes.
    ''' </summary>
    Private Function checkDataChange() As Boolean
        ' データが変更されていないかを返します。

        Dim strSql As String = Me.getDataTableSql()
        Dim datTable As DataTable = Nothing
        Try
            datTable = AppGlobal.DB.GetDataTable(strSql)

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "データの取得中にエラーが発生しました。", ex, strSql)
            If (datTable Is Nothing = False) Then
                datTable.Dispose()
                datTable = Nothing
            End If
            Return False

        End Try

        Dim blnReturn As Boolean = True
        Dim exrReturn As Exception = Nothing
        Try
            blnReturn = (Me.mOldTable.Rows.Count = datTable.Rows.Count)
            If (blnReturn = True) Then
                For intRow As Integer = 0 To Me.mOldTable.Rows.Count - 1
                    For intCol As Integer = 0 To Me.mOldTable.Columns.Count - 1
                        ' Rows are matched by position and columns by name, so the ORDER BY in
                        ' getDataTableSql must give a stable order.
                        If (Me.mOldTable.Rows(intRow)(intCol).Equals(datTable.Rows(intRow)(Me.mOldTable.Columns(intCol).ColumnName)) = False) Then
                            blnReturn = False
                            Exit For
                        End If
                    Next
                    If (blnReturn = False) Then Exit For
                Next
            End If

        Catch ex As Exception
            blnReturn = False
            exrReturn = ex
        End Try

        If (blnReturn = False) Then
            If (exrReturn Is Nothing = False) Then
                Me.ShowErrorBox(AppGlobal.User, "データの確認中にエラーが発生しました。", exrReturn)
            Else
                Me.ShowErrorBox(AppGlobal.User, "該当する情報が変更されている可能性があります。↓この画面を閉じた後、↓編集をやりなおして状態を確認してください。")
            End If
        End If

        '- 終了処理①
        If (datTable Is Nothing = False) Then
            datTable.Dispose()
            datTable = Nothing
        End If
        exrReturn = Nothing

        '- 終了処理②
        Return blnReturn

    End Function

    ''' <summary>
    ''' Rules per column name. This Select Case honours Option Compare Text, so names match
    ''' regardless of case. blnReadOnly False marks a required key column, and blnTormedex marks one
    ''' that is required while visible. The length is an upper bound only: "ID" takes up to 5
    ''' characters, "c_key" up to 14.
    ''' </summary>
    Private Function checkInput() As Boolean
        ' 入力情報を確認します。
        If (Me.ALL_ROW_DELETE_SAVE = False And Me.getUseAddRow() = True) Then
            If (Me.mDataGrid.RowCount < 1) Then
                Me.ShowInformationBox(Me, "項目を設定してください。")
                Return False
            End If
        End If
        Dim blnTormedex As Boolean
        Dim blnEmptyEnabled As Boolean
        Dim blnReadOnly As Boolean
        Dim objType As Type
        Dim intLength As Integer
        Dim strValue As String
        Dim strTitle As String
        Dim blnReturn As Boolean
        Dim intValue As Integer
        Dim byteValue As Byte
        Dim datValue As DateTime
        Dim strMessage As String
        For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
            For intCol As Integer = 0 To Me.mDataGrid.ColumnCount - 1
                ' Each cell starts with neutral rules: not required, String type and no length
                ' limit. The column name then selects stricter rules.
                blnTormedex = False
                blnReadOnly = True
                objType = GetType(String)
                intLength = Integer.MinValue
                If (Me.mIsTormedex = True) Then
                    Select Case Me.mDataGrid.Columns(intCol).Name
                        Case "c_id"
                            blnTormedex = True
                            blnReadOnly = False
                            intLength = 2
                        Case "c_key"
                            blnTormedex = True
                            blnReadOnly = False
                            intLength = 14
                        Case "c_skey"
                            blnTormedex = True
                            blnReadOnly = False
                            intLength = 12
                        Case "c_data"
                            intLength = 200
                        Case "c_wk"
                            intLength = 10
                        Case "c_swk"
                            intLength = 20
                        Case "c_ad"
                            intLength = 80
                        Case "c_seki"
                            intLength = 200
                        Case "c_scd"
                            intLength = 1
                        Case "c_ad1"
                            intLength = 200
                        Case "c_ad2"
                            intLength = 200
                    End Select
                Else
                    Select Case Me.mDataGrid.Columns(intCol).Name
                        Case "ID"
                            blnTormedex = True
                            blnReadOnly = False
                            intLength = 5
                        Case "CodeI"
                            blnTormedex = True
                            objType = GetType(Byte)
                        Case "CodeS"
                            blnTormedex = True
                            intLength = 20
                        Case "DataI"
                            objType = GetType(Integer)
                        Case "DataS"
                            intLength = 255
                        Case "DataD"
                            objType = GetType(DateTime)
                    End Select
                End If

                blnEmptyEnabled = False
                If (Me.CAN_EMPTY_COLUMN Is Nothing = False) Then
                    For i As Integer = 0 To Me.CAN_EMPTY_COLUMN.Length - 1
                        If (Me.mDataGrid.Columns(intCol).Name.Equals(Me.CAN_EMPTY_COLUMN(i)) = True) Then
                            blnEmptyEnabled = True
                            Exit For
                        End If
                    Next
                End If

                ' A Nothing value is treated as empty. Non-string types are trimmed, but String
                ' columns keep their spaces, which also count toward the length limit.
                If (Me.mDataGrid(intCol, intRow).Value Is Nothing = True) Then
                    strValue = String.Empty
                Else
                    strValue = CType(Me.mDataGrid(intCol, intRow).Value, String)
                    If (objType Is GetType(String) = False) Then strValue = strValue.Trim()
                End If

                ' Messages use the header text for visible columns and the column Name for hidden
                ' ones or blank headers.
                strTitle = Nothing
                If (Me.mDataGrid.Columns(intCol).Visible = True) Then
                    strTitle = Me.mDataGrid.Columns(intCol).HeaderText
                End If
                If (String.IsNullOrEmpty(strTitle) = True) Then
                    strTitle = Me.mDataGrid.Columns(intCol).Name
                End If

                blnReturn = True
                ' 空白は処理を回す
                If (blnEmptyEnabled = False) Then
                    If (String.IsNullOrEmpty(strValue) = True) Then
                        If (blnReadOnly = False) Then
                            blnReturn = False
                        ElseIf (blnTormedex = True And Me.mDataGrid.Columns(intCol).Visible = True) Then
                            blnReturn = False
                        End If
                    End If
                    If (blnReturn = False) Then

                        strMessage = strTitle + "を設定してください。"
                        Me.ShowInformationBox(Me, strMessage)
                    End If
                End If

                ' Type checks run only on non-empty values, so an empty value in an optional
                ' Integer, Byte or DateTime column passes here.
                If (blnReturn = True) Then ' 型に違反した場合は処理を行わない
                    If (objType Is GetType(Integer) = True) Then
                        If (String.IsNullOrEmpty(strValue) = False) Then
                            intValue = Integer.MinValue
                            blnReturn = Integer.TryParse(strValue, intValue)
                            If (blnReturn = False) Then
                                strMessage = strTitle + "には半角数字を入力してください。"
                                Me.ShowInformationBox(Me, strMessage)
                            End If
                        End If
                    ElseIf (objType Is GetType(Byte) = True) Then
                        If (String.IsNullOrEmpty(strValue) = False) Then
                            byteValue = 0
                            blnReturn = Byte.TryParse(strValue, byteValue)
                            If (blnReturn = False) Then
                                strMessage = strTitle + "には" + Byte.MinValue.ToString() + "から" + Byte.MaxValue.ToString() + "までの半角数字を入力してください。"
                                Me.ShowInformationBox(Me, strMessage)

                            End If
                        End If
                    ElseIf (objType Is GetType(DateTime) = True) Then
                        If (String.IsNullOrEmpty(strValue) = False) Then

                            datValue = Date.MinValue
                            blnReturn = AppGlobal.Format.TryParseDate(strValue, datValue)
                            If (blnReturn = False) Then
                                strMessage = strTitle + "に日付として正しくない値が入力されています。"
                                Me.ShowInformationBox(Me, strMessage)

                            End If
                        End If
                    End If
                End If

                ' 桁数での検証
                If (blnReturn = True And intLength <> Integer.MinValue) Then ' 単純な桁数チェック
                    If (strValue.Length > intLength) Then
                        blnReturn = False
                        strMessage = strTitle + "の入力が長すぎます。"
                        Me.ShowInformationBox(Me, strMessage)
                    End If
                End If

                ' 不整合ではない場合、上書き処理により検査
                If (blnReturn = True) Then blnReturn = Me.CheckInputData(intRow, intCol, strValue)

                ' 結果の確認
                If (blnReturn = False) Then
                    Me.mDataGrid.Select()
                    Me.mDataGrid.CurrentCell = Me.mDataGrid(intCol, intRow)
                    Return False
                Else
                    ' Writing the value back stores the trimmed or hook-adjusted text in the grid,
                    ' where updateData reads it. The write raises CellValueChanged, which keeps
                    ' IsEdit True.
                    Me.mDataGrid(intCol, intRow).Value = CType(strValue, Object)
                End If
            Next

        Next

        ' The table-wide hook runs only after every cell in every row has passed.
        Return Me.CheckInputData()

    End Function

    ''' <summary>
    ''' For a master named 商品, with SQL_WHERE A=1 and sort field ID, this gives SELECT * FROM 商品
    ''' WHERE A=1 ORDER BY ID;. The one named master is replaced by what AppGlobal.DB.FromViewToSQL
    ''' returns, but only when it is not a real table.
    ''' </summary>
    Private Function getDataTableSql() As String
        ' フォームに設定されたテーブルからデータを取る文字列を作成します。
        Dim strTable As String = Me.mSqlMasterName
        If (strTable.Equals("速報集計時刻当日マスタ") = True AndAlso AppGlobal.DB.IsTable(strTable) = False) Then
            strTable = AppGlobal.DB.FromViewToSQL(strTable)
        End If
        Dim strReturn As String = "SELECT * FROM " + strTable
        If String.IsNullOrEmpty(Me.SQL_WHERE) = False Then
            strReturn += " WHERE " + Me.SQL_WHERE
        End If
        strReturn += " ORDER BY " + Me.mSqlOrderField + ";"
        Return strReturn
    End Function

    ''' <summary>
    ''' Selected rows are scanned from the end of the SelectedRows collection, and the first visible
    ''' one is returned; with no visible selected row the result is Nothing.
    ''' </summary>
    Private Function getDeleteTargetRow() As DataGridViewRow
        ' 削除を行うべき行を取得します。
        ' 削除を行うべき行が無い場合、もしくはエラーが発生した場合、戻り値はNothingとなります。
        If (Me.mDataGrid Is Nothing = False) Then
            If (Me.mDataGrid.SelectedRows Is Nothing = False) Then
                For intRow As Integer = Me.mDataGrid.SelectedRows.Count - 1 To 0 Step -1
                    If (Me.mDataGrid.SelectedRows(intRow).Visible = True) Then
                        Return Me.mDataGrid.SelectedRows(intRow)
                    End If
                Next
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' For example, code 01 and name 住所 give 01 住所; when either part is empty, the other is
    ''' returned without a space.
    ''' </summary>
    Private Function getItemText() As String
        ' フォームに設定された項目内コードにスペースをおいて項目名をつないだものを返します。
        Dim strReturn As String = Me.mItemCodeText
        If String.IsNullOrEmpty(Me.mItemName) = False Then
            If String.IsNullOrEmpty(strReturn) = False Then
                strReturn += " "
            End If
            strReturn += Me.mItemName
        End If

        Return strReturn
    End Function

    ''' <summary>
    ''' Any row in 投票情報 counts as voted, and TOP 1 limits the read to a single row. An error shows a
    ''' message and counts as not voted.
    ''' </summary>
    Private Function getStateVoted() As Boolean
        '選挙が初期設定済みかを返す

        '----------
        ' DBに接続されているか
        If (AppGlobal.DB Is Nothing = True) Then Return False
        ' DBが作成されているか
        If (AppGlobal.DB.IsCreated() = False) Then Return False

        Dim blnReturn As Boolean = False
        Dim strSql As String = "SELECT TOP 1 * FROM 投票情報;"
        Dim datTable As DataTable = Nothing
        Try
            datTable = AppGlobal.DB.GetDataTable(strSql)

            blnReturn = (datTable.Rows.Count > 0)

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, strSql)
            blnReturn = False

        End Try

        If (datTable Is Nothing = False) Then
            datTable.Dispose()
            datTable = Nothing
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' This returns False in error mode. After voting it returns True only when
    ''' ADD_ROW_VOTED_ENABLED allows adding.
    ''' </summary>
    Private Function getUseAddRow() As Boolean
        ' 行追加が使用中かを返します。
        Return (Me.mIsNoError = True And Me.ADD_ROW_USE = True And (IsVoted = False Or ADD_ROW_VOTED_ENABLED = True))
    End Function

    ''' <summary>
    ''' The unlock button is enabled only when some visible cell is read-only, because hidden cells
    ''' are never unlocked.
    ''' </summary>
    Private Function isReadOnlyCell() As Boolean
        ' [項目保護解除] ボタンが有効かを返します。
        For intCol As Integer = 0 To Me.mDataGrid.ColumnCount - 1
            If (Me.mDataGrid.Columns(intCol).Visible = True) Then
                For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
                    If (Me.mDataGrid(intCol, intRow).ReadOnly = True) Then
                        Return True
                    End If
                Next
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Both old tables are disposed before the fetch. The snapshot is copied before SetTableDefault
    ''' and AdjustTable run, so it holds exactly what the database returned. mIsDefaultAdd is
    ''' detected by row count only, so hook changes that keep the count are not noticed here. On
    ''' failure both tables are left as Nothing.
    ''' </summary>
    Private Function setDataTable() As Boolean
        ' データテーブルを情報取得します。
        If (Me.mSaveTable Is Nothing = False) Then
            Me.mSaveTable.Dispose()
            Me.mSaveTable = Nothing
        End If
        If (Me.mOldTable Is Nothing = False) Then
            Me.mOldTable.Dispose()
            Me.mOldTable = Nothing
        End If

        Me.mIsDefaultAdd = False

        Dim blnReturn As Boolean = True

        Dim strSql As String = Me.getDataTableSql()
        Try
            Me.mSaveTable = AppGlobal.DB.GetDataTable(strSql)
            Me.mOldTable = Me.mSaveTable.Copy()
            If (Me.mSaveTable.Rows.Count < 1) Then Me.SetTableDefault(Me.mSaveTable)
            Me.AdjustTable(Me.mSaveTable)
            If (Me.mOldTable.Rows.Count <> Me.mSaveTable.Rows.Count) Then
                Me.mIsDefaultAdd = True
            End If

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "データの取得中にエラーが発生しました。", ex, strSql)
            blnReturn = False

        End Try

        If (blnReturn = False) Then
            If (Me.mSaveTable Is Nothing = False) Then
                Me.mSaveTable.Dispose()
                Me.mSaveTable = Nothing
            End If
            If (Me.mOldTable Is Nothing = False) Then
                Me.mOldTable.Dispose()
                Me.mOldTable = Nothing
            End If
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' Deleting needs all of the following: loading has finished, no error has occurred, voting
    ''' allows it, a visible selected row exists, and, while protection is on, none of that row's
    ''' LOCK_COLUMN or LOCK_CELL_COLUMN cells is read-only. Finally the grid itself must not be
    ''' read-only. For example, after voting, with only ADD_ROW_VOTED_ENABLED set, deleting works
    ''' only after unlocking.
    ''' </summary>
    Private Sub setEnabledRowDelete()
        ' 行削除の使用を制御します。
        Dim blnDeleteEnabled As Boolean = (Me.mIsInit = False And Me.mIsNoError = True)
        If (blnDeleteEnabled = True) Then
            ' After voting, deleting is allowed by DELETE_ROW_VOTED_ENABLED alone, or by
            ' ADD_ROW_VOTED_ENABLED together with an active unlock.
            blnDeleteEnabled = (Me.IsVoted = False _
                                Or Me.DELETE_ROW_VOTED_ENABLED = True _
                                Or (Me.ADD_ROW_VOTED_ENABLED = True And Me.mIsItemUnlock = True))
        End If
        If (blnDeleteEnabled = True) Then

            Dim datRow As DataGridViewRow = Nothing
            If (blnDeleteEnabled = True) Then
                datRow = Me.getDeleteTargetRow()
                blnDeleteEnabled = (datRow Is Nothing = False)
            End If
            If (blnDeleteEnabled = True And Me.mIsItemUnlock = False And Me.LOCK_COLUMN Is Nothing = False) Then
                For i As Integer = 0 To Me.LOCK_COLUMN.Length - 1
                    blnDeleteEnabled = (datRow.Cells(Me.LOCK_COLUMN(i)).ReadOnly = False)
                    If (blnDeleteEnabled = False) Then Exit For
                Next
            End If

            If (blnDeleteEnabled = True And Me.mIsItemUnlock = False And Me.LOCK_CELL_COLUMN Is Nothing = False) Then
                For i As Integer = 0 To Me.LOCK_CELL_COLUMN.Length - 1
                    blnDeleteEnabled = (datRow.Cells(Me.LOCK_CELL_COLUMN(i)).ReadOnly = False)
                    If (blnDeleteEnabled = False) Then Exit For
                Next
            End If


        End If
        Me.BtnDeleteRow.Enabled = (blnDeleteEnabled AndAlso Me.mDataGrid.ReadOnly = False)


    End Sub


    ''' <summary>
    ''' The grid is cleared and refilled from datTable, and then the locks are applied. Locked cells
    ''' always turn grey, but they become read-only only while protection is on. After an unlock,
    ''' redrawing shows the cells grey but editable. On failure the grid is emptied and every action
    ''' button is disabled.
    ''' </summary>
    Private Function showDataTable(ByRef datTable As DataTable) As Boolean
        ' データテーブルを表示します。
        If (Me.mDataGrid Is Nothing) Then Return False

        Dim blnReturn As Boolean = True
        Me.mDataGrid.Rows.Clear()
        Me.mDataGrid.ScrollBars = ScrollBars.None

        Try
            For intRow As Integer = 0 To datTable.Rows.Count - 1
                Me.addViewRow(datTable.Rows(intRow))
            Next

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "データの表示中にエラーが発生しました。", ex)
            blnReturn = False

        End Try

        '' 項目保護の制御
        If (Me.LOCK_COLUMN Is Nothing = False) Then
            For i As Integer = 0 To Me.LOCK_COLUMN.Length - 1
                For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
                    Me.mDataGrid(Me.LOCK_COLUMN(i), intRow).ReadOnly = (Me.mIsItemUnlock = False)
                    Me.mDataGrid(Me.LOCK_COLUMN(i), intRow).Style.BackColor = Me.COLOC_LOCKCELL_BACK
                Next
            Next

        End If

        '*- 追加項目 特定の値をもつセルを指定して 項目保護をする。
        If (Me.LOCK_CELL_COLUMN Is Nothing = False) Then
            For i As Integer = 0 To Me.LOCK_CELL_COLUMN.Length - 1
                For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
                    ' Cell values here are the strings written by addViewRow, so a LOCK_CELL_VALUE
                    ' entry must be a String to match; for example, the Integer 1 never equals the
                    ' text 1.
                    If (Me.mDataGrid(Me.LOCK_CELL_COLUMN(i), intRow).Value.Equals(Me.LOCK_CELL_VALUE(i))) _
                    Then
                        Me.mDataGrid(Me.LOCK_CELL_COLUMN(i), intRow).ReadOnly = (Me.mIsItemUnlock = False)
                        Me.mDataGrid(Me.LOCK_CELL_COLUMN(i), intRow).Style.BackColor = Me.COLOC_LOCKCELL_BACK
                    End If
                Next
            Next
        End If


        If (blnReturn = False) Then
            Me.mDataGrid.Rows.Clear()
            Me.BtnUpdate.Enabled = False
            Me.BtnCancel.Enabled = False
            Me.BtnAddRow.Enabled = False
            Me.BtnDeleteRow.Enabled = False
            Me.BtnItemUnlock.Enabled = False
        End If

        Me.mDataGrid.ScrollBars = ScrollBars.Both

        Return blnReturn

    End Function

    ''' <summary>
    ''' The grid is converted into a new table with mSaveTable's schema. Empty text becomes DBNull,
    ''' and other text is converted to each column's data type. The table goes to the Tormedex or
    ''' the general save routine together with mOldTable. Any conversion error, including a CShort
    ''' or CByte overflow, is caught, reported, and stops the save.
    ''' </summary>
    Private Function updateData() As Boolean
        ' 更新処理を行います。

        '' 表示されたDataTableの値をデータベースの構造を持つDataTableに移し替える。
        Dim blnReturn As Boolean = True
        Dim datTable As DataTable = Me.mSaveTable.Clone()


        Dim strValue As String
        Dim strColName As String
        Dim colCurrent As Type

        Dim chrCurrent As DataGridViewCheckBoxColumn
        Try
            Dim datRow As DataRow
            For intRow As Integer = 0 To Me.mDataGrid.RowCount - 1
                datRow = datTable.NewRow()
                For intCol As Integer = 0 To Me.mDataGrid.ColumnCount - 1
                    strValue = String.Empty

                    If (TypeOf Me.mDataGrid.Columns(intCol) Is DataGridViewCheckBoxColumn) Then
                        chrCurrent = Me.mDataGrid.Columns(intCol)
                        ' A checkbox cell stores FalseValue unless its value equals TrueValue, so
                        ' an empty or unknown state is saved as FalseValue.
                        strValue = CType(chrCurrent.FalseValue, String)
                        If (Me.mDataGrid(intCol, intRow).Value Is Nothing = False) Then
                            If (Me.mDataGrid(intCol, intRow).Value.Equals(chrCurrent.TrueValue) = True) Then
                                strValue = CType(Me.mDataGrid(intCol, intRow).Value, String)
                            End If
                        End If

                    ElseIf (Me.mDataGrid(intCol, intRow).Value Is Nothing = False) Then
                        strValue = CType(Me.mDataGrid(intCol, intRow).Value, String)
                    End If


                    strColName = Me.mDataGrid.Columns(intCol).Name
                    If (String.IsNullOrEmpty(strValue) = True) Then
                        datRow(strColName) = DBNull.Value


                        '*- 異動事由抄本表記の6列目は空欄時に全角スペースを設定する。
                        If (Me.mItemName = "異動事由抄本表記" AndAlso intCol = 5) Then
                            datRow(strColName) = "　"
                        End If

                    Else
                        colCurrent = datTable.Columns(strColName).DataType
                        If (colCurrent Is GetType(String) = True) Then
                            datRow(strColName) = strValue
                        ElseIf (colCurrent Is GetType(DateTime) = True) Then
                            ' A DateTime column is treated as a time when its header differs from
                            ' its name and does not contain 日. In that case only the time of day
                            ' is kept, added to Date.MinValue; for example, a header 開始時刻 with
                            ' 9:30 stores Date.MinValue plus 9 hours 30 minutes.
                            If (Me.mDataGrid.Columns(intCol).HeaderText.Equals(Me.mDataGrid.Columns(intCol).Name) = False _
                            And Me.mDataGrid.Columns(intCol).HeaderText.IndexOf("日"c) < 0) Then
                                datRow(strColName) = Date.MinValue.Add(AppGlobal.Format.ParseDate(strValue).TimeOfDay)
                            Else
                                datRow(strColName) = AppGlobal.Format.ParseDate(strValue)
                            End If
                        ElseIf (colCurrent Is GetType(Integer) = True) Then
                            datRow(strColName) = AppGlobal.Format.ParseInteger(strValue)
                        ElseIf (colCurrent Is GetType(Short) = True) Then
                            datRow(strColName) = CShort(AppGlobal.Format.ParseInteger(strValue))
                        ElseIf (colCurrent Is GetType(Byte) = True) Then
                            datRow(strColName) = CByte(AppGlobal.Format.ParseInteger(strValue))
                        Else
                            datRow(strColName) = strValue
                        End If
                    End If
                Next
                datTable.Rows.Add(datRow)
            Next
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "入力された値の取得中にエラーが発生しました。", ex)
            blnReturn = False
        End Try


        '' 旧テーブルとの比較
        If (blnReturn = True) Then
            Try
                If (Me.mIsTormedex = True) Then
                    AppGlobal.System.SaveTableDataTormedex(AppGlobal.DB, datTable, Me.mOldTable)

                Else
                    AppGlobal.System.SaveTableDataGeneral(AppGlobal.DB, datTable, Me.mOldTable)

                End If

            Catch ex As Mirenia.MessageDialogErrorException
                Me.ShowErrorBox(AppGlobal.User, "情報の登録中にエラーが発生しました。", ex, ex.SqlString)
                blnReturn = False

            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "情報の登録中にエラーが発生しました。", ex)
                blnReturn = False

            End Try

        End If

        ' The temporary table is disposed whether the save succeeded or not.
        If (datTable Is Nothing = False) Then
            datTable.Dispose()
            datTable = Nothing
        End If

        Return blnReturn

    End Function


#End Region
End Class
