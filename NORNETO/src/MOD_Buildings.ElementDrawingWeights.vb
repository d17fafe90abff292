' Draws a building as a 2D elevation and computes the self-weight of its walls, beams, columns and
' floors. Draw_Building2D is the entry point: it walks the building's element grids at one level
' and hands each active element to the matching Draw_ routine. Every drawing routine uses the same
' mapping: screen x = Xo + (x − Xmin)·ScaleX and screen y = Zo + (Ymax − elevation)·ScaleY, so
' higher elevations plot higher on screen. The weight functions are independent of the drawing
' code and return 0 whenever the caller passes IsActive as False.
Imports System.Drawing.Drawing2D
Partial Module MOD_Buildings

    Public Sub Draw_Building2D(ByRef MyB As Building, ByRef MyN As Integer, ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Zo As Integer, ByRef Yo As Integer, ByRef nY As Integer, ByRef MyI As ProjectInformation)
        ' An inactive building skips all element drawing and jumps to endstep, where only its
        ' dashed outline and its name are drawn.
        If MyB.IsActive(MyN) = False Then GoTo endstep

        Dim a, c, b, d, e, i As Integer
        ' The upper bound of dimension 0 of Columns sets the loop range; floors, walls and beams
        ' loop to c − 1, one fewer than the columns, since they span between adjacent columns.
        c = MyB.Columns.GetUpperBound(0)

        'first draw walls
        d = Math.Min(nY, nY - 1) : d = Math.Max(d, 0)
        e = MyB.Floors.GetUpperBound(2)
        ' Walls are painted first so that the columns, floors and beams drawn later paint over
        ' them.
        For b = 0 To c - 1
            For a = 0 To e
                ' Only wall slot 0 of each floor cell is checked. Indexing errors are swallowed,
                ' so a bad WallIndex just leaves that wall undrawn.
                If MyB.Floors(b, d, a).HasWall(0, MyN) = True Then
                    Try
                        Draw_BuildingWall(MyB.Walls(MyB.Floors(b, d, a).WallIndex(0)), MyN, g, MyG, MyG.ScaleX, MyG.ScaleY, Xo, Zo, True)
                    Catch ex As Exception

                    End Try

                End If
            Next
        Next

        'draw column
        e = MyB.Columns.GetUpperBound(2)
        For b = 0 To c
            For a = 0 To e
                If MyB.Columns(b, nY, a).IsActive(MyN) = True Then
                    Try
                        ' The column routine receives MyG before g, the reverse of the order the
                        ' other Draw_ routines use.
                        Draw_Column2D(MyB.Columns(b, nY, a), MyN, MyG, g, MyG.ScaleX, MyG.ScaleY, Xo, Zo, True)
                    Catch ex As Exception
                        ' Column failures are the only element failures reported to the user;
                        ' failures for walls, floors, beams and footings are silently ignored.
                        MsgBox(ex.ToString, , "DEEP :ERROR DRAWING COLUMN")
                    End Try
                End If
            Next
        Next
        'draw floor
        e = MyB.Floors.GetUpperBound(2)
        For b = 0 To c - 1
            For a = 0 To e
                Try

                    If MyB.Floors(b, d, a).IsActive(MyN) = True Then Draw_Floor2D(MyB.Floors(b, d, a), MyN, g, MyG, MyG.ScaleX, MyG.ScaleY, Xo, Zo, True)
                Catch ex As Exception

                End Try
            Next
        Next

        For b = 0 To c - 1
            For a = 0 To e
                If MyB.Floors(b, d, a).HasBeam(0, MyN) = True Then
                    Try
                        ' As with walls, only beam slot 0 of each floor cell is drawn.
                        Draw_BuildingBeam2D(MyB.Beams(MyB.Floors(b, d, a).BeamIndex(0)), MyN, g, MyG, MyG.ScaleX, MyG.ScaleY, Xo, Zo, True)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Next
        ' The footing loop draws only footings at level nY. Otherwise a single base slab is drawn
        ' instead of individual footings.
        If MyB.UseBaseSlab = False Then
            c = MyB.Foot.GetUpperBound(0)
            For b = 0 To c
                Try
                    If MyB.Foot(b, nY).IsActive(MyN) = True Then
                        MOD_Footings.Draw_FootingGR(g, MyG.ScaleX, MyG.ScaleY, MyB.Foot(b, nY), MyG, MyN, Xo, Zo, MyI, False, True)
                    End If
                Catch ex As Exception
                End Try
            Next
        Else
            Try
                'draw base area
                c = MyB.Foot.GetUpperBound(0)
                ' The slab spans horizontally between the first and last footing at level nY,
                ' taking whichever x is smaller as its left edge.
                Dim XL As Double = Math.Min(MyB.Foot(0, nY).x, MyB.Foot(c, nY).x)
                Dim XM As Double = Math.Max(MyB.Foot(0, nY).x, MyB.Foot(c, nY).x)
                Dim z As Double = MyB.BaseArea.Z(MyN)

                Dim X1, Y1, H1, W1 As Integer
                X1 = CInt(Xo + (XL - MyG.Xmin) * MyG.ScaleX)
                ' The slab's top is placed one footing thickness above elevation z, and its
                ' thickness comes from Foot(0, 0), not from level nY.
                Y1 = CInt(Zo + (MyG.Ymax - z - MyB.Foot(0, 0).T) * MyG.ScaleY)
                H1 = CInt(MyB.Foot(0, 0).T * MyG.ScaleY)
                W1 = CInt((XM - XL) * MyG.ScaleX)
                g.FillRectangle(Brushes.Gray, X1, Y1, W1, H1)
                g.DrawRectangle(Pens.Black, X1, Y1, W1, H1)

                Dim DLz As Double
                ' The surcharge is scaled so that the load qZ draws at twice the slab's pixel
                ' height; for H1 = 10 and qZ = 5, DLz = 4 pixels per load unit. Floating-point
                ' division by a qZ of 0 gives Infinity or NaN rather than an exception.
                DLz = (2 * H1) / MyB.BaseArea.qZ(MyN)
                UniformSurcharge_Draw(MyN, g, MyB.BaseArea, MyB.Foot(0, nY).y, Xo, Zo, MyG, MyI, DLz, MyFontSmall)
            Catch ex As Exception
            End Try
        End If
        Try
            If MyB.ShowName = True Then Draw_BuildingName2D(MyN, g, MyG, MyG.ScaleX, MyG.ScaleY, MyB, Xo, Zo, True)

        Catch ex As Exception
        End Try

' This label is reached both by the GoTo for inactive buildings and by normal fall-through, so the
' IsActive test is repeated to draw the outline only in the inactive case.
endstep:
        If MyB.IsActive(MyN) = False Then
            Draw_BuildingDeactivated(MyN, MyB, g, MyG, MyG.ScaleX, MyG.ScaleY, Xo, Zo, True)
            Try
                If MyB.ShowName = True Then Draw_BuildingName2D(MyN, g, MyG, MyG.ScaleX, MyG.ScaleY, MyB, Xo, Zo, True)

            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Sub Draw_Column2D(ByRef MyC As BuildingColumn, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef g As Graphics, ByRef SCLx As Double, ByRef SCLz As Double, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DrawWithinLimits As Boolean)
        If MyC.IsActive(MyN) = False Then Exit Sub

        If DrawWithinLimits = True Then
            ' DrawWithinLimits keeps only columns that lie entirely within the vertical range Ymin
            ' to Ymax; a column crossing either limit is skipped completely.
            If MyC.Zt > MyG.Ymax Or MyC.Zb < MyG.Ymin Then Exit Sub
        End If
        Dim MyPen As New Pen(Color.Black)
        With MyPen
            .Width = 1
        End With

        Dim x, y, w, h, w1, h1, z As Integer
        Dim f As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(System.Drawing.Color.LightGray)
        Dim Mylbl As String
        Dim d, dmin As Double
        Dim N As Integer
        ' The drawn width is the diameter 2·r for circular sections and bx otherwise.
        If MyC.SEC.IsCircular = True Then d = 2 * MyC.SEC.r Else d = MyC.SEC.bx


        If DrawWithinLimits = True Then
            If MyC.Zt > MyG.Ymax Or MyC.Zb < MyG.Ymin Then Exit Sub
        End If

        ' The rectangle is centred on Xt. For example, Xt = 5, d = 0.4, Xmin = 0, SCLx = 10 and Xo
        ' = 0 give x = 48 and w = 4.
        x = CInt(Xo + (MyC.Xt - d / 2 - MyG.Xmin) * SCLx)
        z = CInt(Zo + (MyG.Ymax - MyC.Zt) * SCLz)
        w = CInt(d * SCLx)
        ' The rectangle runs from Zt down to Zb, so its height is positive only when Zt ≥ Zb.
        h = CInt((MyC.Zt - MyC.Zb) * SCLz)
        g.FillRectangle(myBrush, x, z, w, h)
        g.DrawRectangle(MyPen, x, z, w, h)
        MyPen.Dispose()
        f.Dispose()
        myBrush.Dispose()


    End Sub


    Public Sub Draw_Floor2D(ByRef MyF As Floor, ByRef MyN As Integer, ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLx As Double, ByRef SCLz As Double, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DrawWithinLimits As Boolean)
        If MyF.IsActive(MyN) = False Then Exit Sub

        If DrawWithinLimits = True Then
            If MyF.Z > MyG.Ymax Or MyF.Z < MyG.Ymin Then Exit Sub
        End If
        Dim MyPen As New Pen(Color.Black)
        With MyPen
            .Width = 1
        End With

        Dim y, z, w, h, y1, z1 As Integer
        Dim f As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(System.Drawing.Color.LightGray)
        Dim Mylbl As String
        Dim d, dmin As Double
        Dim N As Integer

        ' Taking the minimum of X(0) and X(1), and the absolute difference for the width, lets the
        ' floor draw correctly whichever end comes first.
        y = CInt(Xo + (Math.Min(MyF.X(0), MyF.X(1)) - MyG.Xmin) * SCLx)
        z = CInt(Zo + (MyG.Ymax - MyF.Z) * SCLz)
        w = CInt(Math.Abs(MyF.X(1) - MyF.X(0)) * SCLx)
        ' The slab hangs below its elevation Z: the rectangle's top edge is Z and its height is
        ' the thickness T.
        h = CInt(MyF.T * SCLz)
        g.FillRectangle(myBrush, y, z, w, h)
        g.DrawRectangle(MyPen, y, z, w, h)
        MyPen.Dispose()
        f.Dispose()
        myBrush.Dispose()


dendSub:


    End Sub

    Public Sub Draw_BuildingBeam2D(ByRef MyBM As BuildingBeam, ByRef MyN As Integer, ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLx As Double, ByRef SCLz As Double, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DrawWithinLimits As Boolean)
        If MyBM.IsActive(MyN) = False Then Exit Sub

        If DrawWithinLimits = True Then
            ' A beam is skipped if either end lies outside the vertical limits.
            If Math.Max(MyBM.Z1, MyBM.Z2) > MyG.Ymax Or Math.Min(MyBM.Z1, MyBM.Z2) < MyG.Ymin Then Exit Sub
        End If
        Dim MyPen As New Pen(Color.Black)
        With MyPen
            .Width = 1
        End With

        Dim y, z, w, h, y1, z1 As Integer
        Dim f As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(System.Drawing.Color.LightGray)
        Dim Mylbl As String
        Dim d, dmin As Double
        Dim N As Integer

        y = CInt(Xo + (Math.Min(MyBM.X2, MyBM.X1) - MyG.Xmin) * SCLx)
        ' Only Z1 sets the drawn top, so a sloped beam is drawn as a horizontal band of depth
        ' SEC.by starting at Z1.
        z = CInt(Zo + (MyG.Ymax - MyBM.Z1) * SCLz)
        w = CInt(Math.Abs(MyBM.X1 - MyBM.X2) * SCLx)
        h = CInt(MyBM.SEC.by * SCLz)
        g.FillRectangle(myBrush, y, z, w, h)
        g.DrawRectangle(MyPen, y, z, w, h)
        MyPen.Dispose()
        f.Dispose()
        myBrush.Dispose()


dendSub:


    End Sub
    Public Sub Draw_BuildingWall(ByRef MyBM As BuildingWall, ByRef MyN As Integer, ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLx As Double, ByRef SCLz As Double, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DrawWithinLimits As Boolean)
        If MyBM.IsActive(MyN) = False Then Exit Sub

        If DrawWithinLimits = True Then
            ' The wall occupies zb up to zb + H, and both ends must lie within the vertical limits
            ' for it to be drawn.
            If MyBM.zb + MyBM.H > MyG.Ymax Or MyBM.zb < MyG.Ymin Then Exit Sub
        End If
        Dim MyPen As New Pen(Color.Black)
        With MyPen
            .Width = 1
        End With

        Dim y, z, w, h, y1, z1 As Integer
        Dim f As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(System.Drawing.Color.LightGray)
        Dim Mylbl As String
        Dim d, dmin As Double
        Dim N As Integer

        y = CInt(Xo + (Math.Min(MyBM.xb1, MyBM.xb2) - MyG.Xmin) * SCLx)
        z = CInt(Zo + (MyG.Ymax - MyBM.zb - MyBM.H) * SCLz)
        w = CInt(Math.Abs(MyBM.xb1 - MyBM.xb2) * SCLx)
        h = CInt(MyBM.H * SCLz)
        ' Walls are filled with their own colour instead of the light grey used for the other
        ' elements.
        myBrush.Color = MyBM.MyColor
        g.FillRectangle(myBrush, y, z, w, h)
        g.DrawRectangle(MyPen, y, z, w, h)
        MyPen.Dispose()
        f.Dispose()
        myBrush.Dispose()


dendSub:


    End Sub


    Public Sub Draw_BuildingName2D(ByRef MyN As Integer, ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLx As Double, ByRef SCLz As Double, ByRef MyB As Building, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DrawWithinLimits As Boolean)
        If DrawWithinLimits = True Then
            If MyB.GradeEL + MyB.H > MyG.Ymax Or MyB.GradeEL + MyB.H < MyG.Ymin Then Exit Sub
        End If
        Dim y, z, w As Integer
        Dim a As New System.Drawing.Font("Arial", 8, FontStyle.Bold)
        Dim myBrush As New SolidBrush(System.Drawing.Color.Red)
        Dim Mylbl As String
        Dim d, dmin As Double
        Dim N As Integer

        ' X0 − Xwidth/2 is the midpoint of the span X0 − Xwidth to X0 that the deactivated outline
        ' uses; the label is later shifted left by half its measured width so it centres there.
        y = CInt(Xo + (MyB.X0 - MyB.Xwidth / 2 - MyG.Xmin) * SCLx)
        ' The label sits 15 pixels above the top of the building at GradeEL + H.
        z = CInt(Zo + (MyG.Ymax - (MyB.GradeEL + MyB.H)) * SCLz - 15)
        ' Red marks an active building and light grey an inactive one.
        If MyB.IsActive(MyN) = False Then myBrush.Color = Color.LightGray
        Mylbl = MyB.Name
        Try
            Dim mySIZF As SizeF = g.MeasureString(Mylbl, a)
            y = CInt(y - (mySIZF.Width / 2))
            g.DrawString(Mylbl, a, myBrush, CInt(y), CInt(z))
        Catch ex As Exception
        End Try
        a.Dispose()
        myBrush.Dispose()
    End Sub
    Public Sub Draw_BuildingDeactivated(ByRef MyN As Integer, ByRef MyB As Building, ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLx As Double, ByRef SCLz As Double, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DrawWithinLimits As Boolean)
        If DrawWithinLimits = True Then
            If MyB.GradeEL + MyB.H > MyG.Ymax Or MyB.GradeEL + MyB.H < MyG.Ymin Then Exit Sub
        End If
        Dim MyPen As New Pen(Color.LightGray)
        With MyPen
            .Width = 1
            .DashStyle = Drawing2D.DashStyle.DashDot
        End With
        Dim y, z, w, h As Integer
        Dim Mylbl As String
        Dim d, dmin As Double
        Dim N As Integer
        ' The outline spans horizontally from X0 − Xwidth to X0 and hangs down from the building
        ' top at GradeEL + H.
        y = CInt(Xo + (MyB.X0 - MyB.Xwidth - MyG.Xmin) * SCLx)
        z = CInt(Zo + (MyG.Ymax - (MyB.GradeEL + MyB.H)) * SCLz)
        w = CInt(MyB.Xwidth * SCLx)
        Dim hf As Double
        ' Height H is counted only when there are floors, and basement height Hb is added only
        ' when there are basements. With neither, h is 0 and the rectangle collapses to a line.
        If MyB.nFloors > 0 Then
            hf = MyB.H * SCLz
        End If
        If MyB.nBasement > 0 Then
            hf = hf + MyB.Hb * SCLz
        End If
        h = CInt(hf)
        g.DrawRectangle(MyPen, y, z, w, h)
        Mylbl = MyB.Name
    End Sub

    Function CALC_BuildingWallWeight(ByRef MyN As Integer, ByRef W As BuildingWall, ByRef IsActive As Boolean) As Double
        If IsActive = False Then Return 0
        Dim V, A As Double
        Dim l As Double
        ' Length is measured in plan only (x and y); wall height is applied separately.
        l = Math.Sqrt((W.xb1 - W.xb2) ^ 2 + (W.yb1 - W.yb2) ^ 2)
        A = l * W.H
        V = A * W.DENS * W.T


        ' The result is weight = plan length × H × T × DENS, reduced by the open percentage. For
        ' example, l = 5, H = 3, T = 0.2 and DENS = 24 give 72, and 25 % open gives 54.
        Return V * (1 - W.PERcentOpen / 100)
    End Function
    Function CALC_BuildingBeamWeight(ByRef MyN As Integer, ByRef B As BuildingBeam, ByRef IsActive As Boolean) As Double
        If IsActive = False Then Return 0
        Dim A, V As Double
        Dim l As Double
        ' Beams use the full 3D distance between their ends, so sloped beams count their true
        ' length.
        l = Math.Sqrt((B.X1 - B.X2) ^ 2 + (B.Y1 - B.Y2) ^ 2 + (B.Z1 - B.Z2) ^ 2)
        V = l * B.SEC.A
        Return V * B.MAT.g
    End Function
    ''' <summary>
    ''' No return type is declared, so the function returns Object holding a Double, or the Integer
    ''' 0 when the column is inactive.
    ''' </summary>
    Function CALC_BuildingColumnWeight(ByRef MyN As Integer, ByRef C As BuildingColumn, ByRef IsActive As Boolean)
        If IsActive = False Then Return 0
        Dim H, V, A As Double
        Dim l As Double
        l = Math.Sqrt((C.Xb - C.Xt) ^ 2 + (C.Yb - C.Yt) ^ 2 + (C.Zb - C.Zt) ^ 2)
        V = l * C.SEC.A
        Return V * C.MAT.g
    End Function
    Function CALC_BuildingFloorWeight(ByRef MyN As Integer, ByRef F As Floor, ByRef WDL As Double, ByRef WLL As Double, ByRef IsActive As Boolean) As Double
        If IsActive = False Then Return 0

        Dim V As Double
        ' Volume is the plan area from Region_Area times the thickness T.
        V = Region_Area(F.X, F.Y, True) * F.T
        ' WDL and WLL are ByRef outputs holding the dead and live parts for index MyN. When the
        ' floor is inactive, the early return leaves them unchanged.
        WDL = V * F.DL(MyN)
        WLL = V * F.LL(MyN)
        Return WDL + WLL

    End Function


End Module
