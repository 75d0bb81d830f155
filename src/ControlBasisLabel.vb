''' <summary>
''' 基本のVB.net のLabelクラス
''' </summary>
Public Class ControlBasisLabel
    Inherits System.Windows.Forms.Label
    Implements IControlFitFont

    ''' <summary>
    ''' mFontBasis holds the unshrunk font found on this label or an ancestor; mFitFont is the last
    ''' shrunk font this label created and disposes when it replaces it.
    ''' </summary>
    Private mUseFitFont As Boolean = False
    Private mFontBasis As System.Drawing.Font = Nothing
    Private mFitFont As System.Drawing.Font = Nothing

    ''' <summary>
    ''' Shadows is not an override, so assigning Text through a base Label reference skips the font
    ''' refit.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            setFont()
        End Set
    End Property

    Public Property UseFitFont() As Boolean Implements IControlFitFont.UseFitFont
        Get
            Return mUseFitFont
        End Get
        Set(ByVal value As Boolean)
            mUseFitFont = value
            setFont()
        End Set
    End Property

    Private Function getFitBaseFont() As Drawing.Font
        Dim fontBasis As System.Drawing.Font = Nothing
        Dim ctrl As System.Windows.Forms.Control = Me
        ' The shrunk font set by setFont is not a basis; keep the previous basis.
        If mFitFont IsNot Nothing AndAlso Me.Font Is mFitFont Then Return mFontBasis
        ' Walks up the parents while the font equals Control.DefaultFont, stopping at the first
        ' control with its own font or at the top control.
        While fontBasis Is Nothing
            If ctrl.Font.Equals(Control.DefaultFont) Then
                ' 変更されていない場合はそれぞれに設定されているか、デフォルト値となる
                If ctrl.Parent Is Nothing Then
                    fontBasis = ctrl.Font
                Else
                    ctrl = ctrl.Parent
                End If
            Else
                fontBasis = ctrl.Font
            End If
        End While
        Return fontBasis
    End Function

    Private Sub setFont()
        mFontBasis = getFitBaseFont()
        ' 基本を設定
        If mUseFitFont Then
            ' Blank or whitespace-only text cannot be measured usefully, so the basis font is used
            ' as is.
            If String.IsNullOrEmpty(Me.Text) OrElse Me.Text.Trim.Length < 1 Then ' 文字列が１文字以上の時、フォント調整する
                MyBase.Font = mFontBasis
            Else
                Dim g As System.Drawing.Graphics = Me.CreateGraphics
                Dim textSize As System.Drawing.SizeF = g.MeasureString(Me.Text, mFontBasis)
                g.Dispose()
                ' The font is scaled by the width ratio; for example, a 12pt basis whose text
                ' measures 200px in a 150px client area becomes 12 × 150 / 200 = 9pt.
                If textSize.Width <= Me.ClientRectangle.Width Then
                    ' 問題なしなのでOK
                    MyBase.Font = mFontBasis
                Else
                    ' 文字幅の方が広いので縮める
                    Dim sizeNew As New System.Drawing.Font(mFontBasis.FontFamily, mFontBasis.Size * (Me.ClientRectangle.Width / textSize.Width), mFontBasis.Unit)
                    ' The new font is assigned before the old one is disposed, so the label never
                    ' holds a disposed font.
                    Dim oldFit As System.Drawing.Font = mFitFont
                    MyBase.Font = sizeNew
                    mFitFont = sizeNew
                    If oldFit IsNot Nothing Then oldFit.Dispose()
                End If
            End If
        Else
            MyBase.Font = mFontBasis
        End If
    End Sub
End Class
