' Reads and saves a group of settings for the SystemSetting class, each stored as one row of a
' general table keyed by ID and CodeI, with the value in DataI (integer) or DataS (string). Each
' get method filters an already loaded DataTable with Select, uses only the first matching row,
' and writes element 1 of the matching m-prefixed array field; if no row matches, the field keeps
' whatever value it already had. Each set method builds parallel Column and Value arrays, with
' every value already written as SQL literal text. It passes ExecuteSql an update text, filtered
' by the same ID/CodeI condition the getter selects on, and an insert text with the same values,
' then returns ExecuteSql's Boolean result. A getter and its setter must agree on the ID, the
' CodeI and the encoding of the value, or a saved setting will read back differently.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.Data.Common

Partial Public Class SystemSetting
    Inherits SettingBasis

    '選挙人登録
#Region "立会人・選挙立会人"

#End Region

    '投票所情報
#Region "投票所情報"

    '開票者数・開票区名

#End Region

    '選挙データ
#Region "選挙データ"

    'リストのZIP圧縮

    'カスタムコード使用

    '投票区数複数

    '抹消者は投票出来る

    '移動者入力時の選挙人追加

    '投票所時計の表示・選管入力

    '開票結果入力時の開票区,期日前,当日選択設定

#End Region

    'エラーログ出力先

#Region "立会人・選挙立会人"

    ''' <summary>
    ''' Reads row WKU20/100 and treats DataI as a bit mask: bit value 2 sets mSumVoterAddBefore and
    ''' bit value 4 sets mSumVoterAddAbsent. For example, DataI 6 makes both True, 4 makes only
    ''' Absent True, and 1 makes both False because bit value 1 is not examined.
    ''' </summary>
    Private Sub getSumVoterAdd(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        'WKU20 的所者数での期日前等の立会人に対する操作
        data_rows = tblGeneral.Select("[ID]='WKU20' AND [CodeI]=100")

        ' With no matching row both flags are left as they were, so a missing row does not reset
        ' them to False.
        If (data_rows.Length > 0) Then
            With Me
                Dim intCodeData As Integer = GetInteger(data_rows(0)("DataI"), 0)
                Me.mSumVoterAddBefore(1) = (intCodeData And 2) = 2 '3bitから2bit目を取得
                Me.mSumVoterAddAbsent(1) = (intCodeData And 4) = 4 '3bitから3bit目を取得
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds the DataI mask from the two flags alone, so both True gives 2 Or 4 = 6 and only
    ''' Absent gives 4. Any other bit that was set in the stored value is written back as 0.
    ''' </summary>
    Private Function setSumVoterAdd(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean

        Dim intCodeData As Integer = 0
        If (Me.mSumVoterAddBefore(1)) Then intCodeData = intCodeData Or 2
        If (Me.mSumVoterAddAbsent(1)) Then intCodeData = intCodeData Or 4

        ' Column and Value are matched by position, so the two arrays must keep the same order and
        ' length. The ID value carries its own quotes ('WKU20'), while numbers are written bare.
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKU20'", _
                     "100", _
                     intCodeData.ToString}

        ' The update text is filtered by exactly the condition getSumVoterAdd selects on, so the
        ' row written here is the row read there.
        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKU20' AND [CodeI]=100"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

#End Region

    '投票所情報
#Region "投票所情報"

    ''' <summary>
    ''' Reads row WKU20/101 into mAcceptExecuteUseDefault.
    ''' </summary>
    Private Sub getAcceptExecuteUseDefault(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKU20' AND [CodeI]=101")

        If (data_rows.Length > 0) Then
            With Me
                ' Any nonzero DataI counts as True here, so 5 gives True. Several getters below
                ' instead compare with 1, where 5 would give False.
                Me.mAcceptExecuteUseDefault(1) = .GetInteger(data_rows(0)("DataI")) <> 0
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Saves the flag to WKU20/101 as "1" or "0". IIf returns Object, so CType turns it back into
    ''' String for the Value array.
    ''' </summary>
    Private Function setAcceptExecuteUseDefault(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKU20'", _
                     "101", _
                     CType(IIf(Me.mAcceptExecuteUseDefault(1), "1", "0"), String)}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKU20' AND [CodeI]=101"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads row WKU20/102 into mAcceptDateNoCheck, using the same nonzero test as
    ''' getAcceptExecuteUseDefault.
    ''' </summary>
    Private Sub getAcceptDateNoCheck(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKU20' AND [CodeI]=102")

        If (data_rows.Length > 0) Then
            With Me
                Me.mAcceptDateNoCheck(1) = .GetInteger(data_rows(0)("DataI")) <> 0
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mAcceptDateNoCheck to WKU20/102 as 1 or 0, which the nonzero test reads back
    ''' unchanged.
    ''' </summary>
    Private Function setAcceptDateNoCheck(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKU20'", _
                     "102", _
                     CType(IIf(Me.mAcceptDateNoCheck(1), "1", "0"), String)}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKU20' AND [CodeI]=102"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads row WKU20/103 into mAcceptUseVoteSum.
    ''' </summary>
    Private Sub getAcceptUseVoteSum(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKU20' AND [CodeI]=103")

        If (data_rows.Length > 0) Then
            With Me
                ' Only exactly 1 is True, so a stored 2 reads as False.
                Me.mAcceptUseVoteSum(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mAcceptUseVoteSum to WKU20/103 as 1 or 0.
    ''' </summary>
    Private Function setAcceptUseVoteSum(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKU20'", _
                     "103", _
                     CType(IIf(Me.mAcceptUseVoteSum(1), "1", "0"), String)}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKU20' AND [CodeI]=103"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

#End Region

    '選挙データ
#Region "選挙データ"

    ''' <summary>
    ''' Reads the vote display kind from the row whose ID is WKUn0 and whose CodeI is 38. WKUn0 is
    ''' concatenated into the filter as it stands, and the setter uses it in the slot where the
    ''' other setters put a quoted literal such as 'WKU20'.
    ''' </summary>
    Private Sub getVoteNumRate(ByRef tblGeneral As DataTable)

        Dim strSql As String

        strSql = "[ID]=" & WKUn0 & " AND [CodeI]=38"

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select(strSql)

        ' When SystemBefore is False and the WKUn0/38 row is missing, falls back to row WKU20/105.
        ' The setter writes only to WKUn0/38, so once that row has been saved the fallback is no
        ' longer reached.
        If (Not SystemBefore AndAlso data_rows.Any = False) Then
            data_rows = tblGeneral.Select("[ID]='WKU20' AND [CodeI]=105")
        End If

        If (data_rows.Length > 0) Then
            With Me
                Dim intResult As Integer = .GetInteger(data_rows(0)("DataI"))
                ' DataI 0 selects 投票率, and any other value, for example 1 or 7, selects 投票数.
                Select Case intResult
                    Case 0 : Me.mVoteNumRate(1) = VoteViewKind.投票率
                    Case Else : Me.mVoteNumRate(1) = VoteViewKind.投票数
                End Select
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Stores the integer value of the mVoteNumRate enum under WKUn0/38, never under WKU20/105.
    ''' </summary>
    Private Function setVoteNumRate(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {WKUn0, _
                     "38", _
                     CInt(Me.mVoteNumRate(1)).ToString}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]=" & WKUn0 & " AND [CodeI]=38"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

#End Region

#Region "選挙データ"

    ''' <summary>
    ''' Reads row WKU20/106 into mZipCompress, where only DataI = 1 counts as True.
    ''' </summary>
    Private Sub getZipCompress(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKU20' AND [CodeI]=106")

        If (data_rows.Length > 0) Then
            With Me
                Me.mZipCompress(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mZipCompress to WKU20/106 as 1 or 0.
    ''' </summary>
    Private Function setZipCompress(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKU20'", _
                     "106", _
                     CType(IIf(Me.mZipCompress(1), "1", "0"), String)}


        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKU20' AND [CodeI]=106"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Row WKZ00/0 holds two settings: DataS carries the custom code text and DataI carries the
    ''' flag for whether it is used (True only for 1).
    ''' </summary>
    Private Sub getCustomCode(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=0")

        If (data_rows.Length > 0) Then
            With Me
                Me.mCustomCode(1) = .GetString(data_rows(0)("DataS"))
                Me.mCustomCodeUse(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Saves both the code text and the use flag in one row, so both parts are always written
    ''' together.
    ''' </summary>
    Private Function setCustomCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataS", _
                     "DataI"}
        ' GetSqlStringValue turns the code text into the literal form placed in the statement, as
        ' is done for every DataS value in this file.
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "0", _
                     GetSqlStringValue(Me.mCustomCode(1)), _
                     CType(IIf(Me.mCustomCodeUse(1), "1", "0"), String)}


        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=0"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads row WKZ00/1 into mAcceptFamlyCodeUse, where only 1 counts as True.
    ''' </summary>
    Private Sub getAcceptFamlyCodeUse(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=1")

        If (data_rows.Length > 0) Then
            With Me
                Me.mAcceptFamlyCodeUse(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mAcceptFamlyCodeUse to WKZ00/1 as 1 or 0.
    ''' </summary>
    Private Function setAcceptFamlyCodeUse(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "1", _
                     CType(IIf(Me.mAcceptFamlyCodeUse(1), "1", "0"), String)}


        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=1"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads row WKZ00/2 into mPluralWard, where only 1 counts as True.
    ''' </summary>
    Private Sub getPluralWard(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=2")

        If (data_rows.Length > 0) Then
            With Me
                Me.mPluralWard(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Unlike the other setters, this one takes both statement texts from GetToSaveSqlPluralWard:
    ''' element 0 is passed as the update text and element 1 as the insert text. That call must
    ''' therefore return at least two elements.
    ''' </summary>
    Private Function setPluralWard(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim ColumnValue() As String = Me.GetToSaveSqlPluralWard()

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    ColumnValue(0), _
                    ColumnValue(1), _
                    Nothing)

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads row WKZ00/3 into mErasedCanVote, where only 1 counts as True.
    ''' </summary>
    Private Sub getErasedCanVote(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=3")

        If (data_rows.Length > 0) Then
            With Me
                Me.mErasedCanVote(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mErasedCanVote to WKZ00/3 as 1 or 0.
    ''' </summary>
    Private Function setErasedCanVote(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "3", _
                     CType(IIf(Me.mErasedCanVote(1), "1", "0"), String)}


        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=3"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads row WKZ00/4 into mTransAddVoter, where only 1 counts as True.
    ''' </summary>
    Private Sub getTransAddVoter(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=4")

        If (data_rows.Length > 0) Then
            With Me
                Me.mTransAddVoter(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mTransAddVoter to WKZ00/4 as 1 or 0.
    ''' </summary>
    Private Function setTransAddVoter(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "4", _
                     CType(IIf(Me.mTransAddVoter(1), "1", "0"), String)}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=4"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Uses the same bit scheme as getSumVoterAdd, but on row WKZ00/5: bit value 2 sets
    ''' mCounterUseBefore and bit value 4 sets mCounterUseAbsent. For example, DataI 2 gives Before
    ''' True and Absent False.
    ''' </summary>
    Private Sub getCounterUse(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=5")

        If (data_rows.Length > 0) Then
            With Me
                Dim intCodeData As Integer = .GetInteger(data_rows(0)("DataI"), 0)
                Me.mCounterUseBefore(1) = (intCodeData And 2) = 2
                Me.mCounterUseAbsent(1) = (intCodeData And 4) = 4
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds the mask from the two flags alone, so any other stored bit is dropped on save.
    ''' </summary>
    Private Function setCounterUse(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean

        Dim intCodeData As Integer = 0
        If (Me.mCounterUseBefore(1)) Then intCodeData = intCodeData Or 2
        If (Me.mCounterUseAbsent(1)) Then intCodeData = intCodeData Or 4

        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "5", _
                     intCodeData.ToString}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=5"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Maps DataI to the enum: 1 gives ALWAYS_ADD, 2 gives NONE, and every other value, including
    ''' 0, gives VOTED_ADD.
    ''' </summary>
    Private Sub getTransPrefAddVoter(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=6")

        If (data_rows.Length > 0) Then
            With Me
                Select Case .GetInteger(data_rows(0)("DataI"))
                    Case 1 : Me.mTransPrefAddVoter(1) = TransPrefAddVoterKind.ALWAYS_ADD
                    Case 2 : Me.mTransPrefAddVoter(1) = TransPrefAddVoterKind.NONE
                    Case Else : Me.mTransPrefAddVoter(1) = TransPrefAddVoterKind.VOTED_ADD
                End Select
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Stores the integer value of mTransPrefAddVoter under WKZ00/6.
    ''' </summary>
    Private Function setTransPrefAddVoter(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "6", _
                     CInt(Me.mTransPrefAddVoter(1)).ToString}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=6"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Row WKZ00/7 combines a text in DataS with a kind and a place packed into DataI. The DataI
    ''' part is decoded only when usable text is present.
    ''' </summary>
    Private Sub getAcceptExecuteDay(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]='WKZ00' AND [CodeI]=7")

        If (data_rows.Length > 0) Then
            Dim intResult As Integer
            Dim intPlace As Integer

            ' The stored text is passed through GetString together with the current field value as
            ' its second argument, and the result replaces the field.
            Me.mAcceptTextExecuteDay(1) = Me.GetString(Me.GetString(data_rows(0)("DataS")), Me.mAcceptTextExecuteDay(1))
            ' The text "0" means no text; setAcceptExecuteDay writes '0' when the text is empty,
            ' and that is turned back into Nothing here.
            If (Me.mAcceptTextExecuteDay(1) IsNot Nothing AndAlso Me.mAcceptTextExecuteDay(1).Equals("0")) Then
                Me.mAcceptTextExecuteDay(1) = Nothing
            End If

            ' Without text, the kind is forced to NONE and the place to 0, whatever DataI holds.
            If (Me.mAcceptTextExecuteDay(1) IsNot Nothing) Then
                intResult = Me.GetInteger(data_rows(0)("DataI"))
                ' DataI splits into thousands and a remainder. For 2015 the place is 15 and (2015
                ' \ 1000) * 1000 = 2000 selects JP; for 1003 the kind is GG and the place 3.
                intPlace = intResult Mod 1000
                ' A value under 1000, such as 15, lands in Case 0, giving NONE with the place
                ' reset to 0. A value such as 3005 matches no case, so both fields keep their
                ' previous values.
                Select Case (intResult \ 1000) * 1000
                    Case 1000
                        Me.mAcceptExecuteDay(1) = AcceptExecuteDayKind.GG
                        Me.mAcceptPlaceExecuteDay(1) = intPlace
                    Case 2000
                        Me.mAcceptExecuteDay(1) = AcceptExecuteDayKind.JP
                        Me.mAcceptPlaceExecuteDay(1) = intPlace
                    Case 0
                        Me.mAcceptExecuteDay(1) = AcceptExecuteDayKind.NONE
                        Me.mAcceptPlaceExecuteDay(1) = 0
                End Select
            Else
                Me.mAcceptExecuteDay(1) = AcceptExecuteDayKind.NONE
                Me.mAcceptPlaceExecuteDay(1) = 0
            End If

        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' DataI is saved as the kind's integer value plus the place. The getter can only split this
    ''' back when the place stays below 1000 and the kind's value is one of the thousands it
    ''' recognises (0, 1000 or 2000).
    ''' </summary>
    Private Function setAcceptExecuteDay(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI", _
                     "DataS"}
        Dim Value() As String = _
                    {"'WKZ00'", _
                     "7", _
                     (CInt(Me.mAcceptExecuteDay(1)) + Me.mAcceptPlaceExecuteDay(1)).ToString, _
                     "'0'"}

        ' DataS is the last column, so the last Value slot is replaced. An empty or Nothing text
        ' keeps the '0' literal, which the getter maps back to Nothing.
        If Not String.IsNullOrEmpty(Me.mAcceptTextExecuteDay(1)) Then
            Value(Value.Length - 1) = Me.GetSqlStringValue(Me.mAcceptTextExecuteDay(1))
        End If

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]='WKZ00' AND [CodeI]=7"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

#End Region

    ''' <summary>
    ''' Reads the row whose ID is WKZn0 and whose CodeI is 0. Only DataI = 1 counts as True.
    ''' </summary>
    Private Sub getLoginPasswordOmit(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]=" & Me.WKZn0 & " AND [CodeI]=0")

        If (data_rows.Length > 0) Then
            With Me
                Me.mLoginPasswordOmit(1) = .GetInteger(data_rows(0)("DataI")) = 1
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes mLoginPasswordOmit under the WKZn0/0 row as 1 or 0, using WKZn0 unchanged both as the
    ''' ID value and in the update filter.
    ''' </summary>
    Private Function setLoginPasswordOmit(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataI"}
        Dim Value() As String = _
                    {Me.WKZn0, _
                     "0", _
                     CType(IIf(Me.mLoginPasswordOmit(1), "1", "0"), String)}

        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]=" & Me.WKZn0 & " AND [CodeI]=0"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads only DataS of the WKZn0/1 row into mErrorLogDirPath; the row's DataI is ignored.
    ''' </summary>
    Private Sub getErrorLogDirPath(ByRef tblGeneral As DataTable)

        Dim data_rows() As DataRow

        data_rows = tblGeneral.Select("[ID]=" & Me.WKZn0 & " AND [CodeI]=1")

        If (data_rows.Length > 0) Then
            With Me
                Me.mErrorLogDirPath(1) = .GetString(data_rows(0)("DataS"))
            End With
        End If

        data_rows = Nothing

    End Sub

    ''' <summary>
    ''' Writes only the DataS column, so the update changes just the path text in the WKZn0/1 row.
    ''' </summary>
    Private Function setErrorLogDirPath(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean

        Dim blnResult As Boolean
        Dim Column() As String = _
                    {"ID", _
                     "CodeI", _
                     "DataS"}
        ' The path goes through GetSqlStringValue so it is placed as a string literal, the same
        ' way the custom code text is.
        Dim Value() As String = _
                    {Me.WKZn0, _
                     "1", _
                     Me.GetSqlStringValue(Me.mErrorLogDirPath(1))}


        blnResult = Me.ExecuteSql(dbCommand, intRetryCount, _
                    Me.GetSqlTextForUpdateG(Column, Value, "[ID]=" & Me.WKZn0 & " AND [CodeI]=1"), _
                    Me.GetSqlTextForInsertG(Column, Value), _
                    Nothing)

        Column = Nothing
        Value = Nothing

        Return blnResult

    End Function

End Class
