' Checks secant pile walls for internal arching between piles, and sets unbraced lengths and
' moment capacities for concrete column walls. The arching check builds a circular arch across the
' clear gap between primary piles and takes its inner and outer radii. It then uses curved-beam
' formulas to turn each active stage's peak net lateral stress into shear, moment, axial load and
' fiber stresses. FindMaxTotalLateralStress supplies that peak stress, and each step is written to
' MyScratch. CONCCOLWALL_Mcapacity collects the active supports attached to a wall and splits the
' wall into spans between supports down to the excavation node. It then stores one moment capacity
' per node for both faces.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports DEEPEX
Imports System.Runtime.InteropServices
Imports DEEPEX_USA
Partial Module ModMain

    ''' <summary>
    ''' Fills the per-stage arrays LagPressure, LagV, LagVcap, LagFSv, LagM, LagP,
    ''' Secant_StressRi/Ro, Secant_QuCap/QuCapT and LagFSm for active stages only, and sets LagSpan
    ''' once. MyW.S must not exceed twice MyW.W, or the Acos below returns NaN and every later value
    ''' follows.
    ''' </summary>
    Sub SecantPile_Wall_CheckArching(ByRef MyW As Wall, ByRef DS As MOD_DesignSections.DesignSection)
        Dim TH1 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim x3 As Double
        Dim y3 As Double
        Dim x4 As Double
        Dim y4 As Double
        Dim xc As Double
        Dim yc As Double
        Dim Ri As Double
        Dim Ro2 As Double
        Dim ECap As Double
        Dim P As Double
        Dim M As Double
        Dim v As Double
        Dim sigR1 As Double
        Dim sigR2 As Double
        Dim h As Double
        Dim rc As Double
        Dim rNA As Double
        Dim e As Double
        Dim CO As Double
        Dim ci As Double
        Dim Cap1 As Double
        Dim Cap2 As Double
        Dim Cap3 As Double
        Dim Cap5 As Double
        Dim VcU As Double
        Dim DvC As Double
        Dim ro As Double
        Dim S1 As Double
        S1 = MyW.S
        Dim A As Double
        ' cos(A) is half the spacing over the pile diameter; for example S=0.8 and W=1 give
        ' acos(0.4), about 66.42 degrees.
        A = Math.Acos(MyW.S * 0.5 / MyW.W)
        Dim MSG As String
        MSG = vbCrLf & "*******************************************************************************************"
        MSG = MSG & vbCrLf & "* Start calculations for secant pile wall: determine internal arching stresses on unreinforced pile with simplifying method." & vbCrLf

        MSG = MSG & "   pile intersection angle a= acos(0.5 x wall spacing/ pile diameter) = " & Math.Round(A * 180 / Math.PI, 2) & " deg"
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' The clear span S1 depends on the pile type. Unreinforced piles subtract the beam flange,
        ' plus the channel offset for double channels, converted by ConvDX. Reinforced piles
        ' subtract the pile diameter, which is already in length units.
        If MyW.UseReinforcement = False Then
            If MyW.UseDoubleChannel = False Then
                ' Example: S=2 with a 10-unit flange and ConvDX=1/12 gives S1 = 2 - 0.8333 =
                ' 1.1667.
                S1 = S1 - MyW.Beam.bf * MODprojectInfo.GeneralInfo.ConvDX
                MSG = "   Primary pile uses a single beam, clear spacing s1= Wall spacing - beam flange = "
                MSG = MSG & Math.Round(MyW.S, 3) & " - " & Math.Round(MyW.Beam.bf, 3) & MODprojectInfo.GeneralInfo.UnitD & " x " & Math.Round(MODprojectInfo.GeneralInfo.ConvDX, 5) & " = " & Math.Round(S1, 3) & MODprojectInfo.GeneralInfo.UnitL

            Else
                S1 = S1 - (MyW.Beam.bf + MyW.ChannelOffset) * MODprojectInfo.GeneralInfo.ConvDX
                MSG = "   Primary pile uses a double channel beam, clear spacing s1= Wall spacing -  ( beam flange + channel offset) = "
                MSG = MSG & Math.Round(MyW.S, 3) & " -(" & Math.Round(MyW.Beam.bf, 3) & "+" & Math.Round(MyW.ChannelOffset, 3) & ")" & MODprojectInfo.GeneralInfo.UnitD & " x " & Math.Round(MODprojectInfo.GeneralInfo.ConvDX, 5) & " = " & Math.Round(S1, 3) & MODprojectInfo.GeneralInfo.UnitL

            End If
        Else
            MSG = "   Pile uses a reinforced concrete, clear spacing s1= Wall spacing - pile diameter = "
            S1 = S1 - MyW.W
            MSG = MSG & Math.Round(MyW.S, 3) & " - " & Math.Round(MyW.W, 3) & " = " & Math.Round(S1, 3) & MODprojectInfo.GeneralInfo.UnitL
        End If
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' The three points are symmetric about x=0, so the circle's center lies on the y axis. y2
        ' is set halfway between y1 and zero, so the arch bulges upward between the flange points.
        x1 = -(S1) / 2
        x2 = 0


        x3 = S1 / 2
        ' Stores the clear span on the wall for later use.
        MyW.LagSpan = S1
        y1 = -MyW.Beam.D / 2 * MODprojectInfo.GeneralInfo.ConvDX
        y2 = 0
        y3 = y1
        y2 = y1 / 2


        With MyScratch
            .WriteMSG("    Determine point locations: x1, y1 left inside flange, x2,y2 at center of arch inside radius, x3, y3, right inside flange")
            MSG = "    x1 = - s1/2 = " & Math.Round(x1, 3) & MODprojectInfo.GeneralInfo.UnitL & ", y1= - Beam.D/2 = " & Math.Round(y1, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            MSG = MSG & "    x2 = 0      = " & Math.Round(x2, 3) & MODprojectInfo.GeneralInfo.UnitL & ", y2=   y1/2 = " & Math.Round(y2, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            MSG = MSG & "    x3 = + s1/2 = " & Math.Round(x3, 3) & MODprojectInfo.GeneralInfo.UnitL & ", y3= - Beam.D/2 = " & Math.Round(y3, 3) & MODprojectInfo.GeneralInfo.UnitL
            MOD_ScratchWriter.MyScratch.WriteMSG(MSG)
        End With


        ' Ri, xc and yc are read afterwards as the circle's radius and center. For points (-1,-1),
        ' (0,-0.5) and (1,-1) the circle has center (0,-1.75) and radius 1.25.
        Call CIRCLE_FindRadiusAndCenterFrom3Points(x1, y1, x2, y2, x3, y3, Ri, xc, yc)
        ' Pins the center to the symmetry axis so small round-off in the circle fit cannot shift
        ' it.
        xc = 0
        MSG = "   Center of circle, determined from points 1, 2, 3: Xc = 0, Yc= " & Math.Round(yc, 3) & MODprojectInfo.GeneralInfo.UnitL & ", radius Ri= " & Math.Round(Ri, 3) & MODprojectInfo.GeneralInfo.UnitL


        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' Ro.1 measures to the opposite face of the beam (x1, +D/2), the mirror of point 1.
        ro = Math.Sqrt((x1 - xc) ^ 2 + (MyW.Beam.D / 2 * MODprojectInfo.GeneralInfo.ConvDX - yc) ^ 2)

        MSG = "   Outside arch radius Ro.1 = ((x1 - Xc) ^ 2 + (MyW.Beam.D / 2 - Yc) ^ 2)^1/2 = " & Math.Round(ro, 3) & MODprojectInfo.GeneralInfo.UnitL

        ' (x4,y4) lies on the pile circle of radius W/2 at angle A. Taking the smaller of the two
        ' radii keeps the arch within both the beam depth and the pile intersection.
        x4 = MyW.W * 0.5 * Math.Cos(A)
        y4 = MyW.W * 0.5 * Math.Sin(A)
        Ro2 = Math.Sqrt((x4 - xc) ^ 2 + (y4 - yc) ^ 2)

        MSG = MSG & "   Outside arch radius from pile intersects Ro.2 = ((D cos(a) - Xc) ^ 2 + (D sin(a) - Yc) ^ 2)^1/2 = " & Math.Round(Ro2, 3) & MODprojectInfo.GeneralInfo.UnitL
        ro = Math.Min(Ro2, ro)

        MSG = MSG & "   Outside radius determined as Ro = Min(Ro.1, Ro.2) = " & Math.Round(ro, 3) & MODprojectInfo.GeneralInfo.UnitL
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' Curved-beam section properties per unit width. Example: Ro=2 and Ri=1 give h=1, rC=1.5,
        ' rNA=1/ln2=1.4427, e=0.0573, Co=0.5573 and Ci=0.4427.
        h = ro - Ri
        rc = (ro + Ri) / 2
        ' Requires Ro > Ri > 0. If Ro equals Ri, h is zero and rNA becomes 0/0, which makes every
        ' later stress NaN.
        rNA = h / Math.Log(ro / Ri)
        e = rc - rNA
        ' v stands for the arch cross-section area per unit width and is the divisor in both fiber
        ' stresses.
        v = h
        ECap = Math.Exp(1)
        CO = ro - rNA
        ci = rNA - Ri

        MSG = "   Equivalent arch height:                 h= Ro - Ri = " & Math.Round(h, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        MSG = MSG & "   Radius to center of arch:          rC= 0.5 (Ro+Ri) = " & Math.Round(rc, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        MSG = MSG & "   Radius distance to neutral axis: rNA = h/ln(Ro/Ri) = " & Math.Round(rNA, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        MSG = MSG & "   Eccentricity center radius to neutral e= rC - rNA  = " & Math.Round(e, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        MSG = MSG & "   Distance from neutral axis to outer fiber Co=Ro-rNA= " & Math.Round(CO, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        MSG = MSG & "   Distance from neutral axis to inner fiber Ci=rNA-Ri= " & Math.Round(ci, 3) & MODprojectInfo.GeneralInfo.UnitL
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)


        ' The angle of the line from the circle center to the right support point. It sets how
        ' much of the support reaction becomes axial thrust.
        TH1 = Mod_Math.FindAnglefromX(x3, y3, xc, yc)

        ' Cap1 is the tension capacity, with FcTP given as a percent. Example: Fa=0.45, Fc=4000
        ' and FcTP=10 give Cap2=1800 and Cap1=180.
        Cap1 = MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex).Fa * Concrete(MyW.ConcMatIndex).Fc * Concrete(MyW.ConcMatIndex).FcTP / 100
        Cap2 = MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex).Fa * Concrete(MyW.ConcMatIndex).Fc

        MSG = "   Concrete material design capacity in compression:   CapC = Mat.Fc x Reduction factor by code = " & Math.Round(MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex).Fa, 3) & " x " & Math.Round(Concrete(MyW.ConcMatIndex).Fc, 3) & "= " & Math.Round(Cap2, 3) & MODprojectInfo.GeneralInfo.UnitFy & vbCrLf
        MSG = MSG & "   Concrete material design capacity in tension (approx):   CapT = Mat.Fc x Reduction factor by code x Tension reduction factor = " & Math.Round(MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex).Fa, 3) & " x " & Math.Round(Concrete(MyW.ConcMatIndex).Fc, 3) & " x" & Math.Round(Concrete(MyW.ConcMatIndex).FcTP, 3) & "% = " & Math.Round(Cap1, 3) & MODprojectInfo.GeneralInfo.UnitFy & vbCrLf
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' Plain-concrete shear stress from the ACI 318 routine with phi 0.75, computed once for
        ' all stages.
        VcU = MOD_Concrete.VFrFvc_ACI318(0, MyW.Fc, 0.75, DS.ProjectInfo.UnitSystem, DS.ProjectInfo) 'Vc AS PLAIN STRESS, ACI 318
        MSG = "   Ultimate design shear strength stress for plain concrete According to ACI 318, PHI=0.75: FVc.ult = " & Math.Round(VcU, 3) & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitD & "2"
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' The shear depth is the chord where two piles overlap, W·sin(A). For W=1 and A=66.42
        ' degrees, sin is 0.9165, so DvC is 0.9165.
        DvC = (0.5 * MyW.W * Math.Sin(A)) * 2
        ' Counts two shear planes. ConvLD is applied twice to convert the length squared into the
        ' stress's area unit.
        Cap5 = 2 * DvC * DS.ProjectInfo.ConvLD * VcU * DS.ProjectInfo.ConvLD

        MSG = "   Depth of pile subjected to shear: Dvc= 0.5 Pile.D x sin(a) x 2 = " & Math.Round(DvC, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        MSG = MSG & "        (this depth is determined at the intersection of the two piles)" & vbCrLf
        MSG = MSG & "   Shear capacity Vcap = 2 sides x Dvc x FVc.ult x (" & MODprojectInfo.GeneralInfo.UnitL & " to " & MODprojectInfo.GeneralInfo.UnitD & " unit conversion factor^2) = "

        MSG = MSG & "   Vcap = " & Math.Round(DvC, 3) & " x " & Math.Round(VcU, 4) & " x " & Math.Round(MODprojectInfo.GeneralInfo.ConvLD, 7) & "^2 = " & Math.Round(Cap5, 3) & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

        ' Stages whose IsActive flag is False are skipped, and their result arrays keep whatever
        ' they held before.
        For N As Integer = 0 To MyW.IsActive.GetUpperBound(0)
            If MyW.IsActive(N) = True Then
                MSG = "   Calculate arch stress checks for secant pile and stage " & N & vbCrLf

                Cap3 = FindMaxTotalLateralStress(MyW, N)

                MyW.LagPressure(N) = Cap3
                MyW.LagV(N) = S1 * Cap3
                MyW.LagVcap(N) = Cap5
                ' A ratio above 1 means the arch shear exceeds the capacity. A zero Cap5 gives
                ' Infinity or NaN rather than an error, since these are Doubles.
                MyW.LagFSv(N) = MyW.LagV(N) / MyW.LagVcap(N)
                MSG = MSG & "       Max. net lateral stress:     sh.net = " & Math.Round(Cap3, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                MSG = MSG & "       shear on arch:  V.crit= s1 x sh.net = " & Math.Round(S1, 3) & MODprojectInfo.GeneralInfo.UnitL & " x " & Math.Round(Cap3, 3) & MODprojectInfo.GeneralInfo.UnitS & " = " & Math.Round(MyW.LagV(N), 3) & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                MSG = MSG & "       Shear check ratio:      V.crit/Vcap = " & Math.Round(MyW.LagV(N), 3) & "/" & Math.Round(MyW.LagVcap(N), 3) & " = " & Math.Round(MyW.LagFSv(N), 3) & vbCrLf
                MOD_ScratchWriter.MyScratch.WriteMSG(MSG)


                ' The arch is treated as simply supported over S1 under the net stress. Example:
                ' sh.net=10 and S1=1.2 give M=1.8, and P is half the load, 6, divided by cos(TH1).
                M = Cap3 * S1 ^ 2 / 8
                P = Cap3 * S1 * 0.5 / Math.Cos(TH1)

                MyW.LagM(N) = M
                MyW.LagP(N) = P
                MSG = "       Design moment for arch: Mdes = sh.net x s1^2/8 = " & Math.Round(Cap3, 3) & " x " & Math.Round(S1, 3) & "^2/8= " & Math.Round(MyW.LagM(N), 3) & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                MSG = MSG & "       Design axial load on arch: Pdes = 0.5 x sh.net x s1 x cos(TH1) = 0.5 x " & Math.Round(Cap3, 3) & " x " & Math.Round(S1, 3) & "x cos(" & Math.Round(TH1 * 180 / Math.PI, 2) & ") = " & Math.Round(MyW.LagP(N), 3) & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

                ' Winkler curved-beam stresses. The outer fiber takes -M and the inner fiber +M,
                ' each divided by h·e·(fiber radius), plus the mean axial stress P/h. Positive
                ' values are treated as compression below.
                sigR1 = -M * CO / (v * e * ro) + P / v
                sigR2 = M * ci / (v * e * Ri) + P / v

                ' Both stresses are converted to the output stress unit after the formula, so the
                ' geometry stays in length units throughout.
                sigR2 = sigR2 * 1 / (DS.ProjectInfo.ConvLD ^ 2 * DS.ProjectInfo.ConvE * DS.ProjectInfo.ConvAE)
                sigR1 = sigR1 * 1 / (DS.ProjectInfo.ConvLD ^ 2 * DS.ProjectInfo.ConvE * DS.ProjectInfo.ConvAE)

                MSG = "       Stress on outer fiber: SigmaRo = -Mdes x Co/(h x e x Ro) + Pdes /h = " & Math.Round(sigR1, 5) & MODprojectInfo.GeneralInfo.UnitFy & vbCrLf
                MSG = MSG & "       Stress on inner fiber: SigmaRi = Mdes x Ci/(h x e x Ro) + Pdes /h = " & Math.Round(sigR2, 5) & MODprojectInfo.GeneralInfo.UnitFy & vbCrLf
                MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

                MyW.Secant_StressRi(N) = sigR2
                MyW.Secant_StressRo(N) = sigR1
                ' The outer fiber's capacity follows its sign: compression capacity when
                ' non-negative, tension capacity when negative.
                If MyW.Secant_StressRo(N) >= 0 Then
                    MSG = "       Outer stress is compressive, design capacity Cap.Ro=  outer determined from CapC = " & Math.Round(Cap2, 3) & vbCrLf
                    MyW.Secant_QuCapT(N) = Cap2
                Else
                    MSG = "       Outer stress is tensile, design capacity Cap.Ro= outer determined from CapT = " & Math.Round(Cap1, 3) & vbCrLf
                    MyW.Secant_QuCapT(N) = Cap1
                End If
                MyW.Secant_QuCap(N) = Cap2
                ' The governing ratio compares the signed inner stress with compression capacity
                ' and the outer stress's magnitude with its chosen capacity.
                MyW.LagFSm(N) = Math.Max(sigR2 / MyW.Secant_QuCap(N), Math.Abs(sigR1) / MyW.Secant_QuCapT(N))

                MSG = MSG & "       Critical stress ratio = Max(SigmaRi/CapC, SigmaRo/Cap.Ro) = " & Math.Round(MyW.LagFSm(N), 3) & vbCrLf
                MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

            End If
        Next
        MSG = "* End calculations for secant pile wall: determine internal arching stresses on unreinforced pile" & vbCrLf
        MSG = MSG & "*******************************************************************************************" & vbCrLf

        MOD_ScratchWriter.MyScratch.WriteMSG(MSG)

    End Sub
    ''' <summary>
    ''' Returns the largest net lateral stress over all stages. It starts from 0, and inactive
    ''' stages contribute 0, so the result is never negative.
    ''' </summary>
    Function FindMaxTotalLateralStress(ByRef MyW As Wall) As Double
        Dim N As Integer
        Dim Cap3 As Double

        For N = 0 To MyW.IsActive.GetUpperBound(0)
            Cap3 = FindMaxTotalLateralStress(MyW, N)
            FindMaxTotalLateralStress = Math.Max(FindMaxTotalLateralStress, Cap3)

        Next
    End Function
    ''' <summary>
    ''' Returns 0 for an inactive stage. On Error Resume Next means a failing statement, such as an
    ''' out-of-range index, is skipped and the running maximum keeps its value.
    ''' </summary>
    Function FindMaxTotalLateralStress(ByRef MyW As Wall, ByRef MyN As Integer) As Double
        On Error Resume Next
        Dim I As Integer
        Dim Sl As Double
        Dim Sr As Double
        Dim Dt As Double

        If MyW.IsActive(MyN) = False Then
            Exit Function
        End If
        ' Only nodes between the wall top and its tip at Top - L are scanned.
        Dt = MyW.Top - MyW.L
        For I = 0 To MyW.EL.GetUpperBound(0)
            If MyW.EL(I) <= MyW.Top And MyW.EL(I) >= Dt Then

                ' Positive EQI and QpresI add to the left side, and negative ones add their
                ' magnitude to the right. For example, EQI=-3 adds 0 left and 3 right.
                Sl = MyW.SpLI(I).R(MyN) + MyW.WpresL(I, MyN) + Math.Max(MyW.EQI(I, MyN), 0) + Math.Max(MyW.QpresI(I, MyN), 0)
                Sr = MyW.SpRI(I).R(MyN) + MyW.WpresR(I, MyN) + Math.Abs(Math.Min(MyW.EQI(I, MyN), 0)) + Math.Abs(Math.Min(MyW.QpresI(I, MyN), 0))
                ' The direction of the net push does not matter; only the largest magnitude is
                ' kept.
                FindMaxTotalLateralStress = Math.Max(FindMaxTotalLateralStress, Math.Abs(Sl - Sr))
            End If
        Next
    End Function

    ''' <summary>
    ''' For stage MyN, builds unbraced lengths per wall node in LxA and LyA, sized Nd+1. It then
    ''' stores a moment capacity per node in MultL and MultR.
    ''' </summary>
    Sub CONCCOLWALL_Mcapacity(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByVal MyP() As Double, ByRef MyU As Integer, ByRef WIndex As Integer, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef MyI As MODprojectInfo.ProjectInformation)

        Dim tFTCb As MOD_Loads.BeamLoad
        Dim m As Double
        Dim mc As Integer
        Dim J As Integer, I As Integer
        Dim K As Integer, L As Integer
        Dim Col As Integer
        Dim Row As Integer


        'FIND IF THERE ARE ANY LEVELS BELOW
        Col = -1

        Dim B() As Integer
        Dim BB() As Integer

        Dim NW As Integer
        Dim cK As MOD_SteelBeams.Beam_Check
        Dim LxA() As Double
        Dim LyA() As Double
        Dim LxP As Double
        Dim Mp As Double

        NW = MyW.Nd
        ReDim LxA(NW)
        ReDim LyA(NW)

        'FIND IF THERE IS ANY STRUT SUPPORT BELOW
        Try

            ' Collects active supports attached to this wall at either end. B holds the node
            ' nearest each support's elevation and BB the support's index. An exception resets Col
            ' to -1, which is handled as no supports.
            For I = 0 To MySP.GetUpperBound(0)
                If MySP(I).IsActive(MyN) = False Then Continue For
                If MySP(I).WallIndex = WIndex Or MySP(I).WallIndexEnd = WIndex Then
                    Col = Col + 1
                    ReDim Preserve B(Col)
                    ReDim Preserve BB(Col)
                    B(Col) = Find_iAtEL(MyW, MySP(I).Z)
                    BB(Col) = I
                End If
            Next
        Catch ex As Exception
            Col = -1
        End Try

        Try
            ' With no supports, Mp is the lower of the left-surface end and right-surface start.
            ' Nodes at or above Mp get a cantilever length EL(0)-Mp, never below 1, and lower
            ' nodes get 1.
            If Col < 0 Then
                'NO STRUT SUPPORT IS FOUND
                J = MyST.SurfaceL.GetUpperBound(0)
                Mp = Math.Min(MyST.SurfaceL(J).Y, MyST.SurfaceR(0).Y)
                For I = 0 To MyW.Nd
                    If MyW.EL(I) >= Mp Then
                        LxA(I) = Math.Max(MyW.EL(0) - Mp, 1)
                        LyA(I) = MyW.Lb
                    Else
                        LxA(I) = 1
                        LyA(I) = 1
                    End If
                Next
                GoTo CalculateCapacity
            End If
        Catch ex As Exception
        End Try

        ' Sorts the supports by ascending node index and swaps BB alongside B so each pair stays
        ' matched.
        For J = 0 To Col
            For K = J To Col
                If B(J) > B(K) Then
                    L = B(J)
                    mc = BB(J)
                    B(J) = B(K)
                    BB(J) = BB(K)
                    B(K) = L
                    BB(K) = mc
                End If
            Next
        Next

        'CHECK IF INVERT IS GREATER THAN ANY STRUT
        Dim MWindex As Integer
        ' Drops supports below the excavation node. If the first one is already below it, Col
        ' becomes -1 and both arrays are emptied.
        MWindex = MyW.iExc(MyN)
        For I = 0 To Col
            If B(I) > MWindex Then
                'RESIZE COL
                Col = I - 1
                ReDim Preserve B(Col)
                ReDim Preserve BB(Col)
                Exit For
            End If
        Next


        ' Appends the excavation node as the last span boundary, so the lowest span ends at the
        ' excavation.
        Col = Col + 1
        ReDim Preserve B(Col)
        B(Col) = MyW.iExc(MyN)
        'CALCULATE LAG SPANS
        J = MyST.SurfaceL.GetUpperBound(0)
        Mp = Math.Min(MyST.SurfaceL(J).Y, MyST.SurfaceR(0).Y)
        Try
            ' Spans are switched one node late. Example: EL(0)=0, a support at node 5 (EL -5) and
            ' excavation node 12 (EL -12) give length 5 to nodes 0 through 6, length 7 to nodes 7
            ' through 12, and 1 below.
            m = MyW.EL(0) - MyW.EL(B(0))
            K = 0
            For I = 0 To MyW.Nd
                If I <= MyW.iExc(MyN) Then
                    LxA(I) = m
                    LyA(I) = MyW.Lb
                    If I > B(K) And Col > 0 Then
                        'SWITCH UPPER STRUT
                        K = K + 1
                        m = MyW.EL(B(K - 1)) - MyW.EL(B(K))
                    End If
                Else
                    LxA(I) = 1
                    LyA(I) = 1
                End If
            Next
        Catch ex As Exception

            ' On any error, one span from the top to the excavation node is used for every node
            ' down to it.
            m = MyW.EL(0) - MyW.EL(MyW.iExc(MyN))
            For I = 0 To MyW.Nd
                If I <= MyW.iExc(MyN) Then
                    LxA(I) = m
                    LyA(I) = MyW.Lb
                Else
                    LxA(I) = 1
                    LyA(I) = 1
                End If
            Next
        End Try

' Nodes flagged DoNotUseBaseWall for this stage are skipped and keep their previous values. Each
' computed capacity is stored for both faces.
CalculateCapacity:
        cK.Kx = 1
        cK.Ky = 1
        cK.CmX = 1
        cK.CmY = 1
        cK.Cb = 1
        For I = 0 To MyW.Nd
            If MyW.DoNotUseBaseWall(I, MyN) = True Then
                Continue For
            End If
            cK.Lb = LyA(I)
            cK.Lx = LxA(I)
            cK.Ly = LyA(I)

            LxP = CIRCOL_MultCONV(MyW.Diaphragm(MyW.SlabIndex(I)), 0, MyU, False, MREB(MyW.ConcSteelIndex).Ft(0), 0, MCONC, MREB, MyI)
            MyW.MultL(I, MyN) = LxP
            MyW.MultR(I, MyN) = LxP
        Next


    End Sub
End Module
