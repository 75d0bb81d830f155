' Holds the message catalogue. CreateData builds one MessageValue per MessageID from the per-ID
' tables at the end of the class. Before that, setSystemSetting reads two system-specific words
' and the message master table is loaded for each object to read. Show, StackShow and DoEffectOnly
' look a message up by ID and fill its bracketed placeholders through getMessageText. They then
' either display it through showMessage, as a dialog or as status-bar text, or return it as one
' line and play only its flash and sound. Stack queues composed texts for the next StackShow, and
' every display path empties that queue. Option Compare Text makes the = and <> string tests here
' text-based.
Option Compare Text

Public Class MessageSetting

#Region "メンバー変数・定数"

    ''' <summary>
    ''' IDs are grouped in blocks of ID_STEP: 0–999 person, 1000–1999 search, 2000–2999 accept,
    ''' 3000–3999 print, 4000–4999 other. Every per-ID table below first tests which block an ID
    ''' falls in and only then runs that block's Select Case. An ID outside all five blocks goes
    ''' straight to the table's final default return. Example: an ID of 2500 passes only the accept
    ''' test, because 2000 &lt;= 2500 &lt; 3000.
    ''' </summary>
    Private Const ID_MIN_PERSON As Short = 0
    Private Const ID_MIN_SEARCH As Short = 1000
    Private Const ID_MIN_ACCEPT As Short = 2000
    Private Const ID_MIN_PRINT As Short = 3000
    Private Const ID_MIN_OTHER As Short = 4000
    ''' <summary>
    ''' Width of every block; each range test is written as MIN &lt;= id &lt; MIN + ID_STEP, so a
    ''' block's upper bound is exclusive.
    ''' </summary>
    Private Const ID_STEP As Short = 1000
    ''' <summary>
    ''' Edit level given to each message that getEditableLevel does not open up. It equals
    ''' Integer.MaxValue, 2147483647, so GetEditList lists such a message only for a user whose
    ''' Level reaches that value.
    ''' </summary>
    Private Const EDIT_LOCK_LEVEL As Integer = 2147483647

    ''' <summary>
    ''' Public error state. DbEX holds the last exception caught by CreateData or setSystemSetting,
    ''' and DbSql the text of a query one of them ran. CreateData resets both to Nothing at its
    ''' start, so after it returns they describe that run only.
    ''' </summary>
    Public DbEX As System.Exception = Nothing
    Public DbSql As String = Nothing

    ''' <summary>
    ''' One MessageValue per MessageID. CreateData fills it in the order Enum.GetValues returns,
    ''' which is ascending value, and getFromID scans it linearly. It is Nothing only after Dispose,
    ''' and CreateData recreates it then.
    ''' </summary>
    Private mMessages As System.Collections.ArrayList = Nothing
    ''' <summary>
    ''' Created on the first Stack call. StackClear empties it, DoEffectOnly and every exit of
    ''' showMessage call StackClear, and Dispose sets it to Nothing.
    ''' </summary>
    Private mTextStack As System.Collections.ArrayList = Nothing      '表示するテキストを保存

    'システムごとに置き換わる文字列を定義
    Private mVALUEFIX県 As String
    ''' <summary>
    ''' Replacement values for the fixed keys KEYFIX県 and KEYFIX新住所地, used only while CreateData
    ''' builds default texts. The constructor sets them empty and setSystemSetting gives them their
    ''' real values.
    ''' </summary>
    Private mVALUEFIX新住所地 As String
#End Region
    '有権者に対する情報              Person     Inf[]
    '検索処理における情報           Search     Inf[]
    '受付処理における情報           Accept     Inf[]
    '印刷処理における情報           Print      Inf[]
    '共通の情報                     Other      Inf[]
    Public Const KEYFIX新住所地 As String = "新住所地"              'システム固定
    ''' <summary>
    ''' Fixed keys are replaced once, at CreateData time, not per display. KEYFIX県 is one bare
    ''' character, so replacing it changes every occurrence of that character in a text.
    ''' getReplaceFixKey assigns it to a single ID, whose default text uses the character only in
    ''' that replaceable sense.
    ''' </summary>
    Public Const KEYFIX県 As String = "県"
    ''' <summary>
    ''' Placeholders that callers fill at display time. getReplaceKey gives each ID an ordered list
    ''' of these keys, and getMessageText replaces the Nth key with the Nth caller value.
    ''' </summary>
    Public Const KEY受付場所 As String = "[受付場所]"
    Public Const KEY受付可能場所 As String = "[受付可能場所]"
    Public Const KEY再転入回復日 As String = "[再転入回復日]"
    Public Const KEY再転入後三カ月 As String = "[再転入後三カ月]"
    Public Const KEY台帳登録日 As String = "[台帳登録日]"
    ''' <summary>
    ''' KEY項目名 is also written out literally as "[項目名]" in the default text of PRINTINF項目未指定; it is
    ''' substituted there only because that literal equals this constant.
    ''' </summary>
    Public Const KEY項目名 As String = "[項目名]"
    Public Const KEY表示件数 As String = "[表示件数]"
    ''' <summary>
    ''' KEY処理名 is "[処理]", the same characters that ACCEPTINF不可選挙選択 writes literally in its default
    ''' text, so substitution reaches that text too.
    ''' </summary>
    Public Const KEY処理名 As String = "[処理]"
    Public Const KEY処理日名 As String = "[処理日]"
    Public Const KEY処理日名投票日 As String = "[投票日]"
    Public Const KEY処理日名受理日 As String = "[受理日]"
    Public Const KEY統計時刻 As String = "[統計時刻]"
    Public Const KEYF3クリア As String = "[F3クリア]"
    Public Const KEYF4クリア As String = "[F4クリア]"
    Public Const KEY投票事由 As String = "[投票事由]"
    Public Const KEY選挙名 As String = "[選挙名]"

    '初期化処理に掛ける入り口
    Public Sub New()
        ' The list starts empty, so any lookup before CreateData finds nothing. Show and StackShow
        ' then return True, and DoEffectOnly returns an empty string.
        mMessages = New System.Collections.ArrayList
        ' Empty until setSystemSetting runs; if CreateData never runs, no fixed key is ever
        ' replaced.
        mVALUEFIX県 = String.Empty
        mVALUEFIX新住所地 = String.Empty
        ' The stack is left Nothing; Stack creates it on demand, and StackClear and showMessage
        ' check for Nothing before touching it.
        mTextStack = Nothing
    End Sub

    'DB設定可能になったタイミングで呼び出しメッセージデータを作成する
    Public Sub CreateData()
        ' Rebuilds the whole catalogue and may be called again: the list is cleared and refilled,
        ' and the system settings and message master table are read again each time. If the
        ' database object is missing or not created, or setSystemSetting recorded an error in
        ' DbEX, no table is read and every message keeps its built-in defaults.
        Dim Ds As DataTable = Nothing
        ' Clearing both fields first means a DbEX left over from an earlier call cannot block this
        ' run's master-table query.
        DbSql = Nothing
        DbEX = Nothing

        ' Must run before the loop because it sets the fixed-key values used in the replacements
        ' below. It can also set DbEX, which then skips the master-table query.
        Me.setSystemSetting()
        If AppGlobal.DB IsNot Nothing Then
            If AppGlobal.DB.IsCreated Then
                ' Tests the DbEX that setSystemSetting may have just set; a failed settings query
                ' therefore means no message overrides are loaded either.
                If Me.DbEX Is Nothing Then
                    Try
                        ' Rows are ordered by ID and then 画面種別. The table is not read here
                        ' directly but is handed to each message object's GetValue inside the
                        ' loop.
                        Dim stSQL As String = "SELECT * FROM [メッセージマスタ] ORDER BY [ID]ASC,[画面種別]ASC;"

                        Ds = AppGlobal.DB.GetDataTable(stSQL)
                        ' DbSql is assigned only after GetDataTable returns. If the query throws,
                        ' DbSql still holds the query setSystemSetting ran, Ds stays Nothing, and
                        ' DbEX records the exception.
                        Me.DbSql = stSQL
                    Catch ex As Exception
                        Me.DbEX = ex
                    End Try
                End If
            End If
        End If

        ' Needed after Dispose, which sets the list to Nothing. Clear makes a repeated call
        ' replace the entries rather than append a second set.
        If Me.mMessages Is Nothing Then Me.mMessages = New System.Collections.ArrayList
        Me.mMessages.Clear()

        Dim eid As MessageID
        ' Enum.GetValues returns the values sorted by value, so the list and GetEditList follow ID
        ' order.
        For Each eid In System.Enum.GetValues(GetType(MessageID))
            'パッと見て仕様が分からないので一旦未使用
            If eid = MessageID.ACCEPTQUS受付実施受付不可あり Then
                ' No MessageValue is created for this ID, so getFromID returns Nothing for it.
                ' Show and StackShow then return True, DoEffectOnly returns an empty string, and
                ' Stack queues nothing, even though the per-ID tables below still have entries for
                ' it.
                Continue For
            End If

            Dim ShowKind As MessageShowKind
            Dim stText As String
            Dim isText As Boolean
            Dim isIcon As Boolean
            Dim isEditBox As Boolean
            Dim intEditLevel As Integer
            Dim isEditShowKind As Boolean
            Dim isAlert As Boolean
            Dim stName As String
            Dim stExplanation As String
            Dim bolShow2 As Boolean
            Dim bolShow3 As Boolean

            ' The default text still contains the fixed keys at this point; they are replaced
            ' next, before the object is created.
            stText = Me.getDefaultText(eid)
            ' getReplaceFixKey returns at most one key per ID, so at most one of the two tests
            ' fires for a message. The "県" literal tested inside is the same text as KEYFIX県, and
            ' String.Equals compares ordinally, unaffected by Option Compare Text. Example: if the
            ' prefecture name ends in 都, each 県 in 県内転出者 and 県政選挙 becomes 都.
            For Each strKey As String In Me.getReplaceFixKey(eid)
                If strKey.Equals("県") Then
                    '"県"を置き換えるなら、これまでの置き換えを壊すことになる。
                    stText = stText.Replace(MessageSetting.KEYFIX県, mVALUEFIX県)
                End If
                ' With the default value the text replaces 新住所地 with itself, so the message reads
                ' the same as its built-in text.
                If strKey.Equals(KEYFIX新住所地) Then
                    stText = stText.Replace(MessageSetting.KEYFIX新住所地, mVALUEFIX新住所地)
                End If

            Next

            ' Each remaining attribute comes from its per-ID table in the last region. An ID
            ' missing from a table gets that table's fallback: an empty name or explanation,
            ' ShowKind NONE, or EDIT_LOCK_LEVEL.
            stName = Me.getName(eid)
            ' This default kind also reaches showMessage separately, through getDefaultShowKind,
            ' where it decides the result when nothing is shown.
            ShowKind = Me.getDefaultShowKind(eid)
            stExplanation = Me.getExplanation(eid)
            ' 90 or EDIT_LOCK_LEVEL; GetEditList compares this against the current user's Level.
            intEditLevel = Me.getEditableLevel(eid)
            isEditShowKind = Me.getEditShowKind(eid)
            isText = Me.getEditText(eid)
            isIcon = Me.getEditIcon(eid)
            isEditBox = Me.getEditBox(eid)
            ' IsAlert later becomes the dialog's EnterClick setting, which is its negation.
            isAlert = Me.getIsAlert(eid)

            ' Both flags are set to True for every message; no table supplies them.
            bolShow2 = True
            bolShow3 = True
            ' The object is created from defaults first, so it exists with them even when Ds is
            ' Nothing.
            Dim objMes As MessageValue = New MessageValue(eid, stName, stText, ShowKind, stExplanation, intEditLevel, isEditShowKind, isText, isIcon, bolShow2, bolShow3, isEditBox, isAlert)
            If Ds IsNot Nothing Then
                Try
                    ' Any exception from GetValue is swallowed and the object is still added, so a
                    ' failure for one ID does not stop the remaining IDs from loading.
                    objMes.GetValue(Ds)
                Catch ex As Exception

                End Try
            End If

            Me.mMessages.Add(objMes)
        Next
        ' The table is disposed only after every message object has read it.
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
    End Sub

    'メッセージクリア
    Public Sub Dispose()
        ' After Dispose both lists are Nothing. Lookups then find nothing until CreateData runs
        ' again, while Stack recreates the queue on demand.
        If Me.mTextStack IsNot Nothing Then Me.mTextStack.Clear()
        Me.mTextStack = Nothing
        If Me.mMessages IsNot Nothing Then Me.mMessages.Clear()
        Me.mMessages = Nothing
    End Sub

    ''' <summary>
    ''' Returns a new list of the stored message objects whose EditLevel the current user reaches.
    ''' Example: a message at level 90 is listed for a user of level 90 or more, while one left at
    ''' EDIT_LOCK_LEVEL is normally left out. AppGlobal.User is read once per stored message, so it
    ''' must be set whenever the catalogue is not empty.
    ''' </summary>
    Public Function GetEditList() As System.Collections.ArrayList

        Dim List As System.Collections.ArrayList = New System.Collections.ArrayList
        If Me.mMessages IsNot Nothing Then
            Dim intI As Integer
            Dim objMes As MessageValue
            For intI = 0 To (Me.mMessages.Count() - 1)
                objMes = Me.mMessages(intI)
                ' The test is >=, so a user exactly at a message's level is allowed.
                If AppGlobal.User.Level >= objMes.EditLevel Then
                    List.Add(objMes)
                End If
            Next
        End If
        ' An empty list is returned after Dispose or before CreateData, never Nothing.
        Return List
    End Function

    ''' <summary>
    ''' メッセージ出力しないメッセージ処理
    ''' </summary>
    ''' <param name="intID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoEffectOnly(ByRef intID As MessageID) As String
        ' The DoEffectOnly overloads fill missing arguments with empty strings and all end in the
        ' four-argument form. This path passes at most two placeholder values, and no parameter is
        ' assigned anywhere, so ByRef never changes a caller's variables.
        Return DoEffectOnly(strMessageAdd:=String.Empty, intID:=intID, strValue1:=String.Empty, strValue2:=String.Empty)
    End Function

    ''' <summary>
    ''' メッセージ出力しないメッセージ処理
    ''' </summary>
    ''' <param name="intID"></param>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoEffectOnly(ByRef intID As MessageID, ByRef strValue As String) As String
        ' A single value fills only the first key of the message's list.
        Return DoEffectOnly(strMessageAdd:=String.Empty, intID:=intID, strValue1:=strValue, strValue2:=String.Empty)
    End Function

    ''' <summary>
    ''' メッセージ出力しないメッセージ処理
    ''' </summary>
    ''' <param name="intID"></param>
    ''' <param name="strValue1"></param>
    ''' <param name="strValue2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoEffectOnly(ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String) As String
        ' Two values fill the first two keys; a third key stays in the text as written.
        Return DoEffectOnly(strMessageAdd:=String.Empty, intID:=intID, strValue1:=strValue1, strValue2:=strValue2)
    End Function

    ''' <summary>
    ''' メッセージ出力しないメッセージ処理
    ''' </summary>
    ''' <param name="intID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoEffectOnly(ByRef strMessageAdd As String, ByRef intID As MessageID) As String
        ' The add string reaches getMessageText as its suffix argument, so it is appended after
        ' the message text.
        Return DoEffectOnly(strMessageAdd:=strMessageAdd, intID:=intID, strValue1:=String.Empty, strValue2:=String.Empty)
    End Function

    ''' <summary>
    ''' メッセージ出力しないメッセージ処理
    ''' </summary>
    ''' <param name="intID"></param>
    ''' <param name="strValue1"></param>
    ''' <param name="strValue2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoEffectOnly(ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String) As String
        ' Produces a message as one line of text and plays its flash and sound, with no dialog or
        ' status bar. The stack is cleared first, so texts queued by Stack are discarded, not
        ' included. An unknown ID or ShowKind NONE returns an empty string and plays no effect.
        Me.StackClear()
        Dim objMessage As MessageValue = Me.getFromID(intID)
        ' Unknown here also covers ACCEPTQUS受付実施受付不可あり, for which CreateData creates no object.
        If objMessage Is Nothing Then Return String.Empty
        ' NONE is checked on the stored object, not on the built-in default.
        If objMessage.ShowKind = MessageShowKind.NONE Then
            objMessage = Nothing
            Return String.Empty
        End If
        ' Only two values are passed. A message with a third key, such as SEARCHINF受付場所受付不可開票区,
        ' therefore keeps its third placeholder as literal text here, whereas the two-value Show
        ' overloads pass an empty third value and remove it.
        Dim strValues(1) As String
        strValues(0) = strValue1
        strValues(1) = strValue2

        ' Empty prefix and strMessageAdd as suffix: the add string always ends up after the text.
        Dim strText As String = Me.getMessageText(objMessage, strValues, String.Empty, strMessageAdd)
        ' Line-break markers become spaces. NewLine (CR LF) is replaced before lone CR and LF, so
        ' a CR LF pair yields one space, not two. Example: "A↓B" & CRLF & "C" becomes "A B C".
        strText = strText.Replace("↓", " ")
        strText = strText.Replace(ControlChars.NewLine, " ")
        strText = strText.Replace(ControlChars.Cr, " ")
        strText = strText.Replace(ControlChars.Lf, " ")
        ' Flash and sound use the message's stored settings; unlike showMessage, no dialog takes
        ' over the sound here.
        MessageEffector.BackFlash(objMessage.BackFlashCount, objMessage.BackFlashTime, objMessage.BackFlashColor1, objMessage.BackFlashColor2, False)
        MessageEffector.PlaySound(objMessage.SoundKind, objMessage.SoundLocation)

        ' The flattened text goes back to the caller, which decides where to put it.
        Return strText
    End Function

    'RRGGBB形式の色として有効な値かどうかを判定
    Public Function IsColor(ByRef intRRGGBB As Integer) As Boolean
        ' Accepts exactly the 24-bit range 0 to &HFFFFFF (16777215), with no alpha byte. Example:
        ' -1 fails, and &HFF8000 (16744448) passes. showMessage requires both box colours to pass
        ' before it builds opaque colours from them.
        Return intRRGGBB >= 0 And intRRGGBB <= 16777215
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID) As Boolean
        ' The Show overloads only supply defaults (empty prefix, suffix and values, bolNoFocus
        ' False) and all reach the eight-argument form, which calls showMessage without the stack.
        ' Their result is showMessage's result; see the rules stated there.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, String.Empty, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID) As Boolean
        ' With one add string it becomes the suffix; only the overloads with two add strings set a
        ' prefix.
        Return (Me.Show(frmOwner, String.Empty, strMessageAdd, intID, String.Empty, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd1 As String, ByRef strMessageAdd2 As String, ByRef intID As MessageID) As Boolean
        ' strMessageAdd1 is put before the composed text and strMessageAdd2 after it.
        Return (Me.Show(frmOwner, strMessageAdd1, strMessageAdd2, intID, String.Empty, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef bolNoFocus As Boolean) As Boolean
        ' bolNoFocus is used as given for BOX_OK dialogs. For yes/no dialogs showMessage may
        ' override it, depending on the ID and the owner's type.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, String.Empty, String.Empty, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue As String) As Boolean
        ' One value fills the first key only. The seven-argument form sets the other two values to
        ' empty strings, so any second or third key is removed from the text.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, strValue, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue As String) As Boolean
        ' Suffix plus one value; the prefix stays empty.
        Return (Me.Show(frmOwner, String.Empty, strMessageAdd, intID, strValue, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String) As Boolean
        ' Values map by position onto getReplaceKey's list: the first value replaces the first key
        ' everywhere in the text, the second the second key.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, strValue1, strValue2, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    ''' <param name="strValue3">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef strValue3 As String) As Boolean
        ' Three values pass straight to the eight-argument form. No key list in getReplaceKey is
        ' longer than three, so this covers every placeholder.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, strValue1, strValue2, strValue3, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String) As Boolean
        ' The seven-argument form fills the third value with an empty string, so a third key in
        ' the message is deleted from the text rather than left visible.
        Return (Me.Show(frmOwner, String.Empty, strMessageAdd, intID, strValue1, strValue2, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    ''' <param name="strValue3">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef strValue3 As String) As Boolean
        ' Prefix empty, strMessageAdd appended, all three values passed through.
        Return (Me.Show(frmOwner, String.Empty, strMessageAdd, intID, strValue1, strValue2, strValue3, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue As String, ByRef bolNoFocus As Boolean) As Boolean
        ' Like the one-value form but with the caller's bolNoFocus.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, strValue, String.Empty, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef bolNoFocus As Boolean) As Boolean
        ' Two values plus the caller's bolNoFocus; the third value is empty.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, strValue1, strValue2, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    ''' <param name="strValue3">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef strValue3 As String, ByRef bolNoFocus As Boolean) As Boolean
        ' Three values plus the caller's bolNoFocus, with no add strings.
        Return (Me.Show(frmOwner, String.Empty, String.Empty, intID, strValue1, strValue2, strValue3, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd1 As String, ByRef strMessageAdd2 As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef bolNoFocus As Boolean) As Boolean
        ' The third value is forced to an empty string here; this is the form the shorter
        ' overloads go through.
        Return (Me.Show(frmOwner, strMessageAdd1, strMessageAdd2, intID, strValue1, strValue2, String.Empty, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    ''' <param name="strValue3">メッセージに表示させたい値</param>
    Public Function Show(ByRef frmOwner As FormBasis, ByRef strMessageAdd1 As String, ByRef strMessageAdd2 As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef strValue3 As String, ByRef bolNoFocus As Boolean) As Boolean
        ' The only Show overload that calls showMessage. bolUseStack False means queued texts are
        ' not shown, yet showMessage still clears them, so a Show call between Stack and StackShow
        ' loses the queue.
        Return (Me.showMessage(frmOwner, intID, New String() {strValue1, strValue2, strValue3}, bolNoFocus, strMessageAdd1, strMessageAdd2, False))
    End Function

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Sub Stack(ByRef intID As MessageID)
        ' The Stack overloads default missing adds and values to empty strings and end in the
        ' five-argument form; the single add string always becomes a suffix.
        Me.Stack(String.Empty, intID, String.Empty, String.Empty)
    End Sub

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Sub Stack(ByRef strMessageAdd As String, ByRef intID As MessageID)
        ' Add string only, no values; any keys in the message are replaced with empty strings.
        Me.Stack(strMessageAdd, intID, String.Empty, String.Empty)
    End Sub

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Sub Stack(ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String)
        ' Two values; the third is passed as an empty string by the next form.
        Me.Stack(String.Empty, intID, strValue1, strValue2)
    End Sub

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Sub Stack(ByRef intID As MessageID, ByRef strValue As String)
        ' One value fills the first key; further keys are replaced with empty strings.
        Me.Stack(String.Empty, intID, strValue, String.Empty)
    End Sub

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Sub Stack(ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue As String)
        ' Suffix and one value; the second and third values are empty.
        Me.Stack(strMessageAdd, intID, strValue, String.Empty)
    End Sub

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Sub Stack(ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String)
        ' Passes an empty third value, so a third key is removed from the queued text.
        Me.Stack(strMessageAdd, intID, strValue1, strValue2, String.Empty)
    End Sub

    ''' <summary>
    ''' メッセージをスタックにためる
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    ''' <param name="strValue3">メッセージに表示させたい値</param>
    Public Sub Stack(ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef strValue3 As String)
        ' Composes the text now and queues it, with nothing shown and no flash or sound. An
        ' unknown ID queues nothing. ShowKind is not checked, so a message set to NONE is still
        ' queued and appears if a later StackShow displays its own message.
        Dim objMessage As MessageValue = Me.getFromID(intID)
        If objMessage Is Nothing Then Return
        ' The queue is created on demand, so Stack works even after Dispose set it to Nothing.
        If Me.mTextStack Is Nothing Then Me.mTextStack = New System.Collections.ArrayList

        ' The prefix slot is empty; strMessageAdd is appended as a suffix, as in the other paths.
        Me.mTextStack.Add(Me.getMessageText(objMessage, New String() {strValue1, strValue2, strValue3}, String.Empty, strMessageAdd))
    End Sub

    ''' <summary>
    ''' メッセージスタックリストをクリアする
    ''' </summary>
    Public Sub StackClear()
        ' Empties the queue but keeps the list; when nothing was ever stacked the list is Nothing
        ' and the call does nothing.
        If Me.mTextStack IsNot Nothing Then Me.mTextStack.Clear()
    End Sub

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef intID As MessageID) As Boolean
        ' The StackShow overloads mirror Show but always reach showMessage with bolUseStack True,
        ' so queued texts are shown before this message in the same output.
        Return (Me.StackShow(frmOwner, String.Empty, intID, String.Empty, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID) As Boolean
        ' The add string becomes the suffix of this message's text, not of the stacked texts.
        Return (Me.StackShow(frmOwner, strMessageAdd, intID, String.Empty, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef bolNoFocus As Boolean) As Boolean
        ' Same defaults as the shortest form, with the caller's bolNoFocus.
        Return (Me.StackShow(frmOwner, String.Empty, intID, String.Empty, String.Empty, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue As String) As Boolean
        ' One value fills the first key; later keys become empty.
        Return (Me.StackShow(frmOwner, String.Empty, intID, strValue, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue As String) As Boolean
        ' Suffix plus one value.
        Return (Me.StackShow(frmOwner, strMessageAdd, intID, strValue, String.Empty, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String) As Boolean
        ' Two values; the third key, if any, becomes empty.
        Return (Me.StackShow(frmOwner, String.Empty, intID, strValue1, strValue2, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String) As Boolean
        ' Suffix plus two values.
        Return (Me.StackShow(frmOwner, strMessageAdd, intID, strValue1, strValue2, False))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValue As String, ByRef bolNoFocus As Boolean) As Boolean
        ' One value with the caller's bolNoFocus.
        Return (Me.StackShow(frmOwner, String.Empty, intID, strValue, String.Empty, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue As String, ByRef bolNoFocus As Boolean) As Boolean
        ' Suffix, one value and the caller's bolNoFocus.
        Return (Me.StackShow(frmOwner, strMessageAdd, intID, strValue, String.Empty, bolNoFocus))
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef bolNoFocus As Boolean) As Boolean
        ' Adds the empty third value before the final form.
        Return (Me.StackShow(frmOwner, strMessageAdd, intID, strValue1, strValue2, String.Empty, bolNoFocus))
    End Function
    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValue1">メッセージに表示させたい値</param>
    ''' <param name="strValue2">メッセージに表示させたい値</param>
    ''' <param name="strValue3">メッセージに表示させたい値</param>
    Public Function StackShow(ByRef frmOwner As FormBasis, ByRef strMessageAdd As String, ByRef intID As MessageID, ByRef strValue1 As String, ByRef strValue2 As String, ByRef strValue3 As String, ByRef bolNoFocus As Boolean) As Boolean
        ' Unlike Show, no prefix is ever passed and the add string is always a suffix. bolUseStack
        ' True makes showMessage join the queued texts with ↓ and put them before this message's
        ' text.
        Return (Me.showMessage(frmOwner, intID, New String() {strValue1, strValue2, strValue3}, bolNoFocus, String.Empty, strMessageAdd, True))
    End Function

#Region "内部制御"

    ''' <summary>
    ''' メッセージを生成して返す
    ''' </summary>
    ''' <param name="objMessage">取り出したいメッセージオブジェクト</param>
    ''' <param name="strValues">メッセージ中に表示したい文字列の配列</param>
    ''' <returns>生成したメッセージ文字列</returns>
    Private Function getMessageText(ByRef objMessage As MessageValue, ByRef strValues() As String, ByRef strMessageAdd1 As String, ByRef strMessageAdd2 As String) As String
        ' Builds the display text in a fixed order: placeholder substitution, then prefix, then
        ' suffix, then the memo override. Callers must pass add strings that are not Nothing,
        ' since their Length is read. Every public path passes String.Empty or the caller's
        ' string.
        Dim strText As String
        Dim strSources() As String

        ' The text stored on the message object, after CreateData replaced its fixed keys and the
        ' object read the master table.
        strText = objMessage.Text
        ' Which placeholders are filled is decided by getReplaceKey for the ID, not by scanning
        ' the text. A bracketed word in a text whose ID lists no keys therefore stays as written.
        strSources = Me.getReplaceKey(objMessage.ID)
        ' An ID with no keys gets the zero-length array, and the text passes through unchanged.
        If strSources.Length > 0 Then
            ' A Nothing array skips substitution entirely, leaving every key visible.
            If strValues IsNot Nothing Then
                Dim intI As Integer
                ' The Nth key is replaced by the Nth value everywhere it occurs. The loop stops at
                ' the shorter of the two lists, so extra values are ignored and extra keys stay as
                ' literal text. Example: ACCEPTQUS受付実施受付不可あり lists [処理] twice; the first pass
                ' replaces both occurrences with value 0, and value 2 then finds nothing to
                ' replace.
                For intI = 0 To (strSources.Length - 1)
                    ' Stops when the values run out before the keys.
                    If strValues.Length <= intI Then Exit For
                    ' String.Replace with a Nothing value removes the key instead of throwing, so
                    ' a Nothing value deletes its placeholder just as an empty string does.
                    strText = strText.Replace(strSources(intI), strValues(intI))
                Next
            End If
        End If

        ' The prefix goes before everything, including text that came from substituted values.
        If strMessageAdd1.Length > 0 Then
            strText = strMessageAdd1 & strText
        End If


        ' The suffix is joined directly, with no separator; callers include any marker they want.
        If strMessageAdd2.Length > 0 Then
            strText = strText & strMessageAdd2
        End If

        ' For the memo message the whole result becomes the first value, discarding the stored
        ' text, the prefix and the suffix. With no value the result is the text built so far,
        ' which for the empty default is just prefix plus suffix.
        If objMessage.ID = MessageID.PERSONINFメモ Then
            If strValues IsNot Nothing Then
                If strValues.Length > 0 Then
                    strText = strValues(0)
                End If
            End If
        End If
        ' A display string is returned even when nothing was substituted; callers decide what to
        ' do with an empty one.
        Return strText
    End Function


    ''' <summary>
    ''' オブジェクトから文字列を取り出す
    ''' </summary>
    ''' <param name="objValue">文字列を抽出するオブジェクト</param>
    ''' <param name="strNull">DBNullだった場合の値</param>
    ''' <returns>抽出文字列もしくはNullの時の置き換え文字列</returns>
    Private Function getString(ByRef objValue As Object, ByVal strNull As String) As String
        ' Converts a DataRow cell to a string. DBNull gives strNull, a String is returned as is,
        ' and any other type falls back to ToString through the caught cast exception.
        If IsDBNull(objValue) Then Return strNull

        ' A Nothing value passes the DBNull test, and DirectCast of Nothing to String yields
        ' Nothing without throwing, so Nothing is returned.
        Dim strResult As String
        Try
            strResult = DirectCast(objValue, String)
        Catch ex As Exception
            ' Reached for non-string cells, such as numbers, whose ToString text is returned.
            strResult = CType(objValue.ToString, String)
        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' 外部設定項目を読み込む
    ''' </summary>
    Private Sub setSystemSetting()
        ' Loads the two fixed-key values that CreateData uses. The prefecture value starts as
        ' KEYFIX県 and the new-address value as KEYFIX新住所地; each changes only when a usable setting
        ' is found.
        Dim objDs As DataTable = Nothing

        ' The default is set before any check, so an absent system object or database still leaves
        ' a complete value.
        Me.mVALUEFIX県 = KEYFIX県
        If AppGlobal.System IsNot Nothing Then
            If AppGlobal.System.PrefectureName IsNot Nothing Then
                ' Only the last character of PrefectureName is used, and only when the name is
                ' longer than one character. Example: a three-character name gives Substring(2),
                ' its final character; a name of one character, or an empty one, keeps 県.
                If AppGlobal.System.PrefectureName.Length > 1 Then
                    Me.mVALUEFIX県 = AppGlobal.System.PrefectureName.Substring(AppGlobal.System.PrefectureName.Length - 1)
                End If
            End If
        End If

        ' The default stays unless the query below finds a non-blank name.
        Me.mVALUEFIX新住所地 = KEYFIX新住所地

        ' A failed query only records DbEX and leaves strValue Nothing, which keeps the default.
        ' Because DbEX is then set, CreateData skips loading the message master table.
        If AppGlobal.DB IsNot Nothing Then
            If AppGlobal.DB.IsCreated Then
                Dim strValue As String = Nothing
                objDs = Nothing
                Try
                    Dim stSQL As String

                    Try
                        ' Takes DataS of the first row with CodeI 32 as the name; further rows are
                        ' ignored. DbSql is set before the query here, so it names this query even
                        ' if the query throws.
                        stSQL = "SELECT [DataS]AS[名称] FROM [異動事由一般マスタ] WHERE [CodeI]=32;"
                        Me.DbSql = stSQL
                        objDs = AppGlobal.DB.GetDataTable(stSQL)
                        ' An empty result leaves strValue Nothing and the default in place.
                        If objDs.Rows.Count > 0 Then
                            ' A DBNull cell becomes Nothing through getString's strNull argument
                            ' and is treated like a missing row.
                            strValue = Me.getString(objDs.Rows(0)("名称"), Nothing)
                        End If
                    Catch ex As Exception
                        Me.DbEX = ex
                        strValue = Nothing
                    End Try
                Finally
                    ' The Finally disposes the table whether the read succeeded or the inner Catch
                    ' ran.
                    If objDs IsNot Nothing Then
                        objDs.Dispose()
                        objDs = Nothing
                    End If
                End Try

                ' The value is trimmed and used only if something remains, so a name made only of
                ' spaces keeps the default.
                If strValue IsNot Nothing Then
                    strValue = strValue.Trim
                    If strValue.Length > 0 Then
                        Me.mVALUEFIX新住所地 = strValue
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="intID">メッセージコード。システムメッセージテーブルの登録に依存</param>
    ''' <param name="strValues">メッセージに表示させたい文字列の配列</param>
    Private Function showMessage(ByRef frmOwner As FormBasis, ByRef intID As MessageID, ByRef strValues() As String, ByRef bolNoFocus As Boolean, ByRef strMessageAdd1 As String, ByRef strMessageAdd2 As String, ByRef bolUseStack As Boolean) As Boolean
        ' Central display routine. Results: True for an unknown ID. For ShowKind NONE, a
        ' status-bar message or the memo, True unless the ID's built-in default kind is
        ' BOX_YESNO_N. For a dialog with text, True only when it reports OK. For a dialog with
        ' empty text, True. The stack is cleared on every path, used or not.
        Dim objMessage As MessageValue
        objMessage = getFromID(intID)
        ' An unknown ID shows nothing, plays no effect and answers True, which also covers
        ' ACCEPTQUS受付実施受付不可あり.
        If objMessage Is Nothing Then
            Me.StackClear()
            Return True
        End If

        Dim bolResult As Boolean = True
        ' The default result comes from the built-in table through getDefaultShowKind, not from
        ' objMessage.ShowKind. Example: ACCEPTQUS拒否実施 defaults to BOX_YESNO_N, so if its stored
        ' kind is NONE the call returns False, as if No were chosen; ACCEPTQUS受付実施, a BOX_YESNO_Y
        ' message, would return True.
        If Me.getDefaultShowKind(intID) = MessageShowKind.BOX_YESNO_N Then
            bolResult = False
        End If

        ' A suppressed message shows nothing and plays no flash or sound, and the queued texts are
        ' dropped.
        If objMessage.ShowKind = MessageShowKind.NONE Then
            Me.StackClear()
            Return bolResult
        End If

        Dim strText As String
        ' Both adds are passed here, unlike Stack and DoEffectOnly, which only append.
        strText = Me.getMessageText(objMessage, strValues, strMessageAdd1, strMessageAdd2)

        ' Queued texts are joined with the ↓ marker, skipping empty ones, and placed before this
        ' message. Example: a queue of "A", "" and "B" with message text "C" gives "A↓B↓C"; with
        ' an empty message text it gives "A↓B".
        If bolUseStack Then
            If Me.mTextStack IsNot Nothing Then
                Dim strResult As String = String.Empty
                Dim intI As Integer
                Dim strAdd As String
                For intI = 0 To (Me.mTextStack.Count - 1)
                    strAdd = Me.mTextStack(intI)
                    ' An empty queued text adds no separator, so no doubled ↓ appears.
                    If strAdd.Length > 0 Then
                        If strResult.Length > 0 Then
                            strResult = strResult & "↓" & strAdd
                        Else
                            strResult = strAdd
                        End If
                    End If
                Next
                If strResult.Length > 0 Then
                    ' No trailing marker is added when the message's own text is empty.
                    If strText.Length > 0 Then
                        strText = strResult & "↓" & strText
                    Else

                        strText = strResult
                    End If
                End If
            End If
        End If

        'オンメモリな状態のべき等処理（肯否が処理後も同じ事及び繰り返し呼べる事）
        Me.StackClear()

        ' Exactly one of msg and accept, or neither, is set by the Select below. The code after it
        ' uses them to choose between ShowMemo, a dialog and nothing, and to choose where the
        ' sound is played.
        Dim msg As MessageDialog = Nothing
        Dim accept As FormBasisAccept = Nothing
        Select Case objMessage.ShowKind
            ' ↓ and line breaks become spaces, CR LF first so that it yields one space.
            Case MessageShowKind.STATUSBAR
                strText = strText.Replace("↓", " ")
                strText = strText.Replace(ControlChars.NewLine, " ")
                strText = strText.Replace(ControlChars.Cr, " ")
                strText = strText.Replace(ControlChars.Lf, " ")
                ' Only FormBasisAccept and 返戻登録_世帯一覧 owners get the text. For any other owner a
                ' STATUSBAR message shows nothing but still flashes and plays its sound. accept is
                ' set here as well, so ShowMemo runs afterwards for a FormBasisAccept owner.
                If TypeOf frmOwner Is FormBasisAccept Then
                    accept = CType(frmOwner, FormBasisAccept)
                    accept.LblStateBar.Text = strText
                    accept.TipStateBar.SetToolTip(accept.LblStateBar, strText)
                    ' The tooltip repeats the full text, useful when the label cuts it short.
                    accept.TipStateBar.Active = True
                ElseIf TypeOf frmOwner Is 返戻登録_世帯一覧 Then
                    ' Only the label is set for this owner; no tooltip and no accept, so ShowMemo
                    ' is not called.
                    CType(frmOwner, 返戻登録_世帯一覧).LblMessage.Text = strText
                End If
            ' The three box kinds share one dialog setup; only CancelVisible, FocusSetOk, the
            ' bolNoFocus override and the unshown result differ among them.
            Case MessageShowKind.BOX_OK, MessageShowKind.BOX_YESNO_Y, MessageShowKind.BOX_YESNO_N


                ' The memo message never builds a dialog. For a FormBasisAccept owner it is shown
                ' through ShowMemo after the Select. For any other owner nothing is shown, though
                ' the flash and sound still run.
                If intID = MessageID.PERSONINFメモ Then
                    If TypeOf frmOwner Is FormBasisAccept Then
                        accept = CType(frmOwner, FormBasisAccept)
                    End If
                Else
                    msg = New MessageDialog
                    ' Cancel is visible for both yes/no kinds, and EnterClick is the negation of
                    ' the message's IsAlert.
                    msg.MessageClear = True

                    '選択肢がある場合はキャンセルボタンを表示
                    msg.CancelVisible = objMessage.ShowKind <> MessageShowKind.BOX_OK

                    '警告の場合は、フォーカスを移動しない
                    msg.EnterClick = Not objMessage.IsAlert


                    '特定の処理の場合iniFocusを上書き
                    Dim bolia As Boolean = bolNoFocus
                    ' For yes/no dialogs the caller's bolNoFocus is overridden: False for the
                    ' accept-confirmation IDs listed, otherwise True whenever the owner is a
                    ' FormBasisAccept. A BOX_OK dialog always uses bolNoFocus as passed. Example:
                    ' OTHERQUS画面消去確認F3 on a FormBasisAccept owner gets True.
                    If objMessage.ShowKind <> MessageShowKind.BOX_OK Then
                        Select Case intID
                            Case MessageID.ACCEPTQUS受付実施
                                bolia = False
                            ' The second ID here never reaches this point, because CreateData
                            ' creates no object for it.
                            Case MessageID.ACCEPTQUS受付実施投票事由, MessageID.ACCEPTQUS受付実施受付不可あり
                                bolia = False
                            Case Else
                                ' For other owners bolNoFocus is left as the caller passed it.
                                If TypeOf frmOwner Is FormBasisAccept Then
                                    bolia = True
                                End If
                        End Select
                    End If

                    ' Called after the override, so the final value, not the caller's, reaches the
                    ' dialog.
                    msg.SetButtonDefault(bolia)

                    '初期フォーカスをOKボタンに設定
                    msg.FocusSetOk = (objMessage.ShowKind <> MessageShowKind.BOX_YESNO_N)
                    '返り値を設定
                    msg.ResultButtonOK = Windows.Forms.DialogResult.OK
                    ' OK maps to DialogResult.OK and Cancel to DialogResult.Cancel; the result
                    ' below tests only for OK.
                    msg.ResultButtonCancel = Windows.Forms.DialogResult.Cancel

                    Dim bolColor_b As Boolean = False
                    ' Custom colours apply only when both the back and the fore colour pass
                    ' IsColor; otherwise SetFormColor copies the owner's colours. &HFF000000 is
                    ' the Integer -16777216, so adding a 24-bit value sets alpha to 255 without
                    ' overflow. Example: back colour 255 gives -16776961, that is &HFF0000FF,
                    ' opaque blue.
                    If Me.IsColor(objMessage.BoxBackColor) Then
                        If Me.IsColor(objMessage.BoxForeColor) Then
                            msg.BackColor = Drawing.Color.FromArgb(&HFF000000 + objMessage.BoxBackColor)
                            msg.ForeColor = Drawing.Color.FromArgb(&HFF000000 + objMessage.BoxForeColor)
                            ' Buttons, including the focused button, use the same two colours as
                            ' the form.
                            msg.ButtonBackColor = msg.BackColor
                            msg.ButtonForeColor = msg.ForeColor
                            msg.ButtonFocusBackColor = msg.BackColor
                            msg.ButtonFocusForeColor = msg.ForeColor
                            bolColor_b = True
                        End If
                    End If
                    If Not bolColor_b Then
                        msg.SetFormColor(frmOwner)
                    End If

                    ' Title order: a non-empty BoxTitle wins, then the owner's caption, then the
                    ' resource Title when that caption is blank or only spaces.
                    msg.Text = frmOwner.Text
                    If msg.Text.Trim.Length < 1 Then
                        msg.Text = My.Resources.Title
                    End If
                    If objMessage.BoxTitle IsNot Nothing Then
                        If objMessage.BoxTitle.Length > 0 Then
                            msg.Text = objMessage.BoxTitle
                        End If
                    End If

                    ' The text still contains ↓ markers; they go to the dialog unchanged.
                    msg.MessageText = strText
                    ' The message source stays hidden in every dialog built here.
                    msg.MessageSourceVisible = False
                    ' Four system icons, or a CUSTOM icon loaded from IconLocation. If loading
                    ' fails, for example because the file is missing or unreadable, the dialog
                    ' simply has no icon and the call goes on. Any other kind means no icon.
                    Select Case objMessage.IconType
                        Case MessageIconKind.SYS_INFORMATION : msg.MessageIcon = Drawing.SystemIcons.Information
                        Case MessageIconKind.SYS_QUESTION : msg.MessageIcon = Drawing.SystemIcons.Question
                        Case MessageIconKind.SYS_WARNING : msg.MessageIcon = Drawing.SystemIcons.Warning
                        Case MessageIconKind.SYS_ERROR : msg.MessageIcon = Drawing.SystemIcons.Error
                        Case MessageIconKind.CUSTOM
                            Try
                                msg.MessageIcon = New Drawing.Icon(objMessage.IconLocation)
                            Catch ex As Exception
                                msg.MessageIcon = Nothing
                            End Try
                        Case Else
                            msg.MessageIcon = Nothing
                    End Select
                    ' The sound is given to the dialog instead of being played here; PlaySound
                    ' below runs only when no dialog was built or its text is empty.
                    msg.SoundKind = objMessage.SoundKind
                    msg.SoundLocation = objMessage.SoundLocation

                End If

        End Select

        ' The flash runs for every message that passed the NONE check, whatever its kind or owner.
        MessageEffector.BackFlash(objMessage.BackFlashCount, objMessage.BackFlashTime, objMessage.BackFlashColor1, objMessage.BackFlashColor2, False)
        ' In VB, strText = "" is True both for Nothing and for an empty string. The sound is
        ' played here when there is no dialog, or when a dialog was built but will not be shown
        ' because its text is empty.
        If msg Is Nothing Or strText = "" Then
            MessageEffector.PlaySound(objMessage.SoundKind, objMessage.SoundLocation)
        End If

        ' accept takes precedence, but the two are never both set, since the status-bar and memo
        ' branches build no dialog.
        If accept IsNot Nothing Then
            accept.ShowMemo()
        ElseIf msg IsNot Nothing Then
            ' A dialog with empty text is not shown and counts as True. Otherwise the result is
            ' read from ResultMessage right after Show, and anything other than DialogResult.OK
            ' gives False.
            If strText <> "" Then
                msg.Show()
                bolResult = (msg.ResultMessage = Windows.Forms.DialogResult.OK)
            Else
                bolResult = True
            End If

        End If

        ' Close and Dispose run for every dialog built, shown or not. IsDisposed is checked
        ' because Close may already have disposed the form.
        If msg IsNot Nothing Then
            msg.Close()
            If Not (msg.IsDisposed) Then
                msg.Dispose()
            End If
            msg = Nothing
        End If
        ' Only local references are cleared; the owner form is not changed.
        accept = Nothing
        ' For the status-bar and memo paths this is still the default-kind result computed near
        ' the start.
        Return bolResult
    End Function

#End Region

#Region "項目の取得・設定系"

    ''' <summary>
    ''' 指定されたIDに対応するメッセージオブジェクトを返す
    ''' </summary>
    ''' <param name="intID">メッセージ内部ID</param>
    ''' <returns>取得したメッセージオブジェクト。</returns>
    Private Function getFromID(ByRef intID As MessageID) As MessageValue
        ' Linear search that returns the first message object with the ID. It returns Nothing when
        ' the list is Nothing or empty, or lacks the ID.
        Dim intI As Integer
        Dim objMes As MessageValue = Nothing

        If Me.mMessages IsNot Nothing Then
            For intI = 0 To (Me.mMessages.Count() - 1)
                ' DirectCast expects every entry to be a MessageValue, which holds because
                ' CreateData adds only those.
                If DirectCast(Me.mMessages(intI), MessageValue).ID = intID Then
                    objMes = DirectCast(Me.mMessages(intI), MessageValue)
                    Exit For
                End If
            Next
        End If
        Return objMes
    End Function

    ''' <summary>
    ''' Name given to each message object at creation. VB Select Case does not fall through: a Case
    ''' with no statement matches and does nothing, so its ID ends at the final Return String.Empty.
    ''' Example: PERSONINF属性不一致受理一般 sits just above a named Case but still gets an empty name.
    ''' </summary>
    Private Function getName(ByRef intID As MessageID) As String
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                Case MessageID.PERSONINFメモ : Return "検索時の選挙人のメモ情報表示方法"
                Case MessageID.PERSONINF受付済 : Return "表示した選挙人が受付済"
                Case MessageID.PERSONINF新住所地未登録 : Return "新住所地での登録済の可能性あり"
                Case MessageID.PERSONINF再転入回復日あり : Return "再転入回復日の設定あり"
                Case MessageID.PERSONINF再転入日あり : Return "再転入後三カ月後の設定あり"
                Case MessageID.PERSONINF登録日指定 : Return "表示した選挙人は台帳登録日以降で受付可"
                Case MessageID.PERSONINF転出受付不能あり : Return "転出で受付不可になる選挙あり"
                Case MessageID.PERSONINF書類呈示引続居住証明 : Return "引続居住証明を呈示する必要あり"
                Case MessageID.PERSONINF書類呈示船員南極 : Return "証明書を呈示する必要あり(船員・南極)"
                Case MessageID.PERSONINF書類呈示船員南極不在一括 : Return "証明書を呈示する必要あり(船員・南極/一括)"
                Case MessageID.PERSONINF属性不一致交付 : Return "選挙人属性が異なるため交付できない"
                Case MessageID.PERSONINF属性不一致受理一般
                Case MessageID.PERSONINF属性不一致受理船員 : Return "選挙人属性が異なるため受理できない(船員)"
                Case MessageID.PERSONINF属性不一致受理南極 : Return "選挙人属性が異なるため受理できない(南極)"
            End Select
        End If

        ' In the search block only the IDs written with a Return have names; the rest get the
        ' empty string.
        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定
                Case MessageID.SEARCHINF再検索未設定
                Case MessageID.SEARCHINF日付不正
                Case MessageID.SEARCHINF検索不可画面属性
                Case MessageID.SEARCHINF検索不可画面バーコード
                Case MessageID.SEARCHINF世帯検索不能
                Case MessageID.SEARCHINF世帯検索対象未表示
                Case MessageID.SEARCHINF名簿番号入力不正
                Case MessageID.SEARCHINF名簿番号入力抜け
                Case MessageID.SEARCHINF入力不可項目入力済み
                Case MessageID.SEARCHINF抽出件数過多
                Case MessageID.SEARCHINF抽出なし : Return "選挙人の抽出結果なし"
                Case MessageID.SEARCHINF抽出なしバーコード : Return "バーコードに該当する選挙人の登録なし"
                Case MessageID.SEARCHINF抽出なし単身世帯
                Case MessageID.SEARCHINF受付可能選挙なし : Return "受付出来る選挙が無い選挙人を検索"
                Case MessageID.SEARCHINF受付可能選挙なし交付
                Case MessageID.SEARCHINF受付可能選挙なし受理
                Case MessageID.SEARCHINF受付可能選挙なし受理南極
                Case MessageID.SEARCHINF受付可能選挙なし受理船員
                Case MessageID.SEARCHINF受付可能選挙なし返票
                Case MessageID.SEARCHINF投票済み返票 : Return "返票出来る選挙が投票済みの選挙人を検索"
                Case MessageID.SEARCHINF受付場所受付不可開票区 : Return "端末の設置場所による開票区受付制限"
                Case MessageID.SEARCHINF端末受付不可管轄区 : Return "端末に設定された管轄区による受付制限"
                Case MessageID.SEARCHINF期日前対象者 : Return "期日前投票対象者を直接不在画面で検索"
                Case MessageID.SEARCHQUS期日前対象者 : Return "期日前投票対象者を直接不在画面で検索(期日前投票実施確認)"
                Case MessageID.SEARCHINF不在者対象者 : Return "直接不在対象者を期日前投票画面で検索"
                Case MessageID.SEARCHQUS不在者対象者 : Return "直接不在対象者を期日前投票画面で検索(不在者投票実施確認)"
                Case MessageID.SEARCHINF４抹最終投票日 : Return "４か月抹消により投票可能日が執行日より前までとなる選挙人を検索"
                Case MessageID.SEARCHINFコード桁数不正
            End Select
        End If

        ' Only four accept IDs have names. The last of them is never made into a MessageValue by
        ' CreateData, so its name is never used.
        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前 : Return "期日前投票の受付処理を実施"
                Case MessageID.ACCEPTINF受付完了期日前返票
                Case MessageID.ACCEPTINF受付完了当日 : Return "当日投票の受付処理を実施"
                Case MessageID.ACCEPTINF受付完了当日返票
                Case MessageID.ACCEPTINF受付完了不在直接
                Case MessageID.ACCEPTINF受付完了交付
                Case MessageID.ACCEPTINF受付完了一括交付
                Case MessageID.ACCEPTINF受付完了受理
                Case MessageID.ACCEPTINF受付完了一括受理
                Case MessageID.ACCEPTINF受付完了不在返票
                Case MessageID.ACCEPTINF受付完了返戻
                Case MessageID.ACCEPTINF受付完了代理
                Case MessageID.ACCEPTINF受付完了代理更新
                Case MessageID.ACCEPTINF受付完了再発行
                Case MessageID.ACCEPTINF取消完了
                Case MessageID.ACCEPTINF取消完了再発行
                Case MessageID.ACCEPTINF取消完了返戻
                Case MessageID.ACCEPTINF取消完了交付
                Case MessageID.ACCEPTINF取消完了受理
                Case MessageID.ACCEPTINF取消完了返票
                Case MessageID.ACCEPTQUS受付実施
                Case MessageID.ACCEPTQUS受付実施一括交付
                Case MessageID.ACCEPTQUS受付実施一括受理
                Case MessageID.ACCEPTQUS受付実施返戻世帯
                Case MessageID.ACCEPTQUS拒否実施
                Case MessageID.ACCEPTQUS拒否実施代理
                Case MessageID.ACCEPTQUS取消実施
                Case MessageID.ACCEPTQUS取消実施再発行
                Case MessageID.ACCEPTQUS取消実施返戻
                Case MessageID.ACCEPTQUS取消実施交付
                Case MessageID.ACCEPTQUS取消実施受理
                Case MessageID.ACCEPTQUS取消実施返票
                Case MessageID.ACCEPTQUS受付実施投票事由 : Return "４号事由または５号事由での受付確認　※受付画面制御設定で有効化"
                Case MessageID.ACCEPTQUS受付実施受付不可あり : Return "複数選挙で一部の選挙のみ受付できる場合の受付確認"
                Case MessageID.ACCEPTINF不在対象者
                Case MessageID.ACCEPTQUS不在対象者
                Case MessageID.ACCEPTINF不在対象選挙
                Case MessageID.ACCEPTQUS不在対象選挙
                Case MessageID.ACCEPTQUS不在対象期日前実施
                Case MessageID.ACCEPTINF期日前対象者
                Case MessageID.ACCEPTQUS期日前対象者
                Case MessageID.ACCEPTINF期日前対象選挙
                Case MessageID.ACCEPTQUS期日前対象選挙
                Case MessageID.ACCEPTQUS期日前対象不在実施
                Case MessageID.ACCEPTINF再発行不可
                Case MessageID.ACCEPTINF再発行不可処理日
                Case MessageID.ACCEPTQUS期日前再発行のみ
                Case MessageID.ACCEPTINF期日前再発行のみ
                Case MessageID.ACCEPTQUS当日再発行のみ
                Case MessageID.ACCEPTINF当日再発行のみ
                Case MessageID.ACCEPTQUS本日外受付
                Case MessageID.ACCEPTINF本日外受付当日
                Case MessageID.ACCEPTQUS立会人未設定受付
                Case MessageID.ACCEPTQUS代理補助者登録
                Case MessageID.ACCEPTINF不在投票日受理日より大
                Case MessageID.ACCEPTINF選挙未選択
                Case MessageID.ACCEPTINF不可選挙選択
                Case MessageID.ACCEPTINF不可選挙選択取消
                Case MessageID.ACCEPTINF受付日未指定
                Case MessageID.ACCEPTINF日付入力不正
                Case MessageID.ACCEPTINF項目未入力
                Case MessageID.ACCEPTINF項目未指定
                Case MessageID.ACCEPTINF項目未選択
                Case MessageID.ACCEPTINF項目設定不可
                Case MessageID.ACCEPTINF期日前不可端末
                Case MessageID.ACCEPTINF期日前拒否不可端末
                Case MessageID.ACCEPTINF当日不可端末
                Case MessageID.ACCEPTINF当日拒否不可端末
                Case MessageID.ACCEPTINF当日不可選挙選択
                Case MessageID.ACCEPTINF拒否不可画面
                Case MessageID.ACCEPTINF代理登録不可画面
                Case MessageID.ACCEPTINF代理投票未実行
                Case MessageID.ACCEPTINF代理投票済未選択
                Case MessageID.ACCEPTINF代理済投票以外選択
                Case MessageID.ACCEPTINF代理設定不能投票選択
                Case MessageID.ACCEPTINF代理設定可能投票未実行
                Case MessageID.ACCEPTINF代理設定可能投票未選択
                Case MessageID.ACCEPTINF返戻理由変更不可
                Case MessageID.ACCEPTINF返戻日変更不可
                Case MessageID.ACCEPTINF世帯一括件数過多
                Case MessageID.ACCEPTINF世帯一括該当なし
                Case MessageID.ACCEPTINF送付先内容確認
                Case MessageID.ACCEPTINF送付先内容確認未入力
                Case MessageID.ACCEPTINF取消不可画面
                Case MessageID.ACCEPTINF取消投票未実行
                Case MessageID.ACCEPTINF取消返戻未実行
                Case MessageID.ACCEPTINF取消返戻未実行世帯
                Case MessageID.ACCEPTINF取消返戻再発行済世帯
                Case MessageID.ACCEPTINF取消交付以外
                Case MessageID.ACCEPTINF取消受理以外
                Case MessageID.ACCEPTINF取消返票以外
                Case MessageID.ACCEPTINF取消当日以外
            End Select
        End If

        ' No print ID has a name; every one returns the empty string.
        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード
                Case MessageID.PRINTQUSラベル実行宛名施設
                Case MessageID.PRINTQUSラベル実行宛名個人
                Case MessageID.PRINTQUSラベル実行宛名送付先
                Case MessageID.PRINTQUSラベル実行宛名異動先
                Case MessageID.PRINTQUS実行入場券
                Case MessageID.PRINTQUS転用登録再発行日処理日
                Case MessageID.PRINTQUS転用登録再発行日返戻日
                Case MessageID.PRINTINFラベル実行不可画面
                Case MessageID.PRINTINF宛名施設該当なし
                Case MessageID.PRINTINF宛名送付先情報なし
                Case MessageID.PRINTINFバーコード対象未指定
                Case MessageID.PRINTINF宣誓書対象未指定
                Case MessageID.PRINTINF不在対象未指定
                Case MessageID.PRINTINF項目未指定
                Case MessageID.PRINTINF返戻受付なし
                Case MessageID.PRINTINF再発行受付なし
            End Select
        End If

        ' Five other-block IDs have names: the three screen-clear confirmations and the two
        ' barcode ones.
        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                Case MessageID.OTHERQUS画面消去確認F3 : Return "受付を行わずにF3の消去処理を実施"
                Case MessageID.OTHERQUS画面消去確認F4 : Return "受付を行わずにF4の消去処理を実施"
                Case MessageID.OTHERQUS画面消去確認ESC : Return "受付を行わずにESCの消去処理を実施"
                Case MessageID.OTHERQUS編集破棄
                Case MessageID.OTHERQUS編集破棄施設選択実施
                Case MessageID.OTHERQUS編集破棄画面終了
                Case MessageID.OTHERINFバーコード読取受付 : Return "受付ボタン上でバーコード読取を実施"
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : Return "受付を行わずにバーコード検索を実施"
                Case MessageID.OTHERQUS宛名番号検索による破棄確認
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認
                Case MessageID.OTHERQUS選挙人指定追加
                Case MessageID.OTHERQUS選挙人指定解除
                Case MessageID.OTHERINF選挙人交付済なし
                Case MessageID.OTHERINF選挙人指定追加不能
                Case MessageID.OTHERQUS当日投票数更新確認
                Case MessageID.OTHERQUS当日投票数更新完了
                Case MessageID.OTHERINF当日投票数システム日付不正
                Case MessageID.OTHERINF当日投票数該当情報なし
                Case MessageID.OTHERINF世帯情報使用不可端末
                Case MessageID.OTHERINF施設番号不正
                Case MessageID.OTHERINF施設番号未登録
                Case MessageID.OTHERINF選挙人指定重複
                Case MessageID.OTHERINF選挙人処理済
                Case MessageID.OTHERQUS選挙人指定重複追加確認
                Case MessageID.OTHERQUS選挙人処理済追加確認
                Case MessageID.OTHERINF項目未入力
                Case MessageID.OTHERINF項目未選択
                Case MessageID.OTHERINF項目入力値不正
                Case MessageID.OTHERINF項目選択不能
            End Select
        End If
        ' Also the result for any ID outside the five blocks.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Explanation handed to each message object at creation. It follows the same block and
    ''' empty-Case rules as getName, so an empty Case gives an empty explanation.
    ''' </summary>
    Private Function getExplanation(ByRef intID As MessageID) As String
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                ' This explanation says only the show kind, the flash and the sound take effect
                ' for the memo. showMessage builds no dialog for the memo, and getEditText,
                ' getEditIcon and getEditBox return False for it.
                Case MessageID.PERSONINFメモ : Return "選挙人に対するメモ情報の、検索時の表示状態を指定します。表示状態と背景画像の点滅・音声再生以外の情報は設定しても無視されます。"
                Case MessageID.PERSONINF受付済 : Return "検索された選挙人が、既に何らかの受付処理を行っている場合に表示されます。実施済みの処理の詳細が続いて表示されます。"
                Case MessageID.PERSONINF新住所地未登録 : Return "検索された選挙人が県内転出から３か月以上経過して執行日を迎える状態になっており、なおかつ新住所地とはなっていない場合に表示されます。"
                ' Explanations embed the KEY constants, so they name exactly the placeholders
                ' getReplaceKey fills; renaming a constant changes the explanation too.
                Case MessageID.PERSONINF再転入回復日あり : Return "検索された選挙人が再転入回復日を過ぎれば受付可能となる場合に表示されます。" & KEY再転入回復日 & "の部分は実際の該当する日付に置き換えられます。"
                Case MessageID.PERSONINF再転入日あり : Return "検索された選挙人が転出後再転入し三カ月を過ぎれば受付可能となる場合に表示されます。" & KEY再転入後三カ月 & "の部分は実際の該当する日付に置き換えられます。"
                Case MessageID.PERSONINF登録日指定 : Return "検索された選挙人が台帳登録日を過ぎれば受付可能となる場合に表示されます。" & KEY台帳登録日 & "の部分は実際の該当する日付に置き換えられます。"
                Case MessageID.PERSONINF転出受付不能あり : Return "検索された選挙人に、転出により受付不可な選挙がある場合に表示されます。該当の選挙名が続いて表示されます。"
                Case MessageID.PERSONINF書類呈示引続居住証明 : Return "引続居住証明の呈示が必要な場合に表示されます。"
                Case MessageID.PERSONINF書類呈示船員南極 : Return "受付画面で検索された選挙人の属性が船員・南極となる場合に表示されます。"
                Case MessageID.PERSONINF書類呈示船員南極不在一括 : Return "不在者投票の一括交付画面で属性が船員・南極となる選挙人が含まれる場合に表示されます。"
                Case MessageID.PERSONINF属性不一致交付 : Return "船員投票の交付画面で検索された選挙人の属性が船員とは異なっており、基本設定で属性の異なる選挙人の受付を禁止している場合に表示されます。"
                Case MessageID.PERSONINF属性不一致受理一般
                Case MessageID.PERSONINF属性不一致受理船員 : Return "船員投票の受理画面で検索された選挙人の属性が船員とは異なっており、基本設定で属性の異なる選挙人の受付を禁止している場合に表示されます。"
                Case MessageID.PERSONINF属性不一致受理南極 : Return "南極投票の受理画面で検索された選挙人の属性が南極とは異なっており、基本設定で属性の異なる選挙人の受付を禁止している場合に表示されます。"
            End Select
        End If

        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定
                Case MessageID.SEARCHINF再検索未設定
                Case MessageID.SEARCHINF日付不正
                Case MessageID.SEARCHINF検索不可画面属性
                Case MessageID.SEARCHINF検索不可画面バーコード
                Case MessageID.SEARCHINF世帯検索不能
                Case MessageID.SEARCHINF世帯検索対象未表示
                Case MessageID.SEARCHINF名簿番号入力不正
                Case MessageID.SEARCHINF名簿番号入力抜け
                Case MessageID.SEARCHINF入力不可項目入力済み
                Case MessageID.SEARCHINF抽出件数過多
                Case MessageID.SEARCHINF抽出なし : Return "入力された検索条件に一致する選挙人が登録されていなかった場合に表示されます。"
                Case MessageID.SEARCHINF抽出なしバーコード : Return "入力されたバーコードに該当する選挙人が登録されていなかった場合に表示されます。"
                Case MessageID.SEARCHINF抽出なし単身世帯
                Case MessageID.SEARCHINF受付可能選挙なし : Return "検索された選挙人が、受付できる選挙がなかった場合に表示されます。"
                Case MessageID.SEARCHINF受付可能選挙なし交付
                Case MessageID.SEARCHINF受付可能選挙なし受理
                Case MessageID.SEARCHINF受付可能選挙なし受理南極
                Case MessageID.SEARCHINF受付可能選挙なし受理船員
                Case MessageID.SEARCHINF受付可能選挙なし返票
                Case MessageID.SEARCHINF投票済み返票 : Return "不在者の返票画面で、検索された選挙人が期日前投票済のため、返票できない場合に表示されます。"
                ' Lists all three keys of this ID, matching its getReplaceKey entry.
                Case MessageID.SEARCHINF受付場所受付不可開票区 : Return "検索された選挙人が、端末に設定された受付場所では受付できない開票区に所属していた場合に表示されます。" & KEY受付場所 & "には端末が設定されている受付場所の名前が、" & KEY受付可能場所 & "には受付可能な受付場所名が表示され、" & KEY処理名 & "には検索を行った画面の処理の名前が表示されます(「受付」等)。"
                Case MessageID.SEARCHINF端末受付不可管轄区 : Return "検索された選挙人が、端末の設定とは異なる行政区または開票区に所属していた場合に表示されます。" & KEY受付可能場所 & "には受付可能な行政区または開票区が表示され、" & KEY処理名 & "には検索を行った画面の処理の名前が表示されます(「受付」等)。"
                Case MessageID.SEARCHINF期日前対象者 : Return "不在者投票の投票所受付画面で、検索された選挙人が期日前投票可能・かつ期日前投票受付画面を自動表示しない場合に表示されます。"
                Case MessageID.SEARCHQUS期日前対象者 : Return "不在者投票の投票所受付画面で、検索された選挙人が期日前投票可能・かつ期日前投票受付画面を自動表示する場合に表示されます。"
                Case MessageID.SEARCHINF不在者対象者 : Return "期日前投票の受付画面で、検索された選挙人が不在者投票しかできない場合・かつ不在者投票の投票所受付画面を自動表示しない場合に表示されます。"
                Case MessageID.SEARCHQUS不在者対象者 : Return "期日前投票の受付画面で、検索された選挙人が不在者投票しかできない場合・かつ不在者投票の投票所受付画面を自動表示する場合に表示されます。"
                Case MessageID.SEARCHINF４抹最終投票日 : Return "期日前投票の受付画面で、検索された選挙人が４か月抹消により投票可能日が執行日より前までとなる場合に表示されます。"
                Case MessageID.SEARCHINFコード桁数不正
            End Select
        End If

        ' Four accept IDs have explanations, the same four that have names.
        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前 : Return "期日前投票の受付を完了した場合に表示されます。"
                Case MessageID.ACCEPTINF受付完了期日前返票
                Case MessageID.ACCEPTINF受付完了当日 : Return "当日投票の受付を完了した場合に表示されます。"
                Case MessageID.ACCEPTINF受付完了当日返票
                Case MessageID.ACCEPTINF受付完了不在直接
                Case MessageID.ACCEPTINF受付完了交付
                Case MessageID.ACCEPTINF受付完了一括交付
                Case MessageID.ACCEPTINF受付完了受理
                Case MessageID.ACCEPTINF受付完了一括受理
                Case MessageID.ACCEPTINF受付完了不在返票
                Case MessageID.ACCEPTINF受付完了返戻
                Case MessageID.ACCEPTINF受付完了代理
                Case MessageID.ACCEPTINF受付完了代理更新
                Case MessageID.ACCEPTINF受付完了再発行
                Case MessageID.ACCEPTINF取消完了
                Case MessageID.ACCEPTINF取消完了再発行
                Case MessageID.ACCEPTINF取消完了返戻
                Case MessageID.ACCEPTINF取消完了交付
                Case MessageID.ACCEPTINF取消完了受理
                Case MessageID.ACCEPTINF取消完了返票
                Case MessageID.ACCEPTQUS受付実施
                Case MessageID.ACCEPTQUS受付実施一括交付
                Case MessageID.ACCEPTQUS受付実施一括受理
                Case MessageID.ACCEPTQUS受付実施返戻世帯
                Case MessageID.ACCEPTQUS拒否実施
                Case MessageID.ACCEPTQUS拒否実施代理
                Case MessageID.ACCEPTQUS取消実施
                Case MessageID.ACCEPTQUS取消実施再発行
                Case MessageID.ACCEPTQUS取消実施返戻
                Case MessageID.ACCEPTQUS取消実施返戻世帯
                Case MessageID.ACCEPTQUS取消実施交付
                Case MessageID.ACCEPTQUS取消実施受理
                Case MessageID.ACCEPTQUS取消実施返票
                Case MessageID.ACCEPTQUS受付実施投票事由 : Return "受付時に、投票事由が４号事由または５号事由の場合に表示されます。"
                Case MessageID.ACCEPTQUS受付実施受付不可あり : Return "受付時に、複数選挙において一部の選挙のみ受付できる場合に表示されます。"
                Case MessageID.ACCEPTINF不在対象者
                Case MessageID.ACCEPTQUS不在対象者
                Case MessageID.ACCEPTINF不在対象選挙
                Case MessageID.ACCEPTQUS不在対象選挙
                Case MessageID.ACCEPTQUS不在対象期日前実施
                Case MessageID.ACCEPTINF期日前対象者
                Case MessageID.ACCEPTQUS期日前対象者
                Case MessageID.ACCEPTINF期日前対象選挙
                Case MessageID.ACCEPTQUS期日前対象選挙
                Case MessageID.ACCEPTQUS期日前対象不在実施
                Case MessageID.ACCEPTINF再発行不可
                Case MessageID.ACCEPTINF再発行不可処理日
                Case MessageID.ACCEPTQUS期日前再発行のみ
                Case MessageID.ACCEPTINF期日前再発行のみ
                Case MessageID.ACCEPTQUS当日再発行のみ
                Case MessageID.ACCEPTINF当日再発行のみ
                Case MessageID.ACCEPTQUS本日外受付
                Case MessageID.ACCEPTINF本日外受付当日
                Case MessageID.ACCEPTQUS立会人未設定受付
                Case MessageID.ACCEPTQUS代理補助者登録
                Case MessageID.ACCEPTINF不在投票日受理日より大
                Case MessageID.ACCEPTINF選挙未選択
                Case MessageID.ACCEPTINF不可選挙選択
                Case MessageID.ACCEPTINF不可選挙選択取消
                Case MessageID.ACCEPTINF受付日未指定
                Case MessageID.ACCEPTINF日付入力不正
                Case MessageID.ACCEPTINF項目未入力
                Case MessageID.ACCEPTINF項目未指定
                Case MessageID.ACCEPTINF項目未選択
                Case MessageID.ACCEPTINF項目設定不可
                Case MessageID.ACCEPTINF期日前不可端末
                Case MessageID.ACCEPTINF期日前拒否不可端末
                Case MessageID.ACCEPTINF当日不可端末
                Case MessageID.ACCEPTINF当日拒否不可端末
                Case MessageID.ACCEPTINF当日不可選挙選択
                Case MessageID.ACCEPTINF拒否不可画面
                Case MessageID.ACCEPTINF代理登録不可画面
                Case MessageID.ACCEPTINF代理投票未実行
                Case MessageID.ACCEPTINF代理投票済未選択
                Case MessageID.ACCEPTINF代理済投票以外選択
                Case MessageID.ACCEPTINF代理設定不能投票選択
                Case MessageID.ACCEPTINF代理設定可能投票未実行
                Case MessageID.ACCEPTINF代理設定可能投票未選択
                Case MessageID.ACCEPTINF返戻理由変更不可
                Case MessageID.ACCEPTINF返戻日変更不可
                Case MessageID.ACCEPTINF世帯一括件数過多
                Case MessageID.ACCEPTINF世帯一括該当なし
                Case MessageID.ACCEPTINF送付先内容確認
                Case MessageID.ACCEPTINF送付先内容確認未入力
                Case MessageID.ACCEPTINF取消不可画面
                Case MessageID.ACCEPTINF取消投票未実行
                Case MessageID.ACCEPTINF取消返戻未実行
                Case MessageID.ACCEPTINF取消返戻未実行世帯
                Case MessageID.ACCEPTINF取消返戻再発行済世帯
                Case MessageID.ACCEPTINF取消交付以外
                Case MessageID.ACCEPTINF取消受理以外
                Case MessageID.ACCEPTINF取消返票以外
                Case MessageID.ACCEPTINF取消当日以外
            End Select
        End If

        ' No print ID has an explanation.
        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード
                Case MessageID.PRINTQUSラベル実行宛名施設
                Case MessageID.PRINTQUSラベル実行宛名個人
                Case MessageID.PRINTQUSラベル実行宛名送付先
                Case MessageID.PRINTQUSラベル実行宛名異動先
                Case MessageID.PRINTQUS実行入場券
                Case MessageID.PRINTQUS転用登録再発行日処理日
                Case MessageID.PRINTQUS転用登録再発行日返戻日
                Case MessageID.PRINTINFラベル実行不可画面
                Case MessageID.PRINTINF宛名施設該当なし
                Case MessageID.PRINTINF宛名送付先情報なし
                Case MessageID.PRINTINFバーコード対象未指定
                Case MessageID.PRINTINF宣誓書対象未指定
                Case MessageID.PRINTINF不在対象未指定
                Case MessageID.PRINTINF項目未指定
                Case MessageID.PRINTINF返戻受付なし
                Case MessageID.PRINTINF再発行受付なし
            End Select
        End If

        ' The same five other-block IDs that have names have explanations.
        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                Case MessageID.OTHERQUS画面消去確認F3 : Return "検索した選挙人を受付しないままF3クリア処理を行った場合に表示されます。"
                Case MessageID.OTHERQUS画面消去確認F4 : Return "検索した選挙人を受付しないままF4クリア処理を行った場合に表示されます。"
                Case MessageID.OTHERQUS画面消去確認ESC : Return "検索した選挙人を受付しないまま画面クリア処理を行った場合に表示されます。"
                Case MessageID.OTHERQUS編集破棄
                Case MessageID.OTHERQUS編集破棄施設選択実施
                Case MessageID.OTHERQUS編集破棄画面終了
                Case MessageID.OTHERINFバーコード読取受付 : Return "受付ボタン上でバーコード読取を行ったため、正しく受付できないと思われる場合に表示されます。"
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : Return "検索した選挙人を受付しないままバーコード検索を行った場合に表示されます。"
                Case MessageID.OTHERQUS宛名番号検索による破棄確認
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認
                Case MessageID.OTHERQUS選挙人指定追加
                Case MessageID.OTHERQUS選挙人指定解除
                Case MessageID.OTHERINF選挙人交付済なし
                Case MessageID.OTHERINF選挙人指定追加不能
                Case MessageID.OTHERQUS当日投票数更新確認
                Case MessageID.OTHERQUS当日投票数更新完了
                Case MessageID.OTHERINF当日投票数システム日付不正
                Case MessageID.OTHERINF当日投票数該当情報なし
                Case MessageID.OTHERINF世帯情報使用不可端末
                Case MessageID.OTHERINF施設番号不正
                Case MessageID.OTHERINF施設番号未登録
                Case MessageID.OTHERINF選挙人指定重複
                Case MessageID.OTHERINF選挙人処理済
                Case MessageID.OTHERQUS選挙人指定重複追加確認
                Case MessageID.OTHERQUS選挙人処理済追加確認
                Case MessageID.OTHERINF項目未入力
                Case MessageID.OTHERINF項目未選択
                Case MessageID.OTHERINF項目入力値不正
                Case MessageID.OTHERINF項目選択不能
            End Select
        End If
        ' Empty for every unlisted ID and for any ID outside the blocks.
        Return String.Empty
    End Function

    '置き換え文字をシステムで生成する文字とする用
    Private Function getReplaceFixKey(ByRef intID As MessageID) As String()
        ' bufArray(-1) is a zero-length array, so an ID with no fixed key returns an empty array,
        ' not Nothing, and CreateData's For Each does nothing for it. Only two IDs have a fixed
        ' key.
        Dim bufArray(-1) As String
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                ' Pairs with the KEYFIX新住所地 inside 「」 in this ID's default text.
                Case MessageID.PERSONINF新住所地未登録
                    ReDim bufArray(0)
                    bufArray(0) = MessageSetting.KEYFIX新住所地
                    Return bufArray
                ' The only ID whose text is changed by the prefecture replacement.
                Case MessageID.PERSONINF書類呈示引続居住証明
                    ReDim bufArray(0)
                    bufArray(0) = MessageSetting.KEYFIX県
                    Return bufArray
            End Select
        End If
        Return bufArray
    End Function

    ''' <summary>
    ''' Ordered placeholder keys per ID. The order is what callers must follow, because
    ''' getMessageText pairs the Nth key with the Nth value. Unlisted IDs and Cases with no
    ''' statement return the zero-length array, so no substitution happens for them.
    ''' </summary>
    Private Function getReplaceKey(ByRef intID As MessageID) As String()
        Dim bufArray(-1) As String
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                Case MessageID.PERSONINFメモ                                                                '無し
                Case MessageID.PERSONINF受付済                                                              '無し
                Case MessageID.PERSONINF新住所地未登録                                                      '無し
                ' Each of the three date messages takes one value, which replaces the bracketed
                ' date key in its default text.
                Case MessageID.PERSONINF再転入回復日あり : ReDim bufArray(0) : bufArray(0) = KEY再転入回復日
                Case MessageID.PERSONINF再転入日あり : ReDim bufArray(0) : bufArray(0) = KEY再転入後三カ月
                Case MessageID.PERSONINF登録日指定 : ReDim bufArray(0) : bufArray(0) = KEY台帳登録日
                Case MessageID.PERSONINF転出受付不能あり                                                    '無し
                Case MessageID.PERSONINF書類呈示引続居住証明                                                '無し
                Case MessageID.PERSONINF書類呈示船員南極                                                    '無し
                Case MessageID.PERSONINF書類呈示船員南極不在一括                                            '無し
                Case MessageID.PERSONINF属性不一致交付                                                      '無し
                Case MessageID.PERSONINF属性不一致受理一般                                                  '無し
                Case MessageID.PERSONINF属性不一致受理船員                                                  '無し
                Case MessageID.PERSONINF属性不一致受理南極                                                  '無し
            End Select
        End If
        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定                                                          '無し
                Case MessageID.SEARCHINF再検索未設定                                                        '無し
                ' Field-name messages in every block take one value for [項目名].
                Case MessageID.SEARCHINF日付不正 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.SEARCHINF検索不可画面属性                                                    '無し
                Case MessageID.SEARCHINF検索不可画面バーコード                                              '無し
                Case MessageID.SEARCHINF世帯検索不能                                                        '無し
                Case MessageID.SEARCHINF世帯検索対象未表示                                                  '無し
                Case MessageID.SEARCHINF名簿番号入力不正                                                    '無し
                Case MessageID.SEARCHINF名簿番号入力抜け                                                    '無し
                Case MessageID.SEARCHINF入力不可項目入力済み : ReDim bufArray(0) : bufArray(0) = KEY項目名
                ' The count is passed as text; the caller formats the number.
                Case MessageID.SEARCHINF抽出件数過多 : ReDim bufArray(0) : bufArray(0) = KEY表示件数
                Case MessageID.SEARCHINF抽出なし                                                            '無し
                Case MessageID.SEARCHINF抽出なしバーコード                                                  '無し
                Case MessageID.SEARCHINF抽出なし単身世帯                                                    '無し
                Case MessageID.SEARCHINF受付可能選挙なし                                                    '無し
                Case MessageID.SEARCHINF受付可能選挙なし交付                                                '無し
                Case MessageID.SEARCHINF受付可能選挙なし受理                                                '無し
                Case MessageID.SEARCHINF受付可能選挙なし受理南極                                            '無し
                Case MessageID.SEARCHINF受付可能選挙なし受理船員                                            '無し
                Case MessageID.SEARCHINF受付可能選挙なし返票                                                '無し
                Case MessageID.SEARCHINF投票済み返票                                                        '無し
                ' Three keys in the order 受付場所, 処理名, 受付可能場所, so callers pass values in that order.
                ' Example: values X, Y and Z give 該当の有権者は、↓X でYを行うことはできません。↓Z で処理を行ってください。
                Case MessageID.SEARCHINF受付場所受付不可開票区 : ReDim bufArray(2) : bufArray(0) = KEY受付場所 : bufArray(1) = KEY処理名 : bufArray(2) = KEY受付可能場所
                ' The order here is 処理名 and then 受付可能場所. The default text uses [処理] twice, and the
                ' first value fills both.
                Case MessageID.SEARCHINF端末受付不可管轄区 : ReDim bufArray(1) : bufArray(0) = KEY処理名 : bufArray(1) = KEY受付可能場所
                Case MessageID.SEARCHINF期日前対象者                                                        '無し
                Case MessageID.SEARCHQUS期日前対象者                                                        '無し
                Case MessageID.SEARCHINF不在者対象者                                                        '無し
                Case MessageID.SEARCHQUS不在者対象者                                                        '無し
                ' One value for [投票日].
                Case MessageID.SEARCHINF４抹最終投票日 : ReDim bufArray(0) : bufArray(0) = KEY処理日名投票日
            End Select
        End If
        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前                                                      '無し
                Case MessageID.ACCEPTINF受付完了期日前返票                                                  '無し
                Case MessageID.ACCEPTINF受付完了当日                                                        '無し
                Case MessageID.ACCEPTINF受付完了当日返票                                                    '無し
                Case MessageID.ACCEPTINF受付完了不在直接                                                    '無し
                Case MessageID.ACCEPTINF受付完了交付                                                        '無し
                Case MessageID.ACCEPTINF受付完了一括交付                                                    '無し
                Case MessageID.ACCEPTINF受付完了受理                                                        '無し
                Case MessageID.ACCEPTINF受付完了一括受理                                                    '無し
                Case MessageID.ACCEPTINF受付完了不在返票                                                    '無し
                Case MessageID.ACCEPTINF受付完了返戻                                                        '無し
                Case MessageID.ACCEPTINF受付完了代理                                                        '無し
                Case MessageID.ACCEPTINF受付完了代理更新                                                    '無し
                Case MessageID.ACCEPTINF受付完了再発行                                                      '無し
                Case MessageID.ACCEPTINF取消完了                                                            '無し
                Case MessageID.ACCEPTINF取消完了再発行                                                      '無し
                Case MessageID.ACCEPTINF取消完了返戻                                                        '無し
                Case MessageID.ACCEPTINF取消完了交付                                                        '無し
                Case MessageID.ACCEPTINF取消完了受理                                                        '無し
                Case MessageID.ACCEPTINF取消完了返票                                                        '無し
                ' One value for [処理]; CreateData's message for this ID is also the one whose
                ' dialogs get the focus override.
                Case MessageID.ACCEPTQUS受付実施 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.ACCEPTQUS受付実施一括交付                                                    '無し
                Case MessageID.ACCEPTQUS受付実施一括受理                                                    '無し
                Case MessageID.ACCEPTQUS受付実施返戻世帯                                                    '無し
                Case MessageID.ACCEPTQUS拒否実施                                                            '無し
                Case MessageID.ACCEPTQUS拒否実施代理                                                        '無し
                Case MessageID.ACCEPTQUS取消実施                                                            '無し
                Case MessageID.ACCEPTQUS取消実施再発行                                                      '無し
                Case MessageID.ACCEPTQUS取消実施返戻                                                        '無し
                Case MessageID.ACCEPTQUS取消実施返戻世帯                                                    '無し
                Case MessageID.ACCEPTQUS取消実施交付                                                        '無し
                Case MessageID.ACCEPTQUS取消実施受理                                                        '無し
                Case MessageID.ACCEPTQUS取消実施返票                                                        '無し
                ' The first value is the voting reason and the second the process name, the same
                ' order as in the text.
                Case MessageID.ACCEPTQUS受付実施投票事由 : ReDim bufArray(1) : bufArray(0) = KEY投票事由 : bufArray(1) = KEY処理名
                Case MessageID.ACCEPTQUS受付実施受付不可あり : ReDim bufArray(2) : bufArray(0) = KEY処理名 : bufArray(1) = KEY選挙名 : bufArray(2) = KEY処理名
                ' These accept messages take one value, which replaces [処理日] in their text.
                Case MessageID.ACCEPTINF不在対象者 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS不在対象者 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTINF不在対象選挙 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS不在対象選挙 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS不在対象期日前実施   '無し
                Case MessageID.ACCEPTINF期日前対象者 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS期日前対象者 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTINF期日前対象選挙 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS期日前対象選挙 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS期日前対象不在実施   '無し
                Case MessageID.ACCEPTINF再発行不可           '無し
                Case MessageID.ACCEPTINF再発行不可処理日 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS期日前再発行のみ : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTINF期日前再発行のみ : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS当日再発行のみ : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTINF当日再発行のみ : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTQUS本日外受付 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTINF本日外受付当日       '無し
                Case MessageID.ACCEPTQUS立会人未設定受付     '無し
                Case MessageID.ACCEPTQUS代理補助者登録       '無し
                ' Two values: the first replaces [投票日] and the second [受理日].
                Case MessageID.ACCEPTINF不在投票日受理日より大 : ReDim bufArray(1) : bufArray(0) = KEY処理日名投票日 : bufArray(1) = KEY処理日名受理日
                Case MessageID.ACCEPTINF選挙未選択           '無し
                ' Its default text writes "[処理]" literally, and because that equals KEY処理名 the
                ' value still replaces it.
                Case MessageID.ACCEPTINF不可選挙選択 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.ACCEPTINF不可選挙選択取消     '無し
                Case MessageID.ACCEPTINF受付日未指定 : ReDim bufArray(0) : bufArray(0) = KEY処理日名
                Case MessageID.ACCEPTINF日付入力不正 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.ACCEPTINF項目未入力 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.ACCEPTINF項目未指定 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.ACCEPTINF項目未選択 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.ACCEPTINF項目設定不可 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.ACCEPTINF期日前不可端末  '無し
                Case MessageID.ACCEPTINF期日前拒否不可端末  '無し
                Case MessageID.ACCEPTINF当日不可端末  '無し
                Case MessageID.ACCEPTINF当日拒否不可端末  '無し
                Case MessageID.ACCEPTINF当日不可選挙選択  '無し
                Case MessageID.ACCEPTINF拒否不可画面       '無し
                Case MessageID.ACCEPTINF代理登録不可画面       '無し
                Case MessageID.ACCEPTINF代理投票未実行        '無し
                Case MessageID.ACCEPTINF代理投票済未選択       '無し
                Case MessageID.ACCEPTINF代理済投票以外選択       '無し
                Case MessageID.ACCEPTINF代理設定不能投票選択       '無し
                Case MessageID.ACCEPTINF代理設定可能投票未実行       '無し
                Case MessageID.ACCEPTINF代理設定可能投票未選択       '無し
                Case MessageID.ACCEPTINF返戻理由変更不可       '無し
                Case MessageID.ACCEPTINF返戻日変更不可       '無し
                ' Same key as the search count message; one value for the count.
                Case MessageID.ACCEPTINF世帯一括件数過多 : ReDim bufArray(0) : bufArray(0) = KEY表示件数
                Case MessageID.ACCEPTINF世帯一括該当なし       '無し
                Case MessageID.ACCEPTINF送付先内容確認       '無し
                Case MessageID.ACCEPTINF送付先内容確認未入力       '無し
                Case MessageID.ACCEPTINF取消不可画面       '無し
                Case MessageID.ACCEPTINF取消投票未実行       '無し
                Case MessageID.ACCEPTINF取消返戻未実行       '無し
                Case MessageID.ACCEPTINF取消返戻未実行世帯       '無し
                Case MessageID.ACCEPTINF取消返戻再発行済世帯       '無し
                Case MessageID.ACCEPTINF取消交付以外       '無し
                Case MessageID.ACCEPTINF取消受理以外       '無し
                    '取消の棄権以外または当日以外は無し
            End Select
        End If
        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード     '無し
                Case MessageID.PRINTQUSラベル実行宛名施設     '無し
                Case MessageID.PRINTQUSラベル実行宛名個人    '無し
                Case MessageID.PRINTQUSラベル実行宛名送付先 '無し
                Case MessageID.PRINTQUSラベル実行宛名異動先 '無し
                Case MessageID.PRINTQUS実行入場券 '無し
                Case MessageID.PRINTQUS転用登録再発行日処理日 '無し
                Case MessageID.PRINTQUS転用登録再発行日返戻日 '無し
                Case MessageID.PRINTINFラベル実行不可画面 '無し
                Case MessageID.PRINTINF宛名施設該当なし '無し
                Case MessageID.PRINTINF宛名送付先情報なし '無し
                Case MessageID.PRINTINFバーコード対象未指定 '無し
                Case MessageID.PRINTINF宣誓書対象未指定 '無し
                Case MessageID.PRINTINF不在対象未指定   '無し
                ' The only print message with a placeholder. Its text writes [項目名] literally,
                ' which equals KEY項目名.
                Case MessageID.PRINTINF項目未指定 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.PRINTINF返戻受付なし '無し
                Case MessageID.PRINTINF再発行受付なし   '無し
            End Select
        End If
        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                ' The first value replaces [処理] and the second the clear-key label, [F3クリア] or
                ' [F4クリア].
                Case MessageID.OTHERQUS画面消去確認F3 : ReDim bufArray(1) : bufArray(0) = KEY処理名 : bufArray(1) = KEYF3クリア
                Case MessageID.OTHERQUS画面消去確認F4 : ReDim bufArray(1) : bufArray(0) = KEY処理名 : bufArray(1) = KEYF4クリア
                ' ESC takes only the process name; its text names the clear action itself.
                Case MessageID.OTHERQUS画面消去確認ESC : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.OTHERQUS編集破棄                                                       '無し
                Case MessageID.OTHERQUS編集破棄施設選択実施                                           '無し
                Case MessageID.OTHERQUS編集破棄画面終了                                               '無し
                ' [処理] appears twice in this text and both occurrences take the first value.
                Case MessageID.OTHERINFバーコード読取受付 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.OTHERQUS宛名番号検索による破棄確認 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.OTHERQUS選挙人指定追加                                                '無し
                Case MessageID.OTHERQUS選挙人指定解除                                                '無し
                Case MessageID.OTHERINF選挙人交付済なし                                              '無し
                Case MessageID.OTHERINF選挙人指定追加不能                                            '無し
                ' The three time-report messages take one value for [統計時刻].
                Case MessageID.OTHERQUS当日投票数更新確認 : ReDim bufArray(0) : bufArray(0) = KEY統計時刻
                Case MessageID.OTHERQUS当日投票数更新完了 : ReDim bufArray(0) : bufArray(0) = KEY統計時刻
                Case MessageID.OTHERINF当日投票数システム日付不正                                    '無し
                Case MessageID.OTHERINF当日投票数該当情報なし : ReDim bufArray(0) : bufArray(0) = KEY統計時刻
                Case MessageID.OTHERINF世帯情報使用不可端末                                          '無し
                Case MessageID.OTHERINF施設番号不正                                                  '無し
                Case MessageID.OTHERINF施設番号未登録                                                '無し
                Case MessageID.OTHERINF選挙人指定重複                                                '無し
                ' One value for [処理], joined before 済み in the text.
                Case MessageID.OTHERINF選挙人処理済 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                Case MessageID.OTHERQUS選挙人指定重複追加確認 '無し
                Case MessageID.OTHERQUS選挙人処理済追加確認 : ReDim bufArray(0) : bufArray(0) = KEY処理名
                ' Field-name messages in the other block use the same single key.
                Case MessageID.OTHERINF項目未入力 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.OTHERINF項目未選択 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.OTHERINF項目入力値不正 : ReDim bufArray(0) : bufArray(0) = KEY項目名
                Case MessageID.OTHERINF項目選択不能 : ReDim bufArray(0) : bufArray(0) = KEY項目名
            End Select
        End If
        ' The zero-length array again for IDs without keys.
        Return bufArray
    End Function

    ''' <summary>
    ''' Built-in display kind per ID. Anything unlisted returns NONE, so showMessage returns without
    ''' showing and DoEffectOnly returns an empty string. showMessage reads this table, not the
    ''' stored kind, to choose its result when nothing is shown: a BOX_YESNO_N entry means False.
    ''' </summary>
    Private Function getDefaultShowKind(ByRef intID As MessageID) As MessageShowKind
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                '表示する
                Case MessageID.PERSONINFメモ : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF受付済 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF新住所地未登録 : Return MessageShowKind.BOX_OK
                ' The two re-transfer date messages default to the status bar; they become dialogs
                ' only if the stored ShowKind differs.
                Case MessageID.PERSONINF再転入回復日あり : Return MessageShowKind.STATUSBAR
                Case MessageID.PERSONINF再転入日あり : Return MessageShowKind.STATUSBAR
                Case MessageID.PERSONINF登録日指定 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF転出受付不能あり : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF書類呈示引続居住証明 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF書類呈示船員南極 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF書類呈示船員南極不在一括 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF属性不一致交付 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF属性不一致受理一般 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF属性不一致受理船員 : Return MessageShowKind.BOX_OK
                Case MessageID.PERSONINF属性不一致受理南極 : Return MessageShowKind.BOX_OK
            End Select
        End If

        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF再検索未設定 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF日付不正 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF検索不可画面属性 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF検索不可画面バーコード : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF世帯検索不能 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF世帯検索対象未表示 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF名簿番号入力不正 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF名簿番号入力抜け : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF入力不可項目入力済み : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF抽出件数過多 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF抽出なし : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF抽出なしバーコード : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF抽出なし単身世帯 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付可能選挙なし : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付可能選挙なし交付 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付可能選挙なし受理 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付可能選挙なし受理南極 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付可能選挙なし受理船員 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付可能選挙なし返票 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF投票済み返票 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF受付場所受付不可開票区 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF端末受付不可管轄区 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINF期日前対象者 : Return MessageShowKind.BOX_OK
                ' BOX_YESNO_Y and BOX_YESNO_N differ in showMessage only in FocusSetOk, which is
                ' True for Y, and in the unshown result, which is False for N.
                Case MessageID.SEARCHQUS期日前対象者 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.SEARCHINF不在者対象者 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHQUS不在者対象者 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.SEARCHINF４抹最終投票日 : Return MessageShowKind.BOX_OK
                Case MessageID.SEARCHINFコード桁数不正 : Return MessageShowKind.BOX_OK
            End Select
        End If

        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了期日前返票 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了当日 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了当日返票 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了不在直接 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了交付 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了一括交付 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了受理 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了一括受理 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了不在返票 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了返戻 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了代理 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了代理更新 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付完了再発行 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消完了 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消完了再発行 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消完了返戻 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消完了交付 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消完了受理 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消完了返票 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS受付実施 : Return MessageShowKind.BOX_YESNO_Y
                ' Bulk issue and acceptance, refusal and most cancellations default to N, so
                ' suppressing them returns False.
                Case MessageID.ACCEPTQUS受付実施一括交付 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS受付実施一括受理 : Return MessageShowKind.BOX_YESNO_N
                ' Both household-wide return messages default to STATUSBAR although their text
                ' asks a question. On the status bar they return True without asking, and
                ' getEditShowKind, getEditIcon and getEditBox return False for both.
                Case MessageID.ACCEPTQUS受付実施返戻世帯 : Return MessageShowKind.STATUSBAR
                Case MessageID.ACCEPTQUS拒否実施 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS拒否実施代理 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS取消実施 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS取消実施再発行 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS取消実施返戻 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTQUS取消実施返戻世帯 : Return MessageShowKind.STATUSBAR
                Case MessageID.ACCEPTQUS取消実施交付 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS取消実施受理 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS取消実施返票 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS受付実施投票事由 : Return MessageShowKind.BOX_YESNO_Y
                ' This default is never used, since CreateData creates no object for the ID.
                Case MessageID.ACCEPTQUS受付実施受付不可あり
                    Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTINF不在対象者 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS不在対象者 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTINF不在対象選挙 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS不在対象選挙 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS不在対象期日前実施 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTINF期日前対象者 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS期日前対象者 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTINF期日前対象選挙 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS期日前対象選挙 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS期日前対象不在実施 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTINF再発行不可 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF再発行不可処理日 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS期日前再発行のみ : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTINF期日前再発行のみ : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS当日再発行のみ : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTINF当日再発行のみ : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS本日外受付 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTINF本日外受付当日 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTQUS立会人未設定受付 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.ACCEPTQUS代理補助者登録 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.ACCEPTINF不在投票日受理日より大 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF選挙未選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF不可選挙選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF不可選挙選択取消 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF受付日未指定 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF日付入力不正 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF項目未入力 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF項目未指定 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF項目未選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF項目設定不可 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF期日前不可端末 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF期日前拒否不可端末 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF当日不可端末 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF当日拒否不可端末 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF当日不可選挙選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF拒否不可画面 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理登録不可画面 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理投票未実行 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理投票済未選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理済投票以外選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理設定不能投票選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理設定可能投票未実行 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF代理設定可能投票未選択 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF返戻理由変更不可 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF返戻日変更不可 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF世帯一括件数過多 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF世帯一括該当なし : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF送付先内容確認 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF送付先内容確認未入力 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消不可画面 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消投票未実行 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消返戻未実行 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消返戻未実行世帯 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消返戻再発行済世帯 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消交付以外 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消受理以外 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消返票以外 : Return MessageShowKind.BOX_OK
                Case MessageID.ACCEPTINF取消当日以外 : Return MessageShowKind.BOX_OK
            End Select
        End If

        ' Print confirmations default to Y, except 宛名異動先, which defaults to N.
        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTQUSラベル実行宛名施設 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTQUSラベル実行宛名個人 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTQUSラベル実行宛名送付先 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTQUSラベル実行宛名異動先 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.PRINTQUS実行入場券 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTQUS転用登録再発行日処理日 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTQUS転用登録再発行日返戻日 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.PRINTINFラベル実行不可画面 : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF宛名施設該当なし : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF宛名送付先情報なし : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINFバーコード対象未指定 : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF宣誓書対象未指定 : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF不在対象未指定 : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF項目未指定 : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF返戻受付なし : Return MessageShowKind.BOX_OK
                Case MessageID.PRINTINF再発行受付なし : Return MessageShowKind.BOX_OK
            End Select
        End If

        ' Screen-clear and search-discard confirmations default to Y, edit-discard and designation
        ' changes mostly to N.
        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                Case MessageID.OTHERQUS画面消去確認F3 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS画面消去確認F4 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS画面消去確認ESC : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS編集破棄 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.OTHERQUS編集破棄施設選択実施 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.OTHERQUS編集破棄画面終了 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERINFバーコード読取受付 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS宛名番号検索による破棄確認 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS選挙人指定追加 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.OTHERQUS選挙人指定解除 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.OTHERINF選挙人交付済なし : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF選挙人指定追加不能 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERQUS当日投票数更新確認 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS当日投票数更新完了 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF当日投票数システム日付不正 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF当日投票数該当情報なし : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF世帯情報使用不可端末 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF施設番号不正 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF施設番号未登録 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF選挙人指定重複 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF選挙人処理済 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERQUS選挙人指定重複追加確認 : Return MessageShowKind.BOX_YESNO_Y
                Case MessageID.OTHERQUS選挙人処理済追加確認 : Return MessageShowKind.BOX_YESNO_N
                Case MessageID.OTHERINF項目未入力 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF項目未選択 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF項目入力値不正 : Return MessageShowKind.BOX_OK
                Case MessageID.OTHERINF項目選択不能 : Return MessageShowKind.BOX_OK
            End Select
        End If
        ' NONE also for any ID outside the five blocks.
        Return MessageShowKind.NONE
    End Function

    ''' <summary>
    ''' Built-in default texts. ↓ marks a line break: it reaches dialogs unchanged and becomes a
    ''' space on the status bar and in DoEffectOnly. Fixed keys are replaced once by CreateData, and
    ''' bracketed keys at each display.
    ''' </summary>
    Private Function getDefaultText(ByRef intID As MessageID) As String
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                ' Empty, because getMessageText replaces the memo's text with the first caller
                ' value.
                Case MessageID.PERSONINFメモ : Return String.Empty
                Case MessageID.PERSONINF受付済 : Return "該当の有権者は、既に以下の受付が済んでいます。"
                ' The fixed key inside 「」 becomes the name read from 異動事由一般マスタ, or stays 新住所地 when
                ' none is found.
                Case MessageID.PERSONINF新住所地未登録 : Return "該当の有権者は「" & MessageSetting.KEYFIX新住所地 & "」の可能性があります。"
                Case MessageID.PERSONINF再転入回復日あり : Return "再転入のため、" & KEY再転入回復日 & "から投票できます。"
                Case MessageID.PERSONINF再転入日あり : Return "再転入のため、" & KEY再転入後三カ月 & "から投票できます。"
                Case MessageID.PERSONINF登録日指定 : Return "該当の有権者は、" & KEY台帳登録日 & "から投票できます。"
                Case MessageID.PERSONINF転出受付不能あり : Return "下記の選挙は受付できません。"
                ' Each 県 here is the KEYFIX県 constant, and all three are replaced at CreateData. A
                ' 県 written into any other text is not, since only this ID lists the fixed key.
                Case MessageID.PERSONINF書類呈示引続居住証明 : Return "この方は" & MessageSetting.KEYFIX県 & "内転出者です。今回、" & MessageSetting.KEYFIX県 & "政選挙が含まれますので↓" & MessageSetting.KEYFIX県 & "政選挙では、引続き証明の提示が必要です。"
                ' ↓↓ gives two consecutive breaks, or two spaces once flattened.
                Case MessageID.PERSONINF書類呈示船員南極 : Return "該当の有権者の受付において、以下の書類の提示・確認が必要です。↓↓・選挙人名簿登録証明書"
                Case MessageID.PERSONINF書類呈示船員南極不在一括 : Return "以下の書類の提示・確認が必要となる選挙人が含まれています。↓↓・選挙人名簿登録証明書"
                ' A suffix passed by the caller lands after the trailing ↓.
                Case MessageID.PERSONINF属性不一致交付 : Return "選挙人の属性が異なります。↓設定されている選挙人属性に適した画面で交付を行って下さい。↓"
                Case MessageID.PERSONINF属性不一致受理一般 : Return "選挙人の属性が異なります。↓設定されている選挙人属性に適した画面で受理を行って下さい。↓"
                Case MessageID.PERSONINF属性不一致受理船員 : Return "選挙人の属性が異なります。↓設定されている選挙人属性に適した画面で受理を行って下さい。↓"
                Case MessageID.PERSONINF属性不一致受理南極 : Return "選挙人の属性が異なります。↓設定されている選挙人属性に適した画面で受理を行って下さい。↓"
            End Select
        End If

        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定 : Return "検索条件が不足しています。"
                Case MessageID.SEARCHINF再検索未設定 : Return "前回の検索がありません。"
                ' One value names the field that holds the bad date.
                Case MessageID.SEARCHINF日付不正 : Return KEY項目名 & "に日付として使用できない値が入力されています。"
                Case MessageID.SEARCHINF検索不可画面属性 : Return "この画面では選挙人属性による検索を行うことはできません。"
                Case MessageID.SEARCHINF検索不可画面バーコード : Return "この画面では、バーコードによる検索を行うことはできません。"
                Case MessageID.SEARCHINF世帯検索不能 : Return "世帯情報による検索を実行できません。↓表示中の情報に世帯の情報が含まれません。"
                Case MessageID.SEARCHINF世帯検索対象未表示 : Return "世帯情報による検索を実行できません。↓人物の検索を行ってください。"
                Case MessageID.SEARCHINF名簿番号入力不正 : Return "使用できない値が入力されています。"
                Case MessageID.SEARCHINF名簿番号入力抜け : Return "検索条件が不足しています。"
                Case MessageID.SEARCHINF入力不可項目入力済み : Return KEY項目名 & "を入力した状態での検索は実行できません。"
                ' Example: value "100" gives 検索結果が 100 件を超えています。 followed by ↓ and the retry
                ' instruction.
                Case MessageID.SEARCHINF抽出件数過多 : Return "検索結果が " & KEY表示件数 & " 件を超えています。↓条件を変更して検索をやりなおしてください。"
                Case MessageID.SEARCHINF抽出なし : Return "指定された条件に一致する有権者は登録されていません。"
                Case MessageID.SEARCHINF抽出なしバーコード : Return "指定された条件に一致する有権者は登録されていません。"
                Case MessageID.SEARCHINF抽出なし単身世帯 : Return "世帯情報による検索を実行できません。↓同じ世帯の他の有権者が登録されていません。"
                Case MessageID.SEARCHINF受付可能選挙なし : Return "受付できる選挙がありません。"
                Case MessageID.SEARCHINF受付可能選挙なし交付 : Return "交付できる選挙がありません。"
                Case MessageID.SEARCHINF受付可能選挙なし受理 : Return "受理できる選挙がありません。"
                Case MessageID.SEARCHINF受付可能選挙なし受理南極 : Return "受理できる選挙がありません。"
                Case MessageID.SEARCHINF受付可能選挙なし受理船員 : Return "受理できる選挙がありません。"
                Case MessageID.SEARCHINF受付可能選挙なし返票 : Return "返票できる選挙がありません。"
                Case MessageID.SEARCHINF投票済み返票 : Return "期日前投票済のため、この画面では返票できません。"
                Case MessageID.SEARCHINF受付場所受付不可開票区 : Return "該当の有権者は、↓" & KEY受付場所 & " で" & KEY処理名 & "を行うことはできません。↓" & KEY受付可能場所 & " で処理を行ってください。"
                ' [処理] appears twice and both occurrences take the first value.
                Case MessageID.SEARCHINF端末受付不可管轄区 : Return "該当の有権者は、↓この端末で" & KEY処理名 & "を行うことはできません。↓" & KEY受付可能場所 & " で" & KEY処理名 & "を行ってください。"
                Case MessageID.SEARCHINF期日前対象者 : Return "該当の有権者は、↓期日前投票対象者です。"
                Case MessageID.SEARCHQUS期日前対象者 : Return "該当の有権者は、↓期日前投票対象者です。↓期日前投票を実行しますか？"
                Case MessageID.SEARCHINF不在者対象者 : Return "該当の有権者は、↓不在者投票対象者です。"
                Case MessageID.SEARCHQUS不在者対象者 : Return "該当の有権者は、↓不在者投票対象者です。↓不在者投票を実行しますか？"
                Case MessageID.SEARCHINF４抹最終投票日 : Return KEY処理日名投票日 & "まで投票できます。"
                Case MessageID.SEARCHINFコード桁数不正 : Return "コードの入力桁数が不正です。"
            End Select
        End If

        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前 : Return "期日前投票を受付しました。"
                Case MessageID.ACCEPTINF受付完了期日前返票 : Return "期日前投票の返票を受付しました。"
                Case MessageID.ACCEPTINF受付完了当日 : Return "投票を受付しました。"
                Case MessageID.ACCEPTINF受付完了当日返票 : Return "投票の返票を受付しました。"
                Case MessageID.ACCEPTINF受付完了不在直接 : Return "不在者投票を受付しました。"
                Case MessageID.ACCEPTINF受付完了交付 : Return "不在者投票の交付を受付しました。"
                Case MessageID.ACCEPTINF受付完了一括交付 : Return "一括交付を受付しました。"
                Case MessageID.ACCEPTINF受付完了受理 : Return "不在者投票の受理を受付しました。"
                Case MessageID.ACCEPTINF受付完了一括受理 : Return "一括受理を受付しました。"
                Case MessageID.ACCEPTINF受付完了不在返票 : Return "不在者投票の返票を受付しました。"
                Case MessageID.ACCEPTINF受付完了返戻 : Return "入場券返戻を受付しました。"
                Case MessageID.ACCEPTINF受付完了代理 : Return "代理投票の情報を登録しました。"
                Case MessageID.ACCEPTINF受付完了代理更新 : Return "代理投票の情報を更新しました。"
                Case MessageID.ACCEPTINF受付完了再発行 : Return "入場券再発行を受付しました。"
                Case MessageID.ACCEPTINF取消完了 : Return "投票状態を取消しました。"
                Case MessageID.ACCEPTINF取消完了再発行 : Return "入場券の再発行を取り消しました。"
                Case MessageID.ACCEPTINF取消完了返戻 : Return "入場券の返戻を取り消しました。"
                Case MessageID.ACCEPTINF取消完了交付 : Return "交付を取消しました。"
                Case MessageID.ACCEPTINF取消完了受理 : Return "受理を取消しました。"
                Case MessageID.ACCEPTINF取消完了返票 : Return "返票を取消しました。"
                ' Example: value 受付 gives 受付を行いますか？
                Case MessageID.ACCEPTQUS受付実施 : Return KEY処理名 & "を行いますか？"
                Case MessageID.ACCEPTQUS受付実施一括交付 : Return "一括交付を行います。よろしいですか？"
                Case MessageID.ACCEPTQUS受付実施一括受理 : Return "一括受理を行います。よろしいですか？"
                Case MessageID.ACCEPTQUS受付実施返戻世帯 : Return "同一世帯の全ての有権者に同じ返戻情報を設定します。処理を実行しますか？"
                Case MessageID.ACCEPTQUS拒否実施 : Return "投票拒否を登録します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS拒否実施代理 : Return "保存されている代理投票の情報を初期化します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施 : Return "指定された選挙の投票を取消します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施再発行 : Return "入場券の再発行を取り消します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施返戻 : Return "入場券の返戻を取り消します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施返戻世帯 : Return "同一世帯の全ての有権者の返戻情報を初期化します。この処理は取り消せません。処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施交付 : Return "指定された選挙の交付を取消します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施受理 : Return "指定された選挙の受理を取消します。↓処理を実行しますか？"
                Case MessageID.ACCEPTQUS取消実施返票 : Return "指定された選挙の返票を取消します。↓処理を実行しますか？"
                ' Example: values ４号事由 and 受付 give 投票事由が４号事由です。↓受付を行いますか？
                Case MessageID.ACCEPTQUS受付実施投票事由 : Return "投票事由が" & KEY投票事由 & "です。↓" & KEY処理名 & "を行いますか？"
                Case MessageID.ACCEPTQUS受付実施受付不可あり
                    Return "以下の選挙のみ" & KEY処理名 & "可能です。↓" & KEY選挙名 & "↓" & KEY処理名 & "を行いますか？"
                ' ↓ separates the date clause, the election clause and the instruction into three
                ' lines.
                Case MessageID.ACCEPTINF不在対象者 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、不在者投票対象者です。↓不在者投票を行ってください。"
                Case MessageID.ACCEPTQUS不在対象者 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、不在者投票対象者です。↓不在者投票を行いますか？"
                Case MessageID.ACCEPTINF不在対象選挙 : Return "指定された" & KEY処理日名 & "↓指定された選挙において、期日前投票を行うことができません。↓不在者投票を行ってください。"
                Case MessageID.ACCEPTQUS不在対象選挙 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、不在者投票対象者です。↓期日前投票を行いますか？"
                Case MessageID.ACCEPTQUS不在対象期日前実施 : Return "期日前投票を実行しますか？"
                Case MessageID.ACCEPTINF期日前対象者 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、期日前投票対象者です。↓期日前投票を行ってください。"
                Case MessageID.ACCEPTQUS期日前対象者 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、期日前投票対象者です。↓期日前投票を行いますか？"
                Case MessageID.ACCEPTINF期日前対象選挙 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、不在者投票を行うことができません。↓期日前投票を行ってください。"
                Case MessageID.ACCEPTQUS期日前対象選挙 : Return "該当の有権者は、↓指定された" & KEY処理日名 & "↓指定された選挙において、期日前投票対象者です。↓不在者投票を行いますか？"
                Case MessageID.ACCEPTQUS期日前対象不在実施 : Return "不在者投票を行いますか？"
                Case MessageID.ACCEPTINF再発行不可 : Return "入場券再発行を行うことができません。"
                Case MessageID.ACCEPTINF再発行不可処理日 : Return "指定された" & KEY処理日名 & "では入場券再発行を行うことができません。"
                Case MessageID.ACCEPTQUS期日前再発行のみ : Return "指定された" & KEY処理日名 & "では期日前投票を行うことができません。↓入場券の再発行のみを実行しますか？"
                Case MessageID.ACCEPTINF期日前再発行のみ : Return "指定された" & KEY処理日名 & "では期日前投票を行うことができません。"
                Case MessageID.ACCEPTQUS当日再発行のみ : Return "指定された" & KEY処理日名 & "では投票を行うことができません。↓入場券の再発行のみを実行しますか？"
                Case MessageID.ACCEPTINF当日再発行のみ : Return "指定された" & KEY処理日名 & "では投票を行うことができません。"
                Case MessageID.ACCEPTQUS本日外受付 : Return KEY処理日名 & "が本日の日付ではありません。↓処理を続けますか？"
                Case MessageID.ACCEPTINF本日外受付当日 : Return "システム日付が執行日以外の日付となっております。確認して下さい。"
                Case MessageID.ACCEPTQUS立会人未設定受付 : Return "投票立会人が設定されていません。↓このまま処理を続行しますか？"
                Case MessageID.ACCEPTQUS代理補助者登録 : Return "代理補助者の登録を行いますか？"
                ' Example: values 投票日 and 受理日 simply restore the words; callers may pass other
                ' labels.
                Case MessageID.ACCEPTINF不在投票日受理日より大 : Return KEY処理日名投票日 & "が" & KEY処理日名受理日 & "より先の日付になっています。"
                Case MessageID.ACCEPTINF選挙未選択 : Return "選挙を選択してください。"
                ' The literal [処理] here is filled because it equals KEY処理名.
                Case MessageID.ACCEPTINF不可選挙選択 : Return "[処理]を行うことができない選挙が選択されています。"
                Case MessageID.ACCEPTINF不可選挙選択取消 : Return "処理できない選挙が選択されています。"
                Case MessageID.ACCEPTINF受付日未指定 : Return KEY処理日名 & "入力欄が指定されていません。"
                Case MessageID.ACCEPTINF日付入力不正 : Return KEY項目名 & "に日付として使用できない値が入力されています。"
                Case MessageID.ACCEPTINF項目未入力 : Return KEY項目名 & "を入力してください。"
                Case MessageID.ACCEPTINF項目未指定 : Return KEY項目名 & "を指定してください。"
                Case MessageID.ACCEPTINF項目未選択 : Return KEY項目名 & "を選択してください。"
                Case MessageID.ACCEPTINF項目設定不可 : Return KEY項目名 & "を設定することはできません。"
                Case MessageID.ACCEPTINF期日前不可端末 : Return "この端末では、期日前投票の受付は行えません。"
                Case MessageID.ACCEPTINF期日前拒否不可端末 : Return "この端末では、期日前投票の投票拒否の受付は行えません。"
                Case MessageID.ACCEPTINF当日不可端末 : Return "この端末では、投票の受付は行えません。"
                Case MessageID.ACCEPTINF当日拒否不可端末 : Return "この端末では、投票拒否の受付は行えません。"
                Case MessageID.ACCEPTINF当日不可選挙選択 : Return "指定された選挙では投票を行うことができません。"
                Case MessageID.ACCEPTINF拒否不可画面 : Return "この画面では投票拒否の登録を行うことはできません。"
                Case MessageID.ACCEPTINF代理登録不可画面 : Return "この画面で代理情報の登録を行うことはできません。"
                Case MessageID.ACCEPTINF代理投票未実行 : Return "代理投票済みの選挙がありません。"
                Case MessageID.ACCEPTINF代理投票済未選択 : Return "代理投票済みの選挙を選択してください。"
                Case MessageID.ACCEPTINF代理済投票以外選択 : Return "代理投票済でない選挙が含まれています。↓指定した選挙を確認してください。"
                Case MessageID.ACCEPTINF代理設定不能投票選択 : Return "代理情報を登録できない投票方法の選挙が含まれています。↓指定した選挙を確認してください。"
                Case MessageID.ACCEPTINF代理設定可能投票未実行 : Return "代理情報を登録できる選挙がありません。"
                Case MessageID.ACCEPTINF代理設定可能投票未選択 : Return "代理情報を登録できる選挙を選択してください。"
                Case MessageID.ACCEPTINF返戻理由変更不可 : Return "入場券返戻理由を変更する事はできません。"
                Case MessageID.ACCEPTINF返戻日変更不可 : Return "入場券返戻日を変更する事はできません。"
                ' The count is passed as text, as in the search count message.
                Case MessageID.ACCEPTINF世帯一括件数過多 : Return "該当する世帯情報が " & KEY表示件数 & " 件を超えています。↓この画面では処理を行えません。"
                Case MessageID.ACCEPTINF世帯一括該当なし : Return "指定された条件に一致する世帯情報は登録されていません。"
                Case MessageID.ACCEPTINF送付先内容確認 : Return "送付先住所は次のように登録されました。"
                Case MessageID.ACCEPTINF送付先内容確認未入力 : Return "送付先住所が未入力です。"
                Case MessageID.ACCEPTINF取消不可画面 : Return "この画面では取り消し処理を行うことはできません。"
                Case MessageID.ACCEPTINF取消投票未実行 : Return "処理を行う投票情報がありません。"
                Case MessageID.ACCEPTINF取消返戻未実行 : Return "処理を行う入場券の情報がありません。"
                Case MessageID.ACCEPTINF取消返戻未実行世帯 : Return "処理を行う入場券の情報がない投票人が含まれています。↓この画面では処理を行うことはできません。"
                Case MessageID.ACCEPTINF取消返戻再発行済世帯 : Return "入場券の再発行が行われている投票人が含まれています。↓この画面では処理を行うことはできません。"
                Case MessageID.ACCEPTINF取消交付以外 : Return "投票状態が交付以外の方は取消処理を行う事ができません。"
                Case MessageID.ACCEPTINF取消受理以外 : Return "投票状態が受理以外の方は取消処理を行う事ができません。"
                Case MessageID.ACCEPTINF取消返票以外 : Return "投票状態が棄権以外の方は取消処理を行う事ができません。"
                Case MessageID.ACCEPTINF取消当日以外 : Return "投票状態が当日・交付・返票以外の方は取消処理を行う事ができません。"
            End Select
        End If

        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード : Return "ラベル印刷を実行しますか？"
                Case MessageID.PRINTQUSラベル実行宛名施設 : Return "宛名ラベルの印刷を実行しますか？"
                Case MessageID.PRINTQUSラベル実行宛名個人 : Return "宛名ラベルの印刷を実行しますか？"
                Case MessageID.PRINTQUSラベル実行宛名送付先 : Return "宛名ラベルの印刷を実行しますか？"
                Case MessageID.PRINTQUSラベル実行宛名異動先 : Return "宛先として異動先の住所を使用します。↓宛名ラベルの印刷を実行しますか？"
                Case MessageID.PRINTQUS実行入場券 : Return "入場券印刷を実行しますか？"
                Case MessageID.PRINTQUS転用登録再発行日処理日 : Return "入場券再発行日が登録されていません。↓入場券再発行日として本日の日付を登録しますか？"
                Case MessageID.PRINTQUS転用登録再発行日返戻日 : Return "入場券再発行日として返戻日と同じ値を登録しますか？"
                Case MessageID.PRINTINFラベル実行不可画面 : Return "この画面ではラベルの印刷を行えません。"
                Case MessageID.PRINTINF宛名施設該当なし : Return "指定された施設は登録されていません。"
                Case MessageID.PRINTINF宛名送付先情報なし : Return "印刷対象となる情報がありません。"
                Case MessageID.PRINTINFバーコード対象未指定 : Return "印刷対象となる情報がありません。"
                Case MessageID.PRINTINF宣誓書対象未指定 : Return "印刷対象となる情報がありません。"
                Case MessageID.PRINTINF不在対象未指定 : Return "対象となる情報がありません。"
                ' The literal [項目名] equals KEY項目名 and is filled by the one value.
                Case MessageID.PRINTINF項目未指定 : Return "[項目名]を指定してください。"
                Case MessageID.PRINTINF返戻受付なし : Return "入場券の返戻受付を行ってください。"
                Case MessageID.PRINTINF再発行受付なし : Return "入場券の再発行の受付を行ってください。"
            End Select
        End If

        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                ' Example: values 受付 and F3クリア give 受付を行っていません。↓F3クリアを実行しますか？
                Case MessageID.OTHERQUS画面消去確認F3 : Return KEY処理名 & "を行っていません。↓" & KEYF3クリア & "を実行しますか？"
                Case MessageID.OTHERQUS画面消去確認F4 : Return KEY処理名 & "を行っていません。↓" & KEYF4クリア & "を実行しますか？"
                Case MessageID.OTHERQUS画面消去確認ESC : Return KEY処理名 & "を行っていません。↓画面クリアを実行しますか？"
                Case MessageID.OTHERQUS編集破棄 : Return "編集中の画面を終了しますか？"
                Case MessageID.OTHERQUS編集破棄施設選択実施 : Return "編集中の画面を終了して、次の施設を検索しますか？"
                Case MessageID.OTHERQUS編集破棄画面終了 : Return "編集中の情報を保存せずに画面を閉じますか？"
                ' Both [処理] occurrences take the first value.
                Case MessageID.OTHERINFバーコード読取受付 : Return KEY処理名 & "が正常に行われませんでした。↓もう一度" & KEY処理名 & "ボタンをクリックしてください。"
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : Return KEY処理名 & "を行っていません。↓検索を実行しますか？"
                Case MessageID.OTHERQUS宛名番号検索による破棄確認 : Return KEY処理名 & "を行っていません。↓検索を実行しますか？"
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認 : Return KEY処理名 & "を行っていません。↓検索を実行しますか？"
                Case MessageID.OTHERQUS選挙人指定追加 : Return "検索した選挙人を表に追加しますか？"
                Case MessageID.OTHERQUS選挙人指定解除 : Return "選択した選挙人を表から削除しますか？"
                Case MessageID.OTHERINF選挙人交付済なし : Return "交付済みの選挙人がおりません。"
                Case MessageID.OTHERINF選挙人指定追加不能 : Return "表に追加できる選挙人がおりません。"
                ' One value for the report time, placed before の時間別報告状況.
                Case MessageID.OTHERQUS当日投票数更新確認 : Return KEY統計時刻 & "の時間別報告状況を更新します。↓更新して宜しいですか？"
                Case MessageID.OTHERQUS当日投票数更新完了 : Return KEY統計時刻 & "の時間別報告状況を更新しました。"
                Case MessageID.OTHERINF当日投票数システム日付不正 : Return "システム日付が執行日以外の日付となっております。確認して下さい。"
                Case MessageID.OTHERINF当日投票数該当情報なし : Return KEY統計時刻 & "より前の時刻で当日投票を行った人が存在しません。"
                Case MessageID.OTHERINF世帯情報使用不可端末 : Return "この端末では、世帯の情報を利用した一括処理を行うことはできません。"
                Case MessageID.OTHERINF施設番号不正 : Return "施設番号が間違っています。"
                Case MessageID.OTHERINF施設番号未登録 : Return "入力された施設番号に対応する施設の情報が登録されていません。"
                Case MessageID.OTHERINF選挙人指定重複 : Return "すでに選ばれています。"
                Case MessageID.OTHERINF選挙人処理済 : Return KEY処理名 & "済みの選挙人です。"
                Case MessageID.OTHERQUS選挙人指定重複追加確認 : Return "すでに選ばれている選挙人が含まれます。↓残りの選挙人を表に追加しますか？"
                Case MessageID.OTHERQUS選挙人処理済追加確認 : Return KEY処理名 & "済みの選挙人が含まれます。↓残りの選挙人を表に追加しますか？"
                Case MessageID.OTHERINF項目未入力 : Return KEY項目名 & "を入力してください。"
                Case MessageID.OTHERINF項目未選択 : Return KEY項目名 & "を選択してください。"
                Case MessageID.OTHERINF項目入力値不正 : Return KEY項目名 & "に使用できない値が設定されています。"
                Case MessageID.OTHERINF項目選択不能 : Return KEY項目名 & "の選択ができませんでした。"
            End Select
        End If

        ' Empty text for unlisted IDs; with no prefix, suffix or value, such a message's dialog is
        ' skipped and its call returns True.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Minimum user level at which GetEditList offers a message. It is 90 for the IDs written with
    ''' a Return, and EDIT_LOCK_LEVEL for every empty Case and every unlisted ID. Example:
    ''' PERSONINF新住所地未登録 has an empty Case and gets 2147483647.
    ''' </summary>
    Private Function getEditableLevel(ByRef intID As MessageID) As Integer
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                Case MessageID.PERSONINFメモ : Return 90
                Case MessageID.PERSONINF受付済 : Return 90
                Case MessageID.PERSONINF新住所地未登録
                Case MessageID.PERSONINF再転入回復日あり : Return 90
                ' Level 90 only when AppGlobal.System.AutoRestor is True; otherwise the Select
                ' ends and the ID gets EDIT_LOCK_LEVEL. AppGlobal.System is read directly here, so
                ' CreateData expects that object to exist.
                Case MessageID.PERSONINF再転入日あり : If AppGlobal.System.AutoRestor Then Return 90
                Case MessageID.PERSONINF登録日指定
                Case MessageID.PERSONINF転出受付不能あり : Return 90
                Case MessageID.PERSONINF書類呈示引続居住証明 : Return 90
                Case MessageID.PERSONINF書類呈示船員南極 : Return 90
                Case MessageID.PERSONINF書類呈示船員南極不在一括 : Return 90
                Case MessageID.PERSONINF属性不一致交付
                Case MessageID.PERSONINF属性不一致受理一般
                Case MessageID.PERSONINF属性不一致受理船員 : Return 90
                Case MessageID.PERSONINF属性不一致受理南極 : Return 90
            End Select
        End If

        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定
                Case MessageID.SEARCHINF再検索未設定
                Case MessageID.SEARCHINF日付不正
                Case MessageID.SEARCHINF検索不可画面属性
                Case MessageID.SEARCHINF検索不可画面バーコード
                Case MessageID.SEARCHINF世帯検索不能
                Case MessageID.SEARCHINF世帯検索対象未表示
                Case MessageID.SEARCHINF名簿番号入力不正
                Case MessageID.SEARCHINF名簿番号入力抜け
                Case MessageID.SEARCHINF入力不可項目入力済み
                Case MessageID.SEARCHINF抽出件数過多
                ' Of the search IDs, only those written with Return 90 are editable.
                Case MessageID.SEARCHINF抽出なし : Return 90
                Case MessageID.SEARCHINF抽出なしバーコード : Return 90
                Case MessageID.SEARCHINF抽出なし単身世帯
                Case MessageID.SEARCHINF受付可能選挙なし : Return 90
                Case MessageID.SEARCHINF受付可能選挙なし交付
                Case MessageID.SEARCHINF受付可能選挙なし受理
                Case MessageID.SEARCHINF受付可能選挙なし受理南極
                Case MessageID.SEARCHINF受付可能選挙なし受理船員
                Case MessageID.SEARCHINF受付可能選挙なし返票
                Case MessageID.SEARCHINF投票済み返票 : Return 90
                Case MessageID.SEARCHINF受付場所受付不可開票区 : Return 90
                Case MessageID.SEARCHINF端末受付不可管轄区 : Return 90
                Case MessageID.SEARCHINF期日前対象者
                Case MessageID.SEARCHQUS期日前対象者 : Return 90
                Case MessageID.SEARCHINF不在者対象者 : Return 90
                Case MessageID.SEARCHQUS不在者対象者 : Return 90
                Case MessageID.SEARCHINF４抹最終投票日 : Return 90
                Case MessageID.SEARCHINFコード桁数不正
            End Select
        End If

        ' Four accept IDs are at 90. The last of them never reaches GetEditList, since CreateData
        ' skips it.
        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前 : Return 90
                Case MessageID.ACCEPTINF受付完了期日前返票
                Case MessageID.ACCEPTINF受付完了当日 : Return 90
                Case MessageID.ACCEPTINF受付完了当日返票
                Case MessageID.ACCEPTINF受付完了不在直接
                Case MessageID.ACCEPTINF受付完了交付
                Case MessageID.ACCEPTINF受付完了一括交付
                Case MessageID.ACCEPTINF受付完了受理
                Case MessageID.ACCEPTINF受付完了一括受理
                Case MessageID.ACCEPTINF受付完了不在返票
                Case MessageID.ACCEPTINF受付完了返戻
                Case MessageID.ACCEPTINF受付完了代理
                Case MessageID.ACCEPTINF受付完了代理更新
                Case MessageID.ACCEPTINF受付完了再発行
                Case MessageID.ACCEPTINF取消完了
                Case MessageID.ACCEPTINF取消完了再発行
                Case MessageID.ACCEPTINF取消完了返戻
                Case MessageID.ACCEPTINF取消完了交付
                Case MessageID.ACCEPTINF取消完了受理
                Case MessageID.ACCEPTINF取消完了返票
                Case MessageID.ACCEPTQUS受付実施
                Case MessageID.ACCEPTQUS受付実施一括交付
                Case MessageID.ACCEPTQUS受付実施一括受理
                Case MessageID.ACCEPTQUS受付実施返戻世帯
                Case MessageID.ACCEPTQUS拒否実施
                Case MessageID.ACCEPTQUS拒否実施代理
                Case MessageID.ACCEPTQUS取消実施
                Case MessageID.ACCEPTQUS取消実施再発行
                Case MessageID.ACCEPTQUS取消実施返戻
                Case MessageID.ACCEPTQUS取消実施返戻世帯
                Case MessageID.ACCEPTQUS取消実施交付
                Case MessageID.ACCEPTQUS取消実施受理
                Case MessageID.ACCEPTQUS取消実施返票
                Case MessageID.ACCEPTQUS受付実施投票事由 : Return 90
                Case MessageID.ACCEPTQUS受付実施受付不可あり : Return 90
                Case MessageID.ACCEPTINF不在対象者
                Case MessageID.ACCEPTQUS不在対象者
                Case MessageID.ACCEPTINF不在対象選挙
                Case MessageID.ACCEPTQUS不在対象選挙
                Case MessageID.ACCEPTQUS不在対象期日前実施
                Case MessageID.ACCEPTINF期日前対象者
                Case MessageID.ACCEPTQUS期日前対象者
                Case MessageID.ACCEPTINF期日前対象選挙
                Case MessageID.ACCEPTQUS期日前対象選挙
                Case MessageID.ACCEPTQUS期日前対象不在実施
                Case MessageID.ACCEPTINF再発行不可
                Case MessageID.ACCEPTINF再発行不可処理日
                Case MessageID.ACCEPTQUS期日前再発行のみ
                Case MessageID.ACCEPTINF期日前再発行のみ
                Case MessageID.ACCEPTQUS当日再発行のみ
                Case MessageID.ACCEPTINF当日再発行のみ
                Case MessageID.ACCEPTQUS本日外受付
                Case MessageID.ACCEPTINF本日外受付当日
                Case MessageID.ACCEPTQUS立会人未設定受付
                Case MessageID.ACCEPTQUS代理補助者登録
                Case MessageID.ACCEPTINF不在投票日受理日より大
                Case MessageID.ACCEPTINF選挙未選択
                Case MessageID.ACCEPTINF不可選挙選択
                Case MessageID.ACCEPTINF不可選挙選択取消
                Case MessageID.ACCEPTINF受付日未指定
                Case MessageID.ACCEPTINF日付入力不正
                Case MessageID.ACCEPTINF項目未入力
                Case MessageID.ACCEPTINF項目未指定
                Case MessageID.ACCEPTINF項目未選択
                Case MessageID.ACCEPTINF項目設定不可
                Case MessageID.ACCEPTINF期日前不可端末
                Case MessageID.ACCEPTINF期日前拒否不可端末
                Case MessageID.ACCEPTINF当日不可端末
                Case MessageID.ACCEPTINF当日拒否不可端末
                Case MessageID.ACCEPTINF当日不可選挙選択
                Case MessageID.ACCEPTINF拒否不可画面
                Case MessageID.ACCEPTINF代理登録不可画面
                Case MessageID.ACCEPTINF代理投票未実行
                Case MessageID.ACCEPTINF代理投票済未選択
                Case MessageID.ACCEPTINF代理済投票以外選択
                Case MessageID.ACCEPTINF代理設定不能投票選択
                Case MessageID.ACCEPTINF代理設定可能投票未実行
                Case MessageID.ACCEPTINF代理設定可能投票未選択
                Case MessageID.ACCEPTINF返戻理由変更不可
                Case MessageID.ACCEPTINF返戻日変更不可
                Case MessageID.ACCEPTINF世帯一括件数過多
                Case MessageID.ACCEPTINF世帯一括該当なし
                Case MessageID.ACCEPTINF送付先内容確認
                Case MessageID.ACCEPTINF送付先内容確認未入力
                Case MessageID.ACCEPTINF取消不可画面
                Case MessageID.ACCEPTINF取消投票未実行
                Case MessageID.ACCEPTINF取消返戻未実行
                Case MessageID.ACCEPTINF取消返戻未実行世帯
                Case MessageID.ACCEPTINF取消返戻再発行済世帯
                Case MessageID.ACCEPTINF取消交付以外
                Case MessageID.ACCEPTINF取消受理以外
                Case MessageID.ACCEPTINF取消返票以外
                Case MessageID.ACCEPTINF取消当日以外
            End Select
        End If

        ' Every print ID stays at EDIT_LOCK_LEVEL.
        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード
                Case MessageID.PRINTQUSラベル実行宛名施設
                Case MessageID.PRINTQUSラベル実行宛名個人
                Case MessageID.PRINTQUSラベル実行宛名送付先
                Case MessageID.PRINTQUSラベル実行宛名異動先
                Case MessageID.PRINTQUS実行入場券
                Case MessageID.PRINTQUS転用登録再発行日処理日
                Case MessageID.PRINTQUS転用登録再発行日返戻日
                Case MessageID.PRINTINFラベル実行不可画面
                Case MessageID.PRINTINF宛名施設該当なし
                Case MessageID.PRINTINF宛名送付先情報なし
                Case MessageID.PRINTINFバーコード対象未指定
                Case MessageID.PRINTINF宣誓書対象未指定
                Case MessageID.PRINTINF不在対象未指定
                Case MessageID.PRINTINF項目未指定
                Case MessageID.PRINTINF返戻受付なし
                Case MessageID.PRINTINF再発行受付なし
            End Select
        End If

        ' The five other-block IDs at 90 are the same five that have names and explanations.
        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                Case MessageID.OTHERQUS画面消去確認F3 : Return 90
                Case MessageID.OTHERQUS画面消去確認F4 : Return 90
                Case MessageID.OTHERQUS画面消去確認ESC : Return 90
                Case MessageID.OTHERQUS編集破棄
                Case MessageID.OTHERQUS編集破棄施設選択実施
                Case MessageID.OTHERQUS編集破棄画面終了
                Case MessageID.OTHERINFバーコード読取受付 : Return 90
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : Return 90
                Case MessageID.OTHERQUS宛名番号検索による破棄確認
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認
                Case MessageID.OTHERQUS選挙人指定追加
                Case MessageID.OTHERQUS選挙人指定解除
                Case MessageID.OTHERINF選挙人交付済なし
                Case MessageID.OTHERINF選挙人指定追加不能
                Case MessageID.OTHERQUS当日投票数更新確認
                Case MessageID.OTHERQUS当日投票数更新完了
                Case MessageID.OTHERINF当日投票数システム日付不正
                Case MessageID.OTHERINF当日投票数該当情報なし
                Case MessageID.OTHERINF世帯情報使用不可端末
                Case MessageID.OTHERINF施設番号不正
                Case MessageID.OTHERINF施設番号未登録
                Case MessageID.OTHERINF選挙人指定重複
                Case MessageID.OTHERINF選挙人処理済
                Case MessageID.OTHERQUS選挙人指定重複追加確認
                Case MessageID.OTHERQUS選挙人処理済追加確認
                Case MessageID.OTHERINF項目未入力
                Case MessageID.OTHERINF項目未選択
                Case MessageID.OTHERINF項目入力値不正
                Case MessageID.OTHERINF項目選択不能
            End Select
        End If
        ' Default lock for everything not opened above.
        Return EDIT_LOCK_LEVEL
    End Function

    ''' <summary>
    ''' False only for the two household-wide return messages; every other ID, in any block or none,
    ''' gets True.
    ''' </summary>
    Private Function getEditShowKind(ByRef intID As MessageID) As Boolean
        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTQUS受付実施返戻世帯 : Return False
                Case MessageID.ACCEPTQUS取消実施返戻世帯 : Return False
            End Select
        End If


        Return True
    End Function

    ''' <summary>
    ''' False only for the memo; every other ID returns True.
    ''' </summary>
    Private Function getEditText(ByRef intID As MessageID) As Boolean
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                Case MessageID.PERSONINFメモ : Return False
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' False for the memo and the two household-wide return messages, True otherwise.
    ''' </summary>
    Private Function getEditIcon(ByRef intID As MessageID) As Boolean
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                Case MessageID.PERSONINFメモ : Return False
            End Select
        End If

        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTQUS受付実施返戻世帯 : Return False
                Case MessageID.ACCEPTQUS取消実施返戻世帯 : Return False
            End Select
        End If


        Return True
    End Function

    ''' <summary>
    ''' Same three False IDs as getEditIcon.
    ''' </summary>
    Private Function getEditBox(ByRef intID As MessageID) As Boolean
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                Case MessageID.PERSONINFメモ : Return False
            End Select
        End If

        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTQUS受付実施返戻世帯 : Return False
                Case MessageID.ACCEPTQUS取消実施返戻世帯 : Return False
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Default for IsAlert, which showMessage turns into EnterClick = Not IsAlert. Unlike the other
    ''' tables, each block ends with its own Return, so an empty Case takes that block's default:
    ''' True in the person block, False elsewhere. Example: PERSONINF受付済 is an alert, and
    ''' SEARCHINF抽出なし is not.
    ''' </summary>
    Private Function getIsAlert(ByRef intID As MessageID) As Boolean
        If (intID >= ID_MIN_PERSON) And (intID < ID_MIN_PERSON + ID_STEP) Then
            Select Case intID
                ' The memo is the only person-block ID that is not an alert.
                Case MessageID.PERSONINFメモ : Return False
                Case MessageID.PERSONINF受付済
                Case MessageID.PERSONINF新住所地未登録
                Case MessageID.PERSONINF再転入回復日あり
                Case MessageID.PERSONINF再転入日あり
                Case MessageID.PERSONINF登録日指定
                Case MessageID.PERSONINF転出受付不能あり
                Case MessageID.PERSONINF書類呈示引続居住証明
                Case MessageID.PERSONINF書類呈示船員南極
                Case MessageID.PERSONINF書類呈示船員南極不在一括
                Case MessageID.PERSONINF属性不一致交付
                Case MessageID.PERSONINF属性不一致受理一般
                Case MessageID.PERSONINF属性不一致受理船員
                Case MessageID.PERSONINF属性不一致受理南極
            End Select
            ' Reached by every other person-block ID, including ones not listed.
            Return True
        End If

        If (intID >= ID_MIN_SEARCH) And (intID < ID_MIN_SEARCH + ID_STEP) Then
            Select Case intID
                Case MessageID.SEARCHINF条件未設定
                Case MessageID.SEARCHINF再検索未設定
                Case MessageID.SEARCHINF日付不正
                Case MessageID.SEARCHINF検索不可画面属性
                Case MessageID.SEARCHINF検索不可画面バーコード
                Case MessageID.SEARCHINF世帯検索不能
                Case MessageID.SEARCHINF世帯検索対象未表示
                Case MessageID.SEARCHINF名簿番号入力不正
                Case MessageID.SEARCHINF名簿番号入力抜け
                Case MessageID.SEARCHINF入力不可項目入力済み
                Case MessageID.SEARCHINF抽出件数過多
                Case MessageID.SEARCHINF抽出なし
                Case MessageID.SEARCHINF抽出なしバーコード
                Case MessageID.SEARCHINF抽出なし単身世帯
                ' From 受付可能選挙なし through ４抹最終投票日 the search IDs are alerts; the earlier ones and
                ' コード桁数不正 fall to False.
                Case MessageID.SEARCHINF受付可能選挙なし : Return True
                Case MessageID.SEARCHINF受付可能選挙なし交付 : Return True
                Case MessageID.SEARCHINF受付可能選挙なし受理 : Return True
                Case MessageID.SEARCHINF受付可能選挙なし受理南極 : Return True
                Case MessageID.SEARCHINF受付可能選挙なし受理船員 : Return True
                Case MessageID.SEARCHINF受付可能選挙なし返票 : Return True
                Case MessageID.SEARCHINF投票済み返票 : Return True
                Case MessageID.SEARCHINF受付場所受付不可開票区 : Return True
                Case MessageID.SEARCHINF端末受付不可管轄区 : Return True
                Case MessageID.SEARCHINF期日前対象者 : Return True
                Case MessageID.SEARCHQUS期日前対象者 : Return True
                Case MessageID.SEARCHINF不在者対象者 : Return True
                Case MessageID.SEARCHQUS不在者対象者 : Return True
                Case MessageID.SEARCHINF４抹最終投票日 : Return True
                Case MessageID.SEARCHINFコード桁数不正

            End Select
            ' Block default for search IDs without a Return.
            Return False
        End If

        If (intID >= ID_MIN_ACCEPT) And (intID < ID_MIN_ACCEPT + ID_STEP) Then
            Select Case intID
                Case MessageID.ACCEPTINF受付完了期日前
                Case MessageID.ACCEPTINF受付完了期日前返票
                Case MessageID.ACCEPTINF受付完了当日
                Case MessageID.ACCEPTINF受付完了当日返票
                Case MessageID.ACCEPTINF受付完了不在直接
                Case MessageID.ACCEPTINF受付完了交付
                Case MessageID.ACCEPTINF受付完了一括交付
                Case MessageID.ACCEPTINF受付完了受理
                Case MessageID.ACCEPTINF受付完了一括受理
                Case MessageID.ACCEPTINF受付完了不在返票
                Case MessageID.ACCEPTINF受付完了返戻
                Case MessageID.ACCEPTINF受付完了代理
                Case MessageID.ACCEPTINF受付完了代理更新
                Case MessageID.ACCEPTINF受付完了再発行
                Case MessageID.ACCEPTINF取消完了
                Case MessageID.ACCEPTINF取消完了再発行
                Case MessageID.ACCEPTINF取消完了返戻
                Case MessageID.ACCEPTINF取消完了交付
                Case MessageID.ACCEPTINF取消完了受理
                Case MessageID.ACCEPTINF取消完了返票
                Case MessageID.ACCEPTQUS受付実施
                Case MessageID.ACCEPTQUS受付実施一括交付
                Case MessageID.ACCEPTQUS受付実施一括受理
                Case MessageID.ACCEPTQUS受付実施返戻世帯
                Case MessageID.ACCEPTQUS拒否実施
                Case MessageID.ACCEPTQUS拒否実施代理
                Case MessageID.ACCEPTQUS取消実施
                Case MessageID.ACCEPTQUS取消実施再発行
                Case MessageID.ACCEPTQUS取消実施返戻
                Case MessageID.ACCEPTQUS取消実施返戻世帯
                Case MessageID.ACCEPTQUS取消実施交付
                Case MessageID.ACCEPTQUS取消実施受理
                Case MessageID.ACCEPTQUS取消実施返票
                ' Accept IDs written with Return True are alerts. Completions, cancellations,
                ' entry errors and the other empty Cases fall to False at the block end.
                Case MessageID.ACCEPTQUS受付実施投票事由 : Return True
                Case MessageID.ACCEPTQUS受付実施受付不可あり : Return True
                Case MessageID.ACCEPTINF不在対象者 : Return True
                Case MessageID.ACCEPTQUS不在対象者 : Return True
                Case MessageID.ACCEPTINF不在対象選挙 : Return True
                Case MessageID.ACCEPTQUS不在対象選挙 : Return True
                Case MessageID.ACCEPTQUS不在対象期日前実施 : Return True
                Case MessageID.ACCEPTINF期日前対象者 : Return True
                Case MessageID.ACCEPTQUS期日前対象者 : Return True
                Case MessageID.ACCEPTINF期日前対象選挙 : Return True
                Case MessageID.ACCEPTQUS期日前対象選挙 : Return True
                Case MessageID.ACCEPTQUS期日前対象不在実施 : Return True
                ' These two are empty Cases inside a run of True ones, so they are not alerts.
                Case MessageID.ACCEPTINF再発行不可
                Case MessageID.ACCEPTINF再発行不可処理日
                Case MessageID.ACCEPTQUS期日前再発行のみ : Return True
                Case MessageID.ACCEPTINF期日前再発行のみ : Return True
                Case MessageID.ACCEPTQUS当日再発行のみ : Return True
                Case MessageID.ACCEPTINF当日再発行のみ : Return True
                Case MessageID.ACCEPTQUS本日外受付 : Return True
                Case MessageID.ACCEPTINF本日外受付当日 : Return True
                Case MessageID.ACCEPTQUS立会人未設定受付 : Return True
                Case MessageID.ACCEPTQUS代理補助者登録 : Return True
                Case MessageID.ACCEPTINF不在投票日受理日より大 : Return True
                ' Also not an alert, though the IDs on either side are.
                Case MessageID.ACCEPTINF選挙未選択
                Case MessageID.ACCEPTINF不可選挙選択 : Return True
                Case MessageID.ACCEPTINF不可選挙選択取消 : Return True
                Case MessageID.ACCEPTINF受付日未指定
                Case MessageID.ACCEPTINF日付入力不正
                Case MessageID.ACCEPTINF項目未入力
                Case MessageID.ACCEPTINF項目未指定
                Case MessageID.ACCEPTINF項目未選択
                Case MessageID.ACCEPTINF項目設定不可
                Case MessageID.ACCEPTINF期日前不可端末 : Return True
                Case MessageID.ACCEPTINF期日前拒否不可端末
                Case MessageID.ACCEPTINF当日不可端末 : Return True
                Case MessageID.ACCEPTINF当日拒否不可端末
                Case MessageID.ACCEPTINF当日不可選挙選択 : Return True
                Case MessageID.ACCEPTINF拒否不可画面
                Case MessageID.ACCEPTINF代理登録不可画面
                Case MessageID.ACCEPTINF代理投票未実行
                Case MessageID.ACCEPTINF代理投票済未選択
                Case MessageID.ACCEPTINF代理済投票以外選択
                Case MessageID.ACCEPTINF代理設定不能投票選択
                Case MessageID.ACCEPTINF代理設定可能投票未実行
                Case MessageID.ACCEPTINF代理設定可能投票未選択
                Case MessageID.ACCEPTINF返戻理由変更不可
                Case MessageID.ACCEPTINF返戻日変更不可
                Case MessageID.ACCEPTINF世帯一括件数過多
                Case MessageID.ACCEPTINF世帯一括該当なし
                Case MessageID.ACCEPTINF送付先内容確認
                Case MessageID.ACCEPTINF送付先内容確認未入力
                Case MessageID.ACCEPTINF取消不可画面
                Case MessageID.ACCEPTINF取消投票未実行
                Case MessageID.ACCEPTINF取消返戻未実行
                Case MessageID.ACCEPTINF取消返戻未実行世帯
                Case MessageID.ACCEPTINF取消返戻再発行済世帯
                Case MessageID.ACCEPTINF取消交付以外
                Case MessageID.ACCEPTINF取消受理以外
                Case MessageID.ACCEPTINF取消返票以外
                Case MessageID.ACCEPTINF取消当日以外
            End Select
            ' Accept-block default.
            Return False
        End If

        ' No print ID is an alert.
        If (intID >= ID_MIN_PRINT) And (intID < ID_MIN_PRINT + ID_STEP) Then
            Select Case intID
                Case MessageID.PRINTQUSラベル実行バーコード
                Case MessageID.PRINTQUSラベル実行宛名施設
                Case MessageID.PRINTQUSラベル実行宛名個人
                Case MessageID.PRINTQUSラベル実行宛名送付先
                Case MessageID.PRINTQUSラベル実行宛名異動先
                Case MessageID.PRINTQUS実行入場券
                Case MessageID.PRINTQUS転用登録再発行日処理日
                Case MessageID.PRINTQUS転用登録再発行日返戻日
                Case MessageID.PRINTINFラベル実行不可画面
                Case MessageID.PRINTINF宛名施設該当なし
                Case MessageID.PRINTINF宛名送付先情報なし
                Case MessageID.PRINTINFバーコード対象未指定
                Case MessageID.PRINTINF宣誓書対象未指定
                Case MessageID.PRINTINF不在対象未指定
                Case MessageID.PRINTINF項目未指定
                Case MessageID.PRINTINF返戻受付なし
                Case MessageID.PRINTINF再発行受付なし
            End Select
            Return False
        End If

        If (intID >= ID_MIN_OTHER) And (intID < ID_MIN_OTHER + ID_STEP) Then
            Select Case intID
                ' The first ten other-block IDs, the screen-clear, edit-discard, barcode and
                ' search-discard messages, are alerts; the rest are not.
                Case MessageID.OTHERQUS画面消去確認F3 : Return True
                Case MessageID.OTHERQUS画面消去確認F4 : Return True
                Case MessageID.OTHERQUS画面消去確認ESC : Return True
                Case MessageID.OTHERQUS編集破棄 : Return True
                Case MessageID.OTHERQUS編集破棄施設選択実施 : Return True
                Case MessageID.OTHERQUS編集破棄画面終了 : Return True
                Case MessageID.OTHERINFバーコード読取受付 : Return True
                Case MessageID.OTHERQUSバーコード検索による破棄確認 : Return True
                Case MessageID.OTHERQUS宛名番号検索による破棄確認 : Return True
                Case MessageID.OTHERQUS世帯バーコード検索による破棄確認 : Return True
                Case MessageID.OTHERQUS選挙人指定追加
                Case MessageID.OTHERQUS選挙人指定解除
                Case MessageID.OTHERINF選挙人交付済なし
                Case MessageID.OTHERINF選挙人指定追加不能
                Case MessageID.OTHERQUS当日投票数更新確認
                Case MessageID.OTHERQUS当日投票数更新完了
                Case MessageID.OTHERINF当日投票数システム日付不正
                Case MessageID.OTHERINF当日投票数該当情報なし
                Case MessageID.OTHERINF世帯情報使用不可端末
                Case MessageID.OTHERINF施設番号不正
                Case MessageID.OTHERINF施設番号未登録
                Case MessageID.OTHERINF選挙人指定重複
                Case MessageID.OTHERINF選挙人処理済
                Case MessageID.OTHERQUS選挙人指定重複追加確認
                Case MessageID.OTHERQUS選挙人処理済追加確認
                Case MessageID.OTHERINF項目未入力
                Case MessageID.OTHERINF項目未選択
                Case MessageID.OTHERINF項目入力値不正
                Case MessageID.OTHERINF項目選択不能
            End Select
            ' Other-block default.
            Return False
        End If
        ' IDs outside every block are not alerts.
        Return False
    End Function

#End Region

End Class
