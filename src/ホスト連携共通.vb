''' <summary>
''' Globals and small helpers that the host-link screens call without qualification.
''' </summary>
Friend Module ホスト連携共通

    ''' <summary>
    ''' The import screens name their grid columns and attribute letters through this reference
    ''' (aryColumns, 属性文字); only those nested types are used, so it is never assigned.
    ''' </summary>
    Friend global_cfrmホスト連携_データ取込 As ホスト連携_データ取込Basis

    Friend ReadOnly objMain As New Cホスト連携画面操作

    ''' <summary>
    ''' Only DBNull becomes ""; Nothing passes through unchanged (as C管理ベース2.NullToSpace).
    ''' </summary>
    Friend Function NullToSpace(ByVal var As Object) As Object
        Return If(IsDBNull(var), "", var)
    End Function

    Friend Sub SetComboBoxIndex(ByVal cmb As ControlBasisCombobox, ByVal intIndex As Integer)
        ' An index past the items leaves nothing selected instead of throwing.
        cmb.SelectedIndex = If(intIndex < cmb.Items.Count, intIndex, -1)
    End Sub

    Friend Sub SetCheckBoxStatus(ByVal chk As CheckBox, ByVal blnChecked As Boolean)
        chk.Checked = blnChecked
    End Sub

    Friend Sub SetTextBoxText(ByVal txt As ControlBasisTextbox, ByVal strText As String)
        txt.Text = If(strText, "")
    End Sub

End Module

''' <summary>
''' Screen operations shared by the host-link screens (objMain).
''' </summary>
Friend Class Cホスト連携画面操作

    ''' <summary>
    ''' Sets the form's mouse cursor. With bln即時反映 the current cursor changes too, so it shows
    ''' at once even while the caller keeps the UI thread busy.
    ''' </summary>
    Friend Sub MoveCursor(ByVal frm As Form, ByVal objCursor As Cursor, ByVal bln即時反映 As Boolean)
        frm.Cursor = objCursor
        If bln即時反映 Then Cursor.Current = objCursor
    End Sub

End Class
