''' <summary>
''' Validates and sets up a grid-based master registration screen by overriding base-class hooks.
''' The whole-grid check runs the base check first, then rejects duplicate CodeI values, then
''' duplicate DataI values, and stops at the first failure. The per-cell check picks its test by the
''' edited column's name. Initialization locks the CodeI column at item level, and no default values
''' are added to new tables.
''' </summary>
Public Class マスタ登録_多目的_G_CHR31異動事由財産

    '----------------------------------------------------------------------------------------------------
    ' 入力チェック：入力されたデータのチェックを行う
    '
    '(戻 値)Boolean                True：OK  False：NG
    '----------------------------------------------------------------------------------------------------
    Protected Overrides Function CheckInputData() As Boolean
        ' 親規定処理実行
        CheckInputData = MyBase.CheckInputData()

        ' 事由コードの重複がないかチェックを行う
        If CheckInputData = True Then
            ' Runs only if the base check passed, so the first failing check decides the result.
            CheckInputData = Me.IsInputColumnsNoDuplicate("CodeI")
        End If

        ' 表示優先順位の重複がないかチェックを行う
        If CheckInputData = True Then
            ' DataI is checked for duplicates across rows here, while the per-cell check only
            ' tests each value on its own.
            CheckInputData = Me.IsInputColumnsNoDuplicate("DataI")
        End If
    End Function

    '----------------------------------------------------------------------------------------------------
    ' 入力チェック：一行ごとのチェック要素を指定
    '
    ' 引　数：intRow(行番号)，
    '         intCol(列番号)，
    '         strValue(入力値)
    '(戻 値)Boolean                True：OK  False：NG
    '----------------------------------------------------------------------------------------------------
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        ' Starts as True, so cells in columns other than CodeS and DataI pass without any test.
        Dim result As Boolean = True

        '単一項目のチェック
        'ホストコード
        If DgvEdit.Columns(intCol).Name.Equals("CodeS") Then
            ' Column names are matched exactly with Equals, which is case-sensitive.
            result = Me.IsInputValueXCode(intRow, intCol, strValue)
        End If

        '表示優先順位
        If DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            ' This is the per-cell test for DataI; duplicates are caught later in the whole-grid
            ' check.
            result = Me.IsInputValueExist(intRow, intCol, strValue)
        End If

        Return result

    End Function

    '----------------------------------------------------------------------------------------------------
    ' 初期化設定：各帳票に合わせて初期化設定を行う．
    '----------------------------------------------------------------------------------------------------
    Protected Overrides Sub InitializeSetting()
        ' ロック項目を設定する
        LOCK_COLUMN = New String() {"CodeI"}

        ' 項目単位のロックを設定する
        ITEMLOCK_USE = True

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' 初期値設定：データテーブルに各帳票用の初期値を設定する．
    '
    ' 引　数：datTable(データテーブル)
    '----------------------------------------------------------------------------------------------------
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        ' 初期値設定なし
    End Sub

End Class
