' Finds the weakest passive wedge in front of a wall point (MyX, MyZ) by trying a series of wedge
' toe positions along the ground surface and asking Rx_Pass_NEW for the passive resistance of
' each. R_Side picks the direction of the scan: +1 scans to the right and -1 scans to the left.
' Each trial is stored in the ByRef arrays Xwedge, Zwedge, Fpass, FpassCV and FpassPK, so callers
' can plot or inspect the whole curve. The smallest accepted force is returned, and its toe is
' reported through Xcrit and Zcrit. The smallest accepted FpassCV and FpassPK values come back
' through FpassCVmin and FpassPKmin.
Imports NORNETO.ModMain
Imports Microsoft.Office.Interop
Imports NORNETO.MODprojectInfo.GeneralInfo

Partial Module MOD_PARATIE

#Region "Wedge computation and geometry"
    ''' <summary>
    ''' Returns the minimum passive force, floored at 0, or 1E10 if no trial was accepted. For an
    ''' R_Side other than 1 or -1 it returns 0 and leaves every output untouched.
    ''' </summary>
    Public Function PassiveWedgeForce_AtXZ(ByVal MyN As Integer, ByVal R_Side As Integer, ByRef GWT As GroundWater, ByRef MyX As Double, ByRef MyZ As Double, ByRef myW As Wall, ByRef MyST As Stage, ByRef MySTF As Stage, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef Xwedge() As Double, ByRef Zwedge() As Double, ByRef Fpass() As Double, ByRef Xcrit As Double, ByRef Zcrit As Double, ByRef UseClayPB As Boolean, ByRef FpassCV() As Double, ByRef FpassPK() As Double, ByRef FpassCVmin As Double, ByRef FpassPKmin As Double) As Double


        Dim convFactor = 1000.0

        'compute wedge as function of Y_surface only and compute passive forces
        Dim RxPas As Double
        Dim Step1 As Double = 0.02
        Dim wFS As Double = 1
        Dim k1 As Integer = 0
        Dim H1water As Double
        Select Case MyU
            Case 1 : convFactor = 1 / GeneralInfo.ConvC
            Case Is >= 2 : convFactor = 1 / GeneralInfo.ConvC
        End Select
        ' The default scan runs from 0.95 to 5.0 times the depth of the point below the surface,
        ' measured horizontally from the wall.
        Dim Xp_asfunctColor = 0.95
        Dim Xp_asfunctColor2 = 5.0

        'get current soil
        Dim st1 As Soil
        ' st1 is read only when UseWedgeOptimization is set, and later uses sit behind the same
        ' flag, so it stays unassigned otherwise.
        If MyST.UseWedgeOptimization Then
            Xp_asfunctColor = MyST.Wedge_PASmin
            Xp_asfunctColor2 = MyST.Wedge_PASmax
            st1 = SoilAt_XYZ(MyN, MyX, MyZ, DS, MyB, MySoils, tempUserCode, True, UseCustomLineMode, False, False)
        End If


        Dim mysurface, mysurfaceE, MyYsurface As Double
        mysurface = GWT.Z(MyN)
        mysurfaceE = GWT.Zexc(MyN)
        If GWT.UseCustomSurface(MyN) Then
            mysurface = GWT.CustomSurface(MyN).Y_Surface(MyX)
            mysurfaceE = GWT.CustomSurface(MyN).Y_Surface(MyX)
        End If

        MyYsurface = Y_SurfaceGeneral(MyN, MyX, DS)

        Dim Hsoil As Double

        Dim i As Integer = -1
        If R_Side = 1 Then
            'passive on the right side

            Dim LimxB, LimxA As Double

            ' Example: surface 10 and MyZ 4 give a depth of 6, so the scan runs from MyX+5.7 to
            ' MyX+30.
            LimxA = Xp_asfunctColor * (MyYsurface - MyZ)

            LimxB = Xp_asfunctColor2 * (MyYsurface - MyZ)

            ' With optimization, the stage bounds are scaled by tan(45° + FR/2), with FR in
            ' radians. For FR = 30°, tan 60° ≈ 1.732, so LimxA becomes 6 × 0.95 × 1.732 ≈ 9.87.
            If MyST.UseWedgeOptimization Then
                LimxA = (MyYsurface - MyZ) * Xp_asfunctColor * Math.Tan(Math.PI / 4 + st1.FR / 2)
                LimxB = (MyYsurface - MyZ) * Xp_asfunctColor2 * Math.Tan(Math.PI / 4 + st1.FR / 2)
                ' Clay soils use FRpeak in place of FR when UseClayPB is on.
                If UseClayPB Then
                    If st1.IsClay Then
                        LimxA = (MyYsurface - MyZ) * Xp_asfunctColor * Math.Tan(Math.PI / 4 + st1.FRpeak / 2)
                        LimxB = (MyYsurface - MyZ) * Xp_asfunctColor2 * Math.Tan(Math.PI / 4 + st1.FRpeak / 2)
                    End If
                End If
            End If

            Dim min1, min2, min3, MX1, MX2 As Double


            ' These are large sentinels, so the first accepted trial always replaces them.
            min1 = 10000000000.0
            min2 = 10000000000.0
            min3 = 10000000000.0

            RxPas = 0

            Step1 = 0.5

            ' The step is at most 0.5 and at least one twentieth of the range. In the example,
            ' 24.3/20 = 1.215, so the step stays 0.5. A zero range falls back to 0.1 to avoid a
            ' zero step.
            Step1 = Math.Min(Step1, Math.Abs(LimxB - LimxA) / 20)
            If Step1 = 0 Then Step1 = 0.1

            ' This dry pass counts the trials so the arrays can be sized before filling. The
            ' example gives 49 points, 5.7 to 29.7.
            i = -1
            For X1 = MyX + LimxA To (MyX + LimxB) Step Step1
                i = i + 1
            Next X1

            ReDim Xwedge(i)
            ReDim Zwedge(i)
            ReDim Fpass(i)
            ReDim FpassCV(i)
            ReDim FpassPK(i)

            ' If the loop exits early, the trailing array slots keep their default 0.
            i = -1
            For X1 = MyX + LimxA To (MyX + LimxB) Step Step1
                Dim ys As Double = Y_Surface(MyN, X1, MyST, myW)
                ' Pend is the slope of the line from the wall point to the surface at the toe.
                Dim Pend As Double = (ys - MyZ) / (X1 - MyX)

                Dim cvw As Double
                Dim pkw As Double
                Dim ip1 As Integer
                Dim ip2 As Integer

                ' Each trial toe X1 is evaluated separately. cvw, pkw, ip1 and ip2 come back from
                ' the same call.
                RxPas = Rx_Pass_NEW(MyN, myW, GWT, R_Side, MyZ, MyX, X1, MyST, MySTF, MyB, 0, Step1, 0, k1, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseClayPB, cvw, pkw, ip1, ip2)

                i = i + 1
                Xwedge(i) = X1
                Zwedge(i) = Y_Surface(MyN, X1, MyST, myW)
                Fpass(i) = RxPas
                FpassCV(i) = cvw
                FpassPK(i) = pkw

                ' A trial counts only when k1 exceeds 1 after the call. k1 is then set back to 1
                ' before the next trial.
                If RxPas < min1 And k1 > 1 Then
                    min1 = RxPas
                    min1 = Math.Max(min1, 0)
                    k1 = 1

                    Xcrit = X1
                    Zcrit = Zwedge(i)

                End If

                ' FpassCV and FpassPK minima use their own acceptance flags, ip1 and ip2, and are
                ' also floored at 0.
                If cvw < min2 And ip1 > 1 Then
                    min2 = cvw
                    min2 = Math.Max(min2, 0)
                End If
                If pkw < min3 And ip2 > 1 Then
                    min3 = pkw
                    min3 = Math.Max(min3, 0)
                End If
                ' The trial is stored before this check, so the first toe whose slope falls below
                ' 0.25 is still recorded.
                If Pend < 0.25 Then Exit For

                ' An infinite slope occurs when the toe lands on MyX, which happens when the scan
                ' range is zero.
                If Double.IsInfinity(Pend) Then Exit For


            Next X1
            FpassCVmin = min2
            FpassPKmin = min3

            PassiveWedgeForce_AtXZ = min1

        ElseIf R_Side = -1 Then
            'passive on the left side

            Dim LimxB, LimxA As Double

            ' On the left side the offsets are negative, and the loop below steps by -Step1 so X1
            ' moves away from the wall leftward.
            LimxA = -Xp_asfunctColor * (MyYsurface - MyZ)

            LimxB = -Xp_asfunctColor2 * (MyYsurface - MyZ)

            If MyST.UseWedgeOptimization Then
                LimxA = -(MyYsurface - MyZ) * Xp_asfunctColor * Math.Tan(Math.PI / 4 + st1.FR / 2)
                LimxB = -(MyYsurface - MyZ) * Xp_asfunctColor2 * Math.Tan(Math.PI / 4 + st1.FR / 2)
                If UseClayPB Then
                    If st1.IsClay Then
                        LimxA = -(MyYsurface - MyZ) * Xp_asfunctColor * Math.Tan(Math.PI / 4 + st1.FRpeak / 2)
                        LimxB = -(MyYsurface - MyZ) * Xp_asfunctColor2 * Math.Tan(Math.PI / 4 + st1.FRpeak / 2)
                    End If
                End If

            End If

            Dim min1, min2, min3, MX1, MX2 As Double

            min1 = 10000000000.0
            min2 = 10000000000.0
            min3 = 10000000000.0

            RxPas = 0

            Step1 = 0.5

            Step1 = Math.Min(Step1, Math.Abs(LimxB - LimxA) / 20)
            If Step1 = 0 Then Step1 = 0.1

            i = -1
            For X1 = MyX + LimxA To (MyX + LimxB) Step -Step1
                i = i + 1
            Next X1

            ReDim Xwedge(i)
            ReDim Zwedge(i)
            ReDim Fpass(i)
            ReDim FpassCV(i)
            ReDim FpassPK(i)


            i = -1
            For X1 = MyX + LimxA To (MyX + LimxB) Step -Step1

                Dim ys As Double = Y_Surface(MyN, X1, MyST, myW)
                ' The denominator is reversed so that Pend stays positive for toes left of the
                ' wall.
                Dim Pend As Double = (ys - MyZ) / (MyX - X1)

                Dim cvw As Double
                Dim pkw As Double
                Dim ip1 As Integer
                Dim ip2 As Integer

                RxPas = Rx_Pass_NEW(MyN, myW, GWT, R_Side, MyZ, MyX, X1, MyST, MySTF, MyB, 0, Step1, 0, k1, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseClayPB, cvw, pkw, ip1, ip2)

                i = i + 1
                Xwedge(i) = X1
                Zwedge(i) = Y_Surface(MyN, X1, MyST, myW)
                Fpass(i) = RxPas
                FpassCV(i) = cvw
                FpassPK(i) = pkw

                ' The same k1 acceptance rule and flooring apply as on the right side.
                If RxPas < min1 And k1 > 1 Then
                    min1 = RxPas
                    min1 = Math.Max(min1, 0)
                    k1 = 1

                    Xcrit = X1
                    Zcrit = Zwedge(i)
                End If


                If cvw < min2 And ip1 > 1 Then
                    min2 = cvw
                    min2 = Math.Max(min2, 0)
                End If
                If pkw < min3 And ip2 > 1 Then
                    min3 = pkw
                    min3 = Math.Max(min3, 0)
                End If
                ' The left scan stops at a shallower slope threshold, 0.2, than the right scan,
                ' 0.25.
                If Pend < 0.2 Then Exit For
                If Double.IsInfinity(Pend) Then Exit For
            Next X1
            FpassCVmin = min2
            FpassPKmin = min3

            PassiveWedgeForce_AtXZ = min1
        Else

            ' Leaves the function with its default return of 0.
            Exit Function

        End If
    End Function

#End Region
End Module
