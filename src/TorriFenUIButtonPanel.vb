' Extends the WindowsUIButtonPanel button bar with a separator line across the top, a progress
' overlay and a timed success overlay. The panel also exposes its buttons by the EButonlar enum,
' which doubles as the index into Buttons. The overlay flow is as follows. ShowProgressPanel
' covers the buttons. When the progress panel is hidden, either the success picture is shown and a
' one-shot timer later hides it, or IslemTamamlandi is raised at once; the picture's own hiding
' raises IslemTamamlandi too. Both overlays share the lazily created Ozellikler settings. The
' designer region waits for the designer host to finish loading or close its transaction before
' setting up.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Animation
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraWaitForm

<Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design", GetType(IDesigner))> _
Partial Public Class TorriFenUIButtonPanel : Inherits WindowsUIButtonPanel

    ''' <summary>
    ''' Raised once per progress cycle: either straight after the progress panel hides, or, when the
    ''' success picture is enabled, only after that picture hides.
    ''' </summary>
    Event IslemTamamlandi()
    ''' <summary>
    ''' Forwards every ButtonClick, including those produced by PerformButtonClick, with the clicked
    ''' button.
    ''' </summary>
    Event ButonTiklandi(Buton As IButton)

    ''' <summary>
    ''' Works as the top separator line. It stays docked to the top while no overlay is visible and
    ''' is undocked by UstCizgiGizle while one is.
    ''' </summary>
    Private UstCizgi As LabelControl = New LabelControl With {.Name = "Lbl_UstCizgi",
                                                              .LineVisible = True,
                                                              .AutoSizeMode = LabelAutoSizeMode.None,
                                                              .Dock = DockStyle.Top,
                                                              .Padding = New Padding(0, 0, 0, 10)}
    ''' <summary>
    ''' Ekle_UstCizgi runs from the constructor at run time and from DesignLoad at design time; this
    ''' flag keeps the label from being added to Controls twice.
    ''' </summary>
    Private EklendiUstCizgi As Boolean = False

    Private _Ozellikler As ClsOzellikler = Nothing

    <DllImport("user32.dll", EntryPoint:="LockWindowUpdate")>
    Private Shared Function LockWindowUpdate(ByVal Handle As Long) As Long
    End Function

    ''' <summary>
    ''' At run time the overlays and the line are added here. At design time only DesignLoad adds
    ''' the line, once the designer host is ready.
    ''' </summary>
    Public Sub New()
        If LicenseManager.UsageMode <> LicenseUsageMode.Designtime Then
            Controls.Add(ProgressPanel)
            Controls.Add(PictureIslemTamam)
            Ekle_UstCizgi()
        End If
    End Sub
    ''' <summary>
    ''' Subscribes to the shared theme event; the handler is removed again in the Disposed handler.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        TemaAyarla()
        AddHandler NFEvents.TemaAyarla, AddressOf TemaAyarla
    End Sub
    ''' <summary>
    ''' The enum value is used as the integer index into Buttons, so the enum order must match the
    ''' button collection order.
    ''' </summary>
    Overloads Sub PerformButtonClick(Buton As EButonlar)
        PerformButtonClick(Butonlar(Buton))
    End Sub
    ''' <summary>
    ''' A disabled button is clicked only when DisableButonPerformClick is set, and a hidden one
    ''' only when HiddenButonPerformClick is set. For example, a visible but disabled button with
    ''' DisableButonPerformClick False raises nothing.
    ''' </summary>
    Overloads Sub PerformButtonClick(buton As IButton)
        If buton.Properties.Enabled OrElse Ozellikler.DisableButonPerformClick Then
            If buton.Properties.Visible OrElse Ozellikler.HiddenButonPerformClick Then
                RaiseButtonClick(New ButtonEventArgs(buton))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default property, so panel(EButonlar.Kaydet) = False disables the button at index 1. The
    ''' getter and setter reach the same item.
    ''' </summary>
    Default Property ButtonEnable(Buton As EButonlar) As Boolean
        Get
            Return Butonlar(Buton).Properties.Enabled
        End Get
        Set(ByVal value As Boolean)
            Buttons(Buton).Properties.Enabled = value
        End Set
    End Property
    Property ButtonVisible(Buton As EButonlar) As Boolean
        Get
            Return Butonlar(Buton).Properties.Visible
        End Get
        Set(ByVal value As Boolean)
            Buttons(Buton).Properties.Visible = value
        End Set
    End Property
    Private Sub TorriFenUIButtonPanel_ButtonClick(sender As Object, e As ButtonEventArgs) Handles Me.ButtonClick
        RaiseEvent ButonTiklandi(e.Button)
    End Sub

    ''' <summary>
    ''' A new panel starts at 300 x 60, which is also the height the success icon scales from (80%
    ''' gives 48 x 48).
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultSize As Size
        Get
            Return New Size(300, 60)
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultPadding As Padding
        Get
            Return New Padding(0, 5, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Invalidates only at design time, so the designer surface redraws after a property change; at
    ''' run time it does nothing.
    ''' </summary>
    Private Sub Yenile()
        If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then Invalidate()
    End Sub
    ''' <summary>
    ''' The listed skins get a fixed dark gray text colour. Any other skin gets Color.Empty, which
    ''' lets ForeColor fall back to its inherited value.
    ''' </summary>
    Private Sub TemaAyarla()
        Select Case UserLookAndFeel.Default.ActiveSkinName
            Case "DevExpress Style", "Seven Classic", "VS2010", "Visual Studio 2013 Blue", "Visual Studio 2013 Light"
                ForeColor = Color.FromArgb(74, 74, 74)
            Case Else
                ForeColor = New Color
        End Select
    End Sub

    ''' <summary>
    ''' Throws if the collection has fewer buttons than the enum value, e.g. Yedek3 (9) needs at
    ''' least ten buttons.
    ''' </summary>
    ReadOnly Property Butonlar(Buton As EButonlar) As IButton
        Get
            Return Buttons(Buton)
        End Get
    End Property

    Private Sub Ekle_UstCizgi()
        UstCizgi.Visible = Ozellikler.UstCizgiGoster
        If Not EklendiUstCizgi Then
            Controls.Add(UstCizgi)
            EklendiUstCizgi = True
        End If
    End Sub
    ''' <summary>
    ''' Handles VisibleChanged of both overlays. While either overlay is visible the line is set to
    ''' Dock None, so it no longer takes the top strip from the docking layout and the Fill-docked
    ''' overlay gets the whole area. The line is docked back to the top once both are hidden.
    ''' </summary>
    Private Sub UstCizgiGizle() Handles ProgressPanel.VisibleChanged, PictureIslemTamam.VisibleChanged
        Dim SeritGoster As Boolean = True
        If ProgressPanel_Visible() Then SeritGoster = False
        If IslemTamam_Visible() Then SeritGoster = False

        If SeritGoster Then
            If UstCizgi.Dock <> DockStyle.Top Then UstCizgi.Dock = DockStyle.Top
        Else
            If UstCizgi.Dock = DockStyle.Top Then UstCizgi.Dock = DockStyle.None
        End If
    End Sub

#Region "Genişleyen Özellikler"
    ''' <summary>
    ''' Created on first access with a back reference to this panel. Content serialization makes the
    ''' designer write out the nested properties rather than the object itself.
    ''' </summary>
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)>
    ReadOnly Property Ozellikler() As ClsOzellikler
        Get
            If _Ozellikler Is Nothing Then _Ozellikler = New ClsOzellikler(Me)
            Return _Ozellikler
        End Get
    End Property
    ''' <summary>
    ''' Captures a button's Enabled and Visible at construction; DegerleriAl writes those captured
    ''' values back to the same button.
    ''' </summary>
    Private Class ClsButonDurum

        Property Buton As IButton
        Property Enable As Boolean
        Property Visible As Boolean
        Public Sub New(Buton As IButton)
            Me.Buton = Buton
            Enable = Buton.Properties.Enabled
            Visible = Buton.Properties.Visible
        End Sub

        Public Sub DegerleriAl()
            Buton.Properties.Enabled = Enable
            Buton.Properties.Visible = Visible
        End Sub

    End Class
    ''' <summary>
    ''' The ExpandableObjectConverter lets the property grid show these settings as an expandable
    ''' group under Ozellikler.
    ''' </summary>
    <ToolboxItem(False), TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ClsOzellikler
        Dim Nesne As TorriFenUIButtonPanel
        Sub New(Nesne As TorriFenUIButtonPanel)
            Me.Nesne = Nesne
        End Sub

        <DefaultValue(False)>
        Property IslemBasariliGoster As Boolean = False
        ''' <summary>
        ''' Milliseconds, since it becomes the timer Interval in TimerIslemTamamBaslat.
        ''' </summary>
        <DefaultValue(1500)>
        Property IslemBasariliSure As Integer = 1500
        ''' <summary>
        ''' Kept in its own field: UstCizgi.Visible reads False while the panel is not shown.
        ''' </summary>
        Private _UstCizgiGoster As Boolean = True
        <DefaultValue(True)>
        Property UstCizgiGoster As Boolean
            Get
                Return _UstCizgiGoster
            End Get
            Set(value As Boolean)
                ' Applies the value to the owner's line at once and redraws in the designer.
                _UstCizgiGoster = value
                Nesne.UstCizgi.Visible = value
                Nesne.Yenile()
            End Set
        End Property
        <DefaultValue(False)>
        Property DisableButonPerformClick As Boolean = False
        <DefaultValue(False)>
        Property HiddenButonPerformClick As Boolean = False

    End Class
#End Region

#Region "İşlem Devam Ediyor Paneli"
    ''' <summary>
    ''' The BackColor in this initializer is read once at construction; later changes reach the
    ''' overlay through the BackColorChanged handler.
    ''' </summary>
    Private WithEvents ProgressPanel As ProgressPanel = New ProgressPanel With {.Visible = False,
                                                                                .Dock = DockStyle.Fill,
                                                                                .BorderStyle = BorderStyles.NoBorder,
                                                                                .ContentAlignment = ContentAlignment.MiddleCenter,
                                                                                .WaitAnimationType = WaitingAnimatorType.Ring,
                                                                                .BackColor = BackColor}
    Sub ShowProgressPanel(Baslik As String)
        ShowProgressPanel(Baslik, String.Empty)
    End Sub
    ''' <summary>
    ''' Caption and description are each shown only when non-empty. BringToFront puts the
    ''' Fill-docked overlay above the buttons before it becomes visible.
    ''' </summary>
    Sub ShowProgressPanel(Baslik As String, Aciklama As String)
        With ProgressPanel
            .Text = Text
            .Caption = Baslik
            .Description = Aciklama
            .ShowCaption = Not String.IsNullOrEmpty(Baslik)
            .ShowDescription = Not String.IsNullOrEmpty(Aciklama)
            .ContentAlignment = ContentAlignment.MiddleCenter
            .BringToFront()
            .Visible = True
        End With
    End Sub
    ''' <summary>
    ''' This is the branch point of the overlay flow, reached whenever the progress panel becomes
    ''' hidden.
    ''' </summary>
    Private Sub ProgressPanel_VisibleChanged() Handles ProgressPanel.VisibleChanged
        If Not ProgressPanel_Visible() Then
            ' If ShowIslemTamam(Sure) is called while progress is visible, its HideProgressPanel
            ' call re-enters here and starts the timer with IslemBasariliSure. The outer call then
            ' restarts the timer, so the outer Sure is the one that counts.
            If Ozellikler.IslemBasariliGoster Then
                ShowIslemTamam()
            Else
                RaiseEvent IslemTamamlandi()
            End If
            Yenile()
        End If
    End Sub
    ''' <summary>
    ''' The guard keeps VisibleChanged, and therefore the completion flow, from firing when the
    ''' panel is already hidden.
    ''' </summary>
    Sub HideProgressPanel()
        If ProgressPanel_Visible() Then ProgressPanel.Visible = False
    End Sub
    Private Function ProgressPanel_Visible() As Boolean
        Return ProgressPanel IsNot Nothing AndAlso ProgressPanel.Visible
    End Function

#End Region

#Region "İşlem Tamamlandı"
    Private WithEvents PictureIslemTamam As PictureEdit = New PictureEdit With {.Visible = False,
                                                                                .Dock = DockStyle.Fill,
                                                                                .BackColor = BackColor,
                                                                                .BorderStyle = BorderStyles.NoBorder,
                                                                                .SvgImage = My.Resources.actions_checkcircled,
                                                                                .SvgImageSize = New Size(32, 32)}
    ''' <summary>
    ''' Created on the first ShowIslemTamam together with grap, the Graphics used only for measuring
    ''' the label text. grap is released when the panel is disposed.
    ''' </summary>
    Private lblIslemTamam As LabelControl = Nothing
    Private grap As Graphics = Nothing
    Sub ShowIslemTamam()
        ShowIslemTamam(Ozellikler.IslemBasariliSure)
    End Sub
    Sub ShowIslemTamam(Sure As Integer)
        ' The icon scales to 80% of the panel height, e.g. 60 gives 48 x 48.
        PictureIslemTamam.SvgImageSize = New Size(Height * 0.8, Height * 0.8)
        If lblIslemTamam Is Nothing Then
            lblIslemTamam = New LabelControl
            lblIslemTamam.Text = "İşlem tamamlandı"
            lblIslemTamam.Dock = DockStyle.Right
            lblIslemTamam.Font = New Font(lblIslemTamam.Font.Name, 12)
            lblIslemTamam.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
            lblIslemTamam.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            lblIslemTamam.AutoSizeMode = LabelAutoSizeMode.None
            grap = lblIslemTamam.CreateGraphics()
            PictureIslemTamam.Controls.Add(lblIslemTamam)
        End If
        ' Measures the text so that the icon and text together can be placed near the middle of
        ' the panel.
        Dim metinGenisligi As Integer = New Genel.MetinBoyutu(grap, lblIslemTamam.Font).Genislik(lblIslemTamam.Text)
        lblIslemTamam.Width = Width / 2 + metinGenisligi / 2 - PictureIslemTamam.SvgImageSize.Width / 2
        ' Hiding the progress panel here can re-enter this method through
        ' ProgressPanel_VisibleChanged; see the note there.
        HideProgressPanel()
        With PictureIslemTamam
            ' Each property is written only when it differs, so a repeated call does not set it
            ' again.
            If .Properties.PictureAlignment <> ContentAlignment.MiddleLeft Then .Properties.PictureAlignment = ContentAlignment.MiddleLeft
            If .Properties.ShowMenu Then .Properties.ShowMenu = False
            If .Properties.AllowFocused Then .Properties.AllowFocused = False
            .Properties.NullText = " "
            .Properties.Padding = New Padding(Width - (lblIslemTamam.Width + PictureIslemTamam.SvgImageSize.Width + 10), 0, 0, 0)
            .BringToFront()
            .Visible = True
        End With
        ' Started last, so the picture stays up Sure milliseconds from the moment it is shown.
        TimerIslemTamamBaslat(Sure)
    End Sub
    Sub HideIslemTamam()
        If IslemTamam_Visible() Then PictureIslemTamam.Visible = False
    End Sub
    Private Function IslemTamam_Visible() As Boolean
        Return PictureIslemTamam IsNot Nothing AndAlso PictureIslemTamam.Visible
    End Function

    ''' <summary>
    ''' Hiding the picture ends the cycle and raises the completion event.
    ''' </summary>
    Private Sub PictureIslemTamam_VisibleChanged() Handles PictureIslemTamam.VisibleChanged
        If Not IslemTamam_Visible() Then
            Yenile()
            RaiseEvent IslemTamamlandi()
        End If
    End Sub

    Private WithEvents TimerIslemTamam As Timer                                                                             '/// İşlem tamamlandı resminin kaç saniye ekranda kalacağının süresi,
    ''' <summary>
    ''' If the picture is shown again while a countdown is running, the existing timer is stopped
    ''' and restarted with the new interval instead of a second timer being created.
    ''' </summary>
    Private Sub TimerIslemTamamBaslat(Sure As Integer)
        If TimerIslemTamam Is Nothing Then
            TimerIslemTamam = New Timer
        Else
            TimerIslemTamam.Enabled = False
        End If
        TimerIslemTamam.Interval = Sure
        TimerIslemTamam.Enabled = True
    End Sub
    ''' <summary>
    ''' The timer is one-shot: it is disposed and cleared on its first tick, so the next
    ''' ShowIslemTamam creates a fresh one.
    ''' </summary>
    Private Sub TimerIslemTamam_Tick() Handles TimerIslemTamam.Tick
        If Not TimerIslemTamam Is Nothing Then
            TimerIslemTamam.Enabled = False
            TimerIslemTamam.Dispose()
            TimerIslemTamam = Nothing
        End If
        HideIslemTamam()
    End Sub
#End Region

#Region "Tasarım zamanı için gerekli kodlar"

    ''' <summary>
    ''' Filled in by the Site setter while the control is sited in a designer and cleared by Kaldir.
    ''' </summary>
    Private Host As IDesignerHost                                                                                           '//IDesignerHost arayüzüne olan işaretçi.
    Private Designer As IDesigner                                                                                           '/// IDesigner arayüzüne olan işaretçi.
    Private DesignSelectService As ISelectionService
    ''' <summary>
    ''' Counts selections of this panel in the designer, capped at 2 by Selection.
    ''' </summary>
    Private secimSayaci As Integer

    ''' <summary>
    ''' Applied only when a newly sited panel has no buttons.
    ''' </summary>
    Private Sub DesignCreate()
        ButtonInterval = 20
    End Sub
    ''' <summary>
    ''' Adds the top line in the designer, because the constructor skips it at design time.
    ''' </summary>
    Private Sub DesignLoad()
        Ekle_UstCizgi()
    End Sub
    Private Sub DesignUnLoad()

    End Sub

    Public Overrides Property Site As ISite
        Get
            Return MyBase.Site
        End Get
        Set(ByVal value As ISite)
            'value, Denetimin Tasarımcı öğeleri ortamında bulunduğu anlamına gelir
            MyBase.Site = value
            If value Is Nothing Then         '// Denetim, Araç Kutusunda olması muhtemeldir veya tasarımcı oturumu sonlandırıldı.
                Kaldir()
            Else
                ' Each non-null host path below reaches Kur once: directly, after LoadComplete, or
                ' after the open transaction closes.
                Host = CType(value.GetService(GetType(IDesignerHost)), IDesignerHost)
                If Host IsNot Nothing Then
                    If Host.Loading Then                '//Tasarımcı öğesi hala yükleniyor
                        AddHandler Host.LoadComplete, AddressOf DesignerHostLoaded
                    ElseIf Host.InTransaction Then      '//Tasarımcı öğesi bir işlemde
                        AddHandler Host.TransactionClosed, AddressOf YuklemeTamamlandi
                    Else
                        Kur()
                    End If
                End If

            End If
        End Set
    End Property
    Private Sub DesignerHostLoaded(sender As Object, e As EventArgs)        '///Tasarımcı yüklemesi işlemi tamamlar işlemi tamamlandı
        RemoveHandler Host.LoadComplete, AddressOf DesignerHostLoaded
        Kur()
    End Sub
    Private Sub YuklemeTamamlandi(sender As Object, e As DesignerTransactionCloseEventArgs)
        RemoveHandler Host.TransactionClosed, AddressOf YuklemeTamamlandi                       '//Olay İşleyicisinin kendini kaldırması gerekir çünkü bu yalnızca bir kez çağrılmalıdır.
        ' Only a panel with no buttons yet (freshly dropped) is initialized and gets the default
        ' button spacing before setup.
        If Buttons.Count <= 0 Then
            InitializeComponent()
            DesignCreate()
        End If
        Kur()
    End Sub
    ''' <summary>
    ''' Runs only after Host has been set to a non-null value, since it queries Host for the
    ''' designer and the selection service.
    ''' </summary>
    Private Sub Kur()
        Designer = Host.GetDesigner(Me)
        DesignSelectService = CType(Host.GetService(GetType(ISelectionService)), ISelectionService)
        If DesignSelectService IsNot Nothing Then AddHandler DesignSelectService.SelectionChanged, AddressOf Selection
        DesignLoad()
    End Sub
    ''' <summary>
    ''' Removes every design-time subscription so the designer services no longer call into this
    ''' panel after it leaves the design surface. RemoveHandler on a handler that was never added
    ''' does nothing.
    ''' </summary>
    Private Sub Kaldir()
        DesignUnLoad()
        'Olay İşleyicisini kaldır
        If DesignSelectService IsNot Nothing Then
            RemoveHandler DesignSelectService.SelectionChanged, AddressOf Selection
            DesignSelectService = Nothing
        End If

        If Host IsNot Nothing Then
            RemoveHandler Host.LoadComplete, AddressOf DesignerHostLoaded
            RemoveHandler Host.TransactionClosed, AddressOf YuklemeTamamlandi
            Host = Nothing
        End If

        If Designer IsNot Nothing Then
            Designer = Nothing
        End If

    End Sub
    Private Sub Selection(sender As Object, e As EventArgs)
        If DesignSelectService.GetComponentSelected(Me) AndAlso secimSayaci < 2 Then
            secimSayaci += 1
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Keeps both overlays the same colour as the panel after their initializers copied the
    ''' original BackColor.
    ''' </summary>
    Private Sub TorriFenUIButtonPanel_BackColorChanged() Handles Me.BackColorChanged
        If ProgressPanel IsNot Nothing Then ProgressPanel.BackColor = BackColor
        If PictureIslemTamam IsNot Nothing Then PictureIslemTamam.BackColor = BackColor
        Yenile()
    End Sub
    Private Sub TorriFenUIButtonPanel_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' The theme handler added in OnCreateControl is removed here so TemaAyarla is not called
        ' on a disposed panel; the Graphics kept for measuring is released.
        RemoveHandler NFEvents.TemaAyarla, AddressOf TemaAyarla
        If grap IsNot Nothing Then grap.Dispose()
    End Sub
    ''' <summary>
    ''' Each value is the index of a button in the Buttons collection, used by Butonlar,
    ''' ButtonEnable, ButtonVisible and PerformButtonClick.
    ''' </summary>
    Enum EButonlar
        YeniKayit = 0
        Kaydet = 1
        Sil = 2
        Klavye = 3
        Cikis = 4
        Tamam = 5
        Yazdir = 6
        Yedek1 = 7
        Yedek2 = 8
        Yedek3 = 9
    End Enum
End Class
