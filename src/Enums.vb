''' <summary>
''' Holds the program's shared enumerations. EntegrasyonTipi has explicit, non-consecutive codes
''' that are not declared in numeric order, leaving 2 and 6 unused, and Entegrasyon treats -1 as
''' "use the stored type". The other enumerations number their members from zero in declaration
''' order.
''' </summary>
Public Class Enums
    Public Enum EntegrasyonTipi As Integer
        Yok = 0
        Netsis = 1
        TorriFenERP = 3
        Trade = 8
        Mikro = 4
        Eta = 5
        Logo = 7
    End Enum

    Public Enum KarakterAlSil As Integer
        Bastan
        Sondan
    End Enum

    Public Enum GrafikTipi As Integer
        Pasta
        Cizgi
        Sutun
        Alan
    End Enum

    Public Enum Aktar As Integer
        Pdf
        Excel
        Word
    End Enum

    Public Enum DLLTipi As Integer
        Rapor
        Modul
    End Enum

    Public Enum YetkiTipi As Integer
        Goruntuleme
        YeniKayit
        Duzeltme
        Silme
    End Enum

    Public Enum SureCevirIslemEnum As Integer
        Saat
        Dakika
        Saniye
    End Enum

    Public Enum ParaBirimleri As Integer
        Dolar
        Euro
        TurkLirasi
    End Enum

    Public Enum RehberDataTuru As Integer
        Sql
        Datatable
    End Enum
End Class
