' Searches the vote-information records for one elector and loads the chosen record into this edit
' form. searchElection takes its key one of two ways: it replays the key kept from the last
' successful search when bolSaveKeyUse is True, or it validates the on-screen search boxes. It
' then gathers WHERE fragments through GetNumberSearchSql and CheckKanaSearch and passes them to
' GetSearchCreateSQL, which adds the list-kind restriction from GetSearchPersonSqlListRestrict.
' Too many rows or no rows end the search, and several rows open a selection dialog that sets
' VoteInfo. On success the m-prefixed key fields, the label strings and mCurrentSearchCondSql are
' refreshed, so a later call with bolSaveKeyUse True reruns the same search.
Imports Mirenia.AppGlobal

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' 検索条件整合性検証実行
    ''' </summary>
    Private Function searchElection(ByRef bolSaveKeyUse As Boolean) As Boolean
        '検索条件整合性検証実行結果。初期には成功とする。
        Dim bolResult As Boolean = True
        '個人番号
        Dim lngNumber As Long = Long.MinValue
        '名簿区分
        Dim strListKind As String = String.Empty
        '執行日
        Dim dtExecuteDay As DateTime = Date.MinValue
        '投票区コードコントロール
        Dim tbxPollsCode As ControlBasisTextbox = Nothing
        '簿冊番号コントロール
        Dim tbxBookNum As ControlBasisTextbox = Nothing
        '頁番号コントロール
        Dim tbxPageNum As ControlBasisTextbox = Nothing
        '行番号コントロール
        Dim tbxLineNum As ControlBasisTextbox = Nothing
        '性別コントロール
        Dim tbxSexCode As ControlBasisTextbox = Nothing
        '執行日IDコントロール
        Dim tbxExeDayID As ControlBasisTextbox = Nothing
        '氏名カナコントロール
        Dim tbxNameKana As ControlBasisTextbox = Nothing
        '生年月日コントロール
        Dim tbxBirthday As ControlBasisTextboxDate = Nothing
        '数値検証用
        Dim intInput As Integer

        '呼出し元プログラムで 選択された選挙人名簿 

        If bolSaveKeyUse = True Then
            '個人番号のセット
            lngNumber = Me.mKeyPersonNumber
            '名簿区分のセット
            strListKind = Me.mKeyListKindCode
            '執行日のセット
            dtExecuteDay = Me.mKeyExecuteDay
            '投票区コードのセット
            tbxPollsCode = Me.mKeyPollsCode
            '簿冊番号のセット
            tbxBookNum = Me.mKeyBookNum
            '頁番号のセット
            tbxPageNum = Me.mKeyPageNum
            '行番号のセット
            tbxLineNum = Me.mKeyLineNum
            '性別コードのセット
            tbxSexCode = Me.mKeySexCode
            '執行日IDのセット
            tbxExeDayID = Me.mKeyExeDayID
            '氏名カナのセット
            tbxNameKana = Me.mKeyNameKana
            '生年月日のセット
            tbxBirthday = Me.mKeyBirthday

            ' The mKey controls were pointed at the live Txt boxes after the last success, so this
            ' writes the found person's stored values back into the visible boxes. The tbx
            ' variables refer to those same controls, so the numeric SQL built below reads these
            ' restored values.
            Me.mKeyPollsCode.Text = Me.mstrKeyPollsCode
            Me.mKeyBookNum.Text = Me.mstrKeyBookNum
            Me.mKeyPageNum.Text = Me.mstrKeyPageNum
            Me.mKeyLineNum.Text = Me.mstrKeyLineNum
            Me.mKeySexCode.Text = Me.mstrKeySexCode
            Me.mKeyExeDayID.Text = Me.mstrKeyExeDayID
            Me.mKeyNameKana.Text = Me.mstrKeyNameKana
            Me.mKeyBirthday.Text = Me.mstrKeyBirthday
        Else

            Dim strNumeric As String = String.Empty
            Dim bolWhere As Boolean = False


            ' When every box is empty, a message is shown and bolResult becomes False. Each later
            ' check is guarded by bolResult, so none of them runs after this failure.
            If Me.TxtPollsCode.Text.Trim.Length = 0 And Me.TxtBookNum.Text.Trim.Length = 0 And _
               Me.TxtPageNum.Text.Trim.Length = 0 And Me.TxtPageNum.Text.Trim.Length = 0 And _
               Me.TxtLineNum.Text.Trim.Length = 0 And Me.TxtSexCode.Text.Trim.Length = 0 And _
               Me.TxtExeDayID.Text.Trim.Length = 0 And Me.TxtNameKana.Text.Trim.Length = 0 And _
               Me.TxtBirthday.Text.Trim.Length = 0 Then

                'すべて未入力
                ShowInformationBox(Me, "検索条件を指定してください。")
                Me.setActiveFocus()

                bolResult = False

            End If
            '投票区コードに先頭、末尾空白が入っている場合があった為
            Me.TxtPollsCode.Text = Me.TxtPollsCode.Text.Trim

            '性別
            If bolResult Then
                ' A sex code is optional, but when present it must pass
                ' AppGlobal.Format.TryParseInteger. intInput only receives the parsed value; its
                ' success is all that matters, and a failure moves focus to the box.
                strNumeric = Me.TxtSexCode.Text.Trim
                If strNumeric.Length > 0 Then
                    If AppGlobal.Format.TryParseInteger(strNumeric, intInput) = False Then
                        '個人データの性別の検索に数値を使っているのでエラー
                        ShowInformationBox(Me, LblSexCode.Text & "に使用できない値が入力されています。")
                        TxtSexCode.Select()
                        bolResult = False
                    End If
                End If
            End If
            '執行日ID
            If bolResult Then
                ' Same rule as the sex code: a non-empty execute-day ID must parse as an integer,
                ' or the search stops with focus on that box.
                strNumeric = Me.TxtExeDayID.Text.Trim
                If strNumeric.Length > 0 Then
                    If AppGlobal.Format.TryParseInteger(strNumeric, intInput) = False Then
                        '執行日IDの検索に数値を使っているのでエラー
                        ShowInformationBox(Me, LblExeDayID.Text & "に使用できない値が入力されています。")
                        TxtExeDayID.Select()
                        bolResult = False
                    End If
                End If
            End If
            '氏名カナ
            If bolResult Then
                strNumeric = Me.TxtNameKana.Text.Trim
                If bolWhere = False Then
                    If strNumeric.Length > 0 Then
                        bolWhere = True
                    End If
                End If
            End If

            '生年月日
            Dim addDateForm As String = Me.TxtBirthday.Text.Trim()

            ' The birthday text only has to parse as a date here, and VoteADDDate is discarded.
            ' The birthday condition itself is built later by CheckKanaSearch from the control's
            ' text.
            If bolResult Then
                If addDateForm.Length > 0 Then
                    Dim VoteADDDate As Date = Date.MinValue
                    If AppGlobal.Format.TryParseDate(addDateForm, VoteADDDate) = False Then
                        '生年月日の検索へ規定外の値が使われているのでエラー
                        ShowInformationBox(Me, "生年月日に日付として使用できない値が入力されています。")
                        TxtBirthday.Select()
                        bolResult = False
                    End If
                End If
            End If

            ' The tbx variables get the live boxes only when every check passed; otherwise they
            ' stay Nothing and the method returns just below.
            If bolResult Then
                tbxPollsCode = TxtPollsCode
                tbxBookNum = TxtBookNum
                tbxPageNum = TxtPageNum
                tbxLineNum = TxtLineNum
                tbxSexCode = TxtSexCode
                tbxExeDayID = TxtExeDayID
                tbxNameKana = TxtNameKana
                tbxBirthday = TxtBirthday
            End If
        End If
        ' This return comes before the form is disabled, so no cursor or Enabled state needs
        ' restoring on this path.
        If bolResult = False Then
            Return bolResult
        End If

        'メニュー使用不可
        Me.Enabled = False
        ' From here until the end, the form is disabled and shows a wait cursor. Each later Return
        ' first resets UseWaitCursor, Cursor and Enabled in that order.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        '選挙人名簿プログラムへのデータのリセット
        Me.VoteInfo = Nothing



        '''''データベース関連チェック
        'データベースクラス有？
        If AppGlobal.DB Is Nothing Then
            ' A missing database object ends the search with an error after the UI state is
            ' restored.
            ShowErrorBox(AppGlobal.User, "データベース接続用クラスが準備されていません。")
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            Return False
        End If
        'データベースは作成済みかチェック
        If AppGlobal.DB.IsCreated = False Then
            ShowErrorBox(AppGlobal.User, "データベース接続が行われていません。")
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            Return False
        End If

        Dim sqlNumeric As String = String.Empty

        Dim intTextIndex As Integer = -1
        Dim NumericalErrorCatch As String = Nothing
        Dim strErrorMessage As String = Nothing
        ' CtrlList and CtrlListItemKind are parallel lists: entry i of one pairs with entry i of
        ' the other, so every Add must be made to both together.
        Dim CtrlList As New ArrayList()
        Dim CtrlListItemKind As New ArrayList()
        '数値系のコントロール
        If (tbxPollsCode IsNot Nothing AndAlso tbxPollsCode.Text.Length > 0) Then
            ' The polls code is zero-padded on the left to the configured width and written back
            ' into the box. For example, a width of 3 turns "7" into "007". Only this box is
            ' skipped when empty; the other boxes are listed even when blank.
            tbxPollsCode.Text = tbxPollsCode.Text.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
            CtrlList.Add(tbxPollsCode)
            CtrlListItemKind.Add(BarcodeItemKind.投票区コード)
        End If
        If tbxBookNum IsNot Nothing Then
            CtrlList.Add(tbxBookNum)
            CtrlListItemKind.Add(BarcodeItemKind.簿冊番号)
        End If
        If tbxPageNum IsNot Nothing Then
            CtrlList.Add(tbxPageNum)
            CtrlListItemKind.Add(BarcodeItemKind.頁番号)
        End If
        If tbxLineNum IsNot Nothing Then
            CtrlList.Add(tbxLineNum)
            CtrlListItemKind.Add(BarcodeItemKind.行番号)
        End If
        If tbxSexCode IsNot Nothing Then
            CtrlList.Add(tbxSexCode)
            CtrlListItemKind.Add(BarcodeItemKind.性別コード)
        End If
        If tbxExeDayID IsNot Nothing Then
            CtrlList.Add(tbxExeDayID)
            CtrlListItemKind.Add(BarcodeItemKind.執行日ID)
        End If

        ' Blank boxes are skipped. Each non-empty box has its item kind and text passed to
        ' GetNumberSearchSql along with sqlNumeric by reference. The first rejected value stops
        ' the loop and records the box's index in intTextIndex.
        For i As Integer = 0 To CtrlList.Count - 1

            ' The CType to TextBox requires every listed control to be a TextBox or derived from
            ' one.
            Dim strTxt As String = CType(CtrlList(i), TextBox).Text.Trim()

            If strTxt.Length > 0 Then

                If Me.GetNumberSearchSql(CType(CtrlListItemKind(i), BarcodeItemKind), strTxt, sqlNumeric) = False Then
                    intTextIndex = i
                    strErrorMessage = "使用できない値が入力されています。"
                    bolResult = False
                    Exit For
                End If
            End If
        Next

        Dim sqlKana As String = String.Empty
        ' Kana-name and birthday conditions are checked only when every numeric box was accepted;
        ' CheckKanaSearch also receives sqlNumeric by reference.
        If bolResult = True Then

            If Me.CheckKanaSearch(Me, tbxNameKana, tbxBirthday, sqlNumeric, sqlKana) = False Then
                bolResult = False
            End If
        End If

        If bolResult = False Then
            bolResult = False
        End If
        '個人番号の指定がある場合
        If lngNumber <> Long.MinValue Then
            sqlNumeric &= " AND v.[個人番号]=" & lngNumber.ToString()
        End If

        '名簿区分の指定がある場合
        If strListKind.Length > 0 Then
            sqlNumeric &= " AND v.[名簿区分]=" & GetSqlStringValue(strListKind)
        End If
        '執行日の指定がある場合
        If dtExecuteDay <> Date.MinValue Then
            sqlNumeric &= " AND v.[執行日]=" & GetSqlDayValue(dtExecuteDay)
        End If

        ' A validation failure after the form was disabled restores the cursor and Enabled state
        ' before returning False.
        If bolResult = False Then
            '1項目以上有効な検索条件が入力されていない場合
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            Return False
        End If


        Dim strSQL As String = String.Empty
        ' GetSearchPersonMax supplies the row cap. GetSearchCreateSQL asks for one row more than
        ' the cap, so an over-limit result can be detected.
        Dim intMaxPersonNumber As Integer = GetSearchPersonMax()
        Dim orderBy As String = ""
        strSQL = GetSearchCreateSQL(intMaxPersonNumber, sqlNumeric, orderBy)

        'バーコード桁数以上の投票区コードが入力された場合、バーコードとして検索する
        If Me.TxtPollsCode.Text IsNot Nothing Then
            ' A polls code at least DigitNumBarcode characters long is treated as a barcode.
            ' mKeyPollsCode is pointed at the box, CheckBarcodeSearch is given sqlNumeric and
            ' orderBy by reference, and the SQL is rebuilt with the cap fetched again.
            If Me.TxtPollsCode.Text.Trim.Length >= DigitNumBarcode Then
                mKeyPollsCode = Me.TxtPollsCode
                Me.CheckBarcodeSearch(Me.mKeyPollsCode, False, sqlNumeric, orderBy, intMaxPersonNumber)
                intMaxPersonNumber = GetSearchPersonMax()
                strSQL = GetSearchCreateSQL(intMaxPersonNumber, sqlNumeric, orderBy)
            End If
        End If
        ' In saved-key mode, the SQL built above is replaced by the exact SQL stored from the last
        ' successful fresh search.
        If bolSaveKeyUse Then
            strSQL = Me.mCurrentSearchCondSql
        End If

        Dim dtVote As DataTable = Nothing
        Dim bolsearch As Boolean = True
        'SQL文の発行


        Dim elect As New List(Of String)()


        Try
            dtVote = AppGlobal.DB.GetDataTable(strSQL)
            ' Because the query uses TOP cap+1, a count above the cap means the search was too
            ' broad. For example, with a cap of 100, getting 101 rows shows the too-many message;
            ' 0 rows shows the none-found message.
            If dtVote.Rows.Count > intMaxPersonNumber Then
                'データが多すぎる
                ShowInformationBox(Me, "検索結果が " & intMaxPersonNumber.ToString & " 件を超えています。↓条件を変更して検索をやりなおしてください。")
                bolResult = False
            ElseIf dtVote.Rows.Count < 1 Then
                ShowInformationBox(Me, "指定された条件で投票された人はいません")
                bolResult = False
            End If
            ' Only a successful fresh search stores its SQL, so a replayed search keeps the SQL it
            ' was started from.
            If bolResult = True And bolSaveKeyUse = False Then
                mCurrentSearchCondSql = strSQL
            End If
            '選択画面
            If bolResult = True Then
                ' With several rows, the selection dialog receives the table and this form and is
                ' expected to set VoteInfo. If VoteInfo is still Nothing when the dialog closes,
                ' the choice counts as cancelled and bolsearch becomes False.
                If dtVote.Rows.Count > 1 Then
                    Dim selection As New 情報修正_投票情報_選択(dtVote, Me)
                    selection.ShowDialog(Me)
                    If VoteInfo Is Nothing Then
                        bolsearch = False
                        bolResult = False
                    End If
                Else
                    VoteInfo = dtVote.Rows(0)
                End If
            End If
        Catch ex As Exception
            ' Any failure during the query or selection is reported together with the SQL text,
            ' and VoteInfo is cleared so nothing partial gets displayed.
            ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, strSQL)
            Me.VoteInfo = Nothing
            bolResult = False
        Finally
        End Try

        ' The election grid is rebuilt whether or not the search succeeded.
        createDataGridViewContorol()

        If bolResult = True Then


            '処理済み
            VoteFlg = True

            ' showElectionData sits on the left of AndAlso, so it runs even when showSearchData
            ' failed. The result is True only when both succeed.
            bolResult = showSearchData(Me.VoteInfo)
            bolResult = showElectionData(Me.VoteInfo, False) AndAlso bolResult
            ' The three lists are rebuilt from the rows whose 個人番号 matches the chosen row.
            ' Together they hold that person's execute day, election ID and process ID, entry by
            ' entry, in the query's ORDER BY sequence.
            numList執行日.Clear()
            numList選挙ID.Clear()
            numList処理ID.Clear()
            Dim intElectionID As Integer = VoteInfo("選挙ID")
            Dim strElectName As String = AppGlobal.Election.GetElectionName(intElectionID)
            Dim strListItem As String
            Dim intList選挙ID As Integer
            For i As Integer = 0 To dtVote.Rows.Count - 1
                If dtVote.Rows(i)("個人番号").Equals(VoteInfo("個人番号")) Then
                    intList選挙ID = GetString(dtVote.Rows(i)("選挙ID"))
                    strListItem = dtVote.Rows(i)("執行日")
                    numList執行日.Add(strListItem)
                    strListItem = dtVote.Rows(i)("選挙ID")
                    numList選挙ID.Add(strListItem)
                    strListItem = dtVote.Rows(i)("処理ID")
                    numList処理ID.Add(strListItem)
                End If
            Next

            ' Count here counts the characters of the trimmed election name. A name longer than
            ' one character fills the copy combo for this election and polls code; otherwise the
            ' copy panel is disabled.
            If Trim(strElectName).Count > 1 Then
                Me.getElectionCopyCmb(intElectionID, VoteInfo.Field(Of String)("投票区コード"))
            Else
                Me.PnlCopy.Enabled = False
            End If

            Me.BtnSearch.Enabled = True
            Me.PnlElectionList.Enabled = True
            Me.BtnUpdate.Enabled = True
            ' Reader-level users get search and selection but neither update nor copy.
            If User.IsLevelReader(False) Then
                Me.BtnUpdate.Enabled = False
                Me.PnlCopy.Enabled = False
            End If
            Me.BtnReBtnSearch.Enabled = True
            '再検索用ボタン使用可
            bBtnReSearchEnableFlg = True

            ' The key is saved as control references plus the chosen row's values. A replay
            ' therefore refills these boxes and narrows the search by person number, list kind and
            ' execute day.
            mKeyPollsCode = TxtPollsCode
            mKeyBookNum = TxtBookNum
            mKeyPageNum = TxtPageNum
            mKeyLineNum = TxtLineNum
            mKeySexCode = TxtSexCode
            mKeyExeDayID = TxtExeDayID
            mKeyNameKana = TxtNameKana
            mKeyBirthday = TxtBirthday
            mstrKeyPollsCode = GetString(VoteInfo("投票区コード"))
            mstrKeyBookNum = GetString(VoteInfo("簿冊番号"))
            mstrKeyPageNum = GetString(VoteInfo("頁番号"))
            mstrKeyLineNum = GetString(VoteInfo("行番号"))
            mstrKeySexCode = GetString(VoteInfo("性別"))
            mstrKeyExeDayID = GetString(VoteInfo("執行日ID"))
            mstrKeyNameKana = GetString(VoteInfo("カナ氏名"))
            Dim strBirthday As String = GetString(VoteInfo("生年月日"))
            ' The birthday is stored already converted by the same routine the date box applies
            ' when it loses focus, so replaying writes it back in display form.
            strBirthday = AppGlobal.Format.ActionDateControlLostFocus(strBirthday)
            mstrKeyBirthday = strBirthday
            mKeyPersonNumber = GetLong(VoteInfo("個人番号"))
            mKeyListKindCode = GetString(VoteInfo("名簿区分"))
            mKeyExecuteDay = GetDate(VoteInfo("執行日"))
            mKeyElectionID = Me.GetInteger(VoteInfo("選挙ID")).ToString
            mstrLblPollsName = MstConstituency.GetPollsName(GetString(VoteInfo("投票区コード")))
            mstrLblNameKanji = GetString(VoteInfo("漢字氏名"))
            ' Age is computed as of the day after the execute day. A negative result leaves
            ' mstrLblAge holding its previous value.
            Dim intValue As Integer = GetDateIntAge(VoteInfo("生年月日"), GetDate(VoteInfo("執行日")).AddDays(1))
            If intValue >= 0 Then
                mstrLblAge = intValue.ToString()
            End If
            intValue = Me.GetInteger(VoteInfo("性別"))
            ' The label text is the SexKind member name for the code; [Enum].GetName returns
            ' Nothing for a code that no member has.
            mstrLblLblSex = [Enum].GetName(GetType(SexKind), intValue)
            mstrLblAddress1 = GetString(VoteInfo("現住所１"))
            mstrLblAddress2 = GetString(VoteInfo("現住所２"))

            ' Only codes 1 and 2 restyle the personal panel and name label; any other code leaves
            ' their current border and colour unchanged.
            Select Case Me.GetInteger(VoteInfo("性別"))
                Case 1
                    Me.PnlPersonal.BorderWidth = PERSONAL_BORDER_WIDTH_S
                    Me.PnlPersonal.BorderColor = AppGlobal.System.PersonalColorM
                    Me.LblNameKanji.BackColor = AppGlobal.System.PersonalColorM
                Case 2
                    Me.PnlPersonal.BorderWidth = PERSONAL_BORDER_WIDTH_S
                    Me.PnlPersonal.BorderColor = AppGlobal.System.PersonalColorF
                    Me.LblNameKanji.BackColor = AppGlobal.System.PersonalColorF
            End Select


            Me.DgvElectionList.Select()
            ' Selecting cell (0, 0) requires the rebuilt grid to have at least one row and one
            ' column.
            Me.DgvElectionList.Item(0, 0).Selected = True
            Me.DgvElectionList.VirtualMode = True
            Me.DgvElectionList.VirtualMode = False
        Else
            'データが表示されていないことを表す
            VoteFlg = False
            setActiveFocus()
        End If
        ' When a replayed search is cancelled in the selection dialog, the labels are refilled
        ' from the strings kept from the last successful search.
        If bolsearch = False And bolSaveKeyUse = True Then
            Me.LblPollsName.Text = Me.mstrLblPollsName
            Me.LblNameKanji.Text = Me.mstrLblNameKanji
            Me.LblAge.Text = Me.mstrLblAge
            Me.LblAddress1.Text = Me.mstrLblAddress1
            Me.LblAddress2.Text = Me.mstrLblAddress2
        End If
        'データベース操作及び画面描写の完了

        'ポインターをアローに戻す
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        ' The result table is disposed after its rows were copied into the key fields and
        ' selection lists.
        If dtVote IsNot Nothing Then
            dtVote.Dispose()
            dtVote = Nothing
        End If
        Return bolResult
    End Function
    ''' <summary>
    '''　選択された項目が投票処理に使用した選挙人名簿を表したものである場合、処理ステータスに保持していた数値を無効化する
    ''' </summary>
    ''' <remarks>
    ''' 削除前に行われ、削除に成功していれば処理ステータスに保持されている各数値は無効化される
    ''' データベースへの書き込み処理が行われており、削除可能と判断されれば投票状況変更が行われた後、
    ''' 処理ステータスに保持されている各数値は無効化される
    ''' </remarks>
    Private Sub ClearNovoteKeys()
        ' MinValue in each field marks that no no-vote key is held.
        Me.NoVote選挙ID = Integer.MinValue
        Me.NoVote執行日 = Date.MinValue
        Me.NoVote処理ID = Integer.MinValue
    End Sub
    ''' <summary>
    ''' データ取得時のSQL発行フェーズ
    ''' </summary>
    ''' <remarks>投票情報を取得する</remarks>
    Private Function GetSearchCreateSQL(ByRef intMax As Integer, ByRef strSqlWhere As String, ByRef strSqlOrder As String) As String

        ' TOP uses intMax + 1 so the caller can tell "exactly at the cap" apart from "over the
        ' cap".
        Dim strSql As String = "SELECT TOP " & (intMax + 1).ToString & " d.[投票区コード],"
        strSql &= "d.[簿冊番号], d.[頁番号], d.[行番号], d.[性別], d.[バーコード], "
        strSql &= "d.[カナ氏名], d.[漢字氏名], d.[生年月日], d.[現住所１], d.[現住所２], "
        strSql &= "v.*,"
        strSql &= "m0.[CodeI]AS[執行日ID],m1.[c_data]AS[名簿区分T]"
        ' The ledger and vote information are joined on person number, list kind and execute day
        ' together. Both masters are LEFT OUTER joins, so rows with no master entry are kept, and
        ' their 執行日ID and 名簿区分T come back as NULL.
        strSql &= " FROM (([選挙人台帳] d INNER JOIN [投票情報] v ON d.[個人番号]=v.[個人番号] AND d.[名簿区分]=v.[名簿区分] AND d.[執行日]=v.[執行日]"

        strSql &= ")LEFT OUTER JOIN [執行日IDマスタ] m0 ON d.[執行日]=m0.[DataD]"
        strSql &= ")LEFT OUTER JOIN [名簿区分マスタ] m1 ON d.[名簿区分]=m1.[c_key]"

        ' Three filters are ANDed: the list-kind restriction, vote rows that are not cancelled
        ' (取消日時 IS NULL), and the caller's WHERE fragment after SearchVoterRefineWardSql processes
        ' it against MstConstituency using alias d.
        strSql &= " WHERE " & Me.GetSearchPersonSqlListRestrict
        strSql &= " AND v.[取消日時] IS NULL"
        Dim strQuery As String = SearchVoterRefineWardSql(strSqlWhere, MstConstituency, "d")
        strSql &= " AND " & strQuery

        strSql &= " ORDER BY "
        ' A caller-supplied order comes first; the fixed kana name, birthday and key columns then
        ' break ties.
        If strSqlOrder.Length > 0 Then
            strSql &= strSqlOrder & ","
        End If
        strSql &= "d.[カナ氏名]ASC,d.[生年月日]ASC,v.[個人番号]ASC,v.[名簿区分]ASC,v.[執行日]ASC,v.[選挙ID]ASC;"
        Return strSql

    End Function
    ''' <summary>
    ''' SQL発行フェーズ対象範囲を決定しセットする
    ''' </summary>
    Private Function GetSearchPersonSqlListRestrict() As String

        ' 一般 allows list kinds '0' and '9'; each other system kind allows a single code from '1'
        ' to '4'. A SystemData value not listed produces "(d.[名簿区分])" with no comparison.
        Dim strRestrict As String = "(d.[名簿区分]"
        Select Case AppGlobal.System.SystemData
            Case SystemDataKind.一般
                strRestrict &= " IN('0','9')"
            Case SystemDataKind.農業委員会
                strRestrict &= "='1'"
            Case SystemDataKind.海区
                strRestrict &= "='2'"
            Case SystemDataKind.財産区
                strRestrict &= "='3'"
            Case SystemDataKind.土地改良区
                strRestrict &= "='4'"
        End Select
        strRestrict &= ")"
        Return strRestrict

    End Function


End Class
