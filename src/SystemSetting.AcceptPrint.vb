' Reads and writes a group of acceptance, printing and division settings for SystemSetting. Each
' setting is one row of a general key table, identified by an ID group and a CodeI number, with
' its value in DataI (integer) or DataS (text). Each get method filters an already loaded
' DataTable for its row and copies the value into element 1 of the matching m-prefixed array only
' when a row exists, so a missing row leaves the current value untouched. Each set method turns
' element 1 back into a SQL value, builds an update statement keyed by the same filter plus an
' insert statement with the same fields, and passes both, with the command array and retry count,
' to ExecuteSql, returning its result. A get and set pair must share the same ID and CodeI for a
' saved value to read back.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class SystemSetting
	Inherits SettingBasis
	
#Region " Kiểm soát thao tác tại mức đơn vị "
	
	''' <summary>
	''' Only a DataI of exactly 1 turns this flag on; 0, 2 or any other number read back as False.
	''' If the table held duplicate rows for this key, only the first match returned by Select is
	''' used.
	''' </summary>
	Private Sub getAcceptUnitAction(ByRef tblGeneral As DataTable)
		Dim rowResults() As DataRow
		' The filter uses DataTable expression syntax, so the ID is compared as quoted text and
		' CodeI as a number.
		rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=100")
		If rowResults.Length > 0 Then
			mAcceptUnitAction(1) = (GetInteger(rowResults(0)("DataI")) = 1)
		End If
		rowResults = Nothing
	End Sub
	''' <summary>
	''' Writes only element 1 of mAcceptUnitAction. The same WHERE text the getter uses for row
	''' selection becomes the update condition, so both methods address the WKU10/100 row.
	''' </summary>
	Private Function setAcceptUnitAction(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
		Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=100"
		Dim strDataFields() As String = {"ID", "CodeI", "DataI"}
		' IIf returns Object, and Option Strict Off lets it convert to String here. The ID carries
		' its own single quotes because these values are used as SQL text, while CodeI and DataI
		' are bare numbers.
		Dim strDataValues() As String = {"'WKU10'", "100", IIf(mAcceptUnitAction(1), "1", "0")}
		Dim res As Boolean
		' Both the update and insert texts are built before the call; which one runs, and how the
		' retry count is applied, is decided inside ExecuteSql.
		res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
		' Clearing the local arrays only drops references; the result has already been captured in
		' res.
		strDataFields = Nothing
		strDataValues = Nothing
		Return res
	End Function
	
#End Region

#Region " Được in được hai loại nhãn hồ sơ "
	
	''' <summary>
	''' Row 101 packs two flags into one integer: bit value 2 for the send label and 4 for the
	''' address label. For example, DataI 6 sets both, 4 sets only the address label, and 1 or 0
	''' sets neither.
	''' </summary>
	Private Sub getAcceptPrintLabel(ByRef tblGeneral As DataTable)
		Dim rowResults() As DataRow
		rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=101")
		If rowResults.Length > 0 Then
			Dim intDataI As Integer = GetInteger(rowResults(0)("DataI"), 0)
			mAcceptPrintSendLabel(1) = ((intDataI And 2) = 2)
			mAcceptPrintAddressLabel(1) = ((intDataI And 4) = 4)
		End If
		rowResults = Nothing
	End Sub
	''' <summary>
	''' Rebuilds the bitmask from the two flags: both True gives 6, send only gives 2, address only
	''' gives 4, neither gives 0. Because the mask starts at 0 rather than the stored DataI, any
	''' other bits in the old value are not kept on save.
	''' </summary>
	Private Function setAcceptPrintLabel(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
		Dim intParam As Integer = 0
		If mAcceptPrintSendLabel(1) Then intParam = intParam Or 2
		If mAcceptPrintAddressLabel(1) Then intParam = intParam Or 4
		Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=101"
		Dim strDataFields() As String = {"ID", "CodeI", "DataI"}
		Dim strDataValues() As String = {"'WKU10'", "101", intParam.ToString}
		Dim res As Boolean
		res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
		strDataFields = Nothing
		strDataValues = Nothing
		Return res
	End Function
	
	''' <summary>
	''' Unlike the unit-action reader, any nonzero DataI counts as True here. The setter writes only
	''' 1 or 0, so values it saved read back the same under either rule.
	''' </summary>
	Private Sub getAcceptPrintCertificateHome(ByRef tblGeneral As DataTable)
		Dim rowResults() As DataRow
		rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=102")
		If rowResults.Length > 0 Then
			mAcceptPrintCertificateHome(1) = (GetInteger(rowResults(0)("DataI")) <> 0)
		End If
		rowResults = Nothing
	End Sub
	Private Function setAcceptPrintCertificateHome(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
		Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=102"
		Dim strDataFields() As String = {"ID", "CodeI", "DataI"}
		Dim strDataValues() As String = {"'WKU10'", "102", IIf(mAcceptPrintCertificateHome(1), "1", "0")}
		Dim res As Boolean
		res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
		strDataFields = Nothing
		strDataValues = Nothing
		Return res
	End Function
	
#End Region

#Region " Các thiết lập thêm "

    ''' <summary>
    ''' CodeI 103 is read with the exact-1 rule, so a stored 2 would read as False even though the
    ''' nonzero readers in this class would treat it as True.
    ''' </summary>
    Private Sub getAcceptReasonEnterAction(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=103")
        If rowResults.Length > 0 Then
            mAcceptReasonEnterAction(1) = (GetInteger(rowResults(0)("DataI")) = 1)
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' Mirror of getAcceptReasonEnterAction; writes 1 or 0 to the same WKU10/103 row through the
    ''' shared update and insert pair.
    ''' </summary>
    Private Function setAcceptReasonEnterAction(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=103"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "103", IIf(mAcceptReasonEnterAction(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' CodeI 104 is another single flag where only DataI equal to 1 means True.
    ''' </summary>
    Private Sub getAcceptUseCountPrint(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=104")
        If rowResults.Length > 0 Then
            mAcceptUseCountPrint(1) = (GetInteger(rowResults(0)("DataI")) = 1)
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' Saves the 104 flag as 1 or 0, keyed by the same filter text the getter selects with.
    ''' </summary>
    Private Function setAcceptUseCountPrint(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=104"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "104", IIf(mAcceptUseCountPrint(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' CodeI 105 and 106 hold two separate flags, each with the exact-1 rule and each written back
    ''' by its own setter, rather than being packed like row 101.
    ''' </summary>
    Private Sub getPrintOathButtonBefore(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=105")
        If rowResults.Length > 0 Then
            mPrintOathButtonBefore(1) = (GetInteger(rowResults(0)("DataI")) = 1)
        End If
        rowResults = Nothing
    End Sub
    Private Function setPrintOathButtonBefore(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=105"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "105", IIf(mPrintOathButtonBefore(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Reads the CodeI 106 flag; a missing row keeps whatever mPrintOathButtonAbsent(1) already
    ''' held.
    ''' </summary>
    Private Sub getPrintOathButtonAbsent(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=106")
        If rowResults.Length > 0 Then
            mPrintOathButtonAbsent(1) = (GetInteger(rowResults(0)("DataI")) = 1)
        End If
        rowResults = Nothing
    End Sub
    Private Function setPrintOathButtonAbsent(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=106"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "106", IIf(mPrintOathButtonAbsent(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' CodeI 110 uses the same two-bit packing as row 101: value 2 maps to mDivideDefaultAll and 4
    ''' to mDivideDefaultDouble. A DataI of 6 turns both on, and 2 turns on only the first.
    ''' </summary>
    Private Sub getDivideDefault(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=110")
        If rowResults.Length > 0 Then
            Dim intDataI As Integer = GetInteger(rowResults(0)("DataI"), 0)
            mDivideDefaultAll(1) = ((intDataI And 2) = 2)
            mDivideDefaultDouble(1) = ((intDataI And 4) = 4)
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' The mask is rebuilt from zero. For example, All True and Double False stores 2, and both
    ''' False stores 0.
    ''' </summary>
    Private Function setDivideDefault(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim intParam As Integer = 0
        If mDivideDefaultAll(1) Then intParam = intParam Or 2
        If mDivideDefaultDouble(1) Then intParam = intParam Or 4

        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=110"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "110", intParam.ToString}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' This text setting is read from DataS under the WKU00 group at CodeI 29, not from WKU10 like
    ''' its neighbours. Its setter must keep the same key, or the saved name would not be found on
    ''' the next read.
    ''' </summary>
    Private Sub getDivideDefaultName1(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=29")
        If rowResults.Length > 0 Then
            mDivideDefaultName1(1) = GetString(rowResults(0)("DataS"))
        End If
        rowResults = Nothing
    End Sub
    Private Function setDivideDefaultName1(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU00' AND [CodeI]=29"
        Dim strDataFields As String() = {"ID", "CodeI", "DataS"}
        ' GetSqlStringValue gives the name its SQL text form for the value list, matching how the
        ' ID is already supplied as a quoted literal.
        Dim strDataValues As String() = {"'WKU00'", "29", GetSqlStringValue(mDivideDefaultName1(1))}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' The second default name lives in WKU10 at CodeI 112 and is read as text from DataS.
    ''' </summary>
    Private Sub getDivideDefaultName2(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=112")
        If rowResults.Length > 0 Then
            mDivideDefaultName2(1) = GetString(rowResults(0)("DataS"))
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' Writes the name to DataS, so the field list names DataS instead of DataI.
    ''' </summary>
    Private Function setDivideDefaultName2(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=112"
        Dim strDataFields As String() = {"ID", "CodeI", "DataS"}
        Dim strDataValues As String() = {"'WKU10'", "112", GetSqlStringValue(mDivideDefaultName2(1))}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' CodeI 113 and 114 are plain 1 or 0 flags; only exactly 1 reads as True.
    ''' </summary>
    Private Sub getAcceptBefAgeBefore(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=113")
        If rowResults.Length > 0 Then
            mAcceptBefAgeBefore(1) = (GetInteger(rowResults(0)("DataI")) = 1)
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' Stores 1 or 0 for CodeI 113 so the getter's exact-1 test reads it back unchanged.
    ''' </summary>
    Private Function setAcceptBefAgeBefore(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=113"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "113", IIf(mAcceptBefAgeBefore(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Reads the CodeI 114 flag with the same exact-1 rule as 113.
    ''' </summary>
    Private Sub getAcceptAftAgeAbsent(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=114")
        If rowResults.Length > 0 Then
            mAcceptAftAgeAbsent(1) = (GetInteger(rowResults(0)("DataI")) = 1)
        End If
        rowResults = Nothing
    End Sub
    Private Function setAcceptAftAgeAbsent(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=114"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "114", IIf(mAcceptAftAgeAbsent(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    'Ghi phiếu lưu trú
    Private Sub getAcceptPrintSendStay(ByRef tblGeneral As DataTable)
        ' CodeI 115 to 117 are three independent flags read with the nonzero rule, each kept in
        ' its own row rather than packed into bits.
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=115")
        If rowResults.Length > 0 Then
            mAcceptPrintSendStay(1) = (GetInteger(rowResults(0)("DataI")) <> 0)
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' Writes 1 or 0 for CodeI 115; any nonzero value written elsewhere would still read as True.
    ''' </summary>
    Private Function setAcceptPrintSendStay(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=115"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "115", IIf(mAcceptPrintSendStay(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    'Ghi theo đơn vị cấp
    Private Sub getAcceptPrintSendInstitution(ByRef tblGeneral As DataTable)
        ' Reads CodeI 116; a nonzero DataI counts as True.
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=116")
        If rowResults.Length > 0 Then
            mAcceptPrintSendInstitution(1) = (GetInteger(rowResults(0)("DataI")) <> 0)
        End If
        rowResults = Nothing
    End Sub
    Private Function setAcceptPrintSendInstitution(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=116"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "116", IIf(mAcceptPrintSendInstitution(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    'Ghi theo bưu điện
    Private Sub getAcceptPrintSendPost(ByRef tblGeneral As DataTable)
        ' Reads CodeI 117; a nonzero DataI counts as True.
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=117")
        If rowResults.Length > 0 Then
            mAcceptPrintSendPost(1) = (GetInteger(rowResults(0)("DataI")) <> 0)
        End If
        rowResults = Nothing
    End Sub
    Private Function setAcceptPrintSendPost(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=117"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "117", IIf(mAcceptPrintSendPost(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    Private Sub getShowPersonNumberBefore(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        ' WKUn0 is placed into the filter as is, with no quotes added, so it must already hold the
        ' quoted ID text that the other methods write out literally.
        rowResults = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=118")
        If rowResults.Length > 0 Then
            mShowPersonNumberBefore(1) = (GetInteger(rowResults(0)("DataI")) <> 0)
        End If
        rowResults = Nothing
    End Sub
    Private Function setShowPersonNumberBefore(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        ' The update condition is built from the same WKUn0 text as the getter's filter, so
        ' reading and writing always target the same row.
        Dim hstWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=118"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        ' WKUn0 takes the place of the quoted literal used by the other setters, so the ID written
        ' and the ID filtered on come from one value.
        Dim strDataValues As String() = {WKUn0, "118", IIf(mShowPersonNumberBefore(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' CodeI 119 is read with the nonzero rule: any stored value other than 0 turns the flag on.
    ''' </summary>
    Private Sub getEnforceInstiTrans(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=119")
        If rowResults.Length > 0 Then
            mEnforceInstiTrans(1) = (GetInteger(rowResults(0)("DataI")) <> 0)
        End If
        rowResults = Nothing
    End Sub
    ''' <summary>
    ''' Writes 1 or 0 for CodeI 119 through the shared update and insert pair.
    ''' </summary>
    Private Function setEnforceInstiTrans(ByRef strComputerName As String, ByRef dbCommand As System.Data.Common.DbCommand(), ByRef intRetryCount As Integer) As Boolean
        Dim hstWhere As String = "[ID]='WKU10' AND [CodeI]=119"
        Dim strDataFields As String() = {"ID", "CodeI", "DataI"}
        Dim strDataValues As String() = {"'WKU10'", "119", IIf(mEnforceInstiTrans(1), "1", "0")}
        Dim res As Boolean
        res = ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateG(strDataFields, strDataValues, hstWhere), GetSqlTextForInsertG(strDataFields, strDataValues), Nothing)
        strDataFields = Nothing
        strDataValues = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Reads a text value from DataS of the WKU10/120 row; if the row is absent,
    ''' mDivRequestVersion(1) keeps its previous value.
    ''' </summary>
    Private Sub getDivRequestVersion(ByRef tblGeneral As DataTable)
        Dim rowResults As DataRow()
        rowResults = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=120")
        If rowResults.Length > 0 Then
            mDivRequestVersion(1) = GetString(rowResults(0)("DataS"))
        End If
        rowResults = Nothing
    End Sub

#End Region

End Class
