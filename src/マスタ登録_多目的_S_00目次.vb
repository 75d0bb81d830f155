''' <summary>
''' Maintains a master table keyed by c_key, using three parallel arrays taken from the menu form's
''' entries at index 0: the allowed keys, their names and their default checkbox states.
''' InitializeSetting loads only rows for those keys, locks the key column and turns off the add
''' row. SetTableDefault adds a row for every key, while AdjustTable adds rows only for keys missing
''' from the loaded table. Both use addDefaultNewRow, which reads all three arrays at the same
''' index, so the arrays must be the same length. CheckInputData accepts a key only if it passes
''' IsInputValueAlphabetNumber and matches a master key exactly. If frmMenu is Nothing, the arrays
''' stay Nothing.
''' </summary>
Public Class マスタ登録_多目的_S_00目次

#Region "メンバー変数定義"
    Private mMasterIDs As String()
    Private mMasterNames As String()
    Private mDefaultEditable As Boolean()
#End Region

#Region "コンストラクター"
    Public Sub New(ByRef frmMenu As マスタ登録_多目的)

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        mMasterIDs = Nothing
        mMasterNames = Nothing
        mDefaultEditable = Nothing

        If frmMenu IsNot Nothing Then
            mMasterIDs = frmMenu.GetMenuIDs(0)
            mMasterNames = frmMenu.GetMenuNames(0)
            mDefaultEditable = frmMenu.GetMenuDefaultEnabled(0)
        End If
    End Sub
#End Region

#Region "テーブル調整処理"
    ''' <summary>テーブル調整処理</summary>
    Protected Overrides Sub AdjustTable(ByRef datTable As DataTable)

        'Masterに登録されている項目ＩＤと
        'Tableの項目ＩＤが合致しない場合、項目を追加する。
        Dim i As Integer
        For i = 0 To mMasterIDs.Length - 1
            ' For example, if mMasterIDs is {"A1","B2"} and the table holds only A1, the select
            ' for B2 returns no rows, so a default B2 row is added.
            If datTable.Select("[c_key]='" & mMasterIDs(i) & "'").Length < 1 Then
                addDefaultNewRow(datTable, i)
            End If
        Next i

    End Sub
#End Region

#Region "入力チェック"
    ''' <summary>行・列・値を渡して個別に入力チェック
    ''' Falseを返したら入力エラー、編集セルに潜り込む</summary>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        CheckInputData = True

        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            If Not IsInputValueAlphabetNumber(intRow, intCol, strValue, 2) Then
                CheckInputData = False
            End If

            'MASTERに存在するデータかチェック
            If CheckInputData Then
                ' Reset to False so that only an exact, case-sensitive match in mMasterIDs passes;
                ' the message below appears only for this failure.
                CheckInputData = False
                Dim i As Integer
                For i = 0 To mMasterIDs.Length - 1
                    If strValue.Equals(mMasterIDs(i)) Then
                        CheckInputData = True
                        Exit For
                    End If
                Next i
                If Not CheckInputData Then
                    ShowInformationBox(Me, DgvEdit.Columns(intCol).HeaderText & "に設定できない値が入力されています。")
                End If
            End If
        End If

    End Function
#End Region

#Region "終了処理"
    Protected Overrides Sub DisposeValue()
        mMasterIDs = Nothing
        mMasterNames = Nothing
        mDefaultEditable = Nothing
    End Sub
#End Region

#Region "処理開始前の初期値設定処理"

    ''' <summary>各種初期値設定処理</summary>
    Protected Overrides Sub InitializeSetting()
        'テーブルのレコード取得用の条件文を設定
        SQL_WHERE = "[c_key]IN('" & String.Join("','", mMasterIDs) & "')"

        'キー項目以外は編集可＝nothing
        LOCK_COLUMN = New String() {"c_key"}

        '選択行のカラム単位編集可否（項目ガジェット単位の編集可否）
        ITEMLOCK_USE = True

        '追加行の使用／非使用設定
        ADD_ROW_USE = False
    End Sub
#End Region

#Region "初期データセット"
    ''' <summary>初期データセット処理。
    ''' テーブル内容の初期設定。あらかじめ配列にすべてのテーブル内容をセットしておき、
    ''' 起動時にテーブルにレコードが存在しない場合にすべて登録する。
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        Dim i As Integer
        For i = 0 To mMasterIDs.Length - 1
            addDefaultNewRow(datTable, i)
        Next i
    End Sub
#End Region

#Region "デフォルトの+行"
    Private Sub addDefaultNewRow(ByRef datTable As DataTable, ByRef intIndex As Integer)
        Dim datRow As DataRow = datTable.NewRow
        Dim dgvCheckBox As DataGridViewCheckBoxColumn
        ' Base defaults go in first, and the key, name and c_swk values then overwrite them.
        Call SetAddRowDefault(datRow)
        datRow("c_key") = mMasterIDs(intIndex)
        datRow("c_data") = mMasterNames(intIndex)

        ' c_swk takes the grid column's own TrueValue or FalseValue so the stored value matches
        ' the checkbox; if that value is Nothing, the field keeps the value from SetAddRowDefault.
        dgvCheckBox = DgvEdit.Columns("c_swk")
        If mDefaultEditable(intIndex) Then
            If dgvCheckBox.TrueValue IsNot Nothing Then
                datRow("c_swk") = dgvCheckBox.TrueValue
            End If
        Else
            If dgvCheckBox.FalseValue IsNot Nothing Then
                datRow("c_swk") = dgvCheckBox.FalseValue
            End If
        End If
        datTable.Rows.Add(datRow)
    End Sub
#End Region

End Class
