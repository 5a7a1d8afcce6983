' Shared UI and machine helpers: modal message boxes, Rehber lookup dialogs, grid viewers for a
' DataTable or an SQL result, wait-cursor control, and machine identification from disk serials
' and network adapter addresses. Every NfBox* and TorriFen* helper ends in TorriFenBox, which runs
' a modal Form_NfBox through InvokeYap on Owner, or on AnaForm when Owner is Nothing. The Rehber*
' openers all go through the private Rehber, which fills a Form_Rehber from either a query string
' or a DataTable. The module-level CursorGosterKilit flag coordinates the cursor: while it is set,
' the plain Wait and Default calls do nothing until the flag is cleared.
Option Explicit On
Option Infer Off
Imports devexpress.XtraEditors
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.SqlClient

Imports System
Imports System.Collections.Generic
Imports DevExpress.XtraGrid.Views.Layout
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraPivotGrid
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports System.Reflection
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports System.ComponentModel
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid.Handler
Imports DevExpress.XtraPivotGrid.Data
Imports DevExpress.Accessibility
Imports System.Management
Partial Public Module Genel
	''' <summary>
	''' Runs only when Gorunum.RamOptimize is on, and every failure is swallowed, so callers can
	''' invoke it freely.
	''' </summary>
	Public Sub FlushMemory()
		If Gorunum.RamOptimize Then
			Try
				GC.Collect()
				' Waiting for finalizers after the collect lets finalizable objects release their
				' memory before the working set is trimmed.
				GC.WaitForPendingFinalizers()

				If Environment.OSVersion.Platform = PlatformID.Win32NT Then
					' Passing -1 for both sizes asks Windows to drop as many pages as it can from
					' the working set; the pages come back on demand.
					SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
					' The same trim is also applied to every process found under this process
					' name.
					Dim parray As Process() = Process.GetProcessesByName("ApplicationName")

					For Each p As Process In parray
						SetProcessWorkingSetSize(p.Handle, -1, -1)
					Next
				End If
			Catch ex As Exception

			End Try
		End If
	End Sub
	''' <summary>
	''' The NfBox* and one-argument TorriFen* helpers are identical pairs. Only Sor asks
	''' Evet/Hayir; the rest show a single Tamam button.
	''' </summary>
	Public Function NfBoxHata(ByVal Hata As String) As Form_NfBox.Sonuc
		Return NfBox(Hata, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Hata)
	End Function
	Public Function NfBoxUyari(ByVal Uyari As String) As Form_NfBox.Sonuc
		Return NfBox(Uyari, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Uyari)
	End Function
	Public Function NfBoxBilgi(ByVal Bilgi As String) As Form_NfBox.Sonuc
		Return NfBox(Bilgi, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Bilgi)
	End Function
	Public Function NfBoxOkey(ByVal Metin As String) As Form_NfBox.Sonuc
		Return NfBox(Metin, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Okey)
	End Function
	Public Function NfBoxSor(ByVal Soru As String) As Form_NfBox.Sonuc
		Return NfBox(Soru, Form_NfBox.Tur.EvetHayir, Form_NfBox.Tip.Sor)
	End Function
	Public Function TorriFenHata(ByVal Hata As String) As Form_NfBox.Sonuc
		Return NfBox(Hata, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Hata)
	End Function
	Public Function TorriFenUyari(ByVal Uyari As String) As Form_NfBox.Sonuc
		Return NfBox(Uyari, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Uyari)
	End Function
	Public Function TorriFenBilgi(ByVal Bilgi As String) As Form_NfBox.Sonuc
		Return NfBox(Bilgi, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Bilgi)
	End Function
	Public Function TorriFenOkey(ByVal Metin As String) As Form_NfBox.Sonuc
		Return NfBox(Metin, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Okey)
	End Function
	Public Function TorriFenSor(ByVal Soru As String) As Form_NfBox.Sonuc
		Return NfBox(Soru, Form_NfBox.Tur.EvetHayir, Form_NfBox.Tip.Sor)
	End Function

	''' <summary>
	''' Same as the one-argument TorriFen* helpers, but the dialog is given an explicit owner form.
	''' </summary>
	Public Function TorriFenHata(Owner As Form, ByVal Hata As String) As Form_NfBox.Sonuc
		Return TorriFenBox(Owner, Hata, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Hata)
	End Function
	Public Function TorriFenUyari(Owner As Form, ByVal Uyari As String) As Form_NfBox.Sonuc
		Return TorriFenBox(Owner, Uyari, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Uyari)
	End Function
	Public Function TorriFenBilgi(Owner As Form, ByVal Bilgi As String) As Form_NfBox.Sonuc
		Return TorriFenBox(Owner, Bilgi, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Bilgi)
	End Function
	Public Function TorriFenOkey(Owner As Form, ByVal Metin As String) As Form_NfBox.Sonuc
		Return TorriFenBox(Owner, Metin, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Okey)
	End Function
	Public Function TorriFenSor(Owner As Form, ByVal Soru As String) As Form_NfBox.Sonuc
		Return TorriFenBox(Owner, Soru, Form_NfBox.Tur.EvetHayir, Form_NfBox.Tip.Sor)
	End Function

	Public Function TorriFenBox(Owner As Form, ByVal Mesaj As String, ByVal Tur As Form_NfBox.Tur, ByVal Tip As Form_NfBox.Tip) As Form_NfBox.Sonuc
		' Filled inside the lambda, so the value returned below reflects the dialog only if
		' InvokeYap runs the lambda before it returns.
		Dim Donen As Form_NfBox.Sonuc
		AyarKontrol()
		' Only the marshalling target falls back to AnaForm; the dialog itself still receives
		' Owner as given, which may be Nothing.
		InvokeYap(If(Owner Is Nothing, AnaForm, Owner), Sub()
															Dim frmNfBox As New Form_NfBox(Owner, Mesaj, Tur, Tip)
															Donen = Form_NfBox.SonucVer(frmNfBox.ShowDialog(Owner))
															frmNfBox.Dispose()
														End Sub)
		Return Donen
	End Function
	''' <summary>
	''' Detail variant: the dialog shows a message with extra detail text, and the result is always
	''' Tamam, whichever way the dialog is closed.
	''' </summary>
	Public Function TorriFenBox(Owner As Form, ByVal Mesaj As String, ByVal Detay As String) As Form_NfBox.Sonuc
		AyarKontrol()
		InvokeYap(If(Owner Is Nothing, AnaForm, Owner), Sub()
															Dim frmNfBox As New Form_NfBox(Owner, Mesaj, Detay)
															frmNfBox.ShowDialog(Owner)
															frmNfBox.Dispose()
														End Sub)
		Return Form_NfBox.Sonuc.Tamam
	End Function
	''' <summary>
	''' Both NfBox overloads pass a Nothing owner, so the dialog is marshalled onto AnaForm.
	''' </summary>
	Public Function NfBox(ByVal Mesaj As String, ByVal Tur As Form_NfBox.Tur, ByVal Tip As Form_NfBox.Tip) As Form_NfBox.Sonuc
		Return TorriFenBox(Nothing, Mesaj, Tur, Tip)
	End Function
	Public Function NfBox(ByVal Mesaj As String, ByVal Detay As String) As Form_NfBox.Sonuc
		Return TorriFenBox(Nothing, Mesaj, Detay)
	End Function
	''' <summary>
	''' Late-bound: both arguments only need Width and Height, and Neyi also needs a settable
	''' Location. The position is relative to Neye's size, not its screen position. For Neye 800x600
	''' and Neyi 200x100 the result is (400-100, 300-50) = (300, 250).
	''' </summary>
	Public Sub NesneyiOrtala(ByVal Neyi, ByVal Neye)
		' CInt rounds halves to even, so an odd width such as 201 gives 100.5 and then 100, while
		' 203 gives 101.5 and then 102.
		Neyi.Location = New System.Drawing.Point(CInt((Neye.Width / 2) - (CInt(Neyi.Width / 2))), CInt((Neye.Height / 2) - (Neyi.Height / 2)))
	End Sub
	Public Function RehberAc(ByVal Baslik As String, ByVal Sq As String, Optional ByVal DonenKod As Object = Nothing, Optional ByVal DonenText As Object = Nothing, Optional ByVal DonenKodSira As Byte = Nothing, Optional ByVal DonenTextSira As Byte = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing, Optional ByVal Grid As GridView = Nothing, Optional ByVal OpsiyonelSirket As String = Nothing) As DialogResult
		Return Rehber(Baslik, Sq, Nothing, DonenKod, DonenText, DonenKodSira, DonenTextSira, SelectedTextIndex, Grid, OpsiyonelSirket)
	End Function
	Public Function RehberAcSatirKisitli(ByVal Baslik As String, ByVal Sq As String, Optional ByVal DonenKod As Object = Nothing, Optional ByVal DonenText As Object = Nothing, Optional ByVal DonenKodSira As Byte = Nothing, Optional ByVal DonenTextSira As Byte = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing, Optional ByVal Grid As GridView = Nothing, Optional ByVal OpsiyonelSirket As String = Nothing, Optional MaxSatirSayisi As Integer = Nothing, Optional ByVal RehberForm As Form_Rehber = Nothing) As DialogResult
		Return Rehber(Baslik, Sq, Nothing, DonenKod, DonenText, DonenKodSira, DonenTextSira, SelectedTextIndex, Grid, OpsiyonelSirket, MaxSatirSayisi, RehberForm)
	End Function
	''' <summary>
	''' Short overload: only the returned code and the selected text column are wired, with no text
	''' target, grid or company override.
	''' </summary>
	Public Function RehberSq(ByVal Baslik As String, ByVal Sq As String, ByVal DonenKod As Object, ByVal SelectedTextIndex As Byte, Optional MaxSatirSayisi As Integer = Nothing, Optional ByVal RehberForm As Form_Rehber = Nothing) As DialogResult
		Return Rehber(Baslik, Sq, Nothing, DonenKod, Nothing, Nothing, Nothing, SelectedTextIndex, Nothing, Nothing, MaxSatirSayisi, RehberForm)
	End Function
	Public Function RehberSq(ByVal Baslik As String, ByVal Sq As String, Optional ByVal DonenKod As Object = Nothing, Optional ByVal DonenText As Object = Nothing, Optional ByVal DonenKodSira As Byte = Nothing, Optional ByVal DonenTextSira As Byte = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing, Optional ByVal Grid As GridView = Nothing, Optional ByVal OpsiyonelSirket As String = Nothing, Optional MaxSatirSayisi As Integer = Nothing, Optional ByVal RehberForm As Form_Rehber = Nothing) As DialogResult
		Return Rehber(Baslik, Sq, Nothing, DonenKod, DonenText, DonenKodSira, DonenTextSira, SelectedTextIndex, Grid, OpsiyonelSirket, MaxSatirSayisi, RehberForm)
	End Function
	''' <summary>
	''' A non-empty Sq wins in Rehber, so String.Empty is passed here to make the DataTable the data
	''' source.
	''' </summary>
	Public Function RehberDt(ByVal Baslik As String, ByVal Dt As DataTable, Optional ByVal DonenKod As Object = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing) As DialogResult
		Return Rehber(Baslik, String.Empty, Dt, DonenKod, Nothing, Nothing, Nothing, SelectedTextIndex, Nothing, Nothing, Nothing, Nothing)
	End Function
	Public Function RehberAcDt(ByVal Baslik As String, ByVal DataTable As DataTable, Optional ByVal DonenKod As Object = Nothing, Optional ByVal DonenText As Object = Nothing, Optional ByVal DonenKodSira As Byte = Nothing, Optional ByVal DonenTextSira As Byte = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing, Optional ByVal Grid As GridView = Nothing) As DialogResult
		Return Rehber(Baslik, String.Empty, DataTable, DonenKod, DonenText, DonenKodSira, DonenTextSira, SelectedTextIndex, Grid, Nothing, Nothing, Nothing)
	End Function
	''' <summary>
	''' Byte and Integer optionals that are left out arrive as 0, and Form_Rehber receives them as 0
	''' rather than as "not given".
	''' </summary>
	Private Function Rehber(ByVal Baslik As String, ByVal Sq As String, ByVal Dt As DataTable, Optional ByVal DonenKod As Object = Nothing, Optional ByVal DonenText As Object = Nothing, Optional ByVal DonenKodSira As Byte = Nothing, Optional ByVal DonenTextSira As Byte = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing, Optional ByVal Grid As GridView = Nothing, Optional ByVal OpsiyonelSirket As String = Nothing, Optional MaxSatirSayisi As Integer = Nothing, Optional ByVal RehberForm As Form_Rehber = Nothing) As DialogResult
		AyarKontrol()
		' The wait cursor is set and locked before the form is built. The Shown handler below
		' calls CursorGosterDefault(True) once the dialog is on screen. If the lock was already
		' held, this call changes nothing.
		CursorGosterWait(True)

		Dim frm As Form_Rehber = If(RehberForm Is Nothing, New Form_Rehber, RehberForm)
		If Not String.IsNullOrEmpty(OpsiyonelSirket) Then frm.OpsiyonelSirket = OpsiyonelSirket

		frm.Baslik = Baslik

		' Exactly one source is set: the DataTable when Sq is Nothing or empty, otherwise the
		' query text.
		If String.IsNullOrEmpty(Sq) Then
			frm.DataTable = Dt
		Else
			frm.Sq = Sq
		End If

		frm.DonenDeger = DonenKod
		frm.DonenText = DonenText
		frm.DonenDegerSira = DonenKodSira
		frm.DonenTextSira = DonenTextSira
		frm.SelectedTextIndex = SelectedTextIndex
		frm.Grid = Grid
		frm.MaxSatirSayisi = MaxSatirSayisi

		AddHandler frm.Shown, Sub()
								  CursorGosterDefault(True)
							  End Sub

		' The dialog result is the function's return value, assigned through the function name.
		Rehber = frm.ShowDialog
		' A form made here is disposed; one the caller passed stays the caller's.
		If RehberForm Is Nothing Then frm.Dispose()
	End Function
	''' <summary>
	''' Builds and configures a Form_Rehber without showing it. Passing it as RehberForm to RehberSq
	''' or RehberAcSatirKisitli lets the caller reuse it, because Rehber does not dispose a form it
	''' did not create.
	''' </summary>
	Function RehberFormYeni(ByVal Baslik As String, ByVal Sq As String, Optional ByVal DonenKod As Object = Nothing, Optional ByVal DonenKodSira As Byte = Nothing, Optional ByVal SelectedTextIndex As Byte = Nothing) As Form_Rehber
		AyarKontrol()

		Return New Form_Rehber With {.Baslik = Baslik,
									 .Sq = Sq,
									 .DonenDeger = DonenKod,
									 .DonenDegerSira = DonenKodSira,
									 .SelectedTextIndex = SelectedTextIndex}
	End Function


	''' <summary>
	''' Returns the SerialNumber of the first Win32_PhysicalMedia instance WMI lists, converted from
	''' Object to String. Returns Nothing when there are no instances or the WMI query throws.
	''' </summary>
	Public Function GetHDDSerial() As String
		AyarKontrol()

		Try
			Dim m As New Management.ManagementClass("Win32_PhysicalMedia")
			Dim o As ManagementObject
			For Each o In m.GetInstances

				Return o.Properties("SerialNumber").Value

			Next o
			Return Nothing
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Chooses the adapter address used for licensing, in this order: the address stored in the
	''' licence key, then the address from DLLModulu's licence check, then the first wireless,
	''' Ethernet or any adapter with a non-empty address. Returns an empty string if every step
	''' fails.
	''' </summary>
	Public Function MacAdresiBul() As String
		AyarKontrol()
		Dim LicanceMac As String = OpsiyonelStr("LisansKey")

		Try
			' A value that cannot be decrypted is treated like an empty key, and the code falls
			' through to the other sources.
			LicanceMac = Crypto.DeCrypto(LicanceMac)
		Catch ex As Exception
			LicanceMac = String.Empty
		End Try

		If Not String.IsNullOrEmpty(LicanceMac) Then
			' The stored key must have exactly three '|'-separated fields. The third field is
			' accepted only if it exactly matches, case included, an address of an adapter present
			' now, so a key from another machine is ignored here.
			If LicanceMac.Split("|").Count = 3 Then
				If Not String.IsNullOrEmpty(LicanceMac.Split("|")(2)) Then
					If MacListesi.IndexOf(LicanceMac.Split("|")(2)) >= 0 Then
						Return LicanceMac.Split("|")(2)
					End If
				End If
			End If
		End If


		Dim sonuc As String = String.Empty
		Try
			Dim lsKeyMac As String = String.Empty
			Dim lisansOk As Boolean
			Dim lsIPTalepGuncel As Boolean
			DLLModulu.LisansAnahtariKontrol(lisansOk, lsIPTalepGuncel, lsKeyMac)

			' Both flags must be true before the address reported by the licence check is used;
			' otherwise the adapters are scanned.
			If lisansOk AndAlso lsIPTalepGuncel Then
				sonuc = lsKeyMac
				Return sonuc
			End If

			sonuc = String.Empty

			Dim AdapterList As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()

			' Adapters without a hardware address give an empty string from
			' PhysicalAddress.ToString, so the Trim checks skip them. Within each adapter type,
			' the first match in enumeration order wins.
			For i As Integer = 0 To AdapterList.Count - 1
				If AdapterList(i).NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Wireless80211 AndAlso Not String.IsNullOrEmpty(Microsoft.VisualBasic.Trim(AdapterList(i).GetPhysicalAddress().ToString)) Then
					sonuc = AdapterList(i).GetPhysicalAddress().ToString()
					Exit For
				End If
			Next

			If String.IsNullOrEmpty(sonuc) Then
				For i As Integer = 0 To AdapterList.Count - 1
					If AdapterList(i).NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Ethernet AndAlso Not String.IsNullOrEmpty(Microsoft.VisualBasic.Trim(AdapterList(i).GetPhysicalAddress().ToString)) Then
						sonuc = AdapterList(i).GetPhysicalAddress().ToString()
						Exit For
					End If
				Next
			End If

			If String.IsNullOrEmpty(sonuc) Then
				For i As Integer = 0 To AdapterList.Count - 1
					If Not String.IsNullOrEmpty(Microsoft.VisualBasic.Trim(AdapterList(i).GetPhysicalAddress().ToString)) Then
						sonuc = AdapterList(i).GetPhysicalAddress().ToString()
						Exit For
					End If
				Next
			End If
		Catch ex As Exception
			sonuc = String.Empty
		End Try

		Return sonuc
	End Function

	''' <summary>
	''' Lists the non-empty addresses of all adapters, in enumeration order and in
	''' PhysicalAddress.ToString form, so the items compare directly with MacAdresiBul's values. If
	''' enumeration fails, the list built so far, possibly empty, is returned instead of an error.
	''' </summary>
	Public Function MacListesi() As List(Of String)
		AyarKontrol()
		MacListesi = New List(Of String)
		Try

			Dim AdapterList As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()

			For i As Integer = 0 To AdapterList.Count - 1
				If Not String.IsNullOrEmpty(Microsoft.VisualBasic.Trim(AdapterList(i).GetPhysicalAddress().ToString)) Then
					MacListesi.Add(AdapterList(i).GetPhysicalAddress().ToString)
				End If
			Next

		Catch ex As Exception
		End Try
	End Function

	''' <summary>
	''' Exe'nin dosya adını bulur.
	''' </summary>
	''' <param name="UzantiSil">Adı belirtir iken .exe'yi de alırsa True, almazsa False ayarlayın.</param>
	''' <returns>Eğer UzantiSil True ise özantı alınmadan, fals ise özantı ile birlikte verir. Dosya ismini okuyamazsa varsayılan olarak TorriFenDesignerMod adını verir</returns>
	Public Function ExeAdiBul(Optional ByVal UzantiSil As Boolean = True) As String
		AyarKontrol()
		Try

			Dim f As New FileInfo(Assembly.GetEntryAssembly.Location) ' Exe dosyasının bulunduğu yol f bekleyeceğdir.

			' The extension length, for example 4 for ".exe", is the number of characters
			' KarakterSil cuts from the end, so "App.exe" gives "App".
			If UzantiSil = True Then
				Return KarakterSil(f.Name, f.Extension.Length, Enums.KarakterAlSil.Sondan)
			Else
				Return f.Name
			End If

		Catch ex As Exception
			' Also reached when there is no entry assembly, since Location is then read from
			' Nothing.
			Return "TorriFenDesignerMod"
		End Try
	End Function

	''' <summary>
	''' Builds one message from the whole exception chain, innermost first and one per line. For A
	''' wrapping B wrapping C the result is "C", "B", "A" on separate lines. An empty string is
	''' returned only for Nothing.
	''' </summary>
	Public Function HataMesajiVer(ByVal ex As Exception) As String
		If ex Is Nothing Then Return String.Empty
		Dim MesajStr As String = String.Empty
		' A type-load failure keeps its real causes in LoaderExceptions, which InnerException does
		' not show. Each loader message is followed by its own inner chain, then the exception's
		' own inner chain follows, and its own message comes last.
		If TypeOf ex Is ReflectionTypeLoadException Then
			Dim typeLoadException As ReflectionTypeLoadException = CType(ex, ReflectionTypeLoadException)
			Dim sb As String = String.Empty

			For Each exSub As Exception In typeLoadException.LoaderExceptions
				If Not String.IsNullOrEmpty(MesajStr) Then MesajStr &= ControlChars.NewLine
				MesajStr &= exSub.Message
				sb = HataMesajiVer(exSub.InnerException)
				If Not String.IsNullOrEmpty(sb) Then
					If Not String.IsNullOrEmpty(MesajStr) Then MesajStr &= ControlChars.NewLine
					MesajStr &= sb
				End If
			Next
			sb = HataMesajiVer(typeLoadException.InnerException)
			If Not String.IsNullOrEmpty(sb) Then
				If Not String.IsNullOrEmpty(MesajStr) Then MesajStr &= ControlChars.NewLine
				MesajStr &= sb
			End If
		Else
			MesajStr = HataMesajiVer(ex.InnerException)
		End If


		If String.IsNullOrEmpty(MesajStr) Then
			MesajStr = ex.Message
		Else
			MesajStr = MesajStr & ControlChars.NewLine & ex.Message
		End If

		Return MesajStr
	End Function

	''' <summary>
	''' Starts Guncelle.exe from AppPath with the hidden-restart switch plus the current launch
	''' parameters, for example "/gizliyenidenbaslat x" when AppStr is "x". It does nothing if the
	''' file is missing, ignores a failed start and does not close the running program.
	''' </summary>
	Public Sub ProgramiYenidenBaslat()
		Dim AppStr As String = AppExecParameterStr()
		Dim YoleKitStr As String = System.IO.Path.Combine(AppPath, "Guncelle.exe")

		If System.IO.File.Exists(YoleKitStr) Then
			Dim NewProcessStartInfo As New ProcessStartInfo(YoleKitStr)
			NewProcessStartInfo.Arguments = "/gizliyenidenbaslat" & IIf(String.IsNullOrEmpty(AppStr), String.Empty, " " & AppStr)

			Try
				Process.Start(NewProcessStartInfo)
			Catch ex As Exception
			End Try
		End If
	End Sub

	''' <summary>
	''' Returns a new Font on each call, so the caller owns it and should dispose it.
	''' </summary>
	Public Function KalinYaziFontu() As Font
		Return New Font(AppearanceObject.DefaultFont.Name, AppearanceObject.DefaultFont.Size, FontStyle.Bold)
	End Function

	''' <summary>
	''' C must be a Control, because the non-public Events property is read from Control. Disposing
	''' that EventHandlerList drops every handler stored in it, while events kept in their own
	''' fields are not affected.
	''' </summary>
	Public Sub NesneEventlariKaldir(ByVal C As Object)
		Dim eventList As System.ComponentModel.EventHandlerList = DirectCast(GetType(Control).GetProperty("Events", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(C, Nothing), System.ComponentModel.EventHandlerList)
		GetType(System.ComponentModel.EventHandlerList).GetMethod("Dispose").Invoke(eventList, Nothing)
	End Sub

	''' <summary>
	''' Shared shell for the grid viewers: a 700x500 centred window, closed with Escape while the
	''' form itself has the key. The grid handles its own Escape, because it takes the keys while it
	''' has focus.
	''' </summary>
	Private Function DataTableSorguFormGetir() As System.Windows.Forms.Form
		DataTableSorguFormGetir = New Form
		DataTableSorguFormGetir.Icon = Ayarlar.ProgramIcon
		DataTableSorguFormGetir.StartPosition = FormStartPosition.CenterScreen
		DataTableSorguFormGetir.Height = 500
		DataTableSorguFormGetir.Width = 700

		AddHandler DataTableSorguFormGetir.FormClosed, Sub(s As Object, e As FormClosedEventArgs)
														   ' Size and position are always saved under the
														   ' DataTableShow key, whichever key was used to
														   ' restore them.
														   FormLocSize.Kaydet(DirectCast(s, Form), "Gorunum", "DataTableShow")
													   End Sub

		AddHandler DataTableSorguFormGetir.KeyDown, Sub(s As Object, ea As KeyEventArgs)
														If Not (s Is Nothing OrElse ea Is Nothing) AndAlso ea.KeyCode = Keys.Escape Then
															DirectCast(s, Form).Close()
														End If
													End Sub

	End Function
	''' <summary>
	''' Modeless: the form is shown and not disposed here, since a modeless form disposes itself
	''' when closed. A Nothing table gives an empty title and an empty grid.
	''' </summary>
	Public Sub DataTableShow(ByVal Dt As DataTable)
		Dim frm As Form = DataTableSorguFormGetir()

		FormLocSize.Ayarla(frm, "Gorunum", "DataTableShow")

		If Dt Is Nothing = False Then frm.Text = Dt.TableName Else frm.Text = String.Empty

		Dim Grid As New GridControl
		Grid.Dock = DockStyle.Fill
		Grid.DataSource = Dt

		AddHandler Grid.ProcessGridKey, Sub(s As Object, ea As KeyEventArgs)
											If Not (s Is Nothing OrElse ea Is Nothing) AndAlso ea.KeyCode = Keys.Escape Then
												frm.Close()
											End If
										End Sub

		AddHandler Grid.ViewRegistered, Sub(sender, e)
											e.View.BorderStyle = BorderStyles.NoBorder
										End Sub

		frm.Controls.Add(Grid)
		frm.Show()

	End Sub
	''' <summary>
	''' Modal twin of DataTableShow. It is disposed explicitly because ShowDialog does not dispose a
	''' form when it closes.
	''' </summary>
	Public Sub DataTableShowDialog(ByVal Dt As DataTable)
		Dim frm As Form = DataTableSorguFormGetir()

		FormLocSize.Ayarla(frm, "Gorunum", "DataTableShowDialog")

		If Dt Is Nothing = False Then frm.Text = Dt.TableName Else frm.Text = String.Empty

		Dim Grid As New GridControl
		Grid.Dock = DockStyle.Fill
		Grid.DataSource = Dt

		AddHandler Grid.ProcessGridKey, Sub(s As Object, ea As KeyEventArgs)
											If Not (s Is Nothing OrElse ea Is Nothing) AndAlso ea.KeyCode = Keys.Escape Then
												frm.Close()
											End If
										End Sub

		AddHandler Grid.ViewRegistered, Sub(sender, e)
											e.View.BorderStyle = BorderStyles.NoBorder
										End Sub

		frm.Controls.Add(Grid)
		frm.ShowDialog()
		frm.Dispose()

	End Sub

	''' <summary>
	''' The grid with the data takes the top 70 percent, and a read-only memo with the query text
	''' takes the bottom 30 percent.
	''' </summary>
	Private Function DataTableSorguLayoutGetir(ByVal Dt As DataTable, ByVal SQ As String) As TableLayoutPanel
		DataTableSorguLayoutGetir = New TableLayoutPanel With {.RowCount = 2, .ColumnCount = 1, .Dock = DockStyle.Fill}

		With DataTableSorguLayoutGetir
			.ColumnStyles.Clear()
			.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
			.RowStyles.Clear()
			.RowStyles.Add(New RowStyle(SizeType.Percent, 70))
			.RowStyles.Add(New RowStyle(SizeType.Percent, 30))
		End With

		Dim Grid As New GridControl
		Grid.Dock = DockStyle.Fill
		Grid.DataSource = Dt
		AddHandler Grid.ViewRegistered, Sub(sender, e)
											e.View.BorderStyle = BorderStyles.NoBorder
										End Sub

		DataTableSorguLayoutGetir.Controls.Add(Grid)
		DataTableSorguLayoutGetir.SetRow(Grid, 0)
		DataTableSorguLayoutGetir.SetColumn(Grid, 0)


		Dim Memo As New MemoEdit
		Memo.Properties.ReadOnly = True
		Memo.EditValue = SQ
		Memo.Dock = DockStyle.Fill
		Memo.BorderStyle = BorderStyles.NoBorder

		DataTableSorguLayoutGetir.Controls.Add(Memo)
		DataTableSorguLayoutGetir.SetRow(Memo, 1)
		DataTableSorguLayoutGetir.SetColumn(Memo, 0)


	End Function
	''' <summary>
	''' Nothing is shown when Sql_Tablo returns Nothing. Unlike DataTableShow, no saved size is
	''' restored here and the grid has no Escape handler.
	''' </summary>
	Public Sub SqlSorguShow(ByVal SQ As String)
		Dim dt As DataTable = Sql_Tablo(SQ, True, False)
		If dt Is Nothing Then Exit Sub

		Dim frm As Form = DataTableSorguFormGetir()
		frm.Text = dt.TableName

		Dim Panel As TableLayoutPanel = DataTableSorguLayoutGetir(dt, SQ)

		frm.Controls.Add(Panel)

		frm.Show()
	End Sub


	''' <summary>
	''' Modal version of SqlSorguShow, disposed after it closes for the same reason as
	''' DataTableShowDialog.
	''' </summary>
	Public Sub SqlSorguShowDialog(ByVal SQ As String)
		Dim dt As DataTable = Sql_Tablo(SQ, True, False)
		If dt Is Nothing Then Exit Sub

		Dim frm As Form = DataTableSorguFormGetir()
		frm.Text = dt.TableName

		Dim Panel As TableLayoutPanel = DataTableSorguLayoutGetir(dt, SQ)

		frm.Controls.Add(Panel)

		frm.ShowDialog()
		frm.Dispose()
	End Sub
	''' <summary>
	''' The CursorGoster overloads ignore the lock and always set the cursor. The two-argument
	''' overload also sets or clears the lock, which makes it a way to release a lock taken by
	''' CursorGosterWait(True).
	''' </summary>
	Public Sub CursorGoster(ByVal Cursor As Cursor)
		Cursor.Current = Cursor
	End Sub
	Public Sub CursorGoster(ByVal Cursor As Cursor, ByVal kilitli As Boolean)
		Cursor.Current = Cursor
		CursorGosterKilit = kilitli
	End Sub

	''' <summary>
	''' Module-wide lock state shared by every caller. While it is True, the plain Wait and Default
	''' calls do nothing.
	''' </summary>
	Dim _CursorGosterKilit As Boolean

	Public Property CursorGosterKilit As Boolean
		Get
			Return _CursorGosterKilit
		End Get
		Set(ByVal value As Boolean)
			_CursorGosterKilit = value
		End Set
	End Property

	Public Sub CursorGosterWait()
		If CursorGosterKilit Then Exit Sub
		Cursor.Current = Cursors.WaitCursor
	End Sub
	''' <summary>
	''' The lock is taken only when this call sets the cursor, so a lock already held is not
	''' affected.
	''' </summary>
	Public Sub CursorGosterWait(ByVal kilitle As Boolean)
		If CursorGosterKilit Then Exit Sub
		Cursor.Current = Cursors.WaitCursor
		If kilitle Then CursorGosterKilit = True
	End Sub
	''' <summary>
	''' Restores the normal cursor unless a caller holds the lock, so nested work cannot clear a
	''' locked wait cursor too early.
	''' </summary>
	Public Sub CursorGosterDefault()
		If CursorGosterKilit Then Exit Sub
		Cursor.Current = Cursors.Default
	End Sub
End Module
