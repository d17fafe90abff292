' Draws the struts and floor slabs of supports for one construction stage on a GDI+ surface, plus
' the shear and moment diagrams along a slab. All three methods map a model point to pixels the
' same way: Xo + (x - origin) * direction * ScaleX, and the same pattern for Z. The origin and
' direction come from the ReverseX and ReverseY flags of GraphSetting. The module-level flags
' Show_Envelopes, Show_GlobalEnvelopes, Show_MinMax and OptionDrawPaperStyle steer the labels and
' decorations. Fill colours come from SupportStressColor, and DrawFloorSlab passes the slab's line
' load to DrawSurcharge. Each method creates its own pens, brushes and paths and disposes them
' before it returns.
Option Strict Off
Option Explicit On

Imports NORNETO.MOD_Slabs
Imports NORNETO.MOD_rakers
Imports NORNETO.MOD_Piles
Imports NORNETO.MOD_Struts

Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Materials

Imports NORNETO.MODAsDetailers
Imports NORNETO.Group_3ddxf

Imports NORNETO.MODgraphs
Imports NORNETO.MODtables

Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODstages
Imports NORNETO.MODsoils
Imports NORNETO.MOD_FiniteElements
Imports NORNETO.mod_findSections
Imports NORNETO.MODcompBar
Imports NORNETO.MODcheckingrules
Imports NORNETO.MOD_FindSoil

Imports NORNETO.MODSPECIFICATIONanalysis
Imports NORNETO.MODSPECIFICATIONdesign

Imports NORNETO.MODabout
Imports NORNETO.ModStatistics

Partial Module ModMain

#Region "Supports Drawing"
    ''' <summary>
    ''' Draws one strut as a thick horizontal line at the support's elevation Z. Its ends can be
    ''' trimmed to wale beam faces. Inactive stages draw as a dashed grey line; active stages as an
    ''' outlined coloured bar. Unbraced-length markers, a prestress label and a stress-check label
    ''' are drawn on top.
    ''' </summary>
    Public Sub DrawStrut(ByRef g As Graphics, MySP As Support, MyStrut As Strut, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef DS As DesignSection)
        Dim type As Boolean

        Dim MyPen As Pen = New Pen(System.Drawing.Color.DimGray)

        Dim ScaleX, ScaleY As Double
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        Dim Mdir As Integer
        Dim XPo As Double

        Dim Mys As Integer
        Dim YPo As Double

        ' When the axis is not reversed, the left edge Xmin maps to Xo and x grows to the right.
        ' When it is reversed, Xmax maps to Xo and the sign flips, so larger x plots further left.
        If MyG.ReverseX = False Then
            Mdir = 1
            XPo = MyG.Xmin
        Else
            Mdir = -1
            XPo = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Mys = 1
            YPo = MyG.Ymin
        Else
            Mys = -1
            YPo = MyG.Ymax
        End If

        Dim MyStr As String

        Dim xt, yt, MyHeight, MyWidth As Single
        Dim ShowMember As Boolean = False

        Dim MyB As New SolidBrush(Color.Black)

        Dim xl, xr, yl, yr As Int32

        Dim MyXl, MyXr, mys1, mys2, xp1, xp2 As Double

        'apply offsets
        If MySP.Angle <> 0 Then
            ' With a non-zero angle the strut runs from X to X + Lfree. With angle 0 it runs from
            ' X - Lfree to X.
            mys1 = MySP.X
            mys2 = MySP.X + MySP.Lfree
            Try
                ' Both statements after Then belong to the single-line If. The start moves to the
                ' wale face, while the end works out to X + Lfree again, so only the near end is
                ' trimmed. A bad index or a missing DS is swallowed, and the untrimmed values are
                ' kept.
                If MySP.WaleBeamIndex >= 0 Then mys1 = DS.WaleBeams(MySP.WaleBeamIndex).tempXface : mys2 = mys1 + MySP.Lfree - (DS.WaleBeams(MySP.WaleBeamIndex).tempXface - MySP.X)
            Catch ex As Exception
            End Try
            Try
                ' A wale beam at the far end overrides that end with its face position, whatever
                ' the previous adjustment gave.
                If MySP.WaleBeamIndexEnd >= 0 Then mys2 = DS.WaleBeams(MySP.WaleBeamIndexEnd).tempXface
            Catch ex As Exception
            End Try

            'draw
            xl = Xo + (mys1 - XPo) * Mdir * ScaleX
            xr = Xo + (mys2 - XPo) * Mdir * ScaleX
        Else
            mys1 = MySP.X - MySP.Lfree
            mys2 = MySP.X

            Try
                ' Here the whole span shifts by the face offset. For example, X = 10, Lfree = 5
                ' and face = 10.3 give mys2 = 10.3 and mys1 = 5 - (10 - 10.3) = 5.3, so the length
                ' stays 5.
                If MySP.WaleBeamIndex >= 0 Then mys2 = DS.WaleBeams(MySP.WaleBeamIndex).tempXface : mys1 = mys1 - (MySP.X - DS.WaleBeams(MySP.WaleBeamIndex).tempXface)
            Catch ex As Exception
            End Try
            Try
                If MySP.WaleBeamIndexEnd >= 0 Then mys1 = DS.WaleBeams(MySP.WaleBeamIndexEnd).tempXface
            Catch ex As Exception
            End Try

            'draw
            xl = Xo + (mys1 - XPo) * Mdir * ScaleX
            xr = Xo + (mys2 - XPo) * Mdir * ScaleX
        End If
        ' yr equals yl, so every strut is drawn horizontal, whatever its angle.
        yl = Yo + (MySP.Z - YPo) * Mys * ScaleY
        yr = yl

        Dim mythick As Double
        ' The pixel thickness of an active strut is its section width, scaled by ScaleY and
        ' ConvDX, but never less than 8 px. Pipe and other sections use D; flat sections use bf.
        ' Inactive struts use a fixed 7 px.
        If MySP.IsActive(MyStage) Then
            mythick = 8
            If MyStrut.IsPipe Then
                mythick = Math.Max(mythick, MyStrut.D * ScaleY * MyI.ConvDX)
            ElseIf MyStrut.IsFlat Then
                mythick = Math.Max(mythick, MyStrut.bf * ScaleY * MyI.ConvDX)
            Else
                mythick = Math.Max(mythick, MyStrut.D * ScaleY * MyI.ConvDX)
            End If
        Else
            mythick = 7
        End If

        ' These settings are the default dashed grey style. They are used unchanged only when the
        ' strut is inactive in this stage.
        MyPen.Color = Color.DimGray
        MyPen.DashStyle = Drawing2D.DashStyle.Dash
        MyPen.Width = 7
        ' An active strut is drawn twice. First comes a black (or stress-coloured) bar at full
        ' thickness, then the strut colour at 2 px narrower, which leaves a 1 px border on each
        ' side.
        If MySP.IsActive(MyStage) Then
            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MyPen.Color = Color.Black
            MyPen.Width = mythick
            If ShowTransparentB = True Then
                MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
            End If
            If ShowStressCheckB = True Then
                MyPen.Color = SupportStressColor(MySP, MyStage, 0, ResultOptionB)
            End If
            g.DrawLine(MyPen, xl, yl, xr, yr)

            MyPen.Color = MyStrut.MyColor
            If ShowStressCheckB = True Then
                MyPen.Color = SupportStressColor(MySP, MyStage, 0, ResultOptionB)
            End If
            MyPen.Width = mythick - 2
        End If
        ' This transparency applies to the pen about to draw the second line: the inner colour
        ' when active, or the dashed grey when inactive.
        If ShowTransparentB = True Then
            MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
        End If
        g.DrawLine(MyPen, xl, yl, xr, yr)

        Dim RestSL As Single
        Dim xB1, xB2 As Double
        Dim yt1, yt2, yb As Single
        Dim i As Integer

        ' A 1 px white line along the centre of an active strut marks its axis.
        If MySP.IsActive(MyStage) Then
            MyPen.Width = 1
            MyPen.Color = Color.White
            g.DrawLine(MyPen, xl, yl, xr, yr)
            If MySP.UseCustomUnbraced = True Then
                MyPen.Color = Color.Green
                If ShowTransparentB = True Then
                    MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
                End If
                MyPen.Width = 2
                ' Marker spacings in pixels come from the unbraced lengths LuV and LuH. When xr >
                ' xl, each is clamped to at least one model unit.
                If xr > xl Then
                    xB1 = Math.Max(MySP.LuV, 1) * ScaleX
                    xB2 = Math.Max(MySP.LuH, 1) * ScaleX
                Else
                    xB1 = -MySP.LuV * ScaleX
                    xB2 = -MySP.LuH * ScaleX
                End If

                yt1 = yl - 6
                yt2 = yl - 2
                yb = yl + 2
                Dim RestEndMin As Single = yl + 6

                'the center wale position
                RestSL = yl + mythick / 2
                Dim RestEndMax As Single = RestSL + 6

                ' Open circles sit below the strut's lower edge (yl + mythick/2), with a 10 px
                ' tick under each, one every LuV spacing from xl toward xr.
                For i = xl To xr Step Math.Max(xB1, 1)
                    g.DrawEllipse(MyPen, i - 3, RestSL, 6, 6)
                    g.DrawLine(MyPen, i - 5, RestEndMax, i + 5, RestEndMax)
                Next i

                ' Small 4 px circles centred on the strut axis mark the LuH spacing.
                For i = xl To xr Step Math.Max(xB2, 1)
                    g.DrawEllipse(MyPen, i - 2, yl - 2, 4, 4)
                Next i
            End If
        End If
        Dim MyStr2 As String

        ' The prestress label shows the stage prestress divided by S, rounded to one decimal, in
        ' force per length units. It is centred roughly by assuming 5 px per character and sits 12
        ' px above the axis.
        If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) = True Then
            MyStr2 = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 1) & " " & MyI.UnitF & "/" & MyI.UnitL
            xt = (xl + xr) / 2 - MyStr2.Length * 5
            yt = (yl + yr) / 2 - 12
            g.DrawString(MyStr2, MyFont, MyB, xt, yt)
        End If

        ' The stress label starts from this stage's check value. It is replaced by the envelope
        ' maximum and then by the global envelope maximum, so the global value wins when both
        ' flags are set.
        If ShowStressCheckB And MySP.IsActive(MyStage) = True Then
            MyStr2 = "STR= " & Math.Round(MySP.StressCheck(MyStage), 3)

            If Show_Envelopes Then
                MyStr2 = "STR= " & Math.Round(MySP.StressCheckMax, 3)
            End If
            If Show_GlobalEnvelopes Then
                MyStr2 = "STR= " & Math.Round(MySP.StressCheckMaxGlobal, 3)
            End If

            ' The label is centred on the span using its measured width, wrapped at 150 px. It
            ' sits 2 px above the top edge of the bar.
            xt = (xl + xr) / 2 - g.MeasureString(MyStr2, MyFont, 150).ToSize.Width / 2
            yt = (yl + yr) / 2 - mythick / 2 - 2 - g.MeasureString(MyStr2, MyFont, 150).ToSize.Height
            g.DrawString(MyStr2, MyFont, MyB, xt, yt)
        End If

        MyPen.Dispose()
        MyB.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one floor slab as a filled rectangle of the slab depth, centred on the support
    ''' elevation, when active, or as a dashed band when inactive. It adds the slab's line load as a
    ''' surcharge and, outside paper style, slip arrows, unbraced markers and a prestress label; a
    ''' stress-check label is drawn in either style.
    ''' </summary>
    Public Sub DrawFloorSlab(ByRef g As Graphics, ByRef MySP As Support, MySlab As Slab, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, SCLLOAD As Double,
                             ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font)
        Dim MyPen As Pen = New Pen(System.Drawing.Color.DimGray)
        Dim MyB As New SolidBrush(System.Drawing.Color.DimGray)

        Dim ScaleX, ScaleY As Double
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        Dim Mdir As Integer
        Dim XPo As Double

        Dim Mys As Integer
        Dim YPo As Double

        If MyG.ReverseX = False Then
            Mdir = 1
            XPo = MyG.Xmin
        Else
            Mdir = -1
            XPo = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Mys = 1
            YPo = MyG.Ymin
        Else
            Mys = -1
            YPo = MyG.Ymax
        End If

        Dim MyStr As String
        Dim d As Integer
        Dim xt As Single
        Dim yt As Single
        Dim MyWidth As Single

        Dim xl As Int32
        Dim xr As Int32
        Dim yl As Int32
        Dim yr As Int32

        Dim qq As Double
        ' The slab depth D is converted with ConvLD and scaled to pixels. It is clamped to at
        ' least 8 px on screen, or 3 px in paper style, so thin slabs stay visible.
        d = MySlab.D / MyI.ConvLD * ScaleY
        If OptionDrawPaperStyle = False Then d = Math.Max(d, 8) Else d = Math.Max(d, 3)

        ' The span follows the same rule as struts: X to X + Lfree for a non-zero angle, otherwise
        ' X - Lfree to X. yl is the top edge, half the depth above the support elevation.
        If MySP.Angle <> 0 Then
            xl = Xo + (MySP.X - XPo) * Mdir * ScaleX
            yl = Yo + (MySP.Z - YPo) * Mys * ScaleY - d / 2
            xr = Xo + ((MySP.X + MySP.Lfree) - XPo) * Mdir * ScaleX
        Else
            xl = Xo + ((MySP.X - MySP.Lfree) - XPo) * Mdir * ScaleX
            yl = Yo + (MySP.Z - YPo) * Mys * ScaleY - d / 2
            xr = Xo + (MySP.X - XPo) * Mdir * ScaleX
        End If

        ' Mys2 keeps the bottom edge of the rectangle. Labels below use it to centre vertically
        ' between top and bottom.
        Dim Mys2 As Integer = yl + d
        MyPen.Color = Color.DimGray
        MyPen.DashStyle = Drawing2D.DashStyle.Dash
        If ShowTransparentB = True Then
            MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
            MyB.Color = Color.FromArgb(TranLevel, CInt(MyB.Color.R), CInt(MyB.Color.G), CInt(MyB.Color.B))
        End If

        ' An active slab is filled with its own colour and outlined in black 1 px. The stress
        ' colour, with option 1, replaces only the fill.
        If MySP.IsActive(MyStage) Then
            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MyPen.Color = Color.Black
            MyPen.Width = 1

            MyB.Color = MySlab.MyColor
            If ShowTransparentB = True Then
                MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
                MyB.Color = Color.FromArgb(TranLevel, CInt(MyB.Color.R), CInt(MyB.Color.G), CInt(MyB.Color.B))
            End If
            If ShowStressCheckB = True Then
                MyB.Color = SupportStressColor(MySP, MyStage, 1, ResultOptionB)
            End If
            g.FillRectangle(MyB, xl, yl, xr - xl, d)
            g.DrawRectangle(MyPen, xl, yl, xr - xl, d)
        End If

        Dim j As Integer
        Dim SCL As New Surcharge

        ' A positive stage line load wL is drawn by building a temporary Surcharge that spans the
        ' slab. Its arrays are grown with ReDim Preserve just far enough that index MyStage
        ' exists.
        If MySP.IsActive(MyStage) And MySP.wL(MyStage) > 0 Then
            Dim n As Integer = MyStage
            'set the surcharge parameters
            ReDim Preserve SCL.IsActive(n)
            ReDim Preserve SCL.qX(1, n)
            ReDim Preserve SCL.qZ(1, n)
            ReDim Preserve SCL.Z(1, n)
            ReDim Preserve SCL.X(1)
            SCL.IsSurface = False
            SCL.IsActive(MyStage) = True

            'set x 
            SCL.X(0) = MySP.X
            ' The second point uses the angle in degrees. Angle 0 gives X - Lfree, and angle 180
            ' gives X + Lfree, so it follows the slab's extent.
            SCL.X(1) = (MySP.X) - Math.Cos(MySP.Angle * Math.PI / 180) * MySP.Lfree 'left

            'set the vertical position
            Try
                ' Both ends are set 5 pixels' worth of model units (5/ScaleY) from the slab
                ' elevation. If that computation throws, a fixed offset of 1 unit is used instead.
                SCL.Z(1, MyStage) = MySP.Z + 5 / ScaleY
            Catch ex As Exception
                SCL.Z(1, MyStage) = MySP.Z + 1
            End Try
            SCL.Z(0, MyStage) = SCL.Z(1, MyStage)

            'set the load at each end
            SCL.qX(0, MyStage) = 0 : SCL.qX(1, MyStage) = 0
            ' Equal vertical intensities at both ends, with no horizontal component, make the
            ' surcharge a uniform vertical load of wL.
            SCL.qZ(0, MyStage) = MySP.wL(MyStage)
            SCL.qZ(1, MyStage) = MySP.wL(MyStage)

            ' The load is drawn in dark green at the shared surcharge scale SCLLOAD.
            Call DrawSurcharge(g, SCL, MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont, Color.DarkGreen)
        End If

        ' An inactive slab becomes a dashed band as thick as the slab, drawn along the support
        ' elevation rather than the top edge.
        If MySP.IsActive(MyStage) = False Then
            MyPen.Width = d
            MyPen.DashStyle = Drawing2D.DashStyle.Dash

            yl = Yo + (MySP.Z - YPo) * Mys * ScaleY
            g.DrawLine(MyPen, xl, yl, xr, yl)
        End If
        Dim MyPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim k As Integer
        Dim y2 As Integer

        'draw arrows
        If OptionDrawPaperStyle Then
        Else
            ' Small filled triangles every 20 px, from 20 px inside the left end to 10 px short of
            ' the right end, decorate the active slab.
            If MySP.IsActive(MyStage) Then
                MyPen.Width = 1
                MyPen.Color = Color.Black
                MyB.Color = Color.LightGray
                If ShowTransparentB = True Then
                    MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
                    MyB.Color = Color.FromArgb(TranLevel, CInt(MyB.Color.R), CInt(MyB.Color.G), CInt(MyB.Color.B))
                End If

                j = xl + 20
                k = 1
                Do While j <= xr - 10
                    ' Dividing by -1 flips k between -1 and 1, so successive triangles point up
                    ' and down. The first has y2 = yl + 3 with its tip at yl; the next has y2 = yl
                    ' + 5 with its tip at yl + 8.
                    k = k / -1
                    y2 = (yl + 4 + 1 * k)
                    MyPath.AddLine(j, y2, j + 4, y2)
                    MyPath.AddLine(j + 4, y2, j - 2, y2 + 3 * k)
                    MyPath.AddLine(j - 2, y2 + 3 * k, j, y2)

                    g.FillPath(MyB, MyPath)
                    g.DrawPath(MyPen, MyPath)
                    ' Resetting the path keeps each triangle separate. Without it, every fill
                    ' would repaint all earlier triangles.
                    MyPath.Reset()
                    j = j + 20
                Loop

            End If

            ' Unbraced-length markers are drawn as for struts, but the circles hang from the
            ' slab's bottom edge, yl + d, with ticks 6 px below them.
            If MySP.UseCustomUnbraced = True And MySP.IsActive(MyStage) Then
                MyPen.Color = Color.Green
                MyPen.Width = 2
                If ShowTransparentB = True Then MyPen.Color = Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
                Dim xB As Double
                Dim yt1, yt2, yb As Integer
                Dim RestSL As Single
                Dim RestEndMin, RestEndMax As Single

                If xr > xl Then
                    xB = Math.Max(MySP.LuV, 1) * ScaleX
                Else
                    xB = -MySP.LuV * ScaleX
                End If

                yt1 = yl - 6
                yt2 = yl - 2
                yb = yl + 2
                RestEndMin = yl + 6
                RestSL = yl + d
                RestEndMax = RestSL + 6

                For j = xl To xr Step Math.Max(xB, 1)
                    g.DrawEllipse(MyPen, j - 3, RestSL, 6, 6)
                    g.DrawLine(MyPen, j - 5, RestEndMax, j + 5, RestEndMax)
                Next j
            End If

            ' The prestress label is centred horizontally by an estimate of 5 px per character and
            ' placed 12 px above the slab's mid-depth.
            If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) = True Then
                MyStr = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 1) & " " & MyI.UnitF & "/" & MyI.UnitL
                xt = (xl + xr) / 2 - MyStr.Length * 5
                yt = (yl + Mys2) / 2 - 12
                MyB.Color = Color.Black
                g.DrawString(MyStr, MyFont, MyB, xt, yt)
            End If

        End If

        ' This stress label uses the same rule as for struts: stage value, then envelope, then
        ' global envelope. It is drawn 15 px right of midspan, just above mid-depth.
        If ShowStressCheckB And MySP.IsActive(MyStage) = True Then
            MyStr = "STR= " & Math.Round(MySP.StressCheck(MyStage), 3)

            If Show_Envelopes Then
                MyStr = "STR= " & Math.Round(MySP.StressCheckMax, 3)
            End If
            If Show_GlobalEnvelopes Then
                MyStr = "STR= " & Math.Round(MySP.StressCheckMaxGlobal, 3)
            End If

            xt = (xl + xr) / 2 + 15
            yt = (yl + Mys2) / 2 - g.MeasureString(MyStr, MyFont, 150).ToSize.Height - 2
            MyB.Color = Color.Black
            g.DrawString(MyStr, MyFont, MyB, xt, yt)
        End If

        MyPath.Dispose()
        MyPen.Dispose()
        MyB.Dispose()
    End Sub

    ''' <summary>
    ''' Plots the shear and moment diagrams along a slab for result stage MyN, per unit S, at 9
    ''' equally spaced stations. Nothing is drawn when the support uses custom unbraced lengths.
    ''' Shear and moment ordinates are scaled separately by SCLshear and SCLLOAD; labels are
    ''' optional.
    ''' </summary>
    Public Sub DrawFloorSlabMoments(ByRef g As Graphics, ByRef S As Slab, ByRef SP As Support, ByRef MyN As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, SCLLOAD As Double,
                                    ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef OptionShowMoments As Boolean, ByRef OptionShowShears As Boolean, ByRef SCLshear As Double)


        Dim MyN1 As Integer
        Dim XV(), MV(), VV() As Double
        Dim BrushM As New SolidBrush(Color.Black)
        Dim brushV As New SolidBrush(Color.Black)
        Dim PenM As New Pen(Color.DarkGreen)
        Dim PenV As New Pen(Color.DarkBlue)

        Dim ScaleX, ScaleY As Double
        ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY

        Dim Mdir As Integer : Dim Mys As Integer
        Dim XPo, YPo As Double

        Dim MyStr As String
        Dim qX As Double
        Dim MyForce As Double

        Dim yy As Double = 12
        If GeneralInfo.UnitSystem >= 2 Then yy = GeneralInfo.ConvLD

        Dim VoL, VoR, MoL, MoR, VoX As Double
        ' End shears, end moments and the midspan moment M are all divided by S, so the diagrams
        ' and labels are per unit of S.
        VoL = SP.VL(MyN) / SP.S
        VoR = SP.VR(MyN) / SP.S
        MoL = SP.ML(MyN) / SP.S
        MoR = SP.MR(MyN) / SP.S
        VoX = SP.M(MyN) / SP.S

        ' A MomentEffective of 0 makes both ends pinned: end moments are zeroed, and the load is
        ' rebuilt from the midspan moment below.
        If SP.MomentEffective = 0 Then
            MoL = 0
            MoR = 0
        End If
        Dim qx1 As Double
        Dim MyDX As Double
        Dim i As Integer

        'only for the system support only
        If SP.UseCustomUnbraced = False Then
            ' The uniform load is the sum of the two end shears spread over the free length.
            qX = (VoL + VoR) / SP.Lfree
            If SP.MomentEffective = 0 Then
                ' For a simply supported span, q = 8M/L². With M = 10 and L = 4, q = 5 and the end
                ' shear is 10, which is made -10 when the angle is 0.
                qX = 8 * VoX / SP.Lfree ^ 2
                VoL = qX * SP.Lfree / 2
                VoR = VoL
                If SP.Angle = 0 Then
                    qX = 8 * VoX / SP.Lfree ^ 2
                    VoL = -(qX * SP.Lfree) / 2
                    VoR = VoL
                End If
            End If

            ' Eight intervals give stations 0 to 8.
            MyN1 = 8
            qx1 = SP.X

            ReDim XV(MyN1)
            ReDim MV(MyN1)
            ReDim VV(MyN1)

            ' The station step is signed. Stations run from X toward X - L*cos(angle), leftwards
            ' for angle 0 and rightwards for 180.
            MyDX = -SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180) / MyN1
            For i = 0 To MyN1
                XV(i) = SP.X + MyDX * i
                ' With s = MyDX*i as the signed distance from X, V = VoL - q*s and M = MoL + VoL*s
                ' - q*s²/2.
                VV(i) = VoL - qX * MyDX * i
                ' Continuing the example (MyDX = -0.5, VoL = -10, q = 5): at i = 4, s = -2 gives V
                ' = 0 and M = 20 - 10 = 10, the midspan moment. At i = 8, s = -4 gives M = 40 - 40
                ' = 0.
                MV(i) = MoL + (2 * VoL - qX * MyDX * i) * MyDX * i / 2
            Next i

            ' The last ordinate is forced to the right-end moment, whatever the formula gave.
            MV(MyN1) = MoR

            If MoL <> 0 Or MoR <> 0 Then
                If MoL <> MoR Then
                    ' With unequal end moments, the zero-shear point sits VoL/(VoL+VoR) of the
                    ' length from X. It is turned into an x coordinate along the same direction as
                    ' the stations.
                    qx1 = VoL / (VoL + VoR) * SP.Lfree
                    qx1 = SP.X - qx1 * Math.Cos(SP.Angle * Math.PI / 180)
                    For i = 0 To MyN1 - 1
                        ' The test works in both directions. The first station interval containing
                        ' that point has its far station moved onto it and given the midspan
                        ' moment, so the peak appears exactly.
                        If (qx1 > XV(i) And qx1 <= XV(i + 1)) Or (qx1 < XV(i) And qx1 >= XV(i + 1)) Then
                            XV(i + 1) = qx1
                            MV(i + 1) = SP.M(MyN) / SP.S
                            Exit For
                        End If
                    Next i
                Else
                    ' When the end moments are equal, or both zero, the Mc label is placed at the
                    ' middle of the station range.
                    qx1 = (XV(0) + XV(MyN1)) / 2
                End If
            Else
                qx1 = (XV(0) + XV(MyN1)) / 2
            End If
        Else
            ' The custom-unbraced case draws nothing, but the pens and brushes made above are
            ' still released before leaving.
            BrushM.Dispose()
            brushV.Dispose()
            PenM.Dispose()
            PenV.Dispose()
            Exit Sub
        End If

        Dim y As Double = SP.Z

        If MyG.ReverseX = False Then
            Mdir = 1
            XPo = MyG.Xmin
        Else
            Mdir = -1
            XPo = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Mys = 1
            YPo = MyG.Ymin
        Else
            Mys = -1
            YPo = MyG.Ymax
        End If

        'point draw
        Dim xl As Integer : Dim xr As Integer
        Dim yl As Integer : Dim yr As Integer

        'draw Vs
        If OptionShowShears Then
            Try
                ' This mapping follows ReverseX and ReverseY, as the slab drawing does.
                ' Shear ordinates plot upward, scaled by SCLshear; moments further down plot
                ' downward, scaled by SCLLOAD.
                yr = Yo + (y - YPo) * Mys * ScaleY - VV(0) * SCLshear

                xl = Xo + (XV(0) - XPo) * Mdir * ScaleX
                xr = xl
                yl = Yo + (y - YPo) * Mys * ScaleY

                ' The shear outline starts with a vertical line from the first ordinate to the
                ' axis. Each loop step then joins the previous ordinate to the next station's
                ' ordinate, so the polyline closes back on the axis at the end.
                g.DrawLine(PenV, xl, yr, xr, yl)


                For i = 1 To MyN1
                    yl = Yo + (y - YPo) * Mys * ScaleY - VV(i) * SCLshear
                    xr = Xo + (XV(i) - XPo) * Mdir * ScaleX
                    g.DrawLine(PenV, xl, yr, xr, yl)
                    xl = xr
                    yr = yl
                Next i
                xr = xl
                yl = Yo + (y - YPo) * Mys * ScaleY
                ' A closing vertical at the last station returns to the axis. Any exception while
                ' plotting abandons the rest of the diagram silently.
                g.DrawLine(PenV, xl, yr, xr, yl)
            Catch ex As Exception
            End Try
            If Show_MinMax Then
                Try
                    Dim mystrV As String = " " & MyI.UnitF & "/" & MyI.UnitL
                    If SP.VL(MyN) <> 0 Then
                        ' The VL label sits 20 px above the first shear ordinate. It is shown only
                        ' when the raw left shear is non-zero, but prints the plotted value VV(0).
                        yr = Yo + (y - YPo) * Mys * ScaleY - VV(0) * SCLshear - 20
                        xl = Xo + (XV(0) - XPo) * Mdir * ScaleX
                        g.DrawString("VL= " & Math.Round(VV(0), MyI.RoundM) & mystrV, MyFont, brushV, xl, yr)
                    End If
                    If SP.VR(MyN) <> 0 Then
                        ' The VR label sits 20 px below the last ordinate and is right-aligned to
                        ' the last station using its measured width, wrapped at 100 px.
                        yr = Yo + (y - YPo) * Mys * ScaleY - VV(MyN1) * SCLshear + 20
                        xl = Xo + (XV(MyN1) - XPo) * Mdir * ScaleX
                        Dim MyLabel As String = "VR= " & Math.Round(VV(MyN1), MyI.RoundM) & mystrV
                        xl = xl - g.MeasureString(MyLabel, MyFont, 100).ToSize.Width
                        g.DrawString(MyLabel, MyFont, brushV, xl, yr)
                    End If
                Catch ex As Exception
                End Try
            End If

        End If

        'draw Ms
        If OptionShowMoments Then
            Try
                ' Moment ordinates are added, so positive moments plot below the slab; shear is
                ' subtracted. The outline is built with the same vertical-polyline-vertical
                ' sequence as the shear.
                yr = Yo + (y - YPo) * Mys * ScaleY + MV(0) * SCLLOAD

                xl = Xo + (XV(0) - XPo) * Mdir * ScaleX
                xr = xl
                yl = Yo + (y - YPo) * Mys * ScaleY

                g.DrawLine(PenM, xl, yr, xr, yl)


                For i = 1 To MyN1
                    yl = Yo + (y - YPo) * Mys * ScaleY + MV(i) * SCLLOAD
                    xr = Xo + (XV(i) - XPo) * Mdir * ScaleX
                    g.DrawLine(PenM, xl, yr, xr, yl)
                    xl = xr
                    yr = yl
                Next i
                xr = xl
                yl = Yo + (y - YPo) * Mys * ScaleY
                g.DrawLine(PenM, xl, yr, xr, yl)
            Catch ex As Exception
            End Try

            If Show_MinMax Then
                Try
                    Dim mystrM As String = " " & MyI.UnitM & "/" & MyI.UnitL
                    ' The ML label is left-aligned at the first station and the MR label
                    ' right-aligned at the last, each 10 px above its moment ordinate.
                    If MoL <> 0 Then
                        yr = Yo + (y - YPo) * Mys * ScaleY + MV(0) * SCLLOAD - 10
                        xl = Xo + (XV(0) - XPo) * Mdir * ScaleX
                        g.DrawString("ML= " & Math.Round(MoL, MyI.RoundM) & mystrM, MyFont, brushV, xl, yr)
                    End If

                    If MoR <> 0 Then
                        yr = Yo + (y - YPo) * Mys * ScaleY + MV(MyN1) * SCLLOAD - 10
                        xl = Xo + (XV(MyN1) - XPo) * Mdir * ScaleX
                        Dim MyLabel As String = "MR= " & Math.Round(MoR, MyI.RoundM) & mystrM
                        xl = xl - g.MeasureString(MyLabel, MyFont, 100).ToSize.Width
                        g.DrawString(MyLabel, MyFont, brushV, xl, yr)
                    End If
                    ' The Mc label is centred on the zero-shear or mid position qx1, 10 px below
                    ' the ordinate of the midspan moment M/S.
                    If SP.M(MyN) <> 0 Then
                        VoX = SP.M(MyN) / SP.S
                        yr = Yo + (y - YPo) * Mys * ScaleY + VoX * SCLLOAD + 10
                        xl = Xo + (qx1 - XPo) * Mdir * ScaleX
                        Dim MyLabel As String = "Mc= " & Math.Round(VoX, MyI.RoundM) & mystrM
                        xl = xl - g.MeasureString(MyLabel, MyFont, 100).ToSize.Width / 2
                        g.DrawString(MyLabel, MyFont, brushV, xl, yr)
                    End If
                Catch ex As Exception

                End Try


            End If
        End If


        BrushM.Dispose()
        brushV.Dispose()
        PenM.Dispose()
        PenV.Dispose()
    End Sub


#End Region

End Module
