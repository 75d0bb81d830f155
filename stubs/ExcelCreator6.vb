' Stands in for ExcelCreator 6.0 for .NET (namespace ExcelCreator6), a commercial component that writes Excel
' books without Excel. Only the members the program calls are here; they hand on to the EPPlus package
' (OfficeOpenXml) and write real .xlsx files.
' As in the original, positions count from 0: Pos(x, y) is column x of row y; GetVarNamePos returns
' Size(column, row), or (-1, -1) when the name is absent; RowInsert, RowCopy, RowDelete and PrintArea take rows
' and columns from 0. Cell takes an address ("A1"), a range ("A1:C3") or a variable name ("**name": the template
' cell holding that text), moved x columns right and y rows down. Break puts a manual page break above the cell's
' row. Row heights are in points whatever ScaleMode says.
Namespace Global.ExcelCreator6

    Public Enum xlVersion
        x2010
    End Enum

    Public Enum xlLineStyle
        lsNone = 0
        lsThin = 1
    End Enum

    ' The designer sets 6 (millimetres, as VB6 numbers scale modes); the stand-in only keeps the value.
    Public Enum xlScaleMode
        Millimeter = 6
    End Enum

    Public Class XlsxCreator
        Inherits System.ComponentModel.Component

        Private mPackage As OfficeOpenXml.ExcelPackage
        Private mFileName As String

        Public Property ChangeRefSheetAddressMode As Boolean
        Public Property DoubleMode As Boolean
        Public Property ScaleMode As xlScaleMode
        Public Property TempPath As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Sub CreateBook(ByVal fileName As String, ByVal sheetCount As Integer, ByVal version As xlVersion)
            mPackage = New OfficeOpenXml.ExcelPackage()
            For i As Integer = 1 To sheetCount
                mPackage.Workbook.Worksheets.Add("Sheet" & i)
            Next
            mFileName = fileName
        End Sub

        ''' <summary>
        ''' Opens a book to fill: with an overlay the template is read and the result goes to fileName, without one
        ''' fileName itself is edited.
        ''' </summary>
        Public Sub OpenBook(ByVal fileName As String, ByVal overlayFileName As String)
            Using stream As New System.IO.FileStream(If(String.IsNullOrEmpty(overlayFileName), fileName, overlayFileName), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                mPackage = New OfficeOpenXml.ExcelPackage(stream)
            End Using
            mFileName = fileName
        End Sub

        Public Sub CloseBook(ByVal save As Boolean)
            If mPackage Is Nothing Then Return
            If save Then mPackage.SaveAs(New System.IO.FileInfo(mFileName))
            mPackage.Dispose()
            mPackage = Nothing
        End Sub

        Public Property FullCalcOnLoad As Boolean
            Get
                Return mPackage.Workbook.FullCalcOnLoad
            End Get
            Set(ByVal value As Boolean)
                mPackage.Workbook.FullCalcOnLoad = value
            End Set
        End Property

        Private ReadOnly Property Sheet As OfficeOpenXml.ExcelWorksheet
            Get
                Return mPackage.Workbook.Worksheets(1)
            End Get
        End Property

        Public Function Pos(ByVal x1 As Integer, ByVal y1 As Integer, Optional ByVal x2 As Integer = -1, Optional ByVal y2 As Integer = -1) As XlsCell
            Return New XlsCell(Sheet, y1 + 1, x1 + 1, If(y2 < 0, y1, y2) + 1, If(x2 < 0, x1, x2) + 1)
        End Function

        Public Function Cell(ByVal address As String, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0) As XlsCell
            If address.StartsWith("**") Then
                Dim varPos As Size = GetVarNamePos(address, 0)
                If varPos.Width < 0 Then Throw New ArgumentException("変数名が見つかりません: " & address)
                Return Pos(varPos.Width + x, varPos.Height + y)
            End If
            Dim range As New OfficeOpenXml.ExcelAddress(address)
            Return Pos(range.Start.Column - 1 + x, range.Start.Row - 1 + y, range.End.Column - 1 + x, range.End.Row - 1 + y)
        End Function

        ''' <summary>
        ''' The index-th cell (from 0, row by row) whose text is varName, as Size(column, row).
        ''' </summary>
        Public Function GetVarNamePos(ByVal varName As String, ByVal index As Integer) As Size
            Dim used As OfficeOpenXml.ExcelAddressBase = Sheet.Dimension
            If used IsNot Nothing Then
                For row As Integer = used.Start.Row To used.End.Row
                    For col As Integer = used.Start.Column To used.End.Column
                        If varName.Equals(Sheet.Cells(row, col).Value) Then
                            If index = 0 Then Return New Size(col - 1, row - 1)
                            index -= 1
                        End If
                    Next
                Next
            End If
            Return New Size(-1, -1)
        End Function

        Public Sub RowInsert(ByVal row As Integer, ByVal count As Integer)
            Sheet.InsertRow(row + 1, count)
        End Sub

        Public Sub RowDelete(ByVal row As Integer, ByVal count As Integer)
            Sheet.DeleteRow(row + 1, count, True)
        End Sub

        ''' <summary>
        ''' Copies a whole row (values, formats, merged cells and height) onto another.
        ''' </summary>
        Public Sub RowCopy(ByVal sourceRow As Integer, ByVal destinationRow As Integer)
            If Sheet.Dimension IsNot Nothing Then
                Dim lastCol As Integer = Sheet.Dimension.End.Column
                Sheet.Cells(sourceRow + 1, 1, sourceRow + 1, lastCol).Copy(Sheet.Cells(destinationRow + 1, 1, destinationRow + 1, lastCol))
            End If
            If Sheet.Row(sourceRow + 1).CustomHeight Then Sheet.Row(destinationRow + 1).Height = Sheet.Row(sourceRow + 1).Height
        End Sub

        Public Sub Header(ByVal leftText As String, ByVal centerText As String, ByVal rightText As String)
            With Sheet.HeaderFooter.OddHeader
                .LeftAlignedText = leftText
                .CenteredText = centerText
                .RightAlignedText = rightText
            End With
        End Sub

        Public Sub PrintArea(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
            Sheet.PrinterSettings.PrintArea = Sheet.Cells(y1 + 1, x1 + 1, y2 + 1, x2 + 1)
        End Sub

        ''' <summary>
        ''' Deletes count sheets from sheet sheetNo (from 0) on.
        ''' </summary>
        Public Sub DelSheet(ByVal sheetNo As Integer, ByVal count As Integer)
            For i As Integer = 1 To count
                mPackage.Workbook.Worksheets.Delete(sheetNo + 1)
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso mPackage IsNot Nothing Then
                mPackage.Dispose()
                mPackage = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' A cell or a block of cells of the book being written (rows and columns from 1 inside).
    ''' </summary>
    Public Class XlsCell
        Private ReadOnly mSheet As OfficeOpenXml.ExcelWorksheet
        Private ReadOnly mFromRow, mFromCol, mToRow, mToCol As Integer

        Friend Sub New(ByVal sheet As OfficeOpenXml.ExcelWorksheet, ByVal fromRow As Integer, ByVal fromCol As Integer, ByVal toRow As Integer, ByVal toCol As Integer)
            mSheet = sheet
            mFromRow = fromRow : mFromCol = fromCol : mToRow = toRow : mToCol = toCol
        End Sub

        Private Function Range() As OfficeOpenXml.ExcelRange
            Return mSheet.Cells(mFromRow, mFromCol, mToRow, mToCol)
        End Function

        Public Property Value As Object
            Get
                Return mSheet.Cells(mFromRow, mFromCol).Value
            End Get
            Set(ByVal value As Object)
                Range().Value = If(TypeOf value Is DBNull, Nothing, value)
            End Set
        End Property

        Public Property Str As String
            Get
                Return Convert.ToString(Value)
            End Get
            Set(ByVal value As String)
                Range().Value = value
            End Set
        End Property

        Public Property [Long] As Integer
            Get
                Return Convert.ToInt32(Value)
            End Get
            Set(ByVal value As Integer)
                Range().Value = value
            End Set
        End Property

        Public Property RowHeight As Double
            Get
                Return mSheet.Row(mFromRow).Height
            End Get
            Set(ByVal value As Double)
                For row As Integer = mFromRow To mToRow
                    mSheet.Row(row).Height = value
                Next
            End Set
        End Property

        ' EPPlus keeps a row's break below that row, so the break above is kept on the row before.
        Public Property Break As Boolean
            Get
                Return mFromRow > 1 AndAlso mSheet.Row(mFromRow - 1).PageBreak
            End Get
            Set(ByVal value As Boolean)
                If mFromRow > 1 Then mSheet.Row(mFromRow - 1).PageBreak = value
            End Set
        End Property

        ''' <summary>
        ''' Copies the cells (values, formats, merged cells) to the block starting at destination ("A31").
        ''' </summary>
        Public Sub Copy(ByVal destination As String)
            Range().Copy(mSheet.Cells(destination))
        End Sub

        Public ReadOnly Property Attr As XlsCellAttr
            Get
                Return New XlsCellAttr(Range())
            End Get
        End Property
    End Class

    Public Class XlsCellAttr
        Private ReadOnly mRange As OfficeOpenXml.ExcelRange

        Friend Sub New(ByVal range As OfficeOpenXml.ExcelRange)
            mRange = range
        End Sub

        ' The number format, in Excel's own notation.
        Public Property Format As String
            Get
                Return mRange.Style.Numberformat.Format
            End Get
            Set(ByVal value As String)
                mRange.Style.Numberformat.Format = value
            End Set
        End Property
    End Class

End Namespace
