' Works out the horizontal and vertical forces, and their moments about a reference point (Xc,
' Yc), that act on a retaining-wall section of type RT_Wall. Each share of soil, water and applied
' load is sorted into a driving or a resisting total for overturning and sliding checks.
' Calc_RT_Wall_M_F_Over walks the pressure samples stored on the wall's layer polylines in R.RL.
' Calc_RT_Wall_M_F_OverSupports adds the supports tied to the same wall, scaled by section
' spacing. Drive_ReCALC_WallFriction_With_Bwall_RT_Wal rescales, in place, the earth-pressure
' values held on the wall's spring records by the ratio of an inclined-wall, wall-friction
' coefficient to the Rankine active one. DR_Side picks which direction counts as driving, and MyN
' picks the stage column of every per-stage array.
Imports System.Drawing
Imports DevExpress.XtraPrinting.Native.WinForms
Imports DevExpress.XtraCharts
Imports DevExpress.Utils.Frames
Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic
Imports System.windows
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraEditors
Imports System.Math
Imports System.Runtime
Imports ICSharpCode.SharpZipLib.Zip
Imports DevExpress.XtraBars.Alerter
Imports DevExpress.Utils.Drawing

Partial Module MOD_RT_WALL
#Region "   FUNCTIONS BASED ON M, F FROM SOIL, WATER, LOADS"
    ''' <summary>
    ''' Rescales R and Sa of the wall spring records for stage MyN by KAx / KA, where KA is the
    ''' Rankine active coefficient and KAx the inclined-wall coefficient with wall friction deltaA
    ''' and back angle Bw in radians. DR_Side = -1 updates the left springs SpLI and SpLJ, DR_Side =
    ''' 1 updates the right springs SpRI and SpRJ, and any other value changes nothing. R values,
    ''' and the Sa of SpLJ, SpRI and SpRJ, are scaled from their current value, so a second call on
    ''' the same stage compounds the scaling.
    ''' </summary>
    Sub Drive_ReCALC_WallFriction_With_Bwall_RT_Wal(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef R As RT_Wall,
                                                ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode,
                                                ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim i As Integer, j As Integer, uw As Integer
        Dim KA As Double, KAx As Double, Rprev As Double, Saprev As Double, deltaA As Double, phi As Double
        Dim Bw As Double
        ' Highest point index already handled. Starting at -1 lets index 0 pass the i > nJdone
        ' test on the first layer. Later layers that reach an index already seen leave SpLI.R and
        ' SpLJ untouched.
        Dim nJdone As Integer = -1
        'Modify soil arrays -> need to account for the interaction between wall soil layers and horizontal layers
        If DR_Side = -1 Then 'soils on left of wall have F  FIND new KAV
            Dim ZSoil As Soil
            ' Point i of every layer j is tied to spring index i and back angle MyW.BL(i), so each
            ' layer must have no more points than those arrays hold.
            For j = 0 To R.RL.GetUpperBound(0)
                For i = 0 To R.RL(j).xp.GetUpperBound(0)
                    Bw = MyW.BL(i)
                    ' Only points with a positive sve value for this stage are rescaled. The soil
                    ' lookup serves just to require a positive FR at that point, while the
                    ' friction angle itself comes from the spring.
                    If R.RL(j).sve(i, MyN) > 0 Then
                        ZSoil = SoilAt_XYZ(MyN, R.RL(j).xp(i), R.RL(j).yp(i), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
                        If ZSoil.FR > 0 Then
                            phi = MyW.SpLI(i).Fr(MyN)
                            Rprev = MyW.SpLI(i).R(MyN)
                            ' The new SpLI.Sa is built from the layer's sxi sample at this point
                            ' rather than from the spring's current Sa, so this value does not
                            ' compound on repeated calls.
                            Saprev = R.RL(j).sxi(i, MyN)
                            ' Wall friction deltaA is in radians. It is 0 for type 0 and 0 without
                            ' UseWallFRA. Type 1 takes DFRP percent of phi; phi is used as radians
                            ' by Sin below, so DFRP = 50 with phi = 0.5236 gives 0.2618. Type 2
                            ' converts DFR from degrees.
                            If MyST.UseWallFRA Then
                                If MyW.DFrictionType = 0 Then 'special
                                    deltaA = 0
                                ElseIf MyW.DFrictionType = 1 Then 'percentage
                                    deltaA = MyW.DFRP * phi / 100.0#
                                ElseIf MyW.DFrictionType = 2 Then 'specified direct input
                                    deltaA = MyW.DFR * PI / 180.0#
                                End If
                            Else
                                deltaA = 0.0#
                            End If
                            'calculate coefficients
                            KA = (1 - Sin(phi)) / (1 + Sin(phi))
                            ' KA, the Rankine active coefficient, is the divisor of the ratio; for
                            ' phi = 30 degrees it is (1 - 0.5) / (1 + 0.5) = 1/3.
                            KAx = (Cos(phi) ^ 2) / (Cos(deltaA) * (1 + Sqrt(Sin(deltaA + phi) * Sin(phi) / Cos(deltaA))) ^ 2)
                            'reduce KA to incline
                            KAx = (Sin(Bw + phi) ^ 2) / ((Sin(Bw) ^ 2) * Sin(Bw - deltaA) * (1 + Sqrt(Sin(phi + deltaA) * Sin(phi) / (Sin(Bw - deltaA) * Sin(Bw)))) ^ 2)
                            ' Worked case phi = 30 degrees, deltaA = 0, Bw = 90 degrees: the
                            ' inclined formula gives 0.75 / 2.25 = 1/3 and Sin(90) = 1, so KAx /
                            ' KA = 1 and values are unchanged. With deltaA = 20 degrees, KAx =
                            ' 0.2973 * Sin(70) = 0.2794 and the ratio is about 0.838. The formula
                            ' needs Sin(Bw) and Sin(Bw - deltaA) non-zero.
                            KAx *= Sin(Bw - deltaA)
                            ' SpLI.R is scaled only the first time index i is reached across
                            ' layers (see nJdone). SpLI.Sa is overwritten from each qualifying
                            ' layer in turn, so the last layer with a qualifying point i decides
                            ' it.
                            If i > nJdone Then MyW.SpLI(i).R(MyN) = Rprev * KAx / KA
                            MyW.SpLI(i).Sa(MyN) = Saprev * KAx / KA
                        End If
                    End If
                    'left
                    If i > nJdone AndAlso MyW.SpLJ(i).IsActive(MyN) Then
                        ' The SpLJ spring at the same index gets the same coefficient ratio, but
                        ' only when it is active for this stage and has a positive friction angle;
                        ' its Sa is scaled from the spring's own value.
                        If MyW.SpLJ(i).Fr(MyN) > 0 Then
                            phi = MyW.SpLJ(i).Fr(MyN)
                            Rprev = MyW.SpLJ(i).R(MyN)
                            Saprev = MyW.SpLJ(i).Sa(MyN)
                            If MyST.UseWallFRA Then
                                If MyW.DFrictionType = 0 Then 'special
                                    deltaA = 0
                                ElseIf MyW.DFrictionType = 1 Then 'percentage
                                    deltaA = MyW.DFRP * phi / 100.0#
                                ElseIf MyW.DFrictionType = 2 Then 'specified direct input
                                    deltaA = MyW.DFR * PI / 180.0#
                                End If
                            Else
                                deltaA = 0.0#
                            End If
                            'calculate coefficients
                            KA = (1 - Sin(phi)) / (1 + Sin(phi))
                            KAx = (Cos(phi) ^ 2) / (Cos(deltaA) * (1 + Sqrt(Sin(deltaA + phi) * Sin(phi) / Cos(deltaA))) ^ 2)
                            'reduce KA to incline
                            KAx = (Sin(Bw + phi) ^ 2) / ((Sin(Bw) ^ 2) * Sin(Bw - deltaA) * (1 + Sqrt(Sin(phi + deltaA) * Sin(phi) / (Sin(Bw - deltaA) * Sin(Bw)))) ^ 2)
                            KAx *= Sin(Bw - deltaA)
                            MyW.SpLJ(i).R(MyN) = Rprev * KAx / KA
                            MyW.SpLJ(i).Sa(MyN) = Saprev * KAx / KA
                        End If
                    End If
                    ' Recording the index after both springs are handled is what stops a later
                    ' layer reaching the same index from scaling SpLJ and SpLI.R a second time.
                    nJdone = Max(nJdone, i)
                Next i
            Next j
        End If 'side=-1
        ' The right side walks spring indices 0 to MyW.Nd directly, with no layer loop and no
        ' once-only guard, using the right back angle BR(i).
        If DR_Side = 1 Then  'FIND new KAV 
            For i = 0 To MyW.Nd
                Bw = MyW.BR(i) 'overrides incline w/ actual x-section angle
                'right
                If MyW.SpRI(i).IsActive(MyN) Then
                    ' Same coefficient ratio as the left side, applied to the active SpRI spring
                    ' when its friction angle is positive; both its R and Sa are scaled from their
                    ' current values.
                    If MyW.SpRI(i).Fr(MyN) > 0 Then
                        phi = MyW.SpRI(i).Fr(MyN)
                        Rprev = MyW.SpRI(i).R(MyN)
                        Saprev = MyW.SpRI(i).Sa(MyN)
                        If MyST.UseWallFRA Then
                            If MyW.DFrictionType = 0 Then 'special
                                deltaA = 0
                            ElseIf MyW.DFrictionType = 1 Then 'percentage
                                deltaA = MyW.DFRP * phi / 100.0#
                            ElseIf MyW.DFrictionType = 2 Then 'specified direct input
                                deltaA = MyW.DFR * PI / 180.0#
                            End If
                        Else
                            deltaA = 0.0#
                        End If
                        'calculate coefficients
                        KA = (1 - Sin(phi)) / (1 + Sin(phi))
                        KAx = (Cos(phi) ^ 2) / (Cos(deltaA) * (1 + Sqrt(Sin(deltaA + phi) * Sin(phi) / Cos(deltaA))) ^ 2)
                        'reduce KA to incline
                        KAx = (Sin(Bw + phi) ^ 2) / ((Sin(Bw) ^ 2) * Sin(Bw - deltaA) * (1 + Sqrt(Sin(phi + deltaA) * Sin(phi) / (Sin(Bw - deltaA) * Sin(Bw)))) ^ 2)
                        KAx *= Sin(Bw - deltaA)
                        MyW.SpRI(i).R(MyN) = Rprev * KAx / KA
                        MyW.SpRI(i).Sa(MyN) = Saprev * KAx / KA
                    End If
                End If
                'right
                If MyW.SpRJ(i).IsActive(MyN) Then
                    ' The SpRJ spring at the same index is handled on its own, so an index can
                    ' have both, one or neither right spring rescaled.
                    If MyW.SpRJ(i).Fr(MyN) > 0 Then
                        phi = MyW.SpRJ(i).Fr(MyN)
                        Rprev = MyW.SpRJ(i).R(MyN)
                        Saprev = MyW.SpRJ(i).Sa(MyN)
                        If MyST.UseWallFRA Then
                            If MyW.DFrictionType = 0 Then 'special
                                deltaA = 0
                            ElseIf MyW.DFrictionType = 1 Then 'percentage
                                deltaA = MyW.DFRP * phi / 100.0#
                            ElseIf MyW.DFrictionType = 2 Then 'specified direct input
                                deltaA = MyW.DFR * PI / 180.0#
                            End If
                        Else
                            deltaA = 0.0#
                        End If
                        'calculate coefficients
                        KA = (1 - Sin(phi)) / (1 + Sin(phi))
                        KAx = (Cos(phi) ^ 2) / (Cos(deltaA) * (1 + Sqrt(Sin(deltaA + phi) * Sin(phi) / Cos(deltaA))) ^ 2)
                        'reduce KA to incline
                        KAx = (Sin(Bw + phi) ^ 2) / ((Sin(Bw) ^ 2) * Sin(Bw - deltaA) * (1 + Sqrt(Sin(phi + deltaA) * Sin(phi) / (Sin(Bw - deltaA) * Sin(Bw)))) ^ 2)
                        KAx *= Sin(Bw - deltaA)
                        MyW.SpRJ(i).R(MyN) = Rprev * KAx / KA
                        MyW.SpRJ(i).Sa(MyN) = Saprev * KAx / KA
                    End If
                End If
            Next i
        End If 'side=1
    End Sub
    ''' <summary>
    ''' Returns the wall's vertical self-weight stress at abscissa X: the height of the closed wall
    ''' outline (R.x, R.y) cut by a vertical line at X, times unit weight gWall.
    ''' </summary>
    Function Calc_RT_Wall_WeightStress_AtX(ByRef R As RT_Wall, ByRef gWall As Double, ByRef X As Double) As Double
        Dim yTop As Double, yBot As Double, t1 As Boolean
        'used in L-PILE calculations
        Calc_RT_Wall_WeightStress_AtX = 0
        Try
            ' Any exception from the intersection search leaves t1 False, so the result stays 0,
            ' as it also does when X misses the outline.
            t1 = Inter_ClosedPath_X(R.x, R.y, yTop, yBot, X)
        Catch ex As Exception
        End Try
        ' For example yTop = 5, yBot = 2 and gWall = 24 give (5 - 2) * 24 = 72.
        If t1 = True Then Calc_RT_Wall_WeightStress_AtX = (yTop - yBot) * (gWall)
    End Function
    Sub Place_RT_WallVstress_OnGrid(ByRef MyN As Integer, ByRef DS As DesignSection)
    End Sub
    ''' <summary>
    ''' Finds the horizontal extent of the wall outline and walks the line loads active in stage
    ''' MyN, separating surface loads that fall within that extent from the others.
    ''' </summary>
    Sub Calc_RT_Wall_LineLoads_MresMdr_FresFdr(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef L() As LineLoad, ByRef DR_Side As Integer, ByRef ST As Stage, ByRef Xc As Double, ByRef Yc As Double)
        'determine if load falls horizontally over wall
        'if across cantilever then add M and F to res
        'if over key, add M and F to dr
        Dim i As Integer, j As Integer, nn As Integer, k As Integer
        Dim x2 As Double, x1 As Double, xc2 As Double, xc1 As Double 'stage ends
        Dim y1 As Double, y2 As Double 'stage top/bot
        Try
            'figure out wall profile ends
            k = R.x.GetUpperBound(0)
            ' x1 and x2 start at the first vertex and widen to the minimum and maximum of all R.x,
            ' so a one-point outline gives x1 = x2.
            x1 = R.x(0)
            x2 = R.x(0)
            'GEt overall limits of wall profile
            For i = 1 To k
                x1 = Min(x1, R.x(i))
                x2 = Max(x2, R.x(i))
            Next i
            nn = L.GetUpperBound(0)
            For i = 0 To nn
                ' A surface load counts as over the wall when its X lies within x1..x2 inclusive,
                ' so a load exactly at an outline end qualifies.
                If L(i).IsActive(MyN) = True Then
                    If L(i).IsSurface = True Then
                        'wall load
                        If L(i).X >= x1 And L(i).X <= x2 Then
                            'load falls on wall as surcharge
                            'see if it extends past the key
                        End If
                    Else
                        'on key?
                    End If
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sums forces and moments about (Xc, Yc) from the stage-MyN pressure samples on the wall's
    ''' layer polylines R.RL. It returns grand totals (Mdr, Mres, FXdr, FXres, Nres) and their split
    ''' by soil, water and loads. Vertical forces use lever Xc - x and horizontal forces use lever y
    ''' - Yc. Each output is overwritten rather than added to, because all accumulators are fresh
    ''' locals that start at 0.
    ''' </summary>
    Sub Calc_RT_Wall_M_F_Over(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef ST As Stage, ByRef DR_Side As Integer, ByRef Mdr As Double, ByRef Mres As Double, ByRef FXdr As Double, ByRef FXres As Double,
                          ByRef Nres As Double, ByRef Xres As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef MyW As Wall, ByRef Nres_Soil As Double, ByRef Nres_Water As Double, ByRef Nres_Loads As Double, ByRef Ndr_Loads As Double,
                          ByRef Mres_SoilY As Double, ByRef Mres_WaterY As Double, ByRef Mres_LoadsY As Double, ByRef Mdrive_loadsY As Double,
                          ByRef Mres_SoilX As Double, ByRef Mres_WaterX As Double, ByRef Mres_LoadsX As Double, ByRef Mdrive_loadsX As Double, ByRef Mdr_WaterX As Double,
                          ByRef FXres_SoilX As Double, ByRef FXdrive_SoilX As Double, ByRef FXres_Water As Double, ByRef FXdrive_Water As Double, ByRef FXres_Loads As Double, ByRef FXdrive_Loads As Double,
                                ByRef FYwater_UP As Double, ByRef FY_soilXY As Double, ByRef Mres_SoilXY As Double, ByRef Mdr_SoilX As Double)
        Dim Fx_dr As Double, Fx_res As Double, N_res As Double, Ndr As Double, FY_soil As Double, FY_Load As Double, FXP As Double, FYP As Double, Dsoil_y As Double
        Dim FY_water As Double, Fxx As Double, Fx As Double, M_res As Double, M As Double
        Dim i As Integer, Jcalc As Integer, j As Integer, nseg As Integer
        Dim Plength As Double, Xcen As Double, Ymid As Double, k1 As Double, k2 As Double, DL As Double
        Dim N_soil As Double, N_water As Double, M_SoilY_r As Double, M_WaterY_r As Double, DsoilPY As Double, Dsoil_Ry As Double
        Dim Fxem_SoilX As Double, Fact_SoilX As Double, Mact_SoilX As Double, Mo_soilX As Double
        Dim FY_load_Up As Double, FY_load_Dn As Double, M_LoadsY_r As Double, M_LoadsY_d As Double
        Dim FaLoads_X As Double, Dls_x As Double, Ma_LoadsX As Double, Mo_LoadsX As Double
        Dim FY_water_up As Double, M_WaterY_up As Double, Fxd_Water As Double, FxR_Water As Double, Mxd_Water As Double, MxR_Water As Double
        ' Outputs are assigned only after both loops finish, so an exception anywhere leaves every
        ' ByRef output as the caller passed it.
        Try
            'there are horizontal components of all horz segments
            'there are vert components of all nonvertical, non-surface segments
            'SO we can ignore (1) water from the side (2) vertical wall segments (3) any drive in the "key" since it affects the bearing capacity
            nseg = R.RL.GetUpperBound(0)
            For j = 0 To nseg
                ' Layers not flagged IsAtBot or IsKey (flags read from element 0) contribute soil,
                ' water and loads. Key and bottom layers take only water, handled in the Else
                ' branch.
                If R.RL(j).IsAtBot(0) = False And R.RL(j).IsKey(0) = False Then
                    'NOT in the key
                    Jcalc = R.RL(j).xp.GetUpperBound(0)
                    ' DL is the chord from the layer's first point to its last; a layer whose ends
                    ' coincide is skipped entirely, even if its inner points differ.
                    DL = Sqrt(((R.RL(j).xp(Jcalc) - R.RL(j).xp(0)) ^ 2) + ((R.RL(j).yp(Jcalc) - R.RL(j).yp(0)) ^ 2))
                    If Not DL = 0 Then
                        For i = 0 To Jcalc - 1
                            ' Fx holds the horizontal projection and Fxx the vertical projection
                            ' of sub-segment i. Vertical pressures multiply Fx and horizontal
                            ' pressures multiply Fxx, so a vertical piece adds no vertical force
                            ' and a flat piece adds no horizontal force.
                            Fx = Abs(R.RL(j).xp(i + 1) - R.RL(j).xp(i))
                            Fxx = Abs(R.RL(j).yp(i + 1) - R.RL(j).yp(i))
                            Plength = 0.5 * (R.RL(j).xp(i + 1) + R.RL(j).xp(i))
                            Xcen = Plength
                            Ymid = 0.5 * (R.RL(j).yp(i + 1) + R.RL(j).yp(i))
                            'VERT - SOIL
                            FY_soil = 0.5 * (R.RL(j).sy(i, MyN) + R.RL(j).sy(i + 1, MyN)) * Fx
                            ' Vertical soil uses the trapezoid rule: end stresses 10 and 20 over a
                            ' width of 2 give 0.5 * (10 + 20) * 2 = 30, acting at the mid x
                            ' Plength with lever Xc - Plength.
                            N_res += FY_soil
                            M_res += FY_soil * (Xc - Plength)
                            N_soil += FY_soil
                            ' The soil-only moment uses the absolute lever, unlike M_res just
                            ' above and the water and load moments. The soil split can therefore
                            ' differ from its share of M_res wherever Plength > Xc.
                            M_SoilY_r += FY_soil * Abs(Xc - Plength)
                            'VERT - WATER
                            FY_water = 0.5 * (R.RL(j).up(i, MyN) + R.RL(j).up(i + 1, MyN)) * Fx
                            N_res += FY_water
                            M_res += FY_water * (Xc - Plength)
                            N_water += FY_water
                            M_WaterY_r += FY_water * (Xc - Plength)
                            'VERT - LOADS
                            FY_Load = 0.5 * (R.RL(j).qy(i, MyN) + R.RL(j).qy(i + 1, MyN)) * Fx
                            ' Vertical load pressure is sorted by sign. A positive qy resultant
                            ' adds to the resisting normal force and moment. A negative one is
                            ' flipped positive and added to the driving totals Ndr and M.
                            If FY_Load > 0 Then
                                N_res += FY_Load
                                M_res += FY_Load * (Xc - Plength)
                                FY_load_Up += FY_Load
                                M_LoadsY_r += FY_Load * (Xc - Plength)
                            Else
                                Ndr += -FY_Load
                                M += -FY_Load * (Xc - Plength)
                                FY_load_Dn += -FY_Load
                                M_LoadsY_d += -FY_Load * (Xc - Plength)
                            End If
                            'HORZ - SOIL
                            If ST.UseWallFRA = True Then
                                'adjust fric
                                If MyW.DFrictionType = 0 Then '=special
                                    ' k1 is the wall friction angle in radians used to tilt the
                                    ' driving soil thrust. It stays 0 unless UseWallFRA is set
                                    ' with type 1 (DFRP percent of the layer's fri in degrees) or
                                    ' type 2 (DFR in degrees).
                                    k1 = 0
                                    k2 = 0
                                ElseIf MyW.DFrictionType = 1 Then '=percentage
                                    k1 = R.RL(j).fri(i) * MyW.DFRP / 100.0# * PI / 180
                                    k2 = R.RL(j).frj(i + 1) * MyW.DFRP / 100.0# * PI / 180
                                ElseIf MyW.DFrictionType = 2 Then '=specified direct input
                                    k1 = MyW.DFR * PI / 180
                                End If
                            End If
                            ' Horizontal soil thrust averages sxi at the start point and sxj at
                            ' the end point over the vertical projection Fxx.
                            FXP = 0.5 * (R.RL(j).sxi(i, MyN) + R.RL(j).sxj(i + 1, MyN)) * Fxx
                            ' For sloping pieces on a layer facing either way, Xcen moves from the
                            ' mid x to xp(i) plus the offset Mod_Math.TrapezoidRight_Center
                            ' returns for the width and the two end stresses. Otherwise Xcen stays
                            ' the mid x set above.
                            If Not (R.RL(j).xp(i) = R.RL(j).xp(i + 1)) Then
                                If R.RL(j).xDir(i) = -1 Or R.RL(j).xDir(i) = 1 Then
                                    'linear soils, xdirs 1, -1
                                    Xcen = R.RL(j).xp(i) + Mod_Math.TrapezoidRight_Center(R.RL(j).xp(i + 1) - R.RL(j).xp(i), R.RL(j).sxi(i, MyN), R.RL(j).sxj(i + 1, MyN))
                                End If
                            End If
                            ' DR_Side <= 0 treats pieces with xDir = 1 as driving and all others
                            ' as resisting; DR_Side > 0 treats xDir = -1 as driving. The same
                            ' split is repeated for water and loads below.
                            If DR_Side <= 0 Then
                                If R.RL(j).xDir(i) = 1 Then
                                    ' With UseDriveAtBackEdge set, driving pieces on these layers
                                    ' are left out of every total here, while resisting pieces
                                    ' still count.
                                    If Not R.UseDriveAtBackEdge Then
                                        Fx_dr = Fx_dr + FXP
                                        M = M + FXP * (Ymid - Yc)
                                        Fxem_SoilX = Fxem_SoilX + FXP
                                        Mo_soilX = Mo_soilX + FXP * (Ymid - Yc)
                                        ' The driving thrust also gets a vertical component FXP *
                                        ' Tan(k1 + PI / 2 - an(i)). It is added to the normal
                                        ' force and, with an absolute lever from Xc to Xcen, to
                                        ' the resisting moment. With k1 = 0 and an(i) = PI / 2 the
                                        ' tangent is 0; with k1 = 20 degrees, a thrust of 10 adds
                                        ' 3.64.
                                        Dsoil_y = FXP * System.Math.Tan(k1 + PI / 2 - R.RL(j).an(i))
                                        DsoilPY = DsoilPY + Dsoil_y
                                        Dsoil_Ry = Dsoil_Ry + Dsoil_y * System.Math.Abs(Xc - Xcen)
                                    End If
                                Else
                                    Fx_res = Fx_res + FXP
                                    M_res = M_res + FXP * (Ymid - Yc)
                                    Fact_SoilX = Fact_SoilX + FXP
                                    Mact_SoilX = Mact_SoilX + FXP * (Ymid - Yc)
                                End If
                            Else
                                If R.RL(j).xDir(i) = -1 Then
                                    If Not R.UseDriveAtBackEdge Then
                                        Fx_dr = Fx_dr + FXP
                                        M = M + FXP * (Ymid - Yc)
                                        Fxem_SoilX = Fxem_SoilX + FXP
                                        Mo_soilX = Mo_soilX + FXP * (Ymid - Yc)
                                        ' The cosine test skips the vertical component where the
                                        ' tangent is undefined.
                                        If Not System.Math.Cos(k1 + PI / 2 - R.RL(j).an(i)) = 0 Then
                                            DsoilPY = DsoilPY + FXP * System.Math.Tan(k1 + PI / 2 - R.RL(j).an(i))
                                            Dsoil_Ry = Dsoil_Ry + FXP * System.Math.Tan(k1 + PI / 2 - R.RL(j).an(i)) * System.Math.Abs(Xc - Xcen)
                                        End If
                                    End If
                                Else
                                    Fx_res = Fx_res + FXP
                                    M_res = M_res + FXP * (Ymid - Yc)
                                    Fact_SoilX = Fact_SoilX + FXP
                                    Mact_SoilX = Mact_SoilX + FXP * (Ymid - Yc)
                                End If

                            End If

                            'HORZ - WATER
                            FYP = 0.5 * (R.RL(j).up(i, MyN) + R.RL(j).up(i + 1, MyN)) * Fxx
                            ' Horizontal water pressure up over Fxx is split by the same side rule
                            ' and the same back-edge flag, feeding Fxd_Water and Mxd_Water or
                            ' FxR_Water and MxR_Water.
                            If DR_Side <= 0 Then
                                If R.RL(j).xDir(i) = 1 Then
                                    If Not R.UseDriveAtBackEdge Then
                                        Fx_dr = Fx_dr + FYP
                                        M = M + FYP * (Ymid - Yc)
                                        Fxd_Water = Fxd_Water + FYP
                                        Mxd_Water = Mxd_Water + FYP * (Ymid - Yc)
                                    End If
                                Else
                                    Fx_res = Fx_res + FYP
                                    M_res = M_res + FYP * (Ymid - Yc)
                                    FxR_Water = FxR_Water + FYP
                                    MxR_Water = MxR_Water + FYP * (Ymid - Yc)
                                End If
                            Else
                                If R.RL(j).xDir(i) = -1 Then
                                    If Not R.UseDriveAtBackEdge Then
                                        Fx_dr = Fx_dr + FYP
                                        M = M + FYP * (Ymid - Yc)
                                        Fxd_Water = Fxd_Water + FYP
                                        Mxd_Water = Mxd_Water + FYP * (Ymid - Yc)
                                    End If
                                Else
                                    Fx_res = Fx_res + FYP
                                    M_res = M_res + FYP * (Ymid - Yc)
                                    FxR_Water = FxR_Water + FYP
                                    MxR_Water = MxR_Water + FYP * (Ymid - Yc)
                                End If
                            End If
                            'HORZ - LOADS
                            FYP = 0.5 * (R.RL(j).qx(i, MyN) + R.RL(j).qx(i + 1, MyN)) * Fxx
                            ' Horizontal load pressure qx follows the same split into Dls_x and
                            ' Mo_LoadsX or FaLoads_X and Ma_LoadsX; no vertical component is
                            ' derived for horizontal water or loads.
                            If DR_Side <= 0 Then
                                If R.RL(j).xDir(i) = 1 Then
                                    If Not R.UseDriveAtBackEdge Then
                                        Fx_dr = Fx_dr + FYP
                                        M = M + FYP * (Ymid - Yc)
                                        Dls_x = Dls_x + FYP
                                        Mo_LoadsX = Mo_LoadsX + FYP * (Ymid - Yc)
                                    End If
                                Else
                                    Fx_res = Fx_res + FYP
                                    M_res = M_res + FYP * (Ymid - Yc)
                                    FaLoads_X = FaLoads_X + FYP
                                    Ma_LoadsX = Ma_LoadsX + FYP * (Ymid - Yc)
                                End If
                            Else
                                If R.RL(j).xDir(i) = -1 Then
                                    If Not R.UseDriveAtBackEdge Then
                                        Fx_dr = Fx_dr + FYP
                                        M = M + FYP * (Ymid - Yc)
                                        Dls_x = Dls_x + FYP
                                        Mo_LoadsX = Mo_LoadsX + FYP * (Ymid - Yc)
                                    End If
                                Else
                                    Fx_res = Fx_res + FYP
                                    M_res = M_res + FYP * (Ymid - Yc)
                                    FaLoads_X = FaLoads_X + FYP
                                    Ma_LoadsX = Ma_LoadsX + FYP * (Ymid - Yc)
                                End If
                            End If
                        Next i
                    End If
                Else 'key
                    'see if there are any drive surfaces since the given FORCE ACTS OVER THE BACK EDGE WHICH IS IN THE KEY.
                    Jcalc = R.RL(j).xp.GetUpperBound(0)
                    ' Key and bottom layers are walked without the DL check. Only water acts here,
                    ' and its vertical pressure counts as driving uplift (Ndr and M) rather than
                    ' as a resisting normal force.
                    For i = 0 To Jcalc - 1
                        Fx = Abs(R.RL(j).xp(i + 1) - R.RL(j).xp(i))
                        Fxx = Abs(R.RL(j).yp(i + 1) - R.RL(j).yp(i))
                        Plength = 0.5 * (R.RL(j).xp(i + 1) + R.RL(j).xp(i))
                        Ymid = 0.5 * (R.RL(j).yp(i + 1) + R.RL(j).yp(i))
                        'VERT - WATER
                        FY_water = 0.5 * (R.RL(j).up(i, MyN) + R.RL(j).up(i + 1, MyN)) * Fx
                        Ndr += FY_water
                        M += FY_water * (Xc - Plength)
                        FY_water_up = FY_water_up + FY_water
                        M_WaterY_up = M_WaterY_up + FY_water * (Xc - Plength)
                        'HORZ - WATER
                        If Fxx > 0 Then
                            ' Horizontal water on key pieces joins the driving or resisting force
                            ' totals by the same side rule. It ignores UseDriveAtBackEdge and adds
                            ' to no moment.
                            FYP = 0.5 * (R.RL(j).up(i, MyN) + R.RL(j).up(i + 1, MyN)) * Fxx
                            If DR_Side <= 0 Then
                                If R.RL(j).xDir(i) = 1 Then
                                    Fx_dr = Fx_dr + FYP
                                    Fxd_Water = Fxd_Water + FYP
                                Else
                                    Fx_res = Fx_res + FYP
                                    FxR_Water = FxR_Water + FYP
                                End If
                            Else
                                If R.RL(j).xDir(i) = -1 Then
                                    Fx_dr = Fx_dr + FYP
                                    Fxd_Water = Fxd_Water + FYP
                                Else
                                    Fx_res = Fx_res + FYP
                                    FxR_Water = FxR_Water + FYP
                                End If
                            End If
                        End If
                    Next i
                End If
            Next j
            ' The vertical component of the driving soil thrust is credited to the resisting side:
            ' its moment Dsoil_Ry joins Mres and its force DsoilPY joins Nres.
            Mres = M_res + Dsoil_Ry
            Mdr = M
            ' Net normal force equals resisting vertical soil, water and positive loads, minus
            ' driving loads and key uplift, plus the soil-thrust component; for example N_res 120,
            ' Ndr 15 and DsoilPY 5 give 110.
            Nres = N_res - Ndr + DsoilPY
            FXdr = Fx_dr
            FXres = Fx_res
            FXres_SoilX = Fact_SoilX
            FXdrive_SoilX = Fxem_SoilX
            FXres_Water = FxR_Water
            FXdrive_Water = Fxd_Water
            FXres_Loads = FaLoads_X
            FXdrive_Loads = Dls_x
            Mdrive_loadsY = M_LoadsY_d
            Mres_LoadsY = M_LoadsY_r
            Mdrive_loadsX = Mo_LoadsX
            Mres_LoadsX = Ma_LoadsX
            Mres_SoilX = Mact_SoilX
            Mres_SoilY = M_SoilY_r
            Mdr_SoilX = Mo_soilX
            Mdr_WaterX = Mxd_Water
            Mres_WaterX = MxR_Water
            Mres_WaterY = M_WaterY_r
            Mres_SoilXY = Dsoil_Ry
            FYwater_UP = FY_water_up
            FY_soilXY = DsoilPY
            Ndr_Loads = FY_load_Dn
            Nres_Loads = FY_load_Up
            Nres_Soil = N_soil
            Nres_Water = N_water
        Catch ex As Exception
            'shouldn't be...bury
        End Try
    End Sub
    ''' <summary>
    ''' Adds the forces and moments of every stage-active, non-pile support attached to wall Windex
    ''' at either end, scaled from support spacing S to section spacing SPACING by SPACING / S.
    ''' Horizontal components split into resisting (positive) and driving (negative, kept signed)
    ''' totals, and vertical ones into downward and upward totals. Moments about (Xc, Yc) split into
    ''' resisting (positive) and driving (absolute value) totals.
    ''' </summary>
    Sub Calc_RT_Wall_M_F_OverSupports(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef SP() As Support, ByRef DR_Side As Integer, ByRef MdrSUP As Double, ByRef MresSUP As Double, ByRef FXdrSUP As Double, ByRef FXresSUP As Double,
                          ByRef FYupSUP As Double, ByRef FYdownSUP As Double, ByRef NresSUP As Double, Windex As Integer, ByRef SPACING As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        'LOADS ON k' vs BORING DEPTHS. 
        '       FIND soil properties at boring at each stage ELEV
        'Then, with top/bot of UC, get total soil and water pressure over k' and apply.
        'ignore loads due to min UNSUPPORTED heights.
        'assume linear variations
        Dim Fdr As Double, Fres As Double, Fydown2 As Double, Fydown1 As Double, Fyup1 As Double, FYup2 As Double, Mres As Double, Mdr As Double, MresFx As Double, MresFy As Double
        Dim i As Integer, nn As Integer
        Dim Support_Force_Fx As Double, Fxres1 As Double, Fxres2 As Double, wSoil As Double, wWWLayer_kPa As Double, Fxres0 As Double, Lmid_unsupported As Double
        Dim IsPile As Boolean
        Try
            ' If SP is not an array, GetUpperBound throws and the sub exits with every output left
            ' as passed in.
            nn = SP.GetUpperBound(0)
        Catch ex As Exception
            Exit Sub
        End Try
        For i = 0 To nn
            If SP(i).IsActive(MyN) Then
                If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then
                    ' Supports that SupportIsPile reports as piles contribute nothing here.
                    IsPile = SupportIsPile(MyN, R, Windex, SP(i), True)
                    If IsPile Then Continue For 'skip piles

                    Support_Force_Fx = 0
                    ' The force starts from the prestress when the support is prestressed,
                    ' otherwise from the existing Fx; either way it is then capped by the type's
                    ' ultimate capacities below.
                    If SP(i).IsPrestressed(MyN) Then
                        Support_Force_Fx = SP(i).Prestress(MyN)
                    Else
                        Support_Force_Fx = SP(i).Fx(MyN)               'existing magnitude
                        Fxres1 = SP(i).FxST(MyN)                                            'real live
                        Fxres2 = SP(i).FxEND(MyN)                                            'real live
                    End If
                    wSoil = 0
                    wWWLayer_kPa = 0
                    Fxres0 = 0
                    ' Soil-spring supports are capped by both geotechnical and structural
                    ' capacity, while anchors, braces and slabs are capped only by structural
                    ' capacity. Sheet-pile types keep the force as is. Min caps only from above,
                    ' so a negative force passes unchanged.
                    Select Case SP(i).Type
                        Case = supporttype.All_successive_soil_springs
                            Support_Force_Fx = Min(Support_Force_Fx, SP(i).PultGEO(MyN))
                            Support_Force_Fx = Min(Support_Force_Fx, SP(i).PultSTR(MyN))
                        Case = supporttype.Anchor_Active_Area_or_Passive_Rock
                            Support_Force_Fx = Min(Support_Force_Fx, SP(i).PultSTR(MyN))
                            ' For non-prestressed anchors, braces and slabs, multiplying by
                            ' DR_Side flips the sign of the force when DR_Side is -1.
                            If SP(i).IsPrestressed(MyN) = False Then Support_Force_Fx *= DR_Side
                        Case = supporttype.Brace
                            Support_Force_Fx = Min(Support_Force_Fx, SP(i).PultSTR(MyN)) 'the drive is less than {- pers. usr, etc}; since no passive resistance for braced cuts.
                            If SP(i).IsPrestressed(MyN) = False Then Support_Force_Fx *= DR_Side 'then drive side goes + to - and resist side go - to +
                        Case = supporttype.Slab_at_Ground_Line
                            Support_Force_Fx = Min(Support_Force_Fx, SP(i).PultSTR(MyN))
                            If SP(i).IsPrestressed(MyN) = False Then Support_Force_Fx *= DR_Side
                            'FIND UNSUPPORTED HEIGHT:
                            Lmid_unsupported = SP(i).Lfree / 2.0#
                            If SP(i).UseCustomUnbraced = True Then Lmid_unsupported = SP(i).LuV / 2.0#
                            ' A slab also adds vertical load on the support: slab weight from
                            ' W_Slab and the layer load wL, each taken over half the unbraced
                            ' length (Lfree, or LuV when UseCustomUnbraced) and divided by the
                            ' spacing S.
                            wSoil = Lmid_unsupported * W_Slab(Slabs(SP(i).Index), MyU, MyI, Concrete(Slabs(SP(i).Index).ConcMatIndex).g) / SP(i).S
                            wWWLayer_kPa = Lmid_unsupported * SP(i).wL(MyN) / SP(i).S
                        Case = supporttype.Sheet_Pile_Wall_at_Pt
                        Case = supporttype.Sheet_Pile
                    End Select
                    ' Fyup1 is the Cos component of the support angle, and Fydown1 the Sin
                    ' component plus the slab loads. For example, a force of 100 at 30 degrees
                    ' gives 86.6 and 50; with S = 2 and SPACING = 1 these add 43.3 to Fres and 25
                    ' to Fydown2.
                    Fyup1 = Support_Force_Fx * System.Math.Cos(SP(i).Angle * PI / 180)
                    Fydown1 = Support_Force_Fx * System.Math.Sin(SP(i).Angle * PI / 180) + wWWLayer_kPa + wSoil
                    If Fyup1 > 0 Then
                        Fres += Fyup1 * SPACING / SP(i).S
                    Else
                        Fdr += Fyup1 * SPACING / SP(i).S
                    End If
                    ' A positive Fydown1 means downward; a negative value goes to the upward total
                    ' as its absolute value.
                    If Fydown1 >= 0 Then '(+) down
                        Fydown2 += Fydown1 * SPACING / SP(i).S
                    Else
                        FYup2 += Abs(Fydown1) * SPACING / SP(i).S
                    End If
                    'moment about centroid
                    MresFx = Fyup1 * (SP(i).Z - Yc)
                    ' Moments use lever Z - Yc for the Fyup1 component and Xc - X for the Fydown1
                    ' component. Positive (counter-clockwise) results count as resisting, and
                    ' negative ones count as driving by absolute value.
                    MresFy = Fydown1 * (Xc - SP(i).X)
                    If MresFx >= 0 Then '(+) countercl
                        Mres += MresFx * SPACING / SP(i).S
                    Else
                        Mdr += Abs(MresFx) * SPACING / SP(i).S
                    End If
                    If MresFy >= 0 Then '(+) countercl
                        Mres += MresFy * SPACING / SP(i).S
                    Else
                        Mdr += Abs(MresFy) * SPACING / SP(i).S
                    End If
                End If
            End If
        Next i
        ' Outputs are overwritten from this call's totals; FXdrSUP stays zero or negative since
        ' only negative horizontal components reach it.
        MdrSUP = Mdr
        MresSUP = Mres
        FXresSUP = Fres
        FXdrSUP = Fdr
        FYupSUP = FYup2
        FYdownSUP = Fydown2
        ' Net vertical support force is downward minus upward, so an uplifting support reduces
        ' NresSUP.
        NresSUP = Fydown2 - FYup2
    End Sub


#End Region


End Module
