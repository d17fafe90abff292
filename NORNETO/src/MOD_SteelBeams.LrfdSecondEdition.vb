' Checks a steel member for combined axial load and two-way bending with LRFD 2nd-edition
' equations, and builds a text report. LRFD_2_BeamCheck runs the sequence: section and stress
' lines, slenderness warnings from Check_KLR, then LRFD_2_IsCompact, which writes web and flange
' classes (0 compact, 1 noncompact, 2 slender) back into the SteelBeam. Fu_Comp_LRFD_2, Mux_LRFD_2
' and Muy_LRFD_2 read those classes, and their capacities are stored in the Beam_Check as Pa, MaX
' and MaY. Check_SteelBeam_LRFD_2 divides demands by these stored values, so it must run last.
' Lengths arrive in feet and are multiplied by 12 for inches; moments are in k-ft.
Imports NORNETO.MOD_Loads

Partial Module MOD_SteelBeams


    ''' <summary>
    ''' Returns a text of warnings, which is empty when both ratios are within limits. Lengths in
    ''' feet are multiplied by 12 to match rX and rY. A zero or positive MyL.P is treated as
    ''' compression and tested against 200; a negative one is tested against 300. For example, Kx=1,
    ''' Lx=20 ft and rX=1 in give 240, which warns only under compression.
    ''' </summary>
    Public Function Check_KLR(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check)

        Dim kLy, klx As Double
        Check_KLR = ""
        Try
            klx = MyB.Kx * MyB.Lx * 12 / MyS.rX
            kLy = MyB.Ky * MyB.Ly * 12 / MyS.rY
        Catch ex As Exception
            ' Zeroed ratios pass both limit tests below, so the error line is the only output when
            ' the calculation throws.
            klx = 0 : kLy = 0
            Check_KLR = Check_KLR & "ERROR: KL/r could not be calculated r=0" & vbCrLf
        End Try

        If MyL.P >= 0 Then
            If klx > 200 Then Check_KLR = Check_KLR & "SLENDERNESS WARNING: For Compression Kx Lx /rX  = " & Math.Round(klx, 1) & " > 200" & vbCrLf
            If kLy > 200 Then Check_KLR = Check_KLR & "SLENDERNESS WARNING: For Compression Ky Ly /rY  = " & Math.Round(kLy, 1) & " > 200" & vbCrLf
        Else
            If klx > 300 Then Check_KLR = Check_KLR & "SLENDERNESS WARNING: Kx Lx /rX  = " & Math.Round(klx, 1) & " > 300" & vbCrLf
            If kLy > 300 Then Check_KLR = Check_KLR & "SLENDERNESS WARNING: Ky Ly /rY  = " & Math.Round(kLy, 1) & " > 300" & vbCrLf
        End If
    End Function
    ''' <summary>
    ''' Builds the whole report into MyResult. Through ByRef it also fills MyB.Fa, Pa, MaX, MaY and
    ''' StressCheck, and the compactness fields of MyS. The sign of MyL.P selects compression or
    ''' tension capacity.
    ''' </summary>
    Public Sub LRFD_2_BeamCheck(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String)

        ' Positive fa means compression throughout this routine; a negative value switches both
        ' the capacity and the wording to tension.
        Dim fa As Double = MyL.P / MyS.A
        Dim lIsComp As Integer, EQ, Comment, Result As String
        ' The reported bending stress adds the absolute values of MyL.Mx and MyL.MxDL, converts
        ' k-ft to k-in with the factor 12, and divides by the section modulus.
        Dim fbxDL As Double = (Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL)) * 12 / MyS.Sxx
        Dim fbyDL As Double = (Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)) * 12 / MyS.Syy

        Comment = "SECTION: " & MyS.Name & vbCrLf
        If MyS.IsBeam = True Then Comment = Comment & "Section is W or I beam" & vbCrLf
        If MyS.IsPipe = True Then Comment = Comment & "Section is pipe" & vbCrLf
        If MyS.IsCustom = True Then Comment = Comment & "Section is custom" & vbCrLf
        Comment = Comment & MyS.Section & vbCrLf
        Result = Result & Comment & vbCrLf
        Comment = "Dead Load Moments: MxDL= " & Math.Round(MyL.MxDL, 2) & " k-ft, MyDL= " & Math.Round(MyL.MyDL, 2) & " k-ft"
        Result = Result & Comment & vbCrLf
        'KL/R
        Comment = Check_KLR(MyS, MyL, MyB)
        Result = Result & Comment

        ' Tensile stress is floored at zero so it cannot enlarge the web compact limit in
        ' LRFD_2_IsCompact. The classes it stores on MyS are what every capacity function below
        ' reads.
        lIsComp = LRFD_2_IsCompact(MyS, Math.Max(fa, 0), MyS.WebIsCompact, MyS.FlangeIsCompact, MyS.FlangeIsCompactB)
        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
            Select Case MyS.WebIsCompact
                Case 0 : Comment = "Section has compact web"
                Case 1 : Comment = "Section has noncompact web"
                Case 2 : Comment = "Section has slender web"
            End Select
            Result = Result & Comment & vbCrLf
            Select Case MyS.FlangeIsCompact
                Case 0 : Comment = "Section has compact flange in compression"
                Case 1 : Comment = "Section has noncompact flange in compression"
                Case 2 : Comment = "Section has slender flange in compression"
            End Select
            Result = Result & Comment & vbCrLf
            Select Case MyS.FlangeIsCompactB
                Case 0 : Comment = "Section has compact flange in flexure"
                Case 1 : Comment = "Section has noncompact flange in flexure"
                Case 2 : Comment = "Section has slender flange in flexure"
            End Select
            Result = Result & Comment & vbCrLf
        End If

        ' For pipes only WebIsCompact is reported, because LRFD_2_IsCompact sets the web and
        ' flange classes together for a pipe.
        If MyS.IsPipe = True Then
            Select Case MyS.WebIsCompact
                Case 0 : Comment = "Pipe is compact"
                Case 1 : Comment = "Pipe is noncompact"
                Case 2 : Comment = "Pipe is slender"
            End Select
            Result = Result & Comment & vbCrLf
        End If
        If fa >= 0 Then
            Result = Result & "Axial Compression Stress, fa= " & Math.Round(Math.Abs(fa), 2) & " ksi" & vbCrLf
        Else
            Result = Result & "Axial Tensile Stress, fa= " & Math.Round(Math.Abs(fa), 2) & " ksi" & vbCrLf
        End If
        Result = Result & "Bending Stress in X-X, fbx= " & Math.Round(Math.Abs(fbxDL), 2) & " ksi" & vbCrLf
        Result = Result & "Bending Stress in Y-Y, fby= " & Math.Round(Math.Abs(fbyDL), 2) & " ksi" & vbCrLf

        ' Capacity is first found per unit area (MyB.Fa, in ksi) and then multiplied by the area
        ' to give kips.
        If fa >= 0 Then
            'compression
            MyB.Fa = Fu_Comp_LRFD_2(MyS, MyB, MyC, EQ)
            MyB.Pa = MyB.Fa * MyS.A
            Result = Result & "Ult. Compression Cap. f Pn= " & Math.Round(MyB.Pa, 2) & " k, Eq. " & EQ & vbCrLf
        Else
            'tension
            MyB.Fa = Fu_Tens_LRFD_2(MyS)
            MyB.Pa = MyB.Fa * MyS.A
            Result = Result & "All. Tension Cap f Pn= " & Math.Round(MyB.Pa, 2) & " k" & vbCrLf
        End If
        ' EQ is overwritten by each capacity call, so each report line is written right after its
        ' call. MaX and MaY must be set before Check_SteelBeam_LRFD_2 divides by them.
        MyB.MaX = Mux_LRFD_2(MyS, MyB, MyC, EQ)
        Result = Result & "Ult. Bending Cap. fMnx= " & Math.Round(MyB.MaX, 2) & " k-ft, Eq. " & EQ & vbCrLf
        MyB.MaY = Muy_LRFD_2(MyS, MyB, MyC, EQ, MyS.WebIsCompact, MyS.FlangeIsCompactB)
        Result = Result & "Ult. Bending Cap. fMny= " & Math.Round(MyB.MaY, 2) & " k-ft, Eq. " & EQ & vbCrLf
        ' The moments passed here are the same summed absolute values used for fbx and fby. The
        ' ratio is rounded to three places before the 1.0 comparison.
        MyB.StressCheck = Math.Round(Check_SteelBeam_LRFD_2(MyS, MyB, MyC, EQ, MyL.P, Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL), Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)), 3)
        If MyB.StressCheck > 1 Then Comment = ">1.0 Section not adequate." Else Comment = "<=1.0 Section adequate."
        Result = Result & "Combined Stress Check= " & MyB.StressCheck & " " & Comment & " Eq. " & EQ & vbCrLf
        MyResult = Result

    End Sub
    ''' <summary>
    ''' Classifies the flange, once as a compression element and once in flexure, and the web, by
    ''' comparing width-to-thickness ratios against limits scaled by 1/sqrt(Fy). It writes 0, 1 or 2
    ''' into the ByRef arguments. With Fy=50 the flange limits are 9.19, 13.43 and
    ''' 141/sqrt(40)=22.3, so bf/2tf=12 gives class 1 for both flange fields.
    ''' </summary>
    Public Function LRFD_2_IsCompact(ByRef MyS As SteelBeam, fa As Double, ByRef WebIsCompact As Integer, ByRef FlangeIsCompact As Integer, ByRef FlangeIsCompactB As Integer) As Integer

        Dim lam, lamf, lamr, lamP As Double

        ' Both start as compact, so a section matched by neither branch below keeps class 0 for
        ' these two.
        FlangeIsCompact = 0 : WebIsCompact = 0
        'Flange
        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then

            lam = MyS.bf / (2 * MyS.tf)
            lamP = 65 / MyS.Fy ^ 0.5
            lamr = 95 / MyS.Fy ^ 0.5
            lamf = 141 / (MyS.Fy - 10) ^ 0.5
            If lam <= lamP Then FlangeIsCompact = 0
            If lam > lamP And lam <= lamr Then FlangeIsCompact = 1
            If lam > lamr Then FlangeIsCompact = 2

            If lam <= lamP Then FlangeIsCompactB = 0
            If lam > lamP And lam <= lamf Then FlangeIsCompactB = 1
            If lam > lamf Then FlangeIsCompactB = 2

            'Web
            lam = (MyS.D - 2 * MyS.k) / MyS.tw
            ' At a low axial ratio the compact limit shrinks as fa grows. With Fy=50 and fa=5,
            ' fa/Fy is 0.1 and lamP is 640*(1-0.374)/7.07 = 56.7, against 90.5 with no axial load.
            Select Case fa / MyS.Fy
                Case Is <= 0.16
                    lamP = 640 * (1 - 3.74 * fa / MyS.Fy) / (MyS.Fy ^ 0.5)
                    If lam <= lamP Then WebIsCompact = 0 Else WebIsCompact = 1
                ' In the higher axial range the web class is assigned twice. The second test, T/tw
                ' against 760/sqrt(Fy), decides the stored value and can give only 0 or 2.
                Case Is > 0.16
                    lamr = 257 / MyS.Fy ^ 0.5
                    If lam <= lamr Then WebIsCompact = 0 Else WebIsCompact = 1
                    lam = MyS.T / MyS.tw
                    lamr = 760 / MyS.Fy ^ 0.5
                    If lam <= lamr Then WebIsCompact = 0 Else WebIsCompact = 2
            End Select
        End If
        ' A pipe compares D/tP with 3330/Fy (66.6 at Fy=50) and gets one class, compact or
        ' slender, for both web and flange.
        If MyS.IsPipe = True Then
            lam = MyS.D / MyS.tP
            lamP = 3330 / MyS.Fy
            If lam <= lamP Then WebIsCompact = 0 : FlangeIsCompact = 0 Else WebIsCompact = 2 : FlangeIsCompact = 2
        End If
        ' The returned value is the largest of the three classes, so any slender element makes the
        ' result 2.
        LRFD_2_IsCompact = Math.Max(WebIsCompact, FlangeIsCompact)
        LRFD_2_IsCompact = Math.Max(LRFD_2_IsCompact, FlangeIsCompactB)
    End Function
    ''' <summary>
    ''' Returns the design compressive stress in ksi. It takes a critical stress Fcr from the
    ''' largest KL/r, may reduce it for slender elements, and then applies the factor 0.85. MyEQ
    ''' receives the label of the governing equation.
    ''' </summary>
    Public Function Fu_Comp_LRFD_2(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String) As Double
        Dim Lb, KLb, KLx, KLy, KL As Double
        Dim FeP1, FeP2, FeP3 As Double
        Dim Fcr As Double

        Lb = Math.Max(MyB.Lx, MyB.Ly)
        Lb = Math.Max(Lb, MyB.Lb)
        Lb = Lb * 12
        ' The governing slenderness is the largest of Kx*Lb/rX, Ky*Ly/rY and Kx*Lx/rX, with
        ' lengths converted from feet to inches.
        KLb = MyB.Kx * MyB.Lb * 12 / MyS.rX
        KLy = MyB.Ky * MyB.Ly * 12 / MyS.rY
        KLx = MyB.Kx * MyB.Lx * 12 / MyS.rX
        KLb = Math.Max(KLb, KLy)
        KLb = Math.Max(KLb, KLx)
        KL = KLb
        ' FeP1 is first the slenderness limit that chooses between the exponential and
        ' inverse-square expressions, and later holds a stress. With E=29000 and Fy=50 the limit
        ' is 4.71*24.08 = 113.4.
        FeP1 = 4.71 * (MyS.E / MyS.Fy) ^ 0.5
        If KL <= FeP1 Then
            Fcr = 2.718281828 ^ (-0.0424 * (MyS.Fy / MyS.E) * KL * KL) * MyS.Fy
            MyEQ = "LRFD 2nd: C-E2-2"
        Else
            Fcr = 8.655643059755366 * MyS.E / KL ^ 2
            MyEQ = "LRFD 2nd: C-E2-3"
        End If

        ' Computes the column-curve stress from lambda = KL/pi*sqrt(Fy/E) and keeps it only if it
        ' does not exceed Fcr. For KL=100, Fy=50 and E=29000, lambda is 1.32, so 0.658^1.75*50 is
        ' about 24.1 ksi. That matches the exponential result within rounding, and 0.85 times it
        ' is about 20.5 ksi.
        If MyS.WebIsCompact <= 1 And MyS.FlangeIsCompact <= 1 Then
            FeP3 = KL / Math.PI * (MyS.Fy / MyS.E) ^ 0.5
            If FeP3 <= 1.5 Then
                FeP1 = 0.658 ^ (FeP3 ^ 2) * MyS.Fy
                If FeP1 <= Fcr Then
                    Fcr = FeP1
                    MyEQ = "LRFD 2nd: E2-2"
                End If
            Else
                FeP2 = 0.877 / FeP3 ^ 2 * MyS.Fy
                If FeP2 <= Fcr Then
                    Fcr = FeP2
                    MyEQ = "LRFD 2nd: E2-3"
                End If
            End If
        End If
        ' A slender web or flange gets the same column curve. I-shape, channel and custom sections
        ' are then scaled by B5 from web slenderness: h/tw=60 at Fy=50 gives 2.49, so
        ' B5=(1-2.49/5.7)/0.74, about 0.76.
        If MyS.WebIsCompact > 1 Or MyS.FlangeIsCompact > 1 Then

            FeP3 = KL / Math.PI * (MyS.Fy / MyS.E) ^ 0.5
            If FeP3 <= 1.5 Then
                FeP1 = 0.658 ^ (FeP3 ^ 2) * MyS.Fy
                If FeP1 <= Fcr Then
                    Fcr = FeP1
                    MyEQ = "LRFD 2nd: E2-2"
                End If
            Else
                FeP2 = 0.877 / FeP3 ^ 2 * MyS.Fy
                If FeP2 <= Fcr Then
                    Fcr = FeP2
                    MyEQ = "LRFD 2nd: E2-3"
                End If
            End If

            If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
                Dim B5 As Double
                Dim lam As Double = (MyS.D - 2 * MyS.k) / MyS.tw * Math.Sqrt(MyS.Fy / MyS.E)
                B5 = (1 - lam / 5.7) / 0.74
                Fcr = Fcr * B5
                MyEQ = MyEQ & ", Slender section App. B5.1"
            End If

        End If
        Fu_Comp_LRFD_2 = Fcr * 0.85
    End Function
    ''' <summary>
    ''' Returns the design strong-axis moment in k-ft. For I-shapes, channels and custom sections it
    ''' compares the unbraced length MyB.Lb with Lp and Lr at Cb=1, then adjusts for noncompact
    ''' elements and for Cb above 1. Pipes use D/tP bands. Every return multiplies by MyC.RbX.
    ''' </summary>
    Public Function Mux_LRFD_2(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String) As Double

        Dim Mx, Lp2, Lr2 As Double
        Dim Lp, Lr, MnF, MnW, JC, X2, LrRoot As Double
        Dim MPx, Mrx, Mcrx, LrF, LrW, FbX As Double
        Dim CSkip, LmReq As Double
        ' CSkip is subtracted from Fy in every Lr and Mr expression, and LmReq multiplies J in
        ' each torsional term. Muy_LRFD_2 uses the same pair.
        CSkip = 10 : LmReq = 11200

        'Begin Check for only W or Pipe
        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
            ' Lp is in feet: rY=2 in and Fy=50 give 300*2/7.07/12 = 7.07 ft. Lr is computed in
            ' inches from rY and then divided by 12.
            Lp = 300 * MyS.rY / MyS.Fy ^ 0.5 / 12
            JC = (Math.PI / MyS.Sxx) * (MyS.E * LmReq * MyS.J * MyS.A / 2) ^ 0.5
            X2 = 4 * MyS.Cw * (MyS.Sxx / (LmReq * MyS.J)) ^ 2 / MyS.Iyy
            LrRoot = (1 + (1 + X2 * (MyS.Fy - CSkip) ^ 2) ^ 0.5) ^ 0.5
            Lr = MyS.rY * JC * LrRoot / (MyS.Fy - CSkip)
            Lr = Lr / 12
            ' Plastic and limiting moments are in k-ft, from in^3 times ksi divided by 12.
            MPx = MyS.Zxx * MyS.Fy / 12
            Mrx = MyS.Sxx * (MyS.Fy - CSkip) / 12
            ' Elastic lateral-torsional buckling moment. Lb is converted to inches here, so Mcrx comes
            ' out in k-in before dividing by 12.
            Mcrx = (Math.PI / (MyB.Lb * 12)) * ((MyS.E * MyS.Iyy * LmReq * MyS.J + MyS.Iyy * MyS.Cw * (Math.PI * MyS.E / (MyB.Lb * 12)) ^ 2) ^ 0.5)
            Mcrx = Mcrx / 12 'IN k-ft 

            ' For a compact section: full MPx up to Lp, a straight-line drop to Mrx between Lp and
            ' Lr, then the smaller of Mcrx and Mrx. With MPx=300, Mrx=200, Lp=7, Lr=21 and Lb=14,
            ' the middle branch gives 300-100*7/14 = 250 k-ft.
            If MyS.WebIsCompact = 0 And MyS.FlangeIsCompactB = 0 Then
                If MyB.Lb <= Lp Then
                    Mx = MPx
                    MyEQ = "LRFD 2nd: Cb=1 Lb<=Lp= " & Math.Round(Lp, 2) & " ft"
                End If
                If MyB.Lb > Lp And MyB.Lb < Lr Then
                    Mrx = MyS.Sxx * (MyS.Fy - CSkip) / 12            'Lateral Torsional Buckling Mnx, F2-2,F2-3
                    Mx = MPx - (MPx - Mrx) * (MyB.Lb - Lp) / (Lr - Lp)
                    Mx = Math.Min(Mx, MPx)
                    MyEQ = "LRFD 2nd: Cb=1 Lp= " & Math.Round(Lp, 2) & " ft< Lb < Lr= " & Math.Round(Lr, 2) & " ft"
                End If
                If MyB.Lb >= Lr Then
                    MyEQ = "LRFD 2nd: Cb=1 Lb >= Lr= " & Math.Round(Lr, 2) & " ft"
                    Mrx = MyS.Sxx * (MyS.Fy - CSkip) / 12            'Lateral Torsional Buckling Mnx, F2-2,F2-3
                    Mx = Math.Min(Mcrx, Mrx)
                End If
            End If

            If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then
                Dim Mnwbp, lamdamin, Lm3, Lm2, Lm, Mercx, LmP As Double

                ' For a noncompact flange or web, MnF and MnW interpolate between MPx and Mrx on
                ' each element's slenderness. If either element is past its upper limit, control
                ' jumps to slnd.
                If MyS.WebIsCompact > 0 Or MyS.FlangeIsCompactB > 0 Then
                    Dim lamdaf, lamdaw, lamdap, lamdar As Double
                    Mrx = MyS.Sxx * (MyS.Fy - CSkip) / 12 'Lateral Torsional Buckling Mnx, F2-2,F2-3
                    lamdaf = MyS.bf / (2 * MyS.tf)
                    lamdap = 65 / MyS.Fy ^ 0.5
                    lamdar = 141 / (MyS.Fy - 10) ^ 0.5
                    If lamdaf > lamdar Then GoTo slnd
                    MnF = MPx - (MPx - Mrx) * (lamdaf - lamdap) / (lamdar - lamdap)
                    MnF = Math.Min(MPx, MnF)
                    lamdaw = (MyS.D - 2 * MyS.k) / MyS.tw
                    lamdap = 640 / Math.Pow(MyS.Fy, 0.5)
                    lamdar = 970 / Math.Pow(MyS.Fy, 0.5)
                    If lamdaw > lamdar Then GoTo slnd

                    MnW = MPx - (MPx - Mrx) * (lamdaw - lamdap) / (lamdar - lamdap)
                    MnW = Math.Min(MnW, MPx)
                    ' LrF and LrW are the unbraced lengths at which the Lp-Lr line falls to MnF or
                    ' MnW. The larger of them, Lp2, bounds the range where local buckling alone
                    ' governs.
                    LrF = Lp + (Lr - Lp) * (MPx - MnF) / (MPx - Mrx)
                    LrW = Lp + (Lr - Lp) * (MPx - MnW) / (MPx - Mrx)
                    Lp2 = Math.Max(LrW, LrF)
                    If MyB.Lb <= Lp2 Then
                        Mx = Math.Min(MnF, MnW)
                        If MnF <= MnW Then
                            MyEQ = "LRFD 2nd: Local flange buckling, Non-compact Lb<=Lp', Cb=1.0"
                        Else
                            MyEQ = "LRFD 2nd: Local web buckling, Non-compact Lb<=Lp', Cb=1.0"
                        End If
                    ElseIf MyB.Lb > Lp2 And MyB.Lb <= Lr Then
                        MnW = MPx - (MPx - Mrx) * (lamdaw - lamdap) / (lamdar - lamdap)
                        Mx = MPx - (MPx - Mrx) * (MyB.Lb - Lp) / (Lr - Lp)
                        Mx = Math.Min(Mx, MnW)
                        Mx = Math.Min(MnF, Mx)
                        Mx = Math.Min(Mx, MPx)
                        MyEQ = "LRFD 2nd: Lr< Lb <=Lp', Cb=1.0"
                    Else
                        ' Beyond Lr the result is the least of Mcrx, Mrx and both local-buckling
                        ' moments.
                        Mx = Math.Min(Math.Min(Mcrx, Mrx), Math.Min(MnF, MnW))
                        MyEQ = "LRFD 2nd: Non-compact Lb > Lr= " & Math.Round(Lr, 2) & " ft, Cb=1.0"
                    End If
                End If

                ' With Cb above 1, the Cb=1 moment already in Mx is scaled, so the blocks above
                ' must run first. Lp, Lr, MPx and Mrx are recomputed with the same formulas.
                If MyB.Cb > 1 Then
                    Lp = 300 * MyS.rY / MyS.Fy ^ 0.5 / 12
                    JC = (Math.PI / MyS.Sxx) * (MyS.E * LmReq * MyS.J * MyS.A / 2) ^ 0.5
                    X2 = 4 * MyS.Cw / MyS.Iyy * (MyS.Sxx / (LmReq * MyS.J)) ^ 2
                    Lr = MyS.rY * JC / (MyS.Fy - CSkip) * (1 + (1 + X2 * (MyS.Fy - CSkip) ^ 2) ^ 0.5) ^ 0.5
                    Lr = Lr / 12
                    MPx = MyS.Zxx * MyS.Fy / 12
                    Mrx = MyS.Sxx * (MyS.Fy - CSkip) / 12
                    ' Mnwbp and Lm2 are two lengths at which Cb times the Cb=1 moment reaches MPx.
                    ' The smaller of them, Lm, separates the full plastic range from the Cb-scaled
                    ' range.
                    Mnwbp = Lp + (MyB.Cb * MPx - MPx) * (Lr - Lp) / (MyB.Cb * (MPx - Mrx))

                    lamdamin = (MyS.E * MyS.Iyy * LmReq * MyS.J / 2) ^ 0.5
                    Lm3 = (1 + (1 + 4 * MyS.Cw * MPx * MPx / (MyS.Iyy * MyB.Cb * MyB.Cb * LmReq * LmReq * MyS.J * MyS.J)) ^ 0.5) ^ 0.5
                    Lm2 = MyB.Cb * Math.PI / MPx * lamdamin * Lm3
                    Lm = Math.Min(Mnwbp, Lm2)
                    ' When Lb equals Lm exactly, MyB.Cb itself is overwritten through ByRef. This
                    ' changes the Cb used below and the value the caller sees.
                    If MyB.Lb = Lm Then
                        MyB.Cb = MyS.Fy * MyS.Zxx / ((MyS.Fy - 10) * MyS.Sxx) / 12
                    End If

                    ' For a compact section: MPx up to Lm, beyond it Cb times the Cb=1 value
                    ' capped at MPx. For example, Cb=1.14 and Mx=250 give 285 k-ft, below MPx=300.
                    If MyS.FlangeIsCompactB = 0 And MyS.WebIsCompact = 0 Then
                        If MyB.Lb <= Lm Then
                            Mx = MPx
                            MyEQ = "LRFD 2nd: Compact Section, Cb>1, Lb<= Lm= " & Math.Round(Lm, 2) & " ft"
                        ElseIf MyB.Lb > Lm Then
                            Mx = Math.Min(MyB.Cb * Mx, MPx)
                            MyEQ = "LRFD 2nd: Mn = f*Mn(Cb=1.0) Compact Section, Cb>1, Lb> Lm= " & Math.Round(Lm, 2) & " ft"
                        End If
                    End If

                    ' For a noncompact section the cap is Mercx, the smaller of Mcrx and Mrx, and
                    ' LmP is measured from Lp2 rather than Lp.
                    If (MyS.FlangeIsCompactB = 1 Or MyS.WebIsCompact = 1) Then
                        Mercx = Math.Min(Mcrx, Mrx)
                        LmP = Lp2 + (MyB.Cb * Mercx - Mercx) * (Lr - Lp) / (MyB.Cb * (MPx - Mrx))
                        If MyB.Lb <= LmP Then
                            Mx = Math.Min(Mx, MPx)
                            MyEQ = "LRFD 2nd: Non Compact Section Mn= f*Mn',  Cb>1, Lb<= Lm'= " & Math.Round(Lm, 2) & " ft"
                        ElseIf MyB.Lb > LmP Then
                            Mx = Math.Min(MyB.Cb * Mx, Mercx)
                            MyEQ = "LRFD 2nd: Mn = f*Mn(Cb=1.0)<=f*Mn' NonCompact Section, Cb>1, Lb> Lm=' " & Math.Round(Lm, 2) & " ft"
                        End If
                    End If

                End If
            End If
        End If

        ' A pipe first gets an estimate from FbX_ASD, scaled by 1/0.66 and capped at Sxx*Fy.
        If MyS.IsPipe = True Then

            FbX = FbX_ASD(MyS, MyB, MyC, MyEQ)
            Mx = Math.Min(FbX * MyS.Sxx / 0.66, MyS.Sxx * MyS.Fy) / 12
            MyEQ = "LRFD 2nd: Pipe Section Fbx From f*M(ASD)/0.66 <0.9 Sx Fy"

        End If

        ' The D/tP bands then set Mx: plastic moment up to 0.0714E/Fy, a term linear in
        ' E/(Fy*D/tP) up to 0.309E/Fy, an elastic term up to 0.448E/Fy, and zero beyond. With
        ' E=29000 and Fy=50 the limits are 41.4, 179.2 and 259.8.
        If MyS.IsPipe = True Then
            Dim lam, LamdaP, LamdaR, LamdaP2 As Double
            lam = MyS.D / MyS.tP
            LamdaP = 0.0714 * MyS.E / MyS.Fy
            LamdaR = 0.309 * MyS.E / MyS.Fy
            LamdaP2 = 0.448 * MyS.E / MyS.Fy
            If lam > LamdaP2 Then
                Mx = 0
                MyEQ = "LRFD 2nd: Pipe Section Lamda>limit Lamda"
                Return MyC.RbX * Mx
            End If
            If lam <= LamdaP Then
                Mx = MyS.Fy * MyS.Zxx / 12
                MyEQ = "LRFD 2nd: Mnx Lamda<= LamdaP"
            ElseIf lam > LamdaP And lam <= LamdaR Then
                Mx = (0.0207 * MyS.E / (MyS.D * MyS.Fy / MyS.tP) + 1) * MyS.Fy * MyS.Sxx / 12
                MyEQ = "LRFD 2nd: Mnx LamdaP < Lamda <= LamdaR"
            ElseIf lam > LamdaR And lam <= LamdaP2 Then
                Mx = 0.33 * MyS.E * MyS.Sxx / (MyS.D / MyS.tP) / 12
                MyEQ = "LRFD 3rd: Mnx Lamda> LamdaR"
            End If

        End If
        Return MyC.RbX * Mx

' Reached only by GoTo when flange or web slenderness passes its upper limit. The FbX_ASD stress
' is scaled by 1/0.65 and capped at Sxx*Fy.
slnd:

        FbX = FbX_ASD(MyS, MyB, MyC, MyEQ)
        Mx = Math.Min(FbX * MyS.Sxx / 0.65, MyS.Sxx * MyS.Fy) / 12
        MyEQ = "WARNING SECTION IS SLENDER LRFD 2nd: Fbx From f*M(ASD)/0.65 <0.9 Sx Fy"

        Return MyC.RbX * Mx
    End Function
    ''' <summary>
    ''' Returns the design weak-axis moment in k-ft times MyC.RbY. Its compactness classes come from
    ''' the arguments rather than from MyS, and LRFD_2_BeamCheck passes the flexural flange class.
    ''' Compact I-shapes, channels and custom sections get Zyy*Fy/12.
    ''' </summary>
    Public Function Muy_LRFD_2(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String, WebIsCompact As Integer, FlangeIsCompact As Integer)

        Dim Mny As Double
        Dim Lp, Lr, Mp, Mr, c, JC, X2 As Double
        Dim LrF, LrW, Lm, MnF, MnW, LmReq As Double
        Dim Ly, CSkip, FbY As Double
        CSkip = 10 : LmReq = 11200

        If MyS.IsBeam = True Or MyS.IsChannel = True Or MyS.IsCustom = True Then

            If WebIsCompact = 0 And FlangeIsCompact = 0 Then
                Mny = MyS.Zyy * MyS.Fy / 12
                MyEQ = "LRFD 2nd, pg 4-6, Compact Section use Zyy x fy"
            Else
                Dim lamr, lamP, LamFr As Double

                ' Lp and Lr reuse the strong-axis formulas and only choose the branch below. Mr
                ' and Mp use the weak-axis moduli Syy and Zyy.
                Lp = 300 * MyS.rY / MyS.Fy ^ 0.5 / 12
                JC = (Math.PI / MyS.Sxx) * (MyS.E * LmReq * MyS.J * MyS.A / 2) ^ 0.5
                X2 = 4 * MyS.Cw * (MyS.Sxx / (LmReq * MyS.J)) ^ 2 / MyS.Iyy
                c = (1 + (1 + X2 * (MyS.Fy - CSkip) ^ 2) ^ 0.5) ^ 0.5
                Lr = MyS.rY * JC * c / (MyS.Fy - CSkip)
                Lr = Lr / 12
                Mr = MyS.Syy * (MyS.Fy - CSkip) / 12
                Mp = MyS.Zyy * MyS.Fy / 12
                ' lamP first holds bf/2tf and lamr the limit 65/sqrt(Fy). MnF is computed before
                ' the slender test.
                lamP = MyS.bf / (2 * MyS.tf)
                lamr = 65 / MyS.Fy ^ 0.5
                LamFr = 141 / (MyS.Fy - 10) ^ 0.5
                MnF = Mp - (Mp - Mr) * (lamP - lamr) / (LamFr - lamr)
                MnF = Math.Min(MnF, Mp)
                ' A flange beyond 141/sqrt(Fy-10) jumps to slnd.
                If lamP > LamFr Then GoTo slnd
                lamP = (MyS.D - 2 * MyS.k) / MyS.tw
                lamr = 640 / Math.Pow(MyS.Fy, 0.5)
                LamFr = 970 / Math.Pow(MyS.Fy, 0.5)

                MnW = Mp - (Mp - Mr) * (lamP - lamr) / (LamFr - lamr)
                MnW = Math.Min(MnW, Mp)
                LrF = Lp + (Lr - Lp) * (Mp - MnF) / (Mp - Mr)
                LrW = Lp + (Lr - Lp) * (Mp - MnW) / (Mp - Mr)
                Lm = Math.Max(LrW, LrF)
                ' In every branch below, Mny ends as the smaller of MnF and MnW, so the unbraced
                ' length changes only the MyEQ label.
                If MyB.Lb <= Lm Then
                    Mny = Math.Min(MnF, MnW)
                    If MnF <= MnW Then
                        MyEQ = "LRFD 2nd: Local flange buckling, Non-compact Lb<=Lp', Cb=1.0"
                    Else
                        MyEQ = "LRFD 2nd: Local web buckling, Non-compact Lb<=Lp', Cb=1.0"
                    End If
                ElseIf MyB.Lb > Lm And MyB.Lb <= Lr Then
                    MnW = Mp - (Mp - Mr) * (lamP - lamr) / (LamFr - lamr)
                    Ly = Mp - (Mp - Mr) * (MyB.Lb - Lp) / (Lr - Lp)
                    Ly = Math.Min(MnF, MnW)
                    Ly = Math.Min(MnF, Ly)

                    Mny = Ly
                    MyEQ = "LRFD 2nd: Lr< Lb <=Lp', Cb=1.0"
                Else
                    Mny = Math.Min(MnF, MnW)
                    MyEQ = "LRFD 2nd: Non-compact Lb > Lr, Cb=1.0"
                End If
            End If
            Return MyC.RbY * Mny
        End If


' Reached by GoTo for a slender flange, or by fall-through for any section that is not an I-shape,
' channel or custom. Pipes therefore take the FbX_ASD estimate first, and the D/tP bands below
' then replace Mny.
slnd:

        FbY = FbX_ASD(MyS, MyB, MyC, MyEQ)
        Mny = Math.Min(FbY * MyS.Syy / 0.65, MyS.Syy * MyS.Fy) / 12
        MyEQ = "WARNING SECTION IS SLENDER LRFD 2nd: Fbx From f*M(ASD)/0.65 <0.9 Sx Fy"

        If MyS.IsPipe = True Then

            ' LrF, LrW and Lp are reused as the three D/tP limits 0.0714E/Fy, 0.309E/Fy and
            ' 0.448E/Fy, the same values as in Mux_LRFD_2.
            Dim lamR As Double
            lamR = MyS.D / MyS.tP
            LrF = 0.0714 * MyS.E / MyS.Fy
            LrW = 0.309 * MyS.E / MyS.Fy
            Lp = 0.448 * MyS.E / MyS.Fy
            If lamR > Lp Then
                Mny = 0
                MyEQ = "LRFD 2nd: Pipe Section Lamda>limit Lamda"
            Else

                If lamR <= LrF Then
                    Mny = MyS.Fy * MyS.Zyy / 12
                    MyEQ = "LRFD 2nd: Mny Lamda<= LamdaP"
                ElseIf lamR > LrF And lamR <= LrW Then
                    Mny = (0.0207 * MyS.E / (MyS.D * MyS.Fy / MyS.tP) + 1) * MyS.Fy * MyS.Sxx / 12
                    MyEQ = "LRFD 2nd: Mny LamdaP < Lamda <= LamdaR"
                ElseIf lamR > LrW And lamR <= Lp Then
                    Mny = 0.33 * MyS.E * MyS.Syy / (MyS.D / MyS.tP) / 12
                    MyEQ = "LRFD 3rd: Mny Lamda> LamdaR"
                End If

            End If
        End If

        Return MyC.RbY * Mny
    End Function


    ''' <summary>
    ''' Design tensile stress per unit area. LRFD_2_BeamCheck multiplies it by the area to get kips.
    ''' </summary>
    Public Function Fu_Tens_LRFD_2(ByRef MyS As SteelBeam)
        Return MyS.Fy * 0.9
    End Function
    ''' <summary>
    ''' Interaction ratio of factored demand to the stored capacities MyB.Pa, MaX and MaY, which
    ''' must already be set. MyEQ gets the label of the formula used.
    ''' </summary>
    Public Function Check_SteelBeam_LRFD_2(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String, P As Double, Mx As Double, Myy As Double) As Double
        Dim fa, fbx, fby As Double
        Dim facap, Fbxcap, fbycap As Double
        Dim ratioP, ratio8bx, ratio8by As Double


        fa = P / MyS.A
        fbx = Math.Abs(Mx * 12 / MyS.Sxx)
        fby = Math.Abs(Myy * 12 / MyS.Syy)
        ' P is signed, so the axial ratio takes its absolute value; the moments arrive already
        ' positive from LRFD_2_BeamCheck.
        ratioP = Math.Abs(P / MyB.Pa)
        ratio8bx = Math.Abs(Mx) / MyB.MaX
        ratio8by = Math.Abs(Myy) / MyB.MaY

        ' Ratios from 0.2 to 1 use the 8/9 form: 0.5 + 8/9*(0.3+0.1) = 0.856. Below 0.2, half the
        ' axial ratio is used: 0.1/2 + 0.5 + 0.2 = 0.75. Above 1, the plain sum is returned with a
        ' warning label.
        If ratioP >= 0.2 And ratioP <= 1 Then
            'LRFD - IIA
            Check_SteelBeam_LRFD_2 = ratioP + 8 * ratio8bx / 9 + 8 * ratio8by / 9
            MyEQ = "Pu/f Pn>= 0.2 LRFD-2 H1-1a"
        ElseIf ratioP < 0.2 Then
            'LRFD - IIA
            Check_SteelBeam_LRFD_2 = ratioP / 2 + ratio8bx + ratio8by
            MyEQ = "Pu/f Pn< 0.2 LRFD-2 H1-1b"
        Else
            Check_SteelBeam_LRFD_2 = ratioP + ratio8bx + ratio8by
            MyEQ = "WARNING: AXIAL FORCE EXCEEDS MAX. ALLOWABLE"
        End If

    End Function


End Module
