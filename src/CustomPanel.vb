' A panel that draws its own single-line border in a chosen color and width. When BorderStyle is
' FixedSingle, the base panel is given no border and OnPaint draws four rectangles along the
' client area's edges with a pen of the set width. Any other style is passed to the base panel
' unchanged.
Option Explicit On 

Imports System.Windows.Forms
Imports System.Drawing

Public Class CustomPanel
    Inherits Panel

    Private mBorderColor As Color = System.Drawing.Color.Black
    Private mBorderWidth As Integer = 1
    ''' <summary>
    ''' Holds the style as requested, which differs from the base style when it is FixedSingle.
    ''' </summary>
    Private mBorderStyle As BorderStyle


    Public Sub New()
        MyBase.New()
        ' Passes the base panel's starting style through the shadowed setter so mBorderStyle
        ' starts equal to it.
        Me.BorderStyle = MyBase.BorderStyle
    End Sub
    Public Shadows Property BorderColor() As Color
        Set(ByVal value As Color)
            mBorderColor = value
        End Set
        Get
            Return mBorderColor
        End Get
    End Property
    Public Shadows Property BorderWidth() As Integer
        Set(ByVal value As Integer)
            ' Values below 1 are raised to 1, so a width of 0 or less still draws a one-pixel
            ' border.
            If value < 1 Then value = 1
            mBorderWidth = value
        End Set
        Get
            Return mBorderWidth
        End Get
    End Property
    Public Shadows Property BorderStyle() As BorderStyle
        Set(ByVal value As BorderStyle)
            mBorderStyle = value
            ' The base border is switched off so it does not draw a second frame under the custom
            ' one.
            If mBorderStyle = BorderStyle.FixedSingle Then
                MyBase.BorderStyle = BorderStyle.None
            Else
                MyBase.BorderStyle = value
            End If
        End Set
        Get
            Return mBorderStyle
        End Get
    End Property
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If mBorderStyle <> BorderStyle.FixedSingle Then Return
        Dim _pen As New Pen(mBorderColor, mBorderWidth)
        ' With an odd width the edges start one pixel above and left of the client origin. Width 3
        ' gives w = 1, so X = -1, while width 2 gives w = 0.
        Dim w As Integer = mBorderWidth Mod 2
        Dim X As Integer = Me.ClientRectangle.X - w
        Dim Y As Integer = Me.ClientRectangle.Y - w
        ' R and B are where the right and bottom strips start, one border width in from the edge.
        ' For a client area 100 wide with width 2, R = 98.
        Dim R As Integer = Me.ClientRectangle.X + Me.ClientRectangle.Width - mBorderWidth
        Dim B As Integer = Me.ClientRectangle.Y + Me.ClientRectangle.Height - mBorderWidth
        Dim _width As Integer = Me.ClientRectangle.Width
        Dim _height As Integer = Me.ClientRectangle.Height

        ' Draws the top, right, bottom and left strips in that order.
        e.Graphics.DrawRectangle(_pen, X, Y, _width, mBorderWidth)
        e.Graphics.DrawRectangle(_pen, R, Y, mBorderWidth, _height)
        e.Graphics.DrawRectangle(_pen, X, B, _width, mBorderWidth)
        e.Graphics.DrawRectangle(_pen, X, Y, mBorderWidth, _height)
        _pen.Dispose()
    End Sub
End Class
