' Implements the accept form's election-list and search behaviour. It colours and labels each
' election row for an execution date, and turns the search kind's bit flags into SQL WHERE and
' ORDER BY fragments. It also checks which elections are ticked before accepting, writes accept
' field values into the in-memory vote table, and adds or removes change and pre-click handlers on
' the form's controls. In actionSearch, each actionSearch_Check helper appends its condition to
' the same ByRef WHERE and ORDER strings before searchVoter runs with them. Election rows are
' matched to the election state arrays by index, so grid row order and array order must agree.
' Option Compare Text makes the = comparisons on strings here case-insensitive, while
' String.Equals calls stay ordinal.
Option Compare Text

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    ''' <summary>
    ''' 執行日の選挙リスト有効無効を設定する
    ''' </summary>
    ''' <param name="datDate">確認日付</param>
    ''' <param name="isUseDate">確認日付から如何にかかわらず</param>
    ''' <param name="staVoter">選挙人情報</param>
    ''' <param name="staElections">選挙リスト</param>
    ''' <remarks></remarks>
    Protected Overridable Function SetElectionEnabled(ByRef datDate As Date, ByRef isUseDate As Boolean, ByRef staVoter As InfoVoterState, ByRef staElections As InfoElectionState()) As Boolean
        Dim resData As Boolean = True
        Dim exeID As Integer
        ' The date is converted once with DateToInteger, and that same value is passed to
        ' GetElectionEnabled for every election in the loop.
        exeID = DateToInteger(datDate)
        Dim idx As Integer
        ' The loop index is used both for staElections and as the grid row index, so the grid
        ' needs at least as many rows as the array, in the same order.
        For idx = 0 To staElections.Length - 1
            Dim canAccept As Boolean
            Dim cantReason As PeriodKind
            Dim checkFromView As Boolean
            Dim canAcceptElectionColor As Color()
            Dim canAcceptElectionText As String
            ' A local declared without an initializer inside a VB loop keeps its value from the
            ' previous pass, so the three values are reset here for each election.
            canAccept = False : cantReason = PeriodKind.NONE : checkFromView = False
            ' The returned value becomes canAccept; the reason and view flags are then handed
            ' unchanged to the colour and text helpers, so all three outputs are judged from the
            ' same inputs.
            canAccept = GetElectionEnabled(exeID, isUseDate, staVoter, staElections(idx), canAccept, cantReason, checkFromView)
            ' The returned array is read as index 0 for the back colour and index 1 for the fore
            ' colour.
            canAcceptElectionColor = GetCanAcceptElectionColor(canAccept, cantReason, checkFromView)
            canAcceptElectionText = GetCanAcceptElectionText(canAccept, cantReason, checkFromView, staElections(idx).VoteState, staVoter.IsVoterEnabled, staElections(idx).IsElectionEnabled)
            ' Column 1 of the election grid holds the status text for the row.
            DgvElectionList(1, idx).Value = canAcceptElectionText
            DgvElectionList.Rows(idx).DefaultCellStyle.BackColor = canAcceptElectionColor(0)
            DgvElectionList.Rows(idx).DefaultCellStyle.ForeColor = canAcceptElectionColor(1)
            ' Selection colours are set equal to the normal ones, so a selected row still shows
            ' its status colouring instead of the grid's highlight.
            DgvElectionList.Rows(idx).DefaultCellStyle.SelectionBackColor = canAcceptElectionColor(0)
            DgvElectionList.Rows(idx).DefaultCellStyle.SelectionForeColor = canAcceptElectionColor(1)
        Next

        Return resData
    End Function
    Protected Sub ShowBallotDeliveryCount()
        ' The date starts as today, is replaced by AppGlobal.Election.OnlyExecuteDay when that is
        ' set, and then by KeyExecuteDay when that is set, so KeyExecuteDay wins when both differ
        ' from Date.MinValue, which marks "not set".
        Dim sysDate As Date = NowDateTime.Date
        '2016/06/22 外部日付をデバッグ確認用に使用　ここから
        If AppGlobal.Election.OnlyExecuteDay <> Date.MinValue Then
            sysDate = AppGlobal.Election.OnlyExecuteDay
        End If
        If KeyExecuteDay <> Date.MinValue Then
            sysDate = KeyExecuteDay
        End If
        '2016/06/22 外部日付をデバッグ確認用に使用　ここまで

        Dim formCount As 投票用紙交付数
        ' The dialog receives both the chosen date and the real current date, plus the form's
        ' theme and focus colours.
        formCount = New 投票用紙交付数(sysDate, NowDateTime.Date, ThemaColor, ThemaForeColor, ThemaFocusColor, _
                                      ThemaSubBackColor, ThemaSubForeColor, ThemaSubFocusColor, TextFocusBackColor, TextFocusForeColor)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly once the modal call returns.
        formCount.ShowDialog(Me)
        If Not formCount.IsDisposed Then
            formCount.Dispose()
        End If
        formCount = Nothing
        Return
    End Sub

    ''' <summary>
    ''' 画面表示項目の取得をする
    ''' </summary>
    ''' <param name="datVoter">出力データ</param>
    ''' <param name="datChanges">出力データ</param>
    ''' <param name="datVoteInfo">出力データ</param>
    ''' <param name="datTicket">出力データ</param>
    ''' <param name="staVoter">選挙人情報</param>
    ''' <param name="staElections">選挙リスト情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function ShowDataAccept(ByRef datVoter As DataRow, ByRef datChanges As DataTable, ByRef datVoteInfo As DataTable, ByRef datTicket As DataTable, _
                                                  ByRef staVoter As InfoVoterState, ByRef staElections As InfoElectionState(), ByRef intDefaultID As Integer) As Boolean
        ' Overridable so a derived form can supply the display logic; in this class it only
        ' reports success and leaves the ByRef arguments untouched.
        ShowDataAccept = True
        Exit Function
    End Function

    ''' <summary>
    ''' 年齢算出月を取得し年齢を表示する
    ''' </summary>
    ''' <param name="datVoter">選挙人名簿データ行</param>
    ''' <remarks></remarks>
    Protected Function ShowVoterAge(ByRef datVoter As DataRow) As Boolean
        ' Passing Nothing for the date control makes the base date come from the system time or
        ' the voter row's execution date.
        Return ShowVoterAge(datVoter, Nothing)
    End Function
    ''' <summary>
    ''' 年齢算出月を取得し年齢を表示する
    ''' </summary>
    ''' <param name="datVoter">選挙人名簿データ行</param>
    ''' <param name="ctlBaseDateText">日付計算用コントロール 検索では生年月日以外から呼ばれる</param>
    ''' <remarks></remarks>
    Protected Function ShowVoterAge(ByRef datVoter As DataRow, ByRef ctlBaseDateText As ControlBasisTextboxDate) As Boolean
        Dim resData As Boolean = True
        Try
            Dim datToday As Date
            Dim intAge As Integer
            ' Date.MinValue marks "no base date yet"; if the control text does not parse, it is
            ' set back to MinValue so the fallback below applies.
            datToday = Date.MinValue
            If Not ctlBaseDateText Is Nothing Then
                ' The text is trimmed and normalised by ActionDateControlLostFocus, the same
                ' treatment a date box gets on leaving focus, before it is parsed.
                If Not AppGlobal.Format.TryParseDate(AppGlobal.Format.ActionDateControlLostFocus(ctlBaseDateText.Text.Trim), datToday) Then
                    datToday = Date.MinValue
                End If
            End If
            If datToday = Date.MinValue Then
                ' Without a usable control date, the age is computed as of the day after
                ' SaveSystemTime when SystemBefore is on, otherwise as of the day after the row's
                ' 執行日.
                If AppGlobal.System.SystemBefore Then
                    datToday = SaveSystemTime.AddDays(1)
                Else
                    datToday = GetDate(datVoter.Item("執行日")).AddDays(1)
                End If
            End If
            intAge = GetDateIntAge(datVoter.Item("生年月日"), datToday)
            ' A negative age from GetDateIntAge leaves the label blank instead of showing a
            ' number.
            If intAge >= 0 Then
                LblAge.Text = intAge.ToString
            Else
                LblAge.Text = String.Empty
            End If

        Catch expErr As Exception
            ShowErrorBox(AppGlobal.User, "検索結果の表示中にエラーが発生しました。", expErr)
            resData = False
        End Try
        Return resData
    End Function


    ''' <summary>
    ''' プリンタ処理間のスリープ処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SleepPrintAction()
        SleepPrintAction(1)
    End Sub
    ''' <summary>
    ''' プリンタ処理間のスリープ処理 複数回指定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SleepPrintAction(ByVal intLoopCount As Integer)
        ' Counts below 1 are raised to 1, so at least one pause always happens.
        If intLoopCount < 1 Then
            intLoopCount = 1
        End If
        ' DoEvents runs once before and again after each sleep, so the UI keeps handling messages;
        ' a count of 3 gives three sleeps of PRINT_SLEEP milliseconds and four DoEvents calls.
        Application.DoEvents()
        For intLoop As Integer = 0 To intLoopCount - 1
            Threading.Thread.Sleep(PRINT_SLEEP)
            Application.DoEvents()
        Next
        Return
    End Sub


#Region "   受付処理の選挙リストチェック処理"
    ''' <summary>
    ''' 選択されている選挙は処理可能な選挙か
    ''' </summary>
    ''' <returns>選択されている選挙が受付処理可能な選挙か</returns>
    ''' <remarks></remarks>
    Private Function acceptCheckSelectElection() As Boolean
        ' Nothing means the caller does not want the list of selected row indexes.
        Return acceptCheckSelectElection(Nothing)
    End Function
    ''' <summary>
    ''' 選択されている選挙は処理可能な選挙か
    ''' </summary>
    ''' <param name="intSelectRows">処理可能な選挙のrowindex格納用</param>
    ''' <returns>選択されている選挙が受付処理可能な選挙か</returns>
    ''' <remarks></remarks>
    Private Function acceptCheckSelectElection(ByRef intSelectRows As ArrayList) As Boolean
        ' The list is cleared first, so it only ever holds rows from this call.
        If Not intSelectRows Is Nothing Then
            intSelectRows.Clear()
        End If
        ' When the form does not require an election selection, the check passes at once and the
        ' list stays empty.
        If Not AcceptNeedSelectElection Then
            Return True
        End If
        ' Committing the pending edit makes a checkbox the user just clicked show its new value in
        ' Cell.Value before the rows are read.
        DgvElectionList.CommitEdit(Nothing)
        For intRowIndex As Integer = 0 To DgvElectionList.Rows.Count - 1
            ' Column 0 is the checkbox column; only ticked rows are examined.
            If DirectCast(DgvElectionList.Rows(intRowIndex).Cells.Item(0).Value, Boolean) Then
                ' The first ticked row whose ElectionState is not enabled stops the scan, shows
                ' the message, empties the list and returns False, so True means every ticked row
                ' is enabled or none is ticked.
                If Not Me.ElectionState(intRowIndex).ShowEnabledState Then
                    DisableAcceptMessage()
                    If Not intSelectRows Is Nothing Then
                        intSelectRows.Clear()
                    End If
                    Return False
                ElseIf Not (intSelectRows Is Nothing) Then
                    intSelectRows.Add(intRowIndex)
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 受付処理不能な選挙が選択されていることを表示通知する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub DisableAcceptMessage()
        ' The accept button's caption is passed into the message so the text names the action that
        ' was refused.
        With BtnAccept
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF不可選挙選択, .Text)
        End With
        Return
    End Sub
#End Region
#Region "   受付処理の受付変更データ及び取消日時の書き込み"
    ''' <summary>
    ''' The three lists are parallel: intIDList(i) is an election ID, and strFieldsList(i) and
    ''' objValuesList(i) are ArrayLists of column names and values for that election. An empty ID
    ''' list returns False without touching the table.
    ''' </summary>
    Private Function acceptUpdateDataLocalSave(ByRef intIDList As ArrayList, _
                                               ByRef strFieldsList As ArrayList, ByRef objValuesList As ArrayList) As Boolean
        If intIDList.Count < 1 Then
            Return False
        End If
        Dim resData As Boolean = True
        Try
            Dim intDataCount As Integer
            Dim intElectionID As Integer
            Dim strFields As ArrayList
            Dim objValues As ArrayList
            For intLoop As Integer = 0 To intIDList.Count - 1
                intElectionID = DirectCast(intIDList.Item(intLoop), Integer)
                ' Int32.MinValue marks "no row found"; the search takes the first row for this
                ' election whose 取消日時 is null.
                intDataCount = Int32.MinValue
                For intVoteLoop As Integer = 0 To DataVoteInfo.Rows.Count - 1
                    If IsDBNull(DataVoteInfo.Rows(intVoteLoop).Item("取消日時")) AndAlso _
                       CInt(DataVoteInfo.Rows(intVoteLoop).Item("選挙ID")) = intElectionID Then
                        intDataCount = intVoteLoop
                        Exit For
                    End If
                Next
                ' With no uncancelled row for the election, a new row is appended and filled;
                ' columns not named in the field list keep their defaults.
                If intDataCount < 0 Then
                    DataVoteInfo.Rows.Add(DataVoteInfo.NewRow)
                    intDataCount = DataVoteInfo.Rows.Count - 1
                End If
                strFields = CType(strFieldsList.Item(intLoop), ArrayList)
                objValues = CType(objValuesList.Item(intLoop), ArrayList)
                DataVoteInfo.Rows(intDataCount).BeginEdit()
                For intValueLoop As Integer = 0 To strFields.Count - 1
                    ' Each field name must be a column of DataVoteInfo and the value list must be
                    ' at least as long as the name list; otherwise an exception ends the loop, and
                    ' the catch returns False with earlier elections already written.
                    DataVoteInfo.Rows(intDataCount).Item(DirectCast(strFields.Item(intValueLoop), String)) = objValues.Item(intValueLoop)
                Next
                DataVoteInfo.Rows(intDataCount).EndEdit()
                ' AcceptChanges marks the row Unchanged, so these edits live only in the in-memory
                ' table and are not seen as pending changes by a later update of it.
                DataVoteInfo.Rows(intDataCount).AcceptChanges()

                ' The name columns are refreshed after each election's row is written, not once at
                ' the end.
                GetVoterVoteInfoSetNameColumns(DataVoteInfo, False)
            Next
        Catch expErr As Exception
            resData = False
        End Try
        Return resData
    End Function
#End Region
#Region "   送付先住所判定"
    ''' <summary>
    ''' 送付先住所を使用する必要があるか
    ''' </summary>
    ''' <param name="strZip">送付先郵便番号</param>
    ''' <param name="strAddress1">送付先住所1</param>
    ''' <param name="strAddress2">送付先住所2</param>
    ''' <returns>Trueは送付先住所を使用する</returns>
    ''' <remarks></remarks>
    Private Function actionPrintSendAddress_IsAddressUse(ByRef strZip As String, ByRef strAddress1 As String, ByRef strAddress2 As String) As Boolean
        ' Nothing arguments are replaced with empty strings, and since they are ByRef, the
        ' caller's variables change too. The result is True when any of the three is longer than 3
        ' characters; a zip of "123" alone gives False, "1234" gives True.
        actionPrintSendAddress_IsAddressUse = False
        If strZip Is Nothing Then strZip = String.Empty
        If strAddress1 Is Nothing Then strAddress1 = String.Empty
        If strAddress2 Is Nothing Then strAddress2 = String.Empty
        actionPrintSendAddress_IsAddressUse = (strZip.Length > 3)
        If Not actionPrintSendAddress_IsAddressUse Then actionPrintSendAddress_IsAddressUse = (strAddress1.Length > 3)
        If Not actionPrintSendAddress_IsAddressUse Then actionPrintSendAddress_IsAddressUse = (strAddress2.Length > 3)
        Exit Function
    End Function
#End Region
#Region "   検索処理"
    ''' <summary>
    ''' 録検索処理を行う
    ''' </summary>
    ''' <param name="intSearchKind">検索処理種別</param>
    ''' <returns>検索処理が行われたか</returns>
    ''' <remarks>
    ''' BtnSearch_Click()から呼ばれることを想定している 処理途中にて検索条件が設定されていなかった場合エラー表示をする
    ''' </remarks>
    Private Function actionSearch(ByVal intSearchKind As Integer) As Boolean
        ' intSearchKind is a set of bit flags: 2 barcode, 4 roll number, 8 kana name, 16 family,
        ' 32 attribute, 64 family barcode, 128 person number. Each check appends to the shared
        ' strWhere and strOrder.
        Dim bolResults As Boolean = False
        Dim strWhere As String = String.Empty
        Dim strOrder As String = String.Empty
        Dim intElectionID As Integer = Int32.MinValue
        Dim bolCheckAttribute As Boolean = False

        ClearConditionKanjisimeiSex()
        ' The attribute condition is forced onto every search when AcceptAbsentDifferentAttr is
        ' off and SEARCH_選挙人属性1 is not empty.
        bolCheckAttribute = Not AppGlobal.System.AcceptAbsentDifferentAttr
        If bolCheckAttribute Then bolCheckAttribute = Not String.IsNullOrEmpty(SEARCH_選挙人属性1)
        Dim bolBarcodeSearch As Boolean = False
        ' Barcode is tried first; when it succeeds, every other input check is skipped, and when
        ' it fails, the remaining flags are processed with bolResults reassigned.
        If (intSearchKind And 2) = 2 Then
            bolResults = actionSearch_CheckBarcodeSearch(strWhere, strOrder, intElectionID)
            bolBarcodeSearch = bolResults
            If bolResults And bolCheckAttribute Then bolResults = actionSearch_CheckAttributeSearch(strWhere, strOrder)
        End If
        If Not bolBarcodeSearch Then
            ' Before any other condition is built, fields that do not belong to the requested
            ' search kind must be empty.
            bolResults = actionSearch_CheckOtherInput(intSearchKind)
            If bolResults And (intSearchKind And 4) = 4 Then
                bolResults = actionSearch_CheckNumberSearch(strWhere, strOrder)
            End If
            If bolResults And (intSearchKind And 8) = 8 Then
                bolResults = actionSearch_CheckKanaSearch(strWhere, strOrder)
            End If
            If bolResults And (intSearchKind And 16) = 16 Then
                bolResults = actionSearch_CheckFamilySearch(strWhere, strOrder)
            End If
            ' The attribute check runs either for flag 32 or because it was forced above, and each
            ' step runs only if all earlier steps succeeded.
            If bolResults And ((intSearchKind And 32) = 32 Or bolCheckAttribute) Then
                bolResults = actionSearch_CheckAttributeSearch(strWhere, strOrder)
            End If
            If bolResults And (intSearchKind And 64) = 64 Then
                bolResults = actionSearch_CheckFamilyBarcodeSearch(strWhere, strOrder)
            End If
            If bolResults And (intSearchKind And 128) = 128 Then
                bolResults = actionSearch_CheckPersonNumberSearch(strWhere, strOrder)
            End If
        End If

        ' Checks can all pass without adding a condition, for example when no roll number box is
        ' filled; an empty WHERE is reported as "no condition" rather than searching everything.
        If bolResults And strWhere.Length < 1 Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF条件未設定)
            bolResults = False
        End If
        If Not bolResults Then
            Return bolResults
        End If
        ' The later arguments compare the whole kind value, not single bits, so a combined kind
        ' such as 34 (2 plus 32) passes False for the barcode argument. On failure, focus returns
        ' to the default search control. The return value reflects only the validation, not the
        ' search result.
        If searchVoter(strWhere, strOrder, True, True, (intSearchKind <> 32), intElectionID, (intSearchKind = 16), (intSearchKind = 2), (intSearchKind = 64)) Then
            Refresh()
        Else
            SetDefaultSearchFocus()
        End If

        Return bolResults
    End Function
    ''' <summary>
    ''' 検索処理 選挙人属性 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckAttributeSearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Without a first attribute the search cannot be restricted, so it is refused with a
        ' message.
        If SEARCH_選挙人属性1.Length < 1 Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF検索不可画面属性)
            Return False
        End If

        If strSqlWhere.Length > 0 Then strSqlWhere &= " AND "
        ' With both attributes set, an IN list of the two quoted values is used; otherwise an
        ' equality on the first.
        If SEARCH_選挙人属性1.Length > 0 And SEARCH_選挙人属性2.Length > 0 Then
            strSqlWhere &= "d.[選挙人属性]IN(" & GetSqlStringValue(SEARCH_選挙人属性1) & "," & GetSqlStringValue(SEARCH_選挙人属性2) & ")"
        Else
            strSqlWhere &= "d.[選挙人属性]=" & GetSqlStringValue(SEARCH_選挙人属性1)
        End If
        ' Equals is an ordinal comparison that Option Compare Text does not affect. Attributes "3"
        ' and "4" are ordered by kana name; any other attribute uses the roll position order.
        If SEARCH_選挙人属性1.Equals("3") Or SEARCH_選挙人属性1.Equals("4") Then
            strSqlOrder = AddSqlOrderString(strSqlOrder, "d.[カナ氏名]ASC")
        Else
            strSqlOrder = AddSqlOrderString(strSqlOrder, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC,d.[選挙人属性]ASC")
        End If
        Return True
    End Function
    ''' <summary>
    ''' 検索処理 バーコード 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckBarcodeSearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String, ByRef intElectionID As Integer) As Boolean
        ' Nothing here means the form has no barcode box, so a barcode search is refused with a
        ' message.
        If mTxtBarcode Is Nothing Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF検索不可画面バーコード)
            Return False
        End If
        ' The shared checker is told whether this form's accept kind is 不在受理, and it may set
        ' intElectionID, which actionSearch passes on to searchVoter.
        Return CheckBarcodeSearch(mTxtBarcode, FORM_ACCEPT_KIND = AcceptKind.不在受理, strSqlWhere, strSqlOrder, intElectionID)
    End Function

    ''' <summary>
    ''' 検索処理 世帯 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckFamilySearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Int64.MinValue marks "no family code". The message differs depending on whether the form
        ' is in the DATA state or no voter is shown yet.
        If VoterFamilyCode = Int64.MinValue Then
            If State = FormAcceptStateKind.DATA Then
                AppGlobal.Msg.Show(Me, MessageID.SEARCHINF世帯検索不能)
            Else
                AppGlobal.Msg.Show(Me, MessageID.SEARCHINF世帯検索対象未表示)
            End If
            Return False
        End If
        If strSqlWhere.Length > 0 Then
            strSqlWhere &= " AND "
            strSqlOrder &= ","
        End If
        ' The family code is numeric, so it goes into the SQL unquoted via ToString.
        strSqlWhere &= "d.[世帯コード]=" & VoterFamilyCode.ToString
        strSqlOrder = AddSqlOrderString(strSqlOrder, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC")
        Return True
    End Function
    ''' <summary>
    ''' 検索処理 世帯バーコード 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckFamilyBarcodeSearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Under VB's = comparison, Nothing equals String.Empty, so a barcode that was never set is
        ' also rejected here.
        If VoterFamilyBarCode = String.Empty Then
            If State = FormAcceptStateKind.DATA Then
                AppGlobal.Msg.Show(Me, MessageID.SEARCHINF世帯検索不能)
            Else
                AppGlobal.Msg.Show(Me, MessageID.SEARCHINF世帯検索対象未表示)
            End If
            Return False
        End If
        If strSqlWhere.Length > 0 Then
            strSqlWhere &= " AND "
            strSqlOrder &= ","
        End If
        ' The family barcode is matched against column 予備４, quoted through GetSqlStringValue.
        strSqlWhere &= "d.[予備４]=" & GetSqlStringValue(VoterFamilyBarCode)
        strSqlOrder = AddSqlOrderString(strSqlOrder, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC")
        Return True
    End Function
    ''' <summary>
    ''' 検索処理 個人番号 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckPersonNumberSearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        Dim message As MessageID = MessageID.PERSONINFメモ
        Dim bolResults As Boolean = True
        Dim intNumber As Long = Int64.MinValue
        ' The person number must parse as a Long; on failure the box gets focus and the WHERE and
        ' ORDER strings are left unchanged.
        bolResults = AppGlobal.Format.TryParseLong((TxtPersonNumber.Text), intNumber)
        If Not bolResults Then
            message = MessageID.SEARCHINF名簿番号入力不正
            AppGlobal.Msg.Show(Me, message)
            TxtPersonNumber.Select()
        Else
            If strSqlWhere.Length > 0 Then
                strSqlWhere &= " AND "
            End If
            ' Because the value went through a Long parse, only its digits reach the SQL text.
            strSqlWhere &= "d.[個人番号]=" & intNumber.ToString
            strSqlOrder = AddSqlOrderString(strSqlOrder, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC")
        End If
        Return bolResults
    End Function
    ''' <summary>
    ''' 検索処理 カナ氏名 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckKanaSearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Delegates to the shared kana checker with the name, birthday, sex and address boxes;
        ' that checker decides the conditions and messages.
        Return CheckKanaSearch(Me, TxtNameKana, TxtBirthday, TxtNameKanji, TxtSexName, TxtAddress1, TxtAddress2, strSqlWhere, strSqlOrder)
    End Function
    ''' <summary>
    ''' 検索処理 名簿番号 検索の基本部分を行う
    ''' </summary>
    ''' <param name="strSqlWhere">SQLのWhere節部分</param>
    ''' <param name="strSqlOrder">SQLのOrder By節部分</param>
    ''' <returns>検索の実行</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckNumberSearch(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Conditions are built on a copy of the WHERE text, so a failed check leaves the caller's
        ' strSqlWhere unchanged.
        Dim strConditionOld As String = strSqlWhere
        Dim intErrNumber As Integer = -1
        Dim message As MessageID = MessageID.PERSONINFメモ
        ' numText and numItem are parallel lists: the textbox at index i is parsed as the item
        ' kind at the same index.
        Dim numText As ArrayList = getNumberTextboxArray()
        Dim numItem As ArrayList = getNumberItemListArray()
        Dim resStr As String
        For intLoop As Integer = 0 To numText.Count - 1
            resStr = CType(numText.Item(intLoop), TextBox).Text.Trim
            ' A filled box is turned into SQL; an empty box followed by a filled one is a gap.
            ' With box 0 filled, box 1 empty and box 2 filled, the loop stops at box 1 with 入力抜け.
            If resStr.Length > 0 Then
                If Not GetNumberSearchSql(DirectCast(numItem.Item(intLoop), BarcodeItemKind), resStr, strConditionOld) Then
                    intErrNumber = intLoop
                    message = MessageID.SEARCHINF名簿番号入力不正
                    Exit For
                End If
            ElseIf intLoop < numText.Count - 1 Then
                If CType(numText.Item(intLoop + 1), TextBox).Text.Trim.Length > 0 Then
                    intErrNumber = intLoop
                    message = MessageID.SEARCHINF名簿番号入力抜け
                    Exit For
                End If
            End If
        Next
        ' When no condition has been collected, True is returned without adding an ORDER clause,
        ' and actionSearch's empty-WHERE check reports the missing condition.
        If strConditionOld.Length < 1 Then Return True
        If intErrNumber >= 0 Then
            AppGlobal.Msg.Show(Me, message)
            CType(numText.Item(intErrNumber), TextBox).Select()
            Return False
        End If
        numText.Clear() : numItem.Clear()
        numText = Nothing : numItem = Nothing
        ' The roll position order is added, and only then does the copy replace the caller's
        ' WHERE.
        strSqlOrder = AddSqlOrderString(strSqlOrder, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC")
        strSqlWhere = strConditionOld
        Return True
    End Function
    ''' <summary>
    ''' 検索処理 その他項目 検索の基本部分を行う
    ''' </summary>
    ''' <param name="intSearchKind">検索処理種別</param>
    ''' <returns>検索の実行が行われていないならTrue</returns>
    ''' <remarks></remarks>
    Private Function actionSearch_CheckOtherInput(ByVal intSearchKind As Integer) As Boolean
        ' Kinds 16, 64 and 128, tested as whole values, skip this conflict check entirely.
        If intSearchKind = 16 Or intSearchKind = 64 Then
            Return True
        ElseIf intSearchKind = 128 Then
            Return True
        End If
        Dim itemText As String = Nothing
        Dim txtErrData As ControlBasisTextbox = Nothing
        ' Unless flag 4 is set, the roll-number and execution-date boxes must be empty; only the
        ' first filled one, in the order listed, is reported.
        If (intSearchKind And 4) <> 4 Then
            If TxtPollsCode.Text.Length > 0 Then
                txtErrData = TxtPollsCode
                itemText = LblPollsCode.Text
                ' An empty label falls back to a fixed item name, so the message always names a
                ' field.
                If itemText.Length < 1 Then itemText = "投票区コード"
            ElseIf TxtBookNum.Text.Length > 0 Then
                txtErrData = TxtBookNum
                itemText = LblBookNum.Text
                If itemText.Length < 1 Then itemText = "簿冊番号"
            ElseIf TxtPageNum.Text.Length > 0 Then
                txtErrData = TxtPageNum
                itemText = LblPageNum.Text
                If itemText.Length < 1 Then itemText = "頁番号"
            ElseIf TxtLineNum.Text.Length > 0 Then
                txtErrData = TxtLineNum
                itemText = LblLineNum.Text
                If itemText.Length < 1 Then itemText = "行番号"
            ElseIf TxtSexCode.Text.Length > 0 Then
                txtErrData = TxtSexCode
                itemText = LblSexCode.Text
                If itemText.Length < 1 Then itemText = "性別"
            ElseIf TxtExeDayID.Text.Length > 0 Then
                txtErrData = TxtExeDayID
                itemText = LblExeDayID.Text
                If itemText.Length < 1 Then itemText = "執行日ID"
            ElseIf TxtExecuteDay.Text.Length > 0 Then
                txtErrData = TxtExecuteDay
                itemText = LblExecuteDay.Text
                If itemText.Length < 1 Then itemText = "執行日"
            End If
        End If
        ' The name and birthday boxes are checked only when flag 8 is absent and no earlier
        ' conflict was found.
        If (intSearchKind And 8) <> 8 AndAlso itemText Is Nothing Then
            If TxtNameKana.Text.Length > 0 Then
                txtErrData = TxtNameKana
                itemText = LblHNameKana.Text
                If itemText.Length < 1 Then itemText = "カナ氏名"
            ElseIf TxtNameKanji.Text.Length > 0 Then
                txtErrData = TxtNameKanji
                itemText = LblHNameKanji.Text
                If itemText.Length < 1 Then itemText = "漢字氏名"
            ElseIf TxtBirthday.Text.Length > 0 Then
                txtErrData = TxtBirthday
                itemText = LblHBirthday.Text
                If itemText.Length < 1 Then itemText = "生年月日"
            End If
        End If
        ' A conflict shows the offending field's name and moves focus to it, and the function
        ' returns False; True means nothing conflicts.
        If Not itemText Is Nothing Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF入力不可項目入力済み, itemText)
            txtErrData.Select()
        End If
        Return itemText Is Nothing
    End Function

    ''' <summary>
    ''' 受付入力項目に変更通知イベントを追加する
    ''' </summary>
    ''' <param name="bolAddHandler">Trueならイベント追加</param>
    ''' <param name="pnlControl">変更通知イベントを追加するコントロールコレクション</param>
    ''' <remarks></remarks>
    Private Sub addAcceptInputControlEvent(ByRef bolAddHandler As Boolean, Optional ByRef pnlControl As Control = Nothing)
        ' Starts at PnlAccept and recurses into controls that are not input controls, so nested
        ' panels are covered; input controls are not searched for children.
        If pnlControl Is Nothing Then pnlControl = PnlAccept
        Dim cntControlItem As Control
        Dim cmbBackup As ControlBasisCombobox
        For Each cntControlItem In pnlControl.Controls
            If Not cntControlItem.Equals(BtnAccept) Then
                If TypeOf cntControlItem Is IControlInputBasis Then
                    ' Only input controls with NeedValue get a handler, and BtnAccept is skipped
                    ' by the check above.
                    If DirectCast(cntControlItem, IControlInputBasis).NeedValue Then
                        If TypeOf cntControlItem Is ControlBasisCombobox Then
                            cmbBackup = CType(cntControlItem, ControlBasisCombobox)
                            If bolAddHandler Then
                                ' A DropDownList combo is watched through SelectedIndexChanged,
                                ' and an editable combo through TextChanged. Removal picks the
                                ' event from the current DropDownStyle, so the style must be the
                                ' same as when the handler was added.
                                If cmbBackup.DropDownStyle = _
                                   ComboBoxStyle.DropDownList Then
                                    AddHandler cmbBackup.SelectedIndexChanged, AddressOf AcceptInputControl_Changed
                                Else
                                    AddHandler cmbBackup.TextChanged, AddressOf AcceptInputControl_Changed
                                End If
                            ElseIf cmbBackup.DropDownStyle = _
                                   ComboBoxStyle.DropDownList Then
                                RemoveHandler cmbBackup.SelectedIndexChanged, AddressOf AcceptInputControl_Changed
                            Else
                                RemoveHandler cmbBackup.TextChanged, AddressOf AcceptInputControl_Changed
                            End If
                        ElseIf TypeOf cntControlItem Is ControlBasisTextbox Then
                            ' Calling with True twice adds the handler twice, so adds and removes
                            ' must be paired.
                            If bolAddHandler Then
                                AddHandler DirectCast(cntControlItem, ControlBasisTextbox).TextChanged, AddressOf AcceptInputControl_Changed
                            Else
                                RemoveHandler DirectCast(cntControlItem, ControlBasisTextbox).TextChanged, AddressOf AcceptInputControl_Changed
                            End If
                        ElseIf TypeOf cntControlItem Is ControlBasisRadioButton Then
                            If bolAddHandler Then
                                AddHandler DirectCast(cntControlItem, ControlBasisRadioButton).CheckedChanged, AddressOf AcceptInputControl_Changed
                            Else
                                RemoveHandler DirectCast(cntControlItem, ControlBasisRadioButton).CheckedChanged, AddressOf AcceptInputControl_Changed
                            End If
                        End If
                    End If
                Else
                    Me.addAcceptInputControlEvent(bolAddHandler, cntControlItem)
                End If
            End If
        Next
        Return
    End Sub
    ''' <summary>
    ''' 一般ボタンに共通イベントを追加する
    ''' </summary>
    ''' <param name="bolAddHandler">イベント追加ならTrue</param>
    ''' <remarks></remarks>
    Private Sub addCommonButtonEvent(ByRef bolAddHandler As Boolean)
        ' Six fixed buttons get Button_PreClick directly, then the panel scan below covers the
        ' other buttons in PnlDetails and PnlAccept.
        If bolAddHandler Then
            AddHandler BtnSearch.PreClick, AddressOf Button_PreClick
            AddHandler BtnAccept.PreClick, AddressOf Button_PreClick
            AddHandler BtnFamily.PreClick, AddressOf Button_PreClick
            AddHandler BtnHomeDeputyClose.PreClick, AddressOf Button_PreClick
            AddHandler BtnElectionListWide.PreClick, AddressOf Button_PreClick
            AddHandler BtnElectionListNarrow.PreClick, AddressOf Button_PreClick
        Else
            RemoveHandler BtnSearch.PreClick, AddressOf Button_PreClick
            RemoveHandler BtnAccept.PreClick, AddressOf Button_PreClick
            RemoveHandler BtnFamily.PreClick, AddressOf Button_PreClick
            RemoveHandler BtnHomeDeputyClose.PreClick, AddressOf Button_PreClick
            RemoveHandler BtnElectionListWide.PreClick, AddressOf Button_PreClick
            RemoveHandler BtnElectionListNarrow.PreClick, AddressOf Button_PreClick
        End If
        addCommonButtonEvent(Me.PnlDetails, bolAddHandler)
        addCommonButtonEvent(Me.PnlAccept, bolAddHandler)
        Return
    End Sub
    ''' <summary>
    ''' 一般ボタンに共通イベントを追加する
    ''' </summary>
    ''' <param name="cntParent">イベントハンドラ追加コントロール</param>
    ''' <param name="bolAddHandler">イベント追加ならTrue</param>
    ''' <remarks></remarks>
    Private Sub addCommonButtonEvent(ByRef cntParent As Control, ByRef bolAddHandler As Boolean)
        Dim cntControlItem As Control
        Dim cmbBackup As ControlBasisButton
        For Each cntControlItem In cntParent.Controls
            If TypeOf cntControlItem Is ControlBasisButton Then
                ' BtnFamily and BtnAccept are excluded here, because the overload above handles
                ' them explicitly.
                If Not cntControlItem.Equals(BtnFamily) And Not cntControlItem.Equals(BtnAccept) Then
                    cmbBackup = CType(cntControlItem, ControlBasisButton)
                    If bolAddHandler Then
                        AddHandler cmbBackup.PreClick, AddressOf Button_PreClick
                    Else
                        RemoveHandler cmbBackup.PreClick, AddressOf Button_PreClick
                    End If
                End If
            Else
                ' Only non-button controls are searched recursively.
                addCommonButtonEvent(cntControlItem, bolAddHandler)
            End If
        Next
        Return
    End Sub
#End Region

    Private Sub changeElectionListSelect(ByRef bolChecked As Boolean, ByRef staElections As InfoElectionState())
        ' Int32.MinValue marks "no selected checkbox cell"; only the first row whose column 0 cell
        ' is selected is tracked.
        Dim selectCount As Integer = Int32.MinValue
        For intLoop As Integer = 0 To DgvElectionList.Rows.Count - 1
            If DgvElectionList.Rows(intLoop).Cells(0).Selected Then
                selectCount = intLoop
                ' When the grid has more than two columns, the selection moves to column 1 of the
                ' same row, and the checkbox cell is then deselected before the values change.
                If 1 < DgvElectionList.Columns.Count - 1 Then
                    DgvElectionList.Rows(intLoop).Cells(1).Selected = True
                End If
                DgvElectionList.Rows(intLoop).Cells(0).Selected = False
                Exit For
            End If
        Next
        ' Unchecking clears every row. Checking sets only rows whose election is enabled, and
        ' disabled rows keep their current value. staElections needs at least as many entries as
        ' grid rows.
        For intCheckLoop As Integer = 0 To DgvElectionList.Rows.Count - 1
            If Not bolChecked Then
                DgvElectionList.Rows(intCheckLoop).Cells(0).Value = False
            ElseIf staElections(intCheckLoop).ShowEnabledState Then
                DgvElectionList.Rows(intCheckLoop).Cells(0).Value = True
            End If
        Next
        ' The checkbox cell that was selected before the change is selected again afterwards.
        If selectCount <> Int32.MinValue Then
            DgvElectionList.Rows(selectCount).Cells(0).Selected = True
        End If
    End Sub

End Class
