' Drives the import-settings half of a host-linkage import form. It fills the layout combo boxes
' from the import settings held by mobjホスト連携管理, shows a chosen setting's options and item rows,
' validates input, and saves or deletes a layout before reloading the combos. Each reload raises
' mblnレイアウトコンボ設定中 while SelectedIndex passes through -1, so the temporary selection happens under
' the flag. The second half runs a batch file chosen by the user: it checks the entered paths,
' asks for confirmation, starts the process and, when both an output file and a backup folder are
' given, zips the output into a timestamped subfolder. Failures come back as message strings or
' stエラー情報 values, and Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Imports Microsoft.VisualBasic
Imports System.IO

Partial Public Class ホスト連携_データ取込Basis
    Inherits ホスト連携_Basis

#Region "レイアウト設定"
    ''' <summary>
    ''' Fills both layout combos from the same settings list. The selection combo gets no (新規)
    ''' entry; the setting combo gets one at index 0. Only the setting combo's default index is
    ''' kept, stored as a string in its Tag so 最新レイアウト選択 can reselect it later.
    ''' </summary>
    Private Function レイアウトコンボ設定() As Integer
        Dim intDefault As Integer
        Dim intDefault2 As Integer

        レイアウトコンボ設定Sub(Me.cmbレイアウト選択, False)
        intDefault2 = レイアウトコンボ設定Sub(Me.cmbレイアウト設定, True)
        Me.cmbレイアウト設定.Tag = intDefault2.ToString
    End Function

    ''' <summary>
    ''' Builds a Cコンボアイテム list: an optional (新規) entry with an empty value, then one entry per
    ''' import setting (name shown, layout number as value). It returns the index of the first
    ''' setting whose 取り込みデータ区分 is empty or equals mint新規異動区分 as a digit string, otherwise 0.
    ''' Example: with (新規), setting A with 区分 "2" and setting B with 区分 "", and mint新規異動区分 = 1, B is
    ''' the first match and gives index 2.
    ''' </summary>
    Private Function レイアウトコンボ設定Sub(ByRef cboObj As ControlBasisCombobox, ByVal bln新規あり As Boolean) As Integer

        Dim intLp As Integer
        Dim intDefault As Integer = -1
        Dim objComboItem As New Cコンボアイテム '//コンボアイテムクラス

        ' The wait cursor covers building and binding the list and is restored just before
        ' returning.
        objMain.MoveCursor(Me, System.Windows.Forms.Cursors.WaitCursor, True)
        '新規追加フラグがONなら最初に追加
        If bln新規あり = True Then
            objComboItem.アイテム追加("（新規）", "", False)
        End If

        With mobjホスト連携管理
            Dim intCount As Integer = .取込設定件数
            For intLp = 0 To intCount - 1
                objComboItem.アイテム追加( _
                       .取込設定(intLp).レイアウト名, _
                       .取込設定(intLp).レイアウト番号)

                If intDefault = -1 Then
                    If .取込設定(intLp).取り込みデータ区分 = "" Then
                        ' アイテム数 - 1 is the index of the entry just added, so it already counts the
                        ' leading (新規) entry when there is one.
                        intDefault = objComboItem.アイテム数 - 1
                    ElseIf .取込設定(intLp).取り込みデータ区分 = mint新規異動区分.ToString("d") Then
                        intDefault = objComboItem.アイテム数 - 1
                    End If
                End If
            Next
        End With
        '//デフォルト値が未設定ならば新規選択
        If intDefault = -1 Then
            intDefault = 0
        End If
        ' DataSource is cleared first because a bound ComboBox does not allow its Items collection
        ' to be modified.
        cboObj.DataSource = Nothing
        cboObj.Items.Clear()

        '//コンボに設定
        If objComboItem.アイテム数 >= 1 Then
            objComboItem.コンボ設定(cboObj)
        End If

        objComboItem = Nothing

        objMain.MoveCursor(Me, System.Windows.Forms.Cursors.Default, True)
        Return intDefault
    End Function
    Private Sub 最新レイアウト選択()
        ' Tag holds the index as text, and VB converts it to Integer here. The trial and execute
        ' buttons are enabled only when the item grid has rows.
        Me.cmbレイアウト設定.SelectedIndex = Me.cmbレイアウト設定.Tag
        If Me.dgv取込項目.RowCount = 0 Then
            Me.cmd試食.Enabled = False
            Me.cmd実行.Enabled = False
        Else
            Me.cmd試食.Enabled = True
            Me.cmd実行.Enabled = True

        End If
    End Sub

#Region "取込設定"
    ''' <summary>
    ''' Copies one import setting into the controls; a negative index shows a new, empty structure
    ''' instead. Stored codes are enum values as digit strings and are mapped to combo positions.
    ''' For an existing setting that has a list kind, the 執行日 combo is then moved to the matching
    ''' entry.
    ''' </summary>
    Private Sub 取込設定表示(ByVal intIndex As Integer)
        Dim IsExist名簿区分 As Boolean = False
        Dim st取込設定 As Cホスト連携管理.st取込設定 = New Cホスト連携管理.st取込設定
        If intIndex >= 0 Then
            st取込設定 = mobjホスト連携管理.取込設定(intIndex)
        End If

        Dim intPoint As Integer
        Dim strKaigyouSize As String
        Me.txtデータファイル.Text = st取込設定.取込ファイル
        Me.txt文字数.Text = st取込設定.レコード長

        ' ToString("d") turns the enum into its numeric text, which is the form the settings
        ' store.
        If st取込設定.ファイル形式 = FileKind.ASCII.ToString("d") Then
            Me.cmbファイル形式.SelectedIndex = 1 ' "1:テキスト形式"
        Else
            Me.cmbファイル形式.SelectedIndex = 0 ' "0:固定長データ"
        End If
        ' This is a three-way mapping: Non goes to index 2, Exist to index 1, and any other value,
        ' including an unset one, to index 0.
        If st取込設定.改行コード有無 = EndLineExistKines.Non.ToString("d") Then
            Me.cmb改行有無.SelectedIndex = 2
        ElseIf st取込設定.改行コード有無 = EndLineExistKines.Exist.ToString("d") Then
            Me.cmb改行有無.SelectedIndex = 1 ' "1:あり"
        Else
            Me.cmb改行有無.SelectedIndex = 0 ' "0:なし"
        End If
        If st取込設定.計算方法 = CalculateKinds.Uncode.ToString("d") Then
            Me.cmb文字数バイト数.SelectedIndex = 1 ' "2:バイト数で計算"
        Else
            Me.cmb文字数バイト数.SelectedIndex = 0 ' "1:文字数で計算"
        End If
        ' The combo order differs from the code order: UTF8N is at 0, UTF16LE at 1, SJIS (the
        ' default for any other value) at 2, and UTF16BE at 3.
        Select Case st取込設定.文字コード
            Case CharKinds.UTF8N.ToString("d")
                Me.cmb文字コード.SelectedIndex = 0 ' "2:UTF8N"
            Case CharKinds.UTF16LE.ToString("d")
                Me.cmb文字コード.SelectedIndex = 1 ' "3:UTF16LE"
            Case CharKinds.UTF16BE.ToString("d")
                Me.cmb文字コード.SelectedIndex = 3 ' "4:UTF16BE"
            Case Else
                Me.cmb文字コード.SelectedIndex = 2 ' "1:SJIS"
        End Select
        '取込日付のエラー修正
        Me.chk日付エラー修正.Checked = (st取込設定.日付エラー修正 = "1")
        ' Each check box is on only when its stored flag is exactly "1"; an empty or missing flag
        ' leaves it off.
        Me.chk日付All9読み飛ばし.Checked = (st取込設定.日付All9読み飛ばし = "1")
        Me.chk異動事由なし異動日読み飛ばし.Checked = (st取込設定.異動事由なし異動日読み飛ばし = "1")
        Me.chk住所１分割.Checked = (st取込設定.住所１分割 = "1")
        Me.chk全角変換.Checked = (st取込設定.全角変換 = "1")
        Me.chk強制登録.Checked = (st取込設定.強制登録 = "1")
        Me.txt無効異動事由コード.Text = st取込設定.無効異動事由コード

        ' The stored value packs a start position and a code list as "position,codes", split at
        ' the first comma only. Example: "12,A,B" shows position "12" and codes "A,B". With no
        ' comma, the whole text goes to the position box and the code box is cleared.
        Dim strKoudoSyuItem As String = st取込設定.最新異動無効化異動事由コード
        ' Nothing is turned into "" so that IndexOf has a string to work on.
        If IsNothing(strKoudoSyuItem) = True Then
            strKoudoSyuItem = ""
        End If
        intPoint = strKoudoSyuItem.IndexOf(",")
        If intPoint < 0 Then
            Me.txt最新異動無効化異動事由開始位置.Text = strKoudoSyuItem
            Me.txt最新異動無効化異動事由コード.Text = ""
        Else
            Me.txt最新異動無効化異動事由開始位置.Text = strKoudoSyuItem.Substring(0, intPoint)
            Me.txt最新異動無効化異動事由コード.Text = strKoudoSyuItem.Substring(intPoint + 1)
        End If

        Me.chk市区町村名削除.Checked = (st取込設定.住所市区町村削除 = "1")
        Me.chk自治体削除.Checked = (st取込設定.住所削除 = "1")
        Me.chk半角カナ.Checked = (st取込設定.半角カナ = "1")
        Me.chk異動住所.Checked = (st取込設定.異動住所 = "1")
        Me.chk異動先00国外.Checked = (st取込設定.異動先00国外 = "1")

        If intIndex >= 0 Then
            If st取込設定.名簿区分 IsNot Nothing Then
                ' CInt converts the stored list kind, so it must be numeric text.
                Dim enu名簿区分 As ElectionListKind = CInt(st取込設定.名簿区分)
                IsExist名簿区分 = False
                With Me.cmb執行日
                    .Enabled = False
                    If .SelectedValue <> enu名簿区分 Then

                        Dim tempIndex As Integer = .SelectedIndex
                        ' Scanning backward and stopping at the first hit selects the last
                        ' matching entry in list order. mint名簿区分 changes only on a hit; otherwise
                        ' the earlier selection is put back.
                        For i As Integer = .Items.Count - 1 To 0 Step -1
                            .SelectedIndex = i
                            If .SelectedValue = enu名簿区分 Then
                                mint名簿区分 = enu名簿区分
                                IsExist名簿区分 = True
                                Exit For
                            End If
                        Next
                        If IsExist名簿区分 = False Then
                            .SelectedIndex = tempIndex
                        End If
                    End If
                    .Enabled = True
                End With
            End If
        End If


    End Sub

    ''' <summary>
    ''' Clears the grid, then loads the layout's items for the current mint名簿区分, which 取込設定表示
    ''' updates when it finds the layout's list kind. A failed search returns False with a message.
    ''' A successful search returns True, and the grid is sized to the item count and filled row by
    ''' row through the form's (column, row) indexer.
    ''' </summary>
    Private Function 取込項目設定表示(ByVal strレイアウト番号 As String, ByRef strメッセージ As String) As Boolean
        Dim blnRtn As Boolean = False
        Dim intLp As Integer
        Dim strCode As String
        With Me.dgv取込項目
            Call Me.一覧クリア(Me.dgv取込項目)

            With mobjホスト連携管理
                If .ホスト取込項目検索(strレイアウト番号, Me.mint名簿区分) = False Then
                    strメッセージ = "ホスト取込項目情報の取得でエラーが発生しました。"
                    strメッセージ = メッセージ編集(strメッセージ, .エラー内容)
                Else
                    blnRtn = True
                    ' Finding zero items still counts as success: the caller gets True, an empty
                    ' grid and only this message.
                    If .取込項目件数 = 0 Then
                        strメッセージ = "ホスト取込項目のマスタデータが登録されていません。"
                    Else
                        Call Me.一覧クリア(Me.dgv取込項目, .取込項目件数)
                        Dim BcheckBoxColumn As DataGridViewCheckBoxColumn
                        ' The designer makes column 11 (Null不可) a text column holding "1" or "", so
                        ' the check-box setting applies only if it is ever a check-box column.
                        BcheckBoxColumn = TryCast(Me.dgv取込項目.Columns(11), DataGridViewCheckBoxColumn)
                        If BcheckBoxColumn IsNot Nothing Then BcheckBoxColumn.ThreeState = False
                        For intLp = 0 To .取込項目件数 - 1
                            '取込項目に設定
                            With .取込項目(intLp)
                                Me(global_cfrmホスト連携_データ取込.aryColumns.コード, intLp) = .項目コード
                                Me(global_cfrmホスト連携_データ取込.aryColumns.項目属性, intLp) = .項目属性
                                Me(global_cfrmホスト連携_データ取込.aryColumns.個別属性, intLp) = .個別属性
                                ' Null不可 is written as "1" or "", and 必須 as "○" or "".
                                Me(global_cfrmホスト連携_データ取込.aryColumns.Null不可, intLp) = IIf((.IsNull不可), "1", "").ToString
                                Me(global_cfrmホスト連携_データ取込.aryColumns.必須, intLp) = IIf((.必須区分 = "1"), "○", "").ToString
                                Me(global_cfrmホスト連携_データ取込.aryColumns.項目名, intLp) = .項目名
                                '日付の場合は、コンボを表示する


                                Select Case .項目属性
                                    ' Date rows get a fresh combo cell of date format names in
                                    ' 形式コード, and 型詳細コード shows the stored date format code in its
                                    ' display form.
                                    Case "date", "dateI"

                                        Me.dgv取込項目.Rows(intLp).Cells(global_cfrmホスト連携_データ取込.aryColumns.形式コード) = Me.日付形式コンボデータ
                                        Me.dgv取込項目.Rows(intLp).Cells(global_cfrmホスト連携_データ取込.aryColumns.形式コード).Style.BackColor = Color.White
                                        '全てのセルでテキスト表示
                                        Me(global_cfrmホスト連携_データ取込.aryColumns.型詳細コード, intLp) = mobjホスト連携管理.日付形式CDto表示用(.型詳細コード)

                                    Case "time"
                                        ' Time rows always show the fixed text hh:mm:ss, made
                                        ' read-only so it cannot be edited.
                                        Me(global_cfrmホスト連携_データ取込.aryColumns.型詳細コード, intLp) = "hh:mm:ss"
                                        Me.dgv取込項目(global_cfrmホスト連携_データ取込.aryColumns.型詳細コード, intLp).ReadOnly = True
                                    Case Else
                                        strCode = .型詳細コード

                                        ' Other rows take their code from the attribute's first
                                        ' character and replace the loaded 型詳細コード: ゾーン gives Z, 全角
                                        ' gives F, and anything else gives H. For example, an
                                        ' attribute starting with the 全角 character shows F.
                                        ' Substring(0, 1) needs a non-empty attribute.
                                        If .項目属性.Substring(0, 1) = global_cfrmホスト連携_データ取込.属性文字.ゾーン Then
                                            strCode = "Z"
                                        ElseIf .項目属性.Substring(0, 1) = global_cfrmホスト連携_データ取込.属性文字.全角 Then
                                            strCode = "F"
                                        Else
                                            strCode = "H"
                                        End If

                                        Me(global_cfrmホスト連携_データ取込.aryColumns.型詳細コード, intLp) = strCode
                                        Me.dgv取込項目(global_cfrmホスト連携_データ取込.aryColumns.型詳細コード, intLp).ReadOnly = True
                                End Select

                                Me(global_cfrmホスト連携_データ取込.aryColumns.開始位置, intLp) = .開始位置
                                Me(global_cfrmホスト連携_データ取込.aryColumns.項目長, intLp) = .桁数
                                Me(global_cfrmホスト連携_データ取込.aryColumns.フラグ事項, intLp) = .フラグ事項
                                Me(global_cfrmホスト連携_データ取込.aryColumns.表示順, intLp) = .表示順


                            End With
                        Next
                    End If
                End If
            End With
        End With
        Return blnRtn
    End Function
    ''' <summary>
    ''' Each call builds a new cell, so every date row owns its own combo cell, with items in
    ''' 日付形式データ order. DropDownWidth lets the list be wider than the column.
    ''' </summary>
    Private Function 日付形式コンボデータ() As DataGridViewComboBoxCell
        Dim objCell As New DataGridViewComboBoxCell
        Dim intLp As Integer

        With mobjホスト連携管理
            For intLp = 0 To .日付形式データ件数 - 1
                objCell.Items.Add(.日付形式データ(intLp).日付表示用)
            Next
        End With
        objCell.DropDownWidth = 300
        Return objCell
    End Function
#End Region
#End Region

#Region "データ取込実行処理"

    ''' <summary>
    ''' Deletes the selected layout only after the confirmation dialog returns OK. On success it
    ''' reloads the settings and selects the first entry of the setting combo. A failure in either
    ''' the delete or the reload ends in the error box.
    ''' </summary>
    Private Sub cmd設定削除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd設定削除.Click
        Dim blnResult As Boolean
        Dim strMsg As String = ""
        Dim frm確認ダイアログ As ホスト連携_実行確認  ' パスワード入力ダイアログ・インスタンス

        'ワーク選択チェック
        If Me.mstr選択レイアウト番号 = "" Then
            Call Me.ShowInformationBox(Me, "表示されているレイアウトは未登録の状態です。")
            Exit Sub
        End If

        '//パスワード確認ダイアログ表示
        frm確認ダイアログ = New ホスト連携_実行確認

        strMsg = "表示されているレイアウトを削除します。"

        strMsg = strMsg + vbCrLf
        strMsg = strMsg + vbCrLf + "削除する場合はパスワードを入力して、"
        strMsg = strMsg + vbCrLf + "実行をクリックしてください。"

        With frm確認ダイアログ
            .lblメッセージ.Text = strMsg
            .ShowDialog(Me)
        End With
        ' The result is read before Dispose so the dialog can be released at once.
        Dim dlg結果 As Windows.Forms.DialogResult = frm確認ダイアログ.DialogResult
        frm確認ダイアログ.Dispose()

        If dlg結果 = Windows.Forms.DialogResult.OK Then
            'レイアウト(取込設定)削除

            With mobjホスト連携管理

                blnResult = .取込設定削除(Me.mstr選択レイアウト番号)
                If blnResult = False Then
                    strMsg = "取込設定データの削除でエラーが発生しました。"
                    strMsg = strMsg & vbCrLf & "(" & .エラー内容 & ")"
                Else
                    strMsg = "取込設定データを削除しました。"
                    Call Me.ShowInformationBox(Me, strMsg)

                    Me.mblnレイアウトコンボ設定中 = True

                    ' blnResult now holds the reload result, so a reload failure reaches the error
                    ' box below with the message that 取込設定データ取得 filled in.
                    blnResult = Me.取込設定データ取得(strMsg)

                    ' The index goes to -1 while the flag is raised. Only the later change to 0
                    ' happens with the flag cleared.
                    Me.cmbレイアウト設定.SelectedIndex = -1
                    Me.mblnレイアウトコンボ設定中 = False


                    Me.cmbレイアウト設定.SelectedIndex = 0

                End If
            End With

            If blnResult = False Then
                Call Me.ShowErrorBox(AppGlobal.User, strMsg)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the setting fields (layout-name mode) and then the grid, asks for confirmation
    ''' with wording that depends on save-as and on whether a layout is selected, and then registers
    ''' the layout. After a successful save it reloads the combos and reselects a layout. All
    ''' failures and the final message are shown at AfterWork.
    ''' </summary>
    Private Sub cmd設定更新_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd設定更新.Click
        Dim blnResult As Boolean
        Dim strMsg As String = ""
        Dim strBeforeLayout As String
        Dim strレイアウト番号 As String

        '取込設定のチェック
        blnResult = Me.取込設定入力チェック(strMsg, True)
        If blnResult = False Then
            GoTo AfterWork
        End If

        '取込項目のチェック
        blnResult = Me.一覧入力チェック(strMsg, False)
        If blnResult = False Then
            GoTo AfterWork
        End If

        ' The number stays empty for save-as and for a layout not yet saved; in both cases the
        ' confirmation text speaks of adding.
        strレイアウト番号 = ""

        If Me.chk別名保存.Checked = True Then
            strMsg = "新しいレイアウトとして追加登録します。"
            strMsg = strMsg & vbCrLf & "よろしいですか？"
        Else
            strレイアウト番号 = Me.mstr選択レイアウト番号
            If strレイアウト番号 = "" Then
                strMsg = "表示されているレイアウトを追加登録します。"
            Else
                strMsg = "登録済みのレイアウトを表示されている内容で更新します。"
            End If
            strMsg = strMsg & vbCrLf & "よろしいですか？"
        End If
        ' Declining leaves the method directly and skips AfterWork, so no message is shown.
        If Me.ShowQuestionBox(Me, strMsg, True) = False Then
            strMsg = ""
            Exit Sub
        End If

        blnResult = Me.取込設定登録(strレイアウト番号, strMsg)
        If blnResult = True Then
            ' The name is captured before the reload so that an updated layout can be reselected
            ' by its text.
            strBeforeLayout = Me.cmbレイアウト設定.Text

            Me.mblnレイアウトコンボ設定中 = True
            blnResult = Me.取込設定データ取得(strMsg)

            Me.cmbレイアウト設定.SelectedIndex = -1
            Me.mblnレイアウトコンボ設定中 = False


            If Me.cmbレイアウト設定.Items.Count = 1 Then
                Me.cmbレイアウト設定.SelectedIndex = 0
            ElseIf Me.cmbレイアウト設定.Items.Count >= 2 Then

                ' A newly added layout is reselected through the index kept in the combo's Tag
                ' rather than by name.
                If strレイアウト番号 = "" Then
                    Me.最新レイアウト選択()
                Else
                    Me.cmbレイアウト設定.Text = strBeforeLayout

                End If

            End If
        End If

AfterWork:
        ' Validation, save and reload failures all arrive here with blnResult False. On success,
        ' strMsg holds whatever the save or reload left in it and is shown only when non-empty.
        If blnResult = False Then
            Me.ShowErrorBox(AppGlobal.User, strMsg)
            Return
        End If
        If strMsg <> "" Then
            Me.ShowInformationBox(Me, strMsg)
        End If
    End Sub

    ''' <summary>
    ''' Collects every error as one message line and marks fields with the error colour. It focuses
    ''' the first failing control and returns False only when such a control was found. Update mode
    ''' checks only the layout name. Otherwise the data file must exist, and outside a trial a 執行日
    ''' must be chosen and any 名簿登録日 must parse. The record-length check runs in both modes.
    ''' </summary>
    Private Function 取込設定入力チェック(ByRef strメッセージ As String, Optional ByVal bln設定データ更新 As Boolean = False, Optional ByVal bln試食 As Boolean = False) As Boolean
        Dim blnRtn As Boolean = True
        Dim strData As String = ""
        Dim blnエラー項目 As Boolean = False
        Dim ctlTarget As System.Windows.Forms.Control = Nothing
        Dim dteWrk As Date

        strメッセージ = ""

        '//*************************************************************************
        '// 取込設定入力チェック メイン処理
        '//*************************************************************************
        '//名称エラーチェック
        If bln設定データ更新 = True Then

            Dim cmb As ControlBasisCombobox = Me.cmbレイアウト設定
            cmb.BackColor = Me.正常背景色

            If cmb.Text.Trim.Length = 0 Then
                cmb.BackColor = Me.エラー背景色
                strメッセージ = strメッセージ & "レイアウト名を入力してください。" & vbCrLf
                If ctlTarget Is Nothing Then
                    ctlTarget = Me.cmbレイアウト設定
                End If
            End If
            cmb = Nothing
        Else
            Dim txt As ControlBasisTextbox = Me.txtデータファイル
            txt.BackColor = Me.正常背景色
            If txt.Text.Trim.Length = 0 Then
                txt.BackColor = Me.エラー背景色
                strメッセージ = strメッセージ & "取り込むファイルを入力してください。" & vbCrLf
                If ctlTarget Is Nothing Then
                    ctlTarget = Me.txtデータファイル
                End If
            Else
                If My.Computer.FileSystem.FileExists(txt.Text) = False Then
                    txt.BackColor = Me.エラー背景色
                    strメッセージ = strメッセージ & "入力されたファイルは存在しないため処理できません。" & vbCrLf
                    If ctlTarget Is Nothing Then
                        ctlTarget = Me.txtデータファイル
                    End If
                End If
            End If
            txt = Nothing

            If bln試食 = False Then

                Dim cmb As ControlBasisCombobox = Me.cmb執行日
                cmb.BackColor = Me.正常背景色
                If cmb.SelectedIndex < 0 Then
                    strメッセージ = strメッセージ & "執行日を選択してください。" & vbCrLf
                    If ctlTarget Is Nothing Then
                        ctlTarget = Me.cmb執行日
                    End If
                End If
                cmb = Nothing


                Dim txtDate As ControlBasisTextboxDate = Me.txt名簿登録日
                txtDate.BackColor = Me.正常背景色
                If txtDate.Text.Trim <> "" Then
                    If AppGlobal.Format.TryParseDate(txtDate.Text, dteWrk) = False Then
                        strメッセージ = strメッセージ & "有効な名簿登録日を入力してください。" & vbCrLf
                        If ctlTarget Is Nothing Then
                            ctlTarget = Me.txt名簿登録日
                        End If
                    End If
                End If
                txtDate = Nothing


            End If
        End If

        Dim txtNum As ControlBasisTextboxNumberOnly = Me.txt文字数

        txtNum.BackColor = Me.正常背景色
        ' Record length is required only for the fixed-length format (index 0) and only when
        ' counting by bytes (index 1) or when 改行有無 is at index 1. A fixed-length file counted by
        ' characters with 改行有無 at index 0 passes with the field blank.
        If txtNum.Text.Trim.Length = 0 AndAlso Me.cmbファイル形式.SelectedIndex = 0 Then
            If Me.cmb文字数バイト数.SelectedIndex = 1 Then
                strメッセージ = strメッセージ & "固定長、バイト数で計算の場合は、レコード長欄に１レコードのバイト数を入力してください。" & vbCrLf
                blnエラー項目 = True
            ElseIf Me.cmb改行有無.SelectedIndex = 1 Then
                strメッセージ = strメッセージ & "固定長（改行無）の場合は、レコード長欄に１レコードの文字数を入力してください。" & vbCrLf
                blnエラー項目 = True
            End If
            If blnエラー項目 = True Then
                txtNum.BackColor = Me.エラー背景色
                If ctlTarget Is Nothing Then
                    ctlTarget = Me.txt文字数
                End If
            End If
        End If
        txtNum = Nothing

        ' The return value depends only on ctlTarget, so every check that records an error also
        ' picks a control to focus.
        If Not ctlTarget Is Nothing Then
            ctlTarget.Focus()
            blnRtn = False
        End If
        Return blnRtn
    End Function

    '取込処理の入力チェック
    Private Function データ取込入力チェック(ByRef strメッセージ As String) As Boolean
        Dim blnRtn As Boolean = True
        Dim ctlTarget As System.Windows.Forms.Control = Nothing

        If Not ctlTarget Is Nothing Then
            ctlTarget.Focus()
            blnRtn = False
        End If
        Return blnRtn

    End Function

#End Region

#Region "データ変換ツール実行処理"

    ''' <summary>
    ''' Loads the batch patterns and, on success, fills the pattern-name combo with a (新規) entry and
    ''' no blank entry. The combo's return value is not used.
    ''' </summary>
    Private Function バッチパターン設定データ取得(ByRef strメッセージ As String) As Boolean
        Dim int選択No As Integer
        Dim blnRtn As Boolean = False
        With mobjホスト連携管理
            If .バッチパターン設定データ検索() = False Then
                strメッセージ = "バッチパターン設定情報の取得でエラーが発生しました。"
                strメッセージ = メッセージ編集(strメッセージ, .エラー内容)
            Else
                blnRtn = True
                int選択No = Me.バッチパターン名コンボ設定(Me.cmbバッチパターン名, True, False)
            End If
        End With
        Return blnRtn
    End Function

    ''' <summary>
    ''' Entries are added in this order: an optional blank entry with value "-1", an optional (新規)
    ''' entry with value "", then each pattern's name and number. With both options on, the first
    ''' pattern ends up at index 2.
    ''' </summary>
    Private Function バッチパターン名コンボ設定(ByRef cboObj As ControlBasisCombobox, ByVal bln新規あり As Boolean, ByVal bln空行あり As Boolean) As Integer
        Dim intLp As Integer

        Dim objComboItem As New Cコンボアイテム '//コンボアイテムクラス

        '//空行追加
        If bln空行あり = True Then
            objComboItem.アイテム追加("", "-1")
        End If

        '新規追加フラグがONなら最初に追加
        If bln新規あり = True Then
            objComboItem.アイテム追加("（新規）", "")
        End If

        With mobjホスト連携管理
            Dim intCount = .バッチパターン設定データ件数
            For intLp = 0 To intCount - 1
                objComboItem.アイテム追加(.バッチパターン設定データ(intLp).バッチパターン名, .バッチパターン設定データ(intLp).バッチパターン番号)
            Next
        End With

        With cboObj
            .DataSource = Nothing
            .Items.Clear()

            '//コンボに設定
            objComboItem.コンボ設定(cboObj)
            objComboItem = Nothing
        End With

    End Function

    ''' <summary>
    ''' The open dialog starts in the folder of the current path, with the default filter 4, all
    ''' files. A bare file name has no directory part, so the start folder is left empty.
    ''' </summary>
    Private Sub cmd参照_変換元_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照_変換元.Click
        Dim objファイルダイアログ As New Cファイルダイアログ
        Dim strWFileName As String = ""
        Dim strWDirPath As String = ""
        Dim work As String
        Dim intWPoint As Integer

        work = txtバッチOp変換元.Text.Trim
        '前回のファイルが存在する場合のディレクトリパスを設定
        If work <> "" Then
            strWDirPath = System.IO.Path.GetDirectoryName(work)
        End If

        With objファイルダイアログ
            .ダイアログタイトル = "変換元のファイルを指定してください"
            .フィルター = "ＤＡＴファイル(*.dat)|*.dat|ＣＳＶファイル(*.csv)|*.csv|テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
            .フィルターデフォルトNo = 4
            If .ファイル選択(strWDirPath, strWFileName) = True Then
                txtバッチOp変換元.Text = strWFileName
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same as the source picker, but only an all-files filter is offered.
    ''' </summary>
    Private Sub cmd参照_バッチ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照_バッチ.Click
        Dim objファイルダイアログ As New Cファイルダイアログ
        Dim strWFileName As String = ""
        Dim strWDirPath As String = ""
        Dim work As String
        Dim intWPoint As Integer

        work = txtバッチOpバッチ.Text.Trim
        '前回のファイルが存在する場合のディレクトリパスを設定
        If work <> "" Then
            strWDirPath = System.IO.Path.GetDirectoryName(work)
        End If

        With objファイルダイアログ
            .ダイアログタイトル = "バッチファイルを指定してください"
            .フィルター = "すべてのファイル(*.*)|*.*"
            .フィルターデフォルトNo = 1
            If .ファイル選択(strWDirPath, strWFileName) = True Then
                txtバッチOpバッチ.Text = strWFileName
            End If
        End With
    End Sub

    ''' <summary>
    ''' This is a save dialog. A plain cancel leaves the text as it is, while a cancel that carries
    ''' error information shows that error.
    ''' </summary>
    Private Sub cmd参照_変換先_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照_変換先.Click
        Dim objファイルダイアログ As New Cファイルダイアログ
        Dim strWFileName As String = ""
        Dim strWDirPath As String = ""

        Dim work As String
        Dim intWPoint As Integer

        work = txtバッチOp変換先.Text.Trim
        '前回のファイルが存在する場合のディレクトリパスを設定
        If work <> "" Then
            strWDirPath = System.IO.Path.GetDirectoryName(work)
        End If

        With objファイルダイアログ
            .ダイアログタイトル = "変換先のファイルを指定してください"
            .フィルター = "ＤＡＴファイル(*.dat)|*.dat|ＣＳＶファイル(*.csv)|*.csv|テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
            .フィルターデフォルトNo = 4
            If .ファイル保存(strWDirPath, strWFileName) = True Then
                txtバッチOp変換先.Text = strWFileName
            Else
                If .strエラー情報 <> "" Then
                    Call Me.ShowErrorBox(AppGlobal.User, "ファイル指定時にエラーが発生しました" & vbCrLf & "(" & .strエラー情報 & ")")
                    Exit Sub
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The folder dialog starts at the current text, and the chosen folder comes back through the
    ''' same variable.
    ''' </summary>
    Private Sub cmd参照_バックアップ先_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照_バックアップ先.Click
        Dim objフォルダダイアログ As New Cファイルダイアログ
        Dim strWDirPath As String = ""

        Dim work As String
        Dim intWPoint As Integer

        work = txtバッチOpバックアップ.Text.Trim
        '前回のファイルが存在する場合のディレクトリパスを設定
        If work <> "" Then
            strWDirPath = txtバッチOpバックアップ.Text.Trim
        End If
        With objフォルダダイアログ
            .ダイアログタイトル = "バックアップ先のフォルダを指定してください"
            If .フォルダ選択(strWDirPath) = True Then
                txtバッチOpバックアップ.Text = strWDirPath
            End If
        End With
    End Sub

    Private Sub cmdバッチ実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdバッチ実行.Click

        バッチ実行処理()

    End Sub

    ''' <summary>
    ''' Builds a pattern from the text boxes and gathers every path problem into one message. The
    ''' source may be empty but must exist if given. The batch file is required and must exist. The
    ''' output file's folder and the backup folder must exist when given. On any problem it returns
    ''' an error result; otherwise it confirms, runs the batch with the form disabled, and reports
    ''' the outcome.
    ''' </summary>
    Private Function バッチ実行処理() As バックアップリストア共通.stエラー情報
        Dim st結果 As バックアップリストア共通.stエラー情報 = Nothing

        Dim strMsg As String = ""
        Dim stバッチパターン設定データ As Cホスト連携管理.stバッチパターン設定 = Nothing

        stバッチパターン設定データ.バッチパターン名 = Me.cmbバッチパターン名.Text.Trim
        stバッチパターン設定データ.変換元 = Me.txtバッチOp変換元.Text.Trim
        stバッチパターン設定データ.バッチ = Me.txtバッチOpバッチ.Text.Trim
        stバッチパターン設定データ.変換先 = Me.txtバッチOp変換先.Text.Trim
        stバッチパターン設定データ.バックアップ = Me.txtバッチOpバックアップ.Text.Trim

        If stバッチパターン設定データ.変換元 = "" Then
        Else
            If System.IO.File.Exists(stバッチパターン設定データ.変換元) = False Then
                strMsg = "「変換元」欄のファイルが見つかりません。" + vbCrLf
                strMsg += (stバッチパターン設定データ.変換元 + vbCrLf)
            End If
        End If
        If stバッチパターン設定データ.バッチ = "" Then
            strMsg += "「バッチ」欄に、実行するバッチファイルを入力してください。" + vbCrLf
        Else
            If System.IO.File.Exists(stバッチパターン設定データ.バッチ) = False Then
                strMsg += "「バッチ」欄のファイルが見つかりません。" + vbCrLf
                strMsg += (stバッチパターン設定データ.バッチ + vbCrLf)
            End If
        End If
        If stバッチパターン設定データ.変換先 <> "" Then
            Dim strディレクトリパス As String
            ' A bare file name gives an empty directory, and Directory.Exists("") is false. So an
            ' output path such as out.dat with no folder is rejected.
            strディレクトリパス = System.IO.Path.GetDirectoryName(stバッチパターン設定データ.変換先)
            If System.IO.Directory.Exists(strディレクトリパス) = False Then
                strMsg += "「変換先」欄のフォルダが見つかりません。" + vbCrLf
                strMsg += (stバッチパターン設定データ.変換先 + vbCrLf)
            End If
        End If
        If stバッチパターン設定データ.バックアップ <> "" Then
            If System.IO.Directory.Exists(stバッチパターン設定データ.バックアップ) = False Then
                strMsg += "「バックアップ」欄のフォルダが見つかりません。" + vbCrLf
                strMsg += (stバッチパターン設定データ.バックアップ + vbCrLf)
            End If
        End If
        If strMsg <> "" Then
            st結果.Isエラー = True
            st結果.strメッセージ = strMsg
            Call Me.Information表示(strMsg)
            Return st結果
        End If

        strMsg = "バッチを実行します。"

        ' The notice appears when either path is empty, because バッチ実行 backs up only when both are
        ' filled.
        If stバッチパターン設定データ.変換先 = "" OrElse stバッチパターン設定データ.バックアップ = "" Then
            strMsg = strMsg + vbCrLf + vbCrLf + _
                              "「変換先」と「バックアップ」の両方が入力されていない場合はバックアップは行われません。"

        End If

        strMsg = strMsg + vbCrLf + vbCrLf + _
                          "よろしいですか？"

        ' Declining returns the default result: Isエラー False and no message.
        If Me.Question表示(strMsg, True) = False Then
            Return st結果
        End If

        ' The form stays disabled until バッチ実行 returns, then is enabled again.
        Me.Enabled = False
        Me.Refresh()

        ' In automatic mode the pattern's settings are reported through Information表示 before the
        ' run.
        If Me.mint手動自動区分 = 手動自動区分enum.自動 Then
            strMsg = "バッチ実行開始"
            strMsg = strMsg + vbCrLf + vbTab + "バッチパターン名" + vbTab + stバッチパターン設定データ.バッチパターン名
            strMsg = strMsg + vbCrLf + vbTab + "バッチ" + vbTab + stバッチパターン設定データ.バッチ
            strMsg = strMsg + vbCrLf + vbTab + "変換元" + vbTab + stバッチパターン設定データ.変換元
            strMsg = strMsg + vbCrLf + vbTab + "変換先" + vbTab + stバッチパターン設定データ.変換先
            strMsg = strMsg + vbCrLf + vbTab + "バックアップ" + vbTab + stバッチパターン設定データ.バックアップ
            Me.Information表示(strMsg)
        End If

        st結果 = Me.バッチ実行(stバッチパターン設定データ)

        Me.Enabled = True
        Me.Refresh()

        If st結果.Isエラー = True Then
            Me.Error表示(st結果.strメッセージ, st結果.objException, "")
        Else
            strMsg = "バッチが完了しました。"
            Me.Information表示(strMsg)
        End If

        Return st結果

    End Function

    ''' <summary>
    ''' Starts the batch through プロセス開始 and treats a returned exception as failure. When both the
    ''' output file and the backup folder are set, it requires the output file to exist and zips it
    ''' into a new timestamped subfolder of the backup folder. Every path, success included, passes
    ''' through Exit_Function, which clears the status label.
    ''' </summary>
    Private Function バッチ実行(ByRef objバッチパターン設定 As Cホスト連携管理.stバッチパターン設定) As バックアップリストア共通.stエラー情報
        Dim st結果 As バックアップリストア共通.stエラー情報 = Nothing
        Me.lblバッチ処理状態.Text = "バッチの実行中です"
        Me.lblバッチ処理状態.Refresh()

        st結果.objException = プロセス開始(objバッチパターン設定.バッチ)

        If IsNothing(st結果.objException) = False Then
            st結果.Isエラー = True
            st結果.strメッセージ = "バッチの実行でエラーが発生しました。"
            GoTo Exit_Function
        End If

        ' With either path empty, the output file is neither checked nor backed up.
        If objバッチパターン設定.変換先 = "" OrElse objバッチパターン設定.バックアップ = "" Then
            'バッチがファイルをコピーすることを期待している

        Else
            'ファイル変換が終了したら、バックアップを行う。
            Dim strバックアップディレクトリパス As String
            If System.IO.File.Exists(objバッチパターン設定.変換先) = False Then
                st結果.Isエラー = True
                st結果.strメッセージ = "バッチは完了しましたが、変換先のファイルが見つかりませんでした。"
                GoTo Exit_Function
            End If
            strバックアップディレクトリパス = objバッチパターン設定.バックアップ

            ' A trailing backslash is added so the backup folder can take the subfolder prefix
            ' directly.
            If strバックアップディレクトリパス.EndsWith("\") = False Then
                strバックアップディレクトリパス += "\"
            End If
            Me.lblバッチ処理状態.Text = "変換先ファイルのバックアップ中です"
            Me.lblバッチ処理状態.Refresh()
            Dim strDirectry年月日 As String
            Dim strサブフォルダ As String
            Dim str年月日 As String
            Dim strZip後ファイル名 As String
            ' The same stamp is used both for the subfolder prefix (stamp plus "_") and for the
            ' zip name. For example, an output file out.dat becomes out_<stamp>.ZIP.
            str年月日 = AppGlobal.Format.ToGG(Now, "yyyyMMdd_HHmmss")
            strDirectry年月日 = str年月日 + "_"
            strサブフォルダ = ""

            ' This overwrites st結果. The created subfolder's path comes back in strサブフォルダ and
            ' becomes the zip's folder; if creation fails, no zip is attempted.
            st結果 = Me.バックアップ用サブフォルダ作成(strバックアップディレクトリパス, strDirectry年月日, strサブフォルダ)
            If st結果.Isエラー = False Then
                strZip後ファイル名 = System.IO.Path.GetFileNameWithoutExtension(objバッチパターン設定.変換先)
                strバックアップディレクトリパス = strサブフォルダ + "\" + strZip後ファイル名 + "_" + str年月日 + ".ZIP"
                st結果 = Me.ZIP圧縮(objバッチパターン設定.変換先, strバックアップディレクトリパス)
            End If
            If st結果.Isエラー = True Then
                ' The backup error text is placed before the detail returned by the subfolder or
                ' zip step.
                st結果.strメッセージ = "変換先ファイルのバックアップでエラーが発生しました。" + vbCrLf + st結果.strメッセージ
                GoTo Exit_Function

            End If

        End If

Exit_Function:
        Me.lblバッチ処理状態.Text = ""
        Me.lblバッチ処理状態.Refresh()

        Return st結果

    End Function

#End Region

End Class
