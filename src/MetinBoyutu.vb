' Measures text in pixels using the Graphics and Font given at construction. When MaxWidth is
' above zero, MeasureString wraps the text at that width, so Yukseklik grows with the number of
' wrapped lines.
Imports System.Drawing

Partial Public Module Genel
    Public Class MetinBoyutu
        Private Graphics As Graphics
        Private Font As Font
        Public Property MaxWidth As Integer = 0

        ''' <summary>
        ''' Font boyutunu sınıf özelliği olan yeni font olarak kullanır.
        ''' </summary>
        Public Sub New(_Graphics As Graphics, _Font As Font)
            AyarlarModulu.Ayarlar.AyarKontrol()
            Graphics = _Graphics
            Font = _Font
        End Sub

        Public Overridable Function Yukseklik(Metin As String) As Integer
            If MaxWidth > 0 Then
                ' CInt rounds the Single measurement to the nearest integer, with halves going to
                ' even.
                Return CInt(Graphics.MeasureString(Metin, Font, MaxWidth).Height)
            Else
                Return CInt(Graphics.MeasureString(Metin, Font).Height)
            End If
        End Function

        Public Overridable Function Genislik(Metin As String) As Integer
            If MaxWidth > 0 Then
                Return CInt(Graphics.MeasureString(Metin, Font, MaxWidth).Width)
            Else
                Return CInt(Graphics.MeasureString(Metin, Font).Width)
            End If
        End Function
    End Class
End Module
