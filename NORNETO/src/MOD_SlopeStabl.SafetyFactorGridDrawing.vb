' Refines slip-surface x stations against a set of points, draws a slip surface and its slices
' with force leaders, and draws a grid of FSrot values as labels and as colour-banded shading on a
' GDI+ Graphics surface. The drawing routines map world coordinates to pixels the same way. Pixel
' x is Xo plus (x minus an axis origin) times MyG.ScaleX. Pixel y is Yo plus (MyG.Ymax minus y)
' times MyG.ScaleY, so larger y plots higher on screen. For shading, Draw_SlopePointsFSShades
' picks band limits from the whole grid, gathers the existing corners of each cell and passes
' every band to MODwater.Draw_GridShade. Draw_GridShadeFS clips a cell polygon to one band in the
' same style.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports NORNETO.MODgraphs

Partial Module MOD_SlopeStabl

#Region "Slope Points"
    ''' <summary>
    ''' Processes the PT points in order, skipping index 0 unless Include1stB is set and the last
    ''' index unless IncludeLastB is set. For each point whose X lies strictly inside the surface,
    ''' it ensures xs holds a station at that X, either by moving the nearer interior station or by
    ''' inserting a new one, and then sets the matching ys. xs and ys change in place, so callers
    ''' see the longer arrays. A runtime error jumps to L1 and leaves any changes already made.
    ''' </summary>
    Public Function InsertSurface_PointsPT(ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch,
                                           ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer, ByRef DS As DesignSection,
                                           ByVal IsCircularB As Boolean, ByRef LeftWedgeExistsB As Boolean, ByRef RightWedgeExistsB As Boolean, ByRef XwedgeLB As Double, ByRef XwedgeRB As Double, ByRef PT() As Dpoint, ByRef Include1stB As Boolean, ByRef IncludeLastB As Boolean) As Boolean
        ' ############################################################################################################################################
        ' inserts additional points in the circular slip surface so that all points with x coordinates of first row of soil layer partitioning (xs and ys values)
        ' are automatically included in the circular slip surface. 
        ' ############################################################################################################################################
        On Error GoTo L1
        Dim i, N, ips, i1, i2, j As Integer
        Dim DoubleChar As String = " " & Chr(13) & Chr(10)
        Dim Xs2, Ys2, xo, yo As Double
        ' the following need to be 2 !!!
        Dim txs2(), tys2(), tx(), ty(), tnarm() As Double
        Dim dist, dxdy As Double
        Dim Xwx, XwL, Xwr As Double

        '-------------------------------------------------------------------------------------
        Dim k, m As Double
        Dim dXint, o, p, q As Double
        Dim PTin As Dpoint
        Dim index As Integer ' last index for PT()
        Dim onewSegmentB As Boolean
        '-----------------------------------------------------------------------------------------------
        k = xs(0)
        N = xs.GetUpperBound(0)
        m = xs(N)
        XwL = k
        Xwr = m
        ' XwL..Xwr is the stretch where a circular surface takes its y from the circle; outside it
        ' the linearly interpolated y is kept. Without wedges the stretch is the whole surface.
        If LeftWedgeExistsB Then
            XwL = XwedgeLB
        End If
        If RightWedgeExistsB Then
            Xwr = XwedgeRB
        End If
        index = PT.GetUpperBound(0)
        Dim Kfirst, Klast As Integer
        Kfirst = 0
        Klast = index
        If Include1stB = False Then
            Kfirst = 1
        End If
        If IncludeLastB = False Then
            Klast = index - 1
        End If

        For j = Kfirst To Klast

            ' N is re-read for each point because an earlier point may have inserted a station.
            N = xs.GetUpperBound(0)
            'find if ANY PT[] x vales are within XXS and xs[N]
            If PT(j).X > k And PT(j).X < m Then ' there is a candidate interval reclassification point insertion
                ips = -1 ' indicates a change in the xs() array
                For i1 = 1 To N
                    ' An exact match on an existing station needs no change, so the scan stops.
                    If PT(j).X = xs(i1) Then
                        'No need to insert a new point in xs[] and ys[] arrays
                        Exit For
                    ElseIf PT(j).X < xs(i1) And PT(j).X > xs(i1 - 1) Then
                        'New point PT[j].X>xq[c] ans xs[i1-1], may need to be inserted as a new point in xs[] and ys[] arrays
                        dXint = xs(i1) - xs(i1 - 1)
                        ' q is the slope of the segment containing PT(j).X and xo is its left end.
                        ' Both are taken before any array change, so the new ys is interpolated on
                        ' the original segment.
                        o = xs(i1)
                        p = ys(i1)
                        q = (ys(i1) - ys(i1 - 1)) / (xs(i1) - xs(i1 - 1))
                        xo = xs(i1 - 1)
                        ' The interval is split in thirds. With xs = 0,3,6,9, a point at 3.5 (i1 =
                        ' 2, below 3 + 1) moves station 3 to 3.5, and a point at 4.5 (not below 5)
                        ' falls to the insert branch. The i1 >= 2 guard keeps xs(0) fixed.
                        If i1 >= 2 AndAlso PT(j).X < xs(i1 - 1) + dXint / 3 Then
                            'new point is close to the higher point: XXs, same X different y
                            'XXs replaces xs[i1-1]!!
                            ips = i1 - 1
                            xs(i1 - 1) = PT(j).X
                        Else
                            ' A point in the middle third gets a new station at index i1.
                            If PT(j).X < xs(i1) - dXint / 3 Then
                                Array_InsertPoint(xs, PT(j).X, i1)
                                ' The ys placeholder is overwritten at the interpolation step
                                ' below, since ips = i1.
                                Array_InsertPoint(ys, -101.1, i1)
                                ips = i1
                            Else

                                ' A point in the last third moves the right-hand station of its
                                ' interval, e.g. 5.5 in (3,6) moves station 6 to 5.5, unless that
                                ' station is the last one.
                                If (i1 < N) Then
                                    ips = i1
                                    xs(i1) = PT(j).X
                                Else
                                    ' In the last interval the end station must stay, so a new
                                    ' station is placed at index N instead.
                                    If (i1 = N) Then
                                        'overides previous code!!
                                        If PT(j).X < xs(i1) Then
                                            Array_InsertPoint(xs, PT(j).X, i1)
                                            Array_InsertPoint(ys, -101.1, i1)
                                            ips = i1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Linear interpolation from the left station: for a segment (3,2)-(6,5), q
                        ' = 1, and PT.X = 4.5 gives ys = 2 + 1 × 1.5 = 3.5.
                        ys(ips) = ys(i1 - 1) + q * (PT(j).X - xo)
                        If (IsCircularB = True) Then
                            If xs(ips) > XwL And xs(ips) < Xwr Then
                                ' On a circular surface inside XwL..Xwr, y is taken from the lower
                                ' half of the circle. For example, Xc = 0, Yc = 10, R = 5 and x =
                                ' 3 give 10 − √(25 − 9) = 6.
                                ys(ips) = Yc - Sqrt(R ^ 2 - (Xc - (xs(ips))) ^ 2)
                            End If
                        End If
                        ' Only one interval can contain the point, so the scan ends once it is
                        ' handled.
                        Exit For
                    End If
                Next 'i1
            End If
        Next 'j
L1:
    End Function

#End Region

#Region "Slip Surface Drawing"
    ''' <summary>
    ''' Draws three parts in red, 2 px wide: a vertical line at the left end from ys(0) to ytL(0),
    ''' the polyline through every (xs, ys) station, and a vertical line at the right end from ys(N)
    ''' to ytR(N). Nothing is drawn unless MyG.ReverseY is True.
    ''' </summary>
    Public Sub Draw_SlipSurface(ByRef g As Graphics, ByRef s As SlopeSurface, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double)

        ' ##############################################################################################
        '        Draw_SlipSurface(ByRef g As Graphics, ByRef S As SlopeSurface, ByRef MyG As GraphSetting, Xo, Yo)
        '   Draws the slip surface
        ' ##############################################################################################
        Dim Myp As New Pen(Color.Red)
        Myp.Width = 2
        Dim i, N As Integer
        Dim ytLi1, ytRi1 As Integer

        N = s.xs.GetUpperBound(0)
        Dim x1, x2, y1, y2 As Integer
        Dim MyF As New Font("Arial", 8, FontStyle.Regular)
        Dim Mysb As New SolidBrush(Color.Black)
        Dim Mystb As New SolidBrush(Color.Black)

        Dim Xscale As Double = MyG.ScaleX
        Dim Yscale As Double = MyG.ScaleY
        ' draw Failure surface
        Dim x3, y3, x4, y4 As Integer
        If MyG.ReverseY = True Then
            ' With Yo = 40, Ymax = 20, ScaleY = 10 and a y of 15, the pixel y is 40 + 5 × 10 = 90.
            ' Assignment to Integer rounds the pixel values.
            ytLi1 = Yo + (MyG.Ymax - s.ytL(0)) * Yscale
            x3 = Xo + (s.xs(0) - MyG.Xmin) * Xscale
            y3 = Yo + (MyG.Ymax - s.ys(0)) * Yscale
            x2 = Xo + (s.xs(0) - MyG.Xmin) * Xscale
            g.DrawLine(Myp, x2, y3, x3, ytLi1)

            ' x2 and y3 carry the previous station, so each pass draws one segment and then
            ' advances.
            For i = 1 To N
                ytLi1 = Yo + (MyG.Ymax - s.ys(i)) * Yscale
                x3 = Xo + (s.xs(i) - MyG.Xmin) * Xscale
                g.DrawLine(Myp, x2, y3, x3, ytLi1) : x2 = x3 : y3 = ytLi1
            Next i
            ' ytLi1 still holds the last station's pixel y, so this line closes the right end up
            ' to ytR.
            y3 = Yo + (MyG.Ymax - s.ytR(s.xs.GetUpperBound(0))) * Yscale
            g.DrawLine(Myp, x2, y3, x2, ytLi1)
        End If
        Myp.Dispose()
        MyF.Dispose()
        Mysb.Dispose()
        Mystb.Dispose()
    End Sub

#End Region


#Region "Shades & FS along with Lines"
    ''' <summary>
    ''' Chooses a band width and a range of bands from all FSrot values in Pw. For every grid cell
    ''' with at least three corners that have FSrot, it draws each band, each in its own shade.
    ''' </summary>
    Public Sub Draw_SlopePointsFSShades(ByRef g As Graphics, ByRef myW As Wall, ByRef Pw(,) As SlopePoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS As DesignSection)
        ' ############################################################################################################################
        ' evaluates the interval ranges of factor of safety and calls Draw_GridShade() for every contour line interval
        '
        ' ############################################################################################################################
        Dim i1, i2, N, N1, i, j, k, ips, i1m_1, i1p_1, kr, Nr, ir As Integer
        Dim FSmini, FSmaxi, d2pF, d1pF, p3pF As Double
        Dim Ni, Nci, ncolor As Integer
        Dim NF As Double
        Dim dF As Double = 0.1
        Dim X1w, X2w, Y1w, Y2w As Double
        Dim dwu As Boolean 'determines wether we shift field points up or down to represent the variation of the results
        Dim ipwPosF, iNoPosFS, ifnegativeS, ifpositiveS As Integer
        Dim xpposS(), ypposF(), FsposS() As Double
        Dim xpnegF(), ypnegF(), FSnegS() As Double
        Dim ntopF, NbotF As Integer
        Dim LnMax, LinMax As Double 'maximum possible beam lenghts
        Dim mCmax, Cmaxi, Cstartj As Double
        Dim Ncolor2 As Integer
        Dim Y2s(), Ys(), Xs() As Double
        Dim Cmini, Cmaxj As Double

        ' FIND LIMITS OF CONTOUR INTERVALS=======================================================================
        Dim Color As System.Drawing.Color
        Dim Myc As System.Drawing.Color

        Dim dF1 As Double = myW.L / myW.Nd ' shade width
        Dim dx As Double = dF1
        NF = 10
        ' Despite the names, FSmini starts very low and collects the largest FSrot, while FSmaxi
        ' starts very high and collects the smallest. Only points with FSrotExists count.
        FSmini = -10000000000
        FSmaxi = 10000000000
        For i = 0 To Pw.GetUpperBound(0)
            For k = 0 To Pw.GetUpperBound(1)
                If Pw(i, k).FSrotExists Then
                    If Pw(i, k).FSrot > FSmini Then FSmini = Pw(i, k).FSrot
                    If Pw(i, k).FSrot < FSmaxi Then FSmaxi = Pw(i, k).FSrot
                End If
            Next k
        Next

        ' The band width is a sixth of the value range, capped at 0.1, with 0.1 used when all
        ' values are equal. A range of 0.83 to 2.4 gives min(0.1, 0.26) = 0.1.
        dF = System.Math.Min(0.1, (FSmini - FSmaxi) / 6)
        If dF = 0 Then dF = 0.1

        ' Both limits are snapped to multiples of dF and widened by one band. The lower limit is
        ' then capped at no more than 1.0 and the upper limit raised to at least 1.5. For
        ' 0.83..2.4 the limits become 0.7 and 2.5.
        FSmaxi = Int(FSmaxi / dF) * dF - dF
        FSmini = Int(FSmini / dF) * dF + dF
        FSmaxi = System.Math.Min(FSmaxi, 1.0)
        FSmini = Math.Max(FSmini, 1.5)
        ncolor = 0
        ' The loop counts bands from the lower to the upper limit. For 0.7..2.5 in steps of 0.1
        ' this is about 19, since the floating-point steps can lose the last one.
        For Cmini = FSmaxi To FSmini Step +dF
            ncolor += 1
        Next
        ' NF is the shade step per band. It shrinks so that (ncolor + 1) steps fit in 255: 19
        ' bands give 200 and keep NF = 10, while 30 bands give 310 and set NF ≈ 8.2.
        If NF * (ncolor + 1) > 255.0 Then NF = 255.0 / (ncolor + 1)

        ' FIND Left and Right bounds of Contour interval, as a function of the ith line
        '===================================================================================================================
        Dim m1(3) As Integer
        Dim m2(3) As Integer



        Dim CijMin, Cij As Double

        CijMin = 5.0
        Cij = 1.0
        For i2 = 0 To Pw.GetUpperBound(1) - 1
            For i1 = 0 To Pw.GetUpperBound(0) - 1
                If Pw(i1, i2).FSrotExists Then
                    CijMin = System.Math.Min(CijMin, Pw(i1, i2).FSrot)
                    Cij = System.Math.Max(Cij, Pw(i1, i2).FSrot)
                End If
            Next
        Next
        If Cij < CijMin Then
            Cij = CijMin + 1.0
        ElseIf Cij = CijMin Then
            Cij = CijMin + 1.0
        End If
        Cij = System.Math.Max(Cij, 1.5)
        CijMin = System.Math.Min(CijMin, 1.0)

        Dim xh(), yh(), VALyx() As Double 'SPT or FS
        Const TotEdges As Integer = 4 'number of edges per grid
        Dim me1, me2 As Double
        Dim pi1, pi2 As Double 'interval point

        ' Cells are indexed by their lower-left grid point, so both loops stop one short of the
        ' last row and column.
        For i2 = 0 To Pw.GetUpperBound(1) - 1
            For i1 = 0 To Pw.GetUpperBound(0) - 1
                Nci = -1 ' Contour Counter, starts from 0 count
                ' Corners are listed around the cell in order: (i1,i2), (i1,i2+1), (i1+1,i2+1),
                ' (i1+1,i2). This keeps the polygon built from them non-crossing.
                m1(0) = i1 : m2(0) = i2
                m1(1) = i1 : m2(1) = i2 + 1
                m1(2) = i1 + 1 : m2(2) = i2 + 1
                m1(3) = i1 + 1 : m2(3) = i2
                For kr = 0 To TotEdges - 1 Step 1
                    If Pw(m1(kr), m2(kr)).FSrotExists Then
                        Nci += 1
                        ' ReDim Preserve resizes to exactly Nci + 1 entries, so entries left from
                        ' a previous cell are dropped.
                        ReDim Preserve xh(Nci)
                        ReDim Preserve yh(Nci)
                        ReDim Preserve VALyx(Nci)
                        xh(Nci) = Pw(m1(kr), m2(kr)).X
                        yh(Nci) = Pw(m1(kr), m2(kr)).Y
                        VALyx(Nci) = Pw(m1(kr), m2(kr)).FSrot
                    End If
                Next kr

                ' A polygon needs at least three corners with FSrot, so cells with fewer are not
                ' shaded.
                If Nci >= 2 Then
                    ' Bands run from j = 0 to ncolor inclusive. Each band's shade argument falls
                    ' as j rises: with NF = 10, j = 0 gives 245/255 and j = 18 gives 65/255.
                    For j = 0 To ncolor
                        Cmini = FSmaxi + j * dF 'contour line value
                        Cmaxj = Cmini + dF
                        Ncolor2 = CInt(255 - ((1 + j) * NF))
                        Color = interpolatedColor(Ncolor2 / 255)

                        ' The cell's corner lists and the band limits [Cmini, Cmini + dF] are
                        ' handed to MODwater.Draw_GridShade, once per band.
                        Call MODwater.Draw_GridShade(g, Cmini, Cmaxj, xh, yh, VALyx, Xo, Yo, MyG, Color)
                    Next
                End If
            Next i1
        Next i2

    End Sub



    ''' <summary>
    ''' Clips one cell polygon to the band between IV1 and IV2. Each edge, including the closing
    ''' edge from the last corner to corner 0, adds either 0 or 2 points to xs and Ys. The resulting
    ''' polygon is then filled with MyColor.
    ''' </summary>
    Public Sub Draw_GridShadeFS(ByRef g As Graphics, ByRef IV1 As Double, ByRef IV2 As Double, ByRef xp() As Double, ByRef yp() As Double, ByRef Val() As Double, ByVal Xo As Integer, ByVal yo As Integer, ByRef MyG As GraphSetting, ByRef MyColor As System.Drawing.Color)
        ' ############################################################################################################################
        ' given a grid with 4 corner points  with coordinates (xp,yp) and pressure head values Val
        ' creates a polygon that includes boundaries of Iv1<Val<IV2 pressure head bounderies.
        ' if none of the boundary conditions are satisfied, the grid points are eliminated and
        '     the grid is not plotted - no contour line equipotential pass through this grid
        ' ############################################################################################################################
        Dim i1, i2, N, i, k, istart, n2, i1m_1, i1p_1, e1, e2, ipositiveStart, ipositiveEnd As Integer
        Dim FSmini, FSmaxi, d2pF, d1pF, p3pF As Double
        Dim Ni, NF, Nci, dcolor, ncontour, ncolor As Integer
        Dim dF As Double
        Dim xpos, ypos As Double
        Dim vi, v2, v1, Vstart, Vend As Double
        Dim dwu As Boolean 'determines wether we shift field points up or down to represent the variation of the results
        Dim ipwPos, iNoPosF, ifnegative, ifpositive As Integer
        Dim xpnegF(), ypnegF(), FSnegS() As Double
        Dim xpposS(), ypposF(), FsposS() As Double
        Dim ntop, Nbot As Integer
        Dim LnMax, LinMax As Double 'maximum possible beam lenghts
        Dim mCmax, Cmaxi, Cstart As Double
        Dim Ncolor2 As Integer
        Dim xs(), Ys() As Double
        Dim mxs() As Integer
        Dim ptr(), pti() As Double
        Dim yupper(), ylower() As Double

        Dim LTLeft, LTRight As Double
        Dim id2, id1 As Integer
        Dim kn, NSort, ip As Integer
        Dim kpr, kpl As Integer
        Dim Npr, Npl, Nmax, N1u As Integer
        Dim epri, epli, unused As Double
        Dim i22, i11 As Integer

        Dim k1, k2 As Integer
        N = xp.GetUpperBound(0)
        k1 = 0

        ' FSl and FSu order the limits. They are used only in the test for both endpoints lying
        ' inside the band.
        Dim FSl As Double = System.Math.Min(IV1, IV2)
        Dim FSu As Double = Math.Max(IV1, IV2)
        i1 = -1
        Vstart = Val(0)
        Vend = Val(1)

        ' There are N + 1 edges and each adds at most two points, so 2N + 2 slots (indices
        ' 0..2N+1) always suffice. i1 is the last filled index and starts at −1.
        ReDim xs(N * 2 + 1)
        ReDim Ys(N * 2 + 1)
        ReDim ylower(N * 2 + 1)

        For i = 0 To xp.GetUpperBound(0) - 1
            n2 = i + 1
            Ni = n2

            vi = Val(i)
            v2 = Val(Ni)

            ' An edge lying wholly below or wholly above the band adds nothing.
            If vi < IV1 And v2 < IV1 Then
                Continue For
            End If
            If vi > IV2 And v2 > IV2 Then
                Continue For
            End If

            ' An edge wholly inside the band contributes both endpoints.
            If vi >= FSl And vi <= FSu And v2 >= FSl And v2 <= FSu Then

                xs(i1 + 1) = xp(i)
                Ys(i1 + 1) = yp(i)
                xs(i1 + 2) = xp(Ni)
                Ys(i1 + 2) = yp(Ni)
                i1 = i1 + 2

            ElseIf vi <= IV1 And v2 >= IV1 And v2 <= IV2 Then

                ' An edge rising into the band contributes its IV1 crossing, which is passed the
                ' next free slot as its target, followed by its end corner.
                xpos = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 1), Ys(i1 + 1))
                xs(i1 + 2) = xp(Ni)
                Ys(i1 + 2) = yp(Ni)
                i1 = i1 + 2

            ElseIf vi <= IV1 And v2 >= IV2 Then

                ' An edge crossing the whole band upward contributes two crossings, IV1 first and
                ' then IV2, keeping the walk order.
                xpos = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 1), Ys(i1 + 1))
                ypos = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 2), Ys(i1 + 2))
                i1 = i1 + 2

            ElseIf vi > IV2 And v2 <= IV1 Then

                ' An edge crossing the whole band downward contributes its IV2 crossing and then
                ' its IV1 crossing.
                xpos = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 1), Ys(i1 + 1))
                ypos = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 2), Ys(i1 + 2))
                i1 = i1 + 2

            ElseIf vi >= IV1 And vi <= IV2 And v2 < IV1 Then
                ' An edge leaving the band downward contributes its start corner and its IV1
                ' crossing.
                xs(i1 + 1) = xp(i)
                Ys(i1 + 1) = yp(i)
                ypos = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 2), Ys(i1 + 2))
                i1 = i1 + 2

            ElseIf vi >= IV1 And vi <= IV2 And v2 > IV2 Then
                ' An edge leaving the band upward contributes its start corner and its IV2
                ' crossing.
                xs(i1 + 1) = xp(i)
                Ys(i1 + 1) = yp(i)
                ypos = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 2), Ys(i1 + 2))
                i1 = i1 + 2

            ElseIf vi > IV2 And v2 >= IV1 And v2 <= IV2 Then

                ' An edge entering the band from above contributes its IV2 crossing and then its
                ' end corner.
                xpos = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(Ni), yp(Ni), Val(Ni), xs(i1 + 1), Ys(i1 + 1))
                xs(i1 + 2) = xp(Ni)
                Ys(i1 + 2) = yp(Ni)
                i1 = i1 + 2

            End If

        Next i

        'close polygon
        Ni = xp.GetUpperBound(0)
        ' The closing edge runs from the last corner back to corner 0 and follows the same cases.
        n2 = 0
        vi = Val(Ni)
        v2 = Val(n2)

        ' For this edge, an endpoint equal to a limit counts as outside when both endpoints sit at
        ' or beyond the same limit.
        If vi <= IV1 And v2 <= IV1 Then

        ElseIf vi >= IV2 And v2 >= IV2 Then

        ElseIf vi >= FSl And vi <= FSu And v2 >= FSl And v2 <= FSu Then

            xs(i1 + 1) = xp(Ni)
            Ys(i1 + 1) = yp(Ni)
            xs(i1 + 2) = xp(n2)
            Ys(i1 + 2) = yp(n2)
            i1 = i1 + 2

        ElseIf vi <= IV1 And v2 >= IV1 And v2 <= IV2 Then

            xpos = Find_InterValPoint(IV1, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 1), Ys(i1 + 1))
            xs(i1 + 2) = xp(n2)
            Ys(i1 + 2) = yp(n2)
            i1 = i1 + 2

        ElseIf vi <= IV1 And v2 >= IV2 Then

            xpos = Find_InterValPoint(IV1, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 1), Ys(i1 + 1))
            ypos = Find_InterValPoint(IV2, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 2), Ys(i1 + 2))
            i1 = i1 + 2

        ElseIf vi > IV2 And v2 <= IV1 Then

            xpos = Find_InterValPoint(IV2, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 1), Ys(i1 + 1))
            ypos = Find_InterValPoint(IV1, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 2), Ys(i1 + 2))
            i1 = i1 + 2

        ElseIf vi >= IV1 And vi <= IV2 And v2 < IV1 Then
            xs(i1 + 1) = xp(Ni)
            Ys(i1 + 1) = yp(Ni)
            ypos = Find_InterValPoint(IV1, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 2), Ys(i1 + 2))
            i1 = i1 + 2

        ElseIf vi >= IV1 And vi <= IV2 And v2 > IV2 Then
            xs(i1 + 1) = xp(Ni)
            Ys(i1 + 1) = yp(Ni)
            ypos = Find_InterValPoint(IV2, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 2), Ys(i1 + 2))
            i1 = i1 + 2

        ElseIf vi > IV2 And v2 >= IV1 And v2 <= IV2 Then

            xpos = Find_InterValPoint(IV2, xp(Ni), yp(Ni), Val(Ni), xp(n2), yp(n2), Val(n2), xs(i1 + 1), Ys(i1 + 1))
            xs(i1 + 2) = xp(n2)
            Ys(i1 + 2) = yp(n2)
            i1 = i1 + 2

        End If


        ' With fewer than two points there is no area to fill.
        If i1 <= 0 Then Exit Sub 'If PMAX is below the lower shadeing limit of PW, no need to draw

        Dim Mypenx As New Pen(Color.Orange)
        Mypenx.Width = 1
        Dim x1L, x2L, y1L, y2L As Double
        Dim dwx, dwy, dxp, dyp As Double
        Dim x, y, x3, y3 As Integer


        dxp = MyG.ScaleX
        dyp = MyG.ScaleY


        Dim xp_Xmin, yp_Ymin As Double

        ' When an axis is reversed, the origin moves to that axis's maximum and the sign flips.
        ' For example, Xmax = 100, x = 90 and ScaleX = 2 give Xo + (−10)(−1)(2) = Xo + 20.
        If MyG.ReverseX = False Then
            dwx = 1
            xp_Xmin = MyG.Xmin
        Else
            dwx = -1
            xp_Xmin = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            dwy = 1
            yp_Ymin = MyG.Ymin
        Else
            dwy = -1
            yp_Ymin = MyG.Ymax
        End If


        Dim MyGPSolid As New GraphicsPath
        Dim s As New SolidBrush(MyColor)

        Mypenx.Color = Color.Pink

        If i1 >= 1 Then
            ' The path is built as a chain of lines from point 0 through point i1. Pixel y is
            ' always measured down from MyG.Ymax.
            x3 = Xo + (xs(0) - xp_Xmin) * dwx * dxp
            y3 = yo + (MyG.Ymax - Ys(0)) * dyp
            For i = 1 To i1
                x = Xo + (xs(i) - xp_Xmin) * dwx * dxp
                y = yo + (MyG.Ymax - Ys(i)) * dyp
                MyGPSolid.AddLine(x3, y3, x, y)
                x3 = x
                y3 = y
            Next i
            ' This closing line from the last point back to point 0 makes the path a closed
            ' polygon for FillPath.
            x3 = Xo + (xs(i1) - xp_Xmin) * dwx * dxp
            y3 = yo + (MyG.Ymax - Ys(i1)) * dyp
            x = Xo + (xs(0) - xp_Xmin) * dwx * dxp
            y = yo + (MyG.Ymax - Ys(0)) * dyp
            MyGPSolid.AddLine(x3, y3, x, y)
            g.FillPath(s, MyGPSolid)

        End If
        Mypenx.Dispose()
        MyGPSolid.Dispose()
        s.Dispose()


    End Sub

    Public Sub Draw_SlopeFSGrid(ByRef g As Graphics, ByRef Pw(,) As SlopePoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer)
        ' ############################################################################################################################################
        ' draws a rectantuar grid of lines (horizontal and vertical) of Pw() grid points and
        ' displays the factor of saety and shear strength distribution
        ' ############################################################################################################################################

        Dim i, j, N, M, k As Integer
        Dim x1, y1, x2, y2 As Integer
        Dim MyArrow As Integer = 8
        Dim Mypen As New Pen(Color.OrangeRed)
        Dim Offset, StartPoint, EndPoint, CircleRadius As Integer
        Offset = 20
        StartPoint = 8
        Dim Mystb As New SolidBrush(Color.Black)


        Dim Xscale As Double = MyG.ScaleX
        Dim Yscale As Double = MyG.ScaleY
        Dim dwx As Integer
        Dim dwy As Integer

        Dim x0 As Double
        Dim y0 As Double

        Dim myf As Font
        myf = New Font("Arial", 6, FontStyle.Regular)

        k = 0


        If MyG.ReverseX = False Then
            dwx = 1
            x0 = MyG.Xmin
        Else
            dwx = -1
            x0 = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            dwy = 1
            y0 = MyG.Ymin
        Else
            dwy = -1
            y0 = MyG.Ymax
        End If

        Mypen.Width = 1

        Dim Xr, X1l, X2l, y1ri, Y2ri As Double
        Dim Xmax As Integer = Pw.GetUpperBound(0)
        Dim Ymax As Integer = Pw.GetUpperBound(1)
        'determine grid line density-----------------------------------------------------------
        If Xmax > 0 Then
            ' The pixel spacing of the first two columns decides the density. Columns 1.2 apart at
            ' ScaleX = 10 are 12 px apart, which is 15 or less, so only the four corner values are
            ' labelled.
            Xr = Abs((Pw(0, 0).X - Pw(1, 0).X) * Xscale) 'pixels
            If Xr <= 15 Then ' if grid lines are too dense - not all are plotted
                ' plot FS min values at extreme grid points
                N = 0
                M = 0
                ' Each corner label is offset away from the grid, to the left for the left column
                ' and to the right for the right column. Labels are printed whether or not
                ' FSrotExists is set.
                x1 = Xo + (Pw(N, M).X - x0) * dwx * Xscale
                y1 = Yo + (MyG.Ymax - Pw(N, M).Y) * Yscale
                Dim x, y As Single
                x = x1 - 20
                y = y1 - 10
                g.DrawString(CStr(Math.Round(Pw(N, M).FSrot, 2)), myf, Mystb, x, y)

                N = Xmax
                M = 0
                x1 = Xo + (Pw(N, M).X - x0) * dwx * Xscale
                y1 = Yo + (MyG.Ymax - Pw(N, M).Y) * Yscale
                x = x1 + 15
                y = y1 - 10
                g.DrawString(CStr(Math.Round(Pw(N, M).FSrot, 2)), myf, Mystb, x, y)

                N = Xmax
                M = Ymax
                x1 = Xo + (Pw(N, M).X - x0) * dwx * Xscale
                y1 = Yo + (MyG.Ymax - Pw(N, M).Y) * Yscale
                x = x1 + 15
                y = y1 + 10
                g.DrawString(CStr(Math.Round(Pw(N, M).FSrot, 2)), myf, Mystb, x, y)

                N = 0
                M = Ymax
                x1 = Xo + (Pw(N, M).X - x0) * dwx * Xscale
                y1 = Yo + (MyG.Ymax - Pw(N, M).Y) * Yscale
                x = x1 - 25
                y = y1 - 10
                g.DrawString(CStr(Math.Round(Pw(N, M).FSrot, 2)), myf, Mystb, x, y)
                Mypen.Dispose()
                Mystb.Dispose()
                myf.Dispose()
                ' Resources are disposed here because this path returns early.
                Exit Sub

            End If
        End If
        'PLOT ALL FS VALUES IN GRID---------------------------------------------
        For N = 0 To Pw.GetUpperBound(0)
            For M = 0 To Pw.GetUpperBound(1)
                ' With one column (Xmax = 0) the density test is skipped and every point is
                ' plotted.
                x1 = Xo + (Pw(N, M).X - x0) * dwx * Xscale
                y1 = Yo + (MyG.Ymax - Pw(N, M).Y) * Yscale
                If Pw(N, M).FSrotExists Then
                    Mypen.Color = Color.Red
                Else
                    Mypen.Color = Color.Gray
                End If


                ' Each point is marked with a 4 px cross, red where FSrotExists is set and gray
                ' otherwise.
                g.DrawLine(Mypen, x1 - 2, y1 - 2, x1 + 2, y1 + 2)
                g.DrawLine(Mypen, x1 - 2, y1 + 2, x1 + 2, y1 - 2)
                If Pw(N, M).FSrotExists Then
                    Dim x, y As Single
                    x = x1 + 2
                    y = y1 + 2
                    ' Only points with FSrotExists get a value label, rounded to two decimals and
                    ' placed just below and to the right of the cross.
                    g.DrawString(CStr(Math.Round(Pw(N, M).FSrot, 2)), myf, Mystb, x, y)
                Else
                    Mypen.Color = Color.Gray
                End If
            Next M
        Next N
        Mypen.Dispose()
        Mystb.Dispose()
        myf.Dispose()


    End Sub


    ''' <summary>
    ''' Draws a vertical side line for each slice and up to four labelled leaders per slice, from
    ''' S.Wn, S.Nr, S.UbF and S.Tr. All leaders share one pixels-per-unit factor. Nothing is drawn
    ''' unless MyG.ReverseY is True.
    ''' </summary>
    Sub Draw_SlipSlices(ByRef g As Graphics, ByRef S As SlopeSurface, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double)

        ' ##############################################################################################
        '        Draw_SlipSlices(ByRef g As Graphics, ByRef S As SlopeSurface, ByRef MyG As GraphSetting, Xo, Yo)
        '   Draws the slip surface and displays slices and slice forces
        ' ##############################################################################################
        Dim Myp As New Pen(Color.Black)
        Myp.Width = 2
        Dim i, N As Integer
        Dim ytLi1, ytRi1 As Integer

        N = S.xs.GetUpperBound(0)
        Dim x1, x2, y1, y2 As Integer
        Dim x, y As Integer
        Dim MyF As New Font("Arial", 7, FontStyle.Regular)
        Dim Mysb As New SolidBrush(Color.Black)
        Dim Mystb As New SolidBrush(Color.Black)
        Dim Fx0, FxED, Fy0, FyED, ForceConst As Double
        Dim Xscale As Double = MyG.ScaleX
        Dim Yscale As Double = MyG.ScaleY
        ForceConst = 0.25
        Dim Lmin As Double
        Dim Value As String
        ' draw Failure surface
        Dim W1tpL, Wfl, SIGNk, Mk As Integer
        Dim ThW, Tpl, dxpl, dypl As Double
        ' Lmin starts at 100. For each slice it is cut to |0.75·Ln/Tr| and, where Wn > 0 and the
        ' heights differ, to |0.5·(ytL − ys)/Wn|. This keeps every Tr leader within three quarters
        ' of Ln and every Wn leader within half the slice's left height. For example, Ln = 2, Tr =
        ' 10 give 0.15, and a height of 4 with Wn = 50 gives 0.04.
        Lmin = 100
        For i = 0 To N - 1

            If S.Tr(i) <> 0 Then
                Lmin = System.Math.Min(Lmin, Abs(0.75 * S.Ln(i) / S.Tr(i)))
            End If
            If S.Wn(i) > 0 Then
                If S.ytL(i) <> S.ys(i) Then
                    Lmin = System.Math.Min(Lmin, Abs(0.5 * (S.ytL(i) - S.ys(i)) / S.Wn(i)))
                End If
            End If
        Next i
        ' The factor is in pixels per unit. With Lmin = 0.04 and ScaleY = 10 it is 0.4, so Wn = 50
        ' draws 20 px, half of a 40 px height.
        ForceConst = Lmin * Yscale
        Dim x3, y3, x4, y4 As Integer
        If MyG.ReverseY = True Then
            ' SIGNk records whether the surface falls from the first station to the second. It is
            ' used below to flip the Tr leader by PI.
            If S.ys(1) < S.ys(0) Then
                SIGNk = -1.0
            Else
                SIGNk = 1.0
            End If

            For i = 0 To N - 1

                ' These are the pixel ordinates of the slice's left top, left base, right top and
                ' right base. y4 is the base midpoint.
                ytLi1 = Yo + (MyG.Ymax - S.ytL(i)) * Yscale
                y1 = Yo + (MyG.Ymax - S.ys(i)) * Yscale
                ytRi1 = Yo + (MyG.Ymax - S.ytR(i)) * Yscale
                y2 = Yo + (MyG.Ymax - S.ys(i + 1)) * Yscale
                y4 = Yo + (MyG.Ymax - 0.5 * (S.ys(i) + S.ys(i + 1))) * Yscale
                x1 = Xo + (S.xs(i) - MyG.Xmin) * Xscale
                x2 = Xo + (S.xs(i + 1) - MyG.Xmin) * Xscale

                ' Only the left side of each slice is drawn, from the base up to ytL.
                g.DrawLine(Myp, x1, y1, x1, ytLi1)
                Wfl = 0.5 * (x1 + x2)
                ' y3 is the mean of the four corner ordinates and Wfl is the mid x, so the Wn
                ' leader starts near the slice centre.
                y3 = Yo + (MyG.Ymax - 0.25 * (S.ytL(i) + S.ys(i) + S.ys(i + 1) + S.ytR(i))) * Yscale

                ' W
                Try
                    ' y is an Integer, so leader lengths round to whole pixels. Each leader sits
                    ' in its own Try, so an error on one leader does not stop the others or the
                    ' remaining slices.
                    y = ForceConst * S.Wn(i)
                    Value = CStr(Math.Round(S.Wn(i), 1))
                    DrawLeader(g, Wfl, y3, y, PI / 2, 5, 0, Value, Pens.Red, MyFontSmall)
                Catch ex As Exception

                End Try

                'N
                Try
                    y = ForceConst * S.Nr(i)
                    Value = CStr(Math.Round(S.Nr(i), 1))
                    ' The S.Nr leader is drawn at an(i) − PI/2 from the base midpoint.
                    ThW = S.an(i) - PI / 2
                    DrawLeader(g, Wfl, y4, y, ThW, 5, 0, Value, Pens.Red, MyFontSmall)
                    ' The S.Nr leader length is kept in W1tpL and passed to the S.UbF leader drawn
                    ' next.
                    W1tpL = y

                Catch ex As Exception

                End Try

                'Pw
                Try
                    ' The S.UbF leader reuses the angle set for S.Nr and is shifted 2 px right. A
                    ' value under half a pixel rounds to 0 and is skipped.
                    y = ForceConst * S.UbF(i)
                    If y <> 0 Then
                        Value = CStr(Math.Round(S.UbF(i), 1))
                        DrawLeader(g, Wfl + 2, y4, y, ThW, 5, W1tpL, Value, Pens.Blue, MyFontSmall)
                    End If
                Catch ex As Exception

                End Try

                'tL
                Try
                    ' The S.Tr leader is also skipped when it rounds to 0 px.
                    y = ForceConst * S.Tr(i)

                    If y <> 0 Then
                        ThW = S.an(i)
                        ' When the surface falls from its first station, the angle is turned by PI
                        ' so the leader points the other way.
                        If SIGNk = -1 Then
                            ThW += PI
                        End If

                        Value = CStr(Math.Round(S.Tr(i), 1))
                        ' The start point is shifted by half the leader along its angle, plus 5 px
                        ' down, so the leader is roughly centred on the base midpoint.
                        Fx0 = y * 0.5 * Cos(ThW)
                        FxED = y * 0.5 * Sin(ThW) + 5
                        DrawLeader(g, Wfl + Fx0, y4 + FxED, y, ThW, 5, 0, Value, Pens.Black, MyFontSmall)
                    End If
                Catch ex As Exception

                End Try

            Next i

        End If

        Myp.Dispose()
        MyF.Dispose()
        Mysb.Dispose()
        Mystb.Dispose()

    End Sub

#End Region


End Module
