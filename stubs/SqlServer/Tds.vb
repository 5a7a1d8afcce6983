' Stand-in for SQL Server: the TDS 7.4 side (listener, pre-login, LOGIN7, SQL batches, RPC, transaction requests, tokens).

Module Program
    Public LoginUser, LoginPassword As String

    Sub Main(args As String())
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: mono SqlServer.exe <port> <datafolder> <user> <password> [database ...]")
            Environment.Exit(2)
        End If
        LoginUser = args(2) : LoginPassword = args(3)
        SqliteFunction.RegisterFunction(GetType(FnConvert))
        SqliteFunction.RegisterFunction(GetType(FnAppName))
        SqliteFunction.RegisterFunction(GetType(FnNoCase))
        Catalog.Init(Path.GetFullPath(args(1)))
        For i = 4 To args.Length - 1
            If Catalog.Find(args(i)) Is Nothing Then Catalog.Create(args(i))
        Next
        Dim l As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        l.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & args(0) & ", data in " & Catalog.Folder)
        Dim spid = 50
        Do
            Dim s As New Session(l.AcceptTcpClient(), Interlocked.Increment(spid))
            Dim th As New Thread(AddressOf s.Run) With {.IsBackground = True}
            th.Start()
        Loop
    End Sub
End Module

''' <summary>A result column or parameter with its TDS type: int, bigint, smallint, tinyint, bit, float, decimal, datetime, nvarchar, varbinary, guid.</summary>
Public Class Col
    Public Name As String = "", Kind As String, Prec As Integer = 18, Scale As Integer
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    ''' <summary>Type from an SQLite declared type (the T-SQL type the table was made with), or Nothing.</summary>
    Sub FromDecl(decl As String)
        Dim m = Regex.Match(If(decl, "").ToUpperInvariant(), "^\s*(\w+)\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+))?)?")
        Dim b = m.Groups(1).Value
        Select Case b
            Case "INT", "INTEGER", "MEDIUMINT" : Kind = "int"
            Case "BIGINT" : Kind = "bigint"
            Case "SMALLINT" : Kind = "smallint"
            Case "TINYINT" : Kind = "tinyint"
            Case "BIT", "BOOLEAN" : Kind = "bit"
            Case "FLOAT", "REAL", "DOUBLE" : Kind = "float"
            Case "DECIMAL", "NUMERIC"
                Kind = "decimal"
                If m.Groups(2).Success Then Prec = Math.Min(38, CInt(m.Groups(2).Value))
                Scale = If(m.Groups(3).Success, CInt(m.Groups(3).Value), 0)
            Case "MONEY", "SMALLMONEY" : Kind = "decimal" : Prec = 19 : Scale = 4
            ' DATE, DATETIME2 and SMALLDATETIME columns all become the 8-byte legacy datetime
            ' here. SQL Server describes date and datetime2 with their own TDS types and ranges,
            ' and sends smalldatetime as a 4-byte value.
            Case "DATETIME", "DATE", "SMALLDATETIME", "DATETIME2" : Kind = "datetime"
            Case "VARBINARY", "BINARY", "IMAGE", "BLOB", "TIMESTAMP", "ROWVERSION" : Kind = "varbinary"
            Case "UNIQUEIDENTIFIER" : Kind = "guid"
            Case Else : If b.Contains("CHAR") OrElse b.Contains("TEXT") OrElse b = "XML" OrElse b = "SYSNAME" Then Kind = "nvarchar"
        End Select
    End Sub

    ''' <summary>Type from the values themselves (columns of expressions, which have no declared type).</summary>
    Sub Infer(vals As IEnumerable(Of Object))
        Dim v = vals.Where(Function(x) x IsNot Nothing AndAlso x IsNot DBNull.Value).ToList()
        Kind = "nvarchar"
        If v.Count = 0 Then Return
        If v.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Integer OrElse TypeOf x Is Short OrElse TypeOf x Is Byte) Then
            Kind = If(v.All(Function(x) Convert.ToInt64(x) >= Integer.MinValue AndAlso Convert.ToInt64(x) <= Integer.MaxValue), "int", "bigint")
        ElseIf v.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Double OrElse TypeOf x Is Decimal) Then
            Kind = "float"
        ElseIf v.All(Function(x) TypeOf x Is Boolean) Then
            Kind = "bit"
        ElseIf v.All(Function(x) TypeOf x Is DateTime OrElse (TypeOf x Is String AndAlso IsIsoDate(CStr(x)))) Then
            Kind = "datetime"
        ElseIf v.All(Function(x) TypeOf x Is Byte()) Then
            Kind = "varbinary"
        ElseIf v.All(Function(x) TypeOf x Is Guid) Then
            Kind = "guid"
        End If
    End Sub

    Function Coerce(v As Object) As Object
        If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
        Dim s = TryCast(v, String)
        Select Case Kind
            Case "int" : Return Convert.ToInt32(v, Inv)
            Case "bigint" : Return Convert.ToInt64(v, Inv)
            Case "smallint" : Return Convert.ToInt16(v, Inv)
            Case "tinyint" : Return Convert.ToByte(v, Inv)
            Case "bit" : Return If(s IsNot Nothing, CLng(ToType("BIT", s, Nothing)) <> 0, Convert.ToBoolean(v, Inv))
            Case "float" : Return Convert.ToDouble(v, Inv)
            Case "decimal" : Return Convert.ToDecimal(v, Inv)
            Case "datetime" : Return If(s IsNot Nothing, ParseDate(s, 0), Convert.ToDateTime(v, Inv))
            Case "varbinary" : Return If(s IsNot Nothing, Encoding.Unicode.GetBytes(s), CType(v, Byte()))
            Case "guid" : Return If(TypeOf v Is Guid, v, If(TypeOf v Is Byte(), New Guid(CType(v, Byte())), New Guid(s)))
        End Select
        If TypeOf v Is DateTime Then Return CDate(v).ToString(IsoFmt, Inv)
        If TypeOf v Is Byte() Then Return BitConverter.ToString(CType(v, Byte())).Replace("-", "")
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        Return If(s, Lit(v))
    End Function

    Sub WriteType(w As BinaryWriter)
        Select Case Kind
            Case "int" : w.Write(New Byte() {&H26, 4})
            Case "bigint" : w.Write(New Byte() {&H26, 8})
            Case "smallint" : w.Write(New Byte() {&H26, 2})
            Case "tinyint" : w.Write(New Byte() {&H26, 1})
            Case "bit" : w.Write(New Byte() {&H68, 1})
            Case "float" : w.Write(New Byte() {&H6D, 8})
            Case "decimal" : w.Write(New Byte() {&H6A, 17, CByte(Prec), CByte(Scale)})
            Case "datetime" : w.Write(New Byte() {&H6F, 8})
            ' Strings and binaries are always described as max-length types (0xFFFF, values sent
            ' as PLP chunks), whatever length the column was declared with. SQL Server sends the
            ' declared length and uses PLP only for the max types.
            Case "varbinary" : w.Write(New Byte() {&HA5, &HFF, &HFF})
            Case "guid" : w.Write(New Byte() {&H24, 16})
            Case Else : w.Write(New Byte() {&HE7, &HFF, &HFF}) : w.Write(Collation)
        End Select
    End Sub

    Sub WriteValue(w As BinaryWriter, v As Object)
        Dim isNull = v Is Nothing OrElse v Is DBNull.Value
        Select Case Kind
            Case "nvarchar", "varbinary", Nothing
                If isNull Then w.Write(ULong.MaxValue) : Return
                Dim b = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.Unicode.GetBytes(CStr(v)))
                w.Write(CULng(b.Length))
                If b.Length > 0 Then w.Write(CUInt(b.Length)) : w.Write(b)
                w.Write(0UI)
                Return
        End Select
        If isNull Then w.Write(CByte(0)) : Return
        Select Case Kind
            Case "int" : w.Write(CByte(4)) : w.Write(CInt(v))
            Case "bigint" : w.Write(CByte(8)) : w.Write(CLng(v))
            Case "smallint" : w.Write(CByte(2)) : w.Write(CShort(v))
            Case "tinyint" : w.Write(CByte(1)) : w.Write(CByte(v))
            Case "bit" : w.Write(CByte(1)) : w.Write(CByte(If(CBool(v), 1, 0)))
            Case "float" : w.Write(CByte(8)) : w.Write(CDbl(v))
            Case "guid" : w.Write(CByte(16)) : w.Write(CType(v, Guid).ToByteArray())
            Case "datetime"
                Dim d = CDate(v)
                Dim ticks = Math.Min(25919999L, CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                w.Write(CByte(8)) : w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)) : w.Write(CUInt(ticks))
            Case "decimal"
                Dim m = Decimal.Round(CDec(v), Scale, MidpointRounding.AwayFromZero)
                Dim b = Decimal.GetBits(Decimal.Truncate(Math.Abs(m) * CDec(Math.Pow(10, Scale))))
                ' The magnitude is always sent as 16 bytes with the top four zero, for a length of
                ' 17 whatever the precision. SQL Server sends 5, 9, 13 or 17 bytes according to
                ' the precision.
                w.Write(CByte(17)) : w.Write(CByte(If(m >= 0, 1, 0))) : w.Write(b(0)) : w.Write(b(1)) : w.Write(b(2)) : w.Write(0)
        End Select
    End Sub
End Class

Partial Public Class Session
    <ThreadStatic> Public Shared Current As Session
    Private ReadOnly Client As TcpClient, Net As NetworkStream
    Public ReadOnly Spid As Integer
    Public User As String = "", AppName As String = "", HostName As String = "", LoginDb As String = "master"
    Private ReadOnly Out As New MemoryStream
    Private ReadOnly W As BinaryWriter
    ''' <summary>Statements run inside an RPC or procedure answer with DONEINPROC.</summary>
    Private InProc As Boolean

    Sub New(c As TcpClient, id As Integer)
        Client = c : Net = c.GetStream() : Spid = id : W = New BinaryWriter(Out)
    End Sub

    Sub Run()
        Current = Me
        Try
            Do
                Dim typ, status As Integer
                Dim d = ReadMessage(typ, status)
                If d Is Nothing Then Exit Do
                If (status And &H18) <> 0 Then ResetSession()
                Select Case typ
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(d) Then Flush() : Exit Do
                    Case 1
                        Dim h = CInt(BitConverter.ToUInt32(d, 0))
                        InProc = False
                        Done(If(RunText(Encoding.Unicode.GetString(d, h, d.Length - h), New Frame), 0, 2), 0, 0)
                    Case 3 : Rpc(d)
                    Case 14 : TranRequest(d)
                    ' An attention is answered at once with a DONE carrying the acknowledge bit
                    ' 0x20. Nothing is cancelled, because each request here runs to completion
                    ' before the next message is read, whereas SQL Server stops the running batch.
                    Case 6 : Done(&H20, 0, 0)
                End Select
                Flush()
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("session " & Spid & ": " & ex.ToString())
        Finally
            CloseAll()
            Client.Close()
        End Try
    End Sub

    Private Function ReadMessage(ByRef typ As Integer, ByRef status As Integer) As Byte()
        Dim ms As New MemoryStream, first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then typ = h(0) : status = h(1) : first = False
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = Net.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    ''' <summary>Sends the tokens written so far as type-4 packets of at most 4096 bytes.</summary>
    Private Sub Flush()
        Dim d = Out.ToArray(), pos = 0, pid = 1
        Out.SetLength(0)
        If d.Length = 0 Then Return
        Do
            Dim n = Math.Min(4088, d.Length - pos), last = pos + n >= d.Length
            Dim h As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), CByte(Spid >> 8), CByte(Spid And 255), CByte(pid And 255), 0}
            Net.Write(h, 0, 8) : Net.Write(d, pos, n)
            pos += n : pid += 1
            If last Then Exit Do
        Loop
    End Sub

    Private Sub BVar(s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Sub Done(status As Integer, cmd As Integer, count As Long, Optional tok As Integer = &HFD)
        W.Write(CByte(tok)) : W.Write(CUShort(status)) : W.Write(CUShort(cmd)) : W.Write(count)
    End Sub

    ''' <summary>ERROR token (class over 10) or INFO token.</summary>
    Sub Message(number As Integer, cls As Integer, msg As String)
        If msg.Length > 4000 Then msg = msg.Substring(0, 4000)
        Dim srv = Environment.MachineName
        If srv.Length > 128 Then srv = srv.Substring(0, 128)
        W.Write(CByte(If(cls > 10, &HAA, &HAB))) : W.Write(CUShort(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + srv.Length * 2 + 1 + 4))
        ' State is fixed at 1, and the next line sends an empty procedure name and line number 1.
        ' SQL Server reports the actual state, procedure and line of the failing statement.
        W.Write(number) : W.Write(CByte(1)) : W.Write(CByte(cls))
        W.Write(CUShort(msg.Length)) : W.Write(Encoding.Unicode.GetBytes(msg)) : BVar(srv) : BVar("") : W.Write(1)
    End Sub

    Sub EnvChange(type As Integer, newV As String, oldV As String)
        W.Write(CByte(&HE3)) : W.Write(CUShort(3 + 2 * (newV.Length + oldV.Length))) : W.Write(CByte(type)) : BVar(newV) : BVar(oldV)
    End Sub

    Sub EnvChangeBin(type As Integer, newV As Byte(), oldV As Byte())
        W.Write(CByte(&HE3)) : W.Write(CUShort(3 + newV.Length + oldV.Length)) : W.Write(CByte(type))
        W.Write(CByte(newV.Length)) : W.Write(newV) : W.Write(CByte(oldV.Length)) : W.Write(oldV)
    End Sub

    ''' <summary>COLMETADATA and ROW tokens.</summary>
    Sub SendResult(cols As Col(), rows As List(Of Object()))
        W.Write(CByte(&H81)) : W.Write(CUShort(cols.Length))
        For Each c In cols
            W.Write(0) : W.Write(CUShort(1)) : c.WriteType(W) : BVar(c.Name)
        Next
        For Each r In rows
            W.Write(CByte(&HD1))
            For k = 0 To cols.Length - 1 : cols(k).WriteValue(W, r(k)) : Next
        Next
    End Sub

    ''' <summary>Answer to PRELOGIN: version 15.0.2000, encryption not supported, no instance, no MARS.</summary>
    Private Sub PreLogin()
        Dim opts As Byte()() = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim ids = {0, 1, 2, 4}, off = opts.Length * 5 + 1
        For k = 0 To opts.Length - 1
            W.Write(New Byte() {CByte(ids(k)), CByte(off >> 8), CByte(off And 255), 0, CByte(opts(k).Length)})
            off += opts(k).Length
        Next
        W.Write(CByte(255))
        For Each o In opts : W.Write(o) : Next
    End Sub

    Private Function Login(d As Byte()) As Boolean
        Dim str = Function(o As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, o), BitConverter.ToUInt16(d, o + 2) * 2)
        HostName = str(36) : User = str(40) : AppName = str(48)
        Dim po = BitConverter.ToUInt16(d, 44), pw(BitConverter.ToUInt16(d, 46) * 2 - 1) As Byte
        For k = 0 To pw.Length - 1
            Dim b = d(po + k) Xor &HA5
            pw(k) = CByte(((b << 4) Or (b >> 4)) And 255)
        Next
        Dim db = str(68)
        If db = "" Then db = "master"
        Dim found = Catalog.Find(db)
        If Not String.Equals(User, LoginUser, StringComparison.OrdinalIgnoreCase) OrElse Encoding.Unicode.GetString(pw) <> LoginPassword OrElse found Is Nothing Then
            If found Is Nothing AndAlso String.Equals(User, LoginUser, StringComparison.OrdinalIgnoreCase) Then Message(4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
            Message(18456, 14, "Login failed for user '" & User & "'.")
            Done(2, 0, 0)
            Return False
        End If
        LoginDb = found : Me.Db = found
        EnvChange(1, found, "master")
        EnvChange(2, "us_english", "")
        EnvChangeBin(7, Col.Collation, New Byte() {})
        Dim prog = "Microsoft SQL Server"
        W.Write(CByte(&HAD)) : W.Write(CUShort(1 + 4 + 1 + prog.Length * 2 + 4)) : W.Write(CByte(1))
        W.Write(New Byte() {&H74, 0, 0, 4}) : BVar(prog) : W.Write(New Byte() {15, 0, 7, 208})
        ' Packet size is always reported as 4096, and Flush always splits at 4096, ignoring the
        ' size the client asked for in LOGIN7. SQL Server normally grants the requested size.
        EnvChange(4, "4096", "4096")
        Done(0, 0, 0)
        Return True
    End Function

    Private Class RpcParam
        Public Name As String, Output As Boolean, Value As Object, Type As New Col
    End Class

    ''' <summary>RPC: sp_executesql (procedure id 10 or by name) or a stored procedure by name.</summary>
    Private Sub Rpc(d As Byte())
        Dim r As New BinaryReader(New MemoryStream(d))
        r.BaseStream.Position = r.ReadUInt32()
        Dim nl = r.ReadUInt16(), name As String
        If nl = &HFFFF Then
            Dim id = r.ReadUInt16()
            name = If(id = 10, "sp_executesql", "#" & id)
        Else
            name = Encoding.Unicode.GetString(r.ReadBytes(nl * 2))
        End If
        r.ReadUInt16()
        Dim ps As New List(Of RpcParam), f As Frame = Nothing
        InProc = True
        Dim ok = Guard(Sub()
                           While r.BaseStream.Position < d.Length
                               Dim p As New RpcParam
                               p.Name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                               p.Output = (r.ReadByte() And 1) <> 0
                               p.Value = ReadValue(r, p.Type)
                               ps.Add(p)
                           End While
                           If name.ToLowerInvariant() = "sp_executesql" OrElse name.ToLowerInvariant() = "dbo.sp_executesql" Then
                               f = New Frame
                               For k = 2 To ps.Count - 1
                                   f.Types(ps(k).Name) = ps(k).Type.Kind & If(ps(k).Type.Kind = "decimal", "(" & ps(k).Type.Prec & "," & ps(k).Type.Scale & ")", "")
                                   f.SetVar(ps(k).Name, ps(k).Value)
                               Next
                               If ps.Count > 0 Then ExecList(Parser.Parse(Convert.ToString(ps(0).Value)), f)
                           ElseIf name.StartsWith("#") Then
                               Throw New TsqlError(2812, "Could not find stored procedure '" & name & "'.")
                           Else
                               f = CallProc(name, ps.Select(Function(p) If(p.Name = "", Nothing, p.Name)).ToList(), ps.Select(Function(p) p.Value).ToList())
                           End If
                       End Sub)
        ' The return status is 0 on success and -6 on failure, whatever the procedure itself
        ' returned. SQL Server sends the value of the procedure's RETURN.
        W.Write(CByte(&H79)) : W.Write(If(ok, 0, -6))
        For k = 0 To ps.Count - 1
            Dim p = ps(k), v As Object = Nothing
            If Not p.Output OrElse f Is Nothing OrElse Not f.Vars.TryGetValue(p.Name, v) Then Continue For
            Try
                v = p.Type.Coerce(v)
            Catch
                p.Type.Kind = "nvarchar" : v = p.Type.Coerce(v)
            End Try
            W.Write(CByte(&HAC)) : W.Write(CUShort(k)) : BVar(p.Name) : W.Write(CByte(1)) : W.Write(0) : W.Write(CUShort(1))
            p.Type.WriteType(W) : p.Type.WriteValue(W, v)
        Next
        Done(If(ok, 0, 2), 0, 0, &HFE)
    End Sub

    Private Function ReadPlp(r As BinaryReader) As Byte()
        If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = CInt(r.ReadUInt32())
            If n = 0 Then Return ms.ToArray()
            ms.Write(r.ReadBytes(n), 0, n)
        Loop
    End Function

    ''' <summary>One RPC parameter: TYPE_INFO and value; c gets the type for the answer.</summary>
    Private Function ReadValue(r As BinaryReader, c As Col) As Object
        Dim t As Integer = r.ReadByte()
        Select Case t
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                Dim ti = r.ReadByte()
                c.Kind = If(t = &H26, If(ti = 1, "tinyint", If(ti = 2, "smallint", If(ti = 4, "int", "bigint"))), If(t = &H68, "bit", If(t = &H6D, "float", If(t = &H6E, "decimal", If(t = &H6F, "datetime", "guid")))))
                If t = &H6E Then c.Prec = 19 : c.Scale = 4
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                Select Case t
                    Case &H26 : Return If(n = 1, CLng(b(0)), If(n = 2, CLng(BitConverter.ToInt16(b, 0)), If(n = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6E : Return If(n = 4, BitConverter.ToInt32(b, 0) / 10000D, ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D)
                    Case &H6F
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                    Case Else : Return New Guid(b)
                End Select
            Case &H6A, &H6C
                r.ReadByte() : c.Prec = r.ReadByte() : c.Scale = r.ReadByte() : c.Kind = "decimal"
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim sign = r.ReadByte(), b = r.ReadBytes(n - 1), m(15) As Byte
                ' Only the low 12 bytes of the magnitude are kept, because a .NET Decimal holds 96
                ' bits, so any higher bytes are dropped. SQL Server accepts the full 38 digits.
                Array.Copy(b, m, Math.Min(b.Length, 12))
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), sign = 0, CByte(c.Scale))
            Case &H28, &H29, &H2A, &H2B
                Dim sc = If(t = &H28, 0, CInt(r.ReadByte()))
                c.Kind = "datetime"
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n), tl = If(t = &H28, 0, If(sc <= 2, 3, If(sc <= 4, 4, 5))), ticks = 0L
                For k = tl - 1 To 0 Step -1 : ticks = ticks * 256 + b(k) : Next
                Dim d = DateTime.MinValue.AddTicks(ticks * CLng(Math.Pow(10, 7 - sc)))
                If t <> &H29 Then d = d.AddDays(b(tl) + b(tl + 1) * 256 + b(tl + 2) * 65536)
                Return d
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = r.ReadUInt16(), bin = (t = &HA5 OrElse t = &HAD)
                If Not bin Then r.ReadBytes(5)
                c.Kind = If(bin, "varbinary", "nvarchar")
                Dim b As Byte()
                If max = &HFFFF Then
                    b = ReadPlp(r)
                Else
                    Dim n = r.ReadUInt16()
                    b = If(n = &HFFFF, Nothing, r.ReadBytes(n))
                End If
                If b Is Nothing Then Return DBNull.Value
                If bin Then Return b
                ' Single-byte strings are decoded as code page 1252, and the collation bytes
                ' skipped above are ignored. SQL Server uses the code page of the parameter's
                ' collation.
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(b), Encoding.GetEncoding(1252).GetString(b))
            Case &H63, &H23, &H22
                r.ReadInt32()
                If t <> &H22 Then r.ReadBytes(5)
                c.Kind = If(t = &H22, "varbinary", "nvarchar")
                Dim n = r.ReadInt32()
                If n = -1 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                Return If(t = &H22, CObj(b), If(t = &H63, Encoding.Unicode.GetString(b), Encoding.GetEncoding(1252).GetString(b)))
            Case &HF1
                If r.ReadByte() <> 0 Then
                    r.ReadBytes(r.ReadByte() * 2) : r.ReadBytes(r.ReadByte() * 2) : r.ReadBytes(r.ReadUInt16() * 2)
                End If
                c.Kind = "nvarchar"
                Dim b = ReadPlp(r)
                Return If(b Is Nothing, CObj(DBNull.Value), Encoding.Unicode.GetString(b))
        End Select
        Throw New TsqlError(8016, "The incoming RPC parameter has a TDS type (0x" & t.ToString("X2") & ") that this stand-in does not read.")
    End Function

    ''' <summary>Transaction manager request: begin (5), commit (7), rollback (8), save (9).</summary>
    Private Sub TranRequest(d As Byte())
        Dim r As New BinaryReader(New MemoryStream(d))
        r.BaseStream.Position = r.ReadUInt32()
        Dim req = r.ReadUInt16()
        Dim ok = Guard(Sub()
                           Select Case req
                               ' The isolation level and transaction name carried by a begin
                               ' request are never read. SQL Server applies them to the new
                               ' transaction.
                               Case 5 : BeginTran()
                               Case 7 : CommitTran()
                               Case 8, 9
                                   Dim nm = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                                   If req = 8 Then RollbackTran(nm) Else Exec(TranConn, "SAVEPOINT " & Q(nm))
                           End Select
                       End Sub)
        Done(If(ok, 0, 2), 0, 0)
    End Sub
End Class
