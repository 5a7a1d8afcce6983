' Stand-in for SQL Server: runs T-SQL statements by rewriting them for SQLite.

''' <summary>Variables of one batch, procedure or sp_executesql call; values in SQLite form.</summary>
Public Class Frame
    Public Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public Types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>SCOPE_IDENTITY(): the identity value last inserted in this scope.</summary>
    Public ScopeId As Object = DBNull.Value

    Sub SetVar(name As String, v As Object)
        Dim ty As String = Nothing
        If Types.TryGetValue(name, ty) AndAlso Not String.IsNullOrEmpty(ty) Then v = ToType(ty, v, Nothing)
        Vars(name) = ToDb(v)
    End Sub
End Class

Partial Public Class Session
    Public Db As String = "master"
    Public FuncError As Exception
    Private ReadOnly Conns As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Attached As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly TextCols As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)
    Private LastId As Object = DBNull.Value, RowCount As Long, NeedDbList As Boolean, NoCount As Boolean
    Private TranConn As SqliteConnection, TranCount As Integer, TranId As Long
    ''' <summary>Views that read other databases are kept in tsql_views and made as TEMP views on each connection; ViewGen tells sessions to remake them.</summary>
    Private Shared ViewGen As Integer
    Private ReadOnly Gens As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly CrossDbs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ' ---------- connections and plumbing ----------

    ''' <summary>The SQLite connection of a database (the current one by default), opened once per session with the catalog views.</summary>
    Private Function Conn(Optional name As String = Nothing) As SqliteConnection
        If name Is Nothing Then name = Db
        Dim c As SqliteConnection = Nothing
        If Not Conns.TryGetValue(name, c) Then
            c = New SqliteConnection("Data Source=" & Catalog.PathOf(name) & ";Version=3;Journal Mode=WAL;")
            c.Open()
            ' A connection waits at most 30 seconds for a locked database file and then fails,
            ' whereas SQL Server by default waits for a lock with no time limit.
            Exec(c, "PRAGMA busy_timeout=30000; CREATE TABLE IF NOT EXISTS tsql_procs(name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT, type TEXT NOT NULL DEFAULT 'P');" &
                 "CREATE TABLE IF NOT EXISTS tsql_views(name TEXT PRIMARY KEY COLLATE NOCASE, dbs TEXT, body TEXT);" & CatalogViews(name))
            Conns(name) = c
        End If
        Dim g As Integer
        If Not Gens.TryGetValue(name, g) OrElse g <> ViewGen Then
            Gens(name) = ViewGen
            Dim l As New List(Of String())
            Using cm As New SqliteCommand("SELECT name FROM temp.sqlite_master WHERE type = 'view' AND name IN (SELECT name FROM main.tsql_views) UNION ALL SELECT dbs || '|' || body FROM main.tsql_views", c), r = cm.ExecuteReader()
                While r.Read() : l.Add(r.GetString(0).Split("|"c)) : End While
            End Using
            For Each v In l
                Try
                    If v.Length = 1 Then Exec(c, "DROP VIEW temp." & Q(v(0))) : Continue For
                    For Each d In v(0).Split(","c) : AttachDb(d) : Next
                    Exec(c, String.Join("|", v.Skip(1)))
                Catch ex As Exception
                End Try
            Next
        End If
        Return c
    End Function

    ''' <summary>sys.* and INFORMATION_SCHEMA.* as temporary views over sqlite_master, pragma_table_info and tsql_procs.</summary>
    Private Shared Function CatalogViews(db As String) As String
        Dim from = " FROM (SELECT type, name, sql, rowid FROM main.sqlite_master UNION ALL SELECT type, name, sql, -rowid FROM temp.sqlite_master WHERE name IN (SELECT name FROM main.tsql_views)) m"
        Dim src = from & " WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%' AND m.name NOT IN ('tsql_procs','tsql_databases','tsql_views')"
        Dim cat = Lit(db) & " AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME"
        Dim sub4 = " AS SELECT name, object_id, schema_id, type, type_desc FROM sys_objects WHERE type = "
        Return "CREATE TEMP TABLE sys_databases(database_id INT, name NVARCHAR(128), create_date DATETIME, compatibility_level TINYINT, collation_name NVARCHAR(128), user_access TINYINT, user_access_desc NVARCHAR(60), is_read_only BIT, is_auto_close_on BIT, is_auto_shrink_on BIT, state TINYINT, state_desc NVARCHAR(60), recovery_model_desc NVARCHAR(60));" &
            "CREATE TEMP VIEW sys_objects AS SELECT m.name COLLATE NOCASE AS name, m.rowid AS object_id, 1 AS schema_id, CASE m.type WHEN 'table' THEN 'U' ELSE 'V' END AS type, CASE m.type WHEN 'table' THEN 'USER_TABLE' ELSE 'VIEW' END AS type_desc" & src &
            " UNION ALL SELECT name, 1000000 + rowid, 1, type, CASE type WHEN 'P' THEN 'SQL_STORED_PROCEDURE' WHEN 'FN' THEN 'SQL_SCALAR_FUNCTION' WHEN 'IF' THEN 'SQL_INLINE_TABLE_VALUED_FUNCTION' ELSE 'SQL_TABLE_VALUED_FUNCTION' END FROM main.tsql_procs;" &
            "CREATE TEMP VIEW sys_tables" & sub4 & "'U'; CREATE TEMP VIEW sys_views" & sub4 & "'V'; CREATE TEMP VIEW sys_procedures" & sub4 & "'P';" &
            "CREATE TEMP VIEW INFORMATION_SCHEMA_TABLES AS SELECT " & cat & ", CASE m.type WHEN 'table' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE" & src & ";" &
            "CREATE TEMP VIEW INFORMATION_SCHEMA_VIEWS AS SELECT " & cat & ", m.sql AS VIEW_DEFINITION, 'NONE' AS CHECK_OPTION, 'NO' AS IS_UPDATABLE" & src & " AND m.type = 'view';" &
            "CREATE TEMP VIEW INFORMATION_SCHEMA_COLUMNS AS SELECT " & cat & ", p.name COLLATE NOCASE AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT," &
            " CASE WHEN p.""notnull"" THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, replace(lower(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END), 'integer', 'int') AS DATA_TYPE," &
            " CASE WHEN upper(p.type) LIKE '%CHAR%' THEN CASE WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) ELSE -1 END END AS CHARACTER_MAXIMUM_LENGTH" &
            from & " JOIN pragma_table_info(m.name) p" & src.Substring(from.Length) & ";"
    End Function

    Private Sub RefreshDbList()
        Dim c = Conn()
        Exec(c, "DELETE FROM temp.sys_databases")
        For Each d In Catalog.List()
            Exec(c, "INSERT INTO temp.sys_databases VALUES (" & Lit(d(0)) & ", " & Lit(d(1)) & ", " & Lit(d(2)) & ", 150, 'Turkish_CI_AS', 0, 'MULTI_USER', " & d(3) & ", " & d(4) & ", " & d(5) & ", 0, 'ONLINE', 'SIMPLE')")
        Next
    End Sub

    Private Shared Sub Exec(c As SqliteConnection, sql As String)
        Using cmd As New SqliteCommand(sql, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A command on the current database with the frame's variables bound as @NAME.</summary>
    Private Function Cmd(sql As String, f As Frame) As SqliteCommand
        If NeedDbList Then NeedDbList = False : RefreshDbList()
        Dim c As New SqliteCommand(sql, Conn())
        If f IsNot Nothing Then
            For Each kv In f.Vars
                If sql.IndexOf(ParamName(kv.Key), StringComparison.Ordinal) >= 0 Then c.Parameters.Add(New SqliteParameter(ParamName(kv.Key)) With {.Value = kv.Value})
            Next
        End If
        FuncError = Nothing
        Return c
    End Function

    Private Shared Function ParamName(v As String) As String
        Return "@" & v.Substring(1).ToUpperInvariant()
    End Function

    Private Sub CheckFunc()
        If FuncError IsNot Nothing Then
            Dim e = FuncError
            FuncError = Nothing
            Throw e
        End If
    End Sub

    ''' <summary>Value of "SELECT expr" (expr already in SQLite form).</summary>
    Private Function Scalar(expr As String, f As Frame) As Object
        Using c = Cmd("SELECT " & expr, f)
            Dim v = c.ExecuteScalar()
            CheckFunc()
            Return If(v, DBNull.Value)
        End Using
    End Function

    Private Function Eval(t As List(Of Tok), f As Frame) As Object
        Return Scalar(Translate(t, f), f)
    End Function

    Private Sub DoneStmt(status As Integer, cmd As Integer, count As Long)
        Done(If(NoCount, status And Not &H10, status) Or 1, cmd, count, If(InProc, &HFF, &HFD))
    End Sub

    ''' <summary>Runs a batch; an error is sent as an ERROR token and False returned.</summary>
    Function RunText(text As String, f As Frame) As Boolean
        Return Guard(Sub() ExecList(Parser.Parse(text), f))
    End Function

    Function Guard(a As Action) As Boolean
        Try
            a()
            Return True
        Catch ex As Exception
            Dim num = 50000, msg = ex.Message
            If TypeOf ex Is TsqlError Then num = DirectCast(ex, TsqlError).Number Else MapError(msg, num)
            Message(num, 16, msg)
            Return False
        End Try
    End Function

    ''' <summary>SQLite's message as the SQL Server error a client expects.</summary>
    Private Shared Sub MapError(ByRef msg As String, ByRef num As Integer)
        Dim m = msg.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last().Trim(), g As Match
        msg = m
        g = Regex.Match(m, "^no such table: (?:\w+\.)?(.*)$")
        If g.Success Then num = 208 : msg = "Invalid object name '" & g.Groups(1).Value & "'." : Return
        g = Regex.Match(m, "^no such column: (.*)$")
        If g.Success Then num = 207 : msg = "Invalid column name '" & g.Groups(1).Value & "'." : Return
        g = Regex.Match(m, "near ""(.*)"": syntax error")
        If g.Success Then num = 102 : msg = "Incorrect syntax near '" & g.Groups(1).Value & "'." : Return
        g = Regex.Match(m, "(?:table|view|index) (\S+) already exists")
        If g.Success Then num = 2714 : msg = "There is already an object named '" & g.Groups(1).Value & "' in the database." : Return
        g = Regex.Match(m, "NOT NULL constraint failed: (\w+)\.(\S+)")
        If g.Success Then num = 515 : msg = "Cannot insert the value NULL into column '" & g.Groups(2).Value & "', table '" & g.Groups(1).Value & "'; column does not allow nulls. INSERT fails." : Return
        g = Regex.Match(m, "UNIQUE constraint failed: (.*)$")
        If g.Success Then num = 2627 : msg = "Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key (" & g.Groups(1).Value & ")." : Return
        g = Regex.Match(m, "no such function: (.*)$")
        If g.Success Then num = 195 : msg = "'" & g.Groups(1).Value & "' is not a recognized built-in function name." : Return
        g = Regex.Match(m, "ambiguous column name: (.*)$")
        If g.Success Then num = 209 : msg = "Ambiguous column name '" & g.Groups(1).Value & "'." : Return
        If m = "incomplete input" Then num = 102 : msg = "Incorrect syntax near the end of the statement." : Return
        g = Regex.Match(m, "duplicate column name: (.*)$")
        If g.Success Then num = 2705 : msg = "Column names in each table must be unique. Column name '" & g.Groups(1).Value & "' is specified more than once." : Return
    End Sub

    Private Sub ResetSession()
        If TranConn IsNot Nothing Then
            Try : Exec(TranConn, "ROLLBACK") : Catch : End Try
            TranConn = Nothing : TranCount = 0
        End If
        Db = LoginDb : NoCount = False
    End Sub

    Private Sub CloseAll()
        ResetSession()
        For Each c In Conns.Values
            Try : c.Close() : Catch : End Try
        Next
        Conns.Clear()
    End Sub

    ' ---------- transactions ----------

    Sub BeginTran()
        TranCount += 1
        If TranConn IsNot Nothing Then Return
        TranConn = Conn()
        ' Only the current database's connection is in the transaction. Statements run on another
        ' database's connection after USE are outside it, unlike SQL Server.
        Exec(TranConn, "BEGIN")
        TranId += 1
        EnvChangeBin(8, BitConverter.GetBytes(TranId), New Byte() {})
    End Sub

    Sub CommitTran()
        If TranConn Is Nothing Then Throw New TsqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount -= 1
        If TranCount > 0 Then Return
        Dim c = TranConn
        TranConn = Nothing
        Exec(c, "COMMIT")
        EnvChangeBin(9, New Byte() {}, BitConverter.GetBytes(TranId))
    End Sub

    Sub RollbackTran(Optional savepoint As String = "")
        If TranConn Is Nothing Then Throw New TsqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        If savepoint <> "" Then
            Try
                ' A name SQLite has no savepoint for, such as the name given to BEGIN TRANSACTION,
                ' falls through to a full rollback. SQL Server does the same for the outer
                ' transaction's name but raises error 6401 for an unknown name.
                Exec(TranConn, "ROLLBACK TO " & Q(savepoint))
                Return
            Catch ex As SqliteException
            End Try
        End If
        Dim c = TranConn
        TranConn = Nothing : TranCount = 0
        Try : Exec(c, "ROLLBACK") : Catch : End Try
        EnvChangeBin(10, New Byte() {}, BitConverter.GetBytes(TranId))
    End Sub

    ' ---------- statements ----------

    Function ExecList(l As List(Of Stmt), f As Frame) As Boolean
        For Each s In l
            If Not ExecStmt(s, f) Then Return False
        Next
        Return True
    End Function

    Private Function ExecStmt(s As Stmt, f As Frame) As Boolean
        Select Case s.Kind
            Case "BLOCK" : Return ExecList(s.Body, f)
            Case "RETURN" : Return False
            Case "IF"
                If Truth(s.Toks, f) Then Return ExecStmt(s.ThenS, f)
                If s.ElseS IsNot Nothing Then Return ExecStmt(s.ElseS, f)
            Case "WHILE"
                Dim n = 0
                While Truth(s.Toks, f)
                    If Not ExecStmt(s.ThenS, f) Then Return False
                    n += 1
                    ' SQL Server has no cap on WHILE iterations. Here the millionth-plus turn
                    ' stops the batch with error 50000.
                    If n > 1000000 Then Throw New TsqlError(50000, "WHILE loop ran more than 1000000 times.")
                End While
            Case Else : ExecSimple(s.Toks, f, s.Src)
        End Select
        Return True
    End Function

    Private Function Truth(cond As List(Of Tok), f As Frame) As Boolean
        Dim v = Scalar("CASE WHEN " & Translate(cond, f) & " THEN 1 ELSE 0 END", f)
        Return v IsNot DBNull.Value AndAlso CLng(v) <> 0
    End Function

    Private Sub ExecSimple(t As List(Of Tok), f As Frame, src As String)
        Dim u1 = If(t.Count > 1, t(1).U, "")
        Select Case t(0).U
            Case "DECLARE"
                For Each it In SplitTop(t, 1, t.Count)
                    Dim k = If(it.Count > 1 AndAlso it(1).U = "AS", 2, 1), e = it.FindIndex(Function(x) x.U = "=")
                    If e < 0 Then e = it.Count
                    Dim ty = Join(it.Skip(k).Take(e - k))
                    If ty.StartsWith("TABLE") OrElse ty.StartsWith("CURSOR") Then Throw New TsqlError(50000, "DECLARE " & ty & " is not supported by the SQL Server stand-in.")
                    f.Types(it(0).T) = ty
                    f.SetVar(it(0).T, If(e < it.Count, Eval(it.GetRange(e + 1, it.Count - e - 1), f), DBNull.Value))
                Next
            Case "SET"
                If t(1).U = "NOCOUNT" Then NoCount = (t(2).U = "ON")
                If t.Count < 3 OrElse t(1).K <> "v"c Then Return   ' SET NOCOUNT and other options
                Dim name = t(1).T
                If Not f.Vars.ContainsKey(name) Then Throw Undeclared(name)
                Dim v = Eval(t.GetRange(3, t.Count - 3), f), op = t(2).U
                If op.Length = 2 Then
                    Dim old = f.Vars(name)
                    v = If(TypeOf old Is String OrElse TypeOf v Is String, Scalar("@A || @B", Nothing, old, v), Scalar("@A " & op(0) & " @B", Nothing, old, v))
                End If
                f.SetVar(name, v)
            Case "EXEC", "EXECUTE" : ExecCall(t, f)
            Case "USE" : UseDb(t(1).T)
            Case "PRINT" : Message(0, 0, Convert.ToString(Eval(t.GetRange(1, t.Count - 1), f), Inv))
            Case "BEGIN" : BeginTran() : DoneStmt(0, 0, 0)
            Case "COMMIT" : CommitTran() : DoneStmt(0, 0, 0)
            Case "ROLLBACK"
                RollbackTran(If(t.Count > 2 AndAlso t(2).K <> "o"c, t(2).T, ""))
                DoneStmt(0, 0, 0)
            Case "SAVE"
                If TranConn Is Nothing Then Throw New TsqlError(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")
                Exec(TranConn, "SAVEPOINT " & Q(t(t.Count - 1).T))
            Case "CREATE", "ALTER", "DROP", "TRUNCATE"
                TextCols.Clear()
                Ddl(t, f, src)
                DoneStmt(0, 0, 0)
            Case Else
                If t(0).U = "SELECT" AndAlso t.Count > 2 AndAlso t(1).K = "v"c AndAlso t(2).U = "=" Then AssignSelect(t, f) Else RunSql(Translate(t, f), f, t(0).U)
                If t(0).U = "INSERT" AndAlso RowCount > 0 Then SetIdentity(t, f)
        End Select
    End Sub

    ''' <summary>After an INSERT into a table with IDENTITY, its last value becomes the scope's SCOPE_IDENTITY() and the session's @@IDENTITY.</summary>
    Private Sub SetIdentity(t As List(Of Tok), f As Frame)
        Dim j As Integer, name = NameAt(t, If(t(1).U = "INTO", 2, 1), j)
        If CLng(Scalar("COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = " & Lit(name) & " AND sql LIKE '%AUTOINCREMENT%'", Nothing)) = 0 Then Return
        ' The row's identity is at or after the rowid SQLite gave it: an increment trigger moves it on.
        f.ScopeId = Scalar("MIN(rowid) FROM " & Q(name) & " WHERE rowid >= last_insert_rowid()", Nothing)
        LastId = f.ScopeId
    End Sub

    Private Function Scalar(expr As String, f As Frame, a As Object, b As Object) As Object
        Dim nf As New Frame
        nf.Vars("@A") = a : nf.Vars("@B") = b
        Return Scalar(expr, nf)
    End Function

    Private Shared Function Undeclared(name As String) As TsqlError
        Return New TsqlError(137, "Must declare the scalar variable """ & name & """.")
    End Function

    ''' <summary>Runs one statement; a result set goes to the client as COLMETADATA/ROW, else the row count as DONE.</summary>
    Private Sub RunSql(sql As String, f As Frame, verb As String)
        Using c = Cmd(sql, f), r = c.ExecuteReader()
            CheckFunc()
            If r.FieldCount > 0 Then
                Dim rows = ReadRows(r)
                CheckFunc()
                Dim cols(r.FieldCount - 1) As Col
                For k = 0 To cols.Length - 1
                    Dim nm = r.GetName(k)
                    ' A name that fails this pattern is sent as an unnamed column, such as an
                    ' alias with a space like [First Name]. SQL Server keeps any alias.
                    cols(k) = MakeCol(If(Regex.IsMatch(nm, "^[\p{L}_@#][\p{L}\d_@#$]*$"), nm, ""), r.GetDataTypeName(k), rows, k)
                Next
                SendResult(cols, rows)
                RowCount = rows.Count
                DoneStmt(&H10, &HC1, rows.Count)
            Else
                While r.Read() : End While
                r.Close()
                Dim code = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, verb)
                If code >= 0 Then
                    RowCount = r.RecordsAffected
                    DoneStmt(&H10, &HC3 + code, RowCount)
                Else
                    DoneStmt(0, 0, 0)
                End If
            End If
        End Using
    End Sub

    Private Shared Function ReadRows(r As SqliteDataReader) As List(Of Object())
        Dim rows As New List(Of Object())
        While r.Read()
            Dim v(r.FieldCount - 1) As Object
            For k = 0 To v.Length - 1
                Try
                    v(k) = r.GetValue(k)
                Catch
                    v(k) = r.GetString(k)
                End Try
            Next
            rows.Add(v)
        End While
        Return rows
    End Function

    ''' <summary>The column's type from its declared type when every value fits it, else from the values.</summary>
    Private Shared Function MakeCol(name As String, decl As String, rows As List(Of Object()), k As Integer) As Col
        Dim c As New Col With {.Name = name}
        c.FromDecl(decl)
        If c.Kind IsNot Nothing Then
            Try
                Dim conv = rows.Select(Function(r) c.Coerce(r(k))).ToList()
                For i = 0 To rows.Count - 1 : rows(i)(k) = conv(i) : Next
                Return c
            Catch
            End Try
        End If
        c.Infer(rows.Select(Function(r) r(k)))
        For Each r In rows : r(k) = c.Coerce(r(k)) : Next
        Return c
    End Function

    ''' <summary>SELECT @a = expr, ... [FROM ...]: the last row's values go to the variables.</summary>
    Private Sub AssignSelect(t As List(Of Tok), f As Frame)
        Dim e = 1, d = 0
        While e < t.Count
            If t(e).U = "(" Then d += 1
            If t(e).U = ")" Then d -= 1
            If d = 0 AndAlso {"FROM", "WHERE", "ORDER", "GROUP", "HAVING", "UNION"}.Contains(t(e).U) Then Exit While
            e += 1
        End While
        Dim names As New List(Of String), nt As New List(Of Tok) From {t(0)}
        For Each it In SplitTop(t, 1, e)
            If it.Count < 3 OrElse it(0).K <> "v"c OrElse it(1).U <> "=" Then Throw New TsqlError(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.")
            If Not f.Vars.ContainsKey(it(0).T) Then Throw Undeclared(it(0).T)
            names.Add(it(0).T)
            If nt.Count > 1 Then nt.Add(New Tok With {.K = "o"c, .T = ","})
            nt.AddRange(it.Skip(2))
        Next
        nt.AddRange(t.Skip(e))
        Using c = Cmd(Translate(nt, f), f), r = c.ExecuteReader()
            Dim rows = ReadRows(r)
            CheckFunc()
            If rows.Count > 0 Then
                For k = 0 To names.Count - 1 : f.SetVar(names(k), rows.Last()(k)) : Next
            End If
            RowCount = rows.Count
        End Using
        DoneStmt(&H10, &HC1, RowCount)
    End Sub

    ''' <summary>EXEC (@sql), EXEC sp_executesql ..., EXEC proc args.</summary>
    Private Sub ExecCall(t As List(Of Tok), f As Frame)
        If t.Count > 1 AndAlso t(1).U = "(" Then
            Dim k = CloseParen(t, 1)
            Dim text = Eval(t.GetRange(2, k - 2), f)
            ExecList(Parser.Parse(If(text Is DBNull.Value, "", CStr(text))), New Frame)
            Return
        End If
        Dim i = 1
        ' The procedure's RETURN value is never stored in this variable, so it keeps its old
        ' value, whereas SQL Server assigns the return status to it.
        If t.Count > 3 AndAlso t(1).K = "v"c AndAlso t(2).U = "=" Then i = 3   ' EXEC @ret = proc
        Dim name = NameAt(t, i, i)
        Dim names As New List(Of String), vals As New List(Of Object)
        If i < t.Count Then
            For Each a In SplitTop(t, i, t.Count)
                If a.Count = 0 Then Continue For
                Dim st = If(a.Count > 2 AndAlso a(0).K = "v"c AndAlso a(1).U = "=", 2, 0)
                Dim e = a.Skip(st).Where(Function(x) x.U <> "OUTPUT" AndAlso x.U <> "OUT").ToList()
                names.Add(If(st = 2, a(0).T, Nothing))
                vals.Add(Eval(e, f))
            Next
        End If
        If name.ToLowerInvariant() = "sp_executesql" Then
            Dim nf As New Frame, decl = If(vals.Count > 1 AndAlso vals(1) IsNot DBNull.Value, Tokenize(CStr(vals(1))), New List(Of Tok))
            Dim ps = SplitTop(decl, 0, decl.Count).Where(Function(p) p.Count > 0).ToList()
            For k = 0 To ps.Count - 1
                Dim pn = ps(k)(0).T
                nf.Types(pn) = Join(ps(k).Skip(1).Where(Function(x) x.U <> "OUTPUT" AndAlso x.U <> "OUT"))
                Dim ai = If(k + 2 < names.Count AndAlso names(k + 2) Is Nothing, k + 2, names.FindIndex(Function(x) x IsNot Nothing AndAlso String.Equals(x, pn, StringComparison.OrdinalIgnoreCase)))
                nf.SetVar(pn, If(ai >= 0, vals(ai), DBNull.Value))
            Next
            ' The batch runs in its own frame, nf, and nothing is copied back afterwards, so
            ' OUTPUT parameters leave the caller's variables unchanged, unlike SQL Server.
            If vals.Count > 0 Then ExecList(Parser.Parse(Convert.ToString(vals(0))), nf)
        Else
            ' The frame CallProc returns is dropped, so OUTPUT arguments keep their old values in
            ' the caller, where SQL Server writes the procedure's values back.
            CallProc(name, names, vals)
        End If
    End Sub

    ''' <summary>Runs a stored procedure kept in tsql_procs; arguments by position or by @name.</summary>
    Private Function CallProc(name As String, names As List(Of String), vals As List(Of Object)) As Frame
        name = name.Split("."c).Last().Trim("["c, "]"c)
        Dim pr As String = Nothing, body As String = Nothing
        Routine(name, "P", pr, body)
        If body Is Nothing Then Throw New TsqlError(2812, "Could not find stored procedure '" & name & "'.")
        Dim f As New Frame, decl = Tokenize(pr), idx = 0
        For Each p In SplitTop(decl, 0, decl.Count)
            If p.Count = 0 Then Continue For
            Dim pn = p(0).T, k = If(p.Count > 1 AndAlso p(1).U = "AS", 2, 1), e = p.FindIndex(Function(x) x.U = "=")
            If e < 0 Then e = p.Count
            f.Types(pn) = Join(p.Skip(k).Take(e - k).Where(Function(x) x.U <> "OUTPUT" AndAlso x.U <> "OUT" AndAlso x.U <> "READONLY"))
            ' Arguments that match no parameter, by name or by a position past the last parameter,
            ' are ignored without error, whereas SQL Server rejects them with error 8144 or 8145.
            Dim ai = names.FindIndex(Function(x) x IsNot Nothing AndAlso String.Equals(x, pn, StringComparison.OrdinalIgnoreCase))
            If ai < 0 AndAlso idx < names.Count AndAlso names(idx) Is Nothing Then ai = idx
            Dim v As Object = DBNull.Value
            If ai >= 0 Then
                v = vals(ai)
            ElseIf e < p.Count Then
                v = Eval(p.Skip(e + 1).Where(Function(x) x.U <> "OUTPUT" AndAlso x.U <> "OUT").ToList(), f)
            Else
                Throw New TsqlError(201, "Procedure or function '" & name & "' expects parameter '" & pn & "', which was not supplied.")
            End If
            f.SetVar(pn, v)
            idx += 1
        Next
        Dim was = InProc
        InProc = True
        Try
            ExecList(Parser.Parse(body), f)
        Finally
            InProc = was
        End Try
        Return f
    End Function

    ''' <summary>Parameters and body of the procedure or function of that type kept in tsql_procs; body stays Nothing when there is none.</summary>
    Private Sub Routine(name As String, type As String, ByRef pr As String, ByRef body As String)
        Using c = Cmd("SELECT params, body FROM tsql_procs WHERE type = " & Lit(type) & " AND name = " & Lit(name), Nothing), r = c.ExecuteReader()
            If r.Read() Then pr = r.GetString(0) : body = r.GetString(1)
        End Using
    End Sub

    Private Sub UseDb(name As String)
        Dim n = Catalog.Find(name)
        If n Is Nothing Then Throw New TsqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        Dim old = Db
        Db = n
        Conn()
        EnvChange(1, n, old)
        Message(5701, 0, "Changed database context to '" & n & "'.")
    End Sub

    ''' <summary>Reads a name of one to three parts at i; returns its last part, i moves past it.</summary>
    Private Shared Function NameAt(t As List(Of Tok), i As Integer, ByRef nxt As Integer) As String
        If i >= t.Count Then Throw New TsqlError(102, "Incorrect syntax near the end of the statement.")
        Dim n = t(i).T
        i += 1
        While i < t.Count AndAlso t(i).U = "."
            i += 1
            If i < t.Count AndAlso (t(i).K = "w"c OrElse t(i).K = "q"c) Then n = t(i).T : i += 1
        End While
        nxt = i
        Return n
    End Function

    ' ---------- DDL ----------

    Private Sub Ddl(t As List(Of Tok), f As Frame, src As String)
        Dim i = 1, alter = t(0).U = "ALTER"
        If t.Count > 3 AndAlso t(1).U = "OR" Then i = 3 : alter = True
        Dim what = t(i).U, j As Integer
        If what = "UNIQUE" OrElse what = "CLUSTERED" OrElse what = "NONCLUSTERED" Then what = "INDEX"
        Select Case t(0).U & " " & what
            Case "CREATE TABLE" : CreateTable(t, f)
            Case "ALTER TABLE" : AlterTable(t, f)
            Case "CREATE VIEW", "ALTER VIEW"
                Dim name = NameAt(t, i + 1, j), a = j, d = 0
                While a < t.Count AndAlso Not (d = 0 AndAlso t(a).U = "AS")
                    If t(a).U = "(" Then d += 1
                    If t(a).U = ")" Then d -= 1
                    a += 1
                End While
                If a >= t.Count Then Throw New TsqlError(156, "Incorrect syntax near the keyword 'VIEW'.")
                If alter Then DropView(name)
                CrossDbs.Clear()
                Dim sql = "VIEW " & Q(name) & If(j < a AndAlso t(j).U = "(", Translate(t.GetRange(j, a - j), f), "") & " AS " & Translate(t.GetRange(a + 1, t.Count - a - 1), f)
                If CrossDbs.Count = 0 Then
                    Exec(Conn(), "CREATE " & sql)
                Else
                    Exec(Conn(), "CREATE TEMP " & sql)
                    Exec(Conn(), "INSERT INTO tsql_views VALUES (" & Lit(name) & ", " & Lit(String.Join(",", CrossDbs)) & ", " & Lit("CREATE TEMP " & sql) & ")")
                    Interlocked.Increment(ViewGen) : Gens(Db) = ViewGen
                End If
            Case "DROP VIEW"
                For Each it In SplitTop(t, If(t(2).U = "IF", 4, 2), t.Count)
                    Dim name = NameAt(it, 0, j)
                    If Not DropView(name) AndAlso t(2).U <> "IF" Then Throw New TsqlError(3701, "Cannot drop the view '" & name & "', because it does not exist or you do not have permission.")
                Next
            Case "CREATE PROC", "CREATE PROCEDURE", "ALTER PROC", "ALTER PROCEDURE", "CREATE FUNCTION", "ALTER FUNCTION"
                Dim name = NameAt(t, i + 1, j), a = j, fn = what = "FUNCTION"
                While a < t.Count AndAlso t(a).U <> If(fn, "RETURNS", "AS") : a += 1 : End While
                If a + 1 >= t.Count Then Throw New TsqlError(102, "Incorrect syntax near '" & name & "'.")
                Dim ps = t.GetRange(j, a - j)
                If ps.Count > 0 AndAlso ps(0).U = "(" Then ps = ps.GetRange(1, CloseParen(ps, 0) - 1)
                Dim wi = ps.FindIndex(Function(x) x.U = "WITH")
                If wi >= 0 Then ps = ps.GetRange(0, wi)
                Dim exists = CLng(Scalar("COUNT(*) FROM tsql_procs WHERE name = " & Lit(name), Nothing)) > 0
                If exists AndAlso Not alter Then Throw New TsqlError(2714, "There is already an object named '" & name & "' in the database.")
                Dim pText = String.Join(" ", ps.Select(AddressOf TokText))
                ' A function keeps what follows RETURNS; its type is SQL Server's: FN scalar, IF inline table-valued, TF table-valued.
                Dim ty = If(Not fn, "P", If(t(a + 1).U = "TABLE", "IF", If(t(a + 1).K = "v"c, "TF", "FN")))
                Exec(Conn(), "INSERT OR REPLACE INTO tsql_procs(name, params, body, type) VALUES (" & Lit(name) & ", " & Lit(pText) & ", " & Lit(src.Substring(t(a + 1).P)) & ", " & Lit(ty) & ")")
            Case "CREATE DATABASE" : Catalog.Create(t(i + 1).T)
            Case "ALTER DATABASE" : Catalog.SetOption(If(t(2).U = "CURRENT", Db, t(2).T), If(t.Count > 4 AndAlso t(3).U = "SET", t(4).U, ""), If(t.Count > 5, t(5).U, ""))
            Case "DROP DATABASE"
                Dim n = Catalog.Find(t(t.Count - 1).T)
                Dim c As SqliteConnection = Nothing
                If n IsNot Nothing AndAlso Conns.TryGetValue(n, c) Then c.Close() : Conns.Remove(n)
                Catalog.Drop(t(t.Count - 1).T)
            Case "DROP PROC", "DROP PROCEDURE", "DROP FUNCTION"
                Dim ifx = t.Count > 3 AndAlso t(2).U = "IF", fn = what = "FUNCTION"
                For Each it In SplitTop(t, If(ifx, 4, 2), t.Count)
                    Dim name = NameAt(it, 0, j)
                    Using c = Cmd("DELETE FROM tsql_procs WHERE type " & If(fn, "<>", "=") & " 'P' AND name = " & Lit(name), Nothing)
                        If c.ExecuteNonQuery() = 0 AndAlso Not ifx Then Throw New TsqlError(3701, "Cannot drop the " & If(fn, "function", "procedure") & " '" & name & "', because it does not exist or you do not have permission.")
                    End Using
                Next
            ' DELETE keeps the table's row in sqlite_sequence, so an IDENTITY column goes on from
            ' its last value. SQL Server's TRUNCATE TABLE resets it to the seed.
            Case "TRUNCATE TABLE" : Exec(Conn(), "DELETE FROM " & Translate(t.GetRange(2, t.Count - 2), f))
            Case "CREATE INDEX"
                Dim o = t.FindIndex(Function(x) x.U = "ON"), p = t.FindIndex(o, Function(x) x.U = "(")
                ' Only the tokens up to the column list's closing parenthesis are kept, so
                ' INCLUDE, a filtering WHERE and WITH options are dropped. A filtered UNIQUE index
                ' therefore applies to every row here, not only to the filtered ones.
                Exec(Conn(), "CREATE " & If(t(1).U = "UNIQUE", "UNIQUE ", "") & "INDEX " & Q(NameAt(t, o - 1, j)) & " ON " & Translate(t.GetRange(o + 1, CloseParen(t, p) - o), f))
            Case "DROP INDEX"
                Dim o = t.FindIndex(Function(x) x.U = "ON")
                Exec(Conn(), "DROP INDEX " & If(t(2).U = "IF", "IF EXISTS ", "") & Q(NameAt(t, If(o > 0, o - 1, t.Count - 1), j)))
            Case "CREATE TRIGGER", "ALTER TRIGGER"
                Throw New TsqlError(50000, t(0).U & " " & what & " is not supported by the SQL Server stand-in.")
            Case Else
                Exec(Conn(), Translate(t, f))
        End Select
    End Sub

    Private Function DropView(name As String) As Boolean
        Dim n = CLng(Scalar("COUNT(*) FROM sqlite_master WHERE type = 'view' AND name = " & Lit(name), Nothing)) + CLng(Scalar("COUNT(*) FROM tsql_views WHERE name = " & Lit(name), Nothing))
        Exec(Conn(), "DROP VIEW IF EXISTS " & Q(name) & "; DELETE FROM tsql_views WHERE name = " & Lit(name))
        If n > 0 Then Interlocked.Increment(ViewGen) : Gens(Db) = ViewGen
        Return n > 0
    End Function

    Private Shared Function TokText(x As Tok) As String
        Select Case x.K
            Case "s"c : Return Lit(x.T)
            Case "q"c : Return "[" & x.T & "]"
            Case "x"c : Return "0x" & x.T
        End Select
        Return x.T
    End Function

    ''' <summary>CREATE TABLE: IDENTITY becomes INTEGER PRIMARY KEY AUTOINCREMENT, text columns get COLLATE NOCASE (SQL Server's CI collation), filegroups and index options go.</summary>
    Private Sub CreateTable(t As List(Of Tok), f As Frame)
        Dim j As Integer, name = NameAt(t, 2, j)
        If j >= t.Count OrElse t(j).U <> "(" Then Throw New TsqlError(102, "Incorrect syntax near '" & name & "'.")
        Dim defs As New List(Of String), pk As List(Of String) = Nothing, ident As String = Nothing, seed = 1L, incr = 1L
        For Each it In SplitTop(t, j + 1, CloseParen(t, j))
            If it.Count = 0 Then Continue For
            Dim a = If(it(0).U = "CONSTRAINT", 2, 0)
            Dim u = it(a).U
            If u = "PRIMARY" OrElse u = "UNIQUE" Then
                Dim p = it.FindIndex(a, Function(x) x.U = "(")
                Dim cols = SplitTop(it, p + 1, CloseParen(it, p)).Select(Function(c) c(0).T).ToList()
                ' SQLite lets a UNIQUE column hold any number of NULLs, while SQL Server allows
                ' only one.
                If u = "PRIMARY" Then pk = cols Else defs.Add("UNIQUE (" & String.Join(", ", cols.Select(AddressOf Q)) & ")")
            ElseIf u = "FOREIGN" OrElse u = "CHECK" Then
                defs.Add(Translate(StripOptions(it.GetRange(a, it.Count - a)), f))
            ElseIf u <> "INDEX" Then
                Dim isId = False
                defs.Add(ColDef(it, f, isId, seed, incr, False))
                If isId Then ident = it(0).T
            End If
        Next
        If pk IsNot Nothing AndAlso Not (ident IsNot Nothing AndAlso pk.Count = 1 AndAlso String.Equals(pk(0), ident, StringComparison.OrdinalIgnoreCase)) Then
            defs.Add(If(ident Is Nothing, "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", pk.Select(AddressOf Q)) & ")")
        End If
        Exec(Conn(), "CREATE " & If(name.StartsWith("#"), "TEMP ", "") & "TABLE " & Q(name) & " (" & String.Join(", ", defs) & ")")
        If ident IsNot Nothing AndAlso seed <> incr Then Exec(Conn(), "INSERT INTO sqlite_sequence(name, seq) VALUES (" & Lit(name) & ", " & (seed - incr) & ")")
        ' SQLite hands out the last value + 1; the trigger moves the new row on to the last value + increment.
        If ident IsNot Nothing AndAlso incr <> 1 Then Exec(Conn(), "CREATE TRIGGER " & Q("tsql_identity_" & name) & " AFTER INSERT ON " & Q(name) & " BEGIN UPDATE " & Q(name) & " SET " & Q(ident) & " = NEW." & Q(ident) & " + " & (incr - 1) & " WHERE rowid = NEW.rowid; END")
    End Sub

    ''' <summary>Drops CLUSTERED/NONCLUSTERED, WITH (...) and ON [filegroup] from a constraint.</summary>
    Private Shared Function StripOptions(t As List(Of Tok)) As List(Of Tok)
        Dim r As New List(Of Tok), i = 0
        While i < t.Count
            Dim u = t(i).U, nx = If(i + 1 < t.Count, t(i + 1).U, "")
            If u = "CLUSTERED" OrElse u = "NONCLUSTERED" Then
                i += 1
            ElseIf u = "WITH" AndAlso nx = "(" Then
                i = CloseParen(t, i + 1) + 1
            ElseIf u = "ON" AndAlso nx <> "DELETE" AndAlso nx <> "UPDATE" Then
                i += 2
            Else
                r.Add(t(i)) : i += 1
            End If
        End While
        Return r
    End Function

    ''' <summary>One column definition in SQLite form; the T-SQL type is kept as the declared type.</summary>
    Private Function ColDef(it As List(Of Tok), f As Frame, ByRef isId As Boolean, ByRef seed As Long, ByRef incr As Long, forAdd As Boolean) As String
        Dim i = 1, ty = "", notNull = False, hasDefault = False, extra As New StringBuilder, rest As New List(Of Tok)
        If i < it.Count AndAlso (it(i).K = "w"c OrElse it(i).K = "q"c) AndAlso it(i).U <> "AS" Then
            ty = it(i).T.ToUpperInvariant() : i += 1
            If i < it.Count AndAlso it(i).U = "(" Then
                Dim k = CloseParen(it, i), args = String.Join(",", it.Skip(i + 1).Take(k - i - 1).Where(Function(x) x.U <> ",").Select(Function(x) x.T))
                ' The length survives only as text in the declared type. SQLite stores longer
                ' values whole and does not pad CHAR(n), whereas SQL Server pads CHAR and rejects
                ' values that are too long.
                If args.ToUpperInvariant() <> "MAX" Then ty &= "(" & args & ")"
                i = k + 1
            End If
        End If
        While i < it.Count
            Dim u = it(i).U, nx = If(i + 1 < it.Count, it(i + 1).U, "")
            Select Case u
                Case "IDENTITY"
                    isId = True : i += 1
                    If i < it.Count AndAlso it(i).U = "(" Then
                        If it(i + 1).K = "n"c Then seed = CLng(it(i + 1).T)
                        If it(i + 2).U = "," AndAlso it(i + 3).K = "n"c Then incr = CLng(it(i + 3).T)
                        i = CloseParen(it, i) + 1
                    End If
                Case "NOT"
                    If nx = "NULL" Then notNull = True : i += 2 Else i += 3   ' NOT FOR REPLICATION
                Case "NULL", "CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL", "SPARSE", "ASC", "DESC" : i += 1
                Case "CONSTRAINT", "COLLATE" : i += 2
                Case "PRIMARY" : If Not forAdd Then extra.Append(" PRIMARY KEY")
                    i += 2
                Case "UNIQUE" : If Not forAdd Then extra.Append(" UNIQUE")
                    i += 1
                Case "WITH" : i = If(nx = "(", CloseParen(it, i + 1) + 1, i + 1)
                Case "ON" : If nx = "DELETE" OrElse nx = "UPDATE" Then rest.Add(it(i)) : i += 1 Else i += 2
                Case "DEFAULT"
                    hasDefault = True
                    Dim e = i + 1, k = e
                    If it(e).U = "(" Then k = CloseParen(it, e) Else If (it(e).U = "-" OrElse it(e).U = "+") AndAlso e + 1 < it.Count Then k = e + 1
                    extra.Append(" DEFAULT (" & Translate(it.GetRange(e, k - e + 1), f) & ")")
                    i = k + 1
                Case Else : rest.Add(it(i)) : i += 1
            End Select
        End While
        If isId AndAlso Not forAdd Then Return Q(it(0).T) & " INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT"
        Dim txt = Regex.IsMatch(ty, "CHAR|TEXT|XML|SYSNAME")
        ' With forAdd, NOT NULL without a DEFAULT is dropped and the new column stays nullable,
        ' whereas SQL Server keeps the constraint. COLLATE NOCASE folds only ASCII letters, so
        ' other letters compare case-sensitively, unlike Turkish_CI_AS.
        Return Q(it(0).T) & " " & ty & If(notNull AndAlso (hasDefault OrElse Not forAdd), " NOT NULL", "") & extra.ToString() &
            If(rest.Count > 0, " " & Translate(rest, f), "") & If(txt, " COLLATE NOCASE", "")
    End Function

    ''' <summary>ALTER TABLE: ADD columns and DROP COLUMN; constraint and ALTER COLUMN changes are accepted and ignored.</summary>
    Private Sub AlterTable(t As List(Of Tok), f As Frame)
        Dim j As Integer, name = NameAt(t, 2, j)
        If j >= t.Count Then Throw New TsqlError(102, "Incorrect syntax near '" & name & "'.")
        Select Case t(j).U
            Case "ADD"
                For Each it In SplitTop(t, j + 1, t.Count)
                    If it.Count > 0 AndAlso it(0).U = "COLUMN" Then it.RemoveAt(0)
                    If it.Count = 0 OrElse {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "DEFAULT", "INDEX"}.Contains(it(0).U) Then Continue For
                    ' The isId argument is a temporary, and ColDef omits PRIMARY KEY and UNIQUE
                    ' when forAdd is set. An added IDENTITY, PRIMARY KEY or UNIQUE column is
                    ' therefore a plain column whose existing rows get NULL or the default, where
                    ' SQL Server numbers them or enforces the key.
                    Exec(Conn(), "ALTER TABLE " & Q(name) & " ADD COLUMN " & ColDef(it, f, False, 0, 0, True))
                Next
            Case "DROP"
                If j + 1 < t.Count AndAlso t(j + 1).U = "COLUMN" Then
                    For Each it In SplitTop(t, j + 2, t.Count)
                        Exec(Conn(), "ALTER TABLE " & Q(name) & " DROP COLUMN " & Q(it(it.Count - 1).T))
                    Next
                End If
        End Select
    End Sub

    ' ---------- T-SQL to SQLite ----------

    Private Shared ReadOnly Hints As New HashSet(Of String) From {"NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "PAGLOCK", "XLOCK", "NOWAIT"}
    Private Shared ReadOnly Breaks As New HashSet(Of String) From {",", ";", "=", "<", ">", "<>", "<=", ">=", "!=", "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "THEN", "ELSE", "WHEN", "END", "CASE", "ON", "SET", "VALUES", "IS", "LIKE", "IN", "BETWEEN", "ORDER", "GROUP", "BY", "HAVING", "UNION", "JOIN", "INTO", "IF", "BEGIN", "RETURN", "EXEC", "PRINT", "INSERT", "UPDATE", "DELETE", "WITH", "ESCAPE", "DISTINCT", "TOP"}
    Private Shared ReadOnly StrFuncs As New HashSet(Of String) From {"CHAR", "NCHAR", "LTRIM", "RTRIM", "TRIM", "UPPER", "LOWER", "SUBSTRING", "REPLACE", "LEFT", "RIGHT", "APP_NAME", "DB_NAME", "SUSER_SNAME", "HOST_NAME", "STR", "QUOTENAME", "REPLICATE", "SPACE", "STUFF", "CONCAT", "FORMAT", "NEWID"}

    ''' <summary>Rewrites T-SQL tokens as SQLite SQL: names, N'..', TOP, hints, COLLATE, dbo./three-part names, catalog views, functions, + on strings.</summary>
    Function Translate(t As List(Of Tok), f As Frame) As String
        Dim sb As New StringBuilder, depth = 0, limits As New List(Of KeyValuePair(Of Integer, String)), i = 0, prevWord = "", rtrims As New List(Of Integer)
        While i < t.Count
            Dim x = t(i), u = x.U, nx = If(i + 1 < t.Count, t(i + 1).U, ""), s As String = Nothing
            Dim call0 = nx = "(" AndAlso i + 2 < t.Count AndAlso t(i + 2).U = ")"
            Select Case x.K
                Case "v"c : s = VarRef(x.T, f)
                Case "s"c : s = Lit(x.T)
                Case "x"c : s = "X'" & If(x.T.Length Mod 2 = 1, "0", "") & x.T & "'"
                Case "n"c : s = x.T
                Case "o"c
                    Select Case u
                        Case "("
                            If i + 2 < t.Count AndAlso Hints.Contains(t(i + 1).U) AndAlso t(i + 2).U = ")" Then i += 3 : Continue While
                            depth += 1 : s = "("
                        Case ")"
                            For Each l In limits.Where(Function(p) p.Key = depth).ToList()
                                sb.Append(" LIMIT " & l.Value) : limits.Remove(l)
                            Next
                            If rtrims.Remove(depth) Then sb.Append(") ")
                            depth -= 1 : s = ")"
                        ' One string operand turns the whole + into ||. So '1' + 1 gives '11'
                        ' here, while SQL Server converts the string to a number and gives 2.
                        Case "+" : s = If(StringPlus(t, i, f), "||", "+")
                        Case "!<" : s = ">="
                        Case "!>" : s = "<="
                        Case Else : s = x.T
                    End Select
                Case Else
                    If nx = "." Then
                        Dim parts As New List(Of String) From {x.T}, j = i
                        While j + 1 < t.Count AndAlso t(j + 1).U = "."
                            If j + 2 < t.Count AndAlso (t(j + 2).K = "w"c OrElse t(j + 2).K = "q"c OrElse t(j + 2).U = "*") Then
                                parts.Add(t(j + 2).T) : j += 2
                            ElseIf j + 2 < t.Count AndAlso t(j + 2).U = "." Then
                                parts.Add("") : j += 1
                            Else
                                Exit While
                            End If
                        End While
                        s = If(parts.Count = 2 AndAlso j + 1 < t.Count AndAlso t(j + 1).U = "(", ScalarFunc(parts(1), t, j + 1, f), Nothing)
                        If s Is Nothing Then s = MapName(parts) Else j = CloseParen(t, j + 1)
                        i = j
                    ElseIf x.K = "q"c Then
                        s = Q(x.T)
                    Else
                        Select Case u
                            Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP", "GETUTCDATE", "SYSUTCDATETIME"
                                s = "strftime('%Y-%m-%d %H:%M:%f','now'" & If(u.Contains("UTC"), "", ",'localtime'") & ")"
                                If call0 Then i += 2
                            Case "ISNULL" : s = "IFNULL"
                            Case "LEN"
                                s = If(nx = "(", "LENGTH(RTRIM", x.T)
                                If nx = "(" Then rtrims.Add(depth + 1)
                            Case "NCHAR" : s = If(nx = "(", "CHAR", x.T)
                            Case "CONVERT", "TRY_CONVERT", "CAST", "TRY_CAST"
                                If nx = "(" Then
                                    Dim k = CloseParen(t, i + 1), ty As String, ex As List(Of Tok), st = "NULL"
                                    If u.EndsWith("CAST") Then
                                        Dim a = k - 1, d = 0
                                        While a > i + 1 AndAlso Not (d = 0 AndAlso t(a).U = "AS")
                                            If t(a).U = ")" Then d += 1
                                            If t(a).U = "(" Then d -= 1
                                            a -= 1
                                        End While
                                        ty = Join(t.Skip(a + 1).Take(k - a - 1)) : ex = t.GetRange(i + 2, a - i - 2)
                                    Else
                                        Dim args = SplitTop(t, i + 2, k)
                                        ty = Join(args(0)) : ex = args(1)
                                        If args.Count > 2 Then st = Translate(args(2), f)
                                    End If
                                    s = "TSQL_CONVERT(" & Lit(ty) & ", " & Translate(ex, f) & ", " & st & ")"
                                    i = k
                                End If
                            Case "LEFT", "RIGHT", "CHARINDEX"
                                If nx = "(" Then
                                    Dim k = CloseParen(t, i + 1), args = SplitTop(t, i + 2, k).Select(Function(a) Translate(a, f)).ToList()
                                    ' A third CHARINDEX argument (the start position) is dropped,
                                    ' so the search always starts at the first character, unlike
                                    ' SQL Server.
                                    s = If(u = "LEFT", "SUBSTR(" & args(0) & ", 1, " & args(1) & ")", If(u = "RIGHT", "SUBSTR(" & args(0) & ", -(" & args(1) & "))", "INSTR(" & args(1) & ", " & args(0) & ")"))
                                    i = k
                                End If
                            Case "TOP"
                                If prevWord = "SELECT" OrElse prevWord = "DISTINCT" OrElse prevWord = "ALL" Then
                                    Dim k = If(nx = "(", CloseParen(t, i + 1), i + 1)
                                    ' PERCENT and WITH TIES are skipped just below. TOP 10 PERCENT
                                    ' therefore returns 10 rows, and rows tied with the last one
                                    ' are cut off, unlike SQL Server.
                                    limits.Add(New KeyValuePair(Of Integer, String)(depth, Translate(t.GetRange(i + 1, k - i), f)))
                                    i = k
                                    If i + 1 < t.Count AndAlso t(i + 1).U = "PERCENT" Then i += 1
                                    If i + 2 < t.Count AndAlso t(i + 1).U = "WITH" AndAlso t(i + 2).U = "TIES" Then i += 2
                                    s = ""
                                End If
                            Case "WITH" : If nx = "(" Then i = CloseParen(t, i + 1) + 1 : Continue While
                            ' An explicit COLLATE and its collation name are dropped, so the
                            ' comparison keeps the column's own collation (NOCASE for text)
                            ' whatever the clause asks for.
                            Case "COLLATE" : i += 2 : Continue While
                            Case "OBJECT_ID", "IDENT_CURRENT"
                                If nx = "(" AndAlso i + 2 < t.Count AndAlso t(i + 2).K = "s"c Then
                                    Dim k = CloseParen(t, i + 1), nm = Lit(t(i + 2).T.Split("."c).Last().Trim("["c, "]"c))
                                    ' Before the first insert, IDENT_CURRENT gives NULL here, or
                                    ' seed minus increment when CreateTable stored one. SQL Server
                                    ' gives the seed.
                                    s = If(u = "OBJECT_ID", "(SELECT object_id FROM sys_objects WHERE name = " & nm & If(k > i + 3 AndAlso t(k - 1).K = "s"c, " AND type = " & Lit(t(k - 1).T.Trim()), "") & ")", "(SELECT seq FROM sqlite_sequence WHERE name = " & nm & ")")
                                    i = k
                                End If
                            Case "SCOPE_IDENTITY" : If nx = "(" Then s = Lit(If(f Is Nothing, DBNull.Value, f.ScopeId)) : i = CloseParen(t, i + 1)
                            Case "DB_NAME" : If call0 Then s = Lit(Db) : i += 2
                            Case "SUSER_SNAME", "SUSER_NAME", "USER_NAME", "SYSTEM_USER", "CURRENT_USER"
                                s = Lit(User)
                                If call0 Then i += 2
                            Case "HOST_NAME" : If call0 Then s = Lit(HostName) : i += 2
                            ' The GUID is written into the SQL text once, so every row of the
                            ' statement gets the same value, while SQL Server's NEWID() gives each
                            ' row a new one.
                            Case "NEWID" : If call0 Then s = Lit(Guid.NewGuid().ToString().ToUpperInvariant()) : i += 2
                            Case "SERVERPROPERTY", "CONNECTIONPROPERTY"
                                If nx = "(" AndAlso i + 3 < t.Count AndAlso t(i + 2).K = "s"c AndAlso t(i + 3).U = ")" Then
                                    s = Lit(Prop(u, t(i + 2).T.ToUpperInvariant())) : i += 3
                                End If
                        End Select
                        If s Is Nothing Then s = Q(x.T)
                        prevWord = u
                    End If
            End Select
            If s <> "" Then sb.Append(s).Append(" "c)
            i += 1
        End While
        For Each l In limits : sb.Append(" LIMIT " & l.Value) : Next
        Return sb.ToString()
    End Function

    ''' <summary>dbo.name(args) at p of a scalar function whose body is one RETURN: its expression with the parameters replaced by the arguments, each cast to its declared type; Nothing when there is no such function.</summary>
    Private Function ScalarFunc(name As String, t As List(Of Tok), p As Integer, f As Frame) As String
        Dim pr As String = Nothing, body As String = Nothing
        Routine(name, "FN", pr, body)
        If body Is Nothing Then Return Nothing
        Dim b = Tokenize(body), st = b.FindIndex(Function(x) {"WITH", "AS", "BEGIN", "RETURN"}.Contains(x.U))
        Dim l = Parser.Parse(body.Substring(b(b.FindIndex(Function(x) x.U = "BEGIN" OrElse x.U = "RETURN")).P))
        If l.Count = 1 AndAlso l(0).Kind = "BLOCK" Then l = l(0).Body
        If l.Count <> 1 OrElse l(0).Kind <> "RETURN" Then Throw New TsqlError(50000, "Function '" & name & "': only a body of one RETURN is supported by the SQL Server stand-in.")
        Dim decl = Tokenize(pr), ps = SplitTop(decl, 0, decl.Count).Where(Function(x) x.Count > 0).ToList()
        Dim args = SplitTop(t, p + 1, CloseParen(t, p)).Where(Function(x) x.Count > 0).ToList()
        If args.Count <> ps.Count Then Throw New TsqlError(313, "An insufficient number of arguments were supplied for the procedure or function dbo." & name & ".")
        Dim e As New List(Of Tok)
        For Each x In l(0).Toks.Skip(1)
            Dim a = If(x.K = "v"c, ps.FindIndex(Function(q) String.Equals(q(0).T, x.T, StringComparison.OrdinalIgnoreCase)), -1)
            If a < 0 Then e.Add(x) Else e.AddRange(CastToks(args(a), ps(a).Skip(If(ps(a)(1).U = "AS", 2, 1)).TakeWhile(Function(y) y.U <> "=")))
        Next
        Return Translate(CastToks(e, b.Take(st)), f)
    End Function

    Private Shared Function CastToks(e As IEnumerable(Of Tok), ty As IEnumerable(Of Tok)) As List(Of Tok)
        Dim l = Tokenize("CAST((")
        l.AddRange(e) : l.AddRange(Tokenize(") AS")) : l.AddRange(ty) : l.AddRange(Tokenize(")"))
        Return l
    End Function

    Private Function Prop(fn As String, p As String) As Object
        Dim ep = TryCast(Client.Client.LocalEndPoint, IPEndPoint), rp = TryCast(Client.Client.RemoteEndPoint, IPEndPoint)
        If fn = "SERVERPROPERTY" Then
            Select Case p
                Case "SERVERNAME", "MACHINENAME", "INSTANCENAME" : Return If(p = "INSTANCENAME", CObj(DBNull.Value), Environment.MachineName)
                Case "PRODUCTVERSION" : Return "15.0.2000.5"
                Case "PRODUCTLEVEL" : Return "RTM"
                Case "EDITION" : Return "Developer Edition (64-bit)"
                Case "ENGINEEDITION" : Return 3L
                Case "COLLATION" : Return "Turkish_CI_AS"
            End Select
        Else
            Select Case p
                Case "LOCAL_NET_ADDRESS" : Return ep.Address.ToString()
                Case "CLIENT_NET_ADDRESS" : Return rp.Address.ToString()
                Case "LOCAL_TCP_PORT" : Return CLng(ep.Port)
                Case "NET_TRANSPORT" : Return "TCP"
                Case "PROTOCOL_TYPE" : Return "TSQL"
                Case "AUTH_SCHEME" : Return "SQL"
            End Select
        End If
        Return DBNull.Value
    End Function

    Private Function VarRef(v As String, f As Frame) As String
        Select Case v.ToUpperInvariant()
            Case "@@VERSION" : Return Lit("Microsoft SQL Server 2019 (RTM) - 15.0.2000.5 (stand-in on SQLite " & Conn().ServerVersion & ")")
            Case "@@IDENTITY" : Return Lit(LastId)
            Case "@@ROWCOUNT" : Return RowCount.ToString()
            Case "@@TRANCOUNT" : Return TranCount.ToString()
            Case "@@SPID" : Return Spid.ToString()
            Case "@@SERVERNAME" : Return Lit(Environment.MachineName)
            ' @@ERROR is always 0 here, whereas SQL Server gives the error number of the last
            ' statement.
            Case "@@ERROR", "@@FETCH_STATUS" : Return "0"
        End Select
        ' Other @@ functions, such as @@LANGUAGE, give NULL here instead of the value SQL Server
        ' returns.
        If v.StartsWith("@@") Then Return "NULL"
        If f Is Nothing OrElse Not f.Vars.ContainsKey(v) Then Throw Undeclared(v)
        Return ParamName(v)
    End Function

    ''' <summary>db.dbo.obj, dbo.obj, sys.x, INFORMATION_SCHEMA.x, alias.col.</summary>
    Private Function MapName(p As List(Of String)) As String
        For a = 0 To p.Count - 2
            Dim pu = p(a).ToUpperInvariant()
            If pu = "SYS" OrElse pu = "INFORMATION_SCHEMA" Then
                If p(a + 1).ToUpperInvariant() = "DATABASES" Then NeedDbList = True
                Return If(pu = "SYS", "sys_", "INFORMATION_SCHEMA_") & p(a + 1).ToLowerInvariant() & String.Concat(p.Skip(a + 2).Select(Function(x) "." & Q(x)))
            End If
        Next
        Dim k = p.Count, tail = ""
        If k = 4 AndAlso (p(1) = "" OrElse p(1).ToUpperInvariant() = "DBO") Then tail = "." & Q(p(3)) : k = 3
        If k = 3 AndAlso (p(1) = "" OrElse p(1).ToUpperInvariant() = "DBO") Then Return AttachDb(p(0)) & Q(p(2)) & tail
        If k = 2 AndAlso p(0).ToUpperInvariant() = "DBO" Then Return Q(p(1))
        Return String.Join(".", p.Select(Function(x) If(x = "*", x, Q(x))))
    End Function

    ''' <summary>"" for the current database, else "[db]." after attaching its file to this connection.</summary>
    Private Function AttachDb(name As String) As String
        Dim n = Catalog.Find(name)
        If n Is Nothing Then Throw New TsqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        If String.Equals(n, Db, StringComparison.OrdinalIgnoreCase) Then Return ""
        If Attached.Add(Db & "|" & n) Then Exec(Conn(), "ATTACH DATABASE " & Lit(Catalog.PathOf(n)) & " AS " & Q(n))
        CrossDbs.Add(n)
        Return Q(n) & "."
    End Function

    ''' <summary>Whether the + at i joins strings: some operand of its chain is a string literal, string variable, string function or text column.</summary>
    Private Function StringPlus(t As List(Of Tok), i As Integer, f As Frame) As Boolean
        For Each dirn In {-1, 1}
            Dim j = i + dirn, d = 0
            While j >= 0 AndAlso j < t.Count
                Dim x = t(j), u = x.U
                If u = "(" OrElse u = ")" Then
                    d += If((u = ")") = (dirn < 0), 1, -1)
                    If d < 0 Then Exit While
                ElseIf d = 0 Then
                    If Breaks.Contains(u) Then Exit While
                    Dim nx = If(j + 1 < t.Count, t(j + 1).U, "")
                    Select Case x.K
                        Case "s"c : Return True
                        Case "v"c
                            Dim ty As String = Nothing, v As Object = Nothing
                            If f IsNot Nothing AndAlso f.Types.TryGetValue(x.T, ty) AndAlso ty <> "" Then
                                If Regex.IsMatch(ty.ToUpperInvariant(), "CHAR|TEXT|SYSNAME|XML") Then Return True
                            ElseIf f IsNot Nothing AndAlso f.Vars.TryGetValue(x.T, v) AndAlso TypeOf v Is String Then
                                Return True
                            End If
                        Case "w"c, "q"c
                            If nx = "(" Then
                                If StrFuncs.Contains(u) Then Return True
                                If u.Contains("CONVERT") OrElse u.Contains("CAST") Then
                                    If t.Skip(j + 2).Take(CloseParen(t, j + 1) - j - 1).Any(Function(y) Regex.IsMatch(y.U, "^N?(VAR)?CHAR$|^N?TEXT$|^SYSNAME$")) Then Return True
                                End If
                            ElseIf nx <> "." AndAlso IsTextColumn(x.T) Then
                                Return True
                            End If
                    End Select
                End If
                j += dirn
            End While
        Next
        Return False
    End Function

    Private Function IsTextColumn(name As String) As Boolean
        Dim hs As HashSet(Of String) = Nothing
        If Not TextCols.TryGetValue(Db, hs) Then
            hs = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using c As New SqliteCommand("SELECT p.name, p.type FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table'", Conn()), r = c.ExecuteReader()
                While r.Read()
                    If Regex.IsMatch(r.GetString(1).ToUpperInvariant(), "CHAR|TEXT|XML|SYSNAME") Then hs.Add(r.GetString(0))
                End While
            End Using
            TextCols(Db) = hs
        End If
        Return hs.Contains(name)
    End Function
End Class
