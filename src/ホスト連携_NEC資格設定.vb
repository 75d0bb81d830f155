' A form that reads a fixed-length host data file with no line breaks and marks flagged people in
' the 選挙人台帳 table by setting 予備１ to '1'. The caller fills データファイルパス and レコード長 before showing the
' form, and Load copies them into the text boxes. Both the trial and the execute button run 入力チェック
' first, then テキスト読込, which opens the file and hands it to テキスト読み込み実行. The trial run only counts
' flagged records. The execute run also opens the database and calls 予備１更新 once for each flagged
' record.
Option Compare Text

Public Class ホスト連携_NEC資格設定
    Public データファイルパス As String = ""
    Public レコード長 As String = ""
    Private Sub ホスト連携_NEC資格設定_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeErrorBox(Me, AppGlobal.System)
        Me.txtデータファイル.Text = データファイルパス
        Me.txtレコード長.Text = レコード長
    End Sub

#Region "ボタンイベント"

    ''' <summary>
    ''' 戻るボタン押下
    ''' </summary>
    Private Sub cmd戻る_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 参照ボタン押下
    ''' </summary>
    Private Sub cmd参照_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles cmd参照.Click
        Dim strファイル名 As String = ""
        Dim openFile As Cファイルダイアログ = New Cファイルダイアログ
        Dim strディレクトリ As String = ""
        With Me.txtデータファイル.Text

            ' The directory is taken only when a backslash appears after the first character, so
            ' for an empty box or a bare file name strディレクトリ stays empty.
            Dim int位置 As Integer = .LastIndexOf("\")
            If int位置 > 0 Then
                strディレクトリ = .Substring(0, int位置)
            End If

        End With
        With openFile
            If .ファイル選択(strディレクトリ, strファイル名) = True Then
                Me.txtデータファイル.Text = strファイル名
            Else
                ' A cancelled dialog leaves strエラー情報 empty, so the error box appears only when the
                ' dialog reports an actual error.
                If .strエラー情報 <> "" Then
                    ShowErrorBox(User, "ファイル選択時にエラーが発生しました" _
                                   & vbCrLf & "(" & .strエラー情報 & ")")
                End If
            End If

        End With
    End Sub
    ''' <summary>
    ''' 実行ボタン押下
    ''' </summary>
    Private Sub cmd実行_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles cmd実行.Click

        Dim strMsg As String = ""

        If 入力チェック() Then
            strMsg = "更新を開始します。" & vbCrLf & _
                     vbCrLf & "よろしいですか？"
            If ShowQuestionBox(Me, strMsg, True) Then
                テキスト読込(False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' 試食ボタン押下
    ''' </summary>
    Private Sub cmd試食_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles cmd試食.Click
        If 入力チェック() Then
            テキスト読込(True)
        End If
    End Sub
#End Region

#Region "内部関数"
    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    Private Function 入力チェック() As Boolean
        Dim strMsg As String = ""
        ' int only receives parse results; the record length value is not range-checked here.
        Dim int As Integer

        ''データファイル名
        If Me.txtデータファイル.Text.Trim.Length = 0 Then
            strMsg = "取り込むファイルを入力してください。"

        ElseIf My.Computer.FileSystem.FileExists(Me.txtデータファイル.Text) = False Then

            strMsg = "入力されたファイルは存在しないため処理できません。"

        ElseIf Not Integer.TryParse(Me.txtレコード長.Text, int) Then

            strMsg = "レコード長を入力してください。"
        ElseIf Not Integer.TryParse(Me.txtフラグ位置.Text, int) OrElse int < 9 Then

            strMsg = "フラグ位置を入力してください。"
        End If

        ' The function is True only when no check produced a message, and otherwise keeps its
        ' default of False.
        If strMsg <> "" Then
            'エラー
            ShowInformationBox(Me, strMsg)
        Else
            入力チェック = True
        End If
    End Function
    ''' <summary>
    ''' テキストデータの読み込み
    ''' </summary>
    ''' <param name="bln試食">試食／更新</param>
    Private Sub テキスト読込(ByVal bln試食 As Boolean)
        Dim blnret As Boolean
        Dim lngアレイ() As Integer
        Dim strメッセージ As String = ""
        Dim objテキスト As Cテキストベース = Nothing
        objテキスト = New Cテキスト固定長改行なしByte
        ' ReDim (3) gives four elements, and element 3 is left at 0.
        ReDim lngアレイ(3)
        lngアレイ(0) = 8

        ' The fields are 8 columns of person number, a filler up to the flag, and a 1-column flag.
        ' For example, フラグ位置 20 gives widths 8, 11 and 1, so the flag is column 20 and position 9
        ' gives a zero-width filler.
        lngアレイ(1) = CInt(Me.txtフラグ位置.Text) - 8 - 1
        lngアレイ(2) = 1

        With objテキスト
            .Is行別データ保存 = False
            .一行文字数 = CInt(Me.txtレコード長.Text)
            .項目別文字数 = lngアレイ
            .読込開始行番号 = 1

            ''オープン
            blnret = .Open(Me.txtデータファイル.Text, Cテキストベース.EncodingEnum.ShiftJis)
            If blnret = False Then
                strメッセージ = "ホストデータのオープンでエラーが発生しました。" & vbCrLf & .エラー内容
                ShowInformationBox(Me, strメッセージ)
                Exit Sub
            End If
            ''テキスト読込
            blnret = テキスト読み込み実行(bln試食, objテキスト, strメッセージ)
            ''クローズ
            .Close()

        End With

    End Sub
    ''' <summary>
    ''' テキスト読み込み実行
    ''' </summary>
    ''' <param name="bln試食">試食／更新</param>
    ''' <param name="objテキスト">Cテキストベースクラス</param>
    ''' <param name="strメッセージ">表示メッセージ</param>
    Private Function テキスト読み込み実行(ByVal bln試食 As Boolean, ByRef objテキスト As Cテキストベース, ByRef strメッセージ As String) As Boolean
        Dim blnret As Boolean = False
        Dim bln対象外 As Boolean
        Dim i As Integer
        Dim int読込行数 As Integer = 0
        Dim int該当件数 As Integer = 0
        Dim int更新件数 As Integer = 0
        Dim intTotal更新件数 As Integer = 0
        Dim strデータレコード() As String = Nothing
        Dim wCommand() As System.Data.Common.DbCommand = Nothing

        ' A trial run never touches the database; wCommand stays Nothing and is skipped during
        ' cleanup.
        If bln試食 = False Then
            ''対象データベースオープン
            DB.OpenConnection(False)
            wCommand = DB.GetDataCommand
        End If
        Do Until bln対象外 = True
            With objテキスト
                ''読込
                If .Read(strデータレコード, bln対象外) = False Then
                    strメッセージ = "ホストデータの読み込みでエラーが発生しました。"
                    strメッセージ &= vbCrLf & "  読み込み行番号：" & (int読込行数 + 1).ToString
                    strメッセージ &= vbCrLf & "  " & .エラー内容
                    ShowInformationBox(Me, strメッセージ)
                    Exit Do
                Else
                    ' Field 2 is the one-character flag, and only the value "1" is counted and
                    ' updated.
                    If strデータレコード(2) = "1" Then
                        int該当件数 += 1
                        If bln試食 = False Then
                            blnret = 予備１更新(wCommand(0), strデータレコード(0), int更新件数)
                            If blnret = False Then
                                ' The first failed update stops the loop, and blnret stays False,
                                ' so the completion count message is suppressed.
                                Exit Do
                            Else
                                intTotal更新件数 += int更新件数
                            End If

                        End If
                    End If
                    int読込行数 += 1
                End If
            End With
            ' The labels are refreshed after every record, so they show progress and, after an
            ' error, the last line that was read successfully.
            lbl読み込み行番号.Text = int読込行数.ToString
            lbl該当件数.Text = int該当件数.ToString
        Loop

        If bln試食 = False Then
            ''対象データベースクローズ
            If DB.IsOpened Then DB.CloseConnection(False)
            If Not wCommand Is Nothing Then
                For i = 0 To wCommand.Length - 1
                    wCommand(i).Dispose()
                    wCommand(i) = Nothing
                Next
                wCommand = Nothing
            End If

            ' blnret is set only by 予備１更新, so if no record carried the flag, no completion message
            ' is shown even after a successful pass.
            If blnret = True Then
                strメッセージ = intTotal更新件数.ToString & "件更新しました。"

                Call Me.ShowInformationBox(Me, strメッセージ)
            End If
        End If
    End Function
    ''' <summary>
    ''' 予備１更新
    ''' </summary>
    Private Function 予備１更新(ByRef wCommand As System.Data.Common.DbCommand, ByVal str個人番号 As String, ByRef int更新件数 As Integer) As Boolean
        Dim strQuery As String = ""
        Dim lng個人番号 As Long


        Try
            strQuery = "UPDATE 選挙人台帳"
            strQuery &= " SET 予備１ = '1'"
            ' Parsing to Long embeds only digits in the SQL text and drops leading zeros, so
            ' "00001234" becomes 1234. Non-numeric input is routed to the Catch block.
            If Not Long.TryParse(str個人番号, lng個人番号) Then
                Throw New FormatException("個人番号が数値ではありません。")
            End If
            strQuery &= " WHERE 個人番号 = " & lng個人番号.ToString
            wCommand.CommandText = strQuery
            ' The number of affected rows is returned through int更新件数 and added to the running
            ' total by the caller.
            int更新件数 = wCommand.ExecuteNonQuery
            予備１更新 = True
        Catch ex As Exception
            ' Because strQuery is built in steps, a parse failure shows the query without its
            ' WHERE clause.
            Call ShowErrorBox(User, "選挙人台帳の更新でエラーが発生しました。", ex, strQuery)
            Return False
        End Try
        Return True
    End Function

#End Region

End Class
