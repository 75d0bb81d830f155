' Shared base form for the search screens: it turns a scanned barcode, or typed kana, kanji,
' birthday, sex and address, into SQL WHERE and ORDER BY fragments, builds the voter ledger SELECT
' with its master-table joins and polling-place limits, and formats list numbers and fonts for
' showing a voter. GetMasterDataBarcode reads the barcode layout into the parallel Mstバーコード
' arrays, DigitNumBarcode and IrregularBarcode; these must be loaded before CheckBarcodeSearch or
' GetListNumberText runs, and DisposeMasterDataBarcode releases them again. GetSearchPersonSql
' takes a row cap like the one GetSearchPersonMax returns and a WHERE/ORDER pair like those
' CheckBarcodeSearch or CheckKanaSearch produce. SearchVoterRefineWard can afterwards drop rows
' outside this terminal's wards. OnLoad and OnClosed pair AppGlobal.Msg.CreateData with
' AppGlobal.Msg.Dispose for forms owned by AppGlobal.BackRef, keyed on Index.
Option Compare Text

''' <summary>
''' Option Compare Text makes the = and &lt;&gt; operators on strings in this file case-insensitive,
''' as in the table-name check in SearchVoterRefineWardSql; String.Equals, IndexOf, StartsWith and
''' EndsWith calls are not governed by it and keep their own comparison rules.
''' </summary>
Public Class FormBasisContents

    ''' <summary>読み取りバーコードの初期設定</summary>
    Public BARCODE_ELECTION_ID_FORMAT As String = String.Empty

    ''' <summary>開かれている選挙人台帳データの行データ</summary>
    Public VoterDataRow As DataRow = Nothing

    ''' <summary>不規則コードの使用可否</summary>
    Public IrregularBarcode As Boolean
    ''' <summary>バーコードの桁数</summary>
    Public DigitNumBarcode As Integer
    ''' <summary>バーコード項目のリスト</summary>
    Public Mstバーコード項目 As BarcodeItemKind()
    ''' <summary>バーコード書式のリスト</summary>
    Public Mstバーコード書式 As String()
    ''' <summary>バーコード項目使用可否のリスト</summary>
    Public Mstバーコード項目使用可否 As Boolean()
    ''' <summary>バーコード用名簿区分のリスト</summary>
    Public Mstバーコード名簿区分 As CodeItemInteger()

    ''' <summary>カナ検索をデータ番号順にする場合、これをTrue</summary>
    Private Const IS_SEARCH_KANA_ORDER_BY_NUMBER As Boolean = True
    ''' <summary>メッセージ設定が有効となる番号範囲</summary>
    Private INDEXメッセージ設定使用範囲() As Integer = New Integer() {100, 500}
    ''' <summary>メッセージ設定が有効となる番号シリアル配列</summary>
    Private INDEXメッセージ設定使用番号() As Integer = New Integer() {600, 601, 800}

    ''' <summary>
    ''' Starts at Int32.MinValue, which lies outside both the number range and the listed numbers,
    ''' so a form whose Index is never set never registers message settings in OnLoad.
    ''' </summary>
    Private mIndex As Integer = System.Int32.MinValue
    ''' <summary>
    ''' True only between a successful CreateData call in OnLoad and the next OnClosed that runs for
    ''' an owner equal to AppGlobal.BackRef.
    ''' </summary>
    Private mIsMessageCreated As Boolean = False
    ''' <summary>
    ''' Defaults to True. A caller can set it to False through IsMessageDispose to keep
    ''' AppGlobal.Msg alive across one close; OnClosed puts it back to True afterwards, so the
    ''' setting applies to a single close only.
    ''' </summary>
    Private mIsMessageDispose As Boolean = True

    ''' <summary>検索人数の上限</summary>
    Private SEARCH_MAX_LIMIT As Integer = 2147483645
    ''' <summary>名簿番号をつなぐ文字</summary>
    Private Const LIST_NUMBER_CONNECT As Char = "-"c
    ''' <summary>名簿番号をつなぐ文字の前後の空白</summary>
    Private Const LIST_NUMBER_CONNECT_SPACE As Char = " "c

    ''' <summary>
    ''' Runs the designer initialisation, then fixes the election-ID width that every barcode parse
    ''' on this form uses.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        InitializeComponent()

        ' With the counter option the ID takes two digits, otherwise one; when AppGlobal.System is
        ' not yet available, as can happen while the form is being created outside the running
        ' application, the one-digit width is used.
        If (Not AppGlobal.System Is Nothing) AndAlso (AppGlobal.System.BarcodeCount = True) Then
            'カウンタ
            BARCODE_ELECTION_ID_FORMAT = "00" '選挙ID
        Else
            'タイムスタンプ
            BARCODE_ELECTION_ID_FORMAT = "0"  '選挙ID
        End If

    End Sub

    ''' <summary>生成処理中フォームの生成引数</summary>
    Public Property Index() As Integer
        Get
            Return mIndex
        End Get
        Set(ByVal value As Integer)
            mIndex = value
        End Set
    End Property
    ''' <summary>生成処理中フォームが生成されているか報告させます。</summary>
    Public ReadOnly Property IsMessageCreated() As Boolean
        Get
            Return mIsMessageCreated
        End Get
    End Property
    ''' <summary>生成処理中フォームを閉じる時に破棄するか</summary>
    Public WriteOnly Property IsMessageDispose() As Boolean
        Set(ByVal value As Boolean)
            mIsMessageDispose = value
        End Set
    End Property

    ''' <summary>
    ''' Undoes OnLoad's registration, but only for forms owned by AppGlobal.BackRef, the same test
    ''' OnLoad uses. It disposes AppGlobal.Msg whenever mIsMessageDispose is True, resets both flags
    ''' for the next use, and then brings the main form back to the front.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)

        If ((Not Owner Is Nothing) AndAlso Owner.Equals(AppGlobal.BackRef)) Then
            'メッセージ設定が生成されていたら破棄する
            If (mIsMessageDispose) Then
                AppGlobal.Msg.Dispose()
            End If
            mIsMessageDispose = True
            mIsMessageCreated = False

            'メインフォームをアクティブにする
            AppGlobal.BackRef.Activate()

        End If

    End Sub

    ''' <summary>
    ''' Decides from Index whether this form registers message settings. The number range is
    ''' half-open: Index 250 passes (250 &gt;= 100 and 250 &lt; 500), Index 500 fails the range and
    ''' is not among 600, 601 or 800, and Index 601 passes through the list loop. Nothing happens
    ''' unless the owner is AppGlobal.BackRef.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        If ((Not Owner Is Nothing) AndAlso Owner.Equals(AppGlobal.BackRef)) Then
            'メッセージ設定に登録する際の対象画面コードかを格納
            Dim IsTarget As Boolean = (mIndex >= INDEXメッセージ設定使用範囲(0) And mIndex < INDEXメッセージ設定使用範囲(1))
            If (Not IsTarget) Then
                For intI As Integer = 0 To INDEXメッセージ設定使用番号.Length - 1
                    If (mIndex = INDEXメッセージ設定使用番号(intI)) Then
                        IsTarget = True
                        Exit For
                    End If
                Next
            End If

            'メッセージ設定に登録する
            If (IsTarget) Then
                ' CreateData runs before the flag is set, so IsMessageCreated reports True only
                ' after the call has returned without an exception.
                AppGlobal.Msg.CreateData()  'メッセージ設定
                mIsMessageCreated = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Re-centres the form over its owner once it is visible, but only when an owner exists and
    ''' StartPosition is CenterParent; forms without an owner keep their own position.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)

        If (Not Owner Is Nothing) Then
            If StartPosition = Windows.Forms.FormStartPosition.CenterParent Then
                Me.CenterToParent()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Merges two comma-separated ORDER BY lists. It returns strNowOrder when there is nothing to
    ''' add and strAddOrder when there is no current order; otherwise it appends only those terms of
    ''' strAddOrder whose column is not already present in strNowOrder, keeping the original text
    ''' and direction of the appended terms.
    ''' </summary>
    Protected Function AddSqlOrderString(ByRef strNowOrder As String, ByRef strAddOrder As String) As String

        If (String.IsNullOrEmpty(strAddOrder) = True) Then
            Return strNowOrder
        End If

        If (String.IsNullOrEmpty(strNowOrder) = True) Then
            Return strAddOrder
        End If

        Dim strAddData As String = String.Empty
        Dim strUpperNOrders As String
        Dim strUpperNEachs As String()
        Dim strUpperAOrders As String
        Dim strUpperAEachs As String()
        Dim intI As Integer
        Dim intJ As Integer
        Dim intK As Integer

        ' Both arrays come from strAddOrder: strUpperAEachs keeps each term's original text for
        ' appending, while strUpperNEachs is normalised to a bare column reference used only for
        ' matching.
        strUpperAEachs = strAddOrder.Split(New Char() {","c})
        strUpperNEachs = strAddOrder.Split(New Char() {","c})
        For intI = 0 To strUpperAEachs.Length - 1
            strUpperNEachs(intI) = strUpperNEachs(intI).ToUpper
            ' The "]ASC" and "]DESC" replacements run before the " ASC" and " DESC" ones, so both
            ' "d.[個人番号]ASC" and "d.[個人番号] ASC" reduce to "D.[個人番号]". ToUpper affects only the
            ' Latin letters here; the bracketed Japanese column names stay unchanged.
            strUpperNEachs(intI) = strUpperNEachs(intI).Replace("]ASC", "]")
            strUpperNEachs(intI) = strUpperNEachs(intI).Replace(" ASC", String.Empty)
            strUpperNEachs(intI) = strUpperNEachs(intI).Replace("]DESC", "]")
            strUpperNEachs(intI) = strUpperNEachs(intI).Replace(" DESC", String.Empty)
            strUpperNEachs(intI) = strUpperNEachs(intI).Trim  '左右スペース切り取り
        Next intI

        strUpperNOrders = strNowOrder.ToUpper
        strUpperAOrders = String.Empty

        For intJ = 0 To strUpperAEachs.Length - 1
            ' Presence is a substring test against the upper-cased current order, so a term's
            ' direction is ignored. Example: with current "d.[カナ氏名]ASC" and added
            ' "d.[カナ氏名]DESC,d.[個人番号]ASC", the first term is found and skipped, the second is not,
            ' and the result is "d.[カナ氏名]ASC,d.[個人番号]ASC". An empty term, as between two adjacent
            ' commas, is always found by IndexOf and so is never appended.
            intK = strUpperNOrders.IndexOf(strUpperNEachs(intJ))
            If (intK < 0) Then
                'ないと判断
                If (strUpperAOrders.Length > 0) Then
                    strUpperAOrders = String.Concat(strUpperAOrders, ",", strUpperAEachs(intJ))
                Else
                    strUpperAOrders = String.Concat(strUpperAEachs(intJ))
                End If
            End If
        Next

        If (strUpperAOrders.Length > 0) Then
            Return String.Concat(strNowOrder, ",", strUpperAOrders)
        End If

        Return strNowOrder

    End Function

    ''' <summary>
    ''' バーコードの文字列を見つける検索条件を作成します。
    ''' </summary>
    ''' <param name="txtBarcode">文字列のコントロール</param>
    ''' <param name="strSqlWhere">検索条件文を格納します。このパラメータは初期化されます。</param>
    ''' <param name="strSqlOrder">並び替え条件文を格納します。</param>
    ''' <returns>検索条件文を生成したならTrue</returns>
    ''' <remarks></remarks>
    Protected Function CheckBarcodeSearch(ByRef txtBarcode As ControlBasisTextbox, ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Passes Int32.MinValue as a literal, so the election ID the full overload writes back is
        ' discarded; the absence flag is False via the next overload.
        Return Me.CheckBarcodeSearch(txtBarcode, strSqlWhere, strSqlOrder, System.Int32.MinValue)
    End Function

    ''' <summary>
    ''' バーコードの文字列を見つける検索条件を作成します。無効の選挙IDを格納します。
    ''' </summary>
    ''' <param name="txtBarcode">文字列のコントロール</param>
    ''' <param name="strSqlWhere">検索条件文を格納します。このパラメータは初期化されます。</param>
    ''' <param name="strSqlOrder">並び替え条件文を格納します。</param>
    ''' <param name="intElectionID">選挙ID番号を格納します。</param>
    ''' <returns>検索条件文を生成したならTrue</returns>
    ''' <remarks></remarks>
    Protected Function CheckBarcodeSearch(ByRef txtBarcode As ControlBasisTextbox, ByRef strSqlWhere As String, ByRef strSqlOrder As String, ByRef intElectionID As Integer) As Boolean
        ' With bolAbsence False, an election ID is split from the scan only when the system
        ' setting says to use it always; under the absence-only setting no ID is taken.
        Return Me.CheckBarcodeSearch(txtBarcode, False, strSqlWhere, strSqlOrder, intElectionID)
    End Function

    ''' <summary>
    ''' バーコードの文字列を見つける検索条件を作成します。選挙IDを格納します。
    ''' </summary>
    ''' <param name="txtBarcode">文字列のコントロール</param>
    ''' <param name="bolAbsence">不在者フラグON(True)</param>
    ''' <param name="strSqlWhere">検索条件文を格納します。このパラメータは初期化されます。</param>
    ''' <param name="strSqlOrder">並び替え条件文を格納します。</param>
    ''' <param name="intElectionID">選挙ID番号を格納します。</param>
    ''' <returns>検索条件文を生成したならTrue</returns>
    ''' <remarks></remarks>
    Protected Function CheckBarcodeSearch(ByRef txtBarcode As ControlBasisTextbox, ByRef bolAbsence As Boolean, ByRef strSqlWhere As String, ByRef strSqlOrder As String, ByRef intElectionID As Integer) As Boolean
        ' Cleans the scan (trim, full-width to half-width, strip the configured wrapper
        ' characters), checks its length, splits off an optional election ID, then walks the
        ' barcode layout to turn each field into an SQL condition through GetNumberSearchSql. On
        ' success it overwrites strSqlWhere and strSqlOrder; on failure they are left as they
        ' were.
        Dim strBarcodes As String = txtBarcode.Text.Trim
        '全角を半角に変換する
        strBarcodes = StrConv(strBarcodes, VbStrConv.Narrow)

        ' At most one of the three strip branches can apply, since each requires a different
        ' combination of configured prefix and suffix lengths. Example: prefix "A", suffix "B",
        ' scan "A12345678901B" (13 chars, at least 2) becomes "12345678901". When both are
        ' configured but only one end matches, nothing is removed. The length check keeps the
        ' Substring calls within range.
        If ((AppGlobal.System.BarcodeCharBefore.Length > 0) Or (AppGlobal.System.BarcodeCharAfter.Length > 0)) Then
            '外コードに加える文字でフィルタする
            Dim strCharBarcodeBefore As String = AppGlobal.System.BarcodeCharBefore
            Dim strCharBarcodeAfter As String = AppGlobal.System.BarcodeCharAfter
            Dim intLenBefore As Integer = strCharBarcodeBefore.Length
            Dim intLenAfter As Integer = strCharBarcodeAfter.Length
            If (strBarcodes.Length >= intLenBefore + intLenAfter) Then
                If (intLenBefore > 0 And intLenAfter > 0) AndAlso strBarcodes.Substring(0, intLenBefore).Equals(strCharBarcodeBefore) AndAlso strBarcodes.Substring(strBarcodes.Length - intLenAfter, intLenAfter).Equals(strCharBarcodeAfter) Then
                    '前後ともに外コード用
                    strBarcodes = strBarcodes.Substring(intLenBefore, strBarcodes.Length - (intLenBefore + intLenAfter))
                End If
                If (intLenBefore > 0 And intLenAfter = 0) AndAlso strBarcodes.Substring(0, intLenBefore).Equals(strCharBarcodeBefore) Then
                    '先頭のみに外コード用
                    strBarcodes = strBarcodes.Substring(intLenBefore, strBarcodes.Length - intLenBefore)  '２番目から残しておく
                End If
                If (intLenBefore = 0 And intLenAfter > 0) AndAlso strBarcodes.Substring(strBarcodes.Length - intLenAfter, intLenAfter).Equals(strCharBarcodeAfter) Then
                    '最後のみに外コード用
                    strBarcodes = strBarcodes.Substring(0, strBarcodes.Length - intLenAfter)  '最初から２番目前までを残しておく
                End If
            End If
        End If

        ' A short scan returns False before intElectionID is reset at the later step, so in this
        ' case the caller's election ID and both SQL strings keep their previous values.
        If (strBarcodes.Length < DigitNumBarcode) Then
            Return False
        End If

        '選挙IDを使用するかの判断をする
        Dim bolUseElectionID As Boolean = False
        ' Under ALWAYS the ID is taken from every scan, and DigitNumBarcode already includes its
        ' width. Under ABSENCEUSE it is taken only for an absence search whose scan is long enough
        ' to hold the layout plus the ID. Any other setting takes no ID.
        Select Case AppGlobal.System.BarcodeUseElectionID
            Case UseIDKind.ALWAYS
                '常に使用する
                bolUseElectionID = True
            Case UseIDKind.ABSENCEUSE
                '不在者のとき
                If ((bolAbsence = True) AndAlso (strBarcodes.Length >= (DigitNumBarcode + BARCODE_ELECTION_ID_FORMAT.Length))) Then
                    bolUseElectionID = bolAbsence
                End If
        End Select

        'バーコードの桁数だけ切り取り
        If (strBarcodes.Length > DigitNumBarcode) Then
            If (AppGlobal.System.BarcodeUseElectionID = UseIDKind.ABSENCEUSE And bolUseElectionID = True) Then
                '「不在者時使用」のとき、その以後を切らない
                strBarcodes = strBarcodes.Substring(0, (DigitNumBarcode + BARCODE_ELECTION_ID_FORMAT.Length))
            Else
                strBarcodes = strBarcodes.Substring(0, DigitNumBarcode)
            End If
        End If

        Dim bolIsSearch As Boolean = False
        Dim strElectionID As String = String.Empty
        If (bolUseElectionID = True) Then
            ' The ID is the last BARCODE_ELECTION_ID_FORMAT.Length characters; they are removed so
            ' the layout walk sees only the ledger fields.
            strElectionID = strBarcodes.Substring(strBarcodes.Length - BARCODE_ELECTION_ID_FORMAT.Length, BARCODE_ELECTION_ID_FORMAT.Length)
            strBarcodes = strBarcodes.Substring(0, strBarcodes.Length - BARCODE_ELECTION_ID_FORMAT.Length)
        End If

        Dim strSqlNarrowDownKeepTemp As String = String.Empty
        ' With an irregular code in use, the whole remaining scan is matched against d.[バーコード]
        ' into its own condition string, which is later ORed with the field-by-field conditions
        ' rather than ANDed.
        If ((IrregularBarcode) = True) Then
            '不規則コードを採用しているならば条件をフィルタする
            bolIsSearch = GetNumberSearchSql(BarcodeItemKind.IRREGULAR, strBarcodes, strSqlNarrowDownKeepTemp)
        End If

        Dim bolBarcodeKindClass As Boolean = False
        Dim strFormatToParse As String
        Dim strSqlNarrowDownTemp As String = String.Empty
        Dim intNowPlace As Integer = 0
        ' intNowPlace is a cursor into the scan: each enabled, non-irregular item consumes as many
        ' characters as its format string is long. Example: formats "000", "00", "000", "000"
        ' split "01203004005" into "012", "03", "004", "005". The loop stops at the first item
        ' that fails, leaving bolIsSearch False; each item replaces the result from the irregular
        ' filter, which therefore stands only when no regular item is enabled.
        For intI As Integer = 0 To Mstバーコード項目.Length - 1

            '入力された値をフィルタする
            If ((Mstバーコード項目使用可否(intI)) And (Mstバーコード項目(intI) <> BarcodeItemKind.IRREGULAR)) Then
                strFormatToParse = strBarcodes.Substring(intNowPlace, Mstバーコード書式(intI).Length)
                ' The extracted text is compared (String.Equals, exact) with each list entry's
                ' Text and replaced by that entry's numeric Code; for example an entry with Text
                ' "07" and Code 3 turns "07" into "3". Text that matches no entry is passed on
                ' unchanged and is then parsed as a number.
                If (Mstバーコード項目(intI) = BarcodeItemKind.名簿区分) Then
                    '名簿区分符号から置き換えを行う
                    For intJ As Integer = 0 To Mstバーコード名簿区分.Length - 1
                        If (strFormatToParse.Equals(Mstバーコード名簿区分(intJ).Text)) Then
                            strFormatToParse = Mstバーコード名簿区分(intJ).Code.ToString
                            Exit For
                        End If
                    Next
                    ' Marks that the barcode itself carried the list kind, which suppresses the
                    ' election-based list filter added later.
                    bolBarcodeKindClass = True
                End If

                bolIsSearch = Me.GetNumberSearchSql(Mstバーコード項目(intI), strFormatToParse, strSqlNarrowDownTemp)
                If ((bolIsSearch) = False) Then
                    Exit For
                End If
                intNowPlace = intNowPlace + Mstバーコード書式(intI).Length
            End If

        Next

        ' Reset here so that a failed layout walk reports no election ID; a successful one only
        ' keeps a parsed ID, and an unparsable ID also falls back to Int32.MinValue.
        intElectionID = System.Int32.MinValue
        If ((bolIsSearch) = True) Then
            If (bolUseElectionID = True) Then
                If ((AppGlobal.Format.TryParseInteger(strElectionID, intElectionID)) = False) Then
                    '選挙IDが不正なので選挙IDを使用しない
                    intElectionID = System.Int32.MinValue
                End If
            End If
        End If

        ' When the ID is in use but the barcode had no list-kind field, the election's ListCode,
        ' formatted with the ID format ("0" or "00"), is added as a list-kind condition. If no
        ' election data comes back, no list filter is added and the earlier result stands.
        If ((bolIsSearch) = True And (bolUseElectionID = True) And (bolBarcodeKindClass = False)) Then
            '選挙IDを使用していて名簿区分のコード値をフィルタに含んでいない場合
            Dim objElectionData As ElectionData = AppGlobal.Election.GetElectionData(intElectionID)
            If (objElectionData Is Nothing = False) Then
                '選挙IDが存在していてイレギュラーでない
                bolIsSearch = Me.GetNumberSearchSql(BarcodeItemKind.名簿区分, AppGlobal.Format.ToStringNumber(CType(objElectionData.ListCode, Integer), BARCODE_ELECTION_ID_FORMAT), strSqlNarrowDownTemp)
                objElectionData = Nothing
            End If
        End If

        ' The combined condition is the AND chain of the layout fields, ORed with the
        ' irregular-code condition when both exist, e.g. "((d.[簿冊番号]=3 AND
        ' d.[頁番号]=4)OR(d.[バーコード]='...'))"; either alone is used as it stands.
        If (bolIsSearch) Then
            'すべてフィルタに含んだ後に検索事項を作成
            If (strSqlNarrowDownKeepTemp.Length > 0) Then
                If (strSqlNarrowDownTemp.Length > 0) Then
                    strSqlWhere = String.Concat("((", strSqlNarrowDownTemp, ")OR(", strSqlNarrowDownKeepTemp, "))")
                Else
                    strSqlWhere = strSqlNarrowDownKeepTemp
                End If
            Else
                strSqlWhere = strSqlNarrowDownTemp
            End If

            '並び順
            strSqlOrder = "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC"

        End If

        Return bolIsSearch

    End Function

    ''' <summary>
    ''' C1ST-272 IsBarcodeValue 対象文字を外コードと比較します。
    ''' </summary>
    ''' <param name="txtBarcode">バーコード文字列のコントロール</param>
    ''' <param name="valueWithoutStartStop">対象文字を格納します。</param>
    ''' <returns>IsBarcodeValue デフォルトは false</returns>
    ''' <remarks>CheckBarcodeSearch から外コード削除をコピー。</remarks>
    Protected Function IsBarcodeValue(ByVal txtBarcode As ControlBasisTextbox _
                                      , ByRef valueWithoutStartStop As String) As Boolean

        ' Strips the configured wrapper characters with StartsWith/EndsWith and reports whether
        ' they were found; it builds no SQL and does no length check. valueWithoutStartStop always
        ' receives the trimmed half-width text, stripped when a wrapper matched, or "" when the
        ' control's Text is Nothing; with no wrapper configured the result is False.
        Dim blnIsBarcode As Boolean = False
        Dim strBarcodes As String = ""

        If txtBarcode.Text Is Nothing = False Then

            strBarcodes = StrConv(txtBarcode.Text.Trim, VbStrConv.Narrow)   '全角を半角に変換する


            If AppGlobal.System.BarcodeCharBefore.Length > 0 AndAlso AppGlobal.System.BarcodeCharAfter.Length > 0 Then
                '外コードに加える文字でフィルタする

                If strBarcodes.StartsWith(AppGlobal.System.BarcodeCharBefore) _
                AndAlso strBarcodes.EndsWith(AppGlobal.System.BarcodeCharAfter) Then

                    blnIsBarcode = True   ' 外コードが存在した
                    strBarcodes = strBarcodes.Substring(AppGlobal.System.BarcodeCharBefore.Length)   ' 先頭文字を外す
                    strBarcodes = strBarcodes.Substring(0, strBarcodes.Length - AppGlobal.System.BarcodeCharAfter.Length) ' 後尾文字を外す
                End If

            ElseIf AppGlobal.System.BarcodeCharBefore.Length > 0 Then
                ' 先頭のみ外コード

                If strBarcodes.StartsWith(AppGlobal.System.BarcodeCharBefore) Then
                    blnIsBarcode = True ' 外コードが存在した
                    strBarcodes = strBarcodes.Substring(AppGlobal.System.BarcodeCharBefore.Length)  ' 先頭文字を外す
                End If

            ElseIf AppGlobal.System.BarcodeCharAfter.Length > 0 Then
                ' 最後のみ外コード

                If strBarcodes.EndsWith(AppGlobal.System.BarcodeCharAfter) Then
                    blnIsBarcode = True ' 外コードが存在した
                    strBarcodes = strBarcodes.Substring(0, strBarcodes.Length - AppGlobal.System.BarcodeCharAfter.Length) ' 後尾文字を外す
                End If

            End If

        End If

        valueWithoutStartStop = strBarcodes

        Return blnIsBarcode

    End Function

    ''' <summary>
    ''' カナ氏名の検索条件を経て検索確認が可能かを取得します。
    ''' </summary>
    ''' <param name="frmOwner">メッセージを表示する場合、この値がそのオーナーとなります。</param>
    ''' <param name="txtNameKana">カナ氏名を入力するコントロール</param>
    ''' <param name="txtBirthday">生年月日を入力するコントロール</param>
    ''' <param name="strSqlWhere">検索条件文を格納します。このパラメータは初期化されずにデータを追加します。</param>
    ''' <param name="strSqlOrder">並び替え条件文を格納します。このパラメータは初期化されずにデータを追加します。</param>
    ''' <returns>検索条件文を生成したならTrue</returns>
    ''' <remarks></remarks>
    Protected Function CheckKanaSearch(ByRef frmOwner As FormBasisContents, ByRef txtNameKana As ControlBasisTextbox, ByRef txtBirthday As ControlBasisTextboxDate, ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Same search without kanji name, sex or address fields.
        Return CheckKanaSearch(frmOwner, txtNameKana, txtBirthday, Nothing, Nothing, strSqlWhere, strSqlOrder)
    End Function

    ''' <summary>
    ''' カナ氏名の検索条件を経て検索確認が可能かを取得します。
    ''' </summary>
    ''' <param name="frmOwner">メッセージを表示する場合、この値がそのオーナーとなります。</param>
    ''' <param name="txtNameKana">カナ氏名を入力するコントロール</param>
    ''' <param name="txtBirthday">生年月日を入力するコントロール</param>
    ''' <param name="txtNameKanji">漢字氏名を入力するコントロール</param>
    ''' <param name="txtSexName">性別を入力するコントロール</param>
    ''' <param name="strSqlWhere">検索条件文を格納します。このパラメータは初期化されずにデータを追加します。</param>
    ''' <param name="strSqlOrder">並び替え条件文を格納します。このパラメータは初期化されずにデータを追加します。</param>
    ''' <returns>検索条件文を生成したならTrue</returns>
    ''' <remarks></remarks>
    Protected Function CheckKanaSearch(ByRef frmOwner As FormBasisContents, ByRef txtNameKana As ControlBasisTextbox, ByRef txtBirthday As ControlBasisTextboxDate, ByRef txtNameKanji As ControlBasisTextbox, ByRef txtSexName As ControlBasisTextboxSex, ByRef strSqlWhere As String, ByRef strSqlOrder As String) As Boolean
        ' Same search without the two address fields.
        Return CheckKanaSearch(frmOwner, txtNameKana, txtBirthday, txtNameKanji, txtSexName, Nothing, Nothing, strSqlWhere, strSqlOrder)
    End Function

    ''' <summary>
    ''' カナ氏名の検索条件を経て検索確認が可能かを取得します。
    ''' </summary>
    ''' <param name="frmOwner">メッセージを表示する場合、この値がそのオーナーとなります。</param>
    ''' <param name="txtNameKana">カナ氏名を入力するコントロール</param>
    ''' <param name="txtBirthday">生年月日を入力するコントロール</param>
    ''' <param name="txtNameKanji">漢字氏名を入力するコントロール</param>
    ''' <param name="txtSexName">性別を入力するコントロール</param>
    ''' <param name="txtAddress1">現住所１を入力するコントロール</param>
    ''' <param name="txtAddress2">現住所２を入力するコントロール</param>
    ''' <param name="strSqlWhere">検索条件文を格納します。このパラメータは初期化されずにデータを追加します。</param>
    ''' <param name="strSqlOrder">並び替え条件文を格納します。このパラメータは初期化されずにデータを追加します。</param>
    ''' <returns>検索条件文を生成したならTrue</returns>
    ''' <remarks></remarks>
    Protected Function CheckKanaSearch _
    (ByRef frmOwner As FormBasisContents _
        , ByRef txtNameKana As ControlBasisTextbox _
        , ByRef txtBirthday As ControlBasisTextboxDate _
        , ByRef txtNameKanji As ControlBasisTextbox _
        , ByRef txtSexName As ControlBasisTextboxSex _
        , ByRef txtAddress1 As ControlBasisTextbox _
        , ByRef txtAddress2 As ControlBasisTextbox _
        , ByRef strSqlWhere As String _
        , ByRef strSqlOrder As String) As Boolean

        ' All changes go into copies and are written back only at the end, so a failed birthday or
        ' sex check returns False with the caller's strings untouched. Conditions are appended to,
        ' not replacing, the caller's strings.
        Dim strSqlWhereTemp As String = strSqlWhere
        Dim strSqlOrderTemp As String = strSqlOrder

        With Me
            ' Only the kana name is converted to half-width katakana; kanji name and address text
            ' are passed to getSqlInputTextKana as typed.
            Dim strNameKana As String = StrConv(txtNameKana.Text, VbStrConv.Narrow Or VbStrConv.Katakana)
            ' The default match mode -1 is used for every field that has no "?" markers;
            ' getSqlInputTextKana never writes back into this ByRef argument, so one field's
            ' markers do not change the next field's default.
            Dim intNameKanaShow As Integer = -1
            Dim strNameKanaSql As String = .getSqlInputTextKana(strNameKana, intNameKanaShow)
            Dim strNameKanjiSql As String = String.Empty
            If (Not txtNameKanji Is Nothing) AndAlso (txtNameKanji.Visible) Then
                strNameKanjiSql = .getSqlInputTextKana(txtNameKanji.Text, intNameKanaShow)
            End If
            Dim strAddress1Sql As String = String.Empty
            Dim strAddress2Sql As String = String.Empty
            If (Not txtAddress1 Is Nothing) AndAlso (txtAddress1.Visible) Then
                strAddress1Sql = .getSqlInputTextKana(txtAddress1.Text, intNameKanaShow)
            End If
            If (Not txtAddress2 Is Nothing) AndAlso (txtAddress2.Visible) Then
                strAddress2Sql = .getSqlInputTextKana(txtAddress2.Text, intNameKanaShow)
            End If
            Dim strBirthday As String = txtBirthday.Text.Trim  '左右スペース切り取り
            ' A sex entry alone does not count as input here: if every other field is empty the
            ' method returns True without validating sex or adding any condition.
            If (String.IsNullOrEmpty(strNameKanaSql)) AndAlso (String.IsNullOrEmpty(strBirthday)) AndAlso (String.IsNullOrEmpty(strNameKanjiSql)) _
                AndAlso (String.IsNullOrEmpty(strAddress1Sql)) AndAlso (String.IsNullOrEmpty(strAddress2Sql)) Then
                '入力が行われていない
                Return True
            Else
                Dim datParsed As Date = Date.MinValue  '生年月日を取得
                ' A birthday that is present but does not parse shows the date error, focuses the
                ' birthday box and fails; when parsing succeeds datParsed is no longer
                ' Date.MinValue, which later decides whether a birthday condition is added.
                If (strBirthday.Length > 0) AndAlso ((AppGlobal.Format.TryParseDate(strBirthday, datParsed)) = False) Then
                    '生年月日に日付入力でない
                    AppGlobal.Msg.Show((frmOwner), MessageID.SEARCHINF日付不正, "生年月日")
                    txtBirthday.Select()
                    Return False
                End If

                Dim strSex As String = String.Empty
                ' The sex box is only checked when it exists and is visible; IsInputValid supplies
                ' the value used in the later condition, and a failure focuses the box and returns
                ' False.
                If (Not txtSexName Is Nothing) AndAlso (txtSexName.Visible) AndAlso ((txtSexName.IsInputValid(strSex)) = False) Then
                    '性別の数値入力文字列への変換失敗
                    AppGlobal.Msg.Show(frmOwner, MessageID.SEARCHINF名簿番号入力不正)
                    txtSexName.Select()
                    Return False
                End If

                ' Each block below adds " AND " and "," only when the WHERE text is already
                ' non-empty. Example: with empty inputs and kana "ヤマダ?", WHERE becomes "d.[カナ氏名]
                ' LIKE " plus the pattern, and ORDER becomes the four ledger-position columns
                ' followed by "d.[カナ氏名]ASC".
                If (String.IsNullOrEmpty(strNameKanaSql) = False) Then
                    'カナ氏名の修飾が行われた
                    If (strSqlWhereTemp.Length > 0) Then
                        strSqlWhereTemp = String.Concat(strSqlWhereTemp, " AND ")
                        strSqlOrderTemp = String.Concat(strSqlOrderTemp, ",")
                    End If
                    strSqlWhereTemp = String.Concat(strSqlWhereTemp, "d.[カナ氏名] LIKE ", strNameKanaSql)
                    ' Only the kana and kanji blocks seed the ledger-position order when the order
                    ' is still empty; the birthday, sex and address blocks append just their own
                    ' column.
                    If (strSqlOrderTemp.Length = 0) Then strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC,")
                    strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[カナ氏名]ASC")
                End If

                If (String.IsNullOrEmpty(strNameKanjiSql) = False) Then
                    '漢字氏名の修飾が行われた
                    If (strSqlWhereTemp.Length > 0) Then
                        strSqlWhereTemp = String.Concat(strSqlWhereTemp, " AND ")
                        strSqlOrderTemp = String.Concat(strSqlOrderTemp, ",")
                    End If
                    strSqlWhereTemp = String.Concat(strSqlWhereTemp, "d.[漢字氏名] LIKE ", strNameKanjiSql)
                    If (strSqlOrderTemp.Length = 0) Then strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC,")
                    strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[漢字氏名]ASC")
                End If

                If (Not (datParsed = Date.MinValue)) Then
                    '生年月日の入力が行われた
                    If (strSqlWhereTemp.Length > 0) Then
                        strSqlWhereTemp = String.Concat(strSqlWhereTemp, " AND ")
                        strSqlOrderTemp = String.Concat(strSqlOrderTemp, ",")
                    End If
                    ' GetSqlBirthdayWild receives both the parsed date and the raw text typed in
                    ' the box.
                    strSqlWhereTemp = String.Concat(strSqlWhereTemp, .GetSqlBirthdayWild("d.[生年月日]", datParsed, strBirthday)) '生年月日の絞込み条件より年月日が抽出されているなら絞込み
                    strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[生年月日]ASC")
                End If

                If (String.IsNullOrEmpty(strSex) = False) Then
                    '性別の入力が行われた
                    If (strSqlWhereTemp.Length > 0) Then
                        strSqlWhereTemp = String.Concat(strSqlWhereTemp, " AND ")
                        strSqlOrderTemp = String.Concat(strSqlOrderTemp, ",")
                    End If
                    ' The sex value from IsInputValid is inserted without quotes, as a numeric
                    ' comparison.
                    strSqlWhereTemp = String.Concat(strSqlWhereTemp, "d.[性別] = ", strSex)
                    strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[性別]ASC")
                End If

                If (String.IsNullOrEmpty(strAddress1Sql) = False) Then
                    '現住所１の修飾が行われた
                    If (strSqlWhereTemp.Length > 0) Then
                        strSqlWhereTemp = String.Concat(strSqlWhereTemp, " AND ")
                        strSqlOrderTemp = String.Concat(strSqlOrderTemp, ",")
                    End If
                    strSqlWhereTemp = String.Concat(strSqlWhereTemp, "d.[現住所１] LIKE ", strAddress1Sql)
                    strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[現住所１]ASC")
                End If

                If (String.IsNullOrEmpty(strAddress2Sql) = False) Then
                    '現住所２の修飾が行われた
                    If (strSqlWhereTemp.Length > 0) Then
                        strSqlWhereTemp = String.Concat(strSqlWhereTemp, " AND ")
                        strSqlOrderTemp = String.Concat(strSqlOrderTemp, ",")
                    End If
                    strSqlWhereTemp = String.Concat(strSqlWhereTemp, "d.[現住所２] LIKE ", strAddress2Sql)
                    strSqlOrderTemp = String.Concat(strSqlOrderTemp, "d.[現住所２]ASC")
                End If

                strSqlWhere = strSqlWhereTemp
                strSqlOrder = strSqlOrderTemp
                Return True

            End If
        End With

    End Function

    ''' <summary>
    ''' カナ入力を絞込みの為にSQLに変換します。
    ''' </summary>
    ''' <param name="strInputText">テキスト内容</param>
    ''' <param name="intDefaultKind">データベースに表示する方式([0]前方一致  [1]部分一致  [-1]完全一致 [-2]後方一致以外)</param>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function getSqlInputTextKana(ByRef strInputText As String, ByRef intDefaultKind As Integer) As String
        ' Turns typed text into a LIKE pattern through GetSqlOutWild. Every occurrence of
        ' CHAR_ESCAPE_SQL is removed and the text trimmed; then a leading and a trailing "?"
        ' (half- or full-width) are stripped and pick the mode: both give -1, leading only 1,
        ' trailing only 0, neither keeps intDefaultKind. Example: "?ヤマ?" gives "ヤマ" with mode -1.
        ' Text that is empty after stripping, such as "?" or "??", yields "", which callers treat
        ' as no input.
        Dim modeWild As Integer
        Dim strValue As String = String.Empty

        modeWild = intDefaultKind
        If (String.IsNullOrEmpty(strInputText) = False) Then strValue = strInputText.Replace(Me.CHAR_ESCAPE_SQL, Nothing).Trim

        If (String.IsNullOrEmpty(strValue) = False) Then
            '先頭と末尾の[?]によって一致方式を切り替える...どちらでもない場合はデフォルト処理
            Dim bolMidleWild As Boolean = False
            Dim bolEndWild As Boolean = False
            Select Case strValue(0)
                Case "?"c, "？"c
                    bolMidleWild = True
                    strValue = strValue.Substring(1, strValue.Length - 1)
            End Select
            ' Trimming happened before the markers were removed, so a space just inside a marker
            ' stays: "ヤマ ?" becomes "ヤマ " with mode 0.
            If (strValue.Length > 0) Then
                Select Case strValue(strValue.Length - 1)
                    Case "?"c, "？"c
                        bolEndWild = True
                        strValue = strValue.Substring(0, strValue.Length - 1)
                End Select
            End If
            If (String.IsNullOrEmpty(strValue) = False) Then
                If (bolMidleWild) AndAlso (bolEndWild) Then
                    modeWild = -1
                ElseIf (bolMidleWild) Then
                    modeWild = 1
                ElseIf (bolEndWild) Then
                    modeWild = 0
                End If
            End If
        End If

        If (String.IsNullOrEmpty(strValue) = False) Then
            Return Me.GetSqlOutWild(strValue, modeWild)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' 各種覚書き列挙を解放するための関数のひな形
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub DisposeMasterDataBarcode()

        'GetMasterDataBarcodeで取得されたデータを解放する
        If (Mstバーコード項目 Is Nothing = False) Then
            ' Clears the item, format and list-kind arrays, leaving Mstバーコード項目使用可否,
            ' DigitNumBarcode and IrregularBarcode as they were. Afterwards GetMasterDataBarcode
            ' must run again before CheckBarcodeSearch, which reads Mstバーコード項目.Length directly;
            ' GetListNumberText catches the resulting exception and shows an error.
            For intI As Integer = 0 To Mstバーコード項目.Length - 1
                Mstバーコード項目(intI) = Nothing
            Next
            Mstバーコード項目 = Nothing
        End If

        If (Mstバーコード書式 Is Nothing = False) Then
            For intI As Integer = 0 To Mstバーコード書式.Length - 1
                Mstバーコード書式(intI) = Nothing
            Next
            Mstバーコード書式 = Nothing
        End If

        If (Not Mstバーコード名簿区分 Is Nothing) Then
            For intI As Integer = 0 To Mstバーコード名簿区分.Length - 1
                Mstバーコード名簿区分(intI) = Nothing
            Next
            Mstバーコード名簿区分 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' 検索条件に加えるSQLの選挙人数上限の入力を行います。
    ''' </summary>
    ''' <returns>入力選挙人数上限</returns>
    ''' <remarks></remarks>
    Protected Function GetSearchPersonMax() As Integer
        ' Uses the system setting's cap as described in the overload below.
        Return Me.GetSearchPersonMax(True)
    End Function

    ''' <summary>
    ''' 検索条件に加えるSQLの選挙人数上限を計算します。
    ''' </summary>
    ''' <param name="bolUseLimit">システム設定の検索最大表示人数とシステム設定の最多検索人数の判定を行うならばTrue</param>
    ''' <returns>入力選挙人数上限</returns>
    ''' <remarks></remarks>
    Protected Function GetSearchPersonMax(ByRef bolUseLimit As Boolean) As Integer
        ' Without the limit the fixed ceiling 2147483645 is returned; GetSearchPersonSql adds 1 to
        ' the cap, and 2147483646 still fits in an Integer.
        If (bolUseLimit = False) Then
            Return Me.SEARCH_MAX_LIMIT
        End If

        Dim intMax As Integer = AppGlobal.System.AcceptSearchMax  '入力上限
        ' A negative or oversized setting falls back to the ceiling: -1 gives 2147483645, while
        ' 500 stays 500.
        If (intMax < 0) Or (intMax > Me.SEARCH_MAX_LIMIT) Then
            intMax = Me.SEARCH_MAX_LIMIT
        End If

        Return intMax
    End Function

    ''' <summary>
    ''' 再検索可能なSQLを取得します。
    ''' </summary>
    ''' <param name="intMax"></param>
    ''' <param name="strSqlWhere"></param>
    ''' <param name="strSqlOrder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetSearchPersonSql(ByRef intMax As Integer, ByRef strSqlWhere As String, ByRef strSqlOrder As String, ByRef cstOperate As Constituency) As String
        ' Builds the voter SELECT for up to intMax + 1 rows (a cap of 500 gives "TOP 501"),
        ' joining the code masters for display text and, when the settings ask for it, the
        ' supplementary-info table once or twice. The WHERE clause is the list-kind restriction,
        ' then the polling-place limit on specific terminals, then the caller's condition; the
        ' ORDER BY is the caller's order completed by AddSqlOrderString.
        Dim strSql As String

        strSql = "SELECT TOP " & (intMax + 1).ToString & " d.*"
        strSql = String.Concat(strSql, ",m0.[CodeI]AS[執行日ID]" _
                               , ",m1.[c_data]AS[国籍区分T],m2.[c_data]AS[町丁目T],m3.[c_data]AS[続柄T]" _
                               , ",m4.[c_data]AS[選挙人属性T],m5.[c_data]AS[修正理由T],m6.[c_data]AS[名簿区分T]")
        If (AppGlobal.System.AcceptShowTownName) Then
            strSql = String.Concat(strSql, ",m7.[項目１],m7.[項目２],m7.[項目３],m7.[項目４],m7.[項目５]" _
                                   , ",m7.[項目６],m7.[項目７],m7.[項目８],m7.[項目９],m7.[項目１０]")
        End If
        If AppGlobal.System.AcceptShowOfficialAddress Then
            strSql = String.Concat(strSql, ",m8.[項目３] AS [公証住所１]")
            strSql = String.Concat(strSql, ",m8.[項目４] AS [公証住所２]")
        End If
        ' The joins are nested in parentheses, the form Access/Jet SQL requires for several joins.
        ' Six "(" open before [選挙人台帳], and the m1 to m6 joins each close one; each optional m7 or
        ' m8 join adds one "(" here and closes it at its own join, so the count stays balanced
        ' whichever options are on.
        strSql = String.Concat(strSql, " FROM")
        If AppGlobal.System.AcceptShowOfficialAddress Then
            strSql = String.Concat(strSql, " (")
        End If
        If (AppGlobal.System.AcceptShowTownName) Then
            strSql = String.Concat(strSql, " (")
        End If
        strSql = String.Concat(strSql, "(((((([選挙人台帳] d" _
                               , " LEFT OUTER JOIN [執行日IDマスタ] m0 ON d.[執行日]=m0.[DataD]")
        strSql = String.Concat(strSql, ")LEFT OUTER JOIN [国籍区分マスタ] m1 ON d.[国籍区分]=m1.[c_key]")

        ' The town master is joined on the first PlaceAddCodeTown characters of the address code;
        ' with a setting of 4, an address code "01230045" matches the key "0123".
        strSql = String.Concat(strSql, ")LEFT OUTER JOIN [町丁目マスタ] m2 ON LEFT(d.[住所コード]," _
                               , AppGlobal.System.PlaceAddCodeTown.ToString, ")=m2.[c_key]")

        strSql = String.Concat(strSql, ")LEFT OUTER JOIN [続柄コードマスタ] m3 ON d.[続柄コード]=m3.[c_key]")
        strSql = String.Concat(strSql, ")LEFT OUTER JOIN [選挙人属性マスタ] m4 ON d.[選挙人属性]=m4.[c_key]")
        strSql = String.Concat(strSql, ")LEFT OUTER JOIN [修正理由マスタ] m5 ON d.[修正理由]=m5.[c_key]")
        strSql = String.Concat(strSql, ")LEFT OUTER JOIN [名簿区分マスタ] m6 ON d.[名簿区分]=m6.[c_key]")

        If (AppGlobal.System.AcceptShowTownName) Then
            strSql = String.Concat(strSql, ")LEFT OUTER JOIN [選挙人台帳付帯情報] m7" _
                                   , " ON d.[個人番号]=m7.[個人番号] AND d.[名簿区分]=m7.[名簿区分] AND d.[執行日]=m7.[執行日]")
        End If

        If (AppGlobal.System.AcceptShowOfficialAddress) Then
            strSql = String.Concat(strSql, ")LEFT OUTER JOIN [選挙人台帳付帯情報] m8" _
                                   , " ON d.[個人番号]=m8.[個人番号] AND d.[名簿区分]=m8.[名簿区分] AND d.[執行日]=m8.[執行日]")
        End If

        ' strSqlWhere is appended after " AND " unconditionally, so callers must pass a non-empty
        ' condition for the statement to be valid.
        strSql = String.Concat(strSql, " WHERE ", GetSearchPersonSqlListRestrict())
        If (AppGlobal.Terminal.ModeKind = TerminalModeKind.SPECIFIC) Then
            '投票所を絞り込む
            strSql = String.Concat(strSql, " AND ", GetSearchPersonSqlNarrowDownPolls("d.[投票区コード]", AppGlobal.Terminal.PollsCode, cstOperate))
        End If
        ' The caller's order is completed with 個人番号, 名簿区分 and 執行日 unless those columns already
        ' appear in it. Example: CheckBarcodeSearch's four ledger-position columns become seven.
        strSql = String.Concat(strSql, " AND ", strSqlWhere _
                               , " ORDER BY ", AddSqlOrderString(strSqlOrder, "d.[個人番号]ASC,d.[名簿区分]ASC,d.[執行日]ASC"))
        strSql = String.Concat(strSql, ";")

        Return strSql
    End Function

    ''' <summary>
    ''' 選挙人検索のSQLを使用して「名簿区分を投票所で検索する場合」の投票所の項目の取得を行います。
    ''' </summary>
    ''' <param name="strFieldName">項目名</param>
    ''' <param name="strCodeValue">投票所の項目設定情報で設定されていた文字列</param>
    ''' <param name="cstOperate">選挙情報</param>
    ''' <returns>投票所フィルタのSQL文字列</returns>
    ''' <remarks></remarks>
    Protected Function GetSearchPersonSqlNarrowDownPolls(ByRef strFieldName As String, ByRef strCodeValue As String, ByRef cstOperate As Constituency) As String

        'SE
        If (CommonPollsInfo.IsCodeForSE(strCodeValue)) Then
            ' A code recognised as the SE code, or a group that stands for every polling place,
            ' yields only "IS NOT NULL", so any row with a polling district code passes.
            Return String.Concat(strFieldName, " IS NOT NULL")
        End If

        '全て検索
        If cstOperate.GetCommonPollsIsAll(strCodeValue) Then
            Return String.Concat(strFieldName, " IS NOT NULL")
        End If

        ' strPollsCodes stays Nothing when strCodeValue is empty; a group code is expanded through
        ' cstOperate, any other value is taken as a single polling place.
        Dim strPollsCodes As String() = Nothing
        Dim intI As Integer

        If (String.IsNullOrEmpty(strCodeValue) = False) Then
            '項目がある

            If CommonPollsInfo.IsCodeFormat(strCodeValue) Then
                '投票区群である
                strPollsCodes = cstOperate.GetCommonPollsPollsCodes(strCodeValue)
            Else
                '投票所
                strPollsCodes = New String(0) {strCodeValue}
            End If

        End If

        If (strPollsCodes Is Nothing = False) Then
            ' Each code is left-padded with zeros to PlacePollsCode digits, so "7" with a width of
            ' 3 becomes "007", and is then formatted as an SQL string literal by
            ' GetSqlStringValue. One code gives "=", several give "IN(...)". A missing or empty
            ' list falls through to "IS NULL", which admits only rows without a polling district
            ' code.
            For intI = 0 To strPollsCodes.Length - 1
                If (strPollsCodes(intI).Length < AppGlobal.System.PlacePollsCode) Then
                    strPollsCodes(intI) = strPollsCodes(intI).PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
                End If
                strPollsCodes(intI) = Me.GetSqlStringValue(strPollsCodes(intI))
            Next
            Select Case strPollsCodes.Length
                Case 1
                    Return String.Concat(strFieldName, "=", strPollsCodes(0))
                Case Is > 1
                    Return String.Concat(strFieldName, " IN(", String.Join(",", strPollsCodes), ")")
            End Select
        End If
        Return String.Concat(strFieldName, " IS NULL")

    End Function

    ''' <summary>
    ''' 選挙人検索のSQLを使用して検索SQLの名簿区分の項目の取得を行います。
    ''' </summary>
    ''' <returns>名簿区分条件のSQL文字列</returns>
    ''' <remarks></remarks>
    Private Function GetSearchPersonSqlListRestrict() As String
        Return Me.GetSearchSqlListRestrict("d.[名簿区分]")
    End Function

    ''' <summary>
    ''' 選挙人検索のSQLを使用して検索SQLの名簿区分の項目の取得を行います。
    ''' </summary>
    ''' <returns>名簿区分条件のSQL文字列</returns>
    ''' <remarks></remarks>
    Protected Function GetSearchSqlListRestrict(ByRef strField As String) As String
        ' Returns the list-kind restriction in parentheses, e.g. "(d.[名簿区分]='...')". The general
        ' system admits both the general and the excluded list kinds through IN; each special
        ' system admits only its own kind. The codes are compared as quoted strings. When strField
        ' is Nothing the field name is omitted.
        Dim strSql As String = "("
        If (Not strField Is Nothing) Then
            strSql = String.Concat(strSql, strField)
        End If

        Select Case AppGlobal.System.SystemData
            Case SystemDataKind.一般
                strSql = String.Concat(strSql, " IN('", CByte(CodeInExclusion.一般), "','", CByte(CodeInExclusion.除外), "')")
            Case SystemDataKind.農業委員会
                strSql = String.Concat(strSql, "='", CByte(CodeListKind.農業委員).ToString, "'")
            Case SystemDataKind.海区
                strSql = String.Concat(strSql, "='", CByte(CodeListKind.海区委員).ToString, "'")
            Case SystemDataKind.財産区
                strSql = String.Concat(strSql, "='", CByte(CodeListKind.財産区).ToString, "'")
            Case SystemDataKind.土地改良区
                strSql = String.Concat(strSql, "='", CByte(CodeListKind.土地改良区).ToString, "'")
        End Select
        strSql = String.Concat(strSql, ")")

        Return strSql
    End Function

    ''' <summary>
    ''' バーコード定義マスタのデータからフィルター可能な型に変換された上でバーコードの設定を読み取ります。
    ''' </summary>
    ''' <returns>バーコードの設定が読み取れたならTrue</returns>
    ''' <remarks></remarks>
    Protected Function GetMasterDataBarcode() As Boolean
        ' Without a database connection it returns False and leaves all barcode state unchanged.
        If (AppGlobal.DB Is Nothing) Then
            Return False
        End If

        Dim exError As MessageDialogErrorException = Nothing
        Dim strSql As String = String.Empty
        Dim objDatable As DataTable = Nothing
        Dim intI As Integer
        Dim intJ As Integer
        Dim intLengthCode As Integer = 1

        If (exError Is Nothing) Then

            ' Rows are ordered by 設定順 and then item code, which fixes the array order and
            ' therefore the positions CheckBarcodeSearch reads from the scan.
            strSql = "SELECT [CodeI]AS[項目],[DataS]AS[書式],[DataI]AS[設定順]" _
                   & " FROM [バーコード設計マスタ]" _
                   & " ORDER BY [DataI]ASC,[CodeI]ASC;"

            Do
                Try
                    objDatable = AppGlobal.DB.GetDataTable(strSql)

                    ' Reset before every read so a retry or an empty table does not keep a stale
                    ' irregular flag; an IRREGULAR row sets it from its own usable flag.
                    IrregularBarcode = False

                    If (objDatable.Rows.Count > 0) Then

                        ReDim Mstバーコード項目(objDatable.Rows.Count - 1)
                        ReDim Mstバーコード書式(objDatable.Rows.Count - 1)
                        ReDim Mstバーコード項目使用可否(objDatable.Rows.Count - 1)

                        For intI = 0 To objDatable.Rows.Count - 1

                            Try
                                ' A row whose values cannot be read becomes NONE, "" and not
                                ' usable, so later loops skip it instead of the whole read
                                ' failing. A row is usable exactly when its 設定順 column is not
                                ' NULL.
                                Mstバーコード項目(intI) = CType(Me.GetInteger(objDatable.Rows(intI)("項目")), BarcodeItemKind)
                                Mstバーコード書式(intI) = Me.GetString(objDatable.Rows(intI)("書式"))
                                Mstバーコード項目使用可否(intI) = (Not IsDBNull(objDatable.Rows(intI)("設定順")))
                            Catch ex As Exception
                                Mstバーコード項目(intI) = BarcodeItemKind.NONE
                                Mstバーコード書式(intI) = String.Empty
                                Mstバーコード項目使用可否(intI) = False
                            End Try

                            If (Mstバーコード項目(intI) = BarcodeItemKind.IRREGULAR) Then
                                '不規則コードのとき使用可否を格納
                                IrregularBarcode = Mstバーコード項目使用可否(intI)
                            End If

                        Next
                    Else
                        ' Zero-length arrays rather than Nothing, so later loops over .Length
                        ' simply run zero times.
                        ReDim Mstバーコード項目(-1)
                        ReDim Mstバーコード書式(-1)
                        ReDim Mstバーコード項目使用可否(-1)

                    End If

                    'SQL文を格納
                    strSql = String.Empty

                    ' Leaving the loop here is the success path; reaching the later Exit Do means
                    ' the read failed and was not retried.
                    Exit Do

                Catch exErrorNest As MessageDialogErrorException
                    'メッセージダイアログに返す例外を設定
                    exError = exErrorNest

                Catch ex As Exception
                    'データの更新に失敗
                    exError = New ExceptionDbSelect(ex.Message, ex)

                Finally
                    ' The table is disposed on every path, including the retry, because all values
                    ' have already been copied into the arrays.
                    If (Not objDatable Is Nothing) Then
                        objDatable.Dispose()
                        objDatable = Nothing
                    End If
                End Try

                'すでに開かれている選挙人台帳ファイルが不正な場合の処理(はじめからやり直す)
                If (Not exError Is Nothing) AndAlso (AppGlobal.DB.IsCreated) Then
                    '想定されたエラー
                    Me.ShowErrorBox(AppGlobal.User, "マスターデータの取得中にエラーが発生しました。", exError, strSql)
                End If
                ' When the exception names a database index and SwitchAliveDatabase returns Yes,
                ' the error is cleared and the query runs again from the start; otherwise the
                ' error is kept. strSql is cleared only on success, so the error box shows the
                ' query that failed.
                If ((Not exError Is Nothing) AndAlso Not (exError.DatabaseIndex = Int32.MinValue)) Then
                    'データベースの破損だったならば再構築を行って再実行
                    If (Me.SwitchAliveDatabase(exError.DatabaseIndex) = Windows.Forms.DialogResult.Yes) Then
                        exError = Nothing
                        Continue Do
                    End If
                End If

                Exit Do
            Loop
        End If

        If (exError Is Nothing) Then

            ' Width of the list-kind field in the barcode layout, 1 when the layout has none; a
            ' format "00" gives 2. It pads every list-kind code so it can be compared with the
            ' extracted text.
            intLengthCode = 1
            For intI = 0 To Mstバーコード項目.Length - 1
                If (Mstバーコード項目(intI) = BarcodeItemKind.名簿区分) Then
                    intLengthCode = Mstバーコード書式(intI).Length
                    Exit For
                End If
            Next

            ' Special systems use exactly one list kind; every other system uses the general and
            ' excluded kinds, two entries.
            Select Case AppGlobal.System.SystemData
                Case SystemDataKind.農業委員会
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = CodeListKind.農業委員
                Case SystemDataKind.海区
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = CodeListKind.海区委員
                Case SystemDataKind.財産区
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = CodeListKind.財産区
                Case SystemDataKind.土地改良区
                    ReDim Mstバーコード名簿区分(0)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = CodeListKind.土地改良区
                Case Else
                    '一般、除外
                    ReDim Mstバーコード名簿区分(1)
                    Mstバーコード名簿区分(0) = New CodeItemInteger
                    Mstバーコード名簿区分(0).Code = CodeInExclusion.一般
                    Mstバーコード名簿区分(1) = New CodeItemInteger
                    Mstバーコード名簿区分(1).Code = CodeInExclusion.除外
            End Select

            For intI = 0 To Mstバーコード名簿区分.Length - 1
                ' Default Text is the zero-padded numeric code, so a Code of 5 with intLengthCode
                ' 2 gives "05"; the host-conversion rows read next replace it where present.
                Mstバーコード名簿区分(intI).Text = CType(Mstバーコード名簿区分(intI).Code, Integer).ToString.PadLeft(intLengthCode, "0"c)
            Next

            strSql = "SELECT [CodeS]AS[内部コード],[DataS]AS[ホストコード]" _
                     & " FROM [ホスト変換名簿区分マスタ]" _
                     & " WHERE "

            ' Builds "[CodeS] IN ('a','b')" from the list-kind codes, each quoted as a string.
            If (Mstバーコード名簿区分.Length > 0) Then
                strSql = String.Concat(strSql, "[CodeS] IN (")
                For intI = 0 To Mstバーコード名簿区分.Length - 1
                    If (intI > 0) Then
                        strSql = String.Concat(strSql, ",'", Mstバーコード名簿区分(intI).Code.ToString, "'")
                    Else
                        strSql = String.Concat(strSql, "'", Mstバーコード名簿区分(intI).Code.ToString, "'")
                    End If
                Next
                strSql = String.Concat(strSql, ")")
            Else
                strSql = String.Concat(strSql, "[CodeS]='", Mstバーコード名簿区分(0).Code.ToString, "'")
            End If

            strSql = String.Concat(strSql, " ORDER BY [CodeS]ASC;")

            Do
                Try
                    objDatable = AppGlobal.DB.GetDataTable(strSql)

                    If (objDatable.Rows.Count > 0) Then
                        For intI = 0 To objDatable.Rows.Count - 1
                            Dim intCompare As Integer
                            ' For every host row whose internal code equals an entry's Code, that
                            ' entry's Text becomes the trimmed host code padded to intLengthCode,
                            ' so barcodes printed with host codes map back to internal codes in
                            ' CheckBarcodeSearch. Host rows with no matching entry are ignored.
                            intCompare = Me.GetInteger(objDatable.Rows(intI)("内部コード"))
                            For intJ = 0 To Mstバーコード名簿区分.Length - 1
                                If (intCompare = Mstバーコード名簿区分(intJ).Code) Then
                                    Mstバーコード名簿区分(intJ).Text = Me.GetString(objDatable.Rows(intI)("ホストコード")).Trim.PadLeft(intLengthCode, "0"c)
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                    'SQL文を格納
                    strSql = String.Empty

                    Exit Do

                Catch exErrorNest As MessageDialogErrorException
                    'メッセージダイアログに返す例外を設定
                    exError = exErrorNest

                Catch ex As Exception
                    'データの更新に失敗
                    exError = New ExceptionDbSelect(ex.Message, ex)

                Finally
                    If (Not objDatable Is Nothing) Then
                        objDatable.Dispose()
                        objDatable = Nothing
                    End If
                End Try

                'すでに開かれている選挙人台帳ファイルが不正な場合の処理(はじめからやり直す)
                If (Not exError Is Nothing) AndAlso (AppGlobal.DB.IsCreated) Then
                    '想定されたエラー
                    Me.ShowErrorBox(AppGlobal.User, "マスターデータの取得中にエラーが発生しました。", exError, strSql)
                End If
                If ((Not exError Is Nothing) AndAlso Not (exError.DatabaseIndex = Int32.MinValue)) Then
                    'データベースの破損だったならば再構築を行って再実行
                    If (Me.SwitchAliveDatabase(exError.DatabaseIndex) = Windows.Forms.DialogResult.Yes) Then
                        exError = Nothing
                        Continue Do
                    End If
                End If

                Exit Do
            Loop
        End If

        ' 11 is the length used when the layout read failed or returned no rows. Otherwise it is
        ' the sum of the enabled items' format lengths, except that an enabled IRREGULAR item
        ' replaces the sum with its own format length and ends the count: formats "000" and "00"
        ' followed by an irregular "0000000000" give 10, not 15.
        DigitNumBarcode = 11
        If (exError Is Nothing) AndAlso (Mstバーコード項目.Length > 0) Then
            Dim bolIrregularTemp As Boolean = False
            DigitNumBarcode = 0
            For intI = 0 To Mstバーコード書式.Length - 1
                If (Mstバーコード項目使用可否(intI)) Then
                    Select Case Mstバーコード項目(intI)
                        Case BarcodeItemKind.NONE
                        Case BarcodeItemKind.IRREGULAR
                            bolIrregularTemp = True
                            DigitNumBarcode = Mstバーコード書式(intI).Length
                            Exit For
                        Case Else
                            DigitNumBarcode = DigitNumBarcode + Mstバーコード書式(intI).Length
                    End Select
                End If
            Next
        End If

        ' The election-ID width is added under ALWAYS on every path, including after a failed
        ' read, where the result is 11 plus the width.
        If (AppGlobal.System.BarcodeUseElectionID = UseIDKind.ALWAYS) Then
            '選挙IDを常に使用する
            DigitNumBarcode = DigitNumBarcode + Me.BARCODE_ELECTION_ID_FORMAT.Length
        End If

        ' On failure the three layout arrays are emptied and the irregular flag cleared so no
        ' search uses a half-read layout; Mstバーコード名簿区分 is not reset here.
        If (Not exError Is Nothing) Then
            Mstバーコード項目 = New BarcodeItemKind() {}
            Mstバーコード書式 = New String() {}
            Mstバーコード項目使用可否 = New Boolean() {}
            IrregularBarcode = False
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    '''バーコード文字の場合者番号検索項目を検索する文に追加します。
    ''' </summary>
    ''' <param name="enmKind">名簿者番号の項目</param>
    ''' <param name="strCode">検索用数値(変換済み)</param>
    ''' <param name="strSql">条件文を入力している途中の数字が入っているかもしれない変数</param>
    ''' <returns>成功失敗の結果</returns>
    ''' <remarks></remarks>
    Protected Function GetNumberSearchSql(ByRef enmKind As BarcodeItemKind, ByRef strCode As String, ByRef strSql As String) As Boolean
        ' Appends one field condition to strSql, joined with " AND " when strSql is already
        ' non-empty, and writes back only on success, so a failed field leaves strSql unchanged. A
        ' Nothing strSql is treated as empty.
        Dim bolIsSearch As Boolean = True
        Dim strSqlHere As String = strSql
        If (strSqlHere Is Nothing = True) Then
            strSqlHere = String.Empty
        End If
        If (strSqlHere.Length > 0) Then
            strSqlHere = String.Concat(strSqlHere, " AND ")
        End If
        Select Case enmKind
            Case BarcodeItemKind.IRREGULAR
                ' The irregular code and the polling district code are compared as strings with
                ' single quotes doubled; the district code is left-padded first, so "12" with
                ' PlacePollsCode 3 becomes '012'.
                strSqlHere = String.Concat(strSqlHere, "d.[バーコード]='", strCode.Replace("'", "''"), "'")
            Case BarcodeItemKind.投票区コード
                Dim strCodeNarrowPolls As String = strCode
                If (strCodeNarrowPolls.Length < AppGlobal.System.PlacePollsCode) Then
                    strCodeNarrowPolls = strCodeNarrowPolls.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
                End If
                strSqlHere = String.Concat(strSqlHere, "d.[投票区コード]='", strCodeNarrowPolls.Replace("'", "''"), "'")
            Case BarcodeItemKind.執行日西暦
                Dim strDayS As String
                ' Date fields succeed only when getDaySearchSql returns a non-empty condition;
                ' Nothing from an unparsable date or an unsupported database kind makes this
                ' field, and the whole barcode search, fail.
                strDayS = Me.getDaySearchSql(True, strCode, "d.[執行日]")
                bolIsSearch = (String.IsNullOrEmpty(strDayS) = False)
                If (bolIsSearch) Then
                    strSqlHere = String.Concat(strSqlHere, strDayS)
                End If
            Case BarcodeItemKind.執行日和暦
                Dim strDayT As String
                strDayT = Me.getDaySearchSql(False, strCode, "d.[執行日]")
                bolIsSearch = (String.IsNullOrEmpty(strDayT) = False)
                If (bolIsSearch) Then
                    strSqlHere = String.Concat(strSqlHere, strDayT)
                End If
            Case Else
                Dim lngParsePers As Long = Long.MinValue
                '簿冊、頁、行は0から始まる、欠番があっては不味い
                bolIsSearch = AppGlobal.Format.TryParseLong(strCode, lngParsePers)
                If (bolIsSearch) Then
                    Select Case enmKind
                        Case BarcodeItemKind.簿冊番号
                            strSqlHere = String.Concat(strSqlHere, "d.[簿冊番号]=", lngParsePers.ToString)
                        Case BarcodeItemKind.頁番号
                            strSqlHere = String.Concat(strSqlHere, "d.[頁番号]=", lngParsePers.ToString)
                        Case BarcodeItemKind.行番号
                            strSqlHere = String.Concat(strSqlHere, "d.[行番号]=", lngParsePers.ToString)
                        Case BarcodeItemKind.性別コード
                            strSqlHere = String.Concat(strSqlHere, "d.[性別]=", lngParsePers.ToString)
                        Case BarcodeItemKind.執行日ID
                            strSqlHere = String.Concat(strSqlHere, "m0.[CodeI]=", lngParsePers.ToString)
                        Case BarcodeItemKind.個人番号
                            strSqlHere = String.Concat(strSqlHere, "d.[個人番号]=", lngParsePers.ToString)
                        Case BarcodeItemKind.名簿区分
                            strSqlHere = String.Concat(strSqlHere, "d.[名簿区分]='", lngParsePers.ToString, "'")
                    End Select
                    '解析に成功したならば検索準備
                End If
        End Select

        If (bolIsSearch) Then
            strSql = strSqlHere
        End If
        Return bolIsSearch
    End Function

    ''' <summary>
    ''' 選挙人データが引数であたえた選挙人の担当区に含まれるか判断を行います。担当区外が検索されたならばデータテーブルから削除します。
    ''' </summary>
    ''' <param name="mstConstituency">選挙情報マスタデータ</param>
    ''' <param name="datVoter">選挙人データ</param>
    ''' <remarks>採用設定に従って担当区毎に限定を行う機能があります。必要に応じて使用してください。</remarks>
    Protected Sub SearchVoterRefineWard(ByRef mstConstituency As Constituency, ByRef datVoter As DataTable)

        ' Removes rows outside this terminal's wards by evaluating the condition from
        ' SearchVoterRefineWardSql, with no table prefix, as a DataTable.Select expression. An
        ' empty table, or an empty condition because no restriction applies, leaves datVoter
        ' untouched.
        If (Not datVoter Is Nothing) Then
            If (datVoter.Rows.Count < 1) Then
                Return
            End If
            '担当区毎に選挙人の絞込みを強いられる場合
            With Me
                Dim strSqlWhere As String = String.Empty

                strSqlWhere = .SearchVoterRefineWardSql(String.Empty, mstConstituency)

                If (strSqlWhere Is Nothing) OrElse (strSqlWhere.Length = 0) Then
                    Return
                End If

                Dim objDataRows As DataRow() = Nothing

                objDataRows = datVoter.Select(strSqlWhere)

                ' A new table is built only when some rows were excluded: Clone copies the schema
                ' without rows and each kept row is copied column by column. When every row
                ' matches, the caller keeps the same table instance.
                If (objDataRows.Length < datVoter.Rows.Count) Then

                    Dim datTemp As DataTable = datVoter.Clone
                    Dim objRow As DataRow
                    Dim i, j As Integer

                    For i = 0 To objDataRows.Length - 1
                        objRow = datTemp.NewRow()
                        For j = 0 To datTemp.Columns.Count - 1
                            objRow(j) = objDataRows(i)(j)
                        Next
                        datTemp.Rows.Add(objRow)
                    Next

                    ' The original table is disposed and the caller's ByRef variable now points to
                    ' the filtered copy, so any other reference to the old table holds a disposed
                    ' object.
                    datVoter.Dispose()
                    datVoter = datTemp

                End If

            End With
        End If

    End Sub

    ''' <summary>
    ''' 選挙人データに問題があれば採用が禁止される旨のSQL文字列を作成します。
    ''' </summary>
    ''' <param name="strSqlWhere">素となるSQL文字列</param>
    ''' <param name="mstConstituency">選挙情報マスタデータ</param>
    ''' <returns>成功なら追加がされた文字列</returns>
    ''' <remarks>採用設定に従って担当区毎に限定を行う機能があります。必要に応じて使用してください。</remarks>
    Protected Function SearchVoterRefineWardSql(ByRef strSqlWhere As String, ByRef mstConstituency As Constituency) As String
        ' Without a table name the polling district column is written as a bare [投票区コード].
        Return SearchVoterRefineWardSql(strSqlWhere, mstConstituency, String.Empty)
    End Function

    ''' <summary>
    ''' 選挙人データに問題があれば採用が禁止される旨のSQL文字列を作成します。
    ''' </summary>
    ''' <param name="strSqlWhere">素となるSQL文字列</param>
    ''' <param name="mstConstituency">選挙情報マスタデータ</param>
    ''' <param name="voterTableName">選挙人データのテーブル名</param>
    ''' <returns>成功なら追加がされた文字列</returns>
    ''' <remarks>採用設定に従って担当区毎に限定を行う機能があります。必要に応じて使用してください。</remarks>
    Protected Function SearchVoterRefineWardSql(ByRef strSqlWhere As String, ByRef mstConstituency As Constituency, ByVal voterTableName As String) As String

        ' The input condition comes back unchanged when global settings are missing, ward-only
        ' search is off, the election has no explicit ward assignment, or this computer is set to
        ' see all wards.
        If (AppGlobal.System Is Nothing) OrElse (AppGlobal.Terminal Is Nothing) OrElse (mstConstituency Is Nothing) Then
            Return strSqlWhere
        End If

        '設定に従って担当区毎に限定を行う必要がない場合
        If (AppGlobal.System.SearchForOnlyWard = False) Then
            Return strSqlWhere
        End If

        '各選挙人についてただ一つの投票区を割り当てている場合、選挙人が別の投票区に編成されることがないため
        If (Not mstConstituency.HasExplicitWard) Then
            Return strSqlWhere
        End If

        '選挙人を絞り込まないこの端末における設定を検索
        Dim strComputerName As String = AppGlobal.Terminal.ComputerName
        If (mstConstituency.IsAllWardTerminal(strComputerName)) Then
            Return strSqlWhere
        End If

        'このコンピュータが担当する投票区
        Dim strPollsCodes As String() = mstConstituency.GetTerminalWardPollsCodes(strComputerName)

        '投票区コードをSQL文字列に加工
        Dim intI As Integer
        For intI = 0 To strPollsCodes.Length - 1
            If (strPollsCodes(intI).Length < AppGlobal.System.PlacePollsCode) Then
                strPollsCodes(intI) = strPollsCodes(intI).PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
            End If
            strPollsCodes(intI) = Me.GetSqlStringValue(strPollsCodes(intI))
        Next

        ' The prefix gets a trailing dot when it lacks one, so "d" and "d." both produce
        ' "d.[投票区コード]".
        If String.IsNullOrEmpty(voterTableName) Then
            voterTableName = String.Empty
        ElseIf voterTableName.Last <> "." Then
            voterTableName = String.Concat(voterTableName, ".")

        End If

        Dim strSqlWhereHere As String = strSqlWhere

        If (String.IsNullOrEmpty(strSqlWhereHere) = False) Then
            strSqlWhereHere = String.Concat(strSqlWhereHere, " AND ")
        End If

        strSqlWhereHere = String.Concat(strSqlWhereHere, voterTableName, "[投票区コード]")
        ' No assigned code gives "IS NULL", one gives "=", several give "IN(...)". The restriction
        ' is appended to strSqlWhere with " AND " when that is non-empty.
        Select Case strPollsCodes.Length
            Case Is < 1
                strSqlWhereHere = String.Concat(strSqlWhereHere, " IS NULL")
            Case 1
                strSqlWhereHere = String.Concat(strSqlWhereHere, "=", strPollsCodes(0))
            Case Is > 1
                strSqlWhereHere = String.Concat(strSqlWhereHere, " IN(", String.Join(",", strPollsCodes), ")")
        End Select

        Return strSqlWhereHere
    End Function

    ''' <summary>
    ''' 選挙人を識別する項目を表示します。
    ''' </summary>
    ''' <param name="targetControl1">氏名の表示を行うコントロール</param>
    ''' <param name="targetControl2">個人番号の表示を行うコントロール</param>
    ''' <param name="targetControl3">生年月日の表示を行うコントロール</param>
    ''' <returns>成功したならばTrue</returns>
    ''' <remarks></remarks>
    Protected Function SetFontForPersonal(ByRef targetControl1 As Control, ByRef targetControl2 As Control, ByRef targetControl3 As Control) As Boolean
        ' Passes no font family, so the personal-display family from GetFontFamilyForPersonal is
        ' used.
        Return SetFontForPersonal(Nothing, targetControl1, targetControl2, targetControl3)
    End Function

    ''' <summary>
    ''' 選挙人を表示するにあたってふさわしいフォントがあるならば適用します。
    ''' </summary>
    ''' <param name="fontFamily">フォントファミリー</param>
    ''' <param name="targetControl1">氏名の表示を行うコントロール</param>
    ''' <param name="targetControl2">個人番号の表示を行うコントロール</param>
    ''' <param name="targetControl3">生年月日の表示を行うコントロール</param>
    ''' <returns>成功したならばTrue</returns>
    ''' <remarks></remarks>
    Protected Function SetFontForPersonal(ByRef fontFamily As FontFamily, ByRef targetControl1 As Control, ByRef targetControl2 As Control, ByRef targetControl3 As Control) As Boolean
        Dim fntFamily As FontFamily = fontFamily
        If (fntFamily Is Nothing) Then
            '文字指定がない場合
            fntFamily = Me.GetFontFamilyForPersonal()
        End If
        ' Without a family from either source it returns False and no control is changed.
        If (fntFamily Is Nothing) Then
            Return False
        End If
        ' Each non-null control gets a new font built by CreateFontForPersonal from the family and
        ' that control's current font.
        If (targetControl1 Is Nothing = False) Then targetControl1.Font = Me.CreateFontForPersonal(fntFamily, targetControl1.Font)
        If (targetControl2 Is Nothing = False) Then targetControl2.Font = Me.CreateFontForPersonal(fntFamily, targetControl2.Font)
        If (targetControl3 Is Nothing = False) Then targetControl3.Font = Me.CreateFontForPersonal(fntFamily, targetControl3.Font)
        Return True
    End Function

    ''' <summary>
    ''' 選挙人を表示するにあたってふさわしいフォントがあるならば適用します。
    ''' </summary>
    ''' <param name="ctlCell">コントロールの本体</param>
    ''' <param name="fntFamily">フォントの総称</param>
    ''' <param name="styDefault">デフォルトのフォントスタイル</param>
    ''' <returns>フォントの作成が行われましたならば</returns>
    ''' <remarks></remarks>
    Protected Function SetFontForPersonal(ByRef ctlCell As DataGridViewTextBoxCell, ByRef fntFamily As FontFamily, ByRef styDefault As DataGridViewCellStyle) As Boolean

        ' The base font is the cell's own style font when the cell has a style, otherwise the font
        ' of styDefault. The new font is stored in the cell's own Style, so styDefault is left as
        ' it was. Returns False when no family or no base font is available.
        If (fntFamily Is Nothing) Then
            Return False
        End If

        Dim fntBase As Font = Nothing

        If (ctlCell.HasStyle = True) Then
            'スタイルがデータグリッドビューセルに設定されている
            fntBase = ctlCell.Style.Font
        End If
        If (fntBase Is Nothing) Then
            fntBase = styDefault.Font
        End If
        If (Not fntBase Is Nothing) Then
            fntBase = Me.CreateFontForPersonal(fntFamily, fntBase)
        End If
        If (fntBase Is Nothing) Then
            Return False
        End If

        ctlCell.Style.Font = fntBase
        Return True

    End Function

    ''' <summary>
    ''' バーコード項目からデータを取得する際に使用する関数です。
    ''' </summary>
    ''' <param name="isGG">西暦ならばTrue</param>
    ''' <param name="strValue">抽出する値</param>
    ''' <param name="strField">検索に使用する項目</param>
    ''' <returns>SQL文</returns>
    ''' <remarks>日付の場合は異なる形式を採用しているデーターベースエンジン間における推測がややこしいため、必ず入力値は8文字にするべき</remarks>
    Private Function getDaySearchSql(ByRef isGG As Boolean, ByRef strValue As String, ByRef strField As String) As String

        ' Builds a date condition on strField. With at least intLen digits (8 when isGG, 7
        ' otherwise; longer input is cut to intLen) the value is converted, parsed and compared
        ' for equality. With fewer digits it matches the trailing digits of the stored date.
        ' Empty, unparsable or non-numeric input, and unsupported database kinds, give Nothing.
        If (String.IsNullOrEmpty(strValue)) Then Return Nothing

        Dim intLen As Integer
        Dim strTemp As String
        Dim intParse As Integer
        If isGG Then
            intLen = 8
        Else
            intLen = 7
        End If
        Dim intLenStrValue As Integer = strValue.Length
        Dim strNumber As String
        If (intLenStrValue > intLen) Then
            strNumber = strValue.Substring(0, intLen)
        Else
            strNumber = strValue
        End If

        Select Case (intLenStrValue >= intLen)
            Case True
                '必要な日付文字数が取得できていたなら日付に変換しても特に問題はない
                strTemp = AppGlobal.Format.ActionDateControlLostFocus(strNumber)
                Dim datParsed As Date = Date.MinValue  '生年月日を取得
                If (AppGlobal.Format.TryParseDate(strTemp, datParsed)) Then
                    '生年月日に日付入力である
                    Return String.Concat(strField, "=", Me.GetSqlDayValue(datParsed))
                Else
                    Return Nothing
                End If
            Case False
                '完全一致ならば
                intParse = Integer.MinValue
                If ((AppGlobal.Format.TryParseInteger(strNumber, intParse))) Then
                    Select Case AppGlobal.DB.Kind
                        Case DatabaseKind.SqlServer
                            ' SQL Server style 112 renders the date as yyyymmdd, so isGG with
                            ' "0415" becomes RIGHT(CONVERT(VARCHAR,d.[執行日],112),4)='0415',
                            ' matching every 15 April. Up to four digits use this form in both
                            ' modes.
                            If (isGG) OrElse (intLenStrValue <= 4) Then
                                Return _
                                String.Concat("RIGHT(CONVERT(VARCHAR,", strField, ",112),", intLenStrValue.ToString, ")='" _
                                              , strNumber, "'")
                            Else
                                ' Builds a CASE that, for the first entry whose start date the
                                ' field reaches, subtracts ((start \ 10000) - 1) * 10000 from the
                                ' yyyymmdd integer. If an entry held 20000101, the offset is
                                ' 19990000 and 20030415 becomes 40415, whose rightmost digits are
                                ' then compared. Only the first WHEN that holds is used, so the
                                ' entries are emitted from the last index to the first.
                                Dim strInGOperate As String = "(CASE"
                                Dim intI As Integer
                                Dim aryJPI As Integer()
                                For intI = AppGlobal.Format.FormatDataJPI.Count - 1 To 0 Step -1 '大きいもの順に
                                    aryJPI = CType(AppGlobal.Format.FormatDataJPI.Item(intI), Integer())
                                    strInGOperate = String.Concat(strInGOperate, " WHEN ", strField, ">='", AppGlobal.Format.IntDateSprit(aryJPI(1)), "'") '比較するデー以降である
                                    strInGOperate = String.Concat(strInGOperate _
                                                                  , " THEN CONVERT(VARCHAR,CONVERT(int,CONVERT(VARCHAR,", strField, ",112))-", (((aryJPI(1) \ 10000) - 1) * 10000).ToString, ")")
                                    strInGOperate = String.Concat(strInGOperate, "")
                                Next
                                strInGOperate = String.Concat(strInGOperate, " ELSE CONVERT(VARCHAR,", strField, ",112)")
                                strInGOperate = String.Concat(strInGOperate, " END)")
                                Return _
                                String.Concat("RIGHT(", strInGOperate, ",", intLenStrValue.ToString, ")='" _
                                              , strNumber, "'")
                            End If
                        Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                            If (isGG) OrElse (intLenStrValue <= 4) Then
                                Return _
                                String.Concat("Right(Format(", strField, ",'yyyyMMdd'),", intLenStrValue.ToString, ")='" _
                                              , strNumber, "'")
                            Else
                                ' Jet uses Format with the pattern 'eeMMdd' instead of the CASE
                                ' expression, then compares the same number of rightmost
                                ' characters.
                                Return _
                                String.Concat("Right(Format(", strField, ",'eeMMdd'),", intLenStrValue.ToString, ")='" _
                                              , strNumber, "'")
                            End If
                    End Select
                Else
                    Return Nothing
                End If

        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' 選挙人データから名簿番号の情報を使う場合のテキストを取得します。
    ''' </summary>
    ''' <param name="datVoter">データ</param>
    ''' <returns>名簿番号を格納したデータ</returns>
    ''' <remarks></remarks>
    Protected Function GetListNumberText(ByRef datVoter As DataRow) As String
        Return Me.GetListNumberText(datVoter, False)
    End Function

    ''' <summary>
    ''' 選挙人データから名簿番号の情報を使う場合のテキストを取得します。
    ''' </summary>
    ''' <param name="datVoter">データ</param>
    ''' <param name="isAddSpace">名簿番号をつなぐ場合、間に空白を追加します。</param>
    ''' <returns>名簿番号を格納したデータ</returns>
    ''' <remarks></remarks>
    Protected Function GetListNumberText(ByRef datVoter As DataRow, ByRef isAddSpace As Boolean) As String
        ' Joins the list-number parts enabled in the system settings, always in the order polling
        ' district, book, page, line, with "-" or " - ". The district is padded to PlacePollsCode
        ' and the others to their barcode format lengths, or not padded when the layout lacks that
        ' item. Example: "12", "3", "4", "5" with widths 3, 2, 3, 3 give "012-03-004-005".
        If (datVoter Is Nothing) Then
            '選挙人データがない
            Return String.Empty
        End If
        Dim bolOK As Boolean = True

        Dim strListNumber As String = String.Empty
        Dim strConnect As String
        If isAddSpace Then
            strConnect = String.Concat(LIST_NUMBER_CONNECT_SPACE, LIST_NUMBER_CONNECT, LIST_NUMBER_CONNECT_SPACE)
        Else
            strConnect = LIST_NUMBER_CONNECT
        End If
        Dim bolAdd As Boolean = False

        Try
            If (Not AppGlobal.System.AcceptTextVote Is Nothing) Then
                '投票区コードを含む
                strListNumber = Me.GetString(datVoter("投票区コード")).Trim.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
                bolAdd = True
            End If

            If (Not AppGlobal.System.AcceptTextBook Is Nothing) Then
                '簿冊番号を含む

                Dim lenRangeStrNum As Integer = 0  '簿冊番号の絞込み桁数
                ' Reads Mstバーコード書式 and Mstバーコード項目 as parallel arrays, so the barcode layout must
                ' be loaded; when it is not, the exception is caught below like any other.
                For intI As Integer = 0 To Me.Mstバーコード書式.Length - 1
                    If Me.Mstバーコード項目(intI) = BarcodeItemKind.簿冊番号 Then
                        lenRangeStrNum = Me.Mstバーコード書式(intI).Length
                        Exit For
                    End If
                Next
                Dim strNum As String = Me.GetString(datVoter("簿冊番号")).Trim.PadLeft(lenRangeStrNum, "0"c)
                If bolAdd Then
                    strListNumber = String.Concat(strListNumber, strConnect, strNum)
                Else
                    strListNumber = strNum
                End If
                bolAdd = True
            End If

            If (Not AppGlobal.System.AcceptTextPage Is Nothing) Then
                '頁番号を含む

                Dim lenRangeStrNum As Integer = 0  '頁番号の絞込み桁数
                For intI As Integer = 0 To Me.Mstバーコード書式.Length - 1
                    If Me.Mstバーコード項目(intI) = BarcodeItemKind.頁番号 Then
                        lenRangeStrNum = Me.Mstバーコード書式(intI).Length
                        Exit For
                    End If
                Next

                Dim strNum As String = Me.GetString(datVoter("頁番号")).Trim.PadLeft(lenRangeStrNum, "0"c)
                If bolAdd Then
                    strListNumber = String.Concat(strListNumber, strConnect, strNum)
                Else
                    strListNumber = strNum
                End If
                bolAdd = True
            End If

            If (Not AppGlobal.System.AcceptTextLine Is Nothing) Then
                '行番号を含む

                Dim lenRangeStrNum As Integer = 0  '行番号の絞込み桁数
                For intI As Integer = 0 To Me.Mstバーコード書式.Length - 1
                    If Me.Mstバーコード項目(intI) = BarcodeItemKind.行番号 Then
                        lenRangeStrNum = Me.Mstバーコード書式(intI).Length
                        Exit For
                    End If
                Next

                Dim strNum As String = Me.GetString(datVoter("行番号")).Trim.PadLeft(lenRangeStrNum, "0"c)
                If bolAdd Then
                    strListNumber = String.Concat(strListNumber, strConnect, strNum)
                Else
                    strListNumber = strNum
                End If

            End If

        Catch ex As Exception
            ' Any failure, such as a missing column or unloaded layout, shows an error box and
            ' returns "", discarding any parts already built.
            MyBase.ShowErrorBox(AppGlobal.User, "名簿番号の情報取得中にエラーが発生しました。", ex)
            bolOK = False
        End Try

        If (bolOK = True) Then
            Return strListNumber
        End If

        Return String.Empty

    End Function

End Class
