' Computes reinforced-concrete section strengths: moment capacity under axial load, concrete and
' steel shear capacity for rectangular, circular and slab sections, the strength reduction factor,
' Beta1, minimum and maximum steel, and the shrinkage steel ratio. The unit-aware routines copy
' the slab, convert the copy or the original to unit system 0 with DetermineUnitConvertor and
' ModifyUnits_Slab, do the work there, and divide the result by the matching conversion factor
' before returning. Vu_CIRCOL builds its result from Vconc_Cap_Rect and Vs_COL, and Mu_RectConc
' drives Pn_RectConc and Mn_Conc_Rect. Only code index 0 has formulas; other code indexes fall
' through and return 0.
Imports NORNETO.MOD_Slabs
Partial Module MOD_Concrete

    ''' <summary>
    ''' Returns the design moment for a given axial load, in the caller's units (MyU), bending
    ''' toward the bottom bars when BotR is True and toward the top bars otherwise; returns 0 if the
    ''' load exceeds the capacity at a strain of 0.005.
    ''' </summary>
    Function Mu_RectConc(ByRef S As MOD_Slabs.Slab, ByVal Paxial1 As Double, ByVal BotR As Boolean, ByRef MyU As Integer) As Double
        Dim Mu1, Paxial, Thi As Double
        Paxial = Paxial1
        Dim Smax1 As Double
        Dim Icode As Integer
        Dim MaxSep As Object
        Dim SL1 As Slab
        Dim Phia As Double = 0.9, Phib As Double = 0.9
        Dim PhiPn, a, c, DA, etmin, Pn1, UnitF, Pn As Double
        Dim MyUnitConv As UnitConversion
        MyUnitConv = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
        Paxial *= MyUnitConv.F
        Call CopySlab(S, SL1)
        Pn1 = Paxial
        Call ModifyUnits_Slab(S, MyUnitConv, False)
        ' Rounding to three decimals keeps tiny conversion noise from tipping the comparison with
        ' MaxSep.
        Paxial = Math.Round(Paxial, 3)
        Try

            etmin = 0.005
            MaxSep = Phia * Pn_RectConc(S, 0, Thi, etmin)
            ' An axial load above 0.9 times the capacity at a = 0 gives no moment capacity at all.
            If Paxial > MaxSep Then
                Mu_RectConc = 0
            Else
                If BotR = True Then
                    If Paxial > 0 Then
                        a = 0.0
                        DA = 0.1
                        PhiPn = MaxSep
                        ' Steps a upward by 0.1 until the capacity from Pn_RectConc drops to the
                        ' applied load; the moment is then Thi as left by the last call.
                        Do While Paxial < PhiPn
                            PhiPn = Pn_RectConc(S, a, Thi, etmin)
                            a += DA
                            ' Caps the search, so for S.D = 10 the loop stops once a passes 1000,
                            ' after about 10,000 steps.
                            If a > S.D * 100 Then Exit Do
                        Loop
                        Mu_RectConc = Phib * Thi

                    Else
                        ' Zero or negative axial load skips the search and uses Mn_Conc_Rect
                        ' directly.
                        Mu_RectConc = Mn_Conc_Rect(Paxial, S, False, Codes(0), 1)

                    End If
                End If
                If BotR = False Then
                    If Paxial > 0 Then
                        ' Swapping the top and bottom cover and steel on a copy lets the same
                        ' bottom-tension search serve for top tension without touching S.
                        Dim temp1 As Slab
                        Call CopySlab(S, temp1)
                        temp1.Ctop(0) = S.Cbot(0)
                        temp1.Cbot(0) = S.Ctop(0)
                        temp1.AsBot(0) = S.AsTop(0)
                        temp1.AsTop(0) = S.AsBot(0)
                        a = 0.0
                        DA = 0.1
                        PhiPn = MaxSep
                        Do While Paxial < PhiPn
                            PhiPn = Pn_RectConc(temp1, a, Thi, etmin)
                            a += DA
                            If a > S.D * 100 Then Exit Do
                        Loop
                        Mu_RectConc = Phib * Thi
                    Else
                        Mu_RectConc = Mn_Conc_Rect(Paxial, S, True, Codes(0), 1)
                    End If
                End If



            End If
        Catch ex As Exception
        End Try
        ' Runs even after a swallowed exception, so S is always restored; the result then keeps
        ' whatever value was set before the failure, or 0.
        Call CopySlab(SL1, S)
        Paxial = Pn1
        Mu_RectConc *= 1 / MyUnitConv.M
    End Function

    ''' <summary>
    ''' Strength reduction factor from net tensile strain for code 0: 0.65 up to 0.002, linear
    ''' between, 0.9 from 0.005; for example et = 0.003 gives 0.48 + 0.249 = 0.729. Any other n, or
    ''' an et matching no branch, returns 0.
    ''' </summary>
    Function F_Conc(ByVal et As Double, ByVal n As Integer) As Double
        Select Case n
            Case 0
                If et <= 0.002 Then
                    F_Conc = 0.65
                ElseIf et > 0.002 And et < 0.005 Then
                    F_Conc = 0.48 + 83 * et
                ElseIf et >= 0.005 Then
                    F_Conc = 0.9
                End If
            Case 1
        End Select

    End Function
#Region "Concrete Beta1"
    ''' <summary>
    ''' Beta1 for code 0, working on a local copy of Fc, so the ByRef argument is left unchanged.
    ''' </summary>
    Function CONC_B1(ByRef Fc As Double, ByVal MyU As Integer) As Double
        Dim Fc1 = Fc
        If MyU = 1 Then

        Else
            ' Brings Fc into unit system 0 through the ratio of the table's fc factors, so the 4
            ' threshold below is in those units.
            Fc1 = Fc * UnitConvert(MyU - 1).fc / UnitConvert(0).fc

        End If
        If Fc1 <= 4 Then
            CONC_B1 = 0.85
        Else
            ' Drops 0.05 per unit above 4: Fc1 = 5 gives 0.80, Fc1 = 10 gives 0.55, clamped up to
            ' 0.65.
            CONC_B1 = 0.85 - 0.05 * (Fc1 * 1000 - 4000) / 1000
            CONC_B1 = Math.Max(CONC_B1, 0.65)
        End If
    End Function

#End Region


    ''' <summary>
    ''' Concrete shear capacity in the slab's own units, divided by 1000 at the end; Av, Sv and
    ''' several locals take no part in the result.
    ''' </summary>
    Function Vconc_Cap_Rect(ByRef S As MOD_Slabs.Slab, ByRef Av As Double, ByRef Sv As Double, ByRef Mu As Double, ByRef Vu As Double, ByRef Nu As Double, ByVal OptionIncludeAxial As Boolean, ByVal OptionIsCircularB As Boolean) As Double


        Dim Fc As Double = S.Fc * 1000
        Dim d, Rho_w, Ag, Actw, Ac, d1, d2, Ast, Ag1, Mu1, Vu1, ValQ1, Val1, val2, Val3, Nu2, ValQuestion, ValM, Bw1 As Double
        Try
            d1 = S.D
            ' The sign of Vu picks the tension face: positive uses bottom cover and AsBot,
            ' negative uses top cover and AsTop.
            If Vu >= 0 Then
                d = S.D - S.Cbot(0)
                Rho_w = S.AsBot(0) / (S.Bf * d)
            Else
                d = S.D - S.Ctop(0)
                Rho_w = S.AsTop(0) / (S.Bf * d)
            End If
            Actw = S.Bf * d
            Ac = S.Bf * S.D
            ' For circular sections the gross area S.A replaces Bf times D, and the steel ratio
            ' becomes AsTop over that area.
            If OptionIsCircularB = True Then
                Ac = S.A
                d = S.D - S.Cbot(0)
                Rho_w = S.AsTop(0) / Ac

            End If
            ' Mu is scaled by 12 before being compared against Vu times d.
            Mu1 = Math.Abs(Mu) * 12
            Vu1 = Math.Abs(Vu)

            ' Upper limit on the concrete term; the axial branch below may raise it.
            ValQ1 = 3.5 * Math.Sqrt(Fc) * Actw
            If OptionIncludeAxial = True Then


                ' Tension beyond 0.02·Fc·Actw goes straight to the OnlyShear formula.
                If Nu * 1000 >= -0.02 * Fc * Actw Then
                    If Mu1 <> 0 Then


                        If OptionIncludeAxial = True And Nu <> 0 Then


                            If Nu >= 0 Then

                                Nu2 = Nu
                                ' Reduces the moment by the axial force times (4·D − d)/8; if
                                ' nothing remains, the simple axial formula is used and the code
                                ' jumps to the final cap.
                                ValM = Mu1 - Nu2 * (4 * d1 - d) / 8
                                ValQ1 = 3.5 * Math.Sqrt(Fc) * Actw * Math.Sqrt(1 + Nu * 1000 / (500 * Ac))
                                If ValM <= 0 Then
                                    Val3 = 2 * (1 + Nu * 1000 / (2000 * Ac)) * Math.Sqrt(Fc) * Actw
                                    GoTo 2

                                End If

                                ValQuestion = Vu1 * d / ValM
                                Val2 = 1.9 * Math.Sqrt(Fc) + 2500 * Rho_w * ValQuestion
                                Val3 = Val2 * Actw


                            Else

                            End If
                        Else

                            ' Without axial load, Vu·d/Mu is limited to 1 before entering the
                            ' detailed formula.
                            ValQuestion = Vu1 * d / Mu1
                            ValQuestion = Math.Min(ValQuestion, 1)
                        End If
                        Val2 = 1.9 * Math.Sqrt(Fc) + 2500 * Rho_w * ValQuestion

                        Val3 = Val2 * Actw

                    Else
                        ' Zero moment falls back to the simple formulas: plain,
                        ' compression-enhanced, or, for tension, OnlyShear.
                        If Nu = 0 Then
                            Val3 = 2 * Math.Sqrt(Fc) * Actw

                        ElseIf Nu > 0 Then
                            Val3 = 2 * (1 + Nu * 1000 / (2000 * Ac)) * Math.Sqrt(Fc) * Actw
                        Else
                            GoTo OnlyShear
                        End If
                    End If
                Else
' Tension reduces the term, and the Max keeps it from going below zero.
OnlyShear:          Val3 = 2 * (1 + Nu * 1000 / (500 * Ac)) * Math.Sqrt(Fc) * Actw
                    Val3 = Math.Max(Val3, 0)
                End If
            Else
                Val3 = 2 * Math.Sqrt(Fc) * Actw
            End If
2:

            Val3 = Math.Min(Val3, ValQ1)

        Catch ex As Exception
            Val3 = 0
        End Try
        ' Example: Fc = 4 gives 4000 and a root of 63.25; with Bf = 12 and d = 10, the plain
        ' formula gives 2·63.25·120 = 15,180, returned as 15.18.
        Vconc_Cap_Rect = Val3 / 1000

    End Function


    ''' <summary>
    ''' Design shear strength of a circular column, φVc/2 plus φVs, returned in MyU units, with
    ''' V_RebarIsGood, MeetsSmax, Smax1 and OUTtext reporting the spacing check.
    ''' </summary>
    Function Vu_CIRCOL(ByRef SL As Slab, ByVal Mu As Double, ByVal Vu As Double, ByRef IsSpiral As Boolean, ByRef V_RebarIsGood As Boolean, ByRef OUTtext As String, ByVal MyU As Integer, ByRef Smax1 As Double, ByRef MeetsSmax As Boolean, ByRef CC As ConcreteCode, ByVal Nu As Double, ByRef OptionIncludeAxial As Boolean) As Double
        Dim FIShear, Fvc, Fv, Vn, Asv, Av1 As Double
        Dim Sv1 As Double
        Dim FIVn As Double
        Dim Smax As Double

        Sv1 = SL.Sv
        Dim SL1 As Slab

        Call CopySlab(SL, SL1)
        ' The tie bar area is doubled before use as the shear steel area.
        Asv = SL.Rv.Ast * 2

        Dim MyUnitConv As UnitConversion

        ' Unit system 1 needs no conversion; for higher systems the loads, spacing and area are
        ' all brought into unit system 0.
        If MyU >= 2 Then
            MyUnitConv = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))

            Call ModifyUnits_Slab(SL1, MyUnitConv, False)
            Vu *= MyUnitConv.F '...Unit convert
            Nu *= MyUnitConv.F
            Mu *= MyUnitConv.M
            Sv1 *= MyUnitConv.Dx
            Asv *= MyUnitConv.A
        End If
        FIShear = CC.Fv
        Fvc = CC.Fv
        Dim Fy1 As Double = SL1.Fy
        Fy1 = Math.Min(Fy1, 60)
        ' Concrete capacity comes from the rectangular routine with the circular flag set, times
        ' the code's shear φ.
        Dim VC1 As Double = FIShear * Vconc_Cap_Rect(SL1, Asv, Sv1, Mu, Vu, Nu, OptionIncludeAxial, True)
        ' Effective core depth, at least 0.8·D: D = 24 and Ctop = 2 give 20, which beats 19.2.
        Dim Dtie As Double = SL1.D - 2 * SL1.Ctop(0)
        Dtie = Math.Max(Dtie, 0.8 * SL1.D)
        Dim Ag1 = Math.PI * Dtie ^ 2 / 4

        ' IsSpiral goes into a Double parameter, so True becomes a nonzero value and selects the
        ' inclined-spiral formula.
        Dim Vs1 As Double = Fvc * Vs_COL(Sv1, Asv, Fy1, Dtie, IsSpiral)

        Dim Vsmax1 As Double = 4 * Math.Sqrt(SL1.Fc * 1000) * Ag1 / 1000
        ' Above twice the limit, FIVn and Smax are never assigned, so the function returns 0 with
        ' Smax1 = 0.
        If Vs1 > 2 * Vsmax1 Then
            V_RebarIsGood = False
            OUTtext += "Shear reinf greater than upper limit" & vbCrLf
        Else
            FIVn = Vs1 + VC1
            ' The spacing limit is checked only when the demand exceeds half the concrete
            ' capacity.
            If Math.Abs(Vu) > VC1 / 2 Then
                'Check for spacing request 

                Dim Vu1 As Double = Math.Abs(Vu) - VC1 / 2
                ' Demand carried by steel, floored at 0.05·Ag1.
                Vu1 = Math.Max(Vu1, 0.05 * Ag1)
                ' Under Vsmax1 the limit is min(Dtie/2, 24), otherwise min(Dtie/4, 12); Dtie = 20
                ' gives 10 or 5.
                If Vu1 < Vsmax1 Then
                    Smax = Math.Min(Dtie / 2, 24)
                    If Sv1 > Smax Then
                        V_RebarIsGood = False

                        ' MeetsSmax is only ever set to False here, so the caller's value stands
                        ' when the limits are met.
                        MeetsSmax = False

                        FIVn = Vs1 + VC1 / 2
                        OUTtext += "Shear reinf. spacing greater than d/2." & vbCrLf
                        GoTo Exitnow
                    End If
                Else
                    Smax = Math.Min(Dtie / 4, 12)
                    If Sv1 > Smax Then
                        V_RebarIsGood = False

                        MeetsSmax = False
                        FIVn = Vs1 + VC1 / 2
                        OUTtext += "Shear reinf. spacing greater than d/4." & vbCrLf
                        GoTo Exitnow
                    End If
                End If
                V_RebarIsGood = True
                FIVn = Vs1 + VC1 / 2
            Else
                FIVn = Vs1 + VC1 / 2
                V_RebarIsGood = True
            End If

        End If

Exitnow:
        ' Smax1 is reported even when the spacing fails, converted back to the caller's length
        ' unit.
        Smax1 = Smax

        If MyU >= 2 Then

            FIVn *= 1 / MyUnitConv.F
            Smax1 *= (1 / MyUnitConv.Dx)
        End If
        Vu_CIRCOL = FIVn

    End Function

    ''' <summary>
    ''' Circular-section concrete shear using a circle of diameter D − 2·Ctop, at least 0.8·D, as
    ''' the area; no unit conversion is done here.
    ''' </summary>
    Function Vconc_Cap_CIRC(ByRef S As MOD_Slabs.Slab, ByRef Av As Double, ByRef Sv As Double, ByRef Mu As Double, ByRef Vu As Double) As Double

        Dim Fc As Double = S.Fc * 1000
        Dim d, Rho_w, Ag, Actw, d1, d2, Ast, Ag1, Mu1, Vu1 As Double
        Dim ValQ1, Val2, Val3 As Double
        Try
            d = S.D - 2 * S.Ctop(0)
            d = Math.Max(d, 0.8 * S.D)
            Ag1 = Math.PI * d ^ 2 / 4
            Rho_w = S.AsBot(0) / Ag1

            Mu1 = Math.Abs(Mu) * 12
            Vu1 = Math.Abs(Vu)


            ValQ1 = 3.5 * Math.Sqrt(Fc) * S.Bw * d

            If Mu1 <> 0 Then
                ' Unlike the rectangular routine, Vu·d/Mu is not limited to 1 here; the result is
                ' only capped by ValQ1 below.
                Val2 = 1.9 * Math.Sqrt(Fc) + 2500 * Rho_w * (Vu1 * d / Mu1)
                Val3 = Val2 * Ag1

            Else
                Val3 = ValQ1
            End If

            Val3 = Math.Min(Val3, ValQ1)

        Catch ex As Exception
            Val3 = 0
        End Try
        Vconc_Cap_CIRC = Val3 / 1000
    End Function


    ''' <summary>
    ''' Steel shear Av·Fy·d/S for ties; for spirals it is scaled by sin θ + cos θ with θ =
    ''' atan(S/(2d)), for example S = 4 and d = 20 give a factor of about 1.095.
    ''' </summary>
    Function Vs_COL(ByRef S As Double, ByRef Av As Double, ByRef Fy As Double, ByRef d As Double, ByRef IsSpiral As Double) As Double
        Dim thet As Double
        If IsSpiral = 0 Then

            Vs_COL = Av * Fy * d / S
        Else
            thet = Math.Atan(0.5 * S / d)
            Vs_COL = Av * Fy * (Math.Sin(thet) + Math.Cos(thet)) * d / S

        End If


    End Function


    ''' <summary>
    ''' Slab shear capacity 2√Fc·Bf·d plus steel, capped at 6√Fc·Bf·d and divided by 1000, all in
    ''' the slab's own units.
    ''' </summary>
    Function Vconc_Cap_Slab(ByRef S As MOD_Slabs.Slab, ByRef Av As Double, ByRef Sv As Double, ByRef Vu As Double) As Double

        Dim Fc As Double = S.Fc * 1000
        Dim Fy As Double = S.Fy * 1000
        ' Fy is scaled by 1000 and capped at 60000 before entering the steel term.
        Fy = Math.Min(Fy, 60000)
        Dim d, Rho_w, Actw As Double
        Dim ValQ1, Val2, Val3 As Double
        Try

            If Vu >= 0 Then
                d = S.D - S.Cbot(0)
                Rho_w = S.AsBot(0) / (S.Bf * d)
            Else
                d = S.D - S.Ctop(0)
                Rho_w = S.AsTop(0) / (S.Bf * d)
            End If


            ValQ1 = 6 * Math.Sqrt(Fc) * S.Bf * d
            Val2 = 2 * Math.Sqrt(Fc) * S.Bf * d
            ' The steel term is added only when both spacing and area are positive, otherwise it
            ' is 0.
            If Sv > 0 And Av > 0 Then

                Val3 = Av * Fy * d / Sv

            End If
            Vconc_Cap_Slab = Val3 + Val2
            Vconc_Cap_Slab = Math.Min(Vconc_Cap_Slab, ValQ1)
        Catch ex As Exception
            Vconc_Cap_Slab = 0
        End Try
        Vconc_Cap_Slab /= 1000
    End Function


    ''' <summary>
    ''' Same formula as the plain overload, but it converts a copy of the slab plus local copies of
    ''' Av and Sv to unit system 0 and converts the result back; Fy is not capped here.
    ''' </summary>
    Function Vconc_Cap_Slab(ByRef SL As MOD_Slabs.Slab, ByRef Av1 As Double, ByRef Sv1 As Double, ByRef Vu As Double, ByRef MyI As ProjectInformation) As Double

        Dim Av2 As Double = Av1
        Dim Sv2 As Double = Sv1
        Dim SL1 As Slab
        Call CopySlab(SL, SL1)


        Dim MyUnitConv As UnitConversion
        Dim ValQ1, Val2, Val3, Val4 As Double
        Try
            If MyI.UnitSystem >= 2 Then
                Dim U1 As Integer = MyI.UnitSystem
                MyUnitConv = DetermineUnitConvertor(UnitConvert(U1 - 1), UnitConvert(0))

                Call ModifyUnits_Slab(SL1, MyUnitConv, False)
                ' Spacing and area are scaled by the raw table ratios rather than through
                ' MyUnitConv.
                Sv2 *= UnitConvert(U1 - 1).Dx / UnitConvert(0).Dx
                Av2 *= UnitConvert(U1 - 1).A / UnitConvert(0).A
            End If
            Dim Fc As Double = SL1.Fc * 1000
            Dim Fy As Double = SL1.Fy * 1000
            Dim d, Rho_w As Double

            If Vu >= 0 Then
                d = SL1.D - SL1.Cbot(0)
                Rho_w = SL1.AsBot(0) / (SL1.Bf * d)
            Else
                d = SL1.D - SL1.Ctop(0)
                Rho_w = SL1.AsTop(0) / (SL1.Bf * d)
            End If


            ValQ1 = 6 * Math.Sqrt(Fc) * SL1.Bf * d
            Val2 = 2 * Math.Sqrt(Fc) * SL1.Bf * d
            If Sv2 > 0 And Av2 > 0 Then

                Val3 = Av2 * Fy * d / Sv2

            End If
            Val4 = Val3 + Val2
            Val4 = Math.Min(Val4, ValQ1)

        Catch ex As Exception
            Val4 = 0
        End Try
        Val4 /= 1000

        ' The same unit test as above guarantees that MyUnitConv was assigned before this
        ' division.
        If MyI.UnitSystem >= 2 Then
            Val4 *= (1 / MyUnitConv.F)
        End If


        Vconc_Cap_Slab = Val4
    End Function


    ''' <summary>
    ''' Derives Av from the slab's own bar area, Bf and Sh, and takes the spacing from SL.Sv; it
    ''' then follows the unit-aware overload.
    ''' </summary>
    Function Vconc_Cap_Slab(ByRef SL As MOD_Slabs.Slab, ByRef Vu As Double, ByRef MyI As ProjectInformation) As Double

        Dim Av2 As Double = 0
        Dim Sv2 As Double = SL.Sv
        Dim SL1 As Slab
        Dim MyUnitConv As UnitConversion
        Try
            ' A failure here leaves Av2 at 0, so only the concrete term counts.
            Av2 = SL.Rv.Ast * SL.Bf / SL.Sh
        Catch ex As Exception
            Av2 = 0
        End Try

        Call CopySlab(SL, SL1)

        Dim ValQ1, Val2, Val3, Val4 As Double
        Try
            If MyI.UnitSystem >= 2 Then
                Dim U1 As Integer = MyI.UnitSystem
                MyUnitConv = DetermineUnitConvertor(UnitConvert(U1 - 1), UnitConvert(0))

                Call ModifyUnits_Slab(SL1, MyUnitConv, False)
                Sv2 *= UnitConvert(U1 - 1).Dx / UnitConvert(0).Dx
                Av2 *= UnitConvert(U1 - 1).A / UnitConvert(0).A
            End If
            Dim Fc As Double = SL1.Fc * 1000
            Dim Fy As Double = SL1.Fy * 1000
            Dim d, Rho_w As Double

            If Vu >= 0 Then
                d = SL1.D - SL1.Cbot(0)
                Rho_w = SL1.AsBot(0) / (SL1.Bf * d)
            Else
                d = SL1.D - SL1.Ctop(0)
                Rho_w = SL1.AsTop(0) / (SL1.Bf * d)
            End If


            ValQ1 = 6 * Math.Sqrt(Fc) * SL1.Bf * d
            Val2 = 2 * Math.Sqrt(Fc) * SL1.Bf * d
            If Sv2 > 0 And Av2 > 0 Then

                Val3 = Av2 * Fy * d / Sv2

            End If
            Val4 = Val3 + Val2
            Val4 = Math.Min(Val4, ValQ1)

        Catch ex As Exception
            Val4 = 0
        End Try
        Val4 /= 1000
        If MyI.UnitSystem >= 2 Then
            Val4 *= (1 / MyUnitConv.F)
        End If

        Vconc_Cap_Slab = Val4
    End Function


    ''' <summary>
    ''' Shear stress FR·2·√Fc for code 0, returned in the stress units of system MyU; other codes
    ''' return 0.
    ''' </summary>
    Function VFrFvc_ACI318(ByRef Icode As Integer, ByRef Fc1 As Double, ByRef FR As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation) As Double
        Dim Fc2 = Fc1
        Dim UnitF As Double = 1
        Dim Mult1 As Double = 1000
        Select Case Icode
            Case 0


                Select Case MyU
                    Case 1
                        Mult1 = 1000
                    Case Is >= 2
                        ' Converts Fc to unit system 0 and scales it by 1000 in one factor; MyU
                        ' below 1 keeps the plain 1000.
                        Mult1 = 1000 * UnitConvert(MyU - 1).fc / UnitConvert(0).fc
                End Select

                Fc2 *= Mult1
                VFrFvc_ACI318 = FR * 2 * Math.Sqrt(Fc2)
                VFrFvc_ACI318 = VFrFvc_ACI318 / 1000
                If MyU >= 2 Then

                    ' The two factors take force over length squared from system 0 to system MyU.
                    VFrFvc_ACI318 *= (UnitConvert(0).F / UnitConvert(0).Dx ^ 2)

                    VFrFvc_ACI318 *= (1 / (UnitConvert(MyU - 1).F / UnitConvert(MyU - 1).Dx ^ 2))

                End If


            Case 1

        End Select
    End Function

    ''' <summary>
    ''' Minimum steel for code 0, the larger of 3√(Fc·1000)·A/(Fy·1000) and 200·A/(1000·Fy); Fc = 4,
    ''' Fy = 60, A = 100 give 0.316 against 0.333, so 0.333.
    ''' </summary>
    Function Concrete_Amin(ByVal nC As Integer, ByVal S As Slab) As Double
        Dim Amin1, Pmin1 As Double
        Select Case nC
            Case 0
                Amin1 = 3 * Math.Sqrt(S.Fc * 1000) * S.A / (S.Fy * 1000)
                Pmin1 = 200 * S.A / (1000 * S.Fy)

                Concrete_Amin = Math.Max(Amin1, Pmin1)
            Case 1

            Case 2

        End Select
    End Function


    ''' <summary>
    ''' Maximum compression steel for code 0 is 6% of the gross area; other codes return 0.
    ''' </summary>
    Function Concrete_Asmax_Comp(ByVal nC As Integer, ByVal S As Slab) As Double
        Dim valUser, Pmin2, Pmin1 As Double
        Select Case nC
            Case 0
                valUser = 0.06
                Concrete_Asmax_Comp = valUser * S.A
            Case 1

        End Select
    End Function

    ''' <summary>
    ''' Shrinkage steel ratio for code 0; Smax is written only when Fy1 reaches 60, set to 18, and
    ''' is left alone otherwise.
    ''' </summary>
    Function ShrinkageReinforcementRatio(ByRef Icode As Integer, ByRef Fy As Double, ByRef Fc As Double, ByRef MyU As Integer, ByRef Smax As Double) As Double

        Dim UnitF As Double

        ' Only systems 1 and 2 set UnitF; any other value leaves it 0, so Fy1 becomes 0 and the
        ' ratio is 0.002.
        Select Case MyU
            Case 1
                UnitF = 1
            Case 2
                UnitF = UnitConvert(1).fc / UnitConvert(0).fc
        End Select
        Dim Fy1 As Double = Fy
        Dim Fc1 As Double = Fc

        Select Case Icode
            Case 0
                Fy1 *= UnitF
                If Fy1 < 60 Then

                    ShrinkageReinforcementRatio = 0.002

                Else
                    ' Above 60 the ratio is 0.108/Fy1 floored at 0.0014: Fy1 = 75 gives 0.00144,
                    ' Fy1 = 80 gives 0.00135, raised to 0.0014.
                    ShrinkageReinforcementRatio = 0.108 / Fy1
                    ShrinkageReinforcementRatio = Math.Max(ShrinkageReinforcementRatio, 0.0014)
                    Smax = 18
                End If


            Case 1


        End Select

    End Function

End Module
