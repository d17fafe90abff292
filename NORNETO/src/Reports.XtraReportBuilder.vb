' Builds a DevExpress report by stacking labels, text blocks, tables and images down a report
' header band at a running vertical offset. Each add method places its control at the current
' position, passes it to addControl, then calls advance to move the offset down. addControl puts
' the control inside the keepTogether panel when one is set, except for subreports, which always
' go straight on the band. Growable text and tables are wrapped in their own small report inside a
' zero-height subreport, so the offset moves by only one pixel for them. calcHeight measures such
' nested content, and adjustWidths clips controls to a given width.
Imports System.Drawing.Printing
Imports DevExpress
Imports DevExpress.Data.Filtering
Imports System.Math

Partial Module Reports
    Partial Public Class XtraReportBuilder

        ''' <summary>
        ''' Report whose page size and margins set the usable width and height.
        ''' </summary>
        Private report As XtraReports.UI.XtraReport
        Private band As XtraReports.UI.ReportHeaderBand
        ''' <summary>
        ''' Optional panel that addControl fills instead of the band; when it is Nothing, controls
        ''' go on the band.
        ''' </summary>
        Private keepTogether As XtraReports.UI.XRPanel
        ''' <summary>
        ''' Vertical offset in band coordinates where the next control is placed.
        ''' </summary>
        Private position As Integer
        ''' <summary>
        ''' When False, advance leaves position alone, so later controls overlap at the same offset.
        ''' </summary>
        Private autoAdvance As Boolean

        ''' <summary>
        ''' A Nothing font falls back to defaultFont, and the label height is taken from that font.
        ''' Because CanGrow is False, the label stays one line tall.
        ''' </summary>
        Public Function addLine(left As Integer, width As Integer, ByRef text As String, ByRef font As Font) As XtraReports.UI.XRLabel
            Dim l As New XtraReports.UI.XRLabel
            l.Text = text
            l.Font = IIf(font Is Nothing, defaultFont, font)
            l.Top = position
            l.Left = left
            l.Height = l.Font.Height
            l.Width = width
            l.CanGrow = False
            ' addControl takes a ByRef XRControl, so the label passes through a variable of that
            ' type and is cast back afterwards.
            Dim c As XtraReports.UI.XRControl = l
            addControl(c)
            l = DirectCast(c, XtraReports.UI.XRLabel)
            advance(l.Height)
            Return l
        End Function

        ''' <summary>
        ''' Returns Nothing and adds nothing when text is Nothing or empty. Otherwise the label runs
        ''' from left to the right page edge. Position moves by only one font line, and any extra
        ''' height from CanGrow shows only when the report is rendered.
        ''' </summary>
        Public Function addLines(left As Integer, ByRef text As String, ByRef font As Font) As XtraReports.UI.XRLabel
            If text Is Nothing Or text = "" Then Return Nothing
            Dim l As XtraReports.UI.XRLabel = addLine(left, pageWidth() - left, text, font)
            l.Multiline = True
            l.CanGrow = True
            l.CanShrink = True
            Return l
        End Function

        ''' <summary>
        ''' Uses the full pageWidth() as the width, even when left is greater than zero.
        ''' </summary>
        Public Function addText(left As Integer, ByRef text As String, font As Font) As XtraReports.UI.XRLabel
            Return addText(left, pageWidth(), text, font)
        End Function

        ''' <summary>
        ''' Puts a growable multiline label alone in a separate report and embeds it as a subreport,
        ''' so the text can take any height when rendered.
        ''' </summary>
        Public Function addText(left As Integer, width As Integer, ByRef text As String, font As Font) As XtraReports.UI.XRLabel
            Dim rep As New XtraReports.UI.XtraReport
            Dim band As New XtraReports.UI.ReportHeaderBand
            band.Height = 0
            Dim lab As New XtraReports.UI.XRLabel
            lab.Text = text
            lab.CanGrow = True
            lab.CanShrink = True
            lab.Left = 0
            lab.Top = 0
            lab.Width = width
            lab.Multiline = True
            lab.Font = IIf(font Is Nothing, defaultFont, font)
            band.Controls.Add(lab)
            rep.Bands.Add(band)
            Dim r As New XtraReports.UI.XRSubreport
            ' The subreport starts at zero height, so it takes no layout space here, and
            ' advance(1) puts the next control one pixel below it.
            r.Height = 0
            r.Top = position
            r.Left = left
            r.ReportSource = rep
            Dim c As XtraReports.UI.XRControl = r
            addControl(c)
            r = c
            advance(1)
            Return lab
        End Function

        Public Function addTable(left As Integer, ByRef columnWidths() As Integer, ByRef data(,) As String, borders As XtraPrinting.BorderSide, font As Font, headerRows As Integer, keepTogether As Boolean) As XtraReports.UI.XRTable
            Return addTable(left, Nothing, columnWidths, data, borders, font, Color.Black, Color.White, Color.LightCyan, headerRows, Color.LightCyan, keepTogether)
        End Function

        Public Function addTable(left As Integer, ByRef title As String, ByRef columnWidths() As Integer, ByRef data(,) As String, borders As XtraPrinting.BorderSide, font As Font, headerRows As Integer, keepTogether As Boolean) As XtraReports.UI.XRTable
            Return addTable(left, title, columnWidths, data, borders, font, Color.Black, Color.White, Color.LightCyan, headerRows, Color.LightCyan, keepTogether)
        End Function

        ''' <summary>
        ''' When the column widths add up to more than the page width, they are scaled down in the
        ''' caller's own array. For example, widths 300 and 500 on a 600-pixel page give z = 0.75,
        ''' so the widths become 225 and 375.
        ''' </summary>
        Public Function addTable(left As Integer, ByRef title As String, ByRef columnWidths() As Integer, ByRef data(,) As String, borders As XtraPrinting.BorderSide, font As Font,
            ByRef foreColor As Color, ByRef backColor1 As Color, ByRef backColor2 As Color, headerRows As Integer, ByRef headerColor As Color, keepTogether As Boolean) As XtraReports.UI.XRTable
            Dim w = 0
            For i = 0 To columnWidths.GetUpperBound(0)
                w = w + columnWidths(i)
            Next
            If w > pageWidth() Then
                Dim z As Single = CSng(pageWidth()) / CSng(w)
                For i = 0 To columnWidths.GetUpperBound(0)
                    columnWidths(i) = Math.Floor(columnWidths(i) * z)
                Next
            End If
            Dim rep As New XtraReports.UI.XtraReport
            Dim band As New XtraReports.UI.ReportHeaderBand
            band.Height = 0
            ' The count along data's second dimension goes in as the first argument, and the row
            ' height is 1.2 times the font height (a 15-pixel font gives 18). The font falls back
            ' to defaultFont as elsewhere.
            Dim tab As XtraReports.UI.XRTable = Utils.createTable(data.GetUpperBound(1) - data.GetLowerBound(1) + 1, CInt(CType(IIf(font Is Nothing, defaultFont, font), Font).Height * 1.2), columnWidths, data, borders, IIf(font Is Nothing, defaultFont, font), foreColor, backColor1, backColor2, headerRows, headerColor)
            tab.CanGrow = False
            tab.CanShrink = True
            tab.Left = 0
            tab.Top = 0
            ' A title adds a 16-pixel-high row at index 0: a blank 16-pixel cell, then the title
            ' cell across the rest of the width, both with a bottom border. The table height grows
            ' by that row.
            If Not title Is Nothing Then
                Dim fCell As New XtraReports.UI.XRTableCell
                fCell.Width = 16
                fCell.Borders = XtraPrinting.BorderSide.Bottom
                Dim cell As New XtraReports.UI.XRTableCell
                cell.Text = title
                cell.Font = SubReport.TABLE_TITLE_FONT
                cell.Left = 16
                cell.Width = tab.Width - 16
                cell.Borders = XtraPrinting.BorderSide.Bottom
                Dim row As New XtraReports.UI.XRTableRow
                row.Width = tab.Width
                row.Height = 16
                row.Cells.Add(fCell)
                row.Cells.Add(cell)
                tab.BeginInit()
                tab.Rows.Insert(0, row)
                tab.Height = tab.Height + row.Height
                tab.EndInit()
            Else
            End If
            ' Puts the table in a fixed-size panel 5 pixels taller than the table.
            If keepTogether Then
                Dim kt As New XtraReports.UI.XRPanel
                kt.Height = tab.Height + 5
                kt.Width = tab.Width
                kt.CanGrow = False
                kt.CanShrink = False
                kt.Controls.Add(tab)
                band.Controls.Add(kt)
            Else
                band.Controls.Add(tab)
            End If
            rep.Bands.Add(band)
            ' As in addText, a zero-height subreport holds the table, and the offset advances by
            ' one pixel.
            Dim r As New XtraReports.UI.XRSubreport
            r.Height = 0
            r.Top = position
            r.Left = left
            r.ReportSource = rep
            Dim c As XtraReports.UI.XRControl = r
            addControl(c)
            r = c
            advance(1)
            Return tab
        End Function

        ''' <summary>
        ''' Uses the bitmap's own size with AutoSize. A Nothing bitmap returns Nothing and adds
        ''' nothing.
        ''' </summary>
        Public Function addImage(left As Integer, ByRef bmp As Bitmap) As XtraReports.UI.XRPictureBox
            If bmp Is Nothing Then Return Nothing
            Return addImage(left, bmp, bmp.Width, bmp.Height, DevExpress.XtraPrinting.ImageSizeMode.AutoSize)
        End Function

        Public Function addImage(left As Integer, ByRef bmp As Bitmap, width As Integer, height As Integer, sizeMode As DevExpress.XtraPrinting.ImageSizeMode) As XtraReports.UI.XRPictureBox
            If bmp Is Nothing Then Return Nothing
            Dim p As New XtraReports.UI.XRPictureBox
            p.Image = bmp
            p.Top = position
            p.Left = left
            p.Height = height
            p.Width = width
            p.Sizing = sizeMode
            ' An image wider than the page is shrunk to the page width with its aspect ratio kept,
            ' then shown with ZoomImage. For example, a 1000×500 request on a 649-pixel page gives
            ' a height of CInt(324.5) = 324.
            If p.Width > pageWidth() Then
                p.Width = pageWidth()
                p.Height = CInt(CSng(pageWidth()) / CSng(width) * height)
                p.Sizing = DevExpress.XtraPrinting.ImageSizeMode.ZoomImage
            End If
            Dim c As XtraReports.UI.XRControl = p
            addControl(c)
            p = DirectCast(c, XtraReports.UI.XRPictureBox)
            advance(p.Height)
            Return p
        End Function

        ''' <summary>
        ''' Inside the panel, Top is made relative to the panel: position 200 with the panel at 150
        ''' gives 50.
        ''' </summary>
        Private Sub addControl(ByRef c As XtraReports.UI.XRControl)
            If keepTogether Is Nothing Or TypeOf c Is XtraReports.UI.XRSubreport Then
                band.Controls.Add(c)
            Else
                c.Top = c.Top - keepTogether.Top
                keepTogether.Controls.Add(c)
            End If
        End Sub

        ''' <summary>
        ''' Usable width between the margins, less one pixel. For example, an 850 page with 100
        ''' margins on each side gives 649.
        ''' </summary>
        Public Function pageWidth() As Integer
            Return report.PageWidth - report.Margins.Left - report.Margins.Right - 1
        End Function

        Public Function pageHeight() As Integer
            Return report.PageHeight - report.Margins.Top - report.Margins.Bottom - 1
        End Function

        ''' <summary>
        ''' For a subreport, returns the lowest bottom edge (Top + height) among the controls in its
        ''' report header band. For a panel, it does the same over the panel's children, recursing
        ''' into each one. Any other control returns its own Height, and Nothing gives 0.
        ''' </summary>
        Private Shared Function calcHeight(ByRef ctrl As XtraReports.UI.XRControl) As Integer
            If ctrl Is Nothing Then Return 0
            If TypeOf ctrl Is XtraReports.UI.XRSubreport Then
                Dim band As XtraReports.UI.ReportHeaderBand = DirectCast(CType(ctrl, XtraReports.UI.XRSubreport).ReportSource.Bands.GetBandByType(GetType(XtraReports.UI.ReportHeaderBand)), XtraReports.UI.ReportHeaderBand)
                Dim height As Integer = 0
                For Each c As XtraReports.UI.XRControl In band.Controls
                    height = Math.Max(height, c.Top + calcHeight(c))
                Next
                Return height
            ElseIf TypeOf ctrl Is XtraReports.UI.XRPanel Then
                Dim height As Integer = 0
                For Each c As XtraReports.UI.XRControl In ctrl.Controls
                    height = Math.Max(height, c.Top + calcHeight(c))
                Next
                Return height
            Else
                Return ctrl.Height
            End If
        End Function

        Private Sub advance(pixels As Integer)
            If autoAdvance Then
                position = position + pixels
            End If
        End Sub

        ''' <summary>
        ''' Clips each control that runs past pWidth so that its right edge lands on pWidth; for
        ''' example, left 100 with width 550 against 600 becomes width 500. It then recurses into
        ''' each subreport's report with the width reduced by that subreport's Left.
        ''' </summary>
        Private Sub adjustWidths(ByRef rep As XtraReports.UI.XtraReport, pWidth As Integer)
            For Each band As XtraReports.UI.Band In rep.Bands
                For Each c As XtraReports.UI.XRControl In band.Controls
                    If c.Width + c.Left > pWidth Then
                        c.Width = pWidth - c.Left
                    End If
                    If TypeOf c Is XtraReports.UI.XRSubreport Then
                        Dim r As XtraReports.UI.XRSubreport = DirectCast(c, XtraReports.UI.XRSubreport)
                        If Not r.ReportSource Is Nothing Then adjustWidths(r.ReportSource, pWidth - r.Left)
                    End If
                Next
            Next
        End Sub

    End Class

End Module
