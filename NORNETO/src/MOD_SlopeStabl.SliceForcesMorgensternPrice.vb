' Computes, checks and draws the forces on one slope-stability slice. GenerateSliceForcePolygon
' chains the slice's forces head to tail into a polygon on a graph. The MP_ routines work out the
' slice's resisting and driving terms, an interslice function f(x), the PHI/PSI transfer
' coefficients, the base normal force and the interslice moment. The Force_ and Surcharge_
' routines add external loads into FsupX/FsupY, QsurX/QsurY and MFX with +=, so each call adds to
' earlier ones. DR_Side picks the sliding direction (<=0 versus >0) throughout. MP_SetFiX must run
' before MP_SetPHI, MP_FSmin and MP_SetPSIminus1, because they read MP_F_xL and MP_F_xR.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Module MOD_SlopeStabl
    Partial Public Class SlopeSlice

        ''' <summary>
        ''' Every segment after the first starts at the previous segment's end point, so the forces
        ''' form one chained polygon. All values are read from S, not from this instance.
        ''' </summary>
        Public Sub GenerateSliceForcePolygon(ByRef graph As correlationControl.CorrelationValuePicker, ByRef S As SlopeSlice)
            Dim xx(1), yy(1) As Double
            'this subroutine generates a force polygon in a Correlation curve
            Dim pole_B As String = " " & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
            Dim angle As Double = S.aT
            Dim angle2 As Double = S.an
            Dim CV As correlationControl.GraphCurve

            ' The weight runs from (0, Wn) down to the origin, so the chain starts at (0,0). For
            ' example, Wn=100 gives the segment (0,100)-(0,0).
            xx(0) = 0 : yy(0) = S.Wn
            xx(1) = 0 : yy(1) = 0
            Dim CV1 As correlationControl.GraphCurve = New correlationControl.GraphCurve("Weight= " & Math.Round(S.Wn, 3) & pole_B, Color.Violet, xx, yy)
            CV1.Width = 3
            graph.addCurve(CV1)

            If S.FsupY <> 0 Then
                ' Zero forces are skipped entirely, so no zero-length segments or legend entries
                ' appear.
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) : yy(1) = yy(0) - S.FsupY
                CV = New correlationControl.GraphCurve("Support force Y at slice base= " & Math.Round(S.FsupY, 3) & pole_B, Color.DarkGreen, xx, yy)
                CV.Width = 2
                graph.addCurve(CV)
            End If

            If S.FsupX <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) - S.FsupX : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Support Fx at slice base= " & Math.Round(S.FsupX, 3) & pole_B, Color.DarkGreen, xx, yy)
                CV.Width = 2
                graph.addCurve(CV)
            End If

            If S.UtF <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                ' The top water force acts along the surface normal given by aT: it subtracts
                ' UtF·sin(aT) horizontally and UtF·cos(aT) vertically.
                xx(1) = xx(0) - S.UtF * Math.Sin(angle) : yy(1) = yy(0) - S.UtF * Math.Cos(angle)
                CV = New correlationControl.GraphCurve("Top water force= " & Math.Round(S.UtF, 3) & pole_B, Color.Blue, xx, yy)
                graph.addCurve(CV)
            End If

            If S.URF <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(1) - S.URF : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Right hor. water force= " & Math.Round(S.URF, 3) & pole_B, Color.LightBlue, xx, yy)
                graph.addCurve(CV)
            End If

            If S.EiR <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) - S.EiR : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Right hor. Interslice force= " & Math.Round(S.EiR, 3) & pole_B, Color.BurlyWood, xx, yy)
                graph.addCurve(CV)
            End If

            If S.TR <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                ' TR is multiplied by DR_Side, so its drawn direction flips with the sliding
                ' direction. The label shows the drawn value, -TR·DR_Side.
                xx(1) = xx(0) : yy(1) = yy(0) - S.TR * S.DR_Side
                CV = New correlationControl.GraphCurve("Right vertical Interslice Shear= " & Math.Round(-S.TR * S.DR_Side, 3) & pole_B, Color.BurlyWood, xx, yy)
                graph.addCurve(CV)
            End If

            xx(0) = xx(1) : yy(0) = yy(1)
            ' The base normal is always drawn, even when N is zero. For example, N=50 and an=0.3
            ' rad give dx≈14.78 and dy≈47.77.
            xx(1) = xx(0) + S.N * Sin(S.an) : yy(1) = yy(0) + S.N * Cos(S.an)
            CV = New correlationControl.GraphCurve("Normal slice reaction= " & Math.Round(S.N, 3) & pole_B, Color.Black, xx, yy)
            CV.Width = 2
            graph.addCurve(CV)

            If S.ULF <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) + S.ULF : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Left hor. water force= " & Math.Round(S.ULF, 3) & pole_B, Color.Cyan, xx, yy)
                graph.addCurve(CV)
            End If

            If S.EiL <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) + S.EiL : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Left hor. Interslice force= " & Math.Round(S.EiL, 3) & pole_B, Color.Brown, xx, yy)
                graph.addCurve(CV)
            End If

            If S.TL <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) : yy(1) = yy(0) + S.TL * S.DR_Side
                CV = New correlationControl.GraphCurve("Left vertical Interslice Shear= " & Math.Round(S.TL * S.DR_Side, 3) & pole_B, Color.BurlyWood, xx, yy)
                graph.addCurve(CV)
            End If

            xx(0) = xx(1) : yy(0) = yy(1)
            ' Abs makes the horizontal part of the base shear point right before scaling by
            ' DR_Side. The vertical part keeps the sign of tB·sin(an).
            xx(1) = xx(0) + Abs(S.tB * Cos(angle2)) * S.DR_Side
            yy(1) = yy(0) - S.tB * Sin(angle2) * S.DR_Side
            CV = New correlationControl.GraphCurve("Bottom mobilized shear= " & Math.Round(S.tB, 3) & pole_B, Color.Red, xx, yy)
            graph.addCurve(CV)

            ' Only a positive UbF is drawn; the other forces are drawn for any nonzero value.
            If S.UbF > 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) + S.UbF * Sin(angle2) : yy(1) = yy(0) + S.UbF * Cos(angle2)
                CV = New correlationControl.GraphCurve("Bottom water force= " & Math.Round(S.UbF, 3) & pole_B, Color.Blue, xx, yy)
                CV.Width = 2
                graph.addCurve(CV)
            End If

            If S.QsurY <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) : yy(1) = yy(0) - S.QsurY
                CV = New correlationControl.GraphCurve("Surcharge Z= " & Math.Round(S.QsurY, 3) & pole_B, Color.Orange, xx, yy)
                graph.addCurve(CV)
            End If

            If S.QsurX <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) + S.QsurX : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Surcharge X= " & Math.Round(S.QsurX, 3) & pole_B, Color.Orange, xx, yy)
                graph.addCurve(CV)
            End If

            If S.FEQ_X <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) + S.FEQ_X : yy(1) = yy(0)
                CV = New correlationControl.GraphCurve("Seismic X= " & Math.Round(S.FEQ_X, 3) & pole_B, Color.DarkRed, xx, yy)
                graph.addCurve(CV)
            End If
            If S.FEQ_Y <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                xx(1) = xx(0) : yy(1) = yy(0) + S.FEQ_Y
                CV = New correlationControl.GraphCurve("Seismic Z= " & Math.Round(S.FEQ_Y, 3) & pole_B, Color.DarkRed, xx, yy)
                graph.addCurve(CV)
            End If

            If S.DELTA_FEx <> 0 Then
                xx(0) = xx(1) : yy(0) = yy(1)
                ' The segment is drawn back to x=0, so its length is whatever horizontal gap is
                ' left, not DELTA_FEx. Only the label carries DELTA_FEx.
                xx(1) = 0 : yy(1) = yy(0)
                Dim CVnn As correlationControl.GraphCurve = New correlationControl.GraphCurve("Delta Fx on Vertical ends= " & Math.Round(S.DELTA_FEx, 3) & pole_B, Color.Green, xx, yy)
                graph.addCurve(CVnn)
            End If

            graph.XAxisTitle = "Horizontal Force" & pole_B
            graph.YAxisTitle = "Vertical Force" & pole_B
            ' an and FR are stored in radians, so both are converted to degrees for the title.
            graph.GraphTitle = "Slope Stability Slice " & S.Index & ": Force Polygon, bot angle= " & Math.Round(angle2 * 180 / Math.PI, 2) & "deg." & vbCrLf & "Average FR= " & Math.Round(S.FR * 180 / Math.PI, 2) & "deg, average c= " & Math.Round(S.c, 3) & " " & GeneralInfo.UnitS
        End Sub

        ''' <summary>
        ''' A point is inside when it lies in the band Xs1..Xs2 and between the top and base lines
        ''' there; points on the boundaries count as inside. The two Exit Function checks reject
        ''' points above the higher top corner or below the lower base corner before the elevations
        ''' at X1 are found.
        ''' </summary>
        Public Function PointInSlice(ByRef X1 As Double, ByRef Z1 As Double) As Boolean
            PointInSlice = False
            If X1 >= Xs1 And X1 <= Xs2 Then
                If Z1 > Math.Max(ZT1, ZT2) Then Exit Function
                If Z1 < Math.Min(Zs1, Zs2) Then Exit Function

                Dim zBoTop As Double = Mod_Math.Find_VALinBetweenX(X1, Xs1, ZT1, Xs2, ZT2)
                Dim zBobot As Double = Mod_Math.Find_VALinBetweenX(X1, Xs1, Zs1, Xs2, Zs2)
                If Z1 <= zBoTop And Z1 >= zBobot Then PointInSlice = True
            End If
            Exit Function
        End Function
        ''' <summary>
        ''' Puts water pressure over the full crack height H on one face: P = γ·H²/2. For example,
        ''' H=2 and GWT.g·ConvG=9.81 give 19.62. The left face is used when DR_Side&lt;=0, the right
        ''' face otherwise. Inside this method the DR_Side parameter hides the member of the same
        ''' name.
        ''' </summary>
        Public Function SetTensionSlice(ByRef DR_Side As Integer, ByRef FillWithWater As Boolean, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation)
            Dim P, DD As Double
            If DR_Side <= 0 Then
                DD = (ZT1 - Zs1) : P = DD * GWT.g * MyI.ConvG 'uses weight of water
                P = (P * (ZT1 - Zs1)) / 2
                ULF = P
                YWL_EL = ZT1
            Else
                DD = (ZT2 - Zs2) : P = DD * GWT.g * MyI.ConvG 'uses weight of water
                P = (P * (ZT2 - Zs2)) / 2
                URF = P
                YWR_EL = ZT2
            End If
        End Function

        Public Sub MP_SetRiTi()
            'calculates slice-slice shear components
            If DR_Side <= 0 Then
                ' Ri is the resistance: the effective normal force on the base times tan(FR), plus
                ' cohesion c·L and tieback shear. Ti is the net driving shear along the base, with
                ' the same sign convention for DR_Side<=0.
                MP_Ri = ((FsupY + QsurY + Wn * (1 - Az)) * Cos(anDIR) - (-FsupX + QsurX + ULF - URF + Wn * Ax) * Sin(anDIR) + UtF * Cos(aTdir - anDIR) - UbF) * Tan(FR) + c * L + tBtiebacks + tBwall * 0 'net normal force to slice base
                MP_Ti = (FsupY + QsurY + Wn * (1 - Az)) * Sin(anDIR) + (ULF - URF - FsupX + QsurX + Ax * Wn) * Cos(anDIR) - UtF * Sin(aTdir - anDIR) 'net shear force to slice base
            Else
                ' In this branch Abs(Ax) makes the seismic term push in the sliding direction
                ' whatever the sign of Ax.
                MP_Ri = ((FsupY + QsurY + Wn * (1 - Az)) * Cos(anDIR) - (FsupX - QsurX - ULF + URF + Wn * Abs(Ax)) * Sin(anDIR) + UtF * Cos(aTdir - anDIR) - UbF) * Tan(FR) + c * L + tBtiebacks + tBwall * 0 'net normal force to slice base
                MP_Ti = (FsupY + QsurY + Wn * (1 - Az)) * Sin(anDIR) + (-ULF + URF + FsupX - QsurX + Abs(Ax) * Wn) * Cos(anDIR) - UtF * Sin(aTdir - anDIR) 'net shear force to slice base

            End If
        End Sub

        ''' <summary>
        ''' f(x) = sin(π·((x−a)/(b−a))^V)^M. It is 0 at x=a and x=b; for example, with V=1 and M=1
        ''' it is sin(π/2)=1 at the midpoint. b=a divides by zero.
        ''' </summary>
        Public Function MP_FxSIN(ByRef x As Double, ByRef a As Double, ByRef b As Double, ByRef M As Double, ByRef V As Double) As Double
            MP_FxSIN = Math.Pow(System.Math.Sin(Math.PI * (Math.Pow((x - a) / (b - a), V))), M)
        End Function

        Public Sub MP_SetFiX(ByRef M As Double, ByRef V As Double, ByRef Xmin As Double, ByRef Xmax As Double)
            'M is a power for SIN function
            'V is a power for (x-a)/(b-a) function  usually =1 for simple case
            'a and b define limits of sliding mass in the range between 0 and 1
            'A -starting point of sliding mass is 0
            'B -final point of sliding mass is 1
            MP_F_xL = MP_FxSIN(Xs1, Xmin, Xmax, M, V)
            ' f is evaluated at both slice edges, so the left and right interslice faces each get
            ' their own value.
            MP_F_xR = MP_FxSIN(Xs2, Xmin, Xmax, M, V)
        End Sub

        ''' <summary>
        ''' PHI = (sin α − λ·f·cos α)·tan φ + (cos α + λ·f·sin α)·FS. It uses f at the right edge
        ''' when DR_Side&lt;=0 and at the left edge otherwise.
        ''' </summary>
        Public Sub MP_SetPHI(ByRef LAMDA As Double, ByRef FS As Double)
            If DR_Side <= 0 Then
                MP_PHi = ((Sin(anDIR)) - LAMDA * MP_F_xR * (Cos(anDIR))) * Tan(FR) + ((Cos(anDIR)) + LAMDA * MP_F_xR * (Sin(anDIR))) * FS
            Else
                MP_PHi = ((Sin(anDIR)) - LAMDA * MP_F_xL * (Cos(anDIR))) * Tan(FR) + ((Cos(anDIR)) + LAMDA * MP_F_xL * (Sin(anDIR))) * FS 'for XL direction
            End If
        End Sub

        ''' <summary>
        ''' Gives the FS at which the MP_SetPHI expression becomes zero, found by setting that
        ''' expression to 0 and solving for FS. It uses the same edge choice. The result is infinite
        ''' or NaN when cos α + λ·f·sin α is 0.
        ''' </summary>
        Public Function MP_FSmin(ByRef LAMDA As Double) As Double
            'calculates FSi
            If DR_Side <= 0 Then
                'For XR direction
                MP_FSmin = -((Sin(anDIR) - LAMDA * MP_F_xR * Cos(anDIR)) * Tan(FR)) / (Cos(anDIR) + LAMDA * MP_F_xR * Sin(anDIR))
            Else
                'For XL direction
                MP_FSmin = -((Sin(anDIR) - LAMDA * MP_F_xL * Cos(anDIR)) * Tan(FR)) / (Cos(anDIR) + LAMDA * MP_F_xL * Sin(anDIR))
            End If
        End Function

        ''' <summary>
        ''' Uses the same form as PHI but with f at the opposite edge, divided by the previous
        ''' slice's PHI. PHI_iPrevious = 0 gives an infinite or NaN Double.
        ''' </summary>
        Public Function MP_SetPSIminus1(ByRef LAMDA As Double, ByRef FS As Double, ByRef PHI_iPrevious As Double) As Double
            If DR_Side <= 0 Then
                MP_SetPSIminus1 = (((Sin(anDIR) - LAMDA * MP_F_xL * Cos(anDIR)) * Tan(FR)) + (((Cos(anDIR) + LAMDA * MP_F_xL * Sin(anDIR)) * FS))) / PHI_iPrevious
            Else
                MP_SetPSIminus1 = (((Sin(anDIR) - LAMDA * MP_F_xR * Cos(anDIR)) * Tan(FR)) + (((Cos(anDIR) + LAMDA * MP_F_xR * Sin(anDIR)) * FS))) / PHI_iPrevious
            End If
        End Function

        ''' <summary>
        ''' Solves vertical equilibrium for N with cohesion and friction each divided by FS. The
        ''' dividend is the vertical loads minus the interslice shear difference signed by DR_Side,
        ''' minus the vertical component of base water. For example, anDIR=0 makes the divisor 1 and
        ''' N equal to DIVIDEND.
        ''' </summary>
        Public Function MP_CalculateN(ByRef S As SlopeSlice, ByRef LAMDA As Double, ByRef FS As Double) As Double
            Dim DIVIDEND As Double = S.UtF * Cos(S.aT) + S.Wn * (1 - S.Az) + S.QsurY + S.FsupY - S.DR_Side * S.TL + S.DR_Side * S.TR - S.UbF * Cos(S.anDIR)
            Dim divisor As Double = Cos(S.anDIR) + Tan(S.FR) * Sin(S.anDIR) / FS

            MP_CalculateN = (DIVIDEND - (S.c * S.L * Sin(S.anDIR)) / FS) / (divisor)
        End Function

        Public Function MP_CalculateMXslice(ByRef S As SlopeSlice) As Double
            ' Moments of the interslice forces utL and utR are taken about the mid-height of the
            ' slice base. The branch uses this instance's DR_Side, while the forces come from S.
            Dim slicey As Double = 0.5 * (S.Zs1 + S.Zs2)
            If DR_Side <= 0 Then
                MP_CalculateMXslice = (S.utL * (S.Yul - slicey) - S.utR * (S.Yur - slicey))
            Else
                MP_CalculateMXslice = (S.utR * (S.Yur - slicey) - S.utL * (S.Yul - slicey))
            End If
        End Function
        ''' <summary>
        ''' Resolves F at AngleRad into components: for example, F=10 at π/2 adds 10 to FsupY and
        ''' about 0 to FsupX. The vertical lever arm is measured from Zs2 when DRside&lt;=0 and from
        ''' Zs1 otherwise; the horizontal arm is measured from the slice centre.
        ''' </summary>
        Public Sub Force_GenerateMomentsForcesToSlices(ByRef F As Double, ByRef X1 As Double, ByRef Z1 As Double, ByRef AngleRad As Double, ByRef DRside As Integer, Optional ByRef GenerateMomentOnSliceB As Boolean = True)
            FsupY += F * Math.Sin(AngleRad)
            FsupX += F * Math.Cos(AngleRad)
            ' The components are added before this exit, so turning off the moment still changes
            ' FsupX and FsupY.
            If GenerateMomentOnSliceB = False Then Exit Sub
            If DRside <= 0 Then
                MFX += (-F * Math.Cos(AngleRad) * (Z1 - Zs2) + F * Math.Sin(AngleRad) * (X1 - 0.5 * (Xs1 + Xs2)))
            Else
                MFX += (F * Math.Cos(AngleRad) * (Z1 - Zs1) + F * Math.Sin(AngleRad) * (0.5 * (Xs1 + Xs2) - X1))
            End If
        End Sub
        Public Sub Force_GenerateMomentsForcesXYToSlices(ByRef Fx As Double, ByRef Fz As Double, ByRef X1 As Double, ByRef Z1 As Double, ByRef DRside As Integer, ByRef GenerateMomentOnSliceB As Boolean, ByRef OptionAddVerticalToSliceB As Boolean)
            QsurX += Fx
            ' The moment below includes Fz even when Fz is not added to QsurY. The Fx lever signs
            ' are the reverse of Force_GenerateMomentsForcesToSlices.
            If OptionAddVerticalToSliceB = True Then QsurY += Fz
            If GenerateMomentOnSliceB = False Then Exit Sub
            If DRside <= 0 Then
                MFX += (Fx * (Z1 - Zs2) + Fz * (X1 - 0.5 * (Xs1 + Xs2)))
            Else
                MFX += (-Fx * (Z1 - Zs1) + Fz * (0.5 * (Xs1 + Xs2) - X1))
            End If
        End Sub

        ''' <summary>
        ''' Treats a linearly varying load along segment (X1,Z1)-(X2,Z2) as a trapezoid whose
        ''' resultant is the mean intensity times the segment length. For example, Q1z=10, Q2z=20
        ''' and a length of 2 give Fz=30.
        ''' </summary>
        Public Sub Surcharge_GenerateMomentsForcesXYToSlice(ByRef Q1x As Double, ByRef Q1z As Double, ByRef X1 As Double, ByRef Z1 As Double, ByRef Q2x As Double, ByRef Q2z As Double, ByRef X2 As Double, ByRef Z2 As Double, ByRef DRside As Integer, ByRef GenerateMomentOnSliceB As Boolean, ByRef OptionAddVerticalToSliceB As Boolean)
            Dim dis As Double = Math.Sqrt((X2 - X1) ^ 2 + (Z2 - Z1) ^ 2)
            Dim Fx As Double = 0.5 * (Q1x + Q2x) * dis
            Dim Fz As Double = 0.5 * (Q1z + Q2z) * dis
            Dim Xc As Double, Zc As Double, Xc2 As Double, Zc2 As Double, Fz2 As Double
            If Fx <> 0 Then
                ' Each component is applied at its own trapezoid centroid. If
                ' Find_Centroid_TrapezoidVals returns False, that component is not added.
                If Find_Centroid_TrapezoidVals(X1, Z1, X2, Q1x, Z2, Q2x, Xc, Zc) Then
                    ' Fz2 is zero, so this call adds only the horizontal component.
                    Fz2 = 0
                    Force_GenerateMomentsForcesXYToSlices(Fx, Fz2, Xc, Zc, DRside, GenerateMomentOnSliceB, OptionAddVerticalToSliceB)
                End If
            End If
            If Fz <> 0 Then
                If Find_Centroid_TrapezoidVals(X1, Z1, X2, Q1z, Z2, Q2z, Xc2, Zc2) Then
                    ' Fz2 is passed as Fx, so this call adds only the vertical component.
                    Fz2 = 0
                    Force_GenerateMomentsForcesXYToSlices(Fz2, Fz, Xc2, Zc2, DRside, GenerateMomentOnSliceB, OptionAddVerticalToSliceB)
                End If
            End If
        End Sub


    End Class
End Module
