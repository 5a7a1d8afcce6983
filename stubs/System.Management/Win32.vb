' Stand-in for WMI's Win32_* classes: each instance is read from this machine's /proc, /sys and network interfaces (Nothing where the machine hides a value).
Namespace System.Management

    Friend Module Win32

        Friend Function Ornekler(Sinif As String) As List(Of ManagementObject)
            Select Case Sinif.ToLowerInvariant()
                Case "win32_processor" : Return Islemciler()
                Case "win32_bios"
                    Return New List(Of ManagementObject) From {New ManagementObject(
                        "Manufacturer", Dmi("bios_vendor"), "SMBIOSBIOSVersion", Dmi("bios_version"),
                        "IdentificationCode", Nothing, "SerialNumber", Dmi("product_serial"),
                        "ReleaseDate", CimTarih(Dmi("bios_date")), "Version", AcpiSurum())}
                Case "win32_baseboard"
                    Return New List(Of ManagementObject) From {New ManagementObject(
                        "Manufacturer", Dmi("board_vendor"), "Product", Dmi("board_name"), "Model", Nothing,
                        "Name", "Base Board", "SerialNumber", Dmi("board_serial"))}
                Case "win32_diskdrive"
                    Return Diskler().Select(Function(d, i) New ManagementObject(
                        "Model", Oku(d & "/device/model"), "Manufacturer", Oku(d & "/device/vendor"),
                        "Signature", MbrImzasi("/dev/" & Path.GetFileName(d)), "TotalHeads", Nothing,
                        "DeviceID", "\\.\PHYSICALDRIVE" & i)).ToList()
                Case "win32_physicalmedia"
                    Return Diskler().Select(Function(d, i) New ManagementObject(
                        "Tag", "\\.\PHYSICALDRIVE" & i,
                        "SerialNumber", If(Oku(d & "/serial"), If(Oku(d & "/device/serial"), Oku(d & "/device/wwid"))))).ToList()
                Case "win32_videocontroller" : Return EkranKartlari()
                Case "win32_networkadapterconfiguration" : Return AgAyarlari()
            End Select
            Throw New ManagementException("Invalid class")
        End Function

        Private Function Oku(Dosya As String) As String
            Try
                If Not File.Exists(Dosya) Then Return Nothing
                Dim Metin As String = File.ReadAllText(Dosya).Replace(ChrW(0), "").Trim()
                Return If(Metin = "", Nothing, Metin)
            Catch
                Return Nothing
            End Try
        End Function

        Private Function Dmi(Ad As String) As String
            Return Oku("/sys/class/dmi/id/" & Ad)
        End Function

        ' bios_date is MM/dd/yyyy; WMI gives CIM datetime.
        Private Function CimTarih(Tarih As String) As String
            Dim t As Date
            If Tarih Is Nothing OrElse Not Date.TryParseExact(Tarih, "MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, t) Then Return Nothing
            Return t.ToString("yyyyMMdd") & "000000.000000+000"
        End Function

        ' Win32_BIOS.Version: the ACPI root table's OEM ID and OEM revision ("OEMID  - 1072009").
        Private Function AcpiSurum() As String
            For Each Tablo As String In {"XSDT", "RSDT", "FACP"}
                Try
                    Dim b As Byte() = File.ReadAllBytes("/sys/firmware/acpi/tables/" & Tablo)
                    If b.Length >= 28 Then Return Text.Encoding.ASCII.GetString(b, 10, 6) & " - " & BitConverter.ToUInt32(b, 24).ToString("X")
                Catch
                End Try
            Next
            Return Nothing
        End Function

        ' Win32_Processor: one per physical id; ProcessorId is CPUID leaf 1 EDX and EAX in hex, rebuilt from the flags and the signature.
        Private ReadOnly EdxBitleri As String() = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
                                                   "pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}

        Private Function Islemciler() As List(Of ManagementObject)
            Dim Liste As New List(Of ManagementObject)
            Dim Gorulen As New HashSet(Of String)
            Dim Metin As String = If(Oku("/proc/cpuinfo"), "")
            For Each Blok As String In Metin.Replace(vbCr, "").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim Alan As New Dictionary(Of String, String)
                For Each Satir As String In Blok.Split(CChar(vbLf))
                    Dim i As Integer = Satir.IndexOf(":"c)
                    If i > 0 Then Alan(Satir.Substring(0, i).Trim()) = Satir.Substring(i + 1).Trim()
                Next
                If Not Alan.ContainsKey("processor") Then Continue For
                Dim Fiziksel As String = If(Alan.ContainsKey("physical id"), Alan("physical id"), "0")
                If Not Gorulen.Add(Fiziksel) Then Continue For
                Dim Kimlik As String = Nothing
                If Alan.ContainsKey("flags") AndAlso Alan.ContainsKey("cpu family") Then
                    Dim Bayraklar As New HashSet(Of String)(Alan("flags").Split(" "c))
                    ' Unlike WMI, which reads CPUID, ProcessorId is rebuilt from the /proc/cpuinfo
                    ' flags. EDX bits with no flag name (bits 10 and 20), and any flag the kernel
                    ' does not list, stay 0.
                    Dim Edx As UInteger = 0
                    For b As Integer = 0 To 31
                        If EdxBitleri(b) <> "" AndAlso Bayraklar.Contains(EdxBitleri(b)) Then Edx = Edx Or (1UI << b)
                    Next
                    Dim Aile As Integer = CInt(Alan("cpu family")), Model As Integer = CInt(Alan("model")), Adim As Integer = CInt(Alan("stepping"))
                    Dim Eax As UInteger = CUInt(Math.Min(Aile, 15) << 8 Or (Model And 15) << 4 Or Adim)
                    If Aile >= 15 Then Eax = Eax Or CUInt((Aile - 15) << 20)
                    If Aile = 6 OrElse Aile >= 15 Then Eax = Eax Or CUInt((Model >> 4) << 16)
                    Kimlik = Edx.ToString("X8") & Eax.ToString("X8")
                End If
                Liste.Add(New ManagementObject("Name", If(Alan.ContainsKey("model name"), Alan("model name"), Nothing),
                                               "ProcessorId", Kimlik, "UniqueId", Nothing,
                                               "DeviceID", "CPU" & (Gorulen.Count - 1)))
            Next
            Return Liste
        End Function

        ' Physical disks: block devices with a device behind them (no loop, ram, zram or optical drives).
        Private Function Diskler() As List(Of String)
            If Not Directory.Exists("/sys/block") Then Return New List(Of String)
            Return Directory.GetDirectories("/sys/block").Where(Function(d) Directory.Exists(d & "/device") AndAlso
                Not {"loop", "ram", "zram", "sr"}.Any(Function(o) Path.GetFileName(d).StartsWith(o))).OrderBy(Function(d) d).ToList()
        End Function

        ' The MBR disk signature (4 bytes at 440); Nothing for GPT disks or when the disk can't be read.
        Private Function MbrImzasi(Aygit As String) As Object
            Try
                Dim b(511) As Byte
                Using fs As New FileStream(Aygit, FileMode.Open, FileAccess.Read)
                    If fs.Read(b, 0, 512) < 512 Then Return Nothing
                End Using
                If b(510) <> &H55 OrElse b(511) <> &HAA OrElse b(450) = &HEE Then Return Nothing
                Return BitConverter.ToUInt32(b, 440)
            Catch
                Return Nothing
            End Try
        End Function

        ' Display devices (PCI class 03): the name from pci.ids when the machine has it, the driver's module version.
        Private Function EkranKartlari() As List(Of ManagementObject)
            Dim Liste As New List(Of ManagementObject)
            If Not Directory.Exists("/sys/bus/pci/devices") Then Return Liste
            For Each d As String In Directory.GetDirectories("/sys/bus/pci/devices").OrderBy(Function(x) x)
                If Not If(Oku(d & "/class"), "").StartsWith("0x03") Then Continue For
                Dim Uretici As String = Oku(d & "/vendor").Substring(2), Aygit As String = Oku(d & "/device").Substring(2)
                Dim Surucu As String = If(Oku(d & "/uevent"), "").Split(CChar(vbLf)).Where(Function(s) s.StartsWith("DRIVER=")).Select(Function(s) s.Substring(7)).FirstOrDefault()
                ' Name comes from pci.ids or falls back to the PCI\VEN_&DEV_ id, and DriverVersion
                ' is the kernel module's version (Nothing when the module has none). WMI gives the
                ' driver's own name and version.
                Liste.Add(New ManagementObject("Name", If(PciAdi(Uretici, Aygit), "PCI\VEN_" & Uretici.ToUpper() & "&DEV_" & Aygit.ToUpper()),
                                               "DriverVersion", If(Surucu Is Nothing, Nothing, Oku("/sys/module/" & Surucu.Replace("-", "_") & "/version")),
                                               "DeviceID", "VideoController" & (Liste.Count + 1)))
            Next
            Return Liste
        End Function

        Private Function PciAdi(Uretici As String, Aygit As String) As String
            For Each Dosya As String In {"/usr/share/misc/pci.ids", "/usr/share/hwdata/pci.ids"}
                If Not File.Exists(Dosya) Then Continue For
                Dim UreticiAdi As String = Nothing
                For Each Satir As String In File.ReadLines(Dosya)
                    If UreticiAdi Is Nothing Then
                        If Satir.StartsWith(Uretici & "  ") Then UreticiAdi = Satir.Substring(6)
                    ElseIf Satir.StartsWith(vbTab & Aygit & "  ") Then
                        Return UreticiAdi & " " & Satir.Substring(7)
                    ElseIf Satir <> "" AndAlso Not Satir.StartsWith(vbTab) AndAlso Not Satir.StartsWith("#") Then
                        Return UreticiAdi
                    End If
                Next
            Next
            Return Nothing
        End Function

        ' One per adapter (no loopback): MACAddress as WMI writes it, IPEnabled when it is up with an address.
        Private Function AgAyarlari() As List(Of ManagementObject)
            Dim Liste As New List(Of ManagementObject)
            For Each Ag As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If Ag.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                Dim Mac As Byte() = Ag.GetPhysicalAddress().GetAddressBytes()
                Dim Adresli As Boolean = Ag.OperationalStatus = OperationalStatus.Up AndAlso Ag.GetIPProperties().UnicastAddresses.Count > 0
                ' Description is the interface name and Index only counts the adapters listed
                ' here. WMI gives the adapter's description and its system index.
                Liste.Add(New ManagementObject("Description", Ag.Name, "Index", Liste.Count,
                                               "MACAddress", If(Mac.Length = 0, Nothing, String.Join(":", Mac.Select(Function(b) b.ToString("X2")))),
                                               "IPEnabled", Adresli))
            Next
            Return Liste
        End Function

    End Module

End Namespace
