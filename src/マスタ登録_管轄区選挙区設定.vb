Option Compare Text

''' <summary>
''' Moves 選挙区 rows between DataConstituency and DgvConstituency. Initialize fills the grid and binds
''' the kind column to MstElectionKind; DecisionData checks the grid and writes the list back only
''' when every row passes.
''' </summary>
Public Class マスタ登録_管轄区選挙区設定

#Region "決定処理"
    ''' <summary>
    ''' 入力データを取り込む
    ''' </summary>
    Protected Overrides Function DecisionData() As Boolean

        ' ret becomes False at the first bad row, and the scan ends there, so one call reports at
        ' most one error.
        Dim ret As Boolean = True

        Dim dataConstituency As New ArrayList
        Dim data As ArrayList
        Dim counting As ArrayList
        For r As Integer = 0 To Me.DgvConstituency.RowCount - 1

            '新規作成行は無視
            Dim dr As DataGridViewRow = Me.DgvConstituency.Rows(r)
            If dr.IsNewRow = False Then
                'コードのチェック
                Dim code As String = Me.GetString(dr.Cells("ColCode").Value).Trim
                ' Trim comes first, so a code made only of spaces counts as empty.
                If String.IsNullOrEmpty(code) = True Then
                    Me.InputError(dr.Index, dr.Cells("ColCode").ColumnIndex, "#を入力してください。")
                    ret = False
                    ' Exit For here ends the row loop, so no later row is checked.
                    Exit For
                End If

                '選挙区名のチェック
                Dim constituencyName As String = Me.GetString(dr.Cells("ColName").Value).Trim
                If String.IsNullOrEmpty(constituencyName) = True Then
                    Me.InputError(dr.Index, dr.Cells("ColName").ColumnIndex, "#を入力してください。")
                    ret = False
                    Exit For
                End If
                '入力値はゼロパディングしておく
                code = code.PadLeft(Me.CodeLengthConstituency, "0"c)

                '重複のチェック
                For t As Integer = 0 To dataConstituency.Count - 1
                    ' Only the padded code is checked for repeats, against rows already taken; two
                    ' rows may share a name. With CodeLengthConstituency 2, the codes 5 and 05
                    ' both become 05, and the later row is flagged.
                    Dim line As ArrayList = DirectCast(dataConstituency.Item(t), ArrayList)
                    If code.Equals(DirectCast(line.Item(0), String)) = True Then
                        Me.InputError(dr.Index, dr.Cells("ColCode").ColumnIndex, "#には重複しない値を入力してください。")
                        ret = False
                        ' This leaves only the inner loop; the ret check below it ends the row
                        ' loop.
                        Exit For
                    End If
                Next
                If ret = False Then Exit For

                ' An unset kind is the "(共通)" entry, Integer.MinValue, which is ElectionKind.NONE. Mono
                ' keeps the shown text in the cell, so the entry showing it gives the code back.
                Dim objKind As Object = dr.Cells("ColKind").Value
                ' A value whose text matches no entry's Text is left as it is and handed on to
                ' GetInteger.
                For Each itmKind As CodeItemInteger In Me.MstElectionKind
                    If itmKind.Text.Equals(Me.GetString(objKind)) Then objKind = itmKind.Code
                Next
                ' The kind is stored as ElectionKind, and Initialize turns it back with CInt so it
                ' matches the column's Integer ValueType.
                Dim kind As ElectionKind = CType(Me.GetInteger(objKind), ElectionKind)

                'データを設定する
                data = New ArrayList(Me.IndexConstituencyLength + (Me.DataCounting.Count * 2))
                ' The list has Count 0 after New with a capacity, so it is filled with Nothing
                ' before the fields are set by index.
                For t As Integer = 0 To data.Capacity - 1
                    data.Add(Nothing)
                Next
                ' The fixed fields are 0 code, 1 kind, 2 name, 3 display code and 4 colour; the
                ' display code is trimmed but may be empty.
                data.Item(0) = code
                data.Item(1) = kind
                data.Item(2) = constituencyName
                data.Item(3) = Me.GetString(dr.Cells("ColCodeShow").Value).Trim
                data.Item(4) = DirectCast(dr.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color

                For i As Integer = 0 To Me.DataCounting.Count - 1
                    ' An untouched check box cell holds Nothing and is saved as False. Pair i goes
                    ' to indexes IndexConstituencyLength + 2i and IndexConstituencyLength + 2i +
                    ' 1.
                    Dim value As Object = dr.Cells("ColCounting" & i.ToString).Value
                    counting = DirectCast(Me.DataCounting.Item(i), ArrayList)
                    data.Item(Me.IndexConstituencyLength + (i * 2)) = DirectCast(counting.Item(0), String)
                    data.Item(Me.IndexConstituencyLength + (i * 2) + 1) = (value IsNot Nothing AndAlso DirectCast(value, Boolean))
                Next
                dataConstituency.Add(data)
            End If
        Next

        ' A failed check leaves DataConstituency as it was; only a full pass replaces it, through
        ' CopyDataList.
        If ret = True Then
            Me.DataConstituency = Me.CopyDataList(dataConstituency)
        End If

        Return ret

    End Function
#End Region

#Region "初期化処理"
    ''' <summary>
    ''' データのテーブルを生成する
    ''' </summary>
    Protected Overrides Function Initialize() As Boolean

        ' The kind list comes from the owner's 選挙種別マスタ read; without it the form stays closed
        ' to editing.
        If Me.MstElectionKind Is Nothing Then Return False

        '画面の情報をクリア
        Me.DgvConstituency.Rows.Clear()
        ' ColCode accepts at most CodeLengthConstituency characters, the width that the zero
        ' padding fills.
        DirectCast(Me.DgvConstituency.Columns("ColCode"), DataGridViewTextBoxColumn).MaxInputLength = Me.CodeLengthConstituency
        With DirectCast(Me.DgvConstituency.Columns("ColKind"), DataGridViewComboBoxColumn)
            ' The entries show their Text and store their Code as an Integer, the same type the
            ' saved kind is converted to when rows are loaded.
            .DataSource = Me.MstElectionKind
            .DisplayMember = "Text"
            .ValueMember = "Code"
            .ValueType = GetType(Integer)
        End With
        ' Mono hands the column's list only to rows made after it is set, so the new-row line is remade.
        Me.DgvConstituency.AllowUserToAddRows = False
        Me.DgvConstituency.AllowUserToAddRows = True

        Dim idx As Integer
        '行列を生成する(開票区選択列)
        For i As Integer = 0 To Me.DataCounting.Count - 1
            idx = Me.IndexConstituencyLength + i
            ' A missing column is modelled on ColCounting0, taking its tooltip and width, so that
            ' column must exist.
            If idx >= Me.DgvConstituency.ColumnCount Then
                'DataGrid上の列が足りない時列を新規追加
                Dim col0 As DataGridViewCheckBoxColumn = DirectCast(Me.DgvConstituency.Columns("ColCounting0"), DataGridViewCheckBoxColumn)
                Dim colNew As New DataGridViewCheckBoxColumn(False)
                colNew.Name = "ColCounting" & i.ToString
                colNew.ToolTipText = col0.ToolTipText
                colNew.Width = col0.Width
                colNew.Visible = True
                Me.DgvConstituency.Columns.Add(colNew)
            Else
                Me.DgvConstituency.Columns(idx).Visible = True
            End If

            '開票区名を設定
            Me.DgvConstituency.Columns(idx).HeaderText = Me.GetShortNameCounting(DirectCast(Me.DataCounting.Item(i), ArrayList))
        Next
        ' Columns past the districts are hidden rather than removed, so extra columns stay in
        ' place but out of sight.
        Dim idxStart As Integer = Me.IndexConstituencyLength + Me.DataCounting.Count
        For i As Integer = idxStart To Me.DgvConstituency.ColumnCount - 1
            Me.DgvConstituency.Columns.Item(i).Visible = False
        Next

        Dim data As ArrayList
        Dim idxData As Integer
        For r As Integer = 0 To Me.DataConstituency.Count - 1
            data = DirectCast(Me.DataConstituency(r), ArrayList)

            Me.DgvConstituency.Rows.Add()
            ' Rows were cleared above, and Rows.Add puts the row before any new-row line, so
            ' Rows(r) is the row just added.
            Dim dr As DataGridViewRow = Me.DgvConstituency.Rows(r)

            dr.Cells("ColCode").Value = DirectCast(data.Item(0), String)
            dr.Cells("ColKind").Value = CInt(DirectCast(data.Item(1), ElectionKind))
            dr.Cells("ColName").Value = DirectCast(data.Item(2), String)
            dr.Cells("ColCodeShow").Value = DirectCast(data.Item(3), String)
            DirectCast(dr.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color = DirectCast(data.Item(4), Color)

            For idxBind As Integer = Me.IndexConstituencyLength To idxStart - 1
                ' Example with IndexConstituencyLength 5: grid column 5 reads data index 6, and
                ' column 6 reads index 8, which are the flags of pairs 0 and 1.
                idxData = ((idxBind - Me.IndexConstituencyLength) * 2) + Me.IndexConstituencyLength + 1
                ' Rows saved with fewer districts show the rest as unchecked; flags are matched by
                ' position, not by district code.
                If idxData < data.Count Then
                    dr.Cells(idxBind).Value = DirectCast(data.Item(idxData), Boolean)
                Else
                    dr.Cells(idxBind).Value = False
                End If
            Next
        Next

        ' No step after the MstElectionKind check can fail, so only a missing kind list gives
        ' False.
        Return True

    End Function
#End Region

End Class
