Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module MOD_NewDrawingFunctions

    Partial Public Class DetectionPath

        Public Sub GenerateFromSlopeGrid(ByRef g As Drawing.Graphics, ByRef SL As SlopeSearch, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS As DesignSection, ByRef Windex As Integer)

            Dim X(3) As Double
            Dim Y(3) As Double
            Dim Xx(3) As Integer
            Dim Yy(3) As Integer
            Dim x11, z11, x12, z12, DZ, DX As Double
            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY

            ' A fresh path replaces the previous outline, so repeated calls do not pile up
            ' figures.
            SL.DetectPath.GRP = New System.Drawing.Drawing2D.GraphicsPath  'initiates path

            'Find the X and Y coordinates of the corners of the slope rectangle grid 

            If SL.UseExactCoordinates = False Then             'Slope coordinates are relative to the wall

                'Top of grid
                x11 = DS.MyWall(Windex).X + SL.xL
                x12 = DS.MyWall(Windex).X + SL.xR
                z11 = DS.MyWall(Windex).Top + SL.yT
                z12 = DS.MyWall(Windex).Top + SL.yB

                Dim Alpha As Double = Mod_Math.FindAnglefromX(x12, z12, x11, z11) 'Angle of line joining 2 corners of the top right slope grid.
                ' With Rotation = 0, the sine and cosine below reduce to DX = l*cos and DZ = l*sin
                ' of the angle returned above.
                Alpha = Alpha - 3 / 2 * Math.PI + SL.Rotation * Math.PI / 180      'Angle of top and bottom line of the grid.
                Dim l As Double = Math.Sqrt((x12 - x11) ^ 2 + (z12 - z11) ^ 2)     'length of line joining top corners

                DX = l * Math.Sin(Alpha)      'DX of rectangle  = length of top * sin(alpha)
                DZ = -l * Math.Cos(Alpha)     'DZ of rectangle  = length of top * cos(alpha)

            Else                                                        'Rectangle coordinates are exact coordiantes
                x11 = SL.Xc
                x12 = x11 + SL.DXX
                z11 = SL.Yc
                z12 = z11 + SL.DZZ
                DZ = z12 - z11
                DX = x12 - x11
            End If

            X(0) = x11                         'Top left corner
            Y(0) = z11
            X(1) = x11 + DX                    'Top right corner
            Y(1) = Y(0)
            X(2) = X(1)                        'Bottom right corner
            Y(2) = z11 + DZ
            X(3) = X(0)                        'Bottom left corner
            Y(3) = z11 + DZ

            Dim i As Integer = 0


            If SL.UseUserSurface = True Then   'Actual detection grid is a user surface

            Else

                If SL.UseSingleCenter = False Then     'Rectangle is real, but rotated by the rotation angle

                    Dim angle As Double = -SL.Rotation * Math.PI / 180
                    ' The pivot passed is corner 0, and the angle is the negated rotation in
                    ' radians. The pixel conversion below must come after this call so it uses the
                    ' rotated corners.
                    Mod_Math.Rotate_CoordinatesMult(X, Y, X(0), Y(0), angle)

                    ' Corner 0 is converted before the loop because each pass draws the side from
                    ' corner i-1 to corner i. Model Y is subtracted from Ymax because screen Y
                    ' grows downward.
                    Xx(i) = Xo + (X(i) - MyG.Xmin) * ScaleX  'convert coordinates to pixels 
                    Yy(i) = Yo + (MyG.Ymax - Y(i)) * ScaleY

                    For i = 1 To 3
                        Xx(i) = Xo + (X(i) - MyG.Xmin) * ScaleX
                        Yy(i) = Yo + (MyG.Ymax - Y(i)) * ScaleY
                        SL.DetectPath.GRP.AddLine(Xx(i - 1), Yy(i - 1), Xx(i), Yy(i))   'make up the rectangle
                    Next i

                    ' The loop adds only three sides. Closing the figure adds the fourth side,
                    ' from corner 3 back to corner 0.
                    SL.DetectPath.GRP.CloseAllFigures()

                    Exit Sub
                End If
            End If

            'Otherwise, the Detection Grid is represented as a single center

            Dim k As Integer = 5
            ' These twelve points trace the outline of a plus-shaped cross. Each bar is 3 pixels
            ' wide (±1) and reaches k = 5 pixels from the centre. The centre is corner 0, because
            ' i is still 0 here. A user surface also falls through to this cross.
            Dim Temp(11) As Point

            'Top and vertical zone
            Xx(i) = Xo + (X(i) - MyG.Xmin) * ScaleX    'convert coordinates to pixels
            Yy(i) = Yo + (MyG.Ymax - Y(i)) * ScaleY

            Temp(0).X = Xx(i) - 1   'Cross with k = 5 points -  top left
            Temp(0).Y = Yy(i) - 1
            Temp(1).X = Xx(i) - 1
            Temp(1).Y = Yy(i) - k
            Temp(2).X = Xx(i) + 1
            Temp(2).Y = Temp(1).Y
            'Top and horizontal bar connection
            Temp(3).X = Temp(2).X
            Temp(3).Y = Temp(0).Y
            Temp(4).X = Xx(i) + k
            Temp(4).Y = Temp(3).Y
            'Step(5), Right and horizontal bar connection
            Temp(5).X = Temp(4).X
            Temp(5).Y = Yy(i) + 1
            ' Step(6),right and lower horizontal part of the cross
            Temp(6).X = Temp(2).X
            Temp(6).Y = Temp(5).Y
            Temp(7).X = Temp(2).X
            Temp(7).Y = Yy(i) + k
            Temp(8).X = Temp(0).X
            Temp(8).Y = Temp(7).Y
            Temp(9).X = Temp(0).X
            Temp(9).Y = Yy(i) + 1
            Temp(10).X = Xx(i) - k
            Temp(10).Y = Temp(9).Y
            Temp(11).X = Temp(10).X
            Temp(11).Y = Temp(0).Y
            SL.DetectPath.GRP.AddLines(Temp)

            SL.DetectPath.GRP.CloseAllFigures()    'Form grid
        End Sub

        Public Sub GenerateFromSlopeRadiusLimits(ByRef g As Drawing.Graphics, ByRef SL As SlopeSearch, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS As DesignSection, ByRef Windex As Integer)

            'Used to generate both R_start and R_fin Detection Paths, based on SL.UseRadiiPoints, or SL.UseExactRadius 

            'If UseExact Radius: a straight line from R_start to R_finish


            Dim x1, z1, r1, r2, x, z, dr, z2, x2, x0, z0 As Double   'units: meters

            'Top of grid
            If SL.UseExactCoordinates = False Then      'coordinates are relative coordinates to the wall's coordinates
                x1 = DS.MyWall(Windex).X + SL.xL
                z1 = DS.MyWall(Windex).Top + SL.yT
            Else
                x1 = SL.Xc                                   'radius points are given in absolute form
                z1 = SL.Yc
            End If

            x0 = x1                            'x of center
            z0 = z1                            'center of any circles always at the top corner (note: there can be also 1 center used instead)

            If SL.UseRadiiPoints Then 'done graphically

                ' Both radii are measured from the centre at the top-left corner (x0, z0).
                r1 = Math.Sqrt((SL.RPstart.X - x0) ^ 2 + (SL.RPstart.Y - z0) ^ 2)      'the distance (radius) from the starting point to the first circle
                r2 = Math.Sqrt((SL.RPfinish.X - x0) ^ 2 + (SL.RPfinish.Y - z0) ^ 2)    'distance from 0 to the last circle in meters
                ' A Double division by nR = 0 gives Infinity or NaN here and raises no exception.
                dr = (r2 - r1) / SL.nR                         'increment if radius, (undefined if n = 1)

                x = SL.RPstart.X                   'Start point of the R_start detection path
                z = SL.RPstart.Y

                x2 = SL.RPfinish.X         'End point of the R_finish detection path
                z2 = SL.RPfinish.Y

            ElseIf (Not SL.UseSingleRadius) And (Not SL.UseExactRadius) Then   ' Standard option is done numerically

                Select Case SL.R_StartType

                    Case 0    'Start is from the wall's bottom
                        ' Both start types measure from the wall's X, so the radius includes the
                        ' horizontal distance from the centre to the wall.
                        r1 = Math.Sqrt((x0 - DS.MyWall(Windex).X) ^ 2 + (z0 - (DS.MyWall(Windex).Top - DS.MyWall(Windex).L - SL.Rs_FromBot)) ^ 2)
                        x = DS.MyWall(Windex).X
                        z = DS.MyWall(Windex).Top - DS.MyWall(Windex).L - SL.Rs_FromBot
                    Case 1    'Start is below the excavation level
                        r1 = Math.Sqrt((x0 - DS.MyWall(Windex).X) ^ 2 + (z0 - (DS.MyWall(Windex).EL(DS.MyWall(Windex).iExc(MyN)) - SL.Rs_FromSub)) ^ 2)
                        x = DS.MyWall(Windex).X
                        z = DS.MyWall(Windex).EL(DS.MyWall(Windex).iExc(MyN)) - SL.Rs_FromSub
                End Select

                Select Case SL.R_FinType

                    Case 0                                           'From proj. bottom
                        r2 = Math.Sqrt((x0 - DS.MyWall(Windex).X) ^ 2 + (z0 - DS.ProjectInfo.Bottom) ^ 2)
                        z2 = DS.ProjectInfo.Bottom
                    Case 1    'Offset below the start point
                        ' Adding Rf_StrP to r1 matches the drop in z only when the start point
                        ' lies vertically below the centre.
                        r2 = r1 + SL.Rf_StrP
                        z2 = z - SL.Rf_StrP
                    Case 2    'To a given elevation
                        r2 = Math.Sqrt((x0 - DS.MyWall(Windex).X) ^ 2 + (z0 - SL.Rf_EL) ^ 2)
                        z2 = SL.Rf_EL

                End Select

                dr = (r2 - r1) / SL.nR     ' dr is the increment from 1 circle to the next one until the last circle (undefined if nR = 1), r1 being the radius to the first circel and r2 to the last circel.
                ' No finish type sets x2, so the finish point is vertically below the start point.
                x2 = x                     'end point is vertically below the start point

            ElseIf SL.UseExactRadius Then 'Exact Radii Input

                r1 = SL.R_Start             'Radius of the first circle
                r2 = SL.R_Fin               'radius of the last circle
                x = x1                      'start point is at the top right slope corner (x1,z1)
                z = z1 - r1
                x2 = x1                     'end point is vertically below the center at a distance of r2 (Radius of the last circle)
                z2 = z1 - r2                'Note: z and z2 are the detecting radius grid top (z) and bottom (z2) coordinates.
                dr = (r2 - r1) / SL.nR
            Else                                      'nR = 1, only one circle
                r1 = SL.rSingle
                dr = 0
                x = x1                      'start and end are both at the circle bottom, below the center (x1,z1) at a distance of r1, as drawn by DrawSlopeCircleRegion
                z = z1 - r1
                x2 = x1
                z2 = z1 - r1
            End If

            Dim Colour As Drawing.Pen = New Drawing.Pen(Drawing.Color.DarkGreen, 1)  'pen declararion

            Dim xx As Double = Xo + (x - MyG.Xmin) * MyG.ScaleX              'converts points to screen coordinates which is the output device
            Dim xx2 As Double = Xo + (x2 - MyG.Xmin) * MyG.ScaleX
            Dim zz As Double = Yo + (MyG.Ymax - z) * MyG.ScaleY
            Dim zz2 As Double = Yo + (MyG.Ymax - z2) * MyG.ScaleY

            ' The path is reset here, not created, so DetectPathR.GRP must already exist before
            ' this call.
            SL.DetectPathR.GRP.Reset()

            DrawDimension(g, xx, zz, xx2, zz2, 10, 0, " ", Drawing.Color.DarkGreen, MyFontSmall, SL.DetectPathR.GRP) 'Draws the dimension outline into the path

            Dim pColor As New Pen(Color.LightBlue, 3)
            ' A thin dimension line would almost never contain the mouse point. Widening turns it
            ' into a filled outline about 3 pixels wide that IsVisible can hit.
            SL.DetectPathR.GRP.Widen(pColor)     'Broadens the path 
            SL.DetectPathR.GRP.CloseFigure()
            pColor.Dispose()
            Colour.Dispose()

        End Sub

        Public Sub GenerateFromWaleBeam(ByRef g As Drawing.Graphics, ByRef W As WaleBeam, ByRef WLS() As WaleSection, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal zo As Integer)

            Dim CX, CZ, L, CS As Double
            Dim X(), z() As Double
            Dim i, m, k, nn As Integer
            ' Section sizes are drawn with this scale, which includes ConvDX. Positions use
            ' MyG.ScaleX alone.
            Dim Scalex As Double = MyG.ScaleX * MyI.ConvDX
            Dim UseSingle As Boolean = False
            Dim IsInactive As Boolean = False
            Dim Cclear As Double
            Dim Area As Double
            Dim OffX, OffZ As Double

            W.DetectPath.GRP = New System.Drawing.Drawing2D.GraphicsPath  'initializes graphic path objects
            W.DetectPath.GRP.Reset()

            Dim DrawPath As New System.Drawing.Drawing2D.GraphicsPath     'initializes graphic path objects

            ' nn, Cclear and bf are read from WLS(Index), the Index field of this object. The
            ' section drawn below is read from WLS(W.Index).
            nn = WLS(Index).nBeams
            If Not WLS(Index).UseMultipleBeams Then nn = 1

            Dim dx, dz, bf As Double

            Cclear = WLS(Index).Cclear  'Always measured inside
            Cclear = Cclear * GeneralInfo.ConvDX

            If WLS(Index).Type = 0 Then
                bf = WLS(Index).BM.bf
            End If
            ' bf stays 0 unless the section Type is 0, so the spacing is then Cclear alone.
            bf = bf * GeneralInfo.ConvDX

            If W.IsActive(MyN) = False Then                                 'Sets flag if the beam is not activated.
                IsInactive = True
            End If
            i = W.Index
            CX = Xo + (W.x - MyG.Xmin) * MyG.ScaleX
            CZ = zo + (MyG.Ymax - W.z) * MyG.ScaleY

            ReDim X(nn - 1)  'Single wale set as first wale....
            ReDim z(nn - 1)
            X(0) = W.x
            z(0) = W.z

            L = W.Angle * Math.PI / 180                 'Angle of beam
            ' The slope is corrected for unequal axis scales so the beam lines up on screen. For
            ' example, 45° with ScaleY = 2*ScaleX gives Atan(2), about 63.4°.
            L = Math.Atan(MyG.ScaleY * Math.Tan(L) / MyG.ScaleX)

            ' This is the offset from the set's centre to the centre of its first wale. For
            ' example, nn = 3, bf = 0.3 and Cclear = 0.2 give 2*0.5/2 = 0.5.
            Area = (nn - 1) * (bf + Cclear) / 2                 'Half the width of the wale set

            OffZ = (Area * Math.Cos(L))
            OffX = (Area * Math.Sin(L))

            ' This is the same test as Type = 0.
            If Not (WLS(i).Type <> 0) Then
                If nn > 1 Then                                       'Each subsequent wale is offset from the others by their center to center spacing.
                    dx = (Cclear + bf) * Math.Sin(L)                   ' dX = (Cclear + bf) * Sin (Angle of beam slope)

                    dz = (Cclear + bf) * Math.Cos(L)                   ' dZ = (Cclear + bf) * Cos (Angle of beam slope)

                    X(0) = W.x - OffX                                  'Start coordinate is at (1/2) of the number of wales
                    z(0) = W.z + OffZ
                    For m = 1 To nn - 1
                        X(m) = X(m - 1) + dx
                        z(m) = z(m - 1) - dz
                    Next m
                End If
            End If

            Select Case WLS(i).Type
                Case 0                                          'Wale sections of steel beams and channels
                    ' L is reset here to the beam angle in degrees. This replaces the
                    ' screen-corrected radians, so the section routines get degrees.
                    L = W.Angle
                    If WLS(i).IsChannel Then                   'Assume two for channels
                        WLS(i).BM.IsBeam = False
                        WLS(i).BM.IsChannel = True
                        ' A pair of channels is drawn once at the beam point with spacing CS, the
                        ' unconverted Cclear. The offsets in X() and z() are not used for
                        ' channels.
                        If WLS(i).nBeams = 2 And WLS(i).UseMultipleBeams Then
                            UseSingle = True
                            CS = WLS(i).Cclear
                        End If
                        Call GeneratePath_SteelBeamSection(DrawPath, WLS(i).BM, L, Scalex, CX, CZ, UseSingle, CS)

                        ' Passing True joins the figure to the previous one when possible. This
                        ' keeps the beams as one detectable outline.
                        W.DetectPath.GRP.AddPath(DrawPath, True)

                    Else
                        WLS(i).BM.IsBeam = True                    'Assume single for beams
                        WLS(i).BM.IsChannel = False

                        For k = 0 To nn - 1                       'For each wale (or for the single wale input option)
                            CX = Xo + (X(k) - MyG.Xmin) * MyG.ScaleX   'Convert coordinates
                            CZ = zo + (MyG.Ymax - z(k)) * MyG.ScaleY
                            Call GeneratePath_SteelBeamSection(DrawPath, WLS(i).BM, L, Scalex, CX, CZ, UseSingle, CS)      'Generate the wale section as a graphics path

                            W.DetectPath.GRP.AddPath(DrawPath, True)    'Add to path list of the beams

                        Next k
                    End If
                Case 1                                                              'Slabs, subroids...
                    Dim CL As Double = 0
                    ' Slabs are drawn once at the beam point with CL = 0, whatever nn is.
                    Call GeneratePath_SlabSection(DrawPath, WLS(i).SL, CL, CX, CZ, Scalex)       'Generate the path of the slab wale sections
                    W.DetectPath.GRP.AddPath(DrawPath, True)                                'Add to path list of the slabs

            End Select


        End Sub
        Public Sub GenerateFromMSEwall(ByRef W As MSEwall, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal Xo As Integer, ByVal zo As Integer)


            Dim ii, jj As Integer

            W.DetectPath.GRP = New System.Drawing.Drawing2D.GraphicsPath  'initializes graphic path objects
            W.DetectPath.GRP.Reset()

            Dim DrawPath As New System.Drawing.Drawing2D.GraphicsPath     'initializes graphic path objects

            Select Case W.WallType

                Case 0 'contiguous wall
                    ' A contiguous wall leaves the path empty, so IsDetected always returns False
                    ' for it.
                    Exit Sub

                Case 1, 2 'MSE block wall

                    For ii = 0 To W.MyBlockRows.GetUpperBound(0)
                        For jj = 0 To W.MyBlockRows(ii).Blocks.GetUpperBound(0)
                            Call W.MyBlockRows(ii).Blocks(jj).AddToPath(W.DetectPath.GRP, MyG, Xo, zo, MyG.ScaleX, MyG.ScaleY)

                        Next jj
                        ' Each row of blocks is closed as its own figure. Separate rows are not
                        ' joined by a connecting edge.
                        W.DetectPath.GRP.CloseFigure()

                    Next ii

            End Select

        End Sub

        Public Function IsDetected(ByRef MyX As Integer, ByRef MyY As Integer) As Boolean

            IsDetected = False
            Try
                ' IsVisible tests the filled interior of the path, not only its outline.
                If GRP.IsVisible(MyX, MyY) Then
                    IsDetected = True                                   'True = inside the path
                End If
            Catch ex As Exception
                Dim ErrorNumber As Integer = 1
            End Try

        End Function

        Public Sub Draw(ByRef g As Drawing.Graphics, ByVal MyColor As System.Drawing.Color)

            Dim DP As Drawing.Pen = New Drawing.Pen(MyColor)
            DP.Width = 2

            g.DrawPath(DP, GRP)
            DP.Dispose()

        End Sub

    End Class

End Module
