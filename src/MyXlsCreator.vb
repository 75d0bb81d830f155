' Extends the ExcelCreator6 xlsx creator with a border-style mapping, a sheet-deletion
' passthrough, a variable-position lookup returned as a Point, and a default property for row
' height.
Imports ExcelCreator6.xlLineStyle

Public Class MyXlsCreator
    Inherits ExcelCreator6.XlsxCreator
    Public Const Extension As String = "xlsx"

    ''' <summary>
    ''' Any value other than bsNone or bsThin falls to lsNone, so an unmapped style draws no border.
    ''' </summary>
    Private Function lineStyle(ByVal pBorderStyle As MyBorderStyle) As ExcelCreator6.xlLineStyle
        Select Case pBorderStyle
            Case MyBorderStyle.bsNone : Return ExcelCreator6.xlLineStyle.lsNone
            Case MyBorderStyle.bsThin : Return ExcelCreator6.xlLineStyle.lsThin
            Case Else : Return ExcelCreator6.xlLineStyle.lsNone
        End Select
    End Function

    Public Enum MyBorderStyle As Integer
        bsNone = 0
        bsThin = 16777216
    End Enum

    Public Sub DeleteSheet(ByVal sheetNo As Integer, ByVal deleteCount As Integer)
        Me.DelSheet(sheetNo, deleteCount)
    End Sub

    Public Function GetVarNamePos10(ByVal varName As String, ByVal index As Integer) As Point
        ' Width becomes X and Height becomes Y, so Size(3,5) yields Point(3,5).
        Dim tPoint As Size = Me.GetVarNamePos(varName, index)
        Return New Point(tPoint.Width, tPoint.Height)
    End Function

    ''' <summary>
    ''' Being Default, creator(cell) reads or writes that cell's row height.
    ''' </summary>
    Default Public Property RowHeight10(ByVal pCell As ExcelCreator6.XlsCell) As Double
        Get
            Return pCell.RowHeight
        End Get
        Set(ByVal pValue As Double)
            pCell.RowHeight = pValue
        End Set
    End Property

End Class
