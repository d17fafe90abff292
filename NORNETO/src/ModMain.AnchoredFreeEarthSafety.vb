Imports System.Math

Partial Module ModMain
    ''' <summary>
    ''' Sets the earth pressure on the non-driving face of node i so that it balances the net
    ''' load wi/wj, capped by the limit passed in spRI/spRJ or spLI/spLJ. The driving face is
    ''' copied unchanged from the sa arrays. Only Dr_Side -1 and 1 write anything; any other
    ''' value leaves the wall untouched.
    ''' </summary>
    Public Sub Place_RsoilAtIforW(ByVal MyN As Integer, ByRef MyW As Wall, ByVal i As Integer, ByRef wi As Double, ByRef wj As Double, ByVal ELpass As Double, ByVal Dr_Side As Integer, ByRef saLI() As Double, ByRef saLJ() As Double, ByRef spLI() As Double, ByRef spLJ() As Double, ByRef saRI() As Double, ByRef saRJ() As Double, ByRef spRI() As Double, ByRef spRJ() As Double)
        Dim SAI As Double, SPI As Double, SAI_DR As Double, SPI_DR As Double
        Dim SAJ As Double, SPJ As Double, SAJ_DR As Double, SPJ_DR As Double
        Dim elevSI As Double
        If Dr_Side = -1 Then
            elevSI = MyW.EL(i)
            If elevSI > ELpass Then
                'Both I & J are above the ELpass
                SAI = MyW.S : SAI_DR = MyW.S : SPI = MyW.S : SPI_DR = MyW.S : SAJ = MyW.S : SPJ = MyW.S
            ElseIf elevSI = ELpass Then
                'I is at the El, J Below the ELpass
                SAI = MyW.S : SAI_DR = MyW.Sact : SPI = MyW.S : SPI_DR = MyW.Spass : SAJ = MyW.S : SPJ = MyW.Sact
            ElseIf elevSI < ELpass Then
                'Both I & J are below the ELpass
                SAI = MyW.Sact : SAI_DR = MyW.Sact : SPI = MyW.Spass : SPI_DR = MyW.Spass : SAJ = MyW.Sact : SPJ = MyW.Sact
            End If
        Else 'On RES side
            elevSI = MyW.EL(i)
            If elevSI > ELpass Then
                'Both I & J are above the ELpass
                SAI = MyW.S : SAI_DR = MyW.S : SPI = MyW.S : SPI_DR = MyW.S : SAJ = MyW.S : SPJ = MyW.S
            ElseIf elevSI = ELpass Then
                'I is at the El, J Below the ELpass
                SAI = MyW.S : SAI_DR = MyW.Spass : SPI = MyW.S : SPI_DR = MyW.Sact : SAJ = MyW.S : SPJ = MyW.Sact
            ElseIf elevSI < ELpass Then
                'Both I & J are below the ELpass
                SAI = MyW.Spass : SAI_DR = MyW.Spass : SPI = MyW.Sact : SPI_DR = MyW.Sact : SAJ = MyW.Sact : SPJ = MyW.Sact
            End If
        End If
        '----------------
        Select Case Dr_Side
            Case -1 'DEEP excavation side
                MyW.SpLI(i).R(MyN) = saLI(i)
                MyW.SpLJ(i).R(MyN) = saLJ(i)

                ' Solves SpRI * SPI = |wi| + SpLI * SAI for SpRI. Example: wi = -20, SpLI =
                ' 10, SAI = SPI = 1 gives 30, and Min then lowers it to spRI(i) if that is
                ' smaller.
                MyW.SpRI(i).R(MyN) = (Abs(wi) + (MyW.SpLI(i).R(MyN) * SAI)) / SPI
                MyW.SpRI(i).R(MyN) = Min(MyW.SpRI(i).R(MyN), spRI(i))

                MyW.SpRJ(i).R(MyN) = (Abs(wj) + (MyW.SpLJ(i).R(MyN) * SAI)) / SPI
                MyW.SpRJ(i).R(MyN) = Min(MyW.SpRJ(i).R(MyN), spRJ(i))
            Case 1 'DEEP resisting side
                MyW.SpRI(i).R(MyN) = saRI(i)
                MyW.SpRJ(i).R(MyN) = saRJ(i)

                ' Mirror of the -1 case: the left face is solved so that it balances |w| plus
                ' the right face.
                MyW.SpLI(i).R(MyN) = (Abs(wi) + (MyW.SpRI(i).R(MyN) * SPI)) / SAI
                MyW.SpLI(i).R(MyN) = Min(MyW.SpLI(i).R(MyN), spLI(i))

                MyW.SpLJ(i).R(MyN) = (Abs(wj) + (MyW.SpRJ(i).R(MyN) * SPI)) / SAI
                MyW.SpLJ(i).R(MyN) = Min(MyW.SpLJ(i).R(MyN), spLJ(i))
        End Select

    End Sub

    ''' <summary>
    ''' Builds the net load at the top (wi) and bottom (wj) of each element from i1 to i2
    ''' inclusive: left soil plus surcharge and EQ terms, minus right soil, then water.
    ''' </summary>
    Public Sub Place_TotalPresI1toI2(ByVal MyN As Integer, ByRef MyW As Wall, ByVal i1 As Integer, ByVal i2 As Integer, ByRef wi() As Double, ByRef wj() As Double, ByVal ELpass As Double, ByVal Dr_Side As Integer, ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean) 'on Excav Side
        Dim SAI As Double, SPI As Double, SAI_DR As Double, SPI_DR As Double
        Dim SAJ As Double, SPJ As Double, SAJ_DR As Double, SPJ_DR As Double
        Dim elevSI As Double
        Dim i As Integer
        Dim temp_WaterDR As Double, temp_WaterRES As Double
        ' The water factors are swapped for a positive Dr_Side, so WaterFDR always multiplies
        ' the pressure on the driving side (left for Dr_Side <= 0, right otherwise).
        If Dr_Side <= 0 Then
            temp_WaterDR = WaterFDR : temp_WaterRES = WaterFRES
        Else
            temp_WaterDR = WaterFRES : temp_WaterRES = WaterFDR
        End If

        '--
        Dim temp_Pnet As Double
        '--
        For i = i1 To i2
            If Dr_Side = -1 Then
                elevSI = MyW.EL(i)
                If elevSI > ELpass Then
                    'Both I & J are above the ELpass
                    SAI = MyW.S : SAI_DR = MyW.S : SPI = MyW.S : SPI_DR = MyW.S : SAJ = MyW.S : SPJ = MyW.S : SAJ_DR = MyW.S : SPJ_DR = MyW.S
                ElseIf elevSI = ELpass Then
                    'I is at the El, J Below the ELpass
                    SAI = MyW.S : SAI_DR = MyW.Sact : SPI = MyW.S : SPI_DR = MyW.Spass : SAJ = MyW.S : SPJ = MyW.Swater : SAJ_DR = MyW.S : SPJ_DR = MyW.Sact
                ElseIf elevSI < ELpass Then
                    'Both I & J are below the ELpass
                    SAI = MyW.Sact : SAI_DR = MyW.Sact : SPI = MyW.Spass : SPI_DR = MyW.Spass : SAJ = MyW.Swater : SPJ = MyW.Swater : SAJ_DR = MyW.Sact : SPJ_DR = MyW.Sact
                End If
            Else
                elevSI = MyW.EL(i)
                If elevSI > ELpass Then
                    'Both I & J are above the ELpass
                    SAI = MyW.S : SAI_DR = MyW.S : SPI = MyW.S : SPI_DR = MyW.S : SAJ = MyW.S : SPJ = MyW.S : SAJ_DR = MyW.S : SPJ_DR = MyW.S
                ElseIf elevSI = ELpass Then
                    'I is at the El, J Below the ELpass
                    SAI = MyW.S : SAI_DR = MyW.Spass : SPI = MyW.S : SPI_DR = MyW.Sact : SAJ = MyW.S : SPJ = MyW.Swater : SAJ_DR = MyW.S : SPJ_DR = MyW.Sact
                ElseIf elevSI < ELpass Then
                    'Both I & J are below the ELpass
                    SAI = MyW.Spass : SAI_DR = MyW.Spass : SPI = MyW.Sact : SPI_DR = MyW.Sact : SAJ = MyW.Swater : SPJ = MyW.Swater : SAJ_DR = MyW.Sact : SPJ_DR = MyW.Sact
                End If
            End If

            wi(i) = SAI * MyW.SpLI(i).R(MyN) + SAJ_DR * MyW.QpresI(i, MyN) _
                   - MyW.SpRI(i).R(MyN) * SPI + SAJ_DR * MyW.EQI(i, MyN)
            wj(i) = SAI_DR * MyW.SpLJ(i).R(MyN) + SPJ_DR * MyW.QpresJ(i, MyN) _
                   - MyW.SpRJ(i).R(MyN) * SPI_DR + SPJ_DR * MyW.EQJ(i, MyN)

            If UseNetWaterPressureMethodB = False Then
                wi(i) += SAJ * (temp_WaterDR * MyW.WpresL(i, MyN) _
                               - temp_WaterRES * MyW.WpresR(i, MyN))
                wj(i) += SPJ * (temp_WaterDR * MyW.WpresL(i, MyN) _
                               - temp_WaterRES * MyW.WpresR(i, MyN))
            Else
                ' Method B factors the net water difference once: by the driving factor when
                ' it pushes from the driving side and by the resisting factor otherwise.
                ' Example with Dr_Side -1: WpresL 50, WpresR 30 and WaterFDR 1.2 give 24. A
                ' zero difference stays zero.
                temp_Pnet = (MyW.WpresL(i, MyN)) - (MyW.WpresR(i, MyN))
                If Dr_Side <= 0 Then
                    If temp_Pnet > 0 Then
                        temp_Pnet *= WaterFDR
                    ElseIf temp_Pnet < 0 Then
                        temp_Pnet *= WaterFRES
                    End If
                Else
                    If temp_Pnet < 0 Then
                        temp_Pnet *= WaterFDR
                    ElseIf temp_Pnet > 0 Then
                        temp_Pnet *= WaterFRES
                    End If
                End If
                wi(i) += SAJ * temp_Pnet
                wj(i) += SPJ * temp_Pnet
            End If 'UseNetWaterPressureMethodB
        Next i
    End Sub

    ''' <summary>
    ''' Integrates the load trapezoid of each element, wj(i-1) at the upper node and wi(i) at
    ''' the lower node, and adds the node loads QL and FX from i1+1 to i2. Example: wj(i-1) = 10
    ''' and wi(i) = 20 over 2 units of elevation give 30. Returns 0 when i2 &lt;= i1.
    ''' </summary>
    Public Function Total_F_i1toi2(ByVal MyN As Integer, ByRef MyW As Wall, ByVal i1 As Integer, ByVal i2 As Integer, ByRef wi() As Double, ByRef wj() As Double, ByRef QL() As Double, ByRef FX() As Double) As Double
        Dim i As Integer
        Total_F_i1toi2 = 0
        For i = i1 + 1 To i2
            Total_F_i1toi2 += ((wi(i) + wj(i - 1)) * (MyW.EL(i - 1) - MyW.EL(i))) / 2
            Total_F_i1toi2 += QL(i) + FX(i)
        Next i
    End Function

    ''' <summary>
    ''' Passive factor of safety: resisting over driving force summed from i1 to i2. The
    ''' positive part of QL is added to the driving sum and the negative part to the resisting
    ''' sum. Returns 1000 when the driving sum is zero. i1 and i2 are Double and are rounded to
    ''' Integer when used as loop bounds and indices.
    ''' </summary>
    Function Cant_FS_PAS(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall, ByRef QL() As Double, ByVal i1 As Double, ByVal i2 As Double, ByRef ReqToe As Double, ByRef WaterFDR As Double, ByRef WaterFRES As Double, ByVal UseNetWaterMethodB As Boolean, ByRef FXdrive As Double, ByRef FXresist As Double) As Double
        FXdrive = 0 : FXresist = 0
        Dim i As Integer, tempCant_FS_PAS As Double
        Dim sumMdr(MyW.Nd) As Double
        Dim sumMres(MyW.Nd) As Double
        Dim MULT As Double
        Dim wiDR(MyW.Nd) As Double : Dim wjDR(MyW.Nd) As Double : Dim wiRES(MyW.Nd) As Double : Dim wjRES(MyW.Nd) As Double
        Dim QsigDr(MyW.Nd) As Double
        Dim QsigRES(MyW.Nd) As Double

        If DR_Side <= 0 Then
            Place_SidePres(MyN, MyW, wiDR, wjDR, MyW.EL(MyW.iExc(MyN)), DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Place_SidePresRES(MyN, MyW, wiRES, wjRES, MyW.EL(MyW.iExc(MyN)), 1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            '-- place arbitrary q
            For i = 0 To MyW.Nd
                QsigDr(i) = Max(QL(i), 0) 'I do not fully know how to handle the hydrostratic water with the arbitrary q , so here I am fully capturing the sig water....
                'using a bulk factor of 1 on the surcharges may not fully show the effect of the water on the batters....
                QsigRES(i) = Min(QL(i), 0)
            Next i
            ' The running sums start from the zero entry at i1, so sumMdr(i2) holds the total
            ' from i1 to i2.
            For i = i1 + 1 To i2
                sumMres(i) = sumMres(i - 1) + ((wjRES(i) + wiRES(i - 1)) * (MyW.EL(i - 1) - MyW.EL(i))) / 2 + QsigRES(i)
                sumMdr(i) = sumMdr(i - 1) + ((wjDR(i) + wiDR(i - 1)) * (MyW.EL(i - 1) - MyW.EL(i))) / 2 + QsigDr(i)
            Next i
        Else
            Place_SidePres(MyN, MyW, wiDR, wjDR, MyW.EL(MyW.iExc(MyN)), DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Place_SidePresRES(MyN, MyW, wiRES, wjRES, MyW.EL(MyW.iExc(MyN)), -1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            '-- place arbitrary q
            For i = 0 To MyW.Nd
                QsigDr(i) = Max(QL(i), 0) 'I do not fully know how to handle the hydrostratic water with the arbitrary q , so here I am fully capturing the sig water....
                'using a bulk factor of 1 on the surcharges may not fully show the effect of the water on the batters....
                QsigRES(i) = Min(QL(i), 0)
            Next i
            For i = i1 + 1 To i2
                sumMres(i) = sumMres(i - 1) + ((wjRES(i) + wiRES(i - 1)) * (MyW.EL(i - 1) - MyW.EL(i))) / 2 + QsigRES(i)
                sumMdr(i) = sumMdr(i - 1) + ((wjDR(i) + wiDR(i - 1)) * (MyW.EL(i - 1) - MyW.EL(i))) / 2 + QsigDr(i)
            Next i
        End If
        Try
            If sumMdr(i2) <> 0 Then
                FXdrive = sumMdr(i2) : FXresist = sumMres(i2)
                tempCant_FS_PAS = sumMres(i2) / sumMdr(i2)
            ElseIf sumMdr(i2) = 0 And sumMres(i2) <> 0 Then
                tempCant_FS_PAS = 1000
            Else
                tempCant_FS_PAS = 1000
            End If
        Catch ex As Exception

        End Try
        ' ReqToe is set at the first node at or below the excavation where the resisting sum
        ' has caught up with the driving sum. When the factor is not positive, ReqToe keeps
        ' its incoming value.
        If tempCant_FS_PAS > 0 Then
            For i = MyW.iExc(MyN) To MyW.Nd
                If sumMres(i) >= sumMdr(i) Then
                    ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(i) 'place reqToe
                    Exit For
                End If
            Next i
            ' A For loop that ends without Exit For leaves i at MyW.Nd + 1, or at its start
            ' value when that already exceeds Nd, so this means no node qualified.
            If i > MyW.Nd Then
                ReqToe = -1
            End If
        End If
        Cant_FS_PAS = tempCant_FS_PAS
    End Function

    ''' <summary>
    ''' Toe-rotation factor of safety from the absolute moments of driving and resisting loads
    ''' about node i_SP. ST.ToeFSrot_Mdr and ST.ToeFSrot_Mres keep the moments of the last
    ''' evaluation with a nonzero driving moment.
    ''' </summary>
    Function Cant_Toe_ROT(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByVal DR_Side As Integer, ByVal i_SP As Integer, ByRef QL() As Double, ByVal Elpass As Double, ByRef ReqToe As Double, ByRef WaterFDR As Double, ByRef WaterFRES As Double, ByVal UseNetWaterMethodB As Boolean) As Double
        Dim i As Integer, tempCant_Toe_ROT As Double 'for toe rotational FS
        Dim MomTopDR As Double : Dim MomTopRes As Double
        Dim MULT As Double
        Dim wiDR(MyW.Nd) As Double : Dim wjDR(MyW.Nd) As Double : Dim wiRES(MyW.Nd) As Double : Dim wjRES(MyW.Nd) As Double
        Dim QsigDr(MyW.Nd) As Double
        Dim QsigRES(MyW.Nd) As Double

        ST.ToeFSrot_Mdr = 0 : ST.ToeFSrot_Mres = 0

        ' For Dr_Side 1 the positive part of QL is paired with wiRES/wjRES and the negative
        ' part with wiDR/wjDR, the reverse of the -1 case.
        If DR_Side = -1 Then '-side excav
            Place_SidePres(MyN, MyW, wiDR, wjDR, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Place_SidePresRES(MyN, MyW, wiRES, wjRES, Elpass, 1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            '-- place arbitrary q
            For i = 0 To MyW.Nd
                QsigDr(i) = Max(QL(i), 0) 'I do not fully know how to handle the hydrostratic water with the arbitrary q , so here I am fully capturing the sig water....
                'using a bulk factor of 1 on the surcharges may not fully show the effect of the water on the batters....
                QsigRES(i) = Min(QL(i), 0)
            Next i
            MomTopDR = Mtop_about_i(i_SP, 0, MyW, QsigDr, wiDR, wjDR, 0, -1)
            MomTopDR = Abs(MomTopDR)
            MomTopRes = Mtop_about_i(i_SP, 0, MyW, QsigRES, wiRES, wjRES, 0, 1)
            MomTopRes = Abs(MomTopRes)
        Else
            Place_SidePres(MyN, MyW, wiDR, wjDR, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Place_SidePresRES(MyN, MyW, wiRES, wjRES, Elpass, -1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            '-- place arbitrary q
            For i = 0 To MyW.Nd
                QsigDr(i) = Max(QL(i), 0) 'I do not fully know how to handle the hydrostratic water with the arbitrary q , so here I am fully capturing the sig water....
                'using a bulk factor of 1 on the surcharges may not fully show the effect of the water on the batters....
                QsigRES(i) = Min(QL(i), 0)
            Next i
            'call with  dr_side   =-1 for corr Mres, and dr_side =1 for Mdr....
            MomTopDR = Mtop_about_i(i_SP, 0, MyW, QsigRES, wiDR, wjDR, 0, 1)
            MomTopDR = Abs(MomTopDR)
            MomTopRes = Mtop_about_i(i_SP, 0, MyW, QsigDr, wiRES, wjRES, 0, -1)
            MomTopRes = Abs(MomTopRes)
        End If
        Try
            If MomTopDR <> 0 Then
                ST.ToeFSrot_Mdr = MomTopDR : ST.ToeFSrot_Mres = MomTopRes
                tempCant_Toe_ROT = MomTopRes / MomTopDR
            ElseIf MomTopDR = 0 And MomTopRes <> 0 Then
                tempCant_Toe_ROT = 1000
            Else
                tempCant_Toe_ROT = 1000
            End If
        Catch ex As Exception

        End Try
        'call with recorrected cut length, then determine the ReqToe
        If tempCant_Toe_ROT > 0 Then 'have to re-set cut length:
            ' Re-evaluates with the cut starting at node i. Mtop_about_i sums only the nodes
            ' above i_SP, so once i reaches i_SP both moments are 0, tempFS becomes 1000 and
            ' the loop stops there at the latest.
            For i = MyW.iExc(MyN) To MyW.Nd
                If DR_Side = -1 Then
                    MomTopDR = Mtop_about_i(i_SP, i, MyW, QsigDr, wiDR, wjDR, 0, -1)
                    MomTopDR = Abs(MomTopDR)
                    MomTopRes = Mtop_about_i(i_SP, i, MyW, QsigRES, wiRES, wjRES, 0, 1)
                    MomTopRes = Abs(MomTopRes)
                Else
                    MomTopDR = Mtop_about_i(i_SP, i, MyW, QsigRES, wiDR, wjDR, 0, 1)
                    MomTopDR = Abs(MomTopDR)
                    MomTopRes = Mtop_about_i(i_SP, i, MyW, QsigDr, wiRES, wjRES, 0, -1)
                    MomTopRes = Abs(MomTopRes)
                End If
                ' Every path below assigns tempFS, so no value carries over from the previous
                ' iteration.
                Dim tempFS As Double
                Try
                    If MomTopDR <> 0 Then
                        tempFS = MomTopRes / MomTopDR
                        ST.ToeFSrot_Mdr = MomTopDR : ST.ToeFSrot_Mres = MomTopRes
                    ElseIf MomTopDR = 0 And MomTopRes <> 0 Then
                        tempFS = 1000
                    Else
                        tempFS = 1000
                    End If
                Catch ex As Exception

                End Try
                ' The first cut whose factor reaches 1 defines ReqToe as its depth below the
                ' excavation level.
                If tempFS >= 1 Then
                    ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(i)
                    Exit For
                End If
            Next i
            If i > MyW.Nd Then
                ReqToe = -1
            End If
        End If
        '--
        Cant_Toe_ROT = tempCant_Toe_ROT
    End Function

    ''' <summary>
    ''' Copies the element loads of stage MyN onto the wall, with WIL/WJL holding the same loads
    ''' divided by MyW.S. Any exception is swallowed, leaving the nodes copied so far.
    ''' </summary>
    Public Sub Pass_WL_ToWall(ByRef MyW As Wall, ByRef MyN As Integer, ByRef WI() As Double, ByRef WJ() As Double)
        Dim i As Integer
        Try

            For i = 0 To WI.GetUpperBound(0)
                MyW.WI(i, MyN) = WI(i)
                MyW.WJ(i, MyN) = WJ(i)
                MyW.WIL(i, MyN) = WI(i) / MyW.S
                MyW.WJL(i, MyN) = WJ(i) / MyW.S
            Next i
            ' The bottom node carries no WJL.
            MyW.WJL(WI.GetUpperBound(0), MyN) = 0
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Anch_Conventional(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MySP As Support, ByRef MYST As Stage, ByVal MyGWT As GroundWater, ByRef MyB As Boring, ByVal Dr_Side As Integer, ByVal Rs_Side As Integer, ByRef MyU As Integer, ByVal Windex As Integer, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef MySpaceS As String)

        'this is design for a basal top support:
        'calculate: capacity....:
        '         : Perform Anch_Design.....
        '1) check for fixed or free earth and call th proper routine here....
        'Same step must also be taken for the free earth case....

        If MYST.FixedEarth = True Then
            ' MYST is ByRef, so FreeEarth stays True on the caller's stage after this call.
            MYST.FreeEarth = True 'temporarily set the free earth to check anch support when temp... analyze is false...
        End If
        If MYST.FreeEarth = True Then 'use an analogous approach:
            Anch_FreeEarth(MyN, MyW, MySP, MYST, MyGWT, MyB, Dr_Side, Rs_Side, MyU, Windex, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
        End If
    End Sub

    ''' <summary>
    ''' Free-earth analysis with one support: loads, support reaction, shear, moment, slope and
    ''' deflection for stage MyN.
    ''' </summary>
    Public Sub Anch_FreeEarth(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MySP As Support, ByRef MyST As Stage, ByRef MyGWT As GroundWater, ByRef MyB As Boring, ByVal Dr_Side As Integer, ByVal Rs_Side As Integer, ByRef MyU As Integer, ByVal Windex As Integer, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef MySpaceS As String)

        Dim VI(MyW.Nd) As Double
        Dim VJ(MyW.Nd) As Double
        Dim TempXX(MyW.Nd) As Double
        Dim dxDs(MyW.Nd) As Double
        Dim QL(MyW.Nd) As Double
        Dim WI(MyW.Nd) As Double
        Dim WJ(MyW.Nd) As Double

        Dim ELsur As Double        'place Load at elev of top of wall unless it is FEM..
        Dim El_DepthMax_i As Double
        Dim ToeI As Double         'need to find max force on anchor....

        Dim iExcav As Integer
        Dim SL As Integer, SR As Integer
        Dim m As Integer, n As Integer

        Dim iMstage As Integer = 0, iSlice As Integer

        Dim ToeL As Double
        Dim ShearResult As Double, MomentResult As Double
        Dim Mom(MyW.Nd) As Double
        Dim an(MyW.Nd) As Double
        Dim dx(MyW.Nd) As Double
        Dim SPY As Double

        For n = 0 To MyW.Nd
            dxDs(n) = 0
            TempXX(n) = 0
        Next n
        SL = MyST.SurfaceL.GetUpperBound(0)
        ' Loads are placed from the lower of the left surface's last point and the right
        ' surface's first point.
        ELsur = Min(MyST.SurfaceL(SL).Y, MyST.SurfaceR(0).Y)
        iExcav = Find_iAtEL(MyW, MySP.Z)
        Try
            ' With the support at node 0 this index is -1; the exception is swallowed and
            ' El_DepthMax_i stays 0.
            El_DepthMax_i = MyW.EL(iExcav - 1) 'The elev of the top support
        Catch ex As Exception

        End Try
        SL = MyW.iSur(MyN) : SR = MyW.iExc(MyN)
        'here also the value of the T is used to define the pline at the top of the wall to represent the effects of the Sig water

        Place_LineLoadQ(MyN, QL, MyW, MyST, MyGWT, MyB, ELsur, Dr_Side, Windex, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)


        Place_TotalPres(MyN, MyW, WI, WJ, ELsur, Dr_Side, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod)
        'here call this routine to pass the values to the wall....
        Pass_WL_ToWall(MyW, MyN, WI, WJ)
        ' First pass without the support reaction. From it only Mom(iExcav), the moment at the
        ' support node, is used.
        ShearResult = Place_Shear(MyN, MyW, VI, VJ, WI, WJ, QL, TempXX)
        MomentResult = CDbl(Place_Moment(MyN, MyW, Mom, VI, VJ, WI, WJ, QL))

        'decide what to do if Mbot is less than zero...free earth will apply only if the Mbot > 0 else,
        'call routine Exit_FreeEarth....

        '------------------------------------------------
        Dim Mt As Double = Mom(iExcav)
        If iMstage = 0 Then  'put all forces above ToeL into the distributed load at MBot...
            ' iMstage starts at 0, so this always runs once. iSlice is the node where the
            ' moment returns to zero below the excavation, or -1 when none is found.
            iSlice = i_MBot(iExcav, MyW.iExc(MyN), MyW, QL, WI, WJ, Mt, Dr_Side) 'as this is the last stage the Load under The st is permanent (live not added later ) like dredgeline stages....
            iMstage = iMstage + 1
        End If
        Try
            'for super Stab purposes, after computing the support position
            If MySP.WallIndexEnd < 0 Then
                SPY *= (Cos(MySP.Angle * Math.PI / 180)) / Abs(Cos(MySP.Angle * Math.PI / 180)) ' to pass the shear in x location
            End If
        Catch ex As Exception

        End Try

        If iSlice < 0 Then 'the root has failed...
            MyST.HasFailed = True
            ' With no zero-moment node, the support takes the whole shear at the toe and the
            ' stage is marked failed.
            SPY = VI(MyW.Nd)
            MyST.ReqToe = -1
            'now for the debugging...the var spy repesents the wall load (w + rsoil) not the point support....

            QL(iExcav) -= SPY 'Apply the support reaction...
            Place_SupportReaction(MyN, MySP, MyW.S, SPY, Dr_Side, Windex)
        Else
            MyST.HasFailed = False
            SPY = VI(iSlice)
            ' Subtracting the reaction from the node load at the support makes the second
            ' shear and moment pass include it.
            QL(iExcav) -= SPY 'Apply the support reaction...
            ' Depth of iSlice below the excavation level. FS_Toe_MULTI may overwrite it
            ' further down.
            MyST.ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(iSlice)
            Place_SupportReaction(MyN, MySP, MyW.S, SPY, Dr_Side, Windex)

        End If

        ShearResult = Place_Shear(MyN, MyW, VI, VJ, WI, WJ, QL, TempXX) ' place q-eall onto Vall
        MomentResult = CDbl(Place_Moment(MyN, MyW, Mom, VI, VJ, WI, WJ, QL))

        'here recorrect the moment...
        If MyST.HasFailed = False Then
            Recorrect_Fixed_FEM_M(Mom, MyW, iExcav, iSlice, -Mom(iExcav), 0)
        End If
        'fix the Shear
        'set where the support reaction is zero...
        '(1) force the last iSlice node to 0 shear...ok..
        If MyST.HasFailed = False Then
            Set_Value(0, iSlice, MyW.Nd, Mom)
            Set_Value(0, iSlice, MyW.Nd, VJ)
            ' VI(iSlice) is saved in ToeL and restored after Set_Value, so the toe node keeps
            ' its shear.
            ToeL = VI(iSlice)
            Set_Value(0, iSlice, MyW.Nd, VI)
            VI(iSlice) = ToeL
        End If
        'FORCE ZERO MOMENT ON THE RES SIDE...
        If MyST.HasFailed = False Then
            '(2) force the M on the Res side of the Mcut tp zero...
            If Dr_Side = -1 Then
                ' Below the excavation the moment is clipped to one sign: positive values are
                ' removed for Dr_Side -1 and negative ones for Dr_Side 1.
                For n = MyW.iExc(MyN) + 1 To MyW.Nd
                    If Mom(n) > 0 Then Mom(n) = 0
                Next n
            End If
            If Dr_Side = 1 Then
                For n = MyW.iExc(MyN) + 1 To MyW.Nd
                    If Mom(n) < 0 Then Mom(n) = 0
                Next n
            End If
        End If

        If MyST.HasFailed = False Then
            ' Loads at and below iSlice are cleared before slope and deflection, except when
            ' iSlice is one of the last two nodes.
            If iSlice + 1 < MyW.Nd Then
                WJ(iSlice) = 0
                For n = iSlice + 1 To MyW.Nd
                    WI(n) = 0
                    WJ(n) = 0
                Next n
            End If
        End If
        '6) pass to FS computation in the toe:
        Try
            MyST.Use_FS_PAS = False : MyST.Use_FS_ROT = True
            ' Only the rotational check is used here, and ToeFSpas is fixed at 1. -Mt is the
            ' support moment from the first pass with its sign flipped.
            MyST.ToeFS = FS_Toe_MULTI(MyN, MyW, MyST, Dr_Side, iExcav, QL, MyW.EL(MyW.iExc(MyN)), ToeI, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSrot_Mdr, MyST.ToeFSrot_Mres, -Mt, EchoString, MySpaceS)
            ' If FS_Toe_MULTI throws, ReqToe keeps the value set above.
            MyST.ReqToe = ToeI
            MyST.ToeFSrot = MyST.ToeFS
            MyST.ToeFSpas = 1
        Catch ex As Exception

        End Try
        'pass the The new ToeI to the req toe (the min ToeLength required for equilibrium with Gen option FS)....
        '--
        SetUpWallEI(MyW, MyN, Mom, MyU, DS)
        Place_CantSlope(MyN, MyW, an, Mom, VI, VJ, WI, WJ, QL, DS.ProjectInfo)
        Place_CantDeflections(MyN, MyW, dx, dxDs, an, Mom, VI, VJ, WI, WJ, QL, DS.ProjectInfo)

        'Make the values of deflection of the Slice 0 node 0
        If MyST.HasFailed = False Then
            'if ReqToe is less than the actual Toe, then recorrect the Deflection and Slope.....
            If iExcav < iSlice Then
                ' The deflection is re-aligned only when the zero-moment node lies below the
                ' support.
                Reallign_DX(MyN, MyW, iSlice, iExcav, dx, 0, 0, False, True, False)
            End If
        Else 'since this is a free-earth condition the zero deflection is at the El of the support.......
            'force the deflection at the point of zero deflection, which is the support to zero...
            ToeI = dx(iExcav)
            ' On a failed stage the line is shifted so the deflection at the support node is
            ' zero. ToeI is reused for this offset after its value has gone to ReqToe.
            For m = 0 To MyW.Nd
                dx(m) -= ToeI
            Next m
        End If

        ' Results are stored in column MyN of the wall arrays, one value per node.
        For m = 0 To MyW.Nd
            MyW.M(m, MyN) = Mom(m)
            MyW.VI(m, MyN) = VI(m)
            MyW.VJ(m, MyN) = VJ(m)
            MyW.an(m, MyN) = an(m)
            MyW.dx(m, MyN) = dx(m)
        Next m

    End Sub

    ''' <summary>
    ''' Marches the moment down from node iSP, starting at Mtop. Each element adds a uniform
    ''' part wj(i) acting at mid-length and a triangular part (wi(i+1) - wj(i)) acting at two
    ''' thirds. Example: z = 0, Lj = 2, wj = 10 and wi(i+1) = 16 give 20 + 8 = 28, plus QL(i+1)
    ''' times 2. Returns the node after the first sign change found under iExc, or -1.
    ''' </summary>
    Public Function i_MBot(ByVal iSP As Integer, ByVal iExc As Integer, ByRef MyW As Wall, ByRef QL() As Double, ByRef wi() As Double, ByVal wj() As Double, ByVal Mtop As Double, ByVal DR_Side As Integer) As Integer
        'this routine finds the Mbot, when there is an nonzero moment below it it returns the value of the next slice
        'if Ms0 is negative then fails
        '0) do not exceed incremental negative momnet....
        Dim i As Integer 'counter
        Dim JJ As Integer
        Dim MomPrevLayer As Double, MomNewLayer As Double
        Dim Lj As Double, z As Double
        Dim MbreakI As Integer = -1
        JJ = wi.GetUpperBound(0)
        MomNewLayer = Mtop
        ' With the support at the last node there is no element below it.
        If iSP = MyW.EL.GetUpperBound(0) Then
            MbreakI = -1
            Return MbreakI
        End If

        'Pre-Excav Phase:
        For i = iSP To Max(iExc - 1, iSP)
            z = MyW.EL(iSP) - MyW.EL(i)
            Lj = MyW.EL(i) - MyW.EL(i + 1)
            MomPrevLayer = MomNewLayer
            MomNewLayer -= wj(i) * Lj * (z + (Lj / 2)) + 0.5 * (wi(i + 1) - wj(i)) * Lj * (z + ((2 * Lj) / 3))
            MomNewLayer -= QL(i + 1) * (z + Lj)
        Next i

        ' The sign reached at the excavation (<= 0 for Dr_Side -1, >= 0 for 1) decides whether
        ' the search starts at once or first waits for that sign to appear.
        Dim MbotNeg As Double = MomNewLayer
        Dim Neg_Toward_Iexc_B As Boolean = False
        If DR_Side = -1 Then
            If MbotNeg <= 0 Then Neg_Toward_Iexc_B = True
        Else
            If MbotNeg >= 0 Then Neg_Toward_Iexc_B = True
        End If

        'Post-Excav Phase
        For i = Max(iExc, iSP) To JJ - 1
            z = MyW.EL(iSP) - MyW.EL(i)
            Lj = MyW.EL(i) - MyW.EL(i + 1)
            MomPrevLayer = MomNewLayer
            MomNewLayer -= wj(i) * Lj * (z + (Lj / 2)) + 0.5 * (wi(i + 1) - wj(i)) * Lj * (z + ((2 * Lj) / 3))
            MomNewLayer -= QL(i + 1) * (z + Lj)

            ' A break is accepted only more than one element below iExc, after the moment has
            ' reached that sign and then crossed back.
            If Neg_Toward_Iexc_B = True Then
                If i > iExc Then
                    If DR_Side = -1 Then 'ensure that M NEG is being approached....0
                        If MomNewLayer >= 0 Then
                            If Abs(MomPrevLayer) < Abs(MomNewLayer) Then
                                MbreakI = i + 1
                            Else
                                MbreakI = i + 1
                            End If
                            Return MbreakI
                        End If
                    End If
                    If DR_Side = 1 Then 'ensure that M NEG is being approached....0
                        If MomNewLayer <= 0 Then
                            If Abs(MomPrevLayer) < Abs(MomNewLayer) Then
                                MbreakI = i + 1
                            Else
                                MbreakI = i + 1
                            End If
                            Return MbreakI
                        End If
                    End If
                End If
            Else
                If DR_Side = -1 Then 'ensure that M NEG is being approached....
                    If MomNewLayer <= 0 Then Neg_Toward_Iexc_B = True
                Else
                    If MomNewLayer >= 0 Then Neg_Toward_Iexc_B = True
                End If
            End If
        Next i
        '---------------
        'The following code is meant to catch the situation where there is a high mbot somewhere past the toe, and because the depth is exceeded, an unrealistically
        'high mbot is obtained...
        JJ = wi.GetUpperBound(0)
        ' A second pass from the support without the sign-arming step. It is reached only when
        ' the first pass did not return, and MbreakI stays -1 if it also finds nothing.
        MomNewLayer = Mtop
        For i = iSP To JJ - 1
            z = MyW.EL(iSP) - MyW.EL(i)
            Lj = MyW.EL(i) - MyW.EL(i + 1)
            MomPrevLayer = MomNewLayer
            MomNewLayer -= wj(i) * Lj * (z + (Lj / 2)) + 0.5 * (wi(i + 1) - wj(i)) * Lj * (z + ((2 * Lj) / 3))
            MomNewLayer -= QL(i + 1) * (z + Lj)

            If i > iExc Then
                If DR_Side = -1 Then 'ensure that M NEG is being approached....0
                    If MomNewLayer >= 0 Then
                        If Abs(MomPrevLayer) < Abs(MomNewLayer) Then
                            MbreakI = i + 1
                        Else
                            MbreakI = i + 1
                        End If
                        Exit For
                    End If
                End If
                If DR_Side = 1 Then 'ensure that M NEG is being approached....0
                    If MomNewLayer <= 0 Then
                        If Abs(MomPrevLayer) < Abs(MomNewLayer) Then
                            MbreakI = i + 1
                        Else
                            MbreakI = i + 1
                        End If
                        Exit For
                    End If
                End If
            End If
        Next i
        '-----------------
        i_MBot = MbreakI 'return this value (-1 if The root is Not 'bracketted'
    End Function

    ''' <summary>
    ''' Moment about node iSP of the elements from i0 down to iSP, added to Mtop. z is the
    ''' height of node i above iSP, and the element parts act Lj/2 and 2*Lj/3 below node i. Node
    ''' loads QL(i0) to QL(iSP - 1) are included and QL(iSP) is not. Returns Mtop when i0 &gt;=
    ''' iSP.
    ''' </summary>
    Public Function Mtop_about_i(ByVal iSP As Integer, ByVal i0 As Integer, ByRef MyW As Wall, ByRef QL() As Double, ByRef wi() As Double, ByVal wj() As Double, ByVal Mtop As Double, ByVal DR_Side As Integer) As Double
        'JJ = is the last iteration 0f the loop (equal to num nodes of the wall (if No negative moment) otherwise it
        ' first negative moment
        'step b) --Postexcav Phase
        Dim i As Integer 'counter
        Dim JJ As Integer
        Dim MomPrevLayer As Double
        Dim Lj As Double, z As Double
        Dim MbreakI As Integer = -1
        JJ = wi.GetUpperBound(0)
        Mtop_about_i = Mtop 'M about force at Mu top
        For i = i0 To iSP - 1
            z = MyW.EL(i) - MyW.EL(iSP)
            Lj = MyW.EL(i) - MyW.EL(i + 1)
            MomPrevLayer = Lj * wj(i) * (z - (Lj / 2)) + 0.5 * (wi(i + 1) - wj(i)) * Lj * (z - ((2 * Lj) / 3))
            Mtop_about_i += MomPrevLayer 'center is clockwise positive (resisting) and load is (counter) ccw DRIVING positive
            Mtop_about_i += QL(i) * z
        Next i
    End Function
End Module
