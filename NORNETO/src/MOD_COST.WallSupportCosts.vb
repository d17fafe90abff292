Imports NORNETO.ModMain
Imports NORNETO.ModBorings
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Wall
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Word
Imports NORNETO.MODSETTINGS
Imports NORNETO.MOD_Struts
Imports NORNETO.MOD_RT_WALL

Partial Module MOD_COST
    Sub CostCalc_Wall(ByVal Minst As Double, ByVal Mmat As Double, ByRef W As Wall, ByRef C As COST, _
                    ByRef SC As StageCost, ByRef ST() As Stage, ByRef MyN As Integer, _
                    ByRef B As Boring, ByRef myI As ProjectInformation, ByRef R As RT_Wall)
        ' Calculate the cost of the wall.
        ' ST is the stage array used to calculate the excavation depth.

        Dim l, ucost, SteelCost, OBSTc As Double
        Dim i, ii As Integer
        Dim BaseUnitCost, d, Fsize, FIX, fObst As Double

        ' Size factor parameters.
        d = C.C_WALL.m
        BaseUnitCost = C.C_WALL.f

        'Calculate pile stick up length.
        ' Loop through each excavation stage to find the largest stick up length.
        If MyN = 0 Then
            ' The stick-up is the wall top above the excavation level, clamped at zero by
            ' Math.Min. Over several stages the largest stick-up is kept, and l starts at 0.
            l = W.Top - Math.Min(W.Top, W.EL(W.iExc(MyN)))
        Else
            For i = 0 To MyN
                ucost = W.Top - Math.Min(W.Top, W.EL(W.iExc(i)))
                l = Math.Max(l, ucost)
            Next i
        End If

        ' Calculate wall quantities.
        Calculate_Wall_Quantities(W, SC, C, ST(MyN), B, C.Use_Length, myI.UnitSystem, myI, l, R)

        ' add the material cost for wall.
        ' Steel cost depends on minimum yield stress.
        ' If Fy<=42 ksi then use the cost for Fy=36 ksi, otherwise the cost for Fy=50 ksi.

        Select Case myI.UnitSystem
            Case AvailableUnitSystems.English
                If W.FySteel <= 42 Then
                    ' l is reused here as the steel unit price. The metric limit 289.8 MPa is 42
                    ' ksi × 6.9.
                    l = C.C_STR.Steel_C_36
                Else
                    l = C.C_STR.Steel_C_50
                End If
            Case AvailableUnitSystems.Metric
                If W.FySteel <= 289.8 Then
                    l = C.C_STR.Steel_C_36
                Else
                    l = C.C_STR.Steel_C_50
                End If
        End Select

        ' steel
        SC.Cwall_MAT_Steel = SC.Qwall_Steel_W * l
        SC.Cwall_MAT_Steel *= Mmat

        ' Sheeting. material cost.
        SC.Cwall_MAT_Sheet = SC.Qwall_Sheet_W * C.C_WALL.SHP_MAT(C.C_WALL.SHP_Type)
        SC.Cwall_MAT_Sheet *= Mmat

        ' concrete.
        SC.Cwall_MAT_Conc = SC.Qwall_Conc_V * C.C_SLB.C_MAT
        SC.Cwall_MAT_Conc *= Mmat
        ' add the material cost for tremie concrete.
        SC.Cwall_MAT_Tremie = SC.Qwall_Tremie_V * C.C_WALL.SW_Tremie_MAT
        SC.Cwall_MAT_Tremie *= Mmat

        ' Add the material cost for rebar.
        SC.Cwall_MAT_Rebar = SC.Qwall_Rebar_W * C.C_SLB.R_MAT
        SC.Cwall_MAT_Rebar *= Mmat

        ' add the material cost for lagging.
        SC.Cwall_MAT_Lagging = SC.Qwall_Lagging_A * C.C_WALL.SP_Lagging_M
        SC.Cwall_MAT_Lagging *= Mmat

        ' Optional, to account for buried obstructions. If enabled, the installation cost is multiplied by the obstruction factor.
        fObst = 1.0#
        If C.C_WALL.Use_M_Obstruct Then
            fObst = C.C_WALL.M_Obstruct
        End If

        ' installation cost for piles
        If W.WallType = 0 Then
            ' pile
            If W.UseReinforcement = False Then
                l = SC.Qwall_Steel_L * C.C_WALL.SP_INST(C.C_WALL.SP_Type)
            Else
                ' With reinforcement, the installed length is Qwall_Lpile, and index 1 of SP_INST
                ' is used regardless of SP_Type.
                l = SC.Qwall_Lpile * C.C_WALL.SP_INST(1)
            End If
        ElseIf W.WallType = 2 Then
            If W.UseReinforcement = False Then
                l = SC.Qwall_Steel_L * C.C_WALL.SCP_INST(1)
            Else
                l = SC.Qwall_Lpile * C.C_WALL.SCP_INST(1)
            End If
        ElseIf W.WallType = 3 Then
            If W.UseReinforcement = False Then
                l = SC.Qwall_Steel_L * C.C_WALL.SCP_INST(0)
            Else
                l = SC.Qwall_Lpile * C.C_WALL.SCP_INST(0)
            End If
        Else
            ' Wall types other than 0, 2 and 3 get no steel installation cost from this term.
            l = 0.0#
        End If

        SC.Cwall_INST_Steel = l

        ' If True, multiply INST by the size factor.
        ' f*(W/Wo)^m

        If C.C_WALL.Use_SizeFactors Then

            ' The size factor is f × (size / standard size)^m. For example, f = 1, m = 0.5 and a
            ' size of 24 against a standard of 12 gives √2 = 1.414. A wall type with no Case
            ' leaves FIX unchanged (zero on entry), which zeroes the steel installation unless
            ' DoNotAllowLessThan1 raises it to 1.
            Select Case W.WallType
                Case 0 ' Pile
                    Fsize = W.Beam.D
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SP_ST_D) ^ d)
                Case 1 ' Sheet pile
                    Fsize = W.L
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SHP_ST_D) ^ d)
                Case 2
                    If myI.UnitSystem = AvailableUnitSystems.English Then Fsize = W.W / 12
                    If myI.UnitSystem = AvailableUnitSystems.Metric Then Fsize = W.W * 100
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SCP_ST_D) ^ d)
                Case 3
                    If myI.UnitSystem = AvailableUnitSystems.English Then Fsize = W.W / 12
                    If myI.UnitSystem = AvailableUnitSystems.Metric Then Fsize = W.W * 100
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SCP_ST_D) ^ d)
                Case 4
                    Fsize = W.L
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SW_ST_D) ^ d)
                Case 5
                    Fsize = W.L
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SW_ST_D) ^ d)
                Case 7
                    Fsize = W.L
                    FIX = BaseUnitCost * ((Fsize / C.C_WALL.SW_ST_D) ^ d)
            End Select

            ' This clamp keeps the size factor from lowering the cost below the base rate.
            If C.C_WALL.DoNotAllowLessThan1 Then FIX = Math.Max(1, FIX)

            SC.Cwall_INST_Steel *= FIX
        End If

        ' Apply the installation multiplier and the obstruction factor.
        SC.Cwall_INST_Steel *= (Minst * fObst)

        ' Sheeting. Installation cost
        SC.Cwall_INST_Sheet = SC.Qwall_Sheet_W * C.C_WALL.SHP_INST(C.C_WALL.SHP_Type)


        If C.C_WALL.Use_SizeFactors Then
            ' add size factor (B=L)
            Fsize = W.L
            ' Sheeting is always scaled by W.L against SHP_ST_D, whatever the wall type.
            FIX = BaseUnitCost * ((Fsize / C.C_WALL.SHP_ST_D) ^ d)
            If C.C_WALL.DoNotAllowLessThan1 Then FIX = Math.Max(1, FIX)

            SC.Cwall_INST_Sheet *= FIX
        End If

        ' Sheeting and trench installation take the obstruction factor. Rebar, tremie and lagging
        ' installation take Minst only.
        SC.Cwall_INST_Sheet *= (Minst * fObst)

        ' cost for steel rebar.
        SC.Cwall_INST_Rebar = SC.Qwall_Rebar_W * C.C_SLB.R_INST * C.C_WALL.SW_M_R

        If C.C_WALL.Use_SizeFactors Then
            ' add size factor (B=L)
            Fsize = W.L
            FIX = BaseUnitCost * ((Fsize / C.C_WALL.SW_ST_D) ^ d)

            If C.C_WALL.DoNotAllowLessThan1 Then FIX = Math.Max(1, FIX)

            SC.Cwall_INST_Rebar *= FIX
        End If
        SC.Cwall_INST_Rebar *= Minst

        ' cost for trench excavation.
        SC.Cwall_INST_TrenchRock = SC.Qwall_Tremie_Vrock * C.C_WALL.SW_Trench_ROCK
        SC.Cwall_INST_TrenchSoil = SC.Qwall_Tremie_Vsoil * C.C_WALL.SW_Trench_SOIL

        If C.C_WALL.Use_SizeFactors Then
            ' add size factor (B=L)
            Fsize = W.L
            FIX = BaseUnitCost * ((Fsize / C.C_WALL.SW_ST_D) ^ d)
            If C.C_WALL.DoNotAllowLessThan1 Then FIX = Math.Max(1, FIX)

            SC.Cwall_INST_TrenchRock *= FIX
            SC.Cwall_INST_TrenchSoil *= FIX
        End If

        ' cost for tremie concrete.
        SC.Cwall_INST_Tremie = SC.Qwall_Tremie_V * C.C_WALL.SW_Tremie_INST
        SC.Cwall_INST_Tremie *= Minst

        ' Add Minst factor.
        SC.Cwall_INST_TrenchRock *= (Minst * fObst)
        SC.Cwall_INST_TrenchSoil *= (Minst * fObst)
        ' The trench total must be summed after both parts are scaled.
        SC.Cwall_INST_Trench = SC.Cwall_INST_TrenchRock + SC.Cwall_INST_TrenchSoil

        ' cost for lagging. Installation cost
        SC.Cwall_INST_Lagging = SC.Qwall_Lagging_A * C.C_WALL.SP_Lagging_I
        SC.Cwall_INST_Lagging *= Minst

        ' Material total
        l = SC.Cwall_MAT_Steel + SC.Cwall_MAT_Conc + SC.Cwall_MAT_Rebar _
            + SC.Cwall_MAT_Sheet + SC.Cwall_MAT_Tremie + SC.Cwall_MAT_Lagging
        SC.Cwall_MAT = l
        ' installation cost
        l = SC.Cwall_INST_Steel + SC.Cwall_INST_Rebar + SC.Cwall_INST_Sheet _
            + SC.Cwall_INST_Trench + SC.Cwall_INST_Lagging + SC.Cwall_INST_Tremie
        SC.Cwall_INST = l
        ' Total
        SC.Cwall = SC.Cwall_MAT + SC.Cwall_INST

    End Sub

    Sub Calculate_TiebackCost(ByRef Minst As Double, ByRef Mmat As Double, ByRef MyN As Integer, ByRef STC As StageCost, ByRef ST As Stage, _
                              ByRef SP() As Support, ByRef B As Boring, ByRef C As COST, ByRef MyI As ProjectInformation)

        ' Calculate the tieback quantities and costs for the stage.
        Dim k, kk, kkk, st_s As Integer
        Dim jj As Integer
        Dim f() As Integer
        Dim L_rock(), L_soil(), L_tb() As Double
        Dim BaseUnitCost, COST_kip, Scost, Rcost, V_extra As Double
        Dim W_tb(), V_grout(), Spacing() As Double
        ' sum the quantities.
        Dim sumLsoil, sumLrock, sumWsteel, sumVgrout, sumSpacing As Double
        ' sum the steel material cost
        Dim sumCsteel As Double

        Try
            st_s = SP.GetUpperBound(0)
            ' The stage count is read from SP(0) only. An empty SP, or a MyN past the end of any
            ' IsActive array, throws, and the Catch then reports zero tieback cost.
            kkk = SP(0).IsActive.GetUpperBound(0)
            ReDim f(st_s)
            For k = 0 To st_s
                ' f(k) counts how many times the support is installed up to stage MyN. It is 1 if
                ' the support is active at stage 0, plus 1 for each later stage where it turns on
                ' after being off. For example, IsActive = True, False, True with MyN = 2 gives f
                ' = 2. Supports of other types get 0 and are skipped everywhere below.
                If SP(k).Type = 0 Then
                    ' If more than one stage of excavation is selected then (incremental tieback supports)
                    If kkk > 0 And MyN > 0 Then
                        'If active for first excavation stage then increment the multiplier.
                        If SP(k).IsActive(0) Then f(k) = 1
                        ' For each incremental excavation stage.
                        For kk = 1 To MyN
                            ' If newly activated at kk then add another tieback
                            If SP(k).IsActive(kk) And Not SP(k).IsActive(kk - 1) Then f(k) += 1
                        Next
                    Else
                        ' If active for first excavation stage then increment the multiplier.
                        If SP(k).IsActive(0) Then f(k) = 1
                    End If
                Else
                    f(k) = 0
                End If
            Next

            ' Whatever part of the length is not in rock is counted as soil.
            ReDim L_rock(st_s), L_soil(st_s), L_tb(st_s)
            For k = 0 To st_s
                If f(k) > 0 Then
                    L_rock(k) = Calculate_TiebackRock_L(B, SP(k), MyI)
                    L_tb(k) = SP(k).Lfree + SP(k).Lfix
                    L_soil(k) = L_tb(k) - L_rock(k)
                End If
            Next

            ReDim W_tb(st_s), V_grout(st_s), Spacing(st_s)

            Select Case MyI.UnitSystem
                Case AvailableUnitSystems.English
                    ' steel weight per in^2 of area and ft of length (490/144)
                    BaseUnitCost = 3.4027777777777777
                    ' convert in^2 to ft^2 (1/144)
                    COST_kip = 0.006944444444444444
                Case AvailableUnitSystems.Metric
                    ' steel weight per cm^2 of area and m of length
                    BaseUnitCost = 0.785
                    ' convert cm^2 to m^2
                    COST_kip = 0.0001
            End Select

            For k = 0 To st_s
                If f(k) > 0 Then
                    W_tb(k) = ModMain.Tiebacks(SP(k).Index).Afree * BaseUnitCost * (SP(k).Lfix + SP(k).Lfree)
                    jj = SP(k).Index
                    ' The grout in the fixed zone is the annulus Afix - Afree over Lfix, then
                    ' raised by grout_Over percent. For example, grout_Over = 10 gives × 1.10.
                    V_grout(k) = COST_kip * (ModMain.Tiebacks(jj).Afix - ModMain.Tiebacks(jj).Afree) * SP(k).Lfix
                    ' Optional additional volume for grout here.
                    V_grout(k) *= (1 + C.C_TB.grout_Over / 100)
                    ' The grout in the free length uses the drilled circle of diameter Dfix less
                    ' the bar area. It is not raised by grout_Over.
                    V_extra = COST_kip * ((Math.PI * ModMain.Tiebacks(jj).Dfix ^ 2 / 4) - ModMain.Tiebacks(jj).Afree)
                    V_grout(k) += V_extra * SP(k).Lfree
                End If
            Next

            ' Calculate the quantities per unit length of wall.
            For k = 0 To st_s
                If f(k) > 0 Then
                    If C.Use_Length Then
                        ' The spacing factor is the number of tiebacks along Exc_Lsup, or the
                        ' number per unit length of wall. For example, Exc_Lsup = 100 and S = 8
                        ' gives 12.5. The quantities are also multiplied by f(k).
                        BaseUnitCost = C.Exc_Lsup / SP(k).S
                    Else
                        BaseUnitCost = 1 / SP(k).S
                    End If

                    ' Modify quantities based on spacing.
                    V_grout(k) *= (BaseUnitCost * f(k))
                    W_tb(k) *= (BaseUnitCost * f(k))
                    L_rock(k) *= (BaseUnitCost * f(k))
                    L_soil(k) *= (BaseUnitCost * f(k))
                    L_tb(k) *= (BaseUnitCost * f(k))

                    ' Save the spacing factor used to calculate the quantities above.
                    Spacing(k) = BaseUnitCost
                End If
            Next

            sumLsoil = 0
            sumLrock = 0
            sumWsteel = 0
            sumVgrout = 0
            sumSpacing = 0
            For k = 0 To st_s
                If f(k) > 0 Then
                    sumLsoil += L_soil(k)
                    sumLrock += L_rock(k)
                    sumWsteel += W_tb(k)
                    sumVgrout += V_grout(k)
                    sumSpacing += Spacing(k)
                End If
            Next

            STC.Qtb_Lsoil = sumLsoil
            STC.Qtb_Lrock = sumLrock
            STC.Qtb_Wsteel = sumWsteel
            STC.Qtb_Vgrout = sumVgrout
            ' Headers sum the spacing factors without f(k), so a level that is reinstalled still
            ' counts its headers once.
            STC.Qtb_Nheader = sumSpacing

            ' Calculate costs.
            STC.Ctb_INST = 0
            STC.CTB_INST_Rock = 0
            STC.Ctb_INST_Soil = 0
            STC.Ctb_MAT_Steel = 0
            For k = 0 To st_s
                If f(k) > 0 Then
                    ' add size factor (B=D)
                    If C.C_TB.UseSizeFactors Then
                        BaseUnitCost = C.C_TB.f * ((ModMain.Tiebacks(SP(k).Index).Dfix / C.C_TB.ST_D) ^ C.C_TB.m)
                    Else
                        BaseUnitCost = 1.0#
                    End If
                    Scost = C.C_TB.SC(C.C_TB.S_Type)
                    Rcost = C.C_TB.RC(C.C_TB.R_Type)

                    ' L_rock and L_soil already include the spacing factor and f(k).
                    STC.CTB_INST_Rock += BaseUnitCost * Rcost * L_rock(k)
                    STC.Ctb_INST_Soil += BaseUnitCost * Scost * L_soil(k)
                End If
            Next

            For k = 0 To st_s
                If f(k) > 0 Then
                    ' Decide the strand of tieback selected.
                    BaseUnitCost = ModMain.Tiebacks(SP(k).Index).Fy

                    Select Case MyI.UnitSystem
                        Case AvailableUnitSystems.English
                            ' Fy bands select the strand price index 0 to 3. A value exactly on a
                            ' boundary falls into the lower band. The metric limits are the
                            ' English ones times 6.9, e.g. 65 × 6.9 = 448.5.
                            If BaseUnitCost <= 65 Then jj = 0
                            If BaseUnitCost > 65 And BaseUnitCost <= 90 Then jj = 1
                            If BaseUnitCost > 90 And BaseUnitCost <= 175 Then jj = 2
                            If BaseUnitCost > 175 Then jj = 3
                        Case AvailableUnitSystems.Metric
                            If BaseUnitCost <= 448.5 Then jj = 0
                            If BaseUnitCost > 448.5 And BaseUnitCost <= 621 Then jj = 1
                            If BaseUnitCost > 621 And BaseUnitCost <= 1207.5 Then jj = 2
                            If BaseUnitCost > 1207.5 Then jj = 3
                    End Select

                    Scost = C.C_TB.Strand_MAT(jj)
                    ' The strand cost is taken from W_tb while it is still in lb or kg, so
                    ' Strand_MAT is a price per lb or per kg. The conversion to tons happens only
                    ' after this loop.
                    sumCsteel += Scost * W_tb(k)
                End If
            Next
            STC.Ctb_MAT_Steel = sumCsteel

            Select Case MyI.UnitSystem
                Case AvailableUnitSystems.English
                    ' Only the reported quantity is converted. This must stay after the material
                    ' cost above, or the steel cost shrinks by a factor of 2000 or 1000.
                    STC.Qtb_Wsteel *= (1 / 2000) 'Convert to tons
                Case AvailableUnitSystems.Metric
                    STC.Qtb_Wsteel *= (1 / 1000)
            End Select


            ' cost for grout (optional)
            STC.Ctb_MAT_Grout = STC.Qtb_Vgrout * C.C_TB.grout_MAT
            ' Grout prices are applied to the volume in cubic feet (English) before the conversion
            ' to cubic yards below. Moving the conversion earlier changes the cost.
            STC.Ctb_INST_Grout = STC.Qtb_Vgrout * C.C_TB.grout_INST
            If MyI.UnitSystem = AvailableUnitSystems.English Then
                STC.Qtb_Vgrout *= (1 / 27)  ' convert to cubic yards
            ElseIf MyI.UnitSystem = AvailableUnitSystems.Metric Then
                ' already in cubic meters
            End If

            ' With headers off, the quantity is zeroed as well, not just the cost.
            If C.C_TB.Use_Header Then
                STC.Ctb_MAT_Header = STC.Qtb_Nheader * C.C_TB.Header
            Else
                STC.Qtb_Nheader = 0.0#
                STC.Ctb_MAT_Header = 0.0#
            End If

            'Install
            STC.Ctb_INST_Grout *= Minst
            STC.CTB_INST_Rock *= Minst
            STC.Ctb_INST_Soil *= Minst
            ' Mat
            STC.Ctb_MAT_Grout *= Mmat
            STC.Ctb_MAT_Header *= Mmat
            STC.Ctb_MAT_Steel *= Mmat

            STC.Ctb_INST = STC.Ctb_INST_Grout + STC.CTB_INST_Rock + STC.Ctb_INST_Soil
            STC.Ctb_MAT = STC.Ctb_MAT_Grout + STC.Ctb_MAT_Header + STC.Ctb_MAT_Steel
            STC.Ctb = STC.Ctb_MAT + STC.Ctb_INST

        Catch ex As Exception
            ' All tieback quantities and costs are reset to zero.
            STC.Qtb_Wsteel = 0.0#
            STC.Qtb_Lsoil = 0.0#
            STC.Qtb_Lrock = 0.0#
            STC.Qtb_Vgrout = 0.0#
            STC.Qtb_Nheader = 0.0#
            STC.Ctb_INST_Grout = 0.0#
            STC.CTB_INST_Rock = 0.0#
            STC.Ctb_INST_Soil = 0.0#
            STC.Ctb_MAT_Grout = 0.0#
            STC.Ctb_MAT_Header = 0.0#
            STC.Ctb_MAT_Steel = 0.0#
            STC.Ctb_INST = 0.0#
            STC.Ctb_MAT = 0.0#
            STC.Ctb = 0.0#
        End Try
    End Sub

    Function Calculate_TiebackRock_L(ByRef B As Boring, ByRef SP As Support, ByRef MyI As ProjectInformation) As Double
        ' Calculate the total length of tieback that is embedded in rock. (Adden 3.3)

        Dim k, p2 As Integer
        Dim pl_BZ, Zf, tLrock As Double
        Dim Ztop, ZB As Double

        tLrock = 0.0#

        If SP.Type <> 0 Then
            Return tLrock
        End If

        Ztop = SP.Z ' SP.Z= top of tributary
        ZB = SP.Lfree + SP.Lfix
        ' ZB is the elevation of the far end: the anchor length times the sine of the angle,
        ' dropped from SP.Z. For a 40 long tieback at 15 degrees, the end sits 40 × 0.2588 = 10.35
        ' below SP.Z.
        ZB = SP.Z - (ZB * Math.Sin(SP.Angle * Math.PI / 180))
        ' bottom of tieback.
        pl_BZ = Math.Max(Ztop, ZB)
        Zf = Math.Min(Ztop, ZB)
        Ztop = pl_BZ ' top of tieback
        ZB = Zf ' bottom of tieback.
        pl_BZ = Ztop - ZB
        ' A horizontal tieback has no vertical extent and returns zero here, which also keeps the
        ' division by the sine of the angle further down from dividing by zero.
        If ZB = Ztop Then Return tLrock

        With B
            p2 = .Nlayers
            If p2 = 1 Then
                k = 1
                If Soils(B.Layers(k)).IsRock Then
                    ' This is a rock layer.
                    Dim tbck As Double = B.EL(k)
                    Dim ZBottom As Double = MyI.Bottom
                    ' check if the layer contains any part of the tieback.
                    If tbck >= Ztop And ZBottom < Ztop Then
                        ' find the part of the tieback inside the rock.
                        tLrock += Ztop - Math.Max(ZBottom, Ztop - pl_BZ)
                    End If
                    If tbck < Ztop And tbck > Ztop - pl_BZ Then
                        tLrock += tbck - Math.Max(ZBottom, Ztop - pl_BZ)
                    End If
                End If
            End If

            ' Layers are numbered from 1. Layer k spans from B.EL(k) down to B.EL(k+1), and the
            ' last layer reaches MyI.Bottom. Each rock layer adds its vertical overlap with the
            ' tieback. For example, with Ztop = 0 and pl_BZ = 10, a rock layer from -4 to -20 adds
            ' -4 - Max(-20, -10) = 6. The sum is then divided by the sine to get an inclined
            ' length.
            If p2 > 1 Then
                ' Check  layer 1 to nlayers-1.
                For k = 1 To p2 - 1
                    If Soils(B.Layers(k)).IsRock Then
                        ' This is a rock layer.
                        Dim tbck As Double = B.EL(k)
                        Dim ZBottom As Double = B.EL(k + 1)
                        ' check if the layer contains any part of the tieback.
                        If tbck >= Ztop And ZBottom < Ztop Then
                            ' find the part of the tieback inside the rock.
                            tLrock += Ztop - Math.Max(ZBottom, Ztop - pl_BZ)
                        End If
                        If tbck < Ztop And tbck > Ztop - pl_BZ Then
                            tLrock += tbck - Math.Max(ZBottom, Ztop - pl_BZ)
                        End If
                    End If
                Next
                k = p2
                If Soils(B.Layers(k)).IsRock Then
                    Dim tbck As Double = B.EL(k)
                    Dim ZBottom As Double = MyI.Bottom
                    ' check if the layer contains any part of the tieback.
                    If tbck >= Ztop And ZBottom < Ztop Then
                        ' find the part of the tieback inside the rock.
                        tLrock += Ztop - Math.Max(ZBottom, Ztop - pl_BZ)
                    End If
                    If tbck < Ztop And tbck > Ztop - pl_BZ Then
                        tLrock += tbck - Math.Max(ZBottom, Ztop - pl_BZ)
                    End If
                End If
                'Now calculate the inclined length of the tieback that is assumed to be embedded in rock.
                tLrock /= Math.Abs(Math.Sin(SP.Angle * Math.PI / 180))
            Else
                ' The whole tieback counts as in rock when its top lies in a rock layer.
                p2 = B.Nlayers
                ' Simple check
                If p2 = 1 Then
                    Dim tbck As Double = B.EL(1)
                    Dim ZBottom As Double = MyI.Bottom
                    ' check if the layer contains any part of the tieback.
                    If Ztop <= tbck And Soils(B.Layers(1)).IsRock Then
                        tLrock = SP.Lfree + SP.Lfix
                    Else
                        tLrock = 0.0#
                    End If
                Else
                    ' first check layers 1 to nlayers-1.
                    For k = 1 To p2 - 1
                        Dim tbck As Double = B.EL(k)
                        Dim ZBottom As Double = B.EL(k + 1)
                        ' check if the layer contains any part of the tieback.
                        If Ztop <= tbck And Ztop > ZBottom And Soils(B.Layers(k)).IsRock Then
                            tLrock = SP.Lfree + SP.Lfix
                            ' The first rock layer found containing the top decides the result, so
                            ' the last-layer check is skipped.
                            GoTo SkipThis
                        End If
                    Next
                    'Now check the last layer
                    k = p2
                    Dim tbck2 As Double = B.EL(k)
                    ' The last layer has no lower bound in this test because it extends down to
                    ' MyI.Bottom.
                    If Ztop <= tbck2 And Soils(B.Layers(k)).IsRock Then tLrock = SP.Lfree + SP.Lfix
SkipThis:
                End If
            End If

            Return tLrock
        End With
    End Function

    Function W_Steel(ByVal A As Double, ByVal L As Double, ByVal UnitType As Integer) As Double
        ' Weight of a steel member with area A (in^2) and length L (ft).
        Dim UnitWeight As Double = 450
        ' A / 144 turns in^2 into ft^2, so Wt is ft^3 times the unit weight. For example, A = 10
        ' and L = 20 gives 1.389 × 450 = 625 lb, or 0.3125 with UnitType 2.
        Dim Wt As Double = A / 144 * L
        Wt *= UnitWeight
        Select Case UnitType
            Case 0
                ' no conversion
            Case 1
                Wt /= 1000
            Case 2
                Wt /= 2000
        End Select
        Return Wt
    End Function

    Sub Calculate_StrutCost_SumStrutQuantities(ByRef Minst As Double, ByRef Mmat As Double, ByVal MyN As Integer, _
                ByRef STC As StageCost, ByRef C As COST, _
                ByRef SP() As Support, ByRef STR() As Strut, ByRef MyI As ProjectInformation)

        ' get multiplier
        Dim st_s, kkk, k, kk As Integer
        Dim f() As Integer
        Dim W_str() As Double
        Dim qstr, Wk, Unit_cost As Double
        ' variables for cost
        Dim Wcost(), Tcost() As Double
        ' variables for sums
        Dim sW, sT As Double

        Try
            st_s = SP.GetUpperBound(0)

            kkk = SP(0).IsActive.GetUpperBound(0)

            ReDim f(st_s)
            For k = 0 To st_s
                If SP(k).Type = 1 Or SP(k).Type = 2 Then
                    ' If more than one stage of excavation is selected then (incremental struts)
                    If kkk > 0 And MyN > 0 Then
                        'If active for first excavation stage then increment the multiplier.
                        If SP(k).IsActive(0) Then f(k) = 1
                        ' For each incremental excavation stage.
                        For kk = 1 To MyN
                            ' If newly activated at kk then add another strut
                            If SP(k).IsActive(kk) And Not SP(k).IsActive(kk - 1) Then f(k) += 1
                        Next
                    Else
                        ' If active for first excavation stage then increment the multiplier.
                        If SP(k).IsActive(0) Then f(k) = 1
                    End If
                Else
                    f(k) = 0
                End If
            Next


            ' Calculate the weight of struts.
            ReDim W_str(st_s)
            For k = 0 To st_s
                If f(k) > 0 Then
                    Select Case MyI.UnitSystem
                        Case AvailableUnitSystems.English
                            Wk = SP(k).Lfree * ModMain.Struts(SP(k).Index).W
                            ' Convert from lb to tons
                            Wk /= 2000
                        Case AvailableUnitSystems.Metric
                            Wk = SP(k).Lfree * ModMain.Struts(SP(k).Index).W
                            Wk /= 10
                    End Select
                    ' Convert to the weight of strut per unit length of wall
                    W_str(k) = Wk / SP(k).S
                    qstr += W_str(k) ' total strut weight
                End If
            Next

            ' Scale the quantities by the excavation length.
            If C.Use_Length Then
                For k = 0 To st_s
                    If f(k) > 0 Then
                        ' Per-strut weights and the reported total qstr are both scaled by
                        ' Exc_Lsup, so Qstr_W and the costs refer to the same length.
                        W_str(k) *= C.Exc_Lsup
                    End If
                Next
                qstr *= C.Exc_Lsup
            End If

            ' Calculate costs
            ReDim Wcost(st_s), Tcost(st_s)
            For k = 0 To st_s
                If f(k) > 0 Then
                    ' If Fy is below the limit then use the cost for Fy=36 ksi,
                    ' otherwise use the cost for Fy=50 ksi.
                    Select Case MyI.UnitSystem
                        Case AvailableUnitSystems.English
                            ' Fy is in ksi
                            If ModMain.Struts(SP(k).Index).Fy < 42 Then
                                Unit_cost = C.C_STR.Steel_C_36
                            Else
                                Unit_cost = C.C_STR.Steel_C_50
                            End If
                        Case AvailableUnitSystems.Metric
                            ' Fy is in MPa
                            If ModMain.Struts(SP(k).Index).Fy < 290 Then
                                Unit_cost = C.C_STR.Steel_C_36
                            Else
                                Unit_cost = C.C_STR.Steel_C_50
                            End If
                    End Select

                    Wcost(k) = W_str(k) * Unit_cost
                    ' Installation is multiplied by f(k) for each reinstallation, while the
                    ' material weight counts each strut once.
                    Tcost(k) = W_str(k) * C.C_STR.INST * f(k)   ' include multiplier on number of struts used per stage.

                    ' Sum material and installation costs.
                    sW += Wcost(k)
                    sT += Tcost(k)
                End If
            Next

            STC.Qstr_W = qstr
            STC.Cstr_INST = sT * Minst
            STC.Cstr_MAT = sW * Mmat


            STC.Cstruts = STC.Cstr_MAT + STC.Cstr_INST

        Catch ex As Exception
            STC.Qstr_W = 0.0#
            STC.Cstr_INST = 0.0#
            STC.Cstr_MAT = 0.0#
            STC.Cstruts = 0.0#
        End Try
    End Sub

    Sub Calculate_WaleQuantities(ByRef STC As StageCost, ByRef C As COST, ByRef SP() As Support, ByRef MyN As Integer, ByRef MyI As ProjectInformation)
        ' get multiplier
        Dim k, kk, st_s As Integer
        Dim f() As Integer
        Dim W_str As Double

        W_str = 0.0#

        Try
            ' A Nothing SP array jumps to err_jmp and reports zero wale weight.
            st_s = SP.GetUpperBound(0)
        Catch ex As Exception
            W_str = 0.0#
            GoTo err_jmp
        End Try

        ' Unless both flags are set, Qwales_W is reported as zero.
        If C.C_WALE.Use_Assume_Weight And C.C_WALE.Include = True Then
            st_s = SP.GetUpperBound(0)
            ReDim f(st_s)

            For k = 0 To st_s
                For kk = 0 To MyN
                    ' Slabs (Type 3) carry no wale. A support active at any stage up to MyN counts
                    ' once, or twice when both its ends are on a wall. Reinstallation does not add
                    ' to the count.
                    If SP(k).IsActive(kk) And SP(k).Type <> 3 Then
                        f(k) = 1
                        ' If both ends are on a wall then multiply weight by 2.
                        If SP(k).WallIndex >= 0 And SP(k).WallIndexEnd >= 0 Then
                            f(k) = 2
                        End If
                    End If
                Next
            Next

            ' Calculate the total weight of wales for each support.  Apply multiplier f.
            For k = 0 To st_s
                W_str = C.C_WALE.W_User * f(k) + W_str
            Next

            Select Case MyI.UnitSystem
                Case AvailableUnitSystems.English
                    ' Convert from lb to tons
                    W_str /= 2000
                Case AvailableUnitSystems.Metric
                    ' Convert from kg to tonnes
                    W_str /= 1000
            End Select

            If C.Use_Length Then
                W_str *= C.Exc_L
            End If

        End If
err_jmp:
        STC.Qwales_W = W_str
    End Sub

    Sub Calculate_WaleCost(ByRef Minst As Double, ByRef Mmat As Double, ByRef STC As StageCost, ByRef C As COST)
        STC.Cwales_INST = STC.Qwales_W * C.C_WALE.INST * Minst
        ' use the material cost for 50 ksi steel.
        STC.Cwales_MAT = STC.Qwales_W * C.C_WALE.Cost_MAT_50 * Mmat
        STC.Cwales = STC.Cwales_INST + STC.Cwales_MAT
    End Sub

    Sub CostCalc_Slabs(ByVal Minst As Double, ByVal Mmat As Double, ByRef SP() As Support, ByRef STC As StageCost, ByRef C As COST, ByRef MyN As Integer, ByRef MyI As ProjectInformation)
        ' Calculate the shoring cost per stage as the cumulative sum of slabs installed to each stage.


        Dim k, kk, kkk, st_s As Integer
        Dim f() As Integer
        Dim V_conc() As Double
        Dim V_conc_k As Double
        Dim tWrebar, Mfactor As Double
        Dim W_rebar_plate() As Double
        Dim V_CMS() As Double

        Try
            st_s = SP.GetUpperBound(0)
            ReDim f(st_s)

            kkk = SP(0).IsActive.GetUpperBound(0)

            For k = 0 To st_s
                If SP(k).Type = 3 Then
                    ' If more than one stage of excavation is selected then (incremental slabs)
                    If kkk > 0 And MyN > 0 Then
                        'If active for first excavation stage then increment the multiplier.
                        If SP(k).IsActive(0) Then f(k) = 1
                        ' For each incremental excavation stage.
                        For kk = 1 To MyN
                            ' If newly activated at kk then add another slab
                            If SP(k).IsActive(kk) And Not SP(k).IsActive(kk - 1) Then f(k) += 1
                        Next
                    Else
                        ' If active for first excavation stage then increment the multiplier.
                        If SP(k).IsActive(0) Then f(k) = 1
                    End If
                Else
                    f(k) = 0
                End If
            Next

            ' Calculate the quantities by summing over all slabs.
            ReDim V_conc(st_s), W_rebar_plate(st_s)

            ' Rebar weight per unit area of steel and unit length
            Select Case MyI.UnitSystem
                Case AvailableUnitSystems.English
                    ' 490 / 144 / 2000 = 0.0017014 tons per in^2 per ft. 0.000785 is 7850 kg/m^3 ×
                    ' 0.0001 m^2/cm^2 / 1000.
                    Mfactor = 0.0017013888888888888  ' tons per in^2 and ft (490/144/2000)
                Case AvailableUnitSystems.Metric
                    Mfactor = 0.000785  ' tonnes per cm^2 and m
            End Select

            For k = 0 To st_s
                If f(k) > 0 Then
                    ' Weight of rebar in the slab.
                    W_rebar_plate(k) = ModMain.Slabs(SP(k).Index).AsBot(0) + ModMain.Slabs(SP(k).Index).AsTop(0)
                    V_conc(k) = W_rebar_plate(k) * SP(k).Lfree * C.C_SLB.Mties * Mfactor
                    ' Include the number of slabs
                    V_conc(k) *= f(k)
                    tWrebar += V_conc(k)
                End If
            Next

            ReDim V_CMS(st_s)

            Select Case MyI.UnitSystem
                Case AvailableUnitSystems.English
                    ' thickness in inches, volume in cubic yards
                    Mfactor = 1 / 324
                Case AvailableUnitSystems.Metric
                    ' thickness in cm, volume in cubic meters
                    Mfactor = (1 / 100)
            End Select

            ' Concrete volume of the slabs.
            For k = 0 To st_s
                If f(k) > 0 Then
                    V_CMS(k) = ModMain.Slabs(SP(k).Index).D * SP(k).Lfree * Mfactor
                    ' Include the number of slabs
                    V_CMS(k) *= f(k)
                    V_conc_k += V_CMS(k)
                End If
            Next

            If C.Use_Length Then
                V_conc_k *= C.Exc_Lsup
                tWrebar *= C.Exc_Lsup
            End If

            STC.Qslab_Vconc = V_conc_k
            STC.Qslab_Wrebar = tWrebar
            STC.Cslab_INST_Conc = V_conc_k * C.C_SLB.C_INST * Minst
            STC.Cslab_INST_Rebar = tWrebar * C.C_SLB.R_INST * Minst
            STC.Cslab_MAT_Conc = V_conc_k * C.C_SLB.C_MAT * Mmat
            STC.Cslab_MAT_Rebar = tWrebar * C.C_SLB.R_MAT * Mmat

            ' Non-conventional slabs replace the installation cost with the Mtop rate, and Minst
            ' is not applied.
            If Not C.C_SLB.Conventional Then
                STC.Cslab_INST_Conc = V_conc_k * C.C_SLB.Mtop
                STC.Cslab_INST_Rebar = tWrebar * C.C_SLB.Mtop
            End If

            STC.Cslab_INST = STC.Cslab_INST_Conc + STC.Cslab_INST_Rebar
            STC.Cslab_MAT = STC.Cslab_MAT_Conc + STC.Cslab_MAT_Rebar

            STC.Cslabs = STC.Cslab_MAT + STC.Cslab_INST

        Catch ex As Exception
            STC.Qslab_Vconc = 0.0#
            STC.Qslab_Wrebar = 0.0#
            STC.Cslab_INST_Conc = 0.0#
            STC.Cslab_INST_Rebar = 0.0#
            STC.Cslab_MAT_Conc = 0.0#
            STC.Cslab_MAT_Rebar = 0.0#
            If Not C.C_SLB.Conventional Then
                STC.Cslab_INST_Conc = 0.0#
                STC.Cslab_INST_Rebar = 0.0#
            End If
            STC.Cslab_INST = 0.0#
            STC.Cslab_MAT = 0.0#
            STC.Cslabs = 0.0#
        End Try

    End Sub
End Module
