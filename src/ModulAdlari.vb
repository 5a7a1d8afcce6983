' Holds file names of add-on modules and executables as constants, and SistemDLLMi tests a name
' against six of them: Ajanda, GorselRapor, Magaza, SerbestRapor, Sohbet and Yedekleme.
Partial Public Module Genel
    Public Structure ModulAdlari
        ''' <summary>
        ''' Dashboard
        ''' </summary>
        Public Const Ajanda As String = "NFAjanda.dll"

        ''' <summary>
        ''' Standart Rapor
        ''' </summary>
        Public Const GorselRapor As String = "TorriFenRapor.dll"

        ''' <summary>
        ''' Mağazaya kayıt
        ''' </summary>
        Public Const Magaza As String = "NetStore.dll"

        Public Const SerbestRapor As String = "SerbestRapor.dll"
        Public Const Sohbet As String = "TorriFen.Sohbet.dll"

        ''' <summary>
        ''' Online yedekleme
        ''' </summary>
        Public Const Yedekleme As String = "TorriFenYedek.dll"

        Public Const NetWB As String = "netwb.dll"
        Public Const OnemliGuncelleme As String = "Temp"

        Public Const ServisKurulum As String = "ServisKurulumDLL.dll"
        Public Const exeSetup As String = "TorriFen.exe"
        Public Const exeGuncelleme As String = "Guncelle.exe"

        ''' <summary>
        ''' Aktif modül sistem bir modülse true değeri döndürür.
        ''' </summary>
        Public Shared Function SistemDLLMi(ByVal DLLAdi As String) As String
            ' Contains is an exact, case-sensitive match, so "nfajanda.dll" gives False; the
            ' Boolean is converted to the declared String return type, giving "True" or "False".
            Return {ModulAdlari.Ajanda, ModulAdlari.GorselRapor, ModulAdlari.Magaza, ModulAdlari.SerbestRapor, ModulAdlari.Sohbet, ModulAdlari.Yedekleme}.Contains(DLLAdi)
        End Function
    End Structure
End Module
