Option Compare Text

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' 選挙人情報検索
    ''' </summary>
    ''' <param name="bolSaveKeyUse">キーでの検索有無 0:しない 1:選挙人キー(個人番号,名簿区分,執行日)を使用 2:入力キーを使用 3:指定条件を使用</param>
    ''' <returns>0:検索を行わなかった</returns>
    Private Function searchPerson(ByVal bolSaveKeyUse As Integer, Optional ByVal w3SqlWhere As String = Nothing, Optional ByVal w3SqlOrder As String = Nothing) As Boolean
        ' bolResult is both the gate between steps and the return value. It ends False on bad
        ' input, too many or no rows, or a cancelled selection.
        Dim bolResult As Boolean = True
        Dim wSql As String
        Dim wDt As DataTable
        Dim wSqlWherePersonCond As String
        Dim wSqlOrder As String
        Dim wSqlWhereCommon As String
        Dim wMessage As String

        ' MinValue or String.Empty in these locals means "not specified". A SQL condition is added
        ' only for a value that differs from its sentinel.
        Dim wKeyPersonNumber As Long = Long.MinValue
        Dim wKeyListCode As String = String.Empty
        Dim wKeyExecuteDt As Date = DateTime.MinValue
        Dim wPollsCode As String = String.Empty
        Dim wListBook As Integer = Integer.MinValue
        Dim wListPage As Integer = Integer.MinValue
        Dim wListLine As Integer = Integer.MinValue
        Dim wSexCode As Integer = Integer.MinValue
        Dim wExeDateID As Integer = Integer.MinValue
        Dim wBarCode As String = String.Empty
        Dim wNameKana As String = String.Empty
        Dim wBirthday As Date = Date.MinValue
        Dim wBirthdayJP As String = Nothing
        Dim wRegistDt As Date = Date.MinValue
        Dim wRegistDtJP As String = Nothing

        Dim wMaxReadCount As Integer
        Dim wDR As DataRow
        Dim wForm As AcceptSelectList
        Dim wCanceled As Boolean

        Dim wLoopcnt As Integer


        ' 初期設定
        mbInsertMode = False    ' 挿入モードフラグ
        ' Both flags are cleared on every call. Insert mode is turned back on only in the
        ' new-registration branch below.
        mbModified = False      ' 変更フラグ

        If bolSaveKeyUse = 1 Then
            ' In mode 1 these keys do not reach the SQL, because the saved mCurrentSearchCondSql
            ' is run instead. They matter only when nothing is found and the new-registration
            ' offer is considered.
            wKeyPersonNumber = mKeyPersonNo             ' 検索条件に現選挙人のキー値を指定
            wKeyListCode = mKeyListDivide
            wKeyExecuteDt = mKeyExecuteDate
        ElseIf bolSaveKeyUse = 2 Then
            ' SQLの語句となる部分をDBで使用される形式で構成する
            ' 名簿区分のリストと執行日のリストは単純比較
            ' 生年月日は単純比較か、ワイルドカード指定にてLIKE比較
            ' カナ氏名はワイルドカード指定にてLIKE比較

            ' 検索条件に入力されている値を設定
            Dim wFlagExistEntry As Boolean = False      ' 入力値が有るかの判定用
            Dim wLStr As String

            ' 個人番号取得
            Me.PersonNoTextbox.Text = Me.PersonNoTextbox.Text.Trim
            ' Each field's text is trimmed and written back to its control before the bolResult
            ' check. Fields after a failed one are still trimmed but are not parsed.
            wLStr = Me.PersonNoTextbox.Text.Trim
            If wLStr.Length > 0 Then
                '文字列から値を取得
                If Not AppGlobal.Format.TryParseLong(wLStr, wKeyPersonNumber) Then
                    'データ取得エラー
                    ShowInformationBox(Me, "宛名番号に使用できない値が入力されています。")
                    Me.PersonNoTextbox.Select()
                    bolResult = False
                End If
                ' wFlagExistEntry records whether at least one condition was entered. Each later
                ' field sets it only while it is still False.
                wFlagExistEntry = (wKeyPersonNumber <> Long.MinValue)
            End If

            If bolResult Then
                If Me.NameListDivideCombobox.SelectedIndex >= 0 Then
                    ' The combo items are CodeItemString, so the condition uses the item's Code,
                    ' not its displayed text.
                    wKeyListCode = CType(Me.NameListDivideCombobox.SelectedItem, CodeItemString).Code
                End If

                If wFlagExistEntry = False Then
                    wFlagExistEntry = (wKeyListCode.Length > 0)
                End If
            End If

            ' 執行日取得
            Me.ExecuteDayCombo.Text = Me.ExecuteDayCombo.Text.Trim
            If bolResult Then
                wLStr = Me.ExecuteDayCombo.Text.Trim
                If wLStr.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseDate(wLStr, wKeyExecuteDt) Then
                        'データ取得エラー
                        ShowInformationBox(Me, "執行日に日付として使用できない値が入力されています。")
                        Me.ExecuteDayCombo.Select()
                        bolResult = False
                    End If
                End If

                If wFlagExistEntry = False Then
                    wFlagExistEntry = (wKeyExecuteDt <> Date.MinValue)
                End If
            End If

            ' 投票区コードを取得
            Me.TxtPollsCode.Text = Me.TxtPollsCode.Text.Trim
            If bolResult Then
                wLStr = Me.TxtPollsCode.Text.Trim
                If wLStr.Length > 0 Then
                    ' The polls code is left-padded with zeros to AppGlobal.System.PlacePollsCode
                    ' characters. For example, with a width of 3, "7" becomes "007" and is
                    ' compared as a string.
                    wLStr = wLStr.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
                    wPollsCode = wLStr

                    If wFlagExistEntry = False Then
                        wFlagExistEntry = (wPollsCode <> String.Empty)
                    End If
                End If
            End If

            ' 簿冊番号取得
            Me.ListBookTextbox.Text = Me.ListBookTextbox.Text.Trim
            If bolResult Then
                wLStr = Me.ListBookTextbox.Text.Trim
                ' flatHead0 is applied before the length test, so the emptiness check and
                ' TryParseInteger both see its output. The same happens for page, line, sex and
                ' execute reason.
                wLStr = flatHead0(wLStr)
                If wLStr.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseInteger(wLStr, wListBook) Then
                        'データ取得エラー
                        ShowInformationBox(Me, Me.ListBookLabel.Text + "に使用できない値が入力されています。")
                        Me.ListBookTextbox.Select()
                        bolResult = False
                    End If

                    If wFlagExistEntry = False Then
                        wFlagExistEntry = (wListBook <> Integer.MinValue)
                    End If
                End If
            End If

            ' 頁番号取得
            Me.ListPageTextbox.Text = Me.ListPageTextbox.Text.Trim
            If bolResult Then
                wLStr = Me.ListPageTextbox.Text.Trim
                wLStr = flatHead0(wLStr)
                If wLStr.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseInteger(wLStr, wListPage) Then
                        'データ取得エラー
                        ShowInformationBox(Me, Me.ListPageLabel.Text + "に使用できない値が入力されています。")
                        Me.ListPageTextbox.Select()
                        bolResult = False
                    End If

                    If wFlagExistEntry = False Then
                        wFlagExistEntry = (wListPage <> Integer.MinValue)
                    End If
                End If
            End If

            ' 行番号取得
            Me.ListLineTextbox.Text = Me.ListLineTextbox.Text.Trim
            If bolResult Then
                wLStr = Me.ListLineTextbox.Text.Trim
                wLStr = flatHead0(wLStr)
                If wLStr.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseInteger(wLStr, wListLine) Then
                        'データ取得エラー
                        ShowInformationBox(Me, Me.ListLineLabel.Text + "に使用できない値が入力されています。")
                        Me.ListLineTextbox.Select()
                        bolResult = False
                    End If

                    If wFlagExistEntry = False Then
                        wFlagExistEntry = (wListLine <> Integer.MinValue)
                    End If
                End If
            End If

            ' 性別取得
            Me.SexCodeTextbox.Text = Me.SexCodeTextbox.Text.Trim
            If bolResult Then
                wLStr = Me.SexCodeTextbox.Text.Trim
                wLStr = flatHead0(wLStr)
                If wLStr.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseInteger(wLStr, wSexCode) Then
                        'データ取得エラー
                        ShowInformationBox(Me, Me.SexCodeLabel.Text + "に使用できない値が入力されています。")
                        Me.SexCodeTextbox.Select()
                        bolResult = False
                    End If

                    If wFlagExistEntry = False Then
                        wFlagExistEntry = (wSexCode <> Integer.MinValue)
                    End If
                End If
            End If

            ' 執行事由取得
            Me.ExeDateIDTextbox.Text = Me.ExeDateIDTextbox.Text.Trim
            If bolResult Then
                wLStr = Me.ExeDateIDTextbox.Text.Trim
                wLStr = flatHead0(wLStr)
                If wLStr.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseInteger(wLStr, wExeDateID) Then
                        'データ取得エラー
                        ShowInformationBox(Me, Me.ExeDateIDLabel.Text + "に使用できない値が入力されています。")
                        Me.ExeDateIDTextbox.Select()
                        bolResult = False
                    End If

                    If wFlagExistEntry = False Then
                        wFlagExistEntry = (wExeDateID <> Integer.MinValue)
                    End If
                End If
            End If

            ' カナ氏名取得
            Me.NameKanaTextbox.Text = Me.NameKanaTextbox.Text.Trim
            If bolResult Then
                wNameKana = Me.NameKanaTextbox.Text.Trim

                If wFlagExistEntry = False Then
                    wFlagExistEntry = (wNameKana.Length > 0)
                End If
            End If

            ' 生年月日取得
            Me.BirthdayTextBox.Text = Me.BirthdayTextBox.Text.Trim
            If bolResult Then
                ' The raw birthday text is kept in wBirthdayJP next to the parsed date, because
                ' GetSqlBirthdayWild receives both to build either an exact or a wildcard
                ' comparison.
                wBirthdayJP = Me.BirthdayTextBox.Text.Trim
                If wBirthdayJP.Length > 0 Then
                    '文字列から値を取得
                    If Not AppGlobal.Format.TryParseDate(wBirthdayJP, wBirthday) Then
                        'データ取得エラー
                        ShowInformationBox(Me, "生年月日に日付として使用できない値が入力されています。")
                        Me.BirthdayTextBox.Select()
                        bolResult = False
                    End If
                End If

                If wFlagExistEntry = False Then
                    wFlagExistEntry = (wBirthday <> Date.MinValue)
                End If
            End If

            If bolResult Then
                ' Valid input with no condition at all is refused, and focus goes back to the
                ' person number box.
                If (wFlagExistEntry = False) Then
                    ShowInformationBox(Me, "個人の検索条件を指定してください。")
                    Me.PersonNoTextbox.Select()
                    bolResult = False
                End If
            End If
        End If


        ' A validation failure returns before the form is disabled, so there is nothing to restore
        ' on this path.
        If bolResult = False Then Return bolResult

        ' From here on, every return path sets Enabled back to True and the cursor back to
        ' Default.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        ' 状態チェック
        ' DBオープンの有無
        If AppGlobal.DB Is Nothing Then
            ShowErrorBox(AppGlobal.User, "データベース接続用クラスが準備されていません。")
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Return False
        ElseIf AppGlobal.DB.IsCreated() = False Then
            ShowErrorBox(AppGlobal.User, "データベース接続が行われていません。")
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Return False
        End If

        wSqlWherePersonCond = String.Empty
        wSqlOrder = String.Empty
        ' Modes other than 1 build the condition here. "(1=1)" lets every condition start with "
        ' AND ". For example, person number 123 and book 5 give "(1=1) AND d.[個人番号]=123 AND
        ' d.[簿冊番号]=5". Mode 0 reads no fields, so its condition stays "(1=1)".
        If bolSaveKeyUse <> 1 Then
            ' 住民基本台帳照会
            wSqlWherePersonCond += "(1=1)"
            If wKeyPersonNumber <> Long.MinValue Then
                ' Numbers are concatenated directly. Strings and dates pass through
                ' GetSqlStringValue and GetSqlDayValue.
                wSqlWherePersonCond += " AND d.[個人番号]=" + wKeyPersonNumber.ToString
            End If
            If wKeyListCode.Length > 0 Then
                wSqlWherePersonCond += " AND d.[名簿区分]=" + Me.GetSqlStringValue(wKeyListCode)
            End If
            If wKeyExecuteDt <> Date.MinValue Then
                wSqlWherePersonCond += " AND d.[執行日]=" + Me.GetSqlDayValue(wKeyExecuteDt)
            End If
            If wPollsCode <> String.Empty Then
                wSqlWherePersonCond += " AND d.[投票区コード]=" + Me.GetSqlStringValue(wPollsCode.ToString)
            End If
            If wListBook <> Integer.MinValue Then
                wSqlWherePersonCond += " AND d.[簿冊番号]=" + wListBook.ToString
            End If
            If wListPage <> Integer.MinValue Then
                wSqlWherePersonCond += " AND d.[頁番号]=" + wListPage.ToString
            End If
            If wListLine <> Integer.MinValue Then
                wSqlWherePersonCond += " AND d.[行番号]=" + wListLine.ToString
            End If
            If wSexCode <> Integer.MinValue Then
                wSqlWherePersonCond += " AND d.[性別]=" + wSexCode.ToString
            End If
            If wExeDateID <> Integer.MinValue Then
                ' Unlike the other conditions, the execute reason is matched on alias M0 rather
                ' than d. That alias has to exist in the query that GetSearchPersonSql builds.
                wSqlWherePersonCond += " AND M0.[CodeI]=" + wExeDateID.ToString
            End If
            If wBarCode <> String.Empty Then
                wSqlWherePersonCond += " AND d.[バーコード]=" + Me.GetSqlStringValue(wBarCode.ToString)
            End If
            If wNameKana.Length > 0 Then
                ' The kana input is converted to narrow katakana before wildcard handling, so
                ' hiragana or full-width katakana entry is compared in that one form.
                wSqlWherePersonCond += " AND d.[カナ氏名] LIKE " + Me.GetSqlOutWild(StrConv(wNameKana, VbStrConv.Narrow Or VbStrConv.Katakana), 0)
            End If
            If wBirthday <> Date.MinValue Then
                wSqlWherePersonCond += " AND " + Me.GetSqlBirthdayWild("d.[生年月日]", wBirthday, wBirthdayJP)
            End If

            ' The default order sorts by polls code, then book, page and line number.
            wSqlOrder = "[投票区コード]ASC,[簿冊番号]ASC,[頁番号]ASC,[行番号]ASC"
            ' Mode 3 drops the condition and order built above and uses the caller's strings
            ' exactly as given.
            If bolSaveKeyUse = 3 Then
                wSqlWherePersonCond = w3SqlWhere
                wSqlOrder = w3SqlOrder
            End If
        End If


        ' 取得件数設定
        wMaxReadCount = Me.GetSearchPersonMax()

        ' 選挙人検索用SQL構成(変更届出備考候補も含む)
        wSql = String.Empty
        If bolSaveKeyUse <> 1 Then
            ' The person condition is refined by constituency for alias d. The result, the row
            ' limit and the order then go to GetSearchPersonSql to form the full statement.
            wSqlWhereCommon = Me.SearchVoterRefineWardSql(wSqlWherePersonCond, MstConstituency, "d")
            wSql = GetSearchPersonSql(wMaxReadCount, wSqlWhereCommon, wSqlOrder, MstConstituency)
        Else
            wSql = mCurrentSearchCondSql
        End If

        ' 選挙人検索実行
        wDt = Nothing
        Try
            wDt = AppGlobal.DB.GetDataTable(wSql)
            ' More rows than wMaxReadCount counts as too many, and zero rows as not found. Both
            ' set bolResult False and are told apart later by the row count. Only a successful
            ' search outside mode 1 replaces mCurrentSearchCondSql, so the next mode 1 call
            ' repeats it.
            If wDt.Rows.Count > wMaxReadCount Then
                ' 総件数が多い場合エラー表示だけとする
                bolResult = False
            ElseIf wDt.Rows.Count < 1 Then
                ' 見つからない場合
                bolResult = False
            End If
            ' 取得成功の場合、検索に使用したSQL文を保存（再検索にて最新の状態で行うため）
            If bolSaveKeyUse <> 1 And bolResult Then mCurrentSearchCondSql = wSql
        Catch ex As MessageDialogErrorException
            ' The two handlers differ only in their message. Both pass wSql to the error box,
            ' restore the form and return False.
            ShowErrorBox(AppGlobal.User, "情報の検索中にエラーが発生しました。", ex, wSql)

            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.UseWaitCursor = False
            Return False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", ex, wSql)

            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.UseWaitCursor = False
            Return False
        End Try

        wDR = Nothing
        wCanceled = False
        If bolResult Then
            ' With more than one row, the user chooses in a modal dialog that receives this form.
            ' The form is disabled while the dialog is open.
            If wDt.Rows.Count > 1 Then
                ' データが複数件の場合、選択ダイアログ表示
                Me.Enabled = False
                ' VoterDataRow is cleared first, so a Nothing value after the dialog closes can
                ' only mean that no row was chosen.
                VoterDataRow = Nothing
                wForm = New AcceptSelectList(wDt.Rows, MstConstituency, Mst性別, Me)
                wForm.ShowDialog(Me)
                Me.Enabled = True
                If Me.VoterDataRow Is Nothing Then
                    ' 上記選択ダイアログにてキャンセルされた場合処理を中止
                    bolResult = False
                    ' wCanceled makes the failure branch skip its messages and leave the search
                    ' panels as they are.
                    wCanceled = True ' 後の処理でエラー表示をしない場合のフラグ
                Else
                    wDR = VoterDataRow
                End If
            Else
                ' 1件の場合はそのデータをもって次の処理へ
                wDR = wDt.Rows(0)
            End If
        End If


        If bolResult Then
            ' キー変数へのセット(名簿区分）項目は、型の変換などすると不都合なので、それを避ける
            mKeyPersonNo = Me.GetLong(wDR("個人番号"))
            mKeyListDivide = Me.GetString(wDR("名簿区分")).Trim
            mKeyExecuteDate = Me.GetDate(wDR("執行日"))
            mUpdateDateTime = Me.GetDate(wDR("UpdateTime"))

            mVoteCode = Me.GetString(wDR("投票区コード"), String.Empty)
            mListBook = Me.GetString(wDR("簿冊番号"), String.Empty)
            mListPage = Me.GetString(wDR("頁番号"), String.Empty)
            mListLine = Me.GetString(wDR("行番号"), String.Empty)
            mSexCode = Me.GetString(wDR("性別"), String.Empty)

            mbModified = False
            mbDataLinked = True
            ' mtempKeyListDivide starts equal to the list divide here. The new-registration path
            ' sets it from the entered code instead.
            mtempKeyListDivide = mKeyListDivide


            ' 選挙人情報詳細の表示
            ' キー項目やIDなどの更新出来ない項目、異動情報などの表示はこの部分で行う
            ' 検索条件部の制御
            PrimPanel.Enabled = False
            NumberPanel.Enabled = False
            NameKanaTextbox.Enabled = False
            BirthdayTextBox.Enabled = False

            ' 他テーブルから参照されているデータかを確認
            ' 参照されていれば、キー項目を修正不能として保護する。
            mReferencedByForeign = Me.IsReferencedByForeign(mKeyPersonNo, mKeyListDivide, mKeyExecuteDate)
            ' Cells (2,0) to (2,2) hold person number, list divide and execute date, as the
            ' new-registration branch shows. Any nonzero result, whether 1, 10 or 11, makes them
            ' read-only.
            If mReferencedByForeign > 0 Then
                Me.PersonInfoDGV(2, 0).ReadOnly = True
                Me.PersonInfoDGV(2, 0).Style.BackColor = CELL_BACKCOLOR_READONLY
                Me.PersonInfoDGV(2, 1).ReadOnly = True
                Me.PersonInfoDGV(2, 1).Style.BackColor = CELL_BACKCOLOR_READONLY
                Me.PersonInfoDGV(2, 2).ReadOnly = True
                Me.PersonInfoDGV(2, 2).Style.BackColor = CELL_BACKCOLOR_READONLY
            Else
                Me.PersonInfoDGV(2, 0).ReadOnly = False
                Me.PersonInfoDGV(2, 0).Style.BackColor = CELL_BACKCOLOR_NORMAL
                Me.PersonInfoDGV(2, 1).ReadOnly = False
                Me.PersonInfoDGV(2, 1).Style.BackColor = CELL_BACKCOLOR_NORMAL
                Me.PersonInfoDGV(2, 2).ReadOnly = False
                Me.PersonInfoDGV(2, 2).Style.BackColor = CELL_BACKCOLOR_NORMAL
            End If

            ' After the key cells, the book, page and line cells are set editable or read-only
            ' from the barcode item settings.
            Call searchPerson_SetLookEdit()

            ' Each call overwrites bolResult, so the method's return on this path is the result of
            ' showChangeInfoDGV.
            bolResult = showPersone(wDR)
            bolResult = initChangeInfoDGV_Zyuk()
            bolResult = initChangeInfoDGV_Senk(mKeyListDivide)

            Dim wChangeDt As New DataTable
            Dim wIsViewMode As Boolean
            ' getVoterChangeInfo fills wChangeDt and the view-mode flag. The flag is stored in
            ' mViewMode and also decides how the change grid is shown.
            bolResult = getVoterChangeInfo(mKeyPersonNo, mKeyListDivide, mKeyExecuteDate, wChangeDt, wIsViewMode)
            mViewMode = wIsViewMode
            bolResult = showChangeInfoDGV(wChangeDt, wIsViewMode)

            PersonInfoPanel.Enabled = True
            Me.PersonInfoDGV(2, 3).Selected = True


            ChangeInfoPanel.Enabled = True

            Me.ChangeInfoDGV(2, 0).Selected = True

            Me.CollationButton.Enabled = False

            ' Cleared again after all grids are filled, so the loaded record starts unmodified
            ' whatever the fill steps set.
            mbModified = False

            ChangeInfoPanel.Select()
        Else
            ' This covers too many rows or no rows, but not a cancelled selection. The linked data
            ' is released and the search panels are unlocked again.
            If wCanceled = False Then
                ' データが存在しなかった場合、新規入力を行うかを確認、行う場合入力部を解放

                '検索データも解放
                mbDataLinked = False
                mDataTableIdoujouhou = Nothing

                '検索条件部解放
                PrimPanel.Enabled = True
                NumberPanel.Enabled = True
                NameKanaTextbox.Enabled = True
                BirthdayTextBox.Enabled = True

                ' The row count tells the two failures apart. Above the limit, the user is asked
                ' to narrow the conditions.
                If wDt.Rows.Count > wMaxReadCount Then
                    ShowInformationBox(Me, "検索結果が " + wMaxReadCount.ToString + " 件を超えています。↓条件を変更して検索をやりなおしてください。")
                Else
                    ' 条件を満たすデータが無い場合
                    wMessage = "指定された条件に一致する選挙人情報は登録されていません。"
                    ' A new record is offered only when person number, list divide and execute
                    ' date are all set and the user is not reader-level. Because AndAlso binds
                    ' looser than And, IsLevelReader runs only after the three key checks pass.
                    If wKeyPersonNumber <> Long.MinValue _
                    And wKeyListCode.Length > 0 _
                    And wKeyExecuteDt <> DateTime.MinValue _
                    AndAlso AppGlobal.User.IsLevelReader(False) = False Then

                        ' 個人番号,名簿区分,執行日に一致するデータが無い場合
                        wMessage += ControlChars.NewLine + "入力された 「宛名番号」 「名簿区分」 「執行日」 で↓" _
                            + "選挙人情報の新規登録を行いますか？"
                        If ShowQuestionBox(Me, wMessage, False) Then
                            ' データの新規入力を行う場合処理に必要な状態にする

                            ' 検索エリアが有効化されていると、うっかり個人番号を上書きする可能性が有り。
                            ' それを避けるため無効として表示を行う。
                            PrimPanel.Enabled = False
                            ' The search fields stay disabled during entry so that the person
                            ' number cannot be overwritten while the new record is typed in.
                            NumberPanel.Enabled = False
                            NameKanaTextbox.Enabled = False
                            BirthdayTextBox.Enabled = False

                            ' ** 項目郡のクリア **
                            TxtPollsCode.Text = String.Empty
                            ' Only the non-key search fields are cleared. PersonNoTextbox and
                            ' ExecuteDayCombo keep their text because it is copied into the grid
                            ' below.
                            ListBookTextbox.Text = String.Empty
                            ListPageTextbox.Text = String.Empty
                            ListLineTextbox.Text = String.Empty
                            SexCodeTextbox.Text = String.Empty
                            ExeDateIDTextbox.Text = String.Empty
                            NameKanaTextbox.Text = String.Empty
                            BirthdayTextBox.Text = String.Empty

                            mVoteCode = String.Empty
                            mListBook = String.Empty
                            mListPage = String.Empty
                            mListLine = String.Empty
                            mSexCode = String.Empty


                            wMessage = "必要な項目を入力して登録してください。"
                            Me.ShowInformationBox(Me, wMessage)

                            'データ入力モードを設定
                            mbInsertMode = True

                            ' The grids are cleared before the key cells are seeded, so no values
                            ' from an earlier record remain.
                            ClearDataDGV(True)

                            ' The three key cells get the values as entered, and row 33 gets
                            ' today's date in the JP format.
                            PersonInfoDGV(2, 0).Value = Me.PersonNoTextbox.Text     ' 個人番号
                            PersonInfoDGV(2, 1).Value = wKeyListCode              ' 名簿区分
                            PersonInfoDGV(2, 2).Value = Me.ExecuteDayCombo.Text           ' 執行日
                            PersonInfoDGV(2, 33).Value = AppGlobal.Format.ToJP(Date.Now)
                            ' A record not yet saved is referenced by nothing, so the reference
                            ' count is set to 0.
                            mReferencedByForeign = 0
                            mtempKeyListDivide = wKeyListCode

                            bolResult = initChangeInfoDGV_Zyuk()
                            bolResult = initChangeInfoDGV_Senk(wKeyListCode)

                            Call searchPerson_SetLookEdit()
                            PersonInfoPanel.Enabled = True
                            Me.PersonInfoDGV(2, 3).Selected = True


                            mViewMode = False
                            ChangeInfoPanel.Enabled = True

                            ' The per-row change arrays get one element for each row in the change
                            ' grid.
                            Me.mChangeFlg = New Boolean(ChangeInfoDGV.Rows.Count - 1) {}
                            Me.mChangeDay1 = New String(ChangeInfoDGV.Rows.Count - 1) {}
                            Me.mChangeDay2 = New String(ChangeInfoDGV.Rows.Count - 1) {}

                            ' The first row whose column 6 holds "34" is ticked in column 2 and
                            ' gets today's date in column 4. The loop stops there, so later
                            ' matches stay untouched.
                            For wLoopcnt = 0 To ChangeInfoDGV.Rows.Count - 1
                                If CStr(ChangeInfoDGV.Item(6, wLoopcnt).Value) = "34" Then
                                    ChangeInfoDGV.Item(2, wLoopcnt).Value = True
                                    ChangeInfoDGV.Item(4, wLoopcnt).Value = AppGlobal.Format.ToJP(System.DateTime.Now)
                                    Exit For
                                End If
                            Next wLoopcnt

                            Me.ChkHouseHolder.Enabled = True

                            Me.ChangeInfoDGV(2, 0).Selected = True


                            Me.CollationButton.Enabled = False

                            mbModified = False

                            ChangeInfoPanel.Select()
                        End If
                    Else
                        ShowInformationBox(Me, wMessage)
                    End If
                End If
            End If
        End If

        ' Every path that reaches here refreshes the view and then re-enables the form with the
        ' normal cursor.
        UpdateView()
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Return bolResult

    End Function

    ''' <summary>
    ''' Makes the book, page and line cells of the person grid editable only when their barcode item
    ''' is marked usable. Mstバーコード項目 and Mstバーコード項目使用可否 are parallel arrays matched by index. A
    ''' missing master array or an item not found leaves the cell read-only.
    ''' </summary>
    Private Sub searchPerson_SetLookEdit()
        Dim wArrTarget As ePerInfGridNo()
        Dim wArrBarItem As BarcodeItemKind()
        Dim wLoopcnt As Integer
        Dim wUseIt As Boolean
        Dim wLoopcnt2 As Integer

        wArrTarget = {ePerInfGridNo.BookNo, ePerInfGridNo.PageNo, ePerInfGridNo.RowNo}
        wArrBarItem = {BarcodeItemKind.簿冊番号, BarcodeItemKind.頁番号, BarcodeItemKind.行番号}

        For wLoopcnt = 0 To wArrTarget.Length - 1
            wUseIt = False
            If Me.Mstバーコード項目 IsNot Nothing Then
                ' Linear search for the item. The flag at the same index decides, and the first
                ' match wins.
                For wLoopcnt2 = 0 To Me.Mstバーコード項目.Length - 1
                    If wArrBarItem(wLoopcnt) = Me.Mstバーコード項目(wLoopcnt2) Then
                        wUseIt = Me.Mstバーコード項目使用可否(wLoopcnt2)
                        Exit For
                    End If
                Next wLoopcnt2
            End If

            If wUseIt Then
                Me.PersonInfoDGV(2, wArrTarget(wLoopcnt)).ReadOnly = False
                Me.PersonInfoDGV(2, wArrTarget(wLoopcnt)).Style.BackColor = CELL_BACKCOLOR_NORMAL
            Else
                Me.PersonInfoDGV(2, wArrTarget(wLoopcnt)).ReadOnly = True
                Me.PersonInfoDGV(2, wArrTarget(wLoopcnt)).Style.BackColor = CELL_BACKCOLOR_READONLY
            End If
        Next wLoopcnt

        wArrTarget = Nothing
        wArrBarItem = Nothing
    End Sub

    ''' <summary>
    ''' 選挙人データが他テーブルから参照されているかを確認
    ''' </summary>
    ''' <returns>投票情報から参照:+10 入場券返送情報から参照:+1</returns>
    Private Function IsReferencedByForeign(ByVal wPersonNumber As Long, ByVal wListCode As String, ByVal wExecuteDt As Date) As Integer
        Dim wResult As Integer = 0
        Dim wSql As String
        ' The template is filled by text replacement. @TABLE is replaced first, then the three key
        ' placeholders with SQL-formatted values.
        Dim wSqlBase As String = "SELECT COUNT(*) FROM @TABLE WHERE 個人番号=@個人番号 AND 名簿区分=@名簿区分 AND 執行日=@執行日"

        ' 投票情報
        wSql = wSqlBase
        wSql = wSql.Replace("@TABLE", "投票情報")
        wSql = wSql.Replace("@個人番号", wPersonNumber.ToString)
        wSql = wSql.Replace("@名簿区分", GetSqlStringValue(wListCode.ToString))
        wSql = wSql.Replace("@執行日", GetSqlDayValue(wExecuteDt))
        ' Any nonzero count in 投票情報 adds 10 to the result.
        If GetDBScalarInteger(wSql) > 0 Then
            wResult += 10
        End If

        ' 入場券返送情報
        wSql = wSqlBase
        wSql = wSql.Replace("@TABLE", "入場券返送情報")
        wSql = wSql.Replace("@個人番号", wPersonNumber.ToString)
        wSql = wSql.Replace("@名簿区分", GetSqlStringValue(wListCode.ToString))
        wSql = wSql.Replace("@執行日", GetSqlDayValue(wExecuteDt))
        If GetDBScalarInteger(wSql) > 0 Then
            wResult += 1
        End If

        ' The two tables add 10 and 1, so the result is 0, 1, 10 or 11. For example, 11 means both
        ' tables refer to the record. The caller only tests for a value greater than 0.
        Return wResult
    End Function
End Class
