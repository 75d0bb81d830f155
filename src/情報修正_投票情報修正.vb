' Holds the fields, controls and constructors of a form that edits an elector's voting records,
' either after a search over the key fields kept here or for a person already fixed by the calling
' form. Option Compare Text makes =, <> and Like string comparisons in this file case-insensitive
' by text sort order. Both constructors end in the three-argument one. It decides the mode by
' checking that all three keys differ from their minimum-value or empty sentinels, stores the
' keys, clears VoteInfo, starts the result at Cancel and sets the return button's caption to match
' the mode.
Option Compare Text

Partial Public Class 情報修正_投票情報修正
    Inherits Mirenia.情報修正_Basis


    '---------------------------------------------------------------------------
    '   情報修正＞投票情報修正
    '
    '　機能：
    '   １．個人照会結果のリストから個人を選択し、その選択した個人と連動して
    '       投票者情報の変更を行う
    '   ※個人照会は行わず、投票情報の検索をして、その結果のリストから変更
    '---------------------------------------------------------------------------

#Region "  フォーム変数の宣言  "

    '--------------------------------------
    'クラス内で使われる定数を宣言する
    '--------------------------------------
    Private PERSONAL_BORDER_WIDTH_S As Integer = 5

    'フォームリサイズ時のGridコントロール
    Public p_strGridKoumoku() As String = New String() {"受付区分", "投票状態", "投票事由", "名簿対照処理日時", _
                        "名簿対照処理端末", "投票日", "投票方法", "投票結果", "投票場所", "投票処理日時", _
                        "投票処理端末", "請求日", "請求方法", "請求者区分", "交付日", "交付方法", "交付場所", _
                        "交付処理日時", "交付処理端末", "受理日", "受理方法", "受理結果", "受理場所", _
                        "受理処理日時", "受理処理端末", "不在証明発行", "投票立会人1", "投票立会人2", _
                        "代理事由", "代理補助者氏名1", "代理補助者氏名2", "返票事由", "返票受付日", "返票受付場所", _
                        "返票受付処理日時", "返票受付処理端末", "拒否理由", "施設番号", "不在交付一括処理ID", _
                        "不在受理一括処理ID", "不在返票一括処理ID", "カウンタ", "滞在地転送先 〒", "滞在地転送先　住所1", "滞在地転送先　住所2"}

#End Region


    '--------------------------------------
    'クラス内でのみ使われる変数を宣言する
    '--------------------------------------
    '最初のフォーカス項目
    Private p_iActiveFocus As Integer = 0

    'このフォームで使用する情報関連の変数を宣言する

    Private mstrKeyPollsCode As String = String.Empty   '投票所（キー情報）
    ''' <summary>
    ''' Together with mstrKeyPollsCode, these hold the search key values, and each starts as an
    ''' empty string.
    ''' </summary>
    Private mstrKeyBookNum As String = String.Empty     '冊（キー情報）
    Private mstrKeyPageNum As String = String.Empty     '頁（キー情報）
    Private mstrKeyLineNum As String = String.Empty     '行（キー情報）
    Private mstrKeySexCode As String = String.Empty     '男女（キー情報）
    Private mstrKeyExeDayID As String = String.Empty    '執行日ID（キー情報）
    Private mstrKeyNameKana As String = String.Empty    '氏名（キー情報）
    Private mstrKeyBirthday As String = String.Empty    '生年月日（キー情報）

    Private USE_POLLS_CODE() As String = {"02"}
    Private USE_WINDOW_CODE() As String = {"01", "11", "12", "13", "14", "15", "16", "51", "52", "53", "54"}
    'サーチのラベルと値を格納
    Private mstrLblPollsName As String = String.Empty
    ''' <summary>
    ''' The text for each result label is kept in its own string next to the label controls, and
    ''' each starts empty.
    ''' </summary>
    Private mstrLblNameKanji As String = String.Empty
    Private mstrLblAge As String = String.Empty
    Private mstrLblLblSex As String = String.Empty
    Private mstrLblAddress1 As String = String.Empty
    Private mstrLblAddress2 As String = String.Empty

    ''' <summary>
    ''' mbinput starts True while bBtnReSearchEnableFlg starts False, so the two flags begin in
    ''' opposite states.
    ''' </summary>
    Private mbinput As Boolean = True
    Private bBtnReSearchEnableFlg As Boolean = False

    Private mCurrentSearchCondSql As String = String.Empty
    ''' <summary>
    ''' The three lists are created at declaration, so they are not Nothing when the form is
    ''' constructed and can be added to or cleared without a null check.
    ''' </summary>
    Private numList執行日 As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)
    Private numList選挙ID As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)
    Private numList処理ID As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)

    Public VoteFlg As Boolean = False                   '選挙一覧に投票区分が混在する場合の投票場所修正フラグ
    ''' <summary>
    ''' Integer.MinValue and Date.MinValue mark these three members as not yet holding a value, the
    ''' same sentinel style the constructors use for their keys.
    ''' </summary>
    Public NoVote選挙ID As Integer = Integer.MinValue   '選挙一覧に投票区分が混在する場合の選挙ID（投票区分が存在しない時に保持）
    Public NoVote執行日 As Date = Date.MinValue         '選挙一覧に投票区分が混在する場合の執行日（投票区分が存在しない時に保持）
    Public NoVote処理ID As Integer = Integer.MinValue   '選挙一覧に投票区分が混在する場合の選挙ID（投票区分が存在しない時に保持）

    '削除された投票情報があればフラグを立てる
    Private mDelFlg As Boolean = False

#Region "  テキストボックスの値を保持するための変数  "

#End Region

#Region "  コントロール  "

    Public WithEvents LblSex As System.Windows.Forms.Label
    Protected WithEvents LblHSex As System.Windows.Forms.Label
    Public WithEvents LblAge As System.Windows.Forms.Label
    Protected WithEvents LblHAge As System.Windows.Forms.Label
    Protected WithEvents LblHAddress As System.Windows.Forms.Label
    Protected WithEvents LblHBirthday As System.Windows.Forms.Label
    Protected WithEvents BtnReBtnSearch As Mirenia.ControlBasisButton
    Protected WithEvents BtnConditionClearness As Mirenia.ControlBasisButton
    Protected WithEvents LblElectionList As System.Windows.Forms.Label
    Protected WithEvents LblIcoBookNum As System.Windows.Forms.Label
    Protected WithEvents LblPollsCode As System.Windows.Forms.Label
    Protected WithEvents TxtSexCode As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents LblSexCode As System.Windows.Forms.Label
    Protected WithEvents LblHPollsName As System.Windows.Forms.Label
    Protected WithEvents TxtExeDayID As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents LblExeDayID As System.Windows.Forms.Label
    Protected WithEvents PnlPolls As Mirenia.CustomPanel
    Protected WithEvents TxtLineNum As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents TxtPageNum As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents TxtBookNum As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents LblLineNum As System.Windows.Forms.Label
    Protected WithEvents LblPageNum As System.Windows.Forms.Label
    Protected WithEvents LblBookNum As System.Windows.Forms.Label
    Protected WithEvents TxtPollsCode As Mirenia.ControlBasisTextboxCodeOnly
    Protected WithEvents LblIcoPollsCode As System.Windows.Forms.Label
    Protected WithEvents PnlPersonal As Mirenia.CustomPanel
    Protected WithEvents LblHNameKanji As System.Windows.Forms.Label
    Protected WithEvents LblHNameKana As System.Windows.Forms.Label
    Protected WithEvents BtnUpdate As Mirenia.ControlBasisButton
    Protected WithEvents BtnReturn As Mirenia.ControlBasisButton
    Public WithEvents LblPollsName As System.Windows.Forms.Label
    Public WithEvents LblNameKanji As System.Windows.Forms.Label
    Public WithEvents LblAddress1 As System.Windows.Forms.Label
    Public WithEvents LblAddress2 As System.Windows.Forms.Label
    Protected WithEvents BtnSearch As Mirenia.ControlBasisButton
    Public WithEvents lblElectionName As System.Windows.Forms.Label
    Protected WithEvents BtnCopy As Mirenia.ControlBasisButton

#End Region

    ''' <summary>メニューから開く（個人を特定しない検索モード）</summary>
    Public Sub New()
        ' Passing Long.MinValue, an empty list code and Date.MinValue makes every term of the mode
        ' test False, so a form opened this way is in search mode with no person fixed.
        Me.New(Long.MinValue, String.Empty, Date.MinValue)
    End Sub

    '--------------------------------------
    '　第11.17　関数名：情報修正_投票情報修正
    '　機能　　　　　　：コンストラクタ
    '　備考　　　　　　：個人情報の氏名キーが設定されていいる場合は親フォームと連動して呼ばれる
    '--------------------------------------
    Public Sub New(ByRef lngKeyPerson As Long, ByRef strKeyList As String, ByRef datKeyExecute As Date)

        'この呼び出しは、Windowsフォーム デザイナで必要です。
        InitializeComponent()
        'InitializeComponent() 呼び出しの後で初期化を追加します。

        '呼び出し方によって変わるので再取得する
        '個人選択で呼ばれたかの判定をフラグに持つ
        mIsPersonFix = Not (lngKeyPerson = Long.MinValue) And strKeyList.Length > 0 And Not (datKeyExecute = Date.MinValue)
        ' Worked case: person number 1234, list code "01" and any date other than Date.MinValue
        ' give True And True And True, so the form is person-fixed; with an empty list code its
        ' Length of 0 makes the whole test False. The keys are stored in either mode, so in search
        ' mode they keep the sentinel values.
        mKeyPersonNumber = lngKeyPerson
        mKeyListKindCode = strKeyList
        mKeyExecuteDay = datKeyExecute

        ' Starting with VoteInfo as Nothing means no voting record is loaded when the form opens.
        VoteInfo = Nothing


        ' The dialog result starts as Cancel, so the form reports no update unless mUpdated is
        ' changed after construction.
        mUpdated = System.Windows.Forms.DialogResult.Cancel


        'BtnReturnのテキストを設定する
        If mIsPersonFix Then
            ' Caption used when the form is tied to a person chosen by the caller.
            BtnReturn.Text = RETURN_BUTTON_TEXT_FIX
        Else
            ' Caption used when the form is opened in search mode.
            BtnReturn.Text = RETURN_BUTTON_TEXT_SEARCH
        End If

    End Sub

End Class
