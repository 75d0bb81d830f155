''' <summary>
''' Configures a master-maintenance screen for change-reason codes by overriding base-class hooks.
''' It locks the CodeI column, validates grid input and seeds default rows. Whole-table validation
''' runs the base check first, then requires that CodeI and DataI values do not repeat across rows.
''' Default rows come from the private enum, each given a fixed display priority in DataI.
''' </summary>
Public Class マスタ登録_多目的_G_CHR01異動事由一般

    ' The codes of the global ChangeCodeKind01 under the names this screen was written with; its
    ' default rows take these names. 在外移転 (61) is left out: Login adds that row itself.
    Private Enum ChangeCodeKind01
        二五条 = 21
        法人合併 = 31
        二六条 = 32
        二七条 = 33
        取消戻 = 34
    End Enum

    ''' <summary>
    ''' データチェック（入力された条件に誤りがある場合にエラーとする)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData() As Boolean

        ' The base check runs first; each later check runs only while the result is still True, so
        ' the first failure decides the result.
        CheckInputData = MyBase.CheckInputData()

        If CheckInputData = True Then
            CheckInputData = IsInputColumnsNoDuplicate("CodeI")
        End If

        If CheckInputData = True Then
            CheckInputData = IsInputColumnsNoDuplicate("DataI")
        End If
    End Function

    ''' <summary>
    ''' データチェック（行データ単体）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        CheckInputData = True

        ' Columns other than CodeS and DataI keep the initial True and pass unchecked here.
        If DgvEdit.Columns(intCol).Name.Equals("CodeS") Then
            CheckInputData = IsInputValueXCode(intRow, intCol, strValue)
        End If

        If DgvEdit.Columns(intCol).Name.Equals("DataI") Then
            CheckInputData = IsInputValueExist(intRow, intCol, strValue)
        End If

    End Function

    ''' <summary>
    ''' 画面初期化時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()

        '商品コードなどロックするカラム
        Me.LOCK_COLUMN = {"CodeI"}
        Me.ITEMLOCK_USE = True

    End Sub

    ''' <summary>
    ''' 初期データセットの場合の項目設定
    ''' </summary>
    ''' <param name="datTable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        Dim int設定端末 As Integer
        Dim strデータ名称 As String
        Dim 表示優先順位 As Integer
        Dim datRowMina As DataRow

        ' GetValues returns the members sorted by value, so rows are added as 21, 31, 32, 33, 34.
        For Each int設定端末 In [Enum].GetValues(GetType(ChangeCodeKind01))

            If Not int設定端末 = 0 Then

                datRowMina = datTable.NewRow()
                SetAddRowDefault(datRowMina)

                表示優先順位 = Integer.MinValue
                strデータ名称 = [Enum].GetName(GetType(ChangeCodeKind01), int設定端末)

                ' Every enum member has a case, so the Integer.MinValue placeholder never reaches
                ' a row. Only 二五条 and 二七条 replace the member name with another label.
                Select Case int設定端末
                    Case ChangeCodeKind01.二五条
                        表示優先順位 = 6
                        strデータ名称 = "１１条"
                    Case ChangeCodeKind01.法人合併
                        表示優先順位 = 1
                    Case ChangeCodeKind01.二六条
                        表示優先順位 = 9
                    Case ChangeCodeKind01.二七条
                        表示優先順位 = 5
                        strデータ名称 = "４ヶ月抹消"
                    Case ChangeCodeKind01.取消戻
                        表示優先順位 = 14
                End Select

                datRowMina("CodeI") = int設定端末
                ' Zero-padding to two digits would turn 5 into "05"; the current codes already
                ' have two digits.
                datRowMina("CodeS") = int設定端末.ToString().PadLeft(2, "0"c)
                ' The priorities 6, 1, 9, 5 and 14 are all different, which the DataI duplicate
                ' check requires.
                datRowMina("DataI") = 表示優先順位
                datRowMina("DataS") = strデータ名称

                datTable.Rows.Add(datRowMina)

            End If

        Next

    End Sub

End Class
