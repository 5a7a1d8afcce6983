Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Partial Public Module Genel
    Partial Public Class ClsSerialize

        ''' <summary>
        ''' Builds the serializer namespace set from the shared NameSpaceListe in insertion order,
        ''' using each stored Prefix with its Description as the namespace URI; an empty list gives
        ''' an empty set.
        ''' </summary>
        Private Function NameSpaceVer() As XmlSerializerNamespaces
            Dim Sonuc As New XmlSerializerNamespaces
            For i = 0 To NameSpaceListe.Count - 1
                Sonuc.Add(NameSpaceListe(i).Prefix, NameSpaceListe(i).Description)
            Next
            Return Sonuc
        End Function

        ''' <summary>
        ''' Entries stay in NameSpaceListe until NameSpaceTemizle clears them, so each call adds one
        ''' more prefix to later NameSpaceVer results.
        ''' </summary>
        Public Sub NameSpaceEkle(Prefix As String, Description As String)
            NameSpaceListe.Add(New ClsNameSpace() With {.Prefix = Prefix, .Description = Description})
        End Sub

        Public Sub NameSpaceTemizle()
            NameSpaceListe.Clear()
        End Sub

        ''' <summary>
        ''' The base StringWriter reports UTF-16, and XmlSerializer writes the reported encoding
        ''' into the XML declaration. This one reports Encode, UTF-8 unless another encoding is
        ''' given.
        ''' </summary>
        Private Class StringWriter
            Inherits System.IO.StringWriter

            Property Encode As Encoding = System.Text.Encoding.UTF8
            Sub New()
            End Sub
            ''' <summary>
            ''' The given encoding only changes what Encoding reports, and so the declared encoding;
            ''' the written text is still a .NET string.
            ''' </summary>
            Sub New(_Encode As Encoding)
                Encode = _Encode
            End Sub
            Public Overrides ReadOnly Property Encoding As Encoding
                Get
                    Return Encode
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Holds one prefix and URI pair; both default to empty strings rather than Nothing.
        ''' </summary>
        Private Class ClsNameSpace
            Property Prefix As String = String.Empty
            Property Description As String = String.Empty
        End Class

    End Class
End Module
