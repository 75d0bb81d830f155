' Builds an editing grid that maps each vote-status code from the 投票状態マスタ table to a value. During
' initialization the codes are read once into mSourceInner. That array both feeds the CodeS combo
' column and drives row creation: a new table gets one row per code, and an existing table gains
' rows only for codes it lacks. Edits to the DataS column are validated through IsInputValueExist.
Option Compare Text

Public Class マスタ登録_多目的_G_SCH12ホスト変換投票状態

    ''' <summary>
    ''' 投票状態マスタ
    ''' </summary>
    ''' <remarks></remarks>
    Private mSourceInner As CodeItemString()

#Region " DB初期化 "

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"CodeS"}
        ITEMLOCK_USE = True

        ' This must run during initialization, because SetTableDefault and AdjustTable both loop
        ' over mSourceInner, which this call fills.
        initializeDataGridView()
    End Sub

    ''' <summary>
    ''' 画面解放処理
    ''' </summary>
    ''' <remarks>フォームが閉じる時処理</remarks>
    Protected Overrides Sub DisposeValue()
        mSourceInner = Nothing
    End Sub

#End Region

#Region " テーブル操作 "

    ''' <summary>
    ''' 既定のデータを追加
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        ' If the master is empty, this adds no rows, since initializeDataGridView leaves an empty
        ' array rather than Nothing.
        For i As Integer = 0 To mSourceInner.Length - 1
            addDefaultNewRow(datTable, i)
        Next
    End Sub

    ''' <summary>
    ''' 既定のデータを追加
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <param name="intIndex"></param>
    ''' <remarks></remarks>
    Private Sub addDefaultNewRow(ByRef datTable As DataTable, ByRef intIndex As Integer)
        Dim datRow As DataRow = datTable.NewRow

        ' Base defaults are applied first, so the code values written after them take precedence.
        SetAddRowDefault(datRow)

        datRow.Item("CodeS") = mSourceInner(intIndex).Code
        ' DataS starts as a copy of the code; for example, code "1" gives CodeS "1" and DataS "1".
        datRow.Item("DataS") = mSourceInner(intIndex).Code

        datTable.Rows.Add(datRow)
    End Sub

    ''' <summary>
    ''' データ調整
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)
        For i As Integer = 0 To mSourceInner.Length - 1
            ' Select counts the rows already holding this code, and only codes with zero matches
            ' get a default row, so existing rows keep their DataS values.
            If (datTable.Select("[CodeS]='" & mSourceInner(i).Code & "'").Length < 1) Then
                addDefaultNewRow(datTable, i)
            End If
        Next
    End Sub

#End Region

#Region " チェック "

    ''' <summary>
    ''' 入力チェック：データチェック
    ''' </summary>
    ''' <param name="intRow"></param>
    ''' <param name="intCol"></param>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim bolResult As Boolean = True

        ' Only the DataS column is validated; every other column passes as True.
        If (DgvEdit.Columns(intCol).Name.Equals("DataS")) Then
            bolResult = IsInputValueExist(intRow, intCol, strValue)
        End If

        Return bolResult
    End Function

#End Region

#Region " 画面 "

    ''' <summary>
    ''' DataGridViewの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeDataGridView()
        mSourceInner = Nothing

        Dim dcmColumn As DataGridViewComboBoxColumn
        Dim rowTeian As DataRow
        Dim i As Integer
        Dim tempCode As String
        Dim tempText As String
        Dim SQL As String
        Dim datTable As DataTable = Nothing

        ' Ordering by c_key keeps the combo entries and the default rows in key order.
        SQL = "SELECT [c_key]AS[Code],[c_data]AS[Text] FROM 投票状態マスタ ORDER BY [c_key] ASC;"
        Try
            datTable = AppGlobal.DB.GetDataTable(SQL)
            If (datTable.Rows.Count > 0) Then
                ' The array is sized to the row count, so index i matches query row i.
                ReDim mSourceInner(datTable.Rows.Count - 1)

                If (datTable.Rows.Count > 0) Then
                    For i = 0 To datTable.Rows.Count - 1
                        rowTeian = datTable.Rows(i)
                        tempCode = GetString(rowTeian.Item("Code"))
                        tempText = GetString(rowTeian.Item("Text"))
                        mSourceInner(i) = New CodeItemString(tempText.Trim, tempCode, True, "：")
                    Next
                End If
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "投票状態の取得中にエラーが発生しました。", ex, SQL)
            ' On failure the array is cleared, and the fallback below replaces it with an empty
            ' array.
            mSourceInner = Nothing
        Finally
            If (datTable IsNot Nothing) Then
                datTable.Dispose()
                datTable = Nothing
            End If
        End Try

        ' This guarantees that mSourceInner is never Nothing after this method, whether the query
        ' returned no rows or failed.
        If (mSourceInner Is Nothing) Then mSourceInner = New CodeItemString() {}
        dcmColumn = DirectCast(DgvEdit.Columns("CodeS"), DataGridViewComboBoxColumn)
        dcmColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        ' The combo displays ItemText and stores Code as a String, matching the CodeS values
        ' written by addDefaultNewRow.
        dcmColumn.DataSource = mSourceInner
        dcmColumn.DisplayMember = "ItemText"
        dcmColumn.ValueMember = "Code"
        dcmColumn.ValueType = GetType(String)
    End Sub

#End Region

End Class
