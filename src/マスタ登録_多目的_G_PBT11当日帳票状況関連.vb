' Keeps a multipurpose master table holding one row per print-button member of PrintButtonList in
' an editable grid. New and loaded tables both get their rows from addDefaultNewRow.
' InitializeSetting locks the code column, disables added rows and binds that column to a combo
' list built from the same enum. Input checks add uniqueness and range rules on top of the base
' checks.
Option Compare Text

Partial Public Class マスタ登録_多目的_G_PBT11当日帳票状況関連

    ''' <summary>
    ''' Members 1 to 4 drive the default rows, the combo items and the DataI range, so adding a
    ''' member widens all three.
    ''' </summary>
    Private Enum PrintButtonList As Byte
        投票録 = 1
        投票者一覧 = 2
        代理投票者一覧 = 3
        投票者前日一覧 = 4
    End Enum

#Region "基底フォームから"

    ''' <summary>
    ''' テーブル調整
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)
        ' デフォルトから増えている項目は追加
        For Each intCode As Byte In System.Enum.GetValues(GetType(PrintButtonList))
            ' A stored table with codes 1 to 3 gets one new row for code 4, and existing rows are
            ' left unchanged.
            If datTable.Select("[CodeI]=" & intCode.ToString).Length < 1 Then addDefaultNewRow(datTable, intCode)
        Next
    End Sub

    ''' <summary>
    ''' 追加で入力チェック項目（重複項目）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean
        Dim blnResult As Boolean = MyBase.CheckInputData()
        ' Later checks run only while earlier ones pass, so the first failure stops validation.
        If blnResult Then blnResult = IsInputColumnsNoDuplicate("CodeI")
        If blnResult Then blnResult = IsInputColumnsNoDuplicate("DataI")

        Return blnResult
    End Function

    ''' <summary>
    ''' 追加で入力チェック項目（項目ごと）
    ''' </summary>
    ''' <param name="intRow">現在の行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer _
                                                , ByRef intCol As Integer _
                                                , ByRef strValue As String) As Boolean

        Dim blnResult As Boolean = True

        If DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            ' The upper bound is the enum count, currently 4. With unique DataI across four rows,
            ' the values must end up as 1 to 4 in some order.
            blnResult = IsInputValueIntegerScope(intRow, intCol, strValue, 1, System.Enum.GetValues(GetType(PrintButtonList)).Length)
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' 基底クラスでの初期化が終わった後に個別に必要な項目があればここで設定する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()
        ' With CodeI locked and row adding off, users can only edit the rows created from the
        ' enum.
        Me.LOCK_COLUMN = New String() {"CodeI"}
        ITEMLOCK_USE = True
        ADD_ROW_USE = False
        initializeDataGridView()
    End Sub

    ''' <summary>
    ''' テーブルのデフォルト
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        ' 一覧分デフォルト行追加
        For Each intCode As Byte In System.Enum.GetValues(GetType(PrintButtonList))
            addDefaultNewRow(datTable, intCode)
        Next
    End Sub

#End Region

#Region "不足テーブルデフォルト行追加"

    ''' <summary>
    ''' ヘッダーコードで行追加する
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Private Sub addDefaultNewRow(ByRef datTable As DataTable _
                                , ByRef intCode As Byte)
        Dim datRow As DataRow = datTable.NewRow()
        ' Base defaults are applied first so the assignments below override them.
        SetAddRowDefault(datRow)

        datRow("CodeI") = intCode
        ' CodeS takes the checkbox column's TrueValue, so each default row starts checked.
        datRow("CodeS") = CStr(CType(DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        ' DataI starts equal to the code, so fresh defaults already pass the uniqueness and range
        ' checks.
        datRow("DataI") = intCode
        datRow("DataS") = System.Enum.GetName(GetType(PrintButtonList), intCode)

        datTable.Rows.Add(datRow)

    End Sub

#End Region

#Region "DataGridViewの初期化"

    Private mSourceButtons() As CodeItemString
    ''' <summary>
    ''' DataGridViewの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeDataGridView()
        mSourceButtons = Nothing
        Dim i As Integer
        Dim type As Type = GetType(PrintButtonList)
        Dim arr As Array = System.Enum.GetValues(type)
        ReDim mSourceButtons(arr.Length - 1)
        i = 0

        For Each intCode As Byte In arr
            ' Codes are stored as strings to match the column's String ValueType.
            mSourceButtons(i) = New CodeItemString(System.Enum.GetName(type, intCode), intCode.ToString)
            i += 1
        Next

        With CType(DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            .DataSource = mSourceButtons
            .DisplayMember = "ItemText"
            .ValueMember = "Code"
            .ValueType = GetType(String)
        End With
    End Sub

#End Region
End Class
