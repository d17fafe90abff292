' Builds default slabs and one default spring, sizes and toggles the per-stage arrays of
' surcharges and line loads, sets the elevation of surface loads from each stage's ground profile,
' and holds the unit conversion tables. AdjustSurfaceLoads drives the elevation step. It passes
' each surface surcharge and line load to its Adjust routine, which chooses a left or right
' surface (or the surface beyond the second wall) by comparing X with wall positions, then reads
' heights through SurfaceElevationAtX. The Redim routines must size the per-stage arrays to the
' stage upper bound before the Adjust and Activate routines index them. DetermineUnitConvertor
' combines two rows from SetNewUnitConversions into per-quantity ratios.
Imports System
Imports System.Drawing.Printing
Imports NORNETO.SectionsClass
Imports System.Math
Partial Module ModMain


    Public Sub SetDefaultSlabs(ByRef MyI As ProjectInformation)
        ' Preserve keeps any existing slab entries, but every listed field of indices 0 to 2 is
        ' overwritten below, so the three defaults replace earlier values of those fields.
        ReDim Preserve Slabs(2)
        For i As Integer = 0 To 2
            'Default geometry of slabs: 

            Slabs(i).nLtop = 0
            Slabs(i).nLbot = 0
            Slabs(i).UseMultipleLayers = False
            ' Layer counts are zeroed and the layers reset before the index-0 rebar fields below
            ' are written, so those writes need element 0 to exist after this reset.
            SlabResetReinforcementLayers(Slabs(i), 0, 0)


            Slabs(i).Name = "Slab " & CStr(i)
            ' The addition binds tighter than the string concatenation, so the names come out as
            ' RE12X6, RE12X9 and RE12X12 for i = 0, 1, 2, matching the depth D set below.
            Slabs(i).Section = "RE12X" & 6 + i * 3
            Slabs(i).IsRect = True
            Slabs(i).IsTbeam = False
            Slabs(i).IsCustom = False
            Slabs(i).MyColor = Color.LightGray
            Slabs(i).Fc = Concrete(0).Fc
            Slabs(i).Fy = RebarSteel(0).Ft(0)
            Slabs(i).E = Concrete(0).E
            Slabs(i).D = 6 + i * 3
            Slabs(i).Bf = MyI.ConvLD
            Slabs(i).A = Slabs(i).Bf * Slabs(i).D
            Slabs(i).Tf = 6 + i * 3
            Slabs(i).Tw = MyI.ConvLD
            Slabs(i).Bw = MyI.ConvLD
            ' Rectangle moments of inertia: strong axis Bw·D³/12 and weak axis Bw³·D/12, using the
            ' width ConvLD and the depth 6, 9 or 12.
            Slabs(i).Ixx = Slabs(i).Bw * Pow(Slabs(i).D, 3) / 12
            Slabs(i).Iyy = Pow(Slabs(i).Bw, 3) * Slabs(i).D / 12
            Slabs(i).Ctop(0) = 2
            Slabs(i).Cbot(0) = 2
            Slabs(i).NRtop(0) = 2
            Slabs(i).NRbot(0) = 2
            Slabs(i).RTop(0) = RebarFrom(Rebars, "#6")
            Slabs(i).RBot(0) = RebarFrom(Rebars, "#6")
            ' Weight is area times the unit weight of the first concrete, scaled by the square of
            ' ConvDX.
            Slabs(i).W = Slabs(i).A * Concrete(0).g * Pow(MyI.ConvDX, 2)
            ' Steel areas are filled from bar count times bar area before the capacity calls below
            ' are handed the slab.
            Slabs(i).AsTop(0) = Slabs(i).NRtop(0) * Slabs(i).RTop(0).Ast
            Slabs(i).AsBot(0) = Slabs(i).NRbot(0) * Slabs(i).RBot(0).Ast
            Slabs(i).Fmax = Math.Round(Pu_RectSlab(Slabs(i), 0, 0, 0, MyI.UnitSystem), 1)
            ' The allowable value is the rounded capacity divided by 1.7 and rounded again to one
            ' decimal, e.g. Fmax 170.0 gives Fall 100.0.
            Slabs(i).Fall = Math.Round(Slabs(i).Fmax / 1.7, 1)
            Slabs(i).Mmax = Math.Round(Mn_Conc_Rect(0, Slabs(i), False, Codes(0), MyI.UnitSystem), 1)
            Slabs(i).ConcMatIndex = 0
            Slabs(i).RebarMatIndex = 0
        Next
    End Sub
    Public Sub SetDefaultSprings()
        ' Discards any existing springs and leaves exactly one with four nonlinear stiffness
        ' points.
        ReDim Springs(0)
        ReDim Preserve Springs(0).kNL(3)
        Springs(0).Kfix = 100
        Springs(0).Name = "Custom Spring " & 0
        For j = 0 To 3
            ' Values are sqrt(j·500)+1: j=0 gives 1, j=1 about 23.36, j=2 about 32.62, j=3 about
            ' 39.73.
            Springs(0).kNL(j) = (j * 500) ^ 0.5 + 1
        Next
    End Sub

    Public Sub SetDefaultSurcharges(ByRef DS As DesignSection)

    End Sub


    Public Sub RedimMySurcharges(ByRef SUR() As Surcharge, ByRef DS As DesignSection)
        ' ReDim without Preserve drops every existing surcharge and leaves one. Its arrays hold
        ' two end points (first index) by stage (second index), sized to the stage upper bound of
        ' DS.
        ReDim SUR(0)
        Dim LL As Integer = DS.Stages.GetUpperBound(0)
        ReDim Preserve SUR(0).X(1)
        ReDim Preserve SUR(0).Z(1, LL)
        ReDim Preserve SUR(0).qX(1, LL)
        ReDim Preserve SUR(0).qZ(1, LL)
        ReDim Preserve SUR(0).IsActive(LL)
        SUR(0).Name = 0
    End Sub
    Public Sub Redim_SurchargeNstages(ByRef SUR As Surcharge, ByVal Nstages As Integer)
        ReDim Preserve SUR.X(1)
        ' With Preserve, only the last dimension of a multi-dimensional array may change, which is
        ' why the point index comes first and the stage index last.
        ReDim Preserve SUR.Z(1, Nstages)
        ReDim Preserve SUR.qX(1, Nstages)
        ReDim Preserve SUR.qZ(1, Nstages)
        ReDim Preserve SUR.IsActive(Nstages)
    End Sub
    Public Sub AdjustSurfaceSurcharge(ByRef MyS As Surcharge, ByRef MyST() As Stage, ByRef MySTR() As Stage, _
                                      ByRef MyW() As Wall, ByRef DS As DesignSection)
        Dim i As Integer
        ' The stage count is taken from the left-side stage array. MySTR is indexed with the same
        ' i and must be at least as long.
        Dim MyLayers As Integer = MyST.GetUpperBound(0)
        If DS.UseRightWall = False Then
            For i = 0 To MyLayers
                If MyS.IsAtLeft Then
                    If MyS.IsFieldSurcharge Then
                        ' A field surcharge is stretched to the full X extent of the surface. X
                        ' holds only one pair for all stages, so after the loop it keeps the
                        ' extent of the last stage, while each Z column uses its own stage's
                        ' extent.
                        MyS.X(0) = MyST(i).SurfaceL(0).X
                        MyS.X(1) = MyST(i).SurfaceL(MyST(i).SurfaceL.GetUpperBound(0)).X
                    End If
                    MyS.Z(0, i) = SurfaceElevationAtX(MyST(i).SurfaceL, MyS.X(0))
                    MyS.Z(1, i) = SurfaceElevationAtX(MyST(i).SurfaceL, MyS.X(1))
                Else
                    If MyS.IsFieldSurcharge Then
                        MyS.X(0) = MyST(i).SurfaceR(0).X
                        MyS.X(1) = MyST(i).SurfaceR(MyST(i).SurfaceR.GetUpperBound(0)).X
                    End If
                    MyS.Z(0, i) = SurfaceElevationAtX(MyST(i).SurfaceR, MyS.X(0))
                    MyS.Z(1, i) = SurfaceElevationAtX(MyST(i).SurfaceR, MyS.X(1))
                End If
            Next
        ElseIf DS.UseRightWall = True And MyW.GetUpperBound(0) > 0 Then
            For i = 0 To MyLayers
                ' Example with walls at X=0 and X=20: ends (-8,-2) use the left surface, (4,15)
                ' the right surface between the walls, and (25,30) the right surface of the stages
                ' beyond the second wall. Ends (-5,5) or (15,25) straddle a wall and leave Z
                ' unchanged.
                If MyS.X(1) <= MyW(0).X Then 'First point is at surface left of Wall#0 and second point is at left surface or left of Wall#0 but at left soil
                    If MyS.IsFieldSurcharge Then
                        MyS.X(0) = MyST(i).SurfaceL(0).X
                        MyS.X(1) = MyST(i).SurfaceL(MyST(i).SurfaceL.GetUpperBound(0)).X
                    End If
                    MyS.Z(0, i) = SurfaceElevationAtX(MyST(i).SurfaceL, MyS.X(0))
                    MyS.Z(1, i) = SurfaceElevationAtX(MyST(i).SurfaceL, MyS.X(1))

                ElseIf MyS.X(0) > MyW(0).X And MyS.X(1) <= MyW(1).X Then  'All points are right of W#1
                    If MyS.IsFieldSurcharge Then
                        MyS.X(0) = MyST(i).SurfaceR(0).X
                        MyS.X(1) = MyST(i).SurfaceR(MyST(i).SurfaceR.GetUpperBound(0)).X
                    End If
                    MyS.Z(0, i) = SurfaceElevationAtX(MyST(i).SurfaceR, MyS.X(0))
                    MyS.Z(1, i) = SurfaceElevationAtX(MyST(i).SurfaceR, MyS.X(1))

                ElseIf MyS.X(0) > MyW(1).X And MyS.X(1) > MyW(1).X Then  'All points are right of W#1

                    If MyS.IsFieldSurcharge Then
                        MyS.X(0) = MySTR(i).SurfaceR(0).X
                        MyS.X(1) = MySTR(i).SurfaceR(MySTR(i).SurfaceR.GetUpperBound(0)).X
                    End If
                    MyS.Z(0, i) = SurfaceElevationAtX(MySTR(i).SurfaceR, MyS.X(0))
                    MyS.Z(1, i) = SurfaceElevationAtX(MySTR(i).SurfaceR, MyS.X(1))

                Else

                    '? cannot define a surcharge based on surface in right side unless it starts after a right wall 
                End If
            Next
        End If
    End Sub
    Public Sub Remove_BAD_SurfaceSurcharges(ByRef MyS() As Surcharge, ByRef MyST() As Stage, ByRef MySTR() As Stage, _
                                      ByRef MyW() As Wall, ByRef DS As DesignSection)
        Dim i As Integer
        Dim MyLayers As Integer = MyST.GetUpperBound(0)
        Dim LL As Integer = MyS.GetUpperBound(0)
        ' One flag per surcharge, indexed by its position before any removal.
        Dim ERI(LL) As Boolean
        If DS.UseRightWall = False Then
            For i = 0 To MyLayers
            Next
        ElseIf DS.UseRightWall = True And MyW.GetUpperBound(0) > 0 Then
            For j = 0 To LL
                For i = 0 To MyLayers
                    ' Same wall tests as AdjustSurfaceSurcharge. Only a surcharge whose ends fall
                    ' in none of the three zones, because it straddles a wall, is flagged. The
                    ' test does not depend on the stage index i.
                    If MyS(j).X(1) <= MyW(0).X Then
                    ElseIf MyS(j).X(0) > MyW(0).X And MyS(j).X(1) <= MyW(1).X Then 'All points are right of W#1
                    ElseIf MyS(j).X(0) > MyW(1).X And MyS(j).X(1) > MyW(1).X Then  'All points are right of W#1
                    Else
                        ERI(j) = True
                        '? cannot define a surcharge based on surface in right side unless it starts after a right wall 
                    End If
                Next
            Next
        End If
        ' Removal runs from the highest index down, so erasing one entry cannot move an entry that
        ' is still waiting to be checked when later ones shift down.
        For j = LL To 0 Step -1
            If ERI(j) Then
                Erase_Surcharge(j, MyS)
            End If
        Next
    End Sub
    Public Sub ActivateSurcharge(ByRef MyS As Surcharge, ByVal MyVal As Boolean, ByVal N1 As Integer, ByVal N2 As Integer)
        ' The stage range is inclusive. Indices past the bounds of IsActive throw and are skipped,
        ' so with IsActive(0..3), N1=2 and N2=6, only stages 2 and 3 change. N1 > N2 changes
        ' nothing.
        For i = N1 To N2
            Try
                MyS.IsActive(i) = MyVal
            Catch ex As Exception
            End Try
        Next
    End Sub
    Public Sub SetDefaultLineLoads(ByRef DS As DesignSection)

    End Sub
    Public Sub RedimMyLineLoads(ByRef L() As LineLoad, ByRef nSTages1 As Integer)

        ' Preserve keeps the data of the first line load and drops any others. Its per-stage
        ' arrays then get upper bound nSTages1, and it is marked elastic.
        ReDim Preserve L(0)
        ReDim Preserve L(0).IsActive(nSTages1)
        ReDim Preserve L(0).Z(nSTages1)
        ReDim Preserve L(0).Px(nSTages1)
        ReDim Preserve L(0).Pz(nSTages1)
        L(0).IsElastic = True
        L(0).name = 0
    End Sub
    Public Sub AdjustSurfaceLineLoad(ByRef MyL As LineLoad, ByVal MyST() As Stage, ByRef MySTR() As Stage, _
                                      ByRef MyW() As Wall, ByRef DS As DesignSection)
        Dim i As Integer
        ' MyST only sets the loop count. Elevations are read from DS.Stages and DS.StagesR, which
        ' are the same arrays AdjustSurfaceLoads passes in.
        Dim MyLayers As Integer = MyST.GetUpperBound(0)
        If MyL.IsSurface Then
            ' Single wall with no right wall: a load exactly at the wall X counts as left. Any
            ' other wall and flag combination leaves Z unchanged.
            If MyW.GetUpperBound(0) = 0 And DS.UseRightWall = False Then
                For i = 0 To MyLayers
                    If MyL.X <= MyW(0).X Then 'First point is at surface left of Wall#0 and second point is at left surface or left of Wall#0 but at left soil
                        MyL.Z(i) = SurfaceElevationAtX(DS.Stages(i).SurfaceL, MyL.X)
                    Else
                        MyL.Z(i) = SurfaceElevationAtX(DS.Stages(i).SurfaceR, MyL.X)
                    End If
                Next
            ElseIf MyW.GetUpperBound(0) > 0 And DS.UseRightWall = True Then
                For i = 0 To MyLayers
                    If MyL.X <= MyW(0).X Then 'First point is at surface left of Wall#0 and second point is at left surface or left of Wall#0 but at left soil
                        MyL.Z(i) = SurfaceElevationAtX(DS.Stages(i).SurfaceL, MyL.X)

                    ElseIf MyL.X > MyW(0).X And MyL.X <= MyW(1).X Then 'All points are right of W#1
                        MyL.Z(i) = SurfaceElevationAtX(DS.Stages(i).SurfaceR, MyL.X)

                    Else  'All points are right of W#1

                        ' A point line load beyond the second wall reads the right surface of the
                        ' stages behind that wall.
                        MyL.Z(i) = SurfaceElevationAtX(DS.StagesR(i).SurfaceR, MyL.X)

                    End If
                Next
            End If
        End If
    End Sub

    Public Sub ActivateLineLoad(ByRef MyL As LineLoad, ByVal MyVal As Boolean, ByVal N1 As Integer, ByVal N2 As Integer)
        For i = N1 To N2
            Try
                MyL.IsActive(i) = MyVal
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Function SurfaceElevationAtX(ByVal MySL() As Dpoint, ByVal MyX As Double) As Double
        Dim i, N As Integer
        Dim M As Double
        ' The first point's elevation is the fallback, returned for X left of the profile and also
        ' for X right of its last point. For points (0,10) and (10,20), X=15 gives 10.
        SurfaceElevationAtX = MySL(0).Y
        'Must be with original (un adjusted) value of MyS.X(1) i.e. if MyS.X(1) at right then Msl is sent as MySTR(i).SurfaceR 
        N = MySL.GetUpperBound(0)
        ' Segments are half-open [X(i), X(i+1)), so the last point can only be matched exactly
        ' here.
        If MyX = MySL(N).X Then
            SurfaceElevationAtX = MySL(N).Y
        Else
            For i = 0 To N - 1
                ' Points must be in increasing X. Example: (0,10) and (10,20) with X=4 gives slope
                ' 1 and elevation 14. A match already forces X(i+1) > X(i), so the slope
                ' denominator is positive.
                If MyX >= MySL(i).X And MyX < MySL(i + 1).X Then
                    Try
                        M = (MySL(i + 1).Y - MySL(i).Y) / (MySL(i + 1).X - MySL(i).X)
                    Catch ex As Exception
                        M = 0
                    End Try
                    SurfaceElevationAtX = MySL(i).Y + M * (MyX - MySL(i).X)
                    Exit For
                End If
            Next
        End If
    End Function

    Public Sub AdjustSurfaceLoads(ByRef DS As DesignSection)
        Dim i, N As Integer
        ' Each load group has its own Try, so a missing or failing array in one group does not
        ' stop the others. A failure inside a loop leaves the earlier items already adjusted.
        Try
            N = DS.Surcharges.GetUpperBound(0)
            For i = 0 To N
                If DS.Surcharges(i).IsSurface Then
                    AdjustSurfaceSurcharge(DS.Surcharges(i), DS.Stages, DS.StagesR, DS.MyWall, DS)
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            N = DS.LineLoads.GetUpperBound(0)
            For i = 0 To N
                If DS.LineLoads(i).IsSurface Then
                    AdjustSurfaceLineLoad(DS.LineLoads(i), DS.Stages, DS.StagesR, DS.MyWall, DS)
                End If
            Next
        Catch ex As Exception
        End Try
        '----------Adjust Footings elevation
        Try
            ' Footings is the module-level array, not a member of DS. Only the left-side stages
            ' and the walls are passed for footing levels.
            N = Footings.GetUpperBound(0)
            For i = 0 To N
                AdjustFootingLevel(Footings(i), DS.Stages, DS.MyWall)
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Sub RedimLineLoad(ByRef L As LineLoad, ByRef nSTages1 As Integer)
        ' Resizes one line load's per-stage arrays to upper bound nSTages1 while keeping the
        ' existing values.
        ReDim Preserve L.IsActive(nSTages1)
        ReDim Preserve L.Z(nSTages1)
        ReDim Preserve L.Px(nSTages1)
        ReDim Preserve L.Pz(nSTages1)
    End Sub
    Public Sub SetUnitConversion(ByRef U() As UnitConversion)
        ' U is not resized here, so the caller must supply at least two elements. Each factor in
        ' row 0 is the reciprocal of the matching factor in row 1, e.g. 1/2.54 ≈ 0.3937 for D and
        ' 1/0.3048 ≈ 3.2808 for L.
        U(0).A = 0.15500031000062
        U(0).c = 20.876826722338205
        U(0).D = 0.39370078740157477
        U(0).Dx = 0.39370078740157477
        U(0).E = 0.14492753623188406
        U(0).F = 0.2247191011235955
        U(0).fc = 0.145
        U(0).g = 6.369426751592357
        U(0).I = 0.024025096100288298
        U(0).L = 3.280839895013123
        U(0).M = 0.7374631268436578
        U(0).S = 0.020876826722338204
        U(0).Sx = 0.061023744094732275
        U(0).W = 68.54009595613434
        U(0).PR = 0.145

        ' The r fields are digit counts kept alongside each factor and are the same in both rows.
        U(0).rA = 2
        U(0).rc = 3
        U(0).rD = 3
        U(0).rDx = 3
        U(0).rE = 1
        U(0).rF = 3
        U(0).rfc = 1
        U(0).rg = 3
        U(0).rI = 1
        U(0).rL = 3
        U(0).rM = 2
        U(0).rS = 4
        U(0).rSx = 1
        U(0).rW = 2


        U(1).A = 6.4516
        U(1).c = 0.0479
        U(1).D = 2.54
        U(1).Dx = 2.54
        U(1).E = 6.9
        U(1).F = 4.45
        U(1).fc = 6.8965517241379315
        U(1).g = 0.157
        U(1).I = 41.623142560000005
        U(1).L = 0.3048
        U(1).M = 1.356
        U(1).S = 47.9
        U(1).Sx = 16.387064000000002
        U(1).W = 0.01459
        U(1).PR = 6.8965517241379315

        U(1).rA = 2
        U(1).rc = 3
        U(1).rD = 3
        U(1).rDx = 3
        U(1).rE = 1
        U(1).rF = 3
        U(1).rfc = 1
        U(1).rg = 3
        U(1).rI = 1
        U(1).rL = 3
        U(1).rM = 2
        U(1).rS = 4
        U(1).rSx = 1
        U(1).rW = 2

        '0=Input, 1=kN-m, 2=Tf, 3=Ton-M, 4=kg-cm

    End Sub

    Public Sub SetNewUnitConversions(ByRef U() As UnitConversion)
        Dim i As Integer = 0
        ' Six rows, 0 to 5, following the labels below. Preserve keeps any rows beyond those, but
        ' every listed field of rows 0 to 5 is overwritten.
        ReDim Preserve U(5)
        'Referring To Imperial
        i = 0
        ' Row 0 repeats the factors of row 1 from SetUnitConversion. Only rA differs, 3 here
        ' against 2 there.
        U(i).A = 6.4516
        U(i).c = 0.0479
        U(i).D = 2.54
        U(i).Dx = 2.54
        U(i).E = 6.9
        U(i).F = 4.45
        U(i).fc = 6.8965517241379315
        U(i).g = 0.157
        U(i).I = 41.623142560000005
        U(i).L = 0.3048
        U(i).M = 1.356
        U(i).S = 47.9
        U(i).Sx = 16.387064000000002
        U(i).W = 0.01459
        U(i).PR = 6.8965517241379315

        U(i).rA = 3
        U(i).rc = 3
        U(i).rD = 3
        U(i).rDx = 3
        U(i).rE = 1
        U(i).rF = 3
        U(i).rfc = 1
        U(i).rg = 3
        U(i).rI = 1
        U(i).rL = 3
        U(i).rM = 2
        U(i).rS = 4
        U(i).rSx = 1
        U(i).rW = 2
        'Referring to kN-m
        i = 1
        ' The kN-m row is all ones, so dividing another row by it in DetermineUnitConvertor
        ' returns that row's factors unchanged.
        U(i).A = 1
        U(i).c = 1
        U(i).D = 1
        U(i).Dx = 1
        U(i).E = 1
        U(i).F = 1
        U(i).fc = 1
        U(i).g = 1
        U(i).I = 1
        U(i).L = 1
        U(i).M = 1
        U(i).S = 1
        U(i).Sx = 1
        U(i).W = 1
        U(i).PR = 1

        U(i).rA = 2
        U(i).rc = 3
        U(i).rD = 3
        U(i).rDx = 3
        U(i).rE = 1
        U(i).rF = 3
        U(i).rfc = 1
        U(i).rg = 3
        U(i).rI = 1
        U(i).rL = 3
        U(i).rM = 2
        U(i).rS = 4
        U(i).rSx = 1
        U(i).rW = 2
        'Referring to Tf-m
        i = 2
        U(i).A = 0.01
        U(i).c = 0.001
        U(i).D = 0.1
        U(i).Dx = 0.1
        U(i).E = 1
        U(i).F = 0.001
        U(i).fc = 1
        U(i).g = 0.001
        U(i).I = 0.00010000000000000002
        U(i).L = 1
        ' Several Tf-m factors are written as 1 * 0.001, which equals 0.001.
        U(i).M = 1 * 0.001
        U(i).S = 1 * 0.001
        U(i).Sx = 0.0010000000000000002
        U(i).W = 1 * 0.001
        U(i).PR = 1

        U(i).rA = 2
        U(i).rc = 3
        U(i).rD = 3
        U(i).rDx = 3
        U(i).rE = 1
        U(i).rF = 3
        U(i).rfc = 1
        U(i).rg = 3
        U(i).rI = 1
        U(i).rL = 3
        U(i).rM = 2
        U(i).rS = 4
        U(i).rSx = 1
        U(i).rW = 2
        '1tfm = 9.807kN-m
        'Referring to Ton-m
        i = 3
        U(i).A = 1
        U(i).c = 9.80665
        U(i).D = 1
        U(i).Dx = 1
        U(i).E = 0.00980665
        U(i).F = 9.80665
        U(i).fc = 0.00980665
        U(i).g = 9.80665
        U(i).I = 1
        U(i).L = 1
        U(i).M = 9.80665
        U(i).S = 9.80665
        U(i).Sx = 1
        U(i).W = 9.80665
        U(i).PR = 9.80665

        U(i).rA = 2
        U(i).rc = 3
        U(i).rD = 3
        U(i).rDx = 3
        U(i).rE = 1
        U(i).rF = 3
        U(i).rfc = 1
        U(i).rg = 2
        U(i).rI = 1
        U(i).rL = 3
        U(i).rM = 2
        U(i).rS = 3
        U(i).rSx = 1
        U(i).rW = 2

        'Referring to KG-m
        i = 4
        U(i).A = 1
        U(i).c = 0.00980665
        U(i).D = 1
        U(i).Dx = 1
        U(i).E = 0.0980665
        U(i).F = .00980665
        U(i).fc = .0980665
        U(i).g = .00980665
        U(i).I = 1
        U(i).L = 1
        U(i).M = 0.00980665
        U(i).S = 0.00980665
        U(i).Sx = 1
        U(i).W = 0.00980665
        ' PR in this row is 98.0665, ten thousand times the F factor, while fc is ten times F.
        U(i).PR = 98.06649999999999

        U(i).rA = 2
        U(i).rc = 3
        U(i).rD = 3
        U(i).rDx = 3
        U(i).rE = 1
        U(i).rF = 3
        U(i).rfc = 1
        U(i).rg = 3
        U(i).rI = 1
        U(i).rL = 3
        U(i).rM = 2
        U(i).rS = 4
        U(i).rSx = 1
        U(i).rW = 2
        'Referring to cm-cm units
        i = 5
        ' Areas, depths, moments of inertia and section moduli scale by 100 to the second, first,
        ' fourth and third powers. Their digit counts are raised to 8, 6, 6 and 6.
        U(i).A = 10000
        U(i).c = 1
        U(i).D = 100
        U(i).Dx = 100
        U(i).E = 1
        U(i).F = 1
        U(i).fc = 1
        U(i).g = 1
        U(i).I = 100000000
        U(i).L = 1
        U(i).M = 1
        U(i).S = 1
        U(i).Sx = 1000000
        U(i).W = 1
        U(i).PR = 1

        U(i).rA = 8
        U(i).rc = 6
        U(i).rD = 6
        U(i).rDx = 6
        U(i).rE = 1
        U(i).rF = 3
        U(i).rfc = 1
        U(i).rg = 3
        U(i).rI = 6
        U(i).rL = 3
        U(i).rM = 2
        U(i).rS = 3
        U(i).rSx = 6
        U(i).rW = 2
    End Sub

    Public Function DetermineUnitConvertor(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As UnitConversion
        ' Starting from U2 keeps U2's r digit counts in the result. Only the factors are replaced
        ' below.
        DetermineUnitConvertor = U2
        ' Each factor is U1 over U2. For example, row 0 against row 5 gives D = 2.54/100 = 0.0254,
        ' and row 1 against row 3 gives F = 1/9.80665 ≈ 0.102.
        DetermineUnitConvertor.A = U1.A / U2.A
        DetermineUnitConvertor.c = U1.c / U2.c
        DetermineUnitConvertor.D = U1.D / U2.D
        DetermineUnitConvertor.Dx = U1.Dx / U2.Dx
        DetermineUnitConvertor.E = U1.E / U2.E
        DetermineUnitConvertor.F = U1.F / U2.F
        DetermineUnitConvertor.fc = U1.fc / U2.fc
        DetermineUnitConvertor.g = U1.g / U2.g
        DetermineUnitConvertor.I = U1.I / U2.I
        DetermineUnitConvertor.L = U1.L / U2.L
        DetermineUnitConvertor.M = U1.M / U2.M
        DetermineUnitConvertor.S = U1.S / U2.S
        DetermineUnitConvertor.Sx = U1.Sx / U2.Sx
        DetermineUnitConvertor.W = U1.W / U2.W
        DetermineUnitConvertor.PR = U1.PR / U2.PR
    End Function
End Module
