' Sets up a registration grid for town-level address entries, using Option Compare Text so the
' column-name cases below match without regard to case. The key column's input cap and its code
' check both use the same system digit count. The postal column is normalized and then validated.
' A sample default row is supplied. The postal check writes the cleaned value back to the caller
' through ByRef.
Option Compare Text

Public Class マスタ登録_多目的_S_A5町丁目

    '----------------------------------------------------
    ' 機能      : 入力値をチェックする。
    ' 返り値    : True:正常 False:エラー
    ' 機能説明  :
    '
    ' 備考      :
    '----------------------------------------------------
    Protected Overloads Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean

        Dim blnRtn As Boolean = True

        ' Columns other than c_key and c_wk pass without checks.
        Select Case DgvEdit.Columns(intCol).Name

            Case "c_key"
                blnRtn = IsInputValueXCode(intRow, intCol, strValue, AppGlobal.System.PlaceAddCodeTown)

            Case "c_wk"
                blnRtn = isInputValueZip(intRow, intCol, strValue)


        End Select

        Return blnRtn

    End Function

    '----------------------------------------------------
    ' 機能      : 初期設定
    '
    ' 返り値    :
    '
    ' 機能説明  :
    '　　　　　初期処理時に各項目のスペックを
    '　　　　　設定する。
    ' 備考      :
    '----------------------------------------------------
    Protected Overloads Overrides Sub InitializeSetting()

        CType(DgvEdit.Columns("c_key"), DataGridViewTextBoxColumn).MaxInputLength = AppGlobal.System.PlaceAddCodeTown

    End Sub

    '--------------------------------------------------
    Protected Overloads Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        'Overridesすれば使用可
        Dim row As DataRow = datTable.NewRow()
        SetAddRowDefault(row)

        ' The key is "1" padded with leading zeros to the town-code length, so a length of 3 gives
        ' "001".
        row("c_key") = "1".PadLeft(AppGlobal.System.PlaceAddCodeTown, "0"c)
        row("c_data") = "○○町"
        row("c_wk") = "123-4567"
        row("c_ad") = "ﾏﾙﾏﾙﾏﾁ"

        datTable.Rows.Add(row)

    End Sub

    Private Function isInputValueZip(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean


        ' Converts full-width characters to half-width and trims, so "１２３－４５６７" becomes
        ' "123-4567". An empty result is accepted.
        strValue = StrConv(strValue, VbStrConv.Narrow).Trim()

        If String.IsNullOrEmpty(strValue) Then
            Return True
        End If

        Dim blnFlg As Boolean = True

        '郵便番号入力チェック
        'データ型がvarchar(10)　 ※8桁 → 数字3桁＋ハイフン＋数字4桁（ 999－9999）
        'Nullも可

        If strValue.Length = 8 Then

            ' The length-8 gate means only separated forms pass, such as "123-4567" or "123 4567".
            ' The unseparated "1234567" has 7 characters and fails before the regex runs.
            Dim rgx As New System.Text.RegularExpressions.Regex("^[0-9]{3}[\-\s]?[0-9]{4}$")
            blnFlg = rgx.IsMatch(strValue)

        Else
            blnFlg = False

        End If

        If Not blnFlg Then

            ShowInformationBox(Me, _
                DgvEdit.Columns(intCol).HeaderText & _
                "には7桁の郵便番号を入力してください。")

        End If

        Return blnFlg

    End Function

End Class
