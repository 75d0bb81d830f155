' Works out whether one voter may be accepted, and in which periods and election kinds, by reading
' the voter row together with its change-history table; it also holds a database-file check and
' SQL builders for ticket-return rows. getVoterState copies the voter's attribute and polling code
' into an InfoVoterState and marks terminal and accept-place restrictions. It then passes the
' change table to getVoterState_GetChangesList, which drops the move-out and erasure rows that
' follow a cancel or recovery row and returns the rest in reverse table order. getVoterState walks
' that list, turning deaths, move-outs, erasures and list changes into period ends, restores or
' disqualifications. Last, it applies a restore date stored on the voter row and the attribute
' filter from VOTE_ENABLED_選挙人属性1/2. The date helpers derive move, erase and double-period dates
' from the 異動日 column, while MDBCheck, regMasterCodeItem and the two SQL builders stand apart from
' that flow.
Option Compare Text

Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing

Imports designModel.MireniaMessageBox
Imports designModel.MireniaMessageBox.MessageDialog

Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents

    '選挙人情報
    ''' <summary>
    ''' An empty value means no restriction. A voter passes when the attribute equals either
    ''' non-empty code.
    ''' </summary>
    Protected VOTE_ENABLED_選挙人属性1 As String
    Protected VOTE_ENABLED_選挙人属性2 As String

#Region " 選挙人状況 "

    ''' <summary>
    ''' 指定された選挙人の状況を取得します。
    ''' </summary>
    ''' <param name="datVoter">状況を調べる選挙人の選挙人情報行</param>
    ''' <param name="datChanges">状況を調べる選挙人の異動情報行</param>
    ''' <returns>取得に成功した場合は選挙人状況情報クラスが返り、失敗した場合は Nothing が返ります。</returns>
    Private Function getVoterState(ByRef datVoter As DataRow, ByRef datChanges As DataTable) As InfoVoterState

        ' Holds the DataRow references returned by getVoterState_GetChangesList; index 0 is the
        ' last row of datChanges, so walking upward goes backward through the table.
        Dim aryList As ArrayList
        Dim intToday As Integer
        Dim is_succeed As Boolean = True
        Dim info_state As New InfoVoterState
        With info_state
            .CodeAttribute = GetString(datVoter.Item("選挙人属性"))        '選挙人属性
            .CodePolls = GetString(datVoter.Item("投票区コード"))         '投票区コードを代入。
        End With

        ' And binds tighter than AndAlso, so this runs when PluralWard and UseTerminalRestriction
        ' are both set and the system is in before-day mode or the form is an absentee one. The
        ' counting-district test is tried only after the ward test passes, so a ward failure is
        ' the one recorded.
        If AppGlobal.System.PluralWard = True And AppGlobal.System.UseTerminalRestriction = True AndAlso (AppGlobal.System.SystemBefore = True Or FormIndexOperate.Is不在(Me.Index) = True) Then
            '行政区制限使用の有無を調べます。
            If Me.MstConstituency.IsCanVoteOnTerminalWard(AppGlobal.Terminal.ComputerName, info_state.CodePolls) = False Then
                info_state.RestrictAccept = PeriodKind.受付可能端末行政区外
            Else
                If Me.MstConstituency.IsCanVoteOnTerminalCounting(AppGlobal.Terminal.ComputerName, info_state.CodePolls) = False Then
                    info_state.RestrictAccept = PeriodKind.受付可能端末開票区外
                End If
            End If
        End If

        ' Runs after the terminal checks and overwrites RestrictAccept when it fails, so an
        ' accept-place mismatch replaces any terminal restriction set above; an empty
        ' AcceptPlaceCode skips the check.
        If AppGlobal.System.PluralWard = True And String.IsNullOrEmpty(AppGlobal.Terminal.AcceptPlaceCode) = False AndAlso (AppGlobal.System.SystemBefore = True Or FormIndexOperate.Is不在(Me.Index) = True) Then
            '開票区制限のチェック。
            If MstConstituency.IsCanVoteInAccept(AppGlobal.Terminal.AcceptPlaceCode, info_state.CodePolls) = False Then
                info_state.RestrictAccept = PeriodKind.受付可能開票区外
            End If
        End If

        ' The comparison date comes from the voter row's 執行日, not the clock; it is compared with
        ' erase dates and passed to GetIsCanFutureMove.
        intToday = DateToInteger(GetDate(datVoter.Item("執行日")))

        '選挙人の異動を整理します。
        aryList = getVoterState_GetChangesList(datChanges)
        ' A Nothing list means the helper has already shown its error, so no state is built and
        ' Nothing is returned.
        is_succeed = (aryList IsNot Nothing)
        If is_succeed = True Then
            Try
                Dim intDateRegister As Integer = 0                  '登録日
                Dim intDateMoveIn As Integer = 0                    '転入日
                Dim intIndexOf As Integer                           '列挙子
                Dim drChange As DataRow
                Dim intTypeChange As Integer
                Dim strNameChange As String
                Dim drChange_One As DataRow

                '登録日設定
                If Index = FormIndex.UpdateDatabase.AcceptPanel AndAlso AppGlobal.System.CheckRegisteredDate = True Then
                    ' Integer.MinValue is treated as an absent date, so only a real registration
                    ' date opens a period tagged 投票者登録日外.
                    intDateRegister = GetInteger(datVoter.Item("登録日"))
                    If intDateRegister <> Integer.MinValue Then
                        info_state.RegistrationDate = intDateRegister
                        Call info_state.SetPeriodStart(-1, intDateRegister, PeriodKind.投票者登録日外)
                    End If
                End If

                '転入日設定
                If AppGlobal.System.AutoRestor = True Then
                    intDateMoveIn = GetInteger(datVoter.Item("転入日"))
                    If intDateMoveIn <> Integer.MinValue Then
                        '転入日が設定されているばあい

                        '選挙人転出情報から一致する情報を調べます。
                        For intIndexOf = aryList.Count - 1 To 0 Step -1
                            drChange = CType(aryList(intIndexOf), DataRow)
                            If GetInteger(drChange.Item("異動事由種別")) = 0 Then
                                Select Case ChangeCode.GetChangeKind00(drChange.Item("異動事由コード"))
                                    Case ChangeCodeKind00.県内転出, ChangeCodeKind00.県外転出, ChangeCodeKind00.国外転出
                                        If GetInteger(drChange.Item("異動日")) <= intDateMoveIn Then
                                            drChange.Item("転入日") = intDateMoveIn
                                            Exit For
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If

                ' Goes from the last table row backward; each Exit For below stops at a
                ' disqualifying row, so no earlier row is examined after it.
                For intIndexOf = 0 To aryList.Count - 1
                    drChange_One = CType(aryList(intIndexOf), DataRow)
                    intTypeChange = GetInteger(drChange_One.Item("異動事由種別"))      '種別を取得、
                    strNameChange = GetString(drChange_One.Item("名称"))               '名称を取得します。

                    If intTypeChange = 0 Then
                        Dim kind_change As ChangeCodeKind00 = ChangeCode.GetChangeKind00(drChange_One.Item("異動事由コード"))
                        Select Case kind_change
                            ' These three end voting rights outright, with the row's 名称 as the
                            ' reason.
                            Case ChangeCodeKind00.国籍喪失, ChangeCodeKind00.失踪宣告, ChangeCodeKind00.死亡
                                '死亡・国籍喪失・失踪の場合
                                Call info_state.SetDisenabled(-1, PeriodKind.失権, strNameChange)
                                Exit For
                            Case ChangeCodeKind00.国外転出, ChangeCodeKind00.県外転出, ChangeCodeKind00.県内転出
                                Dim intDateMoveOut As Integer               '転出日
                                Dim intDateReMoveIn As Integer              '転入日
                                Dim intEraceDate As Integer                 '職権消除日
                                Dim intRestorMoveInDate As Integer          '再転入回復日
                                Dim blnIsRestor As Boolean                  '再転入回復日指定
                                Dim blnIsCanFutureMove As Boolean           '成年参政の処理の有無
                                Dim blnIsCountry As Boolean                 '海外転出許可設定
                                Dim intDateChange As Integer                '異動日
                                Dim blnRyoNotVote As Boolean
                                Dim kind_moveout_electionlist As PeriodKind '転出種別による期間開始日区分

                                intDateMoveOut = GetInteger(drChange_One.Item("異動日"))           '転出日
                                ' IsMoved, set by this call, later decides whether a restore date
                                ' stored on the voter row may apply.
                                Call info_state.SetMoved(kind_change, intDateMoveOut)
                                ' Four months after the move date, less 1 unless ForMnthErsn is
                                ' set (see getVoterState_GetEraceDate).
                                intEraceDate = getVoterState_GetEraceDate(drChange_One)           '職権消除日取得
                                intDateReMoveIn = GetInteger(drChange_One.Item("転入日"))          '転入日
                                intRestorMoveInDate = Integer.MinValue
                                If intDateReMoveIn <> Integer.MinValue Then
                                    ' Recovery falls three months after the stamped move-in date,
                                    ' less 1 unless ForMnthErsn is set; it stays Integer.MinValue
                                    ' when no move-in was stamped.
                                    intRestorMoveInDate = CalcAfterMonth(intDateReMoveIn, 3)      '再転入回復日
                                    If intRestorMoveInDate <> Integer.MinValue AndAlso AppGlobal.System.ForMnthErsn = False Then
                                        intRestorMoveInDate -= 1
                                    End If
                                End If
                                ' Restore applies only when recovery is on or before the erase
                                ' date: recovery R and erase E with R <= E gives True, while R > E
                                ' or no R gives False.
                                blnIsRestor = If(intRestorMoveInDate <> Integer.MinValue AndAlso intRestorMoveInDate <= intEraceDate, True, False)
                                blnRyoNotVote = False
                                ' The immediate-lapse flag needs all four of these: erase date
                                ' already before the election date, no restore, an absentee form
                                ' and AbsenceLapseImmediately. When set, it forces the branch
                                ' below that disables the voter.
                                If intEraceDate < intToday AndAlso blnIsRestor = False AndAlso FormIndexOperate.Is不在(Me.Index) = True Then
                                    If AppGlobal.System.AbsenceLapseImmediately = True Then
                                        blnRyoNotVote = True
                                    End If
                                End If
                                ' Set True and then always replaced by GetIsCanFutureMove's answer
                                ' for the move date and the election date.
                                blnIsCanFutureMove = True
                                If blnIsCanFutureMove = True Then
                                    blnIsCanFutureMove = GetIsCanFutureMove(intDateMoveOut, intToday)
                                End If
                                '海外の時に在外選挙人と在外選挙人以外で分岐
                                blnIsCountry = True
                                ' Every move-out takes the first branch unless immediate lapse is
                                ' set; only an overseas move also needs AcceptOversea above 0.
                                If blnRyoNotVote = False Then
                                    Select Case kind_change
                                        Case ChangeCodeKind00.国外転出
                                            blnIsCountry = If(AppGlobal.System.AcceptOversea > 0, True, False)
                                    End Select
                                Else
                                    blnIsCountry = False
                                End If
                                ' Each of the three move kinds that reach this point gets its own
                                ' PeriodKind, which labels the periods and disabling set below.
                                kind_moveout_electionlist = PeriodKind.NONE
                                Select Case kind_change
                                    Case ChangeCodeKind00.国外転出
                                        kind_moveout_electionlist = PeriodKind.国外転出
                                    Case ChangeCodeKind00.県外転出
                                        kind_moveout_electionlist = PeriodKind.県外転出
                                    Case ChangeCodeKind00.県内転出
                                        kind_moveout_electionlist = PeriodKind.県内転出
                                End Select

                                If blnIsCountry = True Then
                                    '海外転出許可設定がある場合
                                    Dim intDoublDateMoveOut As Integer     '二期間転出日
                                    Dim intDateDouble As Integer          '二期間異動日
                                    ' In this branch the general period ends at the erase date,
                                    ' and the double period starts three months after the move
                                    ' date and records the move date itself. When future moves are
                                    ' allowed, the 市政 period ends at the move date, and so does
                                    ' the 県政 period for out-of-prefecture and overseas moves;
                                    ' otherwise those election kinds are disabled. In-prefecture
                                    ' moves never touch 県政 here.
                                    intDoublDateMoveOut = getVoterState_GetDoubleDate(drChange_One)
                                    Call info_state.SetDoubleStart(-1, intDoublDateMoveOut)
                                    intDateDouble = getVoterState_GetDateDouble(drChange_One)
                                    Call info_state.SetDoubleDate(-1, intDateDouble)
                                    Call info_state.SetPeriodEnd(-1, intEraceDate, kind_moveout_electionlist)

                                    If blnIsCanFutureMove = True Then
                                        intDateChange = getVoterState_GetChangeDate(drChange_One)
                                        Call info_state.SetPeriodEnd(-1, ElectionWorkKind.市政, intDateChange, kind_moveout_electionlist)
                                        Select Case kind_change
                                            Case ChangeCodeKind00.国外転出
                                                ' An overseas move affects 県政 only when its move
                                                ' date is present.
                                                If intDateMoveOut <> Integer.MinValue Then
                                                    Call info_state.SetPeriodEnd(-1, ElectionWorkKind.県政, intDateChange, kind_moveout_electionlist)
                                                End If
                                            Case ChangeCodeKind00.県外転出
                                                Call info_state.SetPeriodEnd(-1, ElectionWorkKind.県政, intDateChange, kind_moveout_electionlist)
                                        End Select

                                    Else
                                        '成年参政の処理が無効のばあい
                                        Call info_state.SetDisenabled(-1, ElectionWorkKind.市政, kind_moveout_electionlist)
                                        Select Case kind_change
                                            Case ChangeCodeKind00.国外転出
                                                If intDateMoveOut <> Integer.MinValue Then
                                                    Call info_state.SetDisenabled(-1, ElectionWorkKind.県政, kind_moveout_electionlist)
                                                End If
                                            Case ChangeCodeKind00.県外転出
                                                Call info_state.SetDisenabled(-1, ElectionWorkKind.県政, kind_moveout_electionlist)
                                        End Select
                                    End If

                                    ' A restore from re-move-in calls the period setters with 1
                                    ' instead of -1, starting at the recovery date and ending at
                                    ' Integer.MaxValue, so the period has no end.
                                    If blnIsRestor = True Then
                                        '再転入回復日が設定されている場合、 
                                        Call info_state.SetRestorMoveIn(intRestorMoveInDate)
                                        Call info_state.SetPeriodStart(1, intRestorMoveInDate, PeriodKind.再転入, True)
                                        Call info_state.SetPeriodEnd(1, Integer.MaxValue, PeriodKind.再転入, True)

                                    End If
                                Else
                                    '海外転出許可設定がない場合
                                    If blnIsCanFutureMove = False OrElse blnRyoNotVote = True Then
                                        Call info_state.SetDisenabled(-1, kind_moveout_electionlist, strNameChange)
                                        Exit For
                                    End If
                                    intDateChange = getVoterState_GetChangeDate(drChange_One)
                                    Call info_state.SetPeriodEnd(-1, intDateChange, kind_moveout_electionlist)
                                End If

                            Case ChangeCodeKind00.職権消除
                                '職権消除の場合
                                If AppGlobal.System.ErasedCanVote = False Then
                                    Call info_state.SetDisenabled(-1, PeriodKind.職権消除, strNameChange)
                                    Exit For
                                Else
                                    Call info_state.SetDisenabled(-1, ElectionWorkKind.農政, PeriodKind.職権消除)
                                    Call info_state.SetDisenabled(-1, ElectionWorkKind.県政, PeriodKind.職権消除)
                                    Dim intDateErace As Integer            '職権消除日
                                    intDateErace = getVoterState_GetEraceDate(drChange_One)     '職権消除日を取得
                                    Call info_state.SetPeriodEnd(-1, intDateErace, PeriodKind.職権消除)
                                End If
                        End Select

                    ElseIf intTypeChange = 1 Then
                        '異動種別が１の場合は、名簿区分を判別します。
                        Dim listKind As ElectionListKind = GetListKind(drChange_One.Item("名簿区分"))
                        Select Case listKind
                            Case ElectionListKind.通常
                                Dim enumChangeKind01 As ChangeCodeKind01
                                enumChangeKind01 = ChangeCode.GetChangeKind01(drChange_One.Item("異動事由コード"))
                                Select Case enumChangeKind01
                                    Case ChangeCodeKind01.新住所地
                                        Call info_state.SetDoubleStart(-1, Integer.MaxValue, True)
                                End Select
                                ' Whatever the new-address handling above did, any code without
                                ' suffrage per HasSuffrage01 disqualifies the voter and stops the
                                ' loop.
                                If ChangeCode.HasSuffrage01(enumChangeKind01) = False Then
                                    Call info_state.SetDisenabled(-1, PeriodKind.失権, strNameChange)
                                    Exit For
                                End If
                            Case ElectionListKind.農業委員会
                            Case ElectionListKind.海区
                            Case ElectionListKind.財産区
                            Case ElectionListKind.土地改良区
                            Case ElectionListKind.国民投票
                                Dim enumChangeKind As ChangeCodeKind91
                                enumChangeKind = ChangeCode.GetChangeKind91(drChange_One.Item("異動事由コード"))
                                Select Case enumChangeKind
                                    Case ChangeCodeKind91.他市登録
                                        Call info_state.SetDoubleStart(-1, Integer.MaxValue, True)
                                End Select
                                ' Same rule as the 通常 list, using the 91 code table.
                                If ChangeCode.HasSuffrage91(enumChangeKind) = False Then
                                    Call info_state.SetDisenabled(-1, PeriodKind.失権, strNameChange)
                                    Exit For
                                End If
                        End Select
                    End If
                Next

                '再転入回復日が直接指定されている場合
                If info_state.IsVoterEnabled AndAlso info_state.IsMoved AndAlso Not info_state.HasRestorMoveIn Then
                    Dim intDateRestorDirect As Integer
                    intDateRestorDirect = GetInteger(datVoter.Item("再転入回復日"), Integer.MinValue)
                    If intDateRestorDirect <> Integer.MinValue Then
                        Call info_state.SetRestorDirect(intDateRestorDirect)
                        Call info_state.SetPeriodStart(1, intDateRestorDirect, PeriodKind.再転入回復日指定, True)
                        Call info_state.SetPeriodEnd(1, Integer.MaxValue, PeriodKind.再転入回復日指定, True)
                    End If
                End If

                '受付可能な選挙人属性を調べます。
                If info_state.IsVoterEnabled Then
                    Dim is_enabled_attribute As Boolean
                    is_enabled_attribute = True
                    If String.IsNullOrEmpty(Me.VOTE_ENABLED_選挙人属性1) = False Then
                        ' String.Equals is ordinal and case-sensitive, so Option Compare Text does
                        ' not apply; with codes A and B, attribute B fails the first test and
                        ' passes the second.
                        is_enabled_attribute = info_state.CodeAttribute.Equals(Me.VOTE_ENABLED_選挙人属性1)
                    End If
                    ' The second code is consulted only when the first is non-empty and did not
                    ' match; with the first empty, every attribute passes whatever the second
                    ' holds.
                    If is_enabled_attribute = False And String.IsNullOrEmpty(Me.VOTE_ENABLED_選挙人属性2) = False Then
                        is_enabled_attribute = info_state.CodeAttribute.Equals(Me.VOTE_ENABLED_選挙人属性2)
                    End If
                    If is_enabled_attribute = False Then
                        Call info_state.SetDisenabled(-1, PeriodKind.属性不一致, "受付不能な選挙人属性")
                    End If
                End If

            Catch ex As Exception
                ' Any failure while building the state is reported and turns the whole result into
                ' Nothing, never a partial state.
                Call Me.ShowErrorBox(AppGlobal.User, "情報の確認中にエラーが発生しました。", ex)
                is_succeed = False
            End Try
        End If
        ' Clearing drops only the list's references; the rows stay in datChanges.
        If Not aryList Is Nothing Then
            Call aryList.Clear()
            aryList = Nothing
        End If
        If is_succeed = False Then
            info_state = Nothing
        End If
        Return info_state
    End Function

    ''' <summary>
    ''' 異動情報行に記録されている、異動年月日を取得します。
    ''' </summary>
    ''' <param name="datChange"></param>
    ''' <returns></returns>
    Private Function getVoterState_GetChangeDate(ByRef datChange As DataRow) As Integer
        Return GetInteger(datChange.Item("異動日"))
    End Function

    ''' <summary>
    ''' 選挙人の異動に関する情報を整理した ArrayList を生成します。
    ''' </summary>
    ''' <param name="datChanges"></param>
    ''' <returns></returns>
    Protected Function getVoterState_GetChangesList(ByRef datChanges As DataTable) As ArrayList

        Dim lstChanges As New ArrayList
        Try
            ' Reads the table from last row to first, so lstChanges ends up in reverse table
            ' order. A cancel row removes every move-out already collected, which means every
            ' move-out after it in the table, and is not kept itself; a recovery row does the same
            ' for erasures. Example: table order move-out, cancel, move-out leaves only the first
            ' move-out.
            For intIndexOf As Integer = datChanges.Rows.Count - 1 To 0 Step -1
                If GetInteger(datChanges.Rows(intIndexOf).Item("異動事由種別")) = 0 Then
                    '異動種別が 0 の場合です。
                    Select Case ChangeCode.GetChangeKind00(datChanges.Rows(intIndexOf).Item("異動事由コード"))
                        Case ChangeCodeKind00.転出取消
                            '登録済みの転出情報を削除します。
                            Dim is_remove_kick As Boolean                   '対象を削除するとき真、それ以外で偽
                            Dim drChange_Kick As DataRow = Nothing          '対象行を表します。
                            Dim intIndexOf2 As Integer

                            intIndexOf2 = 0
                            ' A Do loop is used because RemoveAt shifts later items down; the
                            ' index advances only when nothing was removed.
                            Do Until intIndexOf2 >= lstChanges.Count
                                is_remove_kick = False
                                drChange_Kick = CType(lstChanges(intIndexOf2), DataRow)
                                If GetInteger(drChange_Kick.Item("異動事由種別")) = 0 Then
                                    '異動種別が 0 の時。
                                    Select Case ChangeCode.GetChangeKind00(drChange_Kick.Item("異動事由コード"))
                                        Case ChangeCodeKind00.県内転出, ChangeCodeKind00.県外転出, ChangeCodeKind00.国外転出
                                            is_remove_kick = True
                                    End Select
                                End If
                                If is_remove_kick = True Then
                                    lstChanges.RemoveAt(intIndexOf2)
                                Else
                                    intIndexOf2 += 1
                                End If
                            Loop

                        Case ChangeCodeKind00.職権回復
                            Dim is_remove_kick As Boolean                   '対象を削除するとき真、それ以外で偽
                            Dim drChange_Kick As DataRow = Nothing           '対象行を表します。
                            Dim intIndexOf2 As Integer

                            intIndexOf2 = 0
                            Do Until intIndexOf2 >= lstChanges.Count
                                is_remove_kick = False
                                drChange_Kick = CType(lstChanges(intIndexOf2), DataRow)
                                If GetInteger(drChange_Kick.Item("異動事由種別")) = 0 Then
                                    is_remove_kick = (ChangeCode.GetChangeKind00(drChange_Kick.Item("異動事由コード")) = ChangeCodeKind00.職権消除)
                                End If
                                If is_remove_kick = True Then
                                    '職権対象の異動情報を削除します。
                                    lstChanges.RemoveAt(intIndexOf2)
                                Else
                                    intIndexOf2 += 1
                                End If
                            Loop

                        ' All other type-0 rows, including deaths and erasures, are kept
                        ' unchanged.
                        Case Else
                            Call lstChanges.Add(datChanges.Rows(intIndexOf))

                    End Select
                Else
                    ' Rows of any other type are always kept.
                    Call lstChanges.Add(datChanges.Rows(intIndexOf))
                End If
            Next

        Catch ex As Exception
            ' On failure the error is shown here and Nothing is returned, which getVoterState
            ' treats as failure.
            Call Me.ShowErrorBox(AppGlobal.User, "異動情報の処理中にエラーが発生しました。", ex)
            Call lstChanges.Clear() : lstChanges = Nothing
        End Try
        Return lstChanges

    End Function

    ''' <summary>
    ''' 転出情報行から二期間に必要な執行日を取得します。
    ''' </summary>
    ''' <param name="datChange">転出情報行</param>
    ''' <returns>二期間による不確定期間を満了する日付を返します。</returns>
    Private Function getVoterState_GetDoubleDate(ByRef datChange As DataRow) As Integer
        ' Three months after the move date with no adjustment, unlike the erase and recovery
        ' dates, which subtract 1 unless ForMnthErsn is set.
        Return Me.CalcAfterMonth(GetInteger(datChange.Item("異動日")), 3)
    End Function

    ''' <summary>
    ''' 転出情報行から二期間専用の異動日を取得します。
    ''' </summary>
    ''' <param name="datChange"></param>
    ''' <returns>異動年月日データを返します。</returns>
    Private Function getVoterState_GetDateDouble(ByRef datChange As DataRow) As Integer
        Return GetInteger(datChange.Item("異動日"))
    End Function

    ''' <summary>
    ''' 転出情報行から職権消除日を取得します。
    ''' </summary>
    ''' <param name="datChange"></param>
    ''' <returns>職権消除年月日を返します。</returns>
    Private Function getVoterState_GetEraceDate(ByRef datChange As DataRow) As Integer
        Dim intDate As Integer
        ' Subtracting from Integer.MinValue would overflow, so a MinValue result from
        ' CalcAfterMonth is returned as it is.
        intDate = Me.CalcAfterMonth(GetInteger(datChange.Item("異動日")), 4)
        If AppGlobal.System.ForMnthErsn = False AndAlso intDate <> Integer.MinValue Then
            intDate -= 1
        End If
        Return intDate

    End Function

#End Region

    ''' <summary>
    '''  MDBの接続先パスが存在するかを調べます。
    ''' </summary>
    ''' <returns>存在する場合は True が、 存在しない場合は False が返ります。</returns>
    Protected Function MDBCheck() As Boolean
        'mdb使う時
        Dim strDataSource As String                         'データベースファイルパス対象
        Dim datOleDb As OleDbConnectionStringBuilder        'データベース接続文字列
        Dim dlgError As MessageDialogError                  'エラーダイアログ
        Dim is_succeed As Boolean = True

        Dim i As Integer = 0
        ' Connection 1 is read only for a MdbJetDouble database in the AliveSub state; every other
        ' case reads connection 0.
        If AppGlobal.DB IsNot Nothing AndAlso AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble AndAlso AppGlobal.DB.OperateState = DatabaseOperateState.AliveSub Then
            i = 1
        End If
        datOleDb = AppGlobal.DB.GetConnectionStringMdb(i, False)       '接続文字列を取得します。

        dlgError = Nothing
        Dim str_message As String = "指定されたデータベースが見つかりません。"
        strDataSource = datOleDb.DataSource
        Try
            ' A missing file shows a message box and also writes the same text to the error log
            ' through MessageDialogError; LogOutput is switched off after Output, and Finally
            ' disposes the dialog.
            If File.Exists(strDataSource) = False Then
                Call MessageBox.Show(str_message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                dlgError = New MessageDialogError
                dlgError.LogErrorAction = ErrorActionKind.DB_CONNECT
                dlgError.LogOutput = True
                dlgError.MessageText = str_message
                dlgError.LogDirectoryPath = AppGlobal.System.ErrorLogDirFullPath
                dlgError.Output(AppGlobal.User)
                dlgError.LogOutput = False
                is_succeed = False
            End If
        Catch ex As Exception
            ' Any exception during the check is handled the same way as a missing file and returns
            ' False.
            Call MessageBox.Show(str_message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dlgError = New MessageDialogError
            dlgError.LogErrorAction = ErrorActionKind.DB_CONNECT
            dlgError.LogOutput = True
            dlgError.MessageText = str_message
            dlgError.LogDirectoryPath = AppGlobal.System.ErrorLogDirFullPath
            dlgError.Output(AppGlobal.User)
            dlgError.LogOutput = False
            is_succeed = False
        Finally
            If dlgError IsNot Nothing AndAlso dlgError.IsDisposed = False Then dlgError.Dispose()
        End Try

        Return is_succeed
    End Function


    ''' <summary>
    ''' Returns a copy holding only items whose Text is non-blank after trimming; Trim turns Nothing
    ''' into an empty string, so null texts are dropped too. Texts A, blank and B give a two-item
    ''' array, grown one element at a time by ReDim Preserve. If no item is kept, the result is
    ''' Nothing rather than an empty array.
    ''' </summary>
    Private Function regMasterCodeItem(ByVal MasterCodeItem() As CodeItemString) As CodeItemString()
        Dim miI As Integer
        Dim miI2 As Integer
        Dim mdtmp_コード() As CodeItemString


        miI2 = 0
        For miI = 0 To MasterCodeItem.Length - 1
            If Trim(MasterCodeItem(miI).Text) = "" Then
                '完全に空白行の時は、読み込まない
                Continue For
            Else
                ReDim Preserve mdtmp_コード(miI2)
                mdtmp_コード(miI2) = MasterCodeItem(miI)
                miI2 += 1
            End If
        Next
        regMasterCodeItem = mdtmp_コード
    End Function

    ''' <summary>
    ''' Joins the column/value pairs in strWhere with WHERE for the first and AND for the rest, then
    ''' adds the [UpdateUser] match. Values are inserted as given, so each must already be an SQL
    ''' literal: pairs (ID, 5) and (No, 2) give DELETE FROM [入場券返送情報] WHERE [ID]=5 AND [No]=2 AND
    ''' [UpdateUser]=...; A Nothing list returns an empty string.
    ''' </summary>
    Protected Function GetSqlDeleteTicket(ByRef strWhere As ArrayList, ByRef datOldUpdate As DateTime, ByRef datOldUserID As String) As String
        If strWhere Is Nothing Then
            Return String.Empty
        End If

        Dim strSql As String
        '削除SQL
        strSql = "DELETE FROM [入場券返送情報]"
        '条件(Keyなので必ず存在する)
        For miI As Integer = 0 To strWhere.Count - 1
            ' Each item must be a String() with the column at index 0 and the literal at index 1;
            ' DirectCast throws on anything else.
            Dim strTemp As String() = DirectCast(strWhere(miI), String())
            If miI = 0 Then
                strSql = strSql & " WHERE [" & strTemp(0) & "]=" & strTemp(1)
            Else
                strSql = strSql & " AND [" & strTemp(0) & "]=" & strTemp(1)
            End If
        Next
        'とりあえず排他は直前参照の内容だけ見る
        strSql = strSql & " AND [UpdateUser]=" & GetSqlStringValue(datOldUserID)
        '終了
        strSql = strSql & ";"

        Return strSql
    End Function

    ''' <summary>
    ''' Builds the column list and value list in the same order from the same kind of pairs: (ID, 5)
    ''' and (Name, 'x') give INSERT INTO [入場券返送情報]([ID],[Name])VALUES(5,'x'); A Nothing list returns
    ''' an empty string.
    ''' </summary>
    Protected Function GetSqlInsertTicket(ByRef strValues As ArrayList) As String

        If strValues Is Nothing Then
            Return String.Empty
        End If

        Dim strCol As String = String.Empty
        Dim strVal As String = String.Empty
        For miI As Integer = 0 To strValues.Count - 1
            Dim strTemp As String() = DirectCast(strValues(miI), String())
            If miI = 0 Then
                strCol = strCol & "[" & strTemp(0) & "]"
            Else
                strCol = strCol & ",[" & strTemp(0) & "]"
            End If
            If miI = 0 Then
                strVal = strVal & strTemp(1)
            Else
                strVal = strVal & "," & strTemp(1)
            End If
        Next
        Return "INSERT INTO [入場券返送情報](" & strCol & ")VALUES(" & strVal & ");"

    End Function

End Class
