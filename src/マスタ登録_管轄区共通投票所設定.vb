' Edits the list of common polling places in a grid and converts it to and from DataCommonPolls,
' where each record is a flat ArrayList: code, name, color, then one pair per entry of DataPolls
' holding that entry's code and a tick flag. Initialize clears the grid, sizes the tick columns to
' DataPolls and loads the stored records; DecisionData reads the grid back, validates it and
' replaces DataCommonPolls only when every row passes. Option Compare Text makes = comparisons in
' this file ignore case, but the String.Equals calls used for duplicate checks stay ordinal.
Option Compare Text

Public Class マスタ登録_管轄区共通投票所設定

    ''' <summary>
    ''' 必須の投票所の数
    ''' </summary>
    ''' <remarks></remarks>
    Const NEED_POLLS_COUNT As Integer = 2

    ''' <summary>
    ''' 入力されたデータを取得します。
    ''' </summary>
    ''' <returns>入力されたデータが正しいかどうか</returns>
    ''' <remarks></remarks>
    Protected Overrides Function DecisionData() As Boolean

        ' コントロールバーの値をデータに転送する

        '   バッファの行数確保
        Dim RowsBuffer As Integer = 0 '   カウンタ
        For ot As Integer = 0 To DgvCommonPolls.RowCount - 1
            If DgvCommonPolls.Rows(ot).IsNewRow = False Then
                RowsBuffer += 1
            End If
        Next

        '   データチェックと転送データの作成
        Dim AllOK As Boolean = True             ' 全てのチェックが正しく終わったか
        ' Holds the rows accepted so far; the duplicate check compares against it, and it becomes
        ' DataCommonPolls only after the whole grid passes.
        Dim SendDataCommon As New ArrayList     ' チェックしたデータ（レイアウト：common_polls_info.vb内のCommonPollsInfoクラス内「インデックス定数」参照）
        Dim i As Integer
        ' Validation stops at the first failing row, and only that row's error is reported through
        ' InputError.
        For i = 0 To DgvCommonPolls.RowCount - 1

            Dim DgvrTemp As DataGridViewRow = DgvCommonPolls.Rows(i)

            ' 新規レコード（最終行）ではない時
            If DgvrTemp.IsNewRow = False Then

                ' 共通投票所コード
                Dim strCode As String = GetString(DgvrTemp.Cells("ColCode").Value).Trim
                ' 共通投票所名
                Dim strName As String = GetString(DgvrTemp.Cells("ColName").Value).Trim

                ' 共通投票所コード

                ' 空欄だとき /////////////////////////////////////////////
                If String.IsNullOrEmpty(strCode) = True Then
                    InputError(DgvrTemp.Index, DgvrTemp.Cells("ColCode").ColumnIndex, "#を入力してください。")
                    AllOK = False
                    Exit For
                End If
                ' 正しくないコード のとき /////////////////////////////////
                If CommonPollsInfo.IsCodeForSE(strCode) = True OrElse _
                   CommonPollsInfo.IsCodeFormat(strCode) = False OrElse _
                   strCode.Length <> CodeLengthCommonPolls Then
                    ' A code is rejected when IsCodeForSE accepts it, when IsCodeFormat rejects
                    ' it, or when its length differs from CodeLengthCommonPolls; the message lists
                    ' the allowed prefixes from GetCodeFixHeader, joined with "・".
                    InputError(DgvrTemp.Index, DgvrTemp.Cells("ColCode").ColumnIndex, _
                               "#として使用できない値が入力されています。" & _
                             "↓先頭に " & String.Join("・", CommonPollsInfo.GetCodeFixHeader) & " のいずれかを設定した" & _
                               CodeLengthCommonPolls.ToString & "桁の値を入力してください。")
                    AllOK = False
                    Exit For
                End If

                ' 共通投票所名

                ' 空欄だとき /////////////////////////////////////////////
                If String.IsNullOrEmpty(strName) = True Then
                    InputError(DgvrTemp.Index, DgvrTemp.Cells("ColName").ColumnIndex, "#を入力してください。")
                    AllOK = False
                    Exit For
                End If

                ' 既入力の値と重複していた場合 ///////////////////////////

                Dim SendDataTemp As ArrayList
                ' Only earlier accepted rows are compared, so of two duplicate rows the later one
                ' gets the error, and the code is checked before the name.
                For ot As Integer = 0 To SendDataCommon.Count - 1 ' LOOP:SendDataTempが共通投票所コードのAND条件を満たさない または 共通投票所名のAND条件を満たさない => 入力内容に問題なし => LOOP継続
                    SendDataTemp = DirectCast(SendDataCommon.Item(ot), ArrayList)
                    If strCode.Equals(DirectCast(SendDataTemp.Item(0), String)) = True Then ' 共通投票所コードがかぶっているとき
                        InputError(DgvrTemp.Index, DgvrTemp.Cells("ColCode").ColumnIndex, "#には重複しない値を入力してください。")
                        AllOK = False
                        ' This Exit For leaves only the inner loop, so the AllOK test below is
                        ' what stops the outer loop.
                        Exit For ' LOOP
                    End If
                    If strName.Equals(DirectCast(SendDataTemp.Item(1), String)) = True Then ' 共通投票所名がかぶっていたとき
                        InputError(DgvrTemp.Index, DgvrTemp.Cells("ColName").ColumnIndex, _
                                   "#には重複しない値を入力してください。")
                        AllOK = False
                        Exit For ' LOOP
                    End If
                Next
                If AllOK = False Then
                    Exit For
                End If

                ' 転送データの作成 ////////////////////////////////////////

                Dim SendDataRecord As New ArrayList(IndexCommonPollsLength + DataPolls.Count * 2)

                ' バッファを作る
                For ot As Integer = 0 To SendDataRecord.Capacity - 1
                    ' The Item setter needs an index below Count, and the capacity argument alone
                    ' creates no slots, so the list is padded with Nothing up to the full record
                    ' length first.
                    SendDataRecord.Add(Nothing)
                Next
                ' NOTE foreach文 代入は使用不可

                ' 共通投票所コード格納
                SendDataRecord.Item(0) = strCode
                ' 共通投票所名格納
                SendDataRecord.Item(1) = strName
                ' 色格納
                SendDataRecord.Item(2) = DirectCast(DgvrTemp.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color

                ' 開票区データの分類分け
                If DataPolls.Count > 0 Then
                    Dim RowsCountTrue As Integer = 0
                    For ot As Integer = 0 To DataPolls.Count - 1
                        ' A tick cell the user never touched holds Nothing and is stored as False.
                        Dim fPollsIn As Object = DgvrTemp.Cells("ColPolls" & ot.ToString).Value
                        Dim fPolls As Boolean = False
                        If fPollsIn Is Nothing = False Then
                            fPolls = DirectCast(fPollsIn, Boolean)
                        End If
                        Dim alPolls As ArrayList = DirectCast(DataPolls.Item(ot), ArrayList)
                        ' With k = IndexCommonPollsLength, entry ot takes slots k + 2·ot for its
                        ' code and k + 2·ot + 1 for its flag; for example, entry 2 fills k+4 and
                        ' k+5.
                        SendDataRecord.Item(IndexCommonPollsLength + ot * 2) = DirectCast(alPolls.Item(0), String)
                        SendDataRecord.Item(IndexCommonPollsLength + ot * 2 + 1) = fPolls
                        If fPolls = True Then
                            RowsCountTrue += 1
                        End If
                    Next
                End If

                SendDataCommon.Add(SendDataRecord)

            End If

        Next

        ' データの検証中にエラーが出たのか？
        If AllOK = False Then
            Return False
        End If

        ' データの格納
        DataCommonPolls = CopyDataList(SendDataCommon)

        Return True

    End Function

    ''' <summary>
    ''' 表示前の初期化。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function Initialize() As Boolean

        ' Rows are cleared so that the ot-th added row below sits at index ot.
        DgvCommonPolls.Rows.Clear()

        ' 投票所コードの長さの変更
        DirectCast(DgvCommonPolls.Columns("ColCode"), DataGridViewTextBoxColumn).MaxInputLength = CodeLengthCommonPolls

        ' 開票区の分だけ列を確保する
        For ot As Integer = 0 To DataPolls.Count - 1
            Dim IndexThis As Integer = IndexCommonPollsLength + ot
            ' When the designer columns run out, a new tick column is appended at the end of the
            ' grid, copying its tooltip and width from ColPolls0. The loop goes in order, so the
            ' appended column lands exactly at IndexThis.
            If IndexThis >= DgvCommonPolls.ColumnCount Then
                ' 列がよろしくないとき
                Dim cheBase As DataGridViewCheckBoxColumn = DirectCast(DgvCommonPolls.Columns("ColPolls0"), DataGridViewCheckBoxColumn)
                Dim column As New DataGridViewCheckBoxColumn(False)
                column.Name = "ColPolls" & ot.ToString
                column.ToolTipText = cheBase.ToolTipText
                column.Width = cheBase.Width
                column.Visible = True
                DgvCommonPolls.Columns.Add(column)
            Else
                ' 列がよろしい時
                DgvCommonPolls.Columns.Item(IndexThis).Visible = True
            End If
            ' Each tick column's header is the name that GetNamePolls derives from the matching
            ' DataPolls entry.
            DgvCommonPolls.Columns.Item(IndexThis).HeaderText = GetNamePolls(DirectCast(DataPolls.Item(ot), ArrayList))
        Next

        ' 未使用の列を隠す
        Dim IndexFirst As Integer = IndexCommonPollsLength + DataPolls.Count
        IndexFirst = IndexCommonPollsLength
        For ot As Integer = IndexFirst To DgvCommonPolls.ColumnCount - 1
            DgvCommonPolls.Columns(ot).Visible = False
        Next

        '行データの表示
        Dim Records As ArrayList ' レコード
        Dim DgvrNew As DataGridViewRow ' コントロールに作成した新しい行
        For ot As Integer = 0 To DataCommonPolls.Count - 1

            ' 行を作る /////////////////////////////////////////////////
            Records = DirectCast(DataCommonPolls.Item(ot), ArrayList)
            DgvCommonPolls.Rows.Add()
            ' Rows.Add puts the row before the grid's new-row placeholder, so index ot addresses
            ' the row just added.
            DgvrNew = DgvCommonPolls.Rows(ot)

            'カラムにデータを代入する /////////////////////////////////////

            '   共通投票所コード
            DgvrNew.Cells("ColCode").Value = DirectCast(Records.Item(0), String)

            '   共通投票所名
            DgvrNew.Cells("ColName").Value = DirectCast(Records.Item(1), String)

            '   色
            DirectCast(DgvrNew.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color = DirectCast(Records.Item(2), Color)

            '   各開票区対応ごと
            Dim RecordIndexPollsIsCare As Integer
            For i As Integer = IndexCommonPollsLength To IndexFirst - 1
                ' Maps grid column i to the flag slot of its entry in the record; for example,
                ' column k+1 reads record slot k+3, where k = IndexCommonPollsLength.
                RecordIndexPollsIsCare = (i - IndexCommonPollsLength) * 2 + IndexCommonPollsLength + 1
                If RecordIndexPollsIsCare < Records.Count Then
                    DgvrNew.Cells(i).Value = DirectCast(Records.Item(RecordIndexPollsIsCare), Boolean)
                Else
                    ' Records shorter than the current number of entries show the missing ticks as
                    ' cleared.
                    DgvrNew.Cells(i).Value = False
                End If
            Next

        Next

        Return True

    End Function

End Class
