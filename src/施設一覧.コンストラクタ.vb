' Builds and tears down the facility list dialog, and its three constructors set the fields and
' control state that the rest of the partial class works from. The two-argument overload routes
' into the three-argument constructor with TargetKind.ALL. That constructor decides which
' maintenance buttons are visible from the reference button, the calling form's name and the
' user's rights, then applies colors from the reference controls or from fixed defaults. The
' five-argument constructor also stores a run day and a flag that, when set, turns the dialog into
' a lookup that cannot edit; it keeps designer colors when no reference control is given. The
' FormClosed handler disposes mMstHome and hands mResult back as the form's DialogResult. Option
' Compare Text makes the = string tests in this file culture-aware and case-insensitive.
Option Compare Text

Partial Public Class 施設一覧
    Inherits FormBasis

#Region "メソッド"

    '-----------------------------------------------------------------------
    ' 機能      : コンストラクタ処理
    ' 返り値    : なし
    ' 機能説明  : なし
    ' 備考      :
    ' 履歴      : v1.00  2010/05/01 初版
    '-----------------------------------------------------------------------
    Public Sub New(ByRef enmTarget As TargetKind, ByRef btnColorRef As ControlBasisButton, ByRef txtColorRef As ControlBasisTextbox)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mTarget = enmTarget

        ' Both results start empty, so code that reads them before anything is chosen gets empty
        ' strings and not Nothing.
        ResultCode = String.Empty
        ResultName = String.Empty

        ' mEnabled, mMstHome and mResult are shared with the rest of the class and must be reset
        ' here, because FormClosed relies on both mMstHome and mResult.
        mEnabled = True
        ' FormClosed disposes mMstHome only when it is not Nothing, so starting at Nothing means
        ' closing before anything assigns it does nothing.
        mMstHome = Nothing
        ' Cancel is the starting outcome. FormClosed copies mResult into DialogResult, so unless
        ' other code in the class changes mResult, the caller sees Cancel however the form was
        ' closed.
        mResult = DialogResult.Cancel

        If Not btnColorRef Is Nothing Then
            ' Whenever btnColorRef is given, txtColorRef must also be non-Nothing and sit on a
            ' form, because the name of its top-level control is read here. Equals compares
            ' ordinally, so Option Compare Text does not apply to this name test. Users without
            ' power-user rights called from any screen other than マスタ登録_施設 lose delete, import and
            ' export. Everyone else gets delete, and import and export keep their designer setting.
            ' Because And does not short-circuit, IsPowerUser is read even when the name matches.
            If (Not txtColorRef.TopLevelControl.Name.Equals("マスタ登録_施設")) And Not AppGlobal.User.IsPowerUser Then
                ' Only the visibility of these buttons changes here; their colors are still set
                ' below, so a button shown later already matches the rest.
                BtnDelete.Visible = False
                BtnImportCSV.Visible = False
                BtnExportCSV.Visible = False
            Else
                BtnDelete.Visible = True
            End If
        Else
            ' With no reference button the name test is skipped entirely, so txtColorRef may then
            ' be Nothing, and all three maintenance buttons are hidden whatever the user's rights.
            BtnDelete.Visible = False
            BtnImportCSV.Visible = False
            BtnExportCSV.Visible = False
        End If

        '■■■ボタンのプロパティを流用する
        If Not btnColorRef Is Nothing Then
            ' Each button takes the same four values from the reference button: back color,
            ' focused back color, fore color and focused fore color. A button added to the form
            ' has to be added both here and in the default branch below, or it keeps its designer
            ' colors in one of the two cases.
            SearchButton.BackColor = btnColorRef.BackColor
            SearchButton.BackFocus = btnColorRef.BackFocus
            SearchButton.ForeColor = btnColorRef.ForeColor
            SearchButton.ForeFocusColor = btnColorRef.ForeFocusColor

            ZipoCodeSearchButton.BackColor = btnColorRef.BackColor
            ZipoCodeSearchButton.BackFocus = btnColorRef.BackFocus
            ZipoCodeSearchButton.ForeColor = btnColorRef.ForeColor
            ZipoCodeSearchButton.ForeFocusColor = btnColorRef.ForeFocusColor

            SetButton.BackColor = btnColorRef.BackColor
            SetButton.BackFocus = btnColorRef.BackFocus
            SetButton.ForeColor = btnColorRef.ForeColor
            SetButton.ForeFocusColor = btnColorRef.ForeFocusColor

            CloseButton.BackColor = btnColorRef.BackColor
            CloseButton.BackFocus = btnColorRef.BackFocus
            CloseButton.ForeColor = btnColorRef.ForeColor
            CloseButton.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnPrint.BackColor = btnColorRef.BackColor
            BtnPrint.BackFocus = btnColorRef.BackFocus
            BtnPrint.ForeColor = btnColorRef.ForeColor
            BtnPrint.ForeFocusColor = btnColorRef.ForeFocusColor

            AutoNumberButton.BackColor = btnColorRef.BackColor
            AutoNumberButton.BackFocus = btnColorRef.BackFocus
            AutoNumberButton.ForeColor = btnColorRef.ForeColor
            AutoNumberButton.ForeFocusColor = btnColorRef.ForeFocusColor

            AddressSelectButton.BackColor = btnColorRef.BackColor
            AddressSelectButton.BackFocus = btnColorRef.BackFocus
            AddressSelectButton.ForeColor = btnColorRef.ForeColor
            AddressSelectButton.ForeFocusColor = btnColorRef.ForeFocusColor

            PostSelectButton.BackColor = btnColorRef.BackColor
            PostSelectButton.BackFocus = btnColorRef.BackFocus
            PostSelectButton.ForeColor = btnColorRef.ForeColor
            PostSelectButton.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnImportCSV.BackColor = btnColorRef.BackColor
            BtnImportCSV.BackFocus = btnColorRef.BackFocus
            BtnImportCSV.ForeColor = btnColorRef.ForeColor
            BtnImportCSV.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnExportCSV.BackColor = btnColorRef.BackColor
            BtnExportCSV.BackFocus = btnColorRef.BackFocus
            BtnExportCSV.ForeColor = btnColorRef.ForeColor
            BtnExportCSV.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnUpdate.BackColor = btnColorRef.BackColor
            BtnUpdate.BackFocus = btnColorRef.BackFocus
            BtnUpdate.ForeColor = btnColorRef.ForeColor
            BtnUpdate.ForeFocusColor = btnColorRef.ForeFocusColor

            ' BtnDelete is restyled even when it was hidden above, so its look does not depend on
            ' which visibility branch was taken.
            BtnDelete.BackColor = btnColorRef.BackColor
            BtnDelete.BackFocus = btnColorRef.BackFocus
            BtnDelete.ForeColor = btnColorRef.ForeColor
            BtnDelete.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnClear.BackColor = btnColorRef.BackColor
            BtnClear.BackFocus = btnColorRef.BackFocus
            BtnClear.ForeColor = btnColorRef.ForeColor
            BtnClear.ForeFocusColor = btnColorRef.ForeFocusColor
        Else
            ' Fallback button colors when no reference button is passed. BackColor and BackFocus
            ' get the same value, so a focused button keeps its background and only its text color
            ' changes on focus.
            SearchButton.BackColor = Color.FromArgb(&HFF33CC99)
            SearchButton.BackFocus = Color.FromArgb(&HFF33CC99)
            SearchButton.ForeColor = Color.White
            SearchButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            ZipoCodeSearchButton.BackColor = Color.FromArgb(&HFF33CC99)
            ZipoCodeSearchButton.BackFocus = Color.FromArgb(&HFF33CC99)
            ZipoCodeSearchButton.ForeColor = Color.White
            ZipoCodeSearchButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            SetButton.BackColor = Color.FromArgb(&HFF33CC99)
            SetButton.BackFocus = Color.FromArgb(&HFF33CC99)
            SetButton.ForeColor = Color.White
            SetButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            CloseButton.BackColor = Color.FromArgb(&HFF33CC99)
            CloseButton.BackFocus = Color.FromArgb(&HFF33CC99)
            CloseButton.ForeColor = Color.White
            CloseButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            BtnPrint.BackColor = Color.FromArgb(&HFF33CC99)
            BtnPrint.BackFocus = Color.FromArgb(&HFF33CC99)
            BtnPrint.ForeColor = Color.White
            BtnPrint.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            AutoNumberButton.BackColor = Color.FromArgb(&HFF33CC99)
            AutoNumberButton.BackFocus = Color.FromArgb(&HFF33CC99)
            AutoNumberButton.ForeColor = Color.White
            AutoNumberButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            AddressSelectButton.BackColor = Color.FromArgb(&HFF33CC99)
            AddressSelectButton.BackFocus = Color.FromArgb(&HFF33CC99)
            AddressSelectButton.ForeColor = Color.White
            AddressSelectButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            PostSelectButton.BackColor = Color.FromArgb(&HFF33CC99)
            PostSelectButton.BackFocus = Color.FromArgb(&HFF33CC99)
            PostSelectButton.ForeColor = Color.White
            PostSelectButton.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            BtnImportCSV.BackColor = Color.FromArgb(&HFF33CC99)
            BtnImportCSV.BackFocus = Color.FromArgb(&HFF33CC99)
            BtnImportCSV.ForeColor = Color.White
            BtnImportCSV.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            BtnExportCSV.BackColor = Color.FromArgb(&HFF33CC99)
            BtnExportCSV.BackFocus = Color.FromArgb(&HFF33CC99)
            BtnExportCSV.ForeColor = Color.White
            BtnExportCSV.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            BtnUpdate.BackColor = Color.FromArgb(&HFF33CC99)
            BtnUpdate.BackFocus = Color.FromArgb(&HFF33CC99)
            BtnUpdate.ForeColor = Color.White
            BtnUpdate.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            ' Every button in this list gets identical default values; changing the default look
            ' means editing every block in this branch the same way.
            BtnDelete.BackColor = Color.FromArgb(&HFF33CC99)
            BtnDelete.BackFocus = Color.FromArgb(&HFF33CC99)
            BtnDelete.ForeColor = Color.White
            BtnDelete.ForeFocusColor = Color.FromArgb(&HFFFF0099)

            BtnClear.BackColor = Color.FromArgb(&HFF33CC99)
            BtnClear.BackFocus = Color.FromArgb(&HFF33CC99)
            BtnClear.ForeColor = Color.White
            BtnClear.ForeFocusColor = Color.FromArgb(&HFFFF0099)
        End If

        '■■■テキストボックスのプロパティを流用する
        If Not txtColorRef Is Nothing Then
            ' The text-like controls, including the two lists and the three combo boxes, copy four
            ' colors from txtColorRef. Their focus properties are named BackFocusColor and
            ' ForeFocusColor, unlike the buttons' BackFocus. This branch depends only on
            ' txtColorRef, so it can apply even when btnColorRef is Nothing.
            FacilitiesNameRetrievalText.BackColor = txtColorRef.BackColor
            FacilitiesNameRetrievalText.ForeColor = txtColorRef.ForeColor
            FacilitiesNameRetrievalText.BackFocusColor = txtColorRef.BackFocusColor
            FacilitiesNameRetrievalText.ForeFocusColor = txtColorRef.ForeFocusColor

            ZipCodeSearchText.BackColor = txtColorRef.BackColor
            ZipCodeSearchText.ForeColor = txtColorRef.ForeColor
            ZipCodeSearchText.BackFocusColor = txtColorRef.BackFocusColor
            ZipCodeSearchText.ForeFocusColor = txtColorRef.ForeFocusColor

            DistrictList.BackColor = txtColorRef.BackColor
            DistrictList.ForeColor = txtColorRef.ForeColor
            DistrictList.BackFocusColor = txtColorRef.BackFocusColor
            DistrictList.ForeFocusColor = txtColorRef.ForeFocusColor

            FacilitiesList.BackColor = txtColorRef.BackColor
            FacilitiesList.ForeColor = txtColorRef.ForeColor
            FacilitiesList.BackFocusColor = txtColorRef.BackFocusColor
            FacilitiesList.ForeFocusColor = txtColorRef.ForeFocusColor

            DistrictCombobox.BackColor = txtColorRef.BackColor
            DistrictCombobox.ForeColor = txtColorRef.ForeColor
            DistrictCombobox.BackFocusColor = txtColorRef.BackFocusColor
            DistrictCombobox.ForeFocusColor = txtColorRef.ForeFocusColor

            HomeDivideCombobox.BackColor = txtColorRef.BackColor
            HomeDivideCombobox.ForeColor = txtColorRef.ForeColor
            HomeDivideCombobox.BackFocusColor = txtColorRef.BackFocusColor
            HomeDivideCombobox.ForeFocusColor = txtColorRef.ForeFocusColor

            HonorificCombobox.BackColor = txtColorRef.BackColor
            HonorificCombobox.ForeColor = txtColorRef.ForeColor
            HonorificCombobox.BackFocusColor = txtColorRef.BackFocusColor
            HonorificCombobox.ForeFocusColor = txtColorRef.ForeFocusColor

            HomeCodeTextbox.BackColor = txtColorRef.BackColor
            HomeCodeTextbox.ForeColor = txtColorRef.ForeColor
            HomeCodeTextbox.BackFocusColor = txtColorRef.BackFocusColor
            HomeCodeTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            HomeNameTextbox.BackColor = txtColorRef.BackColor
            HomeNameTextbox.ForeColor = txtColorRef.ForeColor
            HomeNameTextbox.BackFocusColor = txtColorRef.BackFocusColor
            HomeNameTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            ZIPCodeOneTextboxNumberOnly.BackColor = txtColorRef.BackColor
            ZIPCodeOneTextboxNumberOnly.ForeColor = txtColorRef.ForeColor
            ZIPCodeOneTextboxNumberOnly.BackFocusColor = txtColorRef.BackFocusColor
            ZIPCodeOneTextboxNumberOnly.ForeFocusColor = txtColorRef.ForeFocusColor

            ZIPCodeTwoTextboxNumberOnly.BackColor = txtColorRef.BackColor
            ZIPCodeTwoTextboxNumberOnly.ForeColor = txtColorRef.ForeColor
            ZIPCodeTwoTextboxNumberOnly.BackFocusColor = txtColorRef.BackFocusColor
            ZIPCodeTwoTextboxNumberOnly.ForeFocusColor = txtColorRef.ForeFocusColor

            AddressOneTextbox.BackColor = txtColorRef.BackColor
            AddressOneTextbox.ForeColor = txtColorRef.ForeColor
            AddressOneTextbox.BackFocusColor = txtColorRef.BackFocusColor
            AddressOneTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            AddressTwoTextbox.BackColor = txtColorRef.BackColor
            AddressTwoTextbox.ForeColor = txtColorRef.ForeColor
            AddressTwoTextbox.BackFocusColor = txtColorRef.BackFocusColor
            AddressTwoTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            TelephoneNumberTextboxNumberOnly.BackColor = txtColorRef.BackColor
            TelephoneNumberTextboxNumberOnly.ForeColor = txtColorRef.ForeColor
            TelephoneNumberTextboxNumberOnly.BackFocusColor = txtColorRef.BackFocusColor
            TelephoneNumberTextboxNumberOnly.ForeFocusColor = txtColorRef.ForeFocusColor

            VoteManagerTextbox.BackColor = txtColorRef.BackColor
            VoteManagerTextbox.ForeColor = txtColorRef.ForeColor
            VoteManagerTextbox.BackFocusColor = txtColorRef.BackFocusColor
            VoteManagerTextbox.ForeFocusColor = txtColorRef.ForeFocusColor
        Else

            ' Fallback input colors are white background and black text. Unlike the button
            ' defaults, the focused background and focused text each get their own value, so both
            ' change when a control takes focus.
            FacilitiesNameRetrievalText.BackColor = Color.White
            FacilitiesNameRetrievalText.ForeColor = Color.Black
            FacilitiesNameRetrievalText.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            FacilitiesNameRetrievalText.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            ZipCodeSearchText.BackColor = Color.White
            ZipCodeSearchText.ForeColor = Color.Black
            ZipCodeSearchText.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            ZipCodeSearchText.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            DistrictList.BackColor = Color.White
            DistrictList.ForeColor = Color.Black
            DistrictList.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            DistrictList.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            FacilitiesList.BackColor = Color.White
            FacilitiesList.ForeColor = Color.Black
            FacilitiesList.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            FacilitiesList.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            DistrictCombobox.BackColor = Color.White
            DistrictCombobox.ForeColor = Color.Black
            DistrictCombobox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            DistrictCombobox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            HomeDivideCombobox.BackColor = Color.White
            HomeDivideCombobox.ForeColor = Color.Black
            HomeDivideCombobox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            HomeDivideCombobox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            HonorificCombobox.BackColor = Color.White
            HonorificCombobox.ForeColor = Color.Black
            HonorificCombobox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            HonorificCombobox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            HomeCodeTextbox.BackColor = Color.White
            HomeCodeTextbox.ForeColor = Color.Black
            HomeCodeTextbox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            HomeCodeTextbox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            HomeNameTextbox.BackColor = Color.White
            HomeNameTextbox.ForeColor = Color.Black
            HomeNameTextbox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            HomeNameTextbox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            ZIPCodeOneTextboxNumberOnly.BackColor = Color.White
            ZIPCodeOneTextboxNumberOnly.ForeColor = Color.Black
            ZIPCodeOneTextboxNumberOnly.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            ZIPCodeOneTextboxNumberOnly.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            ZIPCodeTwoTextboxNumberOnly.BackColor = Color.White
            ZIPCodeTwoTextboxNumberOnly.ForeColor = Color.Black
            ZIPCodeTwoTextboxNumberOnly.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            ZIPCodeTwoTextboxNumberOnly.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            AddressOneTextbox.BackColor = Color.White
            AddressOneTextbox.ForeColor = Color.Black
            AddressOneTextbox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            AddressOneTextbox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            AddressTwoTextbox.BackColor = Color.White
            AddressTwoTextbox.ForeColor = Color.Black
            AddressTwoTextbox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            AddressTwoTextbox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            ' The number-only text boxes get the same defaults as the plain ones; nothing here
            ' tells them apart by color.
            TelephoneNumberTextboxNumberOnly.BackColor = Color.White
            TelephoneNumberTextboxNumberOnly.ForeColor = Color.Black
            TelephoneNumberTextboxNumberOnly.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            TelephoneNumberTextboxNumberOnly.ForeFocusColor = Color.FromArgb(&HFF3CA47D)

            VoteManagerTextbox.BackColor = Color.White
            VoteManagerTextbox.ForeColor = Color.Black
            VoteManagerTextbox.BackFocusColor = Color.FromArgb(&HFFD1FDF0)
            VoteManagerTextbox.ForeFocusColor = Color.FromArgb(&HFF3CA47D)
        End If

        ' Focus goes to DistrictList only when the reference button's caption equals one of these
        ' two captions. AndAlso keeps Text from being read on Nothing. Because of Option Compare
        ' Text the = tests ignore case. With a caption of 交付 the district list is selected; any
        ' other caption leaves focus where the form would put it by default.
        If Not btnColorRef Is Nothing AndAlso (btnColorRef.Text = "交付" Or btnColorRef.Text = "受付施設一覧") Then
            DistrictList.Select()
        End If
    End Sub
    ' 施設マスタ登録からの呼出し（全施設）
    Public Sub New(ByVal btnColorRef As ControlBasisButton, ByVal txtColorRef As ControlBasisTextbox)
        ' Delegates to the three-argument constructor with TargetKind.ALL, so visibility, colors
        ' and focus follow the same rules. Its ByVal arguments are handed to ByRef parameters, and
        ' because that constructor does not reassign them, the caller's variables are unaffected.
        Me.New(TargetKind.ALL, btnColorRef, txtColorRef)
    End Sub
    ' ============ 20160126 ADD S ===================
    Public Sub New(ByRef enmTarget As TargetKind, ByRef btnColorRef As ControlBasisButton, ByRef txtColorRef As ControlBasisTextbox, ByRef exeDay As DateTime, ByRef f_All As Boolean)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mTarget = enmTarget
        ' mExeDay and mf_All are assigned only by this constructor among those shown, so code that
        ' reads them after the other constructors gets whatever those fields held before any
        ' constructor ran.
        mExeDay = exeDay
        mf_All = f_All
        ResultCode = String.Empty
        ResultName = String.Empty

        ' The same starting state as the three-argument constructor, so FormClosed and the rest of
        ' the class behave the same whichever constructor built the form.
        mEnabled = True
        mMstHome = Nothing
        mResult = DialogResult.Cancel
        ' When the flag is set, the print, auto-number, address and post selection, update and
        ' clear buttons are hidden and EditPanel is disabled, which also disables everything
        ' inside it. Search, zip search, set and close are left untouched, so the dialog can still
        ' look up and return a facility but cannot edit one.
        If mf_All Then
            BtnPrint.Visible = False
            AutoNumberButton.Visible = False
            AddressSelectButton.Visible = False
            PostSelectButton.Visible = False
            BtnUpdate.Visible = False
            BtnClear.Visible = False
            EditPanel.Enabled = False
        End If

        ' Delete, import and export are hidden here in every case, with no check of user rights or
        ' caller. That is why this constructor never reads txtColorRef.TopLevelControl and accepts
        ' a txtColorRef of Nothing.
        BtnDelete.Visible = False

        BtnImportCSV.Visible = False
        BtnExportCSV.Visible = False

        '■■■ボタンのプロパティを流用する
        If Not btnColorRef Is Nothing Then
            ' Same four-value copy as in the three-argument constructor, except that BtnDelete is
            ' not restyled because it is always hidden here. There is no default branch: when
            ' btnColorRef is Nothing, every button keeps its designer colors.
            SearchButton.BackColor = btnColorRef.BackColor
            SearchButton.BackFocus = btnColorRef.BackFocus
            SearchButton.ForeColor = btnColorRef.ForeColor
            SearchButton.ForeFocusColor = btnColorRef.ForeFocusColor

            ZipoCodeSearchButton.BackColor = btnColorRef.BackColor
            ZipoCodeSearchButton.BackFocus = btnColorRef.BackFocus
            ZipoCodeSearchButton.ForeColor = btnColorRef.ForeColor
            ZipoCodeSearchButton.ForeFocusColor = btnColorRef.ForeFocusColor

            SetButton.BackColor = btnColorRef.BackColor
            SetButton.BackFocus = btnColorRef.BackFocus
            SetButton.ForeColor = btnColorRef.ForeColor
            SetButton.ForeFocusColor = btnColorRef.ForeFocusColor

            CloseButton.BackColor = btnColorRef.BackColor
            CloseButton.BackFocus = btnColorRef.BackFocus
            CloseButton.ForeColor = btnColorRef.ForeColor
            CloseButton.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnPrint.BackColor = btnColorRef.BackColor
            BtnPrint.BackFocus = btnColorRef.BackFocus
            BtnPrint.ForeColor = btnColorRef.ForeColor
            BtnPrint.ForeFocusColor = btnColorRef.ForeFocusColor

            AutoNumberButton.BackColor = btnColorRef.BackColor
            AutoNumberButton.BackFocus = btnColorRef.BackFocus
            AutoNumberButton.ForeColor = btnColorRef.ForeColor
            AutoNumberButton.ForeFocusColor = btnColorRef.ForeFocusColor

            AddressSelectButton.BackColor = btnColorRef.BackColor
            AddressSelectButton.BackFocus = btnColorRef.BackFocus
            AddressSelectButton.ForeColor = btnColorRef.ForeColor
            AddressSelectButton.ForeFocusColor = btnColorRef.ForeFocusColor

            PostSelectButton.BackColor = btnColorRef.BackColor
            PostSelectButton.BackFocus = btnColorRef.BackFocus
            PostSelectButton.ForeColor = btnColorRef.ForeColor
            PostSelectButton.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnImportCSV.BackColor = btnColorRef.BackColor
            BtnImportCSV.BackFocus = btnColorRef.BackFocus
            BtnImportCSV.ForeColor = btnColorRef.ForeColor
            BtnImportCSV.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnExportCSV.BackColor = btnColorRef.BackColor
            BtnExportCSV.BackFocus = btnColorRef.BackFocus
            BtnExportCSV.ForeColor = btnColorRef.ForeColor
            BtnExportCSV.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnUpdate.BackColor = btnColorRef.BackColor
            BtnUpdate.BackFocus = btnColorRef.BackFocus
            BtnUpdate.ForeColor = btnColorRef.ForeColor
            BtnUpdate.ForeFocusColor = btnColorRef.ForeFocusColor

            BtnClear.BackColor = btnColorRef.BackColor
            BtnClear.BackFocus = btnColorRef.BackFocus
            BtnClear.ForeColor = btnColorRef.ForeColor
            BtnClear.ForeFocusColor = btnColorRef.ForeFocusColor

            ' Print is hidden when the all flag is off and the terminal's PrintLabelAbsentS is
            ' False. For example, with mf_All False and PrintLabelAbsentS False the button is
            ' hidden, and with mf_All True it was already hidden above. Because the test sits
            ' inside the reference-button branch, print visibility is not changed here when
            ' btnColorRef is Nothing.
            If Not mf_All And Not AppGlobal.Terminal.PrintLabelAbsentS Then
                BtnPrint.Visible = False
            End If
        End If

        '■■■テキストボックスのプロパティを流用する
        If Not txtColorRef Is Nothing Then
            ' Same copy for the text-like controls. With no Else branch, these controls keep their
            ' designer colors when txtColorRef is Nothing, unlike the white and black defaults of
            ' the three-argument constructor.
            FacilitiesNameRetrievalText.BackColor = txtColorRef.BackColor
            FacilitiesNameRetrievalText.ForeColor = txtColorRef.ForeColor
            FacilitiesNameRetrievalText.BackFocusColor = txtColorRef.BackFocusColor
            FacilitiesNameRetrievalText.ForeFocusColor = txtColorRef.ForeFocusColor

            ZipCodeSearchText.BackColor = txtColorRef.BackColor
            ZipCodeSearchText.ForeColor = txtColorRef.ForeColor
            ZipCodeSearchText.BackFocusColor = txtColorRef.BackFocusColor
            ZipCodeSearchText.ForeFocusColor = txtColorRef.ForeFocusColor

            DistrictList.BackColor = txtColorRef.BackColor
            DistrictList.ForeColor = txtColorRef.ForeColor
            DistrictList.BackFocusColor = txtColorRef.BackFocusColor
            DistrictList.ForeFocusColor = txtColorRef.ForeFocusColor

            FacilitiesList.BackColor = txtColorRef.BackColor
            FacilitiesList.ForeColor = txtColorRef.ForeColor
            FacilitiesList.BackFocusColor = txtColorRef.BackFocusColor
            FacilitiesList.ForeFocusColor = txtColorRef.ForeFocusColor

            DistrictCombobox.BackColor = txtColorRef.BackColor
            DistrictCombobox.ForeColor = txtColorRef.ForeColor
            DistrictCombobox.BackFocusColor = txtColorRef.BackFocusColor
            DistrictCombobox.ForeFocusColor = txtColorRef.ForeFocusColor

            HomeDivideCombobox.BackColor = txtColorRef.BackColor
            HomeDivideCombobox.ForeColor = txtColorRef.ForeColor
            HomeDivideCombobox.BackFocusColor = txtColorRef.BackFocusColor
            HomeDivideCombobox.ForeFocusColor = txtColorRef.ForeFocusColor

            HonorificCombobox.BackColor = txtColorRef.BackColor
            HonorificCombobox.ForeColor = txtColorRef.ForeColor
            HonorificCombobox.BackFocusColor = txtColorRef.BackFocusColor
            HonorificCombobox.ForeFocusColor = txtColorRef.ForeFocusColor

            HomeCodeTextbox.BackColor = txtColorRef.BackColor
            HomeCodeTextbox.ForeColor = txtColorRef.ForeColor
            HomeCodeTextbox.BackFocusColor = txtColorRef.BackFocusColor
            HomeCodeTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            HomeNameTextbox.BackColor = txtColorRef.BackColor
            HomeNameTextbox.ForeColor = txtColorRef.ForeColor
            HomeNameTextbox.BackFocusColor = txtColorRef.BackFocusColor
            HomeNameTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            ZIPCodeOneTextboxNumberOnly.BackColor = txtColorRef.BackColor
            ZIPCodeOneTextboxNumberOnly.ForeColor = txtColorRef.ForeColor
            ZIPCodeOneTextboxNumberOnly.BackFocusColor = txtColorRef.BackFocusColor
            ZIPCodeOneTextboxNumberOnly.ForeFocusColor = txtColorRef.ForeFocusColor

            ZIPCodeTwoTextboxNumberOnly.BackColor = txtColorRef.BackColor
            ZIPCodeTwoTextboxNumberOnly.ForeColor = txtColorRef.ForeColor
            ZIPCodeTwoTextboxNumberOnly.BackFocusColor = txtColorRef.BackFocusColor
            ZIPCodeTwoTextboxNumberOnly.ForeFocusColor = txtColorRef.ForeFocusColor

            AddressOneTextbox.BackColor = txtColorRef.BackColor
            AddressOneTextbox.ForeColor = txtColorRef.ForeColor
            AddressOneTextbox.BackFocusColor = txtColorRef.BackFocusColor
            AddressOneTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            AddressTwoTextbox.BackColor = txtColorRef.BackColor
            AddressTwoTextbox.ForeColor = txtColorRef.ForeColor
            AddressTwoTextbox.BackFocusColor = txtColorRef.BackFocusColor
            AddressTwoTextbox.ForeFocusColor = txtColorRef.ForeFocusColor

            TelephoneNumberTextboxNumberOnly.BackColor = txtColorRef.BackColor
            TelephoneNumberTextboxNumberOnly.ForeColor = txtColorRef.ForeColor
            TelephoneNumberTextboxNumberOnly.BackFocusColor = txtColorRef.BackFocusColor
            TelephoneNumberTextboxNumberOnly.ForeFocusColor = txtColorRef.ForeFocusColor

            VoteManagerTextbox.BackColor = txtColorRef.BackColor
            VoteManagerTextbox.ForeColor = txtColorRef.ForeColor
            VoteManagerTextbox.BackFocusColor = txtColorRef.BackFocusColor
            VoteManagerTextbox.ForeFocusColor = txtColorRef.ForeFocusColor
        End If

        ' Same focus rule as the three-argument constructor: the district list is selected only
        ' for the two captions, and only when a reference button exists.
        If Not btnColorRef Is Nothing AndAlso (btnColorRef.Text = "交付" Or btnColorRef.Text = "受付施設一覧") Then
            DistrictList.Select()
        End If
    End Sub
    ' ============ 20160126 ADD E ===================
    '-----------------------------------------------------------------------
    '機能：閉じる
    '引数：無し
    '戻値：無し
    '機能説明：無し
    '備考：無し
    '-----------------------------------------------------------------------
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' mMstHome is set to Nothing right after Dispose, so if this handler runs again it does
        ' not dispose the same object twice.
        If Not mMstHome Is Nothing Then
            mMstHome.Dispose()
            mMstHome = Nothing
        End If
        ' DialogResult is taken from mResult whether the form closed through a button or the
        ' window's close box, so the value the caller reads afterwards is whatever the class last
        ' stored in mResult.
        Me.DialogResult = mResult
    End Sub

#End Region

End Class
