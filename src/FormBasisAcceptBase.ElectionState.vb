' Works out, for one voter row, which elections held on that row's 執行日 the current acceptance form
' may handle and over which date window. getVoterElectionState builds one InfoElectionState per
' election and runs a fixed chain of checks. The chain covers non-held elections, the
' form-specific hook, age, the default window from getVoterElectionState_SetDefultPeriod,
' age-reach limits, overseas move and the voter's vote history against the VOTE_ENABLED_ fields.
' Every check after the first is guarded by IsElectionEnabled. Option Compare Text affects only
' the = and <> string operators; the String.Equals calls below stay ordinal.
Option Compare Text

Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents

#Region "enum"

#End Region

#Region "メンバー変数"

    ''' <summary>
    ''' When Nothing, any 投票方法 is accepted. Otherwise the recorded 投票方法 must equal one non-empty
    ''' entry, and empty entries are skipped.
    ''' </summary>
    Protected VOTE_ENABLED_投票方法() As String
    ''' <summary>
    ''' When Nothing, any 受付区分 is accepted. Otherwise the recorded 受付区分 must equal one entry exactly
    ''' (String.Equals, so case matters despite Option Compare Text).
    ''' </summary>
    Protected VOTE_ENABLED_受付区分() As String
    ''' <summary>
    ''' Each of these flags is read against the VoteState taken from the voter's uncancelled history
    ''' row. A False flag disables the election with the matching PeriodKind reason.
    ''' </summary>
    Protected VOTE_ENABLED_期日前 As Boolean
    Protected VOTE_ENABLED_当日 As Boolean
    Protected VOTE_ENABLED_交付 As Boolean
    Protected VOTE_ENABLED_受理 As Boolean
    Protected VOTE_ENABLED_返票 As Boolean
    Protected VOTE_ENABLED_保留 As Boolean
    Protected VOTE_ENABLED_拒否 As Boolean
    Protected VOTE_ENABLED_交付無効 As Boolean
    Protected VOTE_ENABLED_受理無効 As Boolean
    Protected VOTE_ENABLED_名簿対照 As Boolean
    ''' <summary>
    ''' Read only when the state is VoteStateKind.NONE. When it is False, the reason recorded
    ''' depends on the 交付 and 名簿対照 flags.
    ''' </summary>
    Protected VOTE_ENABLED_NONE As Boolean
#End Region

#Region "選人情報取得"
    ''' <summary>
    ''' 選人の指定画面の指定選挙に対する有権者区分（権不足、受付可能選挙外等）を取得します。
    ''' </summary>
    Private Function getVoterElectionState(ByRef datVoter As System.Data.DataRow, ByRef datVoteInfo As System.Data.DataTable, ByRef staVoter As InfoVoterState) As InfoElectionState()

        ' Cleared only in the Catch block. It makes the function return Nothing after an exception
        ' instead of a half-filled array.
        Dim ok As Boolean = True
        Dim operateDate As Date
        Dim listKind As ElectionListKind
        Dim datElections() As ElectionData = Nothing
        Dim infElectionStates() As InfoElectionState = Nothing
        Dim CountingCode As String
        Dim BirthDate As Integer 'yyyyMMdd
        Dim iElcCnt As Integer
        Dim iExcCnt As Integer
        Dim iStates() As System.Data.DataRow
        Dim iVoterAge As Integer

        Try

            ' The 執行日 and 名簿区分 of the row choose the elections. The counting code derived from the
            ' 投票区コード is matched against the non-held election table below.
            operateDate = GetDate(datVoter.Item("執行日"))
            listKind = GetListKind(datVoter.Item("名簿区分"))
            datElections = AppGlobal.Election.GetElectionDataArray(operateDate, listKind)
            CountingCode = MstConstituency.GetCountingCodeFromPolls(GetString(datVoter.Item("投票区コード")))
            ' BirthDate is a yyyyMMdd integer that may not be a valid date. The age-reach step
            ' below falls back to year and month in that case.
            BirthDate = GetInteger(datVoter.Item("生年月日"))

            '     資格情報（選挙可否・年齢）の設定

            If datElections.Length > 0 Then
                ' ReDim to -1 yields an empty array, so the loop is skipped and the caller gets an
                ' empty array, not Nothing. 国政チェック用 then stays False.
                ReDim infElectionStates(datElections.Length - 1)
            Else
                ReDim infElectionStates(-1)
            End If

            '処理対象者が国政選挙処理対象者かチェック
            Dim 国政チェック用 As Boolean = False

            ' 選挙単位ループ
            For iElcCnt = 0 To infElectionStates.Length - 1
                infElectionStates(iElcCnt) = New InfoElectionState()
                infElectionStates(iElcCnt).Election = datElections(iElcCnt)
                ' 執行日・開票区非実施選挙を受付可能選挙外に設定
                For iExcCnt = 0 To Mst非実施選挙ID.Length - 1
                    ' Mst非実施選挙ID and Mst非実施選挙開票区 are read as parallel arrays. An election is
                    ' excluded only when both the ID and the counting code match at the same
                    ' index.
                    If datElections(iElcCnt).ID = Mst非実施選挙ID(iExcCnt) AndAlso CountingCode.Equals(Mst非実施選挙開票区(iExcCnt)) Then
                        infElectionStates(iElcCnt).SetDisenabled(PeriodKind.受付可能選挙外)
                        Exit For
                    End If
                Next iExcCnt
                '処理対象者が国政選挙処理対象者かチェック
                If infElectionStates(iElcCnt).IsElectionEnabled Then
                    ' The flag is set before the form, age and move checks. A national election
                    ' that is still enabled at this point counts even if a later check disables
                    ' it.
                    If infElectionStates(iElcCnt).Election.WorkKindCode = ElectionWorkKind.国政 Then 国政チェック用 = True
                End If
                '   form固有の受付対象者判定実装
                If infElectionStates(iElcCnt).IsElectionEnabled Then
                    ' Form-specific hook that can reject an election the base checks would accept.
                    If isAcceptableElectionByForm(infElectionStates(iElcCnt)) = False Then
                        infElectionStates(iElcCnt).SetDisenabled(PeriodKind.受付可能選挙外)
                    End If
                End If
                ' 年齢
                If infElectionStates(iElcCnt).IsElectionEnabled Then
                    ' The age is measured against the day after operateDate, not against the
                    ' election's own ExecuteDay.
                    iVoterAge = GetAge(BirthDate, operateDate.AddDays(1))
                    If iVoterAge < datElections(iElcCnt).VotingAge Then
                        infElectionStates(iElcCnt).SetDisenabled(PeriodKind.執行日満年齢)
                    End If
                End If
                ' 期間情報初期設定を行う
                If infElectionStates(iElcCnt).IsElectionEnabled Then
                    ' Sets the widest window for the form type. The age-reach and overseas-move
                    ' steps below can only narrow it further.
                    Call getVoterElectionState_SetDefultPeriod(infElectionStates(iElcCnt))
                End If
                ' 年齢限定処理
                If infElectionStates(iElcCnt).IsElectionEnabled Then
                    ' This initial value is always overwritten by one of the two branches below
                    ' before it is used.
                    Const ReachAgeNone As Integer = Integer.MinValue     ' 到達年齢なし
                    Dim iAgeReachDay As Integer = ReachAgeNone            ' 到達年齢日（到達年齢に達する日）
                    Dim iAgeReachDeath As Integer
                    Dim xAgeReachDay As DateTime = Nothing
                    Dim iBirthDate As Integer
                    Dim iExecuteDay As Integer = Nothing

                    '      到達年齢（執行日含む）の開始日を求める
                    If Not AppGlobal.Format.TryParseDate(AppGlobal.Format.IntDateSprit(BirthDate), xAgeReachDay) Then
                        '生年月日が取得できない場合は 年・月 のみで取得する
                        iAgeReachDeath = BirthDate Mod 100
                        ' When the full date does not parse, the day part is replaced with 01. For
                        ' example, 20050300 gives Mod 100 = 0 and becomes 20050301, and 20050231
                        ' becomes 20050201.
                        iBirthDate = BirthDate - iAgeReachDeath + 1
                        If Not AppGlobal.Format.TryParseDate(AppGlobal.Format.IntDateSprit(iBirthDate), xAgeReachDay) Then
                            xAgeReachDay = Date.MinValue
                        End If
                    End If
                    If xAgeReachDay <> Date.MinValue Then
                        ' The reach day is the day before the birthday in the voting-age year. For
                        ' example, birth 2006-07-15 with VotingAge 18 gives 20240714.
                        iAgeReachDay = DateToInteger(xAgeReachDay.AddYears(datElections(iElcCnt).VotingAge).AddDays(-1))
                    Else
                        ' This is plain integer arithmetic on yyyyMMdd when no date could be
                        ' built. For example, 20061300 with age 18 gives 20241299, which is not a
                        ' real date but still orders correctly against other yyyyMMdd values.
                        iAgeReachDay = BirthDate + datElections(iElcCnt).VotingAge * 10000 - 1
                    End If
                    iExecuteDay = DateToInteger(datElections(iElcCnt).ExecuteDay)
                    ' A reach day falling exactly on the day after ExecuteDay is pulled back to
                    ' ExecuteDay. For example, execute day 20240714 and reach day 20240715 give
                    ' 20240714.
                    If iAgeReachDay > iExecuteDay AndAlso iAgeReachDay <= DateToInteger(datElections(iElcCnt).ExecuteDay.AddDays(1)) Then
                        iAgeReachDay = iExecuteDay
                    End If


                    infElectionStates(iElcCnt).SetReachAgeStart(iAgeReachDay)

                    ' 期日前は満年齢到達日以降に制約される
                    If FormIndexOperate.Is期日前投票実施(Me.Index) AndAlso AppGlobal.System.AcceptBefAgeBefore = False Then
                        ' In early-voting forms, unless AcceptBefAgeBefore is set, the window
                        ' cannot start before the reach day.
                        infElectionStates(iElcCnt).SetPeriodStart(iAgeReachDay, PeriodKind.執行日満年齢)
                    End If

                    ' 画面400の場合、満年齢到達日の前日までに制約される
                    If Me.Index = 400 AndAlso AppGlobal.System.AcceptAftAgeAbsent = False Then
                        ' On form 400, unless AcceptAftAgeAbsent is set, the window ends one
                        ' yyyyMMdd step before the reach day. For example, 20240715 gives
                        ' 20240714.
                        infElectionStates(iElcCnt).SetPeriodEnd(iAgeReachDay - 1, PeriodKind.執行日満年齢)
                    End If
                End If
                ' 国外転出
                If infElectionStates(iElcCnt).IsElectionEnabled _
                AndAlso staVoter.HasMoved(ChangeCodeKind00.国外転出) Then
                    'OverseasMoveEnabledis:国外転出許可
                    Dim OverseasMoveEnabledis As Boolean = False
                    If infElectionStates(iElcCnt).Election.KindCode = ElectionKind.国審 Then
                        If Me.Index <> 416 Then '国民認証異動画面は特別
                            ' For 国審 elections, an overseas move is tolerated only when
                            ' AcceptOversea has the 国審 bit, and never on form 416. For 国政
                            ' elections the 国政 bit decides. All other elections tolerate the move.
                            OverseasMoveEnabledis = (AppGlobal.System.AcceptOversea And AcceptOverseaKind.国審) = AcceptOverseaKind.国審
                        End If
                    Else
                        If infElectionStates(iElcCnt).Election.WorkKindCode = ElectionWorkKind.国政 Then
                            OverseasMoveEnabledis = (AppGlobal.System.AcceptOversea And AcceptOverseaKind.国政) = AcceptOverseaKind.国政
                        Else
                            OverseasMoveEnabledis = True
                        End If
                    End If
                    Dim iMoveDate As Integer
                    Dim blCanFutureMove As Boolean
                    iMoveDate = staVoter.GetMoveDate(ChangeCodeKind00.国外転出)
                    ' This True is immediately replaced by the GetIsCanFutureMove result, which is
                    ' the value that decides the branch below.
                    blCanFutureMove = True
                    If blCanFutureMove Then
                        blCanFutureMove = GetIsCanFutureMove(iMoveDate, DateToInteger(operateDate))
                    End If
                    ' When the move is not tolerated, the window ends at the move date if
                    ' GetIsCanFutureMove allows it. Otherwise the election is disabled.
                    If (OverseasMoveEnabledis = False) Then
                        If (blCanFutureMove) Then
                            infElectionStates(iElcCnt).SetPeriodEnd(staVoter.GetMoveDate(ChangeCodeKind00.国外転出), PeriodKind.国外転出)
                        Else
                            infElectionStates(iElcCnt).SetDisenabled(PeriodKind.国外転出)
                        End If
                    End If
                End If

                '   投票履歴の取得
                iStates = datVoteInfo.Select("[選挙ID]=" + datElections(iElcCnt).ID.ToString() + " AND [取消日時] IS NULL")

                ' Only the first matching row is used. Without a row, VoteState, AcceptKind and
                ' AcceptWay keep whatever the new InfoElectionState holds, and the 受付区分 and 投票方法
                ' checks are skipped.
                If iStates.Length > 0 Then
                    infElectionStates(iElcCnt).VoteState = GetVoteStateKind(iStates(0).Item("投票状態"))
                    infElectionStates(iElcCnt).AcceptKind = GetString(iStates(0).Item("受付区分"))
                    infElectionStates(iElcCnt).AcceptWay = GetString(iStates(0).Item("投票方法"))

                    '   form固有受付対象の判定
                    If infElectionStates(iElcCnt).IsElectionEnabled AndAlso VOTE_ENABLED_受付区分 IsNot Nothing Then
                        Dim Is受付可 As Boolean
                        Dim i As Integer

                        Is受付可 = False
                        For i = 0 To VOTE_ENABLED_受付区分.Length - 1
                            If infElectionStates(iElcCnt).AcceptKind.Equals(VOTE_ENABLED_受付区分(i)) Then
                                Is受付可 = True
                                Exit For
                            End If
                        Next i
                        If Is受付可 = False Then
                            infElectionStates(iElcCnt).SetDisenabled(PeriodKind.受付区分非該当)
                        End If
                    End If
                    ' 投票方法の指定がある場合は投票方法の一致を確認する
                    If infElectionStates(iElcCnt).IsElectionEnabled AndAlso VOTE_ENABLED_投票方法 IsNot Nothing Then
                        Dim Is受付可 As Boolean
                        Dim i As Integer

                        Is受付可 = False
                        For i = 0 To VOTE_ENABLED_投票方法.Length - 1
                            ' An array holding only empty entries matches nothing, so every
                            ' election with a history row is then disabled as 投票方法不一致.
                            If Not String.IsNullOrEmpty(VOTE_ENABLED_投票方法(i)) Then
                                If infElectionStates(iElcCnt).AcceptWay.Equals(VOTE_ENABLED_投票方法(i)) Then
                                    Is受付可 = True
                                    Exit For
                                End If
                            End If
                        Next i
                        If Is受付可 = False Then
                            infElectionStates(iElcCnt).SetDisenabled(PeriodKind.投票方法不一致)
                        End If
                    End If
                End If
                ' 投票状態が受付対象外なら受付不可
                If infElectionStates(iElcCnt).IsElectionEnabled Then
                    ' Each recorded state is allowed only if its VOTE_ENABLED_ flag is True.
                    ' States not listed in the Case branches pass unchanged.
                    Select Case infElectionStates(iElcCnt).VoteState
                        Case VoteStateKind.交付
                            If VOTE_ENABLED_交付 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.不在交付済)
                            End If
                        Case VoteStateKind.受理
                            If VOTE_ENABLED_受理 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.不在受理済)
                            End If
                        Case VoteStateKind.返票
                            If VOTE_ENABLED_返票 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.返票済)
                            End If
                        Case VoteStateKind.保留
                            If VOTE_ENABLED_保留 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.保留中)
                            End If
                        Case VoteStateKind.拒否
                            If VOTE_ENABLED_拒否 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.拒否済)
                            End If
                        Case VoteStateKind.期日前
                            If VOTE_ENABLED_期日前 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.期日前投票済)
                            End If
                        Case VoteStateKind.当日
                            If VOTE_ENABLED_当日 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.当日投票済)
                            End If
                        Case VoteStateKind.交付無効
                            If VOTE_ENABLED_交付無効 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.交付無効)
                            End If
                        Case VoteStateKind.受理無効
                            If VOTE_ENABLED_受理無効 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.受理無効)
                            End If
                        Case VoteStateKind.名簿対照
                            If VOTE_ENABLED_名簿対照 = False Then
                                infElectionStates(iElcCnt).SetDisenabled(PeriodKind.名簿対照済)
                            End If
                        Case VoteStateKind.NONE
                            ' The reason depends on what the form accepts. It is 不在未交付 if the form
                            ' accepts 交付, 名簿未対照 if it accepts 名簿対照, and その他 otherwise.
                            If VOTE_ENABLED_NONE = False Then
                                If VOTE_ENABLED_交付 Then
                                    infElectionStates(iElcCnt).SetDisenabled(PeriodKind.不在未交付)
                                ElseIf VOTE_ENABLED_名簿対照 Then
                                    infElectionStates(iElcCnt).SetDisenabled(PeriodKind.名簿未対照)
                                Else
                                    infElectionStates(iElcCnt).SetDisenabled(PeriodKind.その他)
                                End If
                            End If
                    End Select
                End If
            Next iElcCnt
            If 国政チェック用 = False Then
                ' No election with WorkKindCode 国政 survived the non-held and entry checks, so the
                ' voter's 国政 work kind is disabled on staVoter. This also happens when the
                ' election list is empty.
                staVoter.SetDisenabled(-1, ElectionWorkKind.国政, PeriodKind.その他)
            End If
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", ex)
            ok = False
        End Try

        ' 選挙データの解放
        If datElections IsNot Nothing Then
            ' Clears only this local reference. The returned states still hold their Election
            ' objects.
            datElections = Nothing
        End If

        ' エラー時は返値をNothingにする
        If ok = False Then
            ' Callers must treat Nothing as an error and an empty array as "no elections".
            infElectionStates = Nothing
        End If

        Return infElectionStates

    End Function

    ''' <summary>
    ''' Sets the default start and end of the window, as yyyyMMdd values with reason NONE, from the
    ''' form type. The ElseIf order decides which branch wins when a form matches several tests. A
    ''' date equal to Date.MinValue is treated as unset and leaves that bound untouched.
    ''' Early-voting and 当日 forms set nothing when FORM_ACCEPT_KIND is NONE.
    ''' </summary>
    Private Sub getVoterElectionState_SetDefultPeriod(ByRef infState As InfoElectionState)

        If FormIndexOperate.Is期日前(Me.Index) Then     ' 期日前フォーム
            If Me.FORM_ACCEPT_KIND <> AcceptKind.NONE Then
                If infState.Election.VoteStart <> Date.MinValue Then
                    infState.SetPeriodStart(DateToInteger(infState.Election.VoteStart), PeriodKind.NONE)
                End If
                If infState.Election.ExecuteDay <> Date.MinValue Then
                    ' Early voting runs from VoteStart up to the day before the execute day.
                    infState.SetPeriodEnd(DateToInteger(infState.Election.ExecuteDay.AddDays(-1)), PeriodKind.NONE)
                End If
                Exit Sub
            End If
        ElseIf FormIndexOperate.Is当日(Me.Index) Then     ' 当日フォーム
            If Me.FORM_ACCEPT_KIND <> AcceptKind.NONE Then
                If infState.Election.ExecuteDay <> Date.MinValue Then
                    infState.SetPeriodStart(DateToInteger(infState.Election.ExecuteDay), PeriodKind.NONE)
                End If
                ' Only 当日返票 closes the window on the execute day. Other 当日 kinds leave the end
                ' open.
                If Me.FORM_ACCEPT_KIND = AcceptKind.当日返票 Then
                    If infState.Election.ExecuteDay <> Date.MinValue Then
                        infState.SetPeriodEnd(DateToInteger(infState.Election.ExecuteDay), PeriodKind.NONE)
                    End If
                End If
                Exit Sub
            End If
        ElseIf Me.Index = 400 Then
            Dim dteWk As Date = Date.MinValue
            ' The start is the earlier of VoteStart and AcceptStart, then raised to DeliverStart
            ' if that is later. For example, 6/1 and 6/3 give 6/1, and DeliverStart 6/5 raises it
            ' to 6/5.
            If infState.Election.VoteStart <> Date.MinValue And infState.Election.AcceptStart <> Date.MinValue Then
                '交付と受理の小さいほう
                If infState.Election.VoteStart < infState.Election.AcceptStart Then
                    dteWk = infState.Election.VoteStart
                Else
                    dteWk = infState.Election.AcceptStart
                End If
            Else
                If infState.Election.VoteStart <> Date.MinValue Then
                    dteWk = infState.Election.VoteStart
                ElseIf infState.Election.AcceptStart <> Date.MinValue Then
                    dteWk = infState.Election.AcceptStart
                End If
            End If
            If dteWk <> Date.MinValue And infState.Election.DeliverStart <> Date.MinValue Then
                If dteWk < infState.Election.DeliverStart Then
                    dteWk = infState.Election.DeliverStart
                End If
            End If
            If dteWk <> Date.MinValue Then
                infState.SetPeriodStart(DateToInteger(dteWk), PeriodKind.NONE)
            End If
            If infState.Election.ExecuteDay <> Date.MinValue Then
                ' Form 400 ends on the day before the execute day. The age-reach step may pull the
                ' end earlier.
                infState.SetPeriodEnd(DateToInteger(infState.Election.ExecuteDay.AddDays(-1)), PeriodKind.NONE)
            End If
            Exit Sub

        ElseIf FormIndexOperate.Is不在交付(Me.Index) Then     ' 交付フォーム
            ' 交付 forms use DeliverStart through DeliverEnd inclusive.
            If infState.Election.DeliverStart <> Date.MinValue Then
                infState.SetPeriodStart(DateToInteger(infState.Election.DeliverStart), PeriodKind.NONE)
            End If
            If infState.Election.DeliverEnd <> Date.MinValue Then
                infState.SetPeriodEnd(DateToInteger(infState.Election.DeliverEnd), PeriodKind.NONE)
            End If
            Exit Sub

        ElseIf FormIndexOperate.Is不在受理(Me.Index) Then     ' 受理フォーム
            ' 受理 forms run from AcceptStart through the execute day inclusive.
            If infState.Election.AcceptStart <> Date.MinValue Then
                infState.SetPeriodStart(DateToInteger(infState.Election.AcceptStart), PeriodKind.NONE)
            End If
            If infState.Election.ExecuteDay <> Date.MinValue Then
                infState.SetPeriodEnd(DateToInteger(infState.Election.ExecuteDay), PeriodKind.NONE)
            End If
            Exit Sub

        ElseIf Index = 430 Then
            ' Form 430 runs from DeliverStart through the execute day inclusive.
            If infState.Election.DeliverStart <> Date.MinValue Then
                infState.SetPeriodStart(DateToInteger(infState.Election.DeliverStart), PeriodKind.NONE)
            End If
            If infState.Election.ExecuteDay <> Date.MinValue Then
                infState.SetPeriodEnd(DateToInteger(infState.Election.ExecuteDay), PeriodKind.NONE)
            End If
            Exit Sub
        End If
    End Sub

#End Region

End Class
