' Copies settings between rows of a DataTable and the instance's per-setting arrays, where element
' 1 holds the value being edited. Each get routine selects rows by fixed c_id and c_key values,
' reads c_data or c_ad from the first match into element 1, and then normalises it: text "0"
' becomes Nothing, and negative integers become 0. Each set routine builds a list of column names
' and a matching list of SQL literals. It passes ExecuteSql both an update text, filtered by the
' same c_id/c_key condition, and an insert text, together with the caller's command array and
' retry count. A get and set pair share one c_id/c_key, so a value read by one is written back to
' the same row by the other.
Option Compare Text

Imports System.Data.Common

Partial Public Class SystemSetting
    Inherits SettingBasis


    '----------------------------------------------------------------------------------------------------
    '[p_idx]='35'　→　[c_id]='35'(選挙管理委員会を置く県の条例)

    '----------------------------------------------------------------------------------------------------
    Private Function setAcceptTextLine(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '開票事務処理基準1.受付番号総記
        Dim strWhere As String = "[c_id]='80' AND [c_key]='7'"
        ' strField1 and strField2 are parallel: each element of strField2 is the SQL literal for
        ' the column at the same position in strField1. The last column, c_data, starts as '0' so
        ' that an empty setting is still stored.
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        Dim strField2() As String = {"'80'", "'7'", "'0'", "'0'"}

        ' When no text is set, c_data keeps the placeholder '0' instead of an empty literal.
        If Not String.IsNullOrEmpty(mAcceptTextLine(1)) Then
            ' Only the last slot (c_data) is replaced. The value goes through GetSqlStringValue so
            ' that it becomes an SQL string literal.
            strField2(strField2.Length - 1) = Me.GetSqlStringValue(mAcceptTextLine(1))
        End If

        ' The function returns ExecuteSql's Boolean. The update text is filtered by strWhere, and
        ' the insert text carries all four columns, including c_skey '0'.
        setAcceptTextLine = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        ' Erase sets both local array variables to Nothing once the SQL text has been built.
        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads the c_id '80', c_key '8' row. It is the read side of setAcceptTextSex, which writes
    ''' '0' when no text is set.
    ''' </summary>
    Private Sub getAcceptTextSex(ByRef tblTormedex As DataTable)
        '開票事務処理基準2.男女別合計
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='80' AND [c_key]='8'")

        ' When no row matches, mAcceptTextSex(1) keeps whatever value it already had.
        If drRead.Length > 0 Then
            ' The current value is passed to GetString as its second argument, and the result
            ' replaces element 1.
            mAcceptTextSex(1) = Me.GetString(drRead(0).Item("c_data"), mAcceptTextSex(1))

            ' Turns the stored placeholder back into "no value". Round trip: Nothing is written as
            ' '0', and '0' is read back as Nothing.
            If Not mAcceptTextSex(1) Is Nothing Then
                If mAcceptTextSex(1).Equals("0") Then mAcceptTextSex(1) = Nothing
            End If
        End If
        Erase drRead
    End Sub

    ''' <summary>
    ''' Writes mAcceptTextSex(1) to the c_id '80', c_key '8' row, storing '0' when the text is
    ''' Nothing or empty.
    ''' </summary>
    Private Function setAcceptTextSex(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '開票事務処理基準2.男女別合計
        Dim strWhere As String = "[c_id]='80' AND [c_key]='8'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        Dim strField2() As String = {"'80'", "'8'", "'0'", "'0'"}

        ' For example, mAcceptTextSex(1) = Nothing leaves c_data as '0', and getAcceptTextSex
        ' turns that back into Nothing.
        If Not String.IsNullOrEmpty(mAcceptTextSex(1)) Then
            strField2(strField2.Length - 1) = Me.GetSqlStringValue(mAcceptTextSex(1))
        End If

        setAcceptTextSex = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads the c_id '80', c_key '9' row with the same "0"-means-Nothing rule as getAcceptTextSex.
    ''' </summary>
    Private Sub getAcceptTextElect(ByRef tblTormedex As DataTable)
        '開票事務処理基準3.政党その他の種別
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='80' AND [c_key]='9'")

        If drRead.Length > 0 Then
            mAcceptTextElect(1) = Me.GetString(drRead(0).Item("c_data"), mAcceptTextElect(1))

            ' The Nothing check comes first because calling Equals on Nothing would throw.
            If Not mAcceptTextElect(1) Is Nothing Then
                If mAcceptTextElect(1).Equals("0") Then mAcceptTextElect(1) = Nothing
            End If
        End If
        Erase drRead
    End Sub

    ''' <summary>
    ''' Writes the c_id '80', c_key '9' row. This is the counterpart of getAcceptTextElect, and it
    ''' uses '0' for empty text.
    ''' </summary>
    Private Function setAcceptTextElect(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '開票事務処理基準3.政党その他の種別
        Dim strWhere As String = "[c_id]='80' AND [c_key]='9'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        Dim strField2() As String = {"'80'", "'9'", "'0'", "'0'"}

        If Not String.IsNullOrEmpty(mAcceptTextElect(1)) Then
            strField2(strField2.Length - 1) = Me.GetSqlStringValue(mAcceptTextElect(1))
        End If

        setAcceptTextElect = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' The filter uses only c_id '94', so the first row with that c_id supplies the value, whatever
    ''' its c_key.
    ''' </summary>
    Private Sub getPaperTextName(ByRef tblTormedex As DataTable)
        '(得票集計表(集計欄)名)
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='94'")

        If drRead.Length > 0 Then
            ' There is no "0" or Nothing conversion here, so any text read is kept as is.
            mPaperTextName(1) = Me.GetString(drRead(0).Item("c_data"), mPaperTextName(1))
        End If
        Erase drRead
    End Sub

    Private Function setPaperTextName(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '(得票集計表(集計欄)名)
        Dim strWhere As String = "[c_id]='94'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        ' Unlike the '80' setters, the value is converted unconditionally. The insert supplies
        ' c_key '01', but the update filter matches every c_id '94' row.
        Dim strField2() As String = {"'94'", "'01'", "'0'", Me.GetSqlStringValue(mPaperTextName(1))}

        setPaperTextName = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads c_data of the c_id '9B', c_key '03' row. The value is kept unchanged, with no
    ''' placeholder handling.
    ''' </summary>
    Private Sub getFontName(ByRef tblTormedex As DataTable)
        '開票所の得票集計表用FONT名
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='9B' AND [c_key]='03'")

        If drRead.Length > 0 Then
            mFontName(1) = Me.GetString(drRead(0).Item("c_data"), mFontName(1))
        End If
        Erase drRead
    End Sub

    Private Function setFontName(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '開票所の得票集計表用FONT名
        Dim strWhere As String = "[c_id]='9B' AND [c_key]='03'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        ' The font name goes into c_data on a row keyed '9B' / '03' / '0'.
        Dim strField2() As String = {"'9B'", "'03'", "'0'", Me.GetSqlStringValue(mFontName(1))}

        setFontName = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads an integer from the first c_id '35' row, whatever its c_key.
    ''' </summary>
    Private Sub getPlacePersonNumber(ByRef tblTormedex As DataTable)
        '選挙管理委員会を置く県の条例
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='35'")

        If drRead.Length > 0 Then
            ' The current value is passed to GetInteger as its second argument.
            mPlacePersonNumber(1) = Me.GetInteger(drRead(0).Item("c_data"), mPlacePersonNumber(1))

            ' Negative values are clamped to 0, so element 1 is never below zero after a
            ' successful read.
            If mPlacePersonNumber(1) < 0 Then
                mPlacePersonNumber(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    Private Function setPlacePersonNumber(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '選挙管理委員会を置く県の条例
        Dim strWhere As String = "[c_id]='35'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        ' The integer is stored as text, so 12 becomes GetSqlStringValue("12"). The insert uses
        ' c_key '1', while the update filter matches on c_id only.
        Dim strField2() As String = {"'35'", "'1'", "'0'", Me.GetSqlStringValue(mPlacePersonNumber(1).ToString)}

        setPlacePersonNumber = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' c_data on the '9C' / '01' row packs up to four integers joined by '+': town, Num1, Num2 and
    ''' Num3.
    ''' </summary>
    Private Sub getPlaceAddCode(ByRef tblTormedex As DataTable)
        '条例追加コード  - ①町名
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='9C' AND [c_key]='01'")
        If drRead.Length > 0 Then
            ' GetString is called without a default value here.
            Dim strData As String = Me.GetString(drRead(0).Item("c_data"))
            If strData.Length > 0 Then
                ' For example, "12+3+0+7" sets Town 12, Num1 3, Num2 0 and Num3 7. "12+3" sets
                ' only Town and Num1 and leaves Num2 and Num3 unchanged.
                Dim strArray() As String = strData.Split("+"c)
                ' Split always returns at least one element, so the first part is read whenever
                ' strData is non-empty.
                If strArray.Length > 0 Then
                    mPlaceAddCodeTown(1) = Me.GetInteger(strArray(0), mPlaceAddCodeTown(1))
                    ' Each part is clamped to 0 separately, so "5+-2" gives Town 5 and Num1 0.
                    If mPlaceAddCodeTown(1) < 0 Then
                        mPlaceAddCodeTown(1) = 0
                    End If
                End If
                If strArray.Length > 1 Then
                    mPlaceAddCodeNum1(1) = Me.GetInteger(strArray(1), mPlaceAddCodeNum1(1))
                    If mPlaceAddCodeNum1(1) < 0 Then
                        mPlaceAddCodeNum1(1) = 0
                    End If
                End If
                If strArray.Length > 2 Then
                    mPlaceAddCodeNum2(1) = Me.GetInteger(strArray(2), mPlaceAddCodeNum2(1))
                    If mPlaceAddCodeNum2(1) < 0 Then
                        mPlaceAddCodeNum2(1) = 0
                    End If
                End If
                If strArray.Length > 3 Then
                    mPlaceAddCodeNum3(1) = Me.GetInteger(strArray(3), mPlaceAddCodeNum3(1))
                    If mPlaceAddCodeNum3(1) < 0 Then
                        mPlaceAddCodeNum3(1) = 0
                    End If
                End If
            End If
        End If
        Erase drRead
    End Sub

    Private Function setPlaceAddCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '条例追加コード
        Dim strWhere As String = "[c_id]='9C' AND [c_key]='01'"

        ' Builds the same '+' format as getPlaceAddCode reads, always with four parts. Values of 0
        ' or below are written as 0. For example, Town 12, Num1 3, Num2 0 and Num3 7 give
        ' "12+3+0+7".
        Dim strSend As String
        If mPlaceAddCodeTown(1) > 0 Then
            strSend = mPlaceAddCodeTown(1).ToString
        Else
            strSend = "0"
        End If

        If mPlaceAddCodeNum1(1) > 0 Then
            strSend &= "+" & mPlaceAddCodeNum1(1).ToString
        Else
            strSend &= "+0"
        End If

        If mPlaceAddCodeNum2(1) > 0 Then
            strSend &= "+" & mPlaceAddCodeNum2(1).ToString
        Else
            strSend &= "+0"
        End If

        If mPlaceAddCodeNum3(1) > 0 Then
            strSend &= "+" & mPlaceAddCodeNum3(1).ToString
        Else
            strSend &= "+0"
        End If

        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        ' The whole packed string is stored as one c_data literal in the '9C' / '01' row.
        Dim strField2() As String = {"'9C'", "'01'", "'0'", Me.GetSqlStringValue(strSend)}
        setPlaceAddCode = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads a non-negative integer from c_data of the '9C' / '02' row.
    ''' </summary>
    Private Sub getPlaceRelationCode(ByRef tblTormedex As DataTable)
        '条例続柄コード
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='9C' AND [c_key]='02'")
        If drRead.Length > 0 Then
            mPlaceRelationCode(1) = Me.GetInteger(drRead(0).Item("c_data"), mPlaceRelationCode(1))

            If mPlaceRelationCode(1) < 0 Then
                mPlaceRelationCode(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    Private Function setPlaceRelationCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '条例続柄コード
        Dim strWhere As String = "[c_id]='9C' AND [c_key]='02'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        ' The integer is written back as text in c_data of the same '9C' / '02' row.
        Dim strField2() As String = {"'9C'", "'02'", "'0'", Me.GetSqlStringValue(mPlaceRelationCode(1).ToString)}

        setPlaceRelationCode = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads a non-negative integer from c_data of the '9C' / '04' row.
    ''' </summary>
    Private Sub getPlaceFamilyCode(ByRef tblTormedex As DataTable)
        '条例家族コード
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='9C' AND [c_key]='04'")
        If drRead.Length > 0 Then
            mPlaceFamilyCode(1) = Me.GetInteger(drRead(0).Item("c_data"), mPlaceFamilyCode(1))

            If mPlaceFamilyCode(1) < 0 Then
                mPlaceFamilyCode(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    Private Function setPlaceFamilyCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '条例家族コード
        Dim strWhere As String = "[c_id]='9C' AND [c_key]='04'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_data"}
        Dim strField2() As String = {"'9C'", "'04'", "'0'", Me.GetSqlStringValue(mPlaceFamilyCode(1).ToString)}

        setPlaceFamilyCode = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Rows with c_id '00' hold their value in the c_ad column, not in c_data.
    ''' </summary>
    Private Sub getPlacePollsCode(ByRef tblTormedex As DataTable)
        '投票所マスター : [c_ad]
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='00' AND [c_key]='02'")
        If drRead.Length > 0 Then
            ' The value is read from c_ad, with the current value passed as the fallback argument.
            mPlacePollsCode(1) = Me.GetInteger(drRead(0).Item("c_ad"), mPlacePollsCode(1))

            If mPlacePollsCode(1) < 0 Then
                mPlacePollsCode(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    Private Function setPlacePollsCode(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '投票所マスター : [c_ad]
        Dim strWhere As String = "[c_id]='00' AND [c_key]='02'"
        ' The last column here is c_ad instead of c_data, which matches the column the get side
        ' reads.
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_ad"}
        Dim strField2() As String = {"'00'", "'02'", "'0'", Me.GetSqlStringValue(mPlacePollsCode(1).ToString)}

        setPlacePollsCode = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads c_ad of the '00' / '06' row as an integer and clamps negatives to 0.
    ''' </summary>
    Private Sub getCodeLenAccept(ByRef tblTormedex As DataTable)
        '受付番号桁数
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='00' AND [c_key]='06'")
        If drRead.Length > 0 Then
            mCodeLenAccept(1) = Me.GetInteger(drRead(0).Item("c_ad"), mCodeLenAccept(1))

            If mCodeLenAccept(1) < 0 Then
                mCodeLenAccept(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    Private Function setCodeLenAccept(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '受付番号桁数
        Dim strWhere As String = "[c_id]='00' AND [c_key]='06'"
        ' The value is written back to c_ad, like the other c_id '00' setters.
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_ad"}
        Dim strField2() As String = {"'00'", "'06'", "'0'", Me.GetSqlStringValue(mCodeLenAccept(1).ToString)}

        setCodeLenAccept = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads c_ad of the '00' / '91' row. Negative values become 0.
    ''' </summary>
    Private Sub getCodeLenConstituency(ByRef tblTormedex As DataTable)
        '選挙区コード
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='00' AND [c_key]='91'")
        If drRead.Length > 0 Then
            mCodeLenConstituency(1) = Me.GetInteger(drRead(0).Item("c_ad"), mCodeLenConstituency(1))

            If mCodeLenConstituency(1) < 0 Then
                mCodeLenConstituency(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    ''' <summary>
    ''' Writes mCodeLenConstituency(1) as text into c_ad of the '00' / '91' row.
    ''' </summary>
    Private Function setCodeLenConstituency(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '選挙区コード
        Dim strWhere As String = "[c_id]='00' AND [c_key]='91'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_ad"}
        Dim strField2() As String = {"'00'", "'91'", "'0'", Me.GetSqlStringValue(mCodeLenConstituency(1).ToString)}

        setCodeLenConstituency = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads c_ad of the '00' / '92' row. Negative values become 0.
    ''' </summary>
    Private Sub getCodeLenCounting(ByRef tblTormedex As DataTable)
        '開票区コード桁数
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='00' AND [c_key]='92'")
        If drRead.Length > 0 Then
            mCodeLenCounting(1) = Me.GetInteger(drRead(0).Item("c_ad"), mCodeLenCounting(1))

            If mCodeLenCounting(1) < 0 Then
                mCodeLenCounting(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    ''' <summary>
    ''' Writes mCodeLenCounting(1) as text into c_ad of the '00' / '92' row.
    ''' </summary>
    Private Function setCodeLenCounting(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '開票区コード桁数
        Dim strWhere As String = "[c_id]='00' AND [c_key]='92'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_ad"}
        Dim strField2() As String = {"'00'", "'92'", "'0'", Me.GetSqlStringValue(mCodeLenCounting(1).ToString)}

        setCodeLenCounting = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Reads c_ad of the '00' / 'W8' row. Negative values become 0.
    ''' </summary>
    Private Sub getCodeLenCommonPolls(ByRef tblTormedex As DataTable)
        '共通投票区コード桁数
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='00' AND [c_key]='W8'")
        If drRead.Length > 0 Then
            mCodeLenCommonPolls(1) = Me.GetInteger(drRead(0).Item("c_ad"), mCodeLenCommonPolls(1))

            If mCodeLenCommonPolls(1) < 0 Then
                mCodeLenCommonPolls(1) = 0
            End If
        End If
        Erase drRead
    End Sub

    ''' <summary>
    ''' Writes mCodeLenCommonPolls(1) as text into c_ad of the '00' / 'W8' row.
    ''' </summary>
    Private Function setCodeLenCommonPolls(ByRef strComputerName As String, ByRef dbCommand() As DbCommand, ByRef intRetryCount As Integer) As Boolean
        '共通投票区コード桁数
        Dim strWhere As String = "[c_id]='00' AND [c_key]='W8'"
        Dim strField1() As String = {"c_id", "c_key", "c_skey", "c_ad"}
        Dim strField2() As String = {"'00'", "'W8'", "'0'", Me.GetSqlStringValue(mCodeLenCommonPolls(1).ToString)}

        setCodeLenCommonPolls = Me.ExecuteSql(dbCommand, intRetryCount, GetSqlTextForUpdateS(strField1, strField2, strWhere), GetSqlTextForInsertS(strField1, strField2), Nothing)

        Erase strField1
        Erase strField2
    End Function

    ''' <summary>
    ''' Combines two rows. Key '07' gives mPlaceHomeCode1, key '08' gives mPlaceHomeCode2, and
    ''' mPlaceHomeCode holds their sum.
    ''' </summary>
    Private Sub getPlaceHomeCode(ByRef tblTormedex As DataTable)
        '本庁コード
        Dim drRead() As DataRow = tblTormedex.Select("[c_id]='00' AND [c_key]='07'")
        If drRead.Length > 0 Then
            ' GetInteger is called without a default value for the key '07' row.
            Dim intCode As Integer = Me.GetInteger(drRead(0).Item("c_ad"))
            ' The key '08' row is read only when key '07' holds a positive code. Otherwise all
            ' three fields keep their values.
            If intCode > 0 Then
                mPlaceHomeCode1(1) = intCode

                ' drRead is reused for the second selection, so the Erase at the end clears this
                ' result.
                drRead = tblTormedex.Select("[c_id]='00' AND [c_key]='08'")
                If drRead.Length > 0 Then
                    ' The default passed is mPlaceHomeCode(1) minus intCode, so when GetInteger
                    ' returns that default, adding intCode gives the old mPlaceHomeCode(1) back.
                    ' For example, with c_ad 100 under '07' and 25 under '08', Code1 is 100, Code2
                    ' is 25 and Code is 125.
                    mPlaceHomeCode(1) = Me.GetInteger(drRead(0).Item("c_ad"), mPlaceHomeCode(1) - intCode) + intCode

                    ' Code2 is read again without a default, so it holds the raw key '08' value
                    ' rather than the sum.
                    mPlaceHomeCode2(1) = Me.GetInteger(drRead(0).Item("c_ad"))

                    ' A negative sum resets all three fields together. For example, 100 and -150
                    ' give -50, so Code, Code1 and Code2 all become 0.
                    If mPlaceHomeCode(1) < 0 Then
                        mPlaceHomeCode(1) = 0
                        mPlaceHomeCode1(1) = 0
                        mPlaceHomeCode2(1) = 0
                    End If
                End If
            End If
        End If
        Erase drRead
    End Sub

End Class
