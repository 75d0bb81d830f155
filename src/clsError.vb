' Loads error definitions from ErrorDef.csv beside the executable into a list and looks up a
' message and description by numeric code. ReadErrorCsv must fill the list before GetErrorMsg can
' match anything; until then every lookup returns the undefined-error text.
Option Compare Text

Public Class clsError
	''' <summary>
	''' One CSV row: a hex code, a message and an optional description.
	''' </summary>
	Private Class ErrCsv
		Public code As Integer
		Public msg As String
		Public discription As String
	End Class

	Private Const m_FileName As String = "ErrorDef.csv"
	Private m_ErrCsv As List(Of ErrCsv)

	Public Sub New()
		m_ErrCsv = New List(Of ErrCsv)

	End Sub

	'----------------------------------------------------------------------------------------------
	'fn		ReadErrorCsv()
	'description	エラー定義CSV読み込み
	'----------------------------------------------------------------------------------------------
	Public Function ReadErrorCsv() As Boolean

		Dim ret As Boolean = False
		Dim fBase As clsFileBase = New clsFileBase()
		Dim aryRead As New List(Of String())
		Dim path As String
		Dim csv As ErrCsv

		path = IO.Path.Combine(Application.StartupPath, m_FileName)

		'CSVファイルから定義をリード
		ret = fBase.ReadCsv(path, aryRead)

		'Csvのデータをリストに設定
		If (ret And aryRead.Count > 0) Then
			' The old list is cleared only when the read returned rows, so a failed reread keeps
			' the previous definitions.
			m_ErrCsv.Clear()

			For Each datarow As String() In aryRead
				Try
					csv = New ErrCsv
					' Column 0 is parsed as hexadecimal, so 11001 becomes &H11001, the value of
					' IFERR_ERR_EP1_OPEN. A row with a bad code or fewer than two columns throws
					' and is skipped by the empty Catch.
					csv.code = Convert.ToInt32(datarow(0), 16)
					csv.msg = datarow(1)
					If (datarow.Length > 2) Then
						csv.discription = datarow(2)
					Else
						csv.discription = ""
					End If
					m_ErrCsv.Add(csv)
				Catch ex As Exception

				End Try

			Next
		End If

		' Success depends only on the list being non-empty, so this also returns True when the
		' file could not be read but earlier definitions remain.
		If (m_ErrCsv.Count > 0) Then
			ret = True
		End If

		Return ret

	End Function

	Public Function GetErrorMsg(ByVal errcode As Integer, ByRef errmsg As String, ByRef discription As String) As Boolean
		Dim ret As Boolean = False

		errmsg = "未定義エラー"
		discription = ""

		If (m_ErrCsv.Count > 0) Then
			For Each csv As ErrCsv In m_ErrCsv
				' If a code appears twice, the first matching row wins. With no match, the
				' defaults set above stay and False is returned.
				If (csv.code = errcode) Then
					errmsg = csv.msg
					discription = csv.discription
					ret = True
					Exit For
				End If
			Next
		End If

		Return ret
	End Function
End Class
