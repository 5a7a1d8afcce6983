' Keeps a shared list of labelled timestamps and turns it into a timing report. Temizle empties
' the list, each Olcum call appends the current time with its label, and OlcumSonucu writes one
' line per entry with the milliseconds since the previous entry.
Partial Public Module Genel
    Public Class ClsSureOlcer

        Private Shared _ListeSure As New List(Of ClsOlcum)
        Private Shared Property ListeSure As List(Of ClsOlcum)
            Get
                Return _ListeSure
            End Get
            Set(value As List(Of ClsOlcum))
                _ListeSure = value
            End Set
        End Property


        Public Shared Sub Temizle()
            ListeSure.Clear()
        End Sub
        Public Shared Sub Olcum(Aciklama As String)
            ListeSure.Add(New ClsOlcum With {.Zaman = Date.Now, .Aciklama = Aciklama})
        End Sub
        Public Shared Function OlcumSonucu() As String

            Dim Sonuc As String = String.Empty
            Dim SonSure As Date = Nothing
            For i = 0 To ListeSure.Count - 1
                If String.IsNullOrEmpty(Sonuc) = False Then Sonuc &= vbCrLf
                Dim Ms As Integer
                ' SonSure starts as Date.MinValue, so only the first entry reports 0; entries at
                ' 10:00:00.000 and 10:00:00.250 give 0 and 250.
                If SonSure <> Nothing Then
                    Ms = CInt((ListeSure(i).Zaman - SonSure).TotalMilliseconds)
                Else
                    Ms = 0
                End If
                Sonuc &= "Zaman: " & String.Format("{0:HH:mm:ss:fff}", ListeSure(i).Zaman) & "  Süre: " & String.Format("{0:N0}", Ms) & "  Açıklama: " & ListeSure(i).Aciklama
                SonSure = ListeSure(i).Zaman
            Next

            Return Sonuc
        End Function
        Private Class ClsOlcum
            Property Zaman As Date = Nothing
            Property Aciklama As String = String.Empty
        End Class
    End Class
End Module
