#Region "Comments"
' オブジェクト：連携_ACT期日前_tormedex
#End Region

#Region "Imports"

Imports VB = Microsoft.VisualBasic


Imports System.Data.SqlClient

#End Region

Partial Public Class 上流連携_ACT期日前S連携
    Inherits 上流連携_Basis


#Region "変数領域"

#End Region

#Region "■□■□■□ FORM event □■□■□■"

#Region "キー制御"
    ''' <summary>
    ''' Holds the private types and the connection-settings event handlers for this form. Key
    ''' handlers show or mask the password. Radio and text handlers enable or grey out the SQL login
    ''' fields, and set mFlagEdit whenever a connection setting changes. CDbRead opens the Database
    ''' connection and creates a command. てラビットDB takes a command and reuses it to build and run
    ''' every write to the 施設情報, 投票区情報, 開票区情報, 受付場所情報 and tormedex tables. DbReadEnd closes that
    ''' connection and disposes the command, so it must come after the last statement.
    ''' </summary>
    Private Sub 上流連携_ACT期日前S連携_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'パスワード表示
        If e.Control AndAlso e.Shift Then
            ' Holding Ctrl and Shift together unmasks the password box; KeyUp masks it again as
            ' soon as either modifier is no longer held.
            SetUsePasswordChar(False)  'False
        End If

    End Sub
    '↓キーが離される終了時
    Private Sub 上流連携_ACT期日前S連携_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        'パスワード表示
        If e.Control = False Or e.Shift = False Then
            SetUsePasswordChar(True)
        End If

    End Sub

    ''' <summary>
    ''' The one place masking is switched: True shows system password characters, False shows the
    ''' typed text.
    ''' </summary>
    Private Sub SetUsePasswordChar(ByVal pUse As Boolean)
        TxtSqlPassword.UseSystemPasswordChar = pUse
    End Sub
#End Region

    ''' <summary>
    ''' The user ID and password boxes are enabled only for SQL Server login. Disabled boxes take
    ''' their parent's back color so they read as inactive, and enabled ones copy TxtSqlServer's
    ''' color so they match the other inputs.
    ''' </summary>
    Private Sub RdoSqlLoginServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoSqlLoginServer.CheckedChanged

        If RdoSqlLoginServer.Checked Then
            TxtSqlUserID.Enabled = True
            TxtSqlPassword.Enabled = True
            TxtSqlUserID.BackColor = TxtSqlServer.BackColor
            TxtSqlPassword.BackColor = TxtSqlServer.BackColor
        Else
            TxtSqlUserID.Enabled = False
            TxtSqlPassword.Enabled = False
            TxtSqlUserID.BackColor = TxtSqlUserID.Parent.BackColor
            TxtSqlPassword.BackColor = TxtSqlPassword.Parent.BackColor
        End If

        ' Switching login mode counts as an edit, the same as typing in any connection field.
        mFlagEdit = True

    End Sub

    ''' <summary>
    ''' Keeps the port box's color in step with its Enabled state, whichever code toggles it.
    ''' </summary>
    Private Sub TxtSqlPort_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSqlPort.EnabledChanged

        If TxtSqlPort.Enabled Then
            TxtSqlPort.BackColor = TxtSqlServer.BackColor
        Else
            TxtSqlPort.BackColor = GrpSql.BackColor
        End If

    End Sub

    ''' <summary>
    ''' TextChanged also fires when code assigns Text, so filling these five boxes from code sets
    ''' mFlagEdit as well.
    ''' </summary>
    Private Sub TextInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSqlPassword.TextChanged, TxtSqlUserID.TextChanged, TxtSqlCatalog.TextChanged, TxtSqlPort.TextChanged, TxtSqlServer.TextChanged
        mFlagEdit = True
    End Sub

#End Region

    ''' <summary>
    ''' Four counters for one run; 累積 holds a second set of the same four counts as a separate
    ''' structure.
    ''' </summary>
    Private Structure st処理件数
        Public 読込 As Integer
        Public 正常登録 As Integer
        Public 論理エラー As Integer
        Public 登録エラー As Integer
        Public 累積 As st累積処理件数

        ''' <summary>
        ''' Resets only the four direct counters; 累積 is left as it is, so its counts survive a
        ''' clear.
        ''' </summary>
        Friend Sub クリア()
            読込 = 0
            正常登録 = 0
            論理エラー = 0
            登録エラー = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One tormedex row. c_id selects the group, and c_key and c_skey narrow down to a row within it.
    ''' </summary>
    Private Structure stTormedex
        Public c_id As String
        Public c_key As String
        Public c_skey As String
        Public c_data As String
        Public c_wk As String
        Public c_swk As String
        Public c_ad As String
        Public c_seki As String
        Public c_scd As String
        Public c_ad1 As String
        Public c_ad2 As String

        ''' <summary>
        ''' Fixes the group id, then gives every other field initVal, so New("10") yields empty
        ''' strings rather than Nothing in each column.
        ''' </summary>
        Friend Sub New(ByVal id As String, Optional ByVal initVal As String = "")
            c_id = id
            Init(initVal)
        End Sub

        ''' <summary>
        ''' Leaves c_id alone, so one value can be reset and reused for several rows of the same
        ''' group. With the default argument every field becomes an empty string, which later goes
        ''' into SQL as '' rather than NULL.
        ''' </summary>
        Friend Sub Init(Optional ByVal initVal As String = "")
            c_key = initVal
            c_skey = initVal
            c_data = initVal
            c_wk = initVal
            c_swk = initVal
            c_ad = initVal
            c_seki = initVal
            c_scd = initVal
            c_ad1 = initVal
            c_ad2 = initVal
        End Sub
    End Structure

    ''' <summary>
    ''' Holds one command on the given Database's connection. Call DbReadStart or DbReadStart2 first
    ''' and DbReadEnd last, since DbReadEnd closes the connection and disposes the stored command.
    ''' </summary>
    Private Class CDbRead
        Private mDbAct As Database = Nothing
        Private mcmdDb As System.Data.Common.DbCommand = Nothing

        ''' <summary>
        ''' Opens the connection and stores a new command on it so DbReadEnd can dispose it later;
        ''' the caller sets CommandText.
        ''' </summary>
        Friend Function DbReadStart2() As System.Data.Common.DbCommand
            mDbAct.OpenConnection(False)
            mcmdDb = mDbAct.GetConnection().CreateCommand()
            Return mcmdDb
        End Function

        ''' <summary>
        ''' Runs strSql as a query and returns the open reader, which needs the connection until
        ''' DbReadEnd closes it.
        ''' </summary>
        Friend Function DbReadStart(ByVal strSql As String) As System.Data.Common.DbDataReader
            mcmdDb = DbReadStart2()
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteReader()
        End Function

        ''' <summary>
        ''' Closes the connection before disposing the command and always returns True; when no
        ''' command was created, disposal is simply skipped.
        ''' </summary>
        Friend Function DbReadEnd() As Boolean
            mDbAct.CloseConnection(False)
            If mcmdDb IsNot Nothing Then
                mcmdDb.Dispose()
                mcmdDb = Nothing
            End If
            Return True
        End Function

        Public Sub New(ByVal DbAct As Database)
            mDbAct = DbAct
        End Sub
    End Class

    ''' <summary>
    ''' Each method overwrites CommandText on the command passed in and returns the affected-row
    ''' count from ExecuteNonQuery, so statements run one at a time on that shared command.
    ''' </summary>
    Private Class てラビットDB
        Private mSql As String = Nothing
        Private mcmdDb As System.Data.Common.DbCommand = Nothing

        Public Sub New(ByRef cmdDb As System.Data.Common.DbCommand)
            mcmdDb = cmdDb
        End Sub

        ''' <summary>
        ''' Reads back the last statement assigned, so after a failed execute it holds the SQL that
        ''' failed.
        ''' </summary>
        Friend ReadOnly Property 実行SQL() As String
            Get
                Return mcmdDb.CommandText
            End Get
        End Property

        ''' <summary>
        ''' The five contact columns get '', 指定施設 gets '0' and 検索時背景色 gets NULL. UpdateTime uses the
        ''' server's current-time expression instead of a client value.
        ''' </summary>
        Friend Function 施設情報登録(ByVal str施設コード As String, ByVal str施設名 As String, ByVal str開票区コード As String) As Integer
            Dim strSql As String = "INSERT INTO 施設情報"
            strSql &= " (施設コード, 施設名, 投票所名, 開設時間帯, 住所, 電話番号, FAX番号, 開票区コード, 指定施設, 検索時背景色, UpdateTime, UpdateUser)"
            strSql &= " VALUES ("
            strSql &= " " & GetSqlStringValue(str施設コード)
            strSql &= "," & GetSqlStringValue(str施設名)
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= "," & GetSqlStringValue(str開票区コード)
            strSql &= ", '0'"
            strSql &= ", NULL"
            strSql &= "," & AppGlobal.DB.GetServerNowSql()
            strSql &= "," & GetSqlStringValue(AppGlobal.User.UserID)
            strSql &= ");"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' No WHERE clause, so every row of the table is removed.
        ''' </summary>
        Friend Function 投票区情報削除() As Integer
            Dim strSql As String = "DELETE FROM 投票区情報"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' Same column pattern as 施設情報登録, written to 投票区情報 with 指定投票区 set to '0'.
        ''' </summary>
        Friend Function 投票区情報登録(ByVal str投票区コード As String, ByVal str投票区名 As String, ByVal str開票区コード As String) As Integer
            Dim strSql As String = "INSERT INTO 投票区情報"
            strSql &= " (投票区コード, 投票区名, 投票所名, 開設時間帯, 住所, 電話番号, FAX番号, 開票区コード, 指定投票区, 検索時背景色, UpdateTime, UpdateUser)"
            strSql &= " VALUES ("
            strSql &= " " & GetSqlStringValue(str投票区コード)
            strSql &= "," & GetSqlStringValue(str投票区名)
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= ", ''"
            strSql &= "," & GetSqlStringValue(str開票区コード)
            strSql &= ", '0'"
            strSql &= ", NULL"
            strSql &= "," & AppGlobal.DB.GetServerNowSql()
            strSql &= "," & GetSqlStringValue(AppGlobal.User.UserID)
            strSql &= ");"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' Also removes every row.
        ''' </summary>
        Friend Function 開票区情報削除() As Integer
            Dim strSql As String = "DELETE FROM 開票区情報"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' 開票区略称 is the first three characters of the name, so 'ABCDE' gives 'ABC'. VB.Left returns
        ''' the whole string when it is shorter, so a two-character name is stored unchanged in both
        ''' columns.
        ''' </summary>
        Friend Function 開票区情報登録(ByVal str開票区コード As String, ByVal str開票区名 As String) As Integer
            Dim strSql As String = "INSERT INTO 開票区情報"
            strSql &= " (開票区コード, 開票区名, 開票区略称, PDFPath, 検索時背景色, UpdateTime, UpdateUser)"
            strSql &= " VALUES ("
            strSql &= " " & GetSqlStringValue(str開票区コード)
            strSql &= "," & GetSqlStringValue(str開票区名)
            strSql &= ", " & GetSqlStringValue(VB.Left(str開票区名, 3))
            strSql &= ", ''"
            strSql &= ", NULL"
            strSql &= "," & AppGlobal.DB.GetServerNowSql()
            strSql &= "," & GetSqlStringValue(AppGlobal.User.UserID)
            strSql &= ");"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' Also removes every row.
        ''' </summary>
        Friend Function 受付場所情報削除() As Integer
            Dim strSql As String = "DELETE FROM 受付場所情報"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' 背景色 stays NULL, with the same update stamp as the other inserts.
        ''' </summary>
        Friend Function 受付場所情報登録(ByVal strコード As String, ByVal str名称 As String) As Integer
            Dim strSql As String = "INSERT INTO 受付場所情報"
            strSql &= " (受付場所コード, 受付場所名, 背景色, UpdateTime, UpdateUser)"
            strSql &= " VALUES ("
            strSql &= " " & GetSqlStringValue(strコード)
            strSql &= "," & GetSqlStringValue(str名称)
            strSql &= ", NULL"
            strSql &= "," & AppGlobal.DB.GetServerNowSql()
            strSql &= "," & GetSqlStringValue(AppGlobal.User.UserID)
            strSql &= ");"
            mcmdDb.CommandText = strSql
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' The four sencom methods differ only in which SQL builder they call.
        ''' </summary>
        Friend Function sencom削除(ByRef objTormedex As stTormedex) As Integer
            mcmdDb.CommandText = Sql_sencom削除(objTormedex)
            Return mcmdDb.ExecuteNonQuery()
        End Function

        Friend Function sencom更新(ByRef objTormedex As stTormedex) As Integer
            mcmdDb.CommandText = Sql_sencom更新(objTormedex)
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' Returns 0 when no '00' row exists for this c_id, because the statement only updates and
        ''' never inserts one.
        ''' </summary>
        Friend Function sencom桁数更新(ByRef objTormedex As stTormedex) As Integer
            mcmdDb.CommandText = Sql_sencom桁数更新(objTormedex)
            Return mcmdDb.ExecuteNonQuery()
        End Function

        Friend Function sencom登録(ByRef objTormedex As stTormedex) As Integer
            mcmdDb.CommandText = Sql_sencom登録(objTormedex)
            Return mcmdDb.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' c_skey narrows the delete only when c_key is also set. With c_id '10', c_key '' and
        ''' c_skey '3', the whole '10' group is deleted, because the c_skey test sits inside the
        ''' c_key check.
        ''' </summary>
        Private Function Sql_sencom削除(ByRef objTormedex As stTormedex) As String
            Dim strSql As String = "DELETE FROM tormedex"
            strSql &= " WHERE c_id = " & GetSqlStringValue(objTormedex.c_id)
            If Not String.IsNullOrEmpty(objTormedex.c_key) Then
                strSql &= " AND c_key = " & GetSqlStringValue(objTormedex.c_key)
                If Not String.IsNullOrEmpty(objTormedex.c_skey) Then
                    strSql &= " AND c_skey = " & GetSqlStringValue(objTormedex.c_skey)
                End If
            End If
            Return strSql
        End Function

        ''' <summary>
        ''' Writes only c_data, with the same narrowing as the delete, so an empty c_key updates
        ''' every row in the c_id group.
        ''' </summary>
        Private Function Sql_sencom更新(ByRef objTormedex As stTormedex) As String
            Dim strSql As String = "UPDATE tormedex SET"
            strSql &= " c_data = " & GetSqlStringValue(objTormedex.c_data)
            strSql &= " WHERE c_id = " & GetSqlStringValue(objTormedex.c_id)
            If Not String.IsNullOrEmpty(objTormedex.c_key) Then
                strSql &= " AND c_key = " & GetSqlStringValue(objTormedex.c_key)
                If Not String.IsNullOrEmpty(objTormedex.c_skey) Then
                    strSql &= " AND c_skey = " & GetSqlStringValue(objTormedex.c_skey)
                End If
            End If
            Return strSql
        End Function

        ''' <summary>
        ''' Targets the row under c_id '00' whose c_key equals this record's c_id and whose c_skey
        ''' is '0'. Only c_ad is taken from objTormedex.
        ''' </summary>
        Private Function Sql_sencom桁数更新(ByRef objTormedex As stTormedex) As String
            Dim strSql As String = "UPDATE tormedex SET"
            strSql &= " c_ad = " & GetSqlStringValue(objTormedex.c_ad)
            strSql &= " WHERE c_id = '00'"
            strSql &= " AND c_key = " & GetSqlStringValue(objTormedex.c_id)
            strSql &= " AND c_skey = '0'"
            Return strSql
        End Function

        ''' <summary>
        ''' Writes all eleven columns. Any field left Nothing, as in a structure never passed
        ''' through New or Init, becomes NULL, while fields set by Init("") become ''.
        ''' </summary>
        Private Function Sql_sencom登録(ByRef objTormedex As stTormedex) As String
            Dim strSql As String = "INSERT INTO tormedex"
            strSql &= " (c_id, c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki, c_scd, c_ad1, c_ad2)"
            strSql &= " VALUES ("
            strSql &= " " & GetSqlStringValue(objTormedex.c_id)
            strSql &= "," & GetSqlStringValue(objTormedex.c_key)
            strSql &= "," & GetSqlStringValue(objTormedex.c_skey)
            strSql &= "," & GetSqlStringValue(objTormedex.c_data)
            strSql &= "," & GetSqlStringValue(objTormedex.c_wk)
            strSql &= "," & GetSqlStringValue(objTormedex.c_swk)
            strSql &= "," & GetSqlStringValue(objTormedex.c_ad)
            strSql &= "," & GetSqlStringValue(objTormedex.c_seki)
            strSql &= "," & GetSqlStringValue(objTormedex.c_scd)
            strSql &= "," & GetSqlStringValue(objTormedex.c_ad1)
            strSql &= "," & GetSqlStringValue(objTormedex.c_ad2)
            strSql &= ")"
            Return strSql
        End Function

        ''' <summary>
        ''' Nothing becomes the bare word NULL. Otherwise each quote is doubled and the text is
        ''' wrapped in quotes, so ab'c becomes 'ab''c' and an empty string becomes ''.
        ''' </summary>
        Private Function GetSqlStringValue(ByVal strWord As String) As String
            If strWord Is Nothing Then
                Return "NULL"
            End If
            If strWord.IndexOf("'"c) >= 0 Then
                strWord = strWord.Replace("'", "''")
            End If
            Return "'" & strWord & "'"
        End Function
    End Class

    Private Enum enm画面状態 As Integer
        接続情報変更 = 0
        接続確認中 = 1
        接続確認済み = 2
    End Enum

    Private Structure stM_選挙名
        Public 選挙コード As Integer
        Public 選挙種別 As String
        Public 選挙正式名称 As String
        Public 選挙名 As String
        Public 選挙略名 As String
        Public 投票日 As DateTime
        Public 基準日 As DateTime
        Public 告示日 As DateTime
        Public 選挙種別情報 As st選挙種別情報
        Public 期日前投票期間 As Integer
        Public 在外投票可能日 As Integer
        Public 交付可能日 As Integer
        Public 投票可能年齢 As Integer
        Public 執行日ID As Integer
        Public 執行日ID名 As String
    End Structure

    Private Structure stエラー情報
        Public Isエラー As Boolean
        Public strメッセージ As String
        Public objException As System.Exception
        Public strエラーSql As String
    End Structure

    Private Structure st接続情報
        Public IsValid As Boolean
        Public SqlServer As String
        Public Port As Integer
        Public SqlCatalog As String
        Public SqlLoginWindows As Boolean
        Public SqlUserID As String
        Public SqlPassword As String
    End Structure

    Private Structure st累積処理件数
        Public 読込 As Integer
        Public 正常登録 As Integer
        Public 論理エラー As Integer
        Public 登録エラー As Integer
    End Structure

    Private Structure st論理エラー情報
        Public Isエラー As Boolean
        Public strメッセージ As String
        Public strエラーSql As String
    End Structure

    Private Structure st選挙種別情報
        Public 選挙種別 As String
        Public 選挙名称 As String
        Public 選挙短縮名 As String
        Public 選挙略称 As String
        Public 公示日逆算値 As Integer
        Public 名簿区分 As String
    End Structure

    ''' <summary>
    ''' The explicit 0 and 1 keep each member's integer value fixed even if the members are
    ''' reordered.
    ''' </summary>
    Private Enum 設定値_ログイン方法 As Integer
        Windows認証 = 0
        SQLServer認証 = 1
    End Enum

    ''' <summary>
    ''' The values 1, 2 and 5 leave gaps, so CType of 3 or 4 gives an unnamed value that matches
    ''' none of these members.
    ''' </summary>
    Private Enum 選挙人属性enum As Integer
        一般 = 1
        船員 = 2
        南極 = 5
    End Enum

End Class
