' Lists voters on the selected election's roll whose recorded destination (flag-set mode) or
' previous address (query/answer mode) lies in a chosen prefecture or city, and in flag-set mode
' registers a reason-32 movement row for the voters the operator checks. Load fills the election,
' prefecture and city combos and the reason tables in a fixed order. Choosing a city builds an SQL
' with one joined movement subquery per removal reason plus the move-out reason, caches the result
' in mdtb該当者, and fills dgv対象者 from a sorted DataTable.Select. Date limits only re-filter that
' cached table, and mobj検索条件 carries the mode, SQL and filter between handlers so the grid can be
' reloaded after an update. CSV output writes the visible grid columns and then prints the same
' rows through a copied MDB template, and Option Compare Text makes the file's string comparisons
' case-insensitive.
Option Compare Text

Public Class 情報修正_二重登録一括
    ''' <summary>
    ''' Caps how many entries the prefecture and city drop-downs show before they scroll; 画面初期化
    ''' applies it to both combos.
    ''' </summary>
    Const mintMaxDropDownItems As Integer = 44

    '異動事由種別
    Const mstr異動事由種別_住基 As String = "0"
    ''' <summary>
    ''' Values matched against 異動事由種別 in 選挙人異動情報: the move-out join uses 住基, and each removal-reason
    ''' join uses 選管.
    ''' </summary>
    Const mstr異動事由種別_選管 As String = "1"

    '異動事由コード
    Const mstr異動事由コード_県外転出 As String = "12"
    ''' <summary>
    ''' 該当者情報取得 picks 13 when the chosen prefecture equals the first two digits of LocalCode and 12
    ''' otherwise; the picked code also names the 異動日/異動届出日 columns read later.
    ''' </summary>
    Const mstr異動事由コード_県内転出 As String = "13"

    '---【 通常選挙 】-----
    Const mstr異動事由コード_１１条 As String = "21"
    ''' <summary>
    ''' Together with １１条, these are the removal reasons 抹消異動事由情報設定 keeps for the ordinary roll;
    ''' each becomes one joined subquery and one 異動事由コードNN column in 取得Sql.
    ''' </summary>
    Const mstr異動事由コード_誤載 As String = "31"
    ''' <summary>
    ''' Has the value 32, the same reason code that 選挙人異動情登録SQL inserts for checked voters.
    ''' </summary>
    Const mstr異動事由コード_新住所地 As String = "32"
    Const mstr異動事由コード_４ヶ月抹消 As String = "33"
    '---【 国民投票 】-----
    Const mstr異動事由コード_４条 As String = "21"
    ''' <summary>
    ''' ４条 shares 21 with １１条, and 他市登録 shares 32 with 新住所地, so both roll kinds end up matching the
    ''' same four codes and only the names differ.
    ''' </summary>
    Const mstr異動事由コード_他市登録 As String = "32"
    '------------------------

    Const mstrALL As String = "ALL"     '自治体コンボ全選択用文字列

    Private mdtb都道府県 As DataTable = Nothing     '都道府県抽出用データテーブル
    Private mdtb市区町村 As DataTable = Nothing     '市区町村抽出用データテーブル
    ''' <summary>
    ''' Result of the last condition query; the date-limit and limit-release modes only re-filter
    ''' this table, and 更新後再検索 refills it from the stored SQL.
    ''' </summary>
    Private mdtb該当者 As DataTable = Nothing

    ''' <summary>
    ''' 検索条件
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure st検索条件
        ''' <summary>
        ''' 該当者一覧クリア and 該当者一覧表示 switch the visible columns on this value, and 取得Sql switches the
        ''' WHERE clause on it.
        ''' </summary>
        Dim int処理区分 As idx処理区分
        Dim int検索モード As enm該当者検索モード
        ''' <summary>
        ''' Two-digit prefecture code cut from the front of the prefecture combo text.
        ''' </summary>
        Dim str都道府県コード As String
        ''' <summary>
        ''' Five-digit city code, or ALL when the first city entry is chosen, because Left of ALL to
        ''' five characters returns ALL unchanged; 取得Sql then ranges over the whole prefecture.
        ''' </summary>
        Dim str異動先自治体コード As String
        ''' <summary>
        ''' Each date bound stays at Date's default value when its text box is blank; 日付制限SQL and
        ''' Is異動届出日制限あり treat that default as no bound.
        ''' </summary>
        Dim dat異動日From As Date
        Dim dat異動日To As Date
        Dim dat異動届出日From As Date
        Dim dat異動届出日To As Date
        ''' <summary>
        ''' Kept so 更新後再検索 can rerun the same query after an update without reading the screen
        ''' again.
        ''' </summary>
        Dim str条件検索SQL As String
        ''' <summary>
        ''' DataTable.Select filter over mdtb該当者; an empty string selects every row.
        ''' </summary>
        Dim strフィルター As String

        ''' <summary>
        ''' True when either filing-date bound is set; comparing a Date with Nothing compares it
        ''' with Date's default value.
        ''' </summary>
        Function Is異動届出日制限あり() As Boolean
            If CDate(Me.dat異動届出日From) = Nothing AndAlso _
                CDate(Me.dat異動届出日To) = Nothing Then
                Return False
            End If
            Return True
        End Function
    End Structure
    ''' <summary>
    ''' Shared by the combo, button and update handlers; several handlers replace it with a fresh
    ''' instance so an earlier SQL and filter are dropped.
    ''' </summary>
    Private mobj検索条件 As New st検索条件

    ''' <summary>
    ''' Holds every reason row read by 選管異動事由取得 whose ID ends in 1, in ID and priority order;
    ''' 抹消異動事由情報設定 draws on it.
    ''' </summary>
    Private mobj異動事由マスタ() As st異動事由マスタ
    ''' <summary>
    ''' Removal reasons for the current roll kind, rebuilt on each election change; their order
    ''' decides the join order in 取得Sql and which reason 最優先抹消異動事由 reports first.
    ''' </summary>
    Private mobj抹消異動事由情報() As st異動事由マスタ

    ''' <summary>
    ''' Set by a condition search and reused by later date filters and by the grid fill, so it must
    ''' not change between a search and its date limits.
    ''' </summary>
    Private mstr転出異動事由コード As String       'フラグセット時の転出先異動事由

    '抽出SQLでの異動事由コードの名称（共通部分）
    Const mstr異動事由コード抽出列名共通部 As String = "異動事由コード"
    ''' <summary>
    ''' 異動データJoin appends a reason code to these prefixes, so 異動日 plus 13 gives the alias 異動日13 that
    ''' 該当者一覧表示 and 日付制限SQL read.
    ''' </summary>
    Const mstr異動日抽出列名共通部 As String = "異動日"
    Const mstr異動届出日抽出列名共通部 As String = "異動届出日"

    '区割重複者削除処理用
    Private mMstConstituency As Constituency

    ''' <summary>
    ''' Releases the two lookup tables filled by 自治体情報取得 when the form closes.
    ''' </summary>
    Private Sub 情報修正_二重登録一括_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not mdtb都道府県 Is Nothing Then
            mdtb都道府県.Dispose()
            mdtb都道府県 = Nothing
        End If
        If Not mdtb市区町村 Is Nothing Then
            mdtb市区町村.Dispose()
            mdtb市区町村 = Nothing
        End If
    End Sub

    Private Sub 情報修正_二重登録一括_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '共通部分の初期処理
        Me.InitializeErrorBox(Me, AppGlobal.System)
        '画面の初期化
        画面初期化()
    End Sub
    ''' <summary>
    ''' Runs the setup steps in a fixed order: election dates, municipalities, movement reasons,
    ''' then constituency data. Each step runs only if all earlier steps succeeded, and any failure
    ''' disables the selection combos.
    ''' </summary>
    Private Sub 画面初期化()
        Dim struError As New stエラー情報

        ' Stores the grid's design height, which 日付制限パネル表示 uses to grow and shrink the grid around
        ' the date panel.
        dgv対象者.Tag = dgv対象者.Height
        '日 付 制 限 パネル表示
        Me.日付制限パネル表示(enm日付制限パネル状態.非表示)

        Me.txt異動日From.Text = ""       'idx日付制限パネル状態.非表示 ではロストフォーカスイベントが発生しない
        Me.txt異動日To.Text = ""       'idx日付制限パネル状態.非表示 ではロストフォーカスイベントが発生しない
        Me.txt異動届出日From.Text = ""       'idx日付制限パネル状態.非表示 ではロストフォーカスイベントが発生しない
        Me.txt異動届出日To.Text = ""       'idx日付制限パネル状態.非表示 ではロストフォーカスイベントが発生しない

        Me.cmb執行日.Items.Clear()
        Me.cmb都道府県.Items.Clear()
        Me.cmb都道府県.MaxDropDownItems = mintMaxDropDownItems
        Me.cmb市区町村.Items.Clear()
        Me.cmb市区町村.MaxDropDownItems = mintMaxDropDownItems

        '執行日
        struError = 執行日コンボ設定()
        If struError.Isエラー Then
            ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx, struError.strSql)
        End If

        '都道府県・市区町村
        If Not struError.Isエラー Then
            struError = 自治体情報取得()
            If struError.Isエラー Then
                ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx, struError.strSql)
            End If
            ' The prefecture table stays Nothing when KEN_add2 returned no rows, and the
            ' prefecture combo is then left empty.
            If Not IsNothing(mdtb都道府県) Then
                都道府県コンボ設定()
            End If
        End If

        If Not struError.Isエラー Then
            '選管異動事由情報抽出
            struError = 選管異動事由取得()
            If struError.Isエラー Then
                ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx, struError.strSql)
            End If
        End If
        '区割り情報の取得
        If Not struError.Isエラー Then
            struError = 区割り情報取得()
            If struError.Isエラー Then
                ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx, struError.strSql)
            End If
        End If


        If Not struError.Isエラー Then
            With Me.cmb執行日
                ' The combo was disabled while it was filled, so its handler ignored those
                ' changes; going to -1 first and then to 0 after enabling makes sure the handler
                ' runs for the newest election and loads the removal reasons.
                .SelectedIndex = -1
                .Enabled = True
                .SelectedIndex = 0
            End With
        Else
            Me.cmb執行日.Enabled = False
            Me.cmb処理区分.Enabled = False
            Me.cmb都道府県.Enabled = False
            Me.cmb市区町村.Enabled = False
        End If
        ' Starts in flag-set mode so 該当者一覧クリア lays out the flag-set columns before any mode is
        ' chosen.
        Me.mobj検索条件 = New st検索条件
        Me.mobj検索条件.int処理区分 = idx処理区分.フラグセット
        Me.該当者一覧クリア(Me.mobj検索条件)
    End Sub

    ''' <summary>
    ''' Fills the election combo with one entry per distinct election date and roll kind for the
    ''' running system kind, newest first. Each entry shows the formatted date padded to 12
    ''' characters followed by the roll kind name, and the roll kind is its key.
    ''' </summary>
    Private Function 執行日コンボ設定() As stエラー情報
        Dim struError As New stエラー情報
        Dim strSQL As String = ""
        Dim dtb執行日 As DataTable = Nothing            '執行日抽出データテーブル
        Dim objItem As New Cコンボアイテム    '執行日選択コンボデータ
        Dim strDataName As String
        Dim strdatakey As String
        Dim intIDX As Integer
        Dim strDayWK As String
        Dim strSenkyoKbnFilter As String = ""

        Me.cmb執行日.DataSource = Nothing
        Me.cmb執行日.Items.Clear()

        'フィルター用区分を取得
        Select Case AppGlobal.System.SystemData
            Case SystemDataKind.一般
                strSenkyoKbnFilter = Me.GetSqlStringValue(ElectionListKind.通常.ToString("d"))
            Case SystemDataKind.農業委員会
                strSenkyoKbnFilter = Me.GetSqlStringValue(ElectionListKind.農業委員会.ToString("d"))
            Case SystemDataKind.海区
                strSenkyoKbnFilter = Me.GetSqlStringValue(ElectionListKind.海区.ToString("d"))
            Case SystemDataKind.財産区
                strSenkyoKbnFilter = Me.GetSqlStringValue(ElectionListKind.財産区.ToString("d"))
            Case SystemDataKind.土地改良区
                strSenkyoKbnFilter = Me.GetSqlStringValue(ElectionListKind.土地改良区.ToString("d"))
        End Select

        Try
            strSQL = "SELECT DISTINCT"
            strSQL &= " s.執行日"
            strSQL &= ",m.名簿区分"
            strSQL &= ",m.名簿区分名"
            strSQL &= " FROM 選挙情報 AS s"
            strSQL &= " INNER JOIN"
            strSQL &= "(SELECT"
            strSQL &= " ss.c_key AS 選挙種別"
            strSQL &= ",ss.c_swk AS 名簿区分"
            strSQL &= ",mk.c_data AS 名簿区分名"
            strSQL &= " FROM 選挙種別マスタ AS ss "
            strSQL &= " INNER JOIN 名簿区分マスタ AS mk"
            strSQL &= " ON ss.c_swk = mk.c_key"
            strSQL &= " WHERE mk.c_key IN (" & strSenkyoKbnFilter & ")"  'System情報から区分条件設定要
            strSQL &= " ) AS m"
            strSQL &= " ON s.選挙種別 = m.選挙種別"
            strSQL &= " ORDER BY 執行日 DESC,名簿区分"
            dtb執行日 = AppGlobal.DB.GetDataTable(strSQL)

            For intIDX = 0 To dtb執行日.Rows.Count - 1
                strDataName = AppGlobal.Format.ToJP(dtb執行日.Rows(intIDX)("執行日"))
                strDayWK = dtb執行日.Rows(intIDX)("名簿区分名").ToString
                ' The fixed 12-character width lets 選択執行日 and cmd通知書_Click recover the date by
                ' cutting the text at a fixed position.
                strDataName = strDataName.PadRight(12, " "c) & strDayWK
                strdatakey = dtb執行日.Rows(intIDX)("名簿区分").ToString

                objItem.アイテム追加(strDataName, strdatakey, False)
            Next

            ' An empty result is reported as an error, and that error stops the remaining steps of
            ' 画面初期化.
            If dtb執行日.Rows.Count = 0 Then
                With struError
                    .Isエラー = True
                    .strメッセージ = "選挙が登録されていません。"
                End With
                Exit Try
            Else
                ' The combo stays disabled while items are added, so cmb執行日_SelectedIndexChanged
                ' skips the intermediate selections.
                Me.cmb執行日.Enabled = False
                objItem.コンボ設定(Me.cmb執行日)
            End If
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "執行日データの取得でエラーが発生しました。"
                .objEx = ex
                .strSql = strSQL
            End With
        End Try
        If Not dtb執行日 Is Nothing Then
            dtb執行日.Dispose()
            dtb執行日 = Nothing
        End If
        Return struError
    End Function

    ''' <summary>
    ''' Adds one "code:name" entry per distinct prefecture, padding the code to two digits so a code
    ''' read as 1 still shows as 01.
    ''' </summary>
    Private Sub 都道府県コンボ設定()
        Dim strCode As String = ""
        Dim strName As String = ""

        For intIDX As Integer = 0 To Me.mdtb都道府県.Rows.Count - 1
            Dim dtr都道府県 As DataRow = Me.mdtb都道府県.Rows(intIDX)
            strCode = Me.GetString(dtr都道府県(idx都道府県.都道府県コード), String.Empty).PadLeft(2, "0"c)
            strName = Me.GetString(dtr都道府県(idx都道府県.都道府県名), String.Empty)
            Me.cmb都道府県.Items.Add(strCode & ":" & strName)
        Next
    End Sub

    ''' <summary>
    ''' Refills the city combo for a two-character prefecture code, with ALL first and then each
    ''' KEN_add2 row whose code starts with it; a blank code leaves the combo empty. The result grid
    ''' is cleared afterwards because its rows no longer match the prefecture.
    ''' </summary>
    Private Sub 市区町村コンボ設定(ByVal str都道府県コード As String)
        '市区町村コンボ設定
        Dim strCode As String = ""
        Dim strName As String = ""
        Dim str表記 As String = ""
        Dim dtr市区町村() As DataRow
        Dim intIDX As Integer

        Me.cmb市区町村.Items.Clear()

        '以下のＩＦで「ALL」を設定
        If str都道府県コード.Trim <> "" Then
            Me.cmb市区町村.Items.Add(mstrALL)

            ' DataTable expressions count SUBSTRING positions from 1, so this compares the first
            ' two characters of each city code with the prefecture code.
            dtr市区町村 = Me.mdtb市区町村.Select("SUBSTRING([自治体コード],1,2) = '" & str都道府県コード & "'")

            '以降の自治体を設定
            For intIDX = 0 To dtr市区町村.Length - 1
                With dtr市区町村(intIDX)
                    strCode = Me.GetString(.Item(idx市区町村.自治体コード), String.Empty)
                    strName = Me.GetString(.Item(idx市区町村.市区町村名), String.Empty)
                End With
                Me.cmb市区町村.Items.Add(strCode & ":" & strName)
            Next
        End If

        Me.mobj検索条件 = New st検索条件
        Me.mobj検索条件.int処理区分 = CType(cmb処理区分.SelectedIndex, idx処理区分)
        Me.該当者一覧クリア(Me.mobj検索条件)
    End Sub
    ''' <summary>
    ''' Column positions of mdtb都道府県, matching the column order given to ToTable in 自治体情報取得.
    ''' </summary>
    Private Enum idx都道府県
        都道府県コード
        都道府県名
    End Enum
    ''' <summary>
    ''' Column positions of mdtb市区町村, matching the SELECT order in 自治体情報取得.
    ''' </summary>
    Private Enum idx市区町村
        自治体コード
        市区町村名
        都道府県名
        都道府県コード
    End Enum
    ''' <summary>
    ''' Loads every KEN_add2 municipality into mdtb市区町村, then derives mdtb都道府県 from it as the
    ''' distinct code and name pairs sorted by code.
    ''' </summary>
    Private Function 自治体情報取得() As stエラー情報
        Dim struError As New stエラー情報
        Dim strSQL As String = String.Empty
        Dim dtb都道府県用データテーブル As DataTable = Nothing

        'KEN_add2より自治体抽出
        strSQL = "SELECT"
        strSQL &= " [h1] AS [自治体コード]"
        strSQL &= ",[h2] AS [市区町村名]"
        strSQL &= ",[h7] AS [都道府県名]"
        ' SQL Server takes the first two characters of the code with SUBSTRING and the other
        ' engines take them with LEFT; the result is the prefecture code.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            strSQL &= ",SUBSTRING(h1,1,2)"
        Else
            strSQL &= ",LEFT(h1,2) "
        End If
        strSQL &= " AS [都道府県コード]"
        strSQL &= " FROM KEN_add2"
        strSQL &= " ORDER BY 1"
        Try
            Me.mdtb市区町村 = AppGlobal.DB.GetDataTable(strSQL)
            If Me.mdtb市区町村.Rows.Count > 0 Then
                'データビューに変換
                Dim データビュー As New DataView(mdtb市区町村)

                '対象となる列でソートする
                With データビュー
                    .Sort = "都道府県コード ASC"
                    ' Passing True to ToTable keeps only distinct pairs, so each prefecture
                    ' appears once.
                    Me.mdtb都道府県 = .ToTable(True, "都道府県コード", "都道府県名")
                End With

            End If
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "自治体情報の取得でエラーが発生しました。"
                .objEx = ex
                .strSql = strSQL
            End With
        Finally
            If Not dtb都道府県用データテーブル Is Nothing Then
                dtb都道府県用データテーブル.Dispose()
                dtb都道府県用データテーブル = Nothing
            End If
        End Try

        Return struError
    End Function

    ''' <summary>
    ''' Reads the movement-reason master joined to its short names and keeps only rows whose ID ends
    ''' in 1, taking each kept row's roll kind from the fourth character of its ID.
    ''' </summary>
    Private Function 選管異動事由取得() As stエラー情報
        Dim struError As New stエラー情報
        Dim strSQL As String = ""
        Dim dtb選管異動事由 As DataTable = Nothing
        Dim intROW As Integer
        Dim int連番 As Integer
        Dim str異動事由 As String       'SQL抽出用の異動事由列名

        '選管異動事由情報取得SQL
        Try
            strSQL = "SELECT DISTINCT"
            strSQL &= " i.ID"
            strSQL &= ",i.CodeI AS 異動事由コード"
            strSQL &= ",i.DataI AS 優先順"
            strSQL &= ",i.DataS AS 異動事由名"
            strSQL &= ",t.DataS AS 異動事由短縮名"
            strSQL &= " FROM 異動事由マスタ As i"
            strSQL &= " LEFT JOIN 異動事由短縮マスタ AS t"
            ' The LEFT JOIN keeps reasons that have no short-name row.
            strSQL &= " ON t.CodeS = i.ID AND t.CodeI = i.CodeI"

            ' Ordering by ID and then by the priority column fixes the order in which 最優先抹消異動事由
            ' later tests the reasons.
            strSQL &= " ORDER BY i.ID,i.DataI"

            dtb選管異動事由 = AppGlobal.DB.GetDataTable(strSQL)

            'データを格納するstruct配列の領域を設定
            intROW = -1

            For int連番 = 0 To dtb選管異動事由.Rows.Count - 1
                str異動事由 = Me.GetString(dtb選管異動事由.Rows(int連番).Item("ID"))

                If str異動事由.EndsWith("1") Then
                    intROW += 1
                    ' The array grows by one element per kept row and stays Nothing if no row
                    ' qualifies.
                    ReDim Preserve mobj異動事由マスタ(intROW)
                    ' Substring(3, 1) is the fourth character; an ID shorter than four characters
                    ' raises, and the catch reports it as a read error.
                    mobj異動事由マスタ(intROW).名簿区分 = str異動事由.Substring(3, 1)
                    mobj異動事由マスタ(intROW).異動事由コード = Me.GetString(dtb選管異動事由.Rows(int連番).Item(mstr異動事由コード抽出列名共通部))
                    mobj異動事由マスタ(intROW).異動事由名 = Me.GetString(dtb選管異動事由.Rows(int連番).Item("異動事由名"))
                    mobj異動事由マスタ(intROW).異動事由短縮名 = Me.GetString(dtb選管異動事由.Rows(int連番).Item("異動事由短縮名"))
                End If
            Next
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "異動事由データの取得でエラーが発生しました。"
                .objEx = ex
                .strSql = strSQL
            End With
        End Try

        If Not dtb選管異動事由 Is Nothing Then
            dtb選管異動事由.Dispose()
            dtb選管異動事由 = Nothing
        End If
        Return struError
    End Function

    Private Sub cmb都道府県_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb都道府県.SelectedIndexChanged
        ' Passes the first two characters of a "code:name" entry; PadRight keeps Substring from
        ' failing on short text, so an empty text gives a blank code and an empty city list.
        Dim str都道府県コード As String = Me.cmb都道府県.Text
        市区町村コンボ設定(str都道府県コード.PadRight(2, " "c).Substring(0, 2))
    End Sub

    ''' <summary>
    ''' 市区町村コンボセレクトチェンジ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmb市区町村_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb市区町村.SelectedIndexChanged

        ' In flag-set mode a new city disables the limit button and hides the date panel; a search
        ' with results enables the button again.
        If Me.cmb処理区分.SelectedIndex = idx処理区分.フラグセット Then
            Me.日付制限パネル表示(enm日付制限パネル状態.表示_日付欄非表示_制限ボタン無効)
        End If

        ' Elsewhere the city combo is cleared by setting its index to -1, which lands here, and
        ' the search is skipped in that case.
        If Me.cmb市区町村.SelectedIndex >= 0 Then
            '該当者情報（条件検索）検索表示処理
            Me.該当者検索(enm該当者検索モード.条件検索)
        End If

    End Sub

    Private Sub cmd再表示_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd再表示.Click
        ' Applies the panel's dates to the cached result without querying the database again.
        Me.該当者検索(enm該当者検索モード.日付制限)
    End Sub

    ''' <summary>
    ''' 条件検索 queries the database, 日付制限 and 日付制限解除 only change the filter on mdtb該当者, and 更新後再検索
    ''' reruns the stored SQL.
    ''' </summary>
    Private Enum enm該当者検索モード
        条件検索
        日付制限
        日付制限解除
        更新後再検索
    End Enum

    ''' <summary>
    ''' Checks input as the mode needs, fetches rows and redraws the grid. The grid is cleared
    ''' before the fetch, so an empty or failed search leaves it empty with update and CSV disabled.
    ''' </summary>
    Private Sub 該当者検索(ByVal int検索モード As enm該当者検索モード)
        Dim blnOK As Boolean
        Dim dtr該当者配列() As DataRow = Nothing
        Dim struError As New stエラー情報
        Dim strMessage As String = ""

        Select Case int検索モード
            Case enm該当者検索モード.条件検索
                ' A condition search starts from fresh criteria, which drops any earlier date
                ' filter and stored SQL.
                Me.mobj検索条件 = New st検索条件
                blnOK = Me.画面入力チェック(Me.mobj検索条件)
            Case enm該当者検索モード.日付制限
                ' A date limit keeps the existing criteria, including the stored SQL and move-out
                ' code, and only reads the date boxes again.
                blnOK = Me.画面入力チェック(Me.mobj検索条件)
            Case Else
                ' Filter release and the reload after an update use the stored criteria as they
                ' stand.
                blnOK = True

        End Select
        ' The mode is recorded before the OK check, so it changes even when the check fails.
        Me.mobj検索条件.int検索モード = int検索モード

        If Not blnOK Then
            Exit Sub
        End If

        Me.該当者一覧クリア(Me.mobj検索条件)
        Cursor.Current = Cursors.WaitCursor
        ' Refresh repaints the cleared grid before the query, which may be slow.
        Me.Refresh()

        '該当者情報取得
        struError = Me.該当者情報取得(Me.mobj検索条件, dtr該当者配列)

        If Not struError.Isエラー Then
            If dtr該当者配列.Count = 0 Then
                strMessage = "指定条件の該当者が見つかりませんでした。"
                ' Only a condition search with no hits disables the limit button; an empty
                ' date-limited result keeps the button on so the limit can be removed.
                If int検索モード = enm該当者検索モード.条件検索 Then
                    Me.cmd日付制限.Enabled = False
                End If
            Else
                '該当者一覧表示
                Me.該当者一覧表示(Me.mobj検索条件, dtr該当者配列)
                Me.cmd日付制限.Enabled = True
                Me.lbl該当件数.Text = dtr該当者配列.Count.ToString & "件"
                Me.cmd更新.Enabled = True
                Me.cmdＣＳＶ出力.Enabled = True
            End If
        End If

        Cursor.Current = Cursors.Default

        If struError.Isエラー Then
            ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx, struError.strSql)
        Else
            If strMessage <> "" Then
                ShowInformationBox(Me, strMessage)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the screen's mode, prefecture, city and date limits into the criteria. On the first
    ''' problem it shows a message, focuses the offending control and returns False.
    ''' </summary>
    Private Function 画面入力チェック(ByRef obj検索条件 As st検索条件) As Boolean
        Dim boolリターン As Boolean = True
        Dim objControl As Control = Nothing
        Dim strBasyo As String = ""

        '処理区分
        obj検索条件.int処理区分 = CType(Me.cmb処理区分.SelectedIndex, idx処理区分)
        ' With nothing chosen, SelectedIndex -1 casts to -1, and no idx処理区分 member has that value.
        If obj検索条件.int処理区分 = -1 Then
            strBasyo = "処理区分を選択してください。"
            objControl = Me.cmb処理区分
            GoTo Error_End
        End If

        '入力チェック（都道府県、市区町村未指定チェック）
        With Me.cmb都道府県
            If .SelectedIndex < 0 Then
                strBasyo = "都道府県を指定してください。"
                objControl = cmb都道府県
                GoTo Error_End
            End If
        End With
        With Me.cmb市区町村
            If .SelectedIndex < 0 Then
                strBasyo = "市区町村を指定してください。"
                objControl = cmb市区町村
                GoTo Error_End
            Else
                ' Left cuts the codes from entries of the form "code:name", and the ALL entry
                ' passes through unchanged.
                obj検索条件.str都道府県コード = Microsoft.VisualBasic.Left(cmb都道府県.Text, 2)
                obj検索条件.str異動先自治体コード = Microsoft.VisualBasic.Left(cmb市区町村.Text, 5)

                '入力チェック（日付制限欄入力値チェック）
                objControl = Me.日付制限入力値取得(obj検索条件)
            End If
        End With
        If Not IsNothing(objControl) Then
            strBasyo = "日付として使用できない値が入力されています。"
            GoTo Error_End
        End If

' Every failure jumps here with a message and a control set; when there is no message, the check
' passes.
Error_End:
        If strBasyo <> "" Then
            boolリターン = False
            ShowInformationBox(Me, strBasyo)
            objControl.Focus()
        End If

        Return boolリターン
    End Function

    ''' <summary>
    ''' Reads the four date boxes only while the date panel is visible; blank boxes reset to the
    ''' default value, which means no bound. Checking stops at the first box that does not parse.
    ''' With the panel hidden the criteria keep their earlier values.
    ''' </summary>
    Private Function 日付制限入力値取得(ByRef obj検索条件 As st検索条件) As Control
        Dim objErrHit As Control = Nothing

        If Me.pnl日付制限.Visible() Then
            obj検索条件.dat異動日From = Nothing
            obj検索条件.dat異動日To = Nothing
            obj検索条件.dat異動届出日From = Nothing
            obj検索条件.dat異動届出日To = Nothing

            If objErrHit Is Nothing AndAlso Me.txt異動日From.Text.Trim <> "" Then
                With Me.txt異動日From
                    If Not AppGlobal.Format.TryParseDate(.Text, obj検索条件.dat異動日From) Then
                        objErrHit = Me.txt異動日From
                    End If
                End With
            End If
            If objErrHit Is Nothing AndAlso Me.txt異動日To.Text.Trim <> "" Then
                With Me.txt異動日To
                    If Not AppGlobal.Format.TryParseDate(.Text, obj検索条件.dat異動日To) Then
                        objErrHit = Me.txt異動日To
                    End If
                End With
            End If
            If objErrHit Is Nothing AndAlso Me.txt異動届出日From.Text.Trim <> "" Then
                With Me.txt異動届出日From
                    If Not AppGlobal.Format.TryParseDate(.Text, obj検索条件.dat異動届出日From) Then
                        objErrHit = Me.txt異動届出日From
                    End If
                End With
            End If
            If objErrHit Is Nothing AndAlso Me.txt異動届出日To.Text.Trim <> "" Then
                With Me.txt異動届出日To
                    If Not AppGlobal.Format.TryParseDate(.Text, obj検索条件.dat異動届出日To) Then
                        objErrHit = Me.txt異動届出日To
                    End If
                End With
            End If

        End If

        Return objErrHit
    End Function

    ''' <summary>
    ''' Runs or reuses the query according to the mode, then returns the rows that match the current
    ''' filter, sorted by polling district, book, page and line.
    ''' </summary>
    Private Function 該当者情報取得(ByRef obj検索条件 As st検索条件, _
         ByRef dtr該当者配列() As DataRow) As stエラー情報
        Dim struError As New stエラー情報

        Dim strDataName As String = String.Empty

        Try
            Select Case obj検索条件.int検索モード
                Case enm該当者検索モード.条件検索
                    '転出先異動事由の選択
                    If obj検索条件.str都道府県コード = AppGlobal.System.LocalCode.Substring(0, 2) Then
                        '同一都道府県への異動
                        Me.mstr転出異動事由コード = mstr異動事由コード_県内転出
                    Else
                        '他道府県への異動
                        Me.mstr転出異動事由コード = mstr異動事由コード_県外転出
                    End If

                    obj検索条件.str条件検索SQL = 取得Sql(obj検索条件)
                    Me.mdtb該当者 = AppGlobal.DB.GetDataTable(obj検索条件.str条件検索SQL)
                Case Is = enm該当者検索モード.日付制限
                    ' Builds the filter on the columns named after the move-out code chosen by the
                    ' last condition search.
                    obj検索条件.strフィルター = 日付制限SQL(obj検索条件, Me.mstr転出異動事由コード)

                Case Is = enm該当者検索モード.日付制限解除
                    obj検索条件.strフィルター = ""
                Case Is = enm該当者検索モード.更新後再検索
                    '更新後の再抽出の場合
                    Me.mdtb該当者 = AppGlobal.DB.GetDataTable(obj検索条件.str条件検索SQL)
            End Select

            Dim strMemberKey As String = ""
            strMemberKey &= " 投票区コード"
            strMemberKey &= ",簿冊番号"
            strMemberKey &= ",頁番号"
            strMemberKey &= ",行番号"

            ' An empty filter returns every row, and the sort string orders the rows by the four
            ' roll-number parts.
            dtr該当者配列 = Me.mdtb該当者.Select(obj検索条件.strフィルター, strMemberKey)
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "該当者情報の取得でエラーが発生しました。"
                .objEx = ex
                .strSql = strDataName
            End With
        End Try

        Return struError
    End Function

    ''' <summary>
    ''' Shows either the flag-set columns (check box, removal reason, move date, destination) or the
    ''' query/answer columns (move-in filing date, previous address), then empties the grid and
    ''' disables CSV and update until rows are shown again.
    ''' </summary>
    Private Sub 該当者一覧クリア(ByRef obj検索条件 As st検索条件)
        Me.lbl該当件数.Text = ""

        With dgv対象者
            Dim bln抹消者 As Boolean = (obj検索条件.int処理区分 = idx処理区分.フラグセット)

            .Columns(col.適).Visible = bln抹消者

            .Columns(col.抹消異動事由).Visible = bln抹消者
            .Columns(col.異動先住所).Visible = bln抹消者
            .Columns(col.異動日).Visible = bln抹消者

            .Columns(col.異動届出日).Visible = Not bln抹消者
            ' The second assignment decides the result, so the filing-date column shows only in
            ' flag-set mode and only when a filing-date bound is set.
            .Columns(col.異動届出日).Visible = bln抹消者 AndAlso obj検索条件.Is異動届出日制限あり()

            .Columns(col.転入届出日).Visible = Not bln抹消者
            .Columns(col.前住所).Visible = Not bln抹消者

            .Rows.Clear()
            ' The grid is taken out of the tab order while empty; 該当者一覧表示 puts it back.
            .TabStop = False
        End With

        Me.cmdＣＳＶ出力.Enabled = False
        Me.cmd更新.Enabled = False

    End Sub
    ''' <summary>
    ''' Adds one grid row per result row, in result order, and fills it. Flag-set rows also get the
    ''' first matching removal reason and the move-out dates; query/answer rows get the move-in date
    ''' and previous address.
    ''' </summary>
    Private Sub 該当者一覧表示(ByRef obj検索条件 As st検索条件, ByRef dtr該当者配列() As DataRow)
        Dim dtr該当者 As DataRow = Nothing

        Dim str録IDX As String = ""

        Dim intIDX As Integer
        Dim strwork As String

        With Me.dgv対象者
            ' Rows.Add with a count appends that many blank rows, which the loop then fills by
            ' index.
            .Rows.Add(dtr該当者配列.Count())
            For intIDX = 0 To dtr該当者配列.Count - 1
                dtr該当者 = dtr該当者配列(intIDX)

                With .Rows(intIDX)
                    .Cells(col.名簿番号).Value = 名簿番号編集(dtr該当者)

                    .Cells(col.カナ氏名).Value = Me.GetString(dtr該当者("カナ氏名"))
                    .Cells(col.漢字氏名).Value = Me.GetString(dtr該当者("漢字氏名"))
                    ' Sex code 1 shows as 男, code 2 as 女, and any other value as blank.
                    Select Case Me.GetString(dtr該当者("性別"))
                        Case "1"
                            str録IDX = "男"
                        Case "2"
                            str録IDX = "女"
                        Case Else
                            str録IDX = ""
                    End Select
                    .Cells(col.性別).Value = str録IDX
                    .Cells(col.生年月日).Value = Me.GetDateIntJP(dtr該当者("生年月日"))
                    .Cells(col.現住所).Value = Me.住所編集(Me.GetString(dtr該当者("現住所１")), Me.GetString(dtr該当者("現住所２")))
                    '宛名にぬける
                    str録IDX = Me.GetString(dtr該当者("個人番号")).PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)
                    .Cells(col.個人番号).Value = str録IDX
                    Select Case obj検索条件.int処理区分
                        Case Is = idx処理区分.フラグセット
                            strwork = 最優先抹消異動事由(dtr該当者)
                            .Cells(col.抹消異動事由).Value = strwork
                            .Cells(col.適).Value = False
                            ' A voter who already has a removal reason cannot be checked, because
                            ' the cell is made read-only and greyed out.
                            If strwork <> "" Then
                                .Cells(col.適).ReadOnly = True
                                .Cells(col.適).Style.BackColor = Color.Gray
                                .Cells(col.適).Style.SelectionBackColor = Color.Gray
                            End If
                            ' Column names such as 異動日13 come from 異動データJoin, combined with the
                            ' move-out code chosen by the last condition search.
                            .Cells(col.異動日).Value = Me.GetDateIntJP(dtr該当者(mstr異動日抽出列名共通部 & mstr転出異動事由コード))
                            .Cells(col.異動届出日).Value = Me.GetDateIntJP(dtr該当者(mstr異動届出日抽出列名共通部 & mstr転出異動事由コード))
                            .Cells(col.異動先住所).Value = Me.住所編集(Me.GetString(dtr該当者("異動先住所１")), Me.GetString(dtr該当者("異動先住所２")))
                        Case Is = idx処理区分.照会_回答
                            .Cells(col.転入届出日).Value = Me.GetDateIntJP(dtr該当者("転入届出日"))
                            .Cells(col.前住所).Value = Me.住所編集(Me.GetString(dtr該当者("前住所１")), Me.GetString(dtr該当者("前住所２")))
                    End Select
                End With
            Next
        End With
        Me.dgv対象者.TabStop = True
    End Sub

    ''' <summary>
    ''' Walks the removal reasons in master order and returns the short name of the first one whose
    ''' joined 異動事由コードNN column is non-empty, or an empty string when none is set. The LEFT JOINs
    ''' leave these columns null for voters who lack that reason.
    ''' </summary>
    Private Function 最優先抹消異動事由(ByRef dtr該当者 As DataRow) As String
        Dim strwork As String = ""
        Dim strk As String
        Dim intIDX As Integer

        For intIDX = 0 To Me.mobj抹消異動事由情報.Length - 1
            strk = mstr異動事由コード抽出列名共通部 & Me.mobj抹消異動事由情報(intIDX).異動事由コード
            strwork = Me.GetString(dtr該当者(strk))
            If strwork <> "" Then
                strwork = Me.mobj抹消異動事由情報(intIDX).異動事由短縮名
                Exit For
            End If
        Next
        Return strwork
    End Function
    ''' <summary>
    ''' Joins the non-empty parts of polling district, book, page and line with hyphens; for
    ''' example, 01, blank, 3 and 4 give 01-3-4.
    ''' </summary>
    Private Function 名簿番号編集(ByRef dtr該当者 As DataRow) As String
        Dim strwork As String = ""

        Dim strSep As String = ""
        Dim strret As String = ""

        '投票区
        strwork = Me.GetString(dtr該当者("投票区コード"))
        If strwork <> "" Then
            strret = strwork
            strSep = "-"
        End If
        '簿册
        strwork = Me.GetString(dtr該当者("簿冊番号"))
        If strwork <> "" Then
            strret &= strSep & strwork
            strSep = "-"
        End If
        '頁
        strwork = Me.GetString(dtr該当者("頁番号"))
        If strwork <> "" Then
            strret &= strSep & strwork
            strSep = "-"
        End If
        '行
        strwork = Me.GetString(dtr該当者("行番号"))
        If strwork <> "" Then
            strret &= strSep & strwork
        End If
        Return strret
    End Function

    ''' <summary>
    ''' Puts a full-width space between the two address parts and trims the result, so two blank
    ''' parts give an empty string and a blank first part gives just the second.
    ''' </summary>
    Private Function 住所編集(ByVal str住所１ As String, ByVal str住所２ As String) As String
        Dim stradd As String = ""

        stradd = str住所１.Trim & "　" & str住所２.Trim

        Return stradd.Trim
    End Function

    '抽出SQL取得
    '転出データ(異動事由区分1:選管,異動事由CD12:県外転出,異動事由CD13:県内転出)
    '掲載区分１ 21:11条,31:誤載,32:新住所,33:4か月抹消
    '掲載区分２ 21:4条,32:他市登録
    '以前に登録された抹消異動事由が存在する削除者（新住所地が登録されている）者、または登録された抹消異動事由が存在しない
    '場合は転出データが存在し、前住所自治体コードに抽出された市区町村コードが設定されている者を抽出する
    '更新予定で異動登録された者は、新住所地の異動データのみが作成され、転出データは作成されない

    Private Function 取得Sql(ByRef obj検索条件 As st検索条件) As String
        ' Builds the condition SQL in this order: column list, FROM, opening parentheses, the roll
        ' table, the joins, then the WHERE clause. str投票区 holds only FROM, and str選異転入 stays
        ' empty.
        Dim boolwork As Boolean
        Dim str共通部 As String = ""
        Dim str投票区 As String = ""
        Dim str選異動 As String = ""
        Dim str住基異動 As String = ""
        Dim struwork As String = ""
        Dim struSub As String = ""
        Dim str選管異動FROM列 As String = ""
        Dim str選異転入 As String = ""
        Dim strwork As String = ""
        Dim intIDX As Integer
        '共通部
        str共通部 = "SELECT"
        str共通部 &= " s.投票区コード"
        str共通部 &= ",s.簿冊番号"
        str共通部 &= ",s.頁番号"
        str共通部 &= ",s.行番号"
        str共通部 &= ",s.個人番号"
        str共通部 &= ",s.カナ氏名"
        str共通部 &= ",s.漢字氏名"
        str共通部 &= ",s.性別"
        str共通部 &= ",s.生年月日"
        str共通部 &= ",s.現住所１"
        str共通部 &= ",s.現住所２"
        str共通部 &= ",s.異動先住所１"
        str共通部 &= ",s.異動先住所２"
        str共通部 &= ",s.転入届出日"
        str共通部 &= ",s.前住所１"
        str共通部 &= ",s.前住所２"
        str投票区 &= " FROM "
        str選異動 &= " 選挙人台帳 AS s"

        '共通SQL
        struwork = " WHERE"
        struwork &= " s.名簿区分 = " & Me.GetSqlStringValue(選択名簿区分())
        struwork &= " AND s.執行日 = " & Me.GetSqlDayValue(選択執行日())

        ' ALL ranges over every code in the prefecture, so prefecture 13 gives BETWEEN 13000 AND
        ' 13999; otherwise the clause is an equality on the five-digit code. Either way, codes go
        ' into the SQL unquoted.
        If obj検索条件.str異動先自治体コード = Me.mstrALL Then
            struSub = " BETWEEN " & obj検索条件.str都道府県コード & "000 AND " & obj検索条件.str都道府県コード & "999"
        Else
            struSub = " = " & obj検索条件.str異動先自治体コード
        End If

        Select Case obj検索条件.int処理区分

            Case Is = idx処理区分.フラグセット
                'SQL後半作成
                'STEP⑥
                boolwork = False

                ' Adds one join per removal reason; each call also returns the three aliased
                ' columns for that reason, and the loop appends them to the SELECT list.
                For intIDX = 0 To Me.mobj抹消異動事由情報.Length - 1
                    str住基異動 &= 異動データJoin(boolwork _
                          , mstr異動事由種別_選管 _
                          , Me.mobj抹消異動事由情報(intIDX).異動事由コード _
                          , strwork)
                    ' Each join adds one opening parenthesis before the roll table and one closing
                    ' parenthesis after itself. With four reasons plus the move-out join the FROM
                    ' reads ((((( 選挙人台帳 AS s LEFT JOIN … ) LEFT JOIN … ), so each join wraps the
                    ' ones before it.
                    str選管異動FROM列 &= "("
                    str住基異動 &= ")"

                    str共通部 &= "," & strwork
                Next

                ' The move-out join uses the 住基 type and the code chosen in 該当者情報取得, which
                ' supplies the 異動日/異動届出日 columns read by the grid and the date filter.
                str住基異動 &= 異動データJoin(boolwork _
                         , mstr異動事由種別_住基 _
                         , Me.mstr転出異動事由コード _
                         , strwork)
                str選管異動FROM列 &= "("
                str住基異動 &= ")"
                str共通部 &= "," & strwork

                struwork &= " AND s.異動先自治体コード " & struSub
            Case Is = idx処理区分.照会_回答
                'SQL後半作成
                'STEP③
                struwork &= " AND s.前住所自治体コード " & struSub

                ' Query/answer mode needs a move-in filing date between six months ago and today,
                ' with both bounds formatted by ToGG using the yyyyMMdd pattern.
                struwork &= " AND (s.転入届出日 >= " & AppGlobal.Format.ToGG(Today.AddMonths(-6), "yyyyMMdd")
                struwork &= " AND s.転入届出日 <= " & AppGlobal.Format.ToGG(Today, "yyyyMMdd")
                struwork &= ")"

        End Select

        '2009/12/18 全選挙共通条件不足の為追加
        struwork = SearchVoterRefineWardSql(struwork, Me.mMstConstituency, "s")

        ' The WHERE clause has already passed through SearchVoterRefineWardSql with the
        ' constituency data and the alias s. The pieces must be joined in this order, because the
        ' parentheses in str選管異動FROM列 have to come before the roll table.
        Return str共通部 & str投票区 & str選管異動FROM列 & str選異動 & str住基異動 & struwork & str選異転入
    End Function
    ''' <summary>
    ''' Returns a join to the 選挙人異動情報 rows of one movement type and reason code, aliased i plus the
    ''' code and matched on person number, roll kind and election date; True for bln日付制限 makes it an
    ''' INNER JOIN instead of a LEFT JOIN. Through str抽出列 it also returns the select-list entries,
    ''' so code 13 gives i13.異動日 AS 異動日13.
    ''' </summary>
    Private Function 異動データJoin(ByVal bln日付制限 As Boolean _
                        , ByVal str異動事由種別 As String _
                        , ByVal str異動事由CD As String _
                        , ByRef str抽出列 As String) As String
        Dim strwork As String = ""

        Dim strArias As String = "i" & str異動事由CD
        str抽出列 = strArias & ".異動事由コード AS 異動事由コード" & str異動事由CD
        str抽出列 &= "," & strArias & ".異動日 AS 異動日" & str異動事由CD
        str抽出列 &= "," & strArias & ".異動届出日 AS 異動届出日" & str異動事由CD

        If Not bln日付制限 Then
            strwork = " LEFT JOIN"
        Else
            strwork = " INNER JOIN"
        End If
        strwork &= " (SELECT * FROM 選挙人異動情報"
        strwork &= " WHERE "
        strwork &= "     異動事由種別 = " & str異動事由種別
        strwork &= " AND 異動事由コード = " & str異動事由CD
        strwork &= ")"
        strwork &= " AS " & strArias & " ON"
        strwork &= " " & strArias & ".個人番号 = s.個人番号"
        strwork &= " AND " & strArias & ".名簿区分 = s.名簿区分"
        strwork &= " AND " & strArias & ".執行日 = s.執行日"

        Return strwork
    End Function
    ''' <summary>
    ''' Builds a DataTable.Select filter on the move-out date and filing-date columns, adding a
    ''' bound for each date that is not the default and joining the bounds with AND. With only the
    ''' move-date From set the result is 異動日13 &gt;= followed by its ToGG yyyyMMdd text; with no
    ''' dates the result is empty, which selects every row.
    ''' </summary>
    Private Function 日付制限SQL(ByRef obj検索条件 As st検索条件, _
                    ByVal str転出異動事由コード As String) As String
        Dim strRet As String = ""
        Dim strCon As String = ""
        Dim str異動日 As String = mstr異動日抽出列名共通部 & str転出異動事由コード
        Dim str異動届出日 As String = mstr異動届出日抽出列名共通部 & str転出異動事由コード

        If CDate(obj検索条件.dat異動日From) <> Nothing Then
            strRet &= strCon & str異動日 & " >= " & AppGlobal.Format.ToGG(obj検索条件.dat異動日From, "yyyyMMdd")
            strCon = " AND "
        End If
        If CDate(obj検索条件.dat異動日To) <> Nothing Then
            strRet &= strCon & str異動日 & " <= " & AppGlobal.Format.ToGG(obj検索条件.dat異動日To, "yyyyMMdd")
            strCon = " AND "
        End If
        If CDate(obj検索条件.dat異動届出日From) <> Nothing Then
            strRet &= strCon & str異動届出日 & " >= " & AppGlobal.Format.ToGG(obj検索条件.dat異動届出日From, "yyyyMMdd")
            strCon = " AND "
        End If
        If CDate(obj検索条件.dat異動届出日To) <> Nothing Then
            strRet &= strCon & str異動届出日 & " <= " & AppGlobal.Format.ToGG(obj検索条件.dat異動届出日To, "yyyyMMdd")
            strCon = " AND "
        End If

        Return strRet
    End Function

    Private Sub cmd閉じる_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd閉じる.Click
        Me.Close()
    End Sub

    Private Function 選択名簿区分() As String
        ' The election combo's value is the roll kind key set in 執行日コンボ設定.
        Return Me.cmb執行日.SelectedValue.ToString
    End Function

    Private Function 選択執行日() As Date
        ' Parses the first 11 characters, which hold the formatted date part of the padded combo
        ' text.
        Return AppGlobal.Format.ParseDate(Me.cmb執行日.Text.Substring(0, 11))
    End Function

    Private Sub cmb執行日_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb執行日.SelectedIndexChanged
        ' Changes made while the combo is disabled during filling are ignored. Otherwise the
        ' handler reloads the removal reasons for the new roll kind and, if a city is already
        ' chosen, repeats the condition search.
        If Me.cmb執行日.Enabled Then
            Me.抹消異動事由情報設定(選択名簿区分())
            If Me.cmb市区町村.SelectedIndex >= 0 Then
                '日付制限パネルを非表示にする
                If Me.cmb処理区分.SelectedIndex = idx処理区分.フラグセット Then
                    Me.日付制限パネル表示(enm日付制限パネル状態.表示_日付欄非表示_制限ボタン無効)
                End If
                '現在の市区町村コンボの条件で再表示
                Me.該当者検索(enm該当者検索モード.条件検索)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the removal reasons for the chosen roll kind and keeps master order. Ordinary roll
    ''' ("0") takes 31, 32, 33 and 21. Referendum roll ("9") takes 31, 32, 33 and 21.
    ''' </summary>
    Private Sub 抹消異動事由情報設定(ByVal str名簿区分 As String)
        Dim intIDX As Integer
        Dim intROW As Integer = -1
        Dim bln対象 As Boolean
        Dim str異動事由 As String

        ' Redimensioning to -1 gives an empty array, so a roll kind with no matching reasons
        ' leaves Length 0 and the loops over it do nothing.
        ReDim Preserve mobj抹消異動事由情報(intROW)

        For intIDX = 0 To Me.mobj異動事由マスタ.Length - 1

            ' Roll kinds other than 0 and 9 match neither case, so they add no reasons.
            If Me.mobj異動事由マスタ(intIDX).名簿区分 = str名簿区分 Then
                bln対象 = False
                str異動事由 = str名簿区分
                Select Case str異動事由
                    Case enm名簿区分.通常選挙.ToString("d")
                        Select Case Me.mobj異動事由マスタ(intIDX).異動事由コード
                            Case mstr異動事由コード_誤載 _
                              , Is = mstr異動事由コード_新住所地 _
                              , mstr異動事由コード_４ヶ月抹消 _
                              , mstr異動事由コード_１１条

                                bln対象 = True
                        End Select
                    Case enm名簿区分.国民投票.ToString("d")
                        Select Case Me.mobj異動事由マスタ(intIDX).異動事由コード
                            Case mstr異動事由コード_誤載 _
                              , Is = mstr異動事由コード_４ヶ月抹消 _
                              , mstr異動事由コード_４条 _
                              , mstr異動事由コード_他市登録

                                bln対象 = True
                        End Select
                End Select

                If bln対象 Then
                    intROW += 1
                    ReDim Preserve mobj抹消異動事由情報(intROW)
                    mobj抹消異動事由情報(intROW).異動事由コード = Me.mobj異動事由マスタ(intIDX).異動事由コード
                    mobj抹消異動事由情報(intROW).異動事由短縮名 = Me.mobj異動事由マスタ(intIDX).異動事由短縮名
                End If
            End If
        Next

    End Sub

    Private Sub cmd日付制限_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd日付制限.Click
        'ButtonText：日付制限,パネル状態：非表示 → ボタンクリック → 制限欄表示へ
        'ButtonText：日付制限,パネル状態：表示    → ボタンクリック → 制限欄非表示へ
        'ButtonText:日付制限解除,パネル状態：表示 → ボタンクリック → ButtonText：日付制限,パネル状態：非表示へ
        If Not Me.pnl日付制限.Visible Then
            Me.日付制限パネル表示(enm日付制限パネル状態.表示_日付欄表示)
        Else
            Me.日付制限パネル表示(enm日付制限パネル状態.表示_日付欄非表示_制限ボタン有効)
            Me.該当者検索(enm該当者検索モード.日付制限解除)
        End If
    End Sub
    ''' <summary>
    ''' Only 表示_日付欄表示 shows the date boxes; the other states differ in whether the limit button is
    ''' visible or enabled.
    ''' </summary>
    Private Enum enm日付制限パネル状態
        非表示
        表示_日付欄非表示_制限ボタン無効
        表示_日付欄非表示_制限ボタン有効
        表示_日付欄表示
    End Enum
    ''' <summary>
    ''' Sets the button and panel for the requested state, then moves the grid. With the panel
    ''' hidden the grid starts 12 below the panel's top and is taller by the panel height; with the
    ''' panel shown it starts 12 below the panel's bottom at the stored height.
    ''' </summary>
    Private Sub 日付制限パネル表示(ByVal int日付制限パネル状態 As enm日付制限パネル状態)
        Select Case int日付制限パネル状態
            Case enm日付制限パネル状態.非表示
                Me.cmd日付制限.Text = "日付制限"
                Me.cmd日付制限.Visible = False
                Me.pnl日付制限.Visible = False
            Case Is = enm日付制限パネル状態.表示_日付欄非表示_制限ボタン無効
                Me.cmd日付制限.Visible = True
                Me.cmd日付制限.Text = "日付制限"
                Me.cmd日付制限.Enabled = False
                Me.pnl日付制限.Visible = False
            ' This state leaves the button's Visible setting as the previous state left it.
            Case Is = enm日付制限パネル状態.表示_日付欄非表示_制限ボタン有効
                Me.cmd日付制限.Text = "日付制限"
                Me.cmd日付制限.Enabled = True
                Me.pnl日付制限.Visible = False
            Case Is = enm日付制限パネル状態.表示_日付欄表示
                Me.pnl日付制限.Visible = True
                Me.cmd日付制限.Enabled = True
                Me.cmd日付制限.Text = "日付制限解除"
                Me.txt異動日From.Focus()
        End Select

        With dgv対象者
            If Not Me.pnl日付制限.Visible Then
                .Top = Me.pnl日付制限.Top + 12
                .Height = CInt(.Tag) + Me.pnl日付制限.Height
            Else
                .Top = Me.pnl日付制限.Top + Me.pnl日付制限.Height + 12
                .Height = CInt(.Tag)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Changing the mode clears the city and the criteria, lays out the columns again, and sets up
    ''' the date panel, update button and notice button for the new mode. The notice button's Tag
    ''' carries the notice type that cmd通知書_Click passes on.
    ''' </summary>
    Private Sub cmb処理区分_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb処理区分.SelectedIndexChanged
        ' Setting -1 raises the city handler, which skips the search because no city is selected.
        Me.cmb市区町村.SelectedIndex = -1
        Me.mobj検索条件 = New st検索条件
        Me.mobj検索条件.int処理区分 = CType(cmb処理区分.SelectedIndex, idx処理区分)
        Me.該当者一覧クリア(Me.mobj検索条件)
        If Me.cmb処理区分.SelectedIndex = idx処理区分.フラグセット Then
            '処理区分：フラグセット時
            '日付制限ボタン無効
            Me.日付制限パネル表示(enm日付制限パネル状態.表示_日付欄非表示_制限ボタン無効)
            '更新ボタン表示
            Me.cmd更新.Visible = True
            With Me.cmd通知書
                .Text = " 二重登録者確認リスト"
                .Visible = True
                .Tag = _39_二重登録通知書.enm二重登録通知書種類.照会回答書
            End With
        Else
            '処理区分：照会・回答時
            '日付制限パネル非表示
            Me.日付制限パネル表示(enm日付制限パネル状態.非表示)   'idx日付制限パネル状態.非表示 ではロストフォーカスイベントが発生しない

            Me.cmd更新.Visible = False
            Me.cmd通知書.Visible = True
            With Me.cmd通知書
                .Text = "    二重登録通知書"
                .Visible = True
                .Tag = _39_二重登録通知書.enm二重登録通知書種類.通知書
            End With
        End If

    End Sub

    ''' <summary>
    ''' Grid column indexes. Their order must match the columns of dgv対象者, because cells, CSV output
    ''' and print data are all addressed by these values.
    ''' </summary>
    Private Enum col As Integer
        適
        抹消異動事由
        名簿番号
        カナ氏名
        漢字氏名
        性別
        生年月日
        現住所
        異動日
        異動届出日
        異動先住所
        転入届出日
        前住所
        個人番号
    End Enum
    ''' <summary>
    ''' Collects the person numbers of the checked rows, asks for confirmation and registers the
    ''' movement; on success the grid is reloaded with the stored SQL and filter.
    ''' </summary>
    Private Sub cmd更新_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd更新.Click
        Dim strochk() As String = {}
        Dim stroMsg As String
        Dim intROW As Integer = -1
        Dim intIDX As Integer
        Dim struError As New stエラー情報

        stroMsg = ""
        With Me.dgv対象者
            For intIDX = 0 To .Rows.Count - 1
                With .Rows(intIDX)
                    If CBool(.Cells(col.適).Value) Then
                        intROW += 1
                        ReDim Preserve strochk(intROW)
                        strochk(intROW) = .Cells(col.個人番号).Value.ToString
                    End If
                End With
            Next
        End With
        ' intROW still -1 means no row was checked.
        If intROW = -1 Then
            stroMsg = "更新する行をチェックしてください。"
            ShowInformationBox(Me, stroMsg)
        Else
            stroMsg = "チェックされている行の選挙人に新住所地の異動データを登録します。"
            stroMsg &= vbCrLf & "実行してよろしいですか？"

            If ShowQuestionBox(Me, stroMsg, False) Then
                struError = New stエラー情報
                '異動情報更新処理
                struError = 異動情報登録(strochk)
                If Not struError.Isエラー Then
                    stroMsg = "異動データを登録しました。"
                    ShowInformationBox(Me, stroMsg)
                    Me.該当者検索(enm該当者検索モード.更新後再検索)
                Else
                    ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx, struError.strSql)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the connection and starts a serializable transaction for each entry returned by
    ''' GetDataTransaction. For each transaction and each person it runs the movement insert, the
    ''' optional absentee-vote invalidation and the roll update, and each insert and update must
    ''' affect exactly one row. The first failure stops both loops and every transaction is rolled
    ''' back; otherwise the transactions are committed one after another.
    ''' </summary>
    Private Function 異動情報登録(ByRef str更新対象個人番号() As String) As stエラー情報
        Dim struError As New stエラー情報
        Dim trnWork() As System.Data.Common.DbTransaction = Nothing
        Dim cmdWork() As System.Data.Common.DbCommand = Nothing
        Dim int結果 As Long

        Dim blnOK As Boolean = False
        Dim strMessage As String = String.Empty
        Dim strExName As String = String.Empty
        Dim strExValue As String = String.Empty

        Dim vot As New C投票情報管理

        Dim ret As Integer = Integer.MinValue
        Dim intNowInitNo As Integer
        Dim strno As String


        ' 2010/11/18 ＤＢマルチ対応(転入届出日には管理者の住民登録DBの日付をセットするため)
        intNowInitNo = AppGlobal.Format.ParseInteger(AppGlobal.Format.ToGG(System.DateTime.Now, "yyyyMMdd"))

        ' strno is 32 for either roll kind and is the reason code passed to the invalidation call;
        ' intNowInitNo holds today's client date as a yyyyMMdd integer.
        If Me.選択名簿区分() = enm名簿区分.通常選挙.ToString("d") Then
            strno = "32"
        Else
            strno = "32"
        End If

        Try
            AppGlobal.DB.OpenConnection(False)

            strExName = "トランザクションの開始でエラーが発生しました。"
            trnWork = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
            cmdWork = AppGlobal.DB.GetDataCommand()
            ' Each command is bound to the transaction with the same index, so the two arrays are
            ' used in step.
            For intNo As Integer = 0 To trnWork.Length - 1
                cmdWork(intNo).Transaction = trnWork(intNo)
            Next
            For intIDX As Integer = 0 To trnWork.Length - 1
                strExName = "異動データの登録中にエラーが発生しました。"
                '名簿台帳異動データの登録
                For intCountNo As Integer = 0 To str更新対象個人番号.Length - 1
                    'データの更新
                    strMessage = 選挙人異動情登録SQL(str更新対象個人番号(intCountNo), 選択名簿区分(), 選択執行日())

                    cmdWork(intIDX).CommandText = strMessage
                    int結果 = cmdWork(intIDX).ExecuteNonQuery()
                    If int結果 = 1 Then
                        blnOK = True
                    Else
                        blnOK = False
                    End If

                    '無効化処理対応
                    '無効フラグ込みの異動データ登録とするため本処理を追加
                    If blnOK AndAlso AppGlobal.System.InvalidProcess Then
                        ' Runs only after a successful insert and only when the system enables
                        ' invalidation; the exception is rethrown so the outer catch records it
                        ' and the transactions roll back.
                        Try
                            ret = vot.不在投票無効化更新(選択執行日(), 選択名簿区分(), str更新対象個人番号(intCountNo), strno, intNowInitNo, cmdWork(intIDX), True)
                        Catch ex As Exception
                            strMessage = vot(vbCrLf)
                            Throw
                        End Try
                    End If

                    '処理区分が転入またはフラグセット時に選挙人台帳の更新を行う
                    If blnOK Then
                        strMessage = 選挙人台帳更新SQL(str更新対象個人番号(intCountNo), 選択名簿区分(), 選択執行日())
                        cmdWork(intIDX).CommandText = strMessage
                        int結果 = cmdWork(intIDX).ExecuteNonQuery()
                        If int結果 = 1 Then
                            blnOK = True
                        Else
                            blnOK = False
                        End If
                    End If
                    ' strExValue keeps the SQL of the statement that failed.
                    If Not blnOK Then
                        strExValue = strMessage
                        Exit For
                    End If
                Next
                If Not blnOK Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            blnOK = False
            With struError
                .Isエラー = True
                .strメッセージ = strExName
                .objEx = ex
                .strSql = strMessage
            End With
        End Try
        ' Commit or rollback runs in its own Try, so a failure there still lets the connection
        ' close and the objects be disposed; an error recorded earlier is kept instead of the
        ' commit error.
        Try
            If Not trnWork Is Nothing Then
                For intNo As Integer = 0 To trnWork.Length - 1
                    If blnOK Then
                        trnWork(intNo).Commit()
                    Else
                        trnWork(intNo).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            If Not struError.Isエラー Then
                struError.Isエラー = True
                struError.objEx = ex
                struError.strメッセージ = "トランザクションの終了でエラーが発生しました。"
            End If
            blnOK = False
        End Try
        If AppGlobal.DB.IsOpened() Then
            AppGlobal.DB.CloseConnection(False)
        End If
        If Not cmdWork Is Nothing Then
            For intNo As Integer = 0 To cmdWork.Length - 1
                cmdWork(intNo).Dispose()
                cmdWork(intNo) = Nothing
            Next
            cmdWork = Nothing
        End If
        If Not trnWork Is Nothing Then
            For intNo As Integer = 0 To trnWork.Length - 1
                trnWork(intNo).Dispose()
                trnWork(intNo) = Nothing
            Next
            trnWork = Nothing
        End If

        Return struError
    End Function
    ''' <summary>
    ''' Builds the INSERT of a movement row with type 1 and reason 32 for the given person, roll
    ''' kind and election date. The filing date is Integer.MinValue, and the move date is today as a
    ''' yyyyMMdd integer, taken from the server clock on SQL Server and from the client clock
    ''' otherwise. The processing time and update time both come from GetServerNowSql.
    ''' </summary>
    Private Function 選挙人異動情登録SQL(ByVal str個人番号 As String, _
                               ByVal str名簿区分 As String, _
                               ByVal dat執行日 As Date) As String

        Dim strSQL As String = ""
        strSQL = "INSERT INTO 選挙人異動情報"
        strSQL &= "("
        strSQL &= " 個人番号"
        strSQL &= ",名簿区分"
        strSQL &= ",執行日"
        strSQL &= ",異動事由種別"
        strSQL &= ",異動事由コード"
        strSQL &= ",異動届出日"
        strSQL &= ",異動日"
        strSQL &= ",異動処理日"
        strSQL &= ",異動修正区分"
        strSQL &= ",UpdateTime"
        strSQL &= ",UpdateUser"
        strSQL &= ")"
        strSQL &= " VALUES "
        strSQL &= "("
        ' The person number goes in unquoted, as the padded text read from the grid.
        strSQL &= str個人番号
        strSQL &= "," & Me.GetSqlStringValue(str名簿区分)
        strSQL &= "," & Me.GetSqlDayValue(dat執行日)
        strSQL &= "," & 1
        If str名簿区分 = enm名簿区分.通常選挙.ToString("d") Then
            strSQL &= "," & 32
        Else
            strSQL &= "," & 32
        End If
        strSQL &= "," & Integer.MinValue.ToString
        Dim strInitNo As String = ""

        ' 2010/11/18 ＤＢマルチ対応(転入届出日には管理者の住民登録DBの日付をセットするため)
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            strInitNo = "CONVERT(int, CONVERT(nvarchar, GETDATE(), 112))"
        Else
            strInitNo = AppGlobal.Format.ToGG(System.DateTime.Now, "yyyyMMdd")
        End If

        strSQL &= "," & strInitNo
        strSQL &= "," & AppGlobal.DB.GetServerNowSql()
        strSQL &= "," & 1
        strSQL &= "," & AppGlobal.DB.GetServerNowSql()
        strSQL &= "," & Me.GetSqlStringValue(AppGlobal.User.UserID)
        strSQL &= ")"

        Return strSQL
    End Function
    ''' <summary>
    ''' Marks the voter's roll row as changed, with reason '3', the server date and the current
    ''' user, matched on person number, roll kind and election date.
    ''' </summary>
    Private Function 選挙人台帳更新SQL(ByVal str個人番号 As String, _
                               ByVal str名簿区分 As String, _
                               ByVal dat執行日 As Date) As String

        Dim strSQL As String = ""

        strSQL = "UPDATE 選挙人台帳"
        strSQL &= " SET "
        strSQL &= " 修正日 = " & AppGlobal.DB.GetServerDateSql()
        strSQL &= ",修正理由 = '3'"
        strSQL &= ",UpdateTime = " & AppGlobal.DB.GetServerNowSql()
        strSQL &= ",UpdateUser = " & Me.GetSqlStringValue(AppGlobal.User.UserID)

        strSQL &= " WHERE "
        strSQL &= "     個人番号 = " & str個人番号
        strSQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(str名簿区分)
        strSQL &= " AND 執行日 = " & Me.GetSqlDayValue(dat執行日)

        Return strSQL
    End Function

    ''' <summary>
    ''' Asks for a file, deletes any existing file of that name, writes the CSV, and prints the
    ''' report only if the CSV step succeeded; an empty file name skips all of it.
    ''' </summary>
    Private Sub cmdＣＳＶ出力_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdＣＳＶ出力.Click
        Dim struError As New stエラー情報
        Dim strメッセージ As String = ""
        Dim strファイル名 As String = ""

        struError = 出力先指定(strファイル名)

        If Not struError.Isエラー AndAlso strファイル名 <> "" Then
            '指定されたファイルが既に存在する場合は削除する
            Try
                With My.Computer.FileSystem
                    If .FileExists(strファイル名) Then
                        .DeleteFile(strファイル名)
                    End If
                End With
            Catch ex As Exception
                With struError
                    .Isエラー = True
                    .strメッセージ = "出力先ファイルの削除でエラーが発生しました。"
                    .objEx = ex
                End With
            End Try
        End If

        If strファイル名 <> "" Then
            If Not struError.Isエラー Then
                'ＣＳＶファイル出力処理
                struError = ＣＳＶ出力(strファイル名)
            End If
            If Not struError.Isエラー Then
                strメッセージ = "一覧の表示内容をＣＳＶファイルに出力しました。"
                ShowInformationBox(Me, strメッセージ)
            End If
            'ＣＳＶファイル出力処理が正常終了時に帳票の印刷をする
            If Not struError.Isエラー Then
                Cursor.Current = Cursors.WaitCursor   '砂時計処理
                ' The form is disabled while printing, so the grid cannot change while 帳票出力 reads
                ' it.
                Me.Enabled = False
                struError = 帳票出力()        '20110302変更
                Me.Enabled = True
                Cursor.Current = Cursors.Default
            End If
        End If

        If struError.Isエラー Then
            ShowErrorBox(AppGlobal.User, struError.strメッセージ, struError.objEx)
        End If
    End Sub
    ''' <summary>
    ''' Shows a save dialog; a False result without error text counts as no choice, not as an error.
    ''' </summary>
    Private Function 出力先指定(ByRef str指定ファイル As String) As stエラー情報
        Dim struError As New stエラー情報

        Dim dlg As New Cファイルダイアログ()

        Dim strInit As String = ""

        With dlg
            .ダイアログタイトル = "出力先のファイルを指定してください"
            .フィルター = "テキストファイル(*.txt)|*.txt|ＣＳＶファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
            .フィルターデフォルトNo = 2

            If .ファイル保存(strInit, str指定ファイル) Then
            Else
                If .strエラー情報 <> "" Then
                    struError.Isエラー = True
                    struError.strメッセージ = "出力先ファイル指定時にエラーが発生しました。"
                    struError.strメッセージ &= vbNewLine & "(" & .strエラー情報 & ")"
                End If
            End If
        End With

        Return struError
    End Function
    ''' <summary>
    ''' Writes a header line of the visible column titles and then one line per grid row with the
    ''' same visible columns, writing the check column as ■ or □. Writing stops at the first line
    ''' that fails, and an opened file is closed either way.
    ''' </summary>
    Private Function ＣＳＶ出力(ByVal str出力先 As String) As stエラー情報
        Dim struError As New stエラー情報
        Dim ファイル As New Cテキスト作成
        Dim strデータ() As String = Nothing
        Dim intIDX As Integer
        Dim intColset As Integer
        Dim intROW As Integer


        If ファイル.Open(str出力先, Cテキストベース.EncodingEnum.Unicode) Then

            With Me.dgv対象者
                For intColset = 0 To .Columns.Count - 1
                    If .Columns(intColset).Visible Then
                        ' Sized to the number of visible columns and reused for every data line.
                        ReDim Preserve strデータ(intIDX)
                        strデータ(intIDX) = .Columns(intColset).HeaderText
                        intIDX += 1
                    End If
                Next
                If Not ファイル.テキスト１行出力ＣＳＶ形式(strデータ, True) Then
                    struError.Isエラー = True
                    struError.strメッセージ = "出力先ファイルへのデータ出力でエラーが発生しました。"
                    struError.strメッセージ &= vbCrLf & vbCrLf & ファイル.エラー内容
                End If
                If Not struError.Isエラー Then
                    For intROW = 0 To .Rows.Count - 1
                        intIDX = 0
                        For intColset = 0 To .Columns.Count - 1
                            If .Columns(intColset).Visible Then
                                Select Case intColset
                                    Case col.適
                                        If CBool(.Rows(intROW).Cells(intColset).Value) Then
                                            strデータ(intIDX) = "■"
                                        Else
                                            strデータ(intIDX) = "□"
                                        End If
                                    Case Else
                                        strデータ(intIDX) = .Rows(intROW).Cells(intColset).Value.ToString
                                End Select
                                intIDX += 1
                            End If
                        Next
                        If Not ファイル.テキスト１行出力ＣＳＶ形式(strデータ, True) Then
                            struError.Isエラー = True
                            struError.strメッセージ = "出力先ファイルへのデータ出力でエラーが発生しました。"
                            struError.strメッセージ &= vbCrLf & vbCrLf & ファイル.エラー内容
                            Exit For
                        End If
                    Next
                End If
            End With
            ファイル.Close()
        Else
            'ファイルの作成に失敗
            struError.Isエラー = True
            struError.strメッセージ = "出力先ファイルのＯＰＥＮでエラーが発生しました。"
            struError.strメッセージ &= vbCrLf & vbCrLf & ファイル.エラー内容
        End If
        Return struError
    End Function
    ''' <summary>
    ''' Returns the text after the last colon, or the whole text when there is none; for example,
    ''' "code:name" gives name.
    ''' </summary>
    Private Function コンボデータ名取得(ByVal strコンボテキスト As String) As String
        Dim intIDX As Integer = strコンボテキスト.LastIndexOf(":"c)
        If intIDX >= 0 Then
            strコンボテキスト = strコンボテキスト.Substring(intIDX + 1)
        End If
        Return strコンボテキスト
    End Function
    ''' <summary>
    ''' 帳票出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Function 帳票出力() As stエラー情報       '20110302変更
        ' Fills print data into a fresh copy of the MDB template and prints the report named for
        ' the mode. 処理区分ID is 0 for flag-set without a filing-date bound, 1 for flag-set with one,
        ' and 2 for query/answer.
        Dim objMDB As clsOperateMDB = Nothing
        Dim struError As New stエラー情報
        Dim obj帳票出力 As New st帳票情報

        Dim strワーク As String = ""
        Dim strメッセージ As String = ""

        obj帳票出力.執行日 = Me.cmb執行日.Text
        obj帳票出力.自治体 = コンボデータ名取得(Me.cmb都道府県.Text) & コンボデータ名取得(Me.cmb市区町村.Text)
        obj帳票出力.処理区分 = コンボデータ名取得(Me.cmb処理区分.Text)
        obj帳票出力.件数 = Me.dgv対象者.RowCount.ToString

        If Me.mobj検索条件.int処理区分 = idx処理区分.フラグセット Then
            obj帳票出力.レポート名 = "二重登録一括登録検索一覧_フラグセット"
            If Not Me.mobj検索条件.Is異動届出日制限あり Then
                obj帳票出力.処理区分ID = 0
            Else
                obj帳票出力.処理区分ID = 1
            End If
        Else
            obj帳票出力.レポート名 = "二重登録一括登録検索一覧_照会回答"
            obj帳票出力.処理区分ID = 2
        End If

        strメッセージ = Date.Now.ToLongTimeString & " 帳票出力準備"
        '印刷用MDBファイルを一時ファイルにコピー
        Try
            ' A leftover file at the temporary path is deleted first, because FileCopy is given
            ' that same path as its target.
            strワーク = GetTempName()
            If Dir(strワーク) <> "" Then
                Kill(strワーク)
            End If
            FileCopy(My.Application.Info.DirectoryPath & "\RPT\printdborg6.mdb", strワーク)

            objMDB = New clsOperateMDB

            objMDB.OpenConnection(strワーク)
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "印刷用MDB操作中にエラーが発生しました。"
                .objEx = ex
            End With
        End Try
        strメッセージ &= vbNewLine & Date.Now.ToLongTimeString & " 印刷データ登録"
        '印刷データの登録
        If Not struError.Isエラー Then
            struError = Me.印刷データ登録(obj帳票出力, objMDB)
        End If
        strメッセージ &= vbNewLine & Date.Now.ToLongTimeString & " 印刷MDBクローズ"
        'ＤＢ閉じる
        If Not objMDB Is Nothing Then
            objMDB.CloseConnection()
            objMDB.Dispose()
            objMDB = Nothing
        End If

        strメッセージ &= vbNewLine & Date.Now.ToLongTimeString & " AcPrint"
        '印刷処理
        If Not struError.Isエラー Then
            If Not アクセスレポート印刷.AcPrint(obj帳票出力.レポート名, 1, 1) Then
                struError.Isエラー = True
                struError.strメッセージ = "印刷処理中にエラーが発生しました。"
            End If
        End If

        Return struError
    End Function

    ''' <summary>
    ''' Loads the existing rows of the print table and appends one row per grid row carrying the
    ''' election, mode, municipality, count and row order. Each visible column is copied into its
    ''' print field, and the new rows are saved through a command builder.
    ''' </summary>
    Private Function 印刷データ登録(ByVal obj帳票情報 As st帳票情報 _
          , ByRef objMDB As clsOperateMDB) As stエラー情報
        Dim struError As New stエラー情報
        Dim MsAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
        Dim MsDataRow As DataRow
        Dim MsDataSet As DataSet = New DataSet
        Dim MsDataTable As DataTable = New DataTable
        Dim MsBuilder As OleDb.OleDbCommandBuilder = Nothing
        Dim oleRet As Integer = 0
        Dim mstrSQL As String
        Dim MsOleCmd As OleDb.OleDbCommand = Nothing

        Dim intROW As Integer
        Dim intFLD As Integer
        Dim strData As String

        Try
            '新規データの挿入
            mstrSQL = "SELECT * FROM TBL_NijuuTourokuIkkatu;"
            MsOleCmd = New OleDb.OleDbCommand(mstrSQL, objMDB.mConnection)
            MsAdapter.SelectCommand = MsOleCmd
            MsAdapter.Fill(MsDataSet, "TBL_NijuuTourokuIkkatu")
            MsDataTable.Clear()
            MsDataTable = MsDataSet.Tables("TBL_NijuuTourokuIkkatu")

            With Me.dgv対象者
                For intROW = 0 To .Rows.Count - 1
                    MsDataRow = MsDataTable.NewRow
                    MsDataRow("lp_flg1") = obj帳票情報.処理区分ID
                    MsDataRow("lp_sday") = obj帳票情報.執行日
                    MsDataRow("lp_kubun") = obj帳票情報.処理区分
                    MsDataRow("lp_jichitai") = obj帳票情報.自治体
                    MsDataRow("lp_kensuu") = obj帳票情報.件数
                    MsDataRow("lp_order") = intROW


                    For intFLD = 0 To .Columns.Count - 1
                        If .Columns(intFLD).Visible Then
                            strData = .Rows(intROW).Cells(intFLD).Value.ToString
                            Select Case intFLD
                                Case Is = col.適
                                    If CBool(strData) Then
                                        strData = "■"
                                    Else
                                        strData = "□"
                                    End If
                                    MsDataRow("lp_check") = strData
                                Case Is = col.抹消異動事由
                                    MsDataRow("lp_masshou") = strData
                                Case Is = col.名簿番号
                                    MsDataRow("lp_meibo") = strData
                                Case Is = col.カナ氏名
                                    MsDataRow("lp_kana") = strData
                                Case Is = col.漢字氏名
                                    MsDataRow("lp_kanji") = strData
                                Case Is = col.性別
                                    MsDataRow("lp_sex") = strData
                                Case Is = col.生年月日
                                    MsDataRow("lp_bday") = strData
                                Case Is = col.現住所
                                    MsDataRow("lp_ad1") = strData
                                Case Is = col.異動日
                                    MsDataRow("lp_mdayw") = strData
                                Case Is = col.異動届出日
                                    MsDataRow("lp_hdayw") = strData
                                Case Is = col.異動先住所
                                    MsDataRow("lp_mad1") = strData
                                ' 転入届出日 and 前住所 share fields with 異動日 and 異動先住所, but the two sets
                                ' are never visible together because 該当者一覧クリア shows one set per
                                ' mode.
                                Case Is = col.転入届出日
                                    MsDataRow("lp_mdayw") = strData
                                Case Is = col.前住所
                                    MsDataRow("lp_mad1") = strData
                                Case Is = col.個人番号
                                    MsDataRow("lp_kojin") = strData
                            End Select
                        End If
                    Next
                    MsDataTable.Rows.Add(MsDataRow)
                Next
            End With
            ' The builder generates the insert command that Update uses for the added rows.
            MsBuilder = New OleDb.OleDbCommandBuilder(MsAdapter)
            oleRet = MsAdapter.Update(MsDataSet, "TBL_NijuuTourokuIkkatu")
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "印刷データ書込み中にエラーが発生しました。"
                .objEx = ex
            End With
        End Try

        If Not IsNothing(MsOleCmd) Then
            MsOleCmd.Dispose()
        End If
        If Not IsNothing(MsBuilder) Then
            MsBuilder.Dispose()
        End If
        Return struError
    End Function

    ''' <summary>
    ''' Values follow the item order of cmb処理区分, because SelectedIndex is cast directly to this
    ''' enum.
    ''' </summary>
    Private Enum idx処理区分
        フラグセット
        照会_回答
    End Enum

    ''' <summary>
    ''' Error result returned by each step; when Isエラー is False, callers do not read the other
    ''' fields.
    ''' </summary>
    Private Structure stエラー情報
        Dim Isエラー As Boolean
        Dim objEx As Exception
        Dim strSql As String
        Dim strメッセージ As String
    End Structure

    Private Structure st帳票情報
        Dim 執行日 As String
        Dim 処理区分 As String
        Dim 自治体 As String
        Dim 件数 As String
        Dim 処理区分ID As Integer
        Dim レポート名 As String
    End Structure

    ''' <summary>
    ''' Compared as strings through ToString("d"), so 国民投票 gives 9.
    ''' </summary>
    Private Enum enm名簿区分
        通常選挙 = 0
        国民投票 = 9
    End Enum

    Private Structure st異動事由マスタ
        Dim 名簿区分 As String
        Dim 異動事由コード As String
        Dim 異動事由名 As String
        Dim 異動事由短縮名 As String
    End Structure

    ''' <summary>
    ''' Paints 1-based row numbers into the row headers. The default parts are drawn first, then the
    ''' number goes right-aligned inside a 2-pixel inset, and Handled stops the default header
    ''' painting.
    ''' </summary>
    Private Sub dgv対象者_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgv対象者.CellPainting
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim r As Rectangle = e.CellBounds
            r.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.CellStyle.Font, r, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

#Region " 通 知 書 発 行 処 理 "
    ''' <summary>
    ''' Checks that a prefecture and a city are chosen, then opens the notice form with the election
    ''' date, the two-digit prefecture code, and either the five-digit city code or ALL for the
    ''' first city entry. The notice type comes from the button's Tag.
    ''' </summary>
    Private Sub cmd通知書_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd通知書.Click
        Dim str執行日 As Date
        Dim str都道府県 As String
        Dim str市区町村 As String

        ' The first 12 characters are the date part that 執行日コンボ設定 padded.
        str執行日 = AppGlobal.Format.ParseDate(Microsoft.VisualBasic.Left(Me.cmb執行日.Text, 12))

        str都道府県 = String.Empty
        str市区町村 = String.Empty

        If Me.cmb都道府県.SelectedIndex = -1 Then
            ShowInformationBox(Me, "都道府県を選択してください。")
            Me.cmb都道府県.Focus()
            Return
        End If

        If Me.cmb市区町村.SelectedIndex = -1 Then
            ShowInformationBox(Me, "市区町村を選択してください。")
            Me.cmb市区町村.Focus()
            Return
        End If

        str都道府県 = Me.cmb都道府県.SelectedItem.ToString.PadRight(2, " "c).Substring(0, 2)

        ' Index 0 is the ALL entry added by 市区町村コンボ設定.
        If Me.cmb市区町村.SelectedIndex = 0 Then
            str市区町村 = Me.mstrALL
        Else
            str市区町村 = Me.cmb市区町村.SelectedItem.ToString.PadRight(5, " "c).Substring(0, 5)
        End If

        FormSelector.Show_39_二重登録通知書(str執行日, _
                                            Me, _
                                            str都道府県, _
                                            str市区町村, CType(Me.cmd通知書.Tag, _39_二重登録通知書.enm二重登録通知書種類))
    End Sub
#End Region


    ''' <summary>
    ''' 区割り情報の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function 区割り情報取得() As stエラー情報
        ' Loads the constituency data once at startup; 取得Sql passes it to SearchVoterRefineWardSql
        ' for every query.
        Dim struError As New stエラー情報
        Try
            Me.mMstConstituency = New Constituency()
            Me.mMstConstituency.GetData(AppGlobal.DB)
        Catch ex As Exception
            With struError
                .Isエラー = True
                .strメッセージ = "区割り情報の取得でエラーが発生しました。"
                .objEx = ex
            End With
        Finally
        End Try
        Return struError
    End Function

End Class
