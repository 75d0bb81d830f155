Option Compare Text
Imports LemonLib
Imports LemonLib.GlobalVariables
Imports LemonLib.Database
Imports LemonLib.Formatter
Imports Microsoft.VisualBasic.Compatibility
Imports System.Text.RegularExpressions

''' <summary>
''' Builds SQL text by concatenation for the voter-roll tables, runs it through
''' AppGlobal.DB.GetDataTable, and turns the rows into names, counts, combo items, barcode strings
''' and filter text. GetBarInf loads the barcode layout into the module field B_cd. The one-argument
''' MakeBarCode and MakeListNumber read that field, so GetBarInf must run first or every segment
''' position stays zero. GET_MOVEDATA_GLOBAL yields one row per voter, with a 異動日&lt;code&gt; column
''' for each reason code from 異動事由マスタ, and the K_TOUJITU_* functions count its rows with
''' DataTable.Select. Their _MULTI forms wrap GET_MOVEDATA_GLOBAL_Query and let the database group
''' the counts. Constituency data is cached on first use.
''' </summary>
Module Module1
    Public PrnDbName As String '帳票テンポラリーファイル名
    '---------------------------------------------------------------------------
    Structure sen_ber
        ''' <summary>
        ''' The fields come in pairs, one pair per barcode segment. GetBarInf stores the character
        ''' length of a row's DataS text in the plain field (tk, bo, pj, gy, sx, ex, kj, mb) and the
        ''' numeric DataI in the matching _no field. MakeBarCode uses the first as the zero-pad
        ''' width and the second as the 1-based slot.
        ''' </summary>
        Dim tk As Byte
        Dim bo As Byte
        Dim pj As Byte
        Dim gy As Byte
        Dim sx As Byte
        Dim ex As Byte
        Dim mb As Byte
        Dim kj As Byte
        Dim ch As Byte
        Dim br As Byte
        ''' <summary>
        ''' A _no value picks strBuf(_no - 1) in MakeBarCode, and that buffer has eight slots, so
        ''' only 0 (segment left out) or 1 to 8 can be used. Two segments with the same number
        ''' overwrite each other, and the later one in MakeBarCode's order wins.
        ''' </summary>
        Dim tk_no As Byte
        Dim bo_no As Byte
        Dim pj_no As Byte
        Dim gy_no As Byte
        Dim sx_no As Byte
        Dim ex_no As Byte
        Dim mb_no As Byte
        Dim kj_no As Byte
        Dim ch_no As Byte
        ''' <summary>
        ''' Set only from the バーコード設計マスタ row whose CodeI is 255: it becomes True when that row's
        ''' DataI is not DBNull, whatever the value.
        ''' </summary>
        Dim sonota As Boolean
    End Structure
    ''' <summary>
    ''' Module-wide layout shared by every caller; all fields stay zero until GetBarInf finds a
    ''' matching row. GetBarInf overwrites fields only for the CodeI values present, so fields from
    ''' an earlier load survive a reload that lacks those rows.
    ''' </summary>
    Public B_cd As sen_ber

    '-------------------------------------------------------------------------------
    '機能    SQL文字列リテラル用に単一引用符をエスケープ
    '-------------------------------------------------------------------------------
    Private Function EscapeSql(ByVal value As String) As String
        ' Doubles each single quote so the value stays inside a quoted SQL literal, e.g. ab'c
        ' becomes ab''c. Nothing is returned unchanged, and concatenation then treats it as an
        ' empty string.
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    '-------------------------------------------------------------------------------
    '機能    前方一致検索条件の作成
    '　　    戻り値（条件文字列）
    '　　　　fid:項目名
    '　　　　Key:検索キー
    '-------------------------------------------------------------------------------
    Public Function keylike(ByVal fid As String, ByVal Key As String) As String
        Dim W1 As String
        ' Builds a prefix range instead of LIKE: the upper bound is the key followed by Chr(255),
        ' so values that begin with the key and continue with characters sorting below Chr(255)
        ' fall inside. For fid "c_key" and Key "12" the result is c_key>='12' AND c_key<='12'
        ' followed by Chr(255). fid goes in unquoted, so it must be a plain column name.
        W1 = fid & ">='" & EscapeSql(Key) & "' AND " & fid & "<='" & EscapeSql(Key) & Chr(255) & "'"
        keylike = W1
    End Function

    '-------------------------------------------------------------------------------
    '機能    sencomマスタ蓄積区分及びキー検索（フル）
    '　　    戻り値（True:登録あり、False:登録なし）
    '　　　　CD1:蓄積区分コード
    '　　　　CD2:蓄積区分キー
    '　　　　CD3:蓄積区分副キー
    '　　　　MS1:蓄積名称
    '　　　　MS2:蓄積キー名称取得
    '　　　　MS3:蓄積キー副名称取得
    '-------------------------------------------------------------------------------
    Public Function GET_SEN_COM_K(ByVal CD1 As String, ByRef CD2 As String, ByRef CD3 As String, _
                              ByRef MS1 As String, ByRef MS2 As String, ByRef MS3 As String) As Boolean
        ' Looks up tormedex by c_id and, only when they are given, by c_key and c_skey, then reads
        ' the first returned row. There is no ORDER BY, so that row is whichever the database
        ' returns first. CD2 and CD3 are ByRef and serve both as filters and as outputs; MS1 to
        ' MS3 receive c_data, c_scd and c_ad.
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM tormedex"
        '条件
        SQL = SQL & " WHERE c_id = '" & EscapeSql(CD1) & "'"
        ' The filter is added for any non-empty CD2, even one of spaces, while the back-fill below
        ' tests Trim$. A CD2 of " " therefore filters on c_key = ' ' and, on a hit, is replaced by
        ' that row's trimmed key.
        If CD2 <> "" Then
            SQL = SQL & " AND c_key = '" & EscapeSql(CD2) & "'"
        End If
        If CD3 <> "" Then
            SQL = SQL & " AND c_skey = '" & EscapeSql(CD3) & "'"
        End If
        '順序
        SQL = SQL & ";"

        ' Each call makes one round trip to the database, and the DataTable is disposed on both
        ' exits, so nothing is held after return.
        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        '対象レコードが無い場合
        If DB_RS.Rows.Count < 1 Then
            ' On a miss only MS1 is cleared; MS2, MS3, CD2 and CD3 keep whatever the caller passed
            ' in, so callers must test the Boolean rather than the outputs.
            MS1 = ""
            DB_RS.Dispose()
            Return False
        End If

        '登録レコードがある場合
        MS1 = DispString(DB_RS.Rows(0).Item("c_data"), KATA:=1, Leg:=0)
        ' DispString with KATA 1 trims the value and turns DBNull into an empty string, so after a
        ' hit none of the outputs is Nothing.
        MS2 = DispString(DB_RS.Rows(0).Item("c_scd"), KATA:=1, Leg:=0)
        MS3 = DispString(DB_RS.Rows(0).Item("c_ad"), KATA:=1, Leg:=0)
        ' Back-fills a blank key from the row that matched, so a caller that searched by c_id
        ' alone learns which c_key and c_skey were found.
        If Trim$(CD2) = "" Then CD2 = DispString(DB_RS.Rows(0).Item("c_key"), KATA:=1, Leg:=0)
        If Trim$(CD3) = "" Then CD3 = DispString(DB_RS.Rows(0).Item("c_skey"), KATA:=1, Leg:=0)
        DB_RS.Dispose()
        Return True
    End Function

    '-------------------------------------------------------------------------------
    '機能    SENCOMマスタ蓄積区分及びキー検索（TOKU_08）
    '　　    戻り値（True:登録あり、False:登録なし）
    '　　　　CD1 :蓄積区分コード
    '　　　　CD2 :蓄積区分キー
    '　　　　CD3 :蓄積区分副キー
    '　　　　MS1 :蓄積名称
    '-------------------------------------------------------------------------------
    Public Function GET_SEN_COM8(ByVal CD1 As String, ByRef CD2 As String, ByRef CD3 As String, ByRef MS1 As String) As Boolean
        ' Same pattern as GET_SEN_COM_K, with three differences: the third key is matched against
        ' C_DATA, the single output MS1 is taken from c_skey, and a blank CD3 is back-filled from
        ' c_data. Only MS1 is cleared on a miss.
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM tormedex"
        '条件
        SQL = SQL & " WHERE C_ID = '" & EscapeSql(CD1) & "'"
        If CD2 <> "" Then
            SQL = SQL & " AND C_KEY = '" & EscapeSql(CD2) & "'"
        End If
        If CD3 <> "" Then
            SQL = SQL & " AND C_DATA = '" & EscapeSql(CD3) & "'"
        End If
        '順序
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        '対象レコードが無い場合
        If DB_RS.Rows.Count < 1 Then
            MS1 = ""
            DB_RS.Dispose()
            Return False
        End If

        '登録レコードがある場合
        MS1 = DispString(DB_RS.Rows(0).Item("c_skey"), KATA:=1, Leg:=0)
        If Trim$(CD2) = "" Then CD2 = DispString(DB_RS.Rows(0).Item("c_key"), KATA:=1, Leg:=0)
        If Trim$(CD3) = "" Then CD3 = DispString(DB_RS.Rows(0).Item("c_data"), KATA:=1, Leg:=0)
        DB_RS.Dispose()
        Return True
    End Function

    '-------------------------------------------------------------------------------
    '機能    SENCOMマスタ蓄積区分及びキー検索（SEKI）
    '　　    戻り値（True:登録あり、False:登録なし）
    '　　　　CD1 :蓄積区分コード
    '　　　　CD2 :蓄積区分キー
    '　　　　CD3 :蓄積区分副キー
    '　　　　MS1 :蓄積名称
    '-------------------------------------------------------------------------------
    Public Function GET_SEN_COM3(ByVal CD1 As String, ByRef CD2 As String, ByRef CD3 As String, _
                                      ByRef MS1 As String, ByRef Lv As String) As Boolean
        ' Variant of GET_SEN_COM_K that returns c_seki in MS1 and c_wk in Lv. On a miss MS1 is
        ' cleared, while Lv, CD2 and CD3 are left as passed.
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM tormedex"
        '条件
        SQL = SQL & " WHERE C_ID = '" & EscapeSql(CD1) & "'"
        If CD2 <> "" Then
            SQL = SQL & " AND C_KEY = '" & EscapeSql(CD2) & "'"
        End If
        If CD3 <> "" Then
            SQL = SQL & " AND C_SKEY = '" & EscapeSql(CD3) & "'"
        End If
        '順序
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        '対象レコードが無い場合
        If DB_RS.Rows.Count < 1 Then
            MS1 = ""
            DB_RS.Dispose()
            Return False
        End If

        '登録レコードがある場合
        MS1 = DispString(DB_RS.Rows(0).Item("c_seki"), KATA:=1, Leg:=0)
        Lv = DispString(DB_RS.Rows(0).Item("c_wk"), KATA:=1, Leg:=0)
        If Trim$(CD2) = "" Then CD2 = DispString(DB_RS.Rows(0).Item("c_key"), KATA:=1, Leg:=0)
        If Trim$(CD3) = "" Then CD3 = DispString(DB_RS.Rows(0).Item("c_skey"), KATA:=1, Leg:=0)
        DB_RS.Dispose()
        Return True
    End Function

    '-------------------------------------------------------------------------------
    '機能    sencomマスタ蓄積区分及びキー検索（フル）
    '　　    戻り値（True:登録あり、False:登録なし）
    '　　　　CD1:蓄積区分コード
    '　　　　CD2:蓄積区分キー
    '　　　　CD3:蓄積区分副キー
    '　　　　MS1:蓄積名称
    '-------------------------------------------------------------------------------
    Public Function GET_SEN_COM4(ByVal CD1 As String, ByRef CD2 As String, ByRef CD3 As String, _
                                 ByRef MS1 As String) As Boolean
        ' Returns only c_data; unlike the other lookups it never writes CD2 or CD3 back, even
        ' though they are ByRef.
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing

        ' CD1 "02" switches the source to 投票区マスタ and always filters on c_key = CD2, so an empty
        ' CD2 searches for an empty key and CD3 is ignored. Any other CD1 uses tormedex with the
        ' optional filters.
        If CD1 = "02" Then
            'SELECT
            SQL = "SELECT * FROM 投票区マスタ"
            '条件
            SQL = SQL & " WHERE c_key = '" & EscapeSql(CD2) & "'"
            SQL = SQL & ";"
        Else
            'SELECT
            SQL = "SELECT * FROM tormedex"
            '条件
            SQL = SQL & " WHERE c_id = '" & EscapeSql(CD1) & "'"
            If CD2 <> "" Then
                SQL = SQL & " AND c_key = '" & EscapeSql(CD2) & "'"
            End If
            If CD3 <> "" Then
                SQL = SQL & " AND c_skey = '" & EscapeSql(CD3) & "'"
            End If
            '順序
            SQL = SQL & ";"
        End If

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        '対象レコードが無い場合
        If DB_RS.Rows.Count < 1 Then
            MS1 = ""
            DB_RS.Dispose()
            Return False
        End If

        '登録レコードがある場合
        MS1 = DispString(DB_RS.Rows(0).Item("c_data"), KATA:=1, Leg:=0)
        DB_RS.Dispose()
        Return True
    End Function

    '-------------------------------------------------------------------------------
    '機能    汎用マスタ蓄積区分及びキー検索（フル）
    '　　    戻り値（True:登録あり、False:登録なし）
    '　　　　CD1:蓄積区分コード
    '　　　　CD2:蓄積区分キー
    '　　　　CD3:蓄積区分副キー
    '　　　　MS1:蓄積名称
    '　　　　MS2:蓄積キー名称取得
    '　　　　MS3:蓄積キー副名称取得
    '-------------------------------------------------------------------------------
    Public Function GET_MST(ByVal CD1 As String, ByVal CD2 As String, ByVal CD3 As String, _
                              ByRef MS1 As String, ByRef MS2 As String, ByRef MS3 As String) As Boolean
        ' Reads 汎用マスタ rows for ID CD1, optionally narrowed by the numeric CodeI and the text
        ' CodeS. ORDER BY CodeI makes the row used the one with the smallest CodeI. DataI, DataS
        ' and DataD go to MS1, MS2 and MS3, and a miss clears all three.
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM 汎用マスタ"
        '条件
        SQL = SQL & " WHERE [ID] = '" & EscapeSql(CD1) & "'"
        If CD2 <> "" Then
            ' CodeI is compared as a number with no quotes: Val reads the leading numeric part and
            ' CInt rounds it. So "007" gives 7, "12a" gives 12 and "abc" gives 0.
            SQL = SQL & " AND [CodeI] = " & CInt(Val(CD2)) & ""
        End If
        If CD3 <> "" Then
            SQL = SQL & " AND [CodeS] = '" & EscapeSql(CD3) & "'"
        End If
        '順序
        SQL = SQL & " ORDER BY [CodeI]"
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        '対象レコードが無い場合
        If DB_RS.Rows.Count < 1 Then
            MS1 = ""
            MS2 = ""
            MS3 = ""
            DB_RS.Dispose()
            Return False
        End If

        '登録レコードがある場合
        MS1 = DispString(DB_RS.Rows(0).Item("DataI"), KATA:=1, Leg:=0)
        MS2 = DispString(DB_RS.Rows(0).Item("DataS"), KATA:=1, Leg:=0)
        MS3 = DispString(DB_RS.Rows(0).Item("DataD"), KATA:=1, Leg:=0)
        DB_RS.Dispose()
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '機能    DB汎用マスタより指定CD1の構造体へ転送
    '　MS1():CodeIに対応した名称１
    '　MS2():CodeIに対応した名称２
    '　MS3():CodeIに対応した名称３
    '　戻り値:読込件数
    '-------------------------------------------------------------------------------
    Public Function GET_MST_LIST(ByVal CD1, ByRef CD2, ByRef MS1, ByRef MS2, ByRef MS3) As Short
        ' Copies every 汎用マスタ row for ID CD1, in CodeI order, into the caller's arrays: CodeI into
        ' CD2, CodeS into MS1, DataI into MS2 and DataS into MS3, each trimmed by DispString. The
        ' parameters are untyped and late-bound, so the caller must pass zero-based arrays with at
        ' least as many elements as there are rows, or an index exception is raised.
        Dim CND, SQL As String
        Dim IND As Short
        Dim I As Integer
        Dim DB_RS As DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM 汎用マスタ"
        '条件
        CND = " WHERE [ID] = '" & EscapeSql(CD1) & "'"
        SQL = SQL & CND
        '順序
        SQL = SQL & " ORDER BY [CodeI] "
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        IND = 0
        '対象レコードがある場合
        If DB_RS.Rows.Count > 0 Then
            '全レコード
            For I = 0 To DB_RS.Rows.Count - 1
                CD2(IND) = DispString(DB_RS.Rows(I).Item("CodeI"), KATA:=1, Leg:=0)
                MS1(IND) = DispString(DB_RS.Rows(I).Item("CodeS"), KATA:=1, Leg:=0)
                MS2(IND) = DispString(DB_RS.Rows(I).Item("DataI"), KATA:=1, Leg:=0)
                MS3(IND) = DispString(DB_RS.Rows(I).Item("DataS"), KATA:=1, Leg:=0)
                IND = IND + 1
            Next
        End If

        ' IND equals the number of rows copied, 0 when none, so the caller reads elements 0 to IND
        ' - 1. Elements beyond that keep their old contents.
        GET_MST_LIST = IND
        DB_RS.Dispose()

    End Function

    '-------------------------------------------------------------------------------
    '機能    DB汎用マスタより指定CD1の構造体へ転送
    '　MS1():CodeIに対応した名称１
    '　MS2():CodeIに対応した名称２
    '　MS3():CodeIに対応した名称３
    '　戻り値:読込件数
    '-------------------------------------------------------------------------------
    Public Function GET_MST_LIST2(ByVal CD1, ByVal CD2, ByRef MS1, ByRef MS2, ByRef MS3) As Short
        ' Same copy as GET_MST_LIST, but only for the rows of ID CD1 with one CodeI. CD2 goes into
        ' the SQL as bare text after the equals sign, so it must hold a number, and it is not
        ' written back. MS1, MS2 and MS3 receive CodeS, DataI and DataS.
        Dim CND, SQL As String
        Dim IND As Short
        Dim I As Integer
        Dim DB_RS As DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM 汎用マスタ"
        '条件
        CND = " WHERE [ID] = '" & EscapeSql(CD1) & "'"
        CND = CND & " AND [CodeI] = " & CD2
        SQL = SQL & CND
        '順序
        SQL = SQL & " ORDER BY [CodeI] "
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        IND = 0
        '対象レコードがある場合
        If DB_RS.Rows.Count > 0 Then
            '全レコード
            For I = 0 To DB_RS.Rows.Count - 1
                MS1(IND) = DispString(DB_RS.Rows(I).Item("CodeS"), KATA:=1, Leg:=0)
                MS2(IND) = DispString(DB_RS.Rows(I).Item("DataI"), KATA:=1, Leg:=0)
                MS3(IND) = DispString(DB_RS.Rows(I).Item("DataS"), KATA:=1, Leg:=0)
                IND = IND + 1
            Next
        End If

        GET_MST_LIST2 = IND
        DB_RS.Dispose()
    End Function

    '-------------------------------------------------------------------------------
    '機能    投票区名称１取得
    '　　    戻り値　投票区名称１
    '　　　　CD1:投票区コード
    '-------------------------------------------------------------------------------
    Public Function GET_PollsName(ByVal CD1 As String) As String
        ' Returns the trimmed c_data of the first 投票区マスタ row whose c_key equals CD1, or an empty
        ' string when there is none.
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing

        'SELECT
        SQL = "SELECT * FROM 投票区マスタ WHERE c_key = '" & EscapeSql(CD1) & "'"
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        '対象レコードが無い場合
        If DB_RS.Rows.Count < 1 Then
            DB_RS.Dispose()
            GET_PollsName = ""
        Else
            '投票区マスタより名称１を戻す
            GET_PollsName = DispString(DB_RS.Rows(0).Item("c_data"), KATA:=1, Leg:=0)
            DB_RS.Dispose()
        End If
    End Function

    Public Sub TXT_SELECT(ByRef TXTCNT As System.Windows.Forms.TextBox)
        ' Selecting from 0 through the text length highlights the whole content, so the next
        ' keystroke replaces it.
        TXTCNT.SelectionStart = 0
        TXTCNT.SelectionLength = Len(TXTCNT.Text)
    End Sub

    Public Sub TXT_GO_SELECT(ByRef TXTCNT As System.Windows.Forms.TextBox)
        ' TXT_BACK_SELECT restores the background that this sets to yellow.
        TXTCNT.BackColor = Color.Yellow
    End Sub

    Public Sub TXT_BACK_SELECT(ByRef TXTCNT As System.Windows.Forms.TextBox)
        ' ColorTranslator.FromOle converts the OLE colour value into a .NET Color, undoing the
        ' yellow set by TXT_GO_SELECT.
        TXTCNT.BackColor = ColorTranslator.FromOle(&H80000005)
    End Sub


    ''' <summary>
    ''' RichTextBox twins of TXT_SELECT, TXT_GO_SELECT and TXT_BACK_SELECT, with identical
    ''' behaviour.
    ''' </summary>
    Public Sub TXT_SELECT2(ByRef TXTCNT As System.Windows.Forms.RichTextBox)
        TXTCNT.SelectionStart = 0
        TXTCNT.SelectionLength = Len(TXTCNT.Text)
    End Sub

    Public Sub TXT_GO_SELECT2(ByRef TXTCNT As System.Windows.Forms.RichTextBox)
        TXTCNT.BackColor = Color.Yellow
    End Sub

    Public Sub TXT_BACK_SELECT2(ByRef TXTCNT As System.Windows.Forms.RichTextBox)
        TXTCNT.BackColor = ColorTranslator.FromOle(&H80000005)
    End Sub


#Region "選挙用バーコード"
    ''' <summary>
    ''' Fills the shared B_cd from バーコード設計マスタ. For CodeI 0 to 7 the width is the length of the
    ''' trimmed DataS text and the slot is Val of DataI; CodeI 255 sets sonota. Rows with other
    ''' CodeI values are ignored, and a later row with the same CodeI overwrites an earlier one.
    ''' Returns True only when the table has rows, so an empty table leaves B_cd as it was and
    ''' returns False.
    ''' </summary>
    Public Function GetBarInf() As Boolean
        Dim SQL As String
        ' Holds any exception so the DataTable can be disposed before the exception is raised to
        ' the caller again.
        Dim er As Exception = Nothing
        Dim DB_RS As System.Data.DataTable = Nothing
        Dim ino As Integer
        GetBarInf = False
        '-----------------------------------------
        Try 'DBアクセスにてエラー処理
            'SELECT
            SQL = "SELECT * FROM バーコード設計マスタ;"

            DB_RS = AppGlobal.DB.GetDataTable(SQL)
            If DB_RS.Rows.Count > 0 Then
                For ino = 0 To DB_RS.Rows.Count - 1
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "0" Then
                        ' The width is the length of DataS, not its value: DataS "0000" gives 4
                        ' and DataS "7" gives 1.
                        B_cd.tk = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        ' Val reads the leading number of DataI, so "3" puts this segment in slot
                        ' 3 (strBuf(2)). A non-numeric DataI gives 0, which MakeBarCode treats as
                        ' not used.
                        B_cd.tk_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "1" Then
                        B_cd.bo = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.bo_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "2" Then
                        B_cd.pj = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.pj_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "3" Then
                        B_cd.gy = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.gy_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "4" Then
                        B_cd.sx = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.sx_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "5" Then
                        B_cd.ex = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.ex_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    ' CodeI 6 fills kj and CodeI 7 fills mb, the reverse of the field order in
                    ' sen_ber. MakeBarCode matches this by reading kj from strData(6) and mb from
                    ' strData(7).
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "6" Then
                        B_cd.kj = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.kj_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "7" Then
                        B_cd.mb = Len(DispString(DB_RS.Rows(ino).Item("DataS"), KATA:=1, Leg:=0))
                        B_cd.mb_no = Val(DispString(DB_RS.Rows(ino).Item("DataI"), KATA:=1, Leg:=0))
                    End If
                    If DispString(DB_RS.Rows(ino).Item("CodeI"), KATA:=1, Leg:=0) = "255" Then
                        ' Only the presence of DataI matters; its value is not stored.
                        B_cd.sonota = Not IsDBNull(DB_RS.Rows(ino).Item("DataI"))
                    End If
                Next
                GetBarInf = True
            End If
        Catch ex As Exception 'エラー時
            er = ex
        End Try

        ' Runs after both the normal path and the Catch, so the table is released whether or not
        ' the query or the loop failed.
        If DB_RS IsNot Nothing Then
            DB_RS.Dispose()
            DB_RS = Nothing
        End If
        If er IsNot Nothing Then
            Throw er
        End If
    End Function

    ''' <summary>
    ''' Computes one check digit for a 12-digit string, weighting odd positions by 1 and even
    ''' positions by 3. The result is 10 minus the last digit of the sum, with 10 folded to 0. For
    ''' 123456789012 the odd digits sum to 26 and the even ones to 22, so the total is 26 + 66 = 92
    ''' and the digit is "8".
    ''' </summary>
    Public Function c_degit(ByRef BER As String) As String

        Dim befor_len As Short
        Dim ct As Byte
        Dim K_Sum As Short
        Dim T_cnt As Short

        '最低１１桁が必要
        befor_len = Len(BER)
        ' A string shorter than 12 is padded by appending "00000" and cutting to 12, and the
        ' padded value is written back to the caller through ByRef BER. Inputs of 7 to 11
        ' characters end up at exactly 12. Anything shorter stays short, and CShort then throws on
        ' the empty character the loop reads.
        If befor_len < 12 Then
            BER = Left(BER & "00000", 12)
        End If
        '計算⇒チェックデジット算出
        K_Sum = 0 '初期化
        ' Only the first 12 characters are used, so a 13-character input with an old check digit
        ' gets the digit for its first 12. Each of those characters must be a digit or CShort
        ' throws.
        For ct = 1 To 12
            T_cnt = CShort(Mid(BER, ct, 1))
            If ct Mod 2 <> 0 Then
                K_Sum = K_Sum + T_cnt
            Else
                K_Sum = K_Sum + (T_cnt * 3)
            End If
        Next ct
        '末尾文字で７－３
        K_Sum = 10 - CShort(Right(Trim(Str(K_Sum)), 1))
        ' When the last digit of the sum is 0, 10 - 0 gives 10, which is folded to 0 so the result
        ' is always one character.
        If K_Sum = 10 Then K_Sum = 0
        c_degit = Trim(Str(K_Sum))
    End Function
#End Region


#Region "文字列変換"
    '-------------------------------------------------------------------------------
    '機能    内部データからユーザ用への文字列編集変換（汎用）
    '　　    戻り値（編集済データ）
    '　　　　CD:変換データ
    '　　　　KATA:変換内容
    '　　　　　1...スペース除去、2...ゼロ付加、3...スペース付加
    '　　　　LEG:変換文字数
    '　　　　　　　　　　　　　　　KATAで（2または3）の時、必要
    '-------------------------------------------------------------------------------
    Public Function DispString(ByVal CD As Object, _
                           Optional ByRef KATA As Byte = 1, Optional ByRef Leg As Short = 0) As String
        ' Converts a database value for display according to KATA: 1 trims it, 2 right-trims and
        ' left-pads with zeros to Leg characters, 3 does the same with spaces. DBNull gives "" for
        ' 1 and Leg pad characters for 2 and 3. Leg of 0 or less with KATA 2 or 3, or any other
        ' KATA, returns "". A value already longer than Leg is returned whole: "12345" with KATA 2
        ' and Leg 3 stays "12345", while "12 " becomes "012".
        Dim I As Short
        Dim W1 As String

        DispString = ""
        Select Case KATA
            '(スペース除去）
            Case 1
                If IsDBNull(CD) Then
                    DispString = ""
                Else
                    DispString = Trim(CD)
                End If
                '（０付加）
            Case 2
                If Leg > 0 Then
                    If IsDBNull(CD) Then
                        W1 = ""
                        For I = 1 To Leg
                            W1 = "0" & W1
                        Next I
                        DispString = W1
                    Else
                        W1 = RTrim(CD)
                        ' The loop runs Leg - Len(W1) times, and not at all when the value already
                        ' fills Leg.
                        For I = 1 To Leg - Len(W1)
                            W1 = "0" & W1
                        Next I
                        DispString = W1
                    End If
                End If
                '（スペース付加）
            Case 3
                If Leg > 0 Then
                    If IsDBNull(CD) Then
                        W1 = ""
                        For I = 1 To Leg
                            W1 = " " & W1
                        Next I
                        DispString = W1
                    Else
                        W1 = RTrim(CD)
                        For I = 1 To Leg - Len(W1)
                            W1 = " " & W1
                        Next I
                        DispString = W1
                    End If
                End If
        End Select
    End Function

    '-------------------------------------------------------------------------------
    '機能    内部データからユーザ用への数値書式編集変換
    '　　    戻り値（変換済データ）
    '　　　　CD:変換データ
    '-------------------------------------------------------------------------------
    Public Function DispNumber(ByVal CD As Object) As Integer
        ' Returns -1 for DBNull and for non-numeric input, so a stored -1 cannot be told apart
        ' from those cases. Numeric text goes through VB's implicit conversion, which rounds
        ' fractions half to even ("2.5" gives 2, "3.5" gives 4) and throws beyond the Integer
        ' range.
        If IsDBNull(CD) Then
            DispNumber = -1
        ElseIf IsNumeric(CD) Then
            DispNumber = CD
        Else
            DispNumber = -1
        End If
    End Function

    ''' <summary>
    ''' 表示用日付オブジェクトにマッピング.
    ''' </summary>
    ''' <param name="CD">日付変換データ.</param>
    ''' <param name="Max">変換不良時、永遠の日付.</param>
    ''' <returns>表示用日付の戻り値.</returns>
    ''' <remarks></remarks>
    Public Function DispDate(ByVal CD As Object, Optional ByVal Max As Boolean = False) As Date
        ' DBNull always maps to Date.MinValue. Unparseable input maps to Date.MaxValue only when
        ' Max is True, so callers test the result against these two sentinels rather than catching
        ' errors.
        If IsDBNull(CD) Then
            Return Date.MinValue
        End If

        Dim d As Date
        ' TryParseDate's own rules decide which objects count as dates; this method only maps its
        ' success or failure to a result.
        If AppGlobal.Format.TryParseDate(CD, d) = True Then
            Return d
        End If
        If Max = True Then
            Return Date.MaxValue
        End If
        Return Date.MinValue
    End Function

    '-------------------------------------------------------------------------------
    '機能    内部データからユーザ用への長整数書式編集変換
    '　　    戻り値（変換済データ）
    '　　　　CD:変換データ
    '-------------------------------------------------------------------------------
    Public Function DispLong(ByVal CD As Object) As Long
        ' Long counterpart of DispNumber, with the same -1 sentinel for DBNull and non-numeric
        ' input.
        If IsDBNull(CD) Then
            DispLong = -1
        ElseIf IsNumeric(CD) Then
            DispLong = CD
        Else
            DispLong = -1
        End If
    End Function

    '-------------------------------------------------------------------------------
    '機能    文字列を数字に
    '　　    戻り値（変換済データ）
    '　　　　CD:変換データ
    '-------------------------------------------------------------------------------
    Public Function StringNum(ByVal CD As String) As String
        Dim I As Short
        Dim W1, WX As String

        If IsDBNull(CD) Then
            StringNum = "" 'IsDBNull対策
            Exit Function
        End If

        ' Appends each character that matches one of the digit cases and skips the rest.
        ' "03-1234-5678" gives "0312345678", and "abc" gives "".
        StringNum = ""
        W1 = ""
        If CD <> "" Then
            For I = 1 To Len(CD)
                WX = Mid$(CD, I, 1)
                Select Case WX
                    Case "1"
                        W1 = W1 & "1"
                    Case "2"
                        W1 = W1 & "2"
                    Case "3"
                        W1 = W1 & "3"
                    Case "4"
                        W1 = W1 & "4"
                    Case "5"
                        W1 = W1 & "5"
                    Case "6"
                        W1 = W1 & "6"
                    Case "7"
                        W1 = W1 & "7"
                    Case "8"
                        W1 = W1 & "8"
                    Case "9"
                        W1 = W1 & "9"
                    Case "0"
                        W1 = W1 & "0"
                End Select
            Next
        End If
        StringNum = W1
    End Function

#End Region

#Region "コンボボックスデータ選択処理"
    '-------------------------------------------------------------------------------
    '機能    コンボボックスセット処理（汎用）
    '　　　　Cmb:InputBox名
    '　　　　CD:選択データ
    '-------------------------------------------------------------------------------
    Public Sub cmb_Set(ByRef Cmb As System.Windows.Forms.ComboBox, ByRef CD As Short)
        ' Clears the selection first, so the combo ends with SelectedIndex -1 when no item's VB6
        ' ItemData equals CD. Otherwise the first matching index is selected and the loop stops.
        Dim I As Short
        If Cmb.Items.Count = -1 Then Exit Sub
        Cmb.SelectedIndex = -1 '通常Noneにセット
        For I = 0 To Cmb.Items.Count - 1
            If VB6.GetItemData(Cmb, I) = CD Then
                Cmb.SelectedIndex = I '選択データにセット
                Exit For
            End If
        Next I
    End Sub
#End Region

#Region "該当データメッセージ作成"
    '---------------------------------------------------------------------------
    '機能    メッセージボックスメッセージ内容取得（QMSG_STの該当データに対応）
    '　　　　戻り値       :メッセージボックスに表示する所定内容
    '　　　　strMsg(I)    :該当データ
    '　　　　strErrNo     :エラー番号
    '　　　　intErrAns  :応答（内容に応じ引数設定）
    '　　　　　1 ------------------------------------
    '　　　　　2 ------------------------------------
    '　　　　　3 ------------------------------------
    '　　　　　4 ------------------------------------
    '　　　　　5 ------------------------------------
    '　　　　　6 ------------------------------------
    '　　　　　7 ------------------------------------
    Public Function gMsgBox(ByVal strMsg As String, ByVal strErrNo As String, _
                            ByRef intErrAns As Short) As String
        ' Maps a message code to the text shown in a message box. A000, A100, B000 and S000 return
        ' strMsg unchanged, and many other codes wrap strMsg in fixed text. intErrAns is always
        ' set to 0, and an empty code returns "". Under Option Compare Text the Select Case
        ' matching ignores letter case, so "a001" gives the same text as "A001".
        Dim intBtnStyle As Short

        intErrAns = 0
        gMsgBox = ""

        If Len(strErrNo) = 0 Then Exit Function
        Select Case Mid$(strErrNo, 1, 1)
            Case "A" : intBtnStyle = MsgBoxStyle.OkOnly + MsgBoxStyle.Information
            Case "B" : intBtnStyle = MsgBoxStyle.YesNo + MsgBoxStyle.Question
            Case "S"
                intBtnStyle = MsgBoxStyle.OkOnly + MsgBoxStyle.Critical
            Case Else : intBtnStyle = MsgBoxStyle.OkOnly + MsgBoxStyle.Question
        End Select

        Select Case strErrNo

            '****（はじめに）
            'QMSG_ST報告分を更新！
            '****

            '****　A000よりB000メッセージ！！　****
            Case "A000"
                gMsgBox = strMsg

            Case "A001"
                gMsgBox = "バーコード読込みに失敗しました。" & vbCrLf & "数回駄目なら、手入力して下さい。"
            Case "A002"
                gMsgBox = "該当件数が多すぎます。" & vbCrLf & "検索条件を追加してください。"
            Case "A003"
                gMsgBox = "令３４の２の証明書（引続証明書）の提示が必要です。"
            Case "A004"
                gMsgBox = "投票受理できない選挙に受付処理をしました。"
            Case "A005"
                gMsgBox = "検索条件を１つ以上入力してください。"
            Case "A006"
                gMsgBox = "取消を行えない選挙に取消を行いました。"
            Case "A007"
                gMsgBox = "次行は、ありませんでした。"
            Case "A008"
                gMsgBox = "前行は、ありませんでした。"
            Case "A009"
                gMsgBox = "受付可能な選挙がありませんでした。"
            Case "A010"
                gMsgBox = "対象選挙がありませんでした。"
            Case "A011"
                gMsgBox = "同一内容は、設定できません。"
            Case "A012"
                gMsgBox = "入力時間が不正です。"
            Case "A013"
                gMsgBox = "同一地区コードは、設定できません。"
            Case "A015"
                gMsgBox = "該当データがありませんでした。"

            Case "A115"
                gMsgBox = strMsg & "の該当データがありませんでした。"
            Case "A016"
                gMsgBox = "正常に終了しました。" & strMsg
            Case "A017"
                gMsgBox = "選挙人が特定されていません。"
            Case "A018"
                gMsgBox = "執行日を選択してください。"

            Case "A118"
                gMsgBox = strMsg & "を選択してください。"
            Case "A019"
                gMsgBox = "入力値が正しくありません。" & vbCrLf & strMsg
            Case "A119"
                gMsgBox = strMsg & "の入力が正しくありません。"
            Case "A020"
                gMsgBox = "速報時間設定数は、最大１６個までです。"
            Case "A021"
                gMsgBox = "対象のファイルが見つかりません。"
            Case "A022"
                gMsgBox = "年代区切設定数は、最大２０個までです。"
            Case "A023"
                gMsgBox = "同一年代は、設定できません。"
            Case "A024"
                gMsgBox = "数字以外の文字が入力されています。"
            Case "A025"
                gMsgBox = "SERVERﾓｰﾄﾞで「ﾘｰﾀﾞｰ使用しない」は、設定できません。"
            Case "A026"
                gMsgBox = "選挙が選択されていません。"
            Case "A027"
                gMsgBox = "この方は船員です。" & vbCrLf & "外票処理が出来ます。"
            Case "A028"
                gMsgBox = "この方は船員です。" & vbCrLf & "船員区分を入力して下さい。"
            Case "A029"
                gMsgBox = "ここには作成出来ません。"
            Case "A030"
                gMsgBox = "必須項目が未入力です。"
            Case "A130"
                gMsgBox = strMsg & "が未入力です。"
            Case "A031"
                gMsgBox = "性別は１か２です。"
            Case "A032"
                gMsgBox = "【calvolin***.mdb】を指定して下さい。"
            Case "A033"
                gMsgBox = strMsg & "が設定されていません。"
            Case "A034"
                gMsgBox = strMsg & "が違います。"
            Case "A035"
                gMsgBox = strMsg & "入力をお願いします。"
            Case "A036"
                gMsgBox = strMsg & "入力が終了しています。"
            Case "A037"
                gMsgBox = "正常に終了しました。" & vbCrLf & "続いて次の" & strMsg & "に入ります。"
            Case "A038"
                gMsgBox = "再度実行を試みるか、ソフトを再起動してから実行して下さい。"
            Case "A099"
                gMsgBox = strMsg & "処理を中止しました。"

            Case "A100"
                gMsgBox = strMsg

            '---------------------------------------------------------------------
            '****　B000番台！！　****
            Case "B000"
                gMsgBox = strMsg
            Case "B001"
                gMsgBox = "内容のクリアを行いますが、" & vbCrLf & "宜しいですか？"
            Case "B002"
                gMsgBox = "更新しますか？"
            Case "B003"
                gMsgBox = strMsg & "を初期化しますか？"
            Case "B004"
                gMsgBox = strMsg & "の受付処理を行います。" & vbCrLf & "よろしいですか？"
            Case "B005"
                gMsgBox = "全ての選挙に適用しますか"
            Case "B006"
                gMsgBox = "取消処理を行ってよろしいですか"
            Case "B007"
                gMsgBox = strMsg & "処理を続けて宜しいですか？"
            Case "B008"
                gMsgBox = strMsg & " 執行選挙の更新処理を行いますが、" & vbCrLf & "よろしいですか"
            Case "B009"
                gMsgBox = "切断処理を行いますが、よろしいですか？"
            Case "B010"
                gMsgBox = strMsg & "登録した内容を削除して宜しいですか？"
            Case "B011"
                gMsgBox = strMsg & "登録して宜しいですか？"
            Case "B012"
                gMsgBox = strMsg & "の準備は宜しいですか？"
            Case "B013"
                gMsgBox = strMsg & "処理を行います。" & vbCrLf & "宜しいですか？"
            Case "B014"
                gMsgBox = "選挙人属性がこの処理と一致しません。" & vbCrLf & "処理を続けますか？"
            Case "B015"
                gMsgBox = strMsg & "は処理済みですが、再度行いますか？"

                '****  インターナル便　**** by　SNS対応999
            Case "S000"
                gMsgBox = strMsg
            Case "S001"
                gMsgBox = "補助者は３名以上選択できません"
            Case "S002"
                gMsgBox = "サーバーのデータベースに、接続が出来ません。"
            Case "S102"
                gMsgBox = strMsg & "に、接続が出来ません。"
            Case "S103"
                gMsgBox = strMsg & "が正常に行われませんでした！" & vbCrLf & "もう一度 お願います。"
            Case "S104"
                gMsgBox = strMsg & "が正常に行われませんでした！" & vbCrLf & "以後の処理を続行します。"
            Case "S004"
                gMsgBox = "既に投票済みです。" & vbCrLf & "強制的に反映する場合は、当日投票を取消して下さい。"
            Case "S005"
                gMsgBox = "投票できない選挙に受付処理をしました。"
            Case "S006"
                gMsgBox = "対象選挙がありませんでした。"
            Case "S007"
                gMsgBox = "取消を行えない選挙に取消を行いました。"
            Case "S008"
                gMsgBox = "検討すべき情報が有ります。" & vbCrLf & "【TellaErr.log】"
            Case "S009"
                gMsgBox = "【" & strMsg & "】が選択されておりません。"
            Case "S010"
                gMsgBox = "正しい【" & strMsg & "】が選択されておりません。" & vbCrLf & "処理を中止しました。"

            Case "S099"
                gMsgBox = strMsg & "処理を中止しました。"

                '****  システムエラー  ****
            Case "X001"
                gMsgBox = "システムエラーです。" + strMsg
            ' Codes not listed fall here. An S code is read as the number after the S and passed
            ' to ErrorToString, so "S53" returns the VB runtime text for error 53, and "S1X" uses
            ' 1 because Val stops at the first non-digit. Any other unknown code returns question
            ' marks followed by the code.
            Case Else
                If Mid$(strErrNo, 1, 1) = "S" Then
                    gMsgBox = ErrorToString(CInt(Val(Mid$(strErrNo, 2, Len(strErrNo) - 1)))) '"エラーメッセージを標示する処理"で標示してください
                Else
                    gMsgBox = "???????????????????" & strErrNo
                End If
        End Select

    End Function

    '----------------------------------------------------------------------
    '機能    年齢計算 YYYY/MM/DD形式文字列
    '　　　　戻り値（年齢）
    '　　　　tmpDate:文字列編集済データ（****/**/**）
    '　　　　Kdate:計算日（****/**/**）
    '----------------------------------------------------------------------
    Public Function gAge(ByVal tmpDate As Object, ByRef Kdate As Object) As Short
        ' Counts completed years between tmpDate and Kdate; if ObjectToDate cannot turn either
        ' value into a date, the result is 0. Kdate is moved one day forward first, so the count
        ' rises on the day before the anniversary. A birth month-day of 402 against a calculation
        ' day of 401 becomes 402 vs 402, which is not greater, so no year is subtracted.
        Dim D_Date, K_Date As Date
        Dim K_yy, D_yy, K_tt, D_tt As Integer
        D_Date = ObjectToDate(tmpDate)
        If D_Date = Date.MinValue Then Return 0

        '計算日
        K_Date = ObjectToDate(Kdate)
        If K_Date = Date.MinValue Then Return 0

        K_Date = K_Date.AddDays(1)
        D_yy = D_Date.Year
        K_yy = K_Date.Year
        Dim yy As Integer
        yy = K_yy - D_yy
        ' Comparing month*100+day reduces the test to one integer comparison. D_tt 1231 against
        ' K_tt 101 means the anniversary is still ahead that year, so one year is subtracted. A
        ' birth on 229 in a year without that day is counted when the calculation day is 228,
        ' since 228 plus one day gives 301.
        D_tt = D_Date.Month * 100 + D_Date.Day
        K_tt = K_Date.Month * 100 + K_Date.Day
        If D_tt > K_tt Then yy = yy - 1
        Return Convert.ToInt16(yy)
    End Function
    Public Function ObjectToDate(ByVal obj As Object) As Date
        ' A Date passes through unchanged. An Integer is formatted with the mask 0000/00/00 before
        ' parsing, so 12345678 becomes "1234/56/78", and a String is parsed as is. Any other type,
        ' including Long and DBNull, leaves the text empty for TryParseDate. A failed parse gives
        ' Date.MinValue, the value gAge treats as invalid.
        If TypeOf obj Is Date Then Return CDate(obj)
        Dim s As String = ""
        If TypeOf obj Is Integer Then
            s = CInt(obj).ToString("0000/00/00")
        ElseIf TypeOf obj Is String Then
            s = CStr(obj)
        End If
        Dim dt As Date = Date.MinValue
        If AppGlobal.Format.TryParseDate(s, dt) = False Then Return Date.MinValue
        Return dt
    End Function
    Public Function gAge2(ByVal tmpDate As Object, ByRef Kdate As Object) As Short
        ' Delegates to gAge with the same arguments and returns its result unchanged.
        Return gAge(tmpDate, Kdate)
    End Function

    '----------------------------------------------------------------------
    '機能　　バーコードよりチェックデジット追加及び判定
    '　　　　FLG:【true時】追加のみを行う
    '　　　　　 【false時】チェックデジット判定のみ
    '　　　　CODE:読込コード
    '　　　　返り:判定時=True ダメ=false
    '----------------------------------------------------------------------
    Public Function BCode(ByRef FLG As Boolean, ByRef Code As String) As Boolean
        ' Works only on 12 or 13 characters; any other length returns False and leaves Code alone.
        ' It weights odd positions by 3 and even by 1, the opposite of c_degit. For 123456789012
        ' the sum is therefore 78 + 22 = 100 and the digit is "0", where c_degit gives "8". With
        ' FLG False the 13th character is compared, so a 12-character Code never passes.
        Dim SUM1, ZZ As Short
        Dim ZZZ As String
        BCode = False
        If _
        Len(Code) = 12 Or _
        Len(Code) = 13 Then
        Else
            Exit Function
        End If
        SUM1 = 0
        '計算begin
        For ZZ = 1 To 12
            Dim K As Short
            '掛け数
            If ZZ Mod 2 = 1 Then
                K = 3
            Else
                K = 1
            End If
            ' CShort throws on a non-digit among the first 12 characters. The largest possible
            ' sum, 9 × 3 × 6 + 9 × 6 = 216, fits in a Short.
            SUM1 = SUM1 + CShort(Mid(Code, ZZ, 1)) * K
        Next ZZ
        '計算end

        '本数
        SUM1 = SUM1 Mod 10
        '本数をチェックディジットへ
        ZZZ = CStr((10 - SUM1) Mod 10)
        '
        '実行：ｵﾝﾘｰ追加(True)
        If FLG = True Then
            ' The digit is appended to a 13-character Code as well, which then becomes 14
            ' characters long; the digit is always computed from the first 12.
            Code = Code & ZZZ
            BCode = True
        Else
            'チェックデジット判定時
            If Mid(Code, 13, 1) = ZZZ Then
                'OK
                BCode = True
            End If
        End If
    End Function
#End Region

#Region " 個人選択コンボボックスの設定 "
    Public Function 選挙区開票区Combobox_Is行政区() As Boolean
        ' Ward mode is on when terminal restriction is enabled. Ku_Sen, Ku_Kai, MakeTok and
        ' 受付場所ComboboxSource switch their lists or column names on this value.
        Return AppGlobal.System.UseTerminalRestriction
    End Function

    ''' <summary>
    ''' Filled once, on the first read of MstConstituency, with data from AppGlobal.DB, and reused
    ''' for the rest of the run. Nothing in this module reloads it, so master changes made after the
    ''' first use are not seen here.
    ''' </summary>
    Private _Constituency As Constituency
    Private ReadOnly Property MstConstituency() As Constituency
        Get
            If _Constituency Is Nothing Then
                _Constituency = New Constituency()
                _Constituency.GetData(AppGlobal.DB)
            End If
            Return _Constituency
        End Get
    End Property

    ''' <summary>
    ''' Turns the constituency and counting-area combo selections into a comma-separated list of
    ''' quoted poll codes for an SQL IN clause; codes 001 and 002 give '001','002'. The code part of
    ''' each selection is the leading characters of the combo text: 5 in ward mode or
    ''' CodeLenConstituency otherwise, and CodeLenCounting for the second combo. Returns "" when
    ''' both combos are empty or no poll matches.
    ''' </summary>
    Public Function MakeTok(ByVal FMS As ControlBasisCombobox, ByVal FMK As ControlBasisCombobox) As String
        Dim strTOK As String = ""
        If FMS.Items.Count <= 0 And FMK.Items.Count <= 0 Then
            Return ""
        End If
        Dim Se As String = ""
        Dim Ka As String = ""
        ' Items written by Ku_Sen and Ku_Kai start with "ALL  全部", so StartsWith("ALL") detects
        ' the no-filter choice and passes "ALL" to GetPollsArrayFromAreaCombobox.
        If FMS.Text.StartsWith("ALL") Then
            Se = "ALL"
        Else
            Dim kSen As Integer = If(選挙区開票区Combobox_Is行政区(), 5, AppGlobal.System.CodeLenConstituency)
            Se = Left(FMS.Text, kSen)
        End If
        Ka = If(FMK.Text.StartsWith("ALL"), "ALL", Left(FMK.Text, AppGlobal.System.CodeLenCounting))
        Dim plist() As CodeItemString = MstConstituency.GetPollsArrayFromAreaCombobox(Se, Ka)
        strTOK = ""
        If plist.Length > 0 Then
            For i As Integer = 0 To plist.GetUpperBound(0)
                strTOK = strTOK & "'" & plist(i).Code & "',"
            Next
        End If
        ' Drops the trailing comma left by the loop; an empty list stays "".
        If Len(strTOK) > 0 Then
            strTOK = Left(strTOK, Len(strTOK) - 1)
        End If
        Return strTOK
    End Function

    ''' <summary>
    ''' Single-combo form: "ALL" takes every poll. Otherwise the first DigitCodeCounting characters
    ''' of the text select the polls of one counting area. The output has the same quoted-list
    ''' format.
    ''' </summary>
    Public Function MakeTok(ByVal FMK As ControlBasisCombobox) As String
        Dim strTOK As String = ""
        If FMK.Items.Count <= 0 Then
            Return ""
        End If
        Dim plist() As CodeItemString
        If Left(FMK.Text, 3) = "ALL" Then
            plist = MstConstituency.GetPollsArray()
        Else
            plist = MstConstituency.GetPollsArray(Left(FMK.Text, MstConstituency.DigitCodeCounting))
        End If
        strTOK = ""
        If plist.Length > 0 Then
            For i As Integer = 0 To plist.GetUpperBound(0)
                strTOK = strTOK & "'" & plist(i).Code & "',"
            Next
        End If
        If Len(strTOK) > 0 Then
            strTOK = Left(strTOK, Len(strTOK) - 1)
        End If
        Return strTOK
    End Function

    ''' <summary>
    ''' Refills FM with "ALL  全部" followed by one "code   name" item per constituency, or per ward
    ''' assigned to this terminal's upper-cased SystemName in ward mode. When wk holds a code other
    ''' than "ALL" or "", only the matching entry is added after the ALL item, so ALL stays
    ''' selectable.
    ''' </summary>
    Public Sub Ku_Sen(ByRef FM As ControlBasisCombobox, ByRef wk As String, Optional ByVal pType As String = "")
        Dim plist() As CodeItemString
        If 選挙区開票区Combobox_Is行政区() Then
            plist = MstConstituency.GetTerminalWard(AppGlobal.Terminal.SystemName.ToUpper)
        Else
            plist = MstConstituency.GetConstituencyArray(pType)
        End If

        FM.Items.Clear()
        ' Two spaces after ALL and three between code and name keep the code at the start of each
        ' item, where MakeTok cuts it with Left.
        FM.Items.Add("ALL  全部")
        Dim I As Short
        For I = 0 To plist.GetUpperBound(0)
            If wk <> "ALL" And wk <> "" Then
                '該当の選挙区のみ読込む
                If wk = plist(I).Code Then
                    FM.Items.Add(plist(I).Code & "   " & plist(I).Text)
                End If
            Else
                FM.Items.Add(plist(I).Code & "   " & plist(I).Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refills FM with the ALL item and the counting areas. In ward mode the list comes from the
    ''' terminal's wards, otherwise from constituency wk. An wk of "ALL" or "" lists every counting
    ''' area.
    ''' </summary>
    Public Sub Ku_Kai(ByRef FM As ControlBasisCombobox, ByRef wk As String)
        Dim I As Short
        FM.Items.Clear()

        Dim plist() As CodeItemString
        If 選挙区開票区Combobox_Is行政区() Then
            If wk <> "ALL" And wk <> "" Then
                '該当の選挙区内開票区を読込む
                plist = MstConstituency.GetTerminalCounting(AppGlobal.Terminal.SystemName.ToUpper, wk)
            Else
                '全ての選挙区内開票区を読込む
                plist = MstConstituency.GetTerminalCounting(AppGlobal.Terminal.SystemName.ToUpper)
            End If
        Else
            If wk <> "ALL" And wk <> "" Then
                '該当の選挙区内開票区を読込む
                plist = MstConstituency.GetConstituencyCounting(wk)
            Else
                '全ての選挙区内開票区を読込む
                plist = MstConstituency.GetCountingArray()
            End If
        End If

        FM.Items.Add("ALL  全部")
        ' An empty array has an upper bound of -1, so the loop adds nothing and only the ALL item
        ' remains.
        For I = 0 To plist.GetUpperBound(0)
            FM.Items.Add(plist(I).Code & "   " & plist(I).Text)
        Next
    End Sub

#End Region

#Region "印刷日時出力"
  ''' <summary>
  ''' Returns the print stamp. With opt 0 it is today's date in the configured PrtDateFormat (era
  ''' form via ToJP) followed by the time from VB6.Format. Any other opt gives the date alone in a
  ''' fixed era format with 年, 月 and 日 and no time.
  ''' </summary>
  Public Function PrintTime(Optional ByVal opt As Short = 0) As String
    Dim d, T As String
    d = ""
    If opt = 0 Then
        d = AppGlobal.Format.ToJP(Today, AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)
      T = VB6.Format(Now, " hh:mm:ss")
      Return d + T
    End If
    Return AppGlobal.Format.ToJP(Today, "ggg yy年 MM月 dd日", EraNameTextKind.UPPER)
  End Function

#End Region

#Region "バーコード作成"
    Public Function MakeBarCode(ByVal strData() As String, Optional ByVal pHyFlg As Boolean = False) As String
        ' Uses the layout in B_cd, so GetBarInf must have filled it; with an empty B_cd every
        ' position is 0 and the result is "".
        Return MakeBarCode(strData, B_cd, pHyFlg)
    End Function

    Public Function MakeBarCode(ByVal strData() As String, ByVal pB_cd As Module1.sen_ber, Optional ByVal pHyFlg As Boolean = False) As String

        ' Places up to eight values into eight slots: strData(0) to (7) feed tk, bo, pj, gy, sx,
        ' ex, kj and mb, each zero-padded to its width and stored at slot position - 1. With tk
        ' width 3 in slot 1 holding "7" and bo width 4 in slot 2 holding "25", the result is
        ' "0070025", or "007-0025" with pHyFlg. Longer values are not cut, since Format only pads.
        Dim strBuf(7) As String
        Dim i As Integer
        Dim intCnt As Short
        Dim ret As String

        For i = 0 To strBuf.GetUpperBound(0)
            strBuf(i) = ""
        Next
        intCnt = 0
        ret = ""
        ' And does not short-circuit, so strData(0) through strData(7) are all read, even for
        ' unused segments. The array must have at least eight elements or an index exception is
        ' raised.
        If pB_cd.tk_no <> 0 And Trim(strData(0)) <> "" Then
            ' Val keeps the leading number and Format pads it, so "12a" with width 3 gives "012"
            ' and "abc" gives "000". A position above 8 raises an index exception.
            strBuf(pB_cd.tk_no - 1) = Format(Val(strData(0)), StrDup(pB_cd.tk, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.bo_no <> 0 And Trim(strData(1)) <> "" Then
            strBuf(pB_cd.bo_no - 1) = Format(Val(strData(1)), StrDup(pB_cd.bo, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.pj_no <> 0 And Trim(strData(2)) <> "" Then
            strBuf(pB_cd.pj_no - 1) = Format(Val(strData(2)), StrDup(pB_cd.pj, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.gy_no <> 0 And Trim(strData(3)) <> "" Then
            strBuf(pB_cd.gy_no - 1) = Format(Val(strData(3)), StrDup(pB_cd.gy, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.sx_no <> 0 And Trim(strData(4)) <> "" Then
            strBuf(pB_cd.sx_no - 1) = Format(Val(strData(4)), StrDup(pB_cd.sx, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.ex_no <> 0 And Trim(strData(5)) <> "" Then
            strBuf(pB_cd.ex_no - 1) = Format(Val(strData(5)), StrDup(pB_cd.ex, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.kj_no <> 0 And Trim(strData(6)) <> "" Then
            strBuf(pB_cd.kj_no - 1) = Format(Val(strData(6)), StrDup(pB_cd.kj, "0"))
            intCnt = intCnt + 1
        End If

        If pB_cd.mb_no <> 0 And Trim(strData(7)) <> "" Then
            strBuf(pB_cd.mb_no - 1) = Format(Val(strData(7)), StrDup(pB_cd.mb, "0"))
            intCnt = intCnt + 1
        End If

        For i = 0 To strBuf.GetUpperBound(0)
            ' In hyphen mode the first slot is written bare and every later non-blank slot gets a
            ' leading "-", so empty slots leave no doubled hyphens. If slot 0 is empty, the string
            ' starts with a hyphen.
            If pHyFlg = True And i > 0 Then
                If Trim(strBuf(i)) <> "" Then
                    ret = ret & "-" & strBuf(i)
                End If
            Else
                ret = ret & strBuf(i)
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Builds a layout lst_cd from the accept-text settings, taking each width and position from
    ''' B_cd when they are non-zero and otherwise computing them so the total fits in 13 digits,
    ''' then formats strData with it. Only tk, bo, pj, gy and sx can be set, so strData(5) to (7)
    ''' are always left out. Positions count up in the order of the enabled segments.
    ''' </summary>
    Public Function MakeListNumber(ByVal strData() As String, Optional ByVal pHyFlg As Boolean = False) As String
        Dim lst_cd As sen_ber
        With AppGlobal.System
            Dim num As Integer = 0
            Dim max As Integer = 13
            Dim total As Integer = 0
            Dim n As Integer

            '投票所
            If Not String.IsNullOrEmpty(.AcceptTextVote) Then
                num += 1
                ' tk keeps its configured position when one exists; otherwise it takes the running
                ' count, which is 1 for the first enabled segment.
                lst_cd.tk_no = CType(If(B_cd.tk_no > 0, B_cd.tk_no, num), Byte)
                lst_cd.tk = CType(If(B_cd.tk > 0, B_cd.tk, .PlacePollsCode), Byte)
                ' Example with no B_cd values and every accept text set: tk takes PlacePollsCode,
                ' say 3, so total is 3. bo gets FillLength(10, 2) = 2 (total 5), pj gets
                ' FillLength(8, 3) = 3 (total 8) and gy gets FillLength(5, Integer.MaxValue, 4) =
                ' 5 (total 13). sx then takes width 1 and gy drops to 4.
                total += lst_cd.tk
            End If

            '帳票
            If Not String.IsNullOrEmpty(.AcceptTextBook) Then
                num += 1
                lst_cd.bo_no = CType(num, Byte)
                ' If the configured position equals the position tk took, it is moved up by one so
                ' the two segments do not share a slot in MakeBarCode.
                If B_cd.bo_no > 0 Then lst_cd.bo_no = CType(B_cd.bo_no + If(B_cd.bo_no = lst_cd.tk_no, 1, 0), Byte)
                If B_cd.bo > 0 Then
                    lst_cd.bo = B_cd.bo
                Else
                    n = max - total
                    ' bo asks for 2 digits but gets only what remains of the 13; if tk already
                    ' used 12, bo gets 1.
                    lst_cd.bo = CType(FillLength(n, 2), Byte)
                End If
                total += lst_cd.bo
            End If

            '頁
            If Not String.IsNullOrEmpty(.AcceptTextPage) Then
                num += 1
                Dim n1 As Integer = num
                If B_cd.pj_no > 0 Then
                    n1 = B_cd.pj_no
                    ' The position is shifted only when it is below the running count and equals
                    ' the previous segment's position; a configured position above the count is
                    ' used as is.
                    If B_cd.pj_no < num And B_cd.pj_no = lst_cd.bo_no Then n1 += 1
                End If
                lst_cd.pj_no = CType(n1, Byte)
                If B_cd.pj > 0 Then
                    lst_cd.pj = B_cd.pj
                Else
                    n = max - total
                    lst_cd.pj = CType(FillLength(n, 3), Byte)
                End If
                total += lst_cd.pj
            End If

            '行
            If Not String.IsNullOrEmpty(.AcceptTextLine) Then
                num += 1
                Dim n1 As Integer = num
                If B_cd.gy_no > 0 Then
                    n1 = B_cd.gy_no
                    If B_cd.gy_no < num And B_cd.gy_no = lst_cd.pj_no Then n1 += 1
                End If
                lst_cd.gy_no = CType(n1, Byte)
                If B_cd.gy > 0 Then
                    lst_cd.gy = B_cd.gy
                Else
                    n = max - total
                    ' Integer.MaxValue as the needed length makes gy take every remaining digit, 0
                    ' when none are left, or 4 when the total already exceeds 13.
                    lst_cd.gy = CType(FillLength(n, Integer.MaxValue, 4), Byte)
                End If
                total += lst_cd.gy
            End If

            '性別
            If Not String.IsNullOrEmpty(.AcceptTextSex) Then
                num += 1
                Dim n1 As Integer = num
                If B_cd.sx_no > 0 Then
                    n1 = B_cd.sx_no
                    If B_cd.sx_no < num And B_cd.sx_no = lst_cd.gy_no Then n1 += 1
                End If
                lst_cd.sx_no = CType(n1, Byte)
                If B_cd.sx > 0 Then
                    lst_cd.sx = B_cd.sx
                Else
                    lst_cd.sx = 1
                    ' The sex segment's width is never added to total, so this step is what keeps
                    ' the sum at max once gy has filled it.
                    If max = total AndAlso lst_cd.gy > 0 Then lst_cd.gy -= 1
                End If
            End If
        End With
        Return MakeBarCode(strData, lst_cd, pHyFlg)
    End Function

    Private Function FillLength(ByVal limit As Integer, ByVal needLength As Integer, Optional ByVal minLength As Integer = 1) As Integer
        ' Returns needLength when it fits within limit; otherwise returns limit, or minLength when
        ' limit is negative. FillLength(10, 2) is 2, FillLength(5, Integer.MaxValue, 4) is 5,
        ' FillLength(0, 2) is 0 and FillLength(-2, 3) is 1.
        If needLength > limit Then Return If(limit >= 0, limit, minLength) Else Return needLength
    End Function

#End Region

#Region "選挙人数の取得"
    ''' <summary>
    ''' Counts 選挙人台帳 rows for the execution day and list kind, optionally for one poll code. M_KBN
    ''' is concatenated inside quotes, which puts the enum's numeric value into the literal. p_Tok
    ''' must not be Nothing, since it is trimmed before the test.
    ''' </summary>
    Public Function GET_LIST_COUNT(ByVal M_KBN As ElectionListKind, ByVal p_sDayVal As Date, ByVal p_Tok As String) As Integer
        Dim SQL As String
        Dim DB_RS As System.Data.DataTable = Nothing
        Dim totalcnt As Integer = 0

        'SELECT
        SQL = "SELECT COUNT(個人番号) AS TCNT "
        SQL = SQL & "FROM 選挙人台帳 "
        '条件
        SQL = SQL & "WHERE 選挙人台帳.執行日 =" & AppGlobal.DB.GetSqlDayValue(p_sDayVal) & " "
        SQL = SQL & "AND 名簿区分 = '" & M_KBN & "' "
        If Not String.IsNullOrEmpty(p_Tok.Trim) Then
            SQL = SQL & "AND 投票区コード = '" & EscapeSql(p_Tok.Trim) & "'"
        End If
        SQL = SQL & ";"

        DB_RS = AppGlobal.DB.GetDataTable(SQL)
        ' COUNT without GROUP BY returns one row, so the Any test matters only if GetDataTable
        ' returns no rows. TCNT must come back as an Integer for Field(Of Integer).
        If DB_RS.AsEnumerable.Any Then totalcnt = DB_RS.Rows(0).Field(Of Integer)("TCNT")
        DB_RS.Dispose()
        Return totalcnt
    End Function
#End Region

#Region "終了日条件"
    Public Function MoveDatePastThan(ByVal day As Date) As String
        ' The Date and Integer overloads funnel into the string form. A Date becomes yyyyMMdd
        ' text, and an Integer is zero-padded to eight digits, so 1231 gives "00001231".
        Return MoveDatePastThan(AppGlobal.Format.ToGG(day, "yyyyMMdd"))
    End Function
    Public Function MoveDatePastThan(ByVal day As Integer) As String
        Return MoveDatePastThan(day.ToString("d8"))
    End Function
    Public Function MoveDatePastThan(ByVal day As String) As String
        ' With YukenInExecutionDay set, a movement on the day itself counts as past ("<= day");
        ' otherwise only earlier days do ("< day"). MoveDateFutureThan returns the exact
        ' complement, so for any day exactly one of the two holds.
        If AppGlobal.System.YukenInExecutionDay Then
            Return "<= " & day
        Else
            Return "< " & day
        End If
    End Function

#End Region

#Region "投票者異動情報の取得"
    Public Function MoveDateFutureThan(ByVal day As Date) As String
        Return MoveDateFutureThan(AppGlobal.Format.ToGG(day, "yyyyMMdd"))
    End Function
    Public Function MoveDateFutureThan(ByVal day As Integer) As String
        Return MoveDateFutureThan(day.ToString("d8"))
    End Function
    Public Function MoveDateFutureThan(ByVal day As String) As String
        ' Complement of MoveDatePastThan: "> day" when the day itself is treated as past, ">= day"
        ' otherwise. The result is meant to follow a column name, as in 異動日21 followed by ">= "
        ' and the day.
        If AppGlobal.System.YukenInExecutionDay Then
            Return "> " & day
        Else
            Return ">= " & day
        End If
    End Function

    ''' <summary>
    ''' 選挙人異動情報の取得が行われたかを示す値を返します.
    ''' </summary>
    Public Function GET_MOVEDATA_GLOBAL(ByVal SEN_ID As String, _
                                          ByVal M_KBN As ElectionListKind, _
                                          ByVal p_sDayVal As Date, _
                                          ByVal p_Tok As String, _
                                          ByVal p_Tok2 As String, _
                                          ByRef pTable As System.Data.DataTable, Optional ByVal pInputDate As Date = Nothing, _
    Optional ByVal pListTok() As String = Nothing, _
    Optional ByVal pConditions() As String = Nothing _
) As Boolean

        ' Builds and runs one query with a row per voter: poll code, voter number, sex, birth
        ' date, address code, 予備２, vote state, cancel time and one 異動日<code> column per reason
        ' code from 異動事由マスタ. The result goes into pTable, and the function returns True only when
        ' rows came back. SQL Server uses one LEFT JOIN per code; Jet uses per-code sources and
        ' the vote table 投票情報 followed by SEN_ID.
        Dim strMove() As String
        Dim strSql As String
        Dim intMove As Integer

        '****************************************
        '１．異動データ取得
        '****************************************

        '異動事由が設定されていない場合終了
        Dim DB_KAD As System.Data.DataTable
        DB_KAD = 異動事由マスタ(M_KBN)

        ' With no reason rows this declares an empty array, and every per-code loop below is
        ' skipped.
        ReDim strMove(DB_KAD.Rows.Count - 1)
        For i As Integer = 0 To strMove.GetUpperBound(0)
            strMove(i) = DispString(DB_KAD.Rows(i).Item("CodeI"), KATA:=1, Leg:=0)
        Next
        DB_KAD.Dispose()

        Dim startDate As String = ""
        ' An omitted pInputDate holds the default Date value, which Equals(Nothing) detects; the
        ' cutoff then falls back to the execution day p_sDayVal.
        If pInputDate.Equals(Nothing) Then
            startDate = MoveDatePastThan(p_sDayVal)
        Else
            startDate = MoveDatePastThan(pInputDate)
        End If

        '抽出ＳＱＬ作成
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' DISTINCT collapses only rows identical in every selected column. A voter with two
            ' movements of the same reason before the cutoff still yields two rows, one per date.
            strSql = "SELECT DISTINCT 選挙人台帳.投票区コード, 選挙人台帳.個人番号, 選挙人台帳.性別, 選挙人台帳.生年月日"
            strSql = strSql & ", 投票情報.投票状態, 投票情報.取消日時, 住所コード"
            strSql = strSql & ", 選挙人台帳.予備２"
            For intMove = 0 To strMove.GetUpperBound(0)
                strSql = strSql & ", Ido" & strMove(intMove) & ".異動日 AS 異動日" & strMove(intMove)
            Next

            strSql = strSql & " FROM 選挙人台帳 "

            '異動データ取得
            For intMove = 0 To strMove.GetUpperBound(0)
                strSql = strSql & " LEFT JOIN 選挙人異動情報 Ido" & strMove(intMove) & " "
                strSql = strSql & " ON 選挙人台帳.個人番号 = Ido" & strMove(intMove) & ".個人番号 "
                strSql = strSql & " AND 選挙人台帳.名簿区分 = Ido" & strMove(intMove) & ".名簿区分 "
                strSql = strSql & " AND 選挙人台帳.執行日 = Ido" & strMove(intMove) & ".執行日 "
                ' The date cutoff and reason code sit in the ON clause, so a voter without a
                ' qualifying movement still appears, with a NULL 異動日<code>, instead of being
                ' dropped.
                strSql = strSql & " AND Ido" & strMove(intMove) & ".異動日 " & startDate & " "
                strSql = strSql & " AND Ido" & strMove(intMove) & ".異動事由コード = " & strMove(intMove)
            Next

            '----------------------------------
            '最新の投票状況を抽出
            strSql = strSql & " LEFT JOIN 投票情報 "

            strSql = strSql & " ON 選挙人台帳.個人番号 = 投票情報.個人番号 "
            strSql = strSql & " AND 選挙人台帳.名簿区分 = 投票情報.名簿区分 "
            strSql = strSql & " AND 選挙人台帳.執行日 = 投票情報.執行日 "
            ' SEN_ID is inserted unquoted and must be a numeric literal. Cancelled vote rows are
            ' excluded inside the join, so those voters keep NULL vote columns.
            strSql = strSql & " AND 投票情報.選挙ID = " & SEN_ID
            strSql = strSql & " AND 投票情報.取消日時 IS NULL"

            '----------------------------------
            strSql = strSql & " WHERE 選挙人台帳.執行日 =" & AppGlobal.DB.GetSqlDayValue(p_sDayVal) & ""
        Else
            ' The Jet form also selects 選挙ID from the per-election vote table, which lets
            ' K_TOUJITU_* keep rows of one election or rows with no vote.
            strSql = "SELECT DISTINCT 選挙人台帳.投票区コード, 選挙人台帳.個人番号, 選挙人台帳.性別, 選挙人台帳.生年月日"
            strSql = strSql & ", 住所コード"
            strSql = strSql & ", 投票情報" & SEN_ID & ".投票状態, 投票情報" & SEN_ID & ".取消日時, 投票情報" & SEN_ID & ".選挙ID"
            strSql = strSql & ", 選挙人台帳.予備２"
            For intMove = 0 To strMove.GetUpperBound(0)
                strSql = strSql & ", 異動" & strMove(intMove) & ".異動日" & strMove(intMove)
            Next

            ' Jet needs each further join wrapped in its own parentheses. PadLeft adds one "(" per
            ' code after the first, so three codes give "(((選挙人台帳 ", and each of the three
            ' movement joins closes one with its trailing ")". The vote-table join that follows
            ' stays outside.
            strSql = strSql & " FROM (" & "選挙人台帳 ".PadLeft(strMove.GetUpperBound(0) + 6, "(")

            '----------------------------------
            '異動データ取得
            If pInputDate.Equals(Nothing) Then
                ' Without pInputDate the Jet branch joins objects named 異動<code> directly and adds
                ' no date condition here.
                For intMove = 0 To strMove.GetUpperBound(0)
                    strSql = strSql & " LEFT JOIN 異動" & strMove(intMove) & " "
                    strSql = strSql & " ON 選挙人台帳.個人番号 = 異動" & strMove(intMove) & ".個人番号 "
                    strSql = strSql & " AND 選挙人台帳.名簿区分 = 異動" & strMove(intMove) & ".名簿区分 "
                    strSql = strSql & " AND 選挙人台帳.執行日 = 異動" & strMove(intMove) & ".執行日)"
                Next
            Else
                For intMove = 0 To strMove.GetUpperBound(0)
                    strSql = strSql & " LEFT JOIN"
                    ' The subquery renames 異動日 to 異動日<code>, so the column list above resolves
                    ' 異動<code>.異動日<code> in both Jet branches.
                    strSql = strSql & " (SELECT [個人番号], [名簿区分], [執行日],[異動日] AS 異動日" & strMove(intMove)
                    strSql = strSql & " FROM 選挙人異動情報"
                    strSql = strSql & " WHERE 異動事由コード = " & strMove(intMove)
                    strSql = strSql & " And [異動日] " & startDate
                    strSql = strSql & " ) 異動" & strMove(intMove) & " "
                    strSql = strSql & " ON 選挙人台帳.個人番号 = 異動" & strMove(intMove) & ".個人番号 "
                    strSql = strSql & " AND 選挙人台帳.名簿区分 = 異動" & strMove(intMove) & ".名簿区分 "
                    strSql = strSql & " AND 選挙人台帳.執行日 = 異動" & strMove(intMove) & ".執行日)"
                Next
            End If

            '----------------------------------
            '最新の投票状況を抽出
            strSql = strSql & " LEFT JOIN 投票情報" & SEN_ID

            strSql = strSql & " ON 選挙人台帳.個人番号 = 投票情報" & SEN_ID & ".個人番号 "
            strSql = strSql & " AND 選挙人台帳.名簿区分 = 投票情報" & SEN_ID & ".名簿区分 "
            strSql = strSql & " AND 選挙人台帳.執行日 = 投票情報" & SEN_ID & ".執行日 "

            '----------------------------------
            strSql = strSql & " WHERE 選挙人台帳.執行日 =" & AppGlobal.DB.GetSqlDayValue(p_sDayVal)
        End If
        ' M_KBN takes the same numeric-in-quotes form as in GET_LIST_COUNT.
        strSql = strSql & " AND 選挙人台帳.名簿区分 = '" & M_KBN & "'"

        If pConditions IsNot Nothing Then
            ' Each extra condition is appended verbatim in its own parentheses and joined with
            ' AND, so callers must pass valid SQL for the active database.
            strSql &= String.Join("", (From c In pConditions Select " AND (" & c & ")").ToArray)
        End If

        ' The poll filters are exclusive and tried in this order: a list, then an inclusive p_Tok
        ' to p_Tok2 range, then a single p_Tok. Empty list entries are skipped and values are
        ' quote-escaped. p_Tok and p_Tok2 must not be Nothing because they are trimmed.
        If pListTok IsNot Nothing Then
            Dim list() As String = (From s As String In pListTok Where Not String.IsNullOrEmpty(s)).ToArray
            Dim cond As String = String.Join(",", (From s As String In list Select "'" & EscapeSql(s) & "'").ToArray)
            strSql &= " AND 投票区コード IN (" & cond & ")"
        ElseIf p_Tok2.Trim <> "" Then
            strSql = strSql & " AND (投票区コード >= '" & EscapeSql(p_Tok.Trim) & "' "
            strSql = strSql & " AND 投票区コード <= '" & EscapeSql(p_Tok2.Trim) & "' )"
        ElseIf p_Tok.Trim <> "" Then
            strSql = strSql & " AND (投票区コード = '" & EscapeSql(p_Tok.Trim) & "')"
        End If
        strSql = strSql & ";"

        'SQL実行
        pTable = AppGlobal.DB.GetDataTable(strSql)

        If pTable.Rows.Count <> 0 Then
            '投票者台帳データ及び投票情報データが取得されたら成功とする
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns, without running it, a query with the same per-voter columns as GET_MOVEDATA_GLOBAL,
    ''' but it reads the movement table only once. A grouped subquery pivots that table with MAX
    ''' over a CASE (IIf for Jet) per reason code, giving the latest date for each code up to the
    ''' cutoff. There is no trailing semicolon, since the _MULTI functions append a condition and
    ''' wrap the text as a derived table.
    ''' </summary>
    Public Function GET_MOVEDATA_GLOBAL_Query(ByVal SEN_ID As String, _
                                          ByVal M_KBN As ElectionListKind, _
                                          ByVal p_sDayVal As Date, _
                                          ByVal p_Tok As String, _
                                          ByVal p_Tok2 As String, Optional ByVal pInputDate As Date = Nothing, _
    Optional ByVal pListTok() As String = Nothing, _
    Optional ByVal pConditions() As String = Nothing _
) As String

    Dim mvTable As DataTable = 異動事由マスタ(M_KBN)
    ' CodeI must be stored as a byte column, or Field(Of Byte) raises a cast exception; the same
    ' codes name the 異動日<code> columns.
    Dim mvCodeIArray() As Byte = (From r As DataRow In mvTable Select r.Field(Of Byte)("CodeI")).ToArray

    Dim startDate As String = ""
    If pInputDate.Equals(Nothing) Then
      startDate = MoveDatePastThan(p_sDayVal)
    Else
      startDate = MoveDatePastThan(pInputDate)
    End If

    Dim b As New Text.StringBuilder(500)
    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
      b.Append("SELECT 選挙人台帳.投票区コード, 選挙人台帳.個人番号, 選挙人台帳.性別, 選挙人台帳.生年月日")
      b.Append(", 投票情報.投票状態, 投票情報.取消日時, 住所コード")
      b.Append(", 選挙人台帳.予備２")
      For i As Integer = 0 To mvCodeIArray.GetUpperBound(0)
        b.AppendFormat(", Ido.異動日{0}", mvCodeIArray(i))
      Next
      b.Append(" FROM 選挙人台帳 ")
      b.Append(" LEFT JOIN (SELECT 個人番号, 名簿区分, 執行日 ")
      For i As Integer = 0 To mvCodeIArray.GetUpperBound(0)
        ' Example: a voter with reason 21 on two dates before the cutoff and no reason 31 gets
        ' 異動日21 equal to the later date and a NULL 異動日31.
        b.AppendFormat(", MAX(CASE WHEN 異動事由コード = {0} THEN 異動日 ELSE NULL END) AS 異動日{0}", mvCodeIArray(i))
      Next
      b.Append(" FROM 選挙人異動情報 ")
      ' The cutoff applies to every movement before grouping, so later movements never reach the
      ' MAX.
      b.Append("WHERE 異動日 " & startDate)
      b.Append(" GROUP BY 個人番号, 名簿区分, 執行日) AS Ido")
      b.Append(" ON 選挙人台帳.個人番号 = Ido.個人番号 ")
      b.Append(" AND 選挙人台帳.名簿区分 = Ido.名簿区分 ")
      b.Append(" AND 選挙人台帳.執行日 = Ido.執行日 ")
      '----------------------------------
      '最新の投票状況を抽出
      b.Append(" LEFT JOIN 投票情報 ")
      b.Append(" ON 選挙人台帳.個人番号 = 投票情報.個人番号 ")
      b.Append(" AND 選挙人台帳.名簿区分 = 投票情報.名簿区分 ")
      b.Append(" AND 選挙人台帳.執行日 = 投票情報.執行日 ")
      b.AppendFormat(" AND 投票情報.選挙ID = {0}", SEN_ID)
      b.Append(" AND 投票情報.取消日時 IS NULL")
      '----------------------------------
      b.AppendFormat(" WHERE 選挙人台帳.執行日 ={0}", AppGlobal.DB.GetSqlDayValue(p_sDayVal))
    Else
      b.Append("SELECT 選挙人台帳.投票区コード, 選挙人台帳.個人番号, 選挙人台帳.性別, 選挙人台帳.生年月日")
      b.Append(", 住所コード")
      b.AppendFormat(", 投票情報{0}.投票状態, 投票情報{0}.取消日時, 投票情報{0}.選挙ID", SEN_ID)
      b.Append(", 選挙人台帳.予備２")
      For i As Integer = 0 To mvCodeIArray.GetUpperBound(0)
        b.AppendFormat(", 異動.異動日{0}", mvCodeIArray(i))
      Next
      b.Append(" FROM (選挙人台帳 ")
      b.Append(" LEFT JOIN")
      b.Append(" (SELECT [個人番号], [名簿区分], [執行日]")
      For i As Integer = 0 To mvCodeIArray.GetUpperBound(0)
        b.AppendFormat(",Max(IIf(異動事由コード = {0}, [異動日], NULL)) AS 異動日{0}", mvCodeIArray(i))
      Next
      b.Append(" FROM 選挙人異動情報")
      b.Append(" WHERE [異動日] " & startDate)
      ' The grouped subquery is aliased 異動 and wrapped together with the base table in parentheses
      ' before the vote-table join.
      b.Append(" GROUP BY 個人番号, 名簿区分, 執行日) 異動 ")
      b.Append(" ON 選挙人台帳.個人番号 = 異動.個人番号 ")
      b.Append(" AND 選挙人台帳.名簿区分 = 異動.名簿区分 ")
      b.Append(" AND 選挙人台帳.執行日 = 異動.執行日)")
      '----------------------------------
      b.AppendFormat(" LEFT JOIN 投票情報{0}", SEN_ID)
      b.AppendFormat(" ON 選挙人台帳.個人番号 = 投票情報{0}.個人番号 ", SEN_ID)
      b.AppendFormat(" AND 選挙人台帳.名簿区分 = 投票情報{0}.名簿区分 ", SEN_ID)
      b.AppendFormat(" AND 選挙人台帳.執行日 = 投票情報{0}.執行日 ", SEN_ID)
      b.AppendFormat(" WHERE 選挙人台帳.執行日 ={0}", AppGlobal.DB.GetSqlDayValue(p_sDayVal))
    End If
    ' The d format writes the enum as its decimal value, matching the numeric text used in the
    ' other queries.
    b.AppendFormat(" AND 選挙人台帳.名簿区分 = '{0:d}'", M_KBN)

    If pConditions IsNot Nothing Then
      ' Unlike GET_MOVEDATA_GLOBAL, empty conditions are skipped here.
      For Each condition In From c In pConditions Where Not String.IsNullOrEmpty(c)
        b.AppendFormat(" AND ({0})", condition)
      Next
    End If

    ' A list holding only empty strings counts as no list here, so the range or single-code filter
    ' is used instead.
    If pListTok IsNot Nothing AndAlso (From s As String In pListTok Where Not String.IsNullOrEmpty(s)).Any Then
      Dim list() As String = (From s As String In pListTok Where Not String.IsNullOrEmpty(s)).ToArray
      Dim cond As String = String.Join(",", (From s As String In list Select "'" & EscapeSql(s) & "'").ToArray)
      b.Append(" AND 投票区コード IN (" & cond & ")")
    ElseIf p_Tok2.Trim <> "" Then
      b.AppendFormat("AND (投票区コード >= '{0}' ", EscapeSql(p_Tok.Trim))
      b.AppendFormat("AND 投票区コード <= '{0}' )", EscapeSql(p_Tok2.Trim))
    ElseIf p_Tok.Trim <> "" Then
      b.AppendFormat("AND (投票区コード = '{0}')", EscapeSql(p_Tok.Trim))
    End If

    Return b.ToString
  End Function

  Public Function 異動事由マスタ(ByVal M_KBN As ElectionListKind) As DataTable
    Dim sql As String
    ' Selects the distinct CodeI values of group CHR00 plus the group for the given list kind; an
    ' unlisted kind gets CHR00 only. The table goes to the caller, and GET_MOVEDATA_GLOBAL
    ' disposes it after reading the codes.
    sql = "SELECT DISTINCT CodeI FROM 汎用マスタ WHERE ID ='CHR00'"
    Select Case M_KBN
      Case ElectionListKind.通常 : sql = sql & " OR ID ='CHR01';"
      Case ElectionListKind.農業委員会 : sql = sql & " OR ID ='CHR11';"
      Case ElectionListKind.海区 : sql = sql & " OR ID ='CHR21';"
      Case ElectionListKind.財産区 : sql = sql & " OR ID ='CHR31';"
      Case ElectionListKind.土地改良区 : sql = sql & " OR ID ='CHR41';"
      Case ElectionListKind.国民投票 : sql = sql & " OR ID ='CHR91';"
    End Select
    Return AppGlobal.DB.GetDataTable(sql)
  End Function

  ''' <summary>
  ''' Counts rows of pTable, as produced by GET_MOVEDATA_GLOBAL, that pass a DataTable.Select filter
  ''' built from FL, SEN_KBN, MODE, SEN_NO and TOHYO_KU; the ByRef parameters are only read. Every
  ''' 異動日&lt;code&gt; column named in the chosen branch must exist in pTable, so its code must be in
  ''' 異動事由マスタ, or Select raises an exception. FL "A", and any FL not listed, adds no movement
  ''' condition.
  ''' </summary>
  Public Function K_TOUJITU_YUKEN_GLOBAL(ByRef SEN_KBN As ElectionWorkKind, ByRef TOHYO_KU As String, ByRef MODE As Short, _
                                         ByRef FL As String, ByRef SEN_NO As String, _
                                         ByVal M_KBN As ElectionListKind, ByVal p_sDayVal As Date, _
                                         ByVal pTable As System.Data.DataTable, Optional ByVal pAdd As Boolean = False) As Integer

    Dim strCnd As String = ""
    Dim strAND As String
    Dim intGroup As Integer = 0
    Dim strDay, strPastThan, strFutureThan, strDayFutureThan, strDayPastThan As String

    '対象選挙人のみを抽出
    K_TOUJITU_YUKEN_GLOBAL = 0

    ' strDay is the yyyyMMdd text of the execution day. strPastThan and strFutureThan follow the
    ' YukenInExecutionDay setting. strDayPastThan and strDayFutureThan are fixed at "<" and ">="
    ' and serve only the 11, 12 and 13 clauses.
    strDay = AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd")
    strPastThan = MoveDatePastThan(strDay)
    strFutureThan = MoveDateFutureThan(strDay)

    strDayPastThan = "< " & strDay
    strDayFutureThan = ">= " & strDay

    '---------------------------------------------------
    Select Case FL
        Case "A"

        Case "H"
            ' SQL Server rows carry only movements already cut off at the start date, so a
            ' non-null date alone excludes the voter. The Jet branch also accepts a date on the
            ' future side of the day, since its source may hold movements of any date.
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                strAND = "(異動日34 IS NULL)"
            Else
                strAND = "(異動日34 IS NULL OR 異動日34 " & strFutureThan & ")"
            End If
            strCnd = strCnd & strAND
        ' FL "0" rejects a voter with any of 41, 42, 43, 31 and, except for 国民投票 lists, 33 and 61.
        ' A 41 movement excludes at any date, even in the Jet branch.
        Case "0"
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                strAND = "(異動日41 IS NULL"
                strAND = strAND & " AND 異動日42 IS NULL"
                strAND = strAND & " AND 異動日43 IS NULL"
                strAND = strAND & " AND 異動日31 IS NULL"
                If M_KBN <> ElectionListKind.国民投票 Then
                    strAND = strAND & " AND 異動日33 IS NULL"
                End If
                If M_KBN <> ElectionListKind.国民投票 Then
                    strAND = strAND & " AND 異動日61 IS NULL"
                End If
                strAND = strAND & ")"
            Else
                strAND = "(異動日41 IS NULL"
                strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                If M_KBN <> ElectionListKind.国民投票 Then
                    strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                End If
                If M_KBN <> ElectionListKind.国民投票 Then
                    strAND = strAND & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan & ")"
                End If
                strAND = strAND & ")"
            End If
            strCnd = strCnd & strAND
        ' FL "1" tests the same codes plus 34, but without 61.
        Case "1"
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                strAND = "(異動日34 IS NULL"
                strAND = strAND & " AND 異動日41 IS NULL"
                strAND = strAND & " AND 異動日42 IS NULL"
                strAND = strAND & " AND 異動日43 IS NULL"
                strAND = strAND & " AND 異動日31 IS NULL"
                If M_KBN <> ElectionListKind.国民投票 Then
                    strAND = strAND & " AND 異動日33 IS NULL"
                End If
                strAND = strAND & ")"
            Else
                strAND = "((異動日34 IS NULL OR 異動日34 " & strFutureThan & ")"
                strAND = strAND & " AND 異動日41 IS NULL"
                strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                If M_KBN <> ElectionListKind.国民投票 Then
                    strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                End If
                strAND = strAND & ")"
            End If
            strCnd = strCnd & strAND
        Case "2"
            Select Case SEN_KBN
                Case ElectionWorkKind.国政
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        strAND = "((異動日21 IS NULL"
                        ' With ErasedCanVote 0, a 51 movement excludes the voter unless a 52 dated
                        ' on or after it exists. The Jet form also accepts a 51 on the future side
                        ' of the day.
                        If AppGlobal.System.ErasedCanVote = 0 Then
                            strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
                        End If
                        ' With TransAddVoter 0, a 32 movement also excludes the voter.
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND 異動日32 IS NULL"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND 異動日42 IS NULL"
                        strAND = strAND & " AND 異動日43 IS NULL"
                        strAND = strAND & " AND 異動日31 IS NULL"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND 異動日33 IS NULL"
                        End If
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND 異動日61 IS NULL"
                        End If
                        strAND = strAND & ")"
                    Else
                        strAND = "(((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                        If AppGlobal.System.ErasedCanVote = 0 Then
                            strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                            strAND = strAND & "  OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                        End If
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan & ")"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                        End If
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan & ")"
                        End If
                        strAND = strAND & ")"
                    End If
                    strAND = strAND & ")"
                    strCnd = strCnd & strAND
                    '------------------------
                Case ElectionWorkKind.県政, ElectionWorkKind.市政
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        strAND = "(((異動日21 IS NULL"
                        strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND 異動日32 IS NULL"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND 異動日42 IS NULL"
                        strAND = strAND & " AND 異動日43 IS NULL"
                        strAND = strAND & " AND 異動日31 IS NULL"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND 異動日33 IS NULL"
                        End If
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND 異動日61 IS NULL"
                        End If
                        strAND = strAND & ")"

                        ' The 12 and 11 clauses pass when the movement is absent, dated on or
                        ' after the day, or not later than a 14 movement.
                        strAND = strAND & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日12 <= 異動日14))"
                        strAND = strAND & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日11 <= 異動日14))"
                        ' And binds tighter than Or, so this 13 clause is added for every 市政
                        ' election, and for 県政 only when TransPrefAddVoter is not ALWAYS_ADD.
                        If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                            strAND = strAND & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日13 <= 異動日14))"
                        End If
                        strAND = strAND & ")"
                    Else
                        strAND = "((((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                        strAND = strAND & "  OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan & ")"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                        End If
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan & ")"
                        End If
                        strAND = strAND & ")"

                        strAND = strAND & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日12 <= 異動日14))"
                        strAND = strAND & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日11 <= 異動日14))"
                        If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                            strAND = strAND & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日13 <= 異動日14))"
                        End If
                        strAND = strAND & ")"
                    End If
                    strAND = strAND & ")"

                    strCnd = strCnd & strAND
            End Select
            '------------------------
        Case "3"
            Select Case SEN_KBN
                Case ElectionWorkKind.国政
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        strAND = "((異動日21 IS NULL"
                        If AppGlobal.System.ErasedCanVote = 0 Then
                            strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                            strAND = strAND & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                        End If
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND 異動日32 IS NULL"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND 異動日42 IS NULL"
                        strAND = strAND & " AND 異動日43 IS NULL"
                        strAND = strAND & " AND 異動日31 IS NULL"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND 異動日33 IS NULL"
                        End If
                        strAND = strAND & ")"
                        ' FL "3" also requires a 34 movement dated exactly on the execution day.
                        strAND = strAND & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                    Else
                        strAND = "(((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                        If AppGlobal.System.ErasedCanVote = 0 Then
                            strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                            strAND = strAND & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                        End If
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan & ")"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                        End If
                        strAND = strAND & ")"
                        strAND = strAND & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                    End If
                    ' The OR sits inside the outermost parentheses, so a row passes either by the
                    ' whole movement test or by 投票状態 '6' with no 取消日時.
                    strAND = strAND & " OR (投票状態 = '6' AND 取消日時 IS NULL))"
                    strCnd = strCnd & strAND
                    '------------------------
                Case ElectionWorkKind.県政, ElectionWorkKind.市政
                    '------------------------
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        strAND = "(((異動日21 IS NULL"
                        strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND 異動日32 IS NULL"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND 異動日42 IS NULL"
                        strAND = strAND & " AND 異動日43 IS NULL"
                        strAND = strAND & " AND 異動日31 IS NULL"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND 異動日33 IS NULL"
                        End If
                        strAND = strAND & ")"
                        strAND = strAND & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                        strAND = strAND & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                        If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                            strAND = strAND & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                        End If
                        strAND = strAND & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                        strAND = strAND & ")"
                    Else
                        strAND = "((((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                        strAND = strAND & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                        If AppGlobal.System.TransAddVoter = 0 Then
                            strAND = strAND & " AND (異動日32 IS NULL OR 異動日32 >=" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                        End If
                        strAND = strAND & " AND 異動日41 IS NULL"
                        strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                        strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                        If M_KBN <> ElectionListKind.国民投票 Then
                            strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                        End If
                        strAND = strAND & ")"
                        strAND = strAND & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                        strAND = strAND & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                        If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                            strAND = strAND & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                        End If
                        strAND = strAND & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                        strAND = strAND & ")"
                    End If
                    strAND = strAND & " OR (投票状態 = '6' AND 取消日時 IS NULL))"
                    strCnd = strCnd & strAND
                    '------------------------
            End Select
            '------------------------
        End Select

        '---------------------------------------------------
        'MODE 対応
        If MODE = 1 Or MODE = 2 Then
            '該当のモード選択
            If strCnd <> "" Then
                ' The gender filter is joined with AND only when a movement condition exists, so
                ' FL "A" with MODE 1 gives just "性別 = 1".
                strCnd = strCnd & " AND"
            End If
            '------------------------
            Select Case MODE
                Case 1 : strCnd = strCnd & " 性別 = 1"
                Case 2 : strCnd = strCnd & " 性別 = 2"
            End Select
            '------------------------
        End If
        '---------------------------------------------------
        '選挙ID対応
        If AppGlobal.DB.Kind <> DatabaseKind.SqlServer Then
            ' In the Jet rows the vote columns come from a per-election table carrying 選挙ID, so
            ' rows are kept for this election or for voters with no vote row. SEN_NO goes in
            ' unquoted; the SQL Server query already restricted the election in its join.
            strCnd = strCnd & If(strCnd <> "", " AND ", "") & "(選挙ID = " & SEN_NO & " OR 選挙ID IS NULL)"
        End If

        If pAdd Then
            If Trim(TOHYO_KU) <> "" Then
                ' With pAdd, TOHYO_KU is matched against the first PlaceAddCodeTown characters of
                ' 住所コード, using the DataColumn expression function SUBSTRING, instead of against
                ' 投票区コード.
                strCnd = strCnd & If(strCnd <> "", " AND ", "") & "SUBSTRING(住所コード, 1, " & AppGlobal.System.PlaceAddCodeTown & ") = '" & EscapeSql(TOHYO_KU) & "'"
            End If

        Else
            If Trim(TOHYO_KU) <> "" Then
                strCnd = strCnd & If(strCnd <> "", " AND ", "") & "投票区コード = '" & EscapeSql(TOHYO_KU) & "'"
            End If
        End If

        ' An empty filter selects every row. Select returns an array, so the count is its upper
        ' bound plus one, 0 when nothing matches.
        Dim dr() As DataRow = pTable.Select(strCnd)
        If dr IsNot Nothing Then intGroup = dr.GetUpperBound(0) + 1

        '県外・国外不在者
        If FL = "2" Then
            ' For FL "2" a second pass adds rows with 投票状態 '6' that carry at least one movement
            ' the first pass excludes, each tested on the past side of the day; on SQL Server a
            ' non-null date suffices. The two counts are summed.
            strCnd = "投票状態 = '6'"
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                strCnd = strCnd & " AND (異動日41 IS NOT NULL"
                strCnd = strCnd & " OR 異動日42 IS NOT NULL"
                strCnd = strCnd & " OR 異動日43 IS NOT NULL"
                strCnd = strCnd & " OR 異動日31 IS NOT NULL"
                If M_KBN <> ElectionListKind.国民投票 Then
                    strCnd = strCnd & " OR 異動日33 IS NOT NULL"
                End If
                If M_KBN <> ElectionListKind.国民投票 Then
                    strCnd = strCnd & " OR 異動日61 IS NOT NULL"
                End If
                If AppGlobal.System.ErasedCanVote = 0 Then
                    strCnd = strCnd & " OR (異動日51 IS NOT NULL AND (異動日52 IS NULL OR (異動日52 IS NOT NULL AND 異動日52 < 異動日51)))"
                End If
                strCnd = strCnd & " OR 異動日21 IS NOT NULL"
                If AppGlobal.System.TransAddVoter = 0 Then
                    strCnd = strCnd & " OR 異動日32 IS NOT NULL"
                End If
                If SEN_KBN <> ElectionWorkKind.国政 Then
                    strCnd = strCnd & " OR ((異動日12 IS NOT NULL AND 異動日12 " & strDayPastThan & ") AND (異動日14 IS NULL OR 異動日14 < 異動日12))"
                    strCnd = strCnd & " OR ((異動日11 IS NOT NULL AND 異動日11 " & strDayPastThan & ") AND (異動日14 IS NULL OR 異動日14 < 異動日11))"
                    ' Same precedence as above: every 市政 election gets the 13 clause, and 県政 only
                    ' when TransPrefAddVoter is neither ALWAYS_ADD nor NONE.
                    If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.NONE Then
                        strCnd = strCnd & " OR ((異動日13 IS NOT NULL AND 異動日13 " & strDayPastThan & ") AND (異動日14 IS NULL OR 異動日14 < 異動日13))"
                    End If
                End If
            Else
                strCnd = strCnd & " AND (異動日41 IS NOT NULL"
                strCnd = strCnd & " OR (異動日42 IS NOT NULL AND 異動日42 " & strPastThan & ")"
                strCnd = strCnd & " OR (異動日43 IS NOT NULL AND 異動日43 " & strPastThan & ")"
                strCnd = strCnd & " OR (異動日31 IS NOT NULL AND 異動日31 " & strPastThan & ")"
                If M_KBN <> ElectionListKind.国民投票 Then
                    strCnd = strCnd & " OR (異動日33 IS NOT NULL AND 異動日33 " & strPastThan & ")"
                End If
                If M_KBN <> ElectionListKind.国民投票 Then
                    strCnd = strCnd & " OR (異動日61 IS NOT NULL AND 異動日61 " & strPastThan & ")"
                End If
                If AppGlobal.System.ErasedCanVote = 0 Then
                    strCnd = strCnd & " OR ((異動日52 IS NULL OR (異動日52 IS NOT NULL AND 異動日52 < 異動日51))"
                    strCnd = strCnd & " AND (異動日51 IS NOT NULL AND 異動日51 " & strPastThan & "))"
                End If
                strCnd = strCnd & " OR (異動日21 IS NOT NULL AND 異動日21 " & strPastThan & ")"
                If AppGlobal.System.TransAddVoter = 0 Then
                    strCnd = strCnd & " OR (異動日32 IS NOT NULL AND 異動日32 " & strPastThan & ")"
                End If
                If SEN_KBN <> ElectionWorkKind.国政 Then
                    strCnd = strCnd & " OR ((異動日12 IS NOT NULL AND 異動日12 " & strDayPastThan & ") AND (異動日14 IS NULL OR 異動日14 < 異動日12))"
                    strCnd = strCnd & " OR ((異動日11 IS NOT NULL AND 異動日11 " & strDayPastThan & ") AND (異動日14 IS NULL OR 異動日14 < 異動日11))"
                    If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.NONE Then
                        strCnd = strCnd & " OR ((異動日13 IS NOT NULL AND 異動日13 " & strDayPastThan & ") AND (異動日14 IS NULL OR 異動日14 < 異動日13))"
                    End If
                End If
            End If
            strCnd = strCnd & ")"
            If MODE = 1 Or MODE = 2 Then
                '該当のモード選択
                If strCnd <> "" Then
                    strCnd = strCnd & " AND"
                End If
                '-----------------------
                Select Case MODE
                    Case 1 : strCnd = strCnd & " 性別 = 1"
                    Case 2 : strCnd = strCnd & " 性別 = 2"
                End Select
                '-----------------------
            End If

            '------------------------------------
            '選挙ID対応
            If AppGlobal.DB.Kind <> DatabaseKind.SqlServer Then
                strCnd = strCnd & " AND (選挙ID = " & SEN_NO & " OR 選挙ID IS NULL)"
            End If
            If pAdd Then
                If Trim(TOHYO_KU) <> "" Then
                    strCnd = strCnd & " AND SUBSTRING(住所コード, 1, " & AppGlobal.System.PlaceAddCodeTown & ") = '" & EscapeSql(TOHYO_KU) & "'"
                End If
            Else
                If Trim(TOHYO_KU) <> "" Then
                    strCnd = strCnd & " AND 投票区コード = '" & EscapeSql(TOHYO_KU) & "'"
                End If
            End If

            dr = pTable.Select(strCnd)
            If dr IsNot Nothing Then intGroup = intGroup + dr.GetUpperBound(0) + 1
        End If

        ' The result is the main-pass count plus, for FL "2", the second-pass count.
        K_TOUJITU_YUKEN_GLOBAL = intGroup

    End Function

    ''' <summary>
    ''' Database-side version of K_TOUJITU_YUKEN_GLOBAL. It appends the same kind of movement
    ''' condition to the WHERE of GET_MOVEDATA_GLOBAL_Query and returns one row per area code and 性別
    ''' with TCNT. The area is 投票区コード, or the town prefix of 住所コード when pAdd is set. No gender or
    ''' election filter is added, since the grouping splits by 性別 and the query already joins one
    ''' election.
    ''' </summary>
    Public Function K_TOUJITU_YUKEN_GLOBAL_MULTI(ByVal SEN_ID As String, _
                             ByRef SEN_KBN As ElectionWorkKind, ByRef FL As String, _
                             ByVal M_KBN As ElectionListKind, ByVal p_sDayVal As Date, Optional ByVal pInputDate As Date = Nothing, _
                             Optional ByVal p_Tok As String = "", Optional ByVal p_Tok2 As String = "", Optional ByVal pAdd As Boolean = False) As System.Data.DataTable

        Dim sql As String = GET_MOVEDATA_GLOBAL_Query(SEN_ID, M_KBN, p_sDayVal, p_Tok, p_Tok2, pInputDate)

        Dim sqlFront, sqlBack As String
        ' Column町丁目コード gives the dialect's substring expression over 住所コード, so grouping by it
        ' counts per town prefix.
        Dim ku As String = If(pAdd, Column町丁目コード(), "投票区コード")

        Dim strCnd As String = ""
        Dim strAND As String
        Dim strDay, strPastThan, strFutureThan, strDayFutureThan, strDayPastThan As String

        '対象選挙人のみを抽出
        strDay = AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd")
        strPastThan = MoveDatePastThan(strDay)
        strFutureThan = MoveDateFutureThan(strDay)

        strDayPastThan = "< " & strDay
        strDayFutureThan = ">= " & strDay
        '---------------------------------------------------
        Select Case FL
            ' FL "A" leaves strCnd empty, and wherPhrase then adds nothing, so every voter row is
            ' counted.
            Case "A"

            Case "H"
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    strAND = "(異動日34 IS NULL)"
                Else
                    strAND = "(異動日34 IS NULL OR 異動日34 " & strFutureThan & ")"
                End If
                strCnd = strCnd & strAND
            Case "0"
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    strAND = "(異動日41 IS NULL"
                    strAND = strAND & " AND 異動日42 IS NULL"
                    strAND = strAND & " AND 異動日43 IS NULL"
                    strAND = strAND & " AND 異動日31 IS NULL"
                    If M_KBN <> ElectionListKind.国民投票 Then
                        strAND = strAND & " AND 異動日33 IS NULL"
                    End If
                    If M_KBN <> ElectionListKind.国民投票 Then
                        strAND = strAND & " AND 異動日61 IS NULL"
                    End If
                    strAND = strAND & ")"
                Else
                    strAND = "(異動日41 IS NULL"
                    strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                    strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                    strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                    If M_KBN <> ElectionListKind.国民投票 Then
                        strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                    End If
                    If M_KBN <> ElectionListKind.国民投票 Then
                        strAND = strAND & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan & ")"
                    End If
                    strAND = strAND & ")"
                End If
                strCnd = strCnd & strAND
            Case "1"
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    strAND = "(異動日34 IS NULL"
                    strAND = strAND & " AND 異動日41 IS NULL"
                    strAND = strAND & " AND 異動日42 IS NULL"
                    strAND = strAND & " AND 異動日43 IS NULL"
                    strAND = strAND & " AND 異動日31 IS NULL"
                    If M_KBN <> ElectionListKind.国民投票 Then
                        strAND = strAND & " AND 異動日33 IS NULL"
                    End If
                    strAND = strAND & ")"
                Else
                    strAND = "((異動日34 IS NULL OR 異動日34 " & strFutureThan & ")"
                    strAND = strAND & " AND 異動日41 IS NULL"
                    strAND = strAND & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                    strAND = strAND & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                    strAND = strAND & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                    If M_KBN <> ElectionListKind.国民投票 Then
                        strAND = strAND & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                    End If
                    strAND = strAND & ")"
                End If
                strCnd = strCnd & strAND
            ' For FL "2" a row counts in one query when 投票状態 is '6' or when the movement test
            ' passes, instead of the two passes of K_TOUJITU_YUKEN_GLOBAL.
            Case "2"
                '取消の状態を調べ、取消なら要加算処理を行わない！
                strCnd = "(" '有効投票数のため除外
                strCnd = strCnd & "投票状態 = '6'"
                strCnd = strCnd & ") OR ("
                '引き続き要加算処理を行う
                Select Case SEN_KBN
                    Case ElectionWorkKind.国政
                        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                            strCnd = strCnd & "((異動日21 IS NULL"
                            If AppGlobal.System.ErasedCanVote = 0 Then
                                strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
                            End If
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND 異動日32 IS NULL"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND 異動日42 IS NULL"
                            strCnd = strCnd & " AND 異動日43 IS NULL"
                            strCnd = strCnd & " AND 異動日31 IS NULL"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND 異動日33 IS NULL"
                            End If
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND 異動日61 IS NULL"
                            End If
                            strCnd = strCnd & ")"
                        Else
                            strCnd = strCnd & "(((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                            If AppGlobal.System.ErasedCanVote = 0 Then
                                strCnd = strCnd & " AND (異動日51 IS NULL OR ((異動日51 " & strFutureThan
                                strCnd = strCnd & "  OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                            End If
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                            End If
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & ")"
                        End If
                        strCnd = strCnd & ")"
                    Case ElectionWorkKind.県政, ElectionWorkKind.市政
                        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                            strCnd = strCnd & "(((異動日21 IS NULL"
                            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND 異動日32 IS NULL"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND 異動日42 IS NULL"
                            strCnd = strCnd & " AND 異動日43 IS NULL"
                            strCnd = strCnd & " AND 異動日31 IS NULL"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND 異動日33 IS NULL"
                            End If
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND 異動日61 IS NULL"
                            End If
                            strCnd = strCnd & ")"

                            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日12 <= 異動日14))"
                            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日11 <= 異動日14))"
                            If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                                strCnd = strCnd & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日13 <= 異動日14))"
                            End If
                            strCnd = strCnd & ")"
                        Else
                            strCnd = strCnd & "((((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                            strCnd = strCnd & "  OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                            End If
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & ")"

                            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日12 <= 異動日14))"
                            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日11 <= 異動日14))"
                            If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                                strCnd = strCnd & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL AND 異動日13 <= 異動日14))"
                            End If
                            strCnd = strCnd & ")"
                        End If
                        strCnd = strCnd & ")"
                        '------------------------
                End Select
                strCnd = strCnd & ")"

            ' FL "3" assigns strCnd instead of appending, which leaves the same result because
            ' nothing was added before this case.
            Case "3"

                Select Case SEN_KBN
                    Case ElectionWorkKind.国政

                        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                            strCnd = "((異動日21 IS NULL"
                            If AppGlobal.System.ErasedCanVote = 0 Then
                                strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                                strCnd = strCnd & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                            End If
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND 異動日32 IS NULL"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND 異動日42 IS NULL"
                            strCnd = strCnd & " AND 異動日43 IS NULL"
                            strCnd = strCnd & " AND 異動日31 IS NULL"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND 異動日33 IS NULL"
                            End If
                            strCnd = strCnd & ")"
                            strCnd = strCnd & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                        Else
                            strCnd = "(((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                            If AppGlobal.System.ErasedCanVote = 0 Then
                                strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                                strCnd = strCnd & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                            End If
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & ")"
                            strCnd = strCnd & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                        End If
                        strCnd = strCnd & " OR (投票状態 = '6' AND 取消日時 IS NULL))"

                    Case ElectionWorkKind.県政, ElectionWorkKind.市政
                        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                            strCnd = "(((異動日21 IS NULL"
                            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND 異動日32 IS NULL"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND 異動日42 IS NULL"
                            strCnd = strCnd & " AND 異動日43 IS NULL"
                            strCnd = strCnd & " AND 異動日31 IS NULL"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND 異動日33 IS NULL"
                            End If
                            strCnd = strCnd & ")"
                            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                            If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                                strCnd = strCnd & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                            End If
                            strCnd = strCnd & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                            strCnd = strCnd & ")"
                        Else
                            strCnd = "((((異動日21 IS NULL OR 異動日21 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan
                            strCnd = strCnd & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
                            If AppGlobal.System.TransAddVoter = 0 Then
                                strCnd = strCnd & " AND (異動日32 IS NULL OR 異動日32 >=" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                            End If
                            strCnd = strCnd & " AND 異動日41 IS NULL"
                            strCnd = strCnd & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan & ")"
                            strCnd = strCnd & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan & ")"
                            If M_KBN <> ElectionListKind.国民投票 Then
                                strCnd = strCnd & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan & ")"
                            End If
                            strCnd = strCnd & ")"
                            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                            If SEN_KBN = ElectionWorkKind.市政 Or SEN_KBN = ElectionWorkKind.県政 And AppGlobal.System.TransPrefAddVoter <> TransPrefAddVoterKind.ALWAYS_ADD Then
                                strCnd = strCnd & " AND ((異動日13 IS NULL OR 異動日13 " & strDayFutureThan & ") OR (異動日14 IS NOT NULL))"
                            End If
                            strCnd = strCnd & " AND (異動日34 IS NOT NULL AND 異動日34 =" & AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd") & ")"
                            strCnd = strCnd & ")"
                        End If
                        strCnd = strCnd & " OR (投票状態 = '6' AND 取消日時 IS NULL))"

                End Select

        End Select
        '---------------------------------------------------
        '2014/1/19 CGエラー対策にてグルーピングによる投票管理DB直接参照を行ってCG作成を行う方法を中止・変更する
        Dim wherPhrase As String = If(String.IsNullOrEmpty(strCnd), "", " AND (" & strCnd & ")")
        ' The final text is SELECT area AS TOHYO_KU, 性別, COUNT(*) AS TCNT FROM (query AND
        ' (condition)) As Base GROUP BY area, 性別. The condition lands in the inner WHERE, where
        ' the 異動日<code> and vote columns are visible.
        sqlFront = "SELECT " & ku & " AS TOHYO_KU, 性別, COUNT(*) AS TCNT "
        sqlFront = sqlFront & " FROM ("
        sqlBack = ") As Base "

        Dim sqlEntity As String = sqlFront & sql & wherPhrase & sqlBack
        sqlEntity = sqlEntity & " GROUP BY " & ku & ", 性別"

        Return AppGlobal.DB.GetDataTable(sqlEntity)
    End Function

    ''' <summary>
    ''' Counts rows of pTable whose 投票状態 is '2', or '2' or '7' when pToujitu is True, among voters
    ''' who pass the movement test. MODE "1" or "2" limits the sex and "3" adds nothing. MODE is a
    ''' String compared with numbers, so VB converts it, and a non-numeric MODE such as "" raises an
    ''' exception.
    ''' </summary>
    Public Function K_TOUJITU_TEN_GLOBAL(ByRef SEN_KBN As String, ByRef TOHYO_KU As String, ByRef MODE As String, _
                                        ByVal SEN_NO As String, ByVal M_KBN As ElectionListKind, ByVal p_sDayVal As Date, _
                                        ByVal pTable As System.Data.DataTable, Optional ByVal pAdd As Boolean = False, Optional ByVal pToujitu As Boolean = True) As Integer

        Dim strCnd As String = ""
        Dim intGroup As Integer = 0
        Dim strDay, strFutureThan As String

        strDay = AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd")
        ' This fixed ">=" form serves the 11, 12 and 13 clauses in both branches; the Jet branch
        ' uses MoveDateFutureThan for the other codes.
        strFutureThan = ">= " & strDay

        '---------------------------------------------------
        '対象選挙人のみを抽出
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            strCnd = "((異動日21 IS NULL"
            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
            If AppGlobal.System.TransAddVoter = 0 Then
                strCnd = strCnd & " AND 異動日32 IS NULL"
            End If
            strCnd = strCnd & " AND 異動日41 IS NULL"
            strCnd = strCnd & " AND 異動日42 IS NULL"
            strCnd = strCnd & " AND 異動日43 IS NULL"
            strCnd = strCnd & " AND 異動日31 IS NULL"
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND 異動日33 IS NULL"
            End If
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND 異動日61 IS NULL"
            End If
            strCnd = strCnd & ")"
            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            ' A NULL 異動日13 fails both sides of the OR, so this clause passes only for rows that
            ' have a 異動日13 and no 異動日14.
            strCnd = strCnd & " AND (((異動日13 IS NOT NULL OR 異動日13 " & strFutureThan & ") AND 異動日14 IS NULL))"
            If pToujitu = False Then
                strCnd = strCnd & " AND 投票状態 IN ('2'))"
            Else
                strCnd = strCnd & " AND 投票状態 IN ('2','7'))"
            End If
        Else
            ' MoveDateFutureThan follows YukenInExecutionDay: a movement dated on the day itself
            ' passes only when that setting is off, since the setting turns ">=" into ">".
            Dim strFutureThan2 As String = MoveDateFutureThan(p_sDayVal)
            strCnd = "(((異動日21 IS NULL OR 異動日21 " & strFutureThan2 & ")"
            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan2
            strCnd = strCnd & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
            If AppGlobal.System.TransAddVoter = 0 Then
                strCnd = strCnd & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan2 & ")"
            End If
            strCnd = strCnd & " AND 異動日41 IS NULL"
            strCnd = strCnd & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan2 & ")"
            strCnd = strCnd & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan2 & ")"
            strCnd = strCnd & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan2 & ")"
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan2 & ")"
            End If
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan2 & ")"
            End If
            strCnd = strCnd & ")"
            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND (((異動日13 IS NOT NULL OR 異動日13 " & strFutureThan & ") AND 異動日14 IS NULL))"
            If pToujitu = False Then
                ' The Jet rows still carry cancelled votes, so 取消日時 IS NULL is tested here; the
                ' SQL Server query already dropped them in its join.
                strCnd = strCnd & " AND (投票状態 IN ('2') AND 取消日時 IS NULL))"
            Else
                strCnd = strCnd & " AND (投票状態 IN ('2','7') AND 取消日時 IS NULL))"
            End If

        End If

        '---------------------------------------------------
        'MODE 対応
        '該当のモード選択
        Select Case MODE
            Case 1 : strCnd = strCnd & " AND 性別 = 1"
            Case 2 : strCnd = strCnd & " AND 性別 = 2"
            Case 3  '全区分
        End Select

        If AppGlobal.DB.Kind <> DatabaseKind.SqlServer Then
            strCnd = strCnd & " AND (選挙ID = " & SEN_NO & " OR 選挙ID IS NULL)"
        End If

        If pAdd Then
            If Trim(TOHYO_KU) <> "" Then
                strCnd = strCnd & " AND SUBSTRING(住所コード, 1, " & AppGlobal.System.PlaceAddCodeTown & ") = '" & EscapeSql(TOHYO_KU) & "'"
            End If
        Else
            If Trim(TOHYO_KU) <> "" Then
                ' Unlike the pAdd branch, the poll code is trimmed before it is escaped.
                strCnd = strCnd & " AND 投票区コード = '" & EscapeSql(Trim(TOHYO_KU)) & "'"
            End If
        End If

        Dim dr() As DataRow = pTable.Select(strCnd)
        If dr IsNot Nothing Then intGroup = dr.GetUpperBound(0) + 1

        Return intGroup
    End Function

    ''' <summary>
    ''' Database-side version of K_TOUJITU_TEN_GLOBAL. It returns TOHYO_KU, 性別 and TCNT per area and
    ''' sex from the wrapped GET_MOVEDATA_GLOBAL_Query, using the same movement and vote-state test.
    ''' </summary>
    Public Function K_TOUJITU_TEN_GLOBAL_MULTI(ByVal SEN_NO As String, ByVal M_KBN As ElectionListKind, ByVal p_sDayVal As Date, Optional ByVal pInputDate As Date = Nothing, _
                                     Optional ByVal p_Tok As String = "", Optional ByVal p_Tok2 As String = "", Optional ByVal pAdd As Boolean = False, Optional ByVal pToujitu As Boolean = True) As System.Data.DataTable

        Dim sql As String = GET_MOVEDATA_GLOBAL_Query(SEN_NO, M_KBN, p_sDayVal, p_Tok, p_Tok2, pInputDate)

        Dim sqlFront, sqlBack As String

        Dim strCnd As String = ""
        Dim strFutureThan As String

        Dim strDay As String = AppGlobal.Format.ToGG(p_sDayVal, "yyyyMMdd")
        strFutureThan = ">= " & strDay


        ' Picks the area column the same way as K_TOUJITU_YUKEN_GLOBAL_MULTI.
        Dim ku As String = If(pAdd, Column町丁目コード(), "投票区コード")

        '---------------------------------------------------
        '対象選挙人のみを抽出
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then  '20190524 追加
            strCnd = "((異動日21 IS NULL"
            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND 異動日52 IS NOT NULL AND 異動日52 >= 異動日51)) "
            If AppGlobal.System.TransAddVoter = 0 Then
                strCnd = strCnd & " AND 異動日32 IS NULL"
            End If
            strCnd = strCnd & " AND 異動日41 IS NULL"
            strCnd = strCnd & " AND 異動日42 IS NULL"
            strCnd = strCnd & " AND 異動日43 IS NULL"
            strCnd = strCnd & " AND 異動日31 IS NULL"
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND 異動日33 IS NULL"
            End If
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND 異動日61 IS NULL"
            End If
            strCnd = strCnd & ")"
            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND (((異動日13 IS NOT NULL OR 異動日13 " & strFutureThan & ") AND 異動日14 IS NULL))"
            If pToujitu = False Then
                strCnd = strCnd & " AND 投票状態 IN ('2'))"
            Else
                strCnd = strCnd & " AND 投票状態 IN ('2','7'))"
            End If
        Else
            Dim strFutureThan2 As String = MoveDateFutureThan(p_sDayVal)
            strCnd = "(((異動日21 IS NULL OR 異動日21 " & strFutureThan2 & ")"
            strCnd = strCnd & " AND (異動日51 IS NULL OR (異動日51 IS NOT NULL AND (異動日51 " & strFutureThan2
            strCnd = strCnd & " OR (異動日52 IS NOT NULL AND 異動日52 >= 異動日51))))"
            If AppGlobal.System.TransAddVoter = 0 Then
                strCnd = strCnd & " AND (異動日32 IS NULL OR 異動日32 " & strFutureThan2 & ")"
            End If
            strCnd = strCnd & " AND 異動日41 IS NULL"
            strCnd = strCnd & " AND (異動日42 IS NULL OR 異動日42 " & strFutureThan2 & ")"
            strCnd = strCnd & " AND (異動日43 IS NULL OR 異動日43 " & strFutureThan2 & ")"
            strCnd = strCnd & " AND (異動日31 IS NULL OR 異動日31 " & strFutureThan2 & ")"
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND (異動日33 IS NULL OR 異動日33 " & strFutureThan2 & ")"
            End If
            If M_KBN <> ElectionListKind.国民投票 Then
                strCnd = strCnd & " AND (異動日61 IS NULL OR 異動日61 " & strFutureThan2 & ")"
            End If
            strCnd = strCnd & ")"
            strCnd = strCnd & " AND ((異動日12 IS NULL OR 異動日12 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND ((異動日11 IS NULL OR 異動日11 " & strFutureThan & ") OR (異動日14 IS NOT NULL))"
            strCnd = strCnd & " AND (((異動日13 IS NOT NULL OR 異動日13 " & strFutureThan & ") AND 異動日14 IS NULL))"
            If pToujitu = False Then
                strCnd = strCnd & " AND (投票状態 IN ('2') AND 取消日時 IS NULL))"
            Else
                strCnd = strCnd & " AND (投票状態 IN ('2','7') AND 取消日時 IS NULL))"
            End If
        End If

        '---------------------------------------------------
        Dim wherPhrase As String = " AND (" & strCnd & ")"
        ' Wraps the query as a derived table named Base and groups it by area and sex, as in
        ' K_TOUJITU_YUKEN_GLOBAL_MULTI.
        sqlFront = "SELECT " & ku & " AS TOHYO_KU, 性別, COUNT(*) AS TCNT "
        sqlFront = sqlFront & " FROM ("
        sqlBack = ") As Base "

        Dim sqlEntity As String = sqlFront & sql & wherPhrase & sqlBack
        sqlEntity = sqlEntity & " GROUP BY " & ku & ", 性別"

        Return AppGlobal.DB.GetDataTable(sqlEntity)
    End Function

    Public Function Column町丁目コード(Optional ByVal pTableName As String = "") As String
        ' The table prefix gets a dot only when it lacks one, so "t" and "t." both give t.[住所コード],
        ' and an empty name gives the bare column.
        Dim tableName = If(String.IsNullOrEmpty(pTableName), "", If(pTableName.EndsWith("."), pTableName, pTableName & "."))
        ' SQL Server uses SUBSTRING and Jet uses MID over the first PlaceAddCodeTown characters.
        ' Any other database kind falls off the end and returns Nothing.
        Select Case AppGlobal.DB.Kind
            Case DatabaseKind.SqlServer : Return "SUBSTRING(" & tableName & "[住所コード], 1, " & AppGlobal.System.PlaceAddCodeTown & ")"
            Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble : Return "MID(" & tableName & "[住所コード], 1, " & AppGlobal.System.PlaceAddCodeTown & ")"
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Lists each distinct pair of poll code and town prefix among the voters of one day and list
    ''' kind, with the town name from 町丁目マスタ, ordered by town code. The INNER JOIN drops prefixes
    ''' missing from the master, and p_MKbn is placed inside quotes as given.
    ''' </summary>
    Public Function 投票区_町丁目Table(ByVal pTokList As IEnumerable(Of String), ByVal isSpan As Boolean, ByVal p_sDayVal As Date, ByVal p_MKbn As String) As System.Data.DataTable
        Dim sql As String
        sql = "SELECT [投票区コード], [町丁目マスタ].[c_key] AS [町丁目コード], [町丁目マスタ].[c_data] AS [町丁目名] FROM (SELECT DISTINCT [投票区コード], " & Column町丁目コード() & " AS [町丁目コード]"
        sql = sql & " FROM [選挙人台帳]"
        sql = sql & " WHERE [執行日] =" & AppGlobal.DB.GetSqlDayValue(p_sDayVal)
        sql = sql & " AND [名簿区分] = '" & p_MKbn & "'"
        sql = sql & conditionTok(pTokList, isSpan)
        sql = sql & ") AS [投票区_町丁目]"
        sql = sql & " INNER JOIN [町丁目マスタ] ON [投票区_町丁目].[町丁目コード] = [町丁目マスタ].[c_key] ORDER BY [町丁目マスタ].[c_key]"
        Return AppGlobal.DB.GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Same shape as 投票区_町丁目Table, but with 予備２ as the association code and 自治会マスタ for names.
    ''' </summary>
    Public Function 投票区_自治会Table(ByVal pTokList As IEnumerable(Of String), ByVal isSpan As Boolean, ByVal p_sDayVal As Date, ByVal p_MKbn As String) As System.Data.DataTable
        Dim sql As String
        sql = "SELECT [投票区コード], [自治会マスタ].[c_key] AS [自治会コード], [自治会マスタ].[c_data] AS [自治会名] FROM (SELECT DISTINCT [投票区コード], [予備２] AS [自治会コード]"
        sql = sql & " FROM [選挙人台帳]"
        sql = sql & " WHERE [執行日] =" & AppGlobal.DB.GetSqlDayValue(p_sDayVal)
        sql = sql & " AND [名簿区分] = '" & p_MKbn & "'"
        sql = sql & conditionTok(pTokList, isSpan)
        sql = sql & ") AS [投票区_自治会]"
        sql = sql & " INNER JOIN [自治会マスタ] ON [投票区_自治会].[自治会コード] = [自治会マスタ].[c_key] ORDER BY [自治会マスタ].[c_key]"
        Return AppGlobal.DB.GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Returns "" when the list is Nothing or holds only empty strings, so no filter is added.
    ''' Exactly two non-empty codes with isSpan give an inclusive BETWEEN: "003" and "007" give
    ''' [投票区コード] BETWEEN '003' AND '007'. Any other count, or two codes without isSpan, gives an IN
    ''' list.
    ''' </summary>
    Private Function conditionTok(ByVal pTokList As IEnumerable(Of String), ByVal isSpan As Boolean) As String
        Dim condition As String = ""
        If pTokList IsNot Nothing AndAlso (From s As String In pTokList Where Not String.IsNullOrEmpty(s)).Any Then
            Dim list() As String = (From s As String In pTokList Where Not String.IsNullOrEmpty(s)).ToArray
            condition &= " AND "
            Dim listCount As Integer = list.Count
            If listCount = 2 Then
                If isSpan Then
                    condition &= "[投票区コード] BETWEEN '" & EscapeSql(list(0)) & "' AND '" & EscapeSql(list(1)) & "'"
                Else
                    condition &= "[投票区コード] IN ('" & EscapeSql(list(0)) & "','" & EscapeSql(list(1)) & "')"
                End If
            Else
                condition &= "[投票区コード] IN (" & String.Join(",", (From s As String In list Select "'" & EscapeSql(s) & "'").ToArray) & ")"
            End If
        End If
        Return condition
    End Function

    Public Function 投票区情報TextSource() As System.Data.DataTable
        ' Renames c_swk to 開票区コード so callers can bind by that name.
        Dim sql As String = "SELECT c_key, c_data, c_swk AS [開票区コード] FROM 投票区マスタ ORDER BY c_key;"
        Return AppGlobal.DB.GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Searches linearly and returns c_data of the first row whose c_key equals the code. A missing
    ''' table, empty code or no match returns "". A DBNull c_data returns Nothing, since Field(Of
    ''' String) maps DBNull to Nothing. c_key must be a string column.
    ''' </summary>
    Public Function 投票区マスタ_GetName(ByVal 投票区マスタ As System.Data.DataTable, ByVal 投票区コード As String) As String
        If 投票区マスタ Is Nothing Then Return ""
        If String.IsNullOrEmpty(投票区コード) Then Return ""
        Dim row As System.Data.DataRow = 投票区マスタ.AsEnumerable.FirstOrDefault(Function(r) r.Field(Of String)("c_key") = 投票区コード)
        If row IsNot Nothing Then Return row.Field(Of String)("c_data")
        Return ""
    End Function

  Public Function 投票区情報Text_InitializeSpan() As String()
    ' MIN and MAX without GROUP BY always return one row, so when no key qualifies that row holds
    ' NULLs and the result is two Nothing values rather than {"", ""}. The fallback is reached
    ' only when no table or no row comes back.
    Dim sql As String = "select min(c_key) as T1,max(c_key) as T2 from 投票区マスタ"
    ' With plural wards and terminal restriction, only polls are considered whose c_swk is listed
    ' in 汎用マスタ ID TMK10, CodeI 2, for this terminal's upper-cased SystemName.
    If AppGlobal.System.PluralWard AndAlso AppGlobal.System.UseTerminalRestriction Then
      sql &= " WHERE [c_swk] IN (SELECT [CodeS] FROM [汎用マスタ] WHERE [ID]=" & AppGlobal.DB.GetSqlString("TMK10", True) & " AND [CodeI]=2 AND [設定端末] = " & AppGlobal.DB.GetSqlString(AppGlobal.Terminal.SystemName.ToUpper, True) & ")"
    End If
    Dim table As System.Data.DataTable = AppGlobal.DB.GetDataTable(sql & ";")
    If table IsNot Nothing AndAlso table.AsEnumerable.Any Then
      Dim r As System.Data.DataRow = table.Rows(0)
      Return {r.Field(Of String)("T1"), r.Field(Of String)("T2")}
    End If
    Return {"", ""}
  End Function

    Public Function 受付場所ComboboxSource() As System.Data.DataTable
        Dim sql As String
        Dim センキョ_選挙区_or_行政区開票区情報 As String
        Dim センキョ_選挙区_or_行政区コード名 As String
        Dim センキョ_選挙区_or_行政区開票区情報名 As String
        ' Builds the reception-place list with each place's counting code and its constituency or
        ' ward code as Ku0, one row per place and counting area. Missing counting codes default to
        ' 1 padded to CodeLenCounting, and missing Ku0 to '0'. When 受付場所情報 yields no rows, the
        ' polls in 投票区情報 are listed instead, each as its own place.
        If 選挙区開票区Combobox_Is行政区() Then
            センキョ_選挙区_or_行政区コード名 = "行政区コード"
            センキョ_選挙区_or_行政区開票区情報名 = "行政区内開票区情報"
        Else
            センキョ_選挙区_or_行政区コード名 = "選挙区コード"
            センキョ_選挙区_or_行政区開票区情報名 = "選挙区内開票区情報"
        End If

        センキョ_選挙区_or_行政区開票区情報 = センキョ_選挙区_or_行政区開票区情報名

        ' "1" padded to the counting-code length, e.g. "001" when CodeLenCounting is 3.
        Dim 開票区0 As String = "1".PadLeft(AppGlobal.System.CodeLenCounting, "0"c)
        sql = "SELECT u.[受付場所コード], u.[受付場所名], " & AppGlobal.DB.QueryCoalesce("k.[開票区コード]", "'" & 開票区0 & "'") & " AS [開票区コード], " & AppGlobal.DB.QueryCoalesce("g.[" & センキョ_選挙区_or_行政区コード名 & "]", "'0'") & " AS [Ku0] " & _
              "FROM ([受付場所情報] AS u LEFT JOIN [受付可能開票区情報] AS k ON u.[受付場所コード] = k.[受付場所コード]) LEFT JOIN [" & センキョ_選挙区_or_行政区開票区情報 & "] AS g ON k.[開票区コード] = g.[開票区コード] " & _
              "ORDER BY u.[受付場所コード], k.[開票区コード]"
        受付場所ComboboxSource = AppGlobal.DB.GetDataTable(sql)
        ' The function name serves as the result variable; the fallback query replaces the result
        ' when the first returned nothing.
        If 受付場所ComboboxSource Is Nothing OrElse 受付場所ComboboxSource.Rows.Count <= 0 Then
            sql = "SELECT u.[投票区コード] AS [受付場所コード], u.[投票所名] AS [受付場所名], u.[開票区コード], " & AppGlobal.DB.QueryCoalesce("g.[" & センキョ_選挙区_or_行政区コード名 & "]", "'0'") & " AS [Ku0] " & _
          "FROM [投票区情報] AS u LEFT JOIN [" & センキョ_選挙区_or_行政区開票区情報 & "] AS g ON u.[開票区コード] = g.[開票区コード] " & _
          "ORDER BY [受付場所コード], [開票区コード]"
            受付場所ComboboxSource = AppGlobal.DB.GetDataTable(sql)
        End If
    End Function

    Public Function 受付場所ComboboxSource_NewRow(ByVal bashoTable As System.Data.DataTable, ByVal 受付場所コード As String, ByVal 受付場所名 As String, ByVal 開票区コード As String, ByVal Ku0 As String) As System.Data.DataRow
        ' Creates a detached row with the four columns filled in; it is not added to the table, so
        ' the caller has to add or insert it.
        Dim row0 As DataRow = bashoTable.NewRow
        row0.SetField(Of String)("受付場所コード", 受付場所コード)
        row0.SetField(Of String)("受付場所名", 受付場所名)
        row0.SetField(Of String)("開票区コード", 開票区コード)
        row0.SetField(Of String)("Ku0", Ku0)
        Return row0
    End Function

    Public Function 受付場所ComboboxSource_Filter(ByVal bashoTable As System.Data.DataTable, ByVal ku0 As String, ByVal ku1 As String, Optional ByVal AsTormedexLike As Boolean = False) As System.Data.DataTable
        ' Filters through bashoTable.DefaultView and resets its RowFilter, so every control bound
        ' to that default view sees the new filter. If ku0 and ku1 are both ALL or empty, a
        ' terminal-restricted setup keeps only rows whose Ku0 and counting codes are '0' or the
        ' terminal's own; otherwise nothing is filtered. A given ku0 or ku1 keeps rows matching it
        ' or '0', so places without a mapping stay visible.
        Dim dv As DataView = bashoTable.DefaultView
        dv.RowFilter = ""
        Dim NoFilterByKu0 As Boolean = String.IsNullOrEmpty(ku0) OrElse ku0.StartsWith("ALL")
        Dim NoFilterByKu1 As Boolean = String.IsNullOrEmpty(ku1) OrElse ku1.StartsWith("ALL")
        If NoFilterByKu0 And NoFilterByKu1 Then
            If AppGlobal.System.UseTerminalRestriction AndAlso (Not AppGlobal.Terminal.UseTerminalPluralWard Or AppGlobal.System.SearchForOnlyWard) Then
                Dim 開票区全部 As String
                Dim 集計区全部 As String
                開票区全部 = "0"
                集計区全部 = "0"
                Dim tables() As String = MstConstituency.GetTerminalWardCodes(AppGlobal.Terminal.SystemName)
                Dim countings() As String = MstConstituency.GetTerminalCountingCodes(AppGlobal.Terminal.SystemName)
                dv.RowFilter = "[Ku0] IN ('" & 集計区全部 & "', " & String.Join(",", (From s As String In tables Select "'" & s & "'").ToArray) & ")" & _
                               "AND [開票区コード] IN ('" & 開票区全部 & "', " & String.Join(",", (From s As String In countings Select "'" & s & "'").ToArray) & ")"
            Else
                dv.RowFilter = ""
            End If
        End If

        If Not NoFilterByKu0 Then
            dv.RowFilter = "[Ku0] IN ('0', '" & ku0 & "')"
        End If
        If Not NoFilterByKu1 Then
            dv.RowFilter = dv.RowFilter & If(String.IsNullOrEmpty(dv.RowFilter), "", " AND ") & "[開票区コード] IN ('0', '" & ku1 & "')"
        End If

        ' ToTable with distinct True keeps one row per code and name pair, so a place linked to
        ' three counting areas appears once.
        Dim filtered As System.Data.DataTable = dv.ToTable(True, "受付場所コード", "受付場所名")
        ' The column rename is applied to the new table and leaves bashoTable untouched.
        If AsTormedexLike Then
            受付場所ComboboxSource_Filtered_AsTormedexLike(filtered)
        End If
        Return filtered
    End Function

    ''' <summary>
    ''' Array form: an empty or Nothing array means ALL, a single element is passed as is, and
    ''' several elements are joined with ',' so they expand inside the quoted IN list. A ku0 of
    ''' {"1","2"} becomes [Ku0] IN ('0', '1','2').
    ''' </summary>
    Public Function 受付場所ComboboxSource_Filter(ByVal bashoTable As System.Data.DataTable, ByVal ku0 As String(), ByVal ku1 As String(), Optional ByVal AsTormedexLike As Boolean = False) As System.Data.DataTable
        Dim ku0_1 As String = ""
        If ku0 Is Nothing OrElse ku0.Length = 0 Then
            ku0_1 = "ALL"
        ElseIf ku0.Length = 1 Then
            ku0_1 = ku0(0)
        End If
        Dim ku1_1 As String = ""
        If ku1 Is Nothing OrElse ku1.Length = 0 Then
            ku1_1 = "ALL"
        ElseIf ku1.Length = 1 Then
            ku1_1 = ku1(0)
        End If
        Return If(Not String.IsNullOrEmpty(ku0_1) And Not String.IsNullOrEmpty(ku1_1), 受付場所ComboboxSource_Filter(bashoTable, ku0_1, ku1_1, AsTormedexLike), _
                  受付場所ComboboxSource_Filter(bashoTable, If(String.IsNullOrEmpty(ku0_1), String.Join("','", ku0), ku0_1), If(String.IsNullOrEmpty(ku1_1), String.Join("','", ku1), ku1_1), AsTormedexLike))
    End Function

    Public Function 受付場所ComboboxSource_NewFilteredRow(ByVal bashoSource As System.Data.DataTable, ByVal 受付場所コード As String, ByVal 受付場所名 As String) As System.Data.DataRow
        Dim row As DataRow = bashoSource.NewRow
        row.SetField(Of String)("受付場所コード", 受付場所コード)
        row.SetField(Of String)("受付場所名", 受付場所名)
        Return row
    End Function

    Public Sub 受付場所ComboboxSource_Filtered_AsTormedexLike(ByVal filterdSource As System.Data.DataTable)
        ' Renames the columns in place to c_key and c_data. Calling it again on the same table
        ' raises an exception, since the old names are gone.
        filterdSource.Columns("受付場所コード").ColumnName = "c_key"
        filterdSource.Columns("受付場所名").ColumnName = "c_data"
    End Sub

    Public Function K_CHANGE_NOT_EXISTS_GLOBAL(ByVal pChange As String, ByVal pCancel As String, Optional ByVal pFutureThan As String = "") As String
        ' Builds an SQL condition by text substitution. It holds when pChange is NULL, when
        ' pCancel is on or after it, or, if pFutureThan is given, when pChange lies on that side.
        ' For "異動日51", "異動日52" and ">= d" it reads 異動日51 IS NULL OR (異動日51 IS NOT NULL AND ((異動日52
        ' IS NOT NULL AND 異動日52 >= 異動日51) OR (異動日51 >= d))).
        Dim sql As String = ""
        sql = " ("
        sql &= " @Change IS NULL"
        sql &= " OR "
        sql &= "("
        sql &= " @Change IS NOT NULL"
        sql &= " AND"
        sql &= "("
        sql &= "    (@Cancel IS NOT NULL AND @Cancel >= @Change)"
        If pFutureThan <> "" Then
            sql &= " OR (@Change @FutureThan)"
        End If
        sql &= ") "
        sql &= ") "
        sql &= ") "
        ' Placeholders are replaced in the order @Change, @Cancel, @FutureThan. An empty
        ' pFutureThan leaves the clause out of the template, so the last Replace has nothing to
        ' change.
        sql = sql.Replace("@Change", pChange)
        sql = sql.Replace("@Cancel", pCancel)
        sql = sql.Replace("@FutureThan", pFutureThan)
        Return sql
    End Function

    '投票未結果SQL文作成 結果ありＳＱＬを作成
    Public Function K_CHANGE_EXISTS_GLOBAL(ByVal pChange As String, ByVal pCancel As String, Optional ByVal pPastThan As String = "") As String
        ' Complement of K_CHANGE_NOT_EXISTS_GLOBAL: holds when pChange is set, optionally on the
        ' pPastThan side, and pCancel is NULL or earlier than pChange. Passing MoveDatePastThan
        ' and MoveDateFutureThan of the same day to the two functions makes exactly one of them
        ' true for any row.
        Dim sql As String = ""

        sql = " ("
        sql &= " @Change IS NOT NULL"
        If pPastThan <> "" Then
            sql &= " AND (@Change @PastThan)"
        End If
        sql &= " AND ("
        sql &= " @Cancel IS NULL"
        sql &= " OR"
        sql &= " (@Cancel IS NOT NULL AND @Cancel < @Change)"
        sql &= ") "
        sql &= ") "
        sql = sql.Replace("@Change", pChange)
        sql = sql.Replace("@Cancel", pCancel)
        sql = sql.Replace("@PastThan", pPastThan)
        Return sql
    End Function
#End Region

  ''' <summary>
  ''' Reads the kana and kanji names of one bank branch. 銀行コード is compared unquoted, so pBankCD must
  ''' be numeric text, while the branch code is quoted. When no row matches, the four ByRef outputs
  ''' keep the caller's values; DBNull columns become "" through ToString.
  ''' </summary>
  Public Sub GetBankName(ByVal pBankCD As String, ByVal pSubCD As String, ByRef BNameKana As String, ByRef SubNameKana As String, ByRef BName As String, ByRef SubName As String)
    Dim DB_RS As System.Data.DataTable = Nothing
    Dim SQL As String

    'SELECT
    SQL = "SELECT 銀行名カナ, 支店名カナ, 銀行名, 支店名"
    SQL = SQL & " FROM 銀行マスタ "

    '条件
    SQL = SQL & " WHERE 銀行コード =" & pBankCD & ""
    SQL = SQL & " AND 支店コード = '" & EscapeSql(pSubCD) & "'"
    '順序
    SQL = SQL & ";"

    DB_RS = AppGlobal.DB.GetDataTable(SQL)

    '対象レコードがある場合
    If DB_RS.Rows.Count > 0 Then
      BNameKana = DB_RS.Rows(0).Item("銀行名カナ").ToString
      SubNameKana = DB_RS.Rows(0).Item("支店名カナ").ToString
      BName = DB_RS.Rows(0).Item("銀行名").ToString
      SubName = DB_RS.Rows(0).Item("支店名").ToString
    End If

    DB_RS.Dispose()

  End Sub

  ''' <summary>
  ''' Maps a month number 1 to 12 to a seasonal word and appends "の候、", so 4 gives "春暖の候、". Any
  ''' other number returns just "の候、".
  ''' </summary>
  Public Function GetSeasonWord(ByVal pSNo As Integer) As String
    Dim ret As String = ""

    Select Case pSNo
      Case 1 : ret = "酷寒"
      Case 2 : ret = "余寒"
      Case 3 : ret = "早春"
      Case 4 : ret = "春暖"
      Case 5 : ret = "新緑"
      Case 6 : ret = "梅雨"
      Case 7 : ret = "盛夏"
      Case 8 : ret = "残暑"
      Case 9 : ret = "初秋"
      Case 10 : ret = "秋涼"
      Case 11 : ret = "晩秋"
      Case 12 : ret = "初冬"
    End Select

    ret = ret & "の候、"
    Return ret
  End Function

#Region "帳票テンポラリーファイル（2015/12/11）"
    ''' <summary>
    ''' アプリケーション実行ファイルと同階層に新しいテンポラリファイルを作成し、
    ''' その作成規格を示す「<see cref="String"/>」型オブジェクトを返します.
    ''' </summary>
    Public Function CreateReportFile(templateName As String) As String
        ' Returns "" for an empty name. Otherwise deletes any file at the per-user temp path,
        ' copies the chosen template over it and returns that path. IO errors, such as the file
        ' being open elsewhere, reach the caller as exceptions.
        If String.IsNullOrEmpty(templateName) Then Return String.Empty
        Dim newpath As String = GetTempName()
        If IO.File.Exists(newpath) Then IO.File.Delete(newpath)
        IO.File.Copy(GetTemplateRpt(templateName), newpath, overwrite:=True)
        Return newpath
    End Function

    ''' <summary>
    ''' アプリケーション実行ファイルと同階層「RPT」フォルダが存在していて、
    ''' かつテンプレートファイル名が指定されていた場合、
    ''' そのファイルパスを「<see cref="String"/>」型で返します.
    ''' </summary>
    Public Function GetTemplateRpt(templateName As String) As String
        ' Templates live in the RPT folder beside the executable; the extension defaults to
        ' ".mdb", and a file of the same name in RPT\custom takes precedence. For "list" the
        ' result is RPT\custom\list.mdb when that exists, else RPT\list.mdb, returned even if that
        ' file is absent. Any folder part of templateName is dropped.
        If String.IsNullOrEmpty(templateName) Then Return String.Empty

        ' 既定のテンプレートフォルダのパス
        Dim dir As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "RPT")

        ' 既定のテンプレートのファイル名
        Dim Basename As String = IO.Path.GetFileNameWithoutExtension(templateName)
        Dim ext As String = IO.Path.GetExtension(templateName)
        If String.IsNullOrEmpty(ext) Then ext = ".mdb"

        Dim defaultTempPath As String = IO.Path.Combine(dir, Basename & ext)

        ' カスタムテンプレートのパス
        Dim customTempPath As String = IO.Path.Combine(IO.Path.Combine(dir, "custom"), Basename & ext)

        ' カスタムテンプレートがある場合はそれを返し、
        ' カスタムテンプレートが存在しない場合は既定のテンプレートファイルのパスを返す
        If IO.File.Exists(customTempPath) Then Return customTempPath
        Return defaultTempPath
    End Function

    ''' <summary>
    ''' テンポラリファイル名として使用する
    ''' 集計所向けファイル名に一意性を与えるため、接尾文字列を付与する
    ''' </summary>
    ''' <returns>ファイル名となる文字列.</returns>
    ''' <remarks></remarks>
    Public Function GetTempName() As String
        '出力ファイルへ接尾名を追記
        Dim Ret As String = String.Empty
        ' Names one file per user ID in the application folder, so two reports prepared at once by
        ' the same user share a path, and the later CreateReportFile deletes the earlier file.
        Ret = My.Application.Info.DirectoryPath & "\tellaclp_" & AppGlobal.User.UserID & ".mdb"
        Return Ret
    End Function
#End Region

#Region "電話番号取得（2016/01/26）"
    ''' <summary>
    ''' 全角スペースと半角スペースを含む文字列を解析し, 
    ''' その文字列の一部でも先頭に知見を含んでいる場合, その文字列を返します.
    ''' 該当する文字がない場合は「<see cref="String.Empty"/>(vbNullString)」を返します.
    ''' </summary>
    ''' <param name="wText">解析される文字列</param>
    ''' <returns>文字列</returns>
    Public Function GetTelNo(ByVal wText As String) As String
        Dim no As String

        Dim huteispc As String = "　"
        Dim hanspc As String = " "
        Dim wHuteispc() As String
        Dim wHanspc() As String

        '先頭でマッチする文字列を返す
        wHuteispc = Split(wText, huteispc, 2)
        ' ReDim Preserve guarantees two elements even when no separator was found; the second is
        ' then Nothing, which the following checks turn into "".
        ReDim Preserve wHuteispc(1)
        If wHuteispc(0) Is Nothing Then
            wHuteispc(0) = String.Empty
        Else
            wHuteispc(0) = Trim(wHuteispc(0))
        End If
        If wHuteispc(1) Is Nothing Then
            wHuteispc(1) = String.Empty
        Else
            wHuteispc(1) = Trim(wHuteispc(1))
        End If
        wHanspc = Split(wText, hanspc, 2)
        ReDim Preserve wHanspc(1)
        If wHanspc(0) Is Nothing Then
            wHanspc(0) = String.Empty
        Else
            wHanspc(0) = Trim(wHanspc(0))
        End If
        If wHanspc(1) Is Nothing Then
            wHanspc(1) = String.Empty
        Else
            wHanspc(1) = Trim(wHanspc(1))
        End If

        ' 先頭が電話番号であるものを抽出する
        Select Case True
            Case wHuteispc(0).Length > 0 And System.Text.RegularExpressions.Regex.IsMatch(wHuteispc(0), "^[0-9-]+")
                ' wHuteispc(0) を 電話番号とする
                no = wHuteispc(0)
            Case wHanspc(0).Length > 0 And System.Text.RegularExpressions.Regex.IsMatch(wHanspc(0), "^[0-9-]+")
                ' wHanspc(0) を 電話番号とする
                no = wHanspc(0)
            Case Else
                no = String.Empty
        End Select

        Return no
    End Function
#End Region

#Region "選挙事由簿作成機能で抽出したリストをCSV出力する"
    ''' <summary>
    ''' 選挙事由簿作成機能で抽出したリストをCSV出力する.
    ''' </summary>
    ''' <param name="filepath">出力ファイルパス.</param>
    ''' <param name="data">出力する抽出リスト.</param>
    ''' <returns>成否.</returns>
    ''' <remarks></remarks>
    Public Function CreateCsv(filepath As String, data As DataTable, Optional header As DataTable = Nothing) As Boolean
        'Encoding.GetEncoding(932)は, 日本人が最も聞きなじんでいるシフトJIS, CP932モードを使う.
        'CP932を指定する場合Encoding.Defaultは機種依存文字などを含めたシフトJISを扱う
        'Encoding.UTF8はマルチバイト, 国際慣用的コード, UTF8モードを使う.
        'Encoding.Unicodeは世界中で使われている文字を対象にしたUTF-16LE の符号化方式

        Dim sjiscode As System.Text.Encoding = System.Text.Encoding.Unicode
        ' Writes each row as quoted fields separated by commas, with embedded quotes doubled and
        ' commas removed, so x,"y" becomes "x""y""". The encoding is UTF-16 little-endian
        ' (Encoding.Unicode). When a header table has rows, its first row's values are written at
        ' the start of every data row, not as a separate line.
        Dim dcnt As Integer
        Try
            Using sw As New IO.StreamWriter(filepath, False, sjiscode)
                sw.AutoFlush = False
                dcnt = data.Columns.Count

                For Each row As DataRow In data.Rows
                    If header IsNot Nothing AndAlso header.Rows.Count > 0 Then
                        For Each col As DataColumn In header.Columns
                            sw.Write("""{0}"",", header.Rows(0)(col).ToString.Replace("""", """""").Replace(",", ""))
                        Next
                    End If
                    ' Writes every column but the last with a trailing comma and the last with a
                    ' line end. A table with no columns fails on row(-1), and the Catch then
                    ' deletes the file and returns False.
                    For i As Integer = 0 To dcnt - 2
                        sw.Write("""{0}"",", row(i).ToString.Replace("""", """""").Replace(",", ""))
                    Next
                    sw.WriteLine("""{0}""", row(dcnt - 1).ToString.Replace("""", """""").Replace(",", ""))
                    sw.Flush()
                Next
                sw.Close()
            End Using
            Return True
        Catch
            ' Any failure deletes the partial file and returns False; the exception is not passed
            ' on.
            If IO.File.Exists(filepath) Then IO.File.Delete(filepath)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' CSV保存ダイアログを開き, CSV出力した結果に応じて成否を返す.
    ''' </summary>
    ''' <param name="dialog">ダイアログ.</param>
    ''' <param name="title">ダイアログのタイトル.</param>
    ''' <param name="fileName">規定のファイル名.('.txt'を自動で加える)</param>
    ''' <param name="data">出力する抽出リスト.</param>
    ''' <returns>成否.</returns>
    ''' <remarks></remarks>
    Public Function ShowSaveToCsv(dialog As SaveFileDialog, title As String, fileName As String, data As DataTable, Optional header As DataTable = Nothing) As Boolean
        ' Sets the title and a default name with ".txt" appended. AndAlso runs CreateCsv only when
        ' the user confirms, so Cancel returns False without writing.
        dialog.Title = title
        dialog.FileName = fileName & ".txt"
        'ダイアログを表示する
        Return dialog.ShowDialog() = DialogResult.OK AndAlso CreateCsv(dialog.FileName, data, header)
    End Function
#End Region

    ''' <summary>
    ''' Builds a code from Uban and the address parts: Uban without hyphens, if it is 7 characters,
    ''' followed by a normalised Gad1 + Gad2 of at most 13 characters, optionally prefixed by kcd
    ''' and "-". A blank Uban or Gad1, a 3-character Uban, or another length after removing hyphens
    ''' gives "". For "123-4567", kcd "" and Gad1 "三丁目５番", the characters map to 3 - - 5 -, the
    ''' repeated hyphens collapse to "3-5-", and the trailing hyphen is dropped, giving
    ''' "12345673-5".
    ''' </summary>
    Public Function Make_CC2(ByVal Uban As String, ByVal kcd As String, ByVal Gad1 _
                                        As String, ByVal Gad2 As String) As String
        Const i_Uban As Integer = 1
        Const i_Kcd As Integer = 2
        Const i_Gada As Integer = 3
        Dim WA(3) As String
        Dim SZSU2(), SZSU() As String
        Dim CM_K As String
        Dim ZZ, WY As Integer
        Dim KN() As String
        Dim WC As Byte
        Make_CC2 = ""

        SZSU = {"Ⅰ", "Ⅱ", "Ⅲ", "Ⅳ", "Ⅴ", "Ⅵ", "Ⅶ", "Ⅷ", "Ⅸ", "Ⅹ"}
        SZSU2 = {"〇", "一", "二", "三", "四", "五", "六", "七", "八", "九", "十"}
        '外は有効番号あり
        If Uban.Trim = "" Or Uban.Length = 3 Or Gad1.Trim() = "" Then
        Else
            WA(i_Uban) = Uban.Replace("-", "")
            WA(i_Kcd) = kcd
            WA(i_Gada) = (Gad1.Trim + ("" & Gad2).Trim)
            If WA(i_Uban).Length = 7 Then
                Make_CC2 = WA(i_Uban)
                If WA(i_Gada) <> "" Then
                    ' The listed punctuation is removed outright rather than turned into hyphens.
                    WA(i_Gada) = WA(i_Gada).Replace("・", "")
                    WA(i_Gada) = WA(i_Gada).Replace("＆", "")
                    WA(i_Gada) = WA(i_Gada).Replace("／", "")
                    WA(i_Gada) = WA(i_Gada).Replace("．", "")
                    WA(i_Gada) = WA(i_Gada).Replace("，", "")
                    WA(i_Gada) = WA(i_Gada).Replace("’", "")
                    WA(i_Gada) = WA(i_Gada).Replace(Chr(&H8167), "")
                    WA(i_Gada) = WA(i_Gada).Replace(Chr(&H8168), "")
                    ' KN has one element more than the text, so KN(ZZ + 1) at the last character
                    ' reads Nothing, which compares as an empty string, instead of raising an
                    ' index error.
                    ReDim KN(WA(i_Gada).Length)
                    WC = 0
                    '各文字を解析しKN()へ
                    For ZZ = 0 To WA(i_Gada).Length - 1
                        KN(ZZ) = WA(i_Gada).Substring(ZZ, 1)
                        ' Digits in either width become half-width. WC remembers the previous
                        ' character's class (2 digit, 1 letter, 0 other) for the rules below.
                        If IsNumeric(StrConv(KN(ZZ), VbStrConv.Narrow)) Then
                            '数値半角(len=1)
                            KN(ZZ) = StrConv(KN(ZZ), VbStrConv.Narrow)
                            WC = 2
                        ElseIf _
                            StrConv(StrConv(KN(ZZ), VbStrConv.Narrow), vbUpperCase) >= "A" And _
                            StrConv(StrConv(KN(ZZ), VbStrConv.Narrow), vbUpperCase) <= "Z" Then
                            '英字半角または全角
                            KN(ZZ) = StrConv(StrConv(KN(ZZ), VbStrConv.Narrow), vbUpperCase)
                            ' Two letters in a row both turn into "-", and an F right after a
                            ' digit turns into "-". A lone letter is kept in upper-case half-width
                            ' form.
                            If WC = 1 Then
                                KN(ZZ - 1) = "-"
                                KN(ZZ) = "-"
                            ElseIf StrConv(StrConv(KN(ZZ), VbStrConv.Narrow), vbUpperCase) = "F" And WC = 2 Then
                                KN(ZZ) = "-"
                            End If
                            WC = 1
                            '漢数字　Ⅰ-Ⅹ　半角大文字
                        ElseIf StrConv(KN(ZZ), vbUpperCase) >= "Ⅰ" And StrConv(KN(ZZ), vbUpperCase) <= "Ⅹ" Then
                            ' Roman numerals Ⅰ to Ⅹ are replaced by their position in SZSU plus
                            ' one, so Ⅲ becomes 3 and Ⅹ becomes 10.
                            For WY = 0 To SZSU.Length - 1
                                If StrConv(KN(ZZ), vbUpperCase) = SZSU(WY) Then
                                    KN(ZZ) = WY + 1
                                    Exit For
                                End If
                            Next WY
                            WC = 2
                        Else
                            Select Case KN(ZZ)
                                Case "〇"
                                    KN(ZZ) = "0"
                                    WC = 2
                                Case "一"
                                    KN(ZZ) = "1"
                                    WC = 2
                                Case "二"
                                    KN(ZZ) = "2"
                                    WC = 2
                                Case "三"
                                    KN(ZZ) = "3"
                                    WC = 2
                                Case "四"
                                    KN(ZZ) = "4"
                                    WC = 2
                                Case "五"
                                    KN(ZZ) = "5"
                                    WC = 2
                                Case "六"
                                    KN(ZZ) = "6"
                                    WC = 2
                                Case "七"
                                    KN(ZZ) = "7"
                                    WC = 2
                                Case "八"
                                    KN(ZZ) = "8"
                                    WC = 2
                                Case "九"
                                    KN(ZZ) = "9"
                                    WC = 2
                                Case "十"
                                    ' 十 is read from context. At the start, before a kanji digit,
                                    ' it gives "1" (十三 → 13). Between a converted digit and a
                                    ' kanji digit it vanishes (二十三 → 23). After a digit at the end
                                    ' it gives "0" (二十 → 20).
                                    If (ZZ = 0 OrElse KN(ZZ - 1) = "-" OrElse KN(ZZ - 1) = "") AndAlso _
                                        (KN(ZZ + 1) = "一" Or KN(ZZ + 1) = "二" Or KN(ZZ + 1) = "三" Or KN(ZZ + 1) = "四" Or KN(ZZ + 1) = "五" Or KN(ZZ + 1) = "六" Or KN(ZZ + 1) = "七" Or KN(ZZ + 1) = "八" Or KN(ZZ + 1) = "九" Or KN(ZZ + 1) = "〇") Then
                                        '先頭
                                        KN(ZZ) = "1"
                                        WC = 2
                                    ElseIf ZZ > 0 AndAlso (KN(ZZ - 1) >= "0" And KN(ZZ - 1) <= "9") AndAlso _
                                        (KN(ZZ + 1) = "一" Or KN(ZZ + 1) = "二" Or KN(ZZ + 1) = "三" Or KN(ZZ + 1) = "四" Or KN(ZZ + 1) = "五" Or KN(ZZ + 1) = "六" Or KN(ZZ + 1) = "七" Or KN(ZZ + 1) = "八" Or KN(ZZ + 1) = "九" Or KN(ZZ + 1) = "〇") Then
                                        KN(ZZ) = ""
                                        WC = 0
                                    ElseIf (ZZ = 0 OrElse KN(ZZ - 1) = "-" OrElse KN(ZZ - 1) = "") AndAlso _
                                        (KN(ZZ + 1) <> "一" _
                                        And KN(ZZ + 1) <> "二" _
                                        And KN(ZZ + 1) <> "三" _
                                        And KN(ZZ + 1) <> "四" _
                                        And KN(ZZ + 1) <> "五" _
                                        Or KN(ZZ + 1) <> "六" _
                                        And KN(ZZ + 1) <> "七" _
                                        And KN(ZZ + 1) <> "八" _
                                        And KN(ZZ + 1) <> "九" _
                                        And KN(ZZ + 1) <> "〇") Then
                                        KN(ZZ) = "10"
                                        WC = 2
                                    Else
                                        KN(ZZ) = "0"
                                        WC = 2
                                    End If
                                Case Else
                                    ' Any other character, including kana and non-numeral kanji,
                                    ' becomes "-" and resets WC.
                                    KN(ZZ) = "-"
                                    WC = 0
                            End Select
                        End If
                    Next
                    ' A kcd of "" or "0" adds no prefix.
                    If WA(i_Kcd) <> "" And WA(i_Kcd) <> "0" Then
                        CM_K = WA(i_Kcd) & "-"
                    Else
                        CM_K = ""
                    End If
                    'ｺｰﾄﾞ変換&'-'挿入
                    For ZZ = 0 To WA(i_Gada).Length - 1
                        ' A hyphen is dropped when nothing has been written yet or the text
                        ' already ends in one, so runs of separators collapse to a single hyphen.
                        If (CM_K = "" And KN(ZZ) = "-") OrElse (Right$(CM_K, 1) = "-" And KN(ZZ) = "-") Then
                            KN(ZZ) = ""
                        End If
                        CM_K = CM_K & KN(ZZ)
                    Next

                    ' Hyphens next to any letter A to Z are removed, so "3-A-5" becomes "3A5".
                    For ZZ = 0 To 25
                        If CM_K.IndexOf("-" & Chr(65 + ZZ)) > -1 Then
                            CM_K = CM_K.Replace("-" & Chr(65 + ZZ), Chr(65 + ZZ))
                        End If
                        If CM_K.IndexOf(Chr(65 + ZZ) & "-") > -1 Then
                            CM_K = CM_K.Replace(Chr(65 + ZZ) & "-", Chr(65 + ZZ))
                        End If
                    Next

                    If CM_K <> "" Then
                        ' Only the part after the 7 digits is limited to 13 characters, so the
                        ' whole result is at most 20 characters.
                        If CM_K.Length > 13 Then
                            CM_K = Left(CM_K, 13)
                        End If
                        Make_CC2 = Make_CC2 & CM_K
                        If Right$(Make_CC2, 1) = "-" Then
                            Make_CC2 = Left(Make_CC2, Make_CC2.Length - 1)
                        End If
                    End If
                End If
            End If
        End If
    End Function

    '-------------------------------------------------------------------------------
    '機能    住所文字列から丁目番号と以降の番地部分を分割
    '　　    戻り値（0:丁目番号、1:番地以降）
    '　　　　address:住所文字列
    '-------------------------------------------------------------------------------
    Public Function ParseAddressNumber(ByVal address As String) As String()
        ' Splits an address into a chome number and the rest. ret(0) holds the chome as half-width
        ' digits, or "", and ret(1) the part after it. Three patterns are tried in turn: Arabic
        ' digits, kanji numerals, then a 番 number. When none matches, ret(1) is the whole address.
        Dim reChome As Regex
        Dim reBanchi As Regex
        Dim m As Match
        Dim ret(1) As String
        Dim numChars As String = "0-9０-９"
        Dim zenNum As String = "０１２３４５６７８９"
        Dim hyphens As String = "-‐－―"
        Dim kanNum As String

        '算用数字の丁目
        reChome = New Regex("[^" & numChars & "]*([" & numChars & "]+)(丁目|[" & hyphens & "])(.*)$")
        ' The pattern finds the first digit run followed by 丁目 or a hyphen. "本町３丁目５番地" gives {"3",
        ' "５番地"}, with the rest left as written.
        m = reChome.Match(address)
        If m.Success Then
            Dim chome As String = m.Groups(1).Captures(0).Value
            Dim sep As Capture = m.Groups(2).Captures(0)
            Dim rest As String = m.Groups(3).Captures(0).Value
            ' A hyphen separator that is the last occurrence of that character is taken as part of
            ' the lot number, not as a chome: "本町2-3" gives {"", "2-3"}, while "本町1-2-3" gives
            ' {"1", "2-3"}.
            If hyphens.Contains(sep.Value) And sep.Index = address.LastIndexOf(sep.Value) Then
                ret(0) = ""
                ret(1) = chome & sep.Value & rest
                Return ret
            End If
            ret(0) = ""
            For Each ch As Char In chome
                Dim idx As Integer = zenNum.IndexOf(ch)
                ' Full-width digits are mapped through their index in zenNum, so "１２" becomes
                ' "12"; half-width digits pass through.
                ret(0) = ret(0) & IIf(idx >= 0, idx.ToString, ch)
            Next
            ret(1) = rest
            Return ret
        End If

        '漢数字の丁目
        kanNum = "〇一二三四五六七八九十"
        ' The greedy .* makes this match the last kanji-numeral run that has at least one other
        ' character before it, so a numeral at the very start of the address is not taken.
        reChome = New Regex(".*[^" & kanNum & "]([" & kanNum & "]+)(丁目|[" & hyphens & "])(.*)$")
        m = reChome.Match(address)
        If m.Success Then
            Dim chome As String = m.Groups(1).Captures(0).Value
            Dim sep As Capture = m.Groups(2).Captures(0)
            Dim rest As String = m.Groups(3).Captures(0).Value
            If hyphens.Contains(sep.Value) And sep.Index = address.LastIndexOf(sep.Value) Then
                ret(0) = ""
                ret(1) = chome & sep.Value & rest
                Return ret
            End If
            ret(0) = ""
            For i As Integer = 0 To chome.Length - 1
                Dim n As Integer = kanNum.IndexOf(chome(i))
                ' 十 adds "1" when it opens the run, "0" when it closes it, and nothing in between.
                ' So 十五 gives 15, 二十 gives 20, 二十三 gives 23 and 十 alone gives 10.
                If n = 10 Then
                    If i = 0 Then
                        ret(0) = ret(0) & "1"
                    End If
                    If i = chome.Length - 1 Then
                        ret(0) = ret(0) & "0"
                    End If
                Else
                    ret(0) = ret(0) & n.ToString
                End If
            Next
            ret(1) = rest
            Return ret
        End If

        '番地
        reBanchi = New Regex(".*[^" & numChars & kanNum & "]+([" & numChars & kanNum & "]+番地?.*)$")
        ' Captures from the last number run followed by 番 (with an optional 地) to the end, so
        ' "本町5番6号" gives {"", "5番6号"}.
        m = reBanchi.Match(address)
        If m.Success Then
            ret(0) = ""
            ret(1) = m.Groups(1).Captures(0).Value
            Return ret
        End If

        ' No pattern matched, so the chome is empty and the whole address is returned as the rest.
        ret(0) = ""
        ret(1) = address
        Return ret
    End Function

End Module
