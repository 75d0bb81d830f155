''' <summary>
''' データベース管理クラス(SQL文字列・スキーマ)
''' </summary>
''' <remarks>The SQL text is written in the dialect of the connected kind: Jet unless SqlServer.</remarks>
Partial Public Class Database

    ''' <summary>
    ''' Views that Login creates on SQL Server only. Where no such table or view exists (Jet), the
    ''' same select is put in its place.
    ''' </summary>
    Private Shared ReadOnly mViewSql As New Dictionary(Of String, String) From {
        {"速報集計時刻当日マスタ", "SELECT * FROM 汎用マスタ WHERE ([ID] = 'TIM20')"}}

    ''' <summary>
    ''' Every dialect choice in this file reads the kind through this property, so the SQL text
    ''' follows whatever CreatConnection set last; with no connection (None) it is False and Jet
    ''' text is produced.
    ''' </summary>
    Private ReadOnly Property isSqlServer() As Boolean
        Get
            Return mKind = DatabaseKind.SqlServer
        End Get
    End Property

#Region "SQL文字列"
    ''' <summary>サーバーの現在日時</summary>
    Public Function GetServerNowSql() As String
        Return Me.GetServerNowSql(mKind)
    End Function

    ''' <summary>
    ''' The kind is a parameter so text can be built for a kind other than the one connected; None,
    ''' MdbJet and MdbJetDouble all give Jet's Now().
    ''' </summary>
    Public Function GetServerNowSql(ByVal enmKind As DatabaseKind) As String
        Return If(enmKind = DatabaseKind.SqlServer, "GETDATE()", "Now()")
    End Function

    ''' <summary>サーバーの現在日付(時刻なし)</summary>
    Public Function GetServerDateSql() As String
        ' Style 111 turns the current time into yyyy/mm/dd text, which drops the time; converting
        ' that back to datetime gives midnight today, matching Jet's Date().
        Return If(Me.isSqlServer, "CONVERT(datetime, CONVERT(varchar, GETDATE(), 111))", "Date()")
    End Function

    ''' <summary>日時の値(DateTime.MinValue は NULL)</summary>
    Public Function GetSqlDateTimeValue(ByVal datValue As DateTime) As String
        Return Me.GetSqlDateTimeValue(datValue, Me.isSqlServer)
    End Function

    ''' <param name="blnSqlServer">True:SQL Server の書式('…') False:Jet の書式(#…#)</param>
    Public Function GetSqlDateTimeValue(ByVal datValue As DateTime, ByVal blnSqlServer As Boolean) As String
        ' DateTime.MinValue stands for "no value", so it becomes the NULL keyword instead of a
        ' literal.
        If datValue = DateTime.MinValue Then Return "NULL"
        Return sqlDateLiteral(datValue, "yyyy/MM/dd HH:mm:ss", blnSqlServer)
    End Function

    ''' <summary>日付の値</summary>
    ''' <param name="blnMinValueNull">True:DateTime.MinValue を NULL にする</param>
    Public Function GetSqlDayValue(ByVal datValue As DateTime, Optional ByVal blnMinValueNull As Boolean = True) As String
        ' Unlike GetSqlDateTimeValue, the caller can turn the NULL mapping off; then MinValue is
        ' written as a literal in the yyyy/MM/dd format.
        If blnMinValueNull AndAlso datValue = DateTime.MinValue Then Return "NULL"
        Return sqlDateLiteral(datValue, "yyyy/MM/dd", Me.isSqlServer)
    End Function

    ''' <summary>時刻の値</summary>
    ''' <param name="blnOnlyTime">True:時刻のみ(SQL Server は CONVERT(…, 108) と比べる文字列) False:日時</param>
    Public Function GetSqlTimeValue(ByVal datValue As DateTime, Optional ByVal blnOnlyTime As Boolean = False) As String
        ' With blnOnlyTime False the date is kept and MinValue becomes NULL; with True no NULL
        ' check is made, so MinValue yields a midnight 00:00:00 literal.
        If Not blnOnlyTime Then Return Me.GetSqlDateTimeValue(datValue)
        Return sqlDateLiteral(datValue, "HH:mm:ss", Me.isSqlServer)
    End Function

    Private Shared Function sqlDateLiteral(ByVal datValue As DateTime, ByVal strFormat As String, ByVal blnSqlServer As Boolean) As String
        ' The invariant culture keeps "/" and ":" whatever the regional settings are.
        Dim strValue As String = datValue.ToString(strFormat, Globalization.CultureInfo.InvariantCulture)
        ' The text is the same for both kinds; only the delimiters differ, # for a Jet date
        ' literal and single quotes for a SQL Server string that the server converts.
        Return If(blnSqlServer, "'" & strValue & "'", "#" & strValue & "#")
    End Function

    ''' <summary>文字列の値(Nothing は NULL)</summary>
    ''' <param name="blnUnicode">True:SQL Server では N'…'</param>
    Public Function GetSqlString(ByVal strValue As String, ByVal blnUnicode As Boolean) As String
        ' Only Nothing becomes NULL; an empty string becomes the literal ''.
        If strValue Is Nothing Then Return "NULL"
        ' Doubling single quotes keeps the value inside one literal: it's becomes 'it''s'.
        Dim strQuoted As String = "'" & strValue.Replace("'", "''") & "'"
        ' Jet has no N'…' form, so blnUnicode has no effect there.
        Return If(blnUnicode AndAlso Me.isSqlServer, "N" & strQuoted, strQuoted)
    End Function

    Public Function GetUpperSql(ByVal strExpression As String) As String
        Return If(Me.isSqlServer, "UPPER(", "UCase(") & strExpression & ")"
    End Function

    ''' <summary>strValue が NULL のとき strDefault</summary>
    Public Function QueryCoalesce(ByVal strValue As String, ByVal strDefault As String) As String
        If Me.isSqlServer Then Return "ISNULL(" & strValue & ", " & strDefault & ")"
        ' The IIf form writes strValue twice, so it must be an expression that can be repeated;
        ' QueryCoalesce("[A]", "0") gives IIf(IsNull([A]), 0, [A]) on Jet and ISNULL([A], 0) on
        ' SQL Server.
        Return "IIf(IsNull(" & strValue & "), " & strDefault & ", " & strValue & ")"
    End Function

    ''' <summary>条件と値の組(条件1, 値1, 条件2, 値2 …)から、最初に成り立つ条件の値(なければ NULL)</summary>
    Public Function QueryCaseWhen(ParamArray cond_value As String()) As String
        ' QueryCaseWhen("[X]=1", "'a'", "[X]=2", "'b'") gives CASE WHEN [X]=1 THEN 'a' WHEN [X]=2
        ' THEN 'b' END on SQL Server and Switch([X]=1, 'a', [X]=2, 'b') on Jet.
        Dim strResult As String = If(Me.isSqlServer, "CASE", "Switch(")
        ' The loop stops at Length - 2, so an odd last argument has no partner and is left out.
        For intPos As Integer = 0 To cond_value.Length - 2 Step 2
            If Me.isSqlServer Then
                strResult &= " WHEN " & cond_value(intPos) & " THEN " & cond_value(intPos + 1)
            Else
                strResult &= If(intPos = 0, "", ", ") & cond_value(intPos) & ", " & cond_value(intPos + 1)
            End If
        Next
        Return strResult & If(Me.isSqlServer, " END", ")")
    End Function

    ''' <summary>
    ''' 接続中のデータベースのテーブルを、別の MDB への接続から参照する名前( [接続情報].[テーブル] )
    ''' </summary>
    ''' <remarks>Begins with a space: callers append it straight after "FROM".</remarks>
    Public Function ConcatDatabaseName(ByVal strTableName As String) As String
        Dim strSource As String
        If Me.isSqlServer Then
            ' -1 is the same argument CreatConnection uses for SQL Server, so the ODBC text points
            ' at the server and catalog of the current connection.
            Dim sqlBuilder As SqlClient.SqlConnectionStringBuilder = Me.GetConnectionStringSql(-1)
            strSource = "ODBC;Driver={SQL Server};Server=" & sqlBuilder.DataSource & ";Database=" & sqlBuilder.InitialCatalog & ";"
            ' With Windows login no credentials are written; otherwise the user ID and password go
            ' into the SQL text itself.
            If sqlBuilder.IntegratedSecurity Then
                strSource &= "Trusted_Connection=Yes;"
            Else
                strSource &= "UID=" & sqlBuilder.UserID & ";PWD=" & sqlBuilder.Password & ";"
            End If
        Else
            ' Position 0 of the live databases: on MdbJetDouble in AliveSub state this is the
            ' second file.
            Dim mdbBuilder As OleDb.OleDbConnectionStringBuilder = Me.GetConnectionStringMdb(Me.GetAliveIndex(0), False)
            Dim strPassword As String = Me.GetMdbPassword(mdbBuilder)
            ' PWD is appended only when the file has a password, giving just ;DATABASE=path
            ' otherwise.
            strSource = ";DATABASE=" & mdbBuilder.DataSource & If(strPassword.Length > 0, ";PWD=" & strPassword, "")
        End If
        ' Table T in an mdb without password gives " [;DATABASE=path].[T]", which Jet reads as a
        ' table in an external source.
        Return " [" & strSource & "].[" & strTableName & "]"
    End Function

    ''' <summary>プログラムが作成するビューを、FROM に置ける副問合せにして返します(それ以外の名前はそのまま)</summary>
    Public Function FromViewToSQL(ByVal strViewName As String) As String
        Dim strSelect As String = Nothing
        ' Names not in mViewSql, real tables included, come back unchanged and unbracketed.
        If Not mViewSql.TryGetValue(strViewName, strSelect) Then Return strViewName
        ' The alias keeps the view's name, so columns qualified with it still resolve against the
        ' subquery.
        Return "(" & strSelect & ") AS [" & strViewName & "]"
    End Function
#End Region

#Region "スキーマ"
    ''' <summary>テーブルまたはビューがあるか</summary>
    Public Function HasTable(ByVal strTableName As String) As Boolean
        Return Me.HasTable(New String() {strTableName})(0)
    End Function

    ''' <summary>テーブルまたはビューがあるか(名前ごと、同じ順)</summary>
    Public Function HasTable(ByVal strTableNames As String()) As Boolean()
        ' One schema read serves every name; a Nothing table filter lists all tables and views.
        Dim datTables As DataTable = Me.getSchemaTable("TABLES", Nothing)
        ' Matching is case-insensitive, and the result keeps the order and duplicates of the
        ' input.
        Return strTableNames.Select(Function(n) containsName(datTables, "TABLE_NAME", n)).ToArray()
    End Function

    ''' <summary>その名前で読み出せるテーブル(ビュー・クエリを含む)があるか。エラーは False</summary>
    Public Function IsTable(ByVal strTableName As String) As Boolean
        Try
            ' Unlike HasTable, a real select is run, so any failure, whether missing table, no
            ' permission or lost connection, reads as False; TOP 1 keeps the read small.
            Me.GetDataTable("SELECT TOP 1 * FROM [" & strTableName & "];").Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function HasColumn(ByVal strTableName As String, ByVal strColumnName As String) As Boolean
        Dim blnHas As Boolean() = Me.HasColumn(strTableName, New String() {strColumnName})
        Return blnHas IsNot Nothing AndAlso blnHas(0)
    End Function

    ''' <summary>列があるか(名前ごと、同じ順)。テーブルがなければ Nothing</summary>
    Public Function HasColumn(ByVal strTableName As String, ByVal strColumnNames As String()) As Boolean()
        Dim datColumns As DataTable = Me.getSchemaTable("COLUMNS", strTableName)
        ' No column rows means the table was not found, so Nothing tells it apart from an
        ' all-False answer.
        If datColumns.Rows.Count = 0 Then Return Nothing
        Return strColumnNames.Select(Function(n) containsName(datColumns, "COLUMN_NAME", n)).ToArray()
    End Function

    ''' <summary>テーブル作成時のスキーマ名(SQL Server のみ。Jet は空文字)</summary>
    Public Function GetSchemaName(ByVal strTableName As String) As String
        If Not Me.isSqlServer Then Return String.Empty
        Using cmdSelect As Common.DbCommand = Me.GetConnection().CreateCommand()
            ' The schema of the table when it exists, otherwise the login's default schema.
            cmdSelect.CommandText = "SELECT COALESCE((SELECT TOP 1 [TABLE_SCHEMA] FROM [INFORMATION_SCHEMA].[TABLES] WHERE [TABLE_NAME] = @name), SCHEMA_NAME());"
            addParameter(cmdSelect, "@name", strTableName)
            ' COALESCE always yields one row, so Rows(0)(0) exists even for a new table name.
            Return CStr(Me.GetDataTable(cmdSelect).Rows(0)(0))
        End Using
    End Function

    ''' <summary>
    ''' Tables and views ("TABLES") or the columns of one table ("COLUMNS"): INFORMATION_SCHEMA on SQL
    ''' Server, the OLE DB schema rowsets on Jet. Both have TABLE_NAME and COLUMN_NAME.
    ''' </summary>
    Private Function getSchemaTable(ByVal strSchema As String, ByVal strTableName As String) As DataTable
        Me.checkCreated()
        If Me.isSqlServer Then
            Using cmdSelect As Common.DbCommand = Me.GetConnection().CreateCommand()
                ' strSchema is concatenated inside brackets, so it must be a fixed name such as
                ' TABLES or COLUMNS, never user input.
                cmdSelect.CommandText = "SELECT * FROM [INFORMATION_SCHEMA].[" & strSchema & "]"
                If strTableName IsNot Nothing Then
                    cmdSelect.CommandText &= " WHERE [TABLE_NAME] = @name"
                    addParameter(cmdSelect, "@name", strTableName)
                End If
                Return Me.GetDataTable(cmdSelect)
            End Using
        End If

        Dim conn As OleDb.OleDbConnection = DirectCast(Me.GetConnection(), OleDb.OleDbConnection)
        ' Remember whether this call opened the connection, so a connection that was already open
        ' stays open afterwards.
        Dim blnClosed As Boolean = (conn.State <> ConnectionState.Open)
        Try
            If blnClosed Then conn.Open()
            ' The restrictions are catalog, schema, table name and type; Nothing leaves one
            ' unrestricted, and any schema other than TABLES reads the Columns rowset.
            Return conn.GetOleDbSchemaTable(If(strSchema = "TABLES", OleDb.OleDbSchemaGuid.Tables, OleDb.OleDbSchemaGuid.Columns),
                                            New Object() {Nothing, Nothing, strTableName, Nothing})
        Catch ex As Exception
            ' The schema name takes the place of the SQL text, and the index is the first live
            ' database, as GetConnection used.
            Throw New ExceptionDbSelect(getErrorMessage(ex), ex, strSchema) With {.DatabaseIndex = Me.GetAliveIndex(0)}
        Finally
            ' Runs after the throw as well, and closes only what this call opened.
            If blnClosed Then conn.Close()
        End Try
    End Function

    Private Shared Function containsName(ByVal datNames As DataTable, ByVal strColumn As String, ByVal strName As String) As Boolean
        ' ToString turns DBNull into an empty string; the ordinal ignore-case test matches users
        ' to USERS.
        Return datNames.AsEnumerable().Any(Function(r) String.Equals(r(strColumn).ToString(), strName, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Sub addParameter(ByVal cmd As Common.DbCommand, ByVal strName As String, ByVal objValue As Object)
        ' CreateParameter lets the same code serve SqlCommand and OleDbCommand.
        Dim param As Common.DbParameter = cmd.CreateParameter()
        param.ParameterName = strName
        param.Value = objValue
        cmd.Parameters.Add(param)
    End Sub

    ''' <summary>Adds a positional parameter to the command and returns its marker for the SQL text:
    ''' @pN on SQL Server, ? on Jet.</summary>
    Public Shared Function AddParameter(ByVal cmd As Common.DbCommand, ByVal objValue As Object) As String
        ' The name follows the current count: the first call gives @p0, the next @p1.
        Dim strName As String = "@p" & cmd.Parameters.Count
        addParameter(cmd, strName, objValue)
        ' Jet binds ? markers by position, so parameters must be added in the order their markers
        ' appear; the kind comes from AppGlobal.DB, not from the command's own connection.
        Return If(AppGlobal.DB.Kind = DatabaseKind.SqlServer, strName, "?")
    End Function
#End Region

End Class
