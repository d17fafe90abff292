' Schedules one stage's excavation tasks (soil, rock, backfill and hauling) on a calendar, prices
' each task and charges idle crew time. AUTO_SCHEDULE_EXCAVATION reads the stage's volumes and
' asks CrewDensityEff for an efficiency for each task. It then gets day-type rates through
' GET_PRODUCTIONRATES and walks the calendar with Schedule_Task, so digging tasks run one after
' another while hauling runs alongside them from the same start date. It compares when digging and
' hauling finish and prices the gap through Charge_Downtime. SUM_EXC_COSTS_1 later rolls the
' per-stage costs into stage totals and running totals, and Charge_TiebackDownTime reuses
' Charge_Downtime for tieback drilling crews.
Imports System.Math
Imports Microsoft.Office.Interop

Partial Module MOD_ProjectManagement


    ''' <summary>
    ''' Schedules stage MyN from DAT_S and returns the finish in DAT_F, plus the idle start, cost
    ''' and crew group in DELAY_Start, DELAY_C and DELAY_SUB. Every task cost is multiplied by Minst
    ''' before it is stored in ST(MyN).Cost_S. An early Exit Sub on zero efficiency keeps the costs
    ''' of tasks already scheduled but leaves DAT_F and the delay outputs unchanged.
    ''' </summary>
    Public Sub AUTO_SCHEDULE_EXCAVATION(ByRef Minst As Double, _
                                        ByRef MyN As Integer, _
                                        ByRef ST() As Stage, _
                                        ByRef MyW As Wall, _
                                        ByRef SP() As Support, _
                                        ByRef mYI As ProjectInformation, _
                                        ByRef C As COST, _
                                        ByRef TM As ConstructionTeam, _
                                        ByRef DAT_S As DateTime, _
                                        ByRef DAT_F As DateTime, _
                                        ByRef DELAY_Start As DateTime, _
                                        ByRef DELAY_C As Double, _
                                        ByRef DELAY_SUB As Integer)

        Dim EFFI As Double = 1.0
        Dim EFFI2 As Double
        Dim ngen As Integer
        Dim nsub As Integer
        Dim PROD_D As Double
        Dim PROD_SAT As Double
        Dim PROD_SUN As Double
        Dim CC_D As Double
        Dim CC_SAT As Double
        Dim CC_SUN As Double
        Dim U_CC As Double

        Dim TimeToFinish As Double

        Dim L_SOIL As Double

        Dim L_ROCK As Double
        Dim L_BACKFILL As Double
        Dim L_HAULING As Double
        Dim TOT_C_soil As Double  'total cost for soil excavation
        Dim TOT_C_rock As Double
        Dim TOT_C_back As Double
        Dim TOT_C_haul As Double
        Dim EFF_TYPE As Integer
        Dim TCOM As Double

        Dim HAS_SOIL As Boolean = False
        Dim HAS_ROCK As Boolean = False
        Dim HAS_HAULING As Boolean = False
        Dim HAS_BACKFILL As Boolean = False

        Dim D_START As DateTime
        Dim D_END As DateTime
        Dim D_START_HAULING As DateTime
        Dim D_END_HAULING As DateTime
        Dim MSG As String

        D_START = DAT_S
        ' D_END starts at DAT_S, so when no soil, rock or backfill task runs, DAT_F comes from
        ' hauling alone or stays at DAT_S.
        D_END = DAT_S
        Dim SOIL_VOL As Double
        Dim ROCK_VOL As Double
        Dim HAULING_VOL As Double
        Dim BackFillC_VOL As Double
        Dim DURATION As Double


        Dim D_END_HAULING2 As DateTime
        Dim D_END_SOIL As DateTime
        Dim D_END_ROCK2 As DateTime

        ' End markers start at DAT_S, so in the comparisons below an absent task counts as ending
        ' on the start date. Hauling keeps its own start and end pair, which stays at DAT_S and
        ' lets it run at the same time as the digging.
        D_END_SOIL = DAT_S
        D_END_ROCK2 = DAT_S
        D_END_HAULING2 = DAT_S
        D_START_HAULING = D_START
        D_END_HAULING = D_START


        'PERFORM AUTOSCHEDULING FOR THE EXCAVATION COMPONENT ***************************************

        '******************************************************************************************
        'Retrieve production rates for each task:

        'SOIL EXCAVATION

        If ST(MyN).Cost_S.Vexc_Soil > 0 Then
            ' A volume is copied only when it is positive. Otherwise its local stays 0 and the
            ' matching task below is skipped and books no cost.
            HAS_SOIL = True
            SOIL_VOL = ST(MyN).Cost_S.Vexc_Soil

        End If

        If ST(MyN).Cost_S.Vexc_Rock > 0 Then
            HAS_ROCK = True
            ROCK_VOL = ST(MyN).Cost_S.Vexc_Rock

        End If

        If ST(MyN).Cost_S.Vexc_Back > 0 Then   'IF ANY BACKFILL IS REQUIRED FOR SHEETING
            HAS_BACKFILL = True
            BackFillC_VOL = ST(MyN).Cost_S.Vexc_Back

        End If

        If ST(MyN).Cost_S.Vexc_Haul > 0 Then
            HAS_HAULING = True
            HAULING_VOL = ST(MyN).Cost_S.Vexc_Haul

        End If

        If SOIL_VOL > 0 Then

            ' nGEN 1 picks the excavation crew group and nSUB picks the task: 0 soil, 1 rock, 2
            ' backfill, 3 hauling. The same codes select crews in Charge_Downtime.
            nGEN = 1 'EXCAVATION
            nSUB = 0 'SOIL EXCAVATION

            EFFI = CrewDensityEff(MyN, nGEN, nSUB, TM, MyW, ST, EFF_TYPE, C, EFFI2, True)

            ' A zero or negative efficiency means the crews cannot work. The stage is abandoned
            ' here rather than scheduled with no output.
            If EFFI <= 0 Then
                MSG = "Zero soil excavation production efficiency. Soil excavation crews are too closely spaced." + vbNewLine
                MSG = MSG + "Decrease number of soil excavation crews or turn area " + vbNewLine
                MSG = MSG + "efficiency option off." + vbNewLine
                MSG = MSG + "Wall autoscheduling & cost calculations not performed"

                MsgBox(MSG, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")

                Exit Sub

            End If

            ' Fills the weekday, Saturday and Sunday rates and daily costs. A day type that is not
            ' worked keeps its value of 0, which Schedule_Task reads as a day that is skipped.
            GET_PRODUCTIONRATES(MyN, nGEN, nSUB, EFFI, ST, MyW, mYI, C, TM, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, U_CC)

            DURATION = SOIL_VOL
            Schedule_Task(C, DURATION, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, D_START, D_END, TCOM)
            ' TCOM is the sum of the daily crew costs over every day worked.
            TOT_C_soil = TCOM * Minst

            D_END_SOIL = D_END
            ' Schedule_Task returns the day after the last day worked, so the next task is chained
            ' from that date.
            D_START = D_END
            ST(MyN).Cost_S.Cexc_Soil = TOT_C_soil

        End If

        If ROCK_VOL > 0 Then

            nGEN = 1 'EXCAVATION
            nSUB = 1 'ROCK EXCAVATION

            EFFI = CrewDensityEff(MyN, nGEN, nSUB, TM, MyW, ST, EFF_TYPE, C, EFFI2, True)

            If EFFI <= 0 Then
                MSG = "Zero rock excavation production efficiency. Rock excavation crews are too closely spaced." + vbNewLine
                MSG = MSG + "Decrease number of rock excavation crews or turn area " + vbNewLine
                MSG = MSG + "efficiency option off." + vbNewLine
                MSG = MSG + "Autoscheduling & cost calculations not performed"

                MsgBox(MSG, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")

                Exit Sub

            End If

            GET_PRODUCTIONRATES(MyN, nGEN, nSUB, EFFI, ST, MyW, mYI, C, TM, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, U_CC)

            ' The extra day leaves one clear day. For example, if soil is last worked on Thursday,
            ' D_END is Friday and rock starts Saturday. With no Saturday or Sunday rates, the
            ' first productive rock day is Monday.
            If SOIL_VOL > 0 Then 'IF SOIL IS EXCAVATED, ROCK EXCAVATION CAN ONLY BE PERFORMED THE DAY AFTER THE END OF THE SOIL EXCAVATION
                D_START = DateAdd(DateInterval.Day, 1, D_START)

            End If

            DURATION = ROCK_VOL
            Schedule_Task(C, DURATION, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, D_START, D_END, TCOM)
            TOT_C_rock = TCOM * Minst
            D_END_ROCK2 = D_END
            D_START = D_END
            ST(MyN).Cost_S.Cexc_Rock = TOT_C_rock

        End If

        If BackFillC_VOL > 0 Then
            nGEN = 1 'EXCAVATION
            nSUB = 2 'BACKFILL

            EFFI = CrewDensityEff(MyN, nGEN, nSUB, TM, MyW, ST, EFF_TYPE, C, EFFI2, True)

            If EFFI <= 0 Then
                MSG = "Zero backfill production efficiency. Backfill crews are too closely spaced." + vbNewLine
                MSG = MSG + "Decrease number of backfill crews or turn area " + vbNewLine
                MSG = MSG + "efficiency option off." + vbNewLine
                MSG = MSG + "Autoscheduling & cost calculations not performed"

                MsgBox(MSG, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")

                Exit Sub

            End If

            GET_PRODUCTIONRATES(MyN, nGEN, nSUB, EFFI, ST, MyW, mYI, C, TM, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, U_CC)

            ' Backfill also waits one day after any digging. D_START holds the finish of the last
            ' digging task, so this day counts from that finish.
            If SOIL_VOL > 0 Or ROCK_VOL > 0 Then
                D_START = DateAdd(DateInterval.Day, 1, D_START)

            End If

            DURATION = BackFillC_VOL
            Schedule_Task(C, DURATION, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, D_START, D_END, TCOM)

            TOT_C_back = TCOM * Minst

            ST(MyN).Cost_S.Cexc_BackI = TOT_C_back

        End If

        ' Hauling is scheduled from D_START_HAULING, which still holds DAT_S, so it ignores the
        ' digging sequence and runs concurrently with it.
        If HAULING_VOL > 0 Or HAULING_VOL > 0 Then
            nGEN = 1 'EXCAVATION
            nSUB = 3 'HAULING
            EFFI = CrewDensityEff(MyN, nGEN, nSUB, TM, MyW, ST, EFF_TYPE, C, EFFI2, True)
            If EFFI <= 0 Then
                MSG = "Zero hauling production efficiency. Hauling crews are too closely spaced." + vbNewLine
                MSG = MSG + "Decrease number of hauling crews or turn area " + vbNewLine
                MSG = MSG + "efficiency option off." + vbNewLine
                MSG = MSG + "Autoscheduling & cost calculations not performed"

                MsgBox(MSG, MsgBoxStyle.OkOnly, "DEEP: AUTOSCHEDULING CONFLICT")

                Exit Sub

            End If

            GET_PRODUCTIONRATES(MyN, nGEN, nSUB, EFFI, ST, MyW, mYI, C, TM, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, U_CC)

            DURATION = HAULING_VOL
            ' Only D_END_HAULING is written here. D_END still holds the finish of the last soil,
            ' rock or backfill task.
            Schedule_Task(C, DURATION, PROD_D, PROD_SAT, PROD_SUN, CC_D, CC_SAT, CC_SUN, D_START_HAULING, D_END_HAULING, TCOM)

            TOT_C_haul = TCOM * Minst
            D_END_HAULING2 = D_END_HAULING
            ST(MyN).Cost_S.Cexc_Haul = TOT_C_haul

        End If

        'DATE IN WHICH THE EXCAVATION TAKES PLACE IS LONGER THAN D_END_HAULING, BACKFILL or D_END_SOIL
        If D_END > D_END_HAULING Then
            ' The stage finishes when the later of the two parallel streams ends.
            DAT_F = D_END
        Else
            DAT_F = D_END_HAULING
        End If


        'CALCULATE DELAY FOR SHEETING AND CHARGE DOWNTIME TO THE PROPER CREWS
        'THE DELAY IS CALCULATED IN CASE THE 'INCLUDE DELAY COSTS' OPTION IS CHECKED
        Dim DELAY_COST As Double
        ' -1 means no crew is charged. It stays that way when the finish dates are equal or when
        ' there is neither soil nor rock. Only one of each pair of strict comparisons below can
        ' hold, so at most one charge is made.
        DELAY_SUB = -1
        ' Whichever of digging and hauling ends first is charged for the weekdays until the other
        ' ends. With no hauling volume, D_END_HAULING2 stays at DAT_S, so hauling crews are
        ' charged from DAT_S to the end of digging. nGEN is 1 here, left over from the last task
        ' run.
        If HAS_SOIL = True And HAS_ROCK = False Then
            If D_END_SOIL > D_END_HAULING2 Then
                Charge_Downtime(MyN, Minst, C, nGEN, 3, TM, D_END_HAULING2, D_END_SOIL, DELAY_COST)
                DELAY_SUB = 3 'HAULING
            End If
            If D_END_SOIL < D_END_HAULING2 Then  'IF EXCAVATION IS COMPLETED BEFORE HAULING, CHARGE EXCAVATION CREW
                Charge_Downtime(MyN, Minst, C, nGEN, 0, TM, D_END_SOIL, D_END_HAULING2, DELAY_COST)
                DELAY_SUB = 0 'SOIL EXCAVATION
            End If

        End If


        ' Rock only: the rock finish is compared with the hauling finish in the same way as soil
        ' above.
        If HAS_SOIL = False And HAS_ROCK = True Then
            If D_END_ROCK2 > D_END_HAULING2 Then 'HAULING EQUIPMENT ARE DOWN FOR D_END_ROCK2-D_END_HAULING FOR ROCK EXCAVATION
                Charge_Downtime(MyN, Minst, C, nGEN, 3, TM, D_END_HAULING2, D_END_ROCK2, DELAY_COST)
                DELAY_SUB = 3 'HAULING
            End If

            If D_END_ROCK2 < D_END_HAULING2 Then  'IF EXCAVATION IS COMPLETED BEFORE HAULING, CHARGE EXCAVATION CREW
                Charge_Downtime(MyN, Minst, C, nGEN, 0, TM, D_END_ROCK2, D_END_HAULING2, DELAY_COST)
                DELAY_SUB = 1 'ROCK EXCAVATION
            End If

        End If


        ' With both soil and rock, only the rock finish is compared, because rock is scheduled
        ' after soil and so ends last.
        If HAS_SOIL = True And HAS_ROCK = True Then
            If D_END_ROCK2 > D_END_HAULING2 Then 'HAULING EQUIPMENT ARE DOWN FOR D_END_ROCK2-D_END_HAULING FOR ROCK EXCAVATION
                Charge_Downtime(MyN, Minst, C, nGEN, 3, TM, D_END_HAULING2, D_END_ROCK2, DELAY_COST)
                DELAY_SUB = 3 'HAULING
            End If

            If D_END_ROCK2 < D_END_HAULING2 Then  'IF EXCAVATION IS COMPLETED BEFORE HAULING, CHARGE EXCAVATION CREW
                Charge_Downtime(MyN, Minst, C, nGEN, 0, TM, D_END_ROCK2, D_END_HAULING2, DELAY_COST)
                DELAY_SUB = 1 'ROCK EXCAVATION
            End If

        End If


        ' DELAY_Start is the date the idle period begins, which is the finish of whichever stream
        ' ended first. Case 2 is never reached from this routine.
        Select Case DELAY_SUB
            Case 0
                DELAY_Start = D_END_SOIL
            Case 1
                DELAY_Start = D_END_ROCK2
            Case 2
                'SHEETING
            Case 3
                DELAY_Start = D_END_HAULING2

        End Select

        ' The idle cost is added to a task's stage cost only when charging downtime is enabled.
        ' With DELAY_SUB at -1 no Charge_Downtime ran, so DELAY_COST and DELAY_C are 0.
        If TM.EXC_ChargeDownTime = True Then
            DELAY_C = DELAY_COST
            Select Case DELAY_SUB
                Case 0  'SOIL EXCAVATION
                    ST(MyN).Cost_S.Cexc_Soil += DELAY_COST
                    DELAY_C = DELAY_COST
                Case 1  'ROCK EXCAVATION
                    ST(MyN).Cost_S.Cexc_Rock += DELAY_COST
                    DELAY_C = DELAY_COST
                Case 2  'SHEETING
                    'do nothing (charging used to place the support)
                Case 3  'HAULING
                    ST(MyN).Cost_S.Cexc_Haul += DELAY_COST
                    DELAY_C = DELAY_COST
            End Select

        Else
            'NO CHARGING OF DOWNTIME
            DELAY_C = 0
        End If

    End Sub


    ''' <summary>
    ''' Walks the calendar from D_ST, adding each worked day's output and cost until the accumulated
    ''' output reaches Q. It returns the total cost in TC and, in D_FIN, the day after the last day
    ''' worked. PROD_SAT and PROD_SUN are passed by value; the other arguments are ByRef.
    ''' </summary>
    Sub Schedule_Task(ByRef C As COST, _
                     ByRef Q As Double, _
                     ByRef PROD_D As Double, _
                     ByVal PROD_SAT As Double, _
                     ByVal PROD_SUN As Double, _
                     ByRef C_D As Double, _
                     ByRef C_SAT As Double, _
                     ByRef C_SUN As Double, _
                     ByRef D_ST As Date, _
                     ByRef D_FIN As Date, _
                     ByRef TC As Double)

        Dim i As Integer
        Dim Q_TOT_WORKED As Double = 0.0
        Dim C_TOT_WORKED As Double = 0.0
        Dim D As Date

        ' With no production on any day type the loop could never end. Returning here books no
        ' cost and finishes on the start date.
        If (PROD_D + PROD_SAT + PROD_SUN) <= 0 Then
            TC = 0
            D_FIN = D_ST
            Exit Sub
        End If

        ' A full Monday-to-Friday week of output and cost, used to jump whole weeks at a time.
        Dim WEEK_PROD_D As Double = PROD_D * 5
        Dim WEEK_COST_D As Double = C_D * 5
        D = D_ST

        Do
            Select Case D.DayOfWeek
                Case System.DayOfWeek.Monday  'simulation always starts with work during the week

                    If WEEK_PROD_D > 0 Then

                        ' A whole week is taken only while it still falls strictly short of Q. For
                        ' example, with Q 400 and PROD_D 30, two Mondays jump to 150 and then 300.
                        ' On the third Monday 450 is not below 400, so days are booked one at a
                        ' time (330, 360, 390, 420) and the loop ends on the Thursday.
                        If Q_TOT_WORKED + WEEK_PROD_D < Q Then

                            D = DateAdd(DateInterval.Day, 5, D)
                            C_TOT_WORKED += WEEK_COST_D
                            Q_TOT_WORKED += WEEK_PROD_D

                        Else

                            ' Books Monday alone. Tuesday to Friday are then booked by the Case
                            ' Else branch.
                            D = DateAdd(DateInterval.Day, 1, D)
                            C_TOT_WORKED += C_D
                            Q_TOT_WORKED += PROD_D


                        End If

                    Else

                        ' Without weekday output the week is skipped straight to Saturday and no
                        ' cost is booked for it.
                        D = DateAdd(DateInterval.Day, 5, D)

                    End If


                Case DayOfWeek.Saturday

                    ' A weekend day with no rate is passed over without cost. Such a day still
                    ' lengthens the calendar time between start and finish.
                    If PROD_SAT > 0 Then

                        D = DateAdd(DateInterval.Day, 1, D)
                        C_TOT_WORKED += C_SAT
                        Q_TOT_WORKED += PROD_SAT


                    Else
                        D = DateAdd(DateInterval.Day, 1, D)

                    End If

                Case DayOfWeek.Sunday

                    If PROD_SUN > 0 Then

                        D = DateAdd(DateInterval.Day, 1, D)
                        C_TOT_WORKED += C_SUN
                        Q_TOT_WORKED += PROD_SUN


                    Else
                        D = DateAdd(DateInterval.Day, 1, D)

                    End If

                ' Tuesday to Friday, including a start date that falls midweek, book one weekday
                ' of output and cost each.
                Case Else

                    D = DateAdd(DateInterval.Day, 1, D)
                    C_TOT_WORKED += C_D
                    Q_TOT_WORKED += PROD_D

            End Select


        Loop Until Q_TOT_WORKED >= Q

        ' The Do...Loop body runs at least once, so even a Q of zero books one day. With Q 100 and
        ' PROD_D 30 starting on a Monday, four days are worked, TC is 4 × C_D and D_FIN is Friday.
        TC = C_TOT_WORKED
        D_FIN = D

    End Sub

    ''' <summary>
    ''' Fills rates and daily costs for each worked day type by calling ProductionRate with day code
    ''' 0 (weekday), 1 (Saturday) or 2 (Sunday). The conditions depend only on TM, so within one
    ''' scheduling run a day type is filled either for every task or for none. U_CC keeps the value
    ''' from the last call made.
    ''' </summary>
    Sub GET_PRODUCTIONRATES(ByRef MyN As Integer, _
                            ByRef nGEN As Integer, _
                            ByRef nSUB As Integer, _
                            ByRef EFF_1 As Double, _
                            ByRef ST() As Stage, _
                            ByRef MyW As Wall, _
                            ByRef mYI As ProjectInformation, _
                            ByRef C As COST, _
                            ByRef TM As ConstructionTeam, _
                            ByRef PROD_D As Double, _
                            ByRef PROD_SAT As Double, _
                            ByRef PROD_SUN As Double, _
                            ByRef C_D As Double, _
                            ByRef C_SAT As Double, _
                            ByRef C_SUN As Double, _
                            ByRef U_CC As Double)

        '--------------------------------------------------------------------------
        'COMMENTS: CALCULATES PRODUCTION RATES and COSTS FOR EXCAVATION 
        '          WEEKDAY, SATURDAY, SUNDAY
        '--------------------------------------------------------------------------


        If TM.SHIFTS_REG > 0 Then

            ' Weekday rates are filled only when regular shifts are set. Otherwise PROD_D and C_D
            ' are left as passed in.
            ProductionRate(MyN, nGEN, nSUB, False, TM, EFF_1, MyW, ST, C, mYI, 0, PROD_D, C_D, U_CC)


        End If

        If TM.SAT_WORK = True And TM.SHIFTS_SAT > 0 Then

            ProductionRate(MyN, nGEN, nSUB, False, TM, EFF_1, MyW, ST, C, mYI, 1, PROD_SAT, C_SAT, U_CC)


        End If

        If TM.SUN_WORK = True And TM.SHIFTS_SUN > 0 Then

            ProductionRate(MyN, nGEN, nSUB, False, TM, EFF_1, MyW, ST, C, mYI, 2, PROD_SUN, C_SUN, U_CC)

        End If


    End Sub

    ''' <summary>
    ''' Builds each stage's total excavation cost and running totals across stages. Stage 0 is
    ''' zeroed, and every other stage adds its own cost to the running total of the stage before it.
    ''' </summary>
    Public Sub SUM_EXC_COSTS_1(ByRef ST() As Stage, ByRef C As COST) 'UPWARD COST ROLLUP

        '--------------------------------------------------------------------------
        'COMMENTS: CALCULATES EXCAVATION COSTS FOR EACH STAGE, INCLUDING DELAY 
        '          COSTS, THIS SUBROUTINE CALCULATES CUMULATIVE COSTS AS OF 
        '          EACH STAGE (FROM STAGE 1 TO MyN).
        '--------------------------------------------------------------------------


        Dim N As Integer
        Dim N1 As Integer
        Dim NEND As Integer
        ' Stages are processed in ascending order, so ST(N - 1) already holds its running totals
        ' when stage N reads them.
        NEND = ST.GetUpperBound(0)


        For N = 0 To NEND

            If N = 0 Then

                ' Stage 0 has all of its costs cleared, including any set by scheduling, so it
                ' contributes nothing to the running totals.
                ST(N).Cost_S.Cexc = 0
                ST(N).Cost_S.Cexc_Back = 0
                ST(N).Cost_S.Cexc_BackI = 0
                ST(N).Cost_S.Cexc_BackM = 0
                ST(N).Cost_S.Cexc_Comp = 0
                ST(N).Cost_S.Cexc_Cont = 0
                ST(N).Cost_S.Cexc_Soil = 0
                ST(N).Cost_S.Cexc_Rock = 0
                ST(N).Cost_S.Cexc_Haul = 0

                ST(N).Cost_S.CexcT = 0
                ST(N).Cost_S.Cexc_BackT = 0
                ST(N).Cost_S.Cexc_BackIT = 0
                ST(N).Cost_S.Cexc_BackMT = 0
                ST(N).Cost_S.Cexc_CompT = 0
                ST(N).Cost_S.Cexc_ContT = 0
                ST(N).Cost_S.Cexc_SoilT = 0
                ST(N).Cost_S.Cexc_RockT = 0
                ST(N).Cost_S.Cexc_HaulT = 0

            Else
                N1 = N - 1

                ' Cexc_BackI is added into Cexc_Back in place, so every call adds it once more.
                ST(N).Cost_S.Cexc_Back = ST(N).Cost_S.Cexc_BackI + ST(N).Cost_S.Cexc_Back
                ' The contamination cost is the soil and rock cost times the multiplier minus one.
                ' For example, a multiplier of 1.2 on 1000 of soil and rock gives 200.
                ST(N).Cost_S.Cexc_Cont = (ST(N).Cost_S.Cexc_Soil + ST(N).Cost_S.Cexc_Rock) * (C.C_EXC.MC(C.C_EXC.ContaminationM) - 1)

                ST(N).Cost_S.Cexc = ST(N).Cost_S.Cexc_Back + ST(N).Cost_S.Cexc_Comp + ST(N).Cost_S.Cexc_Soil + ST(N).Cost_S.Cexc_Rock + ST(N).Cost_S.Cexc_Cont + ST(N).Cost_S.Cexc_Haul

                ' Running totals: if stage 1 has Cexc 100 and stage 2 has Cexc 50, CexcT is 100
                ' and then 150.
                ST(N).Cost_S.CexcT = ST(N1).Cost_S.CexcT + ST(N).Cost_S.Cexc
                ST(N).Cost_S.Cexc_BackT = ST(N1).Cost_S.Cexc_BackT + ST(N).Cost_S.Cexc_Back
                ST(N).Cost_S.Cexc_BackIT = ST(N1).Cost_S.Cexc_BackIT + ST(N).Cost_S.Cexc_BackI
                ST(N).Cost_S.Cexc_BackMT = ST(N1).Cost_S.Cexc_BackMT + ST(N).Cost_S.Cexc_BackM
                ST(N).Cost_S.Cexc_CompT = ST(N1).Cost_S.Cexc_CompT + ST(N).Cost_S.Cexc_Comp
                ST(N).Cost_S.Cexc_ContT = ST(N1).Cost_S.Cexc_ContT + ST(N).Cost_S.Cexc_Cont
                ST(N).Cost_S.Cexc_SoilT = ST(N1).Cost_S.Cexc_SoilT + ST(N).Cost_S.Cexc_Soil
                ST(N).Cost_S.Cexc_RockT = ST(N1).Cost_S.Cexc_RockT + ST(N).Cost_S.Cexc_Rock
                ST(N).Cost_S.Cexc_HaulT = ST(N1).Cost_S.Cexc_HaulT + ST(N).Cost_S.Cexc_Haul

            End If

        Next

    End Sub

    ''' <summary>
    ''' Prices idle time for the crews of group nGEN and subgroup nSUB at stage MyN, from D_S to
    ''' D_F. The result in C_T is the crews' combined PROD, times the weekdays between the dates,
    ''' times Minst.
    ''' </summary>
    Public Sub Charge_Downtime(ByRef MyN As Integer, _
                               ByRef Minst As Double, _
                               ByRef C As COST, _
                               ByRef nGEN As Integer, _
                               ByRef nSUB As Integer, _
                               ByRef T As ConstructionTeam, _
                               ByRef D_S As DateTime, _
                               ByRef D_F As DateTime, _
                               ByRef C_T As Double)


        '--------------------------------------------------------------------------
        'COMMENTS: CHARGES WAITING TIME (IDLE TIME) TO THE PROPER CREWS 
        '          AND COMPUTES WAITING TIME COSTS 
        '--------------------------------------------------------------------------


        Dim D_START As Date
        Dim N As Integer
        Dim NEND As Integer
        Dim TOT_CREW As Double
        Dim IDLE_CREW As Double = 0.0
        Dim W_DAYS As Integer
        Dim COUNT As Integer = 0

        ' Walks every crew of the chosen subgroup. Only crews active at stage MyN count toward the
        ' idle amount.
        NEND = T.Crews(nGEN).SubCrews(nSUB).Crews.GetUpperBound(0)

        For N = 0 To NEND
            If T.Crews(nGEN).SubCrews(nSUB).Crews(N).IsActive(MyN) = True Then
                ' Each active crew contributes its PROD value times the number of such crews it
                ' has.
                IDLE_CREW += T.Crews(nGEN).SubCrews(nSUB).Crews(N).PROD * T.Crews(nGEN).SubCrews(nSUB).Ncrews(N)
            End If
        Next

        ' Min(SHIFTS_REG, 1) is 0 when there are no regular shifts, so no cost is charged, and
        ' caps the factor at 1 otherwise.
        IDLE_CREW *= System.Math.Min(T.SHIFTS_REG, 1) 'only downtime during regular shift, no downtimes during off shifts (no work)

        D_START = D_S
        ' Calendar days between the two dates, minus the Saturdays and Sundays counted from D_S up
        ' to the day before D_F. Example: D_S a Friday, D_F the following Monday: 3 days minus 2 weekend
        ' days gives 1 idle working day. CInt rounds any time-of-day fraction to whole days.
        W_DAYS = CInt(D_F.ToOADate - D_S.ToOADate)

        ' If D_F is not after D_S the loop is skipped, and W_DAYS is whatever the date difference
        ' gives, which can be zero or negative.
        Do While D_START < D_F
            If D_START.DayOfWeek = DayOfWeek.Saturday Or D_START.DayOfWeek = DayOfWeek.Sunday Then
                COUNT += 1
            End If

            D_START = DateAdd(DateInterval.Day, 1, D_START)

        Loop

        W_DAYS = W_DAYS - COUNT

        ' For example, an idle amount of 2, one weekday and Minst of 1 give C_T = 2.
        C_T = IDLE_CREW * W_DAYS * Minst

    End Sub
    ''' <summary>
    ''' Charges tieback drilling downtime between D_1 and D_2 to the soil or rock drilling crew
    ''' (group 1). It adds the cost to that stage's installation cost and returns the charged
    ''' subgroup in DELAY_SUB.
    ''' </summary>
    Public Sub Charge_TiebackDownTime(ByRef MyN As Integer, _
                                      ByRef Minst As Double, _
                                      ByRef C As COST, _
                                      ByRef ST() As Stage, _
                                      ByRef TM As ConstructionTeam, _
                                      ByRef D_1 As DateTime, _
                                      ByRef D_2 As DateTime, _
                                      ByRef DELAY_COST As Double, _
                                      ByRef DELAY_SUB As Integer)

        Dim HAS_INSTALLATION As Boolean = False
        'CHARGES DOWNTIME DUE TO INSTALLATION OF TIEBACKS TO THE INSTALLATION CREW

        Dim TB_SOIL As Double  'NUMBER OF TIEBACKS INSTALLED PER STAGE - SOIL DRILLING
        Dim TB_ROCK As Double  'NUMBER OF TIEBACKS  INSTALLED PER STAGE - ROCK DRILLING

        DELAY_COST = 0

        DELAY_SUB = -1 'DEFAULT IS -1 (DO NOT CHARGE EQUIPMENT DOWNTIME TO ANY GROUP TASK)

        ' Stage 0 uses its own quantities. Later stages treat Qtb values as cumulative and take
        ' the difference from the previous stage.
        If MyN = 0 Then
            If ST(MyN).Cost_S.Qtb_Lrock > 0 Or ST(MyN).Cost_S.Qtb_Lsoil > 0 Then
                HAS_INSTALLATION = True
                TB_ROCK = ST(MyN).Cost_S.Qtb_Lrock
                TB_SOIL = ST(MyN).Cost_S.Qtb_Lsoil

            End If
        Else
            If ST(MyN).Cost_S.Qtb_Lrock > 0 Or ST(MyN).Cost_S.Qtb_Lsoil > 0 Then
                HAS_INSTALLATION = True
                ' For example, cumulative soil quantities of 8 at stage 1 and 12 at stage 2 give
                ' TB_SOIL = 4 for stage 2.
                TB_ROCK = ST(MyN).Cost_S.Qtb_Lrock - ST(MyN - 1).Cost_S.Qtb_Lrock
                TB_SOIL = ST(MyN).Cost_S.Qtb_Lsoil - ST(MyN - 1).Cost_S.Qtb_Lsoil

            End If
        End If

        ' HAS_INSTALLATION checks cumulative totals, so it can be true while both differences are
        ' zero. In that case, as with negative differences, no branch below fires and nothing is
        ' charged.
        If HAS_INSTALLATION = True Then
            If TB_ROCK = 0 And TB_SOIL > 0 Then
                Charge_Downtime(MyN, Minst, C, 1, 0, TM, D_1, D_2, DELAY_COST)
                ST(MyN).Cost_S.Ctb_INST_Soil += DELAY_COST
                DELAY_SUB = 0 'SOIL DRILLING FOR INSTALLATION OF TIEBACKS
            End If

            If TB_ROCK > 0 And TB_SOIL = 0 Then
                Charge_Downtime(MyN, Minst, C, 1, 1, TM, D_1, D_2, DELAY_COST)
                DELAY_SUB = 1 'ROCK DRILLING FOR INSTALLATION OF TIEBACKS
                ST(MyN).Cost_S.CTB_INST_Rock += DELAY_COST

            End If

            ' With both soil and rock drilling at this stage, only the soil drilling crew
            ' (subgroup 0) is charged.
            If TB_ROCK > 0 And TB_SOIL > 0 Then
                Charge_Downtime(MyN, Minst, C, 1, 0, TM, D_1, D_2, DELAY_COST)
                DELAY_SUB = 0 'SOIL DRILLING
                ST(MyN).Cost_S.Ctb_INST_Soil += DELAY_COST
            End If

        End If

    End Sub

End Module
