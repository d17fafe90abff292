' Draws wall, tieback and strut sprites in local pixel coordinates on a Graphics object, using the
' X and Y scales from a GraphSetting. Each sprite routine also fills a DetectionPath with an
' outline and a handle point in those same local pixels. It then hands that path, with the start
' pixel, to Generate_DetectionPathDrawCoordinates. DrawSupport_Sprite picks the routine for a
' support from its Type. The wall routine calls Draw_Reinforcement_SPRITE for every single bar it
' draws.
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports NORNETO.ModMain
Imports System.Convert
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Module MOD_NewDrawingFunctions

    ''' <summary>
    ''' Draws one wall with its top-left at (0,0). W is the wall width times ScaleX, kept at 5 px or
    ''' more, and H is its length times ScaleY, so the wall runs down the sprite. The routine fills
    ''' DP with that rectangle and a handle at the origin. It picks the interior details from
    ''' WallType and UseReinforcement, then passes DP on with the start pixel.
    ''' </summary>
    Public Sub DrawMyWall_Sprite(ByRef g As System.Drawing.Graphics, ByRef MyWW As ModMain.Wall, ByRef MyG As MODgraphs.GraphSetting, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)
        'This routine draws a wall framing plan (no braces etc.) on the graph represented by MyG
        'Drawing is centered at y=0
        Dim MyPen As New Pen(System.Drawing.Color.Black)
        MyPen.Width = 1

        Dim X1, X2, y1, Y2 As Integer
        Dim AuxHatch As Double
        Dim MyFontSmall As New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)
        Dim MyBrushTexted As New SolidBrush(System.Drawing.Color.Black)
        Dim MyBrushFill As New SolidBrush(System.Drawing.Color.Black)
        With MyG
            Dim Xs As Double = MyG.ScaleX 'the scale
            Dim Ys As Double = MyG.ScaleY 'the scale

            ' From here on, a runtime error does not stop the routine; execution goes on with the
            ' next statement, so only the failing detail is left out.
            On Error Resume Next

            With DP
                .ActualX = MyWW.X
                .ActualY = MyWW.Top
            End With

            y1 = 0
            Y2 = MyWW.L * Ys 'Take it Vertical
            X1 = 0
            Dim W, H As Integer
            W = MyWW.W * Xs
            H = MyWW.L * Ys
            W = Max(5, W)
            ' The outline is four corners: (0,0), (0,H), (W,H), (W,0). Every one of the four
            ' entries is overwritten here.
            ReDim Preserve DP.X(3)
            ReDim Preserve DP.Y(3)
            DP.X(0) = 0 : DP.Y(0) = 0
            DP.X(1) = 0 : DP.Y(1) = H
            DP.X(2) = W : DP.Y(2) = H
            DP.X(3) = W : DP.Y(3) = 0
            DP.Handle.X = 0
            DP.Handle.Y = 0

            MyBrushFill.Color = System.Drawing.Color.LightGray
            g.FillRectangle(MyBrushFill, X1, y1, W, H)
            g.DrawRectangle(MyPen, X1, y1, W, H)

            Dim DrawRebar As Boolean = False
            Dim DrawDiaphragm As Boolean = False
            Dim DetailDiaphragm As Boolean = False

            ' Types 0, 2 and 3 draw the central beam, or the detailed diaphragm when
            ' UseReinforcement is set. Type 4 draws the simple diaphragm and type 5 the beam.
            ' Types 1 and 7, and any other value, leave only the gray rectangle.
            Select Case MyWW.WallType
                Case 0
                    'concrete interior wall
                    DrawRebar = True
                    If MyWW.UseReinforcement Then
                        DrawRebar = False
                        DrawDiaphragm = True
                        DetailDiaphragm = True
                    End If
                Case 1
                    'hollow core panels
                Case 2
                    'insulated panels
                    DrawRebar = True
                    If MyWW.UseReinforcement Then
                        DrawRebar = False
                        DrawDiaphragm = True
                        DetailDiaphragm = True
                    End If
                Case 3
                    'slipform panels
                    DrawRebar = True
                    If MyWW.UseReinforcement Then
                        DrawRebar = False
                        DrawDiaphragm = True
                        DetailDiaphragm = True
                    End If
                Case 4
                    'steel panels
                    DrawDiaphragm = True
                    DetailDiaphragm = False
                Case 5
                    'wood sheating
                    DrawRebar = True

                Case 7
                    'soil wall
            End Select

            ' Utmp divides cover, spacing and bar sizes into wall length units. It is 12 for
            ' English units and 1/ConvDX for unit system 2 and above.
            Dim Utmp As Double = 12 'english units
            If GeneralInfo.UnitSystem >= 2 Then Utmp = 1 / GeneralInfo.ConvDX
            If DrawDiaphragm Then
                'horizontal reinforcement
                If Not DetailDiaphragm Then
                    'we need to show individual horizontal rebar and short verticals
                    Draw_Reinforcement_SPRITE(g, MyG, MyWW.Diaphragm(0).RTop(0), 0, 0, MyWW.L, 0, -MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), GeneralInfo.UnitSystem, GeneralInfo)
                    Draw_Reinforcement_SPRITE(g, MyG, MyWW.Diaphragm(0).RBot(0), MyWW.W, MyWW.W, 0, MyWW.L, -MyWW.Diaphragm(0).Cbot(0), MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), GeneralInfo.UnitSystem, GeneralInfo)

                    ' Ties are drawn only when vertical bar area and both spacings are positive.
                    ' Sv sets the step of the loop below.
                    If MyWW.Diaphragm(0).Rv.Ast > 0 And MyWW.Diaphragm(0).Sv > 0 And MyWW.Diaphragm(0).Sh > 0 Then
                        'draw the verticals on top of the previous pic
                        Dim X, y As Double
                        ' X and y are the inner edges of the face bars in wall units: cover minus
                        ' bar diameter. Both scale by Xs, so Y2 holds the far x pixel here, not a
                        ' y value.
                        X = (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / Utmp
                        y = MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / Utmp
                        X1 = X * Xs
                        Y2 = y * Xs

                        Dim MyR As Double
                        MyR = MyWW.Diaphragm(0).Rv.D * Ys / Utmp
                        ' A bar thinner than half a pixel is not drawn, and the jump skips every
                        ' tie.
                        If MyR < 0.5 Then GoTo 1112
                        MyPen.Width = Max(MyR, 1)
                        'there is no ovelap
                        Dim Xa, Xb, DXOK As Double
                        ' Ties start half a spacing from the top and repeat every Sv/Utmp up to
                        ' the wall length. For example, Sv = 12, Utmp = 12 and L = 10 give lines
                        ' at 0.5, 1.5 … 9.5, ten in all. Y1 and y1 are the same variable.
                        Xa = 0.5 * MyWW.Diaphragm(0).Sv / Utmp
                        Xb = MyWW.L
                        DXOK = MyWW.Diaphragm(0).Sv / Utmp
                        For y = Xa To Xb Step DXOK
                            Y1 = y * Ys
                            g.DrawLine(MyPen, X1, Y1, Y2, Y1)
                        Next

1112:
                    End If

                Else
                    'after we find the radius of horizontal bars 
                    'and the vertical distribution we coul draw the ellipsis
                    Draw_Reinforcement_SPRITE(g, MyG, MyWW.Diaphragm(0).RTop(0), 0, 0, MyWW.L, 0, -MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), GeneralInfo.UnitSystem, GeneralInfo)
                    Draw_Reinforcement_SPRITE(g, MyG, MyWW.Diaphragm(0).RTop(0), MyWW.W, MyWW.W, 0, MyWW.L, -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), GeneralInfo.UnitSystem, GeneralInfo)

                    Dim Da, X, y As Double
                    ' In the detailed diaphragm, NRtop bars are treated as evenly spaced around a
                    ' circle of radius Rv centred on mid-width. Each bar is drawn at its
                    ' projection across the width, W/2 - Rv·cos(angle).
                    Da = 2 * PI / MyWW.Diaphragm(0).NRtop(0)

                    Dim Rv As Double
                    X = MyWW.W / 2
                    Rv = MyWW.W / 2 - MyWW.Diaphragm(0).Ctop(0) / Utmp

                    ' The angles 0 and π themselves are left out. For example, NRtop = 8, W = 1,
                    ' Ctop = 2 and Utmp = 12 give Rv ≈ 0.333 and bars at about 0.264, 0.5 and
                    ' 0.736.
                    For AuxHatch = Da To PI - Da Step Da
                        y = X - Rv * Math.Cos(AuxHatch)
                        'there is no overflow because of
                        'generate_wall function
                        Draw_Reinforcement_SPRITE(g, MyG, _
                        MyWW.Diaphragm(0).RTop(0), y, y, MyWW.L, 0, _
                        0, -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), GeneralInfo.UnitSystem, GeneralInfo)
                    Next
                    'vertical
                    If MyWW.Diaphragm(0).IsSpiral Then
                        'no vertical

                        If MyWW.Diaphragm(0).Sv > 0 Then
                            'spiral only in steel panels (sandwich)
                            'we have vertical ellipsis
                            Dim MyR As Double
                            ' In this branch MyPen keeps the 1 px width set at the start, since
                            ' nothing before it here changes the width.
                            MyR = MyWW.Diaphragm(0).Rv.D * Ys / Utmp
                            If MyR < 0.5 Then GoTo 1115
                            X = (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / Utmp
                            y = MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / Utmp
                            X1 = X * Xs
                            X2 = y * Xs
                            'there is overflow ,because of:
                            'screw fir step is 0.5 sv/utmp
                            Dim Step1, Xa, Xb, DXOK As Double
                            ' Step1 is half a spacing. Each pass draws a diagonal from the near
                            ' face at y to the far face at y + Sv/2, then one back to the near
                            ' face at y + Sv, making one zigzag per spacing.
                            Step1 = 0.5 * MyWW.Diaphragm(0).Sv / Utmp
                            Xa = 0.5 * MyWW.Diaphragm(0).Sv / Utmp
                            Xb = MyWW.L
                            DXOK = MyWW.Diaphragm(0).Sv / Utmp
                            For y = Xa To Xb Step DXOK
                                Y1 = y * Ys
                                Y2 = (y + Step1) * Ys
                                Dim Y3 As Integer
                                Y3 = (y + 2 * Step1) * Ys
                                g.DrawLine(MyPen, X1, Y1, X2, Y2)
                                g.DrawLine(MyPen, X2, Y2, X1, Y3)
                            Next
1115:
                        End If
                    Else
                        'vertical
                        'we could have overlap with oval
                        If MyWW.Diaphragm(0).Sv > 0 And MyWW.Diaphragm(0).Rv.D > 0 Then
                            ' Without a spiral, the ties are drawn as in the simple branch. The
                            ' test here checks only Sv and the vertical bar diameter.
                            X = (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / Utmp
                            y = MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / Utmp
                            X1 = X * Xs
                            Y2 = y * Xs

                            Dim MyR As Double
                            MyR = MyWW.Diaphragm(0).Rv.D * Ys / Utmp
                            If MyR < 0.5 Then GoTo 1111
                            MyPen.Width = Max(MyR, 1)
                            'there is overflow depending
                            Dim Xa, Xb, DXOK As Double
                            Xa = 0.5 * MyWW.Diaphragm(0).Sv / Utmp
                            Xb = MyWW.L
                            DXOK = MyWW.Diaphragm(0).Sv / Utmp
                            For y = Xa To Xb Step DXOK
                                Y1 = y * Ys
                                g.DrawLine(MyPen, X1, Y1, Y2, Y1)
                            Next
1111:
                        End If
                    End If
                End If
            End If
            If DrawRebar Then
                Dim X, Y, H1 As Double
                ' The beam is centred on mid-width. Y is its left edge and H1 the left edge of the
                ' part between the flanges, both in wall units.
                X = MyWW.W / 2
                Y = X - ((MyWW.Beam.D) * 0.5) / Utmp

                H1 = X - (MyWW.Beam.D * 0.5 - MyWW.Beam.tf) / Utmp
                ' W is reused here as a pixel width, so DP must already hold the wall outline. The
                ' crimson band covers the full beam depth over the whole wall height, and only
                ' when it is wider than 2 px.
                W = MyWW.Beam.D * Xs / Utmp
                X1 = Y * Xs
                If W > 2 Then g.FillRectangle(Brushes.Crimson, X1, y1, W, H)

                Y2 = H1 * Xs
                ' The chocolate band is the width between the flanges, D - 2·tf. For example, D =
                ' 12, tf = 1, Utmp = 12 and Xs = 20 give 16.67, stored as 17 px. The band is
                ' skipped unless it starts right of X1 and is wider than 2 px.
                W = (MyWW.Beam.D - 2 * MyWW.Beam.tf) * Xs / Utmp
                If Y2 > X1 And W > 2 Then g.FillRectangle(Brushes.Chocolate, Y2, y1, W, H)

            End If
        End With

        'the drawing is centered at y=0
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)


    End Sub


    ''' <summary>
    ''' Draws one straight bar from (X1,Y1) to (X2,Y2) in physical units. It lays two points along
    ''' +x from X1, offset in y by Coff and stretched by Ext1 before and Ext2 after. It then rotates
    ''' them about (X1,Y1) by the angle from FindAnglefromX and scales them to pixels. Coff, Ext1
    ''' and Ext2 are ByVal, so converting them changes nothing for the caller.
    ''' </summary>
    Public Sub Draw_Reinforcement_SPRITE(ByRef g As System.Drawing.Graphics, ByRef MyG As MODgraphs.GraphSetting, ByRef RB As MOD_Concrete.Rebar, ByRef X1 As Double, ByRef X2 As Double, ByRef Y1 As Double, ByRef Y2 As Double, ByVal Coff As Double, ByVal Ext1 As Double, ByVal Ext2 As Double, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        'X1,X2,Y1,Y2,Width,Height  are in physical units
        Dim MyPen As Pen = New Pen(System.Drawing.Color.Black)
        With MyG
            Dim Xs As Double = MyG.ScaleX 'the scale
            Dim Ys As Double = MyG.ScaleY 'the scale
            Dim Utmp As Double 'conversion from project units to screen physical
            Dim Dia As Double
            ' Utmp is 12 for unit system 1 and ConvLD for 2 and above. Any other value leaves it
            ' at 0.
            Select Case MyU
                Case 1
                    'english
                    Utmp = 12
                Case Is >= 2
                    Utmp = MyI.ConvLD
            End Select

            Coff = Coff * 1 / Utmp
            Ext1 = Ext1 * 1 / Utmp
            Ext2 = Ext2 * 1 / Utmp

            ' Dia is the bar diameter in pixels. Below half a pixel nothing is drawn; otherwise
            ' the pen is at least 1 px wide.
            Dia = RB.D * (MyG.ScaleY / Utmp) 'ft->screen units
            If Dia < 0.5 Then Exit Sub
            MyPen.Width = Math.Max(1, Dia)

            Dim L As Double 'length of rebar
            ' L is the true length, so the unrotated segment has the right length and the rotation
            ' only sets its direction.
            L = Math.Sqrt((Y2 - Y1) ^ 2 + (X2 - X1) ^ 2)

            Dim NPTS As Integer = 2
            Dim Xf(0 To NPTS - 1) As Double, Yf(0 To NPTS - 1) As Double
            ' For the wall's first face bar, with X1 = X2 = 0, Y1 = L = 10, Y2 = 0, cover 2 and
            ' Utmp 12: Coff and Ext1 are -0.167 and Ext2 is 0.167. Before rotation, the points are
            ' (0.167, 10.167) and (10.167, 10.167).
            Xf(0) = X1 - Ext1
            Yf(0) = Y1 - Coff

            Xf(1) = X1 + L + Ext2
            Yf(1) = Y1 - Coff

            'rotate
            Dim Chi As Double
            Chi = FindAnglefromX(X2, Y2, X1, Y1)
            ' No rotation is done for a zero angle.
            If Chi <> 0 Then Rotate_CoordinatesMult(Xf, Yf, X1, Y1, Chi)


            'now convert to screen coordinates
            Dim I As Integer
            ' Pixel coordinates are rounded to Integer. Consecutive points are joined, so two
            ' points give one segment.
            Dim Xpix(0 To Xf.GetUpperBound(0)) As Integer
            Dim Ypix(0 To Xf.GetUpperBound(0)) As Integer
            For I = 0 To Xf.GetUpperBound(0)
                Xpix(I) = Xs * Xf(I)
                Ypix(I) = Ys * Yf(I)
            Next

            For I = 1 To Xf.GetUpperBound(0)
                g.DrawLine(MyPen, Xpix(I - 1), Ypix(I - 1), Xpix(I), Ypix(I))
            Next


        End With
    End Sub

    Public Sub DrawSupport_Sprite(ByRef g As System.Drawing.Graphics, ByRef MySP As ModMain.Support, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal SCLLOAD As Double, ByRef StageCur As Integer, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)

        ' The anti-aliasing setting stays on g after this returns.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Type picks the drawer and its source: Tiebacks for 0, Struts for 1 and 2, and Slabs for
        ' 3, each indexed by MySP.Index. Types 4 and 5 need only the support, and other values
        ' draw nothing.
        Select Case MySP.Type
            Case 0
                'tieback d
                DrawTieback_SPRITE(g, MySP, Tiebacks(MySP.Index), StageCur, MyG, MyI, DP, StartPixelX, StartPixelY)
            Case 1
                'strut
                DrawStrut_SPRITE(g, MySP, Struts(MySP.Index), StageCur, MyG, MyI, DP, StartPixelX, StartPixelY)

            Case 2
                'raker
                DrawRaker_SPRITE(g, MySP, Struts(MySP.Index), StageCur, MyG, MyI, DP, StartPixelX, StartPixelY)

            Case 3
                'floor slab
                DrawFloorSlab_SPRITE(g, MySP, Slabs(MySP.Index), StageCur, MyG, MyI, SCLLOAD, DP, StartPixelX, StartPixelY, MyFontMedium)

            Case 4
                'fixed
                DrawFixedSupport_SPRITE(g, MySP, StageCur, MyG, MyI, DP, StartPixelX, StartPixelY)


            Case 5
                'spring
                DrawSpringSupport_SPRITE(g, MySP, StageCur, MyG, MyI, DP, StartPixelX, StartPixelY)
        End Select

    End Sub

    ''' <summary>
    ''' X1 and X2 are the x and y of the wall end, Y1 and Y2 the x and y of the end of the free
    ''' length, and X3 and Y3 the far end of the fixed length. Points run left from the wall, and a
    ''' positive angle goes down the screen.
    ''' </summary>
    Public Sub DrawTieback_SPRITE(ByRef g As System.Drawing.Graphics, ByRef MySP As ModMain.Support, ByVal MyTB As MOD_Tiebacks.Tieback, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)
        'draws a tieback on the graph represented by MyG
        'scale represents is a value that represents Length/one screen unit(1pixel)
        Dim X1, y1, X2, Y2, X3, Y3, X3b, Y3b As Integer
        Dim MyPen As New Pen(System.Drawing.Color.DimGray)
        Dim AuxPW As Single, AuxPH As Single
        Dim MyBrushText As New SolidBrush(System.Drawing.Color.Black)
        With MyG
            Dim Xs As Double = MyG.ScaleX 'the scale
            Dim Ys As Double = MyG.ScaleY 'the scale

            With DP
                .ActualX = MySP.X
                .ActualY = MySP.Z
            End With

            X1 = 0
            X2 = 0
            ' For example, Angle 15, Lfree 20, Lfix 15 and Xs = Ys = 5 give the free end at (-97,
            ' 26) and the fixed end at (-169, 45).
            Y1 = (-MySP.Lfree * System.Math.Cos(MySP.Angle * PI / 180)) * Xs
            Y2 = (MySP.Lfree * System.Math.Sin(MySP.Angle * PI / 180)) * Ys

            X3 = (-MySP.Lfree - MySP.Lfix) * System.Math.Cos(MySP.Angle * PI / 180) * Xs
            Y3 = (MySP.Lfree + MySP.Lfix) * System.Math.Sin(MySP.Angle * PI / 180) * Ys

            DP.Handle.X = 0
            DP.Handle.Y = 0
            ' Every x is shifted right so the far end sits at x = 0, and the handle records where
            ' the wall end lands. In the example, X1 becomes 169, Y1 becomes 72 and X3 becomes 0.
            If X3 < 0 Then
                DP.Handle.X = -X3
                X1 = X1 + Math.Abs(X3)
                Y1 = Y1 + Math.Abs(X3)
                X3 = X3 + Math.Abs(X3)
            End If
            ' When the tieback is level or rises, every y is shifted down by |Y3| plus half the
            ' vertical thickness of the fixed zone. This keeps the thick stroke below y = 0, and
            ' the handle's y follows the wall end.
            If Y3 <= 0 Then
                'drawn for export drawings
                Dim HFix As Double = 0
                If MySP.IsActive(MyStage) Then
                    HFix = 8.0#
                    'If the size option is based on the fix beam depth, increase the fixing width to make it look better on the graph.
                    HFix = Max(HFix, MyTB.Dfix * MyI.ConvDX * Xs)
                Else
                    HFix = 6.0#
                End If

                Dim DCOFFAUX As Integer
                DCOFFAUX = HFix * System.Math.Cos(MySP.Angle * PI / 180) / 2
                DP.Handle.Y = -Y3 + Math.Abs(DCOFFAUX)

                Y2 = Y2 + Math.Abs(Y3) + Math.Abs(DCOFFAUX)
                X2 = X2 + Math.Abs(Y3) + Math.Abs(DCOFFAUX)
                Y3 = Y3 + Math.Abs(Y3) + Math.Abs(DCOFFAUX)
            End If

            Dim Wtmp, Wfix As Double
            Wtmp = 2

            'draw fix
            MyPen.Color = System.Drawing.Color.DimGray
            MyPen.DashStyle = Drawing2D.DashStyle.Dash
            MyPen.Width = 6

            ' An active fixed zone gets a black stroke, then a FixColor stroke 2 px narrower on
            ' top, leaving a 1 px border. An inactive one stays a dashed gray 6 px line.
            If MySP.IsActive(MyStage) Then
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                MyPen.Color = Drawing.Color.Black
                MyPen.Width = 8
                MyPen.Width = Max(MyPen.Width, MyTB.Dfix * MyI.ConvDX * Xs)
                g.DrawLine(MyPen, X3, Y3, Y1, Y2)
                MyPen.Color = MyTB.FixColor
                MyPen.Width = MyPen.Width - 2
            End If
            g.DrawLine(MyPen, X3, Y3, Y1, Y2)

            ' Wfix is half the final fix pen width plus 2 px. It is the outline's half-width
            ' around the fixed length.
            Wfix = MyPen.Width / 2 + 2

            'draw tieback
            MyPen.Width = 2
            MyPen.Color = System.Drawing.Color.DimGray
            Dim HANG1, HANG2, VANG1, VANG2 As Integer
            HANG1 = Wtmp * System.Math.Sin(MySP.Angle * PI / 180)
            HANG2 = Wfix * System.Math.Sin(MySP.Angle * PI / 180)
            VANG1 = Wtmp * System.Math.Cos(MySP.Angle * PI / 180)
            VANG2 = Wfix * System.Math.Cos(MySP.Angle * PI / 180)

            ' The outline has eight points. It is a band of ±2 px around the free length and ±Wfix
            ' around the fixed length, offset along (sin, cos), which is perpendicular to the
            ' direction (-cos, sin).
            ReDim DP.X(0 To 7)
            ReDim DP.Y(0 To 7)
            DP.X(0) = X1 - HANG1
            DP.X(1) = Y1 - HANG1
            DP.X(2) = Y1 - HANG2
            DP.X(3) = X3 - HANG2
            DP.X(4) = X3 + HANG2
            DP.X(5) = Y1 + HANG2
            DP.X(6) = Y1 + HANG1
            DP.X(7) = X1 + HANG1

            DP.Y(0) = X2 - VANG1
            DP.Y(1) = Y2 - VANG1
            DP.Y(2) = Y2 - VANG2
            DP.Y(3) = Y3 - VANG2
            DP.Y(4) = Y3 + VANG2
            DP.Y(5) = Y2 + VANG2
            DP.Y(6) = Y2 + VANG1
            DP.Y(7) = X2 + VANG1

            If MySP.IsActive(MyStage) Then MyPen.Color = MyTB.StrandColor
            ' The strand runs the full length, from the far end to the wall end, drawn over the
            ' fixed zone.
            g.DrawLine(MyPen, X3, Y3, X1, X2)

            If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) Then
                'write load value
                Dim MyFont As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
                Dim MyPrestr As String
                ' The label is the prestress divided by S, rounded to a whole number, with the
                ' project units. It is placed near the middle of the fixed zone and shifted left 5
                ' px per character.
                MyPrestr = "p " & CStr(System.Math.Round(MySP.Prestress(MyStage) / MySP.S)) & " " & MyI.UnitF & "/" & MyI.UnitL
                AuxPW = (X3 + Y1) / 2 - MyPrestr.Length * 5
                AuxPH = (Y3 + Y2) / 2 - 6
                g.DrawString(MyPrestr, MyFont, MyBrushText, AuxPW, AuxPH)
                MyFont.Dispose()
            End If

        End With

        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        MyPen.Dispose()
        MyBrushText.Dispose()
    End Sub

    ''' <summary>
    ''' The strut is horizontal, with X1 at the wall end and X2 at the far end, and Y1 equal to Y2.
    ''' A nonzero angle sends it right; zero sends it left before the shift below.
    ''' </summary>
    Public Sub DrawStrut_SPRITE(ByRef g As System.Drawing.Graphics, ByRef MySP As ModMain.Support, ByVal MyStrut As MOD_Struts.Strut, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)
        'draws a strut/raker on the graph represented by MyG

        'scale represents is a value that represents Length/one screen unit(1pixel)
        Dim X1, y1, X2, Y2 As Integer
        Dim MyPen As New Pen(System.Drawing.Color.DimGray)
        Dim MyBrushText As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        With MyG
            Dim Xs As Double = MyG.ScaleX 'the scale
            Dim Ys As Double = MyG.ScaleY 'the scale
            Dim MyStrLoad As String

            Dim AuxPW, AuxPH, AuxPW2, AuxPH2 As Single

            With DP
                .ActualX = MySP.X
                .ActualY = MySP.Z
            End With

            X1 = 0
            Y2 = 0
            If MySP.Angle <> 0 Then
                'determine from Lorig
                X2 = (MySP.Lfree * Xs)
            Else
                X2 = (-MySP.Lfree * Xs)
            End If
            Y1 = Y2
            ' Both ends are shifted so the left end sits at 0. For example, Lfree 10, Xs 5 and
            ' angle 0 give X2 = -50, then X1 = 50 and X2 = 0.
            If X2 < X1 Then
                X1 = X1 + Math.Abs(X2)
                X2 = X2 + Math.Abs(X2)
            End If

            'we need this for selection region
            Dim HSection As Integer
            ' HSection is the stroke thickness in pixels: at least 8 when active, from D or from
            ' bf for flat struts, and 7 when inactive.
            If MySP.IsActive(MyStage) Then
                HSection = 8
                If MyStrut.IsPipe Then
                    'based on diameter
                    HSection = Max(HSection, MyStrut.D * Ys * MyI.ConvDX)
                ElseIf MyStrut.IsFlat Then
                    HSection = Max(HSection, MyStrut.bf * Ys * MyI.ConvDX)
                Else
                    'based on diameter
                    HSection = Max(HSection, MyStrut.D * Ys * MyI.ConvDX)
                End If
            Else
                HSection = 7
            End If

            Dim Dh As Integer
            ' The centre line drops by half the thickness, plus 8 px more when active or using
            ' custom unbraced lengths. For example, HSection 8 puts it at y = 12.
            Dh = HSection / 2
            Y2 = Y2 + Dh
            Y1 = Y1 + Dh

            'if sp is unbraced, increase upper
            If MySP.UseCustomUnbraced Or MySP.IsActive(MyStage) Then
                Y2 = Y2 + 8
                Y1 = Y1 + 8
            End If

            DP.Handle.X = X1
            DP.Handle.Y = Y2

            ReDim DP.X(3)
            ReDim DP.Y(3)
            'draw
            Dh = Dh + 2
            DP.X(0) = X1 : DP.Y(0) = Y2 - Dh
            DP.X(1) = X2 : DP.Y(1) = Y2 - Dh
            DP.X(2) = X2 : DP.Y(2) = Y2 + Dh
            DP.X(3) = X1 : DP.Y(3) = Y2 + Dh


            'first draw aux dotted line
            MyPen.Color = System.Drawing.Color.DimGray
            MyPen.DashStyle = Drawing2D.DashStyle.Dash
            MyPen.Width = 7
            ' An active strut gets a black stroke, then one 2 px narrower in its own color, and
            ' the white 1 px line after that marks the centre.
            If MySP.IsActive(MyStage) Then
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                MyPen.Color = Drawing.Color.Black
                MyPen.Width = HSection
                g.DrawLine(MyPen, X1, Y2, X2, Y1)
                MyPen.Color = MyStrut.MyColor
                MyPen.Width = MyPen.Width - 2
            End If
            g.DrawLine(MyPen, X1, Y2, X2, Y1)


            If MySP.IsActive(MyStage) Then
                '4 active struts draw center
                MyPen.Width = 1
                MyPen.Color = System.Drawing.Color.White
                g.DrawLine(MyPen, X1, Y2, X2, Y1)
                If MySP.UseCustomUnbraced Then
                    'draw horizontal dimensions
                    MyPen.Color = System.Drawing.Color.Green
                    MyPen.Width = 2

                    'unbraced horizontal and vertical strut lengths
                    Dim StrutLHU, StrutLVU As Double
                    ' When X2 > X1, tick spacing comes from LuV and circle spacing from LuH, each
                    ' at least 1 length unit times Xs. For example, LuV 5 and Xs 4 put a tick
                    ' every 20 px.
                    If X2 > X1 Then
                        StrutLHU = Max(MySP.LuV, 1) * Xs
                        StrutLVU = Max(MySP.LuH, 1) * Xs
                    Else
                        StrutLHU = -MySP.LuV * Xs
                        StrutLVU = -MySP.LuH * Xs
                    End If

                    'there is no overlap
                    Dim AuxHatch As Integer
                    Dim AuxY1, AuxY2, AuxY3, AuxY4 As Integer
                    ' Each tick is two short marks, above and below the centre, with a 4 px gap
                    ' around the line.
                    AuxY1 = y1 - 6
                    AuxY2 = y1 - 2
                    AuxY3 = y1 + 2
                    AuxY4 = y1 + 6
                    ' Both loops count up from X1 to X2, so they draw only when X2 is at least X1.
                    For AuxHatch = X1 To X2 Step Max(StrutLHU, 1)
                        g.DrawLine(MyPen, AuxHatch, AuxY1, AuxHatch, AuxY2)
                        g.DrawLine(MyPen, AuxHatch, AuxY3, AuxHatch, AuxY4)
                    Next
                    'there is no overlap
                    For AuxHatch = X1 To X2 Step Max(StrutLVU, 1)
                        g.DrawEllipse(MyPen, AuxHatch - 2, Y1 - 2, 4, 4)
                    Next
                End If
            End If

            If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) Then
                'write load value
                Dim MyFont As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
                ' The load per unit width is rounded to one decimal, and the unit text is chosen
                ' only from UnitSystem. The label sits 12 px above the strut's midpoint.
                If MyI.UnitSystem = 1 Then
                    MyStrLoad = "p " & CStr(System.Math.Round(MySP.Prestress(MyStage) / MySP.S, 1)) & " k/ft"
                Else
                    MyStrLoad = "p " & CStr(System.Math.Round(MySP.Prestress(MyStage) / MySP.S, 1)) & " kN/m"
                End If
                AuxPW = (X1 + X2) / 2 - MyStrLoad.Length * 5
                AuxPH = (Y1 + Y2) / 2 - 12
                g.DrawString(MyStrLoad, MyFont, MyBrushText, AuxPW, AuxPH)
                MyFont.Dispose()
            End If
        End With

        ' DP, filled above in local pixels, is handed on with the start pixel, and then the pen
        ' and brush are released.
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        MyPen.Dispose()
        MyBrushText.Dispose()

    End Sub

End Module
