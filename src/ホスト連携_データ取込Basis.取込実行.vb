' Imports fixed-length or CSV host data files on this form, either as a trial run that only
' validates rows and shows them, or as a real run that registers them in the elector ledger. The
' trial and run buttons change their caption to "中止" while working, and the shared flag mbln取込中止
' carries a cancel click into the read loop through DoEvents calls. テキスト読み込み picks a reader class
' from the combo settings, and テキスト読み込み実行 then reads, validates, counts and registers each row.
' Trial rows are kept in mobj取込データ情報 and shown in a separate dialog. With Option Compare Text,
' string comparisons here such as "date" or "中止" ignore case.
Option Compare Text

Imports Ionic.Zip

Partial Public Class ホスト連携_データ取込Basis
    Inherits ホスト連携_Basis

    ''' <summary>
    ''' Copies every setting control into one st取込設定 and the non-blank grid rows into item
    ''' structures, then stores both through mobjホスト連携管理. Returns its result, and strメッセージ is always
    ''' set to a success or error text.
    ''' </summary>
    Private Function 取込設定登録(ByVal strレイアウト番号 As String, ByRef strメッセージ As String) As Boolean
        Dim blnRet As Boolean = False
        Dim st取込設定 As New Cホスト連携管理.st取込設定
        ' Starts as an empty array, so if no grid row has a code, an empty item list is passed to
        ' the manager.
        Dim stDB取込項目(-1) As Cホスト連携管理.st取込項目

        st取込設定.レイアウト番号 = strレイアウト番号
        st取込設定.レイアウト名 = cmbレイアウト設定.Text.Trim
        st取込設定.取込ファイル = txtデータファイル.Text
        st取込設定.レコード長 = txt文字数.Text

        ' Only index 1 stores "1"; index 0 or no selection stores "2". The reader choice in
        ' テキスト読み込み treats index 0 as fixed length.
        If cmbファイル形式.SelectedIndex = 1 Then
            st取込設定.ファイル形式 = "1"
        Else
            st取込設定.ファイル形式 = "2"
        End If

        ' The stored value is inverted against the index: index 1 stores "0" and any other index
        ' stores "1". テキスト読み込み treats index 0 as the "with line breaks" case.
        If cmb改行有無.SelectedIndex = 1 Then
            st取込設定.改行コード有無 = "0"
        Else
            st取込設定.改行コード有無 = "1"
        End If
        If cmb文字数バイト数.SelectedIndex = 0 Then
            st取込設定.計算方法 = "1"
        Else
            st取込設定.計算方法 = "2"
        End If

        ' The index order does not match the stored order: index 2 gives "1", 0 gives "2", 1 gives
        ' "3", and anything else, including no selection (-1), gives "4".
        Select Case cmb文字コード.SelectedIndex
            Case 2
                st取込設定.文字コード = "1" 'ﾌｧｲﾙ変換あり
            Case 0
                st取込設定.文字コード = "2"
            Case 1
                st取込設定.文字コード = "3"
            Case Else
                st取込設定.文字コード = "4" 'ﾌｧｲﾙ変換なし
        End Select
        If chk日付エラー修正.Checked = True Then
            st取込設定.日付エラー修正 = "1"
        Else
            st取込設定.日付エラー修正 = "0"
        End If
        If chk日付All9読み飛ばし.Checked = True Then
            st取込設定.日付All9読み飛ばし = "1"
        Else
            st取込設定.日付All9読み飛ばし = "0"
        End If
        If chk異動事由なし異動日読み飛ばし.Checked = True Then
            st取込設定.異動事由なし異動日読み飛ばし = "1"
        Else
            st取込設定.異動事由なし異動日読み飛ばし = "0"
        End If
        If chk住所１分割.Checked = True Then
            st取込設定.住所１分割 = "1"
        Else
            st取込設定.住所１分割 = "0"
        End If
        If chk全角変換.Checked = True Then
            st取込設定.全角変換 = "1"
        Else
            st取込設定.全角変換 = "0"
        End If
        If chk強制登録.Checked = True Then
            st取込設定.強制登録 = "1"
        Else
            st取込設定.強制登録 = "0"
        End If

        ' The "d" format writes the value as decimal digits, so the setting holds a number string
        ' rather than a name.
        st取込設定.名簿区分 = mint名簿区分.ToString("d")
        st取込設定.無効異動事由コード = txt無効異動事由コード.Text.Trim
        ' This field holds the start-position text, and the code text is added after a comma when
        ' it is not blank. For example, "5" and "A1" are stored as "5,A1", and "5" with a blank
        ' code stays "5".
        st取込設定.最新異動無効化異動事由コード = txt最新異動無効化異動事由開始位置.Text.Trim
        If txt最新異動無効化異動事由コード.Text.Trim <> "" Then
            st取込設定.最新異動無効化異動事由コード &= "," & txt最新異動無効化異動事由コード.Text.Trim
        End If
        st取込設定.取り込みデータ区分 = mint新規異動区分.ToString("d")

        If chk市区町村名削除.Checked = True Then
            st取込設定.住所市区町村削除 = "1"
        Else
            st取込設定.住所市区町村削除 = "0"
        End If
        If chk自治体削除.Checked = True Then
            st取込設定.住所削除 = "1"
        Else
            st取込設定.住所削除 = "0"
        End If
        If chk半角カナ.Checked = True Then
            st取込設定.半角カナ = "1"
        Else
            st取込設定.半角カナ = "0"
        End If

        '2014/04/23
        If chk異動住所.Checked = True Then
            st取込設定.異動住所 = "1"
        Else
            st取込設定.異動住所 = "0"
        End If

        '2020/02/12
        If chk異動先00国外.Checked = True Then
            st取込設定.異動先00国外 = "1"
        Else
            st取込設定.異動先00国外 = "0"
        End If

        ' Cells are read through the form's default indexer with the column first and the row
        ' index second. Rows whose column 0 is blank are not filled in.
        For i As Integer = 0 To dgv取込項目.Rows.Count - 1
            If Me(0, i) <> "" Then
                ReDim Preserve stDB取込項目(i)

                With stDB取込項目(i)
                    .項目コード = Me(0, i)
                    .項目属性 = Me(1, i)
                    ' For date attributes, column 5 holds a display format, which is converted to
                    ' a format code before it is stored. Other attributes store column 5 as it is.
                    If .項目属性 = "date" _
                        OrElse .項目属性 = "dateI" Then
                        '日付項目の場合

                        .型詳細コード = mobjホスト連携管理.日付表示用to形式CD(Me(5, i)) '書式

                    Else
                        .型詳細コード = Me(5, i) '書式
                    End If
                    .開始位置 = Me(6, i).Trim
                    .桁数 = Me(7, i).Trim
                    .フラグ事項 = Me(8, i)
                End With
            End If
        Next

        With mobjホスト連携管理

            ' On failure, the manager's エラー内容 is put on its own line in brackets.
            blnRet = .取込設定登録(st取込設定, stDB取込項目)
            If blnRet = False Then

                strメッセージ = "取込設定データのデータベースへの登録でエラーが発生しました。"
                strメッセージ &= vbNewLine & "(" & .エラー内容 & ")"
            Else
                strメッセージ = "取込設定データを登録しました。"
            End If

        End With

        Return blnRet
    End Function

    '---------------------------------------------------------------------------
    '機能：ファイル選択
    '
    '返値：なし
    '---------------------------------------------------------------------------
    Private Sub cmd参照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照.Click
        Dim objダイアログ As New Cファイルダイアログ
        Dim strパス As String = ""
        Dim strフォルダ As String = ""
        Dim int As Integer
        ' The dialog opens at the folder of the current path. For example, "C:\data\in.txt" gives
        ' "C:\data". No backslash, or one only at position 0, gives an empty folder.
        strフォルダ = txtデータファイル.Text
        int = strフォルダ.LastIndexOf("\")
        If int > 0 Then
            strフォルダ = strフォルダ.Substring(0, int)
        Else
            strフォルダ = ""
        End If

        With objダイアログ
            ' A false result with empty strエラー情報 is treated as a silent cancel, and no message is
            ' shown.
            If .ファイル選択(strフォルダ, strパス) = True Then
                txtデータファイル.Text = strパス
            Else
                If .strエラー情報 <> "" Then
                    ShowErrorBox(AppGlobal.User, "ファイル選択時にエラーが発生しました" & vbCrLf & "(" & .strエラー情報 & ")")
                End If
            End If
        End With
    End Sub

    '---------------------------------------------------------------------------
    '機能：試食
    '
    '返値：なし
    '---------------------------------------------------------------------------
    Private Sub cmd試食_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd試食.Click
        Dim blnResult As Boolean = True, strMsg As String = "", strMsg_取り込みデータ As String = ""
        Dim strDLLフォルダ As String = ""

        ' The same button works as a cancel button while a trial is running. Setting the flag
        ' makes the read loop stop after its current row.
        If cmd試食.Text = "中止" Then
            mbln取込中止 = True
            cmd試食.Text = "試食"
            マウスポインタ設定(False)
            Exit Sub
        End If

        ' A real run is in progress, so a trial click is ignored.
        If cmd実行.Text = "中止" Then
            Exit Sub
        End If

        '入力チェック
        blnResult = 取込設定入力チェック(strMsg, False, False)
        If blnResult = True Then
            blnResult = 一覧入力チェック(strMsg, True)
        End If
        If blnResult = False Then
            ShowErrorBox(AppGlobal.User, strMsg)
            Exit Sub
        Else
            ' A blank or zero row count is replaced by 500, so a trial never reads the whole file
            ' by default.
            If txt取り込み行数.Text.Trim = "" OrElse txt取り込み行数.Text.Trim = "0" Then
                txt取り込み行数.Text = "500"
            End If
        End If

        ' The caption changes first and DoEvents repaints it, so the user sees the cancel caption
        ' before the long read starts.
        cmd試食.Text = "中止"
        Application.DoEvents()

        マウスポインタ設定(True)

        ' False means no DB registration. テキスト読み込み shows the result itself, so the returned value
        ' is not used here.
        blnResult = テキスト読み込み(False, strMsg, strMsg_取り込みデータ)

        cmd試食.Text = "試食"
        マウスポインタ設定(False)

    End Sub


    ''' <summary>
    ''' Sets the same cursor on the form and the grid so both show the wait state together.
    ''' </summary>
    Private Sub マウスポインタ設定(ByVal blnWait As Boolean)

        If blnWait Then
            Me.Cursor = Cursors.WaitCursor
            dgv取込項目.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
            dgv取込項目.Cursor = Cursors.Default
        End If


    End Sub

    ''' <summary>
    ''' Mirrors cmd試食_Click: while it shows "中止" it only raises the cancel flag, and during a trial
    ''' it does nothing.
    ''' </summary>
    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click
        If cmd実行.Text = "中止" Then
            mbln取込中止 = True
            cmd実行.Text = "実行"
            マウスポインタ設定(False)
            Exit Sub
        End If

        If cmd試食.Text = "中止" Then
            Exit Sub
        End If

        Call 取込実行処理()

    End Sub


    ''' <summary>
    ''' Runs a real import and returns an error record. When the user declines a confirmation, Exit
    ''' Function returns the function's default value, because no Return statement runs.
    ''' </summary>
    Private Function 取込実行処理() As バックアップリストア共通.stエラー情報
        Dim blnResult As Boolean = True
        Dim objエラー情報 As New バックアップリストア共通.stエラー情報
        Dim strMsg As String = "", strMsg_取り込みデータ As String = ""
        Dim strMsg_処理結果 As String

        '入力チェック
        blnResult = 取込設定入力チェック(strMsg, False, False)
        If blnResult = True Then
            blnResult = 一覧入力チェック(strMsg, False)
        End If
        If blnResult = False Then
            Error表示(strMsg, Nothing, "")
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = strMsg
            Return objエラー情報
        End If

        ' Automatic mode saves the import data first and asks no question. Manual mode asks for
        ' confirmation, with a warning when existing data will be deleted.
        If mint手動自動区分 = 手動自動区分enum.自動 Then
            blnResult = 自動取込データ保存(strMsg)
            If blnResult = False Then
                objエラー情報.Isエラー = True
                objエラー情報.strメッセージ = strMsg
                Return objエラー情報
            End If
        Else

            If chk登録済みデータ削除.Checked = True Then
                strMsg = "データベースに登録済みのデータを削除した後に、新たに取り込みを行います。" & vbCrLf
                strMsg &= "取り込みを行いますか？"
                If ShowQuestionBox(Me, strMsg, True) = False Then
                    Exit Function
                End If
            Else
                If ShowQuestionBox(Me, "取り込みを開始します。よろしいですか？", True) = False Then
                    Exit Function
                End If
            End If
        End If

        cmd実行.Text = "中止"
        Application.DoEvents()
        Cursor = Cursors.WaitCursor

        strMsg = ""
        strMsg_処理結果 = ""

        ' The summary text comes back in strMsg_処理結果, and the per-row message comes back in
        ' strMsg_取り込みデータ.
        blnResult = テキスト読み込み(True, strMsg_処理結果, strMsg_取り込みデータ)

        cmd実行.Text = "実行"
        マウスポインタ設定(False)


        ' In automatic mode the saved import data is deleted only after a successful import, and a
        ' failed deletion turns the displayed result into an error.
        If blnResult Then
            If mint手動自動区分 = 手動自動区分enum.自動 Then
                blnResult = 自動取込データ削除(strMsg)
            End If
        Else
            objエラー情報.Isエラー = True
        End If
        処理結果メッセージ表示(False, blnResult, strMsg_処理結果, strMsg_取り込みデータ, True)

        Return objエラー情報

    End Function


    ''' <summary>
    ''' Builds the final result text and returns it, and shows it only when blnメッセージ表示 is set. On
    ''' success the text is a completion or cancel line, then the summary (only when not cancelled),
    ''' then the data message, separated by blank lines. On failure it is only the summary and the
    ''' data message.
    ''' </summary>
    Private Function 処理結果メッセージ表示(ByVal bln試食 As Boolean, ByVal bln処理結果 As Boolean, ByVal str処理結果メッセージ As String, _
                                    ByVal strメッセージ_取り込みデータ As String, Optional ByVal blnメッセージ表示 As Boolean = True) As String
        ' IIf returns Object, so ToString is needed to get a String.
        Dim strShionku As String = IIf(bln試食, "試食", "取り込み").ToString()
        Dim strMsg As String = ""
        If bln処理結果 = True Then
            If mbln取込中止 Then
                strMsg = "指定ファイルの" & strShionku & "を中止しました。"
            Else
                strMsg = "指定ファイルの" & strShionku & "を完了しました。"
                If str処理結果メッセージ.Length > 0 Then
                    strMsg = strMsg & vbNewLine & vbNewLine & str処理結果メッセージ
                End If
            End If

            If strメッセージ_取り込みデータ.Length > 0 Then
                strMsg = strMsg & vbNewLine & vbNewLine & strメッセージ_取り込みデータ
            End If
            If blnメッセージ表示 Then

                Call Information表示(strMsg)
            End If
        Else
            If str処理結果メッセージ.Length > 0 Then
                strMsg &= str処理結果メッセージ
                strMsg &= vbNewLine & vbNewLine
            End If
            If strメッセージ_取り込みデータ.Length > 0 Then
                strMsg &= strメッセージ_取り込みデータ
            End If

            If blnメッセージ表示 Then
                Error表示(strMsg, Nothing, "")
            End If
        End If

        Return strMsg
    End Function


    ''' <summary>
    ''' Prepares the log, the optional ledger manager and the reader, runs テキスト読み込み実行, and for a
    ''' trial shows the result. blnＤＢ登録 is False for a trial and True for a real run.
    ''' </summary>
    Private Function テキスト読み込み(ByVal blnＤＢ登録 As Boolean, ByRef strメッセージ As String, ByRef strメッセージ_取り込みデータ As String) As Boolean
        Dim blnResult As Boolean = True, blnEOF As Boolean = False
        Dim strPath As String = txtデータファイル.Text
        Dim intStart As Integer = 1 '取込み開始行
        ' -1 means no end limit, because the row counter starts at 0 and only goes up, so it never
        ' equals -1.
        Dim intEnd As Integer = -1  '取り込行数・終了行
        Dim objテキスト As Cテキストベース, obj選挙人台帳管理 As C選挙人台帳管理
        Dim stそのまま取込 As New Cホスト項目設定管理.st取込エラー
        ' The log object is created on first use and reused by later runs.
        If mobjログ Is Nothing Then
            mobjログ = New Cホストデータ取り込みログ
        End If

        If IsNumeric(txt取り込み開始行.Text) Then
            intStart = CInt(txt取り込み開始行.Text)
        End If
        If IsNumeric(txt取り込み行数.Text) Then
            ' The end row is inclusive. For example, start 10 with count 500 gives 10 + 500 - 1 =
            ' 509.
            intEnd = (intStart + CInt(txt取り込み行数.Text) - 1)
        End If

        obj選挙人台帳管理 = Nothing
        objテキスト = Nothing

        'ログ初期化
        mobj項目別エラー = stそのまま取込
        ' Rows saved by an earlier trial are cleared before this run.
        ReDim mobj取込データ情報(-1)

        mobjログ.ホストデータファイル = strPath
        mobjログ.文字エンコーディング = 文字コード指定取得()
        mobjログ.Is論理エラーログ出力 = True

        ' The ledger manager exists only for a real run. テキスト読み込み実行 treats a Nothing manager as
        ' trial mode.
        If blnＤＢ登録 Then
            obj選挙人台帳管理 = New C選挙人台帳管理(mobjAdoDB)

            '処理日時取得
            obj選挙人台帳管理.登録実行日時 = 当日日付取得()
            obj選挙人台帳管理.名簿区分 = CType(CInt(cmb執行日.SelectedValue), ElectionListKind)
            ' Only the first 13 characters of the combo text are parsed as the election date.
            obj選挙人台帳管理.執行日 = AppGlobal.Format.ParseDate(Strings.Left(cmb執行日.Text, 13))
            If txt名簿登録日.Text.Trim <> "" Then
                obj選挙人台帳管理.入力名簿登録日 = AppGlobal.Format.ParseDate(txt名簿登録日.Text)
            End If
            ' Existing ledger data is deleted only for a new registration with the box checked. If
            ' the deletion fails, blnResult stays False and no file is opened.
            If mint新規異動区分 = 新規異動区分enum.新規 AndAlso chk登録済みデータ削除.Checked Then
                blnResult = obj選挙人台帳管理.選挙人台帳削除("")
                If blnResult = False Then
                    strメッセージ = "登録済みデータの削除でエラーが発生しました。" & vbNewLine & obj選挙人台帳管理.エラー内容
                End If
            End If

        End If

        If blnResult = True Then
            ' Fixed length (index 0) splits by unit: character units use the line reader when
            ' index 0 of the line-break combo is selected, otherwise a fixed record length from
            ' txt文字数. Byte units always use the byte reader with that length. Any other format
            ' uses the CSV reader.
            If cmbファイル形式.SelectedIndex = 0 Then
                If cmb文字数バイト数.SelectedIndex = 0 Then
                    If cmb改行有無.SelectedIndex = 0 Then
                        objテキスト = New Cテキスト固定長改行あり2
                    Else
                        objテキスト = New Cテキスト固定長改行なし
                        objテキスト.一行文字数 = CInt(txt文字数.Text)
                    End If
                Else
                    objテキスト = New Cテキスト固定長改行なしByte
                    objテキスト.一行文字数 = CInt(txt文字数.Text)
                End If
                objテキスト.項目別文字数 = mobj項目設定管理.項目長配列
                ' Only fixed-length readers get a start row; the loop uses Isランダム読込済 to realign
                ' its counter after such a jump.
                objテキスト.読込開始行番号 = intStart
            Else
                objテキスト = New CテキストＣＳＶ2
                ' The CSV reader gets one zero-filled width slot per item name, so its field count
                ' matches the item settings.
                ReDim objテキスト.項目別文字数(mobj項目設定管理.項目名配列.Length - 1)
            End If
            If mint手動自動区分 = 手動自動区分enum.自動 Then
                mobjログ.単純ログ出力(vbNewLine & mobjログ.読み込みファイル名())
            End If

            ' Per-row data is kept only for a trial, because the trial dialog receives the reader
            ' object.
            objテキスト.Is行別データ保存 = Not blnＤＢ登録  '試食の場合行別データを保存
            blnResult = objテキスト.Open(strPath, 文字コード指定取得())

            If blnResult = False Then
                strメッセージ = "ホストデータのオープンでエラーが発生しました。" & vbNewLine & objテキスト.エラー内容
                mobjログ.ログ出力(strメッセージ, False)

            Else
                mobj項目設定管理.Is強制登録処理 = chk強制登録.Checked

                blnResult = テキスト読み込み実行(intStart, intEnd, mobj項目設定管理, objテキスト, obj選挙人台帳管理, strメッセージ)

                ' The reader is closed right after the loop, and the accumulated per-row error
                ' text is collected afterwards.
                objテキスト.Close()  '閉じる
                strメッセージ_取り込みデータ = エラーメッセージ()
            End If
        End If

        If obj選挙人台帳管理 IsNot Nothing Then
            With obj選挙人台帳管理

            End With
        End If

        ' In automatic mode the log stays open here; this method ends the log only in manual mode.
        If mint手動自動区分 <> 手動自動区分enum.自動 Then
            ログ終了()
        End If

        ' A trial with saved rows builds the message without showing it and passes it to the
        ' dialog; a trial with no saved rows shows the message box directly.
        If blnＤＢ登録 = False Then
            If mobj取込データ情報.GetLength(0) > 0 Then
                Dim strMsg As String = ""
                strMsg = 処理結果メッセージ表示(True, blnResult, strメッセージ, strメッセージ_取り込みデータ, False)
                取込データ表示(objテキスト, strMsg)
            Else
                処理結果メッセージ表示(True, blnResult, strメッセージ, strメッセージ_取り込みデータ, True)

            End If
        End If

        ' Hides the progress panel that 読み込み件数表示 shows on the first row.
        pnl読み込み中.Visible = False
        Return blnResult


    End Function

    ''' <summary>
    ''' Reads rows until end of file, the end row, a cancel, a log failure or a bulk failure. Each
    ''' row from the start row on is validated, registered when a ledger is given, counted and
    ''' shown. Afterwards the summary is logged and strメッセージ is built. Returns False on any fatal
    ''' failure.
    ''' </summary>
    Private Function テキスト読み込み実行(ByVal int読み込み開始行番号 As Integer, ByVal int読み込み終了行番号 As Integer, ByVal obj項目設定管理 As Cホスト項目設定管理, ByRef objテキスト As Cテキストベース, ByVal obj選挙人台帳管理 As C選挙人台帳管理, ByRef strメッセージ As String) As Boolean
        Dim blnResult As Boolean = True, blnNoErr As Boolean = True  'ｴﾗｰなしの場合True
        Dim blnデータOK As Boolean = False
        Dim blnEOF As Boolean = False
        Dim bln論理エラー As Boolean
        Dim strData() As String = Nothing
        Dim stエラー() As Cホスト項目設定管理.st取込エラー = Nothing
        Dim int読み込み件数 As Integer = 0
        Dim int正常件数 As Integer = 0, int登録エラー件数 As Integer = 0, int論理エラー件数 As Integer = 0
        Dim int強制登録件数 As Integer = 0
        Dim int異動予定者無視件数 As Integer = 0
        Dim str論理エラー内容 As String = ""
        Dim strError As String = ""
        Dim strメッセージ_取り込みデータ As String = ""
        Dim str読み込みエラー内容 As String = ""
        Dim strWork As String = vbNewLine
        Dim blnMimashi As Boolean = False, bln強制登録可 As Boolean = True
        Dim bln登録成功 As Boolean = True
        Dim blnDelete As Boolean
        ' A Nothing ledger means trial mode: no registration, rows kept in memory.
        Dim blnバルクモード無し As Boolean = (obj選挙人台帳管理 Is Nothing)
        Dim blnバルク結果 As Boolean = False
        Dim blnバルク終了結果 As Boolean = False
        ' The cancel flag is cleared here, so a click left over from an earlier run does not stop
        ' this one.
        mbln取込中止 = False
        処理時間(strWork, "読み込み開始")

        lbl開始時刻.Text = Now.ToLongTimeString

        処理件数表示()
        ReDim mobj取込データ情報(-1)

        ' In registration mode a failed 処理開始 is logged with an empty data array, and setting
        ' blnEOF skips the loop entirely.
        If blnバルクモード無し = False Then
            If obj選挙人台帳管理.処理開始(mobj項目設定管理.他システム種別) = False Then
                strメッセージ = obj選挙人台帳管理.エラー内容
                ReDim strData(-1)
                If mobjログ.登録エラーログ出力(int読み込み件数, strData, obj選挙人台帳管理.エラー内容, obj選挙人台帳管理.実行SQL) = False Then
                    strError = mobjログ.エラー内容
                End If
                blnResult = False
                blnEOF = True
            End If
            blnバルク結果 = obj選挙人台帳管理.byBulkinsert
        End If
        Do Until blnEOF
            str論理エラー内容 = ""
            With objテキスト
                ' A read failure still counts as a row, because blnEOF stays False. The row is
                ' then treated as neither valid nor forceable.
                If .Read(strData, blnEOF) = False Then
                    blnNoErr = False
                    str読み込みエラー内容 = "ホストデータの読み込みでエラーが発生しました。"
                    str読み込みエラー内容 &= vbNewLine & "  読み込み行番号：" & (int読み込み件数 + 1).ToString
                    str読み込みエラー内容 &= vbNewLine & "  " & .エラー内容
                    mobjログ.ログ出力(str読み込みエラー内容, False)
                    strメッセージ_取り込みデータ = "読み込みエラーとなったデータがあります。エラー内容をログで確認してください。"
                Else
                    ' After a reader jumps straight to the start row, the counter is set to one
                    ' less so the increment below lands on the start row. For example, start 100
                    ' gives 99, then 100.
                    If .Isランダム読込済 Then
                        int読み込み件数 = CInt(.読込開始行番号 - 1)
                        .Isランダム読込済 = False
                    End If
                    blnNoErr = True

                End If
            End With

            If blnEOF = False Then
                int読み込み件数 += 1
                Call 読み込み件数表示(int読み込み件数, objテキスト)

                ' Rows before the start row are counted and shown but not validated, registered or
                ' saved.
                If int読み込み件数 >= int読み込み開始行番号 Then

                    blnMimashi = False
                    bln登録成功 = True
                    If blnNoErr = False Then
                        bln強制登録可 = False
                        blnデータOK = False
                    Else
                        bln強制登録可 = True
                        ' Validation fills stエラー and may clear bln強制登録可 when the row cannot be
                        ' forced in.
                        blnデータOK = obj項目設定管理.取込データ識別(strData, stエラー, bln強制登録可)
                    End If
                    If blnデータOK = False Then
                        ' The log call returns a log-writing error text and reports whether the
                        ' row really counts as a logic error; if it does not, the row is treated
                        ' as valid.
                        strError = 論理エラーログ出力(bln強制登録可, int読み込み件数, strData, stエラー, mobj項目設定管理.項目名配列, bln論理エラー)
                        If bln論理エラー = False Then
                            blnデータOK = True
                        End If
                    End If
                    If strError = "" AndAlso blnバルクモード無し = False Then
                        If blnデータOK OrElse bln強制登録可 Then

                            With obj選挙人台帳管理

                                ' The result decides between skipping an update for a person not
                                ' yet in the ledger and passing the flag on to registration.
                                blnDelete = .異動予定者チェック(obj項目設定管理.ＤＢ登録データ, (mint新規異動区分 = 新規異動区分enum.異動))

                                If blnDelete AndAlso mint新規異動区分 = 新規異動区分enum.異動 Then
                                    '異動データで選挙人台帳にまだ存在しない場合は無視（登録しない）
                                    blnMimashi = True
                                Else

                                    bln登録成功 = .選挙人台帳登録(obj項目設定管理.ＤＢ登録データ, _
                                                                (mint新規異動区分 = 新規異動区分enum.異動), _
                                                                blnDelete)

                                    If bln登録成功 = False Then
                                        If mobjログ.登録エラーログ出力(int読み込み件数, strData, .エラー内容, .実行SQL) = False Then
                                            strError = mobjログ.エラー内容
                                        End If
                                        ' In bulk mode a failed row is not counted as a
                                        ' registration error. Instead the whole run fails, and the
                                        ' check below ends the loop.
                                        If .byBulkinsert = True Then
                                            bln登録成功 = True
                                            blnResult = False
                                            strメッセージ = .エラー内容
                                        End If


                                    End If
                                    If mint新規異動区分 = 新規異動区分enum.異動 Then
                                        If mobjログ.異動更新ログ出力(int読み込み件数, bln登録成功, blnデータOK, .実行SQL) = False Then
                                            strError = mobjログ.エラー内容
                                        End If

                                    End If
                                End If

                            End With
                        End If
                    End If


                    '件数ｶｳﾝﾄ

                    If blnMimashi Then
                        ' Counting order: a skipped update counts only as ignored; a failed
                        ' registration counts as a registration error; otherwise the row is normal
                        ' or a logic error, and a forceable logic error also counts as forced. In
                        ' trial mode bln登録成功 stays True.
                        int異動予定者無視件数 += 1
                    Else
                        If bln登録成功 = False Then
                            int登録エラー件数 += 1
                        Else
                            If blnデータOK Then
                                int正常件数 += 1
                            Else
                                int論理エラー件数 += 1
                                If bln強制登録可 Then
                                    int強制登録件数 += 1
                                End If
                            End If
                        End If
                    End If

                    処理件数表示(int正常件数, int論理エラー件数, int登録エラー件数, int強制登録件数, int異動予定者無視件数)

                    ' A bulk registration failure ends the loop at once.
                    If blnバルク結果 AndAlso blnResult = False Then
                        Exit Do
                    End If

                    ' In trial mode only rows read without error are saved. A False return means
                    ' the searched person was found and the trial should stop.
                    If blnバルクモード無し Then
                        If blnNoErr Then
                            If 取込データ内部保存(bln強制登録可, int読み込み件数, str論理エラー内容, strData, stエラー, strError) = False Then
                                Exit Do

                            End If
                        End If
                    End If

                End If
                ' Any log-writing error stops the import, and its text is wrapped for the message.
                If strError <> "" Then

                    strError = "ログ出力でエラーが発生しました。" & vbCrLf & vbTab & strError

                    blnResult = False
                    Exit Do

                End If


                ' The loop stops once the inclusive end row has been processed; with -1 this never
                ' happens.
                If int読み込み終了行番号 = int読み込み件数 Then
                    Exit Do
                End If
            End If

            ' Cancel is checked after every row, including skipped leading rows, so stopping waits
            ' for the current row to finish.
            If mbln取込中止 Then
                Exit Do
            End If

        Loop


        処理時間(strWork, "読み込み終了")
        If blnバルクモード無し = False Then

            ' The ledger's closing step gets the cancel flag and the result so far. Its failure is
            ' logged only when no log error has happened yet.
            blnバルク終了結果 = obj選挙人台帳管理.処理終了(mbln取込中止, blnResult)
            If blnバルク終了結果 = False Then
                blnResult = blnバルク終了結果
                If strError = "" Then
                    ReDim strData(-1)
                    If mobjログ.登録エラーログ出力(int読み込み件数, strData, obj選挙人台帳管理.エラー内容, obj選挙人台帳管理.実行SQL) = False Then

                        strError = mobjログ.エラー内容
                    End If
                End If
            End If

            処理時間(strWork, "終了処理終了")
        End If
        If strError = "" Then

            strWork &= vbNewLine & "読み込み開始行番号：" & int読み込み開始行番号.ToString
            ' Rows before the start row are not counted. For example, start 10 ending at row 509
            ' reports 509 - 10 + 1 = 500.
            strWork &= vbNewLine & "読み込み件数：" & (int読み込み件数 - int読み込み開始行番号 + 1).ToString
            If blnバルク結果 = False Then

                strWork &= vbNewLine & "正常登録件数：" & int正常件数.ToString
                strWork &= vbNewLine & "論理エラー件数：" & int論理エラー件数.ToString
            Else
                strWork &= vbNewLine & "バルク用出力正常件数：" & int正常件数.ToString
                strWork &= vbNewLine & "バルク用出力論理エラー件数：" & int論理エラー件数.ToString
                ' In bulk mode the registered count is normal plus logic-error rows only when the
                ' run succeeded, otherwise 0. IIf returns Object, hence ToString.
                Dim objWork As Object = IIf(blnResult, int正常件数 + int論理エラー件数, 0)
                strWork &= vbNewLine & "登録件数：" & objWork.ToString

            End If
            If int異動予定者無視件数 <> 0 Then
                strWork &= vbNewLine & "異動予定者無視件数：" & int異動予定者無視件数.ToString

            End If
            ' Registration errors are reported only for a non-bulk real run, because trial and
            ' bulk runs never count them.
            If blnバルクモード無し = False AndAlso blnバルク結果 = False Then
                strWork &= vbNewLine & "登録エラー件数：" & int登録エラー件数.ToString
            End If

            mobjログ.単純ログ出力(strWork)

        End If

        ' The counts are stored for the automatic-import log in every mode, including trial and
        ' failed runs.
        mobj自動取込ログデータ.正常件数 = int正常件数
        mobj自動取込ログデータ.論理エラー件数 = int論理エラー件数
        mobj自動取込ログデータ.登録エラー件数 = int登録エラー件数

        If blnResult = False AndAlso blnバルクモード無し = False Then
            If obj選挙人台帳管理.エラー内容 <> "" Then
                strメッセージ = obj選挙人台帳管理.エラー内容
            End If

        End If

        ' The registration-error line replaces any earlier text in strメッセージ, and the count is
        ' widened with StrConv. For example, 12 becomes "１２". Log and read error texts follow it,
        ' each ending with a blank line.
        If int登録エラー件数 <> 0 Then

            strメッセージ = "ＤＢに登録できないデータが" _
                            & StrConv(int登録エラー件数.ToString, VbStrConv.Wide) & "件ありました。"
            strメッセージ &= vbNewLine & vbNewLine
        End If
        If strError.Length <> 0 Then
            strメッセージ &= strError
            strメッセージ &= vbNewLine & vbNewLine
        End If
        If strメッセージ_取り込みデータ.Length <> 0 Then
            strメッセージ &= strメッセージ_取り込みデータ
            strメッセージ &= vbNewLine & vbNewLine
        End If

        Return blnResult


    End Function

    ''' <summary>
    ''' Decides whether a trial row is saved and whether reading continues. With a person number and
    ''' a person-number column, only the matching row is saved, and reading continues past it only
    ''' when 試食最後まで is checked. Non-matching rows are skipped and reading continues. Without a key
    ''' or column, every row is saved.
    ''' </summary>
    Private Function 取込データ内部保存(ByVal bln強制登録可 As Boolean, _
                                ByVal int読み込み行番号 As Integer, _
                                ByVal str論理エラー内容 As String, _
                                ByVal str項目別データ() As String, _
                                ByVal str項目別エラー() As Cホスト項目設定管理.st取込エラー, _
                                ByRef strログ出力エラー As String) As Boolean
        Dim strKey As String = txt試食個人番号.Text.Trim()

        Dim blnSave As Boolean = False
        Dim blnCnt As Boolean

        If (strKey <> "") _
            AndAlso (mobj項目設定管理.個人番号項目Index >= 0) Then
            If (str項目別データ(mobj項目設定管理.個人番号項目Index) = strKey) Then
                blnSave = True
                If chk試食最後まで.Checked Then
                    blnCnt = True
                Else
                    blnCnt = False
                End If
            Else
                blnCnt = True
            End If
        Else
            blnSave = True
            blnCnt = True
        End If

        If (blnSave) Then
            ' On an empty array GetUpperBound gives -1, so the first row goes to index 0.
            Dim int As Integer = mobj取込データ情報.GetUpperBound(0) + 1
            ReDim Preserve mobj取込データ情報(int)
            With mobj取込データ情報(int)
                .int読み込み行番号 = int読み込み行番号
                .bln強制登録可 = bln強制登録可

                .str論理エラー内容 = str論理エラー内容
                .str項目別データ = str項目別データ
                .str項目別エラー = str項目別エラー
            End With
        End If

        Return blnCnt

    End Function


    ''' <summary>
    ''' Fills the trial dialog, adds each saved row in read order, shows it modally and disposes it.
    ''' 初期設定 runs before any row is added.
    ''' </summary>
    Private Sub 取込データ表示(ByRef objテキスト As Cテキストベース, ByVal strメッセージ As String)
        Dim frm As New ホスト連携_試食
        With frm
            .処理結果メッセージ = strメッセージ
            .mobjテキスト = objテキスト
            .項目名データ = mobj項目設定管理.項目名配列
            .項目属性データ = mobj項目設定管理.項目属性配列
            .初期設定()
        End With

        Dim int As Integer
        For int = 0 To mobj取込データ情報.GetUpperBound(0)

            With mobj取込データ情報(int)
                frm.行データ表示(.bln強制登録可, .int読み込み行番号, .str論理エラー内容, .str項目別データ, .str項目別エラー)

            End With

        Next
        frm.ShowDialog(Me)

        frm.Dispose()
        frm = Nothing


    End Sub

    ''' <summary>
    ''' Resets the counters to "0" in the normal color before a run, and sets the end time to the
    ''' start time.
    ''' </summary>
    Private Sub 処理件数表示()
        lbl正常件数.Text = "0"
        lbl論理エラー件数.Text = "0"
        lbl論理エラー件数.ForeColor = 正常背景色
        lbl登録エラー件数.Text = "0"
        lbl登録エラー件数.ForeColor = 正常背景色

        lbl終了時刻.Text = Now.ToLongTimeString
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Non-zero ignored updates are shown in brackets after the normal count. For example, 120
    ''' normal and 3 ignored shows "120(3)". Error labels change only when non-zero, so they keep
    ''' the "0" from the reset.
    ''' </summary>
    Private Sub 処理件数表示(ByVal int正常件数 As Integer, ByVal int論理エラー件数 As Integer, ByVal int登録エラー件数 As Integer, ByVal int強制登録件数 As Integer, ByVal int異動予定者無視件数 As Integer)

        lbl正常件数.Text = int正常件数.ToString & IIf(int異動予定者無視件数 = 0, "", "(" & int異動予定者無視件数.ToString & ")").ToString()
        If int論理エラー件数 <> 0 Then
            lbl論理エラー件数.Text = int論理エラー件数.ToString
            lbl論理エラー件数.ForeColor = エラー背景色
        End If
        If int登録エラー件数 <> 0 Then
            lbl登録エラー件数.Text = int登録エラー件数.ToString
            lbl登録エラー件数.ForeColor = エラー背景色
        End If
        lbl終了時刻.Text = Now.ToLongTimeString

    End Sub

    Private Sub 読み込み件数表示(ByVal int読み込み件数 As Integer, ByRef objテキスト As Cテキストベース)
        lbl読み込み行番号.Text = int読み込み件数.ToString

        ' On the first row of a run the panel is centred on the selected tab, and the bar maximum
        ' is estimated from the file size.
        If pnl読み込み中.Visible = False Then
            With pnl読み込み中
                .Top = tabMain.Height \ 2
                .Left = CInt(tabMain.Width \ 2 - (.Width / 2))
                .Parent = tabMain.TabPages(tabMain.SelectedIndex)
                .BringToFront()
                .Visible = True
            End With

            With objテキスト
                ' Integer division of file size by line size estimates the line count, capped at
                ' Integer.MaxValue so CInt cannot overflow.
                Dim lng行数 As Long = .ファイルサイズ \ .行サイズ

                If lng行数 > Integer.MaxValue Then
                    lng行数 = Integer.MaxValue
                End If
                pgb取込.Maximum = CInt(lng行数)
            End With

            Application.DoEvents()
        End If
        With pgb取込
            ' The estimate can be lower than the real row count, and setting Value above Maximum
            ' would throw, so the bar simply stops at its maximum.
            If .Maximum >= int読み込み件数 Then
                .Value = int読み込み件数
            End If

        End With
        ' DoEvents every 100 rows (100, 200, …) keeps the screen updated and lets a cancel click
        ' set mbln取込中止.
        If int読み込み件数 Mod 100 = 0 Then
            Application.DoEvents()

        End If
    End Sub

End Class
