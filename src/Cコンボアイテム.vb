''' <summary>
''' Holds text/value pairs in an ArrayList and binds them to a combobox: items are added through
''' アイテム追加, and コンボ設定 points the box's DataSource at the list, showing each item's Text and
''' returning its Value.
''' </summary>
Friend Class Cコンボアイテム
    Private myItems As New ArrayList()
    Friend Sub コンボ設定(ByRef cboObj As ControlBasisCombobox)
        With cboObj
            .DataSource = myItems
            .DisplayMember = "Text"
            .ValueMember = "Value"
        End With

    End Sub
    Friend Sub アイテム追加(ByVal objText As Object, ByVal objValue As Object, Optional ByVal bln重複チェック As Boolean = False)
        ' Contains uses the structure's field-by-field equality, so a pair whose text and value
        ' both equal an existing item is skipped.
        If Not myItems.Contains(New stItem(objText.ToString, objValue)) Then
            myItems.Add(New stItem(objText.ToString, objValue))
        End If
    End Sub

    Friend ReadOnly Property アイテム数() As Integer
        Get
            アイテム数 = myItems.Count
        End Get
    End Property
    Friend Structure stItem
        Private mobjText As Object
        Private mobjValue As Object
        Friend Sub New(ByVal strText As String, ByVal objValue As Object)
            mobjText = strText
            mobjValue = objValue
        End Sub
        Public ReadOnly Property Text() As Object
            Get
                Text = mobjText
            End Get
        End Property
        Public ReadOnly Property Value() As Object
            Get
                Value = mobjValue
            End Get
        End Property
    End Structure
End Class
