' Kütüphanenin kısa örneği: ev sahibi programın işini yapar (ayarları yükler, AnaForm'u verir) ve
' ana penceresinden birkaç işi çağırır.
Public Module Program
    Public Sub Main()
        Application.EnableVisualStyles()
        AyarlarModulu.Ayarlar.AyarlariYukle()
        ' Ev sahibi programın giriş ekranının işi: SQL sunucusu bilgileri kayıt defterine yazılır (burada bu
        ' makinedeki SQL Server yerine geçen sunucu, examples/calistir başlatır).
        If String.IsNullOrEmpty(RegeditIslemleri.ServerIp) Then
            RegeditIslemleri.ServerIp = "127.0.0.1,14330"
            RegeditIslemleri.ServerVeriTabani = "master"
            RegeditIslemleri.ServerKullaniciAdi = "sa"
            RegeditIslemleri.ServerParola = "Deneme.1234"
        End If

        Dim AnaPencere As New Form With {.Text = "TorriFen.v18 örneği", .Size = New Size(420, 200)}
        Genel.AnaForm = AnaPencere
        ' Oturum açan kullanıcı ve şirketleri de ev sahibinin işidir (burada yönetici ve tek şirket).
        Genel.NFKulYetki = New KullYetki("yonetici", True)
        Genel.SirketListe.Add(New Genel.SirketListeClass("ORNEK", Date.Today.Year))

        Dim Panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        Dim BtnMesaj As New Button With {.Text = "Mesaj", .AutoSize = True}
        AddHandler BtnMesaj.Click, Sub()
                                       Genel.TorriFenBilgi(AnaPencere, "Merhaba! Ayarlar " & AyarlarModulu.Ayarlar.AyarYuklenmeZamani & " zamanında yüklendi.")
                                       NetLog.Bilgi("Mesaj kutusu kapandı.")
                                   End Sub
        Dim BtnSorgu As New Button With {.Text = "Veritabanları", .AutoSize = True}
        AddHandler BtnSorgu.Click, Sub() Genel.SqlSorguShowDialog("SELECT name FROM sys.databases")
        Dim BtnGunluk As New Button With {.Text = "Günlük", .AutoSize = True}
        AddHandler BtnGunluk.Click, Sub() NetLog.Ac()
        Panel.Controls.AddRange({BtnMesaj, BtnSorgu, BtnGunluk})
        AnaPencere.Controls.Add(Panel)
        Application.Run(AnaPencere)
    End Sub
End Module
