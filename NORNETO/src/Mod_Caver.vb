' Builds the plain-text input script for a reinforced-concrete cross-section analysis from slab
' and wall data. WallUsesRConcrete decides whether a wall counts as reinforced, and it also yields
' the shear steel per unit length and the rectangular-or-circular flag. Those results feed one of
' the GenerateSectionFromSlabSI overloads. Each overload converts project units to the script's
' units, then writes the header, a material line from GenMaterial, a section block from
' SectionReinfFromSlab and its formatting helpers, optional shear reinforcement and a closing
' line. The overloads differ only in which header and trailer lines they write, so several
' sections can be joined into one script. GenerateCode writes the design-check line.
Imports NORNETO.ModMain
Partial Module MOD_Caver
    ''' <summary>
    ''' Module-level, so one value is shared by every caller of this module.
    ''' </summary>
    Public CaverTempFilesDirectory As String
    ''' <summary>
    ''' Module-level switch shared by all callers, True unless something assigns it.
    ''' </summary>
    Public UseCaverEXE As Boolean = True
    Partial Public Class CaverConcrete
        ''' <summary>
        ''' Stand-alone version: it always writes the full header, material, section and closing
        ''' line, so its output is a complete script for exactly one section.
        ''' </summary>
        Public Function GenerateSectionFromSlabSI(ByRef SectionName As String, ByRef SL As Slab, ByRef IsRectB As Boolean, ByRef Esteel As Double, ByRef Econc As Double, ByRef MyI As ProjectInformation, ByRef CC As ConcreteCode, ByRef IncludeShearR As Boolean, ByRef Ashear As Double) As String
            Dim I, J As Integer
            Dim CInter, Temp As String
            Dim Cconv As UnitConversion
            Dim xMyAshear As Double
            'PROVA CIRCULAR SLAB WITH MESING DEFAULT
            xMyAshear = Ashear
            ' H0 is the depth written after the shear area for circular sections. For the circular
            ' case it is D minus the first top cover, floored at 0.001 so it stays positive; for
            ' example, D=60 and Ctop(0)=5 give 55. The rectangular branch runs only when both top
            ' and bottom layer arrays have at least one entry, because it indexes element 0 of
            ' each.
            Dim H0 As Double = 0.0
            If IsRectB = False Then
                H0 = Math.Max(SL.D - SL.Ctop(0), 0.001)
            ElseIf SL.NRtop.GetUpperBound(0) >= 0 AndAlso SL.NRbot.GetUpperBound(0) >= 0 Then
                H0 = Math.Min(SL.D - SL.Ctop(0), SL.D - SL.Cbot(0))
            End If
            Temp = "*------------------------------" & vbCrLf
            Temp = Temp & "* open cross section database, ALL UNITS IN MPa, cm for dimensions, mm for bars" & vbCrLf
            Temp = Temp & "archivio sezioni" & vbCrLf & vbCrLf
            Temp = Temp & "*reset previous data" & vbCrLf
            Temp = Temp & "nuovo" + vbCrLf + vbCrLf
            ' Defaults describe SI input: stresses and lengths pass through unchanged, and bar
            ' diameters are multiplied by 10, so a diameter stored as 1.6 is written as 16.
            Dim FFc As Double = 1.0
            Dim DD As Double = 1.0
            Dim ddRebarbar As Double = 10
            ' For other unit systems one convertor supplies every factor. The enum value minus 1
            ' indexes UnitConvert, so this relies on UnitSystemType values starting at 1. The
            ' shear area is per unit length, so it is scaled by the area factor over the length
            ' factor.
            If MyI.UnitSystem <> UnitSystemType.SI Then
                Cconv = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(UnitSystemType.SI - 1))
                FFc = Cconv.fc
                DD = Cconv.D
                ddRebarbar = ddRebarbar * Cconv.D
                xMyAshear = xMyAshear * (Cconv.A / Cconv.L)
                H0 = H0 * DD
            End If

            Dim rbk, rak, om, fc, fy, ess As Double
            Dim rbkIN, rakIN, omIN, fcIN, fyIN, essIN As Double
            ' Worked number: Fc=30 with CC.Mcubic=0.83 gives 36.145, rounded to 3 decimals. rbk is
            ' not passed to ReturnDesignFyFc below, so the material line takes its rbk only from
            ' this division.
            rbk = Math.Round(SL.Fc * FFc / CC.Mcubic, 3)
            fcIN = Math.Round(SL.Fc * FFc, 3)
            rak = Math.Round(SL.Fy * FFc, 3)
            Try
                ' Modular ratio, for example 200000/30000 = 6.667; any exception falls back to 10.
                om = Math.Round((Esteel / Econc), 3)
            Catch ex As Exception
                om = 10.0
            End Try
            fc = Math.Round(SL.Fc * FFc, 3)
            fy = Math.Round(SL.Fy * FFc, 3)
            ' The steel modulus is converted with the stress factor, the same one used for Fc and
            ' Fy.
            ess = Math.Round(Esteel * FFc, 3)

            ' Runs after the strengths are computed and before GenMaterial formats them, so any
            ' change it makes to its arguments happens before the material line is written.
            CC.ReturnDesignFyFc(fcIN, rbkIN, rak, rakIN, True, ConcreteType.Slab)
            Temp = Temp & GenMaterial(rbk, rak, om, fc, fy, ess, True) & vbCrLf

            CInter = ""

            Temp = Temp & "sezione " + SectionName + vbCrLf + vbCrLf
            ' DD converts section dimensions and ddRebarbar converts bar diameters; they stay
            ' separate because the script expects cm for geometry and mm for bars.
            CInter = SectionReinfFromSlab(SL, IsRectB, DD, ddRebarbar)
            Temp = Temp & CInter & vbCrLf

            'ADD THE HORIZONTAL REINFORCEMENT
            If IncludeShearR = True Then
                Temp = Temp & vbCrLf
                Temp = Temp & "* Shear Reinforcement" & vbCrLf
                ' A circular section with a NaN shear area gets a tiny positive value and a note
                ' in the script. A rectangular section with NaN falls through to the next line and
                ' gets 0.
                If Double.IsNaN(xMyAshear) And IsRectB = False Then
                    Temp = Temp & "* CIRCULAR SHEAR REINFORCEMENT IS NOT DEFINED BUT IT IS REQUIRED, MyAshear Replaced with very small number" & vbCrLf
                    xMyAshear = 0.0000001
                End If
                If Double.IsNaN(xMyAshear) Then xMyAshear = 0.0
                ' Only circular sections write the depth H0 after the area. Rectangular sections
                ' write the area alone, rounded to 5 decimals.
                If IsRectB = False Then
                    Temp = Temp & "pstaff " & Math.Round(xMyAshear, 5) & " " & H0
                Else
                    Temp = Temp & "pstaff " & Math.Round(xMyAshear, 5)
                End If
                Temp = Temp & vbCrLf & vbCrLf
            End If
            Temp = Temp & "* end data set cross section" & vbCrLf
            Temp = Temp & "fine" & vbCrLf
            GenerateSectionFromSlabSI = Temp

        End Function
        ''' <summary>
        ''' Batch version: iSLB is the index of this section and nSLB the last index. Only iSLB=0
        ''' writes the database open, reset and material lines, and only iSLB=nSLB writes the
        ''' closing line. For example, sections 0, 1 and 2 with nSLB=2 concatenate into one script
        ''' with one header and one closing line. The separator and comment lines are still written
        ''' for every section.
        ''' </summary>
        Public Function GenerateSectionFromSlabSI(ByRef SectionName As String, ByRef SL As Slab, ByRef IsRectB As Boolean, ByRef Esteel As Double, ByRef Econc As Double, ByRef MyI As ProjectInformation, ByRef CC As ConcreteCode, ByRef IncludeShearR As Boolean, ByRef Ashear As Double, iSLB As Integer, nSLB As Integer) As String
            Dim I, J As Integer
            Dim CInter, Temp As String
            Dim Cconv As UnitConversion
            Dim xMyAshear As Double
            xMyAshear = Ashear
            Dim H0 As Double = 0.0
            ' Unlike the stand-alone version, H0 here is computed only for circular sections and
            ' stays 0 otherwise.
            If IsRectB = False Then
                H0 = Math.Max(SL.D - SL.Ctop(0), 0.001)
            End If
            Temp = "*------------------------------" & vbCrLf
            Temp = Temp & "* open cross section database, ALL UNITS IN MPa, cm for dimensions, mm for bars" & vbCrLf
            If iSLB = 0 Then Temp = Temp & "archivio sezioni" & vbCrLf & vbCrLf
            Temp = Temp & "*reset previous data" & vbCrLf
            If iSLB = 0 Then Temp = Temp & "nuovo" + vbCrLf + vbCrLf
            Dim FFc As Double = 1.0
            Dim DD As Double = 1.0
            Dim ddRebarbar As Double = 10
            If MyI.UnitSystem <> UnitSystemType.SI Then
                Cconv = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(UnitSystemType.SI - 1))
                FFc = Cconv.fc
                DD = Cconv.D
                ddRebarbar = ddRebarbar * Cconv.D
                xMyAshear = xMyAshear * (Cconv.A / Cconv.L)
                H0 = H0 * DD
            End If
            Dim rbk, rak, om, fc, fy, ess As Double
            Dim rbkIN, rakIN, omIN, fcIN, fyIN, essIN As Double
            rbk = Math.Round(SL.Fc * FFc / CC.Mcubic, 3)
            fcIN = Math.Round(SL.Fc * FFc, 3)
            rak = Math.Round(SL.Fy * FFc, 3)
            Try
                om = Math.Round((Esteel / Econc), 3)
            Catch ex As Exception
                om = 10.0
            End Try
            fc = Math.Round(SL.Fc * FFc, 3)
            fy = Math.Round(SL.Fy * FFc, 3)
            ess = Math.Round(Esteel * FFc, 3)

            CC.ReturnDesignFyFc(fcIN, rbkIN, rak, rakIN, True, ConcreteType.Slab)
            ' Material data is written once per batch, on the first section, so every later
            ' section in the same script shares it.
            If iSLB = 0 Then
                Temp = Temp & GenMaterial(rbk, rak, om, fc, fy, ess, True) & vbCrLf
            End If

            CInter = ""

            Temp = Temp & "sezione " + SectionName + vbCrLf + vbCrLf
            CInter = SectionReinfFromSlab(SL, IsRectB, DD, ddRebarbar)
            Temp = Temp & CInter & vbCrLf

            'ADD THE HORIZONTAL REINFORCEMENT
            If IncludeShearR = True Then
                Temp = Temp & vbCrLf
                Temp = Temp & "* Shear Reinforcement" & vbCrLf
                If Double.IsNaN(xMyAshear) And IsRectB = False Then
                    Temp = Temp & "* CIRCULAR SHEAR REINFORCEMENT IS NOT DEFINED BUT IT IS REQUIRED, MyAshear Replaced with very small number" & vbCrLf
                    xMyAshear = 0.0000001
                End If
                If Double.IsNaN(xMyAshear) Then xMyAshear = 0.0
                If IsRectB = False Then
                    Temp = Temp & "pstaff " & Math.Round(xMyAshear, 5) & " " & H0
                Else
                    Temp = Temp & "pstaff " & Math.Round(xMyAshear, 5)
                End If
                Temp = Temp & vbCrLf & vbCrLf
            End If
            Temp = Temp & "* end data set cross section" & vbCrLf
            ' nSLB must equal the final iSLB passed in, or the script gets no closing line or gets
            ' it too early.
            If iSLB = nSLB Then Temp = Temp & "fine" & vbCrLf
            GenerateSectionFromSlabSI = Temp
        End Function
        ''' <summary>
        ''' Flag-driven version: ResetNuovo controls the header block and IncludeEndFine controls
        ''' the trailer, letting the caller splice sections freely. Unlike the batch version, the
        ''' material line is always written.
        ''' </summary>
        Public Function GenerateSectionFromSlabSI(ByRef SectionName As String, ByRef SL As Slab, ByRef IsRectB As Boolean, ByRef Esteel As Double, ByRef Econc As Double, ByRef MyI As ProjectInformation, ByRef CC As ConcreteCode, ByRef IncludeShearR As Boolean, ByRef Ashear As Double, ResetNuovo As Boolean, ByRef IncludeEndFine As Boolean) As String
            Dim I, J As Integer
            Dim CInter, Temp As String
            Dim Cconv As UnitConversion
            Dim xMyAshear As Double
            xMyAshear = Ashear
            Dim H0 As Double = 0.0
            If IsRectB = False Then
                H0 = Math.Max(SL.D - SL.Ctop(0), 0.001)
            End If
            ' When ResetNuovo is False, Temp is still unassigned here. VB string concatenation
            ' treats Nothing as empty, so the output then starts with the material block.
            If ResetNuovo = True Then
                Temp = "*------------------------------" & vbCrLf
                Temp = Temp & "* open cross section database, ALL UNITS IN MPa, cm for dimensions, mm for bars" & vbCrLf
                Temp = Temp & "archivio sezioni" & vbCrLf & vbCrLf
                Temp = Temp & "*reset previous data" & vbCrLf
                Temp = Temp & "nuovo" + vbCrLf + vbCrLf
            End If
            Dim FFc As Double = 1.0
            Dim DD As Double = 1.0
            Dim ddRebarbar As Double = 10
            If MyI.UnitSystem <> UnitSystemType.SI Then
                Cconv = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(UnitSystemType.SI - 1))
                FFc = Cconv.fc
                DD = Cconv.D
                ddRebarbar = ddRebarbar * Cconv.D
                xMyAshear = xMyAshear * (Cconv.A / Cconv.L)
                H0 = H0 * DD
            End If
            Dim rbk, rak, om, fc, fy, ess As Double
            Dim rbkIN, rakIN, omIN, fcIN, fyIN, essIN As Double
            rbk = Math.Round(SL.Fc * FFc / CC.Mcubic, 3)
            fcIN = Math.Round(SL.Fc * FFc, 3)
            rak = Math.Round(SL.Fy * FFc, 3)
            Try
                om = Math.Round((Esteel / Econc), 3)
            Catch ex As Exception
                om = 10.0
            End Try
            fc = Math.Round(SL.Fc * FFc, 3)
            fy = Math.Round(SL.Fy * FFc, 3)
            ess = Math.Round(Esteel * FFc, 3)

            CC.ReturnDesignFyFc(fcIN, rbkIN, rak, rakIN, True, ConcreteType.Slab)
            Temp = Temp & GenMaterial(rbk, rak, om, fc, fy, ess, True) & vbCrLf

            CInter = ""

            Temp = Temp & "sezione " + SectionName + vbCrLf + vbCrLf
            CInter = SectionReinfFromSlab(SL, IsRectB, DD, ddRebarbar)
            Temp = Temp & CInter & vbCrLf

            'ADD THE HORIZONTAL REINFORCEMENT
            If IncludeShearR = True Then
                Temp = Temp & vbCrLf
                Temp = Temp & "* Shear Reinforcement" & vbCrLf
                If Double.IsNaN(xMyAshear) And IsRectB = False Then
                    Temp = Temp & "* CIRCULAR SHEAR REINFORCEMENT IS NOT DEFINED BUT IT IS REQUIRED, MyAshear Replaced with very small number" & vbCrLf
                    xMyAshear = 0.0000001
                End If
                If Double.IsNaN(xMyAshear) Then xMyAshear = 0.0
                If IsRectB = False Then
                    ' Unlike the other two overloads, the shear area is written without rounding,
                    ' so the tiny NaN substitute appears in exponent form, such as 1E-07.
                    Temp = Temp & "pstaff " & xMyAshear & " " & H0
                Else
                    Temp = Temp & "pstaff " & xMyAshear
                End If
                Temp = Temp & vbCrLf & vbCrLf
            End If
            ' The separator comment and the closing line are written together, only when
            ' IncludeEndFine is True.
            If IncludeEndFine = True Then
                Temp = Temp & "* end data set cross section" & vbCrLf
                Temp = Temp & "fine" & vbCrLf
            End If
            GenerateSectionFromSlabSI = Temp
        End Function
        ''' <summary>
        ''' Writes one material line with six space-separated values in a fixed order. When the
        ''' description flag is set, explanatory comment lines come first. Values use Double's
        ''' default string form, so the rounding done by the callers decides how many digits appear.
        ''' </summary>
        Public Function GenMaterial(ByRef rbk As Double, ByRef rak As Double, ByRef om As Double, ByRef fc As Double, ByRef fy As Double, ByRef ess As Double, ByRef IncludeDescriptionTextB As Boolean) As String
            Dim Temp As String
            If IncludeDescriptionTextB = True Then
                Temp = "* material data" & vbCrLf
                Temp = Temp & "* materiale= rbk  rak  om  fc  fy  ess" & vbCrLf
                Temp = Temp & "* rbk = rck (MPa)" & vbCrLf
                Temp = Temp & "* rak = fyk (MPa)" & vbCrLf
                Temp = Temp & "* om  = homogeneization coeff between steel and concrete" & vbCrLf
                Temp = Temp & "* fc  = fck (MPa) cylinder strength" & vbCrLf
                Temp = Temp & "* fy  = fyk (MPa) yield strength" & vbCrLf
                Temp = Temp & "* ess = Esteel (MPa)" & vbCrLf + vbCrLf
            End If
            Temp = Temp & "materiale " & rbk & " " & rak & " " & om & " " & fc & " " & fy & " " & ess & vbCrLf
            GenMaterial = Temp
        End Function
        ''' <summary>
        ''' Builds the geometry and longitudinal-bar block for one section. Layer counts come from
        ''' the upper bounds of NRtop and NRbot, and the diameter and cover arrays are sized to
        ''' match, so RTop, Ctop, RBot and Cbot must have at least as many entries. ConvD scales
        ''' covers and overall sizes, and ConvDREB scales bar diameters.
        ''' </summary>
        Public Function SectionReinfFromSlab(ByRef SL As Slab, ByRef IsRect As Boolean, ByRef ConvD As Double, ByVal ConvDREB As Double) As String
            Dim Temp, CInter As String
            Dim B, H, D, Y1B, Y2B, X1B, X2B, My1B, My2B, Mx1B, Mx2B As Double
            Dim NTL, NBL As Integer
            NTL = SL.NRtop.GetUpperBound(0)
            NBL = SL.NRbot.GetUpperBound(0)
            Dim I, J As Integer
            Dim DtopL(NTL), DbotL(NBL), CtopL(NTL), CbotL(NBL) As Double
            ' Diameters keep 4 decimals and covers keep 3; both are computed here once so the
            ' rectangular and circular branches reuse them.
            For I = 0 To NTL
                DtopL(I) = SL.RTop(I).D * ConvDREB
                DtopL(I) = Math.Round(DtopL(I), 4)
                CtopL(I) = SL.Ctop(I) * ConvD
                CtopL(I) = Math.Round(CtopL(I), 3)
            Next I
            For I = 0 To NBL
                DbotL(I) = SL.RBot(I).D * ConvDREB
                DbotL(I) = Math.Round(DbotL(I), 4)
                CbotL(I) = SL.Cbot(I) * ConvD
                CbotL(I) = Math.Round(CbotL(I), 3)
            Next I
            ' Rectangular branch: y runs from 0 at the bottom face to H at the top, and x is
            ' centred on the section. With H=20 and a cover of 3, top bars sit at y=17 and bottom
            ' bars at y=3.
            If IsRect = True Then
                H = Math.Round(SL.D * ConvD, 3)
                B = Math.Round(SL.Bf * ConvD, 3)
                ' The arguments go in as (H, B), but the helper writes B before H.
                CInter = SetSectionPropertiesRECT(H, B)
                Temp = Temp & CInter + vbCrLf
                Temp = Temp & "* TOP BARS " & vbCrLf
                ' Each top layer becomes one straight row of bars spread across the width. Layers
                ' are numbered from 1, and numbers appear only when there is more than one layer.
                For I = 0 To NTL
                    If NTL > 0 Then
                        Temp = Temp & "* Top Layer number: " & I + 1 & vbCrLf
                    End If
                    DetermineX1X2LimitsRectSlab(B, SL.NRtop(I), X1B, X2B)
                    DetermineY1Y2LimitsRectSlab(H, 0.5 * H, Y1B, Y2B, CtopL(I), 1)
                    CInter = GenReinforcementLayer(X1B, Y1B, X2B, Y2B, SL.NRtop(I), DtopL(I))
                    Temp = Temp & CInter & vbCrLf
                Next I

                For I = 0 To NBL
                    Temp = Temp & "* BOTTOM BARS " & vbCrLf
                    If NBL > 0 Then
                        Temp = Temp & "* Bottom layer number: " & I & vbCrLf
                    End If
                    DetermineX1X2LimitsRectSlab(B, SL.NRbot(I), X1B, X2B)
                    DetermineY1Y2LimitsRectSlab(H, 0.5 * H, Y1B, Y2B, CbotL(I), -1)
                    CInter = GenReinforcementLayer(X1B, Y1B, X2B, Y2B, SL.NRbot(I), DbotL(I))
                    Temp = Temp & CInter & vbCrLf
                Next I
            ElseIf NTL >= 0 Then
                Temp = Temp & "* Circular Layer number: " & I & vbCrLf
                D = SL.D * ConvD
                D = Math.Round(D, 3)
                ' Inner diameter 0 gives a solid circle.
                CInter = SetSectionPropertiesCirc(D, 0)
                Temp = Temp & CInter + vbCrLf
                For I = 0 To NTL
                    D = SL.D * ConvD
                    ' Bars sit on a circle inset by the layer's cover from the outer radius; for
                    ' example, D=60 and Ctop=5 give R=25.
                    Dim R As Double = ((0.5 * D) - SL.Ctop(I) * ConvD)
                    D = Math.Round(D, 3)
                    R = Math.Round(R, 3)
                    ' The description flag is True, so every ring is preceded by the format help
                    ' lines.
                    CInter = GenCircReinforcement(R, DtopL(I), SL.NRtop(I), True)
                    Temp = Temp & CInter & vbCrLf
                Next I
            End If
            SectionReinfFromSlab = Temp
        End Function

        Public Function SetSectionPropertiesRECT(ByRef H As Double, ByRef B As Double) As String
            Dim Temp As String
            ' Writes width first, then height, matching the order the callers expect.
            Temp = "rettangoli " & B & " " & H & vbCrLf
            SetSectionPropertiesRECT = Temp
        End Function

        ''' <summary>
        ''' Takes diameters and writes radii rounded to 3 decimals; for example, DOUT=60 and DIN=0
        ''' give 30 and 0.
        ''' </summary>
        Public Function SetSectionPropertiesCirc(ByRef DOUT As Double, ByRef DIN As Double) As String
            Dim Temp As String
            Dim ROUT As Double = Math.Round(DOUT * 0.5, 3)
            Dim RIN As Double = Math.Round(DIN * 0.5, 3)
            Temp = "cerchio " & ROUT & " " & RIN & vbCrLf
            SetSectionPropertiesCirc = Temp
        End Function
        ''' <summary>
        ''' Centres a row of nBars across width B by dividing the width into nBars equal strips and
        ''' placing a bar at the middle of each. With B=100 and 5 bars the spacing is 20, giving
        ''' X1=-40 and X2=40. One bar, zero bars or a negative count leave both ends at 0.
        ''' </summary>
        Public Sub DetermineX1X2LimitsRectSlab(ByRef B As Double, ByRef nBars As Integer, ByRef X1 As Double, ByRef X2 As Double)
            X1 = 0.0
            X2 = 0.0
            If nBars > 1 Then
                Dim Bspacing As Double = B / nBars
                X1 = -0.5 * (B - Bspacing)
                X2 = 0.5 * (B - Bspacing)
            End If
            X1 = Math.Round(X1, 3)
            X2 = Math.Round(X2, 3)
        End Sub
        ''' <summary>
        ''' B is the section height here. The bar row starts at half-height, is reduced by the
        ''' cover, is mirrored by SIDE (1 for top, -1 for bottom) and is shifted by BoffSet. With
        ''' BoffSet at half-height, y is measured from the bottom face. Y1 and Y2 are always equal,
        ''' giving a horizontal row.
        ''' </summary>
        Public Sub DetermineY1Y2LimitsRectSlab(ByRef B As Double, ByRef BoffSet As Double, ByRef Y1 As Double, ByRef Y2 As Double, ByRef Cclear As Double, ByRef SIDE As Integer)
            'TOP BARS
            Y1 = (B * 0.5)
            Y2 = (B * 0.5)
            'apply the clear cover (assuming B is centroid of the steel profile
            Y1 = Y1 - Cclear
            Y2 = Y2 - Cclear
            'apply SIDE 1 for top, -1 for bottom
            Y1 = Y1 * SIDE
            Y2 = Y2 * SIDE
            'apply the offset wrt to centroid
            Y1 = BoffSet + Y1
            Y2 = BoffSet + Y2
            'round to tree decimals
            Y1 = Math.Round(Y1, 3)
            Y2 = Math.Round(Y2, 3)
        End Sub
        ''' <summary>
        ''' Writes one straight bar row: both end points, then the bar count and diameter,
        ''' space-separated in that order.
        ''' </summary>
        Public Function GenReinforcementLayer(ByRef X1 As Double, ByRef y1 As Double, ByRef X2 As Double, ByRef Y2 As Double, ByRef Nbars As Integer, ByRef DIAM As Double) As String
            Dim Temp As String
            Temp = "strato " & X1 & " " & y1 & " " & X2 & " " & Y2 & " " & Nbars & " " & DIAM & vbCrLf
            GenReinforcementLayer = Temp
        End Function
        ''' <summary>
        ''' Full ring form: only the radius is rounded. The angles and centre follow in the order
        ''' given by the help text, and an unassigned Temp concatenates as empty when no description
        ''' is requested.
        ''' </summary>
        Public Function GenCircReinforcement(ByRef rI As Double, ByRef DBAR As Double, ByRef nBAR As Integer, IncludeDescriptionB As Boolean, Xc As Double, ByRef Yc As Double, ByRef alpha1 As Double, ByRef alpha2 As Double) As String
            Dim Temp As String
            If IncludeDescriptionB = True Then
                Temp = Temp & "* long reinf data , arco = reinf along an arc" & vbCrLf
                Temp = Temp & "*ARCO r nbarre phi [alfa1 [alfa2 [xc [yc] ] ] ]" & vbCrLf
                Temp = Temp & "*r =              radius   (cm)" & vbCrLf
                Temp = Temp & "*nbarre          numb. of bars" & vbCrLf
                Temp = Temp & "* phi             diameter of bar (mm)" & vbCrLf
                Temp = Temp & "*alfa1           angle from orizontal axe (X) of the first bar   - default = 0   (degree)" & vbCrLf
                Temp = Temp & "*alfa2               last                  = alfa1+360  (degree)" & vbCrLf
                Temp = Temp & "*xc,yc           coordinate of the centre of the arc - default 0,0   (cm)" & vbCrLf
            End If

            Temp = Temp & "arco " & Math.Round(rI, 3) & " " & nBAR & " " & DBAR & " " & alpha1 & " " & alpha2 & " " & Xc & " " & Yc & vbCrLf
            GenCircReinforcement = Temp
        End Function
        ''' <summary>
        ''' Short ring form: only radius, count and diameter are written. The angle and centre
        ''' fields are left out, and the help text lists them as optional with defaults.
        ''' </summary>
        Public Function GenCircReinforcement(ByRef rI As Double, ByRef DBAR As Double, ByRef nBAR As Integer, IncludeDescriptionB As Boolean) As String
            Dim Temp As String
            If IncludeDescriptionB = True Then
                Temp = Temp & "* long reinf data , arco = reinf along an arc" & vbCrLf
                Temp = Temp & "*ARCO r nbarre phi [alfa1 [alfa2 [xc [yc] ] ] ]" & vbCrLf
                Temp = Temp & "*r =              radius   (cm)" & vbCrLf
                Temp = Temp & "*nbarre          numb. of bars" & vbCrLf
                Temp = Temp & "* phi             diameter of bar (mm)" & vbCrLf
                Temp = Temp & "*alfa1           angle from orizontal axe (X) of the first bar   - default = 0   (degree)" & vbCrLf
                Temp = Temp & "*alfa2               last                  = alfa1+360  (degree)" & vbCrLf
                Temp = Temp & "*xc,yc           coordinate of the centre of the arc - default 0,0   (cm)" & vbCrLf
            End If
            Temp = Temp & "arco " & rI & " " & nBAR & " " & DBAR & vbCrLf
            GenCircReinforcement = Temp
        End Function
        ''' <summary>
        ''' Decides whether a wall is analysed as reinforced, using only the first diaphragm, and
        ''' returns the shear area per unit length through Ashear and the shape flag through IsRect.
        ''' IsRect mirrors IsSolid. It is False only for SW, SWPL and SWC walls that use
        ''' reinforcement and are not plain concrete. SWCT, SCP and any unlisted type return False
        ''' with IsRect True.
        ''' </summary>
        Public Function WallUsesRConcrete(ByRef MyW As Wall, ByRef IsRect As Boolean, ByRef Ashear As Double, ByRef MyI As ProjectInformation) As Boolean
            Dim UsesR As Boolean = False
            Dim IsSolid As Boolean = True
            'set value to zero for reinforce
            Ashear = 0.0
            Select Case MyW.WallType
                Case WallTypeOptions.SW 'rettangoli
                    If MyW.UseReinforcement = True And MyW.UsePlainConcrete = False Then
                        UsesR = True
                        IsSolid = False
                        Try
                            ' Two legs of vertical steel over their spacing. For example,
                            ' Ast=0.31, Sv=20 and ConvDX=1 give 0.031. Any exception, such as a
                            ' missing diaphragm, leaves 0.
                            Ashear = (MyW.Diaphragm(0).Rv.Ast * 2) / (MyW.Diaphragm(0).Sv * MyI.ConvDX)
                        Catch ex As Exception
                            Ashear = 0.0
                        End Try
                    End If
                Case WallTypeOptions.SWCT 'L sections
                    UsesR = False
                Case WallTypeOptions.SWPL 'rettangoli
                    If MyW.UseReinforcement = True And MyW.UsePlainConcrete = False Then
                        UsesR = True
                        IsSolid = False
                        Try
                            Ashear = (MyW.Diaphragm(0).Rv.Ast * 2) / (MyW.Diaphragm(0).Sv * MyI.ConvDX)
                        Catch ex As Exception
                            Ashear = 0.0
                        End Try
                    End If
                Case WallTypeOptions.SWC 'rettangoli
                    If MyW.UseReinforcement = True And MyW.UsePlainConcrete = False Then
                        UsesR = True
                        IsSolid = False
                        Try
                            Ashear = (MyW.Diaphragm(0).Rv.Ast * 2) / (MyW.Diaphragm(0).Sv * MyI.ConvDX)
                        Catch ex As Exception
                            Ashear = 0.0
                        End Try
                    End If
                Case WallTypeOptions.TP 'crociforme
                    ' This type is always treated as reinforced and solid, whatever the wall's
                    ' reinforcement flags.
                    UsesR = True
                    IsSolid = True
                    Try
                        ' Bars per width are Bf/Sh, times the bar area, divided by the spacing.
                        ' For example, Bf=100, Sh=25, Ast=0.2, Sv=20 and ConvDX=1 give 4*0.2/20 =
                        ' 0.04.
                        Ashear = (((MyW.Diaphragm(0).Bf / (MyW.Diaphragm(0).Sh)) * (MyW.Diaphragm(0).Rv.Ast)) / (MyW.Diaphragm(0).Sv * MyI.ConvDX))
                    Catch ex As Exception
                        Ashear = 0.0
                    End Try

                Case WallTypeOptions.SCP 'crociforme
                    UsesR = False
            End Select
            IsRect = IsSolid
            WallUsesRConcrete = UsesR
        End Function
        ''' <summary>
        ''' Same rules as the single-diaphragm version, but the diaphragm is chosen by iSLB, so iSLB
        ''' must index into MyW.Diaphragm. An index out of range is caught and yields Ashear 0,
        ''' while UsesR and IsRect still follow the wall type.
        ''' </summary>
        Public Function WallUsesRConcrete(ByRef MyW As Wall, ByRef IsRect As Boolean, ByRef Ashear As Double, ByRef MyI As ProjectInformation, ByRef iSLB As Integer) As Boolean
            Dim UsesR As Boolean = False
            Dim IsSolid As Boolean = True
            'set value to zero for reinforce
            Ashear = 0.0
            Select Case MyW.WallType
                Case WallTypeOptions.SW 'rettangoli
                    If MyW.UseReinforcement = True And MyW.UsePlainConcrete = False Then
                        UsesR = True
                        IsSolid = False
                        Try
                            Ashear = (MyW.Diaphragm(iSLB).Rv.Ast * 2) / (MyW.Diaphragm(iSLB).Sv * MyI.ConvDX)
                        Catch ex As Exception
                            Ashear = 0.0
                        End Try
                    End If
                Case WallTypeOptions.SWCT 'L sections
                    UsesR = False
                Case WallTypeOptions.SWPL 'rettangoli
                    If MyW.UseReinforcement = True And MyW.UsePlainConcrete = False Then
                        UsesR = True
                        IsSolid = False
                        Try
                            Ashear = (MyW.Diaphragm(iSLB).Rv.Ast * 2) / (MyW.Diaphragm(iSLB).Sv * MyI.ConvDX)
                        Catch ex As Exception
                            Ashear = 0.0
                        End Try
                    End If
                Case WallTypeOptions.SWC 'rettangoli
                    If MyW.UseReinforcement = True And MyW.UsePlainConcrete = False Then
                        UsesR = True
                        IsSolid = False
                        Try
                            Ashear = (MyW.Diaphragm(iSLB).Rv.Ast * 2) / (MyW.Diaphragm(iSLB).Sv * MyI.ConvDX)
                        Catch ex As Exception
                            Ashear = 0.0
                        End Try
                    End If
                Case WallTypeOptions.TP 'crociforme
                    UsesR = True
                    IsSolid = True
                    Try
                        Ashear = (((MyW.Diaphragm(iSLB).Bf / (MyW.Diaphragm(iSLB).Sh)) * (MyW.Diaphragm(iSLB).Rv.Ast)) / (MyW.Diaphragm(iSLB).Sv * MyI.ConvDX))
                    Catch ex As Exception
                        Ashear = 0.0
                    End Try

                Case WallTypeOptions.SCP 'crociforme
                    UsesR = False
            End Select
            IsRect = IsSolid
            WallUsesRConcrete = UsesR
        End Function
        Public Function GenerateCode(ByRef CC As ConcreteCode) As String
            Dim Cinter As String
            ' Writes the design-check command, using the code designation held by the concrete
            ' code object and a fixed trailing option.
            Cinter = "verifiche " & CC.CaverDes & " NOTR" + vbCrLf
            GenerateCode = Cinter
        End Function
    End Class
End Module
