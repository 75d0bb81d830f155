''' <summary>
''' Base form that styles its controls and draws a background image. On load it calls SetWindowSize
''' with 900 by 600 and loads a PNG from the Image\Menu folder under the startup path, choosing the
''' file by system kind. As controls are added, each one is colored by its exact type, and panels
''' and group boxes pass the coloring to their direct children. On close, the loaded image is
''' disposed.
''' </summary>
Public Class 帳票メニュー_Basis

#Region "共通定数"
	Public TEXT_BACK_COLOR As Color = Color.White
	Public TEXT_FORE_COLOR As Color = Color.Black
	Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFD1FDF0)
	Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF3CA47D)
	Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF33CC99)
	Public BUTTON_FORE_COLOR As Color = Color.White
	''' <summary>
	''' Same color as the normal button background, so a focused button keeps its background and
	''' only its text color changes.
	''' </summary>
	Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
	Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF003333)
	Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.FromArgb(&HFFFF0099)
#End Region

#Region "定数定義"
	Private Const CLIANT_WIDTH As Integer = 900
	Private Const CLIANT_HEIGHT As Integer = 600
	Private Const IMAGE_DIRECTORY As String = "Image"
	Private Const IMAGE_DIRECTORY_SUB As String = "Menu"
	Private Const IMAGE_FILE_EXT As String = ".png"
	Private Const IMAGE_FILE_BACKGROUND As String = "Back5"
	Private Const IMAGE_FILE_BACKGROUND_投票履歴管理 As String = "BackTRK5"
#End Region

#Region "イベント処理"
	''' <summary>
	''' コントロールイベント：フォーム加算
	''' </summary>
	''' <param name="e">イベントパラメータ</param>
	Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
		MyBase.OnControlAdded(e)

		Dim tp As Type = e.Control.GetType

		' Exact type checks, so subclasses of Panel or GroupBox are colored themselves rather than
		' their children. Only children already inside the container are colored, one level deep.
		If tp Is GetType(Panel) Or tp Is GetType(GroupBox) Then
			For i As Integer = 0 To e.Control.Controls.Count - 1
				Call setColor(e.Control.Controls.Item(i))
			Next
		Else
			Call setColor(e.Control)
		End If
	End Sub

	''' <summary>
	''' コントロールイベント：フォームクローズ
	''' </summary>
	''' <param name="e">イベントパラメータ</param>
	Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
		MyBase.OnFormClosed(e)

		'リソースの廃棄
		If Not (Me.BackgroundImage Is Nothing) Then
			' Image.FromFile keeps the file open until the image is disposed, so it is released
			' here before the reference is cleared.
			Me.BackgroundImage.Dispose()
			Me.BackgroundImage = Nothing
		End If
	End Sub

	''' <summary>
	''' コントロールイベント：フォームロード
	''' </summary>
	''' <param name="e">イベントパラメータ</param>
	Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
		MyBase.OnLoad(e)

		'フォームのサイズを設定する
		Call SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)

		'パスの設定
		Dim strPathDir As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
																										System.IO.Path.Combine(IMAGE_DIRECTORY, _
																										IMAGE_DIRECTORY_SUB))
		'ファイル名の設定
		Dim strImageFile As String = IMAGE_FILE_BACKGROUND & IMAGE_FILE_EXT
		' Only the TRK kind switches to BackTRK5.png. Every other kind uses Back5.png, for example
		' StartupPath\Image\Menu\Back5.png.
		Select Case AppGlobal.System.SystemKind
			Case SystemKindKind.TRK
				strImageFile = IMAGE_FILE_BACKGROUND_投票履歴管理 & IMAGE_FILE_EXT
		End Select

		'背景画像の読込
		Try
			Me.BackgroundImage = System.Drawing.Image.FromFile(System.IO.Path.Combine(strPathDir, strImageFile))
		Catch ex As Exception
			' A missing or unreadable image leaves the form with no background instead of stopping
			' the load.
			Me.BackgroundImage = Nothing
		End Try
	End Sub

#End Region

#Region "内部関数"
	''' <summary>
	''' コントロールカラー設定
	''' </summary>
	''' <param name="cntControl">コントロールオブジェクト</param>
	''' <remarks>コントロールに色を設定する。</remarks>
	Private Sub setColor(ByRef cntControl As Windows.Forms.Control)
		Dim tp As Type = cntControl.GetType

		' Exact type comparison, so a class derived from ControlBasisButton is not matched here
		' and gets no colors.
		If tp Is GetType(ControlBasisButton) Then
			With DirectCast(cntControl, ControlBasisButton)
				.BackColor = BUTTON_BACK_COLOR
				.ForeColor = BUTTON_FORE_COLOR
				.BackFocus = BUTTON_FORCUS_BACK_COLOR

				' With no focus font, or one that is not bold, the normal focus text color is
				' used. A bold focus font gets the stronger bold color.
				If .FocusFont Is Nothing Then
					.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
				Else
					If .FocusFont.Bold Then
						.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR_BOLD
					Else
						.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
					End If
				End If
			End With
		ElseIf tp Is GetType(ControlBasisCombobox) Then
			With DirectCast(cntControl, ControlBasisCombobox)
				.BackColor = TEXT_BACK_COLOR
				.ForeColor = TEXT_FORE_COLOR
				.BackFocusColor = TEXT_FORCUS_BACK_COLOR
				.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
			End With
		ElseIf tp Is GetType(ControlBasisListbox) Then
			With DirectCast(cntControl, ControlBasisListbox)
				.BackColor = TEXT_BACK_COLOR
				.ForeColor = TEXT_FORE_COLOR
				.BackFocusColor = TEXT_FORCUS_BACK_COLOR
				.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
			End With
		ElseIf tp Is GetType(ControlBasisTextbox) Or _
			tp Is GetType(ControlBasisTextboxDate) Or _
			tp Is GetType(ControlBasisTextboxCodeOnly) Or _
			tp Is GetType(ControlBasisTextboxNumberOnly) Then

			' All four textbox types are cast to ControlBasisTextbox, so the date, code and number
			' variants must derive from it or DirectCast throws.
			With DirectCast(cntControl, ControlBasisTextbox)
				.BackColor = TEXT_BACK_COLOR
				.ForeColor = TEXT_FORE_COLOR
				.BackFocusColor = TEXT_FORCUS_BACK_COLOR
				.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
			End With

		End If
	End Sub
#End Region

End Class
