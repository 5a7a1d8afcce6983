' Keeps the application's settings in the Windows registry and exposes each one as a shared
' property. Every accessor goes through KeyGetir, which opens or creates the key path under
' HKCU\Software, or under HKEY_CLASSES_ROOT when RootIleCalis is set, with an optional
' per-executable level and an optional subfolder. The Opsiyonel* properties are the typed
' read/write layer: reads fall back to a default, and writes either store the value or delete the
' entry. The *Crypto variants route text through Genel.Crypto, and the *Ortak variants skip the
' per-executable level so that every executable under one AppName shares those values. Nested
' classes group settings by subfolder, and several cache what they read so that later gets skip
' the registry.
Imports System.Environment.SpecialFolder
Imports Microsoft.Win32

Public Class RegeditIslemleri

    ''' <summary>
    ''' Top-level registry folder for all settings. When it is left empty, KeyGetir fills it with
    ''' the assembly name on its first call and keeps that name for the rest of the process.
    ''' </summary>
    Public Shared Property AppName As String = String.Empty
    ''' <summary>
    ''' Name of the per-executable level below AppName. When it is empty, KeyGetir sets it from
    ''' ExeAdiBul(True) the first time that level is needed.
    ''' </summary>
    Public Shared Property AltAppName As String = String.Empty
    ''' <summary>
    ''' When True, non-shared accessors go one level deeper into AltAppName, so each executable
    ''' keeps its own values. The *Ortak accessors never use this level.
    ''' </summary>
    Public Shared Property AltAppKlasorOlustur As Boolean = True
    ''' <summary>
    ''' Switches the root from HKCU\Software to HKEY_CLASSES_ROOT. KeyGetir then creates and opens
    ''' AppName directly under that root.
    ''' </summary>
    Public Shared Property RootIleCalis As Boolean = False

#Region "GenelIslemler"

    ''' <summary>
    ''' Stored as plain text in the per-executable key. Assigning an empty string removes the entry,
    ''' so the next read returns Nothing.
    ''' </summary>
    Public Shared Property SonGirisYapanKul As String
        Get
            Return OpsiyonelStr("SonKullanici")
        End Get
        Set(value As String)
            OpsiyonelStr("SonKullanici") = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the shared key, so every executable under AppName sees the same flag. The default is
    ''' False, so setting False deletes the entry and only True is ever stored.
    ''' </summary>
    Public Shared Property ParolaHatirla As Boolean
        Get
            Return OpsiyonelBoolOrtak("ParolaHatirla", String.Empty, False)
        End Get
        Set(value As Boolean)
            OpsiyonelBoolOrtak("ParolaHatirla", String.Empty, False) = value
        End Set
    End Property

    ''' <summary>
    ''' Goes through the *Crypto layer, so a missing or undecodable entry reads as an empty string.
    ''' </summary>
    Public Shared Property SonGirisYapanParola As String
        Get
            Return OpsiyonelStrCrypto("SonKullaniciParola")
        End Get
        Set(value As String)
            OpsiyonelStrCrypto("SonKullaniciParola") = value
        End Set
    End Property

    Public Shared Property LisansEmail As String
        Get
            Return OpsiyonelStr("LisansEmail")
        End Get
        Set(value As String)
            OpsiyonelStr("LisansEmail") = value
        End Set
    End Property

    ''' <summary>
    ''' Reads LisansKey and passes it through Crypto.DeCrypto. Any exception while decoding turns
    ''' into an empty string. Nothing in this class writes LisansKey; only LisansEmail has a setter.
    ''' </summary>
    Public Shared ReadOnly Property LisansAnaHesap As String
        Get
            Dim RetVal As String = OpsiyonelStr("LisansKey")
            Try
                RetVal = Crypto.DeCrypto(RetVal)
            Catch ex As Exception
                RetVal = String.Empty
            End Try

            ' Requires exactly three pipe-separated fields and returns the middle one, so "a|b|c"
            ' gives "b". An empty result, or a different field count such as "a|b", gives an empty
            ' string.
            If String.IsNullOrEmpty(RetVal) OrElse RetVal.Split("|").Count <> 3 Then : Return String.Empty : Else : Return RetVal.Split("|")(1) : End If
        End Get
    End Property


    Public Shared Property ServerIp As String
        Get
            Return OpsiyonelStr("ServerIp")
        End Get
        Set(value As String)
            OpsiyonelStr("ServerIp") = value
        End Set
    End Property

    ''' <summary>
    ''' The server user name, the password and EntegreAnaDB go through the *Crypto layer, while
    ''' ServerIp and ServerVeriTabani are stored as plain text.
    ''' </summary>
    Public Shared Property ServerKullaniciAdi As String
        Get
            Return OpsiyonelStrCrypto("ServerKullaniciAdi")
        End Get
        Set(value As String)
            OpsiyonelStrCrypto("ServerKullaniciAdi") = value
        End Set
    End Property


    Public Shared Property ServerParola As String
        Get
            Return OpsiyonelStrCrypto("ServerParola")
        End Get
        Set(value As String)
            OpsiyonelStrCrypto("ServerParola") = value
        End Set
    End Property


    Public Shared Property EntegreAnaDB As String
        Get
            Return OpsiyonelStrCrypto("EntegreAnaDB")
        End Get
        Set(value As String)
            OpsiyonelStrCrypto("EntegreAnaDB") = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the stored text with the name of Yok as its default, so a missing entry falls through
    ''' to the name loop and resolves to Yok.
    ''' </summary>
    Public Shared Property EntegrasyonTipi As Enums.EntegrasyonTipi
        Get
            Dim entegrasyonStr As String = OpsiyonelStr("EntegrasyonTipi", Nothing, Enums.EntegrasyonTipi.Yok.ToString)
            If String.IsNullOrEmpty(entegrasyonStr) Then
                Return Enums.EntegrasyonTipi.Yok
            ElseIf entegrasyonStr.Length = 1 Then ''kısa versiyon kaydı..
                If entegrasyonStr = "N" Then
                    Return Enums.EntegrasyonTipi.Netsis
                Else
                    Return Enums.EntegrasyonTipi.Yok
                End If
            Else
                ' Compares the text with each member's name, case-sensitively. The loop variable
                ' is typed Integer, so each member is handled as its numeric value and converted
                ' back to the enum on return. A name that matches no member gives Yok.
                For Each eleman As Integer In [Enum].GetValues(GetType(Enums.EntegrasyonTipi))
                    If entegrasyonStr = [Enum].GetName(GetType(Enums.EntegrasyonTipi), eleman) Then
                        Return eleman
                    End If
                Next
                Return Enums.EntegrasyonTipi.Yok
            End If
        End Get
        Set(value As Enums.EntegrasyonTipi)
            ' value.ToString is never empty, so this always writes the full member name, including
            ' "Yok", and never deletes the entry.
            OpsiyonelStr("EntegrasyonTipi", Nothing, Enums.EntegrasyonTipi.Yok.ToString) = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Cache for AktifSirket, where an empty string means not loaded. If the stored value is empty,
    ''' the getter reads the registry again on every call.
    ''' </summary>
    Private Shared _AktifSirket As String = String.Empty
    Public Shared Property AktifSirket As String
        Get
            If String.IsNullOrEmpty(_AktifSirket) Then
                ' Once the cache is non-empty, later gets return it and do not see registry
                ' changes made elsewhere.
                _AktifSirket = OpsiyonelStrCrypto("AktifSirket")
            End If
            Return _AktifSirket
        End Get
        Set(value As String)
            OpsiyonelStrCrypto("AktifSirket") = value
            ' The registry is written first and the cache second, so after a completed set both
            ' hold the same value.
            _AktifSirket = value
        End Set
    End Property

    Private Shared _AktifSirketYili As Integer?
    Public Shared Property AktifSirketYili As Integer
        Get
            ' For an Integer, comparing with Nothing means comparing with 0, so a cached 0 counts
            ' as not loaded and triggers a fresh read.
            If _AktifSirketYili.HasValue = False OrElse _AktifSirketYili.Value = Nothing Then
                ' A missing entry reads as the current year. The entry is stored against a default
                ' of 0, so a saved current year stays that year in later years too.
                _AktifSirketYili = OpsiyonelInt("AktifSirketYili", Nothing, 0)
                If _AktifSirketYili.Value = 0 Then _AktifSirketYili = Now.Year
            End If
            Return _AktifSirketYili.Value
        End Get
        Set(value As Integer)
            ' Setting 0 deletes the entry because 0 is the default, and the next get then returns
            ' the current year. Any other value is stored as given.
            OpsiyonelInt("AktifSirketYili", Nothing, 0) = value
            _AktifSirketYili = value
        End Set
    End Property

    Public Shared Property ServerVeriTabani As String
        Get
            Return OpsiyonelStr("ServerVeriTabani")
        End Get
        Set(value As String)
            OpsiyonelStr("ServerVeriTabani") = value
        End Set
    End Property

    ''' <summary>
    ''' Base text accessor for the per-executable key, with Klasor as an optional subfolder. A get
    ''' returns VarsayilanDeger when the value is missing. A set stores non-empty text and deletes
    ''' the entry for an empty string or Nothing, so unset and empty are the same state.
    ''' </summary>
    Public Shared Property OpsiyonelStr(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As String = Nothing) As String
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            ' GetValue returns an Object, and assigning it to a String converts it, so a value
            ' stored as a number comes back as its text.
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            ' Each call opens a fresh key through KeyGetir and closes it here, so no handle to the
            ' leaf key is kept between calls.
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As String)
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then : Exit Property : End If
            If Not String.IsNullOrEmpty(value) Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    ' DeleteValue throws when the name does not exist. The empty Catch makes
                    ' clearing an entry that is already absent a no-op.
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Wraps OpsiyonelStr. A set stores Genel.Crypto.ha(value), and a get passes the stored text
    ''' through Genel.Crypto.DeCrypto. An empty read and any DeCrypto exception both return an empty
    ''' string, so a corrupt entry and a missing one look the same to callers.
    ''' </summary>
    Public Shared Property OpsiyonelStrCrypto(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As String = Nothing) As String
        Get
            Dim DegerVar As String = OpsiyonelStr(RegKey, Klasor, VarsayilanDeger)
            If String.IsNullOrEmpty(DegerVar) Then : Return String.Empty : End If
            Try
                Return Genel.Crypto.DeCrypto(DegerVar)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(value As String)
            Dim varsayilanVal As String
            If String.IsNullOrEmpty(VarsayilanDeger) = False Then
                Try
                    varsayilanVal = Genel.Crypto.ha(VarsayilanDeger)
                Catch ex As Exception
                    varsayilanVal = String.Empty
                End Try
            Else
                varsayilanVal = String.Empty
            End If
            ' An empty value is passed through unchanged so that OpsiyonelStr deletes the entry
            ' instead of storing ha applied to an empty string.
            If String.IsNullOrEmpty(value) Then
                OpsiyonelStr(RegKey, Klasor, varsayilanVal) = value
            Else
                OpsiyonelStr(RegKey, Klasor, varsayilanVal) = Genel.Crypto.ha(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer accessor. The registry value is read as an Object, held as a String, and converted
    ''' to Integer on return. A set stores only values that differ from VarsayilanDeger and deletes
    ''' the entry otherwise. Readers and writers must therefore pass the same default: IsletmeKodu
    ''' uses 1, so setting 1 removes the entry and a later read yields 1 again.
    ''' </summary>
    Public Shared Property OpsiyonelInt(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As Integer = 0) As Integer
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As Integer)
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then : Exit Property : End If
            If value <> VarsayilanDeger Then
                ' Passing an Integer to SetValue stores it as a DWORD.
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Same store-or-delete pattern as OpsiyonelInt, for Double. SetValue writes a Double as its
    ''' text, and that text is converted back to a Double on read.
    ''' </summary>
    Public Shared Property OpsiyonelDbl(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As Double = 0) As Double
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As Double)
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then : Exit Property : End If
            If value <> VarsayilanDeger Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for Boolean, but the default here is True. A Boolean is written as the text
    ''' "True" or "False" and converted back on read. Only the non-default value is ever on disk.
    ''' </summary>
    Public Shared Property OpsiyonelBool(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As Boolean = True) As Boolean
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As Boolean)
            Dim regesKey As RegistryKey = KeyGetir(Klasor)
            If regesKey Is Nothing Then : Exit Property : End If
            If value <> VarsayilanDeger Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Same as OpsiyonelStr, but it calls KeyGetir with OrtakMi True. That skips the AltAppName
    ''' level, so the value lives directly under AppName, or under its Klasor subfolder, and every
    ''' executable using that AppName shares it.
    ''' </summary>
    Public Shared Property OpsiyonelStrOrtak(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As String = Nothing) As String
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As String)
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then : Exit Property : End If
            If Not String.IsNullOrEmpty(value) Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Shared-key counterpart of OpsiyonelStrCrypto. An empty entry and a failed decode both read
    ''' as an empty string, and an empty set deletes the entry.
    ''' </summary>
    Public Shared Property OpsiyonelStrOrtakCrypto(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As String = Nothing) As String
        Get
            Dim DegerVar As String = OpsiyonelStrOrtak(RegKey, Klasor, VarsayilanDeger)
            If String.IsNullOrEmpty(DegerVar) Then : Return String.Empty : End If
            Try
                Return Genel.Crypto.DeCrypto(DegerVar)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(value As String)
            Dim varsayilanVal As String
            If String.IsNullOrEmpty(VarsayilanDeger) = False Then
                Try
                    varsayilanVal = Genel.Crypto.ha(VarsayilanDeger)
                Catch ex As Exception
                    varsayilanVal = String.Empty
                End Try
            Else
                varsayilanVal = String.Empty
            End If
            If String.IsNullOrEmpty(value) Then
                OpsiyonelStrOrtak(RegKey, Klasor, varsayilanVal) = value
            Else
                OpsiyonelStrOrtak(RegKey, Klasor, varsayilanVal) = Genel.Crypto.ha(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shared-key counterpart of OpsiyonelInt, with the same rule of storing only non-default
    ''' values.
    ''' </summary>
    Public Shared Property OpsiyonelIntOrtak(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As Integer = 0) As Integer
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As Integer)
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then : Exit Property : End If
            If value <> VarsayilanDeger Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Shared-key counterpart of OpsiyonelDbl. A value equal to VarsayilanDeger deletes the entry.
    ''' </summary>
    Public Shared Property OpsiyonelDblOrtak(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As Double = 0) As Double
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As Double)
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then : Exit Property : End If
            If value <> VarsayilanDeger Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Shared-key counterpart of OpsiyonelBool. Callers such as ParolaHatirla and the Gorunum flags
    ''' pass their own default, and only the opposite value is stored.
    ''' </summary>
    Public Shared Property OpsiyonelBoolOrtak(RegKey As String, Optional Klasor As String = Nothing, Optional VarsayilanDeger As Boolean = True) As Boolean
        Get
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then
                Return VarsayilanDeger
            End If
            Dim DegerVar As String = regesKey.GetValue(RegKey, VarsayilanDeger)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As Boolean)
            Dim regesKey As RegistryKey = KeyGetir(Klasor, True)
            If regesKey Is Nothing Then : Exit Property : End If
            If value <> VarsayilanDeger Then
                regesKey.SetValue(RegKey, value)
            Else
                Try
                    regesKey.DeleteValue(RegKey)
                Catch ex As Exception

                End Try
            End If
            regesKey.Close()
        End Set
    End Property


    ''' <summary>
    ''' Per-report text kept under a "Raporlar" subkey of the per-executable key, which is created
    ''' on first use. A get returns Nothing when the report has no entry, because this property
    ''' takes no default.
    ''' </summary>
    Public Shared Property RaporReg(RaporAdi As String) As String
        Get
            Dim regesKey As RegistryKey = KeyGetir()
            If regesKey Is Nothing Then
                Return Nothing
            End If
            ' OpenSubKey is called once to test whether the subkey exists and again after creating
            ' it to get a writable handle. The first handle is not reused.
            If regesKey.OpenSubKey("Raporlar", True) Is Nothing Then
                regesKey.CreateSubKey("Raporlar")
            End If
            regesKey = regesKey.OpenSubKey("Raporlar", True)
            If regesKey Is Nothing Then
                Return Nothing
            End If
            Dim DegerVar As String = regesKey.GetValue(RaporAdi, Nothing)
            regesKey.Close()
            Return DegerVar
        End Get
        Set(value As String)
            Dim regesKey As RegistryKey = KeyGetir()
            If regesKey Is Nothing Then
                Exit Property
            End If
            If regesKey.OpenSubKey("Raporlar", True) Is Nothing Then
                regesKey.CreateSubKey("Raporlar")
            End If
            regesKey = regesKey.OpenSubKey("Raporlar", True)
            If regesKey Is Nothing Then
                Exit Property
            End If
            ' Unlike OpsiyonelStr, this writes the value as given and never deletes. RaporRegSil
            ' is the way to remove an entry.
            regesKey.SetValue(RaporAdi, value)
            regesKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' Removes one report's entry. It also creates "Raporlar" if that subkey is missing, and a name
    ''' that is not present is ignored.
    ''' </summary>
    Public Shared Sub RaporRegSil(RaporAdi As String)
        Dim regesKey As RegistryKey = KeyGetir()
        If regesKey Is Nothing Then
            Exit Sub
        End If
        If regesKey.OpenSubKey("Raporlar", True) Is Nothing Then
            regesKey.CreateSubKey("Raporlar")
        End If
        regesKey = regesKey.OpenSubKey("Raporlar", True)
        If regesKey Is Nothing Then
            Exit Sub
        End If
        Try
            regesKey.DeleteValue(RaporAdi)
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds the settings path and returns a writable handle to it, creating each missing level
    ''' along the way. The levels are: the root (HKCR\AppName or HKCU\Software), then AppName when
    ''' not rooted in HKCR, then AltAppName when AltAppKlasorOlustur is True and OrtakMi is False,
    ''' then AltKlasor if given. With AppName "A", AltAppName "B" and AltKlasor "Gorunum", the
    ''' per-executable path is HKCU\Software\A\B\Gorunum and the shared path is
    ''' HKCU\Software\A\Gorunum.
    ''' </summary>
    Private Shared Function KeyGetir(Optional AltKlasor As String = Nothing, Optional OrtakMi As Boolean = False) As RegistryKey

        ' Runs on every registry access, because each accessor calls KeyGetir.
        AyarlarModulu.Ayarlar.AyarKontrol()

        ' AppName is filled once and then kept. Changing it later sends all following reads and
        ' writes to a different folder.
        If String.IsNullOrEmpty(AppName) Then : AppName = My.Application.Info.AssemblyName : End If

        Dim regClasses As RegistryKey
        Dim regKey As RegistryKey

        If RootIleCalis Then
            If Registry.ClassesRoot.OpenSubKey(AppName, True) Is Nothing Then
                Registry.ClassesRoot.CreateSubKey(AppName)
            End If
            regClasses = Registry.ClassesRoot.OpenSubKey(AppName, True)
        Else
            regClasses = Registry.CurrentUser.OpenSubKey("Software", True)
        End If
        ' Throws instead of returning Nothing, so callers get an exception here rather than their
        ' default value.
        If regClasses Is Nothing Then
            Throw New Exception("Regedit ayarları okunamıyor, Software Class'ı bulunamadı!")
        End If
        'Software\AppName
        If RootIleCalis = False Then
            If regClasses.OpenSubKey(AppName, True) Is Nothing Then
                regClasses.CreateSubKey(AppName)
            End If
            regClasses = regClasses.OpenSubKey(AppName, True)
        End If

        'Software\AppName\ExeAdı
        If AltAppKlasorOlustur AndAlso OrtakMi = False Then

            ' Once ExeAdiBul has returned non-empty text, it is cached in AltAppName and not
            ' called again.
            If String.IsNullOrEmpty(AltAppName) Then : AltAppName = ExeAdiBul(True) : End If

            If regClasses.OpenSubKey(AltAppName, True) Is Nothing Then
                regClasses.CreateSubKey(AltAppName)
            End If
            regClasses = regClasses.OpenSubKey(AltAppName, True)
        End If

        If Not String.IsNullOrEmpty(AltKlasor) Then
            'AltAppName\AltKlasor
            If regClasses.OpenSubKey(AltKlasor, True) Is Nothing Then
                regClasses.CreateSubKey(AltKlasor)
            End If
            regClasses = regClasses.OpenSubKey(AltKlasor, True)
        End If

        ' Reached only if reopening a subkey fails right after it was created.
        If regClasses Is Nothing Then
            Throw New Exception("Regedit ayarları okunamıyor!")
        End If

        regKey = regClasses
        Return regKey

    End Function


#Region "Firmalar"
    ''' <summary>
    ''' Dispatches on EntegrasyonTipi to the matching nested class, and each comparison reads
    ''' EntegrasyonTipi from the registry again. Types without a class of their own read
    ''' Ayarlar.KullaniciAdi, and a write for them changes nothing.
    ''' </summary>
    Public Shared Property entegreKullaniciAdi As String
        Get
            If EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then : Return Netsis.KullaniciAdi
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then : Return Logo.KullaniciAdi
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro Then : Return Mikro.KullaniciAdi
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Eta Then : Return Eta.KullaniciAdi
            Else : Return Ayarlar.KullaniciAdi
            End If
        End Get
        Set(value As String)
            If EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then : Netsis.KullaniciAdi = value
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then : Logo.KullaniciAdi = value
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro Then : Mikro.KullaniciAdi = value
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Eta Then : Eta.KullaniciAdi = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same dispatch as entegreKullaniciAdi. Types without a class of their own read as an empty
    ''' string and ignore writes.
    ''' </summary>
    Public Shared Property entegreParola As String
        Get
            If EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then : Return Netsis.Parola
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then : Return Logo.Parola
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro Then : Return Mikro.Parola
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Eta Then : Return Eta.Parola
            Else : Return String.Empty
            End If
        End Get
        Set(value As String)
            If EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then : Netsis.Parola = value
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then : Logo.Parola = value
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro Then : Mikro.Parola = value
            ElseIf EntegrasyonTipi = Enums.EntegrasyonTipi.Eta Then : Eta.Parola = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Window and appearance settings kept under the "Gorunum" subfolder of the shared key, so
    ''' every executable under AppName uses one layout.
    ''' </summary>
    Public Class Gorunum
        Private Shared Property GorunumAdi As String = "Gorunum"

        Public Shared Property ActiveSkin As String
            Get
                Return OpsiyonelStrOrtak("ActiveSkin", GorunumAdi, "Office 2019 Colorful")
            End Get
            Set(value As String)
                OpsiyonelStrOrtak("ActiveSkin", GorunumAdi, "Office 2019 Colorful") = value
            End Set
        End Property
        Public Shared Property ActivePalette As String
            Get
                Return OpsiyonelStrOrtak("ActivePalette", GorunumAdi, String.Empty)
            End Get
            Set(value As String)
                OpsiyonelStrOrtak("ActivePalette", GorunumAdi, String.Empty) = value
            End Set
        End Property
        ''' <summary>
        ''' The default is 0, so setting 0 deletes the entry. The integer is stored without any
        ''' range check.
        ''' </summary>
        Public Shared Property FormWindowState As Integer
            Get
                Return OpsiyonelIntOrtak("FormWindowState", GorunumAdi, 0)
            End Get
            Set(value As Integer)
                OpsiyonelIntOrtak("FormWindowState", GorunumAdi, 0) = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as text in the form "W, H" and parsed by splitting on the comma. VB's
        ''' string-to-Integer conversion accepts the leading space of the second part. A missing
        ''' entry gives 800×600. Each dimension is clamped to 200..2000, so "2500, 150" becomes
        ''' 2000×200.
        ''' </summary>
        Public Shared Property FormSize As Size
            Get
                Dim FormSizeString = OpsiyonelStrOrtak("FormSize", GorunumAdi, String.Empty)
                If String.IsNullOrEmpty(FormSizeString) Then : Return New Size(800, 600) : End If
                Dim RVal As New Size(FormSizeString.Split(",")(0), FormSizeString.Split(",")(1))
                If RVal.Width < 200 Then : RVal.Width = 200 : End If
                If RVal.Width > 2000 Then : RVal.Width = 2000 : End If
                If RVal.Height < 200 Then : RVal.Height = 200 : End If
                If RVal.Height > 2000 Then : RVal.Height = 2000 : End If
                Return RVal
            End Get
            Set(value As Size)
                OpsiyonelStrOrtak("FormSize", GorunumAdi, String.Empty) = String.Concat(value.Width, ", ", value.Height)
            End Set
        End Property
        ''' <summary>
        ''' Stored as "X, Y", and a missing entry gives (100, 100). Each coordinate below 0, or
        ''' beyond the primary screen's working area minus 50, is reset to 100 on its own. With a
        ''' working area 1920 wide, X 1900 exceeds 1870 and becomes 100, while Y is kept.
        ''' </summary>
        Public Shared Property FormPos As Point
            Get
                Dim FormPosString = OpsiyonelStrOrtak("FormPos", GorunumAdi, String.Empty)
                If String.IsNullOrEmpty(FormPosString) Then : Return New Point(100, 100) : End If
                Dim RValPos As New Point(FormPosString.Split(",")(0), FormPosString.Split(",")(1))
                If RValPos.X > Screen.PrimaryScreen.WorkingArea.Width - 50 Or RValPos.X < 0 Then : RValPos.X = 100 : End If
                If RValPos.Y > Screen.PrimaryScreen.WorkingArea.Height - 50 Or RValPos.Y < 0 Then : RValPos.Y = 100 : End If
                Return RValPos
            End Get
            Set(value As Point)
                OpsiyonelStrOrtak("FormPos", GorunumAdi, String.Empty) = String.Concat(value.X, ", ", value.Y)
            End Set
        End Property
        ''' <summary>
        ''' Uses the same "W, H" text as FormSize, but the size is returned without clamping.
        ''' RehberLocation is likewise returned unchecked.
        ''' </summary>
        Public Shared Property RehberSize As Size
            Get
                Dim FormSizeString = OpsiyonelStrOrtak("RehberSize", GorunumAdi, String.Empty)
                If String.IsNullOrEmpty(FormSizeString) Then : Return New Size(800, 600) : End If
                Return New Size(FormSizeString.Split(",")(0), FormSizeString.Split(",")(1))
            End Get
            Set(value As Size)
                OpsiyonelStrOrtak("RehberSize", GorunumAdi, String.Empty) = String.Concat(value.Width, ", ", value.Height)
            End Set
        End Property
        Public Shared Property RehberLocation As Point
            Get
                Dim FormPosString = OpsiyonelStrOrtak("RehberLocation", GorunumAdi, String.Empty)
                If String.IsNullOrEmpty(FormPosString) Then : Return New Point(100, 100) : End If
                Return New Point(FormPosString.Split(",")(0), FormPosString.Split(",")(1))
            End Get
            Set(value As Point)
                OpsiyonelStrOrtak("RehberLocation", GorunumAdi, String.Empty) = String.Concat(value.X, ", ", value.Y)
            End Set
        End Property
        Public Shared Property DokunmatikEkran As Boolean
            Get
                Return OpsiyonelBoolOrtak("DokunmatikEkran", GorunumAdi, False)
            End Get
            Set(value As Boolean)
                OpsiyonelBoolOrtak("DokunmatikEkran", GorunumAdi, False) = value
            End Set
        End Property

        ''' <summary>
        ''' The default is True here, so only False is ever stored.
        ''' </summary>
        Public Shared Property AcilisEkraniGorselStil As Boolean
            Get
                Return OpsiyonelBoolOrtak("AcilisEkraniGorselStil", GorunumAdi, True)
            End Get
            Set(value As Boolean)
                OpsiyonelBoolOrtak("AcilisEkraniGorselStil", GorunumAdi, True) = value
            End Set
        End Property

        Public Shared Property DmLayout As String
            Get
                Return OpsiyonelStrOrtak("DmLayout", GorunumAdi, Nothing)
            End Get
            Set(value As String)
                OpsiyonelStrOrtak("DmLayout", GorunumAdi, Nothing) = value
            End Set
        End Property

        ''' <summary>
        ''' The registry value name is spelled "RibonKapali". Keep that spelling when renaming the
        ''' property, so that saved settings are still found.
        ''' </summary>
        Public Shared Property RibbonKapali As Boolean
            Get
                Return OpsiyonelBoolOrtak("RibonKapali", GorunumAdi, False)
            End Get
            Set(value As Boolean)
                OpsiyonelBoolOrtak("RibonKapali", GorunumAdi, False) = value
            End Set
        End Property

        Public Shared Property SeciliRibonSayfasi As String
            Get
                Return OpsiyonelStrOrtak("SeciliRibonSayfasi", GorunumAdi, Nothing)
            End Get
            Set(value As String)
                OpsiyonelStrOrtak("SeciliRibonSayfasi", GorunumAdi, Nothing) = value
            End Set
        End Property
        Public Shared Property SimgeDurumu As Boolean
            Get
                Return OpsiyonelBoolOrtak("SimgeDurumu", GorunumAdi, False)
            End Get
            Set(value As Boolean)
                OpsiyonelBoolOrtak("SimgeDurumu", GorunumAdi, False) = value
            End Set
        End Property
        Public Shared Property RamOptimize As Boolean
            Get
                Return OpsiyonelBoolOrtak("RamOptimize", GorunumAdi, False)
            End Get
            Set(value As Boolean)
                OpsiyonelBoolOrtak("RamOptimize", GorunumAdi, False) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Settings kept in the "Netsis" subfolder of the per-executable key.
    ''' </summary>
    Public Class Netsis


        ''' <summary>
        ''' Shows the splash screen, creates the late-bound COM object by its ProgID and reads
        ''' Version. The version is saved when VersiyonKaydet is True and the text is non-empty. Any
        ''' failure shows a message through NfBox and returns an empty string. Finally always hides
        ''' the splash screen.
        ''' </summary>
        Public Shared Function NetOpenXVersiyonBul(Optional VersiyonKaydet As Boolean = True) As String
            Dim versiyon As String = String.Empty
            SplashScreen.Goster("Lütfen Bekleyin", "NetOpenX versiyonu alınıyor...")
            Dim oNetsis As Object = Nothing
            Try
                oNetsis = CreateObject("NetOpenX50.Kernel")
                versiyon = oNetsis.Version
                If VersiyonKaydet AndAlso String.IsNullOrEmpty(versiyon) = False Then : NetopenXVersiyon = versiyon : End If
            Catch ex As Exception
                NfBox("NetopenX versiyon bilgisi okunamadı! Lütfen NetopenX'in kayıtlı olduğundan emin olun.", ex.Message)
            Finally
                ' FreeNetsisLibrary is called while the object can still be called. After
                ' ReleaseComObject, calls through the same wrapper raise an exception.
                If oNetsis IsNot Nothing Then : oNetsis.FreeNetsisLibrary() : End If
                If oNetsis IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oNetsis) Then : System.Runtime.InteropServices.Marshal.ReleaseComObject(oNetsis) : End If
                oNetsis = Nothing
                SplashScreen.Gizle()
            End Try
            Return versiyon
        End Function

        ''' <summary>
        ''' Reading with no saved version calls NetOpenXVersiyonBul(True), so the first read can
        ''' show the splash screen and create the COM object. A failed lookup saves nothing, so the
        ''' next read tries again.
        ''' </summary>
        Public Shared Property NetopenXVersiyon As String
            Get
                Dim KayitliVersiyon = OpsiyonelStr("NetopenXVersiyon", "Netsis")
                If String.IsNullOrEmpty(KayitliVersiyon) Then
                    Return NetOpenXVersiyonBul(True)
                Else
                    Return KayitliVersiyon
                End If
            End Get
            Set(value As String)
                OpsiyonelStr("NetopenXVersiyon", "Netsis") = value
            End Set
        End Property


        ''' <summary>
        ''' Nullable cache where HasValue False means not loaded. Unlike AktifSirketYili, a cached 0
        ''' is kept, so the registry is read only once per process.
        ''' </summary>
        Private Shared Property _SubeKodu As Integer?
        Public Shared Property SubeKodu As Integer
            Get
                If _SubeKodu.HasValue = False Then
                    _SubeKodu = OpsiyonelInt("NetsisSubeKodu", "Netsis", 0)
                End If
                Return _SubeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("NetsisSubeKodu", "Netsis", 0) = value
                _SubeKodu = value
            End Set
        End Property

        Private Shared Property _IsletmeKodu As Integer?
        Public Shared Property IsletmeKodu As Integer
            Get
                If _IsletmeKodu.HasValue = False Then
                    ' The default is 1, so setting 1 deletes the entry, and a read of the missing
                    ' entry returns 1.
                    _IsletmeKodu = OpsiyonelInt("NetsisIsletmeKodu", "Netsis", 1)
                End If
                Return _IsletmeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("NetsisIsletmeKodu", "Netsis", 1) = value
                _IsletmeKodu = value
            End Set
        End Property
        Public Shared Property KullaniciAdi As String
            Get
                Return OpsiyonelStrCrypto("NetsisKullaniciAdi", "Netsis")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("NetsisKullaniciAdi", "Netsis") = value
            End Set
        End Property


        Public Shared Property Parola As String
            Get
                Return OpsiyonelStrCrypto("NetsisParola", "Netsis")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("NetsisParola", "Netsis") = value
            End Set
        End Property

        Public Shared Property RestServisYolu As String
            Get
                Return OpsiyonelStr("RestServisYolu", "Netsis")
            End Get
            Set(value As String)
                OpsiyonelStr("RestServisYolu", "Netsis") = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Two codes kept in the "Trade" subfolder, each cached once per process. Both default to 0, so
    ''' setting 0 deletes the entry.
    ''' </summary>
    Public Class trade

        Private Shared Property _SubeKodu As Integer?
        Public Shared Property SubeKodu As Integer
            Get
                If _SubeKodu.HasValue = False Then
                    ' Same value name as in TorriFenERP. The different subfolder keeps the two
                    ' apart.
                    _SubeKodu = OpsiyonelInt("SubeKodu", "Trade", 0)
                End If
                Return _SubeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("SubeKodu", "Trade", 0) = value
                _SubeKodu = value
            End Set
        End Property

        Private Shared Property _IsletmeKodu As Integer?
        Public Shared Property IsletmeKodu As Integer
            Get
                If _IsletmeKodu.HasValue = False Then
                    _IsletmeKodu = OpsiyonelInt("IsletmeKodu", "Trade", 0)
                End If
                Return _IsletmeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("IsletmeKodu", "Trade", 0) = value
                _IsletmeKodu = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same value names and caching as trade, but kept in the "TorriFenERP" subfolder.
    ''' </summary>
    Public Class TorriFenERP

        Private Shared Property _SubeKodu As Integer?
        Public Shared Property SubeKodu As Integer
            Get
                If _SubeKodu.HasValue = False Then
                    _SubeKodu = OpsiyonelInt("SubeKodu", "TorriFenERP", 0)
                End If
                Return _SubeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("SubeKodu", "TorriFenERP", 0) = value
                _SubeKodu = value
            End Set
        End Property

        Private Shared Property _IsletmeKodu As Integer?
        Public Shared Property IsletmeKodu As Integer
            Get
                If _IsletmeKodu.HasValue = False Then
                    _IsletmeKodu = OpsiyonelInt("IsletmeKodu", "TorriFenERP", 0)
                End If
                Return _IsletmeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("IsletmeKodu", "TorriFenERP", 0) = value
                _IsletmeKodu = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Codes cached once per process, plus credentials stored through the *Crypto layer, all in the
    ''' "Mikro" subfolder.
    ''' </summary>
    Public Class Mikro

        Private Shared Property _SubeKodu As Integer?
        Public Shared Property SubeKodu As Integer
            Get
                If _SubeKodu.HasValue = False Then
                    _SubeKodu = OpsiyonelInt("SubeKodu", "Mikro", 0)
                End If
                Return _SubeKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("SubeKodu", "Mikro", 0) = value
                _SubeKodu = value
            End Set
        End Property

        Private Shared Property _FirmaKodu As Integer?
        Public Shared Property FirmaKodu As Integer
            Get
                If _FirmaKodu.HasValue = False Then
                    _FirmaKodu = OpsiyonelInt("FirmaKodu", "Mikro", 0)
                End If
                Return _FirmaKodu.Value
            End Get
            Set(value As Integer)
                OpsiyonelInt("FirmaKodu", "Mikro", 0) = value
                _FirmaKodu = value
            End Set
        End Property


        Public Shared Property KullaniciAdi As String
            Get
                Return OpsiyonelStrCrypto("MikroKullaniciAdi", "Mikro")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("MikroKullaniciAdi", "Mikro") = value
            End Set
        End Property


        Public Shared Property Parola As String
            Get
                Return OpsiyonelStrCrypto("MikroParola", "Mikro")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("MikroParola", "Mikro") = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Settings kept in the "Logo" subfolder. Everything except the period dates goes through the
    ''' *Crypto layer. AktifSirket here is a separate entry from the top-level AktifSirket.
    ''' </summary>
    Public Class Logo

        Public Shared Property KullaniciAdi As String
            Get
                Return OpsiyonelStrCrypto("LogoKullaniciAdi", "Logo")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("LogoKullaniciAdi", "Logo") = value
            End Set
        End Property


        Public Shared Property Parola As String
            Get
                Return OpsiyonelStrCrypto("LogoParola", "Logo")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("LogoParola", "Logo") = value
            End Set
        End Property


        ''' <summary>
        ''' Empty means not loaded, as with the outer AktifSirket, so an empty stored value is read
        ''' again on every get.
        ''' </summary>
        Private Shared Property _AktifSirket As String = String.Empty
        Public Shared Property AktifSirket As String
            Get
                If String.IsNullOrEmpty(_AktifSirket) Then
                    _AktifSirket = OpsiyonelStrCrypto("AktifSirket", "Logo")
                End If
                Return _AktifSirket
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("AktifSirket", "Logo") = value
                _AktifSirket = value
            End Set
        End Property

        Private Shared Property _AktifSirketAdi As String = String.Empty
        Public Shared Property AktifSirketAdi As String
            Get
                If String.IsNullOrEmpty(_AktifSirketAdi) Then
                    _AktifSirketAdi = OpsiyonelStrCrypto("AktifSirketAdi", "Logo")
                End If
                Return _AktifSirketAdi
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("AktifSirketAdi", "Logo") = value
                _AktifSirketAdi = value
            End Set
        End Property
        Private Shared Property _AktifDonem As String = String.Empty
        Public Shared Property AktifDonem As String
            Get
                If String.IsNullOrEmpty(_AktifDonem) Then
                    _AktifDonem = OpsiyonelStrCrypto("AktifDonem", "Logo")
                End If
                Return _AktifDonem
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("AktifDonem", "Logo") = value
                _AktifDonem = value
            End Set
        End Property


        ''' <summary>
        ''' The period start is cached and stored as plain "dd.MM.yyyy" text, not through the
        ''' *Crypto layer.
        ''' </summary>
        Private Shared Property _DonemBaslangici As String = String.Empty
        Public Shared Property DonemBaslangici As Date?
            Get
                If String.IsNullOrEmpty(_DonemBaslangici) Then _DonemBaslangici = OpsiyonelStr("DonemBaslangici", "Logo")
                If String.IsNullOrEmpty(_DonemBaslangici) Then : Return Nothing
                Else
                    ' The conversion from String to Date? happens on this Return, inside the Try.
                    ' Text that cannot be converted therefore yields Nothing instead of an
                    ' exception.
                    Try : Return _DonemBaslangici
                    Catch ex As Exception : Return Nothing
                    End Try
                End If
            End Get
            Set(value As Date?)
                If value.HasValue Then
                    ' The same formatted text goes to the registry and to the cache, so later gets
                    ' convert exactly what is on disk.
                    OpsiyonelStr("DonemBaslangici", "Logo") = String.Format("{0:dd.MM.yyyy}", value)
                    _DonemBaslangici = String.Format("{0:dd.MM.yyyy}", value)
                Else
                    ' Nothing clears both the registry and the cache. The empty string makes
                    ' OpsiyonelStr delete the entry.
                    OpsiyonelStr("DonemBaslangici", "Logo") = String.Empty
                    _DonemBaslangici = String.Empty
                End If
            End Set
        End Property


        Private Shared Property _DonemBitisi As String = String.Empty
        ''' <summary>
        ''' Same scheme as DonemBaslangici, using the "DonemBitisi" entry and its own cache.
        ''' </summary>
        Public Shared Property DonemBitisi As Date?
            Get
                If String.IsNullOrEmpty(_DonemBitisi) Then _DonemBitisi = OpsiyonelStr("DonemBitisi", "Logo")
                If String.IsNullOrEmpty(_DonemBitisi) Then : Return Nothing
                Else
                    Try : Return _DonemBitisi
                    Catch ex As Exception : Return Nothing
                    End Try
                End If
            End Get
            Set(value As Date?)
                If value.HasValue Then
                    OpsiyonelStr("DonemBitisi", "Logo") = String.Format("{0:dd.MM.yyyy}", value)
                    _DonemBitisi = String.Format("{0:dd.MM.yyyy}", value)
                Else
                    OpsiyonelStr("DonemBitisi", "Logo") = String.Empty
                    _DonemBitisi = String.Empty
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Only credentials, stored through the *Crypto layer in the "Eta" subfolder.
    ''' entegreKullaniciAdi and entegreParola read them when EntegrasyonTipi is Eta.
    ''' </summary>
    Public Class Eta

        Public Shared Property KullaniciAdi As String
            Get
                Return OpsiyonelStrCrypto("EtaKullaniciAdi", "Eta")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("EtaKullaniciAdi", "Eta") = value
            End Set
        End Property


        Public Shared Property Parola As String
            Get
                Return OpsiyonelStrCrypto("EtaParola", "Eta")
            End Get
            Set(value As String)
                OpsiyonelStrCrypto("EtaParola", "Eta") = value
            End Set
        End Property
    End Class

#End Region

End Class
