' Lets a user view and change the reception-screen settings held in AppGlobal.System through a
' two-column grid. Form_Load creates mTargets and disables the form. Form_Shown then calls
' showSetting, which picks the rows for the user's role and the voting mode, builds one typed edit
' cell per row and stores that cell in the row's TargetInformation, keeping mTargets in grid-row
' order. The cell-event handlers find the setting being edited by matching the current cell
' against those stored cells. BtnUpdate_Click runs getInput to copy and validate every cell into
' pending settings, saves them through SaveSettingAccept, then closes the application.
Option Compare Text
Partial Public Class 受付画面制御設定
    Inherits Mirenia.設定_Basis

#Region "定数宣言"
    ''' <summary>
    ''' Row IDs 0–5 for the roster-number notation texts. Each Target enum uses its own number range
    ''' (0–5, 100–137, 500–501, 1000–1013, 2000–2002), so getInput and showSetting can run one
    ''' Select Case per enum on the same ID and at most one of them matches. A new member must stay
    ''' inside its enum's range.
    ''' </summary>
    Private Enum TargetTormedex
        AcceptTextVote = 0                      '受付画面での投票区コード表記
        AcceptTextBook = 1                      '受付画面での簿冊番号表記
        AcceptTextPage = 2                      '受付画面での頁番号表記
        AcceptTextLine = 3                      '受付画面での行番号表記
        AcceptTextSex = 4                       '受付画面での性別コード表記
        AcceptTextElect = 5                     '受付画面での執行日ID表記
    End Enum

    ''' <summary>
    ''' Row IDs 500 and 501, listed only for administrators. After its main loop, getInput checks
    ''' them against the TargetTormedex rows. The execute-day field may not be used when all six
    ''' notations are set, and it needs its own notation text when it is used.
    ''' </summary>
    Private Enum TargetCommonForAdministrator
        AcceptExecuteDay = 500                  '受付画面で執行日入力欄を使用する
        AcceptTextExecuteDay = 501              '受付画面の執行日入力欄の表記
    End Enum

    ''' <summary>
    ''' Row IDs 100–137, listed for users whose IsMaster is true. The on-screen order comes from
    ''' TARGETINFO_COMMON, not from these values, so 126 appears after 131 in the grid.
    ''' </summary>
    Private Enum TargetCommon
        AcceptClear = 100                       '受付画面でカナ氏名クリアを使用する
        AcceptSearchMax = 101                   '受付画面の検索結果最大値
        AcceptKanaText = 102                    '受付画面のカナ氏名表記
        AcceptNeedDeputy = 103                  '受付画面での代理補助者入力をオンにする
        AcceptNeedWitness = 104                 '受付画面での投票立会人入力をオンにする
        AcceptHistoryCount = 105                '受付画面での受付処理した人の一覧表示人数　0以下で機能未使用
        AcceptSoundKind = 106                   '受付時の効果音種別
        AcceptSoundPath = 107                   '受付時の効果音ファイルパス
        AcceptLevelDayChange = 108              '受付日の変更を可能にするユーザーグループ　選択肢の下側の方が権限が高い
        AcceptClearAttention = 109              '受付を行わないまま画面クリアする場合に注意メッセージを表示する
        AcceptShowMessage = 110                 '受付時の実行確認メッセージを表示する
        AcceptShowDayAttention = 111            '受付時の処理日以外の日付登録実行確認メッセージを表示する 
        AcceptVotePrintEnabled = 112            '受付画面で投票録ボタンを使用可能にするユーザーグループ　選択肢の下側の方が権限が高い
        AcceptWideButtonEnabled = 113           '受付画面の選挙情報表示拡張ボタンを使用可能にする
        AcceptFamlyCodeUse = 114                '受付画面での世帯情報ボタンをオンにする
        AcceptTransMessage = 115                '受付時に新住所地（候補）の人が検索されたら、注意メッセージを表示する
        AcceptTransDate = 116                   '新住所地候補者に対して注意メッセージを表示させる転出日
        AcceptTicket = 117                      '受付画面での入場券再発行ボタンを使用する
        AcceptUseBackground = 118               '受付画面での背景画面を使用する
        AcceptUseFocusKey = 119                 '受付画面でのフォーカス移動に使用するキー
        AcceptShowPollingPlace = 120            '投票受付画面で投票所名を表示する
        AcceptShowTownName = 121                '受付画面に町丁目名を表示する
        AcceptAfterMsg = 122                    '受付後にメッセージ設定で設定された確認メッセージの表示、音の再生、画面フラッシュを行う
        UseFamilyBarcode = 123                  '入場券返戻登録（世帯）で世帯コードのバーコード検索をする
        UseTerminalRestriction = 124            '端末毎に管轄区設定をオンにする
        AcceptUseConditionKanjisimei = 125      '受付画面で漢字氏名・性別検索機能を使用する 
        ShowPersonNumberBefore = 126            '受付画面で宛名番号検索をする
        AcceptUseNameTextFit = 127              '受付画面の漢字氏名をコントロール内に収めて表示する
        AcceptShowSingle = 128                  '一括交付の検索時に個別修正画面を表示する
        PersonalColorM = 129                    '受付画面で性別に応じて用いる色(男性)
        PersonalColorF = 130                    '受付画面で性別に応じて用いる色(女性)
        AcceptSearchAddress = 131               '入場券再発行画面で住所検索機能を使用する
        AcceptDeputyByList = 132                '代理補助者は一覧で登録出来るようにする
        AbsenceLapseImmediately = 133           '不在者投票で執行日までに失権している人を受付しないようにする
        AcceptDeputySetCommon = 134             '一般票で投票した選挙人でも代理情報登録画面で代理情報を登録出来るようにする
        AcceptMovedNoneMessage = 135            '受付画面で転出で受付不可な選挙がある人が検索された場合、注意メッセージを表示する
        AcceptConfirmDeputy = 136               '受付画面で代理票の受付をする時に、代理補助者の登録確認を行う
        AcceptShowOfficialAddress = 137         '受付画面で通称住所と公称住所を切り替え表示する
    End Enum

    ''' <summary>
    ''' Row IDs 1000–1013, listed only when AppGlobal.System.SystemBefore is true; no member takes
    ''' 1003. VoteNumRate here and VoteNumRate in TargetToday write the same SystemSetting property,
    ''' which works because showSetting never lists the two enums together.
    ''' </summary>
    Private Enum TargetBefore
        AcceptUnitAction = 1000                 '受付端末ごとの動作設定を使用する
        PrintOathButtonBefore = 1001            '期日前投票受付画面に宣誓書印刷ボタンを表示する
        PrintOathButtonAbsent = 1002            '不在者投票　直接投票受付画面に宣誓書印刷ボタンを表示する
        AcceptBefAgeBefore = 1004               '受付時に満年齢未満かつ、執行日翌日までに満年齢を迎える有権者の期日前投票の受付を可能にする
        AcceptAftAgeAbsent = 1005               '不在者投票の投票所受付をオンにする
        BeforeShiftAbsence = 1006               '期日前投票受付画面で不在直接投票該当者を検索した場合にユーザー権限に関わらず不在者投票投票所受付画面に遷移する
        CheckRegisterdDate = 1007               '期日前投票受付時、選挙人台帳の登録日が受付日より前であることをチェックする
        AbsenceSailorNotUseDoc = 1008           '船員投票交付画面で送付書印刷を無効にする
        AcceptVoteReason45Message = 1009        '受付画面で４号事由または５号事由で受付する場合、実行確認メッセージを表示する
        DefaultRequest = 1010                   '不在者投票　施設交付画面　請求方法の初期値
        DefaultDelivery = 1011                  '不在者投票　施設交付画面　交付方法の初期値
        VoteNumRate = 1012                      '期日前投票受付画面のF6キーは次の設定で運用する
        HasYubinDeliveryEnd = 1013              '不在者投票　郵便交付を執行日の4日前で締め切る
    End Enum

    ''' <summary>
    ''' Row IDs 2000–2002, listed only when SystemBefore is false; showSetting also hides UseVoteSum
    ''' on SERVER terminals.
    ''' </summary>
    Private Enum TargetToday
        AcceptExecuteUseDefault = 2000          '受付画面の受付日の規定値を執行日にする
        UseVoteSum = 2001                       '投票状況集計ボタンを使用する
        VoteNumRate = 2002                      '投票受付画面のF6キーは次の設定で運用する
    End Enum

#Region "選択項目 Itemの小区分は常に設定名称（省略不可）"
    ''' <summary>
    ''' The Item enums feed combo lists through getMasterTable, which shows each member name as the
    ''' item text and stores the numeric value, as a string, as the code. Renaming a member changes
    ''' what the user sees, and changing a value changes what is saved. getInput turns the chosen
    ''' value of this enum into the two focus flags AcceptUseTabFocus and AcceptUseEnterFocus.
    ''' </summary>
    Private Enum ItemKeyKind
        Enterキー = 13
        Tabキー = 9
    End Enum

    ''' <summary>
    ''' getInput casts the values 0 and 1 straight to VoteViewKind, so the member order must match
    ''' that type.
    ''' </summary>
    Private Enum ItemVoteViewKind
        投票率      '[0]
        投票数更新  '[1]
    End Enum

    ''' <summary>
    ''' Saved by casting the chosen value to AcceptClearKind, so the numbers 1 and 2 must stay in
    ''' line with that type.
    ''' </summary>
    Private Enum ItemAcceptClear
        カナ氏名クリア = 1
        生年月日クリア = 2
    End Enum

    ''' <summary>
    ''' Cast to AcceptKanaTextKind on save; the implicit values 0 and 1 follow member order.
    ''' </summary>
    Private Enum ItemAcceptKana
        半角カナ    '[0]
        ひらがな    '[1]
    End Enum

    ''' <summary>
    ''' Each code is the execute-day kind in the thousands plus a digit count in the remainder, and
    ''' 0 means not used. getInput splits a code that way and showSetting adds the parts back, so a
    ''' new member has to follow the same layout.
    ''' </summary>
    Private Enum ItemAcceptExecuteDayKind
        使用しない = 0
        西暦数値8桁 = 1008      '[1008]
        西暦数値6桁 = 1006      '[1006]
        和暦数値7桁 = 2007      '[2007]
        和暦数値6桁 = 2006      '[2006]
    End Enum

    ''' <summary>
    ''' Cast to SoundKind on save. 255 is the one value for which getInput demands a non-empty sound
    ''' file path.
    ''' </summary>
    Private Enum ItemSoundKind
        再生なし = 0
        PCブザー音 = 1
        ビープ音 = 10
        警告メッセージの音 = 11
        情報メッセージの音 = 12
        システムエラーの音 = 13
        問い合わせメッセージの音 = 14
        ユーザー指定 = 255
    End Enum
#End Region

    '小分類表示制御用クラス
    Private Class TargetInformation
        ''' <summary>
        ''' Ties one listed setting to its grid row. mID is the Target enum value that getInput and
        ''' showSetting switch on, mText is the label shown in the name column, and mEditCell is the
        ''' value-column cell that showSetting builds for it.
        ''' </summary>
        Private mID As Integer
        Private mText As String
        Private mEditCell As DataGridViewCell

        ''' <summary>
        ''' EditCell starts as Nothing and stays so until showSetting assigns a cell; every
        ''' EditValue property returns a default while it is Nothing.
        ''' </summary>
        Public Sub New(ByRef strText As String, ByVal intID As Integer)
            mID = intID
            mText = strText
            mEditCell = Nothing
        End Sub

        Public ReadOnly Property ID() As Integer
            Get
                Return mID
            End Get
        End Property
        Public ReadOnly Property Text() As String
            Get
                Return mText
            End Get
        End Property
        ''' <summary>
        ''' The TARGETINFO arrays are fields of the form, so the same objects are reused each time
        ''' showSetting runs, and this cell is replaced on each rebuild. The handlers compare it
        ''' against DgvAccept.CurrentCell to find which setting is being edited.
        ''' </summary>
        Public Property EditCell() As DataGridViewCell
            Get
                Return mEditCell
            End Get
            Set(ByVal value As DataGridViewCell)
                mEditCell = value
            End Set
        End Property
        ''' <summary>
        ''' Yields False when there is no cell or the cell's ValueType is not Boolean, so reading a
        ''' text or combo row through this property gives False instead of throwing.
        ''' createEditCellCheckBox sets ValueType to Boolean so that checkbox rows pass this test.
        ''' </summary>
        Public ReadOnly Property EditValueBoolean() As Boolean
            Get
                If mEditCell Is Nothing Then Return False
                If Not mEditCell.ValueType Is GetType(Boolean) Then Return False
                Return CBool(mEditCell.Value)
            End Get
        End Property
        ''' <summary>
        ''' Reads the chosen color only from a ControlEditDataGridColorButtonCell; any other cell,
        ''' or no cell, yields Color.Empty.
        ''' </summary>
        Public ReadOnly Property EditValueColor() As System.Drawing.Color
            Get
                If Not mEditCell Is Nothing Then
                    If TypeOf mEditCell Is ControlEditDataGridColorButtonCell Then
                        Return CType(mEditCell, ControlEditDataGridColorButtonCell).Color
                    End If
                End If
                Return Color.Empty
            End Get
        End Property
        ''' <summary>
        ''' Integer.MinValue is the sentinel for a value that could not be parsed, and getInput
        ''' compares against it to decide whether a required choice was made. For example, a cell
        ''' holding "20" gives 20, and text that TryParseInteger rejects gives Integer.MinValue.
        ''' </summary>
        Public ReadOnly Property EditValueInteger() As Integer
            Get
                Dim intOut As Integer = Integer.MinValue
                If Not AppGlobal.Format.TryParseInteger(EditValueString, intOut) Then intOut = Integer.MinValue
                Return intOut
            End Get
        End Property
        ''' <summary>
        ''' Converts whatever the cell holds with CStr, so a combo yields its code string and a
        ''' checkbox yields "True" or "False"; no cell yields String.Empty.
        ''' </summary>
        Public ReadOnly Property EditValueString() As String
            Get
                If mEditCell Is Nothing Then Return String.Empty
                Return CStr(mEditCell.Value)
            End Get
        End Property
        ''' <summary>
        ''' Maps empty, Nothing and exactly "0" to Nothing and passes anything else through, so "0"
        ''' is treated as blank while "00" or " 0" is kept. getInput counts only the non-Nothing
        ''' results of the roster notations.
        ''' </summary>
        Public ReadOnly Property EditValueStringZeroToNothing() As String
            Get
                Dim strValue As String = EditValueString
                If String.IsNullOrEmpty(strValue) Then Return Nothing
                If strValue.Equals("0") Then Return Nothing
                Return strValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Column 0 holds the read-only label and column 1 holds each row's edit cell; the handlers
    ''' ignore cells outside column COLIDX_EDIT.
    ''' </summary>
    Private Const COLIDX_NAME As Integer = 0
    Private Const COLIDX_EDIT As Integer = 1

    '一覧に表示する設定を保持する（小分類表示制御に使用）
    Private mTargets As System.Collections.ArrayList

#Region " 設定マスタに登録される名称は設定マスタから引用して被らないようにする "
#Region " 管理者が表示する項目 "
    ''' <summary>
    ''' Rows listed only for administrators; each label text goes into the name column and each enum
    ''' value becomes the row's ID.
    ''' </summary>
    Private TARGETINFO_TORMEDEX() As TargetInformation = {New TargetInformation("受付画面での投票区コード表記", TargetTormedex.AcceptTextVote),
                                                        New TargetInformation("受付画面での簿冊番号表記", TargetTormedex.AcceptTextBook),
                                                        New TargetInformation("受付画面での頁番号表記", TargetTormedex.AcceptTextPage),
                                                        New TargetInformation("受付画面での行番号表記", TargetTormedex.AcceptTextLine),
                                                        New TargetInformation("受付画面での性別コード表記", TargetTormedex.AcceptTextSex),
                                                        New TargetInformation("受付画面での執行日ID表記", TargetTormedex.AcceptTextElect)}
#End Region
#Region " 管理者の受付画面制御設定が表示する項目 "
    ''' <summary>
    ''' Listed after the TORMEDEX rows, also only for administrators. getInput records where these
    ''' two rows sit in mTargets so that it can focus them when a cross-check fails.
    ''' </summary>
    Private TARGETINFO_COMMON_FOR_ADMINISTRATOR() As TargetInformation = {New TargetInformation("受付画面で執行日入力欄を使用する", TargetCommonForAdministrator.AcceptExecuteDay),
                                                                           New TargetInformation("受付画面の執行日入力欄の表記", TargetCommonForAdministrator.AcceptTextExecuteDay)}
#End Region

#Region " 全クラスが表示する項目 "
    ''' <summary>
    ''' The trailing numbers are positions in this array, not IDs, and this order sets the on-screen
    ''' order. AcceptSoundKind comes before AcceptSoundPath, but getInput's path check looks the
    ''' kind row up again and does not depend on that order.
    ''' </summary>
    Private TARGETINFO_COMMON() As TargetInformation = {New TargetInformation("受付画面でカナ氏名クリアを使用する", TargetCommon.AcceptClear), '0
                                                        New TargetInformation("受付画面の検索結果最大値", TargetCommon.AcceptSearchMax), '1
                                                        New TargetInformation("受付画面のカナ氏名表記", TargetCommon.AcceptKanaText), '2
                                                        New TargetInformation("受付画面での代理補助者入力をオンにする", TargetCommon.AcceptNeedDeputy), '3
                                                        New TargetInformation("受付画面での投票立会人入力をオンにする", TargetCommon.AcceptNeedWitness), '4
                                                        New TargetInformation("受付画面での受付処理した人の一覧表示人数　0以下で機能未使用", TargetCommon.AcceptHistoryCount), '5
                                                        New TargetInformation("受付時の効果音種別", TargetCommon.AcceptSoundKind), '6
                                                        New TargetInformation("受付時の効果音ファイルパス", TargetCommon.AcceptSoundPath), '7
                                                        New TargetInformation("受付日の変更を可能にするユーザーグループ　選択肢の下側の方が権限が高い", TargetCommon.AcceptLevelDayChange),  '8
                                                        New TargetInformation("受付を行わないまま画面クリアする場合に注意メッセージを表示する", TargetCommon.AcceptClearAttention), '9
                                                        New TargetInformation("受付時の実行確認メッセージを表示する", TargetCommon.AcceptShowMessage), '10
                                                        New TargetInformation("受付時の処理日以外の日付登録実行確認メッセージを表示する", TargetCommon.AcceptShowDayAttention), '11
                                                        New TargetInformation("受付画面で投票録ボタンを使用可能にするユーザーグループ　選択肢の下側の方が権限が高い", TargetCommon.AcceptVotePrintEnabled), '12
                                                        New TargetInformation("受付画面の選挙情報表示拡張ボタンを使用可能にする", TargetCommon.AcceptWideButtonEnabled), '13
                                                        New TargetInformation("受付画面での世帯情報ボタンをオンにする", TargetCommon.AcceptFamlyCodeUse), '14
                                                        New TargetInformation("受付時に新住所地（候補）の人が検索されたら、注意メッセージを表示する", TargetCommon.AcceptTransMessage), '15
                                                        New TargetInformation("新住所地候補者に対して注意メッセージを表示させる転出日", TargetCommon.AcceptTransDate),  '16
                                                        New TargetInformation("受付画面での入場券再発行ボタンを使用する", TargetCommon.AcceptTicket), '17
                                                        New TargetInformation("受付画面での背景画面を使用する", TargetCommon.AcceptUseBackground), '18
                                                        New TargetInformation("受付画面でのフォーカス移動に使用するキー", TargetCommon.AcceptUseFocusKey), '19
                                                        New TargetInformation("投票受付画面で投票所名を表示する", TargetCommon.AcceptShowPollingPlace), '20
                                                        New TargetInformation("受付画面に町丁目名を表示する", TargetCommon.AcceptShowTownName), '21
                                                        New TargetInformation("受付後にメッセージ設定で設定された確認メッセージの表示、音の再生、画面フラッシュを行う", TargetCommon.AcceptAfterMsg), '22
                                                        New TargetInformation("入場券返戻登録（世帯）で世帯コードのバーコード検索をする", TargetCommon.UseFamilyBarcode), '23
                                                        New TargetInformation("端末毎に管轄区設定をオンにする", TargetCommon.UseTerminalRestriction), '24
                                                        New TargetInformation("受付画面で漢字氏名・性別検索機能を使用する", TargetCommon.AcceptUseConditionKanjisimei), '25
                                                        New TargetInformation("入場券再発行画面で住所検索機能を使用する", TargetCommon.AcceptSearchAddress), '26
                                                        New TargetInformation("受付画面で宛名番号検索をする", TargetCommon.ShowPersonNumberBefore), '27
                                                        New TargetInformation("受付画面の漢字氏名をコントロール内に収めて表示する", TargetCommon.AcceptUseNameTextFit), '28
                                                        New TargetInformation("受付画面で性別に応じて用いる色(男性)", TargetCommon.PersonalColorM), '29
                                                        New TargetInformation("受付画面で性別に応じて用いる色(女性)", TargetCommon.PersonalColorF), '30
                                                        New TargetInformation("一括交付の検索時に個別修正画面を表示する", TargetCommon.AcceptShowSingle), '31
                                                        New TargetInformation("代理補助者は一覧で登録出来るようにする", TargetCommon.AcceptDeputyByList), '32
                                                        New TargetInformation("一般票で投票した選挙人でも代理情報登録画面で代理情報を登録出来るようにする", TargetCommon.AcceptDeputySetCommon), '33
                                                        New TargetInformation("不在者投票で執行日までに失権している人を受付しないようにする", TargetCommon.AbsenceLapseImmediately), '34
                                                        New TargetInformation("受付画面で転出で受付不可な選挙がある人が検索された場合、注意メッセージを表示する", TargetCommon.AcceptMovedNoneMessage), '35
                                                        New TargetInformation("受付画面で代理票の受付をする時に、代理補助者の登録確認を行う", TargetCommon.AcceptConfirmDeputy), '36
                                                        New TargetInformation("受付画面で通称住所と公称住所を切り替え表示する", TargetCommon.AcceptShowOfficialAddress)} '37
#End Region
#Region " 不在者投票が表示する項目"
    ''' <summary>
    ''' Added instead of TARGETINFO_TODAY when SystemBefore is true; the trailing numbers are array
    ''' positions.
    ''' </summary>
    Private TARGETINFO_BEFORE() As TargetInformation = {New TargetInformation("受付端末ごとの動作設定を使用する", TargetBefore.AcceptUnitAction), '0
                                                        New TargetInformation("期日前投票受付画面に宣誓書印刷ボタンを表示する", TargetBefore.PrintOathButtonBefore), '1
                                                        New TargetInformation("不在者投票　直接投票受付画面に宣誓書印刷ボタンを表示する", TargetBefore.PrintOathButtonAbsent), '2
                                                        New TargetInformation("受付時に満年齢未満かつ、執行日翌日までに満年齢を迎える有権者の期日前投票の受付を可能にする", TargetBefore.AcceptBefAgeBefore), '3
                                                        New TargetInformation("不在者投票の投票所受付をオンにする", TargetBefore.AcceptAftAgeAbsent), '4
                                                        New TargetInformation("期日前投票受付画面で不在直接投票該当者を検索した場合にユーザー権限に関わらず不在者投票投票所受付画面に遷移する", TargetBefore.BeforeShiftAbsence), '5
                                                        New TargetInformation("期日前投票受付時、選挙人台帳の登録日が受付日より前であることをチェックする", TargetBefore.CheckRegisterdDate), '6
                                                        New TargetInformation("船員投票交付画面で送付書印刷を無効にする", TargetBefore.AbsenceSailorNotUseDoc), '7
                                                        New TargetInformation("受付画面で４号事由または５号事由で受付する場合、実行確認メッセージを表示する", TargetBefore.AcceptVoteReason45Message), '8
                                                        New TargetInformation("不在者投票　施設交付画面　請求方法の初期値", TargetBefore.DefaultRequest), '9
                                                        New TargetInformation("不在者投票　施設交付画面　交付方法の初期値", TargetBefore.DefaultDelivery), '10
                                                        New TargetInformation("期日前投票受付画面のF6キーは次の設定で運用する", TargetBefore.VoteNumRate), '11
                                                        New TargetInformation("不在者投票　郵便交付を執行日の4日前で締め切る", TargetBefore.HasYubinDeliveryEnd)} '12
#End Region

#Region " 当日投票が表示する項目 "
    ''' <summary>
    ''' Added when SystemBefore is false; showSetting drops the UseVoteSum entry on SERVER
    ''' terminals.
    ''' </summary>
    Private TARGETINFO_TODAY() As TargetInformation = {New TargetInformation("受付画面の受付日の規定値を執行日にする", TargetToday.AcceptExecuteUseDefault),
                                                       New TargetInformation("投票状況集計ボタンを使用する", TargetToday.UseVoteSum),
                                                       New TargetInformation("投票受付画面のF6キーは次の設定で運用する", TargetToday.VoteNumRate)}
#End Region
#End Region

#Region "デフォルトカラー"
    ''' <summary>
    ''' ARGB integers handed to both color button cells as the dialog's custom colors;
    ''' createEditCellColorButton repacks them into the RGB layout that the color dialog uses.
    ''' </summary>
    Private DEFAULT_PERSONAL_COLORS() As Integer = {&HFF00B7EF, &HFFE51D9B}
#End Region
#End Region


    ''' <summary>
    ''' Empties mTargets and sets it to Nothing, then releases the error box set up in Form_Load.
    ''' The grid handlers loop over mTargets, so they must not run after this.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not mTargets Is Nothing Then
            mTargets.Clear()
            mTargets = Nothing
        End If
        DisposeErrorBox()
    End Sub

    '画面ロード
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' InitializeErrorBox is paired with DisposeErrorBox in Form_FormClosed; ShowErrorBox in
        ' the other handlers relies on it.
        InitializeErrorBox(Me, AppGlobal.System)
        ' The grid is emptied and its scroll bars are hidden while rows are built; showSetting
        ' does the same again and turns both scroll bars back on at its end.
        Me.DgvAccept.Rows.Clear()
        DgvAccept.ScrollBars = ScrollBars.None
        '表示対象を保持するコレクションオブジェクトを初期化
        mTargets = New System.Collections.ArrayList
        'settingを取得する処理はShownイベントで行う
        '画面をロード中にする
        Me.Enabled = False
        ' The form stays disabled with a wait cursor from here until Form_Shown finishes, so no
        ' cell can be clicked before showSetting has built the rows and the mTargets entries that
        ' the handlers depend on.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
    End Sub

    '画面表示
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The Boolean result is not used here. When showSetting fails, it has already shown the
        ' error, cleared the grid and disabled BtnUpdate, so the form becomes usable with an empty
        ' list.
        Me.showSetting()
        '画面のロードが完了したので通常状態に戻す
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    '閉じるボタン押下
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    '更新ボタン押下
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        Dim strAns As String = String.Empty
        ' getInput writes every grid value into pending settings on AppGlobal.System. When it
        ' returns False, it has already shown a message, selected the offending cell and reset the
        ' pending values, so nothing reaches the database.
        If Not Me.getInput(AppGlobal.System) Then Exit Sub

        '画面を登録処理中にする
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        '動作設定に設定を登録
        Dim blnResult As Boolean = True
        Try
            ' SaveSettingAccept writes the pending values through AppGlobal.DB. If it throws,
            ' ResetSaveSetting discards the pending values, so the next press starts again from
            ' what getInput reads out of the grid.
            AppGlobal.System.SaveSettingAccept(AppGlobal.DB)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "設定の更新中にエラーが発生しました。", ex)
            'キャッシュを初期化する処理を行う
            AppGlobal.System.ResetSaveSetting()
            blnResult = False
        End Try

        ' After a successful save, this form closes first, then the login form is closed with
        ' Login.mCloseFlg set, and the message tells the user that the application ends so that
        ' the saved values take effect.
        If blnResult Then
            '登録結果メッセージを表示する処理を行う
            strAns = "設定を保存しました。"
            strAns &= "↓保存された設定を反映するために " & My.Resources.Title & " を終了します。"
            Me.ShowInformationBox(Me, strAns)
            '設定を反映させるためにアプリケーションを終了する
            Me.Close()
            Login.mCloseFlg = True
            AppGlobal.LoginRef.Close()
        End If

        '画面を通常状態に戻す
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        Return

    End Sub

    '配色ボタン押下
    Private Sub DgvAccept_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvAccept.CellContentClick
        '対象となったものかチェック
        If e.ColumnIndex < 0 Or e.ColumnIndex >= Me.DgvAccept.ColumnCount Then Exit Sub
        ' Header cells report -1 for their row or column index. The bounds tests keep those, and
        ' any out-of-range index, from reaching Rows and Cells.
        If e.RowIndex < 0 Or e.RowIndex >= Me.DgvAccept.RowCount Then Exit Sub
        'チェック対象はコントロール配色ボタンか
        Dim datCell As DataGridViewCell = Me.DgvAccept.Rows(e.RowIndex).Cells(e.ColumnIndex)
        ' Only the two personal-color rows hold this cell type, so clicks on checkboxes, combos
        ' and text cells end here.
        If TypeOf datCell Is ControlEditDataGridColorButtonCell = False Then Exit Sub
        Dim datEdit As ControlEditDataGridColorButtonCell = CType(datCell, ControlEditDataGridColorButtonCell)
        '配色ダイアログの初期値として参照される配色を取得する
        Dim datInitial As Color = Color.Empty
        ' A new row holds no color, so Color.Empty is kept and the dialog opens without a preset.
        If Me.DgvAccept.Rows(e.RowIndex).IsNewRow = False Then
            datInitial = datEdit.Color
        End If
        '初期値を設定する
        If Not datInitial.Equals(Color.Empty) Then
            Me.ColorButtonDialog.Color = datInitial
            If (Not datEdit.Tag Is Nothing) AndAlso (TypeOf datEdit.Tag Is Integer()) Then Me.ColorButtonDialog.CustomColors = CType(datEdit.Tag, Integer())
        End If
        '配色ダイアログを起動する
        If Me.ColorButtonDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            datEdit.Color = Me.ColorButtonDialog.Color
        End If
    End Sub
    Private Sub DgvAccept_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DgvAccept.CellPainting
        ' Paints a 1-based row number into each row header, so row index 0 shows "1" and row index
        ' 9 shows "10". The top-left header cell (row -1) and all normal cells keep default
        ' painting.
        If e.ColumnIndex = -1 AndAlso e.RowIndex >= 0 Then
            '行ヘッダーセルを描画する
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            Dim rcIndex As Rectangle = e.CellBounds
            ' Shrinking the bounds by 2 pixels on each side keeps the number clear of the header
            ' border.
            rcIndex.Inflate(-2, -2)

            '行番号を描画する
            TextRenderer.DrawText(e.Graphics, _
                (e.RowIndex + 1).ToString(), _
                e.CellStyle.Font, _
                rcIndex, _
                e.CellStyle.ForeColor, _
                TextFormatFlags.HorizontalCenter _
                Or TextFormatFlags.VerticalCenter)

            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub
    '編集初期化時に設定された値をテキストボックス化している場合は入力方式を整数に制限する
    Private Sub DgvAccept_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DgvAccept.EditingControlShowing
        '編集コントロールがテキストボックス化されていない場合は処理を抜ける
        If TypeOf e.Control Is TextBox = False Then Exit Sub
        '編集コントロールのイベントをオフにする
        Dim txtEdit As TextBox = CType(e.Control, TextBox)
        ' The DataGridView reuses one TextBox for every text cell it edits, so the integer filter
        ' is removed first. Otherwise it would stay attached when a free-text row such as the
        ' sound path is edited next, and it could be attached twice to the same box.
        RemoveHandler txtEdit.KeyPress, AddressOf CellTextBoxInteger_KeyPress

        '対象となっている値をチェック
        If Not Me.DgvAccept.CurrentCell.ColumnIndex = COLIDX_EDIT Then Exit Sub
        For i As Integer = 0 To mTargets.Count - 1 Step 1
            Dim datBind As TargetInformation = CType(mTargets.Item(i), TargetInformation)
            ' The setting is found by matching its stored EditCell with the current cell, which
            ' relies on showSetting having put those same cell objects into the grid.
            If Not datBind.EditCell.Equals(Me.DgvAccept.CurrentCell) Then Continue For
            '対象の値によって処理を場合分けする
            With datBind
                Select Case .ID
                    ' Only the search maximum and history count rows get the integer key filter;
                    ' every other text row accepts any key.
                    Case TargetCommon.AcceptSearchMax   '検索結果最大数
                        AddHandler txtEdit.KeyPress, AddressOf CellTextBoxInteger_KeyPress
                    Case TargetCommon.AcceptHistoryCount    '受付処理履歴表示件数
                        AddHandler txtEdit.KeyPress, AddressOf CellTextBoxInteger_KeyPress
                End Select
            End With
            ' A cell belongs to one setting, so the search stops at the first match.
            Exit For
        Next
    End Sub
    '以下、設定に際して個別項目の制御が必要なセルについては、ダブルクリック時の動作を定義する
    Private Sub DgvAccept_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvAccept.CellDoubleClick
        'すべての候補の中に該当書式の値があればダブルクリックされたもの
        If Not Me.DgvAccept.CurrentCell.ColumnIndex = COLIDX_EDIT Then Exit Sub
        For i As Integer = 0 To mTargets.Count - 1 Step 1
            Dim datBind As TargetInformation = CType(mTargets.Item(i), TargetInformation)
            If Not datBind.EditCell.Equals(Me.DgvAccept.CurrentCell) Then Continue For
            '対象の値によって処理を場合分けする
            With datBind
                Select Case .ID
                    Case TargetCommon.AcceptSoundPath '効果音ファイルパスが指定された場合
                        ' The file dialog starts at the current path; Cancel leaves the cell as it
                        ' was.
                        Me.FileSoundDialog.FileName = .EditValueString
                        If Me.FileSoundDialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit For
                        ' The chosen path is written straight into the cell. getInput later
                        ' requires it to be non-empty only when the sound kind is user-specified.
                        .EditCell.Value = Me.FileSoundDialog.FileName
                        Exit Sub
                    Case TargetCommon.AcceptTransDate   '新住所地候補者注意年月日の場合
                        ' The calendar is given a detached text cell holding a copy of the current
                        ' value. Whatever value that cell holds after the dialog closes is copied
                        ' back into the grid cell.
                        Dim datBind1 As New DataGridViewTextBoxCell
                        datBind1.Value = .EditCell.Value
                        Dim form As New AcceptCalendar(datBind1, My.Forms.FormBasis)
                        form.ShowDialog(My.Forms.FormBasis)
                        .EditCell.Value = datBind1.Value
                        ' Calling the end-edit handler directly runs the same date normalisation
                        ' as a typed entry, and Validate then commits the new value.
                        Me.DgvAccept_CellEndEdit(sender, e)
                        Me.Validate()
                        Exit For
                    Case Else
                        Exit For
                End Select
            End With
        Next
    End Sub
    ''' <summary>
    ''' After any edit in the value column, rescans mTargets and normalises only the transfer-date
    ''' row, whichever cell was edited. A value that TryParseDate accepts is reformatted from the
    ''' parsed date. One that fails but passes IsMatchDate is reformatted from the raw text. Any
    ''' other non-empty text is cleared, so getInput then stores nothing for it.
    ''' </summary>
    Private Sub DgvAccept_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvAccept.CellEndEdit
        'チェック対象は和暦
        Dim strDate As String = String.Empty
        Dim datDate As DateTime = Nothing
        If Me.DgvAccept.CurrentCell.ColumnIndex = COLIDX_EDIT Then
            '新住所地候補注意年月日
            For i As Integer = 0 To mTargets.Count - 1 Step 1
                Dim item As TargetInformation = CType(mTargets.Item(i), TargetInformation)
                If item.ID <> TargetCommon.AcceptTransDate Then Continue For
                strDate = CType(item.EditCell.Value, String)
                ' With Option Compare Text, comparing to Nothing is true for both Nothing and an
                ' empty string, so an empty cell is left alone.
                If strDate = Nothing Then Continue For
                If AppGlobal.Format.TryParseDate(strDate, datDate) Then
                    item.EditCell.Value = AppGlobal.Format.ActionDateControlLostFocus(CStr(datDate))
                ElseIf strDate.Length > 0 Then
                    If AppGlobal.Format.IsMatchDate(strDate) Then
                        ' Rows were added in mTargets order, so row i of column 1 is the same cell
                        ' as item.EditCell.
                        Me.DgvAccept.Item(1, i).Value = AppGlobal.Format.ActionDateControlLostFocus(strDate)
                    Else
                        item.EditCell.Value = String.Empty
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Lets through digits, control characters such as Backspace, and a minus sign only when the
    ''' caret is at position 0. For example, "-" typed into an empty box is kept, "-" typed after
    ''' "12" is dropped, and "a" is always dropped. getInput still parses the final text, so this
    ''' filter only limits typing.
    ''' </summary>
    Private Sub CellTextBoxInteger_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '参照する値がDataGridViewのDataGridViewTextBoxCellであることを確認し、
        '整数の入力以外を制限する処理を行う
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
            AndAlso (Not e.KeyChar = "-"c Or CType(sender, System.Windows.Forms.TextBox).SelectionStart > 0) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' The cell builders take ByRef parameters but never assign them; when the argument is a
    ''' writable property, VB writes the same value back to it after the call. The Boolean ValueType
    ''' is what lets EditValueBoolean read this cell, since any other type makes it return False.
    ''' </summary>
    Private Function createEditCellCheckBox(ByRef bolValue As Boolean) As DataGridViewCheckBoxCell

        Dim datCell As New DataGridViewCheckBoxCell

        datCell.ReadOnly = False
        datCell.ValueType = GetType(Boolean)
        datCell.TrueValue = True
        datCell.FalseValue = False
        datCell.Value = bolValue

        Return datCell

    End Function
    ''' <summary>
    ''' Copies the Text and Code columns into a CodeItemString array, bound with Code as the value.
    ''' strValue is selected only when it equals a code exactly, using String.Equals rather than the
    ''' file's text comparison. Otherwise the combo stays empty, as with a stored "3" against codes
    ''' "1" and "2", and getInput later asks for a choice on rows that require one. An empty table
    ''' gives an empty list.
    ''' </summary>
    Private Function createEditCellComboBox(ByRef datItem As DataTable, ByRef strValue As String) As DataGridViewComboBoxCell

        '文字列を引き継ぐ
        Dim typCodeItem() As CodeItemString = New CodeItemString(datItem.Rows.Count - 1) {}
        For i As Integer = 0 To datItem.Rows.Count - 1
            typCodeItem(i) = New CodeItemString(Me.GetString(datItem.Rows(i).Item("Text")), _
                                                Me.GetString(datItem.Rows(i).Item("Code")))
        Next

        Dim blnMatch As Boolean = False
        For i As Integer = 0 To typCodeItem.Length - 1 Step 1
            If Not typCodeItem(i).Code.Equals(strValue) Then Continue For
            blnMatch = True
            Exit For
        Next

        Dim datCell As New DataGridViewComboBoxCell

        datCell.ReadOnly = False
        datCell.DataSource = typCodeItem
        datCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        datCell.DisplayMember = "Text"
        datCell.ValueMember = "Code"
        datCell.ValueType = GetType(String)
        ' A value that is not among the codes is never assigned, so the combo opens blank instead
        ' of holding an unknown code.
        If blnMatch Then
            datCell.Value = strValue
        End If

        Return datCell

    End Function
    ''' <summary>
    ''' Each ARGB integer is split into its color parts and repacked with RGB, which puts red in the
    ''' low byte and blue in the third byte; for R=&amp;H12, G=&amp;H34, B=&amp;H56 that gives
    ''' &amp;H563412. The array goes into Tag for the color dialog's CustomColors. Nothing as input
    ''' leaves Tag as Nothing, and the dialog's custom colors are then not set.
    ''' </summary>
    Private Function createEditCellColorButton(ByRef colValue As Color, ByRef intCustomColor() As Integer) As ControlEditDataGridColorButtonCell

        'ARGB値をカスタムカラー用のRGB値に変換
        Dim intCustom() As Integer = Nothing
        If Not intCustomColor Is Nothing Then
            ReDim intCustom(intCustomColor.Length - 1)
            For i As Integer = 0 To intCustomColor.Length - 1 Step 1
                Dim typCustom As Color = Color.FromArgb(intCustomColor(i))
                intCustom(i) = RGB(typCustom.R, typCustom.G, typCustom.B)
            Next
        End If

        '配色セルの作成
        Dim datCell As New ControlEditDataGridColorButtonCell

        datCell.ReadOnly = False
        datCell.ValueType = GetType(System.Drawing.Color)
        datCell.Color = colValue
        datCell.Tag = intCustom

        Return datCell

    End Function
    ''' <summary>
    ''' MaxInputLength caps what can be typed: 10 for the notations, 5 for the numeric rows, 12 for
    ''' the transfer date and 80 for the sound path. Integer settings are passed in and converted to
    ''' strings, so 100 becomes "100".
    ''' </summary>
    Private Function createEditCellTextBox(ByRef intMaxLength As Integer, ByRef strValue As String) As DataGridViewTextBoxCell

        Dim datCell As New DataGridViewTextBoxCell

        datCell.ReadOnly = False
        datCell.MaxInputLength = intMaxLength
        datCell.ValueType = GetType(String)
        datCell.Value = strValue

        Return datCell

    End Function


#Region "保存と読込"
    ''' <summary>
    ''' Reads every listed cell back into sysTarget's pending settings, in mTargets order. Each ID
    ''' runs through five Select Case blocks and matches at most one of them. Cases that validate
    ''' overwrite blnValid, and at the first invalid row the cell is selected, the pending values
    ''' are reset and the loop stops. With an empty list the loop does not run and False is
    ''' returned. True means sysTarget holds a full set ready for SaveSettingAccept.
    ''' </summary>
    Private Function getInput(ByRef sysTarget As SystemSetting) As Boolean
        '名簿番号表記の入力項目数を数える
        Dim blnValid As Boolean = mTargets.Count > 0 '設定できない場合は処理を終了する
        ' Counts the roster notations that are set, meaning neither blank nor "0"; it can reach 6
        ' only for administrators, who see all six rows.
        Dim intValidCount As Integer = 0
        '管理者制御設定が更新された場合は仮保存し、使用者制御設定の仮保存とセットでDBに反映
        Dim katAcceptExecuteDay As AcceptExecuteDayKind = AcceptExecuteDayKind.NONE
        Dim strAcceptTextExecuteDay As String = Nothing
        ' The mTargets positions of the two execute-day rows are kept so that a failed cross-check
        ' after the loop can focus the right cell; Integer.MinValue means the row was not listed.
        Dim intIdxAcceptExecuteDay As Integer = Integer.MinValue
        Dim intIdxAcceptTextExecuteDay As Integer = Integer.MinValue

        ' Pending values left over from an earlier failed attempt are discarded before new ones
        ' are written.
        sysTarget.ResetSaveSetting()

        '入力者がチェックする内容
        For i As Integer = 0 To mTargets.Count - 1
            With CType(mTargets.Item(i), TargetInformation)
                Select Case .ID
                    ' Each notation is stored as Nothing when blank or "0", and counts toward
                    ' intValidCount otherwise.
                    Case TargetTormedex.AcceptTextVote   '0
                        Dim strValue As String = .EditValueStringZeroToNothing
                        If strValue Is Nothing = False Then intValidCount += 1
                        sysTarget.AcceptTextVote = strValue
                    Case TargetTormedex.AcceptTextBook   '1
                        Dim strValue As String = .EditValueStringZeroToNothing
                        If strValue Is Nothing = False Then intValidCount += 1
                        sysTarget.AcceptTextBook = strValue
                    Case TargetTormedex.AcceptTextPage   '2
                        Dim strValue As String = .EditValueStringZeroToNothing
                        If strValue Is Nothing = False Then intValidCount += 1
                        sysTarget.AcceptTextPage = strValue
                    Case TargetTormedex.AcceptTextLine   '3
                        Dim strValue As String = .EditValueStringZeroToNothing
                        If strValue Is Nothing = False Then intValidCount += 1
                        sysTarget.AcceptTextLine = strValue
                    Case TargetTormedex.AcceptTextSex   '4
                        Dim strValue As String = .EditValueStringZeroToNothing
                        If strValue Is Nothing = False Then intValidCount += 1
                        sysTarget.AcceptTextSex = strValue
                    Case TargetTormedex.AcceptTextElect   '5
                        Dim strValue As String = .EditValueStringZeroToNothing
                        If strValue Is Nothing = False Then intValidCount += 1
                        sysTarget.AcceptTextElect = strValue
                End Select
                '管理者が入力した情報
                Select Case .ID
                    Case TargetCommonForAdministrator.AcceptExecuteDay
                        Dim intValue As Integer = .EditValueInteger
                        ' No selection parses to Integer.MinValue, which fails here and asks the
                        ' user to choose.
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            Try
                                ' The combo code packs two values: the thousands part is the
                                ' execute-day kind and the remainder is the digit count. For 2007,
                                ' (2007 \ 1000) * 1000 gives 2000 and 2007 Mod 1000 gives 7; for 0
                                ' both parts are 0. showSetting rebuilds the code by adding the
                                ' two back together.
                                katAcceptExecuteDay = CType((intValue \ 1000) * 1000, AcceptExecuteDayKind)
                            Catch ex As Exception
                                katAcceptExecuteDay = CType(AcceptExecuteDayKind.NONE, AcceptExecuteDayKind)
                            End Try
                            ' The row position is kept so that a later cross-check can focus this
                            ' cell.
                            intIdxAcceptExecuteDay = i
                            sysTarget.AcceptExecuteDay = katAcceptExecuteDay
                            ' The remainder is the digit count, so code 1006 stores 6 and code 0
                            ' stores 0.
                            sysTarget.AcceptPlaceExecuteDay = intValue Mod 1000
                        Else
                            Me.ShowInformationBox(Me, "受付画面での執行日入力欄の使用状態を選択してください。")
                        End If
                    Case TargetCommonForAdministrator.AcceptTextExecuteDay
                        strAcceptTextExecuteDay = .EditValueStringZeroToNothing
                        intIdxAcceptTextExecuteDay = i
                        sysTarget.AcceptTextExecuteDay = strAcceptTextExecuteDay
                End Select
            End With
            '受付
            With CType(mTargets.Item(i), TargetInformation)
                Select Case .ID
                    Case TargetCommon.AcceptClear   '100
                        Dim intValue As Integer = .EditValueInteger
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            sysTarget.AcceptClear = CType(intValue, AcceptClearKind)
                        Else
                            Me.ShowInformationBox(Me, "受付画面のクリアの動作を選択してください。")
                        End If
                    Case TargetCommon.AcceptSearchMax  '101
                        Dim intValue As Integer = .EditValueInteger
                        ' Zero, negative numbers and unparsable text all fail, since
                        ' Integer.MinValue is below 1; "0" is rejected and "1" accepted.
                        blnValid = intValue >= 1
                        If blnValid Then
                            sysTarget.AcceptSearchMax = intValue
                        Else
                            Me.ShowInformationBox(Me, "受付画面の検索結果最大値を1以上の数値で入力してください。")
                        End If
                    Case TargetCommon.AcceptKanaText  '102
                        Dim intValue As Integer = .EditValueInteger
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            sysTarget.AcceptKanaText = CType(intValue, AcceptKanaTextKind)
                        Else
                            Me.ShowInformationBox(Me, "受付画面のカナ氏名表記を選択してください。")
                        End If
                    Case TargetCommon.AcceptNeedDeputy  '103
                        sysTarget.AcceptNeedDeputy = .EditValueBoolean
                    Case TargetCommon.AcceptNeedWitness  '104
                        sysTarget.AcceptNeedWitness = .EditValueBoolean
                    Case TargetCommon.AcceptHistoryCount  '105
                        Dim intValue As Integer = .EditValueInteger
                        ' Any parsed integer is accepted here, including 0 and negative numbers;
                        ' only text that does not parse fails.
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            sysTarget.AcceptHistoryCount = intValue
                        Else
                            Me.ShowInformationBox(Me, "受付画面でのレシート機能表示人数を入力してください。")
                        End If
                    Case TargetCommon.AcceptSoundKind  '106
                        Dim intValue As Integer = .EditValueInteger
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            sysTarget.AcceptSoundKind = CType(intValue, SoundKind)
                        Else
                            Me.ShowInformationBox(Me, "受付時の効果音種別を選択してください。")
                        End If
                    Case TargetCommon.AcceptSoundPath  '107
                        Dim strValue As String = .EditValueString
                        ' An empty path is rejected only when the sound-kind row currently holds
                        ' 255 (ユーザー指定). The inner loop finds that row by ID, and when its value is
                        ' anything else, the empty path is stored.
                        If String.IsNullOrEmpty(strValue) Then
                            For j As Integer = 0 To mTargets.Count - 1 Step 1
                                With CType(mTargets.Item(j), TargetInformation)
                                    If Not .ID = TargetCommon.AcceptSoundKind Then Continue For
                                    If Not .EditValueInteger = ItemSoundKind.ユーザー指定 Then Exit For
                                    Me.ShowInformationBox(Me, "受付時の効果音ファイルパスを入力してください。")
                                    blnValid = False
                                    Exit For
                                End With
                            Next
                        End If
                        ' blnValid can only be True on entry here, because the loop stops at any
                        ' False, so only the check above can block the assignment.
                        If blnValid Then
                            sysTarget.AcceptSoundPath = strValue
                        End If
                    Case TargetCommon.AcceptLevelDayChange '108
                        Dim intValue As Integer = .EditValueInteger
                        ' An unselected group shows no message; the assignment is skipped and
                        ' blnValid keeps its value. The same holds for AcceptVotePrintEnabled.
                        If intValue <> Integer.MinValue Then sysTarget.AcceptLevelDayChange = intValue
                    Case TargetCommon.AcceptClearAttention  '109
                        sysTarget.AcceptClearAttention = .EditValueBoolean
                    Case TargetCommon.AcceptShowMessage  '110
                        sysTarget.AcceptShowMessage = .EditValueBoolean
                    Case TargetCommon.AcceptShowDayAttention  '111
                        sysTarget.AcceptShowDayAttention = .EditValueBoolean
                    Case TargetCommon.AcceptVotePrintEnabled  '112
                        Dim intValue As Integer = .EditValueInteger
                        If intValue <> Integer.MinValue Then sysTarget.AcceptVotePrintEnabled = intValue
                    Case TargetCommon.AcceptWideButtonEnabled  '113
                        sysTarget.AcceptWideButtonEnabled = .EditValueBoolean
                    Case TargetCommon.AcceptFamlyCodeUse  '114
                        sysTarget.AcceptFamlyCodeUse = .EditValueBoolean
                    Case TargetCommon.AcceptTransMessage  '115
                        sysTarget.AcceptTransMessage = .EditValueBoolean
                    Case TargetCommon.AcceptTransDate  '116
                        Dim strValue As String = .EditValueString
                        ' An empty date is skipped, so nothing is assigned for it; otherwise the
                        ' text is passed through ToGG before ParseDate.
                        If Not String.IsNullOrEmpty(strValue) Then
                            sysTarget.AcceptTransDate = AppGlobal.Format.ParseDate(AppGlobal.Format.ToGG(CType(.EditValueString, Object)))
                        End If
                    Case TargetCommon.AcceptTicket  '117
                        sysTarget.AcceptTicket = .EditValueBoolean
                    Case TargetCommon.AcceptUseBackground  '118
                        sysTarget.AcceptUseBackground = .EditValueBoolean
                    Case TargetCommon.AcceptUseFocusKey '119
                        ' The single combo value becomes two opposite flags. Any value other than
                        ' the two keys, including no selection, fails and asks for a choice;
                        ' showSetting preselects a key only when exactly one flag is set.
                        Select Case .EditValueInteger
                            Case ItemKeyKind.Tabキー
                                sysTarget.AcceptUseTabFocus = True
                                sysTarget.AcceptUseEnterFocus = False
                            Case ItemKeyKind.Enterキー
                                sysTarget.AcceptUseTabFocus = False
                                sysTarget.AcceptUseEnterFocus = True
                            Case Else
                                Me.ShowInformationBox(Me, "受付画面でのフォーカス移動に使用するキーを選択してください。")
                                blnValid = False
                        End Select
                    Case TargetCommon.AcceptShowPollingPlace  '120
                        sysTarget.AcceptShowPollingPlace = .EditValueBoolean
                    Case TargetCommon.AcceptShowTownName  '121
                        sysTarget.AcceptShowTownName = .EditValueBoolean
                    Case TargetCommon.AcceptAfterMsg  '122
                        sysTarget.AcceptAfterMsg = .EditValueBoolean
                    Case TargetCommon.UseFamilyBarcode  '123
                        sysTarget.UseFamilyBarcode = .EditValueBoolean
                    Case TargetCommon.UseTerminalRestriction '124
                        sysTarget.UseTerminalRestriction = .EditValueBoolean
                    Case TargetCommon.AcceptUseConditionKanjisimei '125
                        sysTarget.AcceptUseConditionKanjisimei = .EditValueBoolean
                    Case TargetCommon.AcceptUseNameTextFit '127
                        sysTarget.AcceptUseNameTextFit = .EditValueBoolean
                    Case TargetCommon.ShowPersonNumberBefore '126
                        sysTarget.ShowPersonNumberBefore = .EditValueBoolean
                    Case TargetCommon.AcceptShowSingle '128
                        sysTarget.AcceptShowSingle = .EditValueBoolean
                    Case TargetCommon.PersonalColorM '129
                        sysTarget.PersonalColorM = .EditValueColor
                    Case TargetCommon.PersonalColorF '130
                        sysTarget.PersonalColorF = .EditValueColor
                    Case TargetCommon.AcceptSearchAddress '131
                        sysTarget.AcceptSearchAddress = .EditValueBoolean
                    Case TargetCommon.AcceptDeputyByList '132
                        sysTarget.AcceptDeputyByList = .EditValueBoolean
                    Case TargetCommon.AbsenceLapseImmediately '133
                        sysTarget.AbsenceLapseImmediately = .EditValueBoolean
                    Case TargetCommon.AcceptDeputySetCommon '134
                        sysTarget.AcceptDeputySetCommon = .EditValueBoolean
                    Case TargetCommon.AcceptMovedNoneMessage '135
                        sysTarget.AcceptMovedNoneMessage = .EditValueBoolean
                    Case TargetCommon.AcceptConfirmDeputy '136
                        sysTarget.AcceptConfirmDeputy = .EditValueBoolean
                    Case TargetCommon.AcceptShowOfficialAddress '137
                        sysTarget.AcceptShowOfficialAddress = .EditValueBoolean
                End Select
                '不在者投票用の設定　1000,1001,1002,1004,1005,1006,1007,1008,1009,1010,1011,1012,1013
                Select Case .ID
                    Case TargetBefore.AcceptUnitAction  '1000
                        sysTarget.AcceptUnitAction = .EditValueBoolean
                    Case TargetBefore.PrintOathButtonBefore  '1001
                        sysTarget.PrintOathButtonBefore = .EditValueBoolean
                    Case TargetBefore.PrintOathButtonAbsent  '1002
                        sysTarget.PrintOathButtonAbsent = .EditValueBoolean
                    Case TargetBefore.AcceptBefAgeBefore  '1004
                        sysTarget.AcceptBefAgeBefore = .EditValueBoolean
                    Case TargetBefore.AcceptAftAgeAbsent  '1005
                        sysTarget.AcceptAftAgeAbsent = .EditValueBoolean
                    Case TargetBefore.BeforeShiftAbsence  '1006
                        sysTarget.BeforeShiftAbsence = .EditValueBoolean
                    Case TargetBefore.CheckRegisterdDate  '1007
                        sysTarget.CheckRegisteredDate = .EditValueBoolean
                    Case TargetBefore.AbsenceSailorNotUseDoc  '1008
                        sysTarget.AbsenceSailorNotUseDoc = .EditValueBoolean
                    Case TargetBefore.AcceptVoteReason45Message  '1009
                        sysTarget.AcceptVoteReason45Message = .EditValueBoolean
                    Case TargetBefore.DefaultRequest  '1010
                        ' Request and delivery defaults are stored as the selected code string,
                        ' with no check that a choice was made.
                        sysTarget.AcceptDefaultRequest = .EditValueString
                    Case TargetBefore.DefaultDelivery  '1011
                        sysTarget.AcceptDefaultDelivery = .EditValueString
                    Case TargetBefore.VoteNumRate  '1012
                        Dim intValue As Integer = .EditValueInteger
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            ' Shares sysTarget.VoteNumRate with TargetToday.VoteNumRate; only one
                            ' of the two rows is ever listed, because showSetting picks one set by
                            ' SystemBefore.
                            sysTarget.VoteNumRate = CType(intValue, VoteViewKind)
                        Else
                            Me.ShowInformationBox(Me, "期日前投票受付画面のF6表記を選択してください。")
                        End If
                    Case TargetBefore.HasYubinDeliveryEnd  '1013
                        sysTarget.HasYubinDeliveryEnd = .EditValueBoolean
                End Select
                '当日投票
                Select Case .ID
                    Case TargetToday.AcceptExecuteUseDefault  '2000
                        sysTarget.AcceptExecuteUseDefault = .EditValueBoolean
                    Case TargetToday.UseVoteSum  '2001
                        sysTarget.UseVoteSum = .EditValueBoolean
                    Case TargetToday.VoteNumRate  '2002
                        Dim intValue As Integer = .EditValueInteger
                        blnValid = intValue <> Integer.MinValue
                        If blnValid Then
                            sysTarget.VoteNumRate = CType(intValue, VoteViewKind)
                        Else
                            Me.ShowInformationBox(Me, "投票受付画面のF6表記を選択してください。")
                        End If
                End Select
            End With
            If Not blnValid Then
                ' Selects the failing row's edit cell so the user sees which value to fix. All
                ' pending values written so far are then discarded, including those from rows that
                ' passed.
                Me.DgvAccept.CurrentCell = CType(mTargets.Item(i), TargetInformation).EditCell
                Me.DgvAccept.CurrentCell.Selected = True
                sysTarget.ResetSaveSetting()
                Exit For
            End If
        Next
        '名簿番号を全て表示する場合は執行日入力欄を使用できない
        If blnValid Then
            Dim datEdit As DataGridViewCell = Nothing
            ' intValidCount reaches 6 only when all six roster notations from TARGETINFO_TORMEDEX
            ' are set, meaning not blank and not "0". In that case the execute-day kind must be
            ' AcceptExecuteDayKind.NONE. Non-administrators never get those rows, and
            ' katAcceptExecuteDay keeps its NONE start value for them, so they always pass.
            blnValid = (katAcceptExecuteDay = AcceptExecuteDayKind.NONE) OrElse (intValidCount < 6)
            If Not blnValid Then
                Me.ShowInformationBox(Me, "受付画面で名簿番号を全て表示する場合、執行日入力欄は使用できません。")
                If intIdxAcceptTextExecuteDay > 0 Then datEdit = CType(mTargets.Item(intIdxAcceptExecuteDay), TargetInformation).EditCell
            End If
            '執行日入力欄を使用する場合は表記の入力が必要
            If blnValid Then
                ' Second rule: once an execute-day kind other than NONE is chosen, its notation
                ' must be non-Nothing, so a blank or "0" notation fails. For example, code 2007
                ' with notation "0" is rejected.
                blnValid = (katAcceptExecuteDay = AcceptExecuteDayKind.NONE) OrElse (strAcceptTextExecuteDay IsNot Nothing)
                If Not blnValid Then
                    Me.ShowInformationBox(Me, "受付画面の執行日入力欄の表記を入力してください。")
                    If intIdxAcceptTextExecuteDay > 0 Then datEdit = CType(mTargets.Item(intIdxAcceptTextExecuteDay), TargetInformation).EditCell
                End If
            End If
            If Not blnValid Then
                ' When no cell was recorded, the message and the reset still happen, but the
                ' selection stays where it was.
                If datEdit IsNot Nothing Then
                    Me.DgvAccept.CurrentCell = datEdit
                    Me.DgvAccept.CurrentCell.Selected = True
                End If
                sysTarget.ResetSaveSetting()
            End If
        End If

        Return blnValid

    End Function
#End Region


    ''' <summary>
    ''' Builds a Code/Text table from an enum, with Code holding each value and Text its member
    ''' name. The columns are added without a type, so they are string columns and the codes become
    ''' strings, which is why combo matching compares strings. Enum.GetValues returns the values in
    ''' ascending order, so ItemKeyKind yields ("9", "Tabキー") before ("13", "Enterキー"). A Nothing
    ''' type gives an empty table with both columns.
    ''' </summary>
    Private Function getMasterTable(ByRef typItemEnum As System.Type) As DataTable

        Dim datId As DataTable = New DataTable
        datId.Columns.Add("Code")
        datId.Columns.Add("Text")

        If Not typItemEnum Is Nothing Then
            Dim intCode As Integer
            For Each intCode In System.Enum.GetValues(typItemEnum)
                datId.Rows.Add(New Object() {intCode, System.Enum.GetName(typItemEnum, intCode)})
            Next
        End If

        Return datId

    End Function
    ''' <summary>
    ''' Rebuilds the grid and mTargets from scratch. It chooses the rows for the current user and
    ''' mode, loads the combo sources from the enums and from three database tables, then creates
    ''' one row and edit cell per target, seeded from AppGlobal.System. Returns False when any query
    ''' fails, in which case no rows remain and BtnUpdate is disabled. Returns True with BtnUpdate
    ''' disabled when there is nothing to list.
    ''' </summary>
    Private Function showSetting() As Boolean

        Dim blnResult As Boolean = True

        Me.DgvAccept.Rows.Clear()
        DgvAccept.ScrollBars = ScrollBars.None
        mTargets.Clear()
        '名簿番号表記と執行日入力欄は管理者のみ
        If AppGlobal.User.IsAdministrator Then
            For i1 As Integer = 0 To TARGETINFO_TORMEDEX.Length - 1 Step 1
                mTargets.Add(TARGETINFO_TORMEDEX(i1))
            Next
        End If
        If AppGlobal.User.IsAdministrator Then
            For i1 As Integer = 0 To TARGETINFO_COMMON_FOR_ADMINISTRATOR.Length - 1 Step 1
                mTargets.Add(TARGETINFO_COMMON_FOR_ADMINISTRATOR(i1))
            Next
        End If
        ' The common rows and one of the two mode sets are listed only when IsMaster is true.
        If AppGlobal.User.IsMaster Then
            For i2 As Integer = 0 To TARGETINFO_COMMON.Length - 1 Step 1
                mTargets.Add(TARGETINFO_COMMON(i2))
            Next
            '期日前投票を使用する場合は不在者投票用の項目、それ以外は当日投票用の項目を対象とする
            If AppGlobal.System.SystemBefore Then
                For i3 As Integer = 0 To TARGETINFO_BEFORE.Length - 1 Step 1
                    mTargets.Add(TARGETINFO_BEFORE(i3))
                Next
            Else
                For i4 As Integer = 0 To TARGETINFO_TODAY.Length - 1 Step 1
                    Dim blnVisibly As Boolean = True
                    Select Case TARGETINFO_TODAY(i4).ID
                        Case TargetToday.UseVoteSum
                            ' UseVoteSum is left out on SERVER terminals, so there its row is
                            ' neither shown nor written back by getInput.
                            blnVisibly = Not AppGlobal.Terminal.ModeKind = TerminalModeKind.SERVER
                    End Select
                    If blnVisibly Then mTargets.Add(TARGETINFO_TODAY(i4))
                Next
            End If
        End If

        '追加すべき設定がない場合は処理を終了する
        If mTargets.Count < 1 Then
            BtnUpdate.Enabled = False
            Return blnResult
        End If

        'ComboBoxに表示するデータソースを出力
        Dim datClear As DataTable = Me.getMasterTable(GetType(ItemAcceptClear))
        Dim datKanaText As DataTable = Me.getMasterTable(GetType(ItemAcceptKana))
        Dim datSoundKind As DataTable = Me.getMasterTable(GetType(ItemSoundKind))
        Dim datKeyKind As DataTable = Me.getMasterTable(GetType(ItemKeyKind))
        Dim datVoteView As DataTable = Me.getMasterTable(GetType(ItemVoteViewKind))
        Dim datAcceptExecuteDayKind As DataTable = Me.getMasterTable(GetType(ItemAcceptExecuteDayKind))

        'グループ情報より権限制御用データソースを出力する
        Dim datLevel As DataTable = Nothing
        ' One table of user groups, ordered by ascending level and using the level as the code, is
        ' shared by the two permission rows 108 and 112.
        Dim strSQL As String = "SELECT [レベル]AS[Code],[グループ]AS[Text] FROM グループ情報 ORDER BY [レベル]ASC;"
        Try
            datLevel = AppGlobal.DB.GetDataTable(strSQL)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            blnResult = False
        End Try

        '請求区分マスタの値を出力する
        Dim datRequestKind As DataTable = Nothing
        ' Each query has its own Try, so all three queries are attempted, and any failure sets
        ' blnResult to False after the error is shown with its SQL.
        Try
            strSQL = "SELECT [c_key] AS [Code], [c_data] AS [Text] FROM [請求区分マスタ] ORDER BY [c_key];"
            datRequestKind = AppGlobal.DB.GetDataTable(strSQL)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            blnResult = False
        End Try

        '交付方法マスタの値を出力する
        Dim datDeliveryKind As DataTable = Nothing
        Try
            strSQL = "SELECT [c_key] AS [Code], [c_data] AS [Text] FROM [不在交付方法マスタ] ORDER BY [c_key];"
            datDeliveryKind = AppGlobal.DB.GetDataTable(strSQL)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            blnResult = False
        End Try

        '一覧にセルを配置する
        For i5 As Integer = 0 To If(blnResult, mTargets.Count - 1, -1) Step 1
            With CType(mTargets.Item(i5), TargetInformation)
                ' The rows were cleared first, so the new row's index equals i5; CellEndEdit
                ' relies on this match between row and mTargets position.
                Dim intRow As Integer = Me.DgvAccept.Rows.Add
                '書式はテキスト
                Me.DgvAccept.Item(COLIDX_NAME, intRow).ValueType = GetType(String)
                Me.DgvAccept.Item(COLIDX_NAME, intRow).Value = .Text
                Me.DgvAccept.Item(COLIDX_NAME, intRow).ReadOnly = True

                Select Case .ID
                    Case TargetTormedex.AcceptTextVote
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextVote)
                    Case TargetTormedex.AcceptTextBook
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextBook)
                    Case TargetTormedex.AcceptTextPage
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextPage)
                    Case TargetTormedex.AcceptTextLine
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextLine)
                    Case TargetTormedex.AcceptTextSex
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextSex)
                    Case TargetTormedex.AcceptTextElect
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextElect)
                End Select

                Select Case .ID
                    Case TargetCommonForAdministrator.AcceptExecuteDay  '500
                        ' The combo code is rebuilt as kind plus digit count, so 1000 + 8 gives
                        ' "1008". A sum that is not an ItemAcceptExecuteDayKind value leaves the
                        ' combo empty, and getInput then asks for a choice.
                        .EditCell = Me.createEditCellComboBox(datAcceptExecuteDayKind, CStr(CType(AppGlobal.System.AcceptExecuteDay, Integer) + AppGlobal.System.AcceptPlaceExecuteDay))
                    Case TargetCommonForAdministrator.AcceptTextExecuteDay  '501
                        .EditCell = Me.createEditCellTextBox(10, AppGlobal.System.AcceptTextExecuteDay)

                End Select

                Select Case .ID
                    Case TargetCommon.AcceptClear   '100
                        .EditCell = Me.createEditCellComboBox(datClear, AppGlobal.System.AcceptClear)
                    Case TargetCommon.AcceptSearchMax  '101
                        ' The Integer setting is converted to a string for the text cell, so 100
                        ' becomes "100", and getInput parses it back.
                        .EditCell = Me.createEditCellTextBox(5, AppGlobal.System.AcceptSearchMax)
                    Case TargetCommon.AcceptKanaText  '102
                        .EditCell = Me.createEditCellComboBox(datKanaText, AppGlobal.System.AcceptKanaText)
                    Case TargetCommon.AcceptNeedDeputy  '103
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptNeedDeputy)
                    Case TargetCommon.AcceptNeedWitness  '104
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptNeedWitness)
                    Case TargetCommon.AcceptHistoryCount  '105
                        .EditCell = Me.createEditCellTextBox(5, AppGlobal.System.AcceptHistoryCount)
                    Case TargetCommon.AcceptSoundKind  '106
                        .EditCell = Me.createEditCellComboBox(datSoundKind, AppGlobal.System.AcceptSoundKind)
                    Case TargetCommon.AcceptSoundPath  '107
                        .EditCell = Me.createEditCellTextBox(80, AppGlobal.System.AcceptSoundPath)
                    Case TargetCommon.AcceptLevelDayChange  '108
                        .EditCell = Me.createEditCellComboBox(datLevel, AppGlobal.System.AcceptLevelDayChange)
                    Case TargetCommon.AcceptClearAttention  '109
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptClearAttention)
                    Case TargetCommon.AcceptShowMessage  '110
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptShowMessage)
                    Case TargetCommon.AcceptShowDayAttention  '111
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptShowDayAttention)
                    Case TargetCommon.AcceptVotePrintEnabled  '112
                        .EditCell = Me.createEditCellComboBox(datLevel, AppGlobal.System.AcceptVotePrintEnabled)
                    Case TargetCommon.AcceptWideButtonEnabled  '113(受付画面の選挙情報表示拡張ボタンを使用可能にする)
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptWideButtonEnabled)
                    Case TargetCommon.AcceptFamlyCodeUse  '114(受付画面での世帯情報ボタンをオンにする)
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptFamlyCodeUse)
                    Case TargetCommon.AcceptTransMessage  '115(受付時に新住所地（候補）の人が検索されたら、注意メッセージを表示する）
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptTransMessage)
                    Case TargetCommon.AcceptTransDate  '116(新住所地候補者に対して注意メッセージを表示させる転出日)
                        ' The stored transfer date is shown through ToJP in a 12-character box;
                        ' CellEndEdit and getInput turn the text back into a date.
                        .EditCell = Me.createEditCellTextBox(12, AppGlobal.Format.ToJP(AppGlobal.System.AcceptTransDate))
                    Case TargetCommon.AcceptTicket  '117(受付画面での入場券再発行ボタンを使用する)
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptTicket)
                    Case TargetCommon.AcceptUseBackground  '118(受付画面での背景画面を使用する)
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptUseBackground)
                    Case TargetCommon.AcceptUseFocusKey '119
                        Dim strValue As String = String.Empty
                        ' A key is preselected only when exactly one of the two flags is set; both
                        ' flags or neither leave the combo empty.
                        If AppGlobal.System.AcceptUseEnterFocus And AppGlobal.System.AcceptUseTabFocus = False Then
                            strValue = CInt(ItemKeyKind.Enterキー).ToString
                        ElseIf AppGlobal.System.AcceptUseTabFocus And AppGlobal.System.AcceptUseEnterFocus = False Then
                            strValue = CInt(ItemKeyKind.Tabキー).ToString
                        End If
                        .EditCell = Me.createEditCellComboBox(datKeyKind, strValue)
                    Case TargetCommon.AcceptShowPollingPlace  '120
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptShowPollingPlace)
                    Case TargetCommon.AcceptShowTownName  '121
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptShowTownName)
                    Case TargetCommon.AcceptAfterMsg  '122
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptAfterMsg)
                    Case TargetCommon.UseFamilyBarcode  '123
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.UseFamilyBarcode)
                    Case TargetCommon.UseTerminalRestriction '124
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.UseTerminalRestriction)
                    Case TargetCommon.AcceptUseConditionKanjisimei '125
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptUseConditionKanjisimei)
                    Case TargetCommon.AcceptUseNameTextFit '127
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptUseNameTextFit)
                    Case TargetCommon.ShowPersonNumberBefore '126
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.ShowPersonNumberBefore)
                    Case TargetCommon.AcceptShowSingle '128
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptShowSingle)
                    Case TargetCommon.PersonalColorM '129
                        ' Both color rows share DEFAULT_PERSONAL_COLORS as their dialog custom
                        ' colors.
                        .EditCell = Me.createEditCellColorButton(AppGlobal.System.PersonalColorM, DEFAULT_PERSONAL_COLORS)
                    Case TargetCommon.PersonalColorF '130
                        .EditCell = Me.createEditCellColorButton(AppGlobal.System.PersonalColorF, DEFAULT_PERSONAL_COLORS)
                    Case TargetCommon.AcceptSearchAddress '131
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptSearchAddress)
                    Case TargetCommon.AcceptDeputyByList '132
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptDeputyByList)
                    Case TargetCommon.AbsenceLapseImmediately '133
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AbsenceLapseImmediately)
                    Case TargetCommon.AcceptDeputySetCommon '134
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptDeputySetCommon)
                    Case TargetCommon.AcceptMovedNoneMessage '135
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptMovedNoneMessage)
                    Case TargetCommon.AcceptConfirmDeputy '136
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptConfirmDeputy)
                    Case TargetCommon.AcceptShowOfficialAddress '137
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptShowOfficialAddress)
                End Select

                '不在者投票用の項目
                Select Case .ID
                    Case TargetBefore.AcceptUnitAction '1000
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptUnitAction)
                    Case TargetBefore.PrintOathButtonBefore '1001
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.PrintOathButtonBefore)
                    Case TargetBefore.PrintOathButtonAbsent '1002
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.PrintOathButtonAbsent)
                    Case TargetBefore.AcceptBefAgeBefore '1004
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptBefAgeBefore)
                    Case TargetBefore.AcceptAftAgeAbsent '1005
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptAftAgeAbsent)
                    Case TargetBefore.BeforeShiftAbsence '1006
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.BeforeShiftAbsence)
                    Case TargetBefore.CheckRegisterdDate '1007
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.CheckRegisteredDate)
                    Case TargetBefore.AbsenceSailorNotUseDoc '1008
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AbsenceSailorNotUseDoc)
                    Case TargetBefore.AcceptVoteReason45Message '1009
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptVoteReason45Message)
                    Case TargetBefore.DefaultRequest '1010
                        ' The stored default must equal one of the master table's c_key values as
                        ' text for it to appear selected.
                        .EditCell = Me.createEditCellComboBox(datRequestKind, AppGlobal.System.AcceptDefaultRequest)
                    Case TargetBefore.DefaultDelivery '1011
                        .EditCell = Me.createEditCellComboBox(datDeliveryKind, AppGlobal.System.AcceptDefaultDelivery)
                    Case TargetBefore.VoteNumRate '1012
                        .EditCell = Me.createEditCellComboBox(datVoteView, AppGlobal.System.VoteNumRate)
                    Case TargetBefore.HasYubinDeliveryEnd '1013
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.HasYubinDeliveryEnd)
                End Select
                '当日投票用の項目
                Select Case .ID
                    Case TargetToday.AcceptExecuteUseDefault  '2000
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.AcceptExecuteUseDefault)
                    Case TargetToday.UseVoteSum  '2001
                        .EditCell = Me.createEditCellCheckBox(AppGlobal.System.UseVoteSum)
                    Case TargetToday.VoteNumRate  '2002
                        .EditCell = Me.createEditCellComboBox(datVoteView, AppGlobal.System.VoteNumRate)
                End Select
                '作成したセルをテーブルセルとして関連付ける
                Me.DgvAccept.Item(COLIDX_EDIT, intRow) = .EditCell
            End With
        Next
        'データセットの解放処理を行う
        If Not datClear Is Nothing Then datClear.Dispose() : datClear = Nothing
        If Not datKanaText Is Nothing Then datKanaText.Dispose() : datKanaText = Nothing
        If Not datSoundKind Is Nothing Then datSoundKind.Dispose() : datSoundKind = Nothing
        If Not datKeyKind Is Nothing Then datKeyKind.Dispose() : datKeyKind = Nothing
        If Not datVoteView Is Nothing Then datVoteView.Dispose() : datVoteView = Nothing
        If Not datAcceptExecuteDayKind Is Nothing Then datAcceptExecuteDayKind.Dispose() : datAcceptExecuteDayKind = Nothing
        If Not datLevel Is Nothing Then datLevel.Dispose() : datLevel = Nothing

        ' After a failed query the partly built state is dropped, so getInput would see an empty
        ' list and return False.
        If Not blnResult Then
            Me.DgvAccept.Rows.Clear()
            mTargets.Clear()
        End If
        ' The scroll bars hidden during the build are turned back on, and the update button is
        ' enabled only after a complete build.
        DgvAccept.ScrollBars = Windows.Forms.ScrollBars.Both
        Me.BtnUpdate.Enabled = blnResult

        Return blnResult

    End Function

End Class
