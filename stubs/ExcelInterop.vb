' Stands in for Microsoft.Office.Interop.Excel, the COM interface of Microsoft Excel, which is a host program that
' this machine does not have. Only the members the program calls are here (ExcelPrint in アクセスレポート印刷):
' Application, Workbooks.Open, Workbook.Worksheets/PrintOut/Close, Sheets(i), Application.Quit, XlWindowState.
' The book is read with the EPPlus package. PrintOut writes what Excel was asked to print, the book's name, the
' printer, the copies and every sheet's cell text (after recalculation), to PrintOut\<book file name>.txt beside
' the program, replacing the last print-out of that book.
Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum XlWindowState
        xlMaximized = -4137
        xlMinimized = -4140
        xlNormal = -4143
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
            For Each book As Workbook In Workbooks.Opened.ToArray()
                book.Close(False)
            Next
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Opened As New List(Of Workbook)

        Public Function Open(ByVal Filename As String) As Workbook
            Dim book As New Workbook(Me, Filename)
            Opened.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mOwner As Workbooks
        Private ReadOnly mPackage As OfficeOpenXml.ExcelPackage
        Private ReadOnly mFullName As String

        Friend Sub New(ByVal owner As Workbooks, ByVal fileName As String)
            If Not System.IO.File.Exists(fileName) Then Throw New System.IO.FileNotFoundException("ファイルが見つかりません。", fileName)
            mOwner = owner
            mFullName = System.IO.Path.GetFullPath(fileName)
            mPackage = New OfficeOpenXml.ExcelPackage(New System.IO.FileInfo(mFullName))
            ' Excel recalculates on opening; values stay as stored where EPPlus cannot calculate a formula.
            Try
                OfficeOpenXml.CalculationExtension.Calculate(mPackage.Workbook)
            Catch ex As Exception
            End Try
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(mFullName)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(mPackage.Workbook.Worksheets)
            End Get
        End Property

        ''' <summary>
        ''' Writes the print-out (see the top of this file). Without ActivePrinter the default printer is meant.
        ''' </summary>
        Public Sub PrintOut(Optional ByVal Copies As Integer = 1, Optional ByVal Preview As Boolean = False, Optional ByVal ActivePrinter As String = "", Optional ByVal Collate As Boolean = True)
            Dim printer As String = If(String.IsNullOrEmpty(ActivePrinter), New System.Drawing.Printing.PrinterSettings().PrinterName, ActivePrinter)
            Dim folder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrintOut")
            System.IO.Directory.CreateDirectory(folder)
            Using writer As New System.IO.StreamWriter(System.IO.Path.Combine(folder, Name & ".txt"), False, System.Text.Encoding.UTF8)
                writer.WriteLine("Workbook: " & Name & " (" & mFullName & ")")
                writer.WriteLine("Printer: " & printer)
                writer.WriteLine("Copies: " & Copies & ", Collate: " & Collate & ", Preview: " & Preview)
                For Each sheet As OfficeOpenXml.ExcelWorksheet In mPackage.Workbook.Worksheets
                    writer.WriteLine()
                    writer.WriteLine("[" & sheet.Name & "]")
                    ' Only the print area is printed when the sheet has one.
                    Dim area As OfficeOpenXml.ExcelAddressBase = If(sheet.PrinterSettings.PrintArea, sheet.Dimension)
                    If area Is Nothing Then Continue For
                    For row As Integer = area.Start.Row To area.End.Row
                        For col As Integer = area.Start.Column To area.End.Column
                            Dim text As String = sheet.Cells(row, col).Text
                            If text <> "" Then writer.WriteLine(sheet.Cells(row, col).Address & vbTab & text.Replace(vbLf, " "))
                        Next
                        If sheet.Row(row).PageBreak AndAlso row < area.End.Row Then writer.WriteLine("--- page break ---")
                    Next
                Next
            End Using
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Boolean = False)
            If Not mOwner.Opened.Remove(Me) Then Return
            If SaveChanges Then mPackage.Save()
            mPackage.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly mSheets As OfficeOpenXml.ExcelWorksheets

        Friend Sub New(ByVal sheets As OfficeOpenXml.ExcelWorksheets)
            mSheets = sheets
        End Sub

        ' By position from 1 or by name, as in Excel.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                Return New Worksheet(If(TypeOf Index Is String, mSheets(CStr(Index)), mSheets(CInt(Index))))
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly mSheet As OfficeOpenXml.ExcelWorksheet

        Friend Sub New(ByVal sheet As OfficeOpenXml.ExcelWorksheet)
            mSheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mSheet.Name
            End Get
        End Property
    End Class

End Namespace
