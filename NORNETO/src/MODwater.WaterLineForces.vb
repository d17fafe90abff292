' Computes water pressures and water loads on lines through a wall design section, and drives the
' two-wall finite-difference seepage solve. Water_UatXYZ gives pore pressure at a point, either
' from user pore-pressure lines or from the ground-water mode (constant head, flow net or custom).
' The line-force functions integrate that pressure with the trapezoid rule, and the F_Elevation
' variants also return the elevation of the resultant. Water_between_two_points combines
' closed-form hydrostatic shapes for free water above ground with numerical integration below
' ground. The flow-net mode gives nonzero pressures only after Solve_FiniteDifferenceFlow_2WALLS
' has set FlowNetIsCalculated on the stage.
Option Strict Off
Option Explicit On

Imports System.Math
Imports NORNETO.ModBorings
Imports NORNETO.MODwater
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODsoils
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.MODgraphs
Partial Module MODwater

    ''' <summary>
    ''' Integrates pore pressure along the segment from (X1,Y1) to (X2,Y2) with the trapezoid rule
    ''' over NSG equal pieces. Each point is sampled through Water_UatXYZ, with MyST passed as both
    ''' stage arguments. The result is 0 when the endpoints coincide or when any step throws.
    ''' </summary>
    Public Function Water_LineF(ByVal MyN As Integer, ByRef GWT As GroundWater, ByRef MyW As Wall, ByRef MyST As Stage,
                                ByVal X1 As Double, ByVal Y1 As Double,
                                ByVal X2 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef DS1 As DesignSection) As Double

        'Evaluates the water pressure load on a line defined by X1,Y1 and X2,Y2

        Dim L, DXS, Fi, Fi1, Fc As Double
        Dim XS, XE, YS, DYS, Slope, Grad As Double
        Dim JJt, I, NSG As Integer


        L = Sqrt(((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2))

        Try
            ' NSG is L/DX+1 rounded to the nearest integer, so any positive DX gives at least one
            ' piece. For example, L = 5 and DX = 0.1 give NSG = 51 and DXS ≈ 0.098. A DX of zero
            ' makes the quotient infinite or NaN, CInt throws, and the Catch returns 0.
            NSG = CInt(L / DX + 1)
            If NSG = 0 Then JJt = JJt
            DXS = L / NSG

            XS = X1
            YS = Y1
            ' Fi always holds the pressure at the start of the current piece, and each loop moves
            ' it forward, so every point is evaluated once.
            Fi = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XS, YS, 0, MyU, MyI, DS1)
            If X1 = X2 And Y1 <> Y2 Then
                'on a vertical line
                Slope = (Y2 - Y1)
                XE = XS
                ' Gives DXS the sign of Y2 - Y1 so the loop walks toward Y2 whether the line runs
                ' up or down. The force term uses Abs(DXS), so the load stays positive either way.
                DXS = DXS * (Y2 - Y1) / Abs(Y2 - Y1)
                For JJt = 1 To NSG
                    DYS = YS + DXS
                    Fi1 = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XE, DYS, 0, MyU, MyI, DS1)
                    Fc = Fc + (Fi1 + Fi) * Abs(DXS) / 2
                    YS = DYS
                    Fi = Fi1
                Next

            ElseIf Y1 = Y2 And X1 <> X2 Then
                'on a horizontal line
                Slope = (X2 - X1)
                DYS = YS
                DXS = DXS
                For JJt = 1 To NSG
                    ' Steps by (X2 - X1)/NSG, which carries the direction, while the weight DXS
                    ' stays the positive piece length.
                    XE = XS + Slope / NSG
                    Fi1 = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XE, DYS, 0, MyU, MyI, DS1)
                    Fc = Fc + (Fi1 + Fi) * DXS / 2
                    XS = XE
                    Fi = Fi1
                Next
            ElseIf X1 <> X2 And Y1 <> Y2 Then
                'on a sloping line
                Grad = (Y2 - Y1) / (X2 - X1)
                Slope = (X2 - X1)
                For JJt = 1 To NSG
                    ' Each point is computed from X1 instead of by accumulating, so rounding does
                    ' not drift and the last point lands on X2. Y follows the straight line
                    ' through Grad, and the weight DXS is the length along the slope, not the X
                    ' step.
                    XE = X1 + JJt * Slope / NSG
                    DYS = Y1 + Grad * (XE - X1)
                    Fi1 = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XE, DYS, 0, MyU, MyI, DS1)
                    Fc = Fc + (Fi1 + Fi) * DXS / 2
                    XS = XE
                    YS = DYS
                    Fi = Fi1
                Next
            Else
                'error
                Fc = 0.0#
            End If

        Catch ex As Exception
            Fc = 0.0#
        End Try

        Return Fc
    End Function

    ''' <summary>
    ''' Vertical-line form that integrates from Y1 to Y2 at X1. It uses the right-side water and
    ''' wall (index 1) when the section has a right wall and X1 is at or past either that wall's X +
    ''' W or the first right-side surface point; otherwise it uses index 0. The left stage
    ''' DS.Stages(MyN) is passed in both cases.
    ''' </summary>
    Public Function Water_LineF(ByVal MyN As Integer, ByVal X1 As Double,
                                ByVal Y1 As Double,
                                ByVal Y2 As Double, ByVal DX As Double, ByRef DS As DesignSection, ByRef MyI As ProjectInformation) As Double
        Dim JJ As Integer
        JJ = 0
        If DS.UseRightWall = True Then
            If X1 >= DS.MyWall(1).X + DS.MyWall(1).W Or X1 >= DS.StagesR(MyN).SurfaceR(0).X Then
                JJ = 1
            End If
        End If

        Dim R_Val As Double = Water_LineF(MyN, DS.Water(JJ), DS.MyWall(JJ), DS.Stages(MyN), X1, Y1, X1, Y2, DX, DS.ProjectInfo.UnitSystem, DS.ProjectInfo, DS)
        Return R_Val
    End Function

    ''' <summary>
    ''' Pore pressure at (X, Y). User pore-pressure lines take priority; if reading them throws, the
    ''' mode-based calculation below is used instead.
    ''' </summary>
    Public Function Water_UatXYZ(ByVal MyN As Integer, ByRef GWT As GroundWater, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySTF As Stage, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef DS As DesignSection) As Double
        'calculates the water pressure at a given location
        Dim Convs As Double

        Try
            If GWT.UsePorePressureLines(MyN) Then
                'user has defined pore pressure distribution
                Return DS.PorePressureLines(0).ReturnWaterUAtXZ(MyN, X, Y, DS, DS.PorePressureLines, 0)
            End If
        Catch ex As Exception

        End Try

        ' Convs is the divisor for unit weight times depth. It is 1000 for unit system 1 and
        ' 1/ConvG (that is, multiplying by ConvG) for unit systems 2 and above; any other value
        ' keeps 1000.
        Convs = 1000.0#
        Select Case MyU
            Case 1
                Convs = 1000.0#
            Case Is >= 2
                Convs = 1.0# / MyI.ConvG
        End Select

        ' Modes 1 and 2 compute the same hydrostatic pressure. A mode outside 1 to 4 leaves the
        ' function at its default of 0.
        Select Case GWT.Mode(MyN)
            Case 1
                'constant head
                If X >= MyW.X + MyW.W Then
                    ' Points at or right of the wall's X + W use the excavation-side level Zexc,
                    ' and other points use Z. Pressure is g times the depth below that level,
                    ' clamped to 0 above it; e.g. Zexc = 10, Y = 7, g = 9.81 and unit system 1
                    ' give 3 × 9.81 / 1000 = 0.02943.
                    Water_UatXYZ = Max(GWT.Zexc(MyN) - Y, 0) * GWT.g / Convs
                Else
                    Water_UatXYZ = Max(GWT.Z(MyN) - Y, 0) * GWT.g / Convs
                End If

                Try
                    ' A custom surface replaces the level with its elevation at X on both sides of
                    ' the wall. If reading it fails, the level-based value stays.
                    If GWT.UseCustomSurface(MyN) Then
                        Water_UatXYZ = GWT.CustomSurface(MyN).Y_Surface(X)
                        Water_UatXYZ = Max(Water_UatXYZ - Y, 0) * GWT.g / Convs
                    End If
                Catch ex As Exception

                End Try

            Case 2
                If X >= MyW.X + MyW.W Then
                    Water_UatXYZ = Max(GWT.Zexc(MyN) - Y, 0) * GWT.g / Convs
                Else
                    Water_UatXYZ = Max(GWT.Z(MyN) - Y, 0) * GWT.g / Convs
                End If
                Try
                    If GWT.UseCustomSurface(MyN) Then
                        Water_UatXYZ = GWT.CustomSurface(MyN).Y_Surface(X)
                        Water_UatXYZ = Max(Water_UatXYZ - Y, 0) * GWT.g / Convs
                    End If
                Catch ex As Exception

                End Try
            ' The calculated flag is read from MyST while the node grid comes from MySTF.Pwp; any
            ' failure gives 0.
            Case 3
                'flow net solution
                If MyST.FlowNetIsCalculated Then
                    Try
                        Water_UatXYZ = U_FlowNetXYZ(MyN, MySTF.Pwp, MyW, GWT, X, Y, MyU, MyI)
                    Catch ex As Exception
                        Water_UatXYZ = 0.0#
                    End Try
                Else
                    Water_UatXYZ = 0.0#
                End If
            Case 4
                Try
                    ' Custom mode reads from the MySTF stage, and a failure gives 0.
                    Water_UatXYZ = Water_Custom_UatXZ(MyN, MyW, MySTF, X, Y)

                Catch ex As Exception
                    Water_UatXYZ = 0.0#
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Design-section form. It picks side index JJt the same way as the line-force overloads, then
    ''' uses that side's level (Z/Zexc) and wall geometry. The mode, unit weight g and custom
    ''' surface always come from the left water record Water(0).
    ''' </summary>
    Public Function Water_UatXYZ(ByVal MyN As Integer, ByRef DS As DesignSection, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef MyI As ProjectInformation) As Double
        'calculates the water pressure at a given location
        Dim Convs As Double
        Dim JJt, MyU As Integer

        Try
            If DS.Water(0).UsePorePressureLines(MyN) Then
                'user has defined pore pressure distribution
                Return DS.PorePressureLines(0).ReturnWaterUAtXZ(MyN, X, Y, DS, DS.PorePressureLines, 0)
            End If
        Catch ex As Exception

        End Try

        Convs = 1000.0#
        JJt = 0
        ' MyU is taken from the project's unit system here instead of being passed in; MyI still
        ' supplies ConvG.
        MyU = DS.ProjectInfo.UnitSystem
        Select Case MyU
            Case 1
                Convs = 1000.0#
            Case Is >= 2
                Convs = 1.0# / MyI.ConvG
        End Select
        If DS.UseRightWall = True Then
            If X >= DS.MyWall(1).X + DS.MyWall(1).W Or X >= DS.StagesR(MyN).SurfaceR(0).X Then
                JJt = 1
            End If
        End If

        Select Case DS.Water(0).Mode(MyN)
            Case 1
                'constant head
                If X >= DS.MyWall(JJt).X + DS.MyWall(JJt).W Then
                    Water_UatXYZ = Max((DS.Water(JJt).Zexc(MyN) - Y), 0) * DS.Water(0).g / Convs
                Else
                    Water_UatXYZ = Max((DS.Water(JJt).Z(MyN) - Y), 0) * DS.Water(0).g / Convs
                End If
                Try
                    If DS.Water(0).UseCustomSurface(MyN) Then
                        Water_UatXYZ = DS.Water(0).CustomSurface(MyN).Y_Surface(X)
                        Water_UatXYZ = Max(Water_UatXYZ - Y, 0) * DS.Water(0).g / Convs
                    End If
                Catch ex As Exception

                End Try

            Case 2
                If X >= DS.MyWall(JJt).X + DS.MyWall(JJt).W Then
                    Water_UatXYZ = Max((DS.Water(JJt).Zexc(MyN) - Y), 0) * DS.Water(0).g / Convs
                Else
                    Water_UatXYZ = Max((DS.Water(JJt).Z(MyN) - Y), 0) * DS.Water(0).g / Convs
                End If
                Try
                    If DS.Water(0).UseCustomSurface(MyN) Then
                        Water_UatXYZ = DS.Water(0).CustomSurface(MyN).Y_Surface(X)
                        Water_UatXYZ = Max(Water_UatXYZ - Y, 0) * DS.Water(0).g / Convs
                    End If
                Catch ex As Exception

                End Try
            Case 3
                'flow net solution
                If DS.Stages(MyN).FlowNetIsCalculated Then
                    Try
                        ' The grid is always the left stage's Pwp, where
                        ' Solve_FiniteDifferenceFlow_2WALLS stores it, combined with the wall and
                        ' water record of the chosen side.
                        Water_UatXYZ = U_FlowNetXYZ(MyN, DS.Stages(MyN).Pwp, DS.MyWall(JJt), DS.Water(JJt), X, Y, MyU, MyI)
                    Catch ex As Exception
                        Water_UatXYZ = 0.0#
                    End Try
                Else
                    Water_UatXYZ = 0.0#
                End If
            Case 4
                Try
                    ' The right side uses the right wall and the right-stage record from StagesR.
                    If JJt = 0 Then
                        Water_UatXYZ = Water_Custom_UatXZ(MyN, DS.MyWall(0), DS.Stages(MyN), X, Y)
                    ElseIf JJt = 1 Then
                        Water_UatXYZ = Water_Custom_UatXZ(MyN, DS.MyWall(1), DS.StagesR(MyN), X, Y)
                    End If
                Catch ex As Exception
                    Water_UatXYZ = 0.0#
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Returns the water force on the vertical span yb–yt at xs and writes the elevation of its
    ''' resultant into F_Elev. Free water above the ground surface is handled in closed form with
    ''' unit weight g × ConvG. Parts below ground go through Water_LineF_and_F_Elevation at a 0.1
    ''' step, so they follow the section's pore-pressure model. F_Elev is left unchanged when the
    ''' whole span is above the water level.
    ''' </summary>
    Public Function Water_between_two_points(ByRef DS As DesignSection, ByRef MyN As Integer, ByRef xs As Double, ByVal yb As Double, ByVal yt As Double, ByRef F_Elev As Double) As Double

        'Where yt is above yb
        'location xs, y
        Dim SurfaceLEys, ytemp, WaterElev As Double
        Dim PressureAtyb As Double
        Dim PressureAtyt As Double
        Dim PressureAtyb2 As Double
        Dim Area As Double
        Dim ya_Pressure As Double
        Dim yb_Pressure As Double
        Dim FE1 As Double
        Dim FE2 As Double
        Dim UseRightWall As Integer 'which wall to use
        Dim gamww As Double

        UseRightWall = 0

        SurfaceLEys = Y_SurfaceGeneral(MyN, xs, DS)
        WaterElev = Water_EL(MyN, xs, DS, UseRightWall)
        gamww = DS.Water(0).g * (DS.ProjectInfo.ConvG)
        ' The swap lets callers pass the two ends in either order.
        If yt < yb Then
            'if top elevation is below the bottom elevation... switch
            ytemp = yt
            yt = yb
            yb = ytemp
        End If

        If yb > WaterElev Then
            'above the water table = no pressure
            Water_between_two_points = 0

            Exit Function
        End If

        If yt > WaterElev Then
            ' The whole wet span is above ground, so the load is a hydrostatic triangle from the
            ' water level down to yb. For example, WaterElev = 10, yb = 4 and gamww = 10 give
            ' pressure 60, force 180 and a resultant at 4 + 6/3 = 6.
            If yb >= SurfaceLEys Then
                PressureAtyb = (WaterElev - yb) * gamww
                F_Elev = yb + ((WaterElev - yb) / 3)
                Area = (PressureAtyb * (WaterElev - yb)) / 2
            Else
                ' When the ground is above the water level, everything wet is below ground, so
                ' only yb up to WaterElev is integrated numerically.
                If SurfaceLEys > WaterElev Then
                    Area = Water_LineF_and_F_Elevation(MyN, xs, yb, WaterElev, 0.1, DS, DS.ProjectInfo, F_Elev)
                Else
                    ' When the ground is below the water level, the load is a free-water triangle
                    ' from the ground up to the water level plus the integrated part below ground.
                    ' The two resultants are combined as a force-weighted average, and a total
                    ' force of 0 sets F_Elev = 0.
                    ya_Pressure = (WaterElev - SurfaceLEys) * gamww * (WaterElev - SurfaceLEys) / 2
                    FE1 = SurfaceLEys + ((WaterElev - SurfaceLEys) / 3)
                    yb_Pressure = Water_LineF_and_F_Elevation(MyN, xs, yb, SurfaceLEys, 0.1, DS, DS.ProjectInfo, FE2)

                    If (ya_Pressure + yb_Pressure) = 0 Then
                        Area = 0
                        F_Elev = 0
                    Else
                        F_Elev = (FE1 * ya_Pressure + FE2 * yb_Pressure) / (ya_Pressure + yb_Pressure)
                        Area = ya_Pressure + yb_Pressure
                    End If
                End If
            End If
        Else
            ' The span is fully below the water level and above ground, so the load is a trapezoid
            ' between the end pressures. Its centroid comes from Find_Centroid_TrapezoidVals.
            If yb >= SurfaceLEys Then
                ya_Pressure = (WaterElev - yt) * gamww
                yb_Pressure = (WaterElev - yb) * gamww
                Area = (ya_Pressure + yb_Pressure) * (yt - yb) / 2
                Find_Centroid_TrapezoidVals(xs, yt, xs, ya_Pressure, yb, yb_Pressure, xs, F_Elev)
            Else
                If SurfaceLEys > WaterElev Then
                    Area = Water_LineF_and_F_Elevation(MyN, xs, yb, yt, 0.1, DS, DS.ProjectInfo, F_Elev)
                Else
                    ' The load is a free-water trapezoid from the ground up to yt plus numerical
                    ' integration from yb to the ground. These are combined by the same weighted
                    ' average as above.
                    PressureAtyt = (WaterElev - yt) * gamww
                    PressureAtyb2 = (WaterElev - SurfaceLEys) * gamww
                    ya_Pressure = ((PressureAtyt + PressureAtyb2) * (yt - SurfaceLEys) / 2)
                    Find_Centroid_TrapezoidVals(xs, yt, xs, PressureAtyt, SurfaceLEys, PressureAtyb2, xs, FE1)

                    yb_Pressure = Water_LineF_and_F_Elevation(MyN, xs, yb, SurfaceLEys, 0.1, DS, DS.ProjectInfo, FE2)

                    If (ya_Pressure + yb_Pressure) = 0 Then
                        Area = 0
                        F_Elev = 0
                    Else
                        F_Elev = (FE1 * ya_Pressure + FE2 * yb_Pressure) / (ya_Pressure + yb_Pressure)
                        Area = ya_Pressure + yb_Pressure
                    End If
                End If
            End If
        End If

        Water_between_two_points = Area
    End Function


    ''' <summary>
    ''' Uses the same trapezoid-rule integration as Water_LineF and also sets F_Elev through
    ''' Find_Centroid_TrapezoidVals. The centroid uses only the two end pressures, so the resultant
    ''' elevation assumes a linear distribution between them. On an exception the force is 0 and
    ''' F_Elev keeps any earlier value.
    ''' </summary>
    Public Function Water_LineF_and_F_Elevation(ByVal MyN As Integer, ByRef GWT As GroundWater, ByRef MyW As Wall, ByRef MyST As Stage, ByVal X1 As Double, ByVal Y1 As Double,
        ByVal X2 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef DS1 As DesignSection, ByRef F_Elev As Double) As Double

        'Evaluates the water pressure load on a line defined by X1,Y1 and X2,Y2

        Dim L, DXS, Fi, Fi1, Fc As Double
        Dim XS, XE, YS, DYS, Slope, Grad As Double
        Dim JJt, I, NSG As Integer
        Dim FiF As Double
        Dim Fi1F As Double

        L = Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)

        Try
            NSG = CInt(L / DX + 1)
            If NSG = 0 Then JJt = JJt
            DXS = L / NSG

            XS = X1
            YS = Y1
            Fi = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XS, YS, 0, MyU, MyI, DS1)
            ' FiF keeps the start pressure because Fi is overwritten as the loop advances.
            FiF = Fi
            If X1 = X2 And Y1 <> Y2 Then
                'on a vertical line
                Slope = (Y2 - Y1)
                XE = XS
                DXS *= (Y2 - Y1) / Abs(Y2 - Y1)
                For JJt = 1 To NSG
                    DYS = YS + DXS
                    Fi1 = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XE, DYS, 0, MyU, MyI, DS1)
                    Fc += (Fi1 + Fi) * Abs(DXS) / 2
                    YS = DYS
                    Fi = Fi1

                Next

            ElseIf Y1 = Y2 And X1 <> X2 Then
                'on a horizontal line
                Slope = (X2 - X1)
                DYS = YS
                DXS = DXS
                For JJt = 1 To NSG
                    XE = XS + Slope / NSG
                    Fi1 = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XE, DYS, 0, MyU, MyI, DS1)
                    Fc += (Fi1 + Fi) * DXS / 2
                    XS = XE
                    Fi = Fi1
                Next
            ElseIf X1 <> X2 And Y1 <> Y2 Then
                'on a sloping line
                Grad = (Y2 - Y1) / (X2 - X1)
                Slope = (X2 - X1)
                For JJt = 1 To NSG
                    XE = X1 + JJt * Slope / NSG
                    DYS = Y1 + Grad * (XE - X1)
                    Fi1 = Water_UatXYZ(MyN, GWT, MyW, MyST, MyST, XE, DYS, 0, MyU, MyI, DS1)
                    Fc += (Fi1 + Fi) * DXS / 2
                    XS = XE
                    YS = DYS
                    Fi = Fi1
                Next
            Else
                'error
                Fc = 0.0#
            End If
            ' After the loop, Fi1 is the pressure at the last point, the (X2, Y2) end. When the
            ' endpoints coincide the loop is skipped and Fi1 stays 0.
            Fi1F = Fi1
            Find_Centroid_TrapezoidVals(X1, Y1, X2, FiF, Y2, Fi1F, X1, F_Elev)

        Catch ex As Exception
            Fc = 0.0#
        End Try

        Return Fc
    End Function

    ''' <summary>
    ''' Vertical-line form with the same side choice as the Water_LineF overload; F_Elev is passed
    ''' through to the caller.
    ''' </summary>
    Public Function Water_LineF_and_F_Elevation(ByVal MyN As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef DS As DesignSection, ByRef MyI As ProjectInformation, ByRef F_Elev As Double) As Double
        Dim JJ As Integer

        JJ = 0
        If DS.UseRightWall = True Then
            If X1 >= DS.MyWall(1).X + DS.MyWall(1).W Or X1 >= DS.StagesR(MyN).SurfaceR(0).X Then
                JJ = 1
            End If
        End If
        Dim R_Val As Double = Water_LineF_and_F_Elevation(MyN, DS.Water(JJ), DS.MyWall(JJ), DS.Stages(MyN), X1, Y1, X1, Y2, DX, DS.ProjectInfo.UnitSystem, DS.ProjectInfo, DS, F_Elev)

        Return R_Val
    End Function

    ''' <summary>
    ''' Builds the two-wall seepage grid in MyST.Pwp, fixes heads and iterates the finite-difference
    ''' solution. It then derives pore pressures, wall pressures and flows. YIndFlow is filled by
    ''' the grid setup and gives, for each column, the row of the node marked with a defined head,
    ''' so the setup must run first.
    ''' </summary>
    Public Sub Solve_FiniteDifferenceFlow_2WALLS(ByVal MyN As Integer, ByVal Niter As Integer, ByRef MyW() As Wall, ByRef MyST As Stage, ByRef MySTR As Stage, ByRef GWT As GroundWater, ByRef GWTR As GroundWater, ByRef GRF As GraphSetting, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByVal MyB As Boring, ByRef UseCustomLineMode As Boolean)
        'Purpose: set up the finite difference nodes for flow and iterate
        Dim J As Integer
        Dim LeftW As Integer
        Dim RighW As Integer
        Dim CenterRightW As Integer
        Dim CenterLeftW As Integer
        Dim JJy, JJR As Integer
        Dim YIndFlow() As Integer = Nothing

        Try

            Set_GroundWaterGrid_2WALLS(MyN, MyW, MyST, MySTR, MyST.Pwp, GWT, GWTR, GRF, YIndFlow, LeftW, CenterLeftW, RighW, CenterRightW, JJy, JJR, MySoils, tempUserCode, MyB, DS, UseCustomLineMode)
            Set_FullFlowNodes_2WALLS(MyN, MyW, MyST.Pwp, GWT, GWTR, YIndFlow, LeftW, CenterLeftW, RighW, CenterRightW, JJy, JJR, MyST.WallIsActive, MySTR.WallIsActive)
            Set_DefaultFlowBoundaries_2WALLS(MyN, MyW, MyST, MySTR, MyST.Pwp, GWT, GWTR, LeftW, CenterLeftW, RighW, CenterRightW, JJy, JJR)

            ' These four wall-related columns are marked here, and the loop below marks the
            ' YIndFlow node in every column, including these four.
            MyST.Pwp(CenterLeftW, YIndFlow(CenterLeftW)).DefinedHead = True
            MyST.Pwp(LeftW, YIndFlow(LeftW)).DefinedHead = True
            MyST.Pwp(JJy, YIndFlow(JJy)).DefinedHead = True
            MyST.Pwp(CenterRightW, YIndFlow(CenterRightW)).DefinedHead = True

            Dim JJz As Integer = MyST.Pwp.GetUpperBound(0)
            For J = 0 To MyST.Pwp.GetUpperBound(0)
                MyST.Pwp(J, YIndFlow(J)).DefinedHead = True
            Next

            ' The flag is set only after the iterations finish, and Water_UatXYZ mode 3 returns 0
            ' until it is True.
            Perform_FiniteDifferenceFlowIterations(MyST.Pwp, Niter, YIndFlow)
            MyST.FlowNetIsCalculated = True

            PlaceU_FiniteDifferenceFlow(MyST.Pwp, GWT, MyU, DS.ProjectInfo)

            U_Wall_FlowNet_2WALLS(MyN, MyST.Pwp, GWT, GWTR, MyST, MySTR, MyW, MyU, DS.ProjectInfo)

            CalculateWaterFlows(MyN, MyST.Pwp, GWT, YIndFlow, LeftW, CenterLeftW, RighW, CenterRightW, JJy, JJR, DS)
        Catch ex As Exception
            ' Any failure, including one in the steps after the flag was set, clears the flag, so
            ' flow-net mode falls back to 0 pressure.
            MyST.FlowNetIsCalculated = False

        End Try

    End Sub

End Module
