' Loads the SystemSetting values from the database in two queries and writes them back by passing
' lists of setter delegates to ActionSavePropaty. Each setting is a two-element array. The getters
' write element 1, which is what the check on mPrefectureName(1) and mLocalName(1) relies on.
' propertyValuesCopy(1, 0) runs only after a load or save succeeds. GetSetting reads the 汎用マスタ
' rows only when the first query yields both a prefecture name and a local name, and
' RetryGetSettingPlaceNumber repeats just the place-number part of the first query. On failure,
' loads restore element 1 with propertyValuesCopy(0, 1) and saves skip the commit; both then
' rethrow a MessageDialogErrorException.
Option Strict On
Option Explicit On

Partial Public Class SystemSetting
    Inherits SettingBasis

#Region "システム設定情報の取得"
    ''' <summary>
    ''' データベースから設定情報を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetSetting(ByRef dbOperate As Database)
        ' Both precondition checks run before any copy between elements, so a missing or unopened
        ' Database throws ExceptionCommon and leaves every setting as it was.
        If dbOperate Is Nothing Then
            Throw New ExceptionCommon("データベース接続用クラスが準備されていません。")
        End If

        If Not (dbOperate.IsCreated) Then
            Throw New ExceptionCommon("データベース接続が行われていません。")
        End If

        ' initialzed decides whether the second query runs and becomes mInitialzed at the end. err
        ' holds a failure from either Try so that the table is disposed before anything is thrown.
        Dim initialzed As Boolean = False
        Dim err As MessageDialogErrorException = Nothing
        ' Overwrites the working element 1 with element 0, as the later restore comment describes.
        ' The load therefore starts from the committed values, and any field no getter writes
        ' keeps its committed value.
        propertyValuesCopy(0, 1)


        Dim query As String = getSelectSqlFromTORMEDEX() '接続先を取得するSQL文字列の生成

        '接続先固有DBから情報を取得する
        Dim wkds As DataTable = Nothing
        Try
            ' Every getter in this Try reads this one table from the connection-specific query. A
            ' throw from any of them skips the rest of the block.
            wkds = dbOperate.GetDataTable(query)
            getPrefecture(wkds)
            getLocal(wkds)
            '２文字纏めて、接続先テーブルが存在するかを判断する
            initialzed = ((mPrefectureName(1).Length > 0) And (mLocalName(1).Length > 0))
            If (initialzed) Then
                ' These getters run only once the connection row is known to hold both names.
                getChairpersonName(wkds)
                getChiefName(wkds)
                getAcceptTextVote(wkds)
                getAcceptTextBook(wkds)
                getAcceptTextPage(wkds)
                getAcceptTextLine(wkds)
                getAcceptTextSex(wkds)
                getAcceptTextElect(wkds)
                getPaperTextName(wkds)
                getFontName(wkds)
                getPlaceNumber(wkds)
            End If

        Catch ex_sql As MessageDialogErrorException
            ' A MessageDialogErrorException is kept unchanged so its own message reaches the
            ' caller.
            err = ex_sql
        Catch ex As Exception
            Dim msg As String = ex.Message
            ' Any other exception is wrapped with the original as its inner exception. err is
            ' typed MessageDialogErrorException under Option Strict, so ExceptionDbSelect must
            ' derive from it, and callers need to catch only that one type.
            err = New ExceptionDbSelect(msg, ex)
        End Try

        ' The table is disposed whether the query succeeded or failed. This step comes before the
        ' throw below, which is why the error is stored in err instead of being thrown from the
        ' Catch.
        If Not (wkds Is Nothing) Then
            wkds.Dispose()
            wkds = Nothing
        End If

        ' Restoring element 1 before throwing means a half-finished load leaves no partial values
        ' behind. mInitialzed also keeps its previous value, because the throw comes before it is
        ' assigned.
        If Not (err Is Nothing) Then
            'エラーになる前に設定されていた値に戻す
            propertyValuesCopy(0, 1)
            Throw err 'エラーとした場合は、ここで処理を止める
        End If

        ' Missing connection names are not an error. Working values are restored and mInitialzed
        ' becomes False. The 汎用マスタ query, the commit and the terminal sync are all skipped.
        If (initialzed = False) Then
            '初期化されなかった
            propertyValuesCopy(0, 1)
            Me.mInitialzed = initialzed
            Exit Sub
        End If

        '初期化できた場合、汎用マスタを読み込む
        query = "SELECT * FROM 汎用マスタ WHERE [ID]IN('WKU00','WKZ00'," _
                & WKUn0 & "," & WKZn0 & ",'PLY00')" _
                & " ORDER BY [ID] ASC,[CodeI] ASC,[CodeS] ASC;"
        ' The query above splices WKUn0 and WKZn0 in without adding quotes, so each must already
        ' be a quoted SQL literal. Sorting by ID, CodeI and CodeS gives the getters the rows in a
        ' fixed order. Clearing wkds first means the disposal below only sees the table from this
        ' query.
        wkds = Nothing
        Try
            ' Every getter in this block reads the same 汎用マスタ table. If one throws, the later
            ' getters are skipped, and the restore below undoes what the earlier ones wrote to
            ' element 1.
            wkds = dbOperate.GetDataTable(query)

            getBarLabelRptName(wkds)
            getAtenaLabelRptName(wkds)
            getKSenseiLabelRptName(wkds)
            'システムデーター
            getSystemData(wkds)
            '過料及び過怠金名称の置換
            getReplacePenalty(wkds)
            'デフォルト投票区
            getDefaultVoteCode(wkds)
            getBarcodeUseElectionID(wkds)
            'バーコードの左側に挿入する文字
            getBarcodeCharBefore(wkds)
            'バーコードの右側に挿入する文字
            getBarcodeCharAfter(wkds)
            getForMnthErsn(wkds)
            '受付時の整理券表示
            getAcceptTicket(wkds)
            getPrtDateFormat(wkds)
            getPrtDateFormatS(wkds)
            getRevision(wkds)
            '続柄区分表示を行う
            getRelationCode(wkds)
            '無効処理の利用
            getInvalidProcess(wkds)
            '国外転出した場合の扱い方
            getWayOfNoElection(wkds)
            '在外被選挙権事由で選挙人名簿から外れた有資格者に投票権を与えるかを設定
            getAcceptOversea(wkds)
            getUsePasswordZip(wkds)
            getBarcodeCount(wkds)
            getAcceptExecuteDay(wkds)
            ''選挙人の検索において選挙人リストを使って良いかを設定するフラグ
            getSearchElectorList(wkds)
            getRevisionPath(wkds)
            getAutoRestor(wkds)
            getAcceptShowSingle(wkds)
            getPersonalColorM(wkds)
            getPersonalColorF(wkds)
            getAcceptDeputyByList(wkds)
            getFourMonthsByList(wkds)
            getAcceptDeputySetCommon(wkds)
            getYukenInExecutionDay(wkds)
            getAcceptShowOfficialAddress(wkds)
            '受付完了後にウィンドウ中の選挙人情報をクリア
            getAcceptClear(wkds)
            '受付業務の検索ボタンで表示される選挙人の数を制限する
            getAcceptSearchMax(wkds)
            getAcceptKanaText(wkds)
            getAcceptNeedDeputy(wkds)
            getAcceptHistoryCount(wkds)
            getAcceptSound(wkds)
            getSingleSignOn(wkds)
            '受付時に選択する選挙が変わった時の処理
            getAcceptLevelDayChange(wkds)
            getAcceptLevelDoReject(wkds)
            getAcceptNeedWitness(wkds)
            '受付時の整理券自動表示
            getAcceptAutoPrintTicket(wkds)
            getAcceptClearAttention(wkds)
            getAcceptShowMessage(wkds)
            getAcceptVotePrintEnabled(wkds)
            getAcceptWideButtonEnabled(wkds)
            getAcceptTransMessage(wkds)
            getAcceptUseBackground(wkds)
            getAcceptChangeViewIgnoreLevel(wkds)
            getAcceptUseKeyFocus(wkds)
            getAcceptShowPollingPlace(wkds)
            getAcceptShowTownName(wkds)
            getAcceptAfterMsg(wkds)
            getUseExcelReport(wkds)
            getXLSPrevToSave(wkds)
            getUseFamilyBarcode(wkds)
            getUseTerminalRestriction(wkds)
            getDefaultReturnCode(wkds)
            getAcceptUseConditionKanjisimei(wkds)
            getAcceptUseNameTextFit(wkds)
            getAcceptSearchAddress(wkds)
            getWordComittieOnLabel(wkds)
            getSearchForOnlyWard(wkds)
            getUseAbsenceVotingDay(wkds)
            getBA7nRemovalTime(wkds)
            getAbsenceLapseImmediately(wkds)
            getAcceptMovedNoneMessage(wkds)
            getAcceptConfirmDeputy(wkds)
            '投票率を計算する際の人数設定
            getVoteNumRate(wkds)
            ' This value is read for every system state here, but SaveSettingAccept writes
            ' setAcceptUnitAction only when mSystemBefore is True. The same holds for most of the
            ' print and oath settings that follow.
            getAcceptUnitAction(wkds)
            getAcceptPrintLabel(wkds)
            getAcceptPrintCertificateHome(wkds)
            '事由入力の場で作業の選択を可能にする
            getAcceptReasonEnterAction(wkds)
            getAcceptUseCountPrint(wkds)
            getPrintOathButtonBefore(wkds)
            getPrintOathButtonAbsent(wkds)
            getDivideDefault(wkds)
            getDivideDefaultName1(wkds)
            getDivideDefaultName2(wkds)
            getAcceptBefAgeBefore(wkds)
            getAcceptAftAgeAbsent(wkds)
            getAcceptPrintSendStay(wkds)
            getAcceptPrintSendInstitution(wkds)
            getAcceptPrintSendPost(wkds)
            getShowPersonNumberBefore(wkds)
            '施設についての情報をそのまま運用して良いか
            getEnforceInstiTrans(wkds)
            getDivRequestVersion(wkds)
            'ネットワーク越しに他DBと連携するか
            getLinkOtherDB(wkds)
            'バーコード読取を行うかどうか
            getAcceptHomeReadBarcode(wkds)
            '選挙人リストのタイトルを略すかの判断
            getAbridListTitle(wkds)
            '封筒印刷機能の利用
            getAcceptPrintEnvelope(wkds)
            '投票者一覧の選挙人区分を選択する
            getFacilitiesVoteList(wkds)
            getSendInstitutionBDay(wkds)
            getPrintCounter(wkds)
            getAutoPrintOathBefore(wkds)
            getAutoPrintOathAbsent(wkds)
            getCheckRegisteredDate(wkds)
            getAcceptStayUseWord(wkds)
            getAcceptPostUseWord(wkds)
            getExpandWitness(wkds)
            getEnablePrintJiyuSisetsu(wkds)
            getUseRemoteApp(wkds)
            getAcceptStayCustommerBarCode(wkds)
            getAcceptHomeCustommerBarCode(wkds)
            getAcceptPostCustommerBarCode(wkds)
            '有権者名簿抄本を縦書きにする
            getYukenReportVertical(wkds)
            getYukenReportBaseTitleL(wkds)
            getYukenReportBaseTitleR(wkds)
            getYukenReportHostCaption(wkds)
            getAbsenceSailorNotUseDoc(wkds)
            '有権者名簿に公印を押印する
            getUseOfficialSeal(wkds)
            getYukenReportPartForVoted(wkds)
            getPrintCountByPoll(wkds)
            getHideSex(wkds)
            getAcceptVoteReason45Message(wkds)
            getYukenRekei(wkds)
            '　合算時の選挙人情報反映
            getSumVoterAdd(wkds)
            ' Like getSumVoterAdd above, these are loaded whatever mSystemBefore is, although
            ' SaveSettingAccept writes them only when mSystemBefore is False.
            getAcceptExecuteUseDefault(wkds)
            getAcceptDateNoCheck(wkds)
            getAcceptUseVoteSum(wkds)
            '帳票に使用するZIPの圧縮率
            getZipCompress(wkds)
            getCustomCode(wkds)
            getAcceptFamlyCodeUse(wkds)
            getPluralWard(wkds)
            getErasedCanVote(wkds)
            getTransAddVoter(wkds)
            getCounterUse(wkds)
            getTransPrefAddVoter(wkds)
            getLoginPasswordOmit(wkds)
            getErrorLogDirPath(wkds)
            getAcceptReissueAndVote(wkds)
            getAcceptAbsentDifferentAttr(wkds)
            ' After the commit below, this value is pushed to AppGlobal.Terminal and
            ' TerminalSetting.
            getSystemNameKind(wkds)
            getActionLogFormat(wkds)
            getDisregardAfterExecution(wkds)
            getSubtractCountRetuen(wkds)
            getUseReportReasonTotal(wkds)
            getUseAnotherPaperRptVote(wkds)
            getUseQualifiedRptVote(wkds)
            getBeforeShiftAbsence(wkds)
            getRateShow(wkds)
            getReplaceRetuen(wkds)
            getReactivationCount(wkds)
            getUseReportTempVote(wkds)
            getUseReportRevised(wkds)

            '追加された設定項目を取得
            LoadPropertyRowsFromGeneral(wkds)

        Catch ex_sql As MessageDialogErrorException
            ' The second query keeps the same error handling as the first, so callers see one
            ' exception type from either query.
            err = ex_sql
        Catch ex As Exception
            Dim msg As String = ex.Message
            ' The original exception stays available as the inner exception of the
            ' ExceptionDbSelect.
            err = New ExceptionDbSelect(msg, ex)
        End Try

        ' This table is disposed before any throw, just as the first table was.
        If Not (wkds Is Nothing) Then
            wkds.Dispose()
            wkds = Nothing
        End If

        ' The restore covers the fields read by the first query as well, so a failure here also
        ' discards the prefecture and local names just read.
        If Not (err Is Nothing) Then
            'エラーになる前に設定されていた値に戻す
            propertyValuesCopy(0, 1)
            Throw err 'エラーとした場合は、ここで処理を止める
        End If

        ' mInitialzed becomes True only when both queries and every getter have succeeded.
        Me.mInitialzed = initialzed

        ' Until this point element 0 still held the previous values. Any failure above therefore
        ' leaves callers reading the old settings.
        propertyValuesCopy(1, 0)

        ' Terminal is skipped when it is Nothing, while TerminalSetting.SystemNameKindConfig is
        ' written every time. Only the name kind is synced here, whereas SaveSetting also writes
        ' SystemKindConfig.
        If (AppGlobal.Terminal IsNot Nothing) Then
            AppGlobal.Terminal.SystemNameKind = Me.SystemNameKind
        End If
        TerminalSetting.SystemNameKindConfig = Me.SystemNameKind
    End Sub

    ''' <summary>
    ''' 取得した内容を反映する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshSetting()
        ' Commits the working values without touching the database. RefreshPropertyRows is then
        ' called for the added property rows that LoadPropertyRowsFromGeneral reads.
        propertyValuesCopy(1, 0)
        RefreshPropertyRows()
    End Sub

    ''' <summary>
    ''' 保存前の内容に戻す
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetSaveSetting()
        'エラーになる前に設定されていた値に戻す
        propertyValuesCopy(0, 1)
        ' This is the counterpart of RefreshSetting: the working values are replaced from element
        ' 0, and RevertPropertyRows is called for the added property rows.
        RevertPropertyRows()
    End Sub

    ''' <summary>
    ''' データベースから投票区情報を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RetryGetSettingPlaceNumber(ByRef dbOperate As Database)
        ' Returns silently until a GetSetting call has set mInitialzed. This check comes before
        ' the database checks, so a Nothing dbOperate is not reported in that case.
        If Not (Me.mInitialzed) Then
            Exit Sub
        End If
        If dbOperate Is Nothing Then
            Throw New ExceptionCommon("データベース接続用クラスが準備されていません。")
        End If

        If Not (dbOperate.IsCreated) Then
            Throw New ExceptionCommon("データベース接続が行われていません。")
        End If

        Dim err As MessageDialogErrorException = Nothing

        ' Resetting element 1 from element 0 first means the commit at the end changes only what
        ' getPlaceNumber writes. For example, an unsaved edit to another field in element 1 is
        ' discarded here rather than committed.
        propertyValuesCopy(0, 1)

        Dim query As String = getSelectSqlFromTORMEDEX() '接続先を取得するSQL文字列の生成

        '接続先固有DBから情報を取得する
        Dim wkds As DataTable = Nothing
        Try
            wkds = dbOperate.GetDataTable(query)
            ' Only getPlaceNumber runs, on the same query GetSetting uses, and the prefecture and
            ' local check is not repeated.
            getPlaceNumber(wkds)
        Catch ex_sql As MessageDialogErrorException
            err = ex_sql
        Catch ex As Exception
            Dim msg As String = ex.Message
            err = New ExceptionDbSelect(msg, ex)
        End Try

        If Not (wkds Is Nothing) Then
            wkds.Dispose()
            wkds = Nothing
        End If

        If Not (err Is Nothing) Then
            'エラーになる前に設定されていた値に戻す
            propertyValuesCopy(0, 1)
            Throw err 'エラーとした場合は、ここで処理を止める
        End If

        ' Commits the refreshed place number along with the unchanged committed values.
        propertyValuesCopy(1, 0)
    End Sub
#End Region


    ''' <summary>
    ''' Saves only the system data setting through a one-delegate list. On success only
    ''' mSystemData(0) is committed, so other working values in element 1 stay uncommitted.
    ''' </summary>
    Public Sub SaveSystemData(ByRef dbOperate As Database)

        Dim setPropaty As ArrayList = New ArrayList
        setPropaty.Add(New SetPropatyCall(AddressOf setSystemData))
        ' ActionSavePropaty returns the failure instead of throwing, which lets the list be
        ' cleared before the error is rethrown.
        Dim err As MessageDialogErrorException = ActionSavePropaty(dbOperate, setPropaty)
        If (err Is Nothing) Then
            ' Copying this one field directly, instead of calling propertyValuesCopy(1, 0), avoids
            ' committing every other pending field.
            Me.mSystemData(0) = Me.mSystemData(1)
        End If

        setPropaty.Clear()
        setPropaty = Nothing

        If (Not (err Is Nothing)) Then
            Throw err 'エラーとした場合は、ここで処理を止める
        End If
    End Sub


#Region "汎用マスタへの設定保存"
    ''' <summary>
    ''' データベースの汎用マスタに設定項目を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveDivideDefault(ByRef dbOperate As Database)
        ' Saves the default division setting and its two names as a group of three setter
        ' delegates.
        Dim setPropaty As ArrayList = New ArrayList

        setPropaty.Add(New SetPropatyCall(AddressOf setDivideDefault))
        setPropaty.Add(New SetPropatyCall(AddressOf setDivideDefaultName1))
        setPropaty.Add(New SetPropatyCall(AddressOf setDivideDefaultName2))


        Dim err As MessageDialogErrorException = ActionSavePropaty(dbOperate, setPropaty)
        ' On failure the method leaves here, before the list is cleared and before anything is
        ' committed.
        If (Not (err Is Nothing)) Then
            Throw err 'エラーとした場合は、ここで処理を止める
        End If

        setPropaty.Clear()
        setPropaty = Nothing

        If (err Is Nothing) Then
            ' Four fields are committed for the three setters: mDivideDefaultAll and
            ' mDivideDefaultDouble along with the two names.
            Me.mDivideDefaultAll(0) = Me.mDivideDefaultAll(1)
            Me.mDivideDefaultDouble(0) = Me.mDivideDefaultDouble(1)
            Me.mDivideDefaultName1(0) = Me.mDivideDefaultName1(1)
            Me.mDivideDefaultName2(0) = Me.mDivideDefaultName2(1)
        End If


        If (Not (err Is Nothing)) Then
            Throw err 'エラーとした場合は、ここで処理を止める
        End If
    End Sub

    ''' <summary>
    ''' データベースの汎用マスタに設定項目を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SavePluralWard(ByRef dbOperate As Database)
        ' Saves only the plural ward setting. On success only mPluralWard is committed.
        Dim err As MessageDialogErrorException = Nothing
        Dim setPropaty As ArrayList = New ArrayList
        setPropaty.Add(New SetPropatyCall(AddressOf setPluralWard))
        err = ActionSavePropaty(dbOperate, setPropaty)
        If (err Is Nothing) Then
            Me.mPluralWard(0) = Me.mPluralWard(1)
        End If

        setPropaty.Clear()
        setPropaty = Nothing

        If (Not (err Is Nothing)) Then
            Throw err 'エラーとした場合は、ここで処理を止める
        End If
    End Sub


    ''' <summary>
    ''' データベースの汎用マスタに設定項目を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveSetting(ByRef dbOperate As Database)
        ' The delegate list depends on the user's IsMaster and IsAdministrator flags and on
        ' mSystemBefore. For example, an administrator who is not a master, on a system where
        ' mSystemBefore is False, gets the common setters, the admin block, setSumVoterAdd and
        ' setZipCompress, and the setRateShow block.
        Dim err As MessageDialogErrorException = Nothing
        Dim setPropaty As ArrayList = New ArrayList
        ' Masters alone save the prefecture, local and other connection-level names and codes,
        ' including the code-length settings.
        If (AppGlobal.User.IsMaster) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setPrefecture))
            setPropaty.Add(New SetPropatyCall(AddressOf setLocal))
            setPropaty.Add(New SetPropatyCall(AddressOf setChairpersonName))
            setPropaty.Add(New SetPropatyCall(AddressOf setChiefName))
            setPropaty.Add(New SetPropatyCall(AddressOf setPlacePersonNumber))
            setPropaty.Add(New SetPropatyCall(AddressOf setPaperTextName)) '諸元
            setPropaty.Add(New SetPropatyCall(AddressOf setFontName))   '諸元
            setPropaty.Add(New SetPropatyCall(AddressOf setPlaceAddCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setPlaceRelationCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setPlaceFamilyCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setPlacePollsCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setCodeLenAccept))
            setPropaty.Add(New SetPropatyCall(AddressOf setCodeLenConstituency))
            setPropaty.Add(New SetPropatyCall(AddressOf setCodeLenCounting))
            setPropaty.Add(New SetPropatyCall(AddressOf setCodeLenCommonPolls))
            setPropaty.Add(New SetPropatyCall(AddressOf setPlaceHomeCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setCodeLenAssociation))
        End If

        ' The setters from here down to the administrator check are added for every user.
        setPropaty.Add(New SetPropatyCall(AddressOf setSystemData))
        setPropaty.Add(New SetPropatyCall(AddressOf setReplacePenalty))
        setPropaty.Add(New SetPropatyCall(AddressOf setDefaultVoteCode))
        setPropaty.Add(New SetPropatyCall(AddressOf setBarcodeUseElectionID))
        setPropaty.Add(New SetPropatyCall(AddressOf setBarcodeCharBefore))
        setPropaty.Add(New SetPropatyCall(AddressOf setBarcodeCharAfter))
        setPropaty.Add(New SetPropatyCall(AddressOf setForMnthErsn))
        setPropaty.Add(New SetPropatyCall(AddressOf setPrtDateFormat))
        setPropaty.Add(New SetPropatyCall(AddressOf setPrtDateFormatS))
        setPropaty.Add(New SetPropatyCall(AddressOf setRevision))
        setPropaty.Add(New SetPropatyCall(AddressOf setRelationCode))
        setPropaty.Add(New SetPropatyCall(AddressOf setInvalidProcess))
        '在外被選挙権事由で選挙人名簿から外れた有資格者に投票権を与えるかを設定
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptOversea))
        setPropaty.Add(New SetPropatyCall(AddressOf setWayOfNoElection))
        setPropaty.Add(New SetPropatyCall(AddressOf setUsePasswordZip))
        setPropaty.Add(New SetPropatyCall(AddressOf setBarcodeCount))
        ''選挙人の検索において選挙人リストを使って良いかを設定するフラグ
        setPropaty.Add(New SetPropatyCall(AddressOf setSearchElectorList))
        setPropaty.Add(New SetPropatyCall(AddressOf setRevisionPath))
        setPropaty.Add(New SetPropatyCall(AddressOf setAutoRestor))


        setPropaty.Add(New SetPropatyCall(AddressOf setFourMonthsByList))
        setPropaty.Add(New SetPropatyCall(AddressOf setYukenInExecutionDay))
        ' setDivideDefaultName1 is added for every user, while setDivideDefault and
        ' setDivideDefaultName2 are added only in the mSystemBefore block below.
        setPropaty.Add(New SetPropatyCall(AddressOf setDivideDefaultName1))
        setPropaty.Add(New SetPropatyCall(AddressOf setSingleSignOn))
        '受付時の警告レベルでの却下確認
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptLevelDoReject))

        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptAutoPrintTicket))
        setPropaty.Add(New SetPropatyCall(AddressOf setCustomCode))

        setPropaty.Add(New SetPropatyCall(AddressOf setPluralWard))
        setPropaty.Add(New SetPropatyCall(AddressOf setErasedCanVote))
        setPropaty.Add(New SetPropatyCall(AddressOf setTransAddVoter))

        setPropaty.Add(New SetPropatyCall(AddressOf setCounterUse))
        setPropaty.Add(New SetPropatyCall(AddressOf setTransPrefAddVoter))

        setPropaty.Add(New SetPropatyCall(AddressOf setUseExcelReport))
        setPropaty.Add(New SetPropatyCall(AddressOf setXLSPrevToSave))

        setPropaty.Add(New SetPropatyCall(AddressOf setDefaultReturnCode))

        setPropaty.Add(New SetPropatyCall(AddressOf setWordComittieOnLabel))
        setPropaty.Add(New SetPropatyCall(AddressOf setSearchForOnlyWard))
        setPropaty.Add(New SetPropatyCall(AddressOf setUseAbsenceVotingDay))
        setPropaty.Add(New SetPropatyCall(AddressOf setBA7nRemovalTime))
        ' setAbsenceLapseImmediately is also in SaveSettingAccept's list, so either save writes
        ' it.
        setPropaty.Add(New SetPropatyCall(AddressOf setAbsenceLapseImmediately))

        ' Administrators alone save these. They include setSystemNameKind, whose value is pushed
        ' to the terminal after a successful save.
        If (AppGlobal.User.IsAdministrator) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setLoginPasswordOmit))
            setPropaty.Add(New SetPropatyCall(AddressOf setErrorLogDirPath))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptReissueAndVote))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptAbsentDifferentAttr))
            setPropaty.Add(New SetPropatyCall(AddressOf setSystemNameKind))
            setPropaty.Add(New SetPropatyCall(AddressOf setActionLogFormat))
        End If

        ' mSystemBefore picks between this block and the Not mSystemBefore blocks further down.
        ' Exactly one group of the two is added on every call.
        If (Me.mSystemBefore) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPrintLabel))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPrintCertificateHome))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPrintSendStay))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPrintSendInstitution))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPrintSendPost))

            '事由入力の場で作業の選択を可能にする
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptReasonEnterAction))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUseCountPrint))
            setPropaty.Add(New SetPropatyCall(AddressOf setDivideDefault))
            setPropaty.Add(New SetPropatyCall(AddressOf setDivideDefaultName2))
            '施設についての情報をそのまま運用して良いか
            setPropaty.Add(New SetPropatyCall(AddressOf setEnforceInstiTrans))
            setPropaty.Add(New SetPropatyCall(AddressOf setDivRequestVersion))
            '他DBと連携する
            setPropaty.Add(New SetPropatyCall(AddressOf setLinkOtherDB))
            'バーコード読取を行う
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptHomeReadBarcode))
            '選挙人リストのタイトルを略す
            setPropaty.Add(New SetPropatyCall(AddressOf setAbridListTitle))
            '封筒印刷機能の利用
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPrintEnvelope))
            '投票者一覧の選挙人区分を選択する
            setPropaty.Add(New SetPropatyCall(AddressOf setFacilitiesVoteList))
            setPropaty.Add(New SetPropatyCall(AddressOf setSendInstitutionBDay))
            setPropaty.Add(New SetPropatyCall(AddressOf setPrintCounter))
            setPropaty.Add(New SetPropatyCall(AddressOf setAutoPrintOathBefore))
            setPropaty.Add(New SetPropatyCall(AddressOf setAutoPrintOathAbsent))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptStayUseWord))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPostUseWord))
            setPropaty.Add(New SetPropatyCall(AddressOf setExpandWitness))
            setPropaty.Add(New SetPropatyCall(AddressOf setEnablePrintJiyuSisetsu))
            setPropaty.Add(New SetPropatyCall(AddressOf setUseRemoteApp))

            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptStayCustommerBarCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptHomeCustommerBarCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptPostCustommerBarCode))
            '有権者名簿抄本を縦書きにする
            setPropaty.Add(New SetPropatyCall(AddressOf setYukenReportVertical))
            setPropaty.Add(New SetPropatyCall(AddressOf setYukenReportBaseTitleL))
            setPropaty.Add(New SetPropatyCall(AddressOf setYukenReportBaseTitleR))
            setPropaty.Add(New SetPropatyCall(AddressOf setYukenReportHostCaption))
            setPropaty.Add(New SetPropatyCall(AddressOf setAbsenceSailorNotUseDoc))
            '有権者名簿に公印を押印する
            setPropaty.Add(New SetPropatyCall(AddressOf setUseOfficialSeal))
            setPropaty.Add(New SetPropatyCall(AddressOf setYukenReportPartForVoted))
            setPropaty.Add(New SetPropatyCall(AddressOf setPrintCountByPoll))

            setPropaty.Add(New SetPropatyCall(AddressOf setHideSex))

            setPropaty.Add(New SetPropatyCall(AddressOf setYukenRenkei))
        End If

        '新しいシステムに変更後は表示の必要の無い項目のため、システム変更前限定の項目とする

        If (Me.mSystemBefore) And
           AppGlobal.User.IsAdministrator Then
            ' Both conditions are required. And evaluates both sides, but with Boolean operands
            ' the result is the plain logical AND.
            setPropaty.Add(New SetPropatyCall(AddressOf setDisregardAfterExecution))
            setPropaty.Add(New SetPropatyCall(AddressOf setSubtractCountRetuen))
            setPropaty.Add(New SetPropatyCall(AddressOf setUseReportReasonTotal))
            setPropaty.Add(New SetPropatyCall(AddressOf setUseAnotherPaperRptVote))
            setPropaty.Add(New SetPropatyCall(AddressOf setUseQualifiedRptVote))
        End If

        If (Not (Me.mSystemBefore)) Then
            '　合算時の選挙人情報反映
            setPropaty.Add(New SetPropatyCall(AddressOf setSumVoterAdd))
            '帳票に使用するZIPの圧縮率
            setPropaty.Add(New SetPropatyCall(AddressOf setZipCompress))
        End If
        If (Not (Me.mSystemBefore)) And AppGlobal.User.IsAdministrator Then
            ' These are the counterpart of the block above, for administrators when mSystemBefore
            ' is False.
            setPropaty.Add(New SetPropatyCall(AddressOf setRateShow))
            setPropaty.Add(New SetPropatyCall(AddressOf setReplaceRetuen))
            setPropaty.Add(New SetPropatyCall(AddressOf setReactivationCount))
            setPropaty.Add(New SetPropatyCall(AddressOf setUseReportTempVote))
            setPropaty.Add(New SetPropatyCall(AddressOf setUseReportRevised))
        End If

        '追加された設定項目を保存
        setPropaty.Add(New SetPropatyCall(AddressOf Me.SavePropertyRowsToGeneral))

        ' The list ends with SavePropertyRowsToGeneral, which must match the SetPropatyCall
        ' signature. ActionSavePropaty receives the list in the order it was built above.
        err = ActionSavePropaty(dbOperate, setPropaty)
        If (err Is Nothing) Then
            ' Commits every field, including those whose setter was left out of the list for this
            ' user's role or this mSystemBefore state.
            propertyValuesCopy(1, 0)
        End If

        setPropaty.Clear()
        setPropaty = Nothing

        If (Not (err Is Nothing)) Then
            Throw err 'エラーとした場合は、ここで処理を止める
        End If

        ' The terminal is synced only after a successful save. Unlike GetSetting, this also writes
        ' TerminalSetting.SystemKindConfig.
        If (AppGlobal.Terminal IsNot Nothing) Then
            AppGlobal.Terminal.SystemNameKind = Me.SystemNameKind
        End If

        TerminalSetting.SystemNameKindConfig = Me.SystemNameKind
        TerminalSetting.SystemKindConfig = Me.SystemKind

    End Sub

    ''' <summary>
    ''' データベースの汎用マスタに設定項目のうち受付関連を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveSettingAccept(ByRef dbOperate As Database)
        Dim err As MessageDialogErrorException = Nothing
        ' The acceptance settings are gathered the same way, with administrator-only button labels
        ' and groups chosen by mSystemBefore, and are saved by one ActionSavePropaty call.
        Dim setPropaty As ArrayList = New ArrayList

        'ボタンの表記
        If (AppGlobal.User.IsAdministrator) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTextVote))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTextBook))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTextPage))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTextLine))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTextSex))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTextElect))
        End If

        ' The setters from here down to the next administrator check are added for every user.
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptClear))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptSearchMax))

        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptKanaText))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptNeedDeputy))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptNeedWitness))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptHistoryCount))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptSound))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptLevelDayChange))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptClearAttention))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptShowMessage))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptVotePrintEnabled))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptWideButtonEnabled))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTransMessage))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUseBackground))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptChangeViewIgnoreLevel))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUseKeyFocus))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptShowPollingPlace))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptShowTownName))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptAfterMsg))

        setPropaty.Add(New SetPropatyCall(AddressOf setUseFamilyBarcode))
        setPropaty.Add(New SetPropatyCall(AddressOf setUseTerminalRestriction))

        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUseConditionKanjisimei))

        setPropaty.Add(New SetPropatyCall(AddressOf setShowPersonNumberBefore))

        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUseNameTextFit))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptSearchAddress))
        ' This setter also appears in SaveSetting's list, so either save writes the value.
        setPropaty.Add(New SetPropatyCall(AddressOf setAbsenceLapseImmediately))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptMovedNoneMessage))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptConfirmDeputy))
        setPropaty.Add(New SetPropatyCall(AddressOf setVoteNumRate))

        If (AppGlobal.User.IsAdministrator) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptFamlyCodeUse))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptExecuteDay))
        End If


        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptTicket))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptShowSingle))
        setPropaty.Add(New SetPropatyCall(AddressOf setPersonalColorM))
        setPropaty.Add(New SetPropatyCall(AddressOf setPersonalColorF))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptDeputyByList))
        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptDeputySetCommon))

        setPropaty.Add(New SetPropatyCall(AddressOf setAcceptShowOfficialAddress))

        ' setAcceptStayCustommerBarCode, setAcceptHomeCustommerBarCode and
        ' setAbsenceSailorNotUseDoc also appear in SaveSetting's mSystemBefore block.
        If (Me.mSystemBefore) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUnitAction))
            setPropaty.Add(New SetPropatyCall(AddressOf setPrintOathButtonBefore))
            setPropaty.Add(New SetPropatyCall(AddressOf setPrintOathButtonAbsent))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptBefAgeBefore))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptAftAgeAbsent))
            setPropaty.Add(New SetPropatyCall(AddressOf setBeforeShiftAbsence))
            setPropaty.Add(New SetPropatyCall(AddressOf setCheckRegisteredDate))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptStayCustommerBarCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptHomeCustommerBarCode))
            setPropaty.Add(New SetPropatyCall(AddressOf setAbsenceSailorNotUseDoc))

            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptVoteReason45Message))

        End If

        ' Exactly one of this block and the mSystemBefore block above is added on every call.
        If (Not (Me.mSystemBefore)) Then
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptExecuteUseDefault))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptDateNoCheck))
            setPropaty.Add(New SetPropatyCall(AddressOf setAcceptUseVoteSum))
        End If

        '追加された設定項目を保存
        setPropaty.Add(New SetPropatyCall(AddressOf Me.SavePropertyRowsToGeneral_Accept))

        ' The list ends with SavePropertyRowsToGeneral_Accept for the added acceptance property
        ' rows, and the whole list goes to ActionSavePropaty at once.
        err = ActionSavePropaty(dbOperate, setPropaty)
        If (err Is Nothing) Then
            ' This commits every field, as SaveSetting does. Unlike SaveSetting, no terminal sync
            ' follows here.
            propertyValuesCopy(1, 0)
        End If

        setPropaty.Clear()
        setPropaty = Nothing

        If (Not (err Is Nothing)) Then
            Throw err 'エラーとした場合は、ここで処理を止める
        End If

    End Sub


#End Region

End Class
