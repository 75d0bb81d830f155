Option Compare Text
Option Strict Off
Option Explicit On
Imports ExcelCreator
Imports System.Windows.Forms
Imports Mirenia.AppFunction
Imports Mirenia.BusinessLogic
Imports Mirenia.DataBaseAccess
Partial Public Class FormBasisAcceptBase
	Inherits FormBasisContents
#Region "フィールド"
#End Region
    ''' <summary>
    ''' Builds the seven text lines of one label. Line i takes the item Mstラベル出力項目(i), then the item
    ''' Mstラベル出力項目追記(i). When both give text they are joined with a space; otherwise the non-empty
    ''' one is kept. Lines past the end of Mstラベル出力項目 stay blank. An empty barcode or list number,
    ''' or any exception, makes the whole result Nothing after an error box.
    ''' </summary>
    Private Function getPrintLabelLine(ByRef datVoter As DataRow, ByRef datVoteInfo As DataTable, _
     ByRef intElectionID As Integer, ByRef strElectonName As String, ByRef strElectonNameShort As String) As String()
        Dim blnSuccess As Boolean = True
        Dim ret(6) As String
        For i As Integer = 0 To ret.Length - 1
            ret(i) = String.Empty
            If i < Mstラベル出力項目.Length Then
                For j As Integer = 0 To 1
                    Dim item As LabelItem
                    If j = 0 Then item = Mstラベル出力項目(i) Else item = Mstラベル出力項目追記(i)
                    Try
                        ' The election data and this election's vote records that have no cancel
                        ' time are fetched again for every item. This happens inside the Try, so a
                        ' failure in either lookup is reported as a label error.
                        Dim di As ElectionData = AppGlobal.Election.GetElectionData(intElectionID)
                        Dim drInfos() As DataRow = datVoteInfo.Select("[選挙ID]=" & intElectionID.ToString & " AND [取消日時] IS NULL")
                        Dim value As String = String.Empty
                        Select Case item
                            ' getBarcodeText yields an empty string when it fails, so an empty
                            ' barcode, like an empty list number, stops the whole label as a
                            ' failure.
                            Case LabelItem.バーコード : value = getBarcodeText(datVoter, intElectionID) : blnSuccess = (value.Length > 0)
                            Case LabelItem.漢字氏名 : value = GetString(datVoter.Item("漢字氏名")).Trim
                            Case LabelItem.カナ氏名半角 : value = StrConv(GetString(datVoter.Item("カナ氏名")).Trim, vbNarrow Or vbKatakana)
                            Case LabelItem.カナ氏名全角 : value = StrConv(GetString(datVoter.Item("カナ氏名")).Trim, vbWide Or vbKatakana)
                            Case LabelItem.生年月日 : value = GetDateIntJP(datVoter.Item("生年月日")).Trim
                            Case LabelItem.名簿番号 : value = GetListNumberText(datVoter, True) : blnSuccess = (value.Length > 0)
                            Case LabelItem.選挙名称
                                ' Names passed in by the caller take precedence over the
                                ' election's own names; Nothing means use the election data.
                                If strElectonName Is Nothing Then value = di.Name Else value = strElectonName
                            Case LabelItem.投票事由
                                ' Only the first matching record is read. With no live record, the
                                ' value stays empty and the item adds nothing to the line.
                                If drInfos.Length > 0 Then
                                    value = GetString(drInfos(0).Item("投票事由T")).Trim
                                End If
                            Case LabelItem.投票区名 : value = MstConstituency.GetPollsName(GetString(datVoter.Item("投票区コード")))
                            Case LabelItem.性別漢字, LabelItem.性別MW表記, LabelItem.性別MF表記, LabelItem.性別12表記
                                ' The sex code is first mapped to its master text. The MF, MW and
                                ' 12 forms then replace that with M/F, M/W or the digit for codes
                                ' 1 and 2, and blank out any other code. A code missing from Mst性別
                                ' leaves every form empty.
                                Dim intSexCode As Integer = GetInteger(datVoter.Item("性別"))
                                For l As Integer = 0 To Mst性別.Length - 1
                                    If intSexCode = Mst性別(l).Code Then
                                        value = Mst性別(l).Text
                                        Select Case item
                                            Case LabelItem.性別MF表記 : Select Case intSexCode : Case 1 : value = "M" : Case 2 : value = "F" : Case Else : value = String.Empty : End Select
                                            Case LabelItem.性別MW表記 : Select Case intSexCode : Case 1 : value = "M" : Case 2 : value = "W" : Case Else : value = String.Empty : End Select
                                            Case LabelItem.性別12表記 : Select Case intSexCode : Case 1, 2 : value = intSexCode.ToString : Case Else : value = String.Empty : End Select
                                        End Select
                                        Exit For
                                    End If
                                Next
                            Case LabelItem.選挙管理委員会名
                                Dim wardName As String = ""
                                ' The ward name is used only when the option is on and there is
                                ' more than one ward. Otherwise, or when the ward lookup returns
                                ' nothing, the local name is used, followed by 選挙管理委員会.
                                If AppGlobal.System.WordCommitieOnLabel And MstConstituency.CountWard > 1 Then
                                    wardName = MstConstituency.GetWardNameFromPolls(GetString(datVoter.Item("投票区コード")))
                                End If
                                If String.IsNullOrEmpty(wardName) Then
                                    wardName = AppGlobal.System.LocalName
                                End If
                                value = wardName & "選挙管理委員会"
                            ' With no live vote record, the facility number prints as " - " rather
                            ' than staying blank.
                            Case LabelItem.施設管理番号 : If drInfos.Length > 0 Then value = GetString(drInfos(0).Item("不在施設番号")) Else value = " - "
                            Case LabelItem.選挙短縮名
                                If strElectonNameShort Is Nothing Then value = di.ShortName Else value = strElectonNameShort
                            Case LabelItem.施設名 : If drInfos.Length > 0 Then value = GetString(drInfos(0).Item("不在施設番号T"))
                            ' Both issue stamps use the current time in the Japanese era format
                            ' with the upper-case era text; 発行日時 adds the clock time, 発行日付 does
                            ' not.
                            Case LabelItem.発行日時 : value = AppGlobal.Format.ToJP(NowDateTime, "gy.M.d HH:mm:ss", EraNameTextKind.UPPER)
                            Case LabelItem.発行場所 : value = MstConstituency.GetAcceptName(AppGlobal.Terminal.AcceptPlaceCode)
                            Case LabelItem.市区町村名 : value = AppGlobal.System.LocalName
                            Case LabelItem.選挙管理委員長名 : value = MstConstituency.GetChairpersonNameFromPolls(GetString(datVoter.Item("投票区コード")))
                            Case LabelItem.選挙区名 : value = MstConstituency.GetConstituencyNameFromPolls(di.KindCode, GetString(datVoter.Item("投票区コード")))
                            Case LabelItem.半角空白 : value = " "
                            Case LabelItem.発行日付 : value = AppGlobal.Format.ToJP(NowDateTime, "gy.M.d", EraNameTextKind.UPPER)
                            Case LabelItem.投票方法 : If drInfos.Length > 0 Then value = GetString(drInfos(0).Item("投票方法T")).Trim
                            Case LabelItem.人数カウンタ : If drInfos.Length > 0 Then value = GetString(drInfos(0).Item("カウンタ")).Trim
                            Case LabelItem.請求方法 : If drInfos.Length > 0 Then value = GetString(drInfos(0).Item("不在請求方法T")).Trim
                            Case LabelItem.投票所名称 : value = MstConstituency.GetPollsPlaceName(GetString(datVoter.Item("投票区コード")))
                        End Select
                        If value.Length > 0 Then
                            ' Each item is cut to its first 30 characters before joining. A line
                            ' made from two long items can therefore reach 30 + 1 + 30 = 61
                            ' characters.
                            If value.Length > 30 Then
                                value = value.Remove(30)
                            End If
                            ' The appended item follows a space only when the main item produced
                            ' text; otherwise it becomes the whole line.
                            If j = 1 And ret(i).Length > 0 Then
                                ret(i) &= " " & value
                            Else
                                ret(i) = value
                            End If
                        End If
                    Catch ex As Exception
                        ShowErrorBox(AppGlobal.User, "ラベル印刷用の情報設定中にエラーが発生しました。", ex)
                        blnSuccess = False
                    End Try
                    ' A failure leaves both loops at once, so the remaining lines are not built
                    ' and the result becomes Nothing below.
                    If Not blnSuccess Then Exit For
                Next
            End If
            If Not blnSuccess Then Exit For
        Next
        If blnSuccess Then
            For i As Integer = 0 To ret.Length - 1
                ' Blank lines are sent as a single space rather than an empty string.
                If ret(i) Is Nothing Then ret(i) = " " Else If ret(i).Length < 1 Then ret(i) = " "
            Next
        End If
        If Not blnSuccess Then
            ret = Nothing
        End If
        Return ret
    End Function
    Protected Function GetVoterChangeInfo(ByRef strSqlWhereKey As String) As DataTable
        ' Reads the voter's change history joined to the change-reason master for its name, short
        ' name and abbreviation. Rows are ordered newest change first, and ties on all three dates
        ' go to the lower 優先順位. 転入日 is added as an always-NULL column.
        Dim strSql As String = "SELECT d.*,m.[名称],m.[短縮名],m.[抄本表記]"
        strSql &= ",NULL AS [転入日]"
        strSql &= " FROM [選挙人異動情報] d LEFT OUTER JOIN [異動事由コードマスタ] m"
        strSql &= " ON d.[名簿区分]=m.[名簿区分] AND d.[異動事由種別]=m.[異動事由種別] AND d.[異動事由コード]=m.[異動事由コード]"
        strSql &= " WHERE " & strSqlWhereKey & " ORDER BY d.[異動日]DESC,d.[異動届出日]DESC,d.[異動処理日]DESC,m.[優先順位]ASC;"
        Dim ret As DataTable = Nothing
        Dim intDBindex As Integer
        Dim blnSuccess As Boolean
        Do
            blnSuccess = True
            ' Integer.MinValue means no database index. Only a MessageDialogErrorException sets a
            ' real index, so only that kind of error can lead to a retry, and only if the user
            ' agrees to switch databases.
            intDBindex = Integer.MinValue
            Try
                ret = AppGlobal.DB.GetDataTable(strSql)
                ' The name replacement runs inside the same Try, so an error there is also shown
                ' and discards the table.
                Me.ChangePenalty(ret) '2015/04/23 No.117(2)
            Catch ex As MessageDialogErrorException
                ShowErrorBox(AppGlobal.User, "情報の検索中にエラーが発生しました。", ex, strSql)
                blnSuccess = False
                intDBindex = ex.DatabaseIndex
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", ex, strSql)
                blnSuccess = False
            Finally
                ' On failure, a table that was already read is disposed, so the caller never
                ' receives a partial result.
                If Not blnSuccess AndAlso ret IsNot Nothing Then ret.Dispose() : ret = Nothing
            End Try
        Loop While Not blnSuccess AndAlso intDBindex <> Integer.MinValue AndAlso SwitchAliveDatabase(intDBindex) = System.Windows.Forms.DialogResult.Yes
        ' Nothing means the read failed and the error was already shown, either because the user
        ' declined to switch or because the exception carried no database index.
        Return ret
    End Function

    ' No.117(2) データを置き換える
    Protected Sub ChangePenalty(ByRef pChanges As DataTable)

        ' When the option is on, each row's 名称 is checked for article 11 written with half-width
        ' digits, then full-width digits, then kanji. Only the first spelling found is replaced,
        ' though every occurrence of that spelling is replaced. For example, a name holding both
        ' 11条 and 十一条 has only 11条 replaced.
        If AppGlobal.System.ReplacePenalty Then
            For i As Integer = 0 To pChanges.Rows.Count - 1

                Dim name As String = GetString(pChanges.Rows(i).Item("名称"))

                If name.IndexOf("11条") >= 0 Then
                    pChanges.Rows(i).Item("名称") = name.Replace("11条", AppGlobal.System.ReplacePenaltyText)
                ElseIf name.IndexOf("１１条") >= 0 Then
                    pChanges.Rows(i).Item("名称") = name.Replace("１１条", AppGlobal.System.ReplacePenaltyText)
                ElseIf name.IndexOf("十一条") >= 0 Then
                    pChanges.Rows(i).Item("名称") = name.Replace("十一条", AppGlobal.System.ReplacePenaltyText)
                End If
            Next
        End If
    End Sub

	Protected Function GetVoterTicketInfo(ByRef strSqlWhereKey As String) As DataTable
		' Reads the voter's ticket return records together with the return-reason and
		' reissue-reason texts from their masters. Records are ordered oldest return date first,
		' then by inquiry date.
		Dim strSql As String = "SELECT d.*,m0.[c_data]AS[入場券返送理由T],m1.[c_data]AS[入場券再発行理由T]"
		strSql &= " FROM ([入場券返送情報] d LEFT OUTER JOIN [入場券返送理由マスタ] m0 ON d.[入場券返送理由]=m0.[c_key]" & ")LEFT OUTER JOIN [入場券再発行理由マスタ] m1 ON d.[入場券再発行理由]=m1.[c_key]"
		strSql &= " WHERE " & strSqlWhereKey & " ORDER BY d.[入場券返送日]ASC,d.[問い合わせ日]ASC;"
		Dim ret As DataTable = Nothing
        Dim intDBindex As Integer
        Dim blnSuccess As Boolean
		Do
			blnSuccess = True
			intDBindex = Integer.MinValue
			Try
                ' The same retry rule as the change query applies: only an error carrying a
                ' database index, followed by the user agreeing to switch, runs the query again.
                ret = AppGlobal.DB.GetDataTable(strSql)
            Catch ex As MessageDialogErrorException
                ShowErrorBox(AppGlobal.User, "情報の検索中にエラーが発生しました。", ex, strSql)
                blnSuccess = False
				intDBindex = ex.DatabaseIndex
			Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", ex, strSql)
                blnSuccess = False
            Finally
				If Not blnSuccess AndAlso ret IsNot Nothing Then ret.Dispose() : ret = Nothing
			End Try
		Loop While Not blnSuccess AndAlso intDBindex <> Integer.MinValue AndAlso SwitchAliveDatabase(intDBindex) = System.Windows.Forms.DialogResult.Yes
		Return ret
	End Function
	Protected Function GetVoterVoteInfo(ByRef strSqlWhereKey As String) As DataTable
		' Reads every vote record of the voter, grouped by election ID, with the highest process
		' ID first within each election.
		Dim strSql As String = "SELECT d.* FROM [投票情報] d WHERE " & strSqlWhereKey & " ORDER BY d.[選挙ID]ASC,d.[処理ID]DESC;"
		Dim ret As DataTable = Nothing
        Dim intDBindex As Integer
        Dim blnSuccess As Boolean
		Do
			blnSuccess = True
			intDBindex = Integer.MinValue
			Try
                ret = AppGlobal.DB.GetDataTable(strSql)
				' The follow-up call on the table runs inside the Try, so its failure discards the
				' table just as a query error would.
				GetVoterVoteInfoSetNameColumns(ret, True)
            Catch ex As MessageDialogErrorException
                ShowErrorBox(AppGlobal.User, "情報の検索中にエラーが発生しました。", ex, strSql)
                blnSuccess = False
				intDBindex = ex.DatabaseIndex
			Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", ex, strSql)
                blnSuccess = False
            Finally
				If Not blnSuccess AndAlso ret IsNot Nothing Then ret.Dispose() : ret = Nothing
			End Try
		Loop While Not blnSuccess AndAlso intDBindex <> Integer.MinValue AndAlso SwitchAliveDatabase(intDBindex) = System.Windows.Forms.DialogResult.Yes
		' GetVoterInfo treats a Nothing result as failure with the error already shown.
		Return ret
	End Function
End Class
