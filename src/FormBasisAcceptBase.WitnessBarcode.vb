' Supports the acceptance screens by loading code and text choice lists from a view, finding
' default witness names from recorded vote information, and building the barcode text printed for
' a voter. FORM_ACCEPT_KIND is the shared switch: it picks the witness lookup columns and place
' code, and it decides whether the election ID goes into the barcode. The witness lookup writes
' Def立会人氏名 and Def立会人氏名取得受付日 for later use. The barcode is built from the Mstバーコード項目, 使用可否 and 書式
' arrays, read index by index. Option Compare Text makes string comparisons in this file textual
' rather than binary.
Option Compare Text
Option Explicit On
Option Strict On

Imports Mireniah.DB

Partial Public Class FormBasisAcceptBase
    Inherits Mirenia.FormBasisContents


#Region "定数宣言"

#End Region

#Region "変数宣言"

    '----ここからデフォルト値---------------------
    '----ここまで---------------------------------

    'フォームファイル設定---------------------------

    Protected FORM_ACCEPT_KIND As AcceptKind

#End Region

#Region "コード"


    ''' <summary>
    ''' ドロップダウンリスト書き込み(情報取得)
    ''' </summary>
    ''' <param name="strViewName">選挙区/選挙管理委員会を取得するビュー（テーブル）名</param>
    ''' <param name="strCodeField">ビュー（テーブル）の列（カラム）名：項目</param>
    ''' <param name="strNameField">ビュー（テーブル）の列（カラム）名：ラベル/テキスト</param>
    ''' <param name="strOrderField">ビュー（テーブル）の列（カラム）名：並び順</param>
    ''' <param name="itmItem">代入する項目（変数名）</param>
    ''' <param name="strSql">代入するSQL文字列（変数名）</param>
    ''' <returns>MessageDialogErrorExceptionオブジェクト:例外</returns>
    ''' <remarks></remarks>
    Private Function getMasterDataCodeItemString(ByRef strViewName As String, ByRef strCodeField As String, ByRef strNameField As String, ByRef strOrderField As String,
                                                 ByRef itmItem() As CodeItemString, ByRef strSql As String) As MessageDialogErrorException
        ' errRet stays Nothing unless a catch sets it, so a caller treats a Nothing return as
        ' success.
        Dim errRet As MessageDialogErrorException = Nothing

        '選択肢を作成する為のSELECT文作成
        'SELECT [Code]AS[Code],[Name]AS[Text] FROM 選挙区 ORDER BY [No] ASC;
        strSql = "SELECT [" & strCodeField & "]AS[Code],[" & strNameField & "]AS[Text] FROM " & strViewName & " ORDER BY [" & strOrderField & "] ASC;"
        'SELECT文を発行し、DataTableを取得する
        Dim dtTable As DataTable = Nothing
        Try
            '情報を取得
            dtTable = AppGlobal.DB.GetDataTable(strSql)
            ' When no rows come back, itmItem becomes a zero-length array rather than Nothing, so
            ' callers can still loop over it by Length.
            If dtTable.Rows.Count > 0 Then
                ' ReDim without Preserve throws away whatever the caller's array held, and because
                ' itmItem is ByRef the caller's variable gets the new array.
                ReDim itmItem(dtTable.Rows.Count - 1)
                For i1 As Integer = 0 To dtTable.Rows.Count - 1
                    itmItem(i1) = New CodeItemString
                    With itmItem(i1)
                        ' The SELECT aliases the chosen columns as Code and Text, so these reads
                        ' work whatever the real column names are.
                        .Code = GetString(dtTable.Rows(i1)("Code"))
                        .Text = GetString(dtTable.Rows(i1)("Text"))
                    End With
                Next i1
            Else
                '該当データなし
                ReDim itmItem(-1)
            End If
            ' strSql is cleared only after success. On failure the ByRef strSql still holds the
            ' statement that failed, and the caller can still use it.
            strSql = String.Empty
        Catch ueEx As MessageDialogErrorException
            ' Dialog exceptions pass through unchanged. Any other exception is wrapped as
            ' ExceptionDbSelect, with the original kept as the inner exception.
            errRet = ueEx
        Catch ex As Exception
            errRet = New ExceptionDbSelect(ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the table is always disposed.
            If dtTable IsNot Nothing Then
                dtTable.Dispose()
                dtTable = Nothing
            End If
        End Try

        Return errRet
    End Function

    ''' <summary>
    ''' 立会人の名前を取得
    ''' </summary>
    ''' <param name="datAcceptDate">取得する日付</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Private Function getDefaultDataWitnessName(ByRef datAcceptDate As DateTime) As Boolean
        '情報取得
        Dim flgRet As Boolean = True
        '返票・返戻は何もしない。
        Select Case FORM_ACCEPT_KIND
            ' These empty branches do nothing for the listed kinds. Def立会人氏名 is left untouched and
            ' the function returns True.
            Case AcceptKind.NONE
            Case AcceptKind.期日前再発行
            Case AcceptKind.期日前返票
            Case AcceptKind.期日前入場券返戻
            Case AcceptKind.当日再発行
            Case AcceptKind.当日返票
            Case AcceptKind.当日入場券返戻
            Case AcceptKind.不在交付
            Case AcceptKind.不在返票

            Case Else

                ' datAcceptDate is only copied, so the caller's value is never changed even though
                ' it is passed ByRef.
                Dim datDate As DateTime = datAcceptDate
                '日付が未設定の場合、受付日時の日付を設定、受付日時も未設定の場合、システムの日時を設定
                If datDate = #12:00:00 AM# Then
                    ' #12:00:00 AM# is the default DateTime value, meaning "not set". When
                    ' NowDateTime is set, only its date part is used, so the time of day is
                    ' dropped before the date goes into the SQL.
                    If NowDateTime <> #12:00:00 AM# Then
                        datDate = NowDateTime.Date
                    Else
                        datDate = Date.Today
                    End If
                End If
                Dim strAcceptDateColumn As String = Nothing
                Dim strAolacePlaceColumn As String = Nothing
                Dim strAolacePlaceCode As String = Nothing
                Dim strAcceptTimeColumn As String = Nothing

                ' Maps the accept kind to the columns and place code to search. Early and
                ' election-day voting share the vote-date columns but use different terminal
                ' codes.
                Select Case FORM_ACCEPT_KIND
                    Case AcceptKind.期日前
                        '期日前投票
                        strAcceptDateColumn = "[投票日]"
                        strAolacePlaceColumn = "[投票場所]"
                        strAolacePlaceCode = AppGlobal.Terminal.AcceptPlaceCode
                        strAcceptTimeColumn = "[投票処理日時]"
                    Case AcceptKind.当日
                        '当日投票
                        strAcceptDateColumn = "[投票日]"
                        strAolacePlaceColumn = "[投票場所]"
                        strAolacePlaceCode = AppGlobal.Terminal.PollsCode
                        strAcceptTimeColumn = "[投票処理日時]"
                    Case AcceptKind.不在, AcceptKind.不在受理
                        '不在者投票
                        strAcceptDateColumn = "[不在受理日]"
                        strAolacePlaceColumn = "[不在受理場所]"
                        strAolacePlaceCode = AppGlobal.Terminal.AcceptPlaceCode
                        strAcceptTimeColumn = "[不在受理処理日時]"
                End Select

                '指定する日付、場所が入力されている投票情報から立会人を取得
                Dim strSql As String = "SELECT TOP 1 [投票立会人１],[投票立会人２] FROM 投票情報 " &
                        "WHERE [取消日時] IS NULL"
                ' A row qualifies when at least one of the two witness columns is non-empty. Rows
                ' where both are NULL or blank are skipped.
                strSql &= " AND NOT(([投票立会人１] IS NULL OR [投票立会人１]='')" &
                                "AND([投票立会人２] IS NULL OR [投票立会人２]=''))"
                strSql &= " AND " & strAcceptDateColumn & "=" & GetSqlDayValue(datDate)
                strSql &= " AND " & strAolacePlaceColumn & "=" & GetSqlStringValue(strAolacePlaceCode)
                ' Sorting ascending by processing time and then UpdateTime makes TOP 1 return the
                ' earliest processed record for that date and place.
                strSql &= " ORDER BY " & strAcceptTimeColumn & " ASC,[UpdateTime]ASC;"

                Dim strName1 As String
                Dim strName2 As String

                ' Each pass runs the same query. The loop repeats only after a switch to another
                ' database succeeds.
                Do
                    strName1 = String.Empty
                    strName2 = String.Empty
                    Dim ueEx As MessageDialogErrorException = Nothing
                    'SELECT文を発行し、DataTableを取得する
                    Dim dtTable As DataTable = Nothing
                    Try
                        dtTable = AppGlobal.DB.GetDataTable(strSql)
                        ' TOP 1 gives at most one row. If there are no rows, both names stay empty
                        ' and the stored defaults end up Nothing.
                        For ix1 As Integer = 0 To dtTable.Rows.Count - 1
                            '立会人を取得し、入力があれば終了
                            strName1 = GetString(dtTable.Rows(ix1)("投票立会人１")).Trim
                            strName2 = GetString(dtTable.Rows(ix1)("投票立会人２")).Trim
                            If strName1.Length > 0 Or strName2.Length > 0 Then
                                Exit For
                            End If
                        Next
                    Catch dbEx As MessageDialogErrorException
                        ueEx = dbEx
                        flgRet = False
                    Catch ex As Exception
                        ueEx = New ExceptionDbSelect(ex.Message, ex)
                        flgRet = False
                    Finally
                        If dtTable IsNot Nothing Then
                            dtTable.Dispose()
                            dtTable = Nothing
                        End If
                    End Try

                    'データ取得処理の例外ハンドリング
                    If flgRet = False Then
                        ShowErrorBox(AppGlobal.User, "立会人の情報取得中にエラーが発生しました。", ueEx, strSql)
                    End If

                    ' A Nothing ueEx means the query succeeded. A DatabaseIndex of
                    ' Integer.MinValue means there is no database to switch to, so no retry is
                    ' attempted.
                    If ueEx Is Nothing OrElse ueEx.DatabaseIndex = Integer.MinValue Then
                        '再接続しない
                        Exit Do
                    End If

                    ' Only a Yes result leads to a retry. In that case flgRet is reset to True so
                    ' the next pass starts clean.
                    If SwitchAliveDatabase(ueEx.DatabaseIndex) <> Windows.Forms.DialogResult.Yes Then
                        '再接続しない
                        Exit Do
                    End If
                    '接続を切り替えた場合、再度データを取得
                    flgRet = True
                Loop

                ' After a failure with no retry, the existing defaults and their date are left as
                ' they were.
                If flgRet = True Then
                    If Def立会人氏名 Is Nothing Then
                        ' The array is only created when missing. An existing array is reused, and
                        ' its elements 0 and 1 are overwritten.
                        ReDim Def立会人氏名(1)
                    End If
                    Def立会人氏名(0) = strName1
                    Def立会人氏名(1) = strName2
                    'デフォルトとした立会人氏名の取得日付
                    Def立会人氏名取得受付日 = datDate
                    ' Empty names are stored as Nothing, so each default is either trimmed
                    ' non-empty text or Nothing. For example, names "A" and "" become ("A",
                    ' Nothing).
                    For ix1 As Integer = 0 To Def立会人氏名.Length - 1
                        If Def立会人氏名(ix1).Length < 1 Then Def立会人氏名(ix1) = Nothing
                    Next
                End If
        End Select
        Return flgRet
    End Function

    ''' <summary>
    ''' 項目を指定し、印字用のバーコード文字列を取得
    ''' </summary>
    ''' <param name="datVoter">投票者のデータ行</param>
    ''' <param name="intElectionID">選挙ID</param>
    ''' <returns>計算され作成したバーコード文字列</returns>
    ''' <remarks></remarks>
    Private Function getBarcodeText(ByRef datVoter As DataRow, ByVal intElectionID As Integer) As String
        ' Without a voter row the result is empty, with no election ID and no before or after
        ' characters.
        If datVoter Is Nothing Then
            '投票者情報がない場合に空のバーコードを返す
            Return String.Empty
        End If
        Dim strRet As String = String.Empty
        Try
            ' In this mode the stored full barcode column is used as is. If that column is empty,
            ' the code falls back to building the barcode from its items.
            If IrregularBarcode = True Then
                '全文字表示の場合、部分部分を指定せず全て1カラムながら表示する
                strRet = GetString(datVoter("バーコード"))
            End If
            If strRet.Length < 1 Then
                '全てのバーコード項目を順に生成して繋げる
                For ix1 As Integer = 0 To Mstバーコード項目.Length - 1
                    Dim strElement As String = Nothing
                    ' Disabled items leave strElement as Nothing. They add nothing to the barcode
                    ' and skip the length check below.
                    If Mstバーコード項目使用可否(ix1) = True Then
                        Dim intElement As Long = Long.MinValue

                        '項目ごとの生成
                        Select Case Mstバーコード項目(ix1)
                            Case BarcodeItemKind.投票区コード
                                ' The district code is zero-padded on the left to the format's
                                ' length, so "12" with a four-character format becomes "0012".
                                ' Longer codes are not cut and then fail the length check.
                                strElement = GetString(datVoter("投票区コード")).Trim.PadLeft(Mstバーコード書式(ix1).Length, "0"c)
                            Case BarcodeItemKind.簿冊番号
                                ' The format string decides the text produced, and its length is
                                ' also the exact width the length check requires.
                                strElement = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("簿冊番号")), Mstバーコード書式(ix1))
                            Case BarcodeItemKind.頁番号
                                strElement = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("頁番号")), Mstバーコード書式(ix1))
                            Case BarcodeItemKind.行番号
                                strElement = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("行番号")), Mstバーコード書式(ix1))
                            Case BarcodeItemKind.性別コード
                                strElement = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("性別")), Mstバーコード書式(ix1))
                            Case BarcodeItemKind.執行日ID
                                strElement = AppGlobal.Format.ToStringNumber(GetInteger(datVoter("執行日ID")), Mstバーコード書式(ix1))
                            Case BarcodeItemKind.個人番号
                                strElement = AppGlobal.Format.ToStringNumber(GetLong(datVoter("個人番号")), Mstバーコード書式(ix1))
                            Case BarcodeItemKind.名簿区分
                                ' 名簿区分 is turned into text through the Mstバーコード名簿区分 table. With no
                                ' matching Code, strElement stays Nothing and the item is left out
                                ' silently.
                                Dim intKubun As Integer = GetInteger(datVoter("名簿区分"))
                                For ix2 As Integer = 0 To Mstバーコード名簿区分.Length - 1
                                    If intKubun = Mstバーコード名簿区分(ix2).Code Then
                                        strElement = Mstバーコード名簿区分(ix2).Text
                                        Exit For
                                    End If
                                Next
                            Case BarcodeItemKind.執行日西暦
                                ' yyyyMMdd gives 8 characters. A wider format adds leading zeros,
                                ' and a narrower one keeps only the rightmost characters. For
                                ' example, a length of 6 drops the first two year digits.
                                strElement = AppGlobal.Format.ToGG(GetDate(datVoter("執行日")), "yyyyMMdd")
                                '数値を整える
                                Dim intLength As Integer = Mstバーコード書式(ix1).Length
                                Select Case intLength
                                    Case Is > 8
                                        strElement = strElement.PadLeft(intLength, "0"c)
                                    Case Is < 8
                                        strElement = strElement.Substring(strElement.Length - intLength, intLength)
                                End Select

                            Case BarcodeItemKind.執行日和暦
                                ' The era date, with the era as a number, is treated as 7
                                ' characters. It is padded or cut from the left the same way as
                                ' the Western date.
                                strElement = AppGlobal.Format.ToJP(GetDate(datVoter("執行日")), "gyyMMdd", EraNameTextKind.NUMBER)
                                '数値を整える
                                Dim intLength As Integer = Mstバーコード書式(ix1).Length
                                Select Case intLength
                                    Case Is > 7
                                        strElement = strElement.PadLeft(intLength, "0"c)
                                    Case Is < 7
                                        strElement = strElement.Substring(strElement.Length - intLength, intLength)
                                End Select
                        End Select
                    End If

                    ' A built item must exactly match its format length. If not, the error is
                    ' shown and an empty barcode is returned without the election ID or the
                    ' before/after characters below.
                    If strElement IsNot Nothing AndAlso strElement.Length <> Mstバーコード書式(ix1).Length Then
                        ShowErrorBox(AppGlobal.User, "バーコードに変換できない値が設定されています。↓" &
                                     "次の値は指定された範囲に桁数を整えることができません。↓" &
                                    CType(Mstバーコード項目(ix1), [Enum]).ToString & "(" & strElement & ")")
                        strElement = Nothing
                        strRet = String.Empty
                        ' Returns at once, so items after this one, the election ID, and the
                        ' before and after characters are never added.
                        Return strRet
                    End If

                    If strElement IsNot Nothing Then
                        '繋げる
                        strRet &= strElement
                    End If
                Next
            End If

            '選挙IDを付与するか？
            Dim flgElectionID As Boolean = False
            ' ALWAYS appends the ID for every kind. ABSENCEUSE appends it only for 不在 and 不在交付.
            ' Any other setting leaves it out.
            Select Case AppGlobal.System.BarcodeUseElectionID
                Case UseIDKind.ALWAYS
                    flgElectionID = True
                Case UseIDKind.ABSENCEUSE
                    Select Case FORM_ACCEPT_KIND
                        Case AcceptKind.不在, AcceptKind.不在交付
                            flgElectionID = True
                    End Select
            End Select
            If flgElectionID = True Then
                ' A negative election ID is clamped to 0 before formatting, so the ID part never
                ' carries a minus sign.
                If intElectionID < 0 Then intElectionID = 0
                strRet &= AppGlobal.Format.ToStringNumber(intElectionID, BARCODE_ELECTION_ID_FORMAT)
            End If

            ' The prefix and suffix are added after the election ID, so they wrap the whole
            ' barcode, including the ID.
            If AppGlobal.System.BarcodeCharBefore.Length > 0 Then
                strRet = AppGlobal.System.BarcodeCharBefore & strRet
            End If
            If AppGlobal.System.BarcodeCharAfter.Length > 0 Then
                strRet &= AppGlobal.System.BarcodeCharAfter
            End If
        Catch ex As Exception
            ' Any unexpected error is shown and the function returns an empty string instead of a
            ' partly built barcode.
            MyBase.ShowErrorBox(AppGlobal.User, "バーコードの情報取得中にエラーが発生しました。", ex)
            strRet = String.Empty
        End Try
        Return strRet
    End Function

#End Region

End Class
