' Stand-in for the reports library (DevExpress print preview: pages drawn with System.Drawing in a plain window), written from the program's calls.

Namespace DevExpress.XtraReports.UI

    Friend Class PageRenderer

        ''' <summary>Draws a page into a bitmap at 100 dpi, so one pixel is one report unit.</summary>
        Public Shared Function Render(p As Page, pageNo As Integer, pageCount As Integer) As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, p.PageWidth), Math.Max(1, p.PageHeight))
            bmp.SetResolution(100, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                For Each b As Brick In p.PageBricks.Concat(p.Bricks)
                    Draw(g, b, pageNo, pageCount)
                Next
            End Using
            Return bmp
        End Function

        Private Shared Sub Draw(g As Graphics, b As Brick, pageNo As Integer, pageCount As Integer)
            Dim r As Rectangle = b.Bounds
            Select Case b.Kind
                Case BrickKind.TableRow
                    For Each c As Brick In b.Cells
                        Draw(g, c, pageNo, pageCount)
                    Next
                    Return
                Case BrickKind.Line
                    Using pen As New Pen(b.ForeColor, Math.Max(1, b.LineWidth))
                        If r.Width >= r.Height Then
                            g.DrawLine(pen, r.Left, r.Top + r.Height \ 2, r.Right, r.Top + r.Height \ 2)
                        Else
                            g.DrawLine(pen, r.Left + r.Width \ 2, r.Top, r.Left + r.Width \ 2, r.Bottom)
                        End If
                    End Using
                    Return
            End Select
            If b.BackColor.A > 0 Then
                Using br As New SolidBrush(b.BackColor)
                    g.FillRectangle(br, r)
                End Using
            End If
            Select Case b.Kind
                Case BrickKind.Text, BrickKind.PageInfo
                    Dim tr As New RectangleF(r.Left + b.Padding.Left, r.Top + b.Padding.Top, r.Width - b.Padding.Left - b.Padding.Right, r.Height - b.Padding.Top - b.Padding.Bottom)
                    Using sf As New StringFormat(), br As New SolidBrush(b.ForeColor)
                        Dim a As Integer = CInt(b.Alignment)
                        sf.Alignment = If((a And (TextAlignment.TopCenter Or TextAlignment.MiddleCenter Or TextAlignment.BottomCenter)) <> 0, StringAlignment.Center, If((a And (TextAlignment.TopRight Or TextAlignment.MiddleRight Or TextAlignment.BottomRight)) <> 0, StringAlignment.Far, StringAlignment.Near))
                        sf.LineAlignment = If((a And (TextAlignment.MiddleLeft Or TextAlignment.MiddleCenter Or TextAlignment.MiddleRight)) <> 0, StringAlignment.Center, If((a And (TextAlignment.BottomLeft Or TextAlignment.BottomCenter Or TextAlignment.BottomRight)) <> 0, StringAlignment.Far, StringAlignment.Near))
                        g.SetClip(r)
                        g.DrawString(b.ShownText(pageNo, pageCount), If(b.Font, SystemFonts.DefaultFont), br, tr, sf)
                        g.ResetClip()
                    End Using
                Case BrickKind.Image
                    If b.Image IsNot Nothing Then
                        Dim w As Single = b.Image.Width, h As Single = b.Image.Height
                        Dim dest As RectangleF
                        Select Case b.Sizing
                            Case ImageSizeMode.StretchImage, ImageSizeMode.AutoSize
                                dest = r
                            Case ImageSizeMode.ZoomImage
                                Dim z As Single = Math.Min(r.Width / Math.Max(1.0F, w), r.Height / Math.Max(1.0F, h))
                                dest = New RectangleF(r.Left + (r.Width - w * z) / 2, r.Top + (r.Height - h * z) / 2, w * z, h * z)
                            Case ImageSizeMode.CenterImage
                                dest = New RectangleF(r.Left + (r.Width - w) / 2, r.Top + (r.Height - h) / 2, w, h)
                            Case Else
                                dest = New RectangleF(r.Left, r.Top, w, h)
                        End Select
                        g.SetClip(r)
                        g.DrawImage(b.Image, dest)
                        g.ResetClip()
                    End If
            End Select
            If b.Borders <> BorderSide.None Then
                Using pen As New Pen(b.BorderColor, Math.Max(1.0F, b.BorderWidth))
                    If (b.Borders And BorderSide.Top) <> 0 Then g.DrawLine(pen, r.Left, r.Top, r.Right, r.Top)
                    If (b.Borders And BorderSide.Bottom) <> 0 Then g.DrawLine(pen, r.Left, r.Bottom, r.Right, r.Bottom)
                    If (b.Borders And BorderSide.Left) <> 0 Then g.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom)
                    If (b.Borders And BorderSide.Right) <> 0 Then g.DrawLine(pen, r.Right, r.Top, r.Right, r.Bottom)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>Window showing the pages one at a time, with previous/next buttons.</summary>
    Friend Class PreviewForm
        Inherits Form

        Private ReadOnly pages As List(Of Page)
        Private index As Integer
        Private ReadOnly view As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .Location = New Point(10, 10)}
        Private ReadOnly info As New Label With {.AutoSize = True, .Location = New Point(180, 12)}
        ''' <summary>
        ''' Stepping between pages is the only command in this window. It has no printing, zoom or
        ''' export, all of which the DevExpress print preview provides. Each page is shown at a
        ''' fixed one pixel per report unit.
        ''' </summary>
        Private ReadOnly btnPrev As New Button With {.Text = "<", .Width = 60, .Location = New Point(10, 6)}
        Private ReadOnly btnNext As New Button With {.Text = ">", .Width = 60, .Location = New Point(80, 6)}

        Public Sub New(pages As IEnumerable(Of Page), title As String)
            Me.pages = New List(Of Page)(pages)
            Text = If(title = "", "Preview", "Preview - " & title)
            Size = New Size(920, 900)
            StartPosition = FormStartPosition.CenterScreen
            Dim bar As New Panel With {.Dock = DockStyle.Top, .Height = 36}
            bar.Controls.AddRange(New Control() {btnPrev, btnNext, info})
            Dim scroller As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
            scroller.Controls.Add(view)
            Controls.Add(scroller)
            Controls.Add(bar)
            AddHandler btnPrev.Click, Sub() ShowPage(index - 1)
            AddHandler btnNext.Click, Sub() ShowPage(index + 1)
            ShowPage(0)
        End Sub

        Private Sub ShowPage(i As Integer)
            If pages.Count = 0 Then info.Text = "No pages" : Return
            index = Math.Max(0, Math.Min(pages.Count - 1, i))
            Dim old As Image = view.Image
            view.Image = PageRenderer.Render(pages(index), index + 1, pages.Count)
            If old IsNot Nothing Then old.Dispose()
            info.Text = "Page " & (index + 1) & " of " & pages.Count
            btnPrev.Enabled = index > 0
            btnNext.Enabled = index < pages.Count - 1
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso view.Image IsNot Nothing Then view.Image.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
