' Registers a person who is not a resident, as its confirmation prompt says, by inserting one row
' into 選挙人台帳 and a matching row into 署名簿情報 under the fixed markers district 999, book 9999 and
' page Integer.MinValue. Load disables the form, and Shown runs initialize, which clears and lays
' out the controls, reads the current date and fills both combo boxes before the constructor's
' values are shown. BtnUpdate_Click validates the input, builds both INSERTs through getSqlArray
' and runs them in one transaction through canSqlCommand. On success the Result fields carry the
' new keys back to the caller. mIsEdit is set by the change handlers and reset after clearing,
' loading or saving, and it decides whether clearing or closing asks for confirmation.
Option Compare Text
Option Explicit On
Option Infer Off
Option Strict On
Imports System.Windows.Forms

Imports System.Data
Imports System.Data.Common
Imports Mirenia.iClass


''' <summary>
''' The Result fields stay Nothing unless a registration succeeds, so a caller can read them after
''' the form closes to find the inserted row. For example, ResultPage then holds "-2147483648".
''' </summary>
Public Class 署名簿_補正登録
    Inherits FormBasisAcceptBase


    ''' <summary>
    ''' 望む戻り値１ 物理削除に反映・・・投票区コード
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultTok As String
    ''' <summary>
    ''' 望む戻り値２ 物理削除に反映・・・簿冊
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultBook As String
    ''' <summary>
    ''' 望む戻り値３ 物理削除に反映・・・頁
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultPage As String
    ''' <summary>
    ''' 望む戻り値４ 物理削除に反映・・・行番号
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultLine As String
    ''' <summary>
    ''' 望む戻り値５ 物理削除に反映・・・個人番号
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultPersonal As String

    ''' <summary>
    ''' 初期表示カナ氏名
    ''' </summary>
    ''' <remarks></remarks>
    Private mKanaName As String
    ''' <summary>
    ''' 初期表示生年月日
    ''' </summary>
    ''' <remarks></remarks>
    Private mBirthDay As String

    ''' <summary>
    ''' [個人番号]
    ''' </summary>
    ''' <remarks></remarks>
    Private mPersonalNum As Integer
    ''' <summary>
    ''' [執行日]
    ''' </summary>
    ''' <remarks></remarks>
    Private mExecuteDay As DateTime
    ''' <summary>
    ''' [投票区コード]
    ''' </summary>
    ''' <remarks></remarks>
    Private mTokNum As String = "999"
    ''' <summary>
    ''' [行番号]
    ''' </summary>
    ''' <remarks></remarks>
    Private mLineNum As Integer

    ''' <summary>
    ''' 編集中の判定フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private mIsEdit As Boolean

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef wKanaName As String, ByRef wBirthDay As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' Trim is called on both arguments, so neither may be Nothing. The values are only kept
        ' here and are written to the text boxes in Form_Shown.
        mKanaName = wKanaName.Trim
        mBirthDay = wBirthDay.Trim

    End Sub

    'メニュー初期表示
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'DESCRIPTION:画面描画中は操作不可
        Dim dt As DataTable = Nothing

        'メッセージBOX初期化
        Call InitializeErrorBox(Me, AppGlobal.System)

        ' The form stays disabled with a wait cursor until Form_Shown has run the database reads
        ' in initialize, so no input can arrive while the controls are still empty.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub

    '描画が終わった時始発
    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' initialize runs clearControls, which empties TxtKanaName and TxtBirthDay, so the initial
        ' values have to be assigned after it. Assigning them fires their TextChanged handlers, so
        ' mIsEdit becomes True whenever either value is not empty.
        Call initialize()

        '初期表示値を設定
        Me.TxtKanaName.Text = mKanaName
        Me.TxtBirthDay.Text = mBirthDay

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default

        ' Enabling is the last step, so the operator gets control only after the combo boxes are
        ' filled and the initial values are in place.
        Me.Enabled = True
    End Sub

    Private Sub Form_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Enterの動作をTab（Shift + EnterはShift + Tab）にする
        If e.KeyCode = Keys.Enter AndAlso Not e.Control Then
            ' This moves forward, or backward when Shift is held, through tab-stop controls
            ' including nested ones, and wraps at the end. Ctrl+Enter is left alone.
            SelectNextControl(ActiveControl, Not e.Shift, True, True, True)
        End If
    End Sub

#Region "コントロール変更によるValueChange"

    ''' <summary>
    ''' Repositions the panels and fields into the single layout this form uses and empties every
    ''' input. Both combo boxes are emptied too, so each caller must refill CmbSex and CmbCheck
    ''' afterwards, as initialize and BtnClear_Click do.
    ''' </summary>
    Private Sub clearControls()


        '項目編集
        '名簿抄本の人のみ対象
        '簿冊番号・頁・行などは編集不可


        'DESCRIPTION：画面サイズ変更
        Me.PnlElectorInfo.Size = New Size(560, 220)

        'DESCRIPTION：配置場所、移動
        Me.Label6.Location = New Point(339, 14)
        Me.LblSex.Location = New Point(16, 16)
        Me.CmbSex.Location = New Point(134, 14)
        Me.Label3.Location = New Point(107, 16)
        Me.LblKanaName.Location = New Point(16, 50)
        Me.TxtKanaName.Location = New Point(134, 48)
        Me.Label4.Location = New Point(107, 50)
        Me.LblKanji.Location = New Point(16, 84)
        Me.TxtKanji.Location = New Point(134, 81)
        Me.Label5.Location = New Point(107, 84)
        Me.LblBirthDay.Location = New Point(16, 116)
        Me.TxtBirthDay.Location = New Point(134, 114)
        Me.LblAddressOne.Location = New Point(16, 149)
        Me.TxtAddressOne.Location = New Point(134, 147)
        Me.LblAddressTwo.Location = New Point(16, 182)
        Me.TxtAddressTwo.Location = New Point(134, 181)

        'DESCRIPTION：署名情報移動
        Me.PnlSignBook.Location = New Point(13, 250)
        Me.PnlSignBook.Size = New Size(560, 75)
        Me.LblCheck.Location = New Point(16, 11)
        Me.CmbCheck.Location = New Point(134, 8)

        'selectしてた値を廃棄
        Me.TxtBook.Text = String.Empty
        Me.TxtPage.Text = String.Empty
        Me.TxtLine.Text = String.Empty
        Me.CmbSex.Items.Clear()
        Me.TxtKanaName.Text = String.Empty
        Me.TxtKanji.Text = String.Empty
        Me.TxtBirthDay.Text = String.Empty
        Me.TxtAddressOne.Text = String.Empty
        Me.TxtAddressTwo.Text = String.Empty
        Me.CmbCheck.Items.Clear()
        Me.TxtSignDay.Text = String.Empty

        ' Clearing the text fires every TextChanged handler, which sets mIsEdit, so the flag is
        ' reset only after all the fields have been emptied.
        mIsEdit = False

    End Sub

#End Region

    ''' <summary>
    ''' Clears the controls first so that refilling CmbSex does not add duplicate items. It also
    ''' reads NowDateTime, which getNearDate later uses as the reference day.
    ''' </summary>
    Private Sub initialize()

        'コントロールクリア
        Call Me.clearControls()

        '背景画像を読み込み
        Call Me.InitializeImage("署名簿BG")

        'DESCRIPTION:現在日取得
        Call Me.getNowDateTime()

        '性別コンボボックス設定
        Me.CmbSex.Items.Add(New CodeItemString("‐", "0"))
        Me.CmbSex.Items.Add(New CodeItemString("男", "1"))
        Me.CmbSex.Items.Add(New CodeItemString("女", "2"))
        ' Index 0 is the "‐" item with code "0". This keeps SelectedItem from being Nothing when
        ' getSqlArray casts it.
        Me.CmbSex.SelectedIndex = 0

        '照合
        Me.getMasterCheck()

        ' Setting SelectedIndex on CmbSex and CmbCheck fires their change handlers, so the flag
        ' has to be reset once more here.
        mIsEdit = False
    End Sub

    '補正更新ボタンをクリックしたときに発生します。
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        Dim ret As Boolean
        ret = True
        ' Missing fields are prepended in reverse check order, so errMsg ends up as
        ' "漢字氏名・カナ氏名・状態事由" when all three are missing. Because each check calls Focus, focus ends
        ' on the last field checked that is empty.
        Dim errMsg As String = String.Empty

        '入力チェック
        '必須チェック・・・
        If Me.CmbCheck.SelectedIndex = -1 Then
            errMsg = "状態事由" & errMsg
            Me.CmbCheck.Focus()
        End If

        If Me.TxtKanaName.Text.Trim.Equals("") Then
            errMsg = "カナ氏名・" & errMsg
            Me.TxtKanaName.Focus()
        End If

        If Me.TxtKanji.Text.Trim.Equals("") Then
            errMsg = "漢字氏名・" & errMsg
            Me.TxtKanji.Focus()
        End If

        If errMsg.Length > 0 Then '1つでも未入力項目(errMsg）があった場合は、エラーメッセージを表示
            ' A trailing "・" remains only when CmbCheck has a selection. For example, with both
            ' names empty the text is "漢字氏名・カナ氏名・" and becomes "漢字氏名・カナ氏名".
            Dim lastStrInstead As Char = errMsg(errMsg.Length - 1)
            If lastStrInstead.Equals("・"c) Then
                errMsg = errMsg.Substring(0, errMsg.Length - 1)
            End If 'errMsg最後の・を除去
            Msg.Show(Me, MessageID.ACCEPTINF項目未入力, errMsg)
            Exit Sub
        End If

        If Me.TxtBirthDay.Text.Length() > 0 Then
            ' An empty birth date is allowed and is stored later as Integer.MinValue. A non-empty
            ' value must parse, because getSqlArray ignores the parse result.
            If Not Format.TryParseDate(Me.TxtBirthDay.Text, DateTime.MinValue) Then
                Me.ShowInformationBox(Me, "生年月日を正しく入力してください。")
                Me.TxtBirthDay.Focus()
                Exit Sub
            End If
        End If

        If Me.TxtSignDay.Text.Trim.Length > 0 Then
            ' The signing date is checked with IsDate, because getSqlArray converts it with CDate,
            ' which would throw on text that is not a date.
            If Not IsDate(Me.TxtSignDay.Text) Then
                Me.ShowInformationBox(Me, "署名簿記入日を正しく入力してください。")
                Me.TxtSignDay.Focus()
                Exit Sub
            End If
        End If

        If Not iClass.Check半角(Me.TxtKanaName.Text) Then
            Me.ShowInformationBox(Me, "「カナ氏名」欄は半角文字を入力して下さい。")
            Me.TxtKanaName.Focus()
            Exit Sub
        End If

        ' Nothing is written to the database unless the operator confirms this question.
        ret = Me.ShowQuestionBox(Me, "住民でない者の登録を行います。↓宜しいですか？", True)
        If ret = False Then
            Exit Sub
        End If

        Dim mSqlArray As New ArrayList
        mSqlArray = Me.getSqlArray()

        ' An empty list means the execution day could not be read, and the handler then returns
        ' without a message.
        If mSqlArray.Count > 0 Then
            'SQL実行
            ret = Me.canSqlCommand(mSqlArray)
        ElseIf mSqlArray.Count.Equals(0) Then
            Exit Sub '追加用SQLがなかった
        End If

        '成功終了メッセージ
        If ret = True Then Call Me.ShowInformationBox(Me, "登録が完了しました。")
        ' The Result fields and mIsEdit change only after a successful commit. After a failure the
        ' form keeps its input and still counts as edited.
        If ret = False Then Exit Sub

        '望む返り値１
        Me.ResultTok = Me.mTokNum
        '望む返り値２
        Me.ResultBook = "9999"
        '望む返り値３
        Me.ResultPage = CStr(Integer.MinValue)
        '望む返り値４
        Me.ResultLine = CStr(Me.mLineNum)
        '望む返り値５
        Me.ResultPersonal = CStr(Me.mPersonalNum)

        ' Resetting the flag here lets the form close after a save without the discard prompt.
        mIsEdit = False

    End Sub

    '補正クリアボタンをクリックしたときに発生します。
    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClear.Click

        ' The prompt appears only when something has changed since the last clear, load or save.
        If mIsEdit Then
            If Not Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面をクリアしますか？", False) Then
                Exit Sub
            End If
        End If

        'コントロールクリア
        Call Me.clearControls()

        '性別コンボボックス設定
        Me.CmbSex.Items.Add(New CodeItemString("‐", "0"))
        Me.CmbSex.Items.Add(New CodeItemString("男", "1"))
        Me.CmbSex.Items.Add(New CodeItemString("女", "2"))
        Me.CmbSex.SelectedIndex = 0

        '照合
        Me.getMasterCheck()

        ' Refilling the combo boxes set the flag, so it is reset last.
        mIsEdit = False
    End Sub

    Private Sub Form_FormClosing(ByVal sender As Object, _
   ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Setting e.Cancel keeps the form open when the operator declines to discard the edits.
        If mIsEdit Then
            If Not Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False) Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' 署名情報記入日contorolLostFocus
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtSignDay_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSignDay.LostFocus
        '入力が月日(MMdd)なら近い年月日に補正
        If Me.TxtSignDay.Text.Length > 0 Then
            ' A month and day typed as MMdd is turned into the nearest full date by getNearDate,
            ' and any other text passes through unchanged before Format.ActionDateControlLostFocus
            ' handles it.
            Me.TxtSignDay.Text = Format.ActionDateControlLostFocus(Me.getNearDate(Me.TxtSignDay.Text))
        End If
    End Sub

#Region "編集中の判定"

    ''' <summary>
    ''' Every input has a handler like this one, and changes made by code also set the flag. This is
    ''' why each method that fills or clears controls resets the flag at its end.
    ''' </summary>
    Private Sub TxtBook_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBook.TextChanged
        mIsEdit = True
    End Sub
    Private Sub TxtPage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPage.TextChanged
        mIsEdit = True
    End Sub
    Private Sub TxtLine_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtLine.TextChanged
        mIsEdit = True
    End Sub
    Private Sub CmbSex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbSex.SelectedIndexChanged
        mIsEdit = True
    End Sub
    Private Sub TxtKanaName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtKanaName.TextChanged
        mIsEdit = True
    End Sub
    Private Sub TxtKanji_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtKanji.TextChanged
        mIsEdit = True
    End Sub
    Private Sub TxtBirthDay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBirthDay.TextChanged
        mIsEdit = True
    End Sub
    Private Sub TxtAddressOne_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtAddressOne.TextChanged
        mIsEdit = True
    End Sub
    Private Sub TxtAddressTwo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtAddressTwo.TextChanged
        mIsEdit = True
    End Sub
    Private Sub CmbCheck_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbCheck.SelectedIndexChanged
        mIsEdit = True
    End Sub
    Private Sub TxtSignDay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSignDay.TextChanged
        mIsEdit = True
    End Sub

#End Region

#Region "データ取得"

    ''' <summary>
    ''' Returns Nothing when DB is missing, when DB is not created, or when the query throws. In the
    ''' last case the error box shows ErrorMessage and the SQL. Every caller checks for Nothing
    ''' before reading rows.
    ''' </summary>
    Private Function getTableData(ByRef wSqlStr As String, ByRef ErrorMessage As String) As DataTable

        Dim dt As DataTable = Nothing

        If DB Is Nothing Then Return dt
        If Not DB.IsCreated Then Return dt

        Try

            dt = DB.GetDataTable(wSqlStr)

        Catch ex As Exception
            ShowErrorBox(User, ErrorMessage, ex, wSqlStr)
            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' 現在日時の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getNowDateTime()

        If DB Is Nothing Then Exit Sub

        Dim errDialog As MessageDialogErrorException = Nothing
        ' The local clock is the fallback. On SqlServer it is replaced by the server's time, and
        ' SaveSystemTime is sampled again at the moment the server answered.
        SaveSystemTime = DateTime.Now
        NowDateTime = SaveSystemTime

        Dim sqlStr As String = String.Empty
        Dim dt As DataTable = Nothing

        If DB.Kind = DatabaseKind.SqlServer Then
            sqlStr = "SELECT TOP 1 " & DB.GetServerNowSql() & " AS [現在日時] FROM TORMEDEX;"
            Try
                ' Errors in this query are caught in this method, so NowDateTime then keeps the
                ' local time and the form continues loading.
                dt = DB.GetDataTable(sqlStr)
                If dt.Rows.Count > 0 Then
                    Me.NowDateTime = Me.GetDate(dt.Rows(0)("現在日時"))
                    SaveSystemTime = DateTime.Now
                End If
                sqlStr = String.Empty
            Catch ex As MessageDialogErrorException
                errDialog = ex
            Catch ex As Exception
                errDialog = New ExceptionDbSelect(ex.Message, ex)
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' 執行日の取得
    ''' </summary>
    ''' <remarks>[選挙情報]</remarks>
    Private Function getExecuteDay() As Boolean

        Dim ret As Boolean
        Dim sqlStr As String = "SELECT TOP 1 執行日 FROM 選挙情報"
        Dim dt As DataTable = Nothing

        ret = False
        ' Only the first row of 選挙情報 is read. When the table is empty or the read fails, this
        ' returns False, and getSqlArray then produces no statements.
        dt = Me.getTableData(sqlStr, "執行日取得中にエラーが発生しました。")
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Me.mExecuteDay = Me.GetDate(dt.Rows(0)("執行日"))
            ret = True
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 個人番号と行番号の採番
    ''' </summary>
    ''' <remarks>[選挙人台帳]</remarks>
    Private Function getPersonalNum(ByVal sTok As String) As Boolean

        Dim ret As Boolean
        Dim sqlStr As String = "SELECT MAX(個人番号) + 1 AS [個人番号生成] FROM 選挙人台帳"
        Dim dt As DataTable = Nothing

        ret = False
        ' The new person number is one more than the largest 個人番号 in 選挙人台帳. For example, if the
        ' largest is 1200, the new row gets 1201.
        dt = Me.getTableData(sqlStr, "個人番号取得中にエラーが発生しました。")
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Me.mPersonalNum = Me.GetInteger(dt.Rows(0)("個人番号生成"))
            ret = True
        End If
        dt = Nothing

        Me.mLineNum = My.Forms.署名簿_Basis.GetSignInfoAll(CInt(AppGlobal.System.SystemData).ToString(), mExecuteDay) + 1

        Return True

    End Function

    ''' <summary>
    ''' 登録済データの有無
    ''' </summary>
    ''' <remarks>[選挙人台帳][署名簿情報]</remarks>
    Private Function isUseData() As Boolean

        Dim ret As Boolean
        Dim sqlStr As String = "SELECT 投票区コード,"

        ' Book and page columns are added to the select list only when AcceptTextBook or
        ' AcceptTextPage is set, but the WHERE clause always filters on the same markers that
        ' getSqlArray writes and on the current mLineNum.
        If AppGlobal.System.AcceptTextBook <> Nothing Then
            sqlStr &= "選挙人台帳.簿冊番号,"
        End If
        If AppGlobal.System.AcceptTextPage <> Nothing Then
            sqlStr &= "選挙人台帳.頁番号,"
        End If
        sqlStr &= "選挙人台帳.行番号,"
        sqlStr &= "署名簿情報.簿冊番号 AS[署名簿冊],署名簿情報.頁番号 AS[署名頁],署名簿情報.行番号 AS[署名行]"
        sqlStr &= " FROM 選挙人台帳 LEFT JOIN 署名簿情報 ON 署名簿情報.個人番号 = 選挙人台帳.個人番号"
        sqlStr &= " WHERE (投票区コード = '999'"
        sqlStr &= " AND 選挙人台帳.簿冊番号 = '9999'"
        sqlStr &= " AND 選挙人台帳.頁番号 = " & Integer.MinValue & ""
        sqlStr &= " AND 署名簿情報.行番号 = " & mLineNum & ")"

        Dim dt As DataTable = Nothing
        ret = False
        dt = Me.getTableData(sqlStr, "台帳情報取得中にエラーが発生しました。")
        ' True means a row already exists with the marker keys and the current line number.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            ret = True
        End If

        Return ret

    End Function

#End Region

#Region "SQL作成"

    ''' <summary>
    ''' 登録用SQLの作成
    ''' </summary>
    ''' <remarks>[選挙人台帳][署名簿情報]</remarks>
    Private Function getSqlArray() As ArrayList

        Dim cnt As Integer
        Dim sqlArray As New ArrayList
        cnt = 0

        ' Both lookups must run before any SQL text is built, because mExecuteDay, mPersonalNum
        ' and mLineNum go into both statements.
        If Not getExecuteDay() Then Return sqlArray
        If Not getPersonalNum(mTokNum) Then Return sqlArray

        '選挙人台帳
        Dim sqlStr As String = "INSERT INTO 選挙人台帳([個人番号],[名簿区分],[執行日],[投票区コード]"
        sqlStr &= ",[簿冊番号]"
        sqlStr &= ",[頁番号]"
        sqlStr &= ",[行番号]"
        sqlStr &= ",[性別]"
        sqlStr &= ",[カナ氏名]"
        sqlStr &= ",[漢字氏名]"
        sqlStr &= ",[生年月日]"
        sqlStr &= ",[現住所１]"
        sqlStr &= ",[現住所２]"
        sqlStr &= ",[UpdateTime],[UpdateUser])"

        Dim birthDay As DateTime
        ' 名簿区分 is the integer value of SystemData, written as a quoted string. The execution day
        ' is formatted through GetSqlDayValue.
        sqlStr &= "VALUES(" & mPersonalNum & ",'" & CInt(AppGlobal.System.SystemData) & "'," & GetSqlDayValue(mExecuteDay)
        sqlStr &= ",'" & mTokNum & "'"
        ' District 999, book 9999 and page Integer.MinValue are the fixed markers for this kind of
        ' registration. They must match ResultTok, ResultBook and ResultPage and the filter in isUseData.
        sqlStr &= ",9999"
        ' The page marker is written as the number -2147483648.
        sqlStr &= "," & Integer.MinValue
        sqlStr &= "," & mLineNum & ""
        sqlStr &= "," & CType(CmbSex.SelectedItem, CodeItemString).Code & ""
        ' Single quotes are doubled in every free-text field, so a name such as O'Neil is stored
        ' as typed.
        sqlStr &= ",'" & TxtKanaName.Text.Replace("'", "''") & "'"
        If TxtKanji.Text.Trim.Equals("") Then
            sqlStr &= ",'　'"
        Else
            sqlStr &= ",'" & TxtKanji.Text.Replace("'", "''") & "'"
        End If
        ' An empty birth date is stored as Integer.MinValue. Otherwise the date becomes a yyyyMMdd
        ' number, so April 1 1980 is stored as 19800401.
        If TxtBirthDay.Text.Trim.Equals("") Then
            sqlStr &= "," & Integer.MinValue & ""
        Else
            birthDay = DateTime.MinValue
            Format.TryParseDate(TxtBirthDay.Text, birthDay)
            sqlStr &= "," & birthDay.ToString("yyyyMMdd") & ""
        End If
        ' An empty first address is stored as an empty string, while an empty second address is
        ' stored as NULL.
        If TxtAddressOne.Text.Trim.Equals("") Then
            sqlStr &= ",'" & String.Empty & "'"
        Else
            sqlStr &= ",'" & TxtAddressOne.Text.Replace("'", "''") & "'"
        End If
        If TxtAddressTwo.Text.Trim.Equals("") Then
            sqlStr &= ",NULL"
        Else
            sqlStr &= ",'" & TxtAddressTwo.Text.Replace("'", "''") & "'"
        End If
        ' UpdateTime comes from the server's clock through GetServerNowSql, not from the local
        ' machine.
        sqlStr &= "," & DB.GetServerNowSql() & ",'" & User.UserID & "')"
        sqlArray.Add(sqlStr)

        '署名簿情報
        sqlStr = "INSERT INTO [署名簿情報]([個人番号],[名簿区分],[執行日]"
        sqlStr &= ",[処理ID],[署名簿記入日]"
        sqlStr &= ",[簿冊番号],[頁番号],[行番号]"
        sqlStr &= ",[照合],[受付場所],[署名簿受付日]"
        sqlStr &= ",[署名簿処理端末],[UpdateTime],[UpdateUser])"
        sqlStr &= "VALUES(" & mPersonalNum & ",'" & CInt(AppGlobal.System.SystemData) & "'," & GetSqlDayValue(mExecuteDay) & ","
        sqlStr &= "1,"

        Dim signDay As DateTime
        ' An empty signing date is passed to GetSqlDayValue as DateTime.MinValue.
        If TxtSignDay.Text.Trim.Equals("") Then
            signDay = DateTime.MinValue
            sqlStr &= "" & Me.GetSqlDayValue(signDay) & " ,"
        Else
            signDay = CDate(TxtSignDay.Text)
            sqlStr &= "" & Me.GetSqlDayValue(signDay) & ","
        End If
        sqlStr &= "'9999',"
        sqlStr &= "" & Integer.MinValue & ","
        sqlStr &= "" & mLineNum & ","
        ' CmbCheck must have a selection here, which BtnUpdate_Click has already enforced. The
        ' code of the selected 照合マスタ row is stored.
        sqlStr &= "'" & CType(CmbCheck.SelectedItem, CodeItemString).Code & "',"
        sqlStr &= "'" & Terminal.AcceptPlaceCode & "',"
        sqlStr &= "" & DB.GetServerNowSql() & ","
        ' The receiving terminal is recorded as this machine's name, and 署名簿受付日 and UpdateTime
        ' both use the server's time.
        sqlStr &= "'" & SystemInformation.ComputerName & "'," & DB.GetServerNowSql() & ",'" & User.UserID & "')"
        sqlArray.Add(sqlStr)

        Return sqlArray

    End Function

#End Region

#Region "SQL実行"

    ''' <summary>
    ''' Runs every statement on each command and transaction pair returned by DB, in list order.
    ''' Each statement must affect exactly one row. The first statement that affects any other
    ''' number of rows, or any exception, stops the run and leads to a rollback of all transactions.
    ''' </summary>
    Private Function canSqlCommand(ByRef wSqlArray As ArrayList) As Boolean
        'DESCRIPTION：受け取ったSQLを順に実行し、全件成功時のみコミット

        Dim RetVal As Boolean = True
        Dim tran() As DbTransaction = Nothing
        Dim Cmd() As DbCommand = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim cnt As Integer

        Try
            DB.OpenConnection(False)
            ' The transactions are Serializable, so the MAX(個人番号)+1 value taken earlier is used
            ' under the strictest isolation while the inserts run.
            tran = DB.GetDataTransaction(IsolationLevel.Serializable)
            Cmd = DB.GetDataCommand

            For i = 0 To tran.Length - 1
                Cmd(i).Transaction = tran(i)
            Next

            For i = 0 To tran.Length - 1
                For j = 0 To wSqlArray.Count - 1
                    Cmd(i).CommandText = CType(wSqlArray(j), String)
                    cnt = Cmd(i).ExecuteNonQuery()
                    ' A count of 0 or 2 or more counts as a failure, just like an exception.
                    RetVal = cnt = 1
                    If RetVal = False Then
                        Me.ShowErrorBox(User, "データの登録ができませんでした。", Nothing, Cmd(i))
                        Exit For
                    End If
                Next
                If RetVal = False Then Exit For
            Next

        Catch ex As MessageDialogErrorException
            Me.ShowErrorBox(User, "データの登録中にエラーが発生しました。", ex)
            RetVal = False
        Catch ex As Exception
            Me.ShowErrorBox(User, "データの登録中にエラーが発生しました。", ex)
            RetVal = False
        End Try

        ' Commit or rollback happens in its own Try block, so a failure at this stage is reported
        ' and still makes the function return False.
        Try
            If Not tran Is Nothing Then
                For k = 0 To tran.Length - 1
                    If RetVal Then
                        tran(k).Commit()
                    Else
                        tran(k).Rollback()
                    End If
                Next
            End If

        Catch ex As Exception
            Me.ShowErrorBox(User, "更新処理中にエラーが発生しました。", ex)
            RetVal = False
        End Try

        ' The connection, the commands and the transactions are released whether the run succeeded
        ' or not. The Nothing checks cover the case where opening the connection threw before the
        ' arrays were assigned.
        If DB.IsOpened Then DB.CloseConnection(False)

        If Cmd Is Nothing = False Then
            For i = 0 To Cmd.Length - 1
                Cmd(i).Dispose()
                Cmd(i) = Nothing
            Next
            Cmd = Nothing
        End If

        If Not tran Is Nothing Then
            For i = 0 To tran.Length - 1
                tran(i).Dispose()
                tran(i) = Nothing
            Next
            tran = Nothing
        End If

        Return RetVal
    End Function

#End Region

#Region "照合マスター取得"

    ''' <summary>
    ''' 照合情報の取得
    ''' </summary>
    ''' <remarks>[照合マスタ]</remarks>
    Private Sub getMasterCheck()
        ' Each item shows CodeS and carries CodeI as its code, in CodeI order. The item index
        ' equals the row index only because clearControls emptied the combo box beforehand.
        Dim sqlCheck As String = "SELECT CodeI,CodeS FROM 照合マスタ ORDER BY CodeI"
        Dim dtcheck As DataTable = Nothing
        dtcheck = Me.getTableData(sqlCheck, "照合情報取得中にエラーが発生しました。")
        ' When the read fails the combo box stays empty, so BtnUpdate_Click will report 状態事由 as
        ' missing.
        If dtcheck Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To dtcheck.Rows.Count - 1
            Me.CmbCheck.Items.Add(New CodeItemString("" & Me.GetString(dtcheck.Rows(i)("CodeS")) & "", "" & Me.GetString(dtcheck.Rows(i)("CodeI")) & ""))
            ' The row whose text is "未登録" becomes the default selection. If several rows match,
            ' the last one wins.
            If Me.GetString(dtcheck.Rows(i)("CodeS")).Equals("未登録") Then
                Me.CmbCheck.SelectedIndex = i
            End If
        Next
    End Sub

#End Region

#Region "補正用日付補正"

    'DESCRIPTION:日付入力チェックを行う・・入力された月日(MMdd)を現在日と照合
    '入力値近似の日付を返す（前年・当年・翌年のうち現在日に最も近いもの）
    'IN  :ユーザーの入力した文字列
    'OUT :入力情報が適正な場合(近似)日付、NGな場合は入力値をそのまま返す
    Private Function getNearDate(ByRef wStrDate As String) As String

        '初期化
        Dim strDate_output As String
        Dim calcResult As ArrayList '絶対値順（昇順）で格納
        Dim resultKV As ArrayList
        Dim mKeyFormat As String = "MMdd"

        Dim InputDateTime As DateTime
        Try
            ' ParseExact with "MMdd" accepts exactly four digits and gives a date in the local
            ' clock's current year. Any other text, or "0229" in a year that is not a leap year,
            ' is returned unchanged.
            InputDateTime = DateTime.ParseExact(wStrDate, mKeyFormat, Nothing)
        Catch ex As Exception
            strDate_output = wStrDate
            Return strDate_output
        End Try

        '1年前
        Dim BeforeYearsDayTime As DateTime
        'DateTimeを返す
        'wDiffYear・・-（過去）　or +（未来）　単位は年
        BeforeYearsDayTime = Me.getTimeDate(InputDateTime, -1)
        '1年後
        Dim NowYearDayTime As DateTime
        NowYearDayTime = Me.getTimeDate(InputDateTime, 1)

        ' Despite their names, the three distances belong, in order, to the parsed date, the date
        ' one year earlier and the date one year later, each counted from NowDateTime's date.
        Dim BeforeYearsDayint As Int64 = DateDiff(DateInterval.Day, CDate(NowDateTime.ToString("yyyy/MM/dd")), InputDateTime)
        Dim BeforReYearDayint As Int64 = DateDiff(DateInterval.Day, CDate(NowDateTime.ToString("yyyy/MM/dd")), BeforeYearsDayTime)
        Dim NowReYearDayint As Int64 = DateDiff(DateInterval.Day, CDate(NowDateTime.ToString("yyyy/MM/dd")), NowYearDayTime)

        ' Each distance is made non-negative by checking its leading minus sign, so only how far
        ' each date is from today counts.
        If BeforeYearsDayint.ToString.Chars(0).Equals("-"c) Then BeforeYearsDayint *= -1
        If BeforReYearDayint.ToString.Chars(0).Equals("-"c) Then BeforReYearDayint *= -1
        If NowReYearDayint.ToString.Chars(0).Equals("-"c) Then NowReYearDayint *= -1

        'リストにセット
        calcResult = New ArrayList
        resultKV = New ArrayList
        calcResult.Add(BeforeYearsDayint)
        calcResult.Add(BeforReYearDayint)
        calcResult.Add(NowReYearDayint)
        resultKV.Add(New CodeItemString(CStr(InputDateTime), CStr(BeforeYearsDayint)))
        resultKV.Add(New CodeItemString(CStr(BeforeYearsDayTime), CStr(BeforReYearDayint)))
        resultKV.Add(New CodeItemString(CStr(NowYearDayTime), CStr(NowReYearDayint)))

        '経過日数の小さいものから順に探す
        Dim i As Int64
        For i = 0 To 365
            ' The loop counts up from 0, so the first match is the smallest distance. For example,
            ' with today 2024/12/30 and input "0105", the distances are 360, 725 and 6, and
            ' 2025/01/05 is returned. Ties go to the earlier entry in list order, and the result
            ' is the date text produced by CStr.
            If calcResult.IndexOf(i) >= 0 Then wStrDate = CType(resultKV(calcResult.IndexOf(i)), CodeItemString).Text : Exit For
        Next

        Return wStrDate

    End Function

    'DESCRIPTION:引数指定の年数分の未来か過去の日付を返す
    'IN  :wInputDay(DateTime型)	対象日
    '   :wDiffYear(int型整数)  対象日から何年経過した未来か過去かの日付を返すか(-(マイナス)にすると過去の日付)
    'OUT :対象日の経過年分の日付(DateTime型)
    '*注）返す日付が存在しない日付の場合は月末に初期化した値を返します
    Private Function getTimeDate(ByRef wInputDay As DateTime, ByRef wDiffYear As Integer) As DateTime

        ' AddYears moves February 29 to February 28 when the target year is not a leap year.
        Dim rtnYearDate As DateTime = wInputDay.AddYears(wDiffYear)

        getTimeDate = rtnYearDate

    End Function
#End Region

End Class
