''' <summary>
''' Keeps, for one voter, the date ranges in which they are eligible for each election kind, in two
''' parallel slots (index 0 and 1). It also keeps the reason attached to each range bound,
''' double-registration dates, restoration dates and a log of move events. The setters build this
''' state and mostly narrow ranges rather than widen them unless told to overwrite. The queries read
''' the same arrays: getIndex turns an election kind into a column, getPeriodEnabled decides whether
''' a slot's range is live, and getDateEnabledInfo tests one date against it.
''' GetLatestEnabledDate4Months combines this state with election data to find a last eligible date
''' after a move out.
''' </summary>
Public Class InfoVoterState

    ''' <summary>
    ''' Passing INDEX_ALL, or any value outside 0..INDEX_COUNT-1, to the setters makes them act on
    ''' both slots. INDEX_NORMAL and INDEX_ADD pick a single slot, which the doc comments call 正 and
    ''' 準正.
    ''' </summary>
    Public Const INDEX_ALL As Integer = -1
    Public Const INDEX_NORMAL As Integer = 0
    Public Const INDEX_ADD As Integer = 1

    '移動要求コード
    Public CodeAttribute As String = String.Empty
    '投票所コード
    Public CodePolls As String = String.Empty
    '登録年月日
    Public RegistrationDate As Integer = Integer.MinValue

    ''' <summary>
    ''' Size of the first dimension of the period and reason arrays and of both double-date arrays;
    ''' every slot loop runs from INDEX_NORMAL (0) to INDEX_ADD (1) inside it.
    ''' </summary>
    Private Const INDEX_COUNT As Integer = 2

    '事由の範囲
    Private mRestrictAccept As PeriodKind
    '有権者項目の配列を初期化します
    Private mPeriodStart(,) As Integer
    ''' <summary>
    ''' For each slot and election-kind column, these hold the start and end of the eligible range
    ''' as integers compared numerically, matching the yyyyMMdd integers used later in this class.
    ''' Integer.MinValue as a start or Integer.MaxValue as an end means unbounded. A start of
    ''' MaxValue or an end of MinValue means the range is empty, which is how disablement is stored.
    ''' </summary>
    Private mPeriodEnd(,) As Integer
    ''' <summary>
    ''' Reason recorded with each bound of the matching range cell; PeriodKind.NONE means no reason
    ''' has been given, and getDateEnabledInfo reports these when a date falls outside the range.
    ''' </summary>
    Private mKindStart(,) As PeriodKind
    Private mKindEnd(,) As PeriodKind
    '事由
    Private mKindName As String
    '有権者二重登録日
    Private mDoubleStart() As Integer
    '選挙種類CDの種類数
    Private mLength As Integer
    '行われた処理のログ
    Private mCodeMoved As ArrayList
    ''' <summary>
    ''' Parallel to mCodeMoved: entry i here is the date of the move code at entry i there, so both
    ''' lists must only grow together through SetMoved.
    ''' </summary>
    Private mDateMoved As ArrayList
    '選挙期間二重登録が行われた日
    Private mDoubleDate() As Integer
    '復活処理を行った日
    Private mRestor() As Integer = {Integer.MinValue, Integer.MinValue}
    ''' <summary>
    ''' Positions in mRestor; a position holding Integer.MinValue counts as not set, and the move-in
    ''' position takes precedence in ActiveRestorIndex.
    ''' </summary>
    Private Const INDEX_RESTOR_DIERCT As Integer = 0
    Private Const INDEX_RESTOR_MOVEIN As Integer = 1

    ''' <summary>
    ''' Starts with no reasons, no double dates, an empty move log and no restriction. mLength is
    ''' one less than the number of ElectionWorkKind members, which matches getIndex: it rejects
    ''' NONE and maps each other kind to its value minus one.
    ''' </summary>
    Public Sub New()

        '選挙種類数を初期化
        mLength = [Enum].GetValues(GetType(ElectionWorkKind)).Length - 1
        '有権者項目の配列を初期化
        ReDim mPeriodStart(INDEX_COUNT - 1, mLength - 1)
        ReDim mPeriodEnd(INDEX_COUNT - 1, mLength - 1)
        ReDim mKindStart(INDEX_COUNT - 1, mLength - 1)
        ReDim mKindEnd(INDEX_COUNT - 1, mLength - 1)
        ReDim mDoubleStart(INDEX_COUNT - 1)
        ReDim mDoubleDate(INDEX_COUNT - 1)
        For i As Integer = 0 To INDEX_COUNT - 1
            For j As Integer = 0 To mLength - 1
                ' Slot 0 gets (MinValue, MaxValue), which getPeriodEnabled reads as enabled for
                ' every date. Slot 1 gets (MaxValue, MinValue), which reads as disabled; the
                ' non-overwrite setters can never change those sentinels, so only an overwrite
                ' call opens slot 1.
                Select Case i
                    Case INDEX_NORMAL
                        mPeriodStart(i, j) = Integer.MinValue
                        mPeriodEnd(i, j) = Integer.MaxValue
                    Case Else
                        mPeriodStart(i, j) = Integer.MaxValue
                        mPeriodEnd(i, j) = Integer.MinValue
                End Select
                mKindStart(i, j) = PeriodKind.NONE
                mKindEnd(i, j) = PeriodKind.NONE
            Next
            ' Integer.MaxValue marks a double-registration date as not set; IsDateDoubleStart and
            ' IsDoubleDate skip such slots.
            mDoubleStart(i) = Integer.MaxValue
            mDoubleDate(i) = Integer.MaxValue
        Next

        '処理のログ
        mCodeMoved = New ArrayList
        mDateMoved = New ArrayList

        '事由
        mKindName = String.Empty
        '事由の範囲
        mRestrictAccept = PeriodKind.NONE

    End Sub

    '全般情報
    ''' <summary>
    ''' 有効な復活日を返します
    ''' </summary>
    Public ReadOnly Property ActiveRestor() As Integer
        Get
            ' ActiveRestorIndex returns Integer.MinValue when neither restoration date is set, and
            ' the range check sends that case to the Integer.MinValue result.
            Dim intIndex As Integer = Me.ActiveRestorIndex
            If intIndex >= 0 AndAlso intIndex < mRestor.Length Then

                Return mRestor(intIndex)

            End If
            Return Integer.MinValue
        End Get
    End Property
    ''' <summary>
    ''' 復活処理が行われた形跡があるか返します
    ''' </summary>
    Public ReadOnly Property HasRestor() As Boolean
        Get
            Return Me.ActiveRestor <> Integer.MinValue
        End Get
    End Property
    ''' <summary>
    ''' 復活処理が行われた形跡があるか返します
    ''' </summary>
    Public ReadOnly Property HasRestorDirect() As Boolean
        Get
            Return mRestor(INDEX_RESTOR_DIERCT) <> Integer.MinValue
        End Get
    End Property
    ''' <summary>
    ''' 復活処理が行われた形跡があるか返します
    ''' </summary>
    Public ReadOnly Property HasRestorMoveIn() As Boolean
        Get
            Return mRestor(INDEX_RESTOR_MOVEIN) <> Integer.MinValue
        End Get
    End Property
    ''' <summary>
    ''' 事由の範囲設定があるか返します
    ''' </summary>
    Public ReadOnly Property HasRestrictAccept() As Boolean
        Get
            Return mRestrictAccept <> PeriodKind.NONE
        End Get
    End Property
    ''' <summary>
    ''' 有効な復活のインデックスを返します
    ''' </summary>
    Public ReadOnly Property ActiveRestorIndex() As Integer
        Get
            ' The move-in date wins whenever it is set, even if a direct restoration date is also
            ' set; the direct date is used only when it stands alone.
            If Me.HasRestorMoveIn Then
                Return 1
            ElseIf Me.HasRestorDirect Then
                Return 0
            End If
            Return Integer.MinValue
        End Get
    End Property

    Public ReadOnly Property IsVoterEnabled() As Boolean
        Get

            ' Returns True as soon as any slot of any election kind has a live range, so a freshly
            ' constructed object answers True because slot 0 starts open.
            For i As Integer = 0 To INDEX_COUNT - 1
                For j As Integer = 0 To mLength - 1
                    If Me.getPeriodEnabled(i, j) Then Return True
                Next
            Next
            Return False

        End Get
    End Property

    Public ReadOnly Property IsMoved() As Boolean
        Get
            Return mCodeMoved.Count > 0
        End Get
    End Property

    '事由の値を取得します
    Public ReadOnly Property KindName() As String
        Get
            Return mKindName
        End Get
    End Property
    '範囲の事由の値を設定・取得します
    Public Property RestrictAccept() As PeriodKind
        Get
            Return mRestrictAccept
        End Get
        Set(ByVal value As PeriodKind)
            mRestrictAccept = value
        End Set
    End Property

    ''' <summary>
    ''' Scans the parallel move log and returns the earliest date logged for the given code, or
    ''' Integer.MinValue when the code never appears. Example: entries (A, 20190301), (B, 20190201)
    ''' and (A, 20190115) give 20190115 for A.
    ''' </summary>
    Public Function GetMoveDate(ByRef intChange As ChangeCodeKind00) As Integer
        Dim blnChange As Boolean = False
        Dim intDate As Integer = Integer.MaxValue

        For i As Integer = 0 To mCodeMoved.Count - 1
            If CType(mCodeMoved(i), ChangeCodeKind00) = intChange Then
                blnChange = True
                If intDate > CInt(mDateMoved(i)) Then
                    intDate = CInt(mDateMoved(i))
                End If
            End If
        Next

        If blnChange Then Return intDate
        Return Integer.MinValue
    End Function

#Region " hasX "

    ''' <summary>
    ''' Checks the reason on both bounds of every cell in both slots, enabled or not, so reasons
    ''' left behind by SetDisenabled still match.
    ''' </summary>
    Public Function HasKind(ByRef intKind As PeriodKind) As Boolean

        For i As Integer = 0 To INDEX_COUNT - 1
            For j As Integer = 0 To mLength - 1
                If mKindStart(i, j) = intKind Then Return True
                If mKindEnd(i, j) = intKind Then Return True
            Next
        Next
        Return False

    End Function

    Public Function HasMoved(ByRef intChange As ChangeCodeKind00) As Boolean

        For i As Integer = 0 To mCodeMoved.Count - 1
            If CType(mCodeMoved(i), ChangeCodeKind00) = intChange Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' True if either slot has a double-registration start on or before the date; an unset slot
    ''' (MaxValue) or a date of Integer.MaxValue never matches.
    ''' </summary>
    Public Function IsDateDoubleStart(ByRef intDate As Integer) As Boolean

        For i As Integer = 0 To INDEX_COUNT - 1
            If intDate < Integer.MaxValue AndAlso mDoubleStart(i) < Integer.MaxValue AndAlso mDoubleStart(i) <= intDate Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Same test as IsDateDoubleStart but against mDoubleDate, which SetDoubleDate fills.
    ''' </summary>
    Public Function IsDoubleDate(ByRef intDate As Integer) As Boolean

        For i As Integer = 0 To INDEX_COUNT - 1
            If intDate < Integer.MaxValue And mDoubleDate(i) < Integer.MaxValue Then
                If mDoubleDate(i) <= intDate Then Return True
            End If
        Next
        Return False

    End Function

    Public Function IsDateEnabled(ByVal intWorkKind As ElectionWorkKind, ByRef intDate As Integer) As Boolean
        Dim retEnabled As Boolean = False

        ' Literals are passed for the extra outputs, and VB hands a ByRef parameter a temporary
        ' when given a literal, so the double flag and reason are discarded. With frmIndex as
        ' Integer.MinValue, an unset date is judged by whatever FormIndexOperate.Is代理投票登録 answers
        ' for that index.
        Me.getDateEnabledInfo(Me.getIndex(intWorkKind), intDate, retEnabled, False, PeriodKind.NONE, Integer.MinValue)
        Return retEnabled

    End Function

    Public Function IsDateEnabled(ByVal intWorkKind As ElectionWorkKind, ByRef intDate As Integer, _
                                  ByRef retIsDouble As Boolean, ByRef retDisEnabledKind As PeriodKind, ByRef frmIndex As Integer) As Boolean
        '指定された日付時点での有効期間情報を返します。（必須：選挙種類、オプション：選挙種類）
        '　　intWorkKind　：選挙種類
        '　　intDate　：　日付
        '　　retDisEnabledKind　：　無効期間の事由を返す。（無効でない場合はNONE）
        '　　frmIndex　：　フォームインデックス

        Dim retEnabled As Boolean = False

        ' The caller receives the double-registration flag and the disabling reason through its
        ' ByRef arguments; getDateEnabledInfo resets each output first, so earlier values in the
        ' caller's variables are not kept.
        Me.getDateEnabledInfo(Me.getIndex(intWorkKind), intDate, retEnabled, retIsDouble, retDisEnabledKind, frmIndex)
        Return retEnabled
    End Function

    Public Function IsKindEnabled(ByVal intWorkKind As ElectionWorkKind) As Boolean

        Dim intIndexWorkKind As Integer = Me.getIndex(intWorkKind)
        ' getIndex returns Integer.MinValue for NONE or an out-of-range kind, and that value must
        ' be rejected before it indexes the arrays.
        If intIndexWorkKind < 0 OrElse intIndexWorkKind >= mLength Then Return False
        For i As Integer = INDEX_NORMAL To INDEX_ADD
            If Me.getPeriodEnabled(i, intIndexWorkKind) Then Return True
        Next
        Return False
    End Function

#End Region

#Region " setX "

#Region " 復活 "

    Public Sub SetDoubleStart(ByRef intIndex As Integer, ByRef intDate As Integer)

        Me.SetDoubleStart(intIndex, intDate, False)

    End Sub

    ''' <summary>
    ''' Without overwrite a slot only moves to a later date: an existing date on or after intDate is
    ''' kept, so repeated calls leave the latest one. For example, 20190501 followed by 20190401
    ''' keeps 20190501, and an unset slot (MaxValue) always accepts.
    ''' </summary>
    Public Sub SetDoubleStart(ByRef intIndex As Integer, ByRef intDate As Integer, ByRef isOverwrite As Boolean)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD

        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then

            startIndex = intIndex
            endIndex = intIndex

        End If

        For i As Integer = startIndex To endIndex

            If Not isOverwrite Then
                If mDoubleStart(i) <> Integer.MaxValue AndAlso mDoubleStart(i) >= intDate Then
                    Continue For
                End If
            End If
            mDoubleStart(i) = intDate

        Next

    End Sub

    Public Sub SetDoubleDate(ByRef intIndex As Integer, ByRef intDate As Integer)

        Me.SetDoubleDate(intIndex, intDate, False)

    End Sub

    ''' <summary>
    ''' Same keep-the-later rule as SetDoubleStart, applied to the dates that IsDoubleDate reports.
    ''' </summary>
    Public Sub SetDoubleDate(ByRef intIndex As Integer, ByRef intDate As Integer, ByRef isOverwrite As Boolean)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD

        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then

            startIndex = intIndex
            endIndex = intIndex

        End If

        For i As Integer = startIndex To endIndex

            If Not isOverwrite Then
                If mDoubleDate(i) <> Integer.MaxValue AndAlso mDoubleDate(i) >= intDate Then
                    Continue For
                End If
            End If
            mDoubleDate(i) = intDate

        Next

    End Sub

    ''' <summary>
    ''' Closes every range in the selected slot or slots by setting start to MaxValue and end to
    ''' MinValue. The reason goes only onto cells that were still enabled, so a cell disabled
    ''' earlier keeps its first reason; that is why the enabled check must run before the range is
    ''' collapsed.
    ''' </summary>
    Public Sub SetDisenabled(ByRef intIndex As Integer, ByRef intKind As PeriodKind, ByRef strText As String)

        ' The text is taken only while some cell in either slot is still enabled before this call
        ' disables anything. Once everything is disabled, later calls keep the first text, and
        ' this check looks at both slots even when intIndex selects one.
        If Me.IsVoterEnabled Then mKindName = strText

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD

        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then
            startIndex = intIndex
            endIndex = intIndex
        End If

        For i As Integer = startIndex To endIndex
            For j As Integer = 0 To mLength - 1
                If Me.getPeriodEnabled(i, j) Then
                    '有効な場合
                    mKindStart(i, j) = intKind
                    mKindEnd(i, j) = intKind
                End If

                mPeriodStart(i, j) = Integer.MaxValue
                mPeriodEnd(i, j) = Integer.MinValue
            Next
        Next

    End Sub

    ''' <summary>
    ''' Single-column version of the disablement above. An election kind that getIndex rejects
    ''' leaves every slot untouched, and mKindName is never changed here.
    ''' </summary>
    Public Sub SetDisenabled(ByRef intIndex As Integer, ByVal intWorkKind As ElectionWorkKind, ByRef intKind As PeriodKind)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD
        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then
            startIndex = intIndex
            endIndex = intIndex
        End If

        For i As Integer = startIndex To endIndex
            Dim intIndexWorkKind As Integer = Me.getIndex(intWorkKind)
            If intIndexWorkKind <> System.Int32.MinValue Then
                If Me.getPeriodEnabled(i, intIndexWorkKind) Then
                    '有効な場合
                    mKindStart(i, intIndexWorkKind) = intKind
                    mKindEnd(i, intIndexWorkKind) = intKind
                End If
                mPeriodStart(i, intIndexWorkKind) = Integer.MaxValue
                mPeriodEnd(i, intIndexWorkKind) = Integer.MinValue
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends to both log lists together so their indexes stay aligned; duplicates and
    ''' out-of-order dates are kept as given.
    ''' </summary>
    Public Sub SetMoved(ByRef intChange As ChangeCodeKind00, ByRef intDate As Integer)
        mCodeMoved.Add(intChange)
        mDateMoved.Add(intDate)
    End Sub

#End Region

#Region " 期間終了 "

    ''' <summary>
    ''' 期間終わり(失効日)設定
    ''' </summary>
    ''' <param name="intIndex">正：0　準正：1</param>
    ''' <param name="intPeriod">終了年月日</param>
    ''' <param name="intKind">事由</param>
    Public Sub SetPeriodEnd(ByRef intIndex As Integer, ByRef intPeriod As Integer, ByRef intKind As PeriodKind)

        Me.SetPeriodEnd(intIndex, intPeriod, intKind, False)

    End Sub
    ''' <summary>
    ''' 期間終わり(失効日)の上書き設定を行います.
    ''' </summary>
    Public Sub SetPeriodEnd(ByRef intIndex As Integer, ByRef intPeriod As Integer, ByRef intKind As PeriodKind, ByRef isOverwrite As Boolean)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD

        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then
            startIndex = intIndex
            endIndex = intIndex
        End If

        For i As Integer = startIndex To endIndex
            For j As Integer = 0 To mLength - 1
                ' Without overwrite an end only moves earlier, so successive calls keep the
                ' earliest end and the reason that came with it. For example, 20190930 followed by
                ' 20191231 stays 20190930, and an end of Integer.MinValue (disabled) changes only
                ' with overwrite.
                If isOverwrite Or (mPeriodEnd(i, j) > intPeriod) Then
                    mPeriodEnd(i, j) = intPeriod
                    mKindEnd(i, j) = intKind
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' 期間終わり(失効日)設定
    ''' </summary>
    ''' <param name="intIndex">正：0　準正：1</param>
    ''' <param name="intWorkKind">選挙種類</param>
    ''' <param name="intPeriod">終了年月日</param>
    ''' <param name="intKind">事由</param>
    Public Sub SetPeriodEnd(ByRef intIndex As Integer, ByVal intWorkKind As ElectionWorkKind, ByRef intPeriod As Integer, _
                            ByRef intKind As PeriodKind)

        Me.SetPeriodEnd(intIndex, intWorkKind, intPeriod, intKind, False)

    End Sub

    Public Sub SetPeriodEnd(ByRef intIndex As Integer, ByVal intWorkKind As ElectionWorkKind, ByRef intPeriod As Integer, _
                            ByRef intKind As PeriodKind, ByRef isOverwrite As Boolean)

        Dim intIndexWorkKind As Integer = Me.getIndex(intWorkKind)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD

        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then
            startIndex = intIndex
            endIndex = intIndex
        End If

        For i As Integer = startIndex To endIndex
            If intIndexWorkKind <> System.Int32.MinValue Then
                ' Same earlier-only rule limited to one column; an election kind that getIndex
                ' rejects changes nothing in either slot.
                If isOverwrite Or (mPeriodEnd(i, intIndexWorkKind) > intPeriod) Then
                    mPeriodEnd(i, intIndexWorkKind) = intPeriod
                    mKindEnd(i, intIndexWorkKind) = intKind
                End If
            End If
        Next

    End Sub

#End Region

#Region " 期間開始 "

    ''' <summary>
    ''' 期間始まり(被旨日)設定.
    ''' </summary>
    ''' <param name="intIndex">正：0　準正：1</param>
    ''' <param name="intPeriod">開始年月日</param>
    ''' <param name="intKind">事由</param>
    Public Sub SetPeriodStart(ByRef intIndex As Integer, ByRef intPeriod As Integer, ByRef intKind As PeriodKind)

        Me.SetPeriodStart(intIndex, intPeriod, intKind, False)

    End Sub
    ''' <summary>
    ''' 期間始まり(被旨日)設定.
    ''' </summary>
    Public Sub SetPeriodStart(ByRef intIndex As Integer, ByRef intPeriod As Integer, ByRef intKind As PeriodKind, ByRef isOverwrite As Boolean)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD

        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then
            startIndex = intIndex
            endIndex = intIndex
        End If

        For i As Integer = startIndex To endIndex
            For j As Integer = 0 To mLength - 1

                ' Without overwrite a start only moves later, so repeated calls keep the latest
                ' start and its reason. A disabled cell (start Integer.MaxValue) never passes this
                ' test and needs overwrite to reopen.
                If isOverwrite Or (mPeriodStart(i, j) < intPeriod) Then
                    mPeriodStart(i, j) = intPeriod
                    mKindStart(i, j) = intKind
                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' 期間始まり(被旨日)設定.
    ''' </summary>
    ''' <param name="intIndex">正：0　準正：1</param>
    ''' <param name="intWorkKind">選挙種類</param>
    ''' <param name="intPeriod">開始年月日</param>
    ''' <param name="intKind">事由</param>
    Public Sub SetPeriodStart(ByRef intIndex As Integer, ByVal intWorkKind As ElectionWorkKind, ByRef intPeriod As Integer, _
                              ByRef intKind As PeriodKind)

        Me.SetPeriodStart(intIndex, intWorkKind, intPeriod, intKind, False)

    End Sub
    ''' <summary>
    ''' 期間始まり(被旨日)設定.
    ''' </summary>
    Public Sub SetPeriodStart(ByRef intIndex As Integer, ByVal intWorkKind As ElectionWorkKind, ByRef intPeriod As Integer, _
                              ByRef intKind As PeriodKind, ByRef isOverwrite As Boolean)

        Dim intIndexWorkKind As Integer = Me.getIndex(intWorkKind)

        Dim startIndex As Integer = INDEX_NORMAL
        Dim endIndex As Integer = INDEX_ADD
        If intIndex >= INDEX_NORMAL AndAlso intIndex < INDEX_COUNT Then
            startIndex = intIndex
            endIndex = intIndex
        End If


        For i As Integer = startIndex To endIndex
            If intIndexWorkKind <> System.Int32.MinValue Then
                ' Same later-only rule limited to one column; a rejected election kind changes
                ' nothing.
                If isOverwrite Or (mPeriodStart(i, intIndexWorkKind) < intPeriod) Then
                    mPeriodStart(i, intIndexWorkKind) = intPeriod
                    mKindStart(i, intIndexWorkKind) = intKind
                End If
            End If
        Next

    End Sub

#End Region

#Region " 復活 "

    ''' <summary>
    ''' Passing Integer.MinValue here clears that restoration date, since every restoration property
    ''' treats MinValue as unset.
    ''' </summary>
    Public Sub SetRestorDirect(ByVal intRestor As Integer)
        mRestor(INDEX_RESTOR_DIERCT) = intRestor
    End Sub
    Public Sub SetRestorMoveIn(ByVal intRestor As Integer)
        mRestor(INDEX_RESTOR_MOVEIN) = intRestor
    End Sub

#End Region

#End Region

#Region "　ローカルメソッド "

    ''' <summary>
    ''' Walks slot 0 then slot 1 for one column. A slot that is disabled, or whose range the date
    ''' falls outside, supplies a reason: the start reason on the early side, the end reason on the
    ''' late side. A later slot's non-NONE reason replaces an earlier one. The first slot whose
    ''' range holds the date ends the walk with enabled True, reason NONE and that slot's double
    ''' flag.
    ''' </summary>
    Private Sub getDateEnabledInfo(ByRef intWorkKindIndex As Integer, ByRef intDate As Integer, _
                                        ByRef retEnabled As Boolean, ByRef retIsDouble As Boolean, _
                                        ByRef retDisEnabledKind As PeriodKind, ByRef frmIndex As Integer)
        '指定された日付時点での有効期間情報を返します。
        '　　intWorkKindIndex　：選挙種類インデックス
        '　　intDate　：　日付
        '　　retEnabled　：　有効・無効状態を返す
        '　　retDisEnabledKind　：　無効期間の事由を返す。（無効でない場合はNONE）
        '　　frmIndex　：　フォームインデックス

        retEnabled = False
        retIsDouble = False
        retDisEnabledKind = PeriodKind.NONE

        '選挙種類索引が不正な場合は中止
        If intWorkKindIndex = System.Int32.MinValue _
            Or intWorkKindIndex < 0 _
            Or intWorkKindIndex >= mLength Then
            Exit Sub
        End If

        ' MinValue or MaxValue as the date means there is no date to test. The result is then
        ' enabled only for a form index that FormIndexOperate.Is代理投票登録 accepts, and only if some
        ' slot of this column is enabled; no reason is reported.
        If intDate = Integer.MinValue OrElse intDate = Integer.MaxValue Then

            If FormIndexOperate.Is代理投票登録(frmIndex) Then
                '無効・有効が不定の場合。
                'ただし、代理投票登録が対象の場合は、選挙の有効期間は無視する。


                For i As Integer = INDEX_NORMAL To INDEX_ADD
                    If Me.getPeriodEnabled(i, intWorkKindIndex) Then
                        retEnabled = True
                        Exit For
                    End If
                Next
            End If

        Else
            '有効・無効が判定可能な場合

            '事由、期間、復活の有無を基に、有効性を判定します。
            Dim disPeriodStart As PeriodKind
            Dim disPeriodEnd As PeriodKind
            For i As Integer = INDEX_NORMAL To INDEX_ADD
                disPeriodStart = mKindStart(i, intWorkKindIndex)
                disPeriodEnd = mKindEnd(i, intWorkKindIndex)

                ' Example: slot 0 holds 20190401..20190930 with end reason K, and slot 1 is
                ' disabled with no reasons. For 20191001, slot 0 reports K and slot 1 adds
                ' nothing, so the result is disabled with reason K. Unbounded ends (MinValue
                ' start, MaxValue end) can never be passed by a real date.
                If Me.getPeriodEnabled(i, intWorkKindIndex) = False Then
                    '有効期間ではない（[null..null]）の場合。
                    If disPeriodStart <> PeriodKind.NONE Then
                        'null..xの場合
                        retDisEnabledKind = disPeriodStart
                    ElseIf disPeriodEnd <> PeriodKind.NONE Then
                        'x..nullの場合
                        retDisEnabledKind = disPeriodEnd
                    End If
                Else
                    '有効期間である場合。
                    If intDate < mPeriodStart(i, intWorkKindIndex) Then
                        'xが開始日より小さい場合
                        '（null..x] or [x..nulll]は除外していると仮定）
                        '有効範囲の開始より前なら、[x..end]状態と見なし、事由を返す。
                        If disPeriodStart <> PeriodKind.NONE Then
                            'null..xの場合
                            retDisEnabledKind = disPeriodStart
                        End If
                    ElseIf intDate > mPeriodEnd(i, intWorkKindIndex) Then
                        'xが終了日より大きい場合
                        '（null..x] or [x..null] は除外していると仮定）
                        '有効範囲の終端より後なら、[start...x]状態と見なし、事由を返す。
                        If disPeriodEnd <> PeriodKind.NONE Then
                            'x..nullの場合
                            retDisEnabledKind = disPeriodEnd
                        End If
                    Else
                        '#### Case 4	[start....x....end]
                        '有効性を満たす場合
                        retEnabled = True
                        ' If mDoubleStart for this slot is still MaxValue, the double flag comes
                        ' out False for any real date, because the date must reach it.
                        retDisEnabledKind = PeriodKind.NONE

                        '2重登録 IsDouble
                        retIsDouble = intDate >= mDoubleStart(i)

                        '見つかった時点で判定終了
                        Exit For

                    End If
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' 選挙種類コードから選挙種類配列のインデックスを取得します。 選挙種類コードが空の場合はInteger.MinValueを返します。
    ''' </summary>
    ''' <param name="intWorkKind">選挙種類コード</param>
    ''' <returns>選挙種類配列インデックス</returns>
    Private Function getIndex(ByRef intWorkKind As ElectionWorkKind) As Integer
        ' NONE, and any value whose index falls outside the range check, give Integer.MinValue,
        ' which each caller tests before indexing.
        If intWorkKind <> ElectionWorkKind.NONE Then
            Dim index As Int32 = intWorkKind - 1
            If index >= 0 And index < mPeriodStart.Length Then
                Return index
            End If
        End If
        Return Integer.MinValue
    End Function

    ''' <summary>
    ''' 有効期間かを取得します.
    ''' </summary>
    ''' <param name="intIndex">正：0　準正：1</param>
    ''' <param name="intIndexWorkKind">選挙種類の引数</param>
    ''' <returns>有効期間ならTrue</returns>
    Private Function getPeriodEnabled(ByRef intIndex As Integer, ByRef intIndexWorkKind As Integer) As Boolean

        '有効期間の始めと終わり
        Dim intStart As Integer
        Dim intEnd As Integer
        ' The sentinel checks run in this order so an empty marker on either side wins over an
        ' unbounded one on the other: (MaxValue, MaxValue) is disabled and (MinValue, MaxValue) is
        ' enabled. Only when both ends are real dates does the comparison decide; for example,
        ' 20200101..20191231 is disabled.
        intStart = mPeriodStart(intIndex, intIndexWorkKind)
        intEnd = mPeriodEnd(intIndex, intIndexWorkKind)

        '　if　開始<=終了 then　真　else　偽
        If intStart = Integer.MaxValue Then Return False
        If intEnd = Integer.MinValue Then Return False
        If intStart = Integer.MinValue Then Return True
        If intEnd = Integer.MaxValue Then Return True
        Return intStart <= intEnd

    End Function

#End Region

#Region "　最終選挙人資格有効日取得 "

    Public Function GetLatestEnabledDate4Months(ByVal staElections() As InfoElectionState) As Integer
        '最終選挙人資格有効日（全ての選挙種類の末日のうち、最も遅い日付）を取得する。
        '　　　　  staElections　：　選挙状態オブジェクトリスト

        Dim retInt As Integer = Integer.MinValue
        Dim intTmp As Integer = Integer.MinValue

        ' Only elections reporting IsElectionEnabled are considered, and the greatest result wins;
        ' an empty array or no qualifying election returns Integer.MinValue.
        For iLoop As Integer = 0 To staElections.Length - 1
            If staElections(iLoop).IsElectionEnabled Then
                intTmp = getLastEnabledDate4Months(staElections(iLoop).Election)
                If retInt < intTmp Then
                    retInt = intTmp
                End If
            End If
        Next

        Return retInt

    End Function

    Private Function getLastEnabledDate4Months(ByVal wElection As ElectionData) As Integer
        '選挙人資格有効過剰日（選挙の末日のうち、最も遅い日付）を取得する。
        '　　　　  wElection　：　選挙データ

        Dim retInt As Integer = Integer.MinValue

        Dim workIndex As Integer = Me.getIndex(wElection.WorkKindCode)

        ' Only slot 0 is consulted, and only when its range for this election's kind is live and
        ' its end reason is one of the three 転出 kinds; anything else returns Integer.MinValue.
        If Me.getPeriodEnabled(INDEX_NORMAL, workIndex) Then

            '最終選挙人資格有効日（旧資格有効申請=転出日付）
            Select Case mKindEnd(INDEX_NORMAL, workIndex)
                Case PeriodKind.県外転出, PeriodKind.県内転出, PeriodKind.国外転出
                    ' 旧資格有効申請当日と当日を含む過去4か月

                    '旧資格有効申請の処理(及び）期日前投票登録する当日日付
                    Dim dateOfDay As Integer = Integer.MinValue
                    ' ExecuteDay and VoteStart are rendered with the yyyyMMdd pattern and parsed
                    ' back to integers, so they compare directly with the stored range dates.
                    AppGlobal.Format.TryParseInteger(AppGlobal.Format.ToGG(wElection.ExecuteDay, "yyyyMMdd"), dateOfDay)

                    '転出処理日
                    Dim dateLastEnd As Integer = mPeriodEnd(INDEX_NORMAL, workIndex)
                    If dateLastEnd < dateOfDay Then  '転出処理日を基準に、処理日がその前かどうかを確認。(処理日は、ElectionData;ExecuteDay)

                        '転出処理日直前までのGetMoveDateを取得
                        Dim dateLastEndNotChanged As Integer = Me.GetMoveDate(Me.periodKindtoChangeCodeKind00(mKindEnd(INDEX_NORMAL, workIndex)))
                        ' GetMoveDate gives the earliest logged date for the matching move code,
                        ' or Integer.MinValue when none is logged, in which case any real end date
                        ' passes. Example: end 20190310, execute day 20190320, earliest logged
                        ' move 20190301 and vote start 20190305 return 20190310. With a vote start
                        ' of 20190315 the result stays Integer.MinValue.
                        If dateLastEnd > dateLastEndNotChanged Then  '転出処理を取り消されていないかどうか

                            '選挙の投票開始日
                            ' 選挙の投票開始が処理日より先であってはならないので、転出前日が適用
                            Dim dateWorkStart As Integer = Integer.MinValue
                            AppGlobal.Format.TryParseInteger(AppGlobal.Format.ToGG(wElection.VoteStart, "yyyyMMdd"), dateWorkStart)
                            If dateLastEnd >= dateWorkStart Then
                                retInt = dateLastEnd
                            End If

                        End If
                    End If

            End Select
        End If

        Return retInt

    End Function

    ''' <summary>
    ''' Maps each of the three move-out reasons to the ChangeCodeKind00 member of the same name so
    ''' the move log can be searched; every other reason maps to NONE.
    ''' </summary>
    Private Function periodKindtoChangeCodeKind00(ByVal pPeriodKind As PeriodKind) As ChangeCodeKind00
        '呼び出しこうえいと一致している事を前提

        Select Case pPeriodKind
            Case PeriodKind.国外転出
                Return ChangeCodeKind00.国外転出
            Case PeriodKind.県外転出
                Return ChangeCodeKind00.県外転出
            Case PeriodKind.県内転出
                Return ChangeCodeKind00.県内転出
            Case Else
                Return ChangeCodeKind00.NONE
        End Select

    End Function

#End Region

End Class
