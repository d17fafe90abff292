' Stand-in for the reports library (DevExpress XtraPrinting): enums, padding, pages and page bricks, written from the program's calls.

Namespace DevExpress.XtraPrinting

    <Flags()> Public Enum BorderSide
        None = 0
        Left = 1
        Top = 2
        Right = 4
        Bottom = 8
        All = 15
    End Enum

    Public Enum RtfExportMode
        SingleFile
        SingleFilePageByPage
    End Enum

    Public Enum TextAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 4
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
        BottomLeft = 256
        BottomCenter = 512
        BottomRight = 1024
    End Enum

    Public Enum ImageSizeMode
        Normal
        StretchImage
        AutoSize
        CenterImage
        ZoomImage
    End Enum

    Public Enum PageInfo
        None
        Number
        NumberOfTotal
        DateTime
    End Enum

    Public Structure PaddingInfo
        Public Left As Integer, Right As Integer, Top As Integer, Bottom As Integer
        Public Dpi As Single
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer, dpi As Single)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom : Me.Dpi = dpi
        End Sub
    End Structure

    Public Class RtfExportOptions
        Public Property ExportMode As RtfExportMode = RtfExportMode.SingleFilePageByPage
    End Class

    Public Class ExportOptions
        Public ReadOnly Property Rtf As New RtfExportOptions
    End Class

    Public Class PrintingSystem
        Public Property ContinuousPageNumbering As Boolean = True
    End Class

    ''' <summary>One placed piece of a page, in hundredths of an inch from the page's top-left corner.</summary>
    Public Class Brick
        Public Kind As BrickKind
        Public Bounds As Rectangle
        Public Text As String = ""
        Public Font As Font
        Public ForeColor As Color = Color.Black
        Public BackColor As Color = Color.Transparent
        Public Borders As BorderSide
        Public BorderWidth As Single = 1
        Public BorderColor As Color = Color.Black
        Public Alignment As TextAlignment = TextAlignment.TopLeft
        Public Padding As PaddingInfo
        Public Image As Image
        Public Sizing As ImageSizeMode
        Public Info As PageInfo
        Public LineWidth As Integer = 1
        ''' <summary>Cells of a table row (Kind = TableRow), positioned in page coordinates.</summary>
        Public Cells As New System.Collections.Generic.List(Of Brick)

        Friend Function MemberwiseCloneBrick() As Object
            Return MemberwiseClone()
        End Function

        ''' <summary>Text shown on the page with the given number of total pages.</summary>
        Public Function ShownText(pageNumber As Integer, pageCount As Integer) As String
            Select Case Kind
                Case BrickKind.PageInfo
                    Select Case Info
                        Case PageInfo.Number : Return pageNumber.ToString()
                        Case PageInfo.NumberOfTotal : Return pageNumber & " / " & pageCount
                        Case PageInfo.DateTime : Return Date.Now.ToString()
                    End Select
                    Return Text
            End Select
            Return Text
        End Function
    End Class

    Public Enum BrickKind
        Text
        Image
        Line
        Box
        PageInfo
        TableRow
    End Enum

    ''' <summary>A laid-out page: its size, margins and bricks. It keeps them when moved to another report.</summary>
    Public Class Page
        Public ReadOnly Bricks As New System.Collections.Generic.List(Of Brick)
        ''' <summary>Bricks repeated on every page (page header, bottom margin).</summary>
        Public ReadOnly PageBricks As New System.Collections.Generic.List(Of Brick)
        Public PageWidth As Integer = 850
        Public PageHeight As Integer = 1100
        Public Margins As New System.Drawing.Printing.Margins(100, 100, 100, 100)
    End Class

    Public Class PageList
        Inherits System.Collections.ObjectModel.Collection(Of Page)

        Public Sub AddRange(pages As System.Collections.Generic.IEnumerable(Of Page))
            If pages Is Nothing Then Return
            For Each p As Page In New System.Collections.Generic.List(Of Page)(pages)
                Add(p)
            Next
        End Sub
    End Class

End Namespace
