' Stand-in for the Netsis ERP's COM kernel NetOpenX50.Kernel: answers its version and frees nothing.
<Assembly: AssemblyVersion("5.0.0.0")>

<ProgId("NetOpenX50.Kernel")>
Public Class Kernel

    ' The version of the kernel, here this stand-in assembly's own.
    Public ReadOnly Property Version As String
        Get
            Return GetType(Kernel).Assembly.GetName().Version.ToString()
        End Get
    End Property

    Public Sub FreeNetsisLibrary()
    End Sub

End Class
