' Computes a service crack width for one slab or wall section, appends a step-by-step text report
' to a caller-supplied string and flags whether the width is within the allowable limit. The two
' CrackWidth overloads do the same arithmetic; they differ only in where the long- and short-term
' limits come from, either a DesignSection or two explicit values. The three Examine routines each
' find the governing combination (largest FIS), take the tension face from the sign of its moment,
' call CrackWidth and store the width, face and verdict for one stage.
' GenerateSummaryTable_CrackWidths later reads those stored per-stage results into a string grid,
' so the Examine calls must run first for their values to appear.
Option Strict Off
Option Explicit On
Imports NORNETO.MODprojectInfo

Partial Module MOD_Concrete

    Partial Public Class ConcreteCode


        ''' <summary>
        ''' Reads Fc, Fy, E and the tension-face geometry from SL, scales the geometry by ConvDX
        ''' and, outside unit system 2, by UnitConvert ratios. It then derives fcm, fctm, steel
        ''' stress, Ac.eff, Rho_p.eff and Alpha_e, and the strain difference with its 0.6*Sigma_s/Es
        ''' floor. From these it gets S_r.max, and wk in mm as the product of S_r.max and the strain
        ''' difference. The result is returned, IsAdequate is set from the comparison with DS's
        ''' limit, and the report text is appended to echo.
        ''' </summary>
        Public Function CrackWidth(ByRef CC As ConcreteCode, ByRef SL As MOD_Slabs.Slab, _
                                ByRef IsCircularB As Boolean, _
                                ByVal CheckTopB As Boolean, _
                                ByRef FIS As Double, _
                                ByRef MyI As MODprojectInfo.ProjectInformation, _
                                ByRef DurationIsLongB As Boolean, _
                                ByRef echo As String, _
                                ByRef IsAdequate As Boolean, _
                                ByRef DS As MOD_DesignSections.DesignSection) As Double

            '******************************************
            '  Check crack width for slabs and walls
            '  uses method of Eurocode 2
            '******************************************

            '1) Assume k1, kt, K2,k3,k4, alpha_e, Ec, es
            '2) calculate effective tension area
            '3) calc fct.eff
            '4) calc Kt (subtracted)
            '5) es = steel stress at tension face
            '6) Rho_p_eff = As/Ac_eff
            '7) calc Esm_Ecm   -- must be > 0.6*es/E
            '8) calc SRmax
            '9) Calc Wk = SRmax*(ESm-ECm)

            Dim cFy, cFc, cReinfE As Double
            Dim AsTens As Double
            Dim WK As Double
            Dim Ep As Double
            Dim Ac As Double
            Dim KT As Double
            Dim cEc As Double
            Dim CTens As Double
            Dim EScmEcmmin As Double
            Dim K1, K2, K3, K4, ALLOW As Double
            '***************************************
            Dim fctm As Double
            Dim fcm As Double
            Dim BC, DD, H As Double
            Dim DB As Double
            Dim SRMAX As Double
            Dim cALPHAe As Double
            Dim EScmEcm As Double

            ' Default factors of 1 leave values unchanged when the unit-conversion block below is
            ' skipped.
            Dim fctmx As Double = 1
            Dim LenX As Double = 1


            cFc = SL.Fc
            cFy = SL.Fy
            cEc = SL.E
            ' Math.Min caps the material index at the last RebarSteel entry, so a larger index
            ' falls back to the final material.
            cReinfE = RebarSteel(Math.Min(SL.RebarMatIndex, RebarSteel.GetUpperBound(0))).E


            ' When IsCircularB is True, none of the section geometry is read, so BC, H, DD, CTens,
            ' DB and AsTens keep their default value of zero.
            If IsCircularB = False Then
                BC = SL.Bf
                H = SL.D
                ' CheckTopB picks which face is in tension; only element 0 of the cover,
                ' steel-area and bar arrays is used.
                If CheckTopB = True Then
                    CTens = SL.Ctop(0)
                    AsTens = SL.AsTop(0)
                    DB = SL.RTop(0).D
                Else
                    CTens = SL.Cbot(0)
                    AsTens = SL.AsBot(0)
                    DB = SL.RBot(0).D
                End If
                ' Because CTens is cover to the bar centre, DD is the effective depth; e.g. H =
                ' 0.30 and CTens = 0.05 give DD = 0.25.
                DD = H - CTens

                ' ConvDX scales every length once and the area by its square, so ratios such as
                ' As/Ac.eff are unaffected by the scale.
                BC = BC * MyI.ConvDX
                DD = DD * MyI.ConvDX
                H = H * MyI.ConvDX
                CTens = CTens * MyI.ConvDX
                DB = DB * MyI.ConvDX
                AsTens = AsTens * (MyI.ConvDX) ^ 2

            End If

            'convert units
            '----------------------------------------------------------------------------------------------
            If MyI.UnitSystem <> 2 Then       'SI imperial - stresses in N/mm2, lengths in MM, Areas in mm^2, force in N; multiply by kips/in^2 in Mpa, length in inches
                ' Each factor is entry (UnitSystem-1) of UnitConvert divided by entry 1; unit
                ' system 2 maps to entry 1, so skipping the block for it is the same as
                ' multiplying by 1.
                fctmx = (UnitConvert(MyI.UnitSystem - 1).fc) / UnitConvert(1).fc  'obtain unit conversions from SI to Imperial; note: temperature always in deg. C
                LenX = (UnitConvert(MyI.UnitSystem - 1).L / UnitConvert(1).L) 'mm to inches
                cEc = cEc * fctmx
                cReinfE = cReinfE * fctmx
                cFc = cFc * fctmx
                cFy = cFy * fctmx
                BC = BC * LenX
                DD = DD * LenX
                H = H * LenX
                CTens = CTens * LenX
                DB = DB * LenX
                AsTens = AsTens * LenX ^ 2
            End If

            Dim FRC As Double

            ' The report is built locally and joined to echo only at the end, so nothing is
            ' appended if an exception is thrown before then.
            Dim CH As String = ""
            CH = CH & vbTab & "-Section width Bc = " & BC & " m." & vbNewLine
            CH = CH & vbTab & "-Section Effect depth .d = " & DD & " m." & vbNewLine
            CH = CH & vbTab & "-Section height h = " & H & " m." & vbNewLine
            CH = CH & vbTab & "-Cover to center of bars c = " & CTens & " m." & vbNewLine
            CH = CH & vbTab & "-Bar Diameter .PHI = " & DB & " m." & vbNewLine
            CH = CH & vbTab & "-Area of Tensile Steel .Astl =" & AsTens & " m^2." & vbNewLine
            ' fcm = fck + 8 assumes fck in MPa, as do both fctm formulas below.
            fcm = cFc + 8
            CH = CH & vbTab & "-. fcm      = fck+8(MPa)    = " & fcm & " MPa?" & vbNewLine
            ' fck = 30 gives fctm = 0.3*30^(2/3) = 0.3*9.655 ≈ 2.90 MPa; above 50, fck = 60 gives
            ' fcm = 68 and fctm = 2.12*ln(7.8) ≈ 4.35 MPa.
            If cFc <= 50 Then
                fctm = 0.3 * cFc ^ (2 / 3)
                CH = CH & vbTab & "-. fctm     = 0.30*fck^(2/3)= " & fctm & " MPa.(fck<=C50/60) " & vbNewLine
            Else
                fctm = 2.12 * Math.Log(1 + (fcm / 10))
                CH = CH & vbTab & "-. fctm     = 2.12 * Ln(1 + fcm / 10)= " & fctm & " MPa.(fck>C50/60) " & vbNewLine
            End If
            fctmx = fctm
            CH = CH & vbTab & "-. fct.eff  = fctm (by 28 days). " & vbNewLine
            ' Steel stress is the caller's FIS times CC.FIS_Allow times fy; e.g. FIS 0.5,
            ' FIS_Allow 0.8 and fy 500 give 200 MPa.
            FRC = FIS * CC.FIS_Allow * cFy
            CH = CH & vbTab & "-. Sigma_s  = " & FRC & " MPa." & vbNewLine
            ' Since DD was set to H - CTens, (H - DD) equals CTens, so this is 2.5*Bc*c; Bc = 1
            ' and c = 0.05 give 0.125 m^2.
            Ac = 2.5 * BC * (H - DD)
            CH = CH & vbTab & "-. Ac.eff   = 2.5*Bc*(h-d)  =" & Ac & "m^2." & vbNewLine
            ' As = 0.001 m^2 over 0.125 m^2 gives 0.008; a zero Ac makes this Double division
            ' yield Infinity or NaN rather than throw, and that value carries through to wk.
            Ep = AsTens / Ac
            CH = CH & vbTab & "-. Rho_p.eff= As/Ac.eff     =   " & Ep & vbNewLine
            ' Modular ratio, e.g. 200000/33000 ≈ 6.06; both moduli were scaled by the same factor,
            ' so the ratio is unit-free.
            cALPHAe = cReinfE / cEc
            CH = CH & vbTab & "-. Alpha_e  = Es/Ecm        =    " & cALPHAe & vbNewLine & vbNewLine

            ' The long-term flag selects kt and the allowable width together, so each limit is
            ' always checked against its own kt.
            If DurationIsLongB = True Then
                KT = CC.Crack_KTL
                ALLOW = DS.Crack_AllowWidth_LongTerm
                CH = CH & vbTab & "-. kt       =  " & KT & " (for long term loading.)." & vbNewLine
            Else
                KT = CC.Crack_KTS
                ALLOW = DS.Crack_AllowWidth_ShortTerm
                CH = CH & vbTab & "-. kt       =  " & KT & " (for short term loading.)." & vbNewLine
            End If
            CH = CH & vbNewLine

            ' The expression evaluates left to right as (kt*fctm/Rho)*(1+Alpha_e*Rho); with 200
            ' MPa, kt 0.4, fctm 2.9, Rho 0.008 and Alpha_e 6.06, that is 145*1.0485 ≈ 152, and
            ' (200-152)/200000 ≈ 0.00024.
            EScmEcm = (FRC - (KT * fctm / Ep * (1 + cALPHAe * Ep))) / cReinfE
            CH = CH & vbTab & "-. (Eps_sm-Eps_cm) = (Sigma_s-kt*fct.eff/Rho_p.eff*(1+Alpha_e*Rho_p.eff))/Es= " & vbNewLine
            CH = CH & vbTab & "-                  =  " & EScmEcm & vbNewLine
            ' With the same numbers the floor is 0.6*200/200000 = 0.0006, which exceeds 0.00024
            ' and so replaces it below.
            EScmEcmmin = 0.6 * FRC / cReinfE
            CH = CH & "                   >= 0.6*Sigma_s/Es = " & EScmEcmmin & vbNewLine
            ' The replaced value is written as an extra report line only when the floor governs.
            If EScmEcm < EScmEcmmin Then
                EScmEcm = EScmEcmmin
                CH = CH & vbTab & "-                  =  " & EScmEcm & vbNewLine
            End If

            CH = CH & vbNewLine
            ' k1 to k4 are taken from CC unchanged, so the code settings held on CC decide the
            ' bond and spacing terms.
            K1 = CC.Crack_K1
            K2 = CC.Crack_K2
            K3 = CC.Crack_K3
            K4 = CC.Crack_K4
            CH = CH & vbTab & "-. Bond coefficient(k1)                =  " & K1 & vbNewLine
            CH = CH & vbTab & "-. Strain distribution coefficient(k2) =  " & K2 & vbNewLine
            CH = CH & vbTab & "-. NAD Value (k3)                      =  " & K3 & vbNewLine
            CH = CH & vbTab & "-. NAD Value (k4)                      =  " & K4 & vbNewLine
            CH = CH & vbTab & "-. c        =     " & CTens & " m. " & vbNewLine
            CH = CH & vbTab & "-. Phi      =     " & DB & " m. " & vbNewLine & vbNewLine

            ' With k3 3.4, c 0.05, k1 0.8, k2 0.5, k4 0.425, Phi 0.016 and Rho 0.008, this gives
            ' 0.17 + 0.00272/0.008 = 0.51 m.
            SRMAX = K3 * CTens + (K1 * K2 * K4 * DB) / Ep

            CH = CH & vbTab & "-. S_r.max  = k3*c + k1*k2*k4*Phi/Rho_p.eff =    " & SRMAX & " m. " & vbNewLine & vbNewLine

            ' Continuing the example, 0.51*0.0006 = 0.000306; the factor of 1000 below assumes
            ' lengths are in metres and gives 0.306 mm.
            WK = SRMAX * (EScmEcm)
            WK = WK * 1000 ' m to mm
            CH = CH & vbTab & "-. wk       = S_r.max * ( Eps_sm-Eps_cm)    =     " & WK & " mm. " & vbNewLine

            ' ALLOW is compared in mm; equality counts as adequate, and the report prints "<" in
            ' that case too. With a 0.3 mm limit, 0.306 mm fails.
            If WK <= ALLOW Then
                IsAdequate = True
                CH = CH & vbTab & "  wk < " & ALLOW & " mm.   --->  O.K !" & vbNewLine
            Else
                IsAdequate = False
                CH = CH & vbTab & "  wk > " & ALLOW & " mm.   --->  N.G !" & vbNewLine
            End If

            ' echo is appended to, not replaced, so reports from successive calls accumulate in
            ' the caller's string.
            echo = echo & CH
            Return WK
        End Function


        ''' <summary>
        ''' Same steps and formulas as the DesignSection overload; the allowable long- and
        ''' short-term widths are passed in directly, which is the form the slab routine uses.
        ''' </summary>
        Public Function CrackWidth(ByRef CC As ConcreteCode, ByRef SL As MOD_Slabs.Slab, _
                             ByRef IsCircularB As Boolean, _
                             ByVal CheckTopB As Boolean, _
                             ByRef FIS As Double, _
                             ByRef MyI As MODprojectInfo.ProjectInformation, _
                             ByRef DurationIsLongB As Boolean, _
                             ByRef echo As String, _
                             ByRef IsAdequate As Boolean, _
                             ByRef Crack_AllowWidth_LongTerm As Double, _
                             ByRef Crack_AllowWidth_ShortTerm As Double) As Double

            Dim cFy, cFc, cReinfE As Double
            Dim AsTens As Double
            Dim WK As Double
            Dim Ep As Double
            Dim Ac As Double
            Dim KT As Double
            Dim cEc As Double
            Dim CTens As Double
            Dim EScmEcmmin As Double
            Dim K1, K2, K3, K4, ALLOW As Double
            Dim fctm As Double
            Dim fcm As Double
            Dim BC, DD, H As Double
            Dim DB As Double
            Dim SRMAX As Double
            Dim cALPHAe As Double
            Dim EScmEcm As Double

            Dim fctmx As Double = 1
            Dim LenX As Double = 1


            cFc = SL.Fc
            cFy = SL.Fy
            cEc = SL.E
            ' Any change to the material lookup, geometry, conversion or formulas here must be
            ' mirrored in the other overload to keep the two results identical.
            cReinfE = RebarSteel(Math.Min(SL.RebarMatIndex, RebarSteel.GetUpperBound(0))).E


            If IsCircularB = False Then
                BC = SL.Bf
                H = SL.D
                If CheckTopB = True Then
                    CTens = SL.Ctop(0)
                    AsTens = SL.AsTop(0)
                    DB = SL.RTop(0).D
                Else
                    CTens = SL.Cbot(0)
                    AsTens = SL.AsBot(0)
                    DB = SL.RBot(0).D
                End If
                DD = H - CTens

                BC = BC * MyI.ConvDX
                DD = DD * MyI.ConvDX
                H = H * MyI.ConvDX
                CTens = CTens * MyI.ConvDX
                DB = DB * MyI.ConvDX
                AsTens = AsTens * (MyI.ConvDX) ^ 2

            End If

            'convert units
            '----------------------------------------------------------------------------------------------
            If MyI.UnitSystem <> 2 Then       'SI imperial - stresses in N/mm2, lengths in MM, Areas in mm^2, force in N; multiply by kips/in^2 in Mpa, length in inches
                fctmx = (UnitConvert(MyI.UnitSystem - 1).fc) / UnitConvert(1).fc  'obtain unit conversions from SI to Imperial; note: temperature always in deg. C
                LenX = (UnitConvert(MyI.UnitSystem - 1).L / UnitConvert(1).L) 'mm to inches
                cEc = cEc * fctmx
                cReinfE = cReinfE * fctmx
                cFc = cFc * fctmx
                cFy = cFy * fctmx
                BC = BC * LenX
                DD = DD * LenX
                H = H * LenX
                CTens = CTens * LenX
                DB = DB * LenX
                AsTens = AsTens * LenX ^ 2
            End If

            Dim FRC As Double

            Dim CH As String = ""
            CH = CH & vbTab & "-Section width Bc = " & BC & " m." & vbNewLine
            CH = CH & vbTab & "-Section Effect depth .d = " & DD & " m." & vbNewLine
            CH = CH & vbTab & "-Section height h = " & H & " m." & vbNewLine
            CH = CH & vbTab & "-Cover to center of bars c = " & CTens & " m." & vbNewLine
            CH = CH & vbTab & "-Bar Diameter .PHI = " & DB & " m." & vbNewLine
            CH = CH & vbTab & "-Area of Tensile Steel .Astl =" & AsTens & " m^2." & vbNewLine
            fcm = cFc + 8
            CH = CH & vbTab & "-. fcm      = fck+8(MPa)    = " & fcm & " MPa?" & vbNewLine
            If cFc <= 50 Then
                fctm = 0.3 * cFc ^ (2 / 3)
                CH = CH & vbTab & "-. fctm     = 0.30*fck^(2/3)= " & fctm & " MPa.(fck<=C50/60) " & vbNewLine
            Else
                fctm = 2.12 * Math.Log(1 + (fcm / 10))
                CH = CH & vbTab & "-. fctm     = 2.12 * Ln(1 + fcm / 10)= " & fctm & " MPa.(fck>C50/60) " & vbNewLine
            End If
            fctmx = fctm
            CH = CH & vbTab & "-. fct.eff  = fctm (by 28 days). " & vbNewLine
            FRC = FIS * CC.FIS_Allow * cFy
            CH = CH & vbTab & "-. Sigma_s  = " & FRC & " MPa." & vbNewLine
            Ac = 2.5 * BC * (H - DD)
            CH = CH & vbTab & "-. Ac.eff   = 2.5*Bc*(h-d)  =" & Ac & "m^2." & vbNewLine
            Ep = AsTens / Ac
            CH = CH & vbTab & "-. Rho_p.eff= As/Ac.eff     =   " & Ep & vbNewLine
            cALPHAe = cReinfE / cEc
            CH = CH & vbTab & "-. Alpha_e  = Es/Ecm        =    " & cALPHAe & vbNewLine & vbNewLine

            If DurationIsLongB = True Then
                KT = CC.Crack_KTL
                ' The limit comes from the explicit arguments rather than a DesignSection;
                ' otherwise the pairing with kt is the same.
                ALLOW = Crack_AllowWidth_LongTerm
                CH = CH & vbTab & "-. kt       =  " & KT & " (for long term loading.)." & vbNewLine
            Else
                KT = CC.Crack_KTS
                ALLOW = Crack_AllowWidth_ShortTerm
                CH = CH & vbTab & "-. kt       =  " & KT & " (for short term loading.)." & vbNewLine
            End If
            CH = CH & vbNewLine

            EScmEcm = (FRC - (KT * fctm / Ep * (1 + cALPHAe * Ep))) / cReinfE
            CH = CH & vbTab & "-. (Eps_sm-Eps_cm) = (Sigma_s-kt*fct.eff/Rho_p.eff*(1+Alpha_e*Rho_p.eff))/Es= " & vbNewLine
            CH = CH & vbTab & "-                  =  " & EScmEcm & vbNewLine
            EScmEcmmin = 0.6 * FRC / cReinfE
            CH = CH & "                   >= 0.6*Sigma_s/Es = " & EScmEcmmin & vbNewLine
            If EScmEcm < EScmEcmmin Then
                EScmEcm = EScmEcmmin
                CH = CH & vbTab & "-                  =  " & EScmEcm & vbNewLine
            End If

            CH = CH & vbNewLine
            K1 = CC.Crack_K1
            K2 = CC.Crack_K2
            K3 = CC.Crack_K3
            K4 = CC.Crack_K4
            CH = CH & vbTab & "-. Bond coefficient(k1)                =  " & K1 & vbNewLine
            CH = CH & vbTab & "-. Strain distribution coefficient(k2) =  " & K2 & vbNewLine
            CH = CH & vbTab & "-. NAD Value (k3)                      =  " & K3 & vbNewLine
            CH = CH & vbTab & "-. NAD Value (k4)                      =  " & K4 & vbNewLine
            CH = CH & vbTab & "-. c        =     " & CTens & " m. " & vbNewLine
            CH = CH & vbTab & "-. Phi      =     " & DB & " m. " & vbNewLine & vbNewLine

            SRMAX = K3 * CTens + (K1 * K2 * K4 * DB) / Ep

            CH = CH & vbTab & "-. S_r.max  = k3*c + k1*k2*k4*Phi/Rho_p.eff =    " & SRMAX & " m. " & vbNewLine & vbNewLine

            WK = SRMAX * (EScmEcm)
            WK = WK * 1000 ' m to mm
            CH = CH & vbTab & "-. wk       = S_r.max * ( Eps_sm-Eps_cm)    =     " & WK & " mm. " & vbNewLine

            ' Returns wk in mm as in the other overload; IsAdequate and echo are set the same way.
            If WK <= ALLOW Then
                IsAdequate = True
                CH = CH & vbTab & "  wk < " & ALLOW & " mm.   --->  O.K !" & vbNewLine
            Else
                IsAdequate = False
                CH = CH & vbTab & "  wk > " & ALLOW & " mm.   --->  N.G !" & vbNewLine
            End If

            echo = echo & CH
            Return WK
        End Function

        ''' <summary>
        ''' Scans every combination row of MyW.FIS at stage MyN, checks the diaphragm slab of the
        ''' governing row and records the outcome on MyW for that stage.
        ''' </summary>
        Public Sub ExamineCrackWidthsWall(ByRef MyW As MODMain.Wall, ByRef MyN As Integer, ByRef CC As ConcreteCode, ByRef echo As String, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DurationIsLongB As Boolean, ByRef DS As MOD_DesignSections.DesignSection)
            '************************************************
            'examine crack widths for element (concrete segment) of wall
            '   in the Myn'th stage of the wall
            '************************************************
            Dim ISColumnB As Boolean
            Dim ISTOPB As Boolean = False

            ' Wall types 0, 2 and 3 pass True as CrackWidth's IsCircularB argument and type 4
            ' passes False; any other type leaves the default False.
            Select Case MyW.WallType
                Case 0, 2, 3
                    ISColumnB = True
                Case 4
                    ISColumnB = False
            End Select
            'find max FIS
            Dim i, K, jmax As Integer
            Dim FISMAX As Double = 0
            ' Strictly greater keeps the first row on ties. If no FIS exceeds zero, jmax stays 0,
            ' FISMAX stays 0 and the bottom face is used.
            For i = 0 To MyW.FIS.GetUpperBound(0)
                If MyW.FIS(i, MyN) > FISMAX Then
                    FISMAX = MyW.FIS(i, MyN)
                    ' A non-negative moment in the governing row selects the top reinforcement as
                    ' the tension face.
                    If MyW.M(i, MyN) >= 0 Then
                        ISTOPB = True
                    Else
                        ISTOPB = False
                    End If
                    jmax = i
                End If
            Next i
            'crack width
            Dim wk As Double
            Dim ansB As Boolean
            ' The section checked is the diaphragm slab that SlabIndex maps from the governing
            ' row.
            wk = CrackWidth(CC, MyW.Diaphragm(MyW.SlabIndex(jmax)), _
                ISColumnB, ISTOPB, FISMAX, MyI, DurationIsLongB, echo, ansB, DS)

            ' These per-stage fields are what GenerateSummaryTable_CrackWidths reads, and
            ' Crack_Checked gates whether the row shows data.
            MyW.Crack_Checked(MyN) = True
            MyW.Crack_IsTop(MyN) = ISTOPB
            MyW.Crack_Good(MyN) = ansB
            MyW.Crack_Width(MyN) = wk
        End Sub


        ''' <summary>
        ''' Same search as the wall routine but over the wall element's FIS and MI arrays; the type
        ''' flag and the section come from the parent wall WSEC.
        ''' </summary>
        Public Sub ExamineCrackWidthsWallElement(ByRef MyW As MOD_WallElements.WallElement, ByRef MyN As Integer, ByRef CC As ConcreteCode, ByRef echo As String, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DurationIsLongB As Boolean, ByRef DS As MOD_DesignSections.DesignSection, ByRef WSEC As MODMain.Wall)
            '************************************************
            'examine crack widths for element (concrete segment) of wall
            '   in the Myn'th stage of the wall
            '************************************************
            Dim ISColumnB As Boolean
            Dim ISTOPB As Boolean = False

            ' The column/circular flag depends on the parent wall's type, not on the element
            ' itself.
            Select Case WSEC.WallType
                Case 0, 2, 3
                    ISColumnB = True
                Case 4
                    ISColumnB = False
            End Select
            'find max FIS
            Dim i, K, jmax As Integer
            Dim FISMAX As Double = 0
            For i = 0 To MyW.FIS.GetUpperBound(0)
                If MyW.FIS(i, MyN) > FISMAX Then
                    FISMAX = MyW.FIS(i, MyN)
                    ' MI holds the element's moments; a non-negative value chooses the top face as
                    ' in the wall routine.
                    If MyW.MI(i, MyN) >= 0 Then
                        ISTOPB = True
                    Else
                        ISTOPB = False
                    End If
                    jmax = i
                End If
            Next i

            'crack width
            Dim wk As Double
            Dim ansB As Boolean
            ' The slab passed is always WSEC.Diaphragm(0), whatever row jmax points to, so only
            ' FIS and the face vary with the governing row.
            wk = CrackWidth(CC, WSEC.Diaphragm(0), ISColumnB, ISTOPB, FISMAX, MyI, DurationIsLongB, echo, ansB, DS)

            MyW.Crack_Checked(MyN) = True
            MyW.Crack_IsTop(MyN) = ISTOPB
            MyW.Crack_Good(MyN) = ansB
            MyW.Crack_Width(MyN) = wk
        End Sub

        ''' <summary>
        ''' Fills S with one row per stage (plus a header row when requested) and seven columns:
        ''' name, checked, adequate, FIS, width, limit and reinforcement side. With
        ''' OptionIncludeWallElementsB set, the wall's elements can raise the reported maximums and
        ''' turn the verdict to failing.
        ''' </summary>
        Public Sub GenerateSummaryTable_CrackWidths(ByRef MyW As MODMain.Wall, ByRef DS As MOD_DesignSections.DesignSection, ByRef S(,) As String, ByRef IncludeHeadersB As Boolean, ByRef Windex As Integer, ByRef OptionIncludeWallElementsB As Boolean)
            '******************************************************
            ' notes
            '   The table displays maximums from individual wall elements if they
            '   have been defined.  Otherwise only 1 segment is defined for the wall
            '   and values are obtained off of the wall level.
            '******************************************************
            Dim i, j, DIMX, tindex, HOFF As Integer
            Dim MAXFIS, MAXW As Double
            Dim ISTOPstr, GOODstr, goodstr2 As String
            Dim IsGoodB As Boolean = False
            ' The row count follows Crack_Checked's upper bound, so DS.Stages must have at least
            ' that many entries.
            DIMX = MyW.Crack_Checked.GetUpperBound(0)
            ' HOFF keeps its Integer default of 0 without headers, so data rows then start at row
            ' 0.
            If IncludeHeadersB = True Then HOFF = 1
            ' ReDim discards whatever S held; the ByRef parameter hands the new array back to the
            ' caller.
            ReDim S(6, DIMX + HOFF)

            Dim DataB As Boolean = False


            If IncludeHeadersB = True Then
                S(0, 0) = "Stage"
                S(1, 0) = "Checked"
                S(2, 0) = "Adequate"
                S(3, 0) = "max FIS"
                S(4, 0) = "Calc. Crack Width (mm)"
                S(5, 0) = "Max. permitted (mm)"
                S(6, 0) = "Reinforcement side"
            End If

            Dim DataB2 As Boolean
            For j = 0 To DIMX
                DataB = False
                DataB2 = False
                tindex = j + HOFF
                S(0, tindex) = DS.Stages(j).Name
                ' A stage where the wall is inactive fills every data column with N/A and is
                ' excluded from the element pass.
                If DS.Stages(j).WallIsActive = False Then
                    'not active this stage
                    tindex = j + HOFF
                    S(1, tindex) = "N/A"
                    S(2, tindex) = "N/A"
                    S(3, tindex) = "N/A"
                    S(4, tindex) = "N/A"
                    S(5, tindex) = "N/A"
                    S(6, tindex) = "N/A"
                Else
                    'extract data from wall level
                    If MyW.Crack_Checked(j) = False Then
                        S(1, tindex) = "N/A"
                        S(2, tindex) = "N/A"
                        S(3, tindex) = "N/A"
                        S(4, tindex) = "N/A"
                        S(5, tindex) = "N/A"
                        S(6, tindex) = "N/A"
                    Else
                        ' LangNumber 1 selects the Italian labels, and every other value selects
                        ' the English ones.
                        If LangNumber = 1 Then S(1, tindex) = "Si" Else S(1, tindex) = "Yes"
                        If LangNumber = 1 Then
                            If MyW.Crack_Good(j) = True Then S(2, tindex) = "Verifica soddisfatta" Else S(2, tindex) = "VERIFICA NON SODDISFATTA"
                        Else
                            If MyW.Crack_Good(j) = True Then S(2, tindex) = "Good" Else S(2, tindex) = "NOT GOOD"
                        End If
                        ' Option Strict Off lets the rounded Doubles be stored implicitly as
                        ' strings in the String grid.
                        S(3, tindex) = Math.Round(MyW.FISmaxST(j), 3)
                        S(4, tindex) = Math.Round(MyW.Crack_Width(j), 3)
                        ' The limit shown follows the stage's UseLongTermConditions setting.
                        If DS.Stages(j).UseLongTermConditions = False Then
                            S(5, tindex) = DS.Crack_AllowWidth_ShortTerm
                        Else
                            S(5, tindex) = DS.Crack_AllowWidth_LongTerm
                        End If
                        If LangNumber = 1 Then
                            If MyW.Crack_IsTop(j) = True Then S(6, tindex) = "Sx" Else S(6, tindex) = "Dx"
                        Else
                            If MyW.Crack_IsTop(j) = True Then S(6, tindex) = "Left side R" Else S(6, tindex) = "Right side R"
                        End If
                        DataB = True
                    End If


                    ' The element pass runs even when the wall itself was not checked; DataB
                    ' decides whether wall values seed the maximums.
                    If OptionIncludeWallElementsB = True Then
                        Try
                            'cycle through individual wall elements
                            MAXW = -1
                            MAXFIS = -1
                            goodstr2 = True
                            ' Seeding with the wall-level result means element data can only raise
                            ' the reported width and FIS, never lower them.
                            If DataB = True Then
                                'use segment data
                                MAXW = MyW.Crack_Width(j) 'table level
                                MAXFIS = MyW.FISmaxST(j)
                                goodstr2 = MyW.Crack_Good(j)
                            End If
                            ' The side starts as the wall-level text already in column 6.
                            ISTOPstr = S(6, tindex)
                            For i = 0 To DS.WallElements.GetUpperBound(0)
                                ' Elements belonging to other walls jump to the label just before
                                ' Next, so only this wall's elements are considered.
                                If DS.WallElements(i).WallIndex <> Windex Then GoTo skipnext
                                ' VB's And evaluates both operands; an element counts only when it
                                ' is active and has service stresses for this stage.
                                If DS.WallElements(i).IsActive(j) And DS.WallElements(i).ServiceStressesExistB(j) = True Then
                                    ' Only a strictly wider element replaces the width and the
                                    ' reported side; FIS is kept as a running maximum separately.
                                    If DS.WallElements(i).Crack_Width(j) > MAXW Then
                                        MAXW = DS.WallElements(i).Crack_Width(j)
                                        MAXFIS = Math.Max(MAXFIS, DS.WallElements(i).FISmaxST(j))
                                        If LangNumber = 1 Then
                                            If DS.WallElements(i).Crack_IsTop(j) = True Then ISTOPstr = "Sx" Else ISTOPstr = "Dx"
                                        Else
                                            If DS.WallElements(i).Crack_IsTop(j) = True Then ISTOPstr = "Left side R" Else ISTOPstr = "Right side R"
                                        End If

                                        DataB2 = True
                                    End If
                                    ' Any failing element marks the stage as failing and raises
                                    ' the maximums even if it is not the widest one.
                                    If DS.WallElements(i).Crack_Good(j) = 0 Then
                                        goodstr2 = False
                                        MAXW = Math.Max(MAXW, DS.WallElements(i).Crack_Width(j))
                                        MAXFIS = Math.Max(MAXFIS, DS.WallElements(i).FISmaxST(j))
                                        DataB2 = True
                                    End If
                                End If

skipnext:
                            Next
                            ' Columns are overwritten only when at least one element contributed;
                            ' the limit in column 5 is never changed by the element pass.
                            If DataB2 = True Then
                                If LangNumber = 1 Then S(1, tindex) = "Si" Else S(1, tindex) = "Yes"
                                If goodstr2 = False Then
                                    If LangNumber = 1 Then
                                        GOODstr = "VERIFICA NON SODDISFATTA"
                                    Else
                                        GOODstr = "NOT GOOD"
                                    End If
                                Else
                                    If LangNumber = 1 Then GOODstr = "Verifica soddisfatta" Else GOODstr = "Good"
                                End If
                                S(2, tindex) = GOODstr
                                S(3, tindex) = Math.Round(MAXFIS, 3)
                                S(4, tindex) = Math.Round(MAXW, 3)
                                ' ISTOPstr starts from the wall-level side and is replaced in the widest-element branch above.
                                S(6, tindex) = ISTOPstr

                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Picks the governing load from BC, takes the tension face from the matching load moment
        ''' and checks the slab MyW with the explicit-limit overload. Because Concrete_Check is a
        ''' Structure, BCbase must be ByRef for the stored results to reach the caller.
        ''' </summary>
        Public Sub ExamineCrackWidthsSlab(ByRef MyW As MOD_Slabs.Slab, ByRef MyL As MOD_Loads.BeamLoad(), ByRef BCbase As Concrete_Check, ByRef BC As Concrete_Check(), _
                    ByRef CC As ConcreteCode, _
                    ByRef IsCircularB As Boolean, _
                    ByRef echo As String, _
                    ByRef MyI As MODprojectInfo.ProjectInformation, _
                    ByRef DurationIsLongB As Boolean, _
                    ByRef Crack_AllowWidth_LongTerm As Double, _
                    ByRef Crack_AllowWidth_ShortTerm As Double)
            '*************************************************************
            'Purpose:
            '   Examine max crack width
            'Calls: CrackWidth
            '*************************************************************
            Dim ISTOPB As Boolean = False
            'find max FIS
            Dim ii, K, jmax As Integer
            Dim FISMAX As Double = 0
            ' BC(ii) and MyL(ii) are read in step, so MyL needs at least as many entries as BC.
            For ii = 0 To BC.GetUpperBound(0)
                If BC(ii).FIS > FISMAX Then
                    FISMAX = BC(ii).FIS
                    ' A non-negative Mx for the governing load selects the top face; ties in FIS
                    ' keep the earliest load.
                    If MyL(ii).Mx >= 0 Then
                        ISTOPB = True
                    Else
                        ISTOPB = False
                    End If
                    jmax = ii
                End If
            Next
            'crack width
            Dim wk As Double
            Dim ansB As Boolean
            ' With FIS at most zero for every load, the check still runs with a zero stress and
            ' the bottom face.
            wk = CrackWidth(CC, MyW, IsCircularB, ISTOPB, FISMAX, _
                MyI, DurationIsLongB, echo, ansB, Crack_AllowWidth_LongTerm, Crack_AllowWidth_ShortTerm)

            BCbase.Crack_Checked = True
            BCbase.Crack_IsTop = ISTOPB
            BCbase.Crack_Good = ansB
            BCbase.Crack_Width = wk
        End Sub
    End Class

End Module
