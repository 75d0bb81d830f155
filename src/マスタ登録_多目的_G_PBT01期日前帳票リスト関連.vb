' Keeps a master table of print buttons for the early-voting report list, one row per
' PrintButtonList value, shown in a grid whose CodeI column is a locked combo box.
' InitializeSetting builds the combo items from the enum. SetTableDefault seeds a new table, and
' AdjustTable adds any button an existing table lacks; both go through addDefaultNewRow, so a
' seeded row's order value DataI equals its button code. On save, duplicate checks on CodeI and
' DataI and a per-cell range check on DataI keep the ordering consistent.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.Data
Imports Galneto.Utilities.DataGridView

''' <summary>
''' 期日前帳票リスト関連のマスタ登録画面
''' </summary>
Public Class マスタ登録_多目的_G_PBT01期日前帳票リスト関連

#Region "初期設定"
    ''' <summary>
    ''' Held as a field because it is the combo column's DataSource, with one item per enum member.
    ''' </summary>
    Private mSourceButtons() As CodeItemString  '選択ボタンリスト格納

    ''' <summary>
    ''' 設定
    ''' </summary>
    Protected Overrides Sub InitializeSetting()
        Me.LOCK_COLUMN = {"CodeI"}  'ロックするカラム名を設定

        'フラグ設定
        ITEMLOCK_USE = True     'ロック時アイテム色変更の有無（カラム単位）
        ' Rows come only from enum seeding, so users cannot add extra button types.
        ADD_ROW_USE = False     '行追加の可否

        '-----------
        initializeDataGridView()
    End Sub
#End Region

    ''' <summary>
    ''' 項目の初期化
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        Dim bytCode As Byte

        For Each bytCode In System.Enum.GetValues(GetType(PrintButtonList))

            addDefaultNewRow(datTable, bytCode)

        Next

    End Sub
    ''' <summary>
    ''' デフォルトデータ追加
    ''' </summary>
    Private Sub addDefaultNewRow(ByRef datTable As System.Data.DataTable, ByRef intCode As Byte)
        Dim datRow As DataRow
        datRow = datTable.NewRow()    '行追加

        SetAddRowDefault(datRow)

        ' Code 3 gives CodeI 3, DataI 3 and DataS 返戻一覧, so the default order follows the enum
        ' order.
        datRow.Item("CodeI") = intCode
        ' Stores the check box column's TrueValue as text, so a seeded button starts checked.
        datRow.Item("CodeS") = CStr(DirectCast(DgvEdit.Columns("CodeS"), DataGridViewCheckBoxColumn).TrueValue)
        datRow.Item("DataI") = intCode
        datRow.Item("DataS") = System.Enum.GetName(GetType(PrintButtonList), intCode)

        datTable.Rows.Add(datRow)   'データ取得
    End Sub

    ''' <summary>
    ''' 内容が欠けている項目がないかチェックする
    ''' </summary>
    Protected Overrides Sub AdjustTable(ByRef datTable As System.Data.DataTable)
        Dim bytCode As Byte

        For Each bytCode In System.Enum.GetValues(GetType(PrintButtonList))
            ' Looks up rows by code; a button with no row is re-added with defaults, and existing
            ' rows are left as they are.
            If datTable.Select("[CodeI]=" & bytCode.ToString).Length < 1 Then

                addDefaultNewRow(datTable, bytCode)
            End If
        Next

    End Sub

    Private Sub initializeDataGridView()
        Dim typEnum As Type
        Dim allButtonItems As Array
        Dim intNum As Integer
        Dim bytValue As Byte
        Dim dgvCombo As DataGridViewComboBoxColumn

        'Combo箱にアイテムを追加
        mSourceButtons = Nothing

        typEnum = GetType(PrintButtonList)  '列挙体の型を取得()

        allButtonItems = System.Enum.GetValues(typEnum)
        ' Sized to the enum member count, 8, so items fill slots 0 to 7 in enum order.
        ReDim mSourceButtons(allButtonItems.Length - 1)

        'アイテムリストを連番にして作成
        intNum = 0
        For Each bytValue In allButtonItems

            ' The value is the byte as text, such as "1", which matches the String ValueType set
            ' below.
            mSourceButtons(intNum) = New CodeItemString(System.Enum.GetName(typEnum, bytValue), bytValue.ToString)
            intNum += 1
        Next

        'combo箱設定
        dgvCombo = DirectCast(DgvEdit.Columns("CodeI"), DataGridViewComboBoxColumn)
        dgvCombo.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        dgvCombo.DataSource = mSourceButtons
        dgvCombo.DisplayMember = "ItemText"
        dgvCombo.ValueMember = "Code"
        dgvCombo.ValueType = GetType(String)

    End Sub

    ''' <summary>
    ''' 選択ボタンリスト
    ''' </summary>
    Private Enum PrintButtonList As Byte
        投票状況一覧 = 1
        異動者一覧 = 2
        返戻一覧 = 3
        未着一覧 = 4
        返票者一覧 = 5
        無効票一覧 = 6
        事務処理簿 = 7
        二重登録通知書 = 8
    End Enum

    Protected Overrides Function CheckInputData() As Boolean
        Dim blnRet As Boolean

        blnRet = MyBase.CheckInputData()

        If blnRet = True Then
            'ボタン種別と順序の重複チェック
            'ボタン種別は必ず重複させない
            blnRet = IsInputColumnsNoDuplicate("CodeI")
        End If

        If blnRet = True Then
            ' Order values must also be distinct across rows.
            blnRet = IsInputColumnsNoDuplicate("DataI")
        End If

        Return blnRet
    End Function

    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim blnRet As Boolean
        blnRet = True

        If DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            '数値かのﾁｪｯｸ
            blnRet = IsInputValueIntegerScope(intRow, intCol, strValue, 1, System.Enum.GetValues(GetType(PrintButtonList)).Length)
        End If

        Return blnRet
    End Function


End Class
