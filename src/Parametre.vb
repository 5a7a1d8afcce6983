' Keeps application settings as columns of one table (PARAMETRELER by default) in SQL Server and
' reads them from its first row. A single setting is read with DegerOku and written with DegerYaz,
' using FieldName and VeriTipi. Several settings are handled together: fill AlanListesi with Add,
' then call DegerOkuListe or DegerYazListe, with ListeOku and ListeYaz reading and changing values
' in memory between those calls. A write first adds the missing column, or creates the table, and
' then updates the existing rows or inserts one, all in one transaction. DegerCevir turns each
' value into SQL literal text for those statements.
Imports System.Data
Imports System.Data.SqlClient

Public Class Parametre
    ''' <summary>
    ''' PARAMETRELER tablosu adı
    ''' </summary>
    Public Property TabloAdi As String = "PARAMETRELER"

    ''' <summary>
    ''' Parameter Alan Adı
    ''' </summary>
    Public Property FieldName As String

    ''' <summary>
    ''' Parametre Değeri için kullanılacak Değer Tipi
    ''' </summary>
    Public Property VeriTipi As String

    ''' <summary>
    ''' Fields used by the list methods, in the order they were added. Add does not check for
    ''' duplicate names, so ListeOku and ListeYaz act on the first entry whose AlanAdi matches.
    ''' </summary>
    Public AlanListesi As New List(Of AlanListeClass)

    Sub New()
        Ayarlar.AyarKontrol()
    End Sub

    ''' <summary>
    ''' VeriTipi defaults to NVARCHAR(50). It is the column type used when DegerYaz has to add the
    ''' column or create the table, and it decides how DegerCevir formats the value.
    ''' </summary>
    Sub New(_FieldName As String, Optional _VeriTipi As String = "NVARCHAR(50)")
        Ayarlar.AyarKontrol()
        Me.FieldName = _FieldName
        Me.VeriTipi = _VeriTipi
    End Sub


    ''' <summary>
    ''' Selects every listed column and copies the first row's values into each entry's Deger.
    ''' Returns False, leaving the values unchanged, when the list is empty or the query gives
    ''' Nothing or no rows.
    ''' </summary>
    Public Function DegerOkuListe() As Boolean
        If AlanListesi.Count <= 0 Then Return False

        Dim sorgu As String = ""

        sorgu = "SELECT "
        For i As Integer = 0 To AlanListesi.Count - 1
            If i > 0 Then sorgu &= ", "
            sorgu &= AlanListesi(i).AlanAdi
        Next

        sorgu &= " FROM " & TabloAdi

        Dim _dt As DataTable = Sql.Sql_Tablo(sorgu)

        If _dt Is Nothing OrElse _dt.Rows.Count = 0 Then Return False


        For I As Integer = 0 To AlanListesi.Count - 1
            Dim _degeralma As String = Sql.NULA(_dt, 0, AlanListesi(I).AlanAdi)
            ' A value judged empty sets Deger to Nothing rather than zero or an empty string, so
            ' ListeOku returns Nothing for it.
            If DevExpressFonksiyonlari.GridDegerBosMu(_degeralma) Then
                AlanListesi(I).Deger = Nothing

            Else
                ' Only the leading characters of the type are compared, so DECIMAL(18,2) counts as
                ' numeric and is read through Sql.NULD; every other type is read as text. Unlike
                ' DegerCevir, the type text is compared as written, without upper-casing.
                If Genel.KarakterAl(AlanListesi(I).VeriTipi, 7, Enums.KarakterAlSil.Bastan) = "DECIMAL" Or Genel.KarakterAl(AlanListesi(I).VeriTipi, 3, Enums.KarakterAlSil.Bastan) = "INT" Then
                    AlanListesi(I).Deger = Sql.NULD(_dt, 0, AlanListesi(I).AlanAdi)

                Else

                    AlanListesi(I).Deger = Sql.NULA(_dt, 0, AlanListesi(I).AlanAdi)

                End If

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Returns the first matching entry's value, or Nothing when no entry has that name, so the
    ''' caller cannot tell a missing name from a null value.
    ''' </summary>
    Public Function ListeOku(AlanAdi As String) As Object

        For I As Integer = 0 To AlanListesi.Count - 1
            If AlanAdi = AlanListesi(I).AlanAdi Then
                Return AlanListesi(I).Deger
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Changes only the in-memory value, which reaches the database when DegerYazListe runs.
    ''' Returns False when no entry has that name, and does not add one.
    ''' </summary>
    Public Function ListeYaz(AlanAdi As String, Deger As Object) As Boolean

        For I As Integer = 0 To AlanListesi.Count - 1
            If AlanAdi = AlanListesi(I).AlanAdi Then
                AlanListesi(I).Deger = Deger
                Return True
            End If
        Next

        Return False

    End Function


    Sub Add(AlanAdi As String, VeriTipi As String, Optional Deger As Object = Nothing)
        AlanListesi.Add(New AlanListeClass(AlanAdi, VeriTipi, Deger))
    End Sub


    ''' <summary>
    ''' Reads FieldName from the first row only. Returns Nothing when there are no rows or the value
    ''' is DBNull or empty; otherwise it returns the raw column value.
    ''' </summary>
    Public Function DegerOku() As Object
        Dim dt As DataTable = Sql.Sql_Tablo("SELECT " & FieldName & " FROM " & TabloAdi)

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing

        If dt.Rows(0)(FieldName) Is Nothing OrElse dt.Rows(0)(FieldName) Is DBNull.Value OrElse String.IsNullOrEmpty(dt.Rows(0)(FieldName)) Then Return Nothing

        Return (dt.Rows(0)(FieldName))
    End Function

    ''' <summary>
    ''' Writes every listed field in two batches on one transaction: a schema batch, then a value
    ''' batch. Returns False for an empty list, or when either batch fails after a rollback, so no
    ''' column or row change is kept.
    ''' </summary>
    Public Function DegerYazListe() As Boolean

        If AlanListesi.Count <= 0 Then Return False

        Dim sorgu As String = Nothing

        For I As Integer = 0 To AlanListesi.Count - 1
            ' One block per field. A missing column is added when the table exists; otherwise the
            ' table is created with an ID identity column and this field. Because the blocks run
            ' in order, a table created by an earlier block sends later blocks to the ALTER
            ' branch.
            sorgu &= "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME =  " & Sql.SqlGuvenlikStr(TabloAdi) & " AND COLUMN_NAME = " & Sql.SqlGuvenlikStr(AlanListesi(I).AlanAdi) & ")" & vbNewLine & _
                        "BEGIN" & vbNewLine & _
                            vbTab & "IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(TabloAdi) & ")" & vbNewLine &
                            vbTab & "BEGIN" & vbNewLine
            sorgu &= "ALTER TABLE " & TabloAdi & " ADD " & AlanListesi(I).AlanAdi & " " & AlanListesi(I).VeriTipi & " NULL"
            sorgu &= vbTab & "END ELSE BEGIN" & vbNewLine

            sorgu &= "CREATE TABLE [dbo].[" & TabloAdi & "] (" & vbNewLine &
                                "         [ID]                 INT            IDENTITY (1, 1) NOT NULL," & vbNewLine &
                                "         [" & AlanListesi(I).AlanAdi & "]          " & AlanListesi(I).VeriTipi & "  NULL)" & vbNewLine &
                    vbTab & "END" & vbNewLine &
            "END" & vbNewLine
        Next


        Dim _Sql As New Sql.SqlIslemleri(Nothing, Nothing, Nothing, Nothing, True)

        _Sql.TransactionBaslat()

        If _Sql.Sql_Kos(sorgu) = False Then
            _Sql.TransactionGeriAl()
            _Sql.Close()
            _Sql.Dispose()
            _Sql = Nothing
            Return False
        End If

        sorgu = Nothing


        ' If the table has any row, every row gets all the listed values; otherwise one row is
        ' inserted with them. For example, fields A INT = 5 and B NVARCHAR(50) = Nothing give SET
        ' A = 5, B = NULL.
        sorgu &= "IF EXISTS(SELECT * FROM " & TabloAdi & ")"
        sorgu &= " BEGIN"
        sorgu &= " UPDATE " & TabloAdi & " SET "
        For i As Integer = 0 To AlanListesi.Count - 1

            If i > 0 Then sorgu &= ", "
            sorgu &= AlanListesi(i).AlanAdi & " = " & DegerCevir(AlanListesi(i).Deger, AlanListesi(i).VeriTipi)
        Next
        sorgu &= vbNewLine
        sorgu &= " END ELSE BEGIN"
        sorgu &= vbTab & "INSERT INTO " & TabloAdi & " ("
        For i As Integer = 0 To AlanListesi.Count - 1
            If i > 0 Then sorgu &= ", "
            sorgu &= AlanListesi(i).AlanAdi
        Next
        sorgu &= ") VALUES ("

        For i As Integer = 0 To AlanListesi.Count - 1
            If i > 0 Then sorgu &= ", "
            sorgu &= DegerCevir(AlanListesi(i).Deger, AlanListesi(i).VeriTipi)
        Next

        sorgu &= ")" & vbNewLine & "END"
        ' The schema changes from the first batch are committed only here, together with the
        ' values.
        If _Sql.Sql_Kos(sorgu) Then
            _Sql.TransactionBitir()
            _Sql.Close()
            _Sql.Dispose()
            _Sql = Nothing
        Else
            _Sql.TransactionGeriAl()
            _Sql.Close()
            _Sql.Dispose()
            _Sql = Nothing
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Same two-step write as DegerYazListe, for FieldName alone. For example, FieldName KDV with
    ''' the default type on a database without the table creates PARAMETRELER with ID and KDV
    ''' NVARCHAR(50) NULL, then inserts one row holding the value.
    ''' </summary>
    Public Function DegerYaz(Deger As Object) As Boolean

        Dim sorgu As String = Nothing

        sorgu &= "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME =  " & Sql.SqlGuvenlikStr(TabloAdi) & " AND COLUMN_NAME = " & Sql.SqlGuvenlikStr(FieldName) & ")" & vbNewLine & _
                        "BEGIN" & vbNewLine & _
                            vbTab & "IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(TabloAdi) & ")" & vbNewLine &
                            vbTab & "BEGIN" & vbNewLine
        sorgu &= "ALTER TABLE " & TabloAdi & " ADD " & FieldName & " " & VeriTipi & " NULL"
        sorgu &= vbTab & "END ELSE BEGIN" & vbNewLine

        sorgu &= "CREATE TABLE [dbo].[" & TabloAdi & "] (" & vbNewLine &
                            "         [ID]                 INT            IDENTITY (1, 1) NOT NULL," & vbNewLine &
                            "         [" & FieldName & "]          " & VeriTipi & "  NULL)" & vbNewLine &
                    vbTab & "END" & vbNewLine &
            "END" & vbNewLine

        Dim _Sql As New Sql.SqlIslemleri(Nothing, Nothing, Nothing, Nothing, True)

        _Sql.TransactionBaslat()

        If _Sql.Sql_Kos(sorgu) = False Then
            _Sql.TransactionGeriAl()
            _Sql.Close()
            _Sql.Dispose()
            _Sql = Nothing
            Return False
        End If

        sorgu = Nothing


        ' The UPDATE has no WHERE clause, so every existing row receives the value.
        sorgu &= "IF EXISTS(SELECT * FROM " & TabloAdi & ")"
        sorgu &= "BEGIN"
        sorgu &= vbTab & "UPDATE " & TabloAdi & " SET " & FieldName & " = " & DegerCevir(Deger, VeriTipi) & vbNewLine
        sorgu &= "END ELSE BEGIN"
        sorgu &= vbTab & "INSERT INTO " & TabloAdi & " (" & FieldName & ") VALUES(" & DegerCevir(Deger, VeriTipi) & ")" & vbNewLine
        sorgu &= "END"

        If _Sql.Sql_Kos(sorgu) Then
            _Sql.TransactionBitir()
            _Sql.Close()
            _Sql.Dispose()
            _Sql = Nothing
        Else
            _Sql.TransactionGeriAl()
            _Sql.Close()
            _Sql.Dispose()
            _Sql = Nothing
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the SQL literal text that is put straight into the statement. Nothing, DBNull and ""
    ''' give NULL. DATETIME (or DATE), INT or DECIMAL values that fail to parse also give NULL. The
    ''' type is matched in capitals. For any other type (BIT, FLOAT, BIGINT, ...) a number is written
    ''' in invariant form and anything else as a string literal that SQL Server converts.
    ''' </summary>
    Private Function DegerCevir(Deger As Object, VeriTipi As String) As String
        If Deger Is Nothing OrElse Deger Is DBNull.Value OrElse String.IsNullOrEmpty(Deger) Then
            Return "NULL"
        End If
        VeriTipi = VeriTipi.ToUpperInvariant()
        If VeriTipi = "DATETIME" OrElse VeriTipi = "DATE" Then
            Dim _cevirilecek As String = Deger
            Dim _tarihdeger As Date = Date.Now
            If Date.TryParse(_cevirilecek, _tarihdeger) Then
                ' Style 104 reads day.month.year text, so the text CDate gives in the current
                ' culture has to follow that order.
                Return "CONVERT(DATETIME, '" & CDate(Deger) & "', 104)"
            Else
                Return "NULL"
            End If
        ElseIf VeriTipi = "INT" Then
            Dim _cevirilecek As String = Deger
            Dim _dg As Integer = 0
            If Integer.TryParse(_cevirilecek, _dg) Then
                ' The Integer comes back through the String result as plain digits, so "42" is
                ' written as 42 without quotes.
                Return CInt(Deger)
            Else
                Return "NULL"
            End If
        ElseIf Genel.KarakterAl(VeriTipi, 7, Enums.KarakterAlSil.Bastan) = "DECIMAL" Then
            Dim _cevirilecek As String = Deger
            Dim _dg As Double = 0
            ' Parsing uses the current culture, and the comma is then swapped for a dot. Under a
            ' comma-decimal culture, "3,75" parses to 3.75, prints as 3,75 and is written as 3.75.
            If Double.TryParse(_cevirilecek, _dg) Then
                _dg = CDbl(Deger)
                Return _dg.ToString.Replace(",", ".")
            Else
                Return "NULL"
            End If
        ElseIf Genel.KarakterAl(VeriTipi, 7, Enums.KarakterAlSil.Bastan) = "VARCHAR" OrElse Genel.KarakterAl(VeriTipi, 8, Enums.KarakterAlSil.Bastan) = "NVARCHAR" OrElse Genel.KarakterAl(VeriTipi, 4, Enums.KarakterAlSil.Bastan) = "CHAR" OrElse Genel.KarakterAl(VeriTipi, 5, Enums.KarakterAlSil.Bastan) = "NCHAR" Then
            Return Sql.SqlGuvenlikStr(Deger.ToString)
        End If

        ' Numbers of other types are written in invariant form whatever the current culture, so a
        ' Double 1.5 gives 1.5.
        If IsNumeric(Deger) Then Return CDec(Deger).ToString(Globalization.CultureInfo.InvariantCulture)
        Return Sql.SqlGuvenlikStr(Convert.ToString(Deger, Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' One field of the list: its column name, the SQL type used both to create the column and to
    ''' format the value, and the value that was read or will be written.
    ''' </summary>
    Public Class AlanListeClass
        Public Property AlanAdi As String
        Public Property VeriTipi As String

        Private _Deger As Object
        Public Property Deger As Object
            Get
                Return _Deger
            End Get
            Set(value As Object)
                _Deger = value
            End Set
        End Property

        Sub New(_AlanAdi As String, _VeriTipi As String, _Deger As Object)
            Me.AlanAdi = _AlanAdi
            Me.VeriTipi = _VeriTipi
            Me.Deger = _Deger
        End Sub
    End Class

End Class
