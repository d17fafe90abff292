' Supports soil-nail design and reporting: it picks the stage with the largest mobilized nail
' force, plots force envelopes along a nail, builds a standard set of head plates, converts and
' serializes plate data, and computes head-plate punching and bending capacities. The EC7 punching
' branch chains Calculate_Slab_VRD1 through Return_T_RD, Return_Slab_Pl, Return_K and
' Calculate_VRD1, and each step appends lines to a shared report string passed by reference. For a
' facing, GenerateFromLine builds the nail line, then GenerateDrawingLine and
' GenerateReinforcementLines offset it using the global Slabs entry at SlabIndex. The stage arrays
' must be sized by ResetStages, which the constructor calls, before GenerateFromLine fills them.
Option Strict Off
Option Explicit On

Partial Module MOD_SlopeStabl

    Partial Public Class SoilNail

        ''' <summary>
        ''' Scans every row of MOB_Factor for column MyN and keeps the row whose FXmobilized is
        ''' strictly larger than any earlier one, so ties keep the first row. Because f starts at 0,
        ''' only positive forces qualify. The winning row goes back through iMOB and its MOB_Factor
        ''' is returned. With no positive force, or an error before any match, iMOB stays -1 and the
        ''' result is 0.
        ''' </summary>
        Public Function DetermineCriticalMobFactor(ByRef MyN As Integer, ByRef iMOB As Integer) As Double
            Dim f As Double
            Dim MF As Double
            Dim i As Integer

            On Error GoTo eh
            ' The -1 sentinel is what the eh label tests to force a zero result when nothing was
            ' picked.
            iMOB = -1
            For i = 0 To Me.MOB_Factor.GetUpperBound(0)
                If Me.FXmobilized(i, MyN) > f Then
                    f = Me.FXmobilized(i, MyN)
                    iMOB = i
                    MF = Me.MOB_Factor(i, MyN)
                End If
            Next
eh:
            If iMOB < 0 Then MF = 0.0#
            DetermineCriticalMobFactor = MF
        End Function

        ''' <summary>
        ''' Builds four curves that share one x array, the distance of each node from the nail head.
        ''' On them it plots shear, cumulative geotechnical resistance, and ultimate and mobilized
        ''' distributed force for stage column MyN. Any exception ends the routine without being
        ''' reported, so curves already added stay on the picker.
        ''' </summary>
        Public Sub GenerateEnvelopeGraphs(ByRef gr As correlationControl.CorrelationValuePicker, ByRef MyN As Integer, ByRef OptResetTitle As Boolean)
            Try
                Dim i As Integer
                Dim GRSH As correlationControl.GraphCurve
                Dim GRi As correlationControl.GraphCurve

                Dim GRj As correlationControl.GraphCurve
                Dim GRk As correlationControl.GraphCurve

                ' The node count comes from SFu's first dimension, so Xi, Zi, T, SFdistribute and
                ' SFdistributeMOB must have at least as many rows.
                Dim ns As Integer = Me.SFu.GetUpperBound(0)
                Dim di(ns), si(ns), ti(ns), ui(ns), mi(ns) As Double

                For i = 0 To ns
                    ' This is the straight-line distance in the X–Z plane; for example, a head at
                    ' (0,0) and a node at (3,4) give 5.
                    di(i) = Math.Sqrt((Me.X - Me.Xi(i)) ^ 2 + (Me.Z - Me.Zi(i)) ^ 2)
                    si(i) = Me.T(i, MyN)
                    ti(i) = Me.SFu(i, MyN)
                    ui(i) = Me.SFdistribute(i, MyN)
                    mi(i) = Me.SFdistributeMOB(i, MyN)
                Next

                GRSH = New correlationControl.GraphCurve("Shear at node", System.Drawing.Color.Red, _
                                                         di, si)
                GRSH.Symbol = ZedGraph.SymbolType.Diamond
                GRSH.Width = 2
                gr.addCurve(GRSH, True)
                GRi = New correlationControl.GraphCurve("Cumulative geotech resistance", System.Drawing.Color.Black, _
                                                        di, ti)
                GRi.Symbol = ZedGraph.SymbolType.Circle
                GRi.Width = 2
                gr.addCurve(GRi, True)
                GRj = New correlationControl.GraphCurve("ULT Mobilized force along nail", System.Drawing.Color.OrangeRed, _
                                                        di, ui)
                GRj.Symbol = ZedGraph.SymbolType.XCross
                GRj.Width = 2
                gr.addCurve(GRj, True)

                GRk = New correlationControl.GraphCurve("Mobilized force along nail", System.Drawing.Color.DarkGreen, _
                                                        di, mi)
                GRk.Symbol = ZedGraph.SymbolType.Square
                GRk.Width = 2
                gr.addCurve(GRk, True)

                If OptResetTitle Then
                    gr.XAxisTitle = "Position along nail "
                    gr.YAxisTitle = "Force "
                    ' The unit labels are appended after the base titles, so the titles show only
                    ' when OptResetTitle is set.
                    gr.XAxisTitle = gr.XAxisTitle & " (" & MODprojectInfo.GeneralInfo.UnitL & ")"
                    gr.YAxisTitle = gr.YAxisTitle & " (" & MODprojectInfo.GeneralInfo.UnitF & ")"
                End If
                gr.showSelectorOnly(True)
                gr.CurveSelectorVisible = True
                gr.Enabled = True


            Catch ex As Exception

            End Try
        End Sub

    End Class


    Public Class BearingPlate
        Public Name As String
        Public IsConcrete As Boolean

        Public t1 As Double
        Public B As Double
        Public Btop As Double
        Public Dopen As Double


        Public SteelMatIndex As Integer
        Public ConcMatIndex As Integer

        Public Sxx As Double

        ''' <summary>
        ''' Fills P with 3 widths × 6 thicknesses = 18 square plates, where index ii = i*6 + j. For
        ''' MyU = 1, widths are 8, 10, 12 and thicknesses 0.5 to 1.75 in steps of 0.25. For other
        ''' systems, widths are 25, 30, 35 and thicknesses 1 to 3.5 in steps of 0.5. When MyU &gt;
        ''' 2, these values are scaled by a Dx ratio. Dopen keeps its default of 0.
        ''' </summary>
        Public Sub SetDefault(ByRef P() As BearingPlate, ByRef MyU As Integer)
            'generates 18 standard plates
            ReDim P(17)
            'in/ft/psi
            Dim i, j, ii As Integer

            Dim B1, DB As Double
            Dim Tp1, Tp2, DT As Double

            Dim Conv As Double = 1.0
            If MyU = 1 Then
                B1 = 8 : DB = 2 : Tp1 = 1 : Tp2 = 0.5 : DT = 0.25
            Else
                B1 = 25 : DB = 5 : Tp1 = 2 : Tp2 = 1 : DT = 0.5
                If MyU > 2 Then
                    ' The scale is the ratio of the Dx factor of UnitConvert(1) to that of system
                    ' MyU, applied to every base dimension.
                    Conv = UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx
                    B1 = B1 * Conv
                    DB = DB * Conv
                    Tp1 = Tp1 * Conv
                    Tp2 = Tp2 * Conv
                    DT = DT * Conv
                End If
            End If
            ii = -1
            For i = 0 To 2
                For j = 0 To 5
                    ii = ii + 1
                    P(ii) = New BearingPlate
                    P(ii).B = B1 + i * DB
                    P(ii).Btop = P(ii).B
                    P(ii).t1 = Tp2 + j * DT
                    ' The name is built from the scaled values; for example, B=8 and t1=0.5 give
                    ' "PL8x8x0.5".
                    P(ii).Name = "PL" & (P(ii).B) & "x" & (P(ii).B) & "x" & (P(ii).t1)
                Next
            Next

        End Sub

        ''' <summary>
        ''' Multiplies all four plate dimensions by U.Dx in place, so calling it twice scales twice.
        ''' Optional rounding uses U.rDx decimal places after scaling.
        ''' </summary>
        Public Sub ModifyUnits(ByRef BP As BearingPlate, ByRef U As UnitConversion, ByVal DoRound As Boolean)
            'Acknowledge current units from input
            BP.t1 *= U.Dx : BP.B *= U.Dx
            BP.Btop *= U.Dx : BP.Dopen *= U.Dx

            If DoRound Then
                BP.t1 = Math.Round(BP.t1, U.rDx)
                BP.B = Math.Round(BP.B, U.rDx)
                BP.Btop = Math.Round(BP.Btop, U.rDx)
                BP.Dopen = Math.Round(BP.Dopen, U.rDx)
            End If
        End Sub

        ''' <summary>
        ''' Writes two lines: the name, then IsConcrete, t1, B, Btop, SteelMatIndex and ConcMatIndex
        ''' separated by DIVS. Dopen is not written.
        ''' </summary>
        Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            Dim s As String
            Dim c As Integer
            ' An empty name is stored back on the object as a single space before writing, so this
            ' call changes the plate.
            If Me.Name = "" Then Me.Name = " "
            s = s & Me.Name & vbNewLine
            s = s & Me.IsConcrete & DIVS & Me.t1 & DIVS & Me.B & DIVS & Me.Btop & _
                DIVS & Me.SteelMatIndex & DIVS & Me.ConcMatIndex & vbNewLine

            ToString = s
        End Function

        ''' <summary>
        ''' Reads fields in the same order ToString writes them, sharing the cursor n across the
        ''' calls. Option Strict Off lets each returned string convert implicitly to the field type.
        ''' Dopen is left unchanged.
        ''' </summary>
        Sub FromString(ByRef s As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
            Me.Name = GetTextToCharNew(s, n)
            Me.IsConcrete = GetTextToCharNew(s, n, DIVS)
            Me.t1 = GetTextToCharNew(s, n, DIVS)
            Me.B = GetTextToCharNew(s, n, DIVS)
            Me.Btop = GetTextToCharNew(s, n, DIVS)
            Me.SteelMatIndex = GetTextToCharNew(s, n, DIVS)
            Me.ConcMatIndex = GetTextToCharNew(s, n)
        End Sub

        ''' <summary>
        ''' Computes punching shear capacity beneath the plate, returning the perimeter and bearing
        ''' area through PERcalc and APcalc. Code index 0 or 1 takes the ACI branch; any larger
        ''' index takes the EC7 branch, which uses the top reinforcement of slab SL. tempECHO is
        ''' restarted here, not appended to.
        ''' </summary>
        Public Function PunchingStrengthConcrete(ByRef SL As Slab, ByRef dtoBase As Double, _
                                            ByRef DS As DesignSection, ByRef PERcalc As Double, _
                                            ByRef APcalc As Double, ByRef tempECHO As String, _
                                            ByRef tempSpace As String) As Double
            Dim PER, f, c, V As Double
            Dim i As Integer


            ' UnitSystem is used as a 1-based index, so UnitConvert(i - 1) is the current system's
            ' entry.
            i = DS.ProjectInfo.UnitSystem
            tempECHO = tempSpace & "* Base plate punching capacity calculations" & vbNewLine
            tempECHO = tempECHO & tempSpace & "* Base width b= " & Math.Round(Me.B, GeneralInfo.RoundDX) & GeneralInfo.UnitD & ", distance from plate to facing edge dp = " & Math.Round(dtoBase / DS.ProjectInfo.ConvDX, GeneralInfo.RoundDX) & GeneralInfo.UnitD & vbNewLine
            'Punching capacity calculations with ACI approach
            If DS.ConcCodeIndex <= 1 Then
                tempECHO = tempECHO & tempSpace & "* Punching capacity calculations with ACI approach." & vbNewLine
                ' For example, with B=8, dp=2 and ConvDX=1, the perimeter is (8+2)*4 = 40, and
                ' APcalc with ConvLD=1 is 10^2 = 100.
                PER = (Me.B + dtoBase / DS.ProjectInfo.ConvDX) * 4
                tempECHO = tempECHO & tempSpace & tempSpace & "Punching perimeter PER= b x dp x 4 = " & Math.Round(PER, GeneralInfo.RoundDX) & GeneralInfo.UnitD & vbNewLine

                PERcalc = PER
                APcalc = (Me.B + dtoBase * DS.ProjectInfo.ConvLD) ^ 2

                tempECHO = tempECHO & tempSpace & tempSpace & "Punching bearing area on soil APcalc= (PER  x dp)^2 = " & Math.Round(APcalc, GeneralInfo.RoundA) & GeneralInfo.UnitA & vbNewLine

                f = PER * dtoBase * DS.ProjectInfo.ConvLD
                tempECHO = tempECHO & tempSpace & tempSpace & "Punching area A1= PER  x dp = " & Math.Round(f, GeneralInfo.RoundA) & GeneralInfo.UnitA & vbNewLine
                ' The area and perimeter are converted into the UnitConvert(0) system so that the
                ' fixed coefficient 4 and the square root of fc apply there.
                f = f * (UnitConvert(i - 1).Dx / UnitConvert(0).Dx) ^ 2

                PER = PER * (UnitConvert(i - 1).Dx / UnitConvert(0).Dx)


                ' fc is converted into the same UnitConvert(0) system and multiplied by 1000
                ' before the square root; the ×0.001 on V reverses that scaling on the force.
                c = Concrete(SL.ConcMatIndex).Fc * UnitConvert(i - 1).fc / UnitConvert(0).fc
                c = c * 1000
                V = 4.0# * Math.Sqrt(c) * f
                V = V * 0.001

                ' The force is converted back to the current system, then reduced by the Fv factor
                ' of ConcreteCodes(0) in every ACI case.
                V = V * (UnitConvert(0).F / UnitConvert(i - 1).F)
                V = V * ConcreteCodes(0).Fv
                tempECHO = tempECHO & tempSpace & tempSpace & "Vcap.punch = phiV x 4 (Fc(in psi))^0.5 x APcalc = " & Math.Round(V, GeneralInfo.RoundF) & GeneralInfo.UnitF & vbNewLine

            Else
                tempECHO = tempECHO & tempSpace & "* Punching capacity calculations with EC7 approach." & vbNewLine
                ' For example, B=8 and dp=2 with ConvDX=1 give 32 + 6π ≈ 50.85.
                PER = 4 * Me.B + 3 * Math.PI * dtoBase / DS.ProjectInfo.ConvDX
                tempECHO = tempECHO & tempSpace & tempSpace & "Punching perimeter PER= 4 b + 3 x PI x dp = " & Math.Round(PER, GeneralInfo.RoundDX) & GeneralInfo.UnitD & vbNewLine

                ' The same B=8, dp=2 with ConvLD=1 give 64 + 48 + π·1.5² ≈ 119.07.
                APcalc = (Me.B ^ 2 + 0.75 * dtoBase * DS.ProjectInfo.ConvLD * Me.B * 4 + Math.PI * (0.75 * dtoBase * DS.ProjectInfo.ConvLD) ^ 2)
                tempECHO = tempECHO & tempSpace & tempSpace & "Punching bearing area on soil APcalc=  B^2 + 0.75 x dp x B * 4 + PI(0.75 x dp)^2 = " & Math.Round(APcalc, GeneralInfo.RoundA) & GeneralInfo.UnitA & vbNewLine

                c = dtoBase / DS.ProjectInfo.ConvDX

                PERcalc = PER

                ' The slab depth used for the size factor k is dp in display units, and IsTop is
                ' fixed to True, so only top bars count for the reinforcement ratio.
                V = Calculate_Slab_VRD1(SL, c, PER, DS.ProjectInfo, True, tempECHO, tempSpace)


            End If
            PunchingStrengthConcrete = V


        End Function



        ''' <summary>
        ''' Returns the plate moment capacity PHI × Sxx × Fy, with PHI taken as the Ra of the
        ''' allowable or ultimate steel code. It also stores Sxx on the plate as a side effect.
        ''' tempECHO is overwritten, not appended to.
        ''' </summary>
        Public Function BendingStrengthPlate(ByRef DS As DesignSection, ByRef UseAllow As Boolean, ByRef tempECHO As String) As Double

            Dim Bp, MR1, bb, dd As Double
            Dim s As String
            Dim ss As Integer

            bb = 1
            If UseAllow Then
                bb = SteelCodes(DS.MySupportSteelCodeALL).Ra
            Else
                bb = SteelCodes(DS.MySupportSteelCodeULT).Ra
            End If

            ' The hole width is removed from the plate width; for example, B=8, Dopen=1 and t1=0.5
            ' give 7·0.25/6 ≈ 0.2917.
            Me.Sxx = (Me.B - Me.Dopen) * Me.t1 ^ 2.0# / 6.0#

            tempECHO = vbTab & "* Head plate bending strength calculations, design strength factor for steel PHI= " & Math.Round(bb, 3) & vbNewLine
            tempECHO = tempECHO & vbTab & "* Elastic section modulus for plate (Wel.xx) or Sxx = (Bplate-Dopen) x thick^2/6 = " & Math.Round(Me.Sxx, 6) & " " & GeneralInfo.UnitD & "3" & vbNewLine

            ' Only the first entry Ft(0) of the steel material is used as the yield strength, and
            ' three project conversion factors bring the product to output units.
            dd = bb * Me.Sxx * Steel(Me.SteelMatIndex).Ft(0) * DS.ProjectInfo.ConvAE * DS.ProjectInfo.ConvE * DS.MyInfo.ConvDX
            tempECHO = tempECHO & vbTab & "* Head plate bending strength calculations, Mcap.plate = PHI x Sxx.plate x Fy = " & Math.Round(bb, 3) & " x " & Math.Round(Me.Sxx, 6) & " x " & Math.Round(Steel(Me.SteelMatIndex).Ft(0), 3) & " = " & Math.Round(dd, 4) & vbNewLine

            BendingStrengthPlate = dd


        End Function

        ''' <summary>
        ''' Treats the force R as a uniform pressure over a B×B plate and returns the cantilever
        ''' moment of the strip outside the hole. For example, with ConvDX=1, R=64, B=8 and Dopen=0,
        ''' the pressure is 1 and M = 1·8·64/2 = 256.
        ''' </summary>
        Public Function PlateBendingFromR(ByRef R As Double, ByRef MyI As ProjectInformation, ByRef tempECHO As String) As Double
            Dim d As Double
            d = R / (Me.B * MyI.ConvDX) ^ 2
            Dim M As Double = d * (Me.B * MyI.ConvDX) * (Me.B - Me.Dopen) * (Me.B - Me.Dopen) / 2
            M = M * Math.Pow(MyI.ConvDX, 2)
            tempECHO = vbTab & "* Uniform pressure on head plate pu= R/Bplate^2 = " & Math.Round(R, 3) & "/" & Math.Round(Me.B, 3) & "^2= " & Math.Round(d, 4) & vbNewLine
            tempECHO = tempECHO & vbTab & "* M= pu x Bplate x (Bplate-Dopen)^2/2  = " & Math.Round(d, 4) & " x " & Math.Round(Me.B, 3) & " x (" & Math.Round(Me.B, 3) & " - " & Math.Round(Me.Dopen, 3) & ")= " & Math.Round(M, 4)
            PlateBendingFromR = M
        End Function

        ''' <summary>
        ''' Converts fc into the UnitConvert(1) system, picks the band containing it, and converts
        ''' the band's result back with the inverse ratio. Each band passes its end points to
        ''' Find_VALinBetweenX. Above 50 the value is fixed at 0.48.
        ''' </summary>
        Public Function Return_T_RD(ByRef Fc As Double, ByRef MyI As ProjectInformation) As Double
            Dim FC_si, TRD_si As Double


            FC_si = Fc * UnitConvert(MyI.UnitSystem - 1).fc / UnitConvert(1).fc

            ' The bands share their end values, and Select Case takes the first match, so for
            ' example fc = 16 uses the 12 To 16 case.
            Select Case FC_si
                Case Is < 12 'MPa
                    TRD_si = Find_VALinBetweenX(FC_si, 0, 0, 12, 0.18)
                Case 12 To 16
                    TRD_si = Find_VALinBetweenX(FC_si, 12, 0.18, 16, 0.22)
                Case 16 To 20
                    TRD_si = Find_VALinBetweenX(FC_si, 16, 0.22, 20, 0.26)
                Case 20 To 25
                    TRD_si = Find_VALinBetweenX(FC_si, 20, 0.26, 25, 0.3)
                Case 25 To 30
                    TRD_si = Find_VALinBetweenX(FC_si, 25, 0.3, 30, 0.34)
                Case 30 To 35
                    TRD_si = Find_VALinBetweenX(FC_si, 30, 0.34, 35, 0.37)
                Case 35 To 40
                    TRD_si = Find_VALinBetweenX(FC_si, 35, 0.37, 40, 0.41)
                Case 40 To 45
                    TRD_si = Find_VALinBetweenX(FC_si, 40, 0.41, 45, 0.44)
                Case 45 To 50
                    TRD_si = Find_VALinBetweenX(FC_si, 45, 0.44, 50, 0.48)
                Case Is > 50
                    TRD_si = 0.48
            End Select
            Return_T_RD = TRD_si * UnitConvert(1).fc / UnitConvert(MyI.UnitSystem - 1).fc
        End Function

        ''' <summary>
        ''' Converts d with the UnitConvert(1) Dx ratio, divides it by 100, and returns 1.6 minus
        ''' that value, never below 1. For example, a converted value of 0.25 gives k = 1.35, and
        ''' any value of 0.6 or more gives 1.0.
        ''' </summary>
        Public Function Return_K(ByRef d As Double, ByRef MyI As ProjectInformation) As Double
            Dim d_si As Double
            d_si = d * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx
            d_si = d_si / 100
            Dim k As Double
            k = 1.6 - d_si
            If k < 1.0 Then k = 1.0
            Return k

        End Function

        ''' <summary>
        ''' Double division means A = 0 yields Infinity, or NaN when Asl is also 0, rather than an
        ''' exception.
        ''' </summary>
        Public Function Return_Pl_X_Y(ByRef Asl As Double, ByRef A As Double) As Double
            Dim Pl As Double
            Pl = Asl / A
            Return Pl
        End Function

        ''' <summary>
        ''' The geometric mean of the two ratios; a negative product would give NaN.
        ''' </summary>
        Public Function Return_Pl(ByRef Pl1 As Double, ByRef Pl2 As Double) As Double

            'B.19-4
            Dim Pl As Double

            Pl = Math.Sqrt(Pl1 * Pl2)
            Return Pl
        End Function

        ''' <summary>
        ''' For example, TRD=0.3, K=1.35, Pl=0.005, d=0.2 and Per=2 give 0.3·1.35·1.4·0.2·2 = 0.2268
        ''' before the two conversion factors. tempS is overwritten with the report line.
        ''' </summary>
        Public Function Calculate_VRD1(ByRef TRD As Double, ByRef K As Double, ByRef Pl As Double, ByRef d As Double, ByRef Per As Double, ByRef MyI As ProjectInformation, ByRef tempS As String) As Double
            Dim Vrd1 As Double
            Vrd1 = TRD * K * (1.2 + 40.0 * Pl) * d * Per

            Vrd1 = Vrd1 * MyI.ConvAE * MyI.ConvE
            tempS = "VRD1 = TRD x K x (1.2 + 40 x Pl) x d x PER = " & Math.Round(Vrd1, MyI.RoundF) & MyI.UnitF
            Return Vrd1
        End Function

        Public Function Calculate_VRD2(ByRef VRd1 As Double) As Double
            'B.19-12
            Dim Vrd2 As Double
            Vrd2 = 1.6 * VRd1
            Return Vrd2
        End Function

        ''' <summary>
        ''' Angle is in degrees and is converted to radians; at 90° the sine is 1, so the added term
        ''' is SAsw·fyd/Per.
        ''' </summary>
        Public Function Calculate_VRD3(ByRef VRd1 As Double, ByRef fyd As Double, ByRef SAsw As Double, ByRef Angle As Double, ByRef Per As Double) As Double
            'B.19-13
            Dim Vrd3 As Double
            Dim Angle_radians As Double
            Angle_radians = Angle * Math.PI / 180
            Vrd3 = VRd1 + SAsw * fyd * Math.Sin(Angle_radians) / Per
            Return Vrd3
        End Function

        ''' <summary>
        ''' Sums the area of each bar type times its count for the top or bottom layer. The same sum
        ''' feeds both directional ratios, so Pl1 equals Pl2 and the result reduces to Asl/A. For
        ''' example, 4 bars of area 1 over A=400 give 0.01.
        ''' </summary>
        Public Function Return_Slab_Pl(ByRef SL As Slab, IsTop As Boolean) As Double
            Dim Pl1, Pl2 As Double
            Dim Pl As Double
            Dim Asl_1 As Double = 0.0
            Dim Asl_2 As Double = 0.0
            Dim A As Double = SL.A
            Dim i As Integer
            If IsTop = True Then

                For i = 0 To SL.RTop.GetUpperBound(0)
                    Asl_1 = Asl_1 + (SL.RTop(i).Ast * SL.NRtop(i))
                    Asl_2 = Asl_2 + (SL.RTop(i).Ast * SL.NRtop(i))
                Next
                Pl1 = Return_Pl_X_Y(Asl_1, A)
                Pl2 = Return_Pl_X_Y(Asl_2, A)
                Pl = Return_Pl(Pl1, Pl2)
            Else
                For i = 0 To SL.RBot.GetUpperBound(0)

                    Asl_1 = Asl_1 + (SL.RBot(i).Ast * SL.NRbot(i))
                    Asl_2 = Asl_2 + (SL.RBot(i).Ast * SL.NRbot(i))
                Next
                Pl1 = Return_Pl_X_Y(Asl_1, A)
                Pl2 = Return_Pl_X_Y(Asl_2, A)
                Pl = Return_Pl(Pl1, Pl2)
            End If
            Return Pl
        End Function


        ''' <summary>
        ''' With no As clause and Option Strict Off, the declared return type is Object, though the
        ''' value returned is the Double Vrd1. TRD, Pl and k are computed before the report line so
        ''' their values can be echoed. The line built by Calculate_VRD1 is then appended.
        ''' </summary>
        Public Function Calculate_Slab_VRD1(ByRef SL As Slab, ByRef D As Double, ByRef Per As Double, ByRef MyI As ProjectInformation, ByRef IsTop As Boolean, ByRef tempECHO As String, ByRef tempSpace As String)
            Dim Vrd1, TRD, K, Pl As Double

            TRD = Return_T_RD(Fc:=SL.Fc, MyI:=MyI)
            Pl = Return_Slab_Pl(SL, IsTop)
            K = Return_K(D, MyI)
            tempECHO = tempECHO & tempSpace & tempSpace & "Fc = " & Math.Round(SL.Fc, MyI.RoundF) & MyI.UnitFy & ", TRD (from tables) = " & Math.Round(TRD, MyI.RoundF + 2) & MyI.UnitFy & ", k= " & Math.Round(K, 4) & vbNewLine

            Dim t As String
            Vrd1 = Calculate_VRD1(TRD, K, Pl, D, Per, MyI, t)
            tempECHO = tempECHO & tempSpace & tempSpace & t & vbNewLine

            Return Vrd1

        End Function


    End Class

    Partial Public Class SoilNailFacing
        Public Name As String
        Public SlabIndex As Integer

        ''' <summary>
        ''' Indexed by stage, with nST+1 entries set by ResetStages, as are IncludeInShearCap and
        ''' CustomEL.
        ''' </summary>
        Public IsActive() As Boolean
        Public L, Ldraw As SurfaceLine 'line defined by nails
        Public RtopL, RbotL As SurfaceLine 'reinforcement lines
        Public IncludeInShearCap() As Boolean

        ''' <summary>
        ''' When set, every offset line is built with negated distances, moving it to the other side
        ''' of L.
        ''' </summary>
        Public ReferenceRight As Boolean
        Public Type As Integer
        Public ActivationType As Integer
        Public CustomEL() As Double

        Public IsPermanent As Boolean
        'local maximum
        Public MmaxXX() As Double
        Public MmaxYY() As Double
        Public VmaxXX() As Double
        Public VmaxYY() As Double
        'determine maximum
        Public MmaxXXlocal As Double
        Public MmaxYYlocal As Double
        Public VmaxXXlocal As Double
        Public VmaxYYlocal As Double
        'determine global maximum
        Public MmaxXXglobal As Double
        Public MmaxYYglobal As Double
        Public VmaxXXglobal As Double
        Public VmaxYYglobal As Double
        Public FS_STR() As Double

        Public MyTopLoads() As BeamLoad
        Public MyBotLoads() As BeamLoad

        Public BM_CheckXX() As Concrete_Check
        Public BM_CheckYY() As Concrete_Check

        Public BM_CheckXXmax As Concrete_Check
        Public BM_CheckYYmax As Concrete_Check
        Public BM_CheckXXGlobal As Concrete_Check
        Public BM_CheckYYglobal As Concrete_Check

        Public BM_Check() As Concrete_Check
        Public BM_CheckMax As Concrete_Check
        Public BM_CheckGlobal As Concrete_Check

        Public Sh() As Double
        Public Sv() As Double
        Public Inail(,) As Boolean
        Public ShALL(,) As Double
        Public SvALL(,) As Double

        Public NailsIntersects(,) As Boolean
        Public FnailInt(,) As Double
        Public FnailNormal(,) As Double
        Public PaNail(,) As Double
        Public CF(,) As Double

        Public MHmaxSpan(,) As Double

        Public MHmaxNail(,) As Double
        Public MVmaxSpan(,) As Double
        Public MVmaxNail(,) As Double

        Public VshearH(,) As Double
        Public VshearV(,) As Double

        Public MyAngV(,) As Double

        Public DetectPath As DetectionPath

        ''' <summary>
        ''' Sizes the stage arrays first, so GenerateFromLine can index them, then creates empty
        ''' lines for the nail, drawing and reinforcement paths.
        ''' </summary>
        Public Sub New(ByVal nST As Integer)
            Name = ""
            ResetStages(nST)
            L = New SurfaceLine
            Ldraw = New SurfaceLine
            RbotL = New SurfaceLine
            RtopL = New SurfaceLine
        End Sub
        ''' <summary>
        ''' ReDim Preserve keeps existing stage values up to the new bound and gives each array
        ''' nST+1 entries.
        ''' </summary>
        Public Sub ResetStages(ByRef nST As Integer)
            ReDim Preserve IsActive(nST)
            ReDim Preserve IncludeInShearCap(nST)
            ReDim Preserve CustomEL(nST)
        End Sub

        ''' <summary>
        ''' Builds L from the given points and reverses its points when the first input Y is below
        ''' the last. Stages 0 to nAct-1 are made inactive and stages nAct onward active, and every
        ''' stage's CustomEL is set to the Y of L's last point. An nAct beyond the stage arrays'
        ''' bound throws in the first loop.
        ''' </summary>
        Public Sub GenerateFromLine(ByRef X() As Double, ByRef Y() As Double, ByRef nAct As Integer)
            'start->end or end->start
            'positive to the left
            Dim i, n As Integer

            L.GenerateFromXYvalues(X, Y, False, 0, 0)

            If Y(0) < Y(Y.GetUpperBound(0)) Then
                Array.Reverse(L.PT)
            End If

            n = L.PT.GetUpperBound(0)
            ' Stage nAct is set to False here, but the next loop then sets it to True.
            For i = 0 To nAct
                IsActive(i) = False
                CustomEL(i) = L.PT(n).Y
            Next
            For i = nAct To IsActive.GetUpperBound(0)
                IsActive(i) = True
                CustomEL(i) = L.PT(n).Y
            Next

            GenerateDrawingLine()
        End Sub

        ''' <summary>
        ''' Offsets L by the slab thickness D of Slabs(SlabIndex), scaled by ConvDX, to fill Ldraw,
        ''' then rebuilds the reinforcement lines. SlabIndex must therefore be a valid slab before
        ''' this runs.
        ''' </summary>
        Public Sub GenerateDrawingLine()
            Dim dist As Double
            'This should produce a surface located at the material surface in elevation
            'It is used to draw or to generate the area
            dist = Slabs(SlabIndex).D * GeneralInfo.ConvDX
            If ReferenceRight Then dist = -1 * dist
            L.Offset_PathXYandJoin(L.PT, Ldraw.PT, dist, True)
            GenerateReinforcementLines()

        End Sub

        ''' <summary>
        ''' Places the top bar line at D minus the top cover and the bottom bar line at the bottom
        ''' cover, both measured from L. For example, D=0.3 with both covers 0.05 gives offsets 0.25
        ''' and 0.05 before ConvDX. Only the first cover entry, Ctop(0) and Cbot(0), is used.
        ''' </summary>
        Public Sub GenerateReinforcementLines()
            Dim dist, dist1 As Double
            dist = Slabs(SlabIndex).D - Slabs(SlabIndex).Ctop(0)
            dist1 = Slabs(SlabIndex).Cbot(0)

            If ReferenceRight Then
                dist = -1 * dist : dist1 = -1 * dist1
            End If

            dist = dist * GeneralInfo.ConvDX
            dist1 = dist1 * GeneralInfo.ConvDX

            RtopL.Offset_PathXY(L.PT, RtopL.PT, dist, True)
            RbotL.Offset_PathXY(L.PT, RbotL.PT, dist1, True)
        End Sub
    End Class
End Module
