' Stand-in for the reports library (DevExpress XtraReport: bands, document creation, pages, RTF export, preview), written from the program's calls.

Namespace DevExpress.XtraReports.UI

    Public Class XtraReport
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Friend Shared ReadOnly DefaultReportFont As New Font("Times New Roman", 9.75F)

        Public ReadOnly Property Bands As BandCollection
        Public ReadOnly Property Pages As New PageList
        Public ReadOnly Property ExportOptions As New ExportOptions
        Public ReadOnly Property PrintingSystem As New PrintingSystem
        ''' <summary>Page size in hundredths of an inch (Letter).</summary>
        Public Property PageWidth As Integer = 850
        Public Property PageHeight As Integer = 1100
        Public Property Margins As New System.Drawing.Printing.Margins(100, 100, 100, 100)
        Public Property Name As String = ""
        Public Property Version As String = ""
        Public Property XmlDataPath As String = ""
        Public Property Font As Font = DefaultReportFont

        ' Set once CreateDocument has filled Pages; export and preview create the document otherwise.
        Private documentCreated As Boolean

        Public Sub New()
            Bands = New BandCollection(Me)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>Lays the bands out into pages, replacing any pages there were.</summary>
        Public Sub CreateDocument()
            Pages.Clear()
            Pages.AddRange(ReportLayout.Paginate(Me))
            documentCreated = True
        End Sub

        Private Sub EnsureDocument()
            If Not documentCreated Then CreateDocument()
        End Sub

        Public Sub ExportToRtf(path As String)
            EnsureDocument()
            System.IO.File.WriteAllText(path, RtfWriter.Write(Pages, ExportOptions.Rtf.ExportMode), System.Text.Encoding.ASCII)
        End Sub

        Public Sub ShowPreviewDialog()
            EnsureDocument()
            Using f As New PreviewForm(Pages, If(Name, ""))
                f.ShowDialog()
            End Using
        End Sub

    End Class

End Namespace
