''' <summary>
''' Loads one user's or one group's permissions from the database into three in-memory lists, then
''' answers permission questions from those lists. Each constructor records who is being checked and
''' calls KullYetkiAl, which runs a single batch of SELECTs and turns the result rows into form,
''' free-report and special-code entries. For a user, it can also fold in the permissions of the
''' groups the user belongs to; a group grant can only widen the user's own rows. The Yetki* query
''' methods then scan the lists. A non-group admin skips loading entirely, and most checks return
''' True for that case.
''' </summary>
Public Class KullYetki
    Private _KullaniciAdi As String = String.Empty
    Private _KullaniciAdminMi As Boolean = False
    ''' <summary>
    ''' True only when built from a group code; it selects the group tables and turns off the admin
    ''' shortcut.
    ''' </summary>
    Private _GrupYetkiMi As Boolean = False
    Private _GrupKodu As String = String.Empty
    ''' <summary>
    ''' Defaults to True, so the two-argument user constructor merges group permissions too. In
    ''' group mode the merge still never runs, because KullaniciAdi stays empty.
    ''' </summary>
    Private _GrupYetkiAl As Boolean = True
    ''' <summary>
    ''' These three lists are filled only by KullYetkiAl, and the query methods read only these
    ''' lists. They stay empty for a non-group admin.
    ''' </summary>
    Public Property FormYetkiListe As New List(Of FormYetkiClass)
    Public Property SerbestRaporListe As New List(Of SerbestRaporClass)
    Public Property FormOzelYetkiListe As New List(Of OzelYetkiClass)
    Public Class FormYetkiClass
        Public Property RaporAdi As String
        Public Property ClassAdi As String
        Public Property Goruntuleme As Boolean
        Public Property YeniKayit As Boolean
        Public Property Duzeltme As Boolean
        Public Property Silme As Boolean
    End Class
    Public Class SerbestRaporClass
        Public Property RaporId As Integer
        Public Property Goruntuleme As Boolean
        Public Property Duzeltme As Boolean
        Public Property Silme As Boolean
    End Class
    Public Class OzelYetkiClass
        Public Property RaporAdi As String
        Public Property ClassAdi As String
        Public Property Kodu As String
        Public Property Yetki As Boolean
        Public Sub New(_RaporAdi As String, _ClassAdi As String, _Kodu As String, _Yetki As Boolean)
            Me.RaporAdi = _RaporAdi
            Me.ClassAdi = _ClassAdi
            Me.Kodu = _Kodu
            Me.Yetki = _Yetki
        End Sub
    End Class
    ''' <summary>
    ''' Group mode: loads the rows of TBLKULLANICIGRUPY and TBLKULLANICIGRUPYO for this group code.
    ''' </summary>
    Public Sub New(_GrupKodu As String)
        Ayarlar.AyarKontrol()
        Me._GrupKodu = _GrupKodu
        Me._GrupYetkiMi = True
        KullYetkiAl()
    End Sub
    Public Sub New(_KullaniciAdi As String, AdminMi As Boolean)
        Ayarlar.AyarKontrol()
        Me._KullaniciAdminMi = AdminMi
        Me._KullaniciAdi = _KullaniciAdi
        KullYetkiAl()
    End Sub
    ''' <summary>
    ''' Same as the two-argument user constructor, but the caller can turn off merging of the user's
    ''' group permissions.
    ''' </summary>
    Public Sub New(_KullaniciAdi As String, AdminMi As Boolean, _GrupYetkiAl As Boolean)
        Ayarlar.AyarKontrol()
        Me._KullaniciAdminMi = AdminMi
        Me._KullaniciAdi = _KullaniciAdi
        Me._GrupYetkiAl = _GrupYetkiAl
        KullYetkiAl()
    End Sub
    ''' <summary>
    ''' Public, so a caller can re-run it to reload the lists. It clears all three lists first, so
    ''' entries are never duplicated.
    ''' </summary>
    Public Sub KullYetkiAl()
        Ayarlar.AyarKontrol()
        ' A non-group admin returns here with empty lists. The query methods grant through their
        ' own admin check instead.
        If _GrupYetkiMi OrElse _KullaniciAdminMi = False Then
            SerbestRaporListe.Clear()
            FormYetkiListe.Clear()
            FormOzelYetkiListe.Clear()
            Dim Sorgu As String = Nothing
            If _GrupYetkiMi Then
                Sorgu &= "SELECT GRUP_KODU, RAPOR, CLASS, GORUNTULEME, YENIKAYIT, DUZELTME, SILME" & vbCrLf
                Sorgu &= "FROM TBLKULLANICIGRUPY" & vbCrLf
                Sorgu &= "WHERE GRUP_KODU = " & SqlGuvenlikStr(GrupKodu)
            Else
                Sorgu &= "SELECT TBLKULLANICIYETKI.KUL_KOD, TBLKULLANICIYETKI.RAPOR, TBLKULLANICIYETKI.CLASS, TBLKULLANICIYETKI.GORUNTULEME, TBLKULLANICIYETKI.YENIKAYIT, TBLKULLANICIYETKI.DUZELTME, TBLKULLANICIYETKI.SILME" & vbCrLf
                Sorgu &= "FROM TBLKULLANICIYETKI" & vbCrLf
                Sorgu &= "INNER JOIN TBLKULLANICI ON TBLKULLANICIYETKI.KUL_KOD = TBLKULLANICI.ID" & vbCrLf
                Sorgu &= "WHERE TBLKULLANICI.KULADI = " & SqlGuvenlikStr(KullaniciAdi)
            End If
            ' The second SELECT is appended to the same batch, so one call returns the form table
            ' and the special-code table together.
            Sorgu &= vbCrLf & vbCrLf
            If _GrupYetkiMi Then
                Sorgu &= "SELECT GRUP_KODU, RAPOR, CLASS, KODU, YETKI" & vbCrLf
                Sorgu &= "FROM TBLKULLANICIGRUPYO" & vbCrLf
                Sorgu &= "WHERE GRUP_KODU = " & SqlGuvenlikStr(GrupKodu)
            Else
                Sorgu &= "SELECT TBLKULLANICIYETKIO.KUL_KOD, TBLKULLANICIYETKIO.RAPOR, TBLKULLANICIYETKIO.CLASS, TBLKULLANICIYETKIO.KODU, TBLKULLANICIYETKIO.YETKI" & vbCrLf
                Sorgu &= "FROM TBLKULLANICIYETKIO" & vbCrLf
                Sorgu &= "INNER JOIN TBLKULLANICI ON TBLKULLANICIYETKIO.KUL_KOD = TBLKULLANICI.ID" & vbCrLf
                Sorgu &= "WHERE TBLKULLANICI.KULADI = " & SqlGuvenlikStr(KullaniciAdi)
            End If
            Dim TabloListe As List(Of DataTable) = Nothing
            Dim TblYetki As DataTable = Nothing
            Dim TblYetkiO As DataTable = Nothing
            ' Two more SELECTs fetch the rows of every group the user belongs to. The user name is
            ' matched against TBLKULLANICIGRUPK under TURKISH_CI_AS, so it is compared
            ' case-insensitively.
            If _GrupYetkiAl AndAlso Not String.IsNullOrEmpty(KullaniciAdi) Then
                Sorgu &= vbCrLf & vbCrLf
                Sorgu &= "SELECT TBLKULLANICI.ID AS KUL_KOD, TBLKULLANICIGRUPY.RAPOR, TBLKULLANICIGRUPY.CLASS, TBLKULLANICIGRUPY.GORUNTULEME, TBLKULLANICIGRUPY.YENIKAYIT, TBLKULLANICIGRUPY.DUZELTME, TBLKULLANICIGRUPY.SILME" & vbCrLf
                Sorgu &= "FROM TBLKULLANICI" & vbCrLf
                Sorgu &= "INNER JOIN TBLKULLANICIGRUPK ON TBLKULLANICI.KULADI COLLATE TURKISH_CI_AS = TBLKULLANICIGRUPK.KULLANICI_ADI" & vbCrLf
                Sorgu &= "INNER JOIN TBLKULLANICIGRUPY ON TBLKULLANICIGRUPK.GRUP_KODU = TBLKULLANICIGRUPY.GRUP_KODU" & vbCrLf
                Sorgu &= "WHERE TBLKULLANICI.KULADI = " & SqlGuvenlikStr(KullaniciAdi)
                Sorgu &= vbCrLf & vbCrLf
                Sorgu &= "SELECT TBLKULLANICI.ID AS KUL_KOD, TBLKULLANICIGRUPYO.RAPOR, TBLKULLANICIGRUPYO.CLASS, TBLKULLANICIGRUPYO.KODU, TBLKULLANICIGRUPYO.YETKI" & vbCrLf
                Sorgu &= "FROM TBLKULLANICI" & vbCrLf
                Sorgu &= "INNER JOIN TBLKULLANICIGRUPK ON TBLKULLANICI.KULADI COLLATE TURKISH_CI_AS = TBLKULLANICIGRUPK.KULLANICI_ADI" & vbCrLf
                Sorgu &= "INNER JOIN TBLKULLANICIGRUPYO ON TBLKULLANICIGRUPK.GRUP_KODU = TBLKULLANICIGRUPYO.GRUP_KODU" & vbCrLf
                Sorgu &= "WHERE TBLKULLANICI.KULADI = " & SqlGuvenlikStr(KullaniciAdi)
                TabloListe = Sql_TabloListe(Sorgu, True, False)
                ' When the batch fails, the lists are left cleared, so every check for a non-admin
                ' user returns False.
                If TabloListe Is Nothing Then Exit Sub
                TblYetki = TabloListe(0)
                TblYetkiO = TabloListe(1)
                ' The tables are read by position, in the order the SELECTs were appended: user
                ' forms, user special codes, group forms, group special codes.
                Dim TblGrupY As DataTable = TabloListe(2)
                Dim TblGrupYo As DataTable = TabloListe(3)
                Dim KontrolInt As Integer
                For i As Integer = 0 To TblGrupY.Rows.Count - 1
                    KontrolInt = -1
                    ' There is no early exit, so if the user table has duplicate RAPOR/CLASS rows,
                    ' KontrolInt ends at the last match.
                    For ii As Integer = 0 To TblYetki.Rows.Count - 1
                        If NULA(TblGrupY, i, "RAPOR") = NULA(TblYetki, ii, "RAPOR") AndAlso NULA(TblGrupY, i, "CLASS") = NULA(TblYetki, ii, "CLASS") Then
                            KontrolInt = ii
                        End If
                    Next
                    If KontrolInt = -1 Then
                        ' Rows.Add fills columns by position. The group SELECT therefore lists its
                        ' columns in the same order as the user SELECT, with ID aliased as
                        ' KUL_KOD.
                        TblYetki.Rows.Add(NULD(TblGrupY, i, "KUL_KOD"), NULA(TblGrupY, i, "RAPOR"), NULA(TblGrupY, i, "CLASS"), NULA(TblGrupY, i, "GORUNTULEME"), NULA(TblGrupY, i, "YENIKAYIT"), NULA(TblGrupY, i, "DUZELTME"), NULA(TblGrupY, i, "SILME"))
                    Else
                        ' Merge is a logical OR per flag. For example, a user row with GORUNTULEME
                        ' "E" and SILME not "E", plus a group row with SILME "E", ends with both
                        ' "E". A group never removes a grant the user already has.
                        If NULA(TblYetki, KontrolInt, "GORUNTULEME") <> "E" Then If NULA(TblGrupY, i, "GORUNTULEME") = "E" Then TblYetki.Rows(KontrolInt)("GORUNTULEME") = "E"
                        If NULA(TblYetki, KontrolInt, "YENIKAYIT") <> "E" Then If NULA(TblGrupY, i, "YENIKAYIT") = "E" Then TblYetki.Rows(KontrolInt)("YENIKAYIT") = "E"
                        If NULA(TblYetki, KontrolInt, "DUZELTME") <> "E" Then If NULA(TblGrupY, i, "DUZELTME") = "E" Then TblYetki.Rows(KontrolInt)("DUZELTME") = "E"
                        If NULA(TblYetki, KontrolInt, "SILME") <> "E" Then If NULA(TblGrupY, i, "SILME") = "E" Then TblYetki.Rows(KontrolInt)("SILME") = "E"
                    End If
                Next
                For i As Integer = 0 To TblGrupYo.Rows.Count - 1
                    KontrolInt = -1
                    For ii As Integer = 0 To TblYetkiO.Rows.Count - 1
                        ' Special codes match on RAPOR, CLASS and KODU together. A group's code is
                        ' added or upgraded the same way as the form flags.
                        If NULA(TblGrupYo, i, "RAPOR") = NULA(TblYetkiO, ii, "RAPOR") AndAlso NULA(TblGrupYo, i, "CLASS") = NULA(TblYetkiO, ii, "CLASS") AndAlso NULA(TblGrupYo, i, "KODU") = NULA(TblYetkiO, ii, "KODU") Then
                            KontrolInt = ii
                        End If
                    Next
                    If KontrolInt = -1 Then
                        TblYetkiO.Rows.Add(NULD(TblGrupYo, i, "KUL_KOD"), NULA(TblGrupYo, i, "RAPOR"), NULA(TblGrupYo, i, "CLASS"), NULA(TblGrupYo, i, "KODU"), NULA(TblGrupYo, i, "YETKI"))
                    ElseIf NULA(TblYetkiO, KontrolInt, "YETKI") <> "E" Then
                        If NULA(TblGrupYo, i, "YETKI") = "E" Then TblYetkiO.Rows(KontrolInt)("YETKI") = "E"
                    End If
                Next
            Else
                TabloListe = Sql_TabloListe(Sorgu, True, False)
                If TabloListe Is Nothing Then Exit Sub
                TblYetki = TabloListe(0)
                TblYetkiO = TabloListe(1)
            End If
            ' Rows from the merged or unmerged table are split. An empty CLASS marks a free
            ' report, and any other value marks a form permission.
            For i As Integer = 0 To TblYetki.Rows.Count - 1
                If String.IsNullOrEmpty(NULA(TblYetki, i, "CLASS")) Then
                    Dim SR As New SerbestRaporClass
                    ' For a free report, RAPOR holds a numeric report id and is converted with
                    ' CInt. A non-numeric value here would throw.
                    SR.RaporId = CInt(NULD(TblYetki, i, "RAPOR"))
                    ' Only the exact value "E" counts as granted. Any other value or a missing
                    ' value becomes False.
                    SR.Goruntuleme = If(NULA(TblYetki, i, "GORUNTULEME") = "E", True, False)
                    SR.Duzeltme = If(NULA(TblYetki, i, "DUZELTME") = "E", True, False)
                    SR.Silme = If(NULA(TblYetki, i, "SILME") = "E", True, False)
                    Me.SerbestRaporListe.Add(SR)
                Else
                    Dim FY As New FormYetkiClass
                    FY.RaporAdi = NULA(TblYetki, i, "RAPOR")
                    FY.ClassAdi = NULA(TblYetki, i, "CLASS")
                    FY.Goruntuleme = If(NULA(TblYetki, i, "GORUNTULEME") = "E", True, False)
                    FY.YeniKayit = If(NULA(TblYetki, i, "YENIKAYIT") = "E", True, False)
                    FY.Duzeltme = If(NULA(TblYetki, i, "DUZELTME") = "E", True, False)
                    FY.Silme = If(NULA(TblYetki, i, "SILME") = "E", True, False)
                    Me.FormYetkiListe.Add(FY)
                End If
            Next
            For i As Integer = 0 To TblYetkiO.Rows.Count - 1
                Dim FYO As New OzelYetkiClass(NULA(TblYetkiO, i, "RAPOR"), NULA(TblYetkiO, i, "CLASS"), NULA(TblYetkiO, i, "KODU"), If(NULA(TblYetkiO, i, "YETKI") = "E", True, False))
                Me.FormOzelYetkiListe.Add(FYO)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Looks up the first form entry whose RaporAdi and ClassAdi both match, and returns the flag
    ''' chosen by Tip. With no match, it returns False.
    ''' </summary>
    Public Function YetkiSorForm(ClassAdi As String, Tip As YetkiTipi, Optional RaporAdi As String = "") As Boolean
        Ayarlar.AyarKontrol()
        ' A user admin gets True for everything. A group object never takes this shortcut, even if
        ' built through another path.
        If _GrupYetkiMi = False AndAlso _KullaniciAdminMi Then Return True
        ' With no report name, it defaults to the calling assembly's name plus ".dll". For
        ' example, code in an assembly named Stok checks entries whose RAPOR is "Stok.dll".
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        For i As Integer = 0 To FormYetkiListe.Count - 1
            If FormYetkiListe(i).RaporAdi = RaporAdi AndAlso FormYetkiListe(i).ClassAdi = ClassAdi Then
                If Tip = YetkiTipi.YeniKayit Then
                    Return FormYetkiListe(i).YeniKayit
                ElseIf Tip = YetkiTipi.Duzeltme Then
                    Return FormYetkiListe(i).Duzeltme
                ElseIf Tip = YetkiTipi.Silme Then
                    Return FormYetkiListe(i).Silme
                Else
                    Return FormYetkiListe(i).Goruntuleme
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' The default report name is resolved here, not left to YetkiSorForm, because inside
    ''' YetkiSorForm the calling assembly would be this one. The same holds for the three wrappers
    ''' below.
    ''' </summary>
    Public Function YetkiGoruntuleme(ClassAdi As String, Optional RaporAdi As String = "") As Boolean
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        Return YetkiSorForm(ClassAdi, YetkiTipi.Goruntuleme, RaporAdi)
    End Function
    Public Function YetkiKaydet(ClassAdi As String, Optional RaporAdi As String = "") As Boolean
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        Return YetkiSorForm(ClassAdi, YetkiTipi.YeniKayit, RaporAdi)
    End Function
    Public Function YetkiDuzelt(ClassAdi As String, Optional RaporAdi As String = "") As Boolean
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        Return YetkiSorForm(ClassAdi, YetkiTipi.Duzeltme, RaporAdi)
    End Function
    Public Function YetkiSil(ClassAdi As String, Optional RaporAdi As String = "") As Boolean
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        Return YetkiSorForm(ClassAdi, YetkiTipi.Silme, RaporAdi)
    End Function
    ''' <summary>
    ''' Checks one special code. The first entry matching report, class and code decides, and an
    ''' unknown code returns False.
    ''' </summary>
    Public Function YetkiSorFormOzel(ClassAdi As String, Kodu As String, Optional RaporAdi As String = "") As Boolean
        Ayarlar.AyarKontrol()
        If _GrupYetkiMi = False AndAlso _KullaniciAdminMi Then Return True
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        For i As Integer = 0 To FormOzelYetkiListe.Count - 1
            If FormOzelYetkiListe(i).RaporAdi = RaporAdi AndAlso FormOzelYetkiListe(i).ClassAdi = ClassAdi AndAlso FormOzelYetkiListe(i).Kodu = Kodu Then Return FormOzelYetkiListe(i).Yetki
        Next
        Return False
    End Function
    ''' <summary>
    ''' True when any form entry has this report name, whatever its flags are. Entries granted only
    ''' as free reports or special codes do not count.
    ''' </summary>
    Public Function YetkiSorDLL(RaporAdi As String) As Boolean
        Ayarlar.AyarKontrol()
        If _GrupYetkiMi = False AndAlso _KullaniciAdminMi Then Return True
        For i As Integer = 0 To FormYetkiListe.Count - 1
            If FormYetkiListe(i).RaporAdi = RaporAdi Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Free reports keep only viewing, edit and delete flags, so YetkiTipi.YeniKayit falls into the
    ''' viewing branch.
    ''' </summary>
    Public Function YetkiSorSerbestRapor(Rapor As Integer, Optional Tip As YetkiTipi = YetkiTipi.Goruntuleme) As Boolean
        Ayarlar.AyarKontrol()
        If _GrupYetkiMi = False AndAlso _KullaniciAdminMi Then Return True
        For i As Integer = 0 To SerbestRaporListe.Count - 1
            If SerbestRaporListe(i).RaporId = Rapor Then
                If Tip = YetkiTipi.Duzeltme Then
                    Return SerbestRaporListe(i).Duzeltme
                ElseIf Tip = YetkiTipi.Silme Then
                    Return SerbestRaporListe(i).Silme
                Else
                    Return SerbestRaporListe(i).Goruntuleme
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the codes granted True for one class of a report, in list order. This method has no
    ''' admin shortcut, so for a non-group admin, whose lists are never loaded, the result is empty.
    ''' </summary>
    Public Function OzelYetkiListe(ClassAdi As String, Optional RaporAdi As String = "") As List(Of String)
        Ayarlar.AyarKontrol()
        If String.IsNullOrEmpty(RaporAdi) Then RaporAdi = Reflection.Assembly.GetCallingAssembly().GetName.Name & ".dll"
        Dim Liste As New List(Of String)
        For i As Integer = 0 To FormOzelYetkiListe.Count - 1
            If FormOzelYetkiListe(i).RaporAdi = RaporAdi AndAlso FormOzelYetkiListe(i).ClassAdi = ClassAdi AndAlso FormOzelYetkiListe(i).Yetki Then Liste.Add(FormOzelYetkiListe(i).Kodu)
        Next
        Return Liste
    End Function
    Public ReadOnly Property KullaniciAdi As String
        Get
            Return Me._KullaniciAdi
        End Get
    End Property
    Public ReadOnly Property KullaniciAdminMi As Boolean
        Get
            Return Me._KullaniciAdminMi
        End Get
    End Property
    ''' <summary>
    ''' Shows which constructor built the object: True after the group-code constructor, False after
    ''' either user constructor.
    ''' </summary>
    Public ReadOnly Property GrupYetkiMi As Boolean
        Get
            Return Me._GrupYetkiMi
        End Get
    End Property
    Public ReadOnly Property GrupKodu As String
        Get
            Return Me._GrupKodu
        End Get
    End Property
    Public ReadOnly Property GrupYetkiAl As Boolean
        Get
            Return Me._GrupYetkiAl
        End Get
    End Property
End Class
