' Edits one voter's 選挙人属性管理情報 record together with the matching 選挙人台帳 (ledger) row, using a form
' with an entry mode and a change mode. The Mode property drives the buttons and decides which
' ledger fields are editable. The constructor, search, delete and clear paths set mDatRow and
' mKanriRow and then switch Mode. Saving runs ValidateInput and then InsertData or UpdateData, and
' deletion runs DeleteData. Each of these opens AppGlobal.DB, runs its statements in one
' serializable transaction and commits only when every row-count check passes. Master tables, the
' barcode layout and the execution date are loaded in Form_Load or on demand and cached in fields.
Option Compare Text

Imports System.Data.Common

Public Class 情報修正_選挙人属性管理修正

#Region " 選挙人属性定数宣言 "
    ''' <summary>
    ''' These codes fill the Code column of mSexMaster. ShowPerson selects cmbSex by converting the
    ''' ledger's 性別 to text, so they must match the stored values; for example, 性別 2 selects "2",
    ''' which is 女.
    ''' </summary>
    Private Const SEX_CODE_M As String = "1"
    Private Const SEX_CODE_F As String = "2"
    Private Const SEX_NAME_M As String = "男"
    Private Const SEX_NAME_F As String = "女"
    ''' <summary>
    ''' Filled in stockMasterTable with the two sex entries, in the same order as mSexMaster; this
    ''' class does not read it afterwards.
    ''' </summary>
    Public Mst性別() As CodeItemInteger
#End Region

#Region " メンバ変数定義 "

    ''' <summary>
    ''' Set by TextInput_TextChanged and cleared at the end of Form_Load and after a successful
    ''' save. Form_FormClosing asks before discarding changes when it is True.
    ''' </summary>
    Private mFlagEdit As Boolean                '編集中フラグ
    ''' <summary>
    ''' Ledger row of the person being edited. Nothing means no person is loaded, which makes
    ''' InsertData add a new ledger row and makes BtnDelete_Click refuse. UpdatePerson and
    ''' DeleteData take 名簿区分 and 執行日 from this row as part of their key.
    ''' </summary>
    Private mDatRow As DataRow
    ''' <summary>
    ''' Active management record (ヘッダー '00'). When it is Nothing, UpdateData and DeleteData look it
    ''' up with SearchKanri inside their transaction. The constructor points it at the same row as
    ''' mDatRow, so that row must also carry the columns ShowKanri reads.
    ''' </summary>
    Private mKanriRow As DataRow
    ''' <summary>
    ''' Captured once in Form_Load. When AppGlobal.System.SystemBefore is True, ages are counted
    ''' against the day after this moment.
    ''' </summary>
    Private SaveSystemTime As Date              'システム保存日(初期化時に必要)
    ''' <summary>
    ''' Backing field of Mode; assigning through the property keeps the buttons and field locks in
    ''' step.
    ''' </summary>
    Private mMode As Boolean
    ''' <summary>
    ''' Attribute code written to both tables on save. Form_Load turns 2 to 5 into title text and
    ''' shows GrpDairi only for 4. DeleteData writes '1' to the ledger instead of this value.
    ''' </summary>
    Private mAttr As Integer

    ''' <summary>
    ''' Cached master tables filled once by stockMasterTable. The country, voter-attribute and
    ''' relation tables receive a blank row moved to the top.
    ''' </summary>
    Private mSexMaster As DataTable
    Private mExeDateIDMaster As DataTable
    Private mVoteMaster As DataTable
    Private mCountryMaster As DataTable
    Private mVotorAttrMaster As DataTable
    Private mTzgaraMaster As DataTable
    ''' <summary>
    ''' Whole barcode design master. Form_Load hides an input when its CodeI row is absent or has a
    ''' null DataI: CodeI 1 governs txtBosatu and CodeI 2 governs txtPage.
    ''' </summary>
    Private mBarcodeMaster As DataTable
    ''' <summary>
    ''' Passed to SearchVoterRefineWard each time SearchPerson loads ledger rows.
    ''' </summary>
    Private mConstituencyMaster As Constituency = Nothing
    ''' <summary>
    ''' Cached execution date. Date.MinValue equals New Date, which InsertData and txtBirthday_Leave
    ''' treat as not loaded yet; ShowPerson and ExcutionDate fill it.
    ''' </summary>
    Private eDate As Date = Date.MinValue

    ''' <summary>
    ''' True is entry mode: the button reads 登録, delete is disabled and the ledger fields are
    ''' editable. False is change mode, with the caption 変更. The setter touches controls, so it can
    ''' only run after InitializeComponent. A reader-level user gets both buttons disabled in either
    ''' mode.
    ''' </summary>
    Private Property Mode As Boolean
        Get
            Return mMode
        End Get
        Set(value As Boolean)
            mMode = value
            BtnUpdate.Text = If(value, "登録", "変更")
            BtnDelete.Enabled = Not value
            EnablePeople(value)
            If AppGlobal.User.IsLevelReader(False) Then
                BtnUpdate.Enabled = False
                BtnDelete.Enabled = False
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' InitializeComponent must run before Mode is assigned because the setter uses the controls.
    ''' When pAttr is 0 and a row is given, mAttr is parsed from the row's 選挙人属性 text; the If
    ''' operator evaluates only the chosen branch, so a null row with pAttr 0 leaves mAttr at 0
    ''' instead of failing. Example: pAttr 0 with 選挙人属性 "3" gives 3; any non-zero pAttr such as 4 is
    ''' used as is.
    ''' </summary>
    Sub New(ByRef mstConstituency As Constituency, ByRef datRow As DataRow, ByRef pMode As Boolean, Optional pAttr As Integer = 0)
        MyBase.New()

        InitializeComponent()

        If Not datRow Is Nothing Then
            mDatRow = datRow
            mKanriRow = datRow
        End If
        Mode = pMode
        mAttr = If((pAttr = 0) And (Not datRow Is Nothing), Integer.Parse(datRow.Field(Of String)("選挙人属性")), pAttr)

        mConstituencyMaster = mstConstituency  '選挙区 IDセット
    End Sub


#Region " 選挙人情報 "

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validation and the confirmation question both come before the form is locked; the question
    ''' reuses the button caption, so it reads 登録 or 変更. Mode selects InsertData or UpdateData. The
    ''' unsaved flag is cleared only when that method returns True. The form is re-enabled in every
    ''' case because both methods catch their own exceptions and return False.
    ''' </summary>
    Private Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click

        If ValidateInput() = False Then
            Exit Sub
        End If

        If ShowQuestionBox(Me, "現在の入力内容で" & BtnUpdate.Text & "しますか?", False) = False Then
            Exit Sub
        End If

        Me.Enabled = False           'この下の処理が完了するまでフォームを使用禁止にする
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor

        Dim flag As Boolean = False
        If Mode Then
            flag = InsertData()
        Else
            flag = UpdateData()
        End If

        If flag Then
            mFlagEdit = False
            ShowInformationBox(Me, "データを更新しました。")
        End If

        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False
        Me.Enabled = True           'フォームを使用可能に戻す

    End Sub
    ''' <summary>
    ''' Checks fields in screen order and stops at the first failure, moving focus to that control.
    ''' Book and page may be blank but must be integers when filled. Line, both names, a birthday
    ''' accepted by AppGlobal.Format.TryParseDate and a sex choice are always required. The poll
    ''' code is required only when inserting without a loaded ledger row, the one case where
    ''' ExistsData and InsertPerson read CmbPollCode.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim lAtenaNo As Long
        Dim iTempVal As Integer
        Dim dtTempVal As Date

        '個人番号
        If Long.TryParse(txtAtenaNo.Text, lAtenaNo) = False Then
            ShowInformationBox(Me, "個人番号が正しく入力されていません。")
            txtAtenaNo.Focus()
            Return False
        End If

        '投票区
        If Mode AndAlso mDatRow Is Nothing AndAlso CmbPollCode.SelectedItem Is Nothing Then
            ShowInformationBox(Me, "投票区が選択されていません。")
            CmbPollCode.Focus()
            Return False
        End If

        '簿冊
        If String.IsNullOrEmpty(txtBosatu.Text.Trim) = False AndAlso _
           Integer.TryParse(txtBosatu.Text, iTempVal) = False Then
            ShowInformationBox(Me, "簿冊番号が正しく入力されていません。")
            txtBosatu.Focus()
            Return False
        End If

        '頁番号
        If String.IsNullOrEmpty(txtPage.Text.Trim) = False AndAlso _
           Integer.TryParse(txtPage.Text, iTempVal) = False Then
            ShowInformationBox(Me, "頁番号が正しく入力されていません。")
            txtPage.Focus()
            Return False
        End If

        '行番号
        If String.IsNullOrEmpty(txtGyo.Text.Trim) = True OrElse _
           Integer.TryParse(txtGyo.Text, iTempVal) = False Then
            ShowInformationBox(Me, "行番号が正しく入力されていません。")
            txtGyo.Focus()
            Return False
        End If

        'カナ氏名
        If String.IsNullOrEmpty(txtNameKana.Text.Trim) Then
            ShowInformationBox(Me, "カナ氏名が入力されていません。")
            txtNameKana.Focus()
            Return False
        End If

        '漢字氏名
        If String.IsNullOrEmpty(txtNameKanji.Text.Trim) Then
            ShowInformationBox(Me, "漢字氏名が入力されていません。")
            txtNameKanji.Focus()
            Return False
        End If

        '生年月日
        If String.IsNullOrEmpty(txtBirthday.Text.Trim) = False AndAlso AppGlobal.Format.TryParseDate(txtBirthday.Text.Trim, dtTempVal) = True Then
        Else
            ShowInformationBox(Me, "生年月日が入力されていません。")
            txtBirthday.Focus()
            Return False
        End If

        '性別
        If cmbSex.SelectedIndex = -1 Then
            ShowInformationBox(Me, "性別が入力されていません。")
            cmbSex.Focus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Saves a record shown in change mode. It reads the inputs first, then updates two rows inside
    ''' one serializable transaction: the management record keyed by 個人番号 and 管理コード, and the ledger
    ''' row keyed through mDatRow. The ledger update must report exactly one row; otherwise both
    ''' changes are rolled back. Finally disposes the transaction and closes the connection on every
    ''' exit, including the early return when no active record is found.
    ''' </summary>
    Private Function UpdateData() As Boolean
        Dim db As Database = AppGlobal.DB
        Dim cmdU As DbCommand
        Dim tran As DbTransaction = Nothing
        Dim iAtenaNo As Long
        Dim sTDay As String
        Dim sKDay As String
        Dim sUDDay As String
        Dim sDName As String
        Dim sDAddr As String
        Dim sDBDay As String
        Dim sDPhone As String

        ' Long.Parse cannot fail here because ValidateInput already required txtAtenaNo to parse
        ' as Long.
        iAtenaNo = Long.Parse(txtAtenaNo.Text.Trim)
        sTDay = txtTDay.Text.Trim
        sKDay = txtKday.Text.Trim
        sUDDay = txtUdai.Text.Trim
        sDName = txtDName.Text.Trim
        sDAddr = txtDAddr.Text.Trim
        sDBDay = txtDBday.Text.Trim
        sDPhone = txtDTel.Text.Trim

        Try

            db.OpenConnection(False)

            'トランザクションを開始する
            tran = db.GetDataTransaction(IsolationLevel.Serializable)(0)

            '現在レコードが属性管理情報にあるかを追加検索する
            If mKanriRow Is Nothing Then
                Dim cmd3 As DbCommand = db.GetDataCommand()(0)
                cmd3.Transaction = tran
                SearchKanri(cmd3, iAtenaNo)
                If mKanriRow Is Nothing Then
                    ShowInformationBox(Me, "該当する選挙人属性管理情報がありません。")
                    Return False
                End If
            End If

            Dim sKanriCode As String = mKanriRow.Field(Of String)("管理コード")

            ' Each helper disposes the command it receives, so a fresh command bound to the
            ' transaction is taken for every statement.
            cmdU = db.GetDataCommand()(0)
            cmdU.Transaction = tran
            '選挙人属性管理情報
            UpdateAttrTable(cmdU, iAtenaNo, sKanriCode, sTDay, sKDay, sUDDay, sDName, sDAddr, sDBDay, sDPhone)

            cmdU = db.GetDataCommand()(0)
            cmdU.Transaction = tran
            '選挙人台帳
            If UpdatePerson(cmdU, iAtenaNo, sDName) <> 1 Then
                ShowInformationBox(Me, "選挙人台帳の更新に失敗しました。")
                tran.Rollback()
                Return False
            End If

            tran.Commit()
            Return True

        Catch ex As Exception
            If tran IsNot Nothing Then tran.Rollback()
            ShowErrorBox(AppGlobal.User, "選挙人属性情報の更新時にエラーが発生しました。", ex)
            Return False
        Finally
            If tran IsNot Nothing Then tran.Dispose()
            db.CloseConnection(False)
        End Try

    End Function
    ''' <summary>
    ''' Updates one management record selected by person number and management code. Empty text
    ''' becomes DBNull. The three date parameters are bound as integers from DbIntDate. The 代理人
    ''' birth date is bound as the text that AppGlobal.Format.ToGG returns for the yyyyMMdd format.
    ''' </summary>
    Private Sub UpdateAttrTable(cmd As DbCommand, pNo As Long, code As String, TDay As String, KDay As String, Limit As String, _
                                Dname As String, DAddr As String, DBDay As String, DPhone As String)
        Dim SQL As String
        SQL = "UPDATE [選挙人属性管理情報] " & _
              "SET [申請年月日] = @shinseiDate, [交付年月日] = @koufuDate, [有効期限] = @enableLimit, [代理人氏名] = @dairiName, " & _
                  "[代理人住所] = @dairiAddr, [代理人生年月日] = @dairiBDate, [代理人電話番号] = @dairiPhone, " & _
                  "[選挙人属性] = @attr, [UpdateTime] = GETDATE(), [UpdateUser] = @user " & _
              "WHERE [個人番号] = @personNo AND [管理コード] = @kanriCode"
        cmd.CommandText = SQL

        ' IIf evaluates both branches, so DbIntDate is called even when the text is empty; only
        ' the chosen value is bound.
        setParam(cmd, "@shinseiDate", DbType.Int32, IIf(String.IsNullOrEmpty(TDay), DBNull.Value, DbIntDate(TDay)))
        setParam(cmd, "@koufuDate", DbType.Int32, IIf(String.IsNullOrEmpty(KDay), DBNull.Value, DbIntDate(KDay)))
        setParam(cmd, "@enableLimit", DbType.Int32, IIf(String.IsNullOrEmpty(Limit), DBNull.Value, DbIntDate(Limit)))
        setParam(cmd, "@dairiName", DbType.String, IIf(String.IsNullOrEmpty(Dname), DBNull.Value, Dname), 40)
        setParam(cmd, "@dairiAddr", DbType.String, IIf(String.IsNullOrEmpty(DAddr), DBNull.Value, DAddr), 80)
        setParam(cmd, "@dairiBDate", DbType.AnsiString, IIf(String.IsNullOrEmpty(DBDay), DBNull.Value, AppGlobal.Format.ToGG(DBDay, "yyyyMMdd")), 12)
        setParam(cmd, "@dairiPhone", DbType.AnsiString, IIf(String.IsNullOrEmpty(DPhone), DBNull.Value, DPhone), 15)
        setParam(cmd, "@attr", DbType.String, mAttr, 14)
        setParam(cmd, "@user", DbType.String, AppGlobal.User.UserID, 20)
        setParam(cmd, "@personNo", DbType.Int64, pNo)
        setParam(cmd, "@kanriCode", DbType.AnsiString, code, 15)
        AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
        cmd.Dispose()
    End Sub
    ''' <summary>
    ''' Writes mAttr and the name onto the ledger row identified by 個人番号 together with mDatRow's
    ''' 名簿区分 and 執行日, and returns the affected row count. Every caller compares that count with 1,
    ''' and mDatRow must be set before the call.
    ''' </summary>
    Private Function UpdatePerson(cmd As DbCommand, pNo As Long, Dname As String) As Integer
        Dim SQL As String
        Dim iRes As Integer

        SQL = "UPDATE [選挙人台帳] " & _
              "SET [選挙人属性] = @attr, [在宅代理補助者氏名] = @dairiName, [UpdateTime] = GETDATE(), [UpdateUser] = @user " & _
              "WHERE [個人番号] = @personNo AND [名簿区分] = @meibo AND [執行日] = @exDate"
        cmd.CommandText = SQL
        setParam(cmd, "@attr", DbType.String, mAttr, 14)
        setParam(cmd, "@dairiName", DbType.String, IIf(String.IsNullOrEmpty(Dname), DBNull.Value, Dname), 80)
        setParam(cmd, "@user", DbType.String, AppGlobal.User.UserID, 20)
        setParam(cmd, "@personNo", DbType.Int64, pNo)
        setParam(cmd, "@meibo", DbType.String, mDatRow.Field(Of String)("名簿区分"), 14)
        setParam(cmd, "@exDate", DbType.DateTime, mDatRow.Field(Of Date)("執行日"))
        iRes = AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
        cmd.Dispose()
        Return iRes
    End Function

    ''' <summary>
    ''' Entry-mode save. Without mDatRow it rejects duplicates through ExistsData, resolves the
    ''' execution date and inserts a ledger row. With mDatRow, for example a person found by search
    ''' who has no active record, it updates that ledger row instead. It then allocates the next
    ''' management code and inserts a record with header "00". After commit, Mode switches to change
    ''' mode, so the next save goes through UpdateData.
    ''' </summary>
    Private Function InsertData() As Boolean
        Dim db As Database = AppGlobal.DB
        Dim cmd As DbCommand
        Dim tran As DbTransaction = Nothing
        Dim iAtenaNo As Long
        Dim iBook As Integer
        Dim iPage As Integer
        Dim iLine As Integer
        Dim sDName As String
        Dim sDBDay As String
        Dim iResult As Integer
        Dim iCount As Integer
        Dim sTemp As String
        Dim SQL As String

        ' Parsing is safe only because ValidateInput ran first. Blank book and page become 0,
        ' which InsertPerson stores as NULL and ExistsData matches against NULL.
        iAtenaNo = Long.Parse(txtAtenaNo.Text)
        iBook = If(String.IsNullOrEmpty(txtBosatu.Text.Trim), 0, Integer.Parse(txtBosatu.Text))
        iPage = If(String.IsNullOrEmpty(txtPage.Text.Trim), 0, Integer.Parse(txtPage.Text))
        iLine = Integer.Parse(txtGyo.Text)
        sDName = txtDName.Text.Trim
        sDBDay = txtDBday.Text.Trim

        Try

            db.OpenConnection(False)

            'トランザクションを開始する
            tran = db.GetDataTransaction(IsolationLevel.Serializable)(0)

            cmd = db.GetDataCommand()(0)
            cmd.Transaction = tran

            If mDatRow Is Nothing Then
                '新規追加

                '選挙人台帳に存在するかを検索
                If ExistsData(cmd, iAtenaNo, iBook, iPage, iLine) = True Then
                    '同一
                    tran.Rollback()
                    Return False
                End If

                '選挙人台帳に追加するための執行日を取得
                Dim eDate As Date = Me.eDate
                If eDate = New Date Then
                    cmd = db.GetDataCommand()(0)
                    cmd.Transaction = tran
                    eDate = ExcutionDate(cmd)
                End If

                cmd = db.GetDataCommand()(0)
                cmd.Transaction = tran
                '選挙人台帳にも追加
                iResult = InsertPerson(cmd, iAtenaNo, eDate, iBook, iPage, iLine, sDName)
            Else
                '更新
                iResult = UpdatePerson(cmd, iAtenaNo, sDName)
            End If

            ' Whichever branch ran must have touched exactly one ledger row before the management
            ' record is added.
            If iResult <> 1 Then
                ShowInformationBox(Me, "選挙人台帳の更新に失敗しました。")
                tran.Rollback()
                Return False
            End If

            '次の管理コードを求める
            '一番大きい数字を取得
            iCount = 0

            cmd = db.GetDataCommand()(0)
            cmd.Transaction = tran
            ' Codes are stored as text but compared as integers; for example, "9" and "10" give
            ' MAX 10, so the new code is "11". On an empty table the scalar is DBNull, CInt
            ' throws, and the inner Catch keeps iCount at 0, so the first code becomes "1". A
            ' stored code that cannot be cast ends the same way.
            cmd.CommandText = "SELECT MAX(CAST([管理コード] AS int)) FROM [選挙人属性管理情報]"
            Try
                iCount = CInt(cmd.ExecuteScalar)
            Catch
                'レコードがなかった、管理コード不正
            End Try

            cmd.Dispose()

            '+1の管理コードを求める
            iCount += 1


            cmd = db.GetDataCommand()(0)
            cmd.Transaction = tran
            '選挙人属性管理情報に追加
            SQL = "INSERT INTO [選挙人属性管理情報] " & _
                  "([ヘッダー], [個人番号], [申請年月日], [交付年月日], [有効期限], [管理コード], [代理人氏名], " & _
                  "[代理人住所], [代理人生年月日], [代理人電話番号], " & _
                  "[選挙人属性], [UpdateTime], [UpdateUser]) " & _
                  "VALUES " & _
                  "(@header, @personNo, @sinseiDate, @koufuDate, @enableLimit, @code, @dairiName, " & _
                  "@dairiAddr, @dairiBDate, @dairiPhone, @attr, GETDATE(), @user)"
            cmd.CommandText = SQL
            ' New records are always written with header "00", the value SearchKanri and
            ' DeleteData treat as active.
            setParam(cmd, "@header", DbType.AnsiString, "00", 4)
            setParam(cmd, "@personNo", DbType.Int64, iAtenaNo)
            sTemp = txtTDay.Text.Trim
            setParam(cmd, "@sinseiDate", DbType.Int32, IIf(String.IsNullOrEmpty(sTemp), DBNull.Value, DbIntDate(sTemp)))
            sTemp = txtKday.Text.Trim
            setParam(cmd, "@koufuDate", DbType.Int32, IIf(String.IsNullOrEmpty(sTemp), DBNull.Value, DbIntDate(sTemp)))
            sTemp = txtUdai.Text.Trim
            setParam(cmd, "@enableLimit", DbType.Int32, IIf(String.IsNullOrEmpty(sTemp), DBNull.Value, DbIntDate(sTemp)))
            setParam(cmd, "@code", DbType.AnsiString, iCount.ToString, 15)
            setParam(cmd, "@dairiName", DbType.String, IIf(String.IsNullOrEmpty(sDName), DBNull.Value, sDName), 40)
            sTemp = txtDAddr.Text.Trim
            setParam(cmd, "@dairiAddr", DbType.String, IIf(String.IsNullOrEmpty(sTemp), DBNull.Value, sTemp), 80)
            setParam(cmd, "@dairiBDate", DbType.AnsiString, IIf(String.IsNullOrEmpty(sDBDay), DBNull.Value, AppGlobal.Format.ToGG(sDBDay, "yyyyMMdd")), 12)
            sTemp = txtDTel.Text.Trim
            setParam(cmd, "@dairiPhone", DbType.AnsiString, IIf(String.IsNullOrEmpty(sTemp), DBNull.Value, sTemp), 15)
            ' Here mAttr is bound as text; for example, 3 becomes "3".
            setParam(cmd, "@attr", DbType.String, mAttr.ToString, 14)
            setParam(cmd, "@user", DbType.String, AppGlobal.User.UserID, 20)
            iResult = AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
            cmd.Dispose()

            ' A count other than one also rolls back the ledger change made above.
            If iResult <> 1 Then
                ShowInformationBox(Me, "選挙人属性管理情報の更新に失敗しました。")
                tran.Rollback()
                Return False
            End If

            'Detail 読み直し
            If mDatRow Is Nothing Then
                cmd = db.GetDataCommand()(0)
                cmd.Transaction = tran
                SearchPerson(cmd, iAtenaNo)
            End If

            'Transactionをコミットする
            tran.Commit()
            ' Switching Mode after the commit locks the ledger fields and enables delete.
            Mode = False

            Return True

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "選挙人属性情報の更新時にエラーが発生しました。", ex)
            If tran IsNot Nothing Then tran.Rollback()
            Return False
        Finally
            If tran IsNot Nothing Then tran.Dispose()
            db.CloseConnection(False)
        End Try

    End Function

    ''' <summary>
    ''' Inserts a ledger row with 名簿区分 "0" and the given execution date. The poll code comes from
    ''' the selected CodeItemString, and a book or page of 0 becomes NULL. The sex byte is parsed
    ''' from cmbSex.SelectedValue and stays 0 if parsing fails. Returns the affected row count.
    ''' </summary>
    Private Function InsertPerson(cmd As DbCommand, pNo As Long, elDate As Date, bookNo As Integer, pageNo As Integer, lineNo As Integer, Dname As String) As Integer
        Dim SQL As String
        Dim iSex As Byte
        Dim iResult As Integer

        SQL = "INSERT INTO [選挙人台帳] " & _
              "([個人番号], [名簿区分], [執行日], [投票区コード], [簿冊番号], " & _
              "[頁番号], [行番号], [性別], [カナ氏名], [漢字氏名], [生年月日], [現住所１], " & _
              "[現住所２], [選挙人属性], [在宅代理補助者氏名], [UpdateTime], [UpdateUser]) " & _
              "VALUES " & _
              "(@personNo, @meiboKubun, @electDate, @areaCode, @bookNo, " & _
              "@pageNo, @lineNo, @gender, @nameKana, @nameKanji, @barthDate, @addr1, " & _
              "@addr2, @attr, @dairiName, GETDATE(), @user)"
        cmd.CommandText = SQL

        setParam(cmd, "@personNo", DbType.Int64, pNo)
        setParam(cmd, "@meiboKubun", DbType.String, "0", 14)
        setParam(cmd, "@electDate", DbType.DateTime, elDate)
        ' Requires a selected item. ValidateInput ensures one when no ledger row is loaded, which
        ' is the only path that calls this method.
        setParam(cmd, "@areaCode", DbType.String, CType(CmbPollCode.SelectedItem, CodeItemString).Code, 14)
        setParam(cmd, "@bookNo", DbType.Int32, IIf(bookNo = 0, DBNull.Value, bookNo))
        setParam(cmd, "@pageNo", DbType.Int32, IIf(pageNo = 0, DBNull.Value, pageNo))
        setParam(cmd, "@lineNo", DbType.Int32, lineNo)
        iSex = 0
        Byte.TryParse(cmbSex.SelectedValue.ToString, iSex)
        setParam(cmd, "@gender", DbType.Byte, iSex)
        setParam(cmd, "@nameKana", DbType.String, txtNameKana.Text.Trim, 80)
        setParam(cmd, "@nameKanji", DbType.String, txtNameKanji.Text.Trim, 80)
        setParam(cmd, "@barthDate", DbType.Int32, DbIntDate(txtBirthday.Text.Trim))
        setParam(cmd, "@addr1", DbType.String, txtAddress1.Text.Trim, 80)
        setParam(cmd, "@addr2", DbType.String, txtAddress2.Text.Trim, 80)
        setParam(cmd, "@attr", DbType.String, mAttr.ToString, 14)
        setParam(cmd, "@dairiName", DbType.String, IIf(String.IsNullOrEmpty(Dname), DBNull.Value, Dname), 80)
        setParam(cmd, "@user", DbType.String, AppGlobal.User.UserID, 20)
        iResult = AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
        cmd.Dispose()
        Return iResult
    End Function

    ''' <summary>
    ''' Shared helper used for every parameter in this class. Size is set only for a positive
    ''' length, so numeric and date types pass none. Each call appends one parameter to the
    ''' command's collection.
    ''' </summary>
    Private Shared Sub setParam(cmd As DbCommand, name As String, type As DbType, value As Object, Optional len As Integer = 0)
        Dim ret As DbParameter = cmd.CreateParameter

        ret.ParameterName = name
        ret.DbType = type
        ret.Value = value
        If len > 0 Then ret.Size = len
        cmd.Parameters.Add(ret)

    End Sub
    ''' <summary>
    ''' Converts date text to an integer by passing it through AppGlobal.Format.ToGG with the
    ''' yyyyMMdd pattern and then Integer.TryParse; a ToGG result of "19800105", for example, yields
    ''' 19800105. Output that does not parse leaves 0, so the Integer? result is never Nothing.
    ''' Callers send DBNull by checking for empty text themselves.
    ''' </summary>
    Private Shared Function DbIntDate(ByVal strDate As String) As Integer?
        Dim sTmp As String
        Dim iTmp As Integer = 0

        sTmp = AppGlobal.Format.ToGG(strDate, "yyyyMMdd")
        Integer.TryParse(sTmp, iTmp)

        Return IIf(iTmp <> 0, iTmp, 0)

    End Function
    Private Function ExistsData(cmd As DbCommand, pAtena As Long, pBook As Integer, pPage As Integer, pLine As Integer) As Boolean
        Dim SQL As String
        Dim reader As DbDataReader = Nothing
        Dim Result As Boolean = False

        'まだ登録されていない台帳に追加するので 個人番号か  もしくは 台帳番号組のどちらかが一致で RecordFound!
        SQL = "SELECT CASE WHEN [個人番号] = @personNo THEN 1 ELSE NULL END AS [Ext個人番号], " & _
                     "CASE WHEN [行番号] = @lineNo THEN 1 ELSE NULL END AS [Ext行番号] " & _
              " FROM [選挙人台帳] " & _
              "WHERE ([個人番号] = @personNo) OR " & _
                    "([投票区コード] = @areaNo AND " & _
                    "(([簿冊番号] IS NULL AND @bookNo = 0) OR [簿冊番号]=@bookNo) AND " & _
                    "(([頁番号] IS NULL AND @pageNo = 0) OR [頁番号]=@pageNo) AND " & _
                     "[行番号]=@lineNo)"


        Try

            cmd.CommandText = SQL
            setParam(cmd, "@personNo", DbType.Int64, pAtena)
            setParam(cmd, "@areaNo", DbType.String, CType(CmbPollCode.SelectedItem, CodeItemString).Code, 14)
            setParam(cmd, "@bookNo", DbType.Int32, pBook)
            setParam(cmd, "@pageNo", DbType.Int32, pPage)
            setParam(cmd, "@lineNo", DbType.Int32, pLine)

            reader = cmd.ExecuteReader
            Result = reader.HasRows
            ' And does not short-circuit, so Read runs even when there are no rows. It then
            ' returns False and no message is shown. A person-number match takes priority over a
            ' line match.
            If Result And reader.Read Then
                If reader.IsDBNull(0) = False Then
                    ShowInformationBox(Me, "個人番号が重複しています。")
                Else
                    If reader.IsDBNull(1) = False Then
                        ShowInformationBox(Me, "台帳番号が重複しています。")
                    End If
                End If

            End If

            Return Result

        Finally
            If reader IsNot Nothing Then reader.Close()
            cmd.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Picks the ledger execution date nearest to today and prefers the earlier date on a tie: with
    ''' dates 3 days before and 3 days after today, the earlier one wins. The value is stored in
    ''' eDate as well as returned; txtBirthday_Leave depends on that. The command is disposed
    ''' afterwards.
    ''' </summary>
    Private Function ExcutionDate(cmd As DbCommand) As Date

        Try
            cmd.CommandText = "SELECT TOP 1 [執行日] FROM [選挙人台帳] ORDER BY ABS(DATEDIFF(day, GETDATE(), [執行日])), [執行日]"
            eDate = GetDate(cmd.ExecuteScalar)
            '※ Private Variable "eDate" に最後に使った執行日がしまってある
            Return eDate

        Finally
            cmd.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Pairs with the InitializeErrorBox call in Form_Load.
    ''' </summary>
    Private Sub Form_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        '削除処理
        DisposeErrorBox()
    End Sub

    ''' <summary>
    ''' Cancelling keeps the form open with the edits intact. After a successful save the flag is
    ''' clear, so closing asks nothing.
    ''' </summary>
    Private Sub Form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        '変更を保存せず終了するかを確認する
        If mFlagEdit = True Then
            If ShowQuestionBox(Me, "変更した内容は保存されていません。↓設定を終了し変更を破棄しますか？", False) = False Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim index As Integer = Integer.MinValue
        Dim strValue As String = ""

        '単票用エラーボックスを使用する
        InitializeErrorBox(Me, AppGlobal.System)

        'システム保存日を、一時保存する
        SaveSystemTime = DateTime.Now

        'マスターを記憶領域に格納する
        stockMasterTable()

        '宛名番号バーコード
        GetBarcodeFormat()

        '個人書体取得
        Dim family As System.Drawing.FontFamily
        ' The personal font is applied only to the name, address and 代理人 boxes, keeping each box's
        ' size and style. A Nothing result leaves the designer fonts in place.
        family = GetFontFamilyForPersonal()
        If (family IsNot Nothing) Then
            txtNameKanji.Font = New System.Drawing.Font(family, txtNameKanji.Font.Size, txtNameKanji.Font.Style)
            txtAddress1.Font = New System.Drawing.Font(family, txtAddress1.Font.Size, txtAddress1.Font.Style)
            txtAddress2.Font = New System.Drawing.Font(family, txtAddress2.Font.Size, txtAddress2.Font.Style)
            txtDName.Font = New System.Drawing.Font(family, txtDName.Font.Size, txtDName.Font.Style)
            txtDAddr.Font = New System.Drawing.Font(family, txtDAddr.Font.Size, txtDAddr.Font.Style)

        End If

        '宛名番号バーコードがある場合は、表示項目を矛盾なく制御する
        If Not (mBarcodeMaster Is Nothing) AndAlso mBarcodeMaster.Rows.Count > 0 Then
            ' A hidden and disabled input stays blank in entry mode, so it passes ValidateInput
            ' and its value is stored as NULL.
            Dim rowBookNumber As DataRow = mBarcodeMaster.Select("[CodeI]=1").FirstOrDefault
            If rowBookNumber Is Nothing OrElse rowBookNumber.IsNull("DataI") Then
                lblBosatu.Visible = False
                txtBosatu.Enabled = False
                txtBosatu.Visible = False
            End If
            Dim rowPageNumber As DataRow = mBarcodeMaster.Select("[CodeI]=2").FirstOrDefault
            If rowPageNumber Is Nothing OrElse rowPageNumber.IsNull("DataI") Then
                lblPage.Visible = False
                txtPage.Enabled = False
                txtPage.Visible = False
            End If
        End If

        '代理の場合、代理用のコントロールを表示する
        If mAttr = 4 Then
            Me.GrpDairi.Visible = True
        Else
            Me.GrpDairi.Visible = False
        End If

        'タイトル生成
        LblAttribute.Text = ""
        Dim strAttr As String = String.Empty
        Select Case mAttr
            Case 2
                strAttr = "船員"
            Case 3
                strAttr = "在宅"
            Case 4
                strAttr = "在宅代理"
            Case 5
                strAttr = "南極"
        End Select

        Me.Text &= "　" & strAttr
        LblAttribute.Text = strAttr

        '※マスターを初めて反映する場合、モードの変更（clear input含）より前にデータソースを変えなくてはならない
        'なぜなら画面を起動してクリアのモード＝空白の時にＩＦが働かず先に進まない
        cmbSex.DataSource = mSexMaster
        cmbSex.DisplayMember = "Text"   '表示欄(Text
        cmbSex.ValueMember = "Code"

        '画面表示(Mode set後)

        If Mode Then
            'モード 入力 Entryのとき
            clearInput()
            txtAtenaNo.Focus()          '個人番号へカーソルセット
        Else
            'モード 検索 Search / Update / Delete のとき
            ShowPerson()
            ShowKanri()
            txtTDay.Focus()

        End If
        mFlagEdit = False

    End Sub
#End Region

#Region " クリア処理 "
    ''' <summary>
    ''' Empties every input, including the computed age and the three date boxes. It leaves mDatRow,
    ''' mKanriRow and Mode alone; callers reset those themselves.
    ''' </summary>
    Private Sub clearInput()

        '個人番号群
        txtAtenaNo.Text = ""
        CmbPollCode.SelectedIndex = -1
        CmbPollCode.Text = ""
        txtBosatu.Text = ""
        txtPage.Text = ""
        txtGyo.Text = ""

        '選挙人属性管理情報
        txtNameKana.Text = ""
        txtNameKanji.Text = ""
        txtBirthday.Text = ""
        txtAge.Text = ""
        cmbSex.SelectedIndex = -1
        txtAddress1.Text = ""
        txtAddress2.Text = ""
        txtTDay.Text = ""

        '代理記載人＆証明書の有効期限
        txtDName.Text = ""
        txtDAddr.Text = ""
        txtDBday.Text = ""
        txtDTel.Text = ""
        txtKday.Text = ""
        txtUdai.Text = ""

    End Sub
#End Region

#Region " 台帳抽出 "
    ''' <summary>
    ''' True unlocks the ledger fields and the search button and disables clear; False does the
    ''' reverse. Besides the Mode setter, the search path calls it with False while Mode stays True.
    ''' That locks the ledger fields but keeps the 登録 caption.
    ''' </summary>
    Private Sub EnablePeople(mode As Boolean)
        btnSearchPeople.Enabled = mode
        btnClear.Enabled = Not mode
        txtAtenaNo.ReadOnly = Not mode
        CmbPollCode.Enabled = mode
        txtBosatu.ReadOnly = Not mode
        txtPage.ReadOnly = Not mode
        txtGyo.ReadOnly = Not mode
        txtNameKana.ReadOnly = Not mode
        txtNameKanji.ReadOnly = Not mode
        txtBirthday.ReadOnly = Not mode
        txtAge.ReadOnly = Not mode
        cmbSex.Enabled = mode
        txtAddress1.ReadOnly = Not mode
        txtAddress2.ReadOnly = Not mode
    End Sub

    ''' <summary>
    ''' Copies mDatRow into the ledger fields. The poll combobox is matched by Code and left
    ''' unselected when no item matches. The age is counted against the day after SaveSystemTime
    ''' when SystemBefore is True; otherwise it is counted against the day after the row's 執行日,
    ''' which is also cached in eDate. A negative age leaves the box unchanged. Sex is selected by
    ''' its value as text.
    ''' </summary>
    Private Sub ShowPerson()
        Dim index As Integer
        Dim age As Integer
        Dim strValue As String
        txtAtenaNo.Text = GetString(mDatRow("個人番号"))
        strValue = GetString(mDatRow("投票区コード"))
        CmbPollCode.SelectedIndex = -1
        For index = 0 To CmbPollCode.Items.Count - 1
            If CType(CmbPollCode.Items(index), CodeItemString).Code.Equals(strValue) Then
                CmbPollCode.SelectedIndex = index
                Exit For
            End If
        Next
        txtBosatu.Text = GetString(mDatRow("簿冊番号"))
        txtPage.Text = GetString(mDatRow("頁番号"))
        txtGyo.Text = GetString(mDatRow("行番号"))

        '選挙人属性管理情報の検索結果を表示する
        txtNameKana.Text = GetString(mDatRow("カナ氏名"))
        txtNameKanji.Text = GetString(mDatRow("漢字氏名"))
        txtBirthday.Text = GetDateIntJP(mDatRow("生年月日"))
        '生年月日が取得できている場合に、年齢を計算する
        If (AppGlobal.System.SystemBefore) Then
            age = GetDateIntAge(mDatRow("生年月日"), SaveSystemTime.AddDays(1))
        Else
            age = GetDateIntAge(mDatRow("生年月日"), GetDate(mDatRow("執行日")).AddDays(1))
            eDate = GetDate(mDatRow("執行日"))
        End If
        If age >= 0 Then
            '読み込んだ生年月日から計算
            txtAge.Text = age.ToString
        End If
        txtAge.ReadOnly = True
        index = GetInteger(mDatRow("性別"))
        cmbSex.SelectedValue = index.ToString
        txtAddress1.Text = GetString(mDatRow("現住所１"))
        txtAddress2.Text = GetString(mDatRow("現住所２"))

    End Sub
    ''' <summary>
    ''' Fills the management-record boxes from mKanriRow, converting the integer dates to display
    ''' text with GetDateIntJP. mKanriRow must be set. In the constructor path it is the same row as
    ''' mDatRow.
    ''' </summary>
    Private Sub ShowKanri()
        txtTDay.Text = GetDateIntJP(mKanriRow("申請年月日"))
        txtDName.Text = GetString(mKanriRow("代理人氏名"))
        txtDAddr.Text = GetString(mKanriRow("代理人住所"))
        txtDBday.Text = GetDateIntJP(mKanriRow("代理人生年月日"))
        txtDTel.Text = GetString(mKanriRow("代理人電話番号"))
        txtKday.Text = GetDateIntJP(mKanriRow("交付年月日"))          '証明書有効期限(交付年月日)
        txtUdai.Text = GetDateIntJP(mKanriRow("有効期限"))           '証明書有効期限(有効期限)
    End Sub
    ''' <summary>
    ''' Sets the unsaved-changes flag that Form_FormClosing checks.
    ''' </summary>
    Private Sub TextInput_TextChanged(sender As Object, e As EventArgs)
        mFlagEdit = True
    End Sub
    ''' <summary>
    ''' Builds a SELECT that aliases the code, name and order columns as Code, Text and Sort, adding
    ''' a WHERE clause only for non-empty wWherePlus; in VB, Nothing and "" compare equal here. It
    ''' fills the combobox with an optional empty first item and then one CodeItemString per row,
    ''' and also hands the table back through wTable2. It returns False without touching the
    ''' combobox when AppGlobal.DB is unavailable. On a query error it reports the error, clears the
    ''' combobox and returns False.
    ''' </summary>
    Private Function GetMasterDataCodeItemString( _
                ByRef bolEmptyItem As Boolean, _
                ByRef strViewName As String, _
                ByRef strCodeField As String, _
                ByRef strNameField As String, _
                ByRef strOrderField As String, _
                ByRef ctrCombobox As ControlBasisCombobox, _
                Optional ByRef wTable2 As DataTable = Nothing, _
                Optional ByVal wWherePlus As String = Nothing) As Boolean
        If AppGlobal.DB Is Nothing OrElse AppGlobal.DB.IsCreated = False Then
            Return False
        End If
        Dim bolOk As Boolean = True
        If (wWherePlus <> Nothing) Then
            If (wWherePlus.Length > 0) Then
                wWherePlus = " WHERE " & wWherePlus
            Else
                wWherePlus = String.Empty
            End If
        Else
            wWherePlus = String.Empty
        End If
        Dim strSql As String = "SELECT " & _
              "[" & strCodeField & "]AS[Code]," & _
              "[" & strNameField & "]AS[Text]" & _
              " ,[" & strOrderField & "]AS[Sort]" & _
              " FROM " & strViewName & " @WHERE" & _
              " ORDER BY [" & strOrderField & "] ASC;"
        strSql = strSql.Replace("@WHERE", wWherePlus)
        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(strSql)
            wTable2 = wTable
            If (bolEmptyItem = True) Then
                ctrCombobox.Items.Add(New CodeItemString())
            End If
            Dim intI As Integer
            For intI = 0 To wTable.Rows.Count - 1
                Dim strI As String = GetString(wTable.Rows.Item(intI).Item("Text"))
                Dim strC As String = GetString(wTable.Rows.Item(intI).Item("Code"))
                ctrCombobox.Items.Add(New CodeItemString(strI, strC))
            Next intI
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
            bolOk = False
        Finally
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
        If (bolOk = False) Then
            ctrCombobox.SelectedIndex = -1
            ctrCombobox.Items.Clear()
        End If
        Return bolOk
    End Function
    ''' <summary>
    ''' Builds the two-row sex table in memory, then loads the other masters through
    ''' GetMasterDataCodeItemString. A throwaway combobox is used for all of them except the poll
    ''' codes, which fill CmbPollCode after a blank first item. The country, voter-attribute and
    ''' relation tables then get a blank top row: a row is appended and each Code and Text pair is
    ''' shifted down one. So [A, B] becomes [A, B, empty], then [A, A, B], then [blank, A, B]. Sort
    ''' is not shifted.
    ''' </summary>
    Private Sub stockMasterTable()
        Dim tBL As Boolean = False

        'マスター用ComboBox(innner)
        Dim cmbMst As ControlBasisCombobox

        '性別
        mSexMaster = New DataTable
        mSexMaster.Columns.Add("Text")
        mSexMaster.Columns.Add("Code")

        mSexMaster.Rows.Add(New Object() {SEX_NAME_M, SEX_CODE_M})
        mSexMaster.Rows.Add(New Object() {SEX_NAME_F, SEX_CODE_F})

        ReDim Mst性別(1)
        Mst性別(0) = New CodeItemInteger(SEX_NAME_M, SEX_CODE_M)
        Mst性別(1) = New CodeItemInteger(SEX_NAME_F, SEX_CODE_F)

        '執行日ID
        cmbMst = New ControlBasisCombobox
        tBL = GetMasterDataCodeItemString(True, "執行日IDマスタ", "CodeI", "DataD", "CodeI", cmbMst, mExeDateIDMaster)

        '筆頭者の為投票区
        Dim wTable2 As DataTable = Nothing
        tBL = GetMasterDataCodeItemString(True, "投票区情報", "投票区コード", "投票区名", "投票区コード", CmbPollCode, mVoteMaster)

        '国籍
        tBL = GetMasterDataCodeItemString(True, "国籍区分マスタ", "c_key", "c_data", "c_key", cmbMst, mCountryMaster, Nothing)

        '国籍マスタに"空白"行を追加し、ソートでコードが"空白"の行を先頭にする
        mCountryMaster.Rows.Add()
        For idx As Integer = mCountryMaster.Rows.Count - 1 To 1 Step -1
            mCountryMaster.Rows(idx).Item("Code") = mCountryMaster.Rows(idx - 1).Item("Code")
            mCountryMaster.Rows(idx).Item("Text") = mCountryMaster.Rows(idx - 1).Item("Text")
        Next
        mCountryMaster.Rows(0).Item("Code") = String.Empty
        mCountryMaster.Rows(0).Item("Text") = String.Empty

        tBL = GetMasterDataCodeItemString(True, "選挙人属性マスタ", "c_key", "c_data", "c_key", cmbMst, mVotorAttrMaster, Nothing)

        mVotorAttrMaster.Rows.Add()
        For idx As Integer = mVotorAttrMaster.Rows.Count - 1 To 1 Step -1
            mVotorAttrMaster.Rows(idx).Item("Code") = mVotorAttrMaster.Rows(idx - 1).Item("Code")
            mVotorAttrMaster.Rows(idx).Item("Text") = mVotorAttrMaster.Rows(idx - 1).Item("Text")
        Next
        mVotorAttrMaster.Rows(0).Item("Code") = String.Empty
        mVotorAttrMaster.Rows(0).Item("Text") = String.Empty

        '続柄コード
        tBL = GetMasterDataCodeItemString(True, "続柄コードマスタ", "c_key", "c_data", "c_key", cmbMst, mTzgaraMaster, Nothing)

        '続柄コードマスタに"空白"行を追加し、ソートでコードが"空白"の行を先頭にする
        mTzgaraMaster.Rows.Add()
        For idx As Integer = mTzgaraMaster.Rows.Count - 1 To 1 Step -1
            mTzgaraMaster.Rows(idx).Item("Code") = mTzgaraMaster.Rows(idx - 1).Item("Code")
            mTzgaraMaster.Rows(idx).Item("Text") = mTzgaraMaster.Rows(idx - 1).Item("Text")
        Next
        mTzgaraMaster.Rows(0).Item("Code") = String.Empty
        mTzgaraMaster.Rows(0).Item("Text") = String.Empty

    End Sub
    ''' <summary>
    ''' Loads every row of the barcode design master into mBarcodeMaster. Setting the local db to
    ''' Nothing only drops the local reference.
    ''' </summary>
    Private Sub GetBarcodeFormat()
        'データベースに接続
        Dim db As Database = AppGlobal.DB

        'バーコードフォーマットデータを取得
        mBarcodeMaster = db.GetDataTable("SELECT * FROM [バーコード設計マスタ]")

        'データベース切断
        db = Nothing
    End Sub
    ''' <summary>
    ''' Returns the first column of a one-row result as Integer. It returns -1 for zero rows,
    ''' several rows or any error, so an empty result and a stored -1 look the same.
    ''' </summary>
    Private Function GetDBScalarInteger(strSql As String) As Integer
        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(strSql)
            If wTable.Rows.Count <> 1 Then
                Throw New System.Exception
            End If
            Return CType(wTable.Rows(0).Item(0), Integer)
        Catch ex As Exception
            Return -1
        Finally
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Uses the same query shape as GetMasterDataCodeItemString, filtered on [ID] equal to
    ''' ctrKeyField quoted by GetSqlStringValue, and fills no combobox. The result comes back only
    ''' through wTable2. False means the query failed or the database was unavailable.
    ''' </summary>
    Private Function GetMasterDataCodeItemString_Senk( _
                ByRef bolEmptyItem As Boolean, _
                ByRef strViewName As String, _
                ByRef strCodeField As String, _
                ByRef strNameField As String, _
                ByRef strOrderField As String, _
                ByRef ctrKeyField As String, _
                Optional ByRef wTable2 As DataTable = Nothing) As Boolean
        If AppGlobal.DB Is Nothing OrElse AppGlobal.DB.IsCreated = False Then
            Return False
        End If
        Dim bolOk As Boolean = True
        Dim strSql As String = "SELECT " & _
              "[" & strCodeField & "]AS[Code]," & _
              "[" & strNameField & "]AS[Text]," & _
              "[" & strOrderField & "]AS[Sort]" & _
              " FROM " & strViewName & _
              " WHERE [ID]= " & GetSqlStringValue(ctrKeyField) & _
              " ORDER BY [" & strOrderField & "] ASC;"
        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(strSql)
            wTable2 = wTable
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
            bolOk = False
        Finally
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
        Return bolOk
    End Function
    ''' <summary>
    ''' Looks up the 続柄コードマスタ rows with c_id 'A1' and c_data '世帯主' and returns the c_key of the one
    ''' with the lowest c_key, then c_skey. It returns an empty string when no row matches or the
    ''' database is unavailable. When GetDatabaseRecord throws, it returns an empty string after
    ''' showing an error box.
    ''' </summary>
    Private Function GetHouseHolderCode() As String
        Dim pTable As String
        Dim pWhere As String
        Dim pOrder As String
        Dim stReturnCode As String
        Dim prmRetRecord As DataRow

        pTable = "続柄コードマスタ"

        pWhere = "c_id='A1' AND c_data='世帯主'"

        pOrder = "c_key ASC, c_skey ASC"

        prmRetRecord = Nothing

        stReturnCode = ""

        Try
            If GetDatabaseRecord(pTable, pWhere, pOrder, prmRetRecord) >= 1 Then
                stReturnCode = prmRetRecord.Item("c_key")
            End If
        Catch ex As Exception
            Dim strMsg As String = "世帯主コードの取得に失敗しました。"
            ShowErrorBox(AppGlobal.User, strMsg & vbNewLine & ex.Message)
        End Try

        Return stReturnCode

    End Function
    ''' <summary>
    ''' Substitutes the table, filter and order text into the [1], [2] and [3] placeholders, leaving
    ''' out WHERE or ORDER BY when that text is empty. For example, table T with an empty filter and
    ''' order c_key gives SELECT * FROM T followed by ORDER BY c_key on the next line. Returns -2
    ''' when the database is unavailable, otherwise the row count. pRecord receives the first row
    ''' only when one exists. Errors are rethrown wrapped with the table, filter and order text.
    ''' </summary>
    Private Function GetDatabaseRecord(ByRef psTable As String, ByRef psWhere As String, ByRef psOrder As String, ByRef pRecord As DataRow) As Integer

        If AppGlobal.DB Is Nothing OrElse AppGlobal.DB.IsCreated = False Then
            Return -2
        End If
        Dim strSql As String
        Dim strTemplateTable As String
        Dim strTemplateWhere As String
        Dim strTemplateOrder As String
        strSql = String.Empty
        strTemplateTable = "SELECT * FROM [1] " + vbNewLine
        strTemplateWhere = "WHERE [2] " + vbNewLine
        strTemplateOrder = "ORDER BY [3] " + vbNewLine
        Dim iCount As Integer = -1
        Try
            strSql = strTemplateTable.Replace("[1]", psTable)
            If Not String.IsNullOrEmpty(psWhere) Then
                strSql = strSql & strTemplateWhere.Replace("[2]", psWhere)
            End If
            If Not String.IsNullOrEmpty(psOrder) Then
                strSql = strSql & strTemplateOrder.Replace("[3]", psOrder)
            End If
            Dim tblRes As DataTable = AppGlobal.DB.GetDataTable(strSql)
            iCount = tblRes.Rows.Count
            If (iCount > 0) Then
                pRecord = tblRes.Rows(0)
            End If
            Return iCount
        Catch ex As Exception
            Throw New System.Exception("GetDatabaseRecord , " & _
                              "TABLE:" & Trim(psTable) & " , " & _
                              "WHERE:" & Trim(psWhere) & " , " & _
                              "ORDER:" & Trim(psOrder) & "", ex)
        End Try
    End Function
    ''' <summary>
    ''' Clears the combobox and fills it with name and code pairs, skipping rows whose trimmed code
    ''' is empty. The field and table names are inserted into the SQL text as given.
    ''' </summary>
    Private Function setMastorDataComboboxCodeString(ByRef cmbCombo As ControlBasisCombobox, _
                                                        ByRef strFieldCode As String, _
                                                        ByVal strFieldText As String, _
                                                        ByRef strTable As String, _
                                                        ByRef strFieldOrder As String) As Boolean
        cmbCombo.Items.Clear()
        Dim bolOk As Boolean = True

        Dim strSql As String = "SELECT " & strFieldCode & "AS[コード]," & strFieldText & "AS[名称] FROM " & strTable & " ORDER BY " & strFieldOrder & " ASC;"

        Dim parmTable As DataTable = Nothing
        Try
            parmTable = AppGlobal.DB.GetDataTable(strSql)
            For intI As Integer = 0 To parmTable.Rows.Count - 1
                Dim strC As String
                Dim strN As String
                strC = GetString(parmTable.Rows.Item(intI).Item("コード")).Trim
                If (strC.Length > 0) Then
                    strN = GetString(parmTable.Rows.Item(intI).Item("名称")).Trim
                    cmbCombo.Items.Add(New CodeItemString(strN, strC))
                End If
            Next
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
            bolOk = False
        Finally
            If parmTable IsNot Nothing Then
                parmTable.Dispose()
                parmTable = Nothing
            End If
        End Try
        Return bolOk
    End Function
#End Region

    ''' <summary>
    ''' Recomputes the age when focus leaves the birthday box. The base date is the day after
    ''' SaveSystemTime when SystemBefore is True. Otherwise it is the day after the loaded row's
    ''' 執行日, or the day after the cached eDate when no row is loaded. If eDate is still MinValue, it
    ''' opens a connection and calls ExcutionDate only to fill eDate. A negative age leaves the box
    ''' unchanged.
    ''' </summary>
    Private Sub txtBirthday_Leave(sender As Object, e As EventArgs) Handles txtBirthday.Leave
        Dim iAge As Integer
        Dim oBdate As Object
        oBdate = AppGlobal.Format.ToGG(AppGlobal.Format.ActionDateControlLostFocus(txtBirthday.Text.Trim), "yyyyMMdd")
        If AppGlobal.System.SystemBefore Then
            iAge = GetDateIntAge(oBdate, SaveSystemTime.AddDays(1))
        Else
            If mDatRow IsNot Nothing Then
                iAge = GetDateIntAge(oBdate, GetDate(mDatRow("執行日")).AddDays(1))
            Else
                If eDate = New Date Then
                    Dim db As Database = AppGlobal.DB
                    Dim cmd As DbCommand

                    Try
                        db.OpenConnection(False)
                        cmd = db.GetDataCommand()(0)
                        ExcutionDate(cmd)
                    Finally
                        db.CloseConnection(False)
                    End Try
                    db = Nothing
                End If
                iAge = GetDateIntAge(oBdate, eDate.AddDays(1))
            End If
        End If
        If iAge >= 0 Then
            txtAge.Text = iAge.ToString
        End If

    End Sub

    ''' <summary>
    ''' Sets the expiry to the date in txtKday plus the entered number of years, minus one day; for
    ''' example, 2020-04-01 with 3 gives 2023-03-31. A year count that is not an integer, or a
    ''' txtKday value that GetDate turns into New Date, leaves txtUdai unchanged.
    ''' </summary>
    Private Sub BtnLimit_Click(sender As Object, e As EventArgs) Handles BtnLimit.Click
        Dim Kday As Date
        Dim limit As Integer

        Kday = GetDate(txtKday.Text.Trim)
        If Integer.TryParse(txtLimit.Text.Trim, limit) = False Then Return
        If Not Kday = New Date Then
            txtUdai.Text = AppGlobal.Format.ToJP(Kday.AddYears(limit).AddDays(-1))
        End If

    End Sub

    ''' <summary>
    ''' Requires a loaded ledger row. After DeleteData succeeds, it clears both rows and the inputs
    ''' and returns to entry mode. The form is re-enabled whether or not the deletion worked.
    ''' </summary>
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click

        If mDatRow Is Nothing Then
            ShowInformationBox(Me, "既存データを削除するときは、検索結果から選択してください。")
            Return
        End If

        If ShowQuestionBox(Me, "現在表示している選挙人属性管理情報を削除しますか?", False) = False Then
            Exit Sub
        End If

        Me.Enabled = False           'この下の処理が完了するまでフォームを使用禁止にする
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor

        '削除実行
        If DeleteData() Then
            ShowInformationBox(Me, "データを削除しました")
            mDatRow = Nothing
            mKanriRow = Nothing
            clearInput()
            Mode = True
        End If

        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False
        Me.Enabled = True           'フォームを使用可能に戻す

    End Sub

    ''' <summary>
    ''' Logical delete: marks the active management record with header '99' and resets the ledger
    ''' row's 選挙人属性 to '1', using the same key as UpdatePerson. Each statement must change exactly
    ''' one row or the whole transaction is rolled back, so a record already marked '99' fails the
    ''' first check. 個人番号 is read from mDatRow as Long.
    ''' </summary>
    Private Function DeleteData() As Boolean
        Dim db As Database = AppGlobal.DB
        Dim tran As DbTransaction = Nothing
        Dim cmd As DbCommand
        Dim iResult As Integer
        Dim SQL As String

        Try

            db.OpenConnection(False)

            'トランザクションを開始する
            tran = db.GetDataTransaction(IsolationLevel.Serializable)(0)

            Dim strKanriCode As String = Nothing
            If mKanriRow Is Nothing Then
                Dim cmd3 As DbCommand = db.GetDataCommand()(0)
                cmd3.Transaction = tran
                SearchKanri(cmd3, mDatRow.Field(Of Long)("個人番号"))
                If mKanriRow Is Nothing Then
                    ShowInformationBox(Me, "該当する選挙人属性管理情報がありません。")
                    Return False
                End If
            End If

            strKanriCode = mKanriRow.Field(Of String)("管理コード")

            cmd = db.GetDataCommand()(0)
            cmd.Transaction = tran
            SQL = "UPDATE [選挙人属性管理情報] " & _
                  "SET [ヘッダー] = '99', [UpdateTime] = GETDATE(), [UpdateUser] = @user " & _
                  "WHERE [ヘッダー] = '00' AND [個人番号] = @personNo AND [管理コード] = @code"
            cmd.CommandText = SQL
            setParam(cmd, "@user", DbType.String, AppGlobal.User.UserID, 20)
            setParam(cmd, "@personNo", DbType.Int64, mDatRow.Field(Of Long)("個人番号"))
            setParam(cmd, "@code", DbType.AnsiString, strKanriCode, 15)
            iResult = AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
            cmd.Dispose()

            If iResult <> 1 Then
                tran.Rollback()
                ShowInformationBox(Me, "選挙人属性管理情報の削除に失敗しました。")
                Return False
            End If

            '選挙人台帳に存在する場合の選挙人台帳の処理
            cmd = db.GetDataCommand()(0)
            cmd.Transaction = tran
            SQL = "UPDATE [選挙人台帳] " & _
                  "SET [選挙人属性] = '1' " & _
                  "WHERE [個人番号] = @personNo AND [名簿区分] = @meibo AND [執行日] = @elDate"
            cmd.CommandText = SQL
            setParam(cmd, "@personNo", DbType.Int64, mDatRow.Field(Of Long)("個人番号"))
            setParam(cmd, "@meibo", DbType.String, mDatRow.Field(Of String)("名簿区分"), 14)
            setParam(cmd, "@elDate", DbType.DateTime, mDatRow.Field(Of Date)("執行日"))
            iResult = AppGlobal.DB.ExecuteCommandSql(cmd, String.Empty)
            cmd.Dispose()

            If iResult <> 1 Then
                tran.Rollback()
                ShowInformationBox(Me, "選挙人台帳の更新に失敗しました。")
                Return False
            End If

            tran.Commit()

            Return True

        Catch ex As Exception
            If tran IsNot Nothing Then tran.Rollback()
            ShowErrorBox(AppGlobal.User, "選挙人属性管理情報を削除する際にエラーが発生しました。", ex)
            Return False
        Finally
            If tran IsNot Nothing Then tran.Dispose()
            db.CloseConnection(False)
        End Try

    End Function

    ''' <summary>
    ''' Works only in entry mode and returns silently for a blank or non-numeric number. It clears
    ''' both rows, loads the ledger row and locks the ledger fields. If an active management record
    ''' exists, it is shown and the form switches to change mode. Otherwise the form stays in entry
    ''' mode with mDatRow set, so saving takes InsertData's update branch and adds a new record for
    ''' this person. Finally closes the connection even when no person is found.
    ''' </summary>
    Private Sub btnSearchPeople_Click(sender As Object, e As EventArgs) Handles btnSearchPeople.Click
        Dim db As Database = AppGlobal.DB
        Dim cmd As DbCommand
        Dim iAtenaNo As Long

        If Mode Then
            If String.IsNullOrEmpty(txtAtenaNo.Text.Trim) Then Return
            If Long.TryParse(txtAtenaNo.Text.Trim, iAtenaNo) = False Then
                Return
            End If

            mDatRow = Nothing
            mKanriRow = Nothing

            Try
                db.OpenConnection(False)

                '選挙人台帳のデータの取得
                cmd = db.GetDataCommand()(0)
                SearchPerson(cmd, iAtenaNo)
                If mDatRow Is Nothing Then
                    ShowInformationBox(Me, "該当する選挙人データがありません。")
                    Return
                Else
                    ShowPerson()            '画面表示
                End If

                EnablePeople(False)

                '選挙人属性管理情報の検索
                cmd = db.GetDataCommand()(0)
                SearchKanri(cmd, iAtenaNo)
                If mKanriRow IsNot Nothing Then
                    ShowKanri()            '画面表示
                    Mode = False               'ヘッダーセクションをロック
                End If

            Finally
                db.CloseConnection(False)
            End Try
            db = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Loads the ledger rows for the number and passes them through SearchVoterRefineWard with
    ''' mConstituencyMaster. It then keeps the first row left in the table. When the table is empty,
    ''' mDatRow keeps its previous value, so callers reset it first.
    ''' </summary>
    Private Sub SearchPerson(cmd As DbCommand, pNo As Long)
        cmd.CommandText = "SELECT * FROM [選挙人台帳] WHERE [個人番号]=@personNo"
        setParam(cmd, "@personNo", DbType.Int64, pNo)
        '政令区変更修正
        Dim rets As DataTable = AppGlobal.DB.GetDataTable(cmd)
        SearchVoterRefineWard(mConstituencyMaster, rets)
        If rets.Rows.Count < 1 Then Return
        mDatRow = rets.Rows(0)
        cmd.Dispose()
    End Sub
    ''' <summary>
    ''' Loads only active records (header '00') for the number and keeps the first one. With no
    ''' match, mKanriRow is left as it was, so callers test it for Nothing afterwards.
    ''' </summary>
    Private Sub SearchKanri(cmd As DbCommand, pNo As Long)
        Dim ret As DataTable

        cmd.CommandText = "SELECT * FROM [選挙人属性管理情報] WHERE [ヘッダー]='00' AND [個人番号]=@personNo"
        setParam(cmd, "@personNo", DbType.Int64, pNo)
        ret = AppGlobal.DB.GetDataTable(cmd)

        If ret.Rows.Count < 1 Then Return
        mKanriRow = ret.Rows(0)
        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Resets the form to empty entry mode. Setting Mode last unlocks the ledger fields and the
    ''' search button and restores the 登録 caption.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        mDatRow = Nothing
        mKanriRow = Nothing
        clearInput()
        Mode = True
    End Sub
End Class
