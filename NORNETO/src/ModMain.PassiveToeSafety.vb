' Computes passive-side safety factors for a wall's embedment at one stage, and the depth below
' the excavation node at which resistance first balances driving force. Each function finds the
' active wall bottom node with Find_iAtEL and fills driving and resisting pressure arrays through
' Place_SidePres and Place_SidePresRES. It then integrates those arrays node by node with the
' trapezoid rule from iFXdrive down to that bottom node and divides resistance by driving force.
' Results return through ByRef arguments: FXRdrive and FXRresist hold the two totals, ReqToe the
' required depth or -1, and tempECHO collects report lines. Where no ratio is formed, a factor of
' 1000 is returned so that it does not become critical.
Partial Module ModMain

#Region "PASSIVE"

    ''' <summary>
    ''' Returns the passive safety factor against an external force FXdrive, which the echo reports
    ''' as the driving force at the top elevation EL(iFXdrive). Integration runs from that node to
    ''' the active bottom. When net resistance (resisting minus driving pressure, plus QL) is
    ''' positive at the bottom, FS is that net total over FXdrive. Otherwise resistance and driving
    ''' pressure are integrated separately. ReqToe is then taken from whichever cumulative
    ''' resistance array was built last.
    ''' </summary>
    Function FS_Toe_MULTI_PAS(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByVal DR_Side As Integer, ByVal i_SP As Integer, ByRef QL() As Double,
                              ByVal Elpass As Double, ByVal FXdrive As Double, ByVal iFXdrive As Integer, ByRef ReqToe As Double, ByRef WaterFDR As Double,
                              ByRef WaterFRES As Double, ByRef UseNetWaterMethodB As Boolean, ByRef FXRdrive As Double, ByRef FXRresist As Double,
                              ByRef tempECHO As String, ByRef MySpaceS As String) As Double


        ' type 2 accounts for driving water pressure in front of wall in addition to full of backfill

        Dim i, jj, j4 As Integer
        Dim FS, rf As Double
        Dim FXDRIVE1 As Double
        Dim Nd As Integer
        Dim SidePresDR() As Double
        Dim SidePresRES() As Double
        Dim PHIS() As Double
        Dim PHIE() As Double
        Dim FXR() As Double
        Dim MXR() As Double
        Dim CumFXDRIVE() As Double

        Dim CumFACTIVE(), Fa() As Double
        Nd = MyW.Nd
        ReDim SidePresDR(Nd)
        ReDim SidePresRES(Nd)
        ReDim PHIS(Nd)
        ReDim PHIE(Nd)
        ReDim FXR(Nd)
        ReDim MXR(Nd)
        ReDim CumFACTIVE(Nd)
        ReDim Fa(Nd)


        ' jj is the node index at the stage's active wall bottom elevation, and every integration
        ' and toe search below stops there.
        jj = Find_iAtEL(MyW, ST.WallBottomActive)


        ' The two branches differ only in the sign passed to Place_SidePresRES and in the negation
        ' of FXdrive in the second branch. Their integration loops are identical.
        If DR_Side = -1 Then
            ' determine side pressures
            Call Place_SidePres(MyN, MyW, SidePresDR, SidePresRES, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Call Place_SidePresRES(MyN, MyW, PHIS, PHIE, Elpass, 1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)


            For i = 0 To jj    ' add any surcharge (in Qterms) that is assigned to this wall
                FXR(i) = Math.Max(QL(i), 0)
                MXR(i) = Math.Min(QL(i), 0)
            Next i

            ' CumFACTIVE(iFXdrive) starts at zero from ReDim. Each step adds the trapezoid area of
            ' net pressure over the layer between nodes l-1 and l, plus QL(l). Example:
            ' PHIE(l)=30, SidePresRES(l)=10, PHIS(l-1)=20, SidePresDR(l-1)=5 and a layer from EL
            ' 10 to 8 give (20+15)*2/2 = 35, plus QL(l).
            For l = iFXdrive + 1 To jj
                CumFACTIVE(l) = CumFACTIVE(l - 1) + ((PHIE(l) - SidePresRES(l)) + (PHIS(l - 1) - SidePresDR(l - 1))) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + QL(l)
            Next l

        Else
            ' FXdrive is passed ByVal, so the flip stays local. Every sign test below, and the toe
            ' threshold, sees the flipped value when DR_Side is not -1.
            FXdrive = -FXdrive
            ' determine side pressures
            Call Place_SidePres(MyN, MyW, SidePresDR, SidePresRES, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Call Place_SidePresRES(MyN, MyW, PHIS, PHIE, Elpass, -1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)

            For i = 0 To jj    ' add any surcharge (in Qterms) that is assigned to this wall
                FXR(i) = Math.Max(QL(i), 0)
                MXR(i) = Math.Min(QL(i), 0)
            Next i

            For l = iFXdrive + 1 To jj
                CumFACTIVE(l) = CumFACTIVE(l - 1) + ((PHIE(l) - SidePresRES(l)) + (PHIS(l - 1) - SidePresDR(l - 1))) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + QL(l)
            Next l

        End If

        ' An exception in this block is caught and ignored. FS then keeps its last value (zero if
        ' none was set), and the toe search after the block runs only when FS is positive.
        Try

            FXRdrive = 0
            FXRresist = 0

            tempECHO = tempECHO & MySpaceS & "* Safety factor calculations performed for a wall segment of length = " & MyW.S & " " & GeneralInfo.UnitL & vbCrLf

            ' A positive net total at jj means resistance already exceeds the driving pressures
            ' between iFXdrive and jj, so it is compared with FXdrive alone.
            If CumFACTIVE(jj) > 0.0# Then

                If FXdrive > 0.0# And DR_Side = -1 Then
                    ' Example: a net total of 150 against FXdrive 100 gives FS = 1.5. FXDRIVE1
                    ' stays zero on this path, so the later toe search looks for the first node
                    ' whose net total reaches FXdrive.
                    FS = CumFACTIVE(jj) / FXdrive

                    FXRdrive = FXdrive
                    FXRresist = CumFACTIVE(jj)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Fres(NET) = Resisting pressures - driving pressures from EL. " & Math.Round(MyW.EL(iFXdrive), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FXdrive from EL. =" & Math.Round(FXdrive, 3) & " " & GeneralInfo.UnitF & " = " & Math.Round(FXdrive / MyW.S, 3) & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FS.passive = Fres(NET) / FxDrive = " & Math.Round(FXRresist, 3) & "/" & Math.Round(FXRdrive, 3) & " = " & Math.Round(FS, 3) & vbCrLf

                ElseIf FXdrive > 0.0# And DR_Side = 1 Then
                    FS = CumFACTIVE(jj) / FXdrive

                    FXRdrive = FXdrive
                    FXRresist = CumFACTIVE(jj)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Fres(NET) = Resisting pressures - driving pressures from EL. " & Math.Round(MyW.EL(iFXdrive), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FXdrive from EL. =" & Math.Round(FXdrive, 3) & " " & GeneralInfo.UnitF & " = " & Math.Round(FXdrive / MyW.S, 3) & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FS.passive = Fres(NET) / FxDrive = " & Math.Round(FXRresist, 3) & "/" & Math.Round(FXRdrive, 3) & " = " & Math.Round(FS, 3) & vbCrLf

                ElseIf FXdrive = 0.0# And CumFACTIVE(jj) <> 0.0# Then
                    ' With no driving force the ratio would divide by zero, so 1000 is used and
                    ' FXRdrive stays zero.
                    FS = 1000.0#
                    FXRresist = CumFACTIVE(jj)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor cannot be calculated because driving force is zero or wall is not active. Wall active bottom at Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Set safety factor to 1000 so that the FS does not become critical." & vbCrLf


                ElseIf FXdrive < 0 Then
                    ' For a negative FXdrive, the cumulative array is rebuilt as gross resistance
                    ' from PHIE and PHIS only. Meanwhile rf collects driving pressure plus QL, and
                    ' Fa(l) keeps the running rf at each node for the toe search just below.
                    For l = 0 To jj
                        CumFACTIVE(l) = 0.0#
                    Next l
                    rf = 0.0#
                    For l = iFXdrive + 1 To jj
                        CumFACTIVE(l) = CumFACTIVE(l - 1) + (PHIE(l) + PHIS(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2
                        rf = rf + ((SidePresRES(l) + SidePresDR(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l))) / 2 + QL(l)
                        Fa(l) = rf
                    Next l

                    ' If the accumulated driving force is not positive, 1000 replaces the ratio
                    ' and FXRdrive keeps zero.
                    If rf > 0.0# Then
                        FS = CumFACTIVE(jj) / rf
                        FXRdrive = rf
                    Else
                        FS = 1000.0#
                    End If
                    FXRresist = CumFACTIVE(jj)

                    ' This path sets ReqToe and returns here, skipping the later search. It starts
                    ' one node below iExc(MyN) and stops at the first node where resistance
                    ' reaches the driving force accumulated to that same node, not the total at
                    ' jj.
                    For j4 = MyW.iExc(MyN) + 1 To jj
                        If CumFACTIVE(j4) >= Fa(j4) Then
                            ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(j4)
                            Return FS
                        End If
                    Next j4
                    ' -1 reports that resistance never caught up with driving force down to jj.
                    ReqToe = -1
                    Return FS

                Else
                    FS = 1000.0#
                End If
            Else
                ' When the net total is not positive, both cumulative arrays are recreated zeroed
                ' with jj+1 entries. Resistance and driving pressure are then integrated
                ' separately, with QL added to the driving side.
                CumFACTIVE = New Double(jj) {}
                CumFXDRIVE = New Double(jj) {}
                ' get cumulatives
                For l = iFXdrive + 1 To jj
                    CumFACTIVE(l) = CumFACTIVE(l - 1) + (PHIE(l) + PHIS(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2
                    CumFXDRIVE(l) = CumFXDRIVE(l - 1) + (SidePresRES(l) + SidePresDR(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + QL(l)
                Next l

                If FXdrive > 0.0# And DR_Side = -1 Then
                    ' FXdrive adds to the driving integral. Example: resistance 240, FXdrive 60
                    ' and CumFXDRIVE(jj) 60 give FS = 240/120 = 2. FXDRIVE1 is set so the toe
                    ' threshold equals this same denominator.
                    FS = CumFACTIVE(jj) / (FXdrive + CumFXDRIVE(jj))
                    FXDRIVE1 = CumFXDRIVE(jj)
                    FXRdrive = FXdrive + CumFXDRIVE(jj)
                    FXRresist = CumFACTIVE(jj)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Fres (Resisting pressures from EL. " & Math.Round(MyW.EL(iFXdrive), 3) & ") = " & Math.Round(CumFACTIVE(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "*                                Driving force at Top elevation FxDrive1 = " & Math.Round(FXdrive, 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "*      Additional driving force at from top to bottom elevation FxDrive2 = " & Math.Round(CumFXDRIVE(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FS.passive = Fres / (FxDrive1 + FxDrive2) = " & Math.Round(FXRresist, 3) & "/(" & Math.Round(FXdrive, 3) & " + " & Math.Round(CumFXDRIVE(jj), 3) & ") = " & Math.Round(FS, 3) & vbCrLf

                ElseIf FXdrive > 0.0# And DR_Side = 1 Then
                    FS = CumFACTIVE(jj) / (FXdrive + CumFXDRIVE(jj))
                    FXDRIVE1 = CumFXDRIVE(jj)
                    FXRdrive = FXdrive + CumFXDRIVE(jj)
                    FXRresist = CumFACTIVE(jj)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Fres (Resisting pressures from EL. " & Math.Round(MyW.EL(iFXdrive), 3) & ") = " & Math.Round(CumFACTIVE(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "*                                Driving force at Top elevation FxDrive1 = " & Math.Round(FXdrive, 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "*      Additional driving force at from top to bottom elevation FxDrive2 = " & Math.Round(CumFXDRIVE(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FS.passive = Fres / (FxDrive1 + FxDrive2) = " & Math.Round(FXRresist, 3) & "/(" & Math.Round(FXdrive, 3) & " + " & Math.Round(CumFXDRIVE(jj), 3) & ") = " & Math.Round(FS, 3) & vbCrLf


                ElseIf FXdrive = 0.0# And CumFACTIVE(jj) <> 0.0# Then
                    ' No external force here, so no ratio is formed, FXRdrive stays zero and
                    ' FXDRIVE1 stays zero.
                    FS = 1000.0#
                    FXRresist = CumFACTIVE(jj)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor cannot be calculated because driving force is zero or wall is not active. Wall active bottom at Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Set safety factor to 1000 so that the FS does not become critical." & vbCrLf


                ElseIf FXdrive < 0.0# Then

                    ' A negative top force counts as extra resistance rather than driving force.
                    ' Example: resistance 80, FXdrive -20 and CumFXDRIVE(jj) 50 give FS =
                    ' (80+20)/50 = 2.
                    FS = (CumFACTIVE(jj) + Math.Abs(FXdrive)) / CumFXDRIVE(jj)

                    ' Makes FXdrive + FXDRIVE1 equal 0 in the toe search. In the positive branches
                    ' that sum is FXdrive + CumFXDRIVE(jj).
                    FXDRIVE1 = -FXdrive
                    FXRdrive = CumFXDRIVE(jj)
                    FXRresist = CumFACTIVE(jj) + Math.Abs(FXdrive)

                    tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* Fres (Resisting pressures from EL. " & Math.Round(MyW.EL(iFXdrive), 3) & ") = " & Math.Round(CumFACTIVE(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "*                    Driving force at Top elevation is negative FxDrive1 = " & Math.Round(FXdrive, 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "*      Additional driving force at from top to bottom elevation FxDrive2 = " & Math.Round(CumFXDRIVE(jj), 3) & vbCrLf
                    tempECHO = tempECHO & MySpaceS & "* FS.passive = (Fres + |FxDrive1|) / FxDrive2 = (" & Math.Round(FXRresist, 3) & " + " & Math.Round(FXdrive, 3) & ")/ " & Math.Round(CumFXDRIVE(jj), 3) & " = " & Math.Round(FS, 3) & vbCrLf

                End If

            End If


        Catch ex As Exception

        End Try


        ' get reqd toe elevation
        If FS > 0.0# Then
            ' Scans from the excavation node iExc(MyN) down to jj for the first node whose
            ' cumulative resistance reaches FXdrive + FXDRIVE1. That sum is FXdrive after the
            ' positive-net path, the full driving total after the separate-integration path with
            ' positive FXdrive, and zero with negative FXdrive. ReqToe is the elevation drop from
            ' EL(iExc(MyN)); for example, 5.0 down to 1.0 gives 4.0.
            For j4 = MyW.iExc(MyN) To jj
                If CumFACTIVE(j4) >= FXdrive + FXDRIVE1 Then
                    ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(j4)
                    Return FS
                End If
            Next j4
            ' Set only when no node qualifies. If FS is not positive, ReqToe keeps the caller's
            ' value.
            ReqToe = -1
        End If

        Return FS

    End Function

    ''' <summary>
    ''' Returns resistance over driving force with no external force at iFXdrive, both totals
    ''' integrated from iFXdrive to the active bottom. Positive QL values add to resistance, while
    ''' negative ones are added to the driving integral and lower it. FXRdrive and FXRresist report
    ''' the two totals, and ReqToe the depth at which resistance first covers the whole driving
    ''' total.
    ''' </summary>
    Function FS_Toe_MULTI_PAS_TOTAL(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByVal DR_Side As Integer, ByVal i_SP As Integer, ByRef QL() As Double,
                              ByVal Elpass As Double, ByVal iFXdrive As Integer, ByRef ReqToe As Double, ByRef WaterFDR As Double,
                              ByRef WaterFRES As Double, ByRef UseNetWaterMethodB As Boolean, ByRef FXRdrive As Double, ByRef FXRresist As Double,
                              ByRef tempECHO As String, ByRef MySpaceS As String) As Double


        ' driving types include water in front

        Dim i, jj, j4 As Integer
        Dim FS As Double
        Dim Nd As Integer
        Dim SidePresDR() As Double
        Dim SidePresRES() As Double
        Dim PHIS() As Double
        Dim PHIE() As Double
        Dim CumFXRES(), CumFACTIVE(), Fa(), Ma() As Double

        Nd = MyW.Nd
        ReDim SidePresDR(Nd)
        ReDim SidePresRES(Nd)
        ReDim PHIS(Nd)
        ReDim PHIE(Nd)
        ReDim CumFACTIVE(Nd)
        ReDim CumFXRES(Nd)
        ReDim Fa(Nd)
        ReDim Ma(Nd)

        ' jj bounds every loop. If iFXdrive is not less than jj, no integration happens, both
        ' totals stay zero and FS becomes 1000.
        jj = Find_iAtEL(MyW, ST.WallBottomActive)

        tempECHO = tempECHO & vbCrLf & MySpaceS & "* Wall embedment factor for passive resistance for stage " & MyN & vbCrLf


        ' The branches differ only in the sign passed to Place_SidePresRES. SidePresDR and
        ' SidePresRES are filled the same way in both.
        If DR_Side = -1 Then
            ' need to set active pressure in passive case to try 1 and zero the really passive ones
            Call Place_SidePres(MyN, MyW, SidePresDR, SidePresRES, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Call Place_SidePresRES(MyN, MyW, PHIS, PHIE, Elpass, 1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)


            For i = 0 To jj    ' add any surcharge (in Qterms) that is assigned to this wall
                Fa(i) = Math.Max(QL(i), 0)
                Ma(i) = Math.Min(QL(i), 0)
            Next i

            ' Gross resistance is the trapezoid of PHIS at the upper node and PHIE at the lower
            ' node over each layer. Example: PHIS(l-1)=20, PHIE(l)=30, a layer from EL 10 to 8 and
            ' QL(l)=4 add 50+4 = 54.
            For l = iFXdrive + 1 To jj
                CumFXRES(l) = CumFXRES(l - 1) + (PHIE(l) + PHIS(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Max(QL(l), 0)
            Next l

            ' The driving total comes from the two side pressure arrays. A negative QL(l) reduces
            ' it, while a positive QL(l) is left out here because it was already counted as
            ' resistance.
            For l = iFXdrive + 1 To jj

                CumFACTIVE(l) = CumFACTIVE(l - 1) + (SidePresRES(l) + SidePresDR(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Min(QL(l), 0)

            Next l

        Else
            ' determine side pressures
            Call Place_SidePres(MyN, MyW, SidePresDR, SidePresRES, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Call Place_SidePresRES(MyN, MyW, PHIS, PHIE, Elpass, -1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)

            For i = 0 To jj    ' add any surcharge (in Qterms) that is assigned to this wall
                Fa(i) = Math.Max(QL(i), 0)
                Ma(i) = Math.Min(QL(i), 0)
            Next i

            For l = iFXdrive + 1 To jj
                CumFXRES(l) = CumFXRES(l - 1) + (PHIE(l) + PHIS(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Max(QL(l), 0)
            Next l

            For l = iFXdrive + 1 To jj
                CumFACTIVE(l) = CumFACTIVE(l - 1) + (SidePresRES(l) + SidePresDR(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Min(QL(l), 0)
            Next l

        End If


        ' Exceptions here are swallowed, leaving FS at zero when none was assigned, which skips
        ' the toe search.
        Try

            FXRdrive = 0
            FXRresist = 0

            If CumFACTIVE(jj) <> 0.0# Then
                ' Example: resistance 300 over driving 120 gives 2.5. A negative driving total
                ' makes FS negative; the toe search is then skipped and ReqToe keeps its input
                ' value.
                FS = CumFXRES(jj) / CumFACTIVE(jj)


                FXRdrive = CumFACTIVE(jj)
                FXRresist = CumFXRES(jj)

                tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                tempECHO = tempECHO & MySpaceS & "* FS.passive = Fres / FxDrive = " & Math.Round(FXRresist, 3) & "/" & Math.Round(FXRdrive, 3) & " = " & Math.Round(FS, 3) & vbCrLf
            ElseIf CumFACTIVE(jj) = 0.0# And CumFXRES(jj) <> 0.0# Then
                tempECHO = tempECHO & MySpaceS & "* Safety factor cannot be calculated because driving force is zero or wall is not active. Wall active bottom at Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                tempECHO = tempECHO & MySpaceS & "* Set safety factor to 1000 so that the FS does not become critical." & vbCrLf

                FS = 1000.0#
                FXRresist = CumFXRES(jj)
            Else
                ' Both totals are zero, so 1000 is returned without an echo and both reported
                ' totals stay zero.
                FS = 1000.0#
            End If


        Catch ex As Exception

        End Try

        ' get reqd toe elevation
        If FS > 0.0# Then
            ' Compares the resistance accumulated down to each node against the driving total at
            ' the wall bottom. ReqToe is measured from EL(iExc(MyN)), and -1 means the threshold
            ' was never reached.
            For j4 = MyW.iExc(MyN) To jj
                If CumFXRES(j4) >= CumFACTIVE(jj) Then
                    ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(j4)
                    Return FS
                End If
            Next j4
            ReqToe = -1
        End If

        Return FS

    End Function

    ''' <summary>
    ''' Performs the same integration, ratio and toe search as FS_Toe_MULTI_PAS_TOTAL, statement for
    ''' statement. Only the heading written to tempECHO differs, so a change to either function must
    ''' be made in both to keep their results equal.
    ''' </summary>
    Function FS_Toe_MULTI_PAS_DISTRIBUTED(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByVal DR_Side As Integer, ByVal i_SP As Integer, ByRef QL() As Double,
                             ByVal Elpass As Double, ByVal iFXdrive As Integer, ByRef ReqToe As Double, ByRef WaterFDR As Double,
                             ByRef WaterFRES As Double, ByRef UseNetWaterMethodB As Boolean, ByRef FXRdrive As Double, ByRef FXRresist As Double,
                             ByRef tempECHO As String, ByRef MySpaceS As String) As Double

        ' driving types include water in front

        Dim i, jj, j4 As Integer
        Dim FS As Double
        Dim Nd As Integer
        Dim SidePresDR() As Double
        Dim SidePresRES() As Double
        Dim PHIS() As Double
        Dim PHIE() As Double
        Dim CumFXRES(), CumFACTIVE(), Fa(), Ma() As Double

        Nd = MyW.Nd
        ReDim SidePresDR(Nd)
        ReDim SidePresRES(Nd)
        ReDim PHIS(Nd)
        ReDim PHIE(Nd)
        ReDim CumFACTIVE(Nd)
        ReDim CumFXRES(Nd)
        ReDim Fa(Nd)
        ReDim Ma(Nd)

        ' jj bounds every loop. With iFXdrive not less than jj, both totals stay zero and FS is
        ' 1000.
        jj = Find_iAtEL(MyW, ST.WallBottomActive)

        tempECHO = tempECHO & vbCrLf & MySpaceS & "* Wall embedment factor with distributed area method for stage " & MyN & vbCrLf


        If DR_Side = -1 Then
            ' need to set active pressure in passive case to try 1 and zero the really passive ones
            Call Place_SidePres(MyN, MyW, SidePresDR, SidePresRES, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Call Place_SidePresRES(MyN, MyW, PHIS, PHIE, Elpass, 1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)


            For i = 0 To jj    ' add any surcharge (in Qterms) that is assigned to this wall
                Fa(i) = Math.Max(QL(i), 0)
                Ma(i) = Math.Min(QL(i), 0)
            Next i

            ' Resistance takes positive QL and the driving total takes negative QL, and both start
            ' from zero at iFXdrive, exactly as in the TOTAL variant.
            For l = iFXdrive + 1 To jj
                CumFXRES(l) = CumFXRES(l - 1) + (PHIE(l) + PHIS(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Max(QL(l), 0)
            Next l

            For l = iFXdrive + 1 To jj
                CumFACTIVE(l) = CumFACTIVE(l - 1) + (SidePresRES(l) + SidePresDR(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Min(QL(l), 0)
            Next l

        Else
            ' determine side pressures
            Call Place_SidePres(MyN, MyW, SidePresDR, SidePresRES, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Call Place_SidePresRES(MyN, MyW, PHIS, PHIE, Elpass, -1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)

            For i = 0 To jj    ' add any surcharge (in Qterms) that is assigned to this wall
                Fa(i) = Math.Max(QL(i), 0)
                Ma(i) = Math.Min(QL(i), 0)
            Next i

            For l = iFXdrive + 1 To jj
                CumFXRES(l) = CumFXRES(l - 1) + (PHIE(l) + PHIS(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Max(QL(l), 0)
            Next l

            For l = iFXdrive + 1 To jj
                CumFACTIVE(l) = CumFACTIVE(l - 1) + (SidePresRES(l) + SidePresDR(l - 1)) * (MyW.EL(l - 1) - MyW.EL(l)) / 2 + Math.Min(QL(l), 0)
            Next l

        End If

        Try

            FXRdrive = 0
            FXRresist = 0

            ' Only a zero driving total is guarded. A negative one yields a negative FS, which
            ' also skips the toe search.
            If CumFACTIVE(jj) <> 0.0# Then
                FS = CumFXRES(jj) / CumFACTIVE(jj)

                FXRdrive = CumFACTIVE(jj)
                FXRresist = CumFXRES(jj)

                tempECHO = tempECHO & MySpaceS & "* Safety factor calculated at active wall bottom Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                tempECHO = tempECHO & MySpaceS & "* FS.passive = Fres / FxDrive = " & Math.Round(FXRresist, 3) & "/" & Math.Round(FXRdrive, 3) & " = " & Math.Round(FS, 3) & vbCrLf
            ElseIf CumFACTIVE(jj) = 0.0# And CumFXRES(jj) <> 0.0# Then
                tempECHO = tempECHO & MySpaceS & "* Safety factor cannot be calculated because driving force is zero or wall is not active. Wall active bottom at Elevation " & Math.Round(MyW.EL(jj), 3) & vbCrLf
                tempECHO = tempECHO & MySpaceS & "* Set safety factor to 1000 so that the FS does not become critical." & vbCrLf

                FS = 1000.0#
                FXRresist = CumFXRES(jj)
            Else
                ' Both totals are zero: 1000 is returned with nothing echoed.
                FS = 1000.0#
            End If


        Catch ex As Exception

        End Try

        ' get reqd toe elevation
        If FS > 0.0# Then
            ' ReqToe is set to -1 when resistance never reaches the bottom driving
            ' total.
            For j4 = MyW.iExc(MyN) To jj
                ' Each node's running resistance is compared with CumFACTIVE(jj), the driving
                ' total at the bottom, not with the driving total at j4.
                If CumFXRES(j4) >= CumFACTIVE(jj) Then
                    ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(j4)
                    Return FS
                End If
            Next j4
            ReqToe = -1
        End If

        Return FS

    End Function


#End Region

End Module
