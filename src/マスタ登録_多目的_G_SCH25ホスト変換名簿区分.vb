''' <summary>
''' A master-edit form that loads the 名簿区分マスタ codes into the CodeS combo-box column and makes the
''' edited table hold one row per loaded code. InitializeSetting locks CodeS and fills mSourceInner.
''' AdjustTable, SetTableDefault and addDefaultNewRow all read that array, so it must be loaded
''' before they run. DisposeValue clears it.
''' </summary>
Public Class マスタ登録_多目的_G_SCH25ホスト変換名簿区分
    ''' <summary>
    ''' Code and text pairs in ascending c_key order. After loading it is an empty array rather than
    ''' Nothing, so loops over its Length run zero times when the master is empty or the query
    ''' fails.
    ''' </summary>
    Private mSourceInner() As CodeItemString

#Region " 子フォームで個々に実装が必要なメソッドのオーバーライド"
    ''' <summary>
    ''' （必須）初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()

        Me.LOCK_COLUMN = {"CodeS"}
        Me.ITEMLOCK_USE = True

        initializeDataGridView()
    End Sub

    Private Sub initializeDataGridView()

        mSourceInner = Nothing
        Dim csDgcCodeS As DataGridViewComboBoxColumn

        Dim sql As String
        Dim dat As DataTable = Nothing

        sql = "SELECT [c_key]AS[Code],[c_data]AS[Text]" & _
              " FROM 名簿区分マスタ" & _
              " ORDER BY [c_key] ASC;"

        Try
            dat = DB.GetDataTable(sql)
            If dat.Rows.Count > 0 Then
                ' The array is sized to the row count, so each row fills exactly one slot by
                ' index.
                ReDim mSourceInner(dat.Rows.Count - 1)
                If dat.Rows.Count > 0 Then
                    Dim strItemCode As String
                    Dim strItemText As String
                    For lngUbound As Integer = 0 To dat.Rows.Count - 1
                        strItemCode = GetString(dat.Rows(lngUbound).Item("Code"))
                        ' Only the text is trimmed; the code is kept as read, because it must
                        ' match CodeS values exactly.
                        strItemText = GetString(dat.Rows(lngUbound).Item("Text")).Trim
                        mSourceInner(lngUbound) = New CodeItemString(strItemText, strItemCode, True, "：")
                    Next
                End If
            End If
        Catch ex As Exception
            ShowErrorBox(User, "名簿区分の取得中にエラーが発生しました。", ex, sql)
            ' After a failure the error is shown and the list is reset, and the ReDim below turns
            ' it into an empty array.
            mSourceInner = Nothing
        Finally
            If dat IsNot Nothing Then
                dat.Dispose()
                dat = Nothing
            End If
        End Try

        'テーブルが未定義になった場合には、テーブルのデータを再定義する。
        If mSourceInner Is Nothing Then ReDim mSourceInner(-1)

        '名簿区分コード用DataGridViewコンボボックスコラムの定義
        csDgcCodeS = CType(DgvEdit.Columns.Item("CodeS"), DataGridViewComboBoxColumn)
        With csDgcCodeS
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            ' The combo shows each item's ItemText but stores its Code, typed as String, in the
            ' cell.
            .DataSource = mSourceInner
            .DisplayMember = "ItemText"
            .ValueMember = "Code"
            .ValueType = GetType(String)
        End With
    End Sub

    ''' <summary>
    ''' （任意）DataGridView上のデータをDataTableに反映する際に呼び出されます。
    ''' </summary>
    ''' <param name="datTable">反映先のDataTable</param>
    ''' <remarks>CodeS=dataTableの列名CodeS、に対して欠落したCodeSを補完</remarks>
    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)
        For lngUBound As Integer = 0 To mSourceInner.Length - 1
            ' Single quotes are doubled so a code such as A'B gives the filter [CodeS]='A''B'. Any
            ' loaded code without a matching row gets a default row appended.
            If datTable.Select("[CodeS]='" & Replace(mSourceInner(lngUBound).Code, "'", "''") & "'").Length < 1 Then
                addDefaultNewRow(datTable, lngUBound)
            End If
        Next
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        For lngUBound As Integer = 0 To mSourceInner.Length - 1
            ' A fresh table gets one row per loaded code, in master order.
            addDefaultNewRow(datTable, lngUBound)
        Next
    End Sub

    Private Sub addDefaultNewRow(ByRef datTable As DataTable, ByRef intIndex As Integer)
        Dim datRow As DataRow

        'レコードの追加
        datRow = datTable.NewRow

        'デフォルト値の設定
        SetAddRowDefault(datRow)

        '追加行コードの設定
        datRow.Item("CodeS") = mSourceInner(intIndex).Code
        ' DataS starts equal to CodeS, so an unedited row maps each code to itself.
        datRow.Item("DataS") = mSourceInner(intIndex).Code
        datTable.Rows.Add(datRow)
    End Sub

    ''' <summary>
    ''' （任意）任意のDataGridView上のデータを検証する際に呼び出されます。
    ''' </summary>
    ''' <param name="intRow">検証するデータの行インデックス</param>
    ''' <param name="intCol">検証するデータの列インデックス</param>
    ''' <param name="strValue">検証するデータ</param>
    ''' <returns>検証結果がよければTrueを、問題がある場合にFalseを返します。</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        CheckInputData = True
        ' Only the DataS column is checked; values in other columns are accepted.
        If DgvEdit.Columns(intCol).Name.Equals("DataS") Then
            CheckInputData = IsInputValueExist(intRow, intCol, strValue)
        End If
    End Function

    ''' <summary>
    ''' （任意）終了処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub DisposeValue()
        mSourceInner = Nothing
    End Sub
#End Region

End Class
