' Fills the person panel from a voter DataRow, opens or closes the face-photo dialog, runs the
' accept-button blink timer and writes operation trace logs. For trace logging, traceActionLog
' builds a title and a key-combination string, then calls traceActionLog_GetInputDataString to
' snapshot the form's inputs. That snapshot is split into groups: voter display, register number,
' search conditions, election selection, accept panel and other controls.
' traceActionLog_EditGroupData joins the groups, the traceActionLog_GetInputDataStringCreate
' overloads format each name/value pair, and traceActionLog_GetInputDataStringOnControl walks
' child controls recursively in TabIndex order. In CSV mode (IsActionLogCSV), hidden controls and
' every master election are included so each row has the same fields. Option Compare Text makes
' the file's string = and <> comparisons case-insensitive.
Option Compare Text

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    '名前空間:MIRENIAコントロール型宣言
    '名前空間:MIRENIAコントロール型宣言
    '名前空間:標準WinFormsコントロール型宣言

    '-----------------------------
    '   宣言終了
    '-----------------------------

    ''' <summary>住民の表示処理です。
    ''' <para>処理に失敗した場合と、1件も表示できなかった場合、結果はFalseになります。</para>
    ''' </summary>
    Private Function showDataPerson(ByRef datVoter As DataRow) As Boolean

        ' Only the Catch sets this to False. On success the result becomes whatever ShowVoterAge
        ' returns, so the function is True only if both the display and the age display succeed.
        Dim bolFindData As Boolean = True
        Dim intSex As Integer
        Dim strPollsCode As String
        Dim i As Integer
        Try
            '共通データの表示
            strPollsCode = GetString(datVoter("投票区コード"))
            ' The polls code is read once and drives both the polls name and the counting-name
            ' lookup.
            setPollsNameText(strPollsCode)
            LblCountingName.Text = MstConstituency.GetCountingNameFromPolls(strPollsCode)

            ' With the HIRAGANA setting the kana name is shown as wide hiragana; any other setting
            ' shows narrow katakana.
            If AppGlobal.System.AcceptKanaText = AcceptKanaTextKind.HIRAGANA Then
                TxtNameKana.Text = StrConv(GetString(datVoter("カナ氏名")), VbStrConv.Wide + VbStrConv.Hiragana, 0)
            Else
                TxtNameKana.Text = StrConv(GetString(datVoter("カナ氏名")), VbStrConv.Narrow + VbStrConv.Katakana, 0)
            End If
            LblNameKanji.Text = GetString(datVoter("漢字氏名"))
            ' The text box copies the label, so whichever one of the pair is visible shows the
            ' same name.
            TxtNameKanji.Text = LblNameKanji.Text
            TxtBirthday.Text = GetDateIntJP(datVoter("生年月日"))
            intSex = GetInteger(datVoter("性別"))
            ' Linear search, where the first entry whose Code matches wins. If no entry matches,
            ' LblSex and TxtSexName keep their earlier text.
            For i = 0 To Mst性別.Length - 1
                If intSex = Mst性別(i).Code Then
                    LblSex.Text = Mst性別(i).Text
                    TxtSexName.Text = LblSex.Text
                    Exit For
                End If
            Next
            ' Only codes 1 and 2 change the border width and colours; any other code leaves the
            ' existing styling as it is.
            Select Case intSex
                Case 1
                    PnlPersonal.BorderWidth = PERSONAL_BORDER_WIDTH_S
                    PnlPersonal.BorderColor = AppGlobal.System.PersonalColorM
                    LblNameKanji.BackColor = AppGlobal.System.PersonalColorM
                    TxtNameKanji.BackColor = AppGlobal.System.PersonalColorM
                Case 2
                    PnlPersonal.BorderWidth = PERSONAL_BORDER_WIDTH_S
                    PnlPersonal.BorderColor = AppGlobal.System.PersonalColorF
                    LblNameKanji.BackColor = AppGlobal.System.PersonalColorF
                    TxtNameKanji.BackColor = AppGlobal.System.PersonalColorF
            End Select
            LblAddress1.Text = GetString(datVoter("現住所１"))
            LblAddress2.Text = GetString(datVoter("現住所２"))
            TxtAddress1.Text = LblAddress1.Text
            TxtAddress2.Text = LblAddress2.Text
            'パラメータの設定を確認してから表示
            If AppGlobal.System.AcceptShowOfficialAddress Then
                ' When the official address setting is on, the label Tags hold the official
                ' addresses and the text box Tags hold the current ones. The chk公証住所 checkbox is
                ' enabled only in this case.
                LblAddress1.Tag = GetString(datVoter("公証住所１"))
                LblAddress2.Tag = GetString(datVoter("公証住所２"))
                TxtAddress1.Tag = TxtAddress1.Text
                TxtAddress2.Tag = TxtAddress2.Text
                chk公証住所.Enabled = True
            End If
            ' The number goes through GetLong and is left-padded with zeros to PlacePersonNumber
            ' digits, e.g. 123 with width 8 gives "00000123". Longer values are not cut.
            TxtPersonNumber.Text = GetLong(datVoter("個人番号")).ToString _
                .PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)
            TxtPersonNumber.Enabled = True
            '旧規格の（当日投票）照会ダイアログ。
            If TxtAcceptCheckDay IsNot Nothing And AppGlobal.System.AcceptDateNoCheck _
               AndAlso (FormIndexOperate.Is当日投票状態変更(Index) Or FormIndexOperate.Is不在受理(Index) Or Index = 430) Then
                ' The executed date is filled only for the old-style check field, with the
                ' date-check setting on, and for the listed Index kinds.
                TxtAcceptCheckDay.Text = AppGlobal.Format.ToJP(GetDate(datVoter("執行日")))
            End If
        Catch ex As Exception
            ' Any exception during the display shows an error box and marks failure, so
            ' ShowVoterAge is skipped.
            ShowErrorBox(AppGlobal.User, "検索結果の表示中にエラーが発生しました。", ex)
            bolFindData = False
        End Try
        If bolFindData Then
            bolFindData = ShowVoterAge(datVoter)
        End If
        ' Runs whether or not the display succeeded.
        ClearConditionKanjisimeiSex()

        Return bolFindData
    End Function


    ''' <summary>顔写真ダイアログを表示します。</summary>
    ''' <param name="bolVisible">表示=True、消去=False</param>
    Private Sub showJournal(ByRef bolVisible As Boolean)
        ' Any existing photo dialog is closed and dropped first, so each call starts with no
        ' dialog.
        If mFormJournal IsNot Nothing AndAlso Not mFormJournal.IsDisposed Then
            mFormJournal.Close()
        End If
        mFormJournal = Nothing

        ' When hiding with an owner, the form is centred over the owner using integer division.
        ' For example, owner Left 100, owner Width 1000 and form Width 600 give Left 100 + 400\2 =
        ' 300.
        If bolVisible = False AndAlso Me.Owner IsNot Nothing Then
            Dim intSetLeft As Integer
            Dim intSetTop As Integer
            intSetLeft = Me.Owner.Left + (Me.Owner.Width - Me.Width) \ 2
            intSetTop = Me.Owner.Top + (Me.Owner.Height - Me.Height) \ 2
            SetDesktopLocation(intSetLeft, intSetTop)
        End If

        '顔写真の表示
        If bolVisible Then
            ' Leaves before Me.Activate, so the form is not reactivated when the photo dialog
            ' can't be used.
            If Not Journal.IsUsable Then Exit Sub
            mFormJournal = New Journal(LblNameKanji.Font.FontFamily, Me)
            mFormJournal.Show(Me.Owner)
            mFormJournal.Activate()
            ' If the form's left edge is at or left of the dialog's right edge plus a 5-pixel gap,
            ' the form is moved just right of the dialog.
            If Me.Left <= mFormJournal.Right + 5 Then
                Me.Left = mFormJournal.Right + 5
            End If
        End If
        Me.Activate()
    End Sub

    ''' <summary>受付ボタンの点滅を開始します。</summary>
    Private Sub startAcceptButtonBlink()
        ' Blinking starts only if every condition holds; otherwise any blinking is stopped.
        If mEnabledAcceptBlink AndAlso Me.IsHasEnabledElection AndAlso Not Me.IsAccept AndAlso Me.ButtonAcceptEnabled Then
            ' Checking the timer first keeps a repeated call from resetting the inverted view
            ' while blinking is already running.
            If TimAcceptBlink.Enabled = False Then
                BtnAccept.IsInvertView = False
                mIsStartAcceptBlink = True
                TimAcceptBlink.Enabled = True
            End If
        Else
            stopAcceptButtonBlink()
        End If
    End Sub

    ''' <summary>受付ボタンの点滅を停止します。</summary>
    Private Sub stopAcceptButtonBlink()
        ' Resets the inverted view, so the button ends in its normal look whatever phase the timer
        ' was in.
        TimAcceptBlink.Enabled = False
        BtnAccept.IsInvertView = False
        mIsStartAcceptBlink = False
    End Sub

    Private Sub traceActionLog(ByRef strName As String, evtAction As System.EventArgs)
        ' The short overload always asks for the full input snapshot.
        traceActionLog(strName, evtAction, True)
    End Sub
    ''' <summary>操作対象のコントロールを発見します。このサブルーチンを最初に呼び出すことをおすすめします。</summary>
    Private Sub traceActionLog(ByRef strName As String, evtAction As System.EventArgs, ByRef isGetInput As Boolean)
        ' With the constant off, nothing is built or written.
        If TRACE_ACTION_LOG = False Then Return

        Dim strTitle As String
        Dim strKeyInfo As String
        Dim strInputData As String
        Dim strLoggingLine As String

        '操作しているフォーム情報出力
        strTitle = Me.Text
        ' The title is the form caption, a space and strName, or strName alone when the caption is
        ' empty.
        If String.IsNullOrEmpty(strTitle) Then
            strTitle = strName
        Else
            strTitle &= " " & strName
        End If

        '押されたキーを取得
        strKeyInfo = String.Empty
        ' Only key events give key info. Modifiers are added in the fixed order Control, Alt,
        ' Shift and joined with "+". Ctrl+Shift+F5 gives "Control+Shift+F5", and a lone Shift
        ' press gives just "Shift" because a modifier KeyCode is skipped.
        If TypeOf evtAction Is KeyEventArgs Then
            With DirectCast(evtAction, KeyEventArgs)
                If .Control Then strKeyInfo = Keys.Control.ToString
                If .Alt Then
                    If strKeyInfo.Length > 0 Then strKeyInfo &= "+"
                    strKeyInfo &= Keys.Alt.ToString
                End If
                If .Shift Then
                    If strKeyInfo.Length > 0 Then strKeyInfo &= "+"
                    strKeyInfo &= Keys.Shift.ToString
                End If
                Select Case .KeyCode
                    Case Keys.Control, Keys.ControlKey, Keys.Alt, Keys.Menu, Keys.Shift, Keys.ShiftKey
                        '修飾キー単体での動作は無視する
                    Case Else
                        If strKeyInfo.Length > 0 Then strKeyInfo &= "+"
                        strKeyInfo &= .KeyCode.ToString
                End Select
            End With
        End If
        ' In CSV mode the label prefix is added even when no key was pressed, so the key field is
        ' always present.
        If Not String.IsNullOrEmpty(strKeyInfo) OrElse IsActionLogCSV Then
            strKeyInfo = "押下されたキーの種類" & vbTab & strKeyInfo
        End If

        '現在の入力内容を抽出
        strInputData = Me.traceActionLog_GetInputDataString(isGetInput)

        '出力文字列の初期設定
        strLoggingLine = Nothing
        ' Key info comes first, then input data, joined by CRLF. If both are empty the line stays
        ' Nothing.
        If Not String.IsNullOrEmpty(strKeyInfo) Then
            If String.IsNullOrEmpty(strLoggingLine) Then
                strLoggingLine = strKeyInfo
            Else
                strLoggingLine &= vbCrLf & strKeyInfo
            End If
        End If
        If Not String.IsNullOrEmpty(strInputData) Then
            If String.IsNullOrEmpty(strLoggingLine) Then
                strLoggingLine = strInputData
            Else
                strLoggingLine &= vbCrLf & strInputData
            End If
        End If
        ' Passes "," as the separator in CSV mode and an empty string otherwise.
        OutputFormActionLog(AppGlobal.User, strTitle, strLoggingLine, IIf(IsActionLogCSV, ",", "").ToString())
    End Sub


    ''' <summary>入力されたデータの文字列を返します。</summary>
    Private Function traceActionLog_GetInputDataString(ByRef isGetInput As Boolean) As String
        Dim voterData As String
        Dim inputData As String
        Dim electionData As String
        Dim otherData As String
        Dim dctElectionInfo As Dictionary(Of Integer, List(Of String))
        Dim strResult As String
        Dim strTemp As String
        Dim ctl As Control

        inputData = ""
        strResult = ""
        '選挙人の入力
        '=====================================================

        voterData = ""
        ' In DATA state or CSV mode, three display pairs are logged. Otherwise the group holds a
        ' single tab-prefixed "(表示なし)".
        If State = FormAcceptStateKind.DATA OrElse IsActionLogCSV Then
            voterData = traceActionLog_GetInputDataStringCreate(voterData, LblHPollsName, LblPollsName, "(表示なし)")
            ' GetVisibleControl chooses between the label and the text box. "(表示なし)" is logged
            ' when the chosen control is empty or hidden.
            voterData = traceActionLog_GetInputDataStringCreate(voterData, LblHNameKanji, GetVisibleControl(LblNameKanji, TxtNameKanji), "(表示なし)")
            voterData = traceActionLog_GetInputDataStringCreate(voterData, LblHSex, GetVisibleControl(LblSex, TxtSexName), "(表示なし)")
        Else
            voterData &= vbTab & "(表示なし)"
        End If
        strResult = traceActionLog_EditGroupData("選挙人の表示", voterData, strResult)


        '名簿番号の入力
        '=====================================================

        If Not isGetInput AndAlso Not IsActionLogCSV Then Return strResult

        ' Reached only when isGetInput is True or in CSV mode; otherwise just the voter group was
        ' returned. Each field is added when visible, or always in CSV mode.
        strTemp = String.Empty
        If TxtPollsCode.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblPollsCode, TxtPollsCode)
        End If
        If TxtBookNum.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblBookNum, TxtBookNum)
        End If
        If TxtPageNum.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblPageNum, TxtPageNum)
        End If
        If TxtLineNum.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblLineNum, TxtLineNum)
        End If
        If TxtSexCode.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblSexCode, TxtSexCode)
        End If
        If TxtExeDayID.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblExeDayID, TxtExeDayID)
        End If
        If TxtExecuteDay.Visible OrElse Me.IsActionLogCSV Then
            strTemp = traceActionLog_GetInputDataStringCreate(strTemp, LblExecuteDay, TxtExecuteDay)
        End If
        '名簿番号入力部の入力を追記
        strResult = traceActionLog_EditGroupData("名簿番号の入力", strTemp, strResult)

        '検索条件の入力
        '=====================================================

        'カナ氏名/漢字氏名は未検索状態の情報を排除する
        inputData = ""

        ' Kana name is always logged; the other fields depend on visibility or CSV mode.
        inputData = traceActionLog_GetInputDataStringCreate(inputData, LblHNameKana, TxtNameKana)
        If TxtNameKanji.Visible OrElse Me.IsActionLogCSV Then
            inputData = traceActionLog_GetInputDataStringCreate(inputData, LblHNameKanji, TxtNameKanji)
        End If
        '必ず表示されるため、条件は設定しない
        inputData = traceActionLog_GetInputDataStringCreate(inputData, LblHBirthday, TxtBirthday)
        If TxtSexName.Visible OrElse Me.IsActionLogCSV Then
            ' Calling ActionLostFocus converts the visible text before it is read, so the log
            ' shows the converted value. This changes the control itself.
            If TxtSexName.Visible Then
                'ラバーネットで変換された上で格納されているため変換処理
                TxtSexName.ActionLostFocus()
            End If
            inputData = traceActionLog_GetInputDataStringCreate(inputData, LblHSex, TxtSexName)
        End If

        If TxtAddress1.Visible OrElse Me.IsActionLogCSV Then
            ' Both address lines use LblHAddress, so they appear as two pairs with the same name.
            inputData = traceActionLog_GetInputDataStringCreate(inputData, LblHAddress, TxtAddress1)
        End If
        If TxtAddress2.Visible OrElse Me.IsActionLogCSV Then
            inputData = traceActionLog_GetInputDataStringCreate(inputData, LblHAddress, TxtAddress2)
        End If
        '検索条件の入力を追記
        strResult = traceActionLog_EditGroupData("検索条件の入力", inputData, strResult)

        '選挙の選択
        '=====================================================

        electionData = String.Empty

        '選挙の選択部分(選択状態)を列挙
        dctElectionInfo = traceActionLog_GetElectionInfo()

        ' With rows but no selection column, normal mode adds one note. CSV mode writes the note
        ' into every displayed election's entry, and the row loop below then overwrites the
        ' entries for rows it can map.
        If Me.DgvElectionList.RowCount > 0 Then
            If Not Me.isNeedElectionSelect Then
                If Not Me.IsActionLogCSV Then
                    electionData &= vbTab & "(選択列が表示されていません)"
                Else
                    For Each entry As InfoElectionState In Me.ElectionState
                        If dctElectionInfo.ContainsKey(entry.Election.ID) Then
                            dctElectionInfo(entry.Election.ID)(1) = "(選択列が表示されていません)"
                        End If
                    Next
                End If
            End If

            Dim strName As String
            Dim strValue As String
            Dim strSelect As String
            Dim intElectionId As Integer
            ' Each value is the colEnabled text plus "/選択あり", "/選択なし" or "/選択不可". A Nothing select
            ' cell counts as not selected.
            For Each row As DataGridViewRow In Me.DgvElectionList.Rows
                strName = CStr(row.Cells("colElection").Value)
                strValue = CStr(row.Cells("colEnabled").Value)
                If Me.isNeedElectionSelect Then
                    strSelect = "選択なし"
                    If row.Cells("colSelect").Value IsNot Nothing AndAlso CBool(row.Cells("colSelect").Value) Then
                        strSelect = "選択あり"
                    End If
                    strValue &= "/" & strSelect
                Else
                    strValue &= "/選択不可"
                End If

                If Me.IsActionLogCSV Then
                    ' Rows are mapped to ElectionState by row index, so the grid and ElectionState
                    ' must be in the same order. IDs not in the master dictionary are ignored.
                    intElectionId = Me.ElectionState(row.Index).Election.ID
                    If dctElectionInfo.ContainsKey(intElectionId) Then
                        dctElectionInfo(intElectionId)(1) = strValue
                    End If
                Else
                    electionData = traceActionLog_GetInputDataStringCreate(electionData, strName, strValue)
                End If
            Next
        Else
            ' In CSV mode with no rows, every entry keeps its default "(選挙が表示されていません)" status.
            If Not Me.IsActionLogCSV Then
                electionData &= vbTab & "(選挙が表示されていません)"
            End If
        End If

        ' CSV mode writes one pair per master election, whatever rows are shown, so the fields
        ' stay the same from row to row.
        If Me.IsActionLogCSV Then
            For Each entry As KeyValuePair(Of Integer, List(Of String)) In dctElectionInfo
                electionData = traceActionLog_GetInputDataStringCreate(electionData, entry.Value(0), entry.Value(1))
            Next
        End If

        '選挙の選択入力を追記
        strResult = traceActionLog_EditGroupData("選挙の選択", electionData, strResult)

        '受付関連の入力
        '=====================================================

        otherData = String.Empty

        ' Accept panel children are walked recursively by
        ' traceActionLog_GetInputDataStringOnControl.
        For Each ctl In PnlAccept.Controls
            otherData = traceActionLog_GetInputDataStringOnControl(ctl, otherData)
        Next
        '受付関連の入力を追記
        strResult = traceActionLog_EditGroupData("受付関連の入力", otherData, strResult)


        'その他の入力
        '=====================================================

        otherData = String.Empty

        ' Picks up top-level controls not handled above; function button sets and the listed
        ' panels and grid are skipped.
        For Each ctl In Me.Controls
            If Not TypeOf ctl Is FunctionButtonSet AndAlso
                Not ctl.Equals(PnlTitle) AndAlso
                Not ctl.Equals(PnlNumber) AndAlso
                Not ctl.Equals(PnlPersonal) AndAlso
                Not ctl.Equals(DgvElectionList) AndAlso
                Not ctl.Equals(PnlDetails) AndAlso
                Not ctl.Equals(PnlHomeDeputy) AndAlso
                Not ctl.Equals(PnlAccept) Then
                otherData = traceActionLog_GetInputDataStringOnControl(ctl, otherData)
            End If
        Next
        'その他の入力を追記
        strResult = traceActionLog_EditGroupData("その他の入力", otherData, strResult)

        ' Each non-empty group is its name followed by tab-prefixed pairs, and groups are
        ' separated by CRLF.
        Return strResult
    End Function

    Private Function traceActionLog_GetInputDataStringCreate(ByRef strResult As String, ByRef strName As String, ByRef strValue As String) As String
        ' Pair format is tab, name in 【】, then value. With an empty result, name "性別" and value
        ' "男" this gives vbTab & "【性別】男".
        Return strResult & vbTab & "【" & strName & "】" & strValue
    End Function
    Private Function traceActionLog_GetInputDataStringCreate(ByRef strResult As String, cntName As Control, cntValue As Control, Optional strValueForNullOrEmpty As String = "") As String
        Dim strName As String
        Dim strValue As String

        ' Excluded controls leave the accumulated text unchanged.
        If CtlLogExcept.Contains(cntValue) Then
            Return strResult
        End If

        '開発者意図を汲んで、取得情報から不要文字列を削去する
        If cntName Is Nothing Then
            ' Without a name control the value control's Name is used. Label text has CRLF,
            ' full-width and half-width spaces removed.
            strName = cntValue.Name
        Else
            strName = cntName.Text.Replace(vbCrLf, String.Empty).Replace("　", String.Empty).Replace(" ", String.Empty).Trim()
        End If

        ' Radio buttons and check boxes log "選択" only when both checked and visible, so a hidden
        ' checked control logs "未選択".
        If TypeOf cntValue Is RadioButton Then
            If DirectCast(cntValue, RadioButton).Checked AndAlso cntValue.Visible Then
                strValue = "選択"
            Else
                strValue = "未選択"
            End If
        ElseIf TypeOf cntValue Is CheckBox Then
            If DirectCast(cntValue, CheckBox).Checked AndAlso cntValue.Visible Then
                strValue = "選択"
            Else
                strValue = "未選択"
            End If
        ElseIf String.IsNullOrEmpty(cntValue.Text) OrElse cntValue.Visible = False Then
            strValue = strValueForNullOrEmpty
            If strValueForNullOrEmpty = "" Then
                If TypeOf cntValue Is ComboBox Then
                    strValue = "(未選択)"
                Else
                    strValue = "(未入力)"
                End If
            End If
        Else
            strValue = cntValue.Text
        End If
        Return traceActionLog_GetInputDataStringCreate(strResult, strName, strValue)
    End Function

    Private Function traceActionLog_GetElectionInfo() As Dictionary(Of Integer, List(Of String))
        '選挙マスタより選択肢を全選出
        Dim aryElection() As ElectionData = Nothing
        ' Every election returned from the master is seeded with its name and a "not shown"
        ' status, which later steps may overwrite. A duplicate ID would make Add throw.
        aryElection = AppGlobal.Election.GetElectionDataArray(Date.MinValue, ElectionListKind.NONE)

        Dim resultData As Dictionary(Of Integer, List(Of String))
        resultData = New Dictionary(Of Integer, List(Of String))
        For Each data As ElectionData In aryElection
            With data
                resultData.Add(.ID, New List(Of String)(New String() {.Name, "(選挙が表示されていません)"}))
            End With
        Next

        Return resultData
    End Function


    Private Function traceActionLog_EditGroupData(pGroupName As String, pGroupData As String, pResult As String) As String
        '情報の編集
        If Not String.IsNullOrEmpty(pGroupData) Then
            If Not String.IsNullOrEmpty(pResult) Then
                pResult &= vbCrLf
            End If
            pResult &= pGroupName & pGroupData
        End If
        Return pResult
    End Function


    Private Function traceActionLog_IsTargetControl(cntTarget As Control) As Boolean
        Dim blnResult As Boolean = False

        '情報抽出を不要とするコントロールであれば抜ける
        If CtlLogExcept.Contains(cntTarget) Then Return blnResult

        ' Normal mode logs only visible controls; CSV mode logs every control that is not
        ' excluded.
        If Not Me.IsActionLogCSV Then
            blnResult = cntTarget.Visible
        Else
            blnResult = True
        End If

        Return blnResult
    End Function

    Private Function traceActionLog_GetInputDataStringOnControl(ByRef cntTarget As Control, ByRef strResult As String) As String
        ' A hidden container in normal mode is skipped together with all of its children.
        If Not traceActionLog_IsTargetControl(cntTarget) Then Return strResult

        If TypeOf cntTarget Is TextBox Then
            Dim cntName As Control = Nothing
            If cntTarget.Parent IsNot Nothing Then
                '横の名称コントロールを取得する
                Dim cntWork = cntTarget.Parent.Controls("LblH" & cntTarget.Name.Substring(3, cntTarget.Name.Length - 3))
                If cntWork IsNot Nothing AndAlso TypeOf cntWork Is Label Then
                    cntName = cntWork
                End If
            End If
            Return traceActionLog_GetInputDataStringCreate(strResult, cntName, cntTarget)
        ElseIf TypeOf cntTarget Is ComboBox Then
            Dim cntName As Control = Nothing
            If cntTarget.Parent IsNot Nothing Then
                '横の名称コントロールを取得する
                Dim cntWork = cntTarget.Parent.Controls("LblH" & cntTarget.Name.Substring(3, cntTarget.Name.Length - 3))
                If cntWork IsNot Nothing AndAlso TypeOf cntWork Is Label Then
                    cntName = cntWork
                End If
            End If
            Return traceActionLog_GetInputDataStringCreate(strResult, cntName, cntTarget)
        ElseIf TypeOf cntTarget Is RadioButton Then
            ' Radio buttons and check boxes act as their own name control, so their Text becomes
            ' the logged name.
            Return traceActionLog_GetInputDataStringCreate(strResult, cntTarget, cntTarget)
        ElseIf TypeOf cntTarget Is CheckBox Then
            Return traceActionLog_GetInputDataStringCreate(strResult, cntTarget, cntTarget)
        End If

        ' Any other control is treated as a container and its children are visited in ascending
        ' TabIndex order. A leaf of another type adds nothing.
        Dim lstCntTarget As New List(Of Control)
        For Each ctl As Control In cntTarget.Controls
            lstCntTarget.Add(ctl)
        Next

        Dim lstTemp As List(Of Control)

        lstTemp = lstCntTarget.OrderBy(Function(ct) ct.TabIndex).ToList
        For Each ctl As Control In lstTemp
            strResult = traceActionLog_GetInputDataStringOnControl(ctl, strResult)
        Next

        Return strResult
    End Function
End Class
