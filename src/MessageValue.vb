' Holds one configurable message and its display settings: text, show kind, icon, title-bar flash,
' sound and box colors. Each setting is kept in three parallel slots: slot 0 is the built-in
' default from the constructor, slot 1 is what the getters return, and slot 2 is what the setters
' write. The constructor fills slot 0 and copies it forward. GetValue loads a matching DataTable
' row into slot 2 and promotes it to slot 1 only when no exception occurred. Save writes slot 2 to
' the message master table with an UPDATE, falling back to an INSERT; ClearEdit copies slot 1 over
' slot 2, and ResetDefault copies slot 0 into both.
Option Compare Text

Imports System.Data.OleDb

''' <summary>
''' 各種メッセージ値設定クラス
''' </summary>
Public Class MessageValue

    Private mID As MessageID            'メッセージID
    Private mKind As MessageTypeCustomKind        '画面種別
    Private mName As String             'メッセージ名称
    Private mExplanation As String      '説明
    ''' <summary>
    ''' Compared with AppGlobal.User.Level in Save, which does nothing when the user's level is
    ''' lower. GetValue also stops right after resetting to defaults when this exceeds 255, so such
    ''' messages never take values from stored rows.
    ''' </summary>
    Private mEditLevel As Integer       '編集許可レベル
    ''' <summary>
    ''' When False, the ShowKind setter ignores writes, GetValue keeps the default show kind, and
    ''' Save overwrites slot 2 with the default before writing.
    ''' </summary>
    Private mIsEditShowKind As Boolean  '表示状態編集可否
    Private mIsEditText As Boolean      'メッセージ内容編集可否
    Private mIsEditIcon As Boolean      'アイコン関連編集可否
    Private mIsEditFlash As Boolean     '点滅関連編集可否
    Private mIsEditSound As Boolean     '音声設定編集可否
    Private mIsEditBox As Boolean       '色設定関連編集可否
    Private mIsAlert As Boolean         '警告メッセージ(ボックスタイプ限定)

    'インデックス[0]：初期状態の値
    'インデックス[1]：変更保存していない状態の値
    'インデックス[2]：編集中の値
    Private mText() As String                       'メッセージ内容
    Private mShowKind() As MessageShowKind    '表示状態
    Private mIconType() As MessageIconKind  'アイコン種別
    Private mIconLocation() As String               'アイコンファイルパス
    Private mBackFlashCount() As Byte               'ボックスタイトルバー背景 点滅の回数
    ''' <summary>
    ''' Milliseconds, kept as a multiple of 10. The database column holds the value divided by 10:
    ''' GetValue multiplies and Save divides. The setter limits it to 0 through 2550.
    ''' </summary>
    Private mBackFlashTime() As Short               'ボックスタイトルバー背景 点滅の間隔(ミリ秒)
    ''' <summary>
    ''' Colors hold 0 through &amp;HFFFFFF when set, or Int32.MinValue meaning no color. The
    ''' constructor's defaults for all four color arrays are Int32.MinValue.
    ''' </summary>
    Private mBackFlashColor1() As Integer           'ボックスタイトルバー背景 点滅色1
    Private mBackFlashColor2() As Integer           'ボックスタイトルバー背景 点滅色2
    Private mSoundKind() As SoundKind     'サウンド種別
    Private mSoundLocation() As String              'サウンドファイルパス
    Private mBoxTitle() As String                   'ボックス表示時題名
    Private mBoxBackColor() As Integer              'ボックス背景色
    Private mBoxForeColor() As Integer              'ボックス文字色


#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="intID">メッセージID</param>
    ''' <param name="intKind">画面種別</param>
    ''' <param name="strName">メッセージ名称</param>
    ''' <param name="strDefaultText">メッセージ内容</param>
    ''' <param name="intDefaultShowKind">メッセージの初期表示状態</param>
    ''' <param name="strExplanation">説明(メモ)</param>
    ''' <param name="strEditLevel">編集可レベル</param>
    ''' <param name="isEditText">メッセージ内容編集可否</param>
    ''' <param name="isEditShowKind">表示状態編集可否</param>
    ''' <param name="isEditIcon">アイコン関連編集可否</param>
    ''' <param name="isEditFlash">点滅関連編集可否</param>
    ''' <param name="isEditSound">音声設定編集可否</param>
    ''' <param name="isEditBox">色設定関連編集可否</param>
    ''' <param name="isAlert">警告メッセージ(ボックスタイプ限定)</param>
    Public Sub New(ByRef intID As MessageID, _
                   ByRef intKind As MessageTypeCustomKind, _
                   ByRef strName As String, _
                   ByRef strDefaultText As String, _
                   ByRef intDefaultShowKind As MessageShowKind, _
                   ByRef strExplanation As String, _
                   ByRef strEditLevel As Integer, _
                   ByRef isEditShowKind As Boolean, _
                   ByRef isEditText As Boolean, _
                   ByRef isEditIcon As Boolean, _
                   ByRef isEditFlash As Boolean, _
                   ByRef isEditSound As Boolean, _
                   ByRef isEditBox As Boolean, _
                   ByRef isAlert As Boolean)

        mID = intID
        mKind = intKind
        mName = strName
        mExplanation = strExplanation
        mEditLevel = strEditLevel
        mIsEditShowKind = isEditShowKind
        mIsEditText = isEditText
        mIsEditIcon = isEditIcon
        mIsEditFlash = isEditFlash
        mIsEditSound = isEditSound
        mIsEditBox = isEditBox
        mIsAlert = isAlert

        ' Each array gets upper bound 2, giving three slots: 0 for the default, 1 for the current
        ' value and 2 for editing. Every getter, setter and copyInnerValue relies on exactly these
        ' indices.
        ReDim mText(2)           'メッセージ内容
        ReDim mShowKind(2)       '表示状態
        ReDim mIconType(2)          'アイコン種別
        ReDim mIconLocation(2)         'アイコンファイルパス
        ReDim mBackFlashCount(2)    'タイトルバー背景 点滅の回数
        ReDim mBackFlashTime(2)     'タイトルバー背景 点滅の間隔(ミリ秒)
        ReDim mBackFlashColor1(2)   'タイトルバー背景 点滅色1
        ReDim mBackFlashColor2(2)   'タイトルバー背景 点滅色2
        ReDim mSoundKind(2)      'サウンド種別
        ReDim mSoundLocation(2)     'サウンドファイルパス
        ReDim mBoxTitle(2)          'ボックス表示時題名
        ReDim mBoxBackColor(2)      'ボックス背景色
        ReDim mBoxForeColor(2)      'ボックス文字色

        'インデックス[0]：初期状態の値
        mText(0) = strDefaultText         'メッセージ内容
        mShowKind(0) = intDefaultShowKind
        ' Default icon and sound follow the show kind: none for NONE and STATUSBAR, an information
        ' icon with the asterisk sound for BOX_OK, and a question icon with the question sound for
        ' every other show kind.
        Select Case mShowKind(0)
            Case MessageShowKind.NONE
                mIconType(0) = MessageIconKind.NONE 'アイコン種別
                mSoundKind(0) = SoundKind.NONE 'サウンド種別

            Case MessageShowKind.STATUSBAR
                mIconType(0) = MessageIconKind.NONE 'アイコン種別
                mSoundKind(0) = SoundKind.NONE 'サウンド種別

            Case MessageShowKind.BOX_OK
                mIconType(0) = MessageIconKind.SYS_INFORMATION 'アイコン種別
                mSoundKind(0) = SoundKind.SYSTEM_ASTERISK 'サウンド種別

            Case Else
                mIconType(0) = MessageIconKind.SYS_QUESTION 'アイコン種別
                mSoundKind(0) = SoundKind.SYSTEM_QUESTION 'サウンド種別

        End Select
        ' The remaining defaults are empty paths and title, zero flash count and interval, and
        ' Int32.MinValue (no color) for all four colors.
        mIconLocation(0) = String.Empty 'アイコンファイルパス
        mSoundLocation(0) = String.Empty 'サウンドファイルパス
        mBackFlashCount(0) = 0
        mBackFlashTime(0) = 0
        mBackFlashColor1(0) = Int32.MinValue   'タイトルバー背景 点滅色1
        mBackFlashColor2(0) = Int32.MinValue   'タイトルバー背景 点滅色2
        mBoxTitle(0) = String.Empty 'ボックス表示時題名
        mBoxBackColor(0) = Int32.MinValue   'ボックス背景色
        mBoxForeColor(0) = Int32.MinValue   'ボックス文字色
        ' Copies the slot-0 defaults into slots 1 and 2, so a fresh instance reports its defaults
        ' through the ordinary getters until GetValue loads a row.
        Call ResetDefault()

    End Sub

    ''' <summary>
    ''' コンストラクタ(画面種別：全般)
    ''' </summary>
    Public Sub New(ByRef intID As MessageID, ByRef strName As String, ByRef strDefaultText As String, ByRef intDefaultShowKind As MessageShowKind, _
                   ByRef strExplanation As String, ByRef strEditLevel As Integer, ByRef isEditShowKind As Boolean, ByRef isEditText As Boolean, _
                   ByRef isEditIcon As Boolean, ByRef isEditFlash As Boolean, ByRef isEditSound As Boolean, ByRef isEditBox As Boolean, ByRef isAlert As Boolean)
        ' Delegates with the screen kind fixed to GENERAL. GetValue then searches only GENERAL
        ' rows and skips its fallback lookup.
        Me.New(intID, MessageTypeCustomKind.GENERAL, strName, strDefaultText, intDefaultShowKind, strExplanation, strEditLevel, _
               isEditShowKind, isEditText, isEditIcon, isEditFlash, isEditSound, isEditBox, isAlert)
    End Sub

#End Region
#Region " プロパティ "

    ''' <summary>
    ''' メッセージID
    ''' </summary>
    Public ReadOnly Property [ID]() As MessageID
        Get
            Return mID
        End Get
    End Property

    ''' <summary>
    ''' 画面種別
    ''' </summary>
    Public ReadOnly Property Kind() As MessageTypeCustomKind
        Get
            Return mKind
        End Get
    End Property

    ''' <summary>
    ''' メッセージ名称
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property

    ''' <summary>
    ''' メッセージ内容
    ''' </summary>
    Public Property Text() As String
        Get
            ' Stored text keeps line breaks as the ↓ character. The getter turns each ↓ back into
            ' CR+LF, so a stored "A↓B" comes back as two lines.
            Return mText(1).Replace("↓", Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        End Get
        Set(ByVal value As String)
            ' Encodes each CR+LF as ↓ before writing the editing slot, while a lone CR or LF is
            ' kept as is. The getter keeps returning slot 1, so the new text is not read back
            ' here; Save writes this slot to the database.
            mText(2) = value.Replace(Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10), "↓")
        End Set
    End Property

    ''' <summary>
    ''' 表示状態
    ''' </summary>
    Public Property ShowKind() As MessageShowKind
        Get
            ' Like every getter here, returns slot 1 (the loaded or default value), never the
            ' pending edit in slot 2.
            Return mShowKind(1)
        End Get
        Set(ByVal value As MessageShowKind)
            ' Writes are silently dropped when show kind editing is disabled; none of the other
            ' setters in this class check their edit flag.
            If mIsEditShowKind = False Then Return
            mShowKind(2) = value
        End Set
    End Property

    ''' <summary>
    ''' アイコン種別
    ''' </summary>
    Public Property IconType() As MessageIconKind
        Get
            Return mIconType(1)
        End Get
        Set(ByVal value As MessageIconKind)
            mIconType(2) = value
        End Set
    End Property

    ''' <summary>
    ''' アイコンファイルパス
    ''' </summary>
    Public Property IconLocation() As String
        Get
            Return mIconLocation(1)
        End Get
        Set(ByVal value As String)
            mIconLocation(2) = value
        End Set
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅の回数
    ''' </summary>
    Public Property BackFlashCount() As Byte
        Get
            Return mBackFlashCount(1)
        End Get
        Set(ByVal value As Byte)
            mBackFlashCount(2) = value
        End Set
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅の間隔(ミリ秒)
    ''' </summary>
    Public Property BackFlashTime() As Short
        Get
            Return mBackFlashTime(1)
        End Get
        Set(ByVal value As Short)
            ' Rounds down to a multiple of 10 by integer division, clamps the quotient to 0–255
            ' and scales back. For example, 257 gives 25 and then 250; 3000 gives 300, clamped to
            ' 255, then 2550; and -5 gives 0 and then 0.
            value = value \ 10
            value = Math.Max(CShort(0), value)
            value = Math.Min(CShort(255), value)
            mBackFlashTime(2) = CType((value * 10), Short)
        End Set
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅色1
    ''' </summary>
    Public Property BackFlashColor1() As Integer
        Get
            Return mBackFlashColor1(1)
        End Get
        Set(ByVal value As Integer)
            ' inputColorValue maps any negative input to Int32.MinValue (no color) and caps larger
            ' values at &HFFFFFF; the other three color setters use it the same way.
            mBackFlashColor1(2) = Me.inputColorValue(value)
        End Set
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅色2
    ''' </summary>
    Public Property BackFlashColor2() As Integer
        Get
            Return mBackFlashColor2(1)
        End Get
        Set(ByVal value As Integer)
            mBackFlashColor2(2) = Me.inputColorValue(value)
        End Set
    End Property

    ''' <summary>
    ''' サウンド種別
    ''' </summary>
    Public Property SoundKind() As SoundKind
        Get
            Return mSoundKind(1)
        End Get
        Set(ByVal value As SoundKind)
            mSoundKind(2) = value
        End Set
    End Property

    ''' <summary>
    ''' サウンドファイルパス
    ''' </summary>
    Public Property SoundLocation() As String
        Get
            Return mSoundLocation(1)
        End Get
        Set(ByVal value As String)
            mSoundLocation(2) = value
        End Set
    End Property

    ''' <summary>
    ''' ボックス表示時題名
    ''' </summary>
    Public Property BoxTitle() As String
        Get
            Return mBoxTitle(1)
        End Get
        Set(ByVal value As String)
            mBoxTitle(2) = value
        End Set
    End Property

    ''' <summary>
    ''' ボックス背景色
    ''' </summary>
    Public Property BoxBackColor() As Integer
        Get
            Return mBoxBackColor(1)
        End Get
        Set(ByVal value As Integer)
            mBoxBackColor(2) = Me.inputColorValue(value)
        End Set
    End Property

    ''' <summary>
    ''' ボックス文字色
    ''' </summary>
    Public Property BoxForeColor() As Integer
        Get
            Return mBoxForeColor(1)
        End Get
        Set(ByVal value As Integer)
            mBoxForeColor(2) = Me.inputColorValue(value)
        End Set
    End Property

    ''' <summary>
    ''' メッセージの説明
    ''' </summary>
    Public ReadOnly Property Explanation() As String
        Get
            Return mExplanation
        End Get
    End Property

    ''' <summary>
    ''' 警告メッセージ(ボックスタイプ限定)
    ''' </summary>
    Public ReadOnly Property IsAlert() As Boolean
        Get
            Return mIsAlert
        End Get
    End Property

    ''' <summary>
    ''' 編集可能レベルの数値
    ''' </summary>
    Public ReadOnly Property EditLevel() As Integer
        Get
            Return mEditLevel
        End Get
    End Property

    ''' <summary>
    ''' 表示状態編集可否
    ''' </summary>
    Public ReadOnly Property IsEditShowKind() As Boolean
        Get
            Return mIsEditShowKind
        End Get
    End Property

    ''' <summary>
    ''' メッセージ内容編集可否
    ''' </summary>
    Public ReadOnly Property IsEditText() As Boolean
        Get
            Return mIsEditText
        End Get
    End Property

    ''' <summary>
    ''' アイコン関連編集可否
    ''' </summary>
    Public ReadOnly Property IsEditIcon() As Boolean
        Get
            Return mIsEditIcon
        End Get
    End Property

    ''' <summary>
    ''' 点滅関連編集可否
    ''' </summary>
    Public ReadOnly Property IsEditFlash() As Boolean
        Get
            Return mIsEditFlash
        End Get
    End Property

    ''' <summary>
    ''' サウンド設定編集可否
    ''' </summary>
    Public ReadOnly Property IsEditSound() As Boolean
        Get
            Return mIsEditSound
        End Get
    End Property

    ''' <summary>
    ''' ボックス色設定編集可否
    ''' </summary>
    Public ReadOnly Property IsEditBox() As Boolean
        Get
            Return mIsEditBox
        End Get
    End Property


    ''' <summary>
    ''' メッセージ内容
    ''' </summary>
    Public ReadOnly Property DefaultText() As String
        Get
            ' Applies the same ↓ to CR+LF decoding as Text, here to the constructor's default
            ' text.
            Return mText(0).Replace("↓", Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        End Get
    End Property

    ''' <summary>
    ''' 表示状態
    ''' </summary>
    Public ReadOnly Property DefaultShowKind() As MessageShowKind
        Get
            Return mShowKind(0)
        End Get
    End Property

    ''' <summary>
    ''' アイコン種別
    ''' </summary>
    Public ReadOnly Property DefaultIconType() As MessageIconKind
        Get
            Return mIconType(0)
        End Get
    End Property

    ''' <summary>
    ''' アイコンファイルパス
    ''' </summary>
    Public ReadOnly Property DefaultIconFilePath() As String
        Get
            Return mIconLocation(0)
        End Get
    End Property
    ''' <summary>
    ''' タイトルバー背景 点滅の回数
    ''' </summary>
    Public ReadOnly Property DefaultBackFlashCount() As Byte
        Get
            Return mBackFlashCount(0)
        End Get
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅の間隔(ミリ秒)
    ''' </summary>
    Public ReadOnly Property DefaultBackFlashTime() As Short
        Get
            ' The default interval is 0 ms, set in the constructor.
            Return mBackFlashTime(0)
        End Get
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅色1
    ''' </summary>
    Public ReadOnly Property DefaultBackFlashColor1() As Integer
        Get
            Return mBackFlashColor1(0)
        End Get
    End Property

    ''' <summary>
    ''' タイトルバー背景 点滅色2
    ''' </summary>
    Public ReadOnly Property DefaultBackFlashColor2() As Integer
        Get
            Return mBackFlashColor2(0)
        End Get
    End Property

    ''' <summary>
    ''' サウンド種別
    ''' </summary>
    Public ReadOnly Property DefaultSoundKind() As SoundKind
        Get
            Return mSoundKind(0)
        End Get
    End Property

    ''' <summary>
    ''' サウンドファイルパス
    ''' </summary>
    Public ReadOnly Property DefaultSoundLocation() As String
        Get
            Return mSoundLocation(0)
        End Get
    End Property

    ''' <summary>
    ''' ボックス表示時題名
    ''' </summary>
    Public ReadOnly Property DefaultBoxTitle() As String
        Get
            Return mBoxTitle(0)
        End Get
    End Property

    ''' <summary>
    ''' ボックス背景色
    ''' </summary>
    Public ReadOnly Property DefaultBoxBackColor() As Integer
        Get
            Return mBoxBackColor(0)
        End Get
    End Property

    ''' <summary>
    ''' ボックス文字色
    ''' </summary>
    Public ReadOnly Property DefaultBoxForeColor() As Integer
        Get
            Return mBoxForeColor(0)
        End Get
    End Property

#End Region

#Region " パブリックメソッド "

    ''' <summary>
    ''' 編集中値をクリアする
    ''' </summary>
    Public Sub ClearEdit()
        ' Discards pending edits by copying the current slot 1 over the editing slot 2; slot 0 is
        ' untouched.
        Me.copyInnerValue(1, 2)
    End Sub

    ''' <summary>
    ''' DataTableから値を取得する
    ''' </summary>
    ''' <param name="datTable">格納されているデータテーブル</param>
    Public Sub GetValue(ByRef datTable As DataTable)
        ' Resets first, so earlier loaded values and pending edits are lost even when one of the
        ' early returns below leaves only the defaults.
        Call Me.ResetDefault()

        ' Messages with an edit level above 255 are never filled from the table and keep their
        ' defaults without error.
        If mEditLevel > 255 Then Return
        If datTable Is Nothing Then Return
        ' A missing or empty table likewise leaves the defaults and returns without error.
        If datTable.Rows.Count < 1 Then Return

        'データの反映
        Dim excError As MessageDialogErrorException = Nothing
        Try
            Dim filter As String
            Dim datRows() As DataRow
            Dim datRow As DataRow = Nothing

            ' Selects rows matching this message ID and screen kind using DataTable.Select
            ' expression syntax with bracketed column names; only the first match is used.
            filter = "[ID]=" & Convert.ToInt32(mID) & " AND [画面種別]=" & Convert.ToByte(mKind)
            datRows = datTable.Select(filter)
            If datRows IsNot Nothing AndAlso datRows.Length > 0 Then
                datRow = datRows(0)
            End If
            ' When no kind-specific row exists, a non-GENERAL message falls back to the row with
            ' the same ID and screen kind 0, which the existing comment marks as the shared
            ' general entry.
            If datRow Is Nothing And (mKind <> MessageTypeCustomKind.GENERAL) Then
                '"全般"共通
                filter = "[ID]=" & Convert.ToInt32(mID) & " AND [画面種別]=" & Convert.ToByte(0)
                datRows = datTable.Select(filter)
                If datRows IsNot Nothing AndAlso datRows.Length > 0 Then
                    datRow = datRows(0)
                End If
            End If

            ' Each column falls back to its slot-0 default when it is DBNull or cannot be parsed.
            ' Numeric and color columns also fall back when out of range.
            If datRow IsNot Nothing Then
                mText(2) = Me.getString(datRow.Item("メッセージ"), mText(0))
                mIconType(2) = Me.getIntegerIconKind(datRow.Item("アイコン種別"), mIconType(0))
                mIconLocation(2) = Me.getString(datRow.Item("アイコンファイルパス"), mIconLocation(0))
                mBackFlashCount(2) = Me.getByte(datRow.Item("フラッシュ回数"), mBackFlashCount(0))
                ' The column stores the interval in tenths, so a stored 25 gives 250 ms. The
                ' fallback passed in is the default divided by 10, so that the multiplication
                ' restores it.
                mBackFlashTime(2) = CType(Me.getShort(datRow.Item("フラッシュ間隔"), CType((mBackFlashTime(0) \ 10), Short)) * 10, Short)
                mBackFlashColor1(2) = Me.getIntegerColor(datRow.Item("フラッシュ色1"), mBackFlashColor1(0))
                mBackFlashColor2(2) = Me.getIntegerColor(datRow.Item("フラッシュ色2"), mBackFlashColor2(0))
                mSoundKind(2) = Me.getIntegerSoundKind(datRow.Item("音声種別"), mSoundKind(0))
                mSoundLocation(2) = Me.getString(datRow.Item("音声ファイルパス"), mSoundLocation(0))
                mBoxTitle(2) = Me.getString(datRow.Item("ボックスタイトル"), mBoxTitle(0))
                mBoxBackColor(2) = Me.getIntegerColor(datRow.Item("ボックス背景色"), mBoxBackColor(0))
                mBoxForeColor(2) = Me.getIntegerColor(datRow.Item("ボックス文字色"), mBoxForeColor(0))

                ' The show kind is read from the row only when it is editable; otherwise slot 2
                ' keeps the default copied in by ResetDefault.
                If mIsEditShowKind Then
                    mShowKind(2) = Me.getIntegerShowKind(datRow.Item("表示状態"), mShowKind(0))
                End If
            End If

        Catch ex As MessageDialogErrorException
            ' A MessageDialogErrorException is kept as is, and any other exception is wrapped in
            ' ExceptionDbSelect. Either one is thrown only after the Try block ends.
            excError = ex
        Catch ex As Exception
            excError = New ExceptionDbSelect(ex.Message, ex)
        End Try

        ' Promotes slot 2 to slot 1 only on success. On failure, slot 1 still holds the defaults
        ' from ResetDefault, while slot 2 may be partly filled from the row.
        If excError Is Nothing Then
            '正常だったら編集用データに反映
            Call Me.copyInnerValue(2, 1)
        End If

        If excError IsNot Nothing Then
            Throw excError
        End If
    End Sub

    ''' <summary>
    ''' 変更した値を初期値に戻す
    ''' </summary>
    Public Sub ResetDefault()
        Call Me.copyInnerValue(0, 1)
        Call Me.copyInnerValue(0, 2)
    End Sub

    ''' <summary>
    ''' 変更した値をデータベースに保存する
    ''' </summary>
    ''' <param name="objCommand">使用するコマンドオブジェクト</param>
    Public Sub Save(ByRef objCommand As System.Data.Common.DbCommand)
        ' Returns without saving or signalling anything when the user's level is below the
        ' message's edit level.
        If AppGlobal.User.Level < mEditLevel Then
            Return
        End If

        If objCommand Is Nothing Then
            Throw New ExceptionDbUpdate("保存するための準備ができていません。")
        End If

        ' A show kind that may not be edited is always saved as its default, whatever slot 2 held.
        If mIsEditShowKind = False Then
            mShowKind(2) = mShowKind(0)
        End If

        'SQL文
        Dim strSql As String
        ' Column names and value literals are kept in two parallel lists, so the same pairs can
        ' build an UPDATE SET list or an INSERT column and VALUES list. Their order must stay
        ' matched.
        Dim strWhere As String = " WHERE [ID]=" & Convert.ToInt32(mID) & " AND [画面種別]=" & Convert.ToByte(mKind)
        Dim lstFld As New ArrayList
        Dim lstVal As New ArrayList
        lstFld.Add("[ID]") : lstVal.Add(Convert.ToInt16(mID).ToString)
        lstFld.Add("[画面種別]") : lstVal.Add(Convert.ToByte(mKind).ToString)
        lstFld.Add("[表示状態]") : lstVal.Add(Convert.ToByte(mShowKind(2)).ToString)
        ' Each string value is wrapped in single quotes with every embedded quote doubled, so it's
        ' becomes 'it''s'.
        lstFld.Add("[メッセージ]") : lstVal.Add("'" & mText(2).Replace("'", "''") & "'")
        lstFld.Add("[アイコン種別]") : lstVal.Add(Convert.ToByte(mIconType(2)).ToString)
        lstFld.Add("[アイコンファイルパス]") : lstVal.Add("'" & mIconLocation(2).Replace("'", "''") & "'")
        lstFld.Add("[フラッシュ回数]") : lstVal.Add(mBackFlashCount(2).ToString)
        ' Stored divided by 10, the inverse of the scaling in GetValue, so 2550 ms is written as
        ' 255.
        lstFld.Add("[フラッシュ間隔]") : lstVal.Add((mBackFlashTime(2) \ 10).ToString)
        lstFld.Add("[フラッシュ色1]") : lstVal.Add(mBackFlashColor1(2).ToString)
        lstFld.Add("[フラッシュ色2]") : lstVal.Add(mBackFlashColor2(2).ToString)
        lstFld.Add("[音声種別]") : lstVal.Add(Convert.ToByte(mSoundKind(2)).ToString)
        lstFld.Add("[音声ファイルパス]") : lstVal.Add("'" & mSoundLocation(2).Replace("'", "''") & "'")
        lstFld.Add("[ボックスタイトル]") : lstVal.Add("'" & mBoxTitle(2).Replace("'", "''") & "'")
        lstFld.Add("[ボックス背景色]") : lstVal.Add(mBoxBackColor(2).ToString)
        lstFld.Add("[ボックス文字色]") : lstVal.Add(mBoxForeColor(2).ToString)
        ' The result of GetServerNowSql is appended unquoted, so it is placed in the statement as
        ' an SQL expression rather than a string literal.
        lstFld.Add("[UpdateTime]") : lstVal.Add(AppGlobal.DB.GetServerNowSql)
        lstFld.Add("[UpdateUser]") : lstVal.Add("'" & AppGlobal.User.UserID.Replace("'", "''") & "'")

        'SQL文生成
        strSql = "UPDATE [メッセージマスタ] SET "
        For i As Integer = 0 To lstFld.Count - 1
            If i = 0 Then
                strSql &= CType(lstFld(i), String) & "=" & CType(lstVal(i), String)
            Else
                strSql &= "," & CType(lstFld(i), String) & "=" & CType(lstVal(i), String)
            End If
        Next
        ' The WHERE clause limits the UPDATE to this message's ID and screen kind.
        strSql &= strWhere & ";"

        '更新実行
        Try
            Dim intCnt As Integer
            intCnt = AppGlobal.DB.ExecuteCommandSql(objCommand, strSql)
            ' Zero updated rows means no row exists yet for this ID and kind. An INSERT is then
            ' built from the same column and value lists and run on the same command.
            If intCnt = 0 Then
                strSql = "INSERT INTO [メッセージマスタ]("
                For i As Integer = 0 To lstFld.Count - 1
                    If i = 0 Then
                        strSql &= CType(lstFld(i), String)
                    Else
                        strSql &= "," & CType(lstFld(i), String)
                    End If
                Next
                strSql &= ")VALUES("
                For i As Integer = 0 To lstVal.Count - 1
                    If i = 0 Then
                        strSql &= CType(lstVal(i), String)
                    Else
                        strSql &= "," & CType(lstVal(i), String)
                    End If
                Next
                strSql &= ");"

                intCnt = AppGlobal.DB.ExecuteCommandSql(objCommand, strSql)
            End If
            ' Anything other than exactly one affected row from the UPDATE or the INSERT counts as
            ' failure.
            If intCnt <> 1 Then
                Throw New ExceptionDbUpdate("メッセージ設定を更新できませんでした。")
            End If
        Catch excDb As System.Data.OleDb.OleDbException
            ' OleDbException is rethrown unchanged. Any other exception, including the
            ' ExceptionDbUpdate thrown just above, is wrapped in a new ExceptionDbUpdate carrying
            ' the original message.
            Throw excDb
        Catch ex As Exception
            Throw New ExceptionDbUpdate(ex.Message, ex)
        End Try
    End Sub


#End Region
#Region " プライベートメソッド "

    ''' <summary>
    ''' 内部的に値をコピーする
    ''' </summary>
    ''' <param name="idxFrom">コピー元の配列インデックス</param>
    ''' <param name="idxTo">コピー先の配列インデックス</param>
    Private Sub copyInnerValue(ByRef idxFrom As Integer, ByRef idxTo As Integer)
        ' Copies all thirteen slot arrays between the given indices, while mID, mKind and the edit
        ' flags stay out of it. A new slot array must be added here to take part in loading,
        ' clearing and resetting.
        mText(idxTo) = mText(idxFrom)       'メッセージ内容
        mShowKind(idxTo) = mShowKind(idxFrom)  '表示状態
        mIconType(idxTo) = mIconType(idxFrom) 'アイコン種別
        mIconLocation(idxTo) = mIconLocation(idxFrom)       'アイコンファイルパス
        mBackFlashCount(idxTo) = mBackFlashCount(idxFrom)  'タイトルバー背景 点滅の回数
        mBackFlashTime(idxTo) = mBackFlashTime(idxFrom) 'タイトルバー背景 点滅の間隔(ミリ秒)
        mBackFlashColor1(idxTo) = mBackFlashColor1(idxFrom) 'タイトルバー背景 点滅色1
        mBackFlashColor2(idxTo) = mBackFlashColor2(idxFrom) 'タイトルバー背景 点滅色2
        mSoundKind(idxTo) = mSoundKind(idxFrom)      'サウンド種別
        mSoundLocation(idxTo) = mSoundLocation(idxFrom)     'サウンドファイルパス
        mBoxTitle(idxTo) = mBoxTitle(idxFrom)         'ボックス表示時題名
        mBoxBackColor(idxTo) = mBoxBackColor(idxFrom)      'ボックス背景色
        mBoxForeColor(idxTo) = mBoxForeColor(idxFrom)      'ボックス文字色
    End Sub

    ''' <summary>
    ''' objValueがByteの範囲にならない場合はintNullを返す
    ''' </summary>
    ''' <param name="objValue">値</param>
    ''' <param name="intNull">範囲外の場合の戻り値</param>
    Private Function getByte(ByRef objValue As Object, ByVal intNull As Byte) As Byte
        ' A parsed value equal to the fallback is returned at once. Otherwise values outside 0–255
        ' also give the fallback, so "300" or "-1" yields intNull.
        Dim intValue As Integer = Me.getInteger(objValue, intNull)
        If intValue = intNull Then
            Return intNull
        ElseIf intValue < 0 Then
            Return intNull
        ElseIf intValue > 255 Then
            Return intNull
        Else
            Return intValue
        End If
    End Function

    ''' <summary>
    ''' objValueを整数に変換する
    ''' </summary>
    ''' <param name="objValue">値。nullもしくはDBNullの可能性あり。</param>
    ''' <param name="intNull">objValueがnullかDBNullないし変換失敗の場合の返り値</param>
    Private Function getInteger(ByRef objValue As Object, ByVal intNull As Integer) As Integer
        Dim intNew As Integer
        ' DBNull gives intNull. Otherwise the text is parsed with AppGlobal.Format.TryParseInteger
        ' when that object exists, or with Integer.TryParse when it does not, and a failed parse
        ' also gives intNull.
        If IsDBNull(objValue) Then
            intNew = intNull
        Else
            intNew = intNull
            If AppGlobal.Format Is Nothing Then
                If Integer.TryParse(objValue.ToString, intNew) = False Then
                    intNew = intNull
                End If
            Else
                If AppGlobal.Format.TryParseInteger(objValue.ToString, intNew) = False Then
                    intNew = intNull
                End If
            End If
        End If

        Return intNew
    End Function

    ''' <summary>
    ''' objValueが色の範囲にならない場合はintDefaultを返す
    ''' </summary>
    ''' <param name="objValue">値</param>
    ''' <param name="intDefault">範囲外の場合の戻り値</param>
    Private Function getIntegerColor(ByRef objValue As Object, ByRef intDefault As Integer) As Integer
        ' Only 0 through &HFFFFFF pass, so -1 or &H1000000 returns intDefault. A value equal to
        ' intDefault, such as Int32.MinValue, is returned as is even though it is negative.
        Dim intValue As Integer = Me.getInteger(objValue, intDefault)
        If intValue = intDefault Then
            'そのまま
        ElseIf intValue < 0 Then
            intValue = intDefault
        ElseIf intValue > &HFFFFFF Then
            intValue = intDefault
        End If
        Return intValue
    End Function

    ''' <summary>
    ''' objValueをメッセージアイコン種別(Byte)に変換する
    ''' </summary>
    ''' <param name="objValue">値。nullもしくはDBNullの可能性あり。</param>
    ''' <param name="intDefault">objValueがnullかDBNullないし変換失敗の場合の返り値</param>
    Private Function getIntegerIconKind(ByRef objValue As Object, ByRef intDefault As MessageIconKind) As MessageIconKind
        ' CType from Integer to an enum does not check for a defined member, so any parsed number
        ' comes back unchanged. The default applies when getInteger falls back on DBNull or
        ' unparsable input.
        Dim b As Integer = Me.getInteger(objValue, intDefault)
        Try
            Return CType(b, MessageIconKind)
        Catch ex As Exception
            Return intDefault
        End Try
    End Function

    ''' <summary>
    ''' objValueを表示状態種別(Byte)に変換する
    ''' </summary>
    ''' <param name="objValue">値。nullもしくはDBNullの可能性あり。</param>
    ''' <param name="intDefault">objValueがnullかDBNullないし変換失敗の場合の返り値</param>
    Private Function getIntegerShowKind(ByRef objValue As Object, ByRef intDefault As MessageShowKind) As MessageShowKind
        ' Converts the same way as getIntegerIconKind: any parsed integer becomes the show kind,
        ' and DBNull or unparsable input gives intDefault.
        Dim b As Integer = Me.getInteger(objValue, intDefault)
        Try
            Return CType(b, MessageShowKind)
        Catch ex As Exception
            Return intDefault
        End Try
    End Function

    ''' <summary>
    ''' objValueを音声種別(Integer)に変換する
    ''' </summary>
    ''' <param name="objValue">値。nullもしくはDBNullの可能性あり。</param>
    ''' <param name="intDefault">objValueがnullかDBNullないし変換失敗の場合の返り値</param>
    Private Function getIntegerSoundKind(ByRef objValue As Object, ByRef intDefault As SoundKind) As SoundKind
        ' Converts the same way as getIntegerIconKind, with the result typed as SoundKind.
        Dim b As Integer = Me.getInteger(objValue, intDefault)
        Try
            Return CType(b, SoundKind)
        Catch ex As Exception
            Return intDefault
        End Try
    End Function

    ''' <summary>
    ''' objValueがShortの範囲にならない場合はintNullを返す
    ''' </summary>
    ''' <param name="objValue">値</param>
    ''' <param name="intNull">範囲外の場合の戻り値</param>
    Private Function getShort(ByRef objValue As Object, ByVal intNull As Short) As Short
        ' Uses the same pattern as getByte but with the Short range -32768 to 32767, so an Integer
        ' outside it, such as 40000, gives intNull.
        Dim intValue As Integer = Me.getInteger(objValue, intNull)
        If intValue = intNull Then
            Return intNull
        ElseIf intValue < (-32768) Then
            Return intNull
        ElseIf intValue > 32767 Then
            Return intNull
        Else
            Return intValue
        End If
    End Function

    ''' <summary>
    ''' objValueを文字列に変換する
    ''' </summary>
    ''' <param name="objValue">値</param>
    ''' <param name="strNull">objValueがDBNull時の返り値</param>
    Private Function getString(ByRef objValue As Object, ByVal strNull As String) As String
        ' DBNull gives strNull. A value that cannot be cast to String is returned as its ToString
        ' text instead.
        If IsDBNull(objValue) Then
            Return strNull
        Else
            Try
                Return CType(objValue, String)
            Catch ex As Exception
                Return objValue.ToString
            End Try
        End If
    End Function

    ''' <summary>
    ''' 色を示す数値が正しい色であるか評価し、違う値なら色を示さないユニークな値にする
    ''' </summary>
    ''' <param name="value">色を示す数値</param>
    Private Function inputColorValue(ByVal value As Integer) As Integer
        ' Negative input becomes Int32.MinValue, the no-color marker. Non-negative input is capped
        ' at &HFFFFFF, so &H1000000 becomes &HFFFFFF and 255 stays 255.
        If value < 0 Then           '範囲外なら色を示さない値にする
            value = Int32.MinValue
        Else
            value = Math.Max(0, value)
            value = Math.Min(&HFFFFFF, value)
        End If
        Return value
    End Function

#End Region

End Class
