' Wraps the native DLL_Ba7nUsb library that talks to a BA-7N device over USB. It uses packed
' structures whose byte layout is the wire format of each command. Each write method stamps the
' command byte and payload length into the structure's two-byte T_HEAD and sends it through the
' BA7N_Request overload matching its types. It then folds the DLL return code and the device's
' one-byte result into a single code. Failures are reported through Ba7nIfErrDlg, which shows a
' modal frmError. When clsGlobal.g_StandAlone is set, the open, close, status and request methods
' skip the DLL and return RESULT_OK, with the status reads filling canned values.
Option Compare Text

Imports System.Runtime.InteropServices

''' <summary>
''' The DLL functions are Shared and take no handle, so instances of this class differ only in
''' m_LastError.
''' </summary>
Public Class clsBa7nIf

	'コマンド値
	Public Const CMD_STATUS As Byte = &HC1 'ステータス
	''' <summary>
	''' These values are written into T_HEAD.m_Cmd by the write methods just before each request is
	''' sent.
	''' </summary>
	Public Const CMD_ACTION As Byte = &HC5 '動作命令
	Public Const CMD_SETTING As Byte = &HC6 '機能設定
	Public Const CMD_SERVICEREQUEST As Byte = &HC7 'サービス要求
	Public Const CMD_MODE As Byte = &HC8 'モード
	Public Const CMD_SERVICEINFO As Byte = &HC9 'サービス情報
	Public Const CMD_APPINFO As Byte = &HCC 'アプリ情報

	'コマンドサイズ
	Public Const LEN_STATUS As Byte = &H40 'ステータス
	''' <summary>
	''' Each size is the full byte count of the matching packed structure, header included. For
	''' example, T_SETTING is 2 header bytes + 4 function bytes + 2 + 2 + 8 + 12 counter bytes + 34
	''' = 64 (&amp;H40). Senders pass this value as CmdLen and store it minus 2 in m_Len.
	''' </summary>
	Public Const LEN_ACTION As Byte = &H3 '動作命令
	Public Const LEN_SETTING As Byte = &H40 '機能設定
	Public Const LEN_SERVICEREQUEST As Byte = &H2 'サービス要求
	Public Const LEN_MODE As Byte = &H3 'モード
	Public Const LEN_SERVICEINFO As Byte = &HC0 'サービス情報
	Public Const LEN_APPINFO As Byte = &HC 'アプリ情報

	'レシーブデータサイズ
	Public Const LEN_RESPONSE As Byte = &H3 'レスポンス
	Public Const LEN_RESPONSE2 As Byte = &H1 'レスポンス

	'エラーコード
	Public Const RESULT_OK As Byte = &H0 '正常終了
	''' <summary>
	''' These DLL failure codes are all far above 255, so they cannot collide with a device result
	''' byte that the write methods copy into the same return value. RESULT_OK (0) is shared by
	''' both.
	''' </summary>
	Public Const IFERR_ERR_EP1_OPEN As Integer = &H11001
	Public Const IFERR_ERR_EP2_OPEN As Integer = &H11002
	Public Const IFERR_ERR_EP3_OPEN As Integer = &H11003
	Public Const IFERR_ERR_EP1_SEND As Integer = &H12001
	Public Const IFERR_ERR_BUSYTIMEOUT As Integer = &H13001
	Public Const IFERR_ERR_EP2_RECV As Integer = &H14001
	Public Const IFERR_ERR_EP3_RECV As Integer = &H14002
	Public Const IFERR_ERR_RSP_UNMATCH As Integer = &H15001
	Public Const IFERR_ERR_RSP_SIZE As Integer = &H15002


	'===================================================
	'　ステータス型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
		Public Structure T_STATUS
		''' <summary>
		''' Pack:=1 removes padding so fields sit at fixed byte offsets, and the hex suffix of each
		''' m_Reserved name is that offset. For example, m_Reserved_06 follows the 2-byte head, two
		''' status bytes and the 2-byte m_ErrCode. The whole structure totals LEN_STATUS (64).
		''' </summary>
		Public m_Head As T_HEAD
		Public m_Status1 As Byte
		Public m_Status2 As Byte
		Public m_ErrCode As UShort
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
		Public m_Reserved_06() As Byte
		Public m_TotalCount As UInt32
		Public m_MaleCount As UInt32
		Public m_FemaleCount As UInt32
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Public m_Reserved_16() As Byte
		Public m_Func1 As Byte
		Public m_Func2 As Byte
		Public m_Func3 As Byte
		Public m_Func4 As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Public m_Reserved_1C() As Byte
		Public m_PaperSetting As UShort
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> _
		Public m_Reserved_20() As Byte

		''' <summary>
		''' ReDim takes the upper bound, so ReDim x(3) gives 4 elements. Each array is sized exactly
		''' to its SizeConst so the managed value matches the fixed-length marshalled layout.
		''' </summary>
		Public Sub Init()
			ReDim m_Reserved_06(3)
			ReDim m_Reserved_16(1)
			ReDim m_Reserved_1C(1)
			ReDim m_Reserved_20(31)
		End Sub
	End Structure

	'===================================================
	'　機能設定型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
		Public Structure T_SETTING
		''' <summary>
		''' Offsets give 2+4+2+2+8+12+34 = 64 bytes, matching LEN_SETTING. The function and counter
		''' fields mirror T_STATUS but sit at different offsets.
		''' </summary>
		Public m_Head As T_HEAD
		Public m_Func1 As Byte
		Public m_Func2 As Byte
		Public m_Func3 As Byte
		Public m_Func4 As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Public m_Reserved_06() As Byte
		Public m_PaperSetting As UShort
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
		Public m_Reserved_0A() As Byte
		Public m_TotalCount As UInt32
		Public m_MaleCount As UInt32
		Public m_FemaleCount As UInt32
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> _
		Public m_Reserved_1E() As Byte

		Public Sub Init()
			ReDim m_Reserved_06(1)
			ReDim m_Reserved_0A(7)
			ReDim m_Reserved_1E(33)
		End Sub
	End Structure

	'===================================================
	'　サービス情報型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
		Public Structure T_SERVICEINFO
		''' <summary>
		''' The packed total is 192 bytes (LEN_SERVICEINFO, &amp;HC0). The ten T_MEMORYSWITCH
		''' entries take 2 bytes each, and the ten T_ERRORHISTORY entries take 6 bytes each because
		''' Pack:=1 removes padding between their UInt16 and UInt32. The same layout is received by
		''' ServiceInfoReq and sent back by ServiceInfoSetting.
		''' </summary>
		Public m_Head As T_HEAD
		Public m_PPS As Byte
		Public m_Contrast As Byte
		Public m_MntTimming As UInt32
		Public m_Setting As Byte
		Public m_GuidanceSetting As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
		Public m_SnsThreshold() As UInt16
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
		Public m_SerialNo() As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Public m_Reserved_1E() As Byte
		Public m_TotalDeliver As UInt32
		Public m_MntDeliver As UInt32
		Public m_TotalCount As UInt32
		Public m_MaleCount As UInt32
		Public m_FemaleCount As UInt32
		Public m_DuploCount As UInt32
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
		Public m_Reserved_38() As Byte
		Public m_LengthErrCnt As UInt16
		Public m_ThickErrCnt As UInt16
		Public m_JamErrCnt As UInt16
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
		Public m_Reserved_4A() As Byte
		Public m_MainVersion As UInt16
		Public m_PanelVersion As UInt16
		Public m_VoiceVersion As UInt16
		Public m_DipSw As Byte
		Public m_Reserved_61 As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
		Public m_MemrySw() As T_MEMORYSWITCH
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
		Public m_Error() As T_ERRORHISTORY
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> _
		Public m_Reserved_B2() As Byte

		''' <summary>
		''' The nested structure arrays are sized here as well; their elements stay at default zero
		''' values.
		''' </summary>
		Public Sub Init()
			ReDim m_SnsThreshold(4)
			ReDim m_SerialNo(9)
			ReDim m_Reserved_1E(1)
			ReDim m_Reserved_38(11)
			ReDim m_Reserved_4A(15)
			ReDim m_MemrySw(9)
			ReDim m_Error(9)
			ReDim m_Reserved_B2(13)
		End Sub
	End Structure

	'===================================================
	'　動作命令
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_ACTION
		''' <summary>
		''' Three bytes on the wire: the head plus m_Action. Action fills the head, so callers only
		''' set m_Action.
		''' </summary>
		Public m_Head As T_HEAD
		Public m_Action As Byte
	End Structure

	'動作命令の値 (T_ACTION.m_Action)。2 は男用紙の交付 (DeliverProc は男 2、女 4)。
	Public Enum E_ACT_PREPARE As Byte
		acSPECIAL = 2
	End Enum

	'===================================================
	'　アプリ情報
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_APPINFO
		''' <summary>
		''' Twelve bytes in all, matching LEN_APPINFO.
		''' </summary>
		Public m_Head As T_HEAD
		Public m_AppVersion As UInt16
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
		Public m_Reserved_04() As Byte
	End Structure


	'===================================================
	'　エラーヒストリー
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_ERRORHISTORY
		''' <summary>
		''' Six bytes per entry under Pack:=1: a 2-byte code followed by a 4-byte count.
		''' </summary>
		Public m_ErrCode As UInt16
		Public m_ErrCount As UInt32
	End Structure

	'===================================================
	'　ヘッダー型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_HEAD
		''' <summary>
		''' Leads every command. m_Len holds the count of bytes after these two, which each sender
		''' sets as its LEN_ constant minus 2.
		''' </summary>
		Public m_Cmd As Byte
		Public m_Len As Byte
	End Structure

	'===================================================
	'　メモリスイッチ
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_MEMORYSWITCH
		Public m_Upper As Byte
		Public m_Lower As Byte
	End Structure
	'===================================================
	'　モード型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_MODE
		Public m_Head As T_HEAD
		Public m_Mode As Byte
	End Structure

	'===================================================
	'　レスポンス型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_RESPONSE
		''' <summary>
		''' Three-byte reply to each write. m_Result is the device's result byte: RESULT_OK means
		''' success, and any other value is returned as the calling method's error code.
		''' </summary>
		Public m_Head As T_HEAD
		Public m_Result As Byte
	End Structure

	'===================================================
	'　サービス要求型
	'===================================================
	<StructLayout(LayoutKind.Sequential, Pack:=1)> _
	Public Structure T_SERVICEREQ
		''' <summary>
		''' Only the header is sent; LEN_SERVICEREQUEST is 2, so m_Len becomes 0.
		''' </summary>
		Public m_Head As T_HEAD
	End Structure


	Public m_LastError As Integer = 0

	'------------------------------------------------------------------------------
	'UsbInterfaceDLLインポート
	'------------------------------------------------------------------------------
	'オープン
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Open")> _
	Public Shared Function BA7N_Open() As Integer
	End Function

	'クローズ
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Close")> _
	Public Shared Function BA7N_Close() As Integer
	End Function

	'ステータス送信から指定時間以内にビジーをチェックする
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_BusyChk")> _
	Public Shared Function BA7N_BusyChk(ByVal dwTimeout As UInt32) As Integer
	End Function

	'ステータスリード
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_ReadStatus")> _
	Public Shared Function BA7N_ReadStatus(ByRef Status As T_STATUS) As Integer
	End Function

	'動作命令/機能設定/モードの書き込み
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Request")> _
	Public Shared Function BA7N_Request(ByRef Cmd As T_ACTION, ByVal CmdLen As UInt32, ByRef Rsp As T_RESPONSE, ByVal RspLen As UInt32) As Integer
	End Function

	'動作命令/機能設定/モードの書き込み
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Request")> _
	Public Shared Function BA7N_Request(ByRef Cmd As T_SETTING, ByVal CmdLen As UInt32, ByRef Rsp As T_RESPONSE, ByVal RspLen As UInt32) As Integer
	End Function

	'動作命令/機能設定/モードの書き込み
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Request")> _
	Public Shared Function BA7N_Request(ByRef Cmd As T_SERVICEREQ, ByVal CmdLen As UInt32, ByRef Rsp As T_SERVICEINFO, ByVal RspLen As UInt32) As Integer
	End Function

	'動作命令/機能設定/モードの書き込み
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Request")> _
	Public Shared Function BA7N_Request(ByRef Cmd As T_MODE, ByVal CmdLen As UInt32, ByRef Rsp As T_RESPONSE, ByVal RspLen As UInt32) As Integer
	End Function

	'動作命令/機能設定/モードの書き込み
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Request")> _
	Public Shared Function BA7N_Request(ByRef Cmd As T_SERVICEINFO, ByVal CmdLen As UInt32, ByRef Rsp As T_RESPONSE, ByVal RspLen As UInt32) As Integer
	End Function

	'動作命令/機能設定/モードの書き込み
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_Request")> _
	Public Shared Function BA7N_Request(ByRef Cmd As T_APPINFO, ByVal CmdLen As UInt32, ByRef Rsp As T_RESPONSE, ByVal RspLen As UInt32) As Integer
	End Function

	''' <summary>
	''' Writes a message text for lErr into the caller's byte buffer. Ba7nIfErrDlg supplies 1024
	''' bytes and cuts the text at the first NUL.
	''' </summary>
	<DllImport("DLL_Ba7nUsb", EntryPoint:="BA7N_DllErrMsg")> _
	Public Shared Sub BA7N_DllErrMsg(ByVal lErr As UInt32, ByVal myMsg() As Byte)
	End Sub

	'----------------------------------------------------------------------------------------------
	'fn		IfOpen()
	'description	Ba7N USB I/F Open処理
	'----------------------------------------------------------------------------------------------
	Public Function IfOpen() As Integer

		' Logged even in stand-alone mode, because the log call comes before the early return.
		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N I/F オープン処理")

		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		'BA-7N USB接続オープン
		Dim ret As Integer = BA7N_Open()

		' Unlike the other methods, a failed open is returned without showing the error dialog, so
		' reporting it is left to the caller.
		Return ret
	End Function


	'----------------------------------------------------------------------------------------------
	'fn		IfClose()
	'description	Ba7N USB I/F Close処理
	'----------------------------------------------------------------------------------------------
	Public Function IfClose() As Integer

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N I/F クローズ処理")

		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		'BA-7N USB接続クローズ
		Dim ret As Integer = BA7N_Close()
		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		GetStatus(sts)
	'description	ステータスを取得する
	'----------------------------------------------------------------------------------------------
	Public Function GetStatus(ByRef sts As T_STATUS) As Integer

		Dim ret As Integer

		' Stand-alone mode fills fixed values instead of reading the device. Init runs first so
		' the reserved arrays exist.
		If (clsGlobal.g_StandAlone) Then
			sts.Init()
			sts.m_Status1 = &HE
			sts.m_Status2 = &H0
			sts.m_ErrCode = &H0
			sts.m_TotalCount = 12345
			sts.m_MaleCount = 10000
			sts.m_FemaleCount = 2345
			sts.m_Func1 = &H0
			sts.m_Func2 = &H0
			sts.m_Func3 = &H3
			sts.m_Func4 = 100
			sts.m_PaperSetting = &H200
			Return RESULT_OK
		End If

		' The caller's structure receives the 64-byte status through the ByRef argument. On
		' failure the dialog is shown and the DLL code is still returned.
		ret = BA7N_ReadStatus(sts)
		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		GetStatus2(sts)
	'description	ステータスを取得する
	'----------------------------------------------------------------------------------------------
	Public Function GetStatus2(ByRef sts As T_STATUS) As Integer

		Dim ret As Integer

		' Identical to GetStatus except for the stand-alone m_Status1 value and the device error
		' check below.
		If (clsGlobal.g_StandAlone) Then
			sts.Init()
			sts.m_Status1 = &HC
			sts.m_Status2 = &H0
			sts.m_ErrCode = &H0
			sts.m_TotalCount = 12345
			sts.m_MaleCount = 10000
			sts.m_FemaleCount = 2345
			sts.m_Func1 = &H0
			sts.m_Func2 = &H0
			sts.m_Func3 = &H3
			sts.m_Func4 = 100
			sts.m_PaperSetting = &H200
			Return RESULT_OK
		End If

		ret = BA7N_ReadStatus(sts)
		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
			' Returning here keeps a DLL failure from also reaching the device error check.
			Return ret
		End If

		' A nonzero device error code is shown in frmError, but the method still returns RESULT_OK
		' because ret came from the successful read. Callers needing the error must inspect
		' sts.m_ErrCode.
		If (sts.m_ErrCode <> 0) Then
			Dim errDlg As frmError
			errDlg = New frmError
			errDlg.m_Code = sts.m_ErrCode
			errDlg.ShowDialog()
			errDlg.Dispose()
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		Action(act)
	'description	動作命令設定
	'----------------------------------------------------------------------------------------------
	Public Function Action(ByVal [act] As T_ACTION) As Integer

		Dim ret As Integer

		Dim rsp As T_RESPONSE = New T_RESPONSE()

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N 動作命令書き込み")

		' Stand-alone mode returns before any header is written or request sent.
		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		' act is ByVal, so these header writes change only the local copy and the caller's
		' structure keeps its own header.
		act.m_Head.m_Cmd = CMD_ACTION
		' m_Len counts the bytes after the header: 3 - 2 = 1, just m_Action.
		act.m_Head.m_Len = LEN_ACTION - 2

		' LEN_ACTION and LEN_RESPONSE tell the DLL how many bytes to send and how many to expect
		' back in rsp.
		ret = BA7N_Request(act, LEN_ACTION, rsp, LEN_RESPONSE)
		If (ret = RESULT_OK) Then
			' A device result is taken only when the DLL call itself succeeded, so a DLL code
			' always takes precedence. For example, DLL 0 with rsp.m_Result 5 gives ret 5, while
			' DLL &H14001 is returned unchanged.
			If (rsp.m_Result <> RESULT_OK) Then
				ret = rsp.m_Result
			End If
		End If

		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		FuncSetting(func)
	'description	機能設定書き込み
	'----------------------------------------------------------------------------------------------
	Public Function FuncSetting(ByVal func As T_SETTING) As Integer

		Dim ret As Integer

		Dim rsp As T_RESPONSE = New T_RESPONSE()

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N 機能設定書き込み")

		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		func.m_Head.m_Cmd = CMD_SETTING
		' The payload after the header is 62 bytes (64 - 2). func is ByVal, so the caller's copy
		' is not altered.
		func.m_Head.m_Len = LEN_SETTING - 2

		ret = BA7N_Request(func, LEN_SETTING, rsp, LEN_RESPONSE)
		If (ret = RESULT_OK) Then
			' The same result folding as Action: the device byte replaces ret only after a
			' successful DLL call.
			If (rsp.m_Result <> RESULT_OK) Then
				ret = rsp.m_Result
			End If
		End If

		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		ServiceInfoReq(info)
	'description	サービス情報要求
	'----------------------------------------------------------------------------------------------
	Public Function ServiceInfoReq(ByRef info As T_SERVICEINFO) As Integer

		Dim ret As Integer

		Dim req As T_SERVICEREQ = New T_SERVICEREQ()

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N サービス情報要求")

		' Stand-alone mode only allocates the arrays, so the numeric fields keep whatever the
		' caller's structure already held.
		If (clsGlobal.g_StandAlone) Then
			info.Init()
			Return RESULT_OK
		End If

		req.m_Head.m_Cmd = CMD_SERVICEREQUEST
		' LEN_SERVICEREQUEST - 2 = 0, so the request carries no payload.
		req.m_Head.m_Len = LEN_SERVICEREQUEST - 2

		' The reply is the 192-byte info structure itself, written into the caller's info. There
		' is no result byte here, so only the DLL code is tested.
		ret = BA7N_Request(req, LEN_SERVICEREQUEST, info, LEN_SERVICEINFO)
		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		ModeSetting(mode)
	'description	モード設定書き込み
	'----------------------------------------------------------------------------------------------
	Public Function ModeSetting(ByVal mode As T_MODE) As Integer

		Dim ret As Integer

		Dim rsp As T_RESPONSE = New T_RESPONSE()

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N モード書き込み")

		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		mode.m_Head.m_Cmd = CMD_MODE
		' The payload is one byte, m_Mode.
		mode.m_Head.m_Len = LEN_MODE - 2

		ret = BA7N_Request(mode, LEN_MODE, rsp, LEN_RESPONSE)
		If (ret = RESULT_OK) Then
			If (rsp.m_Result <> RESULT_OK) Then
				ret = rsp.m_Result
			End If
		End If

		' A busy timeout is returned to the caller without a dialog; every other failure shows
		' one.
		If (ret <> RESULT_OK And ret <> IFERR_ERR_BUSYTIMEOUT) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		ServiceInfoSetting(info)
	'description	サービス情報書き込み
	'----------------------------------------------------------------------------------------------
	Public Function ServiceInfoSetting(ByVal info As T_SERVICEINFO) As Integer

		Dim ret As Integer

		Dim rsp As T_RESPONSE = New T_RESPONSE()

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N サービス情報書き込み")

		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		' The payload is 190 bytes (192 - 2). The whole service structure, including counters and
		' histories, is sent with CMD_SERVICEINFO.
		info.m_Head.m_Cmd = CMD_SERVICEINFO
		info.m_Head.m_Len = LEN_SERVICEINFO - 2

		' A nonzero rsp.m_Result is returned only when the DLL call succeeded.
		ret = BA7N_Request(info, LEN_SERVICEINFO, rsp, LEN_RESPONSE)
		If (ret = RESULT_OK) Then
			If (rsp.m_Result <> RESULT_OK) Then
				ret = rsp.m_Result
			End If
		End If


		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		AppInfoSetting(app)
	'description	アプリ情報書き込み
	'----------------------------------------------------------------------------------------------
	Public Function AppInfoSetting(ByVal app As T_APPINFO) As Integer

		Dim ret As Integer

		Dim rsp As T_RESPONSE = New T_RESPONSE()

		clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "BA-7N アプリ情報書き込み")

		If (clsGlobal.g_StandAlone) Then
			Return RESULT_OK
		End If

		app.m_Head.m_Cmd = CMD_APPINFO
		' The payload is 10 bytes (12 - 2): m_AppVersion and the 8 reserved bytes.
		app.m_Head.m_Len = LEN_APPINFO - 2

		ret = BA7N_Request(app, LEN_APPINFO, rsp, LEN_RESPONSE)
		If (ret = RESULT_OK) Then
			If (rsp.m_Result <> RESULT_OK) Then
				ret = rsp.m_Result
			End If
		End If


		If (ret <> RESULT_OK) Then
			Ba7nIfErrDlg(ret)
		End If

		Return ret
	End Function

	'----------------------------------------------------------------------------------------------
	'fn		SerialNoToString(byArry)
	'description	シリアル番号を文字列に変換
	'----------------------------------------------------------------------------------------------
	Public Function SerialNoToString(ByVal byArry() As Byte) As String

		Dim strWork As String = ""
		Dim strData As String = ""

		' Bytes are read from the last index down, so index 0 holds the final character, matching
		' the order SerialNoToByteArry writes. For example, {&H31, &H32, 0, &H30} yields nothing
		' for indexes 3 and 2, then 2, then 1, giving 21.
		For i = byArry.Length - 1 To 0 Step -1
			If byArry(i) = 0 Then
				strData = "0"
			Else
				' Convert.ToChar maps the byte value straight to the same UTF-16 code point. A
				' zero byte was already turned into the character 0 above.
				strData = Convert.ToChar(byArry(i))
			End If
			' Leading 0s from the high end are dropped. Once strWork is non-empty, every character
			' is kept, including a 0 inside the number. An empty or all-zero array gives an empty
			' string.
			If (strWork.Length > 0) Or (strData <> "0") Then
				strWork = strWork & strData
			End If
		Next

		Return strWork
	End Function


	'----------------------------------------------------------------------------------------------
	'fn		SerialNoToByteArry(strSerial,byArry)
	'description	シリアル番号を数値配列に変換
	'----------------------------------------------------------------------------------------------
	Public Sub SerialNoToByteArry(ByVal strSerial As String, ByRef byArrySerial() As Byte)

		Dim i As Integer
		Dim strWork As String = ""

		'クリア
		For i = 0 To byArrySerial.Length - 1
			' Every byte is first set to the ASCII character 0 (&H30), the filler that the final
			' loop scans past.
			byArrySerial(i) = Convert.ToByte("0"c)
		Next

		' An empty string leaves the array all &H30, which SerialNoToString reads back as an empty
		' string.
		If (strSerial.Length > 0) Then

			'データセット
			For i = 0 To strSerial.Length - 1
				' Characters are taken from the end of the string, so index 0 gets the last one. A
				' string longer than the array indexes past its end and throws.
				strWork = strSerial.Substring(strSerial.Length - i - 1, 1)
				' A 0 digit is stored as byte 0 rather than &H30, so the scan below does not treat
				' it as filler. SerialNoToString reads byte 0 back as 0.
				If (strWork = "0") Then
					byArrySerial(i) = Convert.ToByte(0)
				Else
					' Convert.ToByte(Char) throws OverflowException for characters above U+00FF.
					byArrySerial(i) = Convert.ToByte(CChar(strWork))
				End If
			Next

			'オーバー部クリア
			For i = byArrySerial.Length - 1 To 0 Step -1
				' Finds the highest byte that is not filler and sets the byte above it to 0. For
				' example, 21 in a 10-byte array gives {&H31, &H32, &H30 x8}; index 1 is found and
				' index 2 becomes 0. A string that fills the array gets no 0.
				If (byArrySerial(i) <> Convert.ToByte("0"c)) Then
					If (i < byArrySerial.Length - 1) Then
						byArrySerial(i + 1) = &H0
					End If
					Exit For
				End If
			Next

		End If

	End Sub

	'----------------------------------------------------------------------------------------------
	'fn		Ba7nIfErrDlg(lErr)
	'description	BA-7Nのエラーメッセージを出力する
	'----------------------------------------------------------------------------------------------
	Public Sub Ba7nIfErrDlg(ByVal lErr As Integer)

		' 1024-byte buffer that receives the DLL's message text.
		Dim msg(1023) As Byte
		Dim errDlg As frmError

		' A negative lErr makes CUInt throw OverflowException before the DLL is called.
		BA7N_DllErrMsg(CUInt(lErr), msg)
		Dim strErr As String = clsCommon.ByteArryToStrNullTrim(msg)

		' The dialog receives only the numeric code. ShowDialog blocks until it closes, and
		' Dispose then releases the form.
		errDlg = New frmError
		errDlg.m_Code = lErr
		errDlg.ShowDialog()
		errDlg.Dispose()
	End Sub

End Class
