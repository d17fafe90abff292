' Works out and draws the horizontal value axes for the result diagrams of one wall, or of every
' wall when CheckALL is set, at stage MyN of a design section. It first converts wall and section
' coordinates to pixels and, by StackType, finds the wall's top row and the pixel room for
' diagrams. It then turns the module-level DrawMyResults flags into the AxType list, one entry per
' axis. For each axis it scans the chosen walls' results for a value range, rounds that range to
' whole major-grid steps, and fills the matching MyG graph setting with grid, title, pen and scale
' data. Finally it places each axis above the wall top (StackType 0) or in a row to the left (-1)
' or right (1) and calls DrawXAxis. AxType and MyG are resized and passed back by reference, and
' DrawMyResults entries 30 to 32 are overwritten here, so callers see those changes.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports DEEPEX
Imports System.Windows.Forms

Partial Module ModMain

    ''' <summary>
    ''' MyGS is the section graph whose Xmin, Ymax, ScaleX and ScaleY map model coordinates to
    ''' pixels from origin Xo, Yo. Windex picks the wall, MyN the stage, and DSindex the design
    ''' section used to match slurry trench combinations. StackType is read as 0, -1 or 1; with any
    ''' other value the room step matches no case and neither stacked placement branch draws an
    ''' axis.
    ''' </summary>
    Public Sub Draw_MyXaxis(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyW() As Wall, ByRef MyG() As MODgraphs.GraphSetting, ByVal MyGS As MODgraphs.GraphSetting, ByRef AxType() As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByVal CheckALL As Boolean, ByVal Windex As Integer, ByRef MyInfo As MODprojectInfo.ProjectInformation, ByRef StackType As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef DS As MOD_DesignSections.DesignSection, ByRef DSindex As Integer)

        Dim MyWL, MyWR, MywB, MywT, DxMIN, DxMax, ina, MyVET, MyVEL, Mywall As Integer
        Dim mimin, mnmin, mimax, mnmax, Xmin As Integer
        Dim Windexmin As Integer = Windex
        Dim Windexmax As Integer = Windex
        Dim AxTypeMax As Integer

        ' aSx is the pixel width given to each stacked axis.
        Dim a, b, c, iFactor, aSx, aSy As Integer

        Dim UnitTextY As String = " "
        ' Sxscale and Syscale are pixels per model unit; each model-to-pixel conversion below is
        ' Xo or Yo plus an offset times one of them.
        Dim Ymin, Ymax, temp, Eltop As Double, Sxscale As Double = MyGS.ScaleX, Syscale As Double = MyGS.ScaleY
        Dim MajorGrid, minorgrid As Double

        Dim AxOrig, Yo2, Sx, x As Integer, xi, xj As Double
        Dim solidBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim sc As String

        Dim SpLI, SpLJ, SPRI, SpRJ As Double
        Dim upos As Double
        Dim sw As String

        Dim Syy, Sxx As Integer

        Dim StRef As Double = 0.0
        ' AxOrig is the pixel column of the project's left edge; only the right-hand stacked
        ' placement adds it.
        AxOrig = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * Sxscale


        ' Fallback wall top, kept when the wall-element lookup below throws.
        Dim topWall As Double = MyW(Windex).Top

        ' The top elevation comes from the first wall element's routine; any exception there
        ' leaves the wall's own Top in place.
        Try
            topWall = DS.WallElements(0).WallElementsTopEL(MyW(Windex), DS.WallElements, Windex)
        Catch ex As Exception
            topWall = MyW(Windex).Top

        End Try

        ' A custom result-axis elevation shifts the top before it becomes pixels, so a positive
        ' difference raises every axis drawn from Yo2.
        If DS.UseCustomResultAxisElevation = True Then topWall = topWall + DS.CustomAxisElevationDifference

        ' Pixel row of the wall top; y grows downward, so a top 3 units below MyGS.Ymax at 20 px
        ' per unit lands 60 px below Yo. All axes are placed relative to this row.
        Yo2 = Yo + (MyGS.Ymax - topWall) * Syscale 'added 30/05/2009
        ' MyWL is the wall's pixel column and MyWR starts as the project's right edge in pixels;
        ' both bound the room for diagrams.
        MyWL = Xo + (MyW(Windex).X - DS.ProjectInfo.Left) * Sxscale
        MyWR = Xo + (DS.ProjectInfo.Right - DS.ProjectInfo.Left) * Sxscale

        ' With several walls and CheckALL, the first wall's right limit is capped two thirds of
        ' the way to the second wall: walls at 0 and 9 give a cap at model X 6, converted with
        ' MyGS.Xmin as origin.
        If CheckALL = True Then
            If MyW.GetUpperBound(0) > 0 Then
                Select Case Windex
                    Case 0
                        MyWR = Math.Min(MyWR, Xo + ((MyW(0).X + (MyW(1).X - MyW(0).X) * 2 / 3) - MyGS.Xmin) * Sxscale)
                    Case 1

                End Select
            End If
        End If


        ' Fixed pixel gap kept between the wall, the section edges and each stacked axis.
        Dim delta_graph As Integer = 50



        ' For the stacked modes Xmin becomes a pixel width, the room between the wall and the
        ' nearest limit less delta_graph, which later sets aSx. Mode 0 instead prepares StRef and
        ' MyWR for the scale step.
        Select Case StackType

            ' Left stacking measures the room from the stage's first left surface point to wall 0.
            Case -1 'Left
                StRef = DS.Stages(MyN).SurfaceL(0).X
                Xmin = Xo + (MyW(0).X - (StRef)) * Sxscale - delta_graph
                ' With a second wall, MyWR is widened by incrementalength (the pixel room right of
                ' wall 1 minus wall 1's pixel column less 50, plus 15), and the room is also
                ' capped by the space right of wall 1.
                If MyW.GetUpperBound(0) > 0 Then

                    Dim increment As Double = (DS.ProjectInfo.Right - MyW(1).X) * Sxscale
                    Dim lenX As Integer = (Xo + (MyW(1).X - MyGS.Xmin) * Sxscale - 50)
                    Dim incrementalength As Integer = (increment - lenX) + 15

                    MyWR = MyWR + incrementalength
                    MyWR = MyWR


                    Xmin = Math.Min(Xmin, Xo + ((DS.ProjectInfo.Right - MyW(1).X)) * Sxscale - delta_graph)
                End If

                ' Side boring labels take Edge_LabelLength pixels of the room, but the room never
                ' drops below delta_graph.
                If ShowBoringOnSide = True Then
                    Xmin = Xmin - Edge_LabelLength
                    Xmin = Math.Max(Xmin, delta_graph)
                End If

            ' Mode 0 draws axes above the wall, so only the horizontal extent for scaling is
            ' needed. StRef ends as a 20 px offset, or for the second wall as the wall spacing in
            ' pixels, so MyWL - StRef then falls on wall 0's column.
            Case 0
                StRef = DS.ProjectInfo.Left
                Dim Rightmwl As Double = DS.ProjectInfo.Right
                StRef = (StRef)
                Rightmwl = (Rightmwl)

                StRef = DS.ProjectInfo.Left
                Rightmwl = DS.ProjectInfo.Right

                StRef = DS.ProjectInfo.Left
                Rightmwl = DS.ProjectInfo.Right

                Sx = DS.ProjectInfo.Left
                Sx = DS.ProjectInfo.Left
                Dim rightx = DS.ProjectInfo.Right
                rightx = DS.ProjectInfo.Right

                StRef = 20

                ' Single wall: the room is the smaller of the space left and right of it, less
                ' delta_graph.
                If MyW.GetUpperBound(0) = 0 Then
                    Xmin = Xo + (MyW(0).X - Sx) * Sxscale - delta_graph
                    If ShowBoringOnSide = True Then

                        Xmin = Xmin - Edge_LabelLength
                        Xmin = Math.Max(Xmin, delta_graph)
                    End If

                    mnmin = Xo + (rightx - MyW(0).X) * Sxscale - delta_graph
                    Xmin = Math.Min(Xmin, mnmin)
                    ina = Math.Max(Xmin, delta_graph)
                Else
                    ' Two walls: the room is the smallest of the space left of wall 0, right of
                    ' wall 1 and between them. MyWR is pulled back to the midpoint between the
                    ' walls, which sizes the positive side of wall 0's diagrams to stop halfway.
                    Xmin = Xo + (MyW(0).X - Sx) * Sxscale - delta_graph

                    mnmin = Xo + (rightx - MyW(1).X) * Sxscale - delta_graph
                    Xmin = Math.Min(Xmin, mnmin)
                    mnmin = Xo + (MyW(1).X - MyW(0).X) * Sxscale - delta_graph
                    Xmin = Math.Min(Xmin, mnmin)
                    ina = Math.Max(Xmin, 80)

                    MyWR = Xo + (MyW(0).X + 0.5 * (MyW(1).X - MyW(0).X) - DS.ProjectInfo.Left) * Sxscale

                    If Windex = 1 Then StRef = (MyW(1).X - MyW(0).X) * Sxscale
                End If
            ' Right stacking starts from the room right of wall 0; with two walls it switches to
            ' the left surface reference and the space right of wall 1.
            Case 1
                Dim RightX As Double = DS.ProjectInfo.Right
                RightX = DS.ProjectInfo.Right
                Dim sli As Double = DS.ProjectInfo.Right
                sli = (sli)


                Xmin = Xo + (RightX - MyW(0).X) * Sxscale - delta_graph
                If MyW.GetUpperBound(0) > 0 Then
                    StRef = DS.Stages(MyN).SurfaceL(0).X
                    Xmin = Xo + (MyW(0).X - (StRef)) * Sxscale - delta_graph

                    mnmin = Xo + (RightX - MyW(1).X) * Sxscale - delta_graph
                    Xmin = Math.Min(Xmin, mnmin)
                End If
                ' Boring labels here take a fixed two gaps, 100 px, floored again at delta_graph.
                If ShowBoringOnSide = True Then

                    Xmin = Xmin - (2 * delta_graph)

                    Xmin = Math.Max(Xmin, delta_graph)
                End If

                ' When the left diagrams stack leftward, the second wall recomputes its room from
                ' the left surface and the space right of wall 1, and reserves at least 50 px, or
                ' Edge_LabelLength if larger, for boring labels.
                If Windex = 1 And DS.StackDiagramsTypeL = -1 Then

                    StRef = DS.Stages(MyN).SurfaceL(0).X
                    Xmin = Xo + (MyW(0).X - (StRef)) * Sxscale - delta_graph
                    If MyW.GetUpperBound(0) > 0 Then
                        RightX = DS.ProjectInfo.Right
                        RightX = DS.ProjectInfo.Right

                        RightX = DS.ProjectInfo.Right


                        mnmin = Xo + (RightX - MyW(1).X) * Sxscale - delta_graph
                        Xmin = Math.Min(Xmin, mnmin)
                    End If

                    If ShowBoringOnSide = True Then

                        Xmin = Xmin - Math.Max(50, Edge_LabelLength)

                        Xmin = Math.Max(Xmin, delta_graph)
                    End If
                End If

        End Select

        ' NumRes is the highest axis index; -1 means no axis, so every loop below is skipped and
        ' nothing is set up or drawn.
        Dim NumRes As Integer = -1

        ' All pressure-type results (flags 0 to 4, 6, 7 and 23) share one axis, AxType 0, listed
        ' first.
        If DrawMyResults(0) = True Or DrawMyResults(1) = True Or DrawMyResults(2) = True Or DrawMyResults(3) = True Or DrawMyResults(4) = True Or DrawMyResults(6) = True Or DrawMyResults(7) = True Or DrawMyResults(23) Then NumRes = 0

        If NumRes >= 0 Then
            ReDim Preserve AxType(0 To NumRes)
            AxType(NumRes) = 0
        End If


        ' Flags 8, 9 and 10 each add their own axis, typed 1, 2 and 3 (moment, shear and
        ' deflection in the titles set below).
        For a = 8 To 10
            If DrawMyResults(a) = True And a <> 23 Then
                NumRes = NumRes + 1
                ReDim Preserve AxType(0 To NumRes)
                AxType(NumRes) = a - 7
            End If
        Next a


        '28 and 29 = panels

        If DrawMyResults(28) = True Then
            ' Flag 28 adds an axial axis, type 4.
            NumRes = NumRes + 1
            ReDim Preserve AxType(0 To NumRes)
            AxType(NumRes) = 4
        End If
        ' Flag 29 adds a hydraulic gradient axis, type 5.
        If DrawMyResults(29) = True Then
            NumRes = NumRes + 1
            ReDim Preserve AxType(0 To NumRes)
            AxType(NumRes) = 5
        End If
        ' Ratio flags 30 to 32 are refreshed from the wall-ratio options before they are tested
        ' below and in the type 6 scan, so values left from a previous call cannot add a ratio
        ' axis.
        If Show_WallRatiosAsDiagrams = True Then
            DrawMyResults(30) = Show_Ratio_Combined
            DrawMyResults(31) = Show_Ratio_Moment
            DrawMyResults(32) = Show_Ratio_Shear
        Else
            DrawMyResults(30) = False
            DrawMyResults(31) = False
            DrawMyResults(32) = False
        End If
        ' Slurry trench results add one type 7 axis when at least one combination belongs to this
        ' design section and stage; Exit For keeps it to a single axis however many match.
        If DrawMyResults(35) = True Or DrawMyResults(36) = True Then
            If Not (MOD_SlurryTrench.SLcomb Is Nothing) Then
                For a = 0 To MOD_SlurryTrench.SLcomb.GetUpperBound(0)
                    If SLcomb(a).BelongsToDSandStage(DSindex, MyN) = True Then
                        NumRes = NumRes + 1
                        ReDim Preserve AxType(0 To NumRes)
                        AxType(NumRes) = 7
                        Exit For
                    End If
                Next
            End If
        End If

        ' Any ratio flag adds one shared type 6 axis, appended after the trench axis, so AxType
        ' order is 0, 1 to 3, 4, 5, 7, 6 for whichever are present.
        If DrawMyResults(30) = True Or DrawMyResults(31) = True Or DrawMyResults(32) = True Then
            NumRes = NumRes + 1
            ReDim Preserve AxType(0 To NumRes)
            AxType(NumRes) = 6
        End If


        Dim bzbz As Integer

        ' aSx splits the stacked room evenly among the axes, less 30 px each, with a 40 px floor:
        ' a room of 400 px and three axes gives (400 - 50) / 3 - 30 = 86.67, stored as 87. Mode 0
        ' leaves aSx at 0 and scales from wall geometry instead.
        If StackType <> 0 And NumRes >= 0 Then
            aSx = (Xmin - delta_graph) / (NumRes + 1) - 30
            aSx = Math.Max(aSx, 40)
        ElseIf StackType = 0 Then

        End If


        ' firstTime marks axes whose seed range, grid steps and title are already set, so when
        ' several walls are scanned only the first sets them and the rest widen the same range.
        Dim firstTime() As Boolean
        ReDim firstTime(0 To NumRes)
        For a = 0 To NumRes

            firstTime(a) = False
        Next a


        ' CheckALL makes each axis cover every wall, so all walls share one value range per
        ' result.
        If CheckALL = True Then
            Windexmin = 0
            Windexmax = MyW.GetUpperBound(0)
        Else
            Windexmin = Windex
            Windexmax = Windex
        End If

        ' Mflag switches off the ultimate-moment checks for a wall whose first MultL value is NaN.
        Dim Mflag As Boolean = True

        If NumRes >= 0 Then
            ' Preserve keeps the caller's settings for axes that already existed before the fields
            ' below are assigned.
            ReDim Preserve MyG(0 To NumRes)

            ' Outer loop per axis, inner loop per wall; Ymin and Ymax carry the running range
            ' across the walls of one axis.
            For a = 0 To NumRes
                For c = Windexmin To Windexmax
                    Select Case AxType(a)
                        Case 0
                            If firstTime(a) = False Then
                                ' Seed values give each axis a minimum extent: unit system 1 uses
                                ' fixed labels, systems 2 and up build the label from MyInfo unit
                                ' strings. Because Ymin is later forced negative, a seed of 1
                                ' yields at least -1 to 1.
                                Select Case MyInfo.UnitSystem

                                    Case 1
                                        Ymin = 1
                                        Ymax = 1
                                        MyG(a).MajorGridX = 1
                                        MyG(a).MinorGridX = 0.25
                                        UnitTextY = ("(ksf)")

                                    Case Is >= 2
                                        Ymin = 10
                                        Ymax = 10
                                        MyG(a).MajorGridX = 50
                                        MyG(a).MinorGridX = 10
                                        UnitTextY = ("(" & MyInfo.UnitS & ")")

                                End Select
                                ' LangNumber 1 selects the Italian title; any other value the
                                ' English one.
                                If LangNumber <> 1 Then UnitTextY = "Pressures " & UnitTextY Else UnitTextY = "Pressioni " & UnitTextY
                            End If
                            ' Left-side values are negated so they plot on the negative side while
                            ' right-side values stay positive; each enabled pressure result only
                            ' widens the shared range.
                            For b = 0 To MyW(c).SpLI.GetUpperBound(0)

                                If DrawMyResults(0) = True Then
                                    SpLI = MyW(c).SpLI(b).R(MyN)
                                    Ymin = Math.Min(-SpLI, Ymin)


                                    SpLJ = MyW(c).SpLJ(b).R(MyN)
                                    Ymin = Math.Min(-SpLJ, Ymin)
                                    SPRI = MyW(c).SpRI(b).R(MyN)


                                    Ymax = Math.Max(SPRI, Ymax)
                                    SpRJ = MyW(c).SpRJ(b).R(MyN)


                                    Ymax = Math.Max(SpRJ, Ymax)


                                End If
                                If DrawMyResults(1) = True Then
                                    SpLI = MyW(c).SvTL(b, MyN)

                                    Ymin = Math.Min(-SpLI, Ymin)
                                    SPRI = MyW(c).SvTR(b, MyN)

                                    Ymax = Math.Max(SPRI, Ymax)
                                End If
                                If DrawMyResults(2) = True Then
                                    SpLI = MyW(c).SvL(b, MyN)

                                    Ymin = Math.Min(-SpLI, Ymin)
                                    SPRI = MyW(c).SvR(b, MyN)

                                    Ymax = Math.Max(SPRI, Ymax)
                                End If
                                If DrawMyResults(3) = True Then
                                    upos = -MyW(c).WIL(b, MyN)

                                    Ymin = Math.Min(upos, Ymin)

                                    upos = -MyW(c).WJL(b, MyN)

                                    Ymin = Math.Min(upos, Ymin)

                                    SPRI = -MyW(c).WIL(b, MyN)

                                    Ymax = Math.Max(SPRI, Ymax)

                                    SPRI = -MyW(c).WJL(b, MyN)

                                    Ymax = Math.Max(SPRI, Ymax)
                                End If

                                If DrawMyResults(4) = True Then
                                    SpLI = MyW(c).Wnet(b, MyN)

                                    Ymin = Math.Min(SpLI, Ymin)


                                    SPRI = MyW(c).Wnet(b, MyN)

                                    Ymax = Math.Max(SPRI, Ymax)
                                End If

                                If DrawMyResults(6) = True Then
                                    SpLI = MyW(c).WpresL(b, MyN)

                                    Ymin = Math.Min(-SpLI, Ymin)


                                    SPRI = MyW(c).WpresR(b, MyN)

                                    Ymax = Math.Max(SPRI, Ymax)
                                End If

                                If DrawMyResults(7) = True Then
                                    xi = MyW(c).QpresI(b, MyN)
                                    xj = MyW(c).QpresJ(b, MyN)

                                    Ymin = Math.Min(xi, Ymin)
                                    Ymin = Math.Min(-xj, Ymin)
                                    Ymax = Math.Max(xi, Ymax)
                                    Ymax = Math.Max(xj, Ymax)
                                End If
                                If DrawMyResults(23) = True Then
                                    xi = MyW(c).EQI(b, MyN)
                                    xj = MyW(c).EQJ(b, MyN)
                                    Ymin = Math.Min(-xi, Ymin)
                                    Ymin = Math.Min(-xj, Ymin)
                                    Ymax = Math.Max(-xi, Ymax)
                                    Ymax = Math.Max(-xj, Ymax)
                                End If
                            Next b
                        Case 1
                            If firstTime(a) = False Then
                                Select Case MyInfo.UnitSystem

                                    Case 1
                                        Ymin = 10
                                        Ymax = 10
                                        UnitTextY = "(k-ft/ft)"
                                        MyG(a).MajorGridX = 50
                                        MyG(a).MinorGridX = 10

                                    Case Is >= 2
                                        Ymin = 100
                                        Ymax = 25
                                        UnitTextY = ("(" & MyInfo.UnitM & "/" & MyInfo.UnitL & ")")
                                        MyG(a).MajorGridX = 50
                                        MyG(a).MinorGridX = 10

                                End Select
                                If LangNumber <> 1 Then UnitTextY = "Moment " & UnitTextY Else UnitTextY = "Momento " & UnitTextY
                                ' Moments, like shears and axial forces below, are divided by the
                                ' wall's S. On the first wall the seed range is replaced by the
                                ' stage's own extremes, so the seed only decides the label and
                                ' grid.
                                Ymax = MyW(c).MmaxST(MyN) / MyW(c).S
                                Ymin = MyW(c).MminST(MyN) / MyW(c).S
                            End If
                            MyG(a).UseMinorGridX = True


                            ' The string test detects a NaN first ultimate moment; Mflag then
                            ' skips MultL and MultR in the capacity loop and is set back to True
                            ' after it.
                            sw = MyW(c).MultL(0, MyN).ToString


                            If sw = "NaN" Then Mflag = False


                            Ymax = Math.Max(Ymax, MyW(c).MmaxST(MyN) / MyW(c).S)
                            Ymin = Math.Min(Ymin, MyW(c).MminST(MyN) / MyW(c).S)

                            If Show_Envelopes = True Then
                                Ymax = Math.Max(Ymax, MyW(c).MmaxP / MyW(c).S)
                                Ymin = Math.Min(Ymin, MyW(c).MmaxN / MyW(c).S)
                            End If
                            If Show_GlobalEnvelopes = True Then
                                Ymax = Math.Max(Ymax, MyW(c).MmaxPglobal / MyW(c).S)
                                Ymin = Math.Min(Ymin, MyW(c).MmaxNglobal / MyW(c).S)
                            End If
                            ' The capacity view scans every element, skipping NaN moments; the
                            ' moment is negated, the left ultimate moment widens the minimum and
                            ' the right one the maximum.
                            If Show_CapacityM = True Then
                                For b = 0 To MyW(c).M.GetUpperBound(0)
                                    If Not Double.IsNaN(MyW(c).M(b, MyN)) Then
                                        upos = -(MyW(c).M(b, MyN) / MyW(c).S)
                                        Ymin = Math.Min(upos, Ymin)
                                        If Mflag = True Then Ymin = Math.Min(Ymin, -(MyW(c).MultL(b, MyN)) / MyW(c).S)
                                        Ymax = Math.Max(upos, Ymax)
                                        If Mflag = True Then Ymax = Math.Max(Ymax, MyW(c).MultR(b, MyN) / MyW(c).S)
                                    End If
                                Next b
                                Mflag = True
                            End If

                            ' The running range is passed with result code 1 and the display flags
                            ' to the wall element routine for this wall.
                            MOD_WallElements.WallElement_ReturnCriticalValues(Ymin, Ymax, 1, MyN, DS.WallElements, c, False, Show_Envelopes, Show_GlobalEnvelopes, Show_CapacityM, False)
                        Case 2
                            If firstTime(a) = False Then
                                Select Case MyInfo.UnitSystem

                                    Case 1
                                        Ymin = 10
                                        Ymax = 10
                                        UnitTextY = "(k/ft)"
                                        MyG(a).MajorGridX = 10
                                        MyG(a).MinorGridX = 5

                                    Case Is >= 2
                                        Ymin = 50
                                        Ymax = 10
                                        UnitTextY = ("(" & MyInfo.UnitF & "/" & MyInfo.UnitL & ")")
                                        MyG(a).MajorGridX = 50
                                        MyG(a).MinorGridX = 10

                                End Select
                                If LangNumber <> 1 Then UnitTextY = "Shear " & UnitTextY Else UnitTextY = "Taglio " & UnitTextY
                            End If
                            ' Both element-end shears widen the range; elements whose VJ is NaN
                            ' are skipped.
                            For b = 0 To MyW(c).VJ.GetUpperBound(0)
                                If Not Double.IsNaN(MyW(c).VJ(b, MyN)) Then
                                    upos = MyW(c).VJ(b, MyN) / MyW(c).S
                                    Ymin = Math.Min(upos, Ymin)
                                    Ymax = Math.Max(upos, Ymax)
                                    SPRI = MyW(c).VI(b, MyN) / MyW(c).S

                                    Ymin = Math.Min(SPRI, Ymin)
                                    Ymax = Math.Max(SPRI, Ymax)
                                End If
                            Next b

                            If Show_Envelopes = True Then
                                Ymax = Math.Max(Ymax, MyW(c).VmaxP / MyW(c).S)
                                Ymin = Math.Min(Ymin, MyW(c).VmaxN / MyW(c).S)
                            End If
                            If Show_GlobalEnvelopes = True Then
                                Ymax = Math.Max(Ymax, MyW(c).VmaxGlobal / MyW(c).S)
                                Ymin = Math.Min(Ymin, MyW(c).VminGlobal / MyW(c).S)
                            End If
                            If Show_CapacityV = True Then
                                For b = 0 To MyW(c).VultL.GetUpperBound(0)
                                    If Not Double.IsNaN(MyW(c).VultL(b, MyN)) Then
                                        Ymin = Math.Min(Ymin, -MyW(c).VultL(b, MyN) / MyW(c).S)
                                        Ymax = Math.Max(upos, Ymax)
                                        Ymax = Math.Max(Ymax, MyW(c).VultR(b, MyN) / MyW(c).S)
                                    End If
                                Next b
                            End If
                            ' Result code 2 marks shear for the wall element routine.
                            MOD_WallElements.WallElement_ReturnCriticalValues(Ymin, Ymax, 2, MyN, DS.WallElements, c, False, Show_Envelopes, Show_GlobalEnvelopes, Show_CapacityM, False)
                        Case 3
                            If firstTime(a) = False Then
                                Select Case MyInfo.UnitSystem

                                    Case 1
                                        Ymin = 1
                                        Ymax = 1
                                        UnitTextY = "(inch)"
                                        MyG(a).MajorGridX = 1
                                        MyG(a).MinorGridX = 0.25

                                    Case Is >= 2
                                        Ymin = 2
                                        Ymax = 0.5
                                        UnitTextY = ("(" & MyInfo.UnitD & ")")
                                        MyG(a).MajorGridX = 2
                                        MyG(a).MinorGridX = 0.5
                                End Select
                                ' Unit system 6 overrides the system 2+ seed with a 0.1 range and
                                ' a 0.05 major step.
                                If MyInfo.UnitSystem = 6 Then

                                    Ymin = 0.1
                                    Ymax = 0.1
                                    UnitTextY = ("(" & MyInfo.UnitD & ")")
                                    MyG(a).MajorGridX = 0.05
                                    MyG(a).MinorGridX = 0.01

                                End If
                                If LangNumber <> 1 Then UnitTextY = "Deflection " & UnitTextY Else UnitTextY = "Deformata " & UnitTextY

                            End If


                            ' Raw dx values widen both bounds directly; envelopes add the stored
                            ' DXmax and DXmin, global envelopes the per-element extremes.
                            For b = 0 To MyW(c).dx.GetUpperBound(0)
                                upos = MyW(c).dx(b, MyN)
                                Ymin = Math.Min(upos, Ymin)
                                Ymax = Math.Max(upos, Ymax)
                            Next b
                            If Show_Envelopes = True Then
                                Ymax = Math.Max(Ymax, MyW(c).DXmax)
                                Ymin = Math.Min(Ymin, MyW(c).DXmin)
                            End If
                            If Show_GlobalEnvelopes = True Then
                                For b = 0 To MyW(c).dx.GetUpperBound(0)
                                    Ymin = Math.Min(MyW(c).DXenvNglobal(b), Ymin)
                                    Ymax = Math.Max(MyW(c).DXenvPglobal(b), Ymax)
                                Next b
                            End If


                            ' Large deflections get coarser steps; the second test runs after the
                            ' first, so beyond 30 the step is 30 with minor 5.
                            If Math.Abs(Ymin) > 10 Or Math.Abs(Ymax) > 10 Then
                                MyG(a).MajorGridX = 10
                                MyG(a).MinorGridX = 1
                            End If

                            If Math.Abs(Ymin) > 30 Or Math.Abs(Ymax) > 30 Then
                                MyG(a).MajorGridX = 30
                                MyG(a).MinorGridX = 5
                            End If

                        Case 4
                            If firstTime(a) = False Then
                                Select Case MyInfo.UnitSystem

                                    Case 1
                                        Ymin = 10
                                        Ymax = 10
                                        UnitTextY = "(k/ft)"
                                        MyG(a).MajorGridX = 10
                                        MyG(a).MinorGridX = 5

                                    Case Is >= 2
                                        Ymin = 50
                                        Ymax = 50
                                        UnitTextY = ("(" & MyInfo.UnitF & "/" & MyInfo.UnitL & ")")
                                        MyG(a).MajorGridX = 50
                                        MyG(a).MinorGridX = 10

                                End Select
                                If LangNumber <> 1 Then UnitTextY = "Axial " & UnitTextY Else UnitTextY = "Azione assiale " & UnitTextY
                            End If
                            ' Stage axial extremes per S set the range; envelopes add the overall
                            ' Pmax and Pmin.
                            upos = MyW(c).PminST(MyN) / MyW(c).S
                            Ymin = Math.Min(upos, Ymin)

                            SPRI = MyW(c).PmaxST(MyN) / MyW(c).S
                            Ymax = Math.Max(SPRI, Ymax)
                            If Show_Envelopes = True Then

                                Ymax = Math.Max(Ymax, MyW(c).Pmax / MyW(c).S)
                                Ymin = Math.Min(Ymin, MyW(c).Pmin / MyW(c).S)
                            End If
                            ' When the stage reports axial GEO capacity as calculated, the last
                            ' compression entry widens the maximum and the negated first tension
                            ' entry the minimum; wall 0 reads the flag from Stages and wall 1 from
                            ' StagesR.
                            If c = 0 Then
                                If DS.Stages(MyN).AxialGeoIsCalculated = True Then
                                    Ymax = Math.Max(Ymax, MyW(c).PaxialCapCompressionGEO(MyW(c).PaxialCapCompressionGEO.GetUpperBound(0), MyN) / MyW(c).S)
                                    Ymin = Math.Min(Ymin, -MyW(c).PaxialCapTensionGEO(0, MyN) / MyW(c).S)
                                End If
                            End If
                            If c = 1 Then
                                If DS.StagesR(MyN).AxialGeoIsCalculated = True Then
                                    Ymax = Math.Max(Ymax, MyW(c).PaxialCapCompressionGEO(MyW(c).PaxialCapCompressionGEO.GetUpperBound(0), MyN) / MyW(c).S)
                                    Ymin = Math.Min(Ymin, -MyW(c).PaxialCapTensionGEO(0, MyN) / MyW(c).S)
                                End If
                            End If
                            If Show_GlobalEnvelopes = True Then
                            End If

                        Case 5
                            If firstTime(a) = False Then
                                Select Case MyInfo.UnitSystem


                                    Case 1
                                        Ymin = 1
                                        Ymax = 1
                                        MyG(a).MajorGridX = 0.5
                                        MyG(a).MinorGridX = 0.5
                                    Case Is >= 2
                                        Ymin = 1
                                        Ymax = 1
                                        MyG(a).MajorGridX = 0.5
                                        MyG(a).MinorGridX = 0.5
                                End Select
                                If LangNumber <> 1 Then UnitTextY = "Hyd. Grad.(" & MyInfo.UnitL & "/" & MyInfo.UnitL & ")" Else UnitTextY = "Grad. Idr.(" & MyInfo.UnitL & "/" & MyInfo.UnitL & ")"
                            End If
                            ' Ymin tracks minus the larger of each left gradient and the current
                            ' extent, Ymax the largest right gradient.
                            For b = 0 To MyW(c).iHydL.GetUpperBound(0)
                                Ymin = -Math.Max(MyW(c).iHydL(b, MyN), Math.Abs(Ymin))
                                Ymax = Math.Max(MyW(c).iHydR(b, MyN), Ymax)
                            Next b

                        Case 6 'Ratio Diagram
                            If firstTime(a) = False Then


                                ' Ratio axes seed 0 to 1; a minimum of 0 passes the sign and
                                ' rounding steps below unchanged.
                                Ymin = 0
                                Ymax = 1
                                MyG(a).MajorGridX = 0.5
                                MyG(a).MinorGridX = 0.1
                                If LangNumber <> 1 Then UnitTextY = "Ratio Check" Else UnitTextY = "Tasso sfruttam."
                            End If

                            ' Each ratio flag raises Ymax and passes the range to the wall element
                            ' routine with its own code 30, 31 or 32; combined and shear use
                            ' per-element ratios, moment the stage maximum STRmaxMST.
                            For b = 0 To MyW(c).StressCheck.GetUpperBound(0)

                                If DrawMyResults(30) = True Then
                                    upos = MyW(c).StressCheck(b, MyN)
                                    Ymax = Math.Max(upos, Ymax)

                                    MOD_WallElements.WallElement_ReturnCriticalValues(Ymin, Ymax, 30, MyN, DS.WallElements, c, False, Show_Envelopes, Show_GlobalEnvelopes, Show_CapacityM, False)

                                End If

                                If DrawMyResults(31) = True Then
                                    MOD_WallElements.WallElement_ReturnCriticalValues(Ymin, Ymax, 31, MyN, DS.WallElements, c, False, Show_Envelopes, Show_GlobalEnvelopes, Show_CapacityM, False)
                                    Ymax = Math.Max(Ymax, DS.MyWall(c).STRmaxMST(MyN))
                                End If

                                If DrawMyResults(32) = True Then
                                    upos = MyW(c).StressCheckV(b, MyN)
                                    Ymax = Math.Max(upos, Ymax)

                                    MOD_WallElements.WallElement_ReturnCriticalValues(Ymin, Ymax, 32, MyN, DS.WallElements, c, False, Show_Envelopes, Show_GlobalEnvelopes, Show_CapacityM, False)

                                End If

                            Next b

                            ' With envelopes shown, the stored maxima STRmax, STRmaxM and STRmaxV
                            ' of the shown ratios extend Ymax.
                            If DrawMyResults(30) = True Then


                                If Show_Envelopes = True Then
                                    Ymax = Math.Max(Ymax, MyW(c).STRmax)
                                End If


                                If Show_GlobalEnvelopes = True Then
                                End If

                            End If

                            If DrawMyResults(31) = True Then


                                If Show_Envelopes = True Then
                                    Ymax = Math.Max(Ymax, MyW(c).STRmaxM)
                                End If

                                If Show_GlobalEnvelopes = True Then
                                End If

                            End If

                            If DrawMyResults(32) = True Then


                                If Show_Envelopes = True Then
                                    Ymax = Math.Max(Ymax, MyW(c).STRmaxV)
                                End If


                                If Show_GlobalEnvelopes = True Then
                                End If

                            End If


                        ' Trench axes set grid and title on every wall pass; the range starts at 0
                        ' to 2 and grows to the largest ReturnMaxFS of any matching combination.
                        Case 7
                            MyG(a).MajorGridX = 1
                            MyG(a).MinorGridX = 0.25
                            UnitTextY = "FS trench"

                            If DrawMyResults(35) = True Or DrawMyResults(36) = True Then
                                If Not (MOD_SlurryTrench.SLcomb Is Nothing) Then
                                    Ymin = 0
                                    Ymax = 2
                                    For s As Integer = 0 To MOD_SlurryTrench.SLcomb.GetUpperBound(0)
                                        If SLcomb(s).BelongsToDSandStage(DSindex, MyN) = True Then
                                            Ymax = Math.Max(Ymax, MOD_SlurryTrench.SLcomb(s).ReturnMaxFS)
                                        End If
                                    Next
                                End If
                            End If

                    End Select


                    ' The axis must reach zero on its negative side, so a positive minimum is
                    ' mirrored: a seed of 10 with all values positive becomes -10.
                    If Ymin > 0 Then Ymin = -Ymin


                    ' Ymin is rounded outward to whole major steps: -3.2 with step 2 gives
                    ' Int(1.6) = 1, and -2 differs from -3.2, so Ymin becomes -4; an exact -4
                    ' stays.
                    If (-(Int(Math.Abs(Ymin / MyG(a).MajorGridX)) * MyG(a).MajorGridX)) <> Ymin Then
                        Ymin = -Int(Math.Abs(Ymin / MyG(a).MajorGridX)) * MyG(a).MajorGridX - MyG(a).MajorGridX
                    Else
                        Ymin = -Int(Math.Abs(Ymin / MyG(a).MajorGridX)) * MyG(a).MajorGridX
                    End If

                    ' Ymax is rounded up the same way: 4.5 with step 2 gives Int(2.25) * 2 = 4,
                    ' which differs, so Ymax becomes 6.
                    If (Int(Ymax / MyG(a).MajorGridX) * MyG(a).MajorGridX) <> Ymax Then
                        Ymax = Int(Ymax / MyG(a).MajorGridX) * MyG(a).MajorGridX + MyG(a).MajorGridX
                    Else
                        Ymax = Int(Ymax / MyG(a).MajorGridX) * MyG(a).MajorGridX
                    End If

                    ' More than ten major steps are cut by doubling both steps and rounding again:
                    ' -40 to 100 with step 10 is 14 steps, so the step becomes 20 and the same
                    ' range now spans 7 steps.
                    If ((Ymax - Ymin) / MyG(a).MajorGridX) > 10 Then
                        Do While ((Ymax - Ymin) / MyG(a).MajorGridX) > 10
                            MyG(a).MajorGridX = MyG(a).MajorGridX * 2
                            MyG(a).MinorGridX = MyG(a).MinorGridX * 2




                            If (-(Int(Math.Abs(Ymin / MyG(a).MajorGridX)) * MyG(a).MajorGridX)) <> Ymin Then
                                Ymin = -Int(Math.Abs(Ymin / MyG(a).MajorGridX)) * MyG(a).MajorGridX - MyG(a).MajorGridX
                            Else
                                Ymin = -Int(Math.Abs(Ymin / MyG(a).MajorGridX)) * MyG(a).MajorGridX
                            End If

                            If (Int(Ymax / MyG(a).MajorGridX) * MyG(a).MajorGridX) <> Ymax Then
                                Ymax = Int(Ymax / MyG(a).MajorGridX) * MyG(a).MajorGridX + MyG(a).MajorGridX
                            Else
                                Ymax = Int(Ymax / MyG(a).MajorGridX) * MyG(a).MajorGridX
                            End If
                        Loop
                    End If


                    ' The result value runs horizontally, so the value range becomes the graph's X
                    ' limits while its Y limits, set below, copy the section's elevations.
                    MyG(a).Xmax = Ymax
                    MyG(a).Xmin = Ymin
                    ' The vertical grid and title follow the section's length unit.
                    Select Case MyInfo.UnitSystem


                        Case 1
                            MyG(a).MajorGridY = 10
                            MyG(a).MinorGridY = 2
                            MyG(a).Ytitle = "Z(ft)"
                        Case Is >= 2
                            MyG(a).MajorGridY = 2
                            MyG(a).MinorGridY = 0.5
                            MyG(a).Ytitle = "Z (" & MyInfo.UnitL & ")"
                    End Select
                    ' Each wall pass creates fresh pens and resets the display options, so the
                    ' last wall scanned decides these settings.
                    MyG(a).XaxisPen = New Pen(Color.Black)
                    MyG(a).XaxisPen.Width = 1
                    MyG(a).UseAutoScale = False
                    MyG(a).MajorGridPenX = New Pen(Color.DarkGray)
                    MyG(a).MajorGridPenX.Width = 1
                    MyG(a).MajorGridPenY = New Pen(Color.LightGray)
                    MyG(a).MajorGridPenY.Width = 1
                    MyG(a).MinorGridPenX = New Pen(Color.LightGray)
                    MyG(a).MinorGridPenX.Width = 1
                    MyG(a).MinorGridPenY = New Pen(Color.DarkGray)
                    MyG(a).MinorGridPenY.Width = 1
                    MyG(a).LegendLocate = 3
                    MyG(a).ShowLegend = True
                    MyG(a).TickSizeX = 8
                    MyG(a).TickSizeY = 10
                    MyG(a).UseMajorGridX = True
                    MyG(a).UseMajorGridY = True
                    MyG(a).UseMinorGridX = False
                    MyG(a).UseMinorGridY = False
                    MyG(a).UseMajorTickX = True
                    MyG(a).UseMajorTickY = True

                    MyG(a).UseMinorTickX = True
                    MyG(a).UseMinorTickY = False
                    MyG(a).Xtitle = UnitTextY

                    ' Sharing the section's vertical scale and elevation limits keeps each diagram
                    ' level with the wall it describes.
                    MyG(a).ScaleY = Syscale
                    MyG(a).UseAutoScale = False


                    MyG(a).ReverseX = False


                    MyG(a).Ymax = MyGS.Ymax
                    MyG(a).Ymin = MyGS.Ymin


                    ' Mode 0 fits the range on both sides of the wall: pixels up to the shifted
                    ' wall column over |Ymin|, and pixels from there to MyWR over |Ymax|, taking
                    ' the tighter and 75 percent of it. MyWL 300, StRef 20, MyWR 600, Ymin -40,
                    ' Ymax 80 give 280/40 = 7 and 320/80 = 4, so ScaleX is 3 pixels per unit.
                    If StackType = 0 Then
                        Try
                            temp = (MyWL - StRef) / Math.Abs(Ymin)
                            Eltop = (MyWR - (MyWL - StRef)) / Math.Abs(Ymax)
                        Catch ex As Exception
                            temp = 10
                            Eltop = 10
                        End Try
                        MyG(a).ScaleX = Math.Min(temp, Eltop) * 0.75
                    Else

                        ' Stacked axes fit the whole range into aSx pixels, with the range floored
                        ' at 1; aSx 87 and a range of -40 to 100 give 87/140, about 0.62 pixels
                        ' per unit.
                        temp = (Math.Max((Math.Abs(Ymin) + Math.Abs(Ymax)), 1))
                        MyG(a).ScaleX = ((aSx)) / temp
                    End If

                    ' A user deflection scale overrides the fit: DpiX / 2.54 is pixels per
                    ' centimetre, so 96 dpi and a user scale of 5 give about 7.56 pixels per unit;
                    ' unit systems above 1 also multiply by their Dx conversion over 2.54.
                    If AxType(a) = 3 Then
                        If OptionSetCustomResultScale = True Then


                            MyG(a).ScaleX = g.DpiX / 2.54 / CustomResultUserScale

                            If MODprojectInfo.GeneralInfo.UnitSystem > 1 Then
                                MyG(a).ScaleX *= UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).Dx / 2.54

                            End If

                        End If
                    End If


                    ' Marks the axis as seeded so later walls only widen its range.
                    firstTime(a) = True

                Next c
                ' The range restarts at zero for the next axis; seeds replace it, except where the
                ' unit system matches no seed case.
                Ymin = 0
                Ymax = 0
            Next a
        End If


        ' The first axis sits 30 px above the wall top row.
        Syy = Yo2 - 30
        ' Mode 0 stacks axes upward 50 px apart, each shifted left by |Xmin| * ScaleX so its zero
        ' falls on the wall's column.
        If StackType = 0 Then

            For a = 0 To NumRes
                MyG(a).CustomLocateZeroX = False
                Sxx = Xo + (MyW(Windex).X - MyGS.Xmin) * Sxscale - Math.Abs(MyG(a).Xmin) * MyG(a).ScaleX
                DrawXAxis(g, Sxx, Syy, MyG(a), MyFontTitle, MyFont)
                Syy = Syy - 50
            Next a
        Else

            ' Stacked placement runs outward from the wall by default, or from the user's result X
            ' positions when custom positions are on.
            If OptionUseCustomResultPositions = False Then
                Select Case StackType


                    ' Axis a starts (a + 1) * aSx plus (a + 1) gaps left of the wall: a wall at
                    ' 500 px and aSx 87 give 363 for the first axis and 226 for the second.
                    Case -1 'Left
                        MyWL = Xo + (MyW(Windex).X - MyGS.Xmin) * Sxscale
                        For a = 0 To NumRes
                            Sxx = MyWL - ((a + 1) * aSx) - delta_graph - delta_graph * a
                            ' CustomLocation.X gives DrawXAxis the pixel of value zero, the axis
                            ' start plus |Xmin| * ScaleX.
                            MyG(a).CustomLocateZeroX = True
                            MyG(a).CustomLocation.X = Sxx + Math.Abs(MyG(a).Xmin) * MyG(a).ScaleX
                            DrawXAxis(g, Sxx, Syy, MyG(a), MyFontTitle, MyFont)

                        Next a
                    ' Right stacking adds AxOrig to the wall column, then steps aSx plus one gap
                    ' per axis.
                    Case 1 'right
                        For a = 0 To NumRes
                            Sxx = MyWL + AxOrig + (aSx * a) + delta_graph + delta_graph * a
                            MyG(a).CustomLocateZeroX = True
                            MyG(a).CustomLocation.X = Sxx + Math.Abs(MyG(a).Xmin) * MyG(a).ScaleX
                            DrawXAxis(g, Sxx, Syy, MyG(a), MyFontTitle, MyFont)

                        Next a
                End Select
            Else
                Select Case StackType

                    Case -1 'Left
                        ' Custom positions convert the user X to pixels; the second wall uses its
                        ' own position, and only the first wall's start is moved one gap right.
                        MyWL = Xo + (PositionLeftWallResultsX - MyGS.Xmin) * Sxscale + delta_graph
                        If Windex = 1 Then MyWL = Xo + (PositionRightWallResultsX - MyGS.Xmin) * Sxscale

                        For a = 0 To NumRes
                            Sxx = MyWL - ((a + 1) * aSx) - delta_graph - delta_graph * a
                            MyG(a).CustomLocateZeroX = True
                            MyG(a).CustomLocation.X = Sxx + Math.Abs(MyG(a).Xmin) * MyG(a).ScaleX
                            DrawXAxis(g, Sxx, Syy, MyG(a), MyFontTitle, MyFont)
                        Next a

                    Case 1 'right
                        ' On the right, both walls' custom starts are moved one gap left before
                        ' the same outward stepping.
                        MyWL = Xo + (PositionLeftWallResultsX - MyGS.Xmin) * Sxscale - delta_graph
                        If Windex = 1 Then MyWL = Xo + (PositionRightWallResultsX - MyGS.Xmin) * Sxscale - delta_graph


                        For a = 0 To NumRes

                            Sxx = MyWL + AxOrig + (aSx * a) + delta_graph + delta_graph * a
                            MyG(a).CustomLocateZeroX = True
                            MyG(a).CustomLocation.X = Sxx + Math.Abs(MyG(a).Xmin) * MyG(a).ScaleX
                            DrawXAxis(g, Sxx, Syy, MyG(a), MyFontTitle, MyFont)

                        Next a

                End Select
            End If

        End If
    End Sub




End Module
