' Provides reinforced concrete section tools: rebar tables in US and metric sizes, their text and
' combo-box round trips, design-code factors, section properties, flexural strength, effective
' stiffness and axial-moment capacity of rectangular sections. The strength and stiffness routines
' work in base units: inch lengths and ksi stresses, as the mm / 25.4 conversion and the
' sqrt(Fc*1000) psi terms show. When the unit index MyU is above 1 they convert a slab copy, or
' the slab itself, with ModifyUnits_Slab, compute, then restore and scale the result back through
' the shared UnitConvert table. Pu_RectSlab drives the column path: Pn_RectConc compares its
' eccentricity with the balanced value from eB_RectCol and calls one region routine, all measured
' about the plastic centroid from X_PLCentroid_Rect.
Imports NORNETO.ModMain
Imports NORNETO.MODprojectInfo

Partial Module MOD_Concrete

#Region "Concrete Code Dependent Sub Routines and Functions"

    ''' <summary>
    ''' Shared rebar table filled by SetUpUSrebars and SetUpMETRICrebars; each entry carries a
    ''' Standard tag (1 for the US sizes, 2 for the metric sizes) that UploadARebarCBX filters on.
    ''' </summary>
    Public Rebars() As Rebar
    Public ConcreteCodes() As ConcreteCode

#End Region

#Region "Rebar "

    ''' <summary>
    ''' Zeroes every ratio and capacity field of a check result, so later
    ''' ConcreteCheck_PassMaxChecksToC1 calls build their maximum up from zero.
    ''' </summary>
    Public Sub Reset_ConcreteCheckResults(ByRef C As Concrete_Check)
        C.StressCheck = 0
        C.StressCheckM = 0
        C.StressCheckV = 0
        C.StressCheckVX = 0
        C.FIC = 0
        C.FIS = 0
        C.Pcap = 0
        C.McapXtop = 0
        C.McapXbot = 0
        C.McapYtop = 0
        C.McapYbot = 0
        C.VcapX = 0
        C.VcapY = 0
    End Sub
    ''' <summary>
    ''' Folds C2 into C1 as a running envelope: only the six ratio fields take the larger value,
    ''' while C1's capacity fields (Pcap, Mcap*, Vcap*) are left as they are.
    ''' </summary>
    Public Sub ConcreteCheck_PassMaxChecksToC1(ByRef C1 As Concrete_Check, ByRef C2 As Concrete_Check)
        C1.StressCheck = Math.Max(C1.StressCheck, C2.StressCheck)
        C1.StressCheckM = Math.Max(C1.StressCheckM, C2.StressCheckM)
        C1.StressCheckV = Math.Max(C1.StressCheckV, C2.StressCheckV)
        C1.StressCheckVX = Math.Max(C1.StressCheckVX, C2.StressCheckVX)
        C1.FIC = Math.Max(C1.FIC, C2.FIC)
        C1.FIS = Math.Max(C1.FIS, C2.FIS)


    End Sub
    ''' <summary>
    ''' Fills indices 0 to 10 with eleven US bar sizes (#3 to #18), area in square inches and
    ''' diameter in inches, then scales them to unit system MyU. ReDim Preserve to 10 truncates the
    ''' array to these eleven slots, so SetUpMETRICrebars must run afterwards to append the metric
    ''' bars.
    ''' </summary>
    Public Sub SetUpUSrebars(ByRef MyU As Integer)
        Dim I As Integer


        ReDim Preserve Rebars(10)

        Rebars(0).Name = "#3"
        Rebars(1).Name = "#4"
        Rebars(2).Name = "#5"
        Rebars(3).Name = "#6"
        Rebars(4).Name = "#7"
        Rebars(5).Name = "#8"
        Rebars(6).Name = "#9"
        Rebars(7).Name = "#10"
        Rebars(8).Name = "#11"
        Rebars(9).Name = "#14"
        Rebars(10).Name = "#18"


        'circular area:
        Rebars(0).Ast = 0.11
        Rebars(1).Ast = 0.2
        Rebars(2).Ast = 0.31
        Rebars(3).Ast = 0.44
        Rebars(4).Ast = 0.6
        Rebars(5).Ast = 0.79
        Rebars(6).Ast = 1.0
        Rebars(7).Ast = 1.27
        Rebars(8).Ast = 1.56
        Rebars(9).Ast = 2.25
        Rebars(10).Ast = 4.0


        'diameter
        Rebars(0).D = 0.375
        Rebars(1).D = 0.5
        Rebars(2).D = 0.625
        Rebars(3).D = 0.75
        Rebars(4).D = 0.875
        Rebars(5).D = 1.0
        Rebars(6).D = 1.128
        Rebars(7).D = 1.27
        Rebars(8).D = 1.41
        Rebars(9).D = 1.693
        Rebars(10).D = 2.257

        'to my units
        For I = 0 To Rebars.GetUpperBound(0)
            ' Diameter scales by the length ratio UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx,
            ' which is 1 when MyU is 1, and area scales by its square; a ratio of 2 would turn
            ' #4's 0.5 and 0.2 into 1.0 and 0.8.
            Rebars(I).D *= UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx
            Rebars(I).Ast *= (UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx) ^ 2
            Rebars(I).Standard = 1
        Next


    End Sub
    ''' <summary>
    ''' Appends 17 metric bars at indices 11 to 27, behind the eleven US slots that ReDim Preserve
    ''' keeps: D6 to D24 in steps of 2, then D25, then D26 to D36 in steps of 2. Diameters start in
    ''' millimetres; for MyU 1 they become inches (mm / 25.4), otherwise centimetres (mm / 10)
    ''' scaled by UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx.
    ''' </summary>
    Public Sub SetUpMETRICrebars(ByRef R() As Rebar, ByVal MyU As Integer)

        Dim I As Integer
        Dim L As Integer
        Dim N As Integer
        Dim D As Double
        Dim Da As Integer
        Dim Aa As Integer



        ' Da sets the decimals kept for area and Aa those kept for diameter: 3 normally, 6 when
        ' MyU is 6.
        Da = 3
        Aa = 3

        If MyU = 6 Then
            Da = 6
            Aa = 6
        End If


        N = 17

        ReDim Preserve R(10 + N)


        ' I = 0 to 9 gives L = 11 to 20 and D = 6 to 24 mm; the loop leaves L at 20, so the D25
        ' entry below lands at 21.
        For I = 0 To 10 - 1
            L = 10 + I + 1
            D = 6 + I * 2
            R(L).Name = "D" & Math.Round(D, 0)
            If MyU = 1 Then
                R(L).D = D / 25.4
            Else
                R(L).D = D / 10
                R(L).D *= UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx
            End If
            ' Area comes from the unrounded diameter before the diameter itself is rounded; with
            ' MyU 1, D12 gives 12 / 25.4 = 0.472441, area 0.1753 rounded to 0.175, diameter 0.472.
            R(L).Ast = Math.Round((R(L).D ^ 2) * Math.PI / 4, Da)
            R(L).D = Math.Round(R(L).D, Aa)
            R(L).Standard = 2
        Next


        L += 1
        D = 25

        R(L).Name = "D" & Math.Round(D, 0)
        If MyU = 1 Then
            R(L).D = D / 25.4
        Else
            R(L).D = D / 10
            R(L).D *= UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx
        End If
        R(L).Ast = Math.Round((R(L).D ^ 2) * Math.PI / 4, Da)
        R(L).D = Math.Round(R(L).D, Aa)
        R(L).Standard = 2


        ' I = 10 to 15 gives D = 26 to 36 mm; the extra + 1 in L steps past the D25 slot and fills
        ' indices 22 to 27, the last slot of the resized array.
        For I = 10 To 15
            L = 10 + I + 1 + 1
            D = 6 + I * 2
            R(L).Name = "D" & Math.Round(D, 0)
            If MyU = 1 Then
                R(L).D = D / 25.4
            Else
                R(L).D = D / 10
                R(L).D *= UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx
            End If
            R(L).Ast = Math.Round((R(L).D ^ 2) * Math.PI / 4, Da)
            R(L).D = Math.Round(R(L).D, Aa)
            R(L).Standard = 2
        Next


    End Sub

    ''' <summary>
    ''' Fills the shared Codes array with two entries: a concrete strength code whose Fb, Fv, Fa and
    ''' Ft are reduction factors (Mn_Conc_Rect multiplies its nominal moment by Fb), and a steel
    ''' code flagged IsAllowable.
    ''' </summary>
    Public Sub SetUpDesignCodes()
        ReDim Codes(1)

        Codes(0).Name = "ACI"
        Codes(0).Edition = "2003"
        Codes(0).IsForConcrete = True
        Codes(0).IsForSteel = False
        Codes(0).IsAllowable = False
        Codes(0).Fb = 0.9
        Codes(0).Fv = 0.65
        Codes(0).Fa = 0.85
        Codes(0).Ft = 0.85


        Codes(1).Name = "ASD 9th"
        Codes(1).Edition = "1991"
        Codes(1).IsForConcrete = False
        Codes(1).IsForSteel = True
        Codes(1).IsAllowable = True
        Codes(1).Fb = 0.6
        Codes(1).Fv = 0.4
        Codes(1).Fa = 0.6
        Codes(1).Ft = 0.6

    End Sub

    ''' <summary>
    ''' Returns the first entry whose Name matches DES without regard to case, so "d12" finds D12.
    ''' If nothing matches, the result is never assigned and the caller gets the default value of
    ''' Rebar.
    ''' </summary>
    Public Function RebarFrom(ByVal Source() As Rebar, ByVal DES As String) As Rebar
        Dim I As Integer
        DES = DES.ToUpper

        For I = 0 To Source.GetUpperBound(0)
            If StrComp(DES, Source(I).Name, CompareMethod.Text) = 0 Then
                RebarFrom = Source(I)
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Appends matching bar names to the combo box without clearing it. Standard 0 lists every bar;
    ''' any other value lists only bars with that tag (1 US, 2 metric in the setup routines). The
    ''' next two overloads repeat the same filter for another combo type and for a late-bound
    ''' Object.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef target As ComboBox, ByVal Source() As Rebar, ByRef Standard As Integer)
        Dim I As Integer

        For I = 0 To Source.GetUpperBound(0)
            If Standard = 0 Then
                target.Items.Add(Source(I).Name)
            Else
                If Source(I).Standard = Standard Then
                    target.Items.Add(Source(I).Name)
                End If
            End If
        Next

    End Sub
    Public Sub UploadARebarCBX(ByRef target As Elegant.Ui.ComboBox, ByVal Source() As Rebar, ByRef Standard As Integer)
        Dim I As Integer

        For I = 0 To Source.GetUpperBound(0)
            If Standard = 0 Then
                target.Items.Add(Source(I).Name)
            Else
                If Source(I).Standard = Standard Then
                    target.Items.Add(Source(I).Name)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Late-bound overload: target only needs an Items collection with an Add method, resolved at
    ''' run time.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef target As Object, ByVal Source() As Rebar, ByRef Standard As Integer)
        Dim I As Integer

        For I = 0 To Source.GetUpperBound(0)
            If Standard = 0 Then
                target.Items.Add(Source(I).Name)
            Else
                If Source(I).Standard = Standard Then
                    target.Items.Add(Source(I).Name)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes one bar as Name, Standard, D and Ast joined by DIVS and ended by a newline, the field
    ''' order RebarFromString reads back. An empty name is written as a single space, and since R is
    ''' passed ByRef, the caller's bar gets the space too.
    ''' </summary>
    Public Function RebarToString(ByRef R As Rebar, ByRef DIVS As String) As String


        If R.Name = "" Then R.Name = " "
        RebarToString = R.Name
        RebarToString += DIVS & R.Standard
        RebarToString += DIVS & R.D
        RebarToString += DIVS & R.Ast & vbNewLine


    End Function

    ''' <summary>
    ''' Reads the four fields in the order RebarToString writes them, starting at position n in e
    ''' and passing DIVS as the separator for the first three; the text is converted implicitly into
    ''' the numeric Standard, D and Ast fields of R.
    ''' </summary>
    Public Function RebarFromString(ByRef e As String, ByRef R As Rebar, ByRef DIVS As String,
                                    ByRef n As Integer) As Object


        R.Name = GetTextToCharNew(e, n, DIVS)
        R.Standard = GetTextToCharNew(e, n, DIVS)
        R.D = GetTextToCharNew(e, n, DIVS)
        R.Ast = GetTextToCharNew(e, n)

    End Function
    ''' <summary>
    ''' Second moment of area of a solid rectangle about its own centroid, W*H^3/12; a 12 by 20
    ''' section gives 8000.
    ''' </summary>
    Public Function I_rect(ByVal MyW As Double, ByVal MyH As Double) As Double
        I_rect = 1 / 12 * MyW * (MyH ^ 3)
    End Function
    ''' <summary>
    ''' Area of a T section: the flange B by Tf plus the web Bw over the remaining depth D - Tf.
    ''' </summary>
    Public Function A_Tbeam(ByVal B As Double, ByVal Bw As Double, ByVal Tf As Double, ByVal D As Double) As Double
        A_Tbeam = B * Tf + (D - Tf) * Bw
    End Function
    ''' <summary>
    ''' Second moment of the T section about its centroid by the parallel axis theorem. Yc is
    ''' measured down from the top of the flange, with the flange centroid at Tf/2 and the web
    ''' centroid at (D + Tf)/2; B 10, Bw 4, Tf 2, D 10 gives area 52 and Yc = (20 + 192) / 52 =
    ''' 4.08.
    ''' </summary>
    Public Function I_Tbeam(ByVal B As Double, ByVal Bw As Double, ByVal Tf As Double,
                            ByVal D As Double) As Double
        Dim Yc As Double = (B * Tf * Tf / 2 + Bw * (D - Tf) * (D + Tf) / 2) / A_Tbeam(B, Bw, Tf, D)
        I_Tbeam = B * Tf ^ 3 / 12 + B * Tf * (Yc - Tf / 2) ^ 2 + Bw * (D - Tf) ^ 3 / 12 + Bw * (D - Tf) * ((D + Tf) / 2 - Yc) ^ 2
    End Function
    ''' <summary>
    ''' Flexural design strength of a rectangular slab with top and bottom bars; TopM True puts the
    ''' top bars in tension. The slab is copied and only the copy is converted to base units, so
    ''' SL_1 is untouched. The nominal moment is converted back by 1 / UC.M and multiplied by the
    ''' code's Fb.
    ''' </summary>
    Public Function Mn_Conc_Rect(ByVal P As Double, ByRef SL_1 As Slab, ByVal TopM As Boolean,
                                 ByRef MyC As DesignCode, ByRef MyU As Integer) As Double

        Dim Eflag As Boolean = True
        Dim A As Double
        Dim Ac1 As Double
        Dim Ac2 As Double
        Dim Ast As Double
        Dim Asc As Double
        Dim B As Double
        Dim Beta1 As Double
        Dim C As Double
        Dim Cc1 As Double
        Dim Cc2 As Double
        Dim ctop As Double
        Dim cbot As Double
        Dim Ds As Double
        Dim D1 As Double
        Dim etop As Double
        Dim ebot As Double
        Dim Mn As Double
        Dim Mc1 As Double
        Dim Mc2 As Double
        Dim n As Double
        Dim UC As UnitConversion
        Dim S As Slab
        Dim Ptemp As Double

        UC = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))

        Call CopySlab(SL_1, S)

        Ptemp = P


        If MyU > 1 Then
            Call ModifyUnits_Slab(S, UC, False)
        End If

        P = P * UC.F
        Try
            ' Modular ratio: 29000 for steel over the concrete modulus 57000 * sqrt(f'c in psi),
            ' brought back to ksi by / 1000; Fc 4 gives Ec = 3605 and n = 8.04.
            n = 29000 / (57000 * Math.Sqrt(S.Fc * 1000) / 1000)

            If TopM = False Then
                Ast = S.AsBot(0)
                Asc = S.AsTop(0)
                Ds = S.D - S.Cbot(0)
                D1 = S.Ctop(0)
            ElseIf TopM = Eflag Then
                Ast = S.AsTop(0)
                Asc = S.AsBot(0)
                Ds = S.D - S.Ctop(0)
                D1 = S.Cbot(0)
            End If


            'first part, approccio tipico
            Asc = Asc * (n - 1) / n

            'classificazione
            A = ((2 * n * (Ast + Asc)) ^ 2) + 4 * S.Bf * 2 * n * (Ds * Ast + D1 * Asc)
            ' Elastic cracked neutral axis depth from the transformed section: the positive root
            ' of Bf*C^2 + 2n(Ast + Asc)*C - 2n(Ds*Ast + D1*Asc) = 0. Asc was already reduced by (n
            ' - 1)/n above to discount the concrete that the compression bars displace.
            C = ((-2 * n * (Ast + Asc)) + Math.Sqrt(A)) / (2 * S.Bf)

            'ipotizzo elasto plastico
            ebot = S.Fy / 29000
            ' ebot and etop start as the yield strain Fy / 29000. Cc2 is the top concrete strain
            ' and Cc1 the compression steel strain implied by a linear strain profile through C
            ' when the tension bars just yield; the branches below test these against yield and
            ' the 0.003 crushing strain.
            etop = ebot
            Cc2 = C * ebot / (Ds - C)
            Cc1 = ebot * (C - D1) / (Ds - C)
            ' First case: the tension bars yield while the compression bars and the concrete stay
            ' within their limits. The concrete force uses a block of depth B = 0.85 C, scaled by
            ' Cc2 / 0.003, so a concrete strain below crushing gives a proportionally smaller
            ' force.
            If Cc1 <= etop And Cc2 <= 0.003 Then 'Steel yielding
                'tension and compression yield
                Ac2 = Ast * S.Fy
                Mc2 = Asc * S.Fy * Cc1 / etop
                B = 0.85 * C
                Mc1 = Cc2 / 0.003 * (B * 0.85 * S.Fc * S.Bf)

            Else 'concrete crushing
                'hyp concrete strain = .003
                Cc2 = 0.003
                ' Second case fixes the top concrete strain at 0.003 and recomputes the steel
                ' strains from the same C; each bar below yield carries Fy times its strain over
                ' the yield strain.
                ebot = Cc2 * (Ds - C) / C
                Cc1 = Cc2 * (C - D1) / C
                If Cc1 <= etop And ebot <= etop Then
                    'tension and compression steel elastic
                    Ac2 = ebot * Ast * S.Fy / etop
                    Mc2 = Asc * S.Fy * Cc1 / etop
                    B = 0.85 * C
                    Mc1 = Cc2 / 0.003 * (B * 0.85 * S.Fc * S.Bf)
                Else
                    'hyp compression steel yields
                    Cc1 = etop
                    ' Third case fixes the compression steel at yield strain and rescales the
                    ' tension steel and concrete strains through the same neutral axis.
                    ebot = (Ds - C) * Cc1 / (C - D1)
                    Cc2 = C * Cc1 / (C - D1)
                    If ebot <= etop And Cc2 <= 0.003 Then
                        'tension steel elastic
                        Ac2 = ebot * Ast * S.Fy / etop
                        Mc2 = Asc * S.Fy * Cc1 / etop
                        B = 0.85 * C
                        Mc1 = Cc2 / 0.003 * (B * 0.85 * S.Fc * S.Bf)
                    Else
                        'undefined- find yield?
                        Ac2 = Ast * S.Fy
                        ' When none of the strain states fits, the tension bars yield and B is the
                        ' stress block depth that balances Ast*Fy on width Bw; Mc1 then holds that
                        ' force and the compression bars carry nothing.
                        B = Ac2 / (S.Bw * 0.85 * S.Fc)
                        Mc1 = Ac2
                        Mc2 = 0
                    End If
                End If
            End If



            ' Each force times its lever arm from the neutral axis at C: tension bars at Ds - C,
            ' compression bars at C - D1 and the concrete block at C - B/2. Dividing by 12 turns
            ' the inch-based product into feet.
            Mn = Ac2 * (Ds - C) + (C - D1) * Mc2 + Mc1 * (C - B / 2)
            Mn = Mn / 12
        Catch ex As Exception
        End Try

        P = Ptemp

        ' If the Try block threw, Mn keeps whatever it held, which is zero when the failure came
        ' before the moment sum.
        Mn = Mn * (1 / UC.M)
        Mn_Conc_Rect = MyC.Fb * Mn


    End Function


    ''' <summary>
    ''' Self weight per unit length: the section area times unit weight g, divided by ConvLD^2 to
    ''' change the area's units. The area is D * Bf for a rectangle, the T section area, or the
    ''' stored custom area; a later true flag overrides an earlier one, and the area is zero when no
    ''' flag is set. A 12 by 24 rectangle with g 0.15 and ConvLD 12 gives 288 * 0.15 / 144 = 0.3.
    ''' </summary>
    Public Function W_Slab(ByRef S As Slab, ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef g As Double) As Double
        Dim A As Double
        Dim gamma As Double = 0.15
        Dim conv As Double = 144


        conv = MyI.ConvLD ^ 2
        gamma = g

        If S.IsRect Then A = S.D * S.Bf

        If S.IsTbeam Then A = A_Tbeam(S.Bf, S.Bw, S.Tf, S.D)

        If S.IsCustom Then A = S.A

        W_Slab = A * gamma / conv

    End Function
    Public Function Ieff_ConcRect(ByRef S As Slab, ByVal Esteel As Double, ByVal M As Double, ByRef MyU As Integer, ByRef Utemp As UnitConversion) As Double
        Dim Icrack As Double
        Dim Iuncracked As Double
        Dim FR As Double
        Dim Ig As Double
        Dim Yc As Double
        Dim Me1 As Slab
        Dim MyE As Double
        Dim Mye1 As Double

        If MyU >= 2 Then
            CopySlab(S, Me1)
            MyE = Esteel
            Mye1 = M

            Esteel *= Utemp.E
            M *= Utemp.M
            ModifyUnits_Slab(S, Utemp, False)
        End If

        Try
            Iuncracked = I_RectBeamUncracked(S, Esteel, Yc)
            Ig = I_rect(S.Bf, S.D)
            ' This is a cracking moment, not a stress: the modulus of rupture 7.5 * sqrt(f'c in
            ' psi), in ksi after / 1000, times Ig over the half depth D / 2.
            FR = Ig * Math.Sqrt(S.Fc * 1000) * 7.5 / (1000 * S.D / 2)
            If Math.Abs(M) <= FR Then
                Ieff_ConcRect = Ig
            Else
                Try
                    ' Positive moment puts the bottom bars in tension and negative moment the top
                    ' bars; Mcr/|M| = 0.5 gives 0.125 Ig + 0.875 Icr.
                    If M >= 0 Then
                        Icrack = I_RectCrackBot(S, Esteel)
                    Else
                        Icrack = I_RectCrackTOP(S, Esteel)
                    End If

                    Ieff_ConcRect = ((FR / Math.Abs(M)) ^ 3) * Ig + (1 - ((FR / Math.Abs(M)) ^ 3)) * Icrack
                    Ieff_ConcRect = Math.Min(Ieff_ConcRect, Ig)
                Catch ex As Exception
                    Ieff_ConcRect = 0
                End Try
            End If
        Catch ex As Exception
            Ieff_ConcRect = 0
        End Try

        If MyU >= 2 Then
            CopySlab(Me1, S)
            Ieff_ConcRect *= UnitConvert(0).I / UnitConvert(MyU - 1).I
        End If

    End Function

    ''' <summary>
    ''' Uncracked transformed section: bars add (n - 1) times their area, with n = Esteel / S.E. Yc
    ''' is the centroid height measured from the bottom face (top bars at D - Ctop, bottom bars at
    ''' Cbot) and goes back through the ByRef argument; the result is the second moment about Yc.
    ''' </summary>
    Public Function I_RectBeamUncracked(ByRef S As Slab, ByVal Esteel As Double,
                                        ByRef Yc As Double) As Double

        Dim A As Double
        Dim n As Double
        Dim b As Double
        Dim Ast As Double
        Dim Asc As Double
        Dim T As Double
        Dim B1 As Double
        Dim C1 As Double
        Dim Aslab As Double
        Dim Islab As Double
        n = Esteel / S.E
        A = S.D
        b = S.Bf
        T = S.Ctop(0)
        B1 = S.Cbot(0)
        Ast = S.AsTop(0)
        Asc = S.AsBot(0)
        C1 = b * A * A / 2 + Ast * (n - 1) * (A - T) + Asc * (n - 1) * B1
        Aslab = b * A + Ast * (n - 1) + Asc * (n - 1)

        Try
            Yc = C1 / Aslab
        Catch e As Exception
            Yc = A / 2
        End Try

        Islab = b * (Yc ^ 3) / 3 + b * ((A - Yc) ^ 3) / 3
        I_RectBeamUncracked = Islab + (n - 1) * (Asc * (Yc - B1) ^ 2 + Ast * (A - T - Yc) ^ 2)


    End Function


    Public Function M_CrackedRectBeam(ByRef S As Slab, ByVal Esteel As Double, ByVal M As Double) As Double

        'provided beam is cracked, determines its moment capacity
        Dim FR As Double
        Dim Ic As Double
        Dim AA As Double
        FR = Math.Sqrt(S.Fc * 1000) * 7.5 / 1000
        Ic = I_RectBeamUncracked(S, Esteel, AA)
        If M >= 0 Then
            Try
                M_CrackedRectBeam = Ic * FR / AA / 12
            Catch ex As Exception
                M_CrackedRectBeam = 0
            End Try
        Else
            Try
                M_CrackedRectBeam = Ic * FR / (S.D - AA) / 12
            Catch ex As Exception
                M_CrackedRectBeam = 0
            End Try
        End If
    End Function

    Public Function I_RectCrackBot(ByRef S As Slab, ByVal Esteel As Double) As Double
        'I of a rectangular beam when bottom bars are used for tension steel
        Dim A As Double 'centroid of compression zone
        Dim B As Double
        Dim C As Double
        Dim Dc As Double
        Dim T As Double
        Dim n As Double
        Dim Astop As Double
        Dim Asbot As Double
        Dim z1 As Double
        Dim z2 As Double
        Dim Bw As Double
        Dim h As Double
        Dim h2 As Double
        Dim h3 As Double
        Dim h4 As Double
        Dim FLAG As Boolean

        Dc = S.Cbot(0)
        T = S.Ctop(0)
        h = S.D - Dc
        Bw = S.Bf

        ' Asbot here takes the top bars, which are in compression at depth T = Ctop with weight n
        ' - 1. Astop takes the bottom bars, in tension at depth h = D - Cbot with weight n.
        Asbot = S.AsTop(0)
        Astop = S.AsBot(0)

        n = Esteel / S.E

        ' Coefficients of the first-moment balance Bw*x^2/2 + (n - 1)*Asbot*(x - T) = n*Astop*(h -
        ' x), with x the neutral axis depth from the compression face.
        z1 = Bw / 2
        z2 = (n - 1) * Asbot + n * Astop
        h4 = -(n - 1) * T * Asbot - n * Astop * h


        ' Solve_Quadratic returns the two roots in A and B along with a success flag. The larger
        ' root is kept; a failed solve or a negative root gives 0. With Bw 12, n 8, no compression
        ' bars, tension area 2 and h 20, 6x^2 + 16x - 320 = 0 gives x = 6.09 and I = 904 + 3096,
        ' about 4000.
        FLAG = Solve_Quadratic(A, B, z1, z2, h4)

        If FLAG = True Then

            A = Math.Max(A, B)


            If A >= 0 Then

                h2 = Bw * A ^ 3 / 3
                h3 = (n - 1) * Asbot * (A - T) ^ 2
                h4 = n * Astop * (h - A) ^ 2
                C = h2 + h3 + h4


                C = Math.Max(C, 0)

            Else
                C = 0
            End If

        Else
            C = 0
        End If

        I_RectCrackBot = C

    End Function
    'Top bars classifications
    Public Function I_RectCrackTOP(ByRef S As Slab, ByVal Esteel As Double) As Double
        'I of a rectangular beam when top bars are used for tension steel
        Dim A As Double 'centroid of compression zone
        ' Mirror of I_RectCrackBot for negative bending: the bottom face is in compression, so T
        ' is Cbot and h is D - Ctop, and the names Asbot and Astop match the bars they hold.
        Dim B As Double
        Dim C As Double
        Dim Dc As Double
        Dim T As Double
        Dim n As Double
        Dim Asbot As Double
        Dim Astop As Double
        Dim z1 As Double
        Dim z2 As Double
        Dim Bw As Double
        Dim h As Double
        Dim h2 As Double
        Dim h3 As Double
        Dim h4 As Double
        Dim FLAG As Boolean



        Dc = S.Ctop(0)
        T = S.Cbot(0)
        h = S.D - Dc
        Bw = S.Bf

        Asbot = S.AsBot(0)
        Astop = S.AsTop(0)

        n = Esteel / S.E

        z1 = Bw / 2
        z2 = (n - 1) * Asbot + n * Astop
        h4 = -(n - 1) * T * Asbot - n * Astop * h


        FLAG = Solve_Quadratic(A, B, z1, z2, h4)

        If FLAG = True Then

            A = Math.Max(A, B)


            If A >= 0 Then


                h2 = Bw * A ^ 3 / 3
                h3 = (n - 1) * Asbot * (A - T) ^ 2
                h4 = n * Astop * (h - A) ^ 2
                C = h2 + h3 + h4


                C = Math.Max(C, 0)

            Else
                C = 0
            End If

        Else
            C = 0
        End If

        I_RectCrackTOP = C

    End Function

    ''' <summary>
    ''' Plastic centroid with both bar layers at yield and 0.85 f'c over the gross area, measured up
    ''' from the bottom bar level, where the bottom bars have zero arm. With D 20, Bf 20, covers
    ''' 2.5, bar areas 4, Fy 60 and Fc 4: (240*15 + 1360*7.5) / 1840 = 7.5, which is mid-depth less
    ''' the cover.
    ''' </summary>
    Public Function X_PLCentroid_Rect(ByRef S As Slab) As Double
        'determine the centroid of the plastic neutraol axis for gravity loads
        Dim PLCtop As Double
        Dim PLCslab As Double
        Dim PLCbot As Double
        Dim A As Double
        PLCtop = S.AsTop(0) * S.Fy
        PLCbot = S.AsBot(0) * S.Fy
        PLCslab = 0.85 * S.Fc * S.D * S.Bf
        A = (PLCtop * (S.D - S.Ctop(0) - S.Cbot(0)) + PLCslab * (S.D / 2 - S.Cbot(0))) / (PLCtop + PLCslab + PLCbot)
        X_PLCentroid_Rect = A
    End Function

    ''' <summary>
    ''' Balanced point of a rectangular column: the bottom bars yield in tension as the top concrete
    ''' reaches 0.003. The axis depth c = 87000 * dc / (Fy*1000 + 87000) follows from 0.003 times Es
    ''' in psi; Fy 60 and dc 17.5 give c = 10.36. Pb and Mb go back through ByRef arguments, and the
    ''' result is the balanced eccentricity M / Pb about the plastic centroid.
    ''' </summary>
    Public Function eB_RectCol(ByRef S As Slab, ByRef Pb As Double, ByRef Mb As Double) As Double
        'small concrete calculations based on concrete approach
        'rectangular columns under axial compression and bending


        Dim Asc As Double
        Dim Ast As Double
        Dim Cc As Double
        Dim Ct As Double
        Dim Tsteel As Double
        Dim dc As Double
        Dim dt As Double

        Dim PLC As Double
        Dim c As Double 'Assumed compression zone
        Dim c1 As Double
        Dim Beta1 As Double
        Dim etop As Double
        Dim ebot As Double

        Dim Es As Double
        Dim FSy As Double
        Dim M As Double

        Asc = S.AsBot(0)
        Ast = S.AsTop(0)
        Tsteel = S.AsBot(0) * S.Fy
        dc = S.D - S.Cbot(0)
        dt = S.Ctop(0)

        PLC = X_PLCentroid_Rect(S)

        Beta1 = 0.85

        FSy = S.Fy / 29000
        Es = 29000

        c = 87000 * dc / (S.Fy * 1000 + 87000)

        c1 = c * Beta1

        '1) compression phase
        Cc = 0.85 * S.Fc * S.Bf * Beta1 * c
        ' Top bar strain from the linear profile, capped at yield strain, then turned into a force
        ' less the concrete the bars displace.
        Ct = (c - S.Ctop(0)) * 0.003 / c
        Ct = Math.Min(Ct, FSy)
        Ct = Ct * Es * Ast - 0.85 * S.Fc * Ast

        Pb = Cc + Ct - Tsteel

        ' Moments about the plastic centroid, which sits PLC above the bottom bars: the concrete
        ' block at dc - c1/2, the top bars at dc - dt and the tension bars PLC below it.
        M = Cc * (dc - c1 / 2 - PLC) + Ct * (dc - dt - PLC) + Tsteel * PLC


        eB_RectCol = M / Pb
        Mb = Pb * eB_RectCol / 12

    End Function

    ''' <summary>
    ''' Factored axial capacity for a given moment M and axial load P. For MyU 2 and above, S, M, Mu
    ''' and P are converted in place; afterwards S, M and P are restored and Mu is scaled back.
    ''' Eccentricity is M / P * 12, and P = 0 with a nonzero M leaves e at 0. Pn_RectConc returns
    ''' Pn, writes the nominal moment into Mu and the tension strain into ETA, and F_Conc(ETA, 0)
    ''' supplies the factor applied to both.
    ''' </summary>
    Public Function Pu_RectSlab(ByRef S As Slab, ByRef M As Double,
                                ByRef P As Double, ByRef Mu As Double, ByRef MyU As Integer) As Double

        Dim e As Double
        Dim Mn As Double
        Dim Pn As Double
        Dim fIc As Double = 0.9
        Dim fI As Double = 0.9
        Dim A As Double
        Dim ETA As Double
        Dim S1 As Slab
        Dim M1 As Double
        Dim Mu1 As Double
        Dim P1 As Double
        Dim UC As UnitConversion

        If MyU >= 2 Then UC = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))


        If MyU >= 2 Then
            CopySlab(S, S1)
            M1 = M
            Mu1 = Mu
            P1 = P

            ModifyUnits_Slab(S, UC, False)

            M *= UC.M
            Mu *= UC.M
            P *= UC.F
        End If


        Try
            A = X_PLCentroid_Rect(S)

            If P <> 0 Then
                e = M / P * 12
            ElseIf P = 0 And M = 0 Then
                e = 0
            End If

            Pn = Pn_RectConc(S, e, Mu, ETA)


            fI = F_Conc(ETA, 0)

            fIc = fI

            Pu_RectSlab = Pn * fI
            Mu *= fIc

        Catch ex As Exception

        End Try

        If MyU >= 2 Then
            CopySlab(S1, S)
            M = M1
            P = P1
            Mu *= UnitConvert(0).M / UnitConvert(MyU - 1).M
        End If

    End Function

    ''' <summary>
    ''' Chooses the failure region by comparing e with the balanced eccentricity from eB_RectCol.
    ''' Below it compression controls (region II); above it tension controls (region III, with et
    ''' reported as 0.006); exactly at it the balanced Pn and Mn are returned. Either region result
    ''' is capped at the squash load from Pn_RegionI_RectConc, with Mn recomputed as Pn_I * e / 12.
    ''' </summary>
    Public Function Pn_RectConc(ByRef S As Slab,
                                ByVal e As Double, ByRef Mn As Double, ByRef et As Double) As Double

        Dim A As Double

        Dim Mn2 As Double
        Dim Pn2 As Double
        Dim Pn_I As Double

        Pn_I = Pn_RegionI_RectConc(S)
        et = 0
        A = eB_RectCol(S, Pn2, Mn2)

        If e < A Then 'eb=21.13 in for 20 x 20 section - concrete crushing first
            Pn_RectConc = Pn_RegionII_RectConc(S, e, Mn, et)
            If Pn_RectConc > Pn_I Then
                'if Pn is greater than pure axial
                Pn_RectConc = Pn_I
                Mn = Pn_I * e / 12
            End If
        ElseIf e > A Then 'eb=21.13 in for 20 x 20 section - tensile failure first
            Pn_RectConc = Pn_RegionIII_RectConc(S, e, Mn)
            et = 0.006
            If Pn_RectConc > Pn_I Then
                'if Pn is greater than pure axial
                Pn_RectConc = Pn_I
                Mn = Pn_I * e / 12
            End If
        Else
            'Pn standard
            Pn_RectConc = Pn2
            Mn = Mn2
        End If

    End Function


    ''' <summary>
    ''' Squash load: 0.85 f'c on the gross area less both bar areas, plus Fy on all bars.
    ''' </summary>
    Public Function Pn_RegionI_RectConc(ByRef S As Slab) As Double
        Pn_RegionI_RectConc = 0.85 * S.Fc * (S.Bf * S.D - S.AsBot(0) _
                              - S.AsTop(0)) + S.Fy * (S.AsBot(0) + S.AsTop(0))
    End Function


    Public Function Pn_RegionII_RectConc(ByRef S As Slab, ByRef e As Double,
                                         ByRef Mn As Double, ByRef eT As Double) As Double


        'this function determines Pn for Rectangular sections,
        'P is positive in compression


        'Concrete code dependent variable. For ACI and most codes Eu = 0.003
        Dim Eu As Double = 0.003
        Dim Beta1 As Double = 0.85

        Dim C As Double
        Dim c1 As Double 'cc of flange
        Dim C2 As Double 'cc of web
        Dim CT1 As Double 'ct of flanges
        Dim CT2 As Double ' ct of flanges
        Dim Ds As Double
        Dim D1 As Double
        Dim Es As Double
        Dim eT2 As Double
        Dim eT1 As Double
        Dim Go As Boolean
        Dim Pn1 As Double
        Dim Pn2 As Double
        Dim Pn3 As Double
        Dim PLC As Double
        Dim Rel As String
        Dim yieldflag As Boolean
        Dim Zc As Double
        Dim Coeff As Double
        Dim Sol As Double
        Dim Cn1 As Double
        Dim Cn2 As Double
        Dim Cn3 As Double


        Dim E1 As Boolean = False
        Dim Mn3 As Double
        Dim Fs As Double
        Dim ctopnt As Double
        Dim cmin As Double = 0.1

        'Concrete code dependent
        Beta1 = CONC_B1(S.Fc, 1)


        Ds = S.D - S.Cbot(0) 'tension steel centroid

        D1 = S.Ctop(0) 'compression steel centroid


        Es = 29000

        yieldflag = False

        PLC = X_PLCentroid_Rect(S)

        ' CT1 is the top bar force at yield less the displaced concrete. c1 is its moment about
        ' the load line, which lies Zc = Ds - PLC - e below the top face, giving the arm Ds - D1 -
        ' PLC - e.
        CT1 = S.AsTop(0) * (S.Fy - 0.85 * S.Fc)

        c1 = CT1 * (Ds - D1 - PLC - e)

        ' C2 is the concrete force per unit of neutral axis depth. CT2 is Es*As*Eu on the bottom
        ' bars times their arm PLC + e below the load line, with the bottom bar strain taken as
        ' Eu*(Ds - c)/c.
        C2 = 0.85 * S.Fc * Beta1 * S.Bf

        CT2 = Es * S.AsBot(0) * Eu * (PLC + e)


        ' Multiplying the moment balance by c clears the 1/c in the bar strain and leaves a cubic
        ' in c. Cn1 comes from the block's arm Zc - Beta1*c/2, Cn2 from C2*Zc, and Cn3 and the
        ' constant Mn3 from the bar terms. All four are divided by the leading coefficient so the
        ' cubic is monic before the root search.
        Cn1 = -C2 * Beta1 / 2
        Zc = Ds - PLC - e
        Cn2 = C2 * Zc
        Cn3 = c1 - CT2


        '2) form cubic
        Mn3 = CT2 * Ds 'constant
        Coeff = Cn1

        'normalize the equation by the leading coefficient
        Cn1 /= Coeff
        Cn2 /= Coeff
        Cn3 /= Coeff
        Mn3 /= Coeff

        ' cmin goes to CUBIC_Bisect with the bracket 0 to Ds; it is at least 0.1 and grows with
        ' Ds, so Ds 100 gives 0.2. E1 reports whether a root was found.
        cmin = Math.Max(cmin, Ds / 500)

        Sol = Mod_Math.CUBIC_Bisect(0, Ds, cmin, Cn1, Cn2, Cn3, Mn3, E1)

        If E1 = True Then

            ' Bottom bar strain from the root. Fs is its elastic force, taken as tension against
            ' the concrete and top bar forces; Go records whether the strain lies between 0.003
            ' and 0.005.
            eT = Eu * (Ds - Sol) / Sol

            If eT > Eu And eT < 0.005 Then
                Go = True
            End If


            Fs = S.AsBot(0) * Es * eT


            C2 = 0.85 * S.Fc * Beta1 * S.Bf * Sol

            Pn2 = C2 + CT1 - Fs

            Mn = Pn2 * e / 12
        Else
            ' With no root, the squash load stands in for Pn.
            Pn2 = Pn_RegionI_RectConc(S)
            Mn = e * Pn2 / 12
        End If


        Pn_RegionII_RectConc = Pn2


    End Function

    ''' <summary>
    ''' Closed-form Pn with both bar layers at yield, for tension-controlled sections. Here m = Fy /
    ''' (0.85 f'c), Dp and C are the bottom and top bar ratios on Bf*Ds, and Z = PLC + e is the
    ''' eccentricity measured from the bottom bars. Pn = 0.85 f'c Bf Ds (A + sqrt(B + R)), with the
    ''' radicand held at zero or more, and Mn is Pn * e / 12.
    ''' </summary>
    Public Function Pn_RegionIII_RectConc(ByRef S As Slab, ByRef e As Double, ByRef Mn As Double) As Double

        'this function determines Pn for Rectangular sections,
        'P is positive in compression

        Dim m As Double
        Dim Dp As Double
        Dim C As Double
        Dim PLC As Double
        Dim Y As Double
        Dim X As Double
        Dim A As Double
        Dim B As Double
        Dim R As Double
        Dim Z As Double
        Dim Pn As Double
        Dim Ds As Double
        Dim D1 As Double

        Ds = S.D - S.Cbot(0) 'tension steel centroid
        D1 = S.Ctop(0) 'compression steel centroid


        PLC = X_PLCentroid_Rect(S)
        m = S.Fy / (0.85 * S.Fc)
        Dp = S.AsBot(0) / (S.Bf * Ds)
        C = S.AsTop(0) / (S.Bf * Ds)
        '1) Cubic constants
        Z = PLC + e
        A = C * (m - 1) - Dp * m + (1 - Z / Ds)
        B = (1 - Z / Ds) ^ 2
        R = 2 * (Z / Ds * (Dp * m - C * m + C) + C * (m - 1) * (1 - D1 / Ds))
        '2) Solve
        Pn = 0.85 * S.Fc * S.Bf * Ds * (A + Math.Sqrt(Math.Max(B + R, 0)))
        Pn_RegionIII_RectConc = Pn

        Mn = Pn * e / 12

    End Function


#End Region

End Module
