''' <summary>
''' Keeps a multipurpose master table with one row per PrintButtonList member, codes 1 to 8.
''' SetTableDefault seeds a row for every code. AdjustTable adds rows only for codes missing from
''' the loaded data. Both use addDefaultNewRow, which writes the code into CodeI and DataI, the
''' checkbox TrueValue into CodeS and the member name into DataS. InitializeSetting locks CodeI,
''' disables adding rows and binds the CodeI combo box to a source list built from the same enum.
''' The input checks keep DataI between 1 and the member count, and keep CodeI and DataI unique.
''' </summary>
Public Class マスタ登録_多目的_G_PBT02期日前帳票統計関連

    ''' <summary>
    ''' The values 1 to 8 are the codes stored in CodeI and the default DataI. The member count of 8
    ''' is the upper limit for DataI.
    ''' </summary>
    Private Enum PrintButtonList As Byte
        窓口別 = 1
        日別投票者数一覧 = 2
        当日有権者一覧 = 3
        投票事由別投票数 = 4
        時間別投票状況 = 5
        ep = 6
        管理者別投票数 = 7
        投票区別総括表 = 8
    End Enum

    ''==================================================================
    ''' <summary>共通アイテムテーブル整備処理</summary>
    ''' <param name="datTable">対象の汎用マスタのデータテーブル</param>
    ''' <remarks></remarks>
    ''==================================================================
    Protected Overrides Sub AdjustTable(ByRef datTable As System.Data.DataTable)
        For Each intCode As Byte In System.Enum.GetValues(GetType(PrintButtonList))
            ' For code 3 the filter is "[CodeI]=3". An empty result means that code has no row.
            ' Existing rows are left as they are.
            If (datTable.Select("[CodeI]=" & intCode.ToString).Length < 1) Then
                addDefaultNewRow(datTable, intCode)
            End If
        Next
    End Sub

#Region "入力チェック"
    ''==================================================================
    ''' <summary>編集エリアデータ最終チェック</summary>
    ''' <returns>True:OK / False:NG</returns>
    ''' <remarks></remarks>
    ''==================================================================
    Protected Overrides Function CheckInputData() As Boolean
        ' The duplicate checks run only while the previous check has passed, so the first failure
        ' ends the check.
        Dim blnRet As Boolean = MyBase.CheckInputData()

        If (blnRet = True) Then
            blnRet = IsInputColumnsNoDuplicate("CodeI")
        End If

        If (blnRet = True) Then
            ' Unique DataI values within 1 to 8 give each row its own display order.
            blnRet = IsInputColumnsNoDuplicate("DataI")
        End If

        Return blnRet
    End Function

    ''==================================================================
    ''' <summary>編集エリアデータ入力チェック</summary>
    ''' <param name="intRow">行位置</param>
    ''' <param name="intCol">列位置</param>
    ''' <param name="strValue">入力値</param>
    ''' <returns>True:OK / False:NG</returns>
    ''' <remarks></remarks>
    ''==================================================================
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        ' Columns other than DataI are not checked here.
        Dim blnRet As Boolean = True 'チェックOK

        '文字列入力チェック
        If (Me.DgvEdit.Columns(intCol).Name.Equals("DataI")) Then
            '表示順序 <--- 1〜
            blnRet = IsInputValueIntegerScope(intRow, intCol, strValue, 1, System.Enum.GetValues(GetType(PrintButtonList)).Length)
        End If

        Return blnRet
    End Function
#End Region

#Region "画面初期設定処理"
    ''==================================================================
    ''' <summary>画面初期設定</summary>
    ''' <remarks></remarks>
    ''==================================================================
    Protected Overrides Sub InitializeSetting()
        '項目表示順序の変更を制限する
        Me.LOCK_COLUMN = {"CodeI"}

        'ロック項目機能の使用
        ITEMLOCK_USE = True

        '行追加機能の使用
        ADD_ROW_USE = False

        'データグリッドビューの初期化
        initializeDataGridView()
    End Sub
#End Region

#Region "汎用マスタテーブル・データグリッドビュー設定処理"
    ''==================================================================
    ''' <summary>マスタテーブルのデフォルトデータ設定処理</summary>
    ''' <param name="datTable">対象の汎用マスタのデータテーブル</param>
    ''' <remarks></remarks>
    ''==================================================================
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        'ボタンコード分の新規行を追加する
        For Each intCode As Byte In System.Enum.GetValues(GetType(PrintButtonList))
            ' Unlike AdjustTable, this adds every code without looking for existing rows.
            addDefaultNewRow(datTable, intCode)
        Next
    End Sub

    ''' <summary>ボタン種別データ内容で行を追加する</summary>
    ''' <param name="datTable">追加するデータテーブル</param>
    ''' <param name="intCode">追加するコード</param>
    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intCode As Byte)
        Dim datRow As System.Data.DataRow = datTable.NewRow
        ' Base defaults are applied first, and the lines below then overwrite the four key
        ' columns.
        SetAddRowDefault(datRow)

        datRow("CodeI") = intCode
        ' Each new row starts checked. CodeS must be a DataGridViewCheckBoxColumn, or DirectCast
        ' throws InvalidCastException.
        datRow("CodeS") = CStr(DirectCast(Me.DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        datRow("DataI") = intCode
        ' For code 4 this stores the member name 投票事由別投票数.
        datRow("DataS") = System.Enum.GetName(GetType(PrintButtonList), intCode)

        datTable.Rows.Add(datRow)
    End Sub

    ''' <summary>
    ''' データグリッドビューの初期化(データテーブルの内容と無関係)
    ''' </summary>
    Private Sub initializeDataGridView()
        'データソース作成
        mSourceButtons = Nothing
        Dim tType As Type = GetType(PrintButtonList)
        Dim arrType As Array = System.Enum.GetValues(tType)
        ' The array is sized to the member count, so the loop below fills indexes 0 to 7.
        ReDim mSourceButtons(arrType.Length - 1)

        Dim intIndex As Integer = 0

        For Each intValue As Byte In arrType
            ' For value 6 the item text is "ep" and the code is "6".
            mSourceButtons(intIndex) = New CodeItemString(System.Enum.GetName(tType, intValue), intValue.ToString)
            intIndex += 1
        Next

        'データグリッドビュー初期化
        With DirectCast(Me.DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton 'ボタン表示を強制する
            .DataSource = mSourceButtons
            .DisplayMember = "ItemText"
            .ValueMember = "Code"
            ' Combo values are compared as strings, so they match the string Code values "1" to
            ' "8".
            .ValueType = GetType(String)
        End With
    End Sub

    ''' <summary>
    ''' The combo source list is rebuilt each time initializeDataGridView runs.
    ''' </summary>
    Private mSourceButtons() As CodeItemString

#End Region

End Class
