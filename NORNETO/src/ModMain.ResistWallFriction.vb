' Re-evaluates the passive resistance of the wall springs on one side at one stage so that it
' accounts for wall friction. For every active spring with a positive friction angle, it computes
' a passive coefficient without wall friction (Kpr) and one with wall friction (Kpd), then
' multiplies the spring's R and Sp by Kpd/Kpr. Which formula is used depends on the stage's
' Resist_* flags, and the seismic accelerations are used only by the Lancellotta branch. The soil
' and the coefficients are appended to the ByRef echo text, once each time the soil changes. A
' second routine rebuilds R from Sp divided by a factor on the same springs.
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.MOD_WaterTable

Partial Module ModMain

    ''' <summary>
    ''' RS_Side selects the side: -1 works on the left springs (SpLI/SpLJ) and 1 on the right
    ''' springs (SpRI/SpRJ); any other value changes nothing. MyN indexes the stage slot of each
    ''' spring's Fr, R, Sp and IsActive. MyW is passed ByRef, so the scaled values reach the caller
    ''' even if Wall is a value type. tempECHO is only ever appended to, never cleared.
    ''' </summary>
    Public Sub Resist_ReCALC_WallFriction(ByVal MyN As Integer, ByVal RS_Side As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySpaceS As String, _
                                          ByRef tempECHO As String, ByRef tempUserCode As General_SoilCode)
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim M As Boolean
        Dim R As Double
        Dim Kpr As Double
        Dim Kpd As Double
        Dim FR As Double
        Dim PR As Double
        Dim DFR As Double
        Dim Xsi As Double
        Dim Xsj As Double

        Dim temp As Boolean

        ' The Double locals start at 0, so when the stage is not seismic the Lancellotta call
        ' receives zero accelerations.
        Dim xa As Double
        Dim ya As Double

        Dim tempI As Integer

        Dim ri As Double
        Dim rj As Double

        If MyST.EQ_Use Then
            ' The horizontal acceleration is kept only when its sign matches the side. For
            ' example, EQ_ax = 0.2 gives 0 on the left (0.2 × -1, clamped by Max) and 0.2 on the
            ' right. The vertical one is kept whatever its sign.
            xa = Math.Max(MyST.EQ_ax * RS_Side, 0.0) : ya = MyST.EQ_ay
            ' Both accelerations are then scaled by F_EQ of the first entry of the user code's S
            ' list.
            xa = xa * tempUserCode.S(0).F_EQ : ya = ya * tempUserCode.S(0).F_EQ
        End If

        '*****************************************************************
        'pressioni passive lato sinistro
        '*****************************************************************

        tempI = -1
        ' tempI is -1 before each side block, so the first spring that gets processed on the side
        ' always writes its soil header.
        If RS_Side = -1 Then
            For I = 0 To MyW.Nd
                '---------------------------------------------------------------
                'quota superiore del segmento"I"
                '---------------------------------------------------------------
                If MyW.SpLI(I).IsActive(MyN) Then
                    If MyW.SpLI(I).IsClay Then
                        I = I
                    End If
                    ' A spring whose friction angle is zero or negative keeps its R and Sp
                    ' unchanged and writes nothing to the echo.
                    If MyW.SpLI(I).Fr(MyN) > 0# Then
                        '---------------------------------------------------------------
                        'PR= valore iniziale della pressione passiva
                        '---------------------------------------------------------------
                        FR = MyW.SpLI(I).Fr(MyN) : R = MyW.SpLI(I).R(MyN) : PR = MyW.SpLI(I).Sp(MyN)

                        ' DFrictionType does not change inside the loop, so with type 0 DFR stays
                        ' at its initial 0 for the whole call. In that case Kpd equals Kpr for
                        ' every method and the springs are not changed.
                        Select Case MyW.DFrictionType
                            Case 0

                            Case 1
                                ' The wall friction is a percentage of the soil angle. For
                                ' example, FR = 30° (0.5236 rad) with DFRP = 50 gives DFR = 0.2618
                                ' rad (15°).
                                DFR = MyW.DFRP * (FR) / 100.0#
                            Case 2
                                ' The wall friction is given directly in degrees and converted to
                                ' radians here. FR is already in radians, as the echo lines
                                ' convert it back with 180/π.
                                DFR = MyW.DFR * Math.PI / 180.0#
                        End Select

                        ' The header is written only when the soil index differs from the last one
                        ' echoed, so a run of springs in the same soil, upper and lower ends
                        ' alike, produces one block.
                        If MyW.SpLI(I).SoilIndex <> tempI Then
                            tempECHO = tempECHO & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "Soil type on left side for passive Soil: " & Soils(MyW.SpLI(I).SoilIndex).Name & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: FR = " & CStr(Math.Round(FR * 180.0# / Math.PI, 2)) & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: DFR = " & CStr(Math.Round(DFR * 180.0# / Math.PI, 2)) & vbCrLf
                        End If

                        ' Lancellotta takes priority over Caquot. In each branch both coefficients
                        ' come from the same method, so the ratio isolates the effect of wall
                        ' friction alone.
                        If MyST.Resist_UseLancellotta Then
                            ' The reference coefficient passes zero wall friction and zero
                            ' accelerations. The friction-dependent one passes DFR and the clamped
                            ' seismic xa, ya.
                            Kpr = Lancellota_Kp(FR, 0.0#, 0.0#, True, True, 0.0#, 0.0#)
                            Kpd = Lancellota_Kp(FR, 0.0#, DFR, True, True, xa, ya)
                            If MyW.SpLI(I).SoilIndex <> tempI Then
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota Method" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                            End If
                        Else
                            If MyST.Resist_UseCaquot Then
                                If MyST.Resist_CaquotEquation Then
                                    ' The Caquot-Kerisel equation takes FR first and DFR second.
                                    ' Kpr passes zero wall friction.
                                    Kpr = Kp_CaquotKerisel(FR, 0.0#, 0.0#, True, True)
                                    Kpd = Kp_CaquotKerisel(FR, DFR, 0.0#, True, True)
                                    If MyW.SpLI(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot Kerisel Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting  Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel equation resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                Else
                                    ' The table lookup takes its arguments in a different order
                                    ' from the equation: DFR second and FR third.
                                    Kpr = Kp_ButteeTable(0.0#, 0.0#, FR, True, True)
                                    Kpd = Kp_ButteeTable(0.0#, DFR, FR, True, True)
                                    If MyW.SpLI(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Buttee Table Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel table interpolate resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                End If
                            Else
                                ' The closed-form Rankine passive coefficient. For example, FR =
                                ' 30° gives (1 + 0.5) / (1 - 0.5) = 3.
                                Kpr = (1.0# + Math.Sin(FR)) / (1.0# - Math.Sin(FR))
                                ' The Coulomb passive coefficient, multiplied at the end by
                                ' cos(DFR). With DFR = 0 it reduces exactly to Kpr, giving a ratio
                                ' of 1. With FR = 30° and DFR = 15° the root term is
                                ' √(0.7071·0.5/0.9659) ≈ 0.605, Kpd ≈ 0.75/(0.9659·0.395²)·0.9659
                                ' ≈ 4.807, and the ratio is ≈ 1.60.
                                Kpd = Math.Cos(FR) * Math.Cos(FR) / (Math.Cos(DFR) * (1.0# - Math.Sqrt((Math.Sin(DFR + FR) * Math.Sin(FR)) / Math.Cos(DFR))) ^ 2.0#) * Math.Cos(DFR)
                                If MyW.SpLI(I).SoilIndex <> tempI Then
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting passive method" & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                End If
                            End If
                        End If

                        ' R and Sp are both multiplied by the same ratio, so R/Sp is kept. The
                        ' spring values are overwritten in place, so calling this twice for the
                        ' same stage applies the ratio twice.
                        MyW.SpLI(I).R(MyN) = R * Kpd / Kpr : MyW.SpLI(I).Sp(MyN) = PR * Kpd / Kpr

                        ' The index is updated after the echo so that the next spring compares
                        ' against this soil.
                        If MyW.SpLI(I).SoilIndex <> tempI Then
                            tempI = MyW.SpLI(I).SoilIndex
                        End If
                    End If
                End If
                '---------------------------------------------------------------
                'quota inferiore del segmento"J"
                '---------------------------------------------------------------
                If MyW.SpLJ(I).IsActive(MyN) Then
                    If MyW.SpLJ(I).Fr(MyN) > 0# Then
                        '---------------------------------------------------------------
                        'PR= valore iniziale della pressione passiva
                        '---------------------------------------------------------------
                        FR = MyW.SpLJ(I).Fr(MyN) : R = MyW.SpLJ(I).R(MyN) : PR = MyW.SpLJ(I).Sp(MyN)

                        Select Case MyW.DFrictionType
                            Case 0

                            Case 1
                                DFR = MyW.DFRP * (FR) / 100.0#
                            Case 2
                                DFR = MyW.DFR * Math.PI / 180.0#
                        End Select

                        ' The header uses the soil of the lower-end spring.
                        If MyW.SpLJ(I).SoilIndex <> tempI Then
                            tempECHO = tempECHO & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "Soil type on left side for passive Soil: " & Soils(MyW.SpLJ(I).SoilIndex).Name & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: FR = " & CStr(Math.Round(FR * 180.0# / Math.PI, 2)) & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: DFR = " & CStr(Math.Round(DFR * 180.0# / Math.PI, 2)) & vbCrLf
                        End If

                        If MyST.Resist_UseLancellotta Then
                            Kpr = Lancellota_Kp(FR, 0.0#, 0.0#, True, True, 0.0#, 0.0#)
                            ' As for the upper end, only the friction-dependent coefficient
                            ' receives the seismic accelerations.
                            Kpd = Lancellota_Kp(FR, 0.0#, DFR, True, True, xa, ya)
                            If MyW.SpLJ(I).SoilIndex <> tempI Then
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota Method" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                            End If
                        Else
                            If MyST.Resist_UseCaquot Then
                                If MyST.Resist_CaquotEquation Then
                                    Kpr = Kp_CaquotKerisel(FR, 0.0#, 0.0#, True, True)
                                    ' Same Caquot-Kerisel pair as for the upper end, here with the
                                    ' lower spring's angles.
                                    Kpd = Kp_CaquotKerisel(FR, DFR, 0.0#, True, True)
                                    If MyW.SpLJ(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot Kerisel Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting  Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel equation resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                Else
                                    Kpr = Kp_ButteeTable(0.0#, 0.0#, FR, True, True)
                                    ' Same table argument order as above: DFR second, FR third.
                                    Kpd = Kp_ButteeTable(0.0#, DFR, FR, True, True)
                                    If MyW.SpLJ(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Buttee Table Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel table interpolate resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                End If
                            Else
                                Kpr = (1.0# + Math.Sin(FR)) / (1.0# - Math.Sin(FR))
                                ' Same Coulomb expression as for the upper end. A Kpd/Kpr ratio of
                                ' 1 means zero wall friction.
                                Kpd = Math.Cos(FR) * Math.Cos(FR) / (Math.Cos(DFR) * (1.0# - Math.Sqrt((Math.Sin(DFR + FR) * Math.Sin(FR)) / Math.Cos(DFR))) ^ 2.0#) * Math.Cos(DFR)
                                If MyW.SpLJ(I).SoilIndex <> tempI Then
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting passive method" & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                End If
                            End If
                        End If

                        ' The lower-end spring is scaled by its own ratio, which can differ from
                        ' the upper end's ratio when the soils differ.
                        MyW.SpLJ(I).R(MyN) = R * Kpd / Kpr : MyW.SpLJ(I).Sp(MyN) = PR * Kpd / Kpr

                        If MyW.SpLJ(I).SoilIndex <> tempI Then
                            tempI = MyW.SpLJ(I).SoilIndex
                        End If

                    End If
                End If
            Next I
            ' After the loop, R of the lower end of the last segment is forced to 0 at this stage,
            ' whatever the loop assigned. Its Sp keeps the scaled value.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0.0#
        End If

        '*****************************************************************
        'pressioni passive lato destro
        '*****************************************************************

        tempI = -1
        ' The right-side block mirrors the left one on SpRI/SpRJ, and starts again with a fresh
        ' tempI of -1.
        If RS_Side = 1 Then
            For I = 0 To MyW.Nd
                '---------------------------------------------------------------
                'quota superiore del segmento"I"
                '---------------------------------------------------------------
                If MyW.SpRI(I).IsActive(MyN) Then
                    ' Right-side upper springs with no positive friction angle are skipped, as on
                    ' the left.
                    If MyW.SpRI(I).Fr(MyN) > 0# Then
                        '---------------------------------------------------------------
                        'PR= valore iniziale della pressione passiva
                        '---------------------------------------------------------------
                        FR = MyW.SpRI(I).Fr(MyN) : R = MyW.SpRI(I).R(MyN) : PR = MyW.SpRI(I).Sp(MyN)

                        Select Case MyW.DFrictionType
                            Case 0

                            Case 1
                                ' Same percentage rule as on the left. For example, DFRP = 100
                                ' makes the wall friction equal to the soil angle.
                                DFR = MyW.DFRP * (FR) / 100.0#
                            Case 2
                                DFR = MyW.DFR * Math.PI / 180.0#
                        End Select

                        If MyW.SpRI(I).SoilIndex <> tempI Then
                            tempECHO = tempECHO & vbCrLf
                            ' The header text names the right side. Otherwise it matches the left
                            ' block.
                            tempECHO = tempECHO & MySpaceS & "Soil type on right side for passive Soil: " & Soils(MyW.SpRI(I).SoilIndex).Name & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: FR = " & CStr(Math.Round(FR * 180.0# / Math.PI, 2)) & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: DFR = " & CStr(Math.Round(DFR * 180.0# / Math.PI, 2)) & vbCrLf
                        End If

                        If MyST.Resist_UseLancellotta Then
                            Kpr = Lancellota_Kp(FR, 0.0#, 0.0#, True, True, 0.0#, 0.0#)
                            ' On the right, xa holds the acceleration only when EQ_ax × 1 is
                            ' positive, because of the Max clamp above.
                            Kpd = Lancellota_Kp(FR, 0.0#, DFR, True, True, xa, ya)
                            If MyW.SpRI(I).SoilIndex <> tempI Then
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota Method" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                            End If
                        Else
                            If MyST.Resist_UseCaquot Then
                                If MyST.Resist_CaquotEquation Then
                                    Kpr = Kp_CaquotKerisel(FR, 0.0#, 0.0#, True, True)
                                    ' The Caquot-Kerisel pair is computed for the right-side upper
                                    ' spring.
                                    Kpd = Kp_CaquotKerisel(FR, DFR, 0.0#, True, True)
                                    If MyW.SpRI(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot Kerisel Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting  Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel equation resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                Else
                                    Kpr = Kp_ButteeTable(0.0#, 0.0#, FR, True, True)
                                    ' Table lookup with DFR second and FR third, as on the left.
                                    Kpd = Kp_ButteeTable(0.0#, DFR, FR, True, True)
                                    If MyW.SpRI(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Buttee Table Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel table interpolate resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                End If
                            Else
                                Kpr = (1.0# + Math.Sin(FR)) / (1.0# - Math.Sin(FR))
                                ' Coulomb expression identical to the left side's, so the same
                                ' numbers (3 and ≈4.807 at 30°/15°) apply.
                                Kpd = Math.Cos(FR) * Math.Cos(FR) / (Math.Cos(DFR) * (1.0# - Math.Sqrt((Math.Sin(DFR + FR) * Math.Sin(FR)) / Math.Cos(DFR))) ^ 2.0#) * Math.Cos(DFR)
                                If MyW.SpRI(I).SoilIndex <> tempI Then
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting passive method" & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                End If
                            End If
                        End If

                        ' Both values of the right upper spring are multiplied by Kpd/Kpr.
                        MyW.SpRI(I).R(MyN) = R * Kpd / Kpr : MyW.SpRI(I).Sp(MyN) = PR * Kpd / Kpr

                        If MyW.SpRI(I).SoilIndex <> tempI Then
                            tempI = MyW.SpRI(I).SoilIndex
                        End If

                    End If
                End If
                '---------------------------------------------------------------
                'quota inferiore del segmento"J"
                '---------------------------------------------------------------
                If MyW.SpRJ(I).IsActive(MyN) Then
                    ' The right lower end, handled like its upper end and sharing the same tempI.
                    If MyW.SpRJ(I).Fr(MyN) > 0# Then
                        '---------------------------------------------------------------
                        'PR= valore iniziale della pressione passiva
                        '---------------------------------------------------------------
                        FR = MyW.SpRJ(I).Fr(MyN) : R = MyW.SpRJ(I).R(MyN) : PR = MyW.SpRJ(I).Sp(MyN)

                        Select Case MyW.DFrictionType
                            Case 0

                            Case 1
                                ' Recomputed per spring because FR comes from this spring's own
                                ' soil.
                                DFR = MyW.DFRP * (FR) / 100.0#
                            Case 2
                                DFR = MyW.DFR * Math.PI / 180.0#
                        End Select

                        If MyW.SpRJ(I).SoilIndex <> tempI Then
                            tempECHO = tempECHO & vbCrLf
                            tempECHO = tempECHO & MySpaceS & "Soil type on right side for passive Soil: " & Soils(MyW.SpRJ(I).SoilIndex).Name & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: FR = " & CStr(Math.Round(FR * 180.0# / Math.PI, 2)) & vbCrLf
                            tempECHO = tempECHO & MySpaceS & vbTab & "Wall Friction: DFR = " & CStr(Math.Round(DFR * 180.0# / Math.PI, 2)) & vbCrLf
                        End If

                        If MyST.Resist_UseLancellotta Then
                            Kpr = Lancellota_Kp(FR, 0.0#, 0.0#, True, True, 0.0#, 0.0#)
                            ' The Lancellotta coefficient with wall friction and the clamped
                            ' accelerations, as on the other three spring sets.
                            Kpd = Lancellota_Kp(FR, 0.0#, DFR, True, True, xa, ya)
                            If MyW.SpRJ(I).SoilIndex <> tempI Then
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota Method" & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                tempECHO = tempECHO & MySpaceS & vbTab & "Lancellota resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                            End If
                        Else
                            If MyST.Resist_UseCaquot Then
                                If MyST.Resist_CaquotEquation Then
                                    Kpr = Kp_CaquotKerisel(FR, 0.0#, 0.0#, True, True)
                                    ' Caquot-Kerisel with this spring's FR and DFR.
                                    Kpd = Kp_CaquotKerisel(FR, DFR, 0.0#, True, True)
                                    If MyW.SpRJ(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot Kerisel Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting  Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel equation resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                Else
                                    Kpr = Kp_ButteeTable(0.0#, 0.0#, FR, True, True)
                                    ' Table lookup for the right lower spring, with the same
                                    ' argument order as the others.
                                    Kpd = Kp_ButteeTable(0.0#, DFR, FR, True, True)
                                    If MyW.SpRJ(I).SoilIndex <> tempI Then
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Buttee Table Method" & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                        tempECHO = tempECHO & MySpaceS & vbTab & "Caquot-Kerisel table interpolate resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                    End If
                                End If
                            Else
                                Kpr = (1.0# + Math.Sin(FR)) / (1.0# - Math.Sin(FR))
                                ' Coulomb with this spring's angles. It reduces to Kpr when DFR is
                                ' 0.
                                Kpd = Math.Cos(FR) * Math.Cos(FR) / (Math.Cos(DFR) * (1.0# - Math.Sqrt((Math.Sin(DFR + FR) * Math.Sin(FR)) / Math.Cos(DFR))) ^ 2.0#) * Math.Cos(DFR)
                                If MyW.SpRJ(I).SoilIndex <> tempI Then
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting passive method" & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Rankine resisting Kp= " & CStr(Math.Round(Kpr, 3)) & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "Coulomb resisting Kp= " & CStr(Math.Round(Kpd, 3)) & vbCrLf
                                End If
                            End If
                        End If

                        ' Scales R and Sp of the right lower spring in place.
                        MyW.SpRJ(I).R(MyN) = R * Kpd / Kpr : MyW.SpRJ(I).Sp(MyN) = PR * Kpd / Kpr

                        ' Records this soil so that the following springs in the same soil skip
                        ' the header.
                        If MyW.SpRJ(I).SoilIndex <> tempI Then
                            tempI = MyW.SpRJ(I).SoilIndex
                        End If
                    End If
                End If
            Next I
            ' As on the left, the last lower end on this side is left with R = 0 at this stage.
            MyW.SpRJ(MyW.Nd).R(MyN) = 0.0#
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds R on one side from Sp alone: R = Sp / m for every spring active at stage MyN. For
    ''' example, Sp = 120 with m = 1.5 gives R = 80. Any earlier R of an active spring is replaced,
    ''' including one scaled by Resist_ReCALC_WallFriction, but friction scaling already applied to
    ''' Sp carries through. Inactive springs keep their R.
    ''' </summary>
    Public Sub Resist_KpDIV(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MySide As Integer, ByVal m As Double)
        Dim I As Integer

        ' MySide uses the same convention as RS_Side above: -1 for left and 1 for right. Other
        ' values leave the wall unchanged.
        If MySide = -1 Then
            For I = 0 To MyW.Nd
                ' Both ends of each segment are divided by the same m, with no friction-angle
                ' check, unlike the friction routine.
                If MyW.SpLI(I).IsActive(MyN) Then MyW.SpLI(I).R(MyN) = MyW.SpLI(I).Sp(MyN) / m
                If MyW.SpLJ(I).IsActive(MyN) Then MyW.SpLJ(I).R(MyN) = MyW.SpLJ(I).Sp(MyN) / m
            Next I
            ' The lower end of the last segment again ends with R = 0, matching the friction
            ' routine.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0.0#
        End If

        If MySide = 1 Then
            For I = 0 To MyW.Nd
                ' On the right side, the same division by m is applied to SpRI and SpRJ.
                If MyW.SpRI(I).IsActive(MyN) Then MyW.SpRI(I).R(MyN) = MyW.SpRI(I).Sp(MyN) / m
                If MyW.SpRJ(I).IsActive(MyN) Then MyW.SpRJ(I).R(MyN) = MyW.SpRJ(I).Sp(MyN) / m
            Next I
            ' The bottom-most right lower end has its R cleared as on the left.
            MyW.SpRJ(MyW.Nd).R(MyN) = 0.0#
        End If

    End Sub

End Module
