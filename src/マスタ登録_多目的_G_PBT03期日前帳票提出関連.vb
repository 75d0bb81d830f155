' Maintains one settings row for each print button in the enum, which currently has four buttons.
' Each row stores the button code, a check-box value, a display order and the button's name. The
' AdjustTable and SetTableDefault overrides create default rows through addDefaultNewRow.
' InitializeSetting locks the code column, disables row adding and binds the code combo box to the
' enum. CheckInputData rejects duplicate codes or orders and limits the order to 1 through the
' button count.
Option Compare Text
Option Explicit On
Option Strict On


Imports Mirenia.Common
Imports Mirenia.Common.Windows.Utility

Public Class マスタ登録_多目的_G_PBT03期日前帳票提出関連

#Region "定数定義"
#End Region

#Region "列挙体定義"

    ''' <summary>印刷ボタン配列定義列挙</summary>
    ''' <remarks></remarks>
    Private Enum PrintButtonList As Byte
        選挙人名簿抄本 = 1
        不在者調書
        期日前投票録
        消込用差分帳票
    End Enum

#End Region

#Region "関数領域"

#Region "デフォルトレコード追加"
    ''' <summary>リスト件数に合わせてレコードを追加</summary>
    ''' <param name="datTable">追加対象のDataTable</param>
    ''' <remarks></remarks>
    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)

        ' Adds rows only for codes missing from the table, so loaded rows keep their values; if
        ' codes 1 and 3 exist, rows for 2 and 4 are appended.
        For Each myCode As Byte In System.Enum.GetValues(GetType(PrintButtonList))
            If (datTable.Select("[CodeI]=" & myCode.ToString).Length < 1) Then
                addDefaultNewRow(datTable, myCode)
            End If
        Next

    End Sub

    ''' <summary>テーブルデフォルト値セット</summary>
    ''' <param name="datTable">デフォルト値を追加するテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        ' Adds every code unconditionally, so any rows already present would produce duplicates,
        ' which the duplicate checks then reject.
        For Each myCode As Byte In System.Enum.GetValues(GetType(PrintButtonList))
            addDefaultNewRow(datTable, myCode)
        Next

    End Sub

    ''' <summary>コード値でデフォルト値を一行追加する</summary>
    ''' <param name="datTable">データテーブル</param>
    ''' <param name="intCode">追加するコード値</param>
    ''' <remarks></remarks>
    Private Sub addDefaultNewRow(ByRef datTable As DataTable, ByRef intCode As Byte)

        Dim myRow As DataRow = datTable.NewRow
        ' Base defaults are applied first so the assignments below override them.
        SetAddRowDefault(myRow)
        myRow("CodeI") = intCode
        ' New rows start with the check-box column's true value, and DataI starts equal to the
        ' code, so the default order follows enum order.
        myRow("CodeS") = CStr(CType(Me.DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        myRow("DataI") = intCode
        myRow("DataS") = System.Enum.GetName(GetType(PrintButtonList), intCode)
        datTable.Rows.Add(myRow)

    End Sub

#End Region

#Region "チェック"
    ''' <summary>入力チェック</summary>
    ''' <returns>True:エラー無し</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean

        ' Each check runs only if the previous one passed, so later checks are skipped after the
        ' first failure.
        Dim bolErrorFlag As Boolean = MyBase.CheckInputData()
        If (bolErrorFlag) Then
            '重複チェック
            bolErrorFlag = Me.IsInputColumnsNoDuplicate("CodeI")
        End If
        If (bolErrorFlag) Then
            '重複チェック
            bolErrorFlag = Me.IsInputColumnsNoDuplicate("DataI")
        End If

        Return bolErrorFlag

    End Function

    ''' <summary>入力チェック</summary>
    ''' <param name="intRow">編集行</param>
    ''' <param name="intCol">編集列</param>
    ''' <param name="strValue">チェックする値</param>
    ''' <returns>True:エラー無し</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim bolErrorFlag As Boolean = True

        If (DgvEdit.Columns.Item(intCol).Name.Equals("DataI")) Then
            ' The upper bound is the enum member count, so with four buttons DataI must be 1 to 4;
            ' together with the duplicate check, the orders form a permutation.
            bolErrorFlag = IsInputValueIntegerScope(intRow, intCol, strValue, 1, System.Enum.GetValues(GetType(PrintButtonList)).Length)
        End If

        Return bolErrorFlag

    End Function

#End Region

    ''' <summary>初期設定</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()

        ' カラム制御
        Me.LOCK_COLUMN = New String() {"CodeI"}

        Me.ITEMLOCK_USE = True
        ' The row set is fixed by the enum, so users cannot add rows.
        Me.ADD_ROW_USE = False

        ' コントロール初期化
        Me.initializeDataGridView()

    End Sub

    ''' <summary>コントロール初期化をデフォルトコンボボックス設定</summary>
    ''' <remarks></remarks>
    Private Sub initializeDataGridView()

        Dim i As Integer = 0

        mSourceButtons = Nothing
        Dim mytype As System.Type = GetType(PrintButtonList) '列挙体の型を取得
        Dim PrintButtonVals As System.Array = System.Enum.GetValues(mytype)
        ' The array is sized to the member count, and i fills it in enum value order.
        ReDim mSourceButtons(PrintButtonVals.Length - 1)

        For Each myButton As Byte In PrintButtonVals
            ' The display text is the member name and the value is its number as a string, for
            ' example "1", matching the column's String ValueType.
            mSourceButtons(i) = New CodeItemString(System.Enum.GetName(mytype, myButton), myButton.ToString)
            i += 1
        Next

        With CType(Me.DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            .DataSource = mSourceButtons
            .DisplayMember = "ItemText"
            .ValueMember = "Code"
            .ValueType = GetType(String)
        End With

    End Sub

#End Region

#Region "変数定義"

    ''' <summary>
    ''' Holds the code column's combo data source and is rebuilt by each call to
    ''' initializeDataGridView.
    ''' </summary>
    Private mSourceButtons() As CodeItemString

#End Region

End Class
