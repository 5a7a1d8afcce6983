' Compiles Visual Basic source text in memory at run time and creates objects from the result. The
' constructor fills the CompilerParameters with the executing assembly, System.Data, System.Xml
' and the loaded GAC assemblies, and seeds the import list with this class's namespace. AddImport
' and AddReference extend these before a compile. Run(Object) puts one Imports line per entry in
' front of the code, compiles it, and stores the assembly in SonAsm. On errors it clears SonAsm
' and throws a single message that lists every error. CreateInstance therefore needs a successful
' Run first.
Imports System.Reflection
Imports System.Activator

Public Class NFScript

    Private CodeRunner As New Microsoft.VisualBasic.VBCodeProvider
    Private Parameters As New System.CodeDom.Compiler.CompilerParameters
    Private ImportListe As New System.Collections.Generic.List(Of String)
    Private Property SonAsm As Assembly = Nothing
    Public Property CompileResults As System.CodeDom.Compiler.CompilerResults = Nothing
    Public Sub New()
        Tanimlamalar()
    End Sub
    Private Sub Tanimlamalar()
        Dim myAsm As Assembly = Reflection.Assembly.GetExecutingAssembly() ' mycalling assembly çalışmıyor
        ' The compiled assembly is loaded in memory instead of being written to an output path.
        Parametre.GenerateInMemory = True
        ' Referencing this library's own file lets scripts use its types.
        Parametre.ReferencedAssemblies.Add(myAsm.Location)
        Parametre.ReferencedAssemblies.Add("System.Data.dll")
        Parametre.ReferencedAssemblies.Add("System.Xml.dll")
        For i As Integer = 0 To My.Application.Info.LoadedAssemblies.Count - 1
            ' Skips GAC assemblies whose file name already matches an entry, such as
            ' System.Data.dll added just above.
            If My.Application.Info.LoadedAssemblies.Item(i).GlobalAssemblyCache AndAlso Not AsmVarMi(My.Application.Info.LoadedAssemblies.Item(i).GetName.Name & ".dll") Then
                Parametre.ReferencedAssemblies.Add(My.Application.Info.LoadedAssemblies.Item(i).Location)
            End If
        Next

        ' Scripts can name types from this class's namespace without qualifying them.
        ImportListe.Add(GetType(NFScript).Namespace)
    End Sub
    Public Sub AddImport(ByVal ClassName As String)
        ' A namespace already in the list is not added again; a repeated Imports line does not compile.
        If Not ImportListe.Contains(ClassName) Then ImportListe.Add(ClassName)
    End Sub
    Public Sub AddReference(AsmName As String)
        ' Duplicates are detected by AsmVarMi, so adding the same assembly twice has no effect.
        If Not AsmVarMi(AsmName) Then
            Parametre.ReferencedAssemblies.Add(AsmName)
        End If
    End Sub
    ''' <summary>
    ''' Matches an entry case-insensitively, either as the whole string or, for entries that are
    ''' existing file paths, by file name, so a full path ending in \System.Xml.dll matches
    ''' "System.Xml.dll".
    ''' </summary>
    Private Function AsmVarMi(AsmName As String) As Boolean
        For i As Integer = 0 To Parametre.ReferencedAssemblies.Count - 1
            If System.String.Compare(AsmName, Parametre.ReferencedAssemblies.Item(i), True) = 0 Then Return True
            If System.IO.File.Exists(Parametre.ReferencedAssemblies.Item(i)) Then
                If System.String.Compare(AsmName, New IO.FileInfo(Parametre.ReferencedAssemblies.Item(i)).Name, True) = 0 Then Return True
            End If
        Next
        Return False
    End Function

    Public ReadOnly Property Compiler() As Microsoft.VisualBasic.VBCodeProvider
        Get
            Return CodeRunner
        End Get
    End Property
    ''' <summary>
    ''' Assigning a new object drops the references and settings added in the constructor; the next
    ''' Run compiles with it.
    ''' </summary>
    Public Property Parametre() As System.CodeDom.Compiler.CompilerParameters
        Get
            Return Parameters
        End Get
        Set(ByVal value As System.CodeDom.Compiler.CompilerParameters)
            Parameters = value
        End Set
    End Property
    Public Function Run(ClassName As String, Code As String) As Object
        ' Compiles through the Object overload, then creates ClassName from the new assembly; the
        ' name must include any namespace declared in the script.
        Return Run(CObj(Code)).CreateInstance(ClassName)
    End Function
    Public Function CreateInstance(ClassName As String) As Object
        If SonAsm Is Nothing Then Throw New Exception("Script çalıştırılmadan bir tür üretilemez!")
        ' Assembly.CreateInstance returns Nothing when no type has that name.
        Return SonAsm.CreateInstance(ClassName)
    End Function
    Public Function Run(Code As Object) As Assembly

        ' Imports statements must come before all other code, so the entries are joined one per
        ' line and the script follows.
        If ImportListe.Count > 0 Then
            Dim Liste As String = String.Empty
            For i As Integer = 0 To ImportListe.Count - 1
                If Not String.IsNullOrEmpty(Liste) Then Liste = Liste & vbNewLine
                Liste = Liste & "Imports " & ImportListe(i)
            Next
            Liste = Liste & (vbNewLine & Code)
            Code = Liste
        End If

        ' The compile uses whatever Parameters holds at this moment, including later AddReference
        ' calls.
        CompileResults = CodeRunner.CompileAssemblyFromSource(Parameters, New String() {Code})
        If Not CompileResults.Errors.HasErrors Then
            SonAsm = CompileResults.CompiledAssembly
            Return SonAsm
        Else
            Dim ALL_Errors As String = String.Empty
            For i As Integer = 0 To CompileResults.Errors.Count - 1
                If Not String.IsNullOrEmpty(ALL_Errors) Then ALL_Errors = ALL_Errors & vbNewLine
                ' Reported line numbers count the prepended Imports lines, so they sit
                ' ImportListe.Count lines below the caller's own code.
                ALL_Errors = ALL_Errors & String.Format("Hata ({0}): Satır: {1} Sutun: {2}, {3}", CompileResults.Errors(i).ErrorNumber, CompileResults.Errors(i).Line, CompileResults.Errors(i).Column, CompileResults.Errors(i).ErrorText)
            Next
            ' Clearing SonAsm makes CreateInstance throw after a failed compile rather than build
            ' types from an earlier script.
            SonAsm = Nothing
            Throw New Exception("Script çalıştırılırken hata oluştu!" & vbNewLine & ALL_Errors)
        End If
    End Function

End Class
