Option Compare Text

Public Class マスタ登録_管轄区受付場所設定

#Region "決定処理"
    ''' <summary>
    ''' 入力データを取り込む
    ''' </summary>
    Protected Overrides Function DecisionData() As Boolean

        ' ret turns False at the first bad row, and the scan ends there, so one call reports at
        ' most one error through InputError.
        Dim ret As Boolean = True

        Dim dataAccept As New ArrayList
        Dim data As ArrayList
        Dim counting As ArrayList
        For r As Integer = 0 To Me.DgvAccept.RowCount - 1

            '新規作成行は無視
            Dim dr As DataGridViewRow = Me.DgvAccept.Rows(r)
            ' The new-row line at the bottom holds no entered data, so it is skipped and never
            ' checked or saved.
            If dr.IsNewRow = False Then
                'コードのチェック
                Dim code As String = Me.GetString(dr.Cells("ColCode").Value).Trim
                ' Trim runs before the empty check, so a cell holding only spaces counts as empty.
                If String.IsNullOrEmpty(code) = True Then
                    Me.InputError(dr.Index, dr.Cells("ColCode").ColumnIndex, "#を入力してください。")
                    ret = False
                    ' Exit For here leaves the row loop itself, so later rows are not checked at
                    ' all.
                    Exit For
                End If

                '受付場所名のチェック
                Dim acceptName As String = Me.GetString(dr.Cells("ColName").Value).Trim
                If String.IsNullOrEmpty(acceptName) = True Then
                    Me.InputError(dr.Index, dr.Cells("ColName").ColumnIndex, "#を入力してください。")
                    ret = False
                    Exit For
                End If
                '入力値はゼロパディングしておく
                code = code.PadLeft(Me.CodeLengthAccept, "0"c)

                '重複のチェック
                For t As Integer = 0 To dataAccept.Count - 1
                    ' Each row is compared only with rows already taken, so of two equal rows the
                    ' later one gets the error. The code is compared after padding: with
                    ' CodeLengthAccept 3, the entries 7 and 007 both become 007 and clash.
                    Dim line As ArrayList = DirectCast(dataAccept.Item(t), ArrayList)
                    ' String.Equals compares ordinally and case-sensitively; Option Compare Text
                    ' does not change it.
                    If code.Equals(DirectCast(line.Item(0), String)) = True Then
                        Me.InputError(dr.Index, dr.Cells("ColCode").ColumnIndex, "#には重複しない値を入力してください。")
                        ret = False
                        ' This Exit For leaves only the inner loop; the ret check after the loop
                        ' then ends the row loop.
                        Exit For
                    End If
                    If acceptName.Equals(DirectCast(line.Item(1), String)) = True Then
                        Me.InputError(dr.Index, dr.Cells("ColName").ColumnIndex, "#には重複しない値を入力してください。")
                        ret = False
                        Exit For
                    End If
                Next
                If ret = False Then Exit For

                'データを設定する
                data = New ArrayList(Me.IndexAcceptLength + (Me.DataCounting.Count * 2))
                ' An ArrayList made with a capacity still has Count 0, so it is filled with
                ' Nothing up to that capacity before the fields are set by index.
                For t As Integer = 0 To data.Capacity - 1
                    data.Add(Nothing)
                Next
                data.Item(0) = code
                data.Item(1) = acceptName
                data.Item(2) = DirectCast(dr.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color

                ' One (counting code, flag) pair per counting district follows the fixed fields, in
                ' DataCounting order, as saveToDatabase of the owner reads them.
                For i As Integer = 0 To Me.DataCounting.Count - 1
                    ' A check box cell never touched holds Nothing, which is saved as False.
                    ' Example: with IndexAcceptLength 3 and two districts, indexes 3 to 6 hold
                    ' code0, flag0, code1, flag1.
                    Dim value As Object = dr.Cells("ColCounting" & i.ToString).Value
                    counting = DirectCast(Me.DataCounting.Item(i), ArrayList)
                    data.Item(Me.IndexAcceptLength + (i * 2)) = DirectCast(counting.Item(0), String)
                    data.Item(Me.IndexAcceptLength + (i * 2) + 1) = (value IsNot Nothing AndAlso DirectCast(value, Boolean))
                Next
                dataAccept.Add(data)
            End If
        Next

        ' On failure DataAccept keeps its earlier contents; only a full pass replaces it, through
        ' CopyDataList.
        If ret = True Then
            Me.DataAccept = Me.CopyDataList(dataAccept)
        End If

        Return ret

    End Function
#End Region

#Region "初期化処理"
    ''' <summary>
    ''' データのテーブルを生成する
    ''' </summary>
    Protected Overrides Function Initialize() As Boolean

        '画面の情報をクリア
        Me.DgvAccept.Rows.Clear()
        ' Typed codes are held to CodeLengthAccept characters, the width that the zero padding
        ' fills.
        DirectCast(Me.DgvAccept.Columns("ColCode"), DataGridViewTextBoxColumn).MaxInputLength = Me.CodeLengthAccept

        Dim idx As Integer
        '行列を生成する(開票区選択列)
        For i As Integer = 0 To Me.DataCounting.Count - 1
            ' The grid has one check column per district, while each data row holds two entries
            ' per district.
            idx = Me.IndexAcceptLength + i
            ' A missing column is modelled on ColCounting0, taking its tooltip and width, so that
            ' column must exist.
            If idx >= Me.DgvAccept.ColumnCount Then
                'DataGrid上の列が足りない時列を新規追加
                Dim col0 As DataGridViewCheckBoxColumn = DirectCast(Me.DgvAccept.Columns("ColCounting0"), DataGridViewCheckBoxColumn)
                Dim colNew As New DataGridViewCheckBoxColumn(False)
                colNew.Name = "ColCounting" & i.ToString
                colNew.ToolTipText = col0.ToolTipText
                colNew.Width = col0.Width
                colNew.Visible = True
                Me.DgvAccept.Columns.Add(colNew)
            Else
                Me.DgvAccept.Columns(idx).Visible = True
            End If

            '開票区名を設定
            Me.DgvAccept.Columns(idx).HeaderText = Me.GetShortNameCounting(DirectCast(Me.DataCounting.Item(i), ArrayList))
        Next
        ' Columns beyond the districts, whether from the designer or from a longer district list,
        ' are hidden rather than removed.
        Dim idxStart As Integer = Me.IndexAcceptLength + Me.DataCounting.Count
        For i As Integer = idxStart To Me.DgvAccept.ColumnCount - 1
            Me.DgvAccept.Columns.Item(i).Visible = False
        Next

        Dim data As ArrayList
        Dim idxData As Integer
        For r As Integer = 0 To Me.DataAccept.Count - 1
            data = DirectCast(Me.DataAccept(r), ArrayList)

            ' Rows were cleared above, and Rows.Add puts the row before any new-row line, so
            ' Rows(r) is the row just added.
            Me.DgvAccept.Rows.Add()
            Dim dr As DataGridViewRow = Me.DgvAccept.Rows(r)

            dr.Cells("ColCode").Value = DirectCast(data.Item(0), String)
            dr.Cells("ColName").Value = DirectCast(data.Item(1), String)
            DirectCast(dr.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color = DirectCast(data.Item(2), Color)

            ' Example with IndexAcceptLength 3: grid column 3 reads data index 4, and column 4
            ' reads index 6.
            For idxBind As Integer = Me.IndexAcceptLength To idxStart - 1
                ' Grid column IndexAcceptLength + n shows the flag of pair n, at data index
                ' IndexAcceptLength + n * 2 + 1.
                idxData = ((idxBind - Me.IndexAcceptLength) * 2) + Me.IndexAcceptLength + 1
                ' A data row shorter than the current district list shows the missing districts as
                ' unchecked; flags are matched by position only, not by district code.
                If idxData < data.Count Then
                    dr.Cells(idxBind).Value = DirectCast(data.Item(idxData), Boolean)
                Else
                    dr.Cells(idxBind).Value = False
                End If
            Next
        Next

        ' No step in the loading can fail, so the result is always True.
        Return True

    End Function
#End Region

End Class
