' Computes, for one stage of one gravity retaining wall, the safety factors against overturning,
' sliding and bearing, writes a step-by-step report to MyScratch, and stores the parts in
' R.MyResults, R and ST. It first finds a base reference point, then collects unfactored forces
' and moments from helper routines for self weight, soil, water, a back-edge soil slice, supports,
' earthquake inertia, line loads, footings, buildings and a shear key. These are combined twice
' with partial factors: once for overturning and sliding, where downward loads take favorable
' factors, and once for bearing, where they take unfavorable ones. Each set gives a base reaction,
' net moment, eccentricity, base stress and bearing capacity, and the overturning and sliding set
' also gives the toe factors that decide whether the stage failed. Results are indexed by the
' stage number MyN, so R.Wsoil and the R.MyResults arrays must already reach that index, because
' those writes are not inside a Try.
Partial Module MOD_RT_WALL
    ''' <summary>
    ''' Every argument is passed ByRef, but only R, ST and the arrays they hold are written here.
    ''' The others are read or passed on to the helpers. DR_Side selects the wall orientation:
    ''' values of 0 or less and a value of 1 choose a different base reference point and a different
    ''' back-edge position.
    ''' </summary>
    Public Sub Calc_RT_Wall_Factors(
                                    ByRef MyN As Integer,
                                    ByRef R As RT_Wall,
                                    ByRef MyW As Wall,
                                    ByRef Xwall As Double,
                                    ByRef Ywall As Double,
                                    ByRef ST As Stage,
                                    ByRef GWT As GroundWater,
                                    ByRef MyB As Boring,
                                    ByRef MyU As Integer,
                                    ByRef MySoils() As Soil,
                                    ByRef DS As DesignSection,
                                    ByRef DR_Side As Integer,
                                    ByRef Windex As Integer,
                                    ByRef TempUserCode As General_SoilCode,
                                    ByRef SoilCase1 As Integer,
                                    ByRef UseStandardFactorB As Boolean,
                                    ByRef StandardFactor As Double,
                                    ByRef CC As ConcreteCode,
                                    ByRef UseCustomLineMode As Boolean)

        Dim i As Integer, j As Integer, M As Integer, Nloads As Integer
        Dim ANGf As Double
        Dim Mdr As Double, Mres As Double, FXdr As Double, FXres As Double, Nres As Double, eX As Double
        Dim x0 As Double, y0 As Double        'xy of base of wall
        Dim Nres_soil As Double, Nres_water As Double, Nres_Loads As Double, Ndr_Loads As Double
        Dim Mres_SoilY As Double, Mres_WaterY As Double, Mres_LoadsY As Double, Mdr_LoadsY As Double, Mdr_SoilY As Double
        Dim Mres_WaterX As Double, Mres_LoadsX As Double, Mdr_LoadsX As Double, Mdrive_WaterX As Double, Mdrive_WaterY As Double
        Dim FXres_SoilX As Double, FXdr_SoilX As Double, FXres_Water As Double, FXdr_Water As Double
        Dim FXres_LoadsX As Double, FXdr_LoadsX As Double, Fuplift_water As Double
        Dim FY_SoilXY As Double, Mres_SoilXY As Double, Mdr_SoilX As Double
        Dim Wwall As Double, SWload As Double, Xc_wall As Double, Yc_wall As Double 'local variables for SW of wall
        Dim MresW As Double
        Dim tempX As Object
        Dim YY As Double, tempYYsurf As Double
        Dim FDR_Edge As Double, MDR_Edge As Double, FZdfr_Edge As Double, FZ_friction As Double, MRes_Zfriction As Double
        Dim Ywater_dr As Double
        Dim FXdr_SUP As Double, FXres_SUP As Double, FOldR_SUP As Double, MoldR_SUP As Double
        Dim Mdr_SUP As Double, Mres_SUP As Double, Nres_SUP As Double
        Dim FXdr_EQwall As Double, FY_EQwall As Double, M_EQwall As Double
        Dim NEQ As Double, MEQ As Double
        Dim FXdr_EQsoil As Double, FY_EQsoil As Double, M_EQsoil As Double
        Dim FXdr_EQbackface As Double, M_EQbackface As Double
        Dim Wsoil_ret As Double, Xc_soil As Double, Yc_soil As Double
        Dim Mdr_LL As Double, Mres_LL As Double, FxDR_LL As Double, FXres_LL As Double, FZdown_LL As Double, FZup_LL As Double
        Dim Mdr_LP As Double, Mres_LP As Double, FxDR_LP As Double, FXres_LP As Double, FZdown_LP As Double, FZup_LP As Double
        Dim Mdr_FL As Double, Mres_FL As Double, FxDR_FL As Double, FXres_FL As Double, FZdown_FL As Double, FZup_FL As Double
        Dim SFU As Double
        Dim FXresKey As Double
        Dim NrBase As Double, Mnet As Double, MresTotal As Double
        Dim F_wall As Double, F_Back As Double
        Dim UserCodeF As General_SoilCode
        Dim UnitFL As String, UnitML As String
        Dim XX1 As Double, XX2 As Double, xa As Double, xb As Double
        Dim qmaxX As Double, ToeFSrot As Double, DS_Fs As Double, BaseShear As Double
        Dim FnrdrWiBouyancy As Double, RvEQudl As Double
        Dim GF_Back As Double, GF_wall As Double
        Dim NrBase_EQ As Double, MrBaseU As Double, Mnet_EQ As Double, MO_EQ_res As Double, MO_EQ_dr As Double
        Dim eX_EQ As Double, xaU As Double, xbU As Double, qmaxXR As Double
        Dim x0U As Double, BheelU As Double, eheelU As Double, BeffU As Double, PhiU As Double, FU_heel As Double, FSbearU As Double
        Dim x0E As Double, B_heel As Double, e_heel As Double, Beff As Double, phiE As Double, F_heel As Double, FSbear As Double
        Dim tempTB As Object

        ' The header line names the wall index, the stage number and the stage name, so each block
        ' of the scratch report can be traced to its stage.
        Dim tmpString As String = "* Gravity wall calculations: Overturning, sliding, and bearing for wall : " & Windex & " stage " & MyN & ", " & ST.Name
        MyScratch.WriteMSG(tmpString)

        ' Converts the section angle from degrees to radians. It is used only as the angle passed
        ' to the back-edge soil slice calculation, for example 90 degrees becomes about 1.5708.
        ANGf = DS.AngleFromY * Math.PI / 180.0#

        Nloads = R.x.GetUpperBound(0)
        ' For DR_Side of 0 or less, the reference point is taken from the wall's line list instead
        ' of the first node. If no line qualifies, x0 and y0 stay at 0.
        If DR_Side <= 0 Then
            Nloads = R.RL.GetUpperBound(0)
            ' Scans from the last line back to the first and stops at the first line that is
            ' flagged neither as a bottom line nor as a key at its first point.
            For i = Nloads To 0 Step -1

                'Find lowest point
                If R.RL(i).IsAtBot(0) = False And R.RL(i).IsKey(0) = False Then
                    M = R.RL(i).xp.GetUpperBound(0)
                    ' Keeps the lower endpoint of that line, and the last point on a tie. For
                    ' example, with yp(0) = 2 and yp(M) = 0.5, the reference point becomes (xp(M),
                    ' 0.5).
                    If R.RL(i).yp(0) >= R.RL(i).yp(M) Then
                        y0 = R.RL(i).yp(M)
                        x0 = R.RL(i).xp(M)
                    Else
                        y0 = R.RL(i).yp(0)
                        x0 = R.RL(i).xp(0)
                    End If
                    Exit For
                End If

            Next

        Else
            ' For DR_Side = 1, the first wall node is the reference point about which every moment
            ' below is taken.
            x0 = R.x(0)
            y0 = R.y(0)
        End If

        'SW ************************************************************
        'SW ************************************************************
        Select Case MyU
            ' The unit weight of concrete is used as entered when MyU is 1 and is scaled by ConvG
            ' when MyU is 2 or more. Any other MyU leaves SWload at 0, which gives a weightless
            ' wall.
            Case 1
                SWload = MyW.gConc
            Case Is >= 2
                SWload = MyW.gConc * DS.ProjectInfo.ConvG
        End Select
        ' Returns the wall weight and its centroid by reference. Both the self-weight moment and
        ' the seismic wall forces depend on them.
        Calc_RT_Wall_SelfW(R, Wwall, Xc_wall, Yc_wall, SWload)

        ' The lever arm is the horizontal distance from the reference point to the wall centroid,
        ' and Abs keeps the moment resisting on either side. For example, Wwall = 100 with x0 = 0
        ' and Xc_wall = 1.5 gives 150.
        MresW = Math.Abs(Wwall * (x0 - Xc_wall))

        Mres = 0
        Mdr = 0
        FXdr = 0
        FXres = 0
        eX = 0
        ' Fills the soil, water and applied-load forces and moments by reference, split into
        ' resisting and driving parts and into X and Y components. Most of the later sums are
        ' built from these outputs.
        Calc_RT_Wall_M_F_Over(MyN,
                        R, ST, DR_Side,
                        Mdr, Mres, FXdr, FXres, Nres, eX, x0, y0,
                        MyW, Nres_soil, Nres_water,
                        Nres_Loads, Ndr_Loads,
                        Mres_SoilY, Mres_WaterY, Mres_LoadsY, Mdr_LoadsY, Mdr_SoilY,
                        Mres_WaterX, Mres_LoadsX, Mdr_LoadsX, Mdrive_WaterX,
                        FXres_SoilX, FXdr_SoilX, FXres_Water, FXdr_Water, FXres_LoadsX, FXdr_LoadsX,
                        Fuplift_water, FY_SoilXY, Mres_SoilXY, Mdr_SoilX)

        '========================================driving resistance
        If R.UseDriveAtBackEdge = True Then
            ' The back-edge section is placed 0.0001 outside the wall, behind its first node or
            ' behind the far edge at R.x(0) + R.B, so the slice lies in the soil and not in the
            ' wall.
            Select Case DR_Side
                Case -1, 0
                    tempX = R.x(0) - 0.0001
                Case 1
                    tempX = R.x(0) + R.B + 0.0001
            End Select
            M = 1
            ' M is 1, or 0 when ST.Drive_Ko is set, and it is passed as the first argument to the
            ' slice calculation.
            If ST.Drive_Ko Then M = 0
            tempYYsurf = Y_Surface(MyN, tempX, ST, MyW, R)
            ' Integrates the horizontal soil push on a vertical slice from the base level R.y(0)
            ' up to the ground surface. By reference it also returns the height of the resultant
            ' (YY), the vertical friction (FZdfr_Edge), the water force and its height. This
            ' overwrites the FXdr_Water that came from the earlier call.
            FDR_Edge = Fhorizontal_VSliceSoil(M, ST, MyN, tempX, R.y(0), tempYYsurf, 40, GWT, MyB, MyW, MyU,
                                                MySoils, TempUserCode, DS, R, True,
                                                YY, DR_Side,
                                                FZdfr_Edge, ANGf,
                                                SoilCase1, UseStandardFactorB, StandardFactor,
                                                UseCustomLineMode, FXdr_Water, Ywater_dr)
            ' Moment of the edge force about the reference level. For example, 50 acting at YY = 2
            ' with y0 = 0 gives 100.
            MDR_Edge = FDR_Edge * (YY - y0)
            Mdr = Mdr + MDR_Edge
            FXdr = FXdr + FDR_Edge
            ' The water force acts at Ywater_dr, and its lever arm is measured from the base level
            ' R.y(0).
            Mdrive_WaterX = Mdrive_WaterX + (Ywater_dr - R.y(0)) * FXdr_Water
            ' Clears the soil driving moment from the earlier call, so that the edge moment
            ' MDR_Edge added later stands in for it and the soil moment is not counted twice.
            Mdr_SoilX = 0
            FZ_friction = FZdfr_Edge
            ' The vertical friction on the back-edge slice resists overturning, with the full base
            ' width R.B as its lever arm.
            MRes_Zfriction = FZ_friction * R.B
        End If

        Mres_SUP = 0
        FXres_SUP = 0
        Mdr_SUP = 0
        FXdr_SUP = 0
        ' Adds the reactions of the section's supports for this wall, split into driving and
        ' resisting horizontal forces, their moments, and a resisting vertical force Nres_SUP.
        Calc_RT_Wall_M_F_OverSupports(
            MyN,
            R, DS.Supports, DR_Side,
            Mdr_SUP, Mres_SUP,
            FXdr_SUP, FXres_SUP,
            FOldR_SUP, MoldR_SUP, Nres_SUP,
            Windex, MyW.S, x0, y0, MyU, DS.ProjectInfo)

        i = i

        ' Factored seismic coefficients: NEQ comes from the horizontal EQ_ax and MEQ from the
        ' vertical EQ_ay, both multiplied by F_EQ from the passed code.
        NEQ = ST.EQ_ax * TempUserCode.S(0).F_EQ
        MEQ = ST.EQ_ay * TempUserCode.S(0).F_EQ

        ' With earthquake switched off, both coefficients are zero, so the wall inertia call below
        ' still runs but returns zero forces.
        If ST.EQ_Use = False Then
            NEQ = 0 : MEQ = 0
        End If

        'EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ
        'EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ
        M_EQwall = 0
        ' Inertia of the wall mass about the reference point gives a horizontal driving force, a
        ' vertical uplift FY_EQwall, and a moment.
        Calc_RT_Wall_EQ(ST,
                        x0, y0, Wwall, Xc_wall, Yc_wall,
                        DR_Side,
                        NEQ,
                        MEQ,
                        FXdr_EQwall, FY_EQwall, M_EQwall)

        Wsoil_ret = 0
        ' Weight and centroid of the retained soil mass. The weight is also saved per stage after
        ' the seismic block.
        Calc_RT_Wall_RETmass(MyN, R, MyW, ST, Wsoil_ret, Xc_soil, Yc_soil, 0.5)

        ' The soil inertia and the back-face seismic thrust are computed only with earthquake on.
        ' Otherwise they keep their default of zero.
        If ST.EQ_Use Then
            M_EQsoil = 0
            FXdr_EQsoil = 0
            Calc_RT_Wall_EQ(ST,
                            x0, y0, Wsoil_ret, Xc_soil, Yc_soil,
                            DR_Side,
                            NEQ,
                            MEQ,
                            FXdr_EQsoil, FY_EQsoil, M_EQsoil)

            FXdr_EQbackface = Calc_RT_wall_EQFX(MyN, MyW, y0, M_EQbackface)
            ' The back-face thrust and its moment are made positive, so both always add to the
            ' driving side.
            FXdr_EQbackface = Math.Abs(FXdr_EQbackface)
            M_EQbackface = Math.Abs(M_EQbackface)
        End If
        'EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ
        'EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ   EQ
        R.Wsoil(MyN) = Wsoil_ret

        ' Line and point loads split into temporary (LL) and permanent (LP) parts, with driving
        ' and resisting horizontal forces, downward and upward vertical forces, and moments. Any
        ' exception is swallowed, so the outputs keep whatever was assigned before the failure.
        Try
            Calc_RT_Mlineloads(MyN, DS.LineLoads, R, MyW, ST, x0, y0,
                               Mdr_LL, Mres_LL, FxDR_LL, FXres_LL,
                               DR_Side,
                               FZdown_LL, FZup_LL, Mdr_LP, Mres_LP,
                               FxDR_LP, FXres_LP, FZdown_LP, FZup_LP)
        Catch

        End Try
        i = i

        '=================================CALC FOOTING CODE
        SFU = 1

        Try
            ' Footings and buildings on top of the wall both write into the same _FL variables by
            ' reference. A failure in either call is ignored.
            Calc_RT_Wall_FootingsOnTop(MyN, Footings, R, MyW, ST, DR_Side,
                                       x0, y0,
                                       Mres_FL, Mdr_FL, FXres_FL, FxDR_FL,
                                       FZdown_FL, FZup_FL, SFU)
        Catch
        End Try

        Try
            Calc_RT_Wall_BuildingFootOnTop(MyN, Buildings, R, MyW, ST, DR_Side,
                                           x0, y0,
                                           Mres_FL, Mdr_FL, FXres_FL, FxDR_FL,
                                           FZdown_FL, FZup_FL, SFU)
        Catch

        End Try
        i = i


        '=================================CALC key code
        If R.UseKey Then
            Try
                FXresKey = ShearKeyShearCapacity(MyN, R, MyW,
                                                 DR_Side,
                                                 MyU, CC,
                                                 ST.UseWallAxial)
            Catch

            End Try
        End If

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("    Perform checks for overturning and sliding (partial factors may be included here)")

        ' The wall and backfill sliding factors default to 1, so they leave values unchanged
        ' unless the stage's soil code asks for custom gravity wall factors.
        F_wall = 1.0#
        F_Back = 1.0#
        ' UserCodeF is cleared and then filled for this stage and SoilCase1. Most factors below
        ' come from it, while a few still come from the TempUserCode argument.
        Reset_SoilCode(UserCodeF)
        Return_TempUserCode(MyN, DS, SoilCase1, UserCodeF)

        If UserCodeF.S(0).UseCustomGravityWallFactors Then
            F_wall = UserCodeF.S(0).F_gWall_Sliding
            F_Back = UserCodeF.S(0).F_gBackFill_Sliding
        End If

        NrBase = Wwall + Nres + Nres_SUP + FZ_friction - FY_EQwall - FY_EQsoil + FZdown_LL - FZup_LL + FZdown_FL - FZup_FL
        Mdr = Mdr + Mdr_SUP + M_EQwall + M_EQsoil + M_EQbackface + Mdr_LL + Mdr_FL
        MresTotal = Mres + MresW + Mres_SUP + MRes_Zfriction + Mres_LL + Mres_FL
        Mnet = MresTotal - Mdr
        FXres = FXres + FXres_SUP + FXres_LL + FXres_FL + FXresKey
        FXdr = FXdr + FXdr_SUP + FXdr_EQwall + FXdr_EQsoil + FXdr_EQbackface + FxDR_LL + FxDR_LL

        ' Unit labels used for the report lines: force per length for forces and moment per length
        ' for moments.
        UnitFL = " " & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        UnitML = " " & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL

        MyScratch.WriteMSG("    Backfill safety factor: factor_Wbackfill = " & F_Back)
        MyScratch.WriteMSG("    Wall safety factor: factor_Wwall = " & F_wall)
        MyScratch.WriteMSG("    Favorable temporary load safety factor: F_LVfavor = " & UserCodeF.S(0).F_LVfavor)
        MyScratch.WriteMSG("    Unfavorable temporary load safety factor: F_LV = " & UserCodeF.S(0).F_LV)
        MyScratch.WriteMSG("    Favorable permanent load safety factor: F_LPfavor = " & UserCodeF.S(0).F_LPfavor)
        MyScratch.WriteMSG("    Unfavorable permanent load safety factor: F_LP = " & UserCodeF.S(0).F_LP)
        MyScratch.WriteMSG("    Earthquake safety factor: F_EQ = " & UserCodeF.S(0).F_EQ)
        MyScratch.WriteMSG("    Resisting force on earth safety factor: F_RES = " & UserCodeF.S(0).F_RES)
        MyScratch.WriteMSG("    Water safety factor: F_WaterDR = " & UserCodeF.S(0).F_WaterDR)

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("    A. Total base reaction calculation: ")
        MyScratch.WriteMSG("    All the following loads are unfactored: ")
        MyScratch.WriteMSG("    Weight of wall, Wwall = " & Math.Round(Wwall, 3) & UnitFL)
        MyScratch.WriteMSG("    Weight of soil, Nres_Soil = " & Math.Round(Nres_soil, 3) & UnitFL)
        MyScratch.WriteMSG("    Resisting vertical support reaction,  Nres_SUP = " & Math.Round(Nres_SUP, 3) & UnitFL)
        MyScratch.WriteMSG("    Water resistance, Nres_water = " & Math.Round(Nres_water, 3) & UnitFL)
        MyScratch.WriteMSG("    Water uplift, Fuplift_water = " & Math.Round(Fuplift_water, 3) & UnitFL)
        MyScratch.WriteMSG("    Total resisting loads Nres_Loads = " & Math.Round(Nres_Loads, 3) & UnitFL)
        MyScratch.WriteMSG("    Total driving loads Ndr_Loads = " & Math.Round(Ndr_Loads, 3) & UnitFL)
        MyScratch.WriteMSG("    Temporary favorable line load (downwards) FZdown_LL = " & Math.Round(FZdown_LL, 3) & UnitFL)
        MyScratch.WriteMSG("    Temporary unfavorable line load (upwards) FZup_LL = " & Math.Round(FZup_LL, 3) & UnitFL)
        MyScratch.WriteMSG("    Permanent favorable line load (downwards) FZdown_LP = " & Math.Round(FZdown_LP, 3) & UnitFL)
        MyScratch.WriteMSG("    Permanent unfavorable line load (upwards) FZup_LP = " & Math.Round(FZup_LP, 3) & UnitFL)
        MyScratch.WriteMSG("    Seismic uplift load due to vertical acceleration (wall) FY_EQwall = " & Math.Round(FY_EQwall, 3) & UnitFL)
        MyScratch.WriteMSG("    Seismic uplift load due to vertical acceleration (soil) FY_EQsoil = " & Math.Round(FY_EQsoil, 3) & UnitFL)
        MyScratch.WriteMSG("    Favorable Footing or building load (downwards) FZdown_FL = " & Math.Round(FZdown_FL, 3) & UnitFL)
        MyScratch.WriteMSG("    Unfavorable Footing or building load (upwards) FZup_FL = " & Math.Round(FZup_FL, 3) & UnitFL)
        MyScratch.WriteMSG("    Vertical force due to inclined active soil action and wall friction  FY_SoilXY = " & Math.Round(FY_SoilXY, 3) & UnitFL)
        MyScratch.WriteMSG("    Vertical force on edge if soil thrust is calculated at end FZdfr_Edge = " & Math.Round(FZdfr_Edge, 3) & UnitFL)

        ' Base reaction for overturning and sliding. Permanent weights take F_wall and F_Back, and
        ' water uplift is subtracted unfactored. For example, Wwall = 100, Nres_soil = 50,
        ' Fuplift_water = 20, factors of 1 and no other loads give NrBase = 130.
        NrBase = Wwall * F_wall + Nres_soil * F_Back
        NrBase = NrBase + Nres_SUP - Fuplift_water + Nres_water
        ' Downward (favorable) loads take the favorable factors and upward ones take the
        ' unfavorable factors, which keeps the vertical reaction on the low side.
        NrBase = NrBase + Nres_Loads * UserCodeF.S(0).F_LVfavor - Ndr_Loads * TempUserCode.S(0).F_LVfavor
        NrBase = NrBase + FZdown_LL * UserCodeF.S(0).F_LVfavor
        NrBase = NrBase - FZup_LL * UserCodeF.S(0).F_LV
        NrBase = NrBase + FZdown_LP * UserCodeF.S(0).F_LPfavor
        NrBase = NrBase - FZup_LP * UserCodeF.S(0).F_LP
        ' Seismic vertical uplift reduces the reaction. The wall and backfill parts take both
        ' their weight factor and F_EQ.
        NrBase = NrBase - FY_EQwall * F_wall * UserCodeF.S(0).F_EQ
        NrBase = NrBase - FY_EQsoil * F_Back * UserCodeF.S(0).F_EQ
        NrBase = NrBase + FZdown_FL * UserCodeF.S(0).F_LPfavor
        NrBase = NrBase - FZup_FL * UserCodeF.S(0).F_LP
        ' The vertical component of inclined soil thrust and the edge friction both add to the
        ' reaction. The edge friction is not factored.
        NrBase = NrBase + FY_SoilXY * F_Back
        NrBase = NrBase + FZdfr_Edge

        MyScratch.WriteMSG("    *Total base reaction: Nbase = Wwall + Nres_soil + Nres_SUP + Nres_water - Fuplift_water + Nres_Loads - Ndr_Loads + FZdown_LL - FZup_LL + ")
        MyScratch.WriteMSG("                                  + FZdown_LP - FZup_LP - FY_EQwall - FY_EQsoil + FZdown_FL - FZup_FL + FY_SoilXY + FZdfr_Edge = " & Math.Round(NrBase, 3) & UnitFL)
        MyScratch.WriteMSG("    ")

        ' Stores the unfactored vertical components for stage MyN so the results view can show
        ' them next to the factored total.
        R.MyResults.Wwall(MyN) = Wwall
        R.MyResults.Nres_Soil(MyN) = Nres_soil
        R.MyResults.Nres_SUP(MyN) = Nres_SUP
        R.MyResults.Nres_water(MyN) = Nres_water
        R.MyResults.Fuplift_water(MyN) = Fuplift_water
        R.MyResults.Nres_Loads(MyN) = Nres_Loads 'N
        R.MyResults.Ndr_Loads(MyN) = Ndr_Loads
        R.MyResults.FZdown_LL(MyN) = FZdown_LL 'N
        R.MyResults.FZup_LL(MyN) = FZup_LL
        R.MyResults.FZdown_LP(MyN) = FZdown_LP 'N
        R.MyResults.FZup_LP(MyN) = FZup_LP
        R.MyResults.FY_EQwall(MyN) = FY_EQwall
        R.MyResults.FY_EQsoil(MyN) = FY_EQsoil
        R.MyResults.FZdown_FL(MyN) = FZdown_FL
        R.MyResults.FZup_FL(MyN) = FZup_FL
        R.MyResults.FY_SoilXY(MyN) = FY_SoilXY
        R.MyResults.FZdfr_Edge(MyN) = FZdfr_Edge
        R.MyResults.Nbase(MyN) = NrBase

        '************************************************************************
        ' resisting FX's
        '************************************************************************

        MyScratch.WriteMSG("    B. Total horizontal resistance calculation: ")
        MyScratch.WriteMSG("    All the following loads are unfactored: ")

        'FX soil resist
        MyScratch.WriteMSG("    Horizontal soil resistance FXres_SoilX = " & Math.Round(FXres_SoilX, 3) & UnitFL)

        'FX supports 
        MyScratch.WriteMSG("    Resisting horizontal support reaction FXres_Sup = " & Math.Round(FXres_SUP, 3) & UnitFL)

        'FX to right due to FX loads at toe and heel (favorable resisting)
        MyScratch.WriteMSG("    Permanent loads favorable component FXres_LP = " & Math.Round(FXres_LP, 3) & UnitFL)

        'FX to right due to FX loads at toe and heel (favorable resisting)
        MyScratch.WriteMSG("    Temporary loads favorable component FXres_LL = " & Math.Round(FXres_LL, 3) & UnitFL)

        'FX to right due to key (resisting)
        MyScratch.WriteMSG("    Resisting force on earth FXresKey = " & Math.Round(FXresKey, 3) & UnitFL)


        'define FX resist
        FXres = FXres_SoilX
        ' Horizontal resistance: soil and support reactions are unfactored, and favorable loads
        ' take favorable factors. The key capacity is divided by F_RES rather than multiplied, so
        ' a key capacity of 30 with F_RES = 1.5 adds 20.
        FXres = FXres + FXres_SUP
        FXres = FXres + FXres_LP * UserCodeF.S(0).F_LPfavor
        FXres = FXres + FXres_LL * UserCodeF.S(0).F_LVfavor
        FXres = FXres + FXresKey / UserCodeF.S(0).F_RES
        MyScratch.WriteMSG("    *Total horizontal resistance: FXres = FXres_SoilX + FXres_SUP + FXres_LP + FXres_LL FXresKey = " & Math.Round(FXres, 3) & UnitFL)
        MyScratch.WriteMSG("    ")

        ' Stores the horizontal resisting parts and their factored total for stage MyN.
        R.MyResults.FXres_SoilX(MyN) = FXres_SoilX
        R.MyResults.FXres_Sup(MyN) = FXres_SUP
        R.MyResults.FXres_LP(MyN) = FXres_LP
        R.MyResults.FXres_LL(MyN) = FXres_LL
        R.MyResults.FXresKey(MyN) = FXresKey
        R.MyResults.FXres(MyN) = FXres

        '************************************************************************
        ' driving FX's
        '************************************************************************

        MyScratch.WriteMSG("    C. Total horizontal driving force calculation: ")
        MyScratch.WriteMSG("    All the following loads are unfactored: ")

        MyScratch.WriteMSG("    Horizontal driving soil force FXdr_SoilX = " & Math.Round(FXdr_SoilX, 3) & UnitFL)
        MyScratch.WriteMSG("    Edge soil force FDR_Edge = " & Math.Round(FDR_Edge, 3) & UnitFL)
        MyScratch.WriteMSG("    Driving water component FXdr_Water = " & Math.Round(FXdr_Water, 3) & UnitFL)
        MyScratch.WriteMSG("    Resisting water component FXres_Water = " & Math.Round(FXres_Water, 3) & UnitFL)
        MyScratch.WriteMSG("    Seismic load due to horizontal acceleration (wall) FXdr_EQwall = " & Math.Round(FXdr_EQwall, 3) & UnitFL)
        MyScratch.WriteMSG("    Seismic load due to horizontal acceleration (backfill) FXdr_EQsoil = " & Math.Round(FXdr_EQsoil, 3) & UnitFL)
        MyScratch.WriteMSG("    Seismic load due to horizontal acceleration (soil) FXdr_EQbackface = " & Math.Round(FXdr_EQbackface, 3) & UnitFL)
        MyScratch.WriteMSG("    Unfavorable Footing or building load (horizontal) FxDR_FL = " & Math.Round(FxDR_FL, 3) & UnitFL)
        MyScratch.WriteMSG("    Permanent load due to line loads horizontal (unfavorable) FxDR_LP = " & Math.Round(FxDR_LP, 3) & UnitFL)
        MyScratch.WriteMSG("    Variable load due to line loads horizontal (unfavorable) FxDR_LL = " & Math.Round(FxDR_LL, 3) & UnitFL)
        MyScratch.WriteMSG("    Driving horizontal support reaction FXdr_SUP = " & Math.Round(FXdr_SUP, 3) & UnitFL)


        ' The edge force and the soil driving force are added unfactored.
        FXdr = FXdr_SoilX
        FXdr = FXdr + FDR_Edge
        ' Only the net water push, driving minus resisting, is factored. For example, 40 driving,
        ' 10 resisting and F_WaterDR = 1.2 add 36.
        FXdr = FXdr + (FXdr_Water - FXres_Water) * UserCodeF.S(0).F_WaterDR
        ' Seismic forces take F_EQ, and the backfill inertia also takes F_Back. Footing and
        ' permanent line loads take F_LP, while temporary line loads and support driving forces
        ' take F_LV.
        FXdr = FXdr + FXdr_EQwall * UserCodeF.S(0).F_EQ
        FXdr = FXdr + FXdr_EQsoil * F_Back * UserCodeF.S(0).F_EQ
        FXdr = FXdr + FXdr_EQbackface * UserCodeF.S(0).F_EQ
        FXdr = FXdr + FxDR_FL * UserCodeF.S(0).F_LP
        FXdr = FXdr + FxDR_LP * UserCodeF.S(0).F_LP
        FXdr = FXdr + FxDR_LL * UserCodeF.S(0).F_LV
        FXdr = FXdr + FXdr_SUP * UserCodeF.S(0).F_LV

        MyScratch.WriteMSG("    *Total horizontal driving force: FxDR = FXdr_SoilX + FDR_Edge + FXdr_Water - FXres_Water + FXdr_EQwall +")
        MyScratch.WriteMSG("    + FXdr_EQbackface + FxDR_FL + FxDR_LP + FxDR_LL + FXdr_SUP = " & Math.Round(FXdr, 3) & UnitFL)
        MyScratch.WriteMSG("    ")

        ' Stores the horizontal driving parts and their factored total for stage MyN.
        R.MyResults.FXdr_SoilX(MyN) = FXdr_SoilX
        R.MyResults.FDR_Edge(MyN) = FDR_Edge
        R.MyResults.FXdr_Water(MyN) = FXdr_Water
        R.MyResults.FXres_Water(MyN) = FXres_Water
        R.MyResults.FXdr_EQwall(MyN) = FXdr_EQwall
        R.MyResults.FXdr_EQbackface(MyN) = FXdr_EQbackface
        R.MyResults.FxDR_FL(MyN) = FxDR_FL
        R.MyResults.FxDR_LP(MyN) = FxDR_LP
        R.MyResults.FxDR_LL(MyN) = FxDR_LL
        R.MyResults.FXdr_SUP(MyN) = FXdr_SUP
        R.MyResults.FxDR(MyN) = FXdr

        '************************************************************************
        ' Resisting Moments
        '************************************************************************

        MyScratch.WriteMSG("    D. Total resisting moment calculation: ")
        MyScratch.WriteMSG("    All the following loads are unfactored: ")


        'resisting moments (clockwise)
        'M resisting wall
        MyScratch.WriteMSG("    Wall resisting moment MresW = " & Math.Round(MresW, 3) & UnitML)

        'Mres soil
        MyScratch.WriteMSG("    Soil resisting moment Mres_SoilY = " & Math.Round(Mres_SoilY, 3) & UnitML)
        MyScratch.WriteMSG("    Inclined soil resisting moment Mres_SoilXY = " & Math.Round(Mres_SoilXY, 3) & UnitML)

        ' M favorable (resist) loads
        MyScratch.WriteMSG("    Horizontal favorable loads moment Mres_LoadsX = " & Math.Round(Mres_LoadsX, 3) & UnitML)
        MyScratch.WriteMSG("    Vertical favorable loads moment Mres_LoadsY = " & Math.Round(Mres_LoadsY, 3) & UnitML)
        MyScratch.WriteMSG("    Favorable moment or building load moment Mres_FL = " & Math.Round(Mres_FL, 3) & UnitML)
        MyScratch.WriteMSG("    Favorable variable line load moment Mres_LL = " & Math.Round(Mres_LL, 3) & UnitML)
        MyScratch.WriteMSG("    Favorable permanent line load moment Mres_LP = " & Math.Round(Mres_LP, 3) & UnitML)
        MyScratch.WriteMSG("    Favorable vertical soil friction moment MRes_Zfriction = " & Math.Round(MRes_Zfriction, 3) & UnitML)

        ' Resisting moment about the reference point. Wall and soil terms take the gravity factors
        ' and load terms take the favorable factors. The back-edge friction moment is added
        ' unfactored.
        MresTotal = MresW * F_wall
        MresTotal = MresTotal + Mres_SoilY * F_Back
        MresTotal = MresTotal + Mres_SoilXY * F_Back
        MresTotal = MresTotal + (Mres_LoadsX + Mres_LoadsY) * UserCodeF.S(0).F_LVfavor
        MresTotal = MresTotal + Mres_FL * UserCodeF.S(0).F_LPfavor
        MresTotal = MresTotal + Mres_LL * UserCodeF.S(0).F_LVfavor
        MresTotal = MresTotal + Mres_LP * UserCodeF.S(0).F_LPfavor
        MresTotal = MresTotal + MRes_Zfriction

        MyScratch.WriteMSG("    *Total resisting moment: MresTotal = MresW + Mres_SoilY + Mres_SoilXY + Mres_LoadsX + Mres_LoadsY +")
        MyScratch.WriteMSG("    + Mres_FL + Mres_LL + Mres_LP + MRes_Zfriction = " & Math.Round(MresTotal, 3) & UnitML)
        MyScratch.WriteMSG("    ")

        ' Stores the resisting moment parts and their factored total for stage MyN.
        R.MyResults.MresW(MyN) = MresW
        R.MyResults.Mres_SoilY(MyN) = Mres_SoilY
        R.MyResults.Mres_SoilXY(MyN) = Mres_SoilXY
        R.MyResults.Mres_LoadsX(MyN) = Mres_LoadsX
        R.MyResults.Mres_LoadsY(MyN) = Mres_LoadsY
        R.MyResults.Mres_FL(MyN) = Mres_FL
        R.MyResults.Mres_LL(MyN) = Mres_LL
        R.MyResults.Mres_LP(MyN) = Mres_LP
        R.MyResults.MRes_Zfriction(MyN) = MRes_Zfriction
        R.MyResults.MresTotal(MyN) = MresTotal

        '************************************************************************
        ' Driving Moments
        '************************************************************************

        MyScratch.WriteMSG("    E. Total driving moment calculation: ")
        MyScratch.WriteMSG("    All the following loads are unfactored: ")

        'Md soil
        MyScratch.WriteMSG("    Soil driving moment Mdr_SoilX = " & Math.Round(Mdr_SoilX, 3) & UnitML)

        'Mdr water
        MyScratch.WriteMSG("    Horizontal driving water Mdrive_WaterX = " & Math.Round(Mdrive_WaterX, 3) & UnitML)
        MyScratch.WriteMSG("    Vertical driving water Mdrive_WaterY = " & Math.Round(Mdrive_WaterY, 3) & UnitML)
        MyScratch.WriteMSG("    Horizontal resisting water Mres_WaterX = " & Math.Round(Mres_WaterX, 3) & UnitML)
        MyScratch.WriteMSG("    Vertical resisting water Mres_WaterY = " & Math.Round(Mres_WaterY, 3) & UnitML)

        ' earthquake M's
        MyScratch.WriteMSG("    Moment due to seismic acceleration (soil) M_EQsoil = " & Math.Round(M_EQsoil, 3) & UnitML)
        MyScratch.WriteMSG("    Moment due to seismic acceleration (wall) M_EQwall = " & Math.Round(M_EQwall, 3) & UnitML)
        MyScratch.WriteMSG("    Moment due to seismic acceleration (backfill) M_EQbackface = " & Math.Round(M_EQbackface, 3) & UnitML)
        MyScratch.WriteMSG("    Permanent moment or building load moment Mdr_FL = " & Math.Round(Mdr_FL, 3) & UnitML)
        MyScratch.WriteMSG("    Unfavorable variable line load moment Mdr_LL = " & Math.Round(Mdr_LL, 3) & UnitML)
        MyScratch.WriteMSG("    Unfavorable permanent line load moment Mdr_LP = " & Math.Round(Mdr_LP, 3) & UnitML)
        MyScratch.WriteMSG("    Horizontal unfavorable loads moment Mdrive_LoadsX = " & Math.Round(Mdr_LoadsX, 3) & UnitML)
        MyScratch.WriteMSG("    Vertical unfavorable loads moment Mdrive_LoadsY = " & Math.Round(Mdr_LoadsY, 3) & UnitML)
        MyScratch.WriteMSG("    Edge moment MDR_Edge = " & Math.Round(MDR_Edge, 3) & UnitML)

        ' Driving moment. The net water moment, driving minus resisting, is factored by F_WaterDR
        ' from the passed code, and seismic moments by F_EQ.
        Mdr = Mdr_SoilX
        Mdr = Mdr + (Mdrive_WaterX + Mdrive_WaterY - Mres_WaterX - Mres_WaterY) * TempUserCode.S(0).F_WaterDR
        Mdr = Mdr + M_EQsoil * F_Back * UserCodeF.S(0).F_EQ
        Mdr = Mdr + M_EQwall * F_wall * UserCodeF.S(0).F_EQ
        Mdr = Mdr + M_EQbackface * UserCodeF.S(0).F_EQ
        Mdr = Mdr + Mdr_FL * UserCodeF.S(0).F_LP
        Mdr = Mdr + Mdr_LL * UserCodeF.S(0).F_LV
        Mdr = Mdr + Mdr_LP * UserCodeF.S(0).F_LP
        Mdr = Mdr + (Mdr_LoadsX + Mdr_LoadsY) * UserCodeF.S(0).F_LV
        ' The edge moment replaces the soil driving moment cleared when the back-edge option is
        ' on, and it is added unfactored.
        Mdr = Mdr + MDR_Edge

        MyScratch.WriteMSG("    *Total driving moment: Mdr = Mdr_SoilX + Mdrive_WaterX + Mdrive_WaterY - Mres_WaterX - Mres_WaterY +")
        MyScratch.WriteMSG("    + M_EQsoil + M_EQwall + M_EQbackface + Mdr_FL + Mdr_LL + Mdr_LP + Mdrive_LoadsX + Mdrive_LoadsY + MDR_Edge = " & Math.Round(Mdr, 3) & UnitML)
        MyScratch.WriteMSG("    ")

        ' Stores the driving moment parts and their factored total for stage MyN.
        R.MyResults.Mdr_SoilX(MyN) = Mdr_SoilX
        R.MyResults.Mdrive_WaterX(MyN) = Mdrive_WaterX
        R.MyResults.Mdrive_WaterY(MyN) = Mdrive_WaterY
        R.MyResults.Mres_WaterX(MyN) = Mres_WaterX
        R.MyResults.Mres_WaterY(MyN) = Mres_WaterY
        R.MyResults.M_EQsoil(MyN) = M_EQsoil
        R.MyResults.M_EQwall(MyN) = M_EQwall
        R.MyResults.M_EQbackface(MyN) = M_EQbackface
        R.MyResults.Mdr_FL(MyN) = Mdr_FL
        R.MyResults.Mdr_LL(MyN) = Mdr_LL
        R.MyResults.Mdr_LP(MyN) = Mdr_LP
        R.MyResults.Mdrive_LoadsX(MyN) = Mdr_LoadsX
        R.MyResults.Mdrive_LoadsY(MyN) = Mdr_LoadsY
        R.MyResults.MDR_Edge(MyN) = MDR_Edge
        R.MyResults.Mdr(MyN) = Mdr

        '************************************************************************
        ' Total Net Moment
        '************************************************************************

        MyScratch.WriteMSG("    F. Net moment calculation: ")

        ' A positive net moment means the resisting moments exceed the driving ones.
        Mnet = MresTotal - Mdr
        MyScratch.WriteMSG("    *Total net moment: Mnet = MresTotal - Mdr = " & Math.Round(Mnet, 3) & UnitML)
        MyScratch.WriteMSG("    ")

        ' Saved per stage before the eccentricity is derived from it.
        R.MyResults.Mnet(MyN) = Mnet

        '************************************************************************
        ' Total eccentricity = distance from heel to resultant
        '************************************************************************

        'Calculation of eccentricity e = Mnet / Nbase
        If NrBase <> 0 Then
            ' Horizontal position of the resultant: the reference point shifted by the net moment
            ' over the base reaction. For example, x0 = 0, Mnet = 260 and NrBase = 130 give eX =
            ' -2. A zero reaction leaves the resultant at x0 and avoids dividing by zero.
            eX = x0 - Mnet / NrBase
        Else
            eX = x0
        End If

        'calc x extents of wall
        Try
            ' The base extent starts at the first node and is widened to the endpoints of every
            ' line lying on the base or in the key. If an exception occurs, the widening stops and
            ' the extents reached so far are kept.
            XX1 = R.x(0) 'start at first node
            XX2 = R.x(0)

            For i = 0 To R.RL.GetUpperBound(0)
                M = R.RL(i).xp.GetUpperBound(0)
                If R.RL(i).IsAtBot(0) Or R.RL(i).IsKey(j) Then ' at bottom or in key
                    XX2 = Math.Max(XX2, R.RL(i).xp(0))  'beginning of line
                    XX2 = Math.Max(XX2, R.RL(i).xp(M))  'end of line

                    XX1 = Math.Min(XX1, R.RL(i).xp(0))  'beginning of line
                    XX1 = Math.Min(XX1, R.RL(i).xp(M))  'end of line
                End If
            Next

        Catch

        End Try


        'calculate base stresses
        xa = XX1
        xb = XX2
        ' Returns the peak base pressure for the overturning and sliding combination over the base
        ' extent xa to xb.
        qmaxX = Calc_RT_Wall_BaseStresses(MyN, R, ST, DR_Side,
                                          Mdr, MresTotal, NrBase, eX, x0, y0, xa, xb)

        i = i


        '************************************************************************
        'FS calculations on toe
        '************************************************************************

        Try
            'CALCULATION OF SAFETY FACTORS
            ToeFSrot = MresTotal / Mdr
            ST.ToeFSrot = ToeFSrot
        Catch
            ST.ToeFSrot = 0
        End Try

        MyScratch.WriteMSG("    ** The partial safety factor against overturning is: FSrot = MresTotal / Mdr = " & Math.Round(ST.ToeFSrot, 3))

        Try
            ' Pile-type supports are solved with the unfactored net moment Mres - Mdr, the
            ' factored base reaction, and the net horizontal push. Their horizontal reaction
            ' RvEQudl is returned, and it is 0 if the call fails.
            Calculate_PierType_SupportReactions(MyN, R, MyW, DS, ST, MyB, MySoils,
                                                TempUserCode, DS.Supports,
                                                Mres - Mdr, NrBase,
                                                FXdr - FXres,
                                                FnrdrWiBouyancy, DR_Side, Windex, MyU, GWT,
                                                RvEQudl, UseCustomLineMode)
        Catch
            RvEQudl = 0
        End Try

        ' The pile reaction adds to the horizontal resistance whatever its sign.
        FXres = FXres + Math.Abs(RvEQudl)

        Try
            ' The base shear resistance is logged unfactored and then divided by F_Sliding from
            ' the passed code.
            BaseShear = Calc_RT_Wall_BaseShear(MyN, R, ST, True, MyW)
            MyScratch.WriteMSG("    ")
            MyScratch.WriteMSG("    The base shear (unfactored) is: BaseShear = " & Math.Round(BaseShear, 3))
            BaseShear = BaseShear / TempUserCode.S(0).F_Sliding

            ' Sliding factor. For example, a base shear of 60 with F_Sliding = 1.5 gives 40, and
            ' with FXres = 20 and FXdr = 30 the factor is (40 + 20) / 30 = 2.
            DS_Fs = (BaseShear + FXres) / FXdr

            ST.ToeFSpas = DS_Fs
        Catch
            ' -1 marks a sliding check that threw. Through the minimum below, it also makes the
            ' stage fail.
            ST.ToeFSpas = -1
        End Try

        MyScratch.WriteMSG("    ** The partial safety factor against sliding is: FSpas = (BaseShear + FxRes) / FxDR = " & Math.Round(ST.ToeFSpas, 3))


        ' Stores the peak base stress and the two toe factors for stage MyN.
        R.MyResults.qMax(MyN) = qmaxX
        R.MyResults.FSrot(MyN) = ST.ToeFSrot
        R.MyResults.FSpas(MyN) = ST.ToeFSpas
        Try
            ' The governing embedment factor is the smaller of sliding and overturning. Any value
            ' under 1 marks the stage as failed, for example sliding 1.4 with overturning 0.9
            ' fails.
            ST.ToeFSembed = Math.Min(ST.ToeFSpas, ST.ToeFSrot)
            MyScratch.WriteMSG("    ")
            MyScratch.WriteMSG("    ** The embedment safety factor is: FSembed =  Min(FSpas, FSrot) =  " & Math.Round(ST.ToeFSembed, 3))
            MyScratch.WriteMSG("    ")

            ST.ToeFS = ST.ToeFSembed
            If ST.ToeFS < 1.0# Then
                ST.HasFailed = True
            Else
                ST.HasFailed = False
            End If
        Catch

        End Try
        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("    Perform checks for bearing capacity (partial factors may be included here)")

        GF_Back = 1.0#
        GF_wall = 1.0#

        ' The bearing check uses F_LP as the default wall and backfill factor, replaced by the
        ' custom bearing factors when they are enabled.
        GF_Back = UserCodeF.S(0).F_LP

        GF_wall = UserCodeF.S(0).F_LP


        If UserCodeF.S(0).UseCustomGravityWallFactors Then
            GF_Back = UserCodeF.S(0).F_gBackFill_Bearing
            GF_wall = UserCodeF.S(0).F_gWall_Bearing
        End If

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("    Backfill safety factor: factor_Wbackfill = " & GF_Back)
        MyScratch.WriteMSG("    Wall safety factor: factor_Wwall = " & GF_wall)
        MyScratch.WriteMSG("    ")

        NrBase_EQ = Wwall * TempUserCode.S(0).F_LP + Nres + Nres_SUP + FZ_friction - FY_EQwall - FY_EQsoil + FZdown_LL - FZup_LL + FZdown_FL - FZup_FL
        ' MrBaseU is the unfactored resisting moment with only the wall's own moment raised to
        ' F_LP. For example, MresW = 100 and F_LP = 1.35 add 35. It is kept for R.Mres_FU.
        MrBaseU = Mres + MresW * (TempUserCode.S(0).F_LP - 1.0#) + Mres_SUP + MRes_Zfriction + Mres_LL + Mres_FL
        Mnet_EQ = MrBaseU - Mdr

        ' Base reaction for bearing. Unlike the sliding sum, downward loads take the unfavorable
        ' factors F_LV or F_LP and upward loads take the favorable ones, which makes the vertical
        ' load on the base larger.
        NrBase_EQ = Wwall * GF_wall + Nres_soil * GF_Back
        NrBase_EQ = NrBase_EQ + Nres_SUP - Fuplift_water + Nres_water
        NrBase_EQ = NrBase_EQ + Nres_Loads * UserCodeF.S(0).F_LV - Ndr_Loads * TempUserCode.S(0).F_LVfavor
        NrBase_EQ = NrBase_EQ + FZdown_LL * UserCodeF.S(0).F_LV
        NrBase_EQ = NrBase_EQ - FZup_LL * UserCodeF.S(0).F_LVfavor
        NrBase_EQ = NrBase_EQ + FZdown_LP * UserCodeF.S(0).F_LP
        NrBase_EQ = NrBase_EQ - FZup_LP * UserCodeF.S(0).F_LPfavor
        ' Seismic uplift here takes only F_EQ, without the wall or backfill factor used in the
        ' sliding sum.
        NrBase_EQ = NrBase_EQ - FY_EQwall * UserCodeF.S(0).F_EQ
        NrBase_EQ = NrBase_EQ - FY_EQsoil * UserCodeF.S(0).F_EQ
        NrBase_EQ = NrBase_EQ + FZdown_FL * UserCodeF.S(0).F_LP
        NrBase_EQ = NrBase_EQ - FZup_FL * UserCodeF.S(0).F_LPfavor
        NrBase_EQ = NrBase_EQ + FY_SoilXY * GF_Back
        ' The edge friction is factored by FS_DriveActive when the code enables it, and by
        ' F_DriveEarth otherwise.
        If TempUserCode.S(0).UseCustomFS_DriveActive Then
            NrBase_EQ = NrBase_EQ + FZdfr_Edge * TempUserCode.S(0).FS_DriveActive
        Else
            NrBase_EQ = NrBase_EQ + FZdfr_Edge * TempUserCode.S(0).F_DriveEarth
        End If

        MyScratch.WriteMSG("    *Total base reaction (for the bearing capacity calculations): Nbase = Wwall + Nres_soil + Nres_SUP + Nres_water - Fuplift_water + Nres_Loads - Ndr_Loads + ")
        MyScratch.WriteMSG("                                                                 + FZdown_LL - FZup_LL + FZdown_LP - FZup_LP - FY_EQwall - FY_EQsoil + FZdown_FL - FZup_FL +")
        MyScratch.WriteMSG("                                                                 + FY_SoilXY + FZdfr_Edge = " & Math.Round(NrBase_EQ, 3) & UnitFL)
        MyScratch.WriteMSG("    ")

        ' Resisting moment for bearing, with the bearing wall and backfill factors and the
        ' unfavorable factors on load moments. The edge friction moment takes the same factor as
        ' the edge friction force above.
        MO_EQ_res = MresW * GF_wall
        MO_EQ_res = MO_EQ_res + Mres_SoilY * GF_Back
        MO_EQ_res = MO_EQ_res + Mres_SoilXY * GF_Back
        MO_EQ_res = MO_EQ_res + (Mres_LoadsX + Mres_LoadsY) * UserCodeF.S(0).F_LV
        MO_EQ_res = MO_EQ_res + Mres_FL * UserCodeF.S(0).F_LP
        MO_EQ_res = MO_EQ_res + Mres_LL * UserCodeF.S(0).F_LV
        MO_EQ_res = MO_EQ_res + Mres_LP * UserCodeF.S(0).F_LP
        If TempUserCode.S(0).UseCustomFS_DriveActive Then
            MO_EQ_res = MO_EQ_res + MRes_Zfriction * TempUserCode.S(0).FS_DriveActive
        Else
            MO_EQ_res = MO_EQ_res + MRes_Zfriction * TempUserCode.S(0).F_DriveEarth
        End If

        MyScratch.WriteMSG("    *Total resisting moment (for the bearing capacity calculations): MresTotal = MresW + Mres_SoilY + Mres_SoilXY + Mres_LoadsX + Mres_LoadsY + Mres_FL + ")
        MyScratch.WriteMSG("                                                                                + Mres_LL + Mres_LP + MRes_Zfriction = " & Math.Round(MO_EQ_res, 3) & UnitML)
        MyScratch.WriteMSG("    ")

        ' Driving moment for bearing. It matches the sliding sum except that the seismic moments
        ' take F_EQ alone.
        MO_EQ_dr = Mdr_SoilX
        MO_EQ_dr = MO_EQ_dr + (Mdrive_WaterX + Mdrive_WaterY - Mres_WaterX - Mres_WaterY) * TempUserCode.S(0).F_WaterDR
        MO_EQ_dr = MO_EQ_dr + M_EQsoil * UserCodeF.S(0).F_EQ
        MO_EQ_dr = MO_EQ_dr + M_EQwall * UserCodeF.S(0).F_EQ
        MO_EQ_dr = MO_EQ_dr + M_EQbackface * UserCodeF.S(0).F_EQ
        MO_EQ_dr = MO_EQ_dr + Mdr_FL * UserCodeF.S(0).F_LP
        MO_EQ_dr = MO_EQ_dr + Mdr_LL * UserCodeF.S(0).F_LV
        MO_EQ_dr = MO_EQ_dr + Mdr_LP * UserCodeF.S(0).F_LP
        MO_EQ_dr = MO_EQ_dr + (Mdr_LoadsX + Mdr_LoadsY) * UserCodeF.S(0).F_LV
        MO_EQ_dr = MO_EQ_dr + MDR_Edge

        MyScratch.WriteMSG("    *Total driving moment (for the bearing capacity calculations): Mdr = Mdr_SoilX + Mdrive_WaterX + Mdrive_WaterY - Mres_WaterX - Mres_WaterY + M_EQsoil + M_EQwall + ")
        MyScratch.WriteMSG("                                                                        + M_EQbackface + Mdr_FL + Mdr_LL + Mdr_LP + Mdrive_LoadsX + Mdrive_LoadsY + MDR_Edge = " & Math.Round(MO_EQ_dr, 3) & UnitML)
        MyScratch.WriteMSG("    ")

        Mnet_EQ = MO_EQ_res - MO_EQ_dr

        MyScratch.WriteMSG("    *Total net moment: Mnet = MresTotal - Mdr = " & Math.Round(Mnet_EQ, 3) & UnitML)
        MyScratch.WriteMSG("    ")

        'Calculation of eccentricity
        If NrBase_EQ <> 0 Then
            ' Resultant position for the bearing combination, measured from x0 in the same way as
            ' eX, with x0 used when the reaction is zero.
            eX_EQ = x0 - Mnet_EQ / NrBase_EQ
        Else
            eX_EQ = x0
        End If

        ' The bearing combination uses the same base extent found for the overturning and sliding
        ' check.
        xaU = XX1
        xbU = XX2

        MyScratch.WriteMSG("    Base stress(for the bearing capacity calculations)")
        MyScratch.WriteMSG("    ")

        ' The bearing combination totals are stored before its base stresses are computed.
        R.MyResults.Nbase_BC(MyN) = NrBase_EQ
        R.MyResults.MresTotal_BC(MyN) = MO_EQ_res
        R.MyResults.Mdr_BC(MyN) = MO_EQ_dr

        ' Peak base pressure for the bearing combination. It is the denominator of the first
        ' bearing factor below.
        qmaxXR = Calc_RT_Wall_BaseStresses(MyN, R, ST, DR_Side,
                                           MO_EQ_dr, MO_EQ_res, NrBase_EQ, eX_EQ, x0, y0, xaU, xbU)


        R.MyResults.qMax_BC(MyN) = qmaxXR

        MyScratch.WriteMSG("    Calculation of Bearing capacity safety factor (Bearing capacity critical combinations))")
        MyScratch.WriteMSG("    ")

        'Check bearing stress + factor of safety
        FSbearU = 0.0#
        Try

            ' The centre and width of the base are passed to the capacity routine.
            x0U = 0.5 * (xbU + xaU)
            BheelU = Math.Abs(xbU - xaU)

            ' Eccentricity from the base centre: half the width minus the net moment over the
            ' reaction. For example, a width of 4 with Mnet / N = 1.5 gives e = 0.5 and an
            ' effective width of 4 - 1 = 3.
            eheelU = (BheelU / 2.0#) - ((MO_EQ_res - MO_EQ_dr) / NrBase_EQ)
            BeffU = BheelU - 2.0# * eheelU
            ' A zero or negative effective width means the resultant lies outside the base. The
            ' exception sends control to the Catch, which leaves the factor at 0.
            If BeffU <= 0.0# Then Throw New Exception
            If NrBase <> 0.0# Then
                ' Load inclination in degrees from the horizontal and vertical base loads. For
                ' example, FXdr = 30 with a reaction of 30 gives 45 degrees.
                PhiU = Math.Atan(Math.Abs(FXdr / NrBase_EQ)) * 180.0 / Math.PI
            Else
                PhiU = 0.0#
            End If

            ' Ultimate bearing capacity for the bearing combination. This call passes False where
            ' the overturning and sliding call below passes True, and both pass the effective
            ' width last.
            FU_heel = RT_Wall_BearingCapacity_qU(MyN, x0U, BheelU, R.y(0), -0.51 * DR_Side, MyW, R, PhiU, True, False, ST, GWT, MySoils, MyB, TempUserCode, DS, MyU, False, UseCustomLineMode, BeffU)
            ' Capacity over the factored peak stress. For example, Qu = 600, qmax = 200 and
            ' F_Bearing = 1.5 give 2.
            FSbearU = FU_heel / (qmaxXR * UserCodeF.S(0).F_Bearing)
            MyScratch.WriteMSG("    ")
            MyScratch.WriteMSG("    ** Bearing capacity safety factor: FSbear_FU = Qu / qmax = " & Math.Round(FSbearU, 3))
            MyScratch.WriteMSG("    ")

        Catch
            FSbearU = 0.0#
        End Try

        ' Stored whether or not the check succeeded, so values from a failed check remain as they
        ' were when it stopped.
        R.MyResults.eXX_BC(MyN) = eheelU
        R.MyResults.B_BC(MyN) = BheelU
        R.MyResults.Qu_BC(MyN) = FU_heel
        R.MyResults.FSbear_BC(MyN) = FSbearU

        MyScratch.WriteMSG("    Calculation of Bearing capacity safety factor (Overturning and sliding critical combinations))")

        FSbear = 0.0#
        'Check bearing stress + factor of safety
        Try

            ' The same bearing check, repeated with the overturning and sliding reaction, moments,
            ' horizontal push and peak stress.
            x0E = 0.5 * (xb + xa)
            B_heel = Math.Abs(xb - xa)

            e_heel = (B_heel / 2.0#) - ((MresTotal - Mdr) / NrBase)
            Beff = B_heel - 2.0# * e_heel
            If Beff <= 0.0# Then Throw New Exception
            If NrBase <> 0.0# Then
                phiE = Math.Atan(Math.Abs(FXdr / NrBase)) * 180.0 / Math.PI
            Else
                phiE = 0.0#
            End If

            F_heel = RT_Wall_BearingCapacity_qU(MyN, x0E, B_heel, R.y(0), -0.51 * DR_Side, MyW, R, phiE, True, False, ST, GWT, MySoils, MyB, TempUserCode, DS, MyU, True, UseCustomLineMode, Beff)
            FSbear = F_heel / (qmaxX * UserCodeF.S(0).F_Bearing)

            MyScratch.WriteMSG("    ")
            MyScratch.WriteMSG("    ** Bearing capacity safety factor: FSbear = Qu / qmax = " & Math.Round(FSbear, 3))

            ' Unlike the bearing combination, the capacity and factor for this set are stored only
            ' when the check completes.
            R.MyResults.Qu(MyN) = F_heel
            R.MyResults.FSbear(MyN) = FSbear

        Catch
            FSbear = 0.0#
        End Try

        'Calculate stresses
        qmaxX = Calc_RT_Wall_BaseStresses(MyN, R, ST, DR_Side,
                                          Mdr, MresTotal, NrBase, eX, x0, y0, xa, xb)

        ' The governing bearing factor is the smaller of the two checks, so a check that threw and
        ' left 0 makes the result 0.
        ST.FS_Bearing = Math.Min(FSbearU, FSbear)

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("    ** The Bearing capacity safety factor is FS_Bearing = Min(FSBear_FU, FSBear)= " & Math.Round(ST.FS_Bearing, 3))


        Dim foundMV As Boolean, Mheel As Object, Vheel As Object
        Try
            ' ReDim Preserve grows the per-stage heel arrays to reach MyN while keeping earlier
            ' stages. The entry is zeroed first, so it stays 0 when no heel values are found.
            ReDim Preserve R.Mheel(MyN)
            ReDim Preserve R.Vheel(MyN)
            R.Mheel(MyN) = 0.0#
            R.Vheel(MyN) = 0.0#
            ' The heel moment and shear include the back-edge vertical friction FZdfr_Edge.
            foundMV = Calc_RT_HeelMV(MyN, R, MyW.gConc, Mheel, Vheel, FZdfr_Edge, False, MyU, DS.Supports, Windex)
            If foundMV Then
                R.Mheel(MyN) = Mheel
                R.Vheel(MyN) = Vheel
            End If

        Catch

        End Try

        Dim Mtoe As Object, Vtoe As Object
        Try
            ' The toe arrays are grown and zeroed in the same way, and the toe calculation passes
            ' 0 where the heel one passes the edge friction.
            ReDim Preserve R.Mtoe(MyN)
            ReDim Preserve R.Vtoe(MyN)
            R.Mtoe(MyN) = 0.0#
            R.Vtoe(MyN) = 0.0#
            foundMV = False
            foundMV = Calc_RT_ToeMV(MyN, R, MyW.gConc, Mtoe, Vtoe, 0.0#, False, MyU, DS.Supports, Windex)
            If foundMV Then
                R.Mtoe(MyN) = Mtoe
                R.Vtoe(MyN) = Vtoe
            End If
        Catch

        End Try

        Try
            ' Stores the final stage totals on R. Any failure here is swallowed, so later entries
            ' of the list may not be written.
            R.BaseShear(MyN) = BaseShear
            R.FXres_Piles(MyN) = RvEQudl
            R.FXres(MyN) = FXres
            R.FXres_Key(MyN) = FXresKey
            R.FXres_SUP(MyN) = FXres_SUP
            R.FXdr(MyN) = FXdr
            R.Nrbase(MyN) = NrBase
            R.Nres(MyN) = Nres
            R.Mres(MyN) = Mres
            R.Mdr(MyN) = Mdr
            R.QbaseMax(MyN) = qmaxX
            R.Qmax(MyN) = F_heel

            R.Nrbase_FU(MyN) = NrBase_EQ
            R.Mres_FU(MyN) = MrBaseU
            R.Qmax_FU(MyN) = FU_heel

            ' R.Wwall is a single value, so each stage overwrites the weight stored by the
            ' previous one.
            R.Wwall = Wwall


            ' Removes the pile reaction added earlier, keeping only the other horizontal
            ' resistances, clamped to be no less than 0.
            tempX = FXres - RvEQudl
            tempX = Math.Max(tempX, 0)
            ' The horizontal push left over after those resistances, clamped to be no less than 0.
            ' For example, FXres = 50 with RvEQudl = 20 leaves 30, and FXdr = 45 then gives 15.
            tempTB = Math.Max(FXdr - tempX, 0)
            R.tBase(MyN) = tempTB

        Catch

        End Try

        Nloads = Nloads

    End Sub

End Module
