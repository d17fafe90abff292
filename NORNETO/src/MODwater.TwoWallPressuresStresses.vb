' Turns a flow-net grid of GroundWaterPoint nodes into pore pressures and stresses for an
' excavation held by two walls. The grid's first index runs along X, and its second runs down from
' the top row (0) to the bottom row. Each routine picks the water level for a point from its X: Z
' left of the first wall, Zexc between the walls, and the right-hand GroundWater's Zexc beyond the
' second wall. The point sampler and the wall routine interpolate node u values and use
' hydrostatic pressure, (level − elevation)·g/conv, where the water stands above the grid or the
' ground. The stress routines read each node's u, so u must be filled before they run.
Imports NORNETO.MODindex
Imports NORNETO.ModMain
Imports NORNETO.Mod_Math
Imports NORNETO.Modprogress_log
Imports NORNETO.MODprojectInfo
Imports NORNETO.ModBorings
Imports NORNETO.MODsoils
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_SoilCodes
Partial Module MODwater
    ''' <summary>
    ''' Returns the pore pressure at (Xi, Yi) for stage MyN. Inside the grid's X range it finds the
    ''' bracketing column pair and row pair, takes u along X on both rows and then combines them
    ''' along Y. At or beyond the first or last column it works along Y on that edge column only.
    ''' Above the grid the result is hydrostatic below EL2, and below the grid it comes from the
    ''' bottom row's head H. A point matched by no case returns 0.
    ''' </summary>
    Function U_FlowNetXYZ_2WALLS(ByVal MyN As Integer, ByRef Pw(,) As GroundWaterPoint, ByRef MyW() As Wall, ByRef GWT As GroundWater, ByRef GWTR As GroundWater, ByRef Xi As Double, ByRef Yi As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation) As Double
        ' IAR is the last column index and JAR the last row index; row 0 is the top of the grid
        ' and row JAR the bottom.
        Dim IAR As Integer = Pw.GetUpperBound(0)
        Dim JAR As Integer = Pw.GetUpperBound(1)
        Dim i As Integer, j As Integer
        Dim U1 As Double, U2 As Double
        Dim Y1 As Double, Y2 As Double
        Dim EL2 As Double, SE As Double
        U_FlowNetXYZ_2WALLS = 0
        ' Divisor for hydrostatic pressure: 1000 for MyU = 1, 1/ConvG for MyU of 2 or more, and
        ' left at 1000 for any other MyU.
        Dim conv As Double = 1000
        Select Case MyU
            Case 1
                conv = 1000
            Case Is >= 2
                conv = 1 / MyI.ConvG
        End Select
        ' EL2 is the water level for this X. A point exactly at the first wall's X counts as the
        ' left side, and one exactly at the second wall's X counts as the middle.
        If Xi <= MyW(0).X Then
            EL2 = GWT.Z(MyN)
        ElseIf Xi > MyW(0).X And Xi <= MyW(1).X Then
            EL2 = GWT.Zexc(MyN)
        Else
            EL2 = GWTR.Zexc(MyN)
        End If
        ' The strict inequalities send points on the first or last column X to the edge-column
        ' branches below.
        If Xi > Pw(0, 0).X And Xi < Pw(IAR, 0).X Then
            For i = 0 To IAR - 1
                ' An Xi lying on a column shared by two intervals is handled by the earlier
                ' interval.
                If Xi >= Pw(i, 0).X And Xi <= Pw(i + 1, 0).X Then
                    ' SE is the top-row elevation at Xi, taken between columns i and i + 1.
                    SE = Find_VALinBetweenX(Xi, Pw(i, 0).X, Pw(i, 0).Y, Pw(i + 1, 0).X, Pw(i + 1, 0).Y)
                    ' The lower bound is column i's bottom node itself, not a value taken at Xi.
                    If Yi <= SE And Yi >= Pw(i, JAR).Y Then
                        'inside of determinate area
                        For j = 0 To JAR - 1
                            ' Y1 and Y2 are the elevations of rows j and j + 1 at Xi; row j is the
                            ' upper one.
                            Y1 = Find_VALinBetweenX(Xi, Pw(i, j).X, Pw(i, j).Y, Pw(i + 1, j).X, Pw(i + 1, j).Y)
                            Y2 = Find_VALinBetweenX(Xi, Pw(i, j + 1).X, Pw(i, j + 1).Y, Pw(i + 1, j + 1).X, Pw(i + 1, j + 1).Y)
                            If Yi <= Y1 And Yi >= Y2 Then
                                U1 = Find_VALinBetweenX(Xi, Pw(i, j).X, Pw(i, j).u, Pw(i + 1, j).X, Pw(i + 1, j).u)
                                U2 = Find_VALinBetweenX(Xi, Pw(i, j + 1).X, Pw(i, j + 1).u, Pw(i + 1, j + 1).X, Pw(i + 1, j + 1).u) 'Water press
                                ' Points above EL2 keep a result of 0 even inside the grid.
                                If Yi <= EL2 Then
                                    ' Any exception from the call leaves the result at 0.
                                    Try
                                        U_FlowNetXYZ_2WALLS = Find_VALinBetweenX(Yi, Y1, U1, Y2, U2) 'Water Press
                                    Catch ex As Exception
                                        U_FlowNetXYZ_2WALLS = 0
                                    End Try
                                End If
                                ' Returns as soon as the bracketing rows are found, whether or not
                                ' a pressure was assigned.
                                Exit Function 'Points finded
                            End If
                        Next j
                    ElseIf Yi > SE Then
                        ' Above the grid's top surface the pressure is hydrostatic from EL2: with
                        ' EL2 = 10 and Yi = 7 it is 3·g/conv, and it is 0 when Yi is at or above
                        ' EL2.
                        If Yi < EL2 Then
                            U_FlowNetXYZ_2WALLS = (EL2 - Yi) * GWT.g / conv
                        End If
                    ElseIf Yi < Pw(i, JAR).Y Then
                        ' Below the bottom row the pressure comes from the bottom row's head H at
                        ' Xi, not from EL2: with H = 12 and Yi = 8 the result is 4·g/conv. The
                        ' column scan then stops.
                        U1 = Find_VALinBetweenX(Xi, Pw(i, JAR).X, Pw(i, JAR).H, Pw(i + 1, JAR).X, Pw(i + 1, JAR).H)
                        U_FlowNetXYZ_2WALLS = (U1 - Yi) * GWT.g / conv
                        Exit For 'down below point
                    End If
                End If
            Next i
        ElseIf Xi <= Pw(0, 0).X Then
            ' Left of the grid only column 0 is used, so the result does not vary with Xi here.
            If Yi <= Pw(0, 0).Y And Yi >= Pw(0, JAR).Y Then
                For j = 0 To JAR - 1
                    ' The upper bound is inclusive and the lower exclusive, so a point on a node
                    ' takes the interval above it. A point exactly on the bottom node matches no
                    ' interval and returns 0.
                    If Yi <= Pw(0, j).Y And Yi > Pw(0, j + 1).Y Then
                        ' An interval with an inactive end node gives 0 instead of an interpolated
                        ' value.
                        If Pw(0, j).IsActive And Pw(0, j + 1).IsActive Then
                            U_FlowNetXYZ_2WALLS = Find_VALinBetweenX(Yi, Pw(0, j).Y, Pw(0, j).u, Pw(0, j + 1).Y, Pw(0, j + 1).u)
                        Else
                            U_FlowNetXYZ_2WALLS = 0
                        End If
                        Exit For
                    End If
                Next j
                'JUST ABOVE POINTS
            ElseIf Yi > Pw(0, 0).Y Then
                ' Above the top node the pressure is hydrostatic from EL2, and 0 at or above EL2.
                If Yi < EL2 Then
                    U_FlowNetXYZ_2WALLS = (EL2 - Yi) * GWT.g / conv
                Else
                    U_FlowNetXYZ_2WALLS = 0
                End If
            ElseIf Yi < Pw(0, JAR).Y Then
                ' Below the bottom node, that node's head H sets the pressure.
                U1 = Pw(0, JAR).H
                U_FlowNetXYZ_2WALLS = (U1 - Yi) * GWT.g / conv
            Else
                'on drains it is 0
            End If
        ElseIf Xi >= Pw(IAR, 0).X Then
            'near the projection
            If Yi <= Pw(IAR, 0).Y And Yi >= Pw(IAR, JAR).Y Then
                ' Right of the grid, column IAR is handled the same way column 0 is on the left.
                ' This includes returning 0 on the bottom node and for intervals with an inactive
                ' end.
                For j = 0 To JAR - 1
                    If Yi <= Pw(IAR, j).Y And Yi > Pw(IAR, j + 1).Y Then
                        If Pw(IAR, j).IsActive And Pw(IAR, j + 1).IsActive Then
                            U_FlowNetXYZ_2WALLS = Find_VALinBetweenX(Yi, Pw(IAR, j).Y, Pw(IAR, j).u, Pw(IAR, j + 1).Y, Pw(IAR, j + 1).u)
                        Else
                            U_FlowNetXYZ_2WALLS = 0
                        End If
                        Exit For
                    End If
                Next j
                'JUST ABOVE POINTS
            ElseIf Yi > Pw(IAR, 0).Y Then
                If Yi < EL2 Then
                    U_FlowNetXYZ_2WALLS = (EL2 - Yi) * GWT.g / conv
                Else
                    U_FlowNetXYZ_2WALLS = 0
                End If
            ElseIf Yi < Pw(IAR, JAR).Y Then
                U1 = Pw(IAR, JAR).H
                U_FlowNetXYZ_2WALLS = (U1 - Yi) * GWT.g / conv
            Else
                'on drains it is 0
            End If
        End If
    End Function


    ''' <summary>
    ''' Fills the pore-pressure profiles WpresL and WpresR of both walls for stage MyN. Values at
    ''' wall nodes EL(m) come from the flow-net columns at each wall face. They are replaced by
    ''' hydrostatic values where the water stands above the ground beside the wall. With lining,
    ''' they are zeroed above the ground on plugged sides. Every node scan stops at the first node
    ''' below its range, so wall nodes must run in descending elevation. Nodes outside every range
    ''' keep their previous values.
    ''' </summary>
    Sub U_Wall_FlowNet_2WALLS(ByVal MyN As Integer,
                              ByRef Pw(,) As GroundWaterPoint,
                              ByRef GWT As GroundWater,
                              ByRef GWTR As GroundWater,
                              ByRef ST As Stage,
                              ByRef STR As Stage,
                              ByRef MyW() As Wall,
                              ByRef MyU As Integer,
                              ByRef MyI As ProjectInformation)
        Dim Yi1 As Double, Yi2 As Double
        Dim i As Integer, j As Integer, IndxW As Integer
        Dim m As Integer, Kw1 As Integer, Kw2 As Integer, k As Integer
        Dim m1 As Double, m2 As Double, B As Double, H As Double
        Dim h1 As Double, h2 As Double, Conv As Double = 1000
        ' Same divisor rule as the point sampler.
        Select Case MyU
            Case 1
                Conv = 1000
            Case Is >= 2
                Conv = 1 / MyI.ConvG
        End Select
        Dim IAR As Integer = Pw.GetUpperBound(0)
        Dim JAR As Integer = Pw.GetUpperBound(1)
        Dim TOPL As Double, BTML As Double, BTMR As Double
        ' The first wall's left face is filled only when ST marks the wall active. Otherwise IndxW
        ' stays 0, so the right-face interpolation loop does nothing either.
        If Not ST.WallIsActive Then
        Else
            TOPL = ST.WallTopActive
            BTML = ST.WallBottomActive
            H = TOPL - BTML
            ' Kw1 and Kw2 are the columns at the wall's left face X and right face X + W; an exact
            ' match keeps the last matching column.
            For i = 0 To IAR
                If Pw(i, 0).X = MyW(0).X Then Kw1 = i
                If Pw(i, 0).X = (MyW(0).X + MyW(0).W) Then Kw2 = i
            Next i
            ' Index 0 also means "not found", so with no exact match the first column within 0.25
            ' of the face is taken. If none lies that close, column 0 is used.
            If Kw1 = 0 Then
                For i = 0 To IAR
                    If Pw(i, 0).X >= (MyW(0).X - 0.25) And Pw(i, 0).X <= (MyW(0).X + 0.25) Then
                        Kw1 = i
                        Exit For
                    End If
                Next i
            End If
            If Kw2 = 0 Then
                For i = 0 To IAR
                    If Pw(i, 0).X >= (MyW(0).X + MyW(0).W - 0.25) And Pw(i, 0).X <= (MyW(0).X + MyW(0).W + 0.25) Then
                        Kw2 = i
                        Exit For
                    End If
                Next i
            End If
            ' The Do…Loop runs once and serves only as a block that Exit Do can leave early.
            Do
                For j = 0 To JAR
                    ' IndxW is the row whose elevation on the left-face column equals the wall
                    ' bottom to two decimals, keeping the last match. The right face reuses this
                    ' row index.
                    If Math.Round(Pw(Kw1, j).Y, 2) = Math.Round(BTML, 2) Then IndxW = j
                Next j
                ' With no rounded match, the first row within 0.25 of the wall bottom is taken.
                If IndxW = 0 Then
                    For j = 0 To JAR
                        If Pw(Kw1, j).Y >= (BTML - 0.25) And Pw(Kw1, j).Y <= (BTML + 0.25) Then
                            IndxW = j
                            ' Exit Do ends the search on the first tolerance match.
                            Exit Do
                        End If
                    Next j
                End If
                Exit Do
            Loop
            'interpolate
            For i = 0 To IndxW - 1
                ' Rows 0 to IndxW span the wall's height on the grid, and each active row interval
                ' sets the wall nodes lying inside it.
                If Pw(Kw1, i).IsActive And Pw(Kw1, i + 1).IsActive Then
                    Yi1 = Pw(Kw1, i).Y
                    Yi2 = Pw(Kw1, i + 1).Y
                    ' B is the pressure gradient over the interval, and each node gets h1 + B·(EL
                    ' − Yi1). With u = 20 at Yi1 = 5 and u = 40 at Yi2 = 3, B = −10 and a node at
                    ' EL = 4 gets 30.
                    B = (Pw(Kw1, i + 1).u - Pw(Kw1, i).u) / (Yi2 - Yi1)
                    h1 = Pw(Kw1, i).u
                    For m = k To MyW(0).Nd
                        If MyW(0).EL(m) <= Yi1 And MyW(0).EL(m) >= Yi2 Then
                            MyW(0).WpresL(m, MyN) = h1 + B * (MyW(0).EL(m) - Yi1)
                        End If
                        If MyW(0).EL(m) < Yi2 Then
                            ' The next interval's scan restarts one node back, so a node on the
                            ' shared boundary is reached again.
                            k = Math.Max(0, m - 1)
                            Exit For
                        End If
                    Next m
                Else
                    ' For an interval with an inactive end node, wall nodes between Yi1 and Yi2
                    ' are set to 0.
                    For m = k To MyW(0).Nd
                        If MyW(0).EL(m) <= Yi1 And MyW(0).EL(m) >= Yi2 Then
                            MyW(0).WpresL(m, MyN) = 0
                        End If
                        If MyW(0).EL(m) < Yi2 Then
                            Exit For
                        End If
                    Next m
                End If
            Next i
            ' h1 is the last point of the left ground surface SurfaceL. If the left water level is
            ' above it, nodes from the wall top down to h1 get hydrostatic pressure that replaces
            ' the flow-net values. For example, Z = 12 gives g·1/Conv at a node at 11, and
            ' Math.Max keeps the result non-negative.
            h1 = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
            If GWT.Z(MyN) > h1 Then
                h2 = GWT.Z(MyN)
                For i = 0 To MyW(0).Nd
                    If MyW(0).EL(i) < h1 Then Exit For
                    MyW(0).WpresL(i, MyN) = Math.Max(GWT.g * (h2 - MyW(0).EL(i)) / Conv, 0)
                Next i
            End If
        End If
        ' Right face of the first wall, on column Kw2 and over the same rows 0 to IndxW − 1. This
        ' part runs whether or not the wall is active.
        k = 0
        For i = 0 To IndxW - 1
            If Pw(Kw2, i).IsActive And Pw(Kw2, i + 1).IsActive Then
                Yi1 = Pw(Kw2, i).Y
                Yi2 = Pw(Kw2, i + 1).Y
                B = (Pw(Kw2, i + 1).u - Pw(Kw2, i).u) / (Yi2 - Yi1)
                h1 = Pw(Kw2, i).u
                For m = k To MyW(0).Nd
                    If MyW(0).EL(m) <= Yi1 And MyW(0).EL(m) >= Yi2 Then
                        MyW(0).WpresR(m, MyN) = h1 + B * (MyW(0).EL(m) - Yi1)
                    End If
                    If MyW(0).EL(m) < Yi2 Then
                        Exit For
                    End If
                Next m
            Else
                For m = k To MyW(0).Nd
                    If MyW(0).EL(m) <= Yi1 And MyW(0).EL(m) >= Yi2 Then
                        MyW(0).WpresR(m, MyN) = 0
                    End If
                    If MyW(0).EL(m) < Yi2 Then
                        k = Math.Max(0, m - 1)
                        Exit For
                    End If
                Next m
            End If
        Next i
        '  BRINGING IT TO INITIAL SURFACE
        If GWT.Zexc(MyN) > ST.SurfaceR(0).Y Then
            ' If the excavation-side level Zexc is above the first point of SurfaceR, right-face
            ' nodes down to that elevation get hydrostatic pressure from Zexc.
            h2 = GWT.Zexc(MyN)
            For i = 0 To MyW(0).Nd
                If MyW(0).EL(i) < ST.SurfaceR(0).Y Then Exit For
                MyW(0).WpresR(i, MyN) = Math.Max(GWT.g * (h2 - MyW(0).EL(i)) / Conv, 0)
            Next i
        End If


        'SECOND WALL SECOND WALL
        If Not STR.WallIsActive Then
        Else
            ' The second wall uses STR, GWTR and MyW(1) the same way. Kw1, Kw2 and k are reset
            ' because they still hold first-wall values.
            BTMR = STR.WallBottomActive
            Kw1 = 0
            Kw2 = 0
            k = 0
            ' Columns are matched to the faces after rounding both X values to two decimals.
            For i = 0 To IAR
                If Math.Round(Pw(i, 0).X, 2) = Math.Round(MyW(1).X, 2) Then Kw1 = i
                If Math.Round(Pw(i, 0).X, 2) = Math.Round(MyW(1).X + MyW(1).W, 2) Then Kw2 = i
            Next i
            If Kw1 = 0 Then
                For i = 0 To IAR
                    If Pw(i, 0).X >= (MyW(1).X - 0.25) And Pw(i, 0).X <= (MyW(1).X + 0.25) Then
                        Kw1 = i
                        Exit For
                    End If
                Next i
            End If

            If Kw2 = 0 Then
                For i = 0 To IAR
                    If Pw(i, 0).X >= (MyW(1).X + MyW(1).W - 0.25) And Pw(i, 0).X <= (MyW(1).X + MyW(1).W + 0.25) Then
                        Kw2 = i
                        Exit For
                    End If
                Next i
            End If

            Do
                ' IndxW is cleared so a first-wall row cannot carry over when no row matches this
                ' wall's bottom.
                IndxW = 0
                For j = 0 To JAR
                    If Math.Round(Pw(Kw1, j).Y, 2) = Math.Round(BTMR, 2) Then IndxW = j
                Next j
                If IndxW = 0 Then
                    For j = 0 To JAR
                        If Pw(Kw1, j).Y >= (BTMR - 0.25) And Pw(Kw1, j).Y <= (BTMR + 0.25) Then
                            IndxW = j
                            Exit Do
                        End If
                    Next j
                End If
                Exit Do
            Loop
            For i = 0 To IndxW - 1
                ' The bounds are set before the activity test, so the zeroing branch uses this
                ' interval's elevations.
                Yi1 = Pw(Kw1, i).Y
                Yi2 = Pw(Kw1, i + 1).Y
                If Pw(Kw1, i).IsActive And Pw(Kw1, i + 1).IsActive Then
                    Yi1 = Pw(Kw1, i).Y
                    Yi2 = Pw(Kw1, i + 1).Y
                    B = (Pw(Kw1, i + 1).u - Pw(Kw1, i).u) / (Yi2 - Yi1)
                    h1 = Pw(Kw1, i).u
                    For m = k To MyW(1).Nd
                        If MyW(1).EL(m) <= Yi1 And MyW(1).EL(m) >= Yi2 Then
                            MyW(1).WpresL(m, MyN) = h1 + B * (MyW(1).EL(m) - Yi1)
                        End If
                        If MyW(1).EL(m) < Yi2 Then
                            k = Math.Max(0, m - 1)
                            Exit For
                        End If
                    Next m
                Else
                    For m = k To MyW(1).Nd
                        If MyW(1).EL(m) <= Yi1 And MyW(1).EL(m) >= Yi2 Then
                            MyW(1).WpresL(m, MyN) = 0
                        End If
                        If MyW(1).EL(m) < Yi2 Then
                            Exit For
                        End If
                    Next m
                End If
            Next i
            '  BRINGING IT TO INITIAL SURFACE

            h1 = STR.SurfaceL(STR.SurfaceL.GetUpperBound(0)).Y
            ' GWTR.Z above the last point of STR.SurfaceL gives hydrostatic pressure down the
            ' second wall's left face.
            If GWTR.Z(MyN) > h1 Then
                h2 = GWTR.Z(MyN)
                For i = 0 To MyW(1).Nd
                    If MyW(1).EL(i) < h1 Then Exit For
                    MyW(1).WpresL(i, MyN) = Math.Max(GWTR.g * (h2 - MyW(1).EL(i)) / Conv, 0)
                Next i
            End If
            k = 0
            ' Right face of the second wall, on column Kw2 and over the same rows as its left
            ' face.
            For i = 0 To IndxW - 1
                If Pw(Kw2, i).IsActive And Pw(Kw2, i + 1).IsActive Then
                    Yi1 = Pw(Kw2, i).Y
                    Yi2 = Pw(Kw2, i + 1).Y
                    B = (Pw(Kw2, i + 1).u - Pw(Kw2, i).u) / (Yi2 - Yi1)
                    h1 = Pw(Kw2, i).u
                    For m = k To MyW(1).Nd
                        If MyW(1).EL(m) <= Yi1 And MyW(1).EL(m) >= Yi2 Then
                            MyW(1).WpresR(m, MyN) = h1 + B * (MyW(1).EL(m) - Yi1)
                        End If
                        If MyW(1).EL(m) < Yi2 Then
                            Exit For
                        End If
                    Next m
                Else
                    For m = k To MyW(1).Nd
                        If MyW(1).EL(m) <= Yi1 And MyW(1).EL(m) >= Yi2 Then
                            MyW(1).WpresR(m, MyN) = 0
                        End If
                        If MyW(1).EL(m) < Yi2 Then
                            k = Math.Max(0, m - 1)
                            Exit For
                        End If
                    Next m
                End If
            Next i
            '  BRINGING IT TO INITIAL SURFACE
            If GWTR.Zexc(MyN) > STR.SurfaceR(0).Y Then
                ' The right-hand excavation level GWTR.Zexc, when above the first point of
                ' STR.SurfaceR, sets hydrostatic pressure down to that elevation.
                h2 = GWTR.Zexc(MyN)
                For i = 0 To MyW(1).Nd
                    If MyW(1).EL(i) < STR.SurfaceR(0).Y Then Exit For
                    MyW(1).WpresR(i, MyN) = Math.Max(GWTR.g * (h2 - MyW(1).EL(i)) / Conv, 0)
                Next i
            End If
        End If
        ' With lining in this stage, every wall node above a water-plugged side's ground elevation
        ' is set to 0. The first wall takes its flags and surfaces from ST, the second from STR.
        If GWT.UseLining(MyN) Then
            Dim SLleft As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
            Dim SLright As Double = ST.SurfaceR(0).Y
            Dim GWTtoLeft As Double = GWT.Z(MyN)
            Dim GWTtoright As Double = GWT.Zexc(MyN)
            Dim xcenterL As Double = MyW(0).X
            Dim xcenterR As Double = ST.SurfaceR(0).X
            If GWT.UseCustomSurface(MyN) Then
                GWTtoLeft = GWT.CustomSurface(MyN).Y_Surface(MyW(0).X)
                GWTtoright = GWT.CustomSurface(MyN).Y_Surface(xcenterR)
            End If
            If ST.WaterIsPluggedLeft Then
                For i = 0 To MyW(0).Nd
                    If MyW(0).EL(i) > SLleft Then
                        MyW(0).WpresL(i, MyN) = 0
                    End If
                Next i
            End If
            If ST.WaterIsPluggedRight Then
                For i = 0 To MyW(0).Nd
                    If MyW(0).EL(i) > SLright Then
                        MyW(0).WpresR(i, MyN) = 0
                    End If
                Next i
            End If
            GWTtoLeft = GWTR.Z(MyN)
            GWTtoright = GWTR.Zexc(MyN)
            xcenterL = MyW(1).X
            xcenterR = STR.SurfaceR(0).X
            If GWT.UseCustomSurface(MyN) Then
                GWTtoLeft = GWT.CustomSurface(MyN).Y_Surface(MyW(1).X)
                GWTtoright = GWT.CustomSurface(MyN).Y_Surface(xcenterR)
            End If
            SLleft = STR.SurfaceL(STR.SurfaceL.GetUpperBound(0)).Y
            SLright = STR.SurfaceR(0).Y
            If STR.WaterIsPluggedLeft Then
                For i = 0 To MyW(1).Nd
                    If MyW(1).EL(i) > SLleft Then
                        MyW(1).WpresL(i, MyN) = 0
                    End If
                Next i
            End If
            If STR.WaterIsPluggedRight Then
                For i = 0 To MyW(1).Nd
                    If MyW(1).EL(i) > SLright Then
                        MyW(1).WpresR(i, MyN) = 0
                    End If
                Next i
            End If
        End If
    End Sub
    ''' <summary>
    ''' For each node of a single-wall grid, computes total vertical stress SVT through SVE using
    ''' the water level at that node's X. Effective stress SVE is then SVT minus u, and FS is SVT
    ''' divided by u. For example, SVT = 150 and u = 50 give SVE = 100 and FS = 3. FS is written
    ''' only where u &gt; 0, so nodes with zero or negative pressure keep their earlier FS.
    ''' </summary>
    Sub Calculate_GWT_SoilStresses(ByRef GP(,) As GroundWaterPoint,
                               ByRef GWT As GroundWater,
                               ByVal MyN As Integer,
                               ByRef ST As Stage,
                               ByRef MyB As Boring,
                               ByRef MyW As Wall,
                               ByRef MyU As Integer,
                               ByRef MySoils() As Soil,
                               ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode)
        Dim i As Integer, j As Integer
        Dim Iar As Integer = GP.GetUpperBound(0)
        Dim Jar As Integer = GP.GetUpperBound(1)
        Dim GWTz As Double, NGWTz As Double
        Dim x1 As Double, Y1 As Double, ZU1 As Double, ZU2 As Double

        ' Without a custom surface, nodes at or left of the wall take Z and nodes right of it take
        ' Zexc. With a custom surface, the level is that surface evaluated at the node's X.
        If Not GWT.UseCustomSurface(MyN) Then
            For i = 0 To Iar
                For j = 0 To Jar
                    x1 = GP(i, j).X
                    Y1 = GP(i, j).Y
                    If x1 <= MyW.X Then
                        NGWTz = GWT.Z(MyN)
                    Else
                        NGWTz = GWT.Zexc(MyN)
                    End If
                    GP(i, j).SVT = SVE(MyN, x1, Y1, NGWTz, 0, ST, MyB, MyW, True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                    ' Effective stress uses the node's current u, so the flow-net pressures for
                    ' this stage must already be in place.
                    GP(i, j).SVE = GP(i, j).SVT - GP(i, j).u
                    If GP(i, j).u > 0 Then
                        GP(i, j).FS = (GP(i, j).SVT / GP(i, j).u)
                    End If
                Next j
            Next i
        Else
            For i = 0 To Iar
                For j = 0 To Jar
                    x1 = GP(i, j).X
                    Y1 = GP(i, j).Y
                    NGWTz = GWT.CustomSurface(MyN).Y_Surface(x1)
                    GP(i, j).SVT = SVE(MyN, x1, Y1, NGWTz, 0, ST, MyB, MyW, True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                    GP(i, j).SVE = GP(i, j).SVT - GP(i, j).u
                    If GP(i, j).u > 0 Then
                        GP(i, j).FS = (GP(i, j).SVT / GP(i, j).u)
                    End If
                Next j
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Two-wall form of the stress pass. The level, stage and wall follow the three zones, and the
    ''' right zone uses STR, MyW(1) and GWTR.Zexc. The custom-surface branch calls an SVE overload
    ''' that takes no stage or wall.
    ''' </summary>
    Sub Calculate_GWT_SoilStresses_2WALLS(ByRef GP(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByRef GWTR As GroundWater, ByVal MyN As Integer, ByRef ST As Stage, ByRef STR As Stage, ByRef MyB As Boring, ByRef MyW() As Wall, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode)
        Dim i As Integer, j As Integer
        Dim Iar As Integer = GP.GetUpperBound(0)
        Dim Jar As Integer = GP.GetUpperBound(1)
        Dim GWTz As Double, NGWTz As Double
        Dim x1 As Double, Y1 As Double, ZU1 As Double, ZU2 As Double

        If Not GWT.UseCustomSurface(MyN) Then
            For i = 0 To Iar
                For j = 0 To Jar
                    x1 = GP(i, j).X
                    Y1 = GP(i, j).Y
                    If x1 <= MyW(0).X Then
                        NGWTz = GWT.Z(MyN)
                        GP(i, j).SVT = SVE(MyN, x1, Y1, NGWTz, 0, ST, MyB, MyW(0), True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                    ElseIf x1 > MyW(0).X And x1 <= MyW(1).X Then
                        NGWTz = GWT.Zexc(MyN)
                        GP(i, j).SVT = SVE(MyN, x1, Y1, NGWTz, 0, ST, MyB, MyW(0), True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                    ElseIf x1 > MyW(1).X Then
                        ' If GWTR has no entry for MyN, the sub returns at the first right-zone
                        ' node. That node and all nodes after it in loop order keep their old
                        ' values.
                        If MyN > GWTR.Zexc.GetUpperBound(0) Then
                            Exit Sub
                        End If
                        NGWTz = GWTR.Zexc(MyN)
                        GP(i, j).SVT = SVE(MyN, x1, Y1, NGWTz, 0, STR, MyB, MyW(1), True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                    End If
                    GP(i, j).SVE = GP(i, j).SVT - GP(i, j).u
                    If GP(i, j).u > 0 Then
                        GP(i, j).FS = (GP(i, j).SVT / GP(i, j).u)
                    End If
                Next j
            Next i
        Else
            For i = 0 To Iar
                For j = 0 To Jar
                    x1 = GP(i, j).X
                    Y1 = GP(i, j).Y
                    NGWTz = GWT.CustomSurface(MyN).Y_Surface(x1)
                    ' Every node gets its level from the custom surface, whichever side of the
                    ' walls it lies on.
                    GP(i, j).SVT = SVE(MyN, x1, Y1, NGWTz, 0, MyB, True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                    GP(i, j).SVE = GP(i, j).SVT - GP(i, j).u
                    If GP(i, j).u > 0 Then
                        GP(i, j).FS = (GP(i, j).SVT / GP(i, j).u)
                    End If
                Next j
            Next i
        End If
    End Sub
End Module
