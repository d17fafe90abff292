Option Strict Off
Option Explicit On

Partial Module MOD_PARATIE


    'retrurns FS of overall toe stability assuming safe surface_quiet version that only makes calculations
    'calculates toe stability as Fpassive / FxDrive
    'TRUE ERROR IS THAT IT USES THE DRIVING PRESSURE ON THE ACTIVE SIDE OF THE WALL THEREBY OVER-ESTIMATING 
    'DRIVING :-(
    Public Function FSparatie_TrueVsActive(ByRef MyN As Integer, _
        ByRef ST As Stage, _
        ByRef MyWactual As Wall, _
        ByRef Windex As Integer, _
        ByRef MyI As ProjectInformation, _
        ByRef DS As DesignSection, _
        ByRef MyGWTY As GroundWater, _
        ByRef MySoils() As Soil, _
        ByRef MyB As Boring, _
        ByRef tempUserCode As General_SoilCode, _
        ByRef TXT_Up As Object, ByRef FXavailable As Double, _
        ByRef FXmobilized As Double, _
        ByRef UseCustomLineMode As Boolean) As Double
        ' Builds a working copy of the wall and sets up springs and driving pressures on it. It
        ' then returns the ratio of the soil force on the wall passed in (E_res) to that on the
        ' copy (E_pri), rounded to 3 decimals. FXmobilized and FXavailable are outputs and are
        ' overwritten on every call. A return of -1 means neither force could be computed; 10
        ' means only the wall passed in gave a force.
        Dim MyWtemp As Wall = Nothing
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'define variables for calculating toe mobilized stability (Fpassive soil / Factive>0 soil)
        'global variables are: Fpass.soil.avail, Fact.soil.mobz>0, FS.activetrue and should be 
        'provided by a prior calculation giving FS_PASSIVEsurf and D.Passive.Toe
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim NotWallTopWaterSurface As Boolean
        Dim NotWallBottomWaterSurface As Boolean
        Dim ActiveK As Boolean
        Dim WedgeSolution As Boolean
        Dim Angle1 As Double
        Dim DR_driving As Integer
        Dim i As Integer
        Dim DrivingSideError As Boolean
        Dim ATANofSurfAngle As Double
        Dim DKa_Left As Double
        Dim DKa_Right As Double
        Dim FS_Passive As Double 'as Pass.avail FS.passive soil/ FXact soil > 0.
        Dim Fx_resist As Double  'Fpass.soil / FSpassive
        Dim FXall_drive As Double 'Driving forces x FS
        Dim FXsupportSUM As Double 'sum of support forces
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Section to calculate and account for supports and loads as surcharge
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim FXsupp_unfactored() As Double
        Dim iMult As Integer
        Dim FXsum_line_active As Double 'the active parts of linear loads
        Dim FXsum_line_resistance As Double 'resistance parts of linear loads
        Dim FXsum_line_drive() As Double 'active surcharge loads axial
        Dim FXsum_line_resist() As Double 'passive surcharge axial
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim iStartStage As Integer
        Dim El_top As Double, El_bot As Double
        Dim i_top As Double, i_bot As Double
        Dim E_top As Double, E_bot As Double
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'for wall block elastic loads defined in excel
        '''''''''''''''''''''''''''''''
        'this was only calculated on the right side
        '''''''''''''''''''''''''''''
        Dim dn As Double
        Dim sumQpres As Double
        Dim sumEQ As Double 'eq loads 
        Dim sum_watL As Double
        Dim sum_watR As Double 'same as sum_watL
        Dim FX_tot As Double
        Dim Elevation_Water_Surface_Left As Double
        Dim Elevation_Water_Surface_Right As Double
        Dim FX_SoilDriveActive As Double
        Dim FX_SoilResistancePassive As Double
        'default passive mobilization to 10 i.e. no passive  mobilized needed
        'first define shortcut variables for better readibility.

        FSparatie_TrueVsActive = -1
        Dim ECHO_message As String
        Dim tempSpace1 As String = vbTab & vbTab
        ECHO_message = ""
        Dim endstage As Integer
        ' The copy is built for the last stage index of the section, not for MyN; the per-stage
        ' calls below are the ones that use MyN.
        endstage = DS.Stages.GetUpperBound(0)

        ' If CopyWall throws, the exception text is shown in a message box and execution carries
        ' on with whatever MyWtemp holds.
        Try
            'select the correct wall
            CopyWall(MyWactual, _
                MyWtemp, _
                endstage, _
                True, _
                True, _
                True, _
                True, _
                True, _
                DS, _
                False, _
                0, _
                True, _
                True, _
                True, _
                Windex, _
                True)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        'temporarily setup Bwall angles for calculations
        'MESS:CALCULATIONS INDICATE THAT IF there is at least one surcharge ACTIVE
        'then the mobilization and allowable values are the same..

        If MyWtemp.WallType <> 7 Then
            ' BL and BR are sized from M but filled only up to Nd, so Nd must not exceed the upper
            ' bound of M. Asin(1) is pi/2, a 90 degree angle at every node. Type 7 walls skip this
            ' and get their angles from Set_RT_Wall_Angles further down.
            ReDim MyWtemp.BL(MyWtemp.M.GetUpperBound(0))
            ReDim MyWtemp.BR(MyWtemp.M.GetUpperBound(0))
            For i = 0 To MyWtemp.Nd
                MyWtemp.BL(i) = Math.Asin(1)
                MyWtemp.BR(i) = Math.Asin(1)
            Next i
        End If

        'Add active spring to wall so that driving pressures may be calculated renmember to remove active spring
        'from structural elements to avoid unwanted end reactions.
        Call Activate_Springs(MyN, MyWtemp, ST, DS, Windex)

        'Set up active soil spring properties
        Call SetUp_SoilSpringStrengthsOneStage(MyN, MyB, MyWtemp, ST, MyGWTY, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)

        'set up effective stress passive pressures
        Call SV_Springs(MyN, MyWtemp)

        'Now with correct spring orientation1} find driving and resisting pressures.
        Call SetUp_SPRpressures(MyN, MyWtemp, ST)

        ' These flags are reset here because the branches below only ever set WedgeSolution to
        ' True, and the conventional Ka block runs whenever it stays False.
        ActiveK = False
        WedgeSolution = False
        DrivingSideError = False
        'Find driving side based on elevations

        MyWtemp.iExc(MyN) = Find_iExc(MyW:=MyWtemp, myST:=ST)
        MyWtemp.iSur(MyN) = Find_iSur(MyW:=MyWtemp, myST:=ST)
        ' DrivingSide is evaluated only for the left wall, or for the right wall when the section
        ' uses one; in any other case DR_driving keeps its default of 0. For the right wall, the
        ' record passed as STR is DS.Stages(MyN), while ST is still passed as the main stage.
        If Windex = 0 Then
            DR_driving = DrivingSide(MyN:=MyN, MyW:=MyWtemp, myST:=ST, MySTF:=ST, GWT:=MyGWTY, MyB:=MyB, _
                MyU:=MyI.UnitSystem, MySoils:=MySoils, tempUserCode:=tempUserCode, _
                DS:=DS, Windex:=Windex, UseCustomLineMode:=UseCustomLineMode)
        ElseIf Windex = 1 And DS.UseRightWall = True Then
            DR_driving = DrivingSide(MyN:=MyN, MyW:=MyWtemp, myST:=ST, MySTF:=DS.Stages(MyN), GWT:=MyGWTY, MyB:=MyB, _
                MyU:=MyI.UnitSystem, MySoils:=MySoils, tempUserCode:=tempUserCode, _
                DS:=DS, Windex:=Windex, UseCustomLineMode:=UseCustomLineMode)
        End If


        ' A zero result is treated as driving toward the left (-1), so the code below never sees
        ' 0. i is set to the opposite sign of DR_driving.
        If DR_driving = 0 Then DR_driving = -1
        If DR_driving = -1 Then i = 1
        If DR_driving = 1 Then i = -1
        Calc_Message = "Calculate FS True/Active Stage " & CStr(MyN) & " Calculations ****************************" & vbCrLf
        Calc_Message = Calc_Message + "Conventional: Driving Pressure Calculations Check if Wedge Solution must be used" & vbCrLf
        Try
            ' The new message goes in front of the existing text, so the newest step shows at the
            ' top. TXT_Up is late bound, and any failure to write or refresh it is swallowed, so
            ' the calculation goes on without the log.
            TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
        Catch ex As Exception
        End Try

        ' The third argument of SingleStageSurfaceAlpha selects the left side when True; a
        ' positive DR_driving means the right side drives.
        If DR_driving > 0 Then
            'we are on the right side
            ActiveK = SingleStageSurfaceAlpha(Angle1, ST, False) 'true for left side
        Else
            ActiveK = SingleStageSurfaceAlpha(Angle1, ST, True) 'true for left side
        End If
        'ignores all choices concerning layered soils using left use conventional layered/wedge solution
        '1. if single surface then check to determine if angle = atan(surface). For Boussinesq solution only


        'consider first Boussinesq solution 
        If ActiveK = True And Angle1 <> 0 Then
            'freeze the angle of this wall for all moving cases.
            '2. calculate Activeness based on one surface and C1.C2 approach and determine coefficient Kact 
            'Calc Kact one surface and Boussinesq solution or use coefficient directly if atan(surface) = angle frictionless
            Calc_Message = "Wall: Driving pressures with single surface angle and Ka equation." & CStr(MyN) & vbCrLf
            Try
                TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                TXT_Up.Refresh()
            Catch ex As Exception
            End Try
            WedgeSolution = True
            ECHO_message = ""
            Call Drive_Ka_Alpha_DFR(MyN, MyWtemp, ST, DR_driving, Angle1, 0, False, True, ECHO_message, tempSpace1)

        Else
            ' A single surface whose angle rounds to zero at 3 decimals needs no wedge and falls
            ' through to the conventional Ka block. The empty branch is what keeps it out of the
            ' wedge search.
            If ActiveK = True And Math.Round(Angle1, 3) = 0.0# Then
            Else
                'in all other cases if angle <> 0 then must use a wedge solution
                If Windex = 0 Then
                    'use left side definitions
                    Calc_Message = "Left wall: Driving pressures wedge solution under progress for stage " & CStr(MyN) & vbCrLf
                    Try
                        TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                        TXT_Up.Refresh()
                    Catch ex As Exception
                    End Try
                    ' ActiveK is overwritten with the result of the wedge search. WedgeSolution
                    ' stays False on this path, so the conventional Ka block below still runs
                    ' afterwards. When Windex is 1 but the section has no right wall, neither
                    ' branch runs and ActiveK keeps its earlier value.
                    ActiveK = Check_Slope_Active_Solution(MyN, MyWtemp, MyGWTY, 1.0#, ST, ST, DR_driving, _
                        MyWtemp.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, TXT_Up, UseCustomLineMode)
                ElseIf Windex = 1 And DS.UseRightWall = True Then
                    'use right side definitions
                    Calc_Message = "Right wall: Driving pressures wedge solution under progress for stage " & CStr(MyN) & vbCrLf
                    Try
                        TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                        TXT_Up.Refresh()
                    Catch ex As Exception
                    End Try
                    ActiveK = Check_Slope_Active_Solution(MyN, MyWtemp, MyGWTY, 1.0#, ST, DS.Stages(MyN), DR_driving, _
                        MyWtemp.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, TXT_Up, UseCustomLineMode)
                End If
            End If

        End If 'and finds if conventional solution can be used for active side pressures

        If WedgeSolution = False Then
            Calc_Message = "Stage " & CStr(MyN) & " Calculations " & vbCrLf
            Calc_Message = Calc_Message & "Conventional: Active Driving Pressure Calculations" & vbCrLf
            Try
                TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                TXT_Up.Refresh()
            Catch ex As Exception
            End Try
            'driving Ka solution selects which wall correct active driving pressures
            Call Drive_Ka(MyN, MyWtemp, DR_driving)
            ' For ordinary walls, wall friction is recalculated only when the stage asks for it.
            ' Type 7 walls always take their angles from their own RT_Wal entry and use the Bwall
            ' friction routine.
            If MyWtemp.WallType <> 7 Then
                If ST.UseWallFRA Then
                    Call Drive_ReCALC_WallFriction(MyN, DR_driving, MyWtemp, ST, ECHO_message, tempSpace1)
                End If
            ElseIf MyWtemp.WallType = 7 Then
                Call Set_RT_Wall_Angles(DS.RT_Wal(Windex), MyWtemp)
                Call Drive_ReCALC_WallFriction_With_Bwall(MyN, DR_driving, MyWtemp, ST, False, True, ECHO_message, tempSpace1)
            End If


            'this sub looks at soft clays only to adjust driving pressures.
            'need to consider how to work into total driving pressures
            Call Drive_ShMIN_Clays(MyN, MyWtemp, DR_driving, ST, MyB, True, MySoils, tempUserCode, ECHO_message, tempSpace1)


        Else
            'driving pressures are not known because the Kact depends on geometry
            'From  above Drive_Ka_Alpha_DFR is used where Windex = 0 or 1 for correct wall

        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'NEED TO ACCOUNT FOR MYWtemp or MyWactual POSSIBLE# Of CORRECT MODULUS OF REACTION IF STRUCTURAL
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'WE CONSIDER Ka AND PASSIVE FULLY MOBILIZED th FS =1 IF NOW KA REALY CHAGES TRUE 
        FXmobilized = 0
        FXavailable = 0


        ''''''''''''''''''''''''''''''''''''''''
        'CALCULATE ELEVATION OF WATER SURFACE LEFT OR RIGHT AS APPLICABLE
        ''''''''''''''''''''''''''''''''''''''''''''
        Dim E_pri As Double
        ' E_pri is taken from the working copy that carries the active springs and driving
        ' pressures, and E_res from the wall passed in. Any exception counts as a zero force,
        ' which the checks below treat as not calculated.
        Try
            E_pri = SoilForceOnWallSide(MyWtemp, MyN, 0, 100, True, DR_driving, True, _
                ST.WallBottomActive)
        Catch ex As Exception
            E_pri = 0
        End Try

        Dim E_res As Double
        Try
            E_res = SoilForceOnWallSide(MyWactual, MyN, 0, 100, True, DR_driving, True, _
                ST.WallBottomActive)
        Catch ex As Exception
            E_res = 0
        End Try

        ' Worked number: E_res 150 and E_pri 120 give 1.25. If E_pri is zero but E_res is not, the
        ' result is capped at 10 and FXavailable stays 0. If E_res is zero and E_pri is not, the
        ' else branch returns 0.
        If E_pri = 0 And E_res = 0 Then
            FSparatie_TrueVsActive = -1
            'meaning it is not calculated properly
        ElseIf E_res <> 0 And E_pri = 0 Then
            FSparatie_TrueVsActive = 10
            FXmobilized = E_res
        Else
            FSparatie_TrueVsActive = Math.Round(E_res / E_pri, 3)
            FXmobilized = E_res
            FXavailable = E_pri
        End If


    End Function
    ''' <summary>
    ''' Overall horizontal equilibrium factor for one wall and stage: factored soil resistance
    ''' divided by the sum of factored driving actions from soil, net water, line loads, seismic
    ''' loads, strip loads and supports. Returns 100 when the wall is inactive or the driving sum is
    ''' zero. Any runtime error jumps to the label at the end and returns the value assigned so far,
    ''' which is 0 if none.
    ''' </summary>
    Public Function FS_PassiveCheckAllWall(ByRef DS As DesignSection, ByRef DR_Side As Integer, ByRef MyN As Integer, ByRef Windex As Integer, ByRef tempECHO As String,
            ByRef tempSpace1 As String, ByRef tempUserCode As General_SoilCode) As Double
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'define variables for calculating toe mobilized stability (Fppassive soil / Factive>0 soil)
        'global variables are: Fpass.soil.avail, Fact.soil.mobz>0, FS.activetrue and should be 
        'provided by a prior calculation giving FS_PASSIVEsurf and D.Passive.Toe
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error GoTo FSactUnkComplete
        'Prepare
        FS_PassiveCheckAllWall = 0.0#
        'Ask if stage active
        If Windex = 0 Then
            ' Only Windex 0 and 1 are checked for activity; any other index goes on to the sums
            ' without this check.
            tempECHO = tempECHO & tempSpace1 & "* Sum overall horizontal driving forces minus resistances according to Design approach specifications for left wall, stage " & CStr(MyN) & vbCrLf
            If DS.Stages(MyN).WallIsActive = False Then
                FS_PassiveCheckAllWall = 100
                tempECHO = tempECHO & tempSpace1 & vbTab & "* Left wall is not active on this stage." & vbCrLf
                Exit Function
            End If
        ElseIf Windex = 1 Then
            tempECHO = tempECHO & tempSpace1 & "* Sum overall horizontal driving forces minus resistances according to Design approach specifications for right wall, stage " & CStr(MyN) & vbCrLf
            If DS.StagesR(MyN).WallIsActive = False Then
                FS_PassiveCheckAllWall = 100
                tempECHO = tempECHO & tempSpace1 & vbTab & "* Right wall is not active on this stage." & vbCrLf
                Exit Function
            End If
        End If
        Dim munit1 As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

        'CalcOK is true to indicate that the stage calculations for all wall sections indicate that passive condition is OK.
        'it is false if the calculations are not correct or if passive condition cannot be mobilized.
        'criteria for the FS_passive calculation are as follows.
        'FS_passive  = FXpassive / FXactive(FS_driveEarth)
        'sum of driving forces    -user defined DR can be unity or have a>1 mobilization factor on active side FS_driveEarth (actual* driving factor)>=0*
        'sum of resisting forces  -user defined RES FS_Res>=0
        'actual earth passive*res =Earth active *FS_drive.earth ....>   actual earth passive = sum of actives *     
        'FS.pass= Fpassive/Fact x (FS_drive.earth = 1.0 since it cancels out) since in the future we must check Fp,soil/Fp line or Fpsoil/Fp all loads this approach makes sense
        'FS.PASS = Fpa.soil/Fa.soil*FS_Driveearth.factor / FS_Res for single wall with FS_driveearth.factor = 1
        'F_pass.soil*FS_DR = Fpass*FS_Res so FPass.soil/Fa.soil = fs_res so compare to FS_res 
        'ignore all others. To check multiple other forces compare Fpass.soil/FS_res>=Fp.line/FS_drive OR  FS_res>=FS_DR FP.soil/Fp.line
        'therefore Fp.soil*FS_DR>=Fp.line*Fpres
        'Now we must find the sum of driving forces or (water, line-loads, supports and soil for ALL WALLS
        'once that is found then A set of functions will find FS_pass = 1 + (FS_active-1) SUM_vertical(iwall) *
        ' Fact_eq_load SUM_vertical(iwall)*Pact_eq(wall)x(Res) + SUM_supports actionF - FXact
        'if FAct1+(FS_act)*FXacteq1 >= Fpass1 + (a-1)Fa1 or if FS_act check the ratio and update maybe eventually have an FSactmob1 for each eq_load value donot lose FPact1 though as this is main driving force
        'on the line or strip load, therefore apply PFactdrive to surface and each eq_load these will take care of driving.
        'So for passive = passive factor applied to Fpass soil mob and lineloads this is always smallest value of F_soil = Fpass soil, F_pass line-loads, pass F_line-loads etc
        'then the function takes all the surch or elastic soil effect * 1 on all sides and the P_active.force,lines & supports act (changes factors)
        'Set up a new variable FPass = FSactive(mobilized)*Sum_activeforces - Sum_driving forces
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        'define temporary boole for driving forces
        Dim user_res As Double 'if user_RES changes to 1 set UserNDR .4,PsRESp = 0
        'on the ACTIVE side actual Active driving / FxActive must be less than Fp.mob/FXp.avail..
        Dim FS_PassiveMobilized As Double 'as Pass.avail FS.passive soil/ FXact soil > 0.
        Dim Fx_resist As Double  'Fpass.soil / FSpassive
        Dim FXall_drive As Double 'Driving forces x FS
        Dim FXsupportSUM As Double 'sum of support forces
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        'section to calculate and account for supports and loads as surcharge
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim FXsupp_unfactored() As Double
        Dim iMult As Integer
        Dim FXsum_line_active As Double 'the active parts of linear loads
        Dim FXsum_line_resistance As Double 'resistance parts of linear loads
        Dim FXsum_line_drive() As Double 'active surcharge loads axial
        Dim FXsum_line_resist() As Double 'passive surcharge axial
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim dL As Double
        Dim EL_wat_topLeft As Double
        Dim EL_wat_topRIGHT As Double
        Dim iStartStage As Integer
        Dim El_top As Double, El_bot As Double
        Dim i_top As Double, i_bot As Double
        Dim E_top As Double, E_bot As Double
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'for wall block elastic loads defined in excel
        '''''''''''''''''''''''''''''''''''''''
        Dim dn As Double
        Dim sumQpres As Double
        Dim sumEQ As Double 'eq loads 
        Dim sum_watL As Double
        Dim sum_watR As Double 'same as sum_watL
        Dim sum_watNet As Double 'net water force
        Dim FX_tot As Double
        Dim Elevation_Water_Surface_Left As Double
        Dim Elevation_Water_Surface_Right As Double
        Dim FS_ActiveMobilized As Double
        Dim FX_SoilDriveActive As Double
        Dim FX_SoilResistancePassive As Double
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        'default passive mobilization to 10 i.e. no passive  mobilizdd needed
        'first define short cut variables for better readibility.

        'add sur forces and soil.ok() and sum drive water and resist forces and stage supports and eq loads
        '****************************************************************************************
        'First find support(0) # of supports ,>0 sum up all drive or FXsup defined as negative (+)= to move right
        '****************************************************************************************
        ''''''''''''''''''''''''''''''''''''''''''
        'equivalent concentrated supports and daily supports
        ' if DS.SupportsConc() forces are horizontal or angle then same for columns
        '''''''''''''''''
        Dim ii As Integer, jj As Integer
        Dim WallTopActive As Double
        Dim WallBottomActive As Double

        ' Without supports, FXsupportSUM stays 0. The line load arrays are also sized here, and
        ' they are sized again when line loads exist.
        If DS.Supports Is Nothing = False Then
            tempECHO = tempECHO & tempSpace1 & "* Calculate horizontal support actions (unfactored)." & vbCrLf
            ReDim FXsupp_unfactored(DS.Supports.GetUpperBound(0))
            ReDim FXsum_line_drive(DS.Supports.GetUpperBound(0))
            ReDim FXsum_line_resist(DS.Supports.GetUpperBound(0))
            For ii = 0 To DS.Supports.GetUpperBound(0)
                If DS.Supports(ii).IsActive(MyN) = True Then
                    iMult = 1
                    ' Down forces and right moments enter with a negative sign and all other types
                    ' with a positive sign; DR_Side then turns the sign toward the driving
                    ' direction.
                    Select Case DS.Supports(ii).Type
                        Case SupportForce_Orientation_Type.Conc_Down_Force 'positive down
                            iMult = -1
                        Case SupportForce_Orientation_Type.Conc_Up_Force 'positive up
                            iMult = 1
                        Case SupportForce_Orientation_Type.Conc_General_Angle 'all forces positive will move to the right
                            iMult = 1
                        Case SupportForce_Orientation_Type.Daily_General_Angle 'all forces positive will move to the right
                            iMult = 1
                        Case SupportForce_Orientation_Type.Conc_Moment_Right
                            iMult = -1
                        Case SupportForce_Orientation_Type.Conc_Moment_Left
                            iMult = 1
                    End Select

                    'DR_Side is set so that +c rotation has drive side as negative + ca rotation has drive side as + assuming clear part1 both sides of wall
                    If DS.UseRightWall = False Then
                        'note the Windex = 0 means left wall only so DR_side is always multiplied with ok
                        FXsupp_unfactored(ii) = iMult * DR_Side * DS.Supports(ii).Fx(MyN) * Math.Cos(DS.Supports(ii).Angle * Math.PI / 180.0#) / DS.Supports(ii).S 'per m in 2D
                    ElseIf DS.UseRightWall = True Then
                        ' Horizontal component per unit run is Fx x cos(angle) / S. Worked number:
                        ' Fx 300, angle 20 degrees and S 2.5 give 300 x 0.940 / 2.5 = 112.8 before
                        ' the signs are applied.
                        Dim CosAngle As Double
                        CosAngle = Math.Cos(DS.Supports(ii).Angle * Math.PI / 180.0#)
                        ' Here the numeric type replaces the first Select. Types 0, 1 and 3
                        ' recompute iMult, and only type 0 is negative. Types 2, 4 and 5 keep the
                        ' iMult set above.
                        Select Case DS.Supports(ii).Type
                            Case 0, 1, 3 'Conc down, Conc_Up and Conc_General forces are applied
                                'there will be not be wall defined since type is other danger in selecting right wall
                                'consider only support force on left wall as end support is shared
                                'for Daily general angle same problem as above we have 2 WalllIndex and DS.WallIndexEnd so that one half support is on left and other half on right wall
                                'both halves get applied to wall and right side stage.
                                If DS.Supports(ii).WallIndexEnd < 0 Then
                                    iMult = 1
                                    If DS.Supports(ii).Type = 0 Then iMult = -1
                                    If DS.Supports(ii).WallIndex = Windex Then
                                        FXsupp_unfactored(ii) = iMult * DR_Side * DS.Supports(ii).Fx(MyN) * CosAngle / DS.Supports(ii).S 'per m in 2D
                                        tempECHO = tempECHO & tempSpace1 & vbTab & "* Support " & CStr(ii) & " applied at wall, FXsup = " & CStr(Math.Round(FXsupp_unfactored(ii), 3)) & " " & munit1 & vbCrLf
                                    End If
                                Else
                                    iMult = 1
                                    If DS.Supports(ii).Type = 0 Then iMult = -1
                                    If Windex = DS.Supports(ii).WallIndex Then
                                        'apply to the left on Windex = 1 for right wall
                                        FXsupp_unfactored(ii) = iMult * DR_Side * DS.Supports(ii).Fx(MyN) * CosAngle / DS.Supports(ii).S 'per m in 2D
                                        tempECHO = tempECHO & tempSpace1 & vbTab & "* Support start " & CStr(ii) & " applied at wall, FXsup = " & CStr(Math.Round(FXsupp_unfactored(ii), 3)) & " " & munit1 & vbCrLf
                                    ElseIf Windex = DS.Supports(ii).WallIndexEnd Then
                                        FXsupp_unfactored(ii) = -iMult * DR_Side * DS.Supports(ii).Fx(MyN) * CosAngle / DS.Supports(ii).S 'per m in 2D
                                        tempECHO = tempECHO & tempSpace1 & vbTab & "* Support end " & CStr(ii) & " applied at wall, FXsup = " & CStr(Math.Round(FXsupp_unfactored(ii), 3)) & " " & munit1 & vbCrLf
                                    End If
                                End If
                            Case 2, 4, 5 'just add forces like with Daily_General_Angle so long as windex corrects for wall otherwise ignore support on other wall
                                If DS.Supports(ii).WallIndex = Windex Then
                                    FXsupp_unfactored(ii) = iMult * DR_Side * DS.Supports(ii).Fx(MyN) * CosAngle / DS.Supports(ii).S 'per m in 2D
                                    tempECHO = tempECHO & tempSpace1 & vbTab & "* Support " & CStr(ii) & " applied at wall, FXsup = " & CStr(Math.Round(FXsupp_unfactored(ii), 3)) & " " & munit1 & vbCrLf
                                End If
                        End Select
                    End If
                    ' Supports that do not act on this wall keep 0 from ReDim, so they add
                    ' nothing. The sum is unfactored; F_DriveEarth is applied when it enters
                    ' FXall_drive.
                    FXsupportSUM = FXsupportSUM + FXsupp_unfactored(ii) 'this is  not a factored value to be multiplied below by FX.total,dr


                End If
            Next ii
            tempECHO = tempECHO & tempSpace1 & vbTab & "* Total actions due to supports FXsupports = " & CStr(Math.Round(FXsupportSUM, 3)) & munit1 & vbCrLf
        End If
        '*************************************************************************************************
        'Also this does not consider more than 1 line load set per stage ok.(return this point to previous sets)
        '*************************************************************************************************

        If DS.LineLoads Is Nothing = False Then
            ReDim FXsum_line_drive(DS.LineLoads.GetUpperBound(0))
            ReDim FXsum_line_resist(DS.LineLoads.GetUpperBound(0))
            For jj = 0 To DS.LineLoads.GetUpperBound(0)
                ' Only loads active in this stage and attached to this wall are counted. Px x
                ' DR_Side < 0 means the load pushes against the driving direction and counts as
                ' resistance; zero counts as driving. Both sums take the magnitude of Px times the
                ' factor returned by LoadFactor_LineLoad.
                If DS.LineLoads(jj).IsActive(MyN) = True And DS.LineLoads(jj).WallIndex = Windex Then
                    ''''''''''''''''
                    'LOOK AT FX TOTAL ISSUE MULTIPLIES IT BY PER METER OH WELL ?????
                    ''''''''
                    Dim FXtotal_drive As Double = LoadFactor_LineLoad(MyN, _
                        DS.LineLoads(jj), jj, _
                        DS, DS.Stages(MyN), tempUserCode, _
                        0, tempECHO, DR_Side, False, tempUserCode.S(0).F_DriveEarth, tempSpace1)

                    If DS.LineLoads(jj).Px(MyN) * DR_Side < 0.0# Then
                        FXsum_line_resist(jj) = Math.Abs(DS.LineLoads(jj).Px(MyN) * FXtotal_drive)
                    Else
                        FXsum_line_drive(jj) = Math.Abs(DS.LineLoads(jj).Px(MyN) * FXtotal_drive)
                    End If
                End If
                ' The sums run over every load; skipped loads still hold 0 from ReDim.
                FXsum_line_active = FXsum_line_active + FXsum_line_drive(jj)
                FXsum_line_resistance = FXsum_line_resistance + FXsum_line_resist(jj)
            Next jj
        End If

        tempECHO = tempECHO & tempSpace1 & vbTab & "* Linear loads on wall factored results Drive FX.line= " & CStr(Math.Round(FXsum_line_active, 3)) & _
            ", resisting force FXres.line = " & CStr(Math.Round(FXsum_line_resistance, 3)) & " " & munit1 & vbCrLf

        'driving or resisting side of active side soil + lineload equations are automatically corrected but not the calculation of resistance forces.
        ''''''''''''''''''''''''''''''
        'surcharge STRIP P added to all! total active factors. (positioning strip loads on one wall only
        'so if windex = 1 then do not apply to wall 0 if windex = 0 then do not apply to right side
        '''''''''''''''''''''''''''''
        If Windex = 0 Then
            ' Active elevations come from the stage record of the wall being checked. Find_iAtEL
            ' turns them into the node positions used as loop bounds below.
            WallTopActive = DS.Stages(MyN).WallTopActive
            WallBottomActive = DS.Stages(MyN).WallBottomActive
        End If
        If Windex = 1 Then
            WallTopActive = DS.StagesR(MyN).WallTopActive
            WallBottomActive = DS.StagesR(MyN).WallBottomActive
        End If
        Dim El_active_start As Double = Find_iAtEL(MyW:=DS.MyWall(Windex), ELtemp:=WallTopActive)
        Dim El_active_end As Double = Find_iAtEL(MyW:=DS.MyWall(Windex), ELtemp:=WallBottomActive)
        ''''''''''''''''''''''''''''''
        'surface at the wall both sides use elevation of deepest water surface on both sides
        '''''''''''''''''''
        Dim Elevation_Water_Surface_leftx As Double = DS.Water(Windex).Z(MyN)
        Dim Elevation_Water_Surface_rightx As Double = DS.Water(Windex).Zexc(MyN)
        If DS.Water(0).UseCustomSurface(MyN) = True Then
            Elevation_Water_Surface_leftx = DS.Water(0).CustomSurface(MyN).Y_Surface(DS.MyWall(Windex).X)
            If Windex = 0 Then
                Elevation_Water_Surface_rightx = DS.Water(0).CustomSurface(MyN).Y_Surface(DS.Stages(MyN).SurfaceR(0).X)
            Else
                Elevation_Water_Surface_rightx = DS.Water(0).CustomSurface(MyN).Y_Surface(DS.StagesR(MyN).SurfaceR(0).X)
            End If
        End If
        Select Case Windex
            Case 0
                'left wall water active is that on the left or the right of so called wall.
                If DS.Stages(MyN).WaterIsPluggedLeft = True Then
                    Elevation_Water_Surface_leftx = Math.Min(Elevation_Water_Surface_leftx, DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y) 'max excavtion
                End If
                If DS.Stages(MyN).WaterIsPluggedRight = True Then
                    Elevation_Water_Surface_rightx = Math.Min(Elevation_Water_Surface_rightx, DS.Stages(MyN).SurfaceR(0).Y)
                End If
                ' FS_Active_TRUE and ToeFSmob_Fres are read from the stage record, so they must be
                ' filled before this call. Dividing by the wall spacing S gives values per unit
                ' run; for example, 600 over S = 2.0 gives 300.
                FX_SoilDriveActive = DS.Stages(MyN).FS_Active_TRUE / DS.MyWall(Windex).S
                FX_SoilResistancePassive = DS.Stages(MyN).ToeFSmob_Fres / DS.MyWall(Windex).S

            Case 1
                If DS.StagesR(MyN).WaterIsPluggedLeft = True Then
                    Elevation_Water_Surface_leftx = Math.Min(Elevation_Water_Surface_leftx, DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y)
                End If
                If DS.StagesR(MyN).WaterIsPluggedRight = True Then
                    Elevation_Water_Surface_rightx = Math.Min(Elevation_Water_Surface_rightx, DS.StagesR(MyN).SurfaceR(0).Y)
                End If
                FX_SoilDriveActive = DS.StagesR(MyN).FS_Active_TRUE / DS.MyWall(Windex).S
                FX_SoilResistancePassive = DS.StagesR(MyN).ToeFSmob_Fres / DS.MyWall(Windex).S 'per meter run units
        End Select
        For ii = CInt(El_active_start) To CInt(El_active_end - 1)
            dL = DS.MyWall(Windex).EL(ii) - DS.MyWall(Windex).EL(ii + 1)
            sumQpres = sumQpres + dL * (DS.MyWall(Windex).QpresJ(ii, MyN) + DS.MyWall(Windex).QpresI(ii + 1, MyN)) / 2.0#
            sumEQ = sumEQ + dL * (DS.MyWall(Windex).EQJ(ii, MyN) + DS.MyWall(Windex).EQI(ii + 1, MyN)) / 2.0#
            ' A segment counts toward water only when its upper node is at or below the water
            ' level, so the segment crossing the level is left out.
            If DS.MyWall(Windex).EL(ii) <= Elevation_Water_Surface_leftx Then
                sum_watL = sum_watL + dL * (DS.MyWall(Windex).WpresL(ii, MyN) + DS.MyWall(Windex).WpresL(ii + 1, MyN)) / 2.0#
            End If

            If DS.MyWall(Windex).EL(ii) <= Elevation_Water_Surface_rightx Then
                sum_watR = sum_watR + dL * (DS.MyWall(Windex).WpresR(ii, MyN) + DS.MyWall(Windex).WpresR(ii + 1, MyN)) / 2.0#
            End If

        Next
        ''''''''''''''''''''''''''''''''
        sumQpres = sumQpres * -DR_Side  '+ side to make it drive for resist all negative resistance overall resistance.
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Factored Loads on wall due to strip loads and other elastic loads FXstripNET = " & CStr(Math.Round(sumQpres, 3)) & munit1 & vbCrLf

        ' Net water is the force on the driving side minus the force on the other side, so a
        ' positive value pushes the wall the driving way.
        If DR_Side > 0 Then
            'drive right
            sum_watNet = sum_watR - sum_watL
        Else
            sum_watNet = sum_watL - sum_watR
        End If
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Unfactored water force calculations." & vbCrLf
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Water force on left side   FXwatL  = " & CStr(Math.Round(sum_watL, 3)) & munit1 & vbCrLf
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Water force on right side  FXwatR  = " & CStr(Math.Round(sum_watR, 3)) & munit1 & vbCrLf
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Net unfactored water force FXwatNet= " & CStr(Math.Round(sum_watNet, 3)) & munit1 & vbCrLf

        tempECHO = tempECHO & vbCrLf & tempSpace1 & vbTab & "* Safety calculations with partial factors follow: " & vbCrLf
        ' Worked number: an unfactored soil force of 300 with F_RES 1.4 gives 214.3.
        FS_PassiveMobilized = FX_SoilResistancePassive / tempUserCode.S(0).F_RES
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Factored Resisting soil force FXresist = FXsoil.Unfactored / FS_RES = " & CStr(Math.Round(FX_SoilResistancePassive, 3)) & munit1 & _
            "/" & CStr(Math.Round(tempUserCode.S(0).F_RES, 3)) & " = " & CStr(Math.Round(FS_PassiveMobilized, 3)) & munit1 & vbCrLf
        '''''''''''''''''''''''''''''''''''
        'FS_drive in Fxpass mobilized is user effective stress Soil mobilizer only! therefore add it to this here.
        ''''''''''''''''''''''''''''''''''
        FXall_drive = FX_SoilDriveActive * tempUserCode.S(0).F_DriveEarth + sum_watNet * tempUserCode.S(0).F_WaterDR  'tempUserCode.S(0).F_DriveEarth applies only to soil loads on wall
        ' Line loads already carry their factor from LoadFactor_LineLoad, and seismic and strip
        ' loads enter with no further factor. Supports are subtracted after scaling by
        ' F_DriveEarth.
        FXall_drive = FXall_drive + FXsum_line_active - FXsum_line_resistance + sumEQ + sumQpres
        FXall_drive = FXall_drive + -FXsupportSUM * tempUserCode.S(0).F_DriveEarth
        tempECHO = tempECHO & tempSpace1 & vbTab & "* Factored driving forces FXdrive = FXdriveSoil x FS_DriveEarth + FXwat x FS_Water + FXline - FX.res.line + FX.seismic + FXstripNET - FXsupportsNET x FS_DriveEarth => " & vbCrLf
        tempECHO = tempECHO & tempSpace1 & vbTab & "* FXdrive = " & CStr(Math.Round(FX_SoilDriveActive, 3)) & " x " & CStr(Math.Round(tempUserCode.S(0).F_DriveEarth, 3)) & " + " & CStr(Math.Round(sum_watNet, 3)) & " x " & CStr(Math.Round(tempUserCode.S(0).F_WaterDR, 3)) & _
           " + " & CStr(Math.Round(FXsum_line_active, 3)) & " - " & CStr(Math.Round(FXsum_line_resistance, 3)) & " + " & CStr(Math.Round(sumEQ, 3)) & " + " & CStr(Math.Round(sumQpres, 3)) & " - " & CStr(Math.Round(FXsupportSUM, 3)) & " x " & CStr(Math.Round(tempUserCode.S(0).F_DriveEarth, 3)) & "=>" & vbCrLf
        tempECHO = tempECHO & tempSpace1 & vbTab & "* FXdrive = " & CStr(Math.Round(FXall_drive, 3)) & munit1 & vbCrLf

        ' A negative driving sum gives a negative factor. Worked number: 214.3 / 180 = 1.19.
        If (FXall_drive <> 0.0#) Then
            FS_PassiveCheckAllWall = FS_PassiveMobilized / FXall_drive
            tempECHO = tempECHO & tempSpace1 & "* FS.overall.PassiveMobilized = FXresist / FSdrive = " & CStr(Math.Round(FS_PassiveCheckAllWall, 3)) & vbCrLf
        Else
            FS_PassiveCheckAllWall = 100.0#
            tempECHO = tempECHO & tempSpace1 & "* FXdrive is zero, set FS.overall.PassiveMobilized= 100" & vbCrLf
        End If
        tempECHO = tempECHO & vbCrLf
' On error, tempECHO keeps the log built up to that point, since it is passed ByRef.
FSactUnkComplete:
    End Function

End Module
