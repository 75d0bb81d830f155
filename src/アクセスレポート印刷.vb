' Drives report printing by handing work to external applications and switching the Windows
' default printer around each job. For Access reports, AcPrint writes the print mode, report name,
' font and copy count into the [設定] table of an MDB (or into PRINT.ini), then ExecProc opens that
' MDB through its file association and waits for Access to go away. The label routines first copy
' a template MDB to a per-user file, fill its sheet table with the caller's data, and then call
' AcPrint on that copy. Each print path saves the current default printer, switches to the
' configured one through SetDefaultPrinter with SetDefaultPrinter2 as fallback, and switches back
' afterwards. ExcelPrint follows the same printer pattern around an Excel interop PrintOut, and
' Time_conv formats time strings as Japanese AM/PM text. Option Compare Text makes string
' comparisons in this module case-insensitive, including printer names, file extensions and the
' Time_conv format codes.
Option Compare Text


Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Management
Imports Microsoft.VisualBasic.Compatibility


Module アクセスレポート印刷

    ''' <summary>
    ''' Raises the given window above others; ExecProc uses it on the started process's window, and
    ''' iWaitForExit on each Access window while waiting.
    ''' </summary>
    Private Declare Function BringWindowToTop Lib "user32" (ByVal hWnd As IntPtr) As Boolean

#Region " 外部印刷（Ac)用　"

    Public UOP_sdai As String
    ''' <summary>
    ''' Codes for LockSetForegroundWindow: ExecProc locks before starting the external application,
    ''' so SetForegroundWindow calls from other processes are refused, and it unlocks before
    ''' returning.
    ''' </summary>
    Private Const LSFW_LOCK As Integer = 1
    Private Const LSFW_UNLOCK As Integer = 2
    Private Declare Function LockSetForegroundWindow Lib "user32" (ByVal uLockCode As Integer) As Boolean
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean

#End Region

    Public LTime As List_Time

    ''' <summary>
    ''' Holds a flag, a byte and a three-slot Range array. Because this is a structure, declaring it
    ''' does not allocate the array, so Initialize must run before Range is indexed.
    ''' </summary>
    Public Structure List_Time
        Dim FLG As Boolean
        Dim Ttl As Byte
        ''' <summary>
        ''' VBFixedArray(2) gives bounds 0 to 2, three elements, the same size the ReDim in
        ''' Initialize allocates.
        ''' </summary>
        <VBFixedArray(2)> Dim Range() As Short
        Public Sub Initialize()
            ReDim Range(2)
        End Sub
    End Structure

    ''' <summary>
    ''' Chooses where AcPrint writes its settings: True writes the [設定] table of the MDB, False
    ''' writes PRINT.ini in the application folder.
    ''' </summary>
    Private BlnMdbIni As Boolean = True

    ''' <summary>
    ''' Makes the named printer the Windows default through WMI and reports success. It returns True
    ''' at once when the name already equals the current default, which it reads from the settings
    ''' of a new PrintDocument. If no Win32_Printer instance has that name, the result is never
    ''' assigned, so the function returns False, and that is what makes callers try
    ''' SetDefaultPrinter2.
    ''' </summary>
    Public Function SetDefaultPrinter(ByVal printerName As String) As Boolean
        Dim pDoc As New PrintDocument()
        Dim Wstr As String

        Wstr = pDoc.PrinterSettings.PrinterName
        If Wstr = printerName Then
            pDoc.Dispose()
            Return True
        End If

        Dim searcher As New ManagementObjectSearcher( _
            "Select * from Win32_Printer")
        Dim col As ManagementObjectCollection = searcher.Get()
        Dim printer As ManagementObject
        For Each printer In col
            ' The name comparison ignores case under Option Compare Text. Only the first matching
            ' printer is acted on, because the loop exits right after it.
            If CType(printer("Name"), String) = printerName Then
                '既定のプリンタにする
                Dim result As ManagementBaseObject = _
                    printer.InvokeMethod("SetDefaultPrinter", Nothing, Nothing)
                ' The WMI method reports through returnValue: zero means success, and any other
                ' value yields False.
                Dim returnValue As Long = Convert.ToInt64(result("returnValue"))
                If returnValue <> 0 Then
                    '失敗
                    SetDefaultPrinter = False
                Else
                    '成功
                    SetDefaultPrinter = True
                End If
                Exit For
            End If
        Next printer

        searcher.Dispose()
    End Function

    ''' <summary>
    ''' Fallback for SetDefaultPrinter that goes through the Windows Script Host network object
    ''' instead of WMI. A name that is empty or all spaces returns True without changing anything,
    ''' as does a name that already matches the current default.
    ''' </summary>
    Public Function SetDefaultPrinter2(ByVal printerName As String) As Boolean
        Dim pDoc As New PrintDocument()
        Dim Wstr As String

        Wstr = pDoc.PrinterSettings.PrinterName
        If Wstr = printerName Then
            pDoc.Dispose()
            Return True
        End If
        If Trim(printerName) = "" Then
            pDoc.Dispose()
            Return True
        End If

        'WSHの既定のプリンタ設定機能を使う
        Dim wshNetworkType As Type
        ' The ProgID is resolved at run time and the method is invoked by late binding, so no
        ' reference to the scripting library is needed. A failure here raises an exception to the
        ' caller instead of returning False.
        wshNetworkType = Type.GetTypeFromProgID("WScript.Network")
        Dim wshNetwork As Object
        wshNetwork = Activator.CreateInstance(wshNetworkType)

        wshNetworkType.InvokeMember( _
            "SetDefaultPrinter", _
            System.Reflection.BindingFlags.InvokeMethod, _
            Nothing, _
            wshNetwork, _
            New [Object]() {printerName})

        ' Success is decided by reading the printer name from the same PrintDocument again and
        ' comparing it with the request, not by any return value from the WSH call.
        Wstr = pDoc.PrinterSettings.PrinterName
        If Wstr = printerName Then
            SetDefaultPrinter2 = True
        Else
            SetDefaultPrinter2 = False
        End If
        pDoc.Dispose()

    End Function


    ''' <summary>
    ''' Short form for ordinary reports. No MDB file name is passed, so GetTempName supplies the
    ''' file, and LblFlg False selects the path that switches to the terminal printer.
    ''' </summary>
    Public Function AcPrint(ByVal ReportName As String, ByVal PrintMode As Short, Optional ByVal PrintCount As Short = 1) As Boolean
        Return AcPrint(ReportName, PrintMode, PrintCount, String.Empty, False)
    End Function

    ''' <summary>
    ''' Prints or previews an Access report by writing its parameters into the report database and
    ''' then opening that database with ExecProc. FileName, when given, is a name relative to the
    ''' application folder and is used both for the settings and for the file opened; when it is
    ''' empty, GetTempName supplies both. With LblFlg True the default printer is left as the caller
    ''' set it; otherwise it is switched to the terminal printer for the run and restored
    ''' afterwards. Returns False for an empty ReportName or when an error reaches the handler.
    ''' </summary>
    Public Function AcPrint(ByVal ReportName As String, ByVal PrintMode As Short, ByVal PrintCount As Short, ByVal FileName As String, Optional ByVal LblFlg As Boolean = False) As Boolean

        On Error GoTo L0

        Dim blnRet As Boolean = True
        Dim Wmdbname As String = FileName
        ' Progress marker read by the error handler: it is 0 while the settings are written (and,
        ' on the non-label path, while the printer is switched) and 4 by the time ExecProc runs.
        Dim myStep As Short 'メッセージ出力用

        ' An empty report name only marks the result False; the settings are still written and the
        ' database is still opened.
        If Len(ReportName) = 0 Then
            blnRet = False
        End If

        ' The half-second pause and DoEvents let pending window messages be processed before files
        ' are touched and another application is launched.
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()

        myStep = 0

        Dim sConnect As String
        Dim sSQL As String
        Dim wConne As clsOperateMDB = Nothing
        Dim comm2v As OleDbCommand = Nothing
        If BlnMdbIni = True Then
            '設定テーブルに値を書き込む
            If Wmdbname <> "" Then
                sConnect = System.IO.Path.Combine(My.Application.Info.DirectoryPath, Wmdbname)
            Else
                sConnect = GetTempName()
            End If
            wConne = New clsOperateMDB

            '△１：MDBオープン
            wConne.OpenConnection(sConnect)

            comm2v = New OleDbCommand
            comm2v.Connection = wConne.mConnection
            ' The table is emptied first so that it holds exactly one settings row after the
            ' INSERT.
            sSQL = "DELETE FROM [設定] ;"
            comm2v.CommandText = sSQL
            comm2v.ExecuteNonQuery()

            ' OleDb parameters are positional, so the order of the AddWithValue calls must match
            ' Set1 to Set4 in this statement; the names passed play no part in binding.
            sSQL = "INSERT INTO [設定] (Set1,Set2,Set3,Set4) VALUES (?,?,?,?);"
            comm2v.CommandText = sSQL
            comm2v.Parameters.AddWithValue("Set1", CStr(PrintMode)) ' 1:Print,2:Preview
            comm2v.Parameters.AddWithValue("Set2", ReportName)
            ' A font setting that is blank or equal to "FALSE" (compared without case) is stored
            ' as a single space instead of an empty value.
            comm2v.Parameters.AddWithValue("Set3", IIf((Trim(AppGlobal.System.FontName) = "") Or (UCase(AppGlobal.System.FontName) = "FALSE"), " ", AppGlobal.System.FontName))
            ' The copy count is stored only when it is above 1; otherwise Set4 is an empty string.
            ' Example: PrintCount 3 stores "3", and PrintCount 1 stores "".
            If PrintCount > 1 Then
                comm2v.Parameters.AddWithValue("Set4", CStr(PrintCount))
            Else
                comm2v.Parameters.AddWithValue("Set4", "")
            End If

            comm2v.ExecuteNonQuery()

            '△２：MDBクローズ
            wConne.CloseConnection()
            comm2v.Dispose()
        Else
            '設定テキストにデータを書く
            FileOpen(1, Trim(My.Application.Info.DirectoryPath & "\PRINT.ini"), OpenMode.Output)
            ' Same values in the same order, one per line. The count line is written only when
            ' PrintCount exceeds 1, so the file has three or four lines.
            PrintLine(1, CStr(PrintMode))
            PrintLine(1, ReportName)
            PrintLine(1, IIf((Trim(AppGlobal.System.FontName) = "") Or (UCase(AppGlobal.System.FontName) = "FALSE"), " ", AppGlobal.System.FontName))
            If PrintCount > 1 Then
                PrintLine(1, CStr(PrintCount))
            End If
            FileClose(1)

        End If

        ' Label path: the label callers switch the printer themselves before calling, so no
        ' switching happens here. The path passed to ExecProc is built the same way as the
        ' settings path, so the database opened is the one just written.
        If LblFlg Then
            myStep = 1
            myStep = 2
            myStep = 3

            Dim sdir As String
            If Wmdbname <> "" Then
                sdir = System.IO.Path.Combine(My.Application.Info.DirectoryPath, Wmdbname)
            Else
                sdir = GetTempName()
            End If

            myStep = 4
            ExecProc(sdir, ReportName)
        Else
            Dim MyExcept As MessageDialogErrorException
            Dim defPrinterName As String
            Dim prtDoc As System.Drawing.Printing.PrintDocument
            Dim sw As Boolean
            MyExcept = Nothing
            defPrinterName = String.Empty
            prtDoc = Nothing
            sw = False
            If MyExcept Is Nothing Then
                ' A new PrintDocument reports the current default printer. It is captured before
                ' switching so it can be restored after the report.
                prtDoc = New PrintDocument
                defPrinterName = prtDoc.PrinterSettings.PrinterName
                If prtDoc Is Nothing = False Then
                    prtDoc.Dispose()
                    prtDoc = Nothing
                End If
            End If
            If MyExcept Is Nothing Then
                ' WMI is tried first, and only a False result falls back to WSH. The short sleep
                ' with DoEvents lets the default-printer change settle before Access starts.
                sw = SetDefaultPrinter(AppGlobal.Terminal.PrinterName)
                If sw = False Then
                    sw = SetDefaultPrinter2(AppGlobal.Terminal.PrinterName)
                End If
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End If

            myStep = 1
            myStep = 2
            myStep = 3

            Dim sdir As String
            If Wmdbname <> "" Then
                sdir = System.IO.Path.Combine(My.Application.Info.DirectoryPath, Wmdbname)
            Else
                sdir = GetTempName()
            End If

            myStep = 4
            ' ExecProc does not return until the started process has exited or been killed and,
            ' for an .mdb, until no Access window remains. The restore below therefore happens
            ' after printing.
            ExecProc(sdir, ReportName)

            '印刷実行後デフォルトプリンタを復元
            Dim wPrinterName As String
            ' Whatever the terminal printer setting, the checks below leave wPrinterName equal to
            ' defPrinterName. Example: with terminal "A" and saved "B" it becomes "B", and with an
            ' empty terminal it also becomes "B". When the saved name is empty, no restore is
            ' attempted.
            wPrinterName = AppGlobal.Terminal.PrinterName
            If wPrinterName.Length < 1 Then
                wPrinterName = defPrinterName
            End If
            If wPrinterName <> defPrinterName Then
                wPrinterName = defPrinterName
            End If
            If wPrinterName.Length > 0 Then
                sw = SetDefaultPrinter(wPrinterName)
                If sw = False Then
                    sw = SetDefaultPrinter2(wPrinterName)
                End If
            End If

            If MyExcept Is Nothing = False Then
                Throw MyExcept
            End If
        End If

        Return blnRet

' Error handler: On Error Resume Next stops a second failure during cleanup from re-entering the
' handler. The cleanup calls run whether or not those resources were opened.
L0:
        On Error Resume Next
        ' A message box appears only when myStep is below 3, which covers the settings write and,
        ' on the non-label path, the printer switch. Errors from the launch onward return False
        ' without a message.
        If myStep < 3 Then
            MsgBox(myStep & " :" & Err.Description, MsgBoxStyle.OkOnly)
        End If

        blnRet = False
        ' FileClose on channel 1 covers a failure while PRINT.ini was open. On the MDB path, the
        ' connection is closed and the command disposed if they were created.
        FileClose(1)
        If wConne IsNot Nothing Then wConne.CloseConnection()
        If comm2v IsNot Nothing Then comm2v.Dispose()
        Return blnRet

    End Function


    '2002/12/12 add

    Public Function ExecProc(ByVal pApp As String, ByVal pTitle As String) As Boolean

        ' Opens pApp with its associated application and waits for it to finish. The last open
        ' form is brought to the foreground and the foreground is locked first, so other
        ' processes' SetForegroundWindow calls are refused until the unlock at the end. Returns
        ' False only if an exception is raised while starting or waiting.
        SetForegroundWindow(System.Windows.Forms.Application.OpenForms(System.Windows.Forms.Application.OpenForms.Count - 1).Handle)
        LockSetForegroundWindow(LSFW_LOCK)

        'MS Accessを起動する
        Dim procExcel As Process = Nothing
        Dim blnRes As Boolean = True
        Dim sExt As String
        Dim sBase As String
        Try
            sExt = System.IO.Path.GetExtension(pApp)
            sBase = System.IO.Path.GetFileNameWithoutExtension(pApp)
            ' Process.Start with a file path opens the file through its association. It can return
            ' Nothing when no new process is started, and that case is treated like a timeout.
            procExcel = Process.Start(pApp)
            Dim needError As Boolean = procExcel Is Nothing
            If Not procExcel Is Nothing Then
                BringWindowToTop(procExcel.MainWindowHandle)
                ' needError ends True when no process was obtained or when the process did not
                ' exit within 2 seconds.
                needError = Not (procExcel.WaitForExit(2000))
            End If

            ' Only for .mdb files (extension compared without case) does it then wait on every
            ' MSACCESS process; other file types go straight to cleanup.
            If needError AndAlso sExt = ".mdb" Then
                iWaitForExit("MSACCESS", "Microsoft Access", sBase)
            End If
        Catch ex As Exception
            blnRes = False
        Finally
            ' Whatever happened, a started process that is still running is killed. Errors from
            ' HasExited or Kill are ignored, so Close and the unlock always run.
            If Not procExcel Is Nothing Then
                Try
                    'プロセスがまだ終了していないときは強制的に終了する
                    '直ちに戻る
                    If Not (procExcel.HasExited) Then
                        procExcel.Kill()
                    End If
                Catch ex As Exception
                End Try
                procExcel.Close()
            End If
            procExcel = Nothing
        End Try
        LockSetForegroundWindow(LSFW_UNLOCK)

        Return blnRes
    End Function

    ''' <summary>
    ''' Blocks, polling every 2 seconds, until no process with the given name has a main window, and
    ''' brings each window found to the top on every pass. Processes without a window (handle zero)
    ''' do not keep the loop going. DoEvents keeps this application's forms responsive while it
    ''' waits.
    ''' </summary>
    Public Sub iWaitForExit(ByVal processName As String, ByVal appTitle As String, ByVal fileBaseName As String)
        Dim needContinue As Boolean = False

        Do
            needContinue = False
            Dim allPrcsAccs() As Process = Process.GetProcessesByName(processName)
            Dim processAcc As Process
            For Each processAcc In allPrcsAccs
                Dim hndl As IntPtr = Nothing
                ' hndl is IntPtr.Zero, so the empty Then branch skips processes whose
                ' MainWindowHandle is zero.
                If hndl.Equals(processAcc.MainWindowHandle) Then
                Else
                    If processAcc.ProcessName = processName Then
                        BringWindowToTop(processAcc.MainWindowHandle)
                        needContinue = True
                    End If
                End If
            Next
            If Not needContinue Then
                Exit Do
            End If
            System.Threading.Thread.Sleep(2000)
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub


    ''' <summary>
    ''' Prints one address label. It copies the label template MDB to a per-user file, adds one row
    ''' to atena_sheet from PrintData, and switches the default printer to the terminal label
    ''' printer. It then runs the report through AcPrint with the label flag, closes the file and
    ''' restores the default printer. Errors while filling the table are held in MyExcept, which
    ''' skips the printer switch and the print, and are thrown only after cleanup.
    ''' </summary>
    Public Function RS232c_Atena(ByVal PrintData() As String) As Short
        'テレアポラベル発行

        Dim adp As New OleDbDataAdapter
        Dim wCnt As Integer
        Dim cn As clsOperateMDB
        Dim rw As DataRow
        Dim dst As New DataSet
        Dim dtbl As New DataTable
        Dim sSQL As String
        Dim cnt As Integer
        Dim sw As Boolean
        Dim pSql As String = String.Empty
        Dim wdbname As String
        Dim wOrig As String
        Dim wLabelMdbFileName As String

        ' The user ID in the name gives each user a separate working copy in the application
        ' folder. This relative name is also what AcPrint later combines with the same folder.
        pSql = "tellaclp_atena_" & AppGlobal.User.UserID & ".mdb" & ""
        PrnDbName = System.IO.Path.Combine(My.Application.Info.DirectoryPath, pSql)

        'ドキュメントの印刷中のため、ファイルは削除できません。
        If Dir(PrnDbName) <> "" Then My.Computer.FileSystem.DeleteFile(PrnDbName)

        wLabelMdbFileName = "label2000"

        ' The terminal's own template name is used only when UseRemoteApp is set and that name is
        ' not blank; otherwise label2000 is used.
        If AppGlobal.System.UseRemoteApp = True And AppGlobal.Terminal.LabelMdbFileName.Trim() <> "" Then
            wLabelMdbFileName = AppGlobal.Terminal.LabelMdbFileName
        End If

        wOrig = GetTemplateRpt(wLabelMdbFileName)
        FileCopy(wOrig, PrnDbName)

        cn = New clsOperateMDB

        'テンプレートＭＤＢを開く
        cn.OpenConnection(PrnDbName)

        Dim MyExcept As MessageDialogErrorException
        MyExcept = Nothing

        Try
            'テレアポデータテーブルの内容を全削除する
            dtbl.Clear()

            sSQL = "SELECT * FROM atena_sheet;"
            Dim comm10 As New OleDbCommand(sSQL, cn.mConnection)
            adp.SelectCommand = comm10
            adp.Fill(dst, "atena_sheet")
            dtbl = dst.Tables("atena_sheet")

            rw = dtbl.NewRow

            ' Four fields fill post, the two address lines and the name; six fields add the two
            ' lines of a second address. Any other length still adds the row, with none of these
            ' columns set.
            If PrintData.Length = 4 Then
                rw("post") = PrintData(0)
                rw("add1_1") = PrintData(1)
                rw("add1_2") = PrintData(2)
                rw("na1") = PrintData(3)
            ElseIf PrintData.Length = 6 Then
                rw("post") = PrintData(0)
                rw("add1_1") = PrintData(1)
                rw("add1_2") = PrintData(2)
                rw("add2_1") = PrintData(3)
                rw("add2_2") = PrintData(4)
                rw("na1") = PrintData(5)
            End If

            dtbl.Rows.Add(rw)

            ' The command builder derives the INSERT from the SELECT on comm10, so Update writes
            ' the new row to atena_sheet in the file.
            Dim comb1 As New OleDbCommandBuilder(adp)
            cnt = adp.Update(dst, "atena_sheet")
            comb1.Dispose()

            comm10.Dispose()

        Catch oExcept As MessageDialogErrorException
            MyExcept = oExcept
        Catch ex As Exception
            MyExcept = New ExceptionDbUpdate(ex.Message, ex)
        End Try

        'ラベルプリンタをデフォルトプリンタに設定する
        Dim defPrinterName As String
        defPrinterName = String.Empty
        Dim prtDoc As System.Drawing.Printing.PrintDocument
        prtDoc = Nothing
        ' The current default is saved only when the data step succeeded. Otherwise defPrinterName
        ' stays empty, and the restore below is skipped.
        If MyExcept Is Nothing Then
            Try
                prtDoc = New PrintDocument
                defPrinterName = prtDoc.PrinterSettings.PrinterName
            Catch ex As Exception
            Finally
                If prtDoc Is Nothing = False Then
                    prtDoc.Dispose()
                    prtDoc = Nothing
                End If
            End Try
        End If
        If MyExcept Is Nothing Then
            sw = SetDefaultPrinter(AppGlobal.Terminal.LabelPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(AppGlobal.Terminal.LabelPrinterName)
            End If
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        End If

        ' An empty AtenaLabelRptName selects the default report atena_sheet_s. Mode 0 and copy
        ' count 1 are passed, and the AcPrint result is not used.
        If MyExcept Is Nothing Then
            If AppGlobal.System.AtenaLabelRptName.Trim() = "" Then
                If AcPrint("atena_sheet_s", 0, 1, pSql, True) = False Then
                End If
            Else
                AcPrint(AppGlobal.System.AtenaLabelRptName.Trim(), 0, 1, pSql, True)
            End If
        End If

        ' The connection stays open through AcPrint and is closed only afterwards.
        If cn Is Nothing = False Then
            cn.CloseConnection()
            cn.Dispose()
            cn = Nothing
        End If

        '印刷実行後デフォルトプリンタを復元
        Dim wPrinterName As String
        wPrinterName = AppGlobal.Terminal.PrinterName
        If wPrinterName.Length < 1 Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName <> defPrinterName Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName.Length > 0 Then
            sw = SetDefaultPrinter(wPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(wPrinterName)
            End If
        End If

        ' A held error is thrown after the file is closed and the printer restored.
        If MyExcept Is Nothing = False Then
            Throw MyExcept
        End If
    End Function

    ''' <summary>
    ''' Same flow as RS232c_Atena, but for many addresses: each element of pPrintData becomes pNum
    ''' identical rows. Example: 2 records with pNum 3 give 6 rows, the first record three times and
    ''' then the second. A pNum of 0 or less adds no rows, and neither does an empty array.
    ''' </summary>
    Public Function Print自治体宛名(ByVal pPrintData() As RptData2, ByVal pNum As Integer) As Short
        '自治体宛名印刷

        Dim xCnt As Integer
        Dim yCnt As Integer
        Dim adp As New OleDbDataAdapter
        Dim wCnt As Integer
        Dim cn As clsOperateMDB
        Dim rw As DataRow
        Dim dst As New DataSet
        Dim dtbl As New DataTable
        Dim sSQL As String
        Dim cnt As Integer
        Dim sw As Boolean
        Dim pSql As String = String.Empty
        Dim wdbname As String
        Dim wOrig As String
        Dim wLabelMdbFileName As String

        pSql = "tellaclp_atena_" & AppGlobal.User.UserID & ".mdb" & ""
        PrnDbName = System.IO.Path.Combine(My.Application.Info.DirectoryPath, pSql)

        'ドキュメントの印刷中のため、ファイルは削除できません。
        If Dir(PrnDbName) <> "" Then My.Computer.FileSystem.DeleteFile(PrnDbName)

        wLabelMdbFileName = "label2000"

        If AppGlobal.System.UseRemoteApp = True And AppGlobal.Terminal.LabelMdbFileName.Trim() <> "" Then
            wLabelMdbFileName = AppGlobal.Terminal.LabelMdbFileName
        End If

        wOrig = GetTemplateRpt(wLabelMdbFileName)
        FileCopy(wOrig, PrnDbName)

        cn = New clsOperateMDB

        'テンプレートＭＤＢを開く
        cn.OpenConnection(PrnDbName)

        Dim MyExcept As MessageDialogErrorException
        MyExcept = Nothing

        Try
            'テレアポデータテーブルの内容を全削除する
            dtbl.Clear()

            sSQL = "SELECT * FROM atena_sheet;"
            Dim comm10 As New OleDbCommand(sSQL, cn.mConnection)
            adp.SelectCommand = comm10
            adp.Fill(dst, "atena_sheet")
            dtbl = dst.Tables("atena_sheet")

            For xCnt = 0 To UBound(pPrintData)
                For yCnt = 1 To pNum
                    rw = dtbl.NewRow

                    rw("post") = pPrintData(xCnt).wZip
                    rw("add1_1") = pPrintData(xCnt).wAdd1_1
                    rw("add1_2") = pPrintData(xCnt).wAdd1_2
                    ' wName and wHono are joined with vbCrLf into the single na1 field.
                    rw("na1") = pPrintData(xCnt).wName & vbCrLf & pPrintData(xCnt).wHono
                    dtbl.Rows.Add(rw)
                Next
            Next

            Dim comb1 As New OleDbCommandBuilder(adp)
            cnt = adp.Update(dst, "atena_sheet")
            comb1.Dispose()

            comm10.Dispose()

        Catch oExcept As MessageDialogErrorException
            MyExcept = oExcept
        Catch ex As Exception
            MyExcept = New ExceptionDbUpdate(ex.Message, ex)
        End Try

        'ラベルプリンタをデフォルトプリンタに設定する
        Dim defPrinterName As String
        defPrinterName = String.Empty
        Dim prtDoc As System.Drawing.Printing.PrintDocument
        prtDoc = Nothing
        If MyExcept Is Nothing Then
            Try
                prtDoc = New PrintDocument
                defPrinterName = prtDoc.PrinterSettings.PrinterName
            Catch ex As Exception
            Finally
                If prtDoc Is Nothing = False Then
                    prtDoc.Dispose()
                    prtDoc = Nothing
                End If
            End Try
        End If

        If MyExcept Is Nothing Then
            sw = SetDefaultPrinter(AppGlobal.Terminal.LabelPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(AppGlobal.Terminal.LabelPrinterName)
            End If
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        End If

        If MyExcept Is Nothing Then
            If AppGlobal.System.AtenaLabelRptName.Trim() = "" Then
                If AcPrint("atena_sheet_s", 0, 1, pSql, True) = False Then
                End If
            Else
                AcPrint(AppGlobal.System.AtenaLabelRptName.Trim(), 0, 1, pSql, True)
            End If
        End If

        If cn Is Nothing = False Then
            cn.CloseConnection()
            cn.Dispose()
            cn = Nothing
        End If
        '印刷実行後デフォルトプリンタを復元
        Dim wPrinterName As String
        wPrinterName = AppGlobal.Terminal.PrinterName
        If wPrinterName.Length < 1 Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName <> defPrinterName Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName.Length > 0 Then
            sw = SetDefaultPrinter(wPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(wPrinterName)
            End If
        End If

        If MyExcept Is Nothing = False Then
            Throw MyExcept
        End If
    End Function

    '2002/12/10 Add

    'RS232c_send 様式：宅配など 仮でラベル様式になってます
    Public Sub RS232c_send(ByVal PrintData As ArrayList)
        'PrintData ４０行より多い時に対応するよう修正
        Dim xCnt As Integer
        ' Prints bar labels from an ArrayList whose items are String arrays of at least seven
        ' values. Unlike the address routines, file preparation is inside a Try. A failure there
        ' becomes ExceptionDbConnect (unless it is already a MessageDialogErrorException), and
        ' every later step except the restore and the rethrow is skipped.
        Dim cn As clsOperateMDB = Nothing
        Dim adp As New OleDbDataAdapter
        Dim wCnt As Integer
        Dim rw As DataRow
        Dim dst As New DataSet
        Dim dtbl As New DataTable
        Dim sSQL As String
        Dim cnt As Integer
        Dim sw As Boolean
        Dim MyExcept As MessageDialogErrorException = Nothing

        Dim pSql As String = String.Empty
        ' The send routines share this tellaclp_send_ file name, which is separate from the
        ' tellaclp_atena_ file used by the address routines.
        pSql = "tellaclp_send_" & AppGlobal.User.UserID & ".mdb" & ""

        Try
            PrnDbName = My.Application.Info.DirectoryPath & "\" & pSql
            If Dir(PrnDbName) <> "" Then
                My.Computer.FileSystem.DeleteFile(PrnDbName)
            End If

            Dim wLabelMdbFileName As String
            wLabelMdbFileName = "label2000"


            If AppGlobal.System.UseRemoteApp = True And AppGlobal.Terminal.LabelMdbFileName.Trim() <> "" Then
                wLabelMdbFileName = AppGlobal.Terminal.LabelMdbFileName
            End If

            Dim wOrig As String
            wOrig = GetTemplateRpt(wLabelMdbFileName)
            FileCopy(wOrig, PrnDbName)

            cn = New clsOperateMDB

            'テンプレートＭＤＢを開く
            cn.OpenConnection(PrnDbName)

        Catch oExcept As MessageDialogErrorException
            MyExcept = oExcept
        Catch ex As Exception
            MyExcept = New ExceptionDbConnect(ex.Message, ex)
        End Try

        If MyExcept Is Nothing Then
            Try
                'テレアポデータテーブルの内容を全削除する
                dtbl.Clear()

                sSQL = "SELECT * FROM label_sheet;"
                Dim comm10 As New OleDbCommand(sSQL, cn.mConnection)
                adp.SelectCommand = comm10
                adp.Fill(dst, "label_sheet")
                dtbl = dst.Tables("label_sheet")

                Dim prnS() As String
                'ラベルシートテーブルにデータをセットする
                For xCnt = 0 To PrintData.Count - 1 Step 1
                    prnS = CType(PrintData(xCnt), String())
                    rw = dtbl.NewRow
                    rw("SORT") = xCnt
                    rw("SORT2") = "0"
                    rw("L_key0") = prnS(0)
                    rw("L_key1") = prnS(1)
                    rw("L_key2") = prnS(2)
                    rw("L_key3") = prnS(3)
                    rw("L_key4") = prnS(4)
                    rw("L_key5") = prnS(5)
                    rw("L_key6") = prnS(6)
                    dtbl.Rows.Add(rw)
                Next

                Dim comb1 As New OleDbCommandBuilder(adp)
                cnt = adp.Update(dst, "label_sheet")
                comb1.Dispose()

                comm10.Dispose()

            Catch oExcept As MessageDialogErrorException
                MyExcept = oExcept
            Catch ex As Exception
                MyExcept = New ExceptionDbUpdate(ex.Message, ex)
            End Try
        End If

        'ラベルプリンタをデフォルトプリンタに設定する
        Dim defPrinterName As String
        defPrinterName = String.Empty
        Dim prtDoc As System.Drawing.Printing.PrintDocument
        prtDoc = Nothing
        If MyExcept Is Nothing Then
            Try
                prtDoc = New PrintDocument
                defPrinterName = prtDoc.PrinterSettings.PrinterName
            Catch ex As Exception
            Finally
                If prtDoc Is Nothing = False Then
                    prtDoc.Dispose()
                    prtDoc = Nothing
                End If
            End Try
        End If

        If MyExcept Is Nothing Then
            sw = SetDefaultPrinter(AppGlobal.Terminal.LabelPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(AppGlobal.Terminal.LabelPrinterName)
            End If
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        End If

        If MyExcept Is Nothing Then
            If AppGlobal.System.BarLabelRptName.Trim() = "" Then
                ' rpt_label70 is used when BarLabelRptName is blank.
                If AcPrint("rpt_label70", 0, 1, pSql, True) = False Then
                End If
            Else
                AcPrint(AppGlobal.System.BarLabelRptName.Trim(), 0, 1, pSql, True)
            End If
        End If

        If cn Is Nothing = False Then
            cn.CloseConnection()
            cn.Dispose()
            cn = Nothing
        End If
        '印刷実行後デフォルトプリンタを復元
        Dim wPrinterName As String
        wPrinterName = AppGlobal.Terminal.PrinterName
        If wPrinterName.Length < 1 Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName <> defPrinterName Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName.Length > 0 Then
            sw = SetDefaultPrinter(wPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(wPrinterName)
            End If
        End If

        If MyExcept Is Nothing = False Then
            Throw MyExcept
        End If
    End Sub
    'RS233c_send 様式：勘定提携
    Public Sub RS233c_send(ByVal PrintData As ArrayList)
        'PrintData ４０行より多い時に対応するよう修正
        Dim xCnt As Integer
        ' Same as RS232c_send except for the report chosen: KSenseiLabelRptName, or rpt_label70
        ' when that is blank.
        Dim cn As clsOperateMDB = Nothing
        Dim adp As New OleDbDataAdapter
        Dim wCnt As Integer
        Dim rw As DataRow
        Dim dst As New DataSet
        Dim dtbl As New DataTable
        Dim sSQL As String
        Dim cnt As Integer
        Dim sw As Boolean
        Dim MyExcept As MessageDialogErrorException = Nothing

        Dim pSql As String = String.Empty
        pSql = "tellaclp_send_" & AppGlobal.User.UserID & ".mdb" & ""

        Try
            PrnDbName = My.Application.Info.DirectoryPath & "\" & pSql
            If Dir(PrnDbName) <> "" Then
                My.Computer.FileSystem.DeleteFile(PrnDbName)
            End If

            Dim wLabelMdbFileName As String
            wLabelMdbFileName = "label2000"


            If AppGlobal.System.UseRemoteApp = True And AppGlobal.Terminal.LabelMdbFileName.Trim() <> "" Then
                wLabelMdbFileName = AppGlobal.Terminal.LabelMdbFileName
            End If

            Dim wOrig As String
            wOrig = GetTemplateRpt(wLabelMdbFileName)
            FileCopy(wOrig, PrnDbName)

            cn = New clsOperateMDB

            'テンプレートＭＤＢを開く
            cn.OpenConnection(PrnDbName)

        Catch oExcept As MessageDialogErrorException
            MyExcept = oExcept
        Catch ex As Exception
            MyExcept = New ExceptionDbConnect(ex.Message, ex)
        End Try

        If MyExcept Is Nothing Then
            Try
                'テレアポデータテーブルの内容を全削除する
                dtbl.Clear()

                sSQL = "SELECT * FROM label_sheet;"
                Dim comm10 As New OleDbCommand(sSQL, cn.mConnection)
                adp.SelectCommand = comm10
                adp.Fill(dst, "label_sheet")
                dtbl = dst.Tables("label_sheet")

                Dim prnS() As String
                'ラベルシートテーブルにデータをセットする
                For xCnt = 0 To PrintData.Count - 1 Step 1
                    prnS = CType(PrintData(xCnt), String())
                    rw = dtbl.NewRow
                    rw("SORT") = xCnt
                    rw("SORT2") = "0"
                    rw("L_key0") = prnS(0)
                    rw("L_key1") = prnS(1)
                    rw("L_key2") = prnS(2)
                    rw("L_key3") = prnS(3)
                    rw("L_key4") = prnS(4)
                    rw("L_key5") = prnS(5)
                    rw("L_key6") = prnS(6)
                    dtbl.Rows.Add(rw)
                Next

                Dim comb1 As New OleDbCommandBuilder(adp)
                cnt = adp.Update(dst, "label_sheet")
                comb1.Dispose()

                comm10.Dispose()

            Catch oExcept As MessageDialogErrorException
                MyExcept = oExcept
            Catch ex As Exception
                MyExcept = New ExceptionDbUpdate(ex.Message, ex)
            End Try
        End If

        'ラベルプリンタをデフォルトプリンタに設定する
        Dim defPrinterName As String
        defPrinterName = String.Empty
        Dim prtDoc As System.Drawing.Printing.PrintDocument
        prtDoc = Nothing
        If MyExcept Is Nothing Then
            Try
                prtDoc = New PrintDocument
                defPrinterName = prtDoc.PrinterSettings.PrinterName
            Catch ex As Exception
            Finally
                If prtDoc Is Nothing = False Then
                    prtDoc.Dispose()
                    prtDoc = Nothing
                End If
            End Try
        End If

        If MyExcept Is Nothing Then
            sw = SetDefaultPrinter(AppGlobal.Terminal.LabelPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(AppGlobal.Terminal.LabelPrinterName)
            End If
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        End If

        ' The default report rpt_label70 or the configured report is tried once.
        While MyExcept Is Nothing

            If AppGlobal.System.KSenseiLabelRptName.Trim() = "" Then
                If AcPrint("rpt_label70", 0, 1, pSql, True) Then
                    Exit While
                End If
                Exit While
            Else
                If AcPrint(AppGlobal.System.KSenseiLabelRptName.Trim(), 0, 1, pSql, True) = False Then
                Else
                    Exit While
                End If
                Exit While
            End If
        End While

        If cn Is Nothing = False Then
            cn.CloseConnection()
            cn.Dispose()
            cn = Nothing
        End If
        '印刷実行後デフォルトプリンタを復元
        Dim wPrinterName As String
        wPrinterName = AppGlobal.Terminal.PrinterName
        If wPrinterName.Length < 1 Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName <> defPrinterName Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName.Length > 0 Then
            sw = SetDefaultPrinter(wPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(wPrinterName)
            End If
        End If

        If MyExcept Is Nothing = False Then
            Throw MyExcept
        End If
    End Sub

    ''' <summary>
    ''' Converts a time string that starts with a two-digit hour into Japanese AM/PM text, in the
    ''' format chosen by cnv. Both parameters are ByRef, and wdstr is trimmed in place (and for W2
    ''' also cut to two characters), so the caller's variable changes. Empty input gives an empty
    ''' string, an unknown code returns the trimmed input, and any conversion error, such as
    ''' non-digits, jumps to L0 and gives an empty string.
    ''' </summary>
    Public Function Time_conv(ByRef wdstr As String, ByRef cnv As String) As String

        On Error GoTo L0

        wdstr = Trim(wdstr)
        If wdstr = "" Then Return ("")

        Select Case cnv

            ' W2 keeps only the hour, in full-width digits. Example: "09:30" gives 午前９時, "14:05"
            ' gives 午後２時, and "12" gives 午後０時 because 12 minus 12 is 0.
            Case "W2"
                wdstr = Left(wdstr, 2)
                If CShort(wdstr) < 12 Then
                    Return ("午前" & StrConv(CStr(CShort(wdstr)), VbStrConv.Wide, 0) & "時")
                Else
                    Return ("午後" & StrConv(CStr(CShort(wdstr) - 12), VbStrConv.Wide, 0) & "時")
                End If

            ' W4 adds minutes in full-width digits, read from position 3, or from position 4 when
            ' a colon follows the hour. Example: "0930" and "09:30" both give 午前９時３０分, and "13:05"
            ' gives 午後１時５分 because CShort drops the leading zero.
            Case "W4"
                Dim xwd As Short
                Dim cwd As String
                xwd = 3
                If CShort(Left(wdstr, 2)) < 12 Then
                    cwd = "午前" & StrConv(CStr(CShort(Left(wdstr, 2))), VbStrConv.Wide, 0) & "時"
                    If Mid(wdstr, 3, 1) = ":" Then xwd = 4
                    Return (cwd & StrConv(CStr(CShort(Mid(wdstr, xwd))), VbStrConv.Wide, 0) & "分")
                Else
                    cwd = "午後" & StrConv(CStr(CShort(Left(wdstr, 2)) - 12), VbStrConv.Wide, 0) & "時"
                    If Mid(wdstr, 3, 1) = ":" Then xwd = 4
                    Return (cwd & StrConv(CStr(CShort(Mid(wdstr, xwd))), VbStrConv.Wide, 0) & "分")
                End If

            ' W4h uses half-width digits and pads minutes to two places. Example: "13:05" gives
            ' 午後1時05分.
            Case "W4h"
                Dim xwd As Short
                Dim cwd As String
                xwd = 3
                If CShort(Left(wdstr, 2)) < 12 Then
                    cwd = "午前" & CStr(CShort(Left(wdstr, 2))) & "時"
                    If Mid(wdstr, 3, 1) = ":" Then xwd = 4
                    Return (cwd & VB6.Format(Mid(wdstr, xwd), "00") & "分")
                Else
                    cwd = "午後" & CStr(CShort(Left(wdstr, 2)) - 12) & "時"
                    If Mid(wdstr, 3, 1) = ":" Then xwd = 4
                    Return (cwd & VB6.Format(Mid(wdstr, xwd), "00") & "分")
                End If

            ' W4c works like W4 but omits the minutes part when it is zero. Example: "1000" gives
            ' 午前１０時, and "10:15" gives 午前１０時１５分.
            Case "W4c"
                Dim xwd As Short
                Dim cwd As String
                xwd = 3
                If CShort(Left(wdstr, 2)) < 12 Then
                    cwd = "午前" & StrConv(CStr(CShort(Left(wdstr, 2))), VbStrConv.Wide, 0) & "時"
                    If Mid(wdstr, 3, 1) = ":" Then xwd = 4
                    If CShort(Mid(wdstr, xwd)) = 0 Then
                        Return (cwd)
                    Else
                        Return (cwd & StrConv(CStr(CShort(Mid(wdstr, xwd))), VbStrConv.Wide, 0) & "分")
                    End If
                Else
                    cwd = "午後" & StrConv(CStr(CShort(Left(wdstr, 2)) - 12), VbStrConv.Wide, 0) & "時"
                    If Mid(wdstr, 3, 1) = ":" Then xwd = 4
                    If CShort(Mid(wdstr, xwd)) = 0 Then
                        Return (cwd)
                    Else
                        Return (cwd & StrConv(CStr(CShort(Mid(wdstr, xwd))), VbStrConv.Wide, 0) & "分")
                    End If
                End If

            Case Else

                Return (wdstr)

        End Select

' Reached only through the error handler, because the Select returns in every case before it.
L0:
        Return ("")

    End Function

#Region " エクセル印刷　"

    ''' <summary>
    ''' Prints or previews a workbook through Excel automation, with the terminal printer made the
    ''' Windows default for the duration. Preview shows Excel and calls PrintOut with Preview on the
    ''' terminal printer; otherwise PrintOut prints the whole workbook to the default printer, which
    ''' by then is the terminal printer. The workbook is then closed with changes saved, the COM
    ''' references are released, Excel is quit and the saved default printer is restored. On error,
    ''' the handler does its own cleanup and shows a message box.
    ''' </summary>
    Public Sub ExcelPrint(ByVal PrevMode As Boolean, ByVal pFile As String)

        On Error GoTo L0

        Dim axw As New Microsoft.Office.Interop.Excel.Application

        Dim wRet As Boolean
        Dim pSql As String
        Dim Err_Excepton As MessageDialogErrorException

        Dim wBooks As Microsoft.Office.Interop.Excel.Workbooks
        Dim wBook As Microsoft.Office.Interop.Excel.Workbook

        Dim wSheets As Microsoft.Office.Interop.Excel.Sheets
        Dim wSheet As Microsoft.Office.Interop.Excel.Worksheet

        Dim sw As Boolean

        wBooks = axw.Workbooks
        wBook = wBooks.Open(pFile)

        wSheets = wBook.Worksheets
        ' The first worksheet is taken only so that it can be released along with the other
        ' references.
        wSheet = wSheets(1)

        Err_Excepton = Nothing

        Dim defPrinterName As String
        defPrinterName = String.Empty
        Dim prtDoc As System.Drawing.Printing.PrintDocument
        prtDoc = Nothing
        sw = False
        If Err_Excepton Is Nothing Then
            prtDoc = New PrintDocument
            defPrinterName = prtDoc.PrinterSettings.PrinterName
            If prtDoc Is Nothing = False Then
                prtDoc.Dispose()
                prtDoc = Nothing
            End If
        End If
        If Err_Excepton Is Nothing Then
            sw = SetDefaultPrinter(AppGlobal.Terminal.PrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(AppGlobal.Terminal.PrinterName)
            End If
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        End If

        If PrevMode Then

            If System.Environment.OSVersion.Version.Major >= 6 Then
                ' OSがVISTA以上なら
                axw.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
                axw.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
            End If

            axw.Visible = True

            ' Preview passes the terminal printer explicitly as ActivePrinter, with one collated
            ' copy; the plain print relies on the default printer switched above.
            Call wBook.PrintOut(Copies:=1, Preview:=True, ActivePrinter:=AppGlobal.Terminal.PrinterName, Collate:=True)

        Else

            Call wBook.PrintOut()

        End If


        ' ブックを閉じます。
        wBook.Close(savechanges:=True)

        ' 使い終わったオブジェクトは解放してください。
        MRComObject(wSheet)
        MRComObject(wSheets)
        MRComObject(wBook)
        MRComObject(wBooks)

        ' アプリケーションを終了します。
        axw.Quit()
        ' Quit comes after the workbook objects are released and before Excel itself is released.
        MRComObject(axw)

        '印刷実行後デフォルトプリンタを復元
        Dim wPrinterName As String
        wPrinterName = AppGlobal.Terminal.PrinterName
        If wPrinterName.Length < 1 Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName <> defPrinterName Then
            wPrinterName = defPrinterName
        End If
        If wPrinterName.Length > 0 Then
            sw = SetDefaultPrinter(wPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(wPrinterName)
            End If
        End If

        If Err_Excepton Is Nothing = False Then
            Throw Err_Excepton
        End If

        On Error GoTo 0
        Exit Sub

L0:

        ' On error the workbook references and the Excel application are released, and the saved
        ' default printer is set back, before the message is shown.
        MRComObject(wSheet)
        MRComObject(wSheets)
        MRComObject(wBook)
        MRComObject(wBooks)
        axw.Quit()
        MRComObject(axw)
        ' The handler restores defPrinterName directly. If the error came before that name was
        ' captured, it is empty and no restore is attempted.
        If Len(defPrinterName) > 0 Then
            sw = SetDefaultPrinter(defPrinterName)
            If sw = False Then
                sw = SetDefaultPrinter2(defPrinterName)
            End If
        End If

        If PrevMode Then
            MsgBox("プレビュー時にエラーが発生しました", MsgBoxStyle.OkOnly, "印刷")
        Else
            MsgBox("印刷時にエラーが発生しました", MsgBoxStyle.OkOnly, "印刷")
        End If

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Releases a COM wrapper fully by calling ReleaseComObject until its reference count reaches
    ''' zero. Arguments that are Nothing or not COM objects are ignored, and any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub MRComObject(ByVal objCom As Object)
        Try
            If Not objCom Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(objCom) Then
                Dim i As Integer
                Do
                    i = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                Loop Until i <= 0
            End If
        Catch
        Finally
            ' Assigning Nothing affects only this ByVal copy; the caller's variable still holds
            ' the released wrapper.
            objCom = Nothing
        End Try
    End Sub

#End Region

End Module
