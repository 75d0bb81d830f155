' Looks up one voter record and shows it on the correction form. getPersonData filters on person
' number, list kind and execution date, takes the first matching row, and saves references to the
' key textboxes plus the row's raw key values in class fields. showSearchData clears the search
' controls and fills them from a row, with the barcode items formatted by the configured item
' order and formats. getStrComboID turns a display text back into its code by scanning a view.
' Every method reports errors in a message box and signals failure through its return value.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    '-検索キー情報-'
    '-------------------'

    Private Function getStrComboID(ByRef strViewName As String, ByRef strCodeField As String _
                              , ByRef strNameField As String, ByRef strOrderField As String _
                              , ByRef strText As String) As String
        ' Stays empty when no row matches, including an empty view; "Err" marks a query failure,
        ' so callers can tell the two cases apart.
        getStrComboID = String.Empty

        Dim strCode As String
        Dim strName As String
        Dim intLoop As Integer

        ' The columns are aliased as Code and Text so the loop can read fixed names whatever
        ' fields were passed in.
        Dim strSQL As String = "SELECT [" & strCodeField & "]AS[Code],[" & strNameField & "]AS[Text] FROM [" & strViewName & "] ORDER BY [" & strOrderField & "] ASC;"
        Dim datAns As DataTable = Nothing
        Try
            datAns = AppGlobal.DB.GetDataTable(strSQL)
            For intLoop = 0 To datAns.Rows.Count - 1
                With datAns.Rows(intLoop)
                    strCode = GetString(.Item("Code"))
                    strName = GetString(.Item("Text"))

                    ' Under Option Compare Text this comparison ignores case. With duplicate
                    ' names, the first row in strOrderField order wins.
                    If strText = strName Then
                        getStrComboID = strCode
                        Exit Function
                    End If
                End With
            Next

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            getStrComboID = "Err"
        Finally
            ' The Finally block also runs after the Exit Function above, so the table is always
            ' disposed.
            If (datAns IsNot Nothing) Then
                datAns.Dispose()
                datAns = Nothing
            End If
        End Try
    End Function

    Private Function showSearchData(ByRef datVoter As DataRow) As Boolean
        showSearchData = False

        ' A Nothing row returns False without touching the controls.
        If datVoter Is Nothing Then Exit Function
        showSearchData = True

        Dim intElectionID As Integer = 0
        Dim intCnt As Integer = 0
        Dim intValue As Integer = 0
        Dim intAge As Integer

        ' Clearing first means boxes not set below, such as negative values or items absent from
        ' the configuration, stay blank instead of keeping an earlier record's data.
        clearControlSearch()
        Try
            intElectionID = GetInteger(datVoter.Item("選挙ID"))
            lblElectionName.Text = AppGlobal.Election.GetElectionName(intElectionID)
            ' Left-pads with zeros to DigitCodePolls digits; for example, code "12" with 4 digits
            ' becomes "0012".
            TxtPollsCode.Text = GetString(datVoter.Item("投票区コード")).PadLeft(MstConstituency.DigitCodePolls, "0"c)
            ' Only the items listed in Mstバーコード項目 are filled, and each uses the format at the same
            ' index in Mstバーコード書式.
            For intCnt = 0 To Mstバーコード項目.Length - 1
                Select Case Mstバーコード項目(intCnt)
                    Case BarcodeItemKind.簿冊番号
                        intValue = GetInteger(datVoter.Item("簿冊番号"))
                        ' Negative values are skipped, leaving the box empty.
                        If intValue >= 0 Then
                            TxtBookNum.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intCnt))
                        End If
                    Case BarcodeItemKind.頁番号
                        intValue = GetInteger(datVoter.Item("頁番号"))
                        If intValue >= 0 Then
                            TxtPageNum.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intCnt))
                        End If
                    Case BarcodeItemKind.行番号
                        intValue = GetInteger(datVoter.Item("行番号"))
                        If intValue >= 0 Then
                            TxtLineNum.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intCnt))
                        End If
                    Case BarcodeItemKind.性別コード
                        intValue = GetInteger(datVoter.Item("性別"))
                        If intValue >= 0 Then
                            TxtSexCode.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intCnt))
                        End If
                    Case BarcodeItemKind.執行日ID
                        intValue = GetInteger(datVoter.Item("執行日ID"))
                        If intValue >= 0 Then
                            TxtExeDayID.Text = AppGlobal.Format.ToStringNumber(intValue, Mstバーコード書式(intCnt))
                        End If
                End Select
            Next

            '投票区名
            LblPollsName.Text = MstConstituency.GetPollsName(GetString(datVoter.Item("投票区コード")))
            TxtNameKana.Text = GetString(datVoter.Item("カナ氏名"))                               'カナ氏名取得
            LblNameKanji.Text = GetString(datVoter.Item("漢字氏名"))                              '漢字氏名取得
            TxtBirthday.Text = GetDateIntJP(datVoter.Item("生年月日"))                            '生年月日取得
            ' Age is taken as of the day after 執行日. A negative result leaves the label blank.
            intAge = GetDateIntAge(datVoter.Item("生年月日"), GetDate(datVoter.Item("執行日")).AddDays(1))
            If intAge >= 0 Then
                LblAge.Text = intAge.ToString()                                       '年齢取得
            End If
            intAge = GetInteger(datVoter.Item("性別"))
            ' A code not defined in SexKind makes Enum.GetName return Nothing, so no text is
            ' shown.
            LblSex.Text = [Enum].GetName(GetType(SexKind), intAge)                                      '性別区分表示
            LblAddress1.Text = GetString(datVoter.Item("現住所１"))
            LblAddress2.Text = GetString(datVoter.Item("現住所２"))
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "取得した情報の表示中にエラーが発生しました。", ex)
            ' Controls filled before the error keep their values, but the caller gets False.
            showSearchData = False
        End Try
    End Function

    Private Function getPersonData(ByRef lngKeyPerson As Long, ByRef strKeyList As String _
                                       , ByRef datKeyExecute As Date) As DataRow
        getPersonData = Nothing

        Dim datAns As Data.DataTable = Nothing
        ' The d alias must match the table alias in the SQL built by GetSearchCreateSQL.
        Dim strWhere As String = "d.[個人番号]=" & lngKeyPerson.ToString()
        strWhere = strWhere & " AND d.[名簿区分]=" & GetSqlStringValue(strKeyList)
        strWhere = strWhere & " AND d.[執行日]=" & GetSqlDayValue(datKeyExecute)

        Dim strSQL As String = GetSearchCreateSQL(1, strWhere, String.Empty)
        Try
            datAns = AppGlobal.DB.GetDataTable(strSQL)
            ' With no match, Exit Try skips all field assignments and the function returns
            ' Nothing. Finally still disposes the table.
            If datAns.Rows.Count < 1 Then
                ShowInformationBox(Me, "指定された情報が見つかりません。↓この画面を終了して再検索を行い、状態を確認してください。")
                Exit Try
            End If

            ' If several rows match, only the first is used.
            getPersonData = datAns.Rows.Item(0)

            ' These fields hold references to the textboxes themselves, not their text.
            mKeyPollsCode = TxtPollsCode
            mKeyBookNum = TxtBookNum
            mKeyPageNum = TxtPageNum
            mKeyLineNum = TxtLineNum
            mKeySexCode = TxtSexCode
            mKeyExeDayID = TxtExeDayID
            mKeyNameKana = TxtNameKana
            mKeyBirthday = TxtBirthday

            ' Raw key values from the row are stored beside the control references. Only the
            ' birthday below is reformatted.
            mstrKeyPollsCode = GetString(getPersonData.Item("投票区コード"))
            mstrKeyBookNum = GetString(getPersonData.Item("簿冊番号"))
            mstrKeyPageNum = GetString(getPersonData.Item("頁番号"))
            mstrKeyLineNum = GetString(getPersonData.Item("行番号"))
            mstrKeySexCode = GetString(getPersonData.Item("性別"))
            mstrKeyExeDayID = GetString(getPersonData.Item("執行日ID"))
            mstrKeyNameKana = GetString(getPersonData.Item("カナ氏名"))

            Dim strOriginal As String = GetString(getPersonData.Item("生年月日"))
            ' The birthday goes through the same formatter the date control uses on losing focus
            ' before it is stored.
            mstrKeyBirthday = AppGlobal.Format.ActionDateControlLostFocus(strOriginal)

            mKeyPersonNumber = GetLong(getPersonData.Item("個人番号"))
            mKeyListKindCode = GetString(getPersonData.Item("名簿区分"))
            mKeyExecuteDay = GetDate(getPersonData.Item("執行日"))
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            ' The return is reset to Nothing, but m fields assigned before the error keep their
            ' new values.
            getPersonData = Nothing
        Finally
            If (datAns IsNot Nothing) Then
                datAns.Dispose()
                datAns = Nothing
            End If
        End Try
    End Function

End Class
