' Describes one company entry with name, year, period and carry-over fields, and finds a company's
' year by name in the SirketListe collection.
Partial Public Module Genel
    Public Class SirketListeClass
        Public Property SirketKodu As String
        Public Property SirketAdi As String
        Public Property SirketYili As Integer
        Public Property DevirSirket As String
        Public Property DonemKodu As String
        Public Property DonemBaslangic As DateTime
        Public Property DonemBitis As DateTime

        Public Sub New(_SirketAdi As String, _SirketYili As Integer)
            SirketAdi = _SirketAdi
            SirketYili = _SirketYili
        End Sub

        ''' <summary>
        ''' Linear search that returns the year of the first entry whose name equals SirketAdi, or 0
        ''' when none does.
        ''' </summary>
        Public Shared Function SirketYiliBul(ByVal SirketAdi As String) As Integer
            For a As Integer = 0 To SirketListe.Count - 1
                If SirketListe(a).SirketAdi = SirketAdi Then
                    Return SirketListe(a).SirketYili
                End If
            Next

            Return 0
        End Function

        ''' <summary>
        ''' Lists and combo boxes that call ToString show the company name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return SirketAdi
        End Function
    End Class
End Module
