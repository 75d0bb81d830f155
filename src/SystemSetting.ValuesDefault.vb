' Keeps system settings in per-setting arrays: slot 0 holds the built-in defaults and the get/set
' methods here work on slot 1. propertyValuesRelease drops every array reference.
' propertyValuesSetDefault fills slot 0 of each array and then calls propertyValuesCopy(0, 1), so
' the arrays must already exist when it runs. Each getX method filters the full settings DataTable
' by c_id, and sometimes by c_key and c_skey; it reads only the first matching row and leaves slot
' 1 alone when nothing matches. Each setX method builds column and value lists for the same key,
' hands update and insert SQL text to ExecuteSql and returns its Boolean. Option Compare Text
' makes = and Like string comparisons in this file text-based, while the String.Equals calls below
' stay ordinal.
Option Compare Text

Imports System.Data.Common

Partial Public Class SystemSetting
    Inherits SettingBasis
    ''' <summary>
    ''' メンバー値解放
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub propertyValuesRelease()
        ' Sets each setting field to Nothing, which drops the array itself rather than clearing
        ' its slots. After this runs, indexing any of these fields, as propertyValuesSetDefault
        ' does, throws until the arrays are created again.
        mPrefectureCode = Nothing
        mPrefectureName = Nothing
        mLocalCode = Nothing
        mLocalName = Nothing
        mChairpersonName = Nothing
        mChiefName = Nothing
        mPlacePersonNumber = Nothing
        mAcceptTextVote = Nothing
        mAcceptTextBook = Nothing
        mAcceptTextPage = Nothing
        mAcceptTextLine = Nothing
        mAcceptTextSex = Nothing
        mAcceptTextElect = Nothing
        mPaperTextName = Nothing
        mFontName = Nothing
        mPlaceAddCodeTown = Nothing
        mPlaceAddCodeNum1 = Nothing
        mPlaceAddCodeNum2 = Nothing
        mPlaceAddCodeNum3 = Nothing
        mPlaceRelationCode = Nothing
        mPlaceFamilyCode = Nothing
        mPlacePollsCode = Nothing
        mCodeLenAccept = Nothing
        mCodeLenConstituency = Nothing
        mCodeLenCounting = Nothing
        mCodeLenCommonPolls = Nothing
        mPlaceHomeCode = Nothing
        mPlaceHomeCode1 = Nothing
        mPlaceHomeCode2 = Nothing
        mCodeLenAssociation = Nothing
        mSystemData = Nothing
        mReplacePenaltyText = Nothing
        mReplacePenalty = Nothing
        mDefaultVoteCode = Nothing
        mBarcodeUseElectionID = Nothing
        mBarcodeCharBefore = Nothing
        mBarcodeCharAfter = Nothing
        mForMnthErsn = Nothing
        mAcceptTicket = Nothing
        mPrtDateFormat = Nothing
        mPrtDateFormatS = Nothing
        mRevision = Nothing
        mRelationSystemCode = Nothing
        mRelationHostCode = Nothing
        mInvalidProcess = Nothing
        mWayOfNoElection = Nothing
        mAcceptOversea = Nothing
        mUsePasswordZip = Nothing
        mBarcodeCount = Nothing
        mSearchElectorList = Nothing
        mRevisionPath = Nothing
        mAutoRestor = Nothing
        mPersonalColorM = Nothing
        mPersonalColorF = Nothing
        mAcceptDeputyByList = Nothing
        mFourMonthsByList = Nothing
        mAcceptDeputySetCommon = Nothing
        mAcceptShowOfficialAddress = Nothing
        mAcceptClear = Nothing
        mAcceptSearchMax = Nothing
        mAcceptKanaText = Nothing
        mAcceptNeedDeputy = Nothing
        mAcceptNeedWitness = Nothing
        mAcceptHistoryCount = Nothing
        mAcceptSoundKind = Nothing
        mAcceptSoundPath = Nothing
        mSingleSignOn = Nothing
        mSingleSignOnID = Nothing
        mAcceptLevelDayChange = Nothing
        mAcceptLevelDoReject = Nothing
        mAcceptAutoPrintTicket = Nothing
        mAcceptClearAttention = Nothing
        mAcceptShowMessage = Nothing
        mAcceptShowDayAttention = Nothing
        mAcceptVotePrintEnabled = Nothing
        mAcceptWideButtonEnabled = Nothing
        mAcceptTransMessage = Nothing
        mAcceptTransDate = Nothing
        mAcceptUseBackground = Nothing
        mAcceptChangeViewIgnoreLevel = Nothing
        mAcceptUseTabFocus = Nothing
        mAcceptUseEnterFocus = Nothing
        mAcceptShowPollingPlace = Nothing
        mAcceptShowTownName = Nothing
        mAcceptAfterMsg = Nothing
        mUseExcelReport = Nothing
        mXLSPrevToSave = Nothing
        mUseFamilyBarcode = Nothing
        mUseTerminalRestriction = Nothing
        mDefaultReturnCode = Nothing
        mAcceptUseConditionKanjisimei = Nothing
        mAcceptUseNameTextFit = Nothing
        mAcceptSearchAddress = Nothing
        mWordCommitieOnLabel = Nothing
        mSearchForOnlyWard = Nothing
        mUseAbsenceVotingDay = Nothing
        mBA7nRemovalTime = Nothing
        mAbsenceLapseImmediately = Nothing
        mAcceptMovedNoneMessage = Nothing
        mAcceptConfirmDeputy = Nothing
        mAcceptUnitAction = Nothing
        mAcceptPrintSendLabel = Nothing
        mAcceptPrintAddressLabel = Nothing
        mAcceptPrintCertificateHome = Nothing
        mAcceptPrintSendStay = Nothing
        mAcceptPrintSendInstitution = Nothing
        mAcceptPrintSendPost = Nothing
        mDivideDefaultAll = Nothing
        mDivideDefaultDouble = Nothing
        mDivideDefaultName1 = Nothing
        mDivideDefaultName2 = Nothing
        mAcceptReasonEnterAction = Nothing
        mAcceptUseCountPrint = Nothing
        mPrintOathButtonBefore = Nothing
        mPrintOathButtonAbsent = Nothing
        mAcceptBefAgeBefore = Nothing
        mAcceptAftAgeAbsent = Nothing
        mShowPersonNumberBefore = Nothing
        mEnforceInstiTrans = Nothing
        mDivRequestVersion = Nothing
        mLinkOtherDB = Nothing
        mAcceptHomeReadBarcode = Nothing
        mAbridListTitle = Nothing
        mAcceptPrintEnvelope = Nothing
        mFacilitiesVoteList = Nothing
        mSendInstitutionBDay = Nothing
        mPrintCounter = Nothing
        mAutoPrintOathBefore = Nothing
        mAutoPrintOathAbsent = Nothing
        mSumVoterAddBefore = Nothing
        mSumVoterAddAbsent = Nothing
        mAcceptExecuteUseDefault = Nothing
        mAcceptDateNoCheck = Nothing
        mAcceptUseVoteSum = Nothing
        mVoteNumRate = Nothing
        mZipCompress = Nothing
        mCustomCode = Nothing
        mCustomCodeUse = Nothing
        mAcceptFamlyCodeUse = Nothing
        mPluralWard = Nothing
        mErasedCanVote = Nothing
        mTransAddVoter = Nothing
        mCounterUseBefore = Nothing
        mCounterUseAbsent = Nothing
        mTransPrefAddVoter = Nothing
        mAcceptExecuteDay = Nothing
        mAcceptPlaceExecuteDay = Nothing
        mAcceptTextExecuteDay = Nothing
        mLoginPasswordOmit = Nothing
        mErrorLogDirPath = Nothing
        mAcceptReissueAndVote = Nothing
        mAcceptAbsentDifferentAttr = Nothing
        mSystemNameKind = Nothing
        mActionLogFormat = Nothing
        mDisregardAfterExecution = Nothing
        mSubtractCountRetuen = Nothing
        mUseReportReasonTotal = Nothing
        mUseAnotherPaperRptVote = Nothing
        mUseQualifiedRptVote = Nothing
        mBeforeShiftAbsence = Nothing
        mRateShow = Nothing
        mReplaceRetuenText = Nothing
        mReplaceRetuen = Nothing
        mReactivationCount = Nothing
        mUseReportTempVote = Nothing
        mUseReportRevised = Nothing
        mBarLabelRptName = Nothing
        mAtenaLabelRptName = Nothing
        mKSenseiLabelRptName = Nothing

        'メンバー値解放
        mSystemKind = Nothing
    End Sub

    ''' <summary>
    ''' メンバー値初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub propertyValuesSetDefault()
        ' Only slot 0 is written in this method. The get methods fill slot 1 from the table, so
        ' slot 0 keeps the built-in value. Each mX(0) assignment needs its array to be
        ' non-Nothing, so this must not follow propertyValuesRelease unless the arrays are
        ' recreated in between.
        mPrefectureCode(0) = String.Empty
        mPrefectureName(0) = String.Empty
        mLocalCode(0) = String.Empty
        mLocalName(0) = String.Empty

        mChairpersonName(0) = String.Empty
        mChiefName(0) = String.Empty

        mPlacePersonNumber(0) = 10

        ' These are the default accept-screen labels. getAcceptTextVote and the methods after it
        ' only touch slot 1, where a stored "0" becomes Nothing, so these slot-0 strings are not
        ' affected by that mapping.
        mAcceptTextVote(0) = "投票区"
        mAcceptTextBook(0) = "簿冊"
        mAcceptTextPage(0) = "ページ"
        mAcceptTextLine(0) = "行"
        mAcceptTextSex(0) = "性別"
        mAcceptTextElect(0) = "執行ID"
        mPaperTextName(0) = String.Empty

        mFontName(0) = "ＭＳ Ｐ明朝"

        mPlaceAddCodeTown(0) = 4
        mPlaceAddCodeNum1(0) = 2
        mPlaceAddCodeNum2(0) = 2
        mPlaceAddCodeNum3(0) = 0

        mPlaceRelationCode(0) = 2
        mPlaceFamilyCode(0) = 11
        mPlacePollsCode(0) = 3

        mCodeLenAccept(0) = 2
        mCodeLenConstituency(0) = 2
        mCodeLenCounting(0) = 2
        mCodeLenCommonPolls(0) = 3

        mPlaceHomeCode(0) = 5
        mPlaceHomeCode1(0) = 2
        mPlaceHomeCode2(0) = 3

        mCodeLenAssociation(0) = 2

        mSystemData(0) = SystemDataKind.一般

        mReplacePenaltyText(0) = String.Empty
        mReplacePenalty(0) = False
        ' Assigning Nothing to an array element gives the element type's default value: 0 or False
        ' for value types, and a null reference for reference types.
        mDefaultVoteCode(0) = Nothing
        mBarcodeUseElectionID(0) = UseIDKind.ABSENCEUSE
        mBarcodeCharBefore(0) = String.Empty
        mBarcodeCharAfter(0) = String.Empty
        mAcceptTicket(0) = False

        '拡張：Start =====================================================================
        '/* 郵便番号本人指定読込ソフトのＤＢ保存開始日 */
        '/* Ｖ１２５－９ ＬＭ対応 H23.11.04 */
        mPrtDateFormat(0) = "gyy.MM.dd"    '"H.nn.j"
        ' This is the short form of the date format on the line above. In .NET custom date
        ' formats, "gyy.MM.dd" gives the era, the two-digit year within the era, the month and the
        ' day. "MM.dd" keeps only the month and day, for example 04.12 for 12 April.
        mPrtDateFormatS(0) = "MM.dd"    '"n.j"
        '拡張：End =======================================================================
        mForMnthErsn(0) = True
        mAcceptTicket(0) = False
        mRevision(0) = False
        mRelationSystemCode(0) = 2
        mRelationHostCode(0) = 2
        mInvalidProcess(0) = True

        '/* Ｖ２２－６ 日付別投票所は期日前投票所とします 2012.04.12 ADD START */
        mWayOfNoElection(0) = WayOfNoElectionKind.NONE
        '/* Ｖ２２－６ 日付別投票所は期日前投票所とします 2012.04.12 ADD END   */

        mAcceptOversea(0) = AcceptOverseaKind.国政
        mUsePasswordZip(0) = UsePasswordZipKind.MDB
        mBarcodeCount(0) = False
        mSearchElectorList(0) = True
        mRevisionPath(0) = ""
        mAutoRestor(0) = False
        mAcceptShowSingle(0) = False
        ' Color.Empty has IsEmpty = True, unlike any named or ARGB colour such as Black. This lets
        ' "no colour chosen" be told apart from a real colour for both the M and F fields.
        Me.mPersonalColorM(0) = Color.Empty
        Me.mPersonalColorF(0) = Color.Empty
        Me.mAcceptDeputyByList(0) = False
        Me.mFourMonthsByList(0) = False '/* １３０－２ 在外投票関連リストに「（立候補者届）」を付加する（HS) */

        Me.mAcceptDeputySetCommon(0) = False
        Me.mYukenInExecutionDay(0) = True
        Me.mAcceptShowOfficialAddress(0) = False
        Me.mAcceptClear(0) = AcceptClearKind.KANA
        Me.mAcceptSearchMax(0) = 100
        Me.mAcceptKanaText(0) = AcceptKanaTextKind.KANAHALF
        Me.mAcceptNeedDeputy(0) = False
        Me.mAcceptNeedWitness(0) = False
        Me.mAcceptHistoryCount(0) = 5
        Me.mAcceptSoundKind(0) = SoundKind.NONE
        Me.mAcceptSoundPath(0) = String.Empty
        ' mSystemBefore chooses this default: 0 when it is True, 90 otherwise. mSystemBefore must
        ' already be set when this method runs, because it is read here and in three more branches
        ' below.
        If mSystemBefore Then
            Me.mAcceptLevelDayChange(0) = 0
        Else
            Me.mAcceptLevelDayChange(0) = 90
        End If
        Me.mAcceptLevelDoReject(0) = 0
        Me.mAcceptAutoPrintTicket(0) = False

        Me.mAcceptClearAttention(0) = True

        ' Both branches assign True, so this default is the same whatever mSystemBefore holds.
        If mSystemBefore Then
            Me.mAcceptShowMessage(0) = True
        Else
            Me.mAcceptShowMessage(0) = True
        End If

        ' This flag does depend on mSystemBefore: True when it is True, False otherwise.
        If mSystemBefore Then
            Me.mAcceptShowDayAttention(0) = True
        Else
            Me.mAcceptShowDayAttention(0) = False
        End If

        Me.mAcceptVotePrintEnabled(0) = 0
        Me.mAcceptWideButtonEnabled(0) = True
        Me.mAcceptTransMessage(0) = True
        Me.mAcceptTransDate(0) = Nothing
        Me.mAcceptUseBackground(0) = True
        Me.mAcceptChangeViewIgnoreLevel(0) = True
        Me.mAcceptUseTabFocus(0) = False
        Me.mAcceptUseEnterFocus(0) = True       'バージョン３４－８
        Me.mAcceptShowPollingPlace(0) = True
        Me.mAcceptShowTownName(0) = True
        Me.mAcceptAfterMsg(0) = True    'V40-17
        Me.mSingleSignOn(0) = False '/* Ｖ３５－２ ｼﾝｸﾞﾙｻｲﾝｵﾝ 2014.01.07 ADD */
        Me.mSingleSignOnID(0) = String.Empty
        '帳票関連の設定セクションには含めない 2012.10.20
        Me.mUseExcelReport(0) = True
        Me.mXLSPrevToSave(0) = True

        'Ｖ２４－２ 家族別バーコード新規追加 Start
        Me.mUseFamilyBarcode(0) = False
        'Ｖ２４－２ 家族別バーコード新規追加 End

        'Ｖ２４－９ ADD START
        Me.mUseTerminalRestriction(0) = False
        'Ｖ２４－９ ADD END

        'V31-0 替券機能 戻り事由コード設定
        Me.mDefaultReturnCode(0) = Nothing

        'Ｖ３１－６ Start
        Me.mAcceptUseConditionKanjisimei(0) = False
        'Ｖ３１－６ End

        'Ｖ３２－３ 枠にフィットさせる Start
        Me.mAcceptUseNameTextFit(0) = False
        'Ｖ３２－３ 枠にフィットさせる End

        'Ｖ３２－５ 棄権検索 Start
        Me.mAcceptSearchAddress(0) = False
        'Ｖ３２－５ 棄権検索 End

        'Ｖ３３－２ 市区町村選挙管理委員会 Start
        Me.mWordCommitieOnLabel(0) = False
        'Ｖ３３－２ 市区町村選挙管理委員会 End

        'Ｖ３４－２ 検索時区名のみでも検索する Start
        Me.mSearchForOnlyWard(0) = False
        'Ｖ３４－２ 検索時区名のみでも検索する End

        'Ｖ３５－２ 選挙人名簿搭載一覧表／薄冊別
        Me.mUseAbsenceVotingDay(0) = False

        'Ｖ３５－２ 共同本人は領収書を不成立にする
        Me.mBA7nRemovalTime(0) = 3
        Me.mAbsenceLapseImmediately(0) = True

        'Ｖ３５－２ 送りＯＫは受付不可もコンファームする
        Me.mAcceptMovedNoneMessage(0) = False

        'Ｖ３５－２ デフォルト代理投票者設定
        Me.mAcceptConfirmDeputy(0) = False

        'Ｖ３５－２ 取下コンファーム時に一括操作を解除する
        Me.mAcceptUnitAction(0) = False

        'Ｖ３５－２送りラベル印刷チェックボックス
        Me.mAcceptPrintSendLabel(0) = True
        'Ｖ３５－２世帯別あて名ラベル印刷チェックボックス
        Me.mAcceptPrintAddressLabel(0) = True
        '転出地証明書／世帯票発行チェックボックス
        Me.mAcceptPrintCertificateHome(0) = True

        '送り／宿泊／施設変数名定義
        '送り宿泊は印刷指示有が初期値
        Me.mAcceptPrintSendStay(0) = True
        ' Of the three send-related print flags set here, the institution flag is the one that
        ' starts False; stay and post start True.
        Me.mAcceptPrintSendInstitution(0) = False
        Me.mAcceptPrintSendPost(0) = True
        Me.mDivideDefaultAll(0) = False
        Me.mDivideDefaultDouble(0) = False
        Me.mDivideDefaultName1(0) = "当日"
        Me.mDivideDefaultName2(0) = "当日サブ"
        Me.mAcceptReasonEnterAction(0) = False
        Me.mAcceptUseCountPrint(0) = False
        Me.mPrintOathButtonBefore(0) = True
        Me.mPrintOathButtonAbsent(0) = True
        Me.mAcceptBefAgeBefore(0) = False
        Me.mAcceptAftAgeAbsent(0) = False
        '個人情報		Start
        Me.mShowPersonNumberBefore(0) = False
        '個人情報		End
        Me.mEnforceInstiTrans(0) = False
        Me.mDivRequestVersion(0) = "V6"
        Me.mLinkOtherDB(0) = LinkOtherDBKind.NONE
        Me.mAcceptHomeReadBarcode(0) = False
        Me.mAbridListTitle(0) = False

        'V38-5 財務会計で「国保総合システム」連携が追加されたため、投票区開発の該当プロパティ項目を復活
        Me.mAcceptPrintEnvelope(0) = False

        'Ｖ38-5 印刷項目に"施設の「投票する」方の投票指示書/投票用紙(*)"を追加
        Me.mFacilitiesVoteList(0) = True

        '帳票関連の設定セクションには含めない 2012.10.20
        Me.mSendInstitutionBDay(0) = False

        'Ｖ40-18 カウンター入場整理券印刷するかしないか
        Me.mPrintCounter(0) = False

        '/* Ｖ44-5 自動更新選択方式対応 2016.06.13 ADD START */
        Me.mAutoPrintOathBefore(0) = False
        Me.mAutoPrintOathAbsent(0) = False
        '/* Ｖ44-5 自動更新選択方式対応 2016.06.13 ADD END   */

        Me.mCheckRegisteredDate(0) = False
        Me.mExpandWitness(0) = False
        Me.mEnablePrintJiyuSisetsu(0) = False
        Me.mUseRemoteApp(0) = False
        Me.mAcceptStayCustommerBarCD(0) = False
        Me.mAcceptHomeCustommerBarCD(0) = False
        Me.mAcceptPostCustommerBarCD(0) = False
        Me.mYukenReportVertical(0) = False
        ' These three report title and caption fields start as Nothing, not String.Empty as most
        ' other text defaults here do, so code reading them gets a null reference until a value is
        ' loaded.
        Me.mYukenReportBaseTitleL(0) = Nothing
        Me.mYukenReportBaseTitleR(0) = Nothing
        Me.mYukenReportHostCaption(0) = Nothing
        Me.mAbsenceSailorNotUseDoc(0) = False
        Me.mOfficialSealTypeCount(0) = 0
        Me.mYukenReportPartForVoted(0) = False
        Me.mPrintCountByPoll(0) = False
        Me.mHideSex(0) = False
        Me.mAcceptVoteReason45Message(0) = False
        Me.mYukenRenkei(0) = False

        mSumVoterAddBefore(0) = False
        mSumVoterAddAbsent(0) = False

        'Ｖ４６－５ 執行日選択集計方式対応 2017.06.01 ADD START
        If mSystemBefore Then
            ' This is the reverse of the mAcceptShowDayAttention pattern: False when mSystemBefore
            ' is True, True otherwise.
            Me.mAcceptExecuteUseDefault(0) = False
        Else
            Me.mAcceptExecuteUseDefault(0) = True
        End If
        'Ｖ４６－５ 執行日選択集計方式対応 2017.06.01 ADD END

        Me.mAcceptDateNoCheck(0) = False

        '/* Ｖ５０－12 期日前と当日で投票結果を集計する / しない 2019.02.26 ADD START */
        Me.mAcceptUseVoteSum(0) = True
        '/* Ｖ５０－12 期日前と当日で投票結果を集計する / しない 2019.02.26 ADD END   */

        Me.mVoteNumRate(0) = VoteViewKind.投票率

        'Ｖ51-3 データベース圧縮 ダイアログにて通知する項目追加
        Me.mZipCompress(0) = True

        '/* V52-10 仕様追加（ショートカット起動・投票区選択のアプリ初期起動画面に表示するメッセージ変更） 2020.08.24 ADD START */
        Me.mCustomCode(0) = String.Empty
        Me.mCustomCodeUse(0) = False
        '/* V52-10 仕様追加（ショートカット起動・投票区選択のアプリ初期起動画面に表示するメッセージ変更） 2020.08.24 ADD END   */

        mAcceptFamlyCodeUse(0) = False

        mPluralWard(0) = False '政令指定都市

        '(CS-6)期日前投票が終了していても選挙人を選択可能にする 2021.04.06
        Me.mErasedCanVote(0) = False

        '(CS-7)期日前に手動で期日前第一投票所のものを選択した場合、第一の前投票者を繰り上げる 2021.04.05
        Me.mTransAddVoter(0) = False

        'Ｖ54_1 ３４７号及び転出証明書印刷はカウンター（窓口）を集計する/しない 2020.11.24 ADD START
        Me.mCounterUseBefore(0) = False
        Me.mCounterUseAbsent(0) = False
        Me.mTransPrefAddVoter(0) = TransPrefAddVoterKind.VOTED_ADD

        Me.mAcceptExecuteDay(0) = AcceptExecuteDayKind.NONE    'Ｖ54-1 選択執行日入力時に表示される執行名選択肢の表示内容を設定します
        Me.mAcceptPlaceExecuteDay(0) = 0    'Ｖ54-1 設定選択肢（執行：投票区、事前登録）
        Me.mAcceptTextExecuteDay(0) = Nothing    'Ｖ54-1 執行名選択肢（投票区は設定選択肢が１の時のみ "．opt_...の名前１（不在者）, .opt_...の名前２（不在者以外）"で返却されます）

        '/* V55-2 設定情報 ログインユーザ パスワード 項目の非表示追加 2022.02.10 ADD START */
        Me.mLoginPasswordOmit(0) = False
        '/* V55-2 設定情報 ログインユーザ パスワード 項目の非表示追加  2022.02.10 ADD END   */

        Me.mErrorLogDirPath(0) = "log"  '/* Ｖ56-8 エラーログ保存場所を、任意の共有場所に変更可能とする 2023.02.06 ADD */

        Me.mAcceptReissueAndVote(0) = False '/* V57-3 再交付共同投票を集計するかどうか 2023.12.27 ADD */
        Me.mAcceptAbsentDifferentAttr(0) = False    'Ｖ58-4 不在者投票区/共同/投票区以外区分をそれぞれ集計 2024.06.07 ADD

        '/* V58-8 FIX アプリタイトルに表示する投票所名を変更可能にする(新買)*/
        mSystemNameKind(0) = TerminalSetting.SystemNameKindConfig

        'Ｖ５9-9 アクションログのフォーマット変更
        Me.mActionLogFormat(0) = 0

        '/* V5-11 執行完了をしない 2025.06.27 ADD */
        mDisregardAfterExecution(0) = False

        mSubtractCountRetuen(0) = 1     '減らす数量
        mUseReportReasonTotal(0) = False    '/* Ｖ31-6 総数（戻り事由総数）も印刷する 2012.10.30 ADD */
        mUseAnotherPaperRptVote(0) = 2      '/* Ｖ31-6 総数（戻り事由総数）も印刷する 未記載：２する／しない　／それ以外：する 2012.11.02 ADD */
        mUseQualifiedRptVote(0) = False     '/* Ｖ31-6 総数（有効票・無効票）も印刷する 2012.11.02 ADD */
        mBeforeShiftAbsence(0) = True     '/* Ｖ34-5 不在者にカーソル移動する 2014.06.02 ADD */
        mRateShow(0) = RateShowKind.NONE    '/* Ｖ33-7 投票率表示 2013.06.16 ADD */

        '戻り事由は「～しました」呼称
        mReplaceRetuenText(0) = "受付可"
        mReplaceRetuen(0) = False
        mReactivationCount(0) = 0   '（Ｖ３２－３ 信任投票 2015.05.29 ADD）

        '不受理　登録した集計項目を表示／印刷する START
        mUseReportTempVote(0) = True
        '不受理　登録した集計項目を表示／印刷する End

        mUseReportRevised(0) = False    'V47_20 期日前投票所セキュリティー確保のため、下記機能追加

        ' The bar label and the KSensei label get the same default report name, but they are
        ' separate arrays, so changing one default does not change the other.
        mBarLabelRptName(0) = "rpt_label70"
        mAtenaLabelRptName(0) = "atena_sheet_s"
        mKSenseiLabelRptName(0) = "rpt_label70"

        '追加リソースにより配列サイズ拡張（端末ID＋２）
        propertyValuesCopy(0, 1)

        ' This assignment comes after the propertyValuesCopy(0, 1) call, so that call runs before
        ' slot 0 of mSystemKind holds this value. The default comes from
        ' TerminalSetting.SystemKindConfig rather than a literal.
        mSystemKind(0) = TerminalSetting.SystemKindConfig
    End Sub

    ''' <summary>
    ''' 都道府県コードの取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getPrefecture(ByRef tblTormedex As DataTable)
        ' DataTable.Select with a filter returns an array that may be empty but is not Nothing, so
        ' the Length test below is enough. When several rows share c_id 17, only the first is
        ' used; when none does, slot 1 keeps its previous value.
        Dim drTormedex() As DataRow = Nothing

        drTormedex = tblTormedex.Select("[c_id]='17'")
        If drTormedex.Length > 0 Then
            ' For this setting, c_wk holds the code and c_data holds the name. The current slot-1
            ' value is passed as GetString's second argument, and the result is trimmed, so spaces
            ' stored around the value do not reach the field.
            Me.mPrefectureCode(1) = Me.GetString(drTormedex(0).Item("c_wk"), Me.mPrefectureCode(1)).Trim
            Me.mPrefectureName(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mPrefectureName(1)).Trim
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 都道府県コードの設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setPrefecture(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The filter matches on c_id alone, the same test getPrefecture reads with, so an update
        ' covers any row with c_id 17 whatever its c_key or c_skey. The row written carries c_key
        ' '1' and c_skey '0'.
        Dim strWhere As String = "[c_id]='17'"
        Dim cols() As String = _
            {"c_id" _
            , "c_key" _
            , "c_skey" _
            , "c_data" _
            , "c_wk" _
            }
        ' vals lines up with cols by position. The three key values are already quoted SQL
        ' literals. The name goes through GetSqlStringValue into c_data and the code into c_wk,
        ' mirroring getPrefecture; for example, a code of "13" is written to c_wk.
        Dim vals() As String = _
            {"'17'" _
            , "'1'" _
            , "'0'" _
            , Me.GetSqlStringValue(Me.mPrefectureName(1)) _
            , Me.GetSqlStringValue(Me.mPrefectureCode(1)) _
            }

        ' Both SQL texts come from the same cols and vals and are passed to ExecuteSql along with
        ' the command array and retry count. The Boolean that ExecuteSql returns is this method's
        ' success result.
        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function

    ''' <summary>
    ''' 地方公共団体コードの取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getLocal(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' This has the same shape as getPrefecture, but for c_id 18: it takes the first matching
        ' row only and puts c_wk into the code and c_data into the name, both trimmed.
        drTormedex = tblTormedex.Select("[c_id]='18'")
        If drTormedex.Length > 0 Then
            Me.mLocalCode(1) = Me.GetString(drTormedex(0).Item("c_wk"), Me.mLocalCode(1)).Trim
            Me.mLocalName(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mLocalName(1)).Trim
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 地方公共団体コードの設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setLocal(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' This writes what getLocal reads. Like setPrefecture, it filters on c_id alone and writes
        ' c_key '1' and c_skey '0'.
        Dim strWhere As String = "[c_id]='18'"
        Dim cols() As String = _
                    {"c_id" _
                    , "c_key" _
                    , "c_skey" _
                    , "c_data" _
                    , "c_wk" _
                    }
        Dim vals() As String = _
            {"'18'" _
            , "'1'" _
            , "'0'" _
            , Me.GetSqlStringValue(Me.mLocalName(1)) _
            , Me.GetSqlStringValue(Me.mLocalCode(1)) _
            }

        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function



    ''' <summary>
    ''' 選挙管理委員会の委員長 氏名の取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getChairpersonName(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' Unlike the prefecture and local reads, this filter also requires c_key '1' and c_skey
        ' '1', and only c_data is read. Other rows under c_id 19 are ignored.
        drTormedex = tblTormedex.Select("[c_id]='19' AND [c_key]='1' AND [c_skey]='1'")
        If drTormedex.Length > 0 Then
            Me.mChairpersonName(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mChairpersonName(1)).Trim
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 選挙管理委員会の委員長 氏名の設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setChairpersonName(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The filter and the written key values agree (19, 1, 1), so a row written here is found
        ' again by getChairpersonName. No c_wk column is written for this setting.
        Dim strWhere As String = "[c_id]='19' AND [c_key]='1' AND [c_skey]='1'"
        Dim cols() As String = _
            {"c_id" _
            , "c_key" _
            , "c_skey" _
            , "c_data" _
            }
        Dim vals() As String = _
            {"'19'" _
            , "'1'" _
            , "'1'" _
            , Me.GetSqlStringValue(Me.mChairpersonName(1)) _
            }

        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function


    ''' <summary>
    ''' 事務局長 氏名の取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getChiefName(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' This is the same pattern as getChairpersonName, keyed on c_id 20 with c_key '1' and
        ' c_skey '1'. Only c_data is read, and it is trimmed.
        drTormedex = tblTormedex.Select("[c_id]='20' AND [c_key]='1' AND [c_skey]='1'")
        If drTormedex.Length > 0 Then
            Me.mChiefName(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mChiefName(1)).Trim
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 事務局長 氏名の設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setChiefName(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The filter and the written key values agree (20, 1, 1), so getChiefName reads back the
        ' row written here.
        Dim strWhere As String = "[c_id]='20' AND [c_key]='1' AND [c_skey]='1'"
        Dim cols() As String = _
            {"c_id" _
            , "c_key" _
            , "c_skey" _
            , "c_data" _
            }
        Dim vals() As String = _
            {"'20'" _
            , "'1'" _
            , "'1'" _
            , Me.GetSqlStringValue(Me.mChiefName(1)) _
            }

        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function

    ''' <summary>
    ''' 設定文字「票」の取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getAcceptTextVote(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' The accept-text settings share c_id 80 and differ by c_key: 4 for vote, 5 for book, 6
        ' for page, 7 for line. c_skey is not part of this filter, although the set methods write
        ' '0' into it.
        drTormedex = tblTormedex.Select("[c_id]='80' AND [c_key]='4'")
        If drTormedex.Length > 0 Then
            ' There is no Trim here, unlike the name readers above, so spaces stored in c_data
            ' stay in the label.
            Me.mAcceptTextVote(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mAcceptTextVote(1))
            '選択可　テキストは次の項目に置換されます。
            If Me.mAcceptTextVote(1) IsNot Nothing AndAlso Me.mAcceptTextVote(1).Equals("0") Then   '（1以外は空を表す値となっています）
                ' A stored "0" is the placeholder that setAcceptTextVote writes for an empty
                ' label. Turning it back into Nothing makes the round trip "" to '0' to Nothing.
                ' The IsNot Nothing test guards the Equals call, and because Equals is ordinal, "
                ' 0" does not match.
                Me.mAcceptTextVote(1) = Nothing
            End If
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 設定文字「票」の設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setAcceptTextVote(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[c_id]='80' AND [c_key]='4'"
        Dim cols() As String = _
            {"c_id" _
            , "c_key" _
            , "c_skey" _
            , "c_data" _
            }
        ' c_data starts as the quoted literal '0'. getAcceptTextVote reads that back as Nothing.
        Dim vals() As String = _
            {"'80'" _
            , "'4'" _
            , "'0'" _
            , "'0'" _
            }

        '   空白設定時はNULLを更新する
        If Not String.IsNullOrEmpty(Me.mAcceptTextVote(1)) Then
            ' vals.Length - 1 is index 3, the c_data slot. A non-empty label such as "投票区"
            ' replaces the '0' placeholder, while Nothing or "" leaves '0' in place. A label that
            ' is literally "0" is stored the same way and also reads back as Nothing.
            vals(vals.Length - 1) = Me.GetSqlStringValue(Me.mAcceptTextVote(1))
        End If

        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function

    ''' <summary>
    ''' 設定文字「簿」の取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getAcceptTextBook(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' The book label uses c_key 5 under c_id 80 and follows the same read rules as the vote
        ' label.
        drTormedex = tblTormedex.Select("[c_id]='80' AND [c_key]='5'")
        If drTormedex.Length > 0 Then
            Me.mAcceptTextBook(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mAcceptTextBook(1))
            '選択可　テキストは次の項目に置換されます。
            If Me.mAcceptTextBook(1) IsNot Nothing AndAlso Me.mAcceptTextBook(1).Equals("0") Then   '（1以外は空を表す値となっています）
                ' A stored "0" means an empty book label, so slot 1 becomes Nothing.
                Me.mAcceptTextBook(1) = Nothing
            End If
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 設定文字「簿」の設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setAcceptTextBook(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[c_id]='80' AND [c_key]='5'"
        Dim cols() As String = _
            {"c_id" _
            , "c_key" _
            , "c_skey" _
            , "c_data" _
            }
        ' c_data defaults to '0' so that an empty book label reads back as Nothing in
        ' getAcceptTextBook.
        Dim vals() As String = _
            {"'80'" _
            , "'5'" _
            , "'0'" _
            , "'0'" _
            }

        '   空白設定時はNULLを更新する
        If Not String.IsNullOrEmpty(Me.mAcceptTextBook(1)) Then
            ' Index 3 is c_data. Only a non-empty label replaces the '0' placeholder.
            vals(vals.Length - 1) = Me.GetSqlStringValue(Me.mAcceptTextBook(1))
        End If

        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function

    ''' <summary>
    ''' 設定文字「ページ」の取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getAcceptTextPage(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' The page label uses c_key 6 under c_id 80, with the first matching row and no trimming.
        drTormedex = tblTormedex.Select("[c_id]='80' AND [c_key]='6'")
        If drTormedex.Length > 0 Then
            Me.mAcceptTextPage(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mAcceptTextPage(1))
            '選択可　テキストは次の項目に置換されます。
            If Me.mAcceptTextPage(1) IsNot Nothing AndAlso Me.mAcceptTextPage(1).Equals("0") Then   '（1以外は空を表す値となっています）
                ' A stored "0" turns the page label back into Nothing, matching the placeholder
                ' that setAcceptTextPage writes.
                Me.mAcceptTextPage(1) = Nothing
            End If
        End If

        drTormedex = Nothing
    End Sub

    ''' <summary>
    ''' 設定文字「ページ」の設定
    ''' </summary>
    ''' <param name="strComputerName">set by ComputerID()</param>
    ''' <param name="dbCommand">現在のデータベースコネクション上のコマンドオブジェクト</param>
    ''' <param name="intRetryCount">リトライ数</param>
    ''' <returns>処理の成否</returns>
    ''' <remarks></remarks>
    Private Function setAcceptTextPage(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[c_id]='80' AND [c_key]='6'"
        Dim cols() As String = _
            {"c_id" _
            , "c_key" _
            , "c_skey" _
            , "c_data" _
            }
        ' The placeholder '0' in c_data stands for an empty page label.
        Dim vals() As String = _
            {"'80'" _
            , "'6'" _
            , "'0'" _
            , "'0'" _
            }

        '   空白設定時はNULLを更新する
        If Not String.IsNullOrEmpty(Me.mAcceptTextPage(1)) Then
            ' A non-empty page label overwrites index 3, the c_data value. Nothing or "" keeps
            ' '0'.
            vals(vals.Length - 1) = Me.GetSqlStringValue(Me.mAcceptTextPage(1))
        End If

        Return Me.ExecuteSql(dbCommand, intRetryCount, Me.GetSqlTextForUpdateS(cols, vals, strWhere), Me.GetSqlTextForInsertS(cols, vals), Nothing)
    End Function

    ''' <summary>
    ''' 設定文字「行」の取得
    ''' </summary>
    ''' <param name="tblTormedex">全設定情報</param>
    ''' <remarks></remarks>
    Private Sub getAcceptTextLine(ByRef tblTormedex As DataTable)
        Dim drTormedex() As DataRow = Nothing

        ' The line label uses c_key 7 under c_id 80. When no row matches, slot 1 keeps its
        ' previous value.
        drTormedex = tblTormedex.Select("[c_id]='80' AND [c_key]='7'")
        If drTormedex.Length > 0 Then
            Me.mAcceptTextLine(1) = Me.GetString(drTormedex(0).Item("c_data"), Me.mAcceptTextLine(1))
            '選択可　テキストは次の項目に置換されます。
            If Me.mAcceptTextLine(1) IsNot Nothing AndAlso Me.mAcceptTextLine(1).Equals("0") Then   '（1以外は空を表す値となっています）
                ' A stored "0" maps to Nothing here, the same placeholder rule as the other
                ' accept-text labels.
                Me.mAcceptTextLine(1) = Nothing
            End If
        End If

        drTormedex = Nothing
    End Sub

End Class
