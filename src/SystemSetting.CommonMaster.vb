Option Compare Text

Imports System.Data.Common

Partial Public Class SystemSetting
    Inherits SettingBasis

#Region "属性"
#Region "WKU10 共通マスタ"

#End Region

#End Region


#Region "各型の設定値の取得"
#Region "WKU10　共通マスタ"
    ''' <summary>
    ''' Saves element 1 of mDivRequestVersion under CodeI 120 into the text column DataS, not into
    ''' the integer column DataI used by the rest of this region. The value goes through
    ''' GetSqlStringValue before it is spliced into the value lists. The ID arrives as a literal
    ''' that already carries its single quotes, and the code arrives as bare digits. The Boolean
    ''' from ExecuteSql is handed back unchanged.
    ''' </summary>
    Private Function setDivRequestVersion(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The update and the insert are built from the same column list and values, in line with
        ' the update-or-insert save of each setting. When editing, keep the columns, the values
        ' and the CodeI in the WHERE clause in step in all three places.
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataS"}, _
                                        {"'WKU10'", "120", GetSqlStringValue(mDivRequestVersion(1))}, _
                                        "[ID]='WKU10' AND [CodeI]=120"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataS"}, _
                                        {"'WKU10'", "120", GetSqlStringValue(mDivRequestVersion(1))}), _
                Nothing)
        ' No retry or rollback happens at this level. intRetryCount is only forwarded to
        ' ExecuteSql, so any reaction to a False result belongs to whatever calls this setter.
        Return result
    End Function
    ''' <summary>
    ''' Loads the link kind for the other database from DataI under CodeI 121 into element 1 of
    ''' mLinkOtherDB. Example: a row with DataI 2 sets the element to ACT, and a row with DataI 7
    ''' sets it to NONE. Only element 1 of the field array is read or written here, as in every
    ''' getter and setter in this file.
    ''' </summary>
    Private Sub getLinkOtherDB(ByRef tblGeneral As DataTable)
        ' DataTable.Select filters the rows already held in the table in memory, so this getter
        ' makes no database call.
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=121")
        ' With no matching row, the field keeps whatever it already held, because the load never
        ' resets it. If several rows share this ID and CodeI, only the first one returned is used.
        If rows.Length > 0 Then
            ' Only 1 and 2 map to ETOS and ACT. Any other stored number, including 0, loads as
            ' NONE. The next save then writes NONE's integer, so an unknown code in the table is
            ' overwritten.
            Select Case GetInteger(rows(0)("DataI"), 0)
                ' The cases compare the integer that GetInteger returns. This call passes 0 as a
                ' second argument, while the flag getters below pass only the cell.
                Case 1
                    Me.mLinkOtherDB(1) = LinkOtherDBKind.ETOS
                Case 2
                    Me.mLinkOtherDB(1) = LinkOtherDBKind.ACT
                Case Else
                    Me.mLinkOtherDB(1) = LinkOtherDBKind.NONE
            End Select
        End If
    End Sub
    ''' <summary>
    ''' This writes the enum's underlying integer. The 1 and 2 mapping in getLinkOtherDB only
    ''' survives a load and save while ETOS and ACT keep those values.
    ''' </summary>
    Private Function setLinkOtherDB(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The column list and WHERE clause have the same shape as the flag setters, but the value
        ' is the enum cast with CInt and turned into text. Whichever LinkOtherDBKind member is
        ' held goes into both value lists as its number, for example "2" while ACT has the value
        ' 2.
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "121", CInt(Me.mLinkOtherDB(1)).ToString}, _
                                        "[ID]='WKU10' AND [CodeI]=121"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "121", CInt(Me.mLinkOtherDB(1)).ToString}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Each get and set pair below shares one CodeI. The getter's filter, the setter's WHERE clause
    ''' and both value lists must name the same code. Otherwise a load reads one row while a save
    ''' writes another.
    ''' </summary>
    Private Sub getAcceptHomeReadBarcode(ByRef tblGeneral As DataTable)
        ' The filter is a DataColumn expression run over rows that are already loaded. It repeats
        ' the WHERE text of setAcceptHomeReadBarcode word for word, and that is what keeps the
        ' pair on one row.
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=122")
        If rows.Length > 0 Then
            ' CBool turns any nonzero DataI into True. A stored 2 or -1 loads as True and is
            ' written back as 1 on the next save.
            Me.mAcceptHomeReadBarcode(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Example: with mAcceptHomeReadBarcode(1) True, both value lists become {"'WKU10'", "122",
    ''' "1"}. With False, they end in "0" instead.
    ''' </summary>
    Private Function setAcceptHomeReadBarcode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The flag is written as "1" or "0" through IIf rather than CInt, because CInt(True) is -1
        ' in Visual Basic. The loaders read either as True, but the table keeps 0 and 1.
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "122", IIf(Me.mAcceptHomeReadBarcode(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=122"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "122", IIf(Me.mAcceptHomeReadBarcode(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Uses the same inline pattern as getAcceptHomeReadBarcode, under CodeI 123. Element 1 of
    ''' mAbridListTitle becomes True for any nonzero DataI and is left as it was when no row
    ''' matches.
    ''' </summary>
    Private Sub getAbridListTitle(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=123")
        If rows.Length > 0 Then
            Me.mAbridListTitle(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mAbridListTitle(1) as 1 or 0 under CodeI 123. This is the counterpart of
    ''' getAbridListTitle directly above.
    ''' </summary>
    Private Function setAbridListTitle(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "123", IIf(Me.mAbridListTitle(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=123"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "123", IIf(Me.mAbridListTitle(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' The codes in this file skip some numbers; for example, 123 is followed by 125. Check that a
    ''' code is not already used under WKU10 before giving it to a new setting, because two settings
    ''' on one code would overwrite each other's row.
    ''' </summary>
    Private Sub getAcceptPrintEnvelope(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=125")
        If rows.Length > 0 Then
            Me.mAcceptPrintEnvelope(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' The IIf is evaluated once for the update list and once for the insert list. Both read the
    ''' same element, so the two statements always carry the same 1 or 0.
    ''' </summary>
    Private Function setAcceptPrintEnvelope(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "125", IIf(Me.mAcceptPrintEnvelope(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=125"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "125", IIf(Me.mAcceptPrintEnvelope(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Flag getter for CodeI 127. Nonzero DataI gives True. With no row, mFacilitiesVoteList(1)
    ''' keeps its earlier value.
    ''' </summary>
    Private Sub getFacilitiesVoteList(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=127")
        If rows.Length > 0 Then
            Me.mFacilitiesVoteList(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mFacilitiesVoteList(1) as 1 or 0 under CodeI 127, matching the filter in
    ''' getFacilitiesVoteList.
    ''' </summary>
    Private Function setFacilitiesVoteList(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "127", IIf(Me.mFacilitiesVoteList(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=127"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "127", IIf(Me.mFacilitiesVoteList(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Flag getter for CodeI 128 into mSendInstitutionBDay(1), with the same no-row and nonzero
    ''' rules as the other inline getters.
    ''' </summary>
    Private Sub getSendInstitutionBDay(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=128")
        If rows.Length > 0 Then
            Me.mSendInstitutionBDay(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mSendInstitutionBDay(1) as 1 or 0 under CodeI 128.
    ''' </summary>
    Private Function setSendInstitutionBDay(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "128", IIf(Me.mSendInstitutionBDay(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=128"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "128", IIf(Me.mSendInstitutionBDay(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Despite the name, this load is Boolean. CBool turns a stored 3 into True, and
    ''' setPrintCounter then writes it back as 1.
    ''' </summary>
    Private Sub getPrintCounter(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=129")
        If rows.Length > 0 Then
            Me.mPrintCounter(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mPrintCounter(1) as 1 or 0 under CodeI 129, so no count above 1 survives a save.
    ''' </summary>
    Private Function setPrintCounter(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "129", IIf(Me.mPrintCounter(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=129"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "129", IIf(Me.mPrintCounter(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Flag getter for CodeI 130 into mAutoPrintOathBefore(1).
    ''' </summary>
    Private Sub getAutoPrintOathBefore(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=130")
        If rows.Length > 0 Then
            Me.mAutoPrintOathBefore(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mAutoPrintOathBefore(1) as 1 or 0 under CodeI 130.
    ''' </summary>
    Private Function setAutoPrintOathBefore(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "130", IIf(Me.mAutoPrintOathBefore(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=130"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "130", IIf(Me.mAutoPrintOathBefore(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Flag getter for CodeI 131 into mAutoPrintOathAbsent(1). It sits next to the 130 pair, but
    ''' each pair reads and writes only its own code.
    ''' </summary>
    Private Sub getAutoPrintOathAbsent(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=131")
        If rows.Length > 0 Then
            Me.mAutoPrintOathAbsent(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mAutoPrintOathAbsent(1) as 1 or 0 under CodeI 131.
    ''' </summary>
    Private Function setAutoPrintOathAbsent(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "131", IIf(Me.mAutoPrintOathAbsent(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=131"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "131", IIf(Me.mAutoPrintOathAbsent(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Flag getter for CodeI 132 into mCheckRegisteredDate(1).
    ''' </summary>
    Private Sub getCheckRegisteredDate(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=132")
        If rows.Length > 0 Then
            Me.mCheckRegisteredDate(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mCheckRegisteredDate(1) as 1 or 0 under CodeI 132.
    ''' </summary>
    Private Function setCheckRegisteredDate(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "132", IIf(Me.mCheckRegisteredDate(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=132"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "132", IIf(Me.mCheckRegisteredDate(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Hands the load to getFromGeneral instead of filtering the table inline. Nothing is assigned
    ''' here, so any change to mExpandWitness(1) has to come through the element passed as the last
    ''' argument. In Visual Basic, an array element given to a ByRef parameter is written back in
    ''' place.
    ''' </summary>
    Private Sub getExpandWitness(ByRef tblGeneral As DataTable)
        ' getFromGeneral and setToGeneral take the ID already wrapped in single quotes and the
        ' CodeI as text. That is the same form as the literals spliced into the hand-built SQL in
        ' the other setters.
        Me.getFromGeneral(tblGeneral, "'WKU10'", "133", mExpandWitness(1))
    End Sub
    ''' <summary>
    ''' Passes the three setter parameters through unchanged, adds the ID literal, the code text
    ''' "133" and the element, and returns setToGeneral's Boolean as it is. The code string must
    ''' match the one in getExpandWitness.
    ''' </summary>
    Private Function setExpandWitness(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "133", mExpandWitness(1))
    End Function
    ''' <summary>
    ''' Helper-based getter for CodeI 134 into mEnablePrintJiyuSisetsu(1).
    ''' </summary>
    Private Sub getEnablePrintJiyuSisetsu(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "134", mEnablePrintJiyuSisetsu(1))
    End Sub
    ''' <summary>
    ''' Helper-based setter for CodeI 134. It must use the same code string as
    ''' getEnablePrintJiyuSisetsu.
    ''' </summary>
    Private Function setEnablePrintJiyuSisetsu(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "134", mEnablePrintJiyuSisetsu(1))
    End Function
    ''' <summary>
    ''' This pair, on CodeI 136, still uses the inline Select and hand-built SQL, while its
    ''' neighbours go through getFromGeneral and setToGeneral. Keep both styles in step when
    ''' changing how rows are matched.
    ''' </summary>
    Private Sub getUseRemoteApp(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=136")
        If rows.Length > 0 Then
            Me.mUseRemoteApp(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mUseRemoteApp(1) as 1 or 0 under CodeI 136.
    ''' </summary>
    Private Function setUseRemoteApp(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "136", IIf(Me.mUseRemoteApp(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=136"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "136", IIf(Me.mUseRemoteApp(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' The method name says BarCode while the field is mAcceptStayCustommerBarCD. Both refer to
    ''' CodeI 137.
    ''' </summary>
    Private Sub getAcceptStayCustommerBarCode(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "137", mAcceptStayCustommerBarCD(1))
    End Sub
    ''' <summary>
    ''' Saves mAcceptStayCustommerBarCD(1) under CodeI 137 through setToGeneral.
    ''' </summary>
    Private Function setAcceptStayCustommerBarCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "137", mAcceptStayCustommerBarCD(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 138 into mAcceptHomeCustommerBarCD(1). This code is separate from 122, which
    ''' getAcceptHomeReadBarcode uses.
    ''' </summary>
    Private Sub getAcceptHomeCustommerBarCode(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "138", mAcceptHomeCustommerBarCD(1))
    End Sub
    ''' <summary>
    ''' Saves mAcceptHomeCustommerBarCD(1) under CodeI 138.
    ''' </summary>
    Private Function setAcceptHomeCustommerBarCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "138", mAcceptHomeCustommerBarCD(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 139 into mAcceptPostCustommerBarCD(1).
    ''' </summary>
    Private Sub getAcceptPostCustommerBarCode(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "139", mAcceptPostCustommerBarCD(1))
    End Sub
    ''' <summary>
    ''' Saves mAcceptPostCustommerBarCD(1) under CodeI 139.
    ''' </summary>
    Private Function setAcceptPostCustommerBarCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "139", mAcceptPostCustommerBarCD(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 140 into mYukenReportVertical(1).
    ''' </summary>
    Private Sub getYukenReportVertical(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "140", mYukenReportVertical(1))
    End Sub
    Private Function setYukenReportVertical(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "140", mYukenReportVertical(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 141. The next two pairs use 143 for the right title and 142 for the host
    ''' caption, so the codes do not follow the order of the methods.
    ''' </summary>
    Private Sub getYukenReportBaseTitleL(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "141", mYukenReportBaseTitleL(1))
    End Sub
    Private Function setYukenReportBaseTitleL(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "141", mYukenReportBaseTitleL(1))
    End Function
    ''' <summary>
    ''' The right title is stored under 143, not 142. Changing it to follow the left title's 141
    ''' would make it read the host caption's row.
    ''' </summary>
    Private Sub getYukenReportBaseTitleR(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "143", mYukenReportBaseTitleR(1))
    End Sub
    Private Function setYukenReportBaseTitleR(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "143", mYukenReportBaseTitleR(1))
    End Function
    ''' <summary>
    ''' The host caption uses CodeI 142, which falls between the left and right titles' codes.
    ''' </summary>
    Private Sub getYukenReportHostCaption(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "142", mYukenReportHostCaption(1))
    End Sub
    Private Function setYukenReportHostCaption(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "142", mYukenReportHostCaption(1))
    End Function
    ''' <summary>
    ''' Flag getter for CodeI 144 into mAbsenceSailorNotUseDoc(1). Its setter comes after
    ''' getUseOfficialSeal, so the pairs are matched by code, not by position.
    ''' </summary>
    Private Sub getAbsenceSailorNotUseDoc(ByRef tblGeneral As DataTable)
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=144")
        If rows.Length > 0 Then
            Me.mAbsenceSailorNotUseDoc(1) = CBool(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' CodeI 145 holds a number of seal kinds, not a 0 or 1 flag, and it is read into a Short.
    ''' </summary>
    Private Sub getUseOfficialSeal(ByRef tblGeneral As DataTable)
        ' The count is stored in element 1 of mOfficialSealTypeCount. setUseOfficialSeal writes
        ' that same element back.
        Dim rows() As DataRow = tblGeneral.Select("[ID]='WKU10' AND [CodeI]=145")
        If rows.Length > 0 Then
            ' CShort throws an OverflowException when the stored DataI is outside -32768 to 32767.
            ' A bad row under code 145 stops the load; the value is not clipped.
            Me.mOfficialSealTypeCount(1) = CShort(GetInteger(rows(0)("DataI")))
        End If
    End Sub
    ''' <summary>
    ''' Writes mAbsenceSailorNotUseDoc(1) as 1 or 0 under CodeI 144.
    ''' </summary>
    Private Function setAbsenceSailorNotUseDoc(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "144", IIf(Me.mAbsenceSailorNotUseDoc(1), "1", "0")}, _
                                        "[ID]='WKU10' AND [CodeI]=144"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "144", IIf(Me.mAbsenceSailorNotUseDoc(1), "1", "0")}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' The count is saved as its decimal text. The flag setters around it save 1 or 0 instead.
    ''' </summary>
    Private Function setUseOfficialSeal(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' Example: a count of 3 gives the value lists {"'WKU10'", "145", "3"}. The digits are
        ' spliced in without quotes, like the code itself.
        Dim result As Boolean = ExecuteSql(dbCommand, intRetryCount, _
                GetSqlTextForUpdateG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "145", Me.mOfficialSealTypeCount(1).ToString}, _
                                        "[ID]='WKU10' AND [CodeI]=145"), _
                GetSqlTextForInsertG({"ID", "CodeI", "DataI"}, _
                                        {"'WKU10'", "145", Me.mOfficialSealTypeCount(1).ToString}), _
                Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Loads CodeI 146 into mYukenReportPartForVoted(1).
    ''' </summary>
    Private Sub getYukenReportPartForVoted(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "146", mYukenReportPartForVoted(1))
    End Sub
    Private Function setYukenReportPartForVoted(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "146", mYukenReportPartForVoted(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 147 into mPrintCountByPoll(1). This code is separate from 129, which
    ''' getPrintCounter uses.
    ''' </summary>
    Private Sub getPrintCountByPoll(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "147", mPrintCountByPoll(1))
    End Sub
    Private Function setPrintCountByPoll(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "147", mPrintCountByPoll(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 148 into mHideSex(1).
    ''' </summary>
    Private Sub getHideSex(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "148", mHideSex(1))
    End Sub
    Private Function setHideSex(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "148", mHideSex(1))
    End Function
    ''' <summary>
    ''' Loads CodeI 150 into mAcceptVoteReason45Message(1). Code 149 is not used in this file.
    ''' </summary>
    Private Sub getAcceptVoteReason45Message(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "150", mAcceptVoteReason45Message(1))
    End Sub
    Private Function setAcceptVoteReason45Message(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "150", mAcceptVoteReason45Message(1))
    End Function
    ''' <summary>
    ''' The getter is spelled getYukenRekei, while the field and the setter use Renkei. All three
    ''' belong to CodeI 151, so search by the code rather than by the name.
    ''' </summary>
    Private Sub getYukenRekei(ByRef tblGeneral As DataTable)
        Me.getFromGeneral(tblGeneral, "'WKU10'", "151", mYukenRenkei(1))
    End Sub
    ''' <summary>
    ''' Saves mYukenRenkei(1) under CodeI 151. It is paired with getYukenRekei above.
    ''' </summary>
    Private Function setYukenRenkei(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return Me.setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "151", mYukenRenkei(1))
    End Function

#End Region
#End Region

End Class
