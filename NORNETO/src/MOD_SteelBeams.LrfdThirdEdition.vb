Partial Module MOD_SteelBeams

    '====================================================================================================================
    'BELOW ARE SUROUTINES FOR CHECKING STEEL BEAMS BOTH FOR STRENGTH AND COMPUTING THE UNSUPPOERTED LENGTH AND COMPUTING 
    'THE BUCKLING CRITIACAL SECTIONS FOR THE STEEL BEAMS ...........................................................................
    '**********************************************************************************************************************
    'BELOW ARE THE ELEMENTS NEEDED TO CHECK A STEEL BEAM ***************************************************************
    '**********************************************************************************************************************
    Sub LRFD_3_BeamCheck(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String)
        Dim Ivx As Double

        ' A positive P is treated as compression and a negative P as tension. Zero axial load
        ' takes the compression path below.
        Ivx = MyL.P / MyS.A

        Dim fbx As Double, fby As Double
        Dim Section As String, Result As String, Details As String, Eqtn As String

        ' Moments are in k-ft. Times 12 gives k-in, and dividing by S in in^3 gives ksi. Absolute
        ' values are added so that live and dead moments of opposite sign do not cancel. For
        ' example, Mx=50 and MxDL=10 give 720 k-in, and with Sxx=72 that is 10 ksi.
        fbx = (Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL)) * 12 / MyS.Sxx
        fby = (Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)) * 12 / MyS.Syy


        Section = "SECTION: " & MyS.Name & vbCrLf
        If MyS.IsBeam = True Then Section += "Section is W or I beam" & vbCrLf
        If MyS.IsPipe = True Then Section += "Section is pipe" & vbCrLf
        If MyS.IsCustom = True Then Section += "Section is custom" & vbCrLf
        Section += MyS.Section & vbCrLf
        Result = Result & Section & vbCrLf
        Details = "Dead Load Moments: MxDL= " & Math.Round(MyL.MxDL, 2) & " k-ft, MyDL= " & Math.Round(MyL.MyDL, 2) & " k-ft"
        Result = Result & Details & vbCrLf
        Details = Check_KLR(MyS, MyL, MyB)
        Result += Details

        'DETERMINE THE MAX SECTION VALUES... SLENDER, NON COMPACT OR COMPACT
        'COMPRESSED SIDE COMES FIRST.....TENSION SIDE COMES NEXT
        Dim wiSCom As Integer
        ' LRFD_3_IsCompact writes the four classification codes back into MyS through ByRef. It
        ' must run before the report text below and before Fu_Comp_LRFD_3, which read them.
        ' Tension is clamped to zero here.
        wiSCom = LRFD_3_IsCompact(MyS, Math.Max(Ivx, 0), MyS.WebIsCompact, MyS.WebIsCompactB, MyS.FlangeIsCompact, MyS.FlangeIsCompactB)

        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
            Select Case MyS.WebIsCompact
                Case 0 : Details = "Section has compact web in compression"
                Case 1 : Details = "Section has noncompact web in compression"
                Case 2 : Details = "Section has slender web in compression"
            End Select
            Result = Result & Details & vbCrLf
            Select Case MyS.WebIsCompactB
                Case 0 : Details = "Section has compact web in flexure"
                Case 1 : Details = "Section has noncompact web in flexure"
                Case 2 : Details = "Section has slender web in flexure"
            End Select
            Result = Result & Details & vbCrLf

            Select Case MyS.FlangeIsCompact
                Case 0 : Details = "Section has compact flange in compression"
                Case 1 : Details = "Section has noncompact flange in compression"
                Case 2 : Details = "Section has slender flange in compression"
            End Select
            Result = Result & Details & vbCrLf
            Select Case MyS.FlangeIsCompactB
                Case 0 : Details = "Section has compact flange in flexure"
                Case 1 : Details = "Section has noncompact flange in flexure"
                Case 2 : Details = "Section has slender flange in flexure"
            End Select
            Result = Result & Details & vbCrLf
        End If

        If MyS.IsPipe = True Then
            Select Case MyS.WebIsCompact
                Case 0 : Details = "Pipe is compact"
                Case 1 : Details = "Pipe is noncompact"
                Case 2 : Details = "Pipe is slender"
            End Select
            Result = Result & Details & vbCrLf
        End If

        If Ivx >= 0 Then
            Result = Result & "Axial Compression Stress, fa= " & Math.Round(Math.Abs(Ivx), 2) & " ksi" & vbCrLf
        Else
            Result = Result & "Axial Tensile Stress, fa= " & Math.Round(Math.Abs(Ivx), 2) & " ksi" & vbCrLf
        End If

        Result = Result & "Bending Stress in X-X, fbx= " & Math.Round(Math.Abs(fbx), 2) & " ksi" & vbCrLf
        Result = Result & "Bending Stress in Y-Y, fby= " & Math.Round(Math.Abs(fby), 2) & " ksi" & vbCrLf

        'FIRST LETS FIND FA FAIL FY<FEX/Fey OR FY>FE/FEY
        'USE THE MINIMUM Fe...BUT WHAT RATIO OF KL/R TO LOOK AT
        'UNSUPPORTED BEAM LENGTH OF WHAT Lx or Ly (USED TO FIND Lambda-c  
        If Ivx >= 0 Then
            MyB.Fa = Fu_Comp_LRFD_3(MyS, MyB, MyC, Ivx, Eqtn)
            ' Multiplying by A turns the factored stress into a force in kips, which the
            ' interaction check divides P by.
            MyB.Pa = MyB.Fa * MyS.A
            Result = Result & "Ult. Compression Cap. f Pn= " & Math.Round(MyB.Pa, 2) & " k, Eq. " & Eqtn & vbCrLf
        Else
            MyB.Fa = Fu_Tens_LRFD_3(MyS)
            MyB.Pa = MyB.Fa * MyS.A
            Result = Result & "All. Tension Cap f Pn= " & Math.Round(MyB.Pa, 2) & " k" & vbCrLf
        End If

        MyB.MaX = MuX_LRFD_3(MyS, MyB, MyC, Eqtn)
        Result = Result & "Ult. Bending Cap. fMnx= " & Math.Round(MyB.MaX, 2) & " k-ft, Eq. " & Eqtn & vbCrLf
        MyB.MaY = MuY_LRFD_3(MyS, MyB, MyC, Eqtn)
        Result = Result & "Ult. Bending Cap. fMny= " & Math.Round(MyB.MaY, 2) & " k-ft, Eq. " & Eqtn & vbCrLf

        ' The ratio is rounded to 3 decimals before the >1 test, so a raw 1.0004 reports as 1 and
        ' passes. P keeps its sign here, but the interaction takes its absolute value, so tension
        ' uses the same formula against the tension capacity in Pa.
        MyB.StressCheck = Math.Round(Check_SteelBeam_LRFD_3(MyS, MyB, MyC, Eqtn, MyL.P, Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL), Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)), 3)
        ' Only a ratio strictly above 1.0 is reported as not adequate.
        If MyB.StressCheck > 1 Then Details = ">1.0 Section not adequate." Else Details = "<=1.0 Section adequate."
        Result = Result & "Combined Stress Check= " & MyB.StressCheck & " " & Details & " Eq. " & Eqtn & vbCrLf

        MyResult = Result
    End Sub
    ''' <summary>
    ''' Classification codes are 0 compact, 1 noncompact and 2 slender. For beams in compression the
    ''' flange and web codes are only ever 0 or 2. The return value is the worse of the two
    ''' compression codes, and the flexure codes are left out of it.
    ''' </summary>
    Function LRFD_3_IsCompact(ByRef MyS As SteelBeam, fa As Double, ByRef WebIsCompact As Integer, ByRef WebIsCompactB As Integer, ByRef FlangeIsCompact As Integer,
                      ByRef FlangeIsCompactB As Integer) As Integer
        'RETURN A COMPACT, NONCOMPACT OR SLENDER DEPENDING ON SECTION TYPE AND PROPERTIES

        Dim u As Double, v As Double, w As Double, x As Double

        FlangeIsCompact = 0
        WebIsCompact = 0

        If (MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True) Then
            'FIRST FLANGES
            u = MyS.bf / (2 * MyS.tf)
            ' With E=29000 and Fy=50, sqrt(E/Fy)=24.08. The limits are then 13.5 for the
            ' compression flange, 9.15 and 20.0 for the flexural flange, 35.9 for the compression
            ' web, and 90.3 and 137.3 for the flexural web.
            w = 0.56 * (MyS.E / MyS.Fy) ^ 0.5
            If u <= w Then FlangeIsCompact = 0 Else FlangeIsCompact = 2
            w = 0.38 * (MyS.E / MyS.Fy) ^ 0.5
            x = 0.83 * (MyS.E / MyS.Fy) ^ 0.5
            If u <= w Then
                FlangeIsCompactB = 0
            ElseIf u > w And u <= x Then
                FlangeIsCompactB = 1
            ElseIf u > x Then
                FlangeIsCompactB = 2
            End If


            'THEN WEBS
            'BUT COMPATCNESS OF WEBS VARIES ACCRODING TO VARIOUS DEFINITONS OF THE
            'D-WEB DEPTH.. HERE WE USE D-2*k per AISC definition 
            u = (MyS.D - MyS.k * 2) / MyS.tw
            w = 1.49 * (MyS.E / MyS.Fy) ^ 0.5
            If u <= w Then WebIsCompact = 0 Else WebIsCompact = 2
            x = 5.7 * (MyS.E / MyS.Fy) ^ 0.5
            w = 3.75 * (MyS.E / MyS.Fy) ^ 0.5
            If u <= w Then
                WebIsCompactB = 0
            ElseIf u > w And u <= x Then
                WebIsCompactB = 1
            ElseIf u > x Then
                WebIsCompactB = 2
            End If

        End If
        If MyS.IsPipe = True Then
            'NOW FOR PIPES
            u = MyS.D / MyS.tP
            ' Pipe limits use E/Fy without a square root. With Fy=50 these are 63.8, 40.6 and
            ' 179.8.
            v = 0.11 * MyS.E / MyS.Fy
            If u > v Then WebIsCompact = 2 : FlangeIsCompact = 2
            v = 0.07 * MyS.E / MyS.Fy
            w = 0.31 * MyS.E / MyS.Fy
            If u <= v Then
                WebIsCompactB = 0
            ElseIf u > v And u < w Then
                WebIsCompactB = 1
            Else
                WebIsCompactB = 2
            End If
            ' A pipe has no separate flange, so the flange flexure code mirrors the web code.
            FlangeIsCompactB = WebIsCompactB
        End If

        LRFD_3_IsCompact = Math.Max(WebIsCompact, FlangeIsCompact)

    End Function
    Function Fu_Comp_LRFD_3(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, fa As Double, ByRef MyEQ As String) As Double

        Dim Lb As Double
        Dim RlimX As Double, RlimY As Double, RlimZ As Double, RlimBuck As Double
        Dim FaFinal As Double
        Dim L As Double, Lambda As Double, Py, Sl As Double

        'FIRST THING: FIND THE LARGEST SPAN BUT USE IT IN INCHES
        Lb = Math.Max(MyB.Lx, MyB.Ly)
        Lb = Math.Max(Lb, MyB.Lb)
        Lb *= 12

        'Now find the Rlims......
        RlimX = (MyB.Kx * MyB.Lb * 12) / (MyS.rX)
        RlimY = (MyB.Ky * MyB.Ly * 12) / (MyS.rY)
        RlimZ = (MyB.Kx * MyB.Lx * 12) / (MyS.rX)
        RlimBuck = Math.Max(RlimX, RlimY)
        RlimBuck = Math.Max(RlimBuck, RlimZ)

        'FIND LARGEST RATIO OF Kl/r in any direction.......
        L = RlimBuck

        ' The transition slenderness is 4.71*sqrt(E/Fy). With E=29000 and Fy=50, sqrt(580)=24.08,
        ' so the limit is about 113.4.
        Lambda = 4.71 * (MyS.E / MyS.Fy) ^ 0.5
        If L <= Lambda Then
            FaFinal = 2.718281828 ^ (-0.0424 * (MyS.Fy / MyS.E) * L * L) * MyS.Fy
            MyEQ = "LRFD 2nd: C-E2-2"
        Else
            ' 8.655643 equals 0.877 * pi^2, so this is the elastic curve 0.877*pi^2*E/(KL/r)^2.
            ' With E=29000 and KL/r=150 it gives about 11.2 ksi.
            FaFinal = 8.655643059755366 * MyS.E / (L ^ 2)
            MyEQ = "LRFD 2nd: C-E2-3"
        End If
        If MyS.WebIsCompact <= 1 And MyS.FlangeIsCompact <= 1 Then
            ' This is the slenderness parameter, (KL/r)/pi * sqrt(Fy/E). With KL/r=80 and Fy=50 it
            ' is about 1.06, and 0.658^(1.06^2)*50 gives about 31.3 ksi.
            Sl = L / Math.PI * (MyS.Fy / MyS.E) ^ 0.5
            If Sl <= 1.5 Then
                Py = 0.658 ^ (Sl ^ 2) * MyS.Fy
                ' Each curve replaces FaFinal only when it gives a lower stress, so the reported
                ' equation is always the one that governed.
                If Py <= FaFinal Then FaFinal = Py : MyEQ = "LRFD 3rd: E2-2"
            Else
                Py = 0.877 / (Sl ^ 2) * MyS.Fy
                If Py <= FaFinal Then FaFinal = Py : MyEQ = "LRFD 3rd: E2-3"
            End If
        End If

        If MyS.WebIsCompact > 1 Or MyS.FlangeIsCompact > 1 Then
            Sl = L / Math.PI * (MyS.Fy / MyS.E) ^ 0.5
            If Sl <= 1.5 Then
                Py = 0.658 ^ (Sl ^ 2) * MyS.Fy
                If Py <= FaFinal Then FaFinal = Py : MyEQ = "LRFD 2nd: E2-2"
            Else
                Py = 0.877 / (Sl ^ 2) * MyS.Fy
                If Py <= FaFinal Then FaFinal = Py : MyEQ = "LRFD 3rd: E2-3"
            End If

            If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
                Dim wlimSlender As Double, Qs As Double

                'REDUCTION FOR SLENDER WEB... WE SHALL CONSIDER ONLY ONE WAY FOR NOW
                wlimSlender = (MyS.D - 2 * MyS.k) / MyS.tw * Math.Sqrt(MyS.Fy / MyS.E)
                ' Qs scales the whole stress, so it applies only to beam, channel and custom
                ' shapes with a slender compression element.
                Qs = (1 - wlimSlender / 5.7) / 0.74
                FaFinal *= Qs
                MyEQ += ", Slender section App. B5.1"
            End If

        End If
        ' The 0.85 factor is applied last, so it scales whichever curve governed and any
        ' slender-web Qs reduction. The result is a stress in ksi, and the caller multiplies it by
        ' A to get kips.
        Fu_Comp_LRFD_3 = FaFinal * 0.85
    End Function

    Function Fu_Tens_LRFD_3(ByRef MyS As SteelBeam)
        'RETURN MAX TENSILE STRESS FOR THE STEEL BEAM MEMBER
        Fu_Tens_LRFD_3 = MyS.Fy * 0.9

    End Function

    Function MuX_LRFD_3(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String) As Double
        'NOMINAL BENDING CAPACITY OF STEEL BEAMS
        '"LRFD 3rd

        Dim MnX1 As Double, MnX2 As Double, MnXfinal As Double, Mpx As Double, MrX As Double, Lp As Double, Lr As Double
        'used for calcs... do not change
        Dim Fl As Double, Xt As Double, Mnl As Double, LpNC As Double
        Dim ly As Double, Fcr As Double, Fltb As Double, Lm As Double
        Dim rhox As Double, c1 As Double, c2 As Double
        Dim FcrX As Double

        'INITIALIZE CONSTANTS
        ly = 10 ' KSI...LRFD is an average compressive resildual stress 
        ' Fcr is used only in the product Fcr*J inside rhox, c1 and fcr1. It is never used as a
        ' stress limit.
        Fcr = 11200
        Xt = 0.9

        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
            MnX1 = MyS.Zxx * MyS.Fy
            MrX = MyS.Sxx * MyS.Fy
            Fl = MyS.Fy - ly
            MnX2 = (MyS.Sxx * Fl)

            'INITIALIZE CHECKS
            Dim WlamSlen As Double, wp As Double, wr As Double

            WlamSlen = MyS.bf / (2 * MyS.tf)
            wp = 0.38 * (MyS.E / MyS.Fy) ^ 0.5
            wr = 0.83 * (MyS.E / MyS.Fy) ^ 0.5
            'THEN WE INVESTIGATE LATERAL TORSIONAL BUCKLING LTB
            'FIRST WE FIND LP AND LR

            'Cb Constant is for moment that is not constant in member length
            If MyB.Cb = 1 Then
                ' Lp is converted to feet so it can be compared with MyB.Lb, which is in feet.
                ' With rY=2 in and Fy=50, Lp = 1.76*2*24.08 = 84.8 in, or 7.07 ft.
                Lp = 1.76 * MyS.rY * (MyS.E / MyS.Fy) ^ 0.5 : Lp /= 12
                rhox = Math.PI / MyS.Sxx * Math.Sqrt(MyS.E * Fcr * MyS.J * MyS.A / 2)
                c1 = 4 * (MyS.Cw / MyS.Iyy) * (MyS.Sxx / (Fcr * MyS.J)) ^ 2
                c2 = Math.Sqrt(1 + c1 * Fl ^ 2)
                Lr = (MyS.rY * rhox / Fl) * Math.Sqrt(1 + c2) : Lr /= 12
                Mnl = MnX1 - (MnX1 - MnX2) * (WlamSlen - wp) / (wr - wp)
                LpNC = Lp + (Lr - Lp) * (MnX1 - Mnl) / (MnX1 - MnX2)
            Else
                Lp = 1.76 * MyS.rY * (MyS.E / MyS.Fy) ^ 0.5
                Lp /= 12

                Fl = MyS.Fy - ly
                rhox = Math.PI / MyS.Sxx * Math.Sqrt(MyS.E * Fcr * MyS.J * MyS.A / 2)
                c1 = 4 * (MyS.Cw / MyS.Iyy) * (MyS.Sxx / (Fcr * MyS.J)) ^ 2
                c2 = Math.Sqrt(1 + c1 * Fl ^ 2)
                Lr = (MyS.rY * rhox / Fl) * Math.Sqrt(1 + c2)
                Lr /= 12

                'NOW THE INTERCEPT POINT
                Lm = Lp + (Lr - Lp) * Xt * MnX1 * (MyB.Cb - 1) / (MyB.Cb * (Xt * MnX1 - Xt * MnX2))
                If Lm > Lr Then
                    c2 = Math.Sqrt(1 + c1 * (MnX1 / (MyB.Cb * MyS.Sxx)) ^ 2)
                    Lm = MyB.Cb * MyS.Sxx * MyS.rY * rhox / MnX1 * Math.Sqrt(1 + c2)
                End If

                'NOW THE INTERMEDIATE LENGTHS FOR NON COMPACT SECTIONS
                Mnl = MnX1 - (MnX1 - MnX2) * (WlamSlen - wp) / (wr - wp)
                LpNC = Lp + (Lr - Lp) * (MnX1 - Mnl) / (MnX1 - MnX2)
                Fltb = LpNC + (Lr - Lp) * (Mnl * (MyB.Cb - 1) / (MyB.Cb * (MnX1 - MnX2)))
                If Fltb > Lr Then Fltb = Lm

            End If

            ' The compact branch needs both flexure codes at 0. Otherwise the noncompact branch
            ' runs. Every later limit-state check only lowers MnXfinal, so
            ' the smallest capacity governs and MyEQ names that limit state.
            If (MyS.WebIsCompactB = 0 And MyS.FlangeIsCompactB = 0) Then
                If MyB.Lb <= Lr Then
                    ' Capacity is interpolated linearly from Zx*Fy at Lp down to Sx*Fl at Lr,
                    ' multiplied by Cb, and capped at Zx*Fy. All lengths here are in feet.
                    FcrX = MyB.Cb * (MnX1 - (MnX1 - MnX2) * (MyB.Lb - Lp) / (Lr - Lp))
                    MnXfinal = Math.Min(FcrX, MnX1)
                    MyEQ = "LRFD 3rd: F1-2 Compact Lb<= Lr= " & Math.Round(Lr, 2) & " ft"
                ElseIf MyB.Lb > Lr Then
                    Dim fcr1 As Double

                    ' The unbraced length is converted to inches here, because E, Iyy, Cw and J
                    ' are in inch units.
                    fcr1 = (MyS.E * MyS.Iyy * Fcr * MyS.J) + (MyS.Iyy * MyS.Cw * ((Math.PI * MyS.E) / (MyB.Lb * 12)) ^ 2)
                    FcrX = MyB.Cb * (Math.PI / (MyB.Lb * 12)) * Math.Sqrt(fcr1)
                    MyEQ = "LRFD 3rd: F1-13 Compact Lb> Lr= " & Math.Round(Lr, 2) & " ft"
                    MnXfinal = Math.Min(FcrX, MnX1)  'Limited by yielding
                End If
            Else
                If MyB.Lb <= Lr Then
                    FcrX = MyB.Cb * (MnX1 - (MnX1 - MnX2) * (MyB.Lb - LpNC) / (Lr - LpNC))
                    MnXfinal = Math.Min(FcrX, MnX1)
                    MyEQ = "LRFD 3rd: F1-2 Non Compact Lb<= Lr= " & Math.Round(Lr, 2) & " ft"
                ElseIf MyB.Lb > Lr Then
                    Dim fcr1 As Double
                    fcr1 = (MyS.E * MyS.Iyy * Fcr * MyS.J) + (MyS.Iyy * MyS.Cw * ((Math.PI * MyS.E) / (MyB.Lb * 12)) ^ 2)
                    FcrX = MyB.Cb * (Math.PI / (MyB.Lb * 12)) * Math.Sqrt(fcr1)
                    MyEQ = "LRFD 3rd: F1-13Non Compact Lb> Lr= " & Math.Round(Lr, 2) & " ft"
                    MnXfinal = Math.Min(FcrX, MnX1)  'Limited by yielding
                End If
            End If

            'AISC 'F1-4 lateral torsional 
            WlamSlen = MyB.Lb * 12 / MyS.rY
            wp = 1.76 * (MyS.E / MyS.Fy) ^ 0.5
            wr = rhox / Fl * Math.Sqrt(1 + Math.Sqrt(1 + c1 * Fl ^ 2))
            If wp < WlamSlen And WlamSlen <= wr Then
                FcrX = MyB.Cb * (MnX1 - (MnX1 - MnX2) * (WlamSlen - wp) / (wr - wp))
                If FcrX < MnXfinal Then
                    MyEQ = "LRFD 3rd: Eq. MnX A-F1-2 Lat. Torsional Buckling"
                    MnXfinal = FcrX
                End If
            End If


            If WlamSlen > wr Then
                Mpx = MyB.Cb * rhox * Math.Sqrt(2) / WlamSlen * Math.Sqrt(1 + rhox * rhox * c1 / (2 * WlamSlen ^ 2))
                FcrX = Mpx * MyS.Sxx
                If FcrX < MnXfinal Then MyEQ = "LRFD 3rd: Eq. MnX A-F1-4 Lat. Torsional Buckling" : MnXfinal = FcrX
            End If


            'LOCAL BUCKLING OF FLANGES ON F1-2 and 3 
            WlamSlen = MyS.bf / (2 * MyS.tf)
            wp = 0.38 * (MyS.E / MyS.Fy) ^ 0.5  'this is the LRFD Lamda P limit for Non compact flanges
            ' Lambda-r uses Fl rather than Fy, so it is larger than the 0.83*sqrt(E/Fy) used for
            ' classification.
            wr = 0.83 * (MyS.E / Fl) ^ 0.5    'LamdaR of Flanges..'Fl'yield zone stress
            If wp < WlamSlen And WlamSlen <= wr Then
                FcrX = MyB.Cb * (MnX1 - (MnX1 - MnX2) * (WlamSlen - wp) / (wr - wp))
                If FcrX < MnXfinal Then
                    MyEQ = "LRFD 3rd: Eq. MnX A-F1-2 Local Flange Buckling"
                    MnXfinal = FcrX
                End If
            End If

            'THEN SLENDER FLANGES AISC (F1-4 Local Flange Buckling)
            If WlamSlen > wr Then
                Mpx = 0.69 * MyS.E / (WlamSlen ^ 2)
                FcrX = Mpx * MyS.Sxx
                If FcrX < MnXfinal Then MyEQ = "LRFD 3rd: Eq. MnX A-F1-4 Local Flange Buckling" : MnXfinal = FcrX
            End If

            'NOW FOR WEBS
            WlamSlen = (MyS.D - 2 * MyS.k) / MyS.tw
            wp = 3.76 * (MyS.E / MyS.Fy) ^ 0.5    'this is the LRFD Lamda P limit for Non compact webs
            wr = 5.7 * (MyS.E / Fl) ^ 0.5    'LamdaR of webs..'Fl'yield zone stress
            If wp < WlamSlen And WlamSlen <= wr Then
                FcrX = MyB.Cb * (MnX1 - (MnX1 - MnX2) * (WlamSlen - wp) / (wr - wp))
                If FcrX < MnXfinal Then MyEQ = "LRFD 3rd: Eq. MnX A-F1-2 Local Web Buckling" : MnXfinal = FcrX
            End If

        End If
        If MyS.IsPipe = True Then
            'AISC F8 pg 16.2487 (Can be used with inches v lb)
            Dim Pt As Double, PTL As Double, PTp As Double

            Pt = MyS.D / MyS.tP
            PTp = 0.0714 * MyS.E / MyS.Fy
            PTL = 0.309 * MyS.E / MyS.Fy
            FcrX = 0.448 * MyS.E / MyS.Fy

            ' A pipe with D/t above 0.448*E/Fy gets zero bending capacity.
            If Pt > FcrX Then
                MnXfinal = 0
                MyEQ = "LRFD 3rd: Pipe Section Lamda>limit Lamda Pg. 16.2-4"
            ElseIf Pt <= PTp Then
                MnXfinal = MyS.Fy * MyS.Zxx
                MyEQ = "LRFD 3rd: Mnx Lamda < LamdaP Eq 5.1-1 pg 16.2-6"
            ElseIf Pt > PTp And Pt <= PTL Then
                MnXfinal = (0.0207 * MyS.E / (MyS.D * MyS.Fy / MyS.tP) + 1) * MyS.Fy * MyS.Sxx
                MyEQ = "LRFD 3rd: Mnx LamdaP < Lamda < LamdaR Eq 5.1-2 pg 16.2-6"
            ElseIf Pt > PTL And Pt <= FcrX Then
                MnXfinal = 0.33 * MyS.E * MyS.Sxx / (MyS.D / MyS.tP)
                MyEQ = "LRFD 3rd: Mnx Lamda > LamdaR Eq 5.1-3 pg 16.2-7"
            End If
        End If

        'NOW CONVERT TO ft
        MuX_LRFD_3 = MyC.RbX * MnXfinal / 12

    End Function

    Function MuY_LRFD_3(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String) As Double
        'NOMINAL BENDING CAPACITY OF STEEL BEAMS
        ''LRFD 3rd
        Dim MnY1 As Double, MnY2 As Double, MpY As Double
        Dim Fl As Double, ly As Double, Fcr As Double
        Dim FcrY As Double, FcrF As Double

        'Cb is the moment gradient compensation factor. Commonly used bending equation f=m/s
        'applies only to the situation in which bending moment is uniform along the beam's length. In reality however
        'most beams are acted on by loads that create a bending moment that varies along the length of the beam
        'Cb is a simple modifier allowing for a straight line variation of moemnt along a beam's length that is
        'considered a reasonable approximation in many construction projects.. Cb =1 is worst case.
        ly = 10    ' KSI...LRFD UPPER LIMIT ON COMPRESSIVE RESLD STRESS
        Fcr = 11200

        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
            'BASE CAPACITIES
            MpY = Math.Max(MyS.Zyy, MyS.Syy) * MyS.Fy
            Dim deRate As Double
            deRate = 1

            MnY2 = deRate * MyS.Fy * MyS.Syy
            Fl = MyS.Fy - ly

            Dim MylamSlene As Double, MyWylamSlene As Double, wpy As Double, wry As Double

            MylamSlene = MyS.bf / (2 * MyS.tf)
            wpy = 0.38 * (MyS.E / MyS.Fy) ^ 0.5    'this is the LRFD Lamda P limit for Non compact Fl
            wry = 0.83 * (MyS.E / Fl) ^ 0.5    'LamdaR of Flanges..'Fl'yield zone stress

            MnY1 = MpY
            MyEQ = "LRFD 3rd: Mny = Mpz Lamda < LamdaP"

            If wpy < MylamSlene And MylamSlene <= wry Then
                FcrY = MyB.Cb * (MpY - (MpY - MnY2) * (MylamSlene - wpy) / (wry - wpy))
                If FcrY < MnY1 Then MyEQ = "LRFD 3rd: Eq. Mny A-F1-2 Local Flange Buckling" : MnY1 = FcrY
            End If

            'THEN SLENDER FLANGES AISC (F1-4 Local Flange Buckling)
            If MylamSlene > wry Then
                FcrF = 0.69 * MyS.E / MylamSlene ^ 2
                FcrY = FcrF * MyS.Syy
                If FcrY < MnY1 Then MyEQ = "LRFD 3rd: Eq. Mny A-F1-4 Local Flange Buckling" : MnY1 = FcrY
            End If

            'NOW FOR WEB IN Y-Y...........
            If MyS.Section.Substring(0, 2).ToUpper <> "HP" Then
                MyWylamSlene = (MyS.D - 2 * MyS.k) / MyS.tw
                wpy = 3.76 * (MyS.E / MyS.Fy) ^ 0.5    'this is the LRFD Lamda P limit for Non compact Webs
                wry = 5.7 * (MyS.E / Fl) ^ 0.5    'LamdaR of Webs..'Fl'yield zone stress

                If wpy < MyWylamSlene And MyWylamSlene <= wry Then
                    FcrY = MyB.Cb * (MpY - (MpY - MnY2) * (MyWylamSlene - wpy) / (wry - wpy))
                    If FcrY < MnY1 Then MyEQ = "LRFD 3rd: Eq. MnX A-F1-2 Local Web Buckling" : MnY1 = FcrY
                End If
                ' This appends a second line to the equation label, and the caller prints it as
                ' is.
                MyEQ = MyEQ & vbCrLf & "LOCAL WEB BUCKLING IN Y-Y EXAMINED"
            Else
                MyEQ = MyEQ & vbCrLf & "LOCAL WEB BUCKLING IN Y-Y DOES NOT APPLY HP-SECTION"
            End If

            '** FOR HP SHAPE THERE IS NO WEB BUCKLING LIMITATION IN THE Y-Y COMPRESSION STATE

        End If

        If MyS.IsPipe = True Then
            'AISC F8 pg 16.2487 (Can be used with inches v lb)
            Dim Pt As Double, PTL As Double, PTp As Double

            Pt = MyS.D / MyS.tP
            PTp = 0.0714 * MyS.E / MyS.Fy
            PTL = 0.309 * MyS.E / MyS.Fy
            FcrY = 0.448 * MyS.E / MyS.Fy

            If Pt > FcrY Then
                MnY1 = 0
                MyEQ = "LRFD 3rd: Pipe Section Lamda>limit Lamda Pg. 16.2-4"
            ElseIf Pt <= PTp Then
                MnY1 = MyS.Fy * MyS.Zyy
                MyEQ = "LRFD 3rd: Mny Lamda < LamdaP Eq 5.1-1 pg 16.2-6"
            ElseIf Pt > PTp And Pt <= PTL Then
                MnY1 = (0.0207 * MyS.E / (MyS.D * MyS.Fy / MyS.tP) + 1) * MyS.Fy * MyS.Syy
                MyEQ = "LRFD 3rd: Mny LamdaP < Lamda < LamdaR Eq 5.1-2 pg 16.2-6"
            ElseIf Pt > PTL And Pt <= FcrY Then
                MnY1 = 0.33 * MyS.E * MyS.Syy / (MyS.D / MyS.tP)
                MyEQ = "LRFD 3rd: Mny Lamda > LamdaR Eq 5.1-3 pg 16.2-7"
            End If
        End If

        'NOW CONVERT TO ft              
        MuY_LRFD_3 = MyC.RbY * MnY1 / 12

    End Function

    Function Check_SteelBeam_LRFD_3(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String, P As Double, Mx As Double, Myy As Double) As Double

        'Strength not allowable stress is used to evaluate maximum 
        'affects of load on structural Section .... 

        'FIRST FIND OUT THE RATIOS OF CAPACITIES BY WHICH WE ARE PRESENTLY LOADED
        'TO WE HAVE IN COMPRESSION AXIAL, Mx AND My THEN DO INTERACTION BETWEWEN
        'THOSE RATIOS 

        Dim Py As Double
        Dim Irx As Double, Iry As Double, Rx As Double, Ry As Double
        Dim KXc As Double, KYc As Double

        Py = MyS.A * MyS.Fy
        Irx = Math.Abs(P / MyS.A)
        Iry = Math.Abs(Mx * 12 / MyS.Sxx)
        Rx = Math.Abs(Myy * 12 / MyS.Syy)

        ' All three ratios use absolute values. Moments stay in k-ft against capacities in k-ft,
        ' and P in kips is compared with Pa in kips.
        KXc = Math.Abs(P / MyB.Pa)    'Pa is the allowable in Comp
        KYc = Math.Abs(Mx) / MyB.MaX
        Ry = Math.Abs(Myy) / MyB.MaY
        If KXc >= 0.2 And KXc <= 1 Then
            ' When the axial ratio is between 0.2 and 1 the formula is P + 8/9*(Mx + My). For
            ' example, 0.4 + 8/9*(0.3 + 0.1) = 0.756.
            Check_SteelBeam_LRFD_3 = KXc + 8 * (KYc) / 9 + 8 * (Ry) / 9
            MyEQ = "Pu/f Pn>= 0.2 LRFD-3 H1-1a"
        ElseIf KXc < 0.2 Then
            ' When the axial ratio is below 0.2 it is halved and the bending ratios are added in
            ' full. For example, 0.1/2 + 0.3 + 0.1 = 0.45.
            Check_SteelBeam_LRFD_3 = KXc / 2 + (KYc) + (Ry)
            MyEQ = "Pu/f Pn< 0.2 LRFD-3 H1-1b"
        Else
            ' When the axial ratio is above 1 the ratios are simply summed. The result exceeds 1
            ' anyway, and the label flags the axial overload.
            Check_SteelBeam_LRFD_3 = KXc + KYc + Ry
            MyEQ = "WARNING: AXIAL FORCE EXCEEDS MAX. ALLOWABLE"

        End If

    End Function

    '**********************************************************************************************************************
    'END ABOVE CODE IS FOR LRFD 3RD EDITION  ***************************************************************************
    'BELOW ARE THE ELEMENTS NEEDED TO CHECK A STEEL BEAM UNDER AASHTO STANDARD SPECIFICATIONS **************************
    'THIS IS 16TH EDITION AASHTO ALLOWABLE STRESS METHOD WITH COMPACTNESS CRITERA FROM THE 2007 AASHTO LRFD 4TH
    '**********************************************************************************************************************
    Sub AASHTO_ALL_BeamCheck(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String)


        Dim Ivx As Double

        Ivx = MyL.P / MyS.A 'ASSUME AXIAL IS SAME ACROSS SECTION FOR NOW


        Dim fbx As Double, fby As Double
        Dim Section As String, Result As String, Details As String, Eqtn As String

        fbx = (Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL)) * 12 / MyS.Sxx
        fby = (Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)) * 12 / MyS.Syy


        Section = "SECTION: " & MyS.Name & vbCrLf
        If MyS.IsBeam = True Then Section += "Section is W or I beam" & vbCrLf
        If MyS.IsPipe = True Then Section += "Section is pipe" & vbCrLf
        If MyS.IsCustom = True Then Section += "Section is custom" & vbCrLf
        Section += MyS.Section & vbCrLf
        Result = Result & Section & vbCrLf
        Details = "Dead Load Moments: MxDL= " & Math.Round(MyL.MxDL, 2) & " k-ft, MyDL= " & Math.Round(MyL.MyDL, 2) & " k-ft"
        Result = Result & Details & vbCrLf

        'DETERMINE THE MAX SECTION VALUES... SLENDER, NON COMPACT OR COMPACT
        'COMPRESSED SIDE COMES FIRST.....TENSION SIDE COMES NEXT
        Dim wiSCom As Integer
        ' Only the two compression codes are passed here, so this report prints a single web line
        ' and a single flange line. The flexure codes from the LRFD path are not refreshed.
        wiSCom = ASD_IsCompact(MyS, Math.Max(Ivx, 0), MyS.WebIsCompact, MyS.FlangeIsCompact)

        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
            Select Case MyS.WebIsCompact
                Case 0 : Details = "Section has compact web"
                Case 1 : Details = "Section has noncompact web"
                Case 2 : Details = "Section has slender web"
            End Select
            Result = Result & Details & vbCrLf

            Select Case MyS.FlangeIsCompact
                Case 0 : Details = "Section has compact flange"
                Case 1 : Details = "Section has noncompact flange"
                Case 2 : Details = "Section has slender flange"
            End Select
            Result = Result & Details & vbCrLf
        End If

        If MyS.IsPipe = True Then
            Select Case MyS.WebIsCompact
                Case 0 : Details = "Pipe is compact"
                Case 1 : Details = "Pipe is noncompact"
                Case 2 : Details = "Pipe is slender"
            End Select
            Result = Result & Details & vbCrLf
        End If
        Details = Check_KLR(MyS, MyL, MyB)
        Result += Details

        If Ivx >= 0 Then
            Result = Result & "Axial Compression Stress, fa= " & Math.Round(Math.Abs(Ivx), 2) & " ksi" & vbCrLf
        Else
            Result = Result & "Axial Tensile Stress, fa= " & Math.Round(Math.Abs(Ivx), 2) & " ksi" & vbCrLf
        End If

        Result = Result & "Bending Stress in X-X, fbx= " & Math.Round(Math.Abs(fbx), 2) & " ksi" & vbCrLf
        Result = Result & "Bending Stress in Y-Y, fby= " & Math.Round(Math.Abs(fby), 2) & " ksi" & vbCrLf

        'FIRST LETS FIND FA FAIL FY<FEX/Fey OR FY>FE/FEY
        'USE THE MINIMUM Fe...BUT WHAT RATIO OF KL/R TO LOOK AT
        'UNSUPPORTED BEAM LENGTH OF WHAT Lx or Ly (USED TO FIND Lambda-c  
        If Ivx >= 0 Then
            'Note in asd we do not specify the efficiency factor of .85 in fa for caping the final Fa
            MyB.Fa = Fa_Comp_AASHTO_ALL(MyS, MyB, MyC, 2.12, Eqtn)
            Result = Result & "All. Compression Fa= " & Math.Round(MyB.Fa, 2) & " ksi, Eq. " & Eqtn & vbCrLf
        Else
            MyB.Fa = Fa_Tens_AASHTO_ALL(MyS, MyB, MyC)
            Result = Result & "All. Tension Fa= " & Math.Round(MyB.Fa, 2) & " ksi" & vbCrLf
        End If

        MyB.Fbx = FbX_AASHTO_ALL(MyS, MyB, MyC, Eqtn)
        Result = Result & "All. Bending Fbx= " & Math.Round(MyB.Fbx, 2) & " ksi, Eq. " & Eqtn & vbCrLf
        MyB.Fby = FbY_AASHTO_ALL(MyS, MyB, MyC, Eqtn)
        Result = Result & "All. Bending Fby= " & Math.Round(MyB.Fby, 2) & " ksi, Eq. " & Eqtn & vbCrLf

        MyB.StressCheck = Math.Round(Check_SteelBeam_AASHTO_ALL(MyS, MyB, MyC, Eqtn, MyL.P, Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL), Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)), 3)
        If MyB.StressCheck > 1 Then Details = ">1.0 Section not adequate." Else Details = "<=1.0 Section adequate."
        Result = Result & "Combined Stress Check= " & MyB.StressCheck & " " & Details & " Eq. " & Eqtn & vbCrLf

        MyResult = Result
    End Sub


End Module
