' Builds a DevExpress WindowsUI button strip with a fixed set of standard buttons (new, save,
' delete, refresh, keyboard, record info, print, OK, exit), custom buttons, keyboard shortcuts and
' two full-size overlays: a progress panel and a timed "done" picture. Each button is a clsButon
' that carries a lookup name, a shortcut and an Action; every click path, whether a mouse click,
' butonTikla or a shortcut, goes through RaiseButtonClick into wupButonTiklandi, which runs the
' Action and then raises butonTiklandi. Hiding the progress panel either shows the done picture or
' raises IslemTamamlandi directly. Hiding the done picture, which its one-shot timer does, also
' raises IslemTamamlandi. Settings live in the lazily created Ozellikler object. At design time
' the Site setter waits for the designer host to finish loading before it adds the top line.
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors

<System.ComponentModel.Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design", GetType(System.ComponentModel.Design.IDesigner))>
Partial Public Class NFWUP
    ''' <summary>
    ''' Label drawn as a horizontal line docked at the top, with 10 pixels of bottom padding
    ''' separating it from the buttons; its dock is toggled by UstCizgiGizle.
    ''' </summary>
    Private UstCizgi As DevExpress.XtraEditors.LabelControl = New DevExpress.XtraEditors.LabelControl With {
        .Name = "Lbl_UstCizgi",
        .LineVisible = True,
        .AutoSizeMode = LabelAutoSizeMode.Vertical,
        .Dock = DockStyle.Top,
        .Padding = New Padding(0, 0, 0, 10)
    }
    ''' <summary>
    ''' Guard so Ekle_UstCizgi, which is called from both the constructor and DesignLoad, adds the
    ''' line to Controls only once.
    ''' </summary>
    Private EklendiUstCizgi As Boolean = False
    ''' <summary>
    ''' These four values are shown by the kayitYapan button's Action when it is clicked; they are
    ''' read at click time, not captured when the button is created.
    ''' </summary>
    Private kayitYapanKullanici As String = String.Empty
    Private kayitTarihi As String = String.Empty
    Private duzeltmeYapanKullanici As String = String.Empty
    Private duzeltmeTarihi As String = String.Empty

    Public Sub New()
        ' The overlays and the top line are added only at run time; in the designer the line is
        ' added later through DesignLoad, once the host has loaded.
        If System.ComponentModel.LicenseManager.UsageMode <> System.ComponentModel.LicenseUsageMode.Designtime Then
            Me.Controls.Add(ProgressPanel)
            Me.Controls.Add(PictureIslemTamam)
            Ekle_UstCizgi()
        End If
    End Sub

    Public Sub kayitBilgiTemizle()
        kayitYapanKullanici = String.Empty
        kayitTarihi = Nothing

        duzeltmeYapanKullanici = String.Empty
        duzeltmeTarihi = Nothing

        ' The check prevents the indexer from throwing when no record-info button was added.
        If butonVarMi("kayitYapan") Then
            Me("kayitYapan").Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Record info is cleared and the button disabled only when both values are empty; one
    ''' non-empty value is enough to enable it. This overload leaves the correction fields at their
    ''' earlier values. The button lookup throws if ekle_KayitYapan was not called first.
    ''' </summary>
    Public Sub kayitBilgi(kayitYapanKullanici As String, kayitTarihi As String)
        If String.IsNullOrEmpty(kayitYapanKullanici) AndAlso String.IsNullOrEmpty(kayitTarihi) Then
            Me.kayitYapanKullanici = String.Empty
            Me.kayitTarihi = String.Empty
            Me("kayitYapan").Enabled = False
        Else
            Me.kayitYapanKullanici = kayitYapanKullanici
            Me.kayitTarihi = kayitTarihi
            Me("kayitYapan").Enabled = True
        End If
    End Sub

    Public Sub kayitBilgi(kayitYapanKullanici As String, kayitTarihi As String, duzeltmeYapanKullanici As String, duzeltmeTarihi As String)
        ' All four values must be empty to clear; for example, an empty creator with a non-empty
        ' corrector still enables the button.
        If String.IsNullOrEmpty(kayitYapanKullanici) AndAlso String.IsNullOrEmpty(kayitTarihi) AndAlso String.IsNullOrEmpty(duzeltmeYapanKullanici) AndAlso String.IsNullOrEmpty(duzeltmeTarihi) Then
            Me.kayitYapanKullanici = String.Empty
            Me.kayitTarihi = String.Empty
            Me.duzeltmeYapanKullanici = String.Empty
            Me.duzeltmeTarihi = String.Empty
            Me("kayitYapan").Enabled = False
        Else
            Me.kayitYapanKullanici = kayitYapanKullanici
            Me.kayitTarihi = kayitTarihi
            Me.duzeltmeYapanKullanici = duzeltmeYapanKullanici
            Me.duzeltmeTarihi = duzeltmeTarihi
            Me("kayitYapan").Enabled = True
        End If
    End Sub

    <Obsolete("Bu fonksiyon yerine kisayolButon fonksiyonunu kullanın. kisayolButon fonksiyonu işlemi yapınca geriye True döndürecek ve tekrarlı kısayol tıklamasını engellemek için olay yakalanmış olacaktır.")>
    Public Sub kisayol(key As Keys)
        For Each control As Object In Me.Buttons
            If TypeOf (control) Is clsButon AndAlso CType(control, clsButon).kisayol = key Then
                butonTikla(CType(control, clsButon).adi)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicks the first button whose shortcut equals the key and returns True, so the caller can
    ''' mark the key as handled; returns False when no button has that key. The click may still be
    ''' dropped inside butonTikla if the button is disabled or hidden.
    ''' </summary>
    Public Function kisayolButon(key As Keys) As Boolean
        For Each control As Object In Me.Buttons
            If TypeOf (control) Is clsButon AndAlso CType(control, clsButon).kisayol = key Then
                butonTikla(CType(control, clsButon).adi)
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub temizle()
        ' Removes every item, separators included.
        Me.Buttons.Clear()
    End Sub

    ''' <summary>
    ''' Reserved lookup names of the standard buttons; ekle_Diger refuses these names for custom
    ''' buttons.
    ''' </summary>
    Public Structure butonAdi
        Public Const yeniKayit As String = "yeniKayit"
        Public Const kaydet As String = "kaydet"
        Public Const sil As String = "sil"
        Public Const yenile As String = "yenile"
        Public Const klavye As String = "klavye"
        Public Const kayitYapan As String = "kayitYapan"
        Public Const yazdir As String = "yazdir"
        Public Const tamam As String = "tamam"
        Public Const cikis As String = "cikis"
    End Structure

    Public Function ekle_YeniKayit(Optional handler As Action = Nothing) As clsButon
        ' Each ekle_ method throws if a button with its name already exists, so each standard
        ' button appears at most once.
        If butonVarMi(butonAdi.yeniKayit) Then Throw New Exception("Yeni kayıt butonu zaten var !")
        ' The initializer runs after the constructor, so panel is already set when the Caption and
        ' kisayol setters call kisayolGuncelle.
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.yeniKayit,
        .Caption = "Yeni Kayıt",
        .UseCaption = False,
        .kisayol = Keys.F4,
        .image = My.Resources.actions_add,
        .imageSize = Ozellikler.varsayilanImageSize
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Kaydet(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.kaydet) Then Throw New Exception("Kaydet butonu zaten var !")
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.kaydet,
        .Caption = "Kaydet",
        .UseCaption = False,
        .kisayol = Keys.F5,
        .image = My.Resources.save,
        .imageSize = Ozellikler.varsayilanImageSize
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Sil(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.sil) Then Throw New Exception("Sil butonu zaten var !")
        ' Delete starts disabled and must be enabled by the caller, for example once a record is
        ' loaded.
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.sil,
        .Caption = "Sil",
        .UseCaption = False,
        .kisayol = Keys.F7,
        .image = My.Resources.actions_remove,
        .imageSize = Ozellikler.varsayilanImageSize,
        .Enabled = False
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Yenile(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.yenile) Then Throw New Exception("Yenile butonu zaten var !")
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.yenile,
        .Caption = "Yenile",
        .UseCaption = False,
        .image = My.Resources.actions_refresh,
        .imageSize = Ozellikler.varsayilanImageSize
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Klavye(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.klavye) Then Throw New Exception("Klavye butonu zaten var !")
        ' When no Action is given, the keyboard button calls Genel.WindowsKontrol.KlavyeAc.
        If handler Is Nothing Then handler = Sub() Genel.WindowsKontrol.KlavyeAc()
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.klavye,
        .Caption = "Klavye",
        .UseCaption = False,
        .image = My.Resources.electronics_keyboard,
        .imageSize = Ozellikler.varsayilanImageSize,
        .handler = handler
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_KayitYapan() As clsButon
        If butonVarMi(butonAdi.kayitYapan) Then Throw New Exception("Kullanıcı Bilgi butonu zaten var !")
        ' The lambda reads the record-info fields each time it runs, so later kayitBilgi calls are
        ' reflected without re-creating the button.
        Dim rtn As New clsButon(Me, Sub()
                                        DevexUI.UcUI(Nothing, "Kayıt Bilgisi", DevexUI.ETip.Tamam, New Uc_KayitBilgisi(kayitYapanKullanici, kayitTarihi, duzeltmeYapanKullanici, duzeltmeTarihi))
                                    End Sub) With {
        .adi = butonAdi.kayitYapan,
        .Caption = "Kayıt Bilgisi",
        .UseCaption = False,
        .kisayol = Keys.K Or Keys.Control,
        .kisayolToolTip = "Ctrl+K",
        .image = My.Resources.bo_customer,
        .imageSize = Ozellikler.varsayilanImageSize,
        .Enabled = False
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Yazdir(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.yazdir) Then Throw New Exception("Yazdır butonu zaten var !")
        ' Print starts disabled, like delete and record info.
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.yazdir,
        .Caption = "Yazdır",
        .UseCaption = False,
        .kisayol = Keys.P Or Keys.Control,
        .kisayolToolTip = "Ctrl+P",
        .image = My.Resources.print2,
        .imageSize = Ozellikler.varsayilanImageSize,
        .Enabled = False
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Tamam(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.tamam) Then Throw New Exception("Tamam butonu zaten var !")
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.tamam,
        .Caption = "Tamam",
        .UseCaption = False,
        .image = My.Resources.actions_check,
        .imageSize = Ozellikler.varsayilanImageSize
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Cikis(Optional handler As Action = Nothing) As clsButon
        If butonVarMi(butonAdi.cikis) Then Throw New Exception("Çıkış butonu zaten var !")
        Dim rtn As New clsButon(Me, handler) With {
        .adi = butonAdi.cikis,
        .Caption = "Çıkış",
        .UseCaption = False,
        .kisayol = Keys.Escape,
        .image = My.Resources.actions_delete,
        .imageSize = Ozellikler.varsayilanImageSize
    }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function


    Public Function ekle_Seperator() As WindowsUISeparator
        Dim rtn As New WindowsUISeparator
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    Public Function ekle_Diger(adi As String, caption As String, image As DevExpress.Utils.Svg.SvgImage, Optional handler As Action = Nothing) As clsButon
        ' The reserved-name check is case-insensitive, so "Kaydet" is rejected as well as
        ' "kaydet"; only after that is the name checked against existing buttons.
        If {butonAdi.yeniKayit, butonAdi.kaydet, butonAdi.sil, butonAdi.yenile, butonAdi.klavye, butonAdi.kayitYapan, butonAdi.yazdir, butonAdi.tamam, butonAdi.cikis}.Any(Function(s) Genel.StrEqual(adi, s, StringComparison.CurrentCultureIgnoreCase)) Then Throw New Exception("Varsayılan buton adlarını kullanamazsınız !")
        If butonVarMi(adi) Then Throw New Exception(adi & " adlı buton zaten var !")
        Dim rtn As New clsButon(Me, handler) With {
            .adi = adi,
            .Caption = caption,
            .UseCaption = False,
            .image = image,
            .imageSize = Ozellikler.varsayilanImageSize
        }
        Me.Buttons.Add(rtn)
        Return rtn
    End Function

    ''' <summary>
    ''' Separators are skipped; names compare case-insensitively under the current culture, matching
    ''' the indexer below.
    ''' </summary>
    Private Function butonVarMi(adi As String) As Boolean
        For Each control As Object In Buttons
            If Not TypeOf (control) Is clsButon Then Continue For
            If Genel.StrEqual(adi, CType(control, clsButon).adi, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Default indexer, so Me("sil") returns the button named sil. It throws instead of returning
    ''' Nothing, so callers that may not have the button must call butonVarMi first.
    ''' </summary>
    Default Public ReadOnly Property buton(adi As String) As clsButon
        Get
            For Each control As Object In Buttons
                If Not TypeOf (control) Is clsButon Then Continue For
                If Genel.StrEqual(adi, CType(control, clsButon).adi, StringComparison.CurrentCultureIgnoreCase) Then
                    Return CType(control, clsButon)
                End If
            Next
            Throw New Exception(adi & " adlı buton bulunamadı !")
        End Get
    End Property

    Public Sub butonTikla(adi As String)
        ' Throws through the indexer if no button has this name.
        Dim btn As WindowsUIButton = Me(adi)
        ' A click is raised only if the button is enabled or DisableButonPerformClick is set, and
        ' visible or HiddenButonPerformClick is set. For example, a disabled but visible delete
        ' button is clicked only when DisableButonPerformClick is True.
        If btn.Properties.Enabled OrElse Ozellikler.DisableButonPerformClick Then
            If btn.Properties.Visible OrElse Ozellikler.HiddenButonPerformClick Then
                MyBase.RaiseButtonClick(New ButtonEventArgs(btn))
            End If
        End If
    End Sub

    Public Event IslemTamamlandi()

    Public Event butonTiklandi(buton As String)
    ''' <summary>
    ''' The single sink for all clicks: runs the button's Action first, then raises butonTiklandi
    ''' with its name. Separators and buttons that are not clsButon are ignored.
    ''' </summary>
    Private Sub wupButonTiklandi(reference As Object, e As ButtonEventArgs) Handles MyBase.ButtonClick
        If TypeOf (e.Button) Is clsButon Then
            Dim button As clsButon = CType(e.Button, clsButon)
            If button.handler IsNot Nothing Then button.handler.Invoke()
            RaiseEvent butonTiklandi(button.adi)
        End If
    End Sub


    Protected Overrides ReadOnly Property DefaultSize As Drawing.Size
        Get
            Return New Size(300, 60)
        End Get
    End Property


    Protected Overrides ReadOnly Property DefaultPadding As Padding
        Get
            Return New Padding(0, 5, 0, 0)
        End Get
    End Property


    Private Sub Yenile()
        ' Repaints only at design time; at run time this is a no-op.
        If System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime Then Invalidate()
    End Sub


    Protected Overrides Sub OnCreateControl()
        ' Applies the theme once, then follows later theme changes; the handler is removed in
        ' NFWUP_Disposed.
        TemaAyarla()

        AddHandler NFEvents.TemaAyarla, AddressOf TemaAyarla
    End Sub

    Private Sub TemaAyarla()
        ' For the listed skins the text is forced to a dark gray (74,74,74); for other skins
        ' ForeColor is reset, so the skin or parent colour applies again.
        If {"DevExpress Style", "Seven Classic", "VS2010", "Visual Studio 2013 Blue", "Visual Studio 2013 Light"}.Contains(DevExpress.LookAndFeel.UserLookAndFeel.Default.ActiveSkinName) Then
            Me.ForeColor = Color.FromArgb(74, 74, 74)
        Else
            Me.ForeColor = Nothing
        End If
    End Sub


    Private Sub NFWUP_BackColorChanged() Handles Me.BackColorChanged
        ' Keeps both overlays the same colour as the strip so they blend in when shown.
        If ProgressPanel IsNot Nothing Then ProgressPanel.BackColor = Me.BackColor
        If PictureIslemTamam IsNot Nothing Then PictureIslemTamam.BackColor = Me.BackColor
        Yenile()
    End Sub


    Private Sub NFWUP_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler NFEvents.TemaAyarla, AddressOf TemaAyarla
        ' Releases the Graphics that ShowIslemTamam creates once for text measuring.
        If grap IsNot Nothing Then grap.Dispose()
    End Sub

    Private Sub Ekle_UstCizgi()
        ' Visibility follows the setting on every call, even when the label is already added.
        UstCizgi.Visible = Ozellikler.UstCizgiGoster
        If EklendiUstCizgi = False Then
            Me.Controls.Add(UstCizgi)
            EklendiUstCizgi = True
        End If
    End Sub

    ''' <summary>
    ''' Runs when either overlay changes visibility. While either one is shown, the line is undocked
    ''' so it no longer takes a top strip from the Fill-docked overlay; once both are hidden, it is
    ''' docked at the top again.
    ''' </summary>
    Private Sub UstCizgiGizle() Handles ProgressPanel.VisibleChanged, PictureIslemTamam.VisibleChanged
        Dim goster As Boolean = True
        If ProgressPanel_Visible() Then goster = False
        If IslemTamam_Visible() Then goster = False
        If goster Then
            If UstCizgi.Dock <> DockStyle.Top Then UstCizgi.Dock = DockStyle.Top
        Else
            If UstCizgi.Dock = DockStyle.Top Then UstCizgi.Dock = DockStyle.None
        End If
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property Ozellikler As ClsOzellikler
        Get
            ' Created on first access and kept for the control's lifetime; its setters call back
            ' into this NFWUP.
            If _Ozellikler Is Nothing Then _Ozellikler = New ClsOzellikler(Me)
            Return _Ozellikler
        End Get
    End Property
    Private _Ozellikler As ClsOzellikler = Nothing


    <System.ComponentModel.ToolboxItem(False)>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Class ClsOzellikler
        Private Nesne As NFWUP
        Public Sub New(ByVal Nesne As NFWUP)
            Me.Nesne = Nesne
        End Sub

        <System.ComponentModel.DefaultValue(False)>
        Public Property IslemBasariliGoster As Boolean = False

        ''' <summary>
        ''' Display time in milliseconds of the done picture; it becomes the timer interval, so a
        ''' value below 1 makes the Timer's Interval setter throw.
        ''' </summary>
        <System.ComponentModel.DefaultValue(1500)>
        Public Property IslemBasariliSure As Integer = 1500

        ' Kept in its own field: the label's Visible reads False while the panel is not shown.
        Private _UstCizgiGoster As Boolean = True
        <System.ComponentModel.DefaultValue(True)>
        Public Property UstCizgiGoster As Boolean
            Get
                Return _UstCizgiGoster
            End Get
            Set(ByVal value As Boolean)
                ' Stored before the label is changed, so the getter reports the setting rather
                ' than the label's effective visibility.
                _UstCizgiGoster = value
                Nesne.UstCizgi.Visible = value
                Nesne.Yenile()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(False)>
        Public Property DisableButonPerformClick As Boolean = False

        <System.ComponentModel.DefaultValue(False)>
        Public Property HiddenButonPerformClick As Boolean = False

        Private _kisayolKullan As Boolean = True
        <System.ComponentModel.DefaultValue(True)>
        Public Property kisayolKullan As Boolean
            Get
                Return _kisayolKullan
            End Get
            Set(value As Boolean)
                _kisayolKullan = value
                ' Rebuilds every button's tooltip so the shortcut text appears or disappears at
                ' once.
                For Each control As Object In Nesne.Buttons
                    If TypeOf (control) Is clsButon Then CType(control, clsButon).kisayolGuncelle()
                Next
            End Set
        End Property

        ''' <summary>
        ''' Default SVG size applied by every ekle_ method when it creates a button.
        ''' </summary>
        Public Property varsayilanImageSize As New Size(24, 24)
    End Class

    ''' <summary>
    ''' Button that adds a lookup name, a shortcut with tooltip text and a click Action to
    ''' WindowsUIButton; it keeps a reference to its owning strip for settings and removal.
    ''' </summary>
    Public Class clsButon
        Inherits WindowsUIButton
        Private Property panel As NFWUP = Nothing
        Public Property adi As String = String.Empty
        Private _kisayol As Keys = Keys.None
        Public Property kisayol As Keys
            Get
                Return _kisayol
            End Get
            Set(value As Keys)
                ' Each of these setters recomputes the tooltip, so the order in which Caption,
                ' kisayol and kisayolToolTip are set does not change the result.
                _kisayol = value
                kisayolGuncelle()
            End Set
        End Property
        Private _kisayolToolTip As String = String.Empty
        Public Property kisayolToolTip As String
            Get
                Return _kisayolToolTip
            End Get
            Set(value As String)
                _kisayolToolTip = value
                kisayolGuncelle()
            End Set
        End Property
        ''' <summary>
        ''' Invoked by wupButonTiklandi before butonTiklandi is raised; Nothing means only the event
        ''' fires.
        ''' </summary>
        Public handler As Action = Nothing


        ''' <summary>
        ''' Shadows the base Caption so that changing the text also rebuilds the tooltip.
        ''' </summary>
        Public Shadows Property Caption As String
            Get
                Return MyBase.Caption
            End Get
            Set(value As String)
                MyBase.Caption = value
                kisayolGuncelle()
            End Set
        End Property
        Public Shadows Property image As DevExpress.Utils.Svg.SvgImage
            Get
                Return Me.ImageOptions.SvgImage
            End Get
            Set(value As DevExpress.Utils.Svg.SvgImage)
                Me.ImageOptions.SvgImage = value
            End Set
        End Property
        Public Shadows Property imageSize As System.Drawing.Size
            Get
                Return Me.ImageOptions.SvgImageSize
            End Get
            Set(value As System.Drawing.Size)
                Me.ImageOptions.SvgImageSize = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the tooltip from Caption, adding the shortcut only when shortcuts are enabled, a
        ''' key is set and a caption exists. For example, Kaydet with F5 gives "Kaydet (F5)", Escape
        ''' gives "Çıkış (Esc)", and the explicit text "Ctrl+K" gives "Kayıt Bilgisi (Ctrl+K)".
        ''' Otherwise the tooltip is just the caption.
        ''' </summary>
        Friend Sub kisayolGuncelle()
            If panel.Ozellikler.kisayolKullan AndAlso kisayol <> Keys.None AndAlso (Not String.IsNullOrEmpty(Caption)) Then
                If String.IsNullOrEmpty(kisayolToolTip) Then
                    If kisayol = Keys.Escape Then
                        ToolTip = Caption & " (Esc)"
                    Else
                        ToolTip = Caption & " (" & kisayol.ToString & ")"
                    End If
                Else
                    ToolTip = Caption & " (" & kisayolToolTip & ")"
                End If
            Else
                ToolTip = Caption
            End If
        End Sub


        Public Sub New(panel As NFWUP, Optional handler As Action = Nothing)
            Me.panel = panel
            Me.handler = handler
        End Sub


        Public Sub kaldir()
            Me.Dispose()
        End Sub

        Public Sub Dispose()
            ' Walks backward so indexes stay valid while the button removes itself from the strip,
            ' and then drops the Action so a stale reference does nothing.
            For i As Integer = panel.Buttons.Count - 1 To 0 Step -1
                If Me Is panel.Buttons(i) Then
                    panel.Buttons.Remove(Me)
                End If
            Next
            handler = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Hidden Fill-docked overlay that covers the buttons while work runs; BackColor is kept in
    ''' step by NFWUP_BackColorChanged.
    ''' </summary>
    Private WithEvents ProgressPanel As DevExpress.XtraWaitForm.ProgressPanel = New DevExpress.XtraWaitForm.ProgressPanel With {
        .Visible = False,
        .Dock = DockStyle.Fill,
        .BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder,
        .ContentAlignment = ContentAlignment.MiddleCenter,
        .WaitAnimationType = DevExpress.Utils.Animation.WaitingAnimatorType.Line,
        .BackColor = Me.BackColor
    }
    Public Sub ShowProgressPanel(Baslik As String)
        ShowProgressPanel(Baslik, String.Empty)
    End Sub
    Public Sub ShowProgressPanel(Baslik As String, Aciklama As String)
        With ProgressPanel
            .Text = Me.Text
            .Caption = Baslik
            .Description = Aciklama
            ' The caption and description lines are shown only when their text is non-empty.
            .ShowCaption = (Not String.IsNullOrEmpty(Baslik))
            .ShowDescription = (Not String.IsNullOrEmpty(Aciklama))
            .ContentAlignment = ContentAlignment.MiddleCenter
            ' BringToFront puts the panel above the buttons and makes it the last control docked,
            ' so Fill takes the whole client area.
            .BringToFront()
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' Fires on every visibility change but acts only on hiding. If IslemBasariliGoster is set,
    ''' completion is reported later by the done picture; otherwise IslemTamamlandi is raised right
    ''' away.
    ''' </summary>
    Private Sub ProgressPanel_VisibleChanged() Handles ProgressPanel.VisibleChanged
        If Not ProgressPanel_Visible() Then
            If Ozellikler.IslemBasariliGoster Then ShowIslemTamam() Else RaiseEvent IslemTamamlandi()
            Yenile()
        End If
    End Sub
    Public Sub HideProgressPanel()
        If ProgressPanel_Visible() Then
            ProgressPanel.Visible = False
        End If
    End Sub
    Private Function ProgressPanel_Visible() As Boolean
        ' Null-guarded because VisibleChanged handlers can run before the field initializer has
        ' assigned the panel.
        Return ProgressPanel IsNot Nothing AndAlso ProgressPanel.Visible
    End Function


    Private WithEvents PictureIslemTamam As DevExpress.XtraEditors.PictureEdit = New DevExpress.XtraEditors.PictureEdit With {
        .Visible = False,
        .Dock = DockStyle.Fill,
        .BackColor = Me.BackColor,
        .BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder,
        .SvgImage = My.Resources.actions_checkcircled,
        .SvgImageSize = New Size(32, 32)
    }
    Dim lblIslemTamam As DevExpress.XtraEditors.LabelControl = Nothing
    Dim grap As System.Drawing.Graphics = Nothing
    Private WithEvents TimerIslemTamam As System.Windows.Forms.Timer = Nothing
    Public Sub ShowIslemTamam()
        ShowIslemTamam(Ozellikler.IslemBasariliSure)
    End Sub
    Public Sub ShowIslemTamam(Sure As Integer)
        ' The check icon is scaled to 80% of the strip height, for example 48x48 for the default
        ' 300x60 size.
        PictureIslemTamam.SvgImageSize = New Size(Me.Height * 0.8, Me.Height * 0.8)
        If lblIslemTamam Is Nothing Then
            lblIslemTamam = New LabelControl
            lblIslemTamam.Text = "İşlem tamamlandı"
            lblIslemTamam.Dock = DockStyle.Right
            lblIslemTamam.Font = New Font(lblIslemTamam.Font.Name, 12)
            lblIslemTamam.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
            lblIslemTamam.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            lblIslemTamam.AutoSizeMode = LabelAutoSizeMode.Vertical
            ' The Graphics is created once with the label and reused for every later measurement;
            ' it is disposed with the control.
            grap = lblIslemTamam.CreateGraphics()
            PictureIslemTamam.Controls.Add(lblIslemTamam)
        End If
        Dim lblGenislik As Integer = New Genel.MetinBoyutu(grap, lblIslemTamam.Font).Genislik(lblIslemTamam.Text)
        ' Sizes the right-docked label so that icon plus text sit near the centre. With width 300,
        ' icon 48 and text 120 pixels wide: (150 + 60) - 24 = 186.
        lblIslemTamam.Width = (Me.Width / 2 + lblGenislik / 2) - (PictureIslemTamam.SvgImageSize.Width / 2)
        ' Hiding the progress panel here can raise its VisibleChanged handler, which may call
        ' ShowIslemTamam again before this call goes on.
        HideProgressPanel()
        With PictureIslemTamam
            If .Properties.PictureAlignment <> ContentAlignment.MiddleLeft Then .Properties.PictureAlignment = ContentAlignment.MiddleLeft
            If .Properties.ShowMenu Then .Properties.ShowMenu = False
            If .Properties.AllowFocused Then .Properties.AllowFocused = False
            .Properties.NullText = " "
            ' Left padding pushes the icon toward the label. With the numbers above, 300 - (186 +
            ' 48 + 10) = 56, so the icon spans 56 to 104 and the text starts at 114, leaving a
            ' 10-pixel gap.
            .Properties.Padding = New System.Windows.Forms.Padding(Me.Width - (lblIslemTamam.Width + .SvgImageSize.Width + 10), 0, 0, 0)

            .BringToFront()
            .Visible = True
        End With
        ' Starts or restarts the countdown that hides the picture.
        TimerIslemTamamBaslat(Sure)
    End Sub
    Public Sub HideIslemTamam()
        If IslemTamam_Visible() Then
            PictureIslemTamam.Visible = False
        End If
    End Sub
    Private Function IslemTamam_Visible() As Boolean
        Return PictureIslemTamam IsNot Nothing AndAlso PictureIslemTamam.Visible
    End Function

    Private Sub PictureIslemTamam_VisibleChanged() Handles PictureIslemTamam.VisibleChanged
        ' Hiding the picture, usually from the timer tick, is what reports completion when the
        ' success display is in use.
        If Not IslemTamam_Visible() Then
            Yenile()
            RaiseEvent IslemTamamlandi()
        End If
    End Sub

    Private Sub TimerIslemTamamBaslat(Sure As Integer)
        ' Reuses a running timer by stopping it first, so a second call restarts the full interval
        ' instead of keeping the old remainder.
        If TimerIslemTamam Is Nothing Then
            TimerIslemTamam = New System.Windows.Forms.Timer()
        Else
            TimerIslemTamam.Enabled = False
        End If
        TimerIslemTamam.Interval = Sure
        TimerIslemTamam.Enabled = True
    End Sub
    ''' <summary>
    ''' One-shot: the timer is disposed and cleared before the picture is hidden, so the next
    ''' ShowIslemTamam creates a fresh one.
    ''' </summary>
    Private Sub TimerIslemTamam_Tick() Handles TimerIslemTamam.Tick
        If TimerIslemTamam IsNot Nothing Then
            TimerIslemTamam.Enabled = False
            TimerIslemTamam.Dispose()
            TimerIslemTamam = Nothing
        End If
        HideIslemTamam()
    End Sub

#Region "nf designer"
    Private Sub DesignCreate()
        ' Sets the button spacing only when the designer creates a new, empty strip.
        Me.ButtonInterval = 20
    End Sub
    Private Sub DesignLoad()
        ' Adds the top line at design time, mirroring what the constructor does at run time.
        Ekle_UstCizgi()
    End Sub
    Private Sub DesignUnLoad()

    End Sub

#Region "Ana Kısımlar"
    Private Host As System.ComponentModel.Design.IDesignerHost
    Private Designer As System.ComponentModel.Design.IDesigner
    Private DesignSelectService As System.ComponentModel.Design.ISelectionService

    '-- Designer'a girildiğinde nesneye, designer yapısını eklemek için yapılan gösterimdir
    Public Overrides Property Site As System.ComponentModel.ISite
        Get
            Return MyBase.Site
        End Get

        Set(ByVal value As System.ComponentModel.ISite)
            MyBase.Site = value

            ' A Nothing site means the control left the design surface, so designer subscriptions
            ' are released.
            If value Is Nothing Then
                Kaldir()
            Else
                Host = DirectCast(value.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)
                If Host IsNot Nothing Then
                    ' Kur needs a fully loaded host, so it is deferred until LoadComplete, or
                    ' until TransactionClosed when the control is dropped inside a transaction;
                    ' otherwise it runs at once.
                    If Host.Loading Then
                        AddHandler Host.LoadComplete, AddressOf DesignerHostLoaded
                    Else
                        If Host.InTransaction Then
                            AddHandler Host.TransactionClosed, AddressOf YuklemeTamamlandi
                        Else
                            Kur()
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    Private Sub DesignerHostLoaded(sender As Object, e As EventArgs)
        ' The handler removes itself so Kur runs once per load.
        RemoveHandler Host.LoadComplete, AddressOf DesignerHostLoaded
        Kur()
    End Sub

    Private Sub YuklemeTamamlandi(sender As Object, e As System.ComponentModel.Design.DesignerTransactionCloseEventArgs)
        '-- Designer yapısı için eklenen tetikleyicilerden sıyrılıyoruz
        RemoveHandler Host.TransactionClosed, AddressOf YuklemeTamamlandi
        '-- Nesnenin dolu gelip-gelmediği kontrolü yapılıyor.

        If Me.Buttons.Count <= 0 Then
            '-- Nesne boşsa Initializecomponent çağırılıyor.
            InitializeComponent()
            ' Only an empty strip gets the designer defaults, so reopening a strip that already
            ' has buttons keeps them.
            DesignCreate()
        End If

        ' Kur runs in both cases, after any defaults are in place.
        Kur()
    End Sub

    Private Sub Kur()
        '-- Nesne için var olan Designere erişim
        Designer = Host.GetDesigner(Me)
        '-- Host içerisindeki nesneleri kontrol ediyor.
        DesignSelectService = DirectCast(Host.GetService(GetType(System.ComponentModel.Design.ISelectionService)), System.ComponentModel.Design.ISelectionService)
        If DesignSelectService IsNot Nothing Then
            ' Selection is subscribed here and unsubscribed in Kaldir, so each Kur must be paired
            ' with a Kaldir.
            AddHandler DesignSelectService.SelectionChanged, AddressOf Selection
        End If
        DesignLoad()
    End Sub
    Private Sub Kaldir()
        ' DesignUnLoad runs before the services are released, while Host and DesignSelectService
        ' are still available.
        DesignUnLoad()
        If DesignSelectService IsNot Nothing Then
            RemoveHandler DesignSelectService.SelectionChanged, AddressOf Selection
            DesignSelectService = Nothing
        End If
        '-- Referans alınan Host nesnesindeki tetikleyicilerden ayrılıyor.
        If Host IsNot Nothing Then
            ' Both host handlers are removed whether or not they were added, because removing a
            ' handler that was never added does nothing.
            RemoveHandler Host.LoadComplete, AddressOf DesignerHostLoaded
            RemoveHandler Host.TransactionClosed, AddressOf YuklemeTamamlandi
            Host = Nothing
        End If
        '-- Designer'de elimizdeki nesneyi temizliyoruz.
        If Designer IsNot Nothing Then
            Designer = Nothing
        End If
    End Sub

    '-- SelectService nesnesi işaretlendiğinde tetikleyecek erkini belirlemek için olusturuldu.
    '-- desiner dokunuşlarını vermek için bu kullanılıyor.
    Private secimSayaci As Integer = 0
    Private Sub Selection(sender As Object, e As EventArgs)
        ' Counts the selection changes in which this control is selected, stopping at 2.
        If DesignSelectService.GetComponentSelected(Me) Then
            If secimSayaci < 2 Then
                secimSayaci += 1
            End If
        End If
    End Sub
#End Region

#End Region
End Class
