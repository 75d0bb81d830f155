' Loads and saves lists of codes and names grouped by an item type (c_id). The read methods build
' a SELECT for one type and reset the shared array mobj項目名, then append one element per row read
' through mobjDR. Callers then use 項目名件数, the default indexer and 項目名抽出データ検索 against that array
' until the next search replaces it. 項目名登録 replaces every TORMEDEX row of a type inside one
' transaction by deleting and then inserting. 項目名更新 changes only the columns the caller filled in,
' row by row, in a transaction. Option Compare Text makes every string = comparison here
' case-insensitive.
Option Compare Text

Imports System.Data.Common

Public Class C項目名管理
    Inherits C管理ベース

    Friend 対象ＤＢ名 As String = ""

    ''' <summary>
    ''' 汎用マスタ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure st汎用マスタ
        ''' <summary>
        ''' The fields follow the columns selected by 汎用マスタ検索実行 from 汎用マスタ.
        ''' </summary>
        Dim ID As String
        Dim 設定端末 As String
        Dim CodeI As String
        Dim CodeS As String
        Dim DataI As String
        Dim DataS As String
        Dim DataD As String
    End Structure
    ''' <summary>
    ''' 項目管理用構造体
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure st項目名
        ''' <summary>
        ''' Mirrors the TORMEDEX columns. Rows loaded from 汎用マスタ fill only c_id, c_key and c_skey; the
        ''' other fields stay Nothing.
        ''' </summary>
        Dim c_id As String
        ''' <summary>
        ''' c_key and c_skey together identify a row within a type; 項目名データ更新 uses them only in its
        ''' WHERE clause and never changes them.
        ''' </summary>
        Dim c_key As String
        Dim c_skey As String
        Dim c_data As String
        Dim c_wk As String
        Dim c_swk As String
        Dim c_ad As String
        Dim c_seki As String
        Dim c_scd As String
        Dim c_ad1 As String
        Dim c_ad2 As String
    End Structure

#Region "項目名定数"

    ''' <summary>
    ''' These values are passed as str項目種別 and compared with c_id. Two of them, 項目種別_投票区 and
    ''' 項目種別_日付形式, also change which table 項目名検索実行 reads.
    ''' </summary>
    Friend Const 項目種別_異動事由 As String = "10"
    Friend Const 項目種別_異動事由_転出 As String = "10t"
    Friend Const 項目種別_異動事由_選管１ As String = "10s1"
    Friend Const 項目種別_異動事由_選管２ As String = "10s2"
    Friend Const 項目種別_異動事由_住基 As String = "10j"
    Friend Const 項目種別_項目種別名 As String = "00"
    Friend Const 項目種別_投票区 As String = "02"
    Friend Const 項目種別_続柄 As String = "A1"
    Friend Const 項目種別_町丁目 As String = "A5"
    Friend Const 項目種別_選挙人属性 As String = "15"
    Friend Const 項目種別_国籍区分 As String = "R1"
    Friend Const 項目種別_ホスト取込設定_住基用 As String = "X1"
    Friend Const 項目種別_ホスト取込設定_住基異動用 As String = "X2"
    Friend Const 項目種別_ホスト取込設定_外国人用 As String = "X3"
    Friend Const 項目種別_ホスト取込設定_外国人異動用 As String = "X4"
    Friend Const 項目種別_ホスト取込設定_ＤＶ用 As String = "X7"
    Friend Const 項目種別_ホスト取込設定_ＤＶ外国人用 As String = "XA"
    Friend Const 項目種別_ホスト取込項目_住基用 As String = "Y1"
    Friend Const 項目種別_ホスト取込項目_住基異動用 As String = "Y2"
    Friend Const 項目種別_ホスト取込項目_外国人用 As String = "Y3"
    Friend Const 項目種別_ホスト取込項目_外国人異動用 As String = "Y4"
    Friend Const 項目種別_ホスト取込項目_ＤＶ用 As String = "Y7"
    Friend Const 項目種別_ホスト取込項目_ＤＶ外国人用 As String = "YA"
    Friend Const 項目種別_日付形式 As String = "Z4"
    Friend Const 項目種別_和暦元号 As String = "38"
    Friend Const 項目種別_自治体 As String = "18"
    Friend Const 汎用マスタ_ホスト変換投票状態 As String = "SCH12"
    Friend Const 汎用マスタ_ホスト変換選挙人属性 As String = "SCH15"
    Friend Const 汎用マスタ_他システム連携変換_受付区分 As String = "MCHR7"
    Friend Const 汎用マスタ_他システム連携変換_投票状態 As String = "MCH12"
    Friend Const 項目種別_詳細設定 As String = ""

#End Region


    ''' <summary>
    ''' 項目名管理構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private mobj項目名() As st項目名 = New st項目名(-1) {}

    ''' <summary>
    ''' 汎用マスタ検索
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 汎用マスタ検索(ByVal str項目種別 As String) As Boolean

        汎用マスタ検索 = 汎用マスタ検索実行(str項目種別)

    End Function

    ''' <summary>
    ''' 汎用マスタ検索
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 汎用マスタ検索実行(ByVal str項目種別 As String) As Boolean

        Dim blnRc As Boolean = False

        Dim strSQL As String = ""
        Dim strWhere As String = ""

        ' 基本検索
        strSQL &= "SELECT"
        strSQL &= " a.ID"
        strSQL &= ",a.設定端末"
        strSQL &= ",a.CodeI"
        strSQL &= ",a.CodeS"
        strSQL &= ",a.DataI"
        strSQL &= ",a.DataS"
        strSQL &= ",a.DataD"
        strSQL &= " FROM"
        strSQL &= " 汎用マスタ"
        strSQL &= " AS a"

        ' Whereの追加
        strSQL &= " WHERE"
        ' Only rows whose ID equals the requested type are returned. They are ordered by CodeI and
        ' then CodeS, so the array keeps that order.
        strSQL &= " a.ID = " & SqlString(str項目種別, False)

        ' 並べ替え
        strSQL &= " ORDER BY CodeI,CodeS"

        ' The old result is dropped before the query runs, so after a failed search 項目名件数 is 0
        ' rather than the previous count.
        ReDim mobj項目名(-1)

        ' The reader is read to the end and closed only when the query reports success.
        blnRc = データ抽出C(strSQL, mobjDR, 30)
        If blnRc Then
            With mobjDR
                While .Read
                    ' 項目名データ蓄積
                    汎用マスタ抽出データ保存(mobjDR, mobj項目名)
                End While
                .Close()
            End With
        End If

        ' mobjDR is cleared on both paths, so no reader stays attached to the instance after a
        ' search.
        mobjDR = Nothing

        Return blnRc

    End Function

    ''' <summary>
    ''' 汎用マスタ抽出データ保存
    ''' </summary>
    ''' <param name="objDR"></param>
    ''' <param name="obj項目名"></param>
    ''' <remarks></remarks>
    Private Sub 汎用マスタ抽出データ保存(ByRef objDR As DbDataReader, ByRef obj項目名() As st項目名)

        ' The array starts at upper bound -1, so the first row lands at index 0. After three rows
        ' UBound is 2, and the next row goes to index 3. ReDim Preserve copies the array once for
        ' each row.
        Dim intIdx As Integer = UBound(obj項目名) + 1
        ReDim Preserve obj項目名(intIdx)

        With obj項目名(intIdx)
            .c_id = CDB.NullToSpace(objDR.Item("ID")).ToString
            ' CodeS goes into c_key and DataS into c_skey, so 項目名抽出データ検索 matches on CodeS for
            ' these rows. CodeI, DataI and DataD are selected but not kept.
            .c_key = CDB.NullToSpace(objDR.Item("CodeS")).ToString
            .c_skey = CDB.NullToSpace(objDR.Item("DataS")).ToString
        End With

    End Sub

    ''' <summary>
    ''' 項目名検索実行
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 項目名検索(ByVal str項目種別 As String, Optional ByVal str項目種別詳細 As String = "") As Boolean

        項目名検索 = 項目名検索実行(str項目種別, "", "", str項目種別詳細)

    End Function

    ''' <summary>
    ''' 項目種別名の一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 項目種別名検索() As Boolean

        ' The "1" subkey limits the result to type "00" rows whose c_skey is 1.
        Dim blnRc As Boolean = 項目名検索実行(項目種別_項目種別名, "", "1", "")

        Return blnRc

    End Function


    ''' <summary>
    ''' 項目名検索実行
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <param name="strc_key"></param>
    ''' <param name="strc_skey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目名検索実行(ByVal str項目種別 As String, _
                                    Optional ByVal strc_key As String = "", _
                                    Optional ByVal strc_skey As String = "", _
                                    Optional ByVal str項目種別詳細 As String = "") As Boolean

        Dim blnRc As Boolean = False

        Dim strSQL As String = ""
        Dim strWhere As String = ""

        ' 基本検索
        strSQL &= "SELECT"
        strSQL &= " a.c_id"
        strSQL &= ",a.c_key"
        strSQL &= ",a.c_skey"
        strSQL &= ",a.c_data"
        strSQL &= ",a.c_wk"
        strSQL &= ",a.c_swk"
        strSQL &= ",a.c_ad"
        strSQL &= ",a.c_seki"
        strSQL &= ",a.c_scd"
        strSQL &= ",a.c_ad1"
        strSQL &= ",a.c_ad2"
        strSQL &= " FROM"

        ' The date-format type has the same column layout but is read from ホスト連携情報 instead of
        ' TORMEDEX.
        If str項目種別 = 項目種別_日付形式 Then
            ' Because of Option Compare Text, a type given as "z4" also takes this branch.
            strSQL &= " ホスト連携情報"
        Else
            strSQL &= " TORMEDEX"
        End If

        strSQL &= " AS a"

        ' Whereの追加
        strSQL &= " WHERE"
        strSQL &= " a.c_id = " & SqlString(str項目種別, False)

        ' 引数によってＳＱＬを組み変える
        If strc_key.Length <> 0 Then
            strSQL &= " AND a.c_key = " & SqlString(strc_key, False)
        End If
        If strc_skey.Length <> 0 Then
            strSQL &= " AND a.c_skey = " & SqlString(strc_skey, False)
        End If

        ' 並べ替え
        strSQL &= " ORDER BY c_key,c_skey"

        ' 投票区のみ
        If str項目種別 = 項目種別_投票区 Then
            ' For polling districts the whole statement is replaced, so any key or subkey filter
            ' is dropped. The aliases make 投票区情報 rows look like TORMEDEX rows, so the same save
            ' routine reads them.
            strSQL = " SELECT"
            strSQL &= " '02' AS c_id"
            strSQL &= ", 投票区コード AS c_key"
            strSQL &= ", '0' AS c_skey"
            strSQL &= ", 投票区名 AS c_data"
            strSQL &= ", NULL AS c_wk"
            strSQL &= ", NULL AS c_swk"
            strSQL &= ", NULL AS c_ad"
            strSQL &= ", NULL AS c_seki"
            strSQL &= ", NULL AS c_scd"
            strSQL &= ", NULL AS c_ad1"
            strSQL &= ", NULL AS c_ad2"
            strSQL &= " FROM 投票区情報"
            ' Ordering by polling-district code matches the ORDER BY c_key used for the other
            ' types, because that code becomes c_key.
            strSQL &= " ORDER BY 投票区コード"
        End If

        ' As in 汎用マスタ検索実行, the old list is discarded even when the query then fails.
        ReDim mobj項目名(-1)

        blnRc = データ抽出C(strSQL, mobjDR, 30)
        If blnRc Then
            With mobjDR
                While .Read
                    ' 項目名データ蓄積
                    項目名抽出データ保存(mobjDR, mobj項目名)
                End While
                .Close()
            End With
        End If

        mobjDR = Nothing


        Return blnRc

    End Function

    ''' <summary>
    ''' 項目名抽出データ保存
    ''' </summary>
    ''' <param name="objDR"></param>
    ''' <param name="obj項目名"></param>
    ''' <remarks></remarks>
    Private Sub 項目名抽出データ保存(ByRef objDR As DbDataReader, ByRef obj項目名() As st項目名)

        ' The array grows by one element per row, the same way as in 汎用マスタ抽出データ保存, so the rows
        ' keep the query order.
        Dim intIdx As Integer = UBound(obj項目名) + 1
        ReDim Preserve obj項目名(intIdx)

        With obj項目名(intIdx)
            ' All eleven columns are read by name, which is why the polling-district query
            ' supplies NULL aliases for the columns it lacks. Each value is passed through
            ' CDB.NullToSpace and then ToString.
            .c_id = CDB.NullToSpace(objDR.Item("c_id")).ToString
            .c_key = CDB.NullToSpace(objDR.Item("c_key")).ToString
            .c_skey = CDB.NullToSpace(objDR.Item("c_skey")).ToString
            .c_data = CDB.NullToSpace(objDR.Item("c_data")).ToString
            .c_wk = CDB.NullToSpace(objDR.Item("c_wk")).ToString
            .c_swk = CDB.NullToSpace(objDR.Item("c_swk")).ToString
            .c_ad = CDB.NullToSpace(objDR.Item("c_ad")).ToString
            .c_seki = CDB.NullToSpace(objDR.Item("c_seki")).ToString
            .c_scd = CDB.NullToSpace(objDR.Item("c_scd")).ToString
            .c_ad1 = CDB.NullToSpace(objDR.Item("c_ad1")).ToString
            .c_ad2 = CDB.NullToSpace(objDR.Item("c_ad2")).ToString
        End With

    End Sub

    ''' <summary>
    ''' 項目名データの検索
    ''' </summary>
    ''' <param name="str項目コード"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 項目名抽出データ検索(ByVal str項目コード As String) As Integer

        項目名抽出データ検索 = -1

        ' This is a linear scan that returns the first match. With keys "01","02","02" and a
        ' search for "02", it returns 1. It returns -1 when nothing matches or the array is empty,
        ' and the comparison is case-insensitive under Option Compare Text.
        For intIdx As Integer = 0 To mobj項目名.GetUpperBound(0)

            If mobj項目名(intIdx).c_key = str項目コード Then

                項目名抽出データ検索 = intIdx
                Exit For

            End If

        Next

    End Function

    ''' <summary>
    ''' 項目名構造体数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property 項目名件数() As Integer
        Get
            ' UBound of the empty array is -1, so the count is 0 after a search that found nothing
            ' or failed.
            Return (UBound(mobj項目名) + 1)
        End Get
    End Property

    ''' <summary>
    ''' 項目名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Friend ReadOnly Property 項目名(ByVal intIndex As Integer) As st項目名
        Get
            ' An index outside 0 to 項目名件数 - 1 throws. Because st項目名 is a structure, the caller
            ' gets a copy, and changing it does not alter the stored list.
            Return mobj項目名(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' 項目名登録処理
    ''' </summary>
    ''' <param name="obj項目名"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 項目名登録(ByRef obj項目名() As st項目名) As Boolean

        ' The array must hold at least one element. The type used for both the delete and every
        ' insert is taken from element 0, so the c_id of the other elements is ignored.
        Dim blnRc As Boolean = False
        Dim blnRcRb As Boolean = False

        blnRc = BeginTransC()

        ' 項目種別毎既存データ削除
        If blnRc = True Then
            ' The empty key deletes every row of the type, so after commit the table holds exactly
            ' the passed array. Because this runs inside the transaction, a failed insert also
            ' restores the deleted rows.
            blnRc = 項目名データ削除(obj項目名(0).c_id, "")
        End If

        ' 登録処理実行
        If blnRc = True Then

            For intIdx As Integer = 0 To obj項目名.GetUpperBound(0)

                ' The loop stops at the first failed insert, and the rollback below then undoes
                ' everything done so far.
                blnRc = 項目名データ登録(obj項目名(0).c_id, obj項目名(intIdx))

                If blnRc = False Then
                    Exit For
                End If

            Next
        End If

        ' Commit is attempted only when every step succeeded. The rollback result is kept apart,
        ' so the method still returns False after a rollback. A failed commit also returns False.
        If blnRc = True Then
            blnRc = CommitTransC()
        Else
            blnRcRb = RollbackTransC()
        End If

        Return blnRc

    End Function

    ''' <summary>
    ''' 項目名 漢字名称 更新処理
    ''' </summary>
    ''' <param name="obj項目名"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 項目名更新(ByRef obj項目名() As st項目名) As Boolean

        Dim blnRc As Boolean = False
        Dim blnRcRb As Boolean = False

        blnRc = BeginTransC()

        ' 登録処理実行
        If blnRc = True Then
        For intIdx As Integer = 0 To obj項目名.GetUpperBound(0)

            ' Every element is updated under element 0's type, matched by its own c_key and
            ' c_skey. No rows are inserted or deleted here.
            blnRc = 項目名データ更新(obj項目名(0).c_id, obj項目名(intIdx))

            If blnRc = False Then
                Exit For
            End If

        Next
        End If

        If blnRc = True Then
            blnRc = CommitTransC()
        Else
            blnRcRb = RollbackTransC()
        End If

        Return blnRc

    End Function

    ''' <summary>
    ''' 項目名一件更新
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <param name="obj項目名"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目名データ更新(ByVal str項目種別 As String, ByRef obj項目名 As st項目名) As Boolean

        Dim blnRc As Boolean = False

        Dim strSQL As String = ""
        Dim strSet As String = ""

        strSQL &= "UPDATE TORMEDEX"
        strSQL &= " SET "

        ' 漢字名称
        If IsNothing(obj項目名.c_data) = False Then
            ' The comma is added only before the second and later assignments. IIf returns Object,
            ' hence the ToString.
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_data =" & SqlSpaceToNULL(obj項目名.c_data, False)
        End If

        ' 10ヶタ
        If IsNothing(obj項目名.c_wk) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_wk = " & SqlSpaceToNULL(obj項目名.c_wk, False)
        End If

        ' 3ヶタ
        If IsNothing(obj項目名.c_swk) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_swk = " & SqlSpaceToNULL(obj項目名.c_swk, False)
        End If

        ' 50ヶタ1
        If IsNothing(obj項目名.c_ad) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_ad = " & SqlSpaceToNULL(obj項目名.c_ad, False)
        End If

        ' 50ヶタ2
        If IsNothing(obj項目名.c_seki) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_seki = " & SqlSpaceToNULL(obj項目名.c_seki, False)
        End If

        ' 5ヶタ
        If IsNothing(obj項目名.c_scd) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_scd = " & SqlSpaceToNULL(obj項目名.c_scd, False)
        End If

        ' 40ヶタ1
        If IsNothing(obj項目名.c_ad1) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_ad1 = " & SqlSpaceToNULL(obj項目名.c_ad1, False)
        End If

        ' 40ヶタ2
        If IsNothing(obj項目名.c_ad2) = False Then
            strSet &= IIf(strSet.Length = 0, "", ",").ToString
            strSet &= "c_ad2 = " & SqlSpaceToNULL(obj項目名.c_ad2, False)
        End If

        strSQL &= strSet

        ' 条件の追加
        strSQL &= " WHERE"
        ' The type comes from the caller, not from obj項目名.c_id.
        strSQL &= "     c_id = " & SqlString(str項目種別, False)
        strSQL &= " AND c_key = " & SqlString(obj項目名.c_key, False)
        strSQL &= " AND c_skey = " & SqlString(obj項目名.c_skey, False)

        blnRc = SQL実行C(strSQL, 30)

        Return blnRc

    End Function

    ''' <summary>
    ''' 項目名一件登録
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <param name="obj項目名"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目名データ登録(ByVal str項目種別 As String, ByRef obj項目名 As st項目名) As Boolean

        Dim blnRc As Boolean = False

        Dim strSQL As String = ""

        strSQL &= "INSERT INTO TORMEDEX"
        strSQL &= " ("
        strSQL &= " c_id"
        strSQL &= ",c_key"
        strSQL &= ",c_skey"
        strSQL &= ",c_data"
        strSQL &= ",c_wk"
        strSQL &= ",c_swk"
        strSQL &= ",c_ad"
        strSQL &= ",c_seki"
        strSQL &= ",c_scd"
        strSQL &= ",c_ad1"
        strSQL &= ",c_ad2"
        strSQL &= ") VALUES ("
        ' Key columns go through SqlString, while the data columns go through SqlSpaceToNULL with
        ' True, unlike the False used by the update.
        strSQL &= " " & SqlString(str項目種別, False)
        strSQL &= "," & SqlString(obj項目名.c_key, False)
        strSQL &= "," & SqlString(obj項目名.c_skey, False)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_data, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_wk, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_swk, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_ad, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_seki, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_scd, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_ad1, True)
        strSQL &= "," & SqlSpaceToNULL(obj項目名.c_ad2, True)
        strSQL &= ")"

        blnRc = SQL実行C(strSQL, 30)

        Return blnRc

    End Function

    ''' <summary>
    ''' 項目名一件削除
    ''' </summary>
    ''' <param name="str項目種別"></param>
    ''' <param name="strc_key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目名データ削除(ByVal str項目種別 As String, _
                                   Optional ByVal strc_key As String = "") As Boolean

        Dim blnRc As Boolean = False

        Dim strSQL As String = ""

        strSQL &= "DELETE FROM TORMEDEX"

        ' 条件の追加
        strSQL &= " WHERE"
        strSQL &= " c_id = " & SqlString(str項目種別, False)

        ' Without a key, every row of the type is removed; 項目名登録 relies on this to clear the whole
        ' type.
        If strc_key.Length <> 0 Then
            strSQL &= " AND c_key = " & SqlString(strc_key, False)
        End If

        blnRc = SQL実行C(strSQL, 30)

        Return blnRc

    End Function

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef objAdoDB As CDB)
        ' The CDB object is handed to C管理ベース.
        MyBase.New(objAdoDB)
    End Sub

End Class
