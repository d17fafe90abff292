' Builds the trial slip surfaces for a slope stability search and keeps the SlopeSearch settings
' records they depend on. CopySlopeSearch and DefaultSlopeSearch fill those records. Each
' GenerateSlipSurface overload picks a surface builder, fills the ByRef arrays xs/ys (and narm) in
' place, then runs the tension-crack and wall post-processing calls in a fixed order. The circle
' builders find where the arc meets the ground using SurfaceCircleInter (stage surfaces) or
' SurfaceCircleInterNew (an Xground/Zground polyline). When the circle reaches past the end of the
' ground profile, both extend the ground horizontally beyond it. Option Strict Off lets Double
' counts serve as array bounds and lets a Boolean be stored in a Double angle.
Option Strict Off
Option Explicit On
Partial Module MOD_SlopeStabl

#Region "1) Variables   -  2) Global"

    ''' <summary>
    ''' Module-level array shared by all code in the module; it is declared without bounds, so it
    ''' stays Nothing until some code ReDims it.
    ''' </summary>
    Public BearingPlates() As BearingPlate

#End Region


    ''' <summary>
    ''' Assigns each setting named below from S1 onto S2 one field at a time; any SlopeSearch field
    ''' not listed keeps whatever value S2 already had.
    ''' </summary>
    Public Sub CopySlopeSearch(ByRef S1 As SlopeSearch, ByRef S2 As SlopeSearch, ByRef OptionCopyCodeCase As Boolean)
        S2.Type = S1.Type
        S2.nIter = S1.nIter
        S2.TOL = S1.TOL
        S2.xL = S1.xL
        S2.xR = S1.xR
        S2.nX = S1.nX
        S2.yT = S1.yT
        S2.yB = S1.yB
        S2.nY = S1.nY
        S2.Rotation = S1.Rotation
        S2.Xc = S1.Xc
        S2.Yc = S1.Yc
        S2.DXX = S1.DXX
        S2.DZZ = S1.DZZ
        S2.UseExactCoordinates = S1.UseExactCoordinates
        S2.UseUserSurface = S1.UseUserSurface
        S2.UseExactRadius = S1.UseExactRadius

        S2.R_StartType = S1.R_StartType
        S2.Rs_FromBot = S1.Rs_FromBot
        S2.Rs_FromSub = S1.Rs_FromSub
        S2.R_Start = S1.R_Start

        S2.R_FinType = S1.R_FinType
        S2.Rf_StrP = S1.Rf_StrP
        S2.Rf_EL = S1.Rf_EL
        S2.R_Fin = S1.R_Fin

        S2.nR = S1.nR
        S2.UseRadiiPoints = S1.UseRadiiPoints
        S2.RPstart = S1.RPstart
        S2.RPfinish = S1.RPfinish

        S2.IncludeAct = S1.IncludeAct
        S2.IncludePas = S1.IncludePas
        S2.A_act = S1.A_act
        S2.A_pas = S1.A_pas
        S2.Sweep_Act = S1.Sweep_Act
        S2.Sweep_Pas = S1.Sweep_Pas
        S2.Sweep_ActUse = S1.Sweep_ActUse
        S2.Sweep_PasUse = S1.Sweep_PasUse
        S2.Sweep_ActN = S1.Sweep_ActN
        S2.Sweep_PasN = S1.Sweep_PasN

        S2.VER_Type = S1.VER_Type
        S2.VER_Ndiv = S1.VER_Ndiv
        S2.SUP_Type = S1.SUP_Type
        S2.UseWallShear = S1.UseWallShear
        S2.UseWallVult = S1.UseWallVult

        S2.DX = S1.DX
        S2.nMIN = S1.nMIN

        S2.L3D_Type = S1.L3D_Type
        S2.L3D_Ymin = S1.L3D_Ymin
        S2.L3D_Yplus = S1.L3D_Yplus

        S2.UseSingleCenter = S1.UseSingleCenter
        S2.UseSingleRadius = S1.UseSingleRadius

        S2.rSingle = S1.rSingle

        S2.Option_IncreaseBaseShearDueToTiebacks = S1.Option_IncreaseBaseShearDueToTiebacks

        S2.MP_mEXP = S1.MP_mEXP
        S2.MP_vEXP = S1.MP_vEXP
        S2.MP_FSinitial = S1.MP_FSinitial
        S2.MP_LamdaZero = S1.MP_LamdaZero

        ' Tension Crack
        S2.UseTensionCrack = S1.UseTensionCrack
        S2.Crack_FillWithWater = S1.Crack_FillWithWater
        S2.Crack_Depth = S1.Crack_Depth
        S2.Crack_Auto = S1.Crack_Auto

        S2.UseBlockAnalysis = S1.UseBlockAnalysis
        S2.BL_PT1 = S1.BL_PT1
        S2.BL_PT2 = S1.BL_PT2
        S2.BL_Ndiv = S1.BL_Ndiv


        ' custom soil code
        If OptionCopyCodeCase Then
            S2.UseCustomSoilCode = S1.UseCustomSoilCode
            S2.SoilCode_Index = S1.SoilCode_Index
            S2.SoilCode_Case = S1.SoilCode_Case
        End If

        S2.SoilNails_CalculateMobilizationFromIteration = S1.SoilNails_CalculateMobilizationFromIteration
        S2.SoilNails_MobilizationInteractionFactor = S1.SoilNails_MobilizationInteractionFactor
        S2.SoilsNails_MinMobilizationFactor = S1.SoilsNails_MinMobilizationFactor

    End Sub
    ''' <summary>
    ''' Resets the search parameters to fixed starting values; it reads DS.MyWall(0), so DS must
    ''' hold at least one wall before this is called.
    ''' </summary>
    Public Sub DefaultSlopeSearch(ByRef S As SlopeSearch, ByRef DS As DesignSection)
        S.A_act = 30
        S.A_pas = 60
        S.IncludeAct = False
        S.IncludePas = False

        S.nIter = 100
        S.nR = 5
        S.nX = 5
        S.nY = 5
        S.nMIN = 10
        S.xL = -20
        S.xR = 20
        S.yB = 0
        S.yT = 40

        S.R_FinType = 0
        S.R_StartType = 0
        ' Places the finishing radius elevation 10 below the wall tip: Top 0 and L 12 give 0 - 12
        ' - 10 = -22.
        S.Rf_EL = DS.MyWall(0).Top - DS.MyWall(0).L - 10
        S.Rf_StrP = 10
        S.Rs_FromBot = 0
        S.Rs_FromSub = 5

        S.SUP_Type = 1
        S.TOL = 0.01

        S.UseWallShear = True
        S.UseWallVult = False

        ' pag.135
        S.Type = 0
        ' DX is the target slice width that GenerateSimpleCircleSlip divides the arc spans by when
        ' it sizes the point arrays.
        S.DX = 5 'm
        S.nX = 5
        S.nY = 5
        S.nR = 5
        S.VER_Ndiv = 30

        S.VER_Type = 1
        S.L3D_Type = 2 ' 2 = RIGHT THICKNESS DOMAIN:  bi:=: (-b/2, +b/2)

        S.L3D_Ymin = -10
        S.L3D_Yplus = 10
    End Sub

#Region "Slopestability"
    ''' <summary>
    ''' Discards any existing surfaces and leaves a single default-valued element at index 0, so
    ''' later code can index S(0) without a bounds error.
    ''' </summary>
    Public Sub SetDefaultSlopeSurface(ByRef S() As SlopeSurface)
        ReDim S(0)
    End Sub
    ''' <summary>
    ''' Builds a slip surface from stage data: a plain circle when neither active nor passive wedges
    ''' are included, otherwise a wedge-circle, then adjusts it for tension cracks and wall points.
    ''' </summary>
    Public Sub GenerateSlipSurface(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch,
                                   ByRef ST As Stage, ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer,
                                   ByRef MyW As Wall, ByRef DS As DesignSection, ByRef MyB As Boring, ByRef tempUserCode As General_SoilCode,
                                   ByRef UseCustomLineMode As Boolean, ByRef MySoils() As Soil, ByRef UseSlopeCodeB As Boolean)
        Dim xiL As Double, xiR As Double, PhiL As Double, PhiR As Double
        Dim pwtL As Boolean, pwtR As Boolean
        Dim UseSurface As Boolean = True

        ' Building the Slip Surface
        If DR_Side = -1 Then
            If S.IncludeAct = False And S.IncludePas = False Then
                GenerateSimpleCircleSlip(MyN, xs, ys, narm, S, ST, Xc, Yc, R, DR_Side, DS)
            Else

                UseSurface = False
                GenerateWedgeCircleSlip(MyN, xs, ys, narm, S, ST, Xc, Yc, R, DR_Side, MyW)
            End If
        End If

        If DR_Side = 1 Then
            If S.IncludeAct = False And S.IncludePas = False Then
                GenerateSimpleCircleSlip(MyN, xs, ys, narm, S, ST, Xc, Yc, R, DR_Side, DS)
            Else
                GenerateWedgeCircleSlip(MyN, xs, ys, narm, S, ST, Xc, Yc, R, DR_Side, MyW)
                UseSurface = False
            End If
        End If


        ' If Tension Crack is used set the yi correct.
        TensionCrack_AdjustSurface(xs, ys, DS, tempUserCode, MyB, MyN, MySoils, S,
                                   DR_Side, UseCustomLineMode, UseSlopeCodeB)

        ' The wedge flags and angles are never assigned in this overload, so they reach this call
        ' as False and 0.
        InsertWall_PointsForWalls(xs, ys, narm, S, Xc, Yc, R, DR_Side, DS, UseSurface, pwtR, pwtL, PhiL, PhiR)
    End Sub

    ''' <summary>
    ''' Builds a slip surface over the ground polyline Xground/Zground, then limits the points to
    ''' the ground and applies crack and wall post-processing. PWL, PWR, AngleAct and AnglePas are
    ''' handed to the block builder, and AngleAct and AnglePas also go to the wedge-circle builder.
    ''' </summary>
    Public Sub GenerateSlipSurface(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double,
                                  ByRef S As SlopeSearch, ByRef ST As Stage, ByVal Xc As Double, ByVal Yc As Double,
                                  ByVal R As Double, ByVal DR_Side As Integer, ByRef MyW As Wall,
                                  ByRef DS As DesignSection,
                                  ByRef Xground() As Double, ByRef Zground() As Double, ByRef tempUserCode As General_SoilCode, ByRef MyB As Boring,
                                  ByRef MySoils() As Soil, ByRef UseCustomLineMode As Boolean,
                                  ByRef PWL As Dpoint, ByRef PWR As Dpoint, ByRef AngleAct As Double, ByRef AnglePas As Double,
                                  ByRef CustomFailureSurface As SurfaceLine,
                                  ByRef UseSlopeCodeB As Boolean, ByRef OptionForceCustomSurface As Boolean)
        Dim pwtL As Boolean, pwtR As Boolean
        Dim PhiL As Double, PhiR As Double, xiL As Double, xiR As Double
        Dim UseSurface As Boolean = True

        ' Building the Slip Surface
        If S.UseUserSurface = True Or OptionForceCustomSurface Then ' use the surface defined by the user
            UseSurface = False
            GenerateCustomSurface(MyN, xs, ys, Xground, Zground, S, DS, CustomFailureSurface, DR_Side)

        Else
            If S.UseBlockAnalysis Then
                UseSurface = False
                GenerateBlockSurface(MyN, xs, ys, narm, S, Xc, Yc, R, DR_Side, Xground, Zground, DS, PWL, PWR, AngleAct, AnglePas, pwtL, pwtR, PhiL, PhiR)


            Else ' use an arc for the surface
                ' DR_Side 0 takes the same path as -1, so only positive values build the arc from
                ' the right-hand side.
                If DR_Side = -1 Or DR_Side = 0 Then
                    If S.IncludeAct = False And S.IncludePas = False Then
                        GenerateSimpleCircleSlip(MyN, xs, ys, narm, S, Xc, Yc, R, DR_Side, Xground, Zground, DS)
                    Else
                        UseSurface = True
                        GenerateWedgeCircleSlipNEW(MyN, xs, ys, narm, S, Xc, Yc, R, DR_Side, Xground, Zground, DS, AngleAct, AnglePas, pwtL, pwtR, PhiL, PhiR)

                    End If
                End If

                If DR_Side = 1 Then
                    If S.IncludeAct = False And S.IncludePas = False Then
                        GenerateSimpleCircleSlip(MyN, xs, ys, narm, S, Xc, Yc, R, DR_Side, Xground, Zground, DS)
                    Else
                        GenerateWedgeCircleSlipNEW(MyN, xs, ys, narm, S, Xc, Yc, R, DR_Side, Xground, Zground, DS, AngleAct, AnglePas, pwtL, pwtR, PhiL, PhiR)
                        UseSurface = True
                    End If
                End If
            End If
        End If


        ' check the ys that goes outside the ground level
        Dim k, i1, i2, n As Integer
        Dim Yground As Double
        Dim i1_0w, i2_0w As Integer
        Dim K0w As Integer
        i1_0w = 0
        ' The end point that may sit on a wall or ground step (the last point for DR_Side <= 0,
        ' the first for DR_Side > 0) is left out of the clipping loop and handled separately
        ' below.
        n = xs.GetUpperBound(0)
        If DR_Side <= 0 Then
            i2 = n - 1
            i2_0w = n ' last point
        End If
        If DR_Side > 0 Then
            i1_0w = 1
            i2 = n
            i2_0w = 0 ' first point
        End If

        ' Lowers each remaining point to the ground elevation wherever the arc rises above it, so
        ' no slice point lies in the air.
        For k = i1_0w To i2
            Yground = Y_SurfaceGeneral(MyN, xs(k), DS)
            ys(k) = Math.Min(ys(k), Yground)
        Next k


        ' Left-side surfaces: if the end point matches the first right-surface x to 3 decimals, it
        ' is snapped to that exact x and not lowered; a match on the right wall's stage surface
        ' skips clipping entirely.
        If DR_Side <= 0 Then
            If Math.Round(xs(i2_0w), 3) = Math.Round(DS.Stages(MyN).SurfaceR(0).X, 3) Then
                xs(i2_0w) = DS.Stages(MyN).SurfaceR(0).X
            Else
                If DS.UseRightWall Then
                    If Math.Round(xs(i2_0w), 3) = Math.Round(DS.StagesR(MyN).SurfaceR(0).X, 3) Then
                        xs(i2_0w) = DS.StagesR(MyN).SurfaceR(0).X
                        GoTo Skip_Attach
                    End If
                End If


                Yground = Y_SurfaceGeneral(MyN, xs(i2_0w), DS)
                n = Xground.GetUpperBound(0)


                ' A vertical ground step shows up as two consecutive points with equal x. If the
                ' end point lies on such a step, it is kept where it is. Example: a step at x = 3
                ' from Z = 5 to Z = 10 keeps an end point at y = 7 instead of pulling it to the
                ' surface elevation.
                For k = 1 To n
                    If Math.Round(Xground(k), 4) = Math.Round(xs(i2_0w), 4) Then
                        If Xground(k) = Xground(k - 1) Then
                            If ys(i2_0w) < Math.Max(Zground(k), Zground(k - 1)) And ys(i2_0w) >= Math.Min(Zground(k), Zground(k - 1)) Then
                                GoTo Skip_Attach
                            End If
                        End If
                    End If
                Next k

                ys(i2_0w) = Math.Min(ys(i2_0w), Yground)
            End If
        Else
            ' Right-side surfaces compare the first point with the wall face using exact equality
            ' rather than rounding; a point on the main wall face is left untouched.
            If xs(i2_0w) = DS.MyWall(0).X Then
                ' do nothing
            Else
                If DS.UseRightWall Then
                    If xs(i2_0w) = DS.MyWall(1).X Then GoTo Skip_Attach
                End If


                Yground = Y_SurfaceGeneral(MyN, xs(i2_0w), DS)
                For k = Xground.GetUpperBound(0) To 1 Step -1
                    If Math.Round(Xground(k), 4) = Math.Round(xs(i2_0w), 4) Then
                        If Xground(k) = Xground(k - 1) Then
                            If ys(i2_0w) < Math.Max(Zground(k), Zground(k - 1)) And ys(i2_0w) >= Math.Min(Zground(k), Zground(k - 1)) Then
                                GoTo Skip_Attach
                            End If
                        End If
                    End If
                Next k
                ys(i2_0w) = Math.Min(ys(i2_0w), Yground)
            End If
        End If

' Jumping here skips only the end-point clipping. Tension-crack adjustment, removal of points
' inside walls, surface point insertion and wall point insertion always follow, in that order,
' each working on the already clipped xs/ys.
Skip_Attach:


        ' If Tension Crack is used set the yi correct.
        TensionCrack_AdjustSurface(xs, ys, DS, tempUserCode, MyB, MyN, MySoils, S,
                                 DR_Side, UseCustomLineMode, UseSlopeCodeB)

        ' If point of the surface goes into some walls is removed
        RemoveWall_PointsWithinWalls(xs, ys, narm, S, Xc, Yc, R, DR_Side,
                                DS, UseSurface, pwtL, pwtR, PhiL, PhiR)

        ' if the point of the surface generate inside a wall they are moved
        InsertSurface_Points(xs, ys, narm, S, Xc, Yc, R, DR_Side, DS, UseSurface, pwtL, pwtR, PhiL, PhiR, MyN)

        ' Building the Walls
        InsertWall_PointsForWalls(xs, ys, narm, S, Xc, Yc, R, DR_Side, DS, UseSurface, pwtL, pwtR, PhiL, PhiR)

    End Sub

    ''' <summary>
    ''' Builds a circular slip surface split at the wall: points step from the left ground crossing
    ''' to the wall face MyW.X, jump to the back face MyW.X + MyW.W, then step to the right
    ''' crossing. Returns False and leaves xs/ys unchanged when a crossing cannot be found.
    ''' </summary>
    Public Function GenerateSimpleCircleSlip(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double,
                                             ByRef S As SlopeSearch, ByRef ST As Stage,
                                             ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer,
                                             ByRef MyW As Wall, ByRef UseSlopeCodeB As Boolean) As Boolean
        Dim Xs1 As Double, Xs2 As Double
        Dim count1 As Double, count2 As Double
        Dim i As Integer
        Dim xi1 As Double, xi2 As Double, phi1 As Double, phi2 As Double
        Dim yi1 As Double, yi2 As Double
        Dim TempY As Double
        Dim gotIt As Boolean = False
        Dim errString As String = " " & vbCrLf
        Dim xL As Double, xR As Double
        Dim count As Double
        Dim pi As Double = Math.PI
        Dim pi2 As Double = 2 * pi

        xL = Xc - R
        xR = Xc + R
        TempY = Y_Surface(MyN, xL, ST, MyW)



        ' If the centre is at or below the ground at the circle's leftmost x, the arc cannot exit
        ' the ground on that side. Its extreme point Xc - R is used as the end, with angle pi.
        If Yc <= TempY Then
            phi1 = pi
            xi1 = xL
            gotIt = True
        Else
            ' On a missing crossing the message is collected in errString and the routine jumps to
            ' the end, returning False before any array is resized.
            gotIt = SurfaceCircleInter(True, ST, Xc, Yc, R, xi1, yi1, phi1)
            If gotIt = True Then
            Else
                errString = errString & "Left intersection point not found" & vbCrLf
                GoTo skipThisGuy
            End If

        End If

        TempY = Y_Surface(MyN, xR, ST, MyW)
        If Yc <= TempY Then
            phi2 = 2 * pi
            xi2 = xR
            gotIt = True
        Else
            gotIt = SurfaceCircleInter(False, ST, Xc, Yc, R, xi2, yi2, phi2)
            If gotIt = True Then
            Else
                errString = errString & "Right intersection point not found" & vbCrLf
                GoTo skipThisGuy
            End If
        End If

        ' Slice counts come from the span divided by S.DX, rounded down, with at least 5 per side.
        ' Example: MyW.X = 0, xi1 = -23, DX = 5 gives Int(4.6) = 4, raised to 5.
        count1 = Math.Max(Int((MyW.X - xi1) / S.DX), 5)
        count2 = Math.Max(Int((xi2 - (MyW.X + MyW.W)) / S.DX), 5)

        ' When both sides together give fewer than S.nX, the counts are recomputed. Example: nX =
        ' 20 with 5 and 5 gives count1 = Int(20 / 5) = 4 and count2 = 16.
        If count1 + count2 < S.nX Then
            count1 = Int(S.nX / count1)
            count2 = S.nX - count1
        End If

        Dim DX1 As Double = (MyW.X - xi1) / count1
        Dim DX2 As Double = (xi2 - (MyW.X + MyW.W)) / count2

        ' count1 + count2 + 2 points: count1 steps reach the wall face, one point sits at the back
        ' face, and count2 more steps reach xi2.
        ReDim xs(count1 + count2 + 1)
        ReDim ys(count1 + count2 + 1)

        xs(0) = xi1
        ' Each y is taken on the lower half of the circle, Yc - sqrt(R² - (x - Xc)²), because the
        ' slip surface is the bottom of the arc.
        ys(0) = -Math.Sqrt((R ^ 2) - (xs(0) - Xc) ^ 2) + Yc
        For i = 1 To count1
            xs(i) = xs(i - 1) + DX1
            ys(i) = -Math.Sqrt((R ^ 2) - (xs(i) - Xc) ^ 2) + Yc
        Next i
        ' This point jumps across the wall width, so the slice between the face and the back of
        ' the wall is one step of width MyW.W.
        xs(count1 + 1) = MyW.X + MyW.W
        ys(count1 + 1) = -Math.Sqrt((R ^ 2) - (xs(count1 + 1) - Xc) ^ 2) + Yc

        For i = count1 + 2 To count1 + count2 + 1
            xs(i) = xs(i - 1) + DX2
            ' Abs keeps the square root real when rounding in the repeated DX2 steps puts the last
            ' x a hair past the circle's edge.
            ys(i) = -Math.Sqrt(Math.Abs((R ^ 2) - (xs(i) - Xc) ^ 2)) + Yc
        Next i

        ' narm has one entry per slice (one less than the point count), all set to 0.
        ReDim narm(count1 + count2)
        For i = 0 To count1 + count2
            narm(i) = 0
        Next i


' gotIt is True only when both the left and right ends were found.
skipThisGuy:
        Return gotIt
    End Function

    ''' <summary>
    ''' Finds where a circle crosses a stage's left or right ground surface by testing consecutive
    ''' surface points as line segments; the first segment that hits sets xi and yi. If none hits
    ''' and the circle reaches past the surface end, the end elevation is extended horizontally 5 *
    ''' rc outward and tested once more.
    ''' </summary>
    Public Function SurfaceCircleInter(ByRef LookLeft As Boolean, ByRef ST As Stage, ByRef xc As Double, ByRef yc As Double,
                                     ByVal rc As Double, ByRef xi As Double, ByRef yi As Double, ByRef ang As Double) As Boolean
        Dim Nsurf As Integer
        Dim i As Integer
        Dim iClockWise As Boolean
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
        Dim ok As Boolean
        Dim SurfaceGotIt As Boolean = False

        If LookLeft = True Then
            Nsurf = ST.SurfaceL.GetUpperBound(0)
            For i = 0 To Nsurf - 1
                ok = False
                x1 = ST.SurfaceL(i).X
                y1 = ST.SurfaceL(i).Y
                x2 = ST.SurfaceL(i + 1).X
                y2 = ST.SurfaceL(i + 1).Y
                ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, xi, yi, iClockWise)

                If ok = True Then
                    SurfaceGotIt = True
                    ' iClockWise is a Boolean stored into a Double, so ang becomes -1 for True and
                    ' 0 for False.
                    ang = iClockWise
                    GoTo skipThisCheck
                End If
            Next i

            ' the surface can be below xi???
            If xc - rc < ST.SurfaceL(0).X Then
                ' The extension is a horizontal segment from 5 radii beyond the first surface
                ' point back to it, long enough to reach any part of a circle of radius rc that
                ' lies left of the surface.
                x1 = ST.SurfaceL(0).X - 5 * rc
                y1 = ST.SurfaceL(0).Y
                x2 = ST.SurfaceL(0).X
                y2 = ST.SurfaceL(0).Y

                ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, xi, yi, iClockWise)

                If ok = True Then
                    SurfaceGotIt = True
                    ang = iClockWise
                End If
            End If
        Else
            Nsurf = ST.SurfaceR.GetUpperBound(0)
            For i = 0 To Nsurf - 1
                ok = False

                x1 = ST.SurfaceR(i).X
                y1 = ST.SurfaceR(i).Y
                x2 = ST.SurfaceR(i + 1).X
                y2 = ST.SurfaceR(i + 1).Y
                ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, xi, yi, iClockWise)

                If ok = True Then
                    SurfaceGotIt = True
                    ang = iClockWise
                    GoTo skipThisCheck
                End If
            Next i

            ' Same extension on the right, taken from the last surface point outward.
            If xc + rc > ST.SurfaceR(Nsurf).X Then
                x1 = ST.SurfaceR(Nsurf).X + 5 * rc
                y1 = ST.SurfaceR(Nsurf).Y
                x2 = ST.SurfaceR(Nsurf).X
                y2 = ST.SurfaceR(Nsurf).Y

                ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, xi, yi, iClockWise)

                If ok = True Then
                    SurfaceGotIt = True
                    ang = iClockWise
                End If
            End If
        End If

skipThisCheck:
        Return SurfaceGotIt

    End Function

    ''' <summary>
    ''' Collects crossings of a circle with the ground polyline into xi, yi and ang, scanning
    ''' segments left to right or right to left. It stops once two or more crossings are stored. If
    ''' fewer are found, it tries horizontal extensions past the left end and then the right end.
    ''' Returns False and leaves the arrays untouched when nothing intersects.
    ''' </summary>
    Public Function SurfaceCircleInterNew(ByRef StartFromLeft As Boolean, ByRef xc As Double, ByRef yc As Double, ByVal rc As Double, ByRef xi() As Double, ByRef yi() As Double, ByRef ang() As Double, ByRef Xground() As Double, ByRef Zground() As Double) As Boolean
        Dim i, j, k As Integer
        Dim x1, y1, x2, y2 As Double
        Dim ok As Boolean
        Dim SurfaceGotIt As Boolean = False

        Dim xii(), yii() As Double, angi() As Double
        Dim x_i, y_i, ang_i As Double
        Dim N As Integer
        Dim istart, iend, ii As Integer
        Dim pp0 As Integer, pp1 As Integer
        pp0 = -1

        N = Xground.GetUpperBound(0)
        istart = 0
        iend = N - 1
        ii = 1
        pp1 = -1
        ' Scanning from the right starts at segment N - 1 and steps down to 0, so the first
        ' crossings stored are the rightmost ones.
        If StartFromLeft = False Then
            istart = N - 1
            iend = 0
            ii = -1
        End If

        For j = istart To iend Step ii
            ok = False
            x1 = Xground(j)
            y1 = Zground(j)
            x2 = Xground(j + 1)
            y2 = Zground(j + 1)

            ' This Circle_InterLine form returns every crossing on the segment as arrays, so one
            ' segment can add zero, one or two points.
            ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, xii, yii, angi, False)


            If ok = True Then
                ' pp0 and pp1 mark the index range this segment fills. Example: one crossing on an
                ' early segment gives 0..0. One more on a later segment gives 1..1, and then pp1
                ' >= 1 ends the scan.
                pp0 = pp1 + 1
                pp1 = pp1 + (xii.GetUpperBound(0) + 1)
                ReDim Preserve xi(pp1)
                ReDim Preserve yi(pp1)
                ReDim Preserve ang(pp1)

                For k = pp0 To pp1
                    SurfaceGotIt = True
                    xi(k) = xii(k - pp0)
                    yi(k) = yii(k - pp0)
                    ang(k) = angi(k - pp0)
                Next k

                ' A segment that adds points beyond index 1 is kept whole, so the result can hold
                ' more than two crossings.
                If pp1 >= 1 Then GoTo skipThisCheck


            End If
        Next j

        ' the surface can be below xi???
        If xc - rc < Xground(0) Then
            ' The left extension is tried whenever the circle reaches left of the polyline,
            ' whatever the scan direction. It adds at most one crossing and ends the search once a
            ' second is stored.
            x1 = Xground(0) - 5 * rc
            y1 = Zground(0)
            x2 = Xground(0)
            y2 = Zground(0)
            ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, x_i, y_i, ang_i)

            If ok = True Then
                pp1 = pp1 + 1 ' As x_i, appears just once
                ReDim Preserve xi(pp1)
                ReDim Preserve yi(pp1)
                ReDim Preserve ang(pp1)
                SurfaceGotIt = True
                xi(pp1) = x_i
                yi(pp1) = y_i
                ang(pp1) = ang_i
                If pp1 = 1 Then GoTo skipThisCheck


            End If
        End If


        ' The right extension runs only if the previous steps left pp1 below 1. It also appends at
        ' most one crossing taken 5 radii beyond the last ground point.
        If xc + rc > Xground(N) Then
            x1 = Xground(N) + 5 * rc
            y1 = Zground(N)
            x2 = Xground(N)
            y2 = Zground(N)
            ok = Circle_InterLine(x1, y1, x2, y2, xc, yc, rc, x_i, y_i, ang_i)

            If ok = True Then
                pp1 = pp1 + 1
                ReDim Preserve xi(pp1)
                ReDim Preserve yi(pp1)
                ReDim Preserve ang(pp1)
                SurfaceGotIt = True
                xi(pp1) = x_i
                yi(pp1) = y_i
                ang(pp1) = ang_i

                If pp1 = 1 Then GoTo skipThisCheck

            End If
        End If


skipThisCheck:
        Return SurfaceGotIt
    End Function

#End Region

End Module
