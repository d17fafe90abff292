' Gathers per-stage analysis results for a retaining wall and its supports into envelopes, maxima
' and capacity-utilisation ratios, and writes them back onto the Wall, Support and DesignSection
' objects. Calculate_Menvelope runs three passes over stages and wall nodes: one for moment,
' shear, deflection and pressure envelopes, one for moment-capacity ratios and one for
' shear-capacity ratios. It reports each stage's figures through MyScratch. Both the wall routine
' and Calculate_RsupportEnvelopes raise the shared DS.STRmax, which neither resets.
' ResetCalculated clears the per-stage flags, and Calculate_RsupportMaxMin skips stages whose
' spring result is still missing.
Partial Module ModMain
    ''' <summary>
    ''' Pushes a status message into the progress form and repaints it at once, so the text shows
    ''' during a long calculation. Any failure here is swallowed so that a broken progress display
    ''' never stops the calculation.
    ''' </summary>
    Sub Update_myCalcprogress(ByRef MyUP As Calc_Update, ByVal MyText As String)
        Try
            MyUP.TXT_Update.Text = MyText
            MyUP.Refresh()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With ResetAll set, clears the module-wide IsCalculated flag and all three result flags on
    ''' every stage. Otherwise only stage MyN is cleared, and the module flag is left as it was, so
    ''' MyN must be a valid index.
    ''' </summary>
    Sub ResetCalculated(ByRef MyST() As Stage, ByVal MyN As Integer, ByVal ResetAll As Boolean)
        Dim i As Integer
        If ResetAll Then
            'reset all calculated variables
            IsCalculated = False
            For i = 0 To MyST.GetUpperBound(0)
                MyST(i).IsCalculated = False
                MyST(i).SpringIsCalculated = False
                MyST(i).FlowNetIsCalculated = False
            Next
        Else
            MyST(MyN).IsCalculated = False
            MyST(MyN).SpringIsCalculated = False
            MyST(MyN).FlowNetIsCalculated = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds every envelope on MyW from scratch for the stages in DS. Pass one forms node
    ''' envelopes and per-stage extremes. Pass two forms moment utilisation against MultL/MultR, and
    ''' pass three shear utilisation against VultL/VultR, both over active stages only. The critical
    ''' capacities and their locations are then stored on MyW, and the moment utilisation is merged
    ''' into DS.STRmax.
    ''' </summary>
    Sub Calculate_Menvelope(ByRef MyW As Wall, ByRef DS As DesignSection)
        Dim Nretaining As Integer
        Dim Zrem As Double
        Dim WL, WR As Double
        Dim MultL, MultR As Double
        Dim MultRatioML, MultRatioMR, MultRatioMultL, MultRatioMultR, MultMaxL, MultMaxR As Double
        Dim MultMaxL_index, MultMaxL_indexST, MultMaxR_index, MultMaxR_indexST As Integer
        Dim VultL, VultR, VultMaxL, VultMaxR As Double
        Dim ShearRatioVL, ShearRatioVR, VultVactMaxL, VultVactMaxR As Double
        Dim VultVactMaxL_index, VultVactMaxL_indexST, VultVactMaxR_index, VultVactMaxR_indexST As Integer
        Dim iST, i2, i3 As Integer
        Dim L1, L2 As Integer
        Dim Lcount As Integer
        Dim DoCount2 As Boolean = True
        Nretaining = MyW.Nd
        L1 = DS.Stages.GetUpperBound(0)

        'clear wall envelope values
        MyW.iMaxN = 0
        MyW.iMaxP = 0
        MyW.MmaxP = 0.0
        MyW.MmaxN = 0.0
        MyW.iST_MMaxN = 0
        MyW.iST_MMaxP = 0

        MyW.McapCritL = 0.0
        MyW.McapCritR = 0.0

        MyW.VcapCritL = 0.0
        MyW.VcapCritR = 0.0

        MyW.VmaxN = 0.0
        MyW.VmaxP = 0.0
        MyW.STRmax = 0.0
        MyW.STRmaxM = 0.0
        MyW.STRmaxV = 0.0
        MyW.iST_STRmax = 0
        MyW.iST_STRmaxM = 0
        MyW.iST_STRmaxV = 0
        MyW.i_STRmax = 0
        MyW.i_STRmaxM = 0
        MyW.i_STRmaxV = 0
        MyW.DXmax = 0.0
        MyW.DXmin = 0.0
        MyW.iST_DXmax = 0
        MyW.iST_DXmin = 0
        MyW.Pmin = 0.0
        MyW.Pmax = 0.0
        MyW.FICmaxENV = 0.0
        MyW.FISmaxENV = 0.0
        ' Every envelope array is sized from the first dimension of M, the node count that all
        ' three loops use. ReDim fills them with zeros, so MenvP, VIenvP and DXenvP can never drop
        ' below 0, and their N counterparts can never rise above 0.
        Nretaining = MyW.M.GetUpperBound(0)

        ReDim MyW.MenvP(Nretaining)
        ReDim MyW.MenvN(Nretaining)

        ReDim MyW.VIenvP(Nretaining)
        ReDim MyW.VJenvP(Nretaining)
        ReDim MyW.VIenvN(Nretaining)
        ReDim MyW.VJenvN(Nretaining)

        ReDim MyW.DXenvP(Nretaining)
        ReDim MyW.DXenvN(Nretaining)

        ReDim MyW.MmaxST(L1)
        ReDim MyW.MminST(L1)
        ReDim MyW.VmaxST(L1)
        ReDim MyW.VminST(L1)
        ReDim MyW.PmaxST(L1)
        ReDim MyW.PminST(L1)
        ReDim MyW.FICmaxST(L1)
        ReDim MyW.FISmaxST(L1)
        ReDim MyW.STRmaxST(L1)
        ReDim MyW.STRmaxMST(L1)
        ReDim MyW.STRmaxVST(L1)


        For iST = 0 To L1 'stages
            ' IsActive is indexed by stage further down, so it is given one slot per stage when
            ' absent. The new slots are False, which keeps those stages out of the stress passes.
            If MyW.IsActive Is Nothing Then ReDim Preserve MyW.IsActive(L1)
            If DS.STAT_Use Then
                ' When statistics are in use and springs are on, a failed stage skips the node
                ' loop. It still reaches SkipST, where its all-zero PmaxST/PminST entries are
                ' merged and logged.
                If DS.Stages(0).UseSprings And DS.Stages(iST).HasFailed Then GoTo SkipST
                If DS.Stages(iST).HasFailed = False Then
                    If DS.Stages(0).UseSprings Then
                        i2 = i2
                    End If
                End If
            End If
            ' The bound is the smaller of the two node counts, so M and the envelope arrays are
            ' never indexed past their ends.
            For i2 = 0 To Math.Min(MyW.M.GetUpperBound(0), MyW.MenvP.GetUpperBound(0))

                If MyW.DoNotUseBaseWall(i2, iST) = False Then
                    Try
                        ' Running envelope across stages. For example, moments of 5 and -3 at a
                        ' node in two stages give MenvP = 5 and MenvN = -3.
                        MyW.MenvP(i2) = Math.Max(MyW.MenvP(i2), MyW.M(i2, iST))

                        'keep track of when & where MaxNeg Bending moment occures
                        If MyW.MenvP(i2) > Math.Abs(MyW.MmaxN) Then
                            MyW.iMaxN = i2
                            ' Positive M is tracked here as the negative-moment maximum and is
                            ' stored with its sign flipped. MmaxN therefore ends at or below zero.
                            MyW.MmaxN = -MyW.MenvP(i2)
                            MyW.iST_MMaxN = iST
                        End If

                        MyW.MenvN(i2) = Math.Min(MyW.MenvN(i2), MyW.M(i2, iST))

                        'keep track of when & where MaxPos Bending moment occures
                        If MyW.MenvN(i2) < -MyW.MmaxP Then
                            ' The mirror case: the most negative M is kept as a positive MmaxP,
                            ' together with the node and stage where it first reached that size.
                            MyW.MmaxP = -MyW.MenvN(i2)
                            MyW.iMaxP = i2
                            MyW.iST_MMaxP = iST
                        End If

                        MyW.DXenvP(i2) = Math.Max(MyW.DXenvP(i2), MyW.dx(i2, iST))
                        MyW.DXenvN(i2) = Math.Min(MyW.DXenvN(i2), MyW.dx(i2, iST))

                        ' Per-stage extremes use the same flipped sign, -M. Both start at 0, so
                        ' MmaxST is at least 0 and MminST at most 0.
                        If MyW.MmaxST(iST) < -MyW.M(i2, iST) Then MyW.MmaxST(iST) = -MyW.M(i2, iST)
                        If MyW.MminST(iST) > -MyW.M(i2, iST) Then MyW.MminST(iST) = -MyW.M(i2, iST)

                        MyW.VIenvP(i2) = Math.Max(MyW.VIenvP(i2), MyW.VI(i2, iST))
                        MyW.VJenvP(i2) = Math.Max(MyW.VJenvP(i2), MyW.VJ(i2, iST))
                        ' The overall shear maxima take the larger of the two end values (VI and
                        ' VJ) of each node, so either end can set them.
                        If MyW.VmaxP < MyW.VIenvP(i2) Or MyW.VmaxP < MyW.VJenvP(i2) Then
                            MyW.VmaxP = Math.Max(MyW.VmaxP, MyW.VJenvP(i2))
                            MyW.VmaxP = Math.Max(MyW.VmaxP, MyW.VIenvP(i2))
                        End If
                        MyW.VIenvN(i2) = Math.Min(MyW.VIenvN(i2), MyW.VI(i2, iST))
                        MyW.VJenvN(i2) = Math.Min(MyW.VJenvN(i2), MyW.VJ(i2, iST))
                        If MyW.VmaxN > MyW.VIenvN(i2) Or MyW.VmaxN > MyW.VJenvN(i2) Then
                            MyW.VmaxN = Math.Min(MyW.VmaxN, MyW.VJenvN(i2))
                            MyW.VmaxN = Math.Min(MyW.VmaxN, MyW.VIenvN(i2))
                        End If

                        MyW.VmaxST(iST) = Math.Max(MyW.VI(i2, iST), MyW.VmaxST(iST))
                        MyW.VmaxST(iST) = Math.Max(MyW.VJ(i2, iST), MyW.VmaxST(iST))
                        MyW.VminST(iST) = Math.Min(MyW.VI(i2, iST), MyW.VminST(iST))
                        MyW.VminST(iST) = Math.Min(MyW.VJ(i2, iST), MyW.VminST(iST))

                    Catch ex As Exception
                        If DoCount2 = True Then MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Error in Menvelope calculations")
                    End Try
                End If
                ' Deflection and pressure are gathered for every node, including nodes excluded by
                ' DoNotUseBaseWall. With >= and <=, a tie passes the stage index to the later
                ' stage.
                Try
                    'dx
                    If MyW.dx(i2, iST) >= MyW.DXmax Then
                        MyW.DXmax = MyW.dx(i2, iST)
                        MyW.iST_DXmax = iST
                    End If
                    If MyW.dx(i2, iST) <= MyW.DXmin Then
                        MyW.DXmin = MyW.dx(i2, iST)
                        MyW.iST_DXmin = iST
                    End If

                    'P
                    MyW.PmaxST(iST) = Math.Max(MyW.P(i2, iST), MyW.PmaxST(iST))
                    MyW.PminST(iST) = Math.Min(MyW.P(i2, iST), MyW.PminST(iST))
                    ' Service stresses count only on active stages, and only when the wall reports
                    ' that they exist.
                    If MyW.ServiceStressesExistB And MyW.IsActive(iST) Then
                        'FIC and FIS
                        MyW.FICmaxST(iST) = Math.Max(MyW.FICmaxST(iST), MyW.FIC(i2, iST))
                        MyW.FISmaxST(iST) = Math.Max(MyW.FISmaxST(iST), MyW.FIS(i2, iST))
                    End If
                Catch ex As Exception
                    If DoCount2 = True Then MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Error in Menvelope calculations")
                End Try

            Next i2
SkipST:
            MyW.Pmax = Math.Max(MyW.Pmax, MyW.PmaxST(iST))
            MyW.Pmin = Math.Min(MyW.Pmin, MyW.PminST(iST))
            MyScratch.WriteMSG("        Stage " & iST & " : Pmax = " & MyW.Pmax)
            MyScratch.WriteMSG("        Stage " & iST & " : Pmin = " & MyW.Pmin)

            'UPDATE Service Stress Check guage Dxt Fic and Fis

            If MyW.ServiceStressesExistB And MyW.IsActive(iST) Then
                MyW.FICmaxENV = Math.Max(MyW.FICmaxST(iST), MyW.FICmaxENV)
                MyW.FISmaxENV = Math.Max(MyW.FISmaxST(iST), MyW.FISmaxENV)
            End If

            MyScratch.WriteMSG("        Stage " & iST & " : Mmax = " & MyW.MmaxST(iST))
            MyScratch.WriteMSG("        Stage " & iST & " : Mmin = " & MyW.MminST(iST))
            MyScratch.WriteMSG("        Stage " & iST & " : Vmax = " & MyW.VmaxST(iST))
            MyScratch.WriteMSG("        Stage " & iST & " : Vmin = " & MyW.VminST(iST) & vbNewLine)

        Next iST


        i2 = i2

        For iST = 0 To L1 'iST index for stage
            If MyW.IsActive(iST) Then
                L2 = MyW.M.GetUpperBound(0)
                For i2 = 0 To L2 'i2 index
                    If MyW.DoNotUseBaseWall(i2, iST) Then Continue For
                    ' The moment splits into its positive part (Zrem), checked against MultL, and
                    ' its negative magnitude (WL), checked against MultR. Only one of the two can
                    ' be non-zero at a node.
                    Zrem = Math.Max(MyW.M(i2, iST), 0.0)
                    WL = Math.Max(-MyW.M(i2, iST), 0.0)
                    MultL = MyW.MultL(i2, iST)
                    MultR = MyW.MultR(i2, iST)

                    MultRatioMR = 0.0
                    If WL <> 0 Then
                        If MultR > 0 Then
                            ' For example, M = -150 and MultR = 300 give WL = 150 and a ratio of
                            ' 0.5. A non-zero moment against a capacity of zero or less is given
                            ' the flag value 100.
                            MultRatioMR = WL / MultR
                        Else
                            MultRatioMR = 100.0
                        End If
                    End If
                    ' A strict > keeps the first node and stage that reach the largest ratio. The
                    ' running maxima start at 0 as local Doubles, so a zero ratio never records a
                    ' location.
                    If MultRatioMR > MultRatioMultR Then
                        MultMaxR = MultR
                        MultRatioMultR = MultRatioMR
                        MultMaxR_index = i2
                        MultMaxR_indexST = iST
                    End If

                    MultRatioML = 0.0
                    If Zrem <> 0 Then
                        If MultL > 0 Then
                            MultRatioML = Zrem / MultL
                        Else
                            MultRatioML = 100.0
                        End If
                    End If
                    If MultRatioML > MultRatioMultL Then
                        MultMaxL = MultL
                        MultRatioMultL = MultRatioML
                        MultMaxL_index = i2
                        MultMaxL_indexST = iST
                    End If

                    Try
                        MyW.StressCheckM(i2, iST) = Math.Max(Math.Abs(MultRatioML), Math.Abs(MultRatioMR))
                    Catch ex As Exception

                    End Try

                    Try
                        MyW.STRmaxMST(iST) = Math.Max(MyW.STRmaxMST(iST), MyW.StressCheckM(i2, iST))
                    Catch ex As Exception

                    End Try

                    Try
                        ' StressCheck is not computed here. Its existing values are only folded
                        ' into per-stage and overall maxima, and an error in any one fold is
                        ' ignored.
                        MyW.STRmaxST(iST) = Math.Max(MyW.STRmaxST(iST), MyW.StressCheck(i2, iST))
                    Catch ex As Exception

                    End Try

                    Try
                        MyW.STRmax = Math.Max(MyW.StressCheck(i2, iST), MyW.STRmax)
                    Catch ex As Exception
                        iST = iST
                    End Try
                Next i2
            End If
        Next iST

        MyW.STRmaxM = Math.Max(Math.Abs(MultRatioMultR), Math.Abs(MultRatioMultL))

        ' On equal ratios the right-side location is reported.
        If Math.Abs(MultRatioMultR) < Math.Abs(MultRatioMultL) Then
            MyW.iST_STRmaxM = MultMaxL_indexST
            MyW.i_STRmaxM = MultMaxL_index
        Else
            MyW.iST_STRmaxM = MultMaxR_indexST
            MyW.i_STRmaxM = MultMaxR_index
        End If

        ' If no node produced a non-zero ratio on a side, the capacity reported is the one read at
        ' the last node visited. With no active stage it stays 0.
        If MultRatioMultR = 0 Then MultMaxR = MultR
        If MultRatioMultL = 0 Then MultMaxL = MultL
        MyW.McapCritL = MultMaxL
        MyW.McapCritR = MultMaxR
        MyScratch.WriteMSG("        Wall Moment Capacity Left: McritL= " & MyW.McapCritL)
        MyScratch.WriteMSG("        Wall Moment Capacity Right: McritR= " & MyW.McapCritR)

        For iST = 0 To L1 'iST index for stage
            If MyW.IsActive(iST) Then
                L2 = MyW.M.GetUpperBound(0)
                For i2 = 0 To L2 'i2 index
                    If MyW.DoNotUseBaseWall(i2, iST) Then Continue For

                    ' The most negative end shear, capped at 0, goes to the left check, and the
                    ' most positive, floored at 0, to the right. For example, VI = -20 and VJ = 35
                    ' give -20 and 35, and with VultL = 50 the left ratio is 0.4.
                    Dim myVILR As Double = Math.Min(MyW.VI(i2, iST), MyW.VJ(i2, iST))
                    Dim myVIRR As Double = Math.Max(MyW.VI(i2, iST), MyW.VJ(i2, iST))
                    myVILR = Math.Min(0, myVILR)
                    myVIRR = Math.Max(0, myVIRR)

                    ' Math.Min and Math.Max pass NaN through, so a NaN shear is treated as zero
                    ' here and 0 is written back into the NaN end, keeping later reads of that node finite.
                    If Double.IsNaN(myVILR) Then
                        myVILR = 0.0
                        If Double.IsNaN(MyW.VI(i2, iST)) Then MyW.VI(i2, iST) = 0.0
                    End If
                    If Double.IsNaN(myVIRR) Then
                        myVIRR = 0.0
                        If Double.IsNaN(MyW.VJ(i2, iST)) Then MyW.VJ(i2, iST) = 0.0

                    End If

                    VultL = MyW.VultL(i2, iST)
                    VultR = MyW.VultR(i2, iST)

                    ShearRatioVL = 0.0
                    If myVILR <> 0 Then
                        ' Unlike the moment check, the test here is only for a non-zero capacity,
                        ' and Abs keeps the ratio positive if the capacity is negative. Zero
                        ' capacity with a non-zero shear gives 100.
                        If VultL <> 0 Then
                            ShearRatioVL = (Math.Abs(myVILR / VultL))
                        Else
                            ShearRatioVL = 100.0
                        End If
                    End If
                    If ShearRatioVL > VultVactMaxL Then
                        VultMaxL = VultL
                        VultVactMaxL = ShearRatioVL
                        VultVactMaxL_index = i2
                        VultVactMaxL_indexST = iST
                    End If

                    ShearRatioVR = 0.0
                    If myVIRR <> 0 Then
                        If VultR <> 0 Then
                            ShearRatioVR = (Math.Abs(myVIRR / VultR))
                        Else
                            ShearRatioVR = 100.0
                        End If
                    End If
                    If ShearRatioVR > VultVactMaxR Then
                        VultMaxR = VultR
                        VultVactMaxR = ShearRatioVR
                        VultVactMaxR_index = i2
                        VultVactMaxR_indexST = iST
                    End If
                    Try
                        MyW.StressCheckV(i2, iST) = Math.Max(ShearRatioVL, ShearRatioVR)
                    Catch ex As Exception
                        ' If the result cannot be stored, the node is marked fully over capacity
                        ' (100) rather than left unset.
                        MyW.StressCheckV(i2, iST) = 100.0
                    End Try

                    Try
                        MyW.STRmaxVST(iST) = Math.Max(MyW.STRmaxVST(iST), MyW.StressCheckV(i2, iST))
                    Catch ex As Exception

                    End Try
                Next i2
            End If
        Next iST

        ' Runs after StressCheckV is filled and before the shear summary is set, and only for
        ' unreinforced walls of type 2.
        If MyW.WallType = 2 And MyW.UseReinforcement = False Then Call SecantPile_Wall_CheckArching(MyW, DS)

        MyW.STRmaxV = Math.Max(Math.Abs(VultVactMaxL), Math.Abs(VultVactMaxR))

        ' On equal ratios the right-side location is reported, as for moments.
        If Math.Abs(VultVactMaxR) < Math.Abs(VultVactMaxL) Then
            MyW.iST_STRmaxV = VultVactMaxL_indexST
            MyW.i_STRmaxV = VultVactMaxL_index

        Else
            MyW.iST_STRmaxV = VultVactMaxR_indexST
            MyW.i_STRmaxV = VultVactMaxR_index

        End If

        If ShearRatioVR = 0 Then VultMaxR = VultR
        If ShearRatioVL = 0 Then VultMaxL = VultL
        MyW.VcapCritL = VultMaxL
        MyW.VcapCritR = VultMaxR
        MyScratch.WriteMSG("        Wall Shear Capacity Left: VcritL= " & MyW.VcapCritL)
        MyScratch.WriteMSG("        Wall Shear Capacity Right: VcritR= " & MyW.VcapCritR)

        ' Only the moment utilisation enters DS.STRmax here. DS.STRmax is never reset, so it holds
        ' the largest value from all walls and supports merged into it.
        DS.STRmax = Math.Max(DS.STRmax, MyW.STRmaxM)

        MyScratch.WriteMSG("        Stress Check: STRmax= " & DS.STRmax & vbNewLine)


        If DS.Stages(0).UseSprings Then
        End If

    End Sub

    ''' <summary>
    ''' For each support, forms the reaction range Rmax/Rmin and the largest overall, geotechnical
    ''' and structural check ratios over its active stages. Each support's overall check is merged
    ''' into DS.STRmax.
    ''' </summary>
    Sub Calculate_RsupportEnvelopes(ByRef SP() As Support, ByRef DS As DesignSection)

        Dim Nspring, NSTAGE As Integer
        Dim i2, i3 As Integer

        'LOCATE RECORDED FORCE
        Nspring = SP.GetUpperBound(0)


        ' An empty support array has an upper bound of -1, and the sub returns before SP(0) is
        ' read.
        If Not Nspring >= 0 Then Exit Sub

        For i2 = 0 To Nspring
            SP(i2).Rmax = 0.0
            SP(i2).Rmin = 0.0
        Next
        ' The stage count is taken from the first support, so every support's IsActive, Fx and
        ' check arrays must be at least that long.
        NSTAGE = SP(0).IsActive.GetUpperBound(0)

        For i2 = 0 To Nspring
            SP(i2).StressCheckMax = 0.0
            SP(i2).StressCheckMaxGEO = 0.0
            SP(i2).StressCheckMaxSTR = 0.0
            For i3 = 0 To NSTAGE
                If SP(i2).IsActive(i3) = True Then
                    ' Both limits start at 0, so Rmax is never negative and Rmin never positive.
                    ' For example, forces 40 and 25 give Rmax = 40 and Rmin = 0.
                    SP(i2).Rmax = Math.Max(SP(i2).Rmax, SP(i2).Fx(i3))
                    SP(i2).Rmin = Math.Min(SP(i2).Rmin, SP(i2).Fx(i3))

                    ' With >=, ties move the recorded stage to the later one, and a stage whose
                    ' ratio is 0 is recorded when the maximum is still 0.
                    If SP(i2).StressCheck(i3) >= SP(i2).StressCheckMax Then
                        SP(i2).StressCheckMax = Math.Max(SP(i2).StressCheckMax, SP(i2).StressCheck(i3))
                        SP(i2).iSTmaxCHK = i3
                    End If


                    If SP(i2).StressCheckGEO(i3) >= SP(i2).StressCheckMaxGEO Then
                        SP(i2).StressCheckMaxGEO = Math.Max(SP(i2).StressCheckMaxGEO, SP(i2).StressCheckGEO(i3))
                        SP(i2).iSTmaxGEO = i3
                    End If

                    If SP(i2).StressCheckSTR(i3) >= SP(i2).StressCheckMaxSTR Then
                        SP(i2).StressCheckMaxSTR = Math.Max(SP(i2).StressCheckMaxSTR, SP(i2).StressCheckSTR(i3))
                        SP(i2).iSTmaxSTR = i3
                    End If
                End If
            Next i3
            DS.STRmax = Math.Max(DS.STRmax, SP(i2).StressCheckMax)

            ' The log is written once per support and shows the section maximum as it stands after
            ' that support.
            MyScratch.WriteMSG("        examine max stress check bending and supports")
            MyScratch.WriteMSG("        Max stress check: STRmax= " & DS.STRmax)
        Next

    End Sub


    ''' <summary>
    ''' Widens caller-owned arrays indexed (support, stage) with the reaction, FxST and FxEND values
    ''' of each active stage. The arrays are never reset here, so repeated calls keep a running
    ''' envelope across calls. They must already be sized for every support and stage.
    ''' </summary>
    Sub Calculate_RsupportMaxMin(ByRef SP() As Support, ByRef ST() As Stage, ByRef Rmax(,) As Double, ByRef Rmin(,) As Double, ByRef RmaxST(,) As Double, ByRef RminST(,) As Double, ByRef RmaxEND(,) As Double, ByRef RminEND(,) As Double)

        Dim x, z As Integer
        Try

            Dim Nspring, NSTAGE As Integer
            'LOCATE RECORDED FORCE
            Nspring = SP.GetUpperBound(0)

            NSTAGE = SP(0).IsActive.GetUpperBound(0)

            For z = 0 To Nspring
                For x = 0 To NSTAGE
                    If SP(z).IsActive(x) Then

                        ' A stage that uses springs but has no calculated spring result is
                        ' skipped, so its values never enter the envelope.
                        If ST(x).SpringIsCalculated = False And ST(x).UseSprings Then
                        Else

                            'R
                            Rmax(z, x) = Math.Max(Rmax(z, x), SP(z).Fx(x))
                            Rmin(z, x) = Math.Min(Rmin(z, x), SP(z).Fx(x))

                            'RES not needed if not using springs
                            RmaxST(z, x) = Math.Max(RmaxST(z, x), SP(z).FxST(x))
                            RminST(z, x) = Math.Min(RminST(z, x), SP(z).FxST(x))

                            'RES not needed if not using springs
                            RmaxEND(z, x) = Math.Max(RmaxEND(z, x), SP(z).FxEND(x))
                            RminEND(z, x) = Math.Min(RminEND(z, x), SP(z).FxEND(x))

                        End If
                    End If
                Next x

            Next z

        Catch ex As Exception

        End Try
    End Sub
End Module
