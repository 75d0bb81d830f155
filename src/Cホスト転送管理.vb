' Loads and saves host-transfer layouts, which are stored as key/value rows keyed by layout number
' and item code. ホスト転送設定検索 reads every row of ホスト転送設定情報, and 抽出データ保存 folds each run of rows with
' the same layout number into one st転送設定, picking the field from the item code. ホスト転送項目検索 reads
' one layout's rows from ホスト転送項目情報 into st転送項目 elements. 転送設定登録 writes a layout inside
' serializable transactions: a new layout gets MAX+1 as its number, while an existing one has its
' rows deleted and then inserted again. Results stay in mobj転送設定 and mobj転送項目, and failures are
' reported through the inherited 発生例外, 実行SQL and mstrエラー内容. Option Compare Text makes the string
' comparisons below (layout-number changes, empty checks) text comparisons.
Option Compare Text

Imports System.Data.Common

''' <summary>ホスト転送設定管理部品</summary>
Public Class Cホスト転送管理
    Inherits C管理ベース

    ''' <summary>
    ''' Holds a query result only while a search runs; the Finally blocks dispose it and reset it to
    ''' Nothing, so it is always Nothing once a search returns.
    ''' </summary>
    Private mobjDataTable As System.Data.DataTable = Nothing
    Friend 対象ＤＢ名 As String = ""

    '----------------------------------------
    '   フラグ系定数
    '----------------------------------------
    'ファイル
    '   無し
    Friend Const 設定_なし As String = "0"
    '   有り
    Friend Const 設定_あり As String = "1"
    'ファイル形式
    ' ＣＳＶ
    Friend Const ファイル形式_ＣＳＶ As String = "1"
    '   固定長
    Friend Const ファイル形式_固定長 As String = "2"
    '文字コード　'1:SJIS，2:Unicode，3:Unicode(BE)，4:UTF-8
    ' SJis
    Friend Const 文字コード_SJis As String = "1"
    ' Unicode
    Friend Const 文字コード_Unicode As String = "2"
    ' UnicodeBE
    Friend Const 文字コード_UnicodeBE As String = "3"
    ' UTF
    Friend Const 文字コード_UTF As String = "4"
    'BOM
    ' あり
    Friend Const BOM_あり As String = "1"
    ' なし
    Friend Const BOM_なし As String = "2"
#Region "選挙人台帳抽出条件 As String"
    '   修正日による抽出
    Friend Const 選挙人台帳抽出条件_修正日 As String = "1"
    '   異動日による抽出
    Friend Const 選挙人台帳抽出条件_異動日 As String = "2"
    '   全件抽出
    Friend Const 選挙人台帳抽出条件_全件抽出 As String = "3"
    Friend Const 選挙人台帳抽出条件_修正日_異動日 As String = "4"
    Friend Const 選挙人台帳抽出条件_異動日_返戻 As String = "5"
    Friend Const 選挙人台帳抽出条件_修正日_異動日_なし As String = "9"
#End Region
#Region "投票台帳抽出条件 As String"
    '   交付受理済
    Friend Const 投票台帳抽出条件_交付受理済 As String = "1"
    '   投票状態
    Friend Const 投票台帳抽出条件_投票状態 As String = "2"
    '   全件抽出
    Friend Const 投票台帳抽出条件_全件抽出 As String = "3"
    '   なし（予備）
    Friend Const 投票台帳抽出条件_投票なし As String = "9"
#End Region
#Region "抽出形式"
    '   ＡＮＤ連結
    Friend Const 抽出形式_ＡＮＤ連結 As String = "0"
    '   ＯＲ連結
    Friend Const 抽出形式_ＯＲ連結 As String = "1"
    '   投票台帳条件なし
    Friend Const 抽出形式_投票台帳条件なし As String = "2"
#End Region

    '----------------------------------------
    '   転送設定・条件
    '----------------------------------------
    ''' <summary>転送条件</summary>
    Friend Structure st転送設定
        ' 1 レイアウト名 As String
        Public レイアウト番号 As String
        Public レイアウト名 As String
        ' 2 文字コード　'1:SJIS，2:Unicode，3:Unicode(BE)，4:UTF-8
        Public 文字コード As String
        '19BOM有無'1,あり2:なし
        Public BOM有無 As String
        ' 3 ファイル形式
        '   ＣＳＶ
        '   固定長
        Public ファイル形式 As String
        ' 4 転送ファイル設定
        Public 転送ファイル As String
        ' 5 区分変換６−２を利用する
        ' 6 補正登録分は出力しない
        Public 区分変換６_２ As String
        Public 補正登録分 As String
        ' 7 抽出形式
        '   ＡＮＤ連結
        '   ＯＲ連結
        '   投票台帳条件なし
        Public 抽出形式 As String
        ' 8 選挙人台帳抽出条件
        '   修正日による抽出
        '   異動日による抽出
        '   全件抽出
        Public 選挙人台帳抽出条件 As String
        ''' <summary>
        ''' Filled by 抽出データ保存 as a "yyyy/MM/dd" string from DataD, or "" when that column is empty;
        ''' 転送設定データ登録 writes no date when it is blank after Trim.
        ''' </summary>
        Public 選挙人台帳抽出条件日 As String
        Public 選挙人台帳抽出条件日dat As DateTime
        ' 9 投票台帳抽出条件
        '   交付受理済
        '   投票状態
        '   なし（予備）
        Public 投票台帳抽出条件 As String
        Public 投票台帳抽出条件日 As String
        Public 投票台帳抽出条件日dat As DateTime
        ''' <summary>
        ''' Indexed by 抽出条件_投票状態 values 1 to 10, so index 0 is never used; a slot holding 設定_あり
        ''' ("1") selects that voting status.
        ''' </summary>
        Public 投票台帳抽出条件投票状態() As String
        ''' <summary>
        ''' Builds a comma-separated list of quoted status numbers whose flag is 設定_あり, for example
        ''' "'1', '6'" when 交付 and 期日前 are set; returns "" when none is set, and needs the array to
        ''' have at least MAX+1 elements.
        ''' </summary>
        Public Function In条件_投票状態() As String
            Dim strCondition As String = ""

            For intIndex As Int32 = 抽出条件_投票状態.MIN To 抽出条件_投票状態.MAX
                If 投票台帳抽出条件投票状態(intIndex) = 設定_あり Then
                    ' A non-zero Length converts to True, so the separator is added only before
                    ' the second and later entries.
                    If strCondition.Length Then strCondition &= ", "
                    strCondition &= "'" & intIndex.ToString & "'"
                End If
            Next

            Return strCondition
        End Function
        ' 10 執行日
        Public 執行日 As String
        ' 11 名簿区分
        Public 名簿区分 As String
        ' 12 裏抽出　「１１条」
        Public 裏抽出_１１条 As String
        ' 13 裏抽出　選挙人属性
        Public 裏抽出_選挙人属性 As String
        ' 14 裏抽出　２重登録
        Public 裏抽出_２重登録 As String
        ' 15 裏抽出　転出３ヶ月以前
        Public 裏抽出_転出３ヶ月以前 As String
        ' 16 名簿出力順で出力
        Public 名簿出力順で出力 As String
        ' 17 裏抽出　予備１
        Public 裏抽出_予備１ As String
        ' 18 裏抽出　メモ
        Public 裏抽出_メモ As String
        ''' <summary>
        ''' Holds the DataI values of the rows with item code 901 and up, in the order they were
        ''' read; only their order is kept, not the codes themselves.
        ''' </summary>
        Public 選挙ID() As String
        Public 選挙ID抽出フラグ() As Boolean
        Public Is選挙番号０ As Boolean
        Public Is選挙人台帳抽出 As Boolean
        Public Is投票台帳抽出 As Boolean
        Public 抽出列 As String
        Public Is異動情報抽出 As Boolean
        Public Is最終項目改行 As Boolean
        Public Is付帯情報抽出 As Boolean
        Public Is入場券返送情報抽出 As Boolean
    End Structure
    ''' <summary>転送項目</summary>
    Friend Structure st転送項目
        Public レイアウト番号 As String
        Public 項目ID As String
        Public 変換区分 As String
        Public 桁数 As String
        Public 桁数Int As Int32
        Public 選挙番号 As String
        Public フィールド名 As String
        Public フラグ As String
        Public フラグ複数() As String
        Public フラグON値 As String
        Public フラグOFF値 As String

        ' 文字列を結合する場合
        ' 結合区切り文字
        '   0x00 は区切り文字なし
        ' 次の項目の先頭文字
        Public 結合区切り文字 As Char
        ' 次の項目へ連結する場合の連結後文字列の最大長
        '   0  は全文字列表示（表示長制限なし）
        ' 次の項目へ連結しない場合の表示長
        '   0  は全文字列表示（表示長制限なし）
        Public 結合桁数Int As Int32
        Public Is抽出実行 As Boolean
    End Structure
    ''' <summary>転送設定項目ID</summary>
    Private Enum 転送設定項目ID
        レイアウト名 = 1
        文字コード = 2
        ファイル形式 = 3
        転送ファイル = 4
        区分変換６_２ = 5
        補正登録分 = 6
        抽出形式 = 7
        選挙人台帳抽出条件 = 8
        投票台帳抽出条件 = 9
        執行日 = 10
        名簿区分 = 11
        裏抽出_１１条 = 12
        裏抽出_選挙人属性 = 13
        裏抽出_２重登録 = 14
        裏抽出_転出３ヶ月以前 = 15
        名簿出力順で出力 = 16
        裏抽出_予備１ = 17
        裏抽出_メモ = 18
        BOM有無 = 19
        ''' <summary>
        ''' ID最大 equals the highest simple item code (BOM有無); codes 801 to 810 hold one status flag
        ''' each, and codes from 901 up hold one election ID per row.
        ''' </summary>
        ID最大 = 19
        '   交付
        投票台帳抽出条件_投票状態_交付 = 801
        '   受理
        投票台帳抽出条件_投票状態_受理 = 802
        '   返票
        投票台帳抽出条件_投票状態_返票 = 803
        '   保留
        投票台帳抽出条件_投票状態_保留 = 804
        '   拒否
        投票台帳抽出条件_投票状態_拒否 = 805
        '   期日前
        投票台帳抽出条件_投票状態_期日前 = 806
        '   当日投票
        投票台帳抽出条件_投票状態_当日投票 = 807
        '   交付無効
        投票台帳抽出条件_投票状態_交付無効 = 808
        '   受理無効
        投票台帳抽出条件_投票状態_受理無効 = 809
        '   名簿対照
        投票台帳抽出条件_投票状態_名簿対照 = 810
        '   投票状態 値範囲
        投票台帳抽出条件_投票状態_MIN = 投票台帳抽出条件_投票状態_交付
        投票台帳抽出条件_投票状態_MAX = 投票台帳抽出条件_投票状態_名簿対照
        '   選挙ID
        選挙ID = 901
    End Enum
    ''' <summary>
    ''' Each value is both an index into 投票台帳抽出条件投票状態 and the item code minus 800, for example 期日前 =
    ''' 6 ↔ code 806.
    ''' </summary>
    Friend Enum 抽出条件_投票状態
        '   交付
        交付 = 1
        '   受理
        受理 = 2
        '   返票
        返票 = 3
        '   保留
        保留 = 4
        '   拒否
        拒否 = 5
        '   期日前
        期日前 = 6
        '   当日投票
        当日投票 = 7
        '   交付無効
        交付無効 = 8
        '   受理無効
        受理無効 = 9
        '   名簿対照
        名簿対照 = 10
        '   投票状態 値範囲
        MIN = 交付
        ''' <summary>
        ''' MIN and MAX bound the loop in In条件_投票状態, and MAX sets the upper bound of the status
        ''' array in 抽出データ保存.
        ''' </summary>
        MAX = 名簿対照
    End Enum
    ''' <summary>転送設定</summary>
    Private mobj転送設定() As st転送設定
    ''' <summary>転送設定項目</summary>
    Private mobj転送項目() As st転送項目
    Private mstr転送設定データ種別 As String
    Private mstr転送項目データ種別 As String

    ''' <summary>入力必須項目</summary>
    Friend Const 入力必須項目 As String = "1"
    '項目属性
    '   日付
    Friend Const 項目属性_日付 As String = "date"
    Friend Const 項目属性_日付I As String = "dateI"
    '   フラグ
    Friend Const 項目属性_フラグ As String = "flag"
    Friend Const 項目属性_コード As String = "c"

    ''' <summary>
    ''' ホスト転送設定情報を取得する。
    ''' </summary>
    ''' <param name="strレイアウト番号">取得するレイアウト番号 [in]</param>
    ''' <returns>処理結果(成否)　0:false、1:true</returns>
    Friend Function ホスト転送設定検索(ByVal strレイアウト番号 As String) As Boolean
        ' The query has no WHERE clause, so all layouts are loaded whatever number is passed;
        ' finding no rows still returns True with an empty mobj転送設定.
        Dim blnReturn As Boolean = True
        Dim strSql As String = ""
        Dim strWhere As String = ""

        '------------------------------
        'SQL文の生成
        '------------------------------
        'SELECT句
        strSql = "SELECT"
        ' Each row is one setting: 項目コード picks the field, and the value sits in DataI (code or
        ' flag), DataS (text) or DataD (date).
        strSql &= " レイアウト番号"             ' 1 レイアウト番号
        strSql &= ",項目コード"                 '   番号
        strSql &= ",DataI"
        strSql &= ",DataS"
        strSql &= ",DataD"
        'FROM句
        strSql &= " FROM"
        ' The ORDER BY below keeps each layout's rows together, which 抽出データ保存 depends on; it puts
        ' the highest layout number at index 0 and gives codes 901 and up in ascending order.
        strSql &= " ホスト転送設定情報 AS a"
        'ORDER BY句
        strSql &= " ORDER BY レイアウト番号 DESC,項目コード"                 '   番号

        実行SQL = strSql
        発生例外 = Nothing

        '初期処理
        ReDim mobj転送設定(-1)
        ' Earlier results are dropped first; if an exception occurs partway through, mobj転送設定
        ' keeps only the layouts stored before it.
        mobjDataTable = Nothing

        ' A MessageDialogErrorException is kept as it is, while any other exception is wrapped in
        ' ExceptionDbSelect; either way the method reports failure through 発生例外 rather than
        ' throwing.
        Try
            'ResultSet取得
            mobjDataTable = AppGlobal.DB.GetDataTable(strSql)
            抽出データ保存(mobjDataTable, mobj転送設定)

        Catch ex As MessageDialogErrorException
            発生例外 = ex
        Catch ex As Exception
            発生例外 = New ExceptionDbSelect(ex.Message, ex)
        Finally
            If mobjDataTable IsNot Nothing Then
                mobjDataTable.Dispose()
                mobjDataTable = Nothing
            End If
        End Try

        ' Success is judged only by whether an exception was recorded.
        If 発生例外 IsNot Nothing Then
            mstrエラー内容 = "ホスト転送設定データの取得中にエラーが発生しました。"
            blnReturn = False
        End If

        Return blnReturn
    End Function

    ''' <summary>
    ''' データテーブルの内容を構造体[転送設定]に格納する。
    ''' </summary>
    ''' <param name="objDT">取得結果(データテーブル)</param>
    ''' <param name="obj転送設定">転送設定格納先</param>
    Private Sub 抽出データ保存(ByRef objDT As DataTable, ByRef obj転送設定() As st転送設定)
        ' Index of the layout element currently being filled; it stays -1 until the first row.
        Dim intレイアウトループ常態 As Int32 = -1
        ' Index of the last 選挙ID stored for the current layout; it is reset for each new layout.
        Dim intID選挙 As Int32 = -1
        Dim intID項目 As Int32
        Dim objValue As Object
        Dim strレイアウト番号ループ As String
        Dim strレイアウト番号前回 As String = ""
        Dim str日付文字列 As String = ""
        Dim stri As String = ""
        Dim strs As String = ""

        With objDT
            Dim objDR As DataRow
            For intCnt As Int32 = 0 To .Rows.Count - 1
                'レコード参照
                objDR = .Rows.Item(intCnt)
                'データ取出し
                With objDR
                    strレイアウト番号ループ = NullToSpace(objDR("レイアウト番号")).ToString
                    ' The code is converted implicitly to Int32 so it can be matched against the
                    ' 転送設定項目ID values.
                    intID項目 = objDR("項目コード")
                    stri = NullToSpace(objDR("DataI")).ToString
                    strs = NullToSpace(objDR("DataS")).ToString
                    objValue = NullToSpace(objDR("DataD"))
                    ' An empty DataD gives an empty date string; otherwise the value is formatted
                    ' by AppGlobal.Format.ToGG with "yyyy/MM/dd".
                    If objValue.ToString = "" Then
                        str日付文字列 = ""
                    Else
                        str日付文字列 = AppGlobal.Format.ToGG(objValue, "yyyy/MM/dd")
                    End If
                End With

                ' A new element starts whenever the layout number differs from the previous row;
                ' for example, rows ordered 3,3,3,1,1 give index 0 = layout 3 and index 1 = layout
                ' 1.
                If strレイアウト番号ループ <> strレイアウト番号前回 Then
                    intレイアウトループ常態 += 1
                    ' The array grows by one element; fields with no matching row keep their
                    ' default value (Nothing for strings and arrays), not "".
                    ReDim Preserve obj転送設定(intレイアウトループ常態)
                    obj転送設定(intレイアウトループ常態).レイアウト番号 = strレイアウト番号ループ
                    ' Makes the new layout's election IDs start again at index 0.
                    intID選挙 = -1

                    strレイアウト番号前回 = strレイアウト番号ループ
                End If

                ' With on the array element writes straight into the stored structure, so the
                ' assignments below persist.
                With obj転送設定(intレイアウトループ常態)
                    ' Codes with no Case here (for example 0, 20 to 800, and 811 to 900) are
                    ' ignored.
                    Select Case intID項目
                        Case 転送設定項目ID.レイアウト名
                            .レイアウト名 = strs                                                   '   名称
                        Case 転送設定項目ID.文字コード
                            .文字コード = stri                             'LayoutCharacterSet
                        Case 転送設定項目ID.BOM有無
                            .BOM有無 = stri                                                    'BOM有無
                        Case 転送設定項目ID.ファイル形式
                            .ファイル形式 = stri                                                 'FileType
                        Case 転送設定項目ID.転送ファイル
                            .転送ファイル = strs                       '   転送ファイル
                        Case 転送設定項目ID.区分変換６_２
                            .区分変換６_２ = stri
                        Case 転送設定項目ID.補正登録分
                            .補正登録分 = stri
                        Case 転送設定項目ID.抽出形式
                            .抽出形式 = stri
                        Case 転送設定項目ID.選挙人台帳抽出条件
                            .選挙人台帳抽出条件 = stri
                            ' Condition rows supply both the condition code from DataI and its
                            ' date from DataD.
                            .選挙人台帳抽出条件日 = str日付文字列
                        Case 転送設定項目ID.投票台帳抽出条件
                            .投票台帳抽出条件 = stri
                            .投票台帳抽出条件日 = str日付文字列
                        Case 転送設定項目ID.執行日
                            .執行日 = str日付文字列
                        Case 転送設定項目ID.名簿区分
                            .名簿区分 = strs   'LayoutNamesKubun
                        Case 転送設定項目ID.裏抽出_１１条
                            .裏抽出_１１条 = stri
                        Case 転送設定項目ID.裏抽出_選挙人属性
                            .裏抽出_選挙人属性 = stri
                        Case 転送設定項目ID.裏抽出_２重登録
                            .裏抽出_２重登録 = stri
                        Case 転送設定項目ID.裏抽出_転出３ヶ月以前
                            .裏抽出_転出３ヶ月以前 = stri
                        Case 転送設定項目ID.名簿出力順で出力
                            .名簿出力順で出力 = stri
                        Case 転送設定項目ID.裏抽出_予備１
                            .裏抽出_予備１ = strs
                        Case 転送設定項目ID.裏抽出_メモ
                            .裏抽出_メモ = strs

                        '   投票状態
                        Case 転送設定項目ID.投票台帳抽出条件_投票状態_MIN To 転送設定項目ID.投票台帳抽出条件_投票状態_MAX
                            ' Sizing to MAX gives indices 0 to 10; Preserve keeps flags already
                            ' stored by earlier status rows of the same layout.
                            ReDim Preserve .投票台帳抽出条件投票状態(抽出条件_投票状態.MAX)
                            ' Index = code − 801 + 1, so code 806 lands at 6 (期日前) and code 810 at
                            ' 10 (名簿対照).
                            .投票台帳抽出条件投票状態(intID項目 - 転送設定項目ID.投票台帳抽出条件_投票状態_MIN + 1) = stri

                        ' Every code at or above 901 is appended as the next election ID.
                        Case Is >= 転送設定項目ID.選挙ID
                            intID選挙 += 1

                            ReDim Preserve .選挙ID(intID選挙)
                            .選挙ID(intID選挙) = stri
                    End Select
                End With
            Next
        End With
    End Sub
    ''' <summary>
    ''' ホスト転送項目情報を取得する。
    ''' </summary>
    ''' <param name="strレイアウト番号">取得するレイアウト番号 [in]</param>
    ''' <returns>処理結果(成否)　0:false、1:true</returns>
    Friend Function ホスト転送項目検索(ByVal strレイアウト番号 As String) As Boolean
        ' Loads the items of one layout, sorted by 項目ID; on failure it sets 発生例外 and returns
        ' False, but unlike ホスト転送設定検索 it does not set mstrエラー内容.
        Dim blnReturn As Boolean = True
        Dim strSql As String = ""

        '------------------------------
        'SQL文の生成
        '------------------------------
        'SELECT句
        strSql = "SELECT"
        strSql &= " 項目ID"             ' 1 項目名称
        strSql &= ",変換区分"
        strSql &= ",選挙番号"
        strSql &= ",フィールド名"
        strSql &= ",桁数"
        strSql &= ",フラグ"
        strSql &= ",フラグON値"
        strSql &= ",フラグOFF値"
        'FROM句
        strSql &= " FROM"
        ' The layout number is joined into the WHERE clause without quotes, so it must be numeric
        ' text.
        strSql &= " ホスト転送項目情報"
        'WHERE句
        strSql &= " WHERE レイアウト番号 = " & strレイアウト番号
        'ORDER BY句
        strSql &= " ORDER BY 項目ID"         '   並び順

        実行SQL = strSql
        発生例外 = Nothing

        '初期処理
        ReDim mobj転送項目(-1)
        ' The ReDim above empties mobj転送項目, so each row read below is appended after the earlier
        ' ones.
        mobjDataTable = Nothing

        Try
            'ResultSet取得
            mobjDataTable = AppGlobal.DB.GetDataTable(strSql)
            With mobjDataTable
                '取得データがあるか確認する
                If .Rows.Count > 0 Then
                    '取得データがある場合は格納処理
                    For i As Int32 = 0 To .Rows.Count - 1
                        転送項目抽出データ保存(.Rows.Item(i), mobj転送項目)
                    Next
                End If
            End With
        Catch ex As MessageDialogErrorException
            発生例外 = ex
        Catch ex As Exception
            発生例外 = New ExceptionDbSelect(ex.Message, ex)
        Finally
            If mobjDataTable IsNot Nothing Then
                mobjDataTable.Dispose()
                mobjDataTable = Nothing
            End If
        End Try

        If 発生例外 IsNot Nothing Then
            blnReturn = False
        End If
        Return blnReturn
    End Function
    ''' <summary>
    ''' データ行の内容を構造体[転送項目]に格納する。
    ''' </summary>
    ''' <param name="objDR">取得結果(データ行)</param>
    ''' <param name="obj転送項目">転送項目格納先</param>
    Private Sub 転送項目抽出データ保存(ByRef objDR As DataRow, ByRef obj転送項目() As st転送項目)
        ' Appends one element; the UBound of an empty array is -1, so the first row goes to index
        ' 0, which requires the array to exist rather than be Nothing.
        Dim intIndex As Int32 = UBound(obj転送項目) + 1
        ReDim Preserve obj転送項目(intIndex)

        With objDR
            ' Every column is kept as a string; 桁数Int, フラグ複数 and the other non-column fields keep
            ' their defaults.
            Dim index As Int32 = intIndex
            obj転送項目(index).項目ID = _
                    NullToSpace(.Item("項目ID")).ToString
            obj転送項目(index).変換区分 = _
                    NullToSpace(.Item("変換区分")).ToString
            obj転送項目(index).桁数 = _
                    NullToSpace(.Item("桁数")).ToString
            obj転送項目(index).選挙番号 = _
                    NullToSpace(.Item("選挙番号")).ToString
            obj転送項目(index).フィールド名 = _
                    NullToSpace(.Item("フィールド名")).ToString
            obj転送項目(index).フラグ = _
                    NullToSpace(.Item("フラグ")).ToString
            obj転送項目(index).フラグON値 = _
                    NullToSpace(.Item("フラグON値")).ToString
            obj転送項目(index).フラグOFF値 = _
                    NullToSpace(.Item("フラグOFF値")).ToString
        End With
    End Sub

    ''' <summary>
    ''' Returns 0 for the empty array set by the constructor or by ReDim(-1).
    ''' </summary>
    Friend ReadOnly Property 転送項目件数() As Int32
        Get
            転送項目件数 = mobj転送項目.GetLength(0)
        End Get
    End Property
    ''' <summary>
    ''' st転送項目 is a value type, so the caller gets a copy, and changing it does not alter the stored
    ''' item.
    ''' </summary>
    Friend Default ReadOnly Property 転送項目(ByVal intIndex As Int32) As st転送項目
        Get
            Return mobj転送項目(intIndex)
        End Get
    End Property
    ''' <summary>
    ''' UBound + 1 is the element count, 0 when the array is empty.
    ''' </summary>
    Friend ReadOnly Property 転送設定件数() As Int32
        Get
            転送設定件数 = UBound(mobj転送設定) + 1
        End Get
    End Property
    ''' <summary>
    ''' Returns a copy of the stored structure, as the default property does.
    ''' </summary>
    Friend ReadOnly Property 転送設定(ByVal intIndex As Int32) As st転送設定
        Get
            Return mobj転送設定(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Deletes a layout by running 転送設定登録 in delete mode with a structure that only carries the
    ''' layout number, which removes that layout's rows from both tables.
    ''' </summary>
    Friend Function 転送設定削除(ByVal strレイアウト番号 As String) As Boolean
        Dim blnReturn As Boolean = True
        Dim obj転送設定 As New st転送設定

        obj転送設定.レイアウト番号 = strレイアウト番号

        ' Nothing is acceptable for the item array here, because delete mode never reaches the
        ' item loop.
        blnReturn = 転送設定登録(obj転送設定, Nothing, True)

        Return blnReturn
    End Function
    ''' <summary>
    ''' Because obj転送設定 is passed ByRef, a new layout's assigned number is written back to the
    ''' caller; on failure the method returns False and sets 発生例外 and, where known, 実行SQL.
    ''' </summary>
    Friend Function 転送設定登録(ByRef obj転送設定 As st転送設定, ByRef obj転送項目() As st転送項目, _
            Optional ByVal bln削除 As Boolean = False) As Boolean
        Dim blnReturn As Boolean = True
        Dim blnExecuted As Boolean = False '排他制御用
        Dim intえらー As Int32
        Dim intレコードカウント As Int32 = 0
        Dim ltrans() As DbTransaction = Nothing
        Dim intd As Int32
        Dim objCommand() As DbCommand = Nothing
        Dim objCommand1 As DbCommand = Nothing
        Dim exErr As MessageDialogErrorException = Nothing

        Try
            '------------------------------
            '   トランザクション開始
            '------------------------------
            AppGlobal.DB.OpenConnection(False)
            ' The transactions and commands are paired by index, and the same delete and insert
            ' steps are repeated on every pair.
            ltrans = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            objCommand = AppGlobal.DB.GetDataCommand()
            For intd = 0 To ltrans.Length - 1
                objCommand(intd).Transaction = ltrans(intd)
            Next

            '   ------- オブジェクトに格納されているデータを登録する ------
            For intd = 0 To ltrans.Length - 1
                ' Kept after the loop so that, if a failure occurs, the failing command's SQL can
                ' be copied to 実行SQL.
                objCommand1 = objCommand(intd)
                ' An empty layout number means a new layout.
                If obj転送設定.レイアウト番号 = "" Then
                    '   ------- レイアウト番号未設定　→  新規登録 ------
                    '       レイアウト番号取得
                    blnReturn = 新規レイアウト番号取得(intレコードカウント, objCommand1)
                    ' The number is filled in on the first pass, so later passes over other
                    ' transactions see it as set and take the delete-then-insert path with the
                    ' same number.
                    If blnReturn Then obj転送設定.レイアウト番号 = intレコードカウント.ToString
                Else
                    '   ------- レイアウト番号設定済み →  更新 ------
                    blnReturn = ホスト転送設定データ削除(obj転送設定.レイアウト番号, objCommand1)
                    ' Item rows are deleted only if the settings delete succeeded.
                    If blnReturn Then
                        blnReturn = ホスト転送項目データ削除(obj転送設定.レイアウト番号, objCommand1)
                    End If
                End If

                ' In delete mode nothing is inserted after the deletions.
                If bln削除 = False Then
                    '転送設定登録　レイアウト番号(番号)を登録する ▼
                    If blnReturn Then blnReturn = 転送設定データ登録(obj転送設定, objCommand1)

                    '項目 分ループ処理 ▼
                    If blnReturn Then
                        ' The item array must exist when inserting; an empty array (upper bound
                        ' -1) adds no item rows.
                        For intえらー = 0 To obj転送項目.GetUpperBound(0)
                            blnReturn = 転送項目データ登録(obj転送設定.レイアウト番号, _
                                        obj転送項目(intえらー), objCommand1)
                            ' SQL実行EX throws instead of returning False, so a failed insert
                            ' actually ends here through the Catch blocks.
                            If blnReturn = False Then Exit For
                        Next

                    End If

                End If
            Next
        Catch ex As MessageDialogErrorException
            ' An exception in any step, including opening the connection, skips the remaining
            ' steps and leads to a rollback below.
            exErr = ex
        Catch ex As Exception
            exErr = New ExceptionDbUpdate(ex.Message, ex)
        End Try

        If exErr IsNot Nothing Then
            発生例外 = exErr
            ' CommandText still holds the last SQL statement sent.
            If objCommand1 IsNot Nothing Then 実行SQL = objCommand1.CommandText
            blnReturn = False
        End If

        '   ------- コミット ------
        exErr = Nothing
        ' On success every transaction is committed; otherwise every one is rolled back, each one
        ' separately.
        Try
            If ltrans IsNot Nothing Then
                For intd = 0 To ltrans.Length - 1
                    If blnReturn Then
                        ltrans(intd).Commit()
                    Else
                        ltrans(intd).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            exErr = New ExceptionDbUpdate(ex.Message, ex)
        End Try

        ' A commit or rollback failure also makes the result False; 実行SQL is cleared because the
        ' error came from no single statement.
        If exErr IsNot Nothing Then
            発生例外 = exErr
            実行SQL = ""
            blnReturn = False
        End If


        '   ---- 後処理(クローズ処理等) -----
        If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)
        ' Commands, the connection and transactions are released whatever the outcome.
        If objCommand IsNot Nothing Then
            For intd = 0 To objCommand.Length - 1
                objCommand(intd).Dispose()
                objCommand(intd) = Nothing
            Next
            objCommand = Nothing
        End If
        If objCommand1 IsNot Nothing Then objCommand1.Dispose()
        objCommand1 = Nothing


        If ltrans IsNot Nothing Then
            For intd = 0 To ltrans.Length - 1
                ltrans(intd).Dispose()
                ltrans(intd) = Nothing
            Next
            ltrans = Nothing
        End If

        Return blnReturn
    End Function

    ''' <summary>
    ''' Either returns True or throws ExceptionDbUpdate, so callers that test the result never see
    ''' False; the row count is ignored, so a DELETE that matches no rows still counts as success.
    ''' </summary>
    Private Function SQL実行EX(ByVal strSql As String, _
                                    ByRef objCommand As DbCommand) As Boolean
        Dim exErr As ExceptionDbUpdate = Nothing

        Try
            objCommand.CommandText = strSql
            Dim lngRows As Integer = objCommand.ExecuteNonQuery() '更新件数

        Catch ex As Exception
            exErr = New ExceptionDbUpdate(ex.Message, ex)
        End Try

        If exErr IsNot Nothing Then
            Throw exErr
        End If

        Return True
    End Function
    ''' <summary>
    ''' Stores the first column of the first row in objValue; any error is rethrown as
    ''' ExceptionDbSelect.
    ''' </summary>
    Private Function データ抽出ScalarEX(ByVal strSql As String, _
                                        ByRef objValue As Object, _
                                        ByRef objCommand As DbCommand _
                                        ) As Boolean

        Dim exErr As ExceptionDbSelect = Nothing

        Try
            objCommand.CommandText = strSql
            objValue = objCommand.ExecuteScalar()

        Catch ex As Exception
            exErr = New ExceptionDbSelect(ex.Message, ex)
        End Try

        If exErr IsNot Nothing Then
            Throw exErr
        End If

        Return True
    End Function

    ''' <summary>
    ''' ホスト転送設定情報の内、最大のレイアウト番号の次の番号を取得する。
    ''' </summary>
    ''' <param name="intレイアウト番号">取得したレイアウト番号 [out]　該当データが無い場合は1</param>
    ''' <returns>処理結果(成否)　0:false、1:true</returns>
    Private Function 新規レイアウト番号取得(ByRef intレイアウト番号 As Int32, _
                            ByRef objCommand As DbCommand) As Boolean

        ' Next number = MAX(レイアウト番号) + 1, for example 8 when the highest is 7; an empty table
        ' yields DBNull, which gives 1. It runs on the transaction's command, so the read belongs
        ' to the same serializable transaction as the inserts.
        Dim blnReturn As Boolean = False
        Dim strSql As String = ""  '実行SQL
        Dim strWhere As String = ""

        '------------------------------
        'SQL文の生成
        '------------------------------
        'SELECT句
        strSql &= "SELECT"
        strSql &= " MAX(レイアウト番号)	AS MaxNo"
        'FROM句
        strSql &= " FROM"
        strSql &= " ホスト転送設定情報"

        ' The scalar result is left in mobjValue and tested immediately below.
        blnReturn = データ抽出ScalarEX(strSql, mobjValue, objCommand)
        If blnReturn Then
            ' MAX over no rows returns DBNull rather than Nothing, so that is the empty-table
            ' case.
            If mobjValue Is DBNull.Value Then
                'レコード無し
                '開始No.をセット
                intレイアウト番号 = 1
            Else
                'レコード有り
                '現在値をチェック
                intレイアウト番号 = CInt(mobjValue) + 1
            End If
        End If

        Return blnReturn
    End Function
    ''' <summary>
    ''' 登録処理
    ''' </summary>
    Private Function 転送設定データ登録(ByRef obj転送設定 As st転送設定, _
                    ByRef objCommand As DbCommand) As Boolean
        '------------------------------
        'データ登録処理を行う
        '------------------------------
        Dim blnReturn As Boolean = False
        Dim strSql As String = ""
        Dim intv As Int32 = 0
        Dim stre As String = ""
        Dim strs As String = ""
        Dim strd As String = ""
        Dim intIndex As Int32 = 0
        ' Passed to SqlSpaceToNULL for the text column; it is True only on SqlServer.
        Dim blnメモ有無 As Boolean = (AppGlobal.DB.Kind = DatabaseKind.SqlServer)
        ' Walks the item codes, writing one INSERT per code: 1 to 19, then 801 to 810, then 901
        ' and up until the election IDs run out.
        Do
            intv += 1
            stre = ""
            strs = ""
            strd = ""
            ' stre becomes DataI, strs becomes DataS and strd becomes DataD; all three are reset
            ' each time so columns not used by a code are written from "".
            Select Case intv
                Case 転送設定項目ID.レイアウト名
                    strs = obj転送設定.レイアウト名
                Case 転送設定項目ID.文字コード
                    stre = obj転送設定.文字コード
                Case 転送設定項目ID.BOM有無
                    stre = obj転送設定.BOM有無
                Case 転送設定項目ID.ファイル形式
                    stre = obj転送設定.ファイル形式
                Case 転送設定項目ID.転送ファイル
                    strs = obj転送設定.転送ファイル
                Case 転送設定項目ID.区分変換６_２
                    stre = obj転送設定.区分変換６_２
                Case 転送設定項目ID.補正登録分
                    stre = obj転送設定.補正登録分
                Case 転送設定項目ID.抽出形式
                    stre = obj転送設定.抽出形式
                Case 転送設定項目ID.選挙人台帳抽出条件
                    stre = obj転送設定.選挙人台帳抽出条件
                    If obj転送設定.選挙人台帳抽出条件日.Trim <> "" Then
                        ' Dates are turned into a database literal by To日付型文字列; a blank date
                        ' leaves strd empty.
                        strd = To日付型文字列(obj転送設定.選挙人台帳抽出条件日)
                    End If
                Case 転送設定項目ID.投票台帳抽出条件
                    stre = obj転送設定.投票台帳抽出条件
                    If obj転送設定.投票台帳抽出条件日.Trim <> "" Then
                        strd = To日付型文字列(obj転送設定.投票台帳抽出条件日)
                    End If
                Case 転送設定項目ID.執行日
                    If obj転送設定.執行日.Trim <> "" Then
                        strd = To日付型文字列(obj転送設定.執行日)
                    End If
                Case 転送設定項目ID.名簿区分
                    strs = obj転送設定.名簿区分
                Case 転送設定項目ID.裏抽出_１１条
                    stre = obj転送設定.裏抽出_１１条
                Case 転送設定項目ID.裏抽出_選挙人属性
                    stre = obj転送設定.裏抽出_選挙人属性
                Case 転送設定項目ID.裏抽出_２重登録
                    stre = obj転送設定.裏抽出_２重登録
                Case 転送設定項目ID.裏抽出_転出３ヶ月以前
                    stre = obj転送設定.裏抽出_転出３ヶ月以前
                Case 転送設定項目ID.名簿出力順で出力
                    stre = obj転送設定.名簿出力順で出力
                Case 転送設定項目ID.裏抽出_予備１
                    strs = obj転送設定.裏抽出_予備１
                Case 転送設定項目ID.裏抽出_メモ
                    strs = obj転送設定.裏抽出_メモ
                Case 転送設定項目ID.投票台帳抽出条件_投票状態_MIN To 転送設定項目ID.投票台帳抽出条件_投票状態_MAX
                    ' When the status array is Nothing, codes 801 to 810 are still inserted, with
                    ' an empty DataI.
                    If Not IsNothing(obj転送設定.投票台帳抽出条件投票状態) Then
                        ' Uses the same mapping as loading, code − 801 + 1, so the array needs at
                        ' least 11 elements.
                        stre = obj転送設定.投票台帳抽出条件投票状態(intv - 転送設定項目ID.投票台帳抽出条件_投票状態_MIN + 1)
                    End If
                Case Is >= 転送設定項目ID.選挙ID
                    ' 選挙ID must be an array; with two IDs, codes 901 and 902 are written, and the
                    ' loop exits at 903 before any insert.
                    If obj転送設定.選挙ID.Length <= intIndex Then Exit Do
                    stre = obj転送設定.選挙ID(intIndex)
                    intIndex += 1
            End Select
            strSql = ""
            strSql &= "INSERT INTO ホスト転送設定情報"
            strSql &= " ("
            strSql &= " レイアウト番号"
            strSql &= ",項目コード"
            strSql &= ",DataI"
            strSql &= ",DataS"
            strSql &= ",DataD"
            strSql &= ",UpdateTime"
            strSql &= ",UpdateUser"
            strSql &= ") VALUES ("
            ' Every value except DataS goes through SqlNumeric; the layout number must already be
            ' set, as it is by 転送設定登録.
            strSql &= " " & SqlNumeric(obj転送設定.レイアウト番号)
            strSql &= "," & SqlNumeric(intv.ToString)
            strSql &= "," & SqlNumeric(stre)
            strSql &= "," & SqlSpaceToNULL(strs, blnメモ有無)
            strSql &= "," & SqlNumeric(strd)

            strSql &= "," & SqlNumeric(ValueUpdateTime)
            strSql &= "," & SqlString(ValueUpdateUser, False)
            strSql &= ")"
            blnReturn = SQL実行EX(strSql, objCommand)
            If blnReturn = False Then
                Exit Do
            Else
                ' After code 19, intv is set to 800 so the next pass is 801; after 810 it is set
                ' to 900 so the next pass is 901, skipping the unused codes between.
                If intv = 転送設定項目ID.BOM有無 Then
                    intv = 転送設定項目ID.投票台帳抽出条件_投票状態_MIN - 1
                ElseIf intv = 転送設定項目ID.投票台帳抽出条件_投票状態_MAX Then
                    intv = 転送設定項目ID.選挙ID - 1
                End If
            End If
        Loop
        ' Reaches here only through Exit Do, either when the election IDs run out or after a False
        ' result.
        Return blnReturn
    End Function
    ''' <summary>
    ''' On SqlServer the conversion is done by CDB.To日付型; otherwise it returns a #-delimited literal
    ''' formatted "yyyy/MM/dd" by AppGlobal.Format.ToGG.
    ''' </summary>
    Private Function To日付型文字列(ByVal str日付文字列 As String) As String
        Dim strReturn As String = ""

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            strReturn = CDB.To日付型(str日付文字列)
        Else
            strReturn = "#" & (AppGlobal.Format.ToGG(str日付文字列, "yyyy/MM/dd")) & "#"
        End If

        Return strReturn
    End Function

    ''' <summary>
    ''' Inserts one item row; the item is passed ByVal, so it is a copy.
    ''' </summary>
    Private Function 転送項目データ登録(ByRef strレイアウト番号 As String, _
                    ByVal obj転送項目 As st転送項目, ByRef objCommand As DbCommand) As Boolean
        Dim strSql As String = ""
        Dim blnメモ有無 As Boolean

        blnメモ有無 = (AppGlobal.DB.Kind = DatabaseKind.SqlServer)

        strSql &= "INSERT INTO ホスト転送項目情報"
        strSql &= " ("
        strSql &= " レイアウト番号"
        strSql &= ",項目ID"
        strSql &= ",変換区分"
        strSql &= ",桁数"
        strSql &= ",選挙番号"
        strSql &= ",フィールド名"
        strSql &= ",フラグ"
        strSql &= ",フラグON値"
        strSql &= ",フラグOFF値"

        strSql &= ",UpdateTime"
        strSql &= ",UpdateUser"
        strSql &= ") VALUES ("
        ' The layout number is inserted without SqlNumeric, so it must be numeric text.
        strSql &= " " & strレイアウト番号
        strSql &= "," & SqlNumeric(obj転送項目.項目ID)
        ' 変換区分 always passes False to SqlSpaceToNULL, while the other text columns pass blnメモ有無.
        strSql &= "," & SqlSpaceToNULL(obj転送項目.変換区分, False)
        strSql &= "," & SqlNumeric(obj転送項目.桁数)
        strSql &= "," & SqlNumeric(obj転送項目.選挙番号)
        strSql &= "," & SqlSpaceToNULL(obj転送項目.フィールド名, blnメモ有無)
        strSql &= "," & SqlSpaceToNULL(obj転送項目.フラグ, blnメモ有無)
        strSql &= "," & SqlSpaceToNULL(obj転送項目.フラグON値, blnメモ有無)
        strSql &= "," & SqlSpaceToNULL(obj転送項目.フラグOFF値, blnメモ有無)

        strSql &= "," & SqlNumeric(ValueUpdateTime)
        strSql &= "," & SqlString(ValueUpdateUser, False)
        strSql &= ")"

        Return SQL実行EX(strSql, objCommand)

    End Function
    ''' <summary>
    ''' Removes every settings row of the layout, including its status and election-ID rows.
    ''' </summary>
    Private Function ホスト転送設定データ削除(ByVal strレイアウト番号 As String, _
                        ByRef objCommand As DbCommand) As Boolean

        Dim blnReturn As Boolean = False
        Dim strSql As String = ""

        strSql &= "DELETE FROM ホスト転送設定情報"
        strSql &= " WHERE"

        strSql &= " レイアウト番号 = " & strレイアウト番号

        blnReturn = SQL実行EX(strSql, objCommand)

        Return blnReturn
    End Function
    ''' <summary>
    ''' Removes every item row of the layout.
    ''' </summary>
    Private Function ホスト転送項目データ削除(ByVal strレイアウト番号 As String, _
                        ByRef objCommand As DbCommand) As Boolean

        Dim blnReturn As Boolean = False
        Dim strSql As String = ""

        strSql &= "DELETE FROM ホスト転送項目情報"
        strSql &= " WHERE レイアウト番号 = " & strレイアウト番号

        blnReturn = SQL実行EX(strSql, objCommand)

        Return blnReturn
    End Function
    ''' <summary>
    ''' Passes the caller's SQL and a fixed argument of 300 to データ抽出C; the reader is returned
    ''' through objDR.
    ''' </summary>
    Friend Function 転送データ抽出(ByVal strSql As String, ByRef objDR As System.Data.Common.DbDataReader) As Boolean
        Dim blnExecuted As Boolean = False '排他制御用

        blnExecuted = データ抽出C(strSql, objDR, 300)

        Return blnExecuted
    End Function
    Friend Function 転送抽出データ取得(ByRef objDR As System.Data.Common.DbDataRecord) As Boolean
        Dim intIndex As Int32 = -1
        Dim strレイアウト番号ループ As String
        Dim strレイアウト番号前回 As String = ""
        Dim intID項目 As Int32
        Dim stri As String
        Dim strs As String
        Dim blnExist As Boolean

        ' Each Read moves mobjDR to its next row, and the loop runs until the reader has no rows
        ' left, so the reader is fully consumed.
        With mobjDR
            While .Read
                strレイアウト番号ループ = NullToSpace(objDR("レイアウト番号")).ToString
                intID項目 = objDR("項目コード")
                stri = NullToSpace(objDR("DataI")).ToString
                strs = NullToSpace(objDR("DataS")).ToString

                If strレイアウト番号ループ <> strレイアウト番号前回 Then
                    intIndex += 1

                    strレイアウト番号前回 = strレイアウト番号ループ

                End If

            End While
        End With

        Return blnExist
    End Function
    ''' <summary>コンストラクタ</summary>
    Public Sub New(ByRef objAdoDB As CDB)
        MyBase.New(objAdoDB)
        ' Starting with empty arrays instead of Nothing lets the count properties return 0, and
        ' lets the UBound-based append work before any search.
        mobj転送設定 = New st転送設定() {}
        mobj転送項目 = New st転送項目() {}
    End Sub
End Class
