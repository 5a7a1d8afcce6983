''' <summary>
''' Log viewer opened by NetLog.Ac on a thread of its own. While open it is NetLog.Form, and
''' NetLog.UIContext is its thread's context, so rows are added to NetLog.Dt on this thread.
''' </summary>
Public Class Form_NetLog
    Public Sub New()
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Brings the window to the front. It may be called from any thread.
    ''' </summary>
    Public Sub goster()
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf goster))
            Exit Sub
        End If
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Show()
        Activate()
        BringToFront()
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Under Mono every WindowsFormsSynchronizationContext posts to one shared control of another
        ' thread, so rows would be added there while this grid paints them; post to this window instead.
        NetLog.UIContext = New PencereBaglami(Me)
        NetLog.Form = Me

        CHK_SUREKLI.Checked = NetLog.SurekliLog
        CHK_USTTE.Checked = NetLog.HerZamanUstte
        CHK_NOTEPAD.Checked = NetLog.NotepadYaz
        TopMost = CHK_USTTE.Checked

        GC_LOG.DataSource = NetLog.Dt
    End Sub

    Private Class PencereBaglami
        Inherits Threading.SynchronizationContext
        Private ReadOnly Pencere As Control
        Public Sub New(_Pencere As Control)
            Pencere = _Pencere
        End Sub
        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            Try
                Pencere.BeginInvoke(d, state)
            Catch ex As InvalidOperationException
                ' The window has just closed: the entry is dropped, as LogEkle allows.
            End Try
        End Sub
    End Class

    Private Sub CHK_SUREKLI_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_SUREKLI.CheckedChanged
        NetLog.SurekliLog = CHK_SUREKLI.Checked
    End Sub

    Private Sub CHK_USTTE_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_USTTE.CheckedChanged
        NetLog.HerZamanUstte = CHK_USTTE.Checked
        TopMost = CHK_USTTE.Checked
    End Sub

    Private Sub CHK_NOTEPAD_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_NOTEPAD.CheckedChanged
        NetLog.NotepadYaz = CHK_NOTEPAD.Checked
    End Sub

    Private Sub BTN_TEMIZLE_Click(sender As Object, e As EventArgs) Handles BTN_TEMIZLE.Click
        NetLog.Temizle()
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        GC_LOG.DataSource = Nothing
        NetLog.Form = Nothing
        NetLog.UIContext = Nothing
    End Sub
End Class
