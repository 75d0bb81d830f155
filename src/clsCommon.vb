' Shared, stateless helpers for converting between text and bytes. They cover hex parsing into
' unsigned integer types and Shift_JIS (code page 932) encoding and decoding. Fixed-length padding
' and NUL trimming support fixed-size buffers such as the DLL message buffer in clsBa7nIf.
Option Compare Text

Imports System.Text

Public Class clsCommon

	'----------------------------------------------------------------------------------------------
	'fn		HexStrToBin(str,dt)
	'description	文字列をバイナリ値に変換する
	'args	str	文字列
	'		dt	バイナリ値
	'return	True 成功 False 失敗
	'----------------------------------------------------------------------------------------------
	Public Shared Function HexStrToBin(Of T)(ByVal str As String, ByRef dt As T) As Boolean

		HexStrToBin = False

		Dim iIdx As Integer = 0
		Try

			' The prefix is searched case-insensitively anywhere in the string, with 0x taking
			' precedence over &H. Only the text after the prefix is parsed, and a string with
			' neither prefix is parsed whole. For example, 0x1F as Byte gives 31.
			iIdx = str.ToUpper().IndexOf("0X")
			If (iIdx < 0) Then
				iIdx = str.ToUpper().IndexOf("&H")
			End If

			Dim work As String
			If (iIdx >= 0) Then
				work = str.Substring(iIdx + 2, str.Length - (iIdx + 2))
			Else
				work = str
			End If

			' Each branch parses in base 16 into the exact type, then goes through ChangeType so
			' the result can be assigned to T.
			If GetType(T) Is GetType(Byte) Then
				dt = CType(Convert.ChangeType(Convert.ToByte(work, 16), GetType(T)), T)
			End If

			If GetType(T) Is GetType(UShort) Then
				dt = CType(Convert.ChangeType(Convert.ToUInt16(work, 16), GetType(T)), T)
			End If

			If GetType(T) Is GetType(UInt32) Then
				dt = CType(Convert.ChangeType(Convert.ToUInt32(work, 16), GetType(T)), T)
			End If

			If GetType(T) Is GetType(UInt64) Then
				dt = CType(Convert.ChangeType(Convert.ToUInt64(work, 16), GetType(T)), T)
			End If

			' Reached only when no parse threw. Invalid digits, overflow (for example &H1FF into
			' Byte) or a Nothing str end in the empty Catch, returning False with dt unchanged.
			HexStrToBin = True

		Catch ex As Exception

		End Try

	End Function

	'----------------------------------------------------------------------------------------------
	'fn		StrToByteArry(str)
	'description	文字列をバイト配列に変換する
	'args	str	文字列
	'return	バイト配列
	'----------------------------------------------------------------------------------------------
	Public Overloads Shared Function StrToByteArry(ByVal str As String) As Byte()

		' Code page 932 is Shift_JIS, so Japanese characters take two bytes each.
		Return System.Text.Encoding.GetEncoding(932).GetBytes(str)

	End Function

	'----------------------------------------------------------------------------------------------
	'fn		StrToFixedByteArry(str, len, fix)
	'description	文字列をバイト配列に変換する
	'			変換後のバイト数が所定のサイズに満たない場合、所定数まで指定の値でパディング
	'			変換後のバイト数が所定のサイズを超える場合、配列は所定のサイズとする
	'args	str	文字列
	'		len	所定のサイズ
	'		fix	パディングする値
	'return	バイト配列
	'----------------------------------------------------------------------------------------------
	Public Overloads Shared Function StrToFixedByteArry(ByVal str As String, Optional ByVal len As Integer = 0, Optional ByVal fix As Byte = 0) As Byte()

		'所定のサイズが指定されていない場合、固定長指定はしない
		If (len = 0) Then
			Return System.Text.Encoding.GetEncoding(932).GetBytes(str)
		End If

		Dim work As Byte() = System.Text.Encoding.GetEncoding(932).GetBytes(str)
		Dim enc(len - 1) As Byte
		' Bytes past len are dropped and missing ones filled with fix. For example, AB with len 4
		' and fix &H20 gives {&H41, &H42, &H20, &H20}.
		For i As Integer = 0 To len - 1
			If (i < work.Length) Then
				enc(i) = work(i)
			Else
				enc(i) = fix
			End If
		Next

		Return enc

	End Function

	'----------------------------------------------------------------------------------------------
	'fn		ByteArryToStr(bytesData)
	'description	バイト配列を文字列に変換する
	'args	bytesData	バイト配列
	'return	文字列
	'----------------------------------------------------------------------------------------------
	Public Shared Function ByteArryToStr(ByRef bytesData() As Byte) As String

		Return (System.Text.Encoding.GetEncoding(932).GetString(bytesData))

	End Function


	'----------------------------------------------------------------------------------------------
	'fn		ByteArryToStrNullTrim(bytesData)
	'description	バイト配列を文字列に変換する
	'args	bytesData	バイト配列
	'return	文字列
	'----------------------------------------------------------------------------------------------
	Public Shared Function ByteArryToStrNullTrim(ByRef bytesData() As Byte) As String

		Dim bufstr As String
		Dim pos As Integer

		'バッファ文字列をNULL文字トリムする
		bufstr = System.Text.Encoding.GetEncoding(932).GetString(bytesData)
		' An ordinal search finds the first NUL. For example, {&H41, &H42, 0, &H43} gives AB, and
		' a buffer with no NUL is returned whole.
		pos = bufstr.IndexOf(vbNullChar, StringComparison.Ordinal)
		If (pos > 0) Then
			bufstr = bufstr.Substring(0, pos)
		ElseIf (pos = 0) Then
			bufstr = ""
		End If

		Return bufstr

	End Function

End Class
