''' <summary>
''' A modal Yes/No dialog that shows a message, an optional block of three input values and a grid
''' of household rows. The constructor sizes the window and stores the owner and the default-button
''' flag. It then applies the owner's theme colours, fills the labels and grid, and preselects a
''' row. The Shown handler later focuses the default button, and each button click closes the dialog
''' with its result.
''' </summary>
Public Class 返戻登録_世帯一覧

    ''入力枠の幅
    Private Const CLIANT_WIDTH As Integer = 900
    ''入力枠の高さ
    Private Const CLIANT_HEIGHT As Integer = 650

    ''' <summary>
    ''' Source of the theme colours read by initializeColor; when Nothing, the designer colours
    ''' stay.
    ''' </summary>
    Private mOwner As FormBasisAccept
    ''' <summary>
    ''' Read once in Form_Shown to decide which button gets the first focus.
    ''' </summary>
    Private mDefaultButtonYes As Boolean


    Public Sub New(ByRef strMessage As String, _
                   ByRef strInputValue() As String, _
                   ByRef strList As System.Collections.ArrayList, _
                   ByRef frmOwner As FormBasisAccept, _
                   ByRef intSelectIndex As Integer, _
                   ByRef bolDefaultButtonYes As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        Me.SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)

        Me.mOwner = frmOwner
        Me.mDefaultButtonYes = bolDefaultButtonYes

        ' Must come after mOwner is assigned, because initializeColor reads the owner and does
        ' nothing without it.
        Me.initializeColor()

        If strMessage IsNot Nothing Then
            Me.LblMessage.Text = strMessage
        End If

        ' With no input values, the grid moves up by the gap between the two header labels and
        ' grows by that gap, so its bottom edge stays put; e.g. headers at 80 and 200 move the
        ' grid up 120 and make it 120 taller.
        If strInputValue Is Nothing Then
            Me.LblHInput.Visible = False
            Me.PnlInput.Visible = False
            Dim intMove As Integer = Me.LblHFamily.Top - Me.LblHInput.Top
            Me.LblHFamily.Top = Me.LblHInput.Top
            Me.DgvFamily.Top -= intMove
            Me.DgvFamily.Height += intMove
        Else
            ' strInputValue needs at least three elements, or this indexing throws.
            Me.LblReturnCode.Text = strInputValue(0)
            Me.LblReturnDay.Text = strInputValue(1)
            Me.LblInquiryDay.Text = strInputValue(2)
        End If

        Me.DgvFamily.Rows.Clear()

        If strList IsNot Nothing Then
            For ii As Integer = 0 To strList.Count - 1
                ' Each ArrayList item must be a String array whose elements fill the columns in
                ' order; any other item type makes DirectCast throw.
                Me.DgvFamily.Rows.Add(DirectCast(strList(ii), System.String()))
            Next
        End If

        If Me.DgvFamily.Rows.Count > 0 Then
            ' An out-of-range index, such as -1 or 5 with three rows, falls back to the first row.
            If intSelectIndex >= 0 And intSelectIndex < Me.DgvFamily.Rows.Count Then
                Me.DgvFamily.Rows(intSelectIndex).Selected = True
            Else
                Me.DgvFamily.Rows(0).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs when the form is first displayed, so keyboard focus starts on Yes or No as the
    ''' constructor flag chose.
    ''' </summary>
    Private Sub Form_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown

        If Me.mDefaultButtonYes Then
            Me.BtnYes.Select()
        Else
            Me.BtnNo.Select()
        End If

    End Sub

    Private Sub BtnNo_Click(sender As System.Object, e As System.EventArgs) Handles BtnNo.Click
        ' On a modal form, setting DialogResult closes it and becomes the value returned by
        ' ShowDialog.
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

    Private Sub BtnYes_Click(sender As System.Object, e As System.EventArgs) Handles BtnYes.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub initializeColor()

        If Not Me.mOwner Is Nothing Then

            ''テーマ色（地）
            Me.DgvFamily.ColumnHeadersDefaultCellStyle.BackColor = Me.mOwner.ThemaColor
            ''テーマ色（字）
            Me.DgvFamily.ColumnHeadersDefaultCellStyle.ForeColor = Me.mOwner.ThemaForeColor
            ''テーマ色（地）
            Me.DgvFamily.ColumnHeadersDefaultCellStyle.SelectionBackColor = Me.mOwner.ThemaSubBackColor
            ''テーマ色（字）
            Me.DgvFamily.ColumnHeadersDefaultCellStyle.SelectionForeColor = Me.mOwner.ThemaSubForeColor
            ''テーマ色（地）
            Me.DgvFamily.DefaultCellStyle.SelectionBackColor = Me.mOwner.ThemaSubBackColor
            ''テーマ色（字）
            Me.DgvFamily.DefaultCellStyle.SelectionForeColor = Me.mOwner.ThemaSubForeColor

            ''テーマ色（字）
            Me.DgvFamily.RowHeadersDefaultCellStyle.SelectionForeColor = Me.mOwner.ThemaSubForeColor
            ''テーマ色（地）
            Me.DgvFamily.RowHeadersDefaultCellStyle.SelectionBackColor = Me.mOwner.ThemaSubBackColor

            Dim t As System.Type

            ' Only direct children of the form are checked, and an exact type match is needed, so
            ' controls inside PnlInput and subclasses of these types keep their colours.
            For ii As Integer = 0 To Me.Controls.Count - 1
                t = Me.Controls(ii).GetType

                ''コントロール別に設定する色を分ける
                If t Is GetType(ControlBasisButton) Then
                    Dim b As ControlBasisButton = DirectCast(Me.Controls(ii), ControlBasisButton)
                    ''テーマ色（地）
                    b.BackColor = Me.mOwner.ThemaColor
                    ''テーマ色（地）フォーカス時
                    b.BackFocus = Me.mOwner.ThemaColor
                    ''テーマ色（字）
                    b.ForeColor = Me.mOwner.ThemaForeColor
                    ''テーマ色(字、フォーカス時)
                    b.ForeFocusColor = Me.mOwner.ThemaFocusColor
                ElseIf t Is GetType(System.Windows.Forms.Label) Then
                    Dim lb As Windows.Forms.Label = DirectCast(Me.Controls(ii), System.Windows.Forms.Label)
                    ' Only labels with a set, non-transparent background and AutoSize off get the
                    ' theme; other labels keep their designer colours.
                    If lb.BackColor <> Nothing _
                        AndAlso (lb.BackColor <> System.Drawing.Color.Transparent _
                        And Not lb.AutoSize) Then

                        ''テーマ色（地）
                        lb.BackColor = Me.mOwner.ThemaColor
                        ''テーマ色（字、強）
                        lb.ForeColor = Me.mOwner.ThemaForeStrongColor
                    End If
                End If

            Next
        End If

    End Sub

End Class
