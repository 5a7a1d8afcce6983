''' <summary>
''' Sub-application chooser (AppNameKontrol with the AppSec switch). The sub-applications are
''' the per-executable folders under the program's registry key (HKCU\Software\AppName, or
''' HKCR\AppName with RootIleCalis), that is every subkey but the shared Gorunum and ConsoleParam
''' folders. The one saved as SonSeciliApp is preselected.
''' </summary>
Public Class Form_AppSec
    Private Shared ReadOnly OrtakKlasorler As String() = {"Gorunum", "ConsoleParam"}

    Public Sub New()
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills CMB_UYGULAMA. False when the registry cannot be read.
    ''' </summary>
    Public Function Listele() As Boolean
        Try
            Dim Uygulama As String = If(String.IsNullOrEmpty(RegeditIslemleri.AppName), My.Application.Info.AssemblyName, RegeditIslemleri.AppName)
            Dim Anahtar As Microsoft.Win32.RegistryKey
            If RegeditIslemleri.RootIleCalis Then
                Anahtar = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Uygulama)
            Else
                Anahtar = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & Uygulama)
            End If

            Dim Adlar As New List(Of String)
            If Anahtar IsNot Nothing Then
                For Each Ad As String In Anahtar.GetSubKeyNames
                    If Not OrtakKlasorler.Contains(Ad, StringComparer.OrdinalIgnoreCase) Then Adlar.Add(Ad)
                Next
                Anahtar.Close()
            End If

            CMB_UYGULAMA.Properties.Items.Clear()
            For Each Ad As String In Adlar
                CMB_UYGULAMA.Properties.Items.Add(Ad)
            Next
            Dim SonSecili As String = RegeditIslemleri.OpsiyonelStrOrtak("SonSeciliApp", String.Empty, My.Application.Info.AssemblyName)
            ' Mono's registry gives key names in lower case (by the current culture), so both are lowered to match.
            Dim Secili As String = Adlar.FirstOrDefault(Function(a) a.ToLower = SonSecili?.ToLower)
            If Adlar.Count > 0 Then CMB_UYGULAMA.EditValue = If(Secili, Adlar(0))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
