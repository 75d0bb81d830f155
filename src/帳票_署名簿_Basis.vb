' Gives signature-list forms a base that colors custom buttons, combo boxes, list boxes and text
' boxes as each control is added, using this class's public color fields. OnControlAdded passes
' the direct children of a Panel or GroupBox, or any other control itself, to setColor. setColor
' matches the exact runtime type and sets normal and focus colors. On close, the background image
' is released before the base raises FormClosed.
Option Explicit On
Option Strict On

Public Class 帳票_署名簿_Basis
    Inherits Mirenia.FormBasisContents

    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = System.Drawing.Color.FromArgb(255, 209, 253, 240)
    Public TEXT_FORCUS_FORE_COLOR As Color = System.Drawing.Color.FromArgb(255, 60, 164, 125)

    ''' <summary>
    ''' Buttons here use their own background and a yellow focused text color, distinct from
    ''' 帳票_Basis. BUTTON_FORCUS_BACK_COLOR copies this value at initialization, so focus changes
    ''' only the text color.
    ''' </summary>
    Public BUTTON_BACK_COLOR As Color = System.Drawing.Color.FromArgb(255, 255, 153, 0)
    Public BUTTON_FORE_COLOR As Color = Color.White
    Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.Yellow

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
#Region "署名簿フォーム(Basis）の表示"
    ''' <summary>
    ''' コントロール追加時に色を設定する
    ''' </summary>
    ''' <param name="e">イベントデータを格納している<see cref="EventArgs"/></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnControlAdded(e As System.Windows.Forms.ControlEventArgs)
        ' Only one level is examined. Children of a Panel or GroupBox are colored, but containers
        ' nested inside them are not, nor are controls added to a container after it joins the
        ' form. The colors are read as each control arrives, so later changes to the fields do not
        ' recolor it.
        MyBase.OnControlAdded(e)
        Select Case e.Control.GetType
            ' Type equality is exact, so a class derived from Panel or GroupBox goes to Case Else
            ' and is passed to setColor itself.
            Case GetType(Panel), GetType(GroupBox)
                For i As Integer = 0 To e.Control.Controls.Count - 1
                    setColor(e.Control.Controls(i))
                Next 'i
            Case Else
                setColor(e.Control)
        End Select
    End Sub
    ''' <summary>
    ''' クローズ後
    ''' </summary>
    ''' <param name="e">フォームクローズのイベントデータを格納している<see cref="FormClosedEventArgs"/> --ここでは使用しない</param>
    ''' <remarks></remarks>

    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        ' Unlike 帳票_Basis, the form is not disposed here. The image is released before the base
        ' raises FormClosed, so FormClosed handlers see no BackgroundImage.
        If Me.BackgroundImage IsNot Nothing Then
            Me.BackgroundImage.Dispose()
            Me.BackgroundImage = Nothing
        End If
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>
    ''' コントロールの色設定
    ''' </summary>
    ''' <param name="cntControl">コントロール</param>
    ''' <remarks></remarks>
    Private Sub setColor(ByRef cntControl As Control)
        ' Matches the exact runtime type through GetType, so a control derived from one of these
        ' types is left uncolored. The four text box types share the cast to ControlBasisTextbox.
        Select Case cntControl.GetType
            Case GetType(ControlBasisButton)
                Dim btnCntrls As ControlBasisButton = DirectCast(cntControl, ControlBasisButton)
                btnCntrls.BackColor = BUTTON_BACK_COLOR
                btnCntrls.ForeColor = BUTTON_FORE_COLOR
                btnCntrls.BackFocus = BUTTON_FORCUS_BACK_COLOR
                btnCntrls.ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
            Case GetType(ControlBasisCombobox)
                Dim txtCntrls As ControlBasisCombobox = DirectCast(cntControl, ControlBasisCombobox)
                txtCntrls.BackColor = TEXT_BACK_COLOR
                txtCntrls.ForeColor = TEXT_FORE_COLOR
                txtCntrls.BackFocusColor = TEXT_FORCUS_BACK_COLOR
                txtCntrls.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
            Case GetType(ControlBasisListbox)
                Dim txtCntrls As ControlBasisListbox = DirectCast(cntControl, ControlBasisListbox)
                txtCntrls.BackColor = TEXT_BACK_COLOR
                txtCntrls.ForeColor = TEXT_FORE_COLOR
                txtCntrls.BackFocusColor = TEXT_FORCUS_BACK_COLOR
                txtCntrls.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
            Case GetType(ControlBasisTextbox),
                    GetType(ControlBasisTextboxDate),
                    GetType(ControlBasisTextboxCodeOnly),
                    GetType(ControlBasisTextboxNumberOnly)
                Dim txtCntrls As ControlBasisTextbox = DirectCast(cntControl, ControlBasisTextbox)
                txtCntrls.BackColor = TEXT_BACK_COLOR
                txtCntrls.ForeColor = TEXT_FORE_COLOR
                txtCntrls.BackFocusColor = TEXT_FORCUS_BACK_COLOR
                txtCntrls.ForeFocusColor = TEXT_FORCUS_FORE_COLOR
        End Select
    End Sub

#End Region


End Class
