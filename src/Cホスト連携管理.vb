' Reads and writes the host import configuration: per-layout import settings, the import item
' definitions for a layout, the date format list, the 外字 conversion list and batch patterns.
' Settings and batch patterns are stored as one row per setting (key, setting ID, value), so the
' load methods fold consecutive rows of one key into one structure, and the save methods delete
' that key's rows and insert one row per ID again. Search methods fill private arrays that callers
' then read through the count and indexed properties. 初期設定 must run before the date format lookups
' or 外字文字列データ取得 return anything. Every query goes through the inherited mobjDR field, so only one
' reader can be open at a time. Option Compare Text makes every =, <> and Select Case on strings
' here case-insensitive.
Option Compare Text

Imports System.Data.Common

Public Class Cホスト連携管理
    Inherits C管理ベース

    Friend 対象ＤＢ名 As String = ""

    '-----------------------------------------------------
    'ホスト取込設定情報 共通項目定数
    '-----------------------------------------------------
    '設置 
    Friend Const 設定_なし As String = "0"
    ''' <summary>
    ''' The settings structure holds every value as text, so these codes are strings and are
    ''' compared with the DataI text read back by 抽出データ保存.
    ''' </summary>
    Friend Const 設定_あり As String = "1"
    '改行コード有無 
    Friend Const 改行有無_なし As String = "0"
    Friend Const 改行有無_あり As String = "1"
    'ファイル形式 
    Friend Const ファイル形式_ＣＳＶ As String = "1"
    Friend Const ファイル形式_固定長 As String = "2"
    '計算方法 
    Friend Const 計算_文字数 As String = "1"
    Friend Const 計算_Byte数 As String = "2"
    '文字コード
    Friend Const 文字コード_SJis As String = "1"
    Friend Const 文字コード_Unicode As String = "2"
    Friend Const 文字コード_UnicodeBE As String = "3"
    Friend Const 文字コード_UTF As String = "4"
    '日付エラー修正
    Friend Const 日付エラーシステム修正_する As String = "1"
    Friend Const 日付エラーシステム修正_しない As String = "0"
    '-----------------------------------------------------
    '-----------------------------------------------------
    'ホスト連携定義情報 項目属性
    '-----------------------------------------------------
    Private mobj取込設定() As st取込設定 = New st取込設定() {}
    Private mobj取込項目() As st取込項目 = New st取込項目() {}
    Private mobj日付形式() As st日付形式 = New st日付形式() {}
    Private mobj外字変換() As st外字変換 = New st外字変換() {}
    ''' <summary>
    ''' This must be set before ホスト取込項目検索 is called: True reads the item catalogue under c_id 'Z3',
    ''' False under 'Z2'.
    ''' </summary>
    Friend Is異動データ処理 As Boolean = False
    Friend Const 入力必須項目 As String = "1"
    Friend Const 項目属性_日付 As String = "date"
    Friend Const 項目属性_日付I As String = "dateI"
    Friend Const 項目属性_フラグ As String = "flag"
    Friend Const 項目属性_コード As String = "c"
    Friend Const 項目属性_時刻 As String = "time"

    '取込設定の項目ID
    Private Enum 取込設定項目ID
        レイアウト名 = 1
        文字コード = 2
        ファイル形式 = 3
        改行コード有無 = 4
        計算方法 = 5
        レコード長 = 6
        区切り文字コード = 7
        日付エラー修正 = 8
        住所１分割 = 9
        取込ファイル = 10
        全角変換 = 11
        名簿区分 = 12
        無効異動事由コード = 13
        最新異動無効化異動事由コード = 14
        取り込みデータ区分 = 15
        強制登録 = 16
        住所削除 = 17
        半角カナ = 18
        異動住所 = 19
        異動先00国外 = 20
        住所市区町村削除 = 21
        日付All9読み飛ばし = 22
        異動事由なし異動日読み飛ばし = 23
        項目最大 = 23
    End Enum

    '取込設定構造体
    Friend Structure st取込設定
        ''' <summary>
        ''' One element per layout. Each field holds the DataI or DataS text of the row whose 項目コード
        ''' equals the matching 取込設定項目ID. A field stays Nothing when its row is absent.
        ''' </summary>
        Public レイアウト番号 As String
        Public レイアウト名 As String
        Public 文字コード As String
        Public ファイル形式 As String
        Public 改行コード有無 As String
        Public 計算方法 As String
        Public レコード長 As String
        Public 区切り文字コード As String
        Public 日付エラー修正 As String
        Public 住所１分割 As String
        Public 取込ファイル As String
        Public 全角変換 As String
        Public 名簿区分 As String
        Public 無効異動事由コード As String
        Public 最新異動無効化異動事由コード As String
        Public 取り込みデータ区分 As String
        Public 強制登録 As String
        Public 住所削除 As String
        Public 半角カナ As String
        Public 異動住所 As String
        Public 異動先00国外 As String
        Public 住所市区町村削除 As String
        Public 日付All9読み飛ばし As String
        Public 異動事由なし異動日読み飛ばし As String
    End Structure

    '取込項目構造体
    Friend Structure st取込項目
        ''' <summary>
        ''' Filled by 取込項目抽出データ保存 from the joined item query. IsNull不可 is the only field that is
        ''' computed rather than copied, and 項目属性修正 sets it.
        ''' </summary>
        Public レイアウト番号 As String
        Public 項目名 As String
        Public 項目コード As String
        Public 異動事由コード As String
        Public 項目属性 As String
        Public 個別属性 As String
        Public 表示順 As String
        Public 必須区分 As String
        Public 型詳細コード As String
        Public 開始位置 As String
        Public 桁数 As String
        Public フラグ事項 As String
        Public IsNull不可 As Boolean
    End Structure

    ''' <summary>
    ''' Runs two loads in order and stops at the first failure. When the date format load fails, the
    ''' 外字 master is not read and False is returned, with mstrエラー内容 describing the date error.
    ''' </summary>
    Friend Function 初期設定() As Boolean
        Dim fncRtn As Boolean = False

        '----------------------------------
        '日付データマスタの検索実行
        '----------------------------------
        fncRtn = 日付形式データ検索実行()

        '----------------------------------
        '外字変換マスタの検索実行
        '----------------------------------
        If fncRtn = True Then
            fncRtn = 外字変換マスタ取得()
        End If

        Return fncRtn
    End Function

    ''' <summary>
    ''' The query reads every layout, not only the one passed in, so afterwards 取込設定件数 and 取込設定
    ''' expose all stored layouts, highest layout number first.
    ''' </summary>
    Friend Function ホスト取込設定検索(ByVal strレイアウト番号 As String) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "SELECT"
        strSQL = strSQL & " レイアウト番号"
        strSQL = strSQL & ",項目コード"
        strSQL = strSQL & ",DataI"
        strSQL = strSQL & ",DataS"
        strSQL = strSQL & " FROM"
        strSQL = strSQL & " ホスト取込設定情報 AS a"
        ' Sorting by layout number keeps all rows of one layout next to each other, which 抽出データ保存
        ' needs to build exactly one element per layout.
        strSQL = strSQL & " ORDER BY レイアウト番号 DESC,項目コード"

        ' The array is cleared before the query, so a failed query leaves no settings from an
        ' earlier call.
        mobj取込設定 = New st取込設定() {}
        fncRtn = データ抽出C(strSQL, mobjDR, 30)

        If fncRtn = True Then
            Dim objDataReader As DbDataReader = mobjDR
            ' The reader is closed only after the save loop has consumed it, and mobjDR is then
            ' released so the next query can reuse the field.
            Call 抽出データ保存(mobjDR, mobj取込設定)
            objDataReader.Close()
            objDataReader = Nothing
        End If

        mobjDR = Nothing
        Return fncRtn
    End Function

    '抽出データを保存する
    Private Sub 抽出データ保存(ByRef objDR As DbDataReader, ByRef obj取り込み設定() As st取込設定)
        Dim intCntA As Integer = -1
        Dim intCodeI As Integer
        Dim strレイアウト番号 As String = ""
        Dim strレイアウト番号_前 As String = ""
        Dim strCodeI As String
        Dim strCodeS As String
        Dim objDataReader As DbDataReader = mobjDR
        Dim i As Integer

        While objDataReader.Read
            strレイアウト番号 = CDB.NullToSpace(objDR("レイアウト番号")).ToString
            ' 項目コード goes through CType to Integer, so a NULL in that column throws instead of
            ' being skipped.
            intCodeI = CType(objDR("項目コード"), Integer)
            strCodeI = CDB.NullToSpace(objDR("DataI")).ToString
            strCodeS = CDB.NullToSpace(objDR("DataS")).ToString

            'レイアウト番号切り替わり時処理
            If strレイアウト番号 <> strレイアウト番号_前 Then
                intCntA = intCntA + 1
                ReDim Preserve obj取り込み設定(intCntA)
                obj取り込み設定(intCntA).レイアウト番号 = strレイアウト番号
                strレイアウト番号_前 = strレイアウト番号
            End If

            i = intCntA
            'CodeIの取り込みにより処理を行う。
            Select Case intCodeI
                Case 取込設定項目ID.レイアウト名
                    obj取り込み設定(i).レイアウト名 = strCodeS
                Case 取込設定項目ID.文字コード
                    obj取り込み設定(i).文字コード = strCodeI
                Case 取込設定項目ID.ファイル形式
                    obj取り込み設定(i).ファイル形式 = strCodeI
                Case 取込設定項目ID.改行コード有無
                    obj取り込み設定(i).改行コード有無 = strCodeI
                Case 取込設定項目ID.計算方法
                    obj取り込み設定(i).計算方法 = strCodeI
                Case 取込設定項目ID.レコード長
                    obj取り込み設定(i).レコード長 = strCodeI
                Case 取込設定項目ID.区切り文字コード
                    obj取り込み設定(i).区切り文字コード = strCodeI
                Case 取込設定項目ID.日付エラー修正
                    obj取り込み設定(i).日付エラー修正 = strCodeI
                Case 取込設定項目ID.住所１分割
                    obj取り込み設定(i).住所１分割 = strCodeI
                Case 取込設定項目ID.取込ファイル
                    obj取り込み設定(i).取込ファイル = strCodeS
                Case 取込設定項目ID.全角変換
                    obj取り込み設定(i).全角変換 = strCodeI
                Case 取込設定項目ID.名簿区分
                    obj取り込み設定(i).名簿区分 = strCodeI
                Case 取込設定項目ID.無効異動事由コード
                    obj取り込み設定(i).無効異動事由コード = strCodeS
                Case 取込設定項目ID.最新異動無効化異動事由コード
                    obj取り込み設定(i).最新異動無効化異動事由コード = strCodeS
                Case 取込設定項目ID.取り込みデータ区分
                    obj取り込み設定(i).取り込みデータ区分 = strCodeI
                Case 取込設定項目ID.強制登録
                    obj取り込み設定(i).強制登録 = strCodeI
                Case 取込設定項目ID.住所削除
                    obj取り込み設定(i).住所削除 = strCodeI
                Case 取込設定項目ID.半角カナ
                    obj取り込み設定(i).半角カナ = strCodeI
                Case 取込設定項目ID.異動住所
                    obj取り込み設定(i).異動住所 = strCodeI
                Case 取込設定項目ID.異動先00国外
                    obj取り込み設定(i).異動先00国外 = strCodeI
                Case 取込設定項目ID.住所市区町村削除
                    obj取り込み設定(i).住所市区町村削除 = strCodeI
                Case 取込設定項目ID.日付All9読み飛ばし
                    obj取り込み設定(i).日付All9読み飛ばし = strCodeI
                Case 取込設定項目ID.異動事由なし異動日読み飛ばし
                    obj取り込み設定(i).異動事由なし異動日読み飛ばし = strCodeI

            End Select
        End While
        objDataReader = Nothing
    End Sub

    ''' <summary>
    ''' Builds the item list in display order from the host catalogue (ホスト連携情報), optionally overlaid
    ''' with generic items (汎用マスタ SFT00) and with this layout's positions (ホスト取込項目情報). When the
    ''' layout number is blank, the layout columns are selected as NULL and that join is left out,
    ''' so only the catalogue is returned. The result replaces the array read by 取込項目 and 取込項目件数.
    ''' </summary>
    Friend Function ホスト取込項目検索(ByVal strレイアウト番号 As String, Optional ByVal int名簿区分 As ElectionListKind = ElectionListKind.NONE) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""
        Dim strWK As String = ""
        Dim str項目属性 As String
        Dim str帳票区分 As String = ""

        strSQL = "SELECT"
        strSQL = strSQL & " a.c_key AS 項目コード"
        strSQL = strSQL & ",a.c_data AS 項目名"
        strSQL = strSQL & ",a.c_wk AS 項目属性"
        strSQL = strSQL & ",a.c_swk AS 個別属性"
        strSQL = strSQL & ",a.c_ad AS 表示順"
        strSQL = strSQL & ",a.c_seki AS 必須区分"
        strSQL = strSQL & ",c.*"
        ' A blank layout number, after Trim, turns each layout column into "NULL AS name", so the
        ' reader still has the same column names for 取込項目抽出データ保存.
        If strレイアウト番号.Trim.Length <> 0 Then
            strWK = "b."
        Else
            strWK = "NULL AS "
        End If
        strSQL = strSQL & "," & strWK & "レイアウト番号"
        strSQL = strSQL & "," & strWK & "型詳細コード"
        strSQL = strSQL & "," & strWK & "開始位置"
        strSQL = strSQL & "," & strWK & "桁数"
        strSQL = strSQL & "," & strWK & "フラグ事項"
        strSQL = strSQL & " FROM"
        strSQL = strSQL & " ("
        strSQL = strSQL & " ("
        strSQL = strSQL & " SELECT * FROM ホスト連携情報 WHERE c_id = "
        '異動は異動用を使う。取込はデフォルトの名簿区分にて連携。
        If Is異動データ処理 = True Then
            strSQL = strSQL & " 'Z3'"
        Else
            strSQL = strSQL & " 'Z2'"
        End If
        str帳票区分 = "0"
        ' Only the 国民投票 list kind selects catalogue rows with c_skey '9'. Every other value,
        ' including the NONE default, uses '0'.
        Select Case int名簿区分
            Case ElectionListKind.国民投票
                str帳票区分 = "9"
        End Select
        strSQL = strSQL & " AND c_skey = '" & str帳票区分 & "'"
        strSQL = strSQL & ") as a"
        strSQL = strSQL & " LEFT OUTER JOIN"
        strSQL = strSQL & " ("
        ' Generic master codes are shifted into the catalogue key range: CodeI 1 becomes 付帯項目コード
        ' 920, which then matches the c_key "920".
        strSQL = strSQL & " SELECT (919 + CodeI) AS 付帯項目コード "
        strSQL = strSQL & " ,CodeS AS 付帯項目属性 ,DataI AS 付帯項目最大文字数 , DataS AS 付帯項目名"
        strSQL = strSQL & " FROM 汎用マスタ WHERE ID = 'SFT00'"
        strSQL = strSQL & " ) as c"
        strSQL = strSQL & " ON "
        strSQL = strSQL & " a.c_key = "
        ' c_key is text while the computed code is a number, so the code is cast to a string in
        ' the syntax of each database kind: CSTR for non-SQL Server, CONVERT(nvarchar) for SQL
        ' Server.
        If AppGlobal.DB.Kind <> DatabaseKind.SqlServer Then
            strSQL = strSQL & " CSTR(c.付帯項目コード)"
        Else
            strSQL = strSQL & " CONVERT(nvarchar, c.付帯項目コード)"
        End If
        strSQL = strSQL & ")"
        If strレイアウト番号.Trim.Length <> 0 Then
            strSQL = strSQL & " LEFT OUTER JOIN"
            strSQL = strSQL & " ("
            strSQL = strSQL & " SELECT * FROM ホスト取込項目情報"
            strSQL = strSQL & " WHERE"
            strSQL = strSQL & " レイアウト番号 = " & SqlNumeric(strレイアウト番号)
            strSQL = strSQL & " ) AS b"
            strSQL = strSQL & " ON a.c_key = b.項目コード"
        End If
        ' Catalogue rows without a display order are excluded here. The save routine repeats the
        ' check on the text value.
        strSQL = strSQL & " WHERE a.c_ad IS NOT NULL"
        strSQL = strSQL & " ORDER BY a.c_ad"

        mobj取込項目 = New st取込項目() {}
        fncRtn = データ抽出C(strSQL, mobjDR, 30)

        If fncRtn = True Then
            Dim objDataReader As DbDataReader = mobjDR

            ' Each row is passed to the save routine, which may skip it, so the array can end up
            ' shorter than the number of rows read.
            While objDataReader.Read
                Call 取込項目抽出データ保存(mobjDR, mobj取込項目)
            End While
            objDataReader.Close()
            objDataReader = Nothing
        End If

        mobjDR = Nothing
        Return fncRtn
    End Function

    ''' <summary>
    ''' Appends one row to the array unless it is undefined, then copies the columns, overwrites the
    ''' name and attribute from the generic master where a 付帯 row joined, and finally applies the
    ''' per-code corrections in 項目属性修正.
    ''' </summary>
    Private Sub 取込項目抽出データ保存(ByRef objDR As DbDataReader, ByRef obj取り込み項目() As st取込項目)
        Dim intIndex As Integer
        Dim strWK As String

        '表示順がない項目は表示対象項目ではない＝定義されていないので取り込まない
        If CDB.NullToSpace(objDR("表示順")).ToString = "" Then
            Exit Sub
        End If

        '汎用は項目が任意なので、汎用で設定されていない項目は取り込まない
        If CDB.NullToSpace(objDR("項目コード")).ToString.StartsWith("92") = True _
           AndAlso CDB.NullToSpace(objDR("付帯項目コード")).ToString = "" Then

            Exit Sub
        End If

        ' On an empty array UBound is -1, so the first stored item lands at index 0.
        intIndex = UBound(obj取り込み項目) + 1

        ReDim Preserve obj取り込み項目(intIndex)

        With obj取り込み項目(intIndex)
            .項目コード = CDB.NullToSpace(objDR("項目コード")).ToString
            .項目名 = CDB.NullToSpace(objDR("項目名")).ToString
            .項目属性 = CDB.NullToSpace(objDR("項目属性")).ToString
            .個別属性 = CDB.NullToSpace(objDR("個別属性")).ToString
            .表示順 = CDB.NullToSpace(objDR("表示順")).ToString
            .必須区分 = CDB.NullToSpace(objDR("必須区分")).ToString
            .レイアウト番号 = CDB.NullToSpace(objDR("レイアウト番号")).ToString
            .型詳細コード = CDB.NullToSpace(objDR("型詳細コード")).ToString
            .開始位置 = CDB.NullToSpace(objDR("開始位置")).ToString
            .桁数 = CDB.NullToSpace(objDR("桁数")).ToString
            .フラグ事項 = CDB.NullToSpace(objDR("フラグ事項")).ToString

            If Not CDB.NullToSpace(objDR("付帯項目コード")).ToString = "" Then
                '付帯項目がある場合のみ上書き
                .項目名 = CDB.NullToSpace(objDR("付帯項目名")).ToString

                strWK = CDB.NullToSpace(objDR("付帯項目属性")).ToString
                ' Under Option Compare Text, the "Z" case also matches "z", so both become lower
                ' case. For example, attribute "Z" with maximum length 80 gives 項目属性 "z80".
                Select Case strWK
                    Case "Z"
                        strWK = "z"
                End Select
                .項目属性 = strWK & CDB.NullToSpace(objDR("付帯項目最大文字数")).ToString
            End If

            ' The corrections run after the generic overwrite, so a code-specific fix in 項目属性修正
            ' wins over values from the master.
            Call 項目属性修正(obj取り込み項目(intIndex))

        End With
    End Sub

    ''' <summary>
    ''' Applies fixed per-code rules that the catalogue cannot express. Some codes get a hard-coded
    ''' attribute, some have a numeric attribute turned into the "n" form, and some are marked as
    ''' not allowing null. Codes not listed keep their attributes.
    ''' </summary>
    Private Sub 項目属性修正(ByRef obj取り込み項目 As st取込項目)
        Dim IsNull許可 As Boolean = False
        Dim IsNull不可 As Boolean = False
        Dim fncNumeric As Boolean = False

        'フラグ
        IsNull許可 = False
        IsNull不可 = False

        ' Codes are compared as strings, so "1" does not match "001"; the 項目コード must carry the
        ' same three-character form as the catalogue key.
        Select Case obj取り込み項目.項目コード
            Case "001"  '異動行為
                fncNumeric = True
                '↓空白を許可し且つ、Nullは不可であることをに判定できない＝管理からマスタとして引き当てる事ができないため個別修正
            Case "003"  '異動日
                ' "003" is given attribute "18" as is, without the "n" prefix, because fncNumeric
                ' stays False for it.
                obj取り込み項目.項目属性 = "18"
                '↑空白を許可し且つ、Nullは不可であることをに判定できない＝管理からマスタとして引き当てる事ができないため個別修正
            Case "021"  '漢字氏名
                IsNull不可 = True
            Case "022", "023"  '漢字方書き、漢字旧字氏名
                fncNumeric = True
            Case "024"  '住民票コード
                fncNumeric = True
                IsNull不可 = True
            Case "041"  '漢字住所
                fncNumeric = True
                IsNull不可 = True
            Case "044"  '住所方書き
                IsNull不可 = True
            Case "082"  '出生都道府県
                obj取り込み項目.個別属性 = "30"
            Case "104"  '性別
                obj取り込み項目.項目属性 = "30"
            Case "105"  '続柄
                obj取り込み項目.項目属性 = "30"
            Case "106"  '続柄コード
                obj取り込み項目.項目属性 = "30"
            Case "102"  '漢字世帯主事務処理氏名
                IsNull不可 = True
            Case "123"  '届出年月日
                fncNumeric = True
            Case "221", "061"  '汎用_漢字氏名
                fncNumeric = True
            Case "223", "224"
                obj取り込み項目.項目属性 = "z80"
            Case "402"
                obj取り込み項目.項目属性 = "cR1"
                obj取り込み項目.個別属性 = "14"
            Case "403"  '主たる世帯主の判別
                fncNumeric = True
        End Select

        If fncNumeric = True Then
            obj取り込み項目.項目属性 = 修正to数値項目数値型(obj取り込み項目.項目属性)
        End If

        ' IsNull不可 is assigned on every call, so any code not listed above ends up False even if
        ' the field held True before.
        obj取り込み項目.IsNull不可 = IsNull不可
    End Sub

    ''' <summary>
    ''' Adds "n" only when the whole attribute is numeric, trimming the number. For example, "40"
    ''' becomes "n40", while "z80" or "cR1" are returned unchanged.
    ''' </summary>
    Private Function 修正to数値項目数値型(ByVal str項目属性 As String) As String
        If IsNumeric(str項目属性) = True Then
            str項目属性 = "n" & str項目属性.Trim
        End If
        Return str項目属性
    End Function

    ''' <summary>
    ''' GetLength(0) gives 0 for the initial empty array, the same result as UBound + 1 used by the
    ''' other counters.
    ''' </summary>
    Friend ReadOnly Property 取込項目件数() As Integer
        Get
            Return mobj取込項目.GetLength(0)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so callers can index the manager object directly. An index outside 0 to
    ''' 取込項目件数 - 1 throws IndexOutOfRangeException.
    ''' </summary>
    Default Friend ReadOnly Property 取込項目(ByVal intIndex As Integer) As st取込項目
        Get
            Return mobj取込項目(intIndex)
        End Get
    End Property
    Friend ReadOnly Property 取込設定件数() As Integer
        Get
            Return UBound(mobj取込設定) + 1
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the highest layout number, because of the descending sort in ホスト取込設定検索.
    ''' </summary>
    Friend ReadOnly Property 取込設定(ByVal intIndex As Integer) As st取込設定
        Get
            Return mobj取込設定(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Deletes a layout's setting rows and then its item rows in one transaction. The item delete
    ''' runs only if the setting delete succeeded, and any failure rolls both back. The rollback
    ''' result is kept in fncTran and is not returned.
    ''' </summary>
    Friend Function 取込設定削除(ByVal strレイアウト番号 As String) As Boolean
        Dim fncRtn As Boolean = True
        Dim fncTran As Boolean = False

        '----------------------------------
        'トランザクション開始
        '----------------------------------
        If fncRtn = True Then
            fncRtn = BeginTransC()
        End If

        '----------------------------------
        '全項目データの削除を実行
        '----------------------------------
        If fncRtn = True Then
            fncRtn = ホスト取込設定データ削除(strレイアウト番号)
            If fncRtn = True Then
                fncRtn = ホスト取込項目データ削除(strレイアウト番号)
            End If
        End If

        '----------------------------------
        '成功時、失敗時にトランザクションを終了
        '----------------------------------
        If fncRtn = True Then
            fncRtn = CommitTransC()
        Else
            fncTran = RollbackTransC()
        End If

        Return fncRtn
    End Function

    ''' <summary>
    ''' Saves a layout as a full replacement. A blank レイアウト番号 gets the next free number, written
    ''' back into the caller's structure. Otherwise that layout's existing rows are deleted first.
    ''' The 23 setting rows and then one row per item are inserted, and the first failure rolls
    ''' everything back.
    ''' </summary>
    Friend Function 取込設定登録(ByRef obj取込設定 As st取込設定, _
                             ByRef obj取込項目() As st取込項目) As Boolean
        Dim fncRtn As Boolean = True
        Dim fncTran As Boolean = False
        Dim intIndexI As Integer
        Dim i As Integer = 0
        '----------------------------------
        'トランザクション開始
        '----------------------------------
        If fncRtn = True Then
            fncRtn = BeginTransC()
        End If

        'レイアウト番号がブランクなら最新レイアウト番号を取得してセット
        '登録の場合
        If fncRtn = True Then
            If obj取込設定.レイアウト番号 = "" Then
                '新規レイアウト番号取得
                fncRtn = 新規レイアウト番号取得(i)

                If fncRtn = True Then
                    ' The new number is written to the ByRef argument before the inserts, so it
                    ' stays set in the caller's structure even when a later step fails and the
                    ' transaction is rolled back.
                    obj取込設定.レイアウト番号 = i.ToString
                End If

            Else '更新の場合
                'レイアウトを削除
                fncRtn = ホスト取込設定データ削除(obj取込設定.レイアウト番号)
                '項目を削除
                If fncRtn = True Then
                    fncRtn = ホスト取込項目データ削除(obj取込設定.レイアウト番号)
                End If
            End If
        End If

        '取込設定情報登録
        If fncRtn = True Then
            fncRtn = 取込設定データ登録(obj取込設定)
        End If

        '取込項目情報登録
        If fncRtn = True Then
            ' GetUpperBound(0) of an empty item array is -1, so no items are inserted and the
            ' commit still happens.
            For intIndexI = 0 To obj取込項目.GetUpperBound(0)
                fncRtn = 取込項目データ登録(obj取込設定.レイアウト番号, obj取込項目(intIndexI))
                If fncRtn = False Then
                    Exit For
                End If
            Next intIndexI
        End If

        '----------------------------------
        '成功時、失敗時にトランザクションを終了
        '----------------------------------
        If fncRtn = True Then
            fncRtn = CommitTransC()
        Else
            fncTran = RollbackTransC()
        End If

        Return fncRtn
    End Function


    ''' <summary>
    ''' Returns MAX + 1 over all layouts, or 1 when the table is empty and MAX is DBNull. For
    ''' example, a largest stored number of 7 gives 8. The read runs inside the caller's
    ''' transaction.
    ''' </summary>
    Private Function 新規レイアウト番号取得(ByRef intレイアウト番号 As Integer) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String
        Dim strWHERE As String = ""

        strSQL = ""
        strSQL = strSQL & "SELECT"
        strSQL = strSQL & " MAX(レイアウト番号)" & vbTab & "AS MaxNo"
        strSQL = strSQL & " FROM"
        strSQL = strSQL & " ホスト取込設定情報"

        fncRtn = データ抽出Scalar(strSQL, mobjValue, 30)

        If fncRtn = True Then
            If mobjValue Is System.DBNull.Value = True Then
                intレイアウト番号 = 1
            Else
                intレイアウト番号 = CType(mobjValue, Integer) + 1
            End If
        End If

        Return fncRtn
    End Function

    ''' <summary>
    ''' Writes one row per setting ID. Each row carries either DataI or DataS, according to which
    ''' field 抽出データ保存 reads for that ID, and stops at the first failed insert.
    ''' </summary>
    Private Function 取込設定データ登録(ByRef obj取込設定 As st取込設定) As Boolean
        Dim fncRtn As Boolean = False
        Dim i As Integer
        Dim strSQL As String = ""
        Dim strValueI As String = ""
        Dim strValueS As String = ""

        ' The literal 23 equals 取込設定項目ID.項目最大. A new setting ID needs this bound, the Select
        ' below, the structure and 抽出データ保存 changed together.
        For i = 1 To 23
            strSQL = ""
            strSQL = strSQL & "INSERT INTO ホスト取込設定情報"
            strSQL = strSQL & " ("
            strSQL = strSQL & " レイアウト番号"
            strSQL = strSQL & ",項目コード"
            strSQL = strSQL & ",DataI"
            strSQL = strSQL & ",DataS"
            strSQL = strSQL & ",UpdateTime"
            strSQL = strSQL & ",UpdateUser"
            strSQL = strSQL & ") VALUES ("
            strSQL = strSQL & " " & SqlNumeric(obj取込設定.レイアウト番号)
            ' 項目コード is written as quoted text, while 抽出データ保存 reads it back through CType to
            ' Integer.
            strSQL = strSQL & "," & SqlString(i.ToString, False)
            strValueI = ""
            strValueS = ""
            Select Case i
                Case 取込設定項目ID.レイアウト名
                    strValueS = obj取込設定.レイアウト名
                Case 取込設定項目ID.文字コード
                    strValueI = obj取込設定.文字コード
                Case 取込設定項目ID.ファイル形式
                    strValueI = obj取込設定.ファイル形式
                Case 取込設定項目ID.改行コード有無
                    strValueI = obj取込設定.改行コード有無
                Case 取込設定項目ID.計算方法
                    strValueI = obj取込設定.計算方法
                Case 取込設定項目ID.レコード長
                    strValueI = obj取込設定.レコード長
                Case 取込設定項目ID.区切り文字コード
                    strValueI = obj取込設定.区切り文字コード
                Case 取込設定項目ID.日付エラー修正
                    strValueI = obj取込設定.日付エラー修正
                Case 取込設定項目ID.住所１分割
                    strValueI = obj取込設定.住所１分割
                Case 取込設定項目ID.取込ファイル
                    strValueS = obj取込設定.取込ファイル
                Case 取込設定項目ID.全角変換
                    strValueI = obj取込設定.全角変換
                Case 取込設定項目ID.名簿区分
                    strValueI = obj取込設定.名簿区分
                Case 取込設定項目ID.無効異動事由コード
                    strValueS = obj取込設定.無効異動事由コード
                Case 取込設定項目ID.最新異動無効化異動事由コード
                    strValueS = obj取込設定.最新異動無効化異動事由コード
                Case 取込設定項目ID.取り込みデータ区分
                    strValueI = obj取込設定.取り込みデータ区分
                Case 取込設定項目ID.強制登録
                    strValueI = obj取込設定.強制登録
                Case 取込設定項目ID.住所削除
                    strValueI = obj取込設定.住所削除
                Case 取込設定項目ID.半角カナ
                    strValueI = obj取込設定.半角カナ
                Case 取込設定項目ID.異動住所
                    strValueI = obj取込設定.異動住所
                Case 取込設定項目ID.異動先00国外
                    strValueI = obj取込設定.異動先00国外
                Case 取込設定項目ID.住所市区町村削除
                    strValueI = obj取込設定.住所市区町村削除
                Case 取込設定項目ID.日付All9読み飛ばし
                    strValueI = obj取込設定.日付All9読み飛ばし
                Case 取込設定項目ID.異動事由なし異動日読み飛ばし
                    strValueI = obj取込設定.異動事由なし異動日読み飛ばし
            End Select
            strSQL = strSQL & "," & SqlNumeric(strValueI)
            strSQL = strSQL & "," & SqlSpaceToNULL(strValueS, False)
            strSQL = strSQL & "," & SqlNumeric(ValueUpdateTime)
            strSQL = strSQL & "," & SqlString(ValueUpdateUser, False)
            strSQL = strSQL & ")"

            fncRtn = SQL実行C(strSQL, 30)
            If fncRtn = False Then
                Exit For
            End If
        Next i
        Return fncRtn
    End Function

    ''' <summary>
    ''' Inserts one item's layout-specific values. Only the code and the position fields are stored;
    ''' name and attributes come from the catalogue when the items are read back.
    ''' </summary>
    Private Function 取込項目データ登録(ByRef strレイアウト番号 As String, _
                                 ByVal obj取込項目 As st取込項目) As Boolean
        Dim strSQL As String = ""
        Dim strValueS As String

        strSQL = ""
        strSQL = strSQL & "INSERT INTO ホスト取込項目情報"
        strSQL = strSQL & " ("
        strSQL = strSQL & " レイアウト番号"
        strSQL = strSQL & ",項目コード"
        strSQL = strSQL & ",型詳細コード"
        strSQL = strSQL & ",開始位置"
        strSQL = strSQL & ",桁数"
        strSQL = strSQL & ",フラグ事項"
        strSQL = strSQL & ",UpdateTime"
        strSQL = strSQL & ",UpdateUser"
        strSQL = strSQL & ") VALUES ("
        strValueS = obj取込項目.型詳細コード
        strSQL = strSQL & " " & SqlNumeric(strレイアウト番号)
        strSQL = strSQL & "," & SqlString(obj取込項目.項目コード, False)
        strSQL = strSQL & "," & SqlSpaceToNULL(strValueS, True)
        strSQL = strSQL & "," & SqlSpaceToNULL(obj取込項目.開始位置, True)
        strSQL = strSQL & "," & SqlSpaceToNULL(obj取込項目.桁数, True)
        strSQL = strSQL & "," & SqlSpaceToNULL(obj取込項目.フラグ事項, True)
        strSQL = strSQL & "," & SqlNumeric(ValueUpdateTime)
        strSQL = strSQL & "," & SqlString(ValueUpdateUser, False)
        strSQL = strSQL & ")"

        Return SQL実行C(strSQL, 30)
    End Function

    ''' <summary>
    ''' Removes every setting row of one layout. Callers run it inside their own transaction.
    ''' </summary>
    Private Function ホスト取込設定データ削除(ByVal strレイアウト番号 As String) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "DELETE FROM ホスト取込設定情報"
        strSQL = strSQL & " WHERE"
        strSQL = strSQL & " レイアウト番号 = " & SqlNumeric(strレイアウト番号)

        fncRtn = SQL実行C(strSQL, 30)

        Return fncRtn
    End Function
    ''' <summary>
    ''' Removes every item row of one layout. It is always called after ホスト取込設定データ削除 in the shown
    ''' callers.
    ''' </summary>
    Private Function ホスト取込項目データ削除(ByVal strレイアウト番号 As String) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "DELETE FROM ホスト取込項目情報"
        strSQL = strSQL & " WHERE レイアウト番号 = " & SqlNumeric(strレイアウト番号)

        fncRtn = SQL実行C(strSQL, 30)

        Return fncRtn
    End Function

#Region "日付形式"
    '日付形式構造体
    Friend Structure st日付形式
        ''' <summary>
        ''' Filled from the Z4 catalogue: c_key, c_data, c_wk and c_swk in that order.
        ''' </summary>
        Public 日付形式CD As String
        Public 日付形式名 As String
        Public 日付例 As String
        Public 日付形式 As String

        Public ReadOnly Property 日付表示用() As String
            Get
                ' Pads the name to 12 double-width characters before the example. A 4-character
                ' name gets (12 - 4) * 2 = 16 spaces. A name longer than 12 characters makes Space
                ' throw, because the count would be negative.
                Return 日付形式名 & Space((12 - 日付形式名.Length) * 2) & 日付例
            End Get
        End Property
    End Structure

    '----------------------------------------------------
    'Z4　日付データマスタ処理
    '----------------------------------------------------
    Private Function 日付形式データ検索実行() As Boolean
        Dim fncRtn As Boolean = False
        Dim i As Integer
        Dim intCntR As Integer = -1
        Dim objHPメニュー項目管理 As C項目名管理

        objHPメニュー項目管理 = New C項目名管理(mobjAdoDB)

        With objHPメニュー項目管理
            fncRtn = .項目名検索("Z4", "")
            If fncRtn = False Then
                mstrエラー内容 = "日付形式データの取得でエラーが発生しました。"
                mstrエラー内容 = mstrエラー内容 & vbCrLf & .エラー内容
            Else
                For i = 0 To .項目名件数 - 1
                    Dim structHP項目 As C項目名管理.st項目名 = .項目名(i)
                    Select Case structHP項目.c_key
                        Case "101", _
                             "201"
                        Case Else
                            intCntR = intCntR + 1
                            ' The array is not cleared first; entries are written from index 0
                            ' again and ReDim Preserve resizes it to the rows kept.
                            ReDim Preserve mobj日付形式(intCntR)
                            mobj日付形式(intCntR).日付形式CD = structHP項目.c_key
                            mobj日付形式(intCntR).日付形式名 = structHP項目.c_data
                            mobj日付形式(intCntR).日付例 = structHP項目.c_wk
                            mobj日付形式(intCntR).日付形式 = structHP項目.c_swk
                    End Select
                Next i
            End If
        End With

        Return fncRtn
    End Function

    ReadOnly Property 日付形式データ件数() As Integer
        Get
            Return UBound(mobj日付形式) + 1
        End Get
    End Property

    Friend ReadOnly Property 日付形式データ(ByVal intIndex As Integer) As st日付形式
        Get
            Return mobj日付形式(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Linear search by code. A missing code, or an empty list, returns 0, which cannot be told
    ''' apart from a match at index 0.
    ''' </summary>
    Friend Function 日付形式CDtoIndex(ByVal str日付形式CD As String) As Integer
        Dim intRtn As Integer = 0
        Dim intIndex As Integer

        For intIndex = 0 To mobj日付形式.GetUpperBound(0)
            If mobj日付形式(intIndex).日付形式CD = str日付形式CD Then
                intRtn = intIndex
                Exit For
            End If
        Next intIndex

        Return intRtn
    End Function

    ''' <summary>
    ''' Falls back to the first entry's display text when the code is not found. With an empty list
    ''' the loop does not run and "" is returned.
    ''' </summary>
    Friend Function 日付形式CDto表示用(ByVal str日付形式CD As String) As String
        Dim intIndex As Integer = 0
        Dim strWK As String = ""
        Dim intCntA As Integer
        Dim intIndexA As Integer

        For intIndexA = 0 To mobj日付形式.GetUpperBound(0)
            If intIndexA = 0 Then
                strWK = mobj日付形式(intIndexA).日付表示用

            End If

            If mobj日付形式(intIndexA).日付形式CD = str日付形式CD Then
                strWK = mobj日付形式(intIndexA).日付表示用
                Exit For
            End If
        Next intIndexA

        Return strWK
    End Function

    ''' <summary>
    ''' Reverse lookup against the padded 日付表示用 text, so the argument must match that text exactly,
    ''' case aside. Returns "" when nothing matches.
    ''' </summary>
    Friend Function 日付表示用to形式CD(ByVal str日付表示用 As String) As String
        Dim intIndex As Integer = 0
        Dim strWK As String = ""
        Dim intCntA As Integer
        Dim intIndexA As Integer

        For intIndexA = 0 To mobj日付形式.GetUpperBound(0)
            If mobj日付形式(intIndexA).日付表示用 = str日付表示用 Then
                strWK = mobj日付形式(intIndexA).日付形式CD
                Exit For
            End If
        Next intIndexA

        Return strWK
    End Function

    ''' <summary>
    ''' Same match as 日付表示用to形式CD, but returns the 日付形式 column of the first match, or "".
    ''' </summary>
    Friend Function 日付表示用to日付形式(ByVal str日付表示用 As String) As String
        Dim intIndex As Integer = 0
        Dim strWK As String = ""
        Dim intCntA As Integer
        Dim intIndexA As Integer

        For intIndexA = 0 To mobj日付形式.GetUpperBound(0)
            If mobj日付形式(intIndexA).日付表示用 = str日付表示用 Then
                strWK = mobj日付形式(intIndexA).日付形式
                Exit For
            End If
        Next intIndexA

        Return strWK
    End Function

#End Region

#Region "外字変換"
    '外字変換構造体
    Private Structure st外字変換
        Friend 外字 As String
        Friend 外字コード As String
        Friend 正字 As String
        Friend 正字コード As String
    End Structure

    '----------------------------------------------------
    '外字変換マスタ処理
    '----------------------------------------------------

    Private Function 外字変換マスタ取得() As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = "SELECT"
        strSQL = strSQL & " 外字"
        strSQL = strSQL & ",外字コード"
        strSQL = strSQL & ",正字"
        strSQL = strSQL & ",正字コード"
        strSQL = strSQL & " FROM 外字変換マスタ"

        mobj外字変換 = New st外字変換() {}
        fncRtn = データ抽出C(strSQL, mobjDR, 30)

        If fncRtn = False Then
            mstrエラー内容 = "外字変換マスタの取得でエラーが発生しました。" & vbCrLf & mstrエラー内容
        Else
            Dim objDataReader As DbDataReader = mobjDR
            Dim intIndexI As Integer

            intIndexI = -1
            While objDataReader.Read
                intIndexI = intIndexI + 1
                ReDim Preserve mobj外字変換(intIndexI)
                With mobj外字変換(intIndexI)
                    .外字 = CDB.NullToSpace(mobjDR("外字")).ToString
                    .外字コード = CDB.NullToSpace(mobjDR("外字コード")).ToString
                    .正字 = CDB.NullToSpace(mobjDR("正字")).ToString
                    .正字コード = CDB.NullToSpace(mobjDR("正字コード")).ToString
                End With
            End While
            objDataReader.Close()
            objDataReader = Nothing
        End If

        mobjDR = Nothing
        Return fncRtn
    End Function

    ''' <summary>
    ''' Returns only the 外字 column, index for index with the loaded table. Before a load, or with no
    ''' rows, Length - 1 is -1 and a zero-length array is returned.
    ''' </summary>
    Friend Function 外字文字列データ取得() As String()
        Dim i As Integer
        Dim arrRtn(mobj外字変換.Length - 1) As String

        For i = 0 To mobj外字変換.Length - 1
            arrRtn(i) = mobj外字変換(i).外字
        Next i

        Return arrRtn
    End Function

#End Region

#Region "ホスト連携情報 その他"
    '----------------------------------------------------
    'ホスト連携情報関数
    '----------------------------------------------------
    Private Structure stホスト連携情報
        Dim c_id As String
        Dim c_key As String
        Dim c_skey As String
        Dim c_data As String
    End Structure
    ''' <summary>
    ''' Inserts one row per element under the given c_id and stops at the first failure. fncRtn
    ''' starts False, so an empty array inserts nothing and returns False.
    ''' </summary>
    Private Function ホスト連携情報データ登録(ByVal c_id As String, ByRef objホスト連携情報() As stホスト連携情報) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""
        Dim strSQLValue As String = ""
        Dim i As Integer

        For i = 0 To objホスト連携情報.GetUpperBound(0)
            strSQL = ""
            strSQL = strSQL & "INSERT INTO ホスト連携情報"
            strSQL = strSQL & " ("
            strSQL = strSQL & " c_id"
            strSQL = strSQL & ",c_key"
            strSQL = strSQL & ",c_skey"
            strSQL = strSQL & ",c_data"
            strSQL = strSQL & ") VALUES ("
            strSQL = strSQL & " " & SqlString(c_id, False)
            strSQL = strSQL & "," & SqlString(objホスト連携情報(i).c_key, False)
            strSQL = strSQL & "," & SqlString(objホスト連携情報(i).c_skey, False)
            strSQL = strSQL & "," & SqlString(objホスト連携情報(i).c_data, False)
            strSQL = strSQL & ")"

            fncRtn = SQL実行C(strSQL, 30)
            If fncRtn = False Then
                Exit For
            End If
        Next i
        Return fncRtn
    End Function
    ''' <summary>
    ''' Without c_key, every row of the c_id is deleted; with it, only that key's rows. A blank key
    ''' therefore widens the delete to the whole c_id.
    ''' </summary>
    Private Function ホスト連携情報データ削除(ByVal c_id As String, Optional ByVal c_key As String = "") As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "DELETE FROM ホスト連携情報"
        strSQL = strSQL & " WHERE"
        strSQL = strSQL & " c_id = " & SqlString(c_id, False)
        If c_key <> "" Then
            strSQL = strSQL & " AND c_key = " & SqlString(c_key, False)
        End If

        fncRtn = SQL実行C(strSQL, 30)

        Return fncRtn
    End Function

    ''' <summary>
    ''' Sorting by c_key DESC and then c_skey keeps all rows of one key together, which
    ''' バッチパターン設定データ検索 relies on to group them. The c_id field of each element is left unset.
    ''' </summary>
    Private Function ホスト連携情報データ検索(ByVal c_id As String, ByRef objホスト連携情報() As stホスト連携情報) As Boolean
        Dim fncRtn As Boolean = False
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "SELECT"
        strSQL = strSQL & " c_key"
        strSQL = strSQL & ",c_skey"
        strSQL = strSQL & ",c_data"
        strSQL = strSQL & " FROM"
        strSQL = strSQL & " ホスト連携情報"
        strSQL = strSQL & " WHERE"
        strSQL = strSQL & " c_id = " & SqlString(c_id, False)
        strSQL = strSQL & " ORDER BY c_key DESC,c_skey"

        objホスト連携情報 = New stホスト連携情報() {}
        fncRtn = データ抽出C(strSQL, mobjDR, 30)

        If fncRtn = False Then
            mstrエラー内容 = "ホスト連携情報の取得でエラーが発生しました。" & vbCrLf & mstrエラー内容
        Else
            Dim objDataReader As DbDataReader = mobjDR
            Dim intIndex As Integer

            intIndex = -1
            While objDataReader.Read
                intIndex = intIndex + 1
                ReDim Preserve objホスト連携情報(intIndex)
                With objホスト連携情報(intIndex)
                    .c_key = CDB.NullToSpace(mobjDR("c_key")).ToString
                    .c_skey = CDB.NullToSpace(mobjDR("c_skey")).ToString
                    .c_data = CDB.NullToSpace(mobjDR("c_data")).ToString
                End With
            End While
            objDataReader.Close()
            objDataReader = Nothing
        End If

        mobjDR = Nothing
        Return fncRtn
    End Function

    ''' <summary>
    ''' Takes MAX(c_key) for the c_id, adds 1 and left-pads with zeros to int桁数. For example,
    ''' "00007" with 5 digits gives 7 + 1 = 8, then "00008". An empty c_id gives "00001". Because
    ''' keys are zero-padded to a fixed width, the text MAX matches the numeric maximum.
    ''' </summary>
    Private Function ホスト連携情報c_key最大値取得(ByVal c_id As String, ByRef str最大c_key As String, ByVal int桁数 As Integer) As Boolean
        Dim fncRtn As Boolean = False
        Dim intValue As Integer
        Dim strValue As String
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "SELECT"
        strSQL = strSQL & " MAX(c_key) AS Max_c_key"
        strSQL = strSQL & " FROM"
        strSQL = strSQL & " ホスト連携情報"
        strSQL = strSQL & " WHERE"
        strSQL = strSQL & " c_id = " & SqlString(c_id, False)

        strValue = ""
        intValue = 0

        fncRtn = データ抽出Scalar(strSQL, mobjValue, 30)

        If fncRtn = True Then
            If mobjValue Is System.DBNull.Value = True Then
                strValue = "1"
            Else
                strValue = (CType(mobjValue, Integer) + 1).ToString
            End If
            str最大c_key = strValue.PadLeft(int桁数, "0"c)
        End If

        Return fncRtn
    End Function
#End Region

#Region "バッチパターン登録"
    'バッチパターン登録のための共通定数
    Private Enum バッチパターン項目ID
        バッチパターン名 = 1
        変換元 = 2
        バッチ = 3
        変換先 = 4
        バックアップ = 5
        項目最大 = 5
    End Enum

    ''' <summary>
    ''' c_id under which all batch pattern rows are stored in ホスト連携情報.
    ''' </summary>
    Private Const データID_バッチパターン As String = "B1"

    '構造体
    Friend Structure stバッチパターン設定
        Dim バッチパターン番号 As String
        Dim バッチパターン名 As String
        Dim 変換元 As String
        Dim バッチ As String
        Dim 変換先 As String
        Dim バックアップ As String
    End Structure

    ''' <summary>
    ''' Filled only by バッチパターン設定データ検索, highest pattern number first.
    ''' </summary>
    Private mobjバッチパターン設定() As stバッチパターン設定 = New stバッチパターン設定() {}

    Friend ReadOnly Property バッチパターン設定データ件数() As Integer
        Get
            Return UBound(mobjバッチパターン設定) + 1
        End Get
    End Property

    Friend ReadOnly Property バッチパターン設定データ(ByVal intIndex As Integer) As stバッチパターン設定
        Get
            Return mobjバッチパターン設定(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Folds the B1 rows into one structure per c_key. c_skey is converted to an integer to pick
    ''' the field, so "003" becomes 3 (バッチ). Unknown c_skey values are ignored, and a non-numeric
    ''' one makes CType throw.
    ''' </summary>
    Friend Function バッチパターン設定データ検索() As Boolean
        Dim fncRtn As Boolean
        Dim ary共通() As stホスト連携情報 = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim intIndex As Integer = -1
        Dim str前番号 As String = ""

        mobjバッチパターン設定 = New stバッチパターン設定() {}
        fncRtn = ホスト連携情報データ検索(データID_バッチパターン, ary共通)

        If fncRtn = True Then
            For i = 0 To ary共通.GetUpperBound(0)
                If str前番号 <> ary共通(i).c_key Then
                    str前番号 = ary共通(i).c_key.Trim
                    intIndex = intIndex + 1
                    ReDim Preserve mobjバッチパターン設定(intIndex)
                    mobjバッチパターン設定(intIndex).バッチパターン番号 = str前番号
                End If

                j = CType(ary共通(i).c_skey, Integer)

                With mobjバッチパターン設定(intIndex)
                    Select Case j
                        Case バッチパターン項目ID.バッチパターン名
                            .バッチパターン名 = ary共通(i).c_data
                        Case バッチパターン項目ID.バックアップ
                            .バックアップ = ary共通(i).c_data
                        Case バッチパターン項目ID.バッチ
                            .バッチ = ary共通(i).c_data
                        Case バッチパターン項目ID.変換元
                            .変換元 = ary共通(i).c_data
                        Case バッチパターン項目ID.変換先
                            .変換先 = ary共通(i).c_data
                    End Select
                End With
            Next i
        End If

        Return fncRtn
    End Function


    ''' <summary>
    ''' Saves one batch pattern as a full replacement inside a transaction. A blank number gets the
    ''' next 5-digit key, written back to the caller. Otherwise the existing rows for that number
    ''' are deleted, five rows are inserted, and on failure the error text is copied into
    ''' strエラーメッセージ and the transaction is rolled back.
    ''' </summary>
    Friend Function バッチパターン設定データ登録(ByRef objバッチパターン設定 As stバッチパターン設定, _
                                   ByRef strエラーメッセージ As String) As Boolean
        Dim fncRtn As Boolean = True
        Dim fncTran As Boolean = False
        Dim strNewC_KEY As String = ""

        '----------------------------------
        'トランザクション開始
        '----------------------------------
        fncRtn = BeginTransC()

        '新規の場合、新しい主キー番号を設定
        If fncRtn = True Then
            If objバッチパターン設定.バッチパターン番号 = "" Then
                'c_key最大値取得
                fncRtn = ホスト連携情報c_key最大値取得(データID_バッチパターン, strNewC_KEY, 5)
                'バッチパターン番号設定
                If fncRtn = True Then
                    objバッチパターン設定.バッチパターン番号 = strNewC_KEY
                End If
            Else
                'バッチパターンの削除
                fncRtn = バッチパターン設定データ削除(objバッチパターン設定.バッチパターン番号, strエラーメッセージ)
            End If
        End If

        If fncRtn = True Then
            ' The upper bound 4 gives five elements. Index i = ID - 1 holds setting ID 1–5, with
            ' c_skey padded to three digits, for example "001".
            Dim ary台帳情報() As stホスト連携情報 = New stホスト連携情報(4) {}
            Dim intIndex As Integer
            Dim i As Integer

            For intIndex = 1 To バッチパターン項目ID.項目最大
                i = intIndex - 1
                ary台帳情報(i).c_key = objバッチパターン設定.バッチパターン番号
                ary台帳情報(i).c_skey = intIndex.ToString.PadLeft(3, "0"c)
                Select Case intIndex
                    Case バッチパターン項目ID.バッチパターン名
                        ary台帳情報(i).c_data = objバッチパターン設定.バッチパターン名
                    Case バッチパターン項目ID.変換元
                        ary台帳情報(i).c_data = objバッチパターン設定.変換元
                    Case バッチパターン項目ID.バッチ
                        ary台帳情報(i).c_data = objバッチパターン設定.バッチ
                    Case バッチパターン項目ID.変換先
                        ary台帳情報(i).c_data = objバッチパターン設定.変換先
                    Case バッチパターン項目ID.バックアップ
                        ary台帳情報(i).c_data = objバッチパターン設定.バックアップ
                End Select
            Next

            fncRtn = ホスト連携情報データ登録(データID_バッチパターン, ary台帳情報)
        End If

        '----------------------------------
        '成功時、失敗時にトランザクションを終了
        '----------------------------------
        If fncRtn = True Then
            fncRtn = CommitTransC()
        Else
            strエラーメッセージ = エラー内容
            fncTran = RollbackTransC()
        End If

        Return fncRtn
    End Function

    ''' <summary>
    ''' Deletes the rows of one batch pattern without opening its own transaction, so it joins the
    ''' caller's transaction when called from バッチパターン設定データ登録. A blank number passes no c_key and
    ''' removes every batch pattern row.
    ''' </summary>
    Friend Function バッチパターン設定データ削除(ByVal strバッチパターン番号 As String, ByRef strエラーメッセージ As String) As Boolean
        Dim fncRtn As Boolean = ホスト連携情報データ削除(データID_バッチパターン, strバッチパターン番号)

        If fncRtn = False Then
            strエラーメッセージ = エラー内容
        End If

        Return fncRtn
    End Function

#End Region
    ''' <summary>
    ''' The CDB passed here is handed to the base class, and the inherited connection members used
    ''' by every query in this class come from it.
    ''' </summary>
    Friend Sub New(ByRef objAdoDB As CDB)
        MyBase.New(objAdoDB)
    End Sub
End Class
