' Grid cell that keeps a Color in mColor while the grid sees it as text. GetValue returns six hex
' digits, or COLOR_EMPTY_TEXT when no color is set. SetValue, Value and Color all pass through
' setColorValue, which turns Nothing, a Color, a hex string or an integer from 0 to FFFFFF into an
' opaque color or Color.Empty. setCellDisplay then paints the fore and back colors alike, so the
' hex text is hidden inside a color swatch.
Option Compare Text
Imports System.Windows.Forms
Imports System.Drawing
Public Class ControlEditDataGridColorButtonCell
    Inherits DataGridViewButtonCell
    Private Const COLOR_EMPTY_TEXT As String = "(未設定)"
    Private mColor As Color = Color.Empty
    '''<summary>コンストラクタ</summary>
    Public Sub New()
        MyBase.New()
        ' This goes through the overridden SetValue: the placeholder text parses to no color, so a
        ' new cell starts empty.
        MyBase.SetValue(-1, COLOR_EMPTY_TEXT)
    End Sub
    '''<summary>セル値。色を格納する。</summary>
    Public Shadows Property Value() As Object
        Get
            Return mColor
        End Get
        Set(ByVal value As Object)
            setColorValue(value)
        End Set
    End Property
    '''<summary>色を取得/設定する</summary>
    Public Property Color() As Color
        Get
            Return mColor
        End Get
        Set(ByVal value As Color)
            setColorValue(value)
        End Set
    End Property
    '''<summary>色を(000000-FFFFFF)形式の文字列で取得する。色が未設定の場合は空文字を返す。</summary>
    Public ReadOnly Property ColorText() As String
        Get
            If Not mColor.Equals(Color.Empty) Then
                ' Subtracting the negative Integer literal &HFF000000 removes the alpha byte.
                ' Example: opaque blue has ToArgb -16776961, which becomes 255, giving "ff" padded
                ' to "0000ff".
                Return Convert.ToString(mColor.ToArgb() - &HFF000000, 16).PadLeft(6, "0"c)
            End If
            Return String.Empty
        End Get
    End Property
    '''<summary>セル値を取得する。</summary>
    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        Dim strColor As String = Me.ColorText
        If String.IsNullOrEmpty(strColor) Then
            strColor = COLOR_EMPTY_TEXT
        End If
        Return strColor
    End Function
    '''<summary>セル値を設定する。</summary>
    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        setColorValue(value)
        ' mColor is updated first, then the base class stores the raw value.
        Return MyBase.SetValue(rowIndex, value)
    End Function
    '''<summary>パラメーターで与えられた色の値を反映する。不正な値はEmpty</summary>
    Private Sub setColorValue(ByVal value As Object)
        If value Is Nothing Then
            mColor = Color.Empty
            setCellDisplay()
        ElseIf TypeOf value Is Color Then
            mColor = DirectCast(value, Color)
            ' Colors with alpha below 255 are made opaque; Color.Empty has alpha 0 and is kept as
            ' the no-color mark.
            If mColor.A < 255 And Not mColor.Equals(Color.Empty) Then
                mColor = Color.FromArgb(255, mColor.R, mColor.G, mColor.B)
            End If
            setCellDisplay()
        Else
            Dim intValue As Integer = -1
            If TypeOf value Is String Then
                Dim strValue As String = DirectCast(value, String)
                If Not strValue.Equals(COLOR_EMPTY_TEXT) Then
                    Try
                        ' Hex text; anything that does not parse gives -1 and so no color.
                        intValue = Convert.ToInt32(strValue, 16)
                    Catch ex As Exception
                        intValue = -1
                    End Try
                End If
            ElseIf TypeOf value Is Integer Then
                intValue = DirectCast(value, Integer)
            End If
            ' Only 0 to FFFFFF is accepted, and adding &HFF000000 sets alpha to 255. Example:
            ' "ff0000" gives 16711680 - 16777216 = -65536, opaque red.
            If intValue >= 0 And intValue <= 16777215 Then
                mColor = Color.FromArgb(&HFF000000 + intValue)
            Else
                mColor = Color.Empty
            End If
            setCellDisplay()
        End If
    End Sub
    '''<summary>セルスタイルに色を反映させる。</summary>
    Private Sub setCellDisplay()
        If Not mColor.Equals(Color.Empty) Then
            ' The foreground matches the background, so the hex text is invisible and only the
            ' color shows, selected or not.
            Me.Style.BackColor = mColor
            Me.Style.SelectionBackColor = mColor
            Me.Style.ForeColor = mColor
            Me.Style.SelectionForeColor = mColor
        Else
            ' A cell not yet in a grid falls back to the system window colors.
            If Me.DataGridView IsNot Nothing Then
                Me.Style.BackColor = Me.DataGridView.DefaultCellStyle.BackColor
                Me.Style.SelectionBackColor = Me.DataGridView.DefaultCellStyle.SelectionBackColor
                Me.Style.ForeColor = Me.DataGridView.DefaultCellStyle.ForeColor
                Me.Style.SelectionForeColor = Me.DataGridView.DefaultCellStyle.SelectionForeColor
            Else
                Me.Style.BackColor = SystemColors.Window
                Me.Style.ForeColor = SystemColors.WindowText
                Me.Style.SelectionBackColor = SystemColors.Highlight
                Me.Style.SelectionForeColor = SystemColors.HighlightText
            End If
        End If
    End Sub
End Class
