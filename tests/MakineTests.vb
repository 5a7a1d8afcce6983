' Makine kimliği (WMI yerine geçen stubs/System.Management), Netsis sürümü (CreateObject ile
' stubs/NetOpenX), çalışma anında VB betikleri (Mono'nun VBCodeProvider'ı ve stubs/vbnc).
Imports System.IO

''' <summary>
''' Three groups of tests share this class: machine identity values checked against what the test
''' reads itself from /sys and /proc, the NetOpenX version lookup and its registry record, and
''' compiling and running VB source at run time through NFScript.
''' </summary>
Public Class MakineTests
    Public Sub New()
        ' xUnit builds a new instance for every test, so this runs before each one;
        ' Ortak.AyarlariYukle keeps a flag, and only the first call loads the settings.
        Ortak.AyarlariYukle()
    End Sub

    Private Shared Function Oku(Dosya As String) As String
        ' A missing file reads as an empty string, so absent sysfs entries compare equal to empty
        ' library results instead of throwing; Trim drops the trailing newline that sysfs values
        ' end with.
        Return If(File.Exists(Dosya), File.ReadAllText(Dosya).Trim(), "")
    End Function

    ''' <summary>Bu makinenin ağ kartları /sys/class/net'ten, sıra numarasına göre: (MAC "02FC00000001" biçiminde, tür, kablosuz mu).</summary>
    Private Shared Function Kartlar() As List(Of (Mac As String, Tur As String, Kablosuz As Boolean))
        ' Cards are ordered by kernel interface index, and colons are removed and letters
        ' upper-cased (02:fc:00:00:00:01 becomes 02FC00000001); an address made only of zeros, as
        ' on loopback, is dropped because trimming every 0 leaves nothing.
        Return Directory.GetDirectories("/sys/class/net").OrderBy(Function(d) CInt(Oku(d & "/ifindex"))).
            Select(Function(d) (Oku(d & "/address").Replace(":", "").ToUpperInvariant(), Oku(d & "/type"), Directory.Exists(d & "/wireless"))).
            Where(Function(k) k.Item1.Trim("0"c) <> "").ToList()
    End Function

    ''' <summary>/proc/cpuinfo'nun ilk işlemcisinin alanı.</summary>
    Private Shared Function Islemci(Alan As String) As String
        ' TakeWhile stops at the first blank line, which ends the first processor's block, so
        ' later cores are ignored; the value is everything after the first colon, and Nothing
        ' comes back when the field is absent.
        Return File.ReadAllLines("/proc/cpuinfo").TakeWhile(Function(s) s.Trim() <> "").
            Where(Function(s) s.Split(":"c)(0).Trim() = Alan).Select(Function(s) s.Substring(s.IndexOf(":"c) + 1).Trim()).FirstOrDefault()
    End Function

    ' --- makine kimliği ---
    <Fact>
    Public Sub Makine_MacDiskVeIslemciBuMakinedenOkunur()
        Dim Liste = Kartlar()
        ' MacListesi must give the same addresses in the same index order, with all-zero addresses
        ' already left out.
        Assert.Equal(Liste.Select(Function(k) k.Mac), MacListesi())
        ' Lisans anahtarı yok: kablosuz kart, yoksa Ethernet (tür 1), yoksa herhangi bir kart.
        Dim Secilen = Liste.Where(Function(k) k.Kablosuz).Concat(Liste.Where(Function(k) k.Tur = "1")).Concat(Liste).First()
        ' Because the three sequences are concatenated and First takes the earliest match, a
        ' wireless card wins even if it is also type 1; with a wired eth0 and a wlan0, the wlan0
        ' address is expected.
        Assert.Equal(Secilen.Mac, MacAdresiBul())

        ' İlk fiziksel diskin seri numarası (virtio diskinde /sys/block/<disk>/serial).
        Dim Disk = Directory.GetDirectories("/sys/block").Where(Function(d) Directory.Exists(d & "/device") AndAlso Not {"loop", "ram", "zram", "sr"}.Any(Function(o) Path.GetFileName(d).StartsWith(o))).OrderBy(Function(d) d).First()
        Dim Seri As String = Oku(Disk & "/serial")
        ' When the disk folder gives no serial, the device folder is tried instead.
        If Seri = "" Then Seri = Oku(Disk & "/device/serial")
        Assert.Equal(Seri, GetHDDSerial())

        Assert.Equal(Islemci("model name"), DonanimBilgileri.IslemciId(DonanimBilgileri.Islemci.Name))
        ' ProcessorId: CPUID 1'in EDX'i ve EAX'ı (imza: aile, model, adım) onaltılık.
        Dim Kimlik As String = DonanimBilgileri.IslemciId(DonanimBilgileri.Islemci.ProcessorId)
        Dim Aile As Integer = CInt(Islemci("cpu family")), Model As Integer = CInt(Islemci("model"))
        ' For family 6, model 85, stepping 7: 6<<8 = 0x600, (85 And 15)<<4 = 0x50, stepping 7,
        ' extended family 0 and (85>>4)<<16 = 0x50000, giving 00050657; for family 23, model 1,
        ' stepping 2 the base family caps at 15 and the remaining 8 goes to bit 20, giving
        ' 00800F12.
        Dim Imza As Integer = (Math.Min(Aile, 15) << 8) Or ((Model And 15) << 4) Or CInt(Islemci("stepping")) Or (Math.Max(Aile - 15, 0) << 20) Or ((Model >> 4) << 16)
        ' Kimlik holds sixteen hex digits: the first eight are EDX and the last eight are the
        ' signature.
        Assert.Equal(Imza.ToString("X8"), Kimlik.Substring(8))
        Dim Edx As Long = Convert.ToInt64(Kimlik.Substring(0, 8), 16)
        Dim Bayraklar = Islemci("flags").Split(" "c)
        ' Bit 0 of EDX is the FPU flag and bit 26 is SSE2, so each bit must agree with whether the
        ' kernel lists that flag.
        Assert.Equal(Bayraklar.Contains("fpu"), (Edx And 1) <> 0)
        Assert.Equal(Bayraklar.Contains("sse2"), (Edx And (1 << 26)) <> 0)

        ' MacAdress: IP'si olan ilk kartın MAC'i, WMI gibi iki nokta üst üste ile.
        Dim Acik = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().First(Function(a) a.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback AndAlso a.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up AndAlso a.GetIPProperties().UnicastAddresses.Count > 0)
        ' Each byte becomes two upper-case hex digits, and the bytes are joined with colons, for
        ' example 02:FC:00:00:00:01.
        Assert.Equal(String.Join(":", Acik.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2"))), DonanimBilgileri.MacAdress())
    End Sub

    <Fact>
    Public Sub Makine_GizliDegerlerBosDoner()
        ' Makinenin göstermediği (DMI yoksa BIOS/anakart) ya da hiç olmayan değerler hata değil, boş metindir.
        Dim Dmi = Function(Ad As String) Oku("/sys/class/dmi/id/" & Ad)
        ' Where the DMI file is missing, Oku yields empty text, and the library must then also
        ' return an empty string rather than fail.
        Assert.Equal(Dmi("bios_vendor"), DonanimBilgileri.BiosId(DonanimBilgileri.Bios.Manufacturer))
        Assert.Equal(Dmi("board_serial"), DonanimBilgileri.AnaKartId(DonanimBilgileri.Anakart.SerialNumber))
        ' These two values are asserted empty unconditionally, whatever the machine.
        Assert.Equal("", DonanimBilgileri.IslemciId(DonanimBilgileri.Islemci.UniqueId))
        Assert.Equal("", DonanimBilgileri.DiskId(DonanimBilgileri.Disk.TotalHeads))
        ' Ekran kartı (PCI sınıfı 03) olmayan makinede boş.
        Dim EkranVar As Boolean = Directory.GetDirectories("/sys/bus/pci/devices").Any(Function(d) Oku(d & "/class").StartsWith("0x03"))
        ' Only presence is compared: a display device must give a non-empty name, and no display
        ' device must give an empty one.
        Assert.Equal(EkranVar, DonanimBilgileri.EkranKartiId(DonanimBilgileri.EkranKarti.Name) <> "")
    End Sub

    ' --- Netsis sürümü ---
    <Fact>
    Public Sub Netsis_NetOpenXSurumuBulunurVeKaydedilir()
        ' GetAssemblyName reads the version from the file's manifest, which gives the expected
        ' value without loading NetOpenX into the test's domain.
        Dim Beklenen As String = Reflection.AssemblyName.GetAssemblyName(Path.Combine(AppPath(), "NetOpenX.dll")).Version.ToString()
        ' Clearing the cached field makes the calls below actually look the version up.
        RegeditIslemleri.Netsis.NetopenXVersiyon = ""
        ' With False the version is returned but, as the next assertion shows, not written to the
        ' registry.
        Assert.Equal(Beklenen, RegeditIslemleri.Netsis.NetOpenXVersiyonBul(False))
        Assert.True(String.IsNullOrEmpty(RegeditIslemleri.OpsiyonelStr("NetopenXVersiyon", "Netsis")))
        ' The default call both returns the version and records it in the registry and in the
        ' shared field.
        Assert.Equal(Beklenen, RegeditIslemleri.Netsis.NetOpenXVersiyonBul())
        Assert.Equal(Beklenen, RegeditIslemleri.OpsiyonelStr("NetopenXVersiyon", "Netsis"))
        Assert.Equal(Beklenen, RegeditIslemleri.Netsis.NetopenXVersiyon)
    End Sub

    <Fact>
    Public Sub Netsis_NetOpenXYoksaHataGosterirBosDoner()
        ' The test runs twice: the parent, where the variable is unset, prepares a copy and starts
        ' itself as a child; in the child, CocukCalistir has set the variable to the test name, so
        ' the dialog part below runs.
        If Environment.GetEnvironmentVariable("TORRIFEN_COCUK") Is Nothing Then
            ' CreateObject programın klasöründeki derlemelerde arar: NetOpenX.dll'siz bir kopyada çocuk süreç.
            Dim Klasor As String = Ortak.GeciciKlasor("J37")
            ' Every file except those named NetOpenX.* is copied, so the child's lookup cannot
            ' find that assembly.
            For Each Dosya In Directory.GetFiles(AppPath()).Where(Function(d) Not Path.GetFileName(d).StartsWith("NetOpenX."))
                File.Copy(Dosya, Path.Combine(Klasor, Path.GetFileName(Dosya)), True)
            Next
            ' The child's xunit summary must report exactly one test with no errors or failures;
            ' Return keeps the parent from running the dialog part itself.
            Assert.Contains("Total: 1, Errors: 0, Failed: 0", Ortak.CocukCalistir(GetType(MakineTests), "Netsis_NetOpenXYoksaHataGosterirBosDoner", "", Klasor:=Klasor))
            Return
        End If
        ' Bekleme ekranı açıkken çıkan hata kutusu okunup kapatılır; sürüm boş döner, hiçbir şey kaydedilmez.
        Dim Mesaj As String = Nothing
        ' Declared first and assigned afterwards so that the lambda can pass itself back to
        ' AcilacakPencerede.
        Dim Kapat As Action(Of Form) = Nothing
        Kapat = Sub(f)
                    ' If the first new window is the splash screen, the error box is sought among
                    ' the other visible forms; if it has not appeared yet, the watcher is re-armed
                    ' for the next new window.
                    If TypeOf f Is SplashScreen Then f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso Not TypeOf x Is SplashScreen)
                    If f Is Nothing Then Ortak.AcilacakPencerede(Kapat) : Return
                    ' All descendant control texts are joined with |, so the message can be
                    ' searched whichever control holds it.
                    Mesaj = String.Join("|", Altlar(f).Select(Function(c) c.Text))
                    f.Close()
                End Sub
        ' The watcher is armed before the call because the error box is modal and blocks
        ' NetOpenXVersiyonBul until it closes; the timer still ticks on this thread inside the
        ' modal loop.
        Ortak.AcilacakPencerede(Kapat)
        ' The value before the call is kept to prove that the failed lookup writes nothing.
        Dim Onceki As String = RegeditIslemleri.OpsiyonelStr("NetopenXVersiyon", "Netsis")
        Assert.Equal("", RegeditIslemleri.Netsis.NetOpenXVersiyonBul())
        Assert.Contains("NetopenX versiyon bilgisi okunamadı!", Mesaj)
        Assert.Equal(Onceki, RegeditIslemleri.OpsiyonelStr("NetopenXVersiyon", "Netsis"))
    End Sub

    ' --- betikler ---
    Private Const Betik As String =
        "Public Class Hesap" & vbLf &
        "    Public Function Calistir(Ad As String) As String" & vbLf &
        "        Dim Sb As New StringBuilder(HttpUtility.HtmlEncode(Ad))" & vbLf &
        "        Return Sb.Append("":"").Append(GetType(NFScript).Name).ToString()" & vbLf &
        "    End Function" & vbLf &
        "End Class"

    <Fact>
    Public Sub Betik_DerlenirVeCalisir()
        Dim S As New NFScript
        ' The script's StringBuilder needs System.Text and HttpUtility needs System.Web, so both
        ' imports and the System.Web reference are added before compiling.
        S.AddImport("System.Text")
        S.AddImport("System.Web")
        S.AddReference("System.Web.dll")
        ' Run with a class name compiles the source and returns a new instance of that class,
        ' which is called late-bound below.
        Dim Nesne As Object = S.Run("Hesap", Betik)
        ' HtmlEncode turns a<b into a&lt;b, and GetType(NFScript).Name gives NFScript, so the
        ' script can see the library's own types.
        Assert.Equal("a&lt;b:NFScript", Nesne.Calistir("a<b"))
        ' CreateInstance builds another object from the last compiled assembly without compiling
        ' again, as the shared assembly checked at the end shows.
        Dim Ikinci As Object = S.CreateInstance("Hesap")
        Assert.NotSame(Nesne, Ikinci)
        Assert.Equal("x:NFScript", Ikinci.Calistir("x"))
        Assert.Same(Nesne.GetType().Assembly, Ikinci.GetType().Assembly)
    End Sub

    <Fact>
    Public Sub Betik_HataSatiriylaBildirilirVeEskiDerlemeBirakilir()
        Dim S As New NFScript
        ' With nothing compiled yet, there is no type to create.
        Assert.Throws(Of Exception)(Function() S.CreateInstance("Hesap"))
        S.AddImport("System.Text")
        ' Derlenen bir betikten sonra hatalı betik: 3. satırdaki tanımsız ad, derlenen metindeki
        ' satırıyla (öne eklenen iki Imports satırı, kütüphaneninki ve System.Text, dahil: 5) ve sütunuyla bildirilir.
        Dim Asm As Reflection.Assembly = S.Run(Betik.Replace("HttpUtility.HtmlEncode(Ad)", "Ad"))
        Assert.NotNull(Asm.GetType("Hesap"))
        Dim Hata = Assert.Throws(Of Exception)(Function() S.Run(Betik.Replace("HttpUtility", "Tanimsiz")))
        ' Column 37: eight spaces, then Dim Sb As New and StringBuilder(, take up 36 characters,
        ' so Tanimsiz starts at the 37th.
        Assert.Contains("Satır: 5 Sutun: 37", Hata.Message)
        ' BC30451 is the VB compiler's code for a name that is not declared.
        Assert.Contains("BC30451", Hata.Message)
        ' The failed results stay readable through CompileResults.
        Assert.True(S.CompileResults.Errors.HasErrors)
        ' After the failed compile, Hesap can no longer be created, even though the previous Run
        ' succeeded.
        Assert.Throws(Of Exception)(Function() S.CreateInstance("Hesap"))
    End Sub
End Class
