' Decides, after a voter search, whether the current acceptance screen may go on with that person,
' and shows explanatory messages on the way when asked to. SearchVoterShowMessage runs a fixed
' series of gates: restriction attributes, voted state, disabled-voter attributes, all elections
' disabled, per-election date eligibility with a combined moved-out message, restore history,
' move-out checks, and screen-specific redirection. The first gate that fails returns False, and
' some of them also set the ByRef isLockAcceptButton. The checks read the form's Index,
' AcceptNeedSelectElection and IsEnabledAcceptAbsence, and they write NeedContinuing. Option
' Compare Text makes the string Select Case on CodeAttribute compare as text.
Option Compare Text

Imports Mirenia.PublicConstParam

Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents

#Region "グローバル変数"
    '基準日時

    '投票区情報

    Protected MESSAGE_ENABLED_書類呈示引続居住証明 As Boolean '書類呈示引続居住証明「有」メッセージの表示・非表示
    ''' <summary>
    ''' Reset to False on every call. It is set only when election selection is required, an
    ''' in-prefecture move predates the input date or today, and a prefectural election is present.
    ''' Even then it copies MESSAGE_ENABLED_書類呈示引続居住証明, so it can be True only when that flag is
    ''' True.
    ''' </summary>
    Protected NeedContinuing As Boolean                        '書類呈示引続居住証明対象者

#End Region

#Region "処理"

    ''' <summary>
    ''' 選挙人検索後の処理
    ''' </summary>
    ''' <param name="staVoter">対象人情報</param>
    ''' <param name="staElections">対象人が対象とする全選挙情報</param>
    ''' <param name="lngPersonNumber">対象人の人番</param>
    ''' <param name="strListKindCode">参照した選挙人名簿種別</param>
    ''' <param name="datExecuteDay">方式日付</param>
    ''' <param name="datVoteInfo">投票情報</param>
    ''' <param name="txtDate">入力日付</param>
    ''' <param name="isShowMessage">判定によるメッセージを表示するか否か</param>
    ''' <param name="isLockAcceptButton">受付ボタンを使用不可にするか否か</param>
    ''' <returns>受付者として使用可能な場合Trueを返す。１つでも使用不可な選挙がある場合Falseを返す。</returns>
    Protected Function SearchVoterShowMessage(ByRef staVoter As InfoVoterState, _
                                              ByRef staElections() As InfoElectionState, _
                                              ByRef lngPersonNumber As Long, _
                                              ByRef strListKindCode As String, _
                                              ByRef datExecuteDay As Date, _
                                              ByRef datVoteInfo As DataTable, _
                                              ByRef txtDate As ControlBasisTextboxDate, _
                                              ByRef isShowMessage As Boolean, _
                                              ByRef isLockAcceptButton As Boolean) As Boolean

        Dim NowDate As Date                             '本日
        Dim InputDate As Date                           '入力日
        Dim NowDateInt As Integer                       '本日(数値型）
        Dim InputDateInt As Integer                     '入力日(数値型）

        Dim strVotedMessage As String                   '投票済みメッセージ

        Dim isAllDisenabled As Boolean                   '全選挙使用不可
        ' Set to True just before the per-election date loop. It stays True only if no election
        ' passes both the voter-side and the election-side date checks, and later gates rely on
        ' it.
        Dim isAllElectionsDateDisabled As Boolean = False    '全選挙使用不可能日付
        Dim isNoneSelectElections As Boolean = False

        ' Restriction attributes are checked first and end processing at once. The button is
        ' locked and False is returned whether or not a message is shown.
        If staVoter.HasRestrictAccept Then
            '受付不可属性が存在する場合

            If isShowMessage Then
                '受付場所制限をメッセージ表示するフラグがTrueの場合

                Select Case staVoter.RestrictAccept

                    Case PeriodKind.受付可能端末行政区外

                        Dim strBoundless As String = MstConstituency.GetWardNameFromPolls(staVoter.CodePolls)

                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF端末受付不可管轄区, AcceptText, strBoundless)

                    Case PeriodKind.受付可能端末開票区外

                        Dim strBoundless As String = MstConstituency.GetCountingNameFromPolls(staVoter.CodePolls)

                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF端末受付不可管轄区, AcceptText, strBoundless)

                    ' Joins every acceptable place name with "・". For example, names A and B give
                    ' "A・B" as the last message argument.
                    Case PeriodKind.受付可能開票区外

                        Dim strBoundlessArray() As String = MstConstituency.GetCanAcceptNames(staVoter.CodePolls)
                        Dim strBoundless As String = String.Join("・", strBoundlessArray)

                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付場所受付不可開票区, _
                                           MstConstituency.GetAcceptName(AppGlobal.Terminal.AcceptPlaceCode), _
                                           AcceptText, strBoundless)

                    Case PeriodKind.その他

                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし)

                    ' An unlisted restriction kind shows nothing, but it still locks the button
                    ' and returns False.
                    Case Else
                End Select

            End If

            ' isLockAcceptButton is ByRef, so the caller sees the lock request.
            isLockAcceptButton = True

            Return False

        End If

        '投票済みの選挙が存在する場合は、投票済みメッセージを取得
        strVotedMessage = searchVoterShowMessage_GetVotedState(staVoter, staElections, datVoteInfo)

        '投票済みメッセージが存在した場合
        If Not String.IsNullOrEmpty(strVotedMessage) Then
            ' The voted message is only informational. Unlike the restriction gate, processing
            ' goes on after it.
            If isShowMessage Then
                AppGlobal.Msg.Show(Me, strVotedMessage, MessageID.PERSONINF受付済)
            End If
        End If

        '全ての選挙が使用不可であればTrue
        isAllDisenabled = CheckAllElectionDisenabled(staElections)
        ' The branch for a disabled voter tests the kinds in a fixed order, and the first kind
        ' present decides the message. Every matching kind locks the button and returns False.
        If Not staVoter.IsVoterEnabled Then
            '選挙人が、有権者なしの属性を持つ場合

            If staVoter.HasKind(PeriodKind.受付可能端末行政区外) Then
                '行政区外コードが存在する場合

                If isShowMessage Then
                    Dim strBoundless As String = MstConstituency.GetWardNameFromPolls(staVoter.CodePolls)
                    AppGlobal.Msg.Show(Me, MessageID.SEARCHINF端末受付不可管轄区, AcceptText, strBoundless)
                End If

                isLockAcceptButton = True
                Return False

            ElseIf staVoter.HasKind(PeriodKind.受付可能端末開票区外) Then
                '開票区外コードが存在する場合

                If isShowMessage Then
                    Dim strBoundless As String = MstConstituency.GetCountingNameFromPolls(staVoter.CodePolls)
                    AppGlobal.Msg.Show(Me, MessageID.SEARCHINF端末受付不可管轄区, AcceptText, strBoundless)
                End If

                isLockAcceptButton = True
                Return False

            ElseIf staVoter.HasKind(PeriodKind.受付可能開票区外) Then
                '開票区外コードが存在する場合

                If isShowMessage Then
                    Dim strBoundlessArray() As String = MstConstituency.GetCanAcceptNames(staVoter.CodePolls)
                    AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付場所受付不可開票区, _
                                        MstConstituency.GetAcceptName(AppGlobal.Terminal.AcceptPlaceCode), _
                                        AcceptText, String.Join("・", strBoundlessArray))
                End If

                isLockAcceptButton = True
                Return False

            ElseIf staVoter.HasKind(PeriodKind.属性不一致) Then

                ' The attribute-mismatch message depends on the screen category, tested in this
                ' order. If no category matches, nothing is locked here, and control falls through
                ' to the election-selection checks.
                If FormIndexOperate.Is不在交付(Index) Then
                    '不在者投票関連の画面の場合

                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.PERSONINF属性不一致交付)
                    End If

                    isLockAcceptButton = True
                    Return False

                ElseIf FormIndexOperate.Is不在受理船員(Index) Then
                    '不在者投票(船員)関連の画面の場合

                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.PERSONINF属性不一致受理船員)
                    End If

                    isLockAcceptButton = True
                    Return False

                ElseIf Index = 424 Then
                    '不在者投票(南極)の場合

                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.PERSONINF属性不一致受理南極)
                    End If

                    isLockAcceptButton = True
                    Return False

                ElseIf FormIndexOperate.Is不在受理(Index) Then
                    '不在者投票関連の画面の場合

                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.PERSONINF属性不一致受理一般)
                    End If

                    isLockAcceptButton = True
                    Return False
                End If

            End If

            ' Only screens that need elections chosen in advance check whether anything is
            ' selectable. Otherwise the disabled voter is rejected below without a message.
            If AcceptNeedSelectElection Then
                '選挙の事前選択が必要な場合は、選挙を選択済みであるか否か
                isNoneSelectElections = isAllDisenabled

                ' When not everything is disabled, the voter still counts as having no selection
                ' unless at least one election has ShowEnabledState. For example, three elections
                ' all with ShowEnabledState False leave isNoneSelectElections True.
                If Not isAllDisenabled Then

                    isNoneSelectElections = True

                    For intCnt As Integer = 0 To staElections.Length - 1
                        If staElections(intCnt).ShowEnabledState Then
                            isNoneSelectElections = False
                            Exit For
                        End If
                    Next
                End If

                If isAllDisenabled OrElse isNoneSelectElections Then
                    '全選挙使用不可の場合

                    If isShowMessage Then

                        ' Any election whose state is not 期日前 triggers the generic message. Only
                        ' when every election is 期日前, or the array is empty, does index 430 get
                        ' its own message.
                        For intCnt As Integer = 0 To staElections.Length - 1
                            If staElections(intCnt).VoteState <> VoteStateKind.期日前 Then
                                searchVoterShowMessage_ShowAllDisenabledMessage()
                                Return False
                            End If
                        Next

                        If Index = 430 Then
                            '不在返票(本籍外)かつ、期日前投票済みであれば固有メッセージを表示
                            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF投票済み返票)
                        Else
                            searchVoterShowMessage_ShowAllDisenabledMessage()
                        End If

                    End If

                    ' Returns False whether or not a message was shown.
                    Return False

                End If
            End If

            ' A disabled voter continues only when selection is required and not all elections are
            ' disabled. Both operands of Or are always evaluated.
            If isAllDisenabled Or Not AcceptNeedSelectElection Then
                '対象選挙が一つも見つからない場合

                Return False

            End If

        End If

        ' The same all-disabled handling also applies to enabled voters. When selection is not
        ' required, it returns False silently.
        If isAllDisenabled Then
            '全選挙使用不可の場合

            If AcceptNeedSelectElection Then

                If isShowMessage Then

                    For intCnt As Integer = 0 To staElections.Length - 1
                        If staElections(intCnt).VoteState <> VoteStateKind.期日前 Then
                            searchVoterShowMessage_ShowAllDisenabledMessage()
                            Return False
                        End If
                    Next

                    If Index = 430 Then
                        '不在返票(本籍外)かつ、期日前投票済みであれば固有メッセージを表示
                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF投票済み返票)
                    Else
                        searchVoterShowMessage_ShowAllDisenabledMessage()
                    End If
                End If
            End If


            Return False
        End If

        '20141215 追加開始　Mantis：13718
        Select Case staVoter.CodeAttribute
            ' For these attribute codes on the listed screens, a warning is shown, but nothing
            ' returns. The checks that follow still run.
            Case "2", "5"
                '南極地域派遣隊員及び南極観測船乗組員は不在者投票のみ許可
                If FormIndexOperate.Is投票受付(Index) Or _
                   FormIndexOperate.Is入場券再発行(Index) Or _
                   Index = 400 Or _
                   FormIndexOperate.Is不在交付(Index) Then

                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.PERSONINF書類呈示船員南極)
                    End If

                End If
        End Select
        '20141215 追加終了　Mantis：13718


        NowDate = NowDateTime.Date
        ' If GetInputDate yields Date.MinValue, today's date is used, so later comparisons always
        ' have a real date.
        InputDate = GetInputDate(txtDate)
        If InputDate = Date.MinValue Then InputDate = NowDate
        ' The integer forms are the values passed to every later date check, move-date comparison
        ' and registration-date comparison.
        NowDateInt = DateToInteger(NowDate)
        InputDateInt = DateToInteger(InputDate)

        Dim MessageMoved As String = String.Empty
        '画面固有ここから

        '「転出を行ったが、転出先から証明書が到着していない者の受付・証明書交付を許可しない」場合のメッセージ
        '判定準備
        Dim isAcceptMovedNoneMessage As Boolean = AppGlobal.System.AcceptMovedNoneMessage
        ' The moved-out message needs three things together: the system setting, a screen accepted
        ' by isAcceptMovedNoneMessageForm, and a voter who is enabled and has moved.
        If isAcceptMovedNoneMessage Then
            isAcceptMovedNoneMessage = isAcceptMovedNoneMessageForm()
            If isAcceptMovedNoneMessage Then
                isAcceptMovedNoneMessage = (staVoter.IsVoterEnabled AndAlso staVoter.IsMoved)
            End If
        End If

        '選挙全てで使用不可で有ればメッセージ表示
        isAllElectionsDateDisabled = True '全選挙のVoteTypeName.Outの翌日以降が使用不可であればTrue
        ' For each election, checks the voter-side period first and then the election-side date.
        ' It also gathers the names of elections blocked by a move-out.
        For intCnt As Integer = 0 To staElections.Length - 1

            Dim isDateEnabled As Boolean = False
            Dim kindOfPeriod As PeriodKind = PeriodKind.NONE

            ' kindOfPeriod is read after this call, both by IsVoterEnabledSpecialCase and by the
            ' move-out Select below.
            isDateEnabled = staVoter.IsDateEnabled(staElections(intCnt).Election.WorkKindCode, _
                                                   InputDateInt, isDateEnabled, kindOfPeriod, Index)

            '選挙使用期間によるチェック
            If Not isDateEnabled Then

                '選挙が使用不可能だった場合、例外条件を判定
                'periodKind設定 事前準備にて転出情報をセットバックする
                isDateEnabled = IsVoterEnabledSpecialCase(kindOfPeriod)

            End If

            ' Clears the all-disabled flag only when the voter-side check, or its special case,
            ' and the election's own date check both pass.
            If isDateEnabled AndAlso staElections(intCnt).IsDateEnabled(InputDateInt) Then
                '対象選挙が存在する場合

                isAllElectionsDateDisabled = False

            End If

            If isAcceptMovedNoneMessage Then

                ' For moved voters, eligibility is checked again with the election-specific
                ' overload, which also takes kindOfPeriod and the screen Index.
                If isDateEnabled Then
                    'isAcceptMovedNoneMessageがTrue＝転出中の人が、入力日以前していて、
                    '選挙が対象である場合
                    isDateEnabled = staElections(intCnt).IsDateEnabled(InputDateInt, _
                                 kindOfPeriod, Index)

                End If

                ' Elections still ineligible are added to the combined message, unless
                ' isAcceptableElectionByForm excludes them for this screen.
                If Not isDateEnabled Then
                    '転出中で、転出入選挙中であれば該当選挙集約メッセージへ追加

                    If Not isAcceptableElectionByForm(staElections(intCnt)) Then Continue For

                    Select Case kindOfPeriod
                        Case PeriodKind.県外転出, PeriodKind.県内転出, PeriodKind.国外転出
                            'メッセージ　↓(選挙名)←この文字列を下に集約表示する。
                            MessageMoved &= "↓　" & staElections(intCnt).Election.OfficialName
                    End Select


                End If
            End If
        Next

        '↑選挙選択画面にて選挙種類の選択に合わせ('↓'以下を)処理を変える場合の共通処理作成先
        '転出入選挙中有のメッセージ
        If isAcceptMovedNoneMessage AndAlso Not String.IsNullOrEmpty(MessageMoved) Then
            '一つ以上、該当選挙が存在する
            If isShowMessage Then
                AppGlobal.Msg.Show(Me, "↓" & MessageMoved, MessageID.PERSONINF転出受付不能あり)
            End If

        End If

        ' With restore history, the first election outside its date range shows one message,
        ' chosen by ActiveRestorIndex. Values other than 0 or 1 show nothing.
        If staVoter.HasRestor Then
            '再転入回復履歴が存在


            For intCnt As Integer = 0 To staElections.Length - 1 '投票者登録日によるチェック

                If Not staElections(intCnt).IsDateEnabled(InputDateInt) Then
                    '対象選挙が投票者登録日外の場合

                    If Not isShowMessage Then
                        ' Without messages this loop has nothing else to do, so it stops at once.
                        Exit For
                    End If

                    Select Case staVoter.ActiveRestorIndex
                        Case 0
                            '再転入回復時のメッセージを表示
                            AppGlobal.Msg.Show(Me, MessageID.PERSONINF再転入回復日あり, GetDateIntJP(staVoter.ActiveRestor))
                        Case 1
                            '再転入時のメッセージを表示
                            AppGlobal.Msg.Show(Me, MessageID.PERSONINF再転入日あり, GetDateIntJP(staVoter.ActiveRestor))

                    End Select
                    ' Only one restore message is shown, however many elections are out of range.
                    Exit For

                End If

            Next

        End If

        If isShowMessage Then
            ' Only indexes 100 and 102 show the last voting date. Integer.MinValue from
            ' GetLatestEnabledDate4Months means there is no date, and it is formatted as "M月d日".
            If Index = 100 OrElse Index = 102 Then

                Dim date4Month As Integer = staVoter.GetLatestEnabledDate4Months(staElections)
                If date4Month <> Integer.MinValue Then
                    AppGlobal.Msg.Show(Me, MessageID.SEARCHINF４抹最終投票日, GetDateIntJP(date4Month, "M月d日", EraNameTextKind.NORMAL))
                End If

            End If
        End If

        ' Rejects the voter only when all of these hold: selection is required, no election passed
        ' the date checks, the voter has the 投票者登録日外 kind, and the input date is before
        ' RegistrationDate.
        If AcceptNeedSelectElection Then
            If isAllElectionsDateDisabled Then
                If staVoter.HasKind(PeriodKind.投票者登録日外) Then
                    If InputDateInt < staVoter.RegistrationDate Then
                        '対象選挙が一つも見つからない場合
                        If isShowMessage Then
                            AppGlobal.Msg.Show(Me, MessageID.PERSONINF登録日指定, GetDateIntJP(staVoter.RegistrationDate))
                        End If
                        Return False
                    End If
                End If
            End If
        End If


        ' Reset here so that a value from a previous voter cannot carry over when none of the
        ' conditions below hold.
        NeedContinuing = False
        If AcceptNeedSelectElection Then
            '事前に選挙選択の必要な受理ならば、以下判定を行う

            If staVoter.HasMoved(ChangeCodeKind00.県内転出) Then

                Dim nMoveFromInside As Integer = staVoter.GetMoveDate(ChangeCodeKind00.県内転出)

                ' A move before either the input date or today is enough. Or evaluates both
                ' comparisons.
                If nMoveFromInside < InputDateInt Or nMoveFromInside < NowDateInt Then
                    '転出情報が存在する

                    For intCnt As Integer = 0 To staElections.Length - 1

                        ' The first prefectural election decides, so the message appears at most
                        ' once per call.
                        If staElections(intCnt).Election.WorkKindCode = ElectionWorkKind.県政 Then

                            '合併等で当該選挙名簿確認者になるべき者については、受理は行うが、住民基本台帳で当該期間の記録がない旨の表示と証明書呈示を求めるための備考欄への記載・表示
                            NeedContinuing = MESSAGE_ENABLED_書類呈示引続居住証明
                            '書類呈示引続居住証明メッセージを表示
                            If isShowMessage Then
                                If MESSAGE_ENABLED_書類呈示引続居住証明 Then

                                    AppGlobal.Msg.Show(Me, MessageID.PERSONINF書類呈示引続居住証明)

                                End If

                            End If

                            Exit For

                        End If

                    Next
                End If

            End If
        End If

        ' The move-out gates are skipped for voters with HasRestorDirect. isMovedCountry is shared
        ' by all three blocks and is only ever set to False. Once one block clears it, a later
        ' block cannot return False.
        If AcceptNeedSelectElection And Not staVoter.HasRestorDirect Then

            Dim isMovedCountry As Boolean = True
            '県内転出移行チェック
            If staVoter.HasMoved(ChangeCodeKind00.県内転出) Then
                Dim nMoveFromInside As Integer = staVoter.GetMoveDate(ChangeCodeKind00.県内転出)
                ' For an in-prefecture move before the input date, any voter-enabled prefectural
                ' or national election keeps the voter acceptable.
                If nMoveFromInside < InputDateInt Then '入力日以前

                    For intCnt As Integer = 0 To staElections.Length - 1

                        Dim isDateEnabledMove As Boolean = False
                        Dim periodKindMove As PeriodKind = PeriodKind.NONE

                        isDateEnabledMove = staVoter.IsDateEnabled(staElections(intCnt).Election.WorkKindCode, _
                                                       InputDateInt, isDateEnabledMove, _
                                                       periodKindMove, Index)

                        If isDateEnabledMove AndAlso _
                            (staElections(intCnt).Election.WorkKindCode = ElectionWorkKind.県政 Or _
                            staElections(intCnt).Election.WorkKindCode = ElectionWorkKind.国政) Then

                            isMovedCountry = False
                            Exit For
                        End If

                    Next

                ElseIf nMoveFromInside >= InputDateInt Then
                    '入力日は転出中ではないと判定
                    isMovedCountry = False
                End If

                ' Rejects the voter only if no election kept them acceptable and no election
                ' passed the earlier date checks.
                If isMovedCountry And isAllElectionsDateDisabled Then
                    '選挙表示されていない
                    '↓↓↓↓↓2013/02/15 Start 緊急修正 mantis：12059

                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし)
                    End If

                    '↑↑↑↑↑2013/02/15 End
                    Return False
                End If


            End If

            '県外転出移行チェック
            If staVoter.HasMoved(ChangeCodeKind00.県外転出) Then
                Dim nMoveFromInside As Integer = staVoter.GetMoveDate(ChangeCodeKind00.県外転出)
                ' For a move out of the prefecture, only a voter-enabled national election keeps
                ' the voter acceptable.
                If nMoveFromInside < InputDateInt Then '入力日以前

                    For intCnt As Integer = 0 To staElections.Length - 1

                        Dim isDateEnabledMove As Boolean = False
                        Dim periodKindMove As PeriodKind = PeriodKind.NONE

                        isDateEnabledMove = staVoter.IsDateEnabled(staElections(intCnt).Election.WorkKindCode, _
                                                       InputDateInt, isDateEnabledMove, _
                                                       periodKindMove, Index)

                        If isDateEnabledMove AndAlso _
                            (staElections(intCnt).Election.WorkKindCode = ElectionWorkKind.国政) Then

                            isMovedCountry = False
                            Exit For
                        End If

                    Next

                ElseIf nMoveFromInside >= InputDateInt Then
                    '入力日は転出中ではないと判定
                    isMovedCountry = False
                End If

                If isMovedCountry And isAllElectionsDateDisabled Then
                    '選挙表示されていない
                    '↓↓↓↓↓2013/02/15 Start 緊急修正 mantis：12059
                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし)
                    End If
                    '↑↑↑↑↑2013/02/15 End
                    Return False
                End If


            End If

            '国外転出移行チェック
            If staVoter.HasMoved(ChangeCodeKind00.国外転出) Then
                Dim nMoveFromInside As Integer = staVoter.GetMoveDate(ChangeCodeKind00.国外転出)
                ' A move abroad applies the same national-only rule as a move out of the
                ' prefecture.
                If nMoveFromInside < InputDateInt Then '入力日以前

                    For intCnt As Integer = 0 To staElections.Length - 1

                        Dim isDateEnabledMove As Boolean = False
                        Dim periodKindMove As PeriodKind = PeriodKind.NONE

                        isDateEnabledMove = staVoter.IsDateEnabled(staElections(intCnt).Election.WorkKindCode, _
                                                       InputDateInt, isDateEnabledMove, _
                                                       periodKindMove, Index)

                        If isDateEnabledMove AndAlso _
                            (staElections(intCnt).Election.WorkKindCode = ElectionWorkKind.国政) Then

                            isMovedCountry = False
                            Exit For
                        End If

                    Next

                ElseIf nMoveFromInside >= InputDateInt Then
                    '入力日は転出中ではないと判定
                    isMovedCountry = False
                End If

                If isMovedCountry And isAllElectionsDateDisabled Then
                    '選挙表示されていない
                    '↓↓↓↓↓2013/02/15 Start 緊急修正 mantis：12059
                    If isShowMessage Then
                        AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし)
                    End If
                    '↑↑↑↑↑2013/02/15 End
                    Return False
                End If


            End If

        End If
        '画面固有ここまで

        If FormIndexOperate.Is期日前投票実施(Index) Then
            '期日前投票-実施の場合、受付場所選択フォームを呼び出す

            '不在者限定（本人・代理人問わず）の動きを行い始めた画面かつ、
            '不在者投票対象者では無い人かつ、その画面が「本人交付以外」の画面の場合固有メッセージを表示する
            Dim code As Integer = DateToInteger(InputDate)
            ' On early-voting screens, the first enabled election whose IsDateReachAge is False
            ' decides the outcome, and the loop then exits. The voter gets an information message
            ' when absentee acceptance is off, or a question otherwise.
            For intCnt As Integer = 0 To staElections.Length - 1
                If staElections(intCnt).IsElectionEnabled Then
                    '選挙有の場合は、固有メッセージを表示し処理終了
                    If Not staElections(intCnt).IsDateReachAge(code) Then
                        If Not IsEnabledAcceptAbsence Then

                            '本人交付なし
                            If isShowMessage Then
                                AppGlobal.Msg.Show(Me, MessageID.SEARCHINF不在者対象者)
                            End If

                            Exit For
                        Else
                            If isShowMessage Then
                                ' Show returns the user's answer here. Yes opens the polling-place
                                ' acceptance form for the same person and date, then returns
                                ' False. No lets the checks continue.
                                If AppGlobal.Msg.Show(Me, MessageID.SEARCHQUS不在者対象者) Then

                                    FormSelector.Show_投票所受付(lngPersonNumber, strListKindCode, _
                                                             datExecuteDay, InputDate, True, False)

                                    Return False
                                End If
                            End If
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        ' Index 400 is the mirror case: the first enabled election whose IsDateReachAge is True
        ' prompts a move to the early-voting acceptance form instead.
        If Index = 400 Then '000384
            Dim code As Integer = DateToInteger(InputDate)
            For intCnt As Integer = 0 To staElections.Length - 1
                If staElections(intCnt).IsElectionEnabled Then
                    '選挙有の場合は、固有メッセージを表示し処理終了
                    If staElections(intCnt).IsDateReachAge(code) Then
                        If Not IsEnabledAcceptAbsence Then
                            '本人交付なし
                            If isShowMessage Then
                                AppGlobal.Msg.Show(Me, MessageID.SEARCHINF期日前対象者)
                            End If
                            Exit For
                        Else
                            If isShowMessage Then
                                If AppGlobal.Msg.Show(Me, MessageID.SEARCHQUS期日前対象者) Then

                                    FormSelector.Show_期日前投票受付(lngPersonNumber, strListKindCode, _
                                                             datExecuteDay, InputDate, False)
                                    Return False
                                End If
                            End If
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        '転居後に新住所地の証明書を取得していない場合に警告メッセージを表示
        If Not FormIndexOperate.Is投票受付(Index) AndAlso Not FormIndexOperate.Is入場券再発行(Index) AndAlso Not FormIndexOperate.Is不在交付(Index) Then
            '投票受付、入場券再交付、不在者投票交付以外の場合は処理を行わない
        Else
            ' The new-address warning needs the system setting and an enabled voter. It also needs
            ' either no required selection or not every election disabled. It is only a warning
            ' and does not stop acceptance.
            If AppGlobal.System.AcceptTransMessage AndAlso
                staVoter.IsVoterEnabled Then
                If Not AcceptNeedSelectElection OrElse
                    Not isAllDisenabled Then

                    ' The configured AcceptTransDate is converted to the same integer form before
                    ' IsDoubleDate compares it.
                    If staVoter.IsDoubleDate(DateToInteger(AppGlobal.System.AcceptTransDate)) Then
                        If isShowMessage Then
                            AppGlobal.Msg.Show(Me, MessageID.PERSONINF新住所地未登録)
                        End If
                    End If
                End If
            End If
        End If

        ' This final gate uses only the election-side date check. An election whose voter-side
        ' period failed can still let this pass.
        If AcceptNeedSelectElection Then

            Dim isDisabledAll As Boolean = True
            For intCnt As Integer = 0 To staElections.Length - 1
                If staElections(intCnt).IsDateEnabled(InputDateInt) Then
                    isDisabledAll = False
                    Exit For
                End If
            Next

            If isDisabledAll Then
                If isShowMessage Then
                    searchVoterShowMessage_ShowAllDisenabledMessage()
                End If
                ' Returns False whether or not the generic message was shown.
                Return False
            End If
        End If

        ' Reached only after every gate has passed, or a question was declined.
        Return True

    End Function
#End Region

    ''' <summary>
    ''' 画面で対象外の選挙使用可能
    ''' </summary>
    Private Function isAcceptableElectionByForm(ByVal pStaElection As InfoElectionState) As Boolean

        ' Returns True for every screen except indexes 423 and 424. For those two, only the listed
        ' house and upper-house kinds pass, and any other election is left out of the moved-out
        ' message.
        Dim returnValue As Boolean = True

        Select Case Index
            Case 423, 424
                '衆院選、参院選のみ
                Select Case pStaElection.Election.KindCode
                    '衆院選挙
                    Case ElectionKind.衆小, _
                         ElectionKind.衆比, _
                         ElectionKind.国民

                    '参院選挙
                    Case ElectionKind.参選, _
                         ElectionKind.参比

                    ' The empty cases above fall through to returnValue, which stays True.
                    Case Else
                        Return False
                End Select
        End Select

        Return returnValue
    End Function

    ''' <summary>
    ''' 転出中選挙を選択できるフォームであれば「True」
    ''' </summary>
    Private Function isAcceptMovedNoneMessageForm() As Boolean
        ' Index 420 never takes part in the moved-out message. Any other index takes part when it
        ' belongs to at least one of the three screen categories.
        Select Case Index
            Case 420
                Return False
            Case Else
                Return (FormIndexOperate.Is投票受付(Index) OrElse _
                         FormIndexOperate.Is入場券再発行(Index) OrElse _
                         FormIndexOperate.Is不在返票以外(Index))
        End Select
    End Function

End Class
