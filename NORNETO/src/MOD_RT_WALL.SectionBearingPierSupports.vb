Option Strict Off
Option Explicit On
Imports System.Math
Partial Module MOD_RT_WALL

    ''' <summary>
    ''' Finds the EI at each wall elevation EL(i) from the width of the RT wall outline at that
    ''' elevation. The left edge comes from the points before the top index, the right edge from the
    ''' points between the top and bottom indices.
    ''' </summary>
    Public Sub SetUpRT_WallEI(ByVal W As Wall, ByRef nST As Integer, ByRef R As RT_Wall, ByRef Mx As Double(), ByRef MyI As MODprojectInfo.ProjectInformation)
        '--------------------------------------------------------------------------------
        ' Purpose:
        ' --------
        ' Find section EI's for wall width geometry, to use with Custom Line Mode
        ' Code Created
        ' ------------
        ' 9/2/2010
        '--------------------------------------------------------------------------------
        Dim i As Integer
        Dim Iy As Integer
        Dim I0 As Integer = 0
        Dim ItopWall As Integer
        Dim Ibot As Integer
        Dim I1 As Integer
        Dim Y2 As Double
        Dim Y1 As Double
        Dim slope1 As Double
        Dim UseSlope As Double
        Dim x2 As Double
        Dim x1 As Double
        Dim dx1() As Double
        Dim dx2() As Double
        '
        ' Find index of top of this wall
        '
        For i = 0 To R.x.GetUpperBound(0)
            ' Top and bottom are found by exact elevation match. If no point matches, the index
            ' stays 0.
            If R.y(i) = W.Top Then
                ItopWall = i
                Exit For
            End If
        Next
        '
        ' Find index of bottom of this wall
        '
        I1 = ItopWall + 1
        For i = I1 To R.x.GetUpperBound(0)
            If R.y(i) = W.Top - W.L Then
                Ibot = i
                Exit For
            End If
        Next
        '
        ' Find mid-point at each Elwall location, for this wall, at this stage
        '
        ReDim dx1(W.Nd)
        ReDim dx2(W.Nd)
        '
        ' From Top of Wall to peak
        For Iy = I0 To ItopWall - 1
            Y1 = R.y(Iy)
            x1 = R.x(Iy)
            '
            Y2 = R.y(Iy + 1)
            x2 = R.x(Iy + 1)
            ' Horizontal segments are skipped, since their slope is zero and cannot give x from y.
            If Y1 <> Y2 Then
                UseSlope = Asin(1)
                Try
                    slope1 = (Y2 - Y1) / (x2 - x1)
                    UseSlope = Atan(slope1)
                Catch ex As Exception
                    UseSlope = Asin(1)
                End Try
                For i = 0 To W.Nd
                    ' Only elevations inside the rising range Y1..Y2 of the segment are set, so
                    ' each dx1 comes from the segment that contains it.
                    If W.EL(i) <= Y2 And W.EL(i) >= Y1 Then
                        If x2 <> x1 Then
                            dx1(i) = x1 + (W.EL(i) - Y1) / slope1    ' gives us x, given current Y
                        Else
                            dx1(i) = x1
                        End If
                    End If
                Next
            End If
        Next
        '
        Y1 = R.y(I1)
        Iy = I1
        Y2 = R.y(Iy + 1)
        For Iy = I1 To Ibot - 1
            Y1 = R.y(Iy)
            x1 = R.x(Iy)
            '
            Y2 = R.y(Iy + 1)
            x2 = R.x(Iy + 1)
            If Y1 <> Y2 Then
                UseSlope = Asin(1)
                Try
                    slope1 = (Y2 - Y1) / (x2 - x1)
                    UseSlope = Atan(slope1)
                Catch ex As Exception
                    UseSlope = Asin(1)
                End Try
                For i = 0 To W.Nd
                    ' Only elevations inside the range of the segment are set, so each dx2
                    ' comes from the segment that contains it.
                    If W.EL(i) <= Max(Y1, Y2) And W.EL(i) >= Min(Y1, Y2) Then
                        If x2 <> x1 Then
                            dx2(i) = x1 + (W.EL(i) - Y1) / slope1   ' gives us x, given current Y
                        Else
                            dx2(i) = x1
                        End If
                    End If
                Next
            End If
        Next
        '
        ' Now we have X-values corresponding to each ELWall
        '
        For i = 0 To W.Nd
            ' The section depth is the horizontal distance between the two edges at that
            ' elevation. The width S and the depth are both scaled by ConvLD before I_rect.
            W.EI(i, nST) = I_rect(W.S * MyI.ConvLD, MyI.ConvLD * Abs(dx2(i) - dx1(i))) * W.Econc
        Next
    End Sub
    Function RT_Wall_SectionVertical(ByRef R As RT_Wall, ByRef gWall As Double, ByRef x As Double, Ylimit As Double, UseYLimB As Boolean) As Object
        'Returns only the positive value of the X limits, at the given X-value
        ' This is good for quick calculation of width, excavation area, etc, 
        ' For Moment and Force contribution from soil/water return the object,
        ' which returns a list of strings and doubles, so you can create these results, in a facade, as a string,
        ' which you can pass back and interpret later, as one or more forces...
        '
        Dim i As Integer
        Dim Area As Double
        Dim Y() As Double
        Dim YisOK As Boolean
        '
        Area = 0
        '
        YisOK = Mod_Math.Inter_ClosedPath_MultiYatX(R.x, R.y, Y, x, False)
        If YisOK Then
            '
            ' No moments for now, just width, so no distances are calculated
            '
            ' Max below limit is limit
            If UseYLimB Then
                For i = 0 To Y.GetUpperBound(0)
                    ' Clamping to Ylimit cuts off the part below the limit. For example, crossings
                    ' 10 and 4 with a limit of 6 give a length of 4.
                    Y(i) = Max(Y(i), Ylimit)
                Next
            End If
            '
            For i = 0 To Y.GetUpperBound(0) Step 2
                Area = Area + Abs(Y(i + 1) - Y(i))
            Next
        End If

        Return Area * gWall

    End Function
    ''' <summary>
    ''' Net weight of the section at x: the section weight of each inside segment minus the change
    ''' in neutral vertical stress across that segment.
    ''' </summary>
    Function RT_Wall_SectionW_NET(ByRef R As RT_Wall, ByRef gWall As Double, ByRef x As Double, UseYLimB As Boolean, ByVal MyN As Integer,
                              Y As Double,
                              ELW As Double, u As Double,
                              ByRef MyST As Stage, ByRef MyB As Boring, ByRef MyW As Wall, AddWaterAboveY As Boolean,
                              MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection) As Double
        'Returns only the positive value of the X limits, at the given X-value
        ' This is good for quick calculation of width
        '
        ' 1/4/2015 - added user limit. The portion of the loop that is above this limit 
        ' is 
        '
        Dim i As Integer
        Dim Area As Double
        Dim K As Integer
        Dim Ys() As Double
        Dim YisOK As Boolean
        Dim FWnet1 As Double
        Dim FWnet2 As Double
        Dim UseYLim As Double = Y
        Area = 0
        '
        YisOK = Mod_Math.Inter_ClosedPath_MultiYatX(R.x, R.y, Ys, x, False)
        If YisOK Then
            '
            ' No moments for now, just width, so no distances are calculated
            ' Max below limit is limit
            '
            K = Ys.GetUpperBound(0)
            ' With an odd number of crossings (upper bound 2, 4, ... 10), the first one is dropped
            ' so the rest pair up. For example, crossings 12, 8, 3 become 8, 3.
            If K = 2 Or K = 4 Or K = 6 Or K = 8 Or K = 10 Then
                ' Do an array shift
                '
                For i = 0 To K - 1
                    Ys(i) = Ys(i + 1)
                Next
                ReDim Preserve Ys(K - 1)
                K = K - 1
            End If
            '
            If UseYLimB = True Then
                For i = 0 To Ys.GetUpperBound(0)
                    ' Crossings below the limit Y are raised to Y, so the part under Y adds
                    ' nothing.
                    Ys(i) = Max(Ys(i), UseYLim)
                Next
            End If

            For i = 0 To Ys.GetUpperBound(0) Step 2
                Area = Area + Abs(Ys(i + 1) - Ys(i)) * gWall
                '
                ' Ignore "AddWaterAboveY" for now
                '
                FWnet1 = SVE_RTneutral(MyN, x, Ys(i), ELW, 0, MyST, MyB, MyW, True, MyU, MySoils, DS, R)
                FWnet2 = SVE_RTneutral(MyN, x, Ys(i + 1), ELW, 0, MyST, MyB, MyW, True, MyU, MySoils, DS, R)
                Area += -Abs(FWnet2 - FWnet1)
            Next
        End If
        '
        Return Area

    End Function
    ''' <summary>
    ''' Vertical effective stress at (X, Y) with the surface at X, divided by UW. The argument u is
    ''' subtracted afterwards, so u must already be in the divided units.
    ''' </summary>
    Function SVE_RTneutral(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal ELW As Double, ByVal u As Double, ByRef MyST As Stage, ByRef MyB As Boring, ByRef MyW As Wall, ByVal AddWaterAboveY As Boolean, MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef R As RT_Wall) As Double
        '
        Dim Soilzones As Double
        Dim LastElWall As Integer
        Dim SoilAbove As Double
        Dim bY As Integer
        Dim ELsoil As Double
        Dim AboveY As Integer
        Dim ELwall As Integer
        Dim ELupper As Integer
        Dim YgroundAtX As Double
        Dim Ilayer As Integer
        Dim Ylayer As Integer
        Dim Soilzones1 As Double
        ' For MyU = 1 the sums are divided by 1000. For MyU >= 2, dividing by UW is the same as
        ' multiplying by ConvG.
        Dim UW As Double = 1000
        Select Case MyU
            Case 1
                UW = 1000
            Case Is >= 2
                UW = 1 / DS.ProjectInfo.ConvG
        End Select
        '
        ' Assumes the first two layers are the top layers in the boring
        ' which is always the case for RT walls and boings
        '
        ' UNITS --------------------->/projectInfo%.ConvG
        LastElWall = MyB.Nlayers
        YgroundAtX = Y_Surface(MyN, X, MyST, MyW, R)
        ' A point at or above the ground has no overburden and returns 0.
        If Y >= YgroundAtX Then
            SVE_RTneutral = 0
        Else
            If LastElWall = 1 Then
                Soilzones = (YgroundAtX - Y) * MySoils(MyB.Layers(1)).gt / UW    ' there should be only one ELSoil
                ' If has a well...
                If ELW < YgroundAtX And Y < ELW Then
                    Soilzones = Soilzones - (YgroundAtX - ELW) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd) / UW
                End If
                If ELW < Y Then
                    Soilzones = Soilzones - (YgroundAtX - Y) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd) / UW
                    ' We do NOT account for boyancy in any layers,it is handled separately in SUM_FORCES_RTwall option flag
                    ' Earlier "Account for Buoyancy" added force to equation, so the solution returned a smaller force moment
                End If
                SVE_RTneutral = Soilzones - u
            Else
                AboveY = 1
                ELwall = 1
                bY = 1
                ' Elevations are taken in descending order, with EL(1) as the top of the boring.
                ' Each flag keeps the last layer whose top is above the ground, above Y, or above
                ' the water table.
                For Ilayer = 1 To LastElWall
                    ELsoil = MyB.EL(Ilayer)
                    If YgroundAtX <= ELsoil Then AboveY = Ilayer
                    If Y < ELsoil Then bY = Ilayer
                    If ELW < ELsoil Then ELwall = Ilayer
                Next
                '
                ' Start if Y is BELOW top layer
                ' Y zones below Y - Use Gt, down to bottom layer, is EL(LastLay + 1)
                Soilzones = 0
                If bY > 1 Then
                    ' Need to add up the layers until Y is reached
                    For Ylayer = 1 To bY - 1
                        ' Full layers from the top of the boring down to layer bY, then the part
                        ' of layer bY above Y. For example, EL(1) = 0, EL(2) = -5, Y = -8, gt1 =
                        ' 110 and gt2 = 120 give 5*110 + 3*120 = 910.
                        Soilzones = Soilzones + (MyB.EL(Ylayer) - MyB.EL(Ylayer + 1)) * MySoils(MyB.Layers(Ylayer)).gt
                    Next
                    Soilzones = Soilzones + (MyB.EL(bY) - Y) * MySoils(MyB.Layers(bY)).gt
                Else
                    Soilzones = Soilzones + (MyB.EL(bY) - Y) * MySoils(MyB.Layers(bY)).gt
                End If
                '
                ' End if Y is BELOW top layer
                '
                ' Start if Y is ABOVE top layer
                '
                ' Zones above Y -  Use Gt, down to YgroundAtX - in top layer
                If YgroundAtX > MyB.EL(1) Then
                    Soilzones = Soilzones + (YgroundAtX - MyB.EL(1)) * MySoils(MyB.Layers(1)).gt
                End If
                '
                ' End if Y is ABOVE top layer
                '
                ' Start if SoilSurface is ABOVE top layer - subtract off that value
                ' Pos SoilAbove Zones
                '
                SoilAbove = 0
                ' When the ground is below the top of the boring, the soil between EL(1) and the
                ' ground is removed from the column.
                If YgroundAtX < MyB.EL(1) Then
                    If AboveY > 1 Then
                        For Ilayer = 1 To AboveY - 1
                            SoilAbove = SoilAbove + (MyB.EL(Ilayer) - MyB.EL(Ilayer + 1)) * MySoils(MyB.Layers(Ilayer)).gt
                        Next
                        SoilAbove = SoilAbove + (MyB.EL(AboveY) - YgroundAtX) * MySoils(MyB.Layers(AboveY)).gt
                    Else    ' SoilAbove is in the SAME layer as Y, so what we subtract off is just the rectangle, no buoyancy
                        SoilAbove = SoilAbove + (MyB.EL(AboveY) - YgroundAtX) * MySoils(MyB.Layers(AboveY)).gt
                    End If
                    Soilzones = Soilzones - SoilAbove   ' if YgroundAtX is in 1st layer, no change from the above soilzones
                End If
                '
                ' End if SoilSurface is ABOVE top layer
                '
                ' Now subtract inside ELsoil zones...includes BUOYANCY , Use Gd, same way
                ' Only do this for Y let than YGroundAtX
                ' 
                Soilzones1 = 0
                If ELW < YgroundAtX And Y < YgroundAtX Then
                    ELupper = MyB.EL.GetUpperBound(0)
                    For Ilayer = 1 To ELwall    ' INCLUDES the current layer at ELwall, either partly of in full
                        If Ilayer < ELupper Then
                            ' This is the overlap of the layer with the band from Y up to the
                            ' ground that lies below the water table. The last layer has no lower
                            ' elevation, so only ELW and Y bound it.
                            ELsoil = Min(MyB.EL(Ilayer), YgroundAtX) - Max(Max(ELW, MyB.EL(Ilayer + 1)), Y)
                        Else
                            ELsoil = Min(MyB.EL(Ilayer), YgroundAtX) - Max(ELW, Y)
                        End If
                        ' Layers wholly above the water or wholly below Y have a negative overlap.
                        ' Clamping it to zero keeps them out of the buoyancy sum.
                        ELsoil = Max(ELsoil, 0)
                        Soilzones1 = Soilzones1 + ELsoil * (MySoils(MyB.Layers(Ilayer)).gt - MySoils(MyB.Layers(Ilayer)).gd)
                    Next
                    '
                    ' Adds back the last LAYER when Y is above Layer 1
                    ' but Ground surface is above the top of layer 1
                    If YgroundAtX > MyB.EL(1) Then
                        Soilzones1 = Soilzones1 + (YgroundAtX - MyB.EL(1)) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd)
                    End If
                End If
                Soilzones = Soilzones - Soilzones1
                '
                ' SUBTRACT file value u = HW + ..., CAREFUL on headwall-= its not right yet
                '
                SVE_RTneutral = Soilzones / UW - u
            End If
        End If

        ' Add back ground water FORCE, only if Y is BELOW ground surface
        If AddWaterAboveY Then
            If ELW > YgroundAtX Then
                ' When the water table is above the ground, the weight of the free water over the
                ' surface is added.
                SVE_RTneutral = SVE_RTneutral + (ELW - YgroundAtX) * DS.Water(0).g / UW
            End If
        End If

    End Function
    ''' <summary>
    ''' Bearing capacity at base elevation Z for a base of width B. Stresses are taken at a point
    ''' offset one width B in direction LookDIR. Soil strength is averaged straight down from X. The
    ''' result is 0 whenever the base is above the ground at the offset point.
    ''' </summary>
    Public Function RT_Wall_BearingCapacity_qU(MyN As Integer, ByRef X As Double, ByRef B As Double, ByRef Z As Double, LookDIR As Double,
                                       ByRef MyW As Wall, ByRef R As RT_Wall,
                                       BetaDeg As Double, IsStrip As Boolean, IsCircle As Boolean, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MySoils() As Soil,
                                       MyB As Boring,
                                       ByRef tempUsercode As General_SoilCode, ByRef DS As DesignSection, ByRef MyU As Integer, ByRef OptionPassBearingCapFactorsToRTwall As Boolean, ByRef UseCustomLineMode As Boolean, ByRef Beff_bear As Double) As Object

        ' This is a copy of the function inside MOD_Footings
        ' but modified to give slightly different results
        ' during the design of the RT wall to account for adjustments that CANNOT happen during a noraml footing design
        ' such as parital water loss or parital embedment
        ' If the base of the footing is above the current surface elevation
        ' So that we can adjust the normal pressure normally, and increase FR as needed. This is done 
        '
        ' correses spondes to: RT Wall
        ' newly created from revisions in: Mod_Footings.vb
        Dim FR As Double
        Dim c As Double
        Dim YatX As Double
        Dim Pp As Double
        Dim R1 As Double
        Dim i As Integer
        Dim NumSlices As Double
        Dim MyG As Soil
        Dim Z1 As Double
        Dim E As Double
        '
        Dim MyG2 As Double
        ' The length is fixed at ten times the width. For example, B = 3 gives L = 30.
        Dim LD As Double = 10 * B
        Dim qN As Double
        Dim Pw As Double
        Dim YGroundAvgX As Double
        '
        YatX = X + B * LookDIR
        '
        Pw = MODwater.Y_water(MyN, GWT, YatX, MyW.X)
        qN = Water_UatXYZ(MyN, GWT, MyW, ST, ST, YatX, Z, 0, MyU, DS.ProjectInfo, DS)

        If UseCustomLineMode Then
            ' The equivalent boring is generated at the offset point before the stress calls. It
            ' is generated again at X before the soil sampling below, so this order has to stay.
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, YatX, DS, MyB, MySoils)
        End If
        '
        Pp = SVE(MyN, YatX, Z, Pw, qN, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempUsercode, False)
        YGroundAvgX = Y_Surface(MyN, YatX, ST, MyW, R)
        ' E is the embedment depth of the base below ground at the offset point. A negative value
        ' means the base sits above the ground.
        E = YGroundAvgX - Z  ' 5/30/19
        '
        ' No pressure means no BC
        '
        ' We CAN have a negative depth at X 5/24/19
        '
        If E < 0 Then
            Return 0
        Else

            qN = Water_UatXYZ(MyN, GWT, MyW, ST, ST, YatX, Z - B, 0, MyU, DS.ProjectInfo, DS)
            R1 = SVE(MyN, YatX, Z - B, Pw, qN, ST, MyB, MyW, True, MyU, MySoils, DS, True, False, tempUsercode, False)
            ' Average unit weight over one width below the base, taken from the stress gain. For
            ' example, Pp = 2000, R1 = 2240 and B = 2 give 120.
            MyG2 = (R1 - Pp) / B
            NumSlices = 20
            If UseCustomLineMode Then
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, MyB, MySoils)
            End If
            ' Find average angle of internal friction along the bearing base line
            ' Weighted by DISTANCE
            Z1 = Z - 0.001
            MyG = SoilAt_XYZ(MyN, X, Z1, ST, MyB, MyW, MySoils, tempUsercode, False, DS, False, False, False)
            FR += MyG.FR
            c += MyG.c
            For i = 1 To NumSlices
                Z1 = Z - B * i / (NumSlices)
                '
                ' We want to ignore the top-most point in these function calls
                ' Otherwise if on the border, ACTIVE SUPPORTS from the deep foundation
                ' could affect the density calculations and therefore the weighting algorithm
                ' to find the average angle of internal friction for the footing....
                ' The user does not know what spring numbers correspond to
                ' The edge. On the side view, we have a support on the edge, and on the front view
                ' we have anohter support at exactly the same spot...
                ' which, throws off our weighted average of the angle of internal friction
                '
                ' 6/22/19
                '
                MyG = SoilAt_XYZ(MyN, X, Z1, ST, MyB, MyW, MySoils, tempUsercode, False, DS, False, False, False)
                FR += MyG.FR
                c += MyG.c
            Next
            ' Convert c to psf so it is same units as qu & B.
            Select Case MyU
                Case 1
                    ' Are we IN KSF
                    c = c / 1000
                Case Is >= 2
                    ' Are we in kg/cm2
                    c = c * DS.ProjectInfo.ConvC
            End Select
            ' There are 21 samples: the base plus 20 slices down to Z - B. The units are converted
            ' before dividing, which is the same as converting the average.
            c = c / (NumSlices + 1)
            FR = FR / (NumSlices + 1)
            '
            If OptionPassBearingCapFactorsToRTwall = False Then
                Return BearingCapacityEquation_qU(Beff_bear, LD, True, False, E, BetaDeg, MyG2, c, FR, Pp)
            Else
                ' Uses the factors stored on R for this stage instead of letting the equation find
                ' them.
                Return BearingCapacityEquation_qU(Beff_bear, LD, True, False, E, BetaDeg, MyG2, c, FR, Pp, R.Nc(MyN), R.Nq(MyN), R.Ng(MyN), R.Fcs(MyN), R.Fqs(MyN), R.Fgs(MyN), R.Fcd(MyN), R.Fqd(MyN), R.Fgd(MyN), R.Fci(MyN), R.Fqi(MyN), R.Fgi(MyN))

            End If
        End If

    End Function

    ''' <summary>
    ''' A support counts as a pile only when all of these hold: same wall, not above the top of the
    ''' base (y(0) + Th), active this stage, optionally not prestressed, angle 60 to 120 inclusive,
    ''' and Type 2. Any exception gives False.
    ''' </summary>
    Public Function SupportIsPile(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef Windex As Integer, ByRef SP As Support, ByRef CheckPrestressB As Boolean) As Boolean
        Dim Isok As Boolean = False
        Try
            Dim MyY As Double = R.y(0) + R.Th
            '
            If SP.WallIndex <> Windex Then GoTo DoExit
            If SP.Z > MyY Then GoTo DoExit
            If SP.IsActive(MyN) = False Then GoTo DoExit
            If CheckPrestressB = True Then If SP.IsPrestressed(MyN) = True Then GoTo DoExit
            ' Make sure we are between 60 or 120 degrees...
            If SP.Angle < 60 Or SP.Angle > 120 Then GoTo DoExit
            If SP.Type <> 2 Then GoTo DoExit
            '
            ' If we make it here we have found a valid support/pile to use!!!
            '
            Isok = True
        Catch ex As Exception

        End Try
DoExit:
        Return Isok
    End Function

    Public Function SupportIsTiedown(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef Windex As Integer, ByRef SP As Support, ByRef CheckPrestressB As Boolean) As Boolean
        Dim Isok As Boolean = False
        Try
            Dim MyY As Double = R.y(0) + R.Th
            '
            If SP.WallIndex <> Windex Then GoTo DoExit
            If SP.Z > MyY Then GoTo DoExit
            If SP.IsActive(MyN) = False Then GoTo DoExit
            If CheckPrestressB = True Then If SP.IsPrestressed(MyN) = True Then GoTo DoExit
            ' Make sure we are between 60 or 120 degrees...
            If SP.Angle < 60 Or SP.Angle > 120 Then GoTo DoExit
            ' Types 1 to 4 are excluded. Every other rule is the same as for piles.
            If SP.Type = 1 Or SP.Type = 2 Or SP.Type = 3 Or SP.Type = 4 Then GoTo DoExit
            '
            ' If we make it here we have found a valid support/pile to use!!!
            '
            Isok = True
        Catch ex As Exception

        End Try
DoExit:
        Return Isok
    End Function
    Public Sub Calculate_PierType_SupportReactions(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef MyW As Wall, ByRef DS As DesignSection, ByRef ST As Stage, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef SP() As Support, ByRef Mnet As Double, ByRef Nres As Double, ByRef FXgroup As Double, ByRef DXgroup As Double, ByRef DR_Side As Integer, ByRef Windex As Integer, ByRef MyU As Integer, ByRef GWT As GroundWater, ByRef FX_PerM_Capacity As Double, ByRef UseCustomLineMode As Boolean)
        '
        ' DXgroup is in same comp2 as what its being used by, is not in the same units!!!
        '
        Dim i As Integer
        Dim ns As Integer
        Dim MyY As Double
        Dim iSP() As Integer
        Dim MN As Integer = -1
        Dim Length() As Double
        Dim A() As Double
        Dim Lfree() As Double
        Dim E() As Double
        Dim ANGrad() As Double
        Dim S() As Double
        Dim Kx() As Double
        Dim FXepPer() As Double
        Dim FXnet() As Double
        Dim FXepTot As Double
        Dim isOK As Boolean
        Dim IeffDirect As Integer
        Dim FX_PerM_Pier As Double
        Try
            MyY = R.y(0) + R.Th
            For i = 0 To SP.GetUpperBound(0)
                If SP(i).WallIndex <> Windex Then Continue For
                If SP(i).Z > MyY Then Continue For
                If SP(i).IsActive(MyN) = False Then Continue For
                If SP(i).IsPrestressed(MyN) = True Then Continue For
                If SP(i).Angle < 60 Or SP(i).Angle > 120 Then Continue For
                If SP(i).Type <> 2 Then Continue For
                MN = MN + 1
                ReDim Preserve iSP(MN)
                iSP(MN) = i
            Next
        Catch ex As Exception

        End Try
        ' MN is an upper bound, so fewer than two piers exit with the results left unchanged. The
        ' group inertia needs at least two positions.
        If MN < 1 Then Exit Sub

        ReDim Length(MN)
        ReDim S(MN)
        ReDim Lfree(MN)
        ReDim A(MN)
        ReDim E(MN)
        ReDim ANGrad(MN)
        ReDim FXnet(MN)
        ReDim FXepPer(MN)
        ReDim Kx(MN)
        Dim GroupXep As Double
        Dim GroupKx As Double
        For ns = 0 To MN
            i = iSP(ns)
            Length(ns) = SP(i).X
            S(ns) = SP(i).S
            Lfree(ns) = SP(i).Lfree
            A(ns) = Struts(SP(i).Index).A
            E(ns) = Struts(SP(i).Index).E
            ' Angle measured from vertical: a support at 90 degrees gives 0 radians.
            ANGrad(ns) = (90 - SP(i).Angle) * PI / 180
            ' Horizontal axial stiffness per unit wall length. For example, A = 10, E = 29000,
            ' angle 90, Lfree = 20 and S = 8 give 290000/160 = 1812.5.
            Kx(ns) = A(ns) * E(ns) * Cos(ANGrad(ns)) / (Lfree(ns) * S(ns))
        Next
        '
        ' Kx Component
        ' =============
        ' Find average length of pier group
        '
        isOK = Mod_Math.AverageXA(Kx, Length, GroupXep)
        If isOK = False Then Exit Sub
        ' Find moment of inertia of group, Ig
        '
        GroupKx = Mod_Math.MomentInertia_Agroup(Kx, Length, GroupXep)
        IeffDirect = DR_Side
        ' A balanced side (0) is taken as -1 for both the moment share below and the lateral call.
        If IeffDirect = 0 Then DR_Side = -1 : IeffDirect = -1
        ' Find horizontal FH load for a pier, at its angle...
        For ns = 0 To MN
            ' The moment is shared in proportion to stiffness times the distance from the
            ' centroid.
            FXnet(ns) = -IeffDirect * Mnet * Kx(ns) * (Length(ns) - GroupXep) / GroupKx
            FXepTot += Kx(ns)
        Next
        '
        ' Find Nres load per pier group
        For ns = 0 To MN
            ' The axial force is shared by stiffness ratio. For example, Kx values of 1 and 3 take
            ' 25% and 75%.
            FXnet(ns) += Nres * Kx(ns) / FXepTot
        Next

        For ns = 0 To MN
            'Pier Component
            FXnet(ns) *= S(ns) / Cos(ANGrad(ns))
        Next
        '
        ' Assign results back to the piers
        '
        For ns = 0 To MN
            SP(iSP(ns)).Fx(MyN) = FXnet(ns)
            SP(iSP(ns)).FxST(MyN) = FXnet(ns)
            SP(iSP(ns)).ResultsExist(MyN) = True
        Next
        '
        ' Now Calculate lateral PIER loads
        FX_PerM_Pier = Calculate_PierType_LateralPileLoads(MyN, DR_Side, R, MyW, SP, DS, ST, iSP, ANGrad, FXnet, MyB, MySoils, tempUserCode, FXgroup, DXgroup, MyU, GWT, UseCustomLineMode)
        FX_PerM_Capacity = FX_PerM_Pier
        '
        ' Convert d from ft to INCHEs
        If MyU = 1 Then
            DXgroup = DXgroup * 12
        ElseIf MyU >= 2 Then
            DXgroup = DXgroup * DS.ProjectInfo.ConvLD
        End If
        For i = 0 To MyW.dx.GetUpperBound(0)
            ' The group displacement is added to every wall deflection for this stage.
            MyW.dx(i, MyN) += DXgroup
        Next
        Dim A_Skin As Double
        Dim LimitSkin As Boolean
        Dim FS_ax As Double
        Dim tension As Boolean
        Dim WallIsAbove As Boolean
        '
        Dim FSpile As Double
        A_Skin = MOD_Piles.PileSettings(0).mSkin
        LimitSkin = MOD_Piles.PileSettings(0).LimitSkinFriction
        FS_ax = MOD_Piles.PileSettings(0).FSallow
        ' The seismic safety factor applies only when EQ_ax is nonzero and EQ_Use is set.
        If ST.EQ_ax <> 0 And ST.EQ_Use = True Then
            FS_ax = MOD_Piles.PileSettings(0).FSeq
        End If
        For i = 0 To MN
            ' A negative axial load is taken as tension. The capacity is then cut to TensionRP
            ' percent; for example, 200 with 75 gives 150.
            If FXnet(i) < 0 Then
                tension = True
                WallIsAbove = False
            Else
                tension = False
                WallIsAbove = True
            End If
            FSpile = MOD_Piles.PILE_FindAxialCapacity(MyN, SP(iSP(i)), R.y(0), MyB, MyW, ST, GWT, MySoils, tempUserCode, 40, DS, LimitSkin, A_Skin, WallIsAbove, MyU, R, MOD_Piles.PileSettings(0), UseCustomLineMode)
            If tension = True Then
                FSpile *= MOD_Piles.PileSettings(0).TensionRP / 100
            End If
            SP(iSP(i)).PultGEO(MyN) = FSpile
            SP(iSP(i)).PallGEO(MyN) = SP(iSP(i)).PultGEO(MyN) / FS_ax
        Next
        '
        ' Now set the pile reduction SY values to 0, since they have now been designed
        ' to not allow decrease in pre-support  6/6/12
        For i = 0 To R.RL.GetUpperBound(0)
            ' Only the flag at index 0 is read, not the one for this stage.
            If R.RL(i).IsAtBot(0) = True Then
                For j As Integer = 0 To R.RL(i).xp.GetUpperBound(0)
                    R.RL(i).sy(j, MyN) = 0
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Lateral pile analysis for the selected piers. Returns the lateral load per unit wall length
    ''' that brings the governing pier to its allowable moment.
    ''' </summary>
    Public Function Calculate_PierType_LateralPileLoads(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef R As RT_Wall, ByRef MyW As Wall, ByRef SP() As Support, ByRef DS As DesignSection, ByRef ST As Stage, ByRef iSP() As Integer, ByRef Angle() As Double, ByRef Paxial() As Double, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef FXgroup As Double, ByRef DX As Double, ByRef MyU As Integer, ByRef GWT As GroundWater, ByRef UseCustomLineMode As Boolean) As Double

        Dim YbotWall As Double
        Dim MN As Integer
        Dim n As Integer
        Dim Ipile() As Double
        Dim DXpile() As Double
        Dim dypile() As Double
        Dim Epile() As Double
        Dim ZbotWall() As Double
        Dim Lfree() As Double
        Dim spile() As Double
        Dim Xpile() As Double
        Dim GLPP() As Double
        Dim FXep() As Double
        Dim ZtopPile() As Double
        Dim DXcalc As Double
        '
        Dim xepflip As Integer
        '
        Dim Kpile() As Double
        '
        YbotWall = R.y(0)
        '
        MN = iSP.GetUpperBound(0)
        ReDim Ipile(MN)
        ReDim DXpile(MN)
        ReDim dypile(MN)
        ReDim Epile(MN)
        ReDim ZbotWall(MN)
        ReDim Lfree(MN)
        ReDim spile(MN)
        ReDim ZtopPile(MN)
        ReDim GLPP(MN)
        ReDim Xpile(MN)
        ReDim FXep(MN)
        ReDim Kpile(MN)

        For n = 0 To MN
            GetPileSizeFromSupport(SP(iSP(n)), Ipile(n), DXpile(n), dypile(n), Epile(n), MyU)
            ZbotWall(n) = SP(iSP(n)).Z - YbotWall
            ' Free length below the wall base. It is clamped to 0.1 so it stays positive.
            Lfree(n) = YbotWall - (SP(iSP(n)).Z - SP(iSP(n)).Lfree * Cos(Angle(n)))
            Lfree(n) = Max(Lfree(n), 0.1)
            Xpile(n) = SP(iSP(n)).X
            spile(n) = SP(iSP(n)).S
            ' The subgrade modulus is averaged over the smaller of the free length and 12 pile
            ' widths. For example, a width of 1.5 gives 18.
            ZtopPile(n) = YbotWall - Min(Lfree(n), 12 * DXpile(n))
        Next

        For n = 0 To MN
            Kpile(n) = Find_SubgradeModulusAlongVerticalLine(MyN, DS, MySoils, MyB, ST, GWT, Xpile(n), YbotWall - 0.01, ZtopPile(n), MyW, tempUserCode, 19, DXpile(n), MyU, UseCustomLineMode)
        Next
        DM7_LateralPileAnalysis(DR_Side, Xpile, Lfree, spile, Kpile, FXgroup, ZbotWall, DXpile, dypile, Ipile, Epile, MyU, GLPP, FXep, DXcalc)
        DX = DXcalc
        ' A DR_Side of 0 is treated as -1, the same as in the reaction routine.
        If DR_Side = 0 Then
            xepflip = -1
        Else
            xepflip = DR_Side
        End If
        For n = 0 To MN
            SP(iSP(n)).Flat(MyN) = -xepflip * GLPP(n)
            SP(iSP(n)).M(MyN) = FXep(n)
        Next
        Dim PC As Double
        Dim iPileFC As Double() = New Double(MN) {}
        Dim PileFC_MAX As Double
        Dim PileFC_i As Double
        For n = 0 To MN
            ' Keeps the pier with the highest stress ratio; that pier governs.
            iPileFC(n) = PileStressCheck_STR(MyN, SP(iSP(n)), FXep(n), Paxial(n), DS, MyU, True, iSP(n))
            If iPileFC(n) > PileFC_MAX Then
                PileFC_MAX = iPileFC(n)
                PileFC_i = n
            End If
        Next
        PC = PileStressCheck_FindMallow(MyN, SP(iSP(PileFC_i)), Struts, FXep(PileFC_i), Paxial(PileFC_i), DS, MyU, iSP(PileFC_i))
        '
        Dim kpile_use() As Double
        kpile_use = New Double(MN) {}

        Dim delta As Double
        Dim FXtot As Double
        If FXep(PileFC_i) <> 0 Then
            ' Ratio of the allowable moment to the computed moment for the governing pier. If the
            ' moment is zero, delta stays 0 and the capacity returned is 0.
            delta = Abs(PC / FXep(PileFC_i))
        End If
        For n = 0 To MN
            ' Scaled lateral load divided by spacing, giving a load per unit wall length.
            kpile_use(n) = delta * GLPP(n) / spile(n)
            FXtot = FXtot + kpile_use(n)
        Next

        Return FXtot

    End Function
    ''' <summary>
    ''' Outputs are set only for Type 2. For other types the ByRef values are left as passed.
    ''' </summary>
    Public Sub GetPileSizeFromSupport(ByRef SP As Support, ByRef Ipile As Double, ByRef DX As Double, ByRef DY As Double, ByRef Epile As Double, ByRef MyU As Integer)
        Dim ConversionLD As Double
        Dim SX As Integer
        Dim ConversionL4 As Double
        '
        ' DY_pier is always the width in the Y-plane
        ' DX_pier is always the width in the Z-plane
        ' for steel and PCP pilings
        ' unless we are dealing with Cap-block sections, which also passes all values in DY
        '
        ConversionLD = 12
        If MyU >= 2 Then ConversionLD = GeneralInfo.ConvLD
        SX = SP.Index
        ConversionL4 = ConversionLD ^ 4
        If SP.Type = 2 Then
            If Struts(SX).IsBeam = True Then
                If Struts(SX).IsFlat = True Then
                    ' A flat beam bends about its weak axis, so the flange width is the X size and
                    ' Iyy is used.
                    DX = Struts(SX).bf / ConversionLD
                    DY = Struts(SX).D / ConversionLD
                    Ipile = Struts(SX).Iyy / ConversionL4
                Else
                    DX = Struts(SX).D / ConversionLD
                    DY = Struts(SX).bf / ConversionLD
                    Ipile = Struts(SX).Ixx / ConversionL4
                End If
            End If
            ' This check comes after the beam check, so if both flags are set the pipe values win.
            If Struts(SX).IsPipe = True Then
                DX = Struts(SX).D / ConversionLD
                DY = DX
                Ipile = Struts(SX).Ixx / ConversionL4
            End If
            If Struts(SP.Index).IsComposite = True Then
            End If
            If MyU = 1 Then
                ' Multiplying by 144 turns stress per square inch into stress per square foot. For
                ' example, 29000 becomes 4176000.
                Epile = Struts(SX).E * ConversionLD ^ 2
            ElseIf MyU >= 2 Then
                Epile = Struts(SX).E * GeneralInfo.ConvE * GeneralInfo.ConvEA / ConversionLD ^ 2
            End If

        End If

        Exit Sub

    End Sub

End Module
