Option Compare Text
Option Explicit On

Imports Mirenia.Common
Imports Mirenia.CommonDB
Imports Mirenia.DataBase


Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Column 0 of each row holds the item label used in messages and column 2 the edited value;
    ''' these methods read fixed rows 26 to 44, so inserting or reordering rows shifts every index
    ''' below.
    ''' </summary>
    Protected WithEvents DgvElectionList As System.Windows.Forms.DataGridView

    '======================================================================
    ' アクセス情報取得・チェック＆設定
    '======================================================================

    '----------------------------------------------------------------------
    '   
    '----------------------------------------------------------------------
    'データグリッド
    Private Function updateVoteInfoGetInput_5(ByRef str受付区分 As String, ByRef str投票状態 As String, ByRef str投票方法 As String, ByRef datEdit As ArrayList) As Boolean
        '投票立会人
        Dim str拡大投票日時区分 As String
        ' Adds witness, proxy reason and proxy helper columns to datEdit. Witnesses are optional,
        ' but the proxy reason and both helpers must be filled together or not at all.
        Dim str投票立会人１ As String
        Dim str投票立会人２ As String
        Dim str項目名 As String
        Dim str代理事由 As String
        '投票立会人１
        str投票立会人１ = CStr(DgvElectionList(2, 26).Value).Trim
        '投票立会人２
        str投票立会人２ = CStr(DgvElectionList(2, 27).Value).Trim
        ' Empty input is stored as NULL rather than an empty string; every field below follows the
        ' same rule.
        If str投票立会人１.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"投票立会人１", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"投票立会人１", GetSqlStringValue(str投票立会人１)})
        End If
        If str投票立会人２.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"投票立会人２", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"投票立会人２", GetSqlStringValue(str投票立会人２)})
        End If

        str項目名 = String.Empty
        str代理事由 = String.Empty
        str拡大投票日時区分 = String.Empty

        '代理事由
        str代理事由 = CStr(DgvElectionList(2, 28).Value).Trim
        ' From here str拡大投票日時区分 holds the proxy reason key returned by the master lookup, and the
        ' two witness variables are reused for the helper names.
        str拡大投票日時区分 = Me.getStrComboID("代理事由マスタ", "c_key", "c_data", "c_key", str代理事由)

        '代理補助者氏名１
        str投票立会人１ = CStr(DgvElectionList(2, 29).Value).Trim
        '代理補助者氏名２
        str投票立会人２ = CStr(DgvElectionList(2, 30).Value).Trim

        ' If any one of the proxy reason or the two helper names is given, all three become
        ' required. Checks run in row order, so only the first empty row is flagged.
        If str拡大投票日時区分.Length > 0 Or (str投票立会人１.Length > 0 Or str投票立会人２.Length > 0) Then

            If str拡大投票日時区分.Length < 1 Then
                '項目名を取得
                str項目名 = DgvElectionList(0, 28).Value.ToString
                '「は必須項目です。」 
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, str項目名)
                'フォーカスをセット
                DgvElectionList(2, 28).Style.BackColor = Color.Red
                ' On failure the cell is marked red and selected, the grid gets focus, and False
                ' is returned. Pairs already added to datEdit stay there.
                DgvElectionList(2, 28).Selected = True
                DgvElectionList.Select()

                Return False

            ElseIf str投票立会人１.Length < 1 Then
                '項目名を取得
                str項目名 = DgvElectionList(0, 29).Value.ToString
                '「は必須項目です。」 
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, str項目名)
                'フォーカスをセット
                DgvElectionList(2, 29).Style.BackColor = Color.Red
                DgvElectionList(2, 29).Selected = True
                DgvElectionList.Select()
                Return False

            ElseIf str投票立会人２.Length < 1 Then
                '項目名を取得
                str項目名 = DgvElectionList(0, 30).Value.ToString
                '「は必須項目です。」 
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, str項目名)
                'フォーカスをセット
                DgvElectionList(2, 30).Style.BackColor = Color.Red
                DgvElectionList(2, 30).Selected = True
                DgvElectionList.Select()
                Return False

            End If
        End If
        ' This point is reached only when the three proxy fields are all empty or all filled.
        If str拡大投票日時区分.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"代理事由", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"代理事由", GetSqlStringValue(str拡大投票日時区分)})
        End If
        If str投票立会人１.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"代理補助者氏名１", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"代理補助者氏名１", GetSqlStringValue(str投票立会人１)})
        End If
        If str投票立会人２.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"代理補助者氏名２", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"代理補助者氏名２", GetSqlStringValue(str投票立会人２)})
        End If
        Return True
    End Function

    '----------------------------------------------------------------------
    '   
    '----------------------------------------------------------------------
    'データグリッド
    Private Function updateVoteInfoGetInput_6(ByRef str受付区分 As String, ByRef str投票状態 As String, ByRef str投票方法 As String, ByRef datEdit As ArrayList) As Boolean
        '返票
        Dim str項目名 As String
        ' Adds the returned-ballot columns. When the vote state is "3", the reason, date, place,
        ' processing time and terminal are all required.
        Dim str日付 As String
        Dim dtm日付 As DateTime
        Dim bln日付 As Boolean
        Dim int位置 As Integer
        Dim str返票受付場所 As String
        Dim str返票受付事由 As String

        '返票受付事由
        str項目名 = DgvElectionList(0, 31).Value.ToString
        str返票受付場所 = String.Empty
        str返票受付事由 = String.Empty
        '返票事由
        str返票受付場所 = CStr(DgvElectionList(2, 31).Value).Trim
        '返票受付事由
        str返票受付事由 = Me.getStrComboID("返票事由マスタ", "c_key", "c_data", "c_key", str返票受付場所)
        ' The check uses the looked-up key, so text with no match in the master counts as empty.
        If str投票状態.Equals("3") And str返票受付事由.Length < 1 Then
            '「は必須項目です。」 
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)
            'フォーカスをセット
            DgvElectionList(2, 31).Style.BackColor = Color.Red
            DgvElectionList(2, 31).Selected = True
            DgvElectionList.Select()
            Return False
        End If
        'データグリッド「返票受付事由」を取得
        If str返票受付事由.Length < 1 Then
            datEdit.Add(New String() {"返票事由", "NULL"})
        Else
            datEdit.Add(New String() {"返票事由", GetSqlStringValue(str返票受付事由)})
        End If

        '返票受付日
        '項目名を取得
        str項目名 = DgvElectionList(0, 32).Value.ToString
        dtm日付 = Nothing
        '   初期化
        str日付 = String.Empty
        '　返票受付日を取得
        str日付 = CStr(DgvElectionList(2, 32).Value).Trim
        '日付文字を半角に言換
        str日付 = StrConv(str日付, VbStrConv.Narrow)
        ' The text is narrowed first, so full-width digits pass IsDate and ParseDate the same as
        ' half-width ones.
        If str日付.Length > 0 Then
            '日付かどうかをチェック
            bln日付 = IsDate(str日付)
            If bln日付 = False Then
                '日付形式エラー
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, str項目名)
                DgvElectionList(2, 32).Style.BackColor = Color.Red
                DgvElectionList(2, 32).Selected = True
                DgvElectionList.Select()
                Return False
            End If
        Else
            If str投票状態.Equals("3") And str日付.Length < 1 Then
                '「は必須項目です。」 
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)
                DgvElectionList(2, 32).Style.BackColor = Color.Red
                DgvElectionList(2, 32).Selected = True
                DgvElectionList.Select()
            
                Return False
            End If
        End If
        ' ParseDate runs only on text that IsDate has already accepted. An empty cell leaves dtm日付
        ' unused.
        If str日付 <> String.Empty Then
            dtm日付 = AppGlobal.Format.ParseDate(str日付)
        End If
        'データグリッド「返票受付日」を取得
        If str日付.Length < 1 Then
            datEdit.Add(New String() {"返票受付日", "NULL"})
        Else
            datEdit.Add(New String() {"返票受付日", GetSqlDateTimeValue(dtm日付)})
        End If

        '返票受付場所
        '項目名を取得
        str項目名 = DgvElectionList(0, 33).Value.ToString
        '　返票受付場所を取得
        str返票受付場所 = CStr(DgvElectionList(2, 33).Value).Trim
        'Bug No.0341 2010/06/24 ｺﾒﾝﾄ
        '半角ｺﾛﾝが含まれていた場合、ｺﾛﾝまでの文字列を取得する
        int位置 = InStr(str返票受付場所, ":", CompareMethod.Text)
        ' InStr is 1-based and Substring is 0-based, so the first int位置 - 1 characters are the
        ' part before the colon. For example "12:North hall" gives "12". A value that starts with
        ' a colon becomes empty.
        If int位置 > 0 Then
            str返票受付場所 = str返票受付場所.Substring(0, int位置 - 1)
        End If
        ' The required check runs after the colon cut, so a value made only of ":..." is treated
        ' as missing.
        If str投票状態.Equals("3") And str返票受付場所.Length < 1 Then
            '「は必須項目です。」 
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)
            DgvElectionList(2, 33).Style.BackColor = Color.Red
            DgvElectionList(2, 33).Selected = True
            DgvElectionList.Select()
            Return False
        End If
        If str返票受付場所.Length < 1 Then
            datEdit.Add(New String() {"返票受付場所", "NULL"})
        Else
            datEdit.Add(New String() {"返票受付場所", GetSqlStringValue(str返票受付場所)})
        End If


        '返票受付処理日時
        'データグリッド項目名を取得
        str項目名 = DgvElectionList(0, 34).Value.ToString
        '返票受付処理日時を取得
        str日付 = CStr(DgvElectionList(2, 34).Value).Trim
        '日付文字を半角に言換
        str日付 = StrConv(str日付, VbStrConv.Narrow)
        If str日付.Length > 0 Then
            bln日付 = IsDate(str日付)
            If bln日付 = False Then
                '日付形式エラー
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, str項目名)
                DgvElectionList(2, 34).Style.BackColor = Color.Red
                DgvElectionList(2, 34).Selected = True
                DgvElectionList.Select()
                Return False
            End If
        Else
            If str投票状態.Equals("3") And str日付.Length < 1 Then
                '「は必須項目です。」 
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)
                DgvElectionList(2, 34).Style.BackColor = Color.Red
                DgvElectionList(2, 34).Selected = True
                DgvElectionList.Select()
                Return False
            End If
        End If
        ' dtm日付 may still hold the receipt date, but it is only written when this cell is
        ' non-empty and was parsed just above.
        If str日付 <> String.Empty Then
            dtm日付 = AppGlobal.Format.ParseDate(str日付)
        End If
        If str日付.Length < 1 Then
            datEdit.Add(New String() {"返票受付処理日時", "NULL"})
        Else
            datEdit.Add(New String() {"返票受付処理日時", GetSqlDateTimeValue(dtm日付)})
        End If

        '返票受付処理端末
        '項目名を取得
        str項目名 = DgvElectionList(0, 35).Value.ToString
        '　返票受付処理端末を取得
        str返票受付場所 = CStr(DgvElectionList(2, 35).Value).Trim
        ' str返票受付場所 is reused here for the processing terminal; the place was already added to
        ' datEdit.
        If str投票状態.Equals("3") And str返票受付場所.Length < 1 Then
            '「は必須項目です。」 
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)

            DgvElectionList(2, 35).Style.BackColor = Color.Red
            DgvElectionList(2, 35).Selected = True
            DgvElectionList.Select()

            Return False
        End If


        If str返票受付場所.Length < 1 Then
            datEdit.Add(New String() {"返票受付処理端末", "NULL"})
        Else
            datEdit.Add(New String() {"返票受付処理端末", GetSqlStringValue(str返票受付場所)})
        End If

        Return True
    End Function

    '----------------------------------------------------------------------
    '   
    '----------------------------------------------------------------------
    'データグリッド
    Private Function updateVoteInfoGetInput_7(ByRef str受付区分 As String, ByRef str投票状態 As String, ByRef str投票方法 As String, ByRef datEdit As ArrayList) As Boolean
        '拒否処理
        Dim lngデータ As Long
        ' Adds the refusal reason, absentee facility and the three batch IDs. The IDs must be
        ' numeric and at most Int32.MaxValue.
        Dim str項目名 As String
        Dim strデータ As String
        Dim str拒否理由 As String
        Dim lngValue As Long

        '拒否処理
        str項目名 = DgvElectionList(0, 36).Value.ToString
        strデータ = String.Empty
        str拒否理由 = String.Empty
        strデータ = CStr(DgvElectionList(2, 36).Value).Trim
        str拒否理由 = Me.getStrComboID("拒否理由マスタ", "c_key", "c_data", "c_key", strデータ)
        ' The refusal reason is required only when the vote state is "5"; otherwise an empty or
        ' unmatched value is stored as NULL.
        If str投票状態.Equals("5") And str拒否理由.Length < 1 Then
            '「は必須項目です。」 
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)
            'フォーカスをセット
            DgvElectionList(2, 36).Style.BackColor = Color.Red
            DgvElectionList(2, 36).Selected = True
            DgvElectionList.Select()
            Return False
        ElseIf str拒否理由.Length < 1 Then
            datEdit.Add(New String() {"拒否理由", "NULL"})
        Else
            datEdit.Add(New String() {"拒否理由", GetSqlStringValue(str拒否理由)})
        End If

        '不在施設番号
        '項目名を取得
        str項目名 = DgvElectionList(0, 37).Value.ToString
        strデータ = String.Empty
        str拒否理由 = String.Empty
        strデータ = CStr(DgvElectionList(2, 37).Value).Trim
        ' The facility master is keyed by c_skey, not c_key, and str拒否理由 is reused to hold the
        ' facility key.
        str拒否理由 = Me.getStrComboID("施設マスタ", "c_skey", "c_data", "c_skey", strデータ)
        ' The facility is required only when the receipt category is "12".
        If str受付区分.Equals("12") And str拒否理由.Length < 1 Then
            '「は必須項目です。」 
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, str項目名)
            'フォーカスをセット
            DgvElectionList(2, 37).Style.BackColor = Color.Red
            DgvElectionList(2, 37).Selected = True
            DgvElectionList.Select()
            Return False
        ElseIf str拒否理由.Length < 1 Then
            datEdit.Add(New String() {"不在施設番号", "NULL"})
        Else
            datEdit.Add(New String() {"不在施設番号", GetSqlStringValue(str拒否理由)})
        End If

        '不在交付一括処理ID
        lngデータ = Long.MinValue
        ' The limit is Int32.MaxValue even though the value is held in a Long, so 2147483648 is
        ' rejected. Only the upper bound is checked; negative numbers pass.
        lngValue = Global.System.Int32.MaxValue

        '不在交付一括処理ID編集
        '不在交付一括処理IDを取得
        strデータ = DgvElectionList(2, 38).Value
        If IsNumeric(strデータ) = False And strデータ.Length > 0 Then
            ShowInformationBox(Me, "不在交付一括処理IDの値を設定することはできません。")
            DgvElectionList(2, 38).Style.BackColor = Color.Red
            DgvElectionList(2, 38).Selected = True
            DgvElectionList.Select()
            Return False
        End If
        If strデータ.Length > 0 Then
            Try
                lngデータ = CLng(strデータ)
            Catch ex As OverflowException
                lngデータ = Long.MaxValue
            End Try
        End If

        ' An empty cell leaves lngデータ at Long.MinValue, which always passes this check and is then
        ' stored as NULL below.
        If lngデータ > lngValue Then
            ShowInformationBox(Me, "不在交付一括処理IDの値が最大値を超えております。")
            DgvElectionList(2, 38).Style.BackColor = Color.Red
            DgvElectionList(2, 38).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        If strデータ.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"不在交付一括処理ID", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"不在交付一括処理ID", lngデータ.ToString})
        End If



        '不在受理一括処理ID
        '不在受理一括処理ID編集
        '不在受理一括処理IDを取得
        strデータ = DgvElectionList(2, 39).Value
        If IsNumeric(strデータ) = False And strデータ.Length > 0 Then
            'Bug No.0421 2010/07/09 ｺﾒﾝﾄ
            ShowInformationBox(Me, "不在受理一括処理IDの値を設定することはできません。")
            DgvElectionList(2, 39).Style.BackColor = Color.Red
            DgvElectionList(2, 39).Selected = True
            DgvElectionList.Select()
            Return False
        End If
        If strデータ.Length > 0 Then
            ' lngデータ is not reset between the IDs. When this cell is empty, the check below
            ' compares the previous ID's value, which has already passed the same limit, and NULL
            ' is stored.
            Try
                lngデータ = CLng(strデータ)
            Catch ex As OverflowException
                lngデータ = Long.MaxValue
            End Try
        End If

        If lngデータ > lngValue Then
            'Bug No.0421 2010/07/09 ｺﾒﾝﾄ
            ShowInformationBox(Me, "不在受理一括処理IDの値が最大値を超えております")
            DgvElectionList(2, 39).Style.BackColor = Color.Red
            DgvElectionList(2, 39).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        If strデータ.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"不在受理一括処理ID", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"不在受理一括処理ID", lngデータ.ToString})
        End If

        '不在返票一括処理ID
        '不在返票一括処理ID編集
        '不在返票一括処理IDを取得
        strデータ = DgvElectionList(2, 40).Value
        If IsNumeric(strデータ) = False And strデータ.Length > 0 Then
            'Bug No.0421 2010/07/09 ｺﾒﾝﾄ
            ShowInformationBox(Me, "不在返票一括処理IDの値を設定することはできません。")
            DgvElectionList(2, 40).Style.BackColor = Color.Red
            DgvElectionList(2, 40).Selected = True
            DgvElectionList.Select()
            Return False
        End If
        If strデータ.Length > 0 Then
            Try
                lngデータ = CLng(strデータ)
            Catch ex As OverflowException
                lngデータ = Long.MaxValue
            End Try
        End If

        If lngデータ > lngValue Then
            'Bug No.0421 2010/07/09 ｺﾒﾝﾄ
            ShowInformationBox(Me, "不在返票一括処理IDの値が最大値を超えております。")
            DgvElectionList(2, 40).Style.BackColor = Color.Red
            DgvElectionList(2, 40).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        If strデータ.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"不在返票一括処理ID", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"不在返票一括処理ID", lngデータ.ToString})
        End If

        Return True
    End Function


    '----------------------------------------------------------------------
    '   
    '----------------------------------------------------------------------
    'データグリッド
    Private Function updateVoteInfoGetInput_8(ByRef str受付区分 As String, ByRef str投票状態 As String, ByRef str投票方法 As String, ByRef datEdit As ArrayList) As Boolean
        'カウンタ
        'Bug No.0754 日付 2011/08/26 半角チェックと、空の場合でも、カウンタをDBにいれる
        'ByRef：参照渡し、ByVal：値渡し
        Dim strデータ As String
        ' Adds the counter, the forwarding postal code and the two address lines. An empty counter
        ' is still written, as NULL.
        Dim lngデータ As Long
        Dim lngValue As Long
        Dim int郵便判定 As Integer  '判定結果
        Dim str郵便番号 As String   '郵便番号用文字列
        strデータ = String.Empty
        lngデータ = Long.MinValue
        lngValue = Global.System.Int32.MaxValue


        'データグリッドからカウンタを取得
        strデータ = CStr(DgvElectionList(2, 41).Value).Trim

        If IsNumeric(strデータ) = False And strデータ.Length > 0 Then
            ShowInformationBox(Me, "カウンタの値を設定することはできません。")
            DgvElectionList(2, 41).Style.BackColor = Color.Red
            DgvElectionList(2, 41).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        If strデータ.Length > 0 Then
            Try
                lngデータ = CLng(strデータ)
            Catch ex As OverflowException
                lngデータ = Long.MaxValue
            End Try
        End If

        If lngデータ > lngValue Then
            ShowInformationBox(Me, "カウンタの値が最大値を超えております。")
            DgvElectionList(2, 41).Style.BackColor = Color.Red
            DgvElectionList(2, 41).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        If strデータ.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"カウンタ", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"カウンタ", lngデータ.ToString})
        End If
        
        '滞在地転送郵便番号
        str郵便番号 = String.Empty
        '　滞在地転送郵便番号を取得
        str郵便番号 = CStr(DgvElectionList(2, 42).Value).Trim
        ' The narrowed text is both what gets parsed and what gets stored.
        str郵便番号 = StrConv(str郵便番号, VbStrConv.Narrow)
        int郵便判定 = Integer.MinValue

        If str郵便番号.Length > 0 Then
            If AppGlobal.Format.TryParseInteger(str郵便番号, int郵便判定) = False Then
                int郵便判定 = Integer.MinValue
            End If
            ' A failed parse leaves Integer.MinValue, which the < 0 test rejects. The range 0 to
            ' 9999999 allows up to seven digits, and the original text is stored with any leading
            ' zeros, so "0012345" is kept as written.
            If int郵便判定 < 0 Or int郵便判定 > 9999999 Or (IsNumeric(int郵便判定) = False) Then
                ShowInformationBox(Me, "郵便番号に使用できない値が入力されています。")
                DgvElectionList(2, 42).Style.BackColor = Color.Red
                DgvElectionList(2, 42).Selected = True
                DgvElectionList.Select()
                Return False
            End If
        End If
        If str郵便番号.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"滞在地転送先郵便番号", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"滞在地転送先郵便番号", GetSqlStringValue(str郵便番号)})
        End If

        Dim str住所１ As String
        Dim str住所２ As String
        ' The address lines have no length or format checks; only emptiness decides between NULL
        ' and the value.
        str住所１ = CStr(DgvElectionList(2, 43).Value).Trim
        str住所２ = CStr(DgvElectionList(2, 44).Value).Trim

        If str住所１.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"滞在地転送先住所１", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"滞在地転送先住所１", GetSqlStringValue(str住所１)})
        End If
        If str住所２.Length < 1 Then
            'データを設定
            datEdit.Add(New String() {"滞在地転送先住所２", "NULL"})
        Else
            'データを設定
            datEdit.Add(New String() {"滞在地転送先住所２", GetSqlStringValue(str住所２)})
        End If

        Return True
    End Function


End Class
