''' <summary>
''' データベース管理クラス(接続設定)
''' </summary>
''' <remarks>
''' The settings live in the exe's config file (Mirenia.exe.config): the kinds, the sub server
''' switch and the option keys under appSettings, the connection strings of the main and sub server
''' under connectionStrings. Reads and writes go to the file itself; writes also refresh the section
''' for the callers that read ConfigurationManager.
''' </remarks>
Partial Public Class Database

#Region "設定キー"
    ' appSettings
    Private Const KEY_DATABASE_KIND As String = "DatabaseKind"
    Private Const KEY_MAIN_MDB_SAVE_PATH As String = "MainMdbSavePath"
    Private Const KEY_USE_SUB_SERVER As String = "UseSubServer"
    Private Const KEY_SWITCHING_SUB_PWD As String = "SwitchingSubPWD"
    Private Const KEY_SUB_CONNECTING_SHOWING As String = "SubConnectingShowing"
    Private Const KEY_SUB_SERVER_DB_KIND As String = "SubServerDbKind"

    ' connectionStrings
    Private Const CONNECTION_MAIN_SQL As String = "MainSql"
    Private Const CONNECTION_MAIN_MDB As String = "MainMdb"
    Private Const CONNECTION_MAIN_MDB2 As String = "MainMdb2"     ' MdbJetDouble の2つ目のファイル
    Private Const CONNECTION_SUB_SQL As String = "SubSql"
    Private Const CONNECTION_SUB_MDB As String = "SubMdb"

    Private Const JET_PROVIDER As String = "Microsoft.Jet.OLEDB.4.0"
    Private Const JET_PASSWORD As String = "Jet OLEDB:Database Password"
#End Region

#Region "メイン接続"
    ''' <summary>接続に必要な設定(種類と接続先)があるか</summary>
    Public Function IsSetting() As Boolean
        ' Only the stored kind is checked, whatever server is in use now. For MdbJetDouble both
        ' files must be set: if MainMdb2 is missing, getConnectionString gives an empty string,
        ' the builder's DataSource is empty, and the result is False.
        Select Case Me.GetSettingDatabaseKind(True)
            Case DatabaseKind.SqlServer
                Return Me.GetConnectionStringSql(0).DataSource.Length > 0
            Case DatabaseKind.MdbJet
                Return Me.GetConnectionStringMdb(0, True).DataSource.Length > 0
            Case DatabaseKind.MdbJetDouble
                Return Me.GetConnectionStringMdb(0, True).DataSource.Length > 0 AndAlso Me.GetConnectionStringMdb(1, True).DataSource.Length > 0
        End Select
        ' DatabaseKind.None, which parseKind returns for a missing or unreadable kind, ends here
        ' with False, as does any other kind not listed above.
        Return False
    End Function

    ''' <summary>データベースの種類</summary>
    ''' <param name="blnSetting">True:設定値そのもの False:使用中の接続先の種類(サブサーバ接続中はサブサーバの種類)</param>
    Public Function GetSettingDatabaseKind(ByVal blnSetting As Boolean) As DatabaseKind
        ' With blnSetting False and mMainSub equal to 1, the sub server's kind is returned instead
        ' of the value stored under DatabaseKind.
        If Not blnSetting AndAlso mMainSub = 1 Then Return Me.GetSettingSubServerDbKind()
        Return parseKind(getAppSetting(KEY_DATABASE_KIND))
    End Function

    Public Sub SaveSettingDatabaseKind(ByVal enmKind As DatabaseKind)
        saveAppSetting(KEY_DATABASE_KIND, enmKind.ToString())
    End Sub

    ''' <summary>MDBの接続文字列</summary>
    ''' <param name="intIndex">0:メインファイル 1:2つ目のファイル(MdbJetDouble)</param>
    ''' <param name="blnSetting">True:設定値そのもの False:使用中のファイル(HDDコピー、サブサーバのMDB)</param>
    Public Function GetConnectionStringMdb(ByVal intIndex As Integer, ByVal blnSetting As Boolean) As OleDb.OleDbConnectionStringBuilder
        ' Only index 0 with blnSetting False is redirected, and only when the sub server kind is
        ' MdbJet. The second file of MdbJetDouble always comes from MainMdb2.
        If intIndex = 0 AndAlso Not blnSetting AndAlso mMainSub = 1 AndAlso Me.GetSettingSubServerDbKind() = DatabaseKind.MdbJet Then
            ' Passing DatabaseKind.MdbJet selects the overload that takes the enum, so this call
            ' does not loop back into this method.
            Return Me.GetConnectionStringMdb(DatabaseKind.MdbJet, False)
        End If
        ' A missing entry gives an empty string, so the caller gets a builder whose DataSource is
        ' empty rather than an exception.
        Dim builder As New OleDb.OleDbConnectionStringBuilder(getConnectionString(If(intIndex = 1, CONNECTION_MAIN_MDB2, CONNECTION_MAIN_MDB)))
        ' Once Login has copied the main file to the HDD save folder, the copy is the file in use.
        If intIndex = 0 AndAlso Not blnSetting AndAlso Me.MainMdbHddPath.Length > 0 Then
            builder.DataSource = Me.MainMdbHddPath
        End If
        Return builder
    End Function

    ''' <summary>サブサーバのMDBの接続文字列(enmKind には DatabaseKind.MdbJet を渡す)</summary>
    Public Function GetConnectionStringMdb(ByVal enmKind As DatabaseKind, ByVal blnSetting As Boolean) As OleDb.OleDbConnectionStringBuilder
        ' Neither argument is read. The SubMdb entry is returned whatever kind or flag is passed,
        ' and the enum type only serves to pick this overload.
        Return New OleDb.OleDbConnectionStringBuilder(getConnectionString(CONNECTION_SUB_MDB))
    End Function

    Public Sub SaveConnectionStringMdb(ByVal intIndex As Integer, ByVal strPath As String, ByVal strPassword As String)
        ' Any index other than 1, not just 0, writes MainMdb. The OleDb provider name is stored
        ' with the entry.
        saveConnectionString(If(intIndex = 1, CONNECTION_MAIN_MDB2, CONNECTION_MAIN_MDB), buildConnectionStringMdb(strPath, strPassword), "System.Data.OleDb")
    End Sub

    ''' <summary>サブサーバのMDBの接続文字列を保存します(enmKind には DatabaseKind.MdbJet を渡す)</summary>
    Public Sub SaveConnectionStringMdb(ByVal enmKind As DatabaseKind, ByVal strPath As String, ByVal strPassword As String)
        saveConnectionString(CONNECTION_SUB_MDB, buildConnectionStringMdb(strPath, strPassword), "System.Data.OleDb")
    End Sub

    ''' <summary>MDBのパスワード(接続文字列から)</summary>
    Public Function GetMdbPassword(ByVal builder As OleDb.OleDbConnectionStringBuilder) As String
        Dim objValue As Object = Nothing
        ' Returns the empty string when the builder is Nothing, when it has no password key, or
        ' when the value is Nothing. This matches buildConnectionStringMdb, which leaves the key
        ' out for an empty password.
        If builder IsNot Nothing AndAlso builder.TryGetValue(JET_PASSWORD, objValue) AndAlso objValue IsNot Nothing Then
            Return objValue.ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>SQL Server の接続文字列</summary>
    ''' <param name="intIndex">0:メインサーバ -1:使用中のサーバ(サブサーバ接続中はサブサーバ)</param>
    Public Function GetConnectionStringSql(ByVal intIndex As Integer) As SqlClient.SqlConnectionStringBuilder
        ' Only -1 can redirect to SubSql, and only when mMainSub is 1. Index 0 and every other
        ' value return MainSql.
        If intIndex = -1 AndAlso mMainSub = 1 Then Return Me.GetConnectionStringSql(DatabaseKind.SqlServer)
        Return New SqlClient.SqlConnectionStringBuilder(getConnectionString(CONNECTION_MAIN_SQL))
    End Function

    ''' <summary>サブサーバの接続文字列(enmKind には DatabaseKind.SqlServer を渡す)</summary>
    Public Function GetConnectionStringSql(ByVal enmKind As DatabaseKind) As SqlClient.SqlConnectionStringBuilder
        Return New SqlClient.SqlConnectionStringBuilder(getConnectionString(CONNECTION_SUB_SQL))
    End Function

    ''' <param name="strServer">サーバー名(ポート指定は "サーバー名,ポート")</param>
    ''' <param name="intIndex">0:メインサーバ</param>
    Public Sub SaveConnectionStringSql(ByVal strServer As String, ByVal strCatalog As String, ByVal blnIntegratedSecurity As Boolean,
                                       ByVal strUserID As String, ByVal strPassword As String, ByVal intIndex As Integer)
        ' intIndex is not read, so this overload always writes MainSql.
        saveConnectionString(CONNECTION_MAIN_SQL, buildConnectionStringSql(strServer, strCatalog, blnIntegratedSecurity, strUserID, strPassword), "System.Data.SqlClient")
    End Sub

    ''' <summary>サブサーバの接続文字列を保存します(enmKind には DatabaseKind.SqlServer を渡す)</summary>
    Public Sub SaveConnectionStringSql(ByVal strServer As String, ByVal strCatalog As String, ByVal blnIntegratedSecurity As Boolean,
                                       ByVal strUserID As String, ByVal strPassword As String, ByVal enmKind As DatabaseKind)
        saveConnectionString(CONNECTION_SUB_SQL, buildConnectionStringSql(strServer, strCatalog, blnIntegratedSecurity, strUserID, strPassword), "System.Data.SqlClient")
    End Sub

    ''' <summary>サブサーバへ切り替える前に応答を確認するメインサーバのホスト名</summary>
    Public Function GetSettingServerName() As String
        If Me.GetSettingDatabaseKind(True) = DatabaseKind.SqlServer Then
            ' "host\instance,port" gives "host".
            Return Me.GetConnectionStringSql(0).DataSource.Split(","c, "\"c)(0).Trim()
        End If
        ' A shared file "\\host\share\x.mdb" gives "host"; a local file has no other machine.
        Dim strPath As String = Me.GetConnectionStringMdb(0, True).DataSource
        ' A local path such as "C:\data\x.mdb" does not start with "\\", so "localhost" is
        ' returned.
        If Not strPath.StartsWith("\\") Then Return "localhost"
        ' For "\\fs01\share\x.mdb", Substring(2) leaves "fs01\share\x.mdb" and the first segment
        ' is "fs01".
        Return strPath.Substring(2).Split("\"c)(0)
    End Function

    Public Function GetSettingMainMdbSavePath() As String
        ' Empty when the key is absent.
        Return getAppSetting(KEY_MAIN_MDB_SAVE_PATH)
    End Function

    Public Sub SaveSettingMainMdbSavePath(ByVal strPath As String)
        saveAppSetting(KEY_MAIN_MDB_SAVE_PATH, strPath)
    End Sub
#End Region

#Region "サブサーバ"
    Public Function GetSettingUseSubServer() As Boolean
        Dim blnUse As Boolean = False
        ' TryParse ignores case, so "true" and "True" both read as True. A missing or unreadable
        ' value leaves blnUse at False.
        Boolean.TryParse(getAppSetting(KEY_USE_SUB_SERVER), blnUse)
        Return blnUse
    End Function

    Public Sub SaveSettingUseSubServer(ByVal blnUse As Boolean)
        ' Boolean.ToString writes "True" or "False", which GetSettingUseSubServer reads back.
        saveAppSetting(KEY_USE_SUB_SERVER, blnUse.ToString())
    End Sub

    ''' <summary>サブサーバへ切り替える際のパスワード</summary>
    Public Function GetSettingSwitchingSubPWD() As String
        Return getAppSetting(KEY_SWITCHING_SUB_PWD)
    End Function

    Public Sub SaveSettingSwitchingSubPWD(ByVal strPassword As String)
        saveAppSetting(KEY_SWITCHING_SUB_PWD, strPassword)
    End Sub

    ''' <summary>サブサーバ接続中に表示する文字列</summary>
    Public Function GetSettingSubConnectingShowing() As String
        Return getAppSetting(KEY_SUB_CONNECTING_SHOWING)
    End Function

    Public Sub SaveSettingSubConnectingShowing(ByVal strText As String)
        saveAppSetting(KEY_SUB_CONNECTING_SHOWING, strText)
    End Sub

    ''' <summary>サブサーバのデータベースの種類(MdbJet または SqlServer)</summary>
    Public Function GetSettingSubServerDbKind() As DatabaseKind
        ' An absent key parses to None. With mMainSub at 1, GetSettingDatabaseKind(False) then
        ' returns None.
        Return parseKind(getAppSetting(KEY_SUB_SERVER_DB_KIND))
    End Function

    Public Sub SaveSettingSubServerDbKind(ByVal enmKind As DatabaseKind)
        saveAppSetting(KEY_SUB_SERVER_DB_KIND, enmKind.ToString())
    End Sub
#End Region

#Region "アプリケーション設定"
    ''' <summary>appSettings の値を取得します</summary>
    ''' <returns>キーがあれば True(なければ strValue は空文字)</returns>
    Public Function GetAppSettings(ByVal strKey As String, ByRef strValue As String) As Boolean
        ' Unlike getAppSetting, the result lets callers tell an absent key from a key whose value
        ' is empty.
        Dim setting As Configuration.KeyValueConfigurationElement = openConfig().AppSettings.Settings(strKey)
        strValue = If(setting Is Nothing, String.Empty, setting.Value)
        Return setting IsNot Nothing
    End Function

    Public Sub SaveAppSettings(ByVal strKey As String, ByVal strValue As String)
        saveAppSetting(strKey, strValue)
    End Sub

    Private Shared Function getAppSetting(ByVal strKey As String) As String
        ' openConfig reads the file on each call, so a value saved just before is seen here.
        Dim setting As Configuration.KeyValueConfigurationElement = openConfig().AppSettings.Settings(strKey)
        Return If(setting Is Nothing, String.Empty, setting.Value)
    End Function

    Private Shared Sub saveAppSetting(ByVal strKey As String, ByVal strValue As String)
        Dim config As Configuration.Configuration = openConfig()
        With config.AppSettings.Settings
            ' An existing key is updated in place, and a new one is added, so each key holds one
            ' entry.
            If .Item(strKey) Is Nothing Then
                .Add(strKey, strValue)
            Else
                .Item(strKey).Value = strValue
            End If
        End With
        ' Modified mode writes only what changed. RefreshSection lets the next read through
        ' ConfigurationManager.AppSettings load the new value.
        config.Save(Configuration.ConfigurationSaveMode.Modified)
        Configuration.ConfigurationManager.RefreshSection("appSettings")
    End Sub

    ''' <summary>The config file that ConfigurationManager reads (the exe's own, Mirenia.exe.config), read afresh:
    ''' Mono's RefreshSection does not drop what ConfigurationManager has cached.</summary>
    Private Shared Function openConfig() As Configuration.Configuration
        ' The path is the current AppDomain's configuration file, the same file
        ' ConfigurationManager uses, so both read and write one file.
        Dim map As New Configuration.ExeConfigurationFileMap() With {.ExeConfigFilename = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}
        Return Configuration.ConfigurationManager.OpenMappedExeConfiguration(map, Configuration.ConfigurationUserLevel.None)
    End Function

    Private Shared Function getConnectionString(ByVal strName As String) As String
        ' A missing name gives an empty string rather than Nothing, so callers can build a builder
        ' from it without a check.
        Dim setting As Configuration.ConnectionStringSettings = openConfig().ConnectionStrings.ConnectionStrings(strName)
        Return If(setting Is Nothing, String.Empty, setting.ConnectionString)
    End Function

    Private Shared Sub saveConnectionString(ByVal strName As String, ByVal strValue As String, ByVal strProvider As String)
        Dim config As Configuration.Configuration = openConfig()
        With config.ConnectionStrings.ConnectionStrings
            ' The entry is removed and re-added whole, so its provider name is replaced along with
            ' the connection string.
            .Remove(strName)
            .Add(New Configuration.ConnectionStringSettings(strName, strValue, strProvider))
        End With
        ' As with appSettings, the file is saved first and the section refreshed after, so
        ' ConfigurationManager readers pick up the new string.
        config.Save(Configuration.ConfigurationSaveMode.Modified)
        Configuration.ConfigurationManager.RefreshSection("connectionStrings")
    End Sub

    Private Shared Function buildConnectionStringMdb(ByVal strPath As String, ByVal strPassword As String) As String
        Dim builder As New OleDb.OleDbConnectionStringBuilder()
        builder.Provider = JET_PROVIDER
        ' A Nothing path becomes an empty DataSource, which IsSetting treats as not set.
        builder.DataSource = If(strPath, String.Empty)
        ' The password key is only added when a password is given, so an empty password leaves no
        ' key in the string.
        If Not String.IsNullOrEmpty(strPassword) Then builder(JET_PASSWORD) = strPassword
        Return builder.ConnectionString
    End Function

    Private Shared Function buildConnectionStringSql(ByVal strServer As String, ByVal strCatalog As String, ByVal blnIntegratedSecurity As Boolean,
                                                     ByVal strUserID As String, ByVal strPassword As String) As String
        Dim builder As New SqlClient.SqlConnectionStringBuilder()
        builder.DataSource = If(strServer, String.Empty)
        builder.InitialCatalog = If(strCatalog, String.Empty)
        builder.IntegratedSecurity = blnIntegratedSecurity
        ' The login is kept with Windows authentication too, so the settings form shows it again.
        builder.UserID = If(strUserID, String.Empty)
        ' A Nothing user or password is stored as empty.
        builder.Password = If(strPassword, String.Empty)
        Return builder.ConnectionString
    End Function

    Private Shared Function parseKind(ByVal strValue As String) As DatabaseKind
        Dim enmKind As DatabaseKind
        ' The text is compared as written by SaveSetting…Kind through ToString, such as
        ' "SqlServer". This TryParse overload is case-sensitive, so "sqlserver" gives None.
        If [Enum].TryParse(strValue, enmKind) Then Return enmKind
        Return DatabaseKind.None
    End Function
#End Region

End Class
