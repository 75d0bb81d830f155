' Validates the voting-method and proxy-assistant input, fills the proxy-assistant name combo
' boxes, detects barcode input in the search fields, and runs the confirmation steps before
' acceptance, plus a few small display handlers. CheckVoteAcceptWay relies on IsNeedInputDeputy,
' which walks the checked election grid rows together with ElectionState and DataVoteInfo by the
' same row index. The Enter and Leave handlers set mTxtBarcode, and performBarcodeSearch reads it
' to decide whether a key press starts a barcode search. confirmAccept runs
' acceptCheckSelectElection, then confirmAcceptVoteReason45, then an optional generic prompt.
' Option Compare Text makes string comparisons such as "3" or "Z" ignore case.
Option Compare Text

Imports System.Text.RegularExpressions
Imports DbUtil

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    ' カナ氏名項目名

    ' 名前関連

    ' 住所関連

    ' 選挙一覧

    ' 公証住所チェックボックス

    ' 選挙一覧グリッド

    ' 選挙人名簿番号テキストボックス

    ' 選挙人データテーブル

    ' 選挙別選挙状態

    ' 受付済みフラグ

    ' //////////////////////////////////////////////////////////

    ' 選挙一覧列の位置
    Protected Enum ElectionCol
        選択 = 0
        受付可否
        選挙ID
        選挙名
        受付区分
        受理日
        交付日
        受付場所
        投票事由
        投票方法
        投票立会人1
        投票立会人2
        代理事由
        代理補助者1
        代理補助者2
        ''' <summary>
        ''' Holds the column count: the columns run from 選択 = 0 to 代理補助者2 = 14, so Length is 15.
        ''' </summary>
        [Length]
    End Enum

    ''' <summary>
    ''' 受付方式チェック
    ''' </summary>
    ''' <param name="strInputCode">入力値</param>
    ''' <returns>True:正常 False:異常</returns>
    ''' <remarks></remarks>
    Protected Function CheckVoteAcceptWay(ByRef strInputCode As String) As Boolean

        ' Nothing is turned into an empty string so the later Length checks cannot fail on a null
        ' input.
        Dim strAcceptWay As String = strInputCode
        If strAcceptWay Is Nothing Then
            strAcceptWay = String.Empty
        End If

        ' This local can be raised to True by the confirmation prompt below, which forces the
        ' registered-proxy check even when the system flag is off.
        Dim NeedDeputy As Boolean = AppGlobal.System.AcceptNeedDeputy '要求代理入力有フラグ
        Dim ConfirmDeputy As Boolean = AppGlobal.System.AcceptConfirmDeputy '確認代理入力有フラグ
        Dim idx As Integer
        Dim ret As Boolean

        ' "3" is the proxy-vote code. Only this code can trigger the prompt that asks whether to
        ' register a proxy assistant.
        If strAcceptWay = "3" Then '代理投票
            ' The prompt appears only when some selected election still lacks a proxy reason or
            ' either assistant name. Answering No accepts the input as it is, and this early True
            ' also skips the empty-method check, which cannot fail here because the code is "3".
            If ConfirmDeputy AndAlso IsNeedInputDeputy() Then '全ての同一選挙人の投票レコードに代理補助者氏名が入力されているか
                If AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS代理補助者登録) Then
                    NeedDeputy = True
                Else
                    Return True
                End If
            End If
        End If

        '登録された代理人であるかを有る場合はチェック 
        If strAcceptWay.Length > 0 And NeedDeputy = True Then
            ' The reason and name checks below run only when AcceptGetDeputy returns True. A False
            ' result falls through without an error, to the empty-method check.
            ret = AcceptGetDeputy(Me, strAcceptWay, False, Nothing, Nothing, Nothing)
            If ret = True Then
                ' The system flag is read again here instead of NeedDeputy. When NeedDeputy was
                ' raised only by the prompt, ConfirmDeputy is True, so the checks still run.
                If AppGlobal.System.AcceptNeedDeputy OrElse ConfirmDeputy Then
                    ' 代理事由が入力されているか
                    If DeputyCode IsNot Nothing AndAlso DeputyCode.Length > 0 Then
                    Else
                        ' 代理事由が入力されていません。
                        AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, "代理事由")
                        Return False
                    End If

                    ' 代理補助者氏名１もしくは代理補助者氏名２が入力されているか
                    ' １人以上設定されている必要がある
                    Dim DeputyNameCtrl1Flg As Boolean = False

                    ' One filled name is enough. For example, with DeputyName = {"", "X"} the flag
                    ' is set at idx 1 and the loop stops.
                    For idx = 0 To DeputyName.Length - 1
                        If DeputyName(idx) IsNot Nothing AndAlso DeputyName(idx).Length > 0 Then
                            DeputyNameCtrl1Flg = True
                            Exit For
                        End If
                    Next
                    ' 代理補助者が設定されていない場合
                    ' 代理補助者氏名が入力されていません。
                    If DeputyNameCtrl1Flg = False Then
                        ' Shown only when every entry in DeputyName is Nothing or empty.
                        AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, "代理補助者氏名")
                        Return False
                    End If

                End If
            End If
        End If

        ' 投票方法
        If strAcceptWay.Length < 1 Then
            ' 投票方法が入力されていません。
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, "投票方法")

            ' Reached when no method was entered. The proxy checks above are skipped in that case,
            ' because both of them require a non-empty code.
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' 全ての同一選挙人の投票レコードに代理補助者氏名が入力されているか。
    ''' </summary>
    ''' <returns></returns>
    Protected Function IsNeedInputDeputy() As Boolean

        ' Stays False unless an early return fires, so False means every checked election has a
        ' complete proxy entry.
        Dim rtn As Boolean = False

        ' 対象選挙人の代理人情報を取得
        Dim row() As DataRow
        Dim i As Integer
        Dim election As Integer
        Dim strWhere As String

        ' Cells(0) is the 選択 check column. Only checked rows are examined.
        For i = 0 To DgvElectionList.Rows.Count - 1 '選挙一覧にて当該行が選択状態（選択欄がCheck状態）
            If DgvElectionList.Rows(i).Cells(0).Value Then

                ' Relies on grid row i and ElectionState(i) describing the same election.
                election = ElectionState(i).Election.ID
                ' Cancelled vote records, those with a 取消日時 value, are excluded from the lookup.
                strWhere = String.Format("[選挙ID]={0} AND [取消日時] IS NULL", election.ToString)
                Try
                    ' Only row(0) is examined when several records match.
                    row = DataVoteInfo.Select(strWhere)

                    ' No vote record for a checked election counts as needing input.
                    If row.Length = 0 Then

                        '合致がない場合（投票データがない：代理補助者は自動では入らない）
                        Return True

                    Else
                        '代理人情報あり
                        If GetString(row(0)("代理事由")) <> String.Empty Then

                            ' Both assistant names must be filled. For example, a reason with
                            ' name1 "A" and an empty name2 returns True at the second check.
                            If GetString(row(0)("代理補助者氏名１")) = String.Empty Then

                                Return True
                            End If

                            If GetString(row(0)("代理補助者氏名２")) = String.Empty Then

                                Return True
                            End If
                        Else
                            '代理事由が入力されていない場合
                            Return True

                        End If

                    End If


                Catch ex As Exception

                    ' A failed lookup is reported and treated as needing input, so the caller
                    ' still offers the registration prompt.
                    ShowErrorBox(AppGlobal.User, "投票情報の確認中にエラーが発生しました。", ex, strWhere)

                    Return True
                End Try

            End If

        Next

        Return rtn

    End Function

    ''' <summary>
    ''' 代理補助者氏名のComboBoxに選択肢をセットする
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function SetDeputyNameList(ByVal pExecuteDay As Date, _
                                      ByRef pDeputyName1List As ControlBasisCombobox, _
                                      ByRef pDeputyName2List As ControlBasisCombobox) As Boolean

        ' Always True here, so the If block below is always entered. Each loop pass resets it, so
        ' a successful retry returns True.
        Dim isSuccess As Boolean = True

        Dim sqlAcceptCode As String
        Dim sqlAcceptPlace As String
        Dim sqlIndex As String = String.Empty
        Dim sqlHist As String = String.Empty
        Dim sqlWork As String = String.Empty

        ' 代理補助者１氏名と代理補助者２氏名の値の選択肢を設定する。
        If AppGlobal.System.SystemBefore Then
            ' 従前投票所 
            sqlAcceptCode = "PVH11"

            ' The master key and the place code depend on the system mode: PVH11 uses the
            ' terminal's accept place code, and PVH22 uses its polls code.
            sqlAcceptPlace = AppGlobal.Terminal.AcceptPlaceCode

        Else
            ' 期日前投票所 
            sqlAcceptCode = "PVH22"

            sqlAcceptPlace = AppGlobal.Terminal.PollsCode

        End If

        Dim dlgResult As DialogResult

        If isSuccess Then

            ' Repeats the whole load after a database switch when SwitchAliveDatabase returns Yes.
            Do

                ' 一覧をクリアする
                isSuccess = True
                ' Both lists are cleared on each pass so a retry does not add entries twice.
                pDeputyName1List.Items.Clear()
                pDeputyName2List.Items.Clear()


                Dim tblDeputy As DataTable = Nothing
                Dim ex As MessageDialogErrorException = Nothing
                Dim dao As Integer
                Dim dai As Integer
                Dim doaj As Integer
                Try
                    ' 汎用マスタ：代理補助者氏名
                    If isUseDeputyMaster Then
                        ' Master entries are added to both lists first, in DataI order. sqlIndex
                        ' stays empty when the master is not used, so the NOT EXISTS filter below
                        ' is left out.
                        sqlIndex = "SELECT DataS FROM 汎用マスタ"
                        sqlIndex &= " WHERE ID = " + GetSqlStringValue(sqlAcceptCode)
                        sqlIndex &= " AND CodeS = " + GetSqlStringValue(sqlAcceptPlace)
                        sqlHist = sqlIndex & " ORDER BY DataI;"
                        tblDeputy = AppGlobal.DB.GetDataTable(sqlHist)
                        sqlHist = String.Empty

                        For doaj = 0 To tblDeputy.Rows.Count - 1
                            pDeputyName1List.Items.Add(GetString(tblDeputy.Rows(doaj)("DataS")))
                            pDeputyName2List.Items.Add(GetString(tblDeputy.Rows(doaj)("DataS")))
                        Next
                    End If

                    ' SQL文を作成する
                    sqlWork = "SELECT t.@DeputyNameField As DeputyName, MIN(t.updatetime) AS _updatetime"
                    ' The template uses @DeputyNameField so the same query can run once for each
                    ' assistant-name column.
                    sqlWork &= " FROM 投票情報 t"
                    sqlWork &= " WHERE t.執行日 = " + GetSqlDayValue(pExecuteDay)
                    sqlWork &= " AND @DeputyNameField <> ''"
                    ' Names already supplied by the master are excluded, so they are not listed
                    ' twice.
                    If sqlIndex <> String.Empty Then sqlWork &= " AND NOT EXISTS (" + sqlIndex + " AND t.@DeputyNameField = DataS)"
                    sqlWork &= " GROUP BY t.@DeputyNameField"
                    ' Sorts by the earliest update time of each name, then by the name itself.
                    sqlWork &= " ORDER BY 2, @DeputyNameField"

                    ' @DeputyNameField を 代理補助者氏名１に置き換える
                    sqlHist = sqlWork.Replace("@DeputyNameField", "代理補助者氏名１")
                    ' SQLを実行する
                    tblDeputy = AppGlobal.DB.GetDataTable(sqlHist)
                    ' Cleared after each successful query, so the error box receives only the SQL
                    ' that failed.
                    sqlHist = String.Empty

                    ' データがある場合、1件づつコントロールに設定する。
                    For dai = 0 To tblDeputy.Rows.Count - 1
                        pDeputyName1List.Items.Add(GetString(tblDeputy.Rows(dai)("DeputyName")))
                    Next

                    ' @DeputyNameField を 代理補助者氏名２に置き換える
                    sqlHist = sqlWork.Replace("@DeputyNameField", "代理補助者氏名２")
                    ' SQLを実行する
                    tblDeputy = AppGlobal.DB.GetDataTable(sqlHist)
                    sqlHist = String.Empty

                    ' データがある場合、1件づつコントロールに設定する。
                    For dao = 0 To tblDeputy.Rows.Count - 1
                        pDeputyName2List.Items.Add(GetString(tblDeputy.Rows(dao)("DeputyName")))
                    Next

                Catch ex0 As MessageDialogErrorException
                    ' Database errors are kept as they are. Any other error is wrapped below so
                    ' that DatabaseIndex can be read from both kinds.
                    ex = ex0
                Catch ex0 As Exception
                    ex = New ExceptionDbSelect(ex0.Message, ex0)
                Finally
                End Try

                If tblDeputy IsNot Nothing Then
                    tblDeputy.Dispose()
                    tblDeputy = Nothing
                End If

                If ex IsNot Nothing Then
                    ShowErrorBox(AppGlobal.User, "代理補助者氏名の取得中にエラーが発生しました。", ex, sqlHist)
                    isSuccess = False
                End If

                ' Stops retrying on success or when the error carries no alternative database
                ' index (Integer.MinValue).
                If ex Is Nothing OrElse ex.DatabaseIndex = Integer.MinValue Then
                    Exit Do
                End If

                ' A Yes result loops back and reloads both lists from the switched database.
                dlgResult = Me.SwitchAliveDatabase(ex.DatabaseIndex)

            Loop While dlgResult = Windows.Forms.DialogResult.Yes

        End If

        ' False only when the last attempt failed. Any items loaded before the failure remain in
        ' the lists.
        Return isSuccess

    End Function

    ''' <summary>
    ''' エンターイベント
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント引数領域</param>
    ''' <remarks></remarks>
    Private Sub BarCodeField_Enter(sender As Object, e As System.EventArgs) Handles _
         TxtSexCode.Enter, TxtNameKanji.Enter, TxtSexName.Enter, TxtBirthday.Enter, TxtNameKana.Enter, _
         TxtLineNum.Enter, TxtPageNum.Enter, TxtBookNum.Enter, _
         TxtPollsCode.Enter, TxtExeDayID.Enter, TxtExecuteDay.Enter, TxtPersonNumber.Enter
        ' Makes the focused field the current barcode target that performBarcodeSearch checks.
        mTxtBarcode = DirectCast(sender, ControlBasisTextbox)
    End Sub

    ''' <summary>
    ''' リーブイベント
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント引数領域</param>
    ''' <remarks></remarks>
    Private Sub BarCodeField_Leave(sender As Object, e As System.EventArgs) Handles _
        TxtSexCode.Leave, TxtNameKanji.Leave, TxtSexName.Leave, TxtBirthday.Leave, TxtNameKana.Leave, _
        TxtLineNum.Leave, TxtPageNum.Leave, TxtBookNum.Leave, _
        TxtPollsCode.Leave, TxtExeDayID.Leave, TxtExecuteDay.Leave, TxtPersonNumber.Leave
        ' Resets the target to the default barcode box when focus leaves any of these fields.
        mTxtBarcode = mTopTxtBarcode
    End Sub

    ''' <summary>
    ''' バーコード入力チェックを実施します。
    ''' </summary>
    ''' <param name="e">キーイベント引数</param>
    ''' <returns>入力値にバーコードが含まれている場合、True。それ以外は、False。</returns>
    ''' <remarks></remarks>
    Private Function performBarcodeSearch(e As System.Windows.Forms.KeyEventArgs) As Boolean

        ' バーコード検索を行ったかを示すフラグ値
        Dim isAction As Boolean = False

        ' Runs once. Each Exit Do works as an early return to the final Return.
        Do

            ' バーコードテキストボックスが設定されていない場合、処理を終了します。
            If mTxtBarcode Is Nothing Then
                Exit Do
            End If

            ' コントロールがフォーカスを保持していない場合、処理を終了します。
            If Not mTxtBarcode.Focused Then
                Exit Do
            End If

            ' バーコードとみなす値が設定されていない場合、処理を終了します。
            If String.IsNullOrEmpty(mTxtBarcode.Text) Then
                Exit Do
            End If

            ' 入力値が空文字で無い事を確認します。
            If mTxtBarcode.Text.Trim = "" Then
                Exit Do
            End If

            ' 入力値を半角変換します。
            Dim inputText As String = StrConv(mTxtBarcode.Text.Trim, VbStrConv.Narrow)
            ' バーコード情報を保持する領域
            Dim barCodeValue As String = String.Empty

            ' バーコードの値であり、規定長以上の場合、振り分け処理を行わせます。
            If IsBarcodeValue(mTxtBarcode, barCodeValue) AndAlso barCodeValue.Length >= DigitNumBarcode Then

                ' A recognised barcode of at least DigitNumBarcode characters starts a search in
                ' any field.
                isAction = True

            Else

                ' 日付項目で、入力値が日付として解釈できる場合、以降の処理を抜けます。
                If mTxtBarcode.GetType Is TxtBirthday.GetType AndAlso isDateLostFocus(inputText) Then Exit Do

                ' 名簿番号欄以外、または名簿番号の桁数を超える入力の場合
                If Not mTxtBarcode Is TxtPersonNumber Or inputText.Length > AppGlobal.System.PlacePersonNumber Then

                    ' 半角英数字のみの入力であるかを確かめます。
                    If Not Regex.IsMatch(inputText, "^[a-zA-Z0-9]+$") Then Exit Do

                    ' Because of the short-circuit above, this fires only when IsBarcodeValue
                    ' returned False but still left a value of at least DigitNumBarcode characters
                    ' in barCodeValue.
                    If barCodeValue.Length >= DigitNumBarcode Then isAction = True

                End If
            End If

            ' The search runs only after the checks above, for input that is neither a date in a
            ' birthday-type field nor a roster number within the allowed length.
            If isAction Then

                ' Stays True unless the discard-confirmation prompt below is shown and declined.
                Dim res As Boolean = True
                ' 保護フラグ：ON AND 受付中 AND 未受付
                If AppGlobal.System.AcceptClearAttention AndAlso State = FormAcceptStateKind.DATA And IsAccept = False Then
                    ' データを破棄して、バーコード検索を行います。よろしいですか?
                    res = AppGlobal.Msg.Show(Me, MessageID.OTHERQUSバーコード検索による破棄確認, Me.BtnAccept.Text, True)
                End If

                If res Then
                    ' The key event is logged before the search runs.
                    traceActionLog("バーコード検索", e)
                    ' バーコード検索
                    actionSearch(SearchKind.バーコード)
                End If

            End If

            ' Ends the single pass of the loop.
            Exit Do

        Loop

        ' Returns True whenever barcode input was detected, even if the user declined the discard
        ' prompt and no search ran.
        Return isAction

    End Function

    ''' <summary>
    ''' テキストボックスのフォーカス消失後処理を行うと仮定して、日付項目へと変換されるかを判定します。
    ''' </summary>
    ''' <param name="inputValue">入力値</param>
    ''' <returns>日付項目に変換される場合、True。それ以外は、False。</returns>
    ''' <remarks></remarks>
    Private Function isDateLostFocus(inputValue As String) As Boolean

        Dim res As Date

        ' Applies the same conversion the date field uses on lost focus, then tests whether the
        ' result parses as a date.
        Return AppGlobal.Format.TryParseDate(AppGlobal.Format.ActionDateControlLostFocus(inputValue), res)

    End Function

    ''' <summary>
    ''' 選挙人名簿一覧で、選択が行われた際に発生するイベントです。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mFormJournal_VoterSelected(sender As Object, e As JournalEventArgs) Handles mFormJournal.VoterSelected

        ' The search keys are copied from the journal selection before the search runs, so the
        ' search uses the selected voter.
        KeyPersonNumber = e.PersonNumber
        KeyListKindCode = e.ListKindCode
        KeyExecuteDay = e.ExecuteDay

        ' 画面検索
        SearchAgain(True, True, False)

    End Sub

    ''' <summary>
    ''' 公証住所有チェック
    ''' </summary>
    ''' <param name="sender">object sender</param>
    ''' <param name="e">eventargs</param>
    ''' <remarks>住所を入れ替える</remarks>
    Private Sub chk公証住所_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk公証住所.CheckedChanged

        ' The label Tags hold the notarized address and the textbox Tags hold the other address.
        ' Only LblAddress1.Tag is checked for Nothing; the other three Tags are expected to be
        ' set.
        If IsNothing(LblAddress1.Tag) = True Then
            Exit Sub
        End If

        ' 公証住所
        If chk公証住所.Checked Then
            ' Checked: the label and textbox both show the notarized address.
            LblAddress1.Text = LblAddress1.Tag.ToString
            TxtAddress1.Text = LblAddress1.Tag.ToString
            LblAddress2.Text = LblAddress2.Tag.ToString
            TxtAddress2.Text = LblAddress2.Tag.ToString
        Else
            ' Unchecked: the label and textbox both show the address kept in the textbox Tags.
            LblAddress1.Text = TxtAddress1.Tag.ToString
            TxtAddress1.Text = TxtAddress1.Tag.ToString
            LblAddress2.Text = TxtAddress2.Tag.ToString
            TxtAddress2.Text = TxtAddress2.Tag.ToString
        End If

    End Sub

    ''' <summary>
    ''' Opens the vote history dialog for the voter currently shown, passing the search keys and the
    ''' name and birthday from the screen.
    ''' </summary>
    Private Sub showTrkList()

        ' A new dialog instance is created on each call.
        Dim dialog As New 投票履歴一覧

        With dialog

            ' プロパティへ値を設定します。
            .KeyExecuteDay = KeyExecuteDay
            .KeyListKindCode = KeyListKindCode
            .KeyPersonNumber = KeyPersonNumber

            ._カナ氏名 = Me.TxtNameKana.Text
            ._カナ氏名項目名 = Me.LblHNameKana.Text

            ._漢字氏名 = LblNameKanji.Text

            ' The personal-number field receives KeyPersonNumber, the same value as the roster
            ' key.
            ._個人番号 = KeyPersonNumber
            ._生年月日 = Me.TxtBirthday.Text

        End With

        ' 履歴一覧ダイアログを表示します。
        dialog.ShowDialog(Me)

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        If Not dialog.IsDisposed Then
            dialog.Dispose()
        End If

        dialog = Nothing

    End Sub

    ''' <summary>
    ''' 検索方式を表します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum SearchKind
        ' バーコード
        バーコード = 2
        ' 名簿番号
        名簿番号 = 4
        ' カナ
        カナ氏名 = 8
        ' 世帯コード
        世帯コード = 16
        ' 属性
        選挙人属性 = 32
        ' 世帯バーコード
        世帯バーコード = 64
        ' 宛名番号
        宛名番号 = 128
        ' 世帯情報 (表示中の選挙人の世帯で検索)
        世帯情報 = 世帯コード
        ' 入力条件 (名簿番号とカナ氏名の入力欄で検索)
        入力条件 = 名簿番号 Or カナ氏名
    End Enum

    ''' <summary>
    ''' The three-state result lets a later step know whether an earlier step already asked the
    ''' user.
    ''' </summary>
    Private Enum confirmResult
        confirmedOK
        confirmedCancel
        notConfirmed
    End Enum

    ''' <summary>
    ''' 受付実施確認
    ''' </summary>
    ''' <returns>実行してよい場合、True、Falseの場合キャンセルとして取り扱う。</returns>
    ''' <remarks></remarks>
    Protected Overridable Function confirmAccept() As Boolean

        ' Starts as notConfirmed. Only confirmedCancel stops the acceptance.
        Dim cr As confirmResult

        cr = confirmResult.notConfirmed

        ' A failed election-selection check cancels at once, and the later prompts are skipped.
        If acceptCheckSelectElection() = False Then
            cr = confirmResult.confirmedCancel
        End If

        ' The vote-reason step is skipped once the result is cancelled.
        If cr <> confirmResult.confirmedCancel Then
            '投票事由による受付実施確認
            cr = confirmAcceptVoteReason45(cr)
        End If

        '受付実施
        If cr = confirmResult.notConfirmed Then
            ' The generic prompt appears only if no earlier step already confirmed or cancelled,
            ' and only when AcceptShowMessage is on.
            If AppGlobal.System.AcceptShowMessage Then
                If AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS受付実施, Me.BtnAccept.Text) Then
                    cr = confirmResult.confirmedOK
                Else
                    cr = confirmResult.confirmedCancel
                End If
            End If
        End If

        ' notConfirmed also allows acceptance. For example, with AcceptShowMessage off and no
        ' reason prompt, the result is True.
        Return cr <> confirmResult.confirmedCancel

    End Function

    ''' <summary>
    ''' 投票事由による受付実施確認
    ''' </summary>
    ''' <param name="pConfirmResultNow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function confirmAcceptVoteReason45(ByVal pConfirmResultNow As confirmResult) As confirmResult

        ' The incoming result is returned unchanged unless a case below sets it.
        Dim cr As confirmResult = pConfirmResultNow
        Dim kubun As String

        ' 投票事由による確認を行う場合
        If AppGlobal.System.AcceptVoteReason45Message = True Then

            ' 投票事由を取得する
            Dim pKuBunBilText As String = ""

            ' The base getVoteReasonEx returns "", which falls to Case Else. Only an override can
            ' produce the codes below.
            kubun = getVoteReasonEx(True, pKuBunBilText)

            ' Option Compare Text makes "z" match "Z" as well.
            Select Case kubun
                ' "Z" cancels without showing any prompt.
                Case "Z"
                    ' キャンセル
                    cr = confirmResult.confirmedCancel
                ' Reasons "4" and "5" show the same prompt with the reason text. Yes sets
                ' confirmedOK, so confirmAccept skips its generic prompt.
                Case "4"
                    If AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS受付実施投票事由, pKuBunBilText, Me.BtnAccept.Text, True) Then
                        cr = confirmResult.confirmedOK
                    Else
                        cr = confirmResult.confirmedCancel
                    End If
                Case "5"
                    If AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS受付実施投票事由, pKuBunBilText, Me.BtnAccept.Text, True) Then
                        cr = confirmResult.confirmedOK
                    Else
                        cr = confirmResult.confirmedCancel
                    End If
                ' Any other code leaves the result as it came in.
                Case Else

            End Select
        End If

        Return cr

    End Function

    ''' <summary>
    ''' 受付不可選挙が存在する時の確認
    ''' </summary>
    ''' <param name="pConfirmResultNow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function confirmAcceptSomeElectionsAcceptable(ByVal pConfirmResultNow As confirmResult) As confirmResult

        ' Unchanged when no partial-acceptance list is returned.
        Dim cr As confirmResult = pConfirmResultNow
        Dim sl As List(Of String) = getSomeElectionsAcceptable()
        Dim pMsg As String = ""
        Dim s As String

        ' A non-empty list means some elections can be accepted and others cannot.
        If sl.Count >= 1 Then

            For Each s In sl
                ' Entries are joined with "↓". For example, {A, B} becomes " ・A↓ ・B".
                If pMsg.Length >= 1 Then pMsg &= "↓"
                pMsg &= " ・" & s
            Next

            ' Yes confirms acceptance of only the listed elections. No cancels.
            If AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS受付実施受付不可あり, Me.BtnAccept.Text, pMsg, Me.BtnAccept.Text, True) Then
                cr = confirmResult.confirmedOK
            Else
                cr = confirmResult.confirmedCancel
            End If

        End If

        ' Returns the incoming result when the list is empty, otherwise the user's answer.
        Return cr
    End Function

    ''' <summary>
    ''' Returns the names of the acceptable elections, but only when at least one election is not
    ''' acceptable.
    ''' </summary>
    Private Function getSomeElectionsAcceptable() As List(Of String)

        Dim iElection As Integer
        Dim rt As New List(Of String)
        Dim AcceptableAll As Boolean

        ' Set to False by the first election whose ShowEnabledState is False.
        AcceptableAll = True

        For iElection = 0 To ElectionState.Count - 1
            ' Names are collected in ElectionState order.
            If ElectionState(iElection).ShowEnabledState Then
                rt.Add(ElectionState(iElection).Election.DefaultName)
            Else
                AcceptableAll = False
            End If
        Next

        ' When every election is acceptable, the list is cleared. For example, 3 elections with 2
        ' enabled return 2 names, while 3 enabled return none.
        If AcceptableAll Then
            rt.Clear()
        End If

        ' Also empty when no election is enabled.
        Return rt

    End Function

    ''' <summary>
    ''' 投票事由取得
    ''' </summary>
    ''' <param name="pReturnValueEx"></param>
    ''' <param name="pName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function getVoteReasonEx(ByVal pReturnValueEx As Boolean, ByRef pName As String) As String
        ' pReturnValueEx 未使用
        Return ""
    End Function

    ''' <summary>ツールチップの作成と、外観の初期化を行います。</summary>
    ''' <param name="pCtrl">フォントを取得するためのコントロール</param>
    Private Sub initToolTipEx(ByVal pCtrl As Control)
        ' Created once, using the font of the first control passed. Later calls keep that font.
        If mToolTipEx Is Nothing Then
            mToolTipEx = New ToolTipEx(pCtrl.Font)
        End If
    End Sub

    ''' <summary>指定のコントロールにツールチップを設定します。</summary>
    ''' <param name="pCtrl">ツールチップを設定するコントロール</param>
    ''' <param name="pText">ツールチップに表示するテキスト</param>
    Private Sub setToolTipEx(ByVal pCtrl As Control, ByVal pText As String)
        ' initToolTipEx must run first, or mToolTipEx is Nothing.
        mToolTipEx.SetToolTip(pCtrl, pText)
    End Sub

    ''' <summary>生年月日にマウスが置かれた時に、マウスが長時間停止している場合の動作を定義します。</summary>
    ''' <param name="sender">イベントの発生したコントロール</param>
    ''' <param name="e">イベント情報</param>
    Private Sub TxtBirthday_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBirthday.MouseEnter
        ' The tooltip is built on first hover and its text is refreshed on every hover.
        initToolTipEx(TxtBirthday)
        Dim s As String = ""
        Dim d As Date
        ' An unparsable birthday leaves s empty. A parsed date is shown as yyyyMMdd, for example
        ' 19800102.
        If AppGlobal.Format.TryParseDate(TxtBirthday.Text, d) Then s = d.ToString("yyyyMMdd")
        setToolTipEx(TxtBirthday, s)
    End Sub

End Class
