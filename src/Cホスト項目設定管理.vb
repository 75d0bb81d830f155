' Holds the import-item layout for host data files and turns each split record into an elector
' ledger entry. Settings arrive per start position through 設定追加. 設定チェック validates them and, on
' success, 項目別設定情報作成 collapses the positions into one entry per item. Each record then goes
' through 取込データ識別: 項目別データ識別 checks and normalizes the values, and 取込データＤＢ登録用取得 maps them into
' mobj選挙人台帳, which is read afterwards through ＤＢ登録データ. 初期設定 must run first to load the lookup
' masters and the municipality table, and 選挙情報取得 must run before any record carries voting items.
' Option Compare Text makes every =, <> and Select Case range on strings compare by text order,
' ignoring case.
Option Compare Text
Imports System.Text.RegularExpressions
''' <summary>
''' ホスト取込項目設定のデータ格納クラスのファイル
''' </summary>
''' <remarks>ホスト取込項目設定シートの取得・対象範囲の定義</remarks>
Friend Class Cホスト項目設定管理
    ''' <summary>
    ''' Matches any character other than 9, so a date part that fails IsMatch consists only of 9s or
    ''' is empty; 日付データチェック uses this to treat all-9 dates as skipped.
    ''' </summary>
    Private mReExcept9 As New Regex("[^9]")
    ''' <summary>
    ''' Last error text, set when a master load or the linkage object's setup fails, and read
    ''' through エラー内容.
    ''' </summary>
    Private mstrエラー内容 As String
    ''' <summary>
    ''' Own municipality code, taken from the c_wk field of the first entry in the 自治体 item-name
    ''' master. Only its first two characters are used, compared with the destination code in
    ''' 転出異動事由県内県外取得.
    ''' </summary>
    Private mstr自治体コード As String = ""
    '''<summary>異動事由 県内県外判定</summary>
    ''' <remarks>県内外出転区分ではなく選挙人台帳の住所、自治体コードと異動事由コードから判定する場合 True</remarks>
    Private mbln異動事由県内県外判定 As Boolean = False
    '''<summary>選挙人属性取込あり</summary>
    ''' <remarks>項目コード=201の取込処理がある場合true</remarks>
    Private mbln選挙人属性取込 As Boolean = False

    ''' <summary>取込項目設定のファイル形式</summary>
    ''' <remarks></remarks>
    Friend Enum ファイル形式enum
        ＣＳＶ
        固定長
    End Enum

    '''<summary>日付エラー修正オプション</summary>
    Friend オプション_日付エラー修正 As Boolean = False

    '''<summary>日付６or８桁ALL9読み飛ばしオプション</summary>
    Friend オプション_日付All9読み飛ばし As Boolean = False

    '''<summary>異動事由なし異動日読み飛ばし</summary>
    Friend オプション_異動事由なし異動日読み飛ばし As Boolean = False

    '''<summary>住所分割オプション</summary>
    Friend オプション_住所１分割 As Boolean = False

    '''<summary>全角変換オプション</summary>
    Friend オプション_全角変換 As Boolean = False
    '''<summary>未設定異動事由コードオプション</summary>
    Friend オプション_未設定異動事由コード(-1) As String

    '''<summary>最新異動無効化異動事由コードオプション</summary>
    Friend オプション_最新異動無効化異動事由コード(-1) As String
    '''<summary>移動先00国外オプション</summary>
    Friend オプション_異動先00国外 As Boolean = False

    '''<summary>デフォルト項目コード</summary>
    Friend デフォルト項目コード As String = ""
    '''<summary>デフォルト項目設定値</summary>
    Friend デフォルト項目設定値 As String = ""
    '''<summary>異動データ処理 True</summary>
    Friend Is異動データ処理 As Boolean = False
    '''<summary>強制登録処理 True</summary>
    Friend Is強制登録処理 As Boolean = False
    ''' <summary>個人番号項目のIndex</summary>
    ''' <remarks></remarks>
    Friend 個人番号項目Index As Integer = -1

    '''<summary>住所コードIndex</summary>
    ''' <remarks></remarks>
    Private 住所コードIndex As Integer = -1
    '''<summary>番地コードIndex</summary>
    ''' <remarks></remarks>
    Private 番地コードIndex As Integer = -1
    '''<summary>号コードIndex</summary>
    ''' <remarks></remarks>
    Private 号コードIndex As Integer = -1
    '''<summary>枝番コードIndex</summary>
    ''' <remarks></remarks>
    Private 枝番コードIndex As Integer = -1
    '''<summary>住所コードの最大文字数</summary>
    ''' <remarks></remarks>
    Private 住所コード最大文字数 As Integer = 0
    '項目設定シート列名
    Private Const mstr項目属性_フラグ As String = "flag"
    ''' <summary>
    ''' Attribute value of a movement-reason detail. 設定チェック rewrites it to the 異動事由フラグ value when no
    ''' start position holds several details with this attribute.
    ''' </summary>
    Private Const mstr項目属性_異動事由 As String = "jiyu"
    Private Const mstr項目属性_異動事由フラグ As String = "jiyuf"
    Private Const mstrフラグ項目設定値_ON As String = "1"
    Private Const mstrフラグ項目設定値_OFF As String = "0"
    '項目詳細のインデックス 1項目複数データの場合
    Private Const mint詳細Index_１項目複数データ As Integer = 9999
    '異動データ・項目属性と異動事由コード設定の場合 最新異動事由削除
    ''' <summary>最新異動事由を無効化するコード</summary>
    ''' <remarks></remarks>
    Friend Const 最新異動事由削除 As String = "DELETE"


    ''' <summary>
    ''' Municipality table with the columns 自治体コード, 市区町村名 and 都道府県名 in that order, stored by 参照情報取得
    ''' only when the query returns rows. The column positions 1 and 2 used in 移動先住所取得 and 参照情報取得
    ''' depend on this order.
    ''' </summary>
    Private mst自治体コード As DataTable
    ''' <summary>
    ''' Prefecture plus municipality name; the next field holds the municipality name alone. Each is
    ''' a prefix stripped from code 102 addresses, and an empty value makes オプション修正 switch the
    ''' matching strip option off.
    ''' </summary>
    Private mstr自治体名 As String = String.Empty
    Private mstr自治体市区町村名 As String = String.Empty
    '''<summary>システム稼動自治体名有効</summary>
    Public ReadOnly Property Isシステム稼動自治体名有効() As Boolean
        Get
            Return mstr自治体名 <> ""
        End Get
    End Property
    '''<summary>システム稼動市区町村名有効</summary>
    Public ReadOnly Property Isシステム稼動市区町村名有効() As Boolean
        Get
            Return mstr自治体市区町村名 <> ""
        End Get
    End Property
    '''<summary>自治体名市区町村名削除オプション</summary>
    Friend オプション_自治体住所削除 As Boolean = False
    '''<summary>市区町村名住所削除オプション</summary>
    Friend オプション_市区町村住所削除 As Boolean = False
    '''<summary>異動先住所オプション</summary>
    Friend オプション_異動先住所 As Boolean = False
    '''<summary>カナ氏名変換オプション</summary>
    Friend オプション_カナ氏名変換 As Boolean = False

    ''' <summary>
    ''' Digits per generation in the relation code. The host width sets the step that cuts code 062
    ''' data into generations, and the system width sets how many spaces replace a rejected
    ''' generation.
    ''' </summary>
    Private mint続柄コード１世代自桁数 As Integer = AppGlobal.System.RelationSystemCode
    Private mint続柄コード１世代ホスト桁数 As Integer = AppGlobal.System.RelationHostCode

    '''<summary>桁別設定情報</summary>
    Private m桁別設定情報(-1) As st項目
    '''<summary>項目別設定情報</summary>
    Private m項目別設定情報(-1) As st項目
    ''' <summary>
    ''' Three arrays with one entry per item index, rebuilt by 項目別設定情報作成. The length array is filled
    ''' only for fixed-length files and stays empty for CSV, while gap items carry "" as their name
    ''' and attribute.
    ''' </summary>
    Private mint項目長配列(-1) As Integer
    Private mstr項目名配列(-1) As String
    Private mstr項目属性配列(-1) As String

    ''' <summary>自治体情報マスタ有効</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Is自治体情報マスタ有効() As Boolean
        Get
            ' Unavailable until 参照情報取得 has stored a table with rows. An empty table also counts as
            ' unavailable, and オプション修正 then switches off the destination-address option.
            If IsNothing(Me.mst自治体コード) Then Return False
            If Me.mst自治体コード.Rows.Count < 1 Then Return False
            Return True
        End Get
    End Property
    ''' <summary>頁番号の取込みあり</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Is頁番号取り込み() As Boolean
        Get
            ' Code 023 is the code saved into 頁番号, so this is true once any detail of any item
            ' carries it. While the per-item layout is still empty it is false.
            Return Is取り込み項目設定("023")
        End Get
    End Property

    ''' <summary>項目長配列</summary>
    Public ReadOnly Property 項目長配列() As Integer()
        Get
            Return mint項目長配列
        End Get
    End Property
    ''' <summary>項目名配列</summary>
    Public ReadOnly Property 項目名配列() As String()
        Get
            Return mstr項目名配列
        End Get
    End Property
    ''' <summary>項目属性配列</summary>
    Public ReadOnly Property 項目属性配列() As String()
        Get
            Return mstr項目属性配列
        End Get
    End Property
    ''' <summary>指定項目コードの取込み設定がある場合  戻り値True</summary>
    Private Function Is取り込み項目設定(ByVal str取り込み項目コード As String) As Boolean
        ' Scans the per-item settings, not the per-position ones, so it reflects only the layout
        ' built by 項目別設定情報作成. The outer Exit For stops as soon as the inner loop has set the
        ' result.
        Dim i, j As Integer
        Is取り込み項目設定 = False
        For i = 0 To Me.m項目別設定情報.GetUpperBound(0)
            For j = 0 To Me.m項目別設定情報(i).詳細項目件数 - 1
                If Me.m項目別設定情報(i)(j).str項目CD = str取り込み項目コード Then
                    Is取り込み項目設定 = True
                    Exit For
                End If
            Next
            If Is取り込み項目設定 Then Exit For
        Next
    End Function

    ''' <summary>ＤＢ登録データ</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property ＤＢ登録データ() As C選挙人台帳管理.st選挙人台帳
        Get
            ' Holds the record built by the latest 取込データＤＢ登録用取得. When 取込データ識別 stops after a failed
            ' check without force registration, the record from the previous call is still
            ' returned.
            Return mobj選挙人台帳
        End Get
    End Property

    ''' <summary>
    ''' Loads the item-name masters, then the municipality table, then sets up the linkage object,
    ''' stopping at the first failure. A linkage failure also hands over its exception through 発生例外.
    ''' This must run before any record is checked, because the value checks read these masters.
    ''' </summary>
    Friend Function 初期設定() As Boolean
        初期設定 = 項目名データ検索実行()
        If 初期設定 Then 初期設定 = 参照情報取得()

        If 初期設定 Then
            With mobj他システム連携
                初期設定 = .初期設定()
                If Not 初期設定 Then
                    mstrエラー内容 = .エラー内容
                    発生例外 = .発生例外
                End If
            End With
        End If
    End Function

#Region "１項目設定情報構造体"
    ''' <summary>取込データ取得エラー情報構造体</summary>
    ''' <remarks></remarks>
    Friend Structure st取込エラー
        ''' <summary>
        ''' One flag per kind of failure found in a field. An item's flags are reset by assigning a
        ''' fresh default structure to it before each record.
        ''' </summary>
        Public bln必須項目未設定 As Boolean
        Public bln該当値以外 As Boolean
        Public bln日付形式不一致 As Boolean
        Public blnデータ長オーバー As Boolean
        Public bln項目コード未登録 As Boolean
        Public bln異動事由なし As Boolean
        Public bln全角項目半角あり As Boolean
        Public bln非数値データ As Boolean

        ''' <summary>
        ''' Set by 取込データＤＢ登録用取得 on each voting item when the linkage object reports a logical error;
        ''' the linkage message is kept in the string field beside it.
        ''' </summary>
        Public bln投票情報論理エラー As Boolean
        Public str投票情報論理エラー As String

        Public bln取込項目マスタ不正 As Boolean

        Friend Sub エラークリア()

        End Sub
        ''' <summary>
        ''' True when any flag is set. In that case each flag is ORed into the passed accumulator,
        ''' so merging never clears a flag and one accumulator can gather the errors of many fields.
        ''' </summary>
        Friend Function Isエラー(ByRef obj取込エラー As st取込エラー) As Boolean
            Isエラー = False
            ' The message string alone does not count as an error; only the Boolean flags are
            ' tested.
            If (Me.blnデータ長オーバー Or Me.bln該当値以外 Or Me.bln項目コード未登録 Or Me.bln取込項目マスタ不正 _
                Or Me.bln日付形式不一致 Or Me.bln必須項目未設定 Or Me.bln異動事由なし Or Me.bln全角項目半角あり Or Me.bln非数値データ _
                Or Me.bln投票情報論理エラー) Then
                Isエラー = True
                If Not IsNothing(obj取込エラー) Then
                    obj取込エラー.blnデータ長オーバー = obj取込エラー.blnデータ長オーバー Or Me.blnデータ長オーバー
                    obj取込エラー.bln該当値以外 = obj取込エラー.bln該当値以外 Or Me.bln該当値以外
                    obj取込エラー.bln項目コード未登録 = obj取込エラー.bln項目コード未登録 Or Me.bln項目コード未登録
                    obj取込エラー.bln取込項目マスタ不正 = obj取込エラー.bln取込項目マスタ不正 Or Me.bln取込項目マスタ不正
                    obj取込エラー.bln日付形式不一致 = obj取込エラー.bln日付形式不一致 Or Me.bln日付形式不一致
                    obj取込エラー.bln必須項目未設定 = obj取込エラー.bln必須項目未設定 Or Me.bln必須項目未設定
                    obj取込エラー.bln異動事由なし = obj取込エラー.bln異動事由なし Or Me.bln異動事由なし
                    obj取込エラー.bln全角項目半角あり = obj取込エラー.bln全角項目半角あり Or Me.bln全角項目半角あり
                    obj取込エラー.bln非数値データ = obj取込エラー.bln非数値データ Or Me.bln非数値データ
                    obj取込エラー.bln投票情報論理エラー = obj取込エラー.bln投票情報論理エラー Or Me.bln投票情報論理エラー
                    ' The message is copied only from a structure whose flag is set, and it
                    ' replaces any earlier message in the accumulator.
                    If Me.bln投票情報論理エラー Then
                        obj取込エラー.str投票情報論理エラー = Me.str投票情報論理エラー
                    End If

                End If
            End If
        End Function

    End Structure

    ''' <summary>１項目設定データ格納用構造体</summary>
    ''' <remarks></remarks>
    Private Structure st項目
        ''' <summary>取込データ</summary>
        ''' <remarks></remarks>
        Friend str取込値 As String
        ''' <summary>詳細データ設定位置 INDEX</summary>
        ''' <remarks></remarks>
        Friend int詳細Index As Integer
        ''' <summary>項目データチェックエラー</summary>
        ''' <remarks></remarks>
        Friend strエラー As st取込エラー
        ''' <summary>項目詳細情報(複数）</summary>
        ''' <remarks></remarks>
        Friend 項目詳細() As st項目設定
        '''<summary>異動事由コード設定で「最新異動事由を無効化する」の場合</summary>
        Friend str無効化異動事由コード() As String
        ''' <summary>
        ''' In the per-position array, this is the index of the item the position maps to, set by
        ''' 項目別設定情報作成. It lets condition start positions be turned into item indexes.
        ''' </summary>
        Friend 項目Index As Integer

        ''' <summary>項目詳細</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Friend ReadOnly Property 詳細項目(ByVal intIndex As Integer) As st項目設定
            Get
                ' Default property, so obj(j) on an st項目 yields detail j; m項目別設定情報(i)(0)
                ' throughout the class is the first detail of item i.
                Return Me.項目詳細(intIndex)
            End Get
        End Property

        ''' <summary>詳細項目件数</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend ReadOnly Property 詳細項目件数() As Integer
            Get
                ' A position that never received a detail has a Nothing array and reports zero,
                ' which is how gaps are recognized.
                If IsNothing(Me.項目詳細) Then Return 0
                Return Me.項目詳細.GetLength(0)
            End Get
        End Property
        ''' <summary>
        ''' Grows the detail array by one and keeps the order of addition. The first detail added at
        ''' a position becomes detail 0, whose width, name and attribute stand for the whole item.
        ''' </summary>
        Friend Sub 詳細項目追加(ByVal obj項目詳細 As st項目設定)
            Dim int As Integer = 0
            If Not IsNothing(Me.項目詳細) Then int = Me.項目詳細.GetUpperBound(0) + 1
            ReDim Preserve Me.項目詳細(int)
            Me.項目詳細(int) = obj項目詳細
        End Sub
    End Structure

    ''' <summary>異動事由（種別 && コード）情報</summary>
    ''' <remarks></remarks>
    Private Structure st異動事由
        ''' <summary>
        ''' Movement-reason pairs are collected while the items are scanned and saved only after the
        ''' loop. By then the destination municipality code, which 取込データＤＢ登録用異動情報保存 reads, may have
        ''' been filled by a later item.
        ''' </summary>
        Public str異動事由種別 As String
        Public str異動事由コード As String
    End Structure

    ''' <summary>複数項目条件読込値・登録値</summary>
    ''' <remarks></remarks>
    Friend Structure st複数項目条件
        ''' <summary>
        ''' Read value and registration value of one condition; int位置 selects which field's data is
        ''' compared against the read value.
        ''' </summary>
        Public int位置 As Integer
        Public str読込値 As String
        Public str登録値 As String
    End Structure

    ''' <summary>１項目の該当値１データの設定情報</summary>
    ''' <remarks></remarks>
    Friend Structure st項目設定
        Public str項目CD As String                  '項目コード
        Public str項目名 As String                  '項目名
        Public bln必須 As Boolean                   '必須＝True
        ''' <summary>
        ''' The first character selects the branch in 取込データチェック. The rest is a length limit or, for
        ''' c, the lookup category; for example "cA1" checks the value against the relation master.
        ''' </summary>
        Public str属性 As String                   '取込みデータの属性：n:数値　z:文字　j:自治体
        Public str個別属性 As String
        Public blnNull不可 As Boolean              'null 不可=True
        Public str型 As String                     '型 t:時刻　d：日付　c：項目コード　f:フラグ
        ''' <summary>
        ''' Parsed with CInt for the fixed-length layout, so a fixed-length detail needs a numeric
        ''' width. In 項目別データ識別 it also truncates the trimmed value; for example "ABCDE" with width 3
        ''' becomes "ABC".
        ''' </summary>
        Public str幅 As String                     '固定長の場合　幅（byte)：CSVの場合 最大長(byte)
        Public str該当値 As String                   '該当値
        Public int行番号 As Integer                 '設定情報の行番号
        Public str取込値 As String                   '取込データ
        ''' <summary>
        ''' Substitution rule for 登録データ設定: 0 keeps an existing value or joins to it, 1 overwrites,
        ''' and any other value keeps the existing value. For code 141, a value above 1 also skips
        ''' later dates.
        ''' </summary>
        Public int代替 As Integer                   '代替
        ''' <summary>
        ''' Join direction used by 登録データ設定 when the target is already filled and the substitution
        ''' setting is 0: 1 puts the new value in front, 2 puts it behind.
        ''' </summary>
        Public int結合 As Integer                    '結合 0:無し 1:取込+登録後　2:登録後＋取込
        Public str結合区切り As String               '結合区切り文字
        Public bln結合後クリア済み As Boolean       '項目結合後のクリア済(True)
        ''' <summary>
        ''' A value of 1 runs 複数項目条件置き換え for the item; a negative value blanks the item's data
        ''' before any check.
        ''' </summary>
        Public int複数項目条件 As Integer            '複数項目の条件 16=16項目のデータが全てブランクの場合　0 15=15項目のデータが全てブランクの場合 
        ''' <summary>
        ''' Positions hold start positions until 項目別設定情報作成 rewrites them to item indexes plus one.
        ''' Position 0 means the item itself.
        ''' </summary>
        Public 複数項目条件情報() As st複数項目条件
        ''' <summary>
        ''' Used by 複数項目条件置き換え when some condition field is non-blank but no read value matched.
        ''' </summary>
        Public str登録デフォルト値 As String        '該当値指定、typeが日付で「今」を設定した場合 ""+"*"
        ''' <summary>
        ''' Any non-Nothing value, even "", makes 設定チェック flag the row as invalid input.
        ''' </summary>
        Public str設定不正 As String
    End Structure
    ''' <summary>項目詳細設定値エラー</summary>
    ''' <remarks></remarks>
    Friend Structure st項目設定エラー
        ''' <summary>
        ''' Sheet-row error flags. 設定チェック indexes the caller's array by each detail's int行番号, so the
        ''' array must already cover every row number used.
        ''' </summary>
        Public bln先頭重複 As Boolean
        Public bln幅不統一 As Boolean
        Public bln項目重なり As Boolean
        Public bln該当値未設定_複数項目 As Boolean
        Public bln該当値未設定_フラグ項目 As Boolean
        Public bln該当値桁数オーバー As Boolean
        Public bln該当値同一 As Boolean
        Public bln該当値入力不正 As Boolean
    End Structure
#End Region

    ''' <summary>
    ''' The ledger record being filled. It is reset to its default at the start of every
    ''' 取込データＤＢ登録用取得 and written through 取込データＤＢ登録用項目別保存 and the movement-event helpers.
    ''' </summary>
    Private mobj選挙人台帳 As C選挙人台帳管理.st選挙人台帳
    ''' <summary>
    ''' Lookup masters loaded by 項目名データ検索実行 and chosen by category code in 項目コードデータチェック. The era
    ''' master converts date prefixes, and the municipality master supplies mstr自治体コード.
    ''' </summary>
    Private mobj項目名管理_投票区 As C項目名管理
    Private mobj項目名管理_続柄 As C項目名管理
    Private mobj項目名管理_町丁目 As C項目名管理
    Private mobj項目名管理_選挙人属性 As C項目名管理
    Private mobj項目名管理_国籍区分 As C項目名管理
    Private mobj項目名管理_和暦元号 As C項目名管理
    Private mobj項目名管理_自治体 As C項目名管理
    Private mobj項目名管理_投票状態 As C項目名管理
    Private mobj項目名管理_ホスト変換選挙人属性 As C項目名管理
    Private mobj項目名管理_他システム連携_受付区分 As C項目名管理
    Private mobj項目名管理_他システム連携_投票状態 As C項目名管理

    ''' <summary>
    ''' Strings copied through unchanged by 外字チェック全角変換 while the rest of a z value is widened. The
    ''' array starts empty, so by default every character is converted.
    ''' </summary>
    Friend 外字文字列(-1) As String

    ''' <summary>
    ''' Election data for the chosen day and list kind. The voting-information helpers read it by
    ''' index, so 選挙情報取得 must run before records with codes A to G.
    ''' </summary>
    Private mobjElectionData配列() As ElectionData

    ''' <summary>
    ''' Shared by all records. Its own setup runs in 初期設定, and after each record 連携用ＤＢ登録値設定 sees the
    ''' finished ledger record and may report a logical error.
    ''' </summary>
    Private mobj他システム連携 As New Cホスト連携_他システム連携()


    Friend ReadOnly Property 他システム種別() As String
        Get
            Return mobj他システム連携.他システム種別
        End Get
    End Property

    ''' <summary>エラー内容</summary>
    Public ReadOnly Property エラー内容() As String
        Get
            エラー内容 = mstrエラー内容
        End Get
    End Property

    ''' <summary>
    ''' Exception from the linkage object's failed setup, copied in 初期設定. 参照情報取得 keeps only the
    ''' message text of its own exceptions.
    ''' </summary>
    Friend 発生例外 As Exception = Nothing

    ''' <summary>
    ''' Empties only the per-position settings; the per-item arrays are rebuilt from scratch the
    ''' next time 設定チェック succeeds.
    ''' </summary>
    Friend Overloads Sub 設定クリア()
        ReDim Me.m桁別設定情報(-1)

    End Sub
    Friend Overloads Sub 設定追加(ByVal str先頭 As String, ByRef obj項目設定 As st項目設定)
        ' The start position text is converted to Integer implicitly, so non-numeric text throws.
        ' The array grows to reach that position, and index 0 is never examined by the later
        ' loops. Two calls with "5" give position 5 two details.
        Dim int As Integer = str先頭
        If Me.m桁別設定情報.GetUpperBound(0) < int Then
            ReDim Preserve Me.m桁別設定情報(int)
        End If
        Me.m桁別設定情報(int).詳細項目追加(obj項目設定)

    End Sub

    ''' <summary>
    ''' Validates the per-position settings and writes row-keyed flags into エラー情報. Every position is
    ''' checked before returning, so one call reports all problems. The result is True only when no
    ''' check failed, and only then are the per-item layout and the 312/313 and 201 flags built.
    ''' </summary>
    Friend Function 設定チェック(ByVal enmファイル形式 As ファイル形式enum, ByRef エラー情報() As st項目設定エラー) As Boolean
        Dim blnエラー As Boolean = True
        Dim bln異動事由 As Boolean = False
        ' Starts at 1 because positions are 1-based start positions and slot 0 is never filled by
        ' a real layout.
        For i As Integer = 1 To Me.m桁別設定情報.GetUpperBound(0)
            If Me.m桁別設定情報(i).詳細項目件数 >= 1 Then
                'フラグ項目は該当値必須
                'データ項目(コード以外)　detail情報が複数の場合　全て該当値必須
                For j As Integer = 0 To Me.m桁別設定情報(i).詳細項目件数 - 1
                    ' Flag and movement-reason details carry the values to be matched, so an empty
                    ' 該当値 could never match and is reported.
                    If Me.m桁別設定情報(i)(j).str属性 = mstr項目属性_フラグ Or Me.m桁別設定情報(i)(j).str属性 = mstr項目属性_異動事由 Then
                        If Me.m桁別設定情報(i)(j).str該当値 = "" Then
                            エラー情報(Me.m桁別設定情報(i)(j).int行番号).bln該当値未設定_フラグ項目 = True
                            blnエラー = False
                        End If
                    End If
                    ' A non-Nothing str設定不正 means the sheet cell for this detail was unusable.
                    If Not IsNothing(Me.m桁別設定情報(i)(j).str設定不正) Then
                        エラー情報(Me.m桁別設定情報(i)(j).int行番号).bln該当値入力不正 = True
                        blnエラー = False
                    End If
                Next
                ' Several details at one position mean the value chooses or slices among them, so
                ' each detail needs its own value. For example, two details "1" and "1" at
                ' position 4 are both flagged as identical.
                If Me.m桁別設定情報(i).詳細項目件数 >= 2 Then
                    '複数項目の場合
                    For j As Integer = 0 To Me.m桁別設定情報(i).詳細項目件数 - 1
                        If Me.m桁別設定情報(i)(j).str該当値 = "" Then
                            エラー情報(Me.m桁別設定情報(i)(j).int行番号).bln該当値未設定_複数項目 = True
                            blnエラー = False
                        End If
                        ' Only a movement-reason detail at a position with two or more details
                        ' counts here; a lone one is later demoted to a flag.
                        If Me.m桁別設定情報(i)(j).str属性 = mstr項目属性_異動事由 Then bln異動事由 = True
                    Next
                    '該当値同一チェック
                    For j As Integer = 0 To Me.m桁別設定情報(i).詳細項目件数 - 2
                        For k As Integer = j + 1 To Me.m桁別設定情報(i).詳細項目件数 - 1
                            ' In a fixed-length file all details at one position must share a
                            ' width, or the record could not be cut consistently. Each pair is
                            ' compared, so widths 2, 2 and 3 flag all three rows, since each 2
                            ' differs from the 3.
                            If enmファイル形式 = ファイル形式enum.固定長 Then
                                If Me.m桁別設定情報(i)(j).str幅 <> Me.m桁別設定情報(i)(k).str幅 Then
                                    エラー情報(Me.m桁別設定情報(i)(j).int行番号).bln幅不統一 = True
                                    エラー情報(Me.m桁別設定情報(i)(k).int行番号).bln幅不統一 = True
                                    blnエラー = False
                                End If
                            End If
                            ' Empty values were already flagged above and are not compared. Under
                            ' Option Compare Text this equality test ignores case.
                            If Me.m桁別設定情報(i)(j).str該当値 <> "" Then
                                If Me.m桁別設定情報(i)(j).str該当値 = Me.m桁別設定情報(i)(k).str該当値 Then
                                    エラー情報(Me.m桁別設定情報(i)(j).int行番号).bln該当値同一 = True
                                    エラー情報(Me.m桁別設定情報(i)(k).int行番号).bln該当値同一 = True
                                    blnエラー = False
                                End If
                            End If
                        Next
                    Next

                End If

                ' In a fixed-length file, an item starting at i covers i to i plus width minus 1,
                ' and any detail starting inside that span overlaps it. For i=3 and width 4,
                ' positions 4, 5 and 6 must be empty; if one is not, the rows at both positions
                ' are flagged.
                If enmファイル形式 = ファイル形式enum.固定長 Then
                    Dim blnOverwrite As Boolean = False
                    For j As Integer = i + 1 To i + CInt(Me.m桁別設定情報(i)(0).str幅) - 1
                        If j > Me.m桁別設定情報.GetUpperBound(0) Then Exit For
                        If Me.m桁別設定情報(j).詳細項目件数 <> 0 Then
                            blnOverwrite = True
                            For k As Integer = 0 To Me.m桁別設定情報(j).詳細項目件数 - 1
                                エラー情報(Me.m桁別設定情報(j)(k).int行番号).bln項目重なり = True
                            Next
                        End If
                    Next
                    If blnOverwrite Then
                        For j As Integer = 0 To Me.m桁別設定情報(i).詳細項目件数 - 1
                            エラー情報(Me.m桁別設定情報(i)(j).int行番号).bln項目重なり = True
                        Next
                        blnエラー = False
                    End If
                End If
            End If
        Next
        ' When no multi-detail movement reason exists, every movement-reason detail is rewritten
        ' to the flag form. 項目別データ識別 blanks such a value when it matches nothing, instead of
        ' trying the invalidation code.
        If Not bln異動事由 Then
            For i As Integer = 1 To Me.m桁別設定情報.GetUpperBound(0)
                If Me.m桁別設定情報(i).詳細項目件数 >= 1 Then
                    '異動事由の複数設定がない場合 異動事由フラグとして扱う
                    For j As Integer = 0 To Me.m桁別設定情報(i).詳細項目件数 - 1
                        If Me.m桁別設定情報(i)(j).str属性 = mstr項目属性_異動事由 Then
                            Me.m桁別設定情報(i).項目詳細(j).str属性 = mstr項目属性_異動事由フラグ
                        End If
                    Next
                End If
            Next
        End If
        ' The layout and derived flags are built only when all checks pass, so a failed check
        ' leaves the earlier per-item layout in place.
        If blnエラー Then
            Call 項目別設定情報作成(enmファイル形式)
            ' Set to True when either 313 or 312 is not among the imported item codes. It makes
            ' 取込データＤＢ登録用異動情報保存 recompute reason codes 12 and 13 from the destination code.
            If Not Me.Is取り込み項目設定("313") OrElse Not Me.Is取り込み項目設定("312") Then
                Me.mbln異動事由県内県外判定 = True
            End If
            ' True when code 201 is imported; otherwise a non-movement import stores 201 as "1" in
            ' 取込データＤＢ登録用取得.
            Me.mbln選挙人属性取込 = Me.Is取り込み項目設定("201")
        End If
        Return blnエラー
    End Function


    ''' <summary>項目別設定情報 作成</summary>
    ''' <param name="enmファイル形式"></param>
    ''' <remarks></remarks>
    Private Sub 項目別設定情報作成(ByVal enmファイル形式 As ファイル形式enum)
        ' Collapses start positions into item indexes that match the split record. For a
        ' fixed-length file with details at position 1 (width 3) and position 6 (width 2) and
        ' upper bound 7, item 0 is position 1 with length 3, positions 4 and 5 form gap item 1
        ' with length 2, and item 2 is position 6. A CSV layout instead maps every position to one
        ' column, empty ones included.
        Dim i, intIndex, intバイト数 As Integer
        intIndex = -1
        ' True while inside a run of empty positions, so consecutive gaps merge into one gap item.
        ' A leading gap still opens its own item because intIndex is still -1.
        Dim blnフラグ As Boolean = True
        ReDim Me.mint項目長配列(-1)
        ReDim Me.mstr項目名配列(-1)
        ReDim Me.mstr項目属性配列(-1)
        ReDim Me.m項目別設定情報(-1)
        ' All derived indexes are reset first, so a rebuilt layout keeps no stale positions.
        Me.個人番号項目Index = -1
        住所コードIndex = -1
        番地コードIndex = -1
        号コードIndex = -1
        枝番コードIndex = -1
        住所コード最大文字数 = 0
        For i = 1 To Me.m桁別設定情報.GetUpperBound(0)
            If Me.m桁別設定情報(i).詳細項目件数 >= 1 Then
                blnフラグ = False
                intIndex = intIndex + 1
                If enmファイル形式 = ファイル形式enum.固定長 Then
                    ReDim Preserve Me.mint項目長配列(intIndex)
                    ' The width of detail 0 stands for the item; 設定チェック has already required equal
                    ' widths for all of its details.
                    intバイト数 = CInt(Me.m桁別設定情報(i)(0).str幅)
                    Me.mint項目長配列(intIndex) = intバイト数
                End If
                ReDim Preserve Me.mstr項目名配列(intIndex)
                Me.mstr項目名配列(intIndex) = Me.m桁別設定情報(i)(0).str項目名
                ReDim Preserve Me.mstr項目属性配列(intIndex)
                Me.mstr項目属性配列(intIndex) = Me.m桁別設定情報(i)(0).str属性
                ReDim Preserve Me.m項目別設定情報(intIndex)
                ' The whole position entry, details included, becomes the item entry; only detail
                ' 0 supplies the name, attribute and length.
                Me.m項目別設定情報(intIndex) = Me.m桁別設定情報(i)
                Me.m桁別設定情報(i).項目Index = intIndex
                If enmファイル形式 = ファイル形式enum.固定長 Then
                    ' Jumps over the positions the item covers. With the For increment, the next
                    ' visited position is i plus width; for example, 1 plus 3 gives 4.
                    i = i + (intバイト数 - 1)
                End If
                If intIndex >= 0 Then
                    '項目コード str項目CD 000
                    Select Case Me.m項目別設定情報(intIndex)(0).str項目CD
                        ' Remembers the item indexes of codes needed after mapping. Code 001 is
                        ' exposed through 個人番号項目Index, and codes 082 to 106 are flagged by
                        ' 住所コード文字数チェック.
                        Case "001"
                            Me.個人番号項目Index = intIndex
                        Case "082"
                            住所コードIndex = intIndex
                            ' Integer.TryParse writes 0 when the text is not a number, and a limit
                            ' of 0 skips 住所コード文字数チェック.
                            Integer.TryParse(Me.m項目別設定情報(intIndex)(0).str個別属性, 住所コード最大文字数)
                        Case "104"
                            番地コードIndex = intIndex
                            Integer.TryParse(Me.m項目別設定情報(intIndex)(0).str属性, 住所コード最大文字数)
                        Case "105"
                            号コードIndex = intIndex
                            Integer.TryParse(Me.m項目別設定情報(intIndex)(0).str属性, 住所コード最大文字数)
                        Case "106"
                            枝番コードIndex = intIndex
                            Integer.TryParse(Me.m項目別設定情報(intIndex)(0).str属性, 住所コード最大文字数)
                    End Select
                End If
                ' In movement-data mode the invalidation option applies to one item. The option
                ' must hold at least two entries, and its first entry, trimmed, must equal the
                ' loop counter as text. The whole array is attached, and 項目別データ識別 compares its
                ' second entry with unmatched data.
                If Me.Is異動データ処理 Then
                    If Me.オプション_最新異動無効化異動事由コード.Length >= 2 AndAlso i.ToString = Me.オプション_最新異動無効化異動事由コード(0).Trim Then
                        Me.m項目別設定情報(intIndex).str無効化異動事由コード = Me.オプション_最新異動無効化異動事由コード
                    End If
                End If
            ElseIf enmファイル形式 = ファイル形式enum.固定長 Then
                ' An empty position opens a new gap item only at the start or right after a real
                ' item; later empty positions extend that item.
                If intIndex < 0 Or Not blnフラグ Then
                    intIndex = intIndex + 1
                    ReDim Preserve Me.mint項目長配列(intIndex)
                    Me.mint項目長配列(intIndex) = 0
                    ReDim Preserve Me.mstr項目名配列(intIndex)
                    Me.mstr項目名配列(intIndex) = ""
                    ReDim Preserve Me.mstr項目属性配列(intIndex)
                    Me.mstr項目属性配列(intIndex) = ""
                    blnフラグ = True
                    ReDim Preserve Me.m項目別設定情報(intIndex)
                End If
                ' Each empty byte widens the gap item by one, so the item lengths still add up to
                ' the record width.
                Me.mint項目長配列(intIndex) = Me.mint項目長配列(intIndex) + 1
                Me.m桁別設定情報(i).項目Index = intIndex
            Else
                ' In a CSV layout an empty position is still a column, so it gets an item with no
                ' details to keep the item index equal to the field index.
                intIndex = intIndex + 1
                ReDim Preserve Me.mstr項目名配列(intIndex)
                Me.mstr項目名配列(intIndex) = ""
                ReDim Preserve Me.mstr項目属性配列(intIndex)
                Me.mstr項目属性配列(intIndex) = ""
                ReDim Preserve Me.m項目別設定情報(intIndex)
                Me.m桁別設定情報(i).項目Index = intIndex
            End If
        Next
        For i = 0 To Me.m項目別設定情報.Length - 1
            ' Only detail 0's conditions are rewritten, and only for items whose condition setting
            ' is 1 or more; those are the only conditions 複数項目条件置き換え reads.
            If Me.m項目別設定情報(i).詳細項目件数 >= 1 AndAlso Me.m項目別設定情報(i).項目詳細(0).int複数項目条件 >= 1 Then
                For k As Integer = 0 To Me.m項目別設定情報(i).項目詳細(0).複数項目条件情報.Length - 1
                    If Me.m項目別設定情報(i).項目詳細(0).複数項目条件情報(k).int位置 <> 0 Then
                        Dim int As Integer = Me.m項目別設定情報(i).項目詳細(0).複数項目条件情報(k).int位置
                        ' Condition positions were written as start positions and are rewritten
                        ' here to item indexes plus one, so 0 still means the item itself. This
                        ' needs a second pass because 項目Index exists
                        ' only after the first loop has visited every position. The detail arrays
                        ' are reference types, so the rewrite is seen through m桁別設定情報 as well.
                        Me.m項目別設定情報(i).項目詳細(0).複数項目条件情報(k).int位置 = Me.m桁別設定情報(int).項目Index + 1
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Checks and normalizes the split fields, then builds the ledger record when no field failed
    ''' or force registration is allowed. The result is True only if both steps succeed. The join
    ''' step can change str項目別データ in place, and str項目別エラー is redimensioned to the number of fields.
    ''' </summary>
    Friend Function 取込データ識別(ByRef str項目別データ() As String, ByRef str項目別エラー() As st取込エラー, ByRef bln強制登録可 As Boolean) As Boolean
        Dim blnエラーなし As Boolean
        blnエラーなし = True
        'データ項目別にチェック
        blnエラーなし = 項目別データ識別(str項目別データ, str項目別エラー, bln強制登録可)
        ' When the check fails and forcing is not allowed, the record is not rebuilt, so ＤＢ登録データ
        ' still returns the previous one.
        If blnエラーなし OrElse bln強制登録可 Then
            blnエラーなし = blnエラーなし And 取込データＤＢ登録用取得(str項目別エラー)
        End If

        Return blnエラーなし
    End Function

    ''' <summary>項目別データの置き換え 通常登録・異動共通処理</summary>
    ''' <param name="str項目コード">項目コード</param>
    ''' <param name="str取込データ">取込データ</param>
    ''' <returns>置き換え後のデータ 変更されない場合""を返す</returns>
    ''' <remarks></remarks>
    Private Function 項目別データ置換え(ByVal str項目コード As String, ByRef str取込データ As String) As String
        項目別データ置換え = ""

        ' Returns "" when nothing changes, and callers then keep the original value; a real result
        ' of "" cannot be told apart from no change.
        Select Case str項目コード
            ' Code 021 is left-padded with zeros to the length in AppGlobal.System.PlacePollsCode;
            ' for example, "7" becomes "007" when that length is 3. An empty value is left alone.
            Case "021"
                If str取込データ <> "" Then
                    項目別データ置換え = str取込データ.PadLeft(AppGlobal.System.PlacePollsCode, "0")
                End If
            Case "042"
                ' With the option on, code 042 is converted to narrow katakana by StrConv.
                If オプション_カナ氏名変換 Then
                    項目別データ置換え = StrConv(str取込データ, VbStrConv.Narrow + VbStrConv.Katakana)
                End If
            Case "102"
                ' Strips the leading prefecture-plus-municipality name from code 102; with the
                ' name "XY" and data "XYZ1", the result is "Z1". オプション修正 has already turned the
                ' option off when the name is empty.
                If オプション_自治体住所削除 Then
                    Dim str自治体 As String
                    str自治体 = String.Empty
                    str自治体 = Left(str取込データ, mstr自治体名.Length)
                    If mstr自治体名 = str自治体 Then
                        項目別データ置換え = str取込データ.Substring(mstr自治体名.Length)
                    End If
                End If
                ' The municipality-only prefix is tried only when the first strip changed nothing,
                ' so the two options together never remove two prefixes.
                If オプション_市区町村住所削除 Then
                    If 項目別データ置換え = "" Then
                        If str取込データ.StartsWith(mstr自治体市区町村名) Then
                            項目別データ置換え = str取込データ.Substring(mstr自治体市区町村名.Length)
                        End If
                    End If
                End If

            Case "221"

        End Select

    End Function

    ''' <summary>
    ''' Called at the start of each record check. Options that need a name or the municipality table
    ''' are switched off when those are missing, so later steps can rely on them without testing
    ''' again.
    ''' </summary>
    Private Sub オプション修正()

        If Me.Isシステム稼動自治体名有効() = False Then
            Me.オプション_自治体住所削除 = False
        End If
        If Me.Isシステム稼動市区町村名有効() = False Then
            Me.オプション_市区町村住所削除 = False
        End If
        If Me.Is自治体情報マスタ有効 = False Then
            Me.オプション_異動先住所 = False
        End If
    End Sub
    ''' <summary>項目別データ 属性に基づきチェック・設定・非該当等の識別</summary>
    ''' <param name="str項目別データ"></param>
    ''' <param name="str項目別エラー"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目別データ識別(ByRef str項目別データ() As String, _
                                     ByRef str項目別エラー() As st取込エラー, ByRef bln強制登録可 As Boolean) As Boolean
        ' Makes two passes over the items. The first merges later fields into earlier ones with
        ' the same code. The second sets each item's trimmed value, its chosen detail index (0
        ' upward, 9999 for sliced multi-detail, -1 for unmatched or missing required, -2 for gaps)
        ' and its error flags, copying errors into str項目別エラー by item index. Returns False when any
        ' item failed.
        Dim blnエラーなし As Boolean
        Dim i, j As Integer
        Dim str項目データ, str項目前半, str項目後半 As String
        Dim bln条件該当 As Boolean
        ' A default structure with every flag False. It is assigned to each item before its check,
        ' so flags from the previous record do not carry over.
        Dim strエラー As New st取込エラー
        blnエラーなし = True
        'option オプション読み込んだ時にチェック
        Call オプション修正()

        ' One error slot per field, so item indexes beyond the field count are never written.
        ReDim str項目別エラー(str項目別データ.Length - 1)
        '結合（1:取込+登録後　2:登録後＋取込）の設定を処理
        For i = 0 To Me.m項目別設定情報.GetUpperBound(0)
            ' For a record with fewer fields than items, this pass stops at the last field and the
            ' remaining items are not processed.
            If str項目別データ.GetUpperBound(0) < i Then
                Exit For
            End If
            If Me.m項目別設定情報(i).詳細項目件数 >= 1 Then
                ' An item whose detail 0 value contains "%j" and whose join setting is 1 or more
                ' absorbs the first later item with the same code. If field i is "ABC", field k is
                ' "DEF" and item k joins with 2 and "-", field i becomes "ABC-DEF"; with join 1 it
                ' becomes "DEF-ABC". An empty field i simply becomes "DEF".
                If Me.m項目別設定情報(i)(0).str該当値.IndexOf("%j") >= 0 Then
                    '項目コードとのマッチングで、結合された場合 項目コード = %j00 を処理
                    If Me.m項目別設定情報(i)(0).int結合 >= 1 Then
                        '同一項目を検索
                        For k As Integer = i + 1 To Me.m項目別設定情報.GetUpperBound(0)
                            If Me.m項目別設定情報(k).詳細項目件数 >= 1 Then
                                If Me.m項目別設定情報(k)(0).str項目CD = Me.m項目別設定情報(i).項目詳細(0).str項目CD Then
                                    ' Uses the later item's join setting and separator, with
                                    ' substitution 0, so an existing value is joined to rather
                                    ' than replaced.
                                    Me.登録データ設定(str項目別データ(i), str項目別データ(k), 0, Me.m項目別設定情報(k)(0).int結合, Me.m項目別設定情報(k)(0).str結合区切り)
                                    ' The absorbed field is blanked and marked, so the second pass
                                    ' skips it instead of saving the same data twice.
                                    str項目別データ(k) = ""
                                    Me.m項目別設定情報(k).項目詳細(0).bln結合後クリア済み = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        For i = 0 To Me.m項目別設定情報.GetUpperBound(0)
            If str項目別データ.GetUpperBound(0) < i Then
                Exit For
            End If

            ' The value is trimmed before any check, so padding in fixed-length fields never
            ' counts toward its length.
            Me.m項目別設定情報(i).str取込値 = str項目別データ(i).Trim
            Me.m項目別設定情報(i).int詳細Index = 0
            '初期化
            Me.m項目別設定情報(i).strエラー = strエラー
            Select Case Me.m項目別設定情報(i).詳細項目件数
                Case 0
                    '固定長 フラグ項目 無視する
                    '取込データは存在しないが フラグ項目等は該当値 値が存在する場合があるので
                    '取込値等のデフォルト値チェックはしない '設定不正もフラグERRORでERR扱い
                    Me.m項目別設定情報(i).int詳細Index = -2
                Case Else
                    If Me.m項目別設定情報(i)(0).str該当値.IndexOf("%j") >= 0 Then
                        ' The cleared mark is reset for the next record. This item's value is
                        ' already "", so it is skipped when saving.
                        If Me.m項目別設定情報(i)(0).bln結合後クリア済み Then
                            Me.m項目別設定情報(i).項目詳細(0).bln結合後クリア済み = False
                            Continue For
                        End If
                    End If
                    ' A negative condition setting blanks the value, and the later steps see it as
                    ' empty.
                    If Me.m項目別設定情報(i)(0).int複数項目条件 < 0 Then
                        Me.m項目別設定情報(i).str取込値 = ""
                    Else
                        Dim int幅 As Integer = 0
                        ' A failed parse leaves the width at 0, which disables truncation.
                        Integer.TryParse(Me.m項目別設定情報(i)(0).str幅, int幅)
                        If int幅 > 0 Then
                            If Me.m項目別設定情報(i).str取込値.Length > int幅 Then
                                Me.m項目別設定情報(i).str取込値 = Me.m項目別設定情報(i).str取込値.Substring(0, int幅)
                            End If
                        End If

                        '項目が異動事由・フラグ・複数項目条件の項目の場合　必須項目設定確認必須
                        If Me.m項目別設定情報(i)(0).str属性 <> mstr項目属性_異動事由 Then
                            If Me.m項目別設定情報(i)(0).str属性 <> mstr項目属性_異動事由フラグ Then
                                '------------------------------------------------------------------------------------------------------
                                ' 該当値設定・非該当　処理
                                '------------------------------------------------------------------------------------------------------
                                If Me.m項目別設定情報(i).詳細項目件数 = 1 Then
                                    Me.m項目別設定情報(i).int詳細Index = 0
                                    '項目名のみ設定処理
                                    str項目データ = 項目別データ置換え(Me.m項目別設定情報(i)(0).str項目CD, Me.m項目別設定情報(i).str取込値)
                                    If str項目データ <> "" Then Me.m項目別設定情報(i).str取込値 = str項目データ
                                    ' With setting 1, the item's value is replaced by the
                                    ' registration value of the first matching condition. When
                                    ' nothing matches and no default exists, this item and every
                                    ' field the conditions read are flagged as not matching.
                                    Select Case Me.m項目別設定情報(i)(0).int複数項目条件
                                        Case 1
                                            bln条件該当 = Me.複数項目条件置き換え(Me.m項目別設定情報(i).項目詳細(0), str項目別データ, i, str項目データ)
                                            ' Stored even on failure, so in that case the item's
                                            ' value becomes "".
                                            Me.m項目別設定情報(i).str取込値 = str項目データ
                                            If Not bln条件該当 Then
                                                blnエラーなし = False
                                                Me.m項目別設定情報(i).strエラー.bln該当値以外 = True
                                                str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                                ' Condition positions other than 0 hold the item
                                                ' index plus one, hence the minus one when flagging
                                                ' the referenced field.
                                                For j = 0 To Me.m項目別設定情報(i)(0).複数項目条件情報.Length - 1
                                                    If Me.m項目別設定情報(i)(0).複数項目条件情報(j).int位置 <> 0 Then
                                                        str項目別エラー(Me.m項目別設定情報(i)(0).複数項目条件情報(j).int位置 - 1) = Me.m項目別設定情報(i).strエラー
                                                    End If
                                                Next
                                            End If
                                        Case Else

                                    End Select

                                    ' With the split option, addresses 102, 223 and 125 are cut at
                                    ' the first separator. Both halves are checked against the
                                    ' same detail. The first half stays as the item value, and the
                                    ' second goes into detail 0's value, from where 取込データＤＢ登録用取得
                                    ' saves it as 103, 224 or 126.
                                    Select Case Me.m項目別設定情報(i)(0).str項目CD
                                        '住所１分割処理
                                        Case "102", "223", "125"
                                            If Me.オプション_住所１分割 Then
                                                str項目前半 = ""
                                                str項目後半 = ""
                                                Me.文字列２分割(Me.m項目別設定情報(i).str取込値, str項目前半, str項目後半)
                                                ' Only the first half is checked for being required;
                                                ' an empty second half is allowed.
                                                If Not Me.取込データチェック(str項目前半, Me.m項目別設定情報(i).項目詳細(Me.m項目別設定情報(i).int詳細Index), Me.m項目別設定情報(i).strエラー, bln強制登録可) _
                                                  OrElse Not Me.必須項目未設定チェック(Me.m項目別設定情報(i), bln強制登録可) Then
                                                    blnエラーなし = False
                                                    str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                                End If
                                                If Not Me.取込データチェック(str項目後半, Me.m項目別設定情報(i).項目詳細(Me.m項目別設定情報(i).int詳細Index), Me.m項目別設定情報(i).strエラー, bln強制登録可) Then
                                                    blnエラーなし = False
                                                    str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                                End If

                                                Me.m項目別設定情報(i).str取込値 = str項目前半
                                                Me.m項目別設定情報(i).項目詳細(0).str取込値 = str項目後半
                                                Continue For
                                            End If
                                        Case "062"
                                            '続柄（複数世代）連結 mint続柄コード１世代ホスト桁数>0 の場合
                                            If Me.m項目別設定情報(i)(0).str項目CD = "062" AndAlso mint続柄コード１世代ホスト桁数 > 0 Then
                                                ' Cuts the code into generations of the host width
                                                ' and rebuilds it. With host width 2 and system
                                                ' width 3, "0100" gives "01" and "00". If "01"
                                                ' passes the lookup and "00" does not, the item
                                                ' still passes because "00" is all zeros in a later
                                                ' generation, and three spaces replace it.
                                                If Me.m項目別設定情報(i).str取込値 <> "" Then
                                                    Dim str連結後続柄 As String = ""
                                                    Dim blnフラグ As Boolean = True
                                                    Dim str世代 As String
                                                    Dim int位置 As Integer
                                                    For int位置 = 1 To Me.m項目別設定情報(i).str取込値.Length Step mint続柄コード１世代ホスト桁数
                                                        str世代 = Mid(Me.m項目別設定情報(i).str取込値, int位置, mint続柄コード１世代ホスト桁数)
                                                        ' The check may rewrite the generation to its lookup
                                                        ' result, and the rewritten text is what gets
                                                        ' appended.
                                                        If Not Me.取込データチェック(str世代, Me.m項目別設定情報(i).項目詳細(Me.m項目別設定情報(i).int詳細Index), Me.m項目別設定情報(i).strエラー, bln強制登録可) Then
                                                            ' A failing first generation always fails the item;
                                                            ' later generations fail it only when they are not
                                                            ' all zeros.
                                                            If int位置 > 1 Then
                                                                '２世代目以降は０のみのコードの場合エラーとしない
                                                                blnフラグ = blnフラグ And (New String("0", mint続柄コード１世代ホスト桁数) = str世代)
                                                            Else
                                                                blnフラグ = False
                                                            End If
                                                            '半角スペース設定
                                                            str連結後続柄 = str連結後続柄 & New String(" ", mint続柄コード１世代自桁数)
                                                        Else
                                                            str連結後続柄 = str連結後続柄 & str世代
                                                        End If
                                                    Next
                                                    ' The flags in strエラー were set by the failing
                                                    ' generation checks above.
                                                    If Not blnフラグ Then
                                                        blnエラーなし = False
                                                        str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                                    End If
                                                    ' Under forced registration, a rebuilt code longer
                                                    ' than 14 characters is dropped instead of stored.
                                                    If str連結後続柄.Length > 14 AndAlso Me.Is強制登録処理 Then
                                                        str連結後続柄 = ""
                                                    End If
                                                    Me.m項目別設定情報(i).str取込値 = str連結後続柄
                                                    Continue For
                                                End If
                                            End If
                                        Case Else
                                    End Select
                                    ' OrElse skips the required check when the data check already
                                    ' failed, so in that case only the data-check flags are set.
                                    If Not Me.取込データチェック(Me.m項目別設定情報(i).str取込値, Me.m項目別設定情報(i).項目詳細(Me.m項目別設定情報(i).int詳細Index), Me.m項目別設定情報(i).strエラー, bln強制登録可) _
                                        OrElse Not Me.必須項目未設定チェック(Me.m項目別設定情報(i), bln強制登録可) Then
                                        blnエラーなし = False
                                        str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                    End If
                                Else
                                    ' Several details at one position each slice their own part of
                                    ' the value. Each detail's 該当値 holds "start,length" with a
                                    ' 1-based start. For "3,2" on "ABCDEF" the slice is "CD"; a
                                    ' start past the end gives "", and a slice running past the
                                    ' end takes the rest.
                                    Me.m項目別設定情報(i).int詳細Index = mint詳細Index_１項目複数データ
                                    ' 該当する区分を検出
                                    For j = 0 To Me.m項目別設定情報(i).詳細項目件数 - 1
                                        '開始位置,長さ
                                        Dim int開始位置 As Integer = Me.m項目別設定情報(i).項目詳細(j).str該当値.IndexOf(",")
                                        ' The two text parts of 該当値 are converted to Integer
                                        ' implicitly.
                                        Dim int開始 As Integer = Me.m項目別設定情報(i).項目詳細(j).str該当値.Substring(0, int開始位置)
                                        Dim int長さ As Integer = Me.m項目別設定情報(i).項目詳細(j).str該当値.Substring(int開始位置 + 1)
                                        Dim str値 As String = ""
                                        If Me.m項目別設定情報(i).str取込値.Length >= int開始 Then
                                            If Me.m項目別設定情報(i).str取込値.Length >= int開始 + int長さ - 1 Then
                                                str値 = Me.m項目別設定情報(i).str取込値.Substring(int開始 - 1, int長さ)
                                            Else
                                                str値 = Me.m項目別設定情報(i).str取込値.Substring(int開始 - 1)
                                            End If
                                        End If
                                        Dim str置き換え値 As String
                                        ' Replacement uses each detail's own code, so one position
                                        ' can feed fields that are treated differently.
                                        str置き換え値 = Me.項目別データ置換え(Me.m項目別設定情報(i).項目詳細(j).str項目CD, str値)
                                        If str置き換え値 <> "" Then str値 = str置き換え値
                                        If Not Me.取込データチェック(str値, Me.m項目別設定情報(i).項目詳細(j), Me.m項目別設定情報(i).strエラー, bln強制登録可) Then
                                            blnエラーなし = False
                                            str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                        ElseIf str値.Length = 0 AndAlso Me.m項目別設定情報(i).項目詳細(j).bln必須 Then
                                            Me.m項目別設定情報(i).int詳細Index = -1
                                            Me.m項目別設定情報(i).strエラー.bln必須項目未設定 = True
                                            blnエラーなし = False
                                            str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                                        End If
                                        ' Each slice is kept on its detail, and 取込データＤＢ登録用取得 saves
                                        ' every detail under its own code.
                                        Me.m項目別設定情報(i).項目詳細(j).str取込値 = str値
                                    Next
                                End If
                                Continue For
                            End If
                        End If
                        ' Lookup path for flag, movement-reason and multi-value items. The
                        ' required check runs first; then a non-empty value is searched for in
                        ' each detail's comma-separated 該当値.
                        If Not Me.必須項目未設定チェック(Me.m項目別設定情報(i), bln強制登録可) Then
                            blnエラーなし = False
                            str項目別エラー(i) = Me.m項目別設定情報(i).strエラー
                        ElseIf Me.m項目別設定情報(i).str取込値.Length > 0 Then
                            Me.m項目別設定情報(i).int詳細Index = -1
                            For j = 0 To Me.m項目別設定情報(i).詳細項目件数 - 1
                                Dim astr該当値() As String
                                ' Contains here is the LINQ method with ordinal comparison, not
                                ' Option Compare Text. For details "1,2" and "3", the value "3"
                                ' picks detail 1.
                                astr該当値 = Split(Me.m項目別設定情報(i).項目詳細(j).str該当値, ",")
                                If astr該当値.Contains(Me.m項目別設定情報(i).str取込値) Then
                                    ' A matching detail with code 312 turns the value into 12.
                                    Me.m項目別設定情報(i).int詳細Index = j
                                    ' 番号のみにする
                                    Me.m項目別設定情報(i).str取込値 = Me.m項目別設定情報(i).項目詳細(j).str項目CD.Substring(1)
                                    '該当したら検索中止
                                    Exit For
                                End If
                            Next
                            ' When no detail matched, flag-type items are blanked. A
                            ' movement-reason item becomes the DELETE marker when the attached
                            ' invalidation option's second entry equals the value, and is blanked
                            ' otherwise; blanked values are skipped when saving.
                            If Me.m項目別設定情報(i).int詳細Index = -1 Then
                                'フラグ項目は異動事由コードが削除されたためフラグを落している場合次のルーチンへ
                                If Me.m項目別設定情報(i)(0).str属性 = mstr項目属性_異動事由フラグ Then
                                    Me.m項目別設定情報(i).str取込値 = ""
                                Else
                                    ' 該当値なし
                                    If Not IsNothing(Me.m項目別設定情報(i).str無効化異動事由コード) _
                                      AndAlso Me.m項目別設定情報(i).str無効化異動事由コード.Length >= 2 _
                                      AndAlso Me.m項目別設定情報(i).str無効化異動事由コード(1) = Me.m項目別設定情報(i).str取込値 Then
                                        ' Index 0 lets the DELETE marker reach the save step,
                                        ' where it is collected as a reason code but does not
                                        ' count as a valid reason.
                                        Me.m項目別設定情報(i).int詳細Index = 0
                                        Me.m項目別設定情報(i).str取込値 = 最新異動事由削除
                                    Else
                                        Me.m項目別設定情報(i).str取込値 = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select
        Next
        Return blnエラーなし
    End Function

    ''' <summary>複数項目パターンの項目 条件による後方項目の置き換え</summary>
    ''' <param name="項目詳細">該当の項目詳細設定情報</param>
    ''' <param name="str項目別データ"></param>
    ''' <param name="int項目Index">該当項目のindex</param>
    ''' <param name="str置換えデータ"></param>
    ''' <returns>項目別データが該当した場合　戻り値True</returns>
    ''' <remarks></remarks>
    Private Function 複数項目条件置き換え(ByRef 項目詳細 As st項目設定, ByRef str項目別データ() As String, ByVal int項目Index As Integer, ByRef str置換えデータ As String) As Boolean
        ' Becomes True only when a condition matches or a default is used; it is the function's
        ' result.
        Dim blnend As Boolean = False
        Dim blnあり As Boolean = True
        ' Conditions are tried in order. Position 0 reads this item's own data; any other position
        ' is an item index plus one set in 項目別設定情報作成. The first condition whose read value equals the
        ' trimmed data supplies its registration value.
        For i As Integer = 0 To 項目詳細.複数項目条件情報.Length - 1

            If 項目詳細.複数項目条件情報(i).int位置 = 0 Then
                str置換えデータ = str項目別データ(int項目Index).Trim
            Else
                str置換えデータ = str項目別データ(項目詳細.複数項目条件情報(i).int位置 - 1).Trim
            End If
            ' blnあり stays True only while every field read so far is blank.
            If str置換えデータ <> "" Then
                blnあり = False
            End If
            If 項目詳細.複数項目条件情報(i).str読込値 = str置換えデータ Then
                str置換えデータ = 項目詳細.複数項目条件情報(i).str登録値
                blnend = True
                Exit For
            End If
        Next
        ' When nothing matched and every field was blank, the result is True with "" as the data,
        ' so blank records pass. Otherwise the default registration value is used and counts as a
        ' match. With no default, conditions expecting "1" and "2" while the fields hold "3" give
        ' "" and False.
        If Not blnend Then
            If blnあり Then
                '全てブランク
                Return True
            ElseIf 項目詳細.str登録デフォルト値 <> "" Then
                '該当値なし デフォルト値でチェックOK
                blnend = True
                str置換えデータ = 項目詳細.str登録デフォルト値
            Else
                str置換えデータ = ""
            End If
        End If
        Return blnend

    End Function
    ''' <summary>文字列２分割 住所１分割オプション設定の場合</summary>
    ''' <param name="str文字列">分割文字列</param>
    ''' <param name="str前半">out　前半</param>
    ''' <param name="str後半">out 後半 indexof=0の場合 ""</param>
    ''' <remarks></remarks>
    Private Sub 文字列２分割(ByVal str文字列 As String, ByRef str前半 As String, ByRef str後半 As String)
        '　　空白区切り"  "（半角２連続）　or　"　"（全角）で分割
        str前半 = str文字列
        ' The second half defaults to "", so a value without a separator stays whole in the first
        ' half.
        str後半 = ""
        If str文字列.Length > 0 Then
            Dim int位置 As Integer = 0
            ' Leading spaces are skipped so that a separator at the very start is not used; the
            ' first half still keeps those leading spaces.
            While str文字列.Substring(int位置, 1) = "　" OrElse str文字列.Substring(int位置, 1) = " "
                int位置 = int位置 + 1
            End While
            ' Searches from after the leading spaces for a full-width space and for two
            ' consecutive half-width spaces.
            Dim int全角空白 As Integer = str文字列.IndexOf("　", int位置)
            Dim int半角空白 As Integer = str文字列.IndexOf("  ", int位置)
            ' Whichever separator appears first wins, and it is removed: "AB  CD" gives "AB" and
            ' "CD".
            If int全角空白 > 0 And int半角空白 > 0 Then
                If int全角空白 < int半角空白 Then
                    str前半 = str文字列.Substring(0, int全角空白)
                    str後半 = str文字列.Substring(int全角空白 + 1)
                Else
                    str前半 = str文字列.Substring(0, int半角空白)
                    str後半 = str文字列.Substring(int半角空白 + 2)
                End If
            ElseIf int全角空白 > 0 Then
                str前半 = str文字列.Substring(0, int全角空白)
                str後半 = str文字列.Substring(int全角空白 + 1)
            ElseIf int半角空白 > 0 Then
                str前半 = str文字列.Substring(0, int半角空白)
                str後半 = str文字列.Substring(int半角空白 + 2)
            End If
        End If

    End Sub


    ''' <summary>必須項目未設定チェック</summary>
    ''' <param name="obj項目別設定情報">取込データ 項目情報</param>
    ''' <returns>boolean true:チェックOK</returns>
    ''' <remarks></remarks>
    Private Function 必須項目未設定チェック(ByRef obj項目別設定情報 As st項目, ByRef bln強制登録可 As Boolean) As Boolean
        ' Only an empty value can fail. In that case, any required detail sets the index to -1 and
        ' the required flag. A non-empty value always passes here.
        Dim blnチェックOK As Boolean = True
        If obj項目別設定情報.str取込値.Length = 0 Then
            'check
            For j As Integer = 0 To obj項目別設定情報.詳細項目件数 - 1
                If obj項目別設定情報.項目詳細(j).bln必須 Then
                    obj項目別設定情報.int詳細Index = -1
                    obj項目別設定情報.strエラー.bln必須項目未設定 = True
                    blnチェックOK = False
                    Exit For
                End If
            Next
        End If
        Return blnチェックOK
    End Function

    ''' <summary>取込データチェック　デフォルト値の設定など</summary>
    ''' <param name="strデータ">[ref]取込データ</param>
    ''' <param name="項目詳細">項目設定　情報</param>
    ''' <param name="strエラー">[ref]</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function 取込データチェック(ByRef strデータ As String, 項目詳細 As st項目設定, ByRef strエラー As st取込エラー, ByRef bln強制登録可 As Boolean) As Boolean
        取込データチェック = False
        ' Checks one value against a detail and may rewrite it in place; the first character of
        ' the attribute chooses the rule. Returns True when the value is accepted. When blnエラー is
        ' set and forced registration is on, the value is blanked so the record can still be
        ' stored. Failures that only set a flag, such as an unregistered code, keep their value.
        Dim str時刻フォーマット, str日付フォーマット As String
        str時刻フォーマット = ""
        str日付フォーマット = ""
        Dim blnエラー As Boolean
        Dim bln時刻エラー修正, bln日付エラー修正 As Boolean
        Dim str属性 As String
        ' Substring(0, 1) throws on an empty attribute, so every detail reaching here needs one.
        str属性 = 項目詳細.str属性.Substring(0, 1)
        blnエラー = False

        Select Case str属性
            Case "t"
                ' An all-zero or blank time counts as absent: "0000" becomes "" and is accepted.
                If strデータ = StrDup(strデータ.Length, "0") OrElse strデータ.Trim = "" Then
                    strデータ = ""
                    取込データチェック = True
                Else
                    '編集必要 時刻都日付チェック
                    str時刻フォーマット = Me.時刻データチェック(項目詳細.str型, strデータ, bln時刻エラー修正)
                    ' A non-empty result is the reformatted time; an empty result means the text
                    ' could not be parsed.
                    If str時刻フォーマット <> "" Then
                        strデータ = str時刻フォーマット
                        If Not bln時刻エラー修正 Then
                            取込データチェック = True
                        Else
                            取込データチェック = False
                            strエラー.bln日付形式不一致 = True
                        End If

                    Else
                        strエラー.bln日付形式不一致 = True
                        blnエラー = True
                    End If
                End If
            Case "d"
                ' The same rule applies to dates: "00000000" becomes "" and passes.
                If strデータ = StrDup(strデータ.Length, "0") OrElse strデータ.Trim = "" Then
                    strデータ = ""
                    取込データチェック = True
                Else
                    '編集必要 時刻都日付チェック
                    Dim blnALL9 As Boolean = False
                    str日付フォーマット = Me.日付データチェック(項目詳細.str型, strデータ, bln日付エラー修正, blnALL9)
                    ' A skipped all-9 date is stored as "" and accepted.
                    If blnALL9 Then
                        strデータ = ""
                        取込データチェック = True
                    ElseIf str日付フォーマット <> "" Then
                        ' Attribute "date" keeps the parsed yyyy/MM/dd text. Every other date
                        ' attribute is reformatted to yyyyMMdd through AppGlobal.Format.ToGG.
                        If 項目詳細.str属性 = "date" Then
                            strデータ = str日付フォーマット
                        Else
                            strデータ = AppGlobal.Format.ToGG(str日付フォーマット, "yyyyMMdd")
                        End If

                        ' A date that needed correction is stored in its corrected form, but the
                        ' check still returns False with the format flag set.
                        If Not bln日付エラー修正 Then
                            取込データチェック = True
                        Else
                            取込データチェック = False
                            strエラー.bln日付形式不一致 = True
                        End If

                    Else
                        ' An unparsable date is flagged. Slashes are removed, and a purely numeric
                        ' result is normalized, so "000/12" becomes "12". Only non-numeric text
                        ' sets blnエラー, so only that text is blanked under forced registration.
                        strエラー.bln日付形式不一致 = True
                        Dim str変換 As String = strデータ.Replace("/", "")
                        Dim int As Integer = 0
                        If Not Integer.TryParse(str変換, int) Then
                            blnエラー = True
                            strデータ = str変換
                        Else
                            strデータ = int.ToString
                        End If

                    End If
                End If
            Case "f"
                ' In movement-data mode a blank flag stays blank so the field does not take part.
                ' Otherwise the value becomes "1" when it equals one of the comma-separated values
                ' and "0" when it does not. Flags never fail.
                If Me.Is異動データ処理 AndAlso strデータ.Trim = "" Then
                    '異動データ処理時は未該当の場合異動対象外に設定する処理
                Else
                    Dim str該当値 As String
                    str該当値 = "0"
                    Dim str該当値s() As String
                    str該当値s = Split(項目詳細.str該当値, ",")
                    Dim str該当値個別 As String
                    For Each str該当値個別 In str該当値s
                        If strデータ = str該当値個別 Then
                            str該当値 = "1"
                            Exit For
                        End If
                    Next
                    strデータ = str該当値
                End If

                取込データチェック = True
            Case "j"
                'ホスト連携IDなど
                If 項目詳細.str該当値 = strデータ Then
                    ' A match stores characters 2 and 3 of the item code, so "X12" gives "12". A
                    ' mismatch stores Nothing, which the save step skips.
                    strデータ = 項目詳細.str項目CD.Substring(1, 2)
                Else
                    strデータ = Nothing
                End If
                取込データチェック = True
            ' The value must be found in the lookup master named by the rest of the attribute, and
            ' the lookup result replaces it.
            Case "c"
                '存在する項目コードか確認
                str時刻フォーマット = 項目コードデータチェック(項目詳細.str属性.Substring(1), strデータ)
                If str時刻フォーマット <> "" Then
                    ' A lookup result over 14 characters is too long for every code except 082.
                    If str時刻フォーマット.Length > 14 AndAlso 項目詳細.str項目CD <> "082" Then
                        strエラー.blnデータ長オーバー = True
                        blnエラー = True
                    Else
                        strデータ = str時刻フォーマット
                        取込データチェック = True
                    End If
                Else

                    ' When nothing is found, an empty value passes unless the detail is required.
                    ' A value of 1 to 14 characters is reported as unregistered, and a longer one
                    ' as too long; only the last case sets blnエラー.
                    Select Case strデータ.Length
                        Case 0
                            If 項目詳細.bln必須 Then
                                strエラー.bln必須項目未設定 = True
                            Else
                                取込データチェック = True
                            End If
                        Case 1 To 14
                            strエラー.bln項目コード未登録 = True
                        Case Else
                            strエラー.blnデータ長オーバー = True
                            blnエラー = True
                    End Select
                End If

            Case "z"
                'スペース吸収
                Dim blnチェックOK As Boolean = True
                Dim str半角文字 As String = ""
                ' The value passes when widening it changes nothing; widening also turns double
                ' half-width spaces into one full-width space. With the full-width option on, the
                ' widened text replaces the value and no flag is set.
                If Me.全角データチェック(strデータ, str半角文字, True) Then
                    'チェックOK 
                Else
                    If Me.オプション_全角変換 Then
                        strデータ = str半角文字
                        '変換OKの場合半角ありのエラーなし
                    Else
                        blnチェックOK = False
                        strエラー.bln全角項目半角あり = True
                    End If

                End If
                ' The length limit is the attribute after its first character, and it applies to
                ' the possibly widened value.
                str時刻フォーマット = 項目詳細.str属性.Substring(1)
                If Me.データ長チェック(strデータ, str時刻フォーマット, strエラー) Then
                    取込データチェック = blnチェックOK
                Else
                    blnエラー = True
                End If
            Case "n", "N"
                str時刻フォーマット = 項目詳細.str属性.Substring(1)
                ' A blank number is stored as "" and accepted.
                If strデータ.Trim = "" Then
                    strデータ = ""
                    取込データチェック = True

                ElseIf IsNumeric(strデータ) Then
                    ' Lower-case n normalizes the value by parsing it per code; upper-case N only
                    ' checks the length, so leading zeros survive. IsNumeric accepts forms such as
                    ' "1.5" that the parses below reject, and those are flagged as too long.
                    If str属性 = "n" Then
                        Dim byt As Byte
                        Dim int As Integer
                        Select Case 項目詳細.str項目CD
                            ' Code 041 accepts only 1 or 2 after parsing as Byte, so "01" becomes
                            ' "1". "3" is reported as unregistered, and "300", too big for a Byte,
                            ' as too long.
                            Case "041"
                                If Byte.TryParse(strデータ, byt) Then
                                    strデータ = byt.ToString
                                    If strデータ = "1" OrElse strデータ = "2" Then
                                        取込データチェック = True
                                    Else
                                        strエラー.bln項目コード未登録 = True
                                    End If
                                Else
                                    blnエラー = True
                                End If
                            ' Code 403 accepts 0, 1 or 2 after parsing as Byte.
                            Case "403"
                                If Byte.TryParse(strデータ, byt) Then
                                    strデータ = byt.ToString
                                    If byt <= 2 Then
                                        取込データチェック = True
                                    Else
                                        strエラー.bln項目コード未登録 = True
                                    End If
                                Else
                                    blnエラー = True
                                End If
                            ' Codes 001 and 061 are parsed as Long, so values beyond the Integer
                            ' range still pass.
                            Case "001", "061"
                                Dim lng As Long
                                If Long.TryParse(strデータ, lng) Then
                                    strデータ = lng.ToString
                                    取込データチェック = True
                                Else
                                    blnエラー = True
                                End If
                            Case Else
                                If Integer.TryParse(strデータ, int) Then
                                    ' With the 00-abroad option, a code 221 value of three or more
                                    ' characters is padded to five digits: "1234" gives "01234"
                                    ' and "00000" gives "00000". Shorter values are stored without
                                    ' leading zeros.
                                    If オプション_異動先00国外 AndAlso 項目詳細.str項目CD = "221" AndAlso strデータ.Length >= 3 Then
                                        strデータ = int.ToString.PadLeft(5, "0")
                                    Else
                                        strデータ = int.ToString
                                    End If
                                    取込データチェック = True
                                Else
                                    blnエラー = True
                                End If
                        End Select
                        ' Every parse failure in this branch is reported as too long.
                        If blnエラー Then
                            strエラー.blnデータ長オーバー = True
                        End If
                    ElseIf Me.データ長チェック(strデータ, str時刻フォーマット, strエラー) Then
                        取込データチェック = True
                    Else
                        blnエラー = True
                    End If
                Else
                    strエラー.bln非数値データ = True
                    blnエラー = True
                End If
            Case Else
                str時刻フォーマット = 項目詳細.str属性
                ' Hyphens are removed from codes 222, 101 and 124 before the length check, so
                ' "123-4567" counts as seven characters. Here the whole attribute is the length
                ' limit.
                Select Case 項目詳細.str項目CD
                    Case "222", "101", "124"
                        strデータ = strデータ.Replace("-", "")
                End Select
                If Me.データ長チェック(strデータ, str時刻フォーマット, strエラー) Then
                    取込データチェック = True
                Else
                    blnエラー = True
                End If

        End Select
        ' Blanking under forced registration applies only to failures that set blnエラー.
        If blnエラー AndAlso Me.Is強制登録処理 Then
            strデータ = ""
        End If

    End Function

    ''' <summary>
    ''' A non-numeric limit marks the layout itself as invalid. With the limit "10", an 11-character
    ''' value sets the too-long flag and returns False.
    ''' </summary>
    Private Function データ長チェック(ByVal strデータ As String, str項目長 As String, ByRef strエラー As st取込エラー) As Boolean
        データ長チェック = False
        If IsNumeric(str項目長) Then
            If strデータ.Length <= CInt(str項目長) Then
                データ長チェック = True
            Else
                strエラー.blnデータ長オーバー = True
            End If
        Else
            strエラー.bln取込項目マスタ不正 = True
        End If
    End Function
    ''' <summary>
    ''' Builds an hour:minute:second string and returns it reformatted, or "" when it cannot be
    ''' parsed. The expected form is the detail's type with colons removed: hhmmss or hhmm.
    ''' </summary>
    Private Function 時刻データチェック(ByVal str形式 As String, ByVal str時刻データ As String, ByRef bln時刻エラー修正 As Boolean) As String
        Dim blnPARSE時刻 As Boolean
        Dim dat時刻 As Date
        Dim str時刻フォーマット, str時刻データ1, str時刻データ2 As String
        Dim astr時刻(2) As String
        astr時刻(0) = ""
        astr時刻(1) = ""
        astr時刻(2) = ""
        Dim i As Integer
        str時刻データ1 = ""
        str時刻データ2 = ""
        str時刻フォーマット = ""
        blnPARSE時刻 = False
        Dim str形式桁 As String = str形式.Replace(":", "")
        With str時刻データ
            ' With a colon in the data, it must split into exactly three parts for
            ' "hh:mm:ss" or two for "hh:mm".
            If .IndexOf(":") > 0 Then
                ' Data with colons must split into exactly the expected number of parts.
                Dim astr As String() = str時刻データ.Split(":")
                Select Case str形式桁
                    Case "hhmmss"
                        blnPARSE時刻 = (astr.Length = 3)
                    Case "hhmm"
                        blnPARSE時刻 = (astr.Length = 2)
                End Select
                If blnPARSE時刻 Then
                    For i = 0 To astr.Length - 1
                        astr時刻(i) = astr(i)
                    Next
                End If
            ' Without colons, the length must equal the digit count or be one less, which allows a
            ' one-digit hour. With hhmm, "930" becomes "9", "30" and "00".
            ElseIf .Length = str形式桁.Length OrElse .Length = str形式桁.Length - 1 Then
                Select Case str形式桁
                    Case "hhmmss"
                        astr時刻(0) = .Substring(0, .Length - 4)
                        astr時刻(1) = .Substring(.Length - 4, 2)
                        astr時刻(2) = .Substring(.Length - 2, 2)
                        blnPARSE時刻 = True
                    Case "hhmm"
                        astr時刻(0) = .Substring(0, .Length - 2)
                        astr時刻(1) = .Substring(.Length - 2, 2)
                        astr時刻(2) = "00"
                        blnPARSE時刻 = True
                End Select
            End If
        End With
        If blnPARSE時刻 Then
            ' The parts are joined as "9:30:00" and must pass AppGlobal.Format.TryParseDate before
            ' ToGG formats them with HH:mm:ss.
            str時刻データ1 = String.Concat(astr時刻(0), ":", astr時刻(1), ":", astr時刻(2))
            If AppGlobal.Format.TryParseDate(str時刻データ1, dat時刻) Then
                str時刻データ2 = AppGlobal.Format.ToGG(str時刻データ1, "HH:mm:ss")
            End If
        End If
        Return str時刻データ2
    End Function

    ''' <summary>日付データチェック</summary>
    ''' <param name="str形式"></param>
    ''' <param name="str日付データ"></param>
    ''' <param name="bln日付エラー修正">True: 00の部分を修正した場合 </param>
    ''' <param name="blnAll9">読み飛ばし確認 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 日付データチェック(ByVal str形式 As String, ByVal str日付データ As String, ByRef bln日付エラー修正 As Boolean, ByRef blnAll9 As Boolean) As String
        ' Parses a date in one of the sheet's formats and returns it formatted as yyyy/MM/dd, or
        ' returns Nothing when it cannot be parsed; the caller's <> "" test treats Nothing as
        ' empty. Era formats start with n or nn. Slash formats are read from right to left, and
        ' the others split off the last four digits. blnAll9 reports a skipped all-9 date, and
        ' bln日付エラー修正 reports a corrected one.
        Dim dat日付 As Date
        Dim int As Integer
        Dim str日付, str日付データ1, str日付データ2 As String
        Dim str元号数字, str元号漢字 As String
        str元号漢字 = ""
        str日付データ1 = ""
        str日付データ2 = ""
        Dim astr日付(2) As String
        str元号数字 = ""
        astr日付(0) = ""
        astr日付(1) = ""
        astr日付(2) = ""
        Dim i As Integer
        blnAll9 = False

        ' For era formats, an all-9 value is recognized before conversion, because the era digit
        ' would otherwise go through the era lookup. For "nyymmdd" the data must be seven 9s.
        If str形式.StartsWith("n") AndAlso Me.オプション_日付All9読み飛ばし AndAlso str日付データ.StartsWith("9") Then
            '項目名の選択があるため yyyy/mm/dd 等のデータ確認
            Select Case str形式
                Case "nyymmdd", "nnyymmdd"
                    blnAll9 = (str日付データ = StrDup(str形式.Length, "9"))
                Case "nyy/mm/dd"
                    blnAll9 = (str日付データ = "999/99/99")
                Case "nnyy/mm/dd"
                    blnAll9 = (str日付データ = "9999/99/99")
            End Select
            If blnAll9 Then
                Return ""
            End If
        End If

        With str日付データ
            Select Case str形式
                Case "nyy/mm/dd", "nyymmdd"
                    ' The leading era digit is replaced by the era text from the era master; an
                    ' unknown digit empties the data, so parsing fails.
                    str元号漢字 = 元号数字to元号漢字(.Substring(0, 1))
                    If str元号漢字.Length <> 0 Then
                        str日付データ = str元号漢字 & .Substring(1)
                    Else
                        str日付データ = ""
                    End If
                Case "nnyy/mm/dd", "nnyymmdd"
                    ' Two-digit era numbers lose their leading zeros before the lookup, so "05" is
                    ' looked up as "5".
                    str元号漢字 = 元号数字to元号漢字(.Substring(0, 2).TrimStart("0"))
                    If str元号漢字.Length <> 0 Then
                        str日付データ = str元号漢字 & .Substring(2)
                    Else
                        str日付データ = ""
                    End If
            End Select

        End With
        With str日付データ
            If str形式.IndexOf("/") > 0 Then
                int = 2
                ' Digits collect into the day, then the month, moving to the next part at each
                ' non-digit; when the month separator is reached, the rest becomes the year.
                ' "X5/04/01" gives year "X5", month "04" and day "01".
                For i = .Length - 1 To 0 Step -1
                    str日付 = .Substring(i, 1)

                    If IsNumeric(str日付) Then
                        '数字の場合 該当項目の編集データを追加
                        astr日付(int) = str日付 & astr日付(int)
                    Else
                        int = int - 1
                    End If
                    If int = 0 Then
                        '処理終了 最初はindex 0なので int=0　年
                        '残りを設定
                        astr日付(int) = .Substring(0, i)
                        Exit For
                    End If
                Next

            Else
                ' Without slashes, the last four characters are the month and day, and the rest is
                ' the year: "20240105" gives "2024", "01" and "05". Data shorter than six
                ' characters leaves all parts empty, and parsing fails.
                If .Length >= 6 Then
                    astr日付(0) = .Substring(0, .Length - 4)
                    astr日付(1) = .Substring(.Length - 4, 2)
                    astr日付(2) = .Substring(.Length - 2, 2)
                End If

            End If

        End With
        ' A yyyy format needs a four-character year; otherwise the year is blanked and parsing
        ' fails.
        If str形式.Substring(0, 4) = "yyyy" Then
            If astr日付(0).Length <> 4 Then
                astr日付(0) = ""
            End If
        End If
        '読み飛ばし判定は該当項目が存在しない場合ありなのでチェックは必須
        If Me.オプション_日付All9読み飛ばし AndAlso str日付データ.StartsWith("9") Then
            ' A second all-9 test on the parts covers non-era formats. "99999999" splits into
            ' "9999", "99" and "99", none of which contains a non-9, so it is skipped.
            If Not mReExcept9.IsMatch(astr日付(0)) AndAlso Not mReExcept9.IsMatch(astr日付(1)) AndAlso Not mReExcept9.IsMatch(astr日付(2)) Then
                blnAll9 = True
                Return ""
            End If
        End If

        bln日付エラー修正 = False
        ' With correction on, a month or day of 0 or 00 becomes 01 and is reported, and a
        ' first-of-month fallback date is prepared.
        If Me.オプション_日付エラー修正 Then
            str日付 = StrConv(astr日付(2), VbStrConv.Narrow)
            str日付データ1 = StrConv(astr日付(1), VbStrConv.Narrow)
            If str日付 = "0" OrElse str日付 = "00" Then
                astr日付(2) = "01"
                bln日付エラー修正 = True
            End If
            If str日付データ1 = "0" OrElse str日付データ1 = "00" Then
                astr日付(1) = "01"
                bln日付エラー修正 = True
            End If
            ' Without the option this fallback stays "", so only an exact date can pass.
            str日付データ1 = astr日付(0) & "/" & astr日付(1) & "/01"
        End If
        With str日付データ
            str日付データ2 = String.Concat(astr日付(0), "/", astr日付(1), "/", astr日付(2))

            ' With the option on, an impossible day falls back to the last day of the month.
            ' "2023/02/30" fails, and the fallback "2023/02/01" plus one month minus one day gives
            ' 2023/02/28, reported as corrected.
            If AppGlobal.Format.TryParseDate(str日付データ2, dat日付) Then
                日付データチェック = AppGlobal.Format.ToGG(str日付データ2, "yyyy/MM/dd")
            ElseIf AppGlobal.Format.TryParseDate(str日付データ1, dat日付) Then
                日付データチェック = AppGlobal.Format.ToGG(dat日付.AddMonths(1).AddDays(-1), "yyyy/MM/dd")
                bln日付エラー修正 = True
            End If
        End With

    End Function
    ''' <summary>
    ''' Looks up an era number in the era master and returns its c_data, or "" when there is no
    ''' entry.
    ''' </summary>
    Private Function 元号数字to元号漢字(ByVal str元号数字 As String) As String
        Dim i As Integer
        Dim obj As C項目名管理 = Me.mobj項目名管理_和暦元号
        元号数字to元号漢字 = ""
        i = obj.項目名抽出データ検索(str元号数字)
        If i >= 0 Then
            元号数字to元号漢字 = obj(i).c_data
        End If
    End Function

    ''' <summary>取込データＤＢ登録用取得</summary>
    ''' <returns>True:登録データ取得OK</returns>
    ''' <remarks></remarks>
    Private Function 取込データＤＢ登録用取得(ByRef str項目別エラー() As st取込エラー) As Boolean
        取込データＤＢ登録用取得 = True
        ' Builds the ledger record from the checked items. Reasons are collected and saved only
        ' after the loop, and voting items are remembered for linkage errors. Then the 201
        ' default, the destination address, the address-code length, the collected reasons, the
        ' 00-abroad rule, reason validity and the linkage object are handled in that order.
        ' Returns False when any of these adds an error to str項目別エラー.
        Dim i As Integer
        Dim str異動事由ID, str異動事由, str異動事由種別, str異動先住所 As String
        str異動事由ID = ""
        str異動事由 = ""
        str異動事由種別 = ""
        Dim blnOK異動事由 As Boolean = False
        Dim int異動日Index As Integer = 0
        Dim lst異動事由情報() As Cホスト項目設定管理.st異動事由
        ReDim lst異動事由情報(-1)

        Dim str異動日 As String = ""

        Dim list異動情報 As New List(Of Integer)
        ' Assigning Nothing resets every field of the record to its default before the fill flag
        ' is raised and the event list is emptied.
        mobj選挙人台帳 = Nothing
        mobj選挙人台帳.データ設定 = True
        ReDim mobj選挙人台帳.異動情報(-1)
        ' A layout with a single item still stores the default item code and value first.
        If Me.m項目別設定情報.Length = 1 Then
            '取り込み設定が削除のみの場合
            取込データＤＢ登録用項目別保存(Me.デフォルト項目コード, Me.デフォルト項目設定値, 0)
        End If

        For i = 0 To Me.m項目別設定情報.GetUpperBound(0)
            'スキップ可の場合 int詳細Index -2
            If Me.m項目別設定情報(i).str取込値 Is Nothing OrElse Me.m項目別設定情報(i).str取込値.Length = 0 Then
                Continue For
            End If
            Select Case Me.m項目別設定情報(i).int詳細Index
                ' A non-empty value with index -1 on a movement-reason item records an event with
                ' code "0" for its kind.
                Case -1
                    '対象外（該当値設定形式で値以外or必須項目で取込値 ""
                    If Me.m項目別設定情報(i)(0).str属性 = mstr項目属性_異動事由 Then
                        blnOK異動事由 = True
                        str異動事由ID = "0"
                        str異動事由種別 = Me.m項目別設定情報(i)(0).str個別属性
                        取込データＤＢ登録用異動情報保存(str異動事由種別, str異動事由ID)
                    End If
                ' Sliced multi-detail positions save every detail under its own code.
                Case mint詳細Index_１項目複数データ
                    For x As Integer = 0 To Me.m項目別設定情報(i).詳細項目件数 - 1
                        Dim obj複数 As st項目設定 = Me.m項目別設定情報(i)(x)
                        取込データＤＢ登録用項目別保存(obj複数.str項目CD, obj複数.str取込値, obj複数.int代替)
                    Next
                Case Is >= 0
                    Dim int代替, int結合 As Integer
                    Dim str結合区切り, str項目CD As String
                    int代替 = Me.m項目別設定情報(i)(Me.m項目別設定情報(i).int詳細Index).int代替
                    int結合 = Me.m項目別設定情報(i)(Me.m項目別設定情報(i).int詳細Index).int結合
                    str結合区切り = Me.m項目別設定情報(i)(Me.m項目別設定情報(i).int詳細Index).str結合区切り
                    str項目CD = Me.m項目別設定情報(i)(Me.m項目別設定情報(i).int詳細Index).str項目CD
                    Select Case str項目CD
                        ' For code 141, once a date is held, a later date whose substitution
                        ' setting is above 1 is skipped. Otherwise the remembered date and its
                        ' item index, used for error reporting, are replaced.
                        Case "141"
                            '代替優先確認 最初に異動日が設定された場合はその後の選択しない
                            If str異動日 <> "" Then
                                If Me.m項目別設定情報(i)(Me.m項目別設定情報(i).int詳細Index).int代替 > 1 Then
                                    Continue For
                                End If
                            End If
                            str異動日 = Me.m項目別設定情報(i).str取込値
                            int異動日Index = i

                            取込データＤＢ登録用項目別保存(str項目CD, Me.m項目別設定情報(i).str取込値, int代替)

                        ' Matches any code starting with 3, compared as text. The DELETE marker is
                        ' collected like any reason but does not count as a valid one.
                        Case "3" To "3zzzzz" '異動事由
                            '異動データの設定の場合　異動事由存在を確認
                            If Me.m項目別設定情報(i).str取込値 <> 最新異動事由削除 Then
                                blnOK異動事由 = True
                            End If
                            str異動事由 = Me.m項目別設定情報(i).str取込値
                            str異動事由種別 = Me.m項目別設定情報(i)(Me.m項目別設定情報(i).int詳細Index).str個別属性
                            ReDim Preserve lst異動事由情報(lst異動事由情報.Length)
                            With lst異動事由情報(lst異動事由情報.Length - 1)
                                .str異動事由種別 = str異動事由種別
                                .str異動事由コード = str異動事由
                            End With
                        Case Else
                            ' All other codes go to the field map, and the returned category shows
                            ' which items carry voting information.
                            Dim str項目CD2 As 項目大別enum = 取込データＤＢ登録用項目別保存(str項目CD, Me.m項目別設定情報(i).str取込値, int代替, int結合, str結合区切り)
                            ' Second halves of split addresses, kept on detail 0, go into the
                            ' matching second address fields.
                            If Me.オプション_住所１分割 Then
                                Select Case str項目CD
                                    Case "102"
                                        '以下１以降は住所２
                                        Call 取込データＤＢ登録用項目別保存("103", Me.m項目別設定情報(i)(0).str取込値, 0)
                                    Case "125"
                                        '以下１以降は住所２
                                        Call 取込データＤＢ登録用項目別保存("126", Me.m項目別設定情報(i)(0).str取込値, 0)
                                    Case "223"
                                        '以下１以降は住所２
                                        Call 取込データＤＢ登録用項目別保存("224", Me.m項目別設定情報(i)(0).str取込値, 0)
                                End Select
                            End If
                            Select Case str項目CD2
                                Case 項目大別enum.投票情報
                                    list異動情報.Add(i)
                            End Select
                    End Select
            End Select
        Next
        ' A non-movement import without code 201 stores 201 as "1".
        If Not Me.Is異動データ処理 AndAlso Not Me.mbln選挙人属性取込 Then
            'OFF設定 強制設定
            Call 取込データＤＢ登録用項目別保存("201", "1", 0)
        End If
        '異動先住所設定 項目コードの取込みがない場合の設定
        If Me.オプション_異動先住所 AndAlso mobj選挙人台帳.異動先住所１ = "" AndAlso mobj選挙人台帳.異動先自治体コード <> "" Then
            ' Only reached with the destination-address option on, a destination code present and
            ' no destination address. オプション修正 keeps the option on only when the municipality table
            ' exists, so the lookup always has a table.
            str異動先住所 = Me.移動先住所取得(mobj選挙人台帳.異動先自治体コード)
            If str異動先住所 <> "" Then
                取込データＤＢ登録用項目別保存("223", str異動先住所, 0)
            End If
        End If
        ' The fill flag drops before the checks that follow.
        mobj選挙人台帳.データ設定 = False
        ' A limit of 0 skips the address-code length check.
        If Me.住所コード最大文字数 > 0 Then
            '最大 住所コード+番地+号
            If Not Me.住所コード文字数チェック(str項目別エラー) Then
                取込データＤＢ登録用取得 = False
            End If
        End If

        With mobj選挙人台帳
            ' Saved only now, so codes 12 and 13 can be recomputed from a destination code filled
            ' anywhere in the record.
            For i = 0 To lst異動事由情報.Length - 1
                Call 取込データＤＢ登録用異動情報保存(lst異動事由情報(i).str異動事由種別, lst異動事由情報(i).str異動事由コード)
            Next
            Call 異動先00国外オプション2016()
            ' With no valid reason, a movement date alone is an error on the date item unless the
            ' skip option is on. With a valid reason but neither date, reasons with code "0" are
            ' blanked and their not-matching flags are cleared.
            If blnOK異動事由 = False Then
                If Not Me.オプション_異動事由なし異動日読み飛ばし Then
                    '異動事由種別なし + 異動日指定
                    If str異動日.Length <> 0 Then
                        '異動事由なし　エラー
                        str項目別エラー(int異動日Index).bln異動事由なし = True
                        取込データＤＢ登録用取得 = False
                    End If
                End If
            ElseIf mobj選挙人台帳.異動届出日 Is Nothing AndAlso mobj選挙人台帳.異動日 Is Nothing Then
                '未設定の異動事由を無効とする場合
                Call 未定義異動コードデータ無効化(str項目別エラー)
            End If

            ' The linkage object reads the finished record. A non-empty logical error marks every
            ' voting item remembered above.
            Call mobj他システム連携.連携用ＤＢ登録値設定(mobj選挙人台帳)
            If mobj他システム連携.論理エラー <> String.Empty Then
                Dim int As Integer
                For Each int In list異動情報
                    str項目別エラー(int).bln投票情報論理エラー = True
                    str項目別エラー(int).str投票情報論理エラー = mobj他システム連携.論理エラー
                Next
                取込データＤＢ登録用取得 = False
            End If

        End With
    End Function

    ''' <summary>
    ''' Applies the 00-abroad option. If reason 11, 12 or 13 is present and the destination is
    ''' "00000", destination address 223 is overwritten with "表示". Otherwise, reason 11 or a
    ''' destination found in the municipality table keeps the destination, and in any other case 223
    ''' and 221 are cleared by overwriting them with "".
    ''' </summary>
    Private Sub 異動先00国外オプション2016()
        If Me.オプション_異動先00国外 Then
            Dim i As Integer
            Dim bln除住民, bln除住民続報, bln国外 As Boolean
            bln除住民 = False
            bln除住民続報 = False
            bln国外 = False
            With mobj選挙人台帳
                ' Only reason codes 11, 12 and 13 are looked at here.
                For i = 0 To .異動情報.GetUpperBound(0)
                    Select Case .異動情報(i).異動事由コード
                        Case "13", "12"
                            bln除住民 = True
                        Case "11"
                            bln除住民続報 = True
                    End Select
                Next
                If bln除住民 OrElse bln除住民続報 Then
                    If .異動先自治体コード = "00000" Then
                        '有効な国外除住民や国外除住民続報異動事由がある場合
                        取込データＤＢ登録用項目別保存("223", "表示", 1)
                        bln国外 = True
                    End If
                End If
                If Not bln国外 Then
                    If bln除住民続報 Then
                        bln国外 = True
                    Else
                        Dim obj自治体 As DataRow()
                        Dim strパラメータ As String = String.Empty
                        ' Single quotes are doubled so the code can sit inside the
                        ' DataTable.Select filter string.
                        strパラメータ = String.Concat("([自治体コード] = '", Replace(.異動先自治体コード, "'", "''"), "')")
                        obj自治体 = mst自治体コード.Select(strパラメータ)
                        If obj自治体.Length >= 1 Then
                            '該当自治体取得済み
                            bln国外 = True
                        End If
                    End If
                End If
                ' Substitution setting 1 makes 登録データ設定 replace existing values with "".
                If Not bln国外 Then
                    取込データＤＢ登録用項目別保存("223", "", 1)
                    取込データＤＢ登録用項目別保存("221", "", 1)
                End If
            End With
        End If
    End Sub
    ''' <summary>住所コード文字数チェック</summary>
    ''' <param name="str項目別エラー">[ref] エラー情報設定</param>
    ''' <returns>boolean True項目文字数オーバーエラー判定OK</returns>
    ''' <remarks></remarks>
    Private Function 住所コード文字数チェック(ByRef str項目別エラー() As st取込エラー) As Boolean
        住所コード文字数チェック = True
        ' Only the length of the stored address code is compared with the limit. When it is too
        ' long, each of the 082, 104, 105 and 106 items that exists is flagged, and under forced
        ' registration their fields are cleared. With a limit of 10, a 12-character code fails.
        If Not IsNothing(Me.mobj選挙人台帳.現住所住所コード) Then
            If Me.mobj選挙人台帳.現住所住所コード.Length > Me.住所コード最大文字数 Then
                If 住所コードIndex >= 0 Then
                    str項目別エラー(住所コードIndex).blnデータ長オーバー = True
                    If Me.Is強制登録処理 Then
                        mobj選挙人台帳.現住所住所コード = Nothing
                    End If
                End If
                If 番地コードIndex >= 0 Then
                    str項目別エラー(番地コードIndex).blnデータ長オーバー = True
                    If Me.Is強制登録処理 Then
                        mobj選挙人台帳.現住所_番地 = Nothing
                    End If
                End If
                If 号コードIndex >= 0 Then
                    str項目別エラー(号コードIndex).blnデータ長オーバー = True
                    If Me.Is強制登録処理 Then
                        mobj選挙人台帳.現住所_号 = Nothing
                    End If
                End If
                If 枝番コードIndex >= 0 Then
                    str項目別エラー(枝番コードIndex).blnデータ長オーバー = True
                    If Me.Is強制登録処理 Then
                        mobj選挙人台帳.現住所_枝番 = Nothing
                    End If
                End If

                住所コード文字数チェック = False

            End If
        End If
    End Function
    ''' <summary>異動情報（異動事由）にない異動事由コード0の場合　空とする</summary>
    ''' <remarks></remarks>
    Private Sub 未定義異動コードデータ無効化(ByRef str項目別エラー() As st取込エラー)
        ' Events whose code is "0" are blanked. Movement-reason items with an unmatched non-empty
        ' value have their not-matching flag in str項目別エラー cleared.
        Dim i, j As Integer
        With mobj選挙人台帳
            For i = 0 To .異動情報.Length - 1
                If .異動情報(i).異動事由コード = "0" Then
                    .異動情報(i).異動事由コード = ""
                End If
            Next
            For j = 0 To m項目別設定情報.GetUpperBound(0)
                If Not m項目別設定情報(j).str取込値 Is Nothing AndAlso m項目別設定情報(j).str取込値.Length <> 0 AndAlso m項目別設定情報(j).int詳細Index = -1 Then
                    '対象外
                    If m項目別設定情報(j)(0).str属性 = mstr項目属性_異動事由 Then
                        '異動事由コードは 対象外　取込形式は異動データだが該当コード以外の場合取込対象データ空の項目としてチェックOK
                        str項目別エラー(j).bln該当値以外 = False
                    End If
                End If
            Next

        End With
    End Sub

    ''' <summary>選挙情報を取得して設定</summary>
    ''' <param name="dat執行日"></param>
    ''' <remarks></remarks>
    Friend Sub 選挙情報取得(ByVal dat執行日 As Date, ByVal int名簿区分 As ElectionListKind)
        ' Election data for the date and list kind; 投票情報保存共通処理 and 投票情報2保存共通処理 read it by index.
        mobjElectionData配列 = AppGlobal.Election.GetElectionDataArray(dat執行日, int名簿区分)
    End Sub

    ''' <summary>複数の異動事由設定に対応</summary>
    ''' <param name="str異動事由種別"></param>
    ''' <param name="str異動事由">異動事由コード</param>
    ''' <remarks></remarks>
    Friend Sub 取込データＤＢ登録用異動情報保存(ByVal str異動事由種別 As String, ByVal str異動事由 As String)
        ' Adds one movement event for a kind and code, skipping duplicates of the same pair.
        Dim i As Integer
        Dim blnチェック As Boolean
        i = mobj選挙人台帳.異動情報.GetUpperBound(0)
        blnチェック = False
        ' In the recompute mode, codes 13 and 12 are replaced by the result for the destination
        ' code, with abroad detection enabled.
        If mbln異動事由県内県外判定 AndAlso (str異動事由 = "13" Or str異動事由 = "12") Then
            str異動事由 = Me.転出異動事由県内県外取得(Me.mobj選挙人台帳.異動先自治体コード, True)
        End If
        '国外による転出全てではなく国外による転出又は現在不詳による抹消（国外）などは該当自治体情報から判定しない
        If str異動事由 = "15" Then
            ' Code 15 is recomputed without the abroad tests, and it also sets 予備１ to "1".
            str異動事由 = Me.転出異動事由県内県外取得(Me.mobj選挙人台帳.異動先自治体コード, False)
            Me.mobj選挙人台帳.予備１ = "1"
        End If
        ' When no pair matches, the loop leaves i at the upper bound plus one, so the ReDim below
        ' appends exactly one entry; on an empty list, i ends at 0.
        For i = 0 To mobj選挙人台帳.異動情報.GetUpperBound(0)
            If mobj選挙人台帳.異動情報(i).異動事由種別 = str異動事由種別 Then
                If mobj選挙人台帳.異動情報(i).異動事由コード = str異動事由 Then
                    blnチェック = True
                    Exit For
                End If
            End If
        Next
        If Not blnチェック Then
            ReDim Preserve mobj選挙人台帳.異動情報(i)
            With mobj選挙人台帳.異動情報(i)
                .異動事由種別 = str異動事由種別
                .異動事由コード = str異動事由
            End With
        End If

    End Sub
    ''' <summary>
    ''' Returns "13" when the destination shares its first two digits with the own code or cannot be
    ''' judged. Returns "11" for the abroad cases when bln国外転出 is set, and "12" otherwise.
    ''' </summary>
    Private Function 転出異動事由県内県外取得(ByVal str異動先自治体コード As String, Optional ByVal bln国外転出 As Boolean = False) As String
        転出異動事由県内県外取得 = "13"
        ' A Nothing, empty or all-zero code cannot be judged and keeps "13".
        If str異動先自治体コード Is Nothing OrElse str異動先自治体コード.Replace("0", "").Trim.Length = 0 Then
            '判定不可
        Else
            ' A one-digit code is padded to two digits, and a code of three or more to five; "123"
            ' becomes "00123".
            Select Case str異動先自治体コード.Length
                Case 1
                    str異動先自治体コード = str異動先自治体コード.PadLeft(2, "0")
                Case Is >= 3
                    str異動先自治体コード = str異動先自治体コード.PadLeft(5, "0")
            End Select
            If Left(str異動先自治体コード, 2) = Left(mstr自治体コード, 2) Then
            Else
                If bln国外転出 Then
                    ' A first-two-digit value above 47 gives "11" when abroad detection is on.
                    ' With the 00-abroad option, a value of 0 also gives "11", as "00123" would.
                    If AppGlobal.Format.ParseInteger(Left(str異動先自治体コード, 2)) > 47 Then
                        転出異動事由県内県外取得 = "11"
                        Exit Function
                    End If
                End If
                If オプション_異動先00国外 Then
                    If bln国外転出 Then
                        If AppGlobal.Format.ParseInteger(Left(str異動先自治体コード, 2)) = 0 Then
                            転出異動事由県内県外取得 = "11"
                            Exit Function
                        End If
                    End If
                End If
                転出異動事由県内県外取得 = "12"
            End If

        End If
    End Function


    ''' <summary>
    ''' Returns an address for a destination code. Codes over two characters are padded to five and
    ''' looked up: a match gives the municipality name when the first two digits equal those of
    ''' AppGlobal.System.LocalCode, and prefecture plus municipality otherwise; no match gives "国外".
    ''' Codes of two or fewer characters give "国外" from 48 up and "" below.
    ''' </summary>
    Private Function 移動先住所取得(ByVal str異動先自治体コード As String) As String
        移動先住所取得 = ""
        If str異動先自治体コード.Length > 2 Then
            str異動先自治体コード = str異動先自治体コード.PadLeft(5, "0")
            Dim obj自治体 As DataRow()
            Dim strパラメータ As String = String.Empty
            strパラメータ = String.Concat("([自治体コード] = '", str異動先自治体コード.Replace("'", "''"), "')")
            obj自治体 = mst自治体コード.Select(strパラメータ)
            If obj自治体.Length > 0 Then
                If Left(str異動先自治体コード, 2) = Left(AppGlobal.System.LocalCode, 2) Then
                    移動先住所取得 = obj自治体(0).Item(1)
                Else
                    移動先住所取得 = obj自治体(0).Item(2) & obj自治体(0).Item(1)
                End If
            Else
                移動先住所取得 = "国外"
            End If
        Else
            If AppGlobal.Format.ParseInteger(str異動先自治体コード) >= 48 Then
                移動先住所取得 = "国外"
            End If

        End If

    End Function
    ''' <summary>
    ''' Lets the save step tell voting-information items from the rest.
    ''' </summary>
    Private Enum 項目大別enum
        その他
        投票情報
    End Enum

    ''' <summary>
    ''' Maps one item code to its ledger field and stores the value through 登録データ設定, passing on the
    ''' substitution and join settings; unknown codes are ignored. Returns 投票情報 for codes D to G,
    ''' which 取込データＤＢ登録用取得 uses to flag linkage logical errors.
    ''' </summary>
    Private Function 取込データＤＢ登録用項目別保存(ByVal str項目CD As String, ByVal str取込値 As String, ByVal int代替 As Integer, Optional ByVal int結合 As Integer = 0, Optional ByVal str結合区切り As String = "") As 項目大別enum
        Dim int As Integer
        取込データＤＢ登録用項目別保存 = 項目大別enum.その他
        Select Case str項目CD
            Case "001"
                Call 登録データ設定(mobj選挙人台帳.個人番号, str取込値, int代替, int結合, str結合区切り)
            Case "003"
                Call 登録データ設定(mobj選挙人台帳.バーコード, str取込値, int代替, int結合, str結合区切り)
            Case "026"
                Call 登録データ設定(mobj選挙人台帳.名簿登録日, str取込値, int代替, int結合, str結合区切り)
            Case "021"
                Call 登録データ設定(mobj選挙人台帳.投票区, str取込値, int代替, int結合, str結合区切り)
            Case "022"
                Call 登録データ設定(mobj選挙人台帳.簿冊番号, str取込値, int代替, int結合, str結合区切り)
            Case "023"
                Call 登録データ設定(mobj選挙人台帳.頁番号, str取込値, int代替, int結合, str結合区切り)
            Case "024"
                Call 登録データ設定(mobj選挙人台帳.行番号, str取込値, int代替, int結合, str結合区切り)
            Case "041"
                Call 登録データ設定(mobj選挙人台帳.性別, str取込値, int代替, int結合, str結合区切り)
            Case "042"
                Call 登録データ設定(mobj選挙人台帳.カナ氏名, str取込値, int代替, int結合, str結合区切り)
            Case "043"
                Call 登録データ設定(mobj選挙人台帳.漢字氏名, str取込値, int代替, int結合, str結合区切り)
            Case "044"
                Call 登録データ設定(mobj選挙人台帳.生年月日, str取込値, int代替, int結合, str結合区切り)
            Case "045"
                Call 登録データ設定(mobj選挙人台帳.カナ氏, str取込値, int代替, int結合, str結合区切り)
            Case "046"
                Call 登録データ設定(mobj選挙人台帳.カナ名, str取込値, int代替, int結合, str結合区切り)
            Case "047"
                Call 登録データ設定(mobj選挙人台帳.漢字氏, str取込値, int代替, int結合, str結合区切り)
            Case "048"
                Call 登録データ設定(mobj選挙人台帳.漢字名, str取込値, int代替, int結合, str結合区切り)
            Case "082"
                Call 登録データ設定(mobj選挙人台帳.現住所住所コード, str取込値, int代替, int結合, str結合区切り)
            Case "101"
                Call 登録データ設定(mobj選挙人台帳.現住所郵便番号, str取込値, int代替, int結合, str結合区切り)
            Case "102"
                Call 登録データ設定(mobj選挙人台帳.現住所１, str取込値, int代替, int結合, str結合区切り)
            Case "103"
                Call 登録データ設定(mobj選挙人台帳.現住所２, str取込値, int代替, int結合, str結合区切り)
            Case "104"
                Call 登録データ設定(mobj選挙人台帳.現住所_番地, str取込値, int代替, int結合, str結合区切り)
            Case "105"
                Call 登録データ設定(mobj選挙人台帳.現住所_号, str取込値, int代替, int結合, str結合区切り)
            Case "106"
                Call 登録データ設定(mobj選挙人台帳.現住所_枝番, str取込値, int代替, int結合, str結合区切り)
            Case "121"
                Call 登録データ設定(mobj選挙人台帳.転入届出日, str取込値, int代替, int結合, str結合区切り)
            Case "122"
                Call 登録データ設定(mobj選挙人台帳.転入日, str取込値, int代替, int結合, str結合区切り)
            Case "123"
                Call 登録データ設定(mobj選挙人台帳.前住所自治体コード, str取込値, int代替, int結合, str結合区切り)
            Case "124"
                Call 登録データ設定(mobj選挙人台帳.前住所郵便番号, str取込値, int代替, int結合, str結合区切り)
            Case "125"
                Call 登録データ設定(mobj選挙人台帳.前住所１, str取込値, int代替, int結合, str結合区切り)
            Case "126"
                Call 登録データ設定(mobj選挙人台帳.前住所２, str取込値, int代替, int結合, str結合区切り)
            Case "127"
                Call 登録データ設定(mobj選挙人台帳.再転入回復日, str取込値, int代替, int結合, str結合区切り)
            Case "141"
                Call 登録データ設定(mobj選挙人台帳.異動日, str取込値, int代替, int結合, str結合区切り)
            Case "142"
                Call 登録データ設定(mobj選挙人台帳.異動届出日, str取込値, int代替, int結合, str結合区切り)
            Case "201"
                Call 登録データ設定(mobj選挙人台帳.選挙人属性, str取込値, int代替, int結合, str結合区切り)
            Case "221"
                Call 登録データ設定(mobj選挙人台帳.異動先自治体コード, str取込値, int代替, int結合, str結合区切り)
            Case "222"
                Call 登録データ設定(mobj選挙人台帳.異動先郵便番号, str取込値, int代替, int結合, str結合区切り)
            Case "223"
                Call 登録データ設定(mobj選挙人台帳.異動先住所１, str取込値, int代替, int結合, str結合区切り)
            Case "224"
                Call 登録データ設定(mobj選挙人台帳.異動先住所２, str取込値, int代替, int結合, str結合区切り)
            Case "061"
                Call 登録データ設定(mobj選挙人台帳.世帯コード, str取込値, int代替, int結合, str結合区切り)
            Case "062"
                Call 登録データ設定(mobj選挙人台帳.続柄コード, str取込値, int代替, int結合, str結合区切り)
            Case "063"
                Call 登録データ設定(mobj選挙人台帳.世帯主名, str取込値, int代替, int結合, str結合区切り)
            Case "402"
                Call 登録データ設定(mobj選挙人台帳.国籍区分, str取込値, int代替, int結合, str結合区切り)
            Case "401"
                Call 登録データ設定(mobj選挙人台帳.在外選挙人証番号, str取込値, int代替, int結合, str結合区切り)
            Case "403"
                Call 登録データ設定(mobj選挙人台帳.資格区分, str取込値, int代替, int結合, str結合区切り)
            Case "202"
                Call 登録データ設定(mobj選挙人台帳.在宅代理補助者氏名, str取込値, int代替, int結合, str結合区切り)

                '外字対応の場合 外字フラグ ホストデータとして設定
            Case "903"
                Call 登録データ設定(mobj選挙人台帳.特定外字フラグ, str取込値, int代替, int結合, str結合区切り)
            Case "904"
                Call 登録データ設定(mobj選挙人台帳.メモ, str取込値, int代替, int結合, str結合区切り)
            Case "905"
                Call 登録データ設定(mobj選挙人台帳.予備１, str取込値, int代替, int結合, str結合区切り)
            Case "906"
                Call 登録データ設定(mobj選挙人台帳.予備２, str取込値, int代替, int結合, str結合区切り)
            Case "907"
                Call 登録データ設定(mobj選挙人台帳.予備３, str取込値, int代替, int結合, str結合区切り)
            Case "908"
                Call 登録データ設定(mobj選挙人台帳.予備４, str取込値, int代替, int結合, str結合区切り)
            Case "920"
                Call 登録データ設定(mobj選挙人台帳.付帯項目１, str取込値, int代替, int結合, str結合区切り)
            Case "921"
                Call 登録データ設定(mobj選挙人台帳.付帯項目２, str取込値, int代替, int結合, str結合区切り)
            Case "922"
                Call 登録データ設定(mobj選挙人台帳.付帯項目３, str取込値, int代替, int結合, str結合区切り)
            Case "923"
                Call 登録データ設定(mobj選挙人台帳.付帯項目４, str取込値, int代替, int結合, str結合区切り)
            Case "924"
                Call 登録データ設定(mobj選挙人台帳.付帯項目５, str取込値, int代替, int結合, str結合区切り)
            Case "925"
                Call 登録データ設定(mobj選挙人台帳.付帯項目６, str取込値, int代替, int結合, str結合区切り)
            Case "926"
                Call 登録データ設定(mobj選挙人台帳.付帯項目７, str取込値, int代替, int結合, str結合区切り)
            Case "927"
                Call 登録データ設定(mobj選挙人台帳.付帯項目８, str取込値, int代替, int結合, str結合区切り)
            Case "928"
                Call 登録データ設定(mobj選挙人台帳.付帯項目９, str取込値, int代替, int結合, str結合区切り)
            Case "929"
                Call 登録データ設定(mobj選挙人台帳.付帯項目１０, str取込値, int代替, int結合, str結合区切り)
            ' Voting codes A to C use the first per-election array and D to G the second; these
            ' ranges compare as text under Option Compare Text.
            Case "B00" To "B99"
                int = 投票情報保存共通処理(str項目CD)
                Call 登録データ設定(mobj選挙人台帳.投票情報(int).投票状態, str取込値, int代替, int結合, str結合区切り)
            Case "A00" To "A99"
                int = 投票情報保存共通処理(str項目CD)
                Call 登録データ設定(mobj選挙人台帳.投票情報(int).投票日, str取込値, int代替, int結合, str結合区切り)
            Case "C00" To "C99"
                int = 投票情報保存共通処理(str項目CD)
                Call 登録データ設定(mobj選挙人台帳.投票情報(int).投票時刻, str取込値, int代替, int結合, str結合区切り)
            Case "D00" To "D99"
                int = 投票情報2保存共通処理(str項目CD)
                Call 登録データ設定(mobj選挙人台帳.投票情報2(int).受付区分, str取込値, int代替, int結合, str結合区切り)
                取込データＤＢ登録用項目別保存 = 項目大別enum.投票情報
            Case "E00" To "E99"
                int = 投票情報2保存共通処理(str項目CD)
                Call 登録データ設定(mobj選挙人台帳.投票情報2(int).投票状態, str取込値, int代替, int結合, str結合区切り)
                取込データＤＢ登録用項目別保存 = 項目大別enum.投票情報
            Case "F00" To "F99"
                int = 投票情報2保存共通処理(str項目CD)
                ' F and G are dates, stored through the Date variant.
                Call 登録データ設定Date(mobj選挙人台帳.投票情報2(int).不在交付日, str取込値, int代替, int結合, str結合区切り)
                取込データＤＢ登録用項目別保存 = 項目大別enum.投票情報
            Case "G00" To "G99"
                int = 投票情報2保存共通処理(str項目CD)
                Call 登録データ設定Date(mobj選挙人台帳.投票情報2(int).不在受理日, str取込値, int代替, int結合, str結合区切り)
                取込データＤＢ登録用項目別保存 = 項目大別enum.投票情報
        End Select
    End Function
    ''' <summary>投票情報保存共通処理 取り込みデータがある場合共通で設定処理</summary>
    ''' <param name="str項目CD"></param>
    ''' <returns>補正取込Index ０開始 -1時異常</returns>
    ''' <remarks></remarks>
    Private Function 投票情報保存共通処理(ByVal str項目CD As String) As Integer
        投票情報保存共通処理 = CInt(str項目CD.Substring(1)) - 1
        ' Item "B03" gives index 2: the digits after the first character, minus one. The largest
        ' index used is tracked.
        If mobj選挙人台帳.投票情報Index最大 < 投票情報保存共通処理 Then
            mobj選挙人台帳.投票情報Index最大 = 投票情報保存共通処理
        End If
        ' On first use the array gets 100 entries, and the election IDs are copied in order for
        ' every loaded election, so 選挙情報取得 must have run.
        If IsNothing(mobj選挙人台帳.投票情報) Then
            ReDim mobj選挙人台帳.投票情報(99)

            Dim i As Integer
            For i = 0 To Me.mobjElectionData配列.Length - 1
                mobj選挙人台帳.投票情報(i).選挙ID = Me.mobjElectionData配列(i).ID
            Next
        End If

    End Function
    ''' <summary>
    ''' The index is the last two digits minus one, so "E03" gives 2. The array gets 100 entries on
    ''' first use, but the maximum index and the election ID are set only when an election exists at
    ''' that index.
    ''' </summary>
    Private Function 投票情報2保存共通処理(ByVal str項目CD As String) As Integer
        投票情報2保存共通処理 = CInt(Right(str項目CD, 2)) - 1
        If IsNothing(mobj選挙人台帳.投票情報2) Then
            ReDim mobj選挙人台帳.投票情報2(99)
        End If
        If 投票情報2保存共通処理 <= Me.mobjElectionData配列.GetUpperBound(0) Then
            If mobj選挙人台帳.投票情報2Index最大 < 投票情報2保存共通処理 Then
                mobj選挙人台帳.投票情報2Index最大 = 投票情報2保存共通処理
            End If
            mobj選挙人台帳.投票情報2(投票情報2保存共通処理).選挙ID = Me.mobjElectionData配列(投票情報2保存共通処理).ID
        End If

    End Function


    ''' <summary>
    ''' An empty field takes the new value. For a filled field with substitution 0, join mode 1
    ''' gives new+separator+old, mode 2 gives old+separator+new, and mode 0 leaves it alone.
    ''' Substitution 1 overwrites, and any other value keeps the field. With old "A", new "B" and
    ''' separator "-", mode 1 gives "B-A" and mode 2 gives "A-B".
    ''' </summary>
    Private Sub 登録データ設定(ByRef str設定先データ As String, ByVal str設定データ As String, ByVal int代替 As Integer, ByVal int結合 As Integer, ByVal str結合区切り As String)
        If str設定先データ = "" Then
            str設定先データ = str設定データ
        Else
            If int代替 = 0 Then
                If int結合 = 0 Then
                    'This case NOTHING.
                ElseIf int結合 = 1 Then
                    str設定先データ = str設定データ & str結合区切り & str設定先データ
                Else
                    str設定先データ = str設定先データ & str結合区切り & str設定データ
                End If
            ElseIf int代替 = 1 Then
                str設定先データ = str設定データ
            Else
                'This case NOTHING.取込時に設定されている
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unparsable text becomes Date.MinValue, which also counts as unset. Substitution 1 overwrites
    ''' a date that is already set; otherwise that date stays. Join settings are not used for dates.
    ''' </summary>
    Private Sub 登録データ設定Date(ByRef dat設定先データ As Date, ByVal str設定データ As String, ByVal int代替 As Integer, ByVal int結合 As Integer, ByVal str結合区切り As String)
        Dim dat As Date = Date.MinValue
        Call AppGlobal.Format.TryParseDate(str設定データ, dat)
        If dat設定先データ = Date.MinValue Then
            dat設定先データ = dat
        Else
            If int代替 = 0 Then
                'This case NOTHING.
            ElseIf int代替 = 1 Then
                dat設定先データ = dat
            Else
                'This case NOTHING.取込時に設定されている
            End If
        End If
    End Sub

    ''' <summary>システムで使用する項目名データを検索</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目名データ検索実行() As Boolean
        項目名データ検索実行 = True

        ' Loads each lookup master in a fixed order and stops at the first failure, keeping that
        ' master's error text.
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_投票区.項目名検索("02", "")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_投票区.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_続柄.項目名検索("A1", "")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_続柄.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_町丁目.項目名検索("A5", "")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_町丁目.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_選挙人属性.項目名検索("15", "")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_選挙人属性.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_国籍区分.項目名検索("R1", "")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_国籍区分.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_和暦元号.項目名検索("38", "")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_和暦元号.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_自治体.項目名検索("18", "")
            If Not 項目名データ検索実行 Then
                Me.mstrエラー内容 = Me.mobj項目名管理_自治体.エラー内容
            ElseIf Me.mobj項目名管理_自治体.項目名件数 >= 1 Then
                Me.mstr自治体コード = Me.mobj項目名管理_自治体(0).c_wk
            End If
        End If

        ' General-master searches; 項目コードデータチェック selects three of them by these same names and the
        ' host-conversion one under category 15.
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_投票状態.汎用マスタ検索("SCH12")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_投票状態.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_ホスト変換選挙人属性.汎用マスタ検索("SCH15")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_ホスト変換選挙人属性.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_他システム連携_受付区分.汎用マスタ検索("MCHR7")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_他システム連携_受付区分.エラー内容
        End If
        If 項目名データ検索実行 Then
            項目名データ検索実行 = Me.mobj項目名管理_他システム連携_投票状態.汎用マスタ検索("MCH12")
            If Not 項目名データ検索実行 Then Me.mstrエラー内容 = Me.mobj項目名管理_他システム連携_投票状態.エラー内容
        End If

    End Function
    ''' <summary>項目コードデータのチェック</summary>
    ''' <param name="str種別コード"></param>
    ''' <param name="str項目コード"></param>
    ''' <returns>項目コード不一致の場合・空欄の場合　Return ""</returns>
    ''' <remarks></remarks>
    Private Function 項目コードデータチェック(ByVal str種別コード As String, ByVal str項目コード As String) As String
        ' Returns the registered code for the host value in the category's master, or "" when none
        ' matches. An empty master accepts any non-empty value unchanged.
        Dim obj具体項目 As C項目名管理
        Dim str該当項目 As String = ""
        obj具体項目 = Nothing
        Dim blnSKey As Boolean = False
        Dim blnSKey他システム連携 As Boolean = False
        ' For category 15, the host-conversion master is used when it has entries, and it is
        ' matched on c_skey.
        Select Case str種別コード
            Case "02"
                obj具体項目 = Me.mobj項目名管理_投票区
            Case "A1"
                obj具体項目 = Me.mobj項目名管理_続柄
                blnSKey = True
            Case "A5"
                obj具体項目 = Me.mobj項目名管理_町丁目
            Case "15"
                If Me.mobj項目名管理_ホスト変換選挙人属性.項目名件数 >= 1 Then
                    obj具体項目 = Me.mobj項目名管理_ホスト変換選挙人属性
                    blnSKey = True
                Else
                    obj具体項目 = Me.mobj項目名管理_選挙人属性
                End If
            Case "R1"
                obj具体項目 = Me.mobj項目名管理_国籍区分

            Case "SCH12"
                obj具体項目 = Me.mobj項目名管理_投票状態
                blnSKey = True
            Case "MCHR7"
                obj具体項目 = Me.mobj項目名管理_他システム連携_受付区分
                blnSKey他システム連携 = True
            Case "MCH12"
                obj具体項目 = Me.mobj項目名管理_他システム連携_投票状態
                blnSKey他システム連携 = True
        End Select
        If obj具体項目.項目名件数 = 0 Then
            'データテーブルがない場合 お任せ設定チェックOK
            If str項目コード <> "" Then str該当項目 = str項目コード
        Else
            Dim i As Integer
            For i = 0 To obj具体項目.項目名件数 - 1
                Dim st項目名 As C項目名管理.st項目名 = obj具体項目(i)
                ' Masters matched on c_skey return c_key for the matching host value, and an entry
                ' whose c_skey is " " also matches an empty value. Entries with an empty c_skey
                ' fall through to the plain c_key comparison. For example, host value "01" with an
                ' entry whose c_skey is "01" and c_key is "5" returns "5".
                If blnSKey AndAlso st項目名.c_skey.Length <> 0 Then
                    'c_skey設定はTOOLメーカー対応必要
                    If st項目名.c_skey <> str項目コード AndAlso (st項目名.c_skey <> " " OrElse str項目コード <> "") Then
                        Continue For
                    Else
                        str該当項目 = st項目名.c_key
                        Exit For
                    End If
                ElseIf blnSKey他システム連携 Then
                    'blnSKey他システム連携は t_その他 該当設定登録名称取得のため c_skeyの設定を使用
                    If st項目名.c_key <> str項目コード AndAlso (st項目名.c_key <> " " OrElse str項目コード <> "") Then
                        ' Linkage masters match on c_key and return c_skey instead.
                        Continue For
                    Else
                        str該当項目 = st項目名.c_skey
                        Exit For
                    End If
                Else
                    If st項目名.c_key = str項目コード Then
                        str該当項目 = st項目名.c_key
                        Exit For
                    End If
                End If
            Next
        End If
        Return str該当項目
    End Function

#Region "置き換え 外字対応"
    ''' <summary>
    ''' Diagnostic text: every character with its AscW and Asc codes in hex, then the verdict, then
    ''' the same listing for the converted string.
    ''' </summary>
    Friend Function test全角データチェック(ByVal strデータIN As String) As String
        Dim i As Integer
        Dim str置換 As String = "" '置き換えチェックする元データ
        Dim str１文字 As String = ""
        Dim bln全角文字チェックOK As Boolean
        bln全角文字チェックOK = False

        test全角データチェック = ""
        bln全角文字チェックOK = 全角データチェック(strデータIN, str置換, True)
        For i = 0 To strデータIN.Length - 1
            str１文字 = strデータIN.Substring(i, 1)
            test全角データチェック = String.Concat(test全角データチェック, vbNewLine, "「", str１文字, "」", Hex(AscW(str１文字)), "(", Hex(Asc(str１文字)), ")")

        Next
        test全角データチェック = test全角データチェック & vbNewLine & IIf(bln全角文字チェックOK, "全角のみ", "半角あり").ToString

        For i = 0 To str置換.Length - 1
            str１文字 = str置換.Substring(i, 1)
            test全角データチェック = String.Concat(test全角データチェック, vbNewLine, "「", str１文字, "」", Hex(AscW(str１文字)), "(", Hex(Asc(str１文字)), ")")

        Next

    End Function


    ''' <summary>全角データチェック OK 戻り値True</summary>
    ''' <param name="strデータ">check datas</param>
    ''' <param name="str全角データ">out 全角変換後のデータ</param>
    ''' <param name="bln半角２To全角１">半角スペース２つを全角スペースに変換する場合 True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 全角データチェック(ByVal strデータ As String, ByRef str全角データ As String, ByVal bln半角２To全角１ As Boolean) As Boolean
        ' A value passes when conversion leaves it unchanged; the converted text is handed back
        ' for callers that may replace the value with it.
        str全角データ = 外字チェック全角変換(strデータ, bln半角２To全角１)
        Return (strデータ = str全角データ)
    End Function

    ''' <summary>
    ''' Splits the text at registered external-character strings. It finds the earliest occurrence
    ''' of any of them from the current index, converts the part before it, copies the string itself
    ''' unchanged and continues after it. The text after the last match is converted whole.
    ''' </summary>
    Private Function 外字チェック全角変換(ByVal str文字列 As String, ByVal bln半角２To全角１ As Boolean) As String
        '厳密なコード変換処理含まず
        '外字設定項目は変換しない
        Dim int開始Index, int文字検索Index As Integer
        Dim intEndIndex, intStartIndex As Integer
        Dim str外字変換 As String = ""
        Dim str該当文字列 As String = ""
        Dim str該当外字 As String = ""
        Dim str対象部 As String
        intStartIndex = 0
        Do
            '最初に出現する外字文字列を検索
            int開始Index = -1
            intEndIndex = str文字列.Length
            ' When two strings start at the same index, the first one in the array wins, because
            ' only a strictly earlier index replaces the current choice.
            For Each str該当文字列 In 外字文字列
                int文字検索Index = str文字列.IndexOf(str該当文字列, intStartIndex)
                If (int文字検索Index >= 0 AndAlso int文字検索Index < intEndIndex) Then
                    intEndIndex = int文字検索Index
                    int開始Index = int文字検索Index
                    str該当外字 = str該当文字列
                End If
            Next
            If int開始Index >= 0 Then
                'A区間 変換処理
                str対象部 = str文字列.Substring(intStartIndex, int開始Index - intStartIndex)
                str外字変換 = str外字変換 & 全角変換(str対象部, bln半角２To全角１) & str該当外字
                intStartIndex = int開始Index + str該当外字.Length
            Else
                str対象部 = str文字列.Substring(intStartIndex)
                str外字変換 = str外字変換 & 全角変換(str対象部, bln半角２To全角１)
                Exit Do
            End If

        Loop While intStartIndex < str文字列.Length
        Return str外字変換
    End Function
    ''' <summary>
    ''' When requested, double half-width spaces first become one full-width space. A backslash
    ''' becomes a full-width yen sign, characters that Shift_JIS cannot hold are kept, and
    ''' everything else is widened one character at a time.
    ''' </summary>
    Private Function 全角変換(ByVal str文字列 As String, Optional ByVal bln半角２To全角１ As Boolean = False) As String
        Dim i As Integer
        Dim str１文字 As String = ""
        Dim str戻り値 As String = ""
        If bln半角２To全角１ Then
            '半角２つ →　全角スペース　変換のみOK
            str文字列 = str文字列.Replace("  ", "　")
        End If
        For i = 0 To str文字列.Length - 1
            str１文字 = str文字列.Substring(i, 1)
            If str１文字 = "\" Then
                '半角 ￥　の半角表記＝\
                str戻り値 = String.Concat(str戻り値, "￥")
            ElseIf Isユニコード固有文字(str１文字) Then
                str戻り値 = String.Concat(str戻り値, str１文字)
            Else
                str戻り値 = str戻り値 & StrConvWide1CharVista(str１文字)
            End If

        Next
        Return str戻り値
    End Function

    ''' <summary>
    ''' Half-width voiced and semi-voiced marks are mapped explicitly to the full-width marks,
    ''' full-width ones stay as they are, and all other characters are widened by StrConv.
    ''' </summary>
    Private Function StrConvWide1CharVista(ByVal str１文字 As String) As String
        Select Case str１文字
            Case "゜"
                'This Case Nothing.
            Case "ﾟ"
                str１文字 = "゜"
            Case "゛"
                'This Case Nothing.
            Case "ﾞ"
                str１文字 = "゛"
            Case Else
                str１文字 = StrConv(str１文字, VbStrConv.Wide)
        End Select
        Return str１文字
    End Function
    ''' <summary>Shift_JISで表現できないユニコード固有文字の場合　戻り値 True</summary>
    ''' <param name="str文字列"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Isユニコード固有文字(ByVal str文字列 As String) As Boolean
        ' A character that Shift_JIS cannot encode is replaced by the encoder's fallback, so the
        ' round trip changes the string and the function returns True.
        Dim byt() As Byte
        Dim str As String = ""
        byt = System.Text.Encoding.GetEncoding("shift_jis").GetBytes(str文字列)
        str = System.Text.Encoding.GetEncoding("shift_jis").GetString(byt)
        Return str文字列 <> str

    End Function
#End Region

#Region "共通処理"
    ''' <summary>参照テーブル データセット作成</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function 参照情報取得() As Boolean
        ' Sets the two name prefixes from AppGlobal.System, loads the municipality table, and
        ' fills a missing name from the table row for the local code. Any exception makes it
        ' return False with a message.
        Dim strSQL As String = String.Empty
        Dim dtb自治体 As DataTable = Nothing
        Dim obj自治体rows() As DataRow
        Dim exp As Exception
        参照情報取得 = True

        With AppGlobal.System
            ' The full name needs both the prefecture and municipality names; the
            ' municipality-only name needs just the latter.
            If .PrefectureName <> "" AndAlso .LocalName <> "" Then
                Me.mstr自治体名 = .PrefectureName & .LocalName
            End If
            If .LocalName <> "" Then
                Me.mstr自治体市区町村名 = .LocalName
            End If
        End With

        strSQL = "SELECT [h1] AS [自治体コード], [h2] AS [市区町村名], [h7] AS [都道府県名] FROM KEN_add2 ORDER BY [h1]"
        Try
            dtb自治体 = AppGlobal.DB.GetDataTable(strSQL)
            ' An empty result leaves mst自治体コード unset, which disables the options that depend on
            ' it.
            If dtb自治体.Rows.Count > 0 Then
                Me.mst自治体コード = dtb自治体
                If Me.mstr自治体名 = "" AndAlso AppGlobal.System.LocalCode <> "" Then
                    strSQL = "(自治体コード = '" & AppGlobal.System.LocalCode & "')"
                    obj自治体rows = Me.mst自治体コード.Select(strSQL)
                    If Not obj自治体rows Is Nothing AndAlso obj自治体rows.Length >= 1 Then
                        ' The full name is the prefecture column followed by the municipality
                        ' column of the matching row.
                        Me.mstr自治体名 = obj自治体rows(0)(2) & obj自治体rows(0)(1)
                    End If
                End If

                If Me.mstr自治体市区町村名 = "" AndAlso AppGlobal.System.LocalCode <> "" Then
                    strSQL = "(自治体コード = '" & AppGlobal.System.LocalCode & "')"
                    obj自治体rows = Me.mst自治体コード.Select(strSQL)
                    If Not obj自治体rows Is Nothing AndAlso obj自治体rows.Length >= 1 Then
                        Me.mstr自治体市区町村名 = obj自治体rows(0)(1)
                    End If
                End If
            End If

        Catch exp
            参照情報取得 = False
            Me.mstrエラー内容 = "自治体情報マスタの取得でエラーが発生しました。"
            Me.mstrエラー内容 = Me.mstrエラー内容 & vbNewLine & exp.Message
        Finally
            If dtb自治体 IsNot Nothing Then
                dtb自治体.Dispose()
                dtb自治体 = Nothing
            End If
        End Try

    End Function

#End Region


    ''' <summary>
    ''' Creates one item-name manager per lookup on the same database object; nothing is loaded
    ''' until 初期設定.
    ''' </summary>
    Public Sub New(ByRef objAdoDB As CDB)
        Me.mobj項目名管理_投票区 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_続柄 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_町丁目 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_選挙人属性 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_国籍区分 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_和暦元号 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_自治体 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_投票状態 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_ホスト変換選挙人属性 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_他システム連携_投票状態 = New C項目名管理(objAdoDB)
        Me.mobj項目名管理_他システム連携_受付区分 = New C項目名管理(objAdoDB)
    End Sub
End Class
