' Gives report forms a shared base that colors their custom input controls and buttons, prints
' reports, and saves Excel output in the background. On Load it walks the control tree and applies
' this class's public color fields to custom buttons, combo boxes, text boxes and list boxes. The
' SetFocus*Color methods let subclasses take focus colors from the owning form instead.
' ShowExcelFile prints or previews, then may offer a save dialog whose target SaveExcel hands to
' the SavePrinted worker. DoWork copies the file through SavePrintedFile, and the completion
' handler logs errors or calls SaveReportComplete. FormClosing waits while that worker is busy.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.IO

Partial Public Class 帳票_Basis
    Inherits Mirenia.FormBasisContents
    ''' <summary>
    ''' These are public instance fields rather than constants. A subclass can reassign them in its
    ''' constructor, because Load reads them only when the form is loaded.
    ''' </summary>
    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = System.Drawing.Color.FromArgb(255, 209, 253, 240)
    Public TEXT_FORCUS_FORE_COLOR As Color = System.Drawing.Color.FromArgb(255, 60, 164, 125)
    Public BUTTON_BACK_COLOR As Color = System.Drawing.Color.FromArgb(255, 51, 204, 153)
    Public BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' Field initializers run in declaration order, so this copies BUTTON_BACK_COLOR when the
    ''' instance is created. Reassigning BUTTON_BACK_COLOR later does not change this field.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = System.Drawing.Color.FromArgb(255, 0, 51, 51)
    ''' <summary>
    ''' Load uses this as the focused text color when a button's FocusFont is bold. SetFocusBtnColor
    ''' uses it as its fallback.
    ''' </summary>
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = System.Drawing.Color.FromArgb(255, 255, 0, 153)

#Region "定数"
    ''' <summary>
    ''' フォームサイズ_幅
    ''' </summary>
    Const CLIANT_WIDTH = 600
    ''' <summary>
    ''' フォームサイズ_高さ
    ''' </summary>
    Const CLIANT_HEIGHT = 600

    ''' <summary>
    ''' イメージディレクトリ（メニュー系）
    ''' </summary>
    Const IMAGE_DIRECTORY = "Image"
    ''' <summary>
    ''' イメージディレクトリ（ボタン系）
    ''' </summary>
    Const IMAGE_DIRECTORY_SUB = "Menu"
    ''' <summary>
    ''' イメージ拡張子
    ''' </summary>
    Const IMAGE_FILE_EXT = ".png"
#End Region
#Region "フォーム(Basis）の表示"
    ''' <summary>
    ''' コントロール追加時
    ''' </summary>
    ''' <param name="e">イベントデータを格納している<see cref="EventArgs"/></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnControlAdded(e As System.Windows.Forms.ControlEventArgs)
        ' Only forwards to the base handler. Controls here get their colors later, when Load walks
        ' the control tree, not as each one is added.
        MyBase.OnControlAdded(e)

    End Sub
    ''' <summary>
    ''' クローズ後
    ''' </summary>
    ''' <param name="e">フォームクローズのイベントデータを格納している<see cref="FormClosedEventArgs"/> --ここでは使用しない</param>
    ''' <remarks></remarks>

    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        ' The form disposes itself once closed, so a caller must not show or reuse the instance
        ' afterwards. The background image is disposed and released first.
        ' The base raises FormClosed and, under Mono, re-enables the forms a ShowDialog disabled.
        MyBase.OnFormClosed(e)
        If Me.BackgroundImage IsNot Nothing Then
            Me.BackgroundImage.Dispose()
            Me.BackgroundImage = Nothing
        End If
        ' Skips Dispose when the form is already disposed, for example by a FormClosed handler.
        If Me.IsDisposed = False Then
            Me.Dispose()
        End If
    End Sub

#End Region
#Region "オーナー違い対応"
    ''' <summary>
    ''' These are codes a caller passes as wOwnerInfo to pick a fixed color scheme when the owner
    ''' matches none of the recognized forms. The default 0 selects neither.
    ''' </summary>
    Private Enum eOWNERINFO As Byte
        ''' <summary>
        ''' 交付_滞在地投票_送付先登録
        ''' </summary>
        ''' <remarks></remarks>
        e交付_滞在地投票_送付先登録 = 1

        ''' <summary>
        ''' 時間別投票状況表
        ''' </summary>
        ''' <remarks></remarks>
        e時間別投票状況表 = 2


    End Enum
    ''' <summary>
    ''' 色の設定
    ''' </summary>
    ''' <param name="cntControl">コントロール</param>
    ''' <remarks></remarks>
    Protected Overridable Sub SetFocusBtnColor(ByRef cntControl As ControlBasisButton, Optional ByRef wOwnerInfo As Byte = 0)
        ' Checks the owner in this order: a FormBasisAccept theme; the owner of an
        ' AcceptSelectList, cast to FormBasisAccept; two forms recognized by Name, whose button
        ' fields are read; a Background owner, only when this form is _22_時間別投票状況; the theme
        ' fields of a 投票用紙交付数. Otherwise wOwnerInfo picks a fixed scheme or this class's own
        ' button fields. Nothing changes when the control or Owner is Nothing.
        If cntControl Is Nothing Then Return
        If Owner Is Nothing Then Return
        Dim accept As FormBasisAccept = Nothing
        If TypeOf Owner Is FormBasisAccept Then
            accept = CType(Me.Owner, FormBasisAccept)
            ' The normal colors come from the owner's theme, so the button matches whichever form
            ' opened this one.
            cntControl.ForeColor = accept.ThemaForeColor
            cntControl.BackColor = accept.ThemaColor

            ' The focus background repeats the normal background, so focusing the button changes
            ' only its text color.
            cntControl.BackFocus = cntControl.BackColor
            cntControl.ForeFocusColor = accept.ThemaFocusColor

        ElseIf TypeOf Owner Is AcceptSelectList Then
            Dim selectlistvall As AcceptSelectList = Nothing
            selectlistvall = CType(Owner, AcceptSelectList)
            ' The theme is read two levels up, from the select list's own Owner cast to
            ' FormBasisAccept.
            accept = CType(selectlistvall.Owner, FormBasisAccept)
            cntControl.ForeColor = accept.ThemaForeColor
            cntControl.BackColor = accept.ThemaColor

            cntControl.BackFocus = cntControl.BackColor
            cntControl.ForeFocusColor = accept.ThemaFocusColor
        ElseIf Owner.Name = "ホスト連携_異動データ取込" Then
            Dim hostForm As ホスト連携_異動データ取込 = Nothing
            hostForm = CType(Owner, ホスト連携_異動データ取込)
            cntControl.ForeColor = hostForm.BUTTON_FORE_COLOR
            cntControl.BackColor = hostForm.BUTTON_BACK_COLOR

            cntControl.BackFocus = cntControl.BackColor
            cntControl.ForeFocusColor = hostForm.BUTTON_FORCUS_FORE_COLOR_BOLD
        ElseIf Owner.Name = "情報修正_二重登録一括" Then
            Dim duplicateForm As 情報修正_二重登録一括 = Nothing
            duplicateForm = CType(Owner, 情報修正_二重登録一括)
            cntControl.ForeColor = duplicateForm.BUTTON_FORE_COLOR
            cntControl.BackColor = duplicateForm.BUTTON_BACK_COLOR

            cntControl.BackFocus = cntControl.BackColor
            cntControl.ForeFocusColor = duplicateForm.BUTTON_FORCUS_FORE_COLOR_BOLD
        ElseIf Owner.Name = "Background" And Me.Name = "_22_時間別投票状況" Then
            Dim backgroundForm As Background = Nothing


            cntControl.ForeColor = Color.White
            cntControl.BackColor = Color.FromArgb(255, 255, 153, 0)

            cntControl.BackFocus = Color.FromArgb(255, 255, 153, 0)
            cntControl.ForeFocusColor = Color.FromArgb(255, 0, 191, 0)
        ElseIf TypeOf Owner Is 投票用紙交付数 Then
            Dim selectlistvall As 投票用紙交付数 = Nothing
            selectlistvall = CType(Owner, 投票用紙交付数)

            cntControl.ForeColor = selectlistvall.THEMABTNFORECOLOR
            cntControl.BackColor = selectlistvall.THEMABTNCOLOR

            cntControl.BackFocus = selectlistvall.THEMABTNCOLOR
            cntControl.ForeFocusColor = selectlistvall.THEMABTNFOCUSCOLOR
        Else
            ' This branch is reached only for owners that none of the checks above recognize.
            ' wOwnerInfo = 1 gives the 送付先登録 scheme and 2 the 時間別投票状況表 scheme. 0 or any other
            ' value falls back to this class's BUTTON_* fields.
            If wOwnerInfo = eOWNERINFO.e交付_滞在地投票_送付先登録 Then
                cntControl.ForeColor = System.Drawing.Color.White
                cntControl.BackColor = Color.FromArgb(255, 248, 78, 107)

                cntControl.BackFocus = Color.FromArgb(255, 248, 78, 107)
                cntControl.ForeFocusColor = System.Drawing.Color.Indigo
            ElseIf wOwnerInfo = eOWNERINFO.e時間別投票状況表 Then
                cntControl.ForeColor = System.Drawing.Color.White
                cntControl.BackColor = Color.FromArgb(255, 255, 153, 0)

                cntControl.BackFocus = Color.FromArgb(255, 255, 153, 0)
                cntControl.ForeFocusColor = Color.FromArgb(255, 0, 191, 0)
            Else
                cntControl.ForeColor = BUTTON_FORE_COLOR
                cntControl.BackColor = BUTTON_BACK_COLOR

                ' This always uses the bold focus text color, whereas Load chooses between the
                ' bold and plain colors by FocusFont.
                cntControl.BackFocus = BUTTON_FORCUS_BACK_COLOR
                cntControl.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR_BOLD
            End If
        End If

    End Sub

    ''' <summary>
    ''' 色の設定
    ''' </summary>
    ''' <param name="cntControl">コントロール</param>
    ''' <remarks></remarks>
    Protected Sub SetFocusCmbColor(ByRef cntControl As ComboBox, Optional ByRef wOwnerInfo As Byte = 0)
        ' Sets only the focus colors of a ControlBasisCombobox; its normal colors stay as Load set
        ' them. Any other ComboBox, a Nothing control or a missing Owner returns without change.
        If Owner Is Nothing Then
            Return
        End If
        If cntControl Is Nothing Then
            Return
        ElseIf Not TypeOf cntControl Is ControlBasisCombobox Then
            Return
        End If

        Dim accept As FormBasisAccept = Nothing
        If TypeOf Owner Is FormBasisAccept Then
            ' Uses the owner's text focus pair, the same pair that SetFocusTxtColor gives text
            ' boxes.
            Dim text As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
            accept = CType(Owner, FormBasisAccept)
            '' 2011/11/29 編集中色変更用追加
            text.BackFocusColor = accept.TextFocusBackColor
            text.ForeFocusColor = accept.TextFocusForeColor
        ElseIf TypeOf Owner Is AcceptSelectList Then
            Dim text As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
            Dim selectlistvall As AcceptSelectList = Nothing
            selectlistvall = CType(Owner, AcceptSelectList)
            accept = CType(selectlistvall.Owner, FormBasisAccept)
            text.BackFocusColor = accept.TextFocusBackColor
            text.ForeFocusColor = accept.TextFocusForeColor
        ElseIf Owner.Name = "Background" And Me.Name = "_22_時間別投票状況" Then
            Dim text As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
            ' These are the same focus colors as the e時間別投票状況表 scheme in SetFocusTxtColor.
            text.BackFocusColor = Color.FromArgb(255, 255, 229, 191)
            text.ForeFocusColor = Color.FromArgb(255, 177, 46, 3)
        ElseIf Owner.Name = "ホスト連携_異動データ取込" Or Owner.Name = "情報修正_二重登録一括" Then

            Dim text As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
            text.BackFocusColor = Color.FromArgb(255, 199, 234, 251)
            text.ForeFocusColor = Color.FromArgb(255, 0, 113, 146)
        ElseIf Owner.Name = "投票用紙交付数" Then
            Dim text As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
            Dim selectlistvall As 投票用紙交付数 = Nothing
            selectlistvall = CType(Owner, 投票用紙交付数)

            text.BackFocusColor = selectlistvall.FOCUSTEXTBACKCOLOR
            text.ForeFocusColor = selectlistvall.FOCUSTEXTFORECOLOR
        Else

            ' Only code 1 has a combo scheme. Code 2 and every other value leave the combo's
            ' colors unchanged.
            If wOwnerInfo = eOWNERINFO.e交付_滞在地投票_送付先登録 Then
                Dim text As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
                text.BackFocusColor = Color.FromArgb(255, 245, 147, 147)
                text.ForeFocusColor = Color.FromArgb(255, 171, 40, 62)
            End If

        End If
    End Sub
    ''' <summary>
    ''' 色の設定
    ''' </summary>
    ''' <param name="cntControl">コントロール</param>
    ''' <remarks></remarks>
    Protected Sub SetFocusTxtColor(ByRef cntControl As TextBox, Optional ByRef wOwnerInfo As Byte = 0)
        If cntControl Is Nothing Then
            Return
        End If

        If Owner Is Nothing Then
            Return
        End If

        ' Only the four custom text box types pass this test. Each branch below then casts to
        ' ControlBasisTextbox and sets focus colors through that type.
        If Not (TypeOf cntControl Is ControlBasisTextbox Or TypeOf cntControl Is ControlBasisTextboxDate Or TypeOf cntControl Is ControlBasisTextboxNumberOnly Or TypeOf cntControl Is ControlBasisTextboxCodeOnly) Then
            Return
        End If

        Dim accept As FormBasisAccept = Nothing
        If TypeOf Owner Is FormBasisAccept Then
            '色の設定
            Dim text As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
            accept = CType(Owner, FormBasisAccept)
            '' 2011/11/29 編集中色変更用追加
            text.BackFocusColor = accept.TextFocusBackColor
            text.ForeFocusColor = accept.TextFocusForeColor
        ElseIf TypeOf Owner Is AcceptSelectList Then
            '' 2011/11/29 編集中色変更用追加
            Dim text As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
            Dim selectlistvall As AcceptSelectList = Nothing
            selectlistvall = CType(Owner, AcceptSelectList)
            accept = CType(selectlistvall.Owner, FormBasisAccept)
            text.BackFocusColor = accept.TextFocusBackColor
            text.ForeFocusColor = accept.TextFocusForeColor
        ElseIf Owner.Name = "ホスト連携_異動データ取込" Or Owner.Name = "情報修正_二重登録一括" Then
            Dim text As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
            text.BackFocusColor = Color.FromArgb(255, 199, 234, 251)
            text.ForeFocusColor = Color.FromArgb(255, 0, 113, 146)

        ElseIf Owner.Name = "投票用紙交付数" Then
            Dim text As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
            Dim selectlistvall As 投票用紙交付数 = Nothing
            selectlistvall = CType(Owner, 投票用紙交付数)

            text.BackFocusColor = selectlistvall.FOCUSTEXTBACKCOLOR
            text.ForeFocusColor = selectlistvall.FOCUSTEXTFORECOLOR
        Else
            If wOwnerInfo = eOWNERINFO.e交付_滞在地投票_送付先登録 Then
                '' 2011/11/29 編集中色変更用追加
                Dim text As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
                ' Only the 送付先登録 scheme also resets the normal colors. The other branches set
                ' focus colors alone.
                text.BackColor = Color.White
                text.ForeColor = Color.Black

                text.BackFocusColor = Color.FromArgb(255, 245, 147, 147)
                text.ForeFocusColor = Color.FromArgb(255, 171, 40, 62)
            ElseIf wOwnerInfo = eOWNERINFO.e時間別投票状況表 Then
                Dim text As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
                text.BackFocusColor = Color.FromArgb(255, 255, 229, 191)
                text.ForeFocusColor = Color.FromArgb(255, 177, 46, 3)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 色の設定
    ''' </summary>
    ''' <param name="cntControl">コントロール</param>
    ''' <remarks></remarks>
    Protected Sub SetFocusListColor(ByRef cntControl As ListBox)
        ' Narrower than the other SetFocus methods. Only a FormBasisAccept owner sets list focus
        ' colors, there is no owner-code parameter, and any other owner leaves the list unchanged.
        Dim accept As FormBasisAccept = Nothing
        Dim selectlistvall As AcceptSelectList = Nothing

        If Not Owner Is Nothing Then
            If TypeOf Owner Is FormBasisAccept Then
                '' 2011/11/29 編集中色変更用追加
                accept = CType(Owner, FormBasisAccept)

                If Not cntControl Is Nothing Then
                    Dim text As ControlBasisListbox = CType(cntControl, ControlBasisListbox)
                    text.BackFocusColor = accept.TextFocusBackColor
                    text.ForeFocusColor = accept.TextFocusForeColor
                End If
            End If
        End If
    End Sub

#End Region
#Region " フォームへのイベント追加 "
    ''' <summary>
    ''' フォームクローズ
    ''' </summary>
    ''' <param name="sender">送信元のオブジェクト</param>
    ''' <param name="e">帳票フォームクローズのイベント引数</param>
    ''' <remarks></remarks>
    Private Sub 帳票_Basis_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' While a background save runs, the form is hidden and the thread polls every 500 ms. The
        ' close, and the self-dispose in OnFormClosed, therefore wait for the copy to end.
        If Me.SavePrinted.IsBusy = True Then

            Me.Hide()

            While Me.SavePrinted.IsBusy = True
                System.Threading.Thread.Sleep(500) ' 0.5sec
                ' DoEvents keeps the UI thread pumping messages while it waits, so the worker's
                ' completion can be delivered and IsBusy can turn False.
                System.Windows.Forms.Application.DoEvents()
            End While
        End If
    End Sub

    ''' <summary>
    ''' 帳票フォーム ロード
    ''' </summary>
    ''' <param name="sender">送信元のオブジェクト</param>
    ''' <param name="e">帳票フォームロードのイベント引数</param>
    ''' <remarks></remarks>
    Private Sub 帳票_Basis_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Layout stays suspended while colors and handlers are applied, so the form lays out once
        ' at ResumeLayout.
        SuspendLayout()

        '最大で５階層までのコントロールを探索してキー・フォーカス設定を行う
        setStateControlKeyFocus(Me.Controls.OfType(Of Control)(), 5)

        ' The overridable subclass hook runs first, then the private default, which is empty.
        AddLogHandlers()
        AddLogHandlersDefault()

        ResumeLayout()
    End Sub

    ''' <summary>
    ''' 画面上のコントロールに対してログハンドラーを追加する
    ''' </summary>
    Protected Overridable Sub AddLogHandlers()

    End Sub

    ''' <summary>
    ''' 画面上のコントロールに対してデフォルトのログハンドラーを追加する
    ''' </summary>
    Private Sub AddLogHandlersDefault()
    End Sub

#Region "●●● FOCUS計調整"
    ''' <summary>
    ''' 各コンポーネント（子：子：子・・・）に対して色の一斉設定を行う
    ''' </summary>
    ''' <param name="controls">調査対象のコントロール・コレクション</param>
    Private Sub setStateControlKeyFocus(ByVal controls As IEnumerable(Of Control), Optional ByVal depth As Integer = 0)

        ' Colors each control by type, then recurses into its children while depth is above zero.
        ' With depth 5 from Load, the form's direct children and five further levels below them
        ' are colored, six levels in all. The default depth 0 colors only the given collection.
        For Each ctrl As Control In controls
            If TypeOf (ctrl) Is ControlBasisButton Then
                Button_setStateControlKeyFocus(CType(ctrl, ControlBasisButton))
            End If
            If TypeOf (ctrl) Is ControlBasisCombobox Then
                ComboBox_setStateControlKeyFocus(CType(ctrl, ControlBasisCombobox))
            End If
            ' Or, not OrElse, so all four TypeOf checks run. Any match is colored through the cast
            ' to ControlBasisTextbox.
            If TypeOf (ctrl) Is ControlBasisTextbox _
                Or TypeOf (ctrl) Is ControlBasisTextboxDate _
                Or TypeOf (ctrl) Is ControlBasisTextboxCodeOnly _
                Or TypeOf (ctrl) Is ControlBasisTextboxNumberOnly Then

                TextBox_setStateControlKeyFocus(CType(ctrl, ControlBasisTextbox))
            End If
            If TypeOf (ctrl) Is ControlBasisListbox Then
                ListBox_setStateControlKeyFocus(CType(ctrl, ControlBasisListbox))
            End If

            '子のコントロールにアクセス
            If depth > 0 AndAlso ctrl.Controls.Count > 0 Then
                ' OfType(Of Control) turns the ControlCollection into the IEnumerable this method
                ' takes.
                setStateControlKeyFocus(ctrl.Controls.OfType(Of Control), depth - 1)
            End If
        Next


    End Sub
    ''' <summary>
    ''' The focused text color depends on FocusFont. Bold gives BUTTON_FORCUS_FORE_COLOR_BOLD; a
    ''' regular font or no FocusFont gives BUTTON_FORCUS_FORE_COLOR.
    ''' </summary>
    Private Sub Button_setStateControlKeyFocus(ByVal wControl As ControlBasisButton)

        wControl.BackColor = BUTTON_BACK_COLOR
        wControl.ForeColor = BUTTON_FORE_COLOR
        wControl.BackFocus = BUTTON_FORCUS_BACK_COLOR
        If wControl.FocusFont Is Nothing Then
            wControl.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
        Else
            If wControl.FocusFont.Bold Then
                wControl.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR_BOLD
            Else
                wControl.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
            End If
        End If

    End Sub
    ''' <summary>
    ''' Combo, text and list boxes share one scheme: TEXT_* for normal colors and TEXT_FORCUS_* for
    ''' focus colors.
    ''' </summary>
    Private Sub ComboBox_setStateControlKeyFocus(ByVal wControl As ControlBasisCombobox)
        wControl.BackColor = TEXT_BACK_COLOR
        wControl.ForeColor = TEXT_FORE_COLOR
        wControl.BackFocusColor = TEXT_FORCUS_BACK_COLOR
        wControl.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
    End Sub
    Private Sub TextBox_setStateControlKeyFocus(ByVal wControl As ControlBasisTextbox)
        wControl.BackColor = TEXT_BACK_COLOR
        wControl.ForeColor = TEXT_FORE_COLOR
        wControl.BackFocusColor = TEXT_FORCUS_BACK_COLOR
        wControl.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
    End Sub
    Private Sub ListBox_setStateControlKeyFocus(ByVal wControl As ControlBasisListbox)

        wControl.BackColor = TEXT_BACK_COLOR
        wControl.ForeColor = TEXT_FORE_COLOR
        wControl.BackFocusColor = TEXT_FORCUS_BACK_COLOR
        wControl.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
    End Sub

#End Region

#End Region

#Region " アクセスEXEを起動して印刷 "
    ''' <summary>
    ''' アクセスEXEを起動して印刷
    ''' </summary>
    ''' <param name="ReportName">印刷するレポート名</param>
    ''' <param name="PrintMode">印刷モード</param>
    ''' <param name="PrintCount">印刷部数</param>
    ''' <returns>成否(TRUE:成功、False:失敗)</returns>
    ''' <remarks></remarks>
    Protected Function AcPrint( _
            ByVal ReportName As String _
            , ByVal PrintMode As Short _
            , Optional ByVal PrintCount As Short = 1 _
    ) As Boolean
        ' Forwards with an empty file name and LblFlg False. PrintCount defaults to one copy.
        Return AcPrint(ReportName, PrintMode, PrintCount, String.Empty, False)
    End Function

    ''' <summary>
    ''' Hands the print to アクセスレポート印刷.AcPrint and returns its success flag unchanged.
    ''' </summary>
    Protected Function AcPrint( _
            ByVal ReportName As String _
            , ByVal PrintMode As Short _
            , ByVal PrintCount As Short _
            , ByVal FileName As String _
            , Optional ByVal LblFlg As Boolean = False _
    ) As Boolean

        '印刷
        AcPrint = アクセスレポート印刷.AcPrint(ReportName, PrintMode, PrintCount, FileName, LblFlg)

        If AcPrint = True Then
            If AppGlobal.System.XLSPrevToSave = False Then
            Else
            End If
        End If

        '終了
        Return AcPrint
    End Function

#End Region

#Region "Forecel起動"

    ''' <summary>
    ''' When SaveMode is False, it first prints or previews through ExcelPrint. It then turns
    ''' SaveMode on only when PrevMode equals AppGlobal.System.XLSPrevToSave; for example, PrevMode
    ''' True with XLSPrevToSave True still opens the dialog. A True SaveMode skips printing and goes
    ''' straight to the save dialog.
    ''' </summary>
    Protected Sub ShowExcelFile(ByVal PrevMode As Boolean, _
                             ByVal SaveMode As Boolean, _
                             ByVal XLSName As String, _
                             ByVal rep_name As String)
        If SaveMode = False Then
            アクセスレポート印刷.ExcelPrint(PrevMode, XLSName)
            SaveMode = (PrevMode = AppGlobal.System.XLSPrevToSave)
            Windows.Forms.Application.DoEvents()
        End If

        If SaveMode = True Then
            Me.SaveDlg.Title = "ファイル出力先の選択"
            Me.SaveDlg.Filter = "Excelファイル(*.xls)|*.xls|すべてのファイル(*.*)|*.*"
            Me.SaveDlg.FilterIndex = 1
            Me.SaveDlg.FileName = rep_name & ".xlsx"
            ' Only OK starts the background copy. A cancelled dialog leaves XLSName where it is.
            If Me.SaveDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                SaveExcel(XLSName)
            End If
        End If

    End Sub
#End Region
#Region "EXCEL帳票"

    ''' <summary>
    ''' ExcelMode用の帳票保存ルーチン<para/>
    ''' 変換後のエクセルファイルを、保存ダイアログで指定されたファイルへバックグラウンドでコピーする
    ''' </summary>
    ''' <param name="XLSName">Excelファイル名</param>
    ''' <remarks></remarks>
    Protected Sub SaveExcel(ByVal XLSName As String)
        ' ===============
        ' 事前データの取得
        ' ===============

        If XLSName.Trim() = "" Then
            ' A blank or whitespace-only name stops here, before any worker starts. Trim requires
            ' XLSName to be non-Nothing.
            Exit Sub
        End If

        ' RunWorkerAsync takes a single argument, so the source, the destination chosen in SaveDlg
        ' and needZip are bundled into one object. RunWorkerAsync throws if the worker is still
        ' busy with an earlier save.
        Dim Args As New SaveFileOption()
        Args.outputFile = XLSName
        Args.distFile = SaveDlg.FileName
        Args.needZip = False
        Me.SavePrinted.RunWorkerAsync(Args)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread from DoWork. It copies outputFile over distFile and then deletes
    ''' outputFile. It returns silently when outputFile is empty or names neither a file nor a
    ''' directory. Exceptions from the copy or delete reach RunWorkerCompleted as e.Error.
    ''' </summary>
    Protected Overridable Sub SavePrintedFile(ByVal outputFile As String, ByVal distFile As String, ByVal needZip As Boolean)
        If String.IsNullOrEmpty(outputFile) Then
            Return
        End If

        Dim fileExists As Boolean = File.Exists(outputFile)
        Dim dirExists As Boolean = Directory.Exists(outputFile)

        If Not (fileExists Or dirExists) Then
            Return
        End If

        Dim sourceObject As String = outputFile
        If needZip Then
            If fileExists Then
                '今後 zip に対応する時は、単体ファイルであれば error なしで zip し、
                'source をそれに差し替えることで 下の File.Copy を有効にする
            End If

        End If

        '指定したファイルに保存
        File.Copy(sourceObject, distFile, True)  '上書き
        If needZip Then
            File.Delete(sourceObject)
        End If

        '出力元のファイルを削除する
        File.Delete(outputFile)

    End Sub

#Region "帳票を保存する"

    ''' <summary>
    ''' Runs on the UI thread after DoWork. A copy error is logged with this form's Text, and
    ''' SaveReportComplete is skipped for an error or a cancellation.
    ''' </summary>
    Private Sub SavePrinted_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles SavePrinted.RunWorkerCompleted

        If e.Error IsNot Nothing Then
            OnlyOutputError(AppGlobal.User, Text & " 帳票バックグラウンド保存でエラーが発生しました", e.Error, "")
            Return
        End If
        If e.Cancelled Then
            'キャンセルされた
            Return
        End If
        SaveReportComplete()

    End Sub

    ''' <summary>
    ''' Subclasses override this hook; it is called only after a copy finished without error or
    ''' cancellation.
    ''' </summary>
    Protected Overridable Sub SaveReportComplete()
        'オーバーライド専用
    End Sub

    ''' <summary>
    ''' Does nothing unless the argument is a SaveFileOption. The same argument is returned as
    ''' e.Result.
    ''' </summary>
    Private Sub SavePrinted_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles SavePrinted.DoWork
        If e.Argument IsNot Nothing Then
            Dim args As SaveFileOption = TryCast(e.Argument, SaveFileOption)
            If args IsNot Nothing Then
                SavePrintedFile(args.outputFile, args.distFile, args.needZip)
                e.Result = e.Argument
            End If
        End If
    End Sub

    ''' <summary>
    ''' Carries the worker's arguments: outputFile is the file to copy and then delete, and distFile
    ''' is the destination picked in SaveDlg.
    ''' </summary>
    Protected Class SaveFileOption
        Public Property outputFile As String
        Public Property distFile As String
        Public Property needZip As Boolean
    End Class

#End Region

#End Region

End Class
