' Loads and saves individual system options of SystemSetting, each kept as one row in either the
' tormedex table (c_id, c_key, c_skey, c_ad) or the general table (ID, CodeI, DataI, DataS). Each
' option has a get routine and a set routine that share the same row filter, so a value is written
' back to the row it was read from. The get routine filters an already-loaded DataTable with
' DataTable.Select and copies the first matching row into slot 1 of a field array, checking or
' clamping the value on the way. The set routine builds matching arrays of column names and SQL
' literal text from that slot and passes both an update and an insert statement to ExecuteSql,
' returning its Boolean result. A setter writes whatever slot 1 holds when it is called, so the
' field must be loaded or assigned before saving.
Option Compare Text

Imports System.Data.Common

Partial Public Class SystemSetting
    Inherits SettingBasis

    'センコム関連テーブルより取得

    '住所コード位置１
    '住所コード位置２
    '住所コード桁数

    '一般テーブルより取得

    'システムデータ
    '再交付時金額表示
    '再交付時金額表示

    '作成時住所デフォルト

    'バーコード選挙ID
    'バーコード前文字
    'バーコード後文字

    '月単位エラー利用

    '一時停止票受理

    '日付印字フォーマット

    '日付印字フォーマット（一括更新）

    '改選対応

    '連携コード（システム）

    '連携コード（ホスト）

    '無効処理対応

    '無投票当選人対応

    '国保連政国審対応
#Region "住所コード全市町定義"
    'センコム項目 [000001]住所コード全市町定義位置１
    Private Function setPlaceHomeCode(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        ' The first address-code position lives in the tormedex row with c_id 00 and c_key 07. The
        ' insert values below repeat 00 and 07, so if this key changes, strSourceData must change
        ' with it or an inserted row would not match this filter later.
        Dim strWhere As String = "[c_id]='00' AND [c_key]='07'"
        ' Column names and strSourceData pair up by index: element n of one is the value for
        ' element n of the other. Both arrays must keep the same length and order, because the
        ' update and insert text are both built from the pair.
        Dim strTargetFields As String() = {"c_id", _
                                           "c_key", _
                                           "c_skey", _
                                           "c_ad"}
        ' Entries are SQL literal text, not raw values. The fixed keys are written already quoted,
        ' and c_skey is always '0' for this row. c_ad comes from slot 1 of mPlaceHomeCode1,
        ' converted to text and passed through GetSqlStringValue.
        Dim strSourceData As String() = {"'00'", _
                                         "'07'", _
                                         "'0'", _
                                         GetSqlStringValue(mPlaceHomeCode1(1).ToString)}

        '設定値を更新する
        setPlaceHomeCode = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateS(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertS(strTargetFields, strSourceData) _
                                            , Nothing)
        ' The second position (c_key 08) is saved only when the first save returned True. If the
        ' first save fails, the function returns False and never touches key 08. If the first
        ' succeeds and the second fails, the result is False, but this method does not reverse the
        ' key 07 write.
        If setPlaceHomeCode = True Then
            ' The locals are reused for the second row. Both the filter and the values are
            ' rebuilt, so nothing from key 07 carries over; the column list is the same as before.
            strWhere = "[c_id]='00' AND [c_key]='08'"
            strTargetFields = {"c_id", _
                               "c_key", _
                               "c_skey", _
                               "c_ad"}
            strSourceData = {"'00'", _
                             "'08'", _
                             "'0'", _
                             GetSqlStringValue(mPlaceHomeCode2(1).ToString)}
            '設定値を更新する
            setPlaceHomeCode = ExecuteSql(dbCommand, intRetryCount _
                                                , GetSqlTextForUpdateS(strTargetFields, strSourceData, strWhere) _
                                                , GetSqlTextForInsertS(strTargetFields, strSourceData) _
                                                , Nothing)

        End If
        ' Clearing the arrays only drops these local references. The Boolean result was already
        ' set by the last ExecuteSql call.
        strTargetFields = Nothing
        strSourceData = Nothing

    End Function

    'センコム項目 住所コード桁数
    Private Sub getCodeLenAssociation(ByRef tblTormedex As DataTable)

        Dim DataRows() As DataRow
        ' The digit count for address codes is read from tormedex row 00/AB. If more than one row
        ' matches the filter, only the first one is used.
        DataRows = tblTormedex.Select("[c_id]='00' AND [c_key]='AB'")
        ' When no row matches, mCodeLenAssociation(1) keeps whatever it held before, so an earlier
        ' default survives.
        If DataRows.Length > 0 Then
            ' The current value is passed as the fallback for GetInteger. When GetInteger falls
            ' back, the existing setting stays instead of being reset.
            mCodeLenAssociation(1) = GetInteger(DataRows(0)("c_ad"), mCodeLenAssociation(1))
            ' Negative counts are clamped. For example, a parsed c_ad of -3 becomes 0, while 5
            ' stays 5, so after loading the count is never below zero.
            If mCodeLenAssociation(1) < 0 Then
                mCodeLenAssociation(1) = 0
            End If
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setCodeLenAssociation(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        ' This is the same row the loader reads (00/AB), so a loaded and then edited count is
        ' saved back to where it came from.
        Dim strWhere As String = "[c_id]='00' AND [c_key]='AB'"
        Dim strTargetFields As String() = {"c_id", _
                                           "c_key", _
                                           "c_skey", _
                                           "c_ad"}
        ' The count is stored as text in c_ad through ToString and GetSqlStringValue. For example,
        ' a count of 5 is written in its string form, and the loader turns it back into a number
        ' with GetInteger.
        Dim strSourceData As String() = {"'00'", _
                                         "'AB'", _
                                         "'0'", _
                                         GetSqlStringValue(mCodeLenAssociation(1).ToString)}

        '設定値を更新する
        setCodeLenAssociation = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateS(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertS(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "システムデータ"
    '一般テーブル [WKU00+00+00000] システムデータ
    Private Sub getSystemData(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        ' System data is the general-table row with ID WKU00 and CodeI 0. ID is compared as a
        ' quoted string and CodeI as a number; the setter's where clause uses the same text.
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=0")
        If DataRows.Length > 0 Then
            ' Only recognised SystemDataKind values are copied. Any other DataI, for example 99,
            ' falls to Case Else and sets 一般, so whenever a row exists the field ends up holding
            ' one of the listed kinds.
            Select Case GetInteger(DataRows(0)("DataI"))
                Case SystemDataKind.農業委員会
                    mSystemData(1) = SystemDataKind.農業委員会
                Case SystemDataKind.海区
                    mSystemData(1) = SystemDataKind.海区
                Case SystemDataKind.財産区
                    mSystemData(1) = SystemDataKind.財産区
                Case SystemDataKind.土地改良区
                    mSystemData(1) = SystemDataKind.土地改良区
                Case SystemDataKind.署名簿
                    mSystemData(1) = SystemDataKind.署名簿
                Case Else
                    mSystemData(1) = SystemDataKind.一般
            End Select
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setSystemData(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        ' This filter must match the loader's filter exactly, so that the value read from CodeI 0
        ' is the value overwritten.
        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=0"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        ' The kind is stored as its integer value without quotes because it goes into the numeric
        ' DataI column. CodeI 0 is also unquoted, to match the numeric comparison in the where
        ' clause.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "0", _
                                         CInt(mSystemData(1)).ToString}

        '設定値を更新する
        setSystemData = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "再交付時金額表示"
    '一般テーブル [WKU00+00+00001] 再交付時金額表示
    Private Sub getReplacePenalty(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        ' One row carries two settings for reissue: the text to show, in DataS, and an on/off
        ' flag, in DataI.
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=1")
        If DataRows.Length > 0 Then
            mReplacePenaltyText(1) = GetString(DataRows(0)("DataS"))
            ' The flag is True only when DataI is exactly 1. A value of 0, 2 or any other number
            ' gives False.
            mReplacePenalty(1) = (GetInteger(DataRows(0)("DataI")) = 1)
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setReplacePenalty(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        ' Both the text and the flag are written to the same CodeI 1 row in a single statement, so
        ' they are saved together or not at all by this call.
        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=1"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataS", _
                                           "DataI"}
        ' The flag is written back as 1 or 0, the two values the loader tells apart. A stored 2 is
        ' therefore read as False and saved back as 0 after a load and save.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "1", _
                                         GetSqlStringValue(mReplacePenaltyText(1)), _
                                         IIf(mReplacePenalty(1) = True, "1", "0")}

        '設定値を更新する
        setReplacePenalty = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "作成時住所デフォルト"
    '一般テーブル [WKU00+00+00002] 作成時住所デフォルト
    Private Sub getDefaultVoteCode(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=2")
        If DataRows.Length > 0 Then
            ' Unlike the other text options, the fallback handed to GetString here is Nothing, not
            ' the current value or a default text.
            mDefaultVoteCode(1) = GetString(DataRows(0)("DataS"), Nothing)
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setDefaultVoteCode(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=2"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataS"}
        ' The default address code is saved through GetSqlStringValue into DataS. It is saved
        ' as-is, including a Nothing loaded above.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "2", _
                                         GetSqlStringValue(mDefaultVoteCode(1))}

        '設定値を更新する
        setDefaultVoteCode = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "バーコード選挙ID"
    '一般テーブル [WKU00+00+00003] バーコード選挙ID
    Private Sub getBarcodeUseElectionID(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=3")
        If DataRows.Length > 0 Then
            ' GetInteger is given 1 as its fallback. Any value other than NONE or ABSENCEUSE is
            ' mapped to ALWAYS, so an unexpected number in DataI never leaves the field undefined.
            Select Case GetInteger(DataRows(0)("DataI"), 1)
                Case UseIDKind.NONE
                    mBarcodeUseElectionID(1) = UseIDKind.NONE
                Case UseIDKind.ABSENCEUSE
                    mBarcodeUseElectionID(1) = UseIDKind.ABSENCEUSE
                Case Else
                    mBarcodeUseElectionID(1) = UseIDKind.ALWAYS
            End Select
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setBarcodeUseElectionID(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=3"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        ' The enum is stored as its integer value. Reading it back goes through the Select Case
        ' above, so the three defined kinds keep their value after a save and reload.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "3", _
                                         CInt(mBarcodeUseElectionID(1)).ToString}

        '設定値を更新する
        setBarcodeUseElectionID = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "バーコード前文字"
    '一般テーブル [WKU00+00+00004] バーコード前文字
    Private Sub getBarcodeCharBefore(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=4")
        If DataRows.Length > 0 Then
            ' The text that goes before the barcode is copied as stored. Its length and content
            ' are not checked here.
            mBarcodeCharBefore(1) = GetString(DataRows(0)("DataS"))
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setBarcodeCharBefore(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=4"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataS"}
        ' The saved text in DataS comes from the same slot the loader fills, so editing
        ' mBarcodeCharBefore(1) before calling this changes what is written.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "4", _
                                         GetSqlStringValue(mBarcodeCharBefore(1))}

        '設定値を更新する
        setBarcodeCharBefore = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "バーコード後文字"
    '一般テーブル [WKU00+00+00005] バーコード後文字
    Private Sub getBarcodeCharAfter(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=5")
        If DataRows.Length > 0 Then
            ' The text that goes after the barcode is handled in the same way as the text before
            ' it, but in its own row, CodeI 5.
            mBarcodeCharAfter(1) = GetString(DataRows(0)("DataS"))
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setBarcodeCharAfter(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=5"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataS"}
        Dim strSourceData As String() = {"'WKU00'", _
                                         "5", _
                                         GetSqlStringValue(mBarcodeCharAfter(1))}

        '設定値を更新する
        setBarcodeCharAfter = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "月単位エラー利用"
    '一般テーブル [WKU00+00+00006] 月単位エラー利用
    Private Sub getForMnthErsn(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=6")
        If DataRows.Length > 0 Then
            ' The monthly error option is True only for DataI equal to 1; any other number reads
            ' as False.
            mForMnthErsn(1) = (GetInteger(DataRows(0)("DataI")) = 1)
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setForMnthErsn(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=6"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        ' The flag is saved as 1 or 0, so it matches the loader's test for exactly 1.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "6", _
                                         IIf(mForMnthErsn(1) = True, "1", "0")}

        '設定値を更新する
        setForMnthErsn = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "一時停止票受理"
    '一般テーブル [WKU00+00+00007] 一時停止票受理
    Private Sub getAcceptTicket(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=7")
        If DataRows.Length > 0 Then
            ' Accepting paused tickets follows the same rule: only DataI 1 means True.
            mAcceptTicket(1) = (GetInteger(DataRows(0)("DataI")) = 1)
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setAcceptTicket(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=7"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        ' The boolean is turned into 1 or 0 here. The loader only treats 1 as True, so the saved
        ' value reads back the same.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "7", _
                                         IIf(mAcceptTicket(1) = True, "1", "0")}

        '設定値を更新する
        setAcceptTicket = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "日付印字フォーマット"
    '一般テーブル [WKU00+00+00008] 日付印字フォーマット
    Private Sub getPrtDateFormat(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=8")
        If DataRows.Length > 0 Then
            ' The date print format string is taken as stored. Whether it is a valid format is not
            ' checked here, so a bad format only shows up where it is used.
            mPrtDateFormat(1) = GetString(DataRows(0)("DataS"))
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setPrtDateFormat(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=8"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataS"}
        Dim strSourceData As String() = {"'WKU00'", _
                                         "8", _
                                         GetSqlStringValue(mPrtDateFormat(1))}

        '設定値を更新する
        setPrtDateFormat = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "日付印字フォーマット（一括更新）"
    '一般テーブル [WKU00+00+00009] 日付印字フォーマット（一括更新）
    Private Sub getPrtDateFormatS(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=9")
        If DataRows.Length > 0 Then
            ' The bulk-update print format has its own row (CodeI 9), separate from the single
            ' print format at CodeI 8, so the two can be set to different strings.
            mPrtDateFormatS(1) = GetString(DataRows(0)("DataS"))
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setPrtDateFormatS(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=9"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataS"}
        ' Only the bulk-update format slot is written. The single print format at CodeI 8 is saved
        ' by setPrtDateFormat, not here.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "9", _
                                         GetSqlStringValue(mPrtDateFormatS(1))}

        '設定値を更新する
        setPrtDateFormatS = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "改選対応"
    '一般テーブル [WKU00+00+00010] 改選対応
    Private Sub getRevision(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=10")
        If DataRows.Length > 0 Then
            ' The re-election option is True only for DataI equal to 1, the same rule used by the
            ' other on/off options.
            mRevision(1) = (GetInteger(DataRows(0)("DataI")) = 1)
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setRevision(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=10"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        Dim strSourceData As String() = {"'WKU00'", _
                                         "10", _
                                         IIf(mRevision(1) = True, "1", "0")}

        '設定値を更新する
        setRevision = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "連携コード"
    '一般テーブル [WKU00+00+00011] 連携コード
    Private Sub getRelationCode(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        ' One row holds both link codes: the system code in the numeric DataI column and the host
        ' code in the text DataS column, which is read as an integer.
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=11")
        If DataRows.Length > 0 Then
            ' Each code passes its current value as the GetInteger fallback, and negatives are
            ' clamped to 0. For example, if GetInteger yields -1 from DataI and 7 from DataS, the
            ' result is system code 0 and host code 7.
            mRelationSystemCode(1) = GetInteger(DataRows(0)("DataI"), mRelationSystemCode(1))
            If mRelationSystemCode(1) < 0 Then
                mRelationSystemCode(1) = 0
            End If
            ' The host code is clamped on its own, so a bad host value does not affect the system
            ' code already loaded.
            mRelationHostCode(1) = GetInteger(DataRows(0)("DataS"), mRelationHostCode(1))
            If mRelationHostCode(1) < 0 Then
                mRelationHostCode(1) = 0
            End If
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setRelationCode(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=11"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI", _
                                           "DataS"}
        ' The system code goes into DataI without quotes. The host code is turned into text and
        ' passed through GetSqlStringValue because DataS is a text column, and the loader parses
        ' it back into a number.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "11", _
                                         mRelationSystemCode(1).ToString, _
                                         GetSqlStringValue(mRelationHostCode(1).ToString)}

        '設定値を更新する
        setRelationCode = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "無効処理対応"
    '一般テーブル [WKU00+00+00012] 無効処理対応
    Private Sub getInvalidProcess(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=12")
        If DataRows.Length > 0 Then
            ' The invalid-process option is True only when DataI is 1. When no row matches, it
            ' keeps its earlier value.
            mInvalidProcess(1) = (GetInteger(DataRows(0)("DataI")) = 1)
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setInvalidProcess(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=12"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        ' The flag is written as 1 or 0, matching the loader's test for exactly 1.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "12", _
                                         IIf(mInvalidProcess(1) = True, "1", "0")}

        '設定値を更新する
        setInvalidProcess = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "無投票当選人対応"
    '一般テーブル [WKU00+00+00015] 無投票当選人対応
    Private Sub getWayOfNoElection(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        ' The no-vote winner option uses CodeI 15, the same key its setter writes, so loading and
        ' saving stay paired.
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=15")
        If DataRows.Length > 0 Then
            ' Only COUNTING and CONSTITUENCY are copied as read. Any other DataI falls to Case
            ' Else and becomes NONE.
            Select Case GetInteger(DataRows(0)("DataI"))
                Case WayOfNoElectionKind.COUNTING
                    mWayOfNoElection(1) = WayOfNoElectionKind.COUNTING
                Case WayOfNoElectionKind.CONSTITUENCY
                    mWayOfNoElection(1) = WayOfNoElectionKind.CONSTITUENCY
                Case Else
                    mWayOfNoElection(1) = WayOfNoElectionKind.NONE
            End Select
        End If
        DataRows = Nothing

    End Sub

    '更新処理
    Private Function setWayOfNoElection(ByRef strComputerName As String _
                                     , ByRef dbCommand() As DbCommand _
                                     , ByRef intRetryCount As Integer) As Boolean

        Dim strWhere As String = "[ID]='WKU00' AND [CodeI]=15"
        Dim strTargetFields As String() = {"ID", _
                                           "CodeI", _
                                           "DataI"}
        ' The enum is stored as its integer value in DataI. The loader's Select Case maps it back,
        ' so the three defined kinds survive a save and reload.
        Dim strSourceData As String() = {"'WKU00'", _
                                         "15", _
                                         CInt(mWayOfNoElection(1)).ToString}

        '設定値を更新する
        setWayOfNoElection = ExecuteSql(dbCommand, intRetryCount _
                                            , GetSqlTextForUpdateG(strTargetFields, strSourceData, strWhere) _
                                            , GetSqlTextForInsertG(strTargetFields, strSourceData) _
                                            , Nothing)

        strTargetFields = Nothing
        strSourceData = Nothing

    End Function
#End Region

#Region "国保連政国審対象"
    '一般テーブル [WKU00+00+00016] 国保連政国審対象
    Private Sub getAcceptOversea(ByRef tblGeneral As DataTable)

        Dim DataRows() As DataRow
        DataRows = tblGeneral.Select("[ID]='WKU00' AND [CodeI]=16")
        If DataRows.Length > 0 Then
            ' Only the four listed AcceptOverseaKind values are copied. There is no Case Else, so
            ' an unrecognised DataI leaves mAcceptOversea(1) unchanged instead of resetting it,
            ' unlike the other enum options here.
            Select Case GetInteger(DataRows(0)("DataI"))
                Case AcceptOverseaKind.不可
                    mAcceptOversea(1) = AcceptOverseaKind.不可
                Case AcceptOverseaKind.国政
                    mAcceptOversea(1) = AcceptOverseaKind.国政
                Case AcceptOverseaKind.国審
                    mAcceptOversea(1) = AcceptOverseaKind.国審
                Case AcceptOverseaKind.国政国審
                    mAcceptOversea(1) = AcceptOverseaKind.国政国審
            End Select
        End If
        DataRows = Nothing

    End Sub
#End Region

End Class
