Imports System.Data.SqlClient
Imports Microsoft.Win32

Partial Public Class SystemSetting
    Inherits SettingBasis

#Region "汎用"

    ''' <summary>
    ''' Writes the in-memory flag mAcceptAfterMsg(1) into the general-settings row keyed by WKUn0
    ''' and CodeI 21, storing True as "1" and False as "0" in DataI. ExecuteSql gets two texts: one
    ''' from GetSqlTextForUpdateG, filtered by strWhere, and one from GetSqlTextForInsertG for the
    ''' same three fields. Its Boolean result is returned unchanged.
    ''' </summary>
    Private Function setAcceptAfterMsg(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The WHERE text and the first two entries of arrValue must name the same row. If the code
        ' here and in arrValue drift apart, the update and the insert aim at different keys. The
        ' number 21 is concatenated as text after WKUn0's text.
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 21
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        ' Putting the Integer 21 and the Object returned by IIf into a String array relies on
        ' implicit conversion, so this only compiles with Option Strict Off. Both values end up as
        ' text such as "21" and "1".
        Dim arrValue() As String = {WKUn0, 21, IIf(mAcceptAfterMsg(1), "1", "0")}

        ' dbCommand and intRetryCount are forwarded ByRef, so whatever ExecuteSql does to them is
        ' visible to this method's caller.
        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function
#End Region

#Region "エクセル出力"
    ''' <summary>
    ''' Loads CodeI 22 from a table the caller has already filled. DataTable.Select filters in
    ''' memory. When no row matches, mUseExcelReport(1) keeps whatever value it had before. When
    ''' several rows match, only the first is read.
    ''' </summary>
    Private Sub getUseExcelReport(ByRef tblGeneral As DataTable)
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=22")
        If arrResult.Length > 0 Then
            ' Only a stored 1 gives True. A stored 0, 2 or any other integer gives False, which
            ' matches the "1"/"0" that setUseExcelReport writes.
            mUseExcelReport(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of getUseExcelReport. It must keep CodeI 22, or a saved value would not be the
    ''' one read back.
    ''' </summary>
    Private Function setUseExcelReport(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 22
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 22, IIf(mUseExcelReport(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function
#End Region

#Region "エクセル表示"
    ''' <summary>
    ''' 保存前に確認
    ''' </summary>
    Private Sub getXLSPrevToSave(ByRef tblGeneral As DataTable)
        ' Same lookup for CodeI 23. A missing row leaves mXLSPrevToSave(1) unchanged.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=23")
        If arrResult.Length > 0 Then
            mXLSPrevToSave(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Saves mXLSPrevToSave(1) under CodeI 23 as "1" or "0", mirroring the getter above.
    ''' </summary>
    Private Function setXLSPrevToSave(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 23
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 23, IIf(mXLSPrevToSave(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function
#End Region


    ''' <summary>
    ''' 家族バーコード機能使用する
    ''' </summary>
    Private Sub getUseFamilyBarcode(ByRef tblGeneral As DataTable)
        ' CodeI 24, read with the same rule: a stored 1 means True, and a missing row changes
        ' nothing.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=24")
        If arrResult.Length > 0 Then
            mUseFamilyBarcode(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes CodeI 24. The code must stay in step with getUseFamilyBarcode.
    ''' </summary>
    Private Function setUseFamilyBarcode(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 24
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 24, IIf(mUseFamilyBarcode(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 端末ごとの確認
    ''' </summary>
    Private Sub getUseTerminalRestriction(ByRef tblGeneral As DataTable)
        ' CodeI 25, using the same first-row, equals-1 rule.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=25")
        If arrResult.Length > 0 Then
            mUseTerminalRestriction(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes mUseTerminalRestriction(1) under CodeI 25 as "1" or "0".
    ''' </summary>
    Private Function setUseTerminalRestriction(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 25
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 25, IIf(mUseTerminalRestriction(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' Reads a text setting from DataS rather than DataI, under CodeI 26. Nothing is passed to
    ''' GetString as its second argument. As elsewhere, the field is left alone when no row exists.
    ''' </summary>
    Private Sub getDefaultReturnCode(ByRef tblGeneral As DataTable)
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=26")
        If arrResult.Length > 0 Then
            mDefaultReturnCode(1) = GetString(arrResult(0).Item("DataS"), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Text counterpart of getDefaultReturnCode. Its field list names DataS, so the DataI column is
    ''' not part of this write.
    ''' </summary>
    Private Function setDefaultReturnCode(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 26
        Dim arrField() As String = {"ID", "CodeI", "DataS"}
        ' The string goes through GetSqlStringValue before it reaches the SQL text. The ID and the
        ' code 26 are placed in the text as they are.
        Dim arrValue() As String = {WKUn0, 26, GetSqlStringValue(mDefaultReturnCode(1))}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 漢字氏名有りの場合の使用条件
    ''' </summary>
    Private Sub getAcceptUseConditionKanjisimei(ByRef tblGeneral As DataTable)
        ' CodeI 27, a Boolean read where only a stored 1 means True.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=27")
        If arrResult.Length > 0 Then
            mAcceptUseConditionKanjisimei(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes CodeI 27 as "1" or "0".
    ''' </summary>
    Private Function setAcceptUseConditionKanjisimei(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 27
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 27, IIf(mAcceptUseConditionKanjisimei(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 氏名テキストに収める
    ''' </summary>
    Private Sub getAcceptUseNameTextFit(ByRef tblGeneral As DataTable)
        ' The codes skip from 27 to 30 here. Codes 28 and 29 appear further down under the ID
        ' 'WKU10'.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=30")
        If arrResult.Length > 0 Then
            mAcceptUseNameTextFit(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes mAcceptUseNameTextFit(1) under CodeI 30.
    ''' </summary>
    Private Function setAcceptUseNameTextFit(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 30
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 30, IIf(mAcceptUseNameTextFit(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 住所検索可能
    ''' </summary>
    Private Sub getAcceptSearchAddress(ByRef tblGeneral As DataTable)
        ' CodeI 31, same rule as the other equals-1 flags.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=31")
        If arrResult.Length > 0 Then
            mAcceptSearchAddress(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes CodeI 31 as "1" or "0".
    ''' </summary>
    Private Function setAcceptSearchAddress(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 31
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 31, IIf(mAcceptSearchAddress(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 町域のみでも検索可能
    ''' </summary>
    Private Sub getSearchForOnlyWard(ByRef tblGeneral As DataTable)
        ' CodeI 32, with the same first-row lookup.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=32")
        If arrResult.Length > 0 Then
            mSearchForOnlyWard(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes mSearchForOnlyWard(1) under CodeI 32.
    ''' </summary>
    Private Function setSearchForOnlyWard(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 32
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 32, IIf(mSearchForOnlyWard(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 期日前投票所を使う
    ''' </summary>
    Private Sub getUseAbsenceVotingDay(ByRef tblGeneral As DataTable)
        ' CodeI 33, with the same first-row lookup.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=33")
        If arrResult.Length > 0 Then
            mUseAbsenceVotingDay(1) = (GetInteger(arrResult(0).Item("DataI")) = 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes mUseAbsenceVotingDay(1) under CodeI 33.
    ''' </summary>
    Private Function setUseAbsenceVotingDay(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 33
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 33, IIf(mUseAbsenceVotingDay(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' BA7n削除時間
    ''' </summary>
    Private Sub getBA7nRemovalTime(ByRef tblGeneral As DataTable)
        ' An integer setting with a lower bound. The current value of mBA7nRemovalTime(1) is
        ' handed to GetInteger as its second argument. Any result below 3 is then raised to 3, so
        ' a stored 1 loads as 3 and a stored 10 stays 10.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=34")
        If arrResult.Length > 0 Then
            mBA7nRemovalTime(1) = GetInteger(arrResult(0).Item("DataI"), mBA7nRemovalTime(1))

            ' The floor applies only when a row exists, and only on load. setBA7nRemovalTime
            ' writes whatever is in memory, so a value of 2 set in code is saved as 2 and comes
            ' back as 3 on the next load.
            If mBA7nRemovalTime(1) < 3 Then
                mBA7nRemovalTime(1) = 3
            End If
        End If
    End Sub

    Private Function setBA7nRemovalTime(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 34
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        ' The integer is written with ToString rather than as a flag, so DataI holds the number
        ' itself, for example "5".
        Dim arrValue() As String = {WKUn0, 34, mBA7nRemovalTime(1).ToString}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 在外不在ラプス直入
    ''' </summary>
    Private Sub getAbsenceLapseImmediately(ByRef tblGeneral As DataTable)
        ' Unlike the equals-1 checks above, any nonzero DataI counts as True here. A value of 0 is
        ' passed to GetInteger as its second argument.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=35")
        If arrResult.Length > 0 Then
            mAbsenceLapseImmediately(1) = (GetInteger(arrResult(0).Item("DataI"), 0) <> 0)
        End If
    End Sub

    Private Function setAbsenceLapseImmediately(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 35
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        ' True is stored as "3", not "1". The getter's nonzero test reads 3 back as True, so the
        ' round trip holds. Changing that getter to test for 1 would make a saved True load as
        ' False.
        Dim arrValue() As String = {WKUn0, 35, IIf(mAbsenceLapseImmediately(1), "3", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' 転出ありメッセージ
    ''' </summary>
    Private Sub getAcceptMovedNoneMessage(ByRef tblGeneral As DataTable)
        ' CodeI 36 also uses the nonzero test. Its setter writes "1", which reads back as True.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=36")
        If arrResult.Length > 0 Then
            mAcceptMovedNoneMessage(1) = (GetInteger(arrResult(0).Item("DataI"), 0) <> 0)
        End If
    End Sub

    ''' <summary>
    ''' Writes mAcceptMovedNoneMessage(1) under CodeI 36 as "1" or "0".
    ''' </summary>
    Private Function setAcceptMovedNoneMessage(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 36
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 36, IIf(mAcceptMovedNoneMessage(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    '2015/12/02
    ''' <summary>
    ''' 仮登録メッセージ
    ''' </summary>
    Private Sub getAcceptConfirmDeputy(ByRef tblGeneral As DataTable)
        ' CodeI 37 uses the same nonzero test as CodeI 35 and 36.
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & WKUn0 & " AND [CodeI]=37")
        If arrResult.Length > 0 Then
            mAcceptConfirmDeputy(1) = (GetInteger(arrResult(0).Item("DataI"), 0) <> 0)
        End If
    End Sub

    ''' <summary>
    ''' Writes mAcceptConfirmDeputy(1) under CodeI 37 as "1" or "0".
    ''' </summary>
    Private Function setAcceptConfirmDeputy(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Dim strWhere As String = "[ID]=" & WKUn0 & " AND [CodeI]=" & 37
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {WKUn0, 37, IIf(mAcceptConfirmDeputy(1), "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function
#Region "ワード委員会表示"
    ''' <summary>
    ''' Hands the work to the Boolean overload of getFromGeneral with CodeI "135". The array element
    ''' mWordCommitieOnLabel(1) is passed ByRef, so the helper writes straight into it, and only
    ''' when a row matches.
    ''' </summary>
    Private Sub getWordComittieOnLabel(ByRef tblGeneral As DataTable)
        getFromGeneral(tblGeneral, WKUn0, "135", mWordCommitieOnLabel(1))
    End Sub

    Private Function setWordComittieOnLabel(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' The Boolean overload of setToGeneral is chosen because mWordCommitieOnLabel(1) is
        ' Boolean. The get and the set must pass the same ID and code text.
        Return setToGeneral(strComputerName, dbCommand, intRetryCount, WKUn0, "135", mWordCommitieOnLabel(1))
    End Function
#End Region
    ''' <summary>
    ''' Shared form of the per-setting getters. id and codeI are pasted into the filter unchanged,
    ''' so a text ID must arrive already quoted. For example, "'WKU10'" gives [ID]='WKU10' AND
    ''' [CodeI]=28. The overload is picked by the type of into.
    ''' </summary>
    Private Sub getFromGeneral(ByRef tblGeneral As DataTable, ByVal id As String, ByVal codeI As String, ByRef into As Boolean)
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & id & " AND [CodeI]=" & codeI)
        If arrResult.Length > 0 Then
            ' As in the dedicated getters, only a stored 1 sets True. With no matching row, into
            ' is never assigned and keeps the caller's value.
            into = GetInteger(arrResult(0).Item("DataI")) = 1
        End If
    End Sub

    ''' <summary>
    ''' The String overload reads DataS. Unlike getDefaultReturnCode, it calls GetString with a
    ''' single argument.
    ''' </summary>
    Private Sub getFromGeneral(ByRef tblGeneral As DataTable, ByVal id As String, ByVal codeI As String, ByRef into As String)
        Dim arrResult() As DataRow = tblGeneral.Select("[ID]=" & id & " AND [CodeI]=" & codeI)
        If arrResult.Length > 0 Then
            into = GetString(arrResult(0).Item("DataS"))
        End If
    End Sub

    ''' <summary>
    ''' Shared Boolean writer. The same id and codeI text appear both in the WHERE clause and in
    ''' arrValue. A quoted id such as "'WKU10'" is therefore passed on with its quotes in both
    ''' places.
    ''' </summary>
    Private Function setToGeneral(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer, ByVal id As String, ByVal codeI As String, ByVal value As Boolean) As Boolean
        Dim strWhere As String = "[ID]=" & id & " AND [CodeI]=" & codeI
        Dim arrField() As String = {"ID", "CodeI", "DataI"}
        Dim arrValue() As String = {id, codeI, IIf(value, "1", "0")}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' Shared String writer. The value goes through GetSqlStringValue into DataS, while id and
    ''' codeI are used as raw text, as in the Boolean overload.
    ''' </summary>
    Private Function setToGeneral(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer, ByVal id As String, ByVal codeI As String, ByVal value As String) As Boolean
        Dim strWhere As String = "[ID]=" & id & " AND [CodeI]=" & codeI
        Dim arrField() As String = {"ID", "CodeI", "DataS"}
        Dim arrValue() As String = {id, codeI, GetSqlStringValue(value)}

        Return ExecuteSql(dbCommand, intRetryCount, _
                                GetSqlTextForUpdateG(arrField, arrValue, strWhere), _
                                GetSqlTextForInsertG(arrField, arrValue), Nothing)
    End Function

    ''' <summary>
    ''' Codes 28 and 29 live under the ID 'WKU10' rather than WKUn0, so these rows are separate from
    ''' any WKUn0 row with the same code.
    ''' </summary>
    Private Sub getAcceptStayUseWord(ByRef tblGeneral As DataTable)
        getFromGeneral(tblGeneral, "'WKU10'", "28", mAcceptStayUseWord(1))
    End Sub

    ''' <summary>
    ''' The "'WKU10'" and "28" here must match getAcceptStayUseWord exactly, quotes included.
    ''' </summary>
    Private Function setAcceptStayUseWord(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "28", mAcceptStayUseWord(1))
    End Function

    ''' <summary>
    ''' Reads CodeI 29 under 'WKU10' through the Boolean overload.
    ''' </summary>
    Private Sub getAcceptPostUseWord(ByRef tblGeneral As DataTable)
        getFromGeneral(tblGeneral, "'WKU10'", "29", mAcceptPostUseWord(1))
    End Sub

    ''' <summary>
    ''' Writes CodeI 29 under 'WKU10'. The key must match getAcceptPostUseWord.
    ''' </summary>
    Private Function setAcceptPostUseWord(ByRef strComputerName As String, ByRef dbCommand() As Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        Return setToGeneral(strComputerName, dbCommand, intRetryCount, "'WKU10'", "29", mAcceptPostUseWord(1))
    End Function
End Class
