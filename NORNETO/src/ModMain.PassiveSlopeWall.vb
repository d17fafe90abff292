' Computes passive spring pressures on one face of a wall where the ground in front is sloped,
' using a trial-wedge search followed by a comparison with level ground. For each wall node below
' the ground surface, trial wedge tips are stepped outward from the face, Rx_Pass returns each
' wedge's horizontal force, and the smallest force per node is kept in SmallPP and then smoothed.
' A Rankine passive profile is built for level ground at the highest surface point on that side
' and integrated down the wall into cumulative resultants. The springs already held in myW for
' stage MyN are multiplied by the ratio of wedge resultant to flat resultant, and R is set equal
' to the scaled Sp, so myW is changed in place.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Reflection
Imports System.Resources
Imports Microsoft.Office.Interop

Partial Module ModMain
    Public Sub Calculate_PassiveP_Slope_Wall _
        (ByVal MyN As Integer,
         ByVal R_Side As Integer,
         ByRef myW As Wall,
         ByRef GWT As MODwater.GroundWater,
         ByRef MyST As Stage,
         ByRef MySTF As Stage,
         ByRef MyB As Boring, _
         ByVal PlaceInArray As Boolean,
         ByRef PP() As Double,
         ByRef MyU As Integer,
         ByRef MySoils() As MODsoils.Soil, _
         ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, _
         ByRef DS As MOD_DesignSections.DesignSection, _
         Byref UseCustomLineMode As Boolean)
        Dim i As Double
        Dim xtemp, Tolerance As Double
        Dim Eq1, length, hh As Double
        Dim HZ, X1(), X2(), Xsearch As Double
        Dim iFind As Integer
        Dim h As Double
        Dim U As Double
        Dim UE, UL, UR As Double
        Dim XL, XR, L1, D1 As Double
        Dim UHL, SinkerH As Double
        Dim JJ As Integer
        Dim h_crack, d_crack_to_El As Double
        Dim El_Crack, Temp_El_C, REZ_Diff, REZ_Diff2, El_Crack_new, El_crack_top As Double
        Dim Ur_Crack, Ur_Crack2, Temp_Ur_c As Double
        Dim TempSlopeWidth As Double
        Dim dX, dKh As Double
        Dim dXnext, hhNext As Double
        Dim REL, REL_res As Double
        Dim REM_Top, REM_Btm As Double
        Dim SmallPP() As Double
        Dim SmallPpoint As Double
        Dim TempHC2 As Double
        Dim TempUw As Double

        Dim iXB As Integer
        Dim MinRez As Double
        Dim MinX_R As Double
        Dim iRez As Double
        Dim iPP As Double
        Dim IncreaseBy As Double
        Dim TempHC As Double
        Dim Temp_Uw_C As Double
        Dim Temp_Rez As Double
        Dim db_EL_C As Double
        Dim DB_iA As Double
        Dim TEMP_Xb As Double
        Dim Temp_TotRez As Double
        Dim topXc As Double
        Dim WE_Temp As Double
        Dim Temp_Diff As Double
        Dim El_C_At_Min As Double
        Dim X_right As Double
        Dim X_El_Max As Double
        Dim LocalArea_char As Double
        Dim Final_At_El As Integer
        Dim Final_Local_Y As Double
        Dim MaxEL_loc As Double
        Dim MinEL_Loc As Double

        Dim OverburdenA As Double
        Dim OverburdenB As Double
        Dim SearchDir As Double
        Dim totalKAZ As Double
        Dim totalKBZ As Double
        Dim KAL() As Double
        Dim KAR() As Double
        Dim MyStage As Stage
        Dim kA As Double
        Dim kB As Double
        Dim TotalWidth As Double
        Dim topEl, TempSurHeigh, TempSurHeighX As Double
        Dim FindingL, EndL, DeltaL As Double
        Dim BBdVtemp, VplB, WplB As Double
        Dim YsurW, YsurR As Double
        Dim TotalRezDiff As Double
        Dim TempXsearch As Double
        Dim NumberPoint As Integer
        Dim lengthL As Double
        Dim Divl As Integer

        Dim NumberonL As Double
        Dim XsearchL As Double
        Dim CalcFlat As Boolean
        Dim Pf As Double
        Dim BBdH As Double
        Dim Bdvwall As Double
        Dim BBdH2 As Double
        Dim ZPointLeft As Double
        Dim ZpointRight As Double
        Dim TotalH As Double
        Dim iM As Double
        Dim SJ As Double
        Dim s As Double
        Dim SI As Double
        Dim SurEl As Double
        Dim NumberSteps As Double
        Dim iU0 As Double
        Dim CalculationStep As Integer
        Dim TwoStageA As Integer
        Dim TempGWT As Double
        Dim Zexc As Double
        Dim NewSoilSurface As Stage
        Dim TempSurEl As Double
        Dim TempNuN As Double
        Dim ActivePressure As Double
        Dim Kp_value As Double
        Dim The_soil_Type As String
        Dim TempResSpLI() As Double
        Dim TempSpLI() As Double
        Dim TempSpLJ() As Double

        Tolerance = 0.02
        Pf = 1
        CalculationStep = 0


        'finding passive earth pressures.
        'myW.Nd is already 1 less than the actual number of points
        length = myW.Nd
        ' Nd is the last node index, so these arrays hold one entry per node; X1 records the wedge
        ' tip X that gave each node's minimum force, and SmallPP holds that minimum cumulative
        ' force.
        ReDim X1(length)
        ReDim X2(length)
        ReDim SmallPP(length)    ' to accumulate teh pressure change over the stages.


        ' Eq1 starts as a unit factor but is reused below as the trial wedge force and as a
        ' scratch value, so this starting value does not reach the final springs.
        Eq1 = 1000
        If MyU = 1 Then Eq1 = 1 / GeneralInfo.ConvC
        If MyU >= 2 Then Eq1 = 1 / GeneralInfo.ConvC
        ' EQ1 = 1000 if Seepage method is finite difference.

        SurEl = GWT.Z(MyN)
        ' SurEl is the surface level used for left-face overburden and Zexc the level used for
        ' right-face overburden; a custom surface replaces both with its height at the wall X and
        ' at the first right surface point.
        Zexc = GWT.Zexc(MyN)
        If GWT.UseCustomSurface(MyN) Then
            SurEl = GWT.CustomSurface(MyN).Y_Surface(myW.X)
            Zexc = GWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
        End If
        MOD_ScratchWriter.MyScratch.WriteMSG("        ACTIVE PRESSURES DUE TO SOIL BASED ON A SLICE INTERGRATION METHOD")

        ' R_Side = 1 searches wedges to the right of the face at X + W; R_Side = -1 below mirrors
        ' this to the left of the face at X.
        If R_Side = 1 Then
            ' Nodes down to iFind lie at or above the first right surface point, so they carry no
            ' passive force; Max keeps the index from going negative.
            iFind = Find_iAtEL(myW, MyST.SurfaceR(0).Y)
            iFind = Max(iFind, 0)
            For i = 0 To iFind
                SmallPP(i) = 0.0#
            Next i
            If iFind < myW.Nd Then
                dX = 0.95 * (myW.EL(iFind) - myW.EL(iFind + 1))
                ' After the loop above, i is iFind + 1, so hh is five node spacings; for example,
                ' a spacing of 0.5 gives a first trial tip 0.475 from the face and a last tip 2.5
                ' from it.
                hh = 5 * (myW.EL(iFind) - myW.EL(i))
                For i = (iFind + 1) To myW.Nd
                    SmallPP(i) = 10 ^ 10
                    Eq1 = 0
                    ' The step grows with depth below iFind and is kept between 0.1 and 0.5, and
                    ' is also capped at a twentieth of the search range, which gives about twenty
                    ' trials or more per node; for example, depth 3 with i - iFind = 6 gives 3/39
                    ' = 0.077, raised to 0.1.
                    dKh = Max(0.1, (myW.EL(iFind) - myW.EL(i)) / (1.5 * (i - iFind + 20)))
                    dKh = Min(dKh, 0.5)
                    dKh = Min(dKh, Abs(hh - dX) / 20)
                    'scan ground profile for mass.
                    For Xsearch = myW.X + myW.W + dX To myW.X + myW.W + hh Step dKh
                        ZpointRight = Y_Surface(MyN, Xsearch, MyST, myW)

                        ' TotalH is the rise of the wedge base from the node up to the ground at
                        ' the trial tip, divided by its horizontal length; the search stops below
                        ' 0.25, meaning the wedge is flatter than one vertical in four horizontal.
                        TotalH = (ZpointRight - myW.EL(i)) / (Xsearch - myW.X - myW.W)
                        'because it is top to bottom
                        Eq1 = Rx_Pass(MyN, _
                             myW, _
                             GWT,
                             R_Side,
                             myW.EL(i),
                             myW.X + myW.W,
                             Xsearch,
                             MyST,
                             MySTF,
                             MyB, _
                             0.0#, _
                             dKh,
                             0.0#,
                             CalculationStep, _
                             MyU, _
                             MySoils, _
                             tempUserCode, _
                             DS, _
                             UseCustomLineMode)

                        ' Each trial wedge and its force are written to the scratch log, so one
                        ' node can produce many log lines.
                        MOD_ScratchWriter.MyScratch.WriteMSG("Iteration Stage " & MyN & ": Passive Wedge (right side) at El. " & myW.EL(i) & ", with X= " & Math.Round(Xsearch, 4) & " total Fx= " & Eq1 & ControlChars.NewLine)

                        'find min at El i
                        If Eq1 < SmallPP(i) And CalculationStep > 1 Then
                            ' The minimum is recorded only while CalculationStep, which is passed
                            ' ByRef to Rx_Pass, is above 1, and recording resets it to 1; negative
                            ' wedge forces are stored as zero.
                            SmallPP(i) = Eq1
                            SmallPP(i) = Max(SmallPP(i), 0.0#)
                            CalculationStep = 1
                            X1(i) = Xsearch
                            ' The next node's search starts at 0.8 and ends at 1.5 times the
                            ' horizontal length of this node's critical wedge; if no new minimum
                            ' is recorded, dXnext and hhNext keep whatever values they last held.
                            dXnext = 0.8 * (Xsearch - myW.X - myW.W)
                            hhNext = 1.5 * (Xsearch - myW.X - myW.W)
                        End If
                        'Find push mass at element El I to Nd.
                        If TotalH < 0.25 Then
                            ' Once the ground at the tip is too low relative to the node, wider
                            ' wedges are not tried.
                            Exit For
                        End If
                        ' An infinite ratio means the tip sits on the wall face (zero horizontal
                        ' length), and no further trial is made.
                        If Double.IsInfinity(TotalH) Then
                            Exit For
                        End If
                    Next Xsearch

                    ' This carries the critical wedge width downward, so each deeper node searches
                    ' near the previous node's failure line.
                    dX = dXnext  'move to the next element for searching.
                    hh = hhNext
                Next i
            End If


        End If

        If R_Side = -1 Then
            ' On the left side the ground meeting the wall is the last point of SurfaceL, not the
            ' first one as on the right.
            iFind = Find_iAtEL(myW, MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y)
            iFind = Max(iFind, 0)
            For i = 0 To iFind
                SmallPP(i) = 0.0#
            Next i
            If iFind < myW.Nd Then
                ' X offsets are negative because left wedges extend toward smaller X from the face
                ' at myW.X; the range starts just under one node spacing and ends at five
                ' spacings, as on the right.
                dX = -0.95 * (myW.EL(iFind) - myW.EL(iFind + 1))
                hh = -5 * (myW.EL(iFind) - myW.EL(iFind + 1))
                For i = (iFind + 1) To myW.Nd
                    SmallPP(i) = 10 ^ 10
                    Eq1 = 0
                    ' Unlike the right side, this step has no 0.1 floor and grows more slowly with
                    ' node count (+30 instead of +20), so it can become very small near iFind.
                    dKh = (myW.EL(iFind) - myW.EL(i)) / (1.5 * (i - iFind + 30))
                    dKh = Min(dKh, 0.5)
                    dKh = Min(dKh, Abs(hh - dX) / 20)
                    'scan ground profile for mass.

                    For Xsearch = myW.X + dX To myW.X + hh Step -dKh
                        ' The step is negative, so Xsearch walks away from the wall toward smaller
                        ' X.
                        ZPointLeft = Y_Surface(MyN, Xsearch, MyST, myW)

                        ' The horizontal length is myW.X - Xsearch, which is positive for left
                        ' wedges, so the same 0.25 test applies as on the right.
                        TotalH = (ZPointLeft - myW.EL(i)) / (myW.X - Xsearch)

                        ' The wall face passed here is myW.X, where the right side passes myW.X +
                        ' myW.W.
                        Eq1 = Rx_Pass(MyN, _
                            myW, _
                            GWT,
                            R_Side,
                            myW.EL(i),
                            myW.X,
                            Xsearch,
                            MyST,
                            MySTF,
                            MyB, _
                            0.0#,
                            dKh,
                            0.0#,
                            CalculationStep, _
                            myU,
                            MySoils,
                            TempUserCode,
                            DS,
                            UseCustomLineMode)


                        ' Logged the same way as the right-side trials.
                        MOD_ScratchWriter.MyScratch.WriteMSG("Iteration Stage " & MyN & ": Passive Wedge (left side) at El. " & myW.EL(i) & ", with X= " & Math.Round(Xsearch, 4) & " total Fx= " & Eq1 & ControlChars.NewLine)

                        'find min at El i
                        If Eq1 < SmallPP(i) And CalculationStep > 1 Then
                            ' As on the right, a minimum is stored only after Rx_Pass has raised
                            ' CalculationStep above 1, and it is clamped at zero.
                            SmallPP(i) = Eq1
                            If Eq1 <= 0 Then i = i
                            SmallPP(i) = Max(SmallPP(i), 0.0#)
                            CalculationStep = 1
                            X1(i) = Xsearch
                            ' The offsets are negative here, so the 1.5 and 0.8 factors widen the
                            ' range leftward.
                            hhNext = 1.5 * (Xsearch - myW.X)
                            dXnext = 0.8 * (Xsearch - myW.X)
                        End If
                        'Find push mass at element El I to Nd.
                        If TotalH < 0.25 Then
                            ' Same wedge-flatness cutoff as on the right side.
                            Exit For
                        End If
                        If Double.IsInfinity(TotalH) Then
                            Exit For
                        End If
                    Next Xsearch
                    ' The next node reuses this node's critical wedge width.
                    hh = hhNext
                    dX = dXnext  'move to the next element for searching.
                Next i
            End If
        End If


        ' smooth pp
        For i = 1 To myW.Nd - 1
            ' A node whose minimum is below the one above it is replaced by the mean of its
            ' neighbours; for example, 50, 40, 70 becomes 50, 60, 70. The loop stops at Nd - 1
            ' because i + 1 is read.
            If SmallPP(i) < SmallPP(i - 1) Then
                SmallPP(i) = (SmallPP(i - 1) + SmallPP(i + 1)) / 2
            End If
        Next

        'repeat force balance to determine passive resULTANT
        'find Sp from Fp,  then redistribute

        Resist_Kp(MyN, myW, R_Side)

        ReDim TempResSpLI(myW.Nd)
        ReDim TempSpLI(myW.Nd)
        ReDim TempSpLJ(myW.Nd)


        ' The reference case replaces the sloped ground with level ground at the highest surface
        ' point on that side, so TempResSpLI gives the flat-ground cumulative passive force used
        ' as the denominator below.
        If R_Side = -1 Then

            'left side
            Eq1 = MyST.SurfaceL(0).Y
            For i = 1 To MyST.SurfaceL.GetUpperBound(0)
                Eq1 = Max(Eq1, MyST.SurfaceL(i).Y)
            Next

            ' MyStage is a local stage whose only content is this two-point level surface spanning
            ' the same X range as the real one.
            MyStage.SurfaceL = New Dpoint(1) {}
            MyStage.SurfaceL(0).X = MyST.SurfaceL(0).X
            MyStage.SurfaceL(0).Y = Eq1

            MyStage.SurfaceL(1).X = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).X
            MyStage.SurfaceL(1).Y = Eq1


            For i = 0 To myW.Nd
                ' Nodes above the level surface keep zero pressure, because the arrays were just
                ' ReDim'd.
                If myW.EL(i) <= Eq1 Then

                    ' Rankine passive coefficient (1 + sin φ)/(1 - sin φ); Fr is passed straight
                    ' to Math.Sin, so it is read as radians. For example, φ of 30 degrees gives
                    ' 1.5/0.5 = 3.
                    kA = (1 + Sin(myW.SpLI(i).Fr(MyN))) / (1 - Sin(myW.SpLI(i).Fr(MyN)))
                    OverburdenA = SVE(MyN, _
                                      myW.X,
                                      myW.EL(i),
                                      SurEl,
                                      myW.WpresL(i, MyN),
                                      MyStage,
                                      MyB,
                                      myW,
                                      True, MyU,
                                      MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
                    ' Passive pressure σ'·Kp + 2c·√Kp; for example, σ' = 50, Kp = 3 and c = 10
                    ' give 150 + 34.6 = 184.6.
                    TempSpLI(i) = OverburdenA * kA + 2 * myW.SpLI(i).c(MyN) * Sqrt(kA)

                    kB = (1 + Sin(myW.SpLJ(i).Fr(MyN))) / (1 - Sin(myW.SpLJ(i).Fr(MyN)))
                    TempSpLJ(i) = OverburdenA * kB + 2 * myW.SpLJ(i).c(MyN) * Sqrt(kB)

                End If
            Next


            TempResSpLI(0) = 0

            For i = 1 To myW.Nd
                Eq1 = (myW.EL(i - 1) - myW.EL(i)) * (TempSpLJ(i - 1) + TempSpLI(i)) / 2
                TempResSpLI(i) = TempResSpLI(i - 1) + Eq1
            Next

            i = i
        Else

            'right side

            Eq1 = MyST.SurfaceR(0).Y
            For i = 1 To MyST.SurfaceR.GetUpperBound(0)
                Eq1 = Max(Eq1, MyST.SurfaceR(i).Y)
            Next


            MyStage.SurfaceR = New Dpoint(1) {}
            MyStage.SurfaceR(0).X = MyST.SurfaceR(0).X
            MyStage.SurfaceR(0).Y = Eq1

            MyStage.SurfaceR(1).X = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
            MyStage.SurfaceR(1).Y = Eq1

            For i = 0 To myW.Nd
                If myW.EL(i) <= Eq1 Then

                    kA = (1 + Sin(myW.SpRI(i).Fr(MyN))) / (1 - Sin(myW.SpRI(i).Fr(MyN)))
                    ' The right face uses Zexc as its surface level and sits at X + W.
                    OverburdenA = SVE(MyN,
                                      myW.X + myW.W,
                                      myW.EL(i),
                                      Zexc,
                                      myW.WpresR(i, MyN),
                                      MyStage,
                                      MyB,
                                      myW,
                                      True, MyU,
                                      MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
                    TempSpLI(i) = OverburdenA * kA + 2 * myW.SpRI(i).c(MyN) * Sqrt(kA)

                    kB = (1 + Sin(myW.SpRJ(i).Fr(MyN))) / (1 - Sin(myW.SpRJ(i).Fr(MyN)))
                    TempSpLJ(i) = OverburdenA * kB + 2 * myW.SpRJ(i).c(MyN) * Sqrt(kB)

                End If
            Next i


            TempResSpLI(0) = 0

            For i = 1 To myW.Nd
                ' The same trapezoidal accumulation as on the left side.
                Eq1 = (myW.EL(i - 1) - myW.EL(i)) * (TempSpLJ(i - 1) + TempSpLI(i)) / 2
                TempResSpLI(i) = TempResSpLI(i - 1) + Eq1
            Next

        End If


        If R_Side = -1 Then


            ' Each spring is scaled by the ratio of the wedge resultant to the flat-ground
            ' resultant, e.g. 80/100 gives 0.8. Apart from iFind, if either value is not
            ' positive, the springs at that node become zero.
            For i = 0 To myW.Nd
                ' The iFind node passes even though SmallPP(iFind) was set to zero, so it is not
                ' cleared.
                If (TempResSpLI(i) > 0 And SmallPP(i) > 0) Or (i = iFind And i < myW.Nd) Then
                    Eq1 = SmallPP(i) / TempResSpLI(i)

                    ' At the surface node its own ratio would be zero or undefined, so the next
                    ' node's ratio is used instead, or zero if that node has no flat resultant.
                    If i = iFind And i < myW.Nd Then
                        If TempResSpLI(i + 1) > 0 Then
                            Eq1 = SmallPP(i + 1) / TempResSpLI(i + 1)
                        Else
                            Eq1 = 0
                        End If

                    End If
                    ' When CheckFlat reports true for the critical wedge tip X1(i), the springs
                    ' keep their unscaled values.
                    CalcFlat = CheckFlat(MyN, MyST, R_Side, X1(i), myW)
                    If Not CalcFlat Then
                        myW.SpLI(i).Sp(MyN) = myW.SpLI(i).Sp(MyN) * Eq1
                        myW.SpLJ(i).Sp(MyN) = myW.SpLJ(i).Sp(MyN) * Eq1
                    Else
                        myW.SpLI(i).Sp(MyN) = myW.SpLI(i).Sp(MyN)
                        myW.SpLJ(i).Sp(MyN) = myW.SpLJ(i).Sp(MyN)
                    End If
                Else
                    myW.SpLI(i).Sp(MyN) = 0
                    myW.SpLJ(i).Sp(MyN) = 0
                End If
                ' R is made equal to the final Sp, so later use of R for this stage sees the
                ' scaled values.
                myW.SpLI(i).R(MyN) = myW.SpLI(i).Sp(MyN)
                myW.SpLJ(i).R(MyN) = myW.SpLJ(i).Sp(MyN)
            Next

            i = myW.Nd
            ' The trapezoid sums use J ends only down to Nd - 1, so the bottom node's J spring has
            ' no segment below it and is zeroed; R is then copied again so it matches.
            myW.SpLJ(myW.Nd).Sp(MyN) = 0
            myW.SpLI(i).R(MyN) = myW.SpLI(i).Sp(MyN)
            myW.SpLJ(i).R(MyN) = myW.SpLJ(i).Sp(MyN)
        Else
            'case with R_side = 1

            For i = 0 To myW.Nd
                ' The right face applies the same scaling, node by node, to the SpRI and SpRJ
                ' springs.
                If (TempResSpLI(i) > 0 And SmallPP(i) > 0) Or (i = iFind And i < myW.Nd) Then
                    Eq1 = SmallPP(i) / TempResSpLI(i)

                    If i = iFind And i < myW.Nd Then
                        If TempResSpLI(i + 1) > 0 Then
                            Eq1 = SmallPP(i + 1) / TempResSpLI(i + 1)
                        Else
                            Eq1 = 0
                        End If

                    End If
                    ' As on the left, a true result from CheckFlat leaves the springs at this node
                    ' unscaled.
                    CalcFlat = CheckFlat(MyN, MyST, R_Side, X1(i), myW)
                    If Not CalcFlat Then
                        myW.SpRI(i).Sp(MyN) = myW.SpRI(i).Sp(MyN) * Eq1
                        myW.SpRJ(i).Sp(MyN) = myW.SpRJ(i).Sp(MyN) * Eq1
                    Else
                        myW.SpRI(i).Sp(MyN) = myW.SpRI(i).Sp(MyN)
                        myW.SpRJ(i).Sp(MyN) = myW.SpRJ(i).Sp(MyN)
                    End If
                Else
                    myW.SpRI(i).Sp(MyN) = 0
                    myW.SpRJ(i).Sp(MyN) = 0
                End If
                myW.SpRI(i).R(MyN) = myW.SpRI(i).Sp(MyN)
                myW.SpRJ(i).R(MyN) = myW.SpRJ(i).Sp(MyN)
            Next

            i = myW.Nd
            ' The bottom J spring on the right is zeroed for the same reason as on the left, and R
            ' is then refreshed.
            myW.SpRJ(myW.Nd).Sp(MyN) = 0
            myW.SpRI(i).R(MyN) = myW.SpRI(i).Sp(MyN)
            myW.SpRJ(i).R(MyN) = myW.SpRJ(i).Sp(MyN)
        End If
    End Sub

End Module
