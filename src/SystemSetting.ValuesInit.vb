' Loads, saves and resets the election system's settings. Each setting is kept as a two-slot
' array. Slot 1 holds the value being edited and slot 0 holds the value taken as saved:
' SaveWayOfSetNoElection copies slot 1 into slot 0 only after a successful write.
' propertyValuesInitialize allocates these arrays, and propertyValuesCopy moves every listed field
' from one slot to the other. The save methods hand a delegate or a list of delegates to the
' base-class helpers ActionSaveTable and ActionSavePropaty. Those helpers return an error object
' instead of throwing, and the methods here rethrow it.
Partial Public Class SystemSetting
    Inherits SettingBasis

#Region "フィールド"
#End Region

#Region "プロパティー"
#End Region

#Region "インスタント・コンストラクタ"
#End Region

#Region "パブリック関数"
    ''' <summary>
    ''' 通常選挙テーブルに対して更新を行います。
    ''' </summary>
    ''' <param name="dbOperate">操作対象データベース</param>
    ''' <param name="datUpdate">更新用データの入ったデータテーブル</param>
    ''' <remarks>通常選挙テーブルに対する更新処理を受け持ちます。</remarks>
    Public Sub SaveTableDataGeneral(ByRef dbOperate As Database, _
                             ByRef datUpdate As DataTable, ByRef datBefore As DataTable)

        ' ActionSaveTable gets UpdateTableG as the routine that does the table write, plus both
        ' tables passed through unchanged. It reports failure by returning a
        ' MessageDialogErrorException rather than throwing, and returns Nothing on success.
        Dim exResult As MessageDialogErrorException = Me.ActionSaveTable( _
            dbOperate, AddressOf UpdateTableG, datUpdate, datBefore)

        ' "Is Nothing = False" means an error came back. Rethrowing the returned object gives the
        ' caller the exception exactly as the base method built it. On success the method simply
        ' returns.
        If exResult Is Nothing = False Then
            Throw exResult
        End If
    End Sub

    ''' <summary>
    ''' 参議院選挙テーブルに対して更新を行います。
    ''' </summary>
    ''' <param name="dbOperate">操作対象データベース</param>
    ''' <param name="datUpdate">更新用データの入ったデータテーブル</param>
    ''' <remarks>参議院選挙テーブルに対する更新処理を受け持ちます。</remarks>
    Public Sub SaveTableDataTormedex(ByRef dbOperate As Database, _
                    ByRef datUpdate As DataTable, ByRef datBefore As DataTable)

        ' Same path as SaveTableDataGeneral except for the delegate: UpdateTableS replaces
        ' UpdateTableG. Both table saves therefore share the base class's error handling, and only
        ' the update routine differs.
        Dim exResult As MessageDialogErrorException = Me.ActionSaveTable( _
            dbOperate, AddressOf UpdateTableS, datUpdate, datBefore)

        ' Rethrows the error object returned by ActionSaveTable. If Nothing came back, the save
        ' counts as done and nothing is raised.
        If exResult Is Nothing = False Then
            Throw exResult
        End If
    End Sub

    ''' <summary>
    ''' 不在者投票期間外の投票手段を設定します。
    ''' </summary>
    ''' <param name="dbOperate">変更を行う対象データベースオブジェクト</param>
    ''' <remarks>不在者投票期間外の投票手段設定をデータベースに書き込みます。</remarks>
    Public Sub SaveWayOfSetNoElection(ByRef dbOperate As Database)
        ' Starting at Nothing matters because both checks below treat Nothing as success.
        Dim exResult As MessageDialogErrorException = Nothing

        ' ActionSavePropaty takes a list of SetPropatyCall delegates. Here the list holds only
        ' setWayOfNoElection. Further setters added to fncs would be saved in the same call and
        ' share the same single result.
        Dim fncs As New ArrayList
        fncs.Add(New SetPropatyCall(AddressOf Me.setWayOfNoElection))
        exResult = Me.ActionSavePropaty(dbOperate, fncs)

        ' 成功した場合は、更新作業中の値を確定
        If exResult Is Nothing = True Then
            ' Committing only after success means a failed write leaves slot 0 at its previous
            ' value. Example: slot 0 = A and the user set slot 1 = B. On success both slots hold
            ' B. On failure slot 0 stays A while slot 1 keeps B, so the edit is not lost.
            Me.mWayOfNoElection(0) = _
                Me.mWayOfNoElection(1)
        End If

        ' The list is emptied and released before the throw below, so the same cleanup runs on
        ' both the success and the failure path.
        fncs.Clear()
        fncs = Nothing

        If exResult Is Nothing = False Then
            Throw exResult
        End If
    End Sub

    ''' <summary>
    ''' Returns two SQL statements for one settings row. Index 0 is an UPDATE limited by the
    ''' condition in base, and index 1 is an INSERT of the same columns and values; the text comes
    ''' from GetSqlTextForUpdateG and GetSqlTextForInsertG. Only the working value in slot 1 of
    ''' mPluralWard is written, so the result reflects the edit even before slot 0 is committed.
    ''' </summary>
    Public Function GetToSaveSqlPluralWard() As String()
        ' The ID literal carries its own single quotes while CodeI is a bare number. The string
        ' can therefore be used as the row condition exactly as written, matching the same ID and
        ' CodeI that datas inserts.
        Dim base As String = "[ID]='WKZ00' AND [CodeI]=2"
        Dim cols As String() = {"ID", "CodeI", "DataI"}
        ' datas lines up with cols by position, and each entry is already SQL-ready text. Example:
        ' with mPluralWard(1) = True the array is {"'WKZ00'", "2", "1"}; with False the last entry
        ' becomes "0".
        Dim datas As String() = {"'WKZ00'", "2", IIf(Me.mPluralWard(1), "1", "0")}

        ' Both statements are built from the same cols and datas, so the UPDATE and the INSERT
        ' always describe the same row and the same value.
        Dim sqls As String() = {Me.GetSqlTextForUpdateG(cols, datas, base), Me.GetSqlTextForInsertG(cols, datas)}

        cols = Nothing : datas = Nothing
        Return sqls
    End Function

#End Region

#Region "パブリックイベント"
#End Region

#Region "プライベート関数"
    ''' <summary>
    ''' 「メンテナンス(G)」テーブルの委員長User0項目名を表す文字列を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns>委員長User0項目名を表す文字列を返します。</returns>
    ''' <remarks>言い回しを統一します。</remarks>
    Private ReadOnly Property WKUn0() As String
        Get
            ' The result depends only on mSystemBefore. The single quotes are part of the returned
            ' text, so the value can be placed straight into SQL in the same way as the quoted ID
            ' literal in GetToSaveSqlPluralWard.
            If Me.mSystemBefore = True Then
                Return "'WKU10'"
            Else
                Return "'WKU20'"
            End If
        End Get
    End Property

    ''' <summary>
    ''' 「メンテナンス(G)」テーブルの委員長User0項目名を表す文字列を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns>委員長User0項目名を表す文字列を返します。</returns>
    ''' <remarks>言い回しを統一します。</remarks>
    Private ReadOnly Property WKZn0() As String
        Get
            ' Uses the same selection rule as WKUn0 with a different pair of identifiers. Flipping
            ' mSystemBefore therefore switches both properties at once.
            If Me.mSystemBefore = True Then
                Return "'WKZ10'"
            Else
                Return "'WKZ20'"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads code positions and code lengths from datTormedex into the settings fields. Every failure
    ''' leaves this method as a MessageDialogErrorException.
    ''' </summary>
    Private Sub getPlaceNumber(ByRef datTormedex As DataTable)
        ' The error is collected here and thrown once after the Try block. Both catch branches
        ' thus leave through the same throw.
        Dim exResult As MessageDialogErrorException = Nothing
        Try

            ' Each reader takes the same datTormedex and they run in the order written. The first
            ' failure skips all later readers, and whatever the earlier readers already did stays
            ' in place. Reordering these calls changes which values are read when a failure
            ' occurs.
            Me.getPlacePersonNumber(datTormedex)

            Me.getPlaceAddCode(datTormedex)

            Me.getPlaceRelationCode(datTormedex)

            Me.getPlaceFamilyCode(datTormedex)

            Me.getPlacePollsCode(datTormedex)

            ' From here on, code-length readers are mixed with getPlaceHomeCode. Any new reader
            ' added to the list falls under the same stop-on-first-error rule.
            Me.getCodeLenAccept(datTormedex)

            Me.getCodeLenConstituency(datTormedex)

            Me.getCodeLenCounting(datTormedex)

            Me.getCodeLenCommonPolls(datTormedex)

            Me.getPlaceHomeCode(datTormedex)

            Me.getCodeLenAssociation(datTormedex)

        Catch exThrow As MessageDialogErrorException
            ' A MessageDialogErrorException raised by a reader is passed on unchanged, keeping the
            ' message it was built with.
            exResult = exThrow

        Catch ex As Exception
            ' Any other exception is wrapped in ExceptionDbSelect, keeping its message and
            ' carrying the original as the inner exception. Callers can still reach the underlying
            ' cause.
            exResult = New ExceptionDbSelect(ex.Message, ex)
        End Try

        If exResult Is Nothing = False Then
            Throw exResult
        End If
    End Sub

    ''' <summary>
    ''' Selects TORMEDEX rows for a fixed list of ten c_id values. Ordering by c_id, then c_key,
    ''' then c_skey returns rows grouped by c_id and sorted within each group, so the row order is
    ''' repeatable from run to run.
    ''' </summary>
    Private Function getSelectSqlFromTORMEDEX() As String
        Return "SELECT * FROM TORMEDEX WHERE [c_id]IN('00','17','18','19','20','35','80','94','9B','9C')" & _
            " ORDER BY [c_id] ASC,[c_key] ASC,[c_skey] ASC;"
    End Function

    ''' <summary>
    ''' 指定された世代のプロパティ値を別の世代へ複製します。
    ''' </summary>
    ''' <param name="intCopy">複製元の世代</param>
    ''' <param name="intPaste">複製先の世代</param>
    ''' <remarks>プロパティ値の複製処理を行います。</remarks>
    Private Sub propertyValuesCopy(ByRef intCopy As Integer, ByRef intPaste As Integer)

        ' intCopy and intPaste must each be 0 or 1, the two slots every array here has. Any other
        ' index throws IndexOutOfRangeException on this line before any field is changed. Called
        ' with (1, 0), this commits every listed field the way SaveWayOfSetNoElection commits one;
        ' called with (0, 1), it resets the working slot to the saved values.
        Me.mPrefectureCode(intPaste) = Me.mPrefectureCode(intCopy)
        Me.mPrefectureName(intPaste) = Me.mPrefectureName(intCopy)

        Me.mLocalCode(intPaste) = Me.mLocalCode(intCopy)
        Me.mLocalName(intPaste) = Me.mLocalName(intCopy)

        Me.mChairpersonName(intPaste) = Me.mChairpersonName(intCopy)
        Me.mChiefName(intPaste) = Me.mChiefName(intCopy)
        ' Element assignment copies the value. For the String, Integer, Boolean, Color and Date
        ' fields, the two slots are independent after the copy, and changing one slot later does
        ' not alter the other.
        Me.mPlacePersonNumber(intPaste) = Me.mPlacePersonNumber(intCopy)

        Me.mAcceptTextVote(intPaste) = Me.mAcceptTextVote(intCopy)
        Me.mAcceptTextBook(intPaste) = Me.mAcceptTextBook(intCopy)
        Me.mAcceptTextPage(intPaste) = Me.mAcceptTextPage(intCopy)
        Me.mAcceptTextLine(intPaste) = Me.mAcceptTextLine(intCopy)
        Me.mAcceptTextSex(intPaste) = Me.mAcceptTextSex(intCopy)
        Me.mAcceptTextElect(intPaste) = Me.mAcceptTextElect(intCopy)
        Me.mPaperTextName(intPaste) = Me.mPaperTextName(intCopy)
        Me.mFontName(intPaste) = Me.mFontName(intCopy)

        Me.mPlaceAddCodeTown(intPaste) = Me.mPlaceAddCodeTown(intCopy)
        Me.mPlaceAddCodeNum1(intPaste) = Me.mPlaceAddCodeNum1(intCopy)
        Me.mPlaceAddCodeNum2(intPaste) = Me.mPlaceAddCodeNum2(intCopy)
        Me.mPlaceAddCodeNum3(intPaste) = Me.mPlaceAddCodeNum3(intCopy)

        Me.mPlaceRelationCode(intPaste) = Me.mPlaceRelationCode(intCopy)
        Me.mPlaceFamilyCode(intPaste) = Me.mPlaceFamilyCode(intCopy)
        Me.mPlacePollsCode(intPaste) = Me.mPlacePollsCode(intCopy)

        Me.mCodeLenAccept(intPaste) = Me.mCodeLenAccept(intCopy)
        Me.mCodeLenConstituency(intPaste) = Me.mCodeLenConstituency(intCopy)
        Me.mCodeLenCounting(intPaste) = Me.mCodeLenCounting(intCopy)
        Me.mCodeLenCommonPolls(intPaste) = Me.mCodeLenCommonPolls(intCopy)

        Me.mPlaceHomeCode(intPaste) = Me.mPlaceHomeCode(intCopy)
        Me.mPlaceHomeCode1(intPaste) = Me.mPlaceHomeCode1(intCopy)
        Me.mPlaceHomeCode2(intPaste) = Me.mPlaceHomeCode2(intCopy)
        Me.mCodeLenAssociation(intPaste) = Me.mCodeLenAssociation(intCopy)

        ' From here on many fields use the class's own Kind types. Each line copies only the array
        ' element, never the array itself, so both slots keep their own array.
        Me.mSystemData(intPaste) = Me.mSystemData(intCopy)
        Me.mReplacePenaltyText(intPaste) = Me.mReplacePenaltyText(intCopy)
        Me.mReplacePenalty(intPaste) = Me.mReplacePenalty(intCopy)
        Me.mDefaultVoteCode(intPaste) = Me.mDefaultVoteCode(intCopy)
        Me.mBarcodeUseElectionID(intPaste) = Me.mBarcodeUseElectionID(intCopy)
        Me.mBarcodeCharBefore(intPaste) = Me.mBarcodeCharBefore(intCopy)
        Me.mBarcodeCharAfter(intPaste) = Me.mBarcodeCharAfter(intCopy)
        Me.mForMnthErsn(intPaste) = Me.mForMnthErsn(intCopy)
        Me.mAcceptTicket(intPaste) = Me.mAcceptTicket(intCopy)
        Me.mPrtDateFormat(intPaste) = Me.mPrtDateFormat(intCopy)
        Me.mPrtDateFormatS(intPaste) = Me.mPrtDateFormatS(intCopy)
        Me.mRevision(intPaste) = Me.mRevision(intCopy)
        Me.mRelationSystemCode(intPaste) = Me.mRelationSystemCode(intCopy)
        Me.mRelationHostCode(intPaste) = Me.mRelationHostCode(intCopy)
        Me.mInvalidProcess(intPaste) = Me.mInvalidProcess(intCopy)
        ' mWayOfNoElection is the field SaveWayOfSetNoElection commits by itself. Copying it here
        ' along with everything else has the same effect for this field.
        Me.mWayOfNoElection(intPaste) = Me.mWayOfNoElection(intCopy)
        Me.mAcceptOversea(intPaste) = Me.mAcceptOversea(intCopy)
        Me.mUsePasswordZip(intPaste) = Me.mUsePasswordZip(intCopy)
        Me.mBarcodeCount(intPaste) = Me.mBarcodeCount(intCopy)
        Me.mSearchElectorList(intPaste) = Me.mSearchElectorList(intCopy)
        Me.mRevisionPath(intPaste) = Me.mRevisionPath(intCopy)
        Me.mAutoRestor(intPaste) = Me.mAutoRestor(intCopy)

        Me.mAcceptShowSingle(intPaste) = Me.mAcceptShowSingle(intCopy)
        Me.mPersonalColorM(intPaste) = Me.mPersonalColorM(intCopy)
        Me.mPersonalColorF(intPaste) = Me.mPersonalColorF(intCopy)
        Me.mAcceptDeputyByList(intPaste) = Me.mAcceptDeputyByList(intCopy)
        Me.mFourMonthsByList(intPaste) = Me.mFourMonthsByList(intCopy)
        Me.mAcceptDeputySetCommon(intPaste) = Me.mAcceptDeputySetCommon(intCopy)
        Me.mYukenInExecutionDay(intPaste) = Me.mYukenInExecutionDay(intCopy)

        Me.mAcceptShowOfficialAddress(intPaste) = Me.mAcceptShowOfficialAddress(intCopy)
        Me.mAcceptClear(intPaste) = Me.mAcceptClear(intCopy)
        Me.mAcceptSearchMax(intPaste) = Me.mAcceptSearchMax(intCopy)
        Me.mAcceptKanaText(intPaste) = Me.mAcceptKanaText(intCopy)
        Me.mAcceptNeedDeputy(intPaste) = Me.mAcceptNeedDeputy(intCopy)
        Me.mAcceptNeedWitness(intPaste) = Me.mAcceptNeedWitness(intCopy)

        Me.mAcceptHistoryCount(intPaste) = Me.mAcceptHistoryCount(intCopy)
        Me.mAcceptSoundKind(intPaste) = Me.mAcceptSoundKind(intCopy)
        Me.mAcceptSoundPath(intPaste) = Me.mAcceptSoundPath(intCopy)
        Me.mAcceptLevelDayChange(intPaste) = Me.mAcceptLevelDayChange(intCopy)
        Me.mAcceptLevelDoReject(intPaste) = Me.mAcceptLevelDoReject(intCopy)
        Me.mAcceptAutoPrintTicket(intPaste) = Me.mAcceptAutoPrintTicket(intCopy)
        Me.mAcceptClearAttention(intPaste) = Me.mAcceptClearAttention(intCopy)
        Me.mAcceptShowMessage(intPaste) = Me.mAcceptShowMessage(intCopy)
        Me.mAcceptShowDayAttention(intPaste) = Me.mAcceptShowDayAttention(intCopy)

        Me.mAcceptVotePrintEnabled(intPaste) = Me.mAcceptVotePrintEnabled(intCopy)
        Me.mAcceptWideButtonEnabled(intPaste) = Me.mAcceptWideButtonEnabled(intCopy)
        Me.mAcceptTransMessage(intPaste) = Me.mAcceptTransMessage(intCopy)
        Me.mAcceptTransDate(intPaste) = Me.mAcceptTransDate(intCopy)
        Me.mAcceptUseBackground(intPaste) = Me.mAcceptUseBackground(intCopy)
        Me.mAcceptChangeViewIgnoreLevel(intPaste) = Me.mAcceptChangeViewIgnoreLevel(intCopy)

        Me.mAcceptUseTabFocus(intPaste) = Me.mAcceptUseTabFocus(intCopy)
        Me.mAcceptUseEnterFocus(intPaste) = Me.mAcceptUseEnterFocus(intCopy)
        Me.mAcceptShowPollingPlace(intPaste) = Me.mAcceptShowPollingPlace(intCopy)
        Me.mAcceptShowTownName(intPaste) = Me.mAcceptShowTownName(intCopy)
        Me.mAcceptAfterMsg(intPaste) = Me.mAcceptAfterMsg(intCopy)
        Me.mUseExcelReport(intPaste) = Me.mUseExcelReport(intCopy)
        Me.mXLSPrevToSave(intPaste) = Me.mXLSPrevToSave(intCopy)
        Me.mUseFamilyBarcode(intPaste) = Me.mUseFamilyBarcode(intCopy)
        Me.mUseTerminalRestriction(intPaste) = Me.mUseTerminalRestriction(intCopy)
        Me.mDefaultReturnCode(intPaste) = Me.mDefaultReturnCode(intCopy)
        Me.mWordCommitieOnLabel(intPaste) = Me.mWordCommitieOnLabel(intCopy)

        ' The single sign-on flag and its ID are copied next to each other. After a copy, the
        ' target slot holds both from the same source slot.
        Me.mSingleSignOn(intPaste) = Me.mSingleSignOn(intCopy)
        Me.mSingleSignOnID(intPaste) = Me.mSingleSignOnID(intCopy)

        Me.mAcceptUseConditionKanjisimei(intPaste) = Me.mAcceptUseConditionKanjisimei(intCopy)
        Me.mAcceptUseNameTextFit(intPaste) = Me.mAcceptUseNameTextFit(intCopy)
        Me.mAcceptSearchAddress(intPaste) = Me.mAcceptSearchAddress(intCopy)
        Me.mSearchForOnlyWard(intPaste) = Me.mSearchForOnlyWard(intCopy)
        Me.mUseAbsenceVotingDay(intPaste) = Me.mUseAbsenceVotingDay(intCopy)
        Me.mBA7nRemovalTime(intPaste) = Me.mBA7nRemovalTime(intCopy)

        Me.mAbsenceLapseImmediately(intPaste) = Me.mAbsenceLapseImmediately(intCopy)
        Me.mAcceptMovedNoneMessage(intPaste) = Me.mAcceptMovedNoneMessage(intCopy)
        Me.mAcceptConfirmDeputy(intPaste) = Me.mAcceptConfirmDeputy(intCopy)
        Me.mAcceptUnitAction(intPaste) = Me.mAcceptUnitAction(intCopy)
        Me.mAcceptPrintSendLabel(intPaste) = Me.mAcceptPrintSendLabel(intCopy)
        Me.mAcceptPrintAddressLabel(intPaste) = Me.mAcceptPrintAddressLabel(intCopy)
        Me.mAcceptPrintCertificateHome(intPaste) = Me.mAcceptPrintCertificateHome(intCopy)
        Me.mAcceptPrintSendStay(intPaste) = Me.mAcceptPrintSendStay(intCopy)
        Me.mAcceptPrintSendInstitution(intPaste) = Me.mAcceptPrintSendInstitution(intCopy)
        Me.mAcceptPrintSendPost(intPaste) = Me.mAcceptPrintSendPost(intCopy)

        Me.mDivideDefaultAll(intPaste) = Me.mDivideDefaultAll(intCopy)
        Me.mDivideDefaultDouble(intPaste) = Me.mDivideDefaultDouble(intCopy)
        Me.mDivideDefaultName1(intPaste) = Me.mDivideDefaultName1(intCopy)
        Me.mDivideDefaultName2(intPaste) = Me.mDivideDefaultName2(intCopy)
        Me.mAcceptReasonEnterAction(intPaste) = Me.mAcceptReasonEnterAction(intCopy)
        Me.mAcceptUseCountPrint(intPaste) = Me.mAcceptUseCountPrint(intCopy)
        Me.mPrintOathButtonBefore(intPaste) = Me.mPrintOathButtonBefore(intCopy)
        Me.mPrintOathButtonAbsent(intPaste) = Me.mPrintOathButtonAbsent(intCopy)
        Me.mAcceptBefAgeBefore(intPaste) = Me.mAcceptBefAgeBefore(intCopy)
        Me.mAcceptAftAgeAbsent(intPaste) = Me.mAcceptAftAgeAbsent(intCopy)
        Me.mShowPersonNumberBefore(intPaste) = Me.mShowPersonNumberBefore(intCopy)

        Me.mEnforceInstiTrans(intPaste) = Me.mEnforceInstiTrans(intCopy)

        Me.mDivRequestVersion(intPaste) = Me.mDivRequestVersion(intCopy)
        Me.mLinkOtherDB(intPaste) = Me.mLinkOtherDB(intCopy)
        Me.mAcceptHomeReadBarcode(intPaste) = Me.mAcceptHomeReadBarcode(intCopy)
        Me.mAbridListTitle(intPaste) = Me.mAbridListTitle(intCopy)
        Me.mAcceptPrintEnvelope(intPaste) = Me.mAcceptPrintEnvelope(intCopy)
        Me.mFacilitiesVoteList(intPaste) = Me.mFacilitiesVoteList(intCopy)

        Me.mSendInstitutionBDay(intPaste) = Me.mSendInstitutionBDay(intCopy)

        Me.mPrintCounter(intPaste) = Me.mPrintCounter(intCopy)

        Me.mAutoPrintOathBefore(intPaste) = Me.mAutoPrintOathBefore(intCopy)
        Me.mAutoPrintOathAbsent(intPaste) = Me.mAutoPrintOathAbsent(intCopy)
        Me.mCheckRegisteredDate(intPaste) = Me.mCheckRegisteredDate(intCopy)

        Me.mAcceptStayUseWord(intPaste) = Me.mAcceptStayUseWord(intCopy)
        Me.mAcceptPostUseWord(intPaste) = Me.mAcceptPostUseWord(intCopy)

        Me.mExpandWitness(intPaste) = Me.mExpandWitness(intCopy)
        Me.mEnablePrintJiyuSisetsu(intPaste) = Me.mEnablePrintJiyuSisetsu(intCopy)
        Me.mUseRemoteApp(intPaste) = Me.mUseRemoteApp(intCopy)

        Me.mAcceptStayCustommerBarCD(intPaste) = Me.mAcceptStayCustommerBarCD(intCopy)
        Me.mAcceptHomeCustommerBarCD(intPaste) = Me.mAcceptHomeCustommerBarCD(intCopy)
        Me.mAcceptPostCustommerBarCD(intPaste) = Me.mAcceptPostCustommerBarCD(intCopy)

        Me.mYukenReportVertical(intPaste) = Me.mYukenReportVertical(intCopy)
        Me.mYukenReportBaseTitleL(intPaste) = Me.mYukenReportBaseTitleL(intCopy)
        Me.mYukenReportBaseTitleR(intPaste) = Me.mYukenReportBaseTitleR(intCopy)
        Me.mYukenReportHostCaption(intPaste) = Me.mYukenReportHostCaption(intCopy)

        Me.mAbsenceSailorNotUseDoc(intPaste) = Me.mAbsenceSailorNotUseDoc(intCopy)
        Me.mOfficialSealTypeCount(intPaste) = Me.mOfficialSealTypeCount(intCopy)
        Me.mYukenReportPartForVoted(intPaste) = Me.mYukenReportPartForVoted(intCopy)
        Me.mPrintCountByPoll(intPaste) = Me.mPrintCountByPoll(intCopy)

        Me.mHideSex(intPaste) = Me.mHideSex(intCopy)
        Me.mAcceptVoteReason45Message(intPaste) = Me.mAcceptVoteReason45Message(intCopy)
        Me.mYukenRenkei(intPaste) = Me.mYukenRenkei(intCopy)

        Me.mSumVoterAddBefore(intPaste) = Me.mSumVoterAddBefore(intCopy)
        Me.mSumVoterAddAbsent(intPaste) = Me.mSumVoterAddAbsent(intCopy)

        Me.mAcceptExecuteUseDefault(intPaste) = Me.mAcceptExecuteUseDefault(intCopy)
        Me.mAcceptDateNoCheck(intPaste) = Me.mAcceptDateNoCheck(intCopy)
        Me.mAcceptUseVoteSum(intPaste) = Me.mAcceptUseVoteSum(intCopy)
        Me.mVoteNumRate(intPaste) = Me.mVoteNumRate(intCopy)
        Me.mZipCompress(intPaste) = Me.mZipCompress(intCopy)
        Me.mCustomCode(intPaste) = Me.mCustomCode(intCopy)
        Me.mCustomCodeUse(intPaste) = Me.mCustomCodeUse(intCopy)

        Me.mAcceptFamlyCodeUse(intPaste) = Me.mAcceptFamlyCodeUse(intCopy)
        ' mPluralWard slot 1 is the value GetToSaveSqlPluralWard writes into SQL. A copy from slot
        ' 1 to slot 0 brings the saved slot in line with it.
        Me.mPluralWard(intPaste) = Me.mPluralWard(intCopy)

        Me.mErasedCanVote(intPaste) = Me.mErasedCanVote(intCopy)
        Me.mTransAddVoter(intPaste) = Me.mTransAddVoter(intCopy)
        Me.mCounterUseBefore(intPaste) = Me.mCounterUseBefore(intCopy)
        Me.mCounterUseAbsent(intPaste) = Me.mCounterUseAbsent(intCopy)
        Me.mTransPrefAddVoter(intPaste) = Me.mTransPrefAddVoter(intCopy)

        Me.mAcceptExecuteDay(intPaste) = Me.mAcceptExecuteDay(intCopy)
        Me.mAcceptPlaceExecuteDay(intPaste) = Me.mAcceptPlaceExecuteDay(intCopy)
        Me.mAcceptTextExecuteDay(intPaste) = Me.mAcceptTextExecuteDay(intCopy)
        Me.mLoginPasswordOmit(intPaste) = Me.mLoginPasswordOmit(intCopy)

        Me.mErrorLogDirPath(intPaste) = Me.mErrorLogDirPath(intCopy)

        Me.mAcceptReissueAndVote(intPaste) = Me.mAcceptReissueAndVote(intCopy)
        Me.mAcceptAbsentDifferentAttr(intPaste) = Me.mAcceptAbsentDifferentAttr(intCopy)
        Me.mSystemNameKind(intPaste) = Me.mSystemNameKind(intCopy)
        Me.mActionLogFormat(intPaste) = Me.mActionLogFormat(intCopy)
        Me.mDisregardAfterExecution(intPaste) = Me.mDisregardAfterExecution(intCopy)
        Me.mSubtractCountRetuen(intPaste) = Me.mSubtractCountRetuen(intCopy)

        Me.mUseReportReasonTotal(intPaste) = Me.mUseReportReasonTotal(intCopy)
        Me.mUseAnotherPaperRptVote(intPaste) = Me.mUseAnotherPaperRptVote(intCopy)
        Me.mUseQualifiedRptVote(intPaste) = Me.mUseQualifiedRptVote(intCopy)
        Me.mBeforeShiftAbsence(intPaste) = Me.mBeforeShiftAbsence(intCopy)
        Me.mRateShow(intPaste) = Me.mRateShow(intCopy)
        Me.mReplaceRetuenText(intPaste) = Me.mReplaceRetuenText(intCopy)
        Me.mReplaceRetuen(intPaste) = Me.mReplaceRetuen(intCopy)
        Me.mReactivationCount(intPaste) = Me.mReactivationCount(intCopy)
        Me.mUseReportTempVote(intPaste) = Me.mUseReportTempVote(intCopy)
        Me.mUseReportRevised(intPaste) = Me.mUseReportRevised(intCopy)
        Me.mBarLabelRptName(intPaste) = Me.mBarLabelRptName(intCopy)
        Me.mAtenaLabelRptName(intPaste) = Me.mAtenaLabelRptName(intCopy)
        Me.mKSenseiLabelRptName(intPaste) = Me.mKSenseiLabelRptName(intCopy)

        ' mSystemKind is copied last. A field not named in this method keeps its own per-slot
        ' values after a copy, so a new two-slot field needs its own line here to take part in
        ' commits and resets.
        Me.mSystemKind(intPaste) = Me.mSystemKind(intCopy)

    End Sub
    ''' <summary>
    ''' SystemSetting系の全てのプロパティ値を初期化します。
    ''' </summary>
    ''' <remarks>プロパティ値の初期化処理を行います。</remarks>
    Private Sub propertyValuesInitialize()

        ' In VB, New String(1) {} sets the upper bound to 1, which gives two elements: slots 0 and
        ' 1. Every call replaces the array, so values previously held in either slot are
        ' discarded.
        Me.mPrefectureCode = New String(1) {}
        Me.mPrefectureName = New String(1) {}

        Me.mLocalCode = New String(1) {}
        Me.mLocalName = New String(1) {}

        Me.mChairpersonName = New String(1) {}
        Me.mChiefName = New String(1) {}
        ' New Integer arrays start at 0 and Boolean arrays at False. String elements start as
        ' Nothing, not as an empty string, so code reading them before they are loaded receives
        ' Nothing.
        Me.mPlacePersonNumber = New Integer(1) {}

        Me.mAcceptTextVote = New String(1) {}
        Me.mAcceptTextBook = New String(1) {}
        Me.mAcceptTextPage = New String(1) {}
        Me.mAcceptTextLine = New String(1) {}
        Me.mAcceptTextSex = New String(1) {}
        Me.mAcceptTextElect = New String(1) {}
        Me.mPaperTextName = New String(1) {}
        Me.mFontName = New String(1) {}

        Me.mPlaceAddCodeTown = New Integer(1) {}
        Me.mPlaceAddCodeNum1 = New Integer(1) {}
        Me.mPlaceAddCodeNum2 = New Integer(1) {}
        Me.mPlaceAddCodeNum3 = New Integer(1) {}

        Me.mPlaceRelationCode = New Integer(1) {}
        Me.mPlaceFamilyCode = New Integer(1) {}
        Me.mPlacePollsCode = New Integer(1) {}

        Me.mCodeLenAccept = New Integer(1) {}
        Me.mCodeLenConstituency = New Integer(1) {}
        Me.mCodeLenCounting = New Integer(1) {}
        Me.mCodeLenCommonPolls = New Integer(1) {}

        Me.mPlaceHomeCode = New Integer(1) {}
        Me.mPlaceHomeCode1 = New Integer(1) {}
        Me.mPlaceHomeCode2 = New Integer(1) {}
        Me.mCodeLenAssociation = New Integer(1) {}

        ' Arrays of the Kind types start with every element at the type's default value, which for
        ' an enum is its zero value whether or not that value is a named member.
        Me.mSystemData = New SystemDataKind(1) {}
        Me.mReplacePenaltyText = New String(1) {}
        Me.mReplacePenalty = New Boolean(1) {}
        Me.mDefaultVoteCode = New String(1) {}
        Me.mBarcodeUseElectionID = New UseIDKind(1) {}
        Me.mBarcodeCharBefore = New String(1) {}
        Me.mBarcodeCharAfter = New String(1) {}
        Me.mForMnthErsn = New Boolean(1) {}
        Me.mAcceptTicket = New Boolean(1) {}
        Me.mPrtDateFormat = New String(1) {}
        Me.mPrtDateFormatS = New String(1) {}
        Me.mRevision = New Boolean(1) {}
        Me.mRelationSystemCode = New Integer(1) {}
        Me.mRelationHostCode = New Integer(1) {}
        Me.mInvalidProcess = New Boolean(1) {}
        Me.mWayOfNoElection = New WayOfNoElectionKind(1) {}
        Me.mAcceptOversea = New AcceptOverseaKind(1) {}
        Me.mUsePasswordZip = New UsePasswordZipKind(1) {}
        Me.mBarcodeCount = New Boolean(1) {}
        Me.mSearchElectorList = New Boolean(1) {}
        Me.mRevisionPath = New String(1) {}
        Me.mAutoRestor = New Boolean(1) {}

        Me.mAcceptShowSingle = New Boolean(1) {}
        ' Color is a structure, so these elements start as Color.Empty rather than as any visible
        ' colour.
        Me.mPersonalColorM = New Color(1) {}
        Me.mPersonalColorF = New Color(1) {}
        Me.mAcceptDeputyByList = New Boolean(1) {}
        Me.mFourMonthsByList = New Boolean(1) {}
        Me.mAcceptDeputySetCommon = New Boolean(1) {}

        Me.mAcceptShowOfficialAddress = New Boolean(1) {}
        Me.mAcceptClear = New AcceptClearKind(1) {}
        Me.mAcceptSearchMax = New Integer(1) {}
        Me.mAcceptKanaText = New AcceptKanaTextKind(1) {}
        Me.mAcceptNeedDeputy = New Boolean(1) {}
        Me.mAcceptNeedWitness = New Boolean(1) {}
        Me.mAcceptHistoryCount = New Integer(1) {}
        Me.mAcceptSoundKind = New SoundKind(1) {}
        Me.mAcceptSoundPath = New String(1) {}

        Me.mSingleSignOn = New Boolean(1) {}
        Me.mSingleSignOnID = New String(1) {}

        Me.mAcceptLevelDayChange = New Integer(1) {}
        Me.mAcceptLevelDoReject = New Integer(1) {}
        Me.mAcceptAutoPrintTicket = New Boolean(1) {}
        Me.mAcceptClearAttention = New Boolean(1) {}
        Me.mAcceptShowMessage = New Boolean(1) {}
        Me.mAcceptShowDayAttention = New Boolean(1) {}

        Me.mAcceptVotePrintEnabled = New Integer(1) {}
        Me.mAcceptWideButtonEnabled = New Boolean(1) {}
        Me.mAcceptTransMessage = New Boolean(1) {}
        ' Date elements start at Date.MinValue until a real value is loaded into the slot.
        Me.mAcceptTransDate = New Date(1) {}
        Me.mAcceptUseBackground = New Boolean(1) {}
        Me.mAcceptChangeViewIgnoreLevel = New Boolean(1) {}
        Me.mAcceptUseTabFocus = New Boolean(1) {}
        Me.mAcceptUseEnterFocus = New Boolean(1) {}
        Me.mAcceptShowPollingPlace = New Boolean(1) {}
        Me.mAcceptShowTownName = New Boolean(1) {}
        Me.mAcceptAfterMsg = New Boolean(1) {}
        Me.mUseExcelReport = New Boolean(1) {}
        Me.mXLSPrevToSave = New Boolean(1) {}
        Me.mUseFamilyBarcode = New Boolean(1) {}

        Me.mUseTerminalRestriction = New Boolean(1) {}
        Me.mDefaultReturnCode = New String(1) {}
        Me.mAcceptUseConditionKanjisimei = New Boolean(1) {}
        Me.mAcceptUseNameTextFit = New Boolean(1) {}
        Me.mAcceptSearchAddress = New Boolean(1) {}
        Me.mWordCommitieOnLabel = New Boolean(1) {}
        Me.mSearchForOnlyWard = New Boolean(1) {}
        Me.mUseAbsenceVotingDay = New Boolean(1) {}
        Me.mBA7nRemovalTime = New Integer(1) {}

        Me.mAbsenceLapseImmediately = New Boolean(1) {}
        Me.mAcceptMovedNoneMessage = New Boolean(1) {}
        Me.mAcceptConfirmDeputy = New Boolean(1) {}
        Me.mAcceptUnitAction = New Boolean(1) {}
        Me.mAcceptPrintSendLabel = New Boolean(1) {}
        Me.mAcceptPrintAddressLabel = New Boolean(1) {}
        Me.mAcceptPrintCertificateHome = New Boolean(1) {}
        Me.mAcceptPrintSendStay = New Boolean(1) {}
        Me.mAcceptPrintSendInstitution = New Boolean(1) {}
        Me.mAcceptPrintSendPost = New Boolean(1) {}

        Me.mDivideDefaultAll = New Boolean(1) {}
        Me.mDivideDefaultDouble = New Boolean(1) {}
        Me.mDivideDefaultName1 = New String(1) {}
        Me.mDivideDefaultName2 = New String(1) {}

        Me.mAcceptReasonEnterAction = New Boolean(1) {}
        Me.mAcceptUseCountPrint = New Boolean(1) {}
        Me.mPrintOathButtonBefore = New Boolean(1) {}
        Me.mPrintOathButtonAbsent = New Boolean(1) {}
        Me.mAcceptBefAgeBefore = New Boolean(1) {}
        Me.mAcceptAftAgeAbsent = New Boolean(1) {}
        Me.mShowPersonNumberBefore = New Boolean(1) {}

        Me.mEnforceInstiTrans = New Boolean(1) {}

        Me.mDivRequestVersion = New String(1) {}
        Me.mLinkOtherDB = New LinkOtherDBKind(1) {}
        Me.mAcceptHomeReadBarcode = New Boolean(1) {}
        Me.mAbridListTitle = New Boolean(1) {}
        Me.mAcceptPrintEnvelope = New Boolean(1) {}
        Me.mFacilitiesVoteList = New Boolean(1) {}

        Me.mSendInstitutionBDay = New Boolean(1) {}

        Me.mPrintCounter = New Boolean(1) {}

        Me.mAutoPrintOathBefore = New Boolean(1) {}
        Me.mAutoPrintOathAbsent = New Boolean(1) {}
        Me.mCheckRegisteredDate = New Boolean(1) {}

        Me.mUseRemoteApp = New Boolean(1) {}
        Me.mSumVoterAddBefore = New Boolean(1) {}
        Me.mSumVoterAddAbsent = New Boolean(1) {}
        Me.mAcceptExecuteUseDefault = New Boolean(1) {}
        Me.mAcceptDateNoCheck = New Boolean(1) {}
        Me.mAcceptUseVoteSum = New Boolean(1) {}
        Me.mVoteNumRate = New VoteViewKind(1) {}
        Me.mZipCompress = New Boolean(1) {}
        Me.mCustomCode = New String(1) {}
        Me.mCustomCodeUse = New Boolean(1) {}
        Me.mAcceptFamlyCodeUse = New Boolean(1) {}
        ' Both slots of mPluralWard begin as False. Until a value is loaded,
        ' GetToSaveSqlPluralWard therefore writes "0".
        Me.mPluralWard = New Boolean(1) {}
        Me.mErasedCanVote = New Boolean(1) {}
        Me.mTransAddVoter = New Boolean(1) {}
        Me.mCounterUseBefore = New Boolean(1) {}
        Me.mCounterUseAbsent = New Boolean(1) {}
        Me.mTransPrefAddVoter = New TransPrefAddVoterKind(1) {}

        Me.mAcceptExecuteDay = New AcceptExecuteDayKind(1) {}
        Me.mAcceptPlaceExecuteDay = New Integer(1) {}
        Me.mAcceptTextExecuteDay = New String(1) {}
        Me.mLoginPasswordOmit = New Boolean(1) {}
        Me.mErrorLogDirPath = New String(1) {}
        Me.mAcceptReissueAndVote = New Boolean(1) {}
        Me.mAcceptAbsentDifferentAttr = New Boolean(1) {}
        Me.mSystemNameKind = New SystemNameKindKind(1) {}
        Me.mActionLogFormat = New Integer(1) {}
        Me.mDisregardAfterExecution = New Boolean(1) {}
        Me.mSubtractCountRetuen = New Integer(1) {}

        Me.mUseReportReasonTotal = New Boolean(1) {}
        Me.mUseAnotherPaperRptVote = New Integer(1) {}
        Me.mUseQualifiedRptVote = New Boolean(1) {}
        Me.mBeforeShiftAbsence = New Boolean(1) {}
        Me.mRateShow = New RateShowKind(1) {}
        Me.mReplaceRetuenText = New String(1) {}
        Me.mReplaceRetuen = New Boolean(1) {}
        Me.mReactivationCount = New Integer(1) {}
        Me.mUseReportTempVote = New Boolean(1) {}
        Me.mUseReportRevised = New Boolean(1) {}
        Me.mBarLabelRptName = New String(1) {}
        Me.mAtenaLabelRptName = New String(1) {}
        Me.mKSenseiLabelRptName = New String(1) {}

        ' Only the fields named in this method are re-created. Any other field keeps its current
        ' array and values when this runs.
        Me.mSystemKind = New SystemKindKind(1) {}
    End Sub
#End Region

#Region "プライベートイベント"
#End Region

End Class
