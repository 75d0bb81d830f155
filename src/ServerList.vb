' Declares events for node double-clicks, searches, filter changes and node edits; Option Compare
' Text makes this file's string comparisons case-insensitive.
Option Compare Text
Imports System.Windows.Forms

Public Class ServerList
    Private ParentForm As Form
    Event DblClick(ByVal sender As List(Of TreeNode))
    Event SearchAllNodes()
    Event SearchChildNodes()
    Event FilterChanged(ByVal filterText As String)
    Event AddNode()
    Event DeleteNode()
    Event SuspendNode()
    Event ReleaseNode()
End Class
