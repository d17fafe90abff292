' Turns footing and building loads into distributed loads on the RT wall's reinforcement-layer
' lines, works out the effect of footings sitting on the wall top, checks heel and toe slab
' capacity, and tabulates results per stage. The loop routines walk standalone footings or each
' building's two-dimensional footing grid, keep only items active at stage MyN, and hand each one
' to a per-footing routine. A footing whose x lies inside the wall top span at elevation MyW.Top
' goes only down the on-top path, which clips its load to the pre-bored band and passes it to
' Calc_RT_MlineLoad as a line load; other footings may add vertical qy and horizontal qx values to
' the layers. Results go into R's stage-indexed arrays or the caller's ByRef arguments. Every
' routine except the heel/toe check swallows exceptions, so a failure keeps whatever was
' accumulated before it.
Partial Module MOD_RT_WALL
    ''' <summary>
    ''' Loads every footing active at stage MyN onto the reinforcement layers through
    ''' Calc_RT_Wall_FootingSur. It passes MyW.X and MyW.Y as the wall coordinates. A Nothing or
    ''' failing footing array ends the loop inside the Try, and layers keep the contributions of the
    ''' footings already processed.
    ''' </summary>
    Public Sub Calc_RT_WallFootingsSur(ByRef MyN As Integer,
                    ByRef R As RT_Wall,
                   ByRef FT() As Footing,
                   ByRef MyW As Wall,
                   ByRef Xwall As Double,
                   ByRef Ywall As Double,
                   ByRef ST As Stage,
                   ByRef GWT As GroundWater,
                   ByRef MyB As Boring,
                   ByRef MyU As Integer,
                   ByRef MySoils() As Soil,
                   ByRef DS As DesignSection,
                   ByRef tempUserCode As General_SoilCode)
        Dim j As Integer
        ' Both half-band offsets start at half the wall height; for R.H = 6 each is 3. They reach
        ' the per-footing routine as its initial Yfp and Ynw offsets.
        Dim Yplus As Double = R.H * 0.5
        Dim Yminus As Double = Yplus
        'Calculations of surcharge only on footings located on rt-wall
        Try

            For j = 0 To FT.GetUpperBound(0)
                If FT(j).IsActive(MyN) = True Then
                        Calc_RT_Wall_FootingSur(MyN, R, FT(j), MyW, MyW.X, MyW.Y, ST, MyU, DS, tempUserCode, Yplus, Yminus)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same job as the footing loop, but for buildings. A footing in a building's Foot grid counts
    ''' only when both the building and that footing are active at MyN. Both grid dimensions are
    ''' walked in full.
    ''' </summary>
    Public Sub Calc_RT_Wall_BuildingsSur(ByRef MyN As Integer, ByVal BLDG() As Building, ByRef R As RT_Wall, ByRef MyW As Wall,
                                        ByRef Xwall As Double,
                   ByRef Ywall As Double,
                   ByRef ST As Stage,
                   ByRef GWT As GroundWater,
                   ByRef MyB As Boring,
                   ByRef MyU As Integer,
                   ByRef MySoils() As Soil,
                   ByRef DS As DesignSection,
                   ByRef tempUserCode As General_SoilCode)
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim Yplus As Double = R.H * 0.5
        Dim Yminus As Double = Yplus
        Try
            For i = 0 To BLDG.GetUpperBound(0)
                If BLDG(i).IsActive(MyN) = True Then
                    For k = 0 To BLDG(i).Foot.GetUpperBound(0)
                        For m = 0 To BLDG(i).Foot.GetUpperBound(1)
                            If BLDG(i).Foot(k, m).IsActive(MyN) = True Then
                                Calc_RT_Wall_FootingSur(MyN, R, BLDG(i).Foot(k, m), MyW, MyW.X, MyW.Y, ST, MyU, DS, tempUserCode, Yplus, Yminus)
                            End If
                        Next m
                    Next k
                End If
            Next i
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds one footing's surcharge to every reinforcement layer that is neither at the bottom nor
    ''' a key. The first pass spreads a vertical resultant along each layer segment into qy. The
    ''' second pass adds a horizontal pressure Sx into qx at each vertex that lies below the ground
    ''' surface and faces the footing. Both passes use += on the stage-MyN column, so contributions
    ''' from all footings sum and nothing is cleared here.
    ''' </summary>
    Public Sub Calc_RT_Wall_FootingSur(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef FT As Footing, ByRef MyW As Wall,
                                     ByRef Xwall As Double,
                   ByRef Ywall As Double,
                   ByRef ST As Stage,
                   ByRef MyU As Integer,
                   ByRef DS As DesignSection,
                   ByRef tempUserCode As General_SoilCode,
        ByVal Yplus As Double, ByVal Yminus As Double)
        Dim L As Double
        Dim A As Double
        Dim AngleRad, LeftLimit, RightLimit As Double
        Dim LP_Neg_y, LP_Pos_Y, LP_torque_Y As Double
        Dim LP As Double

        Dim XcoordFp As Double
        Dim ICAP As Integer


        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim j1 As Integer

        Dim K1 As Integer
        Dim M1 As Integer

        Dim Xk As Double
        Dim Yk As Double
        Dim Xm As Double
        Dim Ym As Double

        Dim Pk As Double
        Dim Pm As Double
        Dim p00 As Double
        Dim Yw As Double
        Dim Ys As Double
        Dim Ynw As Double
        Dim Ysur As Double
        Dim Sx As Double


        Dim Bts As Double
        Dim xs As Double
        Dim Xt0 As Double
        Dim Xt1 As Double
        Dim Zw As Double
        Dim Yfp As Double
        Dim Tf As Double
        Dim sign As Double
        ' Sign of the horizontal effect, set per vertex to +1 or -1 by the layer direction before
        ' Footing_Sx is called.
        Dim AffectSUR As Double = 1
        Dim b As Double
        Dim UseUniformSoil As Boolean

        'ANGLES
        AngleRad = DS.AngleFromY * Math.PI / 180

        ' Default Poisson-type factor, replaced before each Footing_Sx call by MyW.nPoissonI at
        ' the layer vertex elevation.
        Dim Kappa As Double = 0.25
        Yfp = MyW.Y - Yminus
        Ynw = MyW.Y + Yplus


        Try
            ' Load factor from the first soil-code entry. It scales the vertical slice resultant
            ' and is also handed to Footing_Sx.
            LP = tempUserCode.S(0).F_LP

            'FIRST COSTRAINT FOR FOOTING SURCHARGE LOADS------------------
            If FT.x >= MyW.X And FT.x <= MyW.X + R.Ts And FT.z(MyN) = MyW.Top Then
                ' A footing on the wall top within x from MyW.X to MyW.X + R.Ts is left to
                ' Calc_RT_Wall_FootingOnTop, which tests the complementary condition. For example,
                ' with MyW.X = 0, R.Ts = 0.5 and FT.x = 0.3 at MyW.Top, nothing is added here.
                Exit Sub
            End If
            'END CONSTRAINT-----------------------------------------------

            If FT.IsActive(MyN) = True Then
                ' M1 is the highest layer index, so the loop covers all layers of R.RL.
                M1 = R.RL.GetUpperBound(0)

                'FOOTING THICKNESS
                Tf = FT.Bx * Math.Sin(FT.THETA * Math.PI / 180) + FT.By * Math.Cos(FT.THETA * Math.PI / 180)

                'FOOTING BASE BOUNDARIES
                LeftLimit = FT.x - FT.Bx / 2
                ' These limits are the footing base span along x; FT.x = 5 with Bx = 2 gives 4 to
                ' 6.
                RightLimit = FT.x + FT.Bx / 2
                Try
                    For i = 0 To M1 'Reinforcement Layers Loop

                        'RT_WALL----------------------------------------------------------------------------
                        If R.RL(i).IsAtBot(0) = False And R.RL(i).IsKey(0) = False Then
                            ' K1 is the last vertex index, so segments run from j to j + 1 for j
                            ' up to K1 - 1.
                            K1 = R.RL(i).xp.GetUpperBound(0)
                            ' A layer whose first and last x coincide gets no vertical surcharge,
                            ' which keeps the later division by |Xk - Xm| away from a purely
                            ' vertical line.
                            If R.RL(i).xp(0) = R.RL(i).xp(K1) Then GoTo Continue1
                            ' Pprev carries the previous segment's end intensity so that a shared
                            ' node ends up with the following segment's value. Example: segment 0
                            ' leaves 2 at node 1; segment 1 with Pk = 3 adds 3 - 2, so node 1
                            ' holds 3 for this footing.
                            Dim Pprev As Double = 0
                            For j = 0 To K1 - 1
                                Pk = 0
                                Pm = 0
                                Xk = R.RL(i).xp(j)
                                Yk = R.RL(i).yp(j)

                                Xm = R.RL(i).xp(j + 1)
                                Ym = R.RL(i).yp(j + 1)

                                Yw = ModMain.Y_Surface(MyN, Xk, ST, MyW)
                                Ys = ModMain.Y_Surface(MyN, Xm, ST, MyW)

                                ' The band around MyW.Y has a half-width of half the vertical
                                ' distance from Tf + FT.z to the vertex. With Tf = 1, z = 2 and Yk
                                ' = -3 the distance Zw is 6 and the band is MyW.Y ± 3.
                                Yfp = MyW.Y - (Tf + FT.z(MyN) - Yk) * 0.5
                                Ynw = MyW.Y + (Tf + FT.z(MyN) - Yk) * 0.5
                                Zw = Math.Abs(Tf + FT.z(MyN) - Yk)
                                p00 = 0

                                'Special Case Resultant of Surcharge Load within Slice
                                p00 = LP * MOD_Footings.P_FootingWithinSlice(FT, MyN, Yfp, Ynw, Xk, Xm,
                                                                            DS, Yk, Ym)
                                If Xk >= LeftLimit And Xk <= RightLimit Then
                                    p00 = p00
                                End If

                                ' When Zw is zero, p00 keeps its unscaled value instead of
                                ' dividing by zero. Example: p00 = 12 with Zw = 6 gives 2.
                                If Zw > 0 Then
                                    p00 = p00 / Zw
                                    'convert it to surcharge load per m of depth
                                End If


                                'CASE NO LOAD SURCHARGE CALCULATION IS CANCELED----------------------
                                If p00 = 0 Then GoTo Continue2

                                ' The same intensity goes to both ends, so the segment carries a
                                ' uniform load. p00 = 2 over a horizontal length of 0.5 puts 4 at
                                ' each node.
                                Pk = p00 / Math.Abs(Xk - Xm)
                                Pm = p00 / Math.Abs(Xk - Xm)
                                ' qy is summed over footings, like qx at 240. Within one
                                ' footing a shared node keeps the following segment's value.
                                R.RL(i).qy(j, MyN) += Pk - Pprev
                                ' The end node takes the full Pm; if the next segment is loaded,
                                ' it removes this amount again through Pprev.
                                R.RL(i).qy(j + 1, MyN) += Pm
Continue2:
                                ' An unloaded segment jumps here with Pm reset to 0. The next
                                ' loaded segment therefore adds its full Pk to the shared node.
                                Pprev = Pm
                            Next j
Continue1:
                        End If


                        'FOOTING AND BELOW SURCHARGE LOADS (BETWEEN - AND + Y) NO INFLUENCE
                        'WE HAVE TO CHECK AGAIN TO AVOID UNUSUAL CASES


                        'FOOTING SURCHARGES BELOW AND DUE TO EXTERNAL DEEP CUT


                        If R.RL(i).IsAtBot(0) = False And R.RL(i).IsKey(0) = False Then
                            ' Second pass: horizontal pressure from the same footing on the same
                            ' layer.
                            K1 = R.RL(i).xp.GetUpperBound(0)
                            'dummy case no depth or vertical line
                            If R.RL(i).yp(0) = R.RL(i).yp(K1) Then
                                ' A layer whose ends share the same y has no depth and receives no
                                ' horizontal load.
                                GoTo Continue3
                            End If
                            'FOOTING SURCHARGE LOADS: NO AFFECT ABOVE--------------------
                            If FT.z(MyN) < R.y(0) Then
                                ' When the footing elevation FT.z(MyN) is below the first wall
                                ' coordinate R.y(0), this layer gets no horizontal surcharge.
                                GoTo Continue3
                            End If
                            'END CONSTRAINT----------------------------------------------
                            For j = 0 To K1 'All Line Load Vertices
                                ' Unlike the first pass, this loop includes the last vertex,
                                ' because qx is a nodal value.
                                Xk = R.RL(i).xp(j)
                                Yk = R.RL(i).yp(j)

                                'ONLY POINTS OF BEDROCK SURFACE ARE TO BE FOUND AFFECTED-------
                                'THE MAIN PROBLEM IS THAT SOME POINTS MAY BECOME NOT AFFECTED---

                                Ysur = ModMain.Y_Surface(MyN, Xk, ST, MyW, R)
                                ' Only vertices at or below the surface elevation, from the
                                ' overload of Y_Surface that takes R, receive pressure.
                                If Yk <= Ysur Then


                                    'END CONSTRAINT--------------------------------
                                    If R.RL(i).xDir(j) = 1 Then
                                        ' With xDir = 1 the footing must lie strictly at smaller x
                                        ' than the vertex, and the sign is +1. Otherwise it must
                                        ' lie strictly at larger x, and the sign is -1. For Xk = 3
                                        ' and xDir = 1, FT.x = 1 loads the vertex but FT.x = 4 is
                                        ' skipped.
                                        If FT.x >= Xk Then GoTo Continue4
                                        AffectSUR = 1
                                    Else
                                        If FT.x <= Xk Then GoTo Continue4
                                        AffectSUR = -1
                                    End If
                                    ' j1 is the wall index found for elevation Yk. It selects the
                                    ' factor used in place of the 0.25 default.
                                    j1 = Find_iAtEL(MyW, Yk)
                                    Kappa = MyW.nPoissonI(j1)

                                    MOD_Footings.Footing_Sx(FT, MyN, ST, Xk, MyW.Y, Yk, Sx, AffectSUR, MyW, Kappa, AngleRad, LP, UseUniformSoil)
                                    ' Sx as left by Footing_Sx is added to this vertex's column
                                    ' for stage MyN.
                                    R.RL(i).qx(j, MyN) += Sx

Continue4:
                                End If

                            Next j
Continue3:
                        End If

                    Next i
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try

    End Sub

    'SECIAL SITUATION WALL=>FOOTINGS ON=>TOP OF WALL
    Public Sub Calc_RT_Wall_BuildingFootOnTop(ByRef MyN As Integer, ByRef BLDG() As Building, ByRef R As RT_Wall, ByRef MyW As Wall,
                                             ByRef ST As Stage,
                                             ByRef DR_Side As Integer,
                                             ByRef Xc As Double, ByRef Yc As Double,
                                             ByRef Mres As Double, ByRef Mdr As Double,
                                             ByRef FXres As Double, ByRef FXdr As Double,
                                             ByRef FZdown As Double, ByRef FZup As Double,
                                             ByRef LFP As Double)
        ' Sums the on-top effect of every active footing of every active building into the
        ' caller's running moment and force totals. Each footing's share is first gathered in
        ' local variables and then added to Mres, Mdr, FXres, FXdr, FZup and FZdown. Xc, Yc and
        ' LFP pass straight through.
        Dim i As Integer
        Try
            Dim j As Integer
            Dim k As Integer
            Dim m As Integer
            Dim mr As Double
            Dim d_mr As Double
            Dim fx_r As Double
            Dim d_fx_r As Double
            Dim d_fz_up As Double
            Dim d_fz_down As Double

            For k = 0 To BLDG.GetUpperBound(0)
                If BLDG(k).IsActive(MyN) = True Then
                    For i = 0 To BLDG(k).Foot.GetUpperBound(0)
                        For j = 0 To BLDG(k).Foot.GetUpperBound(1)
                            If BLDG(k).Foot(i, j).IsActive(MyN) = True Then
                                ' Each footing's contribution starts from zero, so only its own
                                ' share is added to the totals below.
                                mr = 0
                                d_mr = 0
                                fx_r = 0
                                d_fx_r = 0
                                d_fz_up = 0
                                d_fz_down = 0
                                Calc_RT_Wall_FootingOnTop(MyN, BLDG(k).Foot(i, j), R, MyW, ST, DR_Side, Xc, Yc, mr, d_mr, fx_r, d_fx_r, d_fz_down, d_fz_up, LFP)
                                Mres += mr
                                Mdr += d_mr
                                FXres += fx_r
                                FXdr += d_fx_r
                                FZup += d_fz_up
                                FZdown += d_fz_down
                            End If
                        Next j
                    Next i
                End If
            Next k
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Does the same accumulation as the building version, for standalone footings. The locals are
    ''' reset before every active footing, and the down and up vertical parts map to FZdown and FZup
    ''' in the callee's argument order.
    ''' </summary>
    Public Sub Calc_RT_Wall_FootingsOnTop(ByRef MyN As Integer, ByRef FT() As Footing, ByRef R As RT_Wall, ByRef MyW As Wall,
                                             ByRef ST As Stage,
                                             ByRef DR_Side As Integer,
                                             ByRef Xc As Double, ByRef Yc As Double,
                                             ByRef Mres As Double, ByRef Mdr As Double,
                                             ByRef FXres As Double, ByRef FXdr As Double,
                                             ByRef FZdown As Double, ByRef FZup As Double,
                                             ByRef LFP As Double)
        Dim i As Integer
        'Calculations of footings located on rt-wall
        Try
            Dim mr As Double
            Dim d_mr As Double
            Dim fx_r As Double
            Dim d_fx_r As Double
            Dim d_fz_up As Double
            Dim d_fz_down As Double
            For i = 0 To FT.GetUpperBound(0)
                If FT(i).IsActive(MyN) = True Then
                    mr = 0
                    d_mr = 0
                    fx_r = 0
                    d_fx_r = 0
                    d_fz_up = 0
                    d_fz_down = 0
                    Calc_RT_Wall_FootingOnTop(MyN, FT(i), R, MyW, ST, DR_Side, Xc, Yc, mr, d_mr, fx_r, d_fx_r, d_fz_down, d_fz_up, LFP)
                    Mres += mr
                    Mdr += d_mr
                    FXres += fx_r
                    FXdr += d_fx_r
                    FZup += d_fz_up
                    FZdown += d_fz_down
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    'SECIAL SITUATION WALL=>FOOTINGS ON=>TOP OF WALL
    Public Sub Calc_RT_Wall_FootingOnTop(ByRef MyN As Integer, ByRef FT As Footing, ByRef R As RT_Wall, ByRef MyW As Wall,
                                         ByRef ST As Stage,
                                         ByRef DR_Side As Integer,
                                         ByRef Xc As Double, ByRef Yc As Double,
                                             ByRef Mres As Double, ByRef Mdr As Double,
                                             ByRef FXres As Double, ByRef FXdr As Double,
                                             ByRef FZdown As Double, ByRef FZup As Double,
        ByRef LFP As Double)

        ' Handles a footing resting on the wall top. It clips the footing's projected length Lf to
        ' the band MyW.Y ± 0.5·MyW.S and keeps the fraction of FT.P inside that band. It then
        ' passes the result as a line load at FT.x and FT.z to Calc_RT_MlineLoad, which updates
        ' the moment and force arguments.
        Dim A As Double
        Dim L As Double
        Dim Y1 As Double
        Dim Y2 As Double


        Dim LoadExists As Boolean = False
        Dim Q As Double
        Dim Qline As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim Lf As Double
        Dim NS As Integer

        Dim newload As LineLoad

        Try
            If FT.IsActive(MyN) = False Then
                Exit Sub
            Else
                ' This is the complement of the on-top test in Calc_RT_Wall_FootingSur: x must lie
                ' within MyW.X to MyW.X + R.Ts.
                If FT.x < MyW.X Or FT.x > MyW.X + R.Ts Then Exit Sub
                ' Visual Basic evaluates this left to right as (FT.z(MyN) = MyW.Top) = False, so
                ' the routine exits unless the footing sits exactly at the wall top.
                If FT.z(MyN) = MyW.Top = False Then Exit Sub

            End If

            'A IS THE MAXIMUM WIDTH OF PRE BORED SLICE
            A = 0.5 * MyW.S
            ' A and L are equal, so the band is symmetric; MyW.S = 2 gives Y1 = MyW.Y - 1 and Y2 =
            ' MyW.Y + 1.
            L = A
            Y1 = MyW.Y - A
            Y2 = MyW.Y + L
            'Extra Surcharge Load Due to Footing on Top of Wall
            'FT.P has been adjusted for One MyN only as it is now
            Lf = FT.Bx * Math.Sin(FT.THETA * Math.PI / 180) + FT.By * Math.Cos(FT.THETA * Math.PI / 180)
            Y1 = MyW.Y - A
            Y2 = MyW.Y + L
            ' The footing extent along y is centred on FT.y with length Lf.
            L1 = FT.y - Lf * 0.5
            L2 = FT.y + Lf * 0.5
            ' Each end is clamped into the range Y1 to Y2. For the band -1 to 1, FT.y = 0.8 and Lf
            ' = 1 give L1 = 0.3 and L2 = 1.3, clamped to 1, so Q = 0.7 and Qline = 0.7·FT.P.
            If L1 < Y1 Then
                L1 = Y1
            ElseIf L1 >= Y1 And L1 <= Y2 Then
                L1 = L1
            Else
                L1 = Y2

            End If
            If L2 < Y1 Then
                L2 = Y1
            ElseIf L2 >= Y1 And L2 <= Y2 Then
                L2 = L2
            Else
                L2 = Y2

            End If
            'L1 And L2 now are equal to or between its limits
            Q = L2 - L1
            ' No overlap, for example both ends clamped to the same bound, means no load. A zero
            ' Lf also makes L1 equal L2, so the routine exits before the division below.
            If Q = 0 Then Exit Sub
            Qline = FT.P(MyN) * Q / Lf
            'Qline is now converted as a line load at TOW

            NS = FT.IsActive.GetUpperBound(0)
            ' The arrays are sized by the footing's stage count. Only stage MyN is set active and
            ' loaded; the other stages stay False and zero.
            ReDim Preserve newload.Z(NS), newload.Pz(NS), newload.Px(NS), newload.Z(NS), newload.IsActive(NS)
            newload.IsActive(MyN) = True
            newload.Z(MyN) = FT.z(MyN)
            newload.Pz(MyN) = Qline
            newload.X = FT.x
            Call Calc_RT_MlineLoad(MyN, newload, R, MyW, ST, Xc, Yc, Mdr, Mres, FXdr, FXres, DR_Side, FZdown, FZup, LFP)
            Mres = Mres

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Checks heel and then toe capacity for stage MyN. Each part becomes a rectangular slab of
    ''' width altValue with top and bottom steel from R's REB arrays. The CaverConcrete check runs
    ''' with that part's moment and shear, and its McapXbot and VcapX are stored in R. The
    ''' capacities are reset to zero first, so a part that is not used reports zero. There is no
    ''' exception handling here.
    ''' </summary>
    Public Sub Calc_RT_Wall_HeelToeCap(ByRef MyN As Integer,
                                      ByRef R As RT_Wall,
                                       ByRef MyW As Wall,
                                       ByRef FS As Double,
                                       ByRef DR_Side As Integer,
                                       ByRef MyU As Integer,
                                       ByVal OptionIncludeAxial As Boolean,
                                       ByRef CC As ConcreteCode,
                                       ByRef DS As DesignSection,
                                       ByRef DSindex As Integer)


        Dim SlabHeel As Slab
        Dim SlabToe As Slab

        Dim Ra As Double
        Dim Rd As Double
        Dim Rot As Double

        Dim Mu As Double
        Dim DF As Double
        Dim LF As Double
        Dim RF As Double
        Dim FPN As Double
        Dim uD As Double
        Dim bFirstHalf As Boolean

        Dim bP As Double
        Dim db As Double
        Dim jD As Double
        Dim hM As Double
        Dim jm As Double
        Dim fY As Double
        Dim jV As Double
        Dim jA As Double


        'TENSION RL
        'COMPRESSION RL
        Dim i As Double
        Dim Xz0 As Double
        Dim xm As Double

        Dim Fc_Cap As Double = CC.Fv
        Dim CAN As Integer
        Dim X1 As Double
        Dim Z1 As Double

        Dim Xheel As Double
        Dim Xftoe As Double
        Dim AL As Double
        Dim BL As Double
        Dim CON_LOAD() As BeamLoad
        Dim CCC() As Concrete_Check
        Dim CCtoe As Concrete_Check
        Dim XC As CaverConcrete
        Dim foldernam As String
        Dim k As Double
        Dim U As Integer
        Dim Kj As Integer
        Dim NRL As Integer
        Dim NRT As Integer
        Dim FinalName As String

        'FIRST HEEL
        Call SlabResetReinforcementLayers(SlabHeel, 0, 0)
        Call SlabResetReinforcementLayers(SlabToe, 0, 0)
        ' altValue is the slab width used for areas, steel per width and inertia. It is replaced
        ' by GeneralInfo.ConvLD when MyU is 2 or more.
        Dim altValue As Double = 12

        If MyU >= 2 Then
            altValue = GeneralInfo.ConvLD
        End If
        'RT WALL
        R.McapHeel(MyN) = 0
        R.VcapHeel(MyN) = 0

        ' When there is no heel, control jumps to the toe, leaving the heel capacities at zero.
        If R.UseHeel = False Then GoTo toe
        hM = R.Th * altValue
        Ra = 0
        Rd = 0

        Dim isPositiveMoment As Boolean
        ' The heel checks a negative moment when DR_Side > 0; the toe uses the opposite choice.
        If DR_Side > 0 Then
            isPositiveMoment = False
        Else
            isPositiveMoment = True
        End If

        Dim J1 As Double
        Dim j2 As Double
        Dim R1 As Double


        'tension
        J1 = 1
        ' REB index 1 feeds the top steel Ra and the last REB index feeds the bottom steel Rd.
        R1 = R.REB.GetUpperBound(0)

        'compression REB_Ast
        DF = R.REB_C(J1)
        db = R.REB_S(J1)
        bP = R.REB_N(J1)

        ' Steel per slab width is Ast·altValue/spacing; Ast = 0.5, altValue = 12 and spacing 6
        ' give 1.0. An unused layer leaves 0.
        If R.REB_Use(J1) = True Then Ra = R.REB_Ast(J1) * altValue / db

        'compression
        LF = R.REB_C(R1)
        jD = R.REB_S(R1)
        RF = R.REB_N(R1)

        'tension
        If R.REB_Use(R1) = True Then Rd = R.REB_Ast(R1) * altValue / jD

        'First Layer of slabs
        SlabHeel.A = altValue * hM
        SlabHeel.AsBot(0) = Rd
        SlabHeel.AsTop(0) = Ra
        SlabHeel.Bf = altValue
        SlabHeel.Bw = altValue
        SlabHeel.Cbot(0) = LF
        SlabHeel.Ctop(0) = DF
        SlabHeel.D = hM
        SlabHeel.E = MyW.Diaphragm(0).E
        SlabHeel.Fc = MyW.Diaphragm(0).Fc
        SlabHeel.Fy = MyW.Diaphragm(0).Fy
        SlabHeel.IsCustom = False
        SlabHeel.IsRect = True
        SlabHeel.IsSpiral = False
        SlabHeel.IsTbeam = False
        ' Rectangle inertias are b·h³/12 and b³·h/12. altValue = 12 with hM = 24 gives Ixx =
        ' 13824.
        SlabHeel.Ixx = 1 / 12 * (altValue * hM ^ 3)
        SlabHeel.Iyy = 1 / 12 * (altValue ^ 3 * hM)
        SlabHeel.NRbot(0) = 2
        SlabHeel.NRtop(0) = 2


        ' The steel area is split into two equal bars, and each bar's diameter comes from its
        ' circle area. Rd = 1.0 gives 0.5 per bar and D = sqrt(2/π) ≈ 0.80.
        SlabHeel.RBot(0).Ast = Rd / SlabHeel.NRbot(0)
        SlabHeel.RBot(0).D = Math.Sqrt(4 * SlabHeel.RBot(0).Ast / Math.PI)
        SlabHeel.RTop(0).Ast = Ra / SlabHeel.NRtop(0)
        SlabHeel.RTop(0).D = Math.Sqrt(4 * SlabHeel.RTop(0).Ast / Math.PI)

        SlabHeel.Tf = altValue
        SlabHeel.Tw = altValue


        'CALC OF MCAPHEEL
        ReDim CON_LOAD(0)

        ReDim CCC(0)
        XC = New CaverConcrete
        ' Appending to a string that is still Nothing yields just the relative folder. The
        ' configured temporary directory replaces it when WriteTemporaryFilesInMyDocuments is set.
        foldernam &= "cavr\tempfiles\"
        If WriteTemporaryFilesInMyDocuments = True Then foldernam = CaverTempFilesDirectory

        ' File names are unique per design section, stage and part; DSindex 3 and MyN 2 give
        ' "3RH2" here and "3RT2" for the toe.
        FinalName = DSindex & "RH" & MyN
        CON_LOAD(0).Mx = R.Mheel(MyN)
        CON_LOAD(0).Vx = R.Vheel(MyN)
        Call XC.GenerateFiles_OneSlabGeneral(SlabHeel, False, True, CON_LOAD, CCtoe, CCC, DS.ExamineHighSeismicReinfRequire,
                                            DS.Stages(MyN).UseLongTermConditions,
                                         FS, DS.Crack_AllowWidth_LongTerm, DS.Crack_AllowWidth_ShortTerm,
                                         Concrete, RebarSteel, CC, DS.ProjectInfo, foldernam, FinalName)

        R.McapHeel(MyN) = CCtoe.McapXbot

        If CC.UseDeepShearCodes = True Then

            ' The deep-shear path computes concrete shear capacity at the FS-factored shear and
            ' divides by FS, putting VcapX back on the scale of Vx.
            CCtoe.VcapX = Vconc_Cap_Slab(SlabHeel, CON_LOAD(0).Vx * FS, DS.ProjectInfo) / FS

        End If

        R.VcapHeel(MyN) = CCtoe.VcapX

        Mu = MOD_Concrete.Mn_Conc_Rect(0, SlabHeel, isPositiveMoment, Codes(0), MyU)

toe:
        ' The heel path falls through to this label, so the toe capacities are reset whether or
        ' not the heel was checked.
        R.McapToe(MyN) = 0
        R.VcapToe(MyN) = 0
        'SECOND TOE
        If R.UseToe = False Then Exit Sub
        hM = R.Tt * altValue
        Ra = 0
        Rd = 0
        If DR_Side > 0 Then
            isPositiveMoment = True
        Else
            isPositiveMoment = False
        End If


        Dim yo As Double
        Dim xo As Double
        ' xo and yo are the toe corner at R.x(0) + R.B and R.y(0) + R.Tt. The search takes the
        ' first layer that touches xo at either end and lies flat at yo. If none matches, J1 keeps
        ' 1 from the heel step, or 0 when the heel was skipped, since Visual Basic initialises
        ' locals at entry.
        yo = R.y(0) + R.Tt
        xo = R.x(0) + R.B

        For i = 0 To R.RL.GetUpperBound(0)
            k = R.RL(i).xp.GetUpperBound(0)
            If R.RL(i).xp(0) = xo Or R.RL(i).xp(k) = xo Then
                If R.RL(i).yp(0) = yo And R.RL(i).yp(k) = yo Then
                    J1 = i
                    Exit For
                End If
            End If
        Next
        ' Top steel comes from REB index J1 and bottom steel from J1 + 2; a match at layer 4 uses
        ' 4 and 6.
        j2 = J1 + 2 ' THIS IS THE COMPRESION OF THE TANGENT LINE BELOW THE BLOCK RT-WALL TOE
        Ra = 0
        Rd = 0
        DF = R.REB_C(J1)
        db = R.REB_S(J1)
        bP = R.REB_N(J1)
        If R.REB_Use(J1) = True Then Ra = R.REB_Ast(J1) * altValue / db
        LF = R.REB_C(j2)
        jD = R.REB_S(j2)
        RF = R.REB_N(j2)
        If R.REB_Use(j2) = True Then Rd = R.REB_Ast(j2) * altValue / jD

        ' The toe reuses the SlabHeel structure and overwrites its section data, with thickness
        ' R.Tt.
        SlabHeel.A = altValue * hM
        SlabHeel.AsBot(0) = Rd
        SlabHeel.AsTop(0) = Ra
        SlabHeel.Bf = altValue
        SlabHeel.Bw = altValue
        SlabHeel.Cbot(0) = LF
        SlabHeel.Ctop(0) = DF
        SlabHeel.D = hM

        SlabHeel.E = MyW.Diaphragm(0).E
        SlabHeel.Fc = MyW.Diaphragm(0).Fc
        SlabHeel.Fy = MyW.Diaphragm(0).Fy
        SlabHeel.IsCustom = False
        SlabHeel.IsRect = True
        SlabHeel.IsSpiral = False
        SlabHeel.IsTbeam = False
        SlabHeel.Ixx = 1 / 12 * (altValue * hM ^ 3)
        SlabHeel.Iyy = 1 / 12 * (altValue ^ 3 * hM)
        SlabHeel.NRbot(0) = 2
        SlabHeel.NRtop(0) = 2


        SlabHeel.RBot(0).Ast = Rd / SlabHeel.NRbot(0)
        SlabHeel.RBot(0).D = Math.Sqrt(4 * SlabHeel.RBot(0).Ast / Math.PI)
        SlabHeel.RTop(0).Ast = Ra / SlabHeel.NRtop(0)
        SlabHeel.RTop(0).D = Math.Sqrt(4 * SlabHeel.RTop(0).Ast / Math.PI)
        SlabHeel.Tf = altValue
        SlabHeel.Tw = altValue

        ' CON_LOAD is still Nothing only when the heel was skipped, so the loads, results and
        ' checker are created here instead.
        If CON_LOAD Is Nothing Then
            ReDim CON_LOAD(0)
            ReDim CCC(0)
            XC = New CaverConcrete
            foldernam = "cavr\tempfiles\"
            If WriteTemporaryFilesInMyDocuments = True Then foldernam = CaverTempFilesDirectory
        End If

        CON_LOAD(0).Mx = R.Mtoe(MyN)
        CON_LOAD(0).Vx = R.Vtoe(MyN)
        CCtoe.Lx = 1
        CCtoe.Ly = 1
        CCC(0).Lx = 1
        ReDim CCC(0)
        FinalName = DSindex & "RT" & MyN
        Call XC.GenerateFiles_OneSlabGeneral(SlabHeel, False, True, CON_LOAD, CCtoe, CCC, DS.ExamineHighSeismicReinfRequire,
                                           DS.Stages(MyN).UseLongTermConditions, FS, DS.Crack_AllowWidth_LongTerm, DS.Crack_AllowWidth_ShortTerm,
                                         Concrete, RebarSteel, CC, DS.ProjectInfo, foldernam, FinalName)

        ' MCapToe and McapToe name the same member because Visual Basic identifiers are
        ' case-insensitive.
        R.MCapToe(MyN) = CCtoe.McapXbot

        If CC.UseDeepShearCodes = True Then
            CCtoe.VcapX = Vconc_Cap_Slab(SlabHeel, CON_LOAD(0).Vx * FS, DS.ProjectInfo) / FS
        End If

        R.VcapToe(MyN) = CCtoe.VcapX
    End Sub

    ''' <summary>
    ''' Fills S with one column per stage, taking the column count from R.Mres. Its rows hold the
    ''' stage name, safety factors, moments, forces, bearing factors, weights, heel results, key
    ''' resistance and support force. Values are rounded per kind and stored as strings. ST must
    ''' have at least as many stages as R.Mres; otherwise the caught exception leaves S partly
    ''' filled.
    ''' </summary>
    Public Sub GenerateSummaryTable_RT_Wall(ByRef R As RT_Wall, ByRef S(,) As String, ByRef ST() As Stage, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Try

            ' Upper bounds are inclusive, so 31 means 32 rows; three stages give a 32 by 3 table.
            S = New String(31, R.Mres.GetUpperBound(0)) {}
            For i = 0 To R.Mres.GetUpperBound(0)
                S(0, i) = ST(i).Name
                ' Safety factors and bearing factors are rounded to 3 places, while moments use
                ' MyI.RoundM and forces use MyI.RoundF.
                S(1, i) = Math.Round(ST(i).ToeFSrot, 3)
                S(2, i) = Math.Round(ST(i).ToeFSpas, 3)
                S(3, i) = Math.Round(ST(i).FS_Bearing, 3)
                S(4, i) = Math.Round(R.Mres(i), MyI.RoundM)
                S(5, i) = Math.Round(R.Mdr(i), MyI.RoundM)
                ' The resisting horizontal force shown includes the base shear, which also gets
                ' its own row 27.
                S(6, i) = Math.Round(R.FXres(i) +
                                     R.BaseShear(i), MyI.RoundF)
                S(7, i) = Math.Round(R.FXdr(i), MyI.RoundF)

                S(8, i) = Math.Round(R.Nrbase(i), MyI.RoundF)
                S(9, i) = Math.Round(R.Qmax(i), MyI.RoundF)
                S(10, i) = Math.Round(R.QbaseMax(i), MyI.RoundF)
                S(11, i) = Math.Round(R.Nrbase_FU(i), MyI.RoundF) 'failure due to uplift
                S(12, i) = Math.Round(R.Qmax_FU(i), MyI.RoundF)
                S(13, i) = Math.Round(R.Nc(i), 3)
                S(14, i) = Math.Round(R.Nq(i), 3)
                S(15, i) = Math.Round(R.Ng(i), 3)
                S(16, i) = Math.Round(R.Fcs(i), 3)
                S(17, i) = Math.Round(R.Fqs(i), 3)
                S(18, i) = Math.Round(R.Fgs(i), 3)
                S(19, i) = Math.Round(R.Fcd(i), 3)
                S(20, i) = Math.Round(R.Fqd(i), 3)
                S(21, i) = Math.Round(R.Fgd(i), 3)
                S(22, i) = Math.Round(R.Fci(i), 3)
                S(23, i) = Math.Round(R.Fqi(i), 3)
                S(24, i) = Math.Round(R.Fgi(i), 3)
                ' The wall weight is not stage-indexed, so every column repeats it.
                S(25, i) = Math.Round(R.Wwall, MyI.RoundF)
                S(26, i) = Math.Round(R.Wsoil(i), MyI.RoundF)
                S(27, i) = Math.Round(R.BaseShear(i), MyI.RoundF)
                ' The heel rows read N/A when the wall has no heel, and row 30 reads N/A without a
                ' key.
                If R.UseHeel = True Then
                    S(28, i) = Math.Round(R.Mheel(i), MyI.RoundM)
                    S(29, i) = Math.Round(R.Vheel(i), MyI.RoundF)
                Else
                    S(28, i) = "N/A"
                    S(29, i) = "N/A"
                End If
                If R.UseKey = True Then
                    S(30, i) = Math.Round(R.FXres_Key(i), MyI.RoundF)
                Else
                    S(30, i) = "N/A"

                End If
                S(31, i) = Math.Round(R.FXres_SUP(i), MyI.RoundF)
            Next

        Catch ex As Exception

        End Try
    End Sub

End Module
