' Builds the SQL fragments used to extract elector records for a host transfer, and turns each
' fetched row into fixed-width output fields. The SQL side assumes a main table aliased s and
' joins to it on 個人番号, 名簿区分 and 執行日: per-reason move joins aliased i plus the reason code, vote
' joins aliased t plus the election ID, and return and supplementary joins aliased h and f,
' together with EXISTS conditions and an ORDER BY chosen from the form. The column aliases created
' while building the move joins (_name, _name異動日, _name異動届出日) are the same names the row-reading
' functions later look up in the DbDataReader. Both sides therefore depend on the same mobj異動事由
' list and its order. Tstr formats one field per transfer item, padding and truncating it to its
' width, and Option Compare Text makes the string equality tests and Select Case matches use text
' comparison rather than binary.
Option Compare Text

Imports System.Data.Common

Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis

    '**********************************************************************************
    '*　関数名　：　異動情報項目チェック
    '*　機能　　：　異動情報の項目であるかを確認
    '*　ERR　　：　
    '*　　　　　：　該当していればTrue
    '*　備考　　：　
    '**********************************************************************************
    Private Function 異動情報項目チェック(ByRef str抽出列 As String) As Boolean

        異動情報項目チェック = False

        ' Returns True for the fixed date column names; any other name counts only if it equals
        ' the name of an entry in mobj異動事由.
        Select Case str抽出列
            Case "転出異動日", "住基異動日", "選管異動日"
                異動情報項目チェック = True
            Case "異動日", "異動届出日"
                異動情報項目チェック = True
            Case Else
                異動情報項目チェック = Is異動事由項目(str抽出列)
        End Select

    End Function

    '**********************************************************************************
    '*　関数名　：　Is異動事由項目
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function Is異動事由項目(ByVal str抽出列 As String) As Boolean
        Is異動事由項目 = False

        ' Linear scan: the first entry whose name equals str抽出列 under text comparison ends the
        ' search with True, and an empty list gives False.
        For i As Integer = 0 To mobj異動事由.Length - 1
            If mobj異動事由(i).str異動事由名 = str抽出列 Then
                Is異動事由項目 = True
                Exit For
            End If
        Next

    End Function

    '**********************************************************************************
    '*　関数名　：　Is入場券返送情報項目
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function Is入場券返送情報項目(ByVal str抽出列 As String) As Boolean
        Is入場券返送情報項目 = False

        Dim obj入場券返送情報 As st入場券返送情報

        ' Matches on 項目名 only, not on 抽出項目名, so an item is recognised by its 項目名 even when its
        ' extraction name differs.
        For Each obj入場券返送情報 In mobj入場券返送情報
            If obj入場券返送情報.項目名 = str抽出列 Then
                Is入場券返送情報項目 = True
                Exit For
            End If
        Next

    End Function

    '**********************************************************************************
    '*　関数名　：　入場券返送情報Sql
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 入場券返送情報Sql(ByVal blnSelect As Boolean) As String
        入場券返送情報Sql = ""

        ' With blnSelect the result is a comma-separated column list prefixed with alias h;
        ' otherwise it is the LEFT JOIN that defines h on the three shared keys. Both calls are
        ' needed for the selected columns to resolve.
        If blnSelect Then

            Dim obj入場券返送情報 As st入場券返送情報

            For Each obj入場券返送情報 In mobj入場券返送情報
                ' A comma goes in before every item except the first; with no entries the list is
                ' empty.
                If 入場券返送情報Sql <> "" Then 入場券返送情報Sql += ","
                ' A non-empty 抽出項目名 overrides 項目名 as the selected column; for example, 項目名 A with
                ' 抽出項目名 B selects h.B.
                If obj入場券返送情報.抽出項目名 <> "" Then
                    入場券返送情報Sql += "h." & obj入場券返送情報.抽出項目名
                Else
                    入場券返送情報Sql += "h." & obj入場券返送情報.項目名
                End If
            Next

        Else

            入場券返送情報Sql += " LEFT JOIN 入場券返送情報 AS h ON"
            入場券返送情報Sql += " h.個人番号 = s.個人番号"
            入場券返送情報Sql += " AND h.名簿区分 = s.名簿区分"
            入場券返送情報Sql += " AND h.執行日 = s.執行日"

        End If

    End Function
    '**********************************************************************************
    '*　関数名　：　Is付帯項目
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function Is付帯項目(ByVal str抽出列 As String) As Boolean
        Is付帯項目 = False

        Dim obj付帯項目情報 As st付帯項目情報

        ' Same lookup as Is入場券返送情報項目, but against 付帯項目名 in mobj付帯項目情報.
        For Each obj付帯項目情報 In mobj付帯項目情報
            If obj付帯項目情報.付帯項目名 = str抽出列 Then
                Is付帯項目 = True
                Exit For
            End If
        Next

    End Function

    '**********************************************************************************
    '*　関数名　：　付帯情報Sql
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 付帯情報Sql(ByVal blnSelect As Boolean) As String
        付帯情報Sql = ""

        ' Supplementary values live in numbered columns, and each one is selected and renamed to
        ' its item name so rows can be read back by name; for example, number 3 named X gives
        ' f.項目3 AS X.
        If blnSelect Then

            Dim obj付帯項目情報 As st付帯項目情報

            For Each obj付帯項目情報 In mobj付帯項目情報
                If 付帯情報Sql <> "" Then 付帯情報Sql += ","
                付帯情報Sql += "f.項目" & obj付帯項目情報.付帯項目番号 & " AS " & obj付帯項目情報.付帯項目名
            Next

        Else

            付帯情報Sql += " LEFT JOIN 選挙人台帳付帯情報 AS f ON"
            付帯情報Sql += " f.個人番号 = s.個人番号"
            付帯情報Sql += " AND f.名簿区分 = s.名簿区分"
            付帯情報Sql += " AND f.執行日 = s.執行日"

        End If

    End Function
    '**********************************************************************************
    '*　関数名　：　全異動データJoin
    '*　機能　　：　異動情報から異動日を取得
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 全異動データJoin(ByRef str抽出列 As String, ByVal dat異動日 As Date, ByRef intJoinテーブル数 As Integer) As String
        Dim str異動事由種別 As String
        Dim str異動事由CD As String
        Dim str列名 As String

        全異動データJoin = ""

        ' Adds one LEFT JOIN per entry in mobj異動事由, in array order. Each call also appends three
        ' columns to str抽出列, which is why str抽出列 is passed ByRef.
        For i As Integer = 0 To mobj異動事由.Length - 1

            ' Only the last character of the kind string is used; for example, a kind stored as 01
            ' becomes 1 in the WHERE clause.
            str異動事由種別 = Strings.Right(mobj異動事由(i).str異動事由種別, 1)
            str異動事由CD = mobj異動事由(i).str異動事由コード
            ' The leading underscore keeps reason-based aliases apart from ordinary columns. The
            ' row readers build the same _name keys to look values up.
            str列名 = "_" & mobj異動事由(i).str異動事由名

            全異動データJoin = 全異動データJoin & 異動データJoin(str異動事由種別, str異動事由CD, str列名, str抽出列, dat異動日)
            全異動データJoin = 全異動データJoin & ")"

            ' Each join is closed with ')', so the finished statement needs one matching '(' per
            ' join. intJoinテーブル数 grows by one per join and is ByRef, so the running total reaches
            ' the caller.
            intJoinテーブル数 = intJoinテーブル数 + 1

        Next

    End Function

    '**********************************************************************************
    '*　関数名　：　異動データJoin
    '*　機能　　：　異動情報から異動日を取得
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 異動データJoin(str異動事由種別 As String, str異動事由CD As String, str列名 As String, ByRef str抽出列 As String, dat異動日 As Date) As String
        Dim strI_名 As String
        異動データJoin = ""

        ' The table alias comes from the reason code alone (code 21 gives i21), so aliases stay
        ' distinct only while codes differ across entries.
        strI_名 = "i" & str異動事由CD

        ' str抽出列 may already hold columns, so a comma separates the new ones. For example, name A
        ' with code 21 adds i21.異動事由コード AS _A, i21.異動日 AS _A異動日 and i21.異動届出日 AS _A異動届出日.
        If str抽出列 <> "" Then str抽出列 += ","
        str抽出列 += strI_名 & ".異動事由コード AS " & str列名 & "," & strI_名 & ".異動日 AS " & str列名 & "異動日"
        str抽出列 += "," & strI_名 & ".異動届出日 AS " & str列名 & "異動届出日"
        異動データJoin += " LEFT JOIN "
        異動データJoin += " (SELECT * FROM 選挙人異動情報 WHERE "
        異動データJoin += "     異動事由種別 = " & str異動事由種別
        異動データJoin += " AND 異動事由コード = " & str異動事由CD
        ' The default Date value means no lower bound on the processing date. Otherwise only moves
        ' processed on or after dat異動日 are joined, and older ones leave the _ columns null.
        If dat異動日 <> #12:00:00 AM# Then
            異動データJoin += " AND 異動処理日 >= " & GetSqlDayValue(dat異動日)
        End If
        異動データJoin += ")"
        異動データJoin += " AS " & strI_名 & " ON"
        異動データJoin += " " & strI_名 & ".個人番号 = s.個人番号"
        異動データJoin += " AND " & strI_名 & ".名簿区分 = s.名簿区分"
        異動データJoin += " AND " & strI_名 & ".執行日 = s.執行日"

    End Function

    '**********************************************************************************
    '*　関数名　：　投票データJoin
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 投票データJoin(bln外部結合 As Boolean, str選挙ID As String, bln交付受理済みのみ As Boolean, obj転送設定 As Cホスト転送管理.st転送設定) As String
        Dim dat投票台帳抽出条件 As Date
        Dim str投票台帳名 As String
        Dim str投票状態条件 As String

        投票データJoin = ""
        ' The derived table is aliased t plus the election ID, and the row readers build column
        ' names from this same prefix.
        str投票台帳名 = "t" & str選挙ID
        str投票状態条件 = ""
        dat投票台帳抽出条件 = obj転送設定.投票台帳抽出条件日dat


        ' An outer join keeps electors with no matching vote row; an inner join drops them.
        If bln外部結合 Then
            投票データJoin += " LEFT"
        Else
            投票データJoin += " INNER"
        End If

        投票データJoin += " JOIN (SELECT * FROM 投票情報 WHERE "
        投票データJoin += " 取消日時 IS NULL"

        ' When the ID equals mstr全選挙抽出, non-cancelled vote rows from every election are joined.
        If str選挙ID <> mstr全選挙抽出 Then
            投票データJoin += " AND 選挙ID = " & str選挙ID
        End If

        ' In issued-or-received mode, mstr抽出対象投票状態 is inserted as a ready-made IN list; when it is
        ' empty, a default status range applies instead.
        If bln交付受理済みのみ Then
            ' The statuses are quoted literals. Compared as text, '10' sorts before '7' and would
            ' pass the first test, so it is excluded by its own condition.
            If mstr抽出対象投票状態 = "" Then
                投票データJoin += " AND 投票状態 <= '7'"
                投票データJoin += " AND 投票状態 <> '10'"
            Else
                投票データJoin += " AND 投票状態 IN (" & mstr抽出対象投票状態 & ")"
            End If

            ' With a date set, a vote row qualifies if either its issue date or its receipt date
            ' is on or after that date; with the default Date, no date filter is added.
            If dat投票台帳抽出条件 <> #12:00:00 AM# Then
                投票データJoin += " AND ("
                投票データJoin += "不在交付日 >= " & GetSqlDayValue(dat投票台帳抽出条件)
                投票データJoin += " OR "
                投票データJoin += "不在受理日 >= " & GetSqlDayValue(dat投票台帳抽出条件)
                投票データJoin += " )"
            End If

        Else
            ' Outside issued-or-received mode, the status is filtered only when the setting's
            ' 投票台帳抽出条件 equals 2, using the setting's own IN list.
            If obj転送設定.投票台帳抽出条件 = "2" Then
                投票データJoin += " AND 投票状態 IN (" & obj転送設定.In条件_投票状態() & ")"
            End If
        End If

        投票データJoin += " ) AS " & str投票台帳名 & " ON"

        投票データJoin += " " & str投票台帳名 & ".個人番号 = s.個人番号"
        投票データJoin += " AND " & str投票台帳名 & ".名簿区分 = s.名簿区分"
        投票データJoin += " AND " & str投票台帳名 & ".執行日 = s.執行日"

    End Function

    '**********************************************************************************
    '*　関数名　：　修正日あり条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 修正日あり条件(ByVal dat修正日 As Date) As String
        修正日あり条件 = ""

        修正日あり条件 += " s.修正日 "
        ' An unset date reduces the test to "has a modification date"; otherwise the modification
        ' date must be on or after dat修正日.
        If dat修正日 <> #12:00:00 AM# Then
            修正日あり条件 += " >= " & GetSqlDayValue(dat修正日)
        Else
            修正日あり条件 += " IS NOT NULL"
        End If

    End Function
    '**********************************************************************************
    '*　関数名　：　修正日なし条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 修正日なし条件(ByVal dat修正日 As Date) As String
        修正日なし条件 = ""

        修正日なし条件 += " s.修正日 "
        修正日なし条件 += " IS NULL"

    End Function
    '**********************************************************************************
    '*　関数名　：　異動データあり条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 異動データあり条件(ByVal dat異動日 As Date) As String
        異動データあり条件 = ""

        異動データあり条件 += " Exists (SELECT 1 FROM 選挙人異動情報 AS iAll WHERE "
        異動データあり条件 += " iAll.個人番号 = s.個人番号"
        異動データあり条件 += " AND iAll.名簿区分 = s.名簿区分"
        異動データあり条件 += " AND iAll.執行日 = s.執行日"
        ' Without a date, any move row for the elector satisfies the EXISTS.
        If dat異動日 <> #12:00:00 AM# Then
            異動データあり条件 += " AND iAll.異動処理日 >= " & GetSqlDayValue(dat異動日)
        End If
        異動データあり条件 += " )"

    End Function

    '**********************************************************************************
    '*　関数名　：　異動データなし条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 異動データなし条件(ByVal dat異動日 As Date) As String
        異動データなし条件 = ""

        異動データなし条件 += " Not Exists (SELECT 1 FROM 選挙人異動情報 AS iAll WHERE "
        異動データなし条件 += " iAll.個人番号 = s.個人番号"
        異動データなし条件 += " AND iAll.名簿区分 = s.名簿区分"
        異動データなし条件 += " AND iAll.執行日 = s.執行日"
        異動データなし条件 += " )"

    End Function
    '**********************************************************************************
    '*　関数名　：　返戻データあり条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 返戻データあり条件() As String
        返戻データあり条件 = ""

        返戻データあり条件 += " Exists (SELECT 1 FROM 入場券返送情報 AS hAll WHERE "
        返戻データあり条件 += " hAll.個人番号 = s.個人番号"
        返戻データあり条件 += " AND hAll.名簿区分 = s.名簿区分"
        返戻データあり条件 += " AND hAll.執行日 = s.執行日"
        返戻データあり条件 += " )"

    End Function

    '**********************************************************************************
    '*　関数名　：　投票データなし条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 投票データなし条件() As String
        投票データなし条件 = ""

        投票データなし条件 += " Not Exists (SELECT 1 FROM 投票情報 AS tAll WHERE "
        投票データなし条件 += "     tAll.個人番号 = s.個人番号"
        投票データなし条件 += " AND tAll.名簿区分 = s.名簿区分"
        投票データなし条件 += " AND tAll.執行日 = s.執行日"
        投票データなし条件 += " AND tAll.取消日時 IS NULL"
        投票データなし条件 += " )"
    End Function

    '**********************************************************************************
    '*　関数名　：　補正登録分除外条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 補正登録分除外条件() As String
        補正登録分除外条件 = ""

        補正登録分除外条件 += " Not Exists (SELECT 1 FROM 選挙人異動情報 AS i34 WHERE "
        補正登録分除外条件 += " i34.個人番号 = s.個人番号"
        補正登録分除外条件 += " AND i34.名簿区分 = s.名簿区分"
        補正登録分除外条件 += " AND i34.執行日 = s.執行日"
        補正登録分除外条件 += " AND 異動事由種別 = 1"
        補正登録分除外条件 += " AND 異動事由コード = 34"
        補正登録分除外条件 += " )"


    End Function
    '**********************************************************************************
    '*　関数名　：　裏抽出条件
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 裏抽出条件(ByVal dat執行日 As Date) As String
        Dim strOR条件 As String
        裏抽出条件 = ""
        strOR条件 = ""

        ' Each checked box contributes one condition, and the conditions are joined with OR, so an
        ' elector is selected when any checked criterion holds.
        If chk１１条.CheckState = CheckState.Checked Then
            strOR条件 += " Exists (SELECT 1 FROM 選挙人異動情報 AS i21 WHERE "
            strOR条件 += " i21.個人番号 = s.個人番号"
            strOR条件 += " AND i21.名簿区分 = s.名簿区分"
            strOR条件 += " AND i21.執行日 = s.執行日"
            strOR条件 += " AND 異動事由種別 = 1"
            strOR条件 += " AND 異動事由コード = 21"
            strOR条件 += " )"
        End If

        ' Every later block adds OR only when a condition is already present, so any combination
        ' of boxes yields a well-formed group.
        If chk２重登録.CheckState = CheckState.Checked Then
            If strOR条件 <> "" Then strOR条件 += " OR "

            strOR条件 += " Exists (SELECT 1 FROM 選挙人異動情報 AS i32 WHERE "
            strOR条件 += " i32.個人番号 = s.個人番号"
            strOR条件 += " AND i32.名簿区分 = s.名簿区分"
            strOR条件 += " AND i32.執行日 = s.執行日"
            strOR条件 += " AND 異動事由種別 = 1"
            strOR条件 += " AND 異動事由コード = 32"
            strOR条件 += " )"
        End If

        If chk転出３ヶ月以前.CheckState = CheckState.Checked Then
            If strOR条件 <> "" Then strOR条件 += " OR "

            strOR条件 += " Exists (SELECT 1 FROM 選挙人異動情報 AS i1x WHERE "
            strOR条件 += " i1x.個人番号 = s.個人番号"
            strOR条件 += " AND i1x.名簿区分 = s.名簿区分"
            strOR条件 += " AND i1x.執行日 = s.執行日"
            strOR条件 += " AND 異動事由種別 = 0"
            strOR条件 += " AND 異動事由コード IN (11,12,13)"
            ' The lower bound Integer.MinValue admits every value, so the test is effectively 異動日
            ' on or before the yyyyMMdd value three months before 執行日. AddMonths falls back to the
            ' last valid day when the day does not exist in the target month.
            strOR条件 += " AND i1x.異動日 BETWEEN "
            strOR条件 += Integer.MinValue.ToString
            strOR条件 += " AND "
            strOR条件 += Format.ToGG(dat執行日.AddMonths(-3), "yyyyMMdd")
            strOR条件 += " )"
        End If

        If chk予備１.CheckState = CheckState.Checked Then
            If strOR条件 <> "" Then strOR条件 += " OR "
            strOR条件 += " 予備１ = '1'"
        End If

        If chkメモ.CheckState = CheckState.Checked Then
            If strOR条件 <> "" Then strOR条件 += " OR "
            ' A null memo is treated as empty and leading spaces are ignored, so only memos with
            ' visible text match.
            strOR条件 += " (LTRIM(ISNULL(メモ, '')) <> '')"
        End If

        If chk在宅等.CheckState = CheckState.Checked Then
            If strOR条件 <> "" Then strOR条件 += " OR "
            strOR条件 += " 選挙人属性 <> '1' "
        End If

        ' With no box checked, the function returns an empty string and adds nothing. Otherwise
        ' the OR group is parenthesised and prefixed with AND so it can follow an existing WHERE
        ' clause.
        If strOR条件 <> "" Then
            裏抽出条件 = " AND (" & strOR条件 & ")"
        End If

    End Function


    '**********************************************************************************
    '*　関数名　：　抽出順設定
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 抽出順設定() As String
        抽出順設定 = ""

        抽出順設定 = " ORDER BY "
        ' Any index other than 0 or 1, including -1 when nothing is selected, drops the whole
        ' clause (ORDER BY included), leaving row order unspecified.
        Select Case cmb出力順.SelectedIndex
            Case 0 '投票区・頁・行（フィルムアドレス順）
                抽出順設定 += " s.投票区コード, s.簿冊番号, s.頁番号, s.行番号"
            Case 1 '個人番号順
                抽出順設定 += " s.個人番号"
            Case Else
                抽出順設定 = ""
        End Select
    End Function

    '**********************************************************************************
    '*　関数名　：　Tstr()
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function Tstr(ByRef obj転送項目 As Cホスト転送管理.st転送項目,
                                        ByRef objDR As DbDataReader,
                                        ByRef bln有効異動データ有無チェック As Boolean,
                                        ByRef bln異動出力データあり As Boolean,
                                        ByRef bln投票出力データあり As Boolean,
                                        bln次結合 As Boolean,
                                        str結合 As String) As String
        Dim str出力値 As String
        Dim FILL As Char
        Dim int桁数調整 As Integer

        Tstr = ""
        str出力値 = ""
        ' A space is the default pad character; only the &H and CD cases replace it.
        FILL = " "

        ' Items whose conversion class is recognised by is抽出変換区分 are formatted by TstrT from the
        ' reader and are only truncated here. All other items are generated locally and then
        ' padded.
        If is抽出変換区分(obj転送項目.変換区分) Then

            str出力値 = TstrT(obj転送項目, objDR, bln有効異動データ有無チェック, bln異動出力データあり, bln投票出力データあり, bln次結合, str結合)

        Else
            ' A conversion code with no matching case leaves the value empty, which padding then
            ' turns into 桁数 spaces.
            Select Case obj転送項目.変換区分
                Case "DS"
                    ' The three date codes format mdat抽出実行日 rather than any value from the row.
                    str出力値 = Format.ToGG(mdat抽出実行日, "yyyyMMdd")
                Case "DW"
                    str出力値 = Format.ToJP(mdat抽出実行日, "gyyMMdd", EraNameTextKind.UPPER)
                Case "Dw"
                    str出力値 = Format.ToJP(mdat抽出実行日, "gyyMMdd", EraNameTextKind.NUMBER)
                Case "ZS"
                    str出力値 = Space(obj転送項目.桁数Int)
                Case "ZZ"
                    ' For example, 桁数 5 gives 00000.
                    str出力値 = "0".PadLeft(obj転送項目.桁数Int, "0")
                Case "&H"
                    ' フィールド名 holds a numeric character code, and the single character it denotes
                    ' becomes the output. Setting FILL to Chr(0) skips the Trim and padding below,
                    ' so that character is kept exactly.
                    str出力値 = Chr(CShort(Trim(obj転送項目.フィールド名)))
                    FILL = Chr(0)
                Case "ZC"
                    ' The field name itself is emitted as a constant; for example, AB with 桁数 4
                    ' becomes AB followed by two spaces.
                    str出力値 = obj転送項目.フィールド名
                Case "CD"
                    ' The highest-priority move reason code is right-padded with zeros. This call
                    ' may also set bln異動出力データあり to True.
                    str出力値 = 最優先異動事由出力(objDR, bln異動出力データあり, obj転送項目.フラグOFF値)
                    FILL = "0"
            End Select

            If FILL <> Chr(0) Then
                ' Trimming first stops stored blanks from counting toward the width. Values longer
                ' than 桁数 are not cut here; that happens in the truncation step below.
                str出力値 = Trim(str出力値).PadRight(obj転送項目.桁数Int, FILL)
            End If
        End If

        int桁数調整 = obj転送項目.桁数Int
        ' A positive 結合桁数 overrides 桁数 as the final width. For example, a DS date padded to 8
        ' characters with 結合桁数 3 keeps only its first three characters.
        If obj転送項目.結合桁数Int >= 1 Then int桁数調整 = obj転送項目.結合桁数Int

        ' Widths below 1 leave the value untouched, and shorter values are never padded at this
        ' step.
        If int桁数調整 >= 1 Then
            If str出力値.Length > int桁数調整 Then
                str出力値 = Strings.Left(str出力値, int桁数調整)
            End If
        End If

        Tstr = str出力値
    End Function


    '**********************************************************************************
    '*　関数名　：　投票処理区分出力
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 投票処理区分出力(ByVal str選挙番号 As String,
                                    ByRef objDR As DbDataReader) As String
        Dim str受付区分 As String
        Dim str不在施設番号 As String
        Dim str出力値 As String

        投票処理区分出力 = ""
        str出力値 = ""
        str不在施設番号 = ""

        ' Column names are built from the vote join alias t plus the election number, then _TSK_
        ' and the field name.
        str受付区分 = GetString(objDR("t" & str選挙番号 & "_TSK_受付区分"))

        Select Case str受付区分
            ' Reception class 12 is split by facility: a facility number starting with
            ' mstr施設分類コード_市内 gives 02, and any other gives 03. Every other class is mapped through
            ' the mobj受付区分 table.
            Case "12"
                str不在施設番号 = GetString(objDR("t" & str選挙番号 & "_TSK_不在施設番号"))
                If str不在施設番号.StartsWith(mstr施設分類コード_市内) Then
                    str出力値 = "02"
                Else
                    str出力値 = "03"
                End If
            Case Else
                str出力値 = コード変換(str受付区分, mobj受付区分)
        End Select

        投票処理区分出力 = str出力値
    End Function

    '**********************************************************************************
    '*　関数名　：　投票状態別日付出力
    '*　機能　　：　選挙番号_TJD_投票状態を元に日付を出力
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 投票状態別日付出力(ByVal str選挙番号 As String,
                                    ByRef objDR As DbDataReader) As String
        Dim str投票状態 As String
        Dim str出力値 As String
        Dim objWork As Object
        Dim str取得項目名 As String

        投票状態別日付出力 = ""
        str出力値 = ""
        str取得項目名 = ""
        ' The status value decides which date column is read. Statuses with no case here, and a
        ' null status, produce an empty string.
        str投票状態 = CDB.NullToSpace(objDR("t" & str選挙番号 & "_TJD_投票状態")).ToString

        Select Case str投票状態
            Case "1" ''行政不在者投票or指定施設外 or 成年被後見人 
                '不在交付日
                str取得項目名 = "不在交付日"
            Case "2" '○期日前
                '不在受理日
                str取得項目名 = "不在受理日"
            Case "3" '○電話投票
                '返票受付日
                str取得項目名 = "返票受付日"
            Case "4", "5" '○郵便投票
                '欠番
            Case "6" '○選挙人自己投票、やり持ち帰り
                '選挙人が投票日に投票所へ出向くケース
                str取得項目名 = "投票日"
            Case "7" '○選管以外に入院施設で投票(病院)　(病院の中での手続きを受けているだけの人)　選管管轄外投票
                str取得項目名 = "投票日"
            Case "8" ' －
            Case "9" '期間中転入者(選管を通さないケース)
                '欠番
            Case "10"
                '欠番
                '検査対象外　（誤記載、非選挙人、投票区外等）
        End Select

        If str取得項目名 <> "" Then
            ' For example, election number 1 with status 2 reads the column made of t1,
            ' mstr付加文字_投票状態別日付 and 不在受理日, and formats it as yyyyMMdd.
            objWork = objDR("t" & str選挙番号 & mstr付加文字_投票状態別日付 & str取得項目名)
            str出力値 = Format.ToGG(objWork, "yyyyMMdd")
        End If

        投票状態別日付出力 = str出力値
    End Function

    '**********************************************************************************
    '*　関数名　：　投票状態別交付日出力
    '*　機能　　：　選挙番号_TJD_投票状態を元に日付を出力
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 投票状態別交付日出力(ByVal str選挙番号 As String,
                                    ByRef objDR As DbDataReader) As String
        Dim str投票状態 As String
        Dim str出力値 As String
        Dim objWork As Object
        Dim str取得項目名 As String

        投票状態別交付日出力 = ""
        str出力値 = ""
        str取得項目名 = ""
        ' Unlike 投票状態別日付出力, this function gives statuses 1 and 2 the issue date, and gives status
        ' 3 no date at all.
        str投票状態 = CDB.NullToSpace(objDR("t" & str選挙番号 & "_TJD_投票状態")).ToString

        Select Case str投票状態
            Case "1", "2"
                '行政不在者投票or指定施設外 成年被後見人 総合システムでは期日前は行政不在者とみなす
                '補正　 1：不在交付日 2:補正の不在の交付日
                '不在交付日
                str取得項目名 = "不在交付日"
            Case "3"
            Case "4"
            Case "5"
                'この３種類の状態はない
            Case "6", "7"
                '選挙人が投票日に投票所へ出向くケース
                '行政が持ち帰り用紙を配った場合
                '病院に入院していて、同施設で投票する場合
                str取得項目名 = "投票日"
            Case "8"
                '登録不可
            Case "9"
                '期間中転入者などで投票日当日に投票所で手続きした場合
            Case "10"
                '登録不可
        End Select

        If str取得項目名 <> "" Then
            objWork = objDR("t" & str選挙番号 & mstr付加文字_投票状態別日付 & str取得項目名)
            str出力値 = Format.ToGG(objWork, "yyyyMMdd")
        End If

        投票状態別交付日出力 = str出力値
    End Function
    '**********************************************************************************
    '*　関数名　：　種別別最優先異動日出力
    '*　機能　　：　Tstr()を経由した項目で、変換後のデータが数字でないと出力できないため数字に変換して返す。
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 種別別最優先異動日出力(ByVal int種別 As Integer,
                                    ByRef objDR As DbDataReader,
                                    Optional ByVal str出力項目 As String = "異動日") As String
        Dim int異動事由数 As Integer
        Dim str異動事由 As String
        Dim str異動処理日 As String
        Dim str出力値 As String

        種別別最優先異動日出力 = ""
        int異動事由数 = 0
        str異動事由 = ""
        str出力値 = ""

        ' mobj異動事由 is scanned in array order, and the first reason that passes the kind filter and
        ' has a joined row wins, so the array order defines priority.
        For int異動事由数 = 0 To mobj異動事由.Length - 1
            str異動事由 = ""
            ' Kind 0 takes every reason; 1 takes only codes 11 to 13; 2 takes reasons whose kind
            ' ends in 0, except codes 11 to 13; 3 takes reasons whose kind ends in 1. Any other
            ' value selects nothing and returns an empty string.
            Select Case int種別
                Case 0 '全種別
                    str異動事由 = mobj異動事由(int異動事由数).str異動事由名
                Case 1 '転出
                    Select Case mobj異動事由(int異動事由数).str異動事由コード
                        Case "11", "12", "13"
                            str異動事由 = mobj異動事由(int異動事由数).str異動事由名
                    End Select
                Case 2 '県内転入（県、市内）
                    If Strings.Right(mobj異動事由(int異動事由数).str異動事由種別, 1) = "0" Then
                        Select Case mobj異動事由(int異動事由数).str異動事由コード
                            Case "11", "12", "13"
                                '転出はカット
                            Case Else
                                str異動事由 = mobj異動事由(int異動事由数).str異動事由名
                        End Select
                    End If
                Case 3 '県内転入
                    If Strings.Right(mobj異動事由(int異動事由数).str異動事由種別, 1) = "1" Then
                        str異動事由 = mobj異動事由(int異動事由数).str異動事由名
                    End If
            End Select

            If str異動事由 <> "" Then
                ' This reads the _name alias, which holds the joined reason code and is non-empty
                ' only when the LEFT JOIN found a row.
                str異動処理日 = CDB.NullToSpace(objDR("_" & str異動事由)).ToString
                If str異動処理日 <> "" Then
                    ' A matched reason with no host-side code still stops the search, so the
                    ' result is empty rather than a lower-priority date.
                    If mobj異動事由(int異動事由数).strホスト側異動事由コード <> "" Then
                        ' str出力項目 is the alias suffix built in 異動データJoin: 異動日 by default, or for
                        ' example 異動届出日.
                        str出力値 = CDB.NullToSpace(objDR("_" & str異動事由 & str出力項目)).ToString
                        If str出力値 <> "" Then
                            ' A value equal to Integer.MinValue as text is treated as no date.
                            If str出力値 = Integer.MinValue.ToString Then
                                str出力値 = ""
                            End If
                        End If
                    End If
                    Exit For
                End If
            End If
        Next

        種別別最優先異動日出力 = str出力値
    End Function

    '**********************************************************************************
    '*　関数名　：　最優先異動事由出力
    '*　機能　　：　Tstr()を経由した項目で、変換後のデータが数字でないと出力できないため数字に変換して返す。
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function 最優先異動事由出力(ByRef objDR As DbDataReader,
                                    ByRef bln異動データあり As Boolean,
                                    ByVal strホスト側デフォルト値 As String,
                                    Optional ByVal int選挙区分 As ElectionWorkKind = 0) As String
        '優先度を定義している異動事由
        '①他市町村転出
        '②４条
        '③住基業務等における職権抹消
        '④死亡
        '⑤消除
        Dim int異動事由数 As Integer
        Dim str異動事由 As String
        Dim str異動事由コード As String
        Dim str転出異動取消入力 As String

        int異動事由数 = 0

        str異動事由 = ""
        str異動事由コード = ""
        str転出異動取消入力 = ""

        ' Priority follows the order of mobj異動事由: the first reason with a joined row decides the
        ' result.
        For int異動事由数 = 0 To mobj異動事由.Length - 1
            str異動事由 = CDB.NullToSpace(objDR("_" & mobj異動事由(int異動事由数).str異動事由名)).ToString
            If str異動事由 <> "" Then

                Select Case str異動事由
                    ' For a move-out code, the reason is skipped and the search continues with the
                    ' next reason when the reader's _転出取消 column is non-empty.
                    Case "11", "12", "13"
                        '転出異動の場合は取消されていないか確認
                        str転出異動取消入力 = CDB.NullToSpace(objDR("_転出取消")).ToString
                        If str転出異動取消入力 <> "" Then
                            Continue For
                        End If

                        str異動事由コード = mobj異動事由(int異動事由数).strホスト側異動事由コード
                        ' For a non-zero election class, a move-out with a host code becomes 3
                        ' when Is投票可 allows voting, and 4 otherwise. For example, code 13 in a 県政
                        ' election gives 3, while code 12 gives 4.
                        If int選挙区分 <> 0 AndAlso str異動事由コード <> "" Then
                            If Is投票可(str異動事由, int選挙区分) Then
                                str異動事由コード = "3" '3: 3カ月以前転出他選挙に投票のみ
                            Else
                                str異動事由コード = "4" '4：3カ月以前転出他選挙投票のみ不可
                            End If
                        End If

                    Case Else
                        str異動事由コード = mobj異動事由(int異動事由数).strホスト側異動事由コード
                End Select
                '異動事由が発見されたらそこを抜ける
                Exit For
            End If
        Next


        ' A matched reason with an empty host code also ends up here, so the default is used
        ' (strホスト側デフォルト値, or 0 when that is empty) and bln異動データあり stays unchanged. The flag is
        ' only ever set to True and is never cleared in this function.
        If str異動事由コード = "" Then
            '最優先異動事由が存在しないデータの場合(例外)
            str異動事由コード = IIf(strホスト側デフォルト値 = "", "0", strホスト側デフォルト値).ToString
        Else
            '○者は、異動事由が存在する場合のみの処理(通常)
            '抽出対象となる異動データの存在フラグ
            bln異動データあり = True

        End If

        最優先異動事由出力 = str異動事由コード
    End Function
    '**********************************************************************************
    '*　関数名　：　Is投票可
    '*　機能　　：　
    '*　ERR　　：　
    '*　　　　　：　
    '*　備考　　：　
    '**********************************************************************************
    Private Function Is投票可(ByVal str転出異動事由コード As String, int選挙区分 As ElectionWorkKind) As Boolean
        Is投票可 = False

        ' 市政 and any unlisted class never allow voting; 県政 allows only code 13; 国政 allows codes 12
        ' and 13.
        Select Case int選挙区分
            Case ElectionWorkKind.市政
            Case ElectionWorkKind.県政
                If str転出異動事由コード = "13" Then
                    Is投票可 = True
                End If
            Case ElectionWorkKind.国政
                If str転出異動事由コード = "13" OrElse str転出異動事由コード = "12" Then
                    Is投票可 = True
                End If
        End Select

    End Function


End Class
