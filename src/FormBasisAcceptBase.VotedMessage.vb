' Builds the status text shown after a voter search and picks the "no election can be accepted"
' message for the current screen. searchVoterShowMessage_GetVotedState walks every election in
' staElections and looks up that election's uncancelled row in datVoteInfo. It decides from
' VoteState and AcceptKind whether the row counts as already done, and fills a one-line template
' for each such election. The lines are joined with "↓". The screen index (Index, tested through
' FormIndexOperate) decides both whether any text is built and which variant of the empty message
' is shown.
Option Compare Text

Imports System.Text
Imports ExcelCreator


Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents


#Region " 定数 "

    ''' <summary> 受付区分[名簿登録地] </summary>
    Protected Const CODE_受付区分_名簿登録地 As String = "11"
    ''' <summary> 受付区分[指定施設] </summary>
    Protected Const CODE_受付区分_施設 As String = "12"
    ''' <summary> 受付区分[滞在地] </summary>
    Protected Const CODE_受付区分_滞在地 As String = "13"
    ''' <summary> 受付区分[在宅郵便等] </summary>
    Protected Const CODE_受付区分_在宅郵便 As String = "14"
    ''' <summary> 受付区分[国外] </summary>
    Protected Const CODE_受付区分_国外 As String = "15"
    ''' <summary> 受付区分[南極] </summary>
    Protected Const CODE_受付区分_南極 As String = "16"
    ''' <summary> 受付区分[船員_船舶内_名簿登録地] </summary>
    Protected Const CODE_受付区分_船員_船舶内_名簿登録地 As String = "51"
    ''' <summary> 受付区分[船員_船舶内_指定港] </summary>
    Protected Const CODE_受付区分_船員_船舶内_指定港 As String = "52"
    ''' <summary> 受付区分[船員_指定港] </summary>
    Protected Const CODE_受付区分_船員_指定港 As String = "53"
    ''' <summary> 受付区分[船員_洋上] </summary>
    Protected Const CODE_受付区分_船員_洋上 As String = "54"

#End Region

#Region " 関数 "

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：有権者検索メッセージのステータス表示　（投票状況取得：処理部）
    '
    ' 引数：開票状況種類, 選挙状態, 投票情報
    '
    ' 戻値：ステータス メッセージ表示文字列
    '------------------------------------------------------------------------------------------------------------------------------
    Private Function searchVoterShowMessage_GetVotedState(ByRef staVoter As InfoVoterState,
                                                          ByRef staElections As InfoElectionState(),
                                                          ByRef datVoteInfo As DataTable) As String

        ' Stays Nothing when the screen or voter checks below fail, so callers can get Nothing as
        ' well as an empty string.
        Dim retStatement As String = Nothing
        ' Only these screen kinds produce a status text; on any other screen the function returns
        ' Nothing without reading staElections or datVoteInfo.
        If FormIndexOperate.Is投票受付(Index) OrElse FormIndexOperate.Is入場券再発行(Index) OrElse FormIndexOperate.Is不在返票以外(Index) Then

            If staVoter.IsVoterEnabled Then

                ' Once the voter passes, the result starts as an empty string, so an empty
                ' election array or no matching rows returns "" rather than Nothing.
                retStatement = String.Empty
                Dim whereClauses As String = String.Empty

                ' Any exception in the loop is only logged, and the lines built for earlier
                ' elections are still returned.
                Try

                    ' Each election is judged on its own, and its line is appended in array order,
                    ' so the output order follows staElections.
                    For i As Integer = 0 To staElections.Length - 1 Step 1

                        ' 選挙ID条件作成
                        whereClauses = String.Format("[選挙ID]={0} AND [取消日時] IS NULL", staElections(i).Election.ID.ToString)
                        ' DataTable.Select filter that keeps only live rows for this election; for
                        ' election ID 3 the filter reads "[選挙ID]=3 AND [取消日時] IS NULL".
                        Dim rows() As DataRow = datVoteInfo.Select(whereClauses)
                        ' If several uncancelled rows exist for one election, only the first
                        ' returned by Select is used for both the check and the message.
                        Dim findVoteInfo As DataRow = rows.FirstOrDefault
                        Dim isVoted As Boolean = False
                        ' With no live row, isVoted stays False and the election adds nothing to
                        ' the text.
                        If rows.Length > 0 Then

                            Select Case staElections(i).VoteState
                                ' For early and election-day voting, the row counts only when 投票結果
                                ' is exactly "1".
                                Case VoteStateKind.期日前, VoteStateKind.当日
                                    ' 投票データがあり、[投票結果] = "1"(投票)の場合
                                    isVoted = GetString(findVoteInfo.Item("投票結果")).Equals("1")

                                Case VoteStateKind.交付

                                    ' The block is skipped only on a 不在受理 screen that is not
                                    ' 不在受理交付不要. For example, on a plain 不在受理 screen the expression
                                    ' inside the parentheses is True, so a 交付-state election is
                                    ' never reported there.
                                    If Not (FormIndexOperate.Is不在受理(Index) And Not FormIndexOperate.Is不在受理交付不要(Index)) Then
                                        Select Case staElections(i).AcceptKind
                                            ' 名簿登録地, 南極, 船員_指定港 and 船員_洋上 are absent from this
                                            ' list, so in 交付 state those kinds always leave
                                            ' isVoted False.
                                            Case CODE_受付区分_施設, CODE_受付区分_滞在地, CODE_受付区分_在宅郵便, CODE_受付区分_国外, CODE_受付区分_船員_船舶内_名簿登録地, CODE_受付区分_船員_船舶内_指定港
                                                ' 交付画面時
                                                ' 不在投票解除以外
                                                ' 投票データはあるが、[不在交付日] がセットされていて、[不在受理日] がセットされていない場合
                                                If String.IsNullOrEmpty(GetString(findVoteInfo.Item("投票結果"))) Then
                                                    ' GetDate results are compared with
                                                    ' DateTime.MinValue as "no date". A paper counts as
                                                    ' handed out when 投票結果 is empty, 不在交付日 is set and
                                                    ' 不在受理日 is not yet set.
                                                    isVoted = GetDate(findVoteInfo.Item("不在交付日")) <> DateTime.MinValue And GetDate(findVoteInfo.Item("不在受理日")) = DateTime.MinValue
                                                End If
                                        End Select
                                    End If

                                ' In 受理 state, nothing is reported on any 不在受理 screen; elsewhere
                                ' the test depends on the acceptance kind.
                                Case VoteStateKind.受理

                                    ' 受理画面時
                                    ' 不在受理ではない場合
                                    ' 投票データはあるが、[投票結果] がセットされていない場合
                                    If Not FormIndexOperate.Is不在受理(Index) Then
                                        Select Case staElections(i).AcceptKind
                                            Case CODE_受付区分_名簿登録地, CODE_受付区分_施設, CODE_受付区分_滞在地, CODE_受付区分_在宅郵便, CODE_受付区分_国外, CODE_受付区分_船員_船舶内_名簿登録地, CODE_受付区分_船員_船舶内_指定港
                                                If String.IsNullOrEmpty(GetString(findVoteInfo.Item("投票結果"))) Then
                                                    ' For kinds that go through a handing-out step
                                                    ' first, the row counts only when both 不在交付日 and
                                                    ' 不在受理日 are set and 投票結果 is still empty.
                                                    isVoted = GetDate(findVoteInfo.Item("不在交付日")) <> DateTime.MinValue And GetDate(findVoteInfo.Item("不在受理日")) <> DateTime.MinValue
                                                End If
                                            ' These kinds have no handing-out step, so the row
                                            ' counts when 不在交付日 is unset but 不在受理日 is set.
                                            Case CODE_受付区分_南極, CODE_受付区分_船員_指定港, CODE_受付区分_船員_洋上
                                                If String.IsNullOrEmpty(GetString(findVoteInfo.Item("投票結果"))) Then
                                                    ' [投票結果] がセットされておらず、[不在交付日]がセットされていない場合
                                                    isVoted = GetDate(findVoteInfo.Item("不在交付日")) = DateTime.MinValue And GetDate(findVoteInfo.Item("不在受理日")) <> DateTime.MinValue
                                                End If
                                        End Select
                                    End If

                            End Select


                        End If

                        ' From here the same findVoteInfo row supplies date, time and place, taken
                        ' from different columns depending on VoteState.
                        If isVoted Then

                            ' MinValue defaults mean a VoteState outside the three cases leaves
                            ' the date part blank at the <@日時/> replacement.
                            Dim select_date As DateTime = DateTime.MinValue
                            Dim proc_date As DateTime = DateTime.MinValue
                            Dim select_place As String = String.Empty

                            ' メッセージ作成
                            ' SEARCHINF002
                            Select Case staElections(i).VoteState
                                Case VoteStateKind.期日前, VoteStateKind.当日
                                    ' 投票場所、投票日、投票処理日時
                                    select_date = GetDate(findVoteInfo.Item("投票日"))
                                    proc_date = GetDate(findVoteInfo.Item("投票処理日時"))
                                    select_place = GetString(findVoteInfo.Item("投票場所"))
                                Case VoteStateKind.交付
                                    select_date = GetDate(findVoteInfo.Item("不在交付日"))
                                    proc_date = GetDate(findVoteInfo.Item("不在交付処理日時"))
                                    select_place = GetString(findVoteInfo.Item("不在交付場所"))
                                Case VoteStateKind.受理
                                    select_date = GetDate(findVoteInfo.Item("不在受理日"))
                                    proc_date = GetDate(findVoteInfo.Item("不在受理処理日時"))
                                    select_place = GetString(findVoteInfo.Item("不在受理場所"))
                            End Select

                            ' A 投票事由 of "8" switches the postal-vote wording to the 特例 variants in
                            ' both the place label and the statement.
                            Dim fusenFlag As Boolean = (findVoteInfo.Field(Of String)("投票事由") = "8")

                            ' メッセージ：投票場所
                            ' SEARCHINF003: 当日の場合、投票所名にする
                            Dim voteplace As String = String.Empty
                            ' On election day the place code is resolved to a polling-station
                            ' name; every other state resolves it as an acceptance-place name
                            ' through MstConstituency.
                            Select Case staElections(i).VoteState
                                Case VoteStateKind.当日
                                    ' 投票所名（当日）
                                    voteplace = Me.MstConstituency.GetPollsName(select_place)
                                Case Else
                                    ' 投票区名
                                    voteplace = Me.MstConstituency.GetAcceptName(select_place)
                            End Select

                            ' When the lookup gives nothing (empty or unknown place code), a fixed
                            ' label is used instead: by VoteState for normal voting, by AcceptKind
                            ' for absentee handing-out and receipt.
                            If String.IsNullOrEmpty(voteplace) Then
                                Select Case staElections(i).VoteState
                                    Case VoteStateKind.期日前
                                        voteplace = "期日前投票"
                                    Case VoteStateKind.当日
                                        voteplace = "当日投票"
                                    Case VoteStateKind.受理, VoteStateKind.交付
                                        ' 受付区分ごとの名称
                                        Select Case staElections(i).AcceptKind
                                            Case CODE_受付区分_名簿登録地
                                                voteplace = "不在者投票"
                                            Case CODE_受付区分_施設
                                                voteplace = "不在者[指定施設投票]の受付"
                                            Case CODE_受付区分_滞在地
                                                voteplace = "不在者[滞在地投票]の受付"
                                            Case CODE_受付区分_在宅郵便
                                                voteplace = "不在者[郵便投票]の受付"
                                                ' The 特例 label replaces the ordinary postal label
                                                ' that was just set; it does not add to it.
                                                If fusenFlag Then '＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜合意№3
                                                    voteplace = "不在者[郵便投票(特例)]の受付"
                                                End If
                                            Case CODE_受付区分_国外
                                                voteplace = "不在者[国外投票]の受付"
                                            Case CODE_受付区分_南極
                                                voteplace = "不在者[南極投票]の受付"
                                            Case CODE_受付区分_船員_船舶内_名簿登録地
                                                voteplace = "不在者[船員投票（船舶内 名簿登録地）]の受付"
                                            Case CODE_受付区分_船員_船舶内_指定港
                                                voteplace = "不在者[船員投票（船舶内 指定港）]の受付"
                                            Case CODE_受付区分_船員_指定港
                                                voteplace = "不在者[船員投票（指定港）]の受付"
                                            Case CODE_受付区分_船員_洋上
                                                voteplace = "不在者[船員投票（洋上）]の受付"
                                        End Select
                                End Select

                            End If

                            ' メッセージ（１行分）
                            Dim statement As String = Nothing
                            ' Each template carries <@選挙/>, <@日時/> and <@場所/> placeholders, plus
                            ' <@施設/> for designated facilities. "↓" inside a template is the same
                            ' separator used between lines.
                            Select Case staElections(i).VoteState
                                Case VoteStateKind.期日前
                                    statement = "・<@選挙/>の期日前投票を↓　<@日時/><@場所/>の窓口において受付しました。"
                                Case VoteStateKind.当日
                                    statement = "・<@選挙/>の当日投票を↓　<@日時/><@場所/>の窓口において受付しました。"
                                Case VoteStateKind.交付
                                    Select Case staElections(i).AcceptKind
                                        Case CODE_受付区分_名簿登録地
                                        Case CODE_受付区分_施設
                                            ' GetInteger returning Integer.MinValue is read as "no
                                            ' batch ID". Such a paper was handed out individually;
                                            ' any other value selects the "included in the batch"
                                            ' wording.
                                            Dim batchNo As Integer = GetInteger(findVoteInfo.Item("不在交付一括処理ID"))
                                            If batchNo = Integer.MinValue Then
                                                statement = "・<@選挙/>の不在者[指定施設投票]の用紙を↓　<@日時/><@場所/>において、↓　「<@施設/>」宛に交付しました。"
                                            Else
                                                statement = "・<@選挙/>の不在者[指定施設投票]の用紙を↓　<@日時/><@場所/>において、↓　「<@施設/>」宛の一括分に含めて、交付しました。"
                                            End If
                                        Case CODE_受付区分_滞在地
                                            statement = "・<@選挙/>の不在者[滞在地投票]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                        Case CODE_受付区分_在宅郵便
                                            statement = "・<@選挙/>の不在者[郵便投票]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                            If fusenFlag Then '＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜合意№4
                                                statement = "・<@選挙/>の不在者[郵便投票(特例)]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                            End If
                                        Case CODE_受付区分_国外
                                            statement = "・<@選挙/>の不在者[国外投票]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                        Case CODE_受付区分_南極
                                            statement = "・<@選挙/>の不在者[南極投票]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                        Case CODE_受付区分_船員_船舶内_名簿登録地
                                            statement = "・<@選挙/>の不在者[船員投票（船舶内 名簿登録地）]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                        Case CODE_受付区分_船員_船舶内_指定港
                                            statement = "・<@選挙/>の不在者[船員投票（船舶内 指定港）]の用紙を↓　<@日時/><@場所/>において交付しました。"
                                    End Select
                                Case VoteStateKind.受理
                                    Select Case staElections(i).AcceptKind
                                        Case CODE_受付区分_名簿登録地
                                            statement = "・<@選挙/>の不在者投票を↓　<@日時/><@場所/>の窓口において直接受理しました。"
                                        Case CODE_受付区分_施設
                                            ' Same rule for receipt: a batch receipt ID other than
                                            ' Integer.MinValue selects the batch wording.
                                            Dim batchNo As Integer = GetInteger(findVoteInfo.Item("不在受理一括処理ID"))
                                            If batchNo = Integer.MinValue Then
                                                statement = "・<@選挙/>の不在者[指定施設投票]の用紙を↓　<@日時/><@場所/>において、↓　「<@施設/>」より受理しました。"
                                            Else
                                                statement = "・<@選挙/>の不在者[指定施設投票]の用紙を↓　<@日時/><@場所/>において、↓　「<@施設/>」よりの一括分に含めて、受理しました。"
                                            End If
                                        Case CODE_受付区分_滞在地
                                            statement = "・<@選挙/>の不在者[滞在地投票]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                        Case CODE_受付区分_在宅郵便
                                            statement = "・<@選挙/>の不在者[郵便投票]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                            If fusenFlag Then '＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜＜合意№4
                                                statement = "・<@選挙/>の不在者[郵便投票(特例)]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                            End If
                                        Case CODE_受付区分_国外
                                            statement = "・<@選挙/>の不在者[国外投票]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                        Case CODE_受付区分_南極
                                            statement = "・<@選挙/>の不在者[南極投票]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                        Case CODE_受付区分_船員_船舶内_名簿登録地
                                            statement = "・<@選挙/>の不在者[船員投票（船舶内 名簿登録地）]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                        Case CODE_受付区分_船員_船舶内_指定港
                                            statement = "・<@選挙/>の不在者[船員投票（船舶内 指定港）]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                        Case CODE_受付区分_船員_指定港
                                            statement = "・<@選挙/>の不在者[船員投票（指定港）]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                        Case CODE_受付区分_船員_洋上
                                            statement = "・<@選挙/>の不在者[船員投票（洋上）]の用紙を↓　<@日時/><@場所/>において受理しました。"
                                    End Select
                            End Select

                            ' An election whose state and kind have no template adds nothing, even
                            ' though isVoted was True.
                            If Not String.IsNullOrEmpty(statement) Then

                                statement = statement.Replace("<@選挙/>", staElections(i).Election.Name)

                                ' The date part is written only when both the business date and
                                ' the processing timestamp are set. Otherwise the placeholder is
                                ' removed, so "<@日時/><@場所/>" collapses to just the place.
                                If select_date <> DateTime.MinValue And proc_date <> DateTime.MinValue Then
                                    ' The date uses the Japanese-era pattern "gy年M月d日" and the
                                    ' time "H時m分s秒", separated by a space, with a trailing space
                                    ' before the place name.
                                    statement = statement.Replace("<@日時/>", AppGlobal.Format.ToJP(select_date, "gy年M月d日") + " " + AppGlobal.Format.ToJP(proc_date, "H時m分s秒") + " ")
                                Else
                                    statement = statement.Replace("<@日時/>", String.Empty)
                                End If

                                ' Placeholders missing from a template are left unchanged by
                                ' Replace, so applying every replacement to every template is
                                ' harmless.
                                statement = statement.Replace("<@場所/>", voteplace)

                                ' 施設 = 不在施設番号T
                                statement = statement.Replace("<@施設/>", Me.GetString(rows(0).Item("不在施設番号T")))

                                ' メッセージ確定
                                retStatement = retStatement + "↓" + statement
                            End If

                        End If

                    Next

                Catch ex As Exception
                    ' The error is logged for the current user without being rethrown; the caller
                    ' cannot tell a partial result from a complete one.
                    Me.OnlyOutputError(AppGlobal.User, ex.Message, ex, String.Empty)
                End Try

            End If

        End If

        ' Each line was already prefixed with "↓", so one more is added in front. Two voted
        ' elections A and B give "↓↓・A…↓・B…", while an empty result stays empty.
        If Not String.IsNullOrEmpty(retStatement) Then retStatement = "↓" + retStatement

        ' Returns Nothing (screen or voter rejected), an empty string (nothing voted), or the
        ' "↓"-joined lines.
        Return retStatement

    End Function

#End Region

#Region " メソッド "

    '------------------------------------------------------------------------------------------------------------------------------
    ' 機能：有権者検索メッセージのステータス表示　（メッセージ表示：全選挙 受付不可）
    '
    ' 引数：
    '
    ' 戻値：
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub searchVoterShowMessage_ShowAllDisenabledMessage()

        ' The conditions run in order and the first match wins. The 船員 test and index 424 are
        ' checked before the general Is不在受理 test, so an index that matches both gets the more
        ' specific message.
        If FormIndexOperate.Is不在交付(Index) Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし交付)
        ElseIf FormIndexOperate.Is不在受理船員(Index) Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし受理船員)
        ElseIf Index = 424 Then         '不在受理（南極）(Form40P010Form)
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし受理南極)
        ElseIf FormIndexOperate.Is不在受理(Index) Then
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし受理)
        ElseIf Index = 430 Then         '不在返票(Form41C010Form)
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし返票)
        Else
            AppGlobal.Msg.Show(Me, MessageID.SEARCHINF受付可能選挙なし)
        End If

    End Sub

#End Region


End Class
