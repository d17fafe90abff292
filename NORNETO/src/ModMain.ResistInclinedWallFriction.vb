Partial Module ModMain

    ''' <summary>
    ''' MyN indexes the per-stage arrays on each span. DR_Side = -1 works on the left arrays, 1 on
    ''' the right, and any other value leaves the wall untouched; MyW is changed only through its
    ''' span objects.
    ''' </summary>
    Public Sub Resist_ReCALC_WallFriction_With_Bwall(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall, ByRef MyST As Stage)


        Dim i As Integer
        Dim n As Integer
        Dim j As Integer
        Dim cosR As Double
        Dim coeffPass As Double
        Dim coeffAct As Double
        Dim phi As Double
        Dim delta As Double
        Dim tau As Double
        Dim sigma As Double
        Dim Hfi As Double


        ' The left side takes its inclination angle from BL and its spans from SpLI and SpLJ.
        If DR_Side = -1 Then      'LeftSide
            'DIAGRAMMA DELLE RESISTENZE PER SOLECITAZIONE RELATIVA AI SINGOLI SPANS DOVUTA ALLO SPINTA DEL SUOLO
            'ORIGINAL DIAGRAM OF SOLICITATION RELATED TO THE SINGLE SPANS
            'DUE TO RESISTANCE OF THE SOIL SIDE FORCES

            For i = 0 To MyW.Nd
                Hfi = MyW.BL(i)

                ' Only spans that are active in this stage and have a positive friction angle are
                ' rescaled; all others keep R and Sp as they are.
                If MyW.SpLI(i).IsActive(MyN) Then
                    If MyW.SpLI(i).Fr(MyN) > 0 Then
                        phi = MyW.SpLI(i).Fr(MyN)
                        tau = MyW.SpLI(i).R(MyN)
                        sigma = MyW.SpLI(i).Sp(MyN)

                        ' Wall friction delta is in radians. It is zero when the stage disables
                        ' wall friction or the type is 0. Type 1 takes DFRP percent of phi (DFRP =
                        ' 50 with phi = 0.5236 gives 0.2618), and type 2 converts DFR from
                        ' degrees. Any other type leaves delta at its value from the previous
                        ' span, or 0 before any.
                        If MyST.UseWallFRA = True Then
                            Select Case MyW.DFrictionType
                                Case 0
                                    delta = 0
                                Case 1
                                    delta = MyW.DFRP * phi / 100
                                Case 2
                                    delta = MyW.DFR * Math.PI / 180
                            End Select
                        Else
                            delta = 0
                        End If
                        MyScratch.WriteMSG("        Soil Friction: FR = " & phi)
                        MyScratch.WriteMSG("        Wall Friction: DFR = " & delta)
                        ' Phi is in radians here. For phi = 30 degrees (0.5236), sin is 0.5 and
                        ' the coefficient is 1.5 / 0.5 = 3; a phi of 90 degrees makes the
                        ' denominator zero.
                        coeffAct = (1 + Math.Sin(phi)) / (1 - Math.Sin(phi))
                        MyScratch.WriteMSG("        Rankine Method: Ka= (1 + Sin(FR)) / (1 - Sin(FR)) = " & coeffAct)

                        ' cosR is overwritten by the next step, so R and Sp are scaled only by the
                        ' inclined form below.
                        cosR = ((Math.Cos(phi) * Math.Cos(phi)) / (Math.Cos(delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(delta + phi) * Math.Sin(phi)) / (Math.Cos(delta)))), 2)))
                        MyScratch.WriteMSG("        Coulomb Method with No wall inclination: Kp= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 - Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & cosR)

                        ' This is the Coulomb coefficient with wall inclination Hfi. Trace with
                        ' phi = 30 degrees, delta = 0 and Hfi = 90 degrees: sin(60)^2 = 0.75 over
                        ' 1 * (1 - sqrt(0.5 * 0.5))^2 = 0.25 gives 3. If the square-root argument
                        ' turns negative, Math.Sqrt returns NaN and that NaN flows into R and Sp.
                        cosR = (Math.Sin(Hfi - phi) * Math.Sin(Hfi - phi)) / (Math.Sin(Hfi) * Math.Sin(Hfi) * Math.Sin(Hfi + delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(phi + delta) * Math.Sin(phi)) / ((Math.Sin(Hfi + delta) * Math.Sin(Hfi))))), 2))
                        MyScratch.WriteMSG("        Coulomb Method with wall inclination, no wall friction and no surface inclination: Kp= (Sin(B - FR) * Sin(B - FR)) / (Sin(B) * Sin(B) * Sin(B + DFR) * (1 - Sqrt(Sin(FR + DFR) * Sin(FR) / (Sin(B + DFR) * Sin(B)))) ^ 2) = " & cosR)

                        ' Multiplying by sin(Hfi + delta) takes the horizontal part; in the trace
                        ' above, sin(90) = 1 leaves 3.
                        cosR = cosR * Math.Sin(Hfi + delta)
                        MyScratch.WriteMSG("        Horizontal component: Kp = kCoul * Sin(B + DFR) =" & cosR)

                        With MyW.SpLI(i)
                            ' Both values are scaled by the same ratio cosR / coeffAct, so a
                            ' vertical frictionless wall (3 / 3 = 1) leaves them unchanged. tau
                            ' and sigma were read before these writes, so the old values feed the
                            ' product.
                            .R(MyN) = tau * cosR / coeffAct
                            .Sp(MyN) = sigma * cosR / coeffAct
                        End With
                    End If
                End If

                ' The J span of the same division repeats the I-span steps with the same Hfi but
                ' its own phi, R and Sp. delta is recomputed because type 1 depends on phi.
                If MyW.SpLJ(i).IsActive(MyN) Then
                    If MyW.SpLJ(i).Fr(MyN) > 0 Then
                        phi = MyW.SpLJ(i).Fr(MyN)
                        tau = MyW.SpLJ(i).R(MyN)
                        sigma = MyW.SpLJ(i).Sp(MyN)

                        If MyST.UseWallFRA = True Then
                            Select Case MyW.DFrictionType
                                Case 0
                                    delta = 0
                                Case 1
                                    delta = MyW.DFRP * phi / 100
                                Case 2
                                    delta = MyW.DFR * Math.PI / 180
                            End Select
                        Else
                            delta = 0
                        End If
                        MyScratch.WriteMSG("        Soil Friction: FR = " & phi)
                        MyScratch.WriteMSG("        Wall Friction: DFR = " & delta)
                        coeffAct = (1 + Math.Sin(phi)) / (1 - Math.Sin(phi))
                        MyScratch.WriteMSG("        Rankine Method: Ka= (1 + Sin(FR)) / (1 - Sin(FR)) = " & coeffAct)

                        cosR = ((Math.Cos(phi) * Math.Cos(phi)) / (Math.Cos(delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(delta + phi) * Math.Sin(phi)) / (Math.Cos(delta)))), 2)))
                        MyScratch.WriteMSG("        Coulomb Method with No wall inclination: Kp= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 - Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & cosR)

                        cosR = (Math.Sin(Hfi - phi) * Math.Sin(Hfi - phi)) / (Math.Sin(Hfi) * Math.Sin(Hfi) * Math.Sin(Hfi + delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(phi + delta) * Math.Sin(phi)) / ((Math.Sin(Hfi + delta) * Math.Sin(Hfi))))), 2))
                        MyScratch.WriteMSG("        Coulomb Method with wall inclination, no wall friction and no surface inclination: Kp= (Sin(B - FR) * Sin(B - FR)) / (Sin(B) * Sin(B) * Sin(B + DFR) * (1 - Sqrt(Sin(FR + DFR) * Sin(FR) / (Sin(B + DFR) * Sin(B)))) ^ 2) = " & cosR)

                        cosR = cosR * Math.Sin(Hfi + delta)
                        MyScratch.WriteMSG("        Horizontal component: Kp = kCoul * Sin(B + DFR) =" & cosR)

                        With MyW.SpLJ(i)
                            .R(MyN) = tau * cosR / coeffAct
                            .Sp(MyN) = sigma * cosR / coeffAct
                        End With
                    End If
                End If
            Next i
        End If

        ' The right side mirrors the left, reading BR for the inclination and writing into SpRI
        ' and SpRJ.
        If DR_Side = 1 Then
            'RightSide
            For i = 0 To MyW.Nd
                ' This is the right-side inclination for division i, shared by SpRI(i) and
                ' SpRJ(i).
                Hfi = MyW.BR(i)

                If MyW.SpRI(i).IsActive(MyN) Then
                    If MyW.SpRI(i).Fr(MyN) > 0 Then
                        phi = MyW.SpRI(i).Fr(MyN)
                        tau = MyW.SpRI(i).R(MyN)
                        sigma = MyW.SpRI(i).Sp(MyN)

                        If MyST.UseWallFRA = True Then
                            Select Case MyW.DFrictionType
                                Case 0
                                    delta = 0
                                Case 1
                                    delta = MyW.DFRP * phi / 100
                                Case 2
                                    delta = MyW.DFR * Math.PI / 180
                            End Select
                        Else
                            delta = 0
                        End If
                        MyScratch.WriteMSG("        Soil Friction: FR = " & phi)
                        MyScratch.WriteMSG("        Wall Friction: DFR = " & delta)
                        coeffAct = (1 + Math.Sin(phi)) / (1 - Math.Sin(phi))
                        MyScratch.WriteMSG("        Rankine Method: Ka= (1 + Sin(FR)) / (1 - Sin(FR)) = " & coeffAct)

                        cosR = ((Math.Cos(phi) * Math.Cos(phi)) / (Math.Cos(delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(delta + phi) * Math.Sin(phi)) / (Math.Cos(delta)))), 2)))
                        MyScratch.WriteMSG("        Coulomb Method with No wall inclination: Kp= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 - Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & cosR)

                        cosR = (Math.Sin(Hfi - phi) * Math.Sin(Hfi - phi)) / (Math.Sin(Hfi) * Math.Sin(Hfi) * Math.Sin(Hfi + delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(phi + delta) * Math.Sin(phi)) / ((Math.Sin(Hfi + delta) * Math.Sin(Hfi))))), 2))
                        MyScratch.WriteMSG("        Coulomb Method with wall inclination, no wall friction and no surface inclination: Kp= (Sin(B - FR) * Sin(B - FR)) / (Sin(B) * Sin(B) * Sin(B + DFR) * (1 - Sqrt(Sin(FR + DFR) * Sin(FR) / (Sin(B + DFR) * Sin(B)))) ^ 2) = " & cosR)

                        cosR = cosR * Math.Sin(Hfi + delta)
                        MyScratch.WriteMSG("        Horizontal component: Kp = kCoul * Sin(B + DFR) =" & cosR)

                        With MyW.SpRI(i)
                            .R(MyN) = tau * cosR / coeffAct
                            .Sp(MyN) = sigma * cosR / coeffAct
                        End With
                    End If
                End If


                ' The right J span is handled like the left J span, with BR as the inclination.
                If MyW.SpRJ(i).IsActive(MyN) Then
                    If MyW.SpRJ(i).Fr(MyN) > 0 Then
                        phi = MyW.SpRJ(i).Fr(MyN)
                        tau = MyW.SpRJ(i).R(MyN)
                        sigma = MyW.SpRJ(i).Sp(MyN)

                        If MyST.UseWallFRA = True Then
                            Select Case MyW.DFrictionType
                                Case 0
                                    delta = 0
                                Case 1
                                    delta = MyW.DFRP * phi / 100
                                Case 2
                                    delta = MyW.DFR * Math.PI / 180
                            End Select
                        Else
                            delta = 0
                        End If
                        MyScratch.WriteMSG("        Soil Friction: FR = " & phi)
                        MyScratch.WriteMSG("        Wall Friction: DFR = " & delta)
                        coeffAct = (1 + Math.Sin(phi)) / (1 - Math.Sin(phi))
                        MyScratch.WriteMSG("        Rankine Method: Ka= (1 + Sin(FR)) / (1 - Sin(FR)) = " & coeffAct)

                        cosR = ((Math.Cos(phi) * Math.Cos(phi)) / (Math.Cos(delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(delta + phi) * Math.Sin(phi)) / (Math.Cos(delta)))), 2)))
                        MyScratch.WriteMSG("        Coulomb Method with No wall inclination: Kp= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 - Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & cosR)

                        cosR = (Math.Sin(Hfi - phi) * Math.Sin(Hfi - phi)) / (Math.Sin(Hfi) * Math.Sin(Hfi) * Math.Sin(Hfi + delta) * System.Math.Pow((1 - Math.Sqrt((Math.Sin(phi + delta) * Math.Sin(phi)) / ((Math.Sin(Hfi + delta) * Math.Sin(Hfi))))), 2))
                        MyScratch.WriteMSG("        Coulomb Method with wall inclination, no wall friction and no surface inclination: Kp= (Sin(B - FR) * Sin(B - FR)) / (Sin(B) * Sin(B) * Sin(B + DFR) * (1 - Sqrt(Sin(FR + DFR) * Sin(FR) / (Sin(B + DFR) * Sin(B)))) ^ 2) = " & cosR)

                        cosR = cosR * Math.Sin(Hfi + delta)
                        MyScratch.WriteMSG("        Horizontal component: Kp = kCoul * Sin(B + DFR) =" & cosR)

                        ' This is the last write of the routine; nothing is returned, and the
                        ' results live only in the span arrays.
                        With MyW.SpRJ(i)
                            .R(MyN) = tau * cosR / coeffAct
                            .Sp(MyN) = sigma * cosR / coeffAct
                        End With
                    End If
                End If
            Next i
        End If
    End Sub

End Module
