' Converts images between Bitmap objects, JPEG byte arrays and Base64 strings, and compares two
' bitmaps first by size and then by SHA-256 digests of their serialized bytes. ToByte and ToStr
' encode as quality-100 JPEG through GetEncoderInfo, and ByteToImage and StrToImage decode the
' results back, so a round trip yields a re-encoded image rather than the original bytes.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Drawing.Imaging

Public Class ImageIslem
    'Karşılaştırma-------------------------------------------------------------------------------------------
    Public Enum DonenSonuc
        Esit = 0
        PixelUyumsuz = 1
        BoyutUyumsuz = 2
    End Enum

    ''' <summary>
    ''' Differently sized images return BoyutUyumsuz without being serialized; otherwise a digest
    ''' mismatch gives PixelUyumsuz.
    ''' </summary>
    Public Shared Function Karsilastir(ByVal Imaj1 As Bitmap, ByVal Imaj2 As Bitmap) As DonenSonuc
        Dim Donen As DonenSonuc = DonenSonuc.Esit
        If Imaj1.Size <> Imaj2.Size Then
            Donen = DonenSonuc.BoyutUyumsuz
        Else
            Dim imgconverter As ImageConverter = New ImageConverter

            Dim bt1(0) As Byte
            ' The one-element array only supplies the target type; ConvertTo replaces it with the
            ' serialized image.
            bt1 = imgconverter.ConvertTo(Imaj1, bt1.GetType)
            Dim bt2(0) As Byte
            bt2 = imgconverter.ConvertTo(Imaj2, bt2.GetType)

            Dim comparer As SHA256Managed = New SHA256Managed

            Dim hash1 = comparer.ComputeHash(bt1)
            Dim hash2 = comparer.ComputeHash(bt2)

            ' Both digests are 32 bytes, so the loop compares them byte by byte and stops at the
            ' first difference.
            For c As Integer = 0 To hash1.Length - 1 Step 1
                If c < hash2.Length Then
                    If hash1(c) <> hash2(c) Then
                        Donen = DonenSonuc.PixelUyumsuz
                    End If
                Else
                    Exit For
                End If
                If Donen <> DonenSonuc.Esit Then Exit For
            Next
        End If
        Return Donen
    End Function

    'Dönüşüm------------------------------------------------------------------------------------------------------------------------
    Public Shared Function ToByte(ByVal Resim As Image) As Byte()
        ' Encoding a copy lets it be disposed at once without touching the caller's image.
        Dim YeniResim As New Bitmap(Resim)
        Dim ms As New MemoryStream
        Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
        myEncoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L)
        YeniResim.Save(ms, GetEncoderInfo("image/jpeg"), myEncoderParameters)
        YeniResim.Dispose()
        Dim Donen As Byte() = ms.ToArray
        ms.Close()
        ms.Dispose()
        ms = Nothing
        Return Donen
    End Function

    Public Shared Function ToStr(ByVal Resim As Image) As String
        Dim ms As New MemoryStream
        Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
        myEncoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L)
        Resim.Save(ms, GetEncoderInfo("image/jpeg"), myEncoderParameters)
        Return Convert.ToBase64String(ms.ToArray)
    End Function

    ''' <summary>
    ''' Returns the first installed encoder whose MIME type matches exactly, or Nothing.
    ''' </summary>
    Public Shared Function GetEncoderInfo(ByVal mimeType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim j As Integer
        Dim encoders As System.Drawing.Imaging.ImageCodecInfo()
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType = mimeType Then
                Return encoders(j)
            End If
        Next j
        Return Nothing
    End Function

    Public Shared Function ByteToImage(ByVal Img() As Byte) As Bitmap
        If Img Is Nothing Then Return Nothing
        Dim ms As New MemoryStream(Img, 0, Img.Length)
        ms.Write(Img, 0, Img.Length)
        ' An image read from a stream needs that stream while it lives, so it is copied into a new
        ' Bitmap before the stream is closed.
        Dim Gecici As Image = Bitmap.FromStream(ms)
        Dim YeniResim As New Bitmap(Gecici)
        Gecici.Dispose()
        ms.Close()
        ms.Dispose()
        ms = Nothing
        Return YeniResim
    End Function

    Public Shared Function StrToImage(ByVal Str As String) As Image
        ' The stream stays open here, which keeps it available to the returned image.
        Return Bitmap.FromStream(New MemoryStream(Convert.FromBase64String(Str)))
    End Function

End Class
