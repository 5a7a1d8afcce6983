' Turns painting of a control off and on by sending WM_SETREDRAW to its window, so many changes
' can be made without flicker. ResumeDraw also calls Refresh so changes made while suspended get
' painted.
Imports System.Runtime.InteropServices

Partial Public Module Genel
    Public Class NesneCizimKontrol
        Private Const WM_SETREDRAW As Integer = 11

        <DllImport("user32.dll", EntryPoint:="SendMessage")>
        Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Boolean, ByVal lParam As Integer) As Integer
        End Function

        Public Shared Sub SuspendDraw(Nesne As Control)
            SendMessage(Nesne.Handle, WM_SETREDRAW, False, 0)
        End Sub

        Public Shared Sub ResumeDraw(Nesne As Control)
            SendMessage(Nesne.Handle, WM_SETREDRAW, True, 0)
            Nesne.Refresh()
        End Sub
    End Class
End Module
