' Stand-in for SQL Server: T-SQL tokens, statement splitting, value conversion, SQLite functions and the database list.

Public Class TsqlError
    Inherits Exception
    Public Number As Integer
    Sub New(n As Integer, msg As String)
        MyBase.New(msg)
        Number = n
    End Sub
End Class

''' <summary>One T-SQL token. K: w word, q quoted name, s string, n number, v variable, x hex, o operator.</summary>
Public Class Tok
    Public K As Char, T As String, P As Integer
    ''' <summary>Upper-case text of words and operators; empty for names, strings and values, so they never match keywords.</summary>
    Public ReadOnly Property U As String
        Get
            Return If(K = "w"c OrElse K = "o"c, T.ToUpperInvariant(), "")
        End Get
    End Property
End Class

Public Class Stmt
    Public Kind As String, Toks As List(Of Tok), Body As List(Of Stmt), ThenS As Stmt, ElseS As Stmt, Src As String
End Class

Public Module Lexer
    Private ReadOnly Ops As String() = {"<>", "<=", ">=", "!=", "!<", "!>", "||", "+=", "-=", "*=", "/="}

    Function Tokenize(s As String) As List(Of Tok)
        Dim l As New List(Of Tok), i = 0, n = s.Length
        While i < n
            Dim c = s(i), c2 = If(i + 1 < n, s(i + 1), ChrW(0)), st = i
            If Char.IsWhiteSpace(c) Then i += 1 : Continue While
            If c = "-"c AndAlso c2 = "-"c Then
                While i < n AndAlso s(i) <> vbLf : i += 1 : End While
                Continue While
            End If
            If c = "/"c AndAlso c2 = "*"c Then
                Dim e = s.IndexOf("*/", i + 2)
                ' An unclosed block comment silently swallows the rest of the text here; SQL
                ' Server rejects it with error 113, "Missing end comment mark".
                i = If(e < 0, n, e + 2)
                Continue While
            End If
            Dim tk As New Tok With {.P = st}
            If (c = "N"c OrElse c = "n"c) AndAlso c2 = "'"c Then i += 1 : c = "'"c
            If c = "'"c Then
                tk.K = "s"c : tk.T = Quoted(s, i, "'"c)
            ElseIf c = "["c Then
                tk.K = "q"c : tk.T = Quoted(s, i, "]"c)
            ElseIf c = """"c Then
                tk.K = "q"c : tk.T = Quoted(s, i, """"c)
            ElseIf c = "@"c Then
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse "_@$#".IndexOf(s(i)) >= 0) : i += 1 : End While
                tk.K = "v"c : tk.T = s.Substring(st, i - st)
            ElseIf c = "0"c AndAlso (c2 = "x"c OrElse c2 = "X"c) Then
                i += 2
                While i < n AndAlso Uri.IsHexDigit(s(i)) : i += 1 : End While
                tk.K = "x"c : tk.T = s.Substring(st + 2, i - st - 2)
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(c2)) Then
                While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c OrElse ((s(i) = "e"c OrElse s(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(s(i + 1)) OrElse s(i + 1) = "-"c OrElse s(i + 1) = "+"c)))
                    If s(i) = "e"c OrElse s(i) = "E"c Then i += 1
                    i += 1
                End While
                tk.K = "n"c : tk.T = s.Substring(st, i - st)
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse "_$#@".IndexOf(s(i)) >= 0) : i += 1 : End While
                tk.K = "w"c : tk.T = s.Substring(st, i - st)
            Else
                tk.K = "o"c
                tk.T = If(i + 1 < n AndAlso Ops.Contains(s.Substring(i, 2)), s.Substring(i, 2), c.ToString())
                i += tk.T.Length
            End If
            l.Add(tk)
        End While
        Return l
    End Function

    Private Function Quoted(s As String, ByRef i As Integer, close As Char) As String
        Dim sb As New StringBuilder, st = i
        i += 1
        While i < s.Length
            If s(i) = close Then
                If i + 1 < s.Length AndAlso s(i + 1) = close Then
                    sb.Append(close) : i += 2 : Continue While
                End If
                i += 1
                Return sb.ToString()
            End If
            sb.Append(s(i)) : i += 1
        End While
        Throw New TsqlError(105, "Unclosed quotation mark after the character string '" & s.Substring(st + 1) & "'.")
    End Function

    ''' <summary>Name for SQLite: bare when plain, else in brackets (never double quotes, which SQLite may take for a string).</summary>
    Function Q(name As String) As String
        If Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_]*$") Then Return name
        Return If(name.Contains("]"), """" & name.Replace("""", """""") & """", "[" & name & "]")
    End Function

    Function Lit(v As Object) As String
        If v Is Nothing OrElse v Is DBNull.Value Then Return "NULL"
        If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Index of the ")" that closes the "(" at i.</summary>
    Function CloseParen(t As List(Of Tok), i As Integer) As Integer
        Dim d = 0
        For j = i To t.Count - 1
            If t(j).U = "(" Then d += 1
            If t(j).U = ")" Then
                d -= 1
                If d = 0 Then Return j
            End If
        Next
        Throw New TsqlError(102, "Incorrect syntax near '('.")
    End Function

    ''' <summary>Tokens from a to b-1, split at the commas outside parentheses.</summary>
    Function SplitTop(t As List(Of Tok), a As Integer, b As Integer) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok)) From {New List(Of Tok)}, d = 0
        For j = a To b - 1
            If t(j).U = "(" Then d += 1
            If t(j).U = ")" Then d -= 1
            If d = 0 AndAlso t(j).U = "," Then r.Add(New List(Of Tok)) Else r(r.Count - 1).Add(t(j))
        Next
        Return r
    End Function

    Function Join(t As IEnumerable(Of Tok)) As String
        Return String.Join("", t.Select(Function(x) If(x.K = "q"c, x.T, x.T.ToUpperInvariant())))
    End Function
End Module

Public Module Parser
    Private ReadOnly Starters As New HashSet(Of String) From {"SELECT", "INSERT", "UPDATE", "DELETE", "IF", "BEGIN", "END", "DECLARE", "SET", "EXEC", "EXECUTE", "USE", "CREATE", "ALTER", "DROP", "COMMIT", "ROLLBACK", "PRINT", "RETURN", "WHILE", "TRUNCATE", "ELSE", "GO", "MERGE", "SAVE"}

    Function Parse(text As String) As List(Of Stmt)
        Dim t = Tokenize(text), i = 0, l As New List(Of Stmt)
        Do
            SkipSep(t, i)
            If i >= t.Count Then Return l
            l.Add(ParseOne(t, i, text))
        Loop
    End Function

    Private Sub SkipSep(t As List(Of Tok), ByRef i As Integer)
        ' GO is skipped here wherever a statement could start; SQL Server itself rejects GO as a
        ' syntax error, since only client tools split batches on it.
        While i < t.Count AndAlso (t(i).U = ";" OrElse t(i).U = "GO") : i += 1 : End While
    End Sub

    Private Function ParseOne(t As List(Of Tok), ByRef i As Integer, src As String) As Stmt
        SkipSep(t, i)
        If i >= t.Count Then Throw New TsqlError(102, "Incorrect syntax near the end of the batch.")
        Dim u = t(i).U, s As New Stmt With {.Src = src}, nx = If(i + 1 < t.Count, t(i + 1).U, "")
        If u = "BEGIN" AndAlso nx <> "TRAN" AndAlso nx <> "TRANSACTION" AndAlso nx <> "DISTRIBUTED" Then
            s.Kind = "BLOCK" : s.Body = New List(Of Stmt) : i += 1
            Do
                SkipSep(t, i)
                If i >= t.Count Then Throw New TsqlError(102, "Incorrect syntax near the end of the batch (END expected).")
                If t(i).U = "END" Then i += 1 : Exit Do
                s.Body.Add(ParseOne(t, i, src))
            Loop
        ElseIf u = "IF" OrElse u = "WHILE" Then
            Dim j = ScanEnd(t, i, u)
            s.Kind = u : s.Toks = t.GetRange(i + 1, j - i - 1) : i = j
            s.ThenS = ParseOne(t, i, src)
            Dim k = i
            SkipSep(t, k)
            If u = "IF" AndAlso k < t.Count AndAlso t(k).U = "ELSE" Then
                i = k + 1 : s.ElseS = ParseOne(t, i, src)
            End If
        ElseIf (u = "CREATE" OrElse u = "ALTER") AndAlso {"VIEW", "PROC", "PROCEDURE", "FUNCTION", "TRIGGER", "OR"}.Contains(nx) Then
            ' The CREATE VIEW, PROCEDURE, FUNCTION or TRIGGER body takes the rest of the batch as
            ' SQL Server does, but there is no check that it is the batch's first statement, which
            ' SQL Server enforces with error 111.
            s.Kind = "SQL" : s.Toks = t.GetRange(i, t.Count - i) : i = t.Count
        Else
            Dim j = ScanEnd(t, i, u)
            s.Kind = If(u = "RETURN", "RETURN", "SQL") : s.Toks = t.GetRange(i, j - i) : i = j
        End If
        Return s
    End Function

    ''' <summary>Where the statement that starts at i ends: T-SQL needs no semicolons, so the next statement keyword outside parentheses ends it.</summary>
    Function ScanEnd(t As List(Of Tok), i As Integer, first As String) As Integer
        Dim depth = 0, cases = 0, sawValues = False, sawSet = False, sawSelect = False, prev = first
        For j = i + 1 To t.Count - 1
            Dim x = t(j), u = x.U
            If u = "(" Then depth += 1
            If u = ")" Then depth -= 1
            If depth > 0 OrElse u = ")" Then prev = u : Continue For
            If u = ";" Then Return j
            If x.K <> "w"c Then prev = u : Continue For
            Dim nx = If(j + 1 < t.Count, t(j + 1).U, "")
            Select Case u
                Case "CASE" : cases += 1
                Case "END"
                    If cases = 0 Then Return j
                    cases -= 1
                Case "ELSE" : If cases = 0 Then Return j
                Case "VALUES" : sawValues = True
                Case "SELECT"
                    If Not {"UNION", "ALL", "EXCEPT", "INTERSECT"}.Contains(prev) Then
                        If Not ((first = "INSERT" OrElse first = "WITH") AndAlso Not sawValues AndAlso Not sawSelect) Then Return j
                    End If
                    sawSelect = True
                Case "INSERT", "UPDATE", "DELETE"
                    If prev <> "ON" Then
                        If Not (first = "WITH" AndAlso Not sawSelect) Then Return j
                        sawSelect = True
                    End If
                Case "SET"
                    If (first <> "UPDATE" AndAlso Not (first = "ALTER" AndAlso t(i + 1).U = "DATABASE")) OrElse sawSet Then Return j
                    sawSet = True
                Case "IF" : If Not {"TABLE", "VIEW", "PROCEDURE", "PROC", "INDEX", "FUNCTION", "TRIGGER", "DATABASE"}.Contains(prev) Then Return j
                Case "WITH" : If j + 2 < t.Count AndAlso t(j + 1).K <> "o"c AndAlso t(j + 2).U = "AS" Then Return j
                Case "ALTER", "DROP" : If nx <> "COLUMN" AndAlso nx <> "CONSTRAINT" Then Return j
                Case Else : If Starters.Contains(u) Then Return j
            End Select
            prev = u
        Next
        Return t.Count
    End Function
End Module

''' <summary>T-SQL conversions (CONVERT, CAST, typed variables) on SQLite values.</summary>
Public Module Conv
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public Const IsoFmt As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly Dmy As String() = {"dd.MM.yyyy HH:mm:ss:fff", "dd.MM.yyyy HH:mm:ss.fff", "dd.MM.yyyy HH:mm:ss", "dd.MM.yyyy HH:mm", "dd.MM.yyyy", "d.M.yyyy H:mm:ss", "d.M.yyyy H:mm", "d.M.yyyy", "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy HH:mm:ss", "dd-MM-yyyy"}
    Private ReadOnly Iso As String() = {"yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss:fff", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd HH:mm:ss", "yyyyMMdd", "yyyy.MM.dd", "yyyy/MM/dd"}
    Private ReadOnly Mdy As String() = {"MM/dd/yyyy HH:mm:ss", "MM/dd/yyyy", "M/d/yyyy h:mm:ss tt", "M/d/yyyy"}

    Function ParseDate(s As String, style As Integer) As DateTime
        Dim d As DateTime
        Dim fmts = If(style = 101 OrElse style = 110, Iso.Concat(Mdy).Concat(Dmy), Iso.Concat(Dmy).Concat(Mdy)).ToArray()
        If DateTime.TryParseExact(s.Trim(), fmts, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        If DateTime.TryParse(s, Inv, DateTimeStyles.None, d) Then Return d
        Throw New TsqlError(241, "Conversion failed when converting date and/or time from character string.")
    End Function

    Function IsIsoDate(s As String) As Boolean
        Return Regex.IsMatch(s, "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d{1,7})?$")
    End Function

    Private Function FormatDate(d As DateTime, style As Integer) As String
        Dim f As String
        ' An unlisted style number falls back to the default format here; SQL Server raises error
        ' 281 for an invalid style.
        Select Case style Mod 100
            Case 1 : f = "MM/dd/yy"
            Case 2 : f = "yy.MM.dd"
            Case 3 : f = "dd/MM/yy"
            Case 4 : f = "dd.MM.yy"
            Case 5 : f = "dd-MM-yy"
            Case 8 : f = "HH:mm:ss"
            Case 10 : f = "MM-dd-yy"
            Case 12 : f = "yyMMdd"
            Case 14 : f = "HH:mm:ss:fff"
            Case 20 : f = "yyyy-MM-dd HH:mm:ss"
            Case 21, 25 : f = IsoFmt
            Case 23 : f = "yyyy-MM-dd"
            Case 26 : f = "yyyy-MM-ddTHH:mm:ss.fff"
            Case Else : f = "MMM d yyyy h:mmtt"
        End Select
        If style >= 100 AndAlso style < 120 Then f = f.Replace("yy", "yyyy").Replace("yyyyyyyy", "yyyy")
        Return d.ToString(f, Inv)
    End Function

    ''' <summary>Value of v as T-SQL type ty (e.g. "NVARCHAR(10)", "DATETIME"), in SQLite form; dates are ISO text.</summary>
    Function ToType(ty As String, v As Object, style As Object) As Object
        If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
        Dim m = Regex.Match(ty.ToUpperInvariant(), "^\s*\[?(\w+)\]?\s*(?:\(\s*(\w+)\s*(?:,\s*(\d+))?)?")
        Dim b = m.Groups(1).Value, n = -1, sc = 0, st = 0
        If m.Groups(2).Success AndAlso IsNumeric(m.Groups(2).Value) Then n = CInt(m.Groups(2).Value)
        If m.Groups(3).Success Then sc = CInt(m.Groups(3).Value)
        If style IsNot Nothing AndAlso style IsNot DBNull.Value Then st = CInt(style)
        If TypeOf v Is Boolean Then v = If(CBool(v), 1L, 0L)
        If TypeOf v Is Guid Then v = v.ToString().ToUpperInvariant()
        If TypeOf v Is DateTime Then v = CDate(v).ToString(IsoFmt, Inv)
        Dim s = TryCast(v, String)
        Dim fail = Function() New TsqlError(245, "Conversion failed when converting the value '" & Convert.ToString(v, Inv) & "' to data type " & b.ToLowerInvariant() & ".")
        Select Case b
            Case "INT", "BIGINT", "SMALLINT", "TINYINT", "INTEGER"
                If s IsNot Nothing Then
                    Dim l As Long
                    If Not Long.TryParse(s.Trim(), NumberStyles.Integer, Inv, l) Then Throw fail()
                    ' Every integer type returns a Long with no range check here, so 300 cast to
                    ' TINYINT gives 300; SQL Server raises an arithmetic overflow error.
                    Return l
                End If
                Return CLng(Math.Truncate(Convert.ToDouble(v, Inv)))
            Case "BIT"
                If s IsNot Nothing Then
                    If s.Trim() = "1" OrElse s.Trim().ToUpperInvariant() = "TRUE" Then Return 1L
                    If s.Trim() = "0" OrElse s.Trim().ToUpperInvariant() = "FALSE" Then Return 0L
                    Throw fail()
                End If
                Return If(Convert.ToDouble(v, Inv) <> 0, 1L, 0L)
            Case "DECIMAL", "NUMERIC", "MONEY", "SMALLMONEY", "FLOAT", "REAL"
                Dim d As Double
                If s IsNot Nothing Then
                    If Not Double.TryParse(s.Trim(), NumberStyles.Float, Inv, d) Then Throw fail()
                Else
                    d = Convert.ToDouble(v, Inv)
                End If
                ' DECIMAL and NUMERIC round to the scale and return a Double, with no precision
                ' check. SQL Server keeps an exact decimal and raises an overflow when the value
                ' exceeds the declared precision.
                If b = "DECIMAL" OrElse b = "NUMERIC" Then d = Math.Round(d, sc, MidpointRounding.AwayFromZero)
                Return d
            Case "DATETIME", "DATE", "SMALLDATETIME", "DATETIME2", "DATETIMEOFFSET"
                ' A number becomes days after 1900-01-01 for every date type, including DATE, and
                ' keeps any fraction as a time part. SQL Server allows this for DATETIME but
                ' refuses an explicit int-to-DATE conversion with error 529.
                If s Is Nothing Then Return New DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v, Inv)).ToString(IsoFmt, Inv)
                Dim d = ParseDate(s, st)
                Return If(b = "DATE", d.Date, d).ToString(IsoFmt, Inv)
            Case "CHAR", "NCHAR", "VARCHAR", "NVARCHAR", "TEXT", "NTEXT", "SYSNAME", "XML"
                If s IsNot Nothing AndAlso st > 0 AndAlso IsIsoDate(s) Then s = FormatDate(DateTime.ParseExact(s, Iso, Inv, DateTimeStyles.None), st)
                If s Is Nothing Then s = If(TypeOf v Is Byte(), Encoding.Unicode.GetString(CType(v, Byte())), Lit(v))
                ' A missing length leaves the text uncut here, whereas SQL Server's CAST and
                ' CONVERT treat CHAR and VARCHAR without a length as length 30.
                Return If(n > 0 AndAlso s.Length > n, s.Substring(0, n), s)
            Case "UNIQUEIDENTIFIER", "GUID"
                Dim g As Guid
                If TypeOf v Is Byte() AndAlso CType(v, Byte()).Length = 16 Then Return New Guid(CType(v, Byte())).ToString().ToUpperInvariant()
                If s Is Nothing OrElse Not Guid.TryParse(s, g) Then Throw fail()
                Return g.ToString().ToUpperInvariant()
            Case "VARBINARY", "BINARY", "IMAGE"
                ' Text always becomes UTF-16 bytes here. SQL Server uses the code page for VARCHAR
                ' and UTF-16 only for NVARCHAR.
                If s IsNot Nothing Then Return Encoding.Unicode.GetBytes(s)
        End Select
        Return v
    End Function

    ''' <summary>A .NET value in the form SQLite stores: Long, Double, String (dates ISO), Byte() or DBNull.</summary>
    Function ToDb(v As Object) As Object
        If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString(IsoFmt, Inv)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return Convert.ToDouble(v, Inv)
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return Convert.ToInt64(v)
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        Return v
    End Function
End Module

''' <summary>CONVERT and CAST, run by SQLite for each row. Errors are kept for the session, not thrown through SQLite.</summary>
<SqliteFunction(Name:="TSQL_CONVERT", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class FnConvert
    Inherits SqliteFunction
    Public Overrides Function Invoke(a As Object()) As Object
        Try
            Return Conv.ToType(CStr(a(0)), a(1), a(2))
        Catch ex As Exception
            If Session.Current IsNot Nothing Then Session.Current.FuncError = ex
            ' A failed conversion yields NULL for that row, and SQLite goes on with the query. SQL
            ' Server instead ends the statement with the error.
            Return DBNull.Value
        End Try
    End Function
End Class

''' <summary>APP_NAME(): the Application Name of the connection that runs the query (also inside views).</summary>
<SqliteFunction(Name:="APP_NAME", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class FnAppName
    Inherits SqliteFunction
    Public Overrides Function Invoke(a As Object()) As Object
        Return If(Session.Current Is Nothing, CObj(DBNull.Value), Session.Current.AppName)
    End Function
End Class

''' <summary>NOCASE replaced by a case-insensitive compare for all letters (SQLite's own folds only ASCII), like SQL Server's CI collations.</summary>
<SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
Public Class FnNoCase
    Inherits SqliteFunction
    Public Overrides Function Compare(a As String, b As String) As Integer
        ' An ordinal, case-folded compare orders by code point and is accent-sensitive only in a
        ' binary sense. SQL Server's CI collations sort linguistically, so ORDER BY results can
        ' differ.
        Return String.Compare(a, b, StringComparison.OrdinalIgnoreCase)
    End Function
End Class

''' <summary>The database list, kept in master.db's tsql_databases; each database is the file NAME.db in the folder.</summary>
Public Module Catalog
    Public Folder As String
    Private M As SqliteConnection

    Sub Init(f As String)
        Folder = f
        Directory.CreateDirectory(f)
        M = New SqliteConnection("Data Source=" & PathOf("master") & ";Version=3;Journal Mode=WAL;")
        M.Open()
        Run("CREATE TABLE IF NOT EXISTS tsql_databases(database_id INTEGER PRIMARY KEY, name TEXT NOT NULL UNIQUE COLLATE NOCASE, create_date TEXT)")
        Run("CREATE TABLE IF NOT EXISTS tsql_dboptions(name TEXT COLLATE NOCASE, opt TEXT, PRIMARY KEY (name, opt))")
        Dim k = 1
        For Each n In {"master", "tempdb", "model", "msdb"}
            Run("INSERT OR IGNORE INTO tsql_databases VALUES (" & k & ", '" & n & "', '" & Date.Now.ToString(IsoFmt, Inv) & "')")
            k += 1
        Next
        For Each fp In Directory.GetFiles(f, "*.db")
            Dim n = Path.GetFileNameWithoutExtension(fp)
            If Find(n) Is Nothing Then Run("INSERT INTO tsql_databases(name, create_date) VALUES (" & Lit(n) & ", '" & File.GetCreationTime(fp).ToString(IsoFmt, Inv) & "')")
        Next
    End Sub

    Private Function Run(sql As String) As Object
        SyncLock M
            Using c As New SqliteCommand(sql, M)
                Return c.ExecuteScalar()
            End Using
        End SyncLock
    End Function

    Function PathOf(name As String) As String
        Return Path.Combine(Folder, name & ".db")
    End Function

    ''' <summary>The database's name as listed, or Nothing.</summary>
    Function Find(name As String) As String
        Dim r = Run("SELECT name FROM tsql_databases WHERE name = " & Lit(name))
        Return If(r Is Nothing OrElse r Is DBNull.Value, Nothing, CStr(r))
    End Function

    Sub Create(name As String)
        If Find(name) IsNot Nothing Then Throw New TsqlError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        If name = "" OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Throw New TsqlError(102, "Incorrect syntax near '" & name & "'.")
        Using c As New SqliteConnection("Data Source=" & PathOf(name) & ";Version=3;Journal Mode=WAL;")
            c.Open()
        End Using
        Run("INSERT INTO tsql_databases(name, create_date) VALUES (" & Lit(name) & ", '" & Date.Now.ToString(IsoFmt, Inv) & "')")
    End Sub

    Sub Drop(name As String)
        Dim n = Find(name)
        ' Only master is protected here. SQL Server also refuses to drop tempdb, model and msdb
        ' with "Cannot drop a system database".
        If n Is Nothing OrElse n.ToLowerInvariant() = "master" Then Throw New TsqlError(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.")
        Run("DELETE FROM tsql_databases WHERE name = " & Lit(n))
        Run("DELETE FROM tsql_dboptions WHERE name = " & Lit(n))
        For Each ext In {"", "-wal", "-shm"}
            File.Delete(PathOf(n) & ext)
        Next
    End Sub

    ''' <summary>ALTER DATABASE ... SET READ_ONLY|READ_WRITE|AUTO_CLOSE ON|OFF|AUTO_SHRINK ON|OFF: kept in tsql_dboptions, shown by sys.databases.</summary>
    Sub SetOption(name As String, opt As String, onOff As String)
        Dim n = Find(name)
        If n Is Nothing Then Throw New TsqlError(5011, "User does not have permission to alter database '" & name & "', the database does not exist, or the database is not in a state that allows access checks.")
        If opt = "READ_ONLY" OrElse opt = "READ_WRITE" Then onOff = If(opt = "READ_ONLY", "ON", "OFF") : opt = "READ_ONLY"
        If Not {"READ_ONLY", "AUTO_CLOSE", "AUTO_SHRINK"}.Contains(opt) OrElse (onOff <> "ON" AndAlso onOff <> "OFF") Then Throw New TsqlError(50000, "ALTER DATABASE SET " & opt & " is not supported by the SQL Server stand-in.")
        If onOff = "ON" Then Run("INSERT OR IGNORE INTO tsql_dboptions VALUES (" & Lit(n) & ", " & Lit(opt) & ")") Else Run("DELETE FROM tsql_dboptions WHERE name = " & Lit(n) & " AND opt = " & Lit(opt))
    End Sub

    ''' <summary>Rows of (database_id, name, create_date, is_read_only, is_auto_close_on, is_auto_shrink_on).</summary>
    Function List() As List(Of Object())
        Dim l As New List(Of Object())
        SyncLock M
            Using c As New SqliteCommand("SELECT database_id, d.name, create_date" & String.Concat({"READ_ONLY", "AUTO_CLOSE", "AUTO_SHRINK"}.Select(Function(o) ", EXISTS (SELECT * FROM tsql_dboptions o WHERE o.name = d.name AND opt = '" & o & "')")) & " FROM tsql_databases d ORDER BY database_id", M), r = c.ExecuteReader()
                While r.Read()
                    l.Add({r.GetValue(0), r.GetValue(1), r.GetValue(2), r.GetValue(3), r.GetValue(4), r.GetValue(5)})
                End While
            End Using
        End SyncLock
        Return l
    End Function
End Module
