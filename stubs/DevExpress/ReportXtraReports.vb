' Stand-in for DevExpress.XtraReports (XtraReport loading a .repx layout, its parameters, ReportPrintTool): no rendering.

Namespace DevExpress.XtraReports.Parameters

    Public Class Parameter
        Public Property Name As String
        Public Property Description As String
        Public Property Value As Object
    End Class

    Public Class ParameterCollection
        Inherits System.Collections.ObjectModel.Collection(Of Parameter)
        ''' <summary>The parameter with this name, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Parameter
            Get
                Return Me.FirstOrDefault(Function(p) p.Name = name)
            End Get
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraReports.UI

    Public Class XtraReport
        Inherits Component
        Public Property RequestParameters As Boolean = True
        Public ReadOnly Property Parameters As New DevExpress.XtraReports.Parameters.ParameterCollection
        Public ReadOnly Property PrintingSystem As New DevExpress.XtraPrinting.PrintingSystem
        ''' <summary>The loaded .repx layout.</summary>
        Public Property Layout As System.Xml.Linq.XDocument

        ''' <summary>
        ''' Reads the .repx (XML) file; a missing or unreadable file throws as the file system does. Every
        ''' element with a Name attribute under a Parameters element becomes a parameter (value from ValueInfo).
        ''' </summary>
        Public Sub LoadLayout(ByVal fileName As String)
            Dim Belge = System.Xml.Linq.XDocument.Load(fileName)
            Parameters.Clear()
            For Each e In Belge.Descendants().Where(Function(x) x.Parent IsNot Nothing AndAlso x.Parent.Name.LocalName = "Parameters" AndAlso x.Attribute("Name") IsNot Nothing)
                Parameters.Add(New DevExpress.XtraReports.Parameters.Parameter With {
                    .Name = e.Attribute("Name").Value,
                    .Description = e.Attribute("Description")?.Value,
                    .Value = e.Attribute("ValueInfo")?.Value})
            Next
            Layout = Belge
        End Sub

        Public Shared Function FromFile(ByVal path As String, ByVal loadState As Boolean) As XtraReport
            Dim Rapor As New XtraReport
            Rapor.LoadLayout(path)
            Return Rapor
        End Function
    End Class

    Public Class ReportPrintTool
        Implements IDisposable
        Public ReadOnly Property Report As XtraReport
        Public Property AutoShowParametersPanel As Boolean = True

        Public Sub New(ByVal report As XtraReport)
            Me.Report = report
        End Sub

        Public ReadOnly Property PrintingSystem As DevExpress.XtraPrinting.PrintingSystemBase
            Get
                Return Report.PrintingSystem
            End Get
        End Property

        ' No rendering: preview and print to the default printer run and return.
        Public Sub ShowRibbonPreviewDialog()
        End Sub
        Public Sub ShowRibbonPreview()
        End Sub
        Public Sub Print()
        End Sub
        ''' <summary>A printer name this machine does not know throws InvalidPrinterException.</summary>
        Public Sub Print(ByVal printerName As String)
            Dim Ayar As New System.Drawing.Printing.PrinterSettings, Gecerli As Boolean
            Try
                Ayar.PrinterName = printerName
                Gecerli = Ayar.IsValid
            Catch ex As Exception
                Gecerli = False ' Mono without a print service fails here for any name.
            End Try
            If Not Gecerli Then Throw New System.Drawing.Printing.InvalidPrinterException(New System.Drawing.Printing.PrinterSettings)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
