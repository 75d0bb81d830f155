' Backs the label-item master screen. InitializeSetting sets the column rules and fills the CodeI
' dropdown from the non-negative LabelItem enum values. SetTableDefault seeds 28 default rows, and
' CheckInputData validates the grid before saving. Option Compare Text makes this file's string
' comparisons ignore case.
Option Compare Text

Imports System.Data
Imports System.Linq
Imports System.Data.Common

Partial Public Class マスタ登録_多目的_G_LBM00ラベル項目
    Inherits マスタ登録_多目的_Basis汎用マスタ

    Private mSourceIDs() As CodeItemString ' CodeI列のComboBoxのDataSourceにセットするための配列

    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = {"CodeI", "DataI"}
        ITEMLOCK_USE = True
        CAN_EMPTY_COLUMN = {"CodeS"}

        initializeDataGridView()
    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        For i As Integer = 0 To 27
            Dim row As DataRow = datTable.NewRow
            SetAddRowDefault(row)
            Dim data As String = String.Empty
            Dim chk As Boolean = False
            ' Indexes 0–11 keep their own sort number and 12–26 move up by one (12→13, 26→27),
            ' which leaves 12 free; case 27 then takes 12, so the "1 or 2" gender item sorts right
            ' after the other gender items.
            Dim sort As Integer = IIf(i < 12, i, i + 1)
            Select Case i
                Case 0 : data = "バーコード"
                Case 1 : data = "漢字氏名"
                Case 2 : data = "カナ氏名"
                Case 3 : data = "カナ氏名"
                Case 4 : data = "生年月日"
                Case 5 : data = "名簿番号"
                Case 6 : data = "選挙名"
                Case 7 : data = "投票事由"
                Case 8 : data = "投票区名称"
                ' Only the four gender variants (9, 10, 11 and 27) are pre-checked in DataI.
                Case 9 : data = "性別" : chk = True
                Case 10 : data = "性別（M or W）" : chk = True
                Case 11 : data = "性別（M or F）" : chk = True
                Case 12 : data = "市区町村選挙管理委員会"
                Case 13 : data = "施設番号－管理番号"
                Case 14 : data = "選挙短縮名"
                Case 15 : data = "施設名"
                Case 16 : data = "発行時間"
                Case 17 : data = "発行場所"
                Case 18 : data = "市区町村名"
                Case 19 : data = "委員長名"
                Case 20 : data = "選挙区"
                Case 21 : data = "空白"
                Case 22 : data = "発行日付"
                Case 23 : data = "投票方法"
                Case 24 : data = "人数カウンタ"
                Case 25 : data = "請求方法"
                Case 26 : data = "投票所名称"
                Case 27 : data = "性別（1 or 2）" : chk = True : sort = 12
            End Select
            row("CodeI") = i
            row("DataS") = data
            ' DataI gets the check column's TrueValue or FalseValue parsed as an integer; if that
            ' value is Nothing, DataI keeps whatever SetAddRowDefault put there.
            Dim dcov As DataGridViewCheckBoxColumn = DgvEdit.Columns("DataI")
            If chk Then
                If Not dcov.TrueValue Is Nothing Then
                    row("DataI") = AppGlobal.Format.ParseInteger(CStr(dcov.TrueValue))
                End If
            Else
                If Not dcov.FalseValue Is Nothing Then
                    row("DataI") = AppGlobal.Format.ParseInteger(CStr(dcov.FalseValue))
                End If
            End If
            ' CodeS stores the sort order as text, so index 27 is stored as "12".
            row("CodeS") = sort.ToString
            datTable.Rows.Add(row)
        Next
    End Sub

    Private Sub initializeDataGridView()
        mSourceIDs = Nothing

        ' Negative enum members are left out of the dropdown; Count runs the query once to size
        ' the array and the loop runs it again.
        Dim labelnames = From i As Integer In [Enum].GetValues(GetType(LabelItem)) _
                              Where i >= 0

        ReDim mSourceIDs(labelnames.Count - 1)
        Dim cnt = 0
        For Each i As Integer In labelnames
            ' Each entry uses the member name as its text and the numeric value as a string code,
            ' so value 3 gets code "3".
            mSourceIDs(cnt) = New CodeItemString([Enum].GetName(GetType(LabelItem), i), i.ToString)
            mSourceIDs(cnt).TextWithCode = True
            mSourceIDs(cnt).Separate = ":"
            cnt += 1
        Next i

        Dim comboCol1 = DirectCast(Me.DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
        comboCol1.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

        ' ComboBoxの連動表示（ItemSource)を設定するのに必要
        comboCol1.DataSource = mSourceIDs
        comboCol1.DisplayMember = "ItemText"
        comboCol1.ValueMember = "Code"
        ' This must match the code texts written to CodeI, or the cells will not find their
        ' combo entries.
        comboCol1.ValueType = GetType(String)

    End Sub

    Protected Overrides Function CheckInputData() As Boolean
        ' CodeI must always be unique. CodeS is checked for duplicates only when at least one row
        ' has a value, so a fully blank CodeS column passes.
        If Not IsInputColumnsNoDuplicate("CodeI") Then
            Return False
        End If

        Dim query = From r In Me.DgvEdit.Rows.OfType(Of DataGridViewRow)() _
                    Select v = r.Cells("CodeS").Value.ToString

        If query.Any(Function(v) Not String.IsNullOrEmpty(v)) Then
            If Not IsInputColumnsNoDuplicate("CodeS") Then
                Return False
            End If
        End If

        Return True
    End Function

End Class
