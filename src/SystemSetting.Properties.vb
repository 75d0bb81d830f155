Option Compare Text

Partial Public Class SystemSetting
    Inherits SettingBasis

#Region "郵便番号から住所を取得"
#End Region

#Region "ｻｳﾝﾄﾞ音声選択"
#End Region

#Region "ｼﾝｸﾞﾙｻｲﾝｵﾝ機能"
#End Region

#Region "事前選挙人名簿システム"
#End Region

#Region "導入時の読込み"
#End Region

#Region "事前選挙人名簿・可変表示"
#End Region

#Region "詳細表示の地区を表示"
#End Region

#Region "終了時のメッセージ表示"
#End Region


#Region " 各種 "
#End Region

#Region " 受理の特殊仕様 "
#End Region

#Region "一括印刷の禁止項目"
#End Region

#Region "区分け選挙の世帯票で１世帯を二場所から投票可能"
#End Region








#Region "再来型の投票"
#End Region

#Region "不在者投票"
#End Region


    Public Property AcceptClear As AcceptClearKind
        Get
            ' The getter reads slot 0, the value in effect, while the setter below writes slot 1.
            ' An assignment is therefore not seen here until the value reaches slot 0. The same
            ' split holds for every plain property that follows, so reading a property right after
            ' setting it can return the earlier value.
            Return mAcceptClear(0)
        End Get
        Set(value As AcceptClearKind)
            ' Stored as given, with no range check. Of the setters in this file, only
            ' AcceptPlaceExecuteDay adjusts its input. Only CheckRegisteredDate, AcceptExecuteDay
            ' and the read-only properties return something other than the raw slot 0.
            mAcceptClear(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer with no bounds check in either accessor. Zero, negative and very large
    ''' values are all staged and returned unchanged, so any limit on the search size has to be
    ''' applied by the code that reads this property.
    ''' </summary>
    Public Property AcceptSearchMax As Integer
        Get
            Return mAcceptSearchMax(0)
        End Get
        Set(value As Integer)
            mAcceptSearchMax(1) = value
        End Set
    End Property

    ''' <summary>
    ''' The enum value is not validated. Visual Basic lets any Integer be converted to
    ''' AcceptKanaTextKind, so a number matching none of its members can be staged and later
    ''' returned. Code that branches on this property should keep a Case Else.
    ''' </summary>
    Public Property AcceptKanaText As AcceptKanaTextKind
        Get
            Return mAcceptKanaText(0)
        End Get
        Set(value As AcceptKanaTextKind)
            mAcceptKanaText(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain flag held in its own slots. Nothing in this file ties it to
    ''' AcceptConfirmDeputy or AcceptDeputyByList, so each of those is set and read on its own.
    ''' </summary>
    Public Property AcceptNeedDeputy As Boolean
        Get
            Return mAcceptNeedDeputy(0)
        End Get
        Set(value As Boolean)
            mAcceptNeedDeputy(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is independent of ExpandWitness. Setting one flag leaves the other's slots untouched,
    ''' so a caller that needs both must set both.
    ''' </summary>
    Public Property AcceptNeedWitness As Boolean
        Get
            Return mAcceptNeedWitness(0)
        End Get
        Set(value As Boolean)
            mAcceptNeedWitness(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer with no range check. A count of 0 or a negative count is stored as given,
    ''' and this property gives it no special meaning.
    ''' </summary>
    Public Property AcceptHistoryCount As Integer
        Get
            Return mAcceptHistoryCount(0)
        End Get
        Set(value As Integer)
            mAcceptHistoryCount(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is stored apart from AcceptSoundPath. Choosing a kind here does not check or clear the
    ''' path, and assigning a path does not change the kind.
    ''' </summary>
    Public Property AcceptSoundKind As SoundKind
        Get
            Return mAcceptSoundKind(0)
        End Get
        Set(value As SoundKind)
            mAcceptSoundKind(1) = value
        End Set
    End Property

    ''' <summary>
    ''' The string is returned exactly as staged. Nothing, an empty string and a relative path all
    ''' pass through unchanged. Unlike ErrorLogDirPath, no full-path form of this value is computed
    ''' in this file.
    ''' </summary>
    Public Property AcceptSoundPath As String
        Get
            Return mAcceptSoundPath(0)
        End Get
        Set(value As String)
            mAcceptSoundPath(1) = value
        End Set
    End Property

    ''' <summary>
    ''' The flag does not gate SingleSignOnID. That getter returns its stored text even while this
    ''' reads False.
    ''' </summary>
    Public Property SingleSignOn As Boolean
        Get
            Return mSingleSignOn(0)
        End Get
        Set(value As Boolean)
            mSingleSignOn(1) = value
        End Set
    End Property

    ''' <summary>
    ''' The text is kept as given, with no trimming or format check, and it may be Nothing.
    ''' </summary>
    Public Property SingleSignOnID As String
        Get
            Return mSingleSignOnID(0)
        End Get
        Set(value As String)
            mSingleSignOnID(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer level with no bounds check. Any value, including a negative one, is
    ''' staged and returned unchanged.
    ''' </summary>
    Public Property AcceptLevelDayChange As Integer
        Get
            Return mAcceptLevelDayChange(0)
        End Get
        Set(value As Integer)
            mAcceptLevelDayChange(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is handled the same way as AcceptLevelDayChange but stored in its own slots. Changing
    ''' one level never moves the other.
    ''' </summary>
    Public Property AcceptLevelDoReject As Integer
        Get
            Return mAcceptLevelDoReject(0)
        End Get
        Set(value As Integer)
            mAcceptLevelDoReject(1) = value
        End Set
    End Property

    Public Property AcceptAutoPrintTicket As Boolean
        Get
            Return mAcceptAutoPrintTicket(0)
        End Get
        Set(value As Boolean)
            mAcceptAutoPrintTicket(1) = value
        End Set
    End Property

    Public Property AcceptClearAttention As Boolean
        Get
            Return mAcceptClearAttention(0)
        End Get
        Set(value As Boolean)
            mAcceptClearAttention(1) = value
        End Set
    End Property

    Public Property AcceptShowMessage As Boolean
        Get
            Return mAcceptShowMessage(0)
        End Get
        Set(value As Boolean)
            mAcceptShowMessage(1) = value
        End Set
    End Property

    Public Property AcceptShowDayAttention As Boolean
        Get
            Return mAcceptShowDayAttention(0)
        End Get
        Set(value As Boolean)
            mAcceptShowDayAttention(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Although the name reads like a flag, this is an Integer. Values other than 0 and 1 are
    ''' stored and returned as given, and nothing here maps them to True or False.
    ''' </summary>
    Public Property AcceptVotePrintEnabled As Integer
        Get
            Return mAcceptVotePrintEnabled(0)
        End Get
        Set(value As Integer)
            mAcceptVotePrintEnabled(1) = value
        End Set
    End Property

    Public Property AcceptWideButtonEnabled As Boolean
        Get
            Return mAcceptWideButtonEnabled(0)
        End Get
        Set(value As Boolean)
            mAcceptWideButtonEnabled(1) = value
        End Set
    End Property

    Public Property AcceptTransMessage As Boolean
        Get
            Return mAcceptTransMessage(0)
        End Get
        Set(value As Boolean)
            mAcceptTransMessage(1) = value
        End Set
    End Property

    ''' <summary>
    ''' As a Date this can never return Nothing. In Visual Basic, assigning Nothing stages the
    ''' default Date value instead, so a caller testing for a missing date must compare against that
    ''' default.
    ''' </summary>
    Public Property AcceptTransDate As Date
        Get
            Return mAcceptTransDate(0)
        End Get
        Set(value As Date)
            mAcceptTransDate(1) = value
        End Set
    End Property

    Public Property AcceptUseBackground As Boolean
        Get
            Return mAcceptUseBackground(0)
        End Get
        Set(value As Boolean)
            mAcceptUseBackground(1) = value
        End Set
    End Property

    Public Property AcceptChangeViewIgnoreLevel As Boolean
        Get
            Return mAcceptChangeViewIgnoreLevel(0)
        End Get
        Set(value As Boolean)
            mAcceptChangeViewIgnoreLevel(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This and AcceptUseEnterFocus have separate slots. Both can be True at once, and this class
    ''' does not make them exclusive.
    ''' </summary>
    Public Property AcceptUseTabFocus As Boolean
        Get
            Return mAcceptUseTabFocus(0)
        End Get
        Set(value As Boolean)
            mAcceptUseTabFocus(1) = value
        End Set
    End Property

    Public Property AcceptUseEnterFocus As Boolean
        Get
            Return mAcceptUseEnterFocus(0)
        End Get
        Set(value As Boolean)
            mAcceptUseEnterFocus(1) = value
        End Set
    End Property

    Public Property AcceptShowPollingPlace As Boolean
        Get
            Return mAcceptShowPollingPlace(0)
        End Get
        Set(value As Boolean)
            mAcceptShowPollingPlace(1) = value
        End Set
    End Property

    Public Property AcceptShowTownName As Boolean
        Get
            Return mAcceptShowTownName(0)
        End Get
        Set(value As Boolean)
            mAcceptShowTownName(1) = value
        End Set
    End Property

    Public Property AcceptAfterMsg As Boolean
        Get
            Return mAcceptAfterMsg(0)
        End Get
        Set(value As Boolean)
            mAcceptAfterMsg(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain flag whose spelling, Commitie, is shared with its backing field
    ''' mWordCommitieOnLabel. Search with that exact spelling when tracing it.
    ''' </summary>
    Public Property WordCommitieOnLabel As Boolean
        Get
            Return mWordCommitieOnLabel(0)
        End Get
        Set(value As Boolean)
            mWordCommitieOnLabel(1) = value
        End Set
    End Property

    Public Property AcceptUnitAction As Boolean           '//区分け選挙
        Get
            Return mAcceptUnitAction(0)
        End Get
        Set(value As Boolean)
            ' The staged value affects nothing on its own. Readers of this property see it only
            ' after it is in slot 0.
            mAcceptUnitAction(1) = value
        End Set
    End Property

    ''' <summary>一括印刷の禁止項目</summary>
    ''' <value>True：使う、False：使わない</value>
    ''' <returns>True：使う、False：使わない</returns>
    Public Property AcceptPrintSendLabel As Boolean
        Get
            ' Each of the print flags from here through AcceptPrintSendPost has its own pair of
            ' slots. Turning one on or off never changes another, so a batch of changes needs one
            ' assignment per flag.
            Return mAcceptPrintSendLabel(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintSendLabel(1) = value
        End Set
    End Property

    Public Property AcceptPrintAddressLabel As Boolean
        Get
            ' This is stored independently of AcceptPrintSendLabel.
            Return mAcceptPrintAddressLabel(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintAddressLabel(1) = value
        End Set
    End Property

    Public Property AcceptPrintCertificateHome As Boolean
        Get
            Return mAcceptPrintCertificateHome(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintCertificateHome(1) = value
        End Set
    End Property

    Public Property AcceptPrintSendStay As Boolean
        Get
            Return mAcceptPrintSendStay(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintSendStay(1) = value
        End Set
    End Property

    Public Property AcceptPrintSendInstitution As Boolean
        Get
            Return mAcceptPrintSendInstitution(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintSendInstitution(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last of the print-item flags in this group. Like the others, it is stored
    ''' without checks.
    ''' </summary>
    Public Property AcceptPrintSendPost As Boolean
        Get
            Return mAcceptPrintSendPost(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintSendPost(1) = value
        End Set
    End Property

    ''' <value>True：使う、False：使わない</value>
    ''' <returns>True：使う、False：使わない</returns>
    Public Property DivideDefaultAll As Boolean           '//TRUE=世帯を同一指定,FALSE=世帯は各自
        Get
            ' This flag is independent of DivideDefaultDouble. Setting this one does not turn the
            ' other on or off.
            Return mDivideDefaultAll(0)
        End Get
        Set(value As Boolean)
            mDivideDefaultAll(1) = value
        End Set
    End Property

    Public Property DivideDefaultDouble As Boolean           '//TRUE=二場所投票
        Get
            ' This flag does not gate DivideDefaultName1 or DivideDefaultName2. Their getters
            ' return stored text whatever this reads.
            Return mDivideDefaultDouble(0)
        End Get
        Set(value As Boolean)
            mDivideDefaultDouble(1) = value
        End Set
    End Property

    Public Property DivideDefaultName1 As String           '//二場所投票表示名
        Get
            ' The name is returned as staged, with no trimming. Nothing and an empty string are
            ' both possible results, so check for both before displaying it.
            Return mDivideDefaultName1(0)
        End Get
        Set(value As String)
            mDivideDefaultName1(1) = value
        End Set
    End Property

    Public Property DivideDefaultName2 As String
        Get
            ' This is the counterpart of DivideDefaultName1, kept in separate slots. Setting one
            ' name leaves the other as it was.
            Return mDivideDefaultName2(0)
        End Get
        Set(value As String)
            mDivideDefaultName2(1) = value
        End Set
    End Property

    Public Property AcceptReasonEnterAction As Boolean
        Get
            Return mAcceptReasonEnterAction(0)
        End Get
        Set(value As Boolean)
            mAcceptReasonEnterAction(1) = value
        End Set
    End Property

    Public Property AcceptUseCountPrint As Boolean            ' 印刷後得票数処理
        Get
            Return mAcceptUseCountPrint(0)
        End Get
        Set(value As Boolean)
            mAcceptUseCountPrint(1) = value
        End Set
    End Property

    Public Property PrintOathButtonBefore As Boolean                '// 宣誓書一括印刷
        Get
            ' This flag and PrintOathButtonAbsent are separate settings. One controls the Before
            ' side and the other the Absent side, and neither copies the other.
            Return mPrintOathButtonBefore(0)
        End Get
        Set(value As Boolean)
            mPrintOathButtonBefore(1) = value
        End Set
    End Property

    Public Property PrintOathButtonAbsent As Boolean               '// 宣誓書一括印刷
        Get
            ' This is the Absent-side partner of PrintOathButtonBefore, with its own slots.
            Return mPrintOathButtonAbsent(0)
        End Get
        Set(value As Boolean)
            mPrintOathButtonAbsent(1) = value
        End Set
    End Property

    Public Property AcceptBefAgeBefore As Boolean
        Get
            ' This has no Absent-side twin in this file. AcceptAftAgeAbsent is a different setting
            ' with different wording.
            Return mAcceptBefAgeBefore(0)
        End Get
        Set(value As Boolean)
            mAcceptBefAgeBefore(1) = value
        End Set
    End Property

    Public Property ShowPersonNumberBefore As Boolean               '// 選挙人名簿登録番号を表示する
        Get
            ' This is a plain Before-side flag. No Absent-side counterpart exists among these
            ' properties.
            Return mShowPersonNumberBefore(0)
        End Get
        Set(value As Boolean)
            mShowPersonNumberBefore(1) = value
        End Set
    End Property

    Public Property EnforceInstiTrans As Boolean
        Get
            Return mEnforceInstiTrans(0)
        End Get
        Set(value As Boolean)
            mEnforceInstiTrans(1) = value
        End Set
    End Property

    Public Property DivRequestVersion As String
        Get
            ' The version is held as text. No parsing or format check happens here, so any
            ' ordering or comparison of versions is left to the code that reads it.
            Return mDivRequestVersion(0)
        End Get
        Set(value As String)
            mDivRequestVersion(1) = value
        End Set
    End Property

    Public Property LinkOtherDB As LinkOtherDBKind
        Get
            ' The enum value is not validated, so an undefined number of LinkOtherDBKind can be
            ' staged and read back.
            Return mLinkOtherDB(0)
        End Get
        Set(value As LinkOtherDBKind)
            mLinkOtherDB(1) = value
        End Set
    End Property

    Public Property AcceptHomeReadBarcode As Boolean               '// QRコード読み込み
        Get
            Return mAcceptHomeReadBarcode(0)
        End Get
        Set(value As Boolean)
            mAcceptHomeReadBarcode(1) = value
        End Set
    End Property

    Public Property AbridListTitle As Boolean                     '// 名簿の題名
        Get
            Return mAbridListTitle(0)
        End Get
        Set(value As Boolean)
            mAbridListTitle(1) = value
        End Set
    End Property

    Public Property AcceptPrintEnvelope As Boolean                '// 宛名印刷
        Get
            Return mAcceptPrintEnvelope(0)
        End Get
        Set(value As Boolean)
            mAcceptPrintEnvelope(1) = value
        End Set
    End Property

    Public Property FacilitiesVoteList As Boolean                     '施設投票の名簿を発行するか否か
        Get
            Return mFacilitiesVoteList(0)
        End Get
        Set(value As Boolean)
            mFacilitiesVoteList(1) = value
        End Set
    End Property

    Public Property SendInstitutionBDay As Boolean
        Get
            ' This is a plain flag stored without any link to AcceptPrintSendInstitution.
            Return mSendInstitutionBDay(0)
        End Get
        Set(value As Boolean)
            mSendInstitutionBDay(1) = value
        End Set
    End Property

    Public Property PrintCounter As Boolean                       '印刷チェック有り
        Get
            Return mPrintCounter(0)
        End Get
        Set(value As Boolean)
            mPrintCounter(1) = value
        End Set
    End Property

    Public Property AcceptAftAgeAbsent As Boolean                     '不在者投票では数え年を取らない
        Get
            ' This flag is separate from AcceptBefAgeBefore. Both may be set in any combination.
            Return mAcceptAftAgeAbsent(0)
        End Get
        Set(value As Boolean)
            mAcceptAftAgeAbsent(1) = value
        End Set
    End Property

    Public Property AutoPrintOathBefore As Boolean                '事前選挙人一括印刷時に宣誓書も一緒に印刷する
        Get
            ' This flag and AutoPrintOathAbsent are independent. They are also separate from the
            ' PrintOathButton pair, which uses other fields.
            Return mAutoPrintOathBefore(0)
        End Get
        Set(value As Boolean)
            mAutoPrintOathBefore(1) = value
        End Set
    End Property

    Public Property AutoPrintOathAbsent As Boolean            '不在者投票選挙人一括印刷時に宣誓書も一緒に印刷する
        Get
            Return mAutoPrintOathAbsent(0)
        End Get
        Set(value As Boolean)
            mAutoPrintOathAbsent(1) = value
        End Set
    End Property

    Public Property CheckRegisteredDate As Boolean
        Get
            ' SystemBefore overrides the stored flag. When it is False this reads False whatever
            ' slot 0 holds, so callers do not need to test SystemBefore as well.
            If Not SystemBefore Then
                Return False
            End If
            ' This line is reached only when SystemBefore is True. SystemBefore is read on every
            ' call, so a change to it takes effect here without restaging this flag.
            Return mCheckRegisteredDate(0)
        End Get
        Set(value As Boolean)
            ' The value is staged even while SystemBefore is False. A staged True is kept and
            ' shows up once SystemBefore reads True and the value is in slot 0.
            mCheckRegisteredDate(1) = value
        End Set
    End Property

    Public Property AcceptStayUseWord As Boolean              ' 文字利用した場合
        Get
            ' This is stored apart from AcceptPostUseWord. The two flags never influence each
            ' other.
            Return mAcceptStayUseWord(0)
        End Get
        Set(value As Boolean)
            mAcceptStayUseWord(1) = value
        End Set
    End Property

    Public Property AcceptPostUseWord As Boolean              ' 文字利用した場合
        Get
            Return mAcceptPostUseWord(0)
        End Get
        Set(value As Boolean)
            mAcceptPostUseWord(1) = value
        End Set
    End Property

    Public Property ExpandWitness As Boolean                           '立会人2名対応するか否か
        Get
            Return mExpandWitness(0)
        End Get
        Set(value As Boolean)
            mExpandWitness(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain flag with no dependence on any other property in this file.
    ''' </summary>
    Public Property EnablePrintJiyuSisetsu As Boolean                           '不在者選挙で理由施設の印刷をするか否か
        Get
            Return mEnablePrintJiyuSisetsu(0)
        End Get
        Set(value As Boolean)
            mEnablePrintJiyuSisetsu(1) = value
        End Set
    End Property

    Public Property UseRemoteApp As Boolean           ' リモートアプリケーションを使用するサーバー
        Get
            Return mUseRemoteApp(0)
        End Get
        Set(value As Boolean)
            mUseRemoteApp(1) = value
        End Set
    End Property

    Public Property AcceptStayCustommerBarCode As Boolean           ' バーコード再発行有り
        Get
            ' Backed by mAcceptStayCustommerBarCD. The property and field names end differently,
            ' so search for both when tracing this setting.
            Return mAcceptStayCustommerBarCD(0)
        End Get
        Set(value As Boolean)
            mAcceptStayCustommerBarCD(1) = value
        End Set
    End Property

    Public Property AcceptHomeCustommerBarCode As Boolean           ' バーコード再発行有り
        Get
            ' Backed by mAcceptHomeCustommerBarCD. The field name ends in BarCD, not BarCode.
            Return mAcceptHomeCustommerBarCD(0)
        End Get
        Set(value As Boolean)
            mAcceptHomeCustommerBarCD(1) = value
        End Set
    End Property

    Public Property AcceptPostCustommerBarCode As Boolean           ' バーコード再発行有り
        Get
            ' Backed by mAcceptPostCustommerBarCD. The field name ends in BarCD, not BarCode.
            Return mAcceptPostCustommerBarCD(0)
        End Get
        Set(value As Boolean)
            mAcceptPostCustommerBarCD(1) = value
        End Set
    End Property

    Public Property YukenReportVertical As Boolean
        Get
            ' This is a plain flag, independent of YukenRenkei and of the Yuken title strings
            ' below.
            Return mYukenReportVertical(0)
        End Get
        Set(value As Boolean)
            mYukenReportVertical(1) = value
        End Set
    End Property

    Public Property YukenRenkei As Boolean
        Get
            ' This flag does not gate the Yuken report strings. Their getters return stored text
            ' whatever this reads.
            Return mYukenRenkei(0)
        End Get
        Set(value As Boolean)
            mYukenRenkei(1) = value
        End Set
    End Property

    Public Property YukenReportBaseTitleL As String
        Get
            ' The title text is returned as staged, with no trimming, and it may be Nothing.
            Return mYukenReportBaseTitleL(0)
        End Get
        Set(value As String)
            mYukenReportBaseTitleL(1) = value
        End Set
    End Property

    Public Property YukenReportBaseTitleR As String
        Get
            ' This is the counterpart of YukenReportBaseTitleL, stored in its own slots.
            Return mYukenReportBaseTitleR(0)
        End Get
        Set(value As String)
            mYukenReportBaseTitleR(1) = value
        End Set
    End Property

    Public Property YukenReportHostCaption As String
        Get
            ' This is kept as given, and like the two title strings it is not checked for Nothing
            ' or empty text.
            Return mYukenReportHostCaption(0)
        End Get
        Set(value As String)
            mYukenReportHostCaption(1) = value
        End Set
    End Property

    Public Property AbsenceSailorNotUseDoc As Boolean
        Get
            Return mAbsenceSailorNotUseDoc(0)
        End Get
        Set(value As Boolean)
            mAbsenceSailorNotUseDoc(1) = value
        End Set
    End Property

    ''' <summary>公印の使用有無(押印数が１以上)</summary>
    Public ReadOnly Property UseOfficialSeal As Boolean
        Get
            ' Goes through the property, so it follows the count in effect, not a staged one. Zero
            ' and negative counts both mean no seal: 2 gives True, while 0 and -1 give False.
            Return (OfficialSealTypeCount > 0)
        End Get
    End Property

    ''' <summary>公印の押印数（0を含む）</summary>
    Public Property OfficialSealTypeCount As Short
        Get
            ' The count is returned as stored. Converting an Integer outside the Short range of
            ' -32768 to 32767 into this property fails with an OverflowException before the setter
            ' runs.
            Return mOfficialSealTypeCount(0)
        End Get
        Set(value As Short)
            ' Any Short is accepted, negatives included. UseOfficialSeal is where the count
            ' becomes a yes/no.
            mOfficialSealTypeCount(1) = value
        End Set
    End Property

    Public Property YukenReportPartForVoted As Boolean
        Get
            Return mYukenReportPartForVoted(0)
        End Get
        Set(value As Boolean)
            mYukenReportPartForVoted(1) = value
        End Set
    End Property

    Public Property PrintCountByPoll As Boolean
        Get
            ' This is a plain flag with no link to PrintCounter, which has its own slots.
            Return mPrintCountByPoll(0)
        End Get
        Set(value As Boolean)
            mPrintCountByPoll(1) = value
        End Set
    End Property

    Public Property HideSex As Boolean
        Get
            Return mHideSex(0)
        End Get
        Set(value As Boolean)
            mHideSex(1) = value
        End Set
    End Property

    Public Property AcceptVoteReason45Message As Boolean
        Get
            Return mAcceptVoteReason45Message(0)
        End Get
        Set(value As Boolean)
            mAcceptVoteReason45Message(1) = value
        End Set
    End Property

    Public Property SumVoterAddBefore As Boolean
        Get
            ' This flag and SumVoterAddAbsent are separate Before and Absent settings, each stored
            ' on its own.
            Return mSumVoterAddBefore(0)
        End Get
        Set(value As Boolean)
            mSumVoterAddBefore(1) = value
        End Set
    End Property

    Public Property SumVoterAddAbsent As Boolean
        Get
            Return mSumVoterAddAbsent(0)
        End Get
        Set(value As Boolean)
            mSumVoterAddAbsent(1) = value
        End Set
    End Property

    Public Property AcceptExecuteUseDefault As Boolean
        Get
            ' This flag does not feed into the AcceptExecuteDay getter. That getter looks only at
            ' the text, place and kind slots.
            Return mAcceptExecuteUseDefault(0)
        End Get
        Set(value As Boolean)
            mAcceptExecuteUseDefault(1) = value
        End Set
    End Property

    Public Property AcceptDateNoCheck As Boolean
        Get
            Return mAcceptDateNoCheck(0)
        End Get
        Set(value As Boolean)
            mAcceptDateNoCheck(1) = value
        End Set
    End Property

    Public Property CustomCode As String
        Get
            ' The code is returned as stored. CustomCodeUse does not gate it, so this can hold
            ' text while that flag reads False.
            Return mCustomCode(0)
        End Get
        Set(value As String)
            mCustomCode(1) = value
        End Set
    End Property

    Public Property CustomCodeUse As Boolean
        Get
            ' This is a plain flag stored apart from CustomCode. Turning it off does not clear the
            ' code.
            Return mCustomCodeUse(0)
        End Get
        Set(value As Boolean)
            mCustomCodeUse(1) = value
        End Set
    End Property

    Public Property AcceptFamlyCodeUse As Boolean               '//異動処理の連番入力で家族コードを表示する
        Get
            Return mAcceptFamlyCodeUse(0)
        End Get
        Set(value As Boolean)
            mAcceptFamlyCodeUse(1) = value
        End Set
    End Property

    Public Property PluralWard As Boolean
        Get
            Return mPluralWard(0)
        End Get
        Set(value As Boolean)
            mPluralWard(1) = value
        End Set
    End Property

    Public Property ErasedCanVote As Boolean
        Get
            Return mErasedCanVote(0)
        End Get
        Set(value As Boolean)
            mErasedCanVote(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Despite the similar name, this Boolean is separate from TransPrefAddVoter, which holds an
    ''' enum. Each is staged and read on its own.
    ''' </summary>
    Public Property TransAddVoter As Boolean
        Get
            Return mTransAddVoter(0)
        End Get
        Set(value As Boolean)
            mTransAddVoter(1) = value
        End Set
    End Property

    Public Property CounterUseBefore As Boolean
        Get
            ' This flag and CounterUseAbsent are separate Before and Absent settings.
            Return mCounterUseBefore(0)
        End Get
        Set(value As Boolean)
            mCounterUseBefore(1) = value
        End Set
    End Property

    Public Property CounterUseAbsent As Boolean
        Get
            Return mCounterUseAbsent(0)
        End Get
        Set(value As Boolean)
            mCounterUseAbsent(1) = value
        End Set
    End Property

    Public Property TransPrefAddVoter As TransPrefAddVoterKind   ''エクスポートする選挙人情報を指定
        Get
            ' The enum is stored as given, with no check against the defined members of
            ' TransPrefAddVoterKind.
            Return mTransPrefAddVoter(0)
        End Get
        Set(value As TransPrefAddVoterKind)
            mTransPrefAddVoter(1) = value
        End Set
    End Property

    Public Property AcceptExecuteDay As AcceptExecuteDayKind      ''執行する選挙
        Get
            ' Both guards read the values in effect (slot 0) of AcceptTextExecuteDay and
            ' AcceptPlaceExecuteDay, not their staged values. Only Nothing counts as missing text;
            ' an empty string passes this test. A place of 0 forces NONE. The setter below
            ' produces 0 for negative input and for multiples of 1000.
            If mAcceptTextExecuteDay(0) Is Nothing OrElse mAcceptPlaceExecuteDay(0) <= 0 Then
                ' When a guard fails, NONE is returned without reading mAcceptExecuteDay. A stored
                ' kind is hidden, not overwritten, and shows again once both guards pass.
                Return AcceptExecuteDayKind.NONE
            End If
            ' For example, with text "R" and place 42 in effect, the stored kind is returned. With
            ' the same text and place 0, the result is NONE. With text Nothing and place 42, the
            ' result is also NONE.
            Return mAcceptExecuteDay(0)
        End Get
        Set(value As AcceptExecuteDayKind)
            ' The staged kind is stored as given. Reading it back can still yield NONE while the
            ' text or place in effect fails the guard above.
            mAcceptExecuteDay(1) = value
        End Set
    End Property

    Public Property AcceptPlaceExecuteDay As Integer
        Get
            ' Returned as stored. The 0 to 999 range is applied only by the setter below.
            Return mAcceptPlaceExecuteDay(0)
        End Get
        Set(value As Integer)
            ' Negatives are clamped to 0, then only the last three digits are kept, so the staged
            ' value is always 0 to 999. For example, -5 gives 0, 42 gives 42, 1234 gives 234 and
            ' 2000 gives 0. Any result of 0 makes AcceptExecuteDay read NONE once it is in effect.
            mAcceptPlaceExecuteDay(1) = Math.Max(value, 0) Mod 1000
        End Set
    End Property                               ''選挙執行日を使用

    Public Property AcceptTextExecuteDay As String       ''選挙年月日を格納した文字列
        Get
            ' The text is returned as stored. No date parsing happens here, and AcceptExecuteDay
            ' only checks that it is not Nothing.
            Return mAcceptTextExecuteDay(0)
        End Get
        Set(value As String)
            ' Staging Nothing here makes AcceptExecuteDay read NONE once it is in effect, whatever
            ' that property's own value is.
            mAcceptTextExecuteDay(1) = value
        End Set
    End Property

    Public Property AcceptDeputyByList As Boolean
        Get
            Return mAcceptDeputyByList(0)
        End Get
        Set(value As Boolean)
            mAcceptDeputyByList(1) = value
        End Set
    End Property

    Public Property LoginPasswordOmit As Boolean               '// ログインパスワード不要
        Get
            Return mLoginPasswordOmit(0)
        End Get
        Set(value As Boolean)
            mLoginPasswordOmit(1) = value
        End Set
    End Property

    Public Property ErrorLogDirPath As String                          '//エラーログの出力
        Get
            ' This returns the path exactly as staged. ErrorLogDirFullPath passes it through
            ' GetFullPath on each read.
            Return mErrorLogDirPath(0)
        End Get
        Set(value As String)
            mErrorLogDirPath(1) = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no setter, so its result can only be changed by changing ErrorLogDirPath.
    ''' </summary>
    Public ReadOnly Property ErrorLogDirFullPath As String
        Get
            ' Built from the path in effect, not the staged one, and recomputed on every read. The
            ' result changes only when slot 0 of ErrorLogDirPath changes.
            Return GetFullPath(ErrorLogDirPath)
        End Get
    End Property

    Public Property AcceptReissueAndVote As Boolean
        Get
            Return mAcceptReissueAndVote(0)
        End Get
        Set(value As Boolean)
            mAcceptReissueAndVote(1) = value
        End Set
    End Property

    Public Property AcceptAbsentDifferentAttr As Boolean
        Get
            Return mAcceptAbsentDifferentAttr(0)
        End Get
        Set(value As Boolean)
            mAcceptAbsentDifferentAttr(1) = value
        End Set
    End Property

    Public Property SystemNameKind As SystemNameKindKind
        Get
            ' This enum is independent of SystemKind, and the two are stored in separate slots.
            Return mSystemNameKind(0)
        End Get
        Set(value As SystemNameKindKind)
            mSystemNameKind(1) = value
        End Set
    End Property

    Public Property SystemKind As SystemKindKind
        Get
            ' The kind is returned without validation against SystemKindKind.
            Return mSystemKind(0)
        End Get
        Set(value As SystemKindKind)
            mSystemKind(1) = value
        End Set
    End Property

    Public Property ActionLogFormat As Integer
        Get
            ' This is an Integer with no range check. Format numbers are stored as given.
            Return mActionLogFormat(0)
        End Get
        Set(value As Integer)
            mActionLogFormat(1) = value
        End Set
    End Property

    Public Property DisregardAfterExecution As Boolean           ''選挙終了後の印刷禁止を無視する
        Get
            Return mDisregardAfterExecution(0)
        End Get
        Set(value As Boolean)
            mDisregardAfterExecution(1) = value
        End Set
    End Property

    Public Property SubtractCountRetuen As Integer
        Get
            ' This Integer is stored as given, with no lower bound, so a negative value passes
            ' through.
            Return mSubtractCountRetuen(0)
        End Get
        Set(value As Integer)
            mSubtractCountRetuen(1) = value
        End Set
    End Property

    Public Property UseReportReasonTotal As Boolean
        Get
            Return mUseReportReasonTotal(0)
        End Get
        Set(value As Boolean)
            mUseReportReasonTotal(1) = value
        End Set
    End Property

    Public Property UseAnotherPaperRptVote As Integer
        Get
            ' Although the name could suggest a flag, this is an Integer. Any number is stored
            ' unchanged.
            Return mUseAnotherPaperRptVote(0)
        End Get
        Set(value As Integer)
            mUseAnotherPaperRptVote(1) = value
        End Set
    End Property

    Public Property UseQualifiedRptVote As Boolean
        Get
            Return mUseQualifiedRptVote(0)
        End Get
        Set(value As Boolean)
            mUseQualifiedRptVote(1) = value
        End Set
    End Property

    Public Property BeforeShiftAbsence As Boolean           ''不在者と事前が同じ
        Get
            Return mBeforeShiftAbsence(0)
        End Get
        Set(value As Boolean)
            mBeforeShiftAbsence(1) = value
        End Set
    End Property

    Public Property RateShow As RateShowKind                          '投票率表示
        Get
            ' This enum is stored as given and is not cross-checked against VoteNumRate.
            Return mRateShow(0)
        End Get
        Set(value As RateShowKind)
            mRateShow(1) = value
        End Set
    End Property

    Public Property ReplaceRetuenText As String
        Get
            ' This text is returned whether or not ReplaceRetuen is True, because that flag does
            ' not gate this getter.
            Return mReplaceRetuenText(0)
        End Get
        Set(value As String)
            mReplaceRetuenText(1) = value
        End Set
    End Property

    Public Property ReplaceRetuen As Boolean
        Get
            ' This is a plain flag. Turning it off does not clear ReplaceRetuenText.
            Return mReplaceRetuen(0)
        End Get
        Set(value As Boolean)
            mReplaceRetuen(1) = value
        End Set
    End Property

    Public Property ReactivationCount As Integer                 ' 再有効化回数を表示
        Get
            ' This is an Integer count with no range check.
            Return mReactivationCount(0)
        End Get
        Set(value As Integer)
            mReactivationCount(1) = value
        End Set
    End Property

    Public Property UseReportTempVote As Boolean
        Get
            Return mUseReportTempVote(0)
        End Get
        Set(value As Boolean)
            mUseReportTempVote(1) = value
        End Set
    End Property

    Public Property UseReportRevised As Boolean
        Get
            Return mUseReportRevised(0)
        End Get
        Set(value As Boolean)
            mUseReportRevised(1) = value
        End Set
    End Property

    Public Property Revision As Boolean
        Get
            Return mRevision(0)
        End Get
        Set(value As Boolean)
            mRevision(1) = value
        End Set
    End Property

    Public Property RelationSystemCode As Integer
        Get
            ' This is an Integer code stored as given. RelationHostCode is kept in separate slots.
            Return mRelationSystemCode(0)
        End Get
        Set(value As Integer)
            mRelationSystemCode(1) = value
        End Set
    End Property

    Public Property RelationHostCode As Integer
        Get
            ' This is stored independently of RelationSystemCode.
            Return mRelationHostCode(0)
        End Get
        Set(value As Integer)
            mRelationHostCode(1) = value
        End Set
    End Property

    ''' <summary>
    ''' 演算不能な時フリーズするため無効状態を用意
    ''' </summary>
    Public Property InvalidProcess As Boolean
        Get
            ' This is a plain flag. No property in this file reads it, so its effect lies in the
            ' code that consults it.
            Return mInvalidProcess(0)
        End Get
        Set(value As Boolean)
            mInvalidProcess(1) = value
        End Set
    End Property

    Public Property UseExcelReport As Boolean             '//Ｅｘｃｅｌを使ったレポート出力
        Get
            ' This flag and XLSPrevToSave are separate. Setting one does not turn the other on.
            Return mUseExcelReport(0)
        End Get
        Set(value As Boolean)
            mUseExcelReport(1) = value
        End Set
    End Property

    Public Property XLSPrevToSave As Boolean
        Get
            Return mXLSPrevToSave(0)
        End Get
        Set(value As Boolean)
            mXLSPrevToSave(1) = value
        End Set
    End Property

    Public Property UseFamilyBarcode As Boolean
        Get
            Return mUseFamilyBarcode(0)
        End Get
        Set(value As Boolean)
            mUseFamilyBarcode(1) = value
        End Set
    End Property

    Public Property UseTerminalRestriction As Boolean
        Get
            Return mUseTerminalRestriction(0)
        End Get
        Set(value As Boolean)
            mUseTerminalRestriction(1) = value
        End Set
    End Property

    Public Property DefaultReturnCode As String           ' 帰宅区分の初期値(スペース区切りで複数)
        Get
            ' The value is kept as one string. No splitting or trimming happens here, so the whole
            ' space-separated text is stored and returned unchanged.
            Return mDefaultReturnCode(0)
        End Get
        Set(value As String)
            mDefaultReturnCode(1) = value
        End Set
    End Property

    Public Property AcceptUseConditionKanjisimei As Boolean
        Get
            Return mAcceptUseConditionKanjisimei(0)
        End Get
        Set(value As Boolean)
            mAcceptUseConditionKanjisimei(1) = value
        End Set
    End Property

    Public Property AcceptUseNameTextFit As Boolean
        Get
            Return mAcceptUseNameTextFit(0)
        End Get
        Set(value As Boolean)
            mAcceptUseNameTextFit(1) = value
        End Set
    End Property

    Public Property AcceptSearchAddress As Boolean
        Get
            Return mAcceptSearchAddress(0)
        End Get
        Set(value As Boolean)
            mAcceptSearchAddress(1) = value
        End Set
    End Property

    Public Property SearchForOnlyWard As Boolean
        Get
            Return mSearchForOnlyWard(0)
        End Get
        Set(value As Boolean)
            mSearchForOnlyWard(1) = value
        End Set
    End Property

    Public Property UseAbsenceVotingDay As Boolean
        Get
            Return mUseAbsenceVotingDay(0)
        End Get
        Set(value As Boolean)
            mUseAbsenceVotingDay(1) = value
        End Set
    End Property

    Public Property BA7nRemovalTime As Integer ' BA7nの解除時間（分）
        Get
            ' This is an Integer number of minutes with no range check. Zero and negative values
            ' are stored as given.
            Return mBA7nRemovalTime(0)
        End Get
        Set(value As Integer)
            mBA7nRemovalTime(1) = value
        End Set
    End Property

    Public Property AbsenceLapseImmediately As Boolean
        Get
            Return mAbsenceLapseImmediately(0)
        End Get
        Set(value As Boolean)
            mAbsenceLapseImmediately(1) = value
        End Set
    End Property

    Public Property AcceptMovedNoneMessage As Boolean
        Get
            Return mAcceptMovedNoneMessage(0)
        End Get
        Set(value As Boolean)
            mAcceptMovedNoneMessage(1) = value
        End Set
    End Property

    Public Property AcceptConfirmDeputy As Boolean
        Get
            Return mAcceptConfirmDeputy(0)
        End Get
        Set(value As Boolean)
            mAcceptConfirmDeputy(1) = value
        End Set
    End Property

    Public Property UsePasswordZip As UsePasswordZipKind
        Get
            ' This enum is independent of ZipCompress, and each keeps its own slots.
            Return mUsePasswordZip(0)
        End Get
        Set(value As UsePasswordZipKind)
            mUsePasswordZip(1) = value
        End Set
    End Property

    Public Property BarcodeCount As Boolean
        Get
            Return mBarcodeCount(0)
        End Get
        Set(value As Boolean)
            mBarcodeCount(1) = value
        End Set
    End Property

    Public Property SearchElectorList As Boolean
        Get
            Return mSearchElectorList(0)
        End Get
        Set(value As Boolean)
            mSearchElectorList(1) = value
        End Set
    End Property

    Public Property RevisionPath As String
        Get
            ' The path is returned as staged. Unlike ErrorLogDirPath, it is not resolved to a full
            ' path anywhere in this file.
            Return mRevisionPath(0)
        End Get
        Set(value As String)
            mRevisionPath(1) = value
        End Set
    End Property

    Public Property AutoRestor As Boolean
        Get
            Return mAutoRestor(0)
        End Get
        Set(value As Boolean)
            mAutoRestor(1) = value
        End Set
    End Property

    Public Property AcceptOversea As AcceptOverseaKind
        Get
            ' The enum value is stored without validation.
            Return mAcceptOversea(0)
        End Get
        Set(value As AcceptOverseaKind)
            mAcceptOversea(1) = value
        End Set
    End Property

    Public Property UseVoteSum As Boolean
        Get
            ' Backed by mAcceptUseVoteSum, so the field name carries an Accept prefix that the
            ' property name does not.
            Return mAcceptUseVoteSum(0)
        End Get
        Set(value As Boolean)
            ' This writes the same mAcceptUseVoteSum field that the getter reads from slot 0.
            mAcceptUseVoteSum(1) = value
        End Set
    End Property

    Public Property VoteNumRate As VoteViewKind
        Get
            ' The property is named VoteNumRate but its type is VoteViewKind. The value is stored
            ' without validation.
            Return mVoteNumRate(0)
        End Get
        Set(value As VoteViewKind)
            mVoteNumRate(1) = value
        End Set
    End Property

    Public Property ZipCompress As Boolean
        Get
            ' This is a plain flag with no dependence on UsePasswordZip.
            Return mZipCompress(0)
        End Get
        Set(value As Boolean)
            mZipCompress(1) = value
        End Set
    End Property

    Public Property AcceptShowOfficialAddress As Boolean
        Get
            Return mAcceptShowOfficialAddress(0)
        End Get
        Set(value As Boolean)
            mAcceptShowOfficialAddress(1) = value
        End Set
    End Property

    ''' <summary>
    ''' LocalCode is read on each call, so the result follows its current value with no staging
    ''' step.
    ''' </summary>
    Public Property AcceptCancelCheckPast As Boolean
        Get
            ' The value comes only from LocalCode, and the setter below discards whatever is
            ' assigned. The two-slot staging used elsewhere does not apply here, and assigning
            ' this property changes nothing. The comparison follows Option Compare Text, the
            ' string comparison mode set for this file.
            Return (LocalCode = "14130")
        End Get
        Set(value As Boolean)
        End Set
    End Property

End Class
