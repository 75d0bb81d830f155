''' <summary>
''' マスタ登録 G_CHR11異動事由農業用クラス       異動事由用クラス
''' </summary>
''' <remarks>共通処理は親クラスに記載</remarks>
Public Class マスタ登録_多目的_G_CHR11異動事由農業
    Inherits マスタ登録_多目的_Basis汎用マスタ

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     入力チェックを行う。
    ''' </summary>
    ''' <returns>チェック対象データ(チェックOKの場合、True)</returns>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Function CheckInputData() As Boolean
        ' Checks run in a chain: each later check runs only while every earlier one has passed, so
        ' the first failure skips the rest and the result stays False.
        Dim blnResult As Boolean = MyBase.CheckInputData

        If blnResult = True Then
            ' The duplicate check on "CodeI" runs only after the base class checks succeed.
            blnResult = IsInputColumnsNoDuplicate("CodeI")
        End If

        If blnResult = True Then
            ' "DataI" is checked for duplicates only when the "CodeI" check has also passed.
            blnResult = IsInputColumnsNoDuplicate("DataI")
        End If
        ' True only when the base check and both duplicate checks all passed.
        Return blnResult

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     入力チェックを行う。
    ''' </summary>
    ''' <returns>チェック対象データ(チェックOKの場合、True)</returns>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnResult As Boolean = True             '' 入力チェック結果

        ' The column's name picks the per-cell check, and a column has only one name, so at most
        ' one of the two branches below applies.
        If Me.DgvEdit.Columns(intCol).Name.Equals("CodeS") Then
            '' 入力チェック項目のカラム名称が"CodeS"の場合
            blnResult = IsInputValueXCode(intRow, intCol, strValue)

        End If

        If Me.DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            '' 入力チェック項目のカラム名称が"DataI"の場合、表示優先順位は必須の入力項目
            blnResult = IsInputValueExist(intRow, intCol, strValue)

        End If

        ' Any column other than "CodeS" or "DataI" keeps the initial True and is accepted without
        ' checks.
        Return blnResult

    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     初期起動時の設定を行う
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"CodeI"}
        ITEMLOCK_USE = True
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     初期起動時のデータテーブルを作成する
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
    End Sub


End Class
