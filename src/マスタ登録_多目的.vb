' Runs the multipurpose master registration menu. On load it collects the edit-menu buttons of two
' panels, the TORMEDEX panel and the general panel, into mMenuButtonRef and disables the form. On
' first show it names and enables each button from the 目次マスタ or 管理マスタ table, attaches click
' handlers, and then re-enables the form. A click opens a modal edit dialog chosen by the button's
' SqlMasterID; if that dialog edits the table the buttons are read from and returns OK, that
' panel's buttons are reloaded. CSV export writes a notice header, then one section per button
' group and per list of other view names, and the form cannot close while the export runs. Option
' Compare Text makes string = and Select Case comparisons in this file ignore case.
Option Compare Text

Imports Mirenia.CommonFileIO
Imports Mirenia.CommonFunctions


Partial Public Class マスタ登録_多目的
    Inherits マスタ登録_Basis

    ''' <summary>
    ''' Master ID of the general-panel button that opens the 管理マスタ editor; BtnMenuG_Click reloads
    ''' the general panel's buttons after that dialog returns OK.
    ''' </summary>
    Private Const CID_MST_OPR_ADMMST As String = "SET00"  '管理マスタ
    ''' <summary>
    ''' Master ID of the TORMEDEX-panel button that opens the 目次 editor; BtnMenuS_Click reloads the
    ''' TORMEDEX panel's buttons after that dialog returns OK.
    ''' </summary>
    Private Const CID_MST_ITM_ADMMST As String = "00"     '管理マスタ

    'CSV出力：ファイル基本情報
    Private Const CSV_DEFAULT_FILE As String = "多目的出力.csv"
    ''' <summary>
    ''' Milliseconds the export pauses with the final-step label showing before the file is closed.
    ''' </summary>
    Private Const CSV_SLEEP_COMPLETE As Integer = 1200
    'CSV出力：テキストファイルのエンコード
    Private CSV_TEXT_ENCODEING As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
    'CSV出力：その他（ビュー）
    Private CSV_OTHER_TORMEDEX() As String = {"施設マスタ"}
    ''' <summary>
    ''' These names are written in the "other views" sections, and their counts (1 and 6) are added
    ''' to the progress bar maximum.
    ''' </summary>
    Private CSV_OTHER_GENERAL() As String = {"執行日IDマスタ", "不可能選挙マスタ", "バーコード設計マスタ", "ラベルレイアウトマスタ", "F表記期日前マスタ", "F表記当日マスタ"}

    'ボタン
    Private mMenuButtonRef() As ArrayList
    ''' <summary>
    ''' Holds the full path of the last chosen CSV file, so the next save dialog opens with the same
    ''' folder and file name.
    ''' </summary>
    Private mCsvOutputPath As String

#Region " フォームロード時にデフォルト設定を行う "
    ''' <summary>
    ''' フォームロード時にデフォルト設定を行う
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Call Me.InitializeErrorBox(Me, AppGlobal.System)

        ' Slot 0 holds the TORMEDEX panel's buttons and slot 1 the general panel's; every other
        ' method addresses the two groups by these indexes.
        ReDim Me.mMenuButtonRef(0 To 1)
        For xx As Integer = 0 To Me.mMenuButtonRef.Length - 1

            Dim pnl As Panel
            If xx = 0 Then
                pnl = Me.PnlTormedex
            Else
                pnl = Me.PnlGeneral
            End If


            'メニューボタン
            Me.mMenuButtonRef(xx) = New ArrayList
            ' Only direct children of the panel are collected, so a button placed inside a nested
            ' container is not part of any group.
            For Each ctrl As Control In pnl.Controls
                If TypeOf ctrl Is ControlButtonMasterEditMenu Then
                    Me.mMenuButtonRef(xx).Add(CType(ctrl, ControlButtonMasterEditMenu))
                End If
            Next
            ' ArrayList.Sort compares the buttons through their own IComparable implementation,
            ' and that order then sets the tab order below.
            Call Me.mMenuButtonRef(xx).Sort()
            For intIdx As Integer = 0 To Me.mMenuButtonRef(xx).Count - 1
                CType(Me.mMenuButtonRef(xx)(intIdx), Button).TabIndex = intIdx
            Next

        Next xx


        'CSV出力
        Me.mCsvOutputPath = System.Windows.Forms.Application.StartupPath
        If Not String.IsNullOrEmpty("") Then
            Me.mCsvOutputPath = IO.Path.Combine(Me.mCsvOutputPath, "")
        End If
        ' The default export path is the application's startup folder joined with 多目的出力.csv.
        Me.mCsvOutputPath = IO.Path.Combine(Me.mCsvOutputPath, CSV_DEFAULT_FILE)
        Me.LblStateCsv.Visible = False
        Me.PrgCsv.Value = 0
        ' This is only a placeholder maximum; createCsvFile sets the real section total before it
        ' writes anything.
        Me.PrgCsv.Maximum = Int32.MaxValue
        Me.BtnOutputCsv.Enabled = (Not AppGlobal.User.IsLevelReader(False))


        '各モジュールの処理待ちカーソルを表示
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub

#End Region
#Region " フォームが表示された際に再チェック "
    ''' <summary>
    ''' フォームが表示された際に再チェック
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Both groups (indexes 0 through 1) are loaded here, after the form is visible. Because
        ' Load left the form disabled, setMenuButtonState keeps it disabled, and the lines below
        ' re-enable it.
        Call Me.setMenuButtonState(0, 1)
        ' Handlers are attached only once the names and enabled states are set.
        Call Me.addEventToMenuButton(True)

        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

    End Sub

#End Region
#Region " 閉じるボタン "
    ''' <summary>
    ''' 閉じるボタン
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click

        Me.Close()

    End Sub

#End Region
#Region " フォームを閉じる際に再チェック "
    ''' <summary>
    ''' フォームを閉じる際に再チェック
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing is refused while BtnClose is disabled or hidden, so the title-bar close cannot
        ' interrupt a CSV export, which disables BtnClose.
        If Not (Me.BtnClose.Enabled And Me.BtnClose.Visible) Then
            e.Cancel = True
        End If

    End Sub

#End Region
#Region " フォームを閉じる際の後処理 "
    ''' <summary>
    ''' フォームを閉じる際の後処理
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' This must run before the lists are cleared below, because it walks them to find the
        ' buttons whose handlers it removes.
        Call Me.addEventToMenuButton(False)
        If Me.mMenuButtonRef IsNot Nothing Then
            For ic As Integer = 0 To Me.mMenuButtonRef.Length - 1
                If Me.mMenuButtonRef(ic) IsNot Nothing Then
                    Call Me.mMenuButtonRef(ic).Clear()
                    Me.mMenuButtonRef(ic) = Nothing
                End If
            Next ic
            Me.mMenuButtonRef = Nothing
        End If

    End Sub

#End Region
#Region " メニューボタンに下位画面を表示するイベントを追加 "
    ''' <summary>
    ''' メニューボタンに下位画面を表示するイベントを追加
    ''' </summary>
    Private Sub addEventToMenuButton(ByRef isAddEvent As Boolean)

        '地方公共団体 SENCOM分
        For intIdx As Integer = 0 To Me.mMenuButtonRef(0).Count - 1
            ' Group 0 buttons are routed to BtnMenuS_Click. AddHandler does not check for
            ' duplicates, so calling this with True twice would open each dialog twice per click.
            Dim btn As ControlButtonMasterEditMenu = DirectCast(Me.mMenuButtonRef(0)(intIdx), ControlButtonMasterEditMenu)
            If isAddEvent Then
                AddHandler btn.Click, AddressOf BtnMenuS_Click
            Else
                RemoveHandler btn.Click, AddressOf BtnMenuS_Click
            End If
        Next intIdx

        '地方公共団体 汎用マスタ
        For intIdx As Integer = 0 To Me.mMenuButtonRef(1).Count - 1
            ' Group 1 buttons are routed to BtnMenuG_Click, which has a different set of dialogs.
            Dim btn As ControlButtonMasterEditMenu = DirectCast(Me.mMenuButtonRef(1)(intIdx), ControlButtonMasterEditMenu)
            If isAddEvent Then
                AddHandler btn.Click, AddressOf BtnMenuG_Click
            Else
                RemoveHandler btn.Click, AddressOf BtnMenuG_Click
            End If
        Next intIdx

    End Sub

#End Region
#Region " メニューボタンのクリック時に下位画面を表示 "
    ''' <summary>
    ''' メニューボタンのクリック時に下位画面を表示
    ''' </summary>
    ''' <param name="sender">呼び元コントロール情報</param>
    ''' <param name="e">イベント引数情報</param>
    Private Sub BtnMenuS_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ctrlRef As ControlButtonMasterEditMenu = DirectCast(sender, ControlButtonMasterEditMenu)

        '選択されたメニューボタンを解析し呼び元の上位フォームを選択させる
        Dim objView As マスタ登録_多目的_Basis = Nothing

        'フォームの表示結果とフラグ降順のソート順によって更新が必要かチェックする
        Dim dlgResult As DialogResult
        ' Because of Option Compare Text, the Case labels match regardless of case. An ID with no
        ' Case leaves objView as Nothing, and the click does nothing.
        Select Case ctrlRef.SqlMasterID
            Case CID_MST_ITM_ADMMST
                ' Only the 目次 dialog is given this form in its constructor.
                objView = New マスタ登録_多目的_S_00目次(Me)
            Case "03"
                objView = New マスタ登録_多目的_S_03投票方法()
            Case "04"
                objView = New マスタ登録_多目的_S_04投票事由()
            Case "07"
                objView = New マスタ登録_多目的_S_07施設分類()
            Case "09"
                objView = New マスタ登録_多目的_S_09請求区分()
            Case "12"
                objView = New マスタ登録_多目的_S_12投票状態()
            Case "13"
                objView = New マスタ登録_多目的_S_13入場券返送()
            Case "14"
                objView = New マスタ登録_多目的_S_14修正理由()
            Case "15"
                objView = New マスタ登録_多目的_S_15選挙人属性()
            Case "16"
                objView = New マスタ登録_多目的_S_16施設区分()
            Case "21"
                objView = New マスタ登録_多目的_S_21選挙区分()
            Case "25"
                objView = New マスタ登録_多目的_S_25名簿区分()
            Case "31"
                objView = New マスタ登録_多目的_S_31不在受理結果()
            Case "37"
                objView = New マスタ登録_多目的_S_37代理投票事由()
            Case "38"
                objView = New マスタ登録_多目的_S_38和暦()
            Case "A1"
                objView = New マスタ登録_多目的_S_A1続柄()
            Case "A5"
                objView = New マスタ登録_多目的_S_A5町丁目()
            Case "AB"
                objView = New マスタ登録_多目的_S_AB自治会()
            Case "R1"
                objView = New マスタ登録_多目的_S_R1国籍区分()
            Case "R2"
                objView = New マスタ登録_多目的_S_R2選挙種別()
            Case "R3"
                objView = New マスタ登録_多目的_S_R3拒否理由()
            Case "R4"
                objView = New マスタ登録_多目的_S_R4不在請求者区分()
            Case "R5"
                objView = New マスタ登録_多目的_S_R5不在交付方法()
            Case "R6"
                objView = New マスタ登録_多目的_S_R6不在受理方法()
            Case "R7"
                objView = New マスタ登録_多目的_S_R7受付区分()
            Case "R8"
                objView = New マスタ登録_多目的_S_R8返票事由()
            Case "R9"
                objView = New マスタ登録_多目的_S_R9入場券再発行()

        End Select

        If objView IsNot Nothing Then
            ' The dialog receives the button's code, label, table name and sort field, so one
            ' dialog class is driven entirely by the button that opened it.
            objView.ItemCodeText = ctrlRef.ItemCodeText
            objView.ItemName = ctrlRef.ItemName
            objView.SqlMasterID = ctrlRef.SqlMasterID
            objView.SqlMasterName = ctrlRef.SqlMasterName
            objView.SqlOrderField = ctrlRef.SqlOrderField
            '
            dlgResult = objView.ShowDialog(Me)
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            If Not objView.IsDisposed Then objView.Dispose()
            objView = Nothing
            '
            If ctrlRef.SqlMasterID.Equals(CID_MST_ITM_ADMMST) And dlgResult = Windows.Forms.DialogResult.OK Then
                Call Me.setMenuButtonState(0, 0)
            End If
        End If


    End Sub

    ''' <summary>
    ''' メニューボタンのクリック時に下位画面を表示
    ''' </summary>
    ''' <param name="sender">呼び元コントロール情報</param>
    ''' <param name="e">イベント引数情報</param>
    Private Sub BtnMenuG_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ctrlRef As ControlButtonMasterEditMenu = DirectCast(sender, ControlButtonMasterEditMenu)

        '選択されたメニューボタンを解析し呼び元の上位フォームを選択させる
        Dim objView As マスタ登録_多目的_Basis = Nothing

        'フォームの表示結果とフラグ降順のソート順によって更新が必要かチェックする
        Dim dlgResult As DialogResult
        ' This dispatch is the same as BtnMenuS_Click, but over the general panel's five-character
        ' master IDs.
        Select Case ctrlRef.SqlMasterID
            Case CID_MST_OPR_ADMMST
                ' Only the 管理マスタ dialog receives this form as a constructor argument.
                objView = New マスタ登録_多目的_G_SET00管理マスタ(Me)
            Case "AGE10"
                objView = New マスタ登録_多目的_G_AGE10年代()
            Case "CHR00"
                objView = New マスタ登録_多目的_G_CHR00異動事由住基()
            Case "CHR01"
                objView = New マスタ登録_多目的_G_CHR01異動事由一般()
            Case "CHR11"
                objView = New マスタ登録_多目的_G_CHR11異動事由農業()
            Case "CHR21"
                objView = New マスタ登録_多目的_G_CHR21異動事由海区()
            Case "CHR31"
                objView = New マスタ登録_多目的_G_CHR31異動事由財産()
            Case "CHR41"
                objView = New マスタ登録_多目的_G_CHR41異動事由土地()
            Case "CHR91"
                objView = New マスタ登録_多目的_G_CHR91異動事由国民()
            Case "CHS00"
                objView = New マスタ登録_多目的_G_CHS00異動事由短縮()
            Case "CHT00"
                objView = New マスタ登録_多目的_G_CHT00異動事由抄本()
            Case "LBM00"
                objView = New マスタ登録_多目的_G_LBM00ラベル項目()
            Case "PLY00"
                objView = New マスタ登録_多目的_G_PLY00帳票レイアウト()
            Case "SCH12"
                objView = New マスタ登録_多目的_G_SCH12ホスト変換投票状態()
            Case "SCH25"
                objView = New マスタ登録_多目的_G_SCH25ホスト変換名簿区分()
            Case "SCHR7"
                objView = New マスタ登録_多目的_G_SCHR7ホスト変換受付区分()
            Case "TIM10"
                objView = New マスタ登録_多目的_G_TIM10速報集計時刻()
            Case "TJO00"
                objView = New マスタ登録_多目的_G_TJO00投票状態抄本表記()

            Case "PBT01"
                objView = New マスタ登録_多目的_G_PBT01期日前帳票リスト関連()
            Case "PBT02"
                objView = New マスタ登録_多目的_G_PBT02期日前帳票統計関連()
            Case "PBT03"
                objView = New マスタ登録_多目的_G_PBT03期日前帳票提出関連()
            Case "PBT04"
                objView = New マスタ登録_多目的_G_PBT04期日前帳票その他()
            Case "PBT05"
                objView = New マスタ登録_多目的_G_PBT05期日前帳票カスタマイズ()
            Case "PBT11"
                objView = New マスタ登録_多目的_G_PBT11当日帳票状況関連()
            Case "PBT12"
                objView = New マスタ登録_多目的_G_PBT12当日帳票投票数関連()
            Case "TIM20"
                objView = New マスタ登録_多目的_G_TIM20速報集計時刻当日()
            Case "PVH11"
                objView = New マスタ登録_多目的_G_PVH11期日前代理補助者()
            Case "PVH21"
                objView = New マスタ登録_多目的_G_PVH21当日不在者代理補助者()
            Case "PVH22"
                objView = New マスタ登録_多目的_G_PVH22当日代理補助者()
            Case "SCH04"
                objView = New マスタ登録_多目的_G_SCH04ホスト変換投票事由()
            Case "SCH15"
                objView = New マスタ登録_多目的_G_SCH15ホスト変換選挙人属性()

        End Select

        If objView IsNot Nothing Then
            objView.ItemCodeText = ctrlRef.ItemCodeText
            objView.ItemName = ctrlRef.ItemName
            objView.SqlMasterID = ctrlRef.SqlMasterID
            objView.SqlMasterName = ctrlRef.SqlMasterName
            objView.SqlOrderField = ctrlRef.SqlOrderField
            '
            dlgResult = objView.ShowDialog(Me)
            If Not objView.IsDisposed Then objView.Dispose()
            objView = Nothing
            '
            If ctrlRef.SqlMasterID.Equals(CID_MST_OPR_ADMMST) And dlgResult = Windows.Forms.DialogResult.OK Then
                ' After the 管理マスタ dialog returns OK, group 1 is reloaded, because its labels and
                ' DataI enablement come from 管理マスタ.
                Call Me.setMenuButtonState(1, 1)
            End If
        End If

    End Sub

#End Region
#Region " 呼び元フォームのメニューボタンの活性と不活性を設定 "
    ''' <summary>
    ''' 呼び元フォームのメニューボタンの活性と不活性を設定
    ''' </summary>
    ''' <returns>メニューボタン情報取得結果</returns>
    Private Function setMenuButtonState(ByRef intStart As Int32, ByRef intEnd As Int32) As Boolean

        '戻り値：メニューボタン情報取得結果
        Dim bolCheckMenu As Boolean = True

        '有効：一時保持
        Dim bolEnabled As Boolean = Me.Enabled
        ' The form is disabled during the query and re-enabled at the end only if it was enabled
        ' on entry. When this is called from Form_Shown, the form was disabled on entry, so it
        ' stays disabled here.
        If Me.Enabled Then Me.Enabled = False

        'システム管理者か確認
        Dim bolIsAdmin As Boolean = AppGlobal.User.IsAdministrator()

        'メニューボタン（一括で不使用の設定を行う）
        For ixC As Integer = intStart To intEnd
            For ixB As Integer = 0 To Me.mMenuButtonRef(ixC).Count - 1
                Dim btn As ControlButtonMasterEditMenu = CType(Me.mMenuButtonRef(ixC)(ixB), ControlButtonMasterEditMenu)
                ' This baseline applies to every button in range before any query runs, so a
                ' database failure leaves buttons enabled for administrators or per
                ' DefaultEnabled.
                btn.Enabled = (bolIsAdmin Or btn.DefaultEnabled)
            Next ixB
        Next ixC

        'メニューボタン（項目分を走査）
        Dim tblMaster As DataTable = Nothing
        Dim strDbsql As String = Nothing
        ' If an error occurs, strDbsql holds whichever was assigned last, the SELECT text or a
        ' row-filter expression, and that value is passed to the error box.
        Try

            Dim strWhereCode As String
            Dim strOrderName As String
            For ixC As Integer = intStart To intEnd

                ' Group 0 matches buttons on c_key and takes the label from c_data; group 1
                ' matches on CodeS and takes the label from DataS.
                If ixC = 0 Then

                    '目次マスタ
                    strDbsql = "SELECT * FROM 目次マスタ ORDER BY [c_id],[c_key],[c_skey];"
                    strWhereCode = "c_key"
                    strOrderName = "c_data"

                Else

                    '管理マスタ
                    strDbsql = "SELECT * FROM 管理マスタ ORDER BY [ID],[CodeI],[CodeS];"
                    strWhereCode = "CodeS"
                    strOrderName = "DataS"

                End If
                ' The whole table is read once per group and then filtered in memory for each
                ' button, instead of querying once per button.
                tblMaster = AppGlobal.DB.GetDataTable(strDbsql)

                'ひとつの項目に複数のコードを配置（複数の呼び元ボタン（アクセスするテーブル項目部分の頭文字が同じ場合））
                For ixB As Integer = 0 To Me.mMenuButtonRef(ixC).Count - 1
                    Dim btn As ControlButtonMasterEditMenu = CType(Me.mMenuButtonRef(ixC)(ixB), ControlButtonMasterEditMenu)

                    '名前設定
                    Dim strMenuName As String = Nothing

                    '有効／無効設定
                    Dim bolEnable As Boolean = (bolIsAdmin Or btn.DefaultEnabled)

                    ' A button with no master ID keeps its baseline enabled state and its current
                    ' label.
                    If Not String.IsNullOrEmpty(btn.SqlMasterID) Then
                        'データベース：登録フィールドの取得
                        strDbsql = "[" & strWhereCode & "]='" & btn.SqlMasterID.Replace("'", "''") & "'"
                        ' When several rows match, only the first is used.
                        Dim tblField() As DataRow = tblMaster.Select(strDbsql)

                        'SQL文指定済み
                        If tblField.Length > 0 Then

                            'メニュー項目名を設定
                            strMenuName = Me.GetString(tblField(0)(strOrderName)).Trim

                            'システム管理者以外
                            If Not bolIsAdmin Then
                                ' For non-administrators, a group 0 button is enabled only when
                                ' c_swk trims to "*". A group 1 button is enabled when DataI is 0
                                ' or more, so a DataI of -1 disables it. Administrators always
                                ' keep bolEnable True.
                                If ixC = 0 Then
                                    '目次マスタ
                                    bolEnable = Me.GetString(tblField(0)("c_swk")).Trim.Equals("*")
                                Else
                                    '管理マスタ
                                    bolEnable = (Me.GetInteger(tblField(0)("DataI")) >= 0)
                                End If
                            End If
                        End If
                    End If

                    '名前設定済み
                    If Not String.IsNullOrEmpty(strMenuName) Then
                        ' The label is replaced only when a row was found and its name is not
                        ' blank.
                        btn.ItemName = strMenuName
                    End If

                    '有効／無効を設定
                    btn.Enabled = bolEnable

                Next ixB
                ' Each group's table is disposed before the next group loads its own.
                tblMaster.Dispose()
                tblMaster = Nothing

            Next ixC

        Catch ex As Exception

            '管理マスタデータ取得中 エラー
            Call Me.ShowErrorBox(AppGlobal.User, "管理マスタデータの取得中にエラーが発生しました。", ex, strDbsql)

            '戻り値：エラー
            bolCheckMenu = False

        Finally

            ' This covers an exception thrown partway through a group, when that group's table has
            ' not yet been disposed inside the loop.
            If tblMaster IsNot Nothing Then
                tblMaster.Dispose()
                tblMaster = Nothing
            End If

        End Try

        '有効：復元
        If bolEnabled Then Me.Enabled = True

        '戻り値（メニューボタン情報取得結果）
        Return bolCheckMenu

    End Function

#End Region

#Region " ＣＳＶファイルの出力 "
    ''' <summary>
    ''' ＣＳＶファイルの出力
    ''' </summary>
    Private Sub BtnOutputCsv_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles BtnOutputCsv.Click

        ' Normally this is a file path, so its parent folder becomes the dialog's start folder; it
        ' is used directly only if it names an existing folder.
        Dim strDefaultDir As String = mCsvOutputPath
        If Not IO.Directory.Exists(mCsvOutputPath) Then
            strDefaultDir = IO.Path.GetDirectoryName(mCsvOutputPath)
        End If
        Dim strDefaultFile As String = IO.Path.GetFileName(mCsvOutputPath)

        '保存場所指定
        Dim strSaveFilePath As String = Nothing
        Try
            ' An empty or Nothing result, including from an exception, skips the export.
            strSaveFilePath = getSaveCsvFilePath(strDefaultDir, strDefaultFile)
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "ファイル指定時にエラーが発生しました。", ex)
        End Try

        '保存場所指定済み
        If Not String.IsNullOrEmpty(strSaveFilePath) Then

            'CSV出力
            Me.mCsvOutputPath = strSaveFilePath
            ' The chosen path is stored before writing, so it becomes the default next time even
            ' if the export fails.
            Call Me.createCsvFile(Me.mCsvOutputPath)

        End If


    End Sub

    ''' <summary>
    ''' CSVファイル作成処理
    ''' </summary>
    Private Function createCsvFile(ByRef strFilePath As String) As Boolean

        ' If there is no path, the user is told and nothing is changed or written.
        If String.IsNullOrEmpty(strFilePath) Then
            Call Me.ShowInformationBox(Me, "出力先が選択されていません。")
            Return False
        End If

        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor

        '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝画面＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        Me.PnlTormedex.Enabled = False
        Me.PnlGeneral.Enabled = False
        Me.BtnOutputCsv.Enabled = False
        Me.BtnClose.Enabled = False
        Me.PrgCsv.Value = 0
        ' The maximum is one step per button in both groups plus one per other view name; with the
        ' shown lists this is the button count plus 7.
        Me.PrgCsv.Maximum = Me.mMenuButtonRef(0).Count + Me.mMenuButtonRef(1).Count
        Me.PrgCsv.Maximum += Me.CSV_OTHER_TORMEDEX.Length + Me.CSV_OTHER_GENERAL.Length
        ' PadRight(8) pads to 8 characters with full-width dots; "事前準備 " is 5 characters, so 3
        ' dots are appended.
        Me.LblStateCsv.Text = "事前準備 ".PadRight(8, "．"c)
        Me.LblStateCsv.Visible = True
        ' The export runs on the UI thread, so DoEvents lets the label and progress bar repaint
        ' before the work starts.
        Application.DoEvents()

        '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝ＣＳＶ＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        Dim bolDone As Boolean = True
        Dim wFile As System.IO.StreamWriter = Nothing
        ' The StreamWriter is opened with append set to False, so an existing file at the path is
        ' overwritten.
        Try

            '書込み用
            wFile = New IO.StreamWriter(strFilePath, False, Me.CSV_TEXT_ENCODEING)
            ' The header tells text-editor users to replace commas with tabs before pasting the
            ' data into SQL Server.
            wFile.WriteLine("◆＝＝＝＝＝＝＝＝＝＝＝＝＝【注意】＝＝＝＝＝＝＝＝＝＝＝＝＝◆")
            wFile.WriteLine("◆　CSVファイルをExcelではなくメモ帳かテキストエディターから　◆")
            wFile.WriteLine("◆　 　開いた場合は区切りの『コンマ』を【Tab】に置換してから　◆")
            wFile.WriteLine("◆　　　　　　　　　　SQL Serverに貼り付けが可能となります。　◆")
            wFile.WriteLine("◆＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝◆")
            wFile.WriteLine(String.Empty)

        Catch ex As Exception

            Call Me.ShowErrorBox(AppGlobal.User, "CSVファイルの出力準備中にエラーが発生しました。", ex)
            bolDone = False

        End Try

        '出力
        If bolDone Then
            ' Each section runs only if every earlier one succeeded, so the first failure skips
            ' the rest but the file is still closed below.
            bolDone = Me.createCsvFile_Output(wFile, "TORMEDEX", True, Me.mMenuButtonRef(0))
        End If
        If bolDone Then
            bolDone = Me.createCsvFile_Output(wFile, "汎用マスタ", False, Me.mMenuButtonRef(1))
        End If

        '出力（その他／同時）
        If bolDone Then
            Dim strTitle As String = "その他のビュー"
            ' Nothing for the buttons means this section lists only the given view names. True
            ' marks it as TORMEDEX.
            bolDone = Me.createCsvFile_Output(wFile, strTitle & "：TORMEDEX", True, Nothing, Me.CSV_OTHER_TORMEDEX)
        End If
        If bolDone Then
            Dim strTitle As String = "その他のビュー"
            ' This is the general-panel counterpart: view names only, with the TORMEDEX flag
            ' False.
            bolDone = Me.createCsvFile_Output(wFile, strTitle & "：汎用マスタ", False, Nothing, Me.CSV_OTHER_GENERAL)
        End If

        If bolDone Then
            Me.LblStateCsv.Text = "最終作業 ".PadRight(8, "．"c)
            ' The sleep blocks the UI thread for 1.2 seconds while the final-step label is shown.
            System.Threading.Thread.Sleep(CSV_SLEEP_COMPLETE)
            Application.DoEvents()
        End If

        ' The writer is closed on both success and failure, and closing flushes what has been
        ' written.
        If wFile IsNot Nothing Then
            Call wFile.Close()
            wFile = Nothing
        End If

        '画面復元
        If bolDone Then
            Call Me.ShowInformationBox(Me, "正常に終了しました。")
            Me.LblStateCsv.Text = "CSV出力 済み"
            ' On success the bar is filled regardless of how far the sections advanced it; on
            ' failure it is reset to 0.
            Me.PrgCsv.Value = Me.PrgCsv.Maximum
        Else
            Me.LblStateCsv.Text = "CSV出力 エラー"
            Me.PrgCsv.Value = 0
        End If
        ' Re-enabling BtnClose lets the form be closed again.
        Me.PnlTormedex.Enabled = True
        Me.PnlGeneral.Enabled = True
        Me.BtnOutputCsv.Enabled = True
        Me.BtnClose.Enabled = True
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default

        '終了処理
        Return bolDone

    End Function

    ''' <summary>
    ''' CSVファイル作成処理／項目別
    ''' </summary>
    Private Function createCsvFile_Output(ByRef ioWriter As System.IO.StreamWriter,
                                          ByRef strItemTitle As String, ByRef isTormedex As Boolean,
                                          ByRef objMenuButtons As ArrayList) As Boolean

        ' The arrays are sized to the button count; an empty list gives the bounds 0 To -1, which
        ' produces empty arrays.
        Dim tmpCode(0 To objMenuButtons.Count - 1) As String
        Dim tmpName(0 To objMenuButtons.Count - 1) As String
        For ix As Integer = 0 To objMenuButtons.Count - 1
            Dim btn As ControlButtonMasterEditMenu = CType(objMenuButtons(ix), ControlButtonMasterEditMenu)
            tmpCode(ix) = btn.ItemCodeText
            tmpName(ix) = btn.SqlMasterName
        Next
        ' The parallel arrays of item codes and table names go to the array-taking overload, the
        ' same one the "other views" sections call directly.
        Return Me.createCsvFile_Output(ioWriter, strItemTitle, isTormedex, tmpCode, tmpName)

    End Function

#End Region

End Class
