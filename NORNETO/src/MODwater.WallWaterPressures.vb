' Fills the wall water-pressure tables WpresL and WpresR, indexed by wall node and stage, for one
' construction stage. Calculate_WaterPressures and its two-wall form pick a method from the
' groundwater mode of stage n: hydrostatic levels, a simplified flow net, a full finite-difference
' flow net, or user-defined values. Each then finishes with the hydraulic gradient. U_Wall_FlowNet
' reads pore pressures from a flow-net grid of GroundWaterPoint (first index is the column by X,
' second is the row going down in Y) and interpolates them onto the wall nodes. The two Insert
' routines add or shift grid columns so that they line up with surface breakpoints. Progress
' messages go to the shared MyScratch log.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module MODwater



    ''' <summary>
    ''' Interpolates flow-net pore pressure u down the grid column at the wall's left face (X) and
    ''' right face (X + W + PileOffset) onto wall nodes EL(0..Nd), writing stage column MyN. It then
    ''' overrides nodes above the ground surface with hydrostatic values and applies lining plugs.
    ''' Windex 0 reads DS.Stages and Windex 1 reads DS.StagesR.
    ''' </summary>
    Public Sub U_Wall_FlowNet(ByVal MyN As Integer, ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByRef MyW As Wall, ByRef MyU As Integer, ByRef DS As DesignSection, ByRef Windex As Integer)

        Dim dl As Integer
        Dim dH As Double
        Dim el_1 As Double
        Dim el_2 As Double
        Dim sec1 As Integer
        Dim HWL, HWR As Double
        Dim zTFsurf_IN As Double
        Dim zTPLsurf_IN As Double
        Dim zTPRsurf_IN As Double

        Dim PileOffset As Double
        Dim ZsurfL As Double
        Dim ZsurfR As Double
        Dim HL As Double
        Dim HR As Double
        Dim EL_Base As Double
        Dim EL_Toe As Double


        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim dum As Integer
        Dim ii, jj, kk As Integer
        Dim UnitConstant As Double
        Dim NLEFT As Integer
        Dim NRIGHT As Integer
        Dim NLEFT_BASE As Integer
        Dim jMAX As Integer
        Dim jCOUNT As Integer
        Dim QMult As Double
        Dim i1 As Integer
        Dim dQMAX, dQMIN, dQ, Aup_dQ, Bup_dQ, Aup_dL, Bup_dL As Double
        Dim zWLsurf, zWRsurf, DEPTH As Double
        Dim dquant, Left_dquant, Right_dquant, nx1, ny1 As Double
        Dim Lr As Double
        Dim UL As Double
        Dim xt As Double

        ' This default stands for any MyU below 1, because the Select further down only replaces
        ' it for 1 and for 2 or more.
        UnitConstant = 1000

        ' The retained-side level comes from Z and the excavated-side level from Zexc, unless a
        ' custom surface is set for this stage.
        zTFsurf_IN = GWT.Z(MyN)
        zTPRsurf_IN = GWT.Zexc(MyN) 'perdeye batar olan excavated water surface
        xt = 0

        Lr = MyW.X
        dl = 0

        If Windex = 0 Then
            ' ZsurfR is the X of the first right-surface point, the station where the custom
            ' surface is sampled for the excavated side.
            ZsurfR = DS.Stages(MyN).SurfaceR(0).X
        ElseIf Windex = 1 Then
            ZsurfR = DS.StagesR(MyN).SurfaceR(0).X
        End If

        If GWT.UseCustomSurface(MyN) = True Then

            zTFsurf_IN = GWT.CustomSurface(MyN).Y_Surface(MyW.X)

            If Windex = 0 Then
                zTPRsurf_IN = GWT.CustomSurface(MyN).Y_Surface(ZsurfR)
            ElseIf Windex = 1 Then
                zTPRsurf_IN = GWT.CustomSurface(MyN).Y_Surface(ZsurfR)
            End If

        End If

        PileOffset = 0
        If MyW.UsePileOffset And MyW.WallType = 0 Or MyW.WallType = 3 Then  'Just Sheetpile and DSW Wall
            ' The offset widens the right face that is searched for in the grid, so the right-face
            ' column sits at X + W + PileOffset.
            PileOffset = MyW.PileOffset
        End If

        If Windex = 0 Then
            EL_Base = DS.Stages(MyN).WallTopActive
            EL_Toe = DS.Stages(MyN).WallBottomActive
        ElseIf Windex = 1 Then
            EL_Base = DS.StagesR(MyN).WallTopActive
            EL_Toe = DS.StagesR(MyN).WallBottomActive
        End If

        'dEDIT TO GET NORMAL WALL TO WORK
        dquant = EL_Base - EL_Toe

        ' A zero length means the stage has no distinct active top and bottom, so the full wall is
        ' used instead; for example, Top 10 and L 15 give a toe at -5.
        If dquant = 0 Then
            EL_Base = MyW.Top
            dquant = MyW.L
            EL_Toe = MyW.Top - dquant

        End If

        Select Case MyU
            Case 1 'Units felt, lb, in
                UnitConstant = 1000
            Case Is >= 2 'SI metric units
                ' For SI units the divisor is 1/ConvG; pressures below are computed as g * head /
                ' UnitConstant.
                UnitConstant = 1 / DS.ProjectInfo.ConvG
        End Select


        ' jMAX is the last column index and jCOUNT is the last row index of the grid.
        jMAX = Pw.GetUpperBound(0)
        jCOUNT = Pw.GetUpperBound(1)

        ' An exact X match is tried first, and the last matching column wins. Index 0 also means
        ' "not found", which triggers the ±0.25 tolerance search below that takes the first column
        ' in range.
        For j = 0 To jMAX
            If Pw(j, 0).X = MyW.X Then
                NLEFT = j
            End If

            If Pw(j, 0).X = MyW.X + (MyW.W + PileOffset) Then
                NRIGHT = j
            End If
        Next j

        If NLEFT = 0 Then
            For j = 0 To jMAX
                If Pw(j, 0).X >= MyW.X - 0.25 And Pw(j, 0).X <= MyW.X + 0.25 Then
                    NLEFT = j
                    Exit For
                End If
            Next
        End If

        If NRIGHT = 0 Then
            For j = 0 To jMAX
                If Pw(j, 0).X >= MyW.X + (MyW.W + PileOffset) - 0.25 _
                        And Pw(j, 0).X <= MyW.X + (MyW.W + PileOffset) + 0.25 Then
                    NRIGHT = j
                    Exit For
                End If
            Next
        End If

50:
        For k = 0 To jCOUNT
            ' Finds the grid row at the toe elevation (EL_Base - dquant), comparing values rounded
            ' to 2 decimals. Only the left column is searched, and the row found bounds both
            ' faces.
            If Math.Round(Pw(NLEFT, k).Y, 2) = Math.Round(EL_Base - dquant, 2) Then
                NLEFT_BASE = k
            End If
        Next k

        If NLEFT_BASE = 0 Then
            For k = 0 To jCOUNT
                If Pw(NLEFT, k).Y >= EL_Base - dquant - 0.25 And Pw(NLEFT, k).Y <= EL_Base - dquant + 0.25 Then
                    NLEFT_BASE = k
                    ' After a tolerance hit NLEFT_BASE is nonzero, so rerunning the exact scan
                    ' cannot clear it, and the fallback is skipped on the second pass.
                    GoTo 50
                End If
            Next
        End If

        ' Walks adjacent row pairs from the top down to the toe row. Wall nodes are taken in
        ' descending elevation, and each node between the two rows gets a linearly interpolated u.
        For i = 0 To (NLEFT_BASE - 1)

            If Pw(NLEFT, i).IsActive = True And Pw(NLEFT, i + 1).IsActive = True Then

                el_1 = Pw(NLEFT, i).Y 'upper element
                el_2 = Pw(NLEFT, i + 1).Y  'lower element
                ' Worked example: u = 0 at Y = 10 and u = 20 at Y = 8 give dQ = -10, so a node at
                ' EL 9 gets 0 + (-10)(9 - 10) = 10.
                dQ = (Pw(NLEFT, i + 1).u - Pw(NLEFT, i).u) / (el_2 - el_1)  'change in u / change in y
                dQMIN = Pw(NLEFT, i).u
                For j = dl To MyW.Nd
                    If MyW.EL(j) <= el_1 And MyW.EL(j) >= el_2 Then
                        MyW.WpresL(j, MyN) = dQMIN + dQ * (MyW.EL(j) - el_1)
                    End If

                    If MyW.EL(j) < el_2 Then
                        ' The next row pair starts one node back, so a node lying exactly on the
                        ' shared row elevation is rechecked there.
                        dl = Math.Max(0, j - 1)
                        Exit For
                    End If

                Next j
            Else
                ' If either row point is inactive, the nodes in that interval get zero pressure.
                For j = dl To MyW.Nd
                    If MyW.EL(j) <= el_1 And MyW.EL(j) >= el_2 Then
                        MyW.WpresL(j, MyN) = 0
                    End If
                    If MyW.EL(j) < el_2 Then
                        Exit For
                    End If
                Next j

            End If 'Pw(NLEFT, i).IsActive = True

        Next i

        If Windex = 1 Then
            ' zWLsurf is the Y of the last left-surface point, the retained ground level at the
            ' wall.
            zWLsurf = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
        Else
            zWLsurf = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y
        End If

        ' Water above retained ground: nodes from the top down to that ground level are replaced
        ' by hydrostatic pressure, clamped at 0. zWRsurf is only reused here to hold the left
        ' water level. With g = 62.4 and UnitConstant 1000, a node 2 below the water gets 0.1248.
        If zTFsurf_IN > zWLsurf Then
            zWRsurf = zTFsurf_IN
            For j = 0 To MyW.Nd
                If MyW.EL(j) < zWLsurf Then
                    Exit For
                End If
                MyW.WpresL(j, MyN) = Math.Max((GWT.g) * (zWRsurf - MyW.EL(j)) / UnitConstant, 0)
            Next j


        End If

        ' The right-face pass mirrors the left one, using column NRIGHT and the same bottom row.
        dl = 0

        For i = 0 To (NLEFT_BASE - 1)
            If Pw(NRIGHT, i).IsActive = True And Pw(NRIGHT, i + 1).IsActive = True Then

                el_1 = Pw(NRIGHT, i).Y
                el_2 = Pw(NRIGHT, i + 1).Y
                dQ = (Pw(NRIGHT, i + 1).u - Pw(NRIGHT, i).u) / (el_2 - el_1)
                dQMIN = Pw(NRIGHT, i).u
                For j = dl To MyW.Nd
                    If MyW.EL(j) <= el_1 And MyW.EL(j) >= el_2 Then
                        MyW.WpresR(j, MyN) = dQMIN + dQ * (MyW.EL(j) - el_1)
                    End If
                    If MyW.EL(j) < el_2 Then
                        Exit For
                    End If
                Next j
            Else
                For j = dl To MyW.Nd
                    If MyW.EL(j) <= el_1 And MyW.EL(j) >= el_2 Then
                        MyW.WpresR(j, MyN) = 0
                    End If
                    If MyW.EL(j) < el_2 Then
                        dl = Math.Max(0, j - 1)
                        Exit For
                    End If
                Next j
            End If
        Next i

        ' zExcSurf is the Y of the first right-surface point, the excavation level; water above it
        ' is treated as hydrostatic in the same way as on the left.
        Dim zExcSurf As Double = DS.Stages(MyN).SurfaceR(0).Y
        If Windex = 1 Then zExcSurf = DS.StagesR(MyN).SurfaceR(0).Y
        If zTPRsurf_IN > zExcSurf Then
            zWRsurf = zTPRsurf_IN
            For j = 0 To MyW.Nd
                If MyW.EL(j) < zExcSurf Then
                    Exit For
                End If
                MyW.WpresR(j, MyN) = Math.Max((GWT.g) * (zWRsurf - MyW.EL(j)) / UnitConstant, 0)
            Next j

        End If

        ' With a lining, a plugged side keeps no water pressure at nodes above that side's water
        ' level. Windex picks which stage set holds the plug flags.
        If GWT.UseLining(MyN) = True Then
            Select Case Windex
                Case 0
                    If DS.Stages(MyN).WaterIsPluggedLeft = True Then
                        For i = 0 To MyW.Nd
                            If MyW.EL(i) > zTFsurf_IN Then
                                MyW.WpresL(i, MyN) = 0
                            End If
                        Next i
                    End If
                    If DS.Stages(MyN).WaterIsPluggedRight = True Then
                        For i = 0 To MyW.Nd
                            If MyW.EL(i) > zTPRsurf_IN Then
                                MyW.WpresR(i, MyN) = 0
                            End If
                        Next i
                    End If
                Case 1
                    If DS.StagesR(MyN).WaterIsPluggedLeft = True Then
                        For i = 0 To MyW.Nd
                            If MyW.EL(i) > zTFsurf_IN Then
                                MyW.WpresL(i, MyN) = 0
                            End If
                        Next i
                    End If
                    If DS.StagesR(MyN).WaterIsPluggedRight = True Then
                        For i = 0 To MyW.Nd
                            If MyW.EL(i) > zTPRsurf_IN Then
                                MyW.WpresR(i, MyN) = 0
                            End If
                        Next i
                    End If
            End Select


        End If

    End Sub

    ''' <summary>
    ''' For each point of the custom water surface line GS, makes sure a grid column exists at its X
    ''' (rounded to 3 decimals). A new column is inserted between the two columns that bracket the
    ''' point. Points inside the excavation are skipped: from the left wall X to the first
    ''' right-surface X, and, with a right wall, from its X to the second right-surface X of
    ''' StagesR.
    ''' </summary>
    Public Sub InsertPointsForCustomWaterSurface(ByRef PW(,) As GroundWaterPoint, ByRef GS As SurfaceLine, ByRef DS As DesignSection, ByRef MyN As Integer)

        Dim I As Integer
        Dim J As Integer
        Dim NX As Integer
        Dim NPW As Integer
        Dim TheGWsurf As Double

        NX = GS.PT.GetUpperBound(0)

        For I = 0 To NX
STARTI:

            ' The column count is reread on every restart, because each insertion grows the grid.
            NPW = PW.GetUpperBound(0)

            TheGWsurf = Math.Round(GS.PT(I).X, 3)

            If TheGWsurf >= DS.MyWall(0).X And TheGWsurf <= DS.Stages(MyN).SurfaceR(0).X Then
                'Need left wall surface
            Else
                If DS.UseRightWall Then
                    If TheGWsurf >= DS.MyWall(1).X And TheGWsurf <= DS.StagesR(MyN).SurfaceR(1).X Then
                        GoTo NEXTI
                    End If
                End If


                For J = 0 To NPW - 1
                    ' An existing column at the same rounded X needs nothing, and this is also how
                    ' the restart after an insert moves on to the next point.
                    If Math.Round(PW(J, 0).X, 3) = TheGWsurf Then
                        GoTo NEXTI
                    End If
                    ' A point outside the grid's X range matches no bracket, so no column is added
                    ' for it.
                    If PW(J, 0).X < TheGWsurf And TheGWsurf < PW(J + 1, 0).X Then

                        Call Insert_Column_InGWParray(PW, J + 1, TheGWsurf)

                        ' Insert_Column_InGWParray receives the target index J + 1 and the X of
                        ' the new column.
                        GoTo STARTI
                    End If
                Next J
            End If

NEXTI:
        Next I

    End Sub


    ''' <summary>
    ''' Aligns grid columns with the interior points of stage surface D; the first and last points
    ''' are not used. A point that falls within DXtol of a bracketing column moves that whole column
    ''' (every row's X) onto the point. Otherwise a new column is inserted. After any change the
    ''' same point is rescanned, and the rescan finds the exact match (rounded to 2 decimals) and
    ''' stops.
    ''' </summary>
    Public Sub InsertPointsForStageSurface(ByRef PW(,) As GroundWaterPoint, ByRef D() As DPoint, ByRef MyU As Integer)

        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim DXtol As Double
        Dim tient As Integer

        ' DXtol is 1 for MyU up to 1 and 0.5 for MyU above 1.
        DXtol = 1
        If MyU > 1 Then DXtol = 0.5

        ' Any exception ends the routine without a message, leaving the changes made so far in
        ' place.
        Try
            For I = 1 To D.GetUpperBound(0) - 1
STARTI:

                For J = 1 To PW.GetUpperBound(0) - 1

                    If Math.Round(PW(J, 0).X, 2) = Math.Round(D(I).X, 2) Then
                        Exit For
                    End If

                    If D(I).X > PW(J - 1, 0).X And D(I).X < PW(J, 0).X Then

                        ' Example with columns at 10 and 14 and DXtol 1: a point at 10.6 moves
                        ' column 10, 13.3 moves column 14, and 12 inserts a new column.
                        If D(I).X < PW(J - 1, 0).X + DXtol Then
                            If J >= 1 Then
                                tient = J - 1
                                For K = 0 To PW.GetUpperBound(1)
                                    PW(tient, K).X = D(I).X
                                Next K
                            End If
                        ElseIf D(I).X > PW(J, 0).X - DXtol Then
                            tient = J
                            For K = 0 To PW.GetUpperBound(1)
                                PW(tient, K).X = D(I).X
                            Next K
                        Else
                            Call Insert_Column_InGWParray(PW, J, D(I).X)
                        End If

                        GoTo STARTI
                    End If
                Next J
            Next I
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets up stage n and computes its water pressures by mode. It resets the flow quantity and
    ''' FShyd, and copies the project extents into the graph setting passed to the solver. Mode 3
    ''' solves the flow net and then computes soil stresses from MyST.Pwp, followed by surcharge
    ''' stresses and FShyd. Errors in those last two steps and in the hydraulic gradient are
    ''' swallowed.
    ''' </summary>
    Public Sub Calculate_WaterPressures(ByVal n As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MyGWT As GroundWater, ByRef MyBR As Boring, _
                                        ByRef MyI As MODprojectInfo.ProjectInformation, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)

        Dim NWPRESS As Integer
        Dim i, COMP_MODE As Integer
        COMP_MODE = 0
        NWPRESS = 1
        Dim GX As GraphSetting = DS.GlobalXY

        MyST.QwaterFlow = 0

        If DS.MyInfo.UnitSystem < 2 Then
        Else
        End If

        With GX
            .Xmax = MyI.Right
            .Xmin = MyI.Left
            .Ymax = MyI.Top
            .Ymin = MyI.Bottom
        End With


        ' FShyd = -1 together with the false flag marks the safety factor as not computed; only
        ' the mode 3 path calls Calculate_GWT_FShyd.
        MyST.FShyd = -1
        MyST.FShydIsCalculated = False

        Dim boo_UseLining As Boolean

        ' If reading index n fails, UseLining is grown to one entry per stage, keeping existing
        ' flags.
        Try
            boo_UseLining = MyGWT.UseLining(n)
        Catch ex As Exception
            ReDim Preserve MyGWT.UseLining(DS.Stages.GetUpperBound(0))
        End Try

        Select Case MyGWT.Mode(n)
            Case 1 'hydrostatic condition
                MyScratch.WriteMSG(vbCrLf & vbTab & "3.1.A Hydrostatic water pressures")
                Water_Hydrostatic(n, MyW, MyST, MyGWT, DS)     'added DS May 2018.  This should replace MyI and really all variables used in above subs should be in DS.

            Case 2 'simplified flow net condition
                MyScratch.WriteMSG(vbCrLf & vbTab & "3.1.B Simplified flow net water pressures")
                Water_SimpleFlow(n, MyW, MyST, MyGWT, MyBR, MySoils, DS.ProjectInfo)

            Case 3 'full flow net
                MyScratch.WriteMSG(vbCrLf & vbTab & "3.1.C Full flow net water pressures")

                Select Case MyW.WallType

                    ' Wall type 7 uses the RT_Wal variants, with the first RT_Wal component and
                    ' the argument 100 instead of 200; all other types use the general solver.
                    Case Is <> 7 'not rock toe wall

                        Solve_FiniteDifferenceFlow(n, 200, MyW, MyST, MyGWT, GX, MyI.UnitSystem, MySoils, tempUserCode, DS, COMP_MODE, MyBR, UseCustomLineMode)

                        Calculate_GWT_SoilStresses(MyST.Pwp, MyGWT, n, MyST, MyBR, MyW, MyI.UnitSystem, MySoils, DS, tempUserCode)

                    Case 7

                        Solve_FiniteDifferenceFlow_RT_Wal(n, 100, DS.RT_Wal(0), MyW, MyST, MyGWT, GX, MyI.UnitSystem, MySoils, tempUserCode, DS, MyBR, UseCustomLineMode)

                        Dim ComponentWall As Integer = 0
                        Calculate_GWT_SoilStresses_RT_Wal(MyST.Pwp, MyGWT, n, MyST, MyBR, MyW, MyI.UnitSystem, MySoils, DS, DS.RT_Wal(ComponentWall), tempUserCode)

                End Select

                Try
                    Calculate_GWT_SurchargeStresses(MyST.Pwp, MyGWT, n, MyST, MyBR, MyW, MyI.UnitSystem, MySoils, DS, tempUserCode)
                Catch ex As Exception

                End Try

                Try
                    Calculate_GWT_FShyd(MyST.Pwp, n, DS, MyI.UnitSystem, tempUserCode)
                Catch ex As Exception

                End Try

            Case 4 'user defined water pressures
                MyScratch.WriteMSG(vbCrLf & vbTab & "3.1.D User defined water pressures")

                Water_Custom(n, MyW, MyST)

        End Select

        Try
            Call HydraulicGradient_Calculate(MyW, n, MyGWT, MyI)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Two-wall version: it resets flow and FShyd for both stage objects. Hydrostatic, simplified
    ''' and custom modes work on wall Windex only. The full flow net is solved once for both walls,
    ''' and the soil, surcharge and FShyd steps run only when Windex = 0. A call with Windex = 1
    ''' therefore adds only its gradient in that mode.
    ''' </summary>
    Public Sub Calculate_WaterPressures_2WALLS(ByVal n As Integer, ByRef MyW() As Wall, ByRef MyST As Stage, ByRef MySTR As Stage, ByRef MyGWT As GroundWater, ByRef MyGWTR As GroundWater, _
                                               ByVal MyBR As Boring, ByVal Windex As Integer, ByVal MyI As MODprojectInfo.ProjectInformation, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)

        Dim NWPRESS As Integer

        NWPRESS = 1
        Dim GX As GraphSetting = DS.GlobalXY

        With GX
            .Xmax = MyI.Right
            .Xmin = MyI.Left
            .Ymax = MyI.Top
            .Ymin = MyI.Bottom
        End With


        MyST.QwaterFlow = 0
        MySTR.QwaterFlow = 0

        If DS.MyInfo.UnitSystem < 2 Then
        Else
        End If


        MyST.FShyd = -1
        MyST.FShydIsCalculated = False
        MySTR.FShyd = -1
        MySTR.FShydIsCalculated = False

        Select Case MyGWT.Mode(n)
            Case 1 'hydrostatic condition
                MyScratch.WriteMSG("            3.1.A Hydrostatic water pressures - 2 walls used")
                Water_Hydrostatic(n, MyW(Windex), MyST, MyGWT, DS)   'replaced MyDeepex with DS May 2018, this should replace MyI and really all variables used in above subs should be in DS.

            Case 2 'simplified flow net condition
                MyScratch.WriteMSG("            3.1.B Simplified flow net water pressures - 2 walls used")
                Water_SimpleFlow(n, MyW(Windex), MyST, MyGWT, MyBR, MySoils, DS.ProjectInfo)

            Case 3 'full flow net
                MyScratch.WriteMSG("            3.1.C Full flow net water pressures - 2 walls used")

                Select Case MyW(Windex).WallType
                    ' Both wall-type branches make the same two-wall calls.
                    Case Is <> 7

                        If Windex = 0 Then

                            Solve_FiniteDifferenceFlow_2WALLS(n, 200, MyW, MyST, MySTR, MyGWT, MyGWTR, GX, MyI.UnitSystem, MySoils, tempUserCode, DS, MyBR, UseCustomLineMode)

                            Calculate_GWT_SoilStresses_2WALLS(MyST.Pwp, MyGWT, MyGWTR, n, MyST, MySTR, MyBR, MyW, MyI.UnitSystem, MySoils, DS, tempUserCode)


                        End If

                    Case 7

                        If Windex = 0 Then
                            Solve_FiniteDifferenceFlow_2WALLS(n, 200, MyW, MyST, MySTR, MyGWT, MyGWTR, GX, MyI.UnitSystem, MySoils, tempUserCode, DS, MyBR, UseCustomLineMode)

                            Calculate_GWT_SoilStresses_2WALLS(MyST.Pwp, MyGWT, MyGWTR, n, MyST, MySTR, MyBR, MyW, MyI.UnitSystem, MySoils, DS, tempUserCode)
                        End If
                End Select

                If Windex = 0 Then
                    Try
                        ' Surcharge stresses use the first wall and the left stage MyST only.
                        Call Calculate_GWT_SurchargeStresses(MyST.Pwp, MyGWT, n, MyST, MyBR, MyW(0), MyI.UnitSystem, MySoils, DS, tempUserCode)
                    Catch ex As Exception

                    End Try

                    Try
                        Calculate_GWT_FShyd(MyST.Pwp, n, DS, MyI.UnitSystem, tempUserCode)
                    Catch ex As Exception

                    End Try
                End If

            Case 4 'user defined water pressures
                MyScratch.WriteMSG("            3.1.D User defined water pressures - 2 walls used")
                Water_Custom(n, MyW(nWINDEX), MyST)

        End Select

        Try
            ' The gradient runs for wall Windex whatever the mode, and its errors are ignored.
            Call HydraulicGradient_Calculate(MyW(Windex), n, MyGWT, MyI)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Computes hydrostatic heads HTL/HTR and pressures WpresL/WpresR at each wall node for stage
    ''' n, from the left and right water levels. The levels may first be equalized when a lining is
    ''' used.
    ''' </summary>
    Public Sub Water_Hydrostatic(n As Integer, ByRef MyW As Wall, ByVal MyST As Stage, _
                                 MyGWT As GroundWater, _
                                 ByRef DS As DesignSection)

        Dim I, J As Integer
        Dim WallToeElev As Double
        Dim NSTAGES As Integer

        Dim Q0, Q1, Q2 As Double
        Dim InterPpOffsetIndex As Integer
        Dim GammaWater As Double

        NSTAGES = DS.Stages.GetUpperBound(0)

        Dim UnitConstant As Double = 1000
        If DS.ProjectInfo.UnitSystem >= 2 Then
            UnitConstant = 1 / DS.ProjectInfo.ConvG
        End If

        Dim boo_PLuggedLining As Boolean
        Dim TheWaterLevelLeft As Double
        Dim TheWaterLevelRight As Double
        Dim Hl As Double
        Dim Hr As Double
        Dim WLeftBelowRight As Integer
        Dim TheWLeftBelowRight As Boolean

        Try
            Try
                ' Probing index (Nd, NSTAGES) throws when the arrays are too small, and they are
                ' then grown with Preserve. ReDim Preserve can change only the last dimension, so
                ' a changed Nd throws again, and the outer handler reallocates without Preserve,
                ' losing earlier stages.
                WallToeElev = MyW.HTL(MyW.Nd, NSTAGES)
            Catch ex As Exception
                ReDim Preserve MyW.HTL(MyW.Nd, NSTAGES)
                ReDim Preserve MyW.HTR(MyW.Nd, NSTAGES)
                ReDim Preserve MyW.WpresL(MyW.Nd, NSTAGES)
                ReDim Preserve MyW.WpresR(MyW.Nd, NSTAGES)
            End Try
        Catch ex1 As Exception
            ReDim MyW.HTL(MyW.Nd, NSTAGES)
            ReDim MyW.HTR(MyW.Nd, NSTAGES)
            ReDim MyW.WpresL(MyW.Nd, NSTAGES)
            ReDim MyW.WpresR(MyW.Nd, NSTAGES)
        End Try

        TheWLeftBelowRight = False


        TheWaterLevelLeft = MyGWT.Z(n)
        ' Hl is the Y of the last left-surface point, and Hr is the Y of the first right-surface
        ' point.
        InterPpOffsetIndex = MyST.SurfaceL.GetUpperBound(0)
        Hl = MyST.SurfaceL(InterPpOffsetIndex).Y
        Hr = MyST.SurfaceR(0).Y
        TheWaterLevelRight = MyGWT.Zexc(n)

        Try
            If MyGWT.UseCustomSurface(n) = True Then
                TheWaterLevelLeft = MyGWT.CustomSurface(n).Y_Surface(MyW.X)
                TheWaterLevelRight = MyGWT.CustomSurface(n).Y_Surface(MyST.SurfaceR(0).X)
                MyScratch.WriteMSG(vbTab & "Water levels determined from custom water surface line")
            End If
        Catch ex As Exception
            MyScratch.WriteMSG(vbTab & "Error with water levels determined from custom water surface line")
        End Try


        ' With a lining, once the higher water rises above the lower ground, both levels are set
        ' to that higher water. WLeftBelowRight is 1 when right-side pressures must be cut above
        ' Hr and -1 when left-side ones must be cut above Hl. Example: Hl 10, Hr 4, levels 8 and
        ' 3: both become 8, and right pressures above EL 4 become 0, so EL 2 sees a head of 6.
        If MyGWT.UseLining(n) = True Then
            If Hl > Hr Then 'Excavated water content is lowest
                If System.Math.Max(TheWaterLevelRight, TheWaterLevelLeft) > Hr Then
                    TheWLeftBelowRight = True
                    WLeftBelowRight = 1
                    TheWaterLevelRight = System.Math.Max(TheWaterLevelRight, TheWaterLevelLeft)
                    TheWaterLevelLeft = TheWaterLevelRight
                End If
            ElseIf Hl < Hr Then 'Retained water is lowest
                If System.Math.Max(TheWaterLevelRight, TheWaterLevelLeft) > Hl Then
                    TheWLeftBelowRight = True
                    WLeftBelowRight = -1
                    TheWaterLevelRight = System.Math.Max(TheWaterLevelRight, TheWaterLevelLeft)
                    TheWaterLevelLeft = TheWaterLevelRight
                End If
            Else 'They must be equal
                ' With equal ground levels, the side with the higher water sets the common level;
                ' the flag is 1 when the left is higher and -1 when the right is higher.
                If TheWaterLevelLeft > TheWaterLevelRight Then
                    TheWLeftBelowRight = True
                    WLeftBelowRight = 1
                    TheWaterLevelRight = System.Math.Max(TheWaterLevelRight, TheWaterLevelLeft)
                    TheWaterLevelLeft = TheWaterLevelRight
                ElseIf TheWaterLevelLeft < TheWaterLevelRight Then
                    TheWLeftBelowRight = True
                    WLeftBelowRight = -1
                    TheWaterLevelRight = System.Math.Max(TheWaterLevelRight, TheWaterLevelLeft)
                    TheWaterLevelLeft = TheWaterLevelRight
                End If
            End If
        End If

        MyScratch.WriteMSG(vbTab & "            Water level at left:   HWleft = " & TheWaterLevelLeft)
        MyScratch.WriteMSG(vbTab & "           Water level at right:  HWright = " & TheWaterLevelRight)


        For I = 0 To MyW.Nd

            ' Nodes below the active wall bottom get zero pressure, and their HTL/HTR entries are
            ' not rewritten.
            If MyW.EL(I) >= MyST.WallBottomActive Then

                ' Heads are clamped at 0, so nodes above a water level carry no pressure.
                MyW.HTL(I, n) = Math.Max(TheWaterLevelLeft - MyW.EL(I), 0.0#)
                MyW.HTR(I, n) = Math.Max(TheWaterLevelRight - MyW.EL(I), 0.0#)

                MyW.WpresL(I, n) = (MyGWT.g * MyW.HTL(I, n)) / UnitConstant
                If TheWLeftBelowRight = True And WLeftBelowRight = -1 Then
                    If MyW.EL(I) > Hl Then
                        MyW.WpresL(I, n) = 0
                    End If
                End If


                MyW.WpresR(I, n) = (MyGWT.g * MyW.HTR(I, n)) / UnitConstant
                If TheWLeftBelowRight = True And WLeftBelowRight = 1 Then
                    If MyW.EL(I) > Hr Then
                        MyW.WpresR(I, n) = 0
                    End If
                End If
            Else
                MyW.WpresL(I, n) = 0
                MyW.WpresR(I, n) = 0
            End If
        Next I

    End Sub

End Module
