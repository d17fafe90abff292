' Rescales and rounds the price and dimension fields of a COST in place, and works out per-stage
' wall quantities from a wall's geometry. Convert_Cost_Data_Currency multiplies only price fields
' by a currency ratio. ModifyUnits_Cost_Data scales prices by length, area, volume or mass factors
' and also scales the stored dimensions. Both can end with Round_COST_DATA. Because both edit the
' caller's COST through ByRef, Copy_Cost gives a separate copy of the array fields first.
' Calculate_Wall_Quantities fills a StageCost with lengths, areas, volumes and weights for the
' wall type, and uses L_ROCK_WALL for the depth of wall in rock.
Partial Module MOD_COST
    ''' <summary>
    ''' Multiplies every price by Cur2.CONV / Cur1.CONV; for example, Cur1.CONV = 1 and Cur2.CONV =
    ''' 0.9 give a = 0.9, so a price of 100 becomes 90. Dimension fields such as the *_ST_D values
    ''' and the excavation lengths are not touched here. C.CUR is set to Cur2 before the prices are
    ''' scaled. A second call with the same pair of currencies scales again.
    ''' </summary>
    Public Sub Convert_Cost_Data_Currency(ByRef Cur1 As Currency, ByRef Cur2 As Currency, ByRef C As COST, ByVal DoRound As Boolean)
        Dim a As Double = Cur2.CONV / Cur1.CONV
        'Change the objects in the COST to the desired Units
        C.CUR = Cur2
        'WALL
        C.C_WALL.SP_INST(0) *= a
        C.C_WALL.SP_INST(1) *= a
        C.C_WALL.SHP_MAT(0) *= a
        C.C_WALL.SHP_INST(0) *= a
        C.C_WALL.SHP_MAT(1) *= a
        C.C_WALL.SHP_INST(1) *= a
        C.C_WALL.SCP_INST(0) *= a
        C.C_WALL.SCP_INST(1) *= a
        C.C_WALL.SW_Trench_SOIL *= a
        C.C_WALL.SW_Trench_ROCK *= a
        'T BACK
        C.C_TB.grout_MAT *= a
        C.C_TB.grout_INST *= a
        C.C_TB.RC(1) *= a
        C.C_TB.RC(0) *= a
        C.C_TB.RC(2) *= a
        C.C_TB.SC(0) *= a
        C.C_TB.SC(1) *= a
        C.C_TB.SC(2) *= a
        C.C_TB.Strand_MAT(0) *= a
        C.C_TB.Strand_MAT(1) *= a
        C.C_TB.Strand_MAT(2) *= a
        C.C_TB.Strand_MAT(3) *= a
        'STR
        C.C_STR.Steel_C_36 *= a
        C.C_STR.INST *= a
        C.C_STR.Steel_C_50 *= a

        'SLB
        C.C_SLB.C_MAT *= a
        C.C_SLB.C_INST *= a
        C.C_SLB.R_MAT *= a
        C.C_SLB.R_INST *= a

        'WALE
        C.C_WALE.Cost_MAT_36 *= a
        C.C_WALE.INST *= a
        C.C_WALE.Cost_MAT_50 *= a

        'EXC
        C.C_EXC.B_M *= a
        C.C_EXC.B_L *= a
        C.C_EXC.C_M *= a
        C.C_EXC.C_L *= a
        C.C_EXC.S_L *= a
        C.C_EXC.R_L *= a
        C.C_EXC.H_E *= a

        'WTR
        C.C_WTR.Wells_MAT *= a
        C.C_WTR.Wells_INST *= a
        C.C_WTR.Pumps_INST *= a

        'Extra terms ! ! !
        C.C_WALL.SP_Lagging_M *= a
        C.C_WALL.SP_Lagging_I *= a
        C.C_WALL.SW_Tremie_MAT *= a
        C.C_WALL.SW_Tremie_INST *= a
        C.C_TB.Header *= a


        ' Rounding is applied after every product, so the rounding error is taken once, not per
        ' factor.
        If DoRound Then Round_COST_DATA(C)


    End Sub
    ''' <summary>
    ''' Scales every field in place by a factor chosen from MyU and U. The MyU = 1 branch applies
    ''' near-inverse factors to the MyU &gt;= 2 branch: Ac uses /27 against *27, Mass_Ft uses 0.454
    ''' against 1/0.454, and F_Mass 0.908 against 1/0.908. For MyU &lt;= 0 no branch runs, so every
    ''' factor stays 0 and every scaled field becomes 0.
    ''' </summary>
    Public Sub ModifyUnits_Cost_Data(ByRef C As COST, ByVal DoRound As Boolean, ByRef U As ModMain.UnitConversion, ByRef MyU As Integer)
        Dim Ac, A3, LI, F2, F_Mass, Mass_L, Mass_Ft, DX2Ft, F3 As Double

        If MyU >= 2 Then
            'All is in Metric 

            Ac = 1 / (U.L ^ 3 * 27)
            A3 = 1 / (U.L ^ 3)
            LI = 1 / U.L
            F2 = U.L
            F_Mass = 1.1013215859030836
            Mass_L = 0.454 / U.L
            Mass_Ft = 1 / 0.454
            DX2Ft = U.Dx
            F3 = 1 / U.L ^ 2
        End If
        If MyU = 1 Then

            Ac = 1 / (U.L ^ 3 / 27)
            A3 = 1 / (U.L ^ 3)
            LI = 1 / U.L
            F2 = U.L
            F_Mass = 0.908
            Mass_L = 1 / 0.454 / U.L
            Mass_Ft = 0.454
            DX2Ft = U.Dx
            F3 = 1 / U.L ^ 2
        End If


        'ALL LENGTH DIMENSIONS MUST BE CONVERTED IN SI OR BRITISH using F2

        'WALL
        'Slurry pile
        C.C_WALL.SP_INST(0) *= LI
        C.C_WALL.SP_ST_D *= DX2Ft
        C.C_WALL.SP_INST(1) *= LI

        ' Prices in this group change by the mass factor only, with no length factor.
        C.C_WALL.SHP_MAT(0) *= F_Mass
        C.C_WALL.SHP_INST(0) *= F_Mass
        C.C_WALL.SHP_ST_D *= F2

        C.C_WALL.SHP_MAT(1) *= F_Mass
        C.C_WALL.SHP_INST(1) *= F_Mass


        'C - Pile in CFA

        C.C_WALL.SCP_INST(0) *= LI
        C.C_WALL.SCP_ST_D *= DX2Ft
        C.C_WALL.SCP_INST(1) *= LI

        'Secant pile
        C.C_WALL.SW_Trench_SOIL *= Ac
        C.C_WALL.SW_ST_D *= F2
        C.C_WALL.SW_Trench_ROCK *= Ac


        'T BACK

        C.C_TB.grout_MAT *= A3
        C.C_TB.grout_INST *= A3
        C.C_TB.RC(1) *= LI
        C.C_TB.ST_D *= DX2Ft
        C.C_TB.RC(0) *= LI
        C.C_TB.RC(2) *= LI
        C.C_TB.SC(0) *= LI
        C.C_TB.SC(1) *= LI
        C.C_TB.SC(2) *= LI

        ' Strand prices use Mass_Ft, a pure mass factor with no U.L term.
        C.C_TB.Strand_MAT(0) *= Mass_Ft
        C.C_TB.Strand_MAT(1) *= Mass_Ft
        C.C_TB.Strand_MAT(2) *= Mass_Ft
        C.C_TB.Strand_MAT(3) *= Mass_Ft

        'STR
        C.C_STR.Steel_C_36 *= F_Mass
        C.C_STR.INST *= F_Mass
        C.C_STR.Steel_C_50 *= F_Mass

        'SLB
        C.C_SLB.C_MAT *= Ac
        C.C_SLB.C_INST *= Ac
        C.C_SLB.R_MAT *= F_Mass
        C.C_SLB.R_INST *= F_Mass

        'WALE
        C.C_WALE.Cost_MAT_36 *= F_Mass
        C.C_WALE.INST *= F_Mass
        C.C_WALE.Cost_MAT_50 *= F_Mass

        'EXC
        C.C_EXC.B_M *= Ac
        C.C_EXC.B_L *= Ac
        C.C_EXC.C_M *= Ac
        C.C_EXC.C_L *= Ac
        C.C_EXC.S_L *= Ac
        C.C_EXC.ST_D *= F2
        C.C_EXC.R_L *= Ac
        C.C_EXC.H_E *= Ac

        'WTR
        C.C_WTR.Wells_MAT *= LI
        C.C_WTR.Wells_INST *= LI
        C.C_WTR.Wells_ST_D *= F2

        'LAG
        C.C_WALL.SP_Lagging_M *= F3
        C.C_WALL.SP_Lagging_I *= F3

        'Tremie
        C.C_WALL.SW_Tremie_MAT *= Ac
        C.C_WALL.SW_Tremie_INST *= Ac
        'WATER WALL
        C.C_WALE.W_User *= Mass_L
        C.C_WTR.Wells_SP *= F2

        'HEADER
        C.C_EXC.D1 *= F2
        C.C_EXC.D2 *= F2
        C.Exc_L *= F2
        C.Exc_PER *= F2
        C.Exc_Lsup *= F2


        If DoRound Then Round_COST_DATA(C)
    End Sub
    ''' <summary>
    ''' Rounds each price and dimension field to two decimals with Math.Round. Its default midpoint
    ''' rule rounds to even, so 0.125 becomes 0.12 and not 0.13.
    ''' </summary>
    Public Sub Round_COST_DATA(ByRef C As COST)
        Dim Ndig As Integer = 2
        'All object is rounded to Ndig digits
        C.C_WALL.SP_INST(0) = Math.Round(C.C_WALL.SP_INST(0), Ndig)
        C.C_WALL.SP_ST_D = Math.Round(C.C_WALL.SP_ST_D, Ndig)
        C.C_WALL.SP_INST(1) = Math.Round(C.C_WALL.SP_INST(1), Ndig)
        C.C_WALL.SHP_MAT(0) = Math.Round(C.C_WALL.SHP_MAT(0), Ndig)
        C.C_WALL.SHP_INST(0) = Math.Round(C.C_WALL.SHP_INST(0), Ndig)
        C.C_WALL.SHP_ST_D = Math.Round(C.C_WALL.SHP_ST_D, Ndig)
        C.C_WALL.SHP_MAT(1) = Math.Round(C.C_WALL.SHP_MAT(1), Ndig)
        C.C_WALL.SHP_INST(1) = Math.Round(C.C_WALL.SHP_INST(1), Ndig)
        C.C_WALL.SCP_INST(0) = Math.Round(C.C_WALL.SCP_INST(0), Ndig)
        C.C_WALL.SCP_ST_D = Math.Round(C.C_WALL.SCP_ST_D, Ndig)
        C.C_WALL.SCP_INST(1) = Math.Round(C.C_WALL.SCP_INST(1), Ndig)
        C.C_WALL.SW_Trench_SOIL = Math.Round(C.C_WALL.SW_Trench_SOIL, Ndig)
        C.C_WALL.SW_ST_D = Math.Round(C.C_WALL.SW_ST_D, Ndig)
        C.C_WALL.SW_Trench_ROCK = Math.Round(C.C_WALL.SW_Trench_ROCK, Ndig)
        'T BACK
        C.C_TB.grout_MAT = Math.Round(C.C_TB.grout_MAT, Ndig)
        C.C_TB.grout_INST = Math.Round(C.C_TB.grout_INST, Ndig)
        C.C_TB.RC(1) = Math.Round(C.C_TB.RC(1), Ndig)
        C.C_TB.ST_D = Math.Round(C.C_TB.ST_D, Ndig)
        C.C_TB.RC(0) = Math.Round(C.C_TB.RC(0), Ndig)
        C.C_TB.RC(2) = Math.Round(C.C_TB.RC(2), Ndig)
        C.C_TB.SC(0) = Math.Round(C.C_TB.SC(0), Ndig)
        C.C_TB.SC(1) = Math.Round(C.C_TB.SC(1), Ndig)
        C.C_TB.SC(2) = Math.Round(C.C_TB.SC(2), Ndig)
        C.C_TB.Strand_MAT(0) = Math.Round(C.C_TB.Strand_MAT(0), Ndig)
        C.C_TB.Strand_MAT(1) = Math.Round(C.C_TB.Strand_MAT(1), Ndig)
        C.C_TB.Strand_MAT(2) = Math.Round(C.C_TB.Strand_MAT(2), Ndig)
        C.C_TB.Strand_MAT(3) = Math.Round(C.C_TB.Strand_MAT(3), Ndig)
        'STR
        C.C_STR.Steel_C_36 = Math.Round(C.C_STR.Steel_C_36, Ndig)
        C.C_STR.INST = Math.Round(C.C_STR.INST, Ndig)
        C.C_STR.Steel_C_50 = Math.Round(C.C_STR.Steel_C_50, Ndig)
        C.C_STR.INST = Math.Round(C.C_STR.INST, Ndig)
        'SLB
        C.C_SLB.C_MAT = Math.Round(C.C_SLB.C_MAT, Ndig)
        C.C_SLB.C_INST = Math.Round(C.C_SLB.C_INST, Ndig)
        C.C_SLB.R_MAT = Math.Round(C.C_SLB.R_MAT, Ndig)
        C.C_SLB.R_INST = Math.Round(C.C_SLB.R_INST, Ndig)
        'WALE
        C.C_WALE.Cost_MAT_36 = Math.Round(C.C_WALE.Cost_MAT_36, Ndig)
        C.C_WALE.INST = Math.Round(C.C_WALE.INST, Ndig)
        C.C_WALE.Cost_MAT_50 = Math.Round(C.C_WALE.Cost_MAT_50, Ndig)
        'EXC
        C.C_EXC.B_M = Math.Round(C.C_EXC.B_M, Ndig)
        C.C_EXC.B_L = Math.Round(C.C_EXC.B_L, Ndig)
        C.C_EXC.C_M = Math.Round(C.C_EXC.C_M, Ndig)
        C.C_EXC.C_L = Math.Round(C.C_EXC.C_L, Ndig)
        C.C_EXC.S_L = Math.Round(C.C_EXC.S_L, Ndig)
        C.C_EXC.ST_D = Math.Round(C.C_EXC.ST_D, Ndig)
        C.C_EXC.R_L = Math.Round(C.C_EXC.R_L, Ndig)
        C.C_EXC.H_E = Math.Round(C.C_EXC.H_E, Ndig)
        'WTR
        C.C_WTR.Wells_MAT = Math.Round(C.C_WTR.Wells_MAT, Ndig)
        C.C_WTR.Wells_INST = Math.Round(C.C_WTR.Wells_INST, Ndig)
        C.C_WTR.Wells_ST_D = Math.Round(C.C_WTR.Wells_ST_D, Ndig)

        C.C_WALL.SP_Lagging_M = Math.Round(C.C_WALL.SP_Lagging_M, Ndig)
        C.C_WALL.SP_Lagging_I = Math.Round(C.C_WALL.SP_Lagging_I, Ndig)
        C.C_WALL.SW_Tremie_MAT = Math.Round(C.C_WALL.SW_Tremie_MAT, Ndig)
        C.C_WALL.SW_Tremie_INST = Math.Round(C.C_WALL.SW_Tremie_INST, Ndig)

        C.C_WALE.W_User = Math.Round(C.C_WALE.W_User, Ndig)
        C.C_WTR.Wells_SP = Math.Round(C.C_WTR.Wells_SP, Ndig)

        'HEADER
        C.C_EXC.D1 = Math.Round(C.C_EXC.D1, Ndig)
        C.C_EXC.D2 = Math.Round(C.C_EXC.D2, Ndig)
        C.Exc_L = Math.Round(C.Exc_L, Ndig)
        C.Exc_PER = Math.Round(C.Exc_PER, Ndig)
        C.Exc_Lsup = Math.Round(C.Exc_Lsup, Ndig)

    End Sub
    ''' <summary>
    ''' C2 = C1 copies the fields. The seven Double arrays are then replaced by Clone() copies, so
    ''' changing an element of C2's arrays afterwards leaves C1's arrays as they were. Copy first
    ''' when the original must survive one of the in-place conversions above.
    ''' </summary>
    Public Sub Copy_Cost(ByRef C1 As COST, ByRef C2 As COST)

        C2 = C1
        C2.C_WALL.SP_INST = CType(C1.C_WALL.SP_INST.Clone(), Double())
        C2.C_WALL.SHP_MAT = CType(C1.C_WALL.SHP_MAT.Clone(), Double())
        C2.C_WALL.SHP_INST = CType(C1.C_WALL.SHP_INST.Clone(), Double())
        C2.C_WALL.SCP_INST = CType(C1.C_WALL.SCP_INST.Clone(), Double())

        C2.C_TB.RC = CType(C1.C_TB.RC.Clone(), Double())
        C2.C_TB.SC = CType(C1.C_TB.SC.Clone(), Double())
        C2.C_TB.Strand_MAT = CType(C1.C_TB.Strand_MAT.Clone(), Double())

    End Sub
    ''' <summary>
    ''' Returns f * (D / ST_D)^m. For example, m = 1, D = 1, ST_D = 4 and f = 2 give 0.5; with
    ''' MoreThan1 set, the result is raised to 1. ST_D = 0 gives a Double infinity or NaN, not an
    ''' exception.
    ''' </summary>
    Public Function Size_M(ByVal m As Double, ByVal D As Double, ByVal ST_D As Double, ByVal f As Double, ByVal MoreThan1 As Boolean) As Double
        Dim a As Double = f * (D / ST_D) ^ m
        If MoreThan1 Then a = Math.Max(1, a)
        Size_M = a
    End Function
    ''' <summary>
    ''' Fills the Qwall_* fields of SC for one stage. With PerLength False, L stays 1 and every
    ''' quantity is per unit length of wall; with PerLength True, the quantities are multiplied by
    ''' C.Exc_L. MyU picks the weight and volume formulas, and any value other than 1 or 2 leaves
    ''' those weights at 0.
    ''' </summary>
    Public Sub Calculate_Wall_Quantities(ByRef W As ModMain.Wall, ByRef SC As StageCost, ByRef C As COST, ByRef S As ModMain.Stage, ByRef B As ModBorings.Boring, ByRef PerLength As Boolean, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef Hexc As Double, ByRef R As MOD_RT_WALL.RT_Wall)
        'L is the linear meter of wall that has to be built
        Dim HW, Asteel, LP, A_Lag, L, Hw2, Area, Effective_Area, Ht_W As Double
        A_Lag = 0
        LP = 0
        Dim Hole, rb As Integer
        ' Ht_W is the strip width used to turn rebar spacing into area per strip in the WallType 7
        ' branch; it is 100 when MyI.UnitSystem = 2.
        Ht_W = 12
        'Lw/S is basically the volume of concrete that has to be drilled to obtain the linear meter
        'metric
        If MyI.UnitSystem = 2 Then Ht_W = 100
        '2*L/S is used for non reinf pile length
        'Steel Length
        Hw2 = 0
        Effective_Area = 0
        L = 1
        'Sp-HP-ST-CP have the same mass-length-numbers
        Select Case W.WallType
            Case 0
                LP = W.L / W.S
                If W.UseReinforcement = False Then
                    HW = W.L / W.S
                Else
                    HW = 0
                End If
                A_Lag = Hexc
            Case 1
                HW = 0
                Hw2 = W.L
                Effective_Area = W.L
            Case 2
                LP = 2 * W.L / W.S
                If W.UseReinforcement = False Then
                    HW = W.L / W.S
                Else
                    HW = 0
                End If
            Case 3
                LP = W.L / W.S
                If W.UseReinforcement = False Then
                    HW = W.L / W.S
                Else
                    HW = 0
                End If
            Case 4
                HW = 0
            Case 5
                LP = W.L / W.S
                HW = W.L / W.S
            Case 6
            Case 7
                HW = 0
        End Select
        'end select
        If PerLength Then
            L = C.Exc_L
            HW *= C.Exc_L
            LP *= C.Exc_L
            Effective_Area *= C.Exc_L
            A_Lag *= C.Exc_L
        End If
        'END ASSIGN
        SC.Qwall_Lagging_A = A_Lag 'm2

        SC.Qwall_Steel_L = HW
        SC.Qwall_Lpile = LP

        ' Beam weight is HW times section area, scaled by 1/144 and 490 for MyU = 1. For example,
        ' HW = 10 and W.Beam.A = 144 give 4900, then 2.45 after dividing by 2000.
        Select Case MyU
            Case 1
                'Beam is lb/ft
                Asteel = HW * W.Beam.A / 144 * 490 'ton
                Asteel = Asteel / 2000
            Case 2
                'beam is cmq kg/m
                Asteel = HW * W.Beam.A / 10000 * 7850 'ton
                Asteel = Asteel / 1000
        End Select
        SC.Qwall_Steel_W = Asteel
        'Sheeting weight
        Select Case MyU
            Case 1
                'Sheeting LBS/sqrft
                Asteel = W.Sheet.A * Hw2 * L / 144
                Asteel *= 490
                Asteel = Asteel / 2000
            Case 2
                'Sheeting t/m3 kg/saure m
                Asteel = W.Sheet.A * Hw2 * L / 10000
                Asteel *= 7.85

        End Select

        SC.Qwall_Sheet_W = Asteel
        'Concrete Volume for reinforced diaphragm pile
        Dim Vc, Vtremie, Vrock, Vsoil As Double

        Vtremie = 0
        Vsoil = 0
        Vrock = 0
        ' Concrete volume per unit length of wall is the circle area times W.L / W.S (2 / W.S for
        ' type 2). For example, W.W = 1, W.L = 10 and W.S = 2 give 0.785 * 10 / 2 = 3.93. Types 4
        ' and 5 instead fill the trench volume, split into rock and soil parts.
        Select Case W.WallType
            Case 0
                '(Only for reinforced diaphragm pile, in all the other case, length = 0)
                If W.UseReinforcement = False Then
                    If C.C_WALL.SP_Type = 0 Then
                        Vc = 0
                    ElseIf C.C_WALL.SP_Type = 1 Then
                        Vc = Math.PI * (W.W ^ 2 / 4) * W.L
                        Vc *= 1 / W.S
                    End If
                Else
                    Vc = Math.PI * (W.W ^ 2 / 4) * W.L
                    Vc *= 1 / W.S
                End If
            Case 1
                Vc = 0
            Case 2
                Vc = Math.PI * (W.W ^ 2 / 4) * W.L
                Vc *= 2 / W.S
            Case 3
                Vc = Math.PI * (W.W ^ 2 / 4) * W.L
                Vc *= 1 / W.S
            Case 4
                Vc = 0
                Vtremie = W.L * W.W
                ' L_ROCK_WALL returns the depth of wall inside rock layers, so Vrock is the trench
                ' width times that depth and Vsoil is the rest of the trench.
                Area = L_ROCK_WALL(W, B, MyI)
                Vrock = W.W * Area
                Vsoil = Vtremie - Vrock
            Case 5
                Vtremie = W.L * W.W
                Area = L_ROCK_WALL(W, B, MyI)
                Vrock = W.W * Area
                Vsoil = Vtremie - Vrock
            Case 7
                ' If Region_Area throws, the exception is dropped and Vc stays 0.
                Try
                    Area = Region_Area(R.x, R.y, True)
                    Vc = Area
                Catch ex As Exception
                End Try
        End Select
        'end case select
        Vc *= L
        Vtremie *= L
        Vrock *= L
        Vsoil *= L
        ' SW_Over is a percentage. For example, SW_Over = 10 multiplies every volume by 1.10,
        ' after the PerLength scaling.
        Vc *= 1 + C.C_WALL.SW_Over / 100
        Vtremie *= 1 + C.C_WALL.SW_Over / 100
        Vsoil *= 1 + C.C_WALL.SW_Over / 100
        Vrock *= 1 + C.C_WALL.SW_Over / 100
        Select Case MyU
            Case 1
                ' 0.0370... equals 1/27. MyU = 2 leaves the volumes unscaled.
                Vc *= 0.037037037037037035
                Vtremie *= 0.037037037037037035
                Vrock *= 0.037037037037037035
                Vsoil *= 0.037037037037037035
            Case 2
        End Select
        SC.Qwall_Conc_V = Vc
        SC.Qwall_Tremie_V = Vtremie

        SC.Qwall_Tremie_Vrock = Vrock
        SC.Qwall_Tremie_Vsoil = Vsoil


        'Steel weight for reinforced diaphragm pile or bored piles
        Dim Area_Steel, Rebar_As, Lsheet2 As Double
        ' Lsheet2 starts at W.L and is the length the rebar area is spread over; only type 7 adds
        ' to it.
        Lsheet2 = W.L
        Area_Steel = 0

        Select Case W.WallType
            Case 0
                '(Only for reinforced diaphragm pile, in all the other case, length = 0)
                If W.UseReinforcement = False Then
                    Rebar_As = 0
                Else
                    If W.UsePlainConcrete = False Then
                        ' Rebar area is the top steel of the first diaphragm entry times
                        ' C.C_SLB.Mties, used only when reinforced and not plain concrete.
                        Rebar_As = W.Diaphragm(0).AsTop(0) * C.C_SLB.Mties
                    Else
                        Rebar_As = 0
                    End If
                End If
            Case 1
                Rebar_As = 0
            Case 2
                If W.UseReinforcement = False Then
                    Rebar_As = 0
                Else
                    If W.UsePlainConcrete = False Then
                        Rebar_As = W.Diaphragm(0).AsTop(0) * C.C_SLB.Mties
                    Else
                        Rebar_As = 0
                    End If
                End If
            Case 3
                If W.UseReinforcement = False Then
                    Rebar_As = 0
                Else
                    If W.UsePlainConcrete = False Then
                        Rebar_As = W.Diaphragm(0).AsTop(0) * C.C_SLB.Mties
                    Else
                        Rebar_As = 0
                    End If
                End If
            Case 4
                'SW MATERIAL IS COST OF REBAR USE
                Rebar_As = (W.Diaphragm(0).AsBot(0) + W.Diaphragm(0).AsTop(0)) * C.C_SLB.Mties
                Rebar_As /= W.S
            Case 5
                Rebar_As = 0
            Case 7
                Try

                    'Longitudinal
                    For Hole = 0 To R.REB.GetUpperBound(0)
                        If R.REB_Use(Hole) = True Then
                            If R.REB_S(Hole) <> 0 Then
                                Rebar_As = Rebar_As + R.REB_Ast(Hole) * Ht_W / R.REB_S(Hole)
                            End If
                            rb = R.RL(Hole).xp.GetUpperBound(0)
                            Lsheet2 += Math.Sqrt((R.RL(Hole).xp(rb) - R.RL(Hole).xp(0)) ^ 2 + (R.RL(Hole).yp(rb) - R.RL(Hole).yp(0)) ^ 2)
                        End If
                    Next
                    'shrinkage length in [ cm2  for meter of wall]
                    Rebar_As += R.REB_ShrinkAS / Lsheet2
                Catch ex As Exception
                End Try
        End Select

        Select Case MyU
            Case 1
                ' 0.00694... equals 1/144. The weight is then area times Lsheet2 times L, scaled
                ' by 450 / 2000 for MyU = 1, or by 0.0001 and 7.215 for MyU = 2.
                Rebar_As *= 0.006944444444444444
                Area_Steel = Rebar_As * Lsheet2 * L * 450 / 2000
            Case 2
                Rebar_As *= 0.0001
                Area_Steel = Rebar_As * Lsheet2 * L * 7.215
        End Select
        SC.Qwall_Rebar_W = Area_Steel
    End Sub
    Public Function L_ROCK_WALL(ByRef W As ModMain.Wall, ByRef B As ModBorings.Boring, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        ''''Evaluate the length of the piles in rock
        'B.EL is the elevation of the top of the boring in feet
        'Effectivehp is the length of the piles in soil
        'soil(i).index = 0--->SOIL  and soil(i).index=1----> rock
        'layer of boring
        Dim mylayer, I, Nlayers As Integer
        Dim ELi, ELip, Effectivehp As Double
        Effectivehp = 0

        Nlayers = B.Nlayers

        If Nlayers = 1 Then
            I = 1
            mylayer = B.Layers(I)


            If MODsoils.Soils(mylayer).IsRock Then


                'in Rock

                ELi = B.EL(I)
                ELip = MyI.Bottom
                ' First test: the layer straddles W.Top, so the count starts at W.Top. Second
                ' test: the layer top is inside the wall. For example, W.Top = 0, W.L = 10 and
                ' rock from -4 to -20 give -4 - Max(-20, -10) = 6. A layer wholly above the top or
                ' below the tip adds nothing.
                If ELi >= W.Top And ELip < W.Top Then Effectivehp += W.Top - Math.Max(ELip, W.Top - W.L)
                If ELi < W.Top And ELi > W.Top - W.L Then Effectivehp += ELi - Math.Max(ELip, W.Top - W.L)
            End If
        End If

        If Nlayers > 1 Then

            ' Every layer except the last uses the next layer's top elevation as its bottom.
            For I = 1 To Nlayers - 1
                mylayer = B.Layers(I)


                If MODsoils.Soils(mylayer).IsRock Then

                    'Rock

                    ELi = B.EL(I)
                    ELip = B.EL(I + 1)
                    If ELi >= W.Top And ELip < W.Top Then Effectivehp += W.Top - Math.Max(ELip, W.Top - W.L)
                    If ELi < W.Top And ELi > W.Top - W.L Then Effectivehp += ELi - Math.Max(ELip, W.Top - W.L)
                End If
            Next I
            ' The last layer has no layer below it, so MyI.Bottom closes it, as in the one-layer
            ' case.
            I = Nlayers
            mylayer = B.Layers(I)


            If MODsoils.Soils(mylayer).IsRock Then

                'Rock

                ELi = B.EL(I)
                ELip = MyI.Bottom
                If ELi >= W.Top And ELip < W.Top Then Effectivehp += W.Top - Math.Max(ELip, W.Top - W.L)
                If ELi < W.Top And ELi > W.Top - W.L Then Effectivehp += ELi - Math.Max(ELip, W.Top - W.L)
            End If

        End If


        L_ROCK_WALL = Effectivehp
    End Function


End Module
