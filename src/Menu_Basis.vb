Option Compare Text

#Region " Option "

Option Strict On
Option Explicit On

#End Region

#Region " Imports "

#End Region

Partial Public Class Menu_Basis
    Inherits Mirenia.FormBasis

#Region " 定数 "

    '/// 画面のサイズ
    Private Const CLIANT_WIDTH As Integer = 900
    Private Const CLIANT_HEIGHT As Integer = 600

    '/// メニューパネルの開始座標
    Private Const PANEL_MENU_TOP_X As Integer = 15
    ''' <summary>
    ''' initializeControls places PnlMenu at these coordinates, and the Top of each mid and sub
    ''' panel is measured from PnlMenu.Top.
    ''' </summary>
    Private Const PANEL_MENU_TOP_Y As Integer = 60

    '/// コントロールパネルの開始座標
    Private Const PANEL_CONTROL_X As Integer = 630
    Private Const PANEL_CONTROL_Y As Integer = 545

    '/// メニューパネルの間隔
    Private Const PANEL_ADJUST_Y As Integer = 237
    ''' <summary>
    ''' PANEL_ADJUST_Y is added below the highest-numbered top-level button to give the bottom limit
    ''' that panels are pulled up to. PANEL_MENU_1 and PANEL_MENU_2 are the Left positions given to
    ''' each PnlMenuN and each PnlMenuNM panel.
    ''' </summary>
    Private Const PANEL_MENU_1 As Integer = 271
    Private Const PANEL_MENU_2 As Integer = 545

    '/// 画像ファイル用のフォルダ名等
    Private Const IMAGE_DIRECTORY As String = "Image"
    Private Const IMAGE_DIRECTORY_SUB As String = "Menu"
    ''' <summary>
    ''' File names are built from these parts under StartupPath\Image\Menu. For example, Back3.png
    ''' is the fourth background, and a control named BtnMenu6 uses BtnMenu6.png, BtnMenu6S.png and
    ''' BtnMenu6E.png for its normal, selected and disabled images.
    ''' </summary>
    Private Const IMAGE_FILE_EXT As String = ".png"
    Private Const IMAGE_FILE_BACKGROUND As String = "Back"
    Private Const IMAGE_FILE_FOOTER_SELECTED As String = "S"
    Private Const IMAGE_FILE_FOOTER_DISENABLED As String = "E"

#End Region

#Region " 変数 "

    '/// 解除コマンドの有無
    Private mIsUnlock As Boolean = False

    '/// パイロット区分が適正かどうか
    Private mIsConstituencyProper As Boolean = False

    '/// 終了フラグ
    Private mFlagEnd As Boolean = True

    '/// メニュー画面 展開フラグ
    Private mFlagMenuOpen As Boolean = False

    '/// 大機能タブ選択中インデックス
    Private mTopLevelIndex As Integer = 0

    '/// 背景用イメージ
    Private mBackgroundImages() As Image = Nothing
    ''' <summary>
    ''' Holds the constructor's index of the item to preselect in OnLoad; Integer.MinValue, like any
    ''' negative value, skips preselection.
    ''' </summary>
    Private mDefaultIndex As Integer = Integer.MinValue

#End Region

#Region " プロパティ "

    '/// 解除コマンドの有無
    Protected ReadOnly Property IsUnlock() As Boolean
        Get
            ' False until initializeData runs in OnLoad, then True when an UNLOCK argument was on
            ' the command line; it is exposed here for derived forms.
            Return Me.mIsUnlock
        End Get
    End Property

    '/// パイロット区分が適正かどうか
    Protected ReadOnly Property IsConstituencyProper() As Boolean
        Get
            ' Set by initializeData, and False when the database is not created or the check
            ' raised a MessageDialogErrorException; it decides whether most top-level buttons
            ' start enabled.
            Return Me.mIsConstituencyProper
        End Get
    End Property

#End Region

#Region " コンストラクタ・デストラクタ "

    ''' <summary>
    ''' Keeps the given index for OnLoad; the argument is passed ByRef but only read.
    ''' </summary>
    Public Sub New(ByRef intIndex As Integer)

        Me.InitializeComponent()

        Me.mDefaultIndex = intIndex

    End Sub

#End Region

#Region " 画面遷移 "

    '/// <summary>
    '/// 指定されたパラメータに、合致するメニュー画面を返します。
    '/// </summary>
    Protected Overridable Function GetAcceptForm(ByRef intIndex As Integer) As Mirenia.FormBasisContents

        ' BtnMenu_Click consults this hook before its own table, with the index already scaled to
        ' three digits (top-level 8 becomes 800). A derived form that returns a screen here takes
        ' precedence over the built-in mapping, and Nothing lets the built-in table decide.
        Dim objReturn As Mirenia.FormBasisContents = Nothing

        Select Case intIndex
            Case 800 : objReturn = New Mirenia.署名簿_検索登録()
        End Select

        Return objReturn

    End Function

#End Region

#Region " 選挙人登録状況によるメニュー選択可否変更 "

    '/// <summary>
    '/// メニューボタンの有効状態を変更します。
    '/// </summary>
    Protected Overridable Sub SetMenuButtonEnabledDetails()
        'Nop
    End Sub

#End Region

#Region " フォームイベント "

    '/// <summary>
    '/// 画面終了時の処理
    '/// </summary>
    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)

        'エラーボックスを閉じる
        Me.DisposeErrorBox()

        ' The form's background is released before the images are disposed, so the form no longer
        ' refers to a disposed image; entries are Nothing where a file failed to load.
        Me.BackgroundImage = Nothing
        If Not Me.mBackgroundImages Is Nothing Then
            For Each objImage As Image In Me.mBackgroundImages
                If Not objImage Is Nothing Then
                    objImage.Dispose()
                End If
            Next
        End If

        MyBase.OnFormClosed(e)

        ' mFlagEnd starts True and is set False only near the end of OnLoad, so a close through
        ' BtnEnd, or one before loading finished, skips the teardown below.
        If Me.mFlagEnd Then
            Return
        End If
        Me.Enabled = False
        ' Detaches the handlers attached in OnLoad; in VB, RemoveHandler for a handler that was
        ' never attached does nothing, so controls that were disabled at load raise no error here.
        Me.setMenuButtonEvent(False)

        ' After BtnLogoff, mFlagMenuOpen is False and LoginRef is shown again; after BtnMenu_Click
        ' opened a screen it is True, and the Background window takes over instead.
        If Not Me.mFlagMenuOpen Then
            LoginRef.Show()
        End If

    End Sub

    '/// <summary>
    '/// キーオペレーション
    '/// </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        MyBase.OnKeyDown(e)

        ' Esc steps back one menu level. Any other key goes to the F-key, digit and letter
        ' handlers in turn, and each returns False only when the key is outside its own range.
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.closeCurrentPanel()
        Else
            Dim bolReturn As Boolean = False
            bolReturn = Me.selectButtonByKey1(e.KeyCode)
            If Not bolReturn Then
                bolReturn = Me.selectButtonByKey2(e.KeyCode)
            End If
            If Not bolReturn Then
                bolReturn = Me.selectButtonByKey3(e.KeyCode)
            End If
            If bolReturn Then
                Return
            End If
        End If

    End Sub

    '/// <summary>
    '/// 画面読込時の処理
    '/// </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)

        '/// エラーボックス
        'エラーボックスの初期化
        Me.InitializeErrorBox(Me, AppGlobal.System)

        '/// 初期化
        Me.initializeData()
        ' initializeData must run first because setMemuButtonEnabled, reached through
        ' initializeControls, reads mIsConstituencyProper. initializeControls must also run before
        ' the background lookup below, because it creates mBackgroundImages.
        Me.initializeControls()

        ' From here on, a close is treated as logoff or navigation rather than program end, unless
        ' BtnEnd sets the flag back.
        Me.mFlagEnd = False

        '背景画像設定
        Me.mTopLevelIndex = 0
        ' Starts with Back0.png, which is Nothing when that file could not be loaded.
        Me.BackgroundImage = Me.mBackgroundImages(Me.mTopLevelIndex)

        'イベントハンドラを設定しておく
        Me.setMenuButtonEvent(True)
        '呼び出し元にインデックスが渡されていればそれをアクティブにしておく
        If Me.mDefaultIndex >= 0 Then

            ' The top-level digit is the leading digit of the index: 613 gives 61 and then 6, 62
            ' gives 6, and a single digit such as 5 gives 0.
            Dim firstNumber As Integer = (Me.mDefaultIndex \ 10)
            If firstNumber >= 10 Then
                firstNumber \= 10
            End If
            ' Handlers were attached just above, so setting Checked here raises
            ' BtnMenu_CheckedChanged, which shows the matching panel and menu bar.
            For i As Integer = 0 To Me.PnlMenu.Controls.Count - 1
                If Me.PnlMenu.Controls(i).GetType Is GetType(Mirenia.ControlToggleMenu) Then
                    With CType(Me.PnlMenu.Controls(i), Mirenia.ControlToggleMenu)
                        If .Index = firstNumber Then
                            .Checked = True
                            .Select()
                            Exit For
                        End If
                    End With
                End If
            Next i

            ' The mid-level index is the first two digits: 613 gives 61, and 62 stays 62. It is
            ' looked up in PnlMenu plus the top-level digit, where a toggle is checked to open its
            ' sub-panel and a plain button is only focused.
            Dim secondNumber As Integer = Me.mDefaultIndex
            If secondNumber >= 100 Then
                secondNumber \= 10
            End If
            Dim objPanel1 As Control = Me.Controls("PnlMenu" & firstNumber.ToString)
            If Not objPanel1 Is Nothing Then
                For i As Integer = 0 To objPanel1.Controls.Count - 1
                    Dim typeTarget As System.Type = objPanel1.Controls(i).GetType
                    If typeTarget Is GetType(Mirenia.ControlToggleMenu) Then
                        With CType(objPanel1.Controls(i), Mirenia.ControlToggleMenu)
                            If .Index = secondNumber Then
                                .Checked = True
                                .Select()
                                Exit For
                            End If
                        End With
                    ElseIf typeTarget Is GetType(Mirenia.ControlButtonMenu) Then
                        With CType(objPanel1.Controls(i), Mirenia.ControlButtonMenu)
                            If .Index = secondNumber Then
                                .Select()
                                Exit For
                            End If
                        End With
                    End If
                Next
            End If

            ' A three-digit index also focuses its own button inside the sub-panel, for example
            ' button 613 inside PnlMenu61.
            If Me.mDefaultIndex >= 100 Then
                Dim objPanel2 As Control = Me.Controls("PnlMenu" & secondNumber.ToString)
                If Not objPanel2 Is Nothing Then
                    For i As Integer = 0 To objPanel2.Controls.Count - 1
                        With CType(objPanel2.Controls(i), Mirenia.ControlButtonMenu)
                            If .Index = Me.mDefaultIndex Then
                                .Select()
                                Exit For
                            End If
                        End With
                    Next
                End If
            End If
        End If

    End Sub

    '/// <summary>
    '/// フォームが最初に表示された際の処理
    '/// </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)

        MyBase.OnShown(e)

        'フォーカスを自身(メニュー)に設定
        Me.Select()

        ' A start with BACKUP_MDB / BACKUP_ZIP (Login.New) opens that screen as its button would, so only for a user
        ' whose menu enables it; the screen takes its form index and mode out of AutoExecInfo itself.
        If AppGlobal.AutoExecInfo.Count > 0 Then
            ' Find with True searches every nested panel, so the button may sit in a sub-panel.
            ' BtnMenu_Click casts its sender to ControlButtonMenu, so the match has to be of that
            ' type.
            Dim btn() As Control = Me.Controls.Find("BtnMenu" & AppGlobal.AutoExecInfo(0), True)
            If btn.Length > 0 AndAlso btn(0).Enabled Then
                Me.BtnMenu_Click(btn(0), EventArgs.Empty)
            Else
                AppGlobal.AutoExecInfo.Clear()
            End If
        End If

    End Sub

#End Region

#Region " イベント "

#Region " PnlControlに対するイベント "

    '/// <summary>
    '/// [終了]ボタン　クリック
    '/// </summary>
    Private Sub BtnEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnEnd.Click

        ' The program ends only on confirmation: mFlagEnd True makes OnFormClosed skip the return
        ' to login, and LoginRef is closed as well.
        If Not Me.ShowQuestionBox(Me, My.Resources.Resources.Title & "を終了しますか？", True) Then
            Return
        End If

        Me.mFlagMenuOpen = False
        Me.mFlagEnd = True
        Me.Close()
        LoginRef.Close()

    End Sub

    '/// <summary>
    '/// [ログオフ]ボタン　クリック
    '/// </summary>
    Private Sub BtnLogoff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLogoff.Click

        ' Leaves both flags False, so OnFormClosed detaches the handlers and shows LoginRef again.
        Me.mFlagMenuOpen = False
        Me.mFlagEnd = False
        Me.Close()

    End Sub

#End Region

#Region " PnlMenu0～9に対するイベント "

    '/// <summary>
    '/// 大機能ボタン チェック状態変更
    '/// </summary>
    Private Sub BtnMenu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Handles both top-level toggles in PnlMenu and mid-level toggles inside PnlMenuN panels,
        ' showing or hiding the panel named after the toggle's index.
        Dim objRadioButton As Mirenia.ControlToggleMenu = CType(sender, Mirenia.ControlToggleMenu)
        Dim intIndex As Integer = objRadioButton.Index

        ' A three-digit index has no panel of its own, so it is ignored.
        If intIndex < 0 Or intIndex >= 100 Then
            Return
        End If

        Dim objPanel As Panel = Nothing
        Dim strPanelName As String = "PnlMenu" & intIndex.ToString
        Try
            objPanel = CType(Me.Controls.Item(strPanelName), Panel)
        Catch ex As Exception
            objPanel = Nothing
        End Try

        ' When PnlMenu plus the index is absent, a name with 0 appended is tried: toggle 6 falls
        ' back to PnlMenu60 and toggle 61 to PnlMenu610. The Try blocks turn a found control that
        ' is not a Panel into Nothing.
        If objPanel Is Nothing Then
            strPanelName &= "0"

            Try
                objPanel = CType(Me.Controls.Item(strPanelName), Panel)
            Catch ex As Exception
                objPanel = Nothing
            End Try
        End If

        If Not objPanel Is Nothing Then
            Dim objMenuBar As Panel
            ' Top-level toggles use PnlMenuBar and mid-level toggles use PnlMenuBarSub, so one bar
            ' of each kind can be visible at once.
            If intIndex < 10 Then
                objMenuBar = Me.PnlMenuBar
            Else
                objMenuBar = Me.PnlMenuBarSub
            End If
            If objRadioButton.Checked Then
                ' The bar starts at the left of the toggle's container, sits level with the toggle
                ' and stretches to the right edge of the opened panel in that panel's color.
                ' Sending it to the back keeps the buttons above it, so the checked row appears
                ' joined to its panel.
                objMenuBar.Left = objRadioButton.Parent.Left
                objMenuBar.Top = objRadioButton.Parent.Top + objRadioButton.Top
                objMenuBar.Width = objPanel.Left - objRadioButton.Parent.Left + objPanel.Width
                objMenuBar.Height = objRadioButton.Height
                objMenuBar.BackColor = objPanel.BackColor

                objMenuBar.SendToBack()
            End If
            ' Unchecking hides both bar and panel. Hiding a mid panel raises
            ' PnlMenu_VisibleChanged, which unchecks that panel's toggles and so closes deeper
            ' panels too.
            objMenuBar.Visible = objRadioButton.Checked
            objPanel.Visible = objRadioButton.Checked
        End If

        ' Only indexes 0 to 8 have backgrounds, so mid-level toggles do not change it, and
        ' unchecking leaves the last background in place.
        If objRadioButton.Checked And intIndex < Me.mBackgroundImages.Length Then
            Me.mTopLevelIndex = intIndex
            Me.BackgroundImage = Me.mBackgroundImages(Me.mTopLevelIndex)
        End If

    End Sub

    '/// <summary>
    '/// 機能ボタン　クリック
    '/// </summary>
    Private Sub BtnMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim objMenu As FormBasisContents = Nothing
        ' Scaling gives every screen a three-digit key: top-level 5 becomes 500, mid-level 62
        ' becomes 620, and sub-level 613 stays 613.
        Dim intIndex As Integer = CType(sender, Mirenia.ControlButtonMenu).Index

        Select Case intIndex

            Case Is < 10 : intIndex *= 100 '大機能
            Case Is < 100 : intIndex *= 10 '中機能

        End Select

        'ソース可読性を維持するため、画面遷移部を別に集約
        objMenu = Me.GetAcceptForm(intIndex)

        ' The built-in table is used only when GetAcceptForm returned Nothing.
        If objMenu Is Nothing Then
            Select Case intIndex

                '----------------------
                ' 帳票メニュー
                '----------------------
                Case 500 : objMenu = New Mirenia.帳票メニュー()

                '----------------------
                ' 情報修正
                '----------------------
                Case 600 : objMenu = New Mirenia.情報修正_投票情報修正()
                Case 601 : objMenu = New Mirenia.情報修正_個人情報修正()
                Case 602 : objMenu = New Mirenia.情報修正_二重登録一括()
                Case 603 : objMenu = New Mirenia.情報修正_４ヶ月抹消一括()

                '----------------------
                ' マスタ登録
                '----------------------
                Case 610 : objMenu = New Mirenia.マスタ登録_選挙()
                Case 611 : objMenu = New Mirenia.マスタ登録_管轄区()
                Case 612 : objMenu = New Mirenia.マスタ登録_多目的()
                ' 613 opens its list modally with a temporary owner form and disposes both
                ' afterwards; objMenu stays Nothing, so this menu stays open.
                Case 613 : Dim frmImportEntity As New Mirenia.マスタ登録_施設()
                    Dim objFrmDetail As New 施設一覧(frmImportEntity.HomeButton, frmImportEntity.HomeCodeTextbox)

                    objFrmDetail.ShowDialog(frmImportEntity)
                    objFrmDetail.Dispose()
                    frmImportEntity.Dispose()

                    '----------------------
                    ' ホスト連携
                    '----------------------
                Case 620 : objMenu = New Mirenia.ホスト連携_名簿データ取込()
                Case 621 : objMenu = New Mirenia.ホスト連携_異動データ取込()
                Case 622 : objMenu = New Mirenia.ホスト連携_ホスト転送()

                '----------------------
                ' 上流連携
                '----------------------
                Case 623 : objMenu = New Mirenia.上流連携_当日用分割処理()
                Case 624 : objMenu = New Mirenia.上流連携_当日用合算処理()

                '----------------------
                ' サーバー管理
                '----------------------
                Case 630 : objMenu = New Mirenia.サーバー管理_バックアップ()
                Case 631 : objMenu = New Mirenia.サーバー管理_リストア()
                Case 632 : objMenu = New Mirenia.サーバー管理_初期化()
                Case 633 : objMenu = New Mirenia.サーバー管理_メンテナンスデータ処理()
                    '----------------------
                    ' 環境設定
                    '----------------------
                Case 700 : objMenu = New Mirenia.バーコード設定()
                Case 701 : objMenu = New Mirenia.ラベル設定()
                Case 702 : objMenu = New Mirenia.メッセージ設定()
                Case 703 : objMenu = New Mirenia.受付画面制御設定()
                Case 704 : objMenu = New Mirenia.アカウント設定_ログインユーザー表示()
                Case 705 : objMenu = New Mirenia.システム動作区分()
                Case 706 : objMenu = New Mirenia.詳細設定()
                Case 707 : objMenu = New Mirenia.端末情報登録()

            End Select

        End If

        '画面が生成されたら表示
        Me.mFlagMenuOpen = Not (objMenu Is Nothing)
        ' mFlagMenuOpen True makes OnFormClosed skip LoginRef. The new screen is shown inside a
        ' Background window created with the same scaled index before this form closes.
        If Me.mFlagMenuOpen Then
            Dim objBackground As New Background(objMenu, intIndex)
            objBackground.Show()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Attached to plain buttons in PnlMenu and in mid panels. Focusing one unchecks the toggles
    ''' beside it, which closes any panel a sibling toggle had opened; indexes of 100 or more return
    ''' at once.
    ''' </summary>
    Private Sub BtnMenu_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim objButton As ControlButtonMenu = CType(sender, ControlButtonMenu)
        If objButton.Index >= 100 Then
            Return
        End If
        For index As Integer = 0 To objButton.Parent.Controls.Count - 1
            If objButton.Parent.Controls(index).GetType Is GetType(ControlToggleMenu) Then
                CType(objButton.Parent.Controls(index), RadioButton).Checked = False
            End If
        Next
    End Sub

#End Region

#End Region

#Region " privateメソッド "

    '/// <summary>
    '/// [Esc]押下時にカレントパネルを閉じる
    '/// </summary>
    Private Sub closeCurrentPanel()

        ' Takes the first visible panel, in Controls order, whose name begins with PnlMenu, other
        ' than PnlMenu itself.
        Dim objMenu As Panel = Nothing
        For i As Integer = 0 To (Me.Controls.Count - 1)
            If Me.Controls(i).Visible Then
                If Me.Controls(i).GetType Is GetType(Panel) Then
                    If Not (Me.Controls(i).Equals(Me.PnlMenu)) And (Me.Controls(i).Name.Substring(0, 7).Equals("PnlMenu")) Then
                        objMenu = CType(Me.Controls(i), Panel)
                        Exit For
                    End If
                End If
            End If
        Next i

        If Not (objMenu Is Nothing) Then
            Dim strParentPanelName As String = Nothing
            ' The owning toggle is found by trimming the panel name. For PnlMenu61, PnlMenu6
            ' exists, so BtnMenu61 in PnlMenu6 is used; for PnlMenu6, PnlMenu exists, so BtnMenu6
            ' is used. For PnlMenu610 with no PnlMenu61, trimming two characters reaches PnlMenu6
            ' and gives BtnMenu61.
            Dim checkParent As Panel = CType(Me.Controls(objMenu.Name.Substring(0, objMenu.Name.Length - 1)), Panel)
            If Not checkParent Is Nothing Then
                strParentPanelName = objMenu.Name
            Else
                checkParent = CType(Me.Controls(objMenu.Name.Substring(0, objMenu.Name.Length - 2)), Panel)
                If Not checkParent Is Nothing Then
                    strParentPanelName = objMenu.Name.Substring(0, objMenu.Name.Length - 1)
                End If
            End If

            If Not strParentPanelName Is Nothing Then
                ' Substring(3) drops the Pnl prefix, so the toggle name becomes Btn plus the rest
                ' of the panel name.
                Dim targetButton As ControlToggleMenu = CType(checkParent.Controls("Btn" & strParentPanelName.Substring(3, strParentPanelName.Length - 3)), ControlToggleMenu)
                If Not targetButton Is Nothing Then
                    ' Unchecking raises BtnMenu_CheckedChanged, which hides the panel, and
                    ' selecting the toggle moves focus one level up.
                    targetButton.Checked = False
                    targetButton.Select()
                End If
            End If
        End If

    End Sub

    '/// <summary>
    '/// フォームのコントロールの初期化
    '/// </summary>
    Private Sub initializeControls()

        '/// ボタン押下可否の設定
        Me.setMemuButtonEnabled()

        '/// クライアント領域の変更
        Me.SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)

        '/// ボタンの背景用イメージ
        Dim strImageRoot As String = Global.System.IO.Path.Combine(Application.StartupPath, Global.System.IO.Path.Combine(Menu_Basis.IMAGE_DIRECTORY, Menu_Basis.IMAGE_DIRECTORY_SUB))
        Dim strFileName As String

        Const BACKGROUND_NUMBER As Integer = 9

        ' Nine slots, Back0 to Back8. This length also bounds the menu loops here and in
        ' setMenuButtonEvent, which cover BtnMenu1 to BtnMenu8.
        ReDim Me.mBackgroundImages(BACKGROUND_NUMBER - 1)

        ' A missing or unreadable file leaves Nothing instead of stopping the load. Image.FromFile
        ' keeps each file open until the image is disposed, which OnFormClosed does.
        For intIndex As Integer = 0 To Me.mBackgroundImages.Length - 1
            Try
                strFileName = Menu_Basis.IMAGE_FILE_BACKGROUND & intIndex.ToString & Menu_Basis.IMAGE_FILE_EXT
                Me.mBackgroundImages(intIndex) = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strFileName))
            Catch ex As Exception
                Me.mBackgroundImages(intIndex) = Nothing
            End Try
        Next intIndex

        '[ログオフ]・[終了]ボタンの選択イメージ
        Me.BtnLogoff.BackFocusImage = Me.BtnLogoff.BackgroundImage
        Me.BtnEnd.BackFocusImage = Me.BtnEnd.BackgroundImage

        '/// ボタンのイメージを設定
        Me.setMemuButtonImage(CType(Me.PnlMenu, Control), strImageRoot)

        '/// パネルの位置を調整
        Me.PnlControl.Left = Menu_Basis.PANEL_CONTROL_X
        Me.PnlControl.Top = 545

        Me.PnlMenu.Left = Menu_Basis.PANEL_MENU_TOP_X
        Me.PnlMenu.Top = Menu_Basis.PANEL_MENU_TOP_Y

        ' intY is the bottom limit for every panel. It is set once, from the first existing button
        ' met when counting down from 8, as that button's bottom plus PANEL_ADJUST_Y.
        Dim intY As Integer = Integer.MaxValue
        For intMenu As Integer = Me.mBackgroundImages.Length - 1 To 1 Step -1
            Dim strPanelName As String = "PnlMenu" & intMenu.ToString
            Dim strButtonName As String = "BtnMenu" & intMenu.ToString

            Dim ctlButton As Control = Me.PnlMenu.Controls.Item(strButtonName)
            Dim ctlPanel As Control = Me.Controls.Item(strPanelName)

            If Not ctlButton Is Nothing Then
                If intY = Integer.MaxValue Then
                    intY = Me.PnlMenu.Top + ctlButton.Top + ctlButton.Height + Menu_Basis.PANEL_ADJUST_Y
                End If

                If Not ctlPanel Is Nothing Then
                    ctlPanel.Left = Menu_Basis.PANEL_MENU_1
                    ctlPanel.Top = Me.PnlMenu.Top + ctlButton.Top

                    ' Each panel starts level with its top-level button and is raised if it would
                    ' pass intY: with intY 500, a button at 160 and a panel 400 high, the bottom
                    ' at 560 exceeds 500, so Top becomes 100.
                    If ctlPanel.Top + ctlPanel.Height > intY Then
                        ctlPanel.Top = intY - ctlPanel.Height
                    End If

                    'ボタンイメージを設定する。
                    Me.setMemuButtonImage(ctlPanel, strImageRoot)
                End If

                ' Sub-panels PnlMenuN0 to PnlMenuN9 follow the same vertical rule at PANEL_MENU_2,
                ' aligned with the top-level button rather than with their mid-level item.
                For intSubMenu As Integer = 0 To 9
                    Dim ctlSubButton As Control = Me.Controls.Item(strPanelName & intSubMenu.ToString)
                    If Not ctlSubButton Is Nothing Then
                        ctlSubButton.Left = Menu_Basis.PANEL_MENU_2
                        ctlSubButton.Top = Me.PnlMenu.Top + ctlButton.Top

                        If ctlSubButton.Top + ctlSubButton.Height > intY Then
                            ctlSubButton.Top = intY - ctlSubButton.Height
                        End If

                        'ボタンイメージを設定する。
                        Me.setMemuButtonImage(ctlSubButton, strImageRoot)
                    End If
                Next
            End If
        Next intMenu

    End Sub

    '/// <summary>
    '/// クラス内データの初期化
    '/// </summary>
    Private Sub initializeData()

        ' Only the exact text UNLOCK matches: String.Equals compares ordinally, so Option Compare
        ' Text does not make this case-insensitive.
        Me.mIsUnlock = False
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            If My.Application.CommandLineArgs.Item(i).Equals("UNLOCK") Then
                Me.mIsUnlock = True
                Exit For
            End If
        Next i

        Dim bolIsCreated As Boolean = False
        ' The database is consulted only when both DB and AppGlobal.System exist and it reports
        ' IsCreated; otherwise both steps below are skipped.
        If Not Mirenia.DB Is Nothing And Not AppGlobal.System Is Nothing Then
            bolIsCreated = Mirenia.DB.IsCreated
        Else
            'Nop
        End If

        Me.mIsConstituencyProper = False
        If bolIsCreated Then
            Try
                ' Only MessageDialogErrorException is caught; it is reported with its SQL text and
                ' leaves the flag False.
                Me.mIsConstituencyProper = Mirenia.Constituency.CheckProper(Mirenia.DB, AppGlobal.System)
            Catch ex As MessageDialogErrorException
                Me.ShowErrorBox(User, String.Empty, ex, ex.SqlString)
                Me.mIsConstituencyProper = False
            End Try
        End If

        '基本設定 取得処理
        If bolIsCreated Then
            ' Only a preselected index of 611 triggers the settings fetch, and its failure is
            ' shown as an error without stopping the load.
            Select Case Me.mDefaultIndex
                Case 611
                    Try
                        AppGlobal.System.RetryGetSettingPlaceNumber(Mirenia.DB)
                    Catch ex As Exception
                        Me.ShowErrorBox(User, "基本設定の取得中にエラーが発生しました。↓" & My.Resources.Resources.Title & "を再起動してください。", ex)
                    End Try
            End Select

        End If

    End Sub

    '/// <summary>
    '/// VisibleChangedイベント
    '/// </summary>
    Private Sub PnlMenu_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim objPanel As Panel = CType(sender, Panel)
        ' Unchecking the toggles of a hidden mid panel cascades through BtnMenu_CheckedChanged and
        ' hides the sub-panels they opened.
        If Not objPanel.Visible Then
            For i As Integer = 0 To objPanel.Controls.Count - 1
                If objPanel.Controls(i).GetType Is GetType(ControlToggleMenu) Then
                    CType(objPanel.Controls(i), RadioButton).Checked = False
                End If
            Next i
        End If

    End Sub

    '/// <summary>
    '/// 大機能ボタン選択処理
    '/// </summary>
    Private Function selectButtonByKey1(ByVal keyCode As System.Windows.Forms.Keys) As Boolean

        ' F1 to F9 map to 1 to 9 because their Keys values are consecutive, and any other key
        ' falls outside and returns False. The number picks a control in PnlMenu by TabIndex.
        Dim intNumber As Integer = (CInt(keyCode - Global.System.Windows.Forms.Keys.F1)) + 1

        If intNumber < 1 Or intNumber > 9 Then
            Return False
        End If

        Dim intMin As Integer = Integer.MaxValue
        For i As Integer = 0 To Me.PnlMenu.Controls.Count - 1
            Dim objControl As Control = Me.PnlMenu.Controls(i)
            If intMin > objControl.TabIndex Then
                intMin = objControl.TabIndex
            End If
        Next i
        Me.selectButtonByKeyCommon(intNumber, Me.PnlMenu)
        Return True

    End Function

    '/// <summary>
    '/// 中機能選択処理
    '/// </summary>
    Private Function selectButtonByKey2(ByVal keyCode As System.Windows.Forms.Keys) As Boolean

        ' Top-row and keypad digits 1 to 9 both map to 1 to 9. The first visible panel among
        ' PnlMenu1 to PnlMenu9 receives the number, and a digit counts as handled even when no
        ' panel is open.
        Dim intNumber As Integer = (CInt(keyCode - Global.System.Windows.Forms.Keys.D1)) + 1

        If intNumber < 1 Or intNumber > 9 Then
            intNumber = (CInt(keyCode - Global.System.Windows.Forms.Keys.NumPad1)) + 1

            If intNumber < 1 Or intNumber > 9 Then
                Return False
            End If
        End If

        Dim objPanel As Panel = Nothing
        For index As Integer = 1 To 9
            Dim objFindControl As Control = Me.Controls.Item("PnlMenu" & index.ToString)
            If Not objFindControl Is Nothing AndAlso objFindControl.Visible Then
                objPanel = CType(objFindControl, Panel)
                Exit For
            End If
        Next
        If objPanel Is Nothing Then
            Return True
        End If
        Me.selectButtonByKeyCommon(intNumber, objPanel)
        Return True

    End Function

    '/// <summary>
    '/// 小機能選択処理
    '/// </summary>
    Private Function selectButtonByKey3(ByVal keyCode As System.Windows.Forms.Keys) As Boolean

        Dim intNumber As Integer = (CInt(keyCode - Global.System.Windows.Forms.Keys.A)) + 1

        If intNumber < 1 Or intNumber > 9 Then
            Return False
        End If

        Dim objPanel As Panel = Nothing
        For index As Integer = 1 To 9
            For index2 As Integer = 0 To 9
                Dim objFindControl As Control = Me.Controls.Item("PnlMenu" & index.ToString & index2.ToString)
                If Not objFindControl Is Nothing AndAlso objFindControl.Visible Then
                    objPanel = CType(objFindControl, Panel)
                    Exit For
                End If
            Next
            If Not objPanel Is Nothing Then
                Exit For
            End If
        Next
        If objPanel Is Nothing Then
            Return True
        End If

        Me.selectButtonByKeyCommon(intNumber, objPanel)
        Return True

    End Function

    '/// <summary>
    '/// メニュー選択処理(キーオペレーション)
    '/// </summary>
    Private Sub selectButtonByKeyCommon(ByRef intNumber As Integer, ByRef ctlMenuPanel As Panel)

        If ctlMenuPanel Is Nothing Then
            Return
        End If

        '開始タブインデックスの設定
        Dim intMin As Integer = Integer.MaxValue
        ' The target is the control whose TabIndex equals the panel's smallest TabIndex plus the
        ' number minus one: with tab indexes 4, 5 and 6, key 2 picks 5. When no control has that
        ' TabIndex, nothing happens.
        For i As Integer = 0 To ctlMenuPanel.Controls.Count - 1
            Dim objControl As Control = ctlMenuPanel.Controls(i)
            If intMin > objControl.TabIndex Then
                intMin = objControl.TabIndex
            End If
        Next i

        Dim intIndex As Integer = (intMin + intNumber) - 1
        Dim objTarget As Control

        '機能選択
        objTarget = Nothing
        For i As Integer = 0 To ctlMenuPanel.Controls.Count - 1
            Dim objControl As Control = ctlMenuPanel.Controls(i)
            If objControl.TabIndex = intIndex Then
                objTarget = objControl
                Exit For
            End If
        Next i

        'クリックを行う(押下処理)
        If Not objTarget Is Nothing Then
            Dim typeTarget As System.Type = objTarget.GetType
            ' Types are matched exactly, so controls of derived classes are not clicked;
            ' PerformClick simulates a user click on either kind.
            If typeTarget Is GetType(ControlButtonMenu) Then
                CType(objTarget, Mirenia.ControlButtonMenu).PerformClick()
            ElseIf typeTarget Is GetType(ControlToggleMenu) Then
                CType(objTarget, Mirenia.ControlToggleMenu).PerformClick()
            End If
        End If

    End Sub

    '/// <summary>
    '/// コントロールの設定
    '/// </summary>
    Private Sub setMemuButtonEnabled()

        ' Guest needs a non-empty PollsCode and power needs a non-empty AcceptPlaceCode. Master
        ' follows power when SystemBefore is set and guest otherwise, and all three stay False
        ' when Terminal is missing or not initialized.
        Dim bolEnabledGuest As Boolean = False
        Dim bolEnabledPower As Boolean = False
        Dim bolEnabledMaster As Boolean = False

        If Not Mirenia.Terminal Is Nothing AndAlso Mirenia.Terminal.Initialzed Then
            bolEnabledGuest = (Mirenia.Terminal.PollsCode.Length > 0)
            bolEnabledPower = (Mirenia.Terminal.AcceptPlaceCode.Length > 0)
        End If
        bolEnabledMaster = False
        If Not AppGlobal.System Is Nothing Then
            If AppGlobal.System.SystemBefore Then
                bolEnabledMaster = bolEnabledPower
            Else
                bolEnabledMaster = bolEnabledGuest
            End If
        End If

        ' Only direct children of PnlMenu are set here. Items in mid and sub panels keep their
        ' designer state, apart from the PnlMenu6 rule below and any change in
        ' SetMenuButtonEnabledDetails.
        For i As Integer = 0 To Me.PnlMenu.Controls.Count - 1
            Dim intIndex As Integer = Integer.MinValue
            Dim ctlMenu As Control = Me.PnlMenu.Controls.Item(i)

            Dim typeMenu As System.Type = ctlMenu.GetType
            If typeMenu Is GetType(Mirenia.ControlToggleMenu) Then
                intIndex = CType(ctlMenu, Mirenia.ControlToggleMenu).Index
            ElseIf typeMenu Is GetType(Mirenia.ControlButtonMenu) Then
                intIndex = CType(ctlMenu, Mirenia.ControlButtonMenu).Index
            End If

            '基本設定
            Select Case intIndex
                ' Top-level 6 and 7 start enabled even when the check failed. Every other control,
                ' including one with no index (Integer.MinValue), starts enabled only when
                ' mIsConstituencyProper is True.
                Case 6, 7
                    ctlMenu.Enabled = True
                Case Else
                    ctlMenu.Enabled = Me.mIsConstituencyProper
            End Select

            If ctlMenu.Enabled Then

                'ボタン遷移権限
                Select Case intIndex
                    ' A control still enabled is then limited by flag and role; for example, item
                    ' 3 needs the master flag and User.IsPowerUser. Indexes outside 1 to 8 keep
                    ' the state from the first step.
                    Case 1
                        ctlMenu.Enabled = bolEnabledPower And Mirenia.User.IsGuestUser
                    Case 2
                        ctlMenu.Enabled = bolEnabledGuest And Mirenia.User.IsGuestUser
                    Case 3
                        ctlMenu.Enabled = bolEnabledMaster And Mirenia.User.IsPowerUser
                    Case 4
                        ctlMenu.Enabled = bolEnabledPower And Mirenia.User.IsPowerUser
                    Case 5
                        ctlMenu.Enabled = bolEnabledMaster And Mirenia.User.IsPowerUser
                    Case 6
                        ctlMenu.Enabled = Mirenia.User.IsMaster
                    Case 7
                        ctlMenu.Enabled = Mirenia.User.IsMaster
                    Case 8
                        ctlMenu.Enabled = bolEnabledPower And Mirenia.User.IsGuestUser
                    Case Else
                        ' Nop
                End Select
            End If

        Next

        ' With a failed check, toggles in PnlMenu6 whose index ends in 0 or 2, such as 60 or 62,
        ' are disabled too. This runs before SetMenuButtonEnabledDetails, so an override sees
        ' these states and can change them.
        If Not Me.mIsConstituencyProper Then
            Dim objPanelUnnessesarry As Control = Me.Controls("PnlMenu6")
            If Not (objPanelUnnessesarry Is Nothing) AndAlso TypeOf (objPanelUnnessesarry) Is Panel Then
                For Each objControl As Control In objPanelUnnessesarry.Controls
                    If TypeOf (objControl) Is Mirenia.ControlToggleMenu Then
                        Dim objToggle As Mirenia.ControlToggleMenu = CType(objControl, ControlToggleMenu)
                        Select Case (objToggle.Index Mod 10)
                            Case 0, 2
                                objToggle.Enabled = False
                        End Select
                    End If
                Next
            End If
        End If

        '強制ボタン選択可否処理処理
        Me.SetMenuButtonEnabledDetails()

    End Sub

    '/// <summary>
    '/// ボタンのイベントを設定します。
    '/// </summary>
    Private Sub setMenuButtonEvent(ByRef bolAddHandler As Boolean)

        ' Covers top-level items 1 to 8, handling BtnMenuN in PnlMenu, the controls of PnlMenuN
        ' and those of PnlMenuN0 to PnlMenuN9. Handlers are added only to controls enabled at that
        ' moment, while removal is unconditional.
        For intMenu As Integer = 1 To Me.mBackgroundImages.Length - 1
            'イベントの追加/除去
            Dim strPanelButtonName As String = "BtnMenu" & intMenu.ToString
            Dim strPanelMenuName As String = "PnlMenu" & intMenu.ToString

            '大機能が有効であれば中機能も有効
            Dim intRadioButtonCount As Integer = 1

            If Me.PnlMenu.Controls.Item(strPanelButtonName) IsNot Nothing Then
                '大機能
                Dim objControl As Control = Me.PnlMenu.Controls.Item(strPanelButtonName)
                ' Toggles get CheckedChanged; any other control here is cast to Button and gets
                ' Click and GotFocus.
                If objControl.GetType Is GetType(Mirenia.ControlToggleMenu) Then
                    With CType(objControl, Windows.Forms.RadioButton)
                        If bolAddHandler Then
                            If .Enabled Then
                                AddHandler .CheckedChanged, AddressOf BtnMenu_CheckedChanged
                            End If
                        Else
                            RemoveHandler .CheckedChanged, AddressOf BtnMenu_CheckedChanged
                        End If
                    End With
                Else
                    With CType(objControl, Windows.Forms.Button)
                        If bolAddHandler Then
                            If .Enabled Then
                                AddHandler .Click, AddressOf BtnMenu_Click
                                AddHandler .GotFocus, AddressOf BtnMenu_GotFocus
                            End If
                        Else
                            RemoveHandler .Click, AddressOf BtnMenu_Click
                            RemoveHandler .GotFocus, AddressOf BtnMenu_GotFocus
                        End If
                    End With
                End If

                If Not Me.Controls.Item(strPanelMenuName) Is Nothing Then
                    '中機能
                    Dim objMenuPanel As Windows.Forms.Panel = CType(Me.Controls.Item(strPanelMenuName), Windows.Forms.Panel)
                    ' VisibleChanged is wired on the mid panel whatever its enabled state, so
                    ' hiding it unchecks its toggles.
                    If bolAddHandler Then
                        AddHandler objMenuPanel.VisibleChanged, AddressOf PnlMenu_VisibleChanged
                    Else
                        RemoveHandler objMenuPanel.VisibleChanged, AddressOf PnlMenu_VisibleChanged
                    End If
                    intRadioButtonCount = objMenuPanel.Controls.Count
                    For intRadio As Integer = 0 To intRadioButtonCount - 1
                        Dim objMenuControl As Control = objMenuPanel.Controls(intRadio)
                        If objMenuControl.GetType Is GetType(Mirenia.ControlToggleMenu) Then
                            With CType(objMenuControl, Windows.Forms.RadioButton)
                                If bolAddHandler Then
                                    If .Enabled Then
                                        AddHandler .CheckedChanged, AddressOf BtnMenu_CheckedChanged
                                    End If
                                Else
                                    RemoveHandler .CheckedChanged, AddressOf BtnMenu_CheckedChanged
                                End If
                            End With
                        Else
                            With CType(objMenuControl, Windows.Forms.Button)
                                If bolAddHandler Then
                                    If .Enabled Then
                                        AddHandler .Click, AddressOf BtnMenu_Click
                                        AddHandler .GotFocus, AddressOf BtnMenu_GotFocus
                                    End If
                                Else
                                    RemoveHandler .Click, AddressOf BtnMenu_Click
                                    RemoveHandler .GotFocus, AddressOf BtnMenu_GotFocus
                                End If
                            End With
                        End If
                    Next
                End If

                '小機能
                For intSubMenu As Integer = 0 To 9
                    Dim strSubPanel As String = strPanelMenuName & intSubMenu.ToString
                    If Me.Controls.Item(strSubPanel) Is Nothing Then
                        Continue For
                    End If

                    Dim pnlSub As Panel = CType(Me.Controls.Item(strSubPanel), Windows.Forms.Panel)
                    For intSubControl As Integer = 0 To pnlSub.Controls.Count - 1
                        ' Sub-panel controls get only Click, so BtnMenu_GotFocus is not attached
                        ' to them.
                        With CType(pnlSub.Controls(intSubControl), Windows.Forms.Button)
                            If bolAddHandler Then
                                If .Enabled Then
                                    AddHandler .Click, AddressOf BtnMenu_Click
                                End If
                            Else
                                RemoveHandler .Click, AddressOf BtnMenu_Click
                            End If
                        End With
                    Next intSubControl
                Next intSubMenu
            End If
        Next intMenu

    End Sub

    '/// <summary>
    '/// コントロールに画像を設定します。
    '/// </summary>
    Private Sub setMemuButtonImage(ByRef ctlPanel As Control, ByRef strImageRoot As String)

        ' For each toggle or button directly inside the given container, loads Name.png, NameS.png
        ' and NameE.png as its normal, selected and disabled images. A missing file leaves that
        ' image Nothing, and other control types are skipped.
        For intIndex As Integer = 0 To ctlPanel.Controls.Count - 1
            Dim ctlButton As Control = ctlPanel.Controls.Item(intIndex)
            Dim strNormal As String
            Dim strSelect As String
            Dim strDisenabled As String

            If ctlButton.GetType Is GetType(Mirenia.ControlToggleMenu) Then

                With CType(ctlButton, Mirenia.ControlToggleMenu)
                    strNormal = .Name & Menu_Basis.IMAGE_FILE_EXT
                    strSelect = .Name & Menu_Basis.IMAGE_FILE_FOOTER_SELECTED & Menu_Basis.IMAGE_FILE_EXT
                    strDisenabled = .Name & Menu_Basis.IMAGE_FILE_FOOTER_DISENABLED & Menu_Basis.IMAGE_FILE_EXT

                    Try
                        .NormalImage = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strNormal))
                    Catch ex As Exception
                        .NormalImage = Nothing
                    End Try

                    Try
                        .SelectImage = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strSelect))
                    Catch ex As Exception
                        .SelectImage = Nothing
                    End Try

                    Try
                        .DisenabledImage = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strDisenabled))
                    Catch ex As Exception
                        .DisenabledImage = Nothing
                    End Try

                End With

            ElseIf ctlButton.GetType Is GetType(Mirenia.ControlButtonMenu) Then

                With CType(ctlButton, Mirenia.ControlButtonMenu)
                    strNormal = .Name & Menu_Basis.IMAGE_FILE_EXT
                    strSelect = .Name & Menu_Basis.IMAGE_FILE_FOOTER_SELECTED & Menu_Basis.IMAGE_FILE_EXT
                    strDisenabled = .Name & Menu_Basis.IMAGE_FILE_FOOTER_DISENABLED & Menu_Basis.IMAGE_FILE_EXT

                    Try
                        .NormalImage = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strNormal))
                    Catch ex As Exception
                        .NormalImage = Nothing
                    End Try

                    Try
                        .SelectImage = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strSelect))
                    Catch ex As Exception
                        .SelectImage = Nothing
                    End Try

                    Try
                        .DisenabledImage = Global.System.Drawing.Image.FromFile(Global.System.IO.Path.Combine(strImageRoot, strDisenabled))
                    Catch ex As Exception
                        .DisenabledImage = Nothing
                    End Try

                End With

            End If
        Next intIndex

    End Sub

#End Region

End Class
