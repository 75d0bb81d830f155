' Edits printer assignments in one of two modes chosen by p_Mode before the form loads. Mode 0
' edits the terminal's general and label printer names, and Close writes them to
' AppGlobal.Terminal. Mode 1 loads up to eleven slots from tormedex rows with c_id "87", and Close
' writes each slot back through updatePrinter. The user picks a slot with its radio button, label
' or count box. MoveButton copies the selected installed driver into that slot and DeleteButton
' clears it. The shared MySql field carries each statement to updatePrinter, and FG_txt decides
' between INSERT, UPDATE and DELETE.
Option Compare Text
Imports System.Windows.Forms
Imports System.Drawing.Printing

Public Class プリンター設定
	Inherits 帳票_Basis

	''' <summary>
	''' One flag per slot, 0 to 10: True when tormedex held a row for that c_key at load time.
	''' </summary>
	Private FG_txt(10) As Boolean
    Private Take As String
	''' <summary>
	''' Holds "86" in mode 0 and "87" in mode 1. CloseButton uses it to choose between terminal
	''' properties and the database, and it is the c_id in every statement.
	''' </summary>
	Private Com_ID As String
	''' <summary>
	''' Highest slot index in use: 1 in mode 0 and 10 in mode 1. CloseButton resets it to 10 before
	''' saving.
	''' </summary>
	Private ii As Short
    Private Const BIF_RETURNONLYFSDIRS As Integer = 1
    Private Const DC_PAPERNAMES As Short = 16
    Private Const DC_BINNAMES As Short = 12
    ''' <summary>
    ''' Statement text handed to updatePrinter without a parameter. Each caller assigns it
    ''' immediately before the call, so its value never carries over between slots.
    ''' </summary>
    Private MySql As String

	''' <summary>
	''' Read only in the Load handler, so the caller must set it before the form is shown.
	''' </summary>
	Public p_Mode As Short = 0

    ''' <summary>
    ''' Background for a slot label whose driver name is not among the printers installed on this
    ''' machine.
    ''' </summary>
    Private ReadOnly DisableDriverColor As Color = Color.Red

	''' <summary>
	''' Releases the error box that the Load handler sets up with InitializeErrorBox.
	''' </summary>
	Private Sub プリンター設定_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Call DisposeErrorBox()
	End Sub

	Private Sub snklp200_k_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        Dim DataTable1 As DataTable = Nothing

        Call InitializeErrorBox(Me, AppGlobal.System)

        ' Mode 0 shows only slots 0 and 1, filled from the terminal settings. The paper-size combo
        ' is visible only in this mode.
        If (p_Mode = 0) Then
            ii = 1
            Com_ID = "86"
            opt_prn_0.Text = "一 般"
            opt_prn_1.Text = "ラベラ"
            lbl_prn_0.Text = AppGlobal.Terminal.PrinterName
            lbl_prn_1.Text = AppGlobal.Terminal.LabelPrinterName
            opt_prn_2.Visible = False : lbl_prn_2.Visible = False
            opt_prn_3.Visible = False : lbl_prn_3.Visible = False
            opt_prn_4.Visible = False : lbl_prn_4.Visible = False
            opt_prn_5.Visible = False : lbl_prn_5.Visible = False
            opt_prn_6.Visible = False : lbl_prn_6.Visible = False
            opt_prn_7.Visible = False : lbl_prn_7.Visible = False
            opt_prn_8.Visible = False : lbl_prn_8.Visible = False
            opt_prn_9.Visible = False : lbl_prn_9.Visible = False
            opt_prn_10.Visible = False : lbl_prn_10.Visible = False
            cmb_Label.Visible = True
            lblPSize.Visible = True

            ' Makes the label printer the default for a moment, so that 用紙なに, which reads
            ' PrintDocument1's printer settings, lists that printer's paper sizes. The general
            ' printer is then restored as default. SetDefaultPrinter2 is tried only when
            ' SetDefaultPrinter returns False.
            If Trim(AppGlobal.Terminal.LabelPrinterName) <> "" Then
                If アクセスレポート印刷.SetDefaultPrinter(AppGlobal.Terminal.LabelPrinterName) = False Then アクセスレポート印刷.SetDefaultPrinter2(AppGlobal.Terminal.LabelPrinterName)
                ' Pauses and pumps messages after switching the default printer and before the
                ' paper sizes are read.
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()
                用紙なに()
                If アクセスレポート印刷.SetDefaultPrinter(AppGlobal.Terminal.PrinterName) = False Then アクセスレポート印刷.SetDefaultPrinter2(AppGlobal.Terminal.PrinterName)
            End If
        ElseIf (p_Mode = 1) Then
            ' Mode 1 clears all eleven load flags before reading, so a slot with no row stays
            ' False and is inserted on close.
            cmb_Label.Visible = False
            lblPSize.Visible = False
            ii = 10
            For i As Short = 0 To ii
                FG_txt(i) = False
            Next i
            Com_ID = "87" ' こまんどID
            ' Every row for this command ID is read in one query, and its c_key text decides which
            ' slot's controls receive it.
            MySql = "SELECT * FROM tormedex WHERE c_id = '" & Com_ID & "' ORDER BY c_key;"
            DataTable1 = AppGlobal.DB.GetDataTable(MySql)
			If DataTable1.Rows.Count > 0 Then
                For i As Short = 0 To CShort(DataTable1.Rows.Count - 1)
                    ' Slots 0 to 9 take a printer name (c_data) and a count (c_wk). Slot 10 has no
                    ' count box and instead carries the PDF folder (c_ad), PDF file name (c_seki)
                    ' and overlay path (c_ad1). A c_key outside "0" to "10" fills no control.
                    Select Case DispString(DataTable1.Rows(i).Item("c_key"), 1, 0)
                        Case "0"
                            lbl_prn_0.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_0.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "1"
                            lbl_prn_1.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_1.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "2"
                            lbl_prn_2.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_2.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "3"
                            lbl_prn_3.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_3.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "4"
                            lbl_prn_4.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_4.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "5"
                            lbl_prn_5.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_5.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "6"
                            lbl_prn_6.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_6.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "7"
                            lbl_prn_7.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_7.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "8"
                            lbl_prn_8.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_8.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "9"
                            lbl_prn_9.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            txtPPM_9.Text = DispString(DataTable1.Rows(i).Item("c_wk"), 1, 0)
                        Case "10"
                            lbl_prn_10.Text = DispString(DataTable1.Rows(i).Item("c_data"), 1, 0)
                            lbl_PDFpath.Text = DispString(DataTable1.Rows(i).Item("c_ad"), 1, 0)
                            txt_PDFfile.Text = DispString(DataTable1.Rows(i).Item("c_seki"), 1, 0)
                            LblOvlPath.Text = DispString(DataTable1.Rows(i).Item("c_ad1"), 1, 0)
                    End Select
                    ' Marks each c_key that already has a row in tormedex. On close, a marked slot
                    ' gets UPDATE or DELETE and an unmarked slot gets INSERT. With no rows, every
                    ' filled slot is inserted.
                    FG_txt(DispNumber(DataTable1.Rows(i).Item("c_key"))) = True
                Next i
            End If
            ' The table is only assigned in mode 1. In mode 0 this still runs on Nothing, so it
            ' must stay inside this branch.
            DataTable1.Dispose()

            ' A count box is editable only when its slot has a printer name. MoveButton enables it
            ' later and DeleteButton disables it again. Slot 10 has no count box.
            txtPPM_0.Enabled = IIf(lbl_prn_0.Text.Trim = "", False, True)
            txtPPM_1.Enabled = IIf(lbl_prn_1.Text.Trim = "", False, True)
            txtPPM_2.Enabled = IIf(lbl_prn_2.Text.Trim = "", False, True)
            txtPPM_3.Enabled = IIf(lbl_prn_3.Text.Trim = "", False, True)
            txtPPM_4.Enabled = IIf(lbl_prn_4.Text.Trim = "", False, True)
            txtPPM_5.Enabled = IIf(lbl_prn_5.Text.Trim = "", False, True)
            txtPPM_6.Enabled = IIf(lbl_prn_6.Text.Trim = "", False, True)
            txtPPM_7.Enabled = IIf(lbl_prn_7.Text.Trim = "", False, True)
            txtPPM_8.Enabled = IIf(lbl_prn_8.Text.Trim = "", False, True)
            txtPPM_9.Enabled = IIf(lbl_prn_9.Text.Trim = "", False, True)
        End If
        'ドライバー名リスト
        PrinterList.Items.Clear()
        ' Lists every printer known to Windows through WMI. This list is both the source for
        ' MoveButton and the reference IsEnableDriver checks names against.
        Dim printerObj As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher("Select * from Win32_Printer")
        Dim prints As System.Management.ManagementObjectCollection = printerObj.[Get]()
        For Each print As System.Management.ManagementObject In prints
            PrinterList.Items.Add(CType(print("Name"), String))
        Next
        printerObj.Dispose()
        ' A machine with no printer leaves the list empty and nothing selected.
        If PrinterList.Items.Count > 0 Then PrinterList.SelectedIndex = 0

        'ドライバー名リストに無い場合、color変更
        Dim n As Integer
		' Must run after PrinterList is filled, because the colour depends on it. Each label's
		' current colour is passed as the "enabled" colour, so a known or empty name keeps its
		' colour and only an unknown name turns red. Controls(name) searches only the form's
		' direct children, so these labels must sit directly on the form.
		For n = 0 To 10
			Dim tmpLabel As Label = CType(Controls("lbl_prn_" & n), Label)
            lbl_prt_BackColor(tmpLabel, tmpLabel.BackColor, DisableDriverColor)
		Next

        Cursor.Current = Cursors.Arrow
	End Sub

    'ドライバー名チェック
    Private Function IsEnableDriver(ByVal targetDriverName As String) As Boolean
        ' Exact match against the installed names. Enumerable.Contains uses the default string
        ' comparer, so the match is case-sensitive even though the file sets Option Compare Text.
        Return PrinterList.Items.Cast(Of String).Contains(targetDriverName)
    End Function

    '背景色設定
    Private Sub lbl_prt_BackColor(ByVal lbl As Label, ByVal enablePrinterColor As Color, ByVal disablePrinterColor As Color)
        ' An empty slot is never marked red, because it names no driver to check.
        If lbl.Text = "" Then
            lbl.BackColor = enablePrinterColor
        ElseIf IsEnableDriver(lbl.Text) Then
            lbl.BackColor = enablePrinterColor
        Else
            lbl.BackColor = disablePrinterColor
        End If
    End Sub

    Private Sub FileSavePath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileSavePath.Click
        Dim StubFolder As String = ""
        FBdlg.Description = "フォルダを指定してください。"
        FBdlg.RootFolder = Environment.SpecialFolder.Desktop
        FBdlg.SelectedPath = &H11S
        FBdlg.ShowNewFolderButton = False
        ' Cancelling leaves StubFolder empty, so the stored folder label is cleared.
        If FBdlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            StubFolder = FBdlg.SelectedPath
        End If
        ' Paths longer than 80 characters are refused and clear the label. For example, an
        ' 81-character folder shows the message and leaves lbl_PDFpath empty, while an
        ' 80-character folder is accepted.
        If Len(StubFolder) > 80 Then
            Call Me.ShowInformationBox(Me, "指定のPATHが深すぎます。" & Chr(34))
            lbl_PDFpath.Text = ""
        Else
            lbl_PDFpath.Text = StubFolder
        End If
    End Sub

    ''' <summary>
    ''' Picks the overlay file for slot 10. The dialog opens on the current path, and cancelling
    ''' clears the path.
    ''' </summary>
    Private Sub OvlFileLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OvlFileLoad.Click
        Dim FilePath As String = ""

        OfdOvl.FileName = LblOvlPath.Text
        OfdOvl.InitialDirectory = Application.StartupPath

        If OfdOvl.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
            LblOvlPath.Text = ""
            Exit Sub
        End If
        FilePath = OfdOvl.FileName

        ' Same 80-character limit as the PDF folder. The path is saved into c_ad1 on close.
        If Len(FilePath) > 80 Then
            Call Me.ShowInformationBox(Me, "指定のPATHが深すぎます。" & Chr(34))
            LblOvlPath.Text = ""
        Else
            LblOvlPath.Text = FilePath
        End If
    End Sub

    ''' <summary>
    ''' Clicking a slot's label selects that slot. The handler is also called directly because
    ''' setting Checked raises CheckedChanged only when the value changes, so re-clicking an already
    ''' selected slot still repaints.
    ''' </summary>
    Private Sub lbl_prn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_prn_10.Click, lbl_prn_9.Click, lbl_prn_8.Click, lbl_prn_7.Click, lbl_prn_6.Click, lbl_prn_5.Click, lbl_prn_4.Click, lbl_prn_3.Click, lbl_prn_2.Click, lbl_prn_1.Click, lbl_prn_0.Click
        If (eventSender.Equals(lbl_prn_0)) Then
            Me.opt_prn_0.Checked = True
            opt_prn_CheckedChanged(opt_prn_0, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_1)) Then
            Me.opt_prn_1.Checked = True
            opt_prn_CheckedChanged(opt_prn_1, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_2)) Then
            Me.opt_prn_2.Checked = True
            opt_prn_CheckedChanged(opt_prn_2, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_3)) Then
            Me.opt_prn_3.Checked = True
            opt_prn_CheckedChanged(opt_prn_3, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_4)) Then
            Me.opt_prn_4.Checked = True
            opt_prn_CheckedChanged(opt_prn_4, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_5)) Then
            Me.opt_prn_5.Checked = True
            opt_prn_CheckedChanged(opt_prn_5, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_6)) Then
            Me.opt_prn_6.Checked = True
            opt_prn_CheckedChanged(opt_prn_6, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_7)) Then
            Me.opt_prn_7.Checked = True
            opt_prn_CheckedChanged(opt_prn_7, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_8)) Then
            Me.opt_prn_8.Checked = True
            opt_prn_CheckedChanged(opt_prn_8, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_9)) Then
            Me.opt_prn_9.Checked = True
            opt_prn_CheckedChanged(opt_prn_9, New System.EventArgs())
        ElseIf (eventSender.Equals(lbl_prn_10)) Then
            Me.opt_prn_10.Checked = True
            opt_prn_CheckedChanged(opt_prn_10, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Same as clicking a label, for the count boxes of slots 0 to 9. Slot 10 has no count box.
    ''' </summary>
    Private Sub txtPPM_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles txtPPM_9.Click, txtPPM_7.Click, txtPPM_6.Click, txtPPM_5.Click, txtPPM_4.Click, txtPPM_3.Click, txtPPM_2.Click, txtPPM_1.Click, txtPPM_0.Click, txtPPM_8.Click
        If (eventSender.Equals(txtPPM_0)) Then
            Me.opt_prn_0.Checked = True
            opt_prn_CheckedChanged(opt_prn_0, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_1)) Then
            Me.opt_prn_1.Checked = True
            opt_prn_CheckedChanged(opt_prn_1, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_2)) Then
            Me.opt_prn_2.Checked = True
            opt_prn_CheckedChanged(opt_prn_2, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_3)) Then
            Me.opt_prn_3.Checked = True
            opt_prn_CheckedChanged(opt_prn_3, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_4)) Then
            Me.opt_prn_4.Checked = True
            opt_prn_CheckedChanged(opt_prn_4, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_5)) Then
            Me.opt_prn_5.Checked = True
            opt_prn_CheckedChanged(opt_prn_5, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_6)) Then
            Me.opt_prn_6.Checked = True
            opt_prn_CheckedChanged(opt_prn_6, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_7)) Then
            Me.opt_prn_7.Checked = True
            opt_prn_CheckedChanged(opt_prn_7, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_8)) Then
            Me.opt_prn_8.Checked = True
            opt_prn_CheckedChanged(opt_prn_8, New System.EventArgs())
        ElseIf (eventSender.Equals(txtPPM_9)) Then
            Me.opt_prn_9.Checked = True
            opt_prn_CheckedChanged(opt_prn_9, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Repaints all eleven labels on every change: the checked slot turns yellow, and every other
    ''' slot turns white, or red when its driver is not installed. Each radio button that changes
    ''' raises this handler, so one click can run it twice.
    ''' </summary>
    Private Sub opt_prn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opt_prn_10.CheckedChanged, opt_prn_9.CheckedChanged, opt_prn_8.CheckedChanged, opt_prn_7.CheckedChanged, opt_prn_6.CheckedChanged, opt_prn_5.CheckedChanged, opt_prn_4.CheckedChanged, opt_prn_3.CheckedChanged, opt_prn_2.CheckedChanged, opt_prn_1.CheckedChanged, opt_prn_0.CheckedChanged
        If opt_prn_0.Checked = True Then
            lbl_prn_0.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_0, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_1.Checked = True Then
            lbl_prn_1.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_1, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_2.Checked = True Then
            lbl_prn_2.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_2, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_3.Checked = True Then
            lbl_prn_3.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_3, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_4.Checked = True Then
            lbl_prn_4.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_4, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_5.Checked = True Then
            lbl_prn_5.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_5, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_6.Checked = True Then
            lbl_prn_6.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_6, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_7.Checked = True Then
            lbl_prn_7.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_7, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_8.Checked = True Then
            lbl_prn_8.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_8, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_9.Checked = True Then
            lbl_prn_9.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_9, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
        If opt_prn_10.Checked = True Then
            lbl_prn_10.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &H0S))
        Else
            lbl_prt_BackColor(lbl_prn_10, System.Drawing.ColorTranslator.FromOle(RGB(&HFFS, &HFFS, &HFFS)), DisableDriverColor)
        End If
    End Sub

	''' <summary>
	''' Copies the selected installed printer into whichever slot is checked and enables that slot's
	''' count box. With no slot checked, nothing changes. Nothing is saved until Close.
	''' </summary>
	Private Sub SSCommand1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveButton.Click
		If opt_prn_0.Checked = True Then
			lbl_prn_0.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_0.Enabled = True
		End If
		If opt_prn_1.Checked = True Then
			lbl_prn_1.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_1.Enabled = True
		End If
		If opt_prn_2.Checked = True Then
			lbl_prn_2.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_2.Enabled = True
		End If
		If opt_prn_3.Checked = True Then
			lbl_prn_3.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_3.Enabled = True
		End If
		If opt_prn_4.Checked = True Then
			lbl_prn_4.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_4.Enabled = True
		End If
		If opt_prn_5.Checked = True Then
			lbl_prn_5.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_5.Enabled = True
		End If
		If opt_prn_6.Checked = True Then
			lbl_prn_6.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_6.Enabled = True
		End If
		If opt_prn_7.Checked = True Then
			lbl_prn_7.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_7.Enabled = True
		End If
		If opt_prn_8.Checked = True Then
			lbl_prn_8.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_8.Enabled = True
		End If
		If opt_prn_9.Checked = True Then
			lbl_prn_9.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
			txtPPM_9.Enabled = True
		End If
		If opt_prn_10.Checked = True Then
			lbl_prn_10.Text = Compatibility.VB6.Support.GetItemString(PrinterList, PrinterList.SelectedIndex)
		End If
	End Sub

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Dim c_dat As String, c_wk As String, printerName As String

        ii = 10

        'プリンター名が無い場合
        For i As Integer = 0 To 10 Step 1
            printerName = CType(Controls("lbl_prn_" & i), Label).Text
            If Not String.IsNullOrEmpty(printerName) Then
                If Not (IsEnableDriver(printerName)) Then
                    If Me.ShowQuestionBox(Me, "この端末で使用できないドライバー名が指定されています。↓このまま保存しますか？", False) Then
                        Exit For
                    Else
                        CType(Controls("opt_prn_" & i), RadioButton).Checked = True
                        Exit Sub
                    End If
                End If
            End If
        Next i

        ' Mode 0 only updates the terminal object's properties. No database statement is run in
        ' this branch.
        If Com_ID = "86" Then
            AppGlobal.Terminal.PrinterName = lbl_prn_0.Text
            AppGlobal.Terminal.LabelPrinterName = lbl_prn_1.Text
        Else
            ' Slot i maps to c_key i. For example, slot 3 writes c_data from lbl_prn_3 and c_wk
            ' from txtPPM_3. Slot 10 always sends an empty c_wk.
            For i As Short = 0 To CShort(ii)
                c_dat = ""
                c_wk = ""
                Select Case i
                    Case 0
                        c_dat = lbl_prn_0.Text
                        c_wk = txtPPM_0.Text
                    Case 1
                        c_dat = lbl_prn_1.Text
                        c_wk = txtPPM_1.Text
                    Case 2
                        c_dat = lbl_prn_2.Text
                        c_wk = txtPPM_2.Text
                    Case 3
                        c_dat = lbl_prn_3.Text
                        c_wk = txtPPM_3.Text
                    Case 4
                        c_dat = lbl_prn_4.Text
                        c_wk = txtPPM_4.Text
                    Case 5
                        c_dat = lbl_prn_5.Text
                        c_wk = txtPPM_5.Text
                    Case 6
                        c_dat = lbl_prn_6.Text
                        c_wk = txtPPM_6.Text
                    Case 7
                        c_dat = lbl_prn_7.Text
                        c_wk = txtPPM_7.Text
                    Case 8
                        c_dat = lbl_prn_8.Text
                        c_wk = txtPPM_8.Text
                    Case 9
                        c_dat = lbl_prn_9.Text
                        c_wk = txtPPM_9.Text
                    Case 10
                        c_dat = lbl_prn_10.Text
                End Select

                ' A slot with a printer name is updated if it had a row at load time, and inserted
                ' otherwise.
                If Not (Trim(c_dat) = "") Then
                    If FG_txt(i) Then
                        MySql = "UPDATE tormedex SET c_data = '" & SqlQuote(c_dat) & "'"
                        MySql = MySql & ", c_wk = '" & SqlQuote(c_wk) & "'"
                        ' The PDF folder and file are written only when the folder is non-empty.
                        ' Clearing the folder therefore leaves the stored c_ad and c_seki
                        ' unchanged on update.
                        If i = 10 And Trim(lbl_PDFpath.Text) <> "" Then
                            MySql = MySql & ", c_ad = '" & SqlQuote(Trim(lbl_PDFpath.Text)) & "'"
                            MySql = MySql & ", c_seki = '" & SqlQuote(Trim(txt_PDFfile.Text)) & "'"
                        End If
                        ' The slot number is concatenated as text, so slot 10 matches c_key '10',
                        ' the same text the Load handler switches on.
                        MySql = MySql & " WHERE c_id = '" & Com_ID & "' AND c_key = '" & i & "';"
                    Else
                        ' This positional INSERT depends on the column order of tormedex: eleven
                        ' values, with unused columns given a single space.
                        MySql = "INSERT INTO tormedex VALUES('" & Com_ID & "','" & i & "','0','"
                        ' When the folder is empty, the insert puts a single space in the folder
                        ' and file columns.
                        If i = 10 And Trim(lbl_PDFpath.Text) <> "" Then
                            MySql = MySql & SqlQuote(c_dat) & "','" & SqlQuote(c_wk) & "',' ','" & SqlQuote(Trim(lbl_PDFpath.Text)) & "','" & SqlQuote(Trim(txt_PDFfile.Text)) & "',' ',' ',' ');"
                        Else
                            MySql = MySql & SqlQuote(c_dat) & "','" & SqlQuote(c_wk) & "',' ',' ',' ',' ',' ',' ');"
                        End If
                    End If
                    ' Each call commits on its own. A failure leaves the form open with earlier
                    ' slots already saved.
                    If Not updatePrinter() Then Exit Sub
                    ' Setting the flag lets a second Close press update the row it just inserted
                    ' instead of inserting it again.
                    FG_txt(i) = True
                    If i = 10 Then
                        ' Runs after the slot 10 row is sure to exist. The overlay path goes in as
                        ' a parameter, not as spliced text, and an empty label writes an empty
                        ' c_ad1.
                        MySql = "UPDATE tormedex SET c_ad1 = @ovl WHERE c_id = '" & Com_ID & "' AND c_key = '" & i & "';"
                        If Not updatePrinter(Trim(LblOvlPath.Text)) Then Exit Sub
                    End If
                Else
                    ' A blank slot that had a row is deleted and then unflagged. A blank slot with
                    ' no row needs no statement.
                    If FG_txt(i) Then
                        MySql = "DELETE FROM tormedex WHERE c_id = '" & Com_ID & "' AND c_key = '" & i & "';"
                        If Not updatePrinter() Then Exit Sub
                        FG_txt(i) = False
                    End If
                End If
            Next i

        End If
        ' Reached only when every statement has succeeded, or in mode 0.
        Me.Close()
    End Sub

    'SQL文字列リテラル用に単一引用符を重ねる
    Private Function SqlQuote(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Clears only the checked slot on screen. The row is deleted from tormedex only when Close
    ''' runs. For slot 10 the PDF folder, file and overlay labels are left as they are.
    ''' </summary>
    Private Sub SSCommand3_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DeleteButton.Click
        If opt_prn_0.Checked = True Then
            lbl_prn_0.Text = ""
            txtPPM_0.Text = ""
            txtPPM_0.Enabled = False
        End If
        If opt_prn_1.Checked = True Then
            lbl_prn_1.Text = ""
            txtPPM_1.Text = ""
            txtPPM_1.Enabled = False
        End If
        If opt_prn_2.Checked = True Then
            lbl_prn_2.Text = ""
            txtPPM_2.Text = ""
            txtPPM_2.Enabled = False
        End If
        If opt_prn_3.Checked = True Then
            lbl_prn_3.Text = ""
            txtPPM_3.Text = ""
            txtPPM_3.Enabled = False
        End If
        If opt_prn_4.Checked = True Then
            lbl_prn_4.Text = ""
            txtPPM_4.Text = ""
            txtPPM_4.Enabled = False
        End If
        If opt_prn_5.Checked = True Then
            lbl_prn_5.Text = ""
            txtPPM_5.Text = ""
            txtPPM_5.Enabled = False
        End If
        If opt_prn_6.Checked = True Then
            lbl_prn_6.Text = ""
            txtPPM_6.Text = ""
            txtPPM_6.Enabled = False
        End If
        If opt_prn_7.Checked = True Then
            lbl_prn_7.Text = ""
            txtPPM_7.Text = ""
            txtPPM_7.Enabled = False
        End If
        If opt_prn_8.Checked = True Then
            lbl_prn_8.Text = ""
            txtPPM_8.Text = ""
            txtPPM_8.Enabled = False
        End If
        If opt_prn_9.Checked = True Then
            lbl_prn_9.Text = ""
            txtPPM_9.Text = ""
            txtPPM_9.Enabled = False
        End If
        If opt_prn_10.Checked = True Then
            lbl_prn_10.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to the Close button but does not press it.
    ''' </summary>
    Private Sub txt_PDFfile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txt_PDFfile.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            CloseButton.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo with PaperSize objects, showing each by its PaperName. The sizes come from
    ''' whichever printer PrintDocument1's settings resolve to at call time, which the Load handler
    ''' arranges to be the label printer.
    ''' </summary>
    Private Sub 用紙なに()
        Dim pTmp As New PaperSize
        cmb_Label.Items.Clear()
        cmb_Label.DisplayMember = "PaperName"
        For Each pTmp In PrintDocument1.PrinterSettings.PaperSizes
            cmb_Label.Items.Add(pTmp)
        Next
    End Sub

    Private Function updatePrinter(Optional ByVal pValue As String = Nothing) As Boolean
        Dim tran() As System.Data.Common.DbTransaction = Nothing
        Dim com() As System.Data.Common.DbCommand = Nothing

        Dim Result As Boolean = True
        Dim tmp As String = String.Empty

        Try
            Dim SelectData As Boolean = False
            ' The statement is copied so the error boxes can show the text that failed.
            If MySql.Trim <> "" Then tmp = MySql

            Call AppGlobal.DB.OpenConnection(False)
            ' Serializable isolation, so the one-row change is applied under the strictest
            ' isolation level.
            tran = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
            com = AppGlobal.DB.GetDataCommand()
            For cnt As Integer = 0 To tran.Length - 1
                com(cnt).Transaction = tran(cnt)
            Next
            For cnt As Integer = 0 To tran.Length - 1
                Dim recCount As Integer = AppGlobal.DB.ExecuteCommandSql(com(cnt), If(pValue Is Nothing, tmp, tmp.Replace("@ovl", Database.AddParameter(com(cnt), pValue))))
                ' Exactly one row must be affected. For example, an UPDATE whose row was removed
                ' elsewhere affects 0 rows, which makes Result False and stops the loop.
                Result = (recCount = 1)
                If Not (Result) Then
                    Dim noDialogError As MessageDialogErrorException = Nothing
                    If (SelectData = True) And (recCount < 1) Then
                        Call Me.ShowErrorBox(AppGlobal.User, "該当するプリンター設定情報が変更されている可能性があります。↓再検索を行って状態を確認してください。", noDialogError, com(cnt))
                        Exit For
                    Else
                        Call Me.ShowErrorBox(AppGlobal.User, "プリンター設定情報を更新できませんでした。", noDialogError, com(cnt))
                        Exit For
                    End If
                End If
            Next
        Catch excp As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "プリンター設定情報の更新中にエラーが発生しました。", excp, tmp)
            Result = False
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, tmp)
            Result = False
        End Try

        ' Every transaction is committed if all executions succeeded; otherwise all are rolled
        ' back, including ones whose statement already ran. A failure during commit or rollback
        ' also makes the call return False.
        Try
            If tran IsNot Nothing Then
                For cnt As Integer = 0 To tran.Length - 1
                    If Result Then
                        tran(cnt).Commit()
                    Else
                        tran(cnt).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            Result = False
        End Try

        ' The connection is closed whether or not the update succeeded.
        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        ' Commands and transactions are disposed only after the commit or rollback above has run.
        If com IsNot Nothing Then
            For cnt As Integer = 0 To com.Length - 1
                com(cnt).Dispose()
                com(cnt) = Nothing
            Next
            com = Nothing
        End If
        If tran IsNot Nothing Then
            For cnt As Integer = 0 To tran.Length - 1
                tran(cnt).Dispose()
                tran(cnt) = Nothing
            Next
            tran = Nothing
        End If

        Return Result
    End Function
End Class
