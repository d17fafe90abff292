' Stand-in for the reports library (DevExpress XtraPrinting RTF export of laid-out pages), written from the program's calls.

Namespace DevExpress.XtraPrinting

    ''' <summary>Writes pages as an RTF document: labels as paragraphs, table rows as RTF table rows, pictures as PNG.</summary>
    Friend Class RtfWriter
        Private ReadOnly fonts As New List(Of String)
        Private ReadOnly colors As New List(Of Color)
        Private ReadOnly body As New StringBuilder

        Private Shared Function Tw(units As Double) As Integer
            Return CInt(Math.Round(units * 14.4))
        End Function

        Public Shared Function Write(pages As IList(Of Page), mode As RtfExportMode) As String
            Return New RtfWriter().Build(pages, mode)
        End Function

        Private Function Build(pages As IList(Of Page), mode As RtfExportMode) As String
            Dim n As Integer = pages.Count
            For i As Integer = 0 To n - 1
                Dim p As Page = pages(i)
                Dim inFooter = Function(b As Brick) b.Bounds.Top >= p.PageHeight - p.Margins.Bottom
                Dim pageBricks As New List(Of Brick)
                If mode = RtfExportMode.SingleFilePageByPage OrElse i = 0 Then
                    pageBricks.AddRange(p.PageBricks.Where(Function(b) Not inFooter(b)))
                End If
                If i = 0 OrElse mode = RtfExportMode.SingleFilePageByPage Then
                    If i > 0 Then body.Append("\sect")
                    body.Append("\sectd\pgwsxn").Append(Tw(p.PageWidth)).Append("\pghsxn").Append(Tw(p.PageHeight)).
                        Append("\marglsxn").Append(Tw(p.Margins.Left)).Append("\margrsxn").Append(Tw(p.Margins.Right)).
                        Append("\margtsxn").Append(Tw(p.Margins.Top)).Append("\margbsxn").Append(Tw(p.Margins.Bottom)).
                        Append("\footery").Append(Tw(Math.Max(0, p.Margins.Bottom - 60))).AppendLine()
                    Dim footer As List(Of Brick) = p.PageBricks.Where(inFooter).ToList()
                    If footer.Count > 0 Then
                        body.Append("{\footer ")
                        WriteFlow(footer, p, p.PageHeight - p.Margins.Bottom, i + 1, n, mode = RtfExportMode.SingleFile)
                        body.AppendLine("}")
                    End If
                Else
                    body.AppendLine("\pard\plain\page")
                End If
                pageBricks.AddRange(p.Bricks)
                WriteFlow(pageBricks, p, p.Margins.Top, i + 1, n, False)
            Next

            Dim sb As New StringBuilder
            sb.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl")
            If fonts.Count = 0 Then fonts.Add("Times New Roman")
            For i As Integer = 0 To fonts.Count - 1
                sb.Append("{\f").Append(i).Append("\fnil ").Append(Escape(fonts(i))).Append(";}")
            Next
            sb.Append("}").AppendLine()
            sb.Append("{\colortbl;")
            For Each c As Color In colors
                sb.Append("\red").Append(c.R).Append("\green").Append(c.G).Append("\blue").Append(c.B).Append(";")
            Next
            sb.Append("}").AppendLine()
            If pages.Count > 0 Then
                Dim p0 As Page = pages(0)
                sb.Append("\paperw").Append(Tw(p0.PageWidth)).Append("\paperh").Append(Tw(p0.PageHeight)).
                    Append("\margl").Append(Tw(p0.Margins.Left)).Append("\margr").Append(Tw(p0.Margins.Right)).
                    Append("\margt").Append(Tw(p0.Margins.Top)).Append("\margb").Append(Tw(p0.Margins.Bottom)).AppendLine()
            End If
            sb.Append(body.ToString())
            sb.AppendLine("\pard\plain\par}")
            Return sb.ToString()
        End Function

        Private Function FontIndex(f As Font) As Integer
            Dim name As String = If(String.IsNullOrEmpty(f.OriginalFontName), f.Name, f.OriginalFontName)
            Dim i As Integer = fonts.IndexOf(name)
            If i < 0 Then fonts.Add(name) : i = fonts.Count - 1
            Return i
        End Function

        Private Function ColorIndex(c As Color) As Integer
            Dim k As Color = Color.FromArgb(c.R, c.G, c.B)
            Dim i As Integer = colors.IndexOf(k)
            If i < 0 Then colors.Add(k) : i = colors.Count - 1
            Return i + 1
        End Function

        Private Shared Function Escape(s As String) As String
            Dim sb As New StringBuilder
            For Each ch As Char In If(s, "")
                Select Case ch
                    Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                    Case ControlChars.Lf : sb.Append("\line ")
                    Case ControlChars.Cr
                    Case ControlChars.Tab : sb.Append("\tab ")
                    Case Else
                        If AscW(ch) > 126 Then
                            sb.Append("\u").Append(CShort(If(AscW(ch) > 32767, AscW(ch) - 65536, AscW(ch)))).Append("?")
                        Else
                            sb.Append(ch)
                        End If
                End Select
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Text of a brick as an RTF run; page numbers as fields when asked.</summary>
        Private Function Run(b As Brick, pageNo As Integer, pageCount As Integer, asFields As Boolean) As String
            Dim f As Font = If(b.Font, New Font("Times New Roman", 9.75F))
            Dim sb As New StringBuilder("{\f")
            sb.Append(FontIndex(f)).Append("\fs").Append(CInt(Math.Round(f.SizeInPoints * 2)))
            If f.Bold Then sb.Append("\b")
            If f.Italic Then sb.Append("\i")
            If f.Underline Then sb.Append("\ul")
            sb.Append("\cf").Append(ColorIndex(b.ForeColor)).Append(" ")
            If b.Kind = BrickKind.PageInfo AndAlso asFields AndAlso b.Info = PageInfo.NumberOfTotal Then
                sb.Append("{\field{\*\fldinst PAGE}{\fldrslt ").Append(pageNo).Append("}} / {\field{\*\fldinst NUMPAGES}{\fldrslt ").Append(pageCount).Append("}}")
            ElseIf b.Kind = BrickKind.PageInfo AndAlso asFields AndAlso b.Info = PageInfo.Number Then
                sb.Append("{\field{\*\fldinst PAGE}{\fldrslt ").Append(pageNo).Append("}}")
            Else
                sb.Append(Escape(b.ShownText(pageNo, pageCount)))
            End If
            sb.Append("}")
            Return sb.ToString()
        End Function

        Private Shared Function Align(a As TextAlignment) As String
            Select Case a
                Case TextAlignment.TopCenter, TextAlignment.MiddleCenter, TextAlignment.BottomCenter : Return "\qc"
                Case TextAlignment.TopRight, TextAlignment.MiddleRight, TextAlignment.BottomRight : Return "\qr"
            End Select
            Return "\ql"
        End Function

        Private Function Border(prefix As String, side As String, b As Brick) As String
            Return prefix & side & "\brdrs\brdrw" & Math.Max(1, Tw(b.BorderWidth * 0.75)) & "\brdrcf" & ColorIndex(b.BorderColor)
        End Function

        Private Function Borders(prefix As String, b As Brick) As String
            Dim s As String = ""
            If (b.Borders And BorderSide.Top) <> 0 Then s &= Border(prefix, "t", b)
            If (b.Borders And BorderSide.Left) <> 0 Then s &= Border(prefix, "l", b)
            If (b.Borders And BorderSide.Bottom) <> 0 Then s &= Border(prefix, "b", b)
            If (b.Borders And BorderSide.Right) <> 0 Then s &= Border(prefix, "r", b)
            Return s
        End Function

        ''' <summary>Bricks of one page (or its footer) top to bottom, the gaps between them kept as spacing.</summary>
        Private Sub WriteFlow(bricks As List(Of Brick), p As Page, startY As Integer, pageNo As Integer, pageCount As Integer, asFields As Boolean)
            Dim list As List(Of Brick) = bricks.Where(Function(b) b.Kind <> BrickKind.Box).OrderBy(Function(b) b.Bounds.Top).ThenBy(Function(b) b.Bounds.Left).ToList()
            Dim left0 As Integer = p.Margins.Left
            Dim right0 As Integer = p.PageWidth - p.Margins.Right
            Dim lastBottom As Integer = startY
            Dim i As Integer = 0
            Do While i < list.Count
                Dim b As Brick = list(i)
                Dim gap As Integer = Math.Max(0, b.Bounds.Top - lastBottom)
                Select Case b.Kind
                    Case BrickKind.TableRow
                        If gap > 0 Then body.Append("\pard\plain\sl-").Append(Math.Max(1, Tw(gap))).Append("\slmult0{\fs2 }\par").AppendLine()
                        WriteRow(b, left0, pageNo, pageCount)
                        lastBottom = b.Bounds.Bottom
                        i += 1
                    Case BrickKind.Image
                        WriteImage(b, left0, gap)
                        lastBottom = b.Bounds.Bottom
                        i += 1
                    Case BrickKind.Line
                        Dim w As Integer = Math.Max(1, Tw(b.LineWidth * 0.75))
                        body.Append("\pard\plain\sb").Append(Tw(gap)).Append("\li").Append(Tw(b.Bounds.Left - left0)).
                            Append("\ri").Append(Tw(Math.Max(0, right0 - b.Bounds.Right))).Append("\sl-").Append(Math.Max(1, Tw(b.Bounds.Height))).
                            Append("\slmult0\brdrb\brdrs\brdrw").Append(w).Append("\brdrcf").Append(ColorIndex(b.ForeColor)).Append("{\fs2 }\par").AppendLine()
                        lastBottom = b.Bounds.Bottom
                        i += 1
                    Case Else
                        ' Texts starting on the same line go into one paragraph, at tab stops.
                        Dim group As New List(Of Brick) From {b}
                        Dim j As Integer = i + 1
                        Do While j < list.Count AndAlso (list(j).Kind = BrickKind.Text OrElse list(j).Kind = BrickKind.PageInfo) AndAlso Math.Abs(list(j).Bounds.Top - b.Bounds.Top) <= 3
                            group.Add(list(j)) : j += 1
                        Loop
                        group = group.OrderBy(Function(g) g.Bounds.Left).ToList()
                        body.Append("\pard\plain\sb").Append(Tw(gap)).Append("\li").Append(Tw(group(0).Bounds.Left + group(0).Padding.Left - left0))
                        If group.Count = 1 Then
                            body.Append("\ri").Append(Tw(Math.Max(0, right0 - b.Bounds.Right + b.Padding.Right))).Append(Align(b.Alignment))
                            body.Append(Borders("\brdr", b))
                        Else
                            For k As Integer = 1 To group.Count - 1
                                body.Append("\tx").Append(Tw(group(k).Bounds.Left + group(k).Padding.Left - left0))
                            Next
                        End If
                        body.Append(" ")
                        For k As Integer = 0 To group.Count - 1
                            If k > 0 Then body.Append("\tab ")
                            body.Append(Run(group(k), pageNo, pageCount, asFields))
                        Next
                        body.Append("\par").AppendLine()
                        lastBottom = group.Max(Function(g) g.Bounds.Bottom)
                        i = j
                End Select
            Loop
        End Sub

        Private Sub WriteRow(row As Brick, left0 As Integer, pageNo As Integer, pageCount As Integer)
            body.Append("\trowd\trgaph28\trleft").Append(Tw(row.Bounds.Left - left0)).Append("\trrh-").Append(Tw(row.Bounds.Height))
            For Each c As Brick In row.Cells
                body.Append(Borders("\clbrdr", c))
                If c.BackColor.A > 0 Then body.Append("\clcbpat").Append(ColorIndex(c.BackColor))
                Select Case c.Alignment
                    Case TextAlignment.MiddleLeft, TextAlignment.MiddleCenter, TextAlignment.MiddleRight : body.Append("\clvertalc")
                    Case TextAlignment.BottomLeft, TextAlignment.BottomCenter, TextAlignment.BottomRight : body.Append("\clvertalb")
                End Select
                body.Append("\cellx").Append(Tw(c.Bounds.Right - left0))
            Next
            body.AppendLine()
            For Each c As Brick In row.Cells
                body.Append("\pard\plain\intbl").Append(Align(c.Alignment)).Append(" ").Append(Run(c, pageNo, pageCount, False)).Append("\cell").AppendLine()
            Next
            body.AppendLine("\row")
        End Sub

        Private Sub WriteImage(b As Brick, left0 As Integer, gap As Integer)
            If b.Image Is Nothing Then
                body.Append("\pard\plain\sb").Append(Tw(gap)).Append("\sl-").Append(Math.Max(1, Tw(b.Bounds.Height))).Append("\slmult0{\fs2 }\par").AppendLine()
                Return
            End If
            Dim w As Double = b.Bounds.Width, h As Double = b.Bounds.Height
            Dim dx As Double = 0
            If b.Sizing = ImageSizeMode.ZoomImage OrElse b.Sizing = ImageSizeMode.CenterImage OrElse b.Sizing = ImageSizeMode.Normal Then
                Dim z As Double = 1
                If b.Sizing = ImageSizeMode.ZoomImage Then
                    z = Math.Min(w / Math.Max(1, b.Image.Width), h / Math.Max(1, b.Image.Height))
                Else
                    z = Math.Min(1, Math.Min(w / Math.Max(1, b.Image.Width), h / Math.Max(1, b.Image.Height)))
                End If
                Dim iw As Double = b.Image.Width * z, ih As Double = b.Image.Height * z
                If b.Sizing <> ImageSizeMode.Normal Then dx = (w - iw) / 2
                w = iw : h = ih
            End If
            Dim png() As Byte
            Using ms As New System.IO.MemoryStream
                b.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                png = ms.ToArray()
            End Using
            body.Append("\pard\plain\sb").Append(Tw(gap)).Append("\li").Append(Tw(b.Bounds.Left - left0 + dx)).Append("{\pict\pngblip\picw").
                Append(b.Image.Width).Append("\pich").Append(b.Image.Height).Append("\picwgoal").Append(Tw(w)).Append("\pichgoal").Append(Tw(h)).AppendLine()
            For k As Integer = 0 To png.Length - 1
                body.Append(png(k).ToString("x2"))
                If k Mod 64 = 63 Then body.AppendLine()
            Next
            body.AppendLine("}\par")
        End Sub

    End Class

End Namespace
