' Holds the WithEvents fields for this form's tab pages, labels, combo boxes and radio buttons,
' and a city lookup. GetCityData queries KEN_add2 by a zero-padded code and returns column h2,
' passing h4 and h5 back through its ByRef parameters.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ExcelCreator
Imports System.io
Partial Public Class _39_二重登録通知書
	Inherits 帳票_Basis

	Public WithEvents SSTab2 As TabControl
	Public WithEvents _SSTab2_TabPage0 As TabPage
	Public WithEvents _Label6_1 As System.Windows.Forms.Label
	Public WithEvents _Label6_0 As System.Windows.Forms.Label
	Public WithEvents _Image1_0 As System.Windows.Forms.PictureBox
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents _d_tok_0 As System.Windows.Forms.Label
	Public WithEvents _d_tok_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _SSTab2_TabPage1 As TabPage
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _CmbKu_1 As ControlBasisCombobox
	Public WithEvents _CmbKu_0 As ControlBasisCombobox
	Protected WithEvents Label3 As System.Windows.Forms.Label
	Protected WithEvents Label1 As System.Windows.Forms.Label
	Protected WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents _opt_syurui_syoukai As System.Windows.Forms.RadioButton
	Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Protected WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents _opt_kaipage_touhyouku As System.Windows.Forms.RadioButton
	Public WithEvents _opt_kaipage_sikutyouson As System.Windows.Forms.RadioButton

	''' <summary>
	''' All three outputs are always assigned: empty strings when no row matches, otherwise the
	''' first row's values.
	''' </summary>
	Public Function GetCityData(ByVal pCode As Integer, ByRef PostNum As String, ByRef JitiAddr As String) As String
		Dim rs As DataTable = Nothing
		MySql = "SELECT h2,h4,h5"
		MySql = MySql & " FROM KEN_add2 "
		
		' The "0000#" format pads the code to at least five digits, so 123 becomes '00123', while
		' 123456 stays '123456' without truncation.
		MySql = MySql & " WHERE h1 ='" & Format(pCode, "0000#") & "';"
		rs = DB.GetDataTable(MySql)
		' If several rows share the code, only Rows(0) is used and the rest are ignored.
		If rs.Rows.Count < 1 Then
			GetCityData = ""
			PostNum = ""
			JitiAddr = ""
			rs.Dispose()
		Else
			
			' Each column value goes through DispString before it is returned or assigned.
			GetCityData = DispString(rs.Rows(0)("h2"))
			PostNum = DispString(rs.Rows(0)("h4"))
			JitiAddr = DispString(rs.Rows(0)("h5"))
			rs.Dispose()
		End If
		
	End Function

End Class
