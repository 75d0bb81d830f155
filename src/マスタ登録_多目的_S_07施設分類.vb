' Supplies the column rules and starting rows for a grid that edits facility-classification
' entries, through overridden base-class hooks. CheckInputData validates only the c_key column.
' InitializeSetting caps c_key input at PlaceHomeCode1 characters and locks that column.
' SetTableDefault fills the table from the facility master's distinct keys, or seeds three default
' rows when no key qualifies.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Public Class マスタ登録_多目的_S_07施設分類

    '----------------------------------------------------------------------
    '   データチェック
    '       Arg1    intRow  :対象行
    '       Arg2    intCol  :対象列
    '       Arg3    strValue:セル値
    '----------------------------------------------------------------------
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        '正常時の戻り値をセット
        CheckInputData = True

        'コード値ラベルの場合
        If DgvEdit.Columns(intCol).Name.Equals("c_key") Then
            ' IsInputValueInteger gets the same PlaceHomeCode1 digit count that caps the input
            ' length. Cells in any other column keep the True set above.
            CheckInputData = IsInputValueInteger(intRow, intCol, strValue, AppGlobal.System.PlaceHomeCode1)
            Exit Function
        End If

    End Function

    '----------------------------------------------------------------------
    '   初期設定
    '----------------------------------------------------------------------
    Protected Overrides Sub InitializeSetting()

        '入力の桁数を制限
        CType(DgvEdit.Columns("c_key"), DataGridViewTextBoxColumn).MaxInputLength = AppGlobal.System.PlaceHomeCode1

        'カラムロック
        LOCK_COLUMN = {"c_key"}

        'アイテムロック
        ITEMLOCK_USE = True                         '明細編集はしない

    End Sub

    '----------------------------------------------------------------------
    '   テーブルの初期設定
    '----------------------------------------------------------------------
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)

        ' This is set only when a key passes the digit-pattern test, so a master whose keys all
        ' fail still gets the defaults below.
        Dim isExistsData As Boolean = False         'DBのデータ有無
        Dim getDbErr As ExceptionDbSelect = Nothing

        'マスタの登録確認
        Dim sqlSelect As String = "SELECT DISTINCT [c_key] FROM 施設マスタ ORDER BY [c_key];"
        Dim dtbSelect As DataTable = Nothing

        Dim intRows As Integer          'レコードカウンタ
        Dim strKey As String

        Try
            dtbSelect = AppGlobal.DB.GetDataTable(sqlSelect)

            For intRows = 0 To dtbSelect.Rows.Count - 1
                strKey = GetString(dtbSelect.Rows(intRows).Item("c_key"))

                ' Accepts only keys made entirely of exactly PlaceHomeCode1 ASCII digits. If that
                ' setting were 2, "01" would pass, while "1" and "001" would be skipped.
                Dim reditem As New Regex("^[0-9]{" & AppGlobal.System.PlaceHomeCode1.ToString & "}$")
                If reditem.IsMatch(strKey) Then

                    Dim drwNew As DataRow = datTable.NewRow

                    ' The key is assigned after this call, so it overrides any default placed in
                    ' c_key; c_data keeps whatever this call sets.
                    SetAddRowDefault(drwNew)
                    drwNew("c_key") = strKey

                    datTable.Rows.Add(drwNew)
                    isExistsData = True

                End If
            Next

        Catch ex As Exception
            ' The error is only stored here, so the Finally block disposes the query table before
            ' it is thrown.
            getDbErr = New ExceptionDbSelect("施設マスタ確認中にエラーが発生しました。", ex, sqlSelect)

        Finally
            If IsNothing(dtbSelect) = False Then dtbSelect.Dispose() : dtbSelect = Nothing
        End Try

        'エラーハンドリング
        If IsNothing(getDbErr) = False Then Throw getDbErr

        'データが存在する場合は処理終了
        If isExistsData Then Exit Sub

        '-----------------------------------------------------------------------------------------------------------------
        '   初期データセット
        '-----------------------------------------------------------------------------------------------------------------

        For i As Integer = 1 To 3

            Dim drwNew As DataRow = datTable.NewRow
            SetAddRowDefault(drwNew)

            ' Zero-pads the loop number to the key width. With a width of 2, i = 3 gives "03".
            Dim key As String = i.ToString.PadLeft(AppGlobal.System.PlaceHomeCode1, "0"c)
            Dim val As String = String.Empty

            Select Case i
                Case 1 : val = "本庁管轄"
                Case 2 : val = "市外施設"
                Case 3 : val = "県外施設"
            End Select

            drwNew("c_key") = key
            drwNew("c_data") = val

            datTable.Rows.Add(drwNew)

        Next

    End Sub

End Class
