' Loads and saves the accept-screen settings of SystemSetting. Each setting is one row of a
' general settings table, found by WKUn0 in [ID] and a fixed [CodeI] number. Each get method picks
' its row out of an already loaded DataTable with DataTable.Select and copies DataI, DataS or
' DataD into slot 1 of the matching member array. When the row is absent, the member keeps its
' earlier value. Each set method turns slot 1 back into column text and passes two SQL texts, with
' the caller's command array and retry count, to ExecuteSql, returning its Boolean. A getter and
' its setter round-trip only while they share a CodeI and an encoding.
Option Compare Text

Imports Mirenia.AppCommon
#Region "System"
Partial Public Class SystemSetting
    Inherits SettingBasis


#Region "Member(System)"

    ' Every row this class reads or writes is keyed by WKUn0 in [ID] plus a per-setting
    ' [CodeI]. The same text goes unquoted into DataTable.Select filters and SQL WHERE clauses,
    ' and is also stored as the ID column, so it must be a literal that all three accept.






#End Region

#Region "Query(System)"

#Region "General"

#Region "AcceptHistoryCount"

    ''' <summary>
    ''' Writes mAcceptHistoryCount(1) as the DataI of CodeI 4. The field and value arrays are
    ''' positional: the n-th name in strField pairs with the n-th text in strValue, and both SQL
    ''' builders receive them in that order.
    ''' </summary>
    Private Function setAcceptHistoryCount( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        ' Each setting's CodeI is repeated as a local constant in its getter and its setter. If
        ' one is changed without the other, the setter writes a row the getter never selects.
        Const intCodeI As Integer = 4

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        ' The count goes in as plain ToString text, so a value of 25 becomes 25 in both statements
        ' with no quoting.
        Dim strValue() As String = {WKUn0, intCodeI.ToString, mAcceptHistoryCount(1).ToString}

        ' The same field and value arrays feed both the update text, narrowed by strWhere, and the
        ' insert text, so both carry identical columns and values. ExecuteSql's Boolean becomes
        ' this method's result unchanged.
        setAcceptHistoryCount = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        ' Erase drops the local arrays after ExecuteSql has returned. Both SQL texts were already
        ' built from them by then.
        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AccpetSound"

    ''' <summary>
    ''' Reads the accept sound for CodeI 5: a kind code from DataI and a path from DataS.
    ''' </summary>
    Private Sub getAcceptSound(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 5

        ' The filter ends in [CodeI]=5. If several rows match, only the first one returned by
        ' Select is used below.
        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        ' With no matching row, both mAcceptSoundKind(1) and mAcceptSoundPath(1) keep whatever
        ' they held before the call.
        If rowGeneral.Length > 0 Then
            ' Stored codes map to kinds: 1 is the console beep, 10 to 14 are the system sounds in
            ' order, and 255 is a custom sound. For example, DataI 12 yields SYSTEM_ASTERISK.
            Select Case GetInteger(rowGeneral(0)("DataI"))
                Case 1
                    mAcceptSoundKind(1) = SoundKind.CONSOLE_BEEP
                Case 10
                    mAcceptSoundKind(1) = SoundKind.SYSTEM_BEEP
                Case 11
                    mAcceptSoundKind(1) = SoundKind.SYSTEM_EXCLAMATION
                Case 12
                    mAcceptSoundKind(1) = SoundKind.SYSTEM_ASTERISK
                Case 13
                    mAcceptSoundKind(1) = SoundKind.SYSTEM_HAND
                Case 14
                    mAcceptSoundKind(1) = SoundKind.SYSTEM_QUESTION
                Case 255
                    mAcceptSoundKind(1) = SoundKind.CUSTOM
                ' Any other code, such as 0, 2 or 99, is read as NONE rather than rejected.
                Case Else
                    mAcceptSoundKind(1) = SoundKind.NONE
            End Select

            ' The path is read whatever the kind, and the setter writes it back whatever the kind,
            ' so a path stored alongside a non-custom kind is carried through unchanged.
            mAcceptSoundPath(1) = GetString(rowGeneral(0)("DataS"))
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the sound kind and path to CodeI 5, filling DataI and DataS in one row.
    ''' </summary>
    Private Function setAcceptSound( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean
        Const intCodeI As Integer = 5

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI", "DataS"}

        ' The kind is written as CInt of the enum value, while the getter matches DataI only
        ' against 1, 10 to 14 and 255. A kind whose integer value is not in that list reads back
        ' as NONE. The path passes through GetSqlStringValue before it enters the SQL text.
        Dim strValue() As String = {WKUn0, intCodeI.ToString, _
                                    CInt(mAcceptSoundKind(1)).ToString, _
                                    GetSqlStringValue(mAcceptSoundPath(1))}

        setAcceptSound = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#End Region

#Region "SingleSignOn"

    ''' <summary>
    ''' Reads the single sign-on switch from DataI and its ID text from DataS of CodeI 6. With no
    ''' row, both members stay as they were.
    ''' </summary>
    Private Sub getSingleSignOn(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 6

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            ' Only a DataI of exactly 1 gives True; 0, 2 or any other value gives False.
            mSingleSignOn(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)
            mSingleSignOnID(1) = GetString(rowGeneral(0)("DataS"))
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the single sign-on switch and ID to CodeI 6.
    ''' </summary>
    Private Function setSingleSignOn( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 6

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI", "DataS"}
        ' The switch is stored as 1 or 0, which the getter's test for exactly 1 reads back to the
        ' same Boolean. The ID goes through GetSqlStringValue, as the sound path does.
        Dim strValue() As String = {WKUn0, intCodeI.ToString, _
                                    IIf(mSingleSignOn(1), "1", "0"), _
                                    GetSqlStringValue(mSingleSignOnID(1))}
        setSingleSignOn = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "Level"

#Region "AcceptLevelDayChange"

    ''' <summary>
    ''' CodeI 7 holds an integer copied straight from DataI into mAcceptLevelDayChange(1), with no
    ''' range check.
    ''' </summary>
    Private Sub getAcceptLevelDayChange(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 7

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptLevelDayChange(1) = GetInteger(rowGeneral(0)("DataI"))
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Writes mAcceptLevelDayChange(1) back as ToString text, so a read followed by a write leaves
    ''' DataI unchanged.
    ''' </summary>
    Private Function setAcceptLevelDayChange( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 7

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, mAcceptLevelDayChange(1).ToString}

        setAcceptLevelDayChange = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptLevelDoReject"

    ''' <summary>
    ''' CodeI 8 follows the same plain-integer pattern as CodeI 7, copying DataI into
    ''' mAcceptLevelDoReject(1).
    ''' </summary>
    Private Sub getAcceptLevelDoReject(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 8

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptLevelDoReject(1) = GetInteger(rowGeneral(0)("DataI"))
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Writes mAcceptLevelDoReject(1) back to CodeI 8 as ToString text.
    ''' </summary>
    Private Function setAcceptLevelDoReject( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 8

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, mAcceptLevelDoReject(1).ToString}

        setAcceptLevelDoReject = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#End Region

#Region "Print"

#Region "AcceptAutoPrintTicket"

    ''' <summary>
    ''' CodeI 10 is a Boolean switch that is True only when DataI equals 1.
    ''' </summary>
    Private Sub getAcceptAutoPrintTicket(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 10

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptAutoPrintTicket(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the auto print switch to CodeI 10 as 1 or 0.
    ''' </summary>
    Private Function setAcceptAutoPrintTicket( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 10

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        ' Writing 1 for True keeps the getter's test for exactly 1 in step. A stored 2 reads as
        ' False and is then saved as 0.
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptAutoPrintTicket(1), "1", "0")}

        setAcceptAutoPrintTicket = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#End Region

#Region "Attention"

#Region "AcceptClearAttention"

    ''' <summary>
    ''' CodeI 11 is a Boolean switch read the same way: True only for DataI 1.
    ''' </summary>
    Private Sub getAcceptClearAttention(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 11

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptClearAttention(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the clear attention switch to CodeI 11 as 1 or 0.
    ''' </summary>
    Private Function setAcceptClearAttention( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 11

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptClearAttention(1), "1", "0")}

        setAcceptClearAttention = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptShowMessage & AcceptShowDayAttention"

    ''' <summary>
    ''' CodeI 12 packs two switches into the bits of one DataI: &amp;H2 for the day attention
    ''' display and &amp;H4 for the message display.
    ''' </summary>
    Private Sub getAcceptShowMessage(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 12

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        Dim intAcceptShowMessage As Integer
        If rowGeneral.Length > 0 Then
            ' GetInteger is given 0 as a second argument here, unlike in the single-switch
            ' getters.
            intAcceptShowMessage = GetInteger(rowGeneral(0)("DataI"), 0)
            ' Each switch tests only its own bit. DataI 6 sets both True, 4 sets only
            ' mAcceptShowMessage(1), and 2 sets only mAcceptShowDayAttention(1). Bit &H1 and the
            ' higher bits are not read.
            mAcceptShowDayAttention(1) = (intAcceptShowMessage And &H2) = &H2
            mAcceptShowMessage(1) = (intAcceptShowMessage And &H4) = &H4
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Packs the two display switches back into one DataI value for CodeI 12.
    ''' </summary>
    Private Function setAcceptShowMessage( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 12

        ' Because the value starts from 0, bits other than &H2 and &H4 are written as zero. With
        ' both switches True, a stored 7 is saved as 6.
        Dim intValue As Integer = 0
        If mAcceptShowDayAttention(1) Then intValue = intValue Or &H2
        If mAcceptShowMessage(1) Then intValue = intValue Or &H4

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, intValue.ToString}

        setAcceptShowMessage = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#End Region

#Region "Other"

#Region "AcceptVotePrintEnabled"

    ''' <summary>
    ''' CodeI 13 is copied as an integer rather than compared with 1, so values other than 0 and 1
    ''' keep their number here.
    ''' </summary>
    Private Sub getAcceptVotePrintEnabled(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 13

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptVotePrintEnabled(1) = GetInteger(rowGeneral(0)("DataI"))
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Writes mAcceptVotePrintEnabled(1) back to CodeI 13 as ToString text.
    ''' </summary>
    Private Function setAcceptVotePrintEnabled( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 13

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, mAcceptVotePrintEnabled(1).ToString}

        setAcceptVotePrintEnabled = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptWideButtonEnabled"

    ''' <summary>
    ''' CodeI 14 stores the wide button switch as a number tested against a threshold, not as 1 or
    ''' 0.
    ''' </summary>
    Private Sub getAcceptWideButtonEnabled(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 14

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            ' Any DataI below 90 counts as enabled: 0 and 50 read as True, while 90 and 255 read
            ' as False.
            mAcceptWideButtonEnabled(1) = (GetInteger(rowGeneral(0)("DataI")) < 90)
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the wide button switch to CodeI 14, writing only 0 or 255.
    ''' </summary>
    Private Function setAcceptWideButtonEnabled( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 14

        Dim intWideButtonEnabled As Integer

        ' True is saved as 0 and False as 255, both well clear of the getter's boundary at 90. A
        ' stored 50 becomes 0 after a read and a write: the meaning carries through but the number
        ' does not.
        If mAcceptWideButtonEnabled(1) = True Then
            intWideButtonEnabled = 0
        Else
            intWideButtonEnabled = 255
        End If

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, intWideButtonEnabled.ToString}

        setAcceptWideButtonEnabled = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#End Region

#Region "TransMessage"

    ''' <summary>
    ''' CodeI 15 pairs a Boolean in DataI with a date in DataD.
    ''' </summary>
    Private Sub getAcceptTransMessage(ByRef tblGeneral As DataTable)
        Const intCodeI As Integer = 15

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptTransMessage(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

            ' The date is read whenever the row exists, independently of the switch, so a switch
            ' of 0 still brings its date into mAcceptTransDate(1).
            mAcceptTransDate(1) = GetDate(rowGeneral(0)("DataD"))
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the switch and date to CodeI 15 in one row.
    ''' </summary>
    Private Function setAcceptTransMessage( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 15

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI", "DataD"}
        ' The date is turned into SQL text by GetSqlDateValue with False as its second argument,
        ' and that text fills DataD in both statements.
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptTransMessage(1), "1", "0"), GetSqlDateValue(mAcceptTransDate(1), False)}

        setAcceptTransMessage = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptUseBackground"

    ''' <summary>
    ''' CodeI 16 is a Boolean switch that is True only when DataI equals 1.
    ''' </summary>
    Private Sub getAcceptUseBackground(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 16

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptUseBackground(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the background switch to CodeI 16 as 1 or 0.
    ''' </summary>
    Private Function setAcceptUseBackground( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 16

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptUseBackground(1), "1", "0")}

        setAcceptUseBackground = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptChangeViewIgnoreLevel"

    ''' <summary>
    ''' CodeI 17 is a Boolean switch that is True only when DataI equals 1.
    ''' </summary>
    Private Sub getAcceptChangeViewIgnoreLevel(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 17

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptChangeViewIgnoreLevel(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the ignore-level switch to CodeI 17 as 1 or 0.
    ''' </summary>
    Private Function setAcceptChangeViewIgnoreLevel( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 17

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptChangeViewIgnoreLevel(1), "1", "0")}

        setAcceptChangeViewIgnoreLevel = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptUseKeyFocus(TabFocus & EnterFocus)"

    ''' <summary>
    ''' CodeI 18 packs two focus switches into DataI bits, laid out like CodeI 12: &amp;H2 for tab
    ''' focus and &amp;H4 for enter focus.
    ''' </summary>
    Private Sub getAcceptUseKeyFocus(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 18

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        Dim intAcceptUseFocus As Integer
        If rowGeneral.Length > 0 Then
            intAcceptUseFocus = GetInteger(rowGeneral(0)("DataI"), 0)
            ' DataI 2 turns on tab focus only, 4 enter focus only, and 6 both. Other bits are not
            ' read.
            mAcceptUseTabFocus(1) = (intAcceptUseFocus And &H2) = &H2
            mAcceptUseEnterFocus(1) = (intAcceptUseFocus And &H4) = &H4
        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Packs the tab and enter focus switches back into one DataI value for CodeI 18.
    ''' </summary>
    Private Function setAcceptUseKeyFocus( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 18

        ' Starting from 0 means only bits &H2 and &H4 can be saved, so a stored 1 or 8 does not
        ' survive a read and a write.
        Dim intValue As Integer = 0
        If mAcceptUseTabFocus(1) Then intValue = intValue Or &H2
        If mAcceptUseEnterFocus(1) Then intValue = intValue Or &H4

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, intValue.ToString}

        setAcceptUseKeyFocus = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptShowPollingPlace"

    ''' <summary>
    ''' CodeI 19 is a Boolean switch that is True only when DataI equals 1.
    ''' </summary>
    Private Sub getAcceptShowPollingPlace(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 19

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptShowPollingPlace(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the polling place switch to CodeI 19 as 1 or 0.
    ''' </summary>
    Private Function setAcceptShowPollingPlace( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 19

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptShowPollingPlace(1), "1", "0")}

        setAcceptShowPollingPlace = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptShowTownName"

    ''' <summary>
    ''' CodeI 20 is a Boolean switch that is True only when DataI equals 1.
    ''' </summary>
    Private Sub getAcceptShowTownName(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 20

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            mAcceptShowTownName(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub

    ''' <summary>
    ''' Saves the town name switch to CodeI 20 as 1 or 0.
    ''' </summary>
    Private Function setAcceptShowTownName( _
                        ByRef strComputerName As String, _
                        ByRef dbCommand() As System.Data.Common.DbCommand, _
                        ByRef intRetryCount As Integer _
                    ) As Boolean

        Const intCodeI As Integer = 20

        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString
        Dim strField() As String = {"ID", "CodeI", "DataI"}
        Dim strValue() As String = {WKUn0, intCodeI.ToString, IIf(mAcceptShowTownName(1), "1", "0")}

        setAcceptShowTownName = ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strField, strValue, strWhere), _
                            GetSqlTextForInsertG(strField, strValue), Nothing)

        Erase strField
        Erase strValue

    End Function

#End Region

#Region "AcceptAfterMsg"

    ''' <summary>
    ''' CodeI 21 is a Boolean switch read like the others: with no row, mAcceptAfterMsg(1) keeps its
    ''' earlier value.
    ''' </summary>
    Private Sub getAcceptAfterMsg(ByRef tblGeneral As DataTable)

        Const intCodeI As Integer = 21

        Dim rowGeneral() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=" & intCodeI.ToString)

        If rowGeneral.Length > 0 Then
            ' Only a DataI of exactly 1 sets mAcceptAfterMsg(1) True.
            mAcceptAfterMsg(1) = (GetInteger(rowGeneral(0)("DataI")) = 1)

        End If
        Erase rowGeneral

    End Sub


#End Region

#End Region

End Class
#End Region
