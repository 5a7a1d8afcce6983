''' <summary>
''' Wait window: a plain form shown without a modal loop on the calling thread, drawn at once so
''' it shows while the caller works. One window at most: Goster on an open window changes its
''' texts. Gizle closes it; with no window it does nothing. NFEvents.RaiseSplashScreenBilgi
''' changes the message of an open window.
''' It does not run on a thread of its own: under Mono every WindowsFormsSynchronizationContext
''' posts to the first thread that made a control, so a short-lived splash thread there would
''' take all later posts with it.
''' </summary>
Public Class SplashScreen
    Private Shared _Form As SplashScreen = Nothing
    Private Shared OlayEklendi As Boolean = False

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    Public Shared Sub Goster(ByVal Baslik As String, ByVal Metin As String)
        If Not OlayEklendi Then
            AddHandler NFEvents.SplashScreenBilgi, AddressOf Bilgi
            OlayEklendi = True
        End If

        If _Form Is Nothing OrElse _Form.IsDisposed Then
            _Form = New SplashScreen
            _Form.Show()
        End If
        Yaz(Baslik, Metin)
    End Sub

    Public Shared Sub Gizle()
        Dim F As SplashScreen = _Form
        _Form = Nothing
        If F Is Nothing OrElse F.IsDisposed Then Exit Sub
        If F.InvokeRequired Then
            F.BeginInvoke(New MethodInvoker(AddressOf F.Close))
        Else
            F.Close()
        End If
    End Sub

    Private Shared Sub Bilgi(ByVal Metin As String)
        Yaz(Nothing, Metin)
    End Sub

    ''' <summary>
    ''' Nothing leaves a text as it is.
    ''' </summary>
    Private Shared Sub Yaz(ByVal Baslik As String, ByVal Metin As String)
        Dim F As SplashScreen = _Form
        If F Is Nothing OrElse F.IsDisposed Then Exit Sub
        If F.InvokeRequired Then
            F.BeginInvoke(New MethodInvoker(Sub() Yaz(Baslik, Metin)))
            Exit Sub
        End If
        If Baslik IsNot Nothing Then F.LBL_BASLIK.Text = Baslik
        If Metin IsNot Nothing Then F.LBL_METIN.Text = Metin
        ' Drawn now, since the caller usually blocks this thread next. Under Mono the form's
        ' Refresh does not draw its children, so each is drawn too.
        F.Refresh()
        For Each C As Control In F.Controls
            C.Refresh()
        Next
    End Sub
End Class
