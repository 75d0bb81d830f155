' A modal picker form looks up postal data in the KEN_add table, either from a postal code to
' addresses or from an address to postal codes. It writes the user's chosen row back into text
' boxes the caller supplies. The constructor picks the search direction from which result boxes
' are non-null. Form_Load shows the key and locks the form, and Form_Shown builds and runs the
' SQL, fills LstSelect and unlocks the form. BtnSelect_Click then cuts the chosen line apart by
' fixed character offsets, so the line layout built in Form_Shown and the offsets used there must
' stay in step.
Option Compare Text
Option Strict Off

Public Class 郵便番号検索
    Inherits Mirenia.FormBasis

#Region " メンバー宣言 "
    ' 郵便番号記載内のハイフン
    Private Const ZIP_HYPHEN As String = "－"

    '==================================================
    '== 検索クリティカルデータ
    Private mKeyData As String
    '== 検索データのタイプ
    Private mKeyDataKind As KeyDataKind
    '== 検索データタイプ列挙
    Protected Enum KeyDataKind
        ''' <summary>
        ''' NONE means no search is run: Form_Load disables the list and the select button, and
        ''' BtnSelect_Click and the double-click handler return at once.
        ''' </summary>
        NONE = 0                '== 検索なし
        ZIP                     '== 郵便番号から住所を検索
        ADD                     '== 住所から郵便番号を検索
    End Enum
    '=================================================

    '== 結果格納先
    Private mResultRef1 As ControlBasisTextbox
    ''' <summary>
    ''' Only the second constructor fills Ref3 and Ref4; the first leaves them Nothing, and code
    ''' that uses them runs only when mZipUpdate is True, which only the second constructor sets.
    ''' </summary>
    Private mResultRef2 As ControlBasisTextbox
    Private mResultRef3 As ControlBasisTextbox
    Private mResultRef4 As ControlBasisTextbox

    ' 郵便番号、都道府県名、自治体名を取得(True:有効(旧郵便番号有)、False:無効)
    Private mZipUpdate As Boolean = False
#End Region

#Region " Protected フィールド宣言 "
#End Region

#Region " Private フィールド宣言 "
#End Region

#Region " コンストラクタ "

    ' コンストラクタ - パターン1
    Public Sub New(ByRef strKey As String, ByRef txtResultRef1 As ControlBasisTextbox, _
      ByRef txtResultRef2 As ControlBasisTextbox, ByRef btnColorRef As ControlBasisButton, ByRef txtColorRef As ControlBasisTextbox)
        '== フォームコンポーネントの初期化を行う
        InitializeComponent()

        '== 結果格納先
        mResultRef1 = txtResultRef1
        mResultRef2 = txtResultRef2

        '== 検索データのタイプをあらかじめ決定
        mKeyDataKind = KeyDataKind.NONE      '= 初期値
        ' The key and which result boxes were passed decide the mode: Ref1 alone gives ZIP, Ref1
        ' and Ref2 give ADD, and a Nothing key or Nothing Ref1 leaves NONE, so the form opens with
        ' nothing to choose.
        mKeyData = strKey                    '= 初期値
        If (mKeyData IsNot Nothing) Then
            If ((mResultRef1 IsNot Nothing) And (mResultRef2 Is Nothing)) Then
                '= Result1のみが存在する場合は「郵便番号コード」を表す
                mKeyDataKind = KeyDataKind.ZIP
            ElseIf ((mResultRef1 IsNot Nothing) And (mResultRef2 IsNot Nothing)) Then
                '= Result1とResult2の両方が存在する場合は「郵便住所」を表す
                mKeyDataKind = KeyDataKind.ADD
            End If
        End If

        '== 色設定(ボタン)
        If ((btnColorRef Is Nothing) = False) Then
            '= ボタンの色設定
            BtnSelect.BackColor = btnColorRef.BackColor
            ' The sample button's normal and focus colours are copied onto both buttons; passing
            ' Nothing keeps the designer colours.
            BtnSelect.BackFocus = btnColorRef.BackFocus
            BtnSelect.ForeColor = btnColorRef.ForeColor
            BtnSelect.ForeFocusColor = btnColorRef.ForeFocusColor
            BtnCancel.BackColor = btnColorRef.BackColor
            BtnCancel.BackFocus = btnColorRef.BackFocus
            BtnCancel.ForeColor = btnColorRef.ForeColor
            BtnCancel.ForeFocusColor = btnColorRef.ForeFocusColor
        End If

        '== 色設定(テキスト)
        If ((txtColorRef Is Nothing) = False) Then
            '= テキストの色設定
            LstSelect.BackColor = txtColorRef.BackColor                 ' バック色
            ' The sample text box's four colours are applied to the list so it matches the
            ' caller's input fields.
            LstSelect.ForeColor = txtColorRef.ForeColor                 ' フォア色
            LstSelect.BackFocusColor = txtColorRef.BackFocusColor       ' フォーカスバック色
            LstSelect.ForeFocusColor = txtColorRef.ForeFocusColor       ' フォーカスフォア色
        End If
    End Sub

    ' コンストラクタ - パターン2
    Public Sub New(ByRef strKey As String, ByRef txtResultRef1 As ControlBasisTextbox, _
      ByRef txtResultRef2 As ControlBasisTextbox, ByRef txtResultRef3 As ControlBasisTextboxNumberOnly, _
      ByRef txtResultRef4 As ControlBasisTextboxNumberOnly, ByRef btnColorRef As ControlBasisButton, ByRef txtColorRef As ControlBasisTextbox)
        '== フォームコンポーネントの初期化を行う
        InitializeComponent()

        '== 結果格納先
        mResultRef1 = txtResultRef1
        mResultRef2 = txtResultRef2
        mResultRef3 = txtResultRef3
        mResultRef4 = txtResultRef4

        '== 検索データのタイプをあらかじめ決定
        mKeyDataKind = KeyDataKind.NONE     '= 初期値
        ' The same mode rule as the first constructor applies, but this form also lays out and
        ' returns the code halves through Ref3 and Ref4.
        mZipUpdate = True                   '= 初期値
        mKeyData = strKey
        If (mKeyData IsNot Nothing) Then
            If ((mResultRef1 IsNot Nothing) And (mResultRef2 Is Nothing)) Then
                '= Result1のみが存在する場合は「郵便番号コード」を表す
                mKeyDataKind = KeyDataKind.ZIP
            ElseIf ((mResultRef1 IsNot Nothing) And (mResultRef2 IsNot Nothing)) Then
                '= Result1とResult2の両方が存在する場合は「郵便住所」を表す
                mKeyDataKind = KeyDataKind.ADD
            End If
        End If

        '== 色設定(ボタン)
        If ((btnColorRef Is Nothing) = False) Then
            '= ボタンの色設定
            BtnSelect.BackColor = btnColorRef.BackColor
            BtnSelect.BackFocus = btnColorRef.BackFocus
            BtnSelect.ForeColor = btnColorRef.ForeColor
            BtnSelect.ForeFocusColor = btnColorRef.ForeFocusColor
            BtnCancel.BackColor = btnColorRef.BackColor
            BtnCancel.BackFocus = btnColorRef.BackFocus
            BtnCancel.ForeColor = btnColorRef.ForeColor
            BtnCancel.ForeFocusColor = btnColorRef.ForeFocusColor
        End If

        '== 色設定(テキスト)
        If ((txtColorRef Is Nothing) = False) Then
            '= テキストの色設定
            LstSelect.BackColor = txtColorRef.BackColor                 ' バック色
            LstSelect.ForeColor = txtColorRef.ForeColor                 ' フォア色
            LstSelect.BackFocusColor = txtColorRef.BackFocusColor       ' フォーカスバック色
            LstSelect.ForeFocusColor = txtColorRef.ForeFocusColor       ' フォーカスフォア色
        End If
    End Sub

#End Region

#Region " Private メソッド "
    ' 住所から市区町村名を取得する
    Private Function getCityName(ByRef strAddress As String, ByRef strCity As String, ByRef strOther As String) As Boolean
        ' Both outputs first receive the whole input, so on any False return the caller still gets
        ' the untrimmed address back as the remainder.
        strCity = strAddress
        strOther = strAddress
        If (strAddress Is Nothing) Then
            Return False
        End If

        Dim strWork As String = strAddress.Trim
        ' A trimmed address under two characters can't hold a name plus a suffix after index 0, so
        ' it fails at once.
        If (strWork.Length < 2) Then
            Return False
        End If

        Dim intPos As Integer
        Dim chrKey As Char
        intPos = Integer.MinValue
        ' Suffixes are tried in the order 区, 市, 町, 村 and the first one found wins, searching from
        ' index 1 so a leading character is never taken as the suffix. For 横浜市中区本町, 区 is found at
        ' index 4, giving city 横浜市中区 and remainder 本町. For 札幌市, 区 is absent and 市 at index 2 gives
        ' city 札幌市 and an empty remainder.
        For intLoop As Integer = 0 To 3
            Select Case intLoop
                Case 0
                    chrKey = "区"c
                Case 1
                    chrKey = "市"c
                Case 2
                    chrKey = "町"c
                Case Else
                    chrKey = "村"c
            End Select
            intPos = strWork.IndexOf(chrKey, 1)
            If (intPos >= 1) Then
                strCity = strWork.Substring(0, intPos + 1)
                strOther = strWork.Substring(intPos + 1)
                Return True
            End If
        Next
        Return False
    End Function

    ' 住所から都道府県名を取得する
    Private Function getPrefectureName(ByRef strAddress As String, ByRef strPrefecture As String, ByRef strOther As String) As Boolean
        ' On failure both outputs hold the untrimmed input. On success the remainder comes from
        ' the trimmed text, so the caller can pass the same variable for address and remainder.
        strPrefecture = strAddress
        strOther = strAddress
        If (strAddress Is Nothing) Then
            Return False
        End If

        Dim strWork As String = strAddress.Trim
        If (strWork.Length < 3) Then
            Return False
        End If

        Dim intPos As Integer
        Dim strName As String = Nothing
        intPos = Integer.MinValue
        For intLoop As Integer = 0 To 3
            Select Case intLoop
                Case 0
                    ' Four fixed names must begin the address; any other prefecture is found only
                    ' by the 県 rule below.
                    strName = "北海道"
                Case 1
                    strName = "東京都"
                Case 2
                    strName = "京都府"
                Case Else
                    strName = "大阪府"
            End Select
            intPos = strWork.IndexOf(strName)
            If (intPos = 0) Then
                strPrefecture = strName
                strOther = strWork.Substring(strName.Length)
                Return True
            End If
        Next

        ' The search starts at index 2 and accepts 県 only at index 2 or 3, meaning a two- or
        ' three-character name plus 県. For 神奈川県横浜市, 県 sits at index 3, giving 神奈川県 and remainder
        ' 横浜市.
        intPos = strWork.IndexOf("県"c, 2)
        If ((intPos = 2) Or (intPos = 3)) Then
            strPrefecture = strWork.Substring(0, intPos + 1)
            strOther = strWork.Substring(intPos + 1)
            Return True
        End If
        Return False
    End Function
#End Region

#Region " Protected メソッド "
#End Region

#Region " イベント処理 "
    '------------------------------
    ' イベント - フォームクラスイベント
    '------------------------------
    ' フォームを閉じた
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '== 返し値をクリア
        mResultRef1 = Nothing
        ' References to the caller's text boxes are dropped once the form is closed.
        mResultRef2 = Nothing
        mResultRef3 = Nothing
        mResultRef4 = Nothing
    End Sub

    ' フォームのロードを開始している
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim blnEnabled As Boolean       ' 動作実行中フラグ

        '== エラーボックス初期化
        InitializeErrorBox(Me, AppGlobal.System)

        '== キーデータラベル（上部）設定
        LblKey.Text = String.Empty
        ' A 7-character key is shown as 〒 plus three digits, the full-width hyphen and four
        ' digits, for example 1234567 as 〒123－4567. A 3-character key is shown as 〒123. Any other
        ' length leaves the label empty.
        Select Case mKeyDataKind
            Case KeyDataKind.ZIP
                '- 検索データは郵便番号コード
                Select Case mKeyData.Length
                    Case 7
                        '- 郵便番号(フル桁)
                        LblKey.Text = ("〒" & mKeyData.Substring(0, 3)) & _
                          (ZIP_HYPHEN & mKeyData.Substring(3, 4))
                    Case 3
                        '- 郵便番号(前半3桁)
                        LblKey.Text = ("〒" & mKeyData)
                End Select
            Case KeyDataKind.ADD
                '- 検索データは住所
                LblKey.Text = mKeyData
        End Select

        '== リスト
        blnEnabled = (mKeyDataKind <> KeyDataKind.NONE)
        LstSelect.Items.Clear()             ' リストをクリア
        LstSelect.Enabled = blnEnabled      ' リストの使用許可設定

        '== 選択ボタン
        BtnSelect.Enabled = blnEnabled      ' 選択ボタンの使用許可設定

        '== 即座に検索を必要とする場合は画面を使用禁止にし
        '- マウスカーソルを交互表示にする
        If (mKeyDataKind <> KeyDataKind.NONE) Then
            ' Load runs before the form is visible, so the form is locked with a wait cursor here
            ' and Form_Shown runs the query after the window appears, then unlocks it.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        End If
    End Sub

    ' フォームが表示された後
    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If (mKeyDataKind = KeyDataKind.NONE) Then
            '== リスト作成を行う必要がない場合はそのまま戻る
            Exit Sub
        End If

        '== 検索開始
        Me.LstSelect.Items.Clear()                              '= リストをクリア
        Dim blnSuccess As Boolean
        Dim sql As String = String.Empty


        ' The query text is built here from mKeyDataKind and mZipUpdate, and the retry branch
        ' below rebuilds it when no rows come back.
        Select Case mKeyDataKind
            Case KeyDataKind.ZIP
                '- 検索データは郵便番号コード
                '- 先ず、現行データを探す
                If mZipUpdate = True Then
                    ' f7 and f8 are joined into one 自治体名 column, and the row loop reads it and 町域名
                    ' (plus 郵便番号 when mZipUpdate is set) by those alias names.
                    sql = "SELECT DISTINCT [f1],[f3]AS[郵便番号],([f7]+[f8])AS[自治体名],[f9]AS[町域名] FROM [KEN_add]"
                Else
                    sql = "SELECT DISTINCT [f1],([f7]+[f8])AS[自治体名],[f9]AS[町域名] FROM [KEN_add]"
                End If
                ' A key of 7 or more characters is matched exactly on f3 with no ORDER BY. A
                ' shorter key becomes a range padded to 7 characters, for example 123 gives
                ' 1230000 to 1239999, ordered by f1.
                If (mKeyData.Length >= 7) Then
                    sql &= (" WHERE [f3]=" & GetSqlStringValue(mKeyData)) & ";"
                Else
                    sql &= (" WHERE " & _
                            "[f3] " & _
                            "BETWEEN " & _
                            GetSqlStringValue(mKeyData.PadRight(7, "0"c)) & " AND " & _
                            GetSqlStringValue(mKeyData.PadRight(7, "9"c))) & _
                            " ORDER BY [f1]ASC;"
                End If
            Case KeyDataKind.ADD
                '- 検索データは住所
                '- 先ず、現行データを探す
                Dim strKey As String
                Dim strPref As String = Nothing         ' 都道府県
                Dim strCity As String = Nothing         ' 市区郡
                Dim strTown As String = Nothing         ' 町域
                Dim strADD As String = String.Empty

                ' strKey is passed as both input and remainder, so after a prefecture is
                ' recognised it holds only the rest of the address. getCityName then splits that
                ' rest into city and town, for example 東京都千代田区丸の内 into 東京都, 千代田区 and 丸の内.
                strKey = mKeyData
                If (getPrefectureName(strKey, strPref, strKey) = True) Then
                    If (strADD.Length > 0) Then
                        strADD &= " AND "
                    End If
                    strADD &= ("[f7] LIKE " & GetSqlOutWild(strPref, 0))
                End If
                If (getCityName(strKey, strCity, strTown) = True) Then
                    If (strADD.Length > 0) Then
                        strADD &= " AND "
                    End If
                    strADD &= ("[f8] LIKE " & GetSqlOutWild(strCity, -1))
                End If
                ' strTown is never Nothing here, because getCityName always assigns its outputs
                ' from a non-null input. When no city suffix is found, the whole remainder becomes
                ' the town condition.
                If (strTown.Length > 0) Then
                    If (strADD.Length > 0) Then
                        strADD &= " AND "
                    End If
                    strADD &= ("[f9] LIKE " & GetSqlOutWild(strTown, -1))
                End If
                If (strADD.Length < 1) Then
                    ' If no part of the address produced a condition, this fixed predicate keeps
                    ' the WHERE clause well formed.
                    strADD = "[ID] IS NULL"             '条件が何も決定できない場合はこの条件を利用
                End If
                sql = "SELECT DISTINCT [f3]AS[郵便番号],([f7]+[f8])AS[自治体名],[f9]AS[町域名] FROM [KEN_add]"
                sql &= (" WHERE " & strADD)
                sql &= " ORDER BY [f3] ASC;"
        End Select

        '== データの確認
        blnSuccess = True   '- 失敗しても後処理は行わないのでここでTrueをセットする
        ' The loop runs the query once, or again after the user agrees to switch to another
        ' database following a failure; every successful pass leaves through Exit Do.
        Do
            Dim i As Integer = Integer.MinValue
            Dim rsta As DataTable = Nothing
            Try
                '== 一致データを検索
                rsta = AppGlobal.DB.GetDataTable(sql)
                Dim rslt As String = String.Empty
                ' When nothing matches, the query is rebuilt from mKeyData and run once more, and
                ' the rows from that second query feed the list.
                If (rsta.Rows.Count = 0) Then
                    rsta.Dispose()
                    rsta = Nothing

                    '== 検索データタイプを再チェック
                    Select Case mKeyDataKind
                        Case KeyDataKind.ZIP
                            If mZipUpdate = True Then
                                sql = "SELECT DISTINCT [f1],[f3]AS[郵便番号],([f7]+[f8])AS[自治体名],[f9]AS[町域名] FROM [KEN_add]"
                            Else
                                sql = "SELECT DISTINCT [f1],([f7]+[f8])AS[自治体名],[f9]AS[町域名] FROM [KEN_add]"
                            End If
                            If (mKeyData.Length >= 7) Then
                                sql &= (" WHERE [f3]=" & GetSqlStringValue(mKeyData)) & ";"
                            Else
                                sql &= (" WHERE " & _
                                        "[f3] " & _
                                        "BETWEEN " & _
                                        GetSqlStringValue(mKeyData.PadRight(7, "0"c)) & " AND " & _
                                        GetSqlStringValue(mKeyData.PadRight(7, "9"c))) & _
                                        " ORDER BY [f1]ASC;"
                            End If
                            rsta = AppGlobal.DB.GetDataTable(sql)
                        Case KeyDataKind.ADD
                            '- 検索データは住所
                            Dim strKey As String
                            Dim strPref As String = Nothing         ' 都道府県
                            Dim strCity As String = Nothing         ' 市区郡
                            Dim strTown As String = Nothing         ' 町域
                            Dim strADD As String = String.Empty

                            strKey = mKeyData
                            If (getPrefectureName(strKey, strPref, strKey) = True) Then
                                If (strADD.Length > 0) Then
                                    strADD &= " AND "
                                End If
                                strADD &= ("[f7] LIKE " & GetSqlOutWild(strPref, 0))
                            End If
                            If (getCityName(strKey, strCity, strTown) = True) Then
                                If (strADD.Length > 0) Then
                                    strADD &= " AND "
                                End If
                                strADD &= ("[f8] LIKE " & GetSqlOutWild(strCity, -1))
                            End If
                            If (strTown.Length > 0) Then
                                If (strADD.Length > 0) Then
                                    ' In this second attempt the town condition is joined with OR,
                                    ' and SQL binds AND before OR. The WHERE clause becomes
                                    ' (prefecture AND city) OR town, so rows matching the town
                                    ' alone also qualify.
                                    strADD &= " OR "
                                End If
                                strADD &= ("[f9] LIKE " & GetSqlOutWild(strTown, -1))
                            End If
                            If (strADD.Length < 1) Then
                                strADD = "[ID] IS NULL"             '条件が何も決定できない場合はこの条件を利用
                            End If
                            sql = "SELECT DISTINCT [f3]AS[郵便番号],([f7]+[f8])AS[自治体名],[f9]AS[町域名] FROM [KEN_add]"
                            sql &= (" WHERE " & strADD)
                            sql &= " ORDER BY [f3] ASC;"
                            rsta = AppGlobal.DB.GetDataTable(sql)
                    End Select
                End If

                '== リスト項目に追加
                For intRow As Integer = 0 To rsta.Rows.Count - 1
                    Dim strItem As String = String.Empty
                    Select Case mKeyDataKind
                        Case KeyDataKind.ZIP
                            '- 住所
                            Dim strPref As String = Me.GetString(rsta.Rows(intRow)("自治体名"))
                            Dim strTown As String = Me.GetString(rsta.Rows(intRow)("町域名"))
                            strPref = strPref.Trim
                            strTown = strTown.Trim

                            If (strPref.Length > 0) Then
                                If (strTown.Length > 0) Then
                                    '"以下に掲載がない場合"の町域名は使用しない
                                    If strTown.IndexOf("以下に掲載") = 0 Then
                                        strTown = String.Empty
                                    Else
                                        '---------------------------------------------------------------------------------------------------------------------20140313
                                        Dim KS As Integer = strTown.IndexOf("（")
                                        If 0 <= KS Then
                                            Dim SS As Integer = strTown.IndexOf("）", KS)
                                            If 0 <= SS Then
                                                If SS = strTown.Length - 1 Then
                                                    strTown = strTown.Substring(0, KS)
                                                Else
                                                    strTown = strTown.Substring(0, KS) & strTown.Substring(SS + 1, strTown.Length - SS - 1)
                                                End If
                                            End If
                                        End If
                                        '---------------------------------------------------------------------------------------------------------------------20140313
                                    End If
                                End If
                                strItem = (strPref & strTown)
                            End If
                            '- 郵便番号
                            If mZipUpdate = True Then
                                Dim strZip As String = Me.GetString(rsta.Rows(intRow)("郵便番号"))
                                strZip = strZip.Trim
                                If (strZip.Length = 7) Then
                                    strItem = strZip.Substring(0, 3) & _
                                            ZIP_HYPHEN & _
                                            strZip.Substring(3, 4) & _
                                            "  " & _
                                            Me.GetString(rsta.Rows(intRow)("自治体名")).Trim & _
                                            Me.GetString(rsta.Rows(intRow)("町域名")).Trim
                                End If
                            End If
                        Case KeyDataKind.ADD
                            '- 郵便番号
                            Dim strZip As String = Me.GetString(rsta.Rows(intRow)("郵便番号"))
                            strZip = strZip.Trim
                            ' Rows whose trimmed code is not exactly 7 characters leave strItem
                            ' empty and are skipped below.
                            If (strZip.Length = 7) Then
                                strItem = strZip.Substring(0, 3) & _
                                        ZIP_HYPHEN & _
                                        strZip.Substring(3, 4) & _
                                        "  " & _
                                        Me.GetString(rsta.Rows(intRow)("自治体名")).Trim & _
                                        Me.GetString(rsta.Rows(intRow)("町域名")).Trim
                            End If
                    End Select

                    ' Only a line identical to the one just added is skipped, so duplicates that
                    ' are not adjacent in the result order still appear twice.
                    If ((strItem.Length > 0) And (rslt.Equals(strItem) = False)) Then
                        '== データを追加する
                        '- 但し、最後に追加したデータと同一のデータは除く
                        Me.LstSelect.Items.Add(strItem)
                        rslt = strItem
                    End If
                Next
                Exit Do
            Catch ex As Exception
                ' The failing SQL text goes to the error box along with the exception.
                ShowErrorBox(AppGlobal.User, "郵便番号の検索中にエラーが発生しました。", ex, sql)
                blnSuccess = False
                ' Only this exception type carries a database index; without one the loop can't
                ' offer a switch and simply ends.
                If (TypeOf (ex) Is MessageDialogErrorException) Then
                    i = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                If (rsta Is Nothing) = False Then
                    rsta.Dispose()
                    rsta = Nothing
                End If
            End Try
            If (blnSuccess = False) Then
                If (i = Integer.MinValue) Then
                    Exit Do
                ElseIf (SwitchAliveDatabase(i) <> DialogResult.Yes) Then
                    Exit Do
                End If
            Else
                Exit Do
            End If
            blnSuccess = True
            LstSelect.Items.Clear()
        Loop

        ' A failed search drops to NONE, which the next block uses to disable the list and select
        ' button, and which makes the button handlers ignore clicks.
        If (blnSuccess = False) Then
            '== 失敗した場合は動作設定を未設定にする
            mKeyDataKind = KeyDataKind.NONE
        End If

        If (mKeyDataKind = KeyDataKind.NONE) Then
            '== 動作設定が未設定の場合
            '- リストをクリア
            LstSelect.Items.Clear()
            '- リストの使用許可を得られておらず
            LstSelect.Enabled = False

            '- 選択ボタンの使用許可が得られていなければならない
            BtnSelect.Enabled = False
        ElseIf (LstSelect.Items.Count < 1) Then
            '== リストの項目がない場合はデフォルトエラーを表示
            Select Case mKeyDataKind
                Case KeyDataKind.ZIP
                    ShowInformationBox(Me, "指定された郵便番号に対応する住所を取得できませんでした。")
                Case KeyDataKind.ADD
                    ShowInformationBox(Me, "指定された住所に対応する郵便番号を取得できませんでした。")
            End Select
        End If

        '== マウスカーソル設定
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default

        '== コントロール使用許可を発行
        Me.Enabled = True

        '== 動作が設定されている場合
        If (mKeyDataKind <> KeyDataKind.NONE) Then
            '== リストボックスを選択
            LstSelect.SelectedIndex = -1
            LstSelect.Select()
        End If
    End Sub

    '------------------------------
    ' イベント - コントロールイベント
    '------------------------------
    ' キャンセルボタンが押下された
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        '== ウインドウを閉じる
        Me.Close()
    End Sub

    ' 選択ボタンが押下された
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        '== 動作設定が未設定の場合はそのまま無視
        If (mKeyDataKind = KeyDataKind.NONE) Then
            Exit Sub
        End If

        '== 選択項目の取得
        Dim strItem As String
        ' With nothing selected, strItem is empty and the code below prompts instead of cutting
        ' the text.
        If (LstSelect.SelectedIndex >= 0) Then
            strItem = CType(LstSelect.SelectedItem, String)
        Else
            strItem = String.Empty
        End If
        If (strItem.Length < 1) Then
            '== 選択された項目は空である
            '- 選択されていない旨のメッセージを表示して終了する
            Select Case mKeyDataKind
                Case KeyDataKind.ZIP
                    ShowInformationBox(Me, "住所を選択してください。")
                Case KeyDataKind.ADD
                    ShowInformationBox(Me, "郵便番号を選択してください。")
                Case Else
                    Exit Sub
            End Select
            Exit Sub
        End If

        ' The offsets follow the line layout built in Form_Shown. For 123－4567  東京都千代田区丸の内,
        ' Substring(0,3) gives 123, Substring(4,4) gives 4567, and Substring(8).Trim drops the two
        ' spaces and leaves the address.
        Select Case mKeyDataKind
            Case KeyDataKind.ZIP
                If mZipUpdate = True Then
                    mResultRef1.Text = strItem.Substring(3 + ZIP_HYPHEN.Length + 4).Trim       '= 住所
                    mResultRef3.Text = strItem.Substring(0, 3)                                  '= 郵便番号の前半
                    mResultRef4.Text = strItem.Substring(3 + ZIP_HYPHEN.Length, 4)             '= 郵便番号の後半
                Else
                    ' Without the code prefix, the whole line is the address.
                    mResultRef1.Text = strItem                                                  '= 住所
                End If
            Case KeyDataKind.ADD
                If mZipUpdate = True Then
                    mResultRef1.Text = strItem.Substring(3 + ZIP_HYPHEN.Length + 4).Trim       '= 住所
                    mResultRef3.Text = strItem.Substring(0, 3)                                  '= 郵便番号の前半
                    mResultRef4.Text = strItem.Substring(3 + ZIP_HYPHEN.Length, 4)             '= 郵便番号の後半
                Else
                    ' In two-box ADD mode only the code halves are returned, into Ref1 and Ref2,
                    ' and the address part of the line is discarded.
                    mResultRef1.Text = strItem.Substring(0, 3)                                  '= 郵便番号の前半
                    mResultRef2.Text = strItem.Substring(3 + ZIP_HYPHEN.Length, 4)             '= 郵便番号の後半
                End If
        End Select

        '== ウインドウを閉じる
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking goes through the select button's click, so it gets the same empty-selection
    ''' prompt and the same write-back-and-close path.
    ''' </summary>
    Private Sub LstSelect_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstSelect.DoubleClick
        '== 動作設定が未設定の場合はそのまま無視
        If (mKeyDataKind = KeyDataKind.NONE) Then
            Exit Sub
        End If

        '== 選択ボタンクリックイベントをコール
        BtnSelect.PerformClick()
    End Sub
#End Region

End Class
