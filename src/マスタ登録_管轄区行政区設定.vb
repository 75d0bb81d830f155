' Edits the list of wards (行政区) in a grid. Initialize adds one check-box column for each counting
' area (開票区) in DataCounting and loads DataWard into the grid's rows. DecisionData checks the rows
' and writes them back to DataWard. Both methods use one row layout: code, name, ColCharperson
' text and color at indices 0–3, then, from IndexWardLength, one pair per counting area holding
' that area's code and its selected flag. The seal button opens the official-seal form.
Option Compare Text

Public Class マスタ登録_管轄区行政区設定

#Region "決定処理"
    ''' <summary>
    ''' 入力データを取り込む
    ''' </summary>
    Protected Overrides Function DecisionData() As Boolean

        Dim ret As Boolean = True

        ' Rows are collected here first, so a failed check leaves the existing DataWard untouched.
        Dim dataWard As New ArrayList
        Dim data As ArrayList
        Dim work As ArrayList
        Dim counting As ArrayList
        For r As Integer = 0 To Me.DgvWard.RowCount - 1

            '新規作成行は無視
            Dim dr As DataGridViewRow = Me.DgvWard.Rows(r)
            If dr.IsNewRow = True Then
                '新規作成行が何時存在するかは調べてなかった

            Else
                'コードのチェック
                Dim code As String = Me.GetString(dr.Cells("ColCode").Value)
                code = code.Trim
                ' An empty or blank code stops the whole loop at the first bad row, and the method
                ' returns False.
                If String.IsNullOrEmpty(code) = True Then
                    '未入力だった
                    Me.InputError(dr.Index, dr.Cells("ColCode").ColumnIndex, "#を入力してください。")
                    ret = False
                    Exit For
                End If

                '行政区名のチェック
                Dim wardName As String = Me.GetString(dr.Cells("ColName").Value)
                wardName = wardName.Trim
                If String.IsNullOrEmpty(wardName) = True Then
                    '未入力だった
                    Me.InputError(dr.Index, dr.Cells("ColName").ColumnIndex, "#を入力してください。")
                    ret = False
                    Exit For
                End If
                '入力値はゼロパディングしておく
                code = code.PadLeft(Me.CodeLengthWard, "0"c)

                '重複のチェック。開票区のコードは数値と文字を許すため、全てのデータを見る必要がある。
                For t As Integer = 0 To r - 1
                    ' This assumes each earlier grid row already added an entry to dataWard at the
                    ' same index. String.Equals compares ordinally, so Option Compare Text does
                    ' not make these checks case-insensitive.
                    Dim line As ArrayList = DirectCast(dataWard.Item(t), ArrayList)
                    If code.Equals(DirectCast(line.Item(0), String)) = True Then
                        'コードが重複した
                        Me.InputError(dr.Index, dr.Cells("ColCode").ColumnIndex, "#には重複しない値を入力してください。")
                        ret = False
                        Exit For
                    End If
                    If wardName.Equals(DirectCast(line.Item(1), String)) = True Then
                        '名称が重複した
                        Me.InputError(dr.Index, dr.Cells("ColName").ColumnIndex, "#には重複しない値を入力してください。")
                        ret = False
                        Exit For
                    End If
                Next
                ' The Exit For inside the duplicate loop only leaves that loop, so this line ends
                ' the row loop as well.
                If ret = False Then Exit For

                'データを設定する
                data = New ArrayList(Me.IndexWardLength + (Me.DataCounting.Count * 2))
                For t As Integer = 0 To data.Capacity - 1
                    data.Add(Nothing)
                Next
                data.Item(0) = code
                data.Item(1) = wardName
                data.Item(2) = Me.GetString(dr.Cells("ColCharperson").Value).Trim
                data.Item(3) = DirectCast(dr.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color

                For i As Integer = 0 To Me.DataCounting.Count - 1
                    ' With IndexWardLength 4, counting area 1 has its code at index 6 and its flag
                    ' at index 7.
                    Dim dcell As Integer = Me.IndexWardLength + (i * 2)
                    Dim dtext As Integer = dcell + 1

                    Dim cell As DataGridViewCell = dr.Cells("ColCounting" & i.ToString)
                    Dim value As Object = cell.Value

                    Dim chk As Boolean = False
                    If value Is Nothing = False Then
                        chk = DirectCast(value, Boolean)
                    End If
                    If chk = True Then
                        '重複を見る必要がある
                        For n As Integer = 0 To r - 1
                            work = DirectCast(dataWard.Item(n), ArrayList)
                            If DirectCast(work.Item(dtext), Boolean) = True Then
                                '他の選挙区で選択されていた
                                Me.InputError(dr.Index, cell.ColumnIndex, "1つの開票区が複数の行政区に所属することはできません。", cell.ColumnIndex)
                                ret = False
                                Exit For
                            End If
                        Next
                        If ret = False Then Exit For
                    End If

                    ' The area's code is stored for every area, checked or not, so every row has
                    ' the full width.
                    counting = DirectCast(Me.DataCounting.Item(i), ArrayList)
                    data.Item(dcell) = DirectCast(counting.Item(0), String)
                    data.Item(dtext) = chk
                Next
                If ret = False Then Exit For
                dataWard.Add(data)
            End If
        Next

        If ret = True Then
            ' DataWard is replaced only after every row has passed the checks.
            Me.DataWard = Me.CopyDataList(dataWard)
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
        Me.DgvWard.Rows.Clear()
        ' This limits typing to the same length that DecisionData pads to.
        DirectCast(Me.DgvWard.Columns("ColCode"), DataGridViewTextBoxColumn).MaxInputLength = Me.CodeLengthWard

        Dim idx As Integer
        '行列を生成する(開票区選択列)
        For i As Integer = 0 To Me.DataCounting.Count - 1
            idx = Me.IndexWardLength + i
            ' A missing column is added with the new name and copies its tooltip and width from
            ' ColCounting0. Because the loop goes in order, the appended column lands at index
            ' idx.
            If idx >= Me.DgvWard.ColumnCount Then
                'DataGrid上の列が足りない時列を新規追加
                Dim col0 As DataGridViewCheckBoxColumn = DirectCast(Me.DgvWard.Columns("ColCounting0"), DataGridViewCheckBoxColumn)
                Dim colNew As New DataGridViewCheckBoxColumn(False)
                colNew.Name = "ColCounting" & i.ToString
                colNew.ToolTipText = col0.ToolTipText
                colNew.Width = col0.Width
                colNew.Visible = True
                Me.DgvWard.Columns.Add(colNew)
            Else
                '今までの列の流用
                Me.DgvWard.Columns(idx).Visible = True
            End If

            '開票区名を設定
            Me.DgvWard.Columns(idx).HeaderText = Me.GetShortNameCounting(DirectCast(Me.DataCounting.Item(i), ArrayList))
        Next
        'まだあった場合タグ列はデータバインド前に隠す
        Dim idxStart As Integer = Me.IndexWardLength + Me.DataCounting.Count
        ' Columns left over from a longer DataCounting are hidden rather than removed.
        For i As Integer = idxStart To Me.DgvWard.ColumnCount - 1
            Me.DgvWard.Columns.Item(i).Visible = False
        Next

        Dim data As ArrayList
        Dim idxData As Integer
        For r As Integer = 0 To Me.DataWard.Count - 1
            data = DirectCast(Me.DataWard(r), ArrayList)

            Me.DgvWard.Rows.Add()
            Dim dr As DataGridViewRow = Me.DgvWard.Rows(r)

            dr.Cells("ColCode").Value = DirectCast(data.Item(0), String)
            dr.Cells("ColName").Value = DirectCast(data.Item(1), String)
            dr.Cells("ColCharperson").Value = DirectCast(data.Item(2), String)
            DirectCast(dr.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color = DirectCast(data.Item(3), Color)

            For idxBind As Integer = Me.IndexWardLength To idxStart - 1
                ' Grid column idxBind maps to the flag in the pair layout. With IndexWardLength 4
                ' and idxBind 5, the index is (1*2)+4+1 = 7. Stored rows that are shorter than the
                ' current area count show False.
                idxData = ((idxBind - Me.IndexWardLength) * 2) + Me.IndexWardLength + 1
                If idxData < data.Count Then
                    dr.Cells(idxBind).Value = DirectCast(data.Item(idxData), Boolean)
                Else
                    dr.Cells(idxBind).Value = False
                End If
            Next
        Next

        '公印設定ボタンを有効にするかを設定
        If AppGlobal.System.SystemBefore = True And AppGlobal.System.UseOfficialSeal = True AndAlso _
            Me.DgvWard.Rows.Count > 1 Then
            Me.BtnSeal.Visible = True
            Me.BtnSeal.Enabled = True
        End If

        Return True

    End Function
#End Region

    Private Sub BtnSeal_Click(sender As System.Object, e As System.EventArgs) Handles BtnSeal.Click

        Using sealForm As New マスタ登録_公印設定

            ' The row of the first selected cell decides the ward code passed as 行政区Filter. With
            ' no selection, or an empty code, the form opens unfiltered.
            If Me.DgvWard.SelectedCells.Count > 0 Then
                'フォーカスがある時はそのセルの行の行政区をセットしておく
                Dim r As Integer = Me.DgvWard.SelectedCells(0).RowIndex
                Dim codeValue As Object = Me.DgvWard.Rows(r).Cells("ColCode").Value
                If codeValue IsNot Nothing Then
                    sealForm.行政区Filter = codeValue.ToString
                End If
            End If

            ' The form is shown modally and disposed by Using once it closes.
            sealForm.ShowDialog(Me)
        End Using

    End Sub

End Class
