Imports NORNETO.MODsoils

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Change Ka of a Step to have Wall[MyN] Force on it = FX 
    ''' </summary>
    ''' <param name="MyN"></param>
    ''' <param name="MyW"></param>
    ''' <param name="MySide"></param>
    ''' <param name="iTOP"></param>
    ''' <param name="iBOT"></param>
    ''' <param name="FX"></param>
    ''' <param name="KaNEW"></param>
    ''' <param name="TOLERANCE"></param>
    ''' <param name="OptionLimitNegativeB"></param>
    ''' <remarks></remarks>
    Public Sub ReadjustKaToMatchFX(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MySide As Integer, ByRef iTOP As Integer, ByRef iBOT As Integer, ByRef FX As Double, ByRef KaNEW As Double, ByRef TOLERANCE As Double, ByRef CaNew As Double, ByRef OptionLimitNegativeB As Boolean, ByRef MyX As Double, ByRef MyXwedge As Double, ByRef MyZwedge As Double, ByRef ZSurfaceAtMyX As Double)
        Dim FXnow As Double, FXmissing As Double
        Dim j As Integer
        Dim INCREMENT As Double = 0.01, MAXITERATION As Integer = 100

        Dim AtRest As Double  'find out if active or passive
        Dim z As Integer

        Dim AlphaC As Double, KaNow As Double
        Dim CaStart As Double

        AlphaC = 1

        z = Math.Max(iBOT, 0)

        'find out if active or passive
        j = 0
        If MySide = -1 Then
            KaNow = MODsoils.Rankine_Ka(MyW.SpLI(z).Fr(MyN), True)
            CaNew = MyW.SpLI(z).c(MyN)
        Else
            KaNow = MODsoils.Rankine_Ka(MyW.SpRI(z).Fr(MyN), True)
            CaNew = MyW.SpRI(z).c(MyN)
        End If

        AtRest = KaNow
        CaStart = CaNew

        If AtRest = 1 Then
            ' With a Ka of 1 at rest, Ka is taken from the wedge geometry and held fixed, and only
            ' the cohesion factor AlphaC is iterated. For example, ZSurface 10, Zwedge 6 and EL 2
            ' give (10+6-4)/(2*8) = 0.75.
            KaNow = (ZSurfaceAtMyX + MyZwedge - 2 * MyW.EL(iBOT)) / (2 * (ZSurfaceAtMyX - MyW.EL(iBOT)))
            KaNEW = KaNow
        End If

        Do While True

            j += 1

            'Drives Ka Edges
            Drive_Ka(MyN, MyW, MySide, iTOP, iBOT)
            'rebalance the Step
            FXnow = SoilForceOnWallSide(MyW, MyN, iTOP, iBOT, False, MySide, False, 0)
            'read the result on this Step

            ' CHANGE inequilibrium
            FXmissing = FX - FXnow
            ' The tolerance band is relative. FX 100 with TOLERANCE 0.05 accepts 95 to 105.
            If FXnow >= FX - Math.Abs(FX) * TOLERANCE And FXnow <= FX + Math.Abs(FX) * TOLERANCE Then

                'convergence achieved, no need for rebalance
                'MOVED BEFORE RESETKA (before iteration we still have a negative KA)
                KaNEW = KaNow
                ' Outside the at-rest case AlphaC stays 1, so this returns the starting cohesion.
                CaNew = AlphaC * CaStart

                Exit Do

            End If

            'exit when too many itearations
            If j > MAXITERATION Then
                ' After more than MAXITERATION passes the method returns without setting KaNEW or
                ' the scaled CaNew. CaNew keeps the starting cohesion, and MyW keeps the stresses
                ' of the last ResetKa.
                Exit Sub
            End If

            If Not (AtRest = 1) Then

                ' Here 1 + FXmissing/FXnow would be zero or negative, so proportional scaling
                ' would wipe out Ka. A fixed step down is used instead.
                If FXnow > 0 And FXmissing < 0 And Math.Abs(FXmissing) > FXnow Then
                    KaNow += -INCREMENT
                ElseIf FXnow <= 0 Then

                    'must overshoot
                    If FX > FXnow Then
                        KaNow += INCREMENT
                    Else
                        KaNow += -INCREMENT
                    End If
                Else
                    ' Proportional update, equal to Ka*FX/FXnow. For example, FX 120 and FXnow 100
                    ' scale Ka by 1.2.
                    If FXnow > 0 Then KaNow *= (1 + FXmissing / FXnow)
                End If

                'not Negative !
                KaNow = Math.Max(KaNow, 0)

            Else

                ' A zero force or a zero factor cannot be scaled out of, so a fixed step is taken
                ' toward FX.
                If FXnow = 0 Or AlphaC = 0 Then
                    If FX > FXnow Then
                        AlphaC += INCREMENT

                    Else
                        AlphaC += -INCREMENT
                    End If
                Else
                    AlphaC *= (1 + FXmissing / FXnow)
                End If

                'not Negative !
                AlphaC = Math.Max(AlphaC, 0)

            End If

            'changes Ka in MyW
            ResetKa(MyN, MyW, iTOP, iBOT, KaNow, MySide, OptionLimitNegativeB, AlphaC) ' this one works also in Ka edges case

        Loop

    End Sub

    ''' <summary>
    '''   set KA to a Wall
    ''' </summary>
    ''' <param name="MyN"></param>
    ''' <param name="MyW"></param>
    ''' <param name="iTop"></param>
    ''' <param name="iBot"></param>
    ''' <param name="KaNEW"></param>
    ''' <param name="SIDE"></param>
    ''' <param name="LimitNegative"></param>
    ''' <param name="AlphaC"></param>
    ''' <remarks></remarks>
    Public Sub ResetKa(ByRef MyN As Integer, ByRef MyW As Wall, ByRef iTop As Integer, ByRef iBot As Integer, ByRef KaNEW As Double, ByRef SIDE As Integer, LimitNegative As Boolean, ByRef AlphaC As Double)

        Dim i As Integer

        'set new Ka in MyW

        If SIDE = -1 Then

            'SpLJ can be Ka Edge
            i = iTop

            ' Rankine active stress with scaled cohesion, Ka*Sv - 2*c*sqrt(Ka)*AlphaC. Ka 0.5, Sv
            ' 100, c 10 and AlphaC 1 give about 35.86. The caller keeps Ka at or above 0, so the
            ' square root is defined.
            MyW.SpLJ(i).Sa(MyN) = KaNEW * MyW.SvL(i, MyN) - 2 * MyW.SpLJ(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC
            For i = iTop + 1 To iBot - 1

                MyW.SpLI(i).Sa(MyN) = KaNEW * MyW.SvL(i, MyN) - 2 * MyW.SpLI(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC
                MyW.SpLJ(i).Sa(MyN) = KaNEW * MyW.SvL(i, MyN) - 2 * MyW.SpLJ(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC

            Next

            ' Pa on Wall (side SX)
            i = iBot
            MyW.SpLI(i).Sa(MyN) = KaNEW * MyW.SvL(i, MyN) - 2 * MyW.SpLI(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC
        End If

        'set new Ka in MyW

        If SIDE = 1 Then

            'SpLJ can be Ka Edge
            i = iTop
            MyW.SpRJ(i).Sa(MyN) = KaNEW * MyW.SvR(i, MyN) - 2 * MyW.SpRJ(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC
            For i = iTop + 1 To iBot - 1
                MyW.SpRI(i).Sa(MyN) = KaNEW * MyW.SvR(i, MyN) - 2 * MyW.SpRI(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC
                MyW.SpRJ(i).Sa(MyN) = KaNEW * MyW.SvR(i, MyN) - 2 * MyW.SpRJ(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC
            Next

            ' Pa on Wall (side DX)
            i = iBot
            MyW.SpRI(i).Sa(MyN) = KaNEW * MyW.SvR(i, MyN) - 2 * MyW.SpRI(i).c(MyN) * Math.Sqrt(KaNEW) * AlphaC

        End If

        'NOT NEGATIVE
        If LimitNegative Then

            ' Clipping runs after every stress is written, so the tension cut applies to the final
            ' values.
            If SIDE = -1 Then

                'SpLJ can be Ka Edge
                i = iTop
                MyW.SpLJ(i).Sa(MyN) = Math.Max(MyW.SpLJ(i).Sa(MyN), 0)
                For i = iTop + 1 To iBot - 1
                    MyW.SpLI(i).Sa(MyN) = Math.Max(MyW.SpLI(i).Sa(MyN), 0)
                    MyW.SpLJ(i).Sa(MyN) = Math.Max(MyW.SpLJ(i).Sa(MyN), 0)
                Next

                ' Pa on Wall (side SX)
                i = iBot
                MyW.SpLI(i).Sa(MyN) = Math.Max(MyW.SpLI(i).Sa(MyN), 0)

            End If

            If SIDE = 1 Then

                'SpLJ can be Ka Edge
                i = iTop
                MyW.SpRJ(i).Sa(MyN) = Math.Max(MyW.SpRJ(i).Sa(MyN), 0)
                For i = iTop + 1 To iBot - 1
                    MyW.SpRI(i).Sa(MyN) = Math.Max(MyW.SpRI(i).Sa(MyN), 0)
                    MyW.SpRJ(i).Sa(MyN) = Math.Max(MyW.SpRJ(i).Sa(MyN), 0)
                Next

                ' Pa on Wall (side DX)
                i = iBot
                MyW.SpRI(i).Sa(MyN) = Math.Max(MyW.SpRI(i).Sa(MyN), 0)

            End If

        End If

    End Sub


End Module
