''' <summary>
''' 選挙ごとの情報を扱う
''' </summary>
''' <remarks></remarks>
Public Class InfoElectionState

    ''' <summary>
    ''' 選挙情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Election As ElectionData = Nothing

    ''' <summary>
    ''' 投票状態
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].VoteStateFlag=ElectionWorks.GuideLine.Entries.FlagVoteState</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public VoteState As VoteStateKind = VoteStateKind.NONE

    ''' <summary>
    ''' 受付表示区分
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].AcceptKindFlag=ElectionWorks.GuideLine.Entries.FlagAcceptKind</para>
    ''' <para>Set後はAppGlobal.FormState.objCycle.ListCodeに反映</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public AcceptKind As String = String.Empty

    ''' <summary>
    ''' 受付表示（選択）
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].AcceptKindFlag=ElectionWorks.GuideLine.Entries.FlagAcceptKind</para>
    ''' <para>Set後はAppGlobal.FormState.intWayNo、AppGlobal.FormState.strWayPollsに反映</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public AcceptWay As String = String.Empty

    ''' <summary>
    ''' 選挙選択時に表示可否
    ''' <para>True=日付によって操作可</para>
    ''' <para>False=常に操作不可</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public ShowEnabledState As Boolean = True

    ''' <summary>
    ''' 選挙有効期間の開始（不在者票表示田）
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].期間開始=選挙名簿として出力された日数</para>
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].期間区分開始=アプリケーションが判定した日数（日単位）</para>
    ''' <para>管理.属性管理情報で照合</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private mPeriodStart As Integer = Integer.MinValue

    ''' <summary>
    ''' 選挙有効期間の終了（不在者票操作田）
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].期間終了=選挙名簿として出力された日数</para>
    ''' <para>選挙（管理）_選挙状態管理.[選挙状態].期間区分終了=アプリケーションが判定した日数（日単位）</para>
    ''' <para>選挙名簿.交付区分で照合</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private mPeriodEnd As Integer = Integer.MaxValue

    ''' <summary>
    ''' PeriodStart,PeriodEndの起因区分（開始）
    ''' </summary>
    ''' <remarks></remarks>
    Private mKindStart As PeriodKind = PeriodKind.NONE

    ''' <summary>
    ''' PeriodStart,PeriodEndの起因区分（終了）
    ''' </summary>
    ''' <remarks></remarks>
    Private mKindEnd As PeriodKind = PeriodKind.NONE

    ''' <summary>
    ''' 年齢到達年月日(前回何とは不明、何で使ってるのか不明)
    ''' </summary>
    ''' <remarks></remarks>
    Private mReachAgeStart As Integer = Integer.MinValue

    ''' <summary>
    ''' 選挙有効期間内なのか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsElectionEnabled() As Boolean
        Get
            ' Integer.MinValue and MaxValue act as sentinels. A start of MinValue or an end of
            ' MaxValue means that side is open. A start of MaxValue with an end of MinValue is the
            ' pair SetDisenabled writes. The disabled markers are tested first so that this pair
            ' returns False before the open-bound tests could return True.
            If mPeriodStart = Integer.MaxValue Then Return False
            If mPeriodEnd = Integer.MinValue Then Return False
            ' One open bound is enough to count as enabled, whatever the other bound holds.
            If mPeriodStart = Integer.MinValue Then Return True
            If mPeriodEnd = Integer.MaxValue Then Return True
            ' Both bounds are real values at this point. Equal bounds, such as 100 and 100, still
            ' count as a valid range.
            If mPeriodStart <= mPeriodEnd Then Return True
            ' A start after the end, such as 120 against 100, is accepted only when the start came
            ' from 執行日満年齢 and no kind was recorded for the end.
            If mKindStart = PeriodKind.執行日満年齢 And mKindEnd = PeriodKind.NONE Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 選挙の執行日時点で通知到達年齢としているのか(現在は投開票区分=執行日の全員が投票可能)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsExecuteDayReachAge() As Boolean
        Get
            ' The execute day is formatted with the pattern yyyyMMdd, parsed to an integer and
            ' passed to IsDateReachAge. With no election loaded the result is False, not the True
            ' that IsDateReachAge gives when no reach-age date is set.
            If Election IsNot Nothing Then
                Return IsDateReachAge(AppGlobal.Format.ParseInteger(AppGlobal.Format.ToGG(Election.ExecuteDay, "yyyyMMdd")))
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 指定された有効期間内なのかを返す
    ''' </summary>
    ''' <param name="intDate">有効期間判定日付</param>
    ''' <returns>True=有効期間内らしい</returns>
    ''' <remarks></remarks>
    Public Overloads Function IsDateEnabled(ByRef intDate As Integer) As Boolean
        ' Passes Integer.MinValue as the form index, which never matches Is代理投票登録. A sentinel date
        ' therefore always returns False through this overload, and the kind output is discarded.
        Dim intENABLED_KIND As PeriodKind = PeriodKind.NONE
        Dim intFRM_INDEX As Integer = Integer.MinValue
        Return Me.IsDateEnabled(intDate, intENABLED_KIND, intFRM_INDEX)
    End Function

    ''' <summary>
    ''' 指定された有効期間内なのかを返す
    ''' </summary>
    ''' <param name="intDate">有効期間判定日付</param>
    ''' <param name="retDisEnabledKind">有効期間外の候補となる区分</param>
    ''' <returns>True=有効期間内らしい</returns>
    ''' <remarks></remarks>
    Public Overloads Function IsDateEnabled(ByRef intDate As Integer, ByRef retDisEnabledKind As PeriodKind, ByRef frmIndex As Integer) As Boolean
        Dim blnRESULT As Boolean = False
        ' Cleared first, so the True path and any False path that records no kind both report
        ' NONE.
        retDisEnabledKind = PeriodKind.NONE

        ' A date equal to either sentinel is not a real date. Only the proxy registration screens
        ' (101 or 201) may proceed without one, and only while the election itself is enabled.
        If intDate = Integer.MinValue OrElse intDate = Integer.MaxValue Then

            '日付が無効ならばとりあえず返す
            If FormIndexOperate.Is代理投票登録(frmIndex) AndAlso IsElectionEnabled Then
                Return True
            End If

            Return False

        ElseIf Not IsElectionEnabled Then

            '選挙が期間外につき使用無効とする
            If mKindStart <> PeriodKind.NONE Then
                ' When the whole election is disabled, the start kind is reported in preference to
                ' the end kind. After SetDisenabled both kinds hold the same value.
                retDisEnabledKind = mKindStart
            ElseIf mKindEnd <> PeriodKind.NONE Then
                retDisEnabledKind = mKindEnd
            End If

        ElseIf intDate < mPeriodStart Then
            '開始前の日付につき使用無効とする
            If mKindStart <> PeriodKind.NONE Then
                ' Example with start 100 and end 200: date 99 lands here and reports the start
                ' kind, and 201 goes to the next branch. Dates 100 and 200 fall through to True
                ' because both bounds are inclusive.
                retDisEnabledKind = mKindStart
            End If

        ElseIf intDate > mPeriodEnd Then
            '終了後の日付につき使用無効とする
            If mKindEnd <> PeriodKind.NONE Then
                ' Reports the end kind, or leaves NONE if no end kind was recorded.
                retDisEnabledKind = mKindEnd
            End If

        Else
            blnRESULT = True

        End If

        Return blnRESULT

    End Function

    ''' <summary>
    ''' 指定された日付は年齢到達しているのかを返す
    ''' </summary>
    ''' <param name="intDate"></param>
    ''' <returns></returns>
    ''' <remarks>年齢到達方式でないならTrueを返す</remarks>
    Public Function IsDateReachAge(ByRef intDate As Integer) As Boolean
        ' A mReachAgeStart of MinValue means no reach-age rule, so every date passes. A value of
        ' MaxValue means no date passes.
        Select Case mReachAgeStart
            Case Integer.MinValue
                Return True

            Case Integer.MaxValue
                Return False

        End Select

        ' The comparison is inclusive: with mReachAgeStart at 100, date 100 returns True and 99
        ' returns False.
        Return (mReachAgeStart <= intDate)
    End Function

    ''' <summary>
    ''' 選挙の使用区分を完全に無効化する
    ''' </summary>
    ''' <param name="intKind"></param>
    ''' <remarks></remarks>
    Public Sub SetDisenabled(ByRef intKind As PeriodKind)

        '既に無効であるならば判定から外す
        If IsElectionEnabled Then
            ' Writes the sentinel pair that IsElectionEnabled tests first. Because this write
            ' happens only while the election is enabled, repeated calls keep the kind from the
            ' first call. The non-overwriting setters cannot undo it, since no integer is below
            ' Integer.MinValue or above Integer.MaxValue.
            mPeriodStart = Integer.MaxValue
            mPeriodEnd = Integer.MinValue
            mKindStart = intKind
            mKindEnd = intKind
        End If

    End Sub

    ''' <summary>
    ''' 選挙名簿の終了日の再設定（テンプレート判定用）
    ''' </summary>
    ''' <param name="intPeriod">再設定する選挙名簿の終了日</param>
    ''' <param name="intKind">再設定する選挙名簿の終了日を規定する型</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetPeriodEnd(ByRef intPeriod As Integer, ByRef intKind As PeriodKind)
        ' Passes False, so through this overload the end date can only move earlier.
        Me.SetPeriodEnd(intPeriod, intKind, False)
    End Sub

    ''' <summary>
    ''' 選挙名簿の終了日の再設定（テンプレート判定用）
    ''' </summary>
    ''' <param name="intPeriod">再設定する選挙名簿の終了日</param>
    ''' <param name="intKind">再設定する選挙名簿の終了日を規定する型</param>
    ''' <param name="isOverwrite">より期日が前の場合のみ再設定する場合はTrue</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetPeriodEnd(ByRef intPeriod As Integer, ByRef intKind As PeriodKind, ByRef isOverwrite As Boolean)

        ' Without isOverwrite the end only narrows. With the end at 200, a call with 150 sets 150
        ' and its kind, and a later call with 180 is ignored. With isOverwrite True, the value and
        ' kind are replaced unconditionally, which can also widen the range.
        If isOverwrite OrElse mPeriodEnd > intPeriod Then
            mPeriodEnd = intPeriod
            mKindEnd = intKind
        End If

    End Sub

    ''' <summary>
    ''' 選挙有効期間開始日付の再設定
    ''' </summary>
    ''' <param name="intPeriod">再設定する開始日</param>
    ''' <param name="intKind">再設定する開始日を規定する型</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetPeriodStart(ByRef intPeriod As Integer, ByRef intKind As PeriodKind)
        ' Passes False, so through this overload the start date can only move later.
        Me.SetPeriodStart(intPeriod, intKind, False)
    End Sub

    ''' <summary>
    ''' 選挙名簿の開始日の再設定
    ''' </summary>
    ''' <param name="intPeriod">再設定する選挙名簿の開始日</param>
    ''' <param name="intKind">再設定する選挙名簿の開始日を規定する型</param>
    ''' <param name="isOverwrite">より期日が後の場合のみ再設定する場合はTrue</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetPeriodStart(ByRef intPeriod As Integer, ByRef intKind As PeriodKind, ByRef isOverwrite As Boolean)
        ' Mirrors SetPeriodEnd: without isOverwrite, a new start is kept only if it is later than
        ' the current one, so 100 followed by 90 leaves 100. The initial Integer.MinValue lets the
        ' first real value always take effect.
        If isOverwrite OrElse mPeriodStart < intPeriod Then
            mPeriodStart = intPeriod
            mKindStart = intKind
        End If
    End Sub

    ''' <summary>
    ''' 年齢到達年月日の設定
    ''' </summary>
    ''' <param name="intPeriod"></param>
    ''' <remarks></remarks>
    Public Sub SetReachAgeStart(ByRef intPeriod As Integer)
        ' Stored without any comparison. Passing Integer.MinValue or MaxValue selects the
        ' always-True or always-False behaviour of IsDateReachAge.
        mReachAgeStart = intPeriod
    End Sub

End Class
