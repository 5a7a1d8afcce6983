' Acts as an application-wide static message hub. Every event is Shared, so any code can subscribe
' with AddHandler on the class itself without holding an instance. Visual Basic lets only the
' declaring class raise an event, so each event has a matching public Raise method that other code
' calls to publish it. Raising is synchronous: handlers run on the caller's thread in subscription
' order, and an exception from one handler reaches the caller and stops later handlers. The four
' DLL load and unload events and the manual event are written to Genel.NetLog before being raised.
Imports DevExpress.XtraBars

Public Class NFEvents
    Private Shared BmDefaultOptions As New DefaultBarAndDockingController

#Region "Event Tanımlamaları"
    ''' <summary>
    ''' With no subscribers, RaiseEvent is a no-op, so publishers need not check for handlers.
    ''' Because these events are Shared, a subscribed form stays reachable for the process lifetime
    ''' until RemoveHandler detaches it.
    ''' </summary>
    Public Shared Event AnaFormAktif()
    Public Shared Event AnaFormDeAktif()
    Public Shared Event FormTanimlamalarDegisti()
    Public Shared Event MagazaGuncellemeAdet(Adet As Integer)
    Public Shared Event FormAciliyor(Form As Windows.Forms.Form)
    Public Shared Event SerbestRaporYukle()
    Public Shared Event MenuYenile()
    Public Shared Event DllIndi(ByVal DllAdi As String)
    Public Shared Event DllKaldiriliyor(ByVal DllYolu As String)
    Public Shared Event DllKalkti(ByVal DllAdi As String)
    Public Shared Event SistemDLLIndi(ByVal DllAdi As String)
    Public Shared Event ToolTipGizle()
    Public Shared Event DLLCalistir(DllBilgiTag As DLLModulu.DLLIslemleri.DLLBilgileri)
    Public Shared Event SerbestRaporCalistir(DllBilgiTag As DLLModulu.clsSerbestRapor)
    Public Shared Event dllYukleniyor(ByVal yol As String)

    Public Shared Event DllCalistiriliyor(ByVal DllBilgiTag As DLLModulu.DLLIslemleri.DLLBilgileri)
    Public Shared Event DizaynYazdiriliyor(ByVal DosyaAdi As String)

    Public Shared Event ManuelEvent(Modul As String, Cls As String, Kod As String, Deger As Object)

    Public Shared Event SplashScreenBilgi(ByVal Metin As String)
    Public Shared Event TemaAyarla()

    Public Shared Event SirketListesiDegisti()

#End Region

#Region "Raise Event Tanımlamaları"
    Public Shared Sub RaiseAnaFormAktif()
        RaiseEvent AnaFormAktif()
    End Sub
    Public Shared Sub RaiseAnaFormDeAktif()
        RaiseEvent AnaFormDeAktif()
    End Sub
    Public Shared Sub RaiseFormTanimlamalarDegisti()
        RaiseEvent FormTanimlamalarDegisti()
    End Sub
    Public Shared Sub RaiseMagazaGuncellemeAdet(Adet As Integer)
        RaiseEvent MagazaGuncellemeAdet(Adet)
    End Sub
    Public Shared Sub RaiseFormAciliyor(Form As Windows.Forms.Form)
        RaiseEvent FormAciliyor(Form)
    End Sub
    Public Shared Sub RaiseSerbestRaporYukle()
        RaiseEvent SerbestRaporYukle()
    End Sub
    Public Shared Sub RaiseMenuYenile()
        RaiseEvent MenuYenile
    End Sub
    Public Shared Sub RaiseDllIndi(ByVal DllAdi As String)
        ' The log entry is written before raising, so it is recorded even if a handler throws.
        Genel.NetLog.Bilgi("RaiseDllIndi" & vbNewLine & vbNewLine & "DLL Adı: """ & DllAdi & """")
        RaiseEvent DllIndi(DllAdi)
    End Sub
    Public Shared Sub RaiseDllKaldiriliyor(ByVal DllYolu As String)
        Genel.NetLog.Bilgi("RaiseDllKaldiriliyor" & vbNewLine & vbNewLine & "DLL Yolu: """ & DllYolu & """")
        RaiseEvent DllKaldiriliyor(DllYolu)
    End Sub
    Public Shared Sub RaiseDllKalkti(ByVal DllAdi As String)
        Genel.NetLog.Bilgi("RaiseDllKalkti" & vbNewLine & vbNewLine & "DLL Adı: """ & DllAdi & """")
        RaiseEvent DllKalkti(DllAdi)
    End Sub
    Public Shared Sub RaiseSistemDLLIndi(ByVal DllAdi As String)
        Genel.NetLog.Bilgi("RaiseSistemDLLIndi" & vbNewLine & vbNewLine & "DLL Adı: """ & DllAdi & """")
        RaiseEvent SistemDLLIndi(DllAdi)
    End Sub
    Public Shared Sub RaiseToolTipGizle()
        RaiseEvent ToolTipGizle
    End Sub
    Public Shared Sub RaiseDLLCalistir(DllBilgiTag As DLLModulu.DLLIslemleri.DLLBilgileri)
        RaiseEvent DLLCalistir(DllBilgiTag)
    End Sub

    Public Shared Sub RaiseSerbestRaporCalistir(tag As DLLModulu.clsSerbestRapor)
        RaiseEvent SerbestRaporCalistir(tag)
    End Sub

    Public Shared Sub raiseDLLYukleniyor(ByVal yol As String)
        RaiseEvent dllYukleniyor(yol)
    End Sub

    Public Shared Sub RaiseDllCalistiriliyor(DllBilgiTag As DLLModulu.DLLIslemleri.DLLBilgileri)
        RaiseEvent DllCalistiriliyor(DllBilgiTag)
    End Sub

    Public Shared Sub RaiseDizaynYazdiriliyor(DosyaAdi As String)
        RaiseEvent DizaynYazdiriliyor(DosyaAdi)
    End Sub

    ''' <summary>
    ''' Deger may be any object; only its logged text form is guarded, while handlers always receive
    ''' the object itself.
    ''' </summary>
    Public Shared Sub RaiseManuelEvent(Modul As String, Cls As String, Kod As String, Deger As Object)

        Dim DegerMetni As String = String.Empty
        Try
            ' Deger.GetType() throws when Deger is Nothing. The Catch below turns that case, and
            ' any CStr conversion that fails, into an empty value text, so logging and raising
            ' still happen.
            If Deger.GetType() Is GetType(String) Then
                DegerMetni = CStr(Deger)
            Else
                DegerMetni = CStr(Deger)
            End If
            ' For example, Deger = 5 converts to "5" and appends a line reading Deger: "5" to the
            ' log text. An empty string adds nothing.
            If Not String.IsNullOrEmpty(DegerMetni) Then DegerMetni = vbNewLine & "Deger: """ & DegerMetni & """"
        Catch ex As Exception
            DegerMetni = String.Empty
        End Try
        ' The log entry lists the module, class and code on separate lines, with the value line
        ' only when one was built.
        Genel.NetLog.Bilgi("RaiseManuelEvent" & vbNewLine & vbNewLine & "Modul: """ & Modul & """" & vbNewLine & "Cls: """ & Cls & """" & vbNewLine & "Kod: """ & Kod & """" & DegerMetni)
        ' Handlers get the original Deger object, not the text built for the log.
        RaiseEvent ManuelEvent(Modul, Cls, Kod, Deger)
    End Sub

    Public Shared Sub RaiseSplashScreenBilgi(ByVal Metin As String)
        RaiseEvent SplashScreenBilgi(Metin)
    End Sub

    Public Shared Sub RaiseTemaAyarla()
        RaiseEvent TemaAyarla()
    End Sub

    Public Shared Sub RaiseSirketListesiDegisti()
        RaiseEvent SirketListesiDegisti()
    End Sub
#End Region

End Class
