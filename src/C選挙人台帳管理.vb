' Builds and runs the SQL that inserts, updates, deletes and searches voter register rows, each
' keyed by 個人番号 together with this object's 名簿区分 and 執行日. Along with each row it writes the
' related 付帯情報, 異動情報 and 入場券返送情報 tables, and hands vote data to C投票情報管理. Each statement is passed
' to SQL保存 with 実行更新SQL before it runs. A Boolean flag is passed down the chain of helpers: once a
' step fails, later helpers still build and record their SQL but do not run it, and they return
' False. When 処理開始 is called with "GCC", insert value lines go to BulkFile objects instead of the
' database, and 処理終了 closes those files and runs their bulk insert statements.
Option Compare Text

Imports System.Data.Common
Imports System.Text

Partial Public Class C選挙人台帳管理
    Inherits C管理ベース

    ''' <summary>
    ''' One voter record. A field left Nothing means "not supplied": 更新SQL編集 leaves it out of the
    ''' SET list, and the non-bulk path of 登録SQL編集 leaves it out of the INSERT column list.
    ''' </summary>
    Friend Structure st選挙人台帳
        ''' <summary>
        ''' When True, 資格区分, 投票区 and 現住所住所コード return their stored values exactly, with no default
        ''' and no joining of address parts.
        ''' </summary>
        Friend データ設定 As Boolean
        ''' <summary>
        ''' When True, a Nothing 資格区分 or 投票区 stays Nothing instead of reading as "0" or "". 選挙人台帳登録
        ''' sets this for 異動データ updates so that unsupplied values are not written over existing
        ''' columns.
        ''' </summary>
        Friend デフォルト未設定 As Boolean
        Private Const strフラグ_ON As String = "1"

        Private str資格区分 As String
        ''' <summary>
        ''' Resolution order: データ設定 returns the stored value. Otherwise a Nothing value with
        ''' デフォルト未設定 False reads as "0", so a new row gets 資格区分 0 when the input had none. Any other
        ''' case returns the stored value.
        ''' </summary>
        Public Property 資格区分 As String
            Get
                If Me.データ設定 Then
                    Return Me.str資格区分
                ElseIf Me.str資格区分 Is Nothing And Me.デフォルト未設定 = False Then
                    Return "0"
                Else
                    Return Me.str資格区分
                End If
            End Get
            Set(ByVal Value As String)
                Me.str資格区分 = Value
            End Set
        End Property
        Private str投票区 As String
        ''' <summary>
        ''' Uses the same rules as 資格区分, but the default is an empty string. On INSERT that empty
        ''' string is then written through the 文字型Null不可 branch of 登録SQL編集.
        ''' </summary>
        Public Property 投票区 As String
            Get
                If Me.データ設定 Then
                    Return Me.str投票区
                ElseIf Me.str投票区 Is Nothing And Me.デフォルト未設定 = False Then
                    Return ""
                Else
                    Return Me.str投票区
                End If
            End Get
            Set(ByVal Value As String)
                Me.str投票区 = Value
            End Set
        End Property
        Private str簿冊番号 As String
        Public Property 簿冊番号 As String
            Get
                Return Me.str簿冊番号
            End Get
            Set(ByVal Value As String)
                Me.str簿冊番号 = Value
            End Set
        End Property
        ''' <summary>
        ''' Key value. With the owning object's 名簿区分 and 執行日 it forms the WHERE clause of every
        ''' statement built in this class.
        ''' </summary>
        Public 個人番号 As String
        Public 頁番号 As String
        Public 行番号 As String
        Public 国籍区分 As String
        Public バーコード As String
        Public 性別 As String
        ''' <summary>
        ''' Written to the 登録日 column. On INSERT it is replaced whenever 入力名簿登録日 is set.
        ''' </summary>
        Public 名簿登録日 As String
        ''' <summary>
        ''' The full-name fields take precedence. The 氏/名 parts are used only when the full name is
        ''' Nothing; see 結合氏名取得.
        ''' </summary>
        Public カナ氏名 As String
        Public 漢字氏名 As String
        Public 生年月日 As String
        Public カナ氏 As String
        Public カナ名 As String
        Public 漢字氏 As String
        Public 漢字名 As String
        ''' <summary>
        ''' Backing store for 現住所住所コード. The public property may append 番地, 号 and 枝番 to it.
        ''' </summary>
        Private 現住所住所コード_ As String
        Public 現住所郵便番号 As String
        Public 現住所１ As String
        Public 現住所２ As String
        Public 世帯コード As String
        Public 世帯主名 As String
        Public 続柄コード As String
        Public 在宅代理補助者氏名 As String
        Public 転入届出日 As String
        Public 転入日 As String
        Public 前住所自治体コード As String
        Public 前住所郵便番号 As String
        Public 前住所１ As String
        Public 前住所２ As String
        Public 再転入回復日 As String
        ''' <summary>
        ''' Each entry with a non-empty 異動事由コード becomes one 選挙人異動情報 row. The special code "DELETE"
        ''' removes the latest row instead. The loops read its Length, and 異動情報クリア resets it to an
        ''' empty array.
        ''' </summary>
        Public 異動情報() As st選挙人異動情報
        ''' <summary>
        ''' Record-level move fields. 異動日 is read as an 8-character yyyyMMdd string by 異動予定者チェック and
        ''' 不在投票無効化更新.
        ''' </summary>
        Public 異動日 As String
        Public 異動届出日 As String
        Public 異動処理日 As String
        Public 異動先自治体コード As String
        Public 異動先郵便番号 As String
        Public 異動先住所１ As String
        Public 異動先住所２ As String
        Public 選挙人属性 As String
        Public 在外選挙人証番号 As String
        Public 特定外字フラグ As String
        Public メモ As String
        Public 予備１ As String
        Public 予備２ As String
        Public 予備３ As String
        Public 予備４ As String
        Public 付帯項目１ As String
        Public 付帯項目２ As String
        Public 付帯項目３ As String
        Public 付帯項目４ As String
        Public 付帯項目５ As String
        Public 付帯項目６ As String
        Public 付帯項目７ As String
        Public 付帯項目８ As String
        Public 付帯項目９ As String
        Public 付帯項目１０ As String
        '以下、項目追加に伴い最下部に追記
        Public Is入場券返送項目あり As Boolean '入場券返送情報を登録するためのフラグ
        ''' <summary>
        ''' The 入場券返送 fields are inserted into 入場券返送情報 only when Is入場券返送項目あり is True.
        ''' </summary>
        Public 入場券返送理由 As String
        Public 入場券返送日 As String
        Public 問い合わせ日 As String
        Public 入場券再発行理由 As String
        Public 入場券再発行日 As String
        ''' <summary>
        ''' On INSERT, 修正日 and 修正理由 are written only when Is修正情報登録 is True or bulk mode is on. On
        ''' UPDATE, 修正理由 is written whenever it is non-Nothing, and 修正日 comes from ValueServerDate.
        ''' </summary>
        Public 修正日 As String
        Public 修正理由 As String
        Public Is修正情報登録 As Boolean
        ''' <summary>
        ''' Derived entirely from 修正理由. Assigning True overwrites 修正理由 with "2". Assigning False
        ''' leaves 修正理由 unchanged, so the property can still read True afterwards.
        ''' </summary>
        Public Property Is補正登録 As Boolean
            Get
                If Me.修正理由 = "2" Then   '修正理由 2:補正登録
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    Me.修正理由 = "2"   '修正理由 2:補正登録
                End If
            End Set
        End Property
        ''' <summary>
        ''' True as soon as any one of the ten items is non-Nothing. An empty string counts as
        ''' present, so a record read back through 台帳データ設定 style conversions would qualify.
        ''' </summary>
        Public ReadOnly Property Is付帯項目あり As Boolean
            Get
                If Not IsNothing(Me.付帯項目１) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目２) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目３) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目４) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目５) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目６) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目７) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目８) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目９) Then
                    Return True
                End If
                If Not IsNothing(Me.付帯項目１０) Then
                    Return True
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The kanji name joins its parts with a full-width space; the kana name below uses a
        ''' half-width space.
        ''' </summary>
        Public ReadOnly Property 漢字氏名結合() As String
            Get
                Return 結合氏名取得(Me.漢字氏名, Me.漢字氏, Me.漢字名, "　")
            End Get
        End Property
        Public ReadOnly Property カナ氏名結合() As String
            Get
                Return 結合氏名取得(Me.カナ氏名, Me.カナ氏, Me.カナ名, " ")
            End Get
        End Property

        ''' <summary>
        ''' Returns the full name whenever it is non-Nothing, even if it is empty. Otherwise it
        ''' joins 氏, separator and 名 and trims the result. With 氏 "ヤマダ" and 名 Nothing, concatenation
        ''' gives "ヤマダ " and Trim gives "ヤマダ". When all three are Nothing the result is Nothing, so
        ''' the column is skipped on UPDATE.
        ''' </summary>
        Private Function 結合氏名取得(ByVal str氏名 As String, ByVal str氏 As String, ByVal str名 As String, ByVal str空白 As String) As String
            Dim str_result As String = Nothing

            If Not IsNothing(str氏名) Then
                str_result = str氏名
            ElseIf Not IsNothing(str氏) OrElse Not IsNothing(str名) Then
                str_result = str氏 + str空白 + str名
                str_result = str_result.Trim
            End If
            Return str_result
        End Function

        ''' <summary>
        ''' Without データ設定 this is the concatenation of code, 番地, 号 and 枝番, where Nothing parts add
        ''' nothing. For example "0123", "5", Nothing, "2" gives "012352". The result is Nothing
        ''' only when all four are Nothing.
        ''' </summary>
        Public Property 現住所住所コード As String
            Get
                If Me.データ設定 Then Return 現住所住所コード_
                If Me.現住所住所コード_ Is Nothing AndAlso Me.現住所_番地 Is Nothing AndAlso Me.現住所_号 Is Nothing AndAlso Me.現住所_枝番 Is Nothing Then
                    Return Nothing
                Else
                    Return 現住所住所コード_ + 現住所_番地 + 現住所_号 + 現住所_枝番
                End If
            End Get
            Set(ByVal value As String)
                Me.現住所住所コード_ = value
            End Set
        End Property
        ''' <summary>
        ''' These parts are stored separately and only take effect through the 現住所住所コード getter.
        ''' </summary>
        Public 現住所_番地 As String
        Public 現住所_号 As String
        Public 現住所_枝番 As String

        ''' <summary>
        ''' 投票情報 is passed whole to C投票情報管理.投票データ登録. 投票情報2 is walked from index 0 through
        ''' 投票情報2Index最大 inclusive, so that field is treated as the last valid index.
        ''' </summary>
        Public 投票情報() As C投票情報管理.st投票情報
        Public 投票情報Index最大 As Integer
        Public 投票情報2() As C投票情報管理.st投票情報2
        Public 投票情報2Index最大 As Integer
    End Structure
    Friend Structure st異動事由情報
        Public 取り込み項目コード As String
        Public 異動事由コード As String
        Public 優先順位 As String
    End Structure
    ''' <summary>
    ''' One move event. 台帳異動データ登録 keys the 選挙人異動情報 row on 異動事由種別 and 異動事由コード, and on INSERT uses
    ''' this entry's 異動日 and 異動届出日 ahead of the record-level values.
    ''' </summary>
    Friend Structure st選挙人異動情報
        Public 異動事由種別 As String
        Public 異動事由コード As String
        Public 異動届出日 As String
        Public 異動日 As String
        Public 異動処理日 As String
    End Structure
    ''' <summary>
    ''' Written into SQL as the enum's numeric value through ToString("d").
    ''' </summary>
    Friend 名簿区分 As ElectionListKind
    ''' <summary>
    ''' Part of every key. It is also the cutoff date in 異動予定者チェック.
    ''' </summary>
    Friend 執行日 As Date
    ''' <summary>
    ''' When set, it replaces every record's 名簿登録日 on INSERT. Updates through 台帳データ更新実行 still use
    ''' the record's own value.
    ''' </summary>
    Friend 入力名簿登録日 As Date = Date.MinValue      '登録日未設定データに対するデフォルト登録日に設定する場合に使用
    ''' <summary>
    ''' Receives through SQL保存 each statement built while one record is processed. It is cleared at
    ''' the start of 選挙人台帳登録 and handed on to 実行SQL at the end of that method and in 処理終了.
    ''' </summary>
    Friend 実行更新SQL As String
    ''' <summary>
    ''' Set only by 処理開始 for "GCC". It switches the main table, 異動情報 and 投票情報2 inserts to bulk
    ''' files.
    ''' </summary>
    Friend byBulkinsert As Boolean = False '高速登録フラグ
    Friend 登録実行日時 As DateTime
    ''' <summary>
    ''' 登録区分_補正登録 is the value 選挙人台帳登録 writes into 修正理由 on the 異動データ update path.
    ''' </summary>
    Friend Const 登録区分_定時登録 As String = "1"
    Friend Const 登録区分_選挙時登録 As String = "2"
    Friend Const 登録区分_補正登録 As String = "3"

    ''' <summary>
    ''' 更新SQL編集 handles only the first three kinds. 登録SQL編集 also handles the Null不可 kinds: it first
    ''' turns Nothing into "" or "0", so the column is always present in an INSERT.
    ''' </summary>
    Private Enum データ型enum
        文字型 = 0
        数値型 = 1
        日付型 = 2
        文字型Null不可 = 10
        数値型Null不可 = 11
        日付型Null不可 = 12
    End Enum

    ''' <summary>異動対象者チェック</summary>
    Friend Function 異動予定者チェック(ByRef obj選挙人台帳 As st選挙人台帳, ByVal bln異動データ As Boolean) As Boolean
        ' Returns True only when 異動日 is an 8-character yyyyMMdd string that parses and falls on or
        ' after 執行日. Every other path leaves the initial False.
        Dim blnResult As Boolean = False

        ' While DisregardAfterExecution is False the method exits at once and returns False, so no
        ' record is treated as a scheduled mover.
        If AppGlobal.System.DisregardAfterExecution = False Then Exit Function  '途中開票ONなら終了

        Dim dat異動日 As DateTime = DateTime.MinValue
        If Not IsNothing(obj選挙人台帳.異動日) Then
            Dim strGG異動日 As String = obj選挙人台帳.異動日
            ' Values of any other length skip parsing, so dat異動日 stays at its MinValue sentinel
            ' and the result is False.
            If strGG異動日.Length = 8 Then
                'Four-Two-Twoの入力文字列をslash区切りのDate型入力へ
                Dim str異動日 As String = strGG異動日.Substring(0, 4) + "/" + strGG異動日.Substring(4, 2) + "/" + strGG異動日.Substring(6, 2)
                AppGlobal.Format.TryParseDate(str異動日, dat異動日)
            End If
        End If

        If dat異動日 <> DateTime.MinValue Then  '異動日設定有り
            ' The comparison includes equality, so a move dated on 執行日 itself counts.
            If dat異動日 >= Me.執行日 Then
                blnResult = True  '投票者，名簿更新
            End If
        End If

        異動予定者チェック = blnResult

    End Function

    ''' <summary>
    ''' 台帳登録実行処理
    ''' </summary>
    ''' <param name="bln異動データ">True:異動データ更新，False:台帳データ登録(新規登録)</param>
    Friend Function 選挙人台帳登録(ByVal obj選挙人台帳 As st選挙人台帳, _
                               ByVal bln異動データ As Boolean, _
                               ByVal bln異動予定者 As Boolean) As Boolean
        '戻り値：True:存在した場合台帳更新処理を行う，False:存在しない場合新規データとして登録処理を行う
        Dim blnResult As Boolean = True
        ' 台帳データ更新実行 sets this when the UPDATE matches no row. Here it is not returned; the caller
        ' only sees the False result and the message in mstrエラー内容.
        Dim blnデータ未登録 As Boolean = False
        実行SQL = ""
        実行エラー参照SQL = ""
        実行更新SQL = ""

        ' Update path. デフォルト未設定 keeps unsupplied values Nothing so they are not written. 修正理由 is
        ' stamped with 登録区分_補正登録. The empty first argument makes the update take 個人番号 from the
        ' record. The record is ByVal, so these assignments stay local to this call.
        If bln異動データ = True Then
            obj選挙人台帳.デフォルト未設定 = True
            obj選挙人台帳.修正理由 = 登録区分_補正登録
            blnResult = 台帳データ更新実行("", obj選挙人台帳, blnデータ未登録)
        Else
            ' For a new row of a scheduled mover, the move fields are blanked first. They are then
            ' omitted from the INSERT, and no 異動情報 rows are written.
            If bln異動予定者 = True Then
                異動情報クリア(obj選挙人台帳)
            End If
            blnResult = 台帳データ登録実行(obj選挙人台帳)

        End If
        実行SQL = ""
        ' 実行SQL was just reset, and each non-empty buffer is now passed to SQL保存 together with it.
        ' 実行SQL therefore reflects only this record's statements.
        If Me.実行エラー参照SQL <> "" Then Me.SQL保存(Me.実行エラー参照SQL, Me.実行SQL)
        If Me.実行更新SQL <> "" Then Me.SQL保存(Me.実行更新SQL, Me.実行SQL)
        Return blnResult
    End Function
    ''' <summary>
    ''' 台帳登録での異動情報クリア
    ''' </summary>
    Private Sub 異動情報クリア(ByRef obj選挙人台帳 As st選挙人台帳)
        ' Only the destination and date fields are blanked; 異動処理日 keeps whatever it held.
        obj選挙人台帳.異動日 = Nothing
        obj選挙人台帳.異動届出日 = Nothing
        obj選挙人台帳.異動先自治体コード = Nothing
        obj選挙人台帳.異動先郵便番号 = Nothing
        obj選挙人台帳.異動先住所１ = Nothing
        obj選挙人台帳.異動先住所２ = Nothing
        ' ReDim to -1 gives a zero-length array, so the Length-based loops over 異動情報 run zero
        ' times.
        ReDim obj選挙人台帳.異動情報(-1)

    End Sub

    ''' <summary>
    ''' An empty argument deletes every row for the current 名簿区分 and 執行日. A number limits the delete
    ''' to that one person.
    ''' </summary>
    Friend Function 選挙人台帳削除(Optional ByVal str個人番号 As String = "") As Boolean
        Dim sqlStr As String = ""
        sqlStr = ""
        sqlStr &= "DELETE"
        sqlStr &= " FROM " & ＤＢ物理名 & "選挙人台帳"
        sqlStr &= " WHERE"
        ' The trailing AND is added only together with the 個人番号 term, so both forms stay valid:
        ' "個人番号 = n AND 名簿区分 = ..." or just "名簿区分 = ...".
        If str個人番号.Length > 0 Then
            sqlStr &= " 個人番号 = " & SqlNumeric(str個人番号)
            sqlStr &= " AND "
        End If
        sqlStr &= " 名簿区分 = " & SqlString(名簿区分.ToString("d"), False)
        sqlStr &= " AND 執行日 = " & CDB.To日付型(執行日)
        ' 実行SQL is replaced with this DELETE rather than appended to. The statement runs with a 30
        ' second limit.
        Me.実行SQL = sqlStr.ToString
        Return Me.SQL実行C(sqlStr.ToString, 30)
    End Function

    '   補正登録の処理
    '   戻り値：True:存在した場合台帳更新処理を行う，False:存在しない場合新規データとして登録処理を行う
    Friend Function 選挙人台帳補正登録(ByRef obj選挙人台帳 As st選挙人台帳) As Boolean
        ' Setting Is補正登録 writes "2" into the caller's 修正理由, because the record is ByRef, before
        ' inserting. That column actually reaches the INSERT only when Is修正情報登録 is True or bulk
        ' mode is on.
        Dim blnResult As Boolean = True
        実行SQL = ""
        obj選挙人台帳.Is補正登録 = True
        blnResult = 台帳データ登録実行(obj選挙人台帳)
        選挙人台帳補正登録 = blnResult
    End Function


    '   選挙人台帳データ更新処理
    '   戻り値：True:存在した場合更新処理を行う，False:存在しない場合は行わない
    Private Function 台帳データ更新実行(ByVal str個人番号 As String, ByVal obj選挙人台帳 As st選挙人台帳, ByRef blnデータ未登録 As Boolean) As Boolean
        ' Builds one UPDATE whose SET list holds every non-Nothing field, then updates or inserts
        ' the 付帯 and 異動 rows. If there is nothing to write at all, it returns True without
        ' touching the database.
        Dim blnResult As Boolean = True
        Dim SQLU As New StringBuilder

        Dim SQLset As New StringBuilder
        Dim SQLwhere As New StringBuilder
        Dim blnUpdateOnly As Boolean = False

        更新SQL編集(SQLset, "投票区コード", obj選挙人台帳.投票区) '文字型、ユニコードなし
        更新SQL編集(SQLset, "簿冊番号", obj選挙人台帳.簿冊番号, データ型enum.数値型)
        更新SQL編集(SQLset, "頁番号", obj選挙人台帳.頁番号, データ型enum.数値型)
        更新SQL編集(SQLset, "行番号", obj選挙人台帳.行番号, データ型enum.数値型)
        更新SQL編集(SQLset, "性別", obj選挙人台帳.性別, データ型enum.数値型)
        更新SQL編集(SQLset, "登録日", obj選挙人台帳.名簿登録日, データ型enum.数値型)
        更新SQL編集(SQLset, "バーコード", obj選挙人台帳.バーコード)
        更新SQL編集(SQLset, "在外選挙人証番号", obj選挙人台帳.在外選挙人証番号)
        更新SQL編集(SQLset, "国籍区分", obj選挙人台帳.国籍区分)
        更新SQL編集(SQLset, "資格区分", obj選挙人台帳.資格区分, データ型enum.数値型)
        更新SQL編集(SQLset, "住所コード", obj選挙人台帳.現住所住所コード)
        更新SQL編集(SQLset, "世帯コード", obj選挙人台帳.世帯コード, データ型enum.数値型)
        更新SQL編集(SQLset, "世帯主名", obj選挙人台帳.世帯主名, , True)
        更新SQL編集(SQLset, "続柄コード", obj選挙人台帳.続柄コード)
        更新SQL編集(SQLset, "カナ氏名", obj選挙人台帳.カナ氏名結合)
        更新SQL編集(SQLset, "漢字氏名", obj選挙人台帳.漢字氏名結合, , True)
        更新SQL編集(SQLset, "生年月日", obj選挙人台帳.生年月日, データ型enum.数値型)
        更新SQL編集(SQLset, "郵便番号", obj選挙人台帳.現住所郵便番号)
        更新SQL編集(SQLset, "現住所１", obj選挙人台帳.現住所１, , True)
        更新SQL編集(SQLset, "現住所２", obj選挙人台帳.現住所２, , True)
        更新SQL編集(SQLset, "転入届出日", obj選挙人台帳.転入届出日, データ型enum.数値型)
        更新SQL編集(SQLset, "転入日", obj選挙人台帳.転入日, データ型enum.数値型)
        更新SQL編集(SQLset, "前住所自治体コード", obj選挙人台帳.前住所自治体コード, データ型enum.数値型)
        更新SQL編集(SQLset, "前住所郵便番号", obj選挙人台帳.前住所郵便番号)
        更新SQL編集(SQLset, "前住所１", obj選挙人台帳.前住所１, , True)
        更新SQL編集(SQLset, "前住所２", obj選挙人台帳.前住所２, , True)
        更新SQL編集(SQLset, "再転入回復日", obj選挙人台帳.再転入回復日, データ型enum.数値型)
        更新SQL編集(SQLset, "異動先自治体コード", obj選挙人台帳.異動先自治体コード, データ型enum.数値型)
        更新SQL編集(SQLset, "異動先郵便番号", obj選挙人台帳.異動先郵便番号)
        更新SQL編集(SQLset, "異動先住所１", obj選挙人台帳.異動先住所１, , True)
        更新SQL編集(SQLset, "異動先住所２", obj選挙人台帳.異動先住所２, , True)
        更新SQL編集(SQLset, "選挙人属性", obj選挙人台帳.選挙人属性)
        更新SQL編集(SQLset, "在宅代理補助者氏名", obj選挙人台帳.在宅代理補助者氏名, , True)
        更新SQL編集(SQLset, "特定外字フラグ", obj選挙人台帳.特定外字フラグ)
        更新SQL編集(SQLset, "メモ", obj選挙人台帳.メモ, , True)
        更新SQL編集(SQLset, "予備１", obj選挙人台帳.予備１)
        更新SQL編集(SQLset, "予備２", obj選挙人台帳.予備２)
        更新SQL編集(SQLset, "予備３", obj選挙人台帳.予備３)
        更新SQL編集(SQLset, "予備４", obj選挙人台帳.予備４)

        ' This check must run before the audit columns below are appended, because those are
        ' always present and would make SQLset non-empty. Only when there are no field changes, no
        ' 付帯項目 and no 異動情報 entry with a code does blnUpdateOnly become True.
        If (SQLset.Length > 0) Then
            blnUpdateOnly = False
        ElseIf (obj選挙人台帳.Is付帯項目あり) Then
            blnUpdateOnly = False
        Else
            blnUpdateOnly = True
            ' An empty 異動情報 array leaves blnUpdateOnly True; a single entry with a code is enough
            ' to force the write.
            For ix As Integer = 0 To obj選挙人台帳.異動情報.Length - 1
                If obj選挙人台帳.異動情報(ix).異動事由コード <> "" Then
                    blnUpdateOnly = False
                    Exit For
                End If
            Next
        End If

        更新SQL編集(SQLset, "修正日", ValueServerDate, データ型enum.数値型)
        更新SQL編集(SQLset, "修正理由", obj選挙人台帳.修正理由)

        更新SQL編集(SQLset, "UpdateTime", ValueUpdateTime, データ型enum.数値型)
        更新SQL編集(SQLset, "UpdateUser", ValueUpdateUser)

        ' An empty argument falls back to the record's own 個人番号, which is how 選挙人台帳登録 calls this
        ' method.
        If str個人番号.Length = 0 Then
            str個人番号 = obj選挙人台帳.個人番号
        End If
        ' The same three-column key is used for the main table and, inside the helpers, for the 付帯
        ' and 異動 tables.
        SQLwhere.Append(" 個人番号 = " & SqlNumeric(str個人番号))
        SQLwhere.Append(" AND 名簿区分 = " & SqlString(Me.名簿区分.ToString("d"), False))
        SQLwhere.Append(" AND 執行日 = " & CDB.To日付型(Me.執行日))
        If blnUpdateOnly = True Then
            blnResult = True
        Else
            SQLU.Append("UPDATE " & ＤＢ物理名 & "選挙人台帳")
            SQLU.Append(" SET ")
            SQLU.Append(SQLset.ToString)
            SQLU.Append(" WHERE")
            SQLU.Append(SQLwhere.ToString)

            ' The statement is recorded before it runs, so it is kept even when execution fails.
            Me.SQL保存(SQLU.ToString, Me.実行更新SQL)
            blnResult = SQL実行C(SQLU.ToString, 30)
            ' Zero affected rows is treated as failure and sets a message naming the person. The
            ' 付帯 and 異動 steps that follow receive False: their existence SELECTs still run, but
            ' their UPDATE or INSERT is only recorded, not executed.
            If blnResult AndAlso SQL処理件数 = 0 Then
                blnデータ未登録 = True
                blnResult = False
                mstrエラー内容 = "個人番号[" & str個人番号 & "]のデータが登録されていません。"
            End If

            ' Each step receives the previous step's result as its execute flag, so the last
            ' result reflects the whole chain.
            blnResult = Me.台帳付帯データ登録(True, str個人番号, obj選挙人台帳, blnResult)
            blnResult = Me.台帳異動データ登録(True, str個人番号, obj選挙人台帳, blnResult)

        End If

        台帳データ更新実行 = blnResult
    End Function

    ''' <summary>
    ''' With bln更新 True, each entry is first looked up with SELECT 1 and then updated or inserted.
    ''' With False, ret keeps its initial "", so every entry is inserted.
    ''' </summary>
    Private Function 台帳異動データ登録(ByVal bln更新 As Boolean, ByVal str個人番号 As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        Dim blnResult As Boolean = blnSQL実行

        Dim str異動事由種別 As String = ""
        Dim str異動事由コード As String = ""
        Dim ret As Object = ""
        Dim SQLwhere As New StringBuilder
        Dim r As New StringBuilder

        For ix As Integer = 0 To obj選挙人台帳.異動情報.Length - 1
            str異動事由種別 = obj選挙人台帳.異動情報(ix).異動事由種別
            str異動事由コード = obj選挙人台帳.異動情報(ix).異動事由コード
            If str異動事由コード <> "" Then
                ' "DELETE" is a command rather than a code. It skips the lookup and later removes
                ' the latest move row. Option Compare Text makes this comparison case-insensitive.
                If str異動事由コード = "DELETE" Then
                ElseIf bln更新 Then
                    ' The WHERE is rebuilt for each entry and reused as the WHERE of 台帳異動データ更新実行.
                    SQLwhere.Length = 0
                    SQLwhere.Append(" 個人番号 = " & SqlNumeric(str個人番号))
                    SQLwhere.Append(" AND 名簿区分 = " & SqlString(名簿区分.ToString("d"), False))
                    SQLwhere.Append(" AND 執行日 = " & CDB.To日付型(Me.執行日))
                    SQLwhere.Append(" AND 異動事由種別 = " & SqlNumeric(str異動事由種別))
                    SQLwhere.Append(" AND 異動事由コード = " & SqlNumeric(str異動事由コード))
                    r.Length = 0
                    r.Append("SELECT 1 FROM " & ＤＢ物理名 & "選挙人異動情報")
                    r.Append(" WHERE")
                    r.Append(SQLwhere.ToString)
                    blnResult = データ抽出Scalar(r.ToString, ret, 240)
                    ' A failed lookup turns the execute flag off, so the write that follows is
                    ' only recorded.
                    If blnResult = False Then blnSQL実行 = False
                End If

                ' When a step fails, the execute flag is also turned off, so a failing chain still
                ' reaches the helpers. They build and record their SQL but do not run it.
                If blnResult OrElse blnSQL実行 = False Then
                    If str異動事由コード = "DELETE" Then
                        blnResult = 台帳異動データ削除実行(str個人番号, blnSQL実行)
                    ElseIf Not ret Is Nothing AndAlso ret.ToString = "1" Then
                        blnResult = 台帳異動データ更新実行(SQLwhere.ToString, str異動事由種別, str異動事由コード, obj選挙人台帳, blnSQL実行)
                    Else
                        blnResult = 台帳異動データ登録実行(str個人番号, _
                                                        str異動事由種別, _
                                                        str異動事由コード, _
                                                        obj選挙人台帳, _
                                                        blnSQL実行, _
                                                        obj選挙人台帳.異動情報(ix).異動日, _
                                                        obj選挙人台帳.異動情報(ix).異動届出日)
                    End If

                    ' In update mode with InvalidProcess on, each non-DELETE entry is followed by
                    ' absentee vote invalidation, which uses the write's result as its execute
                    ' flag.
                    If bln更新 AndAlso AppGlobal.System.InvalidProcess AndAlso str異動事由コード <> "DELETE" Then
                        blnSQL実行 = blnResult
                        blnResult = Me.不在投票無効化更新(str個人番号, str異動事由コード, obj選挙人台帳, blnSQL実行)

                    End If
                    ' Once False, the flag stays False for the remaining entries. Because every
                    ' helper returns False when given a False flag, one failure carries through to
                    ' the returned value.
                    If blnResult = False Then
                        blnSQL実行 = False
                    End If
                End If
            End If
        Next

        Return blnResult
    End Function

    ''' <summary>
    ''' Delegates to C投票情報管理 on the shared mobjCmd, passing 0 as the date argument. The affected-row
    ''' count is not used; only exceptions and the execute flag decide the result.
    ''' </summary>
    Private Function 不在投票有効化更新(ByVal str個人番号 As String, ByVal str異動事由コード As String, ByVal blnSQL実行 As Boolean) As Boolean
        Dim blnResult As Boolean = blnSQL実行

        Dim int処理件数 As Integer
        Dim objToh As New C投票情報管理
        int処理件数 = 0
        Try
            int処理件数 = objToh.不在投票有効化更新(執行日, 名簿区分.ToString("d"), str個人番号, str異動事由コード, 0, mobjCmd, blnSQL実行)

        Catch ex As MessageDialogErrorException
            mstrエラー内容 = ex.Message
            ' MessageDialogErrorException carries the failing SQL, which is appended to the
            ' message on its own line.
            If IsNothing(ex.SqlString) = False AndAlso ex.SqlString <> "" Then mstrエラー内容 &= vbNewLine & ex.SqlString
            発生例外 = ex

            blnResult = False
        Catch ex As Exception
            mstrエラー内容 = ex.Message
            発生例外 = New ExceptionCommon("不在投票情報の有効化処理中にエラーが発生しました。", ex)
            blnResult = False
        End Try

        ' Statements from the helper are recorded even after an exception, so 実行更新SQL shows what
        ' was attempted.
        If objToh.実行SQL.Count >= 1 Then
            For i As Integer = 0 To objToh.実行SQL.Count - 1
                SQL保存(objToh.実行SQL(i), 実行更新SQL)
            Next
        End If
        If blnSQL実行 = False Then blnResult = False
        Return blnResult

    End Function

    ''' <summary>
    ''' The date argument depends on 異動日. Nothing gives Integer.MinValue. An 8-character value that
    ''' parses gives CInt of its yyyyMMdd text. An 8-character value that does not parse, such as
    ''' one with month 13, turns execution off and uses 執行日 as yyyyMMdd. Any other length leaves
    ''' int処理日 at 0.
    ''' </summary>
    Private Function 不在投票無効化更新(ByVal str個人番号 As String, ByVal str異動事由コード As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        Dim blnResult As Boolean = blnSQL実行
        Dim blnExistData異動 As Boolean = False

        Dim int処理件数 As Integer
        Dim int処理日 As Integer
        Dim objToh As New C投票情報管理
        int処理件数 = 0
        Dim date異動日 As Date
        If obj選挙人台帳.異動日 Is Nothing Then
            int処理日 = Integer.MinValue
            blnExistData異動 = True
        ElseIf obj選挙人台帳.異動日.Length = 8 Then
            ' Substring(6) takes the last two characters, because the length was checked to be 8.
            Dim str日付 As String = obj選挙人台帳.異動日.Substring(0, 4) + "/" + obj選挙人台帳.異動日.Substring(4, 2) + "/" + obj選挙人台帳.異動日.Substring(6)
            blnExistData異動 = AppGlobal.Format.TryParseDate(str日付, date異動日)
            If blnExistData異動 Then
                int処理日 = CInt(obj選挙人台帳.異動日)
            Else
                blnSQL実行 = False
                int処理日 = AppGlobal.Format.ParseInteger(AppGlobal.Format.ToGG(執行日, "yyyyMMdd"))
            End If
        End If
        Try
            int処理件数 = objToh.不在投票無効化更新(執行日, 名簿区分.ToString("d"), str個人番号, str異動事由コード, int処理日, mobjCmd, blnSQL実行)

        Catch ex As MessageDialogErrorException
            mstrエラー内容 = ex.Message
            If IsNothing(ex.SqlString) = False AndAlso ex.SqlString <> "" Then mstrエラー内容 &= vbNewLine & ex.SqlString
            発生例外 = ex

            blnResult = False
        Catch ex As Exception
            mstrエラー内容 = ex.Message
            発生例外 = New ExceptionCommon("不在投票情報の無効化処理中にエラーが発生しました。", ex)
            blnResult = False
        End Try

        If objToh.実行SQL.Count >= 1 Then
            For i As Integer = 0 To objToh.実行SQL.Count - 1
                SQL保存(objToh.実行SQL(i), 実行更新SQL)
            Next
        End If
        If blnSQL実行 = False Then blnResult = False
        Return blnResult

    End Function

    ''' <summary>
    ''' Creates a fresh C投票情報管理 for each record and passes it the whole record and the shared
    ''' mobjCmd. On failure, its error text and exception are merged into this object's error state.
    ''' </summary>
    Private Function 投票情報登録(ByVal str個人番号 As String, ByRef obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        Dim blnResult As Boolean = blnSQL実行
        '通常処理において同じトランザクション内でのデータ登録が必要である為本体より渡されたmobjCmdを使用する（コマンドの二重生成不可）
        mobj投票情報管理 = New C投票情報管理
        blnResult = mobj投票情報管理.投票データ登録(執行日, 名簿区分.ToString("d"), str個人番号, obj選挙人台帳, mobjCmd, blnSQL実行)
        If blnResult = False Then
            With mobj投票情報管理
                If .エラー内容 <> "" Then
                    If mstrエラー内容 <> "" Then mstrエラー内容 &= vbNewLine
                    mstrエラー内容 &= .エラー内容
                End If
                If Not IsNothing(.発生例外) Then
                    発生例外 = New ExceptionDbUpdate(.発生例外.Message, .発生例外)
                End If
            End With
        End If
        ' The helper's statements are recorded whether or not it succeeded.
        For i As Integer = 0 To mobj投票情報管理.実行SQL.Count - 1
            Me.SQL保存(mobj投票情報管理.実行SQL(i), Me.実行更新SQL)
        Next

        If blnSQL実行 = False Then
            blnResult = False
        End If

        Return blnResult
    End Function
    ''' <summary>
    ''' Instance-level buffers reused across calls. mSB collects batched vote statements and is
    ''' cleared at the start of each 投票情報登録2 call; mSB2 holds one bulk value line.
    ''' </summary>
    Dim mSB As New System.Text.StringBuilder
    Dim mSB2 As New System.Text.StringBuilder

    Private Function 投票情報登録2(ByVal str個人番号 As String, ByRef obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' On SQL Server the per-election statements are built with execution off, joined with ";"
        ' in mSB, and run in a single ExecuteNonQuery after the loop. Other databases run each
        ' statement as it is built.
        Dim blnSQL一括 As Boolean = AppGlobal.DB.GetSettingDatabaseKind(False) = DatabaseKind.SqlServer
        Dim blnResult As Boolean = blnSQL実行
        '通常処理において同じトランザクション内でのデータ登録が必要である為本体より渡されたmobjCmdを使用する（コマンドの二重生成不可）
        mobj投票情報管理 = New C投票情報管理
        mSB.Length = 0
        For i As Integer = 0 To obj選挙人台帳.投票情報2Index最大
            ' Entries with 選挙ID below 1 are treated as empty slots and skipped.
            If obj選挙人台帳.投票情報2(i).選挙ID < 1 Then Continue For

            ' In bulk mode each entry becomes one value line with 投票情報処理ID "0". After the first
            ' write failure the flag is off, and later entries are not written.
            If byBulkinsert Then
                If blnSQL実行 Then
                    blnResult = mBulk投票情報.FileOutput(bulk投票情報(obj選挙人台帳, "0", obj選挙人台帳.投票情報2(i)))
                    If blnResult = False Then
                        mstrエラー内容 = mBulk投票情報.エラー内容
                        blnSQL実行 = blnResult
                    End If
                End If
            Else
                With mobj投票情報管理
                    If blnSQL一括 Then
                        ' Execution is off here, so the call only fills .実行SQL, which is copied
                        ' into mSB.
                        .投票データ登録実行2(執行日, 名簿区分.ToString("d"), str個人番号, "0", obj選挙人台帳.投票情報2(i), mobjCmd, False)
                        For x As Integer = 0 To .実行SQL.Count - 1
                            mSB.Append(mobj投票情報管理.実行SQL(x))
                            mSB.Append(";")
                        Next
                    Else
                        blnResult = .投票データ登録実行2(執行日, 名簿区分.ToString("d"), str個人番号, "0", obj選挙人台帳.投票情報2(i), mobjCmd, blnSQL実行)
                        If blnResult = False Then
                            ' Only the first failure records an error; after that the flag is
                            ' already off.
                            If blnSQL実行 Then
                                エラー情報保存("投票情報の登録でエラーが発生しました。", .発生例外)
                            End If
                            blnSQL実行 = blnResult
                        End If
                    End If
                    For x As Integer = 0 To .実行SQL.Count - 1
                        Me.SQL保存(mobj投票情報管理.実行SQL(x), Me.実行更新SQL)
                    Next
                End With
            End If
        Next
        If blnSQL一括 Then
            ' The batch runs only when the chain is still good and at least one statement was
            ' collected. In batch mode blnResult otherwise keeps its starting value, the incoming
            ' flag.
            If blnSQL実行 AndAlso mSB.Length >= 1 Then
                Try
                    mobjCmd.CommandText = mSB.ToString
                    Dim ret As Integer = mobjCmd.ExecuteNonQuery

                    blnResult = True

                Catch ex As Exception
                    エラー情報保存("", ex)
                    blnResult = False
                End Try
            End If
        End If
        Return blnResult
    End Function

    ''' <summary>エラー情報保存</summary>
    Private Sub エラー情報保存(ByVal pエラー内容 As String, ByVal pEX As Exception)
        ' Appends the text on a new line, with the exception message in parentheses. An empty text
        ' adds nothing to the message, but a given exception still replaces 発生例外, wrapped in
        ' ExceptionDbUpdate.
        If pエラー内容 <> "" Then
            If mstrエラー内容 <> "" Then mstrエラー内容 &= vbNewLine
            mstrエラー内容 &= pエラー内容
            If IsNothing(pEX) = False Then
                mstrエラー内容 &= vbNewLine & "(" & pEX.Message & ")"
            End If
        End If

        If Not IsNothing(pEX) Then
            発生例外 = New ExceptionDbUpdate(pEX.Message, pEX)
        End If

    End Sub

    ''' <summary>台帳異動データ削除実行</summary>
    Private Function 台帳異動データ削除実行(ByVal str個人番号 As String, ByVal blnSQL実行 As Boolean) As Boolean
        ' Removes the most recent move for the person. The subquery finds the highest 異動処理日 over
        ' all of that person's rows. The outer query takes one row on that date whose code is not
        ' one of the two listed, choosing by m.DataI from 異動事由住基マスタ. If no row qualifies, nothing
        ' is deleted and the result stays True.
        Dim blnResult As Boolean = True
        Dim reader異動 As DbDataReader

        Dim SQL_D As New StringBuilder
        Dim blnExistData異動 As Boolean = False

        Dim SQLwhere_エラー As String
        SQLwhere_エラー = ""
        SQLwhere_エラー &= " 個人番号 = " & SqlNumeric(str個人番号)
        SQLwhere_エラー &= " AND 名簿区分 = " & SqlString(名簿区分.ToString("d"), False)
        SQLwhere_エラー &= " AND 執行日 = " & CDB.To日付型(Me.執行日)
        Dim str異動事由コード As String = ""
        Dim str異動事由種別 As String = ""
        Dim 次異動日 As String

        SQL_D.Append("SELECT TOP(1) i.* FROM 選挙人異動情報 i")
        SQL_D.Append("  INNER JOIN 異動事由住基マスタ m")
        SQL_D.Append("  ON i.異動事由コード = m.CodeI")
        SQL_D.Append(" WHERE")
        SQL_D.Append(SQLwhere_エラー)
        SQL_D.Append(" AND 異動事由コード NOT IN ('14','52')")
        SQL_D.Append(" AND 異動処理日 = ")
        SQL_D.Append(" (SELECT MAX(異動処理日) FROM " & ＤＢ物理名 & "選挙人異動情報")
        SQL_D.Append(" WHERE")
        SQL_D.Append(SQLwhere_エラー)
        SQL_D.Append(")")
        SQL_D.Append(" ORDER BY m.DataI")

        reader異動 = Nothing
        blnResult = データ抽出C(SQL_D.ToString, reader異動, 30)
        If blnResult Then
            ' The reader is closed before any re-enable or delete statement is issued, so no other
            ' command runs while it is open.
            If reader異動.Read Then  '異動データ操作を行う
                blnExistData異動 = True
                str異動事由種別 = CDB.NullToSpace(reader異動("異動事由種別")).ToString
                str異動事由コード = CDB.NullToSpace(reader異動("異動事由コード")).ToString
                次異動日 = CDB.NullToSpace(reader異動("異動処理日")).ToString
                reader異動.Close()  'データリーダーを閉じる
                ' With InvalidProcess on, absentee votes tied to this move code are re-enabled
                ' before the move row is removed.
                If AppGlobal.System.InvalidProcess Then
                    blnResult = 不在投票有効化更新(str個人番号, str異動事由コード, blnSQL実行)
                    If blnResult = False Then
                        blnSQL実行 = False
                    End If
                End If

                '異動データを消去
                SQL_D.Length = 0
                SQL_D.Append("DELETE FROM " & ＤＢ物理名 & "選挙人異動情報")
                SQL_D.Append(" WHERE ")
                SQL_D.Append(SQLwhere_エラー)
                ' The DELETE matches on 種別 and コード, so it removes every row for the person with
                ' that pair, not only the row picked by TOP(1).
                SQL_D.Append(" AND 異動事由種別 = " & SqlNumeric(str異動事由種別))
                SQL_D.Append(" AND 異動事由コード = " & SqlNumeric(str異動事由コード))
                Me.SQL保存(SQL_D.ToString, Me.実行更新SQL)
                ' If execution was off on entry or the re-enable step failed, the DELETE is
                ' recorded but not run.
                If blnSQL実行 Then
                    blnResult = SQL実行C(SQL_D.ToString, 30)
                Else
                    blnResult = False
                End If

            Else
                reader異動.Close()
            End If
        End If

        Return blnResult
    End Function

    ''' <summary>台帳異動データ更新実行</summary>
    Private Function 台帳異動データ更新実行(ByVal strWhere As String, _
                                    ByVal str異動事由種別 As String, ByVal str異動事由コード As String, _
                                    ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' The SET list uses the record-level 異動届出日 and 異動日, not the per-entry values, and takes
        ' 異動処理日 from AppGlobal.DB.GetServerNowSql(). The key columns are rewritten with the values
        ' they were matched on.
        Dim blnResult As Boolean = True
        Dim SQL_U As New StringBuilder
        Dim SQL_Set As New StringBuilder
        Dim blnExistData異動 As Boolean = False

        更新SQL編集(SQL_Set, "異動事由種別", str異動事由種別, データ型enum.数値型)
        更新SQL編集(SQL_Set, "異動事由コード", str異動事由コード, データ型enum.数値型)
        更新SQL編集(SQL_Set, "異動届出日", obj選挙人台帳.異動届出日, データ型enum.数値型)
        更新SQL編集(SQL_Set, "異動日", obj選挙人台帳.異動日, データ型enum.数値型)
        更新SQL編集(SQL_Set, "異動処理日", AppGlobal.DB.GetServerNowSql(), データ型enum.数値型)

        更新SQL編集(SQL_Set, "UpdateTime", ValueUpdateTime, データ型enum.数値型)
        更新SQL編集(SQL_Set, "UpdateUser", ValueUpdateUser)

        SQL_U.Append("UPDATE " & ＤＢ物理名 & "選挙人異動情報")
        SQL_U.Append(" SET ")
        SQL_U.Append(SQL_Set.ToString)
        SQL_U.Append(" WHERE")
        SQL_U.Append(strWhere)
        Me.SQL保存(SQL_U.ToString, Me.実行更新SQL)                 '実行SQL編集
        ' With execution off the statement is only recorded, and the method returns False.
        If blnSQL実行 Then
            blnResult = SQL実行C(SQL_U.ToString, 30)
        Else
            blnResult = False
        End If
        Return blnResult
    End Function

    ''' <summary>台帳異動データ登録実行</summary>
    Private Function 台帳異動データ登録実行(ByVal str個人番号 As String, _
                                     ByVal str異動事由種別 As String, _
                                     ByVal str異動事由コード As String, _
                                     ByVal obj選挙人台帳 As st選挙人台帳, _
                                     ByVal blnSQL実行 As Boolean, _
                                     Optional ByVal str異動事由別異動日 As String = Nothing, _
                                     Optional ByVal str異動事由別異動届出日 As String = Nothing) As Boolean
        ' The date columns are chosen in order: the per-entry argument first, then the
        ' record-level value, then Integer.MinValue as text ("-2147483648"). Each passes through
        ' SqlNumeric, so the column is always present.
        Dim blnResult As Boolean = True
        Dim SQL_I異動 As New StringBuilder
        Dim SQL_F As New StringBuilder
        Dim SQL_V As New StringBuilder

        登録SQL編集(SQL_F, SQL_V, "個人番号", str個人番号, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "名簿区分", Me.名簿区分.ToString("d"), データ型enum.文字型)
        登録SQL編集(SQL_F, SQL_V, "執行日", Me.執行日_西暦, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "異動事由種別", str異動事由種別, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "異動事由コード", str異動事由コード, データ型enum.数値型)

        If Not IsNothing(str異動事由別異動届出日) Then
            登録SQL編集(SQL_F, SQL_V, "異動届出日", str異動事由別異動届出日, データ型enum.数値型)
        Else
            If obj選挙人台帳.異動届出日 Is Nothing Then
                登録SQL編集(SQL_F, SQL_V, "異動届出日", Integer.MinValue.ToString, データ型enum.数値型)
            Else
                登録SQL編集(SQL_F, SQL_V, "異動届出日", obj選挙人台帳.異動届出日, データ型enum.数値型)
            End If
        End If
        If Not IsNothing(str異動事由別異動日) Then
            登録SQL編集(SQL_F, SQL_V, "異動日", str異動事由別異動日, データ型enum.数値型)
        Else
            If obj選挙人台帳.異動日 Is Nothing Then
                登録SQL編集(SQL_F, SQL_V, "異動日", Integer.MinValue.ToString, データ型enum.数値型)
            Else
                登録SQL編集(SQL_F, SQL_V, "異動日", obj選挙人台帳.異動日, データ型enum.数値型)
            End If
        End If
        ' A missing 異動処理日 comes from 登録実行日時 in bulk mode, formatted "yyyy/MM/dd HH:mm:ss.fff", and
        ' otherwise from the server-time SQL. A supplied value is formatted as a date.
        If obj選挙人台帳.異動処理日 Is Nothing Then
            Dim 異動処理日 As String
            If byBulkinsert Then
                異動処理日 = BulkValue(Me.登録実行日時, "")
            Else
                異動処理日 = AppGlobal.DB.GetServerNowSql()
            End If
            登録SQL編集(SQL_F, SQL_V, "異動処理日", 異動処理日, データ型enum.数値型)
        Else
            登録SQL編集(SQL_F, SQL_V, "異動処理日", obj選挙人台帳.異動処理日, データ型enum.日付型)
        End If
        登録SQL編集(SQL_F, SQL_V, "異動修正区分", "0", データ型enum.数値型)

        ' In bulk mode every row written in one run gets the same 登録実行日時 stamp.
        Dim 登録時間 As String
        If byBulkinsert Then
            登録時間 = BulkValue(Me.登録実行日時, "")
        Else
            登録時間 = Me.ValueUpdateTime
        End If
        登録SQL編集(SQL_F, SQL_V, "UpdateTime", 登録時間, データ型enum.数値型)

        登録SQL編集(SQL_F, SQL_V, "UpdateUser", Me.ValueUpdateUser)

        SQL_I異動.Append("INSERT INTO " & ＤＢ物理名 & "選挙人異動情報")
        SQL_I異動.Append(" (" & SQL_F.ToString & ")")
        SQL_I異動.Append(" VALUES (" & SQL_V.ToString & ")")
        ' Bulk mode writes only the value list, so the file's column order is exactly the order of
        ' the 登録SQL編集 calls above. The INSERT text is not passed to SQL保存 on this path.
        If byBulkinsert Then
            If blnSQL実行 Then
                blnResult = mBulk選挙人異動情報.FileOutput(SQL_V.ToString)          '実行SQL編集
                If blnResult = False Then
                    mstrエラー内容 = mBulk選挙人異動情報.エラー内容
                End If
            Else
                blnResult = False
            End If
        Else
            Me.SQL保存(SQL_I異動.ToString, Me.実行更新SQL)                 '実行SQL編集
            If blnSQL実行 Then
                blnResult = SQL実行C(SQL_I異動.ToString, 30)
            Else
                blnResult = False
            End If
        End If

        Return blnResult
    End Function

    '   台帳付帯データ登録
    Private Function 台帳付帯データ登録(ByVal bln更新 As Boolean, ByVal str個人番号 As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' Does nothing unless some 付帯項目 is present, and then returns the incoming flag unchanged.
        ' In update mode the existence SELECT runs even when the flag is already off.
        Dim blnResult As Boolean = blnSQL実行
        Dim SQLwhere As New StringBuilder
        Dim r As New StringBuilder
        Dim ret As Object = ""
        If obj選挙人台帳.Is付帯項目あり Then
            If bln更新 Then
                SQLwhere.Length = 0
                SQLwhere.Append(" 個人番号 = " & SqlNumeric(str個人番号))
                SQLwhere.Append(" AND 名簿区分 = " & SqlString(Me.名簿区分.ToString("d"), False))
                SQLwhere.Append(" AND 執行日 = " & CDB.To日付型(Me.執行日))
                r.Length = 0
                r.Append("SELECT 1 FROM " & ＤＢ物理名 & "選挙人台帳付帯情報")
                r.Append(" WHERE")
                r.Append(SQLwhere.ToString)
                blnResult = データ抽出Scalar(r.ToString, ret, 240)
                If blnResult = False Then blnSQL実行 = False
            End If
            If blnResult OrElse blnSQL実行 = False Then
                ' A scalar of "1" updates the existing row. Otherwise, including insert mode where
                ' ret stays "", a new row is inserted.
                If Not ret Is Nothing AndAlso ret.ToString = "1" Then
                    blnResult = 台帳付帯データ更新実行(SQLwhere.ToString, obj選挙人台帳, blnSQL実行)
                Else
                    blnResult = 台帳付帯データ登録実行(str個人番号, obj選挙人台帳, blnSQL実行)
                End If
                If blnResult = False Then
                    blnSQL実行 = False
                End If
            End If
        End If
        Return blnResult
    End Function
    '   台帳付帯データ更新
    Private Function 台帳付帯データ更新実行(ByVal strWhere As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' Items left Nothing are omitted from the SET list, so their current values are kept. All
        ' ten are written as Unicode text.
        Dim blnResult As Boolean = True

        Dim SQL_U As New StringBuilder
        Dim SQL_Set As New StringBuilder
        Dim blnExistData異動 As Boolean = False

        更新SQL編集(SQL_Set, "項目１", obj選挙人台帳.付帯項目１, , True)
        更新SQL編集(SQL_Set, "項目２", obj選挙人台帳.付帯項目２, , True)
        更新SQL編集(SQL_Set, "項目３", obj選挙人台帳.付帯項目３, , True)
        更新SQL編集(SQL_Set, "項目４", obj選挙人台帳.付帯項目４, , True)
        更新SQL編集(SQL_Set, "項目５", obj選挙人台帳.付帯項目５, , True)
        更新SQL編集(SQL_Set, "項目６", obj選挙人台帳.付帯項目６, , True)
        更新SQL編集(SQL_Set, "項目７", obj選挙人台帳.付帯項目７, , True)
        更新SQL編集(SQL_Set, "項目８", obj選挙人台帳.付帯項目８, , True)
        更新SQL編集(SQL_Set, "項目９", obj選挙人台帳.付帯項目９, , True)
        更新SQL編集(SQL_Set, "項目１０", obj選挙人台帳.付帯項目１０, , True)
        更新SQL編集(SQL_Set, "UpdateTime", ValueUpdateTime, データ型enum.数値型)
        更新SQL編集(SQL_Set, "UpdateUser", ValueUpdateUser)

        SQL_U.Append("UPDATE " & ＤＢ物理名 & "選挙人台帳付帯情報")
        SQL_U.Append(" SET ")
        SQL_U.Append(SQL_Set.ToString)
        SQL_U.Append(" WHERE")
        SQL_U.Append(strWhere)

        Me.SQL保存(SQL_U.ToString, Me.実行更新SQL)
        If blnSQL実行 Then
            blnResult = SQL実行C(SQL_U.ToString, 30)
        Else
            blnResult = False
        End If

        Return blnResult
    End Function

    '   台帳付帯データ登録
    Private Function 台帳付帯データ登録実行(ByVal str個人番号 As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' Builds the INSERT through 登録SQL編集 and always runs it with SQL実行C. This table has no bulk
        ' file.
        Dim blnResult As Boolean = True

        Dim blnExistData異動 As Boolean = False
        Dim SQL_I付帯 As New StringBuilder
        Dim SQL_F As New StringBuilder
        Dim SQL_V As New StringBuilder

        登録SQL編集(SQL_F, SQL_V, "個人番号", str個人番号, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "名簿区分", Me.名簿区分.ToString("d"), データ型enum.文字型)
        登録SQL編集(SQL_F, SQL_V, "執行日", Me.執行日_西暦, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "項目１", obj選挙人台帳.付帯項目１, , True)
        登録SQL編集(SQL_F, SQL_V, "項目２", obj選挙人台帳.付帯項目２, , True)
        登録SQL編集(SQL_F, SQL_V, "項目３", obj選挙人台帳.付帯項目３, , True)
        登録SQL編集(SQL_F, SQL_V, "項目４", obj選挙人台帳.付帯項目４, , True)
        登録SQL編集(SQL_F, SQL_V, "項目５", obj選挙人台帳.付帯項目５, , True)
        登録SQL編集(SQL_F, SQL_V, "項目６", obj選挙人台帳.付帯項目６, , True)
        登録SQL編集(SQL_F, SQL_V, "項目７", obj選挙人台帳.付帯項目７, , True)
        登録SQL編集(SQL_F, SQL_V, "項目８", obj選挙人台帳.付帯項目８, , True)
        登録SQL編集(SQL_F, SQL_V, "項目９", obj選挙人台帳.付帯項目９, , True)
        登録SQL編集(SQL_F, SQL_V, "項目１０", obj選挙人台帳.付帯項目１０, , True)
        登録SQL編集(SQL_F, SQL_V, "UpdateTime", ValueUpdateTime, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "UpdateUser", ValueUpdateUser)

        SQL_I付帯.Append("INSERT INTO " & ＤＢ物理名 & "選挙人台帳付帯情報")
        SQL_I付帯.Append(" (" & SQL_F.ToString & ")")
        SQL_I付帯.Append(" VALUES (" & SQL_V.ToString & ")")
        Me.SQL保存(SQL_I付帯.ToString, Me.実行更新SQL)                 '実行SQL編集

        If blnSQL実行 Then
            blnResult = SQL実行C(SQL_I付帯.ToString, 30)
        Else
            blnResult = False
        End If

        Return blnResult

    End Function

    '   入場券返送データ登録
    Private Function 入場券返送データ登録(ByVal bln更新 As Boolean, ByVal str個人番号 As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' Only runs when Is入場券返送項目あり is True, and always inserts, with no existence check.
        Dim blnResult As Boolean = blnSQL実行

        Dim SQLwhere As New StringBuilder
        Dim r As New StringBuilder
        Dim ret As Object = ""
        If obj選挙人台帳.Is入場券返送項目あり Then
            If blnResult OrElse blnSQL実行 = False Then
                blnResult = 入場券返送データ登録実行(str個人番号, obj選挙人台帳, blnSQL実行)
                If blnResult = False Then
                    blnSQL実行 = False
                End If
            End If
        End If
        Return blnResult
    End Function

    '   入場券返送データ登録
    Private Function 入場券返送データ登録実行(ByVal str個人番号 As String, ByVal obj選挙人台帳 As st選挙人台帳, ByVal blnSQL実行 As Boolean) As Boolean
        ' The three date fields go through the date format, and the two reason fields through the
        ' default text format.
        Dim blnResult As Boolean = True

        Dim blnExistData異動 As Boolean = False
        Dim SQL_I入場券返送 As New StringBuilder
        Dim SQL_F As New StringBuilder
        Dim SQL_V As New StringBuilder

        登録SQL編集(SQL_F, SQL_V, "個人番号", str個人番号, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "名簿区分", Me.名簿区分.ToString("d"), データ型enum.文字型)
        登録SQL編集(SQL_F, SQL_V, "執行日", Me.執行日_西暦, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "入場券返送理由", obj選挙人台帳.入場券返送理由)
        登録SQL編集(SQL_F, SQL_V, "入場券返送日", obj選挙人台帳.入場券返送日, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "問い合わせ日", obj選挙人台帳.問い合わせ日, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "入場券再発行理由", obj選挙人台帳.入場券再発行理由)
        登録SQL編集(SQL_F, SQL_V, "入場券再発行日", obj選挙人台帳.入場券再発行日, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "UpdateTime", ValueUpdateTime, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "UpdateUser", ValueUpdateUser)

        SQL_I入場券返送.Append("INSERT INTO " & ＤＢ物理名 & "入場券返送情報")
        SQL_I入場券返送.Append(" (" & SQL_F.ToString & ")")
        SQL_I入場券返送.Append(" VALUES (" & SQL_V.ToString & ")")
        Me.SQL保存(SQL_I入場券返送.ToString, Me.実行更新SQL)                 '実行SQL編集

        If blnSQL実行 Then
            blnResult = SQL実行C(SQL_I入場券返送.ToString, 30)
        Else
            blnResult = False
        End If

        Return blnResult

    End Function

    ''' <summary>
    ''' A Nothing value adds nothing, which is how "leave this column as it is" is expressed.
    ''' Entries after the first are prefixed with a comma: the first call gives "投票区コード = v", the
    ''' next ",簿冊番号 = v".
    ''' </summary>
    Private Sub 更新SQL編集(ByRef strSet As StringBuilder, _
                            ByVal str列名 As String, ByVal str更新データ As String, _
                            Optional ByVal enmデータ型 As データ型enum = データ型enum.文字型, Optional ByVal blnユニコード文字 As Boolean = False)
        If Not IsNothing(str更新データ) Then  'データ設定有りの場合
            strSet.Append(IIf(strSet.Length = 0, "", ","))
            strSet.Append(str列名 & " = ")
            Select Case enmデータ型
                Case データ型enum.文字型
                    strSet.Append(SqlSpaceToNULL(str更新データ, blnユニコード文字))
                Case データ型enum.数値型
                    strSet.Append(SqlNumeric(str更新データ))
                Case データ型enum.日付型
                    strSet.Append(CDB.To日付型(str更新データ))

            End Select
        End If
    End Sub

    '   登録処理..データ登録実行
    Private Function 台帳データ登録実行(ByVal obj選挙人台帳 As st選挙人台帳) As Boolean
        ' Inserts the main row, then runs 付帯, 異動, 投票情報, 投票情報2 and 入場券返送 in that order. Each step
        ' receives the previous result as its execute flag.
        Dim blnResult As Boolean

        Dim SQL_I台帳 As New StringBuilder
        ' In bulk mode every 登録SQL編集 call below adds a value even for Nothing, so the count and
        ' order of the calls define the bulk file's columns. Explicit Nothing entries such as
        ' 在外選挙人証画像パス and 通称名 hold their positions.
        Dim SQL_F As New StringBuilder
        Dim SQL_V As New StringBuilder

        Dim str登録日 As String

        登録SQL編集(SQL_F, SQL_V, "個人番号", obj選挙人台帳.個人番号, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "名簿区分", Me.名簿区分.ToString("d"), データ型enum.文字型)
        登録SQL編集(SQL_F, SQL_V, "執行日", Me.執行日_西暦, データ型enum.日付型)
        登録SQL編集(SQL_F, SQL_V, "投票区コード", obj選挙人台帳.投票区, データ型enum.文字型Null不可)
        登録SQL編集(SQL_F, SQL_V, "簿冊番号", obj選挙人台帳.簿冊番号, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "頁番号", obj選挙人台帳.頁番号, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "行番号", obj選挙人台帳.行番号, データ型enum.数値型Null不可)
        登録SQL編集(SQL_F, SQL_V, "性別", obj選挙人台帳.性別, データ型enum.数値型Null不可)
        ' A non-MinValue 入力名簿登録日 overrides every record's own date, formatted as yyyyMMdd.
        If Me.入力名簿登録日 <> Date.MinValue Then
            str登録日 = AppGlobal.Format.ToGG(Me.入力名簿登録日, "yyyyMMdd")
        Else
            str登録日 = obj選挙人台帳.名簿登録日
        End If
        登録SQL編集(SQL_F, SQL_V, "登録日", str登録日, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "バーコード", obj選挙人台帳.バーコード)
        登録SQL編集(SQL_F, SQL_V, "在外選挙人証番号", obj選挙人台帳.在外選挙人証番号)
        登録SQL編集(SQL_F, SQL_V, "在外選挙人証画像パス", Nothing)
        登録SQL編集(SQL_F, SQL_V, "国籍区分", obj選挙人台帳.国籍区分)
        登録SQL編集(SQL_F, SQL_V, "住所コード", obj選挙人台帳.現住所住所コード)
        登録SQL編集(SQL_F, SQL_V, "世帯コード", obj選挙人台帳.世帯コード, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "世帯主名", obj選挙人台帳.世帯主名, , True)
        登録SQL編集(SQL_F, SQL_V, "続柄コード", obj選挙人台帳.続柄コード)
        登録SQL編集(SQL_F, SQL_V, "カナ氏名", obj選挙人台帳.カナ氏名結合, データ型enum.文字型Null不可)
        登録SQL編集(SQL_F, SQL_V, "漢字氏名", obj選挙人台帳.漢字氏名結合, データ型enum.文字型Null不可, True)
        登録SQL編集(SQL_F, SQL_V, "通称名", Nothing)
        登録SQL編集(SQL_F, SQL_V, "通称名カナ", Nothing)
        登録SQL編集(SQL_F, SQL_V, "生年月日", obj選挙人台帳.生年月日, データ型enum.数値型Null不可)
        登録SQL編集(SQL_F, SQL_V, "郵便番号", obj選挙人台帳.現住所郵便番号)
        登録SQL編集(SQL_F, SQL_V, "現住所１", obj選挙人台帳.現住所１, データ型enum.文字型Null不可, True)
        登録SQL編集(SQL_F, SQL_V, "現住所２", obj選挙人台帳.現住所２, , True)
        登録SQL編集(SQL_F, SQL_V, "転入届出日", obj選挙人台帳.転入届出日, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "転入日", obj選挙人台帳.転入日, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "前住所自治体コード", obj選挙人台帳.前住所自治体コード, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "前住所郵便番号", obj選挙人台帳.前住所郵便番号)
        登録SQL編集(SQL_F, SQL_V, "前住所１", obj選挙人台帳.前住所１, , True)
        登録SQL編集(SQL_F, SQL_V, "前住所２", obj選挙人台帳.前住所２, , True)
        登録SQL編集(SQL_F, SQL_V, "再転入回復日", obj選挙人台帳.再転入回復日, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "異動先自治体コード", obj選挙人台帳.異動先自治体コード, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "異動先郵便番号", obj選挙人台帳.異動先郵便番号)
        登録SQL編集(SQL_F, SQL_V, "異動先住所１", obj選挙人台帳.異動先住所１, , True)
        登録SQL編集(SQL_F, SQL_V, "異動先住所２", obj選挙人台帳.異動先住所２, , True)
        登録SQL編集(SQL_F, SQL_V, "選挙人属性", obj選挙人台帳.選挙人属性)
        登録SQL編集(SQL_F, SQL_V, "在宅代理補助者氏名", obj選挙人台帳.在宅代理補助者氏名, , True)
        登録SQL編集(SQL_F, SQL_V, "メモ", obj選挙人台帳.メモ, , True)
        登録SQL編集(SQL_F, SQL_V, "特定外字フラグ", obj選挙人台帳.特定外字フラグ)
        登録SQL編集(SQL_F, SQL_V, "予備１", obj選挙人台帳.予備１)
        登録SQL編集(SQL_F, SQL_V, "予備２", obj選挙人台帳.予備２)
        登録SQL編集(SQL_F, SQL_V, "予備３", obj選挙人台帳.予備３)
        登録SQL編集(SQL_F, SQL_V, "予備４", obj選挙人台帳.予備４)

        ' Bulk mode always includes these two columns, to keep the file layout fixed; otherwise
        ' they depend on Is修正情報登録.
        If obj選挙人台帳.Is修正情報登録 OrElse byBulkinsert Then
            登録SQL編集(SQL_F, SQL_V, "修正日", obj選挙人台帳.修正日, データ型enum.日付型)
            登録SQL編集(SQL_F, SQL_V, "修正理由", obj選挙人台帳.修正理由)
        End If
        登録SQL編集(SQL_F, SQL_V, "資格区分", obj選挙人台帳.資格区分, データ型enum.数値型)

        Dim 登録時間 As String
        If byBulkinsert Then
            登録時間 = BulkValue(Me.登録実行日時, "")
        Else
            登録時間 = Me.ValueUpdateTime
        End If
        登録SQL編集(SQL_F, SQL_V, "UpdateTime", 登録時間, データ型enum.数値型)
        登録SQL編集(SQL_F, SQL_V, "UpdateUser", Me.ValueUpdateUser)

        SQL_I台帳.Append("INSERT INTO " & ＤＢ物理名 & "選挙人台帳")
        SQL_I台帳.Append(" (" & SQL_F.ToString & ")")
        SQL_I台帳.Append(" VALUES (" & SQL_V.ToString & ")")
        ' The bulk path writes the value line only. The direct path records the INSERT and runs it
        ' with a 30 second limit.
        If byBulkinsert Then
            blnResult = mBulk選挙人台帳.FileOutput(SQL_V.ToString)          '実行SQL編集
            If blnResult = False Then
                mstrエラー内容 = mBulk選挙人台帳.エラー内容
            End If
        Else
            Me.SQL保存(SQL_I台帳.ToString, Me.実行更新SQL)                 '実行SQL編集
            blnResult = SQL実行C(SQL_I台帳.ToString, 30)
        End If

        ' Both helpers are called in insert mode, so they add rows without looking for existing
        ' ones.
        blnResult = 台帳付帯データ登録(False, obj選挙人台帳.個人番号, obj選挙人台帳, blnResult)
        blnResult = 台帳異動データ登録(False, obj選挙人台帳.個人番号, obj選挙人台帳, blnResult)

        ' Each vote step runs only when its array exists.
        If Not IsNothing(obj選挙人台帳.投票情報) Then
            blnResult = 投票情報登録(obj選挙人台帳.個人番号, obj選挙人台帳, blnResult)
        End If
        If Not IsNothing(obj選挙人台帳.投票情報2) Then
            blnResult = 投票情報登録2(obj選挙人台帳.個人番号, obj選挙人台帳, blnResult)
        End If

        blnResult = 入場券返送データ登録(False, obj選挙人台帳.個人番号, obj選挙人台帳, blnResult)

        Return blnResult
    End Function
    ''' <summary>登録SQL編集</summary>
    ''' <param name="strFields">更新列名リスト</param>
    ''' <param name="strValues">登録情報リスト</param>
    ''' <param name="str列名">項目名</param>
    ''' <param name="str登録データ">データ値</param>
    ''' <param name="enmデータ型">項目の属性</param>
    ''' <param name="blnユニコード文字">属性が文字の場合、先頭にNを付与（ユニコード文字）</param>
    Private Sub 登録SQL編集(ByRef strFields As StringBuilder, ByRef strValues As StringBuilder, _
                       ByVal str列名 As String, ByVal str登録データ As String, _
                       Optional ByVal enmデータ型 As データ型enum = データ型enum.文字型, _
                       Optional ByVal blnユニコード文字 As Boolean = False)

        ' The Null不可 kinds turn Nothing into "" or "0", so that column is never left out. For
        ' example, 行番号 Nothing becomes SqlNumeric("0").
        If IsNothing(str登録データ) Then
            Select Case enmデータ型
                Case データ型enum.文字型Null不可
                    str登録データ = ""
                    Exit Select
                Case データ型enum.数値型Null不可
                    str登録データ = "0"
                    Exit Select
            End Select
        End If

        ' In bulk mode the column and value are always appended, with Nothing written as an empty
        ' field. Values are raw, without SQL quoting.
        If byBulkinsert Then
            If strFields.Length <> 0 Then
                strFields.Append(",")
                strValues.Append(",")
            End If
            strFields.Append(str列名)
            If Not String.IsNullOrEmpty(str登録データ) Then
                Select Case enmデータ型
                    Case データ型enum.日付型
                        'Bulkinsertではサーバー上のテーブルとデータ型が異なり、yyyymmddがINT型、yyyy-mm-ddが日付型のため
                        str登録データ = AppGlobal.Format.ToGG(str登録データ, "yyyy/MM/dd")
                End Select
            End If
            strValues.Append(str登録データ)

        Else
            ' Outside bulk mode Nothing values are skipped. The Null不可 text kind is formatted with
            ' SqlString instead of SqlSpaceToNULL.
            If Not IsNothing(str登録データ) Then  'データ設定有りの場合
                If strFields.Length <> 0 Then
                    strFields.Append(",")
                    strValues.Append(",")
                End If
                strFields.Append(str列名)
                Select Case enmデータ型
                    Case データ型enum.文字型
                        strValues.Append(SqlSpaceToNULL(str登録データ, blnユニコード文字))
                    Case データ型enum.数値型
                        strValues.Append(SqlNumeric(str登録データ))
                    Case データ型enum.日付型
                        strValues.Append(CDB.To日付型(str登録データ))
                    Case データ型enum.文字型Null不可
                        strValues.Append(SqlString(str登録データ, blnユニコード文字))
                    Case データ型enum.数値型Null不可
                        strValues.Append(SqlNumeric(str登録データ))
                End Select
            End If
        End If
    End Sub

    ''' <summary>台帳データ検索(検索条件：区分複数）</summary>
    ''' <remarks>名簿検索（複数条件）画面で参照</remarks>
    Friend Function 台帳データ検索_複数条件(ByRef obj選挙人台帳 As st選挙人台帳) As Boolean
        ' Filters only on the record's non-Nothing fields, not on this object's 名簿区分 or 執行日. su is
        ' empty before the first condition and " AND" after it.
        Dim blnResult As Boolean
        Dim SQL_S As String
        Dim SQLwhere As String
        Dim su As String

        SQLwhere = ""
        su = ""

        SQL_S = ""
        SQL_S &= "SELECT"
        SQL_S &= " d.*"

        SQL_S &= ",s.翻訳１ as 性別名"
        SQL_S &= ",t.翻訳１ as 続柄名_マスタ"
        SQL_S &= ",j1.翻訳１ as 住定事由名"
        SQL_S &= ",j2.翻訳１ as 消除事由名"

        SQL_S &= " FROM " & ＤＢ物理名 & "選挙人台帳 AS d"
        SQL_S &= " LEFT JOIN v項目名_性別 as s ON d.性別 = s.キー１"
        SQL_S &= " LEFT JOIN v項目名_続柄 as t ON d.続柄コード = t.キー１"
        SQL_S &= " LEFT JOIN v項目名_住定事由 as j1 ON d.住定事由コード = j1.キー１"
        SQL_S &= " LEFT JOIN v項目名_消除事由 as j2 ON d.消除事由コード = j2.キー１"
        SQL_S &= " WHERE"

        If Not IsNothing(obj選挙人台帳.国籍区分) Then
            SQLwhere &= su & " d.国籍区分 = " & SqlString(obj選挙人台帳.国籍区分, False)
            su = " AND"
        End If

        If Not IsNothing(obj選挙人台帳.個人番号) Then
            SQLwhere &= su & " d.個人番号 = " & SqlNumeric(obj選挙人台帳.個人番号)
            su = " AND"
        End If

        If Not IsNothing(obj選挙人台帳.世帯コード) Then
            SQLwhere &= su & " d.世帯コード = " & SqlNumeric(obj選挙人台帳.世帯コード)
            su = " AND"
        End If

        If Not IsNothing(obj選挙人台帳.続柄コード) Then
            SQLwhere &= su & " d.続柄コード = " & SqlString(obj選挙人台帳.続柄コード, False)

            su = " AND"
        End If

        If Not IsNothing(obj選挙人台帳.バーコード) Then
            SQLwhere &= su & " d.バーコード = " & SqlString(obj選挙人台帳.バーコード, False)
            su = " AND"
        End If

        ' Both names match by prefix, using the value followed by "%". The kanji pattern gets an N
        ' prefix for Unicode.
        If Not IsNothing(obj選挙人台帳.カナ氏名) Then
            SQLwhere &= su & " d.カナ氏名 LIKE " & SqlString(obj選挙人台帳.カナ氏名 & "%", False)
            su = " AND"
        End If

        If Not IsNothing(obj選挙人台帳.漢字氏名) Then
            SQLwhere &= su & " d.漢字氏名 LIKE N" & SqlString(obj選挙人台帳.漢字氏名 & "%", False)
            su = " AND"
        End If

        ' 生年月日 is normalised to yyyyMMdd before being compared as a number.
        If Not IsNothing(obj選挙人台帳.生年月日) Then
            SQLwhere &= su & " d.生年月日 = " & SqlNumeric(AppGlobal.Format.ToGG(obj選挙人台帳.生年月日, "yyyyMMdd"))
            su = " AND"
        End If

        If Not IsNothing(obj選挙人台帳.性別) Then
            SQLwhere &= su & " d.性別 = " & SqlString(obj選挙人台帳.性別, False)
            su = " AND"
        End If

        SQL_S &= SQLwhere & " ORDER BY カナ氏名"
        mstr処理時間 = ""
        mstr処理時間 &= Now.ToString & " データ検索 開始" & vbNewLine
        ' The open reader is kept in mobjDR for 台帳検索データ取得. mstr処理時間 logs start and end times.
        blnResult = データ抽出C(SQL_S, mobjDR, 240)

        mstr処理時間 &= Now.ToString & " データ検索 終了" & vbNewLine

        台帳データ検索_複数条件 = blnResult
    End Function


    ''' <summary>台帳データ検索(検索条件：区分指定）</summary>
    ''' <remarks>名簿検索（区分指定）画面で参照</remarks>
    Friend Function 台帳データ検索_種別指定(ByVal enm検索種別 As 台帳データ検索種別enum) As Boolean
        ' Selects NULL for the three name columns, so the result has the same column set as the
        ' multi-condition search.
        Dim blnResult As Boolean
        Dim SQL_S As String

        SQL_S = ""
        SQL_S &= "SELECT"
        SQL_S &= " d.*"

        SQL_S &= ",s.翻訳１ as 性別名"
        SQL_S &= ",NULL as 続柄名_マスタ"
        SQL_S &= ",NULL as 住定事由名"
        SQL_S &= ",NULL as 消除事由名"

        SQL_S &= " FROM " & ＤＢ物理名 & "選挙人台帳 AS d"
        SQL_S &= " LEFT JOIN v項目名_性別 as s ON d.性別 = s.キー１"
        SQL_S &= " WHERE"
        SQL_S &= " 名簿区分 = " & SqlString(名簿区分.ToString("d"), False) & " AND 執行日 = " & CDB.To日付型(執行日)
        SQL_S &= " AND "

        ' 種別_ＤＶ is the only case handled and adds the ＤＶフラグ = '1' condition.
        Select Case enm検索種別
            Case 台帳データ検索種別enum.種別_ＤＶ
                SQL_S &= " ＤＶフラグ = '1'"

        End Select

        SQL_S &= " ORDER BY 個人番号"
        mstr処理時間 = ""
        mstr処理時間 &= Now.ToString & " データ検索 開始" & vbNewLine
        blnResult = データ抽出C(SQL_S, mobjDR, 240)
        mstr処理時間 &= Now.ToString & " データ検索 終了" & vbNewLine

        台帳データ検索_種別指定 = blnResult
    End Function

    ''' <summary>台帳データ検索(検索条件：個人番号）</summary>
    Friend Function 台帳データ検索_個人番号指定(ByRef str個人番号() As String) As Boolean
        ' Builds an IN list of the given numbers, comma-separated, within the current 名簿区分 and
        ' 執行日.
        Dim blnResult As Boolean
        Dim SQL_S As String

        SQL_S = ""
        SQL_S &= "SELECT"
        SQL_S &= " d.*"

        SQL_S &= ",s.翻訳１ as 性別名"
        SQL_S &= ",NULL as 続柄名_マスタ"
        SQL_S &= ",NULL as 住定事由名"
        SQL_S &= ",NULL as 消除事由名"

        SQL_S &= " FROM " & ＤＢ物理名 & "選挙人台帳 AS d"
        SQL_S &= " LEFT JOIN v項目名_性別 as s ON d.性別 = s.キー１"
        SQL_S &= " WHERE"
        SQL_S &= " 名簿区分 = " & SqlString(名簿区分.ToString("d"), False) & " AND 執行日 = " & CDB.To日付型(執行日)
        SQL_S &= " AND 個人番号 IN ("

        For i As Integer = 0 To str個人番号.Length - 1
            If i > 0 Then SQL_S &= ","
            SQL_S &= SqlNumeric(str個人番号(i))
        Next
        SQL_S &= " )"

        mstr処理時間 = ""
        mstr処理時間 &= Now.ToString & " データ検索 開始" & vbNewLine
        blnResult = データ抽出C(SQL_S, mobjDR, 240)
        mstr処理時間 &= Now.ToString & " データ検索 終了" & vbNewLine

        台帳データ検索_個人番号指定 = blnResult

    End Function
    ''' <summary>台帳データ検索結果取得</summary>
    ''' <remarks>名簿検索結果を参照する時に使用</remarks>
    Friend Function 台帳検索データ取得(ByRef obj選挙人台帳 As st選挙人台帳) As Boolean
        ' The return value is inverted: True means no more rows. False means a row was read into
        ' the record.
        Dim blnEOF As Boolean = False
        With mobjDR
            If .Read Then  'データが存在する
                Call 台帳データ設定(mobjDR, obj選挙人台帳, True)
            Else
                blnEOF = True
            End If
        End With

        台帳検索データ取得 = blnEOF
    End Function

    ''' <summary>
    ''' Copies a subset of columns. NullToSpace turns database nulls into non-Nothing values, so a
    ''' record filled here has these fields present for any later write.
    ''' </summary>
    Private Sub 台帳データ設定(ByRef objDR As DbDataReader, ByRef obj選挙人台帳 As st選挙人台帳, _
                               Optional ByVal bln名称取得 As Boolean = False)

        With objDR
            obj選挙人台帳.国籍区分 = CDB.NullToSpace(.Item("国籍区分")).ToString
            obj選挙人台帳.個人番号 = CDB.NullToSpace(.Item("個人番号")).ToString
            obj選挙人台帳.世帯コード = CDB.NullToSpace(.Item("世帯コード")).ToString
            obj選挙人台帳.バーコード = CDB.NullToSpace(.Item("バーコード")).ToString
            obj選挙人台帳.漢字氏名 = CDB.NullToSpace(.Item("漢字氏名")).ToString
            obj選挙人台帳.カナ氏名 = CDB.NullToSpace(.Item("カナ氏名")).ToString
            obj選挙人台帳.性別 = CDB.NullToSpace(.Item("性別")).ToString
            obj選挙人台帳.生年月日 = CDB.NullToSpace(.Item("生年月日")).ToString
            obj選挙人台帳.続柄コード = CDB.NullToSpace(.Item("続柄コード")).ToString
            obj選挙人台帳.現住所住所コード = CDB.NullToSpace(.Item("住所コード")).ToString
            obj選挙人台帳.現住所郵便番号 = CDB.NullToSpace(.Item("郵便番号")).ToString
            obj選挙人台帳.現住所１ = CDB.NullToSpace(.Item("現住所１")).ToString
            obj選挙人台帳.現住所２ = CDB.NullToSpace(.Item("現住所２")).ToString
            obj選挙人台帳.異動先自治体コード = CDB.NullToSpace(.Item("異動先自治体コード")).ToString
            obj選挙人台帳.異動先郵便番号 = CDB.NullToSpace(.Item("異動先郵便番号")).ToString
            obj選挙人台帳.異動先住所１ = CDB.NullToSpace(.Item("異動先住所１")).ToString
            obj選挙人台帳.異動先住所２ = CDB.NullToSpace(.Item("異動先住所２")).ToString

            obj選挙人台帳.修正日 = CDB.NullToSpace(.Item("修正日")).ToString
            obj選挙人台帳.修正理由 = CDB.NullToSpace(.Item("修正理由")).ToString

        End With

    End Sub
    ''' <summary>
    ''' Returns an empty string, so every table name in this class is used unqualified.
    ''' </summary>
    Friend ReadOnly Property ＤＢ物理名 As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' 執行日 as yyyy/MM/dd. It feeds the 日付型 執行日 column of each INSERT.
    ''' </summary>
    Public ReadOnly Property 執行日_西暦 As String
        Get
            Return AppGlobal.Format.ToGG(Me.執行日, "yyyy/MM/dd")
        End Get
    End Property
    Public Enum 台帳データ検索種別enum
        種別_ＤＶ = 0
    End Enum
    ''' <summary>
    ''' Passes the shared CDB connection wrapper to the base class.
    ''' </summary>
    Public Sub New(ByRef objAdoDB As CDB)
        MyBase.New(objAdoDB)
    End Sub

    Dim mDebug As Boolean = False

    ''' <summary>
    ''' Items are identified by fixed code strings, with related items sharing a leading range, for
    ''' example 041 through 048 for sex and the name fields.
    ''' </summary>
    Public Const 個人番号 As String = "001"
    Public Const 区コード As String = "002"
    Public Const バーコード As String = "003"
    Public Const 投票区 As String = "021"
    Public Const 簿冊番号 As String = "022"
    Public Const 頁番号 As String = "023"
    Public Const 行番号 As String = "024"
    Public Const 台帳基準日 As String = "025"
    Public Const 名簿登録日 As String = "026"

    Public Const 性別 As String = "041"
    Public Const カナ氏名 As String = "042"
    Public Const 漢字氏名 As String = "043"
    Public Const 生年月日 As String = "044"
    Public Const カナ氏 As String = "045"
    Public Const カナ名 As String = "046"
    Public Const 漢字氏 As String = "047"
    Public Const 漢字名 As String = "048"

    Public Const 世帯コード As String = "061"
    Public Const 続柄コード As String = "062"
    Public Const 世帯主名 As String = "063"

    Public Const 現住所自治体コード As String = "081"
    Public Const 現住所住所コード As String = "082"
    Public Const 町丁字名 As String = "083"
    Public Const 現住所郵便番号 As String = "101"
    Public Const 現住所１ As String = "102"
    Public Const 現住所２ As String = "103"
    Public Const 現住所_番地 As String = "104"
    Public Const 現住所_号 As String = "105"
    Public Const 現住所_枝番 As String = "106"

    Public Const 転入届出日 As String = "121"
    Public Const 転入日 As String = "122"
    Public Const 前住所自治体コード As String = "123"
    Public Const 前住所郵便番号 As String = "124"
    Public Const 前住所１ As String = "125"
    Public Const 前住所２ As String = "126"
    Public Const 再転入回復日 As String = "127"

    Public Const 異動日 As String = "141"
    Public Const 異動届出日 As String = "142"

    Public Const 選挙人属性 As String = "201"
    Public Const 在宅代理補助者氏名 As String = "202"
    Public Const 異動先自治体コード As String = "221"
    Public Const 異動先郵便番号 As String = "222"
    Public Const 異動先住所１ As String = "223"
    Public Const 異動先住所２ As String = "224"
    Public Const 転出異動日 As String = ""
    Public Const 選管異動日１ As String = ""
    Public Const 選管異動日２ As String = ""
    Public Const 住基異動日 As String = ""

    Public Const 転出異動事由 As String = ""
    Public Const 選管異動事由１ As String = ""
    Public Const 選管異動事由２ As String = ""
    Public Const 住基異動事由 As String = ""

    ''' <summary>
    ''' The specific 異動事由 codes below all begin with "3" and sort between these two bounds.
    ''' </summary>
    Public Const 異動事由_最小コード As String = "3"
    Public Const 異動事由_最大コード As String = "3zzzzz"
    Public Const 異動事由_国外転出 As String = "311"
    Public Const 異動事由_県外転出 As String = "312"
    Public Const 異動事由_県内転出 As String = "313"
    Public Const 異動事由_転出取消 As String = "314"
    Public Const 異動事由_新住所地予定 As String = "315"

    Public Const 異動事由_１１条 As String = "321"
    Public Const 異動事由_誤載 As String = "331"
    Public Const 異動事由_新住所地 As String = "332"
    Public Const 異動事由_４ヶ月抹消 As String = "333"
    Public Const 異動事由_補正登録 As String = "334"

    Public Const 異動事由_死亡 As String = "341"
    Public Const 異動事由_国籍喪失 As String = "342"
    Public Const 異動事由_失踪宣告 As String = "343"
    Public Const 異動事由_職権消除 As String = "351"
    Public Const 異動事由_職権回復 As String = "352"

    Public Const 在外選挙人証番号 As String = "401"
    Public Const 国籍区分 As String = "402"
    Public Const 資格区分 As String = "403"

    ''' <summary>
    ''' Each MIN/MAX pair covers one letter prefix from 00 to 99.
    ''' </summary>
    Public Const 投票日MIN As String = "A00"
    Public Const 投票日MAX As String = "A99"
    Public Const 投票状態MIN As String = "B00"
    Public Const 投票状態MAX As String = "B99"
    Public Const 投票時刻MIN As String = "C00"
    Public Const 投票時刻MAX As String = "C99"
    Public Const 受付区分_MIN As String = "D00"
    Public Const 受付区分_MAX As String = "D99"
    Public Const 投票状態_MIN As String = "E00"
    Public Const 投票状態_MAX As String = "E99"
    Public Const 交付日_MIN As String = "F00"
    Public Const 交付日_MAX As String = "F99"
    Public Const 受理日_MIN As String = "G00"
    Public Const 受理日_MAX As String = "G99"

    Public Const 特定外字フラグ As String = "903"
    Public Const メモ As String = "904"
    Public Const 予備１ As String = "905"
    Public Const 予備２ As String = "906"
    Public Const 予備３ As String = "907"
    Public Const 予備４ As String = "908"

    ''' <summary>
    ''' 付帯項目１ to １０ map in order to 920 through 929.
    ''' </summary>
    Public Const 付帯項目１ As String = "920"
    Public Const 付帯項目２ As String = "921"
    Public Const 付帯項目３ As String = "922"
    Public Const 付帯項目４ As String = "923"
    Public Const 付帯項目５ As String = "924"
    Public Const 付帯項目６ As String = "925"
    Public Const 付帯項目７ As String = "926"
    Public Const 付帯項目８ As String = "927"
    Public Const 付帯項目９ As String = "928"
    Public Const 付帯項目１０ As String = "929"

    ''' <summary>
    ''' Rebuilt from scratch by each search method.
    ''' </summary>
    Friend mstr処理時間 As String = ""

    ''' <summary>bulkinsert処理用　ファイル生成</summary>
    Dim mBulk選挙人台帳 As BulkFile
    ''' <summary>
    ''' One bulk file per target table, created and opened only by 処理開始 in bulk mode.
    ''' </summary>
    Dim mBulk選挙人異動情報 As BulkFile
    Dim mBulk投票情報 As BulkFile

    ''' <summary>
    ''' Replaced on each vote registration call, so it reflects only the latest record.
    ''' </summary>
    Dim mobj投票情報管理 As C投票情報管理

    ''' <summary>
    ''' With "GCC", turns bulk mode on and opens the three files. Opening stops at the first file
    ''' that fails. Any other value leaves bulk mode off and returns True. In bulk mode this must
    ''' run before any registration, because the inserts write to these files.
    ''' </summary>
    Friend Function 処理開始(ByVal str他システム種別 As String) As Boolean
        Dim blnResult As Boolean = True
        Select Case str他システム種別
            Case "GCC"
                byBulkinsert = True
                mBulk選挙人台帳 = New BulkFile("選挙人台帳")
                mBulk選挙人異動情報 = New BulkFile("選挙人異動情報")
                mBulk投票情報 = New BulkFile("投票情報")
                If mBulk選挙人台帳.OpenFile = False Then
                    エラー情報保存(mBulk選挙人台帳.エラー内容, Nothing)
                    blnResult = False
                ElseIf mBulk選挙人異動情報.OpenFile = False Then
                    エラー情報保存(mBulk選挙人異動情報.エラー内容, Nothing)
                    blnResult = False
                ElseIf mBulk投票情報.OpenFile = False Then
                    エラー情報保存(mBulk投票情報.エラー内容, Nothing)
                    blnResult = False
                End If
        End Select

        Return blnResult
    End Function

    ''' <summary>
    ''' In bulk mode, all three files are closed even if one close fails. The bulk insert runs only
    ''' when the run was not cancelled, the caller reports success and every close succeeded.
    ''' Outside bulk mode the method just returns True.
    ''' </summary>
    Friend Function 処理終了(ByVal blnキャンセル As Boolean, ByVal bln処理結果 As Boolean) As Boolean
        Dim blnResult As Boolean = True
        If byBulkinsert Then
            If mBulk選挙人台帳.CloseFile = False Then
                エラー情報保存(mBulk選挙人台帳.エラー内容, Nothing)
                blnResult = False
            End If
            If mBulk選挙人異動情報.CloseFile = False Then
                エラー情報保存(mBulk選挙人異動情報.エラー内容, Nothing)
                blnResult = False
            End If
            If mBulk投票情報.CloseFile = False Then
                エラー情報保存(mBulk投票情報.エラー内容, Nothing)
                blnResult = False
            End If
            If blnキャンセル = False Then
                If bln処理結果 Then
                    If blnResult Then
                        If DoBulkinsert() = False Then
                            エラー情報保存(mBulk投票情報.エラー内容, Nothing)
                            blnResult = False
                        End If
                    End If
                End If
            End If
            ' The remaining statements are moved into 実行SQL.
            If 実行更新SQL <> "" Then
                実行SQL = ""
                Me.SQL保存(実行更新SQL, 実行SQL)     'バッファの残分は全部実行SQLに移動
            End If
        End If

        Return blnResult
    End Function


    ''' <summary>一括追加処理実行</summary>
    Private Function DoBulkinsert() As Boolean
        ' Loads the main table first, then 異動情報, then 投票情報, skipping any empty file. After the
        ' first failure, later statements are still recorded but not run. Each load has a 600
        ' second limit.
        Dim blnResult As Boolean = True
        Dim SQL_I As String = ""
        If mBulk選挙人台帳.出力件数 >= 1 Then
            SQL_I = mBulk選挙人台帳.SqlBulkinsert
            Me.SQL保存(SQL_I, Me.実行更新SQL)
            blnResult = SQL実行C(SQL_I, 600)            '600==10min
        End If
        If mBulk選挙人異動情報.出力件数 >= 1 Then
            SQL_I = mBulk選挙人異動情報.SqlBulkinsert
            Me.SQL保存(SQL_I, Me.実行更新SQL)
            If blnResult Then blnResult = SQL実行C(SQL_I, 600)           '600==10min
        End If
        If mBulk投票情報.出力件数 >= 1 Then
            SQL_I = mBulk投票情報.SqlBulkinsert
            Me.SQL保存(SQL_I, Me.実行更新SQL)
            If blnResult Then blnResult = SQL実行C(SQL_I, 600)           '600==10min
        End If
        If blnResult = False Then
            mstrエラー内容 = "Bulkinsertの実行でエラーが発生しました。" & vbNewLine & mstrエラー内容
        End If
        Return blnResult
    End Function

#Region "台帳データ登録（投票データ）"
    'カンマ区切り文字
    ''' <summary>台帳データ登録（投票データ）</summary>
    Private Function bulk投票情報(ByVal obj選挙人台帳 As st選挙人台帳, _
                               ByVal str投票情報処理ID As String, _
                               ByVal obj投票情報2 As C投票情報管理.st投票情報2) As String

        ' Builds one line in the fixed column order documented inline. The first value has no
        ' leading separator and every later value is preceded by a comma.
        mSB2.Length = 0
        ';・個人番号 1 9 数字
        mSB2.Append(BulkValue(obj選挙人台帳.個人番号, ""))
        ';・名簿区分 2 1 英数字 1：定時 2：選挙時
        mSB2.Append(BulkValue(名簿区分.ToString("d")))
        ';・執行日 3 8 日付(大西暦) yyyymmdd
        mSB2.Append(BulkValue(執行日))
        ';・選挙ID 4 10 英数字
        mSB2.Append(BulkValue(obj投票情報2.選挙ID))
        ';・投票情報処理ID 5 1 英数字
        mSB2.Append(BulkValue(str投票情報処理ID))
        ';・取消日時 6 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.取消日時))
        ';・受付区分 7 2 英数字
        mSB2.Append(BulkValue(obj投票情報2.受付区分))
        ';・投票状態 8 2 英数字
        mSB2.Append(BulkValue(obj投票情報2.投票状態))
        ';・投票事由 9 2 英数字
        mSB2.Append(BulkValue(obj投票情報2.投票事由))
        ';・名簿対照処理日時 10 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.名簿対照処理日時))
        ';・名簿対照処理端末 11 5 数字
        mSB2.Append(BulkValue(obj投票情報2.名簿対照処理端末))
        ';・投票日 12 8 日付(yyyymmdd) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.投票日))
        ';・投票方法 13 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.投票方法))
        ';・投票結果 14 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.投票結果))
        ';・投票場所 15 3 英数字
        mSB2.Append(BulkValue(obj投票情報2.投票場所))
        ';・投票処理日時 16 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.投票処理日時))
        ';・投票処理端末 17 5 数字
        mSB2.Append(BulkValue(obj投票情報2.投票処理端末))
        ';・不在請求日 18 8 日付(yyyymmdd) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.不在請求日))
        ';・不在請求方法 19 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在請求方法))
        ';・不在請求者区分 20 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在請求者区分))
        ';・不在交付日 21 8 日付(yyyymmdd) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.不在交付日))
        ';・不在交付方法 22 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在交付方法))
        ';・不在交付場所 23 3 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在交付場所))
        ';・不在交付処理日時 24 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.不在交付処理日時))
        ';・不在交付処理端末 25 5 数字
        mSB2.Append(BulkValue(obj投票情報2.不在交付処理端末))
        ';・不在受理日 26 8 日付(yyyymmdd) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.不在受理日))
        ';・不在受理方法 27 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在受理方法))
        ';・不在受理結果 28 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在受理結果))
        ';・不在受理場所 29 3 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在受理場所))
        ';・不在受理処理日時 30 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.不在受理処理日時))
        ';・不在受理処理端末 31 5 数字
        mSB2.Append(BulkValue(obj投票情報2.不在受理処理端末))
        ';・不在証明書発行 32 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在証明書発行))
        ';・投票立会人１ 33 30 漢字半角64文字
        mSB2.Append(BulkValue(obj投票情報2.投票立会人１))
        ';・投票立会人２ 34 30 漢字半角64文字
        mSB2.Append(BulkValue(obj投票情報2.投票立会人２))
        ';・代理事由 35 2 英数字
        mSB2.Append(BulkValue(obj投票情報2.代理事由))
        ';・代理補助者氏名１ 36 30 漢字半角64文字
        mSB2.Append(BulkValue(obj投票情報2.代理補助者氏名１))
        ';・代理補助者氏名２ 37 30 漢字半角64文字
        mSB2.Append(BulkValue(obj投票情報2.代理補助者氏名２))
        ';・返票事由 38 2 英数字
        mSB2.Append(BulkValue(obj投票情報2.返票事由))
        ';・返票受付日 39 8 日付(yyyymmdd) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.返票受付日))
        ';・返票受付場所 40 3 英数字
        mSB2.Append(BulkValue(obj投票情報2.返票受付場所))
        ';・返票受付処理日時 41 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(obj投票情報2.返票受付処理日時))
        ';・返票受付処理端末 42 5 数字
        mSB2.Append(BulkValue(obj投票情報2.返票受付処理端末))
        ';・拒否理由 43 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.拒否理由))
        ';・不在施設番号 44 7 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在施設番号))
        ';・不在交付一括処理ID 45 10 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在交付一括処理ID))
        ';・不在受理一括処理ID 46 10 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在受理一括処理ID))
        ';・不在返票一括処理ID 47 10 英数字
        mSB2.Append(BulkValue(obj投票情報2.不在返票一括処理ID))
        ';・カウンタ 48 10 英数字
        mSB2.Append(BulkValue(obj投票情報2.カウンタ))
        ';・滞在地転送先郵便番号 49 7 英数字
        mSB2.Append(BulkValue(obj投票情報2.滞在地転送先郵便番号))
        ';・滞在地転送先住所１ 50 30 漢字半角64文字
        mSB2.Append(BulkValue(obj投票情報2.滞在地転送先住所１))
        ';・滞在地転送先住所２ 51 30 漢字半角64文字
        mSB2.Append(BulkValue(obj投票情報2.滞在地転送先住所２))
        ';・登録日時 52 8 日付(yyyymmddhhmmss) yyyymmdd
        mSB2.Append(BulkValue(Me.登録実行日時))
        ';・登録者ID 53 10 英数字
        mSB2.Append(BulkValue(Me.ValueUpdateUser))
        ';・代理事由1 54 1 英数字
        mSB2.Append(BulkValue(obj投票情報2.引続き証明持参者))

        Return mSB2.ToString
    End Function
    ''' <summary>
    ''' A Nothing string contributes only the separator, which gives an empty field.
    ''' </summary>
    Private Function BulkValue(ByVal strValue As String, Optional ByVal strSeparator As String = ",") As String
        Return strSeparator & strValue
    End Function
    ''' <summary>
    ''' Integer.MinValue stands for "no value" and becomes an empty field: 5 gives ",5" and MinValue
    ''' gives ",".
    ''' </summary>
    Private Function BulkValue(ByVal intValue As Integer, Optional ByVal strSeparator As String = ",") As String
        Dim str As String = String.Empty
        If intValue <> Integer.MinValue Then str = intValue.ToString
        Return strSeparator & str
    End Function
    ''' <summary>
    ''' DateTime.MinValue becomes an empty field. Any other value is written as "yyyy/MM/dd
    ''' HH:mm:ss.fff".
    ''' </summary>
    Private Function BulkValue(ByVal datValue As DateTime, Optional ByVal strSeparator As String = ",") As String
        Dim str As String = String.Empty
        If datValue <> DateTime.MinValue Then
            str = AppGlobal.Format.ToGG(datValue, "yyyy/MM/dd HH:mm:ss.fff")
        End If
        Return strSeparator & str
    End Function

#End Region


End Class
