' Works out daily production, daily cost and unit cost for a crew group, and keeps per-stage
' activity flags on a three-level crew tree: general crew, sub crew, then crew. ProductionRate
' picks a sub crew and size inputs from the wall and cost settings, then sums the active crews'
' output. It scales that output by size and efficiency factors and splits the day's shifts into a
' first shift and later shifts to price overtime. CrewDensityEff gives an efficiency factor from
' the working area per crew. The stage routines keep each IsActive array indexed by stage number
' and of equal length at all three levels. AutoACT_ConstructionTeam and Set_ACT_WallCrews switch
' groups on from stage quantities, so a stage's flags must exist before any routine that reads or
' writes index MyN.
Partial Module MOD_ProjectManagement

    ''' <summary>
    ''' Appends one tab-separated record of the crew's ID, name, DES, PROD, UN, MAT and INST to e,
    ''' ending with a line break so repeated calls build a table row by row.
    ''' </summary>
    Sub Crew_To_String(ByRef e As String, ByRef C As Crew, ByRef DIVS As String)
        e = e & C.ID & vbTab
        e = e & C.Name & vbTab
        e = e & C.DES & vbTab
        e = e & C.PROD & vbTab
        e = e & C.UN & vbTab
        e = e & C.MAT & vbTab
        e = e & C.INST & vbNewLine

    End Sub

    ''' <summary>
    ''' Results come back only through PROD, DAILY_C and UNIT_C; Type selects a regular day (0),
    ''' Saturday (1) or Sunday (2). For nGEN 0 the passed nSUB is replaced from the wall type, so
    ''' the same sub crew indices as Set_ACT_WallCrews are used. The caller must have sized the
    ''' IsActive arrays so that index MyN exists.
    ''' </summary>
    Sub ProductionRate(ByRef MyN As Integer, ByVal nGEN As Integer, ByVal nSUB As Integer, ByVal useALT As Boolean, _
                       ByRef T As ConstructionTeam, ByRef EFF_A As Double, _
                   ByRef MyW As Wall, ByRef ST() As Stage, ByRef C As COST, ByRef MyI As MODprojectInfo.ProjectInformation, _
                   ByRef [Type] As Integer, ByRef PROD As Double, ByRef DAILY_C As Double, ByRef UNIT_C As Double)
        Dim Lspt As Double = 1
        Dim i As Integer, UBC As Integer, k As Integer, UBs As Integer
        Dim Ncrew As Double, daily_P As Double
        Dim Cost_M As Double

        Dim B_USE As Boolean = False
        Dim L_USE As Boolean = False

        Dim MySze As Double, MySzeSP As Double
        Dim Cost_L As Double
        Dim SZE_FF As Double
        Dim DoNotAllowLessThan1 As Boolean = False

        '_____________________________________________________
        ' GET THE CORRECT L and M
        '_____________________________________________________
        Select Case nGEN
            Case 0  'CONSTRUCTION
                Cost_L = C.C_WALL.f
                Cost_M = C.C_WALL.m

                B_USE = C.C_WALL.Use_SizeFactors
                DoNotAllowLessThan1 = C.C_WALL.DoNotAllowLessThan1

                ' Maps wall type and SHP_Type to the construction sub crew, and picks the size
                ' pair passed to Size_M: the actual size (MySzeSP) and the standard size from the
                ' cost settings (MySze).
                Select Case MyW.WallType
                    Case 0 ' Soldier Pile
                        Select Case C.C_WALL.SHP_Type
                            Case 0
                                nSUB = 0
                                MySzeSP = MyW.Beam.D
                                MySze = C.C_WALL.SP_ST_D
                            Case 1
                                nSUB = 1
                                Select Case MyI.UnitSystem
                                    ' The wall width is scaled by 12 under US units and by 100
                                    ' under SI units before it is compared with the standard size.
                                    Case UNITtype.US : MySzeSP = (MyW.W * 12)
                                    Case UNITtype.SI : MySzeSP = (MyW.W * 100)
                                End Select
                                MySze = C.C_WALL.SP_ST_D
                        End Select
                    Case 1
                        Select Case C.C_WALL.SHP_Type
                            Case 0
                                nSUB = 2
                            Case 1
                                nSUB = 3
                        End Select
                        MySzeSP = MyW.L
                        MySze = C.C_WALL.SHP_ST_D

                    Case 2
                        nSUB = 4
                        Select Case MyI.UnitSystem
                            Case UNITtype.US : MySzeSP = (MyW.W * 12)
                            Case UNITtype.SI : MySzeSP = (MyW.W * 100)
                        End Select
                        MySze = C.C_WALL.SCP_ST_D

                    Case 3
                        nSUB = 5
                        Select Case MyI.UnitSystem
                            Case UNITtype.US : MySzeSP = (MyW.W * 12)
                            Case UNITtype.SI : MySzeSP = (MyW.W * 100)
                        End Select
                        MySze = C.C_WALL.SCP_ST_D

                    ' Wall types 4 and 5 both use sub crew 6, or sub crew 7 when useALT is set,
                    ' matching the extra sub crew that Set_ACT_WallCrews switches on when there is
                    ' tremie rock volume.
                    Case 4 ' Tangent Pile Wall
                        nSUB = 6
                        If useALT Then nSUB = 7

                        MySzeSP = MyW.L
                        MySze = C.C_WALL.SHP_ST_D

                    Case 5 ' Tangent Pile Wall
                        nSUB = 6
                        If useALT Then nSUB = 7

                        MySzeSP = MyW.L

                        MySze = C.C_WALL.SHP_ST_D
                End Select
            Case 1  ' EXCAVATION

                ' Only excavation sub crews 0 and 1 load cost and size inputs; for any other nSUB
                ' the costs stay 0 and B_USE stays False, so the size factor stays 1.
                If nSUB <= 1 Then
                    Cost_L = C.C_EXC.f
                    Cost_M = C.C_EXC.m
                    ' The actual size here is the depth from the wall top down to the elevation of
                    ' this stage's excavation level.
                    MySzeSP = MyW.Top - MyW.EL(MyW.iExc(MyN))
                    MySze = C.C_EXC.ST_D
                    B_USE = C.C_EXC.Use_Sizefactors
                End If

            ' Reinforcement gets fixed placeholder inputs, but B_USE stays False, so they never
            ' reach Size_M and the size factor stays 1.
            Case 2  ' REINFORCEMENT
                MySzeSP = 1
                MySze = 1
                Cost_M = 2
                Cost_L = 1
                DoNotAllowLessThan1 = False

            ' Dewatering sets nothing, so SZE_FF ends up equal to EFF_A.
            Case 3  'DEWATERING
        End Select
        '_____________________________________________________

        SZE_FF = 1
        ' The Size_M result is inverted, so a larger factor means lower output. For example,
        ' Size_M = 1.25 gives 0.8, and with EFF_A = 0.9 the factor becomes 0.72.
        If B_USE Then
            SZE_FF = MOD_COST.Size_M(Cost_M, MySzeSP, MySze, Cost_L, DoNotAllowLessThan1)
            SZE_FF = 1 / SZE_FF
        End If
        SZE_FF = SZE_FF * EFF_A

        'CALCULATE THE CURRENT PRODUCTION RATE

        UBC = T.Crews(nGEN).SubCrews(nSUB).Crews.GetUpperBound(0)
        Ncrew = 0
        daily_P = 0
        ' Ncrew adds PROD times crew count over the crews active in stage MyN, and daily_P adds
        ' the same product times INST. Two crews with PROD 10 and one with PROD 5, at INST 100 and
        ' 200, give Ncrew = 25 and daily_P = 2000 + 1000 = 3000.
        For i = 0 To UBC
            If T.Crews(nGEN).SubCrews(nSUB).Crews(i).IsActive(MyN) Then
                Ncrew = Ncrew + T.Crews(nGEN).SubCrews(nSUB).Crews(i).PROD * T.Crews(nGEN).SubCrews(nSUB).Ncrews(i)
                daily_P = daily_P + T.Crews(nGEN).SubCrews(nSUB).Crews(i).PROD * T.Crews(nGEN).SubCrews(nSUB).Ncrews(i) * T.Crews(nGEN).SubCrews(nSUB).Crews(i).INST
            End If
        Next

        Dim Eff1 As Double = 1, Eff2 As Double = 1, Eff3 As Double = 1
        Dim H1 As Double, H2 As Double, H3 As Double

        ' Each USE flag at index k is paired with the percentage at index k+1. Eff1 later scales
        ' the second shift, Eff2 the third shift and Eff3 the weekend output; any efficiency not
        ' switched on stays 1.
        If T.SHIFT_EFF_USE(0) Then Eff1 = T.SHIFT_EFF(1) / 100
        If T.SHIFT_EFF_USE(1) Then Eff2 = T.SHIFT_EFF(2) / 100
        If T.SHIFT_EFF_USE(2) Then Eff3 = T.SHIFT_EFF(3) / 100
        '________________________+_+___________________+_+___________

        'CALCULATE MAXIMUM TOTAL PRODUCTION
        Dim Prod_T As Double = 0

        ' On a Saturday or Sunday without work, control jumps to DONE with production, daily cost
        ' and unit cost still at their zero defaults.
        Select Case [Type]
            Case 0   'REGULAR
                H1 = T.SHIFTS_REG
            Case 1    'SAT
                H1 = T.SHIFTS_SAT

                'IF THERE IS NO SATURDAY WORK, THEN JUST SKIP THE DAY
                '--------------------------------------------------------------------------------

                If Not T.SAT_WORK Then H1 = 0 : GoTo DONE

            Case 2    'SUN
                H1 = T.SHIFTS_SUN
                'IF THERE IS NO SUNDAY WORK, THEN JUST SKIP THE DAY

                If Not T.SUN_WORK Then H1 = 0 : GoTo DONE

        End Select

        'CHECK HOW MANY NORMAL SHIFTS AND HOW MANY ARE TO BE CONSIDERED AS OVERTIME
        Dim NOV1 As Double = 0, NOV2 As Double = 0, NOV3 As Double = 0

        'H1 is the number of shifts of the day
        '_______________________________________________________________________

        If H1 <= 1 Then NOV1 = 1 : NOV2 = 0 : NOV3 = 0
        ' Shifts up to 1 count as one full first shift, even a fraction or 0. The rest goes to the
        ' second and third shifts: H1 = 2.5 gives NOV1 = 1, NOV2 = 1 and NOV3 = 0.5. A value above
        ' 3 matches no branch, so all three shares stay 0.
        If H1 > 1 And H1 <= 2 Then NOV1 = 1 : NOV2 = H1 - 1 : NOV3 = 0
        If H1 > 2 And H1 <= 3 Then NOV1 = 1 : NOV2 = 1 : NOV3 = H1 - 2

        ' Example: Ncrew 25, Eff1 0.9, Eff2 0.8 and H1 = 2.5 give 25 × (1 + 0.9 + 0.5 × 0.8) =
        ' 57.5 units before the size factor.
        Prod_T = Ncrew * (NOV1 * 1 + NOV2 * Eff1 + NOV3 * Eff2)
        '_______________________________________________________

        'WORK OUT OVERTIME
        H1 = Ncrew * NOV1 * SZE_FF
        H2 = Ncrew * NOV2 * SZE_FF
        H3 = Ncrew * NOV3 * SZE_FF

        ' The weekend efficiency applies to Type 2 or 3 only, so Saturday (Type 1) output is not
        ' reduced by Eff3.
        If [Type] = 2 Or [Type] = 3 Then
            Prod_T = Prod_T * Eff3
            H1 = H1 * Eff3
            H2 = H2 * Eff3
            H3 = H3 * Eff3
        End If


        ' The size factor is applied after the shift and weekend scaling, so PROD already includes
        ' EFF_A.
        Prod_T = Prod_T * SZE_FF

        'OVERTIME - WHICH APPLIES TO EVERYONE -
        Dim OT1 As Double = 1, OT2 As Double = 1, OT3 As Double = 1, OTT As Double = 1
        Dim daily_Cost As Double = 0
        Dim Ot1_daily_C As Double = 0
        Dim Ot2_daily_C As Double = 0
        Dim Ot3_daily_C As Double = 0

        Dim DAY_CST As Double = 0
        Dim UCOST As Double = 0

        ' On a regular day only the later shifts get the overtime rate (OTT), and the first shift
        ' keeps a multiplier of 1. On Saturday and Sunday OT3 takes the same rate, so the first
        ' shift is paid at overtime too.
        Select Case [Type]
            Case 0 ' REGULAR
                If T.OVER_REG_USE Then OT1 = T.OVER_REG : OTT = OT1

            Case 1 '  SATURDAY
                If T.OVER_SAT_USE Then OT1 = T.OVER_SAT : OTT = OT1 : OT3 = OT1

            Case 2 '  SUNDAY
                If T.OVER_SUN_USE Then OT1 = T.OVER_SUN : OTT = OT1 : OT3 = OT1 'OVERTIME PAY ON SUNDAY
        End Select

        ' Each shift's cost is daily_P times its share times its multiplier. Example: daily_P
        ' 3000, H1 = 2.5 and a regular overtime rate of 1.5 give 3000 + 4500 + 2250 = 9750.
        If NOV1 <= 1 Then Ot1_daily_C = daily_P * NOV1 * OT3 : DAY_CST = Ot1_daily_C * NOV1
        If NOV2 >= 0 Then Ot2_daily_C = daily_P * NOV2 * OTT : DAY_CST = Ot2_daily_C * NOV2
        If NOV3 >= 0 Then Ot3_daily_C = daily_P * NOV3 * OTT : DAY_CST = Ot3_daily_C * NOV3

        daily_Cost = Ot1_daily_C + Ot2_daily_C + Ot3_daily_C
        ' The unit cost divides by the size-scaled production. With the figures above and SZE_FF =
        ' 1, 9750 / 57.5 ≈ 169.57 per unit.
        UCOST = daily_Cost / Prod_T
' Reached either after the full calculation or straight from a non-working weekend day.
DONE:
        PROD = Prod_T
        DAILY_C = daily_Cost
        UNIT_C = UCOST
    End Sub

    ''' <summary>
    ''' Returns 1 unless the general crew uses efficiency and is active in stage MyN. In that case
    ''' the area per crew gives 0 at or below EF0, 1 above EF1, and a linear value in between. MyA
    ''' is ByRef and is overwritten with the per-crew area when that branch runs.
    ''' </summary>
    Function CrewDensityEff(ByRef MyN As Integer, _
                        ByRef nGEN As Integer, _
                        ByRef nSUB As Integer, _
                        ByRef T As ConstructionTeam, _
                        ByRef MyW As Wall, ByRef ST() As Stage, _
                        ByRef DR_Side As Integer, _
                        ByRef C As COST, _
                        ByRef MyA As Double, ByVal CalculateArea As Boolean) As Double

        Dim TotalCrews As Integer

        Dim n As Integer, NT As Integer, iii As Integer, SZE As Integer, UB As Integer

        Dim EFF As Double = 1

        ' DR_Side -1 measures from the wall's right face (X + W) to the last right surface point,
        ' and 1 measures from the first left surface point to the wall's X. Any other value keeps
        ' the MyA passed in. The result is then multiplied by Exc_L when Use_Length is set.
        If CalculateArea Then

            Select Case DR_Side
                Case -1  ' Right, not assigned
                    UB = ST(MyN).SurfaceR.GetUpperBound(0)
                    MyA = (ST(MyN).SurfaceR(UB).X - (MyW.X + MyW.W))
                Case 1 ' left
                    MyA = MyW.X - ST(MyN).SurfaceL(0).X
            End Select

            If C.Use_Length Then MyA = MyA * C.Exc_L

        End If

        ' SZE counts crew entries in the chosen sub crew, not the Ncrews numbers. For nGEN 0 both
        ' branches give the same value.
        SZE = T.Crews(nGEN).SubCrews(nSUB).Crews.GetUpperBound(0) + 1
        Select Case nGEN
            Case 0
                TotalCrews = (SZE)
                If T.Crews(nGEN).IsActive(MyN) Then TotalCrews = (SZE)

            Case 1
                TotalCrews = (SZE)
                ' When the reinforcement group is active, excavation adds the crew counts of
                ' reinforcement sub crews 0 to 2 that are active in this stage. Reinforcement, in
                ' turn, adds excavation sub crews 0 and 1.
                If T.Crews(2).IsActive(MyN) Then
                    UB = T.Crews(2).SubCrews.GetUpperBound(0)
                    iii = 0
                    Do While iii <= 2
                        If T.Crews(2).SubCrews(iii).IsActive(MyN) Then TotalCrews = TotalCrews + SubCrewCount(T.Crews(2).SubCrews(iii))
                        iii = iii + 1
                    Loop
                End If
            Case 2
                TotalCrews = (SZE)
                If T.Crews(1).IsActive(MyN) Then
                    UB = T.Crews(1).SubCrews.GetUpperBound(0)
                    iii = 0
                    Do While iii <= 1
                        If T.Crews(1).SubCrews(iii).IsActive(MyN) Then TotalCrews = TotalCrews + SubCrewCount(T.Crews(1).SubCrews(iii))
                        iii = iii + 1
                    Loop

                End If
        End Select

        'CHECK EFFICIENCY OF USING REGULAR SIZE CREW

        If T.Crews(nGEN).UseEFF And T.Crews(nGEN).IsActive(MyN) Then
            ' Example: EF0 10, EF1 30 and an area of 80 shared by 4 crews give 20 per crew, so EFF
            ' = (20 − 10) / 20 = 0.5.
            MyA = MyA / TotalCrews
            If MyA <= T.Crews(nGEN).EF0 Then EFF = 0
            If MyA > T.Crews(nGEN).EF0 And MyA <= T.Crews(nGEN).EF1 Then EFF = (MyA - T.Crews(nGEN).EF0) / (T.Crews(nGEN).EF1 - T.Crews(nGEN).EF0)

            If MyA > T.Crews(nGEN).EF1 Then EFF = 1

        End If

        Return EFF
    End Function

    ''' <summary>
    ''' Adds the Ncrews counts, giving the number of crews deployed rather than the number of crew
    ''' entries in the sub crew.
    ''' </summary>
    Private Function SubCrewCount(ByRef SB As SubCrew) As Integer
        Dim n As Integer = 0
        Dim k As Integer
        For k = 0 To SB.Ncrews.GetUpperBound(0)
            n = n + SB.Ncrews(k)
        Next
        Return n
    End Function

    ''' <summary>
    ''' Sizes every IsActive array, at all three levels, to the stage list's upper bound. ReDim
    ''' Preserve keeps the existing flags, new stages start False, and a shorter stage list drops
    ''' the trailing flags.
    ''' </summary>
    Sub Redim_ContructionTeamForStages(ByRef T As ConstructionTeam, ByRef ST() As Stage)
        Dim i As Integer, ii As Integer, iii As Integer, N As Integer
        Dim UBC As Integer, UBS As Integer, UBsS As Integer
        '___________________________________________________________________

        N = ST.GetUpperBound(0)

        UBC = T.Crews.GetUpperBound(0)
        For i = 0 To UBC
            ReDim Preserve T.Crews(i).IsActive(N)
            UBS = T.Crews(i).SubCrews.GetUpperBound(0)
            For ii = 0 To UBS
                ReDim Preserve T.Crews(i).SubCrews(ii).IsActive(N)
                UBsS = T.Crews(i).SubCrews(ii).Crews.GetUpperBound(0)
                For iii = 0 To UBsS
                    ReDim Preserve T.Crews(i).SubCrews(ii).Crews(iii).IsActive(N)
                Next

            Next

        Next
        '________________________________________________________________________________

    End Sub

    ''' <summary>
    ''' Sets every flag at stage MyN, at all three levels, to MyVAL, so flags left by earlier
    ''' auto-activation can be cleared before it runs again.
    ''' </summary>
    Sub Reset_ConstructionTeamActive(ByRef MyN As Integer, ByRef T As ConstructionTeam, ByRef MyVAL As Boolean)
        Dim IMAX As Integer = T.Crews(0).IsActive.GetUpperBound(0)
        Dim i As Integer, ii As Integer, iii As Integer, UBC As Integer, UBs As Integer, UBss As Integer

        UBC = T.Crews.GetUpperBound(0)
        For i = 0 To UBC
            T.Crews(i).IsActive(MyN) = MyVAL
            UBs = T.Crews(i).SubCrews.GetUpperBound(0)
            For ii = 0 To UBs
                T.Crews(i).SubCrews(ii).IsActive(MyN) = MyVAL
                UBss = T.Crews(i).SubCrews(ii).Crews.GetUpperBound(0)
                For iii = 0 To UBss
                    T.Crews(i).SubCrews(ii).Crews(iii).IsActive(MyN) = MyVAL
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Sets the upper bound of every IsActive array to nS and writes VAL into that slot. With
    ''' SetSameAsBefore, the slot then copies stage nS − 1 at each level, which needs nS to be at
    ''' least 1.
    ''' </summary>
    Sub Add_StageForCrews(ByRef T As ConstructionTeam, ByRef nS As Integer, ByVal VAL As Boolean, ByVal SetSameAsBefore As Boolean)
        Dim i As Integer, ii As Integer, iii As Integer, N As Integer
        Dim UBC As Integer, UBS As Integer, UBsS As Integer
        '___________________________________________________________________

        N = nS

        UBC = T.Crews.GetUpperBound(0)
        For i = 0 To UBC
            ReDim Preserve T.Crews(i).IsActive(N)
            T.Crews(i).IsActive(N) = VAL

            UBS = T.Crews(i).SubCrews.GetUpperBound(0)
            For ii = 0 To UBS
                ReDim Preserve T.Crews(i).SubCrews(ii).IsActive(N)
                T.Crews(i).SubCrews(ii).IsActive(N) = VAL
                UBsS = T.Crews(i).SubCrews(ii).Crews.GetUpperBound(0)
                For iii = 0 To UBsS
                    ReDim Preserve T.Crews(i).SubCrews(ii).Crews(iii).IsActive(N)
                    T.Crews(i).SubCrews(ii).Crews(iii).IsActive(N) = VAL
                Next

            Next

        Next
        '________________________________________________________________________________
        If SetSameAsBefore Then
            For i = 0 To UBC
                '5/28/18
                T.Crews(i).IsActive(N) = T.Crews(i).IsActive(N - 1)
                UBS = T.Crews(i).SubCrews.GetUpperBound(0)
                For ii = 0 To UBS
                    T.Crews(i).SubCrews(ii).IsActive(N) = T.Crews(i).SubCrews(ii).IsActive(N - 1)

                    UBsS = T.Crews(i).SubCrews(ii).Crews.GetUpperBound(0)
                    For iii = 0 To UBsS
                        T.Crews(i).SubCrews(ii).Crews(iii).IsActive(N) = _
                            T.Crews(i).SubCrews(ii).Crews(iii).IsActive(N - 1)
                    Next

                Next

            Next
        End If
    End Sub

    '8/28/18
    Sub Delete_StageForCrews(ByRef T As ConstructionTeam, ByRef MyN As Integer)
        Dim i As Integer, ii As Integer, iii As Integer
        ' The stage count is read from the first general crew only, which relies on the Redim, Add
        ' and Delete routines keeping all arrays the same length.
        Dim N As Integer = T.Crews(0).IsActive.GetUpperBound(0)
        Dim UBC As Integer, UBs As Integer, UBss As Integer
        '___________________________________________________________________

        '5/28/18
        If MyN < N Then
            'UPDATE VALUES
            For i = MyN To N - 1
                ' Shifts later stages down by one. Deleting stage 2 of stages 0 to 4 copies 3 into
                ' 2 and 4 into 3, and the last slot is then cut off below.
                Copy_StageForCrews(T, i + 1, i)
            Next

        End If

        '5/28/18
        'ERASE
        UBC = T.Crews.GetUpperBound(0)
        N = N - 1
        For i = 0 To UBC

            ReDim Preserve T.Crews(i).IsActive(N)

            UBs = T.Crews(i).SubCrews.GetUpperBound(0)
            For ii = 0 To UBs
                ReDim Preserve T.Crews(i).SubCrews(ii).IsActive(N)

                UBss = T.Crews(i).SubCrews(ii).Crews.GetUpperBound(0)
                For iii = 0 To UBss
                    ReDim Preserve T.Crews(i).SubCrews(ii).Crews(iii).IsActive(N)
                Next

            Next

        Next
        '________________________________________________________________________________
    End Sub

    ''' <summary>
    ''' Copies stage n1's flags into stage n2 at all three levels. Both indices must already exist
    ''' in every array.
    ''' </summary>
    Sub Copy_StageForCrews(ByRef T As ConstructionTeam, ByRef n1 As Integer, ByRef n2 As Integer)
        Dim i As Integer, ii As Integer, iii As Integer
        Dim UBC As Integer, UBs As Integer, UBss As Integer
        '___________________________________________________________________

        UBC = T.Crews.GetUpperBound(0)
        For i = 0 To UBC
            T.Crews(i).IsActive(n2) = T.Crews(i).IsActive(n1)
            UBs = T.Crews(i).SubCrews.GetUpperBound(0)
            For ii = 0 To UBs
                T.Crews(i).SubCrews(ii).IsActive(n2) = T.Crews(i).SubCrews(ii).IsActive(n1)
                'FOR NOW IS OK to set all crews the same....
                UBss = T.Crews(i).SubCrews(ii).Crews.GetUpperBound(0)
                For iii = 0 To UBss
                    T.Crews(i).SubCrews(ii).Crews(iii).IsActive(n2) = T.Crews(i).SubCrews(ii).Crews(iii).IsActive(n1)
                Next
            Next
        Next

    End Sub

    'EACH TIME AN STAGE IS MODIFIED, AFTER ----- IT NEEDS SUB CREWS ACTIVITY STUFF TO BE EMPTY
    '1. WHEN GO TO PRESENT STAGE, CHECK @ BASIC QUANITITES AND ACTIVATE/DEACTIVATE SUB CREWS
    'I ACTIVATE Sub Crews only when comint to the Stage

    Sub Insert_StageForCrews(ByRef T As ConstructionTeam, ByRef MyN As Integer)
        ' Appends a slot that copies the last stage, then moves flags up one place from the end
        ' down to MyN + 1. With old stages 0 to 3 and MyN = 1, the copies are 3→4, 2→3 and 1→2, so
        ' stages 1 and 2 end up with the same flags.
        Dim i As Integer, N As Integer, n2 As Integer, LBC As Integer
        LBC = T.Crews(0).IsActive.GetUpperBound(0)
        N = LBC + 1

        Add_StageForCrews(T, N, False, True)

        'COPY 
        If N > 1 And MyN < N Then
            For i = N To MyN + 1 Step -1
                n2 = i - 1
                Copy_StageForCrews(T, n2, i)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Only ever sets flags to True. Anything already active in stage MyN stays active unless
    ''' Reset_ConstructionTeamActive clears it first. On stage 0 the wall crews are rebuilt through
    ''' Set_ACT_WallCrews.
    ''' </summary>
    Sub AutoACT_ConstructionTeam(ByRef MyN As Integer, ByRef myW As Wall, ByRef ST() As Stage, _
                                 ByRef T As ConstructionTeam, ByRef C As COST, ByRef DR_SIDE As Integer)
        Dim Cost_M As Double

        Dim i As Integer, k As Integer, UBC As Integer, SZE As Integer

        'AUTO - SPECIFY CREWS NORMALLY WORKING
        If MyN = 0 Then Set_ACT_WallCrews(T, myW, C, ST) '_______________________________________________________________

        ' Excavation sub crews 0 to 3 follow the stage's soil, rock, back and haul volumes. Each
        ' one, with all its crews, is switched on when its volume is positive.
        If ST(MyN).Cost_S.Vexc_Soil > 0 Then
            T.Crews(1).SubCrews(0).IsActive(MyN) = True
            SZE = T.Crews(1).SubCrews(0).Crews.GetUpperBound(0)
            For k = 0 To SZE
                T.Crews(1).SubCrews(0).Crews(k).IsActive(MyN) = True
            Next
        End If

        If ST(MyN).Cost_S.Vexc_Rock > 0 Then
            T.Crews(1).SubCrews(1).IsActive(MyN) = True
            SZE = T.Crews(1).SubCrews(1).Crews.GetUpperBound(0)
            For k = 0 To SZE
                T.Crews(1).SubCrews(1).Crews(k).IsActive(MyN) = True
            Next
        End If

        If ST(MyN).Cost_S.Vexc_Back > 0 Then
            T.Crews(1).SubCrews(2).IsActive(MyN) = True
            SZE = T.Crews(1).SubCrews(2).Crews.GetUpperBound(0)
            For k = 0 To SZE
                T.Crews(1).SubCrews(2).Crews(k).IsActive(MyN) = True
            Next
        End If

        If ST(MyN).Cost_S.Vexc_Haul > 0 Then
            T.Crews(1).SubCrews(3).IsActive(MyN) = True
            SZE = T.Crews(1).SubCrews(3).Crews.GetUpperBound(0)
            For k = 0 To SZE
                T.Crews(1).SubCrews(3).Crews(k).IsActive(MyN) = True
            Next
        End If



        'REINFORCEMENT
        'SHEAR COMB    CM Cost_S.Qtb_Lrock
        'SOIL NAIL     CM Cost_S.Qtb_Lsoil
        'WALES/STR.   Kg         Qwales_W Qstr_W
        'SLAB           Qslab_Vconc
        '_________________________________________________________________________-
        If MyN = 0 Then

            ' On the first stage, any positive reinforcement quantity switches on the matching sub
            ' crew: soil nails 0, rock 1, wales or struts 2, slab 3.
            If ST(MyN).Cost_S.Qtb_Lsoil > 0 Then
                T.Crews(2).SubCrews(0).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(0).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(0).Crews(k).IsActive(MyN) = True
                Next
            End If

            If ST(MyN).Cost_S.Qtb_Lrock > 0 Then
                T.Crews(2).SubCrews(1).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(1).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(1).Crews(k).IsActive(MyN) = True
                Next
            End If

            If ST(MyN).Cost_S.Qwales_W > 0 Or ST(MyN).Cost_S.Qstr_W > 0 Then
                T.Crews(2).SubCrews(2).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(2).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(2).Crews(k).IsActive(MyN) = True
                Next
            End If

            If ST(MyN).Cost_S.Qslab_Vconc > 0 Then
                T.Crews(2).SubCrews(3).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(3).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(3).Crews(k).IsActive(MyN) = True
                Next
            End If


        Else
            ' On later stages a reinforcement sub crew is switched on only when its quantity is
            ' larger than in the previous stage. An unchanged quantity leaves the crew as it was.
            If ST(MyN).Cost_S.Qtb_Lsoil > ST(MyN - 1).Cost_S.Qtb_Lsoil Then
                T.Crews(2).SubCrews(0).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(0).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(0).Crews(k).IsActive(MyN) = True
                Next
            End If

            If ST(MyN).Cost_S.Qtb_Lrock > ST(MyN - 1).Cost_S.Qtb_Lrock Then
                T.Crews(2).SubCrews(1).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(1).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(1).Crews(k).IsActive(MyN) = True
                Next
            End If

            If ST(MyN).Cost_S.Qwales_W > ST(MyN - 1).Cost_S.Qwales_W Or ST(MyN).Cost_S.Qstr_W > ST(MyN - 1).Cost_S.Qstr_W Then
                T.Crews(2).SubCrews(2).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(2).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(2).Crews(k).IsActive(MyN) = True
                Next
            End If

            If ST(MyN).Cost_S.Qslab_Vconc > ST(MyN - 1).Cost_S.Qslab_Vconc Then
                T.Crews(2).SubCrews(3).IsActive(MyN) = True
                SZE = T.Crews(2).SubCrews(3).Crews.GetUpperBound(0)
                For k = 0 To SZE
                    T.Crews(2).SubCrews(3).Crews(k).IsActive(MyN) = True
                Next
            End If
        End If
        '_______________________________________________________________

    End Sub

    ''' <summary>
    ''' Sets the flag at stage MyN for every sub crew, and for their crews when SetSmallCrew is set.
    ''' The general crew's own flag is not touched.
    ''' </summary>
    Sub Set_GeneralCrew_ACT(ByRef GN As GeneralCrew, ByVal MyN As Integer, ByVal VAL As Boolean, ByVal SetSmallCrew As Boolean)
        Dim IMAX As Integer = GN.IsActive.GetUpperBound(0)
        Dim i As Integer, ii As Integer, iii As Integer, IMAXS As Integer

        iMAXS = GN.SubCrews.GetUpperBound(0)
        For i = 0 To iMAXS
            GN.SubCrews(i).IsActive(MyN) = VAL
            If SetSmallCrew Then
                iii = GN.SubCrews(i).Crews.GetUpperBound(0)
                For ii = 0 To iii
                    GN.SubCrews(i).Crews(ii).IsActive(MyN) = VAL
                Next
            End If
        Next i


    End Sub

    ''' <summary>
    ''' Sets the sub crew's flag at stage MyN, and the same flag on all its crews when SetAllCrews
    ''' is set.
    ''' </summary>
    Sub Set_SubCrew_ACT(ByRef SB As SubCrew, ByRef MyN As Integer, ByRef VAL As Boolean, ByRef SetAllCrews As Boolean)
        SB.IsActive(MyN) = VAL
        Dim ii As Integer
        Dim UB As Integer = SB.Crews.GetUpperBound(0)
        If SetAllCrews Then
            For ii = 0 To UB
                SB.Crews(ii).IsActive(MyN) = VAL
            Next
        End If


    End Sub

    ''' <summary>
    ''' Clears construction sub crews and their crews for indices 0 through the upper bound of the
    ''' wall's excavation list. It then marks the construction group active only at stage 0 and
    ''' activates the sub crew for the wall type there. The index choice matches ProductionRate's
    ''' nSUB mapping.
    ''' </summary>
    Sub Set_ACT_WallCrews(ByRef T As ConstructionTeam, ByRef MyW As Wall, ByRef C As COST, ByRef ST() As Stage)
        Dim i As Integer, ii As Integer, iii As Integer, N As Integer
        Dim UBC As Integer, UBS As Integer, UBssCrews As Integer

        Dim CHECKIfTremie As Boolean
        Dim SubV As Double, RockV As Double
        Dim N_Place As Integer
        '___________________________________________________________________
        ' Set General Crew ACTIVE
        '___________________________________________________________________

        For i = 0 To MyW.iExc.GetUpperBound(0)
            Set_GeneralCrew_ACT(T.Crews(0), i, False, True)
        Next


        ' Set_GeneralCrew_ACT leaves the general crew's own flag alone, so it is set here for
        ' stage 0.
        T.Crews(0).IsActive(0) = True

        'SELECT ACTIVITIES
        Select Case MyW.WallType
            Case 0 ' Soldier PileS
                Select Case C.C_WALL.SHP_Type
                    Case 0 'Round Pile
                        N_Place = 0
                    Case 1
                        N_Place = 1
                End Select
            Case 1
                Select Case C.C_WALL.SHP_Type
                    Case 0
                        N_Place = 2
                    Case 1
                        N_Place = 3
                End Select
            Case 2 ' Secant Pile
                N_Place = 4
            Case 3
                N_Place = 5
            Case 4 ' Secondary Tangent Pile

                N_Place = 6

                '_________________________________________________ 
                SubV = ST(0).Cost_S.Qwall_Tremie_Vsoil
                RockV = ST(0).Cost_S.Qwall_Tremie_Vrock

                ' For tangent pile walls, tremie rock volume in the first stage also switches on
                ' sub crew 7 below.
                If RockV > 0 Then CHECKIfTremie = True
                '_________________________________________________________________________

            Case 5 ' Primary Tangent Pile

                N_Place = 6

                '_________________________________________________ 
                SubV = ST(0).Cost_S.Qwall_Tremie_Vsoil
                RockV = ST(0).Cost_S.Qwall_Tremie_Vrock

                If RockV > 0 Then CHECKIfTremie = True
                '_________________________________________________________________________


        End Select
        ' A wall type outside 0 to 5 leaves N_Place at 0, so sub crew 0 is activated.
        Set_SubCrew_ACT(T.Crews(0).SubCrews(N_Place), 0, True, True)

        If CHECKIfTremie Then
            N_Place = 7
            Set_SubCrew_ACT(T.Crews(0).SubCrews(N_Place), 0, True, True)

        End If
    End Sub

End Module
