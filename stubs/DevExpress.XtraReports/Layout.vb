' Stand-in for the reports library (DevExpress XtraReports document layout: bands into pages), written from the program's calls.

Namespace DevExpress.XtraReports.UI

    ''' <summary>Unsplittable piece of the body (a label, picture, table row, kept-together panel) or a forced page break.</summary>
    Friend Class Atom
        Public Y As Integer
        Public Height As Integer
        Public IsBreak As Boolean
        Public ReadOnly Bricks As New List(Of Brick)
    End Class

    Friend Class ReportLayout

        ' Text is measured at 100 dpi, so one pixel is one report unit (a hundredth of an inch).
        Private Shared ReadOnly measureBmp As Bitmap = MakeMeasureBitmap()
        Private Shared ReadOnly measureLock As New Object

        Private Shared Function MakeMeasureBitmap() As Bitmap
            Dim b As New Bitmap(1, 1)
            b.SetResolution(100, 100)
            Return b
        End Function

        Friend Shared Function MeasureTextHeight(text As String, font As Font, width As Integer) As Integer
            If String.IsNullOrEmpty(text) Then Return 0
            SyncLock measureLock
                Using g As Graphics = Graphics.FromImage(measureBmp)
                    Dim s As SizeF = g.MeasureString(text, font, Math.Max(1, width))
                    Return CInt(Math.Ceiling(s.Height))
                End Using
            End SyncLock
        End Function

        ''' <summary>Lays the report's bands out and cuts the body into pages.</summary>
        Public Shared Function Paginate(rep As XtraReport) As List(Of Page)
            Dim top As Integer = rep.Margins.Top
            Dim contentLeft As Integer = rep.Margins.Left

            ' Page header: laid out once, repeated at the top of every page.
            Dim headerAtoms As New List(Of Atom)
            Dim headerHeight As Integer = 0
            Dim marginAtoms As New List(Of Atom)
            For Each b As Band In rep.Bands
                If TypeOf b Is PageHeaderBand Then
                    headerHeight += LayoutContainer(b.Controls, b.Height, contentLeft, top + headerHeight, headerAtoms)
                ElseIf TypeOf b Is BottomMarginBand Then
                    LayoutContainer(b.Controls, b.Height, contentLeft, rep.PageHeight - rep.Margins.Bottom, marginAtoms)
                End If
            Next

            ' Body: report header, group header, detail, in that order, one after another.
            Dim bodyAtoms As New List(Of Atom)
            Dim y As Integer = 0
            ' Each body band is laid out once and no data source is read, so the detail band
            ' appears only once. XtraReports prints the detail band once for each data record.
            For Each b As Band In BodyBands(rep)
                y += LayoutContainer(b.Controls, b.Height, contentLeft, y, bodyAtoms)
            Next

            Dim pageBody As Integer = Math.Max(1, rep.PageHeight - rep.Margins.Top - rep.Margins.Bottom - headerHeight)
            Dim bodyTop As Integer = top + headerHeight
            Dim pages As New List(Of Page)
            Dim newPage = Function() As Page
                              Dim p As New Page With {.PageWidth = rep.PageWidth, .PageHeight = rep.PageHeight,
                                                      .Margins = New System.Drawing.Printing.Margins(rep.Margins.Left, rep.Margins.Right, rep.Margins.Top, rep.Margins.Bottom)}
                              For Each a As Atom In headerAtoms
                                  p.PageBricks.AddRange(a.Bricks)
                              Next
                              For Each a As Atom In marginAtoms
                                  p.PageBricks.AddRange(a.Bricks)
                              Next
                              pages.Add(p)
                              Return p
                          End Function
            Dim cur As Page = newPage()
            Dim curIndex As Integer = 0
            Dim curUsed As Boolean = False
            Dim shift As Integer = 0
            ' Atoms in order of their top; an atom that would cross the bottom of its page moves to
            ' the next page and takes everything after it along.
            Dim ordered As List(Of Atom) = bodyAtoms.Select(Function(a, i) New With {a, i}).OrderBy(Function(t) t.a.Y).ThenBy(Function(t) t.i).Select(Function(t) t.a).ToList()
            For Each a As Atom In ordered
                Dim yy As Integer = a.Y + shift
                Dim pageStart As Integer = curIndex * pageBody
                If a.IsBreak Then
                    If curUsed OrElse yy > pageStart Then
                        shift += (curIndex + 1) * pageBody - yy
                        cur = newPage() : curIndex += 1 : curUsed = False
                    End If
                    Continue For
                End If
                Do While yy >= (curIndex + 1) * pageBody
                    cur = newPage() : curIndex += 1 : curUsed = False
                Loop
                pageStart = curIndex * pageBody
                ' An atom moves to the next page only when it starts below the top of a page that
                ' already holds something. It is never split, so an atom taller than a page body
                ' runs past the bottom margin. XtraReports instead splits a label's text over
                ' pages unless it is kept together.
                If yy + a.Height > pageStart + pageBody AndAlso yy > pageStart AndAlso curUsed Then
                    shift += pageStart + pageBody - yy
                    yy = pageStart + pageBody
                    cur = newPage() : curIndex += 1 : curUsed = False
                    pageStart = curIndex * pageBody
                End If
                Dim dy As Integer = bodyTop + (yy - pageStart) - a.Y
                For Each br As Brick In a.Bricks
                    cur.Bricks.Add(Moved(br, dy))
                Next
                curUsed = True
            Next
            Return pages
        End Function

        Private Shared Function BodyBands(rep As XtraReport) As List(Of Band)
            Return rep.Bands.Where(Function(b) b IsNot Nothing AndAlso b.BodyOrder >= 0).Select(Function(b, i) New With {b, i}).
                OrderBy(Function(t) t.b.BodyOrder).ThenBy(Function(t) t.i).Select(Function(t) t.b).ToList()
        End Function

        Private Shared Function Moved(br As Brick, dy As Integer) As Brick
            Dim n As Brick = DirectCast(br.MemberwiseCloneBrick(), Brick)
            n.Bounds.Offset(0, dy)
            n.Cells = New List(Of Brick)
            For Each c As Brick In br.Cells
                n.Cells.Add(Moved(c, dy))
            Next
            Return n
        End Function

        ''' <summary>
        ''' Places controls of a band or panel with its top at y. A control that grows or shrinks
        ''' moves the controls lying wholly below it by the same amount. Returns the laid-out height.
        ''' </summary>
        Friend Shared Function LayoutContainer(controls As IEnumerable(Of XRControl), designHeight As Integer, x As Integer, y As Integer, atoms As List(Of Atom)) As Integer
            Dim list As List(Of XRControl) = controls.Where(Function(c) c IsNot Nothing).Select(Function(c, i) New With {c, i}).
                OrderBy(Function(t) t.c.Top).ThenBy(Function(t) t.i).Select(Function(t) t.c).ToList()
            Dim done As New List(Of KeyValuePair(Of Integer, Integer)) ' design bottom, change of bottom
            Dim bottom As Integer = 0, maxDelta As Integer = 0
            For Each c As XRControl In list
                Dim shift As Integer = 0, found As Boolean = False
                For Each d In done
                    If d.Key <= c.Top AndAlso (Not found OrElse d.Value > shift) Then shift = d.Value : found = True
                Next
                Dim h As Integer = LayoutControl(c, x + c.Left, y + c.Top + shift, atoms)
                Dim delta As Integer = c.Top + shift + h - (c.Top + c.Height)
                done.Add(New KeyValuePair(Of Integer, Integer)(c.Top + c.Height, delta))
                maxDelta = Math.Max(maxDelta, delta)
                bottom = Math.Max(bottom, c.Top + shift + h)
            Next
            Return Math.Max(designHeight + maxDelta, bottom)
        End Function

        Private Shared Function TextBrick(c As XRControl, kind As BrickKind, bounds As Rectangle) As Brick
            Return New Brick With {.Kind = kind, .Bounds = bounds, .Text = If(c.Text, ""), .Font = c.Font, .ForeColor = c.ForeColor,
                                   .BackColor = c.BackColor, .Borders = c.Borders, .BorderWidth = c.BorderWidth, .BorderColor = c.BorderColor,
                                   .Alignment = c.TextAlignment, .Padding = c.Padding}
        End Function

        Private Shared Function TextHeight(c As XRControl) As Integer
            Dim h As Integer = c.Height
            ' Multiline and WordWrap are not consulted here. Text is always measured as wrapped to
            ' the control's width minus its padding. In XtraReports, a label with WordWrap turned
            ' off stays on one line.
            Dim need As Integer = MeasureTextHeight(c.Text, c.Font, c.Width - c.Padding.Left - c.Padding.Right) + c.Padding.Top + c.Padding.Bottom
            If c.CanGrow AndAlso need > h Then h = need
            ' CanShrink here only drops the height to zero when the text is empty. XtraReports
            ' also shrinks a control with short text down to the height its content needs.
            If c.CanShrink AndAlso String.IsNullOrEmpty(c.Text) Then h = 0
            Return h
        End Function

        Private Shared Function Single_(y As Integer, h As Integer, br As Brick) As Atom
            Dim a As New Atom With {.Y = y, .Height = h}
            a.Bricks.Add(br)
            Return a
        End Function

        ''' <summary>Places one control with its top-left corner at (x, y); returns its laid-out height.</summary>
        Private Shared Function LayoutControl(c As XRControl, x As Integer, y As Integer, atoms As List(Of Atom)) As Integer
            If TypeOf c Is XRPageBreak Then
                atoms.Add(New Atom With {.Y = y, .IsBreak = True})
                Return 0
            ElseIf TypeOf c Is XRSubreport Then
                Dim src As XtraReport = DirectCast(c, XRSubreport).ReportSource
                If src Is Nothing Then Return c.Height
                Dim h As Integer = 0
                For Each b As Band In BodyBands(src)
                    h += LayoutContainer(b.Controls, b.Height, x, y + h, atoms)
                Next
                Return h
            ElseIf TypeOf c Is XRTable Then
                Dim t As XRTable = DirectCast(c, XRTable)
                Dim rowAtoms As New List(Of Atom)
                Dim h As Integer = 0
                For Each r As XRTableRow In t.Rows
                    Dim rh As Integer = r.Height
                    For Each cell As XRTableCell In r.Cells
                        ' A cell is as tall as its row, and a growing cell makes the row taller.
                        If cell.CanGrow Then rh = Math.Max(rh, MeasureTextHeight(cell.Text, cell.Font, cell.Width - cell.Padding.Left - cell.Padding.Right) + cell.Padding.Top + cell.Padding.Bottom)
                    Next
                    Dim rowBrick As New Brick With {.Kind = BrickKind.TableRow, .Bounds = New Rectangle(x, y + h, 0, rh)}
                    Dim cx As Integer = x
                    For Each cell As XRTableCell In r.Cells
                        rowBrick.Cells.Add(TextBrick(cell, BrickKind.Text, New Rectangle(cx, y + h, cell.Width, rh)))
                        cx += cell.Width
                    Next
                    rowBrick.Bounds.Width = cx - x
                    rowAtoms.Add(Single_(y + h, rh, rowBrick))
                    h += rh
                Next
                If t.KeepTogether Then atoms.Add(Merge(rowAtoms, y, h)) Else atoms.AddRange(rowAtoms)
                Return h
            ElseIf TypeOf c Is XRPictureBox Then
                Dim p As XRPictureBox = DirectCast(c, XRPictureBox)
                Dim w As Integer = p.Width, h As Integer = p.Height
                If p.Sizing = ImageSizeMode.AutoSize AndAlso p.Image IsNot Nothing Then w = p.Image.Width : h = p.Image.Height
                If p.Image Is Nothing AndAlso c.CanShrink Then h = 0
                Dim br As New Brick With {.Kind = BrickKind.Image, .Bounds = New Rectangle(x, y, w, h), .Image = p.Image, .Sizing = p.Sizing,
                                          .Borders = c.Borders, .BorderWidth = c.BorderWidth, .BorderColor = c.BorderColor, .BackColor = c.BackColor}
                atoms.Add(Single_(y, h, br))
                Return h
            ElseIf TypeOf c Is XRLine Then
                Dim br As New Brick With {.Kind = BrickKind.Line, .Bounds = New Rectangle(x, y, c.Width, c.Height), .ForeColor = c.ForeColor,
                                          .LineWidth = DirectCast(c, XRLine).LineWidth}
                atoms.Add(Single_(y, c.Height, br))
                Return c.Height
            ElseIf TypeOf c Is XRPageInfo Then
                Dim br As Brick = TextBrick(c, BrickKind.PageInfo, New Rectangle(x, y, c.Width, c.Height))
                br.Info = DirectCast(c, XRPageInfo).PageInfo
                atoms.Add(Single_(y, c.Height, br))
                Return c.Height
            ElseIf TypeOf c Is XRLabel Then
                Dim h As Integer = TextHeight(c)
                atoms.Add(Single_(y, h, TextBrick(c, BrickKind.Text, New Rectangle(x, y, c.Width, h))))
                Return h
            Else
                ' Panel or other container: its children kept together on one page, within a box.
                Dim inner As New List(Of Atom)
                Dim h As Integer = LayoutContainer(c.Controls, c.Height, x, y, inner)
                If Not c.CanGrow Then h = c.Height
                Dim box As New Brick With {.Kind = BrickKind.Box, .Bounds = New Rectangle(x, y, c.Width, h), .BackColor = c.BackColor,
                                           .Borders = c.Borders, .BorderWidth = c.BorderWidth, .BorderColor = c.BorderColor}
                inner.Insert(0, Single_(y, h, box))
                If inner.Any(Function(a) a.IsBreak) Then
                    atoms.AddRange(inner)
                Else
                    atoms.Add(Merge(inner, y, h))
                End If
                Return h
            End If
        End Function

        Private Shared Function Merge(parts As List(Of Atom), y As Integer, h As Integer) As Atom
            Dim a As New Atom With {.Y = y, .Height = h}
            For Each p As Atom In parts
                a.Height = Math.Max(a.Height, p.Y + p.Height - y)
                a.Bricks.AddRange(p.Bricks)
            Next
            Return a
        End Function

    End Class

End Namespace
