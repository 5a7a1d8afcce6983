' Gives small file helpers (existence, an in-use probe, extension, readable size) and two
' compression routes. DizinZiple walks a folder and writes every file into one GZip stream as a
' record: name length, UTF-16 name characters, data length, then the data. DosyaAyikla reads those
' records back in the same order until the stream runs out, recreating each file under a target
' folder and refusing paths that leave it. Dosya instead gzips or ungzips a single file beside its
' source and returns any error rather than throwing.
Imports System.IO

Partial Public Module Genel
    ''' <summary>
    ''' Klasörler ve Dosyalar ile ilgili işlemler için kullanılır.
    ''' </summary>
    Public Class Dosya
        ''' <summary>
        ''' Dosya açılmışsa true değeri verir.
        ''' </summary>
        ''' <param name="DosyaYolu">Dosya yolu gönderilmelidir</param>
        Public Shared Function KullaniliyorMu(ByVal DosyaYolu As String) As Boolean
            Dim stream As FileStream

            Try
                ' Opening ReadWrite with FileShare.None fails with IOException while any other
                ' handle is open, so success means the file is free. A missing file raises
                ' FileNotFoundException, which is an IOException, so it also gives True. Errors
                ' outside IOException, such as access denial, propagate.
                stream = New FileStream(DosyaYolu, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                stream.Flush()
                stream.Close()
                stream.Dispose()
                Return False
            Catch ex As IOException
                Return True
            End Try
        End Function

        Public Shared Function VarMi(ByVal DOSYA As String) As Boolean
            If System.IO.File.Exists(DOSYA) Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Shared Function UzantiBul(ByVal DOSYA As String) As String
            Try
                ' Extension includes the leading dot, for example ".txt", and is empty when the
                ' name has none; any exception, such as an invalid path, yields Nothing.
                Return My.Computer.FileSystem.GetFileInfo(DOSYA).Extension
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Verilen dosya boyutu değerine göre okunabilir değeri verir.
        ''' </summary>
        ''' <param name="Length">Dosya uzunluğunu gönderiniz.</param>
        Public Shared Function BoyutuHesapla(ByVal Length As Long) As String
            ' Divides by 1024 until the value is below 1024 or TB is reached. 1,500,000 gives
            ' 1464.8 KB, then 1.43 MB, rounded to 1.4 and shown as "1.40 MB", since N2 always
            ' prints two decimals. 2^50 bytes stops at TB as 1024 with two decimals, and negative
            ' sizes skip the loop and stay in B.
            Dim boyut As Double = Length
            Dim hangiBirim As String = "B"

            While (boyut >= 1024)
                boyut = boyut / 1024

                Select Case hangiBirim
                    Case "B"
                        hangiBirim = "KB"
                    Case "KB"
                        hangiBirim = "MB"
                    Case "MB"
                        hangiBirim = "GB"
                    Case "GB"
                        hangiBirim = "TB"
                        Exit While
                End Select
            End While

            Return Math.Round(boyut, 1).ToString("N2") & " " & hangiBirim
        End Function

        Public Class Zip
            Public Shared Sub DizinZiple(ByVal Dizin As String, ByVal KayitYolu As String)
                AyarlarModulu.Ayarlar.AyarKontrol()

                ' An empty Dizin throws on the index below. A folder with no files still produces
                ' an archive, which DosyaAyikla reads as having no records.
                Dim Dosyalar As String() = IO.Directory.GetFiles(Dizin, "*.*", IO.SearchOption.AllDirectories)
                ' Length to cut from each full path to get the relative name: "C:\a" gives 5, so
                ' "C:\a\b\c.txt" becomes "b\c.txt". With a trailing separator the length itself is
                ' used.
                Dim RootPathLength As Integer = If(Dizin(Dizin.Length - 1) = IO.Path.DirectorySeparatorChar,
                    Dizin.Length,
                    Dizin.Length + 1)

                ' FileMode.Create replaces any existing archive; the inner Using disposes the GZip
                ' stream first, so its final block is written before the file closes.
                Using f As New IO.FileStream(KayitYolu, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                    Using z As New IO.Compression.GZipStream(f, IO.Compression.CompressionMode.Compress)
                        For Each sFilename As String In Dosyalar
                            DosyaZiple(Dizin, sFilename.Substring(RootPathLength), z)
                        Next
                    End Using
                End Using
            End Sub

            ''' <summary>
            ''' Writes one record: a 4-byte Int32 character count, 2 bytes per character (7 and 14
            ''' bytes for "b\c.txt"), a 4-byte Int32 byte count, then the whole file read into
            ''' memory. BitConverter uses the machine's byte order, and DosyaAyikla must read the
            ''' fields in exactly this sequence.
            ''' </summary>
            Private Shared Sub DosyaZiple(ByVal Dizin As String, ByVal DosyaAdi As String, ByVal ZipStream As IO.Compression.GZipStream)
                AyarlarModulu.Ayarlar.AyarKontrol()

                Dim chars As Char() = DosyaAdi.ToCharArray

                ZipStream.Write(BitConverter.GetBytes(chars.Length), 0, 4)
                For Each c As Char In chars
                    ZipStream.Write(BitConverter.GetBytes(c), 0, 2)
                Next

                Dim uncompressedData As Byte() = IO.File.ReadAllBytes(Path.Combine(Dizin, DosyaAdi))

                ZipStream.Write(BitConverter.GetBytes(uncompressedData.Length), 0, 4)
                ZipStream.Write(uncompressedData, 0, uncompressedData.Length)
            End Sub

            Public Shared Sub DosyaAyikla(ByVal DosyaYolu As String, sDir As String)
                AyarlarModulu.Ayarlar.AyarKontrol()

                Using fs As New IO.FileStream(DosyaYolu, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                    Using z As New IO.Compression.GZipStream(fs, IO.Compression.CompressionMode.Decompress, True)
                        ' Each call extracts one record; the loop ends when a record header can't
                        ' be fully read.
                        Do While DosyaAyikla(sDir, z)
                        Loop
                    End Using
                End Using
            End Sub

            Private Shared Function DosyaAyikla(ByVal Dizin As String, ByVal ZipStream As IO.Compression.GZipStream) As Boolean
                AyarlarModulu.Ayarlar.AyarKontrol()

                Dim lenBytes(3) As Byte

                Dim length As Integer
                Dim filename As String
                Dim sb As New Text.StringBuilder
                Dim uncompressedData As Byte()
                Dim ustDizin As String

                ' Only this first read decides the end of the archive: fewer than 4 bytes left
                ' means no further record.
                If TamOku(ZipStream, lenBytes, 4) < 4 Then Return False

                length = BitConverter.ToInt32(lenBytes, 0)

                ReDim lenBytes(1)

                For i As Integer = 0 To length - 1
                    TamOku(ZipStream, lenBytes, 2)
                    sb.Append(BitConverter.ToChar(lenBytes, 0))
                Next

                filename = sb.ToString()

                ReDim lenBytes(3)
                TamOku(ZipStream, lenBytes, 4)
                length = BitConverter.ToInt32(lenBytes, 0)

                ' A zero length gives an upper bound of -1, which is an empty array, so empty
                ' files extract as empty files.
                ReDim uncompressedData(length - 1)
                TamOku(ZipStream, uncompressedData, length)

                ' A null or empty Dizin extracts into the current working folder; otherwise the
                ' folder is made absolute.
                Dim anaDizin As String = If(String.IsNullOrEmpty(Dizin), Directory.GetCurrentDirectory(), Path.GetFullPath(Dizin))
                ' The trailing separator makes the prefix test below match whole folder names;
                ' without it, target "C:\out" would accept "C:\outside\x".
                If Not anaDizin.EndsWith(Path.DirectorySeparatorChar.ToString()) Then anaDizin &= Path.DirectorySeparatorChar

                ' GetFullPath resolves "..", so "..\x.txt" under "C:\out\" becomes "C:\x.txt" and
                ' is rejected. A rooted name makes Path.Combine ignore anaDizin and is rejected
                ' the same way.
                Dim sPath As String = Path.GetFullPath(Path.Combine(anaDizin, filename))
                If Not sPath.StartsWith(anaDizin, StringComparison.OrdinalIgnoreCase) Then
                    Throw New Exception("Arşivdeki dosya yolu hedef klasörün dışını gösteriyor !")
                End If

                ustDizin = Path.GetDirectoryName(sPath)
                If Not Directory.Exists(ustDizin) Then
                    Directory.CreateDirectory(ustDizin)
                End If

                Using f As New IO.FileStream(sPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                    f.Write(uncompressedData, 0, length)
                End Using

                Return True
            End Function

            ''' <summary>
            ''' Reads until Adet bytes are in or the stream ends, since the decompressing stream may
            ''' return fewer bytes than asked at its buffer boundaries. Returns the count read.
            ''' </summary>
            Private Shared Function TamOku(ByVal ZipStream As IO.Compression.GZipStream, ByVal Tampon As Byte(), ByVal Adet As Integer) As Integer
                Dim okunan As Integer = 0
                Do While okunan < Adet
                    Dim Gelen As Integer = ZipStream.Read(Tampon, okunan, Adet - okunan)
                    ' Zero from Read means end of stream, so the caller gets a count below Adet.
                    If Gelen = 0 Then Exit Do
                    okunan += Gelen
                Loop
                Return okunan
            End Function

            ''' <summary>
            ''' Returns Nothing on success and the exception on failure, including a new one for a
            ''' missing file. The output sits beside the source with its extension swapped:
            ''' "rapor.txt" becomes "rapor.zip" when compressing, and "rapor.zip" becomes
            ''' "rapor.bak" when decompressing. This is plain single-file GZip, not DizinZiple's
            ''' record layout.
            ''' </summary>
            Public Shared Function Dosya(ByVal DosyaYolu As String, ByVal Tip As TipEnum) As Exception
                AyarlarModulu.Ayarlar.AyarKontrol()

                If Not File.Exists(DosyaYolu) Then
                    Return New Exception("Dosya bulunamadı !")
                Else
                    Try
                        Dim dosyaBilgi As New FileInfo(DosyaYolu)
                        Dim DosyaAdi As String = dosyaBilgi.Name

                        If Tip = TipEnum.Sikistir Then
                            DosyaAdi = Path.ChangeExtension(DosyaAdi, "zip")
                        Else
                            DosyaAdi = Path.ChangeExtension(DosyaAdi, "bak")
                        End If

                        Using sourceStream As New FileStream(DosyaYolu, FileMode.Open, FileAccess.Read, FileShare.Read)
                            Using destinationStream As New FileStream(Path.Combine(dosyaBilgi.Directory.FullName, DosyaAdi), FileMode.Create, FileAccess.Write)
                                If Tip = TipEnum.Sikistir Then
                                    ' Disposing the GZip stream inside the destination's Using
                                    ' writes its last block before the file closes; leaveOpen True
                                    ' keeps it from closing destinationStream itself.
                                    Using compressedStream As New IO.Compression.GZipStream(destinationStream, IO.Compression.CompressionMode.Compress, True)
                                        sourceStream.CopyTo(compressedStream)
                                    End Using
                                Else
                                    Using decompressedStream As New IO.Compression.GZipStream(sourceStream, IO.Compression.CompressionMode.Decompress, True)
                                        decompressedStream.CopyTo(destinationStream)
                                    End Using
                                End If
                            End Using
                        End Using

                        Return Nothing
                    Catch ex As Exception
                        Return ex
                    End Try
                End If
            End Function

            Public Enum TipEnum As Integer
                Sikistir
                Ayikla
            End Enum
        End Class
    End Class
End Module
