' Displays a searched voter's details on the accept form, and sets how its input controls respond
' to keys. The focus routine copies the Tab and Enter focus settings from AppGlobal.System onto
' every IControlBasis control up to four levels deep. The background routine tints the screen with
' the polling-district colour for the first election's kind. The details routine fills two list
' boxes from the voter row, the ticket table and the change table: one shows admission-ticket
' events, the other shows the change history with a warning colour and an optional
' forwarding-address block. Option Compare Text makes the = string tests here compare as text
' rather than as binary values.
Option Compare Text

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    '検索処理.選挙人属性

    ''' <summary>
    ''' 画面項目にタブフォーカス・エンターフォーカスが有効であることを示す
    ''' </summary>
    Private Sub setStateControlKeyFocus()
        ' The settings are read once, and the same pair is applied to every matching control.
        Dim useTab = AppGlobal.System.AcceptUseTabFocus
        Dim useEnter = AppGlobal.System.AcceptUseEnterFocus
        ' The four nested loops cover the form's own controls and three levels of child
        ' containers. A control nested deeper than that keeps its current focus settings.
        For Each item As Control In Me.Controls
            If TypeOf item Is IControlBasis Then
                With CType(item, IControlBasis)
                    .UseKeyFocusTab = useTab
                    .UseKeyFocusEnter = useEnter
                End With
            End If
            For Each item1 As Control In item.Controls
                If TypeOf item1 Is IControlBasis Then
                    With CType(item1, IControlBasis)
                        .UseKeyFocusTab = useTab
                        .UseKeyFocusEnter = useEnter
                    End With
                End If
                For Each item2 As Control In item1.Controls
                    If TypeOf item2 Is IControlBasis Then
                        With CType(item2, IControlBasis)
                            .UseKeyFocusTab = useTab
                            .UseKeyFocusEnter = useEnter
                        End With
                    End If
                    For Each item3 As Control In item2.Controls
                        If TypeOf item3 Is IControlBasis Then
                            With CType(item3, IControlBasis)
                                .UseKeyFocusTab = useTab
                                .UseKeyFocusEnter = useEnter
                            End With
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' 検索結果で選ばれた選挙人データを表示
    ''' </summary>
    ''' <param name="staVoter">選挙人データ情報</param>
    ''' <param name="staElections">選挙データ情報</param>
    ''' <returns>エラー時False、正常時True</returns>
    Private Function showDataBackColor(ByRef staVoter As InfoVoterState, _
                                       ByRef staElections As InfoElectionState()) As Boolean

        '戻り値(TRUE/FALSE)の初期化
        Dim ret As Boolean = True

        ' The kind stays NONE when there are no elections, so the colour lookup still gets a valid
        ' kind.
        Dim elcKind As ElectionKind

        elcKind = ElectionKind.NONE

        If staElections.Length > 0 Then
            ' Only the first election decides the kind, even when several are passed in.
            elcKind = CType(staElections(0).Election.KindCode, ElectionKind)
        End If


        '投票区の色で背景色を変える
        AppGlobal.BackRef.BackChange(MstConstituency.GetPollsColor(elcKind, staVoter.CodePolls))

        'Return TRUE
        Return ret
    End Function

    ''' <summary>
    ''' 検索結果で選ばれた選挙人データの詳細データを表示
    ''' </summary>
    ''' <param name="datVoter">選挙人データ情報</param>
    ''' <param name="datChanges">異動データ情報</param>
    ''' <param name="datTicket">入場券データ情報</param>
    ''' <returns>エラー時False、正常時True</returns>
    Private Function showDataDetails(ByRef datVoter As DataRow,
                                      ByRef datChanges As DataTable,
                                      ByRef datTicket As DataTable) As Boolean
        '戻り値(TRUE/FALSE)の初期化
        Dim ret As Boolean = True
        ' The working variables are reused by all three ticket entries and by every change row.
        Dim datetmp As Date
        Dim datetext As String
        Dim datetexttmp As String
        Dim noneText As String
        Dim ticket As String
        Dim elementsTicket As ArrayList
        Try
            ' The placeholder is one asterisk per character of FORMAT_DAY_LIST, so an unknown date
            ' fills the same width as a formatted one. For example, a nine-character format gives
            ' "*********".
            noneText = String.Empty.PadLeft(Me.FORMAT_DAY_LIST.Length, "*"c)

            '選挙人属性
            LblAttribute.Text = GetString(datVoter.Item("選挙人属性T"))
            '在宅代理補助者
            LblHomeDeputy.Text = GetString(datVoter.Item("在宅代理補助者氏名"))

            ' For attribute "4", the helper panel is shown only when one of the two search
            ' conditions also asked for attribute "4". Otherwise the attribute label just gets a
            ' hand cursor.
            If GetString(datVoter("選挙人属性")).Equals("4") = True Then
                If SEARCH_選挙人属性1.Equals("4") = True Or SEARCH_選挙人属性2.Equals("4") = True Then
                    PnlHomeDeputy.Visible = True
                Else
                    LblAttribute.Cursor = Cursors.Hand
                End If
            End If

            ' Only the first ticket row is read. If the table is empty, LstTicketState keeps its
            ' previous data source.
            If datTicket.Rows.Count > 0 Then

                elementsTicket = New ArrayList

                '入場券再発行
                ticket = GetString(datTicket.Rows(0).Item("入場券再発行理由"))
                ' A reissue entry is added only when a reason exists. It shows the placeholder if
                ' the reissue date is missing.
                If ticket.Length > 0 Then
                    datetmp = GetDate(datTicket.Rows(0).Item("入場券再発行日"))
                    ' GetDate results not later than Date.MinValue are treated as no date.
                    If datetmp > Date.MinValue Then
                        datetext = AppGlobal.Format.ToJP(datetmp, FORMAT_DAY_LIST, EraNameTextKind.UPPER)
                    Else
                        datetext = noneText
                    End If
                    datetexttmp = GetString(datTicket.Rows(0).Item("入場券再発行理由T"))
                    elementsTicket.Add(datetext & " 再発行(" & datetexttmp & ")")
                End If
                '問い合わせ有り
                datetmp = GetDate(datTicket.Rows(0).Item("問い合わせ日"))
                ' An inquiry entry needs only a date. It has no reason column.
                If datetmp > Date.MinValue Then
                    datetext = AppGlobal.Format.ToJP(datetmp, FORMAT_DAY_LIST, EraNameTextKind.UPPER)
                    elementsTicket.Add(datetext & " 問い合わせ")
                End If

                '返戻終了の場合
                '入場券返送理由
                ticket = GetString(datTicket.Rows(0).Item("入場券返送理由"))
                If ticket.Length > 0 Then
                    datetmp = GetDate(datTicket.Rows(0).Item("入場券返送日"))
                    If datetmp > Date.MinValue Then
                        datetext = AppGlobal.Format.ToJP(datetmp, FORMAT_DAY_LIST, EraNameTextKind.UPPER)
                    Else
                        datetext = noneText
                    End If
                    datetexttmp = GetString(datTicket.Rows(0).Item("入場券返送理由T"))
                    ' This reads as (datetext = placeholder) = False. The return entry is
                    ' therefore added only when a real return date exists, unlike the reissue
                    ' entry, which can show the placeholder.
                    If datetext = String.Empty.PadLeft(Me.FORMAT_DAY_LIST.Length, "*"c) = False Then
                        elementsTicket.Add(datetext & " 返戻(" & datetexttmp & ")")
                    End If
                End If

                ' Entries are sorted as strings, so the leading date text decides their order in
                ' the list.
                elementsTicket.Sort()
                Me.LstTicketState.DataSource = elementsTicket
            End If

            '変更データ有り
            If datChanges.Rows.Count > 0 Then

                Dim addressNew As String
                Dim addressLine1 As String
                Dim addressLine2 As String

                ' The postal code is trimmed before the hyphen check, so surrounding spaces do not
                ' affect its length.
                addressNew = GetString(datVoter("異動先郵便番号")).Trim

                ' Codes without a hyphen get one after the third digit only when they have 5 or 7
                ' characters. For example, "1234567" becomes "123-4567" and "12345" becomes
                ' "123-45". Any other length is shown unchanged.
                If addressNew.IndexOf("-"c) < 0 Then
                    Select Case addressNew.Length
                        Case 5, 7
                            addressNew = addressNew.Substring(0, 3) & "-" & addressNew.Substring(3, addressNew.Length - 3)
                    End Select
                End If

                addressLine1 = GetString(datVoter("異動先住所１")).Trim
                addressLine2 = GetString(datVoter("異動先住所２")).Trim

                '異動先住所がある場合は表示する
                Dim isDisplayAddressNew As Boolean = False
                ' The forwarding block is needed when any one of the three parts has text.
                If addressNew.Length > 0 Or addressLine1.Length > 0 Or addressLine2.Length > 0 Then
                    isDisplayAddressNew = True
                End If

                Dim elements As New ArrayList
                ' The colour starts as the can-vote colour. It only ever moves to the cannot-vote
                ' colour, and it applies to the whole list, not to single rows.
                Dim color As Drawing.Color = Me.PERSONAL_CHANGE_CANVOTE

                For cnt As Integer = 0 To datChanges.Rows.Count - 1
                    ' An empty formatted change date becomes the same asterisk placeholder used
                    ' for tickets.
                    datetext = GetDateIntJP(datChanges.Rows(cnt).Item("異動日"), FORMAT_DAY_LIST, EraNameTextKind.UPPER)
                    If datetext.Length < 1 Then
                        datetext = noneText
                    End If
                    datetexttmp = GetString(datChanges.Rows(cnt).Item("名称"))
                    elements.Add(datetext & " " & datetexttmp)

                    ' Once some row has switched the colour, later rows are not checked, so a
                    ' single disqualifying change marks the whole history.
                    If color = Me.PERSONAL_CHANGE_CANVOTE Then
                        Select Case GetInteger(datChanges.Rows(cnt).Item("異動事由種別"))
                            Case ChangeKind.OTHERS
                                Select Case ChangeCode.GetChangeKind00(datChanges.Rows(cnt).Item("異動事由コード"))
                                    Case _
                                        ChangeCodeKind00.死亡, _
                                        ChangeCodeKind00.国籍喪失, _
                                        ChangeCodeKind00.失踪宣告, _
                                        ChangeCodeKind00.職権消除

                                        color = Me.PERSONAL_CHANGE_CANNTVOTE
                                End Select

                            Case ChangeKind.CORRECTION_DELETE
                                ' Correction-delete rows are decoded with a different code table
                                ' for each list kind: the regular list uses GetChangeKind01 and
                                ' the referendum list uses GetChangeKind91. Other list kinds leave
                                ' the colour unchanged.
                                Select Case GetListKind(datChanges.Rows(cnt).Item("名簿区分"))
                                    Case ElectionListKind.通常
                                        Select Case ChangeCode.GetChangeKind01(datChanges.Rows(cnt).Item("異動事由コード"))
                                            Case _
                                            ChangeCodeKind01.十一条, _
                                            ChangeCodeKind01.誤載, _
                                            ChangeCodeKind01.四ヶ月抹消, _
                                            ChangeCodeKind01.新住所地, _
                                            ChangeCodeKind01.在外移転

                                                color = Me.PERSONAL_CHANGE_CANNTVOTE

                                        End Select

                                    Case ElectionListKind.国民投票
                                        Select Case ChangeCode.GetChangeKind91(datChanges.Rows(cnt).Item("異動事由コード"))
                                            Case _
                                             ChangeCodeKind91.四条, _
                                             ChangeCodeKind91.誤載, _
                                             ChangeCodeKind91.他市登録

                                                color = Me.PERSONAL_CHANGE_CANNTVOTE

                                        End Select
                                End Select

                        End Select
                    End If

                    If isDisplayAddressNew Then
                        ' CHANGE_KIND_SHOW_MOVEADDRESS and CHANGE_CODE_SHOW_MOVEADDRESS are read
                        ' as parallel arrays. A row matches only when both its kind and its code
                        ' equal the values at the same index.
                        For itemCnt As Integer = 0 To Me.CHANGE_KIND_SHOW_MOVEADDRESS.Length - 1
                            Dim chgKind As Integer = Me.CHANGE_KIND_SHOW_MOVEADDRESS(itemCnt)
                            If chgKind = GetInteger(datChanges.Rows(cnt).Item("異動事由種別")) Then
                                Dim chgCode As Integer = Me.CHANGE_CODE_SHOW_MOVEADDRESS(itemCnt)
                                If chgCode = GetInteger(datChanges.Rows(cnt).Item("異動事由コード")) Then
                                    ' The header line is indented one space and the address lines
                                    ' two, so they read as belonging to the change entry above.
                                    Dim indent As String = " "
                                    elements.Add(indent & "(異動先)")
                                    indent &= " "
                                    If addressNew.Length > 0 Then elements.Add(indent & "〒" & addressNew)
                                    If addressLine1.Length > 0 Then elements.Add(indent & addressLine1)
                                    If addressLine2.Length > 0 Then elements.Add(indent & addressLine2)

                                    ' Clearing the flag places the address block under only the
                                    ' first matching change row.
                                    isDisplayAddressNew = False
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next

                ' All three colour properties get the same value, so the warning colour holds
                ' while the list is focused or an item is selected.
                Me.LstChangeState.DataSource = elements
                Me.LstChangeState.ForeColor = color
                Me.LstChangeState.ForeFocusColor = color
                Me.LstChangeState.SelectionForeColor = color
                ' The width of each item is measured in pixels with the list's own font. The
                ' widest one sets HorizontalExtent, which lets the scrollbar reach the end of long
                ' address lines.
                Dim gr As Graphics = Me.LstChangeState.CreateGraphics
                Dim rtnSize As SizeF
                Dim maxLength As Integer = 0
                Dim length As Integer
                For idx As Integer = 0 To Me.LstChangeState.Items.Count - 1
                    rtnSize = gr.MeasureString(Me.LstChangeState.Items(idx).ToString, Me.LstChangeState.Font)
                    length = CInt(rtnSize.Width)
                    If length > maxLength Then maxLength = length
                Next
                ' The Graphics object from CreateGraphics is disposed here because it is created
                ' anew on each call.
                gr.Dispose()
                Me.LstChangeState.HorizontalExtent = maxLength
                Me.LstChangeState.HorizontalScrollbar = True
            Else
                ' With no change rows, the extent and scrollbar are reset, so an earlier voter's
                ' width does not linger.
                Me.LstChangeState.HorizontalExtent = 0
                Me.LstChangeState.HorizontalScrollbar = False
            End If


        Catch exc As Exception

            '例外発生時
            ShowErrorBox(AppGlobal.User, "検索結果の表示中にエラーが発生しました。", exc)
            ' Any exception during display is reported in an error box, and the method returns
            ' False. Otherwise ret stays True.
            Return False

        End Try

        'エラー表示でなければTRUEを返す
        Return ret
    End Function

End Class
