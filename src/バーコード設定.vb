' Form for arranging up to seven barcode fields, each with a digit count, plus an optional
' irregular fixed-length format, and storing that layout in the barcode design master table and
' one TORMEDEX row. Form_Load builds the default item table and seven empty slots. Form_Shown then
' calls showItems, which fills the slots and the pick list from the database. The radio, list and
' remove-button handlers move items between the list box and the slots, and every displaced item
' goes back to the list through returnList. BtnSet_Click checks the widths and the total length,
' builds an ordered array and passes it to saveBarcodeData, which writes every row inside
' transactions that are committed or rolled back together, then reloads the screen.
Option Compare Text
Public Partial Class バーコード設定
    'バーコードに使用できる項目
    Private Enum ItemKind As Integer
        投票区 = 0
        簿冊
        頁
        行
        性別
        執行選挙ID
        宛名番号
        名簿区分
        執行日_西暦
        執行日_和暦
    End Enum
    'SENCOMに登録する項目
    Private Enum ItemKindTORMEDEX As Integer
        投票区 = 0
        簿冊
        頁
        行
        性別
        執行日ID
    End Enum
    'バーコード項目クラス
    Private Class BarcodeItem
        ''' <summary>
        ''' One instance serves both as a list entry and as a slot's content. Code holds an ItemKind
        ''' value, 255 for the irregular format, or Integer.MinValue when cleared. Format is a run
        ''' of zeros whose length is the digit count.
        ''' </summary>
        Public IsSet As Boolean   '使用しているか
        Public Code As Integer      'コード
        Public Name As String       '名称
        Public Format As String     '書式
        ''' <summary>
        ''' Shown on a radio button for an empty slot and returned by ToString for an unset item.
        ''' </summary>
        Private Const ITEM_NULL_TEXT As String = "(未設定)"

        '初期化処理
        Public Sub New()
            ' Clear sets Code to Integer.MinValue, which matches no ItemKind value and not 255, so
            ' a cleared slot never pairs with a default item.
            Clear()
        End Sub

        'クリア処理
        Public Sub Clear()
            IsSet = False
            Code = Integer.MinValue
            Name = String.Empty
            Format = String.Empty
        End Sub

        '複製処理
        Public Function Clone() As BarcodeItem
            ' Returns a separate instance, so returnList can later reset the copy's Format without
            ' changing the slot it came from.
            Dim itmClone As New BarcodeItem

            itmClone.IsSet = IsSet
            itmClone.Code = Code
            itmClone.Name = Name
            itmClone.Format = Format

            Return itmClone
        End Function

        'データコピー処理
        Public Sub Copy(ByRef itmCopy As BarcodeItem)
            ' Overwrites this slot's fields from the source. The slot keeps its own object, so the
            ' caller can then remove the source entry from the list box.
            IsSet = itmCopy.IsSet
            Code = itmCopy.Code
            Name = itmCopy.Name
            Format = itmCopy.Format
        End Sub

        'パネルコントロールの状態に反映させる処理
        Public Sub SetPanel(ByRef pnlPanel As Panel)
            ' Walks the panel's child controls. Select Case on GetType compares exact types, so
            ' only controls of exactly these three classes are updated.
            For i As Integer = 0 To pnlPanel.Controls.Count - 1
                Dim ctlControl As Control = pnlPanel.Controls.Item(i)

                Select Case ctlControl.GetType
                    Case GetType(RadioButton)
                        Dim rdoRadio As RadioButton = ctlControl
                        Dim bolBold As FontStyle = FontStyle.Regular
                        ' A set slot shows the item name in bold. An empty slot shows the
                        ' placeholder in regular style.
                        If (IsSet) Then
                            rdoRadio.Text = Me.Name
                            bolBold = bolBold Or FontStyle.Bold
                        Else
                            rdoRadio.Text = ITEM_NULL_TEXT
                        End If
                        'フォント設定
                        If rdoRadio.Font.Style <> bolBold Then
                            rdoRadio.Font = New Font(rdoRadio.Font.Name, rdoRadio.Font.Size, bolBold)
                        End If

                    Case GetType(ControlBasisTextboxNumberOnly)
                        Dim txtTextbox As ControlBasisTextboxNumberOnly = ctlControl
                        txtTextbox.Text = String.Empty
                        If (IsSet) Then
                            If Me.Format.Length > 0 Then
                                ' The width is stored as zeros, so the text box shows its length.
                                ' For example, Format "0000" displays "4", and an empty Format
                                ' leaves the box blank.
                                txtTextbox.Text = Me.Format.Length.ToString
                            End If
                            ' The width box and the remove button are enabled only for a set slot,
                            ' so an empty slot can neither take a width nor be cleared.
                            txtTextbox.Enabled = True

                        Else
                            txtTextbox.Enabled = False
                        End If

                    Case GetType(ControlBasisButton)
                        Dim btnButton As ControlBasisButton = ctlControl
                        If (IsSet) Then
                            btnButton.Enabled = True
                        Else
                            ' Disabling the button on an empty slot keeps BtnItem_Click from being
                            ' raised for it through the UI.
                            btnButton.Enabled = False
                        End If

                End Select
            Next i
        End Sub

        '文字列変換処理
        Public Overrides Function ToString() As String
            If (IsSet) Then
                ' Code plus one, right-aligned to two characters, then a full-width colon and the
                ' name. For example, Code 6 with name 宛名番号 gives " 7：宛名番号". The list box displays
                ' this text.
                Return (Me.Code + 1).ToString.PadLeft(2, " "c) & "："c & Me.Name

            Else
                Return ITEM_NULL_TEXT
            End If
        End Function
    End Class

    'バーコードに設定出来る項目数_セット可能数
    Private Const SAVE_ITEM_MAX As Integer = 7

    'バーコード項目の最小格納桁数
    Private BARCODE_PLACE_MIN As Integer = 8
    'バーコード項目の最大格納桁数
    Private BARCODE_PLACE_MAX As Integer = 18

    '初期定位情報
    Private mDefaultItems() As BarcodeItem

    '設定情報
    Private mSaveItems() As BarcodeItem

    ''' <summary>
    ''' Drops the list entries and both item arrays when the form closes.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'リストの状態を削除
        Me.LstItem.Items.Clear()
        '定位データクラスを開放
        Me.mDefaultItems = Nothing
        '設定項目クラスを開放
        Me.mSaveItems = Nothing
    End Sub

    ''' <summary>
    ''' Builds one default item per ItemKind value and the seven empty slots, then leaves the form
    ''' disabled with a wait cursor until Form_Shown has loaded the data.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'エラーメッセージボックス変数を設定
        Me.InitializeErrorBox(Me, AppGlobal.System)

        '定位クラス初期化
        Dim intEnumValues() As Integer = [Enum].GetValues(GetType(ItemKind))
        ' ReDim with the count as upper bound makes one element more than there are enum values.
        ' The extra last element becomes the irregular entry with Code 255.
        ReDim Me.mDefaultItems(intEnumValues.Length)
        For i As Integer = 0 To Me.mDefaultItems.Length - 1
            Me.mDefaultItems(i) = New BarcodeItem
            ' Every default entry counts as set, so returnList and the list box accept it.
            Me.mDefaultItems(i).IsSet = True

            '初期定位設定
            If (i < intEnumValues.Length) Then
                Me.mDefaultItems(i).Code = intEnumValues(i)
                Me.mDefaultItems(i).Name = [Enum].GetName(GetType(ItemKind), intEnumValues(i))
                ' A name containing an underscore is turned into a bracket form. For example,
                ' 執行日_西暦 becomes 執行日(西暦).
                If Me.mDefaultItems(i).Name.IndexOf("_"c) >= 0 Then
                    Me.mDefaultItems(i).Name = Me.mDefaultItems(i).Name.Replace("_"c, "("c) & ")"c
                End If

            Else
                ' Has Code 255, the value the irregular row uses in the table. Its empty name
                ' keeps it out of the pick list in showItems, but it still takes part in the code
                ' matching in saveBarcodeData.
                Me.mDefaultItems(i).Code = &HFF
                Me.mDefaultItems(i).Name = String.Empty
            End If

            ' Every default starts at one digit. The cases below widen it.
            Me.mDefaultItems(i).Format = "0"
            If (i < intEnumValues.Length) Then
                Select Case intEnumValues(i)
                    Case ItemKind.投票区
                        If Not (AppGlobal.System Is Nothing) Then
                            If AppGlobal.System.PlacePollsCode > 0 Then
                                ' PadLeft on "0" gives as many zeros as the configured count. For
                                ' example, a PlacePollsCode of 3 gives "000". A count of 0 or less
                                ' keeps "0".
                                Me.mDefaultItems(i).Format = Me.mDefaultItems(i).Format.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
                            End If
                        End If

                    Case ItemKind.宛名番号
                        If Not (AppGlobal.System Is Nothing) Then
                            If AppGlobal.System.PlacePersonNumber > 0 Then
                                Me.mDefaultItems(i).Format = Me.mDefaultItems(i).Format.PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)
                            End If
                        End If

                    Case ItemKind.執行日_西暦
                        ' The Western date takes eight digits and the Japanese-era date takes
                        ' seven.
                        Me.mDefaultItems(i).Format = "00000000"

                    Case ItemKind.執行日_和暦
                        Me.mDefaultItems(i).Format = "0000000"

                End Select
            End If
        Next i

        '選挙IDの使用設定があれば、バーコード設定の最大桁数から選挙ID分の桁数分を減じて有効なバーコード書式サイズの最大値とする
        If (Not (AppGlobal.System Is Nothing)) Then
            ' Reduces the per-instance maximum once at load, so BtnSet_Click and its error message
            ' both use the smaller limit.
            If (AppGlobal.System.BarcodeUseElectionID = UseIDKind.ALWAYS) Then
                Me.BARCODE_PLACE_MAX = Me.BARCODE_PLACE_MAX - BARCODE_ELECTION_ID_FORMAT.Length
            End If
        End If

        'ユーザーが設定するデータの保存クラス初期化
        ReDim Me.mSaveItems(SAVE_ITEM_MAX - 1)
        ' The slots are created empty here. showItems fills them later.
        Me.LstItem.Items.Clear()
        For i As Integer = 0 To SAVE_ITEM_MAX - 1
            ' Panels are found by name, PnlItem1 to PnlItem7, so slot index i goes with the panel
            ' named i+1.
            Dim ctlControl As Control = Me.Controls("PnlItem" & (i + 1).ToString)
            Me.mSaveItems(i) = New BarcodeItem
            ' SetPanel writes the width text box, which can raise TxtItem_TextChanged while the
            ' later slots are still Nothing. setShowSumPlace checks for that case.
            Me.mSaveItems(i).SetPanel(ctlControl)
        Next i

        '合計
        Me.LblSum.Text = String.Empty

        '例外的なバーコード設定も初期化
        Me.setIrregularBarcodeControl(False, Integer.MinValue)

        'フォームを操作不可にし、マウスカーソルを待ち状態にする
        Me.Enabled = False
        ' The wait state stays until Form_Shown has read the data.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
    End Sub

    ''' <summary>
    ''' Loads the data only after the form is visible. The form was disabled in Form_Load, so
    ''' showItems does not toggle the enabled state again.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '設定されているバーコード書式を取得する
        Call Me.showItems()

        'フォームをENABLEにして、待ち状態のマウスカーソルを元に戻す
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    '閉じるボタン
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        'フォームを閉じる
        Me.Close()
    End Sub

    'バーコード書式_登録
    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click
        ' Reads all input, and the method returns early with nothing saved on the first invalid
        ' value or on a refused confirmation.
        Dim intCnt As Integer, intDataCnt As Integer, i As Integer, j As Integer
        Dim bolIrregular As Boolean
        Dim intIrregularPlace As Integer
        Dim itmSaveAray() As BarcodeItem
        Dim strText As String
        Dim intPlace As Integer

        '例外的なバーコード設定の桁数チェック
        bolIrregular = Me.ChkIrregular.Checked
        intIrregularPlace = Integer.MinValue
        If (bolIrregular) Then
            ' When the irregular format is on, a blank or non-positive digit count stops the save
            ' and focuses that box.
            strText = Me.TxtIrregular.Text.Trim
            If strText.Length < 1 Then
                Me.ShowInformationBox(Me, "桁数を入力してください。")
                Me.TxtIrregular.Select()
                Exit Sub
            End If
            ' Input that fails to parse becomes Integer.MinValue, so the check below rejects it
            ' together with zero and negative values.
            If Not AppGlobal.Format.TryParseInteger(strText, intIrregularPlace) Then
                intIrregularPlace = Integer.MinValue
            End If

            If intIrregularPlace < 1 Then
                Me.ShowInformationBox(Me, "桁数に使用できない値が入力されています。")
                Me.TxtIrregular.Select()
                Exit Sub
            End If
        End If

        '書式設定データ数を求める
        intCnt = 0
        intDataCnt = 0
        ' Only set slots are validated and counted. intCnt counts fields and intDataCnt totals
        ' their digits.
        For i = 0 To Me.mSaveItems.Length - 1
            If Me.mSaveItems(i).IsSet Then
                ' Looks up the slot's panel and its width box by the same numbered naming as
                ' Form_Load.
                Dim pnlPanel As Panel = DirectCast(Me.Controls("PnlItem" & (i + 1).ToString), Panel)
                Dim txtTextbox As TextBox = DirectCast(pnlPanel.Controls("TxtItem" & (i + 1).ToString), TextBox)
                'TextboxのTextが数値以外の入力が出来ないため、数値チェック必要なし

                'TextboxのTextが設定されていなかったらエラーメッセージを表示してそのまま終了
                strText = txtTextbox.Text.Trim
                If (strText.Length < 1) Then
                    Me.ShowInformationBox(Me, "桁数を入力してください。")
                    txtTextbox.Select()
                    Exit Sub
                End If

                intPlace = Integer.MinValue
                ' A failed parse becomes Integer.MinValue, so the check below rejects it.
                If Not AppGlobal.Format.TryParseInteger(strText, intPlace) Then
                    intPlace = Integer.MinValue
                End If
                '入力チェック
                If intPlace < 1 Then
                    Me.ShowInformationBox(Me, "桁数に使用できない値が入力されています。")
                    txtTextbox.Select()
                    Exit Sub
                End If
                '表示されているデータベースの中に定義されているものより小さな値を入力した時　”入力された値が設定中の値より小さいが本当に登録しますか？”確認メッセージを表示後処理
                For j = 0 To Me.mDefaultItems.Length - 1
                    ' Finds the default with the same code to compare the entered width with the
                    ' default width.
                    If Me.mDefaultItems(j).Code = Me.mSaveItems(i).Code Then
                        ' Warns only when the entered width is smaller. For example, a default
                        ' "000" with 2 entered asks for confirmation, while 3 or more passes
                        ' silently.
                        If Me.mDefaultItems(j).Format.Length > intPlace Then
                            strText = "入力された値が" & Me.mDefaultItems(j).Name & "の桁数(" & Me.mDefaultItems(j).Format.Length.ToString & "桁)よりも小さい値になっています。↓実際に登録されている値によっては、バーコード書式に支障がでる可能性があります。↓↓この値のまま保存を行っても宜しいですか？"
                            ' If the question box returns True, the search stops and the smaller
                            ' width is kept. Otherwise focus returns to the box and nothing is
                            ' saved.
                            If Me.ShowQuestionBox(Me, strText, False) Then
                                Exit For

                            Else
                                txtTextbox.Select()
                                Exit Sub
                            End If
                        End If
                    End If
                Next j
                '入力された値をパディングして文字列に変換
                Me.mSaveItems(i).Format = "0".PadLeft(intPlace, "0"c)

                '桁数の増やす
                intDataCnt = intDataCnt + intPlace
                intCnt = intCnt + 1
            End If
        Next i

        If (bolIrregular) Then
            ' This message is informational only. The save continues with both formats.
            If intDataCnt > 0 And Not (intIrregularPlace = intDataCnt) Then
                Me.ShowInformationBox(Me, "例外的なバーコード形式と通常のバーコード形式の併用を設定します。")
            End If

        Else
            ' Without the irregular format, at least one field must be set.
            If intDataCnt < 1 Then
                Me.ShowInformationBox(Me, "バーコードに使用する項目を設定してください。")
                Exit Sub
            End If

        End If

        '例外的なバーコード設定に桁数設定が無かったら
        If bolIrregular And intDataCnt < 1 Then
            ' With only the irregular format, its digit count stands in for the total in the range
            ' check.
            intDataCnt = intIrregularPlace
        End If

        ' The field total must lie within BARCODE_PLACE_MIN to BARCODE_PLACE_MAX. When the
        ' irregular format is on, its own count must lie there too. For example, 3+4+2=9 passes
        ' with the default limits, and 3+4=7 fails.
        If intDataCnt < BARCODE_PLACE_MIN Or BARCODE_PLACE_MAX < intDataCnt Or bolIrregular And intIrregularPlace > 0 And (intIrregularPlace < BARCODE_PLACE_MIN Or BARCODE_PLACE_MAX < intIrregularPlace) Then
            '最小バーコード書式以上じゃなかったら登録不可
            Me.ShowInformationBox(Me, "バーコードは" & BARCODE_PLACE_MIN.ToString & "桁から" & BARCODE_PLACE_MAX.ToString & "桁の間になる必要があります。")
            Exit Sub
        End If

        '書式保存配列を初期化
        If (bolIrregular) Then
            ' Adds one extra element for the irregular entry, which is appended last.
            intCnt = intCnt + 1
        End If
        ' After sizing the array, intCnt is reused as the write position.
        ReDim itmSaveAray(intCnt - 1)
        intCnt = 0

        'バーコードの情報を作成
        For i = 0 To Me.mSaveItems.Length - 1
            If Me.mSaveItems(i).IsSet Then
                ' Set slots are copied in slot order, and that order becomes the DataI sequence in
                ' saveBarcodeData.
                itmSaveAray(intCnt) = New BarcodeItem
                itmSaveAray(intCnt).Copy(Me.mSaveItems(i))
                intCnt = intCnt + 1
            End If
        Next i
        If (bolIrregular) Then
            ' The irregular entry gets Code 255, a zero-run of the irregular width and no name.
            itmSaveAray(intCnt) = New BarcodeItem
            itmSaveAray(intCnt).Code = &HFF
            itmSaveAray(intCnt).Format = "0".PadLeft(intIrregularPlace, "0"c)
            itmSaveAray(intCnt).IsSet = True
        End If

        'バーコードの情報を保存
        If (saveBarcodeData(itmSaveAray)) Then
            '保存が成功したら表示されているバーコード書式の表示を更新
            Call Me.showItems()
        End If

        'クラスを開放する
        For i = 0 To itmSaveAray.Length - 1
            ' Clears and drops the temporary copies whether or not the save succeeded.
            itmSaveAray(i).Clear()
            itmSaveAray(i) = Nothing
        Next i
        itmSaveAray = Nothing
    End Sub

    ''' <summary>
    ''' Empties the clicked slot and returns its item to the list.
    ''' </summary>
    Private Sub BtnItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnItem1.Click, BtnItem2.Click, BtnItem3.Click, BtnItem4.Click, BtnItem5.Click, BtnItem6.Click, BtnItem7.Click
        Dim intIndex As Integer
        Dim strName As String

        'リストの選択を解除
        Me.LstItem.SelectedIndex = -1

        '押されたボタンのコントロール名を取得して最後の数字を配列番号にする
        strName = DirectCast(sender, ControlBasisButton).Name
        intIndex = Integer.MinValue
        ' The slot number is the last character of the button name. For example, BtnItem3 gives
        ' index 2. A failed parse leaves Integer.MinValue, which the range check below rejects.
        If Not AppGlobal.Format.TryParseInteger(strName(strName.Length - 1), intIndex) Then
            intIndex = Integer.MinValue

        Else
            intIndex -= 1
        End If

        '配列番号の範囲内なら
        If 0 <= intIndex And intIndex < Me.mSaveItems.Length Then
            Dim itmItem As BarcodeItem = Nothing

            '削除するデータが登録されていたらリストに戻す物をコピー
            If (Me.mSaveItems(intIndex).IsSet) Then
                ' The clone is taken before IsSet is cleared, because returnList ignores unset
                ' items.
                itmItem = Me.mSaveItems(intIndex).Clone
            End If

            '削除する物データの削除
            Me.mSaveItems(intIndex).IsSet = False
            ' The sender's parent is the slot's panel, so only that panel is redrawn as empty.
            Me.mSaveItems(intIndex).SetPanel(DirectCast(sender, Control).Parent)

            'データが取出せていたらリストに追加
            If Not (itmItem Is Nothing) Then
                Me.LstItem.SelectedIndex = -1
                ' The returned item goes back to the list with its default width, not the width
                ' typed into the slot.
                Call Me.returnList(itmItem)
            End If
        End If
    End Sub

    'データベースに登録されている コード値を使用
    Private Sub ChkIrregular_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkIrregular.CheckedChanged
        Call Me.setIrregularBarcodeControl(Me.ChkIrregular.Checked, Integer.MinValue)
    End Sub

    ''' <summary>
    ''' Places the chosen list item into the slot whose radio button is checked. If no radio is
    ''' checked, nothing moves.
    ''' </summary>
    Private Sub LstItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstItem.SelectedIndexChanged
        Dim itmItem As BarcodeItem

        ' Setting SelectedIndex to -1 inside these handlers raises this event again, and this
        ' guard ends that nested call.
        If Me.LstItem.SelectedIndex < 0 _
                Or Me.LstItem.SelectedIndex >= Me.LstItem.Items.Count Then
            Exit Sub
        End If

        ' Only set items are placed. Items added by returnList and by showItems are set.
        itmItem = DirectCast(Me.LstItem.SelectedItem, BarcodeItem)
        If Not (itmItem.IsSet) Then
            Exit Sub
        End If

        'バーコードに設定されているリストに追加
        For i As Integer = 1 To SAVE_ITEM_MAX
            Dim pnlPanel As Panel = DirectCast(Me.Controls("PnlItem" & i.ToString), Panel)
            Dim rdoRadio As RadioButton = DirectCast(pnlPanel.Controls("RdoItem" & i.ToString), RadioButton)

            ' At most one radio button is checked, because RdoItem_CheckedChanged clears the
            ' others.
            If (rdoRadio.Checked) Then
                Dim itmTempItem As BarcodeItem = Nothing

                '移動するデータがもともとあった場合は情報を保存
                If (Me.mSaveItems(i - 1).IsSet) Then
                    ' Any item already in the slot is cloned first so it can be swapped back to
                    ' the list.
                    itmTempItem = Me.mSaveItems(i - 1).Clone
                End If

                '移動対象データを移動
                Me.mSaveItems(i - 1).Copy(itmItem)
                ' Redraws the panel with the copied item, which also enables its width box and
                ' remove button.
                Me.mSaveItems(i - 1).SetPanel(pnlPanel)

                '戻す対象の情報を取出せていたらリストに保存して、対象のデータをリストから消去
                Me.LstItem.SelectedIndex = -1
                ' The slot now holds a copy, so the list entry itself is removed.
                Me.LstItem.Items.Remove(itmItem)

                'もともとあったデータが取出せていたらリストに戻す情報に入れる
                If (itmTempItem Is Nothing) Then
                    Exit For

                Else
                    Call Me.returnList(itmTempItem)
                End If

                ' Only the first checked slot is handled.
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The radio buttons sit in separate panels and do not group on their own. This handler keeps
    ''' only one checked and swaps in the list selection if there is one.
    ''' </summary>
    Private Sub RdoItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                RdoItem1.CheckedChanged, RdoItem2.CheckedChanged, RdoItem3.CheckedChanged, RdoItem4.CheckedChanged,
                RdoItem5.CheckedChanged, RdoItem6.CheckedChanged, RdoItem7.CheckedChanged
        Dim intIndex As Integer
        Dim pnlPanel As Panel
        Dim rdoRadio As RadioButton = DirectCast(sender, RadioButton)

        ' Unchecking a button also raises this event. Those calls stop here, so unchecking the
        ' other buttons below does not recurse.
        If Not rdoRadio.Checked Then
            Exit Sub
        End If

        intIndex = -1
        pnlPanel = Nothing
        '一つだけチェックがされるように他のチェックを外す
        For i As Integer = 1 To SAVE_ITEM_MAX
            pnlPanel = DirectCast(Me.Controls("PnlItem" & i.ToString), Panel)
            rdoRadio = DirectCast(pnlPanel.Controls("RdoItem" & i.ToString), RadioButton)

            ' Compares each button with the sender, clears every other one and records the
            ' sender's slot index.
            If Not rdoRadio.Equals(sender) Then
                rdoRadio.Checked = False

            Else
                intIndex = i - 1
            End If
        Next i

        'リストに選択があれば交換処理を行う
        If (Me.LstItem.SelectedIndex >= 0) And (intIndex >= 0) Then
            'リストにチェックされていたデータがもともとあったデータのポジションに移動

            '選択されているデータを取得
            Dim itmSelectItem As BarcodeItem = DirectCast(Me.LstItem.SelectedItem, BarcodeItem)
            ' The same swap as in LstItem_SelectedIndexChanged: the old occupant is cloned, the
            ' selected item is copied in, and the old occupant returns to the list.
            Dim itmTempItem As BarcodeItem = Nothing

            '移動するデータがもともとあった場合は情報を保存
            If (Me.mSaveItems(intIndex).IsSet) Then
                itmTempItem = Me.mSaveItems(intIndex).Clone
            End If

            '移動対象データを移動
            Me.mSaveItems(intIndex).Copy(itmSelectItem)
            ' Redraws the slot's panel with the copied item.
            Me.mSaveItems(intIndex).SetPanel(Me.Controls("PnlItem" & (intIndex + 1).ToString))

            '戻す対象の情報を取出せていたらリストに保存して、対象のデータをリストから消去
            Me.LstItem.SelectedIndex = -1
            Me.LstItem.Items.Remove(itmSelectItem)

            'もともとあったデータが取出せていたらリストに戻す情報に入れる
            If Not (itmTempItem Is Nothing) Then
                Call Me.returnList(itmTempItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any width edit recalculates the total shown in LblSum.
    ''' </summary>
    Private Sub TxtItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtItem1.TextChanged, TxtItem2.TextChanged, TxtItem3.TextChanged, TxtItem4.TextChanged, TxtItem5.TextChanged, TxtItem6.TextChanged, TxtItem7.TextChanged
        '合計桁数の再計算
        Call Me.setShowSumPlace()
    End Sub

    'バーコード項目を要素ごとにリストに返す処理
    Private Sub returnList(ByRef itmItem As BarcodeItem)
        '引数に指定されていなかったら
        If (itmItem Is Nothing) Then
            ' Nothing and unset items are ignored, so callers may pass an empty result.
            Exit Sub
        End If
        '項目が使用中でなかったら
        If Not (itmItem.IsSet) Then
            Exit Sub
        End If

        '定位書式を復帰
        For i As Integer = 0 To Me.mDefaultItems.Length - 1
            ' Resets Format to the default width for the item's code, so widths typed into a slot
            ' are discarded. A code with no default keeps its Format.
            If itmItem.Code = Me.mDefaultItems(i).Code Then
                itmItem.Format = Me.mDefaultItems(i).Format
                Exit For
            End If
        Next i

        'リストに項目を追加
        Me.LstItem.Items.Add(itmItem)
    End Sub

    'バーコード設定_データ更新
    Private Function saveBarcodeData(ByRef itmItem() As BarcodeItem) As Boolean
        ' Needs a non-empty array. Otherwise it returns False without touching the database.
        If (itmItem Is Nothing) Then
            'パラメーターにデータが存在しない場合、処理を終了
            Return False
        End If
        If itmItem.Length < 1 Then
            'パラメーターにデータが存在しない場合、処理を終了
            Return False
        End If

        '更新済みテーブルフラグ
        Dim ComSaveSuccess As Boolean() = New Boolean(Me.mDefaultItems.Length - 1) {}
        '更新処理成功フラグ
        Dim bolSuccess As Boolean = True
        ' The DB layer returns arrays of transactions and commands, paired by index. Every
        ' statement runs on each pair in turn.
        Dim objCommand() As Data.Common.DbCommand
        Dim objTransaction() As Data.Common.DbTransaction
        Dim strErr As String
        Dim objException As Exception

        ' One flag per default entry, including Code 255. A flag marks a code written with an
        ' order, and the second pass clears the order of every code still unflagged.
        For i As Integer = 0 To ComSaveSuccess.Length - 1
            ComSaveSuccess(i) = False
        Next i
        objTransaction = Nothing
        objCommand = Nothing

        'データの更新処理開始
        Try
            'データベースオブジェクトをオープンする
            AppGlobal.DB.OpenConnection(False)
            'トランザクションを開始する
            objTransaction = AppGlobal.DB.GetDataTransaction(Data.IsolationLevel.Serializable)
            ' If opening the connection or starting a transaction throws, the Catch sets
            ' bolSuccess to False. The write passes are then skipped and only cleanup runs.
            objCommand = AppGlobal.DB.GetDataCommand
            ' Attaches each command to the transaction at the same index.
            For i As Integer = 0 To objTransaction.Length - 1
                objCommand(i).Transaction = objTransaction(i)
            Next i

        Catch ex As Exception
            objException = ex
            strErr = "更新準備中にエラーが発生しました。"

            Me.ShowErrorBox(AppGlobal.User, strErr, objException)

            bolSuccess = False
        End Try

        'SQL文の作成
        Dim CurrentTime As String = AppGlobal.DB.GetServerNowSql
        ' The timestamp is a server-side SQL expression and the user ID is quoted by
        ' GetSqlStringValue, so both are placed into the SQL text as they are.
        Dim CurrentUser As String = GetSqlStringValue(AppGlobal.User.UserID)

        If (bolSuccess) Then
            ' DataI is the 1-based position among the set entries. For example, three set entries
            ' get 1, 2 and 3 in array order.
            Dim intPlace As Integer = 1

            For i As Integer = 0 To itmItem.Length - 1
                If (itmItem(i).IsSet) Then
                    Dim sqlUpdate As String, sqlInsert As String

                    'バーコード書式を更新
                    sqlUpdate = "UPDATE [バーコード設計マスタ] SET"
                    ' Each write is an update first, then an insert for the same code if the
                    ' update changed no row.
                    sqlUpdate = sqlUpdate & " [DataI]=" & intPlace.ToString
                    sqlUpdate = sqlUpdate & ",[DataS]=" & GetSqlStringValue(itmItem(i).Format)
                    sqlUpdate = sqlUpdate & ",[UpdateTime]=" & CurrentTime
                    sqlUpdate = sqlUpdate & ",[UpdateUser]=" & CurrentUser
                    sqlUpdate = sqlUpdate & " WHERE [CodeI]=" & itmItem(i).Code.ToString & ";"

                    ' The insert uses the fixed ID 'BCD00' and the same code, order and format as
                    ' the update.
                    sqlInsert = "INSERT INTO [バーコード設計マスタ]([ID],[CodeI],[DataI],[DataS],[UpdateTime],[UpdateUser])VALUES("
                    sqlInsert = sqlInsert & "'BCD00'," & itmItem(i).Code.ToString
                    sqlInsert = sqlInsert & "," & intPlace.ToString
                    sqlInsert = sqlInsert & "," & GetSqlStringValue(itmItem(i).Format)
                    sqlInsert = sqlInsert & "," & CurrentTime & "," & CurrentUser & ");"

                    ' The first failed write stops this pass, and the failure leads to a rollback
                    ' further down.
                    bolSuccess = saveBarcodeDataWrite(objTransaction, objCommand, sqlUpdate, sqlInsert)
                    If (bolSuccess = False) Then
                        Exit For
                    End If

                    'データベースに登録されているコード値を使用した場合の処理
                    For j As Integer = 0 To Me.mDefaultItems.Length - 1
                        ' Flags the matching default entry so the second pass leaves its DataI
                        ' alone.
                        If itmItem(i).Code = Me.mDefaultItems(j).Code Then
                            ComSaveSuccess(j) = True
                            Exit For
                        End If
                    Next j

                    intPlace = intPlace + 1

                End If
            Next i
        End If

        'データベースに登録されているコード値を使用した場合の処理
        If (bolSuccess) Then
            ' Every default code not written above gets DataI NULL. This keeps the row and its
            ' format but removes the order, and showItems then treats the item as unused.
            For i As Integer = 0 To Me.mDefaultItems.Length - 1
                If (ComSaveSuccess(i) = False) Then
                    Dim sqlUpdate As String, sqlInsert As String

                    'バーコード書式を更新
                    sqlUpdate = "UPDATE [バーコード設計マスタ] SET"
                    ' Only DataI and the audit columns change. DataS keeps the last saved format.
                    sqlUpdate = sqlUpdate & " [DataI]=NULL"
                    sqlUpdate = sqlUpdate & ",[UpdateTime]=" & CurrentTime
                    sqlUpdate = sqlUpdate & ",[UpdateUser]=" & CurrentUser
                    sqlUpdate = sqlUpdate & " WHERE [CodeI]=" & Me.mDefaultItems(i).Code.ToString & ";"

                    sqlInsert = "INSERT INTO [バーコード設計マスタ]([ID],[CodeI],[DataI],[UpdateTime],[UpdateUser])VALUES("
                    sqlInsert = sqlInsert & "'BCD00'," & Me.mDefaultItems(i).Code.ToString & ",NULL"
                    sqlInsert = sqlInsert & "," & CurrentTime & "," & CurrentUser & ");"

                    bolSuccess = saveBarcodeDataWrite(objTransaction, objCommand, sqlUpdate, sqlInsert)
                    If (bolSuccess = False) Then
                        Exit For
                    End If
                End If
            Next i
        End If

        If (bolSuccess) Then
            Dim strTormedex As String = String.Empty
            Dim intPlace As Integer
            ' Codes 0 to 5 follow ItemKindTORMEDEX. The result joins their digit counts with "+".
            ' For example, 投票区 3, 頁 4, 行 2 and nothing else gives "3+0+4+2+0+0". A code that is
            ' absent, or first found on an unset slot, counts as 0.
            For j As Integer = 0 To 5
                'バーコードの桁数設定を取得
                intPlace = 0
                ' Takes the Format length of the first slot holding code j. The search stops at
                ' the first slot with that code, even if that slot is unset.
                For i As Integer = 0 To Me.mSaveItems.Length - 1
                    If (Me.mSaveItems(i).Code = j) Then
                        If (Me.mSaveItems(i).IsSet = False) Then
                            '項目が無かった場合 桁数:0
                            Exit For

                        Else
                            intPlace = Me.mSaveItems(i).Format.Length
                            Exit For
                        End If
                    End If
                Next i

                ' The first value starts the string and each later one is appended after a "+".
                If (j = 0) Then
                    strTormedex = intPlace.ToString

                Else
                    strTormedex = strTormedex & "+" & intPlace.ToString
                End If
            Next j

            ' Writes the summary to the fixed key c_id 80, c_key 3, c_skey 0, with the same
            ' update-then-insert rule.
            Dim sqlUpdate As String = "UPDATE [TORMEDEX] SET [c_data]=" & GetSqlStringValue(strTormedex) & " WHERE [c_id]='80' AND [c_key]='3' AND [c_skey]='0';"
            Dim sqlInsert As String = "INSERT INTO [TORMEDEX]([c_id],[c_key],[c_skey],[c_data])VALUES('80','3','0'" & "," & GetSqlStringValue(strTormedex) & ");"
            bolSuccess = saveBarcodeDataWrite(objTransaction, objCommand, sqlUpdate, sqlInsert)

        End If

        'トランザクションをコミットする
        Try
            ' All transactions are committed only if every step succeeded. Otherwise all are
            ' rolled back. An error here turns the result into failure.
            If Not (objTransaction Is Nothing) Then
                For i As Integer = 0 To objTransaction.Length - 1
                    If (bolSuccess = True) Then
                        objTransaction(i).Commit()

                    Else
                        objTransaction(i).Rollback()
                    End If
                Next i
            End If

        Catch ex As Exception
            objException = ex
            strErr = "更新処理中にエラーが発生しました。"

            Me.ShowErrorBox(AppGlobal.User, strErr, objException)

            bolSuccess = False
        End Try

        'データベースオブジェクトをクローズする
        If (AppGlobal.DB.IsOpened) Then
            ' The connection is closed after the transactions end, whatever the result.
            AppGlobal.DB.CloseConnection(False)
        End If

        'データベースコマンドオブジェクトを開放する
        If objCommand IsNot Nothing Then
            ' Commands and transactions are disposed in the same index order. Either array may be
            ' Nothing if preparation failed.
            For i As Integer = 0 To objCommand.Length - 1
                objCommand(i).Dispose()
                objCommand(i) = Nothing
            Next i
        End If
        objCommand = Nothing

        'トランザクションオブジェクトを開放する
        If objTransaction IsNot Nothing Then
            For i As Integer = 0 To objTransaction.Length - 1
                objTransaction(i).Dispose()
                objTransaction(i) = Nothing
            Next i
        End If
        objTransaction = Nothing

        'クラスを開放する
        ComSaveSuccess = Nothing

        ' The success message appears only after the commit.
        If bolSuccess Then
            Me.ShowInformationBox(Me, "バーコード設定を更新しました。")
        End If

        Return bolSuccess
    End Function

    ''' <summary>
    ''' Runs the update, and the insert if the update changed no row, on every command in turn. It
    ''' succeeds only when each command reports exactly one row.
    ''' </summary>
    Private Function saveBarcodeDataWrite(ByRef objTransaction() As Data.Common.DbTransaction, ByRef objCommand() As Data.Common.DbCommand, ByRef strUpdate As String, ByRef strInsert As String) As Boolean
        Dim bolSuccess As Boolean = True
        Dim intCommandCnt As Integer

        '該当データを更新、もしくは、該当データを追加する更新処理
        For i As Integer = 0 To objTransaction.Length - 1
            Try
                ' An update that matches several rows also counts as a failure, since the count
                ' must be exactly 1.
                intCommandCnt = AppGlobal.DB.ExecuteCommandSql(objCommand(i), strUpdate)
                If intCommandCnt < 1 Then
                    intCommandCnt = AppGlobal.DB.ExecuteCommandSql(objCommand(i), strInsert)
                End If
                bolSuccess = (intCommandCnt = 1)

                If Not (bolSuccess) Then
                    Dim expNothing As MessageDialogErrorException = Nothing
                    ' Reports a wrong row count with no exception object, then stops at the first
                    ' failing command.
                    Me.ShowErrorBox(AppGlobal.User, "バーコード設定を更新できませんでした。", expNothing, objCommand(i))

                    Exit For
                End If

            Catch ex As MessageDialogErrorException
                ' Exceptions are reported with the command attached and turned into a False
                ' result, so the caller rolls back instead of the exception propagating.
                Me.ShowErrorBox(AppGlobal.User, "バーコード設定の更新中にエラーが発生しました。", ex, objCommand(i))

                bolSuccess = False

            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, objCommand(i))

                bolSuccess = False

            End Try

            If Not (bolSuccess) Then
                Exit For
            End If
        Next i

        '処理終了
        Return bolSuccess

    End Function

    'バーコード項目一覧を表示
    Private Function showItems() As Boolean
        '実行前に画面がEnableかどうかチェック
        Dim bolEnable As Boolean = Me.Enabled
        ' Rebuilds the slots and the pick list from the table. It returns False, and disables the
        ' register button, if the read fails.
        Dim strSql As String
        Dim tblResult As DataTable
        Dim bolSuccess As Boolean
        Dim intCode As Integer, intOrder As Integer
        Dim intIndex As Integer
        Dim strformat As String
        Dim bolIrregular As Boolean, intIrregularPlace As Integer

        '画面表示禁止前処理 ===============================================================================================
        If (bolEnable) Then
            'フォームを操作不可にし、マウスカーソルを待ち状態にする
            Me.Enabled = False
            ' The wait state is entered only if the form was enabled, and is undone at the end
            ' under the same condition.
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        End If

        'データの初期化=================================================================================================
        For i As Integer = 0 To Me.mSaveItems.Length - 1
            ' All slots are cleared first, so a row missing from the table leaves its slot empty.
            Me.mSaveItems(i).Clear()
        Next i
        '例外的なバーコード設定も初期化
        Me.ChkIrregular.Checked = False
        Me.TxtIrregular.Text = String.Empty
        'リスト初期化
        Me.LstItem.Items.Clear()
        '初期定位設定が文字列が含まれいたらリストに返す
        For i As Integer = 0 To Me.mDefaultItems.Length - 1
            ' Only named defaults go into the list, so the Code 255 entry is never offered as a
            ' field.
            If (String.IsNullOrEmpty(Me.mDefaultItems(i).Name) = False) Then
                Me.LstItem.Items.Add(Me.mDefaultItems(i).Clone)
            End If
        Next i
        Me.LstItem.SelectedIndex = -1

        'バーコード書式の一覧を取得=====================================================================================

        bolSuccess = True
        bolIrregular = False
        intIrregularPlace = 0
        ' Rows come sorted by order, then by code, so the slots fill in saved order.
        strSql = "SELECT [CodeI]AS[コード],[DataS]AS[書式],[DataI]AS[設定順] FROM [バーコード設計マスタ] ORDER BY [DataI]ASC,[CodeI]ASC;"
        tblResult = Nothing

        Try
            tblResult = AppGlobal.DB.GetDataTable(strSql)

            intIndex = 0
            For i As Integer = 0 To tblResult.Rows.Count - 1
                ' GetInteger and GetString read the row's code, format and order.
                intCode = GetInteger(tblResult.Rows(i)("コード"))
                strformat = GetString(tblResult.Rows(i)("書式"))
                intOrder = GetInteger(tblResult.Rows(i)("設定順"))
                Dim intCount As Integer = -1
                ' Finds the list entry with the row's code. A code missing from the list, such as
                ' 255 or a duplicate row, leaves intCount at -1.
                For j As Integer = 0 To Me.LstItem.Items.Count - 1
                    If DirectCast(Me.LstItem.Items(j), BarcodeItem).Code = intCode Then
                        intCount = j
                        Exit For
                    End If
                Next j

                ' A row fills the next free slot only if a slot is left, its order is not
                ' Integer.MinValue and its code is still in the list.
                If intIndex < Me.mSaveItems.Length _
                    AndAlso intOrder <> Integer.MinValue And intCount >= 0 Then
                    Me.mSaveItems(intIndex).Code = intCode
                    ' The display name comes from the list entry, and the width comes from the
                    ' stored format.
                    Me.mSaveItems(intIndex).Name = DirectCast(Me.LstItem.Items.Item(intCount), BarcodeItem).Name
                    Me.mSaveItems(intIndex).Format = strformat
                    Me.mSaveItems(intIndex).IsSet = True
                    intIndex = intIndex + 1
                    ' The list entry is removed, so each code fills at most one slot.
                    Me.LstItem.Items.RemoveAt(intCount)
                End If

                ' The Code 255 row switches the irregular format on when it has an order, and sets
                ' the width from its format length. For example, a stored "0000000000" gives 10.
                If (intCode = 255) Then
                    bolIrregular = Not (intOrder = Integer.MinValue)
                    intIrregularPlace = strformat.Length
                End If
            Next i

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
            bolSuccess = False

        Finally
            If Not (tblResult Is Nothing) Then
                tblResult.Dispose()
                tblResult = Nothing
            End If

        End Try

        If Not (bolSuccess) Then
            ' After a failed read, registering is disabled and every slot is cleared.
            Me.BtnSet.Enabled = False
            Me.ChkIrregular.Checked = False
            '初期化
            For i As Integer = 0 To SAVE_ITEM_MAX - 1
                Me.mSaveItems(i).Clear()
            Next i
        End If

        If bolSuccess Then
            'データの反映処理==================================================================================================
            For i As Integer = 0 To Me.mSaveItems.Length - 1
                Dim strPanel As String
                strPanel = "PnlItem" & (i + 1).ToString
                ' Redraws each panel from its slot. This also writes the width boxes, which
                ' refreshes the total through TextChanged.
                Me.mSaveItems(i).SetPanel(DirectCast(Me.Controls(strPanel), Panel))
            Next i

            '桁数を表示
            Call Me.setShowSumPlace()

            '例外的なバーコード設定を表示
            Call Me.setIrregularBarcodeControl(bolIrregular, intIrregularPlace)
        End If

        '画面表示禁止解除処理 =============================================================================================
        If bolEnable Then
            '取り込み開始前にEnableだったらマウスカーソルを元に戻す
            Me.UseWaitCursor = False
            ' Restores the cursor only when the form was enabled before the call.
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If

        Return bolSuccess

    End Function

    '例外的なバーコード設定を反映するメソッド
    Private Sub setIrregularBarcodeControl(ByRef bolUse As Boolean, ByRef intPlace As Integer)
        ' Assigning Checked can raise ChkIrregular_CheckedChanged, which calls this method again
        ' with Integer.MinValue. That nested call finishes first, and the lines below then
        ' overwrite its text, so the caller's intPlace wins.
        Me.ChkIrregular.Checked = bolUse
        Me.PnlIrregular.Visible = bolUse
        ' The text is always cleared first, so the box is empty when the format is off.
        Me.TxtIrregular.Text = String.Empty

        If (bolUse) Then
            ' With no width given, the box takes the current field total from LblSum, if there is
            ' one. For example, fields of 3, 4 and 2 prefill "9".
            If intPlace < 1 Then
                If (Me.LblSum.Text.Length > 0) Then
                    Me.TxtIrregular.Text = Me.LblSum.Text
                End If

            Else
                Me.TxtIrregular.Text = intPlace.ToString
            End If
        End If
    End Sub

    '桁数を求めて表示する
    Private Sub setShowSumPlace()
        ' Totals the width boxes of the set slots into LblSum. The label stays blank if no slot is
        ' set or any width does not parse.
        Dim intPlace As Integer

        '合計をクリア
        Me.LblSum.Text = String.Empty
        'クラスが未生成ならば無視
        If Me.mSaveItems Is Nothing Then
            ' TextChanged can arrive before Form_Load has created the array.
            Exit Sub
        End If
        'クラス未生成(充填不良で，番号がとんでいるパターン等)

        For i As Integer = 0 To Me.mSaveItems.Length - 1
            ' TextChanged can also arrive while Form_Load's loop has created only some of the
            ' slots. The label then stays blank.
            If Me.mSaveItems(i) Is Nothing Then
                Exit Sub
            End If

        Next i
        ' -1 means no set slot has been seen yet. If that is still the case after the loop, the
        ' label stays blank.
        intPlace = -1
        '桁数を取得して連結してSUMわバーコード長さとする
        For i As Integer = 0 To SAVE_ITEM_MAX - 1
            Dim pnlPanel As Panel = DirectCast(Me.Controls("PnlItem" & (i + 1).ToString), Panel)
            Dim txtItem As TextBox = DirectCast(pnlPanel.Controls("TxtItem" & (i + 1).ToString), TextBox)

            If (Me.mSaveItems(i).IsSet) Then
                '使用設定されているものでテキストボックスが数値以外の入力が出来なくなっているため数値チェック不要
                Dim intItemPlace As Integer = Integer.MinValue
                ' An empty or unparsable box becomes Integer.MinValue.
                If Not AppGlobal.Format.TryParseInteger(txtItem.Text.Trim, intItemPlace) Then
                    intItemPlace = Integer.MinValue

                End If

                '入力数値がマイナスならば合計を出さない（登録もしない）
                If intItemPlace < 0 Then
                    ' One bad width blanks the whole total instead of showing a partial sum.
                    intPlace = -1
                    Exit For
                End If
                'もし初めて使用設定されているものを見つけた場合、合計桁数を0にする
                If intPlace < 0 Then
                    ' The first set slot turns the -1 marker into a running total of 0.
                    intPlace = 0
                End If
                'テキストボックスに入力されている桁数を足す
                intPlace = intPlace + intItemPlace
            End If
        Next i

        'SUM取得完了
        If intPlace >= 0 Then
            ' For example, set widths of 3, 4 and 2 show "9".
            Me.LblSum.Text = intPlace.ToString
        End If
    End Sub

End Class
