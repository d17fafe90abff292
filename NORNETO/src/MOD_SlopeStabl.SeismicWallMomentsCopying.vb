' Computes the seismic and wall-resistance moments used for a trial slip surface, copies one
' slip-surface record into another, and writes slope-search settings as delimited text.
' M_seismic_AX sums the horizontal-acceleration moments of segment weights about a center
' elevation. Mresist_Wall caps a wall's ultimate value by the integrated net water force and
' multiplies it by a lever arm above the point where the surface crosses the wall.
' SlopeSearch_ToString appends fields in a fixed order and adds later groups only when myVER
' reaches each threshold.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MOD_SlopeStabl

    ''' <summary>
    ''' Each segment's moment is Wn*aX*(YC - Ytot). Ytot is the mean of four elevations: ys at both
    ''' ends of the segment, ytL and ytR. For example, ys 0 and 2, ytL 4 and ytR 6 give Ytot 3. With
    ''' YC 10, Wn 5 and aX 0.1, the moment is 5*0.1*7 = 3.5.
    ''' </summary>
    Function M_seismic_AX(ByRef S As SlopeSurface, _
                              ByRef XC As Double, ByRef YC As Double, ByRef aX As Double) As Double
        Dim iSeg, N As Integer
        Dim Msx As Double
        ' N comes from Wn, but the loop reads ys(iSeg+1), so ys must hold one more entry than Wn.
        ' This matches the node and segment sizes set in Copy_SlopeSurfaceTo.
        N = S.Wn.GetUpperBound(0)
        Dim Ytot(N) As Double
        For iSeg = 0 To N
            Ytot(iSeg) = (S.ys(iSeg) + S.ytL(iSeg) + S.ys(iSeg + 1) + S.ytR(iSeg)) / 4
            Msx = Msx + S.Wn(iSeg) * aX * (YC - Ytot(iSeg))
        Next iSeg
        Return Msx
    End Function
    Function Mresist_Wall(ByRef MyN As Integer, ByVal DR_SIde As Integer, _
                          ByRef SL As SlopeSearch, ByRef S As SlopeSurface, _
                          ByRef MyW As Wall, _
                          ByRef SLP As SlopePoint, _
                          ByRef R As Double, ByRef ST As Stage, _
                          ByRef DS As DesignSection, _
                          ByRef WaterFDR As Double, _
                          ByRef WaterFRES As Double, _
                          ByRef UseNetWaterForceMethodB As Boolean) As Double
        Dim iSeg, iWall As Integer, iElv As Double
        Dim MM As Double, M As Double
        ' When the surface has no elevation at the wall's X, the wall adds no resisting moment.
        If Y_SpecificSurface(S.xs, S.ys, MyW.X, iElv) = False Then Return 0

        iWall = Find_iAtEL(MyW, iElv)
        ' DR_SIde 1 reads the left-side ultimate values; any other value reads the right side.
        If DR_SIde = 1 Then M = MyW.VultL(iWall, MyN) Else M = MyW.VultR(iWall, MyN)

        If SL.UseWallVult = True Then
            ' For wall types below 6 with steel code 0 or 3, M is rescaled by the Rv ratio of code
            ' 1 to the selected code. Every other case applies FS_STR_Wall only when the stage
            ' enables it.
            If MyW.WallType < 6 Then
                If DS.MySteelCode = 0 Or DS.MySteelCode = 3 Then
                    M = M * SteelCodes(1).Rv / SteelCodes(DS.MySteelCode).Rv
                Else
                    If ST.UseWallFS = True Then M *= ST.FS_STR_Wall
                End If
            Else
                If ST.UseWallFS = True Then M *= ST.FS_STR_Wall
            End If
        End If

        Dim WF_Avg As Double, xNET(MyW.Nd) As Double, WF_NET(MyW.Nd) As Double
        ' Net positions and forces are filled only from iWall down to Nd, using the elevation at
        ' this stage's excavation index. Entries above iWall stay zero.
        For iSeg = iWall To MyW.Nd
            Place_TotalWAtI(MyN, MyW, iSeg, xNET(iSeg), WF_NET(iSeg), MyW.EL(MyW.iExc(MyN)), DR_SIde, WaterFDR, WaterFRES, UseNetWaterForceMethodB)
        Next
        For iSeg = iWall To MyW.Nd - 1
            ' Each interval adds half the sum of two sampled values times the elevation drop
            ' between its ends.
            WF_Avg += 0.5 * (WF_NET(iSeg) + xNET(iSeg + 1)) * (MyW.EL(iSeg) - MyW.EL(iSeg + 1))
        Next iSeg
        ' Multiplying by DR_SIde makes the sign of the water term follow the chosen side.
        WF_Avg *= DR_SIde

        ' For example, M 100 and WF_Avg 80 give M 80. With SLP.Y 12 and iElv 7, the result is 80*5
        ' = 400.
        M = Min(M, WF_Avg)
        MM = M * (SLP.Y - iElv)
        Return MM
    End Function
    Sub Copy_SlopeSurfaceTo(ByRef S1 As SlopeSurface, _
                            ByRef S2 As SlopeSurface)
        Dim iSeg, N As Integer
        N = S1.xs.GetUpperBound(0)

        ' Node arrays get N+1 entries, and the per-segment arrays below get N entries.
        ReDim S2.xs(N) : ReDim S2.ys(N) : ReDim S2.c(N) : ReDim S2.fr(N) : ReDim S2.xt(N)
        ReDim S2.ytL(N) : ReDim S2.ytR(N) : ReDim S2.r(N) : ReDim S2.ub(N) : ReDim S2.ut(N)
        ReDim S2.st(N) : ReDim S2.sve(N) : ReDim S2.Pn(N) : ReDim S2.Tn(N)

        ReDim S2.ca(N - 1) : ReDim S2.fra(N - 1) : ReDim S2.rs(N - 1) : ReDim S2.Narm(N - 1)
        ReDim S2.an(N - 1) : ReDim S2.Tr(N - 1) : ReDim S2.Nr(N - 1) : ReDim S2.Ln(N - 1)
        ReDim S2.Wn(N - 1) : ReDim S2.UbF(N - 1) : ReDim S2.UtF(N - 1) : ReDim S2.UlF(N - 1) : ReDim S2.UlR(N - 1)
        ReDim S2.DT(N - 1) : ReDim S2.DP(N - 1) : ReDim S2.Qy(N - 1) : ReDim S2.Qx(N - 1)
        ReDim S2.PxSUP(N - 1) : ReDim S2.PySUP(N - 1)
        S2.FSrotExists = S1.FSrotExists
        S2.FSslideExists = S1.FSslideExists
        S2.FSrot = S1.FSrot
        S2.FSslide = S1.FSslide

        ' Assigning an array copies its reference, so after these lines S2 shares S1's array
        ' objects, and element changes through either one are visible in both.
        S2.xs = S1.xs
        S2.ys = S1.ys
        S2.c = S1.c : S2.fr = S1.fr : S2.xt = S1.xt
        S2.ytL = S1.ytL : S2.ytR = S1.ytR : S2.r = S1.r
        S2.ub = S1.ub : S2.ut = S1.ut : S2.st = S1.st : S2.sve = S1.sve
        S2.Pn = S1.Pn : S2.Tn = S1.Tn
        S2.ca = S1.ca : S2.fra = S1.fra : S2.rs = S1.rs : S2.Narm = S1.Narm
        S2.PxSUP = S1.PxSUP : S2.PySUP = S1.PySUP
        S2.an = S1.an : S2.Tr = S1.Tr : S2.Nr = S1.Nr : S2.Ln = S1.Ln : S2.Wn = S1.Wn
        S2.UbF = S1.UbF : S2.UtF = S1.UtF
        S2.UlF = S1.UlF : S2.UlR = S1.UlR : S2.DT = S1.DT : S2.DP = S1.DP : S2.Qy = S1.Qy
        S2.Qx = S1.Qx
    End Sub
    ''' <summary>
    ''' The text is appended to e, not replaced. A reader must parse the fields in exactly this
    ''' order and apply the same version checks.
    ''' </summary>
    Sub SlopeSearch_ToString(ByRef e As String, ByRef s As SlopeSearch, ByRef DIVS As String, ByRef myVER As Double)
        e += CStr(s.A_act) & DIVS & CStr(s.A_pas) & DIVS & CStr(s.DX) & DIVS
        e += CStr(s.IncludeAct) & DIVS & CStr(s.IncludePas) & DIVS & CStr(s.nIter) & DIVS
        e += CStr(s.nMIN) & DIVS & CStr(s.nR) & DIVS & CStr(s.nX) & DIVS & CStr(s.nY) & DIVS
        e += CStr(s.R_FinType) & DIVS & CStr(s.R_StartType) & DIVS & CStr(s.Rf_EL) & DIVS
        e += CStr(s.Rf_StrP) & DIVS & CStr(s.Rs_FromBot) & DIVS & CStr(s.Rs_FromSub) & DIVS
        e += CStr(s.SUP_Type) & DIVS & CStr(s.TOL) & DIVS & CStr(s.Type) & DIVS & CStr(s.UseWallShear) & DIVS
        e += CStr(s.UseWallVult) & DIVS & CStr(s.VER_Ndiv) & DIVS & CStr(s.VER_Type) & DIVS
        ' The first group ends with vbCrLf instead of DIVS, which closes that record line.
        e += CStr(s.xL) & DIVS & CStr(s.xR) & DIVS & CStr(s.yB) & DIVS & CStr(s.yT) & vbCrLf
        e += CStr(s.L3D_Type) & DIVS & CStr(s.L3D_Ymin) & DIVS & CStr(s.L3D_Yplus) & vbCrLf
        ' Each later group is its own line. For example, myVER 8.166 writes the groups through the
        ' 8.166 lines but none from 8.173 on.
        If myVER >= 8.155 Then e += CStr(s.Rotation) & DIVS & CStr(s.UseSingleCenter) & DIVS & CStr(s.UseSingleRadius) & DIVS & CStr(s.Option_IncreaseBaseShearDueToTiebacks) & DIVS & CStr(s.rSingle) & vbCrLf
        If myVER >= 8.156 Then e += CStr(s.MP_FSinitial) & DIVS & CStr(s.MP_LamdaZero) & DIVS & CStr(s.MP_mEXP) & DIVS & CStr(s.MP_vEXP) & vbCrLf
        If myVER >= 8.166 Then e += CStr(s.UseExactCoordinates) & DIVS & CStr(s.UseExactRadius) & DIVS & CStr(s.UseRadiiPoints) & vbCrLf
        If myVER >= 8.166 Then e += CStr(s.Xc) & DIVS & CStr(s.Yc) & DIVS & CStr(s.DXX) & DIVS & CStr(s.DZZ) & vbCrLf
        If myVER >= 8.166 Then e += CStr(s.R_Start) & DIVS & CStr(s.R_Fin) & DIVS & CStr(s.RPstart.X) & DIVS & CStr(s.RPstart.Y) & DIVS & CStr(s.RPfinish.X) & DIVS & CStr(s.RPfinish.Y) & vbCrLf
        If myVER >= 8.173 Then e += CStr(s.UseTensionCrack) & DIVS & CStr(s.Crack_FillWithWater) & DIVS & CStr(s.Crack_Auto) & DIVS & CStr(s.Crack_Depth) & vbCrLf
        If myVER >= 8.174 Then e += CStr(s.UseBlockAnalysis) & DIVS & CStr(s.BL_Ndiv) & DIVS & CStr(s.BL_PT1.X) & DIVS & CStr(s.BL_PT1.Y) & DIVS & CStr(s.BL_PT2.X) & DIVS & CStr(s.BL_PT2.Y) & vbCrLf

        If myVER >= 8.175 Then e += CStr(s.Sweep_Act) & DIVS & CStr(s.Sweep_Pas) & DIVS & CStr(s.Sweep_ActUse) & DIVS & CStr(s.Sweep_PasUse) & DIVS & CStr(s.Sweep_ActN) & DIVS & CStr(s.Sweep_PasN) & vbCrLf

        If myVER >= 8.176 Then e += CStr(s.UseUserSurface) & vbCrLf

        If myVER >= 8.184 Then e += CStr(s.SoilNails_UseQskinTests) & vbCrLf
        ' This group is written only when myVER is 9.043 or higher.
        If myVER >= 9.043 Then e += CStr(s.SoilNails_CalculateMobilizationFromIteration) & DIVS & CStr(s.SoilNails_MobilizationInteractionFactor) & DIVS & CStr(s.SoilsNails_MinMobilizationFactor) & vbCrLf

    End Sub
End Module
