Option Strict Off
Option Explicit On

Imports DEEP.DEEPGlobal
Imports System.Math
Imports CorrelationControl
Imports Elegant.Ui

Partial Module ModMain

    ''' <summary>
    ''' Reduce resistance within passive zone (Geosyntheitc)
    ''' </summary>
    ''' <param name="MyST">stage</param>
    Public Sub Calculate_PassiveP_Slope_Wall(ByVal MyN As Integer, ByVal R_Side As Integer, ByRef myW As Wall, ByRef GWT As MODwater.GroundWater,
                                             ByRef MyST As Stage, ByRef MySTF As Stage, ByRef MyB As Boring, ByVal PlaceInArray As Boolean, ByRef PP() As Double,
                                             ByRef MyU As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection,
                                             ByRef UseOptimizationB As Boolean, ByRef UseCustomLineMode As Boolean)
        Dim i As Double, j As Double, k As Integer, a As Double, ua As Double, b As Double, c As Double, d As Double, e As Double, uc As Double, ud As Double, f As Double, g As Double, ue As Double, h As Double,
            nb As Double, uf As Double, ug As Double, uh As Double, nd As Double
        Dim Wp As Double = 0.02, ui As Double, uj As Double, uk As Double, ul As Double, um As Double, nc As Double
        Dim CoarseRatio As Double = 1, itemp As Integer = 0
        nd = myW.Nd

        Dim XTemp As Double, YTemp As Double
        ' UU holds the lowest wedge resistance for each wall node, and XTwo holds the surface X
        ' where it was found; both are sized to the node count.
        Dim XTwo(nd) As Double, YTwo(nd) As Double, UU(nd) As Double, fractD As Double = 1000, MyLayer As Integer, MyResult As Integer, AppliedStress As Double, un As Double, uo As Double,
            w As Double = 0, x As Double, y As Double, z As Double, an As Double
        Dim dss() As Double, EQdss() As Double, EQdssMax() As Double, IterMaxPA_Int As Integer
        Dim ConvergedB2 As Boolean
        Dim X_right As Double, X_left As Double

        Dim StageMain As Stage

        Dim bp As Double, bq As Double
        Dim EL0 As Double, Slope As Double
        Dim CheckFalt As Boolean

        Dim MyTempUnit As Integer = MyU
        Select Case MyTempUnit
            Case 1
                fractD = 1 / MODprojectInfo.GeneralInfo.ConvC
            Case Is >= 2
                fractD = 1 / MODprojectInfo.GeneralInfo.ConvC
        End Select

        x = 0.75
        y = 1.25

        ' x and y bound the trial wedge length as multiples of depth times tan(45° + φ/2). x
        ' defaults to 0.75 when unset and y is kept above x, so if both stage values are 0, x =
        ' 0.75 and y = 0.85.
        x = MyST.Wedge_PASmin
        y = MyST.Wedge_PASmax
        If x = 0.0 Then x = 0.75
        y = Max(y, x)

        If y = x Then
            y = x + 0.1
        End If
        ' z and an are the water levels used for the left and right reference stresses. A custom
        ' water surface replaces them with its elevation at the wall's X and at the first right
        ' surface point.
        z = GWT.Z(MyN)
        an = GWT.Zexc(MyN)

        If (GWT.UseCustomSurface(MyN)) Then
            z = GWT.CustomSurface(MyN).Y_Surface(myW.X)
            an = GWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
        End If

        If (R_Side = 1) Then 'passive region active side
            ' k is the wall node at the elevation of the first right surface point; nodes 0 to k
            ' lie above the passive ground and get zero resistance.
            k = Find_iAtEL(myW, MyST.SurfaceR(0).Y)
            k = Max(k, 0)
            For a = 0 To k
                UU(a) = 0
            Next a

            If (k < myW.Nd) Then
                ''Calculate the old tip
                i = 0.95 * (myW.EL(k) - myW.EL(k + 1))
                j = 5 * (myW.EL(k) - myW.EL(a))

                For a = k + 1 To myW.Nd
                    '//05/31/2013 for speed
                    i = (myW.EL(k) - myW.EL(a)) * x * Tan(PI / 4 + myW.SpRJ(a).Fr(MyN) / 2)
                    j = (myW.EL(k) - myW.EL(a)) * y * Tan(PI / 4 + myW.SpRJ(a).Fr(MyN) / 2)

                    ' Past the first ten nodes below k, the range narrows to within 0.1 of the
                    ' depth around w, the best distance found for the previous node. It never
                    ' starts nearer than 0.7 of the depth.
                    If UseOptimizationB And a > k + 10 Then
                        '//06/03/2013 for speed
                        i = Max(w - 0.1 * (myW.EL(k) - myW.EL(a)), 0.7 * (myW.EL(k) - myW.EL(a)))
                        j = w + 0.1 * (myW.EL(k) - myW.EL(a))
                    End If

                    If (Wp = 0) Then
                        Wp = 0.025 * myW.L
                        If (i = j) Then
                            'might be a problem
                        End If
                    End If
                    UU(a) = 1.0E+10
                    d = 0
                    ' The step grows with depth and shrinks for deeper nodes. A depth of 4 at five
                    ' nodes below k gives 4/37.5 = 0.107; that is floored at 0.1, then capped at
                    ' 0.5 and at a twentieth of the range.
                    Wp = Max(0.1, (myW.EL(k) - myW.EL(a)) / (1.5 * (a - k + 20)))   '20% increment in Rpas
                    Wp = Min(Wp, 0.5)
                    Wp = Min(Wp, Abs(j - i) / 20)
                    For b = myW.X + myW.W + i To myW.X + myW.W + j Step Wp
                        c = Y_Surface(MyN, b, MyST, myW)  '//03/31/2014
                        ' d is the rise over run of the line from the node to the surface point.
                        ' The scan stops once d falls under 0.25, or becomes infinite at zero run,
                        ' so wider trial points past that are not tried.
                        d = (c - myW.EL(a)) / (b - myW.X - myW.W)
                        e = Rx_Pass(MyN, myW, GWT, R_Side, myW.EL(a), myW.X + myW.W, b, MyST, MySTF, MyB, 0, Wp, 0, itemp, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        ' A lower value counts only when itemp, which Rx_Pass receives by
                        ' reference, is above 1 after the call. itemp is set back to 1 once the
                        ' minimum is stored. The best exit point and its distance w feed the
                        ' narrowed range of later nodes.
                        If (e < UU(a) And itemp > 1) Then
                            UU(a) = e
                            UU(a) = Max(UU(a), 0.0)
                            itemp = 1
                            XTwo(a) = (b)
                            w = b - myW.X - myW.W
                            f = 0.8 * (b - myW.X - myW.W)
                            g = 1.5 * (b - myW.X - myW.W)
                        End If
                        If (d < 0.25) Then Exit For
                        If Double.IsInfinity(d) = True Then Exit For
                    Next b
                    i = f
                    j = g
                Next a
            End If
        End If
        If (R_Side = -1) Then 'passive region active side
            ' On the left, the toe node comes from the last surface point, and trial points run
            ' leftward from X, so b decreases by Wp at each step.
            k = Find_iAtEL(myW, MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y)
            k = Max(k, 0)
            For a = 0 To k
                UU(a) = 0
            Next a

            If (k < myW.Nd) Then
                ''Calculate the old tip
                i = -0.95 * (myW.EL(k) - myW.EL(k + 1))
                j = -5.0 * (myW.EL(k) - myW.EL(k + 1))

                For a = k + 1 To myW.Nd
                    UU(a) = 1.0E+10
                    d = 0
                    '//05/31/2013 for speed
                    i = (myW.EL(k) - myW.EL(a)) * x * Tan(PI / 4 + myW.SpRJ(a).Fr(MyN) / 2)
                    j = (myW.EL(k) - myW.EL(a)) * y * Tan(PI / 4 + myW.SpRJ(a).Fr(MyN) / 2)
                    If UseOptimizationB And a > k + 10 Then
                        '//06/03/2013 for speed
                        i = Max(w - 0.1 * (myW.EL(k) - myW.EL(a)), 0.75 * (myW.EL(k) - myW.EL(a)))
                        j = w + 0.1 * (myW.EL(k) - myW.EL(a))
                    End If
                    If (Wp = 0) Then
                        Wp = 0.025 * myW.L
                        If (i = j) Then
                            'might be a problem
                        End If
                    End If
                    ' This follows the right-side step rule but uses 30 in the divisor and has no
                    ' 0.1 floor. A zero step, as when i equals j, is replaced by 0.1 so the loop
                    ' still advances.
                    Wp = (myW.EL(k) - myW.EL(a)) / (1.5 * (a - k + 30))   '20% increment in Rpas
                    Wp = Min(Wp, 0.5)
                    Wp = Min(Wp, Abs(j - i) / 20)
                    If (Wp = 0) Then Wp = 0.1
                    For b = myW.X - i To myW.X - j Step -Wp
                        c = Y_Surface(MyN, b, MyST, myW)  '//03/31/2014
                        d = (c - myW.EL(a)) / (myW.X - b)
                        e = Rx_Pass(MyN, myW, GWT, R_Side, myW.EL(a), myW.X, b, MyST, MySTF, MyB, 0, Wp, 0, itemp, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        If (e < UU(a) And itemp > 1) Then
                            UU(a) = e
                            If (e <= 0) Then
                                a = a
                            End If
                            UU(a) = Max(UU(a), 0.0)
                            itemp = 1
                            XTwo(a) = (b)
                            w = (myW.X - XTwo(a))
                            g = 1.5 * (b - myW.X)
                            f = 0.8 * (b - myW.X)
                        End If
                        If (d < 0.25) Then Exit For
                        If Double.IsInfinity(d) = True Then Exit For
                    Next b
                Next a
            End If
        End If
        'Normalize values
        For a = 1 To myW.Nd - 1
            ' This forward pass lifts a dip to the mean of its neighbours, using the already
            ' updated previous value. For example, 10, 6, 14 becomes 10, 12, 14. The last node is
            ' never changed.
            If (UU(a) < UU(a - 1)) Then
                UU(a) = (UU(a - 1) + UU(a + 1)) / 2.0
            End If
        Next a
        ' The scaling further down multiplies whatever Sp values stand after this call, so it must
        ' stay ahead of that step.
        Resist_Kp(MyN, myW, R_Side)

        ReDim dss(myW.Nd)
        ReDim EQdss(myW.Nd)
        ReDim EQdssMax(myW.Nd)
        If (R_Side = -1) Then
            'use Active side rules
            e = MyST.SurfaceL(0).Y
            For a = 1 To MyST.SurfaceL.GetUpperBound(0)
                e = Max(e, MyST.SurfaceL(a).Y)
            Next a

            StageMain.SurfaceL = New Dpoint(1) {} ''used to compute SVE at the passive toe stage
            StageMain.SurfaceL(0).X = MyST.SurfaceL(0).X
            StageMain.SurfaceL(0).Y = e
            StageMain.SurfaceL(1).X = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).X
            StageMain.SurfaceL(1).Y = e
            For a = 0 To myW.Nd
                If (myW.EL(a) <= e) Then
                    ' This is Rankine Kp = (1 + sin φ)/(1 - sin φ); φ = 30° gives 3. With a
                    ' vertical stress of 50 and c = 5, the pressure is 150 + 2·5·1.732 = 167.3.
                    ' Nodes above the level surface keep 0.
                    bp = (1 + Sin(myW.SpLI(a).Fr(MyN))) / (1 - Sin(myW.SpLI(a).Fr(MyN)))
                    bq = SVE(MyN, myW.X, myW.EL(a), z, myW.WpresL(a, MyN), StageMain, MyB, myW, True, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
                    EQdss(a) = (bq) * (bp) + 2 * myW.SpLI(a).c(MyN) * Sqrt(bp)

                    bp = (1 + Sin(myW.SpLJ(a).Fr(MyN))) / (1 - Sin(myW.SpLJ(a).Fr(MyN)))
                    EQdssMax(a) = (bq) * (bp) + 2 * myW.SpLJ(a).c(MyN) * Sqrt(bp)
                End If
            Next a

            dss(0) = 0
            For a = 1 To myW.Nd
                bp = (myW.EL(a - 1) - myW.EL(a)) * (EQdssMax(a - 1) + EQdss(a)) / 2.0
                dss(a) = dss(a - 1) + bp
            Next a
            a = a
        Else
            'use Active side rules
            e = MyST.SurfaceR(0).Y
            For a = 1 To MyST.SurfaceR.GetUpperBound(0)
                e = Max(e, MyST.SurfaceR(a).Y)
            Next a
            StageMain.SurfaceR = New Dpoint(1) {} ''used to compute SVE at the passive toe stage
            StageMain.SurfaceR(0).X = MyST.SurfaceR(0).X
            StageMain.SurfaceR(0).Y = e
            StageMain.SurfaceR(1).X = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
            StageMain.SurfaceR(1).Y = e
            For a = 0 To myW.Nd
                If (myW.EL(a) <= e) Then
                    bp = (1 + Sin(myW.SpRI(a).Fr(MyN))) / (1 - Sin(myW.SpRI(a).Fr(MyN)))
                    bq = SVE(MyN, myW.X + myW.W, myW.EL(a), an, myW.WpresR(a, MyN), StageMain, MyB, myW, True, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
                    EQdss(a) = (bq) * (bp) + 2 * myW.SpRI(a).c(MyN) * Sqrt(bp)

                    bp = (1 + Sin(myW.SpRJ(a).Fr(MyN))) / (1 - Sin(myW.SpRJ(a).Fr(MyN)))
                    EQdssMax(a) = (bq) * (bp) + 2 * myW.SpRJ(a).c(MyN) * Sqrt(bp)
                End If
            Next a
            dss(0) = 0.0
            For a = 1 To myW.Nd
                bp = (myW.EL(a - 1) - myW.EL(a)) * (EQdssMax(a - 1) + EQdss(a)) / 2.0
                dss(a) = dss(a - 1) + bp
            Next a
        End If


        If (R_Side = -1) Then '//for passive side - left

            'Set back to Zero
            For a = 0 To myW.Nd
                ' Node k is processed even with zero UU. Its ratio is replaced by that of the node
                ' below, so the scaling does not start from zero at the first embedded node.
                If ((dss(a) > 0 And UU(a) > 0) Or (a = k And a < myW.Nd)) Then
                    bp = UU(a) / dss(a)
                    If (a = k And a < myW.Nd) Then 'make a jump 
                        If (dss(a + 1) > 0) Then
                            bp = UU(a + 1) / dss(a + 1)
                        Else
                            bp = (0)
                        End If
                    End If

                    '//08/21/2013 if the option of SP=FrI at slope is chosen - Start
                    CheckFalt = CheckFlat(MyN, MyST, R_Side, XTwo(a), myW)
                    ' When CheckFlat reports true for the best exit point, the springs keep their
                    ' values unscaled.
                    If CheckFalt = False Then
                        'original
                        myW.SpLI(a).Sp(MyN) = myW.SpLI(a).Sp(MyN) * bp
                        myW.SpLJ(a).Sp(MyN) = myW.SpLJ(a).Sp(MyN) * bp
                    Else
                        myW.SpLI(a).Sp(MyN) = myW.SpLI(a).Sp(MyN)
                        myW.SpLJ(a).Sp(MyN) = myW.SpLJ(a).Sp(MyN)
                    End If
                    '//08/21/2013 - end
                Else
                    ' Nodes without a positive wedge resistance and reference force get no passive
                    ' spring.
                    myW.SpLI(a).Sp(MyN) = 0
                    myW.SpLJ(a).Sp(MyN) = 0
                End If
                ' R is kept equal to Sp after each change.
                myW.SpLI(a).R(MyN) = myW.SpLI(a).Sp(MyN)
                myW.SpLJ(a).R(MyN) = myW.SpLJ(a).Sp(MyN)
            Next a
            a = myW.Nd
            ' The J spring at the last node is zeroed, and R is synced again for that node.
            myW.SpLJ(myW.Nd).Sp(MyN) = 0

            myW.SpLI(a).R(MyN) = myW.SpLI(a).Sp(MyN)
            myW.SpLJ(a).R(MyN) = myW.SpLJ(a).Sp(MyN)
        Else
            '////for passive side - Right
            For a = 0 To myW.Nd
                ' The right side uses the same ratio rule as the left, including the jump at node
                ' k, applied to the SpRI and SpRJ springs.
                If ((dss(a) > 0 And UU(a) > 0) Or (a = k And a < myW.Nd)) Then
                    bp = UU(a) / dss(a)
                    If (a = k And a < myW.Nd) Then 'make a jump 
                        If (dss(a + 1) > 0) Then
                            bp = UU(a + 1) / dss(a + 1)
                        Else
                            bp = (0)
                        End If
                    End If

                    '//08/21/2013 if the option of SP=FrI at slope is chosen - Start
                    CheckFalt = CheckFlat(MyN, MyST, R_Side, XTwo(a), myW)
                    If CheckFalt = False Then
                        'original
                        myW.SpRI(a).Sp(MyN) = myW.SpRI(a).Sp(MyN) * bp
                        myW.SpRJ(a).Sp(MyN) = myW.SpRJ(a).Sp(MyN) * bp
                    Else
                        myW.SpRI(a).Sp(MyN) = myW.SpRI(a).Sp(MyN)
                        myW.SpRJ(a).Sp(MyN) = myW.SpRJ(a).Sp(MyN)
                    End If
                    '//08/21/2013 - end
                Else
                    myW.SpRI(a).Sp(MyN) = 0
                    myW.SpRJ(a).Sp(MyN) = 0
                End If
                myW.SpRI(a).R(MyN) = myW.SpRI(a).Sp(MyN)
                myW.SpRJ(a).R(MyN) = myW.SpRJ(a).Sp(MyN)
            Next a
            a = myW.Nd
            ' As on the left, the last J spring is zeroed and its R resynced.
            myW.SpRJ(myW.Nd).Sp(MyN) = 0

            myW.SpRI(a).R(MyN) = myW.SpRI(a).Sp(MyN)
            myW.SpRJ(a).R(MyN) = myW.SpRJ(a).Sp(MyN)
        End If
    End Sub


End Module
