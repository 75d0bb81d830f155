' A grid screen for registering era rows: key, eight-digit start date, era name and one-letter
' code, with per-cell checks, a whole-input check and four default rows. Option Compare Text makes
' string comparisons here case-insensitive, including the column-name Select Case. The base class
' drives the checks: each cell goes through the three-argument CheckInputData, and the no-argument
' overload runs before an update. SetTableDefault builds each starting row through
' SetAddRowDefault before filling its values.
Option Compare Text

Public Class マスタ登録_多目的_S_38和暦

#Region "Constructor"

#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' 更新処理前の入力チェックを行います。 (オーバーライド)
    ''' </summary>
    ''' <returns>チェック結果</returns>
    ''' <remarks>
    ''' ここでの入力チェックは、エラーが起こった後の入力チェックです。
    ''' 入力不正が起こった場合は、そこでフォーカスが止まります。
    ''' </remarks>
    Protected Overrides Function CheckInputData() As Boolean
        ' The base checks run first, and the duplicate test runs only if they all pass.
        Dim blnRet As Boolean = MyBase.CheckInputData
        If (blnRet = True) Then
            ' The update fails when two rows share the same c_skey value.
            blnRet = IsInputColumnsNoDuplicate("c_skey")
        End If
        Return blnRet
    End Function

    ''' <summary>
    ''' (Over Ride)
    ''' セルごとの入力チェック処理
    ''' </summary>
    ''' <param name="intRow">対象行</param>
    ''' <param name="intCol">対象列</param>
    ''' <param name="strValue">値</param>
    ''' <returns>入力チェック結果</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim ret As Boolean = True

        ' Columns not named here are accepted without checking.
        Select Case DgvEdit.Columns(intCol).Name
            Case "c_key"
                ret = IsInputValueInteger(intRow, intCol, strValue, 1)

            Case "c_skey"
                ret = IsInputValueInteger(intRow, intCol, strValue, 8, 8, False)
                If ret = True Then
                    ' The date text is built only after the integer check passes, and the slicing
                    ' needs at least eight characters. For example, "19890108" becomes "1989",
                    ' "01" and "08" joined by the separator.
                    Dim strHizuke As String = strValue.Substring(0, 4) & AppGlobal.Format.FormatGG.DateSeparator & strValue.Substring(4, 2) & AppGlobal.Format.FormatGG.DateSeparator & strValue.Substring(6, 2)
                    Dim Date1 As Date = Nothing

                    ' If parsing fails, ret is False, so the cell is rejected and the message
                    ' below is shown.
                    ret = AppGlobal.Format.TryParseDate(strHizuke, Date1)

                    If (ret = False) Then
                        ShowInformationBox(Me, DgvEdit.Columns(intCol).HeaderText & "には日付として使用できる値を8桁の数値で入力してください。")
                    End If
                End If

            Case "c_data"
                ret = IsInputValueExist(intRow, intCol, strValue)

            Case "c_wk"
                '英字のチェック
                ret = IsInputValueAlphabetNumber(intRow, intCol, strValue, 1)
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' 画面の初期化処理を記述します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitializeSetting()
    End Sub

    ''' <summary>
    ''' 行追加時のデータ設定を行います。 (オーバーライド)
    ''' </summary>
    ''' <param name="datRow">追加する行オブジェクト</param>
    ''' <remarks>行追加時にデータを設定する場合は、オーバーライドして行を設定してください。</remarks>
    Protected Overrides Sub SetAddRowDefault(ByRef datRow As System.Data.DataRow)
        ' The base defaults are applied first, and then the four columns are cleared to DBNull so
        ' a new row starts empty.
        MyBase.SetAddRowDefault(datRow)

        datRow("c_key") = System.DBNull.Value
        datRow("c_skey") = System.DBNull.Value
        datRow("c_data") = System.DBNull.Value
        datRow("c_wk") = System.DBNull.Value
    End Sub

    ''' <summary>
    ''' データの初期状態をセットします。
    ''' </summary>
    ''' <param name="datTable">データセットデーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        ' The table is seeded with exactly four rows, numbered 1 to 4.
        For loopCount As Integer = 1 To 4
            Dim datRow As DataRow = datTable.NewRow()
            ' Each row gets the add-row defaults first, so columns not set below keep the base
            ' values.
            SetAddRowDefault(datRow)

            Dim strId As String = loopCount.ToString
            Dim strSkey As String = String.Empty
            Dim strDate As String = String.Empty
            Dim strWk As String = String.Empty

            Select Case loopCount
                Case 1
                    strSkey = "18680125"
                    strDate = "明治"
                    strWk = "M"
                Case 2
                    strSkey = "19120730"
                    strDate = "大正"
                    strWk = "T"
                Case 3
                    strSkey = "19261225"
                    strDate = "昭和"
                    strWk = "S"
                Case 4
                    strSkey = "19890108"
                    strDate = "平成"
                    strWk = "H"
            End Select

            ' c_key takes the loop count as text, so the seeded keys are "1" through "4".
            datRow("c_key") = strId
            datRow("c_skey") = strSkey
            datRow("c_data") = strDate
            datRow("c_wk") = strWk

            datTable.Rows.Add(datRow)
        Next
    End Sub

#End Region

End Class
