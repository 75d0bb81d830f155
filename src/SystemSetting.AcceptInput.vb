' Reads and writes a set of SystemSetting options that live as rows of a shared general table,
' each row identified by an ID plus a CodeI number, and for two color rows also by CodeS. Each
' option has a reader that looks up its row in an in-memory DataTable and stores the converted
' DataI or DataS value in element (1) of the option's field. Each option also has a writer that
' turns that element back into SQL literal text and passes the update and insert statements to
' ExecuteSql, together with the shared command array and retry count. When no row is found, a
' reader leaves the field untouched. Option Compare Text makes string comparisons
' case-insensitive, and Option Strict Off allows the IIf Object results and the implicit
' conversions used below.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class SystemSetting
    Inherits SettingBasis
#Region "海外者の取り込み方法"
    ''' <summary>
    ''' Saves mAcceptOversea(1) under ID 'WKU00' and CodeI 16, and returns the Boolean that
    ''' ExecuteSql reports.
    ''' </summary>
    Private Function setAcceptOversea(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        ' The filter uses the same ID and CodeI values placed in valueString(0) and (1), so the
        ' update text and the insert text address one and the same row.
        strWhere = "[ID]='WKU00' AND [CodeI]=16"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        ' Every entry is already SQL literal text: the ID keeps its single quotes and CodeI is a
        ' bare number, so the statement builders can splice them in unchanged.
        valueString(0) = "'WKU00'"
        valueString(1) = "16"
        valueString(2) = CStr(mAcceptOversea(1))

        ' ExecuteSql receives both an UPDATE text limited by strWhere and an INSERT text built
        ' from the same column/value pairs; its result becomes this method's return value.
        setAcceptOversea = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "パスワード付きZIPの使用"
    ''' <summary>
    ''' Loads the ZIP mode from row 'WKU00'/17 and maps the stored DataI number onto
    ''' UsePasswordZipKind.
    ''' </summary>
    Private Sub getUsePasswordZip(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=17")
        If (row.Length > 0) Then
            ' This call passes 0 as a second argument to GetInteger, unlike the other readers. For
            ' example, DataI 1 gives PasswordZip and DataI 2 gives Encryption.
            Select Case GetInteger(row(0)("DataI"), 0)
                Case 1
                    mUsePasswordZip(1) = UsePasswordZipKind.PasswordZip
                Case 2
                    mUsePasswordZip(1) = UsePasswordZipKind.Encryption
                ' Every other number, including 0, selects MDB, so an unexpected value still
                ' leaves a defined mode.
                Case Else
                    mUsePasswordZip(1) = UsePasswordZipKind.MDB
            End Select
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mUsePasswordZip(1) back to row 'WKU00'/17 in the same update-or-insert form as the
    ''' other writers.
    ''' </summary>
    Private Function setUsePasswordZip(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=17"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "17"
        ' CStr of an enum value yields its underlying number. The reader only restores PasswordZip
        ' or Encryption if those members keep the numbers 1 and 2 that its Select Case tests.
        valueString(2) = CStr(mUsePasswordZip(1))

        setUsePasswordZip = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "バーコード数のカウント許可"
    ''' <summary>
    ''' Loads a Boolean from row 'WKU00'/18. Only a DataI of exactly 1 gives True.
    ''' </summary>
    Private Sub getBarcodeCount(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=18")
        If (row.Length > 0) Then
            ' DataI 0 or 2 both read as False. A missing row keeps whatever mBarcodeCount(1)
            ' already held.
            mBarcodeCount(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Persists mBarcodeCount(1) to row 'WKU00'/18 as DataI 1 or 0.
    ''' </summary>
    Private Function setBarcodeCount(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=18"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "18"
        ' With Option Strict Off, IIf returns an Object, and CStr turns it into "1" or "0". These
        ' are the two values the reader's "= 1" test tells apart.
        valueString(2) = CStr(IIf(mBarcodeCount(1), "1", "0"))

        setBarcodeCount = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "選挙人名簿一覧の表示"
    ''' <summary>
    ''' Same Boolean pattern as the previous flag, using row 'WKU00'/19.
    ''' </summary>
    Private Sub getSearchElectorList(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=19")
        If (row.Length > 0) Then
            mSearchElectorList(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mSearchElectorList(1) to row 'WKU00'/19 as 1 for True and 0 for False.
    ''' </summary>
    Private Function setSearchElectorList(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=19"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "19"
        valueString(2) = CStr(IIf(mSearchElectorList(1), "1", "0"))

        setSearchElectorList = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "修正コマンドの出力パス選択"
    ''' <summary>
    ''' Unlike the flag readers, this one takes text from the DataS column of row 'WKU00'/20 rather
    ''' than a number from DataI.
    ''' </summary>
    Private Sub getRevisionPath(ByRef tblGeneral As DataTable)
        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=20")
        If (row.Length > 0) Then
            mRevisionPath(1) = GetString(row(0)("DataS"))
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Saves mRevisionPath(1) into DataS of row 'WKU00'/20. Because it writes DataS, the column
    ''' list differs from the DataI writers.
    ''' </summary>
    Private Function setRevisionPath(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=20"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataS"

        valueString(0) = "'WKU00'"
        valueString(1) = "20"
        ' No quotes are added around this value, unlike the color writers. The text returned by
        ' GetSqlStringValue therefore goes into the statement exactly as returned.
        valueString(2) = GetSqlStringValue(mRevisionPath(1))

        setRevisionPath = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "自動復元選択"
    ''' <summary>
    ''' Boolean flag kept in DataI of row 'WKU00'/21. The value 1 means True, and any other value or
    ''' a missing row does not set it.
    ''' </summary>
    Private Sub getAutoRestor(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=21")
        If (row.Length > 0) Then
            mAutoRestor(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mAutoRestor(1) to row 'WKU00'/21 as 1 or 0 through the shared ExecuteSql path.
    ''' </summary>
    Private Function setAutoRestor(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=21"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "21"
        valueString(2) = CStr(IIf(mAutoRestor(1), "1", "0"))

        setAutoRestor = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "受付台帳、一通でも表示"
    ''' <summary>
    ''' Delegates to the shared getFromGeneral helper with ID text "'WKU00'" (quotes included) and
    ''' code "22", instead of building its own DataTable filter.
    ''' </summary>
    Private Sub getAcceptShowSingle(ByRef tblGeneral As DataTable)

        getFromGeneral(tblGeneral, "'WKU00'", "22", mAcceptShowSingle(1))
    End Sub
    ''' <summary>
    ''' Delegates the write of row 'WKU00'/22 to setToGeneral and returns its result. The ID and
    ''' code are passed as literal text, just as the hand-built writers use them.
    ''' </summary>
    Private Function setAcceptShowSingle(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        setAcceptShowSingle = setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU00'", "22", mAcceptShowSingle(1))
    End Function
#End Region
#Region "基本入力色-男"
    ''' <summary>
    ''' Loads a color from DataS of the row with ID 'WKU00', CodeI 23 and CodeS '1'. CodeI 23 is
    ''' shared with the second color, which uses CodeS '2'.
    ''' </summary>
    Private Sub getPersonalColorM(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        ' CStr(1) produces "1", so the filter reads [CodeS]='1'. Leaving out the CodeS term would
        ' match both color rows, and row(0) could then be the wrong one.
        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=23 AND [CodeS]='" & CStr(1) & "'")
        If (row.Length > 0) Then
            mPersonalColorM(1) = GetColor(row(0)("DataS"))
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Saves mPersonalColorM(1) to the CodeI 23 / CodeS '1' row. Four key and data columns are used
    ''' here because CodeS is part of the key.
    ''' </summary>
    Private Function setPersonalColorM(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim strCodeS As String
        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        ' strCodeS is built once with its quotes and reused in both the filter and the values.
        ' This keeps the updated row and the inserted row keyed identically.
        strCodeS = "'" & CStr(1) & "'"
        strWhere = "[ID]='WKU00' AND [CodeI]=23 AND [CodeS]=" & strCodeS

        ReDim columnName(3)
        ReDim valueString(3)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "CodeS"
        columnName(3) = "DataS"

        valueString(0) = "'WKU00'"
        valueString(1) = "23"
        valueString(2) = strCodeS
        ' The text returned by GetSqlColorValue is wrapped in single quotes here. DataS therefore
        ' receives it as a string literal, and GetColor later converts it back.
        valueString(3) = "'" & GetSqlColorValue(mPersonalColorM(1)) & "'"

        setPersonalColorM = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "基本入力色-女"
    ''' <summary>
    ''' Counterpart of the first color reader, selecting CodeS '2' under the same CodeI 23.
    ''' </summary>
    Private Sub getPersonalColorF(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=23 AND [CodeS]='" & CStr(2) & "'")
        If (row.Length > 0) Then
            mPersonalColorF(1) = GetColor(row(0)("DataS"))
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mPersonalColorF(1) to the CodeI 23 / CodeS '2' row. Changing strCodeS to '1' would
    ''' overwrite the other color.
    ''' </summary>
    Private Function setPersonalColorF(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim strCodeS As String
        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strCodeS = "'" & CStr(2) & "'"
        strWhere = "[ID]='WKU00' AND [CodeI]=23 AND [CodeS]=" & strCodeS

        ReDim columnName(3)
        ReDim valueString(3)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "CodeS"
        columnName(3) = "DataS"

        valueString(0) = "'WKU00'"
        valueString(1) = "23"
        valueString(2) = strCodeS
        valueString(3) = "'" & GetSqlColorValue(mPersonalColorF(1)) & "'"

        setPersonalColorF = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "代理人名簿を使う"
    ''' <summary>
    ''' Boolean flag in DataI of row 'WKU00'/25. It is True only when the stored value is exactly 1.
    ''' </summary>
    Private Sub getAcceptDeputyByList(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=25")
        If (row.Length > 0) Then
            mAcceptDeputyByList(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Persists mAcceptDeputyByList(1) as 1 or 0 in row 'WKU00'/25.
    ''' </summary>
    Private Function setAcceptDeputyByList(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=25"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "25"
        valueString(2) = CStr(IIf(mAcceptDeputyByList(1), "1", "0"))

        setAcceptDeputyByList = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "選挙人名簿の更新、４ヶ月で更新"
    ''' <summary>
    ''' Boolean flag in DataI of row 'WKU00'/26. It is read the same way as the other 1/0 flags.
    ''' </summary>
    Private Sub getFourMonthsByList(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=26")
        If (row.Length > 0) Then
            mFourMonthsByList(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Persists mFourMonthsByList(1) to row 'WKU00'/26. Its CodeI in strWhere and in valueString(1)
    ''' must stay equal.
    ''' </summary>
    Private Function setFourMonthsByList(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=26"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "26"
        valueString(2) = CStr(IIf(mFourMonthsByList(1), "1", "0"))

        setFourMonthsByList = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "代理人の入力、共通部分をコピー"
    ''' <summary>
    ''' Boolean flag in DataI of row 'WKU00'/27. An absent row leaves the current value of
    ''' mAcceptDeputySetCommon(1) in place.
    ''' </summary>
    Private Sub getAcceptDeputySetCommon(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=27")
        If (row.Length > 0) Then
            mAcceptDeputySetCommon(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mAcceptDeputySetCommon(1) as 1 or 0 to row 'WKU00'/27.
    ''' </summary>
    Private Function setAcceptDeputySetCommon(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]='WKU00' AND [CodeI]=27"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = "'WKU00'"
        valueString(1) = "27"
        valueString(2) = CStr(IIf(mAcceptDeputySetCommon(1), "1", "0"))

        setAcceptDeputySetCommon = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "優先規定を「当日中」にする"
    ''' <summary>
    ''' Reads code 28 under 'WKU00' through getFromGeneral. The conversion rules are those of that
    ''' helper.
    ''' </summary>
    Private Sub getYukenInExecutionDay(ByRef tblGeneral As DataTable)

        getFromGeneral(tblGeneral, "'WKU00'", "28", mYukenInExecutionDay(1))
    End Sub
    ''' <summary>
    ''' Saves code 28 through setToGeneral, passing along the caller's commands and retry count.
    ''' </summary>
    Private Function setYukenInExecutionDay(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        setYukenInExecutionDay = setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU00'", "28", mYukenInExecutionDay(1))
    End Function
#End Region
#Region "投票区、平成○○年×月○日版対応"
    ''' <summary>
    ''' Reads code 30 under 'WKU00' through getFromGeneral.
    ''' </summary>
    Private Sub getAcceptShowOfficialAddress(ByRef tblGeneral As DataTable)

        getFromGeneral(tblGeneral, "'WKU00'", "30", mAcceptShowOfficialAddress(1))
    End Sub
    ''' <summary>
    ''' Saves code 30 through setToGeneral.
    ''' </summary>
    Private Function setAcceptShowOfficialAddress(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        setAcceptShowOfficialAddress = setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU00'", "30", mAcceptShowOfficialAddress(1))
    End Function
#End Region
#Region "受付台帳入力自動クリア選択"
    ''' <summary>
    ''' From here on, rows are keyed by WKUn0 instead of the literal 'WKU00'. WKUn0 is concatenated
    ''' into the filter without added quotes, so its text must already be a quoted SQL/DataTable
    ''' literal.
    ''' </summary>
    Private Sub getAcceptClear(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=0")
        If (row.Length > 0) Then
            ' A stored 1 maps to KANA and 2 maps to BIRTHDAY. Any other number falls through to
            ' NONE.
            Select Case GetInteger(row(0)("DataI"))
                Case 1
                    mAcceptClear(1) = AcceptClearKind.KANA
                Case 2
                    mAcceptClear(1) = AcceptClearKind.BIRTHDAY
                Case Else
                    mAcceptClear(1) = AcceptClearKind.NONE
            End Select
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mAcceptClear(1) to the WKUn0 row with CodeI 0.
    ''' </summary>
    Private Function setAcceptClear(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]=" & WKUn0 & " AND [CodeI]=0"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        ' WKUn0 goes into the value list exactly as it is used in strWhere. This only works
        ' because it already carries its own quotes.
        valueString(0) = WKUn0
        valueString(1) = "0"
        ' CStr of the enum writes its underlying number. The reader only restores KANA and
        ' BIRTHDAY while those members are numbered 1 and 2.
        valueString(2) = CStr(mAcceptClear(1))

        setAcceptClear = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "受付台帳登録、検索件数"
    ''' <summary>
    ''' Loads a count from the WKUn0 row with CodeI 1 and clamps negatives. For example, a stored -5
    ''' becomes 0, while a stored 50 stays 50.
    ''' </summary>
    Private Sub getAcceptSearchMax(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=1")
        If (row.Length > 0) Then
            mAcceptSearchMax(1) = GetInteger(row(0)("DataI"))
            If (mAcceptSearchMax(1) < 0) Then
                mAcceptSearchMax(1) = 0
            End If
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mAcceptSearchMax(1) to the WKUn0 row with CodeI 1.
    ''' </summary>
    Private Function setAcceptSearchMax(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]=" & WKUn0 & " AND [CodeI]=1"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = WKUn0
        valueString(1) = "1"
        ' The value is written without the reader's clamp. A negative number can therefore be
        ' stored, but it reads back as 0.
        valueString(2) = CStr(mAcceptSearchMax(1))

        setAcceptSearchMax = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "受付台帳入力時のカナ表現"
    ''' <summary>
    ''' Reads the kana mode from the WKUn0 row with CodeI 2. Only 1 selects HIRAGANA; every other
    ''' value, including 0, selects KANAHALF.
    ''' </summary>
    Private Sub getAcceptKanaText(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=2")
        If (row.Length > 0) Then
            Select Case GetInteger(row(0)("DataI"))
                Case 1
                    mAcceptKanaText(1) = AcceptKanaTextKind.HIRAGANA
                Case Else
                    mAcceptKanaText(1) = AcceptKanaTextKind.KANAHALF
            End Select
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mAcceptKanaText(1) to the WKUn0 row with CodeI 2.
    ''' </summary>
    Private Function setAcceptKanaText(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]=" & WKUn0 & " AND [CodeI]=2"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = WKUn0
        valueString(1) = "2"
        ' The enum is stored as its number. The reader recognises only 1 (HIRAGANA) and maps
        ' everything else to KANAHALF.
        valueString(2) = CStr(mAcceptKanaText(1))

        setAcceptKanaText = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "受付台帳代理人が必要か確認"
    ''' <summary>
    ''' Boolean flag in DataI of the WKUn0 row with CodeI 3. It is True only when the value is
    ''' exactly 1.
    ''' </summary>
    Private Sub getAcceptNeedDeputy(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=3")
        If (row.Length > 0) Then
            mAcceptNeedDeputy(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Persists mAcceptNeedDeputy(1) as 1 or 0 under the WKUn0 key and CodeI 3.
    ''' </summary>
    Private Function setAcceptNeedDeputy(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]=" & WKUn0 & " AND [CodeI]=3"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = WKUn0
        valueString(1) = "3"
        valueString(2) = CStr(IIf(mAcceptNeedDeputy(1), "1", "0"))

        setAcceptNeedDeputy = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "受付台帳立証書面"
    ''' <summary>
    ''' Boolean flag in DataI of the WKUn0 row with CodeI 9. Codes under this ID are not
    ''' consecutive, so the number is tied to this option and not to its order in the file.
    ''' </summary>
    Private Sub getAcceptNeedWitness(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=9")
        If (row.Length > 0) Then
            mAcceptNeedWitness(1) = CBool(GetInteger(row(0)("DataI")) = 1)
        End If
        row = Nothing
    End Sub
    ''' <summary>
    ''' Writes mAcceptNeedWitness(1) as 1 or 0 to the WKUn0 row with CodeI 9.
    ''' </summary>
    Private Function setAcceptNeedWitness(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim columnName() As String
        Dim valueString() As String
        Dim strWhere As String

        strWhere = "[ID]=" & WKUn0 & " AND [CodeI]=9"

        ReDim columnName(2)
        ReDim valueString(2)
        columnName(0) = "ID"
        columnName(1) = "CodeI"
        columnName(2) = "DataI"

        valueString(0) = WKUn0
        valueString(1) = "9"
        valueString(2) = CStr(IIf(mAcceptNeedWitness(1), "1", "0"))

        setAcceptNeedWitness = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(columnName, valueString, strWhere), GetSqlTextForInsertG(columnName, valueString), Nothing)
        columnName = Nothing
        valueString = Nothing
    End Function
#End Region
#Region "受付台帳履歴の数"
    ''' <summary>
    ''' Loads a count from the WKUn0 row with CodeI 4, using the same clamp as the search limit. For
    ''' example, a stored -1 reads as 0 and a stored 10 stays 10.
    ''' </summary>
    Private Sub getAcceptHistoryCount(ByRef tblGeneral As DataTable)

        Dim row() As DataRow

        row = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=4")
        If (row.Length > 0) Then
            ' If no row exists, this assignment and the clamp are both skipped, and
            ' mAcceptHistoryCount(1) keeps its earlier value.
            mAcceptHistoryCount(1) = GetInteger(row(0)("DataI"))
            If (mAcceptHistoryCount(1) < 0) Then
                mAcceptHistoryCount(1) = 0
            End If
        End If
        row = Nothing
    End Sub

#End Region


End Class
