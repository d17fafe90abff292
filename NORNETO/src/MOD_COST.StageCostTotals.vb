' Assembles the cost of one excavation stage. Calculate_StageCost derives installation and
' material factors from the COST settings. It then fills the stage's StageCost record by calling
' the wall, tieback, strut, wale, slab, excavation and dewatering routines in turn. When a right
' wall is used, the wall, excavation and dewatering routines also run against DS.StagesR, and
' their quantities and costs are added onto the stage records. COST_ADD_TOTAL then sums the
' component totals and splits out the markups, after which a cost per excavated face area is
' stored. Get_Minst and Get_Mmat return the same factors on demand, and DRAW_COST_ESTIMATION
' prints a stage's stored results.
Imports NORNETO.MOD_FILES
Imports NORNETO.ModMain


Partial Module MOD_COST

    ''' <summary>
    ''' Expects ST(MyN) and MyW(0) to exist, and also MyW(1), DS.StagesR(MyN) and DS.RT_Wal(1) when
    ''' the right wall is used. Every called routine writes into a Cost_S record, so order matters:
    ''' all component costs must be in place before COST_ADD_TOTAL sums them at the end.
    ''' </summary>
    Public Sub Calculate_StageCost(ByVal MyN As Integer, ByRef ST() As Stage, ByRef MyW() As Wall, ByRef SP() As Support, ByRef GWT As GroundWater, ByRef B As Boring, ByRef C As COST, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)

        'Calls other functions that calculate costs/quantities for components of stage cost.
        'Receives the cost data of a specific stage. Also calls the addtion functions.
        'ALL THESE VARIABLES ARE BROUGH IN FROM THE PREVIOUS MODULE AND ARE INITIALIZED THERE. THEY ARE PASSED ALONG BY REFERENCE

        Dim I As Integer, L As Integer
        Dim Max_Top_Diff As Double, Max_Top_Diff_R As Double

        Dim CorFact As Double, CorFactC As Double

        Dim Pall As Double

        Dim ULD As Integer

        'Total cost factor to account for all extra costs.

        If C.Use_total_M = True Then
            ' CorFact scales installation costs and CorFactC scales material costs. With a single
            ' total factor both get the same value; for example, an M_Tot of 110 gives 1.1 for
            ' each.
            CorFact = C.CityCST.M_Tot / 100
            CorFactC = C.CityCST.M_Tot / 100
        Else 'The user has specified different mobilization costs between construction and excavation
            CorFact = C.CityCST.M_Inst / 100
            CorFactC = C.CityCST.M_mat / 100
        End If

        ' The global multiplier is applied to both factors alike when enabled, e.g. 1.1 times an
        ' M_Global of 1.05 gives 1.155.
        If C.Include_MGlobal = True Then
            CorFact = CorFact * C.M_Global
            CorFactC = CorFactC * C.M_Global
        End If

        Pall = 0
        If C.Include_Cont = True Then Pall = Pall + C.P_Cont
        If C.Include_MOB = True Then Pall = Pall + C.P_MOB
        If C.Include_Over = True Then Pall = Pall + C.P_Over

        ' The enabled percent markups become one multiplier. With contingency 10, mobilization 5
        ' and overhead off, Pall = 1 + 15/100 = 1.15, so a factor of 1.1 becomes 1.265.
        Pall = 1 + Pall / 100

        CorFact = CorFact * Pall
        CorFactC = CorFactC * Pall


        ULD = ST.GetUpperBound(0)

        'Calculate the cost of each feature

        Max_Top_Diff = 0
        For I = 0 To MyN
            ' Max_Top_Diff is the deepest excavation reached up to this stage, measured down from
            ' the wall top; iExc maps each stage to an index into EL. A top of 100 with stage
            ' elevations 95 and 90 gives max(5, 10) = 10.
            Max_Top_Diff = Math.Max(Max_Top_Diff, MyW(0).Top - MyW(0).EL(MyW(0).iExc(I)))
        Next
        ' Quantities must be computed first because CostCalc_Wall prices them from the same Cost_S
        ' record.
        Call Calculate_Wall_Quantities(MyW(0), ST(MyN).Cost_S, C, ST(MyN), B, C.Use_Length, MyI.UnitSystem, MyI, Max_Top_Diff, DS.RT_Wal(0))
        Call CostCalc_Wall(CorFact, CorFactC, MyW(0), C, ST(MyN).Cost_S, ST, MyN, B, MyI, DS.RT_Wal(0)) 'ok

        ' The upper-bound check makes sure MyW(1) exists before the right wall is used.
        If DS.UseRightWall = True And MyW.GetUpperBound(0) > 0 Then
            Max_Top_Diff_R = 0
            For I = 0 To MyN
                Max_Top_Diff_R = Math.Max(Max_Top_Diff_R, MyW(1).Top - MyW(1).EL(MyW(1).iExc(I)))
            Next
            ' Right-wall quantities go into a separate StagesR record so they can be priced on
            ' their own; each quantity is then added onto the DS.Stages record.
            Call Calculate_Wall_Quantities(MyW(1), DS.StagesR(MyN).Cost_S, C, DS.StagesR(MyN), B, C.Use_Length, MyI.UnitSystem, MyI, Max_Top_Diff_R, DS.RT_Wal(1))

            DS.Stages(MyN).Cost_S.Qwall_Conc_V += DS.StagesR(MyN).Cost_S.Qwall_Conc_V
            DS.Stages(MyN).Cost_S.Qwall_Lagging_A += DS.StagesR(MyN).Cost_S.Qwall_Lagging_A
            DS.Stages(MyN).Cost_S.Qwall_Rebar_W += DS.StagesR(MyN).Cost_S.Qwall_Rebar_W
            DS.Stages(MyN).Cost_S.Qwall_Sheet_A += DS.StagesR(MyN).Cost_S.Qwall_Sheet_A
            DS.Stages(MyN).Cost_S.Qwall_Sheet_L += DS.StagesR(MyN).Cost_S.Qwall_Sheet_L
            DS.Stages(MyN).Cost_S.Qwall_Sheet_W += DS.StagesR(MyN).Cost_S.Qwall_Sheet_W
            DS.Stages(MyN).Cost_S.Qwall_Steel_L += DS.StagesR(MyN).Cost_S.Qwall_Steel_L
            DS.Stages(MyN).Cost_S.Qwall_Steel_W += DS.StagesR(MyN).Cost_S.Qwall_Steel_W
            DS.Stages(MyN).Cost_S.Qwall_Tremie_V += DS.StagesR(MyN).Cost_S.Qwall_Tremie_V
            DS.Stages(MyN).Cost_S.Qwall_Tremie_Vrock += DS.StagesR(MyN).Cost_S.Qwall_Tremie_Vrock
            DS.Stages(MyN).Cost_S.Qwall_Tremie_Vsoil += DS.StagesR(MyN).Cost_S.Qwall_Tremie_Vsoil
            ' Pricing runs on the right-wall record alone, so the cost fields added next hold only
            ' the right wall's share.
            Call CostCalc_Wall(CorFact, CorFactC, MyW(1), C, DS.StagesR(MyN).Cost_S, DS.StagesR, MyN, B, MyI, DS.RT_Wal(1))
            DS.Stages(MyN).Cost_S.Cwall += DS.StagesR(MyN).Cost_S.Cwall
            DS.Stages(MyN).Cost_S.Cwall_INST += DS.StagesR(MyN).Cost_S.Cwall_INST
            DS.Stages(MyN).Cost_S.Cwall_INST_Conc += DS.StagesR(MyN).Cost_S.Cwall_INST_Conc
            DS.Stages(MyN).Cost_S.Cwall_INST_Lagging += DS.StagesR(MyN).Cost_S.Cwall_INST_Lagging
            DS.Stages(MyN).Cost_S.Cwall_INST_Rebar += DS.StagesR(MyN).Cost_S.Cwall_INST_Rebar
            DS.Stages(MyN).Cost_S.Cwall_INST_Sheet += DS.StagesR(MyN).Cost_S.Cwall_INST_Sheet
            DS.Stages(MyN).Cost_S.Cwall_INST_Steel += DS.StagesR(MyN).Cost_S.Cwall_INST_Steel
            DS.Stages(MyN).Cost_S.Cwall_INST_Tremie += DS.StagesR(MyN).Cost_S.Cwall_INST_Tremie
            DS.Stages(MyN).Cost_S.Cwall_INST_Trench += DS.StagesR(MyN).Cost_S.Cwall_INST_Trench
            DS.Stages(MyN).Cost_S.Cwall_INST_TrenchRock += DS.StagesR(MyN).Cost_S.Cwall_INST_TrenchRock
            DS.Stages(MyN).Cost_S.Cwall_INST_TrenchSoil += DS.StagesR(MyN).Cost_S.Cwall_INST_TrenchSoil
            DS.Stages(MyN).Cost_S.Cwall_MAT += DS.StagesR(MyN).Cost_S.Cwall_MAT
            DS.Stages(MyN).Cost_S.Cwall_MAT_Conc += DS.StagesR(MyN).Cost_S.Cwall_MAT_Conc
            DS.Stages(MyN).Cost_S.Cwall_MAT_Lagging += DS.StagesR(MyN).Cost_S.Cwall_MAT_Lagging
            DS.Stages(MyN).Cost_S.Cwall_MAT_Rebar += DS.StagesR(MyN).Cost_S.Cwall_MAT_Rebar
            DS.Stages(MyN).Cost_S.Cwall_MAT_Sheet += DS.StagesR(MyN).Cost_S.Cwall_MAT_Sheet
            DS.Stages(MyN).Cost_S.Cwall_MAT_Steel += DS.StagesR(MyN).Cost_S.Cwall_MAT_Steel
            DS.Stages(MyN).Cost_S.Cwall_MAT_Tremie += DS.StagesR(MyN).Cost_S.Cwall_MAT_Tremie
            DS.Stages(MyN).Cost_S.Cwall_MOB += DS.StagesR(MyN).Cost_S.Cwall_MOB

        End If

        Call Calculate_TiebackCost(CorFact, CorFactC, MyN, ST(MyN).Cost_S, ST(MyN), SP, B, C, MyI) 'ok
        Call Calculate_StrutCost_SumStrutQuantities(CorFact, CorFactC, MyN, ST(MyN).Cost_S, C, SP, Struts, MyI) 'ok
        ' Wale quantities must be filled in before Calculate_WaleCost prices them.
        Call Calculate_WaleQuantities(ST(MyN).Cost_S, C, SP, MyN, MyI)
        Call Calculate_WaleCost(CorFact, CorFactC, ST(MyN).Cost_S, C)
        Call CostCalc_Slabs(CorFact, CorFactC, SP, ST(MyN).Cost_S, C, MyN, MyI) 'ok

        ' Excavation is priced between the previous stage L and this one. Stage 0 has no earlier
        ' stage, so MyN is passed as both indices.
        If MyN = 0 Then
            Call Calc_Exc_COST(CorFact, CorFactC, MyN, MyN, ST(MyN).Cost_S, C, ST, MyW(0), B, MyI, False) 'ok
        ElseIf MyN > 0 Then
            L = MyN - 1
            Call Calc_Exc_COST(CorFact, CorFactC, MyN, L, ST(MyN).Cost_S, C, ST, MyW(0), B, MyI, False) 'ok
        End If

        ' Repeats the excavation pricing for the right wall, using its own stage array, MyW(1) and
        ' a True final argument. Each volume and cost field is then added onto the DS.Stages
        ' record.
        If DS.UseRightWall = True Then
            If MyN = 0 Then
                Call Calc_Exc_COST(CorFact, CorFactC, MyN, MyN, DS.StagesR(MyN).Cost_S, C, DS.StagesR, MyW(1), B, MyI, True) 'ok
            ElseIf MyN > 0 Then
                L = MyN - 1
                Call Calc_Exc_COST(CorFact, CorFactC, MyN, L, DS.StagesR(MyN).Cost_S, C, DS.StagesR, MyW(1), B, MyI, True) 'ok
            End If
            DS.Stages(MyN).Cost_S.Vexc_Back += DS.StagesR(MyN).Cost_S.Vexc_Back
            DS.Stages(MyN).Cost_S.Vexc_BackT += DS.StagesR(MyN).Cost_S.Vexc_BackT
            DS.Stages(MyN).Cost_S.Vexc_Comp += DS.StagesR(MyN).Cost_S.Vexc_Comp
            DS.Stages(MyN).Cost_S.Vexc_CompT += DS.StagesR(MyN).Cost_S.Vexc_CompT
            DS.Stages(MyN).Cost_S.Vexc_Cont += DS.StagesR(MyN).Cost_S.Vexc_Cont
            DS.Stages(MyN).Cost_S.Vexc_ContT += DS.StagesR(MyN).Cost_S.Vexc_ContT
            DS.Stages(MyN).Cost_S.Vexc_Haul += DS.StagesR(MyN).Cost_S.Vexc_Haul
            DS.Stages(MyN).Cost_S.Vexc_HaulT += DS.StagesR(MyN).Cost_S.Vexc_HaulT
            DS.Stages(MyN).Cost_S.Vexc_Rock += DS.StagesR(MyN).Cost_S.Vexc_Rock
            DS.Stages(MyN).Cost_S.Vexc_RockT += DS.StagesR(MyN).Cost_S.Vexc_RockT
            DS.Stages(MyN).Cost_S.Vexc_Soil += DS.StagesR(MyN).Cost_S.Vexc_Soil
            DS.Stages(MyN).Cost_S.Vexc_SoilT += DS.StagesR(MyN).Cost_S.Vexc_SoilT
            DS.Stages(MyN).Cost_S.Cexc += DS.StagesR(MyN).Cost_S.Cexc
            DS.Stages(MyN).Cost_S.Cexc_Back += DS.StagesR(MyN).Cost_S.Cexc_Back
            DS.Stages(MyN).Cost_S.Cexc_BackT += DS.StagesR(MyN).Cost_S.Cexc_BackT
            DS.Stages(MyN).Cost_S.Cexc_Comp += DS.StagesR(MyN).Cost_S.Cexc_Comp
            DS.Stages(MyN).Cost_S.Cexc_CompT += DS.StagesR(MyN).Cost_S.Cexc_CompT
            DS.Stages(MyN).Cost_S.Cexc_Cont += DS.StagesR(MyN).Cost_S.Cexc_Cont
            DS.Stages(MyN).Cost_S.Cexc_ContT += DS.StagesR(MyN).Cost_S.Cexc_ContT
            DS.Stages(MyN).Cost_S.Cexc_Haul += DS.StagesR(MyN).Cost_S.Cexc_Haul
            DS.Stages(MyN).Cost_S.Cexc_HaulT += DS.StagesR(MyN).Cost_S.Cexc_HaulT
            DS.Stages(MyN).Cost_S.Cexc_Rock += DS.StagesR(MyN).Cost_S.Cexc_Rock
            DS.Stages(MyN).Cost_S.Cexc_RockT += DS.StagesR(MyN).Cost_S.Cexc_RockT
            DS.Stages(MyN).Cost_S.Cexc_Soil += DS.StagesR(MyN).Cost_S.Cexc_Soil
            DS.Stages(MyN).Cost_S.Cexc_SoilT += DS.StagesR(MyN).Cost_S.Cexc_SoilT
            DS.Stages(MyN).Cost_S.CexcT += DS.StagesR(MyN).Cost_S.CexcT
        End If

        ' Dewatering follows the same stage-pair rule as excavation: the previous stage for MyN >
        ' 0, and stage 0 twice otherwise.
        If MyN = 0 Then
            Call Calculate_DewateringCosts(CorFact, CorFactC, MyW(0), GWT, MyN, MyN, ST(MyN).Cost_S, C, ST, False)
        ElseIf MyN > 0 Then
            L = MyN - 1
            Call Calculate_DewateringCosts(CorFact, CorFactC, MyW(0), GWT, MyN, L, ST(MyN).Cost_S, C, ST, False)
        End If
        ' The upper-bound check makes sure DS.Water(1) exists. Right-side dewatering totals are
        ' added to ST(MyN).
        If DS.UseRightWall = True And DS.Water.GetUpperBound(0) > 0 Then
            If MyN = 0 Then
                Call Calculate_DewateringCosts(CorFact, CorFactC, MyW(1), DS.Water(1), MyN, MyN, DS.StagesR(MyN).Cost_S, C, DS.StagesR, False)
            ElseIf MyN > 0 Then
                L = MyN - 1
                Call Calculate_DewateringCosts(CorFact, CorFactC, MyW(1), DS.Water(1), MyN, L, DS.StagesR(MyN).Cost_S, C, DS.StagesR, False)
            End If
            ST(MyN).Cost_S.A_Dewater += DS.StagesR(MyN).Cost_S.A_Dewater
            ST(MyN).Cost_S.Cwtr += DS.StagesR(MyN).Cost_S.Cwtr
            ST(MyN).Cost_S.Cwtr_Pumps_I += DS.StagesR(MyN).Cost_S.Cwtr_Pumps_I
            ST(MyN).Cost_S.Cwtr_Pumps_IT += DS.StagesR(MyN).Cost_S.Cwtr_Pumps_IT
            ST(MyN).Cost_S.Cwtr_T += DS.StagesR(MyN).Cost_S.Cwtr_T
            ST(MyN).Cost_S.Cwtr_Wells_INST += DS.StagesR(MyN).Cost_S.Cwtr_Wells_INST
            ST(MyN).Cost_S.Cwtr_Wells_MAT += DS.StagesR(MyN).Cost_S.Cwtr_Wells_MAT
        End If

        ' Runs last so the sum sees every component cost written above.
        Call COST_ADD_TOTAL(ST(MyN).Cost_S, C)

        Try

            ' ExcLength stays 1 when no excavation length is used, so the index becomes cost per
            ' unit depth of the current stage.
            Dim ExcLength As Double = 1
            If C.Use_Length = True Then ExcLength = C.Exc_L
            ' Cost per excavated face area. For example, a C_Total of 50000 with Exc_L 20 and a
            ' current depth of 10 gives 50000 / 200 = 250.
            ST(MyN).Cost_S.C_TotalPerExcA = ST(MyN).Cost_S.C_Total / (ExcLength * (MyW(0).Top - MyW(0).EL(MyW(0).iExc(MyN))))
            ' A zero depth makes the division yield infinity or NaN, and that result is stored as
            ' 0 instead.
            If Double.IsNaN(ST(MyN).Cost_S.C_TotalPerExcA) Or Double.IsInfinity(ST(MyN).Cost_S.C_TotalPerExcA) Then ST(MyN).Cost_S.C_TotalPerExcA = 0

        Catch ex As Exception
            ' Any exception here, such as an index out of range in EL or iExc, also leaves the
            ' index at 0.
            ST(MyN).Cost_S.C_TotalPerExcA = 0
        End Try

    End Sub

    ''' <summary>
    ''' Sums one stage's component totals into C_Total and splits out the markups. The Pall setup
    ''' mirrors Calculate_StageCost, so it matches the multiplier already carried by the component
    ''' costs.
    ''' </summary>
    Public Sub COST_ADD_TOTAL(ByRef STC As StageCost, ByRef C As COST)

        Dim I As Integer, J As Integer, K As Integer

        Dim CorFact As Double, CorFactC As Double
        Dim Pcont As Double, Pmob As Double, Pover As Double, Pall As Double

        If C.Use_total_M = True Then
            'Use one mobilization / demonilization cost factor for everything
            CorFact = C.CityCST.M_Tot / 100
            CorFactC = C.CityCST.M_Tot / 100
        Else 'The user has specified different mobilization costs between construction and excavation
            CorFact = C.CityCST.M_Inst / 100
            CorFactC = C.CityCST.M_mat / 100
        End If

        If C.Include_MGlobal = True Then
            CorFact = CorFact * C.M_Global
            CorFactC = CorFactC * C.M_Global
        End If


        Pcont = 0 : Pmob = 0 : Pover = 0
        If C.Include_Cont = True Then Pcont = C.P_Cont
        If C.Include_MOB = True Then Pmob = +C.P_MOB
        If C.Include_Over = True Then Pover = +C.P_Over

        'Pall is the factor by which all costs withing total execess cost should be multiplied to acount for contingency, overhead, etc
        Pall = 1 + (Pcont + Pmob + Pover) / 100

        CorFact = CorFact * Pall
        CorFactC = CorFactC * Pall

        ' C_Total is rebuilt from the first component on each call, so repeated calls do not
        ' double-count.
        STC.C_Total = STC.Cwall
        STC.C_Total += STC.Ctb
        STC.C_Total += STC.Cstruts
        STC.C_Total += STC.Cslabs
        STC.C_Total += STC.CexcT
        STC.C_Total += STC.Cwtr_T

        'Calculate the percentage of the overal excavation  cost
        STC.C_TotalBasic = STC.C_Total / Pall

        ' Each markup is its own percentage of the basic cost; a Pover of 5 gives a C_Over of 5000
        ' on 100000. A disabled markup stays 0 because its percentage was left at 0.
        STC.C_Over = Pover / 100 * STC.C_TotalBasic
        STC.C_Mob = Pmob / 100 * STC.C_TotalBasic
        STC.C_Cont = Pcont / 100 * STC.C_TotalBasic

    End Sub
    ''' <summary>
    ''' Returns the installation multiplier, the same value Calculate_StageCost keeps in CorFact. It
    ''' takes the mobilization percentage as a fraction, multiplies by M_Global when enabled, then
    ''' multiplies by the combined markup factor Pall.
    ''' </summary>
    Public Function Get_Minst(ByRef C As COST) As Double

        Dim CorFact As Double = 1
        Dim Pall As Double

        If C.Use_total_M = True Then
            'Use one mobilization / demonilization cost factor for everything
            CorFact = C.CityCST.M_Tot / 100
        Else
            CorFact = C.CityCST.M_Inst / 100
            'The user has specified different mobilization costs between construction and excavation
        End If

        If C.Include_MGlobal = True Then CorFact = CorFact * C.M_Global

        Pall = 0
        If C.Include_Cont = True Then Pall = Pall + C.P_Cont
        If C.Include_MOB = True Then Pall = Pall + C.P_MOB
        If C.Include_Over = True Then Pall = Pall + C.P_Over
        Pall = 1 + Pall / 100
        CorFact = CorFact * Pall

        Return CorFact
    End Function
    ''' <summary>
    ''' Material counterpart of Get_Minst, matching CorFactC. It differs only in using M_mat when
    ''' separate factors are chosen.
    ''' </summary>
    Public Function Get_Mmat(ByRef C As COST) As Double
        Dim CorFact As Double = 1
        Dim Pall As Double

        If C.Use_total_M = True Then
            CorFact = C.CityCST.M_Tot / 100
        Else
            CorFact = C.CityCST.M_mat / 100
        End If

        If C.Include_MGlobal = True Then CorFact = CorFact * C.M_Global

        Pall = 0
        If C.Include_Cont = True Then Pall = Pall + C.P_Cont
        If C.Include_MOB = True Then Pall = Pall + C.P_MOB
        If C.Include_Over = True Then Pall = Pall + C.P_Over
        Pall = 1 + Pall / 100
        CorFact = CorFact * Pall
        Return CorFact
    End Function
    ''' <summary>
    ''' Draws a text block of the stage's stored cost totals at xLOC, Yloc on g, or a notice when
    ''' CostIsCalculated is false. It only reads results and computes nothing.
    ''' </summary>
    Public Sub DRAW_COST_ESTIMATION(ByRef ST As Stage, ByRef g As Graphics, ByRef xLOC As Integer, ByRef Yloc As Integer)

        Dim penBlack_BOLD As Pen = New Pen(Color.Black)
        penBlack_BOLD.Width = 1
        Dim yLeg As Integer
        Dim xLEg As Integer
        Dim wLeg As Integer, hLeg As Integer
        Dim fontLeg As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim myBRUSHtext As New SolidBrush(Color.Black)
        Dim myBRUSHfill As New SolidBrush(Color.Black)
        Dim I As Integer, strTXT As String
        Dim SS As String
        ' The currency label from DEEP_COST(0) is placed before each amount.
        SS = DEEP_COST(0).CUR.DES

        If ST.CostIsCalculated = True Then

            strTXT = "TOTAL COST ESTIMATES " & vbNewLine
            ' Amounts are rounded to whole units, while the cost index is rounded to one decimal.
            strTXT = strTXT & "Total Cost: " & SS & CStr(Math.Round(ST.Cost_S.C_Total, 0)) & vbNewLine
            strTXT = strTXT & "Wall Cost: " & SS & CStr(Math.Round(ST.Cost_S.Cwall, 0)) & vbNewLine
            strTXT = strTXT & "Tieback Cost: " & SS & CStr(Math.Round(ST.Cost_S.Ctb, 0)) & vbNewLine
            strTXT = strTXT & "Strut Cost: " & SS & CStr(Math.Round(ST.Cost_S.Cstruts, 0)) & vbNewLine
            strTXT = strTXT & "Slab Cost: " & SS & CStr(Math.Round(ST.Cost_S.Cslabs, 0)) & vbNewLine
            strTXT = strTXT & "Wale Cost: " & SS & CStr(Math.Round(ST.Cost_S.Cwales, 0)) & vbNewLine
            strTXT = strTXT & "Excavation Cost: " & SS & CStr(Math.Round(ST.Cost_S.CexcT, 0)) & vbNewLine
            strTXT = strTXT & "Dewater Cost: " & SS & CStr(Math.Round(ST.Cost_S.Cwtr_T, 0)) & vbNewLine

            ' The index unit is the current length unit squared, matching the per-area division in
            ' Calculate_StageCost.
            strTXT = strTXT & "Cost index: " & SS & CStr(Math.Round(ST.Cost_S.C_TotalPerExcA, 1)) & "/" & GeneralInfo.UnitL & "^2"

        Else
            strTXT = "STAGE COST NOT ESTIMATED"
        End If


        ' GET OVERALL SIZES
        xLEg = xLOC
        g.DrawString(strTXT, fontLeg, myBRUSHtext, xLEg, Yloc)
        ' The pen, font and brushes are created on every call, so they are disposed here after
        ' drawing.
        penBlack_BOLD.Dispose()
        fontLeg.Dispose()
        myBRUSHtext.Dispose()
        myBRUSHfill.Dispose()


    End Sub


End Module
