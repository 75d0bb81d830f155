' Holds application settings in two storage styles. Most settings live in two-element arrays: each
' property getter reads element 0 and each setter writes element 1, so a write stays pending and
' the getter does not return it. A few settings are instead backed by rows of the 汎用マスタ table,
' selected by ID and CodeI and kept in params under a key name. LoadPropertyRowsFromGeneral binds
' those rows from a loaded table, and the typed properties read and write a value column in them.
' SavePropertyRowsToGeneral and its _Accept variant write the System or Accept key subset back
' through ExecuteSql, while RefreshPropertyRows commits pending row edits and RevertPropertyRows
' undoes them. Option Compare Text makes the string = comparisons on key names and IDs text-based
' rather than binary.
Option Compare Text

Imports System.Data.Common

Partial Public Class SystemSetting
    Inherits SettingBasis
    ''' <summary>
    ''' Union of every registered general key. GetGeneralKey searches it by name, and
    ''' LoadPropertyRowsFromGeneral binds a row for each entry; InitializeGeneralKeys fills it once.
    ''' </summary>
    Private GeneralKeys As New List(Of GeneralParamKey)
    ''' <summary>
    ''' Subset written by SavePropertyRowsToGeneral; InitializeGeneralKeys fills it only from
    ''' ThroughGeneralKeys.
    ''' </summary>
    Private GeneralKeys_System As New List(Of GeneralParamKey)
    ''' <summary>
    ''' Subset written by SavePropertyRowsToGeneral_Accept; InitializeGeneralKeys fills it only from
    ''' ThroughGeneralKeysAccept, so the two save methods write disjoint key sets.
    ''' </summary>
    Private GeneralKeys_Accept As New List(Of GeneralParamKey)
    ''' <summary>
    ''' Each entry names the property that uses it, the ID and CodeI that select its 汎用マスタ row, and
    ''' the column holding the value. Both entries share ID WKU00 and differ only by CodeI (31 and
    ''' 32), so CodeI alone tells their rows apart.
    ''' </summary>
    Private ThroughGeneralKeys As GeneralParamKey() = {
        New GeneralParamKey With {
            .Name = "ZipCodeSearchRerated",
            .ID = "WKU00",
            .CodeI = 31,
            .ValueColumn = "DataI"},
        New GeneralParamKey With {
            .Name = "MarkVotedColor",
            .ID = "WKU00",
            .CodeI = 32,
            .ValueColumn = "DataI"}
    }
    ''' <summary>
    ''' Cache for ThroughGeneralKeysAccept; Nothing means the array has not been built yet.
    ''' </summary>
    Private _throughGeneralKeysAccept As GeneralParamKey() = Nothing
    ''' <summary>
    ''' Builds a one-element key array on the first read and returns the cached array afterwards, so
    ''' WKUn0 is read only once per instance. The ID is WKUn0 with single-quote characters trimmed
    ''' from both ends.
    ''' </summary>
    Private ReadOnly Property ThroughGeneralKeysAccept As IEnumerable(Of GeneralParamKey)
        Get
            If _throughGeneralKeysAccept Is Nothing Then
                _throughGeneralKeysAccept = New GeneralParamKey() {
                    New GeneralParamKey With {
                        .Name = "BarcodeDirectAccept",
                        .ID = WKUn0.Trim("'"c),
                        .CodeI = 39,
                        .ValueColumn = "DataI"}
                }
            End If
            Return _throughGeneralKeysAccept
        End Get
    End Property

    ''' <summary>
    ''' Maps a general key name to the DataRow behind it. LoadPropertyRowsFromGeneral adds entries,
    ''' and so does the first setGeneralRowProperty call for a key that has no row yet; a read of a
    ''' missing name falls back to the property's default.
    ''' </summary>
    Private params As New Dictionary(Of String, DataRow)
    ''' <summary>
    ''' Table that rows created here are attached to; it carries the 汎用マスタ columns.
    ''' LoadPropertyRowsFromGeneral replaces it with a clone of the loaded table, and
    ''' setGeneralRowProperty fetches it from the database while it is still Nothing.
    ''' </summary>
    Private generalSchema As DataTable

    ''' <summary>
    ''' ARGB values that PersonalColorM and PersonalColorF pass to Color.FromArgb when their stored
    ''' color is empty.
    ''' </summary>
    Public Const DEFAULT_PERSONAL_COLOR_M As Integer = -16730129
    Public Const DEFAULT_PERSONAL_COLOR_F As Integer = -1761893
    Public Const CanAdvanceAbsent As Boolean = False

    ''' <summary>
    ''' Returned by Initialzed; in this class only the constructor assigns it, setting False after
    ''' propertyValuesInitialize has run.
    ''' </summary>
    Private mInitialzed As Boolean

    ''' <summary>基本を設定す。</summary>
    Private mSystemBefore As Boolean

    ''' <summary>都府県コードを配る。</summary>
    Private mPrefectureCode() As String

    ''' <summary>都府県名を配る。</summary>
    Private mPrefectureName() As String

    ''' <summary>公共団体コードを配る。</summary>
    Private mLocalCode() As String

    ''' <summary>公共団体名を配る。</summary>
    Private mLocalName() As String

    ''' <summary>委員長名を配る。</summary>
    Private mChairpersonName() As String

    ''' <summary>事務局長を配る。</summary>
    Private mChiefName() As String

    ''' <summary>第何班の人数を配る。</summary>
    Private mPlacePersonNumber() As Integer

    ''' <summary>受付画面上、○票を配る。</summary>
    Private mAcceptTextVote() As String

    ''' <summary>受付画面上、○冊を配る。</summary>
    Private mAcceptTextBook() As String

    ''' <summary>受付画面上、○頁を配る。</summary>
    Private mAcceptTextPage() As String

    ''' <summary>受付画面上、○行を配る。</summary>
    Private mAcceptTextLine() As String

    ''' <summary>受付画面上、性別を配る。</summary>
    Private mAcceptTextSex() As String

    ''' <summary>受付画面上、○選挙を配る。</summary>
    Private mAcceptTextElect() As String

    ''' <summary>受付Ｈ絵上、○選挙名を配る。</summary>
    Private mPaperTextName() As String

    ''' <summary>
    ''' This array, like the other setting arrays declared without a bound, needs at least two
    ''' elements before its property is used. The getter indexes 0 and the setter indexes 1.
    ''' </summary>
    Private mFontName() As String

    ''' <summary>新規住民を追加する郵便番号の最初の区分を配る。</summary>
    Private mPlaceAddCodeTown() As Integer

    ''' <summary>新規住民を追加する郵便番号の最初の区分を配る。</summary>
    Private mPlaceAddCodeNum1() As Integer

    ''' <summary>新規住民を追加する郵便番号の次の区分を配る。</summary>
    Private mPlaceAddCodeNum2() As Integer

    ''' <summary>新規住民を追加する郵便番号の次の区分を配る。</summary>
    Private mPlaceAddCodeNum3() As Integer

    ''' <summary>新規住民を追加するの世帯コードを配る。</summary>
    Private mPlaceRelationCode() As Integer

    ''' <summary>新規住民を追加する家族コードを配る。</summary>
    Private mPlaceFamilyCode() As Integer

    ''' <summary>投票所コードを新規  住民を追加。</summary>
    Private mPlacePollsCode() As Integer

    ''' <summary>受付区分コードのサイズを配る。</summary>
    Private mCodeLenAccept() As Integer

    ''' <summary>選挙区コードのサイズを配る。</summary>
    Private mCodeLenConstituency() As Integer

    ''' <summary>開票区コードのサイズを配る。</summary>
    Private mCodeLenCounting() As Integer

    ''' <summary>共通投票所のサイズを配る。</summary>
    Private mCodeLenCommonPolls() As Integer

    ''' <summary>在外間の世帯コードを配る。</summary>
    Private mPlaceHomeCode() As Integer

    ''' <summary>在外間の世帯コードを配る。</summary>
    Private mPlaceHomeCode1() As Integer

    ''' <summary>在外間の世帯コードを配る。</summary>
    Private mPlaceHomeCode2() As Integer

    ''' <summary>自治体コードのサイズを配る。</summary>
    Private mCodeLenAssociation() As Integer

    ''' <summary>受付時更新対象を配る。</summary>
    Private mSystemData() As SystemDataKind

    ''' <summary>罰則適用事由を変える時定型文を配る。</summary>
    Private mReplacePenaltyText() As String

    ''' <summary>罰則適用事由を変えられる場合True</summary>
    Private mReplacePenalty() As Boolean

    ''' <summary>規定である通則コードを配る。</summary>
    Private mDefaultVoteCode() As String

    ''' <summary>指さされている選挙IDを利用する場合True</summary>
    ''' <remarks>原則に、多重な用紙に一括入力する場合ちょうどいいため。</remarks>
    Private mBarcodeUseElectionID() As UseIDKind

    ''' <summary>全面に追加して処理する文字列</summary>
    ''' <remarks>一括受付時実績がない人を削除する場合に特に有効。</remarks>
    Private mBarcodeCharBefore() As String

    ''' <summary>最後に追加して処理する文字列</summary>
    ''' <remarks>一括受付時実績がない人を削除する場合に特に有効。</remarks>
    Private mBarcodeCharAfter() As String

    ''' <summary>公示日から当日まで間の末月より1ヶ月前−ぶんに失効した候補者を確認する場合True
    ''' 公示前後の失効を効果に、受付画面に初期表示新しい位置のデータグリッドに抽出がなくて、
    ''' 通常範囲(「AcceptSearchMax」)外の場所に候補者は存在可能性がある。
    ''' サーチする場合、呪う処理を起動れる。
    ''' </summary>
    ''' <remarks>原則に、住基管理オンのような場合True</remarks>
    Private mForMnthErsn() As Boolean

    Private mAcceptTicket() As Boolean

    ''' <summary>印刷用日付書式ファイル名を指定</summary>
    Private mPrtDateFormat() As String
    ''' <summary>印刷用日付書式ファイル名を指定</summary>
    Private mPrtDateFormatS() As String

    Private mRevision() As Boolean
    Private mRelationSystemCode() As Integer
    Private mRelationHostCode() As Integer
    Private mInvalidProcess() As Boolean
    Private mWayOfNoElection() As WayOfNoElectionKind
    Private mAcceptOversea() As AcceptOverseaKind
    Private mUsePasswordZip() As UsePasswordZipKind
    Private mBarcodeCount() As Boolean
    Private mSearchElectorList() As Boolean
    Private mRevisionPath() As String
    Private mAutoRestor() As Boolean
    Private mAcceptShowSingle() As Boolean
    Private mPersonalColorM() As Color
    Private mPersonalColorF() As Color
    Private mAcceptDeputyByList() As Boolean
    Private mFourMonthsByList() As Boolean
    Private mAcceptDeputySetCommon() As Boolean
    ''' <summary>
    ''' Declared with upper bound 1, so it already has the two elements its property uses: index 0
    ''' for reads and index 1 for writes.
    ''' </summary>
    Private mYukenInExecutionDay(1) As Boolean
    Private mAcceptShowOfficialAddress() As Boolean
    Private mAcceptClear() As AcceptClearKind
    Private mAcceptSearchMax() As Integer
    Private mAcceptKanaText() As AcceptKanaTextKind
    Private mAcceptNeedDeputy() As Boolean
    Private mAcceptNeedWitness() As Boolean
    Private mAcceptHistoryCount() As Integer
    Private mAcceptSoundKind() As SoundKind
    Private mAcceptSoundPath() As String
    Private mSingleSignOn() As Boolean
    Private mSingleSignOnID() As String
    Private mAcceptLevelDayChange() As Integer
    Private mAcceptLevelDoReject() As Integer
    Private mAcceptAutoPrintTicket() As Boolean
    Private mAcceptClearAttention() As Boolean
    Private mAcceptShowMessage() As Boolean
    Private mAcceptShowDayAttention() As Boolean
    Private mAcceptVotePrintEnabled() As Integer
    Private mAcceptWideButtonEnabled() As Boolean
    Private mAcceptTransMessage() As Boolean
    Private mAcceptTransDate() As Date
    Private mAcceptUseBackground() As Boolean
    Private mAcceptChangeViewIgnoreLevel() As Boolean
    Private mAcceptUseTabFocus() As Boolean
    Private mAcceptUseEnterFocus() As Boolean
    Private mAcceptShowPollingPlace() As Boolean
    Private mAcceptShowTownName() As Boolean
    Private mAcceptAfterMsg() As Boolean
    Private mUseExcelReport() As Boolean
    Private mXLSPrevToSave() As Boolean
    Private mUseFamilyBarcode() As Boolean
    Private mUseTerminalRestriction() As Boolean

    Private mDefaultReturnCode() As String

    ''' <summary>検診条件にカタカナを使う場合True</summary>
    Private mAcceptUseConditionKanjisimei() As Boolean

    ''' <summary>完了していない名前に適合を利用する場合True</summary>
    Private mAcceptUseNameTextFit() As Boolean

    Private mAcceptSearchAddress() As Boolean

    ''' <summary>ふりがな「委員会」だけ起動</summary>
    Private mWordCommitieOnLabel() As Boolean

    ''' <summary>区以外に検索</summary>
    Private mSearchForOnlyWard() As Boolean

    Private mUseAbsenceVotingDay() As Boolean

    ''' <summary>ＢＡ７ｎし必要だとＰした場合消去</summary>
    Private mBA7nRemovalTime() As Integer

    ''' <summary>無効順番準備追加と同時消去する場合True</summary>
    Private mAbsenceLapseImmediately() As Boolean

    ''' <summary>次の画面を表示するの空の場合メッセージを表示する場合True</summary>
    Private mAcceptMovedNoneMessage() As Boolean

    ''' <summary>なし，第何候補者の受理の後代理投票変更がある場合メッセージ表示する場合True</summary>
    Private mAcceptConfirmDeputy() As Boolean

    ''' <summary>ハンドアクションを製造する場合True</summary>
    Private mAcceptUnitAction() As Boolean

    ''' <summary>有効した用紙のとき送付印刷ラベルを発動する場合True</summary>
    Private mAcceptPrintSendLabel() As Boolean

    Private mAcceptPrintAddressLabel() As Boolean

    ''' <summary>投票券に印刷画面に転出予定国した場合True</summary>
    Private mAcceptPrintCertificateHome() As Boolean

    ''' <summary>滞在用紙以外の住宅に用紙かどうか</summary>
    Private mAcceptPrintSendStay() As Boolean

    ''' <summary>施設用紙以外の住宅に用紙かどうか</summary>
    Private mAcceptPrintSendInstitution() As Boolean

    ''' <summary>郵便用紙以外の住宅に用紙かどうか</summary>
    Private mAcceptPrintSendPost() As Boolean

    ''' <summary>規定である「分割夏」</summary>
    Private mDivideDefaultAll() As Boolean

    ''' <summary>規定である「分割ダブル」</summary>
    Private mDivideDefaultDouble() As Boolean
    Private mDivideDefaultName1() As String
    Private mDivideDefaultName2() As String

    ''' <summary>受付入力画面で欠席事由を入力可にする場合</summary>
    Private mAcceptReasonEnterAction() As Boolean

    ''' <summary>複数票の時期検診をカウントする場合</summary>
    Private mAcceptUseCountPrint() As Boolean

    ''' <summary>複数ページ印刷読み込みをする場合</summary>
    Private mPrintOathButtonBefore() As Boolean
    Private mPrintOathButtonAbsent() As Boolean

    ''' <summary>投票前年齢不足の場合検診促す場合</summary>
    Private mAcceptBefAgeBefore() As Boolean
    Private mAcceptAftAgeAbsent() As Boolean

    ''' <summary>世帯番号を通じてを作成しない場合</summary>
    Private mShowPersonNumberBefore() As Boolean

    ''' <summary>施設送付を必要だとする場合</summary>
    Private mEnforceInstiTrans() As Boolean

    ''' <summary>分割請求方式の時期</summary>
    Private mDivRequestVersion() As String

    Private mLinkOtherDB() As LinkOtherDBKind

    ''' <summary>在外受付画面でバーコード読み込み可にする場合</summary>
    Private mAcceptHomeReadBarcode() As Boolean

    ''' <summary>号列名を短縮する場合</summary>
    Private mAbridListTitle() As Boolean

    ''' <summary>郵便印刷</summary>
    Private mAcceptPrintEnvelope() As Boolean

    ''' <summary>施設の一覧を印刷する場合</summary>
    Private mFacilitiesVoteList() As Boolean

    ''' <summary>施設送付に生年月日を度成する場合</summary>
    Private mSendInstitutionBDay() As Boolean

    Private mPrintCounter() As Boolean

    Private mAutoPrintOathBefore() As Boolean
    Private mAutoPrintOathAbsent() As Boolean

    Private mCheckRegisteredDate() As Boolean

    ''' <summary>受付送付画面で「滞在」を発動する場合</summary>
    Private mAcceptStayUseWord(1) As Boolean

    ''' <summary>受付送付画面で「郵便」を発動する場合</summary>
    Private mAcceptPostUseWord(1) As Boolean

    Private mExpandWitness(1) As Boolean

    Private mEnablePrintJiyuSisetsu(1) As Boolean

    Private mUseRemoteApp() As Boolean

    Private mAcceptStayCustommerBarCD(1) As Boolean
    Private mAcceptHomeCustommerBarCD(1) As Boolean
    Private mAcceptPostCustommerBarCD(1) As Boolean

    Private mYukenReportVertical(1) As Boolean

    Private mYukenReportBaseTitleL(1) As String
    Private mYukenReportBaseTitleR(1) As String
    Private mYukenReportHostCaption(1) As String

    Private mAbsenceSailorNotUseDoc(1) As Boolean

    Private mOfficialSealTypeCount(1) As Short

    Private mYukenReportPartForVoted(1) As Boolean
    Private mPrintCountByPoll(1) As Boolean

    Private mHideSex(1) As Boolean

    Private mAcceptVoteReason45Message(1) As Boolean

    Private mYukenRenkei(1) As Boolean

    Private mSumVoterAddBefore() As Boolean
    Private mSumVoterAddAbsent() As Boolean

    Private mAcceptExecuteUseDefault() As Boolean

    Private mAcceptDateNoCheck() As Boolean

    Private mAcceptUseVoteSum() As Boolean

    Private mVoteNumRate() As VoteViewKind

    Private mZipCompress() As Boolean

    Private mCustomCode() As String
    Private mCustomCodeUse() As Boolean

    Private mAcceptFamlyCodeUse() As Boolean

    '市町村複数
    Private mPluralWard() As Boolean

    ''' <summary>選挙登録画面で「消去」アイテムは投票可</summary>
    Private mErasedCanVote() As Boolean

    ''' <summary>追加の投票度に追加するの誰の変換する制約を無視する場合True</summary>
    Private mTransAddVoter() As Boolean

    Private mCounterUseBefore() As Boolean
    Private mCounterUseAbsent() As Boolean

    ''' <summary>追加の投票度に追加するの誰の抽出条件を宣言</summary>
    Private mTransPrefAddVoter() As TransPrefAddVoterKind

    '投票日に受け付けを解除・期日前投票日に受け付けを解除
    Private mAcceptExecuteDay() As AcceptExecuteDayKind
    Private mAcceptPlaceExecuteDay() As Integer
    Private mAcceptTextExecuteDay() As String

    Private mLoginPasswordOmit() As Boolean

    'ログのフォルダを書く
    Private mErrorLogDirPath() As String

    '再発効果與投票
    Private mAcceptReissueAndVote() As Boolean

    Private mAcceptAbsentDifferentAttr() As Boolean

    Private mSystemNameKind() As SystemNameKindKind

    '「操作ログ」の中身の仕様を変更
    Private mActionLogFormat() As Integer

    ''' <summary>原票作成をした候補者のデータを消去する場合「True」</summary>
    Private mDisregardAfterExecution() As Boolean

    ''' <summary>回収返戻の減算を人数で反映するか否か</summary>
    Private mSubtractCountRetuen() As Integer

    ''' <summary>選挙事由集計表利用の有無</summary>
    Private mUseReportReasonTotal() As Boolean

    ''' <summary>予備紙への複数投票を認める場合選挙種類</summary>
    Private mUseAnotherPaperRptVote() As Integer

    Private mUseQualifiedRptVote() As Boolean

    Private mBeforeShiftAbsence() As Boolean

    Private mRateShow() As RateShowKind

    Private mReplaceRetuenText() As String
    Private mReplaceRetuen() As Boolean
    Private mReactivationCount() As Integer

    Private mUseReportTempVote() As Boolean

    Private mUseReportRevised() As Boolean

    Private mBarLabelRptName() As String
    Private mAtenaLabelRptName() As String
    Private mKSenseiLabelRptName() As String

    ''' <summary>
    ''' A plain public field rather than a two-element array, so a write is seen by the very next
    ''' read.
    ''' </summary>
    Public AutoAccept As Boolean = False

    ''' <summary>受付画面は以下で定義されるように具体的に初期化</summary>
    Private mSystemKind() As SystemKindKind

    ''' <summary>
    ''' Stored as a Short in a general-table row: the getter maps 1 to True and any other value to
    ''' False, and the setter writes 1 or 0. If the name matches no registered key, the getter
    ''' returns the default 0 (False) and the setter changes nothing.
    ''' </summary>
    Public Property AutoCalcDefault As Boolean
        Get
            Return getGeneralRowProperty(Of Short)("AutoCalcDefault", 0) = 1
        End Get
        Set(value As Boolean)
            setGeneralRowProperty(Of Short)("AutoCalcDefault", If(value, 1, 0))
        End Set
    End Property

    '異動者一覧を印刷する場合の抽出日数
    Public Property DiffListDaysSpan As Short
        Get
            ' Returns 2 when the name has no registered key, the key has no row, or the value is
            ' null.
            Return getGeneralRowProperty(Of Short)("DiffListDaysSpan", 2)
        End Get
        Set(value As Short)
            setGeneralRowProperty(Of Short)("DiffListDaysSpan", value)
        End Set
    End Property

    '次期選挙 WKU20 ID修正 20120305
    '郵便番号検索（住記連携にて再取り込み）を行った場合の再表示選択（0：リクエスト－２(再取り込み)を表示しない、1：リクエスト－２(再取り込み)を表示する）
    Public Property ZipCodeSearchRerated() As Boolean
        Get
            ' Backed by the WKU00/31 row's DataI column. Suppose the row was loaded with 1 and
            ' this is then set to False. The getter still returns True, because getRowProperty
            ' reads the original row version first, until RefreshPropertyRows accepts the change.
            Return getGeneralRowProperty(Of Short)("ZipCodeSearchRerated", 0) = 1
        End Get
        Set(value As Boolean)
            setGeneralRowProperty(Of Short)("ZipCodeSearchRerated", If(value, 1, 0))
        End Set
    End Property

    '20120328 リクエスト対応#874 WKU30 ID修正 20120620
    Public Property BarcodeDirectAccept() As Short
        Get
            ' Backed by the CodeI 39 key from the Accept list, so only
            ' SavePropertyRowsToGeneral_Accept saves it. Returns 256 when no value is stored.
            Return getGeneralRowProperty(Of Short)("BarcodeDirectAccept", 256)
        End Get
        Set(value As Short)
            setGeneralRowProperty(Of Short)("BarcodeDirectAccept", value)
        End Set
    End Property
    'リクエスト#1277 DefaultValue設定追加 20140224
    Public Property AcceptDefaultRequest() As String
        Get
            ' Exposes a stored Short as text; with nothing stored the getter returns "2".
            Return getGeneralRowProperty(Of Short)("AcceptDefaultRequest", 2).ToString
        End Get
        Set(value As String)
            Dim retValue As Short
            ' Text that is not a whole number within Short range, such as "abc" or "40000", is
            ' ignored and leaves the stored value as it was.
            If Short.TryParse(value, retValue) Then
                setGeneralRowProperty(Of Short)("AcceptDefaultRequest", retValue)
            End If
        End Set
    End Property
    'リクエスト#1277 DefaultValue設定追加 20140224
    Public Property AcceptDefaultDelivery() As String
        Get
            ' Returns "1" when nothing is stored; the setter below ignores unparsable text in the
            ' same way as AcceptDefaultRequest.
            Return getGeneralRowProperty(Of Short)("AcceptDefaultDelivery", 1).ToString
        End Get
        Set(value As String)
            Dim retValue As Short
            If Short.TryParse(value, retValue) Then
                setGeneralRowProperty(Of Short)("AcceptDefaultDelivery", retValue)
            End If
        End Set
    End Property
    'リクエスト#1277 表示制御追加 20140224
    Public Property HasYubinDeliveryEnd() As Boolean
        Get
            ' Same 1/0 mapping as AutoCalcDefault, giving False when nothing is stored.
            Return getGeneralRowProperty(Of Short)("HasYubinDeliveryEnd", 0) = 1
        End Get
        Set(value As Boolean)
            setGeneralRowProperty(Of Short)("HasYubinDeliveryEnd", If(value, 1, 0))
        End Set
    End Property
    '次期差分 リクエスト#1939 投票済候補者の選択色 20170918
    Public Property MarkVotedColor() As Boolean
        Get
            ' Backed by the WKU00/32 row, so SavePropertyRowsToGeneral saves it with the System
            ' key list.
            Return getGeneralRowProperty(Of Short)("MarkVotedColor", 0) = 1
        End Get
        Set(value As Boolean)
            setGeneralRowProperty(Of Short)("MarkVotedColor", If(value, 1, 0))
        End Set
    End Property

    ''' <summary>
    ''' Fills the three key lists only once: the GeneralKeys.Any check turns later calls into
    ''' no-ops, so lookups and loads may call this freely. GeneralParamKey is a structure, so the
    ''' lists hold copies, and changing a list entry leaves the source arrays untouched.
    ''' </summary>
    Private Sub InitializeGeneralKeys()
        If GeneralKeys.Any = False Then
            GeneralKeys.AddRange(ThroughGeneralKeys)
            GeneralKeys.AddRange(ThroughGeneralKeysAccept)
            GeneralKeys_System.AddRange(ThroughGeneralKeys)
            GeneralKeys_Accept.AddRange(ThroughGeneralKeysAccept)

            If mSystemBefore Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first key whose Name equals propertyName under Option Compare Text, so a name
    ''' that differs only in case still matches. When nothing matches, FirstOrDefault yields a
    ''' default GeneralParamKey whose Name is Nothing and CodeI is 0, which callers detect through
    ''' Name.
    ''' </summary>
    Private Function GetGeneralKey(propertyName As String) As GeneralParamKey
        InitializeGeneralKeys()
        Return GeneralKeys.FirstOrDefault(Function(v) v.Name = propertyName)
    End Function

    ''' <summary>
    ''' Commits pending edits. AcceptChanges makes each row's current values its original version,
    ''' which getRowProperty reads first, so values set earlier become visible through the getters.
    ''' Added rows become Unchanged.
    ''' </summary>
    Private Sub RefreshPropertyRows()
        For Each pRow In params.Values
            pRow.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Discards pending edits on loaded rows by restoring their original values.
    ''' </summary>
    Private Sub RevertPropertyRows()
        For Each pRow In params.Values
            ' Added rows are skipped because RejectChanges on an added row removes it from its
            ' table. Skipping them keeps rows created by setGeneralRowProperty or
            ' LoadPropertyRowsFromGeneral attached, with their values.
            If pRow.RowState <> DataRowState.Added Then
                pRow.RejectChanges()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resolves the key by name, finds its row in params and reads the key's value column. An
    ''' unregistered name, or a key with no row yet, returns defaultVal without touching the
    ''' database.
    ''' </summary>
    Private Function getGeneralRowProperty(Of TSource)(propertyName As String, defaultVal As TSource) As TSource
        Dim key1 = GetGeneralKey(propertyName)
        If key1.Name Is Nothing Then
            Return defaultVal
        End If

        Dim pRow As DataRow = Nothing
        ' A registered key can still lack a row when neither LoadPropertyRowsFromGeneral nor a
        ' setter has bound one.
        If params.ContainsKey(key1.Name) Then
            pRow = params(key1.Name)
        End If
        If pRow Is Nothing Then
            Return defaultVal
        End If

        Return getRowProperty(Of TSource)(pRow, key1.ValueColumn, defaultVal)
    End Function

    ''' <summary>
    ''' Writes value into the key's value column, creating and registering a row the first time the
    ''' key has none. The change stays pending: a loaded row becomes Modified and a new row stays
    ''' Added, and getters keep returning a loaded row's original value until RefreshPropertyRows
    ''' runs.
    ''' </summary>
    Private Sub setGeneralRowProperty(Of TSource)(propertyName As String, value As TSource)
        Dim key1 = GetGeneralKey(propertyName)
        ' Checks with IsNullOrEmpty, so a key with an empty Name is ignored here as well, while
        ' the getter tests only for Nothing.
        If String.IsNullOrEmpty(key1.Name) Then
            Return
        End If

        Dim pRow As DataRow = Nothing
        If Not String.IsNullOrEmpty(key1.Name) AndAlso params.ContainsKey(key1.Name) Then
            pRow = params(key1.Name)
        End If
        If pRow Is Nothing Then
            ' With no table loaded, the schema comes from reading one 汎用マスタ row and then clearing
            ' the rows, which leaves only the columns. This runs at most once because
            ' generalSchema stays set afterwards.
            If generalSchema Is Nothing Then
                generalSchema = AppGlobal.DB.GetDataTable("SELECT TOP 1 * FROM 汎用マスタ")
                generalSchema.Rows.Clear()
            End If

            ' The new row is added to generalSchema and keyed in params under the key name, so
            ' later gets and sets reuse it instead of creating another.
            pRow = GetNewGeneralRow(generalSchema, key1.ID, key1.CodeI)
            generalSchema.Rows.Add(pRow)
            params(key1.Name) = pRow
        End If

        If pRow IsNot Nothing Then
            ' On an Added row this becomes the only value. On a loaded row it becomes the current
            ' value, while the getter keeps reading the original.
            pRow.SetField(key1.ValueColumn, value)
        End If
    End Sub

    ''' <summary>
    ''' Reads the original row version first, then the current one, then falls back to defaultVal.
    ''' Example: a row loaded with DataI = 1 and then set to 0 is Modified with original 1, so this
    ''' returns 1; after AcceptChanges it returns 0. A new row has no original version, so its
    ''' current value is returned, and a null value falls through to defaultVal.
    ''' </summary>
    Private Function getRowProperty(Of TSource)(pRow As DataRow, columnName As String, defaultVal As TSource) As TSource
        Dim clmn As DataColumn = pRow.Table.Columns(columnName)
        If pRow.HasVersion(DataRowVersion.Original) AndAlso pRow.IsNull(clmn, DataRowVersion.Original) = False Then
            Return pRow.Field(Of TSource)(clmn, DataRowVersion.Original)
        ElseIf pRow.IsNull(clmn) = False Then
            Return pRow.Field(Of TSource)(clmn)
        Else
            Return defaultVal
        End If
    End Function

    ''' <summary>
    ''' Boolean view of a Short column: the default is turned into 1 or 0 for the lookup, and only a
    ''' stored or defaulted 1 yields True, so a stored 2 reads as False.
    ''' </summary>
    Private Function getRowProperty(pRow As DataRow, columnName As String, defaultVal As Boolean) As Boolean
        Dim result = getRowProperty(Of Short)(pRow, columnName, If(defaultVal, 1, 0))
        Return result = 1
    End Function

    ''' <summary>
    ''' Binds each registered key to a row of the loaded 汎用マスタ table, replacing any earlier params
    ''' entry under the same name. generalSchema becomes an empty clone with the loaded table's
    ''' columns.
    ''' </summary>
    Private Sub LoadPropertyRowsFromGeneral(tblGeneral As DataTable)
        generalSchema = tblGeneral.Clone()
        InitializeGeneralKeys()
        For Each key1 In GeneralKeys
            ' Matches ID by text comparison under Option Compare Text and CodeI read as a Byte; if
            ' several rows match, the first one is used.
            Dim pRow = tblGeneral.AsEnumerable.FirstOrDefault(Function(v) v.Field(Of String)("ID") = key1.ID AndAlso v.Field(Of Byte)("CodeI") = key1.CodeI)
            ' A key with no stored row gets a new Added row with only ID and CodeI set, so its
            ' getter returns the default until a value is set.
            If pRow Is Nothing Then
                pRow = GetNewGeneralRow(generalSchema, key1.ID, key1.CodeI)
                generalSchema.Rows.Add(pRow)
            Else
                ' ImportRow places a copy in generalSchema, but params keeps the row from
                ' tblGeneral itself, so later reads, writes and row states act on tblGeneral's
                ' row.
                generalSchema.ImportRow(pRow)
            End If
            params(key1.Name) = pRow
        Next
    End Sub

    ''' <summary>
    ''' Creates a Detached row with the table's schema and fills in ID and CodeI; both callers add
    ''' it to the table immediately afterwards.
    ''' </summary>
    Private Function GetNewGeneralRow(table As DataTable, id As String, CodeI As Byte) As DataRow
        Dim pRow = table.NewRow
        pRow.SetField(Of String)("ID", id)
        pRow.SetField(Of Byte)("CodeI", CodeI)
        Return pRow
    End Function

    ''' <summary>
    ''' Saves only the keys in GeneralKeys_System, passing the computer name, commands and retry
    ''' count through unchanged.
    ''' </summary>
    Public Function SavePropertyRowsToGeneral(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return SavePropertyRowsToGeneral(strComputerName, dbCommand, intRetryCount, GeneralKeys_System)
    End Function

    ''' <summary>
    ''' Saves only the keys in GeneralKeys_Accept, the list that holds BarcodeDirectAccept's key.
    ''' </summary>
    Public Function SavePropertyRowsToGeneral_Accept(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return SavePropertyRowsToGeneral(strComputerName, dbCommand, intRetryCount, GeneralKeys_Accept)
    End Function

    ''' <summary>
    ''' Writes each listed key's value back through ExecuteSql. A key is skipped when it has no row,
    ''' when its row is Detached, or when its row is Added or Unchanged with a null value. A
    ''' Modified row is written even if its value is null, and an Unchanged row with a value is
    ''' written again. Row states are left as they are; RefreshPropertyRows is what commits them.
    ''' </summary>
    Friend Function SavePropertyRowsToGeneral(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer, KeyList As IEnumerable(Of GeneralParamKey)) As Boolean
        Dim whereFormat As String = "[ID]='{0}' AND [CodeI]={1}"
        Dim clmns = New String() {"ID", "CodeI", ""}
        Dim values = New String(2) {}
        Dim result = True
        ' In the AndAlso below, ExecuteSql runs before result is tested, so a failed key does not
        ' stop later keys from being attempted.
        For Each key1 In KeyList
            Dim pRow As DataRow = Nothing
            If params.ContainsKey(key1.Name) Then
                pRow = params(key1.Name)
            End If
            If pRow Is Nothing Then
                Continue For
            Else
                Select Case pRow.RowState
                    Case DataRowState.Detached
                        Continue For
                    Case DataRowState.Added, DataRowState.Unchanged
                        ' An Added row with no value is a placeholder, such as those
                        ' LoadPropertyRowsFromGeneral creates, so there is nothing to write for
                        ' it.
                        If pRow.IsNull(key1.ValueColumn) Then
                            Continue For
                        End If
                End Select
                ' The third column name and all three values are reassigned for every key, which
                ' lets the two arrays be reused across iterations.
                clmns(2) = key1.ValueColumn
                values(0) = "'" & key1.ID & "'"
                values(1) = key1.CodeI.ToString
                ' A null value is sent as the literal NULL, and any other value as its ToString
                ' text. Example for MarkVotedColor with DataI 1: values becomes 'WKU00', 32, 1,
                ' and the condition becomes [ID]='WKU00' AND [CodeI]=32.
                values(2) = If(pRow.IsNull(key1.ValueColumn), "NULL", pRow(key1.ValueColumn).ToString)
                ' The function returns True when no key is written; otherwise it returns False if
                ' any ExecuteSql call failed.
                ' ExecuteSql receives both an UPDATE and an INSERT built from the same columns and
                ' values.
                result = ExecuteSql(dbCommand, intRetryCount,
                                    GetSqlTextForUpdateG(clmns, values, String.Format(whereFormat, key1.ID, key1.CodeI)),
                                    GetSqlTextForInsertG(clmns, values), Nothing) AndAlso result
            End If
        Next
        clmns = Nothing
        values = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Reads the mode flag from AppGlobal before the two initialization calls and clears
    ''' mInitialzed between them, so a newly built instance reports Initialzed as False.
    ''' </summary>
    Public Sub New()
        mSystemBefore = AppGlobal.SystemModeBefore
        propertyValuesInitialize()
        mInitialzed = False
        propertyValuesSetDefault()
    End Sub

    ''' <summary>発動で初期化したかどかを取り得る。</summary>
    ''' <value>発動で初期化された場合、True。発動でありますない場合、False。</value>
    ''' <returns>発動で初期化した！(なの？)かどうかを再生する。</returns>
    ''' <remarks>出荷の通常条件、発動でないと初期化しない。テストの条件、発動でなくても初期化する。</remarks>
    Public ReadOnly Property SystemBefore() As Boolean
        Get
            SystemBefore = mSystemBefore
        End Get
    End Property

    ''' <summary>初期化したかどかを取り得る。</summary>
    ''' <value>発動で初期化された場合、True。発動でありますない場合、False。</value>
    ''' <returns>初期化した！(なの？)かどうかを再生する。</returns>
    ''' <remarks>発動で初期化されている時、普通、初期化済み。</remarks>
    Public ReadOnly Property Initialzed() As Boolean
        Get
            Initialzed = mInitialzed
        End Get
    End Property

    ''' <summary>
    ''' The getter reads slot 0 and the setter writes slot 1, as in every array-backed property that
    ''' follows. Assigning a value and reading it back through the property therefore returns the
    ''' slot 0 value, not the one just assigned.
    ''' </summary>
    Public Property PrefectureCode() As String
        Get
            Return mPrefectureCode(0)
        End Get
        Set(value As String)
            mPrefectureCode(1) = value
        End Set
    End Property

    Public Property PrefectureName() As String
        Get
            Return mPrefectureName(0)
        End Get
        Set(value As String)
            mPrefectureName(1) = value
        End Set
    End Property

    Public Property LocalCode() As String
        Get
            Return mLocalCode(0)
        End Get
        Set(value As String)
            mLocalCode(1) = value
        End Set
    End Property

    Public Property LocalName() As String
        Get
            Return mLocalName(0)
        End Get
        Set(value As String)
            mLocalName(1) = value
        End Set
    End Property

    Public Property ChairpersonName() As String
        Get
            Return mChairpersonName(0)
        End Get
        Set(value As String)
            mChairpersonName(1) = value
        End Set
    End Property

    Public Property ChiefName() As String
        Get
            Return mChiefName(0)
        End Get
        Set(value As String)
            mChiefName(1) = value
        End Set
    End Property

    Public Property PlacePersonNumber() As Integer
        Get
            Return mPlacePersonNumber(0)
        End Get
        Set(value As Integer)
            mPlacePersonNumber(1) = value
        End Set
    End Property

    Public Property AcceptTextVote() As String
        Get
            Return mAcceptTextVote(0)
        End Get
        Set(value As String)
            mAcceptTextVote(1) = value
        End Set
    End Property

    Public Property AcceptTextBook() As String
        Get
            Return mAcceptTextBook(0)
        End Get
        Set(value As String)
            mAcceptTextBook(1) = value
        End Set
    End Property

    Public Property AcceptTextPage() As String
        Get
            Return mAcceptTextPage(0)
        End Get
        Set(value As String)
            mAcceptTextPage(1) = value
        End Set
    End Property

    Public Property AcceptTextLine() As String
        Get
            Return mAcceptTextLine(0)
        End Get
        Set(value As String)
            mAcceptTextLine(1) = value
        End Set
    End Property

    Public Property AcceptTextSex() As String
        Get
            Return mAcceptTextSex(0)
        End Get
        Set(value As String)
            mAcceptTextSex(1) = value
        End Set
    End Property

    Public Property AcceptTextElect() As String
        Get
            Return mAcceptTextElect(0)
        End Get
        Set(value As String)
            mAcceptTextElect(1) = value
        End Set
    End Property

    Public Property PaperTextName() As String
        Get
            Return mPaperTextName(0)
        End Get
        Set(value As String)
            mPaperTextName(1) = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return mFontName(0)
        End Get
        Set(value As String)
            mFontName(1) = value
        End Set
    End Property

    Public Property PlaceAddCodeTown() As Integer
        Get
            Return mPlaceAddCodeTown(0)
        End Get
        Set(value As Integer)
            mPlaceAddCodeTown(1) = value
        End Set
    End Property

    Public Property PlaceAddCodeNum1() As Integer
        Get
            Return mPlaceAddCodeNum1(0)
        End Get
        Set(value As Integer)
            mPlaceAddCodeNum1(1) = value
        End Set
    End Property

    Public Property PlaceAddCodeNum2() As Integer
        Get
            Return mPlaceAddCodeNum2(0)
        End Get
        Set(value As Integer)
            mPlaceAddCodeNum2(1) = value
        End Set
    End Property

    Public Property PlaceAddCodeNum3() As Integer
        Get
            Return mPlaceAddCodeNum3(0)
        End Get
        Set(value As Integer)
            mPlaceAddCodeNum3(1) = value
        End Set
    End Property

    Public Property PlaceRelationCode() As Integer
        Get
            Return mPlaceRelationCode(0)
        End Get
        Set(value As Integer)
            mPlaceRelationCode(1) = value
        End Set
    End Property

    Public Property PlaceFamilyCode() As Integer
        Get
            Return mPlaceFamilyCode(0)
        End Get
        Set(value As Integer)
            mPlaceFamilyCode(1) = value
        End Set
    End Property

    Public Property PlacePollsCode() As Integer
        Get
            Return mPlacePollsCode(0)
        End Get
        Set(value As Integer)
            mPlacePollsCode(1) = value
        End Set
    End Property

    Public Property CodeLenAccept() As Integer
        Get
            Return mCodeLenAccept(0)
        End Get
        Set(value As Integer)
            mCodeLenAccept(1) = value
        End Set
    End Property

    Public Property CodeLenConstituency() As Integer
        Get
            Return mCodeLenConstituency(0)
        End Get
        Set(value As Integer)
            mCodeLenConstituency(1) = value
        End Set
    End Property

    Public Property CodeLenCounting() As Integer
        Get
            Return mCodeLenCounting(0)
        End Get
        Set(value As Integer)
            mCodeLenCounting(1) = value
        End Set
    End Property

    Public Property CodeLenCommonPolls() As Integer
        Get
            Return mCodeLenCommonPolls(0)
        End Get
        Set(value As Integer)
            mCodeLenCommonPolls(1) = value
        End Set
    End Property

    Public Property PlaceHomeCode() As Integer
        Get
            Return mPlaceHomeCode(0)
        End Get
        Set(value As Integer)
            mPlaceHomeCode(1) = value
        End Set
    End Property

    Public Property PlaceHomeCode1() As Integer
        Get
            Return mPlaceHomeCode1(0)
        End Get
        Set(value As Integer)
            mPlaceHomeCode1(1) = value
        End Set
    End Property

    Public Property PlaceHomeCode2() As Integer
        Get
            Return mPlaceHomeCode2(0)
        End Get
        Set(value As Integer)
            mPlaceHomeCode2(1) = value
        End Set
    End Property

    Public Property CodeLenAssociation() As Integer
        Get
            Return mCodeLenAssociation(0)
        End Get
        Set(value As Integer)
            mCodeLenAssociation(1) = value
        End Set
    End Property

    Public Property SystemData() As SystemDataKind
        Get
            Return mSystemData(0)
        End Get
        Set(value As SystemDataKind)
            mSystemData(1) = value
        End Set
    End Property

    Public Property ReplacePenaltyText() As String
        Get
            Return mReplacePenaltyText(0)
        End Get
        Set(value As String)
            mReplacePenaltyText(1) = value
        End Set
    End Property

    Public Property ReplacePenalty() As Boolean
        Get
            Return mReplacePenalty(0)
        End Get
        Set(value As Boolean)
            mReplacePenalty(1) = value
        End Set
    End Property

    Public Property DefaultVoteCode() As String
        Get
            Return mDefaultVoteCode(0)
        End Get
        Set(value As String)
            mDefaultVoteCode(1) = value
        End Set
    End Property

    Public Property BarcodeUseElectionID() As UseIDKind
        Get
            Return mBarcodeUseElectionID(0)
        End Get
        Set(value As UseIDKind)
            mBarcodeUseElectionID(1) = value
        End Set
    End Property

    Public Property WayOfNoElection() As WayOfNoElectionKind
        Get
            Return mWayOfNoElection(0)
        End Get
        Set(value As WayOfNoElectionKind)
            mWayOfNoElection(1) = value
        End Set
    End Property

    Public Property BarLabelRptName() As String
        Get
            Return mBarLabelRptName(0)
        End Get
        Set(value As String)
            mBarLabelRptName(1) = value
        End Set
    End Property

    Public Property AtenaLabelRptName() As String
        Get
            Return mAtenaLabelRptName(0)
        End Get
        Set(value As String)
            mAtenaLabelRptName(1) = value
        End Set
    End Property

    Public Property KSenseiLabelRptName() As String
        Get
            Return mKSenseiLabelRptName(0)
        End Get
        Set(value As String)
            mKSenseiLabelRptName(1) = value
        End Set
    End Property

    Public Property BarcodeCharBefore() As String
        Get
            Return mBarcodeCharBefore(0)
        End Get
        Set(value As String)
            mBarcodeCharBefore(1) = value
        End Set
    End Property

    Public Property BarcodeCharAfter() As String
        Get
            Return mBarcodeCharAfter(0)
        End Get
        Set(value As String)
            mBarcodeCharAfter(1) = value
        End Set
    End Property

    Public Property PrtDateFormat() As String
        Get
            Return mPrtDateFormat(0)
        End Get
        Set(value As String)
            mPrtDateFormat(1) = value
        End Set
    End Property

    Public Property PrtDateFormatS() As String
        Get
            Return mPrtDateFormatS(0)
        End Get
        Set(value As String)
            mPrtDateFormatS(1) = value
        End Set
    End Property

    Public Property ForMnthErsn() As Boolean
        Get
            Return mForMnthErsn(0)
        End Get
        Set(value As Boolean)
            mForMnthErsn(1) = value
        End Set
    End Property

    Public Property AcceptTicket() As Boolean
        Get
            Return mAcceptTicket(0)
        End Get
        Set(value As Boolean)
            mAcceptTicket(1) = value
        End Set
    End Property

    Public Property AcceptShowSingle() As Boolean
        Get
            Return mAcceptShowSingle(0)
        End Get
        Set(value As Boolean)
            mAcceptShowSingle(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Falls back to DEFAULT_PERSONAL_COLOR_M when slot 0 equals Color.Empty; the comparison with
    ''' Nothing tests that same default value. A color made by Color.FromArgb, even with every
    ''' component 0, does not equal Color.Empty and is returned as stored.
    ''' </summary>
    Public Property PersonalColorM() As Color
        Get
            If mPersonalColorM(0) = Color.Empty OrElse mPersonalColorM(0) = Nothing Then
                Return Color.FromArgb(DEFAULT_PERSONAL_COLOR_M)
            End If
            Return mPersonalColorM(0)
        End Get
        Set(value As Color)
            mPersonalColorM(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Same fallback as PersonalColorM, using DEFAULT_PERSONAL_COLOR_F.
    ''' </summary>
    Public Property PersonalColorF() As Color
        Get
            If mPersonalColorF(0) = Color.Empty OrElse mPersonalColorF(0) = Nothing Then
                Return Color.FromArgb(DEFAULT_PERSONAL_COLOR_F)
            End If
            Return mPersonalColorF(0)
        End Get
        Set(value As Color)
            mPersonalColorF(1) = value
        End Set
    End Property

    Public Property FourMonthsByList() As Boolean
        Get
            Return mFourMonthsByList(0)
        End Get
        Set(value As Boolean)
            mFourMonthsByList(1) = value
        End Set
    End Property

    Public Property AcceptDeputySetCommon() As Boolean
        Get
            Return mAcceptDeputySetCommon(0)
        End Get
        Set(value As Boolean)
            mAcceptDeputySetCommon(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the two-element mYukenInExecutionDay array, which is sized at its declaration.
    ''' </summary>
    Public Property YukenInExecutionDay() As Boolean
        Get
            Return mYukenInExecutionDay(0)
        End Get
        Set(value As Boolean)
            mYukenInExecutionDay(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Describes one general-table setting: its property name, the ID and CodeI of its row, and the
    ''' column holding its value. Because it is a structure, a failed FirstOrDefault returns an
    ''' instance with Name, ID and ValueColumn set to Nothing and CodeI set to 0, rather than
    ''' Nothing. CodeI is a Byte, so codes range from 0 to 255.
    ''' </summary>
    Structure GeneralParamKey
        Dim Name As String
        Dim ID As String
        Dim CodeI As Byte
        Dim ValueColumn As String
    End Structure
End Class
