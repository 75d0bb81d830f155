''' <summary>
''' Reads every code and text from 投票状態マスタ, ordered by key, into an array that serves as the
''' drop-down source for the locked CodeS column and as the seed for one edit row per code.
''' InitializeSetting fills that array, and AdjustTable, SetTableDefault and addDefaultNewRow index
''' it, so it must run before them.
''' </summary>
Public Class マスタ登録_多目的_G_TJO00投票状態抄本表記
    Private mSourceCode() As CodeItemString

    Protected Overrides Sub AdjustTable(ByRef datTable As System.Data.DataTable)
        For ii = 0 To mSourceCode.Length - 1
            ' Adds rows only for codes missing from the table, so existing rows keep their edited
            ' DataS.
            If datTable.Select("[CodeS]='" & mSourceCode(ii).Code & "'").Length < 1 Then addDefaultNewRow(datTable, ii)
        Next
    End Sub

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnResult As Boolean = True
        ' Only DataS is validated; any other column returns True.
        If DgvEdit.Columns(intCol).Name.Equals("DataS") Then
            blnResult = IsInputValueExist(intRow, intCol, strValue)
        End If
        Return blnResult
    End Function

    Protected Overrides Sub DisposeValue()
        mSourceCode = Nothing
    End Sub

    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"CodeS"}    'key項目をロック
        ITEMLOCK_USE = True                     '項目編集ロックを使用
        initializeDataGridView()
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        For ii = 0 To mSourceCode.Length - 1
            addDefaultNewRow(datTable, ii)
        Next
    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intIndex As Integer)
        Dim newRow As DataRow = datTable.NewRow
        ' Defaults are applied first, then CodeS and DataS are overwritten, so the master text
        ' becomes the starting DataS.
        SetAddRowDefault(newRow)
        newRow("CodeS") = mSourceCode(intIndex).Code
        newRow("DataS") = mSourceCode(intIndex).Text
        datTable.Rows.Add(newRow)
    End Sub

    Private Sub initializeDataGridView()
        mSourceCode = Nothing
        Dim col As DataGridViewComboBoxColumn
        Dim sql As String
        Dim datTable As DataTable = Nothing

        sql = "SELECT [c_key]AS[Code],[c_data]AS[Text] FROM 投票状態マスタ ORDER BY [c_key] ASC;"

        Try
            '**投票状態取得
            datTable = AppGlobal.DB.GetDataTable(sql)
            If datTable.Rows.Count > 0 Then
                ReDim mSourceCode(datTable.Rows.Count - 1)
                If datTable.Rows.Count > 0 Then
                    Dim cd As String
                    Dim txt As String
                    For ii = 0 To datTable.Rows.Count - 1
                        cd = GetString(datTable.Rows(ii)("Code"))
                        txt = GetString(datTable.Rows(ii)("Text")).Trim
                        mSourceCode(ii) = New CodeItemString(txt, cd, False, "：")
                    Next
                End If
            End If

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "投票状態の取得中にエラーが発生しました。", ex, sql)
            mSourceCode = Nothing
        Finally
            If Not IsNothing(datTable) Then
                ' Runs in Finally, so the query table is disposed whether the read succeeded or
                ' failed.
                datTable.Dispose()
                datTable = Nothing
            End If
        End Try

        ' After an error or an empty result the array has length 0, so the seeding loops do
        ' nothing and the combo binds to an empty list instead of Nothing.
        If mSourceCode Is Nothing Then ReDim mSourceCode(-1)

        col = DgvEdit.Columns("CodeS")
        col.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        col.DataSource = mSourceCode
        col.DisplayMember = "ItemText"
        col.ValueMember = "Code"
        col.ValueType = GetType(String)
    End Sub

End Class
