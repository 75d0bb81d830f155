Option Compare Text

''' <summary>
''' 端末ごとの設定。SystemSettingと同じく汎用マスタに保存し、行は[設定端末](端末名を大文字にした
''' もの)で区別します。期日前システムではID 'WKU11'/'WKZ11'、当日システムでは'WKU21'/'WKZ21'を
''' 使います(端末情報登録の端末一覧と同じID)。
''' </summary>
''' <remarks>
''' As in SystemSetting, reads come from the confirmed values and writes go to the pending ones;
''' RefreshSetting confirms the pending values, ResetSaveSetting discards them and SaveSetting
''' stores them and confirms them. The name kind, the system kind, the operating mode and
''' CheckSetting are needed before the database is connected, so they live in the appSettings of
''' the exe's config file instead.
''' </remarks>
Public Class TerminalSetting
    Inherits SettingBasis

#Region "定数"
    ''' <summary>
    ''' These keys name entries in the appSettings of the exe's config file. Renaming one makes the
    ''' old entry unreadable, so its property falls back to its default: 0 for the two kinds, FORCE
    ''' for CheckSetting and -1 for ModeKind.
    ''' </summary>
    Private Const KEY_CHECK_SETTING As String = "CheckSetting"
    Private Const KEY_SYSTEM_NAME_KIND As String = "SystemNameKind"
    Private Const KEY_SYSTEM_KIND As String = "SystemKind"
    Private Const KEY_MODE_KIND As String = "TerminalMode"

    ' WKUn1 の CodeI. As in SystemSetting, the early-voting items are numbered from 101; the two
    ' label layouts must be 104 and 112, the codes ラベル設定 reads to keep a layout in use.
    Private Const CODE_POLLS As Integer = 1
    Private Const CODE_ACCEPT_PLACE As Integer = 2
    Private Const CODE_PRINTER As Integer = 3
    Private Const CODE_LABEL_PRINTER As Integer = 4
    ''' <summary>
    ''' Every code from here to 114 is paired with one TerminalValues field, once in GetSetting and
    ''' once in setTerminalValues. A new item needs a code, a read and a saveValue call, or its
    ''' value is never stored or never loaded.
    ''' </summary>
    Private Const CODE_PRINT_LABEL_ABSENT As Integer = 101
    Private Const CODE_OATH_ABSENT As Integer = 102
    Private Const CODE_OATH_REPRESENT_NAME As Integer = 103
    Private Const CODE_LABEL_LAYOUT_ABSENT As Integer = 104
    Private Const CODE_PRINT_LABEL_ABSENT_S As Integer = 105
    Private Const CODE_OATH_ABSENT_S As Integer = 106
    Private Const CODE_OATH_REPRESENT_NAME_S As Integer = 107
    Private Const CODE_CHECK_LIST_BEFORE As Integer = 108
    Private Const CODE_ACCEPT_VOTE_BEFORE As Integer = 109
    Private Const CODE_ACCEPT_RESTRICT_BEFORE As Integer = 110
    Private Const CODE_PRINT_LABEL_BEFORE As Integer = 111
    Private Const CODE_LABEL_LAYOUT_BEFORE As Integer = 112
    Private Const CODE_OATH_BEFORE As Integer = 113
    Private Const CODE_OATH_REPRESENT_BEFORE As Integer = 114
    ' WKZn1 の CodeI
    Private Const CODE_USE_PLURAL_WARD As Integer = 1
    ''' <summary>
    ''' These codes reuse the numbers 1 to 4 of the WKUn1 codes. Rows are told apart only by ID,
    ''' which is why findRow always matches ID and CodeI together.
    ''' </summary>
    Private Const CODE_BA7N As Integer = 2
    Private Const CODE_COOPERATION_ELECTION As Integer = 3
    Private Const CODE_LABEL_MDB As Integer = 4

    ''' <summary>
    ''' Parameters of the save statements. UPDATE and INSERT use them in this same order, so the
    ''' positional "?" markers of Jet bind the same values as the named ones of SQL Server.
    ''' </summary>
    Private Shared ReadOnly PARAM_NAMES As String() = {"DataI", "DataS", "UpdateUser", "ID", "CodeI", "Terminal"}
    ''' <summary>
    ''' saveValue pairs each type with the name at the same index and builds its value array in the
    ''' same order. Adding a parameter means extending both arrays and that value array together.
    ''' </summary>
    Private Shared ReadOnly PARAM_TYPES As DbType() = {DbType.Int32, DbType.String, DbType.String, DbType.String, DbType.Int32, DbType.String}
#End Region

#Region "フィールド"
    ''' <summary>1端末分の設定値</summary>
    Private Class TerminalValues
        ''' <summary>
        ''' The initial values here are the defaults GetSetting keeps for any item that has no row
        ''' for the terminal.
        ''' </summary>
        Public PollsCode As String = String.Empty
        Public AcceptPlaceCode As String = String.Empty
        Public PrinterName As String = String.Empty
        Public LabelPrinterName As String = String.Empty
        Public PrintLabelAbsent As Boolean = False
        Public PrintOathLabelAbsent As OathLabelKind = OathLabelKind.NONE
        Public PrintOathLabelRepresentName As String = String.Empty
        Public PrintLabelAbsentS As Boolean = False
        Public PrintOathLabelAbsentS As OathLabelKind = OathLabelKind.NONE
        Public PrintOathLabelRepresentNameS As String = String.Empty
        Public LabelLayoutAbsent As String = String.Empty
        ''' <summary>
        ''' These two start as True. readBoolean turns the default into 1 when the row is missing,
        ''' so a terminal with no 108 or 109 row reads both as on.
        ''' </summary>
        Public CheckListBefore As Boolean = True
        Public AcceptVoteBefore As Boolean = True
        ''' <summary>Integer.MinValue = 制限しない</summary>
        Public AcceptRestrictBefore As Integer = Integer.MinValue
        Public PrintLabelBefore As Boolean = False
        Public PrintOathLabelBefore As OathLabelKind = OathLabelKind.NONE
        Public PrintOathLabelRepresentBefore As String = String.Empty
        Public LabelLayoutBefore As String = String.Empty
        Public UseTerminalPluralWard As Boolean = False
        Public BA7NCooperation As Boolean = False
        ''' <summary>
        ''' The saver writes this field even when it is 0, so after a save a row with DataI 0
        ''' exists.
        ''' </summary>
        Public CooperationElection As Integer = 0
        Public LabelMdbFileName As String = String.Empty

        ''' <summary>
        ''' MemberwiseClone copies the fields one by one. Every field here is a String, Boolean,
        ''' Integer or enum, so editing the copy never changes the source. A mutable reference field
        ''' added later would be shared between the confirmed and pending slots.
        ''' </summary>
        Public Function Copy() As TerminalValues
            Return DirectCast(Me.MemberwiseClone(), TerminalValues)
        End Function
    End Class

    ''' <summary>0:確定した値 1:編集中の値</summary>
    Private mValues() As TerminalValues

    ''' <summary>
    ''' This flag is captured once in the constructor, and WKUn1 and WKZn1 derive their IDs from it.
    ''' A later change to AppGlobal.SystemModeBefore does not move an existing instance to the other
    ''' IDs.
    ''' </summary>
    Private mSystemBefore As Boolean
    ''' <summary>
    ''' Becomes True after GetSetting finds at least one row for the terminal, or after a successful
    ''' SaveSetting.
    ''' </summary>
    Private mInitialzed As Boolean
    ''' <summary>読み込んだ設定の端末名(大文字)</summary>
    Private mComputerName As String = String.Empty
    ''' <summary>
    ''' Copied from the config file at construction. Setting SystemNameKind changes only this
    ''' instance and does not write the config file.
    ''' </summary>
    Private mSystemNameKind As SystemNameKindKind
    ''' <summary>リモート端末名(取得は一度だけ)</summary>
    Private mRemoteName As String = Nothing
    ''' <summary>保存時の更新者</summary>
    Private mSaveUserID As String = Nothing
#End Region

    ''' <summary>
    ''' Two separate instances are created so that pending edits in slot 1 never touch the confirmed
    ''' values in slot 0.
    ''' </summary>
    Public Sub New()
        mSystemBefore = AppGlobal.SystemModeBefore
        mValues = New TerminalValues() {New TerminalValues(), New TerminalValues()}
        mInitialzed = False
        mSystemNameKind = TerminalSetting.SystemNameKindConfig
    End Sub

#Region "構成ファイルの設定"
    ''' <summary>システム名の取得方法(構成ファイルに保存)</summary>
    Public Shared Property SystemNameKindConfig() As SystemNameKindKind
        Get
            ' getConfigInteger returns 0 for a missing or non-numeric entry, so the cast then
            ' yields whichever kind has the value 0.
            Return CType(getConfigInteger(KEY_SYSTEM_NAME_KIND), SystemNameKindKind)
        End Get
        Set(ByVal value As SystemNameKindKind)
            ' Stores the number as text. saveConfig skips the write when the text is unchanged or
            ' when AppGlobal.DB is Nothing, so a value set before the database object exists is
            ' not persisted.
            saveConfig(KEY_SYSTEM_NAME_KIND, CInt(value).ToString())
        End Set
    End Property

    ''' <summary>システムの種類(構成ファイルに保存)</summary>
    Public Shared Property SystemKindConfig() As SystemKindKind
        Get
            Return CType(getConfigInteger(KEY_SYSTEM_KIND), SystemKindKind)
        End Get
        Set(ByVal value As SystemKindKind)
            saveConfig(KEY_SYSTEM_KIND, CInt(value).ToString())
        End Set
    End Property

    ''' <summary>接続設定画面の表示モード(キー「CheckSetting」:ALWAYS/NEVER/FORCE)</summary>
    Public ReadOnly Property CheckSetting() As CheckSettingKind
        Get
            ' Trim turns a missing entry into an empty string. Under Option Compare Text the
            ' Select Case comparison ignores case, so "always" also matches ALWAYS.
            Select Case Trim(getConfig(KEY_CHECK_SETTING))
                Case "ALWAYS"
                    Return CheckSettingKind.ALWAYS
                Case "NEVER"
                    Return CheckSettingKind.NEVER
                Case Else
                    ' Missing or unknown values count as FORCE, as the option screen shows them.
                    Return CheckSettingKind.FORCE
            End Select
        End Get
    End Property

    ''' <summary>動作方法(接続設定画面で保存)</summary>
    Public Property ModeKind() As TerminalModeKind
        Get
            Dim kind As TerminalModeKind
            ' The ignoreCase argument lets "server" match SERVER. Enum.TryParse also accepts a
            ' numeric text such as "1" and returns the kind with that value.
            If [Enum].TryParse(getConfig(KEY_MODE_KIND), True, kind) Then
                Return kind
            End If
            ' Nothing saved yet: neither SPECIFIC nor SERVER, so the connection settings screen
            ' checks no mode and stores SPECIFIC for a first connection.
            Return CType(-1, TerminalModeKind)
        End Get
        Set(ByVal value As TerminalModeKind)
            ' Stores the member name, such as SERVER, which the getter parses back by name.
            saveConfig(KEY_MODE_KIND, value.ToString())
        End Set
    End Property

    Private Shared Function getConfig(ByVal strKey As String) As String
        ' AppSettings returns Nothing for a key that is not present. Each caller then treats
        ' Nothing as unset.
        Return System.Configuration.ConfigurationManager.AppSettings(strKey)
    End Function

    Private Shared Function getConfigInteger(ByVal strKey As String) As Integer
        Dim intValue As Integer = 0
        ' Integer.TryParse fails on Nothing or on text such as "abc", and the result is then 0.
        If Not Integer.TryParse(getConfig(strKey), intValue) Then intValue = 0
        Return intValue
    End Function

    Private Shared Sub saveConfig(ByVal strKey As String, ByVal strValue As String)
        ' SystemSetting passes the kinds on every load, so the file is written only on a change.
        If getConfig(strKey) = strValue OrElse AppGlobal.DB Is Nothing Then Exit Sub
        AppGlobal.DB.SaveAppSettings(strKey, strValue)
        ' AppSettings is cached by ConfigurationManager. Dropping the section makes the next
        ' getConfig read the written value, so a repeated save of the same value is skipped.
        System.Configuration.ConfigurationManager.RefreshSection("appSettings")
    End Sub
#End Region

#Region "端末名"
    ''' <summary>システム名の取得方法</summary>
    Public Property SystemNameKind() As SystemNameKindKind
        Get
            Return mSystemNameKind
        End Get
        Set(ByVal value As SystemNameKindKind)
            mSystemNameKind = value
        End Set
    End Property

    ''' <summary>SystemNameKindに従ったこの端末の名前</summary>
    Public ReadOnly Property SystemName() As String
        Get
            ' Each case returns its name directly. RemoteApp returns a name only when it is
            ' non-empty, and every other outcome falls through to the computer name below.
            Select Case mSystemNameKind
                Case SystemNameKindKind.LOGONUSER
                    Return Environment.UserName
                Case SystemNameKindKind.LOGONDOMAIN
                    Return Environment.UserDomainName
                Case SystemNameKindKind.SYSTEMID
                    ' Before login the Windows user name stands in; Login proposes it as the ID.
                    If AppGlobal.User IsNot Nothing AndAlso Not String.IsNullOrEmpty(AppGlobal.User.UserID) Then
                        Return AppGlobal.User.UserID
                    End If
                    Return Environment.UserName
                Case SystemNameKindKind.RemoteApp
                    ' The field caches the lookup. An empty result is stored and not asked for
                    ' again, so later reads go straight to the computer name. A Nothing result
                    ' leaves the field Nothing, so the next read asks again.
                    If mRemoteName Is Nothing Then mRemoteName = New RemoteApp().GetRemoteName()
                    If Not String.IsNullOrEmpty(mRemoteName) Then Return mRemoteName
            End Select
            Return SystemInformation.ComputerName
        End Get
    End Property

    ''' <summary>使用中の設定の端末名(読込前はSystemName)</summary>
    Public ReadOnly Property ComputerName() As String
        Get
            ' This uses the same trim-and-uppercase rule as getTerminalKey, so " pc01 " becomes
            ' "PC01". An empty key stored by a load or save keeps this fallback active.
            If String.IsNullOrEmpty(mComputerName) Then Return SystemName.Trim.ToUpper
            Return mComputerName
        End Get
    End Property

    ''' <summary>この端末の設定がデータベースにある場合True</summary>
    Public ReadOnly Property Initialzed() As Boolean
        Get
            Return mInitialzed
        End Get
    End Property
#End Region

#Region "設定値"
    ''' <summary>当日投票を受付する投票所</summary>
    Public Property PollsCode() As String
        Get
            ' Every getter reads slot 0 and every setter writes slot 1. Setting PollsCode to "01"
            ' therefore leaves the getter returning the old code until RefreshSetting or
            ' SaveSetting confirms it.
            Return mValues(0).PollsCode
        End Get
        Set(ByVal value As String)
            mValues(1).PollsCode = value
        End Set
    End Property

    ''' <summary>期日前・不在者投票の受付場所</summary>
    Public Property AcceptPlaceCode() As String
        Get
            Return mValues(0).AcceptPlaceCode
        End Get
        Set(ByVal value As String)
            mValues(1).AcceptPlaceCode = value
        End Set
    End Property

    ''' <summary>通常の印刷に使用するプリンター(空はWindowsの通常使うプリンタ)</summary>
    Public Property PrinterName() As String
        Get
            Return mValues(0).PrinterName
        End Get
        Set(ByVal value As String)
            mValues(1).PrinterName = value
        End Set
    End Property

    ''' <summary>ラベルの印刷に使用するプリンター</summary>
    Public Property LabelPrinterName() As String
        Get
            Return mValues(0).LabelPrinterName
        End Get
        Set(ByVal value As String)
            mValues(1).LabelPrinterName = value
        End Set
    End Property

    ''' <summary>不在者投票交付時にラベルを印刷する</summary>
    Public Property PrintLabelAbsent() As Boolean
        Get
            Return mValues(0).PrintLabelAbsent
        End Get
        Set(ByVal value As Boolean)
            mValues(1).PrintLabelAbsent = value
        End Set
    End Property

    ''' <summary>不在者投票交付時の宣誓書ラベルの発行方法</summary>
    Public Property PrintOathLabelAbsent() As OathLabelKind
        Get
            Return mValues(0).PrintOathLabelAbsent
        End Get
        Set(ByVal value As OathLabelKind)
            mValues(1).PrintOathLabelAbsent = value
        End Set
    End Property

    ''' <summary>宣誓書ラベル(代表発行)の名称</summary>
    Public Property PrintOathLabelRepresentName() As String
        Get
            Return mValues(0).PrintOathLabelRepresentName
        End Get
        Set(ByVal value As String)
            mValues(1).PrintOathLabelRepresentName = value
        End Set
    End Property

    ''' <summary>不在者投票交付時(施設)にラベルを印刷する</summary>
    Public Property PrintLabelAbsentS() As Boolean
        Get
            Return mValues(0).PrintLabelAbsentS
        End Get
        Set(ByVal value As Boolean)
            mValues(1).PrintLabelAbsentS = value
        End Set
    End Property

    ''' <summary>不在者投票交付時(施設)の宣誓書ラベルの発行方法</summary>
    Public Property PrintOathLabelAbsentS() As OathLabelKind
        Get
            Return mValues(0).PrintOathLabelAbsentS
        End Get
        Set(ByVal value As OathLabelKind)
            mValues(1).PrintOathLabelAbsentS = value
        End Set
    End Property

    ''' <summary>宣誓書ラベル(施設・代表発行)の名称</summary>
    Public Property PrintOathLabelRepresentNameS() As String
        Get
            Return mValues(0).PrintOathLabelRepresentNameS
        End Get
        Set(ByVal value As String)
            mValues(1).PrintOathLabelRepresentNameS = value
        End Set
    End Property

    ''' <summary>不在者交付受付時に使用するラベルのレイアウト</summary>
    Public Property LabelLayoutAbsent() As String
        Get
            Return mValues(0).LabelLayoutAbsent
        End Get
        Set(ByVal value As String)
            mValues(1).LabelLayoutAbsent = value
        End Set
    End Property

    Public Property CheckListBefore() As Boolean
        Get
            Return mValues(0).CheckListBefore
        End Get
        Set(ByVal value As Boolean)
            mValues(1).CheckListBefore = value
        End Set
    End Property

    Public Property AcceptVoteBefore() As Boolean
        Get
            Return mValues(0).AcceptVoteBefore
        End Get
        Set(ByVal value As Boolean)
            mValues(1).AcceptVoteBefore = value
        End Set
    End Property

    ''' <summary>期日前投票で受付できる選挙ID(Integer.MinValue:制限しない)</summary>
    Public Property AcceptRestrictBefore() As Integer
        Get
            ' Integer.MinValue is saved as a NULL DataI. On load it comes back only if GetInteger
            ' returns its fallback argument for NULL, which readInteger passes as this default.
            Return mValues(0).AcceptRestrictBefore
        End Get
        Set(ByVal value As Integer)
            mValues(1).AcceptRestrictBefore = value
        End Set
    End Property

    ''' <summary>期日前投票受付時にラベルを印刷する</summary>
    Public Property PrintLabelBefore() As Boolean
        Get
            Return mValues(0).PrintLabelBefore
        End Get
        Set(ByVal value As Boolean)
            mValues(1).PrintLabelBefore = value
        End Set
    End Property

    ''' <summary>期日前投票受付時の宣誓書ラベルの発行方法</summary>
    Public Property PrintOathLabelBefore() As OathLabelKind
        Get
            Return mValues(0).PrintOathLabelBefore
        End Get
        Set(ByVal value As OathLabelKind)
            mValues(1).PrintOathLabelBefore = value
        End Set
    End Property

    ''' <summary>宣誓書ラベル(期日前・代表発行)の名称</summary>
    Public Property PrintOathLabelRepresentBefore() As String
        Get
            Return mValues(0).PrintOathLabelRepresentBefore
        End Get
        Set(ByVal value As String)
            mValues(1).PrintOathLabelRepresentBefore = value
        End Set
    End Property

    ''' <summary>期日前投票受付時に使用するラベルのレイアウト</summary>
    Public Property LabelLayoutBefore() As String
        Get
            Return mValues(0).LabelLayoutBefore
        End Get
        Set(ByVal value As String)
            mValues(1).LabelLayoutBefore = value
        End Set
    End Property

    ''' <summary>端末ごとに複数の行政区を受け付ける</summary>
    Public Property UseTerminalPluralWard() As Boolean
        Get
            Return mValues(0).UseTerminalPluralWard
        End Get
        Set(ByVal value As Boolean)
            mValues(1).UseTerminalPluralWard = value
        End Set
    End Property

    ''' <summary>BA-7N(投票用紙交付機)と連携する</summary>
    Public Property BA7NCooperation() As Boolean
        Get
            Return mValues(0).BA7NCooperation
        End Get
        Set(ByVal value As Boolean)
            mValues(1).BA7NCooperation = value
        End Set
    End Property

    ''' <summary>BA-7N連携する選挙ID(0:指定なし)</summary>
    Public Property CooperationElection() As Integer
        Get
            ' Saved under WKZn1 code 3 as a plain integer, with 0 written like any other value.
            Return mValues(0).CooperationElection
        End Get
        Set(ByVal value As Integer)
            mValues(1).CooperationElection = value
        End Set
    End Property

    ''' <summary>リモートアプリ使用時のラベル印刷用MDBファイル名</summary>
    Public Property LabelMdbFileName() As String
        Get
            Return mValues(0).LabelMdbFileName
        End Get
        Set(ByVal value As String)
            mValues(1).LabelMdbFileName = value
        End Set
    End Property
#End Region

#Region "設定の取得・保存"
    ''' <summary>この端末(SystemName)の設定をデータベースから取得する</summary>
    Public Sub GetSetting(ByRef dbOperate As Database)
        ' Uses SystemName rather than ComputerName, so this always loads the current machine's
        ' setting even after another terminal's setting was read.
        GetSetting(dbOperate, SystemName)
    End Sub

    ''' <summary>指定端末の設定をデータベースから取得する</summary>
    ''' <param name="strComputerName">端末名</param>
    Public Sub GetSetting(ByRef dbOperate As Database, ByVal strComputerName As String)
        ' Throws before any field changes, so the confirmed and pending values stay as they were.
        checkDatabase(dbOperate)

        Dim strKey As String = getTerminalKey(strComputerName)
        Dim values As New TerminalValues()
        Dim rows As New List(Of DataRow)
        Dim err As MessageDialogErrorException = Nothing
        ' Every terminal's rows for both IDs are fetched, and the rows for this terminal are
        ' picked out in the loop below. The ORDER BY fixes which duplicate row findRow meets
        ' first.
        Dim query As String = "SELECT * FROM [汎用マスタ] WHERE [ID] IN('" & WKUn1 & "','" & WKZn1 & "')" _
                            & " ORDER BY [ID] ASC,[CodeI] ASC;"
        Dim tblGeneral As DataTable = Nothing
        Try
            tblGeneral = dbOperate.GetDataTable(query)
            For Each row As DataRow In tblGeneral.Rows
                ' The stored terminal name is trimmed before the compare, and Option Compare Text
                ' makes the compare ignore case, so " pc01" matches the key "PC01".
                If GetString(row("設定端末")).Trim = strKey Then rows.Add(row)
            Next

            ' Items without a row keep their defaults, so switching to another terminal never
            ' carries over the values of the previous one.
            values.PollsCode = readString(rows, WKUn1, CODE_POLLS, values.PollsCode)
            values.AcceptPlaceCode = readString(rows, WKUn1, CODE_ACCEPT_PLACE, values.AcceptPlaceCode)
            values.PrinterName = readString(rows, WKUn1, CODE_PRINTER, values.PrinterName)
            values.LabelPrinterName = readString(rows, WKUn1, CODE_LABEL_PRINTER, values.LabelPrinterName)
            values.PrintLabelAbsent = readBoolean(rows, WKUn1, CODE_PRINT_LABEL_ABSENT, values.PrintLabelAbsent)
            ' The integer is cast to the enum without a range check, so any stored number becomes
            ' an OathLabelKind value.
            values.PrintOathLabelAbsent = CType(readInteger(rows, WKUn1, CODE_OATH_ABSENT, values.PrintOathLabelAbsent), OathLabelKind)
            values.PrintOathLabelRepresentName = readString(rows, WKUn1, CODE_OATH_REPRESENT_NAME, values.PrintOathLabelRepresentName)
            values.PrintLabelAbsentS = readBoolean(rows, WKUn1, CODE_PRINT_LABEL_ABSENT_S, values.PrintLabelAbsentS)
            values.PrintOathLabelAbsentS = CType(readInteger(rows, WKUn1, CODE_OATH_ABSENT_S, values.PrintOathLabelAbsentS), OathLabelKind)
            values.PrintOathLabelRepresentNameS = readString(rows, WKUn1, CODE_OATH_REPRESENT_NAME_S, values.PrintOathLabelRepresentNameS)
            values.LabelLayoutAbsent = readString(rows, WKUn1, CODE_LABEL_LAYOUT_ABSENT, values.LabelLayoutAbsent)
            values.CheckListBefore = readBoolean(rows, WKUn1, CODE_CHECK_LIST_BEFORE, values.CheckListBefore)
            values.AcceptVoteBefore = readBoolean(rows, WKUn1, CODE_ACCEPT_VOTE_BEFORE, values.AcceptVoteBefore)
            values.AcceptRestrictBefore = readInteger(rows, WKUn1, CODE_ACCEPT_RESTRICT_BEFORE, values.AcceptRestrictBefore)
            values.PrintLabelBefore = readBoolean(rows, WKUn1, CODE_PRINT_LABEL_BEFORE, values.PrintLabelBefore)
            values.PrintOathLabelBefore = CType(readInteger(rows, WKUn1, CODE_OATH_BEFORE, values.PrintOathLabelBefore), OathLabelKind)
            values.PrintOathLabelRepresentBefore = readString(rows, WKUn1, CODE_OATH_REPRESENT_BEFORE, values.PrintOathLabelRepresentBefore)
            values.LabelLayoutBefore = readString(rows, WKUn1, CODE_LABEL_LAYOUT_BEFORE, values.LabelLayoutBefore)
            values.UseTerminalPluralWard = readBoolean(rows, WKZn1, CODE_USE_PLURAL_WARD, values.UseTerminalPluralWard)
            values.BA7NCooperation = readBoolean(rows, WKZn1, CODE_BA7N, values.BA7NCooperation)
            values.CooperationElection = readInteger(rows, WKZn1, CODE_COOPERATION_ELECTION, values.CooperationElection)
            values.LabelMdbFileName = readString(rows, WKZn1, CODE_LABEL_MDB, values.LabelMdbFileName)

        Catch ex_sql As MessageDialogErrorException
            ' Dialog exceptions pass through as they are. Any other exception is wrapped together
            ' with the query text and rethrown after the table is disposed.
            err = ex_sql
        Catch ex As Exception
            err = New ExceptionDbSelect(ex.Message, ex, query)
        Finally
            ' All reads of the rows finish inside the Try, before this disposal runs.
            If tblGeneral IsNot Nothing Then tblGeneral.Dispose()
        End Try

        ' A failed read leaves every value, the terminal name and Initialzed as they were.
        If err IsNot Nothing Then Throw err

        ' Slot 1 gets its own copy, so any unsaved edits from before the load are discarded and
        ' the two slots start equal.
        mValues(0) = values
        mValues(1) = values.Copy()
        mComputerName = strKey
        ' True only when at least one row under either ID belongs to this terminal. Reading a
        ' terminal that has no rows gives all defaults and False.
        mInitialzed = (rows.Count > 0)
    End Sub

    ''' <summary>編集中の値を確定する</summary>
    Public Sub RefreshSetting()
        ' Confirms in memory only. Nothing is written to the database here.
        mValues(0) = mValues(1).Copy()
    End Sub

    ''' <summary>編集中の値を確定した値に戻す</summary>
    Public Sub ResetSaveSetting()
        ' Throws away pending edits by copying the confirmed values back, and leaves the database
        ' untouched.
        mValues(1) = mValues(0).Copy()
    End Sub

    ''' <summary>使用中の端末の設定として編集中の値を保存する</summary>
    Public Sub SaveSetting(ByRef dbOperate As Database, ByRef usrAccount As UserAccount)
        ' ComputerName is the terminal last loaded or saved, falling back to SystemName, so the
        ' save goes back to the same rows that were read.
        SaveSetting(dbOperate, ComputerName, usrAccount)
    End Sub

    ''' <summary>指定端末の設定として編集中の値を保存し、確定する</summary>
    ''' <param name="strComputerName">端末名</param>
    ''' <param name="usrAccount">更新者</param>
    Public Sub SaveSetting(ByRef dbOperate As Database, ByVal strComputerName As String, ByRef usrAccount As UserAccount)
        checkDatabase(dbOperate)

        Dim strKey As String = getTerminalKey(strComputerName)
        ' Reset on every call, so a save without an account writes a NULL UpdateUser instead of
        ' the previous caller's ID.
        mSaveUserID = Nothing
        If usrAccount IsNot Nothing Then mSaveUserID = usrAccount.UserID

        Dim setPropaty As New ArrayList
        ' setTerminalValues is the only callback queued. The terminal name it receives is what it
        ' writes into 設定端末 on all 22 rows.
        setPropaty.Add(New SetPropatyCall(AddressOf setTerminalValues))
        Dim err As MessageDialogErrorException = ActionSavePropaty(dbOperate, strKey, setPropaty)
        setPropaty.Clear()

        ' On failure the confirmed values, the terminal name and Initialzed stay unchanged, and
        ' the pending values remain for a retry or ResetSaveSetting.
        If err IsNot Nothing Then Throw err

        ' Confirms only after the database write succeeded, so memory and database agree.
        mValues(0) = mValues(1).Copy()
        mComputerName = strKey
        mInitialzed = True
    End Sub
#End Region

#Region "プライベート関数"
    ''' <summary>汎用マスタの端末設定ID(期日前:WKU11 当日:WKU21)</summary>
    Private ReadOnly Property WKUn1() As String
        Get
            ' The early-voting system and the election-day system keep separate rows under
            ' different IDs.
            If mSystemBefore Then Return "WKU11"
            Return "WKU21"
        End Get
    End Property

    ''' <summary>汎用マスタの端末設定(追加項目)ID(期日前:WKZ11 当日:WKZ21)</summary>
    Private ReadOnly Property WKZn1() As String
        Get
            If mSystemBefore Then Return "WKZ11"
            Return "WKZ21"
        End Get
    End Property

    ''' <summary>
    ''' Both checks run before any query is built, so neither the load nor the save touches state on
    ''' an unusable connection.
    ''' </summary>
    Private Sub checkDatabase(ByVal dbOperate As Database)
        If dbOperate Is Nothing Then
            Throw New ExceptionCommon("データベース接続用クラスが準備されていません。")
        End If
        If Not dbOperate.IsCreated Then
            Throw New ExceptionCommon("データベース接続が行われていません。")
        End If
    End Sub

    Private Function getTerminalKey(ByVal strComputerName As String) As String
        ' A Nothing name becomes an empty key. That key then matches only rows whose trimmed 設定端末
        ' equals an empty string.
        If strComputerName Is Nothing Then Return String.Empty
        Return strComputerName.Trim.ToUpper
    End Function

    ''' <summary>
    ''' A linear search in list order that returns the first row matching both ID and CodeI, or
    ''' Nothing when none matches.
    ''' </summary>
    Private Function findRow(ByVal rows As List(Of DataRow), ByVal strID As String, ByVal intCodeI As Integer) As DataRow
        For Each row As DataRow In rows
            If GetString(row("ID")) = strID AndAlso GetInteger(row("CodeI")) = intCodeI Then Return row
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A missing row gives the default. A present row gives its DataS even when it is empty, so a
    ''' saved empty string replaces the default.
    ''' </summary>
    Private Function readString(ByVal rows As List(Of DataRow), ByVal strID As String, ByVal intCodeI As Integer, ByVal strDefault As String) As String
        Dim row As DataRow = findRow(rows, strID, intCodeI)
        If row Is Nothing Then Return strDefault
        Return GetString(row("DataS"))
    End Function

    Private Function readInteger(ByVal rows As List(Of DataRow), ByVal strID As String, ByVal intCodeI As Integer, ByVal intDefault As Integer) As Integer
        Dim row As DataRow = findRow(rows, strID, intCodeI)
        If row Is Nothing Then Return intDefault
        ' The default is used both when the row is missing and as GetInteger's fallback for the
        ' row's DataI.
        Return GetInteger(row("DataI"), intDefault)
    End Function

    Private Function readBoolean(ByVal rows As List(Of DataRow), ByVal strID As String, ByVal intCodeI As Integer, ByVal bolDefault As Boolean) As Boolean
        ' Any nonzero DataI reads as True. For example, a stored 2 gives True, and a missing row
        ' with a True default becomes 1 and gives True.
        Return readInteger(rows, strID, intCodeI, If(bolDefault, 1, 0)) <> 0
    End Function

    ''' <summary>編集中の値を全て保存します(ActionSavePropatyから呼ばれる)</summary>
    Private Function setTerminalValues(ByRef strComputerName As String, ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer) As Boolean
        ' Writes the pending slot. mValues(0) is updated by SaveSetting only after this returns
        ' success.
        Dim v As TerminalValues = mValues(1)
        Dim id As String = WKUn1
        Dim idZ As String = WKZn1

        ' AndAlso stops at the first False, and ActionSave then rolls back and runs this again.
        Return saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_POLLS, Nothing, v.PollsCode) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_ACCEPT_PLACE, Nothing, v.AcceptPlaceCode) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_PRINTER, Nothing, v.PrinterName) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_LABEL_PRINTER, Nothing, v.LabelPrinterName) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_PRINT_LABEL_ABSENT, If(v.PrintLabelAbsent, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_OATH_ABSENT, CInt(v.PrintOathLabelAbsent), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_OATH_REPRESENT_NAME, Nothing, v.PrintOathLabelRepresentName) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_PRINT_LABEL_ABSENT_S, If(v.PrintLabelAbsentS, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_OATH_ABSENT_S, CInt(v.PrintOathLabelAbsentS), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_OATH_REPRESENT_NAME_S, Nothing, v.PrintOathLabelRepresentNameS) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_LABEL_LAYOUT_ABSENT, Nothing, v.LabelLayoutAbsent) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_CHECK_LIST_BEFORE, If(v.CheckListBefore, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_ACCEPT_VOTE_BEFORE, If(v.AcceptVoteBefore, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_ACCEPT_RESTRICT_BEFORE, If(v.AcceptRestrictBefore = Integer.MinValue, Nothing, CObj(v.AcceptRestrictBefore)), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_PRINT_LABEL_BEFORE, If(v.PrintLabelBefore, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_OATH_BEFORE, CInt(v.PrintOathLabelBefore), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_OATH_REPRESENT_BEFORE, Nothing, v.PrintOathLabelRepresentBefore) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, id, CODE_LABEL_LAYOUT_BEFORE, Nothing, v.LabelLayoutBefore) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, idZ, CODE_USE_PLURAL_WARD, If(v.UseTerminalPluralWard, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, idZ, CODE_BA7N, If(v.BA7NCooperation, 1, 0), Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, idZ, CODE_COOPERATION_ELECTION, v.CooperationElection, Nothing) _
            AndAlso saveValue(dbCommand, intRetryCount, strComputerName, idZ, CODE_LABEL_MDB, Nothing, v.LabelMdbFileName)
    End Function

    ''' <summary>汎用マスタの端末設定1行を更新(無ければ追加)します。</summary>
    Private Function saveValue(ByRef dbCommand() As System.Data.Common.DbCommand, ByRef intRetryCount As Integer,
                               ByVal strTerminal As String, ByVal strID As String, ByVal intCodeI As Integer,
                               ByVal objDataI As Object, ByVal objDataS As Object) As Boolean
        Dim marks(PARAM_NAMES.Length - 1) As String
        For i As Integer = 0 To PARAM_NAMES.Length - 1
            ' Under SQL Server each marker is named, such as @DataI, and under any other kind it
            ' is a positional "?".
            marks(i) = If(mDbKind = DatabaseKind.SqlServer, "@" & PARAM_NAMES(i), "?")
        Next
        ' The server-time expression is placed into the SQL text, so UpdateTime comes from the
        ' database rather than from a parameter.
        Dim strNow As String = AppGlobal.DB.GetServerNowSql()
        ' Both DataI and DataS are always set. A string item therefore writes NULL into DataI, and
        ' an integer item writes NULL into DataS.
        Dim strUpdate As String = "UPDATE [汎用マスタ] SET [DataI]=" & marks(0) & ",[DataS]=" & marks(1) _
                                & ",[UpdateUser]=" & marks(2) & ",[UpdateTime]=" & strNow _
                                & " WHERE [ID]=" & marks(3) & " AND [CodeI]=" & marks(4) & " AND [設定端末]=" & marks(5) & ";"
        ' The column list follows PARAM_NAMES and is then followed by UpdateTime, so the six
        ' markers joined here line up with it.
        Dim strInsert As String = "INSERT INTO [汎用マスタ]([DataI],[DataS],[UpdateUser],[ID],[CodeI],[設定端末],[UpdateTime])" _
                                & "VALUES(" & String.Join(",", marks) & "," & strNow & ");"

        ' The order matches PARAM_NAMES. A Nothing here becomes DBNull below, while a boxed 0
        ' stays 0.
        Dim values As Object() = {objDataI, objDataS, mSaveUserID, strID, intCodeI, strTerminal}
        For Each cmd As System.Data.Common.DbCommand In dbCommand
            ' Each command gets its own fresh parameter set, because one DbParameter cannot sit in
            ' two collections.
            cmd.Parameters.Clear()
            For i As Integer = 0 To PARAM_NAMES.Length - 1
                Dim prm As System.Data.Common.DbParameter = cmd.CreateParameter()
                ' The name is always given the "@" prefix. With "?" markers binding follows
                ' position, so the order of the Add calls is what matters.
                prm.ParameterName = "@" & PARAM_NAMES(i)
                prm.DbType = PARAM_TYPES(i)
                ' The two-argument If returns DBNull.Value only when the value is Nothing.
                prm.Value = If(values(i), DBNull.Value)
                cmd.Parameters.Add(prm)
            Next
        Next

        ' ExecuteSql sets each statement as the command text, so the parameters set here serve
        ' both the UPDATE and the INSERT that follows when no row was updated.
        Try
            Return ExecuteSql(dbCommand, intRetryCount, strUpdate, strInsert, Nothing)
        Finally
            ' Runs whether ExecuteSql returns True or False or throws, so the shared commands
            ' carry no leftover parameters into the next statement.
            For Each cmd As System.Data.Common.DbCommand In dbCommand
                cmd.Parameters.Clear()
            Next
        End Try
    End Function
#End Region

End Class
