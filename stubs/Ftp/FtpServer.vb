' Stand-in for the Windows (IIS) FTP server: serves one folder on 127.0.0.1 with one login, passive mode and DOS-style LIST.
' Usage: Ftp.exe <port> <rootfolder> <user> <password>
Module FtpServer
    Private Root, UserName, Password As String

    Sub Main(args As String())
        Root = Path.GetFullPath(args(1)) : UserName = args(2) : Password = args(3)
        ' The listener binds to the loopback address only, so only clients on this machine can
        ' connect.
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("FTP stand-in on 127.0.0.1:" & args(0) & " serving " & Root)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Session(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ' Joins arg to the current folder and folds "." and ".."; the result never climbs above "/".
    Function Resolve(cwd As String, arg As String) As String
        Dim parts As New List(Of String)
        For Each seg In (If(arg.StartsWith("/"), "", cwd) & "/" & arg).Replace("\", "/").Split("/"c)
            If seg = "" OrElse seg = "." Then Continue For
            If seg = ".." Then
                If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
            Else
                parts.Add(seg)
            End If
        Next
        Return "/" & String.Join("/", parts)
    End Function

    ' IIS "MS-DOS" style: MM-dd-yy  hh:mmtt, then "<DIR>" or the size right-aligned, the name from column 39.
    Function DosLine(e As FileSystemInfo) As String
        Dim d = e.LastWriteTime.ToString("MM-dd-yy  hh:mmtt", CultureInfo.InvariantCulture)
        If TypeOf e Is DirectoryInfo Then Return d & "       <DIR>          " & e.Name
        Return d & String.Format("{0,21} ", CType(e, FileInfo).Length) & e.Name
    End Function

    ' 150, then the passive data connection is handed to work, then 226.
    Sub Transfer(w As StreamWriter, ByRef pasv As TcpListener, work As Action(Of Stream))
        If pasv Is Nothing Then w.WriteLine("425 Use PASV or EPSV first.") : Return
        w.WriteLine("150 Opening data connection.")
        Using data = pasv.AcceptTcpClient(), s = data.GetStream()
            work(s)
        End Using
        pasv.Stop() : pasv = Nothing
        w.WriteLine("226 Transfer complete.")
    End Sub

    Sub Session(client As TcpClient)
        Dim utf8 As New UTF8Encoding(False)
        Dim cwd = "/", user = "", loggedIn = False, pasv As TcpListener = Nothing
        Using client
            Dim r As New StreamReader(client.GetStream(), utf8)
            Dim w As New StreamWriter(client.GetStream(), utf8) With {.NewLine = vbCrLf, .AutoFlush = True}
            w.WriteLine("220 Microsoft FTP Service")
            Try
                Do
                    Dim line = r.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim sp = line.IndexOf(" "c)
                    Dim cmd = If(sp < 0, line, line.Substring(0, sp)).ToUpperInvariant()
                    Dim arg = If(sp < 0, "", line.Substring(sp + 1))
                    Console.WriteLine(If(cmd = "PASS", "PASS ***", line))
                    If Not loggedIn AndAlso Not {"USER", "PASS", "QUIT", "FEAT", "SYST", "OPTS", "NOOP"}.Contains(cmd) Then
                        w.WriteLine("530 Please login with USER and PASS.") : Continue Do
                    End If
                    If (cmd = "LIST" OrElse cmd = "NLST") AndAlso arg.StartsWith("-") Then arg = If(arg.Contains(" "), arg.Substring(arg.IndexOf(" "c) + 1), "")
                    If cmd = "CDUP" Then arg = ".."
                    Dim vpath = Resolve(cwd, arg)
                    Dim local = Path.Combine(Root, vpath.TrimStart("/"c))
                    Select Case cmd
                        Case "USER" : user = arg : loggedIn = False : w.WriteLine("331 Password required for " & arg & ".")
                        Case "PASS"
                            loggedIn = user = UserName AndAlso arg = Password
                            w.WriteLine(If(loggedIn, "230 User logged in.", "530 User cannot log in."))
                        Case "SYST" : w.WriteLine("215 Windows_NT")
                        Case "FEAT" : w.WriteLine("211-Extended features supported:" & vbCrLf & " SIZE" & vbCrLf & " MDTM" & vbCrLf & " UTF8" & vbCrLf & "211 END")
                        Case "OPTS", "NOOP", "TYPE", "MODE", "STRU" : w.WriteLine("200 Command okay.")
                        Case "PWD", "XPWD" : w.WriteLine("257 """ & cwd & """ is current directory.")
                        Case "CWD", "XCWD", "CDUP"
                            If Directory.Exists(local) Then cwd = vpath : w.WriteLine("250 CWD command successful.") Else w.WriteLine("550 The system cannot find the file specified.")
                        Case "PASV", "EPSV"
                            If pasv IsNot Nothing Then pasv.Stop()
                            pasv = New TcpListener(IPAddress.Loopback, 0)
                            pasv.Start()
                            Dim pp = CType(pasv.LocalEndpoint, IPEndPoint).Port
                            If cmd = "PASV" Then w.WriteLine("227 Entering Passive Mode (127,0,0,1," & (pp \ 256) & "," & (pp Mod 256) & ").") Else w.WriteLine("229 Entering Extended Passive Mode (|||" & pp & "|)")
                        Case "LIST", "NLST"
                            Dim entries As FileSystemInfo()
                            If Directory.Exists(local) Then
                                entries = New DirectoryInfo(local).GetFileSystemInfos().OrderBy(Function(x) x.Name, StringComparer.OrdinalIgnoreCase).ToArray()
                            ElseIf File.Exists(local) Then
                                entries = {New FileInfo(local)}
                            Else
                                w.WriteLine("550 The system cannot find the file specified.") : Continue Do
                            End If
                            Dim text As New StringBuilder
                            For Each e In entries
                                text.Append(If(cmd = "LIST", DosLine(e), e.Name)).Append(vbCrLf)
                            Next
                            Transfer(w, pasv, Sub(s) s.Write(utf8.GetBytes(text.ToString()), 0, utf8.GetByteCount(text.ToString())))
                        Case "RETR"
                            If Not File.Exists(local) Then w.WriteLine("550 The system cannot find the file specified.") : Continue Do
                            Transfer(w, pasv, Sub(s)
                                                  Using fs = File.OpenRead(local)
                                                      fs.CopyTo(s)
                                                  End Using
                                              End Sub)
                        Case "STOR"
                            If Not Directory.Exists(Path.GetDirectoryName(local)) OrElse Directory.Exists(local) Then w.WriteLine("550 The system cannot find the path specified.") : Continue Do
                            Transfer(w, pasv, Sub(s)
                                                  Using fs = File.Create(local)
                                                      s.CopyTo(fs)
                                                  End Using
                                              End Sub)
                        Case "DELE"
                            If File.Exists(local) Then File.Delete(local) : w.WriteLine("250 DELE command successful.") Else w.WriteLine("550 The system cannot find the file specified.")
                        Case "MKD", "XMKD"
                            If Directory.Exists(local) OrElse File.Exists(local) OrElse Not Directory.Exists(Path.GetDirectoryName(local)) Then
                                w.WriteLine("550 Cannot create a file when that file already exists.")
                            Else
                                Directory.CreateDirectory(local) : w.WriteLine("257 """ & vpath & """ directory created.")
                            End If
                        Case "RMD", "XRMD"
                            If vpath <> "/" AndAlso Directory.Exists(local) AndAlso Not Directory.EnumerateFileSystemEntries(local).Any() Then Directory.Delete(local) : w.WriteLine("250 RMD command successful.") Else w.WriteLine("550 The directory is not empty or does not exist.")
                        Case "SIZE", "MDTM"
                            If Not File.Exists(local) Then w.WriteLine("550 The system cannot find the file specified.") : Continue Do
                            w.WriteLine("213 " & If(cmd = "SIZE", New FileInfo(local).Length.ToString(), File.GetLastWriteTimeUtc(local).ToString("yyyyMMddHHmmss")))
                        Case "QUIT" : w.WriteLine("221 Goodbye.") : Exit Do
                        ' Active mode (PORT, EPRT), rename (RNFR, RNTO), APPE and REST all get 502
                        ' here, though the IIS FTP service supports them. Clients must use PASV or
                        ' EPSV for data connections.
                        Case Else : w.WriteLine("502 Command not implemented.")
                    End Select
                Loop
            Catch ex As Exception
            End Try
            If pasv IsNot Nothing Then pasv.Stop()
        End Using
    End Sub
End Module
