''' <summary>
''' Wait window. It runs on its own thread with its own message loop, so it keeps drawing while
''' the calling thread is busy. One window at most: Goster on an open window changes its texts.
''' Gizle closes it and waits until it is closed; with no window it does nothing.
''' NFEvents.RaiseSplashScreenBilgi changes the message of an open window.
''' </summary>
Public Class SplashScreen
    Private Shared _Form As SplashScreen = Nothing
    Private Shared ReadOnly Kilit As New Object
    Private Shared OlayEklendi As Boolean = False

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    Public Shared Sub Goster(ByVal Baslik As String, ByVal Metin As String)
        SyncLock Kilit
            If Not OlayEklendi Then
                AddHandler NFEvents.SplashScreenBilgi, AddressOf Bilgi
                OlayEklendi = True
            End If

            If _Form IsNot Nothing Then
                Yaz(_Form, Baslik, Metin)
                Exit Sub
            End If

            Dim Hazir As New Threading.ManualResetEvent(False)
            Dim T As New Threading.Thread(Sub()
                                              Dim F As SplashScreen = Nothing
                                              Try
                                                  F = New SplashScreen
                                                  F.LBL_BASLIK.Text = Baslik
                                                  F.LBL_METIN.Text = Metin
                                                  AddHandler F.Shown, Sub()
                                                                          _Form = F
                                                                          Hazir.Set()
                                                                      End Sub
                                                  Application.Run(F)
                                              Catch ex As Exception
                                              Finally
                                                  If _Form Is F Then _Form = Nothing
                                                  Hazir.Set()
                                              End Try
                                          End Sub)
            T.SetApartmentState(Threading.ApartmentState.STA)
            T.IsBackground = True
            T.Start()
            ' Returns once the window is up, so a Gizle that follows always finds it.
            Hazir.WaitOne(5000)
        End SyncLock
    End Sub

    Public Shared Sub Gizle()
        SyncLock Kilit
            Dim F As SplashScreen = _Form
            _Form = Nothing
            If F Is Nothing Then Exit Sub
            Try
                F.Invoke(New MethodInvoker(Sub() F.Close()))
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    Private Shared Sub Bilgi(ByVal Metin As String)
        Dim F As SplashScreen = _Form
        If F IsNot Nothing Then Yaz(F, Nothing, Metin)
    End Sub

    ''' <summary>
    ''' Nothing leaves a text as it is.
    ''' </summary>
    Private Shared Sub Yaz(ByVal F As SplashScreen, ByVal Baslik As String, ByVal Metin As String)
        Try
            F.BeginInvoke(New MethodInvoker(Sub()
                                                If Baslik IsNot Nothing Then F.LBL_BASLIK.Text = Baslik
                                                If Metin IsNot Nothing Then F.LBL_METIN.Text = Metin
                                            End Sub))
        Catch ex As Exception
        End Try
    End Sub
End Class
