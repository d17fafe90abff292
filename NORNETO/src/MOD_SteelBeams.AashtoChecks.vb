' Checks steel members against AASHTO-style rules in two sets: the *_AASHTO_ALL functions classify
' compactness, give allowable x, y, compression and tension stresses and combine them in an
' interaction ratio, while AASHTO_2000_LRFD_BeamCheck drives the LRFD 2000 path and writes a text
' report into MyResult. That sub first classifies the section through AASHTO_2000_LRFD_IsCompact,
' which writes the compactness flags (and sometimes MyS.Fmax) into the SteelBeam. It then stores
' the factored axial, x and y capacities in the Beam_Check, so the classification must run before
' the capacity functions that read those flags. MuX_AASHTO_2000_LRFD multiplies MyS.Fy by 1000
' while it works and divides it back before returning. Throughout, lengths arrive in feet and are
' multiplied by 12 to inches, and moments in k-ft times 12 over a section modulus give ksi.
Partial Module MOD_SteelBeams

    '#########################################
    '#########################################
    '#####         AASHTO METHODS        #####
    '#########################################
    '#########################################
    Function AASHTO_ALL_IsCompact(ByRef MyS As SteelBeam, fa As Double, ByRef WebIsCompact As Integer, ByRef FlangeIsCompact As Integer) As Integer
        '-1=Nonslender/compact flange
        '0=Compact
        '1=Noncompact
        '2=Slender
        Dim ua, ub, uc, ud, ue, uf As Double
        ' Both flags start at 0 (compact), so a section carrying none of the beam, channel, custom
        ' or pipe flags comes back compact.
        FlangeIsCompact = 0
        WebIsCompact = 0
        Dim bt, LR, LP As Double

        'FLANGE IN COMPRESSION
        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            'lambdas flange = bf/(2tf) for I and channels
            bt = MyS.bf / (2.0# * MyS.tf)
            ' Flange limits scale with 1/sqrt(Fy); for Fy = 36, LP = 65/6 = 10.83 and LR = 95/6 =
            ' 15.83, so bf/(2tf) = 12 gives a noncompact flange (1) and 16 a slender one (2).
            LP = 65.0# / Math.Pow(MyS.Fy, 0.5)
            LR = 95.0# / Math.Pow(MyS.Fy, 0.5)
            If bt <= LP Then
                FlangeIsCompact = 0
            ElseIf bt > LP And bt <= LR Then
                FlangeIsCompact = 1
            ElseIf bt > LR Then
                FlangeIsCompact = 2
            End If

            'lambdas web = (d-2k)/tw
            bt = (MyS.D - MyS.k * 2.0#) / MyS.tw
            ' fa and Fy must be in the same units; their ratio against 0.16 picks which web limit
            ' applies.
            Dim fa_fy As Double = fa / MyS.Fy
            ' In this branch the web limit falls linearly with axial stress, e.g. Fy = 36 gives LP
            ' = 106.7 at fa = 0 and about 66.8 at fa = 3.6, and the web is only ever marked 0 or 1
            ' here.
            If fa_fy <= 0.16 Then
                'lambdas web (7-86)
                LP = 640.0# * (1.0# - 3.74 * fa / MyS.Fy) / Math.Pow(MyS.Fy, 0.5)
                If bt <= LP Then
                    WebIsCompact = 0
                Else
                    'bt>LP noncompact or slender
                    WebIsCompact = 1
                End If
            ElseIf fa_fy > 0.16 Then
                'lambdas web (7-85)
                LP = 257.0# / Math.Pow(MyS.Fy, 0.5)
                If bt <= LP Then
                    WebIsCompact = 0
                Else
                    WebIsCompact = 1
                End If

                ' The final web flag in this branch comes from T/tw against 760/sqrt(Fy) (126.7
                ' for Fy = 36), giving 0 or 2 and replacing the result just computed from
                ' (d−2k)/tw.
                bt = MyS.T / MyS.tw
                LR = 760.0# / Math.Pow(MyS.Fy, 0.5)
                If bt <= LR Then
                    WebIsCompact = 0
                Else
                    WebIsCompact = 2
                End If
            End If
        End If


        'PIPE (7-92)
        If (MyS.IsPipe) Then
            ' Pipes use one D/tP limit of 3330/Fy (92.5 for Fy = 36) and set web and flange flags
            ' alike; this block runs after the beam block, so a section also flagged as a beam
            ' ends with the pipe values.
            bt = MyS.D / MyS.tP
            LP = 3330.0# / MyS.Fy
            If bt <= LP Then
                WebIsCompact = 0
                FlangeIsCompact = 0
            Else
                WebIsCompact = 1
                FlangeIsCompact = 1
            End If
        End If
        ' The returned class is the worse of the two flags, e.g. compact web (0) with slender
        ' flange (2) returns 2.
        AASHTO_ALL_IsCompact = Math.Max(WebIsCompact, FlangeIsCompact)
    End Function
    ''' <summary>
    ''' Returns the allowable x-x bending stress through the function name, which is typed Object,
    ''' and puts the equation label in MyEQ; a section with no shape flag returns Nothing and leaves
    ''' MyEQ unchanged.
    ''' </summary>
    Function FbX_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String)
        '.AASHTO section 10.32.1.1
        Dim ua, ub, uc, ud, ue As Double

        ' Unbraced length in feet becomes inches so it matches the section dimensions.
        Dim Lb As Double = MyB.Lb * 12.0#

        'BEAM, CHANNEL, CUSTOM SECTION
        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            'TABLE A-F1.1
            Dim Afy As Double = MyS.bf * MyS.tf
            Dim lp As Double = Math.Min(76.0# * MyS.bf / Math.Pow(MyS.Fy, 0.5), 20000.0# / ((MyS.D * MyS.Fy) / Afy)) / 12.0#
            ' Iyc comes from MOD_Struts.Iyc_Beam using the section's Iyy, area and dimensions,
            ' while Sxc is simply the full Sxx.
            Dim Iyc As Double = MOD_Struts.Iyc_Beam(MyS.Iyy, MyS.A, MyS.tw, MyS.T, MyS.D, MyS.k, MyS.bf)
            Dim Sxc As Double = MyS.Sxx

            ' Elastic lateral-torsional stress grows with Cb and J and falls with Lb; after
            ' dividing by 1000 it is capped at 0.55·Fy, so Lb = 0 gives an infinite value that the
            ' Math.Min reduces to exactly 0.55·Fy.
            ud = 50000000.0# * MyB.Cb * (Iyc / (Sxc * Lb)) * Math.Sqrt(0.772 * MyS.J / Iyc + 9.87 * (MyS.D / Lb) ^ 2)
            ud = ud / 1000.0#
            ud = Math.Min(ud, 0.55 * MyS.Fy)
            FbX_AASHTO_ALL = ud

            MyEQ = "AASHTO-Table 10.32.1A"
        End If

        'PIPE 
        If (MyS.IsPipe) Then
            ' Both branches return 0.55·Fy, so the pipe allowable does not depend on the web flag.
            If MyS.WebIsCompact = 0 Then
                FbX_AASHTO_ALL = 0.55 * MyS.Fy
                MyEQ = "AASHTO-Table 10.32.1A"
            Else
                FbX_AASHTO_ALL = 0.55 * MyS.Fy
                MyEQ = "AASHTO-Table 10.32.1A"
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns 0.55·Fy for every recognised shape with no buckling reduction; as in FbX, a section
    ''' with no shape flag gets Nothing.
    ''' </summary>
    Function FbY_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String)
        'COMPACT SECTION sec. 10.32.1.2
        'Norton 2nd Ed example 7-8
        'lateral-tortional buckling not considered
        '.BEAMS AND CHANNELS
        If (MyS.IsBeam Or MyS.IsChannel) Then 'NEED TO HAVE WEAK BRACING DEFINED e.g. STRUTS/BEAM... not applicable to SPREADERS
            'EQN. 7-88 COMPACT SECTION
            FbY_AASHTO_ALL = 0.55 * MyS.Fy
            MyEQ = "AASHTO-Table 10.32.1A"
        End If

        'CUSTOM 'NEED TO HAVE WEAK BRACING DEFINED
        If (MyS.IsCustom) Then
            FbY_AASHTO_ALL = 0.55 * MyS.Fy
            MyEQ = "AASHTO-Table 10.32.1A"
        End If

        'PIPE 
        If (MyS.IsPipe) Then
            If MyS.WebIsCompact = 0 Then
                FbY_AASHTO_ALL = 0.55 * MyS.Fy
                MyEQ = "AASHTO-Table 10.32.1A"
            Else
                FbY_AASHTO_ALL = 0.55 * MyS.Fy
                MyEQ = "AASHTO-Table 10.32.1A"
            End If
        End If
    End Function
    Function Fa_Comp_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, FS As Double, ByRef MyEQ As String)
        '.AASHTO section 10.32.1.2
        Dim Lmax As Double = System.Math.Max(MyB.Lx, MyB.Ly)
        Lmax = System.Math.Max(Lmax, MyB.Lb)
        Lmax = Lmax * 12.0#

        Dim KL_ry, KL_rx As Double
        'EQN 7-89
        Dim lambda_end As Double = 0.0#
        ' The larger KL/r about x or y enters Lambda_C. Because lambda_end starts at 0, a negative ratio
        ' gives 0.
        KL_ry = MyB.Ky * MyB.Ly * 12.0# / MyS.rY
        ' KL/r uses each axis's own K and L (feet × 12) over the matching radius of gyration; r =
        ' 0 yields an infinite ratio rather than an exception.
        KL_rx = MyB.Kx * MyB.Lx * 12.0# / MyS.rX
        lambda_end = System.Math.Max(lambda_end, KL_ry)
        lambda_end = System.Math.Max(lambda_end, KL_rx)

        Dim Lambda_C As Double = lambda_end


        Dim Fa_comp As Double = 0.0#
        Dim Temp_Var As Double

        ' Compact or noncompact web and flange (flags ≤ 1) use the column curve; any slender flag
        ' (2) drops to the plate-buckling expression in the Else.
        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            'WEB AND FLANGE COMPACT
            If (MyS.WebIsCompact <= 1) And (MyS.FlangeIsCompact <= 1) Then
                ' Temp_Var is the column-curve transition slenderness: E = 29000, Fy = 36 gives
                ' about 126.1, where the parabola gives Fy/(2·FS) = 18/FS and the Euler branch
                ' gives the same 18/FS, so the two meet.
                Temp_Var = (2.0# * Math.PI ^ 2.0# * MyS.E / (MyS.Fy)) ^ 0.5
                If (Lambda_C < (Temp_Var)) Then
                    'EQN7-71 (2000 ver)
                    Fa_comp = (MyS.Fy / FS) * (1.0# - (Lambda_C * Lambda_C) * MyS.Fy / (4.0# * Math.PI * Math.PI * MyS.E))
                    MyEQ = "AASHTO-Table 10.32.1A"
                Else
                    'EQN7-72
                    Fa_comp = (Math.PI * Math.PI * MyS.E) / (FS * (Lambda_C) ^ 2.0#)
                    MyEQ = "AASHTO-Table 10.32.1A"
                End If
            Else
                'capacity reduction NOT APPLIED TO CALC PGP (AASHTO2000)...USE LRFD
                Dim Kk As Double = 1.0#
                Dim Mu As Double = 0.15
                ' The slender branch takes the web slenderness (D−2k)/tw in a plate-buckling form
                ' with coefficient 0.425, Kk = 1 and 12(1−Mu²) with Mu = 0.15; FS is not applied
                ' in this branch.
                Fa_comp = (0.425) * (Math.PI * Math.PI * MyS.E * (Kk) ^ 0.5 / (12.0# * (1.0# - Mu ^ 2.0#) * ((MyS.D - 2.0# * MyS.k) / (MyS.tw)) ^ 2.0#))
                MyEQ = "WARNING SLENDER SECTION ENFORCED EQ. ASD C-B5-1 APPROX."
            End If
        End If

        'PIPE 
        If (MyS.IsPipe) Then
            ' Pipes are classed by the web flag alone; the slender form uses (D−2tP)/tP in place
            ' of the web ratio.
            If (MyS.WebIsCompact <= 1) Then
                'WEB AND FLANGE IS COMPACT
                Temp_Var = (2.0# * Math.PI ^ 2.0# * MyS.E / (MyS.Fy)) ^ 0.5
                If (Lambda_C < (Temp_Var)) Then
                    'EQN7-71 (2000 ver)
                    Fa_comp = (MyS.Fy / FS) * (1.0# - (Lambda_C * Lambda_C) * MyS.Fy / (4.0# * Math.PI * Math.PI * MyS.E))
                    MyEQ = "AASHTO-Table 10.32.1A"
                Else
                    'EQN7-72
                    Fa_comp = (Math.PI * Math.PI * MyS.E) / (FS * (Lambda_C) ^ 2.0#)
                    MyEQ = "AASHTO-Table 10.32.1A"
                End If
            Else
                'capacity reduction
                Dim Kk As Double = 1.0#
                Dim Mu As Double = 0.15
                Fa_comp = (0.425) * (Math.PI * Math.PI * MyS.E * (Kk) ^ 0.5 / (12.0# * (1.0# - Mu ^ 2.0#) * ((MyS.D - 2.0# * MyS.tP) / (MyS.tP)) ^ 2.0#))
                MyEQ = "WARNING EQ. ASD C-B5-1 IS APPROX."
            End If
        End If

        ' Stays 0 when the section has none of the shape flags.
        Return Fa_comp
    End Function
    ''' <summary>
    ''' Tension allowable is 0.55·Fy for every section type; only MyS is read.
    ''' </summary>
    Function Fa_Tens_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code)
        '.AASHTO section 10.32.1.2
        Fa_Tens_AASHTO_ALL = 0.55 * MyS.Fy
    End Function
    ''' <summary>
    ''' Combines axial and bending ratios using the allowables already stored in MyB.Fa, MyB.Fbx and
    ''' MyB.Fby, so those must be set before the call; bending stresses are made positive and P ≥ 0
    ''' is treated as compression.
    ''' </summary>
    Function Check_SteelBeam_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String, P As Double, Mx As Double, Myy As Double) As Double
        'EQ (7-89) 10-Eqs for AASHTO. B/.8 frac of Fb AND ExPd Mb=Mb/.6
        Dim fa As Double = P / MyS.A
        Dim fbx, fby As Double
        fbx = System.Math.Abs(Mx * 12.0# / MyS.Sxx)
        fby = System.Math.Abs(Myy * 12.0# / MyS.Syy)
        Check_SteelBeam_AASHTO_ALL = 0.0#
        Dim uA, uB, uD As Double
        Dim Fa_btm As Double
        If (P >= 0) Then
            uA = fa / MyB.Fa
            If (uA <= 1.0#) Then
                ' The Euler-type stress divides by 2.12; with E = 29000 and KL/r = 100 it is about
                ' 13.5 ksi, so fa = 5 amplifies x bending by 1/(1−5/13.5) ≈ 1.59 times CmX.
                Fa_btm = (Math.PI ^ 2.0# * MyS.E / ((2.12) * (MyB.Kx * MyB.Lx * 12.0# / MyS.rX) ^ 2.0#))
                uB = MyB.CmX * fbx / ((1.0# - fa / (Fa_btm)) * MyB.Fbx)
                Dim Fa_lat_butt As Double = (Math.PI ^ 2.0# * MyS.E / ((2.12) * (MyB.Ky * MyB.Ly * 12.0# / MyS.rY) ^ 2.0#))
                uD = MyB.CmY * fby / ((1.0# - fa / (Fa_lat_butt)) * MyB.Fby)
                Check_SteelBeam_AASHTO_ALL = uA + uB + uD
                MyEQ = "AASHTO SERVICE LOAD COMBINATION"
            Else
                ' Once fa exceeds the allowable, the ratio is a plain sum without amplification,
                ' and the label flags the overload.
                Check_SteelBeam_AASHTO_ALL = uA + fbx / MyB.Fbx + fby / MyB.Fby
                MyEQ = "WARNING: AXIAL FORCE EXCEEDS MAX. ALLOWABLE"
            End If
        End If
        ' Only negative axial stress (P < 0) reaches the tension sum; P = 0 stays in the
        ' compression branch with uA = 0 and amplification 1.
        If (fa < 0.0#) Then
            Check_SteelBeam_AASHTO_ALL = Math.Abs(fa) / MyB.Fa + fbx / MyB.Fbx + fby / MyB.Fby
            MyEQ = "AASHTO TENSION EQ."
        End If
    End Function

    '.............................................
    Function Check_KLR_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check)
        Dim KL_rx, KL_ry As Double
        Dim MyMsg As String = ""
        ' If either division throws, both ratios become 0, so only the error line is reported and
        ' no slenderness warning follows.
        Try
            KL_rx = MyB.Kx * MyB.Lx * 12.0# / MyS.rX
            KL_ry = MyB.Ky * MyB.Ly * 12.0# / MyS.rY
        Catch ex As Exception
            KL_rx = 0.0#
            KL_ry = 0.0#
            MyMsg += "ERROR: KL/r could not be calculated r=0" & vbCrLf
        End Try

        ' Compression (P ≥ 0) warns above KL/r = 200 and tension above 300, each message rounded
        ' to one decimal and ending in CRLF; an empty string means no warning, e.g. 212.46 gives
        ' "= 212.5 > 200".
        If (MyL.P >= 0.0#) Then
            If (KL_rx > 200.0#) Then MyMsg += "SLENDERNESS WARNING: For Compression Kx Lx /rX  = " & Math.Round(KL_rx, 1) & " > 200" & vbCrLf
            If (KL_ry > 200.0#) Then MyMsg += "SLENDERNESS WARNING: For Compression Ky Ly /rY  = " & Math.Round(KL_ry, 1) & " > 200" & vbCrLf
        Else
            If (KL_rx > 300.0#) Then MyMsg += "SLENDERNESS WARNING: Kx Lx /rX  = " & Math.Round(KL_rx, 1) & " > 300" & vbCrLf
            If (KL_ry > 300.0#) Then MyMsg += "SLENDERNESS WARNING: Ky Ly /rY  = " & Math.Round(KL_ry, 1) & " > 300" & vbCrLf
        End If
        Return MyMsg
    End Function

#Region "AASHTO_2000_LRFD_DESIGN"

    ''' <summary>
    ''' Builds the report in a fixed order: section text, dead-load moments, KL/r messages,
    ''' compactness, stresses, axial capacity, x and y bending capacities and the interaction ratio;
    ''' each capacity call overwrites Mt with its own equation label before that label is printed.
    ''' </summary>
    Public Sub AASHTO_2000_LRFD_BeamCheck(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String)
        Dim MyIsCompact As Integer
        Dim MyEquation As String = ""
        Dim Mt As String
        'PP DETERMINE MAX STRESS AND CHECK WITH COMPLETE LOADS

        'MOMENTS
        Dim Mxxpeak As Double = System.Math.Abs(MyL.Mx) + System.Math.Abs(MyL.MxDL)
        Dim Myypeak As Double = System.Math.Abs(MyL.My) + System.Math.Abs(MyL.MyDL)

        'STRESSES
        Dim facomp As Double = MyL.P / MyS.A
        ' Bending stresses add the absolute live and dead moments, so opposite signs never cancel;
        ' k-ft × 12 / section modulus gives ksi.
        Dim fbx As Double = (System.Math.Abs(MyL.Mx) + System.Math.Abs(MyL.MxDL)) * 12 / MyS.Sxx
        Dim fby As Double = (System.Math.Abs(MyL.My) + System.Math.Abs(MyL.MyDL)) * 12 / MyS.Syy

        Dim t1 As String = ""

        t1 = "SECTION: " + MyS.Name + vbCrLf
        If (MyS.IsBeam) Then
            t1 += "Section is W or I beam" + vbCrLf
        End If
        If (MyS.IsPipe) Then
            t1 += "Section is pipe" + vbCrLf
        End If
        If (MyS.IsCustom) Then
            t1 += "Section is custom" + vbCrLf
        End If
        t1 += MyS.Section + vbCrLf
        MyEquation += t1 + vbCrLf

        t1 = "Dead Load Moments: MxDL= " + CStr(Math.Round(MyL.MxDL, 2)) + " k-ft, MyDL= " + CStr(Math.Round(MyL.MyDL, 2)) + " k-ft"
        MyEquation += t1 + vbCrLf

        t1 = MOD_SteelBeams.Check_KLR(MyS, MyL, MyB)
        MyEquation += t1


        'FIND WHICH COMPONENT IS SLENDER/NON-COMPACT  table is different than 2000 LRFD 3rd but AASHTO does not define
        MyIsCompact = AASHTO_2000_LRFD_IsCompact(MyS, System.Math.Max(facomp, 0.0#), MyS.WebIsCompact, MyS.WebIsCompactB, MyS.FlangeIsCompact, MyS.FlangeIsCompactB)

        ' The flags shown here were just written into MyS by AASHTO_2000_LRFD_IsCompact, which
        ' received the axial stress clamped at zero, so tension counts as no axial load for
        ' classification.
        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            Select Case MyS.WebIsCompact
                Case 0
                    t1 = ("Section has compact web in compression")
                Case 1
                    t1 = ("Section has noncompact web in compression")
                Case 2
                    t1 = ("Section has slender web in compression")
            End Select
            MyEquation += t1 + vbCrLf
            Select Case MyS.FlangeIsCompact
                Case 0
                    t1 = ("Section has compact flange in compression")
                Case 1
                    t1 = ("Section has noncompact flange in compression")
                Case 2
                    t1 = ("Section has slender flange in compression")
            End Select
            MyEquation += t1 + vbCrLf
        End If

        ' Pipes report only the web flag, which the classifier sets to the same value as the
        ' flange flag.
        If (MyS.IsPipe) Then
            Select Case MyS.WebIsCompact
                Case 0
                    t1 = ("Pipe is compact")
                Case 1
                    t1 = ("Pipe is noncompact")
                Case 2
                    t1 = ("Pipe is slender")
            End Select
            MyEquation += t1 + vbCrLf
        End If
        ' P = 0 is reported as compression.
        If (facomp >= 0.0#) Then
            MyEquation += "Axial Compression Stress, fa= " + CStr(Math.Round(Math.Abs(facomp), 2)) + " ksi" + vbCrLf
        Else
            MyEquation += "Axial Tensile Stress, fa= " + CStr(Math.Round(Math.Abs(facomp), 2)) + " ksi" + vbCrLf
        End If
        MyEquation += "Bending Stress in X-X, fbx= " + CStr(Math.Round(System.Math.Abs(fbx), 2)) + " ksi" + vbCrLf
        MyEquation += "Bending Stress in Y-Y, fby= " + CStr(Math.Round(System.Math.Abs(fby), 2)) + " ksi" + vbCrLf
        ' Compression capacity comes from the column curve in Fu_AASHTO_2000_LRFD and tension
        ' capacity from 0.9·Fy; either stress times area gives the axial capacity Pa in kips.
        If facomp >= 0.0# Then
            MyB.Fa = MOD_SteelBeams.Fu_AASHTO_2000_LRFD(MyS, MyB, MyC, facomp, Mt)
            MyB.Pa = MyB.Fa * MyS.A
            MyEquation += "Ult. Compression Cap. f Pn= " + CStr(Math.Round(MyB.Pa, 2)) + " k, Eq. " + Mt + vbCrLf

        Else
            MyB.Fa = MOD_SteelBeams.Fu_AASHTO_2000_LRFD_Tension(MyS)
            MyB.Pa = MyB.Fa * MyS.A
            MyEquation += "All. Tension Cap f Pn= " + CStr(Math.Round(MyB.Pa, 2)) + " k" + vbCrLf
        End If

        'PP ACCOUNTS FOR LATERAL-TORSIONAL BUCKLING
        MyB.MaX = MOD_SteelBeams.MuX_AASHTO_2000_LRFD(MyS, MyB, MyL.P, Mxxpeak, Myypeak, MyC, Mt)
        ' MaX was computed from the peak moments and the signed axial load MyL.P, and Mt now holds
        ' the x-bending equation label.
        MyEquation += "Ult. Bending Cap. fMnx= " + CStr(Math.Round(MyB.MaX, 2)) + " k-ft, Eq. " + Mt + vbCrLf

        'PP ACCOUNTS FOR LATERAL BUCKLING
        MyB.MaY = MOD_SteelBeams.MuY_AASHTO_2000_LRFD(MyS, MyB, MyC, Mt)
        MyEquation += "Ult. Bending Cap. fMny= " + CStr(Math.Round(MyB.MaY, 2)) + " k-ft, Eq. " + Mt + vbCrLf

        ' The ratio is rounded to three decimals before the comparison, so 1.0004 becomes 1.0 and
        ' is reported adequate.
        MyB.StressCheck = Math.Round(MOD_SteelBeams.Check_SteelBeam_AASHTO_2000_LRFD(MyS, MyB, MyC, Mt, MyL.P, (System.Math.Abs(MyL.Mx)) + System.Math.Abs(MyL.MxDL), System.Math.Abs(MyL.My) + System.Math.Abs(MyL.MyDL)), 3)
        If MyB.StressCheck > 1.0# Then
            t1 = (">1.0 Section not adequate.")
        Else
            t1 = ("<=1.0 Section adequate.")
        End If
        MyEquation += "Combined Stress Check= " + CStr(MyB.StressCheck) + " " + t1 + " Eq. " + Mt + vbCrLf
        MyResult = MyEquation
    End Sub
    Function AASHTO_2000_LRFD_IsCompact(ByRef MyS As SteelBeam, fa As Double, ByRef WebIsCompact As Integer, ByRef WebIsCompactB As Integer, ByRef FlangeIsCompact As Integer, ByRef FlangeIsCompactB As Integer) As Integer
        '-1=Nonslender/compact flange
        '0=Compact
        '1=Noncompact
        '2=Slender
        Dim ua, ub, uc, ud, ue, uf As Double
        Dim LP, LP_f As Double
        Dim bt, bt_w, Lambda_r As Double
        FlangeIsCompact = 0
        WebIsCompact = 0
        'FLANGE IN COMPRESSION
        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            'lambdas flange = bf/tf for beams and channels
            'assumes internal element (i.e. flange with 2 supports)

            bt = MyS.bf / (MyS.tf)
            ' Fy is in ksi, so Fy·1000 puts it in psi for these limits; Fy = 36 gives LP_f =
            ' 4110/189.7 = 21.7 and LP = 19230/189.7 = 101.4, so bf/tf = 16 is compact.
            LP_f = 4110.0# / Math.Sqrt(MyS.Fy * 1000.0#)
            If (bt <= LP_f) Then
                FlangeIsCompact = 0
            Else
                FlangeIsCompact = 1
            End If
            'lambdas web = d/tw
            bt_w = (MyS.D) / MyS.tw
            LP = 19230 / Math.Sqrt(MyS.Fy * 1000.0#)
            If (bt_w <= LP) Then
                WebIsCompact = 0 'if web compact and flange compact bending reduction factor is 1 
            Else
                'bt>LP noncompact or slender
                WebIsCompact = 1
            End If
            ' Only when both ratios pass three quarters of their limits is bt_w + 4.68·bt checked
            ' against 33650/sqrt(Fy) (5608 for Fy = 36); above it Fmax becomes (33650/ud)², capped
            ' at Fy, otherwise MyS.Fmax keeps whatever value it already held.
            If (bt > 3.0# * LP_f / 4.0#) And (bt_w > 3.0# * LP / 4.0#) Then
                ud = bt_w + 4.68 * bt
                Dim MyLambdaCRIT As Double = 33650.0# / Math.Sqrt(MyS.Fy)
                If ud > MyLambdaCRIT Then
                    MyS.Fmax = (33650.0# / ud) ^ 2.0#
                    MyS.Fmax = Math.Min(MyS.Fy, MyS.Fmax)
                End If
            End If

        End If

        'PIPE (0.11 E / Fy > .07 E/ FY)
        If (MyS.IsPipe) Then
            ' For pipes the flags are only raised to 1 when D/tP exceeds 0.11·E/Fy (88.6 for E =
            ' 29000, Fy = 36); the zeroing at the top leaves them at 0 otherwise.
            bt = MyS.D / MyS.tP
            Lambda_r = 0.11 * MyS.E / MyS.Fy
            If bt > Lambda_r Then
                WebIsCompact = 1
                FlangeIsCompact = 1
            End If

            '7.23.4 table 7.10.1
            Lambda_r = 0.07 * MyS.E / MyS.Fy
            ' The B flags use 0.07·E/Fy and 0.31·E/Fy (56.4 and 249.7 for E = 29000, Fy = 36), so
            ' D/tP = 60 gives 1; for other shapes the B flags are left unchanged.
            Dim Lambda_max As Double = 0.31 * MyS.E / MyS.Fy
            If (bt <= Lambda_r) Then
                WebIsCompactB = 0
            ElseIf (bt > Lambda_r And bt < Lambda_max) Then
                WebIsCompactB = 1
            Else
                WebIsCompactB = 2
            End If
            FlangeIsCompactB = WebIsCompactB
        End If

        ' The return value ignores the B flags and gives the worse of the main web and flange
        ' flags.
        AASHTO_2000_LRFD_IsCompact = Math.Max(WebIsCompact, FlangeIsCompact)

    End Function
    ''' <summary>
    ''' Returns the factored axial compression stress (column curve times 0.85) and writes the
    ''' equation label to MyEQ; the fa argument does not enter the result.
    ''' </summary>
    Function Fu_AASHTO_2000_LRFD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, fa As Double, ByRef MyEQ As String) As Double
        'NO SAFETY FACTOR APPLIED... Eqs(10-151 & 10-153 Fa_comp *.85 as opposed to /.85
        'compression in x-direction
        'span trough: y-y
        '.AASHTO section for allowable stress compression ASD 10-151
        Dim Lmax As Double = System.Math.Max(MyB.Lx, MyB.Ly)
        Lmax = System.Math.Max(Lmax, MyB.Lb)
        Lmax = Lmax * 12.0# 'ft to in
        Dim KL_rx, KL_ry, KL_rx_max As Double

        'EQ10-153 (2000)
        'NO CAPACITY BENDING REDUCTION EQ 10-153 OR 10-151
        'sect (10-148)
        KL_rx = MyB.Kx * MyB.Lb * 12.0# / MyS.rX
        KL_ry = MyB.Ky * MyB.Ly * 12.0# / MyS.rY
        KL_rx_max = MyB.Kx * MyB.Lx * 12.0# / MyS.rX
        ' Slenderness is the largest of Kx·Lb/rX, Ky·Ly/rY and Kx·Lx/rX, all in inches.
        KL_rx = System.Math.Max(KL_rx, KL_ry)
        KL_rx = System.Math.Max(KL_rx, KL_rx_max)
        Dim lamda_end As Double = KL_rx
        Dim Temp_Var As Double

        'REDUCED BENDING ALLOWABLE
        Temp_Var = Math.Sqrt(19.739208802178716 * MyS.E / MyS.Fy)
        Dim Fa_comp As Double
        ' With E = 29000, Fy = 36 the parabola holds up to a slenderness of about 126.1; at λ = 80
        ' it gives 36·(1−0.201) = 28.76 ksi, and the factor 0.85 makes 24.44 ksi.
        If lamda_end <= Temp_Var Then
            Fa_comp = (MyS.Fy) * (1.0# - MyS.Fy / (39.478417604357432 * MyS.E) * lamda_end ^ 2.0#)
            MyEQ = "AASHTO 2000 Strength: 10-151"
        Else
            Fa_comp = 9.869604401089358 * MyS.E / lamda_end ^ 2.0#
            MyEQ = "AASHTO 2000 Strength: Eq. 10-153"
        End If

        ' The 0.85 multiplies the stress and is not a divisor.
        Return Fa_comp * 0.85
    End Function
    ''' <summary>
    ''' Tension capacity is 0.9·Fy for every section; it is returned as Object.
    ''' </summary>
    Function Fu_AASHTO_2000_LRFD_Tension(ByRef MyS As SteelBeam)
        Return MyS.Fy * 0.9
    End Function

    ''' <summary>
    ''' Returns the factored x-x moment in k-ft as MyC.RbX times the nominal moment over 12000; for
    ''' I-type shapes MyS.Fy is multiplied by 1000 during the work and restored before return, and a
    ''' section with no shape flag returns 0.
    ''' </summary>
    Function MuX_AASHTO_2000_LRFD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, P As Double, Mxx As Double, Myy As Double, ByRef MyC As Steel_Code, ByRef MyEQ As String) As Double
        'LRFD 3rd Ed (1994)
        'c) W-shaped section in compression 'SAFETY FACTOR APPLIED .85
        Dim Mu, Mnx, Mnx_plast As Double
        Dim Cb As Double
        Dim Iyc, Sxc, rt As Double
        Dim lr As Double
        Dim Lmax As Double
        Dim Fcr As Double
        Dim Lb As Double
        Dim Lambda, Lambda_p, Lambda_r, Lambda_max As Double

        'lateral torsional buckling : sec. 6.3.2(b)
        ' ey = the distance from Y-neutral axis to the point of the section
        'where the elastic lateral bkg occurs due to tension
        Dim Alpha_y As Double = 0.0#
        Dim ey As Double
        'the distance the latera torsional buckling takes place
        Dim gee_t As Double
        gee_t = 11200.0#
        'but if you have sigma pw as tension you have sigma cpz as tension
        '6.23-24
        Dim Sigma_Cpz As Double = P / MyS.A + Math.Abs(Mxx * 12.0#) / MyS.Sxx
        ' Combined compression stress from axial load plus x bending, floored at 1e-8 so the later
        ' square roots and divisions never see zero or a negative value.
        Sigma_Cpz = Math.Max(0.00000001, Sigma_Cpz)
        ' Cb here is never below 2.3, while the 10-103c branch below reads MyB.Cb directly.
        Cb = Math.Max(MyB.Cb, 2.3)
        Dim Fcr_M1, Fcr_M2, Fcr_M3 As Double
        Dim Fcr_M1x, Fcr_M1y, Fcr_M2z As Double
        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            ' From here until it is divided back, MyS.Fy is 1000 times its input, so every limit
            ' below that reads Fy works in that scaled unit.
            MyS.Fy = MyS.Fy * 1000.0#
            Mnx_plast = MyS.Zxx * MyS.Fy
            Myy = MyS.Sxx * MyS.Fy 'THE MAX ALLOWABLE STRESS IS FY...6.21-22
            'General CASE
            Dim Fmod As Double
            Fmod = MyS.Fy - Alpha_y
            ' Fmod is the scaled Fy (Alpha_y is 0) capped by MyS.Fmax, which
            ' AASHTO_2000_LRFD_IsCompact may have lowered.
            Fmod = Math.Min(Fmod, MyS.Fmax)
            Fcr_M1x = Sigma_Cpz * MyS.Sxx * Fmod

            '6.23-21
            Dim Menter_Bot As Double
            ' With a nonzero moment ey is the axial stress over the bending-stress gradient
            ' |Mxx/Ixx|; with no moment it is the clear distance from mid-depth to the flange,
            ' D/2−tf.
            If Mxx <> 0.0# Then
                ey = P / MyS.A / Math.Abs(Mxx / MyS.Ixx)
            Else
                ey = MyS.D / 2.0# - MyS.tf
            End If

            Dim S1 As Double
            ' S1 is clamped to the range from 1e-8 to D/2−tf; D = 12, tf = 0.5 caps it at 5.5, and
            ' ey = −2 gives 3.5.
            S1 = (MyS.D / 2.0# - MyS.tf + ey)
            S1 = Math.Min(S1, MyS.D / 2.0# - MyS.tf)
            S1 = Math.Max(S1, 0.00000001)
            Dim K11 As Double
            ' K11 is the area and K12 the weak-axis inertia of one flange plus a web strip of
            ' depth S1; bf = 8, tf = 0.5, tw = 0.3, S1 = 5.5 gives K11 = 5.65, K12 = 21.35 and
            ' band ≈ 1.94.
            K11 = MyS.tw * S1 + MyS.bf * MyS.tf
            Dim K12 As Double
            K12 = (MyS.tf * MyS.bf ^ 3.0# + S1 * MyS.tw ^ 3.0#) / 12.0#
            Dim band As Double = Math.Sqrt(K12 / K11)
            '6.32-28

            Menter_Bot = AASHTO_Sxc(MyS.bf, MyS.tw, MyS.tf, S1)
            Menter_Bot = MyS.Sxx
            ' With scaled Fy this is the lower length limit later used as Lambda_p, e.g.
            ' 9500·1.94/189.7 ≈ 97 in for Fy = 36.
            lr = 9500.0# * band / Math.Sqrt(MyS.Fy)

            Fcr_M3 = 577000000.0# * K12 * MyS.D

            'THE PROPORTION OF AW TO AF
            Fcr_M2z = (4400.0# * MyS.tf / (MyS.bf)) ^ 2.0#
            ' The flange stress (4400·tf/bf)² is capped at scaled Fy; bf/tf = 16 gives 75625,
            ' capped to 36000.
            Fcr_M2z = Math.Min(Fcr_M2z, MyS.Fy)

            'general case
            Dim lambda_maxu As Double
            ' The web-slenderness constant depends on whether S1 lies within half the depth.
            If S1 <= (MyS.D / 2.0#) Then
                lambda_maxu = 15400.0#
            Else
                lambda_maxu = 12500.0#
            End If


            '6.27-15-AASHTO (local bklg of compression flange w/ nonslender webs)
            If (MyB.Lb * 12.0# <= (20000000.0# * MyS.bf * MyS.tf / (MyS.Fy * MyS.D))) And (MyS.bf / MyS.tf <= 24.0#) And (MyS.tw >= MyS.D / 150.0#) Then
                ' Reached only when Lb in inches ≤ 20e6·bf·tf/(Fy·D), bf/tf ≤ 24 and tw ≥ D/150;
                ' bf = 8, tf = 0.5, D = 12, Fy = 36 allows Lb up to about 185 in (15.4 ft); with
                ' both flags 0 the plastic moment MyS.Fmax·Zxx controls.
                If (MyS.WebIsCompact = 0 And MyS.FlangeIsCompact = 0) Then
                    'if both are compact reduction is 0
                    Mnx = MyS.Fmax * MyS.Zxx 'PLASTIC BENDING CONTROLS
                    MyEQ = "AASHTO 2000 Strength Compact: Eq. 10-92"
                Else
                    'COMPACT WEB, NONCOMPACT OR SLENDER FLANGE...CAPACITY REDUCTION
                    Dim kuck As Double = 1.0# - 0.002 * (S1 * MyS.tw / (MyS.bf * MyS.tf)) * (MyS.D / MyS.tw - lambda_maxu / Math.Sqrt(Sigma_Cpz))
                    ' The noncompact moment is the capped flange stress times Sxx times kuck, then
                    ' limited to scaled Fy·Sxx, the moment at which the tension flange yields.
                    Dim Mnx_Tension As Double = MyS.Fy * MyS.Sxx ' SxBot
                    Mnx = Fcr_M2z * Menter_Bot * kuck
                    'circa 3.4.2-109; extreme tension flange has reached yield stress - lengthening
                    If Mnx_Tension < Mnx Then
                        MyEQ = "AASHTO 2000 Strength Non Compact: Eq. 10-98"
                        Mnx = Mnx_Tension
                    Else
                        MyEQ = "AASHTO 2000 Strength Non Compact: Eq. 10-99"
                    End If
                End If
            ElseIf MyB.Lb * 12.0# > 20000000.0# * MyS.bf * MyS.tf / (MyS.Fy * MyS.D) Or MyS.bf / MyS.tf > 24 Or MyS.tw < (MyS.D / 150.0#) _
                   And ((K12 / MyS.Iyy) >= 0.1) And ((K12 / MyS.Iyy) <= 0.9) Then
                ' In the ElseIf, And binds tighter than Or, so the K12/Iyy range applies only to
                ' the tw < D/150 term; if neither branch is taken Mnx stays 0 and the returned
                ' capacity is 0.
                Dim RcRp, Lp As Double
                ' RcRp = D/2 makes band exactly 2, so the first Lp form is 20.68; D = 12, S1 = 5.5
                ' gives 9·(12/5.5)² = 42.8, which becomes Lp.
                RcRp = MyS.D / 2.0# 'for symmetric section
                band = MyS.D / RcRp
                If S1 >= 0.4 Then
                    Lp = 5.17 * (band) ^ 2.0#
                    Lp = Math.Max(Lp, 9.0# * (MyS.D / S1) ^ 2.0#)
                    Lp = Math.Max(Lp, 7.2)
                Else
                    Lp = 11.64 * (MyS.D / (MyS.D - RcRp)) ^ 2.0#
                    Lp = Math.Max(Lp, 9.0# * (MyS.D / S1) ^ 2.0#)
                    Lp = Math.Max(Lp, 7.2)
                End If

                'EQ 10-103 a-f
                Dim Fmax As Double
                Fmax = 0.0#
                ' The web ratio S1/tw is compared with lambda_maxu/sqrt(scaled Fy), 81.2 for 15400
                ' and Fy = 36; the local Fmax here is a moment, and Lb = 0 gives an infinite
                ' buckling value reduced to Sxx·Fy.
                If (S1 / MyS.tw) <= (lambda_maxu / Math.Sqrt(MyS.Fy)) Then
                    Fmax = 91000000.0# * MyB.Cb * (K12 / (MyB.Lb * 12.0#)) * Math.Sqrt(0.772 * MyS.J / K12 + 9.87 * (MyS.D / (MyB.Lb * 12.0#)) ^ 2.0#)
                    'elastic buckling eq. 3.4.2
                    Fmax = Math.Min(Fmax, MyS.Sxx * MyS.Fy)
                    MyEQ = "AASHTO 2000 Strength: Eq. 10-103c"
                Else
                    ' Between Lambda_p and Lambda_r the moment falls linearly from Cb·Fy·Sxx to
                    ' half of it (0.75 at the midpoint), and past Lambda_r it falls as
                    ' (Lambda_r/Lb)²; Cb here is the value raised to at least 2.3.
                    Lb = MyB.Lb * 12.0#
                    Lambda_p = lr
                    Lambda_r = Math.Sqrt(Fcr_M3 / (MyS.Fy * Menter_Bot))
                    If Lb <= Lambda_p Then
                        Fmax = MyS.Sxx * MyS.Fy
                        MyEQ = "AASHTO 2000 Strength: Eq. 10-103d"
                    ElseIf (Lb > Lambda_p And Lb <= Lambda_r) Then
                        Fmax = (Cb * MyS.Fy * Menter_Bot * (1 - 0.5 * (Lb - Lambda_p) / (Lambda_r - Lambda_p)))
                        MyEQ = "AASHTO 2000 Strength: Eq. 10-103e"
                    ElseIf Lb > Lambda_r Then
                        Fmax = (Cb * MyS.Fy * Menter_Bot / 2.0# * (Lambda_r / Lb) ^ 2.0#)
                        MyEQ = "AASHTO 2000 Strength: Eq. 10-103f"
                    End If
                End If

                'kuck determined
                Dim kuck As Double
                ' kuck is 1 for stocky webs; otherwise it is the reduction formula clamped to the
                ' range 0 to 1.
                If (MyS.D / MyS.tw) <= (5460.0# * Math.Sqrt(Lp / Sigma_Cpz)) Then
                    kuck = 1.0#
                Else
                    kuck = 1.0# - 0.002 * (S1 * MyS.tw / (MyS.bf * MyS.tf)) * (MyS.D / MyS.tw - lambda_maxu / Math.Sqrt(Fmax / Menter_Bot))
                    kuck = Math.Min(kuck, 1.0#)
                    kuck = Math.Max(kuck, 0.0#)
                End If
                ' The nominal moment is the governing moment times kuck, and the label gains the
                ' 10-103a suffix.
                Mnx = Fmax * kuck
                MyEQ = MyEQ & ", " & "& 10-103a"
            End If
            ' Restores MyS.Fy to its input units; every caller reads MyS.Fy unscaled after this
            ' function returns.
            MyS.Fy = MyS.Fy / 1000.0#
            Mu = Mnx
        End If


        'PIPE SECTION (LRFD 3rd Ed. 1994-stuff labeled 2000 may be different)
        If (MyS.IsPipe) Then
            'USING LRFD 3RD EDITION
            'lambds_radius=d/t; lambda_p=3300/Fy; lambda_r=8970/fy; lambda_y=14580/Fy
            Lambda = MyS.D / MyS.tP
            ' Pipe D/t limits scale with E/Fy: for E = 29000, Fy = 36 they are 57.5, 248.9 and
            ' 360.9, so D/t = 40 uses the plastic moment Fy·Zxx.
            Lambda_max = 0.309 * MyS.E / MyS.Fy
            Lambda_r = 0.0714 * MyS.E / MyS.Fy
            Lmax = 0.448 * MyS.E / MyS.Fy

            ' Beyond the largest limit the pipe gets zero moment capacity.
            If (Lambda > Lmax) Then
                Mu = 0.0#
                MyEQ = "LRFD 3rd: Pipe Section Lamda>limit Lamda Pg. 16.2-4"
            Else
                'section 16.2-4(1a)(B)
                'eq 163-1
                If Lambda <= Lambda_r Then
                    Mu = MyS.Fy * MyS.Zxx
                    MyEQ = "LRFD 3rd: Mnx Lamda < LamdaP Eq 5.1-1 pg 16.2-6"
                ElseIf Lambda > Lambda_r And Lambda <= Lambda_max Then
                    Mu = (0.0207 * MyS.E / (MyS.D * MyS.Fy / MyS.tP) + 1.0#) * MyS.Fy * MyS.Sxx
                    MyEQ = "LRFD 3rd: Mnx LamdaP < Lamda < LamdaR Eq 5.1-2 pg 16.2-6"
                ElseIf Lambda > Lambda_max And Lambda <= Lmax Then
                    'eq 16.2-3(8)
                    Mu = 0.33 * MyS.E * MyS.Sxx / (MyS.D / MyS.tP)
                    MyEQ = "LRFD 3rd: Mnx Lamda > LamdaR Eq 5.1-3 pg 16.2-7"
                End If
                ' The pipe moment is scaled by 1000 so it shares the beam path's final division by
                ' 12000.
                Mu = Mu * 1000.0#
                MyEQ = "NO Pipe provisions for AASHTO 2000 Strength, LRFD 3rd APPLIED" & vbCrLf & MyEQ
            End If
        End If

        ' Dividing by 12000 removes the factor 1000 and converts inch units to feet, giving k-ft,
        ' and the Steel_Code factor RbX then multiplies it.
        Return MyC.RbX * Mu / 12000.0# 'bending capacity conversion
    End Function

    ''' <summary>
    ''' Returns the factored y-y moment in k-ft as MyC.RbY times the nominal moment over 12, taking
    ''' the least of the plastic and flange/web local buckling moments for I-type shapes and a
    ''' D/t-based moment for pipes; MyS.Fy is used in ksi here.
    ''' </summary>
    Function MuY_AASHTO_2000_LRFD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String) As Double
        'BENDING IN SHAPE 'Safety factor applied SF=.85
        Dim TempVar As Double = -1.0#
        TempVar = 10.0# 'RESIDUAL STRESS
        Dim Lambda, Lambda_r, Lambda_p, Lambda_max As Double
        Dim Mny, Mny_plast, Mny_1, Mny_2 As Double
        Dim Mnx_plast As Double
        Dim lr, lp, Fy_r As Double
        Mnx_plast = 11200.0#
        '1. SECTION 16.1-9+  BENDING IN SHAPE OF BEAM OR CHANNEL w/ Lambda = bf/2tf' aASHTO...LRFD 3rd..pg 13.32. Mny=min(Mpz,Mnz) 13.32-2.3.4
        'assume lb<lmax such that mymp=fy*Zyy 'c) W-shaped section in compression 'SAFETY FACTOR APPLIED .85

        If (MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom) Then
            Mny_plast = MyS.Zyy * MyS.Fy
            Dim Cbz As Double = 1.0#
            Mny_1 = Cbz * MyS.Fy * MyS.Syy
            ' Fy_r is Fy less a fixed residual stress of 10, used only in the upper slenderness
            ' limits.
            Fy_r = MyS.Fy - TempVar
            'CALCULATE PLASTIC MOMENT CAPACITY OF BEAM IN Y-Y DIRECTION (MOMENT IN CORRECT DIRECTION)

            'FLANGE LOCAL BUCKLING (NOT AFFECTED BY BRACES)
            Lambda = MyS.bf / (2.0# * MyS.tf)
            ' Here lr is the lower limit and lp the upper; E = 29000, Fy = 36 gives lr = 10.78 and
            ' lp = 27.7, so bf/(2tf) = 8 keeps the plastic moment Zyy·Fy.
            lr = 0.38 * Math.Pow(MyS.E / MyS.Fy, 0.5)
            lp = 0.83 * Math.Pow(MyS.E / Fy_r, 0.5)
            Mny = Mny_plast
            MyEQ = "LRFD 3rd: Mny = Mpz Lamda < LamdaP"
            'unbraced lamda<lr but lamda>lp...extend plastic region
            If lr < Lambda And Lambda <= lp Then
                ' Between the limits the moment interpolates from plastic down to Fy·Syy, times
                ' MyB.Cb, and replaces the current value only if it is smaller.
                Dim Mny_3 As Double = MyB.Cb * (Mny_plast - (Mny_plast - Mny_1) * (Lambda - lr) / (lp - lr))
                If Mny_3 < Mny Then
                    MyEQ = "LRFD 3rd: Eq. Mny A-F1-2 Local Flange Buckling"
                    Mny = Mny_3
                End If
                'reduced in elastic region
            ElseIf Lambda > lp Then
                ' Past lp the flange capacity is 0.69·E/λ² times Syy, again taken only if smaller.
                Dim Kc As Double = 0.69 * MyS.E / (Lambda ^ 2.0#)
                Dim Mny_4 As Double = Kc * MyS.Syy
                If Mny_4 < Mny Then
                    MyEQ = "LRFD 3rd: Eq. Mny A-F1-4 Local Flange Buckling"
                    Mny = Mny_4
                End If
            End If

            'BEAMS AND CHANNELS
            'y-y direction. web is not a stiffened element 'comp 'bf/2tf but salmon take d with t2 with bending about y
            If StrComp(MyS.Section.Substring(0, 2).ToUpper, "HP") <> 0 Then
                'section 16.1-7
                Lambda = (MyS.D - 2.0# * MyS.k) / MyS.tw
                ' The web check runs only when the first two characters of MyS.Section,
                ' upper-cased, are not "HP", so Section must hold at least two characters or
                ' Substring throws; the limits here are 106.7 and 190.4 for E = 29000, Fy = 36.
                lr = 3.76 * Math.Pow(MyS.E / MyS.Fy, 0.5)
                lp = 5.7 * Math.Pow(MyS.E / Fy_r, 0.5)
                'unbraced lamda<lr but lamda>lp...extend plastic region
                If lr < Lambda And Lambda <= lp Then
                    ' Only the range between the two web limits reduces the moment; a web ratio
                    ' above lp leaves it unchanged.
                    Dim Mny_3 As Double = MyB.Cb * (Mny_plast - (Mny_plast - Mny_1) * (Lambda - lr) / (lp - lr))
                    If Mny_3 < Mny Then
                        MyEQ = "LRFD 3rd: Eq. MnX A-F1-2 Local Web Buckling"
                        Mny = Mny_3
                    End If
                End If
                MyEQ = MyEQ & vbCrLf & "LOCAL WEB BUCKLING IN Y-Y EXAMINED"
            Else
                MyEQ = MyEQ & vbCrLf & "LOCAL WEB BUCKLING IN Y-Y DOES NOT APPLY HP-SECTION"
            End If
        End If

        'PIPE SECTION (LRFD 3rd Ed. 1994-stuff labeled 2000 may be different)
        If (MyS.IsPipe) Then
            'USING LRFD 3RD EDITION
            'lambds_radius=d/t; lambda_p=3300/Fy; lambda_r=8970/fy; lambda_y=14580/Fy
            Lambda = MyS.D / MyS.tP
            ' Same pipe limits as the x-x case but with Zyy and Syy, and without the factor 1000,
            ' since this function divides by 12 only.
            Lambda_max = 0.309 * MyS.E / MyS.Fy
            Lambda_r = 0.0714 * MyS.E / MyS.Fy
            lr = 0.448 * MyS.E / MyS.Fy

            If (Lambda > lr) Then
                Mny = 0.0#
                MyEQ = "LRFD 3rd: Pipe Section Lamda>limit Lamda Pg. 16.2-4"
            Else
                'section 16.2-4(1a)(B)
                'eq 163-1
                If Lambda <= Lambda_r Then
                    Mny = MyS.Fy * MyS.Zyy
                    MyEQ = "LRFD 3rd: Mny Lamda < LamdaP Eq 5.1-1 pg 16.2-6"
                ElseIf Lambda > Lambda_r And Lambda <= Lambda_max Then
                    Mny = (0.0207 * MyS.E / (MyS.D * MyS.Fy / MyS.tP) + 1.0#) * MyS.Fy * MyS.Syy
                    MyEQ = "LRFD 3rd: Mny LamdaP < Lamda < LamdaR Eq 5.1-2 pg 16.2-6"
                ElseIf Lambda > Lambda_max And Lambda <= lr Then
                    'eq 16.2-3(8)
                    Mny = 0.33 * MyS.E * MyS.Syy / (MyS.D / MyS.tP)
                    MyEQ = "LRFD 3rd: Mny Lamda > LamdaR Eq 5.1-3 pg 16.2-7"
                End If
            End If
        End If
        ' The label always gets this prefix, even for a section with no shape flag, whose moment
        ' stays 0.
        MyEQ = "AASHTO 2000 Strength, No Provisions, Apply LRFD 3rd" & vbCrLf & MyEQ
        ' Moments in kip-inches become k-ft by the division by 12, then are scaled by RbY from the
        ' Steel_Code.
        Return MyC.RbY * Mny / 12.0#
    End Function
#End Region

End Module
