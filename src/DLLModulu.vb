' Loads plug-in assemblies (DLL files) at run time, admits them only when a stored license record
' and a demo-period record allow it, and reads descriptive properties from their classes through
' late binding. Tara, Ekle, Cagir, YetkiKontrol and Eklentileri all call Ayarlar.AyarKontrol and
' then obtain the assembly from DLLIslemleri.Yukle. Before that, those taking LisansKontrol run
' the module-level license check, and Ekle and Cagir also run the demo checks. Yukle keeps a
' shared cache, ListeDLL, keyed by path and by the file and pdb timestamps, so a module is read
' from disk again only when one of those changes; gecmisTemizle empties that cache. The HataFirlat
' flag decides whether a wait cursor, message boxes or thrown exceptions are used, and NetLog
' entries are written only when NetLogAl and, where a class is named, NetLogAlSinif allow it.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports DevExpress.XtraGrid
Imports DevExpress.Data
Imports TorriFen.v18.AyarlarModulu
Imports System.Management

''' <summary>
''' The module-level license and demo helpers are called by DLLIslemleri before it loads a DLL, and
''' they read their stored records through RaporReg, OpsiyonelStrCrypto and OpsiyonelStr.
''' </summary>
Public Module DLLModulu


    ''' <summary>
    ''' Verilen Yoldaki DLL dosyasının lisanslı olup olmadığını kontrol eder.
    ''' </summary>
    ''' <param name="DllYolu">DLL dosyasının yolu verilmelidir.</param>
    ''' <returns>Geriye True yada False döndürür.</returns>
    Public Function DllLisansliMi(ByVal DllYolu As String) As Boolean
        ' Settings are checked first. The license record is then looked up by file name only, so
        ' the folder part of DllYolu does not affect the result.
        Ayarlar.AyarKontrol()
        Try
            Dim dll As New FileInfo(DllYolu)
            Dim dllAdi As String = dll.Name

            ' The decoded record is expected as three '|'-separated fields: an account e-mail, a
            ' value matched against Genel.MacListesi, and the DLL file name. For a file named
            ' Rapor.dll, a record shaped "E|M|Rapor.dll" passes only when E equals LisansEmail and
            ' M is one of the listed values, or when the fallback key check succeeds. A record
            ' with fewer than three fields makes an index throw, and the Catch turns that into
            ' False.
            Dim UrunLisansi As String = Crypto.DeCrypto(RaporReg(dllAdi))
            If UrunLisansi.Split("|"c)(0) <> LisansEmail Then
                Return False
            End If

            Dim macListesi As List(Of String) = Genel.MacListesi()
            Dim macUygunMu As Boolean = False

            ' The loop does not stop at the first match. Any equal entry sets the flag, and an
            ' empty list leaves it False.
            For i As Integer = 0 To macListesi.Count - 1
                If UrunLisansi.Split("|"c)(1) = macListesi(i) Then
                    macUygunMu = True
                End If
            Next

            ' When field 1 matches none of the listed values, a separately stored key can still
            ' admit the DLL, but only if that key both exists and equals one of the listed values.
            ' The decoded key text itself is not used here.
            If macUygunMu = False Then
                Dim key As String = String.Empty
                Dim lisansKontrol As Boolean = False
                Dim macKontrol As Boolean = False
                LisansAnahtariKontrol(lisansKontrol, macKontrol, key)

                If (lisansKontrol = False OrElse macKontrol = False) Then
                    Return False
                End If
            End If

            ' The third field ties the record to this file name. A record made for another DLL
            ' fails here even when its first two fields match.
            If UrunLisansi.Split("|"c)(2) <> dllAdi Then Return False
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the message shown when a demo can no longer be used. When LisansEmail is empty the
    ''' text points to the missing license account instead of an expired demo, and both variants
    ''' append Ayarlar.NFDestekMail.
    ''' </summary>
    Private Function DllDemoSuresiUyari() As String
        If String.IsNullOrEmpty(LisansEmail) Then
            Return "Lisans hesabı bulunamadı! Lütfen Net Store üzerinden hesabınızı kontrol ediniz. Eğer sorun düzelmezse lütfen durumu " & Ayarlar.NFDestekMail & " adresine bildirin."
        End If

        Return "Bu uygulamanın demo kullanım süresi sona erdi! Lütfen durumu " & Ayarlar.NFDestekMail & " adresine bildirin."
    End Function

    Public Function DllDemoMu(ByVal DLLAdi As String) As Boolean
        ' Files recognised by ModulAdlari.SistemDLLMi are never treated as demo copies, so
        ' DllDemoDolduMu and the callers' demo gates pass them straight through.
        If ModulAdlari.SistemDLLMi(DLLAdi) Then Return False

        Try
            Dim MailAdresi As String = String.Empty
            Dim DosyaAdi As String = String.Empty
            Dim KayitTarihi As String = String.Empty
            Dim SonErisimTarihi As String = String.Empty
            Dim LisansTarihi As String = String.Empty
            ' A DLL counts as fully licensed only when three things hold: the stored record's
            ' e-mail equals LisansEmail, its file field equals DLLAdi, and its license-date field
            ' is the literal "SINIRSIZ". Any other value, including an empty record or an
            ' exception while reading it, makes it a demo.
            DemoKullanimBilgiAl(DLLAdi, MailAdresi, DosyaAdi, KayitTarihi, SonErisimTarihi, LisansTarihi)
            If LisansEmail <> MailAdresi Then Return True
            If DLLAdi <> DosyaAdi Then Return True
            If LisansTarihi <> "SINIRSIZ" Then Return True
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    Public Function DllDemoDolduMu(ByVal DLLAdi As String) As Boolean
        ' Non-demo DLLs are never expired. Because DllDemoMu returned True here, at least one of
        ' its three conditions failed. The first two are rechecked so that a mismatched record is
        ' reported as expired, which leaves only the case where the license-date field holds
        ' something other than "SINIRSIZ" and must be tested as a date.
        If DllDemoMu(DLLAdi) = False Then Return False

        Try
            Dim MailAdresi As String = String.Empty
            Dim DosyaAdi As String = String.Empty
            Dim KayitTarihi As String = String.Empty
            Dim SonErisimTarihi As String = String.Empty
            Dim LisansTarihi As String = String.Empty
            DemoKullanimBilgiAl(DLLAdi, MailAdresi, DosyaAdi, KayitTarihi, SonErisimTarihi, LisansTarihi)

            If LisansEmail <> MailAdresi Then
                NetLog.Uyari("Demo Kullanım Uyarısı! Lisans mail adresi eşleşmiyor." & vbNewLine & "DLL Adı: " & DLLAdi)
                Return True
            End If

            If DLLAdi <> DosyaAdi Then
                NetLog.Uyari("Demo Kullanım Uyarısı! Dosya adı eşleşmiyor." & vbNewLine & "DLL Adı: " & DLLAdi)
                Return True
            End If

            ' Both dates must be readable by IsDate before CDate is applied below, so CDate only
            ' ever sees text that IsDate accepted.
            If IsDate(LisansTarihi) = False Then
                NetLog.Uyari("Demo Kullanım Uyarısı! Lisans tarihi hatalı." & vbNewLine & "DLL Adı: " & DLLAdi)
                Return True
            End If

            If IsDate(SonErisimTarihi) = False Then
                NetLog.Uyari("Demo Kullanım Uyarısı! Son erişim tarihi hatalı." & vbNewLine & "DLL Adı: " & DLLAdi)
                Return True
            End If

            ' The stored last-access time may be ahead of the clock by up to five minutes. If it
            ' was stored three minutes ahead of now, Now plus five is later and the check passes;
            ' if it was stored ten minutes ahead, Now plus five is still earlier and the demo is
            ' treated as expired.
            If DateTime.Now.AddMinutes(5) < CDate(SonErisimTarihi) Then
                NetLog.Uyari("Demo Kullanım Uyarısı! Daha önceden erişim yapılmış. Sistem tarihi değişmiş olabilir." & vbNewLine & "DLL Adı: " & DLLAdi)
                Return True
            End If

            ' While the license date is still in the future, the last-access field is refreshed
            ' and all five fields are written back in the order DemoKullanimBilgiAl reads them, so
            ' the next call compares against this time. A license date equal to or before now ends
            ' the demo.
            If CDate(LisansTarihi) > DateTime.Now Then
                ' Only day, month, year, hour and minute are kept. The value must remain readable
                ' by IsDate and CDate on the next call, or that call reports the demo as expired.
                SonErisimTarihi = String.Format("{0:dd.MM.yyyy HH:mm}", DateTime.Now)
                OpsiyonelStrCrypto(DLLAdi, "Lisans", Nothing) = LisansEmail & "|" & DosyaAdi & "|" & KayitTarihi & "|" & SonErisimTarihi & "|" & LisansTarihi
                Return False
            Else
                NetLog.Uyari("Demo Kullanım Uyarısı! Demo kullanım süresi ona erdi." & vbNewLine & "DLL Adı: " & DLLAdi)
                Return True
            End If

        Catch ex As Exception
            ' Any failure in these steps, such as a failing write-back, is treated as an expired
            ' demo.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Splits the stored demo record into its five '|'-separated fields; for example,
    ''' "E|Rapor.dll|K|S|L" has an upper bound of 4 and fills all five outputs. A record with any
    ''' other field count yields five empty strings, and both callers then report a demo or expired
    ''' state unless the names they compare are empty too.
    ''' </summary>
    Private Sub DemoKullanimBilgiAl(ByVal DllAdi As String, ByRef MailAdresi As String, ByRef DosyaAdi As String, ByRef KayitTarihi As String, ByRef SonErisimTarihi As String, ByRef LisansTarihi As String)
        Dim AddParam As String = OpsiyonelStrCrypto(DllAdi, "Lisans", Nothing)

        If UBound(AddParam.Split("|"c)) = 4 Then
            MailAdresi = AddParam.Split("|"c)(0)
            DosyaAdi = AddParam.Split("|"c)(1)
            KayitTarihi = AddParam.Split("|"c)(2)
            SonErisimTarihi = AddParam.Split("|"c)(3)
            LisansTarihi = AddParam.Split("|"c)(4)
        Else
            MailAdresi = String.Empty
            DosyaAdi = String.Empty
            KayitTarihi = String.Empty
            SonErisimTarihi = String.Empty
            LisansTarihi = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Reports three things through its ByRef arguments: whether a key is stored under
    ''' "LisansAnahtari", whether the key's decoded text equals one of the Genel.MacListesi entries,
    ''' and the decoded text itself. DllLisansliMi uses it as the fallback when the license record's
    ''' second field matches nothing.
    ''' </summary>
    Public Sub LisansAnahtariKontrol(ByRef AnahtarVarmi As Boolean, ByRef AnahtarGecerliMi As Boolean, ByRef KeyAnahtar As String)
        Dim lisansAnahtari As String = OpsiyonelStr("LisansAnahtari", String.Empty, String.Empty)

        ' With no stored key, all three outputs are reset, so callers never see values left over
        ' from their own initialisation.
        If String.IsNullOrEmpty(lisansAnahtari) Then
            KeyAnahtar = String.Empty
            AnahtarVarmi = False
            AnahtarGecerliMi = False
            Exit Sub
        End If

        Try
            ' AnahtarVarmi becomes True only after decoding succeeds. If decoding or listing
            ' throws, the Catch resets all three outputs, so AnahtarGecerliMi is never True while
            ' AnahtarVarmi is False.
            KeyAnahtar = Crypto.DeCrypto(lisansAnahtari)
            AnahtarVarmi = True
            AnahtarGecerliMi = False

            Dim macListesi As List(Of String) = Genel.MacListesi()
            For i As Integer = 0 To macListesi.Count - 1
                If macListesi(i) = KeyAnahtar Then
                    AnahtarGecerliMi = True
                End If
            Next
        Catch ex As Exception
            KeyAnahtar = String.Empty
            AnahtarVarmi = False
            AnahtarGecerliMi = False
        End Try
    End Sub

    ''' <summary>
    ''' Dll işlemleri için kullanılacak fonksiyonları içerir.
    ''' </summary>
    Public Class DLLIslemleri

        ''' <summary>
        ''' Cache of loaded assemblies shared by every caller of Yukle. Each entry records the path
        ''' and the file and pdb timestamps that decide whether the cached assembly is still
        ''' current.
        ''' </summary>
        Private Shared ListeDLL As New List(Of ClsDLL)

        ''' <summary>
        ''' Empties the cache, so the next Yukle for any path reads the file again and runs its
        ''' AcilisKontrol gate again.
        ''' </summary>
        Public Shared Sub gecmisTemizle()
            ListeDLL.Clear()
        End Sub

        ''' <summary>
        ''' Returns the assembly for Yol. The cached one is reused while the DLL's creation and
        ''' last-write times and its sibling pdb's presence and timestamps are unchanged; otherwise
        ''' the bytes are read and a fresh assembly is loaded. A missing file, a load failure or a
        ''' refused AcilisKontrol gate gives Nothing.
        ''' </summary>
        Public Shared Function Yukle(ByVal Yol As String) As Reflection.Assembly
            Ayarlar.AyarKontrol()

            If Not File.Exists(Yol) Then Return Nothing

            NFEvents.raiseDLLYukleniyor(Yol)

            Dim RaporAsm As Reflection.Assembly = Nothing

            Dim modulKontrol As Integer = 1

            Dim modul As ClsDLL = Nothing

            Dim fi As New FileInfo(Yol)
            ' The pdb is looked for beside the DLL with the extension swapped, so Rapor.dll yields
            ' Rapor.pdb in the same folder.
            Dim dosya As String = Path.Combine(fi.Directory.FullName, Left(fi.Name, fi.Name.Length - fi.Extension.Length) & ".pdb")
            Dim pdbVar As Boolean = File.Exists(dosya)

            If modulKontrol Then
                ' The path comparison ignores case, but both timestamps must match exactly. A
                ' rewritten file with a new LastWriteTime misses the cache and is loaded again.
                For i As Integer = 0 To ListeDLL.Count - 1
                    If ListeDLL(i).Yol.Equals(Yol, StringComparison.CurrentCultureIgnoreCase) AndAlso ListeDLL(i).Olusturma = fi.CreationTime AndAlso ListeDLL(i).Degistirme = fi.LastWriteTime Then
                        RaporAsm = ListeDLL(i).DLL
                        modul = ListeDLL(i)
                        Exit For
                    End If
                Next
            End If

            ' A cache hit is still discarded when a pdb has appeared or disappeared since it was
            ' cached, or when an existing pdb's timestamps differ. In other words, a changed pdb
            ' also forces a reload.
            If Not modul Is Nothing Then
                If modul.pdbVar = pdbVar Then
                    If pdbVar Then
                        Dim pdbFi As New FileInfo(dosya)
                        If Not (pdbFi.CreationTime = modul.pdbOlusturma AndAlso pdbFi.LastWriteTime = modul.pdbDegistirme) Then
                            RaporAsm = Nothing
                        End If
                        pdbFi = Nothing
                    End If
                Else
                    RaporAsm = Nothing
                End If
            End If

            If RaporAsm Is Nothing Then
                Dim pdbData As Byte() = Nothing
                If pdbVar Then
                    pdbData = File.ReadAllBytes(dosya)
                    NetLog.Bilgi(dosya & " dizinindeki pdb dosyası yüklendi.")
                End If

                RaporAsm = Nothing

                Try
                    ' Loading from byte arrays means the DLL and pdb are read in full first and
                    ' are not held open by the load. The pdb bytes are passed only when the file
                    ' exists; otherwise Nothing is passed.
                    RaporAsm = Reflection.Assembly.Load(File.ReadAllBytes(Yol), pdbData)
                Catch ex As Exception
                    NfBox("Uygulama yüklenirken bir hata oluştu !", "Uygulama Yolu: " & Yol & vbNewLine & "Hata Mesajı: " & ex.Message & vbNewLine & "Stack Trace:" & vbNewLine & ex.StackTrace)
                    Return Nothing
                End Try

                Dim yenidenYukleme As Boolean = False
                ' Every older cache entry for the same path is removed, iterating backwards so
                ' that removals do not shift indexes not yet visited. Finding one marks this as a
                ' reload for the log message at the end.
                For i As Integer = ListeDLL.Count - 1 To 0 Step -1
                    If ListeDLL(i).Yol.Equals(Yol, StringComparison.CurrentCultureIgnoreCase) Then
                        ListeDLL.Remove(ListeDLL(i))
                        yenidenYukleme = True
                    End If
                Next

                ' An optional type named "<assembly name>.AcilisKontrol" acts as a load gate. When
                ' it exists, a new instance is created and its Kontrol member is read through late
                ' binding; a False result or any exception returns Nothing before the assembly is
                ' cached. The old entries for the path are already removed by then, so a refused
                ' reload leaves no entry. A cache hit skips this gate.
                Dim AcilisKontrolClass As Object = Nothing
                Try
                    AcilisKontrolClass = RaporAsm.GetType(RaporAsm.GetName.Name & ".AcilisKontrol", True)
                Catch
                    AcilisKontrolClass = Nothing
                End Try

                If Not AcilisKontrolClass Is Nothing Then
                    Try

                        Dim AcilisKontrolInstance As Object = Activator.CreateInstance(AcilisKontrolClass)
                        If Not AcilisKontrolInstance.Kontrol Then Return Nothing
                    Catch ex As Exception
                        NetLog.HataGoster(ex)
                        Return Nothing
                    End Try
                End If

                ' Only assemblies that passed the gate reach the cache. When no pdb exists, the
                ' pdb fields keep their defaults (False, an empty string and DateTime.MinValue),
                ' which matches the pdbVar comparison on the next call.
                modul = New ClsDLL

                modul.DLL = RaporAsm
                modul.Yol = Yol
                modul.Olusturma = fi.CreationTime
                modul.Degistirme = fi.LastWriteTime
                If pdbVar Then
                    Dim fipdb As New FileInfo(dosya)
                    modul.pdbVar = True
                    modul.pdbYolu = dosya
                    modul.pdbOlusturma = fipdb.CreationTime
                    modul.pdbDegistirme = fipdb.LastWriteTime
                    fipdb = Nothing
                End If
                ListeDLL.Add(modul)

                If yenidenYukleme Then
                    If NetLogAl(Yol) Then NetLog.Bilgi(fi.Name & " modülü yeniden yüklendi")
                End If
            End If

            Return RaporAsm
        End Function

        ''' <summary>
        ''' Inspects every type of the DLL and returns one DLLBilgileri per type that exposes a
        ''' RaporTanimi property and could be read, filling each field through late binding. An
        ''' unlicensed DLL (when LisansKontrol is True), a missing file, a failed load or an
        ''' unexpected error yields an empty or partial list, never Nothing.
        ''' </summary>
        Public Shared Function Tara(ByVal DllYolu As String, Optional ByVal LisansKontrol As Boolean = True, Optional ByVal HataFirlat As Boolean = True) As List(Of DLLBilgileri)
            Ayarlar.AyarKontrol()

            ' The start time is handed to NetLog.Okey with the final analysis message.
            Dim tmrNow = DateTime.Now

            If HataFirlat = True Then
                CursorGosterWait()
            End If

            Dim ListRapor As New List(Of DLLBilgileri)
            Try
                If File.Exists(DllYolu) Then
                    Dim fi As New FileInfo(DllYolu)
                    ' The license check runs before the assembly is loaded, so an unlicensed DLL
                    ' is never loaded and the empty list comes back without any message or log
                    ' entry.
                    If LisansKontrol AndAlso Not DllLisansliMi(DllYolu) Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If
                        Return ListRapor
                    End If

                    Dim RaporAsm As Reflection.Assembly = Yukle(DllYolu)

                    If RaporAsm Is Nothing Then
                        If HataFirlat = True Then CursorGosterDefault()
                        Return ListRapor
                    End If

                    Dim SinifTipi As Type
                    Dim RaporInstance As Object

                    Dim tmpClasslar As New List(Of String)
                    Dim sinifDoldurulmamisAnalizSonucu As New List(Of String)

                    ' Each type is looked up again as "<assembly name>.<type name>", so only types
                    ' whose namespace equals the assembly name are found; the others resolve to
                    ' Nothing and are skipped. Types that are found but lack RaporTanimi appear by
                    ' bare name in the analysis log only.
                    For tip = 0 To RaporAsm.GetTypes.Count - 1
                        Try
                            Dim sinifProperty As Boolean = False

                            Try
                                SinifTipi = RaporAsm.GetType(RaporAsm.GetName.Name & "." & RaporAsm.GetTypes(tip).Name)

                                If SinifTipi Is Nothing Then
                                    Continue For
                                End If

                                If SinifTipi.GetProperty("RaporTanimi") Is Nothing Then
                                    tmpClasslar.Add(RaporAsm.GetTypes(tip).Name)
                                    Continue For
                                End If

                                ' Twelve property names are tested. For each one present, a second
                                ' lookup restricted to public static members tells the two kinds
                                ' apart: a property found by name but not as public static is an
                                ' instance property. One such property is enough to set
                                ' sinifProperty.
                                Dim KontrolEdilecekFieldlar As New List(Of String)
                                KontrolEdilecekFieldlar.Add("RaporTanimi")
                                KontrolEdilecekFieldlar.Add("Kategori")
                                KontrolEdilecekFieldlar.Add("AktifGrafikTipi")
                                KontrolEdilecekFieldlar.Add("DLLTipi")
                                KontrolEdilecekFieldlar.Add("YetkiGoruntuleme")
                                KontrolEdilecekFieldlar.Add("YetkiYeniKayit")
                                KontrolEdilecekFieldlar.Add("YetkiDuzeltme")
                                KontrolEdilecekFieldlar.Add("YetkiSilme")
                                KontrolEdilecekFieldlar.Add("MenuIcon")
                                KontrolEdilecekFieldlar.Add("MdiParentMi")
                                KontrolEdilecekFieldlar.Add("MenudeGozuksun")
                                KontrolEdilecekFieldlar.Add("Yetkilendirilsin")

                                For k = 0 To KontrolEdilecekFieldlar.Count - 1
                                    If Not SinifTipi.GetProperty(KontrolEdilecekFieldlar(k)) Is Nothing Then
                                        If SinifTipi.GetProperty(KontrolEdilecekFieldlar(k), Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public) Is Nothing Then
                                            sinifProperty = True
                                        End If
                                    End If
                                Next

                                ' Classes with instance properties are constructed with
                                ' Activator.CreateInstance so their initialisers run, and they are
                                ' collected for the warning logged at the end. Classes whose
                                ' listed properties are all static get an object from
                                ' FormatterServices.GetUninitializedObject, which skips
                                ' constructors; only static members are then read from it.
                                If sinifProperty Then
                                    sinifDoldurulmamisAnalizSonucu.Add(RaporAsm.GetTypes(tip).Name)
                                    RaporInstance = Activator.CreateInstance(SinifTipi)

                                    Try
                                        ' If the constructed instance already holds a non-Nothing
                                        ' FormOzelYetki, that object is disposed and the property
                                        ' cleared after a warning. Failures here are only logged
                                        ' and do not stop the scan of this class.
                                        Dim AddForm = RaporInstance.GetType().GetProperty("FormOzelYetki")

                                        If Not IsNothing(AddForm) AndAlso Not IsDBNull(AddForm) Then
                                            If Not IsNothing(RaporInstance.FormOzelYetki) AndAlso Not IsDBNull(RaporInstance.FormOzelYetki) Then

                                                NetLog.Uyari(RaporAsm.GetName.Name & "." & RaporAsm.GetTypes(tip).Name & _
                                                             ".FormOzelYetki özelliği New olarak tanımlanmış ! Bu değerin New olarak tanımlanması modülün ve formun yüklenmesini yavaşlatabilir, kaynak kullanımını artırır ve bazı işlemlerin askıda kalmasına neden olabilir. Bu değeri boş olarak tanımlayın.")

                                                RaporInstance.FormOzelYetki.Dispose()
                                                RaporInstance.FormOzelYetki = Nothing
                                            End If
                                        End If
                                    Catch ex As Exception
                                        NetLog.Hata(ex)
                                    End Try

                                Else
                                    RaporInstance = FormatterServices.GetUninitializedObject(SinifTipi)
                                End If

                                ' A throw while reading RaporTanimi here goes to the Catch below.
                                ' That Catch sets RaporInstance to Nothing, so the class is left
                                ' out of both the result list and the class list in the log.
                                tmpClasslar.Add(RaporAsm.GetTypes(tip).Name & " Başlık: " & IIf(Not String.IsNullOrEmpty(RaporInstance.RaporTanimi), RaporInstance.RaporTanimi, "Tanımsız"))
                            Catch ex As Exception
                                Dim hata As String

                                hata = "Uygulama analiz edilirken bir hata oluştu !" & vbNewLine &
                                        "Modül Adı: " & RaporAsm.GetName.Name & vbNewLine &
                                        "Sınıf Adı: " & RaporAsm.GetTypes(tip).Name & vbNewLine &
                                        "Dosya Yolu: " & DllYolu

                                ' The detailed exception goes to the log, while the box shown to
                                ' the user carries the HataMesajiVer text. Either output can be
                                ' off independently of the other.
                                If NetLogAl(DllYolu) Then
                                    NetLog.Hata(New Exception(hata, ex))
                                End If

                                If HataFirlat = True Then
                                    NfBox("Uygulama analiz edilirken bir hata oluştu !", DllYolu & vbNewLine & HataMesajiVer(ex) & vbNewLine & vbNewLine & "Uygulama Adı: " & RaporAsm.GetName.Name & vbNewLine & "Sınıf Adı: " & RaporAsm.GetTypes(tip).Name)
                                End If

                                RaporInstance = Nothing
                            End Try

                            If RaporInstance Is Nothing Then Continue For

                            Dim Rapor As New DLLBilgileri

                            ' Each property is read in its own Try, because late binding throws
                            ' when the class lacks that member. A missing member falls back to a
                            ' default: empty text, -1 for AktifGrafikTipi, Enums.DLLTipi.Modul,
                            ' True for the four Yetki flags, MenudeGozuksun and Yetkilendirilsin,
                            ' Nothing for MenuIcon and False for MdiParentMi.
                            Try
                                Rapor.RaporTanimi = RaporInstance.RaporTanimi
                            Catch ex As Exception
                                Rapor.RaporTanimi = String.Empty
                            End Try

                            Try
                                Rapor.Kategori = RaporInstance.Kategori
                            Catch ex As Exception
                                Rapor.Kategori = String.Empty
                            End Try

                            Try
                                Rapor.ClassAdi = RaporAsm.GetTypes(tip).Name
                            Catch ex As Exception
                                Rapor.ClassAdi = String.Empty
                            End Try

                            Try
                                Rapor.AktifGrafikTipi = RaporInstance.AktifGrafikTipi
                            Catch ex As Exception
                                Rapor.AktifGrafikTipi = -1
                            End Try

                            Try
                                Rapor.DLLTipi = RaporInstance.DLLTipi
                            Catch ex As Exception
                                Rapor.DLLTipi = Enums.DLLTipi.Modul
                            End Try

                            Try
                                Rapor.YetkiGoruntuleme = RaporInstance.YetkiGoruntuleme
                            Catch ex As Exception
                                Rapor.YetkiGoruntuleme = True
                            End Try

                            Try
                                Rapor.YetkiYeniKayit = RaporInstance.YetkiYeniKayit
                            Catch ex As Exception
                                Rapor.YetkiYeniKayit = True
                            End Try

                            Try
                                Rapor.YetkiDuzeltme = RaporInstance.YetkiDuzeltme
                            Catch ex As Exception
                                Rapor.YetkiDuzeltme = True
                            End Try

                            Try
                                Rapor.YetkiSilme = RaporInstance.YetkiSilme
                            Catch ex As Exception
                                Rapor.YetkiSilme = True
                            End Try

                            Try
                                Rapor.MenuIcon = RaporInstance.MenuIcon
                            Catch
                                Rapor.MenuIcon = Nothing
                            End Try

                            Try
                                Rapor.MdiParentMi = RaporInstance.MdiParentMi
                            Catch
                                Rapor.MdiParentMi = False
                            End Try

                            Try
                                Rapor.MenudeGozuksun = RaporInstance.MenudeGozuksun
                            Catch ex As Exception
                                Rapor.MenudeGozuksun = True
                            End Try

                            Try
                                Rapor.Yetkilendirilsin = RaporInstance.Yetkilendirilsin
                            Catch ex As Exception
                                Rapor.Yetkilendirilsin = True
                            End Try

                            ' File name, extension and size come from the DLL path through
                            ' DosyaBilgileriniAl, so Yolu must be set before that call. The menu
                            ' caption is simply the report title.
                            Rapor.Yolu = DllYolu
                            Rapor.DosyaBilgileriniAl()
                            Rapor.MenuAdi = Rapor.RaporTanimi

                            Try
                                If String.IsNullOrEmpty(RaporAsm.GetName.Version.ToString) Then
                                    Rapor.Versiyonu = "v1.0"
                                Else
                                    Rapor.Versiyonu = "v" & RaporAsm.GetName.Version.ToString.ToString.Split("."c)(0) & "." & RaporAsm.GetName.Version.ToString.ToString.Split("."c)(1)

                                End If
                            Catch ex As Exception
                                Dim hata As String
                                hata = "Uygulama versiyonu alınırken bir hata oluştu!" & vbNewLine &
                                        "Modül Adı: " & RaporAsm.GetName.Name & vbNewLine &
                                        "Sınıf Adı: " & RaporAsm.GetTypes(tip).Name & vbNewLine &
                                        "Dosya Yolu: " & DllYolu

                                If NetLogAl(DllYolu) Then
                                    NetLog.Hata(New Exception(hata, ex))
                                End If

                                If HataFirlat = True Then
                                    NfBox("Uygulama versiyonu alınırken bir hata oluştu !", DllYolu & vbNewLine & HataMesajiVer(ex) & vbNewLine & vbNewLine & "Uygulama Adı: " & RaporAsm.GetName.Name & vbNewLine & "Sınıf Adı: " & RaporAsm.GetTypes(tip).Name)
                                End If
                                Rapor.Versiyonu = "v1.0"
                            End Try

                            ListRapor.Add(Rapor)
                            ' Only instances that were actually constructed are disposed. Dispose
                            ' is late bound, so a class without it throws and the empty Catch
                            ' ignores that; objects from GetUninitializedObject are simply
                            ' dropped.
                            Try
                                Try
                                    If sinifProperty Then RaporInstance.Dispose()
                                Catch ex As Exception
                                End Try
                            Finally
                                RaporInstance = Nothing
                            End Try
                        Catch
                        End Try
                    Next

                    If HataFirlat = True Then
                        CursorGosterDefault()
                    End If

                    ' The summary log is written only for DLLs that NetLogAl allows. One class
                    ' needing construction produces a single-line warning naming
                    ' "<assembly>.<class>", while two or more produce a header with the DLL file
                    ' name followed by the sorted class names, one per line. The Okey entry then
                    ' lists the sorted names collected in tmpClasslar.
                    If NetLogAl(DllYolu) Then
                        If sinifDoldurulmamisAnalizSonucu.Count > 0 Then
                            sinifDoldurulmamisAnalizSonucu.Sort()
                            Dim LogMsg As String = String.Empty

                            If sinifDoldurulmamisAnalizSonucu.Count > 1 Then
                                LogMsg = fi.Name & " modülü içerisinde aşağıda belirtilen sıfırların form değişkenleri paylaşılmıyor. Bu modülün yüklenmesini yavaşlatabilir." & vbNewLine & vbNewLine

                                For j = 0 To sinifDoldurulmamisAnalizSonucu.Count - 1
                                    If j > 0 Then
                                        LogMsg &= vbNewLine
                                    End If
                                    LogMsg &= sinifDoldurulmamisAnalizSonucu(j)
                                Next
                            Else
                                LogMsg = RaporAsm.GetName.Name & "." & sinifDoldurulmamisAnalizSonucu(0) & " sınıfı için form değişkenleri paylaşılmıyor. Bu modülün yüklenmesini yavaşlatabilir."
                            End If

                            NetLog.Uyari(LogMsg)
                        End If

                        Dim MesajText As String = fi.Name & " modülü analiz edildi."

                        If tmpClasslar.Count > 0 Then
                            tmpClasslar.Sort()
                            If Not String.IsNullOrEmpty(MesajText) Then MesajText &= vbNewLine & vbNewLine & "Sınıflar;" & vbNewLine

                            For j = 0 To tmpClasslar.Count - 1
                                If j > 0 Then
                                    MesajText &= vbNewLine
                                End If
                                MesajText &= tmpClasslar(j)
                            Next
                        End If

                        NetLog.Okey(MesajText, tmrNow)
                    End If
                    Return ListRapor
                Else
                    If HataFirlat = True Then
                        NfBox("Uygulama bulunamadı !", DllYolu & vbNewLine & "Uygulamanın adı değiştirilmiş yada silinmiş olabilir...")
                    End If

                    If NetLogAl(DllYolu) Then
                        NetLog.Uyari("Modül bulunamadı !" & vbNewLine & "Modülün adı değiştirilmiş yada silinmiş olabilir..." & vbNewLine & "Dosya Yolu: " & DllYolu)
                    End If

                    Return ListRapor
                End If
            Catch ex As Exception
                If HataFirlat = True Then
                    CursorGosterDefault()
                    NfBox("Beklenmeyen bir hata oluştu !", DllYolu & vbNewLine & HataMesajiVer(ex))
                End If

                If NetLogAl(DllYolu) Then
                    NetLog.Hata(New Exception("Modül yüklenirken beklenmeyen bir hata oluştu!" & vbNewLine & "Modül Yolu: " & DllYolu))
                End If

                Return ListRapor
            End Try

        End Function

        ''' <summary>
        ''' Bir DLL dosyasını belirtilen bir sınıf ile belleğe yükler.
        ''' </summary>
        ''' <param name="DllYolu">Yüklenecek DLL dosyasının yolu verilir.</param>
        ''' <param name="ClassAdi">DLL dosyası içerisinde yerel bir sınıf çağrılır. Verilmezse "Form" varsayılır.</param>
        Public Shared Function Ekle(ByVal DllYolu As String, Optional ByVal ClassAdi As String = "Form", Optional ByVal LisansKontrol As Boolean = True, Optional ByVal HataFirlat As Boolean = True) As Object
            ' Returns a new instance of "<assembly name>.<ClassAdi>", or Nothing. With
            ' LisansKontrol set, LisansAnaHesap must be non-empty, the demo must not be expired
            ' and DllLisansliMi must pass. Passing the demo gate does not skip the license check.
            Ayarlar.AyarKontrol()

            Dim tmrNow = DateTime.Now
            If HataFirlat = True Then
                CursorGosterWait()
            End If

            Try
                ' The Throw is caught by this method's own outer Catch, which shows the text when
                ' HataFirlat is set and returns Nothing; callers never receive it as an exception.
                If LisansKontrol AndAlso String.IsNullOrEmpty(LisansAnaHesap) Then
                    Throw New Exception("Lisans Key geçersiz ! Net Store üzerinden hesap bilgilerinizi kontrol ettikten sonra tekrar deneyin.")
                End If

                If File.Exists(DllYolu) Then
                    Dim fi As New FileInfo(DllYolu)

                    ' DllDemoDolduMu is reached only for demo copies. The combined condition is
                    ' True when the demo record is missing or mismatched, its date has passed, or
                    ' its last access is too far ahead, and the user is then shown the
                    ' DllDemoSuresiUyari text.
                    If LisansKontrol AndAlso DllDemoMu(fi.Name) AndAlso DllDemoDolduMu(fi.Name) Then
                        If HataFirlat = True Then
                            TorriFenUyari(DllDemoSuresiUyari())
                        End If

                        Return Nothing
                    End If

                    If LisansKontrol AndAlso Not DllLisansliMi(DllYolu) Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        Return Nothing
                    End If

                    Dim RaporAsm As Reflection.Assembly = Yukle(DllYolu)

                    If RaporAsm Is Nothing Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If
                        Return Nothing
                    End If

                    Dim SinifTipi As Object = Nothing

                    Try
                        ' The class must exist under the assembly-name namespace. With
                        ' throwOnError set, a missing class raises an exception, which lands in
                        ' the Catch below and is reported through SinifHata and SinifHataGetir.
                        SinifTipi = RaporAsm.GetType(RaporAsm.GetName.Name & "." & ClassAdi, True)

                        Dim RaporInstance As Object = Activator.CreateInstance(SinifTipi)

                        ' An optional AcilisKontrol property on the instance lets the class refuse
                        ' to open. If the property is absent, opening is allowed; if present, its
                        ' value decides; an exception while reading it counts as a refusal. A
                        ' refused instance is disposed when it implements IDisposable, and Nothing
                        ' is returned.
                        Dim AcilisKontrol As Boolean = False
                        Try
                            If RaporInstance.GetType().GetProperty("AcilisKontrol") Is Nothing Then
                                AcilisKontrol = True
                            Else
                                AcilisKontrol = RaporInstance.AcilisKontrol
                            End If
                        Catch ex As Exception
                            AcilisKontrol = False

                            If HataFirlat Then
                                NfBox("Parametreler yüklenirken beklenmeyen bir hata oluştu !", ex.Message & vbNewLine & ex.StackTrace)
                            End If
                        End Try

                        If AcilisKontrol = False Then
                            If HataFirlat = True Then CursorGosterDefault()
                            If TypeOf RaporInstance Is IDisposable Then CType(RaporInstance, IDisposable).Dispose()
                            RaporAsm = Nothing
                            SinifTipi = Nothing
                            RaporInstance = Nothing
                            Return Nothing
                        End If

                        Try
                            ' When the instance has TanimlamalarYuklensin set to True, an instance
                            ' of "<assembly name>.Tanimlamalar" is created and not kept. A failure
                            ' is only logged and does not stop the instance from being returned.
                            If Not RaporInstance.GetType().GetProperty("TanimlamalarYuklensin") Is Nothing AndAlso RaporInstance.TanimlamalarYuklensin Then
                                Activator.CreateInstance(RaporAsm.GetType(RaporAsm.GetName.Name & ".Tanimlamalar", True))
                            End If
                        Catch ex As Exception
                            NetLog.Hata(New Exception("DLL tanımlamaları yüklenirken bir hata oluştu !", ex))
                        End Try

                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                            NetLog.Okey(fi.Name & " modülü içersindeki " & ClassAdi & " sınıfı yüklendi.", tmrNow)
                        End If

                        ' The same FormOzelYetki clean-up as in Tara is applied to the instance
                        ' about to be returned, so the caller receives it with that property
                        ' cleared.
                        Try
                            Dim AddForm = RaporInstance.GetType().GetProperty("FormOzelYetki")

                            If Not IsNothing(AddForm) AndAlso Not IsDBNull(AddForm) Then
                                If Not IsNothing(RaporInstance.FormOzelYetki) AndAlso Not IsDBNull(RaporInstance.FormOzelYetki) Then

                                    NetLog.Uyari(RaporAsm.GetName.Name & "." & ClassAdi & ".FormOzelYetki özelliği New olarak tanımlanmış ! Bu değerin New olarak tanımlanması modülün ve formun yüklenmesini yavaşlatabilir, kaynak kullanımını artırır ve bazı işlemlerin askıda kalmasına neden olabilir. Bu değeri boş olarak tanımlayın.")

                                    RaporInstance.FormOzelYetki.Dispose()
                                    RaporInstance.FormOzelYetki = Nothing
                                End If
                            End If
                        Catch ex As Exception
                            NetLog.Hata(ex)
                        End Try

                        Return RaporInstance

                    Catch ex As Exception
                        If HataFirlat = True Then
                            CursorGosterDefault()
                            SinifHata(DllYolu, RaporAsm, ClassAdi, ex)
                        End If

                        If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                            NetLog.Hata(New Exception(RaporAsm.GetName.Name & "." & ClassAdi & " sınıfı yüklenemedi!", New Exception(SinifHataGetir(RaporAsm, ClassAdi, ex))))
                        End If

                        Return Nothing
                    End Try

                Else

                    If HataFirlat = True Then
                        NfBox("Uygulama bulunamadı !", "Uygulama adı değiştirilmiş yada silinmiş olabilir.")
                    End If

                    If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                        NetLog.Uyari("Modül bulunamadı !" & vbNewLine & "Modülün adı değiştirilmiş yada silinmiş olabilir..." & vbNewLine & "Dosya Yolu: " & DllYolu)
                    End If

                    Return Nothing
                End If
            Catch ex As Exception
                If HataFirlat = True Then
                    NfBox("Beklenmeyen bir hata oluştu !", HataMesajiVer(ex))
                End If

                If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                    NetLog.Hata(New Exception("Modül yüklenirken beklenmeyen bir hata oluştu !", ex))
                End If

                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Bir DLL dosyasını belirtilen bir sınıfla belleğe yükler.
        ''' </summary>
        ''' <param name="DllYolu">Yüklenecek DLL dosyasının yolu verilir.</param>
        ''' <param name="ClassAdi">DLL dosyası içerisinde yerel bir sınıf çağrılır. Verilmezse "Form" varsayılır.</param>
        Public Shared Function Cagir(ByVal DllYolu As String, Optional ByVal ClassAdi As String = "Form", Optional ByVal LisansKontrol As Boolean = True, Optional ByVal HataFirlat As Boolean = True) As Object
            ' Works like Ekle but without the LisansAnaHesap, AcilisKontrol and Tanimlamalar
            ' steps, and with HataFirlat set it throws instead of showing boxes. Every such throw
            ' happens inside the outer Try, so the caller receives the outer Catch's exception,
            ' which starts with "Beklenmeyen bir hata oluştu!" and embeds the inner text through
            ' HataMesajiVer. With HataFirlat False, failures return Nothing.
            Ayarlar.AyarKontrol()

            Dim tmrNow = DateTime.Now
            If HataFirlat = True Then
                CursorGosterWait()
            End If

            Try
                If File.Exists(DllYolu) Then
                    Dim fi As New FileInfo(DllYolu)

                    If LisansKontrol AndAlso DllDemoMu(fi.Name) AndAlso DllDemoDolduMu(fi.Name) Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                            Throw New Exception(DllDemoSuresiUyari())
                        End If

                        Return Nothing
                    End If

                    If LisansKontrol AndAlso Not DllLisansliMi(DllYolu) Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If
                        Return Nothing
                    End If

                    Dim RaporAsm As Reflection.Assembly = Yukle(DllYolu)

                    If RaporAsm Is Nothing Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                            Throw New Exception("Uygulama yüklenemedi!")
                        Else
                            Return Nothing
                        End If
                    End If

                    Dim SinifTipi As Type

                    Try
                        SinifTipi = RaporAsm.GetType(RaporAsm.GetName.Name & "." & ClassAdi, True)
                        Dim propertyRaporTanimi As Reflection.PropertyInfo = SinifTipi.GetProperty("RaporTanimi")

                        Dim RaporInstance As Object = Activator.CreateInstance(SinifTipi)

                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                            NetLog.Okey(fi.Name & " modülü içersindeki " & ClassAdi & " sınıfı yüklendi.", tmrNow)
                        End If

                        ' Unlike in Ekle, this clean-up has no Try of its own. An exception from
                        ' FormOzelYetki goes to the Catch below, and the call then fails instead
                        ' of returning the instance.
                        Dim AddForm = RaporInstance.GetType().GetProperty("FormOzelYetki")

                        If Not IsNothing(AddForm) AndAlso Not IsDBNull(AddForm) Then
                            If Not IsNothing(RaporInstance.FormOzelYetki) AndAlso Not IsDBNull(RaporInstance.FormOzelYetki) Then

                                NetLog.Uyari(RaporAsm.GetName.Name & "." & ClassAdi & ".FormOzelYetki özelliği New olarak tanımlanmış ! Bu değerin New olarak tanımlanması modülün ve formun yüklenmesini yavaşlatabilir, kaynak kullanımını artırır ve bazı işlemlerin askıda kalmasına neden olabilir. Bu değeri boş olarak tanımlayın.")

                                RaporInstance.FormOzelYetki.Dispose()
                                RaporInstance.FormOzelYetki = Nothing
                            End If
                        End If

                        Return RaporInstance

                    Catch ex As Exception
                        If HataFirlat = True Then
                            CursorGosterDefault()
                            Throw New Exception(RaporAsm.GetName.Name & "." & ClassAdi & " sınıfı yüklenemedi!" & vbNewLine & SinifHataGetir(RaporAsm, ClassAdi, ex))
                        Else
                            Return Nothing
                        End If
                    End Try

                Else

                    If HataFirlat = True Then
                        CursorGosterDefault()
                        Throw New Exception("Uygulama adı değiştirilmiş yada silinmiş olabilir.")
                    Else
                        Return Nothing
                    End If

                End If
            Catch ex As Exception
                If HataFirlat = True Then
                    CursorGosterDefault()
                End If

                If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                    NetLog.Hata(New Exception("Modül yüklenirken beklenmeyen bir hata oluştu!" & vbNewLine & "Dosya Yolu: " & DllYolu, ex))
                End If

                If HataFirlat = True Then
                    Throw New Exception("Beklenmeyen bir hata oluştu!" & vbNewLine & HataMesajiVer(ex))
                Else
                    Return Nothing
                End If
            End Try
        End Function


        ''' <summary>
        ''' Returns the names of the assemblies the DLL references, in the order
        ''' GetReferencedAssemblies gives them. A missing file, a failed load or an error gives
        ''' Nothing. There is no license check here, but the DLL must still load through Yukle,
        ''' including its AcilisKontrol gate.
        ''' </summary>
        Public Shared Function Eklentileri(ByVal DllYolu As String, Optional ByVal HataFirlat As Boolean = True) As List(Of System.Reflection.AssemblyName)
            Ayarlar.AyarKontrol()

            If HataFirlat = True Then
                CursorGosterWait()
            End If

            Try
                If File.Exists(DllYolu) Then

                    Dim RaporAsm As Reflection.Assembly = Yukle(DllYolu)
                    Dim fi As New FileInfo(DllYolu)

                    If RaporAsm Is Nothing Then
                        Return Nothing
                    End If

                    Try
                        Dim ListeReferans As New List(Of System.Reflection.AssemblyName)
                        Dim ReferansAdlari As Reflection.AssemblyName() = RaporAsm.GetReferencedAssemblies()

                        For Each referans In ReferansAdlari
                            ListeReferans.Add(referans)
                        Next

                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        Return ListeReferans
                    Catch ex As Exception
                        If HataFirlat = True Then
                            NfBox("Bağımlılık listesi alınırken bir hata oluştu !", HataMesajiVer(ex))
                        End If

                        If NetLogAl(DllYolu) Then
                            NetLog.Hata(New Exception(fi.Name & " dosyasının bağımlılık listesi alınırken bir hata oluştu !", ex))
                        End If

                        Return Nothing
                    End Try

                Else

                    If HataFirlat = True Then
                        NfBox("Uygulama bulunamadı !", "Uygulamanın adı değiştirilmiş yada silinmiş olabilir...")
                    End If

                    If NetLogAl(DllYolu) Then
                        NetLog.Uyari("Modül bulunamadı !" & vbNewLine & "Modülün adı değiştirilmiş yada silinmiş olabilir..." & vbNewLine & "Dosya Yolu: " & DllYolu)
                    End If

                    Return Nothing
                End If

            Catch ex As Exception
                If HataFirlat = True Then
                    NfBox("Beklenmeyen bir hata oluştu !", HataMesajiVer(ex))
                End If

                If NetLogAl(DllYolu) Then
                    NetLog.Hata(New Exception("Modülün eklentileri analiz edilirken beklenmeyen bir hata oluştu !", ex))
                End If

                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Calls NFKulYetki.YetkiSorForm with the class name, Enums.YetkiTipi.Goruntuleme and the
        ''' DLL file name. The assembly is loaded and the class resolved first only to confirm they
        ''' exist; no instance is created. A missing file, a license failure, a load failure or a
        ''' missing class all give False.
        ''' </summary>
        Public Shared Function YetkiKontrol(ByVal DllYolu As String, Optional ByVal ClassAdi As String = "Form", Optional ByVal LisansKontrol As Boolean = True, Optional ByVal HataFirlat As Boolean = True) As Boolean
            Ayarlar.AyarKontrol()

            If HataFirlat = True Then
                CursorGosterWait()
            End If

            Try
                If File.Exists(DllYolu) Then

                    If LisansKontrol AndAlso Not DllLisansliMi(DllYolu) Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        Return False
                    End If

                    Dim RaporAsm As Reflection.Assembly = Yukle(DllYolu)

                    If RaporAsm Is Nothing Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        Return False
                    End If

                    Dim SinifTipi As Type

                    Try
                        SinifTipi = RaporAsm.GetType(RaporAsm.GetName.Name & "." & ClassAdi, True)
                        Dim propertyRaporTanimi As Reflection.PropertyInfo = SinifTipi.GetProperty("RaporTanimi")

                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If

                        Return NFKulYetki.YetkiSorForm(ClassAdi, Enums.YetkiTipi.Goruntuleme, New FileInfo(DllYolu).Name)


                    Catch ex As Exception
                        If HataFirlat = True Then
                            CursorGosterDefault()
                            SinifHata(DllYolu, RaporAsm, ClassAdi, ex)
                        End If

                        If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                            NetLog.Hata(New Exception(RaporAsm.GetName.Name & "." & ClassAdi & " sınıfı yüklenemedi !", New Exception(SinifHataGetir(RaporAsm, ClassAdi, ex))))
                        End If

                        Return False
                    End Try

                Else

                    If HataFirlat = True Then
                        NfBox("Uygulama bulunamadı !", "Uygulamanın adı değiştirilmiş yada silinmiş olabilir...")
                    End If

                    If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                        NetLog.Uyari("Modül bulunamadı !" & vbNewLine & "Modülün adı değiştirilmiş yada silinmiş olabilir..." & vbNewLine & "Dosya Yolu: " & DllYolu)
                    End If

                    Return False
                End If

            Catch ex As Exception
                ' Unlike the other branches, this outer Catch restores the cursor even when
                ' HataFirlat is False.
                CursorGosterDefault()

                If HataFirlat = True Then
                    NfBox("Beklenmeyen bir hata oluştu !", HataMesajiVer(ex))
                End If

                If NetLogAl(DllYolu) AndAlso NetLogAlSinif(ClassAdi) Then
                    NetLog.Hata(New Exception("Modülün yetki bilgisi kontrol edilirken beklenmeyen bir hata oluştu !", ex))
                End If

                Return False
            End Try
        End Function

        Public Shared Function Versiyonu(ByVal DllYolu As String, Optional ByVal HataFirlat As Boolean = False, Optional ByVal OrjVersiyonVer As Boolean = False) As String
            Ayarlar.AyarKontrol()

            If HataFirlat = True Then
                CursorGosterWait()
            End If

            Try
                If File.Exists(DllYolu) Then
                    Dim ver As String = FileVersionInfo.GetVersionInfo(DllYolu).FileVersion

                    If String.IsNullOrEmpty(ver) Then
                        If HataFirlat = True Then
                            CursorGosterDefault()
                        End If
                        Return "v1.0"
                    Else
                        If OrjVersiyonVer = True Then
                            If HataFirlat = True Then
                                CursorGosterDefault()
                            End If
                            Return ver
                        Else
                            If HataFirlat = True Then
                                CursorGosterDefault()
                            End If

                            ' A version with a single part has no index 1, so this line throws and
                            ' the Catch returns Nothing.
                            Return "v" & ver.Split("."c)(0) & "." & ver.Split("."c)(1)
                        End If

                    End If

                Else

                    If HataFirlat = True Then
                        NfBox("Uygulama bulunamadı !", "Uygulamanın adı değiştirilmiş yada silinmiş olabilir...")
                    End If

                    If NetLogAl(DllYolu) Then
                        NetLog.Uyari("Modül bulunamadı !" & vbNewLine & "Modülün adı değiştirilmiş yada silinmiş olabilir..." & vbNewLine & "Dosya Yolu: " & DllYolu)
                    End If

                    Return Nothing
                End If

            Catch ex As Exception
                If HataFirlat = True Then
                    NfBox("Beklenmeyen bir hata oluştu !", HataMesajiVer(ex))
                End If

                If NetLogAl(DllYolu) Then
                    NetLog.Hata(New Exception("Modülün versiyon bilgisi alınırken beklenmeyen bir hata oluştu !", ex))
                End If

                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Shows a message box titled "&lt;assembly&gt;.&lt;class&gt; sınıfı yüklenemedi !" whose
        ''' body is the SinifHataGetir text. Ex may be Nothing.
        ''' </summary>
        Private Shared Sub SinifHata(ByVal DllYolu As String, ByVal Asm As Reflection.Assembly, ByVal ClassAdi As String, ByVal Ex As Exception)
            Dim Hata As String = String.Empty

            If Ex IsNot Nothing Then
                Hata &= vbNewLine & vbNewLine & HataMesajiVer(Ex)
            End If

            NfBox(Asm.GetName.Name & "." & ClassAdi & " sınıfı yüklenemedi !", SinifHataGetir(Asm, ClassAdi, Ex))
        End Sub

        ''' <summary>
        ''' Builds the explanation for a class that could not be resolved or created: three fixed
        ''' possible causes, followed by two blank lines and the HataMesajiVer text when Ex is
        ''' given.
        ''' </summary>
        Private Shared Function SinifHataGetir(ByVal Asm As Reflection.Assembly, ByVal ClassAdi As String, ByVal Ex As Exception) As String
            Dim Hata As String = String.Empty

            If Ex IsNot Nothing Then
                Hata &= vbNewLine & vbNewLine & HataMesajiVer(Ex)
            End If

            Return "- Sınıfın bağımlılıkları eksik olabilir," & vbNewLine &
                "- Sınıfın adı değiştirilmiş olabilir," & vbNewLine &
                "- Sınıf kaldırılmış olabilir." & Hata
        End Function

        ''' <summary>
        ''' Decides whether a DLL's events are logged: only for a non-empty path to an existing file
        ''' whose name is not one of seven fixed file names. Contains on the array uses the default
        ''' string comparer, so the name must also match in case.
        ''' </summary>
        Private Shared Function NetLogAl(ByVal DllYolu As String) As Boolean
            If Not String.IsNullOrEmpty(DllYolu) AndAlso File.Exists(DllYolu) Then
                Dim fi As New FileInfo(DllYolu)
                Return Not {"NFAjanda.dll", "TorriFenRapor.dll", "NetStore.dll", "netwb.dll", "SerbestRapor.dll", "TorriFen.Sohbet.dll", "TorriFenYedek.dll"}.Contains(fi.Name)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Classes named in this list of six are not logged by Ekle, Cagir and YetkiKontrol even
        ''' when the DLL itself is. The match is exact and case-sensitive.
        ''' </summary>
        Private Shared Function NetLogAlSinif(ByVal SinifAdi As String) As Boolean
            Return Not {"Sql", "UygulamaEtkilesim", "IndirmeKontrol", "AcilisKontrol", "DosyayiKilitle", "Tanimlamalar"}.Contains(SinifAdi)
        End Function

        ''' <summary>
        ''' Returns the assembly-level GuidAttribute value when one is present, otherwise an empty
        ''' string. Any reflection failure also gives an empty string.
        ''' </summary>
        Public Shared Function GetGuid(ByVal Asm As Reflection.Assembly) As String
            Try
                Dim theAttributes As Object() = Asm.GetCustomAttributes(GetType(System.Runtime.InteropServices.GuidAttribute), False)
                If theAttributes.Length > 0 Then
                    Return DirectCast(theAttributes(0), Runtime.InteropServices.GuidAttribute).Value
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Renders the public key token as lowercase hex with two digits per byte, so the
        ''' eight-byte token of a strong-named assembly becomes 16 characters. Assemblies without a
        ''' token give "None".
        ''' </summary>
        Public Shared Function GetPublicKeyToken(ByVal Asm As Reflection.Assembly) As String
            Dim data As Byte() = Asm.GetName.GetPublicKeyToken()
            If data Is Nothing OrElse data.Length = 0 Then Return "None"
            Dim Sonuc As String = String.Empty
            For i = 0 To data.GetLength(0) - 1
                Sonuc &= String.Format("{0:x2}", data(i))
            Next
            Return Sonuc
        End Function

        ''' <summary>
        ''' Describes one class found by Tara: the values read from the class's properties, plus the
        ''' file name, extension, size and display version of the DLL it came from.
        ''' </summary>
        Public Class DLLBilgileri
            Public Property RaporTanimi As String
            Public Property ClassAdi As String
            Public Property Kategori As String
            Public Property AktifGrafikTipi As Integer
            Public Property DLLTipi As Enums.DLLTipi
            Public Property MenuAdi As String
            Public Property MenuIcon As Image = Nothing
            Public Property YetkiGoruntuleme As Boolean
            Public Property YetkiYeniKayit As Boolean
            Public Property YetkiDuzeltme As Boolean
            Public Property YetkiSilme As Boolean
            Public Property MdiParentMi As Boolean
            Public Property Yolu As String
            Public Property DLLDosyaAdi As String
            Public Property Uzantisi As String
            Public Property DosyaBoyutu As Long
            Public Property Versiyonu As String
            Public Property MenudeGozuksun As Boolean
            Public Property Yetkilendirilsin As Boolean

            ''' <summary>
            ''' Constructing an entry runs the settings check, so each DLLBilgileri created by Tara
            ''' calls Ayarlar.AyarKontrol again.
            ''' </summary>
            Public Sub New()
                Ayarlar.AyarKontrol()
            End Sub

            ''' <summary>
            ''' Must be called after Yolu is set. If the path is invalid or the file's details
            ''' cannot be read, the three file fields become empty or zero instead of throwing.
            ''' </summary>
            Public Sub DosyaBilgileriniAl()
                Try
                    Dim fi As New FileInfo(Yolu)
                    DLLDosyaAdi = fi.Name
                    Uzantisi = fi.Extension
                    DosyaBoyutu = fi.Length
                Catch ex As Exception
                    DosyaBoyutu = 0
                    Uzantisi = ""
                    DLLDosyaAdi = ""
                End Try
            End Sub

        End Class

        ''' <summary>
        ''' Cache entry for DLLIslemleri.Yukle: the loaded assembly with the path and timestamps it
        ''' was loaded from, and the same details for the pdb when one existed. DateTime fields
        ''' initialised with Nothing hold DateTime.MinValue.
        ''' </summary>
        Private Class ClsDLL
            Public Property DLL As Reflection.Assembly
            Public Property Yol As String = String.Empty
            Public Property Olusturma As DateTime = Nothing
            Public Property Degistirme As DateTime = Nothing
            Public Property pdbVar As Boolean = False
            Public Property pdbYolu As String = String.Empty
            Public Property pdbOlusturma As DateTime = Nothing
            Public Property pdbDegistirme As DateTime = Nothing
        End Class

    End Class

    ''' <summary>
    ''' Plain holder for a report's ID, category and title, which the constructor copies from its
    ''' three arguments.
    ''' </summary>
    Public Class clsSerbestRapor
        Public Sub New(ID As Integer, kategori As String, raporTanimi As String)
            Me.ID = ID
            Me.kategori = kategori
            Me.raporTanimi = raporTanimi
        End Sub
        Public Property ID As Integer
        Public Property kategori As String = String.Empty
        Public Property raporTanimi As String = String.Empty
    End Class

End Module
