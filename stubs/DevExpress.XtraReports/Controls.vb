' Stand-in for the reports library (DevExpress XtraReports report controls and bands), written from the program's calls.

Namespace DevExpress.XtraReports.UI

    ''' <summary>
    ''' These flags are stored, but nothing in this stub reads them. Appearance always comes from
    ''' the control, then its parents, then the report. XtraReports uses these flags to choose
    ''' between a control's own setting and the setting from its style.
    ''' </summary>
    Public Class XRControlStyle
        Public Property UseFont As Boolean = True
        Public Property UseBorders As Boolean = True
        Public Property UseForeColor As Boolean = True
        Public Property UseBackColor As Boolean = True
        Public Property UseTextAlignment As Boolean = True
        Public Property UsePadding As Boolean = True
        Public Property UseBorderWidth As Boolean = True
    End Class

    Public Class XRBinding
        Public ReadOnly PropertyName As String
        Public ReadOnly DataSource As Object
        Public ReadOnly DataMember As String
        Public ReadOnly FormatString As String
        Public Sub New(propertyName As String, dataSource As Object, dataMember As String, formatString As String)
            Me.PropertyName = propertyName : Me.DataSource = dataSource
            Me.DataMember = dataMember : Me.FormatString = formatString
        End Sub
    End Class

    ''' <summary>
    ''' Bindings are only collected here. Nothing in this stub evaluates them, so a bound control
    ''' shows only its Text. XtraReports instead fills the bound property from the data source when
    ''' the document is built.
    ''' </summary>
    Public Class XRBindingCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRBinding)
        Public Sub AddRange(bindings() As XRBinding)
            For Each b As XRBinding In bindings
                Add(b)
            Next
        End Sub
    End Class

    ''' <summary>Child list of a control; sets the parent of what is put in it.</summary>
    Public Class XRControlCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRControl)
        Private ReadOnly owner As XRControl
        Friend Sub New(owner As XRControl)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As XRControl)
            If item IsNot Nothing Then item.Parent = owner
            MyBase.InsertItem(index, item)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As XRControl)
            If item IsNot Nothing Then item.Parent = owner
            MyBase.SetItem(index, item)
        End Sub
        Public Sub AddRange(controls() As XRControl)
            For Each c As XRControl In controls
                Add(c)
            Next
        End Sub
    End Class

    Public Class XRControl
        Inherits System.ComponentModel.Component

        Private _font As Font, _fore As Color?, _back As Color?, _borders As BorderSide?, _borderWidth As Single?
        Private _align As TextAlignment?, _borderColor As Color?

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer = 100
        Public Property Height As Integer = 25
        Public Property CanGrow As Boolean = True
        Public Property CanShrink As Boolean = False
        Public Property KeepTogether As Boolean = False
        Public Property Padding As PaddingInfo = New PaddingInfo(0, 0, 0, 0, 100.0F)
        Public ReadOnly Property StylePriority As New XRControlStyle
        Public ReadOnly Property DataBindings As New XRBindingCollection
        Public ReadOnly Property Controls As XRControlCollection
        Public Property Parent As XRControl

        Public Sub New()
            Controls = New XRControlCollection(Me)
        End Sub

        Public Property Location As Point
            Get
                Return New Point(Left, Top)
            End Get
            Set(value As Point)
                Left = value.X : Top = value.Y
            End Set
        End Property

        Public Property Size As Size
            Get
                Return New Size(Width, Height)
            End Get
            Set(value As Size)
                Width = value.Width : Height = value.Height
            End Set
        End Property

        ''' <summary>Report this control is placed in, through its band.</summary>
        Public Overridable ReadOnly Property Report As XtraReport
            Get
                If Parent Is Nothing Then Return Nothing
                Return Parent.Report
            End Get
        End Property

        ' Appearance not set on a control comes from its parent, then from the report.
        Public Property Font As Font
            Get
                If _font IsNot Nothing Then Return _font
                If Parent IsNot Nothing Then Return Parent.Font
                If Report IsNot Nothing Then Return Report.Font
                Return XtraReport.DefaultReportFont
            End Get
            Set(value As Font)
                _font = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                If _fore.HasValue Then Return _fore.Value
                If Parent IsNot Nothing Then Return Parent.ForeColor
                Return Color.Black
            End Get
            Set(value As Color)
                _fore = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                If _back.HasValue Then Return _back.Value
                If Parent IsNot Nothing Then Return Parent.BackColor
                Return Color.Transparent
            End Get
            Set(value As Color)
                _back = value
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                If _borderColor.HasValue Then Return _borderColor.Value
                If Parent IsNot Nothing Then Return Parent.BorderColor
                Return Color.Black
            End Get
            Set(value As Color)
                _borderColor = value
            End Set
        End Property

        Public Property Borders As BorderSide
            Get
                If _borders.HasValue Then Return _borders.Value
                If Parent IsNot Nothing Then Return Parent.Borders
                Return BorderSide.None
            End Get
            Set(value As BorderSide)
                _borders = value
            End Set
        End Property

        Public Property BorderWidth As Single
            Get
                If _borderWidth.HasValue Then Return _borderWidth.Value
                If Parent IsNot Nothing Then Return Parent.BorderWidth
                Return 1
            End Get
            Set(value As Single)
                _borderWidth = value
            End Set
        End Property

        Public Property TextAlignment As TextAlignment
            Get
                If _align.HasValue Then Return _align.Value
                If Parent IsNot Nothing Then Return Parent.TextAlignment
                Return TextAlignment.TopLeft
            End Get
            Set(value As TextAlignment)
                _align = value
            End Set
        End Property
    End Class

    Public Class XRLabel
        Inherits XRControl
        Public Property Multiline As Boolean = False
        Public Property WordWrap As Boolean = True
        Public Sub New()
            Padding = New PaddingInfo(2, 2, 0, 0, 100.0F)
        End Sub
    End Class

    Public Class XRTableCell
        Inherits XRLabel
    End Class

    Public Class XRTableCellCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRTableCell)
        Private ReadOnly owner As XRTableRow
        Friend Sub New(owner As XRTableRow)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As XRTableCell)
            If item IsNot Nothing Then item.Parent = owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class XRTableRow
        Inherits XRControl
        Public ReadOnly Property Cells As XRTableCellCollection
        Public Sub New()
            Cells = New XRTableCellCollection(Me)
        End Sub
    End Class

    Public Class XRTableRowCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRTableRow)
        Private ReadOnly owner As XRTable
        Friend Sub New(owner As XRTable)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As XRTableRow)
            If item IsNot Nothing Then item.Parent = owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class XRTable
        Inherits XRControl
        Implements System.ComponentModel.ISupportInitialize
        Public ReadOnly Property Rows As XRTableRowCollection
        Public Sub New()
            Rows = New XRTableRowCollection(Me)
        End Sub
        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, so rows and cells keep exactly the sizes
        ''' set on them. In XtraReports these calls suspend and then resume the table's layout
        ''' adjustments.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class XRPanel
        Inherits XRControl
    End Class

    Public Class XRPictureBox
        Inherits XRControl
        Public Property Image As Image
        Public Property Sizing As ImageSizeMode = ImageSizeMode.Normal
    End Class

    Public Class XRPageInfo
        Inherits XRLabel
        Public Property PageInfo As PageInfo = PageInfo.NumberOfTotal
    End Class

    Public Class XRLine
        Inherits XRControl
        Public Property LineWidth As Integer = 1
    End Class

    Public Class XRPageBreak
        Inherits XRControl
        Public Sub New()
            Height = 0
        End Sub
    End Class

    Public Class XRSubreport
        Inherits XRControl
        Public Property ReportSource As XtraReport
    End Class

    Public MustInherit Class Band
        Inherits XRControl
        Friend Owner As XtraReport
        Public Sub New()
            Height = 100
        End Sub
        Public Overrides ReadOnly Property Report As XtraReport
            Get
                Return Owner
            End Get
        End Property
        ''' <summary>Place in the printed order of the body bands; page bands return -1.</summary>
        Friend Overridable ReadOnly Property BodyOrder As Integer
            Get
                Return -1
            End Get
        End Property
    End Class

    Public Class ReportHeaderBand
        Inherits Band
        Friend Overrides ReadOnly Property BodyOrder As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class GroupHeaderBand
        Inherits Band
        Friend Overrides ReadOnly Property BodyOrder As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    Public Class DetailBand
        Inherits Band
        Friend Overrides ReadOnly Property BodyOrder As Integer
            Get
                Return 2
            End Get
        End Property
    End Class

    Public Class PageHeaderBand
        Inherits Band
    End Class

    Public Class BottomMarginBand
        Inherits Band
    End Class

    Public Class BandCollection
        Inherits System.Collections.ObjectModel.Collection(Of Band)
        Private ReadOnly owner As XtraReport
        Friend Sub New(owner As XtraReport)
            Me.owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Band)
            ' As in the real library, a band the report already holds is not added again.
            If item IsNot Nothing AndAlso Contains(item) Then Exit Sub
            If item IsNot Nothing Then item.Owner = owner
            MyBase.InsertItem(index, item)
        End Sub
        Public Sub AddRange(bands() As Band)
            For Each b As Band In bands
                Add(b)
            Next
        End Sub
        ''' <summary>First band of exactly the given type, or Nothing.</summary>
        Public Function GetBandByType(bandType As Type) As Band
            For Each b As Band In Me
                If b IsNot Nothing AndAlso b.GetType() Is bandType Then Return b
            Next
            Return Nothing
        End Function
    End Class

End Namespace
