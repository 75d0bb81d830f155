' A form for editing message definitions: how each message is shown, its text, icon, sound,
' background flash and message-box title and colours. On Shown it loads the editable list with
' Msg.CreateData and Msg.GetEditList and fills the combo boxes, and choosing a message runs
' getDataValue to copy that record into the controls. The kind combos hold "code.label" strings,
' and every handler recovers the numeric code by cutting the text before the first dot. Chosen
' colours live in the Text, ForeColor and BackColor of the colour labels, and btmUpdate reads them
' back as RRGGBB integers, with Integer.MinValue meaning unset, before saving in a transaction.
' Option Compare Text makes the = and <> string comparisons in this file case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Data.Common

Public Class メッセージ設定
    Inherits 設定_Basis

    ''' <summary>
    ''' The number before the dot in each item is the screen-kind code; handlers find it with
    ''' IndexOf(".") and Substring.
    ''' </summary>
    Private mstrScreenKind() As String = {"0.共通", "1.期日前専用", "2.当日専用", "3.入場券返戻専用", "4.不在専用"}
    ''' <summary>
    ''' getDataValue selects these entries by array index in MessageShowKind order; code 10 is the
    ''' status-bar mode that enableControl lays out differently.
    ''' </summary>
    Private mstrViewState() As String = {"0.非表示", "1.通常", "2.質問（はい）", "3.質問（いいえ）", "10.ステータスバー"}
    ''' <summary>
    ''' Codes 1 to 4 show a system icon in the preview, and code 255 is the only one that unlocks
    ''' the icon file path.
    ''' </summary>
    Private mstrIconKind() As String = {"0.なし", "1.情報", "2.警告", "3.エラー", "4.問い合わせ", "255.カスタム"}
    ''' <summary>
    ''' Array position and code differ here; for example, index 2 holds code 10. getDataValue picks
    ''' entries by position, and btmUpdate and btnSoundSample map by the parsed code.
    ''' </summary>
    Private mstrSoundKind() As String = {"0.なし", "1.一般の警告音 (PCブザー音) ", "10.メッセージ (警告) Beep音", _
                                        "11.メッセージ (警告) Exclamation音", _
                                        "12.メッセージ (情報) Asterisk音", "13.システム エラー Hand音", _
                                        "14.メッセージ (問い合わせ) Question音", "255.カスタム"}


    ''' <summary>
    ''' Assigned from the flash-count box when btmFlashSample refuses a zero or empty count.
    ''' </summary>
    Private mtime As Integer = 0
    ''' <summary>
    ''' setCmbList adds one cmbMessageID item per element in list order, so
    ''' cmbMessageID.SelectedIndex indexes this list in getDataValue and btmUpdate; after a
    ''' successful update it is reloaded.
    ''' </summary>
    Private mappMsgList As ArrayList

    ' アイコンファイルパス参照ボタン
    Private Sub btnIconPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIconPath.Click
        ' The dialog opens at the current path text; on OK the icon is shown in the preview and
        ' its full path goes into txtIconPath, which btmUpdate saves only while that box is
        ' enabled, that is, for the custom icon kind.
        Dim dialog As New OpenFileDialog
        'ダイアログボックスのタイトル
        dialog.Title = "アイコンを選択してください"
        '最初に表示するフォルダー
        dialog.InitialDirectory = txtIconPath.Text
        ' [ファイルの種類]に表示する選択肢指定する
        dialog.Filter = "アイコン ファイル(*.ico)|*.ico"
        'ダイアログボックスを閉じる前に現在のディレクトリを復元する
        dialog.RestoreDirectory = True

        'ダイアログを表示
        If (dialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            '選択したアイコンを表示
            picSampleIcon.Image = Image.FromFile(dialog.FileName)
            'アイコンパスを設定
            txtIconPath.Text = dialog.FileName
        End If
        ' オブジェクト開放 
        dialog.Dispose()
    End Sub
    ' 音声ファイルパス参照ボタン
    Private Sub btnSoundPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoundPass.Click
        ' The chosen .wav path goes into txtSoundPath, which btmSoundSample plays for code 255 and
        ' btmUpdate saves as SoundLocation.
        Dim dialog As New OpenFileDialog
        'ダイアログボックスのタイトル
        dialog.Title = "音声を選択してください"
        '最初に表示するフォルダー
        dialog.InitialDirectory = txtSoundPath.Text
        ' [ファイルの種類]に表示する選択肢指定する
        dialog.Filter = "音声(*.wav)|*.wav"
        'ダイアログボックスを閉じる前に現在のディレクトリを復元する
        dialog.RestoreDirectory = True

        'ダイアログを表示
        If (dialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            '音声パスを設定
            txtSoundPath.Text = dialog.FileName
        End If
        ' オブジェクト開放 
        dialog.Dispose()
    End Sub

    ' メッセージボックス　背景色の選択
    Private Sub btnMessageBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMessageBack.Click
        ' Passing the sample controls makes the preview box, message and icon follow the chosen
        ' background colour.
        openColorDialog(lblMessageBack, lblSampleBox, lblSampleMessage, picSampleIcon)
    End Sub
    Private Sub btnMessageChar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMessageChar.Click
        openColorDialog(lblMessageChar, lblSampleBox, lblSampleMessage, picSampleIcon)
    End Sub
    Private Sub btnFlashBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlashBase.Click
        ' The flash buttons pass only their own label, so only that label's ForeColor takes the
        ' colour.
        openColorDialog(lblFlashBase)
    End Sub
    Private Sub btnFlashRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlashRev.Click
        openColorDialog(lblFlashRev)
    End Sub

    ' 色の選択
    Private Sub openColorDialog(ByVal wLabel As Label, _
                                  Optional ByVal spLabel As Label = Nothing, _
                                  Optional ByVal spLabelwaku As Label = Nothing, _
                                  Optional ByVal spIcon As PictureBox = Nothing _
                                  )
        ' The label's Text gets the colour as six hex digits, and a colour property holds the
        ' actual choice: BackColor for the box background, ForeColor for the others. btmUpdate and
        ' btmFlashSample read those properties back, not the text.
        Dim dialog As New ColorDialog
        dialog.AnyColor = True

        If (dialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' For an unnamed colour, Color.Name is eight lowercase ARGB hex digits, so an "ff"
            ' prefix means an opaque colour and the rest is RRGGBB; "ff8040c0" becomes "8040C0".
            ' Any other name is resolved with FromHtml and formatted from its R, G and B.
            Dim str As String = dialog.Color.Name
            Dim pickColor As Color
            If str.Substring(0, 2).Equals("ff") Then
                wLabel.Text = UCase(str.Substring(2))
            Else
                pickColor = System.Drawing.ColorTranslator.FromHtml(str)
                wLabel.Text = String.Format("{0:X2}{1:X2}{2:X2}", pickColor.R, pickColor.G, pickColor.B)
            End If
            ' Only the message-box buttons pass sample controls; the identity of wLabel decides
            ' whether the colour is a background or a text colour. Both colour labels are
            ' repainted so each shows the background and text pair together.
            If spLabel IsNot Nothing Then
                If wLabel.Equals(lblMessageBack) Then
                    spLabel.BackColor = dialog.Color
                    spLabelwaku.BackColor = dialog.Color
                    spIcon.BackColor = dialog.Color
                    wLabel.BackColor = dialog.Color
                    lblMessageChar.BackColor = dialog.Color
                ElseIf wLabel.Equals(lblMessageChar) Then
                    spLabel.ForeColor = dialog.Color
                    spLabelwaku.ForeColor = dialog.Color
                    spIcon.ForeColor = dialog.Color
                    wLabel.ForeColor = dialog.Color
                    lblMessageBack.ForeColor = dialog.Color
                End If
            Else
                ' For the flash colours the label's ForeColor stores the colour while its text
                ' shows the hex value.
                If wLabel.Equals(lblFlashBase) Or wLabel.Equals(lblFlashRev) Then
                    wLabel.ForeColor = dialog.Color
                End If
            End If
        End If
        ' オブジェクト開放 
        dialog.Dispose()
    End Sub

    Private Sub txtMessageTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessageTitle.TextChanged
        ' Mirrors the title into the preview box as it is typed.
        lblSampleTitle.Text = txtMessageTitle.Text
    End Sub
    ' メッセージ内容テキストボックス
    Private Sub txtMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged
        lblSampleMessage.Text = txtMessage.Text
    End Sub
    Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Plays the sound for the selected code so the user can hear it: 0 plays nothing, 255 plays
    ''' the file in txtSoundPath, and any code not listed also plays nothing.
    ''' </summary>
    Private Sub btnSoundSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoundSample.Click
        Dim wstr As String
        Dim istr As Integer
        Dim kind As Integer
        ' The text before the dot is converted to Integer implicitly; "12.メッセージ..." gives istr 2,
        ' wstr "12" and kind 12.
        istr = GetString(cmbSoundKind.SelectedItem).IndexOf(".")
        wstr = GetString(cmbSoundKind.SelectedItem)
        kind = wstr.Substring(0, istr)
        If 0 <> kind Then
            If 1 = kind Then
                MessageEffector.PlaySound(SoundKind.CONSOLE_BEEP, "")
            ElseIf 10 = kind Then
                MessageEffector.PlaySound(SoundKind.SYSTEM_BEEP, "")
            ElseIf 11 = kind Then
                MessageEffector.PlaySound(SoundKind.SYSTEM_EXCLAMATION, "")
            ElseIf 12 = kind Then
                MessageEffector.PlaySound(SoundKind.SYSTEM_ASTERISK, "")
            ElseIf 13 = kind Then
                MessageEffector.PlaySound(SoundKind.SYSTEM_HAND, "")
            ElseIf 14 = kind Then
                MessageEffector.PlaySound(SoundKind.SYSTEM_QUESTION, "")
            ElseIf 255 = kind Then
                MessageEffector.PlaySound(SoundKind.CUSTOM, txtSoundPath.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new selection can raise both SelectedIndexChanged and TextChanged, so the record may load
    ''' more than once; each load overwrites every field.
    ''' </summary>
    Private Sub cmbMessageID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMessageID.SelectedIndexChanged
        ' データを読み込む
        getDataValue()
    End Sub
    Private Sub cmbMessageID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMessageID.TextChanged
        'データを読み込む
        getDataValue()
    End Sub


    ''' <summary>
    ''' Changing the screen kind reloads the current record; getDataValue does not read
    ''' cmbScreenKind itself.
    ''' </summary>
    Private Sub cmbScreenKind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScreenKind.TextChanged
        ' データを読み込む
        getDataValue()
    End Sub

    ''' <summary>
    ''' Empties the code combos and input fields and resets the preview. The preview image is
    ''' disposed before it is dropped, which releases a file opened by Image.FromFile.
    ''' </summary>
    Private Sub initControl()
        cmbScreenKind.Items.Clear()
        cmbViewState.Items.Clear()
        txtMessage.Text = String.Empty
        cmbIconKind.Items.Clear()
        txtIconPath.Text = String.Empty
        cmbSoundKind.Items.Clear()
        txtSoundPath.Text = String.Empty
        txtMessageTitle.Text = String.Empty
        lblMessageBack.Text = String.Empty
        lblMessageChar.Text = String.Empty
        nudFlashTime.Value = 0
        nudFlashInterval.Value = 0
        lblFlashBase.Text = String.Empty
        lblFlashRev.Text = String.Empty
        lblSampleTitle.Text = String.Empty
        lblSampleTitle.BackColor = Color.WhiteSmoke
        lblSampleMessage.Text = String.Empty
        If Not picSampleIcon.Image Is Nothing Then
            picSampleIcon.Image.Dispose()
            picSampleIcon.Image = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The form is disabled under a wait cursor while data loads. setCmbList must fill the code
    ''' combos before index 0 is selected, because that selection runs getDataValue, which sets
    ''' those combos by the text of their items.
    ''' </summary>
    Private Sub メッセージ設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        InitializeErrorBox(Me, AppGlobal.System)
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        ' データ取得
        Msg.CreateData()
        mappMsgList = Msg.GetEditList()
        setCmbList()
        ' data
        If cmbMessageID.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, which loads this message into the
            ' controls.
            cmbMessageID.SelectedIndex = 0
            If txtIconPath.Text.Length > 0 Then
                If System.IO.File.Exists(txtIconPath.Text) Then
                    picSampleIcon.Image = Image.FromFile(txtIconPath.Text)
                Else
                    ShowInformationBox(Me, "登録されているディレクトリにアイコンがありません。")
                End If
            End If
        End If


        ' Hands the form back to the user once loading is done.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ' コンボボックス設定
    Private Sub setCmbList()
        ' With no list, nothing is added and every combo stays empty.
        If mappMsgList Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To mappMsgList.Count - 1 Step 1
            Dim message As MessageValue = mappMsgList(i)
            ' Each item reads "ID.Name" with the ID written through CShort, e.g. ID 5 named X
            ' gives "5.X"; the handlers parse the part before the dot.
            cmbMessageID.Items.Add(CStr(CShort(message.ID)) & "." & message.Name)
        Next
        ' mstrScreenKind
        If cmbMessageID.Items.Count > 0 Then
            For i = 0 To mstrScreenKind.Count - 1 Step 1
                cmbScreenKind.Items.Add(mstrScreenKind(i))
            Next
            For i = 0 To mstrViewState.Count - 1 Step 1
                cmbViewState.Items.Add(mstrViewState(i))
            Next
            For i = 0 To mstrIconKind.Count - 1 Step 1
                cmbIconKind.Items.Add(mstrIconKind(i))
            Next
            For i = 0 To mstrSoundKind.Count - 1 Step 1
                cmbSoundKind.Items.Add(mstrSoundKind(i))
            Next
        Else
            ShowInformationBox(Me, "メッセージ編集する権限が付加されておりません。")
            enableControl(False)
            gbSettei.Enabled = False
        End If
    End Sub
    Private Sub getDataValue()
        ' With no message selected there is nothing to load, and the form stays enabled.
        If cmbMessageID.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Dim foreClor As Color
        Dim interval As Decimal
        Dim msgID As Integer
        Dim listdata As String = String.Empty
        Dim wstr As String = String.Empty
        Dim istr As Integer
        Dim i As Integer
        Dim result As Integer
        Dim boxBackValue As Integer
        Dim boxForeValue As Integer


        ' The ID comes from the item text, but the record used below is taken from mappMsgList by
        ' SelectedIndex.
        istr = GetString(cmbMessageID.SelectedItem).IndexOf(".")
        wstr = GetString(cmbMessageID.SelectedItem)

        msgID = CInt(wstr.Substring(0, istr))

        Dim objRs As DataTable = Nothing
        Dim msgValue As MessageValue
        msgValue = mappMsgList(cmbMessageID.SelectedIndex)
        objRs = Nothing

        Try
            ' Reads the whole table ordered by ID and screen kind. A failing query is swallowed,
            ' so objRs stays Nothing and is still passed to GetValue.
            listdata = "SELECT * FROM [メッセージマスタ] ORDER BY [ID]ASC,[画面種別]ASC;"
            objRs = DB.GetDataTable(listdata)
        Catch ex As Exception

        End Try
        msgValue.GetValue(objRs)

        ' Each ShowKind picks a view-state entry by array index; a value not listed leaves the
        ' combo as it was.
        Select Case msgValue.ShowKind
            Case MessageShowKind.NONE
                cmbViewState.Text = mstrViewState(0)
            Case MessageShowKind.BOX_OK
                cmbViewState.Text = mstrViewState(1)
            Case MessageShowKind.BOX_YESNO_Y
                cmbViewState.Text = mstrViewState(2)
            Case MessageShowKind.BOX_YESNO_N
                cmbViewState.Text = mstrViewState(3)
            Case MessageShowKind.STATUSBAR
                cmbViewState.Text = mstrViewState(4)
            Case Else
        End Select
        ' テキスト
        txtMessage.Text = msgValue.Text


        '種別
        Select Case msgValue.IconType
            ' The icon kind must be set before the path below, because cmbIconKind_TextChanged
            ' empties txtIconPath when the kind changes.
            Case MessageIconKind.NONE
                cmbIconKind.Text = mstrIconKind(0)
            Case MessageIconKind.SYS_INFORMATION
                cmbIconKind.Text = mstrIconKind(1)
            Case MessageIconKind.SYS_WARNING
                cmbIconKind.Text = mstrIconKind(2)
            Case MessageIconKind.SYS_ERROR
                cmbIconKind.Text = mstrIconKind(3)
            Case MessageIconKind.SYS_QUESTION
                cmbIconKind.Text = mstrIconKind(4)
            Case MessageIconKind.CUSTOM
                cmbIconKind.Text = mstrIconKind(5)
            Case Else
        End Select

        '種別（カスタム)の場合ファイルパス
        txtIconPath.Text = msgValue.IconLocation

        ' フラッシュ
        nudFlashTime.Text = msgValue.BackFlashCount
        ' The stored interval is in milliseconds and the box shows seconds; 1500 becomes 1.5, and
        ' btmUpdate multiplies by 1000 again.
        interval = CDec(CInt(msgValue.BackFlashTime))
        interval = interval / 1000
        nudFlashInterval.Text = interval

        ' フラッシュ反転色
        lblFlashRev.Text = msgValue.BackFlashColor1
        ' Colours are stored as RGB integers, with Integer.MinValue meaning unset. The label first
        ' gets the decimal value and is then replaced by six hex digits or cleared; 8405184
        ' becomes "8040C0". FromArgb takes alpha from the top byte, which is 0 for such values,
        ' but the hex text ignores alpha.
        i = msgValue.BackFlashColor1
        If lblFlashRev.Text <> "" And i <> Integer.MinValue Then
            foreClor = System.Drawing.Color.FromArgb(msgValue.BackFlashColor1)
            lblFlashRev.Text = String.Format("{0:X2}{1:X2}{2:X2}", foreClor.R, foreClor.G, foreClor.B)
        ElseIf i = Integer.MinValue Then
            lblFlashRev.Text = ""
        End If

        ' フラッシュ表示色
        lblFlashBase.Text = (msgValue.BackFlashColor2)
        ' Handles the flash display colour the same way as the reverse colour above.
        result = msgValue.BackFlashColor2
        If lblFlashBase.Text <> "" And result <> Integer.MinValue Then
            foreClor = System.Drawing.Color.FromArgb(msgValue.BackFlashColor2)
            lblFlashBase.Text = String.Format("{0:X2}{1:X2}{2:X2}", foreClor.R, foreClor.G, foreClor.B)
        ElseIf result = Integer.MinValue Then
            lblFlashBase.Text = ""
        End If

        ' 音声
        Select Case msgValue.SoundKind
            ' As with icons, the sound kind is set before the path, because
            ' cmbSoundKind_TextChanged clears txtSoundPath.
            Case SoundKind.NONE
                cmbSoundKind.Text = mstrSoundKind(0)
            Case SoundKind.CONSOLE_BEEP
                cmbSoundKind.Text = mstrSoundKind(1)
            Case SoundKind.SYSTEM_BEEP
                cmbSoundKind.Text = mstrSoundKind(2)
            Case SoundKind.SYSTEM_EXCLAMATION
                cmbSoundKind.Text = mstrSoundKind(3)
            Case SoundKind.SYSTEM_ASTERISK
                cmbSoundKind.Text = mstrSoundKind(4)
            Case SoundKind.SYSTEM_HAND
                cmbSoundKind.Text = mstrSoundKind(5)
            Case SoundKind.SYSTEM_QUESTION
                cmbSoundKind.Text = mstrSoundKind(6)
            Case SoundKind.CUSTOM
                cmbSoundKind.Text = mstrSoundKind(7)
            Case Else
        End Select

        ' 音声ファイルパス
        txtSoundPath.Text = msgValue.SoundLocation

        ' メッセージボックス
        'タイトル
        txtMessageTitle.Text = msgValue.BoxTitle
        '背景色
        boxBackValue = msgValue.BoxBackColor
        ' Same decimal-then-hex conversion, for the message-box background.
        lblMessageBack.Text = (msgValue.BoxBackColor)
        If lblMessageBack.Text <> "" And boxBackValue <> Integer.MinValue Then
            foreClor = System.Drawing.Color.FromArgb(msgValue.BoxBackColor)
            lblMessageBack.Text = String.Format("{0:X2}{1:X2}{2:X2}", foreClor.R, foreClor.G, foreClor.B)
        ElseIf boxBackValue = Integer.MinValue Then
            lblMessageBack.Text = ""
        End If
        '文字色
        boxForeValue = msgValue.BoxForeColor
        ' Same conversion for the message-box text colour.
        lblMessageChar.Text = (msgValue.BoxForeColor)
        If lblMessageChar.Text <> "" And boxForeValue <> Integer.MinValue Then
            foreClor = System.Drawing.Color.FromArgb(msgValue.BoxForeColor)
            lblMessageChar.Text = String.Format("{0:X2}{1:X2}{2:X2}", foreClor.R, foreClor.G, foreClor.B)
        ElseIf boxForeValue = Integer.MinValue Then
            lblMessageChar.Text = ""
        End If


        ' アイコン
        If txtIconPath.Text.Length > 0 Then
            ' A custom icon file is loaded for the preview when its path is non-empty; a path
            ' whose file is missing only raises a notice.
            If System.IO.File.Exists(txtIconPath.Text) Then
                picSampleIcon.Image = Image.FromFile(txtIconPath.Text)
            Else
                ShowInformationBox(Me, "登録されているディレクトリにアイコンがありません。")
            End If
        End If

        ' Adding &HFF000000 forces alpha to 255 so the preview is opaque. For example, &H8040C0
        ' (8405184) plus -16777216 gives -8372032, which is &HFF8040C0.
        If lblMessageBack.Text <> "" And boxBackValue <> Integer.MinValue Then
            lblSampleBox.BackColor = Color.FromArgb(&HFF000000 + msgValue.BoxBackColor)
            lblSampleMessage.BackColor = Color.FromArgb(&HFF000000 + msgValue.BoxBackColor)
            picSampleIcon.BackColor = Color.FromArgb(&HFF000000 + msgValue.BoxBackColor)
            lblMessageChar.BackColor = Color.FromArgb(&HFF000000 + msgValue.BoxBackColor)
            lblMessageBack.BackColor = Color.FromArgb(&HFF000000 + msgValue.BoxBackColor)
        Else
            ' An unset background falls back to the form's own BackColor.
            lblSampleBox.BackColor = BackColor
            lblSampleMessage.BackColor = BackColor
            picSampleIcon.BackColor = BackColor
            lblMessageChar.BackColor = BackColor
            lblMessageBack.BackColor = BackColor
        End If
        If lblMessageChar.Text <> "" And boxForeValue <> Integer.MinValue Then
            lblSampleBox.ForeColor = Color.FromArgb(&HFF000000 + msgValue.BoxForeColor)
            lblSampleMessage.ForeColor = Color.FromArgb(&HFF000000 + msgValue.BoxForeColor)
            lblMessageChar.ForeColor = Color.FromArgb(&HFF000000 + msgValue.BoxForeColor)
            lblMessageBack.ForeColor = Color.FromArgb(&HFF000000 + msgValue.BoxForeColor)
        Else
            ' An unset text colour falls back to black.
            lblSampleBox.ForeColor = Color.Black
            lblSampleMessage.ForeColor = Color.Black
            lblMessageChar.ForeColor = Color.Black
            lblMessageBack.ForeColor = Color.Black
        End If
        ' The flash colours are written back into the labels' ForeColor, where btmUpdate and
        ' btmFlashSample read them.
        If lblFlashBase.Text <> "" And result <> Integer.MinValue Then
            lblFlashBase.ForeColor = Color.FromArgb(&HFF000000 + msgValue.BackFlashColor2)
        Else
            lblFlashBase.ForeColor = Color.Black
        End If
        If lblFlashRev.Text <> "" And i <> Integer.MinValue Then
            lblFlashRev.ForeColor = Color.FromArgb(&HFF000000 + msgValue.BackFlashColor1)
        Else
            lblFlashRev.ForeColor = Color.Black
        End If

        ' Re-enables the form after loading.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub
    ' 表示状態
    Private Sub cmbViewState_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewState.TextChanged
        ' Code 0 (hidden) locks the editing controls and any other code unlocks them;
        ' enableControl then picks the box or status-bar layout from the same code.
        If cmbViewState.SelectedItem Is Nothing = False Then
            Dim wstr As String
            Dim istr As Integer
            Dim kind As Integer
            istr = GetString(cmbViewState.SelectedItem).IndexOf(".")
            wstr = GetString(cmbViewState.SelectedItem)
            kind = wstr.Substring(0, istr)
            If 0 = kind Then
                enableControl(False)
            Else
                enableControl(True)
            End If
        End If
    End Sub
    Private Sub enableControl(ByVal benabled As Boolean)
        ' Acts only while a view state is selected. In status-bar mode (code 10) the title, box
        ' colours and icon group are disabled and the message text stays editable. btmUpdate
        ' relies on these Enabled flags: a disabled title is saved empty and disabled box colours
        ' are saved as unset.
        If cmbViewState.SelectedItem Is Nothing = False Then
            Dim wstr As String
            Dim istr As Integer
            Dim kind As Integer
            istr = GetString(cmbViewState.SelectedItem).IndexOf(".")
            wstr = GetString(cmbViewState.SelectedItem)
            kind = wstr.Substring(0, istr)
            lblMessage.Enabled = benabled
            txtMessage.Enabled = benabled
            gbSound.Enabled = benabled
            gbFlash.Enabled = benabled
            btmUpdate.Enabled = benabled
            ' In this layout the group is titled as a plain message, not a message box.
            If 10 = kind Then
                gbMessage.Text = "メッセージ"
                gbMessage.Enabled = benabled
                lblMessageTitle.Enabled = False
                txtMessageTitle.Enabled = False
                lblMessageBackT.Enabled = False
                lblMessageBack.Enabled = False
                btnMessageBack.Enabled = False
                lblMessageCharT.Enabled = False
                lblMessageChar.Enabled = False
                btnMessageChar.Enabled = False
                lblMessage.Enabled = True
                txtMessage.Enabled = True
                gbIcon.Enabled = False
            Else
                gbIcon.Enabled = benabled
                ' メッセージボックス
                lblMessageTitle.Enabled = benabled
                txtMessageTitle.Enabled = benabled
                lblMessageBackT.Enabled = benabled
                lblMessageBack.Enabled = benabled
                btnMessageBack.Enabled = benabled
                lblMessageCharT.Enabled = benabled
                lblMessageChar.Enabled = benabled
                btnMessageChar.Enabled = benabled
                gbMessage.Enabled = benabled
                gbMessage.Text = "メッセージボックス"
            End If
        End If

    End Sub

    ' 種別
    Private Sub cmbIconKind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIconKind.TextChanged
        ' Each change first empties and locks the icon path; 0 disposes the preview, 1 to 4 show
        ' the matching system icon, and only 255 unlocks the path for a custom file.
        If cmbIconKind.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim wstr As String
        Dim istr As Integer
        Dim kind As Integer
        istr = GetString(cmbIconKind.SelectedItem).IndexOf(".")
        wstr = GetString(cmbIconKind.SelectedItem)
        kind = wstr.Substring(0, istr)
        lblIconPath.Enabled = False
        txtIconPath.Enabled = False
        btnIconPath.Enabled = False
        txtIconPath.Text = String.Empty
        If 0 = kind Then
            If Not picSampleIcon.Image Is Nothing Then
                picSampleIcon.Image.Dispose()
                picSampleIcon.Image = Nothing
            End If
        ElseIf 3 = kind Then
            ' SystemIcons are drawn into a bitmap for the PictureBox.
            picSampleIcon.Image = System.Drawing.SystemIcons.Error.ToBitmap()
        ElseIf 1 = kind Then
            picSampleIcon.Image = System.Drawing.SystemIcons.Information.ToBitmap()
        ElseIf 4 = kind Then
            picSampleIcon.Image = System.Drawing.SystemIcons.Question.ToBitmap()
        ElseIf 2 = kind Then
            picSampleIcon.Image = System.Drawing.SystemIcons.Warning.ToBitmap()
        ElseIf 255 = kind Then
            lblIconPath.Enabled = True
            txtIconPath.Enabled = True
            btnIconPath.Enabled = True
        End If
    End Sub

    Private Sub cmbSoundKind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSoundKind.TextChanged
        ' Each change empties and locks the sound path; the sample button is off only for 0, and
        ' only 255 unlocks the path.
        If cmbSoundKind.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim wstr As String
        Dim istr As Integer
        Dim kind As Integer
        istr = GetString(cmbSoundKind.SelectedItem).IndexOf(".")
        wstr = GetString(cmbSoundKind.SelectedItem)
        kind = wstr.Substring(0, istr)
        lblSoundPath.Enabled = False
        txtSoundPath.Enabled = False
        btnSoundPass.Enabled = False
        txtSoundPath.Text = String.Empty
        If 0 = kind Then
            btnSoundSample.Enabled = False
        Else
            btnSoundSample.Enabled = True
        End If
        If 255 = kind Then
            lblSoundPath.Enabled = True
            txtSoundPath.Enabled = True
            btnSoundPass.Enabled = True
        End If
    End Sub

    ' 更新ボタン
    Private Sub btmUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmUpdate.Click
        ' Copies every control into the selected MessageValue, refuses a flash interval over 2.55
        ' seconds, then calls Save once per command inside serializable transactions. It commits
        ' when something was written and rolls back otherwise.
        Dim foreClor As Color
        Dim interval As Decimal
        Dim val1 As Integer
        Dim intlen As Integer
        Dim kind As Integer
        Dim wstr As String
        Dim flashInterval As Short
        Dim vMsg As MessageValue = Nothing
        Dim getcbo As Integer = Integer.MinValue
        Dim arrCh As New ArrayList

        '--->  追加（1.1.11） 2010.12.21
        Dim i As Integer
        Dim result As Integer
        '<--- 追加
        Dim bResult As Boolean
        Dim tran() As DbTransaction
        Dim cmd() As DbCommand
        Dim mdrError As MessageDialogErrorException
        Dim ex As Exception
        ' The record to change is the one behind the current cmbMessageID position.
        vMsg = mappMsgList(cmbMessageID.SelectedIndex)
        ' 共通

        ' A.1.  種類はキーなので更新時は不要
        intlen = GetString(cmbMessageID.SelectedItem).IndexOf(".")
        wstr = GetString(cmbMessageID.SelectedItem)
        wstr = wstr.Substring(0, intlen)
        kind = GetInteger(wstr)


        '--- 追加 2020/01/06
        ' 表示状態　 2.5. ShowKind
        intlen = GetString(cmbViewState.SelectedItem).IndexOf(".")
        wstr = GetString(cmbViewState.SelectedItem)
        kind = GetInteger(wstr.Substring(0, intlen))
        arrCh.Add(kind)
        Select Case kind
            Case 0
                vMsg.ShowKind = MessageShowKind.NONE
            Case 1
                vMsg.ShowKind = MessageShowKind.BOX_OK
            Case 2
                vMsg.ShowKind = MessageShowKind.BOX_YESNO_Y
            Case 3
                vMsg.ShowKind = MessageShowKind.BOX_YESNO_N
            Case 10
                vMsg.ShowKind = MessageShowKind.STATUSBAR
        End Select

        ' 3. 内容 Text 
        vMsg.Text = txtMessage.Text

        ' A.7   種別 IconKind
        intlen = GetString(cmbIconKind.SelectedItem).IndexOf(".")
        wstr = GetString(cmbIconKind.SelectedItem)
        kind = GetInteger(wstr.Substring(0, intlen))
        ' When the icon combo is disabled, the icon kind is saved as none whatever the combo
        ' shows.
        If Not cmbIconKind.Enabled Then kind = 0
        Select Case kind
            Case 0
                vMsg.IconType = MessageIconKind.NONE
            Case 1
                vMsg.IconType = MessageIconKind.SYS_INFORMATION
            Case 2
                vMsg.IconType = MessageIconKind.SYS_WARNING
            Case 3
                vMsg.IconType = MessageIconKind.SYS_ERROR
            Case 4
                vMsg.IconType = MessageIconKind.SYS_QUESTION
            Case 255
                vMsg.IconType = MessageIconKind.CUSTOM
        End Select

        ' C.5. 種別（カスタム）の場合ファイルパス
        If Not txtIconPath.Enabled Then
            vMsg.IconLocation = String.Empty
        Else
            vMsg.IconLocation = txtIconPath.Text
        End If

        ' フラッシュ
        ' フラッシュ回数
        wstr = nudFlashTime.Text
        ' An empty flash count is saved as 0.
        If wstr.Equals("") Then
            vMsg.BackFlashCount = 0
        Else
            vMsg.BackFlashCount = wstr
        End If

        ' A blank interval is replaced with "0" so the Decimal conversion below gets a number.
        If nudFlashInterval.Text = "" Then
            nudFlashInterval.Text = "0"
        End If

        interval = nudFlashInterval.Text
        ' フラッシュ間隔

        interval = interval * CInt(1000)
        ' Seconds become whole milliseconds in a Short; 2.55 gives 2550 and is accepted, 2.56
        ' gives 2560 and is refused with a notice before anything is saved.
        flashInterval = Convert.ToInt16(interval)
        If flashInterval > 2550 Then
            Call ShowInformationBox(Me, "フラッシュ間隔の入力値が不正です。↓2.55以下の数値で入力して下さい")
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            Exit Sub
        End If
        vMsg.BackFlashTime = flashInterval

        ' フラッシュ反転色
        val1 = Integer.MaxValue
        ' A blank label, or one holding the text of Integer.MinValue, is saved as unset; otherwise
        ' the ForeColor is turned into an RRGGBB integer.
        If lblFlashRev.Text = CStr(Integer.MinValue) Or lblFlashRev.Text = "" Then
            val1 = Integer.MinValue
        End If
        If lblFlashRev.Text <> "" And Not val1 = Integer.MinValue Then
            foreClor = lblFlashRev.ForeColor
            Dim col As String

            ' Only R, G and B are formatted, so alpha is dropped and the parsed value always lies
            ' from 0 to &HFFFFFF; ForeColor FF8040C0 gives "8040C0" and CInt("&H8040C0") =
            ' 8405184.
            Dim A As Color = Color.FromArgb(foreClor.ToArgb())

            Dim iii As Integer = A.ToArgb()
            col = String.Format("{0:X2}{1:X2}{2:X2}", A.R, A.G, A.B)
            iii = CInt("&H" + col)
            vMsg.BackFlashColor1 = iii
        ElseIf val1 = Integer.MinValue Then
            vMsg.BackFlashColor1 = Integer.MinValue
        End If

        ' フラッシュ表示色
        i = Integer.MaxValue
        ' The flash display colour uses the same sentinel test and RGB conversion.
        If lblFlashBase.Text = CStr(Integer.MinValue) Or lblFlashBase.Text = "" Then
            i = Integer.MinValue
        End If
        If lblFlashBase.Text <> "" And i <> Integer.MinValue Then
            foreClor = lblFlashBase.ForeColor
            Dim col As String

            Dim A As Color = Color.FromArgb(foreClor.ToArgb())

            result = A.ToArgb()
            col = String.Format("{0:X2}{1:X2}{2:X2}", A.R, A.G, A.B)
            result = CInt("&H" + col)
            vMsg.BackFlashColor2 = result
        ElseIf i = Integer.MinValue Then
            vMsg.BackFlashColor2 = Integer.MinValue
        End If

        ' 音声
        intlen = GetString(cmbSoundKind.SelectedItem).IndexOf(".")
        wstr = GetString(cmbSoundKind.SelectedItem)
        kind = GetInteger(wstr.Substring(0, intlen))
        Select Case kind
            Case 0
                vMsg.SoundKind = SoundKind.NONE
            Case 1
                vMsg.SoundKind = SoundKind.CONSOLE_BEEP
            Case 10
                vMsg.SoundKind = SoundKind.SYSTEM_BEEP
            Case 11
                vMsg.SoundKind = SoundKind.SYSTEM_EXCLAMATION
            Case 12
                vMsg.SoundKind = SoundKind.SYSTEM_ASTERISK
            Case 13
                vMsg.SoundKind = SoundKind.SYSTEM_HAND
            Case 14
                vMsg.SoundKind = SoundKind.SYSTEM_QUESTION
            Case 255
                vMsg.SoundKind = SoundKind.CUSTOM
            Case Else
        End Select
        ' The sound path is saved whatever the sound kind.
        vMsg.SoundLocation = txtSoundPath.Text

        ' メッセージボックス
        ' タイトル
        If Not txtMessageTitle.Enabled Then
            vMsg.BoxTitle = String.Empty
        Else
            vMsg.BoxTitle = txtMessageTitle.Text
        End If

        ' 背景色
        val1 = Integer.MaxValue
        If lblMessageBack.Text = CStr(Integer.MinValue) Or lblMessageBack.Text = "" Then
            val1 = Integer.MinValue
        End If
        ' The background is also saved as unset when its label is disabled; otherwise its
        ' BackColor is turned into an RGB integer.
        If lblMessageBack.Text <> "" And lblMessageBack.Enabled And Not val1 = Integer.MinValue Then
            foreClor = lblMessageBack.BackColor

            Dim col As String
            Dim A As Color = Color.FromArgb(foreClor.ToArgb())

            Dim iii As Integer = A.ToArgb()
            col = String.Format("{0:X2}{1:X2}{2:X2}", A.R, A.G, A.B)
            iii = CInt("&H" + col)
            vMsg.BoxBackColor = iii
        Else
            vMsg.BoxBackColor = Integer.MinValue
        End If
        ' 文字色
        val1 = Integer.MaxValue
        If lblMessageChar.Text = CStr(Integer.MinValue) Or lblMessageChar.Text = "" Then
            val1 = Integer.MinValue
        End If
        ' The text colour is taken from the label's ForeColor, with the same unset rules.
        If lblMessageChar.Text <> "" And lblMessageChar.Enabled And Not val1 = Integer.MinValue Then
            foreClor = lblMessageChar.ForeColor

            Dim col As String
            Dim A As Color = Color.FromArgb(foreClor.ToArgb())

            Dim iii As Integer = A.ToArgb()
            col = String.Format("{0:X2}{1:X2}{2:X2}", A.R, A.G, A.B)
            iii = CInt("&H" + col)
            vMsg.BoxForeColor = iii
        Else
            vMsg.BoxForeColor = Integer.MinValue
        End If

        ' bResult decides below whether the transactions are committed or rolled back.
        bResult = True
        tran = Nothing
        cmd = Nothing
        mdrError = Nothing
        ' DBへの反映(自動採番)
        Try
            ' 変更をDBへの反映
            AppGlobal.DB.OpenConnection()
            ' Transactions and commands come back as arrays paired by index; each command is bound
            ' to its transaction before Save fills and runs it.
            tran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmd = AppGlobal.DB.GetDataCommand()
            ' トランアサクションの設定
            For i = 0 To tran.Length - 1 Step 1
                cmd(i).Transaction = tran(i)
            Next i
            For i = 0 To tran.Length - 1 Step 1
                vMsg.Save(cmd(i))
            Next
            ' If every command still has empty CommandText after Save, nothing was written, which
            ' is reported as lacking rights and then rolled back.
            bResult = False
            For i = 0 To tran.Length - 1 Step 1
                If cmd(i).CommandText <> "" Then
                    bResult = True
                End If
            Next
            If bResult = False Then
                ShowInformationBox(Me, "権限不足で更新処理が行えませんでした。")
            End If

        Catch mdrError
            ' Any exception during saving shows an error and forces a rollback.
            ShowErrorBox(AppGlobal.User, "メッセージ情報の更新中にエラーが発生しました。", mdrError)
            bResult = False
        Catch ex
            ShowErrorBox(AppGlobal.User, "メッセージ情報の更新中にエラーが発生しました。", ex)
            bResult = False
        End Try

        ' All transactions are committed together or all rolled back; an exception while
        ' committing clears bResult, so the success notice and reload are skipped.
        Try
            ' ｺﾐｯﾄ・ロールバック
            If Not tran Is Nothing Then
                For i = 0 To tran.Length - 1 Step 1
                    If bResult = True Then
                        tran(i).Commit()
                    Else
                        tran(i).Rollback()
                    End If
                Next
            End If
        Catch ex
            bResult = False
        End Try

        ' DBのｵｰﾌﾟﾝ確認
        If AppGlobal.DB.IsOpened Then
            ' The connection is closed whatever the outcome.
            AppGlobal.DB.CloseConnection()
        End If

        ' ｵﾌﾞｼﾞｪｸﾄの開放
        If Not cmd Is Nothing Then
            ' The commands are disposed first, then the transactions.
            For i = 0 To cmd.Length - 1
                cmd(i).Dispose()
                cmd(i) = Nothing
            Next
            cmd = Nothing
        End If
        ' ﾄﾗﾝｻﾞｸｼｮﾝの開放
        If Not tran Is Nothing Then
            For i = 0 To tran.Length - 1
                tran(i).Dispose()
                tran(i) = Nothing
            Next
            tran = Nothing
        End If
        ' 成功/失敗(更新成功）
        If bResult = True Then
            ' On success the list is rebuilt from the data so later edits start from the saved
            ' values.
            Call ShowInformationBox(Me, "メッセージ情報を更新しました。")
            ' データ取得
            Msg.CreateData()
            mappMsgList = Msg.GetEditList()
        End If

        ' Re-enables the form after the update.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    ' フラッシュ確認ボタン
    Private Sub btmFlashSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmFlashSample.Click
        ' Previews the flash with the values on screen. Count, interval, display colour and
        ' reverse colour are checked in that order, and the first missing one stops with a notice.
        Dim foreClor As Color
        Dim interval As Decimal
        Dim val1 As Integer
        Dim val2 As Integer
        Dim flashInterval As Short
        Dim flashTime As Byte
        If nudFlashTime.Text = "0" Or nudFlashTime.Text = "" Then
            ShowInformationBox(Me, "フラッシュ回数を設定して下さい。")
            ' The zero or empty count is kept in mtime before leaving.
            mtime = GetInteger(nudFlashTime.Text, 0)
            Exit Sub
        End If
        If nudFlashInterval.Text = "0.00" Or nudFlashInterval.Text = "" Then
            ShowInformationBox(Me, "フラッシュ間隔を設定して下さい。")
            Exit Sub
        End If
        If lblFlashBase.Text = "" Then
            ShowInformationBox(Me, "フラッシュ表示色を設定して下さい。")
            Exit Sub
        End If
        If lblFlashRev.Text = "" Then
            ShowInformationBox(Me, "フラッシュ反転色を設定して下さい。")
            Exit Sub
        End If
        ' The colours are turned into the same RRGGBB integers that btmUpdate saves, reverse
        ' colour first and display colour second, matching the order BackFlash receives them.
        foreClor = lblFlashRev.ForeColor
        Dim col1 As String
        Dim A As Color = Color.FromArgb(foreClor.ToArgb())
        col1 = String.Format("{0:X2}{1:X2}{2:X2}", A.R, A.G, A.B)
        val1 = CInt("&H" + col1)


        foreClor = lblFlashBase.ForeColor
        Dim col As String
        Dim B As Color = Color.FromArgb(foreClor.ToArgb())
        col = String.Format("{0:X2}{1:X2}{2:X2}", B.R, B.G, B.B)
        val2 = CInt("&H" + col)

        interval = nudFlashInterval.Text
        ' フラッシュ間隔

        interval = interval * CInt(1000)
        ' The interval is converted to milliseconds as in btmUpdate, and the count text is
        ' converted to a Byte.
        flashInterval = Convert.ToInt16(interval)
        flashTime = nudFlashTime.Text

        Call MessageEffector.BackFlash(flashTime, flashInterval, val1, val2, True)

    End Sub

    '---- フラッシュ間隔追記 2020/01/20
    '■　nudFlashIntervalを追記する時コピー部 2020/01/20
    Private Sub nudFlashInterval_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudFlashInterval.GotFocus

        ' Highlights the interval box with the base class's focus colours.
        Me.nudFlashInterval.BackColor = Mirenia.設定_Basis.TEXT_FORCUS_BACK_COLOR
        Me.nudFlashInterval.ForeColor = Mirenia.設定_Basis.TEXT_FORCUS_FORE_COLOR

    End Sub
    Private Sub nudFlashTime_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudFlashTime.GotFocus

        ' The flash-count box gets the same focus highlight.
        Me.nudFlashTime.BackColor = Mirenia.設定_Basis.TEXT_FORCUS_BACK_COLOR
        Me.nudFlashTime.ForeColor = Mirenia.設定_Basis.TEXT_FORCUS_FORE_COLOR

    End Sub

    '---追記
    Private Sub nudFlashInterval_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudFlashInterval.LostFocus
        ' Restores the normal text-box colours when focus leaves.
        Me.nudFlashInterval.BackColor = TEXT_BACK_COLOR
        Me.nudFlashInterval.ForeColor = TEXT_FORE_COLOR
    End Sub
    Private Sub nudFlashTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudFlashTime.LostFocus
        ' Same restore for the flash-count box.
        Me.nudFlashTime.BackColor = TEXT_BACK_COLOR
        Me.nudFlashTime.ForeColor = TEXT_FORE_COLOR
    End Sub

End Class
