' Fills the acceptance form's election grid and its number text boxes from voter and vote data
' that have already been fetched. showDataElection builds one grid row per election state. It
' turns codes into display text through the master code arrays, and it picks dates and places from
' the vote record according to each election's vote state. It then enables the rows and may
' preselect a default election. showDataNumbers writes the polling district code, the barcode
' numbers, the execution day and the town name into the form's controls. Each function catches any
' exception, shows an error box and returns False.
Option Compare Text
Option Strict On
Option Explicit On

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    ''' <summary>
    ''' Returns False if building the rows or SetElectionEnabled fails, and in that case the grid is
    ''' left empty. An intDefaultID of Integer.MinValue means no default election is preselected.
    ''' </summary>
    Private Function showDataElection(ByRef staVoter As InfoVoterState, ByRef staElections As InfoElectionState(), ByRef datVoteInfo As DataTable, ByRef intDefaultID As Integer) As Boolean
        Dim bolResult As Boolean = True

        DgvElectionList.Rows.Clear()
        ' Scroll bars stay hidden while rows are added and are set back to Both at the end,
        ' whether or not the build succeeded.
        DgvElectionList.ScrollBars = ScrollBars.None

        Try
            For intIdx As Integer = 0 To staElections.Length - 1
                ' Each row is an Object array sized to the grid's column count, so Rows.Add gets a
                ' value for every cell. Checkbox columns start as False and all other columns as
                ' an empty string. Column 0 is the selection checkbox, column 2 the election ID
                ' and column 3 its name.
                Dim objRow(DgvElectionList.Columns.Count - 1) As Object
                For intCol As Integer = 0 To objRow.Length - 1
                    If TypeOf DgvElectionList.Columns(intCol) Is DataGridViewCheckBoxColumn Then
                        objRow(intCol) = False
                    Else
                        objRow(intCol) = String.Empty
                    End If
                Next

                objRow(0) = False
                objRow(3) = staElections(intIdx).Election.Name
                objRow(2) = staElections(intIdx).Election.ID

                ' The lookup scans the master array from the start and uses the first entry whose
                ' Code matches. If the kind is empty or no entry matches, the cell keeps its empty
                ' default.
                If Not String.IsNullOrEmpty(staElections(intIdx).AcceptKind) Then
                    For intKind As Integer = 0 To Mst受付区分コード.Length - 1
                        If staElections(intIdx).AcceptKind.Equals(Mst受付区分コード(intKind).Code) Then
                            objRow(4) = Mst受付区分コード(intKind).Text
                            Exit For
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(staElections(intIdx).AcceptWay) Then
                    For intWay As Integer = 0 To Mst投票方法コード.Length - 1
                        If staElections(intIdx).AcceptWay.Equals(Mst投票方法コード(intWay).Code) Then
                            objRow(9) = Mst投票方法コード(intWay).Text
                            Exit For
                        End If
                    Next
                End If

                ' Only this election's vote records with no cancellation time are used, and only
                ' the first match is read. If there is none, columns 5 to 14 stay empty while the
                ' accept kind and way cells are still filled.
                Dim datRows As DataRow() = datVoteInfo.Select("[選挙ID]=" & staElections(intIdx).Election.ID.ToString() & " AND [取消日時] IS NULL")
                If datRows.Length > 0 Then
                    Dim strCode As String = GetString(datRows(0)("投票事由"))
                    If Not String.IsNullOrEmpty(strCode) Then
                        For intReason As Integer = 0 To Mst投票事由コード.Length - 1
                            If strCode.Equals(Mst投票事由コード(intReason).Code) Then
                                objRow(8) = Mst投票事由コード(intReason).Text
                                Exit For
                            End If
                        Next
                    End If

                    objRow(10) = GetString(datRows(0)("投票立会人１"))
                    objRow(11) = GetString(datRows(0)("投票立会人２"))

                    strCode = GetString(datRows(0)("代理事由"))
                    If Not String.IsNullOrEmpty(strCode) Then
                        For intProxy As Integer = 0 To Mst代理事由コード.Length - 1
                            If strCode.Equals(Mst代理事由コード(intProxy).Code) Then
                                objRow(12) = Mst代理事由コード(intProxy).Text
                                Exit For
                            End If
                        Next
                    End If

                    objRow(13) = GetString(datRows(0)("代理補助者氏名１"))
                    objRow(14) = GetString(datRows(0)("代理補助者氏名２"))

                    '交付日
                    Dim datDay As Date = Date.MinValue
                    ' The issue date goes in column 6 for the issued and accepted states and their
                    ' invalid variants. For a returned ballot it is shown only when the accept
                    ' kind does not start with '0'. Date.MinValue means no date, so nothing is
                    ' written.
                    Select Case staElections(intIdx).VoteState
                        Case VoteStateKind.交付, VoteStateKind.受理, VoteStateKind.交付無効, VoteStateKind.受理無効
                            datDay = GetDate(datRows(0)("不在交付日"))
                        Case VoteStateKind.返票
                            If staElections(intIdx).AcceptKind(0) <> "0"c Then
                                datDay = GetDate(datRows(0)("不在交付日"))
                            End If
                    End Select
                    If datDay > Date.MinValue Then
                        objRow(6) = AppGlobal.Format.ToJP(datDay, FORMAT_DAY_TABLE, EraNameTextKind.UPPER)
                    End If

                    '受理日・投票日
                    datDay = Date.MinValue
                    ' Column 5 holds the acceptance date for the accepted states and the vote date
                    ' for early and same-day voting. For returned or refused states it holds the
                    ' acceptance date, unless the accept kind starts with '0', in which case the
                    ' vote date is used.
                    Select Case staElections(intIdx).VoteState
                        Case VoteStateKind.受理, VoteStateKind.受理無効
                            datDay = GetDate(datRows(0)("不在受理日"))
                        Case VoteStateKind.期日前, VoteStateKind.当日
                            datDay = GetDate(datRows(0)("投票日"))
                        Case VoteStateKind.返票, VoteStateKind.拒否
                            If staElections(intIdx).AcceptKind(0) <> "0"c Then
                                datDay = GetDate(datRows(0)("不在受理日"))
                            Else
                                datDay = GetDate(datRows(0)("投票日"))
                            End If
                    End Select
                    If datDay > Date.MinValue Then
                        objRow(5) = AppGlobal.Format.ToJP(datDay, FORMAT_DAY_TABLE, EraNameTextKind.UPPER)
                    End If

                    '場所
                    Dim strPlace As String = Nothing
                    ' The place goes in column 7. For a refused vote the place is written straight
                    ' into the cell while strPlace stays Nothing, so the check below does not
                    ' overwrite it. For a returned ballot, the same-day accept kind uses the
                    ' returned polling station and any other kind uses the returned acceptance
                    ' place.
                    Select Case staElections(intIdx).VoteState
                        Case VoteStateKind.交付, VoteStateKind.交付無効
                            strPlace = GetString(datRows(0)("不在交付場所T"))
                        Case VoteStateKind.受理, VoteStateKind.受理無効
                            strPlace = GetString(datRows(0)("不在受理場所T"))
                        Case VoteStateKind.期日前
                            strPlace = GetString(datRows(0)("投票受付場所T"))
                        Case VoteStateKind.当日
                            strPlace = GetString(datRows(0)("投票投票所T"))
                        Case VoteStateKind.返票
                            If staElections(intIdx).AcceptKind.Equals(CODE_受付区分_当日) Then
                                strPlace = GetString(datRows(0)("返票投票所T"))
                            Else
                                strPlace = GetString(datRows(0)("返票受付場所T"))
                            End If
                        Case VoteStateKind.拒否
                            If staElections(intIdx).AcceptKind.Equals(CODE_受付区分_当日) Then
                                objRow(7) = GetString(datRows(0)("投票投票所T"))
                            Else
                                objRow(7) = GetString(datRows(0)("投票受付場所T"))
                            End If
                    End Select
                    ' An empty place leaves the cell at its empty-string default.
                    If Not String.IsNullOrEmpty(strPlace) Then
                        objRow(7) = strPlace
                    End If
                End If

                DgvElectionList.Rows.Add(objRow)
            Next
        Catch ex As Exception
            ' Any exception stops the loop, so no further rows are added. The rows added so far
            ' are cleared below because bolResult becomes False.
            ShowErrorBox(AppGlobal.User, "検索結果の表示中にエラーが発生しました。", ex)
            bolResult = False
        End Try

        If bolResult Then
            ' Enabling runs only after every row exists, because it works on the complete grid for
            ' the same election states.
            bolResult = SetElectionEnabled(TxtAcceptCheckDay, True, staVoter, staElections)
        End If

        If bolResult And AcceptNeedSelectElection Then
            ' When SEARCH_DEFAULT_SELECT is off and a default ID was given, only that election's
            ' checkbox is ticked. If the matching election's ShowEnabledState is False, the loop
            ' exits and nothing is ticked.
            changeElectionListSelect(SEARCH_DEFAULT_SELECT, staElections)
            If Not SEARCH_DEFAULT_SELECT And Not (intDefaultID = Integer.MinValue) Then
                For intIdx As Integer = 0 To staElections.Length - 1
                    If staElections(intIdx).Election.ID = intDefaultID Then
                        If Not staElections(intIdx).ShowEnabledState Then
                            Exit For
                        End If
                        ' Grid row intIdx matches staElections(intIdx) because the rows were added
                        ' in array order.
                        DgvElectionList(0, intIdx).Value = True
                        Exit For
                    End If
                Next
            End If
        End If

        If Not bolResult Then
            ' Removes any partly built rows, and also the full row set when SetElectionEnabled
            ' returned False.
            DgvElectionList.Rows.Clear()
        End If

        DgvElectionList.ScrollBars = ScrollBars.Both

        Return bolResult
    End Function

    ''' <summary>
    ''' On an exception it shows the error box and returns False. Controls that were set before the
    ''' error keep their new values.
    ''' </summary>
    Private Function showDataNumbers(ByRef datVoter As DataRow) As Boolean
        Dim bolResult As Boolean = True
        Dim intValue As Integer
        Dim datExecute As Date
        Dim intLength As Integer
        Dim strExecute As String
        Dim strTownName As String

        Try
            ' The code is left-padded with zeros to the configured digit count, so "12" with 4
            ' digits becomes "0012".
            TxtPollsCode.Text = GetString(datVoter("投票区コード")).PadLeft(MstConstituency.DigitCodePolls, "0"c)

            ' Barcode items and their number formats are paired by index, so the item's position
            ' in Mstバーコード項目 decides which format is used. Negative values leave that box
            ' unchanged.
            For intIdx As Integer = 0 To Mstバーコード項目.Length - 1
                Select Case Mstバーコード項目(intIdx)
                    Case BarcodeItemKind.簿冊番号
                        intValue = GetInteger(datVoter("簿冊番号"))
                        If intValue >= 0 Then
                            TxtBookNum.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intIdx))
                        End If
                    Case BarcodeItemKind.頁番号
                        intValue = GetInteger(datVoter("頁番号"))
                        If intValue >= 0 Then
                            TxtPageNum.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intIdx))
                        End If
                    Case BarcodeItemKind.行番号
                        intValue = GetInteger(datVoter("行番号"))
                        If intValue >= 0 Then
                            TxtLineNum.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intIdx))
                        End If
                    Case BarcodeItemKind.性別コード
                        intValue = GetInteger(datVoter("性別"))
                        If intValue >= 0 Then
                            TxtSexCode.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intIdx))
                        End If
                    Case BarcodeItemKind.執行日ID
                        intValue = GetInteger(datVoter("執行日ID"))
                        If intValue >= 0 Then
                            TxtExeDayID.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intIdx))
                        End If
                End Select
            Next

            ' The GG setting formats the day as 8 characters, and the JP setting uses 7 characters
            ' with a numeric era. The result is then fitted to AcceptPlaceExecuteDay. If the
            ' lengths are equal it is used as is, and a wider setting left-pads it with zeros: an
            ' 8-character value with a width of 10 gains two leading zeros. A narrower positive
            ' setting keeps only the rightmost characters, so a width of 6 drops the first two. A
            ' zero or negative setting writes nothing.
            If AppGlobal.System.AcceptExecuteDay <> AcceptExecuteDayKind.NONE Then
                datExecute = GetDate(datVoter("執行日"))
                If datExecute <> Date.MinValue Then
                    strExecute = String.Empty
                    intLength = 0
                    Select Case AppGlobal.System.AcceptExecuteDay
                        Case AcceptExecuteDayKind.GG
                            strExecute = AppGlobal.Format.ToGG(datExecute, "yyyyMMdd")
                            intLength = 8
                        Case AcceptExecuteDayKind.JP
                            strExecute = AppGlobal.Format.ToJP(datExecute, "gyyMMdd", EraNameTextKind.NUMBER)
                            intLength = 7
                    End Select
                    Select Case AppGlobal.System.AcceptPlaceExecuteDay
                        Case intLength
                            TxtExecuteDay.Text = strExecute
                        Case Is > intLength
                            TxtExecuteDay.Text = strExecute.PadLeft(AppGlobal.System.AcceptPlaceExecuteDay, "0"c)
                        Case Is > 0
                            TxtExecuteDay.Text = strExecute.Substring(strExecute.Length - AppGlobal.System.AcceptPlaceExecuteDay)
                    End Select
                End If
            End If

            ' The town name label is replaced only when column 項目２ is non-empty, otherwise its
            ' previous text remains.
            If AppGlobal.System.AcceptShowTownName Then
                strTownName = GetString(datVoter("項目２"))
                If Not String.IsNullOrEmpty(strTownName) Then
                    LblTownName.Text = strTownName
                End If
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "検索結果の表示中にエラーが発生しました。", ex)
            bolResult = False
        End Try

        Return bolResult
    End Function
End Class
