Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Yerelleştirilmiş resimleri ve simgeleri aramak için kesin türü belirtilmiş bir kaynak modülü.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Bu sınıf tarafından kullanılan önbelleğe alınmış ResourceManager örneğini döndürür.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TorriFen.v18.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Tüm kaynak aramalarında geçerli iş parçacığının CurrentUICulture özelliğini
        '''  geçersiz kılar. Tüm kaynak aramalarını tek bir kültür
        '''  kullanarak yapmak için bu özelliği kullanın.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property _select() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("select", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_add() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_add", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_arrow3down() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_arrow3down", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_arrow3up() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_arrow3up", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_check() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_check", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_check1() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_check1", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_checkcircled() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_checkcircled", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_delete() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_delete", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_edit() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_edit", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_options() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_options", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_refresh() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_refresh", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_remove() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_remove", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property actions_remove1() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("actions_remove1", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Alan_Grafik_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Alan_Grafik_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Alan_Grafik_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Alan_Grafik_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Alan_Grafik_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Alan_Grafik_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property arama() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("arama", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property arrangeincolumns() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("arrangeincolumns", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Asagi_24_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Asagi_24_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Asagi_24_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Asagi_Ok_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Asagi_Ok_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Asagi_Ok_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  ayarlar_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property ayarlar_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ayarlar_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Ayarlar_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Ayarlar_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ayarlar_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bilgi_100_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Bilgi_100_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bilgi_100_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bilgi_42_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Bilgi_42_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bilgi_42_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property bo_customer() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("bo_customer", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property bo_validation() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("bo_validation", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property business_barchart() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("business_barchart", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property chartline() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("chartline", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property chartstackedarea() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("chartstackedarea", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Cizgi_Grafik_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Cizgi_Grafik_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cizgi_Grafik_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Cizgi_Grafik_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Cizgi_Grafik_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cizgi_Grafik_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  clear_16x16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property clear_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("clear_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  clear_32x32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property clear_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("clear_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property CopKovasi() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("CopKovasi", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property copy() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("copy", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property delete() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("delete", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Duzelt_Form_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Duzelt_Form_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Duzelt_Form_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Duzelt_Form_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Duzelt_Form_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Duzelt_Form_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Duzenle() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Duzenle", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  E_16_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property E_16_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E_16_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  E_80_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property E_80_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E_80_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Ekle() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Ekle", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property electronics_keyboard() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("electronics_keyboard", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property electronics_keyboard1() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("electronics_keyboard1", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Email_Gonder_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Email_Gonder_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Email_Gonder_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Email_Gonder_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Email_Gonder_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Email_Gonder_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Email_Gonder_32_V_Yesil adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Email_Gonder_32_V_Yesil() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Email_Gonder_32_V_Yesil", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Farkli_Kaydet_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Farkli_Kaydet_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Farkli_Kaydet_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Farkli_Kaydet_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Farkli_Kaydet_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Farkli_Kaydet_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Grid_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Grid_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Grid_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Grid_16_V_Yesil adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Grid_16_V_Yesil() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Grid_16_V_Yesil", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  grid_ayar_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property grid_ayar_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("grid_ayar_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  grid_ayar_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property grid_ayar_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("grid_ayar_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  grid_sutun_ayar_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property grid_sutun_ayar_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("grid_sutun_ayar_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  grid_sutun_ayar_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property grid_sutun_ayar_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("grid_sutun_ayar_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  H_16_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property H_16_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H_16_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  H_80_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property H_80_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H_80_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Hata_100_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Hata_100_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hata_100_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Hata_42_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Hata_42_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hata_42_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property import() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("import", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  import_xml_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property import_xml_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("import_xml_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  import_xml_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property import_xml_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("import_xml_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Iptal_80_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Iptal_80_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Iptal_80_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Iptal_V() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Iptal_V", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Kapat_24_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kapat_24_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kapat_24_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Kapat_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kapat_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kapat_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Kaydet() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Kaydet", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Kaydet_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kaydet_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kaydet_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Kaydet_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kaydet_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kaydet_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Kaydet_V() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Kaydet_V", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Kilit_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kilit_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kilit_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Kilit_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kilit_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kilit_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Klavye_24_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Klavye_24_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Klavye_24_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Klavye_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Klavye_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Klavye_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Klavye_V() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Klavye_V", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Kopyala() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Kopyala", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Kopyala_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kopyala_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kopyala_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Kopyala_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kopyala_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kopyala_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Kopyala_32_V_Yesil adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Kopyala_32_V_Yesil() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kopyala_32_V_Yesil", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property lowimportance() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("lowimportance", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property manual() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("manual", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  NF_Logo_128 adlı bir simge döndürür.
        '''</summary>
        Public ReadOnly Property NF_Logo_128() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NF_Logo_128", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Pasta_Grafik_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Pasta_Grafik_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pasta_Grafik_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Pasta_Grafik_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Pasta_Grafik_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pasta_Grafik_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property pie() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("pie", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property print() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("print", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property print1() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("print1", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property print2() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("print2", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property prioritized() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("prioritized", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property properties() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("properties", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property resetlayoutoptions() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("resetlayoutoptions", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property save() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("save", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property save_as() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("save as", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property save1() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("save1", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property saveas() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("saveas", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property security_warningcircled1() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("security_warningcircled1", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Sil() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Sil", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Sil_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sil_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sil_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sil_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sil_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sil_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sm_Logo_128 adlı bir simge döndürür.
        '''</summary>
        Public ReadOnly Property Sm_Logo_128() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Sm_Logo_128", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  SOR_100_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property SOR_100_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SOR_100_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sor_42_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sor_42_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sor_42_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sutun_Grafik_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sutun_Grafik_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sutun_Grafik_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sutun_Grafik_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sutun_Grafik_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sutun_Grafik_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sutunlar_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sutunlar_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sutunlar_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sutunlar_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Sutunlar_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sutunlar_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  T_16_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property T_16_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("T_16_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  T_80_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property T_80_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("T_80_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Tamam() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Tamam", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Tamam_100_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Tamam_100_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tamam_100_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Tamam_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Tamam_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tamam_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Tamam_30_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Tamam_30_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tamam_30_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Tamam_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Tamam_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tamam_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Tamam_42_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Tamam_42_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tamam_42_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  treeview_16x16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property treeview_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeview_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  treeview_32x32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property treeview_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeview_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Unlem_100_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Unlem_100_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Unlem_100_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Unlem_42_V_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Unlem_42_V_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Unlem_42_V_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property unpinbutton() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("unpinbutton", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  V_Asagi_32_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Asagi_32_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Asagi_32_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Detay_16_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Detay_16_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Detay_16_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Detay_80_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Detay_80_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Detay_80_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Ekle_16_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Ekle_16_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Ekle_16_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Kapat_16_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Kapat_16_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Kapat_16_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Kapat_32_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Kapat_32_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Kapat_32_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Kaydet_16_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Kaydet_16_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Kaydet_16_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Klavye_16_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Klavye_16_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Klavye_16_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Sec_24_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Sec_24_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Sec_24_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Sec_32_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Sec_32_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Sec_32_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Sil_16_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Sil_16_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Sil_16_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Tamam_32_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Tamam_32_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Tamam_32_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Tamam_40_R adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Tamam_40_R() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Tamam_40_R", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  V_Yukari_32_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property V_Yukari_32_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("V_Yukari_32_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Vazgec() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Vazgec", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Yazdir_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Yazdir_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Yazdir_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Yazdir_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Yazdir_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Yazdir_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Yeni_Kayit_16 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Yeni_Kayit_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Yeni_Kayit_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Yeni_Kayit_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Yeni_Kayit_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Yeni_Kayit_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Bir Svg dosyasını temsil eden SvgImage türünde yerelleştirilmiş bir kaynak arar.
        '''</summary>
        Public ReadOnly Property Yenile() As DevExpress.Utils.Svg.SvgImage
            Get
                Return CType(ResourceManager.GetObject("Yenile", resourceCulture),DevExpress.Utils.Svg.SvgImage)
            End Get
        End Property
        
        '''<summary>
        '''  Yukari_24_V_S adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Yukari_24_V_S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Yukari_24_V_S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Yukari_Ok_32 adlı bir resmi arar.
        '''</summary>
        Public ReadOnly Property Yukari_Ok_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Yukari_Ok_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
