' Validates the vote-information rows of the DgvElectionList grid and turns each accepted value
' into a column-name/SQL-literal pair for a later update. updateVoteInfoGetInput_2 reads rows 2
' through 10 in order, taking the label from column 0 for messages and the entered value from
' column 2. It appends one pair per row to datEdit, so a successful call adds nine pairs. Whether
' a row is required, optional or forbidden depends on the reception code and vote-state code the
' caller passes in. The first failing row stops the call with a message, a red highlighted cell
' and False, and the pairs already added stay in datEdit. Option Compare Text makes the =
' comparisons here textual, while the String.Equals calls stay ordinal.
Option Compare Text

Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    '----------------------------------------------------------------------
    '機能：入力されたデータが正しいかどうかを調査し、更新用配列を生成する
    '引数：str受付区分   :[IN]受付区分を表す文字列
    '      str投票状態   :[IN]投票状態を表す文字列
    '      str投票方法   :[OUT]選択されている投票方法を表す文字列
    '      datEdit       :[OUT]更新用データ格納配列
    '戻値：入力データ正常→TRUE
    '      入力データ不正→FALSE
    '----------------------------------------------------------------------
    Private Function updateVoteInfoGetInput_2(ByRef str受付区分 As String, ByRef str投票状態 As String, _
                                              ByRef str投票方法 As String, ByRef datEdit As ArrayList) As Boolean

        ' Holds the IsDate result for the two free-text date-time rows (rows 3 and 9); the
        ' vote-date row uses TryParseDate instead.
        Dim isEnterdDate As Boolean '入力日チェック

        ' Row labels from column 0 only feed the message text, so each section re-reads itemName
        ' for its own row before validating.
        Dim itemName As String = DgvElectionList(0, 2).Value.ToString _
                             '名前

        '================================================================
        ' 変数定義
        '================================================================
        Dim strComboData As String   'コンボボックスの内容をDBテーブルから取り出した値を格納する
        Dim strComboID As String     'コンボボックスの内容をDBテーブルコードにしたものを格納する
        Dim dttmInputDatetime As DateTime    '入力された日付の一時格納
        '================================================================
        '投票事由取得
        '================================================================
        strComboData = String.Empty
        strComboID = String.Empty
        ' dttmInputDatetime is the shared parse target; it is reset to MinValue before rows 3 and
        ' 5 so an empty entry stays recognisable, and row 5 relies on that sentinel to choose
        ' NULL.
        dttmInputDatetime = DateTime.MinValue

        strComboData = DgvElectionList(2, 2).Value            '選択されているコンボボックスの内容を取得
        ' getStrComboID maps the displayed text back to its key in the named table; an empty
        ' result is treated as nothing chosen by every check that follows.
        strComboID = Me.getStrComboID("投票事由マスタ", "c_key", "c_data", "c_key", strComboData)    '選択されているコンボの実体を取得

        '投票事由がない場合
        If strComboID.Length < 1 AndAlso Not (str受付区分 = "02") Then
            'メッセージ表示して
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, itemName)
            ' Failure pattern used for every row: together with the message above, the offending
            ' column-2 cell is painted red and selected, and the grid gets focus so the user lands
            ' on the field before False is returned.
            DgvElectionList(2, 2).Style.BackColor = Color.Red
            DgvElectionList(2, 2).Selected = True
            DgvElectionList.Select()

            Return False                              '処理終了
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboID.Length < 1 Then
            ' A missing reason passes the check above only for reception code "02", and it is then
            ' stored as the bare word NULL rather than a quoted key.
            datEdit.Add({"投票事由", "NULL"})
        Else
            ' GetSqlStringValue turns the key into the SQL string literal; missing values
            ' throughout are written as the unquoted word NULL.
            datEdit.Add({"投票事由", GetSqlStringValue(strComboID)})
        End If

        '================================================================
        '処理日　チェック
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 3).Value.ToString _
                        '名前
        strComboData = DgvElectionList(2, 3).Value.ToString()      '選択されているテキストボックスの内容を取得
        dttmInputDatetime = DateTime.MinValue

        '全数字を半角変換
        strComboData = StrConv(strComboData, VbStrConv.Narrow, 0)
        ' StrConv with VbStrConv.Narrow turns full-width characters into half-width before
        ' parsing, so digits typed in full-width mode can still be read as a date.
        If strComboData.Length > 0 Then
            ' A non-empty value must pass IsDate; an empty one skips this test and is judged only
            ' by the required-state rule below.
            isEnterdDate = IsDate(strComboData)

            If isEnterdDate = False Then
                'エラーメッセージを表示して処理を抜ける
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, itemName)
                DgvElectionList(2, 3).Style.BackColor = Color.Red
                DgvElectionList(2, 3).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        ' The name-list processing date is mandatory only for vote states "10", "6" and "7"; for
        ' any other state an empty cell is accepted and stored as NULL.
        If strComboData.Length < 1 AndAlso (str投票状態.Equals("10") Or str投票状態.Equals("6") Or str投票状態.Equals("7")) Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
            DgvElectionList(2, 3).Style.BackColor = Color.Red
            DgvElectionList(2, 3).Selected = True
            DgvElectionList.Select()

            Return False
        End If

        If strComboData <> String.Empty Then
            ' Only reached for text that IsDate already accepted; ParseDate converts it, and the
            ' result is passed to GetSqlDateTimeValue below.
            dttmInputDatetime = AppGlobal.Format.ParseDate(strComboData)
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboData.Length < 1 Then
            datEdit.Add({"名簿対照処理日時", "NULL"})
        Else
            datEdit.Add({"名簿対照処理日時", GetSqlDateTimeValue(dttmInputDatetime)})
        End If

        '================================================================
        '処理端末　取得
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 4).Value.ToString _
                        '名前
        strComboData = String.Empty
        ' The terminal is free text: it is trimmed but neither narrowed nor looked up, and is
        ' stored as entered.
        strComboData = CStr(DgvElectionList(2, 4).Value).Trim()
        ' Same required states as the processing date ("6", "7", "10"), so a record in one of
        ' those states must carry both the date and the terminal.
        If strComboData.Length < 1 AndAlso (str投票状態.Equals("6") Or str投票状態.Equals("7") Or str投票状態.Equals("10")) Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
            DgvElectionList(2, 4).Style.BackColor = Color.Red
            DgvElectionList(2, 4).Selected = True
            DgvElectionList.Select()

            Return False
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboData.Length < 1 Then
            datEdit.Add({"名簿対照処理端末", "NULL"})
        Else
            datEdit.Add({"名簿対照処理端末", GetSqlStringValue(strComboData)})
        End If

        '================================================================
        '投票日　チェック
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 5).Value.ToString _
                        '名前
        strComboData = DgvElectionList(2, 5).Value.ToString()      '選択されているテキストボックスの内容を取得
        ' Reset so that an empty vote date leaves the MinValue sentinel that later decides between
        ' NULL and a day literal.
        dttmInputDatetime = DateTime.MinValue
        '全数字を半角変換
        strComboData = StrConv(strComboData, VbStrConv.Narrow, 0)
        ' TryParseDate validates and fills dttmInputDatetime in one step; this row is narrowed but
        ' not trimmed before parsing.
        If strComboData.Length > 0 AndAlso Not AppGlobal.Format.TryParseDate(strComboData, dttmInputDatetime) Then
            'エラーメッセージを表示して処理を抜ける
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, itemName)
            DgvElectionList(2, 5).Style.BackColor = Color.Red
            DgvElectionList(2, 5).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        '不在の時に項目の設定の調査
        Dim absence As Boolean = str受付区分.Equals("11") Or _
                                 str受付区分.Equals("12") Or _
                                 str受付区分.Equals("13") Or _
                                 str受付区分.Equals("14") Or _
                                 str受付区分.Equals("15") Or _
                                 str受付区分.Equals("16") Or _
                                 str受付区分.Equals("51") Or _
                                 str受付区分.Equals("52") Or _
                                 str受付区分.Equals("53") Or _
                                 str受付区分.Equals("54")

        ' Empty vote date: for reception codes "01" and "02" it is required unless the state is
        ' "10"; for the ten absence codes it is required only when UseAbsenceVotingDay is on and
        ' the state is "2"; any other combination accepts an empty date.
        If strComboData.Length < 1 Then
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                If Not str投票状態 = "10" Then
                    AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
                    DgvElectionList(2, 5).Style.BackColor = Color.Red
                    DgvElectionList(2, 5).Selected = True
                    DgvElectionList.Select()

                    Return False
                End If
            ElseIf absence AndAlso AppGlobal.System.UseAbsenceVotingDay AndAlso (str投票状態.Equals("2")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
                DgvElectionList(2, 5).Style.BackColor = Color.Red
                DgvElectionList(2, 5).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        ' Filled vote date: an absence code may carry one only under the same condition that makes
        ' it required, meaning UseAbsenceVotingDay on and state "2", and state "10" forbids a vote
        ' date for every code. Example: code "12" with state "2" and the setting on is accepted;
        ' the same code with state "3" gets 項目設定不可.
        If strComboData.Length > 0 Then
            If absence Then
                If Not AppGlobal.System.UseAbsenceVotingDay OrElse Not str投票状態.Equals("2") Then
                    AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                    DgvElectionList(2, 5).Style.BackColor = Color.Red
                    DgvElectionList(2, 5).Selected = True
                    DgvElectionList.Select()

                    Return False
                End If
            End If

            If str投票状態.Equals("10") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 5).Style.BackColor = Color.Red
                DgvElectionList(2, 5).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If
        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If dttmInputDatetime = DateTime.MinValue Then
            ' The choice is made on the parsed value rather than the text, because TryParseDate
            ' has filled dttmInputDatetime for every non-empty entry that got this far; this row
            ' uses GetSqlDayValue, unlike the two date-time rows.
            datEdit.Add({"投票日", "NULL"})
        Else
            datEdit.Add({"投票日", GetSqlDayValue(dttmInputDatetime)})
        End If

        '================================================================
        '投票方法　取得
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 6).Value.ToString _
                                                    '名前
        strComboData = String.Empty
        strComboID = String.Empty
        strComboData = CStr(DgvElectionList(2, 6).Value).Trim()      '選択されているコンボボックスの内容を取得
        ' The voting method is required for every reception code and state, so an empty or unknown
        ' selection always stops the call.
        strComboID = Me.getStrComboID("投票方法マスタ", "c_key", "c_data", "c_key", strComboData)
        '投票方法がない場合
        If strComboID.Length < 1 Then
            'メッセージ表示して
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, itemName)
            DgvElectionList(2, 6).Style.BackColor = Color.Red
            DgvElectionList(2, 6).Selected = True
            DgvElectionList.Select()

            Return False
        End If
        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboID.Length < 1 Then
            datEdit.Add({"投票方法", "NULL"})
        Else
            datEdit.Add({"投票方法", GetSqlStringValue(strComboID)})
        End If
        ' The method key goes back through str投票方法 only when this row succeeds; on an earlier
        ' False the caller's variable keeps its previous value.
        str投票方法 = strComboID
        '================================================================
        '投票結果　取得
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 7).Value.ToString _
                        '名前
        strComboData = String.Empty
        strComboID = String.Empty
        strComboData = CStr(DgvElectionList(2, 7).Value).Trim()      '選択されているコンボボックスの内容を取得
        ' The result key is looked up in 不在受理結果マスタ and then follows the rule set shared by rows 7
        ' to 10.
        strComboID = Me.getStrComboID("不在受理結果マスタ", "c_key", "c_data", "c_key", strComboData)

        ' Rows 7 to 10 share one rule set: required for reception codes "01" and "02" unless the
        ' state is "10", and forbidden when the reception code is one of the ten absence codes or
        ' the state is "10".
        If strComboID.Length < 1 AndAlso (str受付区分.Equals("01") Or str受付区分.Equals("02")) AndAlso Not (str投票状態 = "10") Then
            'メッセージ表示して
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
            DgvElectionList(2, 7).Style.BackColor = Color.Red
            DgvElectionList(2, 7).Selected = True
            DgvElectionList.Select()

            Return False                              '処理終了
        End If

        If strComboID.Length > 0 Then
            ' These are the same ten codes held in absence, written out again.
            If str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                    str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                    str受付区分.Equals("51") Or str受付区分.Equals("52") Or str受付区分.Equals("53") Or _
                    str受付区分.Equals("54") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 7).Style.BackColor = Color.Red
                DgvElectionList(2, 7).Selected = True
                DgvElectionList.Select()

                Return False
            End If

            If str投票状態.Equals("10") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 7).Style.BackColor = Color.Red
                DgvElectionList(2, 7).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboID.Length < 1 Then
            datEdit.Add({"投票結果", "NULL"})
        Else
            datEdit.Add({"投票結果", GetSqlStringValue(strComboID)})
        End If

        '================================================================
        '投票区(投票所)　取得
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 8).Value.ToString _
               '名前
        strComboData = String.Empty
        strComboID = String.Empty
        strComboData = CStr(DgvElectionList(2, 8).Value).Trim()      '選択されているコンボボックスの内容を取得
        ' An empty place skips the lookup entirely, which leaves strComboID empty so that the
        ' required check below decides.
        If strComboData.Length > 0 Then
            ' SystemBefore selects the lookup table, 受付場所情報 keyed by 受付場所コード or else 投票区_共通投票所マスタ
            ' keyed by 投票区コード; either way the key is stored in 投票場所.
            If AppGlobal.System.SystemBefore Then
                strComboID = Me.getStrComboID("受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", strComboData)
            ElseIf Not AppGlobal.System.SystemBefore Then '選挙委員会・共通投票所方式
                strComboID = Me.getStrComboID("投票区_共通投票所マスタ", "投票区コード", "投票区名", "投票区コード", strComboData)    '選択されているコンボの実体を取得
            End If
        End If
        '投票区がない場合
        If strComboID.Length < 1 AndAlso (str受付区分.Equals("01") Or str受付区分.Equals("02")) AndAlso Not (str投票状態 = "10") Then
            'メッセージ表示して
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
            DgvElectionList(2, 8).Style.BackColor = Color.Red
            DgvElectionList(2, 8).Selected = True
            DgvElectionList.Select()

            Return False                              '処理終了
        End If

        If strComboID.Length > 0 Then
            If str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                    str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                    str受付区分.Equals("51") Or str受付区分.Equals("52") Or str受付区分.Equals("53") Or _
                    str受付区分.Equals("54") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 8).Style.BackColor = Color.Red
                DgvElectionList(2, 8).Selected = True
                DgvElectionList.Select()

                Return False
            End If

            If str投票状態.Equals("10") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 8).Style.BackColor = Color.Red
                DgvElectionList(2, 8).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboID.Length < 1 Then
            datEdit.Add({"投票場所", "NULL"})
        Else
            datEdit.Add({"投票場所", GetSqlStringValue(strComboID)})
        End If
        '================================================================
        '投票処理日　チェック
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 9).Value.ToString _
                        '名前
        strComboData = String.Empty
        ' Unlike row 3, the text is trimmed before narrowing, so a blank-only entry counts as
        ' empty here.
        strComboData = CStr(DgvElectionList(2, 9).Value).Trim()      '選択されているテキストボックスの内容を取得
        '全数字を半角変換
        strComboData = StrConv(strComboData, VbStrConv.Narrow, 0)
        If strComboData.Length > 0 Then
            isEnterdDate = IsDate(strComboData)
            If isEnterdDate = False Then
                'エラーメッセージを表示して処理を抜ける
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, itemName)
                DgvElectionList(2, 9).Style.BackColor = Color.Red
                DgvElectionList(2, 9).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        ' Required under the shared rule for rows 7 to 10: reception code "01" or "02" and a state
        ' other than "10".
        If strComboData.Length < 1 AndAlso (str受付区分.Equals("01") Or str受付区分.Equals("02")) AndAlso Not (str投票状態 = "10") Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
            DgvElectionList(2, 9).Style.BackColor = Color.Red
            DgvElectionList(2, 9).Selected = True
            DgvElectionList.Select()

            Return False
        End If

        If strComboData.Length > 0 Then
            If str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                    str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                    str受付区分.Equals("51") Or str受付区分.Equals("52") Or str受付区分.Equals("53") Or _
                    str受付区分.Equals("54") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 9).Style.BackColor = Color.Red
                DgvElectionList(2, 9).Selected = True
                DgvElectionList.Select()

                Return False
            End If

            If str投票状態.Equals("10") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 9).Style.BackColor = Color.Red
                DgvElectionList(2, 9).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        ' dttmInputDatetime is not reset for this row and still holds the vote date, but it is
        ' only read when the text is non-empty, and in that case ParseDate overwrites it first.
        If strComboData <> String.Empty Then
            dttmInputDatetime = AppGlobal.Format.ParseDate(strComboData)
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboData.Length < 1 Then
            datEdit.Add({"投票処理日時", "NULL"})
        Else
            datEdit.Add({"投票処理日時", GetSqlDateTimeValue(dttmInputDatetime)})
        End If

        '================================================================
        '投票処理端末　取得
        '================================================================
        '設定した値を復帰
        itemName = DgvElectionList(0, 10).Value.ToString _
                        '名前
        strComboData = String.Empty
        strComboData = CStr(DgvElectionList(2, 10).Value).Trim()
        ' Trimmed free text, checked with the same required and forbidden rules as rows 7 to 9.
        If strComboData.Length < 1 AndAlso (str受付区分.Equals("01") Or str受付区分.Equals("02")) AndAlso Not (str投票状態 = "10") Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, itemName)
            DgvElectionList(2, 10).Style.BackColor = Color.Red
            DgvElectionList(2, 10).Selected = True
            DgvElectionList.Select()

            Return False
        End If
        If strComboData.Length > 0 Then
            If str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                         str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                         str受付区分.Equals("51") Or str受付区分.Equals("52") Or str受付区分.Equals("53") Or _
                         str受付区分.Equals("54") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 10).Style.BackColor = Color.Red
                DgvElectionList(2, 10).Selected = True
                DgvElectionList.Select()

                Return False
            End If

            If str投票状態.Equals("10") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, itemName)
                DgvElectionList(2, 10).Style.BackColor = Color.Red
                DgvElectionList(2, 10).Selected = True
                DgvElectionList.Select()

                Return False
            End If
        End If

        '文字データが入っていればそのまま代入、何もデータがなければNULLに変更する
        If strComboData.Length < 1 Then
            datEdit.Add({"投票処理端末", "NULL"})
        Else
            datEdit.Add({"投票処理端末", GetSqlStringValue(strComboData)})
        End If
        ' Reaching here means all nine pairs were appended in grid order: 投票事由, 名簿対照処理日時,
        ' 名簿対照処理端末, 投票日, 投票方法, 投票結果, 投票場所, 投票処理日時, 投票処理端末.
        Return True

    End Function

End Class
