' Restores a form's client size, position and window state from stored settings when Ayarla is
' called, and saves them again when the form closes. Each value is stored through RegeditIslemleri
' under Name plus the suffix Size, Location or WindowState, with size and location kept as text
' such as "800, 600". Ayarla applies size before location, because the location clamp reads the
' form's outer size. An unparsable size keeps the form's current size, and an unparsable location
' sets CenterScreen.
Imports System.Windows.Forms

Partial Public Module Genel
    Public Class FormLocSize
        Public Sub New()
        End Sub
        Private Shared Sub Boyut(Form As Form, Key As String, Name As String)
            Dim Deger As String = RegeditIslemleri.OpsiyonelStrOrtak(Name & "Size", Key)
            Dim BoyutSonuc As Size
            ' The text must split into exactly two parts and must be numeric once spaces and the
            ' comma are removed; "800, 600" passes as "800600", while "800" or "800,600,1" fail.
            If String.IsNullOrEmpty(Deger) = False AndAlso UBound(Deger.Split(","c)) = 1 AndAlso IsNumeric(Replace(Replace(Deger, " ", String.Empty), ",", String.Empty)) Then
                Dim PrmW As Integer = CInt(Replace(Deger.Split(","c)(0), " ", String.Empty))
                Dim PrmH As Integer = CInt(Replace(Deger.Split(","c)(1), " ", String.Empty))
                ' Each side is kept at least 50 and at most the primary screen's width or height,
                ' so a stored "30, 5000" on a 1080-high screen becomes 50 by 1080.
                If PrmW < 50 Then PrmW = 50
                If PrmH < 50 Then PrmH = 50
                If Screen.PrimaryScreen.Bounds.Width < PrmW Then PrmW = Screen.PrimaryScreen.Bounds.Width
                If Screen.PrimaryScreen.Bounds.Height < PrmH Then PrmH = Screen.PrimaryScreen.Bounds.Height
                BoyutSonuc = New Size(PrmW, PrmH)
            Else
                BoyutSonuc = Nothing
            End If
            If BoyutSonuc <> Nothing Then
                Form.ClientSize = BoyutSonuc
            Else
                BoyutSonuc = Form.ClientSize
            End If
        End Sub

        Private Shared Sub Yer(Form As Form, Key As String, Name As String)
            Dim Deger As String = RegeditIslemleri.OpsiyonelStrOrtak(Name & "Location", Key)
            Dim YerSonuc As Point
            If String.IsNullOrEmpty(Deger) = False AndAlso UBound(Deger.Split(","c)) = 1 AndAlso IsNumeric(Replace(Replace(Deger, " ", String.Empty), ",", String.Empty)) Then
                Dim PrmX As Integer = CInt(Replace(Deger.Split(","c)(0), " ", String.Empty))
                Dim PrmY As Integer = CInt(Replace(Deger.Split(","c)(1), " ", String.Empty))
                If PrmX < 0 Then PrmX = 0
                If PrmY < 0 Then PrmY = 0
                ' Pulls the form back so its right and bottom edges stay on the primary screen;
                ' with a 1920-wide screen, an 800-wide form and a stored X of 1500, X becomes
                ' 1120.
                If Screen.PrimaryScreen.Bounds.Width < (Form.Width + PrmX) Then PrmX = Screen.PrimaryScreen.Bounds.Width - Form.Width
                If Screen.PrimaryScreen.Bounds.Height < (Form.Height + PrmY) Then PrmY = Screen.PrimaryScreen.Bounds.Height - Form.Height
                ' Location only takes effect on first show when StartPosition is Manual, so it is
                ' switched here.
                If Form.StartPosition <> FormStartPosition.Manual Then Form.StartPosition = FormStartPosition.Manual
                YerSonuc = New Point(PrmX, PrmY)
            Else
                YerSonuc = Nothing
                If Form.StartPosition <> FormStartPosition.CenterScreen Then Form.StartPosition = FormStartPosition.CenterScreen
            End If
            ' Point Nothing is 0, 0, so a stored location of "0, 0" leaves Location as it is.
            If YerSonuc <> Nothing Then
                Form.Location = YerSonuc
            End If
        End Sub
        Private Shared Sub PencereDurum(Form As Form, Key As String, Name As String)
            ' A stored Minimized state is never applied, so the form does not reopen minimized.
            If RegeditIslemleri.OpsiyonelIntOrtak(Name & "WindowState", Key) <> FormWindowState.Minimized Then
                Form.WindowState = CType(RegeditIslemleri.OpsiyonelIntOrtak(Name & "WindowState", Key), FormWindowState)
            End If
        End Sub
        Public Shared Sub Ayarla(Form As Form, Key As String, Name As String)
            Boyut(Form, Key, Name)
            Yer(Form, Key, Name)
            PencereDurum(Form, Key, Name)
            ' Each call adds another FormClosing handler, and the lambda keeps Form, Key and Name
            ' for the save.
            AddHandler Form.FormClosing, Sub() Kaydet(Form, Key, Name)
        End Sub
        Public Shared Sub Ayarla(Form As Form, Key As String, Name As String, BoyutAyarla As Boolean, YerAyarla As Boolean, PencereDurumAyarla As Boolean)
            If BoyutAyarla Then Boyut(Form, Key, Name)
            If YerAyarla Then Yer(Form, Key, Name)
            If PencereDurumAyarla Then PencereDurum(Form, Key, Name)
            ' Only the parts that were restored here are saved back.
            AddHandler Form.FormClosing, Sub()
                                             If BoyutAyarla Then KaydetBoyut(Form, Key, Name)
                                             If YerAyarla Then KaydetYer(Form, Key, Name)
                                             If PencereDurumAyarla Then KaydetPencereDurum(Form, Key, Name)
                                         End Sub
        End Sub
        Friend Shared Sub Kaydet(Form As Form, Key As String, Name As String)
            'Maximize yada normal olanı hatırlıyor, minimize kaydetmiyor.
            If Form.MdiParent IsNot Nothing Then Exit Sub
            ' Size and location are written only in Normal state, so after closing maximized the
            ' last normal bounds stay stored and the form restores to them.
            If Form.WindowState = FormWindowState.Normal Then
                RegeditIslemleri.OpsiyonelStrOrtak(Name & "Size", Key) = Form.ClientSize.Width & ", " & Form.ClientSize.Height
                RegeditIslemleri.OpsiyonelStrOrtak(Name & "Location", Key) = Form.Location.X & ", " & Form.Location.Y
            End If
            ' Minimized is stored as Normal, matching PencereDurum, which would ignore it anyway.
            RegeditIslemleri.OpsiyonelIntOrtak(Name & "WindowState", Key) = CInt(IIf(Form.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Form.WindowState))
        End Sub
        ''' <summary>
        ''' Unlike Kaydet, these save helpers do not skip forms with an MdiParent.
        ''' </summary>
        Private Shared Sub KaydetBoyut(Form As Form, Key As String, Name As String)
            If Form.WindowState = FormWindowState.Normal Then
                RegeditIslemleri.OpsiyonelStrOrtak(Name & "Size", Key) = Form.ClientSize.Width & ", " & Form.ClientSize.Height
            End If
        End Sub
        Private Shared Sub KaydetYer(Form As Form, Key As String, Name As String)
            If Form.WindowState = FormWindowState.Normal Then
                RegeditIslemleri.OpsiyonelStrOrtak(Name & "Location", Key) = Form.Location.X & ", " & Form.Location.Y
            End If
        End Sub
        Private Shared Sub KaydetPencereDurum(Form As Form, Key As String, Name As String)
            RegeditIslemleri.OpsiyonelIntOrtak(Name & "WindowState", Key) = CInt(IIf(Form.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Form.WindowState))
        End Sub
    End Class
End Module
