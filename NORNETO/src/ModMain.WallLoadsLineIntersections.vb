' Builds the lateral and axial load profiles on a wall's nodes for one stage, and finds where
' straight lines meet a piecewise ground surface. Calc_ALL_WallSurcharges clears the wall's
' surcharge arrays (QpresI/QpresJ) for stage MyN and then adds each load source in a fixed order:
' line and strip loads, wall surcharges, footings, buildings, area, point and vehicle loads, and
' seismic pressure. The PAXIAL routines add vertical loads into the wall's axial array P.
' QfieldSuchargesAtX samples field surcharge pressure at a given X. The intersection functions
' walk the ground vertices with LinesIntersect and, at either end, extend the end vertex's
' elevation outward when the line passes under it.
Imports System
Imports DEEPEX
Imports CBIOS
Imports Elegant.Ui
Imports DevExpress.XtraReports.UI
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Linq

Partial Module ModMain




    ''' <summary>
    ''' Collects every surcharge acting on wall MyW at stage MyN by calling the separate calculators
    ''' in turn, so each adds its share to the same QpresI/QpresJ arrays. Each step has its own Try
    ''' with an empty Catch, so a failing source is dropped silently and the later sources still add
    ''' their part. For that reason the order of the calls matters only where one step reads what an
    ''' earlier one wrote, as the seismic step does when AddSeismicToSurchargeB is set.
    ''' </summary>
    Public Sub Calc_ALL_WallSurcharges(ByVal MyN As Int32, ByRef MyW As Wall,
                                       ByRef MyST As Stage, ByRef MyB As Boring,
                                       ByRef MyI As MODprojectInfo.ProjectInformation,
                                       ByRef MyGWT As MODwater.GroundWater, ByVal IncludeWallSurcharges As Boolean,
                                       ByRef IncludeSeismic As Boolean,
                                       ByVal Use_Seismic_WOODcommands As Boolean, ByVal DR_SIDE As Int32,
                                       ByRef Windex As Int32, ByRef MySoils() As MODsoils.Soil,
                                       ByRef DS As MOD_DesignSections.DesignSection, ByVal tempUserCode As MOD_SoilCodes.General_SoilCode,
                                       ByRef UseStandardizedFactor As Boolean, ByRef StandardLoadFactor As Double,
                                       ByVal IncludeOnlyHydronamicEffectsB As Boolean, ByRef EchoString As String, ByRef SoilCase1 As Int32,
                                       ByVal AddFieldSurchargesToWallVerticalB As Boolean, ByRef IgnoreFieldSurchargesB As Boolean,
                                       ByVal PassSeismicToStageResultsB As Boolean, ByRef AddSeismicToSurchargeB As Boolean, ByRef AddWallEQinertiaToHyrdoB As Boolean,
                                       ByRef UseParatieSimplifiedApproachB As Boolean, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String)
        'this routine brings together all of the prev distinct calcs to determine Wall Line, Strip, and Uniform surcharge values along the wall
        Dim i, j, j1 As Int32
        ' These flags gate the calculators. Do_BldgSrch starts True and nothing here changes it,
        ' so the building step depends only on its own Try block.
        Dim Do_LineSrch As Boolean = True
        Dim Do_StrpSrch As Boolean = True
        Dim Do_UnifSrch As Boolean = True
        Dim Do_BldgSrch As Boolean = True
        ' GetUpperBound throws when the array was never allocated (Nothing), so each probe turns
        ' that source off. An allocated empty array returns -1 and leaves its flag True.
        Try
            j = DS.LineLoads.GetUpperBound(0)
        Catch ex As Exception
            Do_LineSrch = False
        End Try
        Try
            j = DS.Surcharges.GetUpperBound(0)
        Catch ex As Exception
            Do_StrpSrch = False
        End Try
        ' The "uniform" flag is decided by whether the Footings array exists, and it gates the
        ' footing stress call below.
        Try
            j = Footings.GetUpperBound(0)
        Catch ex As Exception
            Do_UnifSrch = False
        End Try
        ' Runs first so that the additions that follow start from cleared values for stage MyN.
        Try
            Call Reset_Surcharges(MyN, MyW)
        Catch ex As Exception
        End Try
        Try
            If Do_LineSrch Then Call Calculate_LineSurcharges(MyN, MyW, MyST, Windex, DS, tempUserCode, SoilCase1,
                                                              EchoString, DR_SIDE, UseStandardizedFactor, StandardLoadFactor, MyST.UseElasticityRigidityEquations)
        Catch ex As Exception
        End Try
        ' Strip surcharges are skipped entirely when the simplified approach flag is set, even if
        ' DS.Surcharges exists.
        Try
            If Do_StrpSrch And UseParatieSimplifiedApproachB = False Then Call Calculate_StripSurcharges(MyN, MyW, MyST, Windex, DS, tempUserCode, SoilCase1,
                                                                                                         EchoString, DR_SIDE, UseStandardizedFactor, StandardLoadFactor,
                                                                                                         AddFieldSurchargesToWallVerticalB, IgnoreFieldSurchargesB, MyST.UseElasticityRigidityEquations)
        Catch ex As Exception
        End Try
        ' Wall surcharges are computed only when the caller asks for them and at least one of the
        ' line or strip arrays was found allocated.
        If IncludeWallSurcharges = True Then
            Try
                If Do_LineSrch = True Or Do_StrpSrch = True Then Call Calculate_WallSurcharges(MyN, MyW, MyST, Windex, DS, tempUserCode, SoilCase1,
                                                                                               EchoString, DR_SIDE, UseStandardizedFactor, StandardLoadFactor)
            Catch ex As Exception
            End Try
        End If
        Try
            If Do_UnifSrch = True Then Call MOD_Footings.Calculate_FootingStressesOnWall(Footings, MyW, MyST, MyN, DS, tempUserCode, SoilCase1,
                                                                                         EchoString, DR_SIDE, UseStandardizedFactor, StandardLoadFactor)
        Catch ex As Exception
        End Try
        ' Building load factor, reset to 1.0 for each active building before LoadFactor_Building
        ' supplies the factored value.
        Dim LF As Double = 1.0
        Try
            ' Only buildings active at stage MyN contribute. Each one gets its own load factor,
            ' which is passed to Calculate_BuildingSurchargeOnWall.
            If Do_BldgSrch = True Then
                Dim I2 As Int32
                I2 = MOD_Buildings.Buildings.GetUpperBound(0)
                j1 = 0
                Do While j1 <= I2
                    If MOD_Buildings.Buildings(j1).IsActive(MyN) = True Then
                        j = MyW.QpresI.GetUpperBound(0)
                        LF = 1.0
                        LF = MOD_LoadCombinations.LoadFactor_Building(MyN, MOD_Buildings.Buildings(j1), j1, DS, MyST, tempUserCode, SoilCase1, EchoString,
                                                                DR_SIDE, UseStandardizedFactor, StandardLoadFactor)
                        Call MOD_Buildings.Calculate_BuildingSurchargeOnWall(MyN, MOD_Buildings.Buildings(j1),
                                                MOD_Buildings.Buildings(j1).Foot, MyW, MyB, MyST, DS, LF)
                        Try
                            ' The relief load is added only for buildings flagged for it. It has
                            ' its own Try so that a failure here does not stop the next building.
                            If MOD_Buildings.Buildings(j1).IncludeReliefLoad = True Then
                                Call MOD_Buildings.CALC_BuildingReliefLoad(MyN, MOD_Buildings.Buildings(j1), MyW, MyST, MyB, MyGWT, MyI.UnitSystem, MySoils, DS)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    j1 = j1 + 1
                Loop
            End If
        Catch ex As Exception
            ' Any other exception in the building loop, including an unallocated building list,
            ' ends the loop at building j1. Later buildings are then not added, but the area,
            ' point, vehicle and seismic steps still run.
            j1 = j1
        End Try

        ' Area, point and vehicle loads each loop over their full global collection in a separate
        ' Try. The item index j1 is passed along with each item, so an error stops only the
        ' remaining items of that one collection.
        Try
            Dim I2 As Int32
            I2 = MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0)
            j1 = 0
            Do While j1 <= I2
                MOD_Surcharges.UniformSurcharge_PlaceToWall(MyN, MOD_Surcharges.UniformAreaSurcharges(j1),
                                MyST, MyW, Windex, MyI.UnitSystem, tempUserCode, SoilCase1, j1, DS,
                                DR_SIDE, EchoString, UseStandardizedFactor, StandardLoadFactor)
                j1 = j1 + 1
            Loop
        Catch ex As Exception
        End Try
        Try
            Dim I2 As Int32
            I2 = MOD_Surcharges.PointLoads.GetUpperBound(0)
            j1 = 0
            Do While j1 <= I2
                MOD_Surcharges.PointLoad_PlaceToWall(MyN, MOD_Surcharges.PointLoads(j1), MyST, MyW,
                                Windex, MyI.UnitSystem, tempUserCode, SoilCase1,
                                                     DS, DR_SIDE, EchoString, j1, UseStandardizedFactor,
                                                     StandardLoadFactor)
                j1 = j1 + 1
            Loop
        Catch ex As Exception
        End Try
        Try
            Dim I2 As Int32
            I2 = MOD_Surcharges.Vehicles.GetUpperBound(0)
            j1 = 0
            Do While j1 <= I2
                MOD_Surcharges.Vehicle_PlaceQxToWall(MyN, MOD_Surcharges.Vehicles(j1), MyST, MyW,
                                Windex, MyI.UnitSystem, tempUserCode, SoilCase1,
                                DS, DR_SIDE, EchoString, j1, UseStandardizedFactor,
                                StandardLoadFactor)
                j1 = j1 + 1
            Loop
        Catch ex As Exception
        End Try
        ' Seismic pressure is computed only when the caller includes it and the stage itself
        ' enables it (EQ_Use).
        If IncludeSeismic Then
            If MyST.EQ_Use Then
                ' Without the alternative seismic command set, the hydrodynamic-only and
                ' wall-inertia options are forced to False. Otherwise the caller's flags are
                ' passed through.
                If Not Use_Seismic_WOODcommands Then
                    Call MOD_Seismic.Calculate_Seismic_Pres(MyN, DR_SIDE, MyW, MyST, MyGWT, MyI, MyB,
                                                            tempUserCode, False, EchoString,
                                                            PassSeismicToStageResultsB, False,
                                                            DS, Windex, UseCustomLineMode, MySoils,
                                                            MySpaceS)
                Else
                    Call MOD_Seismic.Calculate_Seismic_Pres(MyN, DR_SIDE, MyW, MyST, MyGWT, MyI, MyB,
                                                            tempUserCode, IncludeOnlyHydronamicEffectsB, EchoString, PassSeismicToStageResultsB,
                                                            AddWallEQinertiaToHyrdoB, DS, Windex, UseCustomLineMode, MySoils,
                                                            MySpaceS)
                End If
                ' Limits the merge to rows that exist in both the seismic and the surcharge
                ' arrays.
                i = MyW.EQI.GetUpperBound(0)
                j = MyW.QpresI.GetUpperBound(0)
                If i <> j Then j = Min(j, i)
                If AddSeismicToSurchargeB = True Then
                    ' Adds the seismic I/J values onto the surcharge I/J values for this stage.
                    ' For example, with EQI bound 50, QpresI bound 60 and Nd 55, rows 0 to 50 are
                    ' updated.
                    For i = 0 To Min(MyW.Nd, j)
                        MyW.QpresI(i, MyN) = MyW.QpresI(i, MyN) + MyW.EQI(i, MyN)
                        MyW.QpresJ(i, MyN) = MyW.QpresJ(i, MyN) + MyW.EQJ(i, MyN)
                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Adds the vertical force of each active on-wall line load on wall nWINDEX into the axial
    ''' array P for stage MyN. The load is carried down from its elevation to every node below it.
    ''' An unallocated L ends the routine silently through the empty Catch.
    ''' </summary>
    Public Sub PAXIAL_VerticalLineLoads(ByRef L() As LineLoad, ByRef MyW As Wall, ByRef nWINDEX As Int32,
                                        ByRef MyN As Int32)
        Dim i, j, Xo As Int32
        Try
            Xo = L.GetUpperBound(0)
            For j = 0 To Xo
                If L(j).WallIndex = nWINDEX And L(j).IsOnWall And L(j).IsActive(MyN) = True Then
                    For i = 0 To MyW.Nd
                        ' A node takes the load when it is at or below the load's elevation. For
                        ' example, with Pz = 5, S = 2 and Z = -3, each node with EL <= -3 gains
                        ' 10.
                        If MyW.EL(i) <= L(j).Z(MyN) Then
                            MyW.P(i, MyN) += L(j).Pz(MyN) * MyW.S
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the vertical component of active on-wall surcharges for wall nWINDEX into P. Nodes
    ''' within the surcharge's elevation span receive a partial amount based on their element
    ''' length, and every node below the span receives the full bottom value P2. The loop starts at
    ''' node 1, so node 0 is never changed here.
    ''' </summary>
    Public Sub PAXIAL_VerticalSurcharge(ByRef S() As Surcharge, ByRef MyN As Int32, ByRef MyW As Wall, ByRef nWINDEX As Int32)
        Dim i, j, Xo As Int32
        Dim Pz, Pz1, Z1, Z2, P1, P2 As Double
        Try
            Xo = S.GetUpperBound(0)
            For j = 0 To Xo
                If S(j).WallIndex = nWINDEX And S(j).IsOnWall And S(j).IsActive(MyN) = True Then
                    ' Z1 is the higher end and Z2 the lower end, whichever of the two stored
                    ' points each one is. P1 and P2 below are the matching end pressures scaled by
                    ' the wall's S.
                    Z1 = Max(S(j).Z(0, MyN), S(j).Z(1, MyN))
                    Z2 = Min(S(j).Z(0, MyN), S(j).Z(1, MyN))
                    If S(j).Z(0, MyN) > S(j).Z(1, MyN) Then 'assume top pressure is for P[0]
                        P1 = S(j).qZ(0, MyN) * MyW.S
                        P2 = S(j).qZ(1, MyN) * MyW.S
                        ' Rate of change of the scaled pressure per unit elevation. When both ends
                        ' share one elevation neither branch runs, and the Z2 <> Z1 guard then
                        ' skips the surcharge.
                        Pz = (P2 - P1) / (Z2 - Z1)
                    ElseIf S(j).Z(0, MyN) < S(j).Z(1, MyN) Then
                        P1 = S(j).qZ(1, MyN) * MyW.S
                        P2 = S(j).qZ(0, MyN) * MyW.S
                        Pz = (P2 - P1) / (Z2 - Z1)
                    End If
                    If Z2 <> Z1 Then
                        For i = 1 To MyW.Nd
                            ' Adds the node's element length times the mean of P1 and the pressure
                            ' at the node. For example, with Z1 = 0, Z2 = -4, P1 = 10, P2 = 30
                            ' gives Pz = -5. A node at EL -2 with the next at -2.5 then gains 0.5
                            ' * (20 + 10) / 2 = 7.5.
                            If MyW.EL(i) < Z1 And MyW.EL(i) >= Z2 Then
                                MyW.P(i, MyN) += (MyW.EL(i) - MyW.EL(i + 1)) _
                                    * (2.0 * P1 + Pz * (MyW.EL(i) - Z1)) / 2.0
                            ElseIf MyW.EL(i) < Z2 Then
                                ' Nodes below the span's bottom take the whole lower-end pressure.
                                MyW.P(i, MyN) += P2
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the summed field surcharge pressure at horizontal position X for stage MyN. Only
    ''' active surcharges that are both surface and field types are counted. The result is 0 when
    ''' none covers X. If an exception occurs, it is caught and whatever was summed up to that point
    ''' is returned.
    ''' </summary>
    Public Function QfieldSuchargesAtX(ByRef MyN As Int32, ByRef X As Double, ByRef S() As Surcharge) As Double
        Dim j, Xo As Int32
        Dim Ppres As Double = 0.0
        Try
            Xo = S.GetUpperBound(0)
            Dim Pz As Double
            For j = 0 To Xo
                If S(j).IsActive(MyN) = True Then
                    If S(j).IsSurface = True And S(j).IsFieldSurcharge = True Then
                        ' The covered range includes both ends, and it assumes X(0) <= X(1).
                        ' Inside that range the pressure is found from the two end pressures with
                        ' Find_VALinBetweenX.
                        If X < S(j).X(0) Or X > S(j).X(1) Then
                            Continue For
                        Else
                            Pz = Find_VALinBetweenX(X, S(j).X(0), S(j).qZ(0, MyN),
                                                          S(j).X(1), S(j).qZ(1, MyN))
                            Ppres += Pz
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return Ppres
    End Function

    Public Sub PlaceWallLoadOnWallSurcharge(ByRef MyN As Int32, ByRef MyW As Wall,
                                            ByRef qTop As Double, ByRef Ztop As Double, ByRef qBot As Double, ByRef Zbot As Double,
                                            ByRef MyLF As Double)
        'place uniform rectangular load
        Dim i, iTop, iBot, j As Int32
        Dim Ystart, Yend As Double
        ' A return of -1 from either lookup makes the routine exit without changing the wall.
        iTop = Find_iAtEL(MyW, Ztop)
        iBot = Find_iAtEL(MyW, Zbot)
        If iTop = -1 Or iBot = -1 Then Exit Sub
        ' When both elevations map to one node, the load is spread over that node and the next
        ' one, so that the span covers at least one element.
        If iTop = iBot Then iBot = iTop + 1
        If iTop > iBot Then
            j = iTop
            iTop = iBot
            iBot = j
        End If
        If iTop = iBot Then Exit Sub
        Dim dQdz As Double
        ' The slope is taken between the two node elevations, so at i = iBot the expression gives
        ' exactly qBot.
        dQdz = (qBot - qTop) / (MyW.EL(iTop) - MyW.EL(iBot))
        For i = iTop To iBot
            ' For example, with qTop = 10, qBot = 30, EL(iTop) = 0 and EL(iBot) = -4, dQdz = 5,
            ' and a node at EL -2 receives 10 + 5 * 2 = 20, times MyLF.
            MyW.QpresI(i, MyN) += MyLF * (qTop + dQdz * (MyW.EL(iTop) - MyW.EL(i)))
            MyW.QpresJ(i, MyN) += MyLF * (qTop + dQdz * (MyW.EL(iTop) - MyW.EL(i)))
        Next
        MyW.QpresI(iTop, MyN) -= qTop * MyLF
        MyW.QpresJ(iBot, MyN) -= qBot * MyLF
    End Sub

    ''' <summary>
    ''' Finds where the line through (X0, Y0) with slope m meets the stage's left or right ground
    ''' profile. On success it writes xi/yi and returns True. Otherwise it returns False and leaves
    ''' xi/yi unchanged.
    ''' </summary>
    Public Function Find_Line_StageIntersection(ByVal LookLeft As Boolean, ByRef X0 As Double, ByRef Y0 As Double,
                                   ByRef m As Double, ByRef ST As Stage, ByRef xi As Double,
                                   ByRef yi As Double) As Boolean
        Dim Found As Boolean
        Dim j As Int32
        Dim U, V, X1, Y1, X2, Y2 As Double
        Dim Xint, Yint As Double
        If LookLeft = True Then
            j = ST.SurfaceL.GetUpperBound(0)
            Y2 = Y0 + m * (ST.SurfaceL(0).X - X0)
            If ST.SurfaceL(0).Y > Y2 Then 'point 0 is above line
                ' On the left, a ground end above the line counts as a hit only for a falling
                ' line. The hit is placed at that end's height. For example, with X0 = 0, Y0 = 0,
                ' m = -0.5 and SurfaceL(0) at (-10, 8), the line is at 5 there, so Yint = 8 and
                ' Xint = -16.
                If m >= 0 Then Return False
                Found = True
                Yint = ST.SurfaceL(0).Y
                Xint = ((Yint - Y0) / m) + X0
            Else
                ' Otherwise each consecutive pair of vertices is tested with LinesIntersect, and
                ' the first segment that reports a hit wins.
                X1 = ST.SurfaceL(0).X
                Y1 = ST.SurfaceL(0).Y
                For U = 1 To j
                    X2 = ST.SurfaceL(U).X
                    Y2 = ST.SurfaceL(U).Y
                    Found = LinesIntersect(X0, Y0, m, X1, Y1, X2, Y2, Xint, Yint)
                    If Found = True Then Exit For
                    X1 = X2
                    Y1 = Y2
                Next
            End If
        End If
        ' The right-hand profile is tested against its last vertex instead. There a hit needs a
        ' rising line (m > 0), and the segment walk is the same.
        If LookLeft = False Then
            j = ST.SurfaceR.GetUpperBound(0)
            Y2 = Y0 + m * (ST.SurfaceR(j).X - X0)
            If ST.SurfaceR(j).Y > Y2 Then 'point 0 is above line
                If m <= 0 Then Return False
                Found = True
                Yint = ST.SurfaceR(j).Y
                Xint = ((Yint - Y0) / m) + X0
            Else
                X1 = ST.SurfaceR(0).X
                Y1 = ST.SurfaceR(0).Y
                For U = 1 To j
                    X2 = ST.SurfaceR(U).X
                    Y2 = ST.SurfaceR(U).Y
                    Found = LinesIntersect(X0, Y0, m, X1, Y1, X2, Y2, Xint, Yint)
                    If Found = True Then Exit For
                    X1 = X2
                    Y1 = Y2
                Next
            End If
        End If
        ' The outputs are written only on success, so callers keep their previous xi/yi when no
        ' hit is found.
        If Found = True Then
            xi = Xint
            yi = Yint
        End If
        Find_Line_StageIntersection = Found
    End Function

    ''' <summary>
    ''' Finds where a line from (X0, Y0) with slope m meets the ground polyline Xground/Zground. It
    ''' expects both arrays to have the same bounds and Xground to increase. A horizontal line (m =
    ''' 0) is handled by direct interpolation from the chosen side. Any other slope walks the
    ''' segments from the left, with end-elevation extensions at both ends.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection(ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef xi As Double,
                               ByRef yi As Double, ByRef Xground() As Double, ByRef Zground() As Double, LookFromleft As Boolean) As Boolean
        Dim Found As Boolean
        Dim j, J0 As Int32
        Dim U, V, X1, Z1, X2, Z2 As Double
        Dim Xint, Zint As Double
        J0 = Xground.GetUpperBound(0)
        ' For a horizontal line, looking from the left takes the first segment at or right of X0
        ' whose elevation range contains Y0, or else the segment that strictly contains X0 and
        ' crosses Y0.
        If m = 0 Then
            If LookFromleft Then
                For j = 0 To J0 - 1
                    If Xground(j) >= X0 Then
                        U = Max(Zground(j), Zground(j + 1))
                        V = Min(Zground(j), Zground(j + 1))
                        If V <= Y0 And Y0 <= U Then
                            Zint = Y0
                            ' A vertical segment gives its own X. Otherwise X is interpolated with
                            ' the inverse slope dX/dZ at elevation Y0.
                            If Xground(j) = Xground(j + 1) Then
                                Xint = Xground(j)
                            Else
                                If U <> V Then
                                    U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                Else
                                    ' For a flat segment, the enclosing test means Y0 equals
                                    ' Zground(j), so the added term is zero and Xint = Xground(j).
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                End If
                            End If
                            Found = True
                            Exit For
                        End If
                    ElseIf Xground(j) < X0 And X0 < Xground(j + 1) Then
                        If Zground(j + 1) = Zground(j) Then
                        ElseIf Y0 <= Max(Zground(j + 1), Zground(j)) And Y0 >= Min(Zground(j + 1), Zground(j)) Then
                            U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                            Xint = Xground(j) + U * (Y0 - Zground(j))
                            Zint = Y0
                            Found = True
                            Exit For
                        End If
                    End If
                Next
            Else 'look from right
                ' Looking from the right scans the segments downward and takes the first one at or
                ' left of X0 whose elevation range contains Y0. No strict-containment test is done
                ' on this side.
                For j = J0 - 1 To 0 Step -1
                    If Xground(j) <= X0 Then
                        U = Max(Zground(j), Zground(j + 1))
                        V = Min(Zground(j), Zground(j + 1))
                        If V <= Y0 And Y0 <= U Then
                            Zint = Y0
                            If Xground(j) = Xground(j + 1) Then
                                Xint = Xground(j)
                            Else
                                If U <> V Then
                                    U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                Else
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                End If
                            End If
                            Found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            ' Height of the line at the first vertex. If the ground starts above it, a falling
            ' line is extended to that height. For a rising line Found is cleared and the segment
            ' walk still runs.
            U = Y0 + m * (Xground(0) - X0)
            If Zground(0) > U Then
                If m > 0 Then
                    Found = False
                Else
                    Found = True
                    Zint = Zground(0)
                    Xint = ((Zint - Y0) / m) + X0
                    GoTo L400000
                End If
            End If
            ' Each segment is tested in order from the left with LinesIntersect, and the first hit
            ' jumps straight to the output step.
            X1 = Xground(0)
            Z1 = Zground(0)
            For V = 1 To J0
                X2 = Xground(V)
                Z2 = Zground(V)
                Found = LinesIntersect(X0, Y0, m, X1, Z1, X2, Z2, Xint, Zint)
                If Found = True Then GoTo L400000
                X1 = X2
                Z1 = Z2
            Next
            ' With no segment hit, a ground end above the line counts only for a rising line,
            ' placed at that end's height. For example, with X0 = 0, Y0 = 0, m = 0.5 and the last
            ' vertex at (10, 8), the result is Xint = 16 and Zint = 8.
            U = Y0 + m * (Xground(J0) - X0)
            If Zground(J0) > U Then 'point 0 is above line
                If m < 0 Then Return False
                Found = True
                Zint = Zground(J0)
                Xint = ((Zint - Y0) / m) + X0
            Else 'point j0 is below line
            End If
        End If
L400000:
        If Found = True Then
            xi = Xint
            yi = Zint
        End If
        Find_Line_SurfaceIntersection = Found
    End Function

    ''' <summary>
    ''' Same search as the overload above, and it also reports, through iP1/iP2, the indices of the
    ''' two vertices of the segment that was hit.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection(ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef xi As Double,
                               ByRef yi As Double, ByRef Xground() As Double, ByRef Zground() As Double, LookFromleft As Boolean,
                               ByRef iP1 As Int32, ByRef iP2 As Int32) As Boolean
        Dim Found As Boolean
        Dim j, J0 As Int32
        Dim U, V, X1, Z1, X2, Z2 As Double
        Dim Xint, Zint As Double
        J0 = Xground.GetUpperBound(0)
        If m = 0 Then
            If LookFromleft Then
                For j = 0 To J0 - 1
                    If Xground(j) >= X0 Then
                        U = Max(Zground(j), Zground(j + 1))
                        V = Min(Zground(j), Zground(j + 1))
                        If V <= Y0 And Y0 <= U Then
                            Zint = Y0
                            If Xground(j) = Xground(j + 1) Then
                                Xint = Xground(j)
                            Else
                                If U <> V Then
                                    U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                Else
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                End If
                            End If
                            Found = True
                            iP1 = j
                            iP2 = j + 1
                            Exit For
                        End If
                    ElseIf Xground(j) < X0 And X0 < Xground(j + 1) Then
                        If Zground(j + 1) = Zground(j) Then
                        ElseIf Y0 <= Max(Zground(j + 1), Zground(j)) And Y0 >= Min(Zground(j + 1), Zground(j)) Then
                            U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                            Xint = Xground(j) + U * (Y0 - Zground(j))
                            Zint = Y0
                            Found = True
                            iP1 = j
                            iP2 = j + 1
                            Exit For
                        End If
                    End If
                Next
            Else 'look from right
                For j = J0 - 1 To 0 Step -1
                    If Xground(j) <= X0 Then
                        U = Max(Zground(j), Zground(j + 1))
                        V = Min(Zground(j), Zground(j + 1))
                        If V <= Y0 And Y0 <= U Then
                            Zint = Y0
                            If Xground(j) = Xground(j + 1) Then
                                Xint = Xground(j)
                            Else
                                If U <> V Then
                                    U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                Else
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                End If
                            End If
                            ' When looking from the right, the pair is reported with the
                            ' right-hand vertex first.
                            iP1 = j + 1
                            iP2 = j
                            Found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            U = Y0 + m * (Xground(0) - X0)
            If Zground(0) > U Then
                If m > 0 Then
                    Found = False
                Else
                    Found = True
                    Zint = Zground(0)
                    Xint = ((Zint - Y0) / m) + X0
                    ' A hit from extending the first vertex reports the first segment, 0 and 1.
                    iP1 = 0
                    iP2 = 1
                    GoTo L400000
                End If
            End If
            X1 = Xground(0)
            Z1 = Zground(0)
            For V = 1 To J0
                X2 = Xground(V)
                Z2 = Zground(V)
                Found = LinesIntersect(X0, Y0, m, X1, Z1, X2, Z2, Xint, Zint)
                If Found = True Then
                    ' A segment hit reports its two vertices in left-to-right order.
                    iP1 = V - 1
                    iP2 = V
                    GoTo L400000
                End If
                X1 = X2
                Z1 = Z2
            Next
            ' A hit from extending the last vertex sets no indices, so iP1/iP2 keep the values the
            ' caller passed in.
            U = Y0 + m * (Xground(J0) - X0)
            If Zground(J0) > U Then 'point 0 is above line
                If m < 0 Then Return False
                Found = True
                Zint = Zground(J0)
                Xint = ((Zint - Y0) / m) + X0
            Else 'point j0 is below line
            End If
        End If
L400000:
        If Found = True Then
            xi = Xint
            yi = Zint
        End If
        Find_Line_SurfaceIntersection = Found
    End Function

    ''' <summary>
    ''' Performs the same steps as the indexed overload of Find_Line_SurfaceIntersection. It has the
    ''' same horizontal-line cases, the same end extensions and the same iP1/iP2 reporting, and it
    ''' writes xi/yi only on success.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersectionFromPoint(ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef xi As Double,
                               ByRef yi As Double, ByRef Xground() As Double, ByRef Zground() As Double, LookFromleft As Boolean,
                               ByRef iP1 As Int32, ByRef iP2 As Int32) As Boolean
        'use this for mono curvature surcharges
        Dim Found As Boolean
        Dim j, J0 As Int32
        Dim U, V, X1, Z1, X2, Z2 As Double
        Dim Xint, Zint As Double
        J0 = Xground.GetUpperBound(0)
        If m = 0 Then
            If LookFromleft Then
                For j = 0 To J0 - 1
                    If Xground(j) >= X0 Then
                        U = Max(Zground(j), Zground(j + 1))
                        V = Min(Zground(j), Zground(j + 1))
                        If V <= Y0 And Y0 <= U Then
                            Zint = Y0
                            If Xground(j) = Xground(j + 1) Then
                                Xint = Xground(j)
                            Else
                                If U <> V Then
                                    U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                Else
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                End If
                            End If
                            Found = True
                            iP1 = j
                            iP2 = j + 1
                            Exit For
                        End If
                    ElseIf Xground(j) < X0 And X0 < Xground(j + 1) Then
                        If Zground(j + 1) = Zground(j) Then
                        ElseIf Y0 <= Max(Zground(j + 1), Zground(j)) And Y0 >= Min(Zground(j + 1), Zground(j)) Then
                            U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                            Xint = Xground(j) + U * (Y0 - Zground(j))
                            Zint = Y0
                            Found = True
                            iP1 = j
                            iP2 = j + 1
                            Exit For
                        End If
                    End If
                Next
            Else 'look from right
                For j = J0 - 1 To 0 Step -1
                    If Xground(j) <= X0 Then
                        U = Max(Zground(j), Zground(j + 1))
                        V = Min(Zground(j), Zground(j + 1))
                        If V <= Y0 And Y0 <= U Then
                            Zint = Y0
                            If Xground(j) = Xground(j + 1) Then
                                Xint = Xground(j)
                            Else
                                If U <> V Then
                                    U = (Xground(j + 1) - Xground(j)) / (Zground(j + 1) - Zground(j))
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                Else
                                    Xint = Xground(j) + U * (Y0 - Zground(j))
                                End If
                            End If
                            ' Looking from the right, the hit segment is reported with its
                            ' right-hand vertex first, as in the indexed overload.
                            iP1 = j + 1
                            iP2 = j
                            Found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            U = Y0 + m * (Xground(0) - X0)
            If Zground(0) > U Then
                If m > 0 Then
                    Found = False
                Else
                    Found = True
                    Zint = Zground(0)
                    Xint = ((Zint - Y0) / m) + X0
                    iP1 = 0
                    iP2 = 1
                    GoTo L400000
                End If
            End If
            X1 = Xground(0)
            Z1 = Zground(0)
            For V = 1 To J0
                X2 = Xground(V)
                Z2 = Zground(V)
                Found = LinesIntersect(X0, Y0, m, X1, Z1, X2, Z2, Xint, Zint)
                If Found = True Then
                    iP1 = V - 1
                    iP2 = V
                    GoTo L400000
                End If
                X1 = X2
                Z1 = Z2
            Next
            ' As in the other versions, a hit at the far end extension leaves iP1/iP2 unchanged
            ' and needs a rising line.
            U = Y0 + m * (Xground(J0) - X0)
            If Zground(J0) > U Then 'point 0 is above line
                If m < 0 Then Return False
                Found = True
                Zint = Zground(J0)
                Xint = ((Zint - Y0) / m) + X0
            Else 'point j0 is below line
            End If
        End If
L400000:
        If Found = True Then
            xi = Xint
            yi = Zint
        End If
        Find_Line_SurfaceIntersectionFromPoint = Found
    End Function

End Module
