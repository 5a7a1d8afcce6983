' Builds XML into an in-memory stream and reads XML back by scanning to a named element. On the
' writing side, the XmlTextWriter and MemoryStream are created lazily on first use and shared by
' every method. Baslat opens the root; YeniElement, ParametreEkle, DegerEkle and ElementKapat
' build the content; Bitir closes an element and flushes; then ToXml or Aktar read the stream from
' its start. XmlOku loads a string, stops at the first element with the given name, and its Read
' reports False at that element's end.
Imports System.Text
Imports System.Xml

Partial Public Module Genel
    ''' <summary>
    ''' Xml oluşturma işlemleri için kullanılabilir. End işlemleri otomatik yapılır ve fonksiyonların sırasına dikkat edilmesi gerekmez
    ''' MemoryStream oluşturuyoruz. Bu memorystream içerisine xmli yazıyoruz. Ardından bu memorystream'i backup'a alıyoruz. Stream'leri arka planda memorystream'de yaptığı için sorun olmuyor.
    ''' </summary>
    Public Class XmlIslemleri
        Implements IDisposable

        Private _Xml As XmlTextWriter = Nothing
        Private _MemoryStream As IO.MemoryStream

        Public Property Xml As XmlTextWriter
            Get
                ' The writer binds to MemoryStream and Encode at first access, so any other Encode
                ' must be set before any writing method is called.
                If _Xml Is Nothing Then
                    _Xml = New XmlTextWriter(MemoryStream, Encode)
                    _Xml.Formatting = System.Xml.Formatting.Indented
                End If
                Return _Xml
            End Get
            Set(value As XmlTextWriter)
                _Xml = value
            End Set
        End Property

        Public Property MemoryStream As IO.MemoryStream
            Get
                If _MemoryStream Is Nothing Then
                    _MemoryStream = New IO.MemoryStream()
                End If
                Return _MemoryStream
            End Get
            Set(value As IO.MemoryStream)
                _MemoryStream = value
            End Set
        End Property

        Public Property Encode As Encoding = Encoding.UTF8

        Public Sub New()
            AyarlarModulu.Ayarlar.AyarKontrol()
        End Sub

        Public Sub Baslat(ByVal Isim As String)
            ' Null, empty or whitespace names fall back to "TorriFen".
            If (String.IsNullOrEmpty(Trim(Isim))) Then Isim = "TorriFen"

            ' No WriteStartDocument is issued, so the output has no XML declaration.
            Xml.WriteStartElement(Isim)
        End Sub

        Public Sub YeniElement(ByVal ElementAdi As String)
            Xml.WriteStartElement(ElementAdi)
        End Sub

        Public Sub DegerEkle(ByVal Deger As String)
            Xml.WriteString(Deger)
        End Sub

        Public Sub ParametreEkle(ByVal ParamAdi As String, ByVal Deger As String)
            ' Attributes are only accepted right after Baslat or YeniElement, before any value or
            ' child; later the writer throws InvalidOperationException.
            Xml.WriteAttributeString(ParamAdi, Deger)
        End Sub

        Public Sub ElementKapat()
            Xml.WriteEndElement()
        End Sub

        Public Sub Bitir()
            ' Closes the innermost open element, which is the root only if each YeniElement was
            ' matched by ElementKapat. Flush moves buffered output into MemoryStream so ToXml and
            ' Aktar see it.
            Xml.WriteEndElement()
            Xml.Flush()
        End Sub

        Public Function ToXml() As String
            ' The reader is not closed, so the MemoryStream stays usable, and seeking to the start
            ' makes each call return the whole document.
            Dim sr As New IO.StreamReader(MemoryStream)

            MemoryStream.Seek(0, IO.SeekOrigin.Begin)
            Return sr.ReadToEnd
        End Function

        Public Function Aktar() As Boolean
            Dim Dial As New SaveFileDialog
            Dial.Filter = "Xml (*.xml) |*.xml;"

            ' Returns True only when a file was written; cancelling or an error returns False,
            ' with the error shown through NfBox.
            If Dial.ShowDialog = DialogResult.OK Then
                Try
                    Aktar(Dial.FileName)
                    Return True
                Catch ex As Exception
                    NfBox("Xml dosyası oluşturulurken bir hata oluştu !", ex.Message)
                    Return False
                End Try
            Else
                Return False
            End If
        End Function

        Public Sub Aktar(ByVal Yol As String)
            Dim sr As New IO.StreamReader(MemoryStream)

            MemoryStream.Seek(0, IO.SeekOrigin.Begin)

            ' False overwrites any existing file. Copying by ReadLine and WriteLine ends the file
            ' with a newline. Closing sr also closes MemoryStream, so ToXml and Aktar can't be
            ' used afterwards.
            Dim sw As New IO.StreamWriter(Yol, False)

            Do While Not sr.EndOfStream
                sw.WriteLine(sr.ReadLine)
            Loop

            sr.Close()
            sr.Dispose()
            sr = Nothing

            sw.Flush()
            sw.Close()
            sw.Dispose()
            sw = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The writer closes first, since closing it ends the open elements into MemoryStream;
            ' after Aktar that stream is already closed and the writer is only let go.
            If _Xml IsNot Nothing Then
                If _MemoryStream Is Nothing OrElse _MemoryStream.CanWrite Then _Xml.Close()
                _Xml = Nothing
            End If

            If _MemoryStream IsNot Nothing Then
                _MemoryStream.Close()
                _MemoryStream.Dispose()
                _MemoryStream = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Xml dosyasını okur.
        ''' </summary>
        Public Class XmlOku
            Private XmlDocument As New XmlDocument
            Public Reader As XmlNodeReader
            Private Element As String

            ''' <summary>
            ''' This constructor leaves Reader unset, so the reading members throw until it is
            ''' assigned.
            ''' </summary>
            Public Sub New()
                AyarlarModulu.Ayarlar.AyarKontrol()
            End Sub

            ''' <summary>
            ''' Xml ile çalışırken bu yapıcıyı kullanın. Bir xml elemente kadar geri dönmüş olursunuz.
            ''' </summary>
            Public Sub New(ByVal XmlStr As String, ByVal _Element As String)
                AyarlarModulu.Ayarlar.AyarKontrol()

                ' With no resolver, external DTDs and entities in XmlStr are not fetched.
                XmlDocument.XmlResolver = Nothing
                XmlDocument.Load(New IO.StringReader(XmlStr))
                Reader = New XmlNodeReader(XmlDocument)
                Element = _Element

                ' If no element named _Element exists, the reader ends at the document's end and
                ' later Read calls return False.
                Do While Reader.Read
                    If Reader.NodeType = XmlNodeType.Element AndAlso
                       Reader.Name = _Element Then
                        Exit Do
                    End If
                Loop
            End Sub

            Public Sub ElementOku(ByVal ElementAdi As String)
                ' ReadStartElement throws XmlException unless the current content is a start tag
                ' with this name.
                Reader.ReadStartElement(ElementAdi)
            End Sub

            Public ReadOnly Property GetName As String
                Get
                    Return Reader.Name
                End Get
            End Property

            Public ReadOnly Property GetValue As String
                Get
                    Return Reader.Value
                End Get
            End Property

            Public Function GetAtt(ByVal AttAdi As String) As String
                Return Reader.GetAttribute(AttAdi)
            End Function

            Public Function Read() As Boolean
                Dim Okundu As Boolean = Reader.Read

                ' Stops at any end tag named Element, so a nested element of the same name ends
                ' reading at its own end tag.
                If Reader.NodeType = XmlNodeType.EndElement AndAlso
                   Reader.Name = Element Then

                    Return False
                ElseIf Okundu = False Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Public Function Tip() As XmlNodeType
                Return Reader.NodeType
            End Function
        End Class
    End Class
End Module
