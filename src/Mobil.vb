' Provides static helpers for a portable Windows device: setting the display backlight through a
' device control call, reading the primary screen's orientation and size, and reading battery
' state from SystemInformation.PowerStatus. The brightness path runs from EkranParlaklik, which
' fills the nested BRIGHTNESS structure, into ClsEkranIsik.SetBrightness, which opens the LCD
' device, sends the structure and closes the handle.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.SystemInformation

Public Class Mobil
    ''' <summary>
    ''' Pilde sets the on-battery (DC) level and Sarjda the mains (AC) level; both land in Byte
    ''' fields, so only 0–255 can be held.
    ''' </summary>
    Public Shared Sub EkranParlaklik(ByVal Pilde As Integer, ByVal Sarjda As Integer)
        Dim b As New ClsEkranIsik.BRIGHTNESS
        b.ucDCBrightness = Pilde
        b.ucACBrightness = Sarjda
        ClsEkranIsik.SetBrightness(b)
    End Sub
    Public Shared Function EkranDikeyMi() As Boolean
        ' Portrait is reported only when height strictly exceeds width, so a square screen counts
        ' as landscape.
        Return Screen.PrimaryScreen.Bounds.Height > Screen.PrimaryScreen.Bounds.Width
    End Function
    Public Shared Function EkranBoyutu() As Drawing.Size
        Return Screen.PrimaryScreen.Bounds.Size
    End Function
    Public Class Pil
        Public Shared Function Yuzde() As Integer
            ' BatteryLifePercent is a fraction from 0 to 1, so 0.47 becomes 47.
            Return PowerStatus.BatteryLifePercent * 100
        End Function
        Public Shared Function Durum() As BatteryChargeStatus
            Return PowerStatus.BatteryChargeStatus
        End Function
        Public Shared Function KalanZaman() As Integer
            ' Seconds of battery life left; PowerStatus gives -1 when the time is unknown, for
            ' example while on mains power.
            Return PowerStatus.BatteryLifeRemaining
        End Function
        Public Shared Function DolumaKalanZaman() As Integer
            ' Returns the full-charge battery lifetime in seconds (-1 when unknown), not the time
            ' left until charging completes.
            Return PowerStatus.BatteryFullLifetime
        End Function
    End Class
    Private Class ClsEkranIsik
        Private Declare Auto Function CreateFile Lib "kernel32" Alias "CreateFile" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
        Private Declare Auto Function DeviceIoControl Lib "kernel32" Alias "DeviceIoControl" (ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As BRIGHTNESS, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
        Private Declare Auto Function CloseHandle Lib "kernel32" Alias "CloseHandle" (ByVal hObject As IntPtr) As Boolean
        Private Const GENERIC_READ = &H80000000
        Private Const SHARE_ALL = &H7
        Private Const OPEN_EXISTING = 3
        Private Const IOCTL_VIDEO_SET_DISPLAY_BRIGHTNESS = &H23049C
        Public Shared Sub SetBrightness(ByRef Brightness As BRIGHTNESS)
            Dim Tutamac As IntPtr
            Dim Name As String = "\\.\LCD"
            ' Opens the existing LCD device with read access and all sharing modes, so other
            ' holders of the device do not block the call.
            Tutamac = CreateFile(Name, GENERIC_READ, SHARE_ALL, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
            ' The structure is passed by reference; Marshal.SizeOf gives 3 bytes for its three
            ' Byte fields.
            DeviceIoControl(Tutamac, IOCTL_VIDEO_SET_DISPLAY_BRIGHTNESS, Brightness, Marshal.SizeOf(Brightness), IntPtr.Zero, 0, Nothing, IntPtr.Zero)
            CloseHandle(Tutamac)
        End Sub
        ''' <summary>
        ''' Field order is the memory layout sent to the driver: policy, then AC, then DC.
        ''' </summary>
        Public Structure BRIGHTNESS
            Public ucDisplayPolicy As Byte
            Public ucACBrightness As Byte
            Public ucDCBrightness As Byte
        End Structure

    End Class
End Class
