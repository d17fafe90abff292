' Computes stage-by-stage structural checks for soil nail facings and gathers them into envelopes.
' CalculateStressChecksEtcAllFacigns runs CalculateBendingMomentsEtc for each facing that is
' active at a stage. That method first calls DetermineCriticalSpacings, which flags the facing's
' nails and fills shared per-nail, per-stage arrays with spacings and plate angles. It then turns
' each nail's head force into a facing pressure, moments, shears and plate checks, and ends with
' DetermineStressRatios. SetEnvelope reduces the stages to facing maxima, and
' SetInitialGlobalEnvelopes followed by SetGlobalEnvelope merges those maxima across two facing
' arrays. IncludeInSlidingSurface separately gathers the points where the path L crosses the slice
' bases of a sliding surface.
Option Strict Off
Option Explicit On

Imports System.Math
Imports NORNETO.ModMain
Imports NORNETO.ModBorings

Partial Module MOD_SlopeStabl



    Partial Public Class SoilNailFacing
#Region "Global Member Variables"
        '


        'GLOBUL

#End Region
        Public Sub IncludeInSlidingSurface(ByRef S As SlidingSurface, ByRef MyN As Integer, ByRef Pint() As Dpoint)
            'This function is called from slope stability to complete the sliding surface 
            'This sub adds point where soil naisl plate intersects the sliding surface, So we can calculate the passive forces
            'All sl;ices are processed, but only nails with ConnectToFaceing are activated
            On Error Resume Next
            ' Pint is cleared so that it holds only the crossings found for this surface; every
            ' slice segment below is handed the same array.
            Pint = Nothing
            Dim MyI As Integer
            Dim nSlC As Integer = S.Slices.GetUpperBound(0)

            Dim Pi1, Pi2 As Dpoint
            Pi1.X = S.Slices(MyI).Xs1
            Pi1.Y = S.Slices(MyI).Zs1
            Pi2.X = S.Slices(MyI).Xs2
            Pi2.Y = S.Slices(MyI).Zs2

            ' Each slice contributes the segment from its start point (Xs1, Zs1) to its end point
            ' (Xs2, Zs2), so together the segments follow the base of the sliding surface.
            For MyI = 0 To nSlC - 1
                Pi1.X = S.Slices(MyI).Xs1
                Pi1.Y = S.Slices(MyI).Zs1
                Pi2.X = S.Slices(MyI).Xs2
                Pi2.Y = S.Slices(MyI).Zs2
                L.PathLineIntersections(Pi1, Pi2, Pint, False)
            Next
            'Last slice
            MyI = nSlC
            Pi1.X = S.Slices(MyI).Xs1
            Pi1.Y = S.Slices(MyI).Zs1
            ' Only the final segment has its end X pushed out by 0.01, so this last piece reaches
            ' a little past the surface's final point.
            Pi2.X = S.Slices(MyI).Xs2 + 0.01
            Pi2.Y = S.Slices(MyI).Zs2
            L.PathLineIntersections(Pi1, Pi2, Pint, False)


            'Remove duplicated points
            If Pint IsNot Nothing Then
                If Pint.GetUpperBound(0) > 0 Then
                    nSlC = Pint.GetUpperBound(0)
                    ' The loop walks downward so that removing item MyI cannot shift the items
                    ' still waiting to be compared. Only neighbours with equal X are removed, so
                    ' equal points that are not adjacent both stay.
                    For MyI = nSlC To 1 Step -1
                        If Pint(MyI).X = Pint(MyI - 1).X Then Array_RemoveItem(Pint, MyI)
                    Next
                End If
            End If

            Exit Sub
        End Sub

        Public Sub DetermineCriticalSpacings(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MyIndex As Integer)
            'BUG FIX 02.01.2024 if input cancelled
            If Inail Is Nothing Then Exit Sub

            'This sub detrmines the effective nail spacings sh.max and sv.max
            'It is called from "CalculatePAnailandmax moments" 
            '
            Dim i As Integer, nI As Integer
            ' Every nail of the design section is visited, and FacingIndex decides which nails
            ' belong to this facing.
            nI = DS.SoilNails.GetUpperBound(0)
            '
            'To find Sv we must deetrmine a "critical spacing" this is specified in the DEEP09 manual
            Dim FndN As Boolean
            Dim SvEXACT() As Double
            Dim EL() As Double
            Dim Inds() As Integer
            Dim NN As Integer = -1
            For i = 0 To nI
                FndN = False

                ' Include the cases of nail embeded in facings other than
                ' the main facing wall.
                If DS.SoilNails(i).ConnectToFacing Then
                    ' A nail counts for this facing only when all three hold: it is connected to a
                    ' facing, it is active at stage MyN, and its FacingIndex equals MyIndex.
                    If DS.SoilNails(i).IsActive(MyN) And DS.SoilNails(i).FacingIndex = MyIndex Then
                        FndN = True
                    End If
                End If

                ' Inail is written for every nail, so stale flags from an earlier call at this
                ' stage are overwritten. CalculateBendingMomentsEtc relies on these flags to pick
                ' the nails it checks.
                Inail(i, MyN) = FndN
                If FndN = True Then
                    ShALL(i, MyN) = DS.SoilNails(i).S

                    '
                    'BUG 29/01/2014 add ShALL
                    '
                    NN = NN + 1
                    ReDim Preserve Inds(NN)
                    ReDim Preserve SvEXACT(NN)
                    ReDim Preserve EL(NN)
                    Inds(NN) = i
                    EL(NN) = DS.SoilNails(i).Z
                Else
                    ' A value of -1 marks a nail that is not on this facing at this stage, for
                    ' both spacings.
                    ShALL(i, MyN) = -1
                    SvALL(i, MyN) = -1
                End If

            Next
            'Find distance bewtween actives
            '
            If NN >= 1 Then
                'This is the distances between the levels
                For i = 0 To NN - 1
                    ' An exchange sort orders the active nails by elevation from highest to
                    ' lowest. Inds is swapped in step, so each EL entry keeps pointing back to its
                    ' nail.
                    For K = i + 1 To NN
                        If EL(i) < EL(K) Then
                            SwapValues(EL(i), EL(K))
                            SwapValues(Inds(i), Inds(K))
                        End If
                    Next
                Next

                'DO EL1  
                SvEXACT(0) = L.PT(0).Y - EL(0)

                'NOW Do intermediate 
                For i = 0 To NN - 1
                    ' For i = 0 the gap below the top nail is compared with the distance from the
                    ' top, since SvEXACT(0) already holds that distance. Later entries start at 0
                    ' from ReDim Preserve, so they just take the gap to the next nail down.
                    ' Example: top 10, nails at 9, 7.5 and 6, bottom 4 gives Sv = 1.5, 1.5, then
                    ' 2.
                    SvEXACT(i) = Max(SvEXACT(i), EL(i) - EL(i + 1))
                Next
                'Do last
                i = NN
                SvEXACT(i) = SvEXACT(i - 1)
                ' The lowest nail takes the larger of the spacing above it and its distance to L's
                ' last point. The code treats L.PT(0) as the top of the facing and the last point
                ' as the bottom.
                SvEXACT(i) = Max(SvEXACT(i), EL(i) - L.PT(L.PT.GetUpperBound(0)).Y)


                'Done 04.05.2021
            ElseIf NN = 0 Then
                ' A single nail gets the full height between L's first and last points as its
                ' vertical spacing.
                SvEXACT(0) = L.PT(0).Y - L.PT(L.PT.GetUpperBound(0)).Y
            Else
                'Nothing to do
            End If

            If NN >= 0 Then
                For i = 0 To NN
                    SvALL(Inds(i), MyN) = SvEXACT(i)
                    ' The plate angle is looked up at the nail's own elevation.
                    ' CalculateBendingMomentsEtc later subtracts it from the nail angle.
                    MyAngV(Inds(i), MyN) = AngleFromVerticalAtEL(EL(i))
                Next
            End If

            'as defined in the DEEP09 manual

        End Sub
        Public Sub CalculateBendingMomentsEtc(ByRef MyN As Integer,
                                                    ByRef DS As DesignSection,
                                                    ByRef MyIndex As Integer,
                                              ByRef tempUserCode As General_SoilCode,
                                         ByRef UseSlopeCodeB As Boolean,
                                         ByRef SL As SlidingSurface,
                                         ByRef SS As SlopeSearch,
                                         ByRef UserSoilCase1 As Integer, ByRef OptUseFheadMobilized As Boolean)

            'Sub uses global variables
            'No check for the plate
            'reset
            DetermineCriticalSpacings(MyN, DS, MyIndex)
            ' These envelopes are cleared before the nail loop, so each one ends up holding only
            ' the extremes from this call for stage MyN.
            MyTopLoads(MyN).Mx = 0
            MyTopLoads(MyN).My = 0
            MyBotLoads(MyN).Mx = 0
            MyBotLoads(MyN).My = 0
            VmaxXX(MyN) = 0
            VmaxYY(MyN) = 0

            BM_CheckXX(MyN).StressCheckM = 0
            BM_CheckYY(MyN).StressCheckM = 0
            '
            Dim MyV As Double

            Dim W() As Double 'This is in international
            Dim MC() As Double
            Dim Mh() As Double

            Dim c() As Double
            Dim ch() As Double
            Dim xx() As Double
            Dim yy() As Double


            If Inail IsNot Nothing Then


                Dim nI As Integer = Inail.GetUpperBound(0)

                'Plate 1
                ReDim W(nI)
                ReDim MC(nI)
                ReDim Mh(nI)

                ReDim c(nI)
                ReDim ch(nI)
                ReDim xx(nI)
                ReDim yy(nI)


                Dim TempS, AS1 As String
                '
                AS1 = "" & vbTab
                Dim NN As Integer = 0
                For I = 0 To nI
                    If Inail(I, MyN) = True Then NN = NN + 1
                Next
                '
                Dim FS As Double = DS.Stages(MyN).FS_STR_Wall
                If UseSlopeCodeB = True Then
                    Dim MySlopeCodeCase As General_SoilCode
                    Dim k As Boolean
                    ReDim MySlopeCodeCase.S(0)
                    ' When the slope code path is used, the case comes from ReturnSlopeCodeCase
                    ' for this stage. It is wrapped in a one-element General_SoilCode so it can be
                    ' read in the same way as tempUserCode.
                    MySlopeCodeCase.S(0) = ReturnSlopeCodeCase(MyN, tempUserCode, UserSoilCase1, DS, SS, k)
                    If MySlopeCodeCase.S(0).UseFS_STR_SoinNailFacing Then
                        If IsPermanent Then

                            FS = MySlopeCodeCase.S(0).FS_STR_SoilNailFacingPermanent
                            TempS = "Permanent soil nail, from slope stability design approach FS = " & Math.Round(FS, 3)
                        Else

                            FS = MySlopeCodeCase.S(0).FS_STR_SoilNailFacing
                            TempS = "Temporary soil nail, from slope stability design approach FS = " & Math.Round(FS, 3)
                        End If
                    End If
                ElseIf tempUserCode.S(0).UseFS_STR_SoinNailFacing Then
                    If IsPermanent Then
                        FS = tempUserCode.S(0).FS_STR_SoilNailFacingPermanent
                        TempS = "Permanent soil nail, from design approach FS = " & Math.Round(FS, 3)
                    Else
                        FS = tempUserCode.S(0).FS_STR_SoilNailFacing
                        TempS = "Temporary soil nail, from design approach FS = " & Math.Round(FS, 3)
                    End If
                End If
                ' FS is never allowed below 1, so the factored moments and plate loads can never
                ' come out smaller than the unfactored ones.
                FS = Max(FS, 1)

                MyScratch.WriteMSG(AS1 & TempS)
                ' The factor actually used is kept per stage in FS_STR.
                FS_STR(MyN) = FS

                '

                For I = 0 To nI
                    If Inail(I, MyN) = True Then

                        'Get RATIO
                        TempS = AS1 & "* Soil nail " & I & ", bearing capacity and other checks, nail at z= " & Math.Round(DS.SoilNails(I).Z, 3) & GeneralInfo.UnitL & ", stage " & MyN
                        MyScratch.WriteMSG(TempS)

                        ' RAT1 depends only on the larger of the two spacings; see
                        ' ReturnNailFacingRatio.
                        MyV = ReturnNailFacingRatio(ShALL(I, MyN), SvALL(I, MyN), DS.ProjectInfo.UnitSystem)
                        Dim FheadMob As Double = DS.SoilNails(I).FxMAX(MyN)
                        TempS = AS1 & " RAT1 = Nail force at head/Max force along nail = " & Math.Round(MyV, 3)
                        If OptUseFheadMobilized Then
                            ' With the mobilized option, the head force is the first mobilized
                            ' entry from slope stability, and RAT1 is forced to 1 so that force is
                            ' not reduced again.
                            FheadMob = DS.SoilNails(I).SFdistributeMOB(0, MyN)
                            MyV = 1
                            TempS = AS1 & " RAT1 = 1 because analysis uses mobilized force from slope stability" & vbNewLine
                        End If
                        TempS = TempS & AS1 & " Design axial force at head FXmaxDesign = " & Math.Round(FheadMob, DS.ProjectInfo.RoundF) & DS.ProjectInfo.UnitF

                        MyScratch.WriteMSG(TempS)
                        ' FnailInt is the head force that drives the pressure, moments, shears,
                        ' plate bending and the stored Fhead below.
                        FnailInt(I, MyN) = FheadMob * MyV
                        TempS = AS1 & " Fnail.head = Fnail.max x RAT1 = " & Math.Round(FheadMob, 3) & " x " & Math.Round(MyV, 3) & " = " & Math.Round(FnailInt(I, MyN), 3) & GeneralInfo.UnitF
                        MyScratch.WriteMSG(TempS)


                        'Calculate normal force in direction of plate
                        TempS = AS1 & "* Soil nail horizontal spacing s.h= " & Math.Round(ShALL(I, MyN), 3) & GeneralInfo.UnitL & " , vertical spacing s.v= " & Math.Round(SvALL(I, MyN), 3) & GeneralInfo.UnitL
                        MyScratch.WriteMSG(TempS)

                        'We must check what is the normal force to the plate
                        FnailNormal(I, MyN) = FnailInt(I, MyN) * Abs(Cos((DS.SoilNails(I).Angle) * PI / 180 - MyAngV(I, MyN)))
                        'The 2 areas
                        PaNail(I, MyN) = FnailNormal(I, MyN) / (SvALL(I, MyN) * ShALL(I, MyN))
                        TempS = AS1 & "*Calculate normal force, in direction of facing so we can calculate the soil bearing pressure close to the nail" & vbNewLine
                        TempS = TempS & AS1 & AS1 & " Angle nail Angle= " & Math.Round(DS.SoilNails(I).Angle, 3) & "deg, Plate angle AngVplate= " & Math.Round(MyAngV(I, MyN) * 180 / PI) & "deg" & vbNewLine
                        TempS = TempS & AS1 & AS1 & " Fnail.normal = Fnail.head x Abs(Cos(Angle - AngVplate)) = " & Math.Round(FnailNormal(I, MyN), 3) & "" & GeneralInfo.UnitF & vbNewLine
                        TempS = TempS & AS1 & AS1 & " Normal soil pressure Pa.nail= Fnail.normal/ (Vertical spacing s.v x horizontal spacing s.h) = " & Math.Round(PaNail(I, MyN), 3) & GeneralInfo.UnitS & vbNewLine
                        MyScratch.WriteMSG(TempS)
                        'CAREFULL
                        CF(I, MyN) = FHWA_ReturnCF(Slabs(DS.SoilNails(I).FacingIndex))
                        TempS = AS1 & "* Pressure correction factor according to FHWA CF= " & Math.Round(CF(I, MyN), 3)
                        MyScratch.WriteMSG(TempS)
                        '
                        W(I) = 2 * Min(SvALL(I, MyN), ShALL(I, MyN)) / 4
                        ' The clear span in each direction is the spacing minus the bearing plate
                        ' width B, converted by ConvDX. With Sv = 1.5 and B = 0.2 this gives xx =
                        ' 1.3.
                        xx(I) = SvALL(I, MyN) - BearingPlates(DS.SoilNails(I).PlateIndex).B * DS.ProjectInfo.ConvDX
                        yy(I) = ShALL(I, MyN) - BearingPlates(DS.SoilNails(I).PlateIndex).B * DS.ProjectInfo.ConvDX
                        ' This is a simple-span moment of pressure x width x span squared / 8.
                        ' With Pa = 50, Sh = 1.5 and xx = 1.3, MC = 50 x 1.5 x 1.69 / 8, which is
                        ' about 15.84 before dividing by CF.
                        MC(I) = PaNail(I, MyN) * ShALL(I, MyN) * xx(I) ^ 2 / 8 / CF(I, MyN)
                        Mh(I) = PaNail(I, MyN) * SvALL(I, MyN) * yy(I) ^ 2 / 8 / CF(I, MyN)

                        ' The shear is half the pressure over the clear span. With Pa = 50 and xx
                        ' = 1.3, that gives c = 32.5.
                        c(I) = PaNail(I, MyN) * xx(I) / 2
                        ch(I) = PaNail(I, MyN) * yy(I) / 2

                        VshearH(I, MyN) = c(I)
                        VshearV(I, MyN) = ch(I)

                        ' Like the moments, the shear envelopes are reset at the start of this
                        ' sub, so they hold the largest values of this call.
                        VmaxXX(MyN) = Max(c(I), VmaxXX(MyN))
                        VmaxYY(MyN) = Max(ch(I), VmaxYY(MyN))

                        ' The moments at the nail are stored as negative values and the span
                        ' moments as positive. Both are divided by W and multiplied by FS.
                        MVmaxNail(I, MyN) = -0.7 * MC(I) / W(I) * FS
                        MVmaxSpan(I, MyN) = 0.52 * MC(I) / W(I) * FS
                        MHmaxNail(I, MyN) = -0.7 * Mh(I) / W(I) * FS
                        MHmaxSpan(I, MyN) = 0.52 * Mh(I) / W(I) * FS

                        ' MyBotLoads collects the most negative moment at a nail, and Sv records
                        ' the vertical spacing of whichever nail set either component last.
                        If MVmaxNail(I, MyN) < MyBotLoads(MyN).My Then
                            MyBotLoads(MyN).My = Min(MVmaxNail(I, MyN), MyBotLoads(MyN).My)
                            Sv(MyN) = SvALL(I, MyN)
                        End If
                        If MHmaxNail(I, MyN) < MyBotLoads(MyN).Mx Then
                            MyBotLoads(MyN).Mx = Min(MHmaxNail(I, MyN), MyBotLoads(MyN).Mx)
                            Sv(MyN) = SvALL(I, MyN)
                        End If

                        ' MyTopLoads collects the largest positive span moment, and Sh records the
                        ' horizontal spacing of whichever nail set either component last.
                        If MVmaxSpan(I, MyN) > MyTopLoads(MyN).My Then
                            MyTopLoads(MyN).My = Max(MVmaxSpan(I, MyN), MyTopLoads(MyN).My)
                            Sh(MyN) = ShALL(I, MyN)
                        End If
                        If MHmaxSpan(I, MyN) > MyTopLoads(MyN).Mx Then
                            MyTopLoads(MyN).Mx = Max(MHmaxSpan(I, MyN), MyTopLoads(MyN).Mx)
                            Sh(MyN) = ShALL(I, MyN)
                        End If
                        '
                        DS.SoilNails(I).Fhead(MyN) = FnailInt(I, MyN)


                        MyScratch.WriteMSG(vbTab & "* Calculate bending moment on head plate for nail " & I)
                        ' The plate moment is computed from FnailInt and then factored by FS. The
                        ' call also fills TempS with its own working, which is written out next.
                        DS.SoilNails(I).PlateBendingM(MyN) = BearingPlates(DS.SoilNails(I).PlateIndex).PlateBendingFromR(FnailInt(I, MyN), DS.ProjectInfo, TempS) * FS
                        MyScratch.WriteMSG(TempS)


                        'Check plate strenth check
                        If DS.SoilNails(I).PlateBendingStrength(MyN) <> 0 Then
                            ' RATM is the demand-over-strength ratio. A strength of zero is
                            ' reported as 100 so that the check shows as failed.
                            DS.SoilNails(I).PlateRATM(MyN) = DS.SoilNails(I).PlateBendingM(MyN) / DS.SoilNails(I).PlateBendingStrength(MyN)
                        Else
                            DS.SoilNails(I).PlateRATM(MyN) = 100
                        End If
                        'Check punching shealt

                        If DS.SoilNails(I).PlateBearingStrengthSTR(MyN) <> 0 Then
                            'ADDED 18.07.2022 because bearing factor must be used

                            'Calculate design shear on plate

                            Dim MyFeff As Double = FheadMob * FS - CF(I, MyN) * PaNail(I, MyN) * DS.SoilNails(I).PlatePunchingArea(MyN) * DS.ProjectInfo.ConvDX ^ 2

                            TempS = AS1 & "* Calculate design factored load on soil nail head for bearing checks, with FS= " & FS & vbNewLine
                            TempS = TempS & AS1 & AS1 & "* Plate punching area = " & Math.Round(DS.SoilNails(I).PlatePunchingArea(MyN), DS.ProjectInfo.RoundA) & DS.ProjectInfo.UnitA & vbNewLine
                            TempS = TempS & AS1 & AS1 & " Net punching load Fnet.p= FXmaxDESIGN x FS - CF x PaNail * PlatePunchingArea * (unit conversion) ^ 2 = " & Math.Round(MyFeff, DS.ProjectInfo.RoundF) & DS.ProjectInfo.UnitF
                            MyScratch.WriteMSG(TempS)
                            ' The punching ratio uses FheadMob x FS, less the soil pressure
                            ' carried over the punching area. It is set only when the plate
                            ' bearing strength is non-zero, so otherwise PlateRATP keeps its
                            ' previous value.
                            DS.SoilNails(I).PlateRATP(MyN) = MyFeff / DS.SoilNails(I).PlateBearingStrengthSTR(MyN)
                            TempS = AS1 & "* Punching shear capacity ratio RAT.P = Fnet.p / Punching bearing = " & Math.Round(MyFeff, 3) & "/" & Math.Round(DS.SoilNails(I).PlateBearingStrengthSTR(MyN), 3) & " = " & Math.Round(DS.SoilNails(I).PlateRATP(MyN), 3) & vbNewLine
                            MyScratch.WriteMSG(TempS)
                        End If

                    End If
                Next
            End If
            ' This runs even when Inail is Nothing, and then it works from the zeroed envelopes.
            DetermineStressRatios(MyN)
            Exit Sub
        End Sub
        Public Function ReturnNailFacingRatio(ByVal sh1 As Double, ByRef sv1 As Double, ByRef MyU As Integer) As Double

            'MODIFIED CODE 10.02.2024 NOW IT RESEMBLES DEEP09
            Dim MyV As Double = 1
            Dim r1 As Double = 1.0
            Dim r2 As Double = 3.0

            ' The larger spacing governs. When MyU is 1 it is first scaled by 0.3048 before being
            ' compared with the 1.0 and 3.0 limits.
            Dim max1_1 As Double = Max(sh1, sv1)
            If MyU = 1 Then
                max1_1 = max1_1 * 0.3048
            End If

            If max1_1 <= r1 Then
                MyV = 0.6
            ElseIf max1_1 >= r2 Then
                MyV = 1
            Else
                ' This linear piece joins the two flat parts: 0.6 at 1.0 and 1.0 at 3.0. For
                ' example, a governing spacing of 2.0 gives 0.5 + 1.5 / 5 = 0.8.
                MyV = 0.5 + (max1_1 - 0.5) / 5
            End If
            Return MyV

        End Function
        Public Function AngleFromVerticalAtEL(ByRef EL1 As Double) As Double

            'Estimate an average angle with vertical at elevation e1
            Dim myR As Double = 0

            Try
                For i = 0 To Me.L.PT.GetUpperBound(0) - 1
                    ' The first segment of L whose elevations span EL1 is used, which assumes the
                    ' points run from top to bottom. If no segment spans it, or an exception
                    ' occurs, the angle returned is 0.
                    If EL1 <= Me.L.PT(i).Y And EL1 >= Me.L.PT(i + 1).Y Then
                        myR = FindAnglefromX(Me.L.PT(i + 1).X, Me.L.PT(i + 1).Y, Me.L.PT(i).X, Me.L.PT(i).Y)
                        ' The 3*PI/2 offset is removed from the angle that FindAnglefromX returns
                        ' for the segment taken from its lower point to its upper point. The
                        ' result is in radians.
                        myR = myR - 3 * PI / 2
                        Exit For
                    End If
                Next
            Catch ex1 As Exception

            End Try


            Return myR
        End Function
        Public Sub DetermineStressRatios(ByRef MyN As Integer)

            Dim Mp As Double
            Dim Mt As Double
            Try
                ' Each ratio is the absolute demand over capacity: span moments against the top
                ' capacity, nail moments against the bottom capacity. The larger ratio governs.
                Mp = Abs(MyTopLoads(MyN).Mx / BM_CheckXX(MyN).McapXtop)
                Mt = Abs(MyBotLoads(MyN).Mx / BM_CheckXX(MyN).McapXbot)
                BM_CheckXX(MyN).StressCheckM = Max(Mp, Mt)
            Catch ex1 As Exception
                ' If the division or the lookup throws, a ratio of 100 is stored so the check
                ' reads as failed.
                BM_CheckXX(MyN).StressCheckM = 100

            End Try

            'Bending about y
            Try
                Mp = Abs(MyTopLoads(MyN).My / BM_CheckYY(MyN).McapYtop)
                Mt = Abs(MyBotLoads(MyN).My / BM_CheckYY(MyN).McapYbot)
                BM_CheckYY(MyN).StressCheckM = Max(Mp, Mt)
            Catch ex2 As Exception
                BM_CheckYY(MyN).StressCheckM = 100

            End Try

            'Shear about x or y
            'Shear is the same for all nails on the facing

            Try
                Mp = Abs(VmaxXX(MyN) / BM_CheckYY(MyN).VcapX)
                Mt = Abs(VmaxYY(MyN) / BM_CheckYY(MyN).VcapX)
                BM_CheckXX(MyN).StressCheckV = Max(Mp, Mt)
                BM_CheckYY(MyN).StressCheckV = BM_CheckXX(MyN).StressCheckV
            Catch ex3 As Exception
                BM_CheckXX(MyN).StressCheckV = 100
                BM_CheckYY(MyN).StressCheckV = 100
            End Try


            'Determine total stress
            BM_CheckXX(MyN).StressCheck = Max(BM_CheckXX(MyN).StressCheckM, BM_CheckXX(MyN).StressCheckV)
            BM_CheckYY(MyN).StressCheck = Max(BM_CheckYY(MyN).StressCheckM, BM_CheckYY(MyN).StressCheckV)

        End Sub
        Public Sub CalculateStressChecksEtcAllFacigns(ByRef DS As DesignSection,
                                                    ByRef MyN As Integer,
                                         ByRef tempUserCode As General_SoilCode,
                                         ByRef UseSlopeCodeB As Boolean,
                                         ByRef SL As SlidingSurface,
                                         ByRef SS As SlopeSearch,
                                         ByRef UserSoilCase1 As Integer, ByRef OptUseFheadMobilized As Boolean)

            'CalculateStressChecksEtcAllFacigns is called to update the N stage for ALL walls
            'Here nails are stored in graoup
            If DS.SoilNailFacings Is Nothing Then Exit Sub
            Dim I As Integer, nI As Integer
            nI = DS.SoilNailFacings.GetUpperBound(0)
            For I = 0 To nI
                If DS.SoilNailFacings(I).IsActive(MyN) Then
                    Try
                        ' An exception here is swallowed so the remaining facings are still
                        ' processed. The facing that failed keeps whatever values it had reached.
                        DS.SoilNailFacings(I).CalculateBendingMomentsEtc(MyN, DS, I, tempUserCode, UseSlopeCodeB, SL, SS, UserSoilCase1, OptUseFheadMobilized)
                    Catch ex1 As Exception
                        'nothing to do

                    End Try
                End If
            Next I
        End Sub
        ''' <summary>
        ''' For Soil nail wall allowable stress 
        ''' </summary>
        ''' <param name="U"></param>
        ''' <param name="DoRound">Dummy variable</param>
        ''' <remarks></remarks>
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)
            Try
                'DON,T DO CALLS FROM BEAMS, BECAUSE OF CUSTOM
                L.ModifyUnits(U, DoRound)
                Ldraw.ModifyUnits(U, DoRound)
                'DON,T DO CALLS FROM BEAMS, BECAUSE OF CUSTOM
                Dim I As Integer
                ' The loop bound comes from IsActive, so CustomEL must hold at least as many
                ' stages. A failure partway through leaves the earlier stages converted.
                For I = 0 To Me.IsActive.GetUpperBound(0)
                    ' Custom elevations are lengths, so they are scaled by U.L and, when DoRound
                    ' is set, rounded to U.rL places.
                    Me.CustomEL(I) *= U.L
                    If DoRound Then
                        Me.CustomEL(I) = Math.Round(Me.CustomEL(I), U.rL)
                    End If
                Next
            Catch ex1 As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Set max envelope for the facing from existing arrays. Needed after a facing calculation was done to export results
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetEnvelope()
            'Reset 
            MmaxXXlocal = 0
            ' The local maxima start at 0, so a stage whose values are all negative never raises
            ' them.
            MmaxYYlocal = 0
            VmaxXXlocal = 0
            VmaxYYlocal = 0
            Reset_ConcreteCheckResults(BM_CheckXXmax)
            Reset_ConcreteCheckResults(BM_CheckYYmax)
            Reset_ConcreteCheckResults(BM_CheckMax)

            For i As Integer = 0 To IsActive.GetUpperBound(0)
                ' BM_Check is reset for every stage, but it is refilled only for active stages, so
                ' inactive stages are left in their reset state.
                Reset_ConcreteCheckResults(BM_Check(i))
                If IsActive(i) Then
                    MmaxXXlocal = Math.Max(MmaxXXlocal, MmaxXX(i))
                    MmaxYYlocal = Math.Max(MmaxYYlocal, MmaxYY(i))
                    VmaxXXlocal = Math.Max(VmaxXXlocal, VmaxXX(i))
                    VmaxYYlocal = Math.Max(VmaxYYlocal, VmaxYY(i))
                    ' The facing-wide maxima and the per-stage combined check are each built by
                    ' passing the XX and YY results through ConcreteCheck_PassMaxChecksToC1.
                    ConcreteCheck_PassMaxChecksToC1(BM_CheckXXmax, BM_CheckXX(i))
                    ConcreteCheck_PassMaxChecksToC1(BM_CheckYYmax, BM_CheckYY(i))
                    'Pass max checks
                    ConcreteCheck_PassMaxChecksToC1(BM_Check(i), BM_CheckXX(i))
                    ConcreteCheck_PassMaxChecksToC1(BM_Check(i), BM_CheckYY(i))
                End If
            Next
        End Sub
        Public Sub CalculateEnvelopes(ByRef F() As SoilNailFacing)
            If F Is Nothing Then Exit Sub
            ' This does nothing when F is Nothing; otherwise each facing rebuilds its own local
            ' envelope from its per-stage arrays.
            For i As Integer = 0 To F.GetUpperBound(0)
                F(i).SetEnvelope()
            Next
        End Sub

        Public Sub SetInitialGlobalEnvelopes(ByRef W1() As SoilNailFacing)
            Dim I As Integer
            ' The global envelopes are seeded from each facing's current local results. This has
            ' to happen before SetGlobalEnvelope merges in another set, since that method only
            ' raises the existing values.
            For I = 0 To W1.GetUpperBound(0)
                W1(I).BM_CheckXXGlobal = W1(I).BM_CheckXXmax
                W1(I).BM_CheckYYglobal = W1(I).BM_CheckYYmax
                W1(I).BM_CheckGlobal = W1(I).BM_CheckMax

                W1(I).MmaxXXglobal = W1(I).MmaxXXlocal
                W1(I).VmaxXXglobal = W1(I).VmaxXXlocal
                W1(I).MmaxYYglobal = W1(I).MmaxYYlocal
                W1(I).VmaxYYglobal = W1(I).VmaxYYlocal
            Next
        End Sub
        Public Sub SetGlobalEnvelope(ByRef W1() As SoilNailFacing, ByRef W2() As SoilNailFacing)

            Dim nI As Integer = W1.GetUpperBound(0)
            Try
                nI = W1.GetUpperBound(0)
                Dim I As Integer
                ' W1 and W2 are matched by index and must hold the same number of facings. The
                ' checks combine W1's own and W2's max values, and the moment and shear
                ' envelopes take W2's local values.
                For I = 0 To nI
                    ' The XX and YY globals are updated before BM_CheckGlobal is combined from
                    ' them, so the overall check already reflects W2.
                    ConcreteCheck_PassMaxChecksToC1(W1(I).BM_CheckXXGlobal, W1(I).BM_CheckXXmax)
                    ConcreteCheck_PassMaxChecksToC1(W1(I).BM_CheckYYglobal, W1(I).BM_CheckYYmax)
                    ConcreteCheck_PassMaxChecksToC1(W1(I).BM_CheckXXGlobal, W2(I).BM_CheckXXmax)
                    ConcreteCheck_PassMaxChecksToC1(W1(I).BM_CheckYYglobal, W2(I).BM_CheckYYmax)
                    ConcreteCheck_PassMaxChecksToC1(W1(I).BM_CheckGlobal, W1(I).BM_CheckXXGlobal)
                    ConcreteCheck_PassMaxChecksToC1(W1(I).BM_CheckGlobal, W1(I).BM_CheckYYglobal)
                    W1(I).MmaxXXglobal = Max(W1(I).MmaxXXglobal, W2(I).MmaxXXlocal)
                    W1(I).VmaxXXglobal = Max(W1(I).VmaxXXglobal, W2(I).VmaxXXlocal)
                    W1(I).MmaxYYglobal = Max(W1(I).MmaxYYglobal, W2(I).MmaxYYlocal)
                    W1(I).VmaxYYglobal = Max(W1(I).VmaxYYglobal, W2(I).VmaxYYlocal)

                Next
            Catch ex1 As Exception

            End Try

        End Sub
    End Class

#Region "SLOPE STABILITY"

    ''' <summary>
    ''' Holds an X, Y position together with two factors of safety, each with its own Boolean flag
    ''' alongside it.
    ''' </summary>
    Public Structure SlopePoint
        Dim X As Double
        Dim Y As Double
        Dim FSslide As Double
        Dim FSrot As Double
        Dim FSslideExists As Boolean
        Dim FSrotExists As Boolean

    End Structure

    ''' <summary>
    ''' Holds only data. The only use in this file is passing it on to ReturnSlopeCodeCase when the
    ''' slope code case is chosen for a facing's FS.
    ''' </summary>
    Public Structure SlopeSearch

        Dim Type As Integer
        'Iteration data
        'Type = 0 -NO search, Type = 1-minimum factor of safety
        Dim nIter As Integer
        Dim TOL As Double
        'Coordinates for center
        Dim xL As Double
        Dim xR As Double
        Dim nX As Integer
        Dim yT As Double
        Dim yB As Double
        Dim nY As Integer
        'Coordinates for toe
        Dim Rotation As Double
        'Coordinates for center
        Dim Xc As Double
        Dim Yc As Double
        Dim DXX As Double
        Dim DZZ As Double
        Dim UseExactCoordinates As Boolean
        Dim UseUserSurface As Boolean
        'Coordinates for radius
        Dim UseExactRadius As Boolean
        'R start
        Dim R_StartType As Integer ' = 0 USER SPECIFIED, FORM BOTTOM, FROM SUBGRADE
        ''' <summary>
        ''' Rs_FromBot and Rs_FromSub sit alongside R_Start, and R_StartType selects among the modes
        ''' listed on that line.
        ''' </summary>
        Dim Rs_FromBot As Double
        Dim Rs_FromSub As Double
        Dim R_Start As Double
        Dim R_FinType As Integer '= 0, USER SPECIFIED, FROM STRUCTURAL POINT, FROM ELEVATION
        ''' <summary>
        ''' Rf_StrP and Rf_EL sit alongside R_Fin, and R_FinType selects among the modes listed on
        ''' that line.
        ''' </summary>
        Dim Rf_StrP As Double
        Dim Rf_EL As Double

        Dim R_Fin As Double
        Dim nR As Integer
        'Coordinates for two points on radius
        Dim UseRadiiPoints As Boolean
        Dim RPstart As Dpoint
        Dim RPfinish As Dpoint
        'Include methods:
        Dim IncludeAct As Boolean
        Dim IncludePas As Boolean
        Dim A_act As Double
        Dim A_pas As Double

        'ADDED
        Dim Sweep_Act As Double
        Dim Sweep_Pas As Double
        Dim Sweep_ActUse As Boolean
        Dim Sweep_PasUse As Boolean

        Dim Sweep_ActN As Integer
        Dim Sweep_PasN As Integer
        'END ADD
        Dim VER_Type As Integer
        Dim VER_Ndiv As Integer
        Dim SUP_Type As Integer 'Support generation
        Dim UseWallShear As Boolean
        Dim UseWallVult As Boolean
        Dim DX As Double
        Dim nMIN As Double 'Min width of slice
        'Coordinates for 3D correction
        Dim L3D_Type As Integer
        Dim L3D_Ymin As Double
        Dim L3D_Yplus As Double
        Dim UseSingleCenter As Boolean
        Dim UseSingleRadius As Boolean
        Dim rSingle As Double
        Dim Option_IncreaseBaseShearDueToTiebacks As Boolean

        'Options for mobilized shear (mEXP/FOS)]
        Dim MP_mEXP As Double
        Dim MP_vEXP As Double
        'CHANGE 05.0.2022 ADDED Initial assumption for barrier
        Dim MP_FSinitial As Double
        'CHANGE 03.02.2022 ADDED Laambda zero
        Dim MP_LamdaZero As Double
        'CHANGE END ADDED
        Dim DetectPath As DetectionPath
        Dim DetectPathR As DetectionPath

        Dim UseTensionCrack As Boolean
        Dim Crack_FillWithWater As Boolean
        Dim Crack_Depth As Double
        Dim Crack_Auto As Boolean
        Dim UseBlockAnalysis As Boolean
        Dim BL_PT1, BL_PT2 As Dpoint
        Dim BL_Ndiv As Integer

        'Custom soil code cases.

        ''' <summary>
        ''' Use a custom soil code case
        ''' </summary>
        ''' <remarks></remarks>
        Dim UseCustomSoilCode As Boolean

        ''' <summary>
        ''' Soil code index
        ''' </summary>
        ''' <remarks></remarks>
        Dim SoilCode_Index As Integer
        ''' <summary>
        '''  Selected soil code case.
        ''' </summary>
        ''' <remarks>0 = None,
        ''' 1 = default case, 
        ''' 2 = First custom case which is imported from soil code
        ''' 1+i = i'th custom case which is imported from soil code</remarks>
        Dim SoilCode_Case As Integer

        ''' <summary>
        ''' Utilize Qu test to determine the nail resistance from skin stresses
        ''' </summary>
        ''' <remarks></remarks>
        Dim SoilNails_UseQskinTests As Boolean
        Dim SoilNails_CalculateMobilizationFromIteration As Boolean 'experimental
        Dim SoilNails_MobilizationInteractionFactor As Double 'experimental
        Dim SoilsNails_MinMobilizationFactor As Double 'experimental


    End Structure

#End Region

End Module
