' Computes the lateral earth pressure that strip surcharges put on a wall. Each strip is cut into
' 50 segments, each segment is reduced to a line load at its centroid, and closed-form line-load
' stresses are summed. Calculate_StripSurcharges runs once per stage and walks every active
' surcharge. It either adds field surcharges to the wall's vertical stress arrays or calls
' SH_StripLoad at every wall node. SH_StripLoad calls DH_StripLoad for each segment, and
' DH_StripLoad calls SH_LineLoad. Results are added into the caller's Wall arrays by reference, so
' repeated calls accumulate.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports DEEPEX
Imports CorrelationControl
Imports CBIOS4NET
Imports DevExpress.XtraReports.UI
Imports CodeStructures
Imports DEEP.ModMain

Partial Module ModMain
#Region "    STRIP LOADS"
    ''' <summary>
    ''' Horizontal stress at offset DX and depth DZ from a line load with vertical part MyPZ and
    ''' horizontal part MyPX, returned as the sum of one term per component. Surface loads use the
    ''' Flamant solution, or a rigid-wall curve when UseHwallEquationB is set. Buried loads at depth
    ''' d use Melan's half-plane solution. DH, H and K are set in the first branch and reused in the
    ''' second; both branches test the same IsSurface flag, so they are always set when needed.
    ''' </summary>
    Function SH_LineLoad(ByVal MyPX As Double, ByVal MyPZ As Double, _
                         ByVal v As Double, ByVal DZ As Double, _
                         ByVal DX As Double, ByVal IsSurface As Boolean, _
                         ByRef d As Double, ByVal Hwall As Double, ByRef UseHwallEquationB As Boolean) As Double
        'DZ IS POSITIVE DOWNWARD
        Dim GammaH As Double
        Dim K As Double
        Dim DH As Double
        Dim DH1 As Double
        Dim R As Double
        Dim H As Double, Ha As Double
        Dim b As Double
        Dim F5 As Double
        If IsSurface Then
            If UseHwallEquationB = False Then
                ' R is r^4, with r the distance from load to point. Example: DX = 1, DZ = 1, MyPZ
                ' = 10 gives R = 4 and GammaH = 2*10*1*1/(PI*4) ≈ 1.59.
                R = (DX ^ 2 + DZ ^ 2) ^ 2
                GammaH = 2 * MyPZ * DX ^ 2 * DZ / (Math.PI * R)
            Else
                'PROGRAMED Elaston eq. from graph see TM page 9-6
                'variable names from TM, H used instaed of t,  y= y/H, and x = x/H for plane strain (rigid walls)
                If Hwall <= 0 Then Hwall = 1
                ' H and Ha hold the offset and depth normalised by the wall height, m = |DX|/Hwall
                ' and n = DZ/Hwall. Negative depths clip to 0, and a non-positive Hwall has
                ' already been replaced by 1 so the divisions stay finite.
                H = Math.Max(Math.Abs(DX / Hwall), 0)
                Ha = Math.Max((DZ / Hwall), 0)
                ' Close to the wall (m ≤ 0.4) the curve is frozen at m = 0.4 (0.16 = 0.4^2).
                ' Example: MyPZ = 10, Hwall = 5, DX = 1, DZ = 2 gives m = 0.2, n = 0.4 and GammaH
                ' = 0.2*2*0.4/(0.32)^2 ≈ 1.56.
                If H <= 0.4 Then
                    GammaH = 0.2 * MyPZ / Hwall * (Ha) / (0.16 + Ha ^ 2) ^ 2
                Else
                    ' Beyond m = 0.4 the full 1.28*m^2*n/(m^2+n^2)^2 form applies. At m = 0.4 its
                    ' coefficient is 1.28*0.16 = 0.2048, so the two branches nearly meet.
                    GammaH = 1.28 * MyPZ / Hwall * (Ha * (H) ^ 2) / (H ^ 2 + Ha ^ 2) ^ 2
                End If
            End If
        Else
            'MELAN EQUATIONS 
            ' " Foundations and Retaining Structures Research and Practice'
            ' '  J.L.Briaud pg 134-135 and pg126
            ' Eq. 5.19b and 5.19  a for Vertical load PZ
            '  Eq. 5.20a and 5.20b for horizontal Load PX
            K = (1 - v) / v
            ' DH is the distance from the buried load to the point and DH1 is the point's depth
            ' below the surface. H is the distance to the load's mirror image above the surface,
            ' whose vertical offset is DZ + 2d.
            DH = Math.Sqrt(DX ^ 2 + DZ ^ 2)
            DH1 = DZ + d
            H = Math.Sqrt(DX ^ 2 + (d + DH1) ^ 2)

            ' First Melan group, scaled by (K+1)/(2K). With v = 0.35, K = (1-0.35)/0.35 ≈ 1.857
            ' and the factor is about 0.77.
            b = (DH1 - d) * DX ^ 2 / DH ^ 4 + ((DH1 + d) * (DX ^ 2 + 2 * d ^ 2) - 2 * d * DX ^ 2) / H ^ 4 + 8 * d * DH1 * (d + DH1) * DX ^ 2 / H ^ 6
            b = b * (K + 1) / (2 * K)
            ' Second Melan group, scaled by (K-1)/(4K). For v = 0.5, K = 1 and this term vanishes.
            F5 = (-(DH1 - d) / DH ^ 2 + (DH1 + 3 * d) / H ^ 2 + 4 * DH1 * DX ^ 2 / H ^ 4) * (K - 1) / (4 * K)
            GammaH = MyPZ / Math.PI * (b + F5)
        End If
        'X runs parallel to horizontal strip load
        If IsSurface Then
            ' Horizontal-load Flamant term 2*PX*x^3/(PI*r^4). Its sign follows DX, but
            ' DH_StripLoad passes |DX| and applies the side sign itself.
            R = (DX ^ 2 + DZ ^ 2) ^ 2
            GammaH = GammaH + 2 * MyPX * DX ^ 3 / (Math.PI * R)
        Else
            'MELAN EQUATIONS ' '  J.L.Briaud pg 134-135 and pg126
            ' Eq. 5.19c and 5.19d for vertical load PZ
            'Eq. 5.20c and 5.20d for horizontal Load PX
            b = DX ^ 2 / DH ^ 4 + (DX ^ 2 + 8 * d * DH1 + 6 * d ^ 2) / H ^ 4 + 8 * d * DH1 * (d + DH1) ^ 2 / H ^ 6
            ' Same (K+1)/(2K) scaling as the vertical-load group, reusing DH, DH1 and H from
            ' above.
            b = b * (K + 1) / (2 * K)
            F5 = (1 / DH ^ 2 + 3 / H ^ 2 - 4 * DH1 * (d + DH1) / H ^ 4) * (K - 1) / (4 * K)
            ' The horizontal-load Melan terms are multiplied by DX before being added, so a point
            ' directly under the load (DX = 0) gets no contribution from PX.
            GammaH = GammaH + MyPX * DX / Math.PI * (b + F5)
        End If
        SH_LineLoad = GammaH
    End Function
    ''' <summary>
    ''' Vertical-stress counterpart of SH_LineLoad, again one term per load component. The surface
    ''' case uses Flamant, and the buried case uses a form with Poisson ratio v.
    ''' </summary>
    Function SZ_LineLoad(ByVal MyPX As Double, ByVal MyPZ As Double, _
                         ByVal v As Double, ByVal DZ As Double, _
                         ByVal DX As Double, ByVal IsSurface As Boolean) As Double
        'DZ IS POSITIVE DOWNWARD
        Dim GammaV As Double, R As Double, Rho As Double
        If IsSurface Then
            R = (DX ^ 2 + DZ ^ 2) ^ 2
            ' For a point straight below the load (DX = 0, DZ = 2, MyPZ = 10): R = 16 and GammaV =
            ' 2*10*8/(PI*16) ≈ 3.18, which is 2P/(PI*z).
            GammaV = 2 * MyPZ * DZ ^ 3 / (Math.PI * R)
        Else
            Rho = DX ^ 2 + DZ ^ 2
            ' Math.Max clips the buried vertical-load term to zero, so negative (tensile) values
            ' never reduce the total.
            GammaV = MyPZ * Math.Max((DZ / ((2 * Math.PI) * (1 - v) * (Rho)) * (-(1 - 2 * v) / 2 + DX ^ 2 / Rho)), 0)
        End If
        If IsSurface Then
            R = (DX ^ 2 + DZ ^ 2) ^ 2
            GammaV = GammaV + 2 * MyPX * DX * DZ ^ 2 / (Math.PI * R)
        Else
            Rho = DX ^ 2 + DZ ^ 2
            ' The horizontal-load buried term is clipped to zero on its own, independently of the
            ' vertical-load term.
            GammaV = GammaV + MyPX * Math.Max((DZ / ((2 * Math.PI) * (1 - v) * (Rho)) * ((3 - 2 * v) / 2 - DX ^ 2 / Rho)), 0)
        End If

        SZ_LineLoad = GammaV
    End Function
    ''' <summary>
    ''' Melan vertical stress for a line load Pz buried at depth d, at offset X and depth Z. Only
    ''' Type 0 sets the result, and any exception is swallowed.
    ''' </summary>
    Public Function Melan_LineLoadS(ByRef X As Double, ByRef Pz As Double, _
                                   ByRef Z As Double, ByRef d As Double, _
                                   ByRef v As Double, ByVal Type As Integer) As Double
        Dim K As Double
        Dim DH As Double, DH1 As Double
        Dim F5 As Double
        Try
            K = (1 - v) / v
            DH = Math.Sqrt((Z - d) ^ 2 + X ^ 2)
            ' DH1 starts as the distance to the image load at depth -d and is then scaled by
            ' 2d/(d+Z) before use in the formula.
            DH1 = Math.Sqrt((Z + d) ^ 2 + X ^ 2)
            DH1 = 2 * d / (d + Z) * DH1
            Select Case Type
                Case 0
                    'Vertical Load
                    F5 = (Pz) / Math.PI * (((K + 1) / (2 * K)) * ((Z - d) ^ 3 / DH ^ 4 + (Z + d) * _
                    ((Z + d) ^ 2 + 2 * d * Z) / DH1 ^ 4 - (8 * d * Z * (d + Z) * X ^ 2 / _
                    DH1 ^ 6)) + (K - 1) / (4 * K) * ((Z - d) / DH ^ 2 + (3 * Z + d) / _
                    DH1 ^ 2 - 4 * Z * X ^ 2 / DH1 ^ 4))
                    Melan_LineLoadS = F5
                Case 1
                    'Horizontal Load
            End Select
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Adds strip-surcharge effects for stage MyN to wall MyW. Horizontal pressures go into QpresI
    ''' and QpresJ, one per Poisson ratio, while field surcharges can instead go into the vertical
    ''' stress arrays SvL/SvTL or SvR/SvTR. Each load factor text is appended to EchoString and
    ''' written to the scratch log.
    ''' </summary>
    Public Sub Calculate_StripSurcharges(ByVal MyN As Integer, ByRef MyW As Wall, _
                                         ByVal MyST As Stage, ByVal Windex As Integer, _
                                         ByRef DS As MOD_DesignSections.DesignSection, _
                                         ByRef TempUserCode As MOD_SoilCodes.General_SoilCode, _
                                         ByRef SoilCase1 As Integer, ByRef EchoString As String, _
                                         ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, _
                                         ByRef StandardFactor As Double, _
                                         ByVal AddFieldSurchargesAsVerticalToWallB As Boolean, _
                                         ByVal IgnoreFieldSurcargesB As Boolean, _
                                         ByRef UseRigidityEquationsB As Boolean)
        '^^^^^^^  subroutine arguments  ^^^^^^^
        ' MyN............are strip surcharges on/off during a stage
        Dim WallX As Double, YSurfTop As Double, SideFactor As Double
        Dim LoadPoint As Dpoint
        Dim I As Integer, NS As Integer, J As Integer
        Dim WallSide As Integer = -1
        Dim PresI As Double, PresJ As Double
        Dim IsSurfaceB As Boolean
        Dim Poisson As Double = 0.35
        Dim YSurf As Double
        Dim LF As Double = 1
        ' Negative stage elastic factors clip to 0, which removes every strip pressure except
        ' surface loads under the rigidity equations.
        Dim ElasticFactor As Double = Math.Max(MyST.mElasticLoads, 0)
        Dim ElasticF As Double
        Dim Qv As Double = 0
        Dim UseRigidity As Boolean = UseRigidityEquationsB
        Dim ZMax As Double
        Dim FDrive As Double = 1
        Dim LFString As String, Tabs As String
        Try
            ' If the surcharge array was never dimensioned, GetUpperBound throws and the routine
            ' returns without touching the wall.
            NS = DS.Surcharges.GetUpperBound(0)
        Catch ex As Exception
            Exit Sub
        End Try
        Tabs = vbTab & vbTab
        For I = 0 To NS
            If DS.Surcharges(I).IsActive(MyN) Then
                ' ZMax is the higher end elevation of the strip. Wall nodes above it receive no
                ' horizontal pressure.
                ZMax = Math.Max(DS.Surcharges(I).Z(0, MyN), DS.Surcharges(I).Z(1, MyN))
                WallSide = 0
                LFString = ""
                LF = MOD_LoadCombinations.LoadFactor_StripSurcharge(MyN, DS.Surcharges(I), I, DS, MyST, TempUserCode, _
                                                                    SoilCase1, LFString, DR_Side, UseStandardFactorB, _
                                                                    StandardFactor, Tabs)
                ' ElasticF is reset for each surcharge because the rigidity case below overrides
                ' it to 1 for that surcharge only.
                ElasticF = ElasticFactor
                EchoString = EchoString & LFString
                MOD_ScratchWriter.MyScratch.WriteMSG(Tabs & LFString)
                MOD_ScratchWriter.MyScratch.WriteMSG(Tabs & "Load Factor: LF= " & CStr(LF))
                If Not DS.Surcharges(I).IsOnWall Then
                    ' A surcharge with WallIndex -1 is processed for any Windex. Otherwise it must
                    ' match this wall.
                    If DS.Surcharges(I).WallIndex = Windex Or DS.Surcharges(I).WallIndex = -1 Then
                        If Not DS.Surcharges(I).IsSurface Then
                            ' A buried surcharge is skipped when either end sits more than 0.01
                            ' above the ground at that X.
                            YSurf = Y_Surface(MyN, DS.Surcharges(I).X(0), MyST, MyW)
                            If DS.Surcharges(I).Z(0, MyN) > YSurf + 0.01 Then Continue For
                        End If
                        If Not DS.Surcharges(I).IsSurface Then
                            YSurf = Y_Surface(MyN, DS.Surcharges(I).X(1), MyST, MyW)
                            If DS.Surcharges(I).Z(1, MyN) > YSurf + 0.01 Then Continue For
                        End If
                        WallX = 0
                        YSurfTop = 0
                        SideFactor = 0
                        ' The side is chosen from the strip's first X. At or left of the wall face
                        ' it is the left side, with the top taken from the last SurfaceL point. At
                        ' or beyond X + 0.75*W it is the right side, with the top from the first
                        ' SurfaceR point. Example: MyW.X = 10, W = 2 puts 11.4 in neither case, so
                        ' SideFactor stays 0, WallSide stays 0 and nothing is added.
                        Select Case DS.Surcharges(I).X(0)
                            Case Is <= MyW.X
                                WallX = MyW.X
                                ' Reusing NS does not change the outer loop, since a VB For loop
                                ' evaluates its end value once on entry.
                                NS = MyST.SurfaceL.GetUpperBound(0)
                                YSurfTop = MyST.SurfaceL(NS).Y
                                SideFactor = 1
                                WallSide = -1
                            Case Is >= MyW.X + MyW.W * 0.75
                                WallX = MyW.X + MyW.W
                                NS = 0
                                YSurfTop = MyST.SurfaceR(0).Y
                                SideFactor = 1
                                WallSide = 1
                        End Select
                        LoadPoint.X = WallX
                        If DS.Surcharges(I).IsFieldSurcharge And DS.Surcharges(I).IsSurface Then
                            ' Surface field surcharges are dropped entirely when
                            ' IgnoreFieldSurcargesB is set.
                            If IgnoreFieldSurcargesB Then Continue For
                        End If
                        If AddFieldSurchargesAsVerticalToWallB Then
                            If DS.Surcharges(I).IsFieldSurcharge And DS.Surcharges(I).IsSurface Then
                                ' FDrive divides the driving-earth factor out of LF. Example: qZ =
                                ' 10, LF = 1.5, F_DriveEarth = 1.35 gives Qv ≈ 11.1.
                                FDrive = 1
                                If LF <> 0 Then
                                    If TempUserCode.S(0).F_DriveEarth <> 1 Then
                                        FDrive = TempUserCode.S(0).F_DriveEarth
                                    End If
                                End If
                                If WallSide = -1 Then
                                    ' Left-side loads use the intensity at end 1 of the strip. A
                                    ' positive Qv is added at nodes at or below the top surface,
                                    ' and a negative one only at nodes above it.
                                    Qv = DS.Surcharges(I).qZ(1, MyN) * LF / FDrive
                                    If Qv >= 0 Then
                                        For J = 0 To MyW.Nd
                                            If MyW.EL(J) <= YSurfTop Then
                                                MyW.SvL(J, MyN) += Qv
                                                MyW.SvTL(J, MyN) += Qv
                                            End If
                                        Next J
                                    Else
                                        For J = 0 To MyW.Nd
                                            If MyW.EL(J) > YSurfTop Then
                                                MyW.SvL(J, MyN) += Qv
                                                MyW.SvTL(J, MyN) += Qv
                                            End If
                                        Next J
                                    End If
                                ElseIf WallSide = 1 Then
                                    ' Right-side loads use the intensity at end 0 of the strip,
                                    ' with the same sign rule for which nodes receive it.
                                    Qv = DS.Surcharges(I).qZ(0, MyN) * LF / FDrive
                                    If Qv >= 0 Then
                                        For J = 0 To MyW.Nd
                                            If MyW.EL(J) <= YSurfTop Then
                                                MyW.SvR(J, MyN) += Qv
                                                MyW.SvTR(J, MyN) += Qv
                                            End If
                                        Next J
                                    Else
                                        For J = 0 To MyW.Nd
                                            If MyW.EL(J) > YSurfTop Then
                                                MyW.SvR(J, MyN) += Qv
                                                MyW.SvTR(J, MyN) += Qv
                                            End If
                                        Next J
                                    End If
                                End If
                                ' A field surcharge handled as vertical stress contributes no
                                ' horizontal pressure.
                                Continue For
                            End If
                        End If
                        IsSurfaceB = DS.Surcharges(I).IsSurface
                        ' Surface loads under the rigidity equations are not scaled by the stage
                        ' elastic factor.
                        If DS.Surcharges(I).IsSurface And UseRigidity Then
                            ElasticF = 1
                        End If
                        For J = 0 To MyW.Nd
                            LoadPoint.Y = MyW.EL(J)
                            ' Only nodes at or below both the retained surface top and the strip's
                            ' higher end receive pressure. Elevations increase upward.
                            If MyW.EL(J) <= YSurfTop And MyW.EL(J) <= ZMax Then
                                Poisson = MyW.nPoissonI(J)
                                PresI = SideFactor * SH_StripLoad(DS.Surcharges(I), MyN, LoadPoint, Poisson, IsSurfaceB, _
                                                                  MyST, MyW, DS, UseRigidity, _
                                                                  DS.Surcharges(I).CutOffAboveElevation) * LF * ElasticF
                                Poisson = MyW.nPoissonJ(J)
                                PresJ = SideFactor * SH_StripLoad(DS.Surcharges(I), MyN, LoadPoint, Poisson, IsSurfaceB, _
                                                                  MyST, MyW, DS, UseRigidity, _
                                                                  DS.Surcharges(I).CutOffAboveElevation) * LF * ElasticF
                                MyW.QpresI(J, MyN) = MyW.QpresI(J, MyN) + PresI
                                MyW.QpresJ(J, MyN) = MyW.QpresJ(J, MyN) + PresJ
                            End If
                        Next J
                    End If
                End If
            End If
            ' Logs the last evaluated node position and the last Qv. Surcharges left through
            ' Continue For write nothing here.
            MOD_ScratchWriter.MyScratch.WriteMSG(Tabs & "Load Position: X" & CStr(I) & "= " & CStr(LoadPoint.X) & _
                                                 " , Z" & CStr(I) & "= " & CStr(LoadPoint.Y) & _
                                                 " Load Magnitude: Qv" & CStr(I) & " = " & CStr(Qv) & vbCrLf)
        Next I
    End Sub
    ''' <summary>
    ''' Integrates one strip into a horizontal stress at point P by summing 50 segment line loads. A
    ''' surface strip follows the ground profile between its X ends, a buried strip with distinct X
    ''' ends follows its own inclined line, and a strip with equal X ends steps in Z. Any exception
    ''' makes the result 0.
    ''' </summary>
    Function SH_StripLoad(ByVal MyS As Surcharge, ByVal MyN As Integer, ByVal P As Dpoint, _
                     ByVal v As Double, ByVal IsSurface As Boolean, ByRef MyST As Stage, _
                     ByRef MyW As Wall, ByRef DS As MOD_DesignSections.DesignSection, _
                     ByRef UseRigidityEquations As Boolean, ByRef CutOffAboveLoad As Double) As Double
        Dim n As Integer = 50
        Dim DX As Double
        Dim DY As Double
        Dim DZ As Double
        Dim p1 As Dpoint, p2 As Dpoint
        Dim q1 As Dpoint, q2 As Dpoint
        Dim i As Double, j As Double
        Dim k As Double, m As Double
        Dim DPX As Double, DPY As Double
        Dim YSUR As Double
        Dim YGround As Double
        Dim SumP As Double = 0
        Dim HwallL As Double, HwallR As Double
        DPX = MyS.X(1) - MyS.X(0)
        DPY = MyS.Z(1, MyN) - MyS.Z(0, MyN)
        Try
            ' Wall heights are the ground elevation at the wall on each side minus the wall bottom
            ' (Top - L). A failed lookup leaves 0, which is then replaced by 1.
            HwallL = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y - (MyW.Top - MyW.L)
        Catch ex As Exception
        End Try
        Try
            HwallR = MyST.SurfaceR(0).Y - (MyW.Top - MyW.L)
        Catch ex As Exception
        End Try
        If HwallL <= 0 Then HwallL = 1
        If HwallR <= 0 Then HwallR = 1
        Try
            ' A zero-length strip contributes nothing.
            If MyS.X(0) = MyS.X(1) And MyS.Z(0, MyN) = MyS.Z(1, MyN) Then Exit Function
            If MyS.IsOnWall = False Then
                If MyS.IsSurface = True Then
                    'NOTES FOR HORIZONTAL STRIP LOADS VERTICAL EQNS ARE NOT USED
                    'NOT NECESSARY TO COMPUTE A DEFLECTION ANGLE FOR THE HORIZONTAL EQN SINCE X,Y ARE CONSTANT
                    'IN THE EQN... ONLY IN THE INTRGRAL FROM -INFINITY TO + INFINITY
                    i = DPX / n
                    ' The rigid-wall height is the left one when the strip ends at or left of the
                    ' wall face, otherwise the right one.
                    If MyS.X(1) <= MyW.X Then
                        YSUR = HwallL
                    Else
                        YSUR = HwallR
                    End If
                    p1.X = MyS.X(0)
                    p1.Y = MyS.Z(0, MyN)
                    q1.X = MyS.qX(0, MyN)
                    q1.Y = MyS.qZ(0, MyN)
                    ' Leaves before the loop, since with DPX = 0 the step i would be 0.
                    If DPX = 0 Then
                        SumP = 0 'set return function to zero because of div. by zero here
                        Exit Function
                    End If
                    Try
                        ' j and k are the rates of change of the horizontal and vertical intensity
                        ' per unit X, used for linear interpolation along the strip.
                        j = (MyS.qX(1, MyN) - MyS.qX(0, MyN)) / DPX
                    Catch ex As Exception
                        j = 0
                    End Try
                    Try
                        k = (MyS.qZ(1, MyN) - MyS.qZ(0, MyN)) / DPX
                    Catch ex As Exception
                        k = 0
                    End Try
                    DY = 0 'for horizontal-surface strip loads the depth distance term d = 0
                    ' The end X(1) + i/2 guarantees the last segment reaches X(1) despite
                    ' rounding. Example: X from 0 to 10 gives i = 0.2 and exactly 50 segments. A
                    ' strip given right-to-left gets a negative step and still works.
                    For DX = MyS.X(0) + i To MyS.X(1) + i / 2 Step i
                        p1.X = DX - i
                        ' Segment ends are placed on the actual ground profile, not on the
                        ' surcharge's stored Z values.
                        p1.Y = Y_Surface(MyN, DX - i, MyST, MyW)
                        p2.X = DX
                        p2.Y = Y_Surface(MyN, DX, MyST, MyW)
                        q2.X = MyS.qX(0, MyN) + j * (DX - MyS.X(0))
                        q2.Y = MyS.qZ(0, MyN) + k * (DX - MyS.X(0))
                        SumP = SumP + DH_StripLoad(q1, q2, p1, p2, P, v, IsSurface, DY, UseRigidityEquations, YSUR)
                        ' Carrying q2 into q1 makes each segment a trapezoid that is continuous
                        ' with its neighbour.
                        q1 = q2
                    Next DX
                Else 'VERTICAL SURFACE STRIP LOADS
                    ' Buried or non-surface strip with two distinct X ends: an inclined line
                    ' integrated along X.
                    If MyS.X(0) <> MyS.X(1) Then 'then strip load is guaranteed not to be a horizontal strip load
                        i = DPX / n
                        p1.X = MyS.X(0)
                        p1.Y = MyS.Z(0, MyN)
                        q1.X = MyS.qX(0, MyN)
                        q1.Y = MyS.qZ(0, MyN)
                        Try
                            ' m is the strip's elevation change per unit X, used to place each
                            ' segment end on the strip line.
                            m = (MyS.Z(1, MyN) - MyS.Z(0, MyN)) / DPX
                        Catch ex As Exception
                            m = 0
                        End Try
                        Try
                            j = (MyS.qX(1, MyN) - MyS.qX(0, MyN)) / DPX
                        Catch ex As Exception
                            j = 0
                        End Try
                        Try
                            k = (MyS.qZ(1, MyN) - MyS.qZ(0, MyN)) / DPX
                        Catch ex As Exception
                            k = 0
                        End Try
                        DY = 0
                        ' When CutOffAboveLoad equals True, points at or above the lower end of
                        ' the strip receive nothing.
                        If CutOffAboveLoad = True And P.Y >= Math.Min(MyS.Z(0, MyN), MyS.Z(1, MyN)) Then
                            'point lies at or above the load: no contribution
                        Else
                            For DX = MyS.X(0) + i To MyS.X(1) + i / 2 Step i
                                p2.X = DX
                                YGround = Y_Surface(MyN, DX, MyST, MyW)
                                p2.Y = MyS.Z(0, MyN) + m * (DX - MyS.X(0))
                                ' A segment end above the ground carries no load, one exactly on
                                ' the ground uses the surface equations, and one below uses the
                                ' buried ones. IsSurface is ByVal, so these changes stay local and
                                ' carry into later segments.
                                If p2.Y > YGround Then
                                    'surcharge is above original ground surface (surcharge is higher than original ground surface)
                                    q2.X = 0
                                    q2.Y = 0
                                ElseIf p2.Y = YGround Then
                                    q2.X = MyS.qX(0, MyN) + j * (DX - MyS.X(0))
                                    q2.Y = MyS.qZ(0, MyN) + k * (DX - MyS.X(0))
                                    IsSurface = True
                                Else 'below surface
                                    q2.X = MyS.qX(0, MyN) + j * (DX - MyS.X(0))
                                    q2.Y = MyS.qZ(0, MyN) + k * (DX - MyS.X(0))
                                    IsSurface = False
                                End If
                                'HARDWIRED into Y_SurfaceGeneral for all Stage surfaces
                                If Not MyS.IsSurface Then DY = Y_SurfaceGeneral(MyN, p1.X, DS) - p1.Y
                                ' DY is the depth of the segment start below the general surface
                                ' and is passed as the Melan load depth d. Rigid-wall equations
                                ' are never used for buried strips.
                                SumP = SumP + DH_StripLoad(q1, q2, p1, p2, P, v, IsSurface, DY, False, 0)
                                p1 = p2
                                q1 = q2
                            Next DX
                        End If
                    Else
                        'Horizontal surcharges GENERAL .. i,j are different here
                        'P is a surface q1, q2
                        i = DPY / n
                        ' Equal X ends: the strip is vertical, so segments step by i = DPY/50 in
                        ' Z. DPY cannot be 0 here, because the zero-length check already returned.
                        p1.X = MyS.X(0)
                        p1.Y = MyS.Z(0, MyN)
                        q1.X = MyS.qX(0, MyN)
                        q1.Y = MyS.qZ(0, MyN)
                        Try
                            ' In this branch j and k are intensity changes per unit Z.
                            j = (MyS.qX(1, MyN) - MyS.qX(0, MyN)) / DPY
                        Catch ex As Exception
                            j = 0
                        End Try
                        Try
                            k = (MyS.qZ(1, MyN) - MyS.qZ(0, MyN)) / DPY
                        Catch ex As Exception
                            k = 0
                        End Try
                        ' DY holds the general surface elevation at the strip's X. Each segment
                        ' then passes DY - p2.Y, its depth below that surface.
                        If Not MyS.IsSurface Then DY = Y_SurfaceGeneral(MyN, p1.X, DS)
                        For DZ = MyS.Z(0, MyN) + i To MyS.Z(1, MyN) + i / 2 Step i
                            p2.X = p1.X 'SAME X-VALUE AS P1
                            p2.Y = DZ
                            YGround = Y_Surface(MyN, p2.X, MyST, MyW)
                            ' Segments above the original ground are skipped, but p1 and q1 still
                            ' advance so the next segment starts at this point.
                            If YGround < p2.Y Then 'Then vert. stripload is above original ground surface (surcharge is higher than original ground surface)
                            Else 'below or at surface strip load
                                q2.X = MyS.qX(0, MyN) + j * (DZ - MyS.Z(0, MyN))
                                q2.Y = MyS.qZ(0, MyN) + k * (DZ - MyS.Z(0, MyN))
                                SumP = SumP + DH_StripLoad(q1, q2, p1, p2, P, v, IsSurface, DY - p2.Y, False, YSUR)
                            End If
                            p1 = p2
                            q1 = q2
                        Next DZ
                    End If
                End If
            End If

        Catch
            ' Any failure inside the integration makes the whole strip contribute 0.
            SumP = 0
        End Try

        SH_StripLoad = SumP 'SumP is a horizontal pressure when called using vertical x,z coords
    End Function
    ''' <summary>
    ''' Reduces one trapezoidal segment, with intensities q1 at P1 and q2 at P2, to a resultant line
    ''' load at its centroid and returns SH_LineLoad's stress at P. The horizontal resultant acts as
    ''' PX and the vertical as PZ.
    ''' </summary>
    Function DH_StripLoad(ByVal q1 As Dpoint, ByVal q2 As Dpoint, _
                        ByVal P1 As Dpoint, ByVal P2 As Dpoint, ByVal P As Dpoint, ByVal v As Double, _
                        ByVal IsSurface As Boolean, ByRef ySUR As Double, _
                        ByRef UseRigidityEquations As Boolean, ByRef Hwall As Double) As Double
        'ySUR is depth to the WALL-ONLY TOP OF STRIP
        'Hwall is depth to the original ground surface -
        'the hypothetical wall does not exist here but it is a distance input required as in TM 9 pg 9-2
        Dim DPL As Double
        Dim LX As Double
        Dim LZ As Double
        Dim XS As Double
        Dim ZS As Double
        Dim XCG As Double
        Dim ZCG As Double
        Dim Q As Double = 0
        Dim DX As Double
        Dim DZ As Double
        Dim Pj As Double
        Try
            LX = P2.X - P1.X
            LZ = P2.Y - P1.Y
            DPL = (LX ^ 2 + LZ ^ 2) ^ 0.5
            ' Resultants equal the mean intensity times the segment length. Example: q1.X = 0,
            ' q2.X = 6 over a length of 3 gives XS = 9.
            XS = (q1.X + q2.X) * DPL / 2 'STATIC MOMENT
            ZS = (q1.Y + q2.Y) * DPL / 2 'STATIC MOMENT
            'the above are areas (width * length)
            'XCG is the centroid of the AREA
            If XS = 0 Then
                ' With zero resultant the centroid falls back to the segment midpoint, avoiding
                ' division by zero.
                XCG = (P1.X + P2.X) / 2
            Else
                ' Trapezoid centroid along X. Continuing the example with P1.X = 0, LX = 3: XCG =
                ' 6*3/9*3/3 = 2, two thirds of the way toward the heavier end.
                XCG = P1.X + q1.X * DPL / XS * LX / 2 + (q2.X - q1.X) * DPL / XS * LX / 3
            End If
            If ZS = 0 Then
                ZCG = (P1.Y + P2.Y) / 2
            Else
                ' The Z centroid is weighted by the vertical intensities, while the X centroid is
                ' weighted by the horizontal ones.
                ZCG = P1.Y + q1.Y * DPL / ZS * LZ / 2 + (q2.Y - q1.Y) * DPL / ZS * LZ / 3
            End If
            ' Distances are passed as absolute values. The side sign is applied separately through
            ' Pj.
            DZ = Math.Abs(ZCG - P.Y)
            DX = Math.Abs(P.X - XCG)
            'Now we must decide whether the load to the left of x. or to the right of x
            If P.X >= XCG Then
                ' A point at or right of the centroid gets +1 and a point to its left gets -1, so
                ' stress from loads on the opposite side reverses direction.
                Pj = 1
            Else
                Pj = -1
            End If
            'Pj is a horizontal stress here resulting from the vertical x,z strip load
            Q = Pj * SH_LineLoad(XS, ZS, v, DZ, DX, IsSurface, ySUR, Hwall, UseRigidityEquations)
        Catch ex As Exception
            ' Any failure in this segment contributes 0 instead of aborting the strip.
            Q = 0
        End Try
        DH_StripLoad = Q
    End Function

    ''' <summary>
    ''' Sums the factored horizontal stress at point (X, Z) from every active surcharge that is not
    ''' on the wall.
    ''' </summary>
    Function Calculate_SH_StripLoads_AtPoint(ByRef MyN As Integer, ByRef S() As Surcharge, _
                                             ByRef X As Double, ByRef y As Double, ByRef Z As Double, _
                                             ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, _
                                             ByRef DS As MOD_DesignSections.DesignSection, _
                                             ByRef LFV As Double, ByRef LFP As Double, _
                                             ByRef UseRigidityEquations As Boolean) As Double
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        'IMPORTANT:  THIS FUNCTION IS ONLY
        'USED WITH THE USER-DEFINED LENGTH
        'of the horizontal surface LOAD PATTERN
        'E.G. THIS IS THE DISTANCE THAT IT IS ASSUMED
        'THAT A SURCHARGE EXTENDS NORMAL TO THE WALL
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

        Dim M As Integer
        Dim P0 As Double
        Dim PRESULT As Double
        Dim P As Dpoint  'DEEPEX POINT
        Dim LFF As Double
        Dim IsSurface As Boolean

        ' The stress point is built from X and Z only.
        P.X = X : P.Y = Z
        Try
            For M = 0 To S.GetUpperBound(0)
                If S(M).IsPerm = True Then
                    ' Permanent surcharges take factor LFP and all others take LFV.
                    LFF = LFP
                Else
                    LFF = LFV
                End If

                'MyS.IsSurface is a surcharge that is a line load vs. an area load
                IsSurface = S(M).IsSurface

                ' With a single wall, every active off-wall surcharge is evaluated against ST and
                ' MyW.
                If DS.UseRightWall = False Then
                    'MyS.X is a horizontal position .. a vertical distance from top of retained wall & x
                    'X .. is far away from the wall face
                    If S(M).IsActive(MyN) = True And S(M).IsOnWall = False Then
                        P0 = SH_StripLoad(S(M), MyN, P, v, IsSurface, _
                                       ST, MyW, DS, _
                                       UseRigidityEquations, S(M).CutOffAboveElevation)
                        PRESULT = PRESULT + P0 * LFF
                    End If
                Else
                    If S(M).IsActive(MyN) = True And S(M).IsOnWall = False Then
                        ' With a right wall, surcharges whose WallIndex is 0 or less use the given
                        ' stage and wall. Others use the right-wall stage DS.StagesR(MyN) and
                        ' DS.MyWall(1).
                        If S(M).WallIndex <= 0 Then
                            P0 = SH_StripLoad(S(M), MyN, P, v, IsSurface, _
                                           ST, MyW, _
                                           DS, UseRigidityEquations, S(M).CutOffAboveElevation)
                        Else
                            P0 = SH_StripLoad(S(M), MyN, P, v, IsSurface, _
                                           DS.StagesR(MyN), DS.MyWall(1), _
                                           DS, UseRigidityEquations, S(M).CutOffAboveElevation)
                        End If
                        PRESULT = PRESULT + P0 * LFF
                    End If
                End If
            Next M
        Catch ex As Exception
        End Try
        ' An exception ends the loop early, so the returned value holds the sum of the surcharges
        ' processed before it.
        Calculate_SH_StripLoads_AtPoint = PRESULT
    End Function
#End Region


End Module
