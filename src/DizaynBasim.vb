' Wraps a report object loaded at run time from TorriFenRapor.dll so callers can print or preview
' a design without referencing that assembly. Settings and parameters are first staged on
' dizaynBasim's own properties. They are copied onto the loaded object only when yazdir or onizle
' runs. That object is held in the untyped dll property, so every member used on it is resolved at
' run time.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPivotGrid.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraEditors.Controls

Partial Public Module Genel


    ''' <summary>
    ''' A caller sets properties and parameters, then calls yazdir or onizle, which load the DLL on
    ''' first use.
    ''' </summary>
    Public Class dizaynBasim
        Implements IDisposable

#Region "Tanımlamalar"

        ''' <summary>
        ''' Stays Nothing until yukle succeeds, and again after Dispose, so the next yazdir or
        ''' onizle loads it afresh.
        ''' </summary>
        Public Property dll As Object = Nothing
        Public Property modulAdi As String = String.Empty
        Public Property classAdi As String = String.Empty
        Public Property dosyaAdi As String = String.Empty
        Public Property yaziciAdi As String = String.Empty
        Public Property veriTabani As String = String.Empty
        Public Property listeParam As Dictionary(Of String, Object) = Nothing
        Public Property datatable As DataTable = Nothing
        Public Property ozelKod As String = String.Empty
        ''' <summary>
        ''' Nullable flags: Nothing means the loaded object's own setting is left unchanged.
        ''' </summary>
        Public Property dizaynYokUyariVer As Boolean?
        Public Property kopyaSayisi As Integer?
        Public Property onizlemeYap As Boolean?
        Public Property dialogGoster As Boolean?
        Public Property ssGoster As Boolean?
        Public Property waitCursorGoster As Boolean?

#End Region
        ''' <summary>
        ''' Only the file name is set here, so modulAdi and classAdi stay empty and degerleriYukle
        ''' skips them.
        ''' </summary>
        Public Sub New(dosyaAdi As String)
            If String.IsNullOrEmpty(dosyaAdi) Then Throw New Exception("Dosya adı boş geçilemez !")
            Me.dosyaAdi = dosyaAdi
        End Sub
        Public Sub New(modulAdi As String, classAdi As String)
            If String.IsNullOrEmpty(modulAdi) Then Throw New Exception("Modül adı boş geçilemez !")
            If String.IsNullOrEmpty(classAdi) Then Throw New Exception("Class adı boş geçilemez !")
            Me.modulAdi = modulAdi
            Me.classAdi = classAdi
        End Sub
        Public Function yukle() As Boolean
            ' Returns False when Ekle gives back Nothing, letting yazdir and onizle do nothing
            ' instead of failing.
            dll = DLLModulu.DLLIslemleri.Ekle(IO.Path.Combine(AppPath, "TorriFenRapor.dll"), "Form_Yazdir", False, True)
            Return dll IsNot Nothing
        End Function
        ''' <summary>
        ''' Setting the list to Nothing means the next run sends no parameters, although the loaded
        ''' object's own list is still cleared.
        ''' </summary>
        Public Sub clearParam()
            listeParam = Nothing
        End Sub
        Public Sub addParam(key As String, value As Object)
            If listeParam Is Nothing Then listeParam = New Dictionary(Of String, Object)
            ' Dictionary.Add throws if the key already exists, so each key can be added only once
            ' between clearParam calls.
            listeParam.Add(key, value)
        End Sub
        Public Sub aktifSirket()
            veriTabani = RegeditIslemleri.AktifSirket
        End Sub
        Public Sub anaVeritabani()
            veriTabani = Sql.SqlAnaVeriTabani()
        End Sub
        ''' <summary>
        ''' Empty strings and Nothing flags are skipped, so values already on the loaded object
        ''' survive; datatable is the exception and is always assigned, even as Nothing.
        ''' </summary>
        Private Sub degerleriYukle()
            With dll
                If String.IsNullOrEmpty(modulAdi) = False Then .DLLAdi = modulAdi
                If String.IsNullOrEmpty(classAdi) = False Then .ClassAdi = classAdi
                If String.IsNullOrEmpty(dosyaAdi) = False Then dll.RaporAdi = dosyaAdi
                If String.IsNullOrEmpty(yaziciAdi) = False Then dll.YaziciAdi = yaziciAdi
                If String.IsNullOrEmpty(veriTabani) = False Then
                    dll.Baglanti.SQLVeriTabani = veriTabani
                    ' Choosing a database also switches the connection to manual, so both values
                    ' are always set together.
                    dll.Baglanti.SQLManuel = True
                End If
                dll.Datatable = datatable
                If String.IsNullOrEmpty(ozelKod) = False Then dll.OzelKod = ozelKod
                If dizaynYokUyariVer IsNot Nothing Then dll.DizaynYokUyariVer = dizaynYokUyariVer.Value
                If kopyaSayisi IsNot Nothing Then dll.KopyaSayisi = kopyaSayisi.Value
                If onizlemeYap IsNot Nothing Then dll.OnizlemeYap = onizlemeYap.Value
                If dialogGoster IsNot Nothing Then dll.DialogGoster = dialogGoster.Value
                If ssGoster IsNot Nothing Then dll.SSGoster = ssGoster.Value
                If waitCursorGoster IsNot Nothing Then dll.WaitCursorGoster = waitCursorGoster.Value
            End With

            ' Clearing before re-adding keeps parameters from an earlier run on the same loaded
            ' object from carrying over.
            dll.ClearParam()
            If listeParam IsNot Nothing Then
                For Each param As KeyValuePair(Of String, Object) In listeParam
                    dll.AddParam(param.Key, param.Value)
                Next
            End If
        End Sub
        Public Sub yazdir()
            ' OrElse calls yukle only while dll is Nothing; if loading fails, the call returns
            ' silently.
            If dll IsNot Nothing OrElse yukle() Then
                degerleriYukle()
                dll.Yazdir()
            End If
        End Sub
        Public Sub onizle()
            If dll IsNot Nothing OrElse yukle() Then
                degerleriYukle()
                dll.Onizle()
            End If
        End Sub
        ''' <summary>
        ''' Only drops the reference; nothing is called on the loaded object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            dll = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Values are set explicitly to 0, 1 and 2, so stored integers keep their meaning if members
    ''' are reordered.
    ''' </summary>
    Public Enum MetDegYontem
        BuyukHarf = 0
        KucukHarf = 1
        Camel = 2
    End Enum
End Module
