Partial Module MODwater

    ''' <summary>
    ''' Writes the net water pressure per wall element for stage MyN into Wnet, with the sign
    ''' flipped. Dr_Side &lt;= 0 means the left side is the driving side. Method A factors each side
    ''' before subtracting. Method B subtracts first, then factors the difference by which side
    ''' dominates. Example with WpresL=50, WpresR=20, WaterFDR=1.2, WaterFRES=1.0 and Dr_Side=0: A
    ''' gives 60-20=40, B gives 30*1.2=36, stored as -40 and -36.
    ''' </summary>
    Public Sub Place_NetWaterPressuresToWall(ByVal MyN As Integer, ByRef MyW As Wall, ByVal Dr_Side As Integer, ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean)

        Dim tempWaterFLeft As Double
        Dim tempWaterFRight As Double
        If Dr_Side <= 0 Then
            tempWaterFLeft = WaterFDR
            tempWaterFRight = WaterFRES
        Else
            tempWaterFLeft = WaterFRES
            tempWaterFRight = WaterFDR
        End If

        Dim i As Integer
        For i = 0 To MyW.WpresL.GetUpperBound(0)
            Dim WpressureNet As Double
            If Not UseNetWaterPressureMethodB Then
                'method A... (default netto waterdruk)
                WpressureNet = tempWaterFLeft * MyW.WpresL(i, MyN) - tempWaterFRight * MyW.WpresR(i, MyN)
            Else
                WpressureNet = MyW.WpresL(i, MyN) - MyW.WpresR(i, MyN) 'in deze variant worden de vrijeveldswaterspanningen eerst aggregemiddeld
                ' A zero difference stays zero. When the left side drives, a positive difference
                ' (left higher) takes the driving factor and a negative one takes the resisting
                ' factor.
                If Dr_Side <= 0 Then 'we need to pas relevant water factor
                    If WpressureNet > 0 Then
                        WpressureNet = WpressureNet * WaterFDR
                    ElseIf WpressureNet < 0 Then
                        WpressureNet = WpressureNet * WaterFRES
                    End If
                Else
                    ' When the right side drives, the roles swap: a negative difference (right
                    ' higher) takes the driving factor.
                    If WpressureNet < 0 Then
                        WpressureNet = WpressureNet * WaterFDR
                    ElseIf WpressureNet > 0 Then
                        WpressureNet = WpressureNet * WaterFRES
                    End If
                End If
            End If

            '2024.09.09 for FsupOUT debugging
            MyW.Wnet(i, MyN) = -WpressureNet
        Next i

    End Sub

    ''' <summary>
    ''' Runs only when GWT.Mode(MyN) = 2; otherwise the stage results are left as they were. -1
    ''' marks "not calculated". FSupl is attempted only after FShyd succeeds. Heave uses the
    ''' F_HYDgSTAB/F_HYDgDST factors, uplift uses F_gSTAB/F_gDSTAB. Any exception is swallowed and
    ''' leaves whatever was already assigned.
    ''' </summary>
    Public Sub Calculate_FShyd_SimpleFlow(ByRef MyN As Integer, ByRef ST As Stage, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef tempCodeCase As SoilCodeCase, ByRef MyI As ProjectInformation)
        Try

            If GWT.Mode(MyN) = 2 Then

                'try to calculate 
                Dim tempFSHYD As Double = -1
                tempFSHYD = FSHYD_SimpleFlow(MyN, MyW, ST, GWT, MyI, tempCodeCase)
                ' FSHYD returns -1 only when no element qualified on either side, because a
                ' computed value is clamped at zero or above.
                If tempFSHYD <> -1 Then
                    ST.FShydIsCalculated = True
                    ST.FShyd = tempFSHYD
                Else
                    ST.FShydIsCalculated = False
                    ST.FShyd = tempFSHYD
                End If

                'supl calculation if succeeded
                If tempFSHYD <> -1 Then
                    Try
                        Dim tempFSuplCase As Double = FSUPL_SimpleFlow(MyN, MyW, ST, GWT, MyI, tempCodeCase.F_gSTAB, tempCodeCase.F_gDSTAB)
                        ST.FSupl = tempFSuplCase
                    Catch ex As Exception
                        ST.FSupl = -1
                    End Try
                Else
                    ST.FSupl = -1
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For each wall element below the surface with positive water pressure, takes the ratio of
    ''' total vertical stress to water pressure, both reduced by the excess head above the surface
    ''' and scaled by LFSTAB/LFDSTAB. It keeps the minimum per side, then the minimum over both
    ''' sides. Example with SvT=180, Wpres=100, no excess head, LFSTAB=0.9, LFDSTAB=1.0: 0.9*180/100
    ''' = 1.62.
    ''' </summary>
    Public Function FSHYD_SimpleFlow(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef tempCodeCase As SoilCodeCase) As Double

        'INPUT 
        'MyN = Stage Number

        'LOCAL 
        'SL = Surface Level LEFT
        'SR = Surface Level RIGHT
        'iW = Wall index
        'LFSTAB = Code Case STAB
        'LFDSTAB = Code Case DSTAB

        'Factors for Hydraulic Safety per Scenario
        Dim D1 As Double 'calculated factor
        Dim D2 As Double 'calculated factor

        'Surface levels
        Dim SL As Double 'original surface level left
        Dim SR As Double 'original surface level right
        'Piezometric levels
        Dim ZgwL As Double 'altered piezometric level left

        'Initiate Gamma W  
        Dim gammaW As Double
        gammaW = GWT.g * MyI.ConvG


        'Determine code cases mercinary code
        Dim LFSTAB As Double = 1
        Dim LFDSTAB As Double = 1

        'Initial conditions
        LFSTAB = tempCodeCase.F_HYDgSTAB
        LFDSTAB = tempCodeCase.F_HYDgDST

        'Preset surface lines and excess hydraulic heads
        SL = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y
        ' SL is the last point of the left surface and SR the first point of the right surface, so
        ' both are levels next to the wall.
        SR = MyST.SurfaceR(0).Y
        ZgwL = GWT.Z(MyN)
        Dim ZgwLExc As Double = GWT.Zexc(MyN)

        '2011.02.07 custom surfaces
        If GWT.UseCustomSurface(MyN) Then
            ' With a custom surface, the left head is read at the wall X and the right head at the
            ' X of the first right surface point.
            ZgwL = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            ZgwLExc = GWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
        End If


        Dim ExcSHL As Double = 0
        Dim ExcSHR As Double = 0

        ' Water standing above the surface is taken out of both stress and pressure. Example: a
        ' head 2 m above SL with gammaW=10 gives ExcSHL=20.
        If ZgwL > SL Then
            ExcSHL = ((ZgwL - SL) * gammaW)
        End If

        If ZgwLExc > SR Then
            ExcSHR = ((ZgwLExc - SR) * gammaW)
        End If

        'Initialize D1 and D2
        D1 = 1000000 'For structure type
        D2 = 1000000 'Stage dimension


        Dim iW As Integer
        Dim bFirstD1 As Boolean
        Dim bFirstD2 As Boolean

        For iW = 0 To MyW.WpresL.GetUpperBound(0)

            'Left side
            If MyW.WpresL(iW, MyN) > 0 And _
            MyW.EL(iW) < SL Then

                Try
                    ' Double division by a zero denominator yields infinity or NaN instead of
                    ' raising. The Try catches access failures.
                    Dim tempfD1 As Double = LFSTAB * ((MyW.SvTL(iW, MyN) - ExcSHL) / (LFDSTAB * (MyW.WpresL(iW, MyN) - ExcSHL)))
                    D1 = Math.Min(D1, tempfD1)
                    ' Clamped so a negative ratio reports 0. FSUPL does not clamp.
                    D1 = Math.Max(D1, 0)
                    bFirstD1 = True
                Catch ex As Exception

                End Try
            End If

            'Right side
            If MyW.WpresR(iW, MyN) > 0 And _
                MyW.EL(iW) < SR Then

                Try
                    Dim tempfD2 As Double = LFSTAB * ((MyW.SvTR(iW, MyN) - ExcSHR) / (LFDSTAB * (MyW.WpresR(iW, MyN) - ExcSHR)))
                    D2 = Math.Min(D2, tempfD2)
                    D2 = Math.Max(D2, 0)
                    bFirstD2 = True
                Catch ex As Exception

                End Try
            End If


        Next iW


        'After all wall elements processed, check 
        Dim tempFSHYD As Double = -1
        ' With neither flag set, the result stays -1.
        If bFirstD1 And Not bFirstD2 Then
            tempFSHYD = D1 'nadat alle elementen behandeld
        ElseIf Not bFirstD1 And bFirstD2 Then
            tempFSHYD = D2 'nadat alle elementen behandeld
        ElseIf bFirstD1 And bFirstD2 Then
            tempFSHYD = Math.Min(D1, D2) 'nadat alle elementen behandeld
        End If

        Return tempFSHYD
    End Function

    ''' <summary>
    ''' Same ratio as FSHYD, but with factors supplied by the caller and no clamp at zero, so a
    ''' negative result can come back. Returns -1 when no element qualifies.
    ''' </summary>
    Public Function FSUPL_SimpleFlow(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef LFSTAB As Double, ByRef LFDSTAB As Double) As Double

        Dim FSupl As Double

        'Preset surface lines and excess hydraulic heads
        Dim SL As Double = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y
        Dim SR As Double = MyST.SurfaceR(0).Y
        Dim ZgwL As Double = GWT.Z(MyN)
        Dim ZgwLexc As Double = GWT.Zexc(MyN)

        '2011.02.07 custom surfaces
        If GWT.UseCustomSurface(MyN) Then
            ZgwL = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            ZgwLexc = GWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
        End If


        'Initiate Gamma W  
        Dim gammaW As Double = GWT.g * MyI.ConvG

        Dim ExcSHL As Double = 0
        Dim ExcSHR As Double = 0

        If ZgwL > SL Then
            ExcSHL = ((ZgwL - SL) * gammaW)
        End If

        If ZgwLexc > SR Then
            ExcSHR = ((ZgwLexc - SR) * gammaW)
        End If

        'Initialize D1 and D2
        Dim D1 As Double = 1000000 'For structure type
        Dim D2 As Double = 1000000 'Stage dimension


        'iW index for wall elements
        Dim iW As Integer
        Dim bfirstD1 As Boolean
        Dim bFirstD2 As Boolean

        For iW = 0 To MyW.WpresL.GetUpperBound(0)
            'Left side
            If MyW.WpresL(iW, MyN) > 0 And _
            MyW.EL(iW) < SL Then

                Try
                    Dim fD1 As Double = LFSTAB * ((MyW.SvTL(iW, MyN) - ExcSHL) / (LFDSTAB * (MyW.WpresL(iW, MyN) - ExcSHL)))
                    D1 = Math.Min(D1, fD1)
                    bfirstD1 = True
                Catch ex As Exception

                End Try
            End If


            'Right side
            If MyW.WpresR(iW, MyN) > 0 And _
                MyW.EL(iW) < SR Then

                Try

                    Dim fd2 As Double = LFSTAB * ((MyW.SvTR(iW, MyN) - ExcSHR) / (LFDSTAB * (MyW.WpresR(iW, MyN) - ExcSHR)))
                    D2 = Math.Min(D2, fd2)
                    bFirstD2 = True

                Catch ex As Exception

                End Try
            End If

        Next iW

        'After all wall elements processed, check

        If bfirstD1 And Not bFirstD2 Then
            FSupl = D1 'nadat alle elementen behandeld
        ElseIf Not bfirstD1 And bFirstD2 Then
            FSupl = D2 'nadat alle elementen behandeld
        ElseIf bfirstD1 And bFirstD2 Then
            FSupl = Math.Min(D1, D2) 'nadat alle elementen behandeld
        Else
            FSupl = -1
        End If

        Return FSupl

    End Function

    ''' <summary>
    ''' For each interval between EL(i-1) and EL(i), the gradient is the absolute head change
    ''' (pressure head difference plus elevation difference) divided by the submerged length.
    ''' Example with EL -2 to -3, ZgwL=0, Wpres 20 to 28 and gammaW=10: |0.8 - 3 + 2| / 1 = 0.2. A
    ''' hydrostatic 30 would give 0.
    ''' </summary>
    Public Sub HydraulicGradient_Calculate(ByRef MyW As Wall, ByRef MyN As Integer, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation)

        Try
            Dim i As Integer
            Dim iH As Double
            Dim Dh As Double


            Dim gammaW As Double = GWT.g * MyI.ConvG

            Dim Wpres As Double
            Dim ZgwL As Double = GWT.Z(MyN)
            Dim ZgwLExc As Double = GWT.Zexc(MyN)

            '2011.02.07 custom surfaces
            If GWT.UseCustomSurface(MyN) Then
                ZgwL = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
                ' The right head is read at the far face of the wall, X + W. FSHYD reads it at the
                ' first right surface point instead.
                ZgwLExc = GWT.CustomSurface(MyN).Y_Surface(MyW.X + MyW.W)
            End If

            'Calculate hydraulic gradients
            For i = 1 To MyW.iHydR.GetUpperBound(0)
                Dh = MyW.EL(i - 1) - MyW.EL(i)

                Try
                    iH = 0
                    If MyW.EL(i) < ZgwL Then ' Below ground water level
                        ' For an interval crossing the water table, only the submerged part counts
                        ' as length. The upper pressure is taken as 0 and the elevation is
                        ' referred to the water table.
                        Dh = Math.Min(Dh, ZgwL - MyW.EL(i))
                        Wpres = MyW.WpresL(i - 1, MyN)
                        If MyW.EL(i - 1) > ZgwL Then Wpres = 0
                        iH = (MyW.WpresL(i, MyN) - Wpres) / gammaW

                        iH = Math.Abs(iH + MyW.EL(i) - Math.Min(MyW.EL(i - 1), ZgwL))
                        ' A zero Dh gives infinity or NaN rather than an exception.
                        MyW.iHydL(i, MyN) = iH / Dh


                    Else
                        iH = 0
                        MyW.iHydL(i, MyN) = 0
                    End If
                Catch ex As Exception
                    MyW.iHydL(i, MyN) = 0
                End Try

                Dh = MyW.EL(i - 1) - MyW.EL(i)

                Try
                    iH = 0
                    If MyW.EL(i) < ZgwLExc Then ' Below ground water level
                        Dh = Math.Min(Dh, ZgwLExc - MyW.EL(i))
                        Wpres = MyW.WpresR(i - 1, MyN)
                        If MyW.EL(i - 1) > ZgwLExc Then Wpres = 0
                        iH = (MyW.WpresR(i, MyN) - Wpres) / gammaW

                        iH = Math.Abs(iH + MyW.EL(i) - Math.Min(MyW.EL(i - 1), ZgwLExc))
                        MyW.iHydR(i, MyN) = iH / Dh


                    Else
                        MyW.iHydR(i, MyN) = 0
                    End If
                Catch ex As Exception
                    MyW.iHydR(i, MyN) = 0
                End Try
            Next i

            'eliminate odd values at pressure side before passive pressures (in soils under actiove pressures)
            For i = 1 To MyW.iHydR.GetUpperBound(0) - 1
                ' Only the first element below the water table is examined (Exit For). Its
                ' gradient is lowered to the next element's when it is larger and SpLJ(i) and
                ' SpLI(i) carry the same SoilIndex.
                If MyW.EL(i) < ZgwL Then
                    If MyW.iHydL(i, MyN) > MyW.iHydL(i + 1, MyN) Then
                        If MyW.SpLJ(i).SoilIndex = MyW.SpLI(i).SoilIndex Then
                            MyW.iHydL(i, MyN) = MyW.iHydL(i + 1, MyN)
                        End If
                    End If
                    Exit For
                End If
            Next i

            For i = 1 To MyW.iHydR.GetUpperBound(0) - 1
                If MyW.EL(i) < ZgwLExc Then
                    If MyW.iHydR(i, MyN) > MyW.iHydR(i + 1, MyN) Then
                        If MyW.SpRJ(i).SoilIndex = MyW.SpRI(i).SoilIndex Then
                            MyW.iHydR(i, MyN) = MyW.iHydR(i + 1, MyN)
                        End If
                    End If
                    Exit For
                End If
            Next i

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Left flow spans columns 0 to nxW1. Right flow spans nxW2 to nxW1R with a second wall, or to
    ''' the grid end without one. Flow behind the second wall spans nxW2R to the grid end. Results
    ''' go to Stages and, with a second wall, StagesR.
    ''' </summary>
    Public Sub CalculateWaterFlows(ByRef MyN As Integer, ByRef PW(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByRef Ny_A() As Integer, _
                                   ByRef nxW1 As Integer, ByRef nxW2 As Integer, ByRef nyW As Integer, _
                                   ByRef nxW1R As Integer, _
                                   ByRef nxW2R As Integer, _
                                   ByRef nyWR As Integer, ByRef DS As DesignSection)

        Dim FlowL As Double 'variable that contains flow on pressure side
        Dim FlowR As Double 'variable that contains flow on resistance side
        Dim FlowR_2 As Double 'variable that contains flow on resistance side
        Dim FlowMain As Double
        Dim FlowR_3 As Double

        FlowL = FlowQuantity(PW, 0, nxW1, Ny_A)
        FlowR = FlowQuantity(PW, nxW2, If(DS.UseRightWall, nxW1R, PW.GetUpperBound(0)), Ny_A)
        If DS.UseRightWall Then FlowR_2 = FlowQuantity(PW, nxW2R, PW.GetUpperBound(0), Ny_A)

        ' Scales by 3600, the number of seconds in an hour.
        FlowL = FlowL * 3600
        FlowR = FlowR * 3600

        FlowR_2 = FlowR_2 * 3600


        ' Each side is clipped at zero before summing, so a negative side cannot cancel a positive
        ' one.
        FlowMain = Math.Max(FlowL, 0) + Math.Max(FlowR, 0) '04.03.2011 negative flows are suppressed (violation of discharge direction)


        DS.Stages(MyN).QwaterFlow = FlowMain

        '20.06.2013 calculation of R2
        If DS.UseRightWall Then
            'extension 20-06-2013 calculation of water flows behind second retaining wall
            FlowR_3 = Math.Max(FlowR_2, 0) '04.03.2011 negative flows are suppressed (violation of discharge direction)
            DS.StagesR(MyN).QwaterFlow = FlowR_3
        End If

    End Sub

    ''' <summary>
    ''' Darcy sum over the strips between adjacent columns i1..i2. For each pair it averages the
    ''' head difference between row Ny_A and the row below, the distance between those rows, the
    ''' column spacing and ky, then adds K*Ha*L/Hb. Example with K=1e-5, Ha=0.5, L=2, Hb=1: 1e-5 per
    ''' strip. With i1 &gt;= i2 the loop is skipped and 0 is returned.
    ''' </summary>
    Public Function FlowQuantity(ByRef PW(,) As GroundWaterPoint, ByRef i1 As Integer, ByRef i2 As Integer, ByVal Ny_A() As Integer) As Double

        Try

            Dim Qline As Double
            Dim i As Integer
            Dim i2_1 As Integer
            Dim Ha1 As Double
            Dim Ha2 As Double
            Dim Hb1 As Double
            Dim Hb2 As Double
            Dim Ha As Double
            Dim Hb As Double
            Dim L As Double
            Dim L1 As Double
            Dim L2 As Double
            Dim K As Double
            Dim K1 As Double
            Dim K2 As Double
            Dim KH As Double

            For i = i1 To i2 - 1
                i2_1 = i + 1

                ' Ha is positive when the head in the lower row exceeds the upper row.
                Ha1 = -1 * (PW(i, Ny_A(i)).H - PW(i, Ny_A(i) + 1).H)
                Ha2 = -1 * (PW(i2_1, Ny_A(i2_1)).H - PW(i2_1, Ny_A(i2_1) + 1).H)
                Ha = (Ha1 + Ha2) * 0.5

                Hb1 = Math.Sqrt((PW(i, Ny_A(i)).X - PW(i, Ny_A(i) + 1).X) ^ 2 + (PW(i, Ny_A(i)).Y - PW(i, Ny_A(i) + 1).Y) ^ 2)
                Hb2 = Math.Sqrt((PW(i2_1, Ny_A(i2_1)).X - PW(i2_1, Ny_A(i2_1) + 1).X) ^ 2 + (PW(i2_1, Ny_A(i2_1)).Y - PW(i2_1, Ny_A(i2_1) + 1).Y) ^ 2)
                Hb = (Hb1 + Hb2) * 0.5 'Average length Stroming

                L1 = Math.Sqrt((PW(i, Ny_A(i)).X - PW(i2_1, Ny_A(i2_1)).X) ^ 2 + (PW(i, Ny_A(i)).Y - PW(i2_1, Ny_A(i2_1)).Y) ^ 2)
                L2 = Math.Sqrt((PW(i, Ny_A(i) + 1).X - PW(i2_1, Ny_A(i2_1) + 1).X) ^ 2 + (PW(i, Ny_A(i) + 1).Y - PW(i2_1, Ny_A(i2_1) + 1).Y) ^ 2)
                L = (L1 + L2) * 0.5 'Average length left and right

                K1 = (PW(i, Ny_A(i)).ky + PW(i, Ny_A(i) + 1).ky) * 0.5
                K2 = (PW(i2_1, Ny_A(i2_1)).ky + PW(i2_1, Ny_A(i2_1) + 1).ky) * 0.5
                K = (K1 + K2) * 0.5

                KH = (K * Ha * L) / Hb
                Qline = KH
                FlowQuantity += Qline
            Next i

        Catch ex As Exception
            ' Any failure discards the partial sum for the whole range.
            FlowQuantity = 0
        End Try
    End Function
    ''' <summary>
    ''' Resets the plugged flags and returns when the stage has no lining. Otherwise it decides the
    ''' flags the same way as Pass_LiningBooleansOnModel and draws a magenta line over each plugged
    ''' surface. The two routines must stay in step. An error jumps to the end with the flags set so
    ''' far.
    ''' </summary>
    Public Sub Draw_LiningEffectOnModel(ByRef g As System.Drawing.Graphics, ByRef MyN As Integer, ByRef DS As DesignSection, _
                                        ByRef MyG As GraphSetting, _
                                        ByRef Xo As Integer, ByRef Yo As Integer, ByRef UseTransparentB As Boolean, ByRef tranLevel As Integer)




        On Error GoTo LblErr

        DS.Stages(MyN).WaterIsPluggedLeft = False
        DS.Stages(MyN).WaterIsPluggedRight = False

        If DS.UseRightWall Then
            DS.StagesR(MyN).WaterIsPluggedLeft = False
            DS.StagesR(MyN).WaterIsPluggedRight = False
        End If

        If DS.Water(0).UseLining(MyN) = False Then
            Exit Sub
        End If

        Dim PhreaticYco(3) As Double
        Dim PhreaticXco(3) As Double
        Dim SurfaceLevel(3) As Double

        Dim stageIDmax As Integer
        Dim stageID As Integer

        ' Without a second wall only indices 0 and 1 are filled and read.
        stageIDmax = 1
        PhreaticYco(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y
        PhreaticYco(1) = DS.Stages(MyN).SurfaceR(0).Y

        If DS.UseRightWall Then
            PhreaticYco(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
            PhreaticYco(3) = DS.StagesR(MyN).SurfaceR(0).Y
            stageIDmax = 3
        End If

        If DS.Water(0).UseCustomSurface(MyN) = False Then

            SurfaceLevel(0) = DS.Water(0).Z(MyN)
            SurfaceLevel(1) = DS.Water(0).Zexc(MyN)

            If DS.UseRightWall Then
                SurfaceLevel(2) = DS.Water(1).Z(MyN)
                SurfaceLevel(3) = DS.Water(1).Zexc(MyN)
            End If

        Else
            PhreaticXco(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).X
            PhreaticXco(1) = DS.Stages(MyN).SurfaceR(0).X

            If DS.UseRightWall Then
                PhreaticXco(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).X
                PhreaticXco(3) = DS.StagesR(MyN).SurfaceR(0).X
            End If


            For stageID = 0 To stageIDmax
                ' All four custom levels come from Water(0). The fixed levels use Water(1) for the
                ' second wall.
                SurfaceLevel(stageID) = DS.Water(0).CustomSurface(MyN).Y_Surface(PhreaticXco(stageID))
            Next stageID
        End If

        ' Ensures entry 1 exists before it is used as the line style. This grows
        ' DS.SurfaceSettings as a side effect.
        If DS.SurfaceSettings.GetUpperBound(0) = 0 Then
            'void redefine the MyKleiDataSettings whic has actuaLLy already been downsized to one layer
            ReDim Preserve DS.SurfaceSettings(1)
            DS.SurfaceSettings(1).BackColor = Color.White
            DS.SurfaceSettings(1).ForeColor = Color.Magenta
            DS.SurfaceSettings(1).MarkSize = 0
            DS.SurfaceSettings(1).UseBackColor = False
            DS.SurfaceSettings(1).MarkStyle = 0
            DS.SurfaceSettings(1).UseLine = True
            DS.SurfaceSettings(1).MyPen = New Pen(DS.SurfaceSettings(1).ForeColor, 4)
            DS.SurfaceSettings(1).ShowXvalues = False
            DS.SurfaceSettings(1).ShowYvalues = False
        End If

        'make the solid vertical line visible
        DS.SurfaceSettings(1).ForeColor = Color.Magenta
        ' Shifts by half the pen width so the thick line sits on the surface.
        Dim MyYpos As Integer = Yo + DS.SurfaceSettings(1).MyPen.Width / 2

        Dim LCritL As Boolean 'left side Determine if Free Optimized Pressures can be calculated (Rankine and/or Coulomb)
        Dim LCritR As Boolean 'right side
        Dim LCritL2 As Boolean
        Dim LCritR2 As Boolean

        ' PhreaticYco holds surface levels. Left higher than right is the normal case, and the
        ' right side is plugged when its water level exceeds its surface. With equal surfaces,
        ' neither side is flagged.
        If PhreaticYco(0) > PhreaticYco(1) Then
            'normal situation
            If SurfaceLevel(1) > PhreaticYco(1) Then LCritR = True


        ElseIf PhreaticYco(0) < PhreaticYco(1) Then
            'revers situation
            If SurfaceLevel(0) > PhreaticYco(0) Then LCritL = True

        End If

        If DS.UseRightWall Then
            If PhreaticYco(2) > PhreaticYco(3) Then
                If SurfaceLevel(3) > PhreaticYco(3) Then LCritR2 = True
            Else
                If PhreaticYco(3) < PhreaticYco(3) Then
                    If SurfaceLevel(2) > PhreaticYco(2) Then LCritL2 = True
                End If
            End If
        End If

        If LCritL Then DrawDataSeries(g, Xo, MyYpos, DS.SurfaceSettings(1), MyG, DS.Stages(MyN).SurfaceL, -1, MyFontSmall, 1, UseTransparentB, tranLevel)
        DS.Stages(MyN).WaterIsPluggedLeft = LCritL
        DS.Stages(MyN).WaterIsPluggedRight = LCritR


        If Not DS.UseRightWall Then
            'draw the vertical solid line at the right side of the model
            If LCritR Then DrawDataSeries(g, Xo, MyYpos, DS.SurfaceSettings(1), MyG, DS.Stages(MyN).SurfaceR, -1, MyFontSmall, 1, UseTransparentB, tranLevel)


        Else
            'draw the vertical solid line at the right side of the inner compartment
            DS.StagesR(MyN).WaterIsPluggedRight = LCritR2
            If LCritR2 Then DrawDataSeries(g, Xo, MyYpos, DS.SurfaceSettings(1), MyG, DS.StagesR(MyN).SurfaceR, -1, MyFontSmall, 1, UseTransparentB, tranLevel)

            'draw the vertical solid line at the left side of the inner compartment
            If LCritR Or LCritL Then
                ' The inner compartment's left side counts as plugged when either side of the
                ' first wall is.
                DS.StagesR(MyN).WaterIsPluggedLeft = True
                DrawDataSeries(g, Xo, MyYpos, DS.SurfaceSettings(1), MyG, DS.Stages(MyN).SurfaceR, -1, MyFontSmall, 1, UseTransparentB, tranLevel)
            End If

        End If


LblErr:
    End Sub


    ''' <summary> determine the validity of the lining assumption for each stage undependent of any painting activity </summary>
    ''' <remarks></remarks>
    Public Sub Pass_LininingBooleansOnModeL(ByRef DS As DesignSection)

        ' Each stage is handled independently. A failing stage keeps whatever flags it reached.
        Dim MyN As Integer

        For MyN = 0 To DS.Stages.GetUpperBound(0)
            Try
                Pass_LiningBooleansOnModel(DS, MyN)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary> set the Slab Field Stresses depending on Lining and Hydraulic Characteristics inside Stage </summary>
    ''' <remarks></remarks>
    Public Sub Pass_LiningBooleansOnModel(ByRef DS As DesignSection, ByRef MyN As Integer)


        ' Same decision as Draw_LiningEffectOnModel, without drawing. Keep both in step.
        On Error GoTo LblErr

        DS.Stages(MyN).WaterIsPluggedLeft = False
        DS.Stages(MyN).WaterIsPluggedRight = False

        If DS.UseRightWall Then
            DS.StagesR(MyN).WaterIsPluggedLeft = False
            DS.StagesR(MyN).WaterIsPluggedRight = False
        End If

        If DS.Water(0).UseLining(MyN) = False Then
            Exit Sub
        End If

        Dim PhreaticYco(3) As Double
        Dim PhreaticXco(3) As Double
        Dim SurfaceLevel(3) As Double

        Dim stageIDmax As Integer
        Dim stageID As Integer

        stageIDmax = 1
        PhreaticYco(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y
        PhreaticYco(1) = DS.Stages(MyN).SurfaceR(0).Y
        If DS.UseRightWall Then
            PhreaticYco(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
            PhreaticYco(3) = DS.StagesR(MyN).SurfaceR(0).Y
            stageIDmax = 3
        End If

        If DS.Water(0).UseCustomSurface(MyN) = False Then

            SurfaceLevel(0) = DS.Water(0).Z(MyN)
            SurfaceLevel(1) = DS.Water(0).Zexc(MyN)

            If DS.UseRightWall Then
                SurfaceLevel(2) = DS.Water(1).Z(MyN)
                SurfaceLevel(3) = DS.Water(1).Zexc(MyN)
            End If

        Else
            PhreaticXco(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).X
            PhreaticXco(1) = DS.Stages(MyN).SurfaceR(0).X
            If DS.UseRightWall Then
                PhreaticXco(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).X
                PhreaticXco(3) = DS.StagesR(MyN).SurfaceR(0).X
            End If


            For stageID = 0 To stageIDmax
                SurfaceLevel(stageID) = DS.Water(0).CustomSurface(MyN).Y_Surface(PhreaticXco(stageID))
            Next stageID
        End If

        Dim LCritL As Boolean 'left side Determine if Free Optimized Pressures can be calculated (Rankine and/or Coulomb)
        Dim LCritR As Boolean 'right side
        Dim LCritL2 As Boolean
        Dim LCritR2 As Boolean

        If PhreaticYco(0) > PhreaticYco(1) Then
            'normal situation
            If SurfaceLevel(1) > PhreaticYco(1) Then LCritR = True


        ElseIf PhreaticYco(0) < PhreaticYco(1) Then
            'revers situation
            If SurfaceLevel(0) > PhreaticYco(0) Then LCritL = True

        End If

        If DS.UseRightWall Then
            If PhreaticYco(2) > PhreaticYco(3) Then
                If SurfaceLevel(3) > PhreaticYco(3) Then LCritR2 = True
            Else
                If PhreaticYco(3) < PhreaticYco(3) Then
                    If SurfaceLevel(2) > PhreaticYco(2) Then LCritL2 = True
                End If
            End If
        End If

        DS.Stages(MyN).WaterIsPluggedLeft = LCritL
        DS.Stages(MyN).WaterIsPluggedRight = LCritR

        If DS.UseRightWall = False Then
            'do not set
        Else
            DS.StagesR(MyN).WaterIsPluggedRight = LCritR2
            If LCritR Or LCritL Then DS.StagesR(MyN).WaterIsPluggedLeft = True

        End If


LblErr:
    End Sub

    Public Sub Check_LiningFieldStresses(ByRef MyN As Integer, ByRef DS As DesignSection)

        '-------->>>>>check the field stresses at each side (pressure and resistance). If one of them is smaller than the field stresses 
        '-------->>>>>caused by the water pressure, it is assumed that the water pressure side is dominated by an external water 
        '-------->>>>by high pressure side and low pressure side for both sides 

        'DEFINITION OF ARRAYS (orderd from left to right)
        '0: Left side (could be resistance side or pressure side)
        '1: Right side (could be pressure side of resistance side
        '2: Left side (= pressure side) in retaining wall in case of UseRightWall=true
        '3: Right side (=Left pressure side)' if UseRightWall=true

        '20.06.2013 upgraded to twee retaining walls "1 compartment"

        'initialize local variables
        Dim SigD(3) As Double 'Schuifspanning onderkant/bovenkant sleuf, denk ik. .
        Dim QField(3) As Double 'Sm>Qfield=tSm
        Dim xSlab(3) As Double ' x-coordinate of canter of slab 
        Dim zSlab(3) As Double ' z-coordinate of cneter of slab
        Dim zWaterSurfaceMax(3) As Double
        Dim QWater(3) As Double
        Dim DsWater(3) As Double


        Dim hydRatioMin As Double = 1.25 ' as defined 

        Dim iSlab(3) As Integer
        Dim iw As Integer
        Dim iWatercharacteristic As Integer = 1
        ' gammaW is a Double, so the unit weight keeps its fraction, for example 9.81 stays 9.81.
        Dim gammaW As Double

        'initialize gammaW at tempWstring.g * MyI.ConvG
        gammaW = DS.Water(0).g * DS.ProjectInfo.ConvG

        'calculate coordinates of each end of the slab and the absolute stresses
        xSlab(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).X
        xSlab(1) = DS.Stages(MyN).SurfaceR(0).X
        If DS.UseRightWall Then
            xSlab(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).X
            xSlab(3) = DS.StagesR(MyN).SurfaceR(0).X
        End If

        zSlab(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y
        zSlab(1) = DS.Stages(MyN).SurfaceR(0).Y
        If DS.UseRightWall Then
            zSlab(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
            zSlab(3) = DS.StagesR(MyN).SurfaceR(0).Y
            iWatercharacteristic = 3
        End If

        If DS.Water(0).UseCustomSurface(MyN) = False Then

            zWaterSurfaceMax(0) = DS.Water(0).Z(MyN)
            zWaterSurfaceMax(1) = DS.Water(0).Zexc(MyN)

            If DS.UseRightWall Then
                zWaterSurfaceMax(2) = DS.Water(1).Z(MyN)
                zWaterSurfaceMax(3) = DS.Water(1).Zexc(MyN)
            End If

        Else
            xSlab(0) = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).X
            xSlab(1) = DS.Stages(MyN).SurfaceR(0).X
            If DS.UseRightWall Then
                xSlab(2) = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).X
                xSlab(3) = DS.StagesR(MyN).SurfaceR(0).X
            End If


            For iw = 0 To iWatercharacteristic
                zWaterSurfaceMax(iw) = DS.Water(0).CustomSurface(MyN).Y_Surface(xSlab(iw))
            Next iw
        End If

        'determine field stresses for each slab end 
        If DS.Stages(MyN).WaterIsPluggedLeft = True Then
            SigD(0) = Slab_VerticalStressAtXZ(MyN, xSlab(0), zSlab(0), DS, SoilCodes(0))
            QField(0) = QfieldSuchargesAtX(MyN, xSlab(0), DS.Surcharges)
            ' The water load on a plugged slab end uses the higher water level of that wall's two
            ' sides. Below the slab it is 0. Example: 1.5 m above zSlab with gammaW=10 gives 15.
            DsWater(0) = Math.Max(zWaterSurfaceMax(0), zWaterSurfaceMax(1))
            QWater(0) = Math.Max((DsWater(0) - zSlab(0)) * gammaW, 0)
        End If

        If DS.Stages(MyN).WaterIsPluggedRight = True Then
            SigD(1) = Slab_VerticalStressAtXZ(MyN, xSlab(1), zSlab(1), DS, SoilCodes(0))
            QField(1) = QfieldSuchargesAtX(MyN, xSlab(1), DS.Surcharges)
            DsWater(1) = Math.Max(zWaterSurfaceMax(0), zWaterSurfaceMax(1))
            QWater(1) = Math.Max((DsWater(1) - zSlab(1)) * gammaW, 0)
        End If

        If DS.UseRightWall Then
            If DS.StagesR(MyN).WaterIsPluggedLeft = True Then
                SigD(2) = Slab_VerticalStressAtXZ(MyN, xSlab(2), zSlab(2), DS, SoilCodes(0))
                QField(2) = QfieldSuchargesAtX(MyN, xSlab(2), DS.Surcharges)
                DsWater(2) = Math.Max(zWaterSurfaceMax(2), zWaterSurfaceMax(3))
                QWater(2) = Math.Max((DsWater(2) - zSlab(2)) * gammaW, 0)
            End If

            If DS.StagesR(MyN).WaterIsPluggedRight = True Then
                SigD(3) = Slab_VerticalStressAtXZ(MyN, xSlab(3), zSlab(3), DS, SoilCodes(0))
                QField(3) = QfieldSuchargesAtX(MyN, xSlab(3), DS.Surcharges)
                DsWater(3) = Math.Max(zWaterSurfaceMax(2), zWaterSurfaceMax(3))
                QWater(3) = Math.Max((DsWater(3) - zSlab(3)) * gammaW, 0)
            End If

        End If


    End Sub

End Module
