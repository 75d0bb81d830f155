Option Compare Text

Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents

#Region " テーマ色 "
    ' The accept dialogs (AcceptAddWitness, AcceptCalendar, MessageDialog, ...) read these through
    ' their owner, and a screen's designer sets them.
    ''' <summary>テーマ色(ボタン背景・枠)</summary>
    Public Property ThemaColor As Color = Color.DimGray
    ''' <summary>テーマ文字色</summary>
    Public Property ThemaForeColor As Color = Color.White
    ''' <summary>テーマフォーカス文字色</summary>
    Public Property ThemaFocusColor As Color = Color.Yellow
    ''' <summary>テーマ強調文字色</summary>
    Public Property ThemaForeStrongColor As Color = Color.White
    ''' <summary>サブテーマ背景色</summary>
    Public Property ThemaSubBackColor As Color = Color.Gainsboro
    ''' <summary>サブテーマ文字色</summary>
    Public Property ThemaSubForeColor As Color = Color.Black
    ''' <summary>サブテーマフォーカス文字色</summary>
    Public Property ThemaSubFocusColor As Color = Color.Blue
    ''' <summary>入力欄フォーカス時背景色</summary>
    Public Property TextFocusBackColor As Color = Color.FromArgb(&HFFC7EAFB)
    ''' <summary>入力欄フォーカス時文字色</summary>
    Public Property TextFocusForeColor As Color = Color.FromArgb(&HFF007192)
#End Region

#Region " 受付状態 "
    ''' <summary>立会人氏名(AcceptAddWitnessが設定する。0:立会人1 1:立会人2)</summary>
    Public WitnessName() As String = New String(1) {}

    ''' <summary>処理名(メッセージの「受付」等)</summary>
    Protected AcceptText As String

    ''' <summary>受付前に選挙の選択が必要か</summary>
    Protected AcceptNeedSelectElection As Boolean = True

    ''' <summary>対象外の選挙人を他の受付画面へ引き継げるか(Falseなら案内のみ)</summary>
    Protected IsEnabledAcceptAbsence As Boolean = False

    ''' <summary>ラベル発行を行う画面か</summary>
    Protected Property PrintLabelForm As Boolean
    ''' <summary>ラベル発行を行うか</summary>
    Protected Property PrintLabel As Boolean
    ''' <summary>交付時の送付ラベル発行を行うか</summary>
    Protected Property PrintDeliveryLabel As Boolean
#End Region

#Region " 判定 "
    ''' <summary>
    ''' 全ての選挙が受付対象外(選挙自体が使用不可)ならTrue。選挙がない場合もTrue。
    ''' </summary>
    Protected Function CheckAllElectionDisenabled(ByRef staElections() As InfoElectionState) As Boolean
        ' A Nothing array is treated like an empty one, so a voter with no election states counts
        ' as having every election disabled and the method returns True.
        If staElections Is Nothing Then Return True
        For Each staElection As InfoElectionState In staElections
            ' A single enabled election is enough to answer False, so the loop stops at the first
            ' one it finds.
            If staElection.IsElectionEnabled Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' 受付日外と判定された選挙人を、画面の都合で受付可能とする区分か。基本の画面では特例なし。
    ''' </summary>
    Protected Overridable Function IsVoterEnabledSpecialCase(ByVal intDisenabledKind As PeriodKind) As Boolean
        ' Derived screens can override this to let some period kinds through; in this base class
        ' every out-of-period kind is rejected.
        Return False
    End Function

    ''' <summary>yyyyMMdd の数値に月数を加算します。</summary>
    Protected Function CalcAfterMonth(ByVal intBaseDate As Integer, ByVal intMonth As Integer) As Integer
        ' Both the base date and the result are eight-digit yyyyMMdd integers; the month
        ' arithmetic itself is done by the shared common routine.
        Return calvolinCommon.CalcAfterMonth(intBaseDate, intMonth)
    End Function
#End Region

#Region " 選挙人情報の取得 "
    ''' <summary>
    ''' 選挙人台帳行から異動・入場券・投票情報を読み、選挙人状況と選挙別状況を作ります。
    ''' </summary>
    ''' <returns>すべて取得できた場合True(エラーは表示済み)</returns>
    Protected Function GetVoterInfo(ByRef datVoter As DataRow, ByRef datChanges As DataTable, ByRef datTicket As DataTable,
                                    ByRef datVoteInfo As DataTable, ByRef staVoter As InfoVoterState,
                                    ByRef staElections() As InfoElectionState) As Boolean
        ' The three lookups share one filter built from the voter row: personal number, list kind
        ' and execution date. The change, ticket and vote tables therefore all describe the same
        ' voter record. Each value is turned into an SQL literal by its helper.
        Dim strWhere As String = "d.[個人番号]=" & GetLong(datVoter.Item("個人番号")).ToString &
                                 " AND d.[名簿区分]=" & GetSqlStringValue(GetString(datVoter.Item("名簿区分"))) &
                                 " AND d.[執行日]=" & GetSqlDayValue(GetDate(datVoter.Item("執行日")))
        ' Each query shows its own error and returns Nothing on failure. The first failure ends
        ' the method with False, and any later ByRef outputs keep the values they came in with.
        datChanges = GetVoterChangeInfo(strWhere)
        If datChanges Is Nothing Then Return False
        datTicket = GetVoterTicketInfo(strWhere)
        If datTicket Is Nothing Then Return False
        datVoteInfo = GetVoterVoteInfo(strWhere)
        If datVoteInfo Is Nothing Then Return False
        ' The voter state is built from the change history. The election states need that voter
        ' state plus the vote records, so these two calls must run after the queries and in this
        ' order.
        staVoter = getVoterState(datVoter, datChanges)
        If staVoter Is Nothing Then Return False
        staElections = getVoterElectionState(datVoter, datVoteInfo, staVoter)
        Return staElections IsNot Nothing
    End Function
#End Region

#Region " 背景画像 "
    ''' <summary>
    ''' The image path is the application start folder, then Image\Accept, then the given name with
    ''' .png appended.
    ''' </summary>
    Private Const IMAGE_DIRECTORY As String = "Image"
    Private Const IMAGE_DIRECTORY_SUB As String = "Accept"
    Private Const IMAGE_FILE_EXT As String = ".png"

    ''' <summary>
    ''' 背景画像(実行ファイルの Image\Accept\名前.png)を読み込みます。読めない場合は背景画像なし。
    ''' </summary>
    Protected Sub InitializeImage(ByVal strImageName As String)
        Dim strPath As String = IO.Path.Combine(Application.StartupPath, IMAGE_DIRECTORY, IMAGE_DIRECTORY_SUB, strImageName & IMAGE_FILE_EXT)
        Try
            Me.BackgroundImage = Image.FromFile(strPath)
            Me.BackgroundImageLayout = ImageLayout.Stretch
        Catch ex As Exception
            ' Any load failure, such as a missing or unreadable file, leaves the form with no
            ' background image instead of raising.
            Me.BackgroundImage = Nothing
        End Try
    End Sub
#End Region

#Region " ラベル発行 "
    ''' <summary>
    ''' 選挙人ごとに指定選挙のラベル行を作り、ラベルプリンタへ送ります。
    ''' 3つの配列は同じ並び(選挙人行、投票情報、選挙IDの配列)です。
    ''' </summary>
    Protected Function ActionPrintLabelBasis(ByRef arrVoter As ArrayList, ByRef arrVoteInfo As ArrayList, ByRef arrIDList As ArrayList,
                                             ByRef bolNotAction As Boolean, ByRef bolAskPrint As Boolean) As Boolean
        ' Both the screen-level switch and the current label switch must be on, or nothing is
        ' built. The refusal message appears only when bolNotAction is set.
        If Not PrintLabelForm Or Not PrintLabel Then
            If bolNotAction Then AppGlobal.Msg.Show(Me, MessageID.PRINTINFラベル実行不可画面)
            Return False
        End If

        Dim arrLines As New ArrayList
        ' The three lists are read with the same index, so they must have equal length and
        ' matching order. A voter whose election ID list is Nothing is skipped.
        For idxVoter As Integer = 0 To arrVoter.Count - 1
            Dim datVoter As DataRow = CType(arrVoter(idxVoter), DataRow)
            Dim datVoteInfo As DataTable = CType(arrVoteInfo(idxVoter), DataTable)
            Dim intIDs As ArrayList = CType(arrIDList(idxVoter), ArrayList)
            If intIDs Is Nothing Then Continue For
            For Each objID As Object In intIDs
                Dim intElectionID As Integer = CInt(objID)
                ' One label line set is built per voter and election pair. Passing Nothing for
                ' both names makes the label use the election's own full and short names.
                Dim strLine() As String = getPrintLabelLine(datVoter, datVoteInfo, intElectionID, Nothing, Nothing)
                ' getPrintLabelLine has already shown its error; nothing is printed then.
                If strLine Is Nothing Then Return False
                arrLines.Add(strLine)
            Next
        Next
        ' This case is reached when every voter was skipped or had an empty ID list, so there is
        ' nothing to send.
        If arrLines.Count < 1 Then
            If bolNotAction Then AppGlobal.Msg.Show(Me, MessageID.PRINTINFバーコード対象未指定)
            Return False
        End If
        ' With bolAskPrint set, the user must confirm first, and declining returns False without
        ' printing.
        If bolAskPrint AndAlso Not AppGlobal.Msg.Show(Me, MessageID.PRINTQUSラベル実行バーコード) Then Return False

        Dim bolRet As Boolean = True
        Me.Cursor = Cursors.WaitCursor
        Try
            アクセスレポート印刷.RS232c_send(arrLines)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "ラベルの印刷中にエラーが発生しました。", ex)
            bolRet = False
        End Try
        ' The Try catches every exception from the send, so the cursor is always put back here,
        ' whether printing succeeded or the error box was shown.
        Me.Cursor = Cursors.Default
        Return bolRet
    End Function
#End Region

End Class
