''' <summary>
''' Supplies the screen-specific hooks for a master-entry form of reception categories.
''' CheckInputData validates edits to the c_key column, InitializeSetting lists c_key as the column
''' to lock and turns locking on, and SetTableDefault fills a table with twelve fixed code and label
''' rows.
''' </summary>
Public Class マスタ登録_多目的_S_R7受付区分

    ''' <summary>
    ''' Every column except c_key passes unchecked with True; for c_key, the result comes from
    ''' IsInputValueInteger with 2 as its last argument.
    ''' </summary>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, _
                                             ByRef intCol As Integer, _
                                             ByRef strValue As String) As Boolean

        'セルチェック
        CheckInputData = True

        '区分コード項目チェック
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            'コード項目の場合の値チェックとする
            CheckInputData = Me.IsInputValueInteger(intRow, intCol, strValue, 2)
        End If

    End Function

    Protected Overrides Sub InitializeSetting()

        'ロックするカラムをセット
        LOCK_COLUMN = New String(0) {"c_key"}

        'ロック処理を行う設定とする
        ITEMLOCK_USE = True

    End Sub

    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        ' Rows are added in this array's order, and each code picks its label in the Select Case
        ' below.
        Dim aryData() As Integer = {1, 2, 11, 12, 13, 14, 15, 16, 51, 52, 53, 54}

        Dim intIdx As Integer
        Dim dr As DataRow
        Dim strKey As String
        Dim strData As String

        For intIdx = 0 To aryData.Length - 1

            '追加行作成
            dr = datTable.NewRow()

            'デフォルト行として追加
            Call SetAddRowDefault(dr)

            ' PadLeft only adds leading zeros and never cuts digits, so 1 becomes "01" while 51
            ' stays "51".
            strKey = aryData(intIdx).ToString().PadLeft(2, "0"c)
            strData = String.Empty

            ' A code in aryData with no matching Case would keep an empty label.
            Select Case aryData(intIdx)
                Case 1
                    strData = "期日前"
                Case 2
                    strData = "当日"
                Case 11
                    strData = "名簿登録地"
                Case 12
                    strData = "施設"
                Case 13
                    strData = "滞在地"
                Case 14
                    strData = "在宅郵便"
                Case 15
                    strData = "国外"
                Case 16
                    strData = "南極"
                Case 51
                    strData = "船員(船舶内 名簿登録地)"
                Case 52
                    strData = "船員(船舶内 指定港)"
                Case 53
                    strData = "船員(指定港)"
                Case 54
                    strData = "船員(洋上)"

            End Select

            dr("c_key") = strKey
            dr("c_data") = strData
            datTable.Rows.Add(dr)

        Next intIdx

    End Sub

End Class
