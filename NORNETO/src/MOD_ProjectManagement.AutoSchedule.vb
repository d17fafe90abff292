' Builds the construction schedule and time-phased costs for a staged excavation. The wall is
' scheduled first on stage 0. Then each auto-scheduled stage schedules its supports and, from
' stage 1 on, its excavation, and each stage starts one day after the previous one ends.
' AUTO_SCHEDULE drives the sequence: it passes start dates into AUTO_SCHEDULE_WALL and
' AUTO_SCHEDULE_SUPPORTS and reads finish dates back through ByRef arguments. Support quantities
' on the stage array are cumulative, so each stage schedules only its increase over the previous
' stage and adds its costs onto the previous totals, which requires stages to be processed in
' index order. Once dates are set, excavation, dewatering and total costs are summed for every
' stage.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module MOD_ProjectManagement


    ''' <summary>
    ''' Runs the whole schedule over ST(0) to ST(N), updating stage dates and Cost_S records in
    ''' place. Stages flagged UseAutoSchedule get their dates and installation costs from production
    ''' rates. Other stages keep their stored duration, and only their end date and the next stage's
    ''' start are derived from it.
    ''' </summary>
    Public Sub AUTO_SCHEDULE(ByRef ST() As Stage, _
                            ByRef MyW As Wall, _
                            ByRef MyI As ProjectInformation, _
                            ByRef C As COST, _
                            ByRef TM As ConstructionTeam, _
                            ByRef GWT As GroundWater, _
                            ByRef MyB As Boring, _
                            ByRef MySoils() As Soil, _
                            ByRef tempUserCode As General_SoilCode, _
                            ByRef DS As DesignSection)


        '------ INITIALIZE VARIABLES
        Dim i, N As Integer

        '------ SHORT MINST = WALL INSTALLATION COST PER UNIT LENGTH (INSTALLATION COST OF 1 LF OF WALL)
        Dim effDensity As Double = 1

        ' Minst is passed to every scheduling and cost routine below, and the wall and support
        ' routines multiply Schedule_Task results by it to get costs; Mmat is passed only to the
        ' dewatering step.
        Dim Minst As Double = Get_Minst(C)
        Dim Mmat As Double = Get_Mmat(C)


        '------ make sure construction team names are consistent
        Redim_ContructionTeamForStages(TM, ST)
        ' N is the last stage index; stage 0 carries the wall installation, and excavation is
        ' scheduled only for stages 1 to N.
        N = ST.GetUpperBound(0)

        '------ PERFORM SCHEDULING FOR BASE CASE - CREATE TIME PHASED COSTS
        Dim sd As Date
        ' sord, iusc, ctime and ctimeDown are handed ByRef to the excavation and tieback downtime
        ' routines and are reset after every stage.
        Dim sord As Integer
        Dim iusc As Integer
        Dim iDrivingSide As Integer
        Dim ctime As Double
        Dim ctimeDown As Double
        Dim ss As Integer
        Dim II As Integer
        ' The wall is scheduled only when stage 0 is auto-scheduled; otherwise iDrivingSide keeps
        ' its default 0 for the later stages.
        If ST(0).UseAutoSchedule Then

            iDrivingSide = DrivingSide(0, MyW, ST(0), ST(0), GWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, 0, DS.UseCustomLineMode)
            ' A zero from DrivingSide is mapped to -1, so this branch never passes 0 to the
            ' construction team routine.
            If iDrivingSide = 0 Then iDrivingSide = -1

            AutoACT_ConstructionTeam(0, MyW, ST, TM, C, iDrivingSide)

            ' Sets ST(0)'s end date and wall costs; that end date becomes the starting point for
            ' the support schedule below.
            AUTO_SCHEDULE_WALL(Minst, ST, MyW, MyI, C, TM)

            ' The wall is installed once, so every later stage carries stage 0's full wall cost
            ' breakdown rather than an increment, and each stage total includes the whole wall.
            For i = 1 To N
                ST(i).Cost_S.Cwall = ST(0).Cost_S.Cwall
                ST(i).Cost_S.Cwall_MAT = ST(0).Cost_S.Cwall_MAT
                ST(i).Cost_S.Cwall_INST = ST(0).Cost_S.Cwall_INST
                ST(i).Cost_S.Cwall_MOB = ST(0).Cost_S.Cwall_MOB
                ST(i).Cost_S.Cwall_MAT_Conc = ST(0).Cost_S.Cwall_MAT_Conc
                ST(i).Cost_S.Cwall_MAT_Tremie = ST(0).Cost_S.Cwall_MAT_Tremie
                ST(i).Cost_S.Cwall_MAT_Steel = ST(0).Cost_S.Cwall_MAT_Steel
                ST(i).Cost_S.Cwall_MAT_Rebar = ST(0).Cost_S.Cwall_MAT_Rebar
                ST(i).Cost_S.Cwall_MAT_Sheet = ST(0).Cost_S.Cwall_MAT_Sheet
                ST(i).Cost_S.Cwall_MAT_Lagging = ST(0).Cost_S.Cwall_MAT_Lagging
                ST(i).Cost_S.Cwall_INST_Conc = ST(0).Cost_S.Cwall_INST_Conc
                ST(i).Cost_S.Cwall_INST_Tremie = ST(0).Cost_S.Cwall_INST_Tremie
                ST(i).Cost_S.Cwall_INST_Trench = ST(0).Cost_S.Cwall_INST_Trench
                ST(i).Cost_S.Cwall_INST_Steel = ST(0).Cost_S.Cwall_INST_Steel
                ST(i).Cost_S.Cwall_INST_Rebar = ST(0).Cost_S.Cwall_INST_Rebar
                ST(i).Cost_S.Cwall_INST_TrenchRock = ST(0).Cost_S.Cwall_INST_TrenchRock
                ST(i).Cost_S.Cwall_INST_TrenchSoil = ST(0).Cost_S.Cwall_INST_TrenchSoil
                ST(i).Cost_S.Cwall_INST_Sheet = ST(0).Cost_S.Cwall_INST_Sheet
                ST(i).Cost_S.Cwall_INST_Lagging = ST(0).Cost_S.Cwall_INST_Lagging

            Next

        End If

        sord = -1
        iusc = -1

        ' wallID_Start is the date support work may start, and ExcID_Start receives the support
        ' finish. ExcID_End is the excavation target date, and ExcID_EndCharge is the date the
        ' excavation routine returns. All four start at stage 0's end date, which for an
        ' auto-scheduled wall is the wall finish.
        Dim wallID_Start As Date = ST(0).Stage_EndDate
        Dim ExcID_Start As Date = wallID_Start
        Dim ExcID_End As Date = wallID_Start
        Dim ExcID_EndCharge As Date = wallID_Start

        For i = 0 To N
            ' Stage_Overlap is cleared for every stage on each run, whether or not the stage is
            ' auto-scheduled.
            ST(i).Stage_Overlap = 0
            If ST(i).UseAutoSchedule Then
                ' Stage 0's team was already set up before the wall was scheduled, so only later
                ' stages call AutoACT_ConstructionTeam here.
                If i > 0 Then
                    AutoACT_ConstructionTeam(i, MyW, ST, TM, C, iDrivingSide)
                End If

                ' With the wall delay option, stage 0's supports start Wall_Tdelay days after the
                ' wall finish.
                If TM.Use_Wall_Delay_ALL And i = 0 Then wallID_Start = DateAdd(DateInterval.Day, TM.Wall_Tdelay, wallID_Start)
                ' Supports start on wallID_Start, and their finish comes back in ExcID_Start. If a
                ' crew efficiency is zero, the routine exits after a message and ExcID_Start keeps
                ' the value it had on entry.
                AUTO_SCHEDULE_SUPPORTS(Minst, i, ST, MyW, DS.Supports, MyI, C, TM, wallID_Start, ExcID_Start)
                Dim dtSP As Double = ExcID_Start.ToOADate - wallID_Start.ToOADate
                If i > 0 Then
                    ' With overlap on and supports finishing after they started, the excavation
                    ' target is EXC_Toverlap days before the support finish; otherwise it is one
                    ' day after. Example: supports start on day 30 and finish on day 40 with
                    ' EXC_Toverlap 3, which gives day 37; without overlap the target is day 41.
                    If TM.Use_EXC_Overlap Then
                        If ExcID_Start > wallID_Start Then
                            ExcID_End = DateAdd(DateInterval.Day, -TM.EXC_Toverlap, ExcID_Start)
                        Else
                            ExcID_End = DateAdd(DateInterval.Day, 1, ExcID_Start)
                        End If
                    Else
                        ExcID_End = DateAdd(DateInterval.Day, 1, ExcID_Start)
                    End If

                    ' The excavation routine takes ExcID_End as its target and returns its finish
                    ' in ExcID_EndCharge, along with sd, ctime and sord. Stage 0 skips this step,
                    ' so its ExcID_EndCharge stays at the initial stage 0 end date.
                    AUTO_SCHEDULE_EXCAVATION(Minst, i, ST, MyW, DS.Supports, MyI, C, TM, ExcID_End, ExcID_EndCharge, sd, ctime, sord)

                    Dim dtEX As Double = ExcID_EndCharge.ToOADate - ExcID_End.ToOADate

                End If

                ' The stage ends on the later of the support finish and the excavation finish, but
                ' never before the support start date. Example: supports finish on day 40 and
                ' excavation on day 45, so the stage ends on day 45 and the next stage starts on
                ' day 46. Tieback downtime is charged only when excavation is the later finish.
                If ExcID_Start > ExcID_EndCharge Then
                    If ExcID_Start < wallID_Start Then ExcID_Start = wallID_Start
                    ST(i).Stage_EndDate = ExcID_Start
                Else
                    If ExcID_EndCharge < wallID_Start Then ExcID_EndCharge = wallID_Start
                    ST(i).Stage_EndDate = ExcID_EndCharge
                    If TM.TB_ChargeDownTime Then
                        Call Charge_TiebackDownTime(i, Minst, C, ST, TM, ExcID_Start, ExcID_EndCharge, ctimeDown, iusc)
                    End If
                End If
                ' Duration is end minus start in days, taken from the OLE Automation date values,
                ' so fractional days are kept; a start on day 10 and an end on day 25 give 15.
                ST(i).Stage_Duration = ST(i).Stage_EndDate.ToOADate - ST(i).Stage_StartDate.ToOADate

                ' The next stage starts one day after this one ends, while its supports may start
                ' on this stage's end date itself.
                If i < N Then
                    ST(i + 1).Stage_StartDate = DateAdd(DateInterval.Day, 1, ST(i).Stage_EndDate)
                    wallID_Start = ST(i).Stage_EndDate
                    ExcID_Start = ST(i).Stage_EndDate
                    ' After stage 0, the wall delay replaces the one-day gap: stage 1 and its
                    ' supports both start Wall_Tdelay days after stage 0's end. This is the second
                    ' place the delay applies; the first shifted stage 0's own supports.
                    If i = 0 Then
                        If TM.Use_Wall_Delay_ALL Then
                            wallID_Start = DateAdd(DateInterval.Day, TM.Wall_Tdelay, ST(i).Stage_EndDate)
                            ST(i + 1).Stage_StartDate = wallID_Start
                            ExcID_Start = wallID_Start
                        End If
                    End If
                End If
            Else
                ' A manual stage only derives its end date from its stored duration; the date
                ' hand-off to the next stage then follows the same rules as for auto-scheduled
                ' stages.
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, ST(i).Stage_Duration, ST(i).Stage_StartDate)
                If i < N Then
                    ST(i + 1).Stage_StartDate = DateAdd(DateInterval.Day, 1, ST(i).Stage_EndDate)
                    wallID_Start = ST(i).Stage_EndDate
                    ExcID_Start = ST(i).Stage_EndDate
                    If i = 0 Then
                        If TM.Use_Wall_Delay_ALL Then
                            wallID_Start = DateAdd(DateInterval.Day, TM.Wall_Tdelay, ST(i).Stage_EndDate)
                            ST(i + 1).Stage_StartDate = wallID_Start
                            ExcID_Start = wallID_Start
                        End If
                    End If
                End If
            End If
            ' Resets the excavation and downtime outputs so that each stage begins with them at 0
            ' or -1.
            ctime = 0
            sord = -1
            ctimeDown = 0
            iusc = -1

        Next

        '---  LOOP THROUGH TIME PHASED COSTS AND SUM EXC, STRUT, SLAB, WALEs costs to each stage
        Call SUM_EXC_COSTS_1(ST, C)

        Dim n0 As Integer
        ' Dewatering for stage i is computed against stage n0; stage 0 is compared with itself, so
        ' n0 is 0 for both the first and the second stage.
        For i = 0 To N
            '--- LOW PERMEABIL. CASE - PUMPING M&I COSTS DRIVEN BY INCRESED EXC EXTENTS
            If i = 0 Then
                n0 = 0
            Else
                n0 = i - 1
            End If
            Calculate_DewateringCosts(Minst, Mmat, MyW, GWT, i, n0, ST(i).Cost_S, C, ST, False)
        Next i

        '---  CALC TOTAL COST AND COST PER VERTICAL CURVE AREA
        Dim dx As Double
        For i = 0 To N

            ' COST_ADD_TOTAL must run before the division below, which reads C_Total.
            COST_ADD_TOTAL(ST(i).Cost_S, C)

            Try
                dx = 1
                If C.Use_Length Then dx = C.Exc_L
                ' Cost per excavated area is total cost divided by (length, or 1) times depth from
                ' wall top to the excavation level. For example, 600000 / (100 * (100 - 70)) =
                ' 200. A zero depth gives Infinity or NaN in Double arithmetic, which is set to 0 too.
                ' The Catch covers thrown errors such as an index outside iExc.
                ST(i).Cost_S.C_TotalPerExcA = (ST(i).Cost_S.C_Total) / (dx * (MyW.Top - MyW.EL(MyW.iExc(i))))
                If Double.IsNaN(ST(i).Cost_S.C_TotalPerExcA) Or Double.IsInfinity(ST(i).Cost_S.C_TotalPerExcA) Then ST(i).Cost_S.C_TotalPerExcA = 0
            Catch ex As Exception
                ST(i).Cost_S.C_TotalPerExcA = 0
            End Try

        Next



    End Sub

    ''' <summary>
    ''' Schedules wall installation from ST(0)'s start date and writes its end date, duration and
    ''' installation costs onto stage 0 only; AUTO_SCHEDULE copies the result to the later stages.
    ''' The wall type picks the quantity and the activity code. Types 0 to 3 use the steel or sheet
    ''' quantity with iact 0 to 5. Types 4 and 5 use the tremie soil volume with iact 6, followed by
    ''' a rock drilling pass with iact 7 when there is rock volume.
    ''' </summary>
    Public Sub AUTO_SCHEDULE_WALL(ByRef Minst As Double, _
                                ByRef ST() As Stage, _
                                ByRef MyW As Wall, _
                                ByRef mYI As ProjectInformation, _
                                ByRef C As COST, _
                                ByRef TM As ConstructionTeam)


        Dim effDensity As Double = 1
        Dim iact, itype As Integer
        Dim Qwall, Qrock, Uw, dtOS, dtR, CTIME, rate1, rate2, rate3, iCurveType, CinstWall As Double

        Dim dt0, dtS As Date
        Dim idrill As Integer

        Dim UW2 As Double

        Dim flag_RockDrill As Boolean = False
        idrill = -1

        Select Case MyW.WallType
            Case 0
                Qwall = ST(0).Cost_S.Qwall_Steel_L
                ' In this and the next SHP_Type choice, a value other than 0 or 1 leaves iact at
                ' its default 0.
                Select Case C.C_WALL.SHP_Type
                    Case 0
                        iact = 0
                    Case 1
                        iact = 1
                End Select
            Case 1
                Qwall = ST(0).Cost_S.Qwall_Sheet_W
                Select Case C.C_WALL.SHP_Type
                    Case 0
                        iact = 2
                    Case 1
                        iact = 3
                End Select
            Case 2
                Qwall = ST(0).Cost_S.Qwall_Steel_L
                iact = 4
            Case 3
                Qwall = ST(0).Cost_S.Qwall_Steel_L
                iact = 5
            Case 4
                iact = 6
                Qwall = ST(0).Cost_S.Qwall_Tremie_Vsoil
                Qrock = ST(0).Cost_S.Qwall_Tremie_Vrock
                ' A positive rock volume triggers a second scheduling pass after the soil trench.
                If Qrock > 0 Then flag_RockDrill = True
            Case 5
                iact = 6
                Qwall = ST(0).Cost_S.Qwall_Tremie_Vsoil
                Qrock = ST(0).Cost_S.Qwall_Tremie_Vrock
                If Qrock > 0 Then flag_RockDrill = True

        End Select

        ' CrewDensityEff returns the crew efficiency that scales production; zero or below stops
        ' the wall schedule.
        effDensity = CrewDensityEff(0, itype, iact, TM, MyW, ST, idrill, C, CTIME, True)

        ' On zero efficiency, only a message is shown; ST(0) keeps its dates and wall costs, and
        ' AUTO_SCHEDULE still copies and uses them.
        If effDensity <= 0 Then
            Dim msg As String = "Zero wall production efficiency. Wall crews are too closely spaced." & vbCrLf
            msg &= "Decrease number of wall crews or turn area " & vbCrLf
            msg &= "efficiency option off." & vbCrLf
            msg &= "Wall autoscheduling & cost calculations not performed"
            MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")
        Else
            ' Rates are computed per shift type, with index 0 for regular, 1 for Saturday and 2
            ' for Sunday shifts; on the first pass, a shift that is off leaves its rate at 0.
            If TM.SHIFTS_REG > 0 Then
                Call ProductionRate(0, 0, iact, False, TM, effDensity, MyW, ST, C, mYI, 0, rate1, Uw, CinstWall)

            End If

            If TM.SAT_WORK And TM.SHIFTS_SAT > 0 Then
                Call ProductionRate(0, 0, iact, False, TM, effDensity, MyW, ST, C, mYI, 1, rate2, UW2, CinstWall)
            End If

            If TM.SUN_WORK And TM.SHIFTS_SUN > 0 Then
                ' The Sunday call writes into iCurveType the output that the regular and Saturday
                ' calls write into Uw and UW2, and Schedule_Task receives it after those two.
                Call ProductionRate(0, 0, iact, False, TM, effDensity, MyW, ST, C, mYI, 2, rate3, iCurveType, CinstWall)
            End If


            dt0 = ST(0).Stage_StartDate
            dtS = dt0



            ' Schedule_Task takes the quantity, the three shift rates and the start date dt0. It
            ' returns the finish date in dtS and, in dtOS, a value that is multiplied by Minst
            ' below to give the installation cost.
            Schedule_Task(C, Qwall, rate1, rate2, rate3, Uw, UW2, iCurveType, dt0, dtS, dtOS)

            '--- ADD ROCK DRILLING TO TREMMIE CONSTRUCTION FOR CONTIGUOUS PILE
            If flag_RockDrill Then
                iact = 7


                effDensity = CrewDensityEff(0, 0, iact, TM, MyW, ST, idrill, C, CTIME, True)

                If TM.SHIFTS_REG > 0 Then
                    Call ProductionRate(0, 0, iact, False, TM, effDensity, MyW, ST, C, mYI, 0, rate1, Uw, CinstWall)
                End If

                If TM.SAT_WORK And TM.SHIFTS_SAT > 0 Then
                    Call ProductionRate(0, 0, iact, False, TM, effDensity, MyW, ST, C, mYI, 1, rate2, UW2, CinstWall)
                End If

                If TM.SUN_WORK And TM.SHIFTS_SUN > 0 Then
                    Call ProductionRate(0, 0, iact, False, TM, effDensity, MyW, ST, C, mYI, 2, rate3, iCurveType, CinstWall)
                End If

                ' Rock drilling starts the day after the soil trench finishes, and dtS is
                ' overwritten with the rock finish, so the wall ends when rock drilling does.
                dt0 = DateAdd(DateInterval.Day, 1, dtS)
                dtS = dt0

                Schedule_Task(C, Qrock, rate1, rate2, rate3, Uw, UW2, iCurveType, dt0, dtS, dtR)
            End If
            ''=============================================================

            dtOS *= Minst
            ' Both results become costs here; dtR stays 0 when there is no rock pass.
            dtR *= Minst

            ' The check uses iact as it stands after the rock pass, so iact 2 to 6 and trench
            ' walls with rock (iact 7) get the delay, while iact 0 and 1 do not. The delay reuses
            ' Slabs_Tcuring: a finish on day 60 with 7 curing days ends the wall on day 67.
            If TM.Use_Wall_CONC_Delay Then
                If iact >= 2 And iact <= 7 Then
                    dtS = DateAdd(DateInterval.Day, TM.Slabs_Tcuring, dtS)
                End If
            End If

            ST(0).Stage_EndDate = dtS
            ' The duration in days includes any curing delay added above.
            ST(0).Stage_Duration = CDate(dtS).ToOADate - ST(0).Stage_StartDate.ToOADate

            Select Case MyW.WallType
                Case 0
                    ST(0).Cost_S.Cwall_INST_Steel = dtOS
                Case 1
                    ST(0).Cost_S.Cwall_INST_Sheet = dtOS
                Case 2
                    ST(0).Cost_S.Cwall_INST_Steel = dtOS
                Case 3
                    ST(0).Cost_S.Cwall_INST_Steel = dtOS
                Case 4
                    ST(0).Cost_S.Cwall_INST_TrenchSoil = dtOS
                    If flag_RockDrill Then ST(0).Cost_S.Cwall_INST_TrenchRock = dtR
                Case 5
                    ST(0).Cost_S.Cwall_INST_TrenchSoil = dtOS
                    If flag_RockDrill Then ST(0).Cost_S.Cwall_INST_TrenchRock = dtR
            End Select

            ' Trench cost is rebuilt from its rock and soil parts; for non-trench walls, both
            ' parts keep whatever Cost_S already holds.
            ST(0).Cost_S.Cwall_INST_Trench = ST(0).Cost_S.Cwall_INST_TrenchRock + ST(0).Cost_S.Cwall_INST_TrenchSoil

            ' CinstWall is recomputed from the six installation parts, replacing the value the
            ' ProductionRate calls wrote into it.
            CinstWall = CDbl(ST(0).Cost_S.Cwall_INST_Steel) + _
                    CDbl(ST(0).Cost_S.Cwall_INST_Rebar) + _
                    CDbl(ST(0).Cost_S.Cwall_INST_Sheet) + _
                    CDbl(ST(0).Cost_S.Cwall_INST_Trench) + _
                    CDbl(ST(0).Cost_S.Cwall_INST_Lagging) + _
                    CDbl(ST(0).Cost_S.Cwall_INST_Tremie)

            ST(0).Cost_S.Cwall_INST = CinstWall
            ' The wall total adds the material cost already on Cost_S to the installation cost
            ' just computed.
            ST(0).Cost_S.Cwall = ST(0).Cost_S.Cwall_MAT + ST(0).Cost_S.Cwall_INST
        End If


    End Sub

    ''' <summary>
    ''' Schedules stage MyN's supports from DAT_S and returns their finish in DAT_F. Work runs in a
    ''' fixed order, with a one-day gap between kinds that are present: soil tiebacks, rock
    ''' tiebacks, wales, struts, then slabs, with optional curing added to the slab finish. For MyN
    ''' above 0, only the increase over stage MyN-1 is scheduled, and the resulting installation
    ''' costs are added to stage MyN-1's totals.
    ''' </summary>
    Public Sub AUTO_SCHEDULE_SUPPORTS(ByRef Minst As Double, _
                                      ByRef MyN As Integer, _
                                ByRef ST() As Stage, _
                                ByRef MyW As Wall, _
                                ByRef SP() As Support, _
                                ByRef mYI As ProjectInformation, _
                                ByRef C As COST, _
                                ByRef TM As ConstructionTeam, _
                                ByRef DAT_S As Date, _
                                ByRef DAT_F As Date)


        Dim effDensity As Double = 1
        Dim iact As Integer
        Dim Usoil, Urock, Uwales, Ustruts, Uslab, dtOS, CTIME, CTIME2, rate1, rate2, rate3, iCurveType, Qty As Double

        Dim dtS, dtF As Date

        Dim idrill As Integer
        Dim iloc As Integer
        Dim flag_TB_Soil As Boolean = False
        Dim flag_STR As Boolean = False
        Dim flag_WL As Boolean = False
        Dim flag_SLB As Boolean = False

        ' dtS is the start of the next task and dtF the finish of the latest one; with nothing to
        ' schedule, DAT_F ends up equal to DAT_S.
        dtS = DAT_S
        dtF = DAT_S

        Dim TOTsoil, TOTrock, QtbS, QtbR, QstrS, QslabS, QWLS As Double
        If MyN = 0 Then

            'Define quantity to schedule, difference
            If ST(0).Cost_S.Qtb_Lrock > 0 Or ST(0).Cost_S.Qtb_Lsoil > 0 Then
                flag_TB_Soil = True
                TOTrock += ST(0).Cost_S.Qtb_Lrock
                TOTsoil += ST(0).Cost_S.Qtb_Lsoil
            End If
            If ST(0).Cost_S.Qstr_W > 0 Then
                Ustruts = ST(0).Cost_S.Qstr_W
                flag_STR = True
            End If
            If ST(0).Cost_S.Qwales_W > 0 Then
                Uwales = ST(0).Cost_S.Qwales_W
                flag_WL = True
            End If
            If ST(0).Cost_S.Qslab_Vconc > 0 Then
                Uslab = ST(0).Cost_S.Qslab_Vconc
                flag_SLB = True
            End If


        Else

            ' Later stages schedule the increase since the previous stage; for example, struts of
            ' 50 in stage 2 and 30 in stage 1 give Ustruts 20. The test reads the stage's own
            ' quantity, so an unchanged quantity gives 0 and a decrease gives a negative value,
            ' and neither passes the > 0 checks below.
            If ST(MyN).Cost_S.Qtb_Lrock > 0 Or ST(MyN).Cost_S.Qtb_Lsoil > 0 Then
                flag_TB_Soil = True
                TOTrock += ST(MyN).Cost_S.Qtb_Lrock - ST(MyN - 1).Cost_S.Qtb_Lrock
                TOTsoil += ST(MyN).Cost_S.Qtb_Lsoil - ST(MyN - 1).Cost_S.Qtb_Lsoil
            End If
            If ST(MyN).Cost_S.Qstr_W > 0 Then
                Ustruts = ST(MyN).Cost_S.Qstr_W - ST(MyN - 1).Cost_S.Qstr_W
                flag_STR = True
            End If
            If ST(MyN).Cost_S.Qwales_W > 0 Then
                Uwales = ST(MyN).Cost_S.Qwales_W - ST(MyN - 1).Cost_S.Qwales_W
                flag_WL = True
            End If
            If ST(MyN).Cost_S.Qslab_Vconc > 0 Then
                Uslab = ST(MyN).Cost_S.Qslab_Vconc - ST(MyN - 1).Cost_S.Qslab_Vconc
                flag_SLB = True
            End If

        End If

        '-----------------------------------------------------------------------
        If TOTsoil > 0 Then
            'Set drilling type, soil
            idrill = 0
            ' idrill selects the task, as the messages below show: 0 for soil tiebacks, 1 for rock
            ' tiebacks, 2 for struts and wales, and 3 for slabs; iact is 2 for every support task.
            iact = 2

            effDensity = CrewDensityEff(MyN, iact, idrill, TM, MyW, ST, iloc, C, CTIME, True)


            If effDensity <= 0 Then
                Dim msg As String = "Zero tieback production efficiency in soil. Tieback crews are too closely spaced." & vbCrLf
                msg &= "Decrease number of tieback crews or turn area " & vbCrLf
                msg &= "efficiency option off." & vbCrLf
                msg &= "Wall autoscheduling & cost calculations not performed"
                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")
                ' Exiting here skips every later task and leaves DAT_F and all of the stage's
                ' support costs unchanged; the later checks exit the same way.
                Exit Sub
            End If

            Call GET_PRODUCTIONRATES(MyN, iact, idrill, effDensity, ST, MyW, mYI, C, TM, rate1, rate2, rate3, Usoil, Urock, iCurveType, CTIME2)


            '--- ASSIGN MASS TO COST CURVE
            Qty = TOTsoil

            Schedule_Task(C, Qty, rate1, rate2, rate3, Usoil, Urock, iCurveType, dtS, dtF, dtOS)

            ' The Schedule_Task result times Minst gives the soil tieback installation cost for
            ' this stage's increment.
            QtbS = dtOS * Minst

            dtS = dtF
        End If

        If TOTrock > 0 Then
            iact = 2
            idrill = 1

            effDensity = CrewDensityEff(MyN, iact, idrill, TM, MyW, ST, iloc, C, CTIME, True)

            If effDensity <= 0 Then
                Dim msg As String = "Zero tieback production efficiency in rock. Tieback crews are too closely spaced." & vbCrLf
                msg &= "Decrease number of tieback crews or turn area " & vbCrLf
                msg &= "efficiency option off." & vbCrLf
                msg &= "Autoscheduling & cost calculations not performed"
                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")
                Exit Sub
            End If

            Call GET_PRODUCTIONRATES(MyN, iact, idrill, effDensity, ST, MyW, mYI, C, TM, rate1, rate2, rate3, Usoil, Urock, iCurveType, CTIME2)

            '--- ADD BUFFER TIME BETWEEN SOIL ANCHORS AND ROCK ANCHORS
            If TOTsoil > 0 Then
                ' One buffer day separates soil and rock tiebacks, added only when soil tiebacks
                ' were scheduled.
                dtS = DateAdd(DateInterval.Day, 1, dtS)
            End If

            Qty = TOTrock
            Schedule_Task(C, Qty, rate1, rate2, rate3, Usoil, Urock, iCurveType, dtS, dtF, dtOS)

            QtbR = dtOS * Minst

            dtS = dtF
        End If

        If Ustruts > 0 Or Uwales > 0 Then

            'ADD TIME BUFFER FOR CRANE MOVING OF STRUTS TO EXC. CONSTRUCTION TEAM FOR TIEBACKS
            iact = 2
            ' Wales and struts share one crew setting and the rates from a single production-rate
            ' call.
            idrill = 2
            effDensity = CrewDensityEff(MyN, iact, idrill, TM, MyW, ST, iloc, C, CTIME, True)

            If effDensity <= 0 Then
                Dim msg As String = "Zero strut production efficiency. Strut crews are too closely spaced." & vbCrLf
                msg &= "Decrease number of strut crews or turn area " & vbCrLf
                msg &= "efficiency option off." & vbCrLf
                msg &= "Autoscheduling & cost calculations not performed"
                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")
                Exit Sub
            End If

            Call GET_PRODUCTIONRATES(MyN, iact, idrill, effDensity, ST, MyW, mYI, C, TM, rate1, rate2, rate3, Usoil, Urock, iCurveType, CTIME2)

            '--- ADD BUFFER TIME BETWEEN TIEBACKS AND STRUTS
            If TOTsoil > 0 Or TOTrock > 0 Then
                ' Wales or struts start a day after the last tieback finish, or on DAT_S when
                ' there were no tiebacks.
                dtS = DateAdd(DateInterval.Day, 1, dtS)
            End If

            ' Wales are scheduled first, and their finish becomes the start point for struts.
            If Uwales > 0 Then
                Qty = Uwales
                Schedule_Task(C, Qty, rate1, rate2, rate3, Usoil, Urock, iCurveType, dtS, dtF, dtOS)

                QWLS = dtOS * Minst
                dtS = dtF

            End If

            If Ustruts > 0 Then
                '--- ADD BUFFER TIME BETWEEN WALES AND STRUTS
                If Uwales > 0 Then
                    ' Struts start a day after the wales finish; without wales they keep the start
                    ' set after the tiebacks.
                    dtS = DateAdd(DateInterval.Day, 1, dtS)
                End If

                Qty = Ustruts
                Schedule_Task(C, Qty, rate1, rate2, rate3, Usoil, Urock, iCurveType, dtS, dtF, dtOS)
                QstrS = dtOS * Minst  'STRUT COST

                dtS = dtF
            End If


        End If

        If Uslab > 0 Then
            iact = 2
            idrill = 3

            effDensity = CrewDensityEff(MyN, iact, idrill, TM, MyW, ST, iloc, C, CTIME, True)

            If effDensity <= 0 Then
                Dim msg As String = "Zero slab production efficiency. Slab crews are too closely spaced." & vbCrLf
                msg &= "Decrease number of slab crews or turn area " & vbCrLf
                msg &= "efficiency option off." & vbCrLf
                msg &= "Autoscheduling & cost calculations not performed"
                MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")
                Exit Sub
            End If

            Call GET_PRODUCTIONRATES(MyN, iact, idrill, effDensity, ST, MyW, mYI, C, TM, rate1, rate2, rate3, Usoil, Urock, iCurveType, CTIME2)

            '--- ADD BUFFER TIME BETWEEN TIEBACKS AND SLABS
            If TOTsoil > 0 Or TOTrock > 0 Or Ustruts > 0 Or Uwales > 0 Then
                ' Slabs start a day after whichever support task finished last, or on DAT_S when
                ' none ran.
                dtS = DateAdd(DateInterval.Day, 1, dtS)
            End If

            Qty = Uslab
            Schedule_Task(C, Qty, rate1, rate2, rate3, Usoil, Urock, iCurveType, dtS, dtF, dtOS)

            QslabS = dtOS * Minst

            dtS = dtF

            ' Curing extends only dtF, so the caller receives the cured date as the support
            ' finish; a slab finishing on day 50 with 14 curing days gives DAT_F on day 64.
            If TM.SLABS_UseCuring Then
                dtF = DateAdd(DateInterval.Day, TM.Slabs_Tcuring, dtF)
            End If

        End If

        ' Stage 0 stores its own installation costs directly; the grout, header, steel and rebar
        ' parts already on Cost_S are only summed here.
        If MyN = 0 Then
            ST(MyN).Cost_S.Ctb_INST_Soil = QtbS
            ST(MyN).Cost_S.CTB_INST_Rock = QtbR
            ST(MyN).Cost_S.Ctb_INST = ST(MyN).Cost_S.Ctb_INST_Grout + _
                                    ST(MyN).Cost_S.CTB_INST_Rock + _
                                    ST(MyN).Cost_S.Ctb_INST_Soil

            ST(MyN).Cost_S.Ctb_MAT = ST(MyN).Cost_S.Ctb_MAT_Grout + _
                                    ST(MyN).Cost_S.Ctb_MAT_Header + _
                                    ST(MyN).Cost_S.Ctb_MAT_Steel

            ST(MyN).Cost_S.Ctb = ST(MyN).Cost_S.Ctb_MAT + _
                                ST(MyN).Cost_S.Ctb_INST

            ST(MyN).Cost_S.Cstr_INST = QstrS

            ST(MyN).Cost_S.Cstruts = ST(MyN).Cost_S.Cstr_MAT + ST(MyN).Cost_S.Cstr_INST

            ST(MyN).Cost_S.Cwales_INST = QWLS
            ST(MyN).Cost_S.Cwales = ST(MyN).Cost_S.Cwales_INST + ST(MyN).Cost_S.Cwales_MAT


            ST(MyN).Cost_S.Cslab_INST_Conc = QslabS
            ST(MyN).Cost_S.Cslab_INST = ST(MyN).Cost_S.Cslab_INST_Conc + _
                                        ST(MyN).Cost_S.Cslab_INST_Rebar
            ST(MyN).Cost_S.Cslabs = ST(MyN).Cost_S.Cslab_MAT + ST(MyN).Cost_S.Cslab_INST

        Else

            ' Later stages add their increment to the previous stage's cumulative cost; for
            ' example, a previous Cstr_INST of 10000 plus a QstrS of 4000 gives 14000. Material,
            ' grout and rebar parts are taken from this stage as they stand.
            ST(MyN).Cost_S.Ctb_INST_Soil = CDbl(ST(MyN - 1).Cost_S.Ctb_INST_Soil) + QtbS
            ST(MyN).Cost_S.CTB_INST_Rock = CDbl(ST(MyN - 1).Cost_S.CTB_INST_Rock) + QtbR
            ST(MyN).Cost_S.Ctb_INST = ST(MyN).Cost_S.Ctb_INST_Grout + _
                                      ST(MyN).Cost_S.CTB_INST_Rock + _
                                      ST(MyN).Cost_S.Ctb_INST_Soil

            ST(MyN).Cost_S.Ctb_MAT = ST(MyN).Cost_S.Ctb_MAT_Grout + _
                          ST(MyN).Cost_S.Ctb_MAT_Header + _
                          ST(MyN).Cost_S.Ctb_MAT_Steel

            ST(MyN).Cost_S.Ctb = ST(MyN).Cost_S.Ctb_MAT + _
                                ST(MyN).Cost_S.Ctb_INST

            ST(MyN).Cost_S.Cstr_INST = CDbl(ST(MyN - 1).Cost_S.Cstr_INST) + QstrS
            ST(MyN).Cost_S.Cstruts = ST(MyN).Cost_S.Cstr_MAT + ST(MyN).Cost_S.Cstr_INST

            ST(MyN).Cost_S.Cwales_INST = ST(MyN - 1).Cost_S.Cwales_INST + QWLS
            ST(MyN).Cost_S.Cwales = ST(MyN).Cost_S.Cwales_INST + ST(MyN).Cost_S.Cwales_MAT

            ST(MyN).Cost_S.Cslab_INST_Conc = CDbl(ST(MyN - 1).Cost_S.Cslab_INST_Conc) + QslabS
            ST(MyN).Cost_S.Cslab_INST = ST(MyN).Cost_S.Cslab_INST_Conc + ST(MyN).Cost_S.Cslab_INST_Rebar
            ST(MyN).Cost_S.Cslabs = ST(MyN).Cost_S.Cslab_MAT + ST(MyN).Cost_S.Cslab_INST


        End If

        ' DAT_F is written only when every scheduled task passed its efficiency check.
        DAT_F = dtF


    End Sub


End Module
