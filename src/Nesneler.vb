' Wraps DevExpress tooltip and alert controls as reusable notification helpers. NFToolTip shows a
' super-tip at the top right of a point. Its icon comes from one of three places: a lazily built
' SVG collection indexed by the notification kind, a freshly built one-image list, or an index
' into the current list. It hides its hint when the NFEvents instance raises ToolTipGizle.
' AlertNesne is an AlertControl that disposes itself when its alert form closes and lets callers
' append buttons.
Imports DevExpress.Utils
Imports DevExpress.Utils.Svg
Imports DevExpress.XtraBars.Alerter

Public Module Nesneler

    Public Class NFToolTip
        Inherits ToolTipController
        Private WithEvents Eventlar As New NFEvents
        Public Sub New()
            MyBase.New()
            MyBase.ToolTipStyle = ToolTipStyle.Windows7
            MyBase.ToolTipType = ToolTipType.SuperTip
            ' The hint hides itself 1500 ms after it appears.
            MyBase.AutoPopDelay = 1500
        End Sub
        Public Property ImgList As Object
            Get
                Return MyBase.ImageList
            End Get
            Set(value As Object)
                MyBase.ImageList = value
            End Set
        End Property
        ''' <summary>
        ''' Each value doubles as an image index: kayit (0) picks "save", which is added first, and
        ''' sil (1) picks "actions_remove".
        ''' </summary>
        Public Enum bildirimSekli
            kayit = 0
            sil = 1
        End Enum
        Public Sub Goster(bildirimSekli As bildirimSekli)
            ' The collection is built only when no list exists, so a list set earlier by another
            ' overload is kept and indexed instead.
            If ImgList Is Nothing Then
                ImgList = New DevExpress.Utils.SvgImageCollection
                ImgList.Add("save", "image://svgimages/save/save.svg")
                ImgList.Add("actions_remove", "image://svgimages/icon builder/actions_remove.svg")
            End If

            If TypeOf ImgList Is DevExpress.Utils.SvgImageCollection Then
                ' Touch-screen mode uses 24×24 icons, otherwise 16×16; bitmap lists keep their own
                ' size.
                If RegeditIslemleri.Gorunum.DokunmatikEkran Then
                    TryCast(ImgList, DevExpress.Utils.SvgImageCollection).ImageSize = New Size(24, 24)
                Else
                    TryCast(ImgList, DevExpress.Utils.SvgImageCollection).ImageSize = New Size(16, 16)
                End If
            End If
            MyBase.ImageIndex = bildirimSekli
            Dim Baslik = "İşlem Başarılı"
            Dim Metin As String

            Select Case bildirimSekli
                Case NFToolTip.bildirimSekli.kayit
                    Metin = "Kayıt saklandı."
                Case NFToolTip.bildirimSekli.sil
                    Metin = "Kayıt silindi."
                Case Else
                    Metin = String.Empty
            End Select

            Me.ShowHint(Metin, Baslik, ToolTipLocation.TopRight, Control.MousePosition)
        End Sub
        Public Sub Goster(Baslik As String, Metin As String, Image As Bitmap, Point As Point)

            If Image IsNot Nothing Then
                ' Each call with an image replaces the whole list, so the new image is always
                ' index 0.
                ImgList = New System.Windows.Forms.ImageList
                ImgList.Images.Clear()
                ImgList.Images.Add(Image)
                Me.ImageIndex = 0
            ElseIf MyBase.ImageIndex <> 0 Then
                Me.ImageIndex = MyBase.ImageIndex
            End If

            Me.ShowHint(Metin, Baslik, ToolTipLocation.TopRight, Point)
        End Sub
        Public Sub Goster(Baslik As String, Metin As String, svgImage As SvgImage, Point As Point)

            If svgImage IsNot Nothing Then
                ImgList = New SvgImageCollection
                ImgList.Clear()
                ImgList.Add("svgIcon", svgImage)
                Me.ImageIndex = 0
            ElseIf MyBase.ImageIndex <> 0 Then
                Me.ImageIndex = MyBase.ImageIndex
            End If

            Me.ShowHint(Metin, Baslik, ToolTipLocation.TopRight, Point)
        End Sub
        Public Sub Goster(Baslik As String, Metin As String, ImageIndex As Byte, Point As Point)
            ' A zero index leaves the previously set index in place.
            If ImageIndex <> 0 Then
                Me.ImageIndex = ImageIndex
            End If

            Me.ShowHint(Metin, Baslik, ToolTipLocation.TopRight, Point)
        End Sub
        Private Sub ToolTipGizle() Handles Eventlar.ToolTipGizle
            MyBase.HideHint()
        End Sub
    End Class
    Public Class AlertNesne
        Inherits AlertControl
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Disposes the whole controller once an alert form starts closing.
        ''' </summary>
        Private Sub Closed() Handles MyBase.FormClosing
            Dispose()
        End Sub
        Public Class YeniButon
            Inherits AlertButton

        End Class
        Sub ButonEkle(Buton As AlertButton)
            MyBase.Buttons.Add(Buton)
        End Sub

    End Class

End Module
