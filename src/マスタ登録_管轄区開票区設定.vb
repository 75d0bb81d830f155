''' <summary>
''' Lets the user edit a grid of counting entries (code, name, short name, PDF output folder,
''' colour) and, on decision, turns the grid into the shared lists. Initialize fills the grid from
''' DataCounting. DecisionData reads the grid back and checks the row count against
''' AppGlobal.System.PluralWard, then checks for blanks and for duplicates. It stops at the first
''' error, and only when every row passes does it rewrite the code/flag pairs at the tail of each
''' DataConstituency and DataAccept record and then replace DataCounting. Double-clicking the PDF
''' path column opens a folder browser, which keeps reopening until the chosen path is at most 200
''' characters or the user gives up.
''' </summary>
Public Class マスタ登録_管轄区開票区設定
    Inherits マスタ登録_管轄区Basis

    Protected Overrides Function DecisionData() As Boolean
        Dim executeFlag As Boolean
        ' Only real rows are counted, because the grid's trailing new-entry row is skipped, so an
        ' empty grid gives 0.
        Dim countRowCounting As Integer = 0
        For i As Integer = 0 To DgvCounting.RowCount - 1
            If Not DgvCounting.Rows(i).IsNewRow Then
                countRowCounting += 1
            End If
        Next
        ' With PluralWard set, at least two rows are required. Without it, at most one is allowed,
        ' so zero rows passes this check.
        If AppGlobal.System.PluralWard And countRowCounting < 2 Then
            ShowInformationBox(Me, "開票区を2つ以上設定してください。")
            Return False
        End If
        If Not AppGlobal.System.PluralWard And countRowCounting > 1 Then
            ShowInformationBox(Me, "開票区を2つ以上設定することはできません。")
            Return False
        End If

        executeFlag = True

        Dim countingList As New System.Collections.ArrayList
        Dim codeCounting, nameCounting As String

        For i As Integer = 0 To DgvCounting.RowCount - 1
            Dim row As DataGridViewRow = DgvCounting.Rows(i)
            If Not row.IsNewRow Then
                ' Values are trimmed, so a cell holding only spaces fails the empty checks below.
                codeCounting = GetString(row.Cells("ColCode").Value).Trim
                nameCounting = GetString(row.Cells("ColName").Value).Trim

                If String.IsNullOrEmpty(codeCounting) Then
                    InputError(row.Index, row.Cells("ColCode").ColumnIndex, "#を入力してください。")
                    executeFlag = False
                    ' Validation stops at the first bad row, and the False flag skips every update
                    ' further down.
                    Exit For
                End If
                If String.IsNullOrEmpty(nameCounting) Then
                    InputError(row.Index, row.Cells("ColName").ColumnIndex, "#を入力してください。")
                    executeFlag = False
                    Exit For
                End If
                ' Padding happens before the duplicate check, so with a CodeLengthCounting of 2
                ' the codes "1" and "01" both become "01" and clash.
                codeCounting = codeCounting.PadLeft(CodeLengthCounting, "0"c)

                ' Each row is compared with the rows accepted before it. This Exit For leaves only
                ' the inner loop, which is why the flag is checked again just after.
                For countingIndex As Integer = 0 To countingList.Count - 1
                    Dim countingData As System.Collections.ArrayList = CType(countingList.Item(countingIndex), System.Collections.ArrayList)
                    If codeCounting.Equals(CStr(countingData.Item(0))) Then
                        InputError(row.Index, row.Cells("ColCode").ColumnIndex, "#には重複しない値を入力してください。")
                        executeFlag = False
                        Exit For
                    End If
                    ' String.Equals compares ordinally, so names differing only in case are not
                    ' treated as duplicates.
                    If nameCounting.Equals(CStr(countingData.Item(1))) Then
                        InputError(row.Index, row.Cells("ColName").ColumnIndex, "#には重複しない値を入力してください。")
                        executeFlag = False
                        Exit For
                    End If
                Next
                If Not executeFlag Then
                    Exit For
                End If

                'データ設定
                Dim data As New System.Collections.ArrayList(DgvCounting.ColumnCount)
                ' The capacity constructor leaves Count at 0, so the list is filled with Nothing
                ' to allow indexed assignment. Slots 0 to 4 are set, so the grid needs at least
                ' five columns.
                For index As Integer = 0 To data.Capacity - 1
                    data.Add(Nothing)
                Next
                data.Item(0) = codeCounting
                data.Item(1) = nameCounting
                data.Item(2) = GetString(row.Cells("ColShortName").Value).Trim
                data.Item(3) = GetString(row.Cells("ColPdfPath").Value).Trim
                ' The colour comes from the custom cell's Color property, not from its Value.
                data.Item(4) = CType(row.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color
                countingList.Add(data)
            End If
        Next

        '選挙区更新
        If executeFlag Then
            For countIndex As Integer = 0 To DataConstituency.Count - 1
                Dim constituencyData As System.Collections.ArrayList = CType(DataConstituency.Item(countIndex), System.Collections.ArrayList)

                ' Entries after IndexConstituencyLength are code/flag pairs. For example, 4 extra
                ' entries give codes at offsets 0 and 2 and flags at offsets 1 and 3, so two
                ' pairs.
                Dim countConstituency As Integer = constituencyData.Count - IndexConstituencyLength
                Dim constituencyCounting() As String
                Dim constituencyFlag() As Boolean
                If countConstituency > 0 Then
                    constituencyCounting = New String(countConstituency \ 2 - 1) {}
                    constituencyFlag = New Boolean(constituencyCounting.Length - 1) {}
                Else
                    constituencyCounting = New String() {}
                    constituencyFlag = New Boolean() {}
                End If
                For countingIndex As Integer = 0 To countConstituency - 1
                    If countingIndex Mod 2 = 0 Then
                        constituencyCounting(countingIndex \ 2) = CStr(constituencyData(IndexConstituencyLength + countingIndex))
                    Else
                        constituencyFlag(countingIndex \ 2) = CBool(constituencyData(IndexConstituencyLength + countingIndex))
                    End If
                Next
                ' The old pairs are removed and rebuilt below in grid order, so codes no longer in
                ' the grid are dropped.
                constituencyData.RemoveRange(IndexConstituencyLength, countConstituency)

                For countIndex2 As Integer = 0 To countingList.Count - 1
                    Dim countCode As String = CStr(CType(countingList.Item(countIndex2), System.Collections.ArrayList).Item(0))
                    ' A code new to this record defaults to False, while an existing code keeps
                    ' its previous flag.
                    Dim countFlag As Boolean = False
                    For constituencyIndex As Integer = 0 To constituencyCounting.Length - 1
                        If constituencyCounting(constituencyIndex).Equals(countCode) Then
                            countFlag = constituencyFlag(constituencyIndex)
                            Exit For
                        End If
                    Next

                    constituencyData.Add(countCode)
                    constituencyData.Add(countFlag)
                Next
            Next
        End If

        '受付区分更新
        If executeFlag Then
            For accIndex As Integer = 0 To DataAccept.Count - 1
                Dim acceptData As System.Collections.ArrayList = CType(DataAccept.Item(accIndex), System.Collections.ArrayList)

                ' These are laid out the same way as the constituency pairs, using
                ' IndexAcceptLength as the start.
                Dim countAcceptanceCategory As Integer = acceptData.Count - IndexAcceptLength
                Dim acceptanceCategoryCounting() As String
                Dim acceptanceCategoryFlag() As Boolean
                If countAcceptanceCategory > 0 Then
                    acceptanceCategoryCounting = New String(countAcceptanceCategory \ 2 - 1) {}
                    acceptanceCategoryFlag = New Boolean(acceptanceCategoryCounting.Length - 1) {}
                Else
                    acceptanceCategoryCounting = New String() {}
                    acceptanceCategoryFlag = New Boolean() {}
                End If
                For countingIndex As Integer = 0 To countAcceptanceCategory - 1
                    If countingIndex Mod 2 = 0 Then
                        acceptanceCategoryCounting(countingIndex \ 2) = CStr(acceptData(IndexAcceptLength + countingIndex))
                    Else
                        acceptanceCategoryFlag(countingIndex \ 2) = CBool(acceptData(IndexAcceptLength + countingIndex))
                    End If
                Next
                acceptData.RemoveRange(IndexAcceptLength, countAcceptanceCategory)

                For countIndex2 As Integer = 0 To countingList.Count - 1
                    Dim countCode As String = CStr(CType(countingList.Item(countIndex2), System.Collections.ArrayList).Item(0))
                    ' Unlike constituencies, a new code defaults to True for acceptance records.
                    Dim countFlag As Boolean = True
                    For acceptanceIndex As Integer = 0 To acceptanceCategoryCounting.Length - 1
                        If acceptanceCategoryCounting(acceptanceIndex).Equals(countCode) Then
                            countFlag = acceptanceCategoryFlag(acceptanceIndex)
                            Exit For
                        End If
                    Next

                    acceptData.Add(countCode)
                    acceptData.Add(countFlag)
                Next
            Next
        End If

        If executeFlag Then
            ' Nothing is written unless every row passed, so a rejected decision leaves
            ' DataCounting, DataConstituency and DataAccept untouched.
            DataCounting = CopyDataList(countingList)
        End If

        Return executeFlag
    End Function

    Protected Overrides Function Initialize() As Boolean
        'データグリッド初期化
        DgvCounting.Rows.Clear()
        ' Input length is capped at CodeLengthCounting, so padding only ever adds zeros.
        CType(DgvCounting.Columns.Item("ColCode"), DataGridViewTextBoxColumn).MaxInputLength = CodeLengthCounting
        For i As Integer = 0 To DataCounting.Count - 1
            Dim data As System.Collections.ArrayList = CType(DataCounting.Item(i), System.Collections.ArrayList)
            ' The rows were cleared first, so the row added on pass i sits at index i.
            DgvCounting.Rows.Add()
            With DgvCounting.Rows(i)
                .Cells("ColCode").Value = CStr(data.Item(0))
                .Cells("ColName").Value = CStr(data.Item(1))
                .Cells("ColPdfPath").Value = CStr(data.Item(3))
                ' The short name is taken through GetShortNameCounting rather than read straight
                ' from slot 2.
                .Cells("ColShortName").Value = GetShortNameCounting(data)
                CType(.Cells("ColColor"), ControlEditDataGridColorButtonCell).Color = CType(data.Item(4), System.Drawing.Color)
            End With
        Next
        Return True
    End Function

    Private Sub DgvCounting_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvCounting.CellDoubleClick
        ' A RowIndex of -1 means the header was double-clicked, so only data cells in the PDF path
        ' column open the browser.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = ColPdfPath.Index Then
            Dim currentCell As DataGridViewTextBoxCell = CType(DgvCounting.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewTextBoxCell)
            ' The current path seeds the browser's starting folder.
            If currentCell.Value IsNot Nothing Then
                FBPdfPath.SelectedPath = currentCell.Value.ToString()
            End If
            If ShowPdfPathSelect() Then
                ' The assignment is wrapped in an edit and the cell is marked dirty, so the grid
                ' treats the chosen folder as a user edit.
                DgvCounting.BeginEdit(True)
                currentCell.Value = FBPdfPath.SelectedPath
                DgvCounting.EndEdit()
                DgvCounting.NotifyCurrentCellDirty(True)
            End If
        End If
    End Sub

    Private Function ShowPdfPathSelect() As Boolean
        ' The result starts at Retry, so the browser opens at least once. Cancelling the browser
        ' returns False at once and leaves the cell unchanged.
        Dim dialogResult As DialogResult = DialogResult.Retry
        Do While dialogResult = DialogResult.Retry
            If FBPdfPath.ShowDialog() = DialogResult.Cancel Then Return False
            dialogResult = ValidatePathLength()
        Loop
        Return dialogResult = DialogResult.OK
    End Function

    Private Function ValidatePathLength() As DialogResult
        ' A path of 200 characters or fewer is accepted. For a longer one, answering no returns
        ' Cancel and the path is discarded, while answering yes returns Retry and the browser
        ' reopens.
        If FBPdfPath.SelectedPath.Length <= 200 Then Return DialogResult.OK
        If Not ShowQuestionBox(Me, "PDFファイル出力先には200文字を超えるパスを設定できません。↓PDFファイル出力先を選択しなおしますか？", False) Then
            Return DialogResult.Cancel
        End If
        Return DialogResult.Retry
    End Function
End Class
