' Handles the vote-record side of the acceptance form. updateDeputy and updateVote each collect
' the checked rows of DgvElectionList that have an uncancelled row in DataVoteInfo, check them,
' and pass the row indexes with column/value pairs to AcceptUpdateData, or to
' AcceptUpdateDataListDeputy when deputy data comes per election from DeputyList.
' ExclusionCheckStart and ExclusionCheckEnd form a lock by creating and deleting a .txt marker
' file beside the master .mdb, so they are meant to be called as a pair. The remaining members
' poll and drive the dispensing device through clsGlobal.g_Ba7n, sharing m_Status, m_WaitDeliver
' and the status label. Option Compare Text makes the = and <> string comparisons here
' case-insensitive, including the Dir checks and EmptyToNothing.
Option Compare Text

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    'BA-7N(交付機)ガイド

    Private Function updateDeputy() As Boolean
        ' Registers deputy voting for every checked election. It returns False without changing
        ' anything when the form is not in DATA state, when election selection is not required, or
        ' when no vote rows are loaded; which message each failure shows depends on
        ' updateDeputy_IsSetCommon.
        If State <> FormAcceptStateKind.DATA Then Return False
        If Not AcceptNeedSelectElection Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理登録不可画面)
            Return False
        End If
        If DataVoteInfo.Rows.Count < 1 Then
            If updateDeputy_IsSetCommon() Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理設定可能投票未実行)
            Else
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理投票未実行)
            End If
            Return False
        End If
        ' The form is disabled with a wait cursor from here on, so later failures set bolRt
        ' instead of returning; every path then reaches the end of the method, which re-enables
        ' the form.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Dim bolRt As Boolean
        bolRt = True

        ' Holds DgvElectionList row indexes, not election IDs, for the elections that pass
        ' validation; AcceptUpdateData receives this list.
        Dim lSelectRow As New ArrayList    '選択行Index
        Dim i, lngElectID As Integer        '投票対象選挙
        Dim wstrSQL As String               'SQL

        Dim wstrDeputyReason As String = Nothing   '代理事由
        Dim wstrDeputy1Name As String = Nothing    '代理補助者 氏名１
        Dim wstrDeputy2Name As String = Nothing    '代理補助者 氏名２
        Dim wResult() As DataRow
        '対象選挙の全行
        DgvElectionList.CommitEdit(Nothing)

        ' Column 0 is the check box; CommitEdit above makes a box the user has just clicked count
        ' before its value is read.
        For i = 0 To DgvElectionList.Rows.Count - 1
            If DirectCast(DgvElectionList.Rows(i).Cells(0).Value, Boolean) Then
                lngElectID = ElectionState(i).Election.ID
                ' Filter for DataTable.Select. For example, election 12 gives "[選挙ID]=12 AND
                ' [取消日時] IS NULL", so rows with a cancellation time are ignored.
                wstrSQL = "[選挙ID]=" & lngElectID.ToString & _
                    " AND [取消日時] IS NULL"
                Try
                    '対象選挙に紐づく投票行を全て抽出
                    wResult = DataVoteInfo.Select(wstrSQL)
                    If wResult.Length < 1 Then
                        If updateDeputy_IsSetCommon() Then
                            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理設定可能投票未選択)
                        Else
                            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理投票済未選択)
                        End If
                        bolRt = False
                    End If

                    Dim strSel As String
                    If bolRt Then
                        ' Only the first matching row's 投票方法 is checked. In common mode it must be
                        ' "3" (the deputy method, per the 代理時 note in updateVote) or "1";
                        ' otherwise it must be "3". For example, a row holding "2" stops the scan
                        ' in either mode.
                        strSel = GetString(wResult(0)("投票方法"))
                        If updateDeputy_IsSetCommon() Then   '共通時
                            If Not strSel.Equals("3") AndAlso Not strSel.Equals("1") Then
                                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理設定可能投票未選択)
                                bolRt = False
                            End If
                        ElseIf Not strSel.Equals("3") Then
                            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理投票済未選択)
                            bolRt = False
                        End If
                    End If

                    If bolRt Then
                        '代理事由 
                        If String.IsNullOrEmpty(wstrDeputyReason) Then
                            ' Deputy reason and names come from the first accepted election only.
                            ' They are replaced by a later election's row only while the reason is
                            ' still empty.
                            wstrDeputyReason = GetString(wResult(0)("代理事由"))
                            wstrDeputy1Name = GetString(wResult(0)("代理補助者氏名１"))
                            wstrDeputy2Name = GetString(wResult(0)("代理補助者氏名２"))
                        End If
                        lSelectRow.Add(CInt(i))
                    End If
                    wResult = Nothing

                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "投票情報の確認中にエラーが発生しました。", ex, wstrSQL)
                    bolRt = False
                End Try
                ' The first failing election ends the scan; with bolRt False, every later step is
                ' skipped and only the cleanup at the end runs.
                If Not bolRt Then Exit For
            End If
        Next

        ' An empty list here means no grid row was checked at all.
        If bolRt Then
            If lSelectRow.Count < 1 Then
                If updateDeputy_IsSetCommon() Then
                    AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理設定可能投票未選択)
                Else
                    AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF代理投票済未選択)
                End If
                bolRt = False
            End If
        End If

        '対象選挙の1行目を元に代理補助者を決定する。
        If bolRt Then
            ' The deputy fields are cleared first so the check below can tell whether
            ' AcceptGetDeputy set any of them, with the first election's reason and names passed
            ' as defaults. If all three stay Nothing, nothing is written even when the call
            ' returned True.
            DeputyCode = Nothing
            DeputyName(0) = Nothing
            DeputyName(1) = Nothing
            bolRt = AcceptGetDeputy(Me, "3", False, _
                    wstrDeputyReason, wstrDeputy1Name, wstrDeputy2Name)
            If (DeputyCode Is Nothing) AndAlso _
                (DeputyName(0) Is Nothing) AndAlso (DeputyName(1) Is Nothing) Then
                bolRt = False
            End If
        End If

        '対象選挙の投票情報を更新する。
        If bolRt Then
            ' In common mode 投票方法 is not forced to "3" through arSet; it is chosen below from the
            ' deputy reason instead.
            Dim arSet As New ArrayList
            If Not updateDeputy_IsSetCommon() Then
                '投票方法
                arSet.Add(New String() {"投票方法", GetSqlStringValue("3")})
            End If
            Dim aryEdit As New ArrayList
            If Not isUseDeputyList Then
                If DeputyCode IsNot Nothing Then
                    aryEdit.Add(New String() {"代理事由", GetSqlStringValue(DeputyCode)})
                End If
                If Not (DeputyName(0) Is Nothing) Then
                    aryEdit.Add(New String() {"代理補助者氏名１", GetSqlStringValue(DeputyName(0))})
                End If
                If Not (DeputyName(1) Is Nothing) Then
                    aryEdit.Add(New String() {"代理補助者氏名２", GetSqlStringValue(DeputyName(1))})
                End If
                ' Common mode: when at least one deputy field was set, a non-empty DeputyCode
                ' writes "3" and an empty one writes "1". For example, DeputyCode = "" with a name
                ' entered still adds 代理事由 but gives "1".
                If updateDeputy_IsSetCommon() Then
                    If (aryEdit.Count > 0) Then
                        If Not String.IsNullOrEmpty(DeputyCode) Then
                            aryEdit.Add(New String() {"投票方法", GetSqlStringValue("3")})
                        Else
                            aryEdit.Add(New String() {"投票方法", GetSqlStringValue("1")})
                        End If
                    End If
                End If
                bolRt = AcceptUpdateData(lSelectRow, aryEdit, arSet)
            Else
                ' With a deputy list, one ArrayList of column pairs is built per DeputyList entry
                ' and passed as the fifth argument, with the second argument Nothing. The same
                ' "3"/"1" rule applies to each entry in common mode.
                Dim Edit As New List(Of ArrayList)
                Dim i0 As Integer
                For i0 = 0 To DeputyList.Count() - 1
                    Dim aryEdit0 As New ArrayList
                    If updateDeputy_IsSetCommon() Then
                        If Not String.IsNullOrEmpty(DeputyList(i0).DeputyReason) Then
                            aryEdit0.Add(New String() {"投票方法", GetSqlStringValue("3")})
                        Else
                            aryEdit0.Add(New String() {"投票方法", GetSqlStringValue("1")})
                        End If

                    End If
                    aryEdit0.Add(New String() {"代理事由", GetSqlStringValue(DeputyList(i0).DeputyReason)})
                    aryEdit0.Add(New String() {"代理補助者氏名１", GetSqlStringValue(DeputyList(i0).Deputy1Name)})
                    aryEdit0.Add(New String() {"代理補助者氏名２", GetSqlStringValue(DeputyList(i0).Deputy2Name)})
                    Edit.Add(aryEdit0)
                Next
                bolRt = AcceptUpdateData(lSelectRow, Nothing, arSet, Nothing, Edit)
            End If
            aryEdit.Clear()
            arSet.Clear()
            aryEdit = Nothing
            arSet = Nothing
        End If

        lSelectRow.Clear()
        lSelectRow = Nothing
        If bolRt Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF受付完了代理)
        End If
        ' Restores the cursor and re-enables the form on every path that got past the initial
        ' checks.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        Return bolRt
    End Function

    ''' <summary>
    ''' Common mode needs both FormIndexOperate.Is代理投票登録 for Me.Index and the AcceptDeputySetCommon
    ''' system setting. The check is repeated at each call rather than stored.
    ''' </summary>
    Private Function updateDeputy_IsSetCommon() As Boolean
        Return (FormIndexOperate.Is代理投票登録(Me.Index) _
                AndAlso AppGlobal.System.AcceptDeputySetCommon)
    End Function

    ''' <summary>
    ''' Asks for confirmation, then rewrites the vote method, reason and deputy columns of the
    ''' uncancelled vote rows for every checked election. On success it sets IsAccept and refreshes
    ''' the form. It is overridable, so a derived form may replace it.
    ''' </summary>
    Protected Overridable Function updateVote() As Boolean
        If State <> FormAcceptStateKind.DATA Then Return False
        If DataVoteInfo.Rows.Count < 1 Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF選挙未選択)
            Return False
        End If
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Dim bolRt As Boolean

        bolRt = True
        Dim lSelectRow As New ArrayList
        Dim i, lngElectID As Integer
        Dim wstrSQL As String
        Dim wResult() As DataRow

        '対象選挙の全行
        DgvElectionList.CommitEdit(Nothing)

        For i = 0 To DgvElectionList.Rows.Count - 1
            If DirectCast(DgvElectionList.Rows(i).Cells(0).Value, Boolean) Then
                lngElectID = ElectionState(i).Election.ID
                wstrSQL = "[選挙ID]=" & lngElectID.ToString & _
                    " AND [取消日時] IS NULL"
                Try
                    '対象選挙に紐づく投票行を全て抽出
                    wResult = DataVoteInfo.Select(wstrSQL)
                    ' Unlike updateDeputy, the vote method is not checked here; any uncancelled
                    ' row is enough.
                    If wResult.Length < 1 Then
                        AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF取消投票未実行)
                        bolRt = False
                    End If
                    If bolRt Then
                        lSelectRow.Add(CInt(i))
                    End If
                    wResult = Nothing
                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "投票情報の確認中にエラーが発生しました。", ex, wstrSQL)
                    bolRt = False
                End Try
                If Not bolRt Then Exit For
            End If
        Next

        If bolRt Then
            If lSelectRow.Count < 1 Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF取消投票未実行)
                bolRt = False
            End If
        End If

        If bolRt Then
            ' Declining the prompt returns False with no message and no update.
            bolRt = ShowQuestionBox(Me, "投票情報の修正を行いますか？", False)
        End If

        If bolRt Then
            ' VoteReason and VoteWay are written only when set; Nothing leaves those columns
            ' unchanged.
            Dim arSet As New ArrayList
            If Not (VoteReason Is Nothing) Then
                arSet.Add(New String() {"投票事由", GetSqlStringValue(VoteReason)})
            End If
            If Not (VoteWay Is Nothing) Then
                arSet.Add(New String() {"投票方法", GetSqlStringValue(VoteWay)})
            End If
            Dim isSkip As Boolean = False
            ' With method "3", DeputyCode and both names are copied when DeputyCode is non-empty,
            ' or the per-election DeputyList is used when isUseDeputyList is set. Any other
            ' non-Nothing method writes SQL NULL into the three deputy columns, so changing from
            ' "3" to "1" clears the helper names. When VoteWay is Nothing, the deputy columns stay
            ' untouched.
            If "3".Equals(VoteWay) Then   '代理時
                If Not (DeputyCode Is Nothing) Then
                    If Me.isUseDeputyList Then
                        isSkip = True
                    Else
                        If DeputyCode.Length > 0 Then
                            arSet.Add(New String() {"代理事由", GetSqlStringValue(DeputyCode)})
                            arSet.Add(New String() {"代理補助者氏名１", GetSqlStringValue(DeputyName(0))})
                            arSet.Add(New String() {"代理補助者氏名２", GetSqlStringValue(DeputyName(1))})
                        End If
                    End If
                End If
            ElseIf VoteWay IsNot Nothing Then
                arSet.Add(New String() {"代理事由", "NULL"})
                arSet.Add(New String() {"代理補助者氏名１", "NULL"})
                arSet.Add(New String() {"代理補助者氏名２", "NULL"})
            End If
            Dim lWhere As New ArrayList
            ' lWhere is passed empty to both update paths.
            If Not isSkip Then
                bolRt = AcceptUpdateData(lSelectRow, arSet, lWhere)
            Else
                bolRt = AcceptUpdateDataListDeputy(lSelectRow, arSet, lWhere)
            End If
            arSet.Clear()
            lWhere.Clear()
            arSet = Nothing
            lWhere = Nothing
        End If
        lSelectRow.Clear()
        lSelectRow = Nothing
        If bolRt Then
            ShowInformationBox(Me, "投票情報を更新しました。")
        End If
        ' IsAccept, refreshShow and SetDefaultSearchFocus run only after a successful update.
        If bolRt Then
            IsAccept = True
            refreshShow()
            SetDefaultSearchFocus()
        End If
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        Return bolRt
    End Function

    ''' <summary>
    ''' Fills the caller's list with one entry per checked election and returns True if at least one
    ''' was added. In 受付 processing every checked election is added, even without a vote row, and
    ''' then only its index, ID and name are set. In other kinds only elections with an uncancelled
    ''' vote row are added, with deputy fields copied from the first row.
    ''' </summary>
    Private Function SetListDeputyData(ByVal wDeputyList As List(Of AcceptAddListDeputy.stMyVoteInfo)) As Boolean
        Dim bolRt As Boolean = False
        ' The list is cleared up front, so a False return leaves it empty.
        wDeputyList.Clear()

        Dim index As Integer
        Dim lngElectID As Integer        '投票対象選挙
        Dim wstrSQL As String            'SQL
        For index = 0 To Me.DgvElectionList.Rows.Count - 1
            lngElectID = ElectionState(index).Election.ID
            wstrSQL = "[選挙ID]=" & lngElectID.ToString & _
                " AND [取消日時] IS NULL"
            Try
                Dim wResult() As DataRow = Nothing '投票情報
                Dim bolSelect As Boolean
                If DirectCast(DgvElectionList.Rows(index).Cells(0).Value, Boolean) Then
                    '対象選挙に紐づく投票行を全て抽出
                    wResult = DataVoteInfo.Select(wstrSQL)

                    ' An empty or missing result means the election has no uncancelled vote.
                    bolSelect = If(IsNothing(wResult) OrElse wResult.Length < 1, False, True)

                    Dim bolResult As Boolean = False
                    Select Case Me.FormProcessingKind
                        Case ProcessingKind.受付
                            bolResult = True
                        Case Else
                            bolResult = bolSelect
                    End Select

                    If bolResult Then
                        Dim wVoteInfo As AcceptAddListDeputy.stMyVoteInfo = New AcceptAddListDeputy.stMyVoteInfo
                        wVoteInfo.ElectionIndex = index
                        wVoteInfo.ElectionID = lngElectID
                        wVoteInfo.ElectionName = ElectionState(index).Election.Name
                        If bolSelect Then       '投票済の場合のみ
                            wVoteInfo.DeputyReason = GetString(wResult(0)("代理事由"))
                            wVoteInfo.Deputy1Name = GetString(wResult(0)("代理補助者氏名１"))
                            wVoteInfo.Deputy2Name = GetString(wResult(0)("代理補助者氏名２"))
                        End If
                        wDeputyList.Add(wVoteInfo)
                        bolRt = True
                    End If
                End If
                wResult = Nothing
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "投票情報の確認中にエラーが発生しました。", ex, wstrSQL)
                ' An error stops the scan but keeps the entries already added and returns bolRt as
                ' it stood, so True can still cover only the earlier elections.
                Exit For
            End Try
        Next
        Return bolRt
    End Function

    ''' <summary>
    ''' Builds one column list per DeputyList entry: the shared pairs from aryEditList come first,
    ''' then that entry's reason and two names. Empty strings become Nothing before
    ''' GetSqlStringValue, so an empty value and Nothing are treated alike. The lists go to
    ''' AcceptUpdateData as the fifth argument, with the second argument Nothing.
    ''' </summary>
    Protected Function AcceptUpdateDataListDeputy(ByVal arySelectRow As ArrayList, _
                                                    ByVal aryEditList As ArrayList, _
                                                    ByVal aryWhereList As ArrayList) As Boolean
        Dim Edit As New List(Of ArrayList)
        Dim i0 As Integer = 0
        Dim Rt As Boolean
        For i0 = 0 To DeputyList.Count() - 1
            Dim aryEdit0 As New ArrayList
            ' CType does not copy the arrays, so every per-entry list shares the same pair arrays
            ' from aryEditList.
            For Each s As Object In aryEditList
                aryEdit0.Add(CType(s, String()))
            Next
            aryEdit0.Add(New String() {"代理事由", GetSqlStringValue(EmptyToNothing(DeputyList(i0).DeputyReason))})
            aryEdit0.Add(New String() {"代理補助者氏名１", GetSqlStringValue(EmptyToNothing(DeputyList(i0).Deputy1Name))})
            aryEdit0.Add(New String() {"代理補助者氏名２", GetSqlStringValue(EmptyToNothing(DeputyList(i0).Deputy2Name))})
            Edit.Add(aryEdit0)
        Next
        Rt = AcceptUpdateData(arySelectRow, Nothing, aryWhereList, Nothing, Edit)
        Edit.Clear()
        Edit = Nothing
        Return Rt
    End Function

    Private Function EmptyToNothing(ByVal strValue As String) As String
        ' In VB, Nothing = String.Empty is True, so both Nothing and "" return Nothing; any other
        ' string is returned unchanged.
        If strValue = String.Empty Then
            Return Nothing
        Else
            Return strValue
        End If
    End Function

    '選挙一覧の拡大縮小
    Private Sub wideElectionList(ByRef bolWide As Boolean)
        ' Wide mode hides PnlAccept and stretches the grid to the narrow button's left edge;
        ' OnWideElectionList is called in both branches after the panel's visibility changes.
        If bolWide Then
            PnlAccept.Visible = False
            DgvElectionList.Width = BtnElectionListNarrow.Left - DgvElectionList.Left
            OnWideElectionList(bolWide)
            BtnElectionListWide.Visible = False
        Else
            PnlAccept.Visible = True
            OnWideElectionList(bolWide)
            ' When AppGlobal.System is Nothing or the wide button is disabled by setting, the grid
            ' also covers the wide button, which is hidden. For example, with grid Left 10, button
            ' Left 500 and Width 40, the width is 530 instead of 490.
            If Not AppGlobal.System Is Nothing _
                AndAlso AppGlobal.System.AcceptWideButtonEnabled Then
                DgvElectionList.Width = BtnElectionListWide.Left - DgvElectionList.Left
            Else
                DgvElectionList.Width = BtnElectionListWide.Left + BtnElectionListWide.Width - _
                    DgvElectionList.Left
                BtnElectionListWide.Visible = False
            End If
            BtnElectionListNarrow.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Takes the write lock by creating a file named like the master .mdb with .txt in place of
    ''' .mdb, for example master.mdb gives master.txt. FIXED_FLG is 1 only for a MdbJetDouble
    ''' database in the AliveSub state, and it is passed to GetConnectionStringMdb.
    ''' </summary>
    Protected Overridable Function ExclusionCheckStart() As Boolean
        Dim FIXED_FLG As Integer = 0
        If AppGlobal.DB IsNot Nothing Then
            If AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                If AppGlobal.DB.OperateState = DatabaseOperateState.AliveSub Then
                    FIXED_FLG = 1
                End If
            End If
        End If
        'マスタＤＢがテキストファイル排他制御開始
        Dim strMdb As String = AppGlobal.DB.GetConnectionStringMdb(FIXED_FLG, False).DataSource
        Dim strDir As String = strMdb.Replace(".mdb", ".txt")

        ' Each pass either takes the lock and returns True, or gives up after the wait and
        ' returns False; an exception while the file exists, such as another terminal creating
        ' it first, starts the pass again, and any other exception returns False.
        Do
            ' FileMode.CreateNew throws rather than overwrites if the file appeared after the Dir
            ' check, so only one creator succeeds.
            Try
                '排他チェック
                If Dir(strDir) = "" Then
                    '存在しない場合、作成を行う
                    ' ファイルを作成して開いて編集する
                    Dim sw As New IO.StreamWriter( _
                        New IO.FileStream(strDir, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite, IO.FileShare.Read))
                    ' システムキー
                    sw.Write("1")
                    ' ストリームを閉じる
                    sw.Close()
                    sw.Dispose()
                    Return True
                Else
                    '存在する場合、ファイルを削除するまで待つ
                    Dim i As Integer = 0
                    ' Polls up to 20 times at 300 ms, about 6 seconds, for the holder to delete
                    ' the file. After that the user is told to press the forced-removal button and
                    ' False is returned.
                    Do While True
                        If Dir(strDir) = "" Then
                            Exit Do
                        Else
                            If i < 20 Then
                                Threading.Thread.Sleep(300)
                                i += 1
                            Else
                                '排他失敗
                                ShowErrorBox(AppGlobal.User, "排他チェックに失敗しました。" & _
                                                        "↓投票情報の書込みが出来ませんでした。" & _
                                                        "↓強制排他削除ボタンを押してください。" & _
                                                        "↓排他開始")
                                Return False
                            End If
                        End If
                    Loop
                    ' ファイルを作成して開いて編集する
                    Dim sw As New IO.StreamWriter( _
                        New IO.FileStream(strDir, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite, IO.FileShare.Read))
                    ' システムキー
                    sw.Write("1")
                    ' ストリームを閉じる
                    sw.Close()
                    sw.Dispose()
                    Return True
                End If
            Catch ex As Exception
                '作成に失敗した場合は再試行する
                If Not IO.File.Exists(strDir) Then
                    ' Reached only when creation failed while no file exists, so retrying would
                    ' not help.
                    ShowErrorBox(AppGlobal.User, "排他チェックに失敗しました。", ex, strDir)
                    Return False
                End If
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Releases the lock by deleting the marker file and should follow a successful
    ''' ExclusionCheckStart. If the file is already gone, the same text as a failed start is shown,
    ''' ending in 排他終了 instead of 排他開始.
    ''' </summary>
    Protected Overridable Sub ExclusionCheckEnd()
        Dim FIXED_FLG As Integer = 0
        If AppGlobal.DB IsNot Nothing Then
            If AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                If AppGlobal.DB.OperateState = DatabaseOperateState.AliveSub Then
                    FIXED_FLG = 1
                End If
            End If
        End If
        'マスタＤＢがテキストファイル排他制御解除
        Dim strMdb As String = AppGlobal.DB.GetConnectionStringMdb(FIXED_FLG, False).DataSource
        Dim strDir As String = strMdb.Replace(".mdb", ".txt")

        '排他チェック
        If Dir(strDir) <> "" Then
            Kill(strDir)
            System.Windows.Forms.Application.DoEvents()
        Else
            '排他失敗
            ShowErrorBox(AppGlobal.User, "排他チェックに失敗しました。" & _
                                    "↓投票情報の書込みが出来ませんでした。" & _
                                    "↓強制排他削除ボタンを押してください。" & _
                                    "↓排他終了")
        End If
    End Sub

    ''' <summary>
    ''' When BA7NCooperation is on, the timer stops before CheckBA7N, so this timer triggers only
    ''' one connection attempt. When it is off, the timer keeps ticking and does nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If AppGlobal.Terminal.BA7NCooperation Then
            Timer1.Stop()
            CheckBA7N()
        End If

    End Sub

    ''' <summary>
    ''' 交付機とのUSB通信をOnlineにします。Onlineにならない場合は再度オープンして通信を開始します。
    ''' </summary>
    Public Function CheckBA7N() As Integer
        ' Opens the interface and sets mode 1, online per the code's note. A ModeSetting failure
        ' here is returned at once and the first IfOpen result is ignored. If the status read
        ' fails, the open and online steps are repeated with logging and the status is read again.
        ' It returns 0 on success or the failing step's code.
        Dim iRtn As Integer = Integer.MinValue
        Dim iRtn2 As Integer = Integer.MinValue
        Dim inMode As New clsBa7nIf.T_MODE

        ' USB I/F オープン 
        iRtn = clsGlobal.g_Ba7n.IfOpen()
        ' 運転モード設定 オンライン
        inMode.m_Mode = 1
        iRtn2 = clsGlobal.g_Ba7n.ModeSetting(inMode)
        If iRtn2 <> 0 Then
            Return iRtn2
        End If

        '現在の状態を取得する(変化があれば通知される。)
        iRtn = GetStatus()
        If iRtn = 0 Then

        Else
            ' Port オープン
            iRtn = clsGlobal.g_Ba7n.IfOpen()
            clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N USB I/Fオープン処理=" + iRtn.ToString())
            If iRtn <> 0 Then
                Return iRtn
            End If

            ' 運転モード設定 オンライン
            inMode.m_Mode = 1
            iRtn = clsGlobal.g_Ba7n.ModeSetting(inMode)
            clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "モード設定(Online)=" + iRtn.ToString())

            If iRtn = 0 Then
                '現在の状態を取得する(変化があれば通知される。)
                iRtn = GetStatus()
                If iRtn = 0 Then
                    '状態表示
                    NormalGuidance()
                End If
            End If
        End If
        Return iRtn
    End Function

    ''' <summary>
    ''' 現在の状態を取得します
    ''' </summary>
    Public Function GetStatus() As Integer
        Dim iRtn As Integer

        ' GetStatus2 fills m_Status, which IsBusy reads. On error the label shows m_ErrGuide1 and
        ' BtnAccept is left as it was.
        iRtn = clsGlobal.g_Ba7n.GetStatus2(m_Status)
        If iRtn = 0 Then
            NormalGuidance()
        Else
            Me.LblStateBar.Text = m_ErrGuide1
        End If
        Return iRtn
    End Function

    ''' <summary>
    ''' 通常のガイダンスを表示します
    ''' </summary>
    Public Sub NormalGuidance()
        ' BtnAccept is toggled only when button acceptance is allowed and an enabled voter is
        ' loaded; otherwise only the label changes. DoEvents lets the label repaint at once.
        If IsBusy() Then
            Me.LblStateBar.Text = m_GuideBusy       '用紙取り出し待ち
            If Me.isCanAcceptButtonClick Then
                If (Me.VoterState IsNot Nothing) AndAlso Me.VoterState.IsVoterEnabled Then
                    Me.BtnAccept.Enabled = False    '待ち時間
                End If
            End If
        Else
            Me.LblStateBar.Text = m_GuideAuto       '準備可
            If Me.isCanAcceptButtonClick Then
                If (Me.VoterState IsNot Nothing) AndAlso Me.VoterState.IsVoterEnabled Then
                    Me.BtnAccept.Enabled = True    '準備可
                End If
            End If
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' エラーのガイダンスを表示します
    ''' </summary>
    ''' <param name="msg"></param>
    Private Sub ErrGuidance(ByVal msg As String)
        ' Sets the delivery-wait flag, logs msg as an error and sets m_ErrGuideTimer to 5000.
        m_WaitDeliver = True
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.ERR, msg)
        m_ErrGuideTimer = 5000
    End Sub


    ''' <summary>
    ''' 男女交付を行います
    ''' </summary>
    ''' <param name="sex">0：男交付、それ以外：女交付</param>
    Public Sub DeliverProc(ByVal sex As Integer)
        ' Action code 2 is sent for sex 0 and 4 for any other value, so both 1 and -1 give 4. On a
        ' zero result m_WaitDeliver is set and a 3-second timer is started to clear it. That timer
        ' is created and wired once, then reused.
        Dim iRtn As Integer
        Dim msg As String = ""
        m_Action.m_Action = 0
        If sex = 0 Then
            m_Action.m_Action = 2
            msg = "男交付"
        Else
            m_Action.m_Action = 4
            msg = "女交付"
        End If

        iRtn = clsGlobal.g_Ba7n.Action(m_Action)
        clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, msg + "(" + iRtn.ToString() + ")")
        If iRtn = 0 Then
            m_WaitDeliver = True
            If m_WiatBusyTimer Is Nothing Then
                m_WiatBusyTimer = New Windows.Forms.Timer()
                AddHandler m_WiatBusyTimer.Tick, AddressOf Me.WiatBusyTimer
                m_WiatBusyTimer.Interval = 3000
            End If
            m_WiatBusyTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Works as a single shot: it stops itself and clears m_WaitDeliver 3 seconds after a
    ''' successful action.
    ''' </summary>
    Private Sub WiatBusyTimer(ByVal sender As Object, ByVal e As EventArgs)
        m_WiatBusyTimer.Stop()
        m_WaitDeliver = False
    End Sub


    ''' <summary>
    ''' 交付機がBUSY中の場合Trueを返す。
    ''' </summary>
    Public Function IsBusy() As Boolean
        ' Busy when either of the two low bits of m_Status1 is set, so 1, 2 or 3 are busy and 4 is
        ' not. m_Status is only as recent as the last GetStatus. Seeing busy also clears
        ' m_WaitDeliver.
        Dim bRtn As Boolean = False

        If (m_Status.m_Status1 And 3) <> 0 Then
            m_WaitDeliver = False
            bRtn = True
        End If

        Return bRtn
    End Function

    ''' <summary>
    ''' Returns ctl1 when it is visible, otherwise ctl2 without checking ctl2's visibility; ctl1
    ''' must not be Nothing.
    ''' </summary>
    Private Function GetVisibleControl(ByVal ctl1 As Control, ByVal ctl2 As Control) As Control
        If ctl1.Visible Then
            Return ctl1
        Else
            Return ctl2
        End If
    End Function

End Class
