' Loads and saves the processing options of SystemSetting as rows of a general settings table
' keyed by ID and CodeI. Each getter filters the supplied DataTable for one ID/CodeI pair, reads
' the first matching row's DataI or DataS column, converts it and stores it in element 1 of an
' array field; when no row matches, that element keeps whatever it already held. Each setter turns
' element 1 back into SQL literal text and passes ExecuteSql an UPDATE statement for the same
' ID/CodeI condition and an INSERT statement for the whole row, returning ExecuteSql's Boolean
' unchanged. A getter and its setter must agree on key and encoding, so a flag written as "1" or
' "0" reads back True only for 1. The three report names at the end are only read here.
Option Compare Text
Option Explicit On

Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class SystemSetting
    Inherits SettingBasis

#Region "処理結果確認"

#Region "処理選択"

    ''' <summary>
    '''     再発行と投票の同時処理の許可を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getAcceptReissueAndVote(ByRef tblGeneral As DataTable)
        ' Finds the settings row whose ID is WKZn0 and whose CodeI is 2. WKZn0 is pasted into the
        ' filter text unquoted, so any quoting the ID needs in the DataTable expression must
        ' already be part of WKZn0's value. The later groups differ: their 'WKZ10' and 'WKZ20'
        ' literals carry their own quotes.
        Dim rows As DataRow() = tblGeneral.Select("[ID]=" & WKZn0 & " AND [CodeI]=2")
        If rows.Length > 0 Then
            ' Only a DataI of exactly 1 yields True. A stored 0, 2 or -1 all yield False. If
            ' several rows match, only the first one returned by Select is used. If none matches,
            ' the flag keeps its current value, so any default has to be in place before this
            ' runs.
            mAcceptReissueAndVote(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     再発行と投票の同時処理の許可を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setAcceptReissueAndVote( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]=" & WKZn0 & " AND [CodeI]=2"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                            WKZn0, _
                            "2", _
                            CStr(IIf(mAcceptReissueAndVote(1) = True, "1", "0"))}

        ' The condition and the values describe the same row: ID WKZn0, CodeI 2, and the flag
        ' encoded as "1" or "0" so that the getter's "= 1" test reads it back unchanged. strFilds
        ' and strValues are paired by position, so ID, CodeI and DataI must stay in the same order
        ' in both arrays. ExecuteSql receives both statement texts, and its Boolean is returned as
        ' the result.
        setAcceptReissueAndVote = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     転記対象の異動属性と異なる属性の異動を許可するかを取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getAcceptAbsentDifferentAttr(ByRef tblGeneral As DataTable)
        ' CodeI 3 under the same WKZn0 ID is read with the same rule as CodeI 2, where 1 means
        ' True and anything else means False.
        Dim rows As DataRow() = tblGeneral.Select("[ID]=" & WKZn0 & " AND [CodeI]=3")
        If rows.Length > 0 Then
            mAcceptAbsentDifferentAttr(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     転記対象の異動属性と異なる属性の異動を許可するかを設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setAcceptAbsentDifferentAttr( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]=" & WKZn0 & " AND [CodeI]=3"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                WKZn0, _
                                "3", _
                                CStr(IIf(mAcceptAbsentDifferentAttr(1) = True, "1", "0"))}

        ' Saves CodeI 3 in the same way as the CodeI 2 setter. Changing this key means editing the
        ' getter's filter, this condition and the second value together. Otherwise the row saved
        ' here would no longer be found on the next load.
        setAcceptAbsentDifferentAttr = _
                ExecuteSql(dbCommand, intRetryCount, _
                    GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                    GetSqlTextForInsertG(strFilds, strValues), _
                    Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     環境設定のシステム名を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getSystemNameKind(ByRef tblGeneral As DataTable)
        ' CodeI 4 holds the system-name kind as a plain number in DataI.
        Dim rows As DataRow() = tblGeneral.Select("[ID]=" & WKZn0 & " AND [CodeI]=4")
        If rows.Length > 0 Then
            ' Stored numbers 0 to 4 are mapped onto the enum one case at a time. A number outside
            ' that range, such as 7, matches no case and leaves mSystemNameKind(1) as it was
            ' rather than resetting it.
            Select Case GetInteger(rows(0).Item("DataI"))
                Case 0
                    mSystemNameKind(1) = SystemNameKindKind.COMPUTER
                Case 1
                    mSystemNameKind(1) = SystemNameKindKind.LOGONUSER
                Case 2
                    mSystemNameKind(1) = SystemNameKindKind.LOGONDOMAIN
                Case 3
                    mSystemNameKind(1) = SystemNameKindKind.SYSTEMID
                Case 4
                    mSystemNameKind(1) = SystemNameKindKind.RemoteApp
            End Select
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     環境設定のシステム名を記憶します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setSystemNameKind( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]=" & WKZn0 & " AND [CodeI]=4"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                         WKZn0, _
                         "4", _
                         CInt(mSystemNameKind(1)).ToString()}

        ' The enum is saved as its numeric value through CInt, but it is loaded through the
        ' explicit case list. The round trip therefore holds only while COMPUTER, LOGONUSER,
        ' LOGONDOMAIN, SYSTEMID and RemoteApp have the numeric values 0 to 4 in that order. For
        ' example, if LOGONDOMAIN's value is 2, it is written as "2" and case 2 restores it.
        setSystemNameKind = _
                ExecuteSql(dbCommand, intRetryCount, _
                    GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                    GetSqlTextForInsertG(strFilds, strValues), _
                    Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     操作ログの書式を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getActionLogFormat(ByRef tblGeneral As DataTable)
        ' CodeI 5 stores the action-log format as a raw integer.
        Dim rows As DataRow() = tblGeneral.Select("[ID]=" & WKZn0 & " AND [CodeI]=5")
        If rows.Length > 0 Then
            ' No range check is applied, so any stored number, negatives included, is copied into
            ' the field as it is.
            mActionLogFormat(1) = GetInteger(rows(0).Item("DataI"))
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     操作ログの書式を記憶します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setActionLogFormat( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]=" & WKZn0 & " AND [CodeI]=5"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                        WKZn0, _
                        "5", _
                        mActionLogFormat(1).ToString()}

        ' Written as the integer's decimal text, which mirrors the unchecked read in
        ' getActionLogFormat, so a value survives a save and reload unchanged.
        setActionLogFormat = _
                ExecuteSql(dbCommand, intRetryCount, _
                    GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                    GetSqlTextForInsertG(strFilds, strValues), _
                    Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function


    ''' <summary>
    '''     チェックをしないを取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getDisregardAfterExecution(ByRef tblGeneral As DataTable)
        ' From here on the ID is the literal 'WKZ10', with its quotes written directly into the
        ' filter. CodeI 100 holds a 1/0 flag read with the 1-means-True rule.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ10' AND [CodeI]=100")
        If rows.Length > 0 Then
            mDisregardAfterExecution(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     チェックをしないを設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setDisregardAfterExecution( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ10' AND [CodeI]=100"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ10'", _
                                "100", _
                                CStr(IIf(mDisregardAfterExecution(1) = True, "1", "0"))}

        ' The values array carries "'WKZ10'" with its quotes because every entry is placed into
        ' the SQL text as a literal. "100" and the flag are numbers and need no quotes.
        setDisregardAfterExecution = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     集計の開始日数を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getSubtractCountRetuen(ByRef tblGeneral As DataTable)
        ' CodeI 101 is an integer read without bounds. Unlike the re-vote count under WKZ20, a
        ' negative value is not clamped here.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ10' AND [CodeI]=101")
        If rows.Length > 0 Then
            mSubtractCountRetuen(1) = GetInteger(rows(0).Item("DataI"))
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     集計の開始日数を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setSubtractCountRetuen( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ10' AND [CodeI]=101"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ10'", _
                                "101", _
                                mSubtractCountRetuen(1).ToString()}

        ' Saved as plain decimal text, so a count of -5 is written as "-5" and read back as -5.
        setSubtractCountRetuen = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     別用紙投票所リストの利用有無を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getUseAnotherPaperRptVote(ByRef tblGeneral As DataTable)
        ' CodeI 201 is kept as an integer, not a Boolean, although the neighbouring use/not-use
        ' options at 211 and 213 are flags. Any number, not only 0 or 1, therefore survives a
        ' load.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ10' AND [CodeI]=201")
        If rows.Length > 0 Then
            mUseAnotherPaperRptVote(1) = GetInteger(rows(0).Item("DataI"))
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     別用紙投票所リストの利用有無を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setUseAnotherPaperRptVote( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ10' AND [CodeI]=201"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ10'", _
                                "201", _
                                mUseAnotherPaperRptVote(1).ToString()}

        ' Because the field is an integer, ToString writes its exact value instead of a 1/0
        ' conversion. Turning it into a Boolean would require changing this line and the getter's
        ' read together.
        setUseAnotherPaperRptVote = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     別用紙理由集計リストの利用有無を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getUseReportReasonTotal(ByRef tblGeneral As DataTable)
        ' CodeI 211 is a flag. Only a stored 1 loads as True.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ10' AND [CodeI]=211")
        If rows.Length > 0 Then
            mUseReportReasonTotal(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     別用紙理由集計リストの利用有無を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setUseReportReasonTotal( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ10' AND [CodeI]=211"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ10'", _
                                "211", _
                                CStr(IIf(mUseReportReasonTotal(1) = True, "1", "0"))}

        ' True is encoded as "1" and False as "0". These are the only two values this setter can
        ' write for CodeI 211.
        setUseReportReasonTotal = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     不適格な票含むリストの利用有無を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getUseQualifiedRptVote(ByRef tblGeneral As DataTable)
        ' CodeI 213 is read as a flag with the same 1-means-True rule as CodeI 211.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ10' AND [CodeI]=213")
        If rows.Length > 0 Then
            mUseQualifiedRptVote(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     不適格な票含むリストの利用有無を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setUseQualifiedRptVote( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ10' AND [CodeI]=213"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ10'", _
                                "213", _
                                CStr(IIf(mUseQualifiedRptVote(1) = True, "1", "0"))}

        ' Saved as "1" or "0" under 'WKZ10' and CodeI 213. The key in the condition and in the
        ' values must match the getter's filter.
        setUseQualifiedRptVote = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     転記前の不在を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getBeforeShiftAbsence(ByRef tblGeneral As DataTable)
        ' CodeI 214 is the last 'WKZ10' entry handled in this file, and it is also a 1/0 flag.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ10' AND [CodeI]=214")
        If rows.Length > 0 Then
            mBeforeShiftAbsence(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     転記前の不在を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setBeforeShiftAbsence( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ10' AND [CodeI]=214"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ10'", _
                                "214", _
                                CStr(IIf(mBeforeShiftAbsence(1) = True, "1", "0"))}

        ' Encoded the same way as the other 'WKZ10' flags, so a True saved here is read back as
        ' True by getBeforeShiftAbsence.
        setBeforeShiftAbsence = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

#End Region

#Region "開票"

    ''' <summary>
    '''     他の電算化システムの開票結果の表示を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getRateShow(ByRef tblGeneral As DataTable)
        ' The 'WKZ20' group starts here. CodeI 100 selects one of the RateShowKind modes.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ20' AND [CodeI]=100")
        If rows.Length > 0 Then
            ' A stored 1 gives INDIVIDUAL, 2 gives EXCLUSION, and every other number, such as 0 or
            ' 3, gives NONE. Unlike getSystemNameKind, an unknown number overwrites the field with
            ' NONE. The field is left unchanged only when no row exists at all.
            Select Case GetInteger(rows(0).Item("DataI"))
                Case 1
                    mRateShow(1) = RateShowKind.INDIVIDUAL
                Case 2
                    mRateShow(1) = RateShowKind.EXCLUSION
                Case Else
                    mRateShow(1) = RateShowKind.NONE
            End Select
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     他の電算化システムの開票結果の表示を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setRateShow( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ20' AND [CodeI]=100"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                    "'WKZ20'", _
                                    "100", _
                                    CInt(mRateShow(1)).ToString()}

        ' Saved as CInt of the enum. Reloading restores INDIVIDUAL or EXCLUSION only while their
        ' numeric values are 1 and 2; any other value reads back as NONE.
        setRateShow = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     置き換え返しを取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.21) 作成
    ''' </history>
    Private Sub getReplaceRetuen(ByRef tblGeneral As DataTable)
        ' CodeI 101 is the only row in this file that uses both the DataS and the DataI column.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ20' AND [CodeI]=101")
        If rows.Length > 0 Then
            ' The text is read with the value already held in mReplaceRetuenText(1) passed as
            ' GetString's second argument. The label getters below call GetString with one
            ' argument only.
            mReplaceRetuenText(1) = GetString(rows(0).Item("DataS"), mReplaceRetuenText(1))
            ' The on/off part of the same row uses the 1-means-True rule. Text and flag are both
            ' updated only when the row exists.
            mReplaceRetuen(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     置き換え返しを設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.21) 作成
    ''' </history>
    Private Function setReplaceRetuen( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ20' AND [CodeI]=101"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataS", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ20'", _
                                "101", _
                                GetSqlStringValue(mReplaceRetuenText(1)), _
                                CStr(IIf(mReplaceRetuen(1) = True, "1", "0"))}

        ' This setter has four fields, so strFilds and strValues must stay aligned as ID, CodeI,
        ' DataS, DataI. The text goes through GetSqlStringValue before it is placed among the
        ' values, while the numbers go in as bare digits.
        setReplaceRetuen = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     再投票の回数を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getReactivationCount(ByRef tblGeneral As DataTable)
        ' CodeI 102 holds the re-vote count under 'WKZ20'.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ20' AND [CodeI]=102")
        If rows.Length > 0 Then
            mReactivationCount(1) = GetInteger(rows(0).Item("DataI"))
            ' A negative stored count is clamped to 0: a stored -3 loads as 0, while 5 stays 5.
            ' There is no upper bound. The clamp runs only when a row was found, so a negative
            ' value already in the field is left alone when the row is absent.
            If mReactivationCount(1) < 0 Then mReactivationCount(1) = 0
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     再投票の回数を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setReactivationCount( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ20' AND [CodeI]=102"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ20'", _
                                "102", _
                                mReactivationCount(1).ToString()}

        ' The current count is written without clamping. A negative value held in memory would be
        ' saved as it is and clamped only on the next load.
        setReactivationCount = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     一時投票用紙の作成の有無を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getUseReportTempVote(ByRef tblGeneral As DataTable)
        ' CodeI 201 under 'WKZ20' is a separate row from the integer CodeI 201 under 'WKZ10'. Only
        ' the ID keeps the two apart, so both parts of the key matter.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ20' AND [CodeI]=201")
        If rows.Length > 0 Then
            mUseReportTempVote(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     一時投票用紙の作成の有無を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setUseReportTempVote( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ20' AND [CodeI]=201"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ20'", _
                                "201", _
                                CStr(IIf(mUseReportTempVote(1) = True, "1", "0"))}

        ' Saved as "1" or "0" under 'WKZ20' and CodeI 201. Writing 'WKZ10' here by mistake would
        ' overwrite the other CodeI 201 row.
        setUseReportTempVote = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

    ''' <summary>
    '''     投票結果訂正帳票の作成の有無を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Sub getUseReportRevised(ByRef tblGeneral As DataTable)
        ' CodeI 202 is a 1/0 flag. Only a stored 1 loads as True.
        Dim rows As DataRow() = tblGeneral.Select("[ID]='WKZ20' AND [CodeI]=202")
        If rows.Length > 0 Then
            mUseReportRevised(1) = (GetInteger(rows(0).Item("DataI")) = 1)
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     投票結果訂正帳票の作成の有無を設定します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.02.15) 作成
    ''' </history>
    Private Function setUseReportRevised( _
                    ByRef strComputerName As String, _
                    ByRef dbCommand() As System.Data.Common.DbCommand, _
                    ByRef intRetryCount As Int32) As Boolean
        Const PROGSN As Integer = 0

        ' UPDATE文に渡す条件文
        Dim strWHELE As String = _
                        "[ID]='WKZ20' AND [CodeI]=202"

        ' INSERT文に渡すフィールド名の集まり
        Dim strFilds As String() = New String() {"ID", "CodeI", "DataI"}

        ' INSERT文に渡す値の集まり
        Dim strValues As String() = New String() { _
                                "'WKZ20'", _
                                "202", _
                                CStr(IIf(mUseReportRevised(1) = True, "1", "0"))}

        ' This is the last setter in the file, and it follows the same UPDATE-plus-INSERT pairing
        ' through ExecuteSql as the others.
        setUseReportRevised = _
                ExecuteSql(dbCommand, intRetryCount, _
                            GetSqlTextForUpdateG(strFilds, strValues, strWHELE), _
                            GetSqlTextForInsertG(strFilds, strValues), _
                            Nothing)
        strFilds = Nothing
        strValues = Nothing
    End Function

#End Region

#Region "ラベル"

    ''' <summary>
    '''     バーコード投入用ラベル(A-4・10面)帳票名を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.04.06) 作成
    ''' </history>
    Private Sub getBarLabelRptName(ByRef tblGeneral As DataTable)
        ' In this group PROGSN is the CodeI itself. Its value 110 is converted with CStr and
        ' joined into the filter under ID 'PLY00'.
        Const PROGSN As Integer = 110
        Dim rows As DataRow() = tblGeneral.Select("[ID]='PLY00' AND [CodeI]=" & CStr(PROGSN))
        If rows.Length > 0 Then
            ' Only DataS is read. The report name replaces element 1 when a row exists and
            ' otherwise stays as it was. No setter in this file writes the 'PLY00' rows.
            mBarLabelRptName(1) = GetString(rows(0).Item("DataS"))
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     宛名ラベル(A-4・8面)帳票名を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.04.08) 作成
    ''' </history>
    Private Sub getAtenaLabelRptName(ByRef tblGeneral As DataTable)
        ' Same lookup as getBarLabelRptName, with CodeI 121 under 'PLY00'.
        Const PROGSN As Integer = 121
        Dim rows As DataRow() = tblGeneral.Select("[ID]='PLY00' AND [CodeI]=" & CStr(PROGSN))
        If rows.Length > 0 Then
            mAtenaLabelRptName(1) = GetString(rows(0).Item("DataS"))
        End If
        rows = Nothing
    End Sub

    ''' <summary>
    '''     データ入力用親展ラベル帳票名を取得します
    ''' </summary>
    ''' <history>
    '''     Ver.2.0.0  (2012.04.06) 作成
    ''' </history>
    Private Sub getKSenseiLabelRptName(ByRef tblGeneral As DataTable)
        ' CodeI 122 under 'PLY00'. Like the other two label names, it is read through GetString
        ' with a single argument.
        Const PROGSN As Integer = 122
        Dim rows As DataRow() = tblGeneral.Select("[ID]='PLY00' AND [CodeI]=" & CStr(PROGSN))
        If rows.Length > 0 Then
            mKSenseiLabelRptName(1) = GetString(rows(0).Item("DataS"))
        End If
        rows = Nothing
    End Sub

#End Region

#End Region

End Class
