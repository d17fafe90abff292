Imports NORNETO.Mod_Dialogs
Imports NORNETO.Control_Globals.Mod_Globals
Imports NORNETO.Mod_WellKnownColors
Imports System.Reflection
Partial Module ModMain

#Region " LATERAL PRESSURE DRIVERS "

    ''' <summary>
    ''' Computes active horizontal pressure for every active spring on the chosen side and
    ''' overwrites its Sa and R with it. Side values other than -1 or 1 leave the wall unchanged.
    ''' ALPHArad is the ground surface angle and EQ_No picks the Ka formula; only 0 (Coulomb) sets
    ''' Ka.
    ''' </summary>
    Sub Drive_Ka_Alpha_DFR(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef DR_Side As Integer, ByRef ALPHArad As Double, ByRef EQ_No As Integer, ByVal SetBtoVertical As Boolean, ByVal GetToHorizontal As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String)

        Dim j As Integer, K As Integer, ii As Integer, BETArad As Double, DFRrad As Double, SAi As Double, RHor As Double, KahWall As Double, h As Double, BdistFact As Double, ph As Double
        ' LastIndexC starts at -1 so the first active spring always writes its trace, as long as
        ' no SoilIndex is -1; afterwards the trace repeats only when the soil index changes.
        Dim oNi As Integer = MyW.BL.GetUpperBound(0), LastIndexC As Integer = -1, Rmin As Double

        If DR_Side = -1 Then

            For j = 0 To MyW.Nd

                ' BL can have fewer entries than there are nodes; nodes past its end reuse its
                ' last angle.
                BETArad = MyW.BL(Math.Min(j, oNi))
                BdistFact = 1
                ' SetBtoVertical overrides the stored wall angle with 90 degrees for this node.
                If SetBtoVertical = True Then BETArad = Math.PI / 2
                If GetToHorizontal = True Then BdistFact = Math.Sin(BETArad)

                ' Inactive springs keep whatever R and Sa they already had.
                If MyW.SpLI(j).IsActive(MyN) Then

                    ph = MyW.SpLI(j).Fr(MyN)
                    RHor = MyW.SpLI(j).R(MyN)
                    SAi = MyW.SpLI(j).Sa(MyN)

                    ' Wall friction is used only when the stage enables it, otherwise it is zero.
                    ' Type 1 takes DFRP as a percentage of the soil friction angle, both in
                    ' radians: DFRP = 67 and ph = 0.5236 (30 deg) give 0.3508 rad, about 20.1 deg.
                    If MyST.UseWallFRA Then
                        Select Case MyW.DFrictionType
                            Case 0 ' Zero
                                DFRrad = 0
                            Case 1 ' B * Fr
                                DFRrad = (MyW.DFRP * ph) / 100.0!
                            Case 2 'Given angle
                                DFRrad = MyW.DFR * Math.PI / 180
                        End Select
                        BdistFact = Math.Sin(BETArad - DFRrad)
                    Else
                        DFRrad = 0
                    End If

                    ' When EQ_No is not 0, KahWall keeps the value from the previous spring or
                    ' node.
                    Select Case EQ_No
                        Case 0 ' Coulomb og Rankine
                            KahWall = Coulomb_Ka(MyW.SpLI(j).Fr(MyN), BETArad, ALPHArad, DFRrad, True, GetToHorizontal)
                            ' The trace check comes before LastIndexC is updated further down, so
                            ' all trace lines for one spring see the same previous index.
                            If LastIndexC <> MyW.SpLI(j).SoilIndex Then
                                tempECHO = tempECHO & MySpaceS & "* COULOMB KaHorizontal(FR= " & Math.Round(MyW.SpLI(j).Fr(MyN) * 180 / Math.PI, 2) & "deg, Surface= " & Math.Round(ALPHArad * 180 / Math.PI, 2) & "deg, dWall= " & Math.Round(DFRrad * 180 / Math.PI, 2) & ", Bwall= " & Math.Round(BETArad * 180 / Math.PI, 2) & "deg)" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                            End If
                        Case 1
                    End Select

                    SAi = 1
                    ' A purely cohesive soil under a sloping surface replaces the Coulomb Ka with
                    ' a triangle area ratio at 45 degrees and the surface angle.
                    If MyW.SpLI(j).Fr(MyN) = 0 And Not ALPHArad = 0 Then
                        SAi = Mod_Math.TriangleAreaRatioWithBhorizontal(Math.PI / 4, ALPHArad)
                        KahWall = SAi
                        If LastIndexC <> MyW.SpLI(j).SoilIndex Then
                            tempECHO = tempECHO & MySpaceS & "* Soil has only cohesion but surface angle is greater than zero. Ka set to triangle area ratio." & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                        End If
                    End If

                    ' Active pressure is Ka x sv' - 2 x c x sqrt(Ka), floored at zero: sv' = 100,
                    ' Ka = 0.333, c = 10 gives 33.3 - 11.55 = 21.75; with c = 30 the result is
                    ' negative, so 0.
                    RHor = Math.Max(MyW.SvL(j, MyN) * KahWall - 2 * MyW.SpLI(j).c(MyN) * Math.Sqrt(KahWall), 0)
                    If LastIndexC <> MyW.SpLI(j).SoilIndex Or j = MyW.Nd Then
                        tempECHO = tempECHO & MySpaceS & "* Active pressures at EL= " & Math.Round(MyW.EL(j), 3) & GeneralInfo.UnitL & ", sh'active= Kah x sv' - 2 x c x Ka^0.5 >=0 " & vbCrLf
                        tempECHO = tempECHO & MySpaceS & "*           sh'active= " & Math.Round(MyW.SvL(j, MyN), 3) & GeneralInfo.UnitS & " x " & Math.Round(KahWall, 3) & " - 2 x " & Math.Round(MyW.SpLI(j).c(MyN), 3) & GeneralInfo.UnitS & " x (" & Math.Round(KahWall, 3) & ")^0.5 = " & Math.Round(RHor, 3) & GeneralInfo.UnitS & vbCrLf
                        ' Updated only after every trace check for this spring. The J spring at
                        ' the same node with the same soil therefore stays silent.
                        LastIndexC = MyW.SpLI(j).SoilIndex
                    End If
                    ' The result replaces both the stored Sa and R. The values read into RHor and
                    ' SAi at the start of this block are discarded.
                    MyW.SpLI(j).Sa(MyN) = RHor
                    MyW.SpLI(j).R(MyN) = RHor

                End If

                ' The J end of the same node reuses this node's wall angle and repeats the I-end
                ' steps with SpLJ values.
                If MyW.SpLJ(j).IsActive(MyN) Then

                    ph = MyW.SpLJ(j).Fr(MyN)
                    RHor = MyW.SpLJ(j).R(MyN)
                    SAi = MyW.SpLJ(j).Sa(MyN)
                    If MyST.UseWallFRA Then
                        Select Case MyW.DFrictionType
                            Case 0 ' Zero
                                DFRrad = 0
                            Case 1 ' B * Fr
                                DFRrad = (MyW.DFRP * ph) / 100.0!
                            Case 2 'Given angle
                                DFRrad = MyW.DFR * Math.PI / 180
                        End Select
                    Else
                        DFRrad = 0
                    End If

                    Select Case EQ_No
                        Case 0 ' Coulomb og Rankine
                            KahWall = Coulomb_Ka(MyW.SpLJ(j).Fr(MyN), BETArad, ALPHArad, DFRrad, True, GetToHorizontal)
                            If LastIndexC <> MyW.SpLJ(j).SoilIndex Then
                                tempECHO = tempECHO & MySpaceS & "* COULOMB KaHorizontal(FR= " & Math.Round(MyW.SpLJ(j).Fr(MyN) * 180 / Math.PI, 2) & "deg, Surface= " & Math.Round(ALPHArad * 180 / Math.PI, 2) & "deg, dWall= " & Math.Round(DFRrad * 180 / Math.PI, 2) & ", Bwall= " & Math.Round(BETArad * 180 / Math.PI, 2) & "deg)" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                            End If

                        Case 1
                    End Select

                    If MyW.SpLJ(j).Fr(MyN) = 0 And Not ALPHArad = 0 Then
                        SAi = Mod_Math.TriangleAreaRatioWithBhorizontal(Math.PI / 4, ALPHArad)
                        KahWall = SAi
                        If LastIndexC <> MyW.SpLJ(j).SoilIndex Then
                            tempECHO = tempECHO & MySpaceS & "* Soil has only cohesion but surface angle is greater than zero. Ka set to triangle area ratio." & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                        End If
                    End If

                    RHor = Math.Max(MyW.SvL(j, MyN) * KahWall - 2 * MyW.SpLJ(j).c(MyN) * Math.Sqrt(KahWall), 0)
                    If LastIndexC <> MyW.SpLJ(j).SoilIndex Then
                        tempECHO = tempECHO & MySpaceS & "* Active pressures at EL= " & Math.Round(MyW.EL(j), 3) & GeneralInfo.UnitL & ", sh'active= Kah x sv' - 2 x c x Ka^0.5 >=0 " & vbCrLf
                        tempECHO = tempECHO & MySpaceS & "*           sh'active= " & Math.Round(MyW.SvL(j, MyN), 3) & GeneralInfo.UnitS & " x " & Math.Round(KahWall, 3) & " - 2 x " & Math.Round(MyW.SpLJ(j).c(MyN), 3) & GeneralInfo.UnitS & " x (" & Math.Round(KahWall, 3) & ")^0.5 = " & Math.Round(RHor, 3) & GeneralInfo.UnitS & vbCrLf
                        LastIndexC = MyW.SpLJ(j).SoilIndex
                    End If
                    MyW.SpLJ(j).Sa(MyN) = RHor
                    MyW.SpLJ(j).R(MyN) = RHor

                End If

            Next

            ' The J end of the bottom node never carries pressure; Drive_Custom applies the same
            ' rule.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0

        End If

        ' Right side mirrors the left block with BR, SvR, SpRI and SpRJ.
        If DR_Side = 1 Then

            For j = 0 To MyW.Nd

                ' BR is clamped by its own upper bound, so the right wall can hold a different
                ' number of angles than the left.
                BETArad = MyW.BR(Math.Min(j, MyW.BR.GetUpperBound(0)))
                BdistFact = 1
                If SetBtoVertical = True Then BETArad = Math.PI / 2
                If GetToHorizontal = True Then BdistFact = Math.Sin(BETArad)
                If MyW.SpRI(j).IsActive(MyN) Then

                    ph = MyW.SpRI(j).Fr(MyN)
                    RHor = MyW.SpRI(j).R(MyN)
                    SAi = MyW.SpRI(j).Sa(MyN)
                    If MyST.UseWallFRA Then
                        Select Case MyW.DFrictionType
                            Case 0 ' Zero
                                DFRrad = 0
                            Case 1 ' B * Fr
                                DFRrad = (MyW.DFRP * ph) / 100.0!
                            Case 2 'Given angle
                                DFRrad = MyW.DFR * Math.PI / 180
                        End Select
                        BdistFact = Math.Sin(BETArad - DFRrad)
                    Else
                        DFRrad = 0
                    End If

                    Select Case EQ_No
                        Case 0 ' Coulomb og Rankine
                            KahWall = Coulomb_Ka(MyW.SpRI(j).Fr(MyN), BETArad, ALPHArad, DFRrad, True, GetToHorizontal)
                            KahWall = Coulomb_Ka(MyW.SpRI(j).Fr(MyN), BETArad, ALPHArad, DFRrad, True, GetToHorizontal)
                            If LastIndexC <> MyW.SpRI(j).SoilIndex Then
                                tempECHO = tempECHO & MySpaceS & "* COULOMB KaHorizontal(FR= " & Math.Round(MyW.SpRI(j).Fr(MyN) * 180 / Math.PI, 2) & "deg, Surface= " & Math.Round(ALPHArad * 180 / Math.PI, 2) & "deg, dWall= " & Math.Round(DFRrad * 180 / Math.PI, 2) & ", Bwall= " & Math.Round(BETArad * 180 / Math.PI, 2) & "deg)" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                            End If
                        Case 1
                    End Select

                    If MyW.SpRI(j).Fr(MyN) = 0 And Not ALPHArad = 0 Then
                        SAi = Mod_Math.TriangleAreaRatioWithBhorizontal(Math.PI / 4, ALPHArad)
                        KahWall = SAi
                        If LastIndexC <> MyW.SpRI(j).SoilIndex Then
                            tempECHO = tempECHO & MySpaceS & "* Soil has only cohesion but surface angle is greater than zero. Ka set to triangle area ratio." & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                        End If
                    End If

                    ' Same floored formula as the left side, using the right-side vertical stress
                    ' SvR.
                    RHor = Math.Max(MyW.SvR(j, MyN) * KahWall - 2 * MyW.SpRI(j).c(MyN) * Math.Sqrt(KahWall), 0)
                    If LastIndexC <> MyW.SpRI(j).SoilIndex Then
                        tempECHO = tempECHO & MySpaceS & "* Active pressures at EL= " & Math.Round(MyW.EL(j), 3) & GeneralInfo.UnitL & ", sh'active= Kah x sv' - 2 x c x Ka^0.5 >=0 " & vbCrLf
                        tempECHO = tempECHO & MySpaceS & "*           sh'active= " & Math.Round(MyW.SvR(j, MyN), 3) & GeneralInfo.UnitS & " x " & Math.Round(KahWall, 3) & " - 2 x " & Math.Round(MyW.SpRI(j).c(MyN), 3) & GeneralInfo.UnitS & " x (" & Math.Round(KahWall, 3) & ")^0.5 = " & Math.Round(RHor, 3) & GeneralInfo.UnitS & vbCrLf
                        LastIndexC = MyW.SpRI(j).SoilIndex
                    End If
                    MyW.SpRI(j).Sa(MyN) = RHor
                    MyW.SpRI(j).R(MyN) = RHor

                End If

                If MyW.SpRJ(j).IsActive(MyN) Then

                    ph = MyW.SpRJ(j).Fr(MyN)
                    RHor = MyW.SpRJ(j).R(MyN)
                    SAi = MyW.SpRJ(j).Sa(MyN)
                    If MyST.UseWallFRA Then
                        Select Case MyW.DFrictionType
                            Case 0 ' Zero
                                DFRrad = 0
                            Case 1 ' B * Fr
                                DFRrad = (MyW.DFRP * ph) / 100.0!
                            Case 2 'Given angle
                                DFRrad = MyW.DFR * Math.PI / 180
                        End Select
                        BdistFact = Math.Sin(BETArad - DFRrad)
                    Else
                        DFRrad = 0
                    End If

                    Select Case EQ_No
                        Case 0 ' Coulomb og Rankine
                            KahWall = Coulomb_Ka(MyW.SpRJ(j).Fr(MyN), BETArad, ALPHArad, DFRrad, True, GetToHorizontal)
                            If LastIndexC <> MyW.SpRJ(j).SoilIndex Then
                                tempECHO = tempECHO & MySpaceS & "* COULOMB KaHorizontal(FR= " & Math.Round(MyW.SpRJ(j).Fr(MyN) * 180 / Math.PI, 2) & "deg, Surface= " & Math.Round(ALPHArad * 180 / Math.PI, 2) & "deg, dWall= " & Math.Round(DFRrad * 180 / Math.PI, 2) & ", Bwall= " & Math.Round(BETArad * 180 / Math.PI, 2) & "deg)" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                            End If

                        Case 1
                    End Select

                    If MyW.SpRJ(j).Fr(MyN) = 0 And Not ALPHArad = 0 Then
                        SAi = Mod_Math.TriangleAreaRatioWithBhorizontal(Math.PI / 4, ALPHArad)
                        KahWall = SAi
                        If LastIndexC <> MyW.SpRJ(j).SoilIndex Then
                            tempECHO = tempECHO & MySpaceS & "* Soil has only cohesion but surface angle is greater than zero. Ka set to triangle area ratio." & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "*         KaHorizontal = " & Math.Round(KahWall, 3) & vbCrLf
                        End If
                    End If

                    RHor = Math.Max(MyW.SvR(j, MyN) * KahWall - 2 * MyW.SpRJ(j).c(MyN) * Math.Sqrt(KahWall), 0)
                    If LastIndexC <> MyW.SpRJ(j).SoilIndex Then
                        tempECHO = tempECHO & MySpaceS & "* Active pressures at EL= " & Math.Round(MyW.EL(j), 3) & GeneralInfo.UnitL & ", sh'active= Kah x sv' - 2 x c x Ka^0.5 >=0 " & vbCrLf
                        tempECHO = tempECHO & MySpaceS & "*           sh'active= " & Math.Round(MyW.SvR(j, MyN), 3) & GeneralInfo.UnitS & " x " & Math.Round(KahWall, 3) & " - 2 x " & Math.Round(MyW.SpRJ(j).c(MyN), 3) & GeneralInfo.UnitS & " x (" & Math.Round(KahWall, 3) & ")^0.5 = " & Math.Round(RHor, 3) & GeneralInfo.UnitS & vbCrLf
                        LastIndexC = MyW.SpRJ(j).SoilIndex
                    End If
                    MyW.SpRJ(j).Sa(MyN) = RHor
                    MyW.SpRJ(j).R(MyN) = RHor

                End If

            Next

            ' As on the left, the bottom J end is forced to zero after the loop.
            MyW.SpRJ(MyW.Nd).R(MyN) = 0

        End If


    End Sub

    ''' <summary>
    ''' Clears driving pressure from the excavation node iExc(MyN) down to the last node on one
    ''' side. Any side other than -1 is treated as the right side.
    ''' </summary>
    Sub Drive_Zero_BelowSubgrade(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall)

        Dim i As Integer, R As Double

        If DR_Side = -1 Then

            ' The I-end pressure at the excavation node itself is saved so it can be restored
            ' after the clearing loop.
            R = MyW.SpLI(MyW.iExc(MyN)).R(MyN)
            For i = MyW.iExc(MyN) To MyW.Nd
                MyW.SpLI(i).R(MyN) = 0
                MyW.SpLJ(i).R(MyN) = 0
            Next
            ' Restoring after the loop keeps the pressure acting exactly at the excavation node.
            MyW.SpLI(MyW.iExc(MyN)).R(MyN) = R
            MyW.SpLJ(MyW.Nd).R(MyN) = 0
        Else

            R = MyW.SpRI(MyW.iExc(MyN)).R(MyN)
            For i = MyW.iExc(MyN) To MyW.Nd
                MyW.SpRI(i).R(MyN) = 0
                MyW.SpRJ(i).R(MyN) = 0
            Next
            MyW.SpRI(MyW.iExc(MyN)).R(MyN) = R
            MyW.SpRJ(MyW.Nd).R(MyN) = 0
        End If

    End Sub

    Sub Drive_Custom(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef MyW As Wall, ByRef ST As Stage)

        Dim k As Integer, Dn As Integer = MyW.Nd, j As Integer, P As Double
        ' PFirst holds the I-end value and PSecond the J-end value for each node, indexed 0 to Nd.
        Dim PFirst(Dn) As Double, PSecond(Dn) As Double, P_Up As Double, N_Bounds As Integer

        Dim Diffx As Double, DIFFy As Double, Dvalue As Double, PD As Double, h As Double

        ' N_Bounds is the last table index, so a table with one point gives 0 and a table with
        ' several points gives more than 0.
        N_Bounds = ST.DR_PRESS.Y.GetUpperBound(0)

        If N_Bounds > 0 Then
            For j = 0 To N_Bounds - 1

                ' Only downward pairs (next point lower) interpolate; pairs that rise are skipped.
                If ST.DR_PRESS.Y(j + 1) < ST.DR_PRESS.Y(j) Then

                    Try

                        ' Slope of pressure against elevation: Y = 10 to 0 with P = 0 to 50 gives
                        ' (50 - 0) / (0 - 10) = -5.
                        P = (ST.DR_PRESS.P(j + 1) - ST.DR_PRESS.P(j)) / (ST.DR_PRESS.Y(j + 1) - ST.DR_PRESS.Y(j))

                    Catch ex As Exception


                    End Try

                    For k = 0 To Dn

                        ' Nodes inside the segment, ends included, get the same interpolated value
                        ' at both ends. With the slope above, a node at EL = 4 gets 0 + (-5) x (4
                        ' - 10) = 30. A shared end point is written twice, and the later segment's
                        ' value is kept.
                        If MyW.EL(k) <= ST.DR_PRESS.Y(j) And MyW.EL(k) >= ST.DR_PRESS.Y(j + 1) Then

                            PD = ST.DR_PRESS.P(j) + P * (MyW.EL(k) - ST.DR_PRESS.Y(j))
                            PFirst(k) = PD
                            PSecond(k) = PD

                        End If

                        ' Node elevations are assumed to fall with k, so once a node lies below
                        ' the segment no later node can be inside it.
                        If MyW.EL(k) < ST.DR_PRESS.Y(j + 1) Then

                            Exit For

                        End If

                    Next


                ElseIf ST.DR_PRESS.Y(j) = ST.DR_PRESS.Y(j + 1) Then

                    For k = 0 To MyW.Nd - 1

                        If ST.DR_PRESS.Y(j) <= MyW.EL(k) And ST.DR_PRESS.Y(j) > MyW.EL(k + 1) Then

                            PFirst(k) = ST.DR_PRESS.P(j)
                            PSecond(k) = ST.DR_PRESS.P(j + 1)

                        End If

                    Next

                End If

            Next

        ElseIf N_Bounds = 0 Then

            ' With a single point, every node strictly below its elevation gets that constant
            ' pressure. Nodes above it stay at zero.
            P_Up = ST.DR_PRESS.P(0)

            For k = 0 To Dn

                If MyW.EL(k) < ST.DR_PRESS.Y(0) Then

                    PFirst(k) = P_Up
                    PSecond(k) = P_Up

                End If

                If MyW.EL(k) = ST.DR_PRESS.Y(0) Then

                    PFirst(k) = 0
                    PSecond(k) = P_Up

                End If

            Next

        End If

        ' Matches the active-pressure driver: the J end of the bottom node carries no pressure.
        PSecond(MyW.Nd) = 0

        ' Side values other than -1 or 1 leave the springs unchanged.
        If DR_Side = -1 Then

            For k = 0 To MyW.Nd
                MyW.SpLI(k).R(MyN) = PFirst(k)
                MyW.SpLJ(k).R(MyN) = PSecond(k)
            Next

        ElseIf DR_Side = 1 Then

            For k = 0 To MyW.Nd
                MyW.SpRI(k).R(MyN) = PFirst(k)
                MyW.SpRJ(k).R(MyN) = PSecond(k)
            Next

        End If

    End Sub

#End Region


End Module
