''' <summary>
''' A form base class that gives its input controls standard colours as they are added and collects
''' database update SQL strings so they can be written as a single operation log entry. Colours come
''' from the public colour fields, which setColor copies onto the matching control types.
''' StackUpdateLog adds entries to a list, and OutputUpdateLog joins them into one message and then
''' empties the list. Loading the form drops any collected entries, and closing it writes out
''' whatever is still waiting.
''' </summary>
Public Class 情報修正_Basis

#Region "再定義"

    '********************************************************************************
    '自分で作ったコントロール　ボックスイメージ
    '********************************************************************************
    'テキスト項目用の色指定
    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFC7EAFB)
    Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF007192)

    'ＯＫボタン
    Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF3399FF)
    Public BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' The colour is copied when the form is constructed, because Color is a structure, so changing
    ''' BUTTON_BACK_COLOR later does not change this field.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF000066)
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.Yellow

    '****************************************
    'Log関連
    '****************************************
    Dim mUpdateLogSql As ArrayList = Nothing

#End Region

#Region "オーバーライド"

    '********************************************************************************
    'ドラックドロップが終わるたびに色変更を行う
    '********************************************************************************
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)
        Dim cntControl As System.Windows.Forms.Control
        Dim strTypeParent As Type = e.Control.GetType
        Dim idx As Integer

        ' The type match is exact, so subclasses of these containers are not treated as
        ' containers. Only their direct children are coloured, not the container itself and not
        ' deeper levels.
        If (strTypeParent Is GetType(Panel)) Or (strTypeParent Is GetType(GroupBox)) Or (strTypeParent Is GetType(CustomPanel)) Then
            For idx = 0 To e.Control.Controls.Count - 1
                cntControl = e.Control.Controls(idx)
                Call setColor(cntControl)
            Next

            Exit Sub
        End If

        cntControl = e.Control
        Call setColor(cntControl)

    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)

        'データベースログがある場合は出力
        If Not mUpdateLogSql Is Nothing Then
            ' An empty list needs no output but is still released below.
            If mUpdateLogSql.Count > 0 Then
                OutputUpdateLog()
            End If
            ' Setting the field to Nothing after the flush keeps a second close from logging the
            ' same SQL again.
            mUpdateLogSql = Nothing
        End If

        MyBase.OnFormClosed(e)

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)
        'データベース更新ログクリア
        If Not mUpdateLogSql Is Nothing Then
            ' Entries left over from before the load are discarded without being written to the
            ' log.
            mUpdateLogSql = Nothing
        End If

    End Sub

#End Region

#Region "ログ"

    '説明:データベース更新記録を消去
    Protected Sub ClearUpdateLog()
        If Not mUpdateLogSql Is Nothing Then
            ' The list instance is kept for reuse, and only its contents are removed.
            mUpdateLogSql.Clear()
        End If
    End Sub

    '説明:データベース更新記録を出力します。
    Protected Sub OutputUpdateLog()
        If mUpdateLogSql Is Nothing Then Exit Sub
        If mUpdateLogSql.Count < 1 Then Exit Sub

        Dim strMessageAll As String
        Dim idx As Integer

        ' With the entries "A" and "B", the message becomes a tab, A, a newline, a tab, then B, so
        ' each statement sits on its own indented line.
        strMessageAll = vbTab & CStr(mUpdateLogSql(0))
        For idx = 1 To mUpdateLogSql.Count - 1
            strMessageAll = strMessageAll & vbNewLine & vbTab & CStr(mUpdateLogSql(idx))
        Next

        Call OutputOperateLog(AppGlobal.User, Me.Text & " データベース更新実施", strMessageAll)
        ' Clearing after output stops the same statements from being logged again by a later call
        ' or by OnFormClosed.
        Call ClearUpdateLog()

    End Sub

    Protected Sub StackUpdateLog(ByRef strSql As String)
        ' Null or empty SQL is ignored, so it never adds a blank line to the log message.
        If Not String.IsNullOrEmpty(strSql) Then
            If mUpdateLogSql Is Nothing Then
                mUpdateLogSql = New ArrayList
            End If
            mUpdateLogSql.Add(strSql)
        End If
    End Sub

#End Region

    '********************************************************************************
    'クラス内だけで使う関数
    '********************************************************************************
    '説明:色を設定する
    Private Sub setColor(ByRef cntControl As System.Windows.Forms.Control)
        ' Every check below compares exact types, so a control whose type is not listed keeps its
        ' current colours.
        Dim strTypeChild As Type = cntControl.GetType

        'ボタン系設定
        If strTypeChild Is GetType(ControlBasisButton) Then
            Dim cntButton As ControlBasisButton = cntControl

            cntButton.BackColor = Me.BUTTON_BACK_COLOR
            cntButton.ForeColor = Me.BUTTON_FORE_COLOR
            cntButton.BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
            ' With no focus font set, the normal focus foreground is used, and a bold focus font
            ' gets the yellow variant instead.
            If cntButton.FocusFont Is Nothing Then
                cntButton.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            Else
                If cntButton.FocusFont.Bold = True Then
                    cntButton.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
                Else
                    cntButton.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                End If
            End If

            Exit Sub
        End If

        'コンボボックス
        If strTypeChild Is GetType(ControlBasisCombobox) Then
            Dim cntCombo As ControlBasisCombobox = cntControl

            cntCombo.BackColor = Me.TEXT_BACK_COLOR
            cntCombo.ForeColor = Me.TEXT_FORE_COLOR
            cntCombo.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
            cntCombo.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            Exit Sub
        End If

        'リストボックス
        If strTypeChild Is GetType(ControlBasisListbox) Then
            Dim cntListBox As ControlBasisListbox = cntControl

            cntListBox.BackColor = Me.TEXT_BACK_COLOR
            cntListBox.ForeColor = Me.TEXT_FORE_COLOR
            cntListBox.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
            cntListBox.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            Exit Sub
        End If

        ' These four textbox types share one branch, and each of them is handled through a
        ' ControlBasisTextbox variable.
        If (strTypeChild Is GetType(ControlBasisTextbox) _
            Or strTypeChild Is GetType(ControlBasisTextboxDate) _
            Or strTypeChild Is GetType(ControlBasisTextboxCodeOnly) _
            Or strTypeChild Is GetType(ControlBasisTextboxNumberOnly)) Then

            Dim cntTextbox As ControlBasisTextbox = cntControl
            cntTextbox.BackColor = Me.TEXT_BACK_COLOR
            cntTextbox.ForeColor = Me.TEXT_FORE_COLOR
            cntTextbox.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
            cntTextbox.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            Exit Sub
        End If

    End Sub

End Class
