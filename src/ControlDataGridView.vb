' A grid whose Enter key moves the current cell the way Tab does, catching Enter both as a dialog
' key and in the grid's own key handling.
Imports System.Windows.Forms

Public Class ControlDataGridView : Inherits DataGridView
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If ((keyData And Keys.KeyCode) = Keys.Enter) Then
            Return Me.ProcessTabKey(keyData)
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        If (e.KeyCode = Keys.Enter) Then
            ' Only the key code is passed on, so modifiers held with Enter do not reach
            ' ProcessTabKey.
            Return Me.ProcessTabKey(e.KeyCode)
        Else
            Return MyBase.ProcessDataGridViewKey(e)
        End If
    End Function
End Class
