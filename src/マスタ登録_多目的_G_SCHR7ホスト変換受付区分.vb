''' <summary>
''' Loads the reception category codes from 受付区分マスタ into an array. That array becomes the item list
''' of the CodeS combo column and also decides which rows the edit table must hold.
''' InitializeSetting fills the array through initializeDataGridView. AdjustTable and
''' SetTableDefault then walk it by index and call addDefaultNewRow, which writes each code into
''' both CodeS and DataS. Both of those methods read mSourceInner.Length, so the array must be
''' filled before either runs.
''' </summary>
Public Class マスタ登録_多目的_G_SCHR7ホスト変換受付区分

    Private mSourceInner() As CodeItemString

    Protected Overrides Sub AdjustTable(ByRef datTable As System.Data.DataTable)
        'データが1つでもなければ新規IDで追加する
        For i As Integer = 0 To mSourceInner.Length - 1
            ' Looks for an existing row by CodeS. For example, with codes A and B and only an A
            ' row present, only B (index 1) is added.
            Dim datRows As DataRow() = datTable.Select("[CodeS]='" & mSourceInner(i).Code & "'")
            If datRows.Length < 1 Then
                Me.addDefaultNewRow(datTable, i)
            End If
        Next
    End Sub

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean = True

        'データ列の場合
        If DgvEdit.Columns(intCol).Name.Equals("DataS") Then
            ' Only the DataS column is checked; edits to any other column pass as valid.
            blnRet = Me.IsInputValueExist(intRow, intCol, strValue)
        End If

        Return blnRet
    End Function

    Protected Overrides Sub DisposeValue()
        'メモリリークを避ける
        mSourceInner = Nothing
    End Sub

    Protected Overrides Sub InitializeSetting()

        ' CodeS holds the key code, so it is listed as a locked column.
        Me.LOCK_COLUMN = New String() {"CodeS"}
        Me.ITEMLOCK_USE = True

        'DB からデータを取得して、コンボボックスデータを作成する
        Me.initializeDataGridView()

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        For i As Integer = 0 To mSourceInner.Length - 1
            Me.addDefaultNewRow(datTable, i)
        Next
    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intIndex As Integer)

        Dim datRow As DataRow
        datRow = datTable.NewRow
        Me.SetAddRowDefault(datRow)
        datRow.Item("CodeS") = mSourceInner(intIndex).Code
        ' DataS starts as a copy of the code, so a new row never has an empty data value.
        datRow.Item("DataS") = mSourceInner(intIndex).Code
        datTable.Rows.Add(datRow)

    End Sub

    Private Sub initializeDataGridView()

        'メモリリークを避ける
        mSourceInner = Nothing

        'データソースからコンボボックスへデータを読み込む
        Dim cbc As DataGridViewComboBoxColumn
        Dim strSQL As String
        Dim datTable As DataTable = Nothing

        '抽出データの作成
        strSQL = "SELECT [c_key]AS[Code],[c_data]AS[Text] FROM 受付区分マスタ ORDER BY [c_key] ASC;"

        Try
            datTable = AppGlobal.DB.GetDataTable(strSQL)

            If datTable.Rows.Count > 0 Then
                Dim intRow As Integer
                ' Array slots follow the query's c_key order, so an index here matches the row
                ' order.
                ReDim mSourceInner(datTable.Rows.Count - 1)
                If datTable.Rows.Count > 0 Then
                    For intRow = 0 To datTable.Rows.Count - 1
                        Dim strCode As String = GetString(datTable.Rows(intRow).Item("Code"))
                        Dim strName As String = GetString(datTable.Rows(intRow).Item("Text")).Trim
                        ' The display text is trimmed, but the code is stored as read.
                        mSourceInner(intRow) = New CodeItemString(strName, strCode, True, "：")
                    Next
                End If
            End If
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "受付区分の取得中にエラーが発生しました。", ex, strSQL)
            ' After a failure the array is replaced below by an empty one, so the row loops run
            ' zero times and the combo has no items.
            mSourceInner = Nothing
        Finally
            If datTable IsNot Nothing Then
                datTable.Dispose()
                datTable = Nothing
            End If
        End Try

        'フォームのオープン処理で実行する場合、データ取得されていない
        If mSourceInner Is Nothing Then mSourceInner = New CodeItemString() {}

        '配列に数値が格納されていない場合、コンボボックスは使用不可の状態になる
        cbc = CType(DgvEdit.Columns("CodeS"), DataGridViewComboBoxColumn)
        cbc.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        ' Binds each item's ItemText as the shown text and its Code as the cell value.
        cbc.DataSource = mSourceInner
        cbc.DisplayMember = "ItemText"
        cbc.ValueMember = "Code"
        cbc.ValueType = GetType(System.String)

    End Sub


End Class
