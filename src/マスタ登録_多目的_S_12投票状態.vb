''' <summary>
''' Builds and checks the vote-state code table for a grid maintenance screen. SetTableDefault adds
''' one row per enum code, with the number in c_key and a fixed label in c_data, while
''' CheckInputData checks only c_key entries through IsInputValueInteger.
''' </summary>
Public Class マスタ登録_多目的_S_12投票状態
    ' The codes of the global VoteStateKind under the names this screen was written with.
    Private Enum VoteStateKind
        Deliver = 1
        Receipt = 2
        [Return] = 3
        Hold = 4
        REFUSE = 5
        Early = 6
        TODAY = 7
        クリア = 8
        クリア2 = 9
        名簿対照 = 10
    End Enum

    ''' <summary>
    ''' 入力チェック処理（文字列チェック処理）
    ''' </summary>
    ''' <param name="intRow">入力項目のグリッドの行番号</param>
    ''' <param name="intCol">入力項目のグリッドの列番号</param>
    ''' <param name="strValue">入力されている文字列</param>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        ' Starts as True, so every column other than c_key is accepted without a check.
        Dim blnResult As Boolean = True

        If DgvEdit.Columns(intCol).Name.Equals("c_key") = True Then
            blnResult = IsInputValueInteger(intRow, intCol, strValue, 2, False)
        End If

        Return blnResult
    End Function

    ''' <summary>投票状態タブの使用項目を初期化する</summary>
    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = {"c_key"}
        ITEMLOCK_USE = True
    End Sub

    ''' <summary>
    ''' 状態コードの初期処理
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As DataTable)
        ' Enum.GetValues returns the codes in ascending order, so rows are added from 1 through
        ' 10.
        For Each intValue As Integer In System.Enum.GetValues(GetType(VoteStateKind))
            If intValue < 0 Then
                Continue For
            End If
            Dim datRow As DataRow = datTable.NewRow()

            ' Defaults go in first, so the key and label written below replace any values the
            ' defaults put in those columns.
            Call SetAddRowDefault(datRow)

            ' The key is stored as the decimal code, so Hold gives "4".
            Dim strKey As String = intValue.ToString()
            Dim strData As String = String.Empty
            ' There is no Case Else, so a code added to the enum without its own Case gets an
            ' empty c_data.
            Select Case intValue
                Case VoteStateKind.Deliver
                    strData = "交付"
                Case VoteStateKind.Receipt
                    strData = "受理"
                Case VoteStateKind.Return
                    strData = "返票"
                Case VoteStateKind.Hold
                    strData = "保留"
                Case VoteStateKind.REFUSE
                    strData = "拒否"
                Case VoteStateKind.Early
                    strData = "期日前"
                Case VoteStateKind.TODAY
                    strData = "当日投票"
                Case VoteStateKind.クリア
                    strData = "交付無効"
                Case VoteStateKind.クリア2
                    strData = "受理無効"
                Case VoteStateKind.名簿対照
                    strData = "名簿対照"
            End Select

            datRow("c_key") = strKey
            datRow("c_data") = strData
            datTable.Rows.Add(datRow)
        Next
    End Sub

End Class
