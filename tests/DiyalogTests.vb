' Mesaj kutusu, hata penceresi, flyout diyaloğu, bekleme ekranı, işlem çubukları, ipucu/uyarı/olaylar.
' Diyaloglar Ortak.AcilacakPencerede ile, düğmesine tıklanarak ya da tuşu gönderilerek kapatılır.

Public Class DiyalogTests
    ''' <summary>
    ''' Loads settings before each test, as the dialogs below read them.
    ''' </summary>
    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

    ''' <summary>
    ''' Ortak.Altlar yields descendant controls, and OfType keeps those of type T.
    ''' </summary>
    Private Shared Function Altlar(Of T As Control)(Kok As Control) As List(Of T)
        Return Ortak.Altlar(Kok).OfType(Of T).ToList()
    End Function

    Private Shared Function Bul(Kok As Control, Ad As String) As Control
        ' Find with True searches all descendants, and First throws if nothing matches.
        Return Kok.Controls.Find(Ad, True).First()
    End Function

    ''' <summary>Görünen düğmeler, ekrandaki soldan sağa sırasıyla.</summary>
    Private Shared Function Gorunen(Kok As Control) As String()
        ' Ordering by screen X gives the left-to-right order users see, whatever the Controls
        ' order or parent panels.
        Return Altlar(Of Button)(Kok).Where(Function(b) b.Visible).OrderBy(Function(b) b.PointToScreen(Point.Empty).X).Select(Function(b) b.Text).ToArray()
    End Function

    ''' <summary>Yazısı verilen görünen düğmeyi fareyle tıklanmış gibi tıklar.</summary>
    Private Shared Sub Tikla(Kok As Control, Yazi As String)
        ' Only visible buttons are considered, so a hidden button with the same text is never
        ' clicked.
        Altlar(Of Button)(Kok).First(Function(b) b.Visible AndAlso b.Text = Yazi).PerformClick()
    End Sub

    ''' <summary>Tuşu, Kok içinde odaktaki kontrolün (yoksa Kok'un) ProcessCmdKey'ine verir; oradan üst kontrollere zincirlenir.</summary>
    Private Shared Sub Tus(Kok As Control, Tuslar As Keys)
        ' The focused descendant gets the key first, as it would during real typing, so arrow and
        ' Enter handling by focused buttons is exercised.
        Dim Hedef As Control = If(Altlar(Of Control)(Kok).FirstOrDefault(Function(c) c.Focused), Kok)
        ' ProcessCmdKey is protected, so it is called through reflection with an empty Message and
        ' the key data.
        Dim Yontem = GetType(Control).GetMethod("ProcessCmdKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Yontem.Invoke(Hedef, New Object() {New Message, Tuslar})
    End Sub

    ''' <summary>Ortak.AcilacakPencerede; işlem hata verir ya da pencere 5 sn'de kapanmazsa pencereyi Abort ile kapatır (test asılı kalmaz).</summary>
    Private Shared Sub Pencerede(Islem As Action(Of Form))
        Ortak.AcilacakPencerede(Sub(f)
            ' The timer runs on the UI thread. On its first tick it disposes itself and aborts the
            ' dialog if it is still visible, so it fires once.
            Dim Sure As New Timer With {.Interval = 5000}
            AddHandler Sure.Tick, Sub()
                Sure.Dispose()
                If f.Visible Then f.DialogResult = DialogResult.Abort
            End Sub
            Sure.Start()
            Try
                ' An exception in the callback is printed and the dialog aborted, so the test
                ' fails on its asserts instead of blocking in ShowDialog.
                Islem(f)
            Catch ex As Exception
                Console.WriteLine(ex)
                f.DialogResult = DialogResult.Abort
            End Try
        End Sub)
    End Sub

    Private Shared Function Bekle(Kosul As Func(Of Boolean), Optional Ms As Integer = 3000) As Boolean
        ' DoEvents keeps the message loop running so timers and posted events fire while polling.
        ' The final Kosul() lets a late success still count.
        Dim Son As Date = Date.Now.AddMilliseconds(Ms)
        Do Until Kosul() OrElse Date.Now > Son
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return Kosul()
    End Function

    ' --- mesaj kutusu ---
    <Fact>
    Public Sub NfBoxSor_TiklananDugmeninSonucunuDoner()
        ' Values are captured inside the callback and asserted after the dialog returns.
        Dim Dugmeler As String() = Nothing, Baslik As String = Nothing, Mesaj As String = Nothing
        Pencerede(Sub(f)
            Dim Kutu = Altlar(Of Form_NfBox)(f).Single()
            Dugmeler = Gorunen(Kutu)
            Baslik = Bul(Kutu, "LBL_BASLIK").Text
            Mesaj = Bul(Kutu, "LBL_MESAJ").Text
            Tikla(Kutu, "Hayır")
        End Sub)
        ' NfBoxSor asks a question with Evet/Hayır buttons and returns the Sonuc of the button
        ' that was clicked.
        Assert.Equal(Form_NfBox.Sonuc.Hayir, NfBoxSor("Kayıt silinsin mi?"))
        Assert.Equal({"Evet", "Hayır"}, Dugmeler)
        Assert.Equal("Soru", Baslik)
        Assert.Equal("Kayıt silinsin mi?", Mesaj)
    End Sub

    <Fact>
    Public Sub TurVeTipeGoreDugmelerVeBaslik_SahipliVeSahipsiz()
        Using Sahip As New Form With {.Size = New Size(800, 600)}
            Sahip.Show()
            ' Each tuple holds the type, icon kind, expected title, visible buttons, button to
            ' click and expected result. The title follows the icon kind: Hata gives "Hata", Okey
            ' gives "Tamam" and Uyari gives "Uyarı".
            For Each Ornek In {(Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Hata, "Hata", {"Tamam"}, "Tamam", Form_NfBox.Sonuc.Tamam),
                               (Form_NfBox.Tur.EvetHayir, Form_NfBox.Tip.Okey, "Tamam", {"Evet", "Hayır"}, "Evet", Form_NfBox.Sonuc.Evet),
                               (Form_NfBox.Tur.EvetHayirIptal, Form_NfBox.Tip.Uyari, "Uyarı", {"Evet", "Hayır", "İptal"}, "İptal", Form_NfBox.Sonuc.Iptal)}
                ' Each case runs with an owner form and with Nothing. With an owner, the dialog's
                ' Owner must be that form.
                For Each S In {Sahip, Nothing}
                    Dim Dugmeler As String() = Nothing, Baslik As String = Nothing, Ust As Form = Nothing
                    Pencerede(Sub(f)
                        Dim Kutu = Altlar(Of Form_NfBox)(f).Single()
                        Dugmeler = Gorunen(Kutu)
                        Baslik = Bul(Kutu, "LBL_BASLIK").Text
                        Ust = f.Owner
                        Tikla(Kutu, Ornek.Item5)
                    End Sub)
                    Assert.Equal(Ornek.Item6, TorriFenBox(S, "Mesaj", Ornek.Item1, Ornek.Item2))
                    Assert.Equal(Ornek.Item4, Dugmeler)
                    Assert.Equal(Ornek.Item3, Baslik)
                    If S IsNot Nothing Then Assert.Same(Sahip, Ust)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Tuslar_HarfEscVeOklar()
        Dim Acik As Boolean
        ' Gizli düğmenin harfi (E) bir şey yapmaz; T Tamam'dır.
        Pencerede(Sub(f)
            Dim Kutu = Altlar(Of Form_NfBox)(f).Single()
            ' DoEvents lets any close caused by E be processed before Visible is read.
            Tus(Kutu, Keys.E) : Application.DoEvents()
            Acik = f.Visible
            Tus(Kutu, Keys.T)
        End Sub)
        Assert.Equal(Form_NfBox.Sonuc.Tamam, NfBoxBilgi("Bilgi"))
        Assert.True(Acik)
        ' Esc İptal düğmesi gizliyken de İptal verir.
        Pencerede(Sub(f) Tus(Altlar(Of Form_NfBox)(f).Single(), Keys.Escape))
        ' NfBoxSor shows no İptal button, yet Esc still returns Iptal.
        Assert.Equal(Form_NfBox.Sonuc.Iptal, NfBoxSor("Soru"))
        ' Seçim Evet'te başlar; sağ ok Hayır'a, bir daha İptal'e, sol ok Hayır'a geri götürür; Enter seçileni tıklar.
        Pencerede(Sub(f)
            Dim Kutu = Altlar(Of Form_NfBox)(f).Single()
            ' Right, Right, Left moves from Evet to Hayır, to İptal and back to Hayır, and Enter
            ' clicks Hayır.
            For Each K In {Keys.Right, Keys.Right, Keys.Left, Keys.Enter} : Tus(Kutu, K) : Next
        End Sub)
        Assert.Equal(Form_NfBox.Sonuc.Hayir, NfBox("Soru", Form_NfBox.Tur.EvetHayirIptal, Form_NfBox.Tip.Sor))
        ' The H key picks Hayır directly, without moving the selection first.
        Pencerede(Sub(f) Tus(Altlar(Of Form_NfBox)(f).Single(), Keys.H))
        Assert.Equal(Form_NfBox.Sonuc.Hayir, NfBoxSor("Soru"))
    End Sub

    <Fact>
    Public Sub Detay_NfBoxDetayKopyalarVeKapanir()
        Dim Dugmeler As String() = Nothing, Metin As String = Nothing, Pano As String = Nothing, DetayBaslik As String = Nothing
        Pencerede(Sub(f)
            Dim Kutu = Altlar(Of Form_NfBox)(f).Single()
            Dugmeler = Gorunen(Kutu)
            ' The nested handler is registered before Detay is clicked, so it catches the detail
            ' window that the message box opens.
            Pencerede(Sub(d)
                Dim Detay = Altlar(Of Form_NfBoxDetay)(d).Single()
                DetayBaslik = d.Text
                Metin = Bul(Detay, "TXT_MESAJ").Text
                Tikla(Detay, "Kopyala")
                Pano = Clipboard.GetText()
                Tus(Detay, Keys.Escape)
            End Sub)
            Tikla(Kutu, "Detay")
            ' Detay kapanınca kutu açık kalır.
            If f.Visible Then Tikla(Kutu, "Tamam")
        End Sub)
        ' The two-string NfBox overload shows the message with a Detay button that opens the
        ' second text.
        Assert.Equal(Form_NfBox.Sonuc.Tamam, NfBox("Kayıt saklanamadı", "Ayrıntı: bağlantı koptu"))
        Assert.Equal({"Tamam", "Detay"}, Dugmeler)
        Assert.Equal("Hata Detayı", DetayBaslik)
        Assert.Equal("Ayrıntı: bağlantı koptu", Metin)
        Assert.Equal("Ayrıntı: bağlantı koptu", Pano)
    End Sub

    ' --- hata penceresi ---
    Private Shared Function Firlat(Of T As Exception)(Hata As T) As T
        ' Throwing fills StackTrace, Source and TargetSite, which the error window shows. The
        ' unthrown exception in the next test shows fewer tabs.
        Try
            Throw Hata
        Catch ex As Exception
            Return DirectCast(ex, T)
        End Try
    End Function

    <Fact>
    Public Sub HataGoster_SekmelerDoluKopyalaVeTamam()
        Dim Ic = Firlat(New FormatException("iç hata"))
        Dim Hata = Firlat(New ArgumentException("Adet geçersiz", "adet", Ic))
        Dim Alanlar As New Dictionary(Of String, String), Sekmeler As String() = Nothing, Yigin As Integer, Agac As New List(Of String)
        Dim Diger As DataTable = Nothing, Pano As String = Nothing, Sonuc As DialogResult
        Pencerede(Sub(f)
            ' These are the text boxes on the Genel tab.
            For Each Ad In {"TXT_HATATIPI", "TXT_MESAJ", "TXT_KAYNAK", "TXT_METOT"} : Alanlar(Ad) = Bul(f, Ad).Text : Next
            Sekmeler = Altlar(Of TabControl)(f).Single().TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
            ' The row count of the GC_ST data source is the number of stack frames listed.
            ' DataSource is reached late-bound.
            Yigin = CType(Bul(f, "GC_ST"), DevExpress.XtraGrid.GridControl).DataSource.Rows.Count
            Dim Agaci = CType(Bul(f, "TREE_IE"), DevExpress.XtraTreeList.TreeList)
            ' Walks the tree recursively, collecting each node's first-column value into Agac.
            Dim Gez As Action(Of Object) = Sub(Dugumler)
                For Each N In Dugumler : Agac.Add(CStr(N.GetValue(0))) : Gez(N.Nodes) : Next
            End Sub
            Gez(Agaci.Nodes)
            Diger = CType(CType(Bul(f, "GC_DIGER"), DevExpress.XtraGrid.GridControl).DataSource, DataTable)
            ' "Yedek 1" copies the message text to the clipboard, as the Pano assertion confirms.
            Tikla(f, "Yedek 1")
            Pano = Clipboard.GetText()
            Tikla(f, "Tamam")
            Sonuc = f.DialogResult
        End Sub)
        NetLog.HataGoster(Hata)
        Assert.Equal("System.ArgumentException", Alanlar("TXT_HATATIPI"))
        Assert.StartsWith("Adet geçersiz", Alanlar("TXT_MESAJ"))
        Assert.Equal(Hata.Source, Alanlar("TXT_KAYNAK"))
        ' The method box shows the throwing site in Type:Method form, which here is
        ' DiyalogTests:Firlat.
        Assert.Contains("DiyalogTests:Firlat", Alanlar("TXT_METOT"))
        Assert.Equal({"Genel", "Stack Trace", "Inner Exception", "Diğer"}, Sekmeler)
        Assert.True(Yigin > 0)
        Assert.Contains("System.FormatException", Agac)
        ' Her ileti ağaçta bir kez yer alır.
        Assert.Single(Agac, "iç hata")
        Assert.Single(Agac, Function(s) s.StartsWith("Adet geçersiz"))
        ' The Diğer tab lists exception-specific properties as ADI/ACIKLAMA rows, such as
        ' ParamName = adet.
        Assert.Contains(Diger.Rows.Cast(Of DataRow), Function(r) r("ADI").ToString = "ParamName" AndAlso r("ACIKLAMA").ToString = "adet")
        Assert.Equal(Alanlar("TXT_MESAJ"), Pano)
        Assert.Equal(DialogResult.OK, Sonuc)
    End Sub

    <Fact>
    Public Sub HataGoster_FirlatilmamisHatadaBosSekmelerGizli_EscVeCikisKapatir()
        Dim Sekmeler As String() = Nothing, Sonuc As DialogResult, Pencere As Form = Nothing
        Pencerede(Sub(f)
            Pencere = f
            Sekmeler = Altlar(Of TabControl)(f).Single().TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
            Tus(f, Keys.Escape)
        End Sub)
        ' An exception that was never thrown has no stack trace and no extra properties, so only
        ' Genel and Inner Exception remain.
        NetLog.HataGoster(New Exception("fırlatılmadı"))
        Assert.Equal({"Genel", "Inner Exception"}, Sekmeler)
        Assert.False(Pencere.Visible)
        ' İletisi boş hatada Mesaj Kopyala bir şey yapmaz, hata vermez.
        Pencerede(Sub(f)
            ' On an empty message, Yedek 1 must not throw, and Çıkış then closes with Cancel.
            Tikla(f, "Yedek 1")
            Tikla(f, "Çıkış")
            Sonuc = f.DialogResult
        End Sub)
        NetLog.HataGoster(New Exception(""))
        Assert.Equal(DialogResult.Cancel, Sonuc)
    End Sub

    ' --- flyout diyaloğu ---
    <Fact>
    Public Sub NfBoxUI_TiklananKomutunSonucu()
        Dim Dugmeler As String() = Nothing, Yazilar As String() = Nothing
        Pencerede(Sub(f)
            Dugmeler = Gorunen(f)
            Yazilar = Altlar(Of Label)(f).Where(Function(l) l.Visible).Select(Function(l) l.Text).ToArray()
            Tikla(f, "Hayır")
        End Sub)
        ' A Nothing owner is accepted. The flyout returns the DialogResult of the clicked command
        ' and shows the title and text as visible labels.
        Assert.Equal(DialogResult.No, DevexUI.NfBoxUI(Nothing, "Onay", "Devam edilsin mi?", DevexUI.ETip.EvetHayir))
        Assert.Equal({"Evet", "Hayır"}, Dugmeler)
        Assert.Equal({"Onay", "Devam edilsin mi?"}, Yazilar)
    End Sub

    <Fact>
    Public Sub UcUI_KosulKapanmayiEngeller_StilVeDugmeKumeleri()
        Dim Uc As New DevExpress.XtraEditors.XtraUserControl With {.Size = New Size(200, 100)}
        Dim Ebeveyn As Control = Nothing, VazgecSonrasiAcik As Boolean, Dugmeler As String() = Nothing
        Pencerede(Sub(f)
            Ebeveyn = Uc.Parent
            Dugmeler = Gorunen(f)
            Tikla(f, "Vazgeç") : Application.DoEvents()
            VazgecSonrasiAcik = f.Visible
            Tikla(f, "Tamam")
        End Sub)
        ' The predicate decides whether a result may close the flyout. Vazgeç is not OK, so the
        ' flyout stays open; Tamam closes it with OK.
        Dim Sonuc = DevexUI.UcUI(Nothing, "Ayar", DevexUI.ETip.TamamVazgec, Uc, Function(r) r = DialogResult.OK)
        Assert.Equal(DialogResult.OK, Sonuc)
        ' The user control is hosted directly inside a Form.
        Assert.IsAssignableFrom(Of Form)(Ebeveyn)
        Assert.Equal({"Tamam", "Vazgeç"}, Dugmeler)
        Assert.True(VazgecSonrasiAcik)
        ' Stil verilen ve koşulsuz biçim; kontrol diyaloğun DialogResult'ını kendisi verir.
        Pencerede(Sub(f)
            Dugmeler = Gorunen(f)
            ' Setting DialogResult late-bound on the host form closes the flyout with Yes without
            ' any button.
            CObj(Uc.Parent).DialogResult = DialogResult.Yes
        End Sub)
        Assert.Equal(DialogResult.Yes, DevexUI.UcUI(Nothing, "Ayar", DevexUI.ETip.EvetHayirIptal, Uc, DevExpress.XtraBars.Docking2010.Customization.FlyoutStyle.MessageBox))
        ' EvetHayirIptal labels its third button "Vazgeç", not "İptal".
        Assert.Equal({"Evet", "Hayır", "Vazgeç"}, Dugmeler)
    End Sub

    <Fact>
    Public Sub FlyOutPanel_SahibininUzerindeKontroluGosterir()
        Using Sahip As New Form With {.Size = New Size(600, 400)}
            Sahip.Show()
            Dim Uc As New DevExpress.XtraEditors.XtraUserControl With {.Size = New Size(250, 80)}
            ' The panel is parented to the owner, hosts the control and takes its size.
            Dim Panel = DevexUI.FlyOutPanel(Sahip, Uc)
            Panel.ShowPopup()
            Application.DoEvents()
            Assert.Same(Sahip, Panel.Parent)
            Assert.Same(Panel, Uc.Parent)
            Assert.True(Uc.Visible)
            Assert.Equal(Uc.Size, Panel.Size)
            Panel.HidePopup()
            Assert.False(Panel.Visible)
        End Using
    End Sub

    ' --- bekleme ekranı ---
    <Fact>
    Public Sub SplashScreen_GosterBilgiGizle()
        Dim Acik = Function() Application.OpenForms.OfType(Of SplashScreen).Where(Function(f) f.Visible).ToList()
        SplashScreen.Goster("Lütfen Bekleyin", "Aktarılıyor...")
        ' A second Goster call reuses the open splash and replaces its text instead of opening
        ' another one.
        SplashScreen.Goster("Lütfen Bekleyin", "Hâlâ aktarılıyor...")
        Assert.Single(Acik())
        Dim Pencere = Acik().Single()
        Assert.Equal("Hâlâ aktarılıyor...", Bul(Pencere, "LBL_METIN").Text)
        ' The event updates only the message label; the title stays as it was.
        NFEvents.RaiseSplashScreenBilgi("Son adım")
        Assert.Equal("Son adım", Bul(Pencere, "LBL_METIN").Text)
        Assert.Equal("Lütfen Bekleyin", Bul(Pencere, "LBL_BASLIK").Text)
        SplashScreen.Gizle()
        Application.DoEvents()
        Assert.Empty(Acik())
        ' Calling Gizle again with nothing open must not throw.
        SplashScreen.Gizle()
    End Sub

    ' --- işlem çubukları ---
    Private Shared Function Cubuk(Sahip As Form) As TorriFenUIButtonPanel
        ' Ev sahibi formun tasarımcısı gibi düğmeleri EButonlar sırasıyla ekler.
        Dim P As New TorriFenUIButtonPanel
        ' The captions follow the EButonlar order, so indexing Butonlar by the enum finds the
        ' matching button.
        For Each Ad In {"Yeni Kayıt", "Kaydet", "Sil", "Klavye", "Çıkış", "Tamam", "Yazdır", "Yedek 1", "Yedek 2", "Yedek 3"}
            P.Buttons.Add(New DevExpress.XtraBars.Docking2010.WindowsUIButton With {.Caption = Ad})
        Next
        Sahip.Controls.Add(P)
        Return P
    End Function

    <Fact>
    Public Sub TorriFenUIButtonPanel_TiklamaIlerlemeVeTamamIsareti()
        Using Sahip As New Form
            Dim P = Cubuk(Sahip)
            Sahip.Show()
            Dim Tiklanan As New List(Of DevExpress.XtraBars.Docking2010.IButton), Tamamlandi As Integer
            ' ButonTiklandi fires for a click on the rendered button and for PerformButtonClick
            ' with an enum value alike.
            AddHandler P.ButonTiklandi, Sub(b) Tiklanan.Add(b)
            AddHandler P.IslemTamamlandi, Sub() Tamamlandi += 1
            Tikla(P, "Kaydet")
            P.PerformButtonClick(TorriFenUIButtonPanel.EButonlar.Tamam)
            Assert.Equal({P.Butonlar(TorriFenUIButtonPanel.EButonlar.Kaydet), P.Butonlar(TorriFenUIButtonPanel.EButonlar.Tamam)}, Tiklanan)
            ' İlerleme paneli kapanınca "işlem tamamlandı" işareti görünür, süresi bitince IslemTamamlandi gelir.
            P.Ozellikler.IslemBasariliGoster = True
            ' A short duration keeps the wait within the 3-second limit of Bekle.
            P.Ozellikler.IslemBasariliSure = 100
            Dim Ilerleme = Altlar(Of DevExpress.XtraWaitForm.ProgressPanel)(P).Single()
            P.ShowProgressPanel("Kaydediliyor", "Bekleyin")
            Assert.True(Ilerleme.Visible)
            ' With the mark enabled, HideProgressPanel shows the tick picture and raises
            ' IslemTamamlandi only when the duration ends, so the count is still 0 here.
            P.HideProgressPanel()
            Dim Isaret = Altlar(Of DevExpress.XtraEditors.PictureEdit)(P).Single()
            Assert.True(Isaret.Visible)
            Assert.Equal(0, Tamamlandi)
            Assert.True(Bekle(Function() Tamamlandi = 1))
            Assert.False(Isaret.Visible)
            ' İşaretsiz: panel kapanır kapanmaz.
            P.Ozellikler.IslemBasariliGoster = False
            ' With the mark disabled, IslemTamamlandi fires inside HideProgressPanel itself, so
            ' the count reaches 2 at once.
            P.ShowProgressPanel("Siliniyor")
            P.HideProgressPanel()
            Assert.Equal(2, Tamamlandi)
            Assert.False(Ilerleme.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub KapaliVeGizliDugmeTiklanmaz()
        Using Sahip As New Form
            Dim P = Cubuk(Sahip)
            Sahip.Show()
            Dim Tiklanan As New List(Of DevExpress.XtraBars.Docking2010.IButton)
            AddHandler P.ButonTiklandi, Sub(b) Tiklanan.Add(b)
            ' The default indexer sets Enabled by enum value, and ButtonVisible hides the button.
            P(TorriFenUIButtonPanel.EButonlar.Sil) = False
            P.ButtonVisible(TorriFenUIButtonPanel.EButonlar.Yazdir) = False
            ' Neither the rendered disabled button nor PerformButtonClick on a disabled or hidden
            ' button raises ButonTiklandi.
            Altlar(Of Button)(P).First(Function(b) b.Text = "Sil").PerformClick()
            P.PerformButtonClick(TorriFenUIButtonPanel.EButonlar.Sil)
            P.PerformButtonClick(TorriFenUIButtonPanel.EButonlar.Yazdir)
            Assert.Empty(Tiklanan)
            Assert.DoesNotContain("Yazdır", Gorunen(P))
            ' Bayraklar kod ile tıklamaya izin verir.
            P.Ozellikler.DisableButonPerformClick = True
            ' DisableButonPerformClick allows code clicks on disabled buttons only. The Yazdir
            ' click here is still dropped until HiddenButonPerformClick is set.
            P.PerformButtonClick(TorriFenUIButtonPanel.EButonlar.Sil)
            P.PerformButtonClick(TorriFenUIButtonPanel.EButonlar.Yazdir)
            P.Ozellikler.HiddenButonPerformClick = True
            P.PerformButtonClick(TorriFenUIButtonPanel.EButonlar.Yazdir)
            Assert.Equal({P.Butonlar(TorriFenUIButtonPanel.EButonlar.Sil), P.Butonlar(TorriFenUIButtonPanel.EButonlar.Yazdir)}, Tiklanan)
        End Using
    End Sub

    <Fact>
    Public Sub NFWUP_EkleKisayolKayitBilgisiTemizle()
        Using Sahip As New Form
            ' Each ekle_ method adds a button that runs the action it is given.
            Dim P As New NFWUP
            Sahip.Controls.Add(P)
            Dim Calisan As New List(Of String), Tiklanan As New List(Of String)
            AddHandler P.butonTiklandi, Sub(Ad) Tiklanan.Add(Ad)
            P.ekle_YeniKayit(Sub() Calisan.Add("yeni"))
            P.ekle_Kaydet(Sub() Calisan.Add("kaydet"))
            P.ekle_Sil(Sub() Calisan.Add("sil"))
            P.ekle_Seperator()
            P.ekle_KayitYapan()
            P.ekle_Cikis(Sub() Calisan.Add("çıkış"))
            Sahip.Show()
            ' Adding Kaydet a second time throws.
            Assert.Throws(Of Exception)(Sub() P.ekle_Kaydet())
            ' The default indexer looks a button up by its lower-case key, and the tooltip
            ' includes the shortcut.
            Assert.Equal("Kaydet (F5)", P("kaydet").ToolTip)
            Tikla(P, "Kaydet")
            ' kisayolButon returns True when a key maps to a button: Escape runs Çıkış, while the
            ' unmapped F9 returns False.
            Assert.True(P.kisayolButon(Keys.Escape))
            Assert.False(P.kisayolButon(Keys.F9))
            ' Sil kapalı başlar: ne tıklama ne kısayol çalıştırır.
            Altlar(Of Button)(P).First(Function(b) b.Text = "Sil").PerformClick()
            ' F7 belongs to Sil. It returns True even though the disabled Sil does not run, which
            ' is why Calisan has no "sil".
            Assert.True(P.kisayolButon(Keys.F7))
            Assert.Equal({"kaydet", "çıkış"}, Calisan)
            ' butonTiklandi reports button keys such as "cikis", while the actions record their
            ' own text.
            Assert.Equal({"kaydet", "cikis"}, Tiklanan)
            ' Kayıt bilgisi: boşken kapalı, verilince açılır ve Uc_KayitBilgisi'nde gösterilir.
            P.kayitBilgi("", "")
            ' Empty record values leave the kayitYapan button disabled.
            Assert.False(P("kayitYapan").Enabled)
            ' Nothing and an empty string for the editing fields are both shown as "-".
            P.kayitBilgi("ali", "05.03.2024", Nothing, "")
            Dim Degerler As String() = Nothing
            Pencerede(Sub(f)
                Dim Uc = Altlar(Of Uc_KayitBilgisi)(f).Single()
                Degerler = {"LBL_KAYITYAPAN_DEGER", "LBL_KAYITTARIHI_DEGER", "LBL_DUZELTMEYAPAN_DEGER", "LBL_DUZELTMETARIHI_DEGER"}.Select(Function(Ad) Bul(Uc, Ad).Text).ToArray()
                Tikla(f, "Tamam")
            End Sub)
            ' Ctrl+K opens the record-info dialog. The Pencerede callback reads its four labels
            ' and closes it.
            Assert.True(P.kisayolButon(Keys.Control Or Keys.K))
            Assert.Equal({"ali", "05.03.2024", "-", "-"}, Degerler)
            ' temizle removes every button, so none are left rendered.
            P.temizle()
            Assert.Empty(P.Buttons)
            Assert.Empty(Gorunen(P))
        End Using
    End Sub

    ' --- ipucu, uyarı, olaylar ---
    <Fact>
    Public Sub NFToolTip_GosterVeToolTipGizle()
        ' Tooltip windows are matched by the type name IpucuFormu, since that type is not
        ' referenced directly.
        Dim Acik = Function() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.GetType().Name = "IpucuFormu").ToList()
        Using Ipucu As New NFToolTip
            ' Title, text, image and screen point give two labels and one PictureBox.
            Ipucu.Goster("Stok", "Miktar güncellendi", New Bitmap(16, 16), New Point(200, 200))
            Dim Pencere = Acik().Single()
            Assert.Equal({"Stok", "Miktar güncellendi"}, Altlar(Of Label)(Pencere).Select(Function(l) l.Text).ToArray())
            Assert.Single(Altlar(Of PictureBox)(Pencere))
            ' RaiseToolTipGizle closes the open tooltip.
            NFEvents.RaiseToolTipGizle()
            Assert.Empty(Acik())
            ' The sil preset shows fixed success texts.
            Ipucu.Goster(NFToolTip.bildirimSekli.sil)
            Assert.Equal({"İşlem Başarılı", "Kayıt silindi."}, Altlar(Of Label)(Acik().Single()).Select(Function(l) l.Text).ToArray())
            ' Kendiliğinden 1,5 saniyede kapanır.
            Assert.True(Bekle(Function() Acik().Count = 0))
        End Using
    End Sub

    <Fact>
    Public Sub AlertNesne_DugmeTiklamaVeKapanincaKendiniAtar()
        Dim Uyari As New AlertNesne, Tiklanan As String = Nothing, Atildi As Boolean
        ' ButtonClick reports the Name given to ButonEkle.
        Uyari.ButonEkle(New AlertNesne.YeniButon With {.Name = "Aç", .Hint = "Aç"})
        AddHandler Uyari.ButtonClick, Sub(s, e) Tiklanan = e.Button.Name
        AddHandler Uyari.Disposed, Sub() Atildi = True
        Uyari.Show(Nothing, "Yeni sipariş", "3 sipariş bekliyor")
        ' Last picks the newest visible form with this caption, in case earlier alerts are still
        ' open.
        Dim Pencere = Application.OpenForms.Cast(Of Form).Last(Function(f) f.Visible AndAlso f.Text = "Yeni sipariş")
        Assert.Contains("3 sipariş bekliyor", Altlar(Of Label)(Pencere).Select(Function(l) l.Text))
        Tikla(Pencere, "Aç")
        Assert.Equal("Aç", Tiklanan)
        ' Closing the alert window disposes the AlertNesne, which raises Disposed.
        Pencere.Close()
        Assert.True(Atildi)
    End Sub

    ''' <summary>
    ''' Shared between the compiled handlers and the assertions, and cleared before each raise.
    ''' </summary>
    Private Shared ReadOnly Gelen As New List(Of String)
    ''' <summary>
    ''' Public Shared, so that GetMethod("Kaydet") with its default binding finds it for the
    ''' expression trees.
    ''' </summary>
    Public Shared Sub Kaydet(Ad As String, Degerler As Object())
        Gelen.Add(Ad & "(" & String.Join(",", Degerler) & ")")
    End Sub

    <Fact>
    Public Sub NFEvents_HerRaiseIsleyicisineUlasir_TemaIkiCubugaDa()
        ' Every attached handler is kept so Finally can detach it from the static events;
        ' otherwise it would persist into later tests.
        Dim Bagli As New List(Of (Reflection.EventInfo, [Delegate]))
        Using Sahip As New Form With {.Text = "Cari"}
            Dim Cubuk1 = Cubuk(Sahip), Cubuk2 As New NFWUP
            Sahip.Controls.Add(Cubuk2)
            Sahip.Show()
            ' The skin is global, so the current one is saved and restored in Finally.
            Dim Kaplama = DevExpress.LookAndFeel.UserLookAndFeel.Default.ActiveSkinName
            Try
                ' Red is set first so the later asserts show the skin change overwrote it.
                Cubuk1.ForeColor = Color.Red : Cubuk2.ForeColor = Color.Red
                DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("VS2010")
                ' Her olaya adını ve argümanlarını yazan bir işleyici bağlanır; RaiseX yalnız X'in işleyicisine, verilen argümanlarla ulaşmalı.
                For Each Olay In GetType(NFEvents).GetEvents()
                    ' Parameters mirror the Invoke signature of the event's delegate. The body
                    ' passes the event name and the boxed arguments to Kaydet.
                    Dim Prm = Olay.EventHandlerType.GetMethod("Invoke").GetParameters().Select(Function(p) Linq.Expressions.Expression.Parameter(p.ParameterType)).ToArray()
                    Dim Govde = Linq.Expressions.Expression.Call(GetType(DiyalogTests).GetMethod("Kaydet"), Linq.Expressions.Expression.Constant(Olay.Name),
        Linq.Expressions.Expression.NewArrayInit(GetType(Object), Prm.Select(Function(p) Linq.Expressions.Expression.Convert(p, GetType(Object)))))
                    Dim Isleyici = Linq.Expressions.Expression.Lambda(Olay.EventHandlerType, Govde, Prm).Compile()
                    ' The target is Nothing because the NFEvents events are static.
                    Olay.AddEventHandler(Nothing, Isleyici)
                    Bagli.Add((Olay, Isleyici))
                    ' Strings become the event name plus "?", integers become 3, a Form becomes
                    ' the owner and anything else Nothing. The unique string catches an event
                    ' delivered to the wrong handler.
                    Dim Arg = Prm.Select(Function(p) If(p.Type Is GetType(String), Olay.Name & "?", If(p.Type Is GetType(Integer), CObj(3), If(p.Type Is GetType(Form), Sahip, Nothing)))).ToArray()
                    Gelen.Clear()
                    ' The Raise method is looked up by name with case ignored, among public static
                    ' members.
                    GetType(NFEvents).GetMethod("Raise" & Olay.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase).Invoke(Nothing, Arg)
                    ' Handlers for earlier events stay attached, so a single entry proves this
                    ' raise reached only its own event.
                    Assert.Equal({Olay.Name & "(" & String.Join(",", Arg) & ")"}, Gelen)
                Next
                ' NFEvents must expose exactly 21 events; adding or removing one changes this
                ' count.
                Assert.Equal(21, Bagli.Count)
                ' After the VS2010 skin is applied, both bars' ForeColor is RGB(74, 74, 74),
                ' replacing the red.
                Assert.Equal(Color.FromArgb(74, 74, 74), Cubuk1.ForeColor)
                Assert.Equal(Color.FromArgb(74, 74, 74), Cubuk2.ForeColor)
            Finally
                DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(Kaplama)
                For Each B In Bagli : B.Item1.RemoveEventHandler(Nothing, B.Item2) : Next
            End Try
        End Using
    End Sub
End Class
