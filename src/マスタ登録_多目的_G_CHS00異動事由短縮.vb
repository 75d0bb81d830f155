' Seeds and edits a master table of short texts keyed by a change-code group ID (CodeS) and a
' numeric reason code (CodeI). InitializeSetting locks both key columns and fills the CodeS
' drop-down from every ChangeCodeID value, so the grid shows enum names while storing the IDs from
' ChangeCode.GetCodeID. SetTableDefault walks the three private enums and adds one default row for
' each reason given a short text. CheckInputData is the per-cell check, and it tests only the
' CodeS column.
Option Compare Text

Public Class マスタ登録_多目的_G_CHS00異動事由短縮

    ' The codes of the global ChangeCodeKind00/01/91 under the names this screen was written with.
    Private Enum ChangeCodeKind00
        国外転入 = 11
        県外転入 = 12
        県内転入 = 13
        転入届出 = 14
        死亡 = 41
        一括失除 = 42
        強制失除 = 43
        職権消除 = 51
        職権記載 = 52
    End Enum
    Private Enum ChangeCodeKind01
        通用ふりがな補正 = 21
        通用漢字補正 = 31
        通用二重読み補正 = 32
        通用必要な外字の設定 = 33
        通称名１ふりがな補正 = 34
    End Enum
    ''' <summary>
    ''' Codes 31 and 34 also occur in ChangeCodeKind01, but the rows stay distinct because each
    ''' group writes a different CodeS.
    ''' </summary>
    Private Enum ChangeCodeKind91
        震災関連低所得者の総合施策による給付金 = 21
        誤載 = 31
        他市誤電入 = 32
        補正 = 34
    End Enum

    ''' <summary>
    ''' Built by initializeDataGridView and bound as the CodeS combo data source, held in a field so
    ''' the binding keeps its list after that method returns.
    ''' </summary>
    Private mSourceIDs As CodeItemString()

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, _
                                                ByRef intCol As Integer, _
                                                ByRef strValue As String) As Boolean

        Dim bolReturn As Boolean = True

        ' Every column other than CodeS passes unchecked.
        If DgvEdit.Columns.Item(intCol).Name.Equals("CodeS") Then
            bolReturn = IsInputValueAlphabetNumber(intRow, intCol, strValue, 5)
        End If

        Return bolReturn

    End Function

    Protected Overrides Sub InitializeSetting()

        Me.LOCK_COLUMN = New String() {"CodeI", "CodeS"}
        ITEMLOCK_USE = True
        ' Must run after DgvEdit has its CodeS column, since that column is cast to
        ' DataGridViewComboBoxColumn.
        initializeDataGridView()

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)

        '----------------------------------------
        'データの追加
        '----------------------------------------
        Dim masterType() As Type = {GetType(ChangeCodeKind00), GetType(ChangeCodeKind01), GetType(ChangeCodeKind91)}
        For Each target As Type In masterType
            ' Enum.GetValues returns values in ascending order, so rows are added group by group
            ' with the lowest code first, e.g. 11, 12, 13, 14, 41, 42, 43, 51, 52 for the first
            ' group.
            For Each ckind As Integer In [Enum].GetValues(target)
                Dim codeID As String = String.Empty
                Dim DateS As String = String.Empty
                If target Is GetType(ChangeCodeKind00) Then
                    codeID = ChangeCode.GetCodeID(ChangeCodeID.資格)
                    Select Case CType(ckind, ChangeCodeKind00)
                        Case ChangeCodeKind00.国外転入 : DateS = "国外"
                        Case ChangeCodeKind00.県外転入 : DateS = "県外"
                        Case ChangeCodeKind00.県内転入 : DateS = "県内"
                        Case ChangeCodeKind00.転入届出 : DateS = "転取"
                        ' Three reasons share one short text, giving three rows with the same
                        ' DataS and CodeI values 41, 42 and 43.
                        Case ChangeCodeKind00.死亡 _
                             , ChangeCodeKind00.一括失除 _
                             , ChangeCodeKind00.強制失除
                            DateS = "死亡"
                        Case ChangeCodeKind00.職権消除 : DateS = "職消"
                        Case ChangeCodeKind00.職権記載 : DateS = "職回"
                        Case Else
                            DateS = String.Empty
                    End Select
                ElseIf target Is GetType(ChangeCodeKind01) Then
                    codeID = ChangeCode.GetCodeID(ChangeCodeID.氏名)
                    Select Case CType(ckind, ChangeCodeKind01)
                        Case ChangeCodeKind01.通用ふりがな補正 : DateS = "11条"
                        Case ChangeCodeKind01.通用漢字補正 : DateS = "誤載"
                        Case ChangeCodeKind01.通用二重読み補正 : DateS = "二重"
                        Case ChangeCodeKind01.通用必要な外字の設定 : DateS = "４抹"
                        Case ChangeCodeKind01.通称名１ふりがな補正
                            DateS = "補正"
                        Case Else
                            DateS = String.Empty
                    End Select
                ElseIf target Is GetType(ChangeCodeKind91) Then
                    codeID = ChangeCode.GetCodeID(ChangeCodeID.直近)
                    ' There is no Case Else here, but DateS starts empty, so an unmatched value
                    ' would add no row.
                    Select Case CType(ckind, ChangeCodeKind91)
                        Case ChangeCodeKind91.震災関連低所得者の総合施策による給付金 : DateS = "４条"
                        Case ChangeCodeKind91.誤載 : DateS = "誤載"
                        Case ChangeCodeKind91.他市誤電入 : DateS = "他市"
                        Case ChangeCodeKind91.補正
                            DateS = "補正"
                    End Select
                End If
                ' Only reasons given a short text become rows.
                If Not String.IsNullOrEmpty(DateS) Then
                    Dim rowNew As System.Data.DataRow = datTable.NewRow
                    ' Runs before the assignments below, so the key and text written here are the
                    ' final values of those three columns.
                    SetAddRowDefault(rowNew)
                    rowNew("CodeS") = codeID
                    ' Stores the numeric value, e.g. 41 for 死亡, not the member name.
                    rowNew("CodeI") = ckind
                    rowNew("DataS") = DateS
                    datTable.Rows.Add(rowNew)
                End If
            Next ckind
        Next target
    End Sub

    Private Sub initializeDataGridView()

        mSourceIDs = Nothing
        Dim codeTypes As Type = GetType(ChangeCodeID)
        Dim ckindValues As Array = [Enum].GetValues(codeTypes)
        ' Sizing to count minus one gives one slot per ChangeCodeID value, and intCount fills them
        ' in GetValues order.
        ReDim mSourceIDs(ckindValues.Length - 1)
        Dim intCount As Integer = 0
        For Each ckind As Byte In ckindValues
            ' Each ChangeCodeID value is converted to Byte; its name becomes the displayed
            ' ItemText and the GetCodeID result the stored Code.
            mSourceIDs(intCount) = New CodeItemString([Enum].GetName(codeTypes, ckind), ChangeCode.GetCodeID(ckind))
            intCount += 1
        Next ckind
        Dim tmpCB As DataGridViewComboBoxColumn
        tmpCB = CType(DgvEdit.Columns("CodeS"), DataGridViewComboBoxColumn)
        tmpCB.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        tmpCB.DataSource = mSourceIDs
        tmpCB.DisplayMember = "ItemText"
        tmpCB.ValueMember = "Code"
        ' A String value type matches the code strings in mSourceIDs and the codeID string written
        ' to CodeS when default rows are seeded.
        tmpCB.ValueType = GetType(String)

    End Sub

End Class
