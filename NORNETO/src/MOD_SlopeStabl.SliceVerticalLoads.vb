' Adds vertical loads from user-defined loads to each slice of a sliding surface, summing them
' into the slice field QsurY for construction stage MyN. Qy_Slice drives the process: line loads
' and strip surcharges are always applied, while footings, buildings, point loads, vehicles and
' area surcharges are added only when SLR.L3D_Type is positive. Those later loads are spread over
' the out-of-plane strip between y1 and y2 by dividing by its width, which turns a force into a
' load per unit width. Each load is scaled by a factor from a LoadFactorSlope_* function or from
' the soil code before its share is added. Errors inside a load group are caught and dropped,
' which leaves out that load or the rest of its group.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Module MOD_SlopeStabl
    Partial Public Class SlidingSurface

        ''' <summary>
        ''' Applies every load type to the slices of S for stage MyN. QsurY is only added to here,
        ''' so any value already in it is kept and the new loads add to it.
        ''' </summary>
        Public Sub Qy_Slice(ByVal MyN As Integer, ByVal y1 As Double, ByVal y2 As Double, ByRef S As SlidingSurface, ByRef SLR As SlopeSearch, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef DR_Side As Integer, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseSoilCode As Boolean, ByRef SLP As SlopePoint)
            Dim MyJ As Integer
            Dim ja As Integer
            Dim jb As Integer
            Dim F_LP As Double = TempUserCode.S(0).F_LV
            ' Buildings take this single factor from the first soil-code entry instead of a
            ' per-load factor function.
            Dim LoadFactor2 As Double = TempUserCode.S(0).F_LP
            'Line Loads
            Call Qy_LineLoads(MyN, S, DS, TempUserCode, SoilCase1, DR_Side, UseStandardFactorB, StandardFactor, UseSoilCode, SLP)
            'Surcharges
            Call Qy_StripLoads(MyN, S, DS, TempUserCode, SoilCase1, DR_Side, UseStandardFactorB, StandardFactor, UseSoilCode, SLP)
            ' The loads below have a position across the section (y) and are divided by the strip
            ' width |y2 − y1|. They are skipped entirely when L3D_Type is zero or negative.
            If SLR.L3D_Type > 0 Then
                'Footings
                Call Qy_footings(MyN, S, DS, ModMain.Footings, y1, y2, True, DR_Side, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, UseSoilCode, SLP)
            End If
            If SLR.L3D_Type > 0 Then
                Dim P As Double
                'Buildings
                Dim LoadCase1 As String
                ' Each load group sits in its own Try. An exception from one entry, for example an
                ' array that is Nothing, ends that group's loop but lets the later groups run.
                Try
                    Dim iMaxB As Integer = Buildings.GetUpperBound(0)
                    For MyJ = 0 To iMaxB
                        ' A stage beyond the building's last IsActive entry uses that last entry.
                        ' The clamped index jb, not MyN, is also the stage passed on.
                        jb = System.Math.Min(MyN, Buildings(MyJ).IsActive.GetUpperBound(0))
                        If Buildings(MyJ).IsActive(jb) Then
                            ' A building loads the slices either through its grid of footings or,
                            ' with a base slab, as a uniform surcharge over BaseArea. Both use
                            ' LoadFactor2 and the y1–y2 strip.
                            If Not Buildings(MyJ).UseBaseSlab Then
                                Call Qy_Buildingfootings(jb, S, DS, Buildings(MyJ).Foot, y1, y2, True, LoadFactor2)
                            Else
                                Call Qy_UniformAreaSurcharge(jb, Buildings(MyJ).BaseArea, S, LoadFactor2, y1, y2)
                            End If
                        End If
                    Next MyJ
                Catch ex11233334 As Exception
                End Try
                'Point Loads
                Try
                    Dim iMaxP As Integer = PointLoads.GetUpperBound(0)
                    For MyJ = 0 To iMaxP
                        LoadCase1 = ""
                        ' LoadCase1 is cleared before each factor call so that no value from the
                        ' previous load is passed in.
                        P = LoadFactorSlope_PointLoad(MyN, PointLoads(MyJ), MyJ, DS, UseSoilCode, TempUserCode, SoilCase1, LoadCase1, DR_Side, UseStandardFactorB, StandardFactor, SLP.X)
                        ' Qy_PointLoad clamps the stage index itself, so MyN goes in unclamped.
                        Call Qy_PointLoad(MyN, PointLoads(MyJ), S, DS, P, y1, y2)
                    Next MyJ
                Catch ex11233334 As Exception
                End Try
                'Vehicles
                Try
                    Dim iMaxP As Integer = Vehicles.GetUpperBound(0)
                    For MyJ = 0 To iMaxP
                        LoadCase1 = ""
                        P = LoadFactorSlope_Vehicle(MyN, Vehicles(MyJ), MyJ, DS, UseSoilCode, TempUserCode, SoilCase1, LoadCase1, DR_Side, UseStandardFactorB, StandardFactor, SLP.X)
                        ' Inside Qy_Vehicle each axle is split into two wheel points, each
                        ' carrying half the axle load.
                        Call Qy_Vehicle(MyN, Vehicles(MyJ), S, DS, P, y1, y2)
                    Next MyJ
                Catch ex11233334 As Exception
                End Try
                'Area Loads
                Try
                    Dim iMaxP As Integer = UniformAreaSurcharges.GetUpperBound(0)
                    For MyJ = 0 To iMaxP
                        LoadCase1 = ""
                        P = LoadFactorSlope_UniformAreaSurcharge(MyN, UniformAreaSurcharges(MyJ), MyJ, DS, UseSoilCode, TempUserCode, SoilCase1, LoadCase1, DR_Side, UseStandardFactorB, StandardFactor, SLP.X)
                        ' P is the factor for this area. Qy_UniformAreaSurcharge multiplies the
                        ' area's qZ by it and divides by the strip width.
                        Call Qy_UniformAreaSurcharge(MyN, UniformAreaSurcharges(MyJ), S, P, y1, y2)
                    Next MyJ
                Catch ex11233334 As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Factors each active line load of DS for stage MyN and hands it to Qy_LineLoad, which
        ''' adds it to the one slice it falls in.
        ''' </summary>
        Public Sub Qy_LineLoads(ByRef MyN As Integer, ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef DRSide As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseSoilCode As Boolean, ByRef SLP As SlopePoint)
            Dim MyLL As Integer
            Dim MyJ As Integer
            Dim iMax As Integer
            Dim LoadCase1 As String
            Try
                ' If DS.LineLoads is Nothing or any entry fails, the outer Catch ends the whole
                ' loop, so later line loads are not applied.
                iMax = DS.LineLoads.GetUpperBound(0)
                Dim LoadFactor2 As Double = tempUserCode.S(0).F_LV
                For MyLL = 0 To iMax
                    ' Stages beyond the last IsActive entry use that entry, as in
                    ' LoadFactorSlope_LineLoad and Qy_LineLoad.
                    MyJ = Math.Min(MyN, DS.LineLoads(MyLL).IsActive.GetUpperBound(0))
                    If DS.LineLoads(MyLL).IsActive(MyJ) Then
                        LoadCase1 = ""

                        ' The soil-code factor set above is only a starting value. Each active
                        ' load replaces it with its own factor, which also depends on the slope
                        ' point SLP.
                        LoadFactor2 = LoadFactorSlope_LineLoad(MyN, DS.LineLoads(MyLL), MyLL, DS, UseSoilCode, tempUserCode, SoilCase1, LoadCase1, DRSide, UseStandardFactorB, StandardFactor, SLP.X, SLP.Y)

                        Call Qy_LineLoad(MyN, DS.LineLoads(MyLL), DS, S, LoadFactor2)
                    End If
                Next MyLL
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Adds one line load, scaled by LF, to the QsurY of at most one slice: the slice whose x
        ''' range holds L.X.
        ''' </summary>
        Public Sub Qy_LineLoad(ByRef MyN As Integer, ByRef L As LineLoad, ByRef DS As DesignSection, ByRef S As SlidingSurface, ByRef LF As Double)
            Dim MyJ As Integer
            Dim iMax As Integer = S.Slices.GetUpperBound(0)
            Dim xc1 As Double, xc2 As Double, yc1 As Double, yc2 As Double
            Dim zMinTemp As Double
            Dim k As Integer = Math.Min(MyN, L.IsActive.GetUpperBound(0))
            If L.IsSurface = True Then
                For MyJ = 0 To iMax
                    ' The x test is half-open. A load exactly on a slice boundary goes to the
                    ' slice on its right, and a load at the right end of the last slice matches no
                    ' slice.
                    If L.X >= S.Slices(MyJ).Xs1 And L.X < S.Slices(MyJ).Xs2 Then
                        S.Slices(MyJ).QsurY += L.Pz(k) * LF
                        ' A surface load is always taken as inside the sliding mass, so no depth
                        ' test is made.
                        Exit Sub
                    End If
                Next MyJ
            End If
            If L.IsSurface = False Then
                For MyJ = 0 To iMax
                    xc1 = S.Slices(MyJ).Xs1
                    xc2 = S.Slices(MyJ).Xs2
                    If L.X >= xc1 And L.X < xc2 Then
                        ' For a buried load, zMinTemp is the ground surface height at L.X for
                        ' stage MyN. zMax is the slice base height, found by linear interpolation
                        ' between Zs1 and Zs2.
                        zMinTemp = Y_SurfaceGeneral(MyN, L.X, DS)
                        ' Example: Xs1 = 10, Zs1 = 2, Zs2 = 4, DX = 2 and L.X = 11 give zMax = (4
                        ' − 2) / 2 × 1 + 2 = 3.
                        Dim zMax As Double = (S.Slices(MyJ).Zs2 - S.Slices(MyJ).Zs1) / S.Slices(MyJ).DX * (L.X - S.Slices(MyJ).Xs1) + S.Slices(MyJ).Zs1
                        ' The load counts only when its level L.Z(k) lies between the base and the
                        ' surface, both ends included. A load below the sliding surface adds
                        ' nothing.
                        If zMinTemp >= L.Z(k) And L.Z(k) >= zMax Then
                            S.Slices(MyJ).QsurY += L.Pz(k) * LF
                            Exit For
                        End If
                    End If
                Next MyJ
            End If
        End Sub
        ''' <summary>
        ''' Applies each active strip surcharge to every slice. The factor is found once per
        ''' surcharge, then Qy_StripLoad gives each slice's share, which is added to QsurY.
        ''' </summary>
        Public Sub Qy_StripLoads(ByRef MyN As Integer, ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef DRside As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseSoilCode As Boolean, ByRef SLP As SlopePoint)
            Dim MyJ As Integer
            Dim MyK As Integer
            Dim iMax As Integer
            Dim iMax2 As Integer
            Dim q1z As Double, q2z As Double, q As Double
            Dim LoadCase1 As String
            Try
                iMax = DS.Surcharges.GetUpperBound(0)
                Dim LoadFactor2 As Double = TempUserCode.S(0).F_LV
                iMax2 = S.Slices.GetUpperBound(0)
                For MyK = 0 To iMax
                    Try
                    ' IsActive is indexed with MyN unclamped. If MyN is past its bound, the inner
                    ' Catch skips just this surcharge and the loop goes on.
                    If DS.Surcharges(MyK).IsActive(MyN) = True Then

                        LoadFactor2 = LoadFactorSlope_StripSurcharge(MyN, DS.Surcharges(MyK), MyK, UseSoilCode, DS, TempUserCode, SoilCase1, LoadCase1, DRside, UseStandardFactorB, StandardFactor, SLP.X, SLP.Y)

                        For MyJ = 0 To iMax2
                            ' q1z and q2z are scratch values that Qy_StripLoad overwrites with the
                            ' end intensities. Within each call they are written before being
                            ' read.
                            q = Qy_StripLoad(MyN, DS.Surcharges(MyK), S.Slices(MyJ).Xs1, S.Slices(MyJ).Zs1, S.Slices(MyJ).Xs2, S.Slices(MyJ).Zs2, S.Slices(MyJ).ZT1, S.Slices(MyJ).ZT2, DS, q1z, q2z, LoadFactor2)
                            S.Slices(MyJ).QsurY += q
                        Next MyJ
                    End If
                    Catch ex2 As Exception
                    End Try
                Next MyK
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Returns one strip surcharge's share on a slice, times LF. The intensity runs linearly
        ''' between the surcharge's two end points and is integrated with the trapezoid rule over
        ''' the part of the surcharge inside the slice.
        ''' </summary>
        Public Function Qy_StripLoad(ByRef MyN As Integer, ByRef SUR As Surcharge, ByRef xs1 As Double, ByRef ys1 As Double, ByRef xs2 As Double, ByRef ys2 As Double, ByRef yt1 As Double, ByRef yt2 As Double, ByRef DS As DesignSection, ByRef q1Z As Double, ByRef q2Z As Double, ByRef LF As Double) As Double
            'Ermittelt die Streifenlast, die auf das Gleitsegment wirkt
            '(xs1/ys1) - (xs2/ys2) Linie des Gleitsegments
            Dim Load1 As Double = 0
            ' An inactive surcharge returns 0. This index is not clamped, so a stage past the
            ' bound raises an exception that the caller catches.
            If SUR.IsActive(MyN) = False Then GoTo EndLoad

            Dim dyTop As Double, dyBase As Double
            Dim A As Double, B As Double
            Dim t As Double
            Dim Px() As Double, Py() As Double, T1Y() As Double, T1Q() As Double
            Dim L As Double
            Dim InvertedSlope As Boolean
            'Searchs Surcharge Count t
            t = -1
            ReDim Px(1), Py(1), T1Q(1), T1Y(1)
            'Calculation of the deggree of inclination of the load/unload plane:
            If SUR.IsSurface = True Then
                ' A surface surcharge lying wholly left or wholly right of the slice gives no
                ' load.
                If SUR.X(0) < xs1 And SUR.X(1) < xs1 Then GoTo EndLoad
                If SUR.X(0) > xs2 And SUR.X(1) > xs2 Then GoTo EndLoad
                ' A is the change of intensity per unit x along the surcharge. Every clipped end
                ' intensity below is derived from it.
                A = (SUR.qZ(1, MyN) - SUR.qZ(0, MyN)) / (SUR.X(1) - SUR.X(0))
                B = (SUR.Z(1, MyN) - SUR.Z(0, MyN)) / (SUR.X(1) - SUR.X(0))
                'Check if Coords xs1/ys1 or xs2/ys2 are within Surcharge x-depth
                If SUR.X(0) < SUR.X(1) Then
                    'Schnittpunkt ermitteln
                    If SUR.X(0) < xs1 And SUR.X(1) > xs2 Then
                        'The line of the slide traverses the surcharge
                        Px(0) = xs1
                        q1Z = SUR.qZ(0, MyN) + A * (xs1 - SUR.X(0))
                        Px(1) = xs2
                        q2Z = SUR.qZ(0, MyN) + A * (Px(1) - SUR.X(0))
                        GoTo WithinValues
                    End If
                Else
                    If SUR.X(1) < xs1 And SUR.X(0) > xs2 Then
                        'The line of the slide traverses the surcharge
                        Px(0) = xs1
                        q1Z = SUR.qZ(0, MyN) + A * (xs1 - SUR.X(0))
                        Px(1) = xs2
                        q2Z = SUR.qZ(0, MyN) + A * (Px(1) - SUR.X(0))
                        GoTo WithinValues
                    End If
                End If
                ' Otherwise one end lies inside the slice. That end keeps its own intensity, and
                ' the other end is clipped to the slice side it passes, with its intensity shifted
                ' by A times the x distance.
                If SUR.X(0) >= xs1 And SUR.X(0) <= xs2 Then
                    'X(0) lies within the width of the slice
                    Px(0) = SUR.X(0)
                    q1Z = SUR.qZ(0, MyN)
                    If SUR.X(1) >= xs1 And SUR.X(1) <= xs2 Then
                        'X(1) lies within the width of the slice
                        Px(1) = SUR.X(1)
                        q2Z = SUR.qZ(1, MyN)
                    ElseIf SUR.X(1) > xs2 Then
                        'X(1) lies to the right of the width of the slice
                        Px(1) = xs2
                        ' Example: X(0) = 3 with intensity 10, A = 2 and xs2 = 5 give Px(1) = 5
                        ' and q2Z = 10 + 2 × (5 − 3) = 14.
                        q2Z = q1Z + A * (Px(1) - Px(0))
                    ElseIf SUR.X(1) < xs1 Then
                        'X(1) lies to the left of the width of the slice
                        Px(1) = xs1
                        q2Z = q1Z + A * (Px(1) - Px(0))
                    End If
                    GoTo WithinValues
                End If
                ' Reached only if X(0) is outside the slice, so here X(1) is the inside end and
                ' X(0) is the end that gets clipped.
                If SUR.X(1) >= xs1 And SUR.X(1) <= xs2 Then
                    'X(1) lies within the width of the slice
                    Px(1) = SUR.X(1)
                    q2Z = SUR.qZ(1, MyN)
                    If SUR.X(0) > xs2 Then
                        'X(0) lies to the right of the width of the slice
                        Px(0) = xs2
                        q1Z = q2Z + A * (Px(0) - Px(1))
                    ElseIf SUR.X(0) < xs1 Then
                        'X(0) lies to the left of the width of the slice
                        Px(0) = xs1
                        q1Z = q2Z + A * (Px(0) - Px(1))
                    End If
                    GoTo WithinValues
                End If
                ' With no end inside and no full span, the surcharge does not overlap the slice.
                GoTo EndLoad
            End If
WithinValues:
            If SUR.IsSurface = True Then
                Py(0) = Y_SurfaceGeneral(MyN, Px(0), DS)
                Py(1) = Y_SurfaceGeneral(MyN, Px(1), DS)
                'Slice in Surcharge
                L = Sqrt((Px(0) - Px(1)) ^ 2 + (Py(0) - Py(1)) ^ 2)
                Load1 = (q1Z + q2Z) * L / 2
            End If
            If SUR.IsSurface = False Then
                ' A buried surcharge is a straight segment in the x–z plane. dyTop and dyBase are
                ' the slopes of the slice's top and base lines, used to find their heights at any
                ' x in the slice.
                dyTop = (yt2 - yt1) / (xs2 - xs1)
                dyBase = (ys2 - ys1) / (xs2 - xs1)
                'Only One Single Point is definied

                If SUR.X(0) = SUR.X(1) Then
                    'Form a strip load throughtout the Y-sliding plane:
                    A = (SUR.qZ(1, MyN) - SUR.qZ(0, MyN)) / (SUR.Z(1, MyN) - SUR.Z(0, MyN))
                    ' A vertical surcharge (X(0) = X(1)) is handled here, and A becomes the change
                    ' of intensity per unit height. It loads only the slice whose x range holds
                    ' it, counting its part between the base height yTmin and the top height
                    ' yTmax.
                    If xs1 <= SUR.X(0) And SUR.X(0) <= xs2 Then
                        Dim yTmax As Double = yt1 + dyTop * (SUR.X(0) - xs1)
                        Dim yTmin As Double = ys1 + dyBase * (SUR.X(0) - xs1)
                        ' If both ends are above the top, or both are below the base, the strip
                        ' misses the slice.
                        If SUR.Z(0, MyN) >= yTmax And SUR.Z(1, MyN) >= yTmax Then
                            Load1 = 0 : GoTo EndLoad
                        End If
                        If SUR.Z(0, MyN) <= yTmin And SUR.Z(1, MyN) <= yTmin Then
                            Load1 = 0 : GoTo EndLoad
                        End If
                        'Es liegen alle punkte innerhalb, geringer load
                        If yTmin <= SUR.Z(0, MyN) And SUR.Z(0, MyN) <= yTmax Then
                            If yTmin <= SUR.Z(1, MyN) And SUR.Z(1, MyN) <= yTmax Then
                                ' Example: Z = 3 and 5 with intensities 10 and 20, both inside,
                                ' give 2 × (10 + 20) / 2 = 30.
                                Load1 = Abs(SUR.Z(0, MyN) - SUR.Z(1, MyN)) * (SUR.qZ(0, MyN) + SUR.qZ(1, MyN)) / 2
                                GoTo EndLoad
                            End If
                            ' When Z(0) is inside and Z(1) is above the top, the segment is cut at
                            ' yTmax, where the intensity is found from A.
                            If SUR.Z(1, MyN) > yTmax Then
                                q2Z = A * (yTmax - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
                                Load1 = (SUR.qZ(0, MyN) + q2Z) * Abs(yTmax - SUR.Z(0, MyN)) / 2
                                GoTo EndLoad
                            End If
                            If SUR.Z(1, MyN) < yTmin Then
                                q2Z = A * (yTmin - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
                                Load1 = (SUR.qZ(0, MyN) + q2Z) * Abs(yTmin - SUR.Z(0, MyN)) / 2
                                GoTo EndLoad
                            End If
                        Else
                            ' Here Z(0) lies outside. The segment is cut at the boundary that Z(0)
                            ' lies beyond, with the cut intensity found from A, and is measured
                            ' from there to Z(1).
                            q2Z = SUR.qZ(1, MyN)
                            If SUR.Z(0, MyN) > yTmax Then
                                q1Z = A * (yTmax - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
                                Load1 = (q1Z + q2Z) * Abs(yTmax - SUR.Z(1, MyN)) / 2
                                GoTo EndLoad
                            End If
                            If SUR.Z(0, MyN) < yTmin Then
                                q1Z = A * (yTmin - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
                                Load1 = (q1Z + q2Z) * Abs(yTmin - SUR.Z(1, MyN)) / 2
                                GoTo EndLoad
                            End If
                            'Keine werte passen
                            GoTo EndLoad
                        End If
                        GoTo EndLoad
                    End If
                End If

                ' For a sloping segment, A and B are slopes per unit x, as in the surface case.
                A = (SUR.qZ(1, MyN) - SUR.qZ(0, MyN)) / (SUR.X(1) - SUR.X(0))
                B = (SUR.Z(1, MyN) - SUR.Z(0, MyN)) / (SUR.X(1) - SUR.X(0))

                ' Here yTmin1 and yTmin2 are the top and base heights of the slice at X(0). The
                ' same names are reused below for the heights at X(1) and for crossing points.
                Dim yTmin1 As Double = yt1 + dyTop * (SUR.X(0) - xs1)
                Dim yTmin2 As Double = ys1 + dyBase * (SUR.X(0) - xs1)

                ' An end point is taken when it lies within the slice's x range and between the
                ' base and the top.
                If xs1 <= SUR.X(0) And SUR.X(0) <= xs2 Then
                    If SUR.Z(0, MyN) <= yTmin1 Then
                        If SUR.Z(0, MyN) >= yTmin2 Then
                            t = t + 1
                            Px(t) = SUR.X(0)
                            Py(t) = SUR.Z(0, MyN)
                            If t = 1 Then GoTo ContinueLoad4
                        End If
                    End If
                End If

                yTmin1 = yt1 + dyTop * (SUR.X(1) - xs1)
                yTmin2 = ys1 + dyBase * (SUR.X(1) - xs1)
                If xs1 <= SUR.X(1) And SUR.X(1) <= xs2 Then
                    If SUR.Z(1, MyN) <= yTmin1 Then
                        If SUR.Z(1, MyN) >= yTmin2 Then
                            t = t + 1
                            Px(t) = SUR.X(1)
                            Py(t) = SUR.Z(1, MyN)
                            If t = 1 Then GoTo ContinueLoad4
                        End If
                    End If
                End If

                ' The segment is then tested against the slice's left side, right side, base and
                ' top, in that order. After each crossing, the code takes yTmin1 and yTmin2 as the
                ' crossing's x and y. Collection stops as soon as two points exist, so the later
                ' edges are not tested.
                InvertedSlope = LineSegmentsIntesect(xs1, ys1, xs1, yt1, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yTmin1, yTmin2)
                If InvertedSlope = True Then
                    'setzt schnittpunkte
                    t = t + 1
                    Px(t) = yTmin1
                    Py(t) = yTmin2
                    If t = 1 Then GoTo ContinueLoad4
                End If

                InvertedSlope = LineSegmentsIntesect(xs2, ys2, xs2, yt2, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yTmin1, yTmin2)
                If InvertedSlope = True Then
                    'setzt schnittpunkte
                    t = t + 1
                    Px(t) = yTmin1
                    Py(t) = yTmin2
                    If t = 1 Then GoTo ContinueLoad4
                End If

                InvertedSlope = LineSegmentsIntesect(xs1, ys1, xs2, ys2, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yTmin1, yTmin2)
                If InvertedSlope = True Then
                    'setzt schnittpunkte
                    t = t + 1
                    Px(t) = yTmin1
                    Py(t) = yTmin2
                    If t = 1 Then GoTo ContinueLoad4
                End If

                InvertedSlope = LineSegmentsIntesect(xs1, yt1, xs2, yt2, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yTmin1, yTmin2)
                If InvertedSlope = True Then
                    'setzt schnittpunkte
                    t = t + 1
                    Px(t) = yTmin1
                    Py(t) = yTmin2
                    If t = 1 Then GoTo ContinueLoad4
                End If

                'Das Gleitsegment hat kein überschneidendes Gleitsegment
                Load1 = 0
                GoTo EndLoad
ContinueLoad4:
                'Two resultparis have been found (the sliding plane traverseses the slice
                If t = 1 Then
                    ' The intensities at the two points come from A, measured from X(0), and the
                    ' load is their mean times the straight distance between the points. Example:
                    ' points (1, 2) and (4, 6) with intensities 10 and 16 give a length of 5 and a
                    ' load of 65.
                    T1Q(0) = SUR.qZ(0, MyN) + A * (Px(0) - SUR.X(0))
                    T1Q(1) = SUR.qZ(0, MyN) + A * (Px(1) - SUR.X(0))
                    yTmin1 = Sqrt((Px(1) - Px(0)) ^ 2 + (Py(1) - Py(0)) ^ 2) 'Abstand zw. Punkten
                    Load1 = yTmin1 * (T1Q(0) + T1Q(1)) / 2
                Else
                    'More thatn two resultparis have been found

                End If
            End If
EndLoad:
            ' Every path ends here, so LF is applied exactly once, and a zero load stays zero.
            Return Load1 * LF
        End Function
        ''' <summary>
        ''' Sums each footing's load in each slice, from MOD_Footings.P_FootingWithinSlice for the
        ''' y1–Y2 strip, times that footing's factor. It then optionally divides by the strip width
        ''' and adds the totals to QsurY.
        ''' </summary>
        Public Sub Qy_footings(ByRef MyN As Integer, ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef F1() As Footing, ByRef y1 As Double, ByRef Y2 As Double, ByVal ModifyToLinear As Boolean, ByRef DRSide As Integer, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseSoilCode As Boolean, ByRef SLP As SlopePoint)
            Dim MyFoot As Integer
            Dim MyJ As Integer
            Dim iMax As Integer
            Dim iMax2 As Integer
            Dim LoadFactor2 As Double = 1

            Dim LoadCase1 As String

            iMax2 = S.Slices.GetUpperBound(0)
            Dim AnkKrSlice() As Double
            Try
                ' If F1 is Nothing, GetUpperBound throws and the sub returns without adding
                ' anything.
                iMax = F1.GetUpperBound(0)
            Catch ex As Exception
                Exit Sub
            End Try

            ' There is one total per slice, so several footings in the same slice add together
            ' before the width division.
            ReDim AnkKrSlice(iMax2)

            For MyFoot = 0 To iMax
                LoadCase1 = ""
                ' Each footing gets one factor, shared by all slices.
                LoadFactor2 = LoadFactorSlope_Footing(MyN, F1(MyFoot), MyFoot, DS, UseSoilCode, tempUserCode, SoilCase1, LoadCase1, DRSide, UseStandardFactorB, StandardFactor, SLP.X, SLP.Y)
                For MyJ = 0 To iMax2
                    Try
                        ' A failure for one footing and slice drops only that share; the other
                        ' slices still get theirs.
                        AnkKrSlice(MyJ) += LoadFactor2 * MOD_Footings.P_FootingWithinSlice(F1(MyFoot), MyN, y1, Y2, S.Slices(MyJ).Xs1, S.Slices(MyJ).Xs2, DS, S.Slices(MyJ).Zs1, S.Slices(MyJ).Zs2)
                    Catch ex As Exception
                    End Try
                Next MyJ
            Next MyFoot

            ' Dividing by |Y2 − y1| turns the summed footing force into a load per unit width of
            ' the strip. Qy_Slice passes True.
            If ModifyToLinear = True Then
                For MyJ = 0 To iMax2
                    AnkKrSlice(MyJ) = AnkKrSlice(MyJ) / Abs(Y2 - y1)
                Next MyJ
            End If

            For MyJ = 0 To iMax2
                S.Slices(MyJ).QsurY += AnkKrSlice(MyJ)
            Next MyJ
        End Sub
        ''' <summary>
        ''' Adds one point load to the single slice that holds it, as a load per unit width of the y
        ''' strip. Loads outside the strip or below the sliding surface are ignored.
        ''' </summary>
        Public Sub Qy_PointLoad(ByRef MyN1 As Integer, ByRef L As PointLoad, ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef LF As Double, ByRef yMin As Double, ByRef Ymax As Double)
            Dim MyJ As Integer
            Dim iMax As Integer
            Dim MyN As Integer
            MyN = System.Math.Min(MyN1, L.IsActive.GetUpperBound(0))
            If L.IsActive(MyN) = False Then Exit Sub
            ' The strip bounds are inclusive, so a load exactly at yMin or Ymax is counted.
            If L.Y < yMin Then Exit Sub
            If L.Y > Ymax Then Exit Sub


            iMax = S.Slices.GetUpperBound(0)
            For MyJ = 0 To iMax
                If L.X >= S.Slices(MyJ).Xs1 And L.X < S.Slices(MyJ).Xs2 Then
                    Dim zMinTemp As Double = Y_SurfaceGeneral(MyN, L.X, DS)
                    Dim zMax As Double = (S.Slices(MyJ).Zs2 - S.Slices(MyJ).Zs1) / S.Slices(MyJ).DX * (L.X - S.Slices(MyJ).Xs1) + S.Slices(MyJ).Zs1
                    If zMinTemp >= L.Z(MyN) And L.Z(MyN) >= zMax Then
                        ' Example: Pz = 100, LF = 1.5 and a strip from 0 to 2 add 100 × 1.5 / 2 =
                        ' 75 to QsurY.
                        S.Slices(MyJ).QsurY += L.Pz(MyN) * LF / Abs(Ymax - yMin)
                        Exit For
                    End If
                End If
            Next MyJ
        End Sub

        ''' <summary>
        ''' Loads the slices with a vehicle's axles. Each axle has two wheel points, index 0 and 1
        ''' in the second dimension of xA, yA and zA, and each wheel carries half of AxleLoad.
        ''' </summary>
        Public Sub Qy_Vehicle(ByRef MyN1 As Integer, ByRef L As Vehicle, ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef LF As Double, ByRef yMin As Double, ByRef Ymax As Double)
            Dim MyJ As Integer
            Dim MyK As Integer
            Dim iMax As Integer
            Dim iMax2 As Integer
            Dim MyN As Integer
            MyN = System.Math.Min(MyN1, L.IsActive.GetUpperBound(0))
            If L.IsActive(MyN) = False Then Exit Sub

            ' There is one pass per axle, with the wheel-point arrays indexed by axle, wheel and
            ' clamped stage.
            For MyK = 0 To L.AxleOffset.GetUpperBound(0)
                iMax = S.Slices.GetUpperBound(0)
                ' A wheel outside the y strip is skipped by jumping to the next wheel's test.
                ' Continue3 likewise skips the second wheel.
                If L.yA(MyK, 0, MyN) < yMin Then GoTo Continue2
                If L.yA(MyK, 0, MyN) > Ymax Then GoTo Continue2
                For MyJ = 0 To iMax
                    If L.xA(MyK, 0, MyN) >= S.Slices(MyJ).Xs1 And L.xA(MyK, 0, MyN) < S.Slices(MyJ).Xs2 Then
                        Dim zMinTemp As Double = Y_SurfaceGeneral(MyN, L.xA(MyK, 0, MyN), DS)
                        Dim zMax As Double = (S.Slices(MyJ).Zs2 - S.Slices(MyJ).Zs1) / S.Slices(MyJ).DX * (L.xA(MyK, 0, MyN) - S.Slices(MyJ).Xs1) + S.Slices(MyJ).Zs1
                        If zMinTemp >= L.zA(MyK, 0, MyN) And L.zA(MyK, 0, MyN) >= zMax Then
                            ' As with point loads, each wheel adds to at most one slice, and only
                            ' when it lies between the slice base and the ground surface. Example:
                            ' AxleLoad = 80, LF = 1 and a strip width of 2 give 0.5 × 80 / 2 = 20
                            ' per wheel.
                            S.Slices(MyJ).QsurY += 0.5 * L.AxleLoad(MyK) * LF / Abs(Ymax - yMin)
                            Exit For
                        End If
                    End If
                Next MyJ
Continue2:
                If L.yA(MyK, 1, MyN) < yMin Then GoTo Continue3
                If L.yA(MyK, 1, MyN) > Ymax Then GoTo Continue3
                For MyJ = 0 To iMax
                    If L.xA(MyK, 1, MyN) >= S.Slices(MyJ).Xs1 And L.xA(MyK, 1, MyN) < S.Slices(MyJ).Xs2 Then
                        Dim zMinTemp As Double = Y_SurfaceGeneral(MyN, L.xA(MyK, 1, MyN), DS)
                        Dim zMax As Double = (S.Slices(MyJ).Zs2 - S.Slices(MyJ).Zs1) / S.Slices(MyJ).DX * (L.xA(MyK, 1, MyN) - S.Slices(MyJ).Xs1) + S.Slices(MyJ).Zs1
                        If zMinTemp >= L.zA(MyK, 1, MyN) And L.zA(MyK, 1, MyN) >= zMax Then
                            S.Slices(MyJ).QsurY += 0.5 * L.AxleLoad(MyK) * LF / Abs(Ymax - yMin)
                            Exit For
                        End If
                    End If
                Next MyJ
Continue3:
            Next MyK
        End Sub
        ''' <summary>
        ''' Adds a uniform area surcharge to the slices whose whole x range lies within the area's x
        ''' extent and whose mid-height range contains the surcharge level.
        ''' </summary>
        Public Sub Qy_UniformAreaSurcharge(ByRef MyN1 As Integer, ByRef L As UniformAreaSurcharge, ByRef S As SlidingSurface, ByRef LF As Double, ByRef yMin As Double, ByRef Ymax As Double)
            Dim MyJ As Integer
            Dim iMax As Integer
            Dim MyN As Integer
            MyN = System.Math.Min(MyN1, L.IsActive.GetUpperBound(0))
            If L.IsActive(MyN) = False Then Exit Sub

            Dim xm As Double
            Dim ym As Double
            Dim zm As Double
            Dim FL As Double
            Dim xmax As Double = Array_FindMax(L.X)
            Dim xmin As Double = Array_FindMin(L.X)
            iMax = S.Slices.GetUpperBound(0)
            ' qPerVertical is the factored intensity divided by the strip width, computed once for
            ' all slices.
            Dim qPerVertical As Double = L.qZ(MyN) * LF / Math.Abs(Ymax - yMin)
            For MyJ = 0 To iMax
                'Is Slice in Area ?
                If S.Slices(MyJ).Xs1 < xmin Then
                    GoTo Continue2
                End If
                If S.Slices(MyJ).Xs2 > xmax Then
                    GoTo Continue2
                End If

                xm = (S.Slices(MyJ).Xs1 + S.Slices(MyJ).Xs2) * 0.5
                ym = (S.Slices(MyJ).Zs1 + S.Slices(MyJ).Zs2) * 0.5
                ' The level test uses midpoint heights: ym for the base and zm for the top.
                zm = (S.Slices(MyJ).ZT1 + S.Slices(MyJ).ZT2) * 0.5

                ' The surcharge counts only when its level L.Z lies between those mid-heights,
                ' both ends included.
                If L.Z(MyN) > zm Then GoTo Continue2
                If L.Z(MyN) < ym Then GoTo Continue2
                ' The loaded amount comes from the area's outline L.X, L.Y together with the
                ' slice's x bounds (right bound first) and the strip's y bounds. It is then scaled
                ' by qPerVertical.
                FL = Path_Area_WithinBoundaries(L.X, L.Y, S.Slices(MyJ).Xs2, S.Slices(MyJ).Xs1, Ymax, yMin)
                Dim LPZ As Double = FL * qPerVertical
                S.Slices(MyJ).QsurY += LPZ
Continue2:
            Next MyJ

        End Sub
        ''' <summary>
        ''' Works like Qy_footings, but for a building's two-dimensional grid of footings, with one
        ''' factor LFP for all of them. Each footing is checked for activity at stage MyN.
        ''' </summary>
        Public Sub Qy_Buildingfootings(ByRef MyN As Integer, ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef F1(,) As Footing, ByRef y1 As Double, ByRef Y2 As Double, ByVal ModifyToLinear As Boolean, ByRef LFP As Double)
            Dim MyFoot As Integer
            Dim MyJ As Integer
            Dim iMax As Integer
            Dim iMax2 As Integer
            Dim MyRow As Integer
            Dim MyRow_iMax As Integer
            Dim AnkKr As Double

            iMax2 = S.Slices.GetUpperBound(0)
            Dim AnkKrSlice() As Double
            Try
                iMax = F1.GetUpperBound(0)
                ' Reading the second bound needs F1 to be two-dimensional. If F1 is Nothing, the
                ' sub returns with nothing added.
                MyRow_iMax = F1.GetUpperBound(1)
            Catch ex As Exception
                Exit Sub
            End Try
            ReDim AnkKrSlice(iMax2)

            For MyFoot = 0 To iMax
                For MyRow = 0 To MyRow_iMax
                    For MyJ = 0 To iMax2
                        Try
                            ' The stage index is not clamped here. An out-of-range MyN throws, and
                            ' the Catch drops only that footing's share for this slice.
                            If F1(MyFoot, MyRow).IsActive(MyN) = True Then
                                AnkKr = LFP * MOD_Footings.P_FootingWithinSlice(F1(MyFoot, MyRow), MyN, y1, Y2, S.Slices(MyJ).Xs1, S.Slices(MyJ).Xs2, DS, S.Slices(MyJ).Zs1, S.Slices(MyJ).Zs2)
                                If AnkKr > 0 Then
                                    AnkKr = AnkKr
                                End If
                                AnkKrSlice(MyJ) += AnkKr
                            End If
                        Catch ex As Exception
                        End Try
                    Next MyJ
                Next MyRow
            Next MyFoot

            ' This is the same per-width division as in Qy_footings; Qy_Slice passes True.
            If ModifyToLinear = True Then
                For MyJ = 0 To iMax2
                    AnkKrSlice(MyJ) = AnkKrSlice(MyJ) / Abs(Y2 - y1)
                Next MyJ
            End If
            For MyJ = 0 To iMax2
                S.Slices(MyJ).QsurY += AnkKrSlice(MyJ)
            Next MyJ
        End Sub
    End Class
End Module
