''' <summary>
''' Answers the integration-dependent questions of the program, such as which business and branch
''' codes apply, which table lists companies, what SQL builds the SIRKETLER view, and what the about
''' screen shows. Most shared functions take an optional EntegrasyonTipi whose default of -1 means
''' the type currently stored in RegeditIslemleri. The short SessionGuncelle overloads gather the
''' main database, the active company, that type and the codes from IsLetmeKoduBul and SubeKoduBul.
''' The full overload then writes a session record on the server. SirketGirisKontrolu reads
''' DEVSIRKET from SIRKETLER, the column name the non-Logo views from SirketViewSorgusu expose.
''' </summary>
Public Class Entegrasyon
    ''' <summary>
    ''' Pairs an integration code with its display text for selection lists built by
    ''' EntegrasyonListesi.
    ''' </summary>
    Public Class EntegrasyonListeClass
        Public Property EntegrasyonKodu As Integer
        Public Property EntegrasyonTanimi As String

        Public Sub New(_EntegrasyonKodu As Integer, _EntegrasyonTanimi As String)
            EntegrasyonKodu = _EntegrasyonKodu
            EntegrasyonTanimi = _EntegrasyonTanimi
        End Sub

        ''' <summary>
        ''' Returning only the description lets a control that displays items through ToString show
        ''' the readable name while the numeric code stays on the item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return EntegrasyonTanimi
        End Function
    End Class
    ''' <summary>
    ''' Picks the business code from the settings block of the active integration; Mikro supplies
    ''' its FirmaKodu here. Yok, Eta, Logo and any unlisted value fall through to -1.
    ''' </summary>
    Public Shared Function IsLetmeKoduBul() As Integer
        If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
            Return RegeditIslemleri.Netsis.IsletmeKodu
        ElseIf RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro Then
            Return RegeditIslemleri.Mikro.FirmaKodu
        ElseIf RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.TorriFenERP Then
            Return RegeditIslemleri.TorriFenERP.IsletmeKodu
        ElseIf RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Trade Then
            Return RegeditIslemleri.trade.IsletmeKodu
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Same dispatch as IsLetmeKoduBul but for the branch code, also ending in -1 for types without
    ''' one.
    ''' </summary>
    Public Shared Function SubeKoduBul() As Integer
        If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
            Return RegeditIslemleri.Netsis.SubeKodu
        ElseIf RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro Then
            Return RegeditIslemleri.Mikro.SubeKodu
        ElseIf RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.TorriFenERP Then
            Return RegeditIslemleri.TorriFenERP.SubeKodu
        ElseIf RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Trade Then
            Return RegeditIslemleri.trade.SubeKodu
        End If
        Return -1
    End Function

    Public Shared Function anaVeritabani() As String
        Return Sql.SqlAnaVeriTabani()
    End Function

    Public Shared Function aktifSirket() As String
        Return RegeditIslemleri.AktifSirket
    End Function

    Public Shared Function entegreAnaDb() As String
        Return RegeditIslemleri.EntegreAnaDB
    End Function

    Public Shared Function entegreKullaniciAdi() As String
        Return RegeditIslemleri.entegreKullaniciAdi
    End Function

    Public Shared Function entegreParola() As String
        Return RegeditIslemleri.entegreParola
    End Function

    ''' <summary>
    ''' -1 is not a member of EntegrasyonTipi, so it can serve as the "not given" marker; the call
    ''' falls back to the stored type.
    ''' </summary>
    Public Shared Function SirketleMiCalisir(Optional ByVal EntTipi As Enums.EntegrasyonTipi = -1) As Boolean
        If EntTipi = -1 Then EntTipi = RegeditIslemleri.EntegrasyonTipi

        ' The list holds every declared type except Yok, so only Yok or an undeclared integer
        ' gives False.
        Return {Enums.EntegrasyonTipi.TorriFenERP, Enums.EntegrasyonTipi.Netsis, Enums.EntegrasyonTipi.Trade, Enums.EntegrasyonTipi.Mikro, Enums.EntegrasyonTipi.Eta, Enums.EntegrasyonTipi.Logo}.Contains(EntTipi)
    End Function

    ''' <summary>
    ''' A subset of SirketleMiCalisir. TorriFenERP and Trade work with companies but are not in this
    ''' list.
    ''' </summary>
    Public Shared Function MasterDBVarMi(Optional ByVal EntTipi As Enums.EntegrasyonTipi = -1) As Boolean
        If EntTipi = -1 Then EntTipi = RegeditIslemleri.EntegrasyonTipi
        Return {Enums.EntegrasyonTipi.Netsis, Enums.EntegrasyonTipi.Mikro, Enums.EntegrasyonTipi.Eta, Enums.EntegrasyonTipi.Logo}.Contains(EntTipi)
    End Function

    ''' <summary>
    ''' Only warns; every path returns True, so callers cannot use the result to block login.
    ''' </summary>
    Public Shared Function SirketGirisKontrolu(Optional ByVal EntTipi As Enums.EntegrasyonTipi = -1) As Boolean

        If EntTipi = -1 Then EntTipi = RegeditIslemleri.EntegrasyonTipi

        If SirketleMiCalisir(EntTipi) = True Then
            ' Logo is skipped because the SIRKETLER view built for Logo has no DEVSIRKET column to
            ' read.
            If EntTipi <> Enums.EntegrasyonTipi.Logo Then
                ' A connection made here is closed and disposed right after the single query,
                ' before any message is shown.
                Dim Baglanti As New Sql.SqlIslemleri(Nothing, Nothing, Nothing, Nothing, True)
                Baglanti.NetLogKullan = False
                Dim Sorgu As String = Nothing
                Sorgu += "SELECT DEVSIRKET"
                Sorgu += " FROM SIRKETLER"
                Sorgu += " WHERE SIRKET = " & Sql.SqlGuvenlikStr(RegeditIslemleri.AktifSirket)
                Dim Tablo As DataTable = Baglanti.Sql_Tablo(Sorgu)
                Baglanti.Close()
                Baglanti.Dispose()

                ' A non-empty DEVSIRKET means the active company was carried over to another one,
                ' whose name is shown in the warning.
                If Sql.NULA(Tablo, 0, "DEVSIRKET") <> Nothing Then
                    ' The splash screen is hidden first so the warning is not covered by it.
                    SplashScreen.Gizle()
                    Genel.NfBox("Belirtmiş olduğunuz şirketin devri yapılmış. Bu şirketi sadece raporlama amaçlı kullanmanız önerilir. Şu anki aktif şirket : " & Sql.NULA(Tablo, 0, "DEVSIRKET"), Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Uyari)
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Table that lists companies for each integration. TorriFenERP and Trade share TBLSIRKET. Any
    ''' other type gets an empty string.
    ''' </summary>
    Public Shared Function EntegrasyonSirketTablosu(Optional ByVal EntTipi As Enums.EntegrasyonTipi = -1) As String
        If EntTipi = -1 Then EntTipi = RegeditIslemleri.EntegrasyonTipi


        If EntTipi = Enums.EntegrasyonTipi.Netsis Then
            Return "SIRKETLER30"
        ElseIf EntTipi = Enums.EntegrasyonTipi.TorriFenERP Then
            Return "TBLSIRKET"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Trade Then
            Return "TBLSIRKET"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Mikro Then
            Return "VERI_TABANLARI"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Eta Then
            Return "SIRKET"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Logo Then
            Return "L_CAPIFIRM"
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Unlike the other functions, both arguments are required and there is no -1 fallback. For
    ''' every branch except Logo the result is a bare CREATE VIEW, which SQL Server only accepts as
    ''' the sole statement of its batch. Callers must run that text on its own.
    ''' </summary>
    Public Shared Function SirketViewSorgusu(VeriTabaniAdi As String, EntTipi As Enums.EntegrasyonTipi) As String
        Dim Sonuc As String = Nothing

        ' Most branches map their source columns to SIRKET, YIL, DEVSIRKET and DEVYIL, so readers
        ' of SIRKETLER see one shape whatever the integration.
        If EntTipi = Enums.EntegrasyonTipi.Netsis Then
            Sonuc += "CREATE VIEW SIRKETLER AS" & vbNewLine
            Sonuc += vbTab & "SELECT SIRKET, SIRKETYILI AS YIL, DEVSIRKET, DEVYIL" & vbNewLine
            Sonuc += vbTab & "FROM " & VeriTabaniAdi & ".dbo.SIRKETLER30"
        ElseIf EntTipi = Enums.EntegrasyonTipi.TorriFenERP Then
            Sonuc += "CREATE VIEW SIRKETLER AS" & vbNewLine
            Sonuc += vbTab & "SELECT ADI AS SIRKET, YIL, DEVREDEN_SIRKET AS DEVSIRKET, CAST(NULL AS INT) AS DEVYIL" & vbNewLine
            Sonuc += vbTab & "FROM TBLSIRKET"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Trade Then
            Sonuc += "CREATE VIEW SIRKETLER AS" & vbNewLine
            Sonuc += vbTab & "SELECT ADI AS SIRKET, YIL, DEVREDEN_SIRKET AS DEVSIRKET, CAST(NULL AS INT) AS DEVYIL" & vbNewLine
            Sonuc += vbTab & "FROM TBLSIRKET"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Eta Then
            Sonuc += "CREATE VIEW SIRKETLER AS" & vbNewLine
            Sonuc += vbTab & "SELECT SIRDBNAME AS SIRKET, SIRDONEM AS YIL, NULL AS DEVSIRKET, NULL AS DEVYIL" & vbNewLine
            Sonuc += vbTab & "FROM " & VeriTabaniAdi & ".dbo.SIRKET"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Logo Then
            ' Logo wraps each CREATE VIEW in EXEC of a string so the existence checks and both
            ' views can travel in one batch. Inside the quoted text a doubled quote stands for
            ' one, so ''1'' reaches the view as '1'. This view uses company-detail columns instead
            ' of the common four, and a second DONEMLER view is added.
            Sonuc += "DECLARE @SQ As NVARCHAR(MAX)" & vbNewLine
            Sonuc += "SET @SQ = 'CREATE VIEW SIRKETLER AS" & vbNewLine
            Sonuc += "SELECT dbo.SIFIRTAMAMLA(NR, 3) AS SIRKET_KODU, NAME AS SIRKET_ADI, TITLE AS BASLIK, TAXOFF AS VERGI_DAIRESI, TAXNR AS VERGI_NUMARASI, STREET AS CADDE, ROAD AS SOKAK, DOORNR AS KAPI_NO, DISTRICT AS ILCE, CITY AS IL, COUNTRY AS ULKE, CNTRYCODE AS ULKE_KODU, TAXOFFCODE AS POSTA_KODU, PHONE1 AS TELEFON1, PHONE2 AS TELEFON2, FAX" & vbNewLine
            Sonuc += "FROM " & VeriTabaniAdi & ".dbo.L_CAPIFIRM'" & vbNewLine
            Sonuc += "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = 'SIRKETLER') BEGIN EXEC(@SQ) END" & vbNewLine & vbNewLine
            Sonuc += "SET @SQ = 'CREATE VIEW DONEMLER AS" & vbNewLine
            Sonuc += "SELECT dbo.SIFIRTAMAMLA(L_CAPIFIRM.NR, 3) AS SIRKET_KODU, dbo.SIFIRTAMAMLA(TDONEM.NR, 2) AS DONEM_KODU, TDONEM.BEGDATE AS BASLANGIC, TDONEM.ENDDATE AS BITIS, (CASE WHEN TDONEM.ACTIVE = ''1'' THEN ''E'' ELSE ''H'' END) AS AKTIF" & vbNewLine
            Sonuc += "FROM " & VeriTabaniAdi & ".dbo.L_CAPIPERIOD AS TDONEM" & vbNewLine
            Sonuc += "INNER JOIN " & VeriTabaniAdi & ".dbo.L_CAPIFIRM ON TDONEM.FIRMNR = dbo.SIFIRTAMAMLA(L_CAPIFIRM.NR, 3)'" & vbNewLine
            Sonuc += "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = 'DONEMLER') BEGIN EXEC(@SQ) END"
        ElseIf EntTipi = Enums.EntegrasyonTipi.Mikro Then
            Sonuc += "CREATE VIEW SIRKETLER AS" & vbNewLine
            ' The company name is built from the database name and each DB_kod; for VeriTabaniAdi
            ' "ANA" and DB_kod "01" the row's SIRKET is "ANA_01".
            Sonuc += vbTab & "SELECT '" & VeriTabaniAdi & "_' + DB_kod AS SIRKET, NULL AS YIL, NULL AS DEVSIRKET, NULL AS DEVYIL" & vbNewLine
            Sonuc += vbTab & "FROM " & VeriTabaniAdi & ".dbo.VERI_TABANLARI"
        Else
            Sonuc += "CREATE VIEW SIRKETLER AS" & vbNewLine
            ' WHERE 1 = 2 makes the view return no rows while still exposing the four typed
            ' columns, so queries against SIRKETLER work for types without companies.
            Sonuc += "         SELECT CAST(NULL AS NVARCHAR) AS SIRKET, CAST(NULL AS INT) AS YIL, CAST(NULL AS NVARCHAR) AS DEVSIRKET, CAST(NULL AS INT) AS DEVYIL WHERE 1 = 2"
        End If
        Return Sonuc
    End Function

    ''' <summary>
    ''' For a company-based type the result is SELECT * from its company table, for example "SELECT
    ''' * FROM SIRKETLER30" for Netsis. Otherwise it is Nothing, which callers must check before
    ''' running it.
    ''' </summary>
    Public Shared Function SirketSelectSorgusu(Optional ByVal EntTipi As Enums.EntegrasyonTipi = -1) As String
        If EntTipi = -1 Then EntTipi = RegeditIslemleri.EntegrasyonTipi

        Dim Sorgu As String = Nothing
        If SirketleMiCalisir(EntTipi) = True Then
            Sorgu += "SELECT * FROM " & EntegrasyonSirketTablosu(EntTipi)
        Else
            Sorgu = Nothing
        End If
        Return Sorgu
    End Function

    ''' <summary>
    ''' Logo shows "company name / period", other company-based types the stored active company, and
    ''' types without companies fall back to the program name.
    ''' </summary>
    Public Shared Function AktifSirketTanimi() As String
        If SirketleMiCalisir() = True Then
            Dim Sonuc As String = String.Empty
            If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then
                Sonuc += RegeditIslemleri.Logo.AktifSirketAdi
            Else
                Sonuc += RegeditIslemleri.AktifSirket
            End If

            If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then
                Sonuc += " / " & RegeditIslemleri.Logo.AktifDonem
            End If

            Return Sonuc
        End If

        Return AyarlarModulu.Ayarlar.ProgramAdi
    End Function

    ''' <summary>
    ''' Logo is the one type where a single database holds several periods, which is also why
    ''' SirketSecimiYapilabilirMi excludes it.
    ''' </summary>
    Public Shared Function TekVtCokluDonemMantigi() As Boolean
        Return RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Logo
    End Function

    Public Shared Function SirketSecimiYapilabilirMi() As Boolean
        If SirketleMiCalisir() = True Then
            Return RegeditIslemleri.EntegrasyonTipi <> Enums.EntegrasyonTipi.Logo
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a three-column label, colon, value table for display. Server values come from a
    ''' one-row query, and optional rows are added only when their value is not empty.
    ''' </summary>
    Public Shared Function HakkindaDataTable() As DataTable
        Dim Sorgu As String = Nothing

        Sorgu = "SELECT "

        If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
            ' For Netsis the firm title is fetched as an extra column of the same SELECT, looked
            ' up in the active company's TBLSUBELER by the configured branch code.
            Sorgu += " (SELECT " & Sql.SqlAnaVeriTabani() & ".dbo.TURKCE(UNVAN) FROM " & RegeditIslemleri.AktifSirket & ".dbo.TBLSUBELER WHERE SUBE_KODU = '" & RegeditIslemleri.Netsis.SubeKodu.ToString() & "') AS FIRMAD,"
        End If

        ' The server name, engine version and both network addresses come from built-in SQL Server
        ' functions, so no table is needed.
        Sorgu += " serverproperty(N'Servername') AS SUNUCUADI, @@VERSION AS VERSIYON, CONNECTIONPROPERTY('local_net_address') AS SUNUCU_IP, CONNECTIONPROPERTY('client_net_address') AS LOCAL_IP"

        Dim Tablo As DataTable = Sql.Sql_Tablo(Sorgu, False, False)

        Dim Sonuc As New DataTable
        Sonuc.Columns.Add("BASLIK")
        Sonuc.Columns.Add("IKINOKTA")
        Sonuc.Columns.Add("ACIKLAMA")

        ' Rows are added in display order, so moving these blocks changes the order shown on
        ' screen.
        If String.IsNullOrEmpty(Sql.NULA(Tablo, 0, "SUNUCU_IP")) = False Then
            Sonuc.Rows.Add("Sunucu Ip", ":", Sql.NULA(Tablo, 0, "SUNUCU_IP"))
        End If

        If String.IsNullOrEmpty(Sql.NULA(Tablo, 0, "SUNUCUADI")) = False Then
            Sonuc.Rows.Add("Sunucu Adı", ":", Sql.NULA(Tablo, 0, "SUNUCUADI"))
        End If

        If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
            If String.IsNullOrEmpty(Sql.NULA(Tablo, 0, "FIRMAD")) = False Then
                Sonuc.Rows.Add("Firma Adı", ":", Sql.NULA(Tablo, 0, "FIRMAD"))
            End If
        End If

        Sonuc.Rows.Add("Program Adı", ":", AyarlarModulu.Ayarlar.ProgramAdi)
        Sonuc.Rows.Add("Program Versiyon", ":", My.Application.Info.Version)
        Sonuc.Rows.Add("Veritabanı", ":", Sql.NULA(Tablo, 0, "VERSIYON"))
        Sonuc.Rows.Add("Veritabanı SID", ":", AyarlarModulu.Ayarlar.Kimlik)
        Sonuc.Rows.Add("Veritabanı Adı", ":", Sql.SqlAnaVeriTabani())

        If String.IsNullOrEmpty(RegeditIslemleri.LisansEmail) = False Then
            Sonuc.Rows.Add("Kayıtlı E-Mail", ":", RegeditIslemleri.LisansEmail)
        End If

        Sonuc.Rows.Add("İşletim Sistemi", ":", System.Environment.OSVersion.ToString)

        Sonuc.Rows.Add("Aktif Şirket", ":", AktifSirketTanimi())

        If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Logo Then
            ' Both period bounds are formatted as day.month.year, for example "01.01.2024 -
            ' 31.12.2024".
            Sonuc.Rows.Add("Aktif Dönem", ":", String.Format("{0:dd.MM.yyyy} - {1:dd.MM.yyyy}", RegeditIslemleri.Logo.DonemBaslangici, RegeditIslemleri.Logo.DonemBitisi))
        End If

        Return Sonuc
    End Function

    ''' <summary>
    ''' The codes here are the EntegrasyonTipi values, for example Trade = 8. The order
    ''' of the list is the display order, not the numeric order.
    ''' </summary>
    Public Shared Function EntegrasyonListesi() As List(Of EntegrasyonListeClass)
        Return New List(Of EntegrasyonListeClass) From {
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.Yok, "Entegrasyon Yok"),
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.Trade, "Trade"),
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.TorriFenERP, "TorriFen Kobi"),
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.Logo, "Logo"),
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.Netsis, "Netsis"),
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.Mikro, "Mikro"),
                New EntegrasyonListeClass(Enums.EntegrasyonTipi.Eta, "Eta")
                }
    End Function

    ''' <summary>
    ''' Passes Nothing as the connection, so the full overload opens its own connection and disposes
    ''' it when done.
    ''' </summary>
    Public Shared Sub SessionGuncelle()
        SessionGuncelle(Nothing, Sql.SqlAnaVeriTabani(), RegeditIslemleri.AktifSirket, RegeditIslemleri.EntegrasyonTipi, IsLetmeKoduBul(), SubeKoduBul())
    End Sub

    ''' <summary>
    ''' Uses the caller's connection, which the full overload leaves open for the caller to close.
    ''' </summary>
    Public Shared Sub SessionGuncelle(ByVal Baglanti As Sql.SqlIslemleri)
        SessionGuncelle(Baglanti, Sql.SqlAnaVeriTabani(), RegeditIslemleri.AktifSirket, RegeditIslemleri.EntegrasyonTipi, IsLetmeKoduBul(), SubeKoduBul())
    End Sub

    ''' <summary>
    ''' Records the session only for Netsis, TorriFenERP and Trade. For every other type it does
    ''' nothing.
    ''' </summary>
    Public Shared Sub SessionGuncelle(ByVal Baglanti As Sql.SqlIslemleri, ByVal anaVeriTabani As String, ByVal aktifSirket As String, ByVal entTipi As Enums.EntegrasyonTipi, ByVal IsletmeKodu As Integer, ByVal subeKodu As Integer)
        ' Both branches end by running SessionParams once in the Try below; only the SQL they
        ' build differs.
        If {Enums.EntegrasyonTipi.Netsis, Enums.EntegrasyonTipi.TorriFenERP, Enums.EntegrasyonTipi.Trade}.Contains(entTipi) = True Then
            Dim Sorgu As String = String.Empty
            ' True when the connection is created here. It later decides whether a USE statement
            ' is prepended and whether the connection is closed and disposed afterwards.
            Dim BaglantiAcildi As Boolean = Baglanti Is Nothing
            Dim SessionParams As String = String.Empty

            If Baglanti Is Nothing Then Baglanti = New Sql.SqlIslemleri(Nothing, Nothing, Nothing, Nothing, True)
            Baglanti.ExceptionHata = True
            Baglanti.NfBoxHata = False
            Baglanti.NetLogKullan = False

            ' Netsis reads four settings tables, then calls NSP_NETSESGUNCELLE with positional
            ' arguments. The order of items in SessionBilgileri is therefore the parameter order
            ' and must not change.
            If entTipi = Enums.EntegrasyonTipi.Netsis Then
                Dim SessionBilgileri As New List(Of String)
                SessionBilgileri.Add("0")
                SessionBilgileri.Add("''")
                SessionBilgileri.Add(IsletmeKodu)
                SessionBilgileri.Add(subeKodu)

                ' Only a connection created here switches to the active company; a caller's
                ' connection runs the queries in whatever database it is already on.
                If BaglantiAcildi = True Then
                    Sorgu = "USE [" & aktifSirket & "];" & vbNewLine
                Else
                    Sorgu = String.Empty
                End If

                ' The four SELECTs return four tables in this order, and Tablolar(0) to
                ' Tablolar(3) below depend on it.
                Sorgu += "SELECT SUBE_KODU, MERKEZMI FROM TBLSUBELER WITH (NOLOCK) WHERE ISLETME_KODU = " & IsletmeKodu & " AND SUBE_KODU = " & subeKodu & " AND ISNULL(AKTIF, '') = 'E'" & vbNewLine & vbNewLine
                Sorgu += "SELECT LOGTUTULSUN, RAPLOGAYAZILSIN, DUZELTESKITUT FROM TBLLOGPARAM WITH (NOLOCK) WHERE SUBE_KODU = " & subeKodu & "" & vbNewLine & vbNewLine
                Sorgu += "SELECT PRM.ILERIGUVENLIKSISTEMI, PRM.WORKPLACEVARMI FROM TBLPARAM PRM WHERE SUBE_KODU = " & subeKodu & "" & vbNewLine & vbNewLine
                Sorgu += "SELECT C_YEDEK1 FROM TBLCARIPARAM WITH (NOLOCK) WHERE ISLETME_KODU = " & IsletmeKodu

                Dim Tablolar As List(Of DataTable) = Nothing
                Try
                    Tablolar = Baglanti.Sql_TabloListe(Sorgu)
                Catch ex As Exception
                    Genel.NetLog.Hata(New Exception("Netsis Session bilgileri alınırken bir hata oluştu !", ex))
                End Try

                ' If the query fails, the session is not recorded; a connection made here is
                ' closed first, since the Finally below is not reached.
                If Tablolar Is Nothing Then
                    If BaglantiAcildi = True Then Baglanti.Dispose()
                    Exit Sub
                End If

                ' Flags are normalised to quoted 'E' or 'H'; MERKEZMI must be exactly "E" and
                ' LOGTUTULSUN exactly "1" to give 'E', anything else, including no row, gives 'H'.
                SessionBilgileri.Add("'" & IIf(Sql.NULA(Tablolar(0), 0, "MERKEZMI") = "E", "E", "H") & "'")
                SessionBilgileri.Add("'" & IIf(Sql.NULA(Tablolar(1), 0, "LOGTUTULSUN") = "1", "E", "H") & "'")
                SessionBilgileri.Add("'" & Sql.NULA(Tablolar(2), 0, "ILERIGUVENLIKSISTEMI") & "'")
                ' The values -1, 0 and 'H' in this list are fixed arguments, not read from the
                ' tables.
                SessionBilgileri.Add("-1")
                SessionBilgileri.Add("'" & Sql.NULA(Tablolar(2), 0, "WORKPLACEVARMI") & "'")
                SessionBilgileri.Add(CInt(Sql.NULD(Tablolar(3), 0, "C_YEDEK1")))
                SessionBilgileri.Add("0")
                SessionBilgileri.Add("'H'")

                ' Joins the items with ", ", so with business code 1 and branch 2 the call begins
                ' "EXEC dbo.NSP_NETSESGUNCELLE 0, '', 1, 2, ".
                For i = 0 To SessionBilgileri.Count - 1
                    If i > 0 Then SessionParams += ", "
                    SessionParams += SessionBilgileri(i)
                Next

                SessionParams = "EXEC dbo.NSP_NETSESGUNCELLE " & SessionParams
            Else
                ' The other types keep sessions in the main database. The table and procedure are
                ' created on first use, the procedure is then called, and a view in the active
                ' company exposes the current session.
                SessionParams += "USE [" & anaVeriTabani & "];" & vbNewLine
                SessionParams += "DECLARE @SQ AS NVARCHAR(MAX)" & vbNewLine & vbNewLine
                SessionParams += "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLNF_SESSION') BEGIN" & vbNewLine
                SessionParams += "	CREATE TABLE [dbo].[TBLNF_SESSION](" & vbNewLine
                SessionParams += "		[NS$ID] [nvarchar](100) NOT NULL," & vbNewLine
                SessionParams += "		[NS$KAYITTARIHI] [datetime] NULL," & vbNewLine
                SessionParams += "		[NS$ISLETME_KODU] [int] NULL," & vbNewLine
                SessionParams += "		[NS$SUBE_KODU] [int] NULL," & vbNewLine
                SessionParams += "		[NS$KULLANICI_ADI] [nvarchar](25) NULL," & vbNewLine
                SessionParams += "	CONSTRAINT [PK_TBLNF_SESSION] PRIMARY KEY CLUSTERED ([NS$ID] ASC)" & vbNewLine
                SessionParams += "	WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]" & vbNewLine
                SessionParams += "END" & vbNewLine & vbNewLine
                ' The procedure body is passed through EXEC of a string because CREATE PROCEDURE
                ' must start its own batch; quotes inside it are doubled, so '''' becomes an empty
                ' literal in the procedure.
                SessionParams += "IF NOT EXISTS(SELECT * FROM SYS.OBJECTS WHERE NAME = 'PNF_SESSION') BEGIN" & vbNewLine
                SessionParams += "	SET @SQ = N'CREATE PROCEDURE PNF_SESSION(@SID NVARCHAR(100), @ISLETME_KODU INT, @SUBE_KODU INT, @KULLANICI_ADI NVARCHAR(25) = NULL) AS BEGIN" & vbNewLine
                SessionParams += "	IF ISNULL(@SID, '''') = '''' SET @SID = APP_NAME()" & vbNewLine
                ' Deleting the row for the same ID before inserting keeps at most one row per
                ' session ID, and the final SELECT returns the row just written.
                SessionParams += "	DELETE FROM TBLNF_SESSION WHERE NS$ID = @SID" & vbNewLine
                SessionParams += "	INSERT INTO TBLNF_SESSION (NS$ID, NS$KAYITTARIHI, NS$ISLETME_KODU, NS$SUBE_KODU, NS$KULLANICI_ADI)" & vbNewLine
                SessionParams += "	VALUES (@SID, GETDATE(), @ISLETME_KODU, @SUBE_KODU, @KULLANICI_ADI)" & vbNewLine & vbNewLine
                SessionParams += "	SELECT *" & vbNewLine
                SessionParams += "	FROM TBLNF_SESSION" & vbNewLine
                SessionParams += "	WHERE NS$ID = @SID" & vbNewLine
                SessionParams += "END'" & vbNewLine
                SessionParams += "	EXEC (@SQ)" & vbNewLine
                SessionParams += "END" & vbNewLine & vbNewLine
                ' With no user name, "TorriFen" is recorded.
                SessionParams += "EXEC dbo.PNF_SESSION " & Sql.SqlGuvenlikStr(Sql.SqlAppNameVer()) & ", " & IsletmeKodu & ", " & subeKodu & ", " & Sql.SqlGuvenlikStr(IIf(String.IsNullOrEmpty(AyarlarModulu.Ayarlar.KullaniciAdi), "TorriFen", AyarlarModulu.Ayarlar.KullaniciAdi)) & vbNewLine & vbNewLine
                ' The view is created in the active company database but reads the main database
                ' table. It filters by APP_NAME(), so each connection sees only rows recorded
                ' under its own application name.
                SessionParams += "USE [" & aktifSirket & "];" & vbNewLine
                SessionParams += "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = 'VNF_SESSION') BEGIN" & vbNewLine
                SessionParams += "	SET @SQ = N'CREATE VIEW VNF_SESSION AS" & vbNewLine
                SessionParams += "SELECT *" & vbNewLine
                SessionParams += "FROM " & anaVeriTabani & ".dbo.TBLNF_SESSION" & vbNewLine
                SessionParams += "WHERE NS$ID = APP_NAME()'" & vbNewLine
                SessionParams += "	EXEC (@SQ)" & vbNewLine
                SessionParams += "END"
            End If

            ' A failed session write is logged, not raised, so the caller carries on without a
            ' session record.
            Try
                Baglanti.Sql_Kos(SessionParams)
            Catch ex As Exception
                Genel.NetLog.Hata(New Exception("Session kaydı sırasında bir hata oluştu !", ex))
            Finally
                ' Only a connection created here is closed; a caller's connection is left open for
                ' the caller.
                If BaglantiAcildi = True Then
                    Baglanti.Close()
                    Baglanti.Dispose()
                    Baglanti = Nothing
                End If
            End Try
        End If
    End Sub
End Class
