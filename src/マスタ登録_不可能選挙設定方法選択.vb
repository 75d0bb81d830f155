''' <summary>
''' Dialog whose decision button stores COUNTING or CONSTITUENCY in SelectKind, depending on the
''' checked radio button, and the caller reads SelectKind after the dialog closes.
''' </summary>
Public Class マスタ登録_不可能選挙設定方法選択
	Public SelectKind	As WayOfNoElectionKind

	Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		Handles BtnDecision.Click, BtnCancel.Click
		If sender.Equals(Me.BtnDecision) Then
			If Me.RdoCounting.Checked Then
				Me.SelectKind = WayOfNoElectionKind.COUNTING
			ElseIf Me.RdowConstituency.Checked Then
				Me.SelectKind = WayOfNoElectionKind.CONSTITUENCY
			End If
		End If
		Me.Close()
	End Sub

	Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		Handles MyBase.Load
		' Reset on every load so that cancelling, or closing any other way, leaves NONE.
		Me.SelectKind = WayOfNoElectionKind.NONE
		Me.RdoCounting.Checked = True
		Me.RdowConstituency.Checked = False

		Me.BtnDecision.Enabled = Not AppGlobal.User.IsLevelReader(False)
	End Sub
End Class
