' Stand-in for the Jet engine's SQL dialect and file handling (part of the System.Data.OleDb stand-in, see
' OleDbConnection.vb): turns the Jet SQL the program sends into SQLite's, registers the Jet functions it calls as
' SQLite functions, maps Jet column types to the CLR types Jet returns, and turns SQLite errors into OleDbException.
Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        ' Jet keeps dates to the second; every date reaches SQLite as this text, the form Mono.Data.Sqlite writes too.
        Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private Shared ReadOnly DatePattern As New Text.RegularExpressions.Regex("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?$")
        Private Shared ReadOnly TextTypes As String() = {"text", "char", "varchar", "nvarchar", "nchar", "memo", "longtext", "ntext", "string", "note"}

        Private Class Tok
            Public Kind As Char   ' s=string b=[name] d=#date# w=word n=number p=parameter _=space o=other
            Public Text As String
            Public Sub New(k As Char, t As String)
                Kind = k : Text = t
            End Sub
            Public Function Is_(word As String) As Boolean
                Return (Kind = "w"c OrElse Kind = "o"c) AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
            End Function
            Public ReadOnly Property Name As String
                Get
                    Return If(Kind = "b"c, Text.Substring(1, Text.Length - 2), Text)
                End Get
            End Property
        End Class

        Private Shared mRegistered As Boolean

        ' SQLite binds functions to every connection opened after registration.
        Friend Shared Sub Register()
            If mRegistered Then Return
            For Each t As Type In {GetType(FnAdd), GetType(FnNow), GetType(FnDate), GetType(FnIsNull), GetType(FnLeft), GetType(FnRight), GetType(FnMid),
                                   GetType(FnCStr), GetType(FnUCase), GetType(FnFormat), GetType(FnSwitch), GetType(FnTimeValue), GetType(FnRnd)}
                Mono.Data.Sqlite.SqliteFunction.RegisterFunction(t)
            Next
            mRegistered = True
        End Sub

        ' The Data Source of a Jet connection string, as a path of this system (the file name's case is taken from the disk).
        Friend Shared Function FilePath(dataSource As String) As String
            Dim p As String = If(dataSource, "").Trim().Trim(""""c)
            If IO.Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
            If p = "" OrElse IO.File.Exists(p) Then Return p
            Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(p))
            If IO.Directory.Exists(dir) Then
                For Each f As String In IO.Directory.GetFiles(dir)
                    If String.Equals(IO.Path.GetFileName(f), IO.Path.GetFileName(p), StringComparison.OrdinalIgnoreCase) Then Return f
                Next
            End If
            Return p
        End Function

        ' DAO/JRO CompactDatabase: a compacted copy of the source file at a destination that must not exist yet.
        Friend Shared Sub Compact(source As String, destination As String)
            Dim dst As String = FilePath(destination)
            If dst = "" OrElse IO.File.Exists(dst) Then Throw Failure("データベース '" & destination & "' は既に存在します。", -1, "3204")
            Dim b As New OleDbConnectionStringBuilder()
            b.DataSource = source
            Using c As New OleDbConnection(b.ConnectionString)
                c.Open()
                c.Scalar("VACUUM INTO @p1", dst)
            End Using
        End Sub

        ' jetError is Jet's own error number, which the provider reports in OleDbError.SQLState.
        Friend Shared Function Failure(message As String, nativeError As Integer, Optional jetError As String = "") As OleDbException
            Return New OleDbException(message, nativeError, jetError)
        End Function

        ' SQLite's busy and locked results stand for Jet's "locked by another user" errors, which the callers retry; a
        ' file that is not a database or is damaged, one that cannot be opened or read, and a duplicate key get Jet's numbers.
        Friend Shared Function Failure(ex As Mono.Data.Sqlite.SqliteException) As OleDbException
            Dim native As Integer = CInt(ex.ErrorCode), jet As String = ""
            Select Case ex.ErrorCode
                Case Mono.Data.Sqlite.SQLiteErrorCode.Busy : native = -544083682 : jet = "3218"
                Case Mono.Data.Sqlite.SQLiteErrorCode.Locked : native = -67306500 : jet = "3218"
                Case Mono.Data.Sqlite.SQLiteErrorCode.NotADatabase : jet = "3343"
                Case Mono.Data.Sqlite.SQLiteErrorCode.Corrupt : jet = "3049"
                Case Mono.Data.Sqlite.SQLiteErrorCode.CantOpen : jet = "3044"
                Case Mono.Data.Sqlite.SQLiteErrorCode.IOErr : jet = "3043"
                Case Mono.Data.Sqlite.SQLiteErrorCode.Constraint : jet = "3022"
            End Select
            Return New OleDbException(ex.Message.Replace(vbCr, "").Replace(vbLf, " "), native, jet)
        End Function

        ' The CLR type Jet gives a column of this declared type; Nothing when the type is unknown (an expression).
        Friend Shared Function JetType(declared As String) As Type
            Dim n As String = If(declared, "").Trim("[]".ToCharArray()).ToLowerInvariant()
            If n.Contains("(") Then n = n.Substring(0, n.IndexOf("("c)).Trim().TrimEnd("]"c)
            Select Case n
                Case "byte", "tinyint" : Return GetType(Byte)
                Case "short", "smallint", "integer2" : Return GetType(Short)
                Case "int", "integer", "long", "integer4", "counter", "autoincrement" : Return GetType(Integer)
                Case "bigint" : Return GetType(Long)
                Case "single", "real", "float4" : Return GetType(Single)
                Case "double", "float", "float8", "number" : Return GetType(Double)
                Case "decimal", "numeric", "money", "currency" : Return GetType(Decimal)
                Case "date", "datetime", "time", "timestamp", "smalldatetime" : Return GetType(Date)
                Case "bit", "yesno", "logical", "boolean" : Return GetType(Boolean)
                Case "blob", "image", "binary", "varbinary", "longbinary", "oleobject", "general" : Return GetType(Byte())
                Case "guid", "uniqueidentifier" : Return GetType(Guid)
            End Select
            If Array.IndexOf(TextTypes, n) >= 0 Then Return GetType(String)
            Return Nothing
        End Function

        ' The type of an expression column, from its first value: SQLite's 64-bit integers are Jet's Long, and text
        ' holding a stored date is a date.
        Friend Shared Function ValueType(v As Object) As Type
            If TypeOf v Is Long Then Return If(CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue, GetType(Integer), GetType(Long))
            If TypeOf v Is String AndAlso DatePattern.IsMatch(CStr(v)) Then Return GetType(Date)
            Return If(v Is Nothing OrElse TypeOf v Is DBNull, GetType(Object), v.GetType())
        End Function

        Friend Shared Function ToType(v As Object, t As Type) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse t Is GetType(Object) OrElse t.IsInstanceOfType(v) Then Return v
            If t Is GetType(Date) Then
                Dim d As Date
                If TypeOf v Is String AndAlso ParseStored(CStr(v), d) Then Return d
                Return Convert.ToDateTime(v, Globalization.CultureInfo.InvariantCulture)
            End If
            If t Is GetType(Boolean) AndAlso TypeOf v Is String Then Return CBool(v)
            If t Is GetType(Byte()) OrElse t Is GetType(Guid) Then Return v
            Return Convert.ChangeType(v, t, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseStored(s As String, ByRef d As Date) As Boolean
            Return Date.TryParseExact(s, {DateFormat, "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "HH:mm:ss"},
                                      Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d)
        End Function

        ' A value as a function argument: stored dates come back as dates.
        Private Shared Function Arg(v As Object) As Object
            Dim d As Date
            If TypeOf v Is String AndAlso DatePattern.IsMatch(CStr(v)) AndAlso ParseStored(CStr(v), d) Then Return d
            Return v
        End Function

        Private Shared Function Stored(d As Date) As String
            Return d.ToString(DateFormat, Globalization.CultureInfo.InvariantCulture)
        End Function

        ' A parameter's value as an SQLite literal, the way Jet would store it. (Values are written into the text rather than
        ' bound: Mono.Data.Sqlite matches bound parameters by a culture-aware name search, slow for a row of 50 columns.)
        Friend Shared Function Literal(p As OleDbParameter) As String
            Dim v As Object = p.Value
            If TypeOf v Is String AndAlso (p.DbType = DbType.Date OrElse p.DbType = DbType.DateTime) AndAlso CStr(v) <> "" Then v = CDate(v)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return "NULL"
            If TypeOf v Is Date Then Return "'" & Stored(CDate(v)) & "'"
            ' True is written as 1, whereas Jet stores a Yes/No True as -1, so a condition such as
            ' "= -1" that finds true values in Jet finds none here.
            If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
            If TypeOf v Is Byte() Then Return "X'" & BitConverter.ToString(DirectCast(v, Byte())).Replace("-", "") & "'"
            If TypeOf v Is Double OrElse TypeOf v Is Single Then Return CDbl(v).ToString("R", Globalization.CultureInfo.InvariantCulture)
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal
                    Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
            End Select
            Return "'" & v.ToString().Replace("'", "''") & "'"
        End Function

#Region "Translation"

        ' Translates one command text. Jet binds parameters (? or @name) by position, a name used again taking the same
        ' value: value(k) gives the literal of the k-th.
        Friend Shared Function Translate(sql As String, conn As OleDbConnection, value As Func(Of Integer, String)) As String
            Dim all As List(Of Tok) = Tokenize(If(sql, ""))
            Dim names As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            Dim count As Integer = 0
            For Each t As Tok In all
                If t.Kind = "p"c Then
                    Dim k As Integer
                    If t.Text = "?" OrElse Not names.TryGetValue(t.Text, k) Then
                        k = count : count += 1
                        If t.Text <> "?" Then names(t.Text) = k
                    End If
                    t.Text = value(k)
                End If
            Next
            Dim result As New Text.StringBuilder()
            Dim stmt As New List(Of Tok)
            For i As Integer = 0 To all.Count
                If i = all.Count OrElse all(i).Is_(";") Then
                    ' Each non-empty statement between semicolons is translated and the results
                    ' are run together, so one command text can carry several statements here. Jet
                    ' takes only one statement per command and rejects text after its end.
                    If stmt.Exists(Function(x) x.Kind <> "_"c) Then result.Append(Statement(stmt, conn)).Append(";")
                    stmt.Clear()
                Else
                    stmt.Add(all(i))
                End If
            Next
            Return result.ToString()
        End Function

        Private Shared Function Tokenize(sql As String) As List(Of Tok)
            Dim list As New List(Of Tok)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer = i + 1
                If Char.IsWhiteSpace(c) Then
                    While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j)) : j += 1 : End While
                    list.Add(New Tok("_"c, sql.Substring(i, j - i)))
                ElseIf c = "'"c OrElse c = """"c Then
                    ' Jet takes "..." as a string too.
                    Dim b As New Text.StringBuilder()
                    While j < sql.Length
                        If sql(j) = c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = c Then b.Append(c) : j += 2 : Continue While
                            j += 1 : Exit While
                        End If
                        b.Append(sql(j)) : j += 1
                    End While
                    list.Add(New Tok("s"c, "'" & b.ToString().Replace("'", "''") & "'"))
                ElseIf c = "["c Then
                    j = sql.IndexOf("]"c, i) + 1
                    If j = 0 Then j = sql.Length
                    list.Add(New Tok("b"c, sql.Substring(i, j - i)))
                ElseIf c = "#"c AndAlso sql.IndexOf("#"c, i + 1) > 0 AndAlso JetDate(sql.Substring(i + 1, sql.IndexOf("#"c, i + 1) - i - 1)) IsNot Nothing Then
                    j = sql.IndexOf("#"c, i + 1) + 1
                    list.Add(New Tok("d"c, sql.Substring(i + 1, j - i - 2)))
                ElseIf c = "?"c Then
                    list.Add(New Tok("p"c, "?"))
                ElseIf c = "@"c AndAlso j < sql.Length AndAlso IsWordChar(sql(j)) Then
                    While j < sql.Length AndAlso IsWordChar(sql(j)) : j += 1 : End While
                    list.Add(New Tok("p"c, sql.Substring(i, j - i)))
                ElseIf Char.IsDigit(c) Then
                    While j < sql.Length AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : End While
                    list.Add(New Tok("n"c, sql.Substring(i, j - i)))
                ElseIf IsWordChar(c) Then
                    While j < sql.Length AndAlso IsWordChar(sql(j)) : j += 1 : End While
                    list.Add(New Tok("w"c, sql.Substring(i, j - i)))
                Else
                    list.Add(New Tok("o"c, c.ToString()))
                End If
                i = j
            End While
            Return list
        End Function

        Private Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse (AscW(c) > 127 AndAlso Not Char.IsWhiteSpace(c))
        End Function

        ' The value of a Jet date literal (#yyyy/MM/dd#, #M/d/yyyy#, #HH:mm:ss# ...); a time alone lies on Jet's day zero.
        Private Shared Function JetDate(s As String) As Object
            Dim d As Date
            If Date.TryParseExact(s.Trim(), {"yyyy/M/d", "yyyy/M/d H:m:s", "yyyy/M/d H:m", "yyyy-M-d", "yyyy-M-d H:m:s", "M/d/yyyy", "M/d/yyyy H:m:s", "H:m:s", "H:m"},
                                  Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.NoCurrentDateDefault, d) Then
                If d.Year = 1 Then d = New Date(1899, 12, 30).Add(d.TimeOfDay)
                Return d
            End If
            Return Nothing
        End Function

        ' Index of the next token that is not a space, or -1.
        Private Shared Function NextSig(t As List(Of Tok), i As Integer) As Integer
            For k As Integer = i + 1 To t.Count - 1
                If t(k).Kind <> "_"c Then Return k
            Next
            Return -1
        End Function

        Private Shared Function Statement(t As List(Of Tok), conn As OleDbConnection) As String
            Dim first As Integer = NextSig(t, -1)
            ' #date# +/- n days, then every date literal as stored text.
            For i As Integer = 0 To t.Count - 1
                If t(i).Kind <> "d"c Then Continue For
                Dim d As Date = CDate(JetDate(t(i).Text))
                Dim op As Integer = NextSig(t, i), num As Integer = If(op < 0, -1, NextSig(t, op))
                If num > 0 AndAlso (t(op).Is_("+") OrElse t(op).Is_("-")) AndAlso t(num).Kind = "n"c Then
                    d = d.AddDays(Double.Parse(t(num).Text, Globalization.CultureInfo.InvariantCulture) * If(t(op).Text = "-", -1, 1))
                    For k As Integer = i + 1 To num : t(k).Text = "" : Next
                End If
                t(i).Text = "'" & Stored(d) & "'"
            Next
            AddChains(t)
            Dim depth As Integer = 0
            Dim tops As New Stack(Of KeyValuePair(Of Integer, String))
            For i As Integer = 0 To t.Count - 1
                Dim x As Tok = t(i), nx As Integer = NextSig(t, i)
                Dim prev As Integer = i - 1
                While prev >= 0 AndAlso t(prev).Kind = "_"c : prev -= 1 : End While
                If x.Is_("(") Then
                    depth += 1
                ElseIf x.Is_(")") Then
                    While tops.Count > 0 AndAlso tops.Peek().Key = depth
                        x.Text = " LIMIT " & tops.Pop().Value & x.Text
                    End While
                    depth -= 1
                ElseIf x.Is_("+") AndAlso ((prev >= 0 AndAlso t(prev).Kind = "s"c) OrElse (nx > 0 AndAlso t(nx).Kind = "s"c)) Then
                    ' Jet joins strings with +.
                    x.Text = "||"
                ElseIf x.Kind = "w"c AndAlso nx > 0 AndAlso t(nx).Is_("(") Then
                    ' IsNull, Left and Right are words of SQLite's own, so they go by other names.
                    If x.Is_("IsNull") OrElse x.Is_("Left") OrElse x.Is_("Right") Then x.Text = "Jet" & x.Text
                ElseIf x.Is_("LIKE") AndAlso nx > 0 AndAlso t(nx).Kind = "s"c AndAlso t(nx).Text.Contains("[") Then
                    ' Jet escapes a wildcard as [%]; SQLite needs an escape character.
                    Dim p As String = t(nx).Text.Replace("\", "\\")
                    ' A bracket holding a single character becomes that character, escaped when it
                    ' is % or _. A list or range such as [a-c] or [!x], which Jet's LIKE matches
                    ' as one character from the set, stays literal text, because SQLite's LIKE has
                    ' no character classes.
                    p = Text.RegularExpressions.Regex.Replace(p, "\[([^\]]|\])\]", Function(m) If("%_".Contains(m.Groups(1).Value), "\", "") & m.Groups(1).Value)
                    t(nx).Text = p & " ESCAPE '\'"
                ElseIf x.Is_("SELECT") AndAlso nx > 0 Then
                    Dim k As Integer = nx
                    If t(k).Is_("DISTINCT") OrElse t(k).Is_("ALL") Then k = NextSig(t, k)
                    If k > 0 AndAlso t(k).Is_("TOP") Then
                        Dim n As Integer = NextSig(t, k), last As Integer = n
                        If n > 0 AndAlso t(n).Is_("(") Then n = NextSig(t, n) : last = NextSig(t, n)
                        If n > 0 AndAlso t(n).Kind = "n"c Then
                            ' LIMIT gives exactly n rows, whereas Jet's TOP n also returns every
                            ' further row tied with the last one on the ORDER BY columns.
                            tops.Push(New KeyValuePair(Of Integer, String)(depth, t(n).Text))
                            For m As Integer = k To last : t(m).Text = "" : Next
                        End If
                    End If
                End If
            Next
            Dim tail As String = ""
            While tops.Count > 0 : tail &= " LIMIT " & tops.Pop().Value : End While
            If first < 0 Then Return Join(t) & tail
            Return Rewrite(t, first, conn) & tail
        End Function

        ' Jet's + joins two texts and adds numbers or days to a date; SQLite's + only adds. A chain of plain operands
        ' (names, literals, parameters) joined by + becomes JetAdd(JetAdd(a, b), c).
        Private Shared Sub AddChains(t As List(Of Tok))
            Dim i As Integer = 0
            While i < t.Count
                Dim e As Integer = OperandEnd(t, i)
                Dim p As Integer = i - 1
                While p >= 0 AndAlso t(p).Kind = "_"c : p -= 1 : End While
                If e < 0 OrElse (p >= 0 AndAlso "*/\^-+.".Contains(t(p).Text) AndAlso t(p).Text <> "") Then i += 1 : Continue While
                Dim text As String = Join(t, i, e), last As Integer = e, n As Integer = 0
                Do
                    Dim op As Integer = NextSig(t, last), o2 As Integer = If(op < 0, -1, NextSig(t, op))
                    If o2 < 0 OrElse Not t(op).Is_("+") Then Exit Do
                    Dim e2 As Integer = OperandEnd(t, o2)
                    If e2 < 0 Then Exit Do
                    text = "JetAdd(" & text & "," & Join(t, o2, e2) & ")" : last = e2 : n += 1
                Loop
                Dim after As Integer = NextSig(t, last)
                If n > 0 AndAlso Not (after > 0 AndAlso "*/\^".Contains(t(after).Text) AndAlso t(after).Text <> "") Then
                    t(i).Text = text
                    For k As Integer = i + 1 To last : t(k).Text = "" : Next
                End If
                i = last + 1
            End While
        End Sub

        Private Shared ReadOnly Keywords As String() = {"SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "AS", "IN", "IS", "LIKE", "BETWEEN", "SET",
            "VALUES", "BY", "CASE", "WHEN", "THEN", "ELSE", "END", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "UNION", "ALL", "DISTINCT", "TOP", "INTO", "ORDER", "GROUP"}

        ' The last token of a plain operand starting at i ([t].[c], 'x', 1, ?), or -1.
        Private Shared Function OperandEnd(t As List(Of Tok), i As Integer) As Integer
            Dim k As Char = t(i).Kind
            If k = "s"c OrElse k = "n"c OrElse k = "d"c OrElse k = "p"c Then Return If(t(i).Text = "", -1, i)
            If k <> "w"c AndAlso k <> "b"c Then Return -1
            If k = "w"c AndAlso Array.Exists(Keywords, Function(w) t(i).Is_(w)) Then Return -1
            Dim j As Integer = i
            If j + 2 < t.Count AndAlso t(j + 1).Is_(".") AndAlso (t(j + 2).Kind = "w"c OrElse t(j + 2).Kind = "b"c) Then j += 2
            Dim n As Integer = NextSig(t, j)
            If n > 0 AndAlso t(n).Is_("(") Then Return -1
            Return j
        End Function

        Private Shared Function Join(t As List(Of Tok), Optional from As Integer = 0, Optional upTo As Integer = -1) As String
            Dim b As New Text.StringBuilder()
            For i As Integer = from To If(upTo < 0, t.Count - 1, upTo)
                b.Append(t(i).Text)
            Next
            Return b.ToString()
        End Function

        ' Statement forms SQLite spells otherwise: DELETE without FROM, SELECT ... INTO, Jet's DDL, writes through a
        ' saved query, and tables of another .mdb file ([path].[table]).
        Private Shared Function Rewrite(t As List(Of Tok), first As Integer, conn As OleDbConnection) As String
            For i As Integer = 0 To t.Count - 3
                If t(i).Kind = "b"c AndAlso t(i + 1).Is_(".") AndAlso (t(i).Name.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) OrElse t(i).Name.StartsWith(";", StringComparison.Ordinal)) Then
                    Dim path As String = t(i).Name
                    If path.StartsWith(";", StringComparison.Ordinal) Then path = New OleDbConnectionStringBuilder(Text.RegularExpressions.Regex.Replace(path.Substring(1), "DATABASE=", "Data Source=", Text.RegularExpressions.RegexOptions.IgnoreCase)).DataSource
                    t(i).Text = " " & conn.Attach(FilePath(path))
                End If
            Next
            Dim a As Integer = NextSig(t, first), b As Integer = If(a < 0, -1, NextSig(t, a))
            Dim head As Tok = t(first)
            If head.Is_("CREATE") OrElse head.Is_("DROP") OrElse head.Is_("ALTER") Then conn.Views.Clear()
            If head.Is_("DELETE") AndAlso a > 0 Then
                If t(a).Is_("*") Then
                    t(a).Text = ""
                ElseIf b > 0 AndAlso t(b).Is_(".") AndAlso NextSig(t, b) > 0 AndAlso t(NextSig(t, b)).Is_("*") Then
                    t(a).Text = "" : t(b).Text = "" : t(NextSig(t, b)).Text = ""
                ElseIf Not t(a).Is_("FROM") Then
                    head.Text = "DELETE FROM"
                End If
            ElseIf head.Is_("SELECT") Then
                Dim depth As Integer = 0
                For i As Integer = first To t.Count - 1
                    If t(i).Is_("(") Then depth += 1
                    If t(i).Is_(")") Then depth -= 1
                    If depth = 0 AndAlso t(i).Is_("INTO") AndAlso NextSig(t, i) > 0 Then
                        Dim n As Integer = NextSig(t, i)
                        head.Text = "CREATE TABLE " & t(n).Text & " AS SELECT"
                        t(i).Text = "" : t(n).Text = ""
                        Exit For
                    End If
                Next
            ElseIf head.Is_("CREATE") AndAlso a > 0 AndAlso t(a).Is_("VIEW") Then
                ' CREATE VIEW v AS (SELECT ...)
                Dim k As Integer = NextSig(t, NextSig(t, b))
                Dim last As Integer = t.FindLastIndex(Function(x) x.Kind <> "_"c)
                If k > 0 AndAlso t(k).Is_("(") AndAlso t(last).Is_(")") Then t(k).Text = "" : t(last).Text = ""
            ElseIf head.Is_("CREATE") AndAlso a > 0 AndAlso t(a).Is_("TABLE") Then
                Dim open As Integer = t.FindIndex(Function(x) x.Is_("("))
                If open > 0 Then AddCollation(t, open + 1, t.Count - 1)
            ElseIf head.Is_("ALTER") AndAlso a > 0 AndAlso t(a).Is_("TABLE") AndAlso b > 0 Then
                Return AlterTable(t, b, conn)
            End If
            ' INSERT INTO / UPDATE / DELETE FROM a saved query over one table write to that table.
            Dim target As Integer = If(head.Is_("UPDATE") OrElse head.Is_("INSERT") OrElse head.Text.StartsWith("DELETE", StringComparison.OrdinalIgnoreCase), a, -1)
            While target > 0 AndAlso (t(target).Text = "" OrElse t(target).Is_("INTO") OrElse t(target).Is_("FROM"))
                target = NextSig(t, target)
            End While
            If target > 0 AndAlso (t(target).Kind = "w"c OrElse t(target).Kind = "b"c) Then
                Dim view As String = Nothing
                If Not conn.Views.TryGetValue(t(target).Name, view) Then
                    view = TryCast(conn.Scalar("SELECT sql FROM sqlite_master WHERE type='view' AND name=@p1 COLLATE NOCASE", t(target).Name), String)
                    conn.Views(t(target).Name) = view
                End If
                Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(view, ""),
                    "\bAS\s+SELECT\s+\*\s+FROM\s+(\[[^\]]+\]|[^\s;()\[\]]+)\s*(?:WHERE\s+(.*?))?\s*;?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
                If m.Success Then
                    t(target).Text = m.Groups(1).Value
                    If m.Groups(2).Success AndAlso Not head.Is_("INSERT") Then
                        Dim w As Integer = t.FindIndex(target, Function(x) x.Is_("WHERE"))
                        If w < 0 Then
                            t.Add(New Tok("_"c, " WHERE (" & m.Groups(2).Value & ")"))
                        Else
                            t(w).Text = "WHERE (" & m.Groups(2).Value & ") AND (" : t.Add(New Tok("o"c, ")"))
                        End If
                    End If
                End If
            End If
            Return Join(t)
        End Function

        ' Jet compares text without regard to case: text columns get SQLite's NOCASE collation.
        Private Shared Sub AddCollation(t As List(Of Tok), from As Integer, upTo As Integer)
            Dim depth As Integer = 0, start As Boolean = True, typeAt As Integer = -1
            For i As Integer = from To upTo
                Dim x As Tok = t(i)
                If x.Kind = "_"c Then Continue For
                If x.Is_("(") Then
                    depth += 1
                ElseIf x.Is_(")") Then
                    depth -= 1
                    If depth = 0 AndAlso typeAt >= 0 Then x.Text &= " COLLATE NOCASE" : typeAt = -1
                    If depth < 0 Then Exit For
                ElseIf depth = 0 AndAlso x.Is_(",") Then
                    start = True : Continue For
                ElseIf depth = 0 AndAlso start Then
                    ' the column name; the next word is its type
                    Dim ty As Integer = NextSig(t, i)
                    If ty > 0 AndAlso Not x.Is_("CONSTRAINT") AndAlso Not x.Is_("PRIMARY") AndAlso Not x.Is_("UNIQUE") AndAlso JetType(t(ty).Name) Is GetType(String) Then
                        Dim after As Integer = NextSig(t, ty)
                        If after > 0 AndAlso t(after).Is_("(") Then
                            typeAt = ty
                        Else
                            ' SQLite's NOCASE folds only the ASCII letters A to Z, whereas Jet
                            ' also compares accented and other non-ASCII letters without regard to
                            ' case, so such text can compare unequal here where Jet finds it
                            ' equal.
                            t(ty).Text &= " COLLATE NOCASE"
                        End If
                    End If
                    start = False
                End If
            Next
        End Sub

        ' ALTER TABLE t ADD col type / ADD [CONSTRAINT x] PRIMARY KEY (..) / ALTER COLUMN col type / DROP COLUMN a, b
        Private Shared Function AlterTable(t As List(Of Tok), nameAt As Integer, conn As OleDbConnection) As String
            Dim table As String = t(nameAt).Text
            Dim op As Integer = NextSig(t, nameAt), arg As Integer = If(op < 0, -1, NextSig(t, op))
            If op < 0 OrElse arg < 0 Then Return Join(t)
            Dim rest As String = Join(t, arg).Trim()
            Dim key As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(rest, "^(CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY\s*\((.*)\)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Unlike a Jet primary key, which forbids Null in its columns, this unique index takes
            ' rows whose key columns are Null, and SQLite lets several such rows in.
            If t(op).Is_("ADD") AndAlso key.Success Then
                ' SQLite cannot add a key to a table; a unique index gives the same rows to the updates that need one.
                Return "CREATE UNIQUE INDEX [PrimaryKey_" & t(nameAt).Name & "] ON " & table & "(" & key.Groups(2).Value & ")"
            ElseIf t(op).Is_("ADD") Then
                If t(arg).Is_("COLUMN") Then arg = NextSig(t, arg)
                AddCollation(t, arg, t.Count - 1)
                Return Join(t)
            ElseIf t(op).Is_("DROP") Then
                If t(arg).Is_("COLUMN") Then arg = NextSig(t, arg)
                Dim parts As New List(Of String)
                For Each c As String In Join(t, arg).Split(","c)
                    parts.Add("ALTER TABLE " & table & " DROP COLUMN " & c.Trim())
                Next
                Return String.Join(";", parts)
            ElseIf t(op).Is_("ALTER") AndAlso t(arg).Is_("COLUMN") Then
                ' SQLite has no ALTER COLUMN: the declared type in the stored CREATE TABLE is changed; the rows keep their values.
                Dim col As Integer = NextSig(t, arg)
                ' Jet's ALTER COLUMN converts the stored values to the new type; here only the
                ' declared type in the schema text changes.
                AddCollation(t, col, t.Count - 1)
                Dim def As String = Join(t, col).Trim()
                Dim create As String = CStr(conn.Scalar("SELECT sql FROM sqlite_master WHERE type='table' AND name=@p1 COLLATE NOCASE", t(nameAt).Name))
                Dim body As List(Of Tok) = Tokenize(create)
                Dim open As Integer = body.FindIndex(Function(x) x.Is_("("))
                Dim depth As Integer = 0, start As Integer = open + 1
                For i As Integer = open + 1 To body.Count - 1
                    If body(i).Is_("(") Then depth += 1
                    If body(i).Is_(")") Then depth -= 1
                    If (depth = 0 AndAlso body(i).Is_(",")) OrElse depth < 0 Then
                        Dim s As Integer = NextSig(body, start - 1)
                        If String.Equals(body(s).Name, t(col).Name, StringComparison.OrdinalIgnoreCase) Then
                            Dim newCreate As String = Join(body, 0, start - 1) & " " & def & Join(body, i)
                            Dim version As Long = CLng(conn.Scalar("PRAGMA schema_version"))
                            Return "PRAGMA writable_schema=ON;UPDATE sqlite_master SET sql='" & newCreate.Replace("'", "''") & "' WHERE type='table' AND name='" &
                                   t(nameAt).Name.Replace("'", "''") & "';PRAGMA schema_version=" & (version + 1) & ";PRAGMA writable_schema=OFF"
                        End If
                        start = i + 1
                    End If
                    If depth < 0 Then Exit For
                Next
                Throw Failure("フィールド '" & t(col).Name & "' が見つかりません。", -1, "3265")
            End If
            Return Join(t)
        End Function

#End Region

#Region "Jet functions"

        Friend Class FnBase
            Inherits Mono.Data.Sqlite.SqliteFunction
            Protected Shared Function Nul(v As Object) As Boolean
                Return v Is Nothing OrElse TypeOf v Is DBNull
            End Function
            Protected Shared Function Ret(v As Object) As Object
                Return If(TypeOf v Is Date, Stored(CDate(v)), v)
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="JetAdd", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnAdd
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                If Nul(args(0)) OrElse Nul(args(1)) Then Return DBNull.Value
                If TypeOf args(0) Is String AndAlso TypeOf args(1) Is String Then Return CStr(args(0)) & CStr(args(1))
                Dim a As Object = Arg(args(0)), b As Object = Arg(args(1))
                If TypeOf a Is Date Then Return Ret(CDate(a).AddDays(CDbl(b)))
                If TypeOf b Is Date Then Return Ret(CDate(b).AddDays(CDbl(a)))
                If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
                Return CDbl(a) + CDbl(b)
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="Now", Arguments:=0, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnNow
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return Ret(Now)
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="Date", Arguments:=0, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnDate
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return Ret(Today)
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="JetIsNull", Arguments:=1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnIsNull
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return Nul(args(0))
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="JetLeft", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnLeft
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return If(Nul(args(0)), DBNull.Value, CObj(Strings.Left(CStr(args(0)), CInt(args(1)))))
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="JetRight", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnRight
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return If(Nul(args(0)), DBNull.Value, CObj(Strings.Right(CStr(args(0)), CInt(args(1)))))
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="Mid", Arguments:=-1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnMid
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                If Nul(args(0)) Then Return DBNull.Value
                Return If(args.Length > 2, Strings.Mid(CStr(args(0)), CInt(args(1)), CInt(args(2))), Strings.Mid(CStr(args(0)), CInt(args(1))))
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="CStr", Arguments:=1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnCStr
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return If(Nul(args(0)), DBNull.Value, CObj(CStr(Arg(args(0)))))
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="UCase", Arguments:=1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnUCase
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                Return If(Nul(args(0)), DBNull.Value, CObj(CStr(args(0)).ToUpper()))
            End Function
        End Class

        ' Format(x, 'yyyyMMdd' | 'HH' | 'eeMMdd' ...): "e" is the year of the Japanese era.
        <Mono.Data.Sqlite.SqliteFunction(Name:="Format", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnFormat
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                If Nul(args(0)) Then Return DBNull.Value
                Dim v As Object = Arg(args(0)), f As String = CStr(args(1))
                If TypeOf v Is Date Then
                    Dim era As Integer = New Globalization.JapaneseCalendar().GetYear(CDate(v))
                    f = Text.RegularExpressions.Regex.Replace(f, "e+", Function(m) era.ToString(New String("0"c, m.Length)))
                End If
                Return Strings.Format(v, f)
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="Switch", Arguments:=-1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnSwitch
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                For i As Integer = 0 To args.Length - 2 Step 2
                    If Not Nul(args(i)) AndAlso CDbl(args(i)) <> 0 Then Return args(i + 1)
                Next
                Return DBNull.Value
            End Function
        End Class

        ' The time of day on Jet's day zero (1899-12-30), as #HH:mm:ss# literals are stored.
        <Mono.Data.Sqlite.SqliteFunction(Name:="TimeValue", Arguments:=1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnTimeValue
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                If Nul(args(0)) Then Return DBNull.Value
                Dim v As Object = Arg(args(0))
                Dim d As Date = If(TypeOf v Is Date, CDate(v), CDate(JetDate(CStr(v))))
                Return Ret(New Date(1899, 12, 30).Add(d.TimeOfDay))
            End Function
        End Class

        <Mono.Data.Sqlite.SqliteFunction(Name:="Rnd", Arguments:=-1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Friend Class FnRnd
            Inherits FnBase
            Public Overrides Function Invoke(args() As Object) As Object
                ' The arguments are ignored and every call gives the next number. In Jet, Rnd with
                ' a negative argument reseeds and returns the same number for that seed, and
                ' Rnd(0) repeats the last number.
                Return CDbl(VBMath.Rnd())
            End Function
        End Class

#End Region

    End Class

End Namespace
