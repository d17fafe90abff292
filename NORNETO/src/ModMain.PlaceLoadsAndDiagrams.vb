' Builds, for one stage MyN, the load, shear, moment, slope and deflection diagrams of a wall
' modelled as nodes 0..Nd whose elevations EL fall as the index rises. The pressure routines
' combine left and right soil, surcharge, seismic and water pressures with factors chosen by drive
' side and by whether a node is above, at or below the excavation elevation. They give wi, the
' value at the bottom of the segment ending at a node, and wj, the value at the top of the segment
' starting there; Place_LineLoadQ adds line loads as concentrated node loads QL. Place_Shear turns
' these into shears and Place_Moment turns pressures and shears into moments. The cantilever
' routines then integrate moments from the bottom node upward into slopes and then deflections, so
' each step needs the arrays the previous one filled. Place_FixedCantR rewrites the wall's stored
' side pressures between two nodes and assigns each node a side by the sign of a linearly
' interpolated net pressure.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports DEEPEXCLOUD
Imports CBIOS4NET

Partial Module ModMain
    ''' <summary>
    ''' Lumps each active on-wall line load of wall Windex onto its nearest node as a concentrated
    ''' load in QL, scaled by the load factor and by S at or above ElPass or Sact below it. Any
    ''' exception stops placement silently, keeping the loads placed so far.
    ''' </summary>
    Public Sub Place_LineLoadQ(ByVal MyN As Integer, ByRef QL() As Double, ByRef MyW As Wall, ByRef MYST As Stage, ByVal MyGWT As MODwater.GroundWater, ByRef MyB As ModBorings.Boring, ByVal ElPass As Double, ByVal Dr_Side As Integer, _
                ByVal Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection, _
                ByRef TempUserCode As MOD_SoilCodes.General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, _
                ByRef EchoString As String, ByRef MySpaceS As String)
        'PURPOSE:           design a line Load By placing load on closest node then
        '                   calculating a reaction Load from moment about the next node.

        Dim Ndiv As Integer
        Dim i1(), i2(), j1(), k1() As Double
        ReDim i1(MyW.Nd)
        ReDim i2(MyW.Nd)
        ReDim j1(MyW.Nd)
        ReDim k1(MyW.Nd)

        Dim LLWindex%, i%
        Dim test#, L#, sact#, Z#
        Dim FSact# : FSact = 1

        ' QL must be cleared over 0..Nd because loads are accumulated with +=, and several line
        ' loads may land on the same node.
        For i = 0 To MyW.Nd
            QL(i) = 0.0#
        Next i

        Try 'VALIDATED 4/04

            Ndiv = DS.LineLoads.GetUpperBound(0)
            For LLWindex = 0 To Ndiv


                FSact = 1
                If DS.LineLoads(LLWindex).IsActive(MyN) = True And DS.LineLoads(LLWindex).IsOnWall = True Then

                    ' The factor is computed for every active on-wall load before the wall-index
                    ' test below, so it is also computed for loads on other walls.
                    FSact = LoadFactor_LineLoad(MyN, DS.LineLoads(LLWindex), LLWindex, DS, MYST, _
                                                TempUserCode, SoilCase1, EchoString, Dr_Side, UseStandardFactorB, StandardFactor, MySpaceS)


                    If DS.LineLoads(LLWindex).WallIndex = Windex Then
                        Z = DS.LineLoads(LLWindex).Z(MyN)
                        For i = 1 To MyW.Nd
                            ' Segment i spans EL(i-1) at its top to EL(i) at its bottom. The first
                            ' segment containing Z wins, and a load outside EL(0)..EL(Nd) is not
                            ' placed.
                            If Z <= MyW.EL(i - 1) And Z >= MyW.EL(i) Then
                                L = MyW.EL(i - 1) - MyW.EL(i)
                                ' Loads above the segment midpoint go to the upper node and the
                                ' rest, midpoint included, to the lower one; e.g. EL(i-1)=10 and
                                ' EL(i)=6 give midpoint 8, so Z=9 goes to node i-1 while Z=8 or 7
                                ' goes to node i.
                                If (Z > (MyW.EL(i) + L / 2.0#)) Then
                                    ' The scale depends on the receiving node's elevation, not on
                                    ' Z.
                                    If MyW.EL(i - 1) >= ElPass Then sact = MyW.S Else sact = MyW.Sact
                                    QL(i - 1) = QL(i - 1) + (DS.LineLoads(LLWindex).Px(MyN) * sact * FSact)
                                    Exit For
                                Else
                                    If MyW.EL(i) >= ElPass Then sact = MyW.S Else sact = MyW.Sact
                                    QL(i) = QL(i) + (DS.LineLoads(LLWindex).Px(MyN) * sact * FSact)
                                    Exit For
                                End If
                            End If
                        Next i
                    End If

                End If
            Next LLWindex

        Catch ex As Exception
        End Try 'VALIDATED 4/04
    End Sub

    ''' <summary>
    ''' Fills wi and wj at every node with factored net pressure: left soil, surcharge and seismic
    ''' terms add, right soil subtracts, and water is added either as separately factored sides or
    ''' as one factored net value.
    ''' </summary>
    Public Sub Place_TotalPres(ByVal MyN As Integer, ByRef MyW As Wall, _
                                ByRef wi() As Double, ByRef wj() As Double, ByVal ELpass As Double, ByVal Dr_Side As Integer, _
                                ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean)
        Dim Sinc#, Sdec#, SVinc#, SVdec#, WTinc#, WTdec#
        Dim i As Integer
        Dim WaterF#, FSres#

        ' Left water takes the driving factor when Dr_Side <= 0 and the resisting factor when
        ' Dr_Side > 0; right water takes the other one.
        If Dr_Side > 0 Then
            WaterF = WaterFRES
            FSres = WaterFDR ' OVERWRITE FSres = WaterFDR Feb 2017
        Else
            WaterF = WaterFDR
            FSres = WaterFRES ' OVERWRITE FSres = WaterFDR Feb 2017
        End If

        Dim NetWat#
        Dim SpLinc, SpRinc

        For i = 0 To MyW.Nd
            ' Driving left or zero: above ELpass every term uses S; below it left soil takes Sact
            ' and right soil Spass. A node exactly at ELpass keeps S on its i side and switches
            ' only its j side, so the pressure steps at that node.
            If Dr_Side <= 0 Then
                Select Case MyW.EL(i)
                    Case Is > ELpass
                        Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S
                        WTinc = MyW.S : WTdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                    Case Is = ELpass
                        Sinc = MyW.S : Sdec = MyW.Sact : SVinc = MyW.S : SVdec = MyW.Spass
                        WTinc = MyW.S : WTdec = MyW.Swater : SpLinc = MyW.S : SpRinc = MyW.Sact
                    Case Is < ELpass
                        Sinc = MyW.Sact : Sdec = MyW.Sact : SVinc = MyW.Spass : SVdec = MyW.Spass
                        WTinc = MyW.Swater : WTdec = MyW.Swater : SpLinc = MyW.Sact : SpRinc = MyW.Sact
                End Select
            Else
                ' Driving right swaps the soil factors (left Spass, right Sact), while surcharge
                ' and seismic terms keep Sact below ELpass as in the other branch.
                Select Case MyW.EL(i)
                    Case Is > ELpass
                        Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S
                        WTinc = MyW.S : WTdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                    Case Is = ELpass
                        Sinc = MyW.S : Sdec = MyW.Spass : SVinc = MyW.S : SVdec = MyW.Sact
                        WTinc = MyW.S : WTdec = MyW.Swater : SpLinc = MyW.S : SpRinc = MyW.Sact
                    Case Is < ELpass
                        Sinc = MyW.Spass : Sdec = MyW.Spass : SVinc = MyW.Sact : SVdec = MyW.Sact
                        WTinc = MyW.Swater : WTdec = MyW.Swater : SpLinc = MyW.Sact : SpRinc = MyW.Sact
                End Select
            End If

            ' Surcharge and seismic terms use SpLinc on the i side and SpRinc on the j side; the
            ' two differ only at the node at ELpass.
            wi(i) = (Sinc * MyW.SpLI(i).R(MyN)) + (SpLinc * MyW.QpresI(i, MyN)) - (MyW.SpRI(i).R(MyN) * SVinc) + (SpLinc * MyW.EQI(i, MyN))
            wj(i) = (Sdec * MyW.SpLJ(i).R(MyN)) + (SpRinc * MyW.QpresJ(i, MyN)) - (MyW.SpRJ(i).R(MyN) * SVdec) + (SpRinc * MyW.EQJ(i, MyN))

            If UseNetWaterPressureMethodB = False Then
                wi(i) = wi(i) + WTinc * ((WaterF * MyW.WpresL(i, MyN)) - (FSres * MyW.WpresR(i, MyN)))
                wj(i) = wj(i) + WTdec * ((WaterF * MyW.WpresL(i, MyN)) - (FSres * MyW.WpresR(i, MyN)))
            Else
                ' Only the difference left minus right is factored: by WaterFDR when it pushes
                ' toward the drive side and by WaterFRES otherwise. E.g. WpresL 5, WpresR 2,
                ' driving left with WaterFDR 1.2 gives 3 × 1.2 = 3.6. A zero difference stays
                ' zero.
                NetWat = MyW.WpresL(i, MyN) - MyW.WpresR(i, MyN)
                If Dr_Side <= 0 Then
                    If NetWat > 0 Then
                        NetWat = NetWat * WaterFDR
                    ElseIf NetWat < 0 Then
                        NetWat = NetWat * WaterFRES
                    End If
                Else
                    If NetWat < 0 Then
                        NetWat = NetWat * WaterFDR
                    ElseIf NetWat > 0 Then
                        NetWat = NetWat * WaterFRES
                    End If
                End If
                wi(i) = wi(i) + (WTinc * NetWat)
                wj(i) = wj(i) + (WTdec * NetWat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Vi(i) is the shear just above node i and Vj(i) the shear just below it, after adding QL(i)
    ''' and FX(i). Each segment adds the trapezoid area of wj(i-1) and wi(i) over its height; e.g.
    ''' QL(0)=2, wj(0)=0, wi(1)=4 over height 2 gives Vi(1)=6. FX(0) is not applied. Returns the
    ''' shear below the bottom node.
    ''' </summary>
    Public Function Place_Shear(ByVal MyN As Integer, ByRef MyW As Wall, _
                                ByRef Vi() As Double, ByRef Vj() As Double, ByRef wi() As Double, ByRef wj() As Double, ByRef QL() As Double, ByRef FX() As Double) As Double
        Dim i As Integer

        Vi(0) = 0.0#
        Vj(0) = QL(0)
        For i = 1 To MyW.Nd
            Vi(i) = Vj(i - 1) + (((wi(i) + wj(i - 1)) * (MyW.EL(i - 1) - MyW.EL(i))) / 2.0#)
            Vj(i) = Vi(i) + QL(i) + FX(i)
        Next i
        Place_Shear = Vj(MyW.Nd)
    End Function

    ''' <summary>
    ''' Integrates from the top down with M1(0)=0 using Vj, wi and wj from Place_Shear and
    ''' Place_TotalPres, then flips every sign to give the bending moment diagram. Returns the
    ''' flipped moment at the bottom node.
    ''' </summary>
    Public Function Place_Moment(ByVal MyN As Integer, ByRef MyW As Wall, _
                        ByRef M1() As Double, ByRef Vi() As Double, ByRef Vj() As Double, ByRef wi() As Double, ByRef wj() As Double, ByRef QL() As Double)
        Dim i As Integer
        Dim Li#, Lmax#

        M1(0) = 0.0#
        For i = 1 To MyW.Nd
            Li = MyW.EL(i - 1) - MyW.EL(i)
            ' Each step subtracts the moment of the segment's linear load about its lower node,
            ' made of a uniform part wj·L²/2 and a triangular part (wi−wj)·L²/6, plus Vj(i-1)·L.
            ' E.g. wj(i-1)=0, wi(i)=6, L=2, Vj(i-1)=0 gives −4, which becomes 4 after the flip.
            M1(i) = M1(i - 1) - (0.5 * wj(i - 1) * (Li ^ 2)) - ((wi(i) - wj(i - 1)) * (Li ^ 2) / 6.0#) - (Vj(i - 1) * Li)
        Next i 'FIXED 5/3/98

        For i = 0 To MyW.Nd
            M1(i) = -M1(i)
        Next i 'TURN into BMD

        Place_Moment = M1(MyW.Nd)
    End Function

    ''' <summary>
    ''' Same step as Place_Moment for nodes i1+1..i2 only, with no sign flip. It starts from
    ''' whatever M1(i1) already holds and resets only M1(0). It returns M1(Nd), which the loop
    ''' changes only when i2 is Nd.
    ''' </summary>
    Public Function Place_MomentFromNodeToNode(ByVal MyN As Integer, ByRef MyW As Wall, _
                      ByRef M1() As Double, ByRef Vi() As Double, ByRef Vj() As Double, ByRef wi() As Double, _
                       ByRef wj() As Double, ByRef QL() As Double, ByRef i1 As Integer, ByRef i2 As Integer)
        Dim i As Integer
        Dim Li#, Lmax#
        'Place M at Node i1
        M1(0) = 0.0#
        For i = i1 + 1 To i2
            Li = MyW.EL(i - 1) - MyW.EL(i)
            M1(i) = M1(i - 1) - (0.5 * wj(i - 1) * (Li ^ 2)) - ((wi(i) - wj(i - 1)) * (Li ^ 2) / 6.0#) - (Vj(i - 1) * Li)
        Next i 'FIXED 5/3/98


        Place_MomentFromNodeToNode = M1(MyW.Nd)
    End Function
    ''' <summary>
    ''' Returns the first index in i1..i2 whose moment is zero (past i1) or whose sign differs from
    ''' the sign at i1; e.g. M1 = 5, 3, −2 from i1=0 returns 2. If M1(i1) is zero, its sign counts
    ''' as 0, so the next nonzero or zero node is returned.
    ''' </summary>
    Public Function I_ZeroMoment(ByVal MyN As Integer, ByVal i1 As Integer, ByVal i2 As Integer, ByRef M1() As Double, ByRef MyW As Wall, ByVal DR_Side As Integer) As Integer
        'PURPOSE:       FIND I WHERE MOMENT = 0
        Dim i%, si1%, si2%
        I_ZeroMoment = -1
        Try
            ' A zero M1(i1) makes 0/0, which cannot be stored in the integer si1 and throws, so
            ' the catch sets the sign to 0.
            si1 = M1(i1) / Math.Abs(M1(i1))
        Catch ex As Exception
            si1 = 0
        End Try
        For i = i1 To i2
            If M1(i) <> 0.0# Then
                ' If the sign at i cannot be converted to an integer, node i is returned as the
                ' crossing.
                Try
                    si2 = M1(i) / Math.Abs(M1(i))
                Catch ex As Exception
                    I_ZeroMoment = i
                    Exit For
                End Try
                If si2 <> si1 Then
                    I_ZeroMoment = i
                    Exit For 'exit for
                End If
            Else
                ' A zero exactly at i1 is skipped so that a scan starting on a zero does not
                ' return at once.
                If i > i1 Then I_ZeroMoment = i : Exit For
            End If
        Next i
        ' returns -1 if no zero point was found
    End Function

    ''' <summary>
    ''' If i2 runs past the array, entries up to its end are written and the error is ignored.
    ''' </summary>
    Public Sub Set_Value(ByVal Val As Double, ByVal i1 As Integer, ByVal i2 As Integer, ByRef Array1() As Double)
        Dim i As Integer

        Try
            For i = i1 To i2
                Array1(i) = Val
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Integrates slopes from the bottom node upward, adding each segment's rotation to TH(i+1), so
    ''' TH(Nd) must already hold the starting slope. Each segment uses the bottom pressure V1, the
    ''' pressure gradient thBar, the negated shear M0 and the moment th0 at the lower node, divided
    ''' by EI.
    ''' </summary>
    Public Function Place_CantSlope(ByVal MyN As Integer, ByRef MyW As Wall, _
                ByRef TH() As Double, ByRef M1() As Double, ByRef Vi() As Double, _
                        ByRef Vj() As Double, ByRef wi() As Double, ByRef wj() As Double, _
                        ByRef QL() As Double, ByRef MyI As MODprojectInfo.ProjectInformation)
        'PURPOSE:       Place unrestrained slope of cantilever wall
        Dim i%
        Dim Li#, V0#, V1#, M0#, th0#, th1#, thBar#
        Dim ConvL1#, ConvL2#
        Dim ConvE# = 1 / 12
        Dim ConvEIBuild# = 1
        Dim EIbar#
        Dim test#
        ConvL1 = 12 'FT TO IN
        ConvL2 = 12

        ' With UnitSystem 2 or higher the next block replaces these values, so the factors that
        ' take effect are ConvLD, 1/ConvLD and 1.
        If MyI.UnitSystem = 2 Then
            ConvL1 = 100
            ConvL2 = 100
            ConvE = 1 / 100
            ConvEIBuild = 10000
        End If
        If MyI.UnitSystem >= 2 Then
            ConvL1 = MyI.ConvLD
            ConvL2 = MyI.ConvLD
            ConvE = 1 / MyI.ConvLD
            ConvEIBuild = 1
        End If

        ' Only M1(0) is reset. The loop reads M1 only at i+1 ≥ 1, so the moments from Place_Moment
        ' are used as they stand.
        M1(0) = 0.0#
        For i = MyW.Nd - 1 To 0 Step -1
            Li = ConvL1 * (MyW.EL(i) - MyW.EL(i + 1))
            V0 = wj(i) * ConvE
            V1 = wi(i + 1) * ConvE
            M0 = -Vi(i + 1)
            th0 = M1(i + 1) * ConvL2
            ' thBar is the pressure change per converted unit length from bottom to top; adjacent
            ' nodes must differ in elevation because Li is the divisor.
            thBar = (V0 - V1) / Li
            EIbar = MyW.EI(i, MyN) * ConvEIBuild
            ' Slope change over the segment: load terms V1·L³/6 and thBar·L⁴/24, shear term
            ' M0·L²/2 and moment term th0·L, all divided by the stage EI of segment i.
            test = (1 / EIbar) * ((V1 * Li ^ 3 / 6) + (thBar * Li ^ 4 / 24) + (M0 * Li ^ 2 / 2) + (th0 * Li))
            TH(i) = TH(i + 1) + test 'FIXED IN 5/3/98
        Next i
    End Function

    ''' <summary>
    ''' Integrates deflections upward from DX0(Nd). Each segment adds its closed-form bending
    ''' deflection plus TH(i+1) times its length, and all results are then scaled by ConvDispL. It
    ''' needs TH from Place_CantSlope and the same M1, Vi, wi and wj.
    ''' </summary>
    Public Function Place_CantDeflections(ByVal MyN As Integer, ByRef MyW As Wall, ByRef DX1() As Double, ByRef DX0() As Double, ByRef TH() As Double, _
                ByRef M1() As Double, ByRef Vi() As Double, ByRef Vj() As Double, ByRef wi() As Double, ByRef wj() As Double, _
                ByRef QL() As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        'PURPOSE:       Place unrestrained deflections of cantilever wall
        Dim i%
        Dim Li#
        Dim th0#, th1#, thBar#, V0#, V1#, M0#, test#
        Dim ConvL# = 1
        Dim ConvE# = 1
        Dim ConvV# = 1
        Dim ConvM# = 1
        Dim ConvEIBuild# = 144
        Dim ConvDispL# = 12
        Dim EIbar#

        ' For UnitSystem 2 or higher the next block overrides these, leaving ConvLD for lengths,
        ' 1/ConvLD for pressures and 1 for EI and displacement scaling.
        If MyI.UnitSystem = 2 Then
            ConvL = 100
            ConvE = 100
            ConvM = 1
            ConvEIBuild = 10000
            ConvDispL = 1
        End If
        If MyI.UnitSystem >= 2 Then
            ConvL = MyI.ConvLD
            ConvE = MyI.ConvLD
            ConvV = 1 / MyI.ConvLD
            ConvM = 1
            ConvEIBuild = 1
            ConvDispL = 1
        End If

        M1(0) = 0.0#
        DX1(MyW.Nd) = DX0(MyW.Nd)
        For i = MyW.Nd - 1 To 0 Step -1
            Li = ConvL * (MyW.EL(i) - MyW.EL(i + 1))
            V0 = wj(i) * ConvV
            V1 = wi(i + 1) * ConvV
            M0 = -Vi(i + 1) * ConvM
            th0 = M1(i + 1) * ConvE
            thBar = (V0 - V1) / Li
            EIbar = MyW.EI(i, MyN) * ConvEIBuild
            ' One integration beyond Place_CantSlope: each term gains a power of L and the
            ' matching divisor (24, 120, 6, 2).
            test = (V1 * Li ^ 4 / 24) + (thBar * Li ^ 5 / 120) + (M0 * Li ^ 3 / 6) + (th0 * Li ^ 2 / 2)
            ' TH(i+1)·Li carries the rotation of the lower node up the segment as rigid movement.
            DX1(i) = DX1(i + 1) + ((1 / EIbar) * test) + TH(i + 1) * Li
        Next i
        ' Scaling runs after the loop, so every node is scaled, including DX1(Nd) copied from DX0;
        ' with default units ConvDispL is 12.
        For i = 0 To MyW.Nd
            DX1(i) = DX1(i) * ConvDispL
        Next
    End Function
    ''' <summary>
    ''' Overwrites the wall's stored side pressures at nodes i1 and i2 with the given active and
    ''' passive values. It then takes net soil pressure at i1 (j side) and at i2 (i side) and
    ''' interpolates linearly in elevation. Each node below i1 goes to Place_RsoilAtIforW with side
    ''' −1 where the value is zero or negative, else 1. Only DR_SIDE −1 and 1 do anything.
    ''' </summary>
    Public Sub Place_FixedCantR(ByVal MyN As Integer, ByVal DR_SIDE As Integer, ByRef MyW As Wall, ByVal i1 As Integer, ByVal i2 As Integer, _
                        ByRef saLI() As Double, ByRef saLJ() As Double, _
                        ByRef spLI() As Double, ByRef spLJ() As Double, _
                        ByRef saRI() As Double, ByRef saRJ() As Double, _
                        ByRef spRI() As Double, ByRef spRJ() As Double)
        Dim i As Integer
        Dim EExc#, EResL#, Eresr#, ExcR#, ExcRatR#
        Dim CantWtest(), wi() As Double
        Dim test#, Ldb#
        ReDim CantWtest(MyW.Nd)
        ReDim wi(MyW.Nd)
        ' i2 must lie below i1 so that Ldb is positive, since the interpolation rate divides by
        ' it.
        Ldb = MyW.EL(i1) - MyW.EL(i2)
        Select Case DR_SIDE
            Case -1 'drive left
                ' Driving left: at i1 the right side takes the passive values and the left the
                ' active ones, reversed at i2. These writes come first because Place_SOILWAtI
                ' reads the same MyW entries.
                MyW.SpRJ(i1).R(MyN) = spRJ(i1)
                MyW.SpLJ(i1).R(MyN) = saLJ(i1)
                MyW.SpRI(i1).R(MyN) = spRI(i1)
                MyW.SpLI(i1).R(MyN) = saLI(i1)
                MyW.SpRJ(i2).R(MyN) = saRJ(i2)
                MyW.SpLJ(i2).R(MyN) = spLJ(i2)
                MyW.SpRI(i2).R(MyN) = saRI(i2)
                MyW.SpLI(i2).R(MyN) = spLI(i2)
                ' EExc is the j-side soil pressure at i1 and Eresr the i-side value at i2; the i2
                ' call always uses side 1.
                Place_SOILWAtI(MyN, MyW, i1, EResL, EExc, MyW.iExc(MyN), DR_SIDE)
                Place_SOILWAtI(MyN, MyW, i2, Eresr, ExcR, MyW.iExc(MyN), 1)
                ' E.g. EExc −10 and Eresr 20 over Ldb 6 give 5 per unit, so a node 2 below i1 gets
                ' 0 and takes side −1.
                ExcRatR = (Eresr - EExc) / Ldb
                CantWtest(i1) = EExc
                For i = i1 To i2 - 1
                    CantWtest(i) = EExc + (ExcRatR * (MyW.EL(i1) - MyW.EL(i)))
                    EResL = CantWtest(i)
                Next i
                CantWtest(i2) = Eresr

                For i = i1 + 1 To i2
                    If CantWtest(i) <= 0.0# Then _
                        Place_RsoilAtIforW(MyN, MyW, i, CantWtest(i), CantWtest(i), MyW.iExc(MyN), -1, _
                                   saLI, saLJ, spLI, spLJ, saRI, saRJ, spRI, spRJ) _
                     Else Place_RsoilAtIforW(MyN, MyW, i, CantWtest(i), CantWtest(i), MyW.iExc(MyN), 1, _
                                  saLI, saLJ, spLI, spLJ, saRI, saRJ, spRI, spRJ)
                Next i
            Case 1 'drive right
                ' Driving right mirrors the assignments: active on the right at i1 and on the left
                ' at i2, passive on the opposite sides.
                MyW.SpRJ(i1).R(MyN) = saRJ(i1)
                MyW.SpLJ(i1).R(MyN) = spLJ(i1)
                MyW.SpRI(i1).R(MyN) = saRI(i1)
                MyW.SpLI(i1).R(MyN) = spLI(i1)
                MyW.SpRJ(i2).R(MyN) = spRJ(i2)
                MyW.SpLJ(i2).R(MyN) = saLJ(i2)
                MyW.SpRI(i2).R(MyN) = spRI(i2)
                MyW.SpLI(i2).R(MyN) = saLI(i2)
                Place_SOILWAtI(MyN, MyW, i1, EResL, EExc, MyW.iExc(MyN), DR_SIDE)
                Place_SOILWAtI(MyN, MyW, i2, Eresr, ExcR, MyW.iExc(MyN), 1)
                ExcRatR = (Eresr - EExc) / Ldb
                CantWtest(i1) = EExc
                For i = i1 To i2 - 1
                    CantWtest(i) = EExc + (ExcRatR * (MyW.EL(i1) - MyW.EL(i)))
                    EResL = CantWtest(i)
                Next i
                CantWtest(i2) = Eresr

                For i = i1 + 1 To i2
                    If CantWtest(i) <= 0.0# Then _
                        Place_RsoilAtIforW(MyN, MyW, i, CantWtest(i), CantWtest(i), MyW.iExc(MyN), -1, _
                                   saLI, saLJ, spLI, spLJ, saRI, saRJ, spRI, spRJ) _
                    Else Place_RsoilAtIforW(MyN, MyW, i, CantWtest(i), CantWtest(i), MyW.iExc(MyN), 1, _
                                  saLI, saLJ, spLI, spLJ, saRI, saRJ, spRI, spRJ)
                Next i
        End Select


    End Sub

    ''' <summary>
    ''' Single-node form of Place_TotalPres without seismic terms. Only Dr_Side = −1 takes the
    ''' drive-left soil factors; 0 falls to the drive-right set.
    ''' </summary>
    Public Sub Place_TotalWAtI(ByVal MyN As Integer, ByRef MyW As Wall, ByVal i As Integer, _
                                ByRef wi As Double, ByRef wj As Double, ByVal ELpass As Double, _
                                ByVal Dr_Side As Integer, _
                           ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean)
        '12******* 9 Place weight of Total & Walls  ************
        Dim Sinc#, Sdec#, SVinc#, SVdec#, WTinc#, WTdec#, SpLinc#, SpRinc#
        Dim WaterF#, FSres#
        Dim NetWat#

        If Dr_Side > 0 Then
            WaterF = WaterFRES
            FSres = WaterFDR ' OVERWRITE FSres = WaterFDR Feb 2017
        Else
            WaterF = WaterFDR
            FSres = WaterFRES ' OVERWRITE FSres = WaterFDR Feb 2017
        End If

        If Dr_Side = -1 Then
            Select Case MyW.EL(i)
                Case Is > ELpass
                    Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S
                    WTinc = MyW.S : WTdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                Case Is = ELpass
                    Sinc = MyW.S : Sdec = MyW.Sact : SVinc = MyW.S : SVdec = MyW.Spass
                    WTinc = MyW.S : WTdec = MyW.Swater : SpLinc = MyW.S : SpRinc = MyW.Sact
                Case Is < ELpass
                    Sinc = MyW.Sact : Sdec = MyW.Sact : SVinc = MyW.Spass : SVdec = MyW.Spass
                    WTinc = MyW.Swater : WTdec = MyW.Swater : SpLinc = MyW.Sact : SpRinc = MyW.Sact
            End Select
        Else
            Select Case MyW.EL(i)
                Case Is > ELpass
                    Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S
                    WTinc = MyW.S : WTdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                Case Is = ELpass
                    Sinc = MyW.S : Sdec = MyW.Spass : SVinc = MyW.S : SVdec = MyW.Sact
                    WTinc = MyW.S : WTdec = MyW.Swater : SpLinc = MyW.S : SpRinc = MyW.Sact
                Case Is < ELpass
                    Sinc = MyW.Spass : Sdec = MyW.Spass : SVinc = MyW.Sact : SVdec = MyW.Sact
                    WTinc = MyW.Swater : WTdec = MyW.Swater : SpLinc = MyW.Sact : SpRinc = MyW.Sact
            End Select
        End If


        'place  soil, soil surcharge, water pressure
        wi = (Sinc * MyW.SpLI(i).R(MyN)) + (SpLinc * MyW.QpresI(i, MyN)) - (MyW.SpRI(i).R(MyN) * SVinc)
        wj = (Sdec * MyW.SpLJ(i).R(MyN)) + (SpRinc * MyW.QpresJ(i, MyN)) - (MyW.SpRJ(i).R(MyN) * SVdec)

        ' The water rules match Place_TotalPres, so in the net method Dr_Side 0 still follows the
        ' drive-left sign rule, unlike the soil factors above.
        If UseNetWaterPressureMethodB = False Then
            wi = wi + WTinc * ((WaterF * MyW.WpresL(i, MyN)) - (FSres * MyW.WpresR(i, MyN)))
            wj = wj + WTdec * ((WaterF * MyW.WpresL(i, MyN)) - (FSres * MyW.WpresR(i, MyN)))
        Else
            NetWat = MyW.WpresL(i, MyN) - MyW.WpresR(i, MyN)
            If Dr_Side <= 0 Then
                If NetWat > 0 Then
                    NetWat = NetWat * WaterFDR
                ElseIf NetWat < 0 Then
                    NetWat = NetWat * WaterFRES
                End If
            Else
                If NetWat < 0 Then
                    NetWat = NetWat * WaterFDR
                ElseIf NetWat > 0 Then
                    NetWat = NetWat * WaterFRES
                End If
            End If
            wi = wi + (WTinc * NetWat)
            wj = wj + (WTdec * NetWat)
        End If


    End Sub
    ''' <summary>
    ''' Same as Place_TotalWAtI except every Spass factor is multiplied by FSres; e.g. FSres 0.5
    ''' halves the passive soil term below ELpass. Water uses only WaterFDR and WaterFRES, not
    ''' FSres.
    ''' </summary>
    Public Sub Place_TotalWAtIwithFSres(ByVal MyN As Integer, ByRef MyW As Wall, ByVal i As Integer, _
                            ByRef wi As Double, ByRef wj As Double, ByVal ELpass As Double, _
                            ByVal Dr_Side As Integer, _
                       ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean, ByRef FSres As Double)
        '12******* 9 Place weight of Total & Walls  ************
        Dim Sinc#, Sdec#, SVinc#, SVdec#, WTinc#, WTdec#, SpLinc#, SpRinc#
        Dim WaterF#, WaterFS#
        Dim NetWat#

        ' WaterFS holds the right-side water factor, kept apart from the FSres argument.
        If Dr_Side > 0 Then
            WaterF = WaterFRES
            WaterFS = WaterFDR
        Else
            WaterF = WaterFDR
            WaterFS = WaterFRES
        End If

        If Dr_Side = -1 Then
            Select Case MyW.EL(i)
                Case Is > ELpass
                    Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S
                    WTinc = MyW.S : WTdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                Case Is = ELpass
                    Sinc = MyW.S : Sdec = MyW.Sact : SVinc = MyW.S : SVdec = MyW.Spass * FSres
                    WTinc = MyW.S : WTdec = MyW.Swater : SpLinc = MyW.S : SpRinc = MyW.Sact
                Case Is < ELpass
                    Sinc = MyW.Sact : Sdec = MyW.Sact : SVinc = MyW.Spass * FSres : SVdec = MyW.Spass * FSres
                    WTinc = MyW.Swater : WTdec = MyW.Swater : SpLinc = MyW.Sact : SpRinc = MyW.Sact
            End Select
        Else
            Select Case MyW.EL(i)
                Case Is > ELpass
                    Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S
                    WTinc = MyW.S : WTdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                Case Is = ELpass
                    Sinc = MyW.S : Sdec = MyW.Spass * FSres : SVinc = MyW.S : SVdec = MyW.Sact
                    WTinc = MyW.S : WTdec = MyW.Swater : SpLinc = MyW.S : SpRinc = MyW.Sact
                Case Is < ELpass
                    Sinc = MyW.Spass * FSres : Sdec = MyW.Spass * FSres : SVinc = MyW.Sact : SVdec = MyW.Sact
                    WTinc = MyW.Swater : WTdec = MyW.Swater : SpLinc = MyW.Sact : SpRinc = MyW.Sact
            End Select
        End If


        'place  soil, soil surcharge, water pressure
        wi = (Sinc * MyW.SpLI(i).R(MyN)) + (SpLinc * MyW.QpresI(i, MyN)) - (MyW.SpRI(i).R(MyN) * SVinc)
        wj = (Sdec * MyW.SpLJ(i).R(MyN)) + (SpRinc * MyW.QpresJ(i, MyN)) - (MyW.SpRJ(i).R(MyN) * SVdec)

        If UseNetWaterPressureMethodB = False Then
            wi = wi + WTinc * ((WaterF * MyW.WpresL(i, MyN)) - (WaterFS * MyW.WpresR(i, MyN)))
            wj = wj + WTdec * ((WaterF * MyW.WpresL(i, MyN)) - (WaterFS * MyW.WpresR(i, MyN)))
        Else
            NetWat = MyW.WpresL(i, MyN) - MyW.WpresR(i, MyN)
            If Dr_Side <= 0 Then
                If NetWat > 0 Then
                    NetWat = NetWat * WaterFDR
                ElseIf NetWat < 0 Then
                    NetWat = NetWat * WaterFRES
                End If
            Else
                If NetWat < 0 Then
                    NetWat = NetWat * WaterFDR
                ElseIf NetWat > 0 Then
                    NetWat = NetWat * WaterFRES
                End If
            End If
            wi = wi + (WTinc * NetWat)
            wj = wj + (WTdec * NetWat)
        End If


    End Sub
    ''' <summary>
    ''' Net soil pressure only, left minus right, at node i with the same side factors as
    ''' Place_TotalWAtI and no surcharge or water. Place_FixedCantR calls it with ELpass taken from
    ''' MyW.iExc.
    ''' </summary>
    Public Sub Place_SOILWAtI(ByVal MyN As Integer, ByRef MyW As Wall, ByVal i As Integer, _
                        ByRef wi As Double, ByRef wj As Double, ByVal ELpass As Double, ByVal Dr_Side As Integer)

        Dim Sinc#, Sdec#, SVinc#, SVdec#, SpLinc#, SpRinc#

        'PLACE SOIL oNLY
        If Dr_Side = -1 Then
            Select Case MyW.EL(i)
                Case Is > ELpass
                    Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                Case Is = ELpass
                    Sinc = MyW.S : Sdec = MyW.Sact : SVinc = MyW.S : SVdec = MyW.Spass : SpLinc = MyW.S : SpRinc = MyW.Sact
                Case Is < ELpass
                    Sinc = MyW.Sact : Sdec = MyW.Sact : SVinc = MyW.Spass : SVdec = MyW.Spass : SpLinc = MyW.Sact : SpRinc = MyW.Sact
            End Select
        Else
            Select Case MyW.EL(i)
                Case Is > ELpass
                    Sinc = MyW.S : Sdec = MyW.S : SVinc = MyW.S : SVdec = MyW.S : SpLinc = MyW.S : SpRinc = MyW.S
                Case Is = ELpass
                    Sinc = MyW.S : Sdec = MyW.Spass : SVinc = MyW.S : SVdec = MyW.Sact : SpLinc = MyW.S : SpRinc = MyW.Sact
                Case Is < ELpass
                    Sinc = MyW.Spass : Sdec = MyW.Spass : SVinc = MyW.Sact : SVdec = MyW.Sact : SpLinc = MyW.Sact : SpRinc = MyW.Sact
            End Select
        End If
        ' wi uses the i-side (above node) factors and wj the j-side ones, so the two differ at the
        ' node at ELpass.
        wi = (Sinc * MyW.SpLI(i).R(MyN)) - (MyW.SpRI(i).R(MyN) * SVinc)
        wj = (Sdec * MyW.SpLJ(i).R(MyN)) - (MyW.SpRJ(i).R(MyN) * SVdec)

    End Sub

End Module
