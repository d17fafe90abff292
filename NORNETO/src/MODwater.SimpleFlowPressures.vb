' Works out the water pressures that act on each side of a retaining wall for one stage index and
' writes them into the wall's WpresL and WpresR arrays, one column per stage. Water_SimpleFlow
' models steady vertical seepage: down the wet soil on the high-water side, under the wall toe and
' up the other side, through each boring layer's Kz. Water_Custom instead interpolates user
' pressure lines onto the wall nodes. Water_Custom_UatXZ, Water_EL and Water_U answer single-point
' queries for a pressure or a water level. Every routine converts a head to a pressure as head × g
' / ConvGusr, and progress messages go to MyScratch.
Partial Module MODwater

#Region " Simple flow calculation "
    ' Simple flow calculation; for water tables at different heights                                
    Sub Water_SimpleFlow(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MyST As Stage, ByVal MyGWT As GroundWater, ByVal MyBR As Boring, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation)
        Dim HWl As Double                       'Left water level
        Dim HWr As Double                       'Right water level
        ' U is the flow resistance of the seepage path: the sum of each layer's wetted thickness
        ' divided by its Kz, on both sides.
        Dim U As Double
        Dim Qtot As Double
        Dim Hpress As Double
        ' HcR is the running hydraulic head, carried node by node as the walk goes down one side
        ' of the wall.
        Dim HcR As Double
        ' I_2 is the head difference that drives the flow, and so it sets Qtot.
        Dim I_2 As Double
        Dim MyWtop As Double
        Dim i As Integer
        Dim j As Integer
        Dim p As Integer
        ' OKend, p and WallLayer are layer numbers that are only written to the log.
        Dim OKend As Integer
        Dim WallLayer As Integer
        Dim FirstWetLayer As Integer
        Dim n As Integer
        Dim XsurfaceY As Integer

        ' The per-layer arrays take indices 0 to Nlayers+2, with layers counted from 1. Index 0 of
        ' dl stays zero so that the wet-layer scan further down has a start point.
        j = MyBR.Nlayers + 2
        Dim d(j) As Double
        Dim dl(j) As Double
        Dim dr(j) As Double
        Dim drs(j) As Double

        ' Pressures come out as head × g / ConvGusr, so with g = 10 a 2 m head gives 2 × 10 / 1000
        ' = 0.02.
        Dim ConvGusr As Double = 1000   '1=kN/m3;  1.1=kN/m2;  2=kg/m3;  2.1=kg/m2;  3=tf/m3;  3.1=tf/m2;  4=lb/cf;  4.1=lb/sqinch 
        ' Unit systems from 2 upward use the reciprocal of the project's ConvG as the divisor
        ' instead of 1000.
        If MyI.UnitSystem >= 2 Then         'Nasty check for units values if stuff changes!
            ConvGusr = 1 / MyI.ConvG
        End If
        Dim MySpacesWord As String = vbTab & vbTab
        Dim Xsurface As Boolean = False         'True = water is higher on right side, increasing hydrostatic loading on left

        ' By default the left side uses the stage's Z level and the right side uses its Zexc
        ' level.
        HWl = MyGWT.Z(MyN)                                                              ' HWl= Left side elevation of water table
        j = MyST.SurfaceL.GetUpperBound(0)
        ' The ground heights used are the ones next to the wall: the last point of the left
        ' surface and the first point of the right surface.
        Dim HWl_Ground As Double = MyST.SurfaceL(j).Y
        Dim HWr_Ground As Double = MyST.SurfaceR(0).Y                                   ' HWr_Ground = Ground elevation on soil right side of wall
        HWr = MyGWT.Zexc(MyN)                                                           ' HWr= Right side elevation (auxiliary) of water table

        Try
            ' A custom water surface overrides both levels. It is sampled at the wall X and at the
            ' X of the first right surface point. If this throws, the plain levels stay in use and
            ' an error line is logged.
            If MyGWT.UseCustomSurface(MyN) Then
                HWl = MyGWT.CustomSurface(MyN).Y_Surface(MyW.X)
                HWr = MyGWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
                MyScratch.WriteMSG(vbTab & "Water levels determined from custom water surface line")
            End If
        Catch ex As Exception
            MyScratch.WriteMSG(vbTab & "Error with water levels determined from custom water surface line")
        End Try


        ' With lining, both levels are raised to the higher one, and XsurfaceY records which side
        ' has the lower ground. For example, HWl=-1, HWr=-4, left ground 0 and right ground -3
        ' give max -1 > -3, so both levels become -1 and XsurfaceY=1. The right-side pressures
        ' above -3 are then cleared further down.
        If MyGWT.UseLining(MyN) Then
            If HWl_Ground > HWr_Ground Then
                If Math.Max(HWr, HWl) > HWr_Ground Then
                    Xsurface = True
                    XsurfaceY = 1
                    HWr = Math.Max(HWr, HWl)
                    HWl = HWr
                End If
            ElseIf HWl_Ground < HWr_Ground Then
                If Math.Max(HWr, HWl) > HWl_Ground Then
                    Xsurface = True
                    XsurfaceY = -1
                    HWr = Math.Max(HWr, HWl)
                    HWl = HWr
                End If
            Else
                ' When the two grounds are level, the side with the higher water sets the sign of
                ' XsurfaceY.
                If (HWl > HWr) Then
                    Xsurface = True
                    XsurfaceY = 1
                    HWr = Math.Max(HWr, HWl)
                    HWl = HWr
                ElseIf (HWl < HWr) Then
                    Xsurface = True
                    XsurfaceY = -1
                    HWr = Math.Max(HWr, HWl)
                    HWl = HWr
                End If
            End If
        End If
        MyScratch.WriteMSG(MySpacesWord & "Water level at left:    HWleft = " & HWl)
        MyScratch.WriteMSG(MySpacesWord & "Water level at right:  HWright = " & HWr)
        ' I_2 is taken after lining, so a lined stage has a zero head difference. Qtot is then 0
        ' and both sides come out hydrostatic.
        I_2 = HWl - HWr
        MyWtop = MyW.Top - MyW.L
        ' All wet thicknesses and pressure limits are measured down to the stage's active wall
        ' bottom.
        MyWtop = MyST.WallBottomActive

        ' When both levels sit exactly at the wall bottom, the layer work is skipped and the final
        ' block sets every pressure to zero.
        If HWl = HWr And MyWtop = HWl Then
        Else
            ' Seepage is only modelled when both water tables are above the wall bottom. Otherwise
            ' the final block sets both sides to zero.
            If Math.Min(HWl, HWr) > MyWtop Then                                                                         ' are both water tables above the wall bottom
                n = MyBR.Nlayers

                ' Layer i spans from EL(i) down to EL(i+1), so each test brackets an elevation
                ' between a layer's top and the next layer's top.
                For i = 1 To n - 1
                    If MyWtop <= MyBR.EL(i) And MyWtop >= MyBR.EL(i + 1) Then WallLayer = i                             ' Find layer in which wall bottom is
                    If Math.Min(HWl, HWl_Ground) <= MyBR.EL(i) And Math.Min(HWl, HWl_Ground) >= MyBR.EL(i + 1) Then p = i           ' Same for left water level 
                    If Math.Min(HWr, HWr_Ground) <= MyBR.EL(i) And Math.Min(HWr, HWr_Ground) > MyBR.EL(i + 1) Then OKend = i        ' Same for right water level 
                Next i
                ' The last layer has no lower boundary in EL, so only its top is tested.
                i = n
                If MyWtop <= MyBR.EL(i) Then WallLayer = i                                                          ' Find layer in which wall bottom is
                If Math.Min(HWl, HWl_Ground) < MyBR.EL(i) Then p = i                                               ' Same for left water level 
                If Math.Min(HWr, HWr_Ground) <= MyBR.EL(i) Then OKend = i                                           ' Same for right water level 

                ' With a single layer, each side's wetted length is the lower of its water level
                ' and its ground, minus the wall bottom.
                If n = 1 Then
                    WallLayer = 0 : p = 0 : OKend = 0
                    dl(1) = Math.Min(HWl, HWl_Ground) - MyWtop
                    dr(1) = Math.Min(HWr, HWr_Ground) - MyWtop
                    ' If one length is negative, the driving head is measured from the wall bottom
                    ' on the wet side and the other side's length is set to zero.
                    If dl(1) < 0 Or dr(1) < 0 Then
                        If dl(1) >= 0 Then
                            I_2 = HWl - MyWtop
                            dr(1) = 0
                        Else
                            I_2 = HWr - MyWtop
                            dl(1) = 0
                        End If
                    End If
                End If

                MyScratch.WriteMSG(MySpacesWord & "Wall is embedded in layer     No.: " & WallLayer)                      ' Layer in which wall is
                MyScratch.WriteMSG(MySpacesWord & "Left water level is at layer  No.: " & p)                              ' Layer in which left water level is
                MyScratch.WriteMSG(MySpacesWord & "Right water level is at layer No.: " & OKend)                          ' Layer in which right water level is
                If n > 1 Then
                    For i = 1 To n - 1
                        If HWl <= HWl_Ground Then
                            If HWl >= MyWtop Then
                                If HWl <= MyBR.EL(i + 1) Then dl(i) = 0
                                If HWl <= MyBR.EL(i) And HWl >= MyBR.EL(i + 1) And HWl >= MyWtop Then dl(i) = HWl - MyBR.EL(i + 1)
                                If HWl > MyBR.EL(i) And MyBR.EL(i + 1) >= MyWtop Then dl(i) = MyBR.EL(i) - MyBR.EL(i + 1)
                                If HWl > MyBR.EL(i) And MyWtop >= MyBR.EL(i + 1) And MyWtop <= MyBR.EL(i) Then dl(i) = MyBR.EL(i) - MyWtop
                            Else
                                dl(i) = dl(i)
                            End If
                        End If
                        ' When the water stands above the ground, the wetted length only starts at
                        ' the ground surface. Free water above the ground adds no resistance.
                        If HWl > HWl_Ground Then
                            If MyBR.EL(i + 1) < HWl_Ground And MyBR.EL(i) >= HWl_Ground And MyWtop < MyBR.EL(i + 1) Then dl(i) = HWl_Ground - MyBR.EL(i + 1)
                            If MyBR.EL(i + 1) < HWl_Ground And MyBR.EL(i) < HWl_Ground And MyWtop < MyBR.EL(i + 1) Then dl(i) = MyBR.EL(i) - MyBR.EL(i + 1)
                            If MyBR.EL(i + 1) < MyWtop And HWl_Ground > MyBR.EL(i) And MyBR.EL(i) > MyWtop Then dl(i) = MyBR.EL(i) - MyWtop
                            If HWl <= MyBR.EL(i) And HWl > MyBR.EL(i + 1) And HWl > MyWtop And MyWtop > MyBR.EL(i + 1) Then dl(i) = HWl - MyWtop
                        End If
                        ' The right-hand thicknesses follow the same cases, using the right water
                        ' level and the right ground.
                        If HWr <= HWr_Ground Then
                            If HWr >= MyWtop Then
                                If HWr <= MyBR.EL(i) And HWr >= MyBR.EL(i + 1) And HWr > MyWtop Then dr(i) = HWr - MyBR.EL(i + 1)
                                If HWr <= MyBR.EL(i + 1) Then dr(i) = 0
                                If HWr > MyBR.EL(i) And MyBR.EL(i + 1) >= MyWtop Then dr(i) = MyBR.EL(i) - MyBR.EL(i + 1)
                                If HWr <= MyBR.EL(i) And HWr > MyBR.EL(i + 1) And HWr > MyWtop And MyWtop > MyBR.EL(i + 1) Then dr(i) = HWr - MyWtop
                                If HWr >= MyBR.EL(i) And MyBR.EL(i + 1) <= MyWtop And MyWtop <= MyBR.EL(i) Then dr(i) = MyBR.EL(i) - MyWtop
                            Else
                                i = i
                            End If
                        End If
                        If HWr > HWr_Ground Then
                            If MyBR.EL(i + 1) < HWr_Ground And MyBR.EL(i) >= HWr_Ground And MyWtop < MyBR.EL(i + 1) Then dr(i) = HWr_Ground - MyBR.EL(i + 1)
                            If MyBR.EL(i + 1) < HWr_Ground And MyBR.EL(i) < HWr_Ground And MyWtop < MyBR.EL(i + 1) Then dr(i) = MyBR.EL(i) - MyBR.EL(i + 1)
                            If MyBR.EL(i + 1) < MyWtop And HWr_Ground > MyBR.EL(i) And MyBR.EL(i) > MyWtop Then dr(i) = MyBR.EL(i) - MyWtop
                            If HWr <= MyBR.EL(i) And HWr > MyBR.EL(i + 1) And HWr > MyWtop And MyWtop > MyBR.EL(i + 1) Then dr(i) = HWr - MyWtop
                        End If
                    Next i
                    ' The last layer has no bottom in EL. Its share runs from the lowest of its
                    ' top, the water and the ground, down to the wall bottom.
                    If HWl >= MyWtop Then
                        If MyWtop < MyBR.EL(n) And HWl > MyWtop Then dl(n) = Math.Min(MyBR.EL(n), Math.Min(HWl, HWl_Ground)) - MyWtop
                    End If
                    If HWr >= MyWtop Then
                        If MyWtop < MyBR.EL(n) And HWr > MyWtop Then dr(n) = Math.Min(MyBR.EL(n), Math.Min(HWr, HWr_Ground)) - MyWtop
                    End If
                    ' The scan finds the first layer with a positive left wetted thickness,
                    ' starting after the zero sentinel at index 0.
                    dl(0) = 0
                    i = 0
                    If HWl >= MyWtop Then
                        Do While dl(i) = 0
                            i = i + 1
                            If dl(i) > 0 Then FirstWetLayer = i
                        Loop
                    End If
                End If

                ' Continuing the example, suppose dl sums to 6, dr sums to 2 and every Kz is 1.
                ' Then U = 8, and with I_2 = 4 the flow Qtot is 4 / 8 = 0.5.
                U = 0
                For i = 1 To n
                    U += dl(i) / MySoils(MyBR.Layers(i)).Kz + dr(i) / MySoils(MyBR.Layers(i)).Kz      ' Sum of all dl/k & dr/k
                Next
                Hpress = 0
                HcR = HWl

                If HWl < MyWtop Or HWr < MyWtop Then
                    If HWl >= MyWtop Then
                        I_2 = HWl - MyWtop
                        HcR = HWr
                        MyScratch.WriteMSG("          The left water table is above the wall bottom, while the right is below.")
                        For i = 0 To MyW.Nd
                            MyW.WpresR(i, MyN) = 0
                            If MyW.EL(i) >= MyWtop Then
                                If MyW.EL(i) >= HWl_Ground And MyW.EL(i) <= HWl Then
                                    Hpress = HWl - MyW.EL(i)
                                    MyW.WpresL(i, MyN) = Hpress * MyGWT.g / ConvGusr
                                Else
                                    MyW.WpresL(i, MyN) = 0
                                End If

                            End If

                        Next
                        Exit Sub

                    Else
                        I_2 = HWr - MyWtop
                        HcR = HWl
                        MyScratch.WriteMSG(MySpacesWord & "The right water table is above the wall bottom, while the left is below.")

                        For i = 0 To MyW.Nd
                            MyW.WpresL(i, MyN) = 0
                            If MyW.EL(i) >= MyWtop Then
                                If MyW.EL(i) >= HWl_Ground And MyW.EL(i) <= HWr Then
                                    Hpress = HWr - MyW.EL(i)
                                    MyW.WpresR(i, MyN) = Hpress * MyGWT.g / ConvGusr
                                Else
                                    MyW.WpresR(i, MyN) = 0
                                End If

                            End If

                        Next
                        Exit Sub

                    End If
                End If
            End If
        End If

        ' If either level is at or below the wall bottom, there is no flow path under the toe.
        ' Both sides of every node are then set to zero, not to hydrostatic values.
        If HWl <= MyWtop Or HWr <= MyWtop Then
            I_2 = 0                                                                                            ' I_2 = Pressure difference over wall
            U = 1
            MyScratch.WriteMSG(MySpacesWord & "No flow to be considered.")
            For i = 0 To MyW.Nd                                                                          ' No flow from either side; no vertical water pressures 
                MyW.WpresL(i, MyN) = 0
                MyW.WpresR(i, MyN) = 0
            Next
        Else
            ' U is zero when no layer holds a wetted thickness. In that case the flow is taken as
            ' zero and the pressures become hydrostatic.
            If U <> 0 Then
                Qtot = I_2 / U
            Else
                Qtot = 0
            End If
            ' Only the size of the flow is kept. DirectionCoefficient supplies the sign on each
            ' side.
            Qtot = Math.Abs(Qtot)                                                                              ' Linear vertical flow rate [m]; with respect to 1 [m']

            MyScratch.WriteMSG(MySpacesWord & "Total flow rate gradient calculation: Qtotal= " & Math.Abs(Qtot))

            MyScratch.WriteMSG(MySpacesWord & "Assign water pressures for flow net on left")
            ' On the higher-water side the head falls going down, and on the lower side it rises,
            ' so the two heads meet at the toe. In the example, left -2 - 0.5 × 6 = -5 and right
            ' -6 + 0.5 × 2 = -5. The left toe then carries 3 m of head instead of 6 m hydrostatic.
            Dim DirectionCoefficient As Integer = 1
            Try                                                                                                '  P  l  o  t      of 
                j = 1                                                                                          '  w a t e r     pressures
                HcR = HWl                                                                                      ' for left side of wall
                If HWl >= HWr Then
                    DirectionCoefficient = -1
                Else
                    DirectionCoefficient = 1
                End If

                ' j follows the soil layer of node i and moves down at most one layer per node,
                ' capped at n. The walk starts at node 1 because each step uses the node above,
                ' EL(i-1). Node 0 is handled after the loop.
                For i = 1 To MyW.Nd                                                                            'Find water pressures on left side
                    If j + 1 <= n Then
                        If MyW.EL(i) < MyBR.EL(j + 1) Then j = j + 1
                    End If
                    If j > n Then j = n

                    ' A node at or above the water table gets no pressure.
                    If HWl <= MyW.EL(i) Then
                        MyW.WpresL(i, MyN) = 0
                    End If

                    If MyW.EL(i) >= MyWtop Then
                        If MyW.EL(i) < HWl_Ground Then
                            If HWl > MyW.EL(i) Then
                                ' The head changes by Qtot over the wet part of the step from the
                                ' node above, clipped at the water table, divided by the Kz of the
                                ' current layer.
                                HcR += DirectionCoefficient * Qtot * (Math.Min(MyW.EL(i - 1), HWl) - MyW.EL(i)) / MySoils(MyBR.Layers(j)).Kz
                                Hpress = HcR - MyW.EL(i)
                                MyW.WpresL(i, MyN) = Hpress * MyGWT.g / ConvGusr

                            End If

                        Else
                            ' Above the ground but below the free water, no soil has been passed
                            ' yet, so HcR still equals HWl and the pressure is hydrostatic.
                            If MyW.EL(i) <= HWl Then
                                Hpress = HcR - MyW.EL(i)
                                MyW.WpresL(i, MyN) = Hpress * MyGWT.g / ConvGusr
                            End If


                        End If
                    Else
                        ' Nodes below the wall bottom carry no pressure on the wall.
                        MyW.WpresL(i, MyN) = 0
                    End If


                    ' With lining and the lower ground on the left, water above the left ground is
                    ' not applied as pressure on the left.
                    If Xsurface = True And XsurfaceY = -1 Then                                                    ' Special case for surcharge
                        If MyW.EL(i) > HWl_Ground Then MyW.WpresL(i, MyN) = 0
                    End If
                Next i

                i = 0
                ' The top node gets a plain hydrostatic value from HWl with no flow correction. It
                ' is written only when the node is at or below the water.
                If MyW.EL(0) <= HWl Then
                    MyW.WpresL(0, MyN) = ((HWl - MyW.EL(0)) * MyGWT.g) / ConvGusr
                    If Xsurface = True And XsurfaceY = -1 Then
                        If MyW.EL(i) > HWl_Ground Then MyW.WpresL(i, MyN) = 0
                    End If
                End If
            Catch ex As Exception
                ' Any exception shows a message box and leaves the left values written so far. The
                ' right side is still calculated.
                MsgBox(ex.ToString, , "ERROR: Simple flow calculation pressures on left")
            End Try

            Try                                                                                                '  P  l  o  t      of 
                j = 1                                                                                          '  w a t e r     pressures
                ' The right side repeats the left-side walk, starting from HWr and with the
                ' direction sign reversed.
                HcR = HWr                                                                                      ' for right side of wall
                If HWr >= HWl Then
                    DirectionCoefficient = -1
                Else
                    DirectionCoefficient = 1
                End If
                For i = 1 To MyW.Nd                                                                            'Find water pressures on right side
                    If j + 1 <= n Then
                        If MyW.EL(i) < MyBR.EL(j + 1) Then j = j + 1
                    End If
                    If j > n Then j = n

                    If HWr <= MyW.EL(i) Then
                        MyW.WpresR(i, MyN) = 0
                    End If

                    If MyW.EL(i) >= MyWtop Then
                        If MyW.EL(i) < HWr_Ground Then
                            If HWr > MyW.EL(i) Then
                                HcR += DirectionCoefficient * Qtot * (Math.Min(MyW.EL(i - 1), HWr) - MyW.EL(i)) / MySoils(MyBR.Layers(j)).Kz
                                Hpress = HcR - MyW.EL(i)
                                MyW.WpresR(i, MyN) = Hpress * MyGWT.g / ConvGusr

                            End If

                        Else
                            If MyW.EL(i) <= HWr Then
                                ' Free water above the right ground uses HWr directly rather than
                                ' the running head.
                                Hpress = HWr - MyW.EL(i)
                                MyW.WpresR(i, MyN) = Hpress * MyGWT.g / ConvGusr
                            End If


                        End If
                    Else
                        MyW.WpresR(i, MyN) = 0
                    End If


                    ' With lining and the lower ground on the right, water above the right ground
                    ' is not applied on the right.
                    If Xsurface = True And XsurfaceY = 1 Then
                        If MyW.EL(i) > HWr_Ground Then MyW.WpresR(i, MyN) = 0
                    End If
                Next i

                i = 0
                If MyW.EL(0) <= HWr Then
                    ' As on the left, the top node is plain hydrostatic from HWr.
                    MyW.WpresR(0, MyN) = ((HWr - MyW.EL(0)) * MyGWT.g) / ConvGusr
                    If Xsurface = True And XsurfaceY = 1 Then
                        If MyW.EL(i) > HWr_Ground Then MyW.WpresR(i, MyN) = 0
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, , "ERROR: Simple flow calculation pressures on left")
            End Try

        End If

    End Sub


#End Region

#Region " Custom water pressure line "
    ' Fill vertical water pressure array with custom pressures as given in water pressure line for Left and Right sides
    Sub Water_Custom(ByRef MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage)
        ' Both arrays start at zero, so any node that no rule below reaches ends with zero
        ' pressure.
        Dim Nw As Integer = MyW.Nd
        Dim Wpres(Nw) As Double
        Dim WpresRight(Nw) As Double

        Dim j As Integer

        Dim i As Integer
        Dim se As Double
        Dim pR As Double
        Dim p As Integer

        ' UPRESSL is read as points listed from top down. An empty line has an upper bound of -1,
        ' which matches neither branch and leaves every node at zero.
        j = ST.UPRESSL.Y.GetUpperBound(0)

        If j > 0 Then
            For i = 0 To j - 1
                ' Only falling segments are interpolated. For example, Y = 0, -10 and P = 0, 100
                ' give se = 100 / -10 = -10, so a node at -4 gets 0 + (-10)(-4 - 0) = 40.
                If ST.UPRESSL.Y(i + 1) < ST.UPRESSL.Y(i) Then
                    Try
                        se = (ST.UPRESSL.P(i + 1) - ST.UPRESSL.P(i)) / (ST.UPRESSL.Y(i + 1) - ST.UPRESSL.Y(i))    ' se= gradient between The two specified water pressures
                    Catch ex As Exception
                        ' NaN se = 0 or si = 0, no interpolation required
                    End Try
                    For p = 0 To MyW.Nd
                        If MyW.EL(p) <= ST.UPRESSL.Y(i) And MyW.EL(p) >= ST.UPRESSL.Y(i + 1) Then
                            pR = ST.UPRESSL.P(i) + se * (MyW.EL(p) - ST.UPRESSL.Y(i))              ' Interpolated U presure between specified presssures
                            Wpres(p) = pR                                                          ' Store in array
                        End If
                        ' This early exit assumes the wall nodes are ordered from top to bottom.
                        If MyW.EL(p) < ST.UPRESSL.Y(i + 1) Then Exit For                          ' No more use to search for EL(p) if previous one was already deeper than second layer
                    Next
                ElseIf ST.UPRESSL.Y(i) = ST.UPRESSL.Y(i + 1) Then
                    ' Fill in water pressures if EL(p) is in between the two specified layer
                    For p = 0 To MyW.Nd - 1
                        ' Two points at the same Y form a step. The node whose interval from
                        ' EL(p+1) up to EL(p) contains Y takes P(i).
                        If ST.UPRESSL.Y(i) <= MyW.EL(p) And ST.UPRESSL.Y(i) > MyW.EL(p + 1) Then
                            Wpres(p) = ST.UPRESSL.P(i)
                        End If
                    Next
                End If
            Next
            ' Fill in U water pressures for areas below the last given layer, and above the first
            For p = 0 To MyW.Nd
                ' Nodes above the first point take its pressure, and nodes below the last point
                ' take the last pressure.
                If MyW.EL(p) > ST.UPRESSL.Y(0) Then
                    Wpres(p) = ST.UPRESSL.P(0)
                ElseIf MyW.EL(p) < ST.UPRESSL.Y(j) Then
                    Wpres(p) = ST.UPRESSL.P(j)
                End If
            Next
        ElseIf j = 0 Then
            ' A single point gives P(0) to every node at or below it. Nodes above it stay at zero.
            pR = ST.UPRESSL.P(0)
            For p = 0 To MyW.Nd
                If MyW.EL(p) < ST.UPRESSL.Y(0) Then Wpres(p) = pR
                If MyW.EL(p) = ST.UPRESSL.Y(0) Then Wpres(p) = pR
            Next
        End If


        ' ** Transfer vertical water pressures to array
        For i = 0 To MyW.Nd
            ' The results are stored in the column for stage MyN.
            MyW.WpresL(i, MyN) = Wpres(i)
            MyScratch.WriteMSG("            Assign water pressures on left")
        Next

        ' The right side mirrors the left, using the UPRESSR line.
        j = ST.UPRESSR.Y.GetUpperBound(0)

        If j > 0 Then
            For i = 0 To j - 1
                If ST.UPRESSR.Y(i + 1) < ST.UPRESSR.Y(i) Then
                    Try
                        se = (ST.UPRESSR.P(i + 1) - ST.UPRESSR.P(i)) / (ST.UPRESSR.Y(i + 1) - ST.UPRESSR.Y(i))    ' se= gradient between The two specified water pressures
                    Catch ex As Exception
                        ' NaN se = 0 or si = 0, no interpolation required
                    End Try
                    For p = 0 To MyW.Nd
                        If MyW.EL(p) <= ST.UPRESSR.Y(i) And MyW.EL(p) >= ST.UPRESSR.Y(i + 1) Then
                            pR = ST.UPRESSR.P(i) + se * (MyW.EL(p) - ST.UPRESSR.Y(i))              ' Interpolated U presure between specified presssures
                            WpresRight(p) = pR                                                     ' Store in array
                        End If
                        If MyW.EL(p) < ST.UPRESSR.Y(i + 1) Then Exit For                          ' No more use to search for EL(p) if previous one was already deeper than second layer
                    Next
                ElseIf ST.UPRESSR.Y(i) = ST.UPRESSR.Y(i + 1) Then
                    ' Fill in water pressures if EL(p) is in between the two specified layer
                    For p = 0 To MyW.Nd - 1
                        If ST.UPRESSR.Y(i) <= MyW.EL(p) And ST.UPRESSR.Y(i) > MyW.EL(p + 1) Then
                            WpresRight(p) = ST.UPRESSR.P(i)
                        End If
                    Next
                End If
            Next
            ' Fill in U water pressures for areas below the last given layer, and above the first
            For p = 0 To MyW.Nd
                If MyW.EL(p) > ST.UPRESSR.Y(0) Then
                    WpresRight(p) = ST.UPRESSR.P(0)
                ElseIf MyW.EL(p) < ST.UPRESSR.Y(j) Then
                    WpresRight(p) = ST.UPRESSR.P(j)
                End If
            Next
        ElseIf j = 0 Then
            pR = ST.UPRESSR.P(0)
            For p = 0 To MyW.Nd
                If MyW.EL(p) < ST.UPRESSR.Y(0) Then WpresRight(p) = pR
                If MyW.EL(p) = ST.UPRESSR.Y(0) Then WpresRight(p) = pR
            Next
        End If

        ' ** Transfer vertical water pressures to array
        For i = 0 To MyW.Nd
            MyW.WpresR(i, MyN) = WpresRight(i)
            MyScratch.WriteMSG("            Assign water pressures on right")
        Next


    End Sub


    ''' <summary>
    ''' Returns the custom-line pressure at one point (X, Z), using the same rules as Water_Custom
    ''' but for a single depth. Z is on the same elevation axis as the line's Y values.
    ''' </summary>
    Function Water_Custom_UatXZ(ByRef MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef X As Double, ByRef Z As Double) As Double
        Dim Nw As Integer = MyW.Nd


        Dim j As Integer

        Dim i As Integer
        Dim se As Double
        Dim pR As Double
        Dim p As Integer
        Dim wpres As Double

        ' A point exactly at the wall X counts as the left side.
        If X <= MyW.X Then
            j = ST.UPRESSL.Y.GetUpperBound(0)

            If Z > ST.UPRESSL.Y(0) Then
                wpres = ST.UPRESSL.P(0)                                     ' if z > first specified point: at surface
            ElseIf Z < ST.UPRESSL.Y(j) Then
                wpres = ST.UPRESSL.P(j)                                     ' if z < last specified point: at original surface
            ElseIf j > 0 Then
                ' Every falling segment that contains Z overwrites wpres, so the last match wins.
                ' At a shared vertex both segments give the same value.
                For i = 0 To j - 1
                    If ST.UPRESSL.Y(i + 1) < ST.UPRESSL.Y(i) Then
                        Try
                            se = (ST.UPRESSL.P(i + 1) - ST.UPRESSL.P(i)) / (ST.UPRESSL.Y(i + 1) - ST.UPRESSL.Y(i))    ' se= gradient between The two specified water pressures
                        Catch ex As Exception
                            ' NaN se = 0 or si = 0, no interpolation required
                        End Try
                        If Z <= ST.UPRESSL.Y(i) And Z >= ST.UPRESSL.Y(i + 1) Then
                            pR = ST.UPRESSL.P(i) + se * (Z - ST.UPRESSL.Y(i))              ' Interpolated U presure between specified presssures
                            wpres = pR
                        End If
                    ElseIf ST.UPRESSL.Y(i) = ST.UPRESSL.Y(i + 1) Then
                        ' Fill in water pressures if Z is in between the two specified layer
                        If ST.UPRESSL.Y(i) = Z Then
                            wpres = ST.UPRESSL.P(i)
                        End If
                    End If
                Next
            ElseIf j = 0 Then
                pR = ST.UPRESSL.P(0)
                For p = 0 To MyW.Nd
                    If MyW.EL(p) < ST.UPRESSL.Y(0) Then wpres = pR
                    If MyW.EL(p) = ST.UPRESSL.Y(0) Then wpres = pR
                Next
            End If
        Else
            j = ST.UPRESSR.Y.GetUpperBound(0)

            If Z > ST.UPRESSR.Y(0) Then
                wpres = ST.UPRESSR.P(0)                                     ' if z > first specified point: at surface
            ElseIf Z < ST.UPRESSR.Y(j) Then
                wpres = ST.UPRESSR.P(j)                                     ' if z < last specified point: at original surface
            ElseIf j > 0 Then
                For i = 0 To j - 1
                    If ST.UPRESSR.Y(i + 1) < ST.UPRESSR.Y(i) Then
                        Try
                            se = (ST.UPRESSR.P(i + 1) - ST.UPRESSR.P(i)) / (ST.UPRESSR.Y(i + 1) - ST.UPRESSR.Y(i))    ' se= gradient between The two specified water pressures
                        Catch ex As Exception
                            ' NaN se = 0 or si = 0, no interpolation required
                        End Try
                        If Z <= ST.UPRESSR.Y(i) And Z >= ST.UPRESSR.Y(i + 1) Then
                            pR = ST.UPRESSR.P(i) + se * (Z - ST.UPRESSR.Y(i))              ' Interpolated U presure between specified presssures
                            wpres = pR
                        End If
                    ElseIf ST.UPRESSR.Y(i) = ST.UPRESSR.Y(i + 1) Then
                        ' Fill in water pressures if Z is in between the two specified layer
                        If ST.UPRESSR.Y(i) = Z Then
                            wpres = ST.UPRESSR.P(i)
                        End If
                    End If
                Next
            ElseIf j = 0 Then
                pR = ST.UPRESSR.P(0)
                For p = 0 To MyW.Nd
                    If MyW.EL(p) < ST.UPRESSR.Y(0) Then wpres = pR
                    If MyW.EL(p) = ST.UPRESSR.Y(0) Then wpres = pR
                Next
            End If
        End If
        ' A Z that no rule matches returns 0.
        Water_Custom_UatXZ = wpres
    End Function

#End Region

#Region " Elevation of the ground water level on both sides of the wall "

    ''' <summary>
    ''' Returns the water level at X for one GroundWater. Left of the wall, or at the wall, it is Z;
    ''' right of the wall it is Zexc. A custom surface replaces either one.
    ''' </summary>
    Function Water_EL(ByVal MyN As Integer, ByRef GWT As GroundWater, ByVal X As Double, ByVal Xwall As Double) As Double
        Dim MyWater_EL As Double
        If X <= Xwall Then
            MyWater_EL = GWT.Z(MyN)
        Else
            MyWater_EL = GWT.Zexc(MyN)
        End If
        ' Errors from the custom surface are ignored, and the Z or Zexc value is returned instead.
        Try
            If GWT.UseCustomSurface(MyN) Then
                MyWater_EL = GWT.CustomSurface(MyN).Y_Surface(X)
            End If
        Catch ex As Exception
        End Try
        Return MyWater_EL
    End Function

    ''' <summary>
    ''' This overload works for a design section that may have two walls. ReturnGWTindex reports
    ''' which water definition supplied the level.
    ''' </summary>
    Function Water_EL(ByRef MyN As Integer, ByRef X As Double, ByRef DS As DesignSection, ByRef ReturnGWTindex As Integer) As Double
        Dim MyWater_EL As Double
        ReturnGWTindex = 0
        If X <= DS.MyWall(0).X Then
            MyWater_EL = DS.Water(0).Z(MyN)
        Else
            MyWater_EL = DS.Water(0).Zexc(MyN)
            If DS.UseRightWall Then                                         'This is not ideal, lots of definitions arbitrarily assigned to right wall (index 1)
                ' Points at or beyond the outer face of the second wall, its X plus W, use the
                ' excavation level of the second water definition.
                If X >= DS.MyWall(1).X + DS.MyWall(1).W Then
                    MyWater_EL = DS.Water(1).Zexc(MyN)
                    ReturnGWTindex = 1
                End If
            End If

        End If
        Try
            ' A custom surface on the first water definition overrides everywhere, even where
            ' ReturnGWTindex was set to 1.
            If DS.Water(0).UseCustomSurface(MyN) Then
                MyWater_EL = DS.Water(0).CustomSurface(MyN).Y_Surface(X)
            End If
        Catch ex As Exception
        End Try
        Return MyWater_EL
    End Function

#End Region

#Region " Water_U "
    ''' <summary>
    ''' Returns the pore pressure at (X, Z). It comes from pore pressure lines when they are
    ''' switched on, and otherwise is hydrostatic below the side's water level.
    ''' </summary>
    Function Water_U(ByVal MyN As Integer, ByVal GWT As GroundWater, ByVal X As Double, ByVal Z As Double, ByVal Xwall As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef DS As DesignSection) As Double
        Dim HWt As Double
        Dim HW As Double                        'water level 
        Dim ConvGusr As Double = 1000 '1=kN/m3;  1.1=kN/m2;  2=kg/m3;  2.1=kg/m2;  3=tf/m3;  3.1=tf/m2;  4=lb/cf;  4.1=lb/sqinch 
        Try
            ' If pore pressure lines are used, the answer comes from the section's first pore
            ' pressure line. An exception there falls through to the hydrostatic result.
            If GWT.UsePorePressureLines(MyN) Then
                Return DS.PorePressureLines(0).ReturnWaterUAtXZ(MyN, X, Z, DS, DS.PorePressureLines, 0)
            End If
        Catch ex As Exception
        End Try

        ' MyU is a unit-system code. Any value below 1 keeps the default divisor of 1000.
        Select Case MyU
            Case 1
                ConvGusr = 1000
            Case Is >= 2
                ConvGusr = 1 / MyI.ConvG
        End Select

        If X <= Xwall Then
            HWt = GWT.Z(MyN)
        Else
            HWt = GWT.Zexc(MyN)
        End If
        Try
            If GWT.UseCustomSurface(MyN) Then
                HWt = GWT.CustomSurface(MyN).Y_Surface(X)
            End If
        Catch ex As Exception
        End Try

        ' Points above the water table give zero. For example, a level of -2, Z = -5, g = 10 and
        ' MyU = 1 give 3 × 10 / 1000 = 0.03.
        HW = Math.Max(HWt - Z, 0) * GWT.g / ConvGusr
        Return HW
    End Function
#End Region

End Module
