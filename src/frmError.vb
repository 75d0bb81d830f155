''' <summary>
''' Shows a BA-7N error code with the message and description that ErrorDef.csv (clsError) holds for
''' it. The code is either a DLL code (IFERR_..., above &amp;HFFFF) or the device's m_ErrCode, so it
''' is an Integer, shown in hex as the CSV keys it.
''' </summary>
Public Class frmError

	Public m_Code As Integer

	Private Sub frmError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim msg As String = ""
		Dim discription As String = ""

		clsGlobal.g_ErrMng.GetErrorMsg(m_Code, msg, discription)
		LblCode.Text = m_Code.ToString("X")
		LblMsg.Text = msg
		TxtDiscription.Text = discription
		clsOpeLog.PutLog(clsOpeLog.LOGTYP.ERR, "エラー(" & LblCode.Text & ")" & msg)
	End Sub

	Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
		clsOpeLog.PutLog(clsOpeLog.LOGTYP.OPE, "【OK】クリック")
		Me.Close()
	End Sub

End Class
