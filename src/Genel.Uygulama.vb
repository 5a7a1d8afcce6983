' Module-wide helpers for a Windows Forms program: cursor handling, message pumping, program paths
' and assembly names, the report design folder read from the PARAMETRELER table, UI-thread and
' background-thread helpers, a one-shot timer, image fitting and string comparison.
' CursorGosterKilit is shared state: while it is set, CursorGosterDefault leaves the cursor alone
' unless told to unlock, and AppDoEvents puts back the cursor it saw before pumping messages.
Imports System.IO
Imports System.Windows.Forms

Partial Public Module Genel

    ''' <summary>
    ''' Passing True both resets the cursor and clears the lock; False resets it only when no lock
    ''' is set.
    ''' </summary>
    Public Sub CursorGosterDefault(ByVal kilidiKaldir As Boolean)
        If kilidiKaldir OrElse (CursorGosterKilit = False) Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If kilidiKaldir = True Then CursorGosterKilit = False
        End If
    End Sub

    Public Sub AppDoEvents()
        Dim cursorSimdikendurumu As Cursor = Nothing
        If CursorGosterKilit Then
            ' The cursor is captured only under the lock, because DoEvents may change
            ' Cursor.Current while messages are handled.
            cursorSimdikendurumu = System.Windows.Forms.Cursor.Current
        End If
        System.Windows.Forms.Application.DoEvents()
        If cursorSimdikendurumu IsNot Nothing Then System.Windows.Forms.Cursor.Current = cursorSimdikendurumu
    End Sub

    Public Function AppPath() As String
        Return Application.StartupPath
    End Function

    Public Function AppFullPath() As String
        ' Full path of the entry assembly's file; the three name helpers below check that it
        ' exists first.
        Return System.Reflection.Assembly.GetEntryAssembly().Location
    End Function

    ''' <summary>
    ''' Compares the calling assembly's name with the entry file name passed through KarakterSil
    ''' with the extension length. On a match the entry file's extension is appended; otherwise
    ''' ".dll" is assumed.
    ''' </summary>
    Public Function AppAktifModul() As String
        If Not File.Exists(AppFullPath()) Then Throw New Exception("Dosya dizin bilgisi alınamıyor!")

        Dim fi As New FileInfo(AppFullPath()),
            mName As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name

        If mName = KarakterSil(fi.Name, fi.Extension.Length, Enums.KarakterAlSil.Sondan) Then
            Return mName & fi.Extension
        Else
            Return mName & ".dll"
        End If
    End Function

    ''' <summary>
    ''' Same test as AppAktifModul but for the assembly holding this code; AppAktifProgram uses the
    ''' entry assembly.
    ''' </summary>
    Public Function AppCalistirilanModul() As String
        If Not File.Exists(AppFullPath()) Then Throw New Exception("Dosya dizin bilgisi alınamıyor!")

        Dim fi As New FileInfo(AppFullPath()),
            mName As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name

        If mName = KarakterSil(fi.Name, fi.Extension.Length, Enums.KarakterAlSil.Sondan) Then
            Return mName & fi.Extension
        Else
            Return mName & ".dll"
        End If
    End Function

    Public Function AppAktifProgram() As String
        If Not File.Exists(AppFullPath()) Then Throw New Exception("Dosya dizin bilgisi alınamıyor!")

        Dim fi As New FileInfo(AppFullPath()),
            mName As String = System.Reflection.Assembly.GetEntryAssembly.GetName.Name

        If mName = KarakterSil(fi.Name, fi.Extension.Length, Enums.KarakterAlSil.Sondan) Then
            Return mName & fi.Extension
        Else
            Return mName & ".dll"
        End If
    End Function

    Public Function AppNameModul() As String
        Return System.Reflection.Assembly.GetCallingAssembly().GetName().Name
    End Function

    Public Function AppNameProgram() As String
        Return System.Reflection.Assembly.GetEntryAssembly().GetName().Name
    End Function

    ''' <summary>
    ''' Dizayn parametrelerini PARAMETRELER tablosundan okur. DizaynYeri parametresi O gelmiş ise DizaynYolu parametresini, aksi halde program klasöründeki Rapor klasörünü verir.
    ''' </summary>
    Public Function DizaynKlasoru() As String
        ' Only the first row is read. An empty table throws rather than falling back to the Rapor
        ' folder, and query failures are rethrown with the original as InnerException.
        Dim sSQL As String = String.Empty
        sSQL += "SELECT DIZAYN_YERI, DIZAYN_YOLU" & vbNewLine
        sSQL += "FROM PARAMETRELER"

        Dim dtParam As DataTable = Nothing
        Try
            dtParam = Sql.Sql_Tablo(sSQL, False, True)
        Catch ex As Exception
            Throw New Exception("Dizayn parametreleri alınırken bir hata oluştu !", ex)
        End Try

        If dtParam.Rows.Count = 0 Then
            Throw New Exception("Dizayn parametreleri tanımsız !")
        End If

        Dim DizaynYeri As String = Sql.NULA(dtParam, 0, "DIZAYN_YERI")

        If DizaynYeri = "O" Then
            '- Ortak klasörünü gösteriyor
            Return Sql.NULA(dtParam, 0, "DIZAYN_YOLU")
        Else
            Return Path.Combine(AppPath(), "Rapor")
        End If
    End Function

    Public Function AppRoleKontrol(ByVal Role As System.Security.Principal.WindowsBuiltInRole) As Boolean
        Using WindowsIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
            Dim WindowsPrincipal As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(WindowsIdentity)
            Return WindowsPrincipal.IsInRole(Role)
        End Using
    End Function

    ''' <summary>
    ''' Thread'leri ana iş parçacığına göre kuyruğa alan yapıyı kullanarak Thread'ler üzerinden nesneleri günceller. Nesnelerin kilitlenmesini önler.
    ''' </summary>
    Public Sub InvokeYap(ByVal Nesne As System.ComponentModel.ISynchronizeInvoke, ByVal Eylem As Action)
        ' With no target, or when already on its owning thread, Eylem runs directly; otherwise
        ' Invoke blocks until the owning thread has run it.
        If Nesne IsNot Nothing Then
            If Nesne.InvokeRequired Then
                Nesne.Invoke(Eylem, Nothing)
                Exit Sub
            End If
        End If

        Eylem.Invoke()
    End Sub

    Public Function MainThreadMi() As Boolean
        Dim CurrentThread As Threading.Thread = Threading.Thread.CurrentThread

        ' All four must hold: an STA, non-background, non-pool thread whose managed id is 1.
        Return CurrentThread.GetApartmentState() = Threading.ApartmentState.STA AndAlso
               CurrentThread.ManagedThreadId = 1 AndAlso
               Not CurrentThread.IsBackground AndAlso
               Not CurrentThread.IsThreadPoolThread
    End Function

    ''' <summary>
    ''' On the main thread nothing happens; on any other thread only the RaiseTemaAyarla event is
    ''' raised.
    ''' </summary>
    Friend Sub BgWorkerTemaKontrol()
        '- Eğer ki arayüz oluşturan bir thread üzerinden bu olay başlatılmışsa bazı işlemler kitlenmesin diye ana thread'e tekrar paslıyoruz...
        If Genel.MainThreadMi() = False Then
            NFEvents.RaiseTemaAyarla()
            Exit Sub
        End If
    End Sub

    Public Function EnumListeVer(ByVal EnumTipi As Type) As List(Of ComboBoxKodTanimClassInt)
        Dim liste As New List(Of ComboBoxKodTanimClassInt)

        ' Adds one entry per value in GetValues order, pairing each value with its name; GetValues
        ' is called again on every pass.
        For a As Integer = 0 To UBound(System.Enum.GetValues(EnumTipi))
            liste.Add(New ComboBoxKodTanimClassInt(System.Enum.GetValues(EnumTipi)(a), System.Enum.GetName(EnumTipi, System.Enum.GetValues(EnumTipi)(a))))
        Next

        Return liste
    End Function

    ''' <summary>
    ''' Belli bir süre sonra bir işlemin gerçekleşmesini sağlar.
    ''' </summary>
    Public Sub TimerlaIslemYap(ByVal Sure As Integer, ByVal Method As Action)
        ' A Windows Forms timer ticks through the message loop of the thread that created it, so
        ' Method runs there and only while that thread pumps messages. Sure is in milliseconds and
        ' must be at least 1, or setting Interval throws.
        Dim timer As New Timer With {.Interval = Sure}

        AddHandler timer.Tick, Sub(sender As Object, e As EventArgs)
                                   ' The timer is disabled and disposed before Method is called,
                                   ' so it runs once even if Method is slow or pumps messages.
                                   timer.Enabled = False
                                   timer.Dispose()

                                   Method.Invoke()
                               End Sub

        timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Fits the source inside the target, keeping its aspect ratio, and centres it. For source
    ''' 400x200 (ratio 2) into 100x100 (ratio 1), the target ratio is smaller, so the height becomes
    ''' floor(100/2)=50 and y1=floor((100-50)/2)=25, drawing 100x50 at (0,25). The unfilled bands
    ''' stay transparent in the new ARGB bitmap. A wider target shrinks the width and centres
    ''' horizontally instead. The caller owns the returned bitmap.
    ''' </summary>
    Public Function ResizeImage(ByVal bmSource As Bitmap, ByVal TargetWidth As Integer, ByVal TargetHeight As Integer) As Bitmap
        Dim bmDest As New Bitmap(TargetWidth, TargetHeight, Imaging.PixelFormat.Format32bppArgb)
        Dim nSourceAspectRatio As Double = CDbl(bmSource.Width) / CDbl(bmSource.Height)
        Dim nDestAspectRatio As Double = CDbl(bmDest.Width) / CDbl(bmDest.Height)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim nDestWidth As Integer = bmDest.Width
        Dim nDestHeight As Integer = bmDest.Height
        If (nDestAspectRatio <> nSourceAspectRatio) Then
            If (nDestAspectRatio > nSourceAspectRatio) Then
                nDestWidth = CInt(Math.Floor(nSourceAspectRatio * nDestHeight))
                x1 = CInt(Math.Floor(CDbl(bmDest.Width - nDestWidth) / 2.0!))
            Else
                nDestHeight = CInt(Math.Floor(1 / nSourceAspectRatio * nDestWidth))
                y1 = CInt(Math.Floor(CDbl(bmDest.Height - nDestHeight) / 2.0!))
            End If

        End If

        Using grDest As Graphics = Graphics.FromImage(bmDest)
            grDest.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            grDest.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
            grDest.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            grDest.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            grDest.CompositingMode = Drawing2D.CompositingMode.SourceOver
            grDest.DrawImage(bmSource, x1, y1, nDestWidth, nDestHeight)
        End Using

        Return bmDest
    End Function

    ''' <summary>
    ''' Blank means null, empty or only whitespace: two blanks are equal, and a blank and a
    ''' non-blank are not. Otherwise the untrimmed strings are compared, so "a " and "A" differ
    ''' while "a" and "A" match under the default CurrentCultureIgnoreCase.
    ''' </summary>
    Public Function StrEqual(ByVal Str1 As String, ByVal Str2 As String, Optional ByVal Comparison As StringComparison = StringComparison.CurrentCultureIgnoreCase) As Boolean
        If String.IsNullOrEmpty(Trim(Str1)) AndAlso
           String.IsNullOrEmpty(Trim(Str2)) Then
            'Eğer ki, null stringlerin birbirine eşit olduğu söylenmek istenirse true değeri verilir.
            Return True
        ElseIf (Not String.IsNullOrEmpty(Trim(Str1)) AndAlso
                String.IsNullOrEmpty(Trim(Str2))) OrElse
               (String.IsNullOrEmpty(Trim(Str1)) AndAlso
                Not String.IsNullOrEmpty(Trim(Str2))) Then
            'Eğer ki null string ile değer kontrolü yapılıyorsa false değeri verilir.
            Return False
        Else
            Return String.Equals(Str1, Str2, Comparison)
        End If
    End Function

    Public Sub AppExit()
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Visual Studio tasarım modunda çalışırken true değeri verir, aksi halde false değeri verir.
    ''' </summary>
    Public Function dizaynModMu() As Boolean
        ' The second test reads as UsageMode = Designtime, since Not and <> cancel; either a
        ' devenv.exe host path or design-time usage gives True.
        Return System.Windows.Forms.Application.ExecutablePath.IndexOf("devenv.exe", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
               Not System.ComponentModel.LicenseManager.UsageMode <> System.ComponentModel.LicenseUsageMode.Designtime
    End Function

    ''' <summary>
    ''' TimeOut verilmezse kullanıcının TimeOutHataVer özelliğini pas geçiyor.
    ''' </summary>
    ''' <param name="timeOutHataVer">Belirtilen bir süre içerisinde iş parçacığı tamamlanamaz ise  hata vermek için kullanılır. False olduğunda işlem sessiz bir şekilde sonlandırılır.</param>
    Public Function threadIslem(ByVal islem As Action, Optional ByVal timeOut As Integer = 0, Optional ByVal timeOutHataVer As Boolean = True) As Boolean
        ' Runs islem on a background thread and waits up to timeOut milliseconds, or without limit
        ' when timeOut is 0 or less. An exception from islem is rethrown on the caller's thread.
        ' On timeout the thread keeps running, and the call throws or, with timeOutHataVer False,
        ' returns False. True means islem finished within the wait.
        Dim hata As Exception = Nothing
        Dim sonuc As Boolean = False
        ' The lambda captures hata and sonuc, and the caller reads them after Join returns.
        Dim _Islem As New Threading.Thread(Sub()
                                               Try
                                                   islem.Invoke()
                                                   sonuc = True
                                               Catch ex As Exception
                                                   hata = ex
                                               End Try
                                           End Sub)

        _Islem.IsBackground = True
        _Islem.Start()

        If timeOut > 0 Then
            _Islem.Join(timeOut)
        Else
            _Islem.Join()
        End If

        _Islem = Nothing

        If hata IsNot Nothing Then
            Throw hata
        Else
            If sonuc = False Then
                If timeOutHataVer = True AndAlso timeOut > 0 Then Throw New Exception("İşlem zaman aşımına uğradı !")
            End If
        End If

        Return sonuc
    End Function

    Public Sub objFocus(ByVal obj As Control)
        obj.Select()
        obj.Focus()

        Try
            ' Late-bound call: controls with a SelectAll method, such as TextBox, select their
            ' text; for others the missing-member exception is swallowed.
            CObj(obj).SelectAll()
        Catch ex As Exception

        End Try
    End Sub
End Module
