<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_HataGoster
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim WindowsUIButtonImageOptions1 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_HataGoster))
        Dim WindowsUIButtonImageOptions2 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions3 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions4 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions5 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions6 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions7 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions8 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions9 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions10 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Me.TXT_HATATIPI = New DevExpress.XtraEditors.TextEdit()
        Me.LC = New DevExpress.XtraLayout.LayoutControl()
        Me.TXT_YARDIM = New DevExpress.XtraEditors.TextEdit()
        Me.TXT_METOT = New DevExpress.XtraEditors.TextEdit()
        Me.TXT_KAYNAK = New DevExpress.XtraEditors.TextEdit()
        Me.TXT_MESAJ = New DevExpress.XtraEditors.MemoEdit()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LCI_HATATIPI = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LCI_MESAJ = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LCI_KAYNAK = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LCI_METOT = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LCI_YARDIM = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TREE_IE = New DevExpress.XtraTreeList.TreeList()
        Me.Col_IE = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.WUP = New TorriFen.v18.TorriFenUIButtonPanel()
        Me.TABPAGE = New DevExpress.XtraBars.Navigation.TabPane()
        Me.TAB_GENEL = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.TAB_INNEREXTRACE = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.TAB_STACKTRACE = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.GC_ST = New DevExpress.XtraGrid.GridControl()
        Me.DGV_ST = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Col_STMetot = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TAB_DIGER = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.GC_DIGER = New DevExpress.XtraGrid.GridControl()
        Me.DGV_DIGER = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Col_DG_Adi = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Col_DG_Aciklama = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.TXT_HATATIPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LC.SuspendLayout()
        CType(Me.TXT_YARDIM.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TXT_METOT.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TXT_KAYNAK.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TXT_MESAJ.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_HATATIPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_MESAJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_KAYNAK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_METOT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_YARDIM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TREE_IE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TABPAGE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TABPAGE.SuspendLayout()
        Me.TAB_GENEL.SuspendLayout()
        Me.TAB_INNEREXTRACE.SuspendLayout()
        Me.TAB_STACKTRACE.SuspendLayout()
        CType(Me.GC_ST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_DIGER.SuspendLayout()
        CType(Me.GC_DIGER, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DIGER, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TXT_HATATIPI
        '
        Me.TXT_HATATIPI.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_HATATIPI.Location = New System.Drawing.Point(80, 12)
        Me.TXT_HATATIPI.Name = "TXT_HATATIPI"
        Me.TXT_HATATIPI.Properties.ReadOnly = True
        Me.TXT_HATATIPI.Size = New System.Drawing.Size(416, 20)
        Me.TXT_HATATIPI.StyleController = Me.LC
        Me.TXT_HATATIPI.TabIndex = 26
        '
        'LC
        '
        Me.LC.AllowCustomization = False
        Me.LC.Controls.Add(Me.TXT_YARDIM)
        Me.LC.Controls.Add(Me.TXT_METOT)
        Me.LC.Controls.Add(Me.TXT_HATATIPI)
        Me.LC.Controls.Add(Me.TXT_KAYNAK)
        Me.LC.Controls.Add(Me.TXT_MESAJ)
        Me.LC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LC.Location = New System.Drawing.Point(0, 0)
        Me.LC.Name = "LC"
        Me.LC.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LC.Root = Me.Root
        Me.LC.Size = New System.Drawing.Size(508, 254)
        Me.LC.TabIndex = 0
        Me.LC.Text = "LayoutControl1"
        '
        'TXT_YARDIM
        '
        Me.TXT_YARDIM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_YARDIM.Location = New System.Drawing.Point(80, 222)
        Me.TXT_YARDIM.Name = "TXT_YARDIM"
        Me.TXT_YARDIM.Properties.ReadOnly = True
        Me.TXT_YARDIM.Size = New System.Drawing.Size(416, 20)
        Me.TXT_YARDIM.StyleController = Me.LC
        Me.TXT_YARDIM.TabIndex = 29
        '
        'TXT_METOT
        '
        Me.TXT_METOT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_METOT.Location = New System.Drawing.Point(80, 198)
        Me.TXT_METOT.Name = "TXT_METOT"
        Me.TXT_METOT.Properties.ReadOnly = True
        Me.TXT_METOT.Size = New System.Drawing.Size(416, 20)
        Me.TXT_METOT.StyleController = Me.LC
        Me.TXT_METOT.TabIndex = 28
        '
        'TXT_KAYNAK
        '
        Me.TXT_KAYNAK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_KAYNAK.Location = New System.Drawing.Point(80, 174)
        Me.TXT_KAYNAK.Name = "TXT_KAYNAK"
        Me.TXT_KAYNAK.Properties.ReadOnly = True
        Me.TXT_KAYNAK.Size = New System.Drawing.Size(416, 20)
        Me.TXT_KAYNAK.StyleController = Me.LC
        Me.TXT_KAYNAK.TabIndex = 27
        '
        'TXT_MESAJ
        '
        Me.TXT_MESAJ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_MESAJ.Location = New System.Drawing.Point(80, 36)
        Me.TXT_MESAJ.Name = "TXT_MESAJ"
        Me.TXT_MESAJ.Properties.ReadOnly = True
        Me.TXT_MESAJ.Size = New System.Drawing.Size(416, 134)
        Me.TXT_MESAJ.StyleController = Me.LC
        Me.TXT_MESAJ.TabIndex = 4
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LCI_HATATIPI, Me.LCI_MESAJ, Me.LCI_KAYNAK, Me.LCI_METOT, Me.LCI_YARDIM})
        Me.Root.Name = "Root"
        Me.Root.Size = New System.Drawing.Size(508, 254)
        Me.Root.TextVisible = False
        '
        'LCI_HATATIPI
        '
        Me.LCI_HATATIPI.Control = Me.TXT_HATATIPI
        Me.LCI_HATATIPI.Location = New System.Drawing.Point(0, 0)
        Me.LCI_HATATIPI.Name = "LCI_HATATIPI"
        Me.LCI_HATATIPI.Size = New System.Drawing.Size(488, 24)
        Me.LCI_HATATIPI.Text = "Hata Tipi"
        Me.LCI_HATATIPI.TextSize = New System.Drawing.Size(65, 13)
        '
        'LCI_MESAJ
        '
        Me.LCI_MESAJ.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LCI_MESAJ.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.LCI_MESAJ.Control = Me.TXT_MESAJ
        Me.LCI_MESAJ.Location = New System.Drawing.Point(0, 24)
        Me.LCI_MESAJ.Name = "LCI_MESAJ"
        Me.LCI_MESAJ.Size = New System.Drawing.Size(488, 138)
        Me.LCI_MESAJ.Text = "Mesaj"
        Me.LCI_MESAJ.TextSize = New System.Drawing.Size(65, 13)
        '
        'LCI_KAYNAK
        '
        Me.LCI_KAYNAK.Control = Me.TXT_KAYNAK
        Me.LCI_KAYNAK.Location = New System.Drawing.Point(0, 162)
        Me.LCI_KAYNAK.Name = "LCI_KAYNAK"
        Me.LCI_KAYNAK.Size = New System.Drawing.Size(488, 24)
        Me.LCI_KAYNAK.Text = "Kaynak"
        Me.LCI_KAYNAK.TextSize = New System.Drawing.Size(65, 13)
        '
        'LCI_METOT
        '
        Me.LCI_METOT.Control = Me.TXT_METOT
        Me.LCI_METOT.Location = New System.Drawing.Point(0, 186)
        Me.LCI_METOT.Name = "LCI_METOT"
        Me.LCI_METOT.Size = New System.Drawing.Size(488, 24)
        Me.LCI_METOT.Text = "Metot"
        Me.LCI_METOT.TextSize = New System.Drawing.Size(65, 13)
        '
        'LCI_YARDIM
        '
        Me.LCI_YARDIM.Control = Me.TXT_YARDIM
        Me.LCI_YARDIM.Location = New System.Drawing.Point(0, 210)
        Me.LCI_YARDIM.Name = "LCI_YARDIM"
        Me.LCI_YARDIM.Size = New System.Drawing.Size(488, 24)
        Me.LCI_YARDIM.Text = "Yardım Adresi"
        Me.LCI_YARDIM.TextSize = New System.Drawing.Size(65, 13)
        '
        'TREE_IE
        '
        Me.TREE_IE.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.TREE_IE.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.Col_IE})
        Me.TREE_IE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TREE_IE.Location = New System.Drawing.Point(0, 0)
        Me.TREE_IE.Name = "TREE_IE"
        Me.TREE_IE.OptionsBehavior.Editable = False
        Me.TREE_IE.OptionsMenu.EnableColumnMenu = False
        Me.TREE_IE.OptionsMenu.EnableFooterMenu = False
        Me.TREE_IE.OptionsMenu.ShowAutoFilterRowItem = False
        Me.TREE_IE.OptionsView.ShowColumns = False
        Me.TREE_IE.OptionsView.ShowHorzLines = False
        Me.TREE_IE.OptionsView.ShowIndicator = False
        Me.TREE_IE.OptionsView.ShowVertLines = False
        Me.TREE_IE.Size = New System.Drawing.Size(508, 254)
        Me.TREE_IE.TabIndex = 0
        '
        'Col_IE
        '
        Me.Col_IE.Caption = "Ex"
        Me.Col_IE.FieldName = "Ex"
        Me.Col_IE.Name = "Col_IE"
        Me.Col_IE.Visible = True
        Me.Col_IE.VisibleIndex = 0
        '
        'WUP
        '
        Me.WUP.ButtonInterval = 20
        WindowsUIButtonImageOptions1.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions1.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions1.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions2.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions2.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions2.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions3.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions3.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions3.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions4.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions4.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions4.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions5.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions5.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions5.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions6.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions6.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions6.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions7.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions7.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions7.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions8.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions8.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions8.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions9.SvgImage = CType(resources.GetObject("WindowsUIButtonImageOptions9.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        WindowsUIButtonImageOptions9.SvgImageSize = New System.Drawing.Size(24, 24)
        WindowsUIButtonImageOptions10.SvgImageSize = New System.Drawing.Size(24, 24)
        Me.WUP.Buttons.AddRange(New DevExpress.XtraEditors.ButtonPanel.IBaseButton() {New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yeni Kayıt", False, WindowsUIButtonImageOptions1, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Yeni Kayıt (F4)", 0, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Kaydet", False, WindowsUIButtonImageOptions2, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Kaydet (F5)", 1, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Sil", False, WindowsUIButtonImageOptions3, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Sil (F7)", 3, False, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Klavye", False, WindowsUIButtonImageOptions4, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Klavye", 11, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Çıkış", False, WindowsUIButtonImageOptions5, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Çıkış (Esc)", 12, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Tamam", False, WindowsUIButtonImageOptions6, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Tamam", 2, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yazdır", False, WindowsUIButtonImageOptions7, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Yazdır", 4, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yedek 1", False, WindowsUIButtonImageOptions8, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", 7, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yedek 2", False, WindowsUIButtonImageOptions9, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", 8, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yedek 3", False, WindowsUIButtonImageOptions10, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", 9, True, Nothing, True, False, False, Nothing, -1, False)})
        Me.WUP.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WUP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(74, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.WUP.Location = New System.Drawing.Point(0, 286)
        Me.WUP.Name = "WUP"
        Me.WUP.Size = New System.Drawing.Size(508, 60)
        Me.WUP.TabIndex = 28
        Me.WUP.Text = "TorriFen İşlemler Menüsü"
        '
        'TABPAGE
        '
        Me.TABPAGE.Controls.Add(Me.TAB_GENEL)
        Me.TABPAGE.Controls.Add(Me.TAB_INNEREXTRACE)
        Me.TABPAGE.Controls.Add(Me.TAB_STACKTRACE)
        Me.TABPAGE.Controls.Add(Me.TAB_DIGER)
        Me.TABPAGE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TABPAGE.Location = New System.Drawing.Point(0, 5)
        Me.TABPAGE.Name = "TABPAGE"
        Me.TABPAGE.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.TAB_GENEL, Me.TAB_STACKTRACE, Me.TAB_INNEREXTRACE, Me.TAB_DIGER})
        Me.TABPAGE.RegularSize = New System.Drawing.Size(508, 281)
        Me.TABPAGE.SelectedPage = Me.TAB_GENEL
        Me.TABPAGE.Size = New System.Drawing.Size(508, 281)
        Me.TABPAGE.TabIndex = 29
        Me.TABPAGE.Text = "TabPane1"
        '
        'TAB_GENEL
        '
        Me.TAB_GENEL.Caption = "Genel"
        Me.TAB_GENEL.Controls.Add(Me.LC)
        Me.TAB_GENEL.Name = "TAB_GENEL"
        Me.TAB_GENEL.Size = New System.Drawing.Size(508, 254)
        '
        'TAB_INNEREXTRACE
        '
        Me.TAB_INNEREXTRACE.Caption = "Inner Exception"
        Me.TAB_INNEREXTRACE.Controls.Add(Me.TREE_IE)
        Me.TAB_INNEREXTRACE.Name = "TAB_INNEREXTRACE"
        Me.TAB_INNEREXTRACE.Size = New System.Drawing.Size(508, 254)
        '
        'TAB_STACKTRACE
        '
        Me.TAB_STACKTRACE.Caption = "Stack Trace"
        Me.TAB_STACKTRACE.Controls.Add(Me.GC_ST)
        Me.TAB_STACKTRACE.Name = "TAB_STACKTRACE"
        Me.TAB_STACKTRACE.Size = New System.Drawing.Size(508, 254)
        '
        'GC_ST
        '
        Me.GC_ST.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GC_ST.Location = New System.Drawing.Point(0, 0)
        Me.GC_ST.MainView = Me.DGV_ST
        Me.GC_ST.Name = "GC_ST"
        Me.GC_ST.Size = New System.Drawing.Size(508, 254)
        Me.GC_ST.TabIndex = 0
        Me.GC_ST.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DGV_ST, Me.GridView2})
        '
        'DGV_ST
        '
        Me.DGV_ST.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.DGV_ST.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.Col_STMetot})
        Me.DGV_ST.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.DGV_ST.GridControl = Me.GC_ST
        Me.DGV_ST.Name = "DGV_ST"
        Me.DGV_ST.OptionsBehavior.Editable = False
        Me.DGV_ST.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDown
        Me.DGV_ST.OptionsClipboard.CopyColumnHeaders = DevExpress.Utils.DefaultBoolean.[False]
        Me.DGV_ST.OptionsCustomization.AllowFilter = False
        Me.DGV_ST.OptionsCustomization.AllowGroup = False
        Me.DGV_ST.OptionsCustomization.AllowQuickHideColumns = False
        Me.DGV_ST.OptionsCustomization.AllowSort = False
        Me.DGV_ST.OptionsFind.AllowFindPanel = False
        Me.DGV_ST.OptionsMenu.EnableColumnMenu = False
        Me.DGV_ST.OptionsMenu.EnableFooterMenu = False
        Me.DGV_ST.OptionsMenu.EnableGroupPanelMenu = False
        Me.DGV_ST.OptionsNavigation.EnterMoveNextColumn = True
        Me.DGV_ST.OptionsSelection.MultiSelect = True
        Me.DGV_ST.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
        Me.DGV_ST.OptionsView.ShowGroupPanel = False
        Me.DGV_ST.OptionsView.ShowIndicator = False
        '
        'Col_STMetot
        '
        Me.Col_STMetot.Caption = "Metot"
        Me.Col_STMetot.FieldName = "METOT"
        Me.Col_STMetot.Name = "Col_STMetot"
        Me.Col_STMetot.Visible = True
        Me.Col_STMetot.VisibleIndex = 0
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.GC_ST
        Me.GridView2.Name = "GridView2"
        '
        'TAB_DIGER
        '
        Me.TAB_DIGER.Caption = "Diğer"
        Me.TAB_DIGER.Controls.Add(Me.GC_DIGER)
        Me.TAB_DIGER.Name = "TAB_DIGER"
        Me.TAB_DIGER.Size = New System.Drawing.Size(508, 254)
        '
        'GC_DIGER
        '
        Me.GC_DIGER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GC_DIGER.Location = New System.Drawing.Point(0, 0)
        Me.GC_DIGER.MainView = Me.DGV_DIGER
        Me.GC_DIGER.Name = "GC_DIGER"
        Me.GC_DIGER.Size = New System.Drawing.Size(508, 254)
        Me.GC_DIGER.TabIndex = 1
        Me.GC_DIGER.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DGV_DIGER, Me.GridView1})
        '
        'DGV_DIGER
        '
        Me.DGV_DIGER.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.DGV_DIGER.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.Col_DG_Adi, Me.Col_DG_Aciklama})
        Me.DGV_DIGER.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.DGV_DIGER.GridControl = Me.GC_DIGER
        Me.DGV_DIGER.Name = "DGV_DIGER"
        Me.DGV_DIGER.OptionsBehavior.Editable = False
        Me.DGV_DIGER.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDown
        Me.DGV_DIGER.OptionsClipboard.CopyColumnHeaders = DevExpress.Utils.DefaultBoolean.[False]
        Me.DGV_DIGER.OptionsCustomization.AllowFilter = False
        Me.DGV_DIGER.OptionsCustomization.AllowGroup = False
        Me.DGV_DIGER.OptionsCustomization.AllowQuickHideColumns = False
        Me.DGV_DIGER.OptionsCustomization.AllowSort = False
        Me.DGV_DIGER.OptionsFind.AllowFindPanel = False
        Me.DGV_DIGER.OptionsMenu.EnableColumnMenu = False
        Me.DGV_DIGER.OptionsMenu.EnableFooterMenu = False
        Me.DGV_DIGER.OptionsMenu.EnableGroupPanelMenu = False
        Me.DGV_DIGER.OptionsNavigation.EnterMoveNextColumn = True
        Me.DGV_DIGER.OptionsSelection.MultiSelect = True
        Me.DGV_DIGER.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
        Me.DGV_DIGER.OptionsView.ShowGroupPanel = False
        Me.DGV_DIGER.OptionsView.ShowIndicator = False
        '
        'Col_DG_Adi
        '
        Me.Col_DG_Adi.Caption = "Adı"
        Me.Col_DG_Adi.FieldName = "ADI"
        Me.Col_DG_Adi.Name = "Col_DG_Adi"
        Me.Col_DG_Adi.Visible = True
        Me.Col_DG_Adi.VisibleIndex = 0
        Me.Col_DG_Adi.Width = 211
        '
        'Col_DG_Aciklama
        '
        Me.Col_DG_Aciklama.Caption = "Açıklama"
        Me.Col_DG_Aciklama.FieldName = "ACIKLAMA"
        Me.Col_DG_Aciklama.Name = "Col_DG_Aciklama"
        Me.Col_DG_Aciklama.Visible = True
        Me.Col_DG_Aciklama.VisibleIndex = 1
        Me.Col_DG_Aciklama.Width = 843
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GC_DIGER
        Me.GridView1.Name = "GridView1"
        '
        'Form_HataGoster
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(508, 346)
        Me.Controls.Add(Me.TABPAGE)
        Me.Controls.Add(Me.WUP)
        Me.LookAndFeel.TouchUIMode = DevExpress.Utils.DefaultBoolean.[False]
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 300)
        Me.Name = "Form_HataGoster"
        Me.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exception Information"
        Me.TopMost = True
        CType(Me.TXT_HATATIPI.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LC.ResumeLayout(False)
        CType(Me.TXT_YARDIM.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TXT_METOT.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TXT_KAYNAK.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TXT_MESAJ.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_HATATIPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_MESAJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_KAYNAK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_METOT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_YARDIM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TREE_IE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TABPAGE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TABPAGE.ResumeLayout(False)
        Me.TAB_GENEL.ResumeLayout(False)
        Me.TAB_INNEREXTRACE.ResumeLayout(False)
        Me.TAB_STACKTRACE.ResumeLayout(False)
        CType(Me.GC_ST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_DIGER.ResumeLayout(False)
        CType(Me.GC_DIGER, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DIGER, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TXT_HATATIPI As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TXT_YARDIM As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TXT_METOT As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TXT_KAYNAK As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TXT_MESAJ As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents TREE_IE As DevExpress.XtraTreeList.TreeList
    Friend WithEvents Col_IE As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents LC As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LCI_HATATIPI As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LCI_MESAJ As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LCI_KAYNAK As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LCI_METOT As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LCI_YARDIM As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TABPAGE As DevExpress.XtraBars.Navigation.TabPane
    Friend WithEvents TAB_GENEL As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents TAB_INNEREXTRACE As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents TAB_STACKTRACE As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents GC_ST As DevExpress.XtraGrid.GridControl
    Friend WithEvents DGV_ST As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Col_STMetot As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TAB_DIGER As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents GC_DIGER As DevExpress.XtraGrid.GridControl
    Friend WithEvents DGV_DIGER As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Col_DG_Adi As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Col_DG_Aciklama As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents WUP As TorriFen.v18.TorriFenUIButtonPanel
End Class
