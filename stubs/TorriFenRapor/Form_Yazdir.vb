' Stand-in for the report module's Form_Yazdir (design printing): keeps the values dizaynBasim sets; Yazdir and Onizle render nothing.
Public Class Form_Yazdir

    Public Class BaglantiBilgisi
        Public Property SQLVeriTabani As String
        Public Property SQLManuel As Boolean
    End Class

    Public Property DLLAdi As String
    Public Property ClassAdi As String
    Public Property RaporAdi As String
    Public Property YaziciAdi As String
    Public Property Baglanti As New BaglantiBilgisi
    Public Property Datatable As DataTable
    Public Property OzelKod As String
    Public Property DizaynYokUyariVer As Boolean = True
    Public Property KopyaSayisi As Integer = 1
    Public Property OnizlemeYap As Boolean
    Public Property DialogGoster As Boolean
    Public Property SSGoster As Boolean
    Public Property WaitCursorGoster As Boolean

    ' The report parameters as AddParam gave them.
    Public ReadOnly Property Parametreler As New Dictionary(Of String, Object)

    Public Sub ClearParam()
        Parametreler.Clear()
    End Sub

    Public Sub AddParam(Adi As String, Deger As Object)
        Parametreler(Adi) = Deger
    End Sub

    Public Sub Yazdir()
    End Sub

    Public Sub Onizle()
    End Sub

End Class
