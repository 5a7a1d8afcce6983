' Shows an exception's details in a dialog with tabs, and lets the user copy the message or mail
' it to support. The constructors store the exception, and the Load handler fills the header
' fields and the three tabs: stack trace, inner exception tree and extra properties. Each tab
' loader only fills its control once, so it can safely be called again when a tab is selected. The
' shared HataGosterilecekMi lets callers decide beforehand whether an exception should be shown at
' all.
Imports System.Reflection

Public Class Form_HataGoster

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        ' Escape closes the dialog but the key is still passed to the base handler.
        If keyData = Keys.Escape Then Close()
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Property Hata As System.Exception = Nothing
    ''' <summary>
    ''' Leaves Hata as Nothing, so the property must be set before Load or the type shows as unknown
    ''' and the other fields stay empty.
    ''' </summary>
    Public Sub New()
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
        ' InitializeComponent() çağrısından sonra her türlü başlatma işlemini ekleyin.
        BgWorkerTemaKontrol()

        Text = "Hata"
        Icon = Ayarlar.ProgramIcon
        ' Hides the splash screen and restores the default cursor so the dialog is visible and
        ' usable even when the error happens during startup or a busy operation.
        SplashScreen.Gizle()
        CursorGosterDefault(True)
    End Sub
    Public Sub New(_Hata As System.Exception)
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
        ' InitializeComponent() çağrısından sonra her türlü başlatma işlemini ekleyin.
        BgWorkerTemaKontrol()

        Text = "Hata"
        Icon = Ayarlar.ProgramIcon
        Hata = _Hata
        SplashScreen.Gizle()
        CursorGosterDefault(True)
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        HataGoster()
    End Sub

    Private Sub HataGoster()
        If Hata Is Nothing Then
            TXT_HATATIPI.Text = "Bilinmiyor"
        Else
            TXT_HATATIPI.Text = Hata.GetType.FullName
        End If
        If Hata IsNot Nothing Then
            TXT_MESAJ.Text = Hata.Message
            TXT_KAYNAK.Text = Hata.Source
            TXT_METOT.Text = GetTargetMethodFormat(Hata)
            TXT_YARDIM.Text = Hata.HelpLink
            ' All three loaders run before the visibility checks below, so each tab's page is
            ' hidden when its control ended up empty.
            StGoster()
            IEGoster()
            DigerGoster()
            TAB_STACKTRACE.PageVisible = DGV_ST.DataRowCount > 0
            TAB_INNEREXTRACE.PageVisible = TREE_IE.Nodes.Count > 0
            ' The extra-info tab is visible whenever Source is non-empty, because DigerGoster
            ' always adds a Source row in that case.
            TAB_DIGER.PageVisible = DGV_DIGER.DataRowCount > 0
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when Source contains "DevExpress.Utils" and the target method text
    ''' contains both "DevExpress.Utils.TouchHelpers" and "CheckEnableTouchSupportCore". Any other
    ''' combination returns True.
    ''' </summary>
    Public Shared Function HataGosterilecekMi(Hata As Exception) As Boolean
        Dim TargetMt As String = GetTargetMethodFormat(Hata)
        Return Hata.Source.IndexOf("DevExpress.Utils") < 0 OrElse
               TargetMt.IndexOf("DevExpress.Utils.TouchHelpers") < 0 OrElse
               TargetMt.IndexOf("CheckEnableTouchSupportCore") < 0
    End Function
    Private Sub StGoster()
        If Hata Is Nothing Then GC_ST.DataSource = Nothing : Exit Sub
        ' A non-null DataSource means the grid was already filled, so repeated calls from tab
        ' changes do nothing.
        If GC_ST.DataSource Is Nothing Then
            If String.IsNullOrEmpty(Hata.StackTrace) Then GC_ST.DataSource = Nothing : Exit Sub

            ' Splits on LF and then strips stray CRs. For example, "  at A.B()\r\n  at C.D()\r\n"
            ' splits into three pieces, the empty last piece is skipped, and this gives two rows.
            Dim ST() As String = New StackTrace(Hata, True).ToString.Split(ControlChars.Lf)
            Dim DT As DataTable = New DataTable
            DT.Columns.Add(Col_STMetot.FieldName)
            For Each Line As String In ST
                Line = Replace(Line, ControlChars.CrLf, String.Empty)
                Line = Replace(Line, ControlChars.Lf, String.Empty)
                Line = Replace(Line, ControlChars.Cr, String.Empty)
                If String.IsNullOrEmpty(Line) Then Continue For
                DT.Rows.Add(Line)
            Next
            GC_ST.DataSource = DT
        End If
    End Sub
    Private Sub IEGoster()
        ' Existing nodes mean the tree was already built.
        If Hata Is Nothing OrElse TREE_IE.Nodes.Count > 0 Then Exit Sub
        Dim Ex As Exception = Hata
        Dim NdEx, Nd As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim TargetMt As String
        TREE_IE.BeginUpdate()
        Do Until Ex Is Nothing
            ' NdEx starts as Nothing, so the outermost exception becomes a root node. Each inner
            ' exception is then nested under the node of the exception that wraps it.
            If NdEx Is Nothing Then
                NdEx = TREE_IE.Nodes.Add(Ex.GetType.FullName)
            Else
                NdEx = NdEx.Nodes.Add(Ex.GetType.FullName)
            End If
            NdEx.SetValue(0, Ex.GetType.FullName)
            Nd = NdEx.Nodes.Add(Ex.Message)
            Nd.SetValue(0, Ex.Message)

            LoaderExGoster(Nd, Ex)

            TargetMt = GetTargetMethodFormat(Ex)
            ' Under each exception node the children come in this order: message, target method,
            ' then the next inner exception's node. For example, A wrapping B gives A > [message,
            ' method, B > [message, method]].
            NdEx.Nodes.Add(TargetMt).SetValue(0, TargetMt)
            Ex = Ex.InnerException
        Loop
        TREE_IE.ExpandAll()
        TREE_IE.EndUpdate()
    End Sub
    ''' <summary>
    ''' Recursion ends on Nothing. Inner levels are called with True so each one adds its own
    ''' message before its children. An ordinary exception adds nothing of its own here: its message
    ''' and inner chain are already shown by IEGoster.
    ''' </summary>
    Private Sub LoaderExGoster(Node As DevExpress.XtraTreeList.Nodes.TreeListNode, Ex As Exception, Optional ExMesYaz As Boolean = False)
        If Ex Is Nothing Then Exit Sub
        Dim _Nd As DevExpress.XtraTreeList.Nodes.TreeListNode
        If ExMesYaz Then
            _Nd = Node.Nodes.Add(Ex.Message)
            _Nd.SetValue(0, Ex.Message)
        End If
        If TypeOf Ex Is ReflectionTypeLoadException Then
            For Each _Ex As Exception In DirectCast(Ex, ReflectionTypeLoadException).LoaderExceptions
                _Nd = Node.Nodes.Add(_Ex.Message)
                _Nd.SetValue(0, _Ex.Message)
                LoaderExGoster(_Nd, _Ex.InnerException, True)
            Next
        ElseIf ExMesYaz Then
            ' _Nd is the message node added above (ExMesYaz is True here), so this exception's
            ' inner chain nests beneath its own message.
            LoaderExGoster(_Nd, Ex.InnerException, True)
        End If
    End Sub
    Private Sub DigerGoster()
        If Hata Is Nothing OrElse GC_DIGER.DataSource IsNot Nothing Then Exit Sub
        Dim Ht As Hashtable = GetCustomExceptionInfo(Hata)
        Dim DE As IDictionaryEnumerator = Ht.GetEnumerator
        Dim DT As DataTable = New DataTable
        DT.Columns.Add("ADI")
        DT.Columns.Add("ACIKLAMA")
        ' Properties with a Nothing value are left out of the grid.
        Do While DE.MoveNext
            If DE.Value Is Nothing Then Continue Do
            DT.Rows.Add(DE.Key.ToString, DE.Value.ToString)
        Loop
        If Not String.IsNullOrEmpty(Hata.Source) Then
            DT.Rows.Add("Source", Hata.Source)
        End If
        GC_DIGER.DataSource = DT
    End Sub
    Private Shared Function GetCustomExceptionInfo(Ex As Exception) As Hashtable
        Dim Results As New Hashtable
        Dim PIEx As PropertyInfo
        ' Keeps only properties whose names the base Exception type does not declare. For
        ' ArgumentException, ParamName is kept and Message is dropped.
        For Each PI As PropertyInfo In Ex.GetType.GetProperties()
            PIEx = GetType(Exception).GetProperty(PI.Name)
            If PIEx Is Nothing Then Results.Add(PI.Name, PI.GetValue(Ex, Nothing))
        Next
        Return Results
    End Function
    Private Shared Function GetTargetMethodFormat(Ex As Exception) As String
        If Ex Is Nothing Then Return String.Empty
        If Ex.TargetSite Is Nothing Then Return String.Empty
        If Ex.TargetSite.DeclaringType Is Nothing Then Return String.Empty
        If Ex.TargetSite.DeclaringType.Assembly Is Nothing Then Return String.Empty
        ' Produces text such as "[MyLib]MyLib.Helper:Load()". It returns an empty string whenever
        ' any link from TargetSite to its assembly is missing.
        Return "[" & Ex.TargetSite.DeclaringType.Assembly.GetName.Name & "]" & Ex.TargetSite.DeclaringType.ToString & ":" & Ex.TargetSite.Name & "()"

    End Function

    ''' <summary>
    ''' Loads a tab's contents as the tab is being selected. The loaders' own guards keep this from
    ''' rebuilding anything.
    ''' </summary>
    Private Sub TC_SelectedPageChanging(sender As Object, e As DevExpress.XtraTab.TabPageChangingEventArgs)
        If e.Page Is TAB_STACKTRACE Then
            StGoster()
        ElseIf e.Page Is TAB_INNEREXTRACE Then
            IEGoster()
        ElseIf e.Page Is TAB_DIGER Then
            DigerGoster()
        End If
    End Sub
    Private Sub WUP_ButonTiklandi(Buton As DevExpress.XtraBars.Docking2010.IButton) Handles WUP.ButonTiklandi
        If Buton Is WUP.Butonlar(TorriFenUIButtonPanel.EButonlar.Tamam) Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        ElseIf Buton Is WUP.Butonlar(TorriFenUIButtonPanel.EButonlar.Yedek1) Then 'Mesaj Kopyala
            ' Copies only the message text, not the stack trace.
            If Not String.IsNullOrEmpty(TXT_MESAJ.Text) Then Clipboard.SetText(TXT_MESAJ.Text)
        ElseIf Buton Is WUP.Butonlar(TorriFenUIButtonPanel.EButonlar.Yedek2) Then 'Mail Gonder
            Try
                Dim Konu As String = Ayarlar.ProgramAdi & " - Hata İletisi"
                Dim Mesaj As String = "Detay: " & ControlChars.NewLine & Hata.Message & ControlChars.NewLine & _
                                      ControlChars.NewLine & "Stack Trace:" & ControlChars.NewLine & Hata.StackTrace

                ' UrlEncode turns spaces into "+", which mail clients would show literally, so
                ' they are turned back into spaces. CRLF is first reduced to LF so each line break
                ' encodes as a single %0A.
                Konu = Net.WebUtility.UrlEncode(Replace(Konu, ControlChars.CrLf, ControlChars.Lf)).Replace("+", " ")
                Mesaj = Net.WebUtility.UrlEncode(Replace(Mesaj, ControlChars.CrLf, ControlChars.Lf)).Replace("+", " ")
                ' Any failure while building the text or starting the mailto handler is caught and
                ' ignored, so the dialog stays open.
                Process.Start("mailto:" & Ayarlar.NFDestekMail & "?Content-Type=text/html&subject=" & Konu & "&body=" & Mesaj)
            Catch ex As Exception

            End Try
        ElseIf Buton Is WUP.Butonlar(TorriFenUIButtonPanel.EButonlar.Cikis) Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub

End Class
