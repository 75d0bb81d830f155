' Grid column whose cells are color button cells and whose declared value type is Color.
Option Compare Text
Imports System.Windows.Forms
Imports System.Drawing
Public Class ControlEditDataGridColorButtonColumn
    Inherits DataGridViewButtonColumn
    '''<summary>コンストラクタ</summary>
    Public Sub New()
        MyBase.New()
        MyBase.CellTemplate = New ControlEditDataGridColorButtonCell
        MyBase.ValueType = GetType(Color)
    End Sub
End Class
