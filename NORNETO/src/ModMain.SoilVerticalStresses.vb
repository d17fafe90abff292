' Resizes a support's per-item result arrays and builds the total and effective vertical soil
' stresses on both sides of a wall for one load case MyN. Calculate_VerticalStresses_Soil fills
' SvTL/SvTR node by node from unit weight times depth. It then adds ponded water, slab stresses
' and a lining correction, and finally derives SvL/SvR by subtracting the pore pressures
' WpresL/WpresR, which must already hold case MyN. Elastic_VerticalStresses only adds to
' SvTL/SvTR, so it has to run after the main routine: that routine resets every node below index 0
' to zero and would discard an earlier elastic sum. EQVS_Stress supplies the elastic routine's
' strip loads as the soil weight between a side's reference ground elevation and the surface at a
' given X.
Partial Module ModMain
    ''' <summary>
    ''' Sets every listed support array to upper bound N, so it holds N+1 entries; Preserve keeps
    ''' values up to the old bound and new slots start at False or 0. Any array not listed here
    ''' keeps its old size, and indexing it past that size throws.
    ''' </summary>
    Public Sub REDIM_Support_Parameters(ByVal N As Integer, ByRef MySP As Support)

        REDIM Preserve MySP.IsActive(N)
        REDIM Preserve MySP.IsFixedatEnd(N)
        REDIM Preserve MySP.IsFixedatWall(N)
        REDIM Preserve MySP.IsPrestressed(N)
        REDIM Preserve MySP.wL(N)
        REDIM Preserve MySP.ThermalE(N)
        REDIM Preserve MySP.TreatSlabAsPlug(N)
        REDIM Preserve MySP.AutoLength(N)


        REDIM Preserve MySP.Fx(N)
        REDIM Preserve MySP.FxST(N)
        REDIM Preserve MySP.FxEND(N)
        REDIM Preserve MySP.Pall(N)
        REDIM Preserve MySP.PallGEO(N)
        REDIM Preserve MySP.PallSTR(N)
        REDIM Preserve MySP.Pult(N)
        REDIM Preserve MySP.PultGEO(N)
        REDIM Preserve MySP.PultSTR(N)
        REDIM Preserve MySP.ResultsExist(N)


        REDIM Preserve MySP.StressCheck(N)
        REDIM Preserve MySP.StressCheckGEO(N)
        REDIM Preserve MySP.StressCheckSTR(N)

        REDIM Preserve MySP.MxALL(N)
        REDIM Preserve MySP.MxULT(N)
        REDIM Preserve MySP.MyALL(N)
        REDIM Preserve MySP.MyULT(N)
        REDIM Preserve MySP.FS_ULT(N)
        REDIM Preserve MySP.FS_GEO(N)

        ReDim Preserve MySP.ML(N)
        ReDim Preserve MySP.MR(N)
        ReDim Preserve MySP.MCFactored(N)
        ReDim Preserve MySP.MLfactored(N)
        ReDim Preserve MySP.MRfactored(N)
        ReDim Preserve MySP.MxULTtop(N)
        REDIM Preserve MySP.VL(N)
        REDIM Preserve MySP.VR(N)
        REDIM Preserve MySP.VLfactored(N)
        REDIM Preserve MySP.VRfactored(N)
        REDIM Preserve MySP.VultL(N)
        REDIM Preserve MySP.VultR(N)

        REDIM Preserve MySP.uBottom(N)
        REDIM Preserve MySP.CapGEOcalc(N)
    End Sub
#Region "Vertical Stresses in Soil"
    ''' <summary>
    ''' Works in the unit system set by MyI.ConvG. The loops assume EL falls as the index rises
    ''' (node 0 at the top), so that EL(I-1) - EL(I) is a positive depth step.
    ''' </summary>
    Public Sub Calculate_VerticalStresses_Soil(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MyB As Boring, ByVal MyST As Stage, ByVal MyGWT As GroundWater, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean, ByRef tempUserCode As General_SoilCode, ByRef IncludeSlabsB As Boolean)
        Dim i As Integer
        Dim J As Integer
        Dim LayerIndex As Integer
        Dim LayerCount As Integer
        Dim I2 As Integer
        Dim J2 As Integer
        Dim gU As Double
        Dim sE As Double
        Dim C1 As Double
        Dim sLeft As Integer = 1
        Dim sRight As Integer
        Dim UWF As Double = 1000
        Dim topOfSheetPile As Double = MyW.Top
        Dim i_end As Integer
        Dim MaxWindex As Integer
        Try
            ' If reading the wall elements fails for any reason (for example when none exist), the
            ' Catch falls back to the wall's own top elevation.
            MaxWindex = DS.WallElements.GetUpperBound(0)

            topOfSheetPile = DS.WallElements(0).WallElementsTopEL(MyW, DS.WallElements, Windex)
        Catch ex As Exception
            topOfSheetPile = MyW.Top
        End Try
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        UWF = 1 / MyI.ConvG

        ' The left profile's last point is the one used as ground level next to the wall, while
        ' the right side uses its first point. UWF is 1/ConvG, so dividing by UWF multiplies by
        ' ConvG.
        sLeft = MyST.SurfaceL.GetUpperBound(0)
        sRight = 0
        MyW.Nd = MyW.EL.GetUpperBound(0)
        '''''''''''''''''''''''''''
        'Backfill Side - Left Side
        '''''''''''''''''''''''''''
        'Set up initial surcharge stress:

        Dim BackfillWater As Double = MyGWT.Z(MyN)
        ' A custom water surface replaces the flat levels: the backfill level is read at the wall
        ' X and the excavation level at the first right surface point's X.
        Dim ExcavationWater As Double = MyGWT.Zexc(MyN)
        If MyGWT.UseCustomSurface(MyN) = True Then
            BackfillWater = MyGWT.CustomSurface(MyN).Y_Surface(MyW.X)
            ExcavationWater = MyGWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
        End If
        MyW.SvTL(0, MyN) = 0

        MyW.SvTL(0, MyN) = 0
        ' Only when the wall top is below the left ground is node 0 seeded with the overburden
        ' above it, taken from SVE at the wall top.
        If topOfSheetPile < MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y Then
            C1 = SVE(MyN, MyW.X, topOfSheetPile, BackfillWater, 0, MyST, MyB, MyW, True, MyU, MySoils, DS, False, UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
            MyW.SvTL(0, MyN) += C1
        End If
        LayerCount = MyB.Nlayers
        '_____________________________________________________________
        If LayerCount = 1 Then
            LayerIndex = 1
            ' With one layer the only choice is total weight (gt) at or below water and dry weight
            ' (gd) above it. Example: EL(I-1)=10, EL(I)=8, ground 9 gives SvTL(I) = SvTL(I-1) +
            ' gU*(9-8). Nodes at or above ground stay 0.
            For I = 1 To MyW.SvTL.GetUpperBound(0)
                MyW.SvTL(I, MyN) = 0
                If MyW.EL(I) <= BackfillWater Then gU = MySoils(MyB.Layers(LayerIndex)).gt / UWF Else gU = MySoils(MyB.Layers(LayerIndex)).gd / UWF
                If MyW.EL(I) < MyST.SurfaceL(sLeft).Y Then MyW.SvTL(I, MyN) = MyW.SvTL(I - 1, MyN) + gU * (Math.Min(MyW.EL(I - 1), MyST.SurfaceL(sLeft).Y) - MyW.EL(I))
            Next
        ElseIf LayerCount > 1 Then
            LayerIndex = 1
            ' LayerIndex moves down at most one layer per node, once the node falls below the next
            ' layer's top MyB.EL(LayerIndex+1). The whole step to the node above therefore uses
            ' the weight of the layer at the lower node.
            For I = 1 To MyW.SvTL.GetUpperBound(0)
                MyW.SvTL(I, MyN) = 0
                If (LayerIndex + 1) <= MyB.Nlayers Then
                    If MyW.EL(I) < MyB.EL(LayerIndex + 1) Then LayerIndex = LayerIndex + 1
                End If
                LayerIndex = Math.Min(LayerIndex, MyB.Nlayers)
                If MyW.EL(I) <= BackfillWater Then gU = MySoils(MyB.Layers(LayerIndex)).gt / UWF Else gU = MySoils(MyB.Layers(LayerIndex)).gd / UWF
                If MyW.EL(I) < MyST.SurfaceL(sLeft).Y Then MyW.SvTL(I, MyN) = MyW.SvTL(I - 1, MyN) + gU * (Math.Min(MyW.EL(I - 1), MyST.SurfaceL(sLeft).Y) - MyW.EL(I))
            Next
        End If
        '_____________________________________________________________
        If BackfillWater > MyST.SurfaceL(sLeft).Y Then
            For I = 0 To MyW.EL.GetUpperBound(0)
                If MyW.EL(I) <= BackfillWater Then
                    C1 = (BackfillWater - MyST.SurfaceL(sLeft).Y) * MyGWT.g / UWF
                    For J = I To MyW.Nd
                        If MyW.EL(J) >= MyST.SurfaceL(sLeft).Y Then
                            MyW.SvTL(J, MyN) = MyW.WpresL(J, MyN)
                        ElseIf MyW.EL(J) < MyST.SurfaceL(sLeft).Y Then
                            MyW.SvTL(J, MyN) = MyW.SvTL(J, MyN) + C1
                        End If
                    Next
                    Exit For
                End If
            Next
        End If


        '''''''''''''''''''''''''''
        'Backfill Side - Right Side
        '''''''''''''''''''''''''''
        MyW.SvTR(0, MyN) = 0
        'Set up initial surcharge stress:
        If topOfSheetPile < MyST.SurfaceR(0).Y Then
            ' Right side repeats the left logic, using the first right surface point and the
            ' excavation water level.
            C1 = SVE(MyN, MyST.SurfaceR(0).X, topOfSheetPile, ExcavationWater, 0, MyST, MyB, MyW, True, MyU, MySoils, DS, False, UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
            MyW.SvTR(0, MyN) += C1
        End If
        LayerCount = MyB.Nlayers
        If LayerCount = 1 Then
            LayerIndex = 1
            ' Same single-layer accumulation as the left, measured from the right ground
            ' elevation.
            For I = 1 To MyW.Nd
                MyW.SvTR(I, MyN) = 0
                If MyW.EL(I) <= ExcavationWater Then gU = MySoils(MyB.Layers(LayerIndex)).gt / UWF Else gU = MySoils(MyB.Layers(LayerIndex)).gd / UWF
                If MyW.EL(I) < MyST.SurfaceR(sRight).Y Then MyW.SvTR(I, MyN) = MyW.SvTR(I - 1, MyN) + gU * (Math.Min(MyW.EL(I - 1), MyST.SurfaceR(sRight).Y) - MyW.EL(I))
            Next
        ElseIf LayerCount > 1 Then
            LayerIndex = 1
            ' Same one-layer-per-node advance as on the left side.
            For I = 1 To MyW.Nd
                MyW.SvTR(I, MyN) = 0
                If (LayerIndex + 1) <= MyB.Nlayers Then
                    If MyW.EL(I) < MyB.EL(LayerIndex + 1) Then LayerIndex = LayerIndex + 1
                End If
                LayerIndex = Math.Min(LayerIndex, MyB.Nlayers)
                If MyW.EL(I) <= ExcavationWater Then gU = MySoils(MyB.Layers(LayerIndex)).gt / UWF Else gU = MySoils(MyB.Layers(LayerIndex)).gd / UWF
                If MyW.EL(I) < MyST.SurfaceR(sRight).Y Then MyW.SvTR(I, MyN) = MyW.SvTR(I - 1, MyN) + gU * (Math.Min(MyW.EL(I - 1), MyST.SurfaceR(sRight).Y) - MyW.EL(I))
            Next
        End If
        '_____________________________________________________________

        If ExcavationWater > MyST.SurfaceR(sRight).Y Then
            ' Mirrors the ponded-water step of the left side, with WpresR and the excavation
            ' level.
            For I = 0 To MyW.Nd
                If MyW.EL(I) <= ExcavationWater Then
                    C1 = (ExcavationWater - MyST.SurfaceR(sRight).Y) * MyGWT.g / UWF
                    For J = I To MyW.Nd
                        If MyW.EL(J) >= MyST.SurfaceR(sRight).Y Then
                            MyW.SvTR(J, MyN) = MyW.WpresR(J, MyN)
                        ElseIf MyW.EL(J) < MyST.SurfaceR(sRight).Y Then
                            MyW.SvTR(J, MyN) = MyW.SvTR(J, MyN) + C1

                        End If
                    Next
                    Exit For
                End If
            Next
        End If

        ' Slab stresses are added at every node, read at the wall X for the left side and at the
        ' first right surface X for the right side.
        If IncludeSlabsB Then
            'we should find the wall end/buried elevation (dsTopBuriedEL) and calculate the 
            'the amount of overburden from the slabs?? Use slabs and assume it goes to infinity.
            Dim SvSlabLeft As Double
            Dim SvSlabRight As Double
            For I = 0 To MyW.Nd
                If MyW.EL(I) <= -8 Then I = I
                SvSlabLeft = Slab_VerticalStressAtXZ(MyN, MyW.X, MyW.EL(I), DS, tempUserCode)
                SvSlabRight = Slab_VerticalStressAtXZ(MyN, MyST.SurfaceR(0).X, MyW.EL(I), DS, tempUserCode)
                MyW.SvTL(I, MyN) += SvSlabLeft
                MyW.SvTR(I, MyN) += SvSlabRight
            Next
        End If


        '''''''''''''''''''''''''''
        'HCS LINING Adjustment
        '''''''''''''''''''''''''''
        If MyGWT.UseLining(MyN) Then
            ' When water is plugged on a side, C1 equals the free-water head that the ponded-water
            ' step added (g times ConvG times the head above ground). It is removed from nodes
            ' lying both below the water and below ground. Example: water 12, ground 10 takes
            ' 2*g*ConvG back off.
            Dim L As Double
            If MyST.WaterIsPluggedLeft = True Then
                'remove pressure down to sl
                L = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y
                C1 = BackfillWater - L
                C1 = Math.Max(C1, 0)
                C1 = C1 * MyGWT.g * MyI.ConvG
                If C1 > 0 Then
                    For I = 0 To MyW.Nd
                        If MyW.EL(I) <= BackfillWater And MyW.EL(I) <= L Then
                            MyW.SvTL(I, MyN) += -C1
                        End If
                    Next
                End If
            End If
            If MyST.WaterIsPluggedRight = True Then
                L = MyST.SurfaceR(0).Y
                C1 = ExcavationWater - L
                C1 = Math.Max(C1, 0)
                C1 = C1 * MyGWT.g * MyI.ConvG
                If C1 > 0 Then
                    For I = 0 To MyW.Nd
                        If MyW.EL(I) <= ExcavationWater And MyW.EL(I) <= L Then
                            MyW.SvTR(I, MyN) += -C1
                        End If
                    Next
                End If
            End If
        End If


        '''''''''''''''''''''''
        ' *** Left and Right ***
        '''''''''''''''''''''''
        For I = 0 To MyW.Nd
            ' Effective stress is total minus pore pressure, taken per node.
            MyW.SvL(I, MyN) = MyW.SvTL(I, MyN) - MyW.WpresL(I, MyN)
            MyW.SvR(I, MyN) = MyW.SvTR(I, MyN) - MyW.WpresR(I, MyN)

        Next
    End Sub
#End Region
#Region "Elastic Method for Vertical Stresses"
    ''' <summary>
    ''' Divides each side's surface into strips of width dX, each loaded by a trapezoidal average of
    ''' consecutive EQVS_Stress values. Each strip adds an elastic stress to every node from its
    ''' horizontal offset BqN and depth sz, with VI = 0.25 as the Poisson-type ratio. Nodes at or
    ''' above that side's ground get nothing.
    ''' </summary>
    Public Sub Elastic_VerticalStresses(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MyB As Boring, ByVal MyST As Stage, ByVal MyGWT As GroundWater, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation)

        Dim i As Integer
        Dim k As Integer
        Dim n As Integer


        Dim bx As Double
        Dim BoussinesqZ As Double
        Dim I2 As Integer
        Dim J2 As Integer
        Dim gU As Double
        Dim Sv As Double
        Dim C1 As Double


        Dim VI = 0.25

        Dim MAX_ELl As Integer
        Dim MIN_ELl As Double
        Dim MAX_ELr As Integer
        Dim MIN_ELr As Double

        Dim dX As Double
        Dim ysurface As Double
        Dim SL As Double
        Dim SF As Double
        Dim BqN As Double
        Dim SVtemp As Double
        Dim STemp As Double
        Dim sz As Double
        Dim sx As Double

        'Boussinesq:  dsdz = (2 * load * (Z ^ 3)) / (PI * ((Z ^ 2) + (x ^ 2)) ^ (5 / 2))
        'INITIALIZE EQUIVLENT STATIC SURCHARGE STRESS (Sv) TO ZERO:
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        n = MyW.Nd
        Dim SvlE(n) As Double
        Dim SvrE(n) As Double
        For i = 0 To n
            SvlE(i) = 0
            SvrE(i) = 0
        Next

        MAX_ELl = MyST.SurfaceL.GetUpperBound(0)
        ysurface = MyST.SurfaceL(MAX_ELl).Y

        ' The average node spacing is reused as the horizontal strip width. Example: EL(0)=10,
        ' EL(Nd)=-10, Nd=40 gives dX=0.5.
        dX = (MyW.EL(0) - MyW.EL(MyW.Nd)) / MyW.Nd
        '''''''''''''''''''''''''''
        'Active/Left Side:
        '''''''''''''''''''''''''''
        'Calculate sv for each Y:
        SF = 0
        ' The left side walks with a negative step from the last left point toward the first. If
        ' SurfaceL(0).X is greater than the start, the loop body never runs.
        For sx = MyST.SurfaceL(MAX_ELl).X To MyST.SurfaceL(0).X Step -dX
            SVtemp = EQVS_Stress(sx, MyN, MyST, MyB, True, MyW, MyU, MySoils, MyI)
            ' The first strip has SF=0, so it carries half its value. Example: SVtemp=4, dX=0.5
            ' gives SL=1.
            SL = (SF + SVtemp) * dX / 2
            ' BqN is the distance from the wall to the middle of the strip.
            BqN = MyW.X - sx + dX / 2
            For i = 0 To n
                ' sz is the absolute vertical distance from the node to the Y_Surface elevation
                ' evaluated at BqN.
                sz = Math.Abs(MyW.EL(i) - Y_Surface(MyN, BqN, MyST, MyW))
                bx = sz ^ 2 + BqN ^ 2
                ' The bx > 0 test avoids dividing by zero, and a strip with no load is skipped.
                If bx > 0 And SL <> 0 Then
                    STemp = (SL * sz) / (2 * Math.PI * (1 - VI) * (bx)) * ((3 - 2 * VI) / 2 - (BqN ^ 2) / bx)
                Else
                    STemp = 0
                End If
                If MyW.EL(i) >= MyST.SurfaceL(MAX_ELl).Y Then
                    STemp = 0
                End If
                SvlE(i) = SvlE(i) + STemp
            Next
            SF = SVtemp
        Next

        For i = 0 To n

            MyW.SvTL(i, MyN) = MyW.SvTL(i, MyN) + SvlE(i)
        Next

        '''''''''''''''''''''''''''
        'Passive/Right Side:
        '''''''''''''''''''''''''''
        'Calculate sv for each Y:
        MAX_ELr = MyST.SurfaceR.GetUpperBound(0)
        ysurface = MyST.SurfaceR(0).Y
        dX = (MyW.EL(0) - MyW.EL(MyW.Nd)) / MyW.Nd
        SVtemp = 0
        SF = 0
        ' The right side steps forward from the first to the last right point, with offsets
        ' measured from SurfaceR(0).X.
        For sx = MyST.SurfaceR(0).X To MyST.SurfaceR(MAX_ELr).X Step dX
            SVtemp = EQVS_Stress(sx, MyN, MyST, MyB, False, MyW, MyU, MySoils, MyI)
            SL = (SF + SVtemp) * dX / 2
            BqN = sx - MyST.SurfaceR(0).X + dX / 2
            For i = 0 To n
                sz = Math.Abs(MyW.EL(i) - Y_Surface(MyN, BqN, MyST, MyW))
                bx = sz ^ 2 + BqN ^ 2
                If bx > 0 And SL <> 0 Then
                    STemp = (SL * sz) / (2 * Math.PI * (1 - VI) * bx) * ((3 - 2 * VI) / 2 - (BqN ^ 2) / bx)
                Else
                    STemp = 0
                End If
                If MyW.EL(i) >= MyST.SurfaceR(0).Y Then
                    STemp = 0
                End If
                SvrE(i) = SvrE(i) + STemp
            Next
            SF = SVtemp
        Next

        For i = 0 To n
            MyW.SvTR(i, MyN) = MyW.SvTR(i, MyN) + SvrE(i)
        Next

        n = MyN
    End Sub
    ''' <summary>
    ''' Returns the total-weight soil stress between the side's reference ground (left: last left
    ''' point, right: first right point) and the surface at X. The result is positive when the
    ''' surface at X is higher and negative when it is lower. Only gt is used, and the result is
    ''' multiplied by ConvG.
    ''' </summary>
    Public Function EQVS_Stress(ByVal X As Double, ByVal MyN As Integer, ByVal MyST As Stage, ByVal MyB As Boring, ByVal IsAtLeft As Boolean, ByVal MyW As Wall, ByVal MyU As Integer, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation) As Double

        Dim L As Double
        Dim i As Double

        Dim I2 As Integer
        Dim J2 As Integer
        Dim gU As Double
        Dim Sv As Double
        Dim C1 As Double


        Dim UWF As Double = 1000

        Select Case MyU
            Case 1
                UWF = 1000
            Case 2
                UWF = 1
        End Select
        ' This assignment decides the factor, so the result is scaled by ConvG.
        UWF = 1 / MyI.ConvG

        Dim LayerCount As Double
        Dim MAX_ELl As Double
        Dim sx As Double
        Dim ysurface As Double
        Dim J As Integer


        LayerCount = MyB.Nlayers
        If IsAtLeft Then
            MAX_ELl = MyST.SurfaceL.GetUpperBound(0)
            ysurface = MyST.SurfaceL(MAX_ELl).Y
            sx = Y_Surface(MyN, X, MyST, MyW)

        End If
        If IsAtLeft = False Then
            MAX_ELl = 0
            ysurface = MyST.SurfaceR(MAX_ELl).Y
            sx = Y_Surface(MyN, X, MyST, MyW)
        End If
        ' Each index is set to the layer holding its elevation: the scan runs upward from the
        ' deepest layer and stops at the first layer whose top is at or above that elevation. It
        ' defaults to layer 1.
        Dim ZsurfaceL As Integer = 1
        Dim ZsurfaceX As Integer = 1
        If LayerCount > 1 Then
            For J = LayerCount To 2 Step -1
                If ysurface <= MyB.EL(J) Then
                    ZsurfaceL = J
                    Exit For
                End If
            Next
            For J = LayerCount To 2 Step -1
                If sx <= MyB.EL(J) Then
                    ZsurfaceX = J
                    Exit For
                End If
            Next
        Else
            ZsurfaceX = 1
            ZsurfaceL = 1
        End If

        ' Ground at X is lower, so layer weights are subtracted downward from ysurface. After the
        ' For loop J equals ZsurfaceX, so the last piece uses that layer. Example: ysurface 10, sx
        ' 6, layer 2 top 8, gt 18 and 20 gives -(2*18) - (2*20) = -76.
        If sx <= ysurface Then
            If ZsurfaceX > ZsurfaceL Then
                Dim tempY As Double = ysurface
                For J = ZsurfaceL To ZsurfaceX - 1
                    Sv += -(tempY - MyB.EL(J + 1)) * MySoils(MyB.Layers(J)).gt
                    tempY = MyB.EL(J + 1)
                Next
                Sv += -(tempY - sx) * MySoils(MyB.Layers(J)).gt
            Else
                Sv = -(ysurface - sx) * MySoils(MyB.Layers(ZsurfaceL)).gt
            End If
        Else
            ' Ground at X is higher, so weights are summed downward from sx. After the loop J
            ' equals ZsurfaceL, which supplies the weight of the last piece.
            If ZsurfaceL > ZsurfaceX Then
                Dim tempY As Double = sx
                For J = ZsurfaceX To ZsurfaceL - 1
                    Sv += (tempY - MyB.EL(J + 1)) * MySoils(MyB.Layers(J)).gt
                    tempY = MyB.EL(J + 1)
                Next
                Sv += (tempY - ysurface) * MySoils(MyB.Layers(J)).gt

            Else
                Sv = (sx - ysurface) * MySoils(MyB.Layers(ZsurfaceL)).gt
            End If
        End If
        Sv = Sv / UWF
        Return Sv
    End Function
#End Region
End Module
