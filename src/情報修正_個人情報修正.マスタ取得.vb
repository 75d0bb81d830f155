' Loads lookup data for the personal-information correction form and handles its input
' normalization and change tracking. A shared query routine reads code/name pairs from a master
' table or view into a DataTable and, optionally, into a combo box. The master loader calls it for
' each master, builds the sex and qualification-flag tables in memory, and moves a blank row to
' the top of several tables. Record helpers fetch single values such as the household-head
' relation code, text helpers strip leading zeros and format barcode parts, and one shared event
' handler marks the form modified and refreshes it. Option Compare Text makes the string
' comparisons in this file case-insensitive.
Option Compare Text

Imports System.Text.RegularExpressions

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

#Region "定数"
#End Region

#Region "マスタテーブル"
#End Region

#Region "状態、コンテキストフラグ"
#End Region

#Region "マスター取得系"
    '/// <summary>
    '/// マスタから選択項目を取得する
    '/// </summary>
    '/// <param name="strViewName">取得するテーブル・ビュー名</param>
    '/// <param name="strCodeField">格納されているコード項目（表示記号）</param>
    '/// <param name="strNameField">表示する名称項目</param>
    '/// <param name="strOrderField">並び替える項目名称</param>
    '/// <param name="ctrCombobox">対象のコンボボックス</param>
    '/// <param name="wTable2">検索したテーブル</param>
    '/// <returns>取得に***失敗すれば false</returns>
    Private Function GetMasterDataCodeItemString(ByRef bolEmptyItem As Boolean, ByRef strViewName As String, _
                          ByRef strCodeField As String, ByRef strNameField As String, _
                          ByRef strOrderField As String, ByRef ctrCombobox As ControlBasisCombobox, _
                          Optional ByRef wTable2 As DataTable = Nothing, _
                          Optional ByVal wWherePlus As String = Nothing) As Boolean
        ' Runs a SELECT that aliases the three named columns as Code, Text and Sort, returns the
        ' resulting DataTable through wTable2, and adds one CodeItemString per row to ctrCombobox.
        ' Returns False right away, leaving the combo untouched, when the database object is
        ' missing or not yet created.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim bRet As Boolean = True

        ' Visual Basic's <> treats Nothing and an empty string as equal, so both lead to no WHERE
        ' clause. A condition such as "c_key<>'9'" becomes " WHERE c_key<>'9'" and replaces the
        ' @WHERE marker.
        If wWherePlus <> Nothing Then
            If wWherePlus.Length > 0 Then
                wWherePlus = " WHERE " & wWherePlus
            Else
                wWherePlus = String.Empty
            End If
        Else
            wWherePlus = String.Empty
        End If

        '前処理
        Dim sqlTxt As String
        ' For example, view V with fields k, d and sort k produces "SELECT [k]AS[Code],[d]AS[Text]
        ' ,[k]AS[Sort] FROM V @WHERE ORDER BY [k] ASC;", and the marker is replaced next.
        sqlTxt = "SELECT [" & strCodeField & "]AS[Code],[" & strNameField & "]AS[Text]" _
               & " ,[" & strOrderField & "]AS[Sort] FROM " & strViewName & " @WHERE" _
               & " ORDER BY [" & strOrderField & "] ASC;"
        sqlTxt = sqlTxt.Replace("@WHERE", wWherePlus)

        Dim pdtTable As DataTable = Nothing
        Try
            '対象データ取得
            pdtTable = AppGlobal.DB.GetDataTable(sqlTxt)

            '出力先にマスタのリストを出力
            wTable2 = pdtTable
            '選択で空値を可にする
            If bolEmptyItem Then ctrCombobox.Items.Add(New CodeItemString())
            ' When bolEmptyItem is set, the blank item is added before the data rows, so it sits
            ' at index 0. Each row then adds its Text as the display name and its Code as the
            ' value, in Sort order.
            For cnt = 0 To pdtTable.Rows.Count - 1
                Dim strName As String = GetString(pdtTable.Rows(cnt)("Text"))
                Dim strCode As String = GetString(pdtTable.Rows(cnt)("Code"))
                ctrCombobox.Items.Add(New CodeItemString(strName, strCode))
            Next
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, sqlTxt)
            bRet = False
        Finally
            '閉じるなどで処理
            If pdtTable IsNot Nothing Then
                pdtTable.Dispose()
                pdtTable = Nothing
            End If
        End Try
        '処理に失敗していた場合はコンボボックスを空にする
        If bRet = False Then
            ' On failure the selection is cleared before the items, so the combo keeps no partial
            ' list and no selected index.
            ctrCombobox.SelectedIndex = -1
            ctrCombobox.Items.Clear()
        End If
        Return bRet
    End Function
    '/// <summary>
    '/// マスタデータをロードする
    '/// </summary>
    Private Sub stockMasterTable()
        '名簿区分マスタの取得
        Dim bRet As Boolean
        ' Names-list divisions are the only master loaded into a visible combo. Their rows are
        ' limited by the condition that GetSearchSqlListRestrict builds for the c_key column.
        bRet = GetMasterDataCodeItemString(True, "名簿区分マスタ", "c_key", "c_data", "c_key", _
                                           NameListDivideCombobox, mNameListMaster, _
                                           GetSearchSqlListRestrict("[c_key]"))
        '性別マスタ設定なので手動で生成
        mSexMaster = New DataTable
        ' Sex choices come from the SexKind enum instead of the database. Each member adds its
        ' name as Text and its integer value as Code, in the order that Enum.GetValues returns,
        ' which is sorted by value.
        mSexMaster.Columns.Add("Text")
        mSexMaster.Columns.Add("Code")
        For Each sex As Integer In [Enum].GetValues(GetType(SexKind))
            With mSexMaster
                .Rows.Add(CType([Enum].GetName(GetType(SexKind), sex), String), sex)
            End With
        Next

        ' The array is sized to the row count, and each entry pairs a row's Text with its Code
        ' converted back to Integer, so Mst性別 holds the same order as mSexMaster.
        ReDim Mst性別(mSexMaster.Rows.Count - 1)
        For cnt As Integer = 0 To mSexMaster.Rows.Count - 1
            Mst性別(cnt) = New CodeItemInteger( _
                    CStr(mSexMaster.Rows(cnt).Item("Text")), _
                    CInt(mSexMaster.Rows(cnt).Item("Code")))
        Next
        '実行日IDマスタ出力
        Dim prevCombo As ControlBasisCombobox = New ControlBasisCombobox
        ' prevCombo is never displayed and collects items from this call and every later one. Only
        ' the DataTables returned through the last argument are kept for the form.
        bRet = GetMasterDataCodeItemString(True, "執行日IDマスタ", "CodeI", "DataD", "CodeI", prevCombo, _
                                         mExeDateIDMaster)
        Dim strSql As String
        Dim cmExeDay As DataTable = Nothing
        ' Each distinct election date is listed once in ascending order. The combo is cleared
        ' first, so reloading does not duplicate entries, and each date is added as text converted
        ' by AppGlobal.Format.ToJP.
        strSql = "SELECT DISTINCT 執行日 FROM 選挙情報 ORDER BY 執行日;"
        cmExeDay = AppGlobal.DB.GetDataTable(strSql)
        ExecuteDayCombo.Items.Clear()
        For cnt As Integer = 0 To cmExeDay.Rows.Count - 1
            ExecuteDayCombo.Items.Add(AppGlobal.Format.ToJP(cmExeDay.Rows(cnt).Item("執行日")))
        Next
        ' The first election date is selected when there is at least one; with no rows nothing
        ' is selected.
        If ExecuteDayCombo.Items.Count > 0 Then ExecuteDayCombo.SelectedIndex = 0
        '投票区名の取得
        bRet = GetMasterDataCodeItemString(True, "投票区情報", "投票区コード", "投票区名", "投票区コード", _
                                          prevCombo, mVoteMaster)
        '国籍区分マスタ（区分）
        bRet = GetMasterDataCodeItemString(True, "国籍区分マスタ", "c_key", "c_data", "c_key", _
                                           prevCombo, mCountryMaster)
        '一行追加して空列にする
        mCountryMaster.Rows.Add()
        '先頭空行方式
        For cnt As Integer = mCountryMaster.Rows.Count - 1 To 1 Step -1
            '一行ずつ引き継ぎ
            mCountryMaster.Rows(cnt).Item("Code") = mCountryMaster.Rows(cnt - 1).Item("Code")
            ' Rows.Add appended an empty row. Walking from the last row down to row 1 copies Code
            ' and Text from the row above, which shifts the list down one place. For example, A,B
            ' becomes A,B,blank, then A,A,B.
            mCountryMaster.Rows(cnt).Item("Text") = mCountryMaster.Rows(cnt - 1).Item("Text")
        Next
        '先頭の描き込み
        mCountryMaster.Rows(0).Item("Code") = String.Empty
        ' Blanking row 0 completes the shift (blank,A,B), so the first choice in the nationality
        ' table means no value.
        mCountryMaster.Rows(0).Item("Text") = String.Empty

        '選挙人区分マスタ
        bRet = GetMasterDataCodeItemString(True, "選挙人属性マスタ", "c_key", "c_data", "c_key", _
                                           prevCombo, mVotorAttrMaster)
        '一行追加して空列にする
        mVotorAttrMaster.Rows.Add()
        '先頭空行方式
        For cnt As Integer = mVotorAttrMaster.Rows.Count - 1 To 1 Step -1
            '一行ずつ引き継ぎ
            mVotorAttrMaster.Rows(cnt).Item("Code") = mVotorAttrMaster.Rows(cnt - 1).Item("Code")
            ' Same downward shift and blank first row as for the nationality table, applied to the
            ' elector-attribute master.
            mVotorAttrMaster.Rows(cnt).Item("Text") = mVotorAttrMaster.Rows(cnt - 1).Item("Text")
        Next
        '先頭の描き込み
        mVotorAttrMaster.Rows(0).Item("Code") = String.Empty
        mVotorAttrMaster.Rows(0).Item("Text") = String.Empty

        '属柄コードマスタ
        bRet = GetMasterDataCodeItemString(True, "続柄コードマスタ", "c_key", "c_data", "c_key", _
                                           prevCombo, mTzgaraMaster)
        '一行追加して空列にする
        mTzgaraMaster.Rows.Add()
        '先頭空行方式
        For cnt As Integer = mTzgaraMaster.Rows.Count - 1 To 1 Step -1
            '一行ずつ引き継ぎ
            mTzgaraMaster.Rows(cnt).Item("Code") = mTzgaraMaster.Rows(cnt - 1).Item("Code")
            ' Same downward shift and blank first row, applied to the relation-code master.
            mTzgaraMaster.Rows(cnt).Item("Text") = mTzgaraMaster.Rows(cnt - 1).Item("Text")
        Next
        '先頭の描き込み
        mTzgaraMaster.Rows(0).Item("Code") = String.Empty
        mTzgaraMaster.Rows(0).Item("Text") = String.Empty

        '１号２号フラグ
        mLicenceMaster = New DataTable
        ' The qualification-flag table is fixed in code with the same Text and Code columns as the
        ' loaded masters. A blank row comes first, followed by codes "0", "1" and "2" stored as
        ' strings.
        mLicenceMaster.Columns.Add("Text")
        mLicenceMaster.Columns.Add("Code")
        mLicenceMaster.Rows.Add(String.Empty, String.Empty)
        mLicenceMaster.Rows.Add(LIC_NAME_N, "0")
        mLicenceMaster.Rows.Add(LIC_NAME_1, "1")
        mLicenceMaster.Rows.Add(LIC_NAME_2, "2")

        '修正理由マスタ
        bRet = GetMasterDataCodeItemString(True, "修正理由マスタ", "c_key", "c_data", "c_key", _
                                           prevCombo, mEditReasonMaster)
        '一行追加して空列にする
        mEditReasonMaster.Rows.Add()
        '先頭空行方式
        For cnt As Integer = mEditReasonMaster.Rows.Count - 1 To 1 Step -1
            '一行ずつ引き継ぎ
            mEditReasonMaster.Rows(cnt).Item("Code") = mEditReasonMaster.Rows(cnt - 1).Item("Code")
            ' Same downward shift and blank first row, applied to the correction-reason master.
            mEditReasonMaster.Rows(cnt).Item("Text") = mEditReasonMaster.Rows(cnt - 1).Item("Text")
        Next
        '先頭の描き込み
        mEditReasonMaster.Rows(0).Item("Code") = String.Empty
        mEditReasonMaster.Rows(0).Item("Text") = String.Empty
    End Sub

    '/// <summary>
    '/// マスタから一行を取り出す
    '/// </summary>
    Private Function GetDBScalarInteger(ByVal strSql As String) As Integer
        ' Runs strSql and returns the first column of its only row as an Integer. A query error, a
        ' failed conversion, or a result with zero rows or more than one row all return -1.
        Dim pTable As DataTable = Nothing
        Try
            pTable = AppGlobal.DB.GetDataTable(strSql)
            ' Requiring exactly one row makes both empty and ambiguous results throw, and the
            ' Catch turns them into -1.
            If pTable.Rows.Count <> 1 Then Throw New Exception
            Return CInt(pTable.Rows(0).Item(0))
        Catch ex As Exception
            Return -1
        Finally
            If pTable IsNot Nothing Then
                pTable.Dispose()
                pTable = Nothing
            End If
        End Try
    End Function
    '/// <summary>
    '/// マスタ文字列を取得する（専用ロジック）
    '/// </summary>
    '/// <param name="strViewName">取得するテーブル・ビュー名</param>
    '/// <param name="strCodeField">格納されているコード項目（表示記号）</param>
    '/// <param name="strNameField">表示する名称項目</param>
    '/// <param name="strOrderField">並び替える項目名称</param>
    '/// <param name="ctrKeyField">条件に使う選挙ID</param>
    '/// <param name="wTable2">検索したテーブル</param>
    '/// <returns>取得に***失敗すれば False</returns>
    Private Function GetMasterDataCodeItemString_Senk(ByRef bolEmptyItem As Boolean, ByRef strViewName As String, _
                          ByRef strCodeField As String, ByRef strNameField As String, _
                          ByRef strOrderField As String, ByRef ctrKeyField As String, _
                          Optional ByRef wTable2 As DataTable = Nothing) As Boolean

        ' Builds the same Code/Text/Sort query as the combo version but filters on [ID], using the
        ' value that GetSqlStringValue makes from ctrKeyField. It fills only wTable2 and adds
        ' nothing to any control. Returns False when the database is not ready or the query fails.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim bRet As Boolean = True

        '前処理
        Dim sqlTxt As String
        sqlTxt = "SELECT [" & strCodeField & "]AS[Code],[" & strNameField & "]AS[Text],[" & strOrderField & "]AS[Sort]" _
                    & " FROM " & strViewName _
                    & " WHERE [ID]= " & GetSqlStringValue(ctrKeyField) _
                    & " ORDER BY [" & strOrderField & "] ASC;"
        '検索
        Dim pdtTable As DataTable = Nothing
        Try
            '対象データ取得
            pdtTable = AppGlobal.DB.GetDataTable(sqlTxt)
            '出力先にマスタのリストを出力
            wTable2 = pdtTable
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, sqlTxt)
            bRet = False
        Finally
            '閉じるなどで処理
            If pdtTable IsNot Nothing Then
                pdtTable.Dispose()
                pdtTable = Nothing
            End If
        End Try
        Return bRet
    End Function
    '/// <summary>
    '/// 世帯主の続柄コードを取得する
    '/// </summary>
    '/// <returns>続柄の世帯主コードを返す、失敗した場合は String.Empty</returns>
    Private Function GetHouseHolderCode() As String
        '続柄コードマスタから世帯主のコードを表示
        Dim psTable As String = "続柄コードマスタ"
        ' Looks for the relation-code row whose c_id is A1 and whose c_data is 世帯主, ordered by
        ' c_key and then c_skey, and returns the c_key of the first match.
        Dim psWhere As String = "c_id=" & "'" & "A1" & "' AND c_data='世帯主'"
        Dim psOrder As String = "c_key ASC, c_skey ASC"
        Dim pRecord As DataRow = Nothing
        GetHouseHolderCode = String.Empty
        Try
            ' Only a count of 1 or more reads pRecord. A count of 0 (no match) or -2 (database not
            ' ready) leaves the result as String.Empty.
            If (GetDatabaseRecord(psTable, psWhere, psOrder, pRecord) >= 1) Then
                GetHouseHolderCode = CStr(pRecord("c_key"))
            End If
        Catch ex As Exception
            ' GetDatabaseRecord wraps query failures in a new exception. That error is shown here
            ' and the function returns String.Empty instead of propagating it.
            ShowErrorBox(AppGlobal.User, "世帯主コードの取得に失敗しました。" & vbCrLf & ex.Message)
        End Try
    End Function
    '/// <summary>
    '/// 選挙情報テーブルの指定データを取得する
    '/// </summary>
    '/// <param name="psTable">テーブル名又はビュー名 を指定する</param>
    '/// <param name="psWhere">条件 を指定する文字列</param>
    '/// <param name="psOrder">キー列 を指定する文字列</param>
    '/// <param name="pRecord">取得した先頭行が返される</param>
    '/// <returns>取得数[1以上]or取得なし[0]or未連結失敗[-2]を返す</returns>
    Private Function GetDatabaseRecord(ByRef psTable As String, ByRef psWhere As String, _
                                       ByRef psOrder As String, ByRef pRecord As DataRow) As Integer
        ' Returns the number of matching rows and puts the first row in pRecord, or returns -2
        ' when the database is not ready.
        If AppGlobal.DB Is Nothing Then Return -2
        If AppGlobal.DB.IsCreated = False Then Return -2

        Dim sSql As String = String.Empty
        ' The [1], [2] and [3] markers are replaced by plain text substitution. WHERE and ORDER BY
        ' are appended only when their strings are not empty, each on its own line.
        Dim sApart1 As String = "SELECT * FROM [1] " & vbCrLf
        Dim sApart2 As String = "WHERE [2] " & vbCrLf
        Dim sApart3 As String = "ORDER BY [3] " & vbCrLf
        Dim iRecordCount As Integer = -1
        Try
            'コマンド生成
            sSql = sApart1.Replace("[1]", psTable)
            If Not (String.IsNullOrEmpty(psWhere)) Then sSql &= sApart2.Replace("[2]", psWhere)
            If Not (String.IsNullOrEmpty(psOrder)) Then sSql &= sApart3.Replace("[3]", psOrder)
            Dim pDataTable As DataTable = AppGlobal.DB.GetDataTable(sSql)
            '検索にかかった行を取得する
            iRecordCount = pDataTable.Rows.Count
            ' With zero rows pRecord is not assigned, so it keeps whatever value the caller passed
            ' in.
            If iRecordCount > 0 Then pRecord = pDataTable.Rows(0)
            GetDatabaseRecord = iRecordCount
        Catch ex As Exception
            ' The exception is wrapped with the table, condition and order text, and the query
            ' error is kept as its inner exception.
            Throw New Exception("GetDatabaseRecord , TABLE:" & Trim(psTable) & " , WHERE:" & Trim(psWhere) & " , ORDER:" & Trim(psOrder), ex)
        End Try
    End Function
#End Region

#Region "コード変換 及び 表示"
    ''' <summary>
    ''' Each keystroke first trims the text. Text shorter than DigitNumBarcode stops here, so Enter
    ''' does nothing until the full barcode length is reached.
    ''' </summary>
    Private Sub TxtPollsCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtPollsCode.KeyDown
        TxtPollsCode.Text = TxtPollsCode.Text.Trim
        If TxtPollsCode.Text.Length < DigitNumBarcode Then Exit Sub

        'Enter 及び Shift_Enterの押下.
        If ((e.KeyCode = Windows.Forms.Keys.Enter) = True And e.Shift = False) = True Then
            If (TxtPollsCode.Text.Length > 0) Then
                Dim char2Box As ControlBasisTextbox = New ControlBasisTextbox
                Dim strBooks As String = String.Empty
                Dim strPageNo As String = String.Empty
                char2Box.Text = TxtPollsCode.Text
                ' The barcode text is copied into a temporary textbox for CheckBarcodeSearch,
                ' which returns the book and page parts. VB's And evaluates both sides, so the
                ' check always runs. A successful decode with a book part searches in mode 3 with
                ' book and page; otherwise mode 2 runs with no parts.
                If CheckBarcodeSearch(char2Box, strBooks, strPageNo) = True And strBooks.Length > 0 Then
                    searchPerson(3, strBooks, strPageNo)
                Else
                    searchPerson(2, Nothing, Nothing)
                End If
            End If
        End If
    End Sub
    Private Sub PersonNoTextbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PersonNoTextbox.LostFocus
        ' Leaving the field rewrites the person number through flatHead0, so text with any
        ' non-digit character becomes empty and leading zeros are removed.
        PersonNoTextbox.Text = flatHead0(PersonNoTextbox.Text)
    End Sub
    '/// <summary>
    '/// 先頭0の刈り取り処理
    '/// </summary>
    '/// <param name="wText">情報を削りたい文字列</param>
    '/// <returns>削った後の文字列 or 入力値（空文字,非数列,OnlyZero全て String.Empty）</returns>
    Private Function flatHead0(ByVal wText As String) As String
        wText = wText.Trim
        ' The pattern matches any character outside the ASCII digits 0 to 9, so inner spaces and
        ' full-width digits such as "１２" also give String.Empty.
        If Regex.IsMatch(wText, "[^0-9]+") = False And wText <> String.Empty Then
            ' An all-zero string gives "0", not String.Empty. Example: "0012" gives "12", "000"
            ' gives "0", "12a" and "" give String.Empty.
            If wText.TrimStart("0"c) = String.Empty Then
                Return "0"
            Else
                Return wText.TrimStart("0"c)
            End If
        End If
        Return String.Empty
    End Function
    '/// <summary>
    '/// バーコードの変換処理を行う
    '/// </summary>
    '/// <param name="wText">変換を行う示す文字列</param>
    '/// <returns>変換を行ったバーコード</returns>
    Private Function appliBarCodeFormat(ByVal wText As String, ByVal wBarCodeKind As Integer) As String
        ' wBarCodeKind selects which barcode part the text is: 1 book, 2 page, 3 row, 4 sex code,
        ' 5 election date ID. Leading zeros are stripped first, and non-numeric or empty input
        ' returns String.Empty.
        wText = flatHead0(wText)
        If wText = String.Empty Then Return String.Empty

        ' Mstバーコード項目 and Mstバーコード書式 are read in parallel by index. Each entry whose kind matches
        ' wBarCodeKind reformats the number with its own format. If nothing matches, the
        ' zero-stripped text is returned. A digit string beyond the Integer range makes CInt
        ' throw.
        For cnt As Integer = 0 To Mstバーコード項目.Length - 1
            If (Mstバーコード項目(cnt) = BarcodeItemKind.簿冊番号 And wBarCodeKind = 1) = True Then
                wText = AppGlobal.Format.ToStringNumber(CInt(wText), Mstバーコード書式(cnt))
            ElseIf (Mstバーコード項目(cnt) = BarcodeItemKind.頁番号 And wBarCodeKind = 2) = True Then
                wText = AppGlobal.Format.ToStringNumber(CInt(wText), Mstバーコード書式(cnt))
            ElseIf (Mstバーコード項目(cnt) = BarcodeItemKind.行番号 And wBarCodeKind = 3) = True Then
                wText = AppGlobal.Format.ToStringNumber(CInt(wText), Mstバーコード書式(cnt))
            ElseIf (Mstバーコード項目(cnt) = BarcodeItemKind.性別コード And wBarCodeKind = 4) = True Then
                wText = AppGlobal.Format.ToStringNumber(CInt(wText), Mstバーコード書式(cnt))
            ElseIf (Mstバーコード項目(cnt) = BarcodeItemKind.執行日ID And wBarCodeKind = 5) = True Then
                wText = AppGlobal.Format.ToStringNumber(CInt(wText), Mstバーコード書式(cnt))
            End If
        Next

        Return wText
    End Function
#End Region

#Region "イベント関連"
    ''' <summary>
    ''' Text, selection and grid-cell changes from all listed controls go through this one handler.
    ''' </summary>
    Private Sub CtrlChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ExeDateIDTextbox.TextChanged, ListLineTextbox.TextChanged, ListPageTextbox.TextChanged, _
        ListBookTextbox.TextChanged, BirthdayTextBox.TextChanged, NameKanaTextbox.TextChanged, _
        PersonNoTextbox.TextChanged, NameListDivideCombobox.SelectedIndexChanged, _
        PersonInfoDGV.CellValueChanged, ChangeInfoDGV.CellValueChanged, _
        SexCodeTextbox.TextChanged, TxtPollsCode.TextChanged, _
        ExecuteDayCombo.SelectedIndexChanged, ChangePersonDGV.CellValueChanged
        CtrlChangeHandler()
    End Sub
    Private Sub CtrlChangeHandler()
        ' While mbEnableEvent is False, changes neither set the modified flag nor refresh the
        ' view.
        If mbEnableEvent = False Then Exit Sub
        ' The form counts as modified only for users who are not at reader level, and UpdateView
        ' runs either way.
        mbModified = Not AppGlobal.User.IsLevelReader(False)
        UpdateView()
    End Sub
#End Region

#Region "列挙体"
    ''' <summary>
    ''' Column positions in the changed-person grid: the recovery/deletion date and the four
    ''' move-destination address fields, numbered from 0 to 4.
    ''' </summary>
    Enum eChangePerGridNo As Integer
        ReTranseRecoverDay = 0          '復活抹消日
        MoveAddressCode = 1             '異動先住所コード
        MovePostCode = 2                '異動先郵便番号
        MoveAddress1 = 3                '異動先住所１
        MoveAddress2 = 4                '異動先住所２
    End Enum

    ''' <summary>
    ''' Members after PersonNo take consecutive values, so ListDivision is 1, ExCharFlag is 35 and
    ''' Spare1 to Spare4 are 36 to 39. Inserting a member shifts every value after it.
    ''' </summary>
    Enum ePerInfGridNo As Integer
        PersonNo = 0                    '選挙人番号
        ListDivision                    '名簿区分
        ExecuteDay                      '執行日
        KanaName                        '氏名カナ
        KanjiName                       '氏名漢字
        BirthDay                        '生年月日
        ElectAttribute                  '選挙人区分
        HomeDupetyName                  '自治会名（世帯区分名）
        RegistDay                       '登録年月日
        PollCode                        '投票区コード
        Sex                             '性別
        NationalDivision                '国籍（区分）
        BookNo                          '簿冊番号
        PageNo                          '頁番号
        RowNo                           '行
        Barcode                         'バーコード
        AddressCode                     '住所コード
        PostCode                        '郵便番号
        PresentAddress1                 '現行住所１
        PresentAddress2                 '現行住所２
        TranseReportDay                 '異動届出年月日
        TranseDay                       '異動日
        ExAddressCode                   '異動先住所コード
        ExPostCode                      '異動先郵便番号
        ExAddress1                      '異動先住所１
        ExAddress2                      '異動先住所２
        PopularKanaName                 'よみカナ
        PopularKanjiName                'よみ漢字
        HouseCode                       '続柄
        FamilyNurturer                  '世帯主名
        OverseaElectNo                  '在外選挙人番号
        OverseaElectPath                '在外選挙人名簿登録告示
        QualifiDivision                 '資格区分（１号２号）
        CorrectDay                      '修正年月日
        CorrectReason                   '修正理由
        ExCharFlag                      '例外文字フラグ
        'Spare
        Spare1
        Spare2
        Spare3
        Spare4
    End Enum
#End Region
End Class
