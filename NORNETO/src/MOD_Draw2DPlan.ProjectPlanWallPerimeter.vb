' Builds the default 3D plan model from a design section and draws the project plan view, with
' wall perimeters drawn segment by segment. SetDefault3D fills the shared NODES_VAR, Perimeters3D
' and Surfaces3D arrays and clears the wales, struts, anchors and slabs. Draw_ProjectPlan later
' reads those same module-level arrays to paint each layer. It passes each active perimeter to
' Draw_WallPerimeter, which clips segments to the GraphSetting window and calls
' DrawPlan_WallSegment to place the wall elements and, for wall type 0, the lagging between them.
' Nearly every step sits in its own Try with an empty Catch, so one failing step or layer does not
' stop the rest.
Partial Module MOD_Draw2DPlan
    '##########################################################################################
    '-----------------------PROJECT 3D DRAWING and CALCULATIONS VARIABLES---------------------
    '##########################################################################################
    '############################################################################
    '###################################################################################################
    '--------------------------------------------------------------------------------------------------
    Public Sub SetDefault3D(ByRef DS As DesignSection)
        ' Resets the 3D plan model from design section DS. Each step is in its own Try, so if
        ' building the wall perimeter nodes fails, the perimeters and surfaces are still created
        ' from whatever NODES holds.
        Dim StageLX As Double
        Dim StageRX As Double
        Try


            Call SetDefault_WallPerimeter_Nodes(DS)

        Catch ex As Exception

        End Try
        Try

            ' The left extent mirrors the wall X about the first left surface point, giving
            ' 2*SurfaceL(0).X - wall X. For example, a surface point at -50 and a wall at 0 give
            ' -100.
            StageLX = (DS.Stages(0).SurfaceL(0).X) - (DS.MyWall(0).X - DS.Stages(0).SurfaceL(0).X)
            ' The right extent mirrors the wall X about the last right surface point in the same
            ' way; a surface point at 60 and a wall at 0 give 120.
            StageRX = DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X _
                     + (DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X - DS.MyWall(0).X)

            ' Must run before the perimeter and surface steps below, which read NODES_VAR.
            Call SetDefault_NODES_VAR(NODES_VAR, StageLX, -400, DS.MyWall(0).Top, StageRX, 400, DS.Stages.GetUpperBound(0))


        Catch ex As Exception

        End Try

        ' ReDim without Preserve discards every existing perimeter and leaves exactly two: index 0
        ' is built from NODES_VAR and index 1 from NODES.
        ReDim Perimeters3D(1)
        Try

            Call SetDefault_PER(Perimeters3D(0), NODES_VAR)

        Catch ex As Exception

        End Try

        Try

            Call SetDefault_PER(Perimeters3D(1), NODES)
            Perimeters3D(1).Name = "Excavation Perimeter"

        Catch ex As Exception

        End Try

        ' Unlike the perimeters, Preserve keeps the surface data at indexes 0 and 1 until they are
        ' rebuilt, and drops any entries above index 1.
        ReDim Preserve Surfaces3D(1)
        Try

            Call SetDefault_NaturalSurface(Surfaces3D(0), NODES_VAR, DS)

        Catch ex As Exception

        End Try
        Try

            ' Reads Perimeters3D(1), so the perimeter steps above must run before this call.
            Call SetDefault_ExcavationSurface(Surfaces3D(1), NODES_VAR, DS, NODES, Perimeters3D(1), 1, 1)
            Surfaces3D(1).Name = "Excavation Surface"


        Catch ex As Exception

        End Try
        Try

            ' Wales, struts, anchors and slabs are cleared, so none of them survives from an
            ' earlier model after the reset.
            WaleSegments = Nothing

        Catch ex As Exception
        End Try

        Try

            Struts3D = Nothing

        Catch ex As Exception
        End Try

        Try

            Anchors3D = Nothing

        Catch ex As Exception

        End Try
        Try

            Slabs3D = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gives the straight-line distance between two nodes in 3D; for example, (0,0,0) to (3,4,12)
    ''' gives sqrt(9+16+144) = 13.
    ''' </summary>
    Public Function Lnodes3D(ByRef N1 As NODE, ByRef N2 As NODE) As Double

        Lnodes3D = Math.Sqrt((N2.X - N1.X) ^ 2 + (N2.Y - N1.Y) ^ 2 + (N2.Z - N1.Z) ^ 2)

    End Function

    '################################################################################

    Public Sub Draw_ProjectPlan(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef WP() As WallPerimeter, ByRef DS() As DesignSection, ByRef F() As Footing, _
                                 ByRef B() As Building, ByRef MyI As ProjectInformation, ByRef MyG As GraphSetting, ByRef MyHeight As Integer, _
                                                            ByRef MyWidth As Integer, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, _
                                    ByVal ShowLoads As Boolean, ByVal ShowName As Boolean)
        ' Paints the plan view for stage MyN. Layers are drawn in call order, so surfaces and
        ' slabs lie under walls, supports, loads and buildings, and the axes are drawn last.
        Dim DS_Index As Integer
        Dim WP_Index As Integer
        Dim W_INDEX As Integer
        Dim i As Integer
        Dim F_Xc As Double
        Dim F_Yc As Double
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim MyDS As DataSeriesSettings
        Dim SCL As Double
        Dim StrFont As New Font("Verdana", 7)
        Dim StrFont9 As New Font("Verdana", 9)
        Dim StrFont11 As New Font("Verdana", 11)
        Dim IsActive As Boolean
        ' Runs first so that the window and scale values in MyG are current for every later
        ' drawing call.
        Call Plan_Scales(MyG, Xc, Yc, SCLP, MyWidth, MyHeight)

        ' Sets SCL so that the factor SCL/SCLP, applied later to section dimensions, is 1/12 for
        ' unit system 1 and 1/100 for system 2; any other unit system leaves SCL at 0.
        Select Case MyI.UnitSystem
            Case 1
                SCL = SCLP / 12
            Case 2
                SCL = SCLP / 100
        End Select

        Try
            Call DrawPlan_3Dsurfaces(MyN, g, NODES, NODES_VAR, Perimeters3D, Surfaces3D, MyXo, MyYo, MyG, MyI, SCLP)
        Catch ex As Exception
        End Try


        Try
            Call DrawPlan_3DSlabs(g, MyN, Slabs3D, NODES, NODES_VAR, Perimeters3D, Surfaces3D, MyXo, MyYo, MyG, MyI, SCLP)

        Catch ex As Exception
        End Try


        Try
            ' One Try covers the whole loop, so an exception while drawing one perimeter skips
            ' every perimeter after it.
            For WP_Index = 0 To WP.GetUpperBound(0)
                W_INDEX = WP(WP_Index).W_Index
                IsActive = True
                ' A perimeter without UserActive is always drawn. Otherwise its per-stage flag is
                ' read with the stage clamped to the last entry, so MyN 5 with flags up to index 3
                ' uses IsActive(3).
                If WP(WP_Index).UserActive Then IsActive = WP(WP_Index).IsActive(Math.Min(MyN, WP(WP_Index).IsActive.GetUpperBound(0)))
                If IsActive Then

                    ' The wall is found through the perimeter's own DS_Index and W_Index, so both
                    ' must be valid in DS and its MyWall array.
                    Call Draw_WallPerimeter(g, WP(WP_Index), DS(WP(WP_Index).DS_Index).MyWall(W_INDEX), NODES, NODES_VAR, MyG, MyI, MyHeight, MyWidth, _
                                                                              MyXo, MyYo, Xc, Yc, SCLP, SCL)
                End If
            Next
        Catch ex As Exception
        End Try


        Try
            Call DrawPlan_3DStruts(g, MyN, Struts3D, NODES, MyG, MyI, MyHeight, MyWidth, MyXo, MyYo, SCLP, SCL, WaleSegments, WallPerimeters, Perimeters3D, NODES_VAR)

        Catch ex As Exception
        End Try

        Try
            Call DrawPlan_Wales(g, MyN, WaleSegments, WaleSections, WP, DS, NODES, MyG, MyI, MyHeight, MyWidth, _
                            MyXo, MyYo, SCLP, SCL, NODES_VAR)

        Catch ex As Exception
        End Try


        Try

            Call DrawPlan_3DAnchors(g, MyN, Anchors3D, Tiebacks, DS, WP, WaleSegments, NODES, MyN, MyXo, MyYo, MyG, MyI, NODES_VAR)

        Catch ex As Exception
        End Try

        Try
            For i = 0 To UniformAreaSurcharges.GetUpperBound(0)
                Call UniformSurcharge_DrawPlan(g, UniformAreaSurcharges(i), MyN, MyG, MyXo, _
                                               MyYo, Xc, Yc, 0, MyI)
            Next
        Catch ex As Exception

        End Try



        Try
            ' A footing is drawn only when its centre point lies inside the window.
            For i = 0 To F.GetUpperBound(0)
                F_Xc = F(i).x
                F_Yc = F(i).y
                If F_Xc >= MyG.Xmin And F_Xc <= MyG.Xmax Then
                    If F_Yc <= MyG.Ymax And F_Yc >= MyG.Ymin Then
                        Call DrawPlan_Footing(g, F(i), Color.LightGray, MyN, MyG, _
                                                         MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI)

                    End If
                End If
            Next
        Catch ex As Exception

        End Try


        Try
            For i = 0 To B.GetUpperBound(0)
                Call DrawPlan_Building(g, MyN, B(i), MyG, MyXo, MyYo, SCLP, MyI, ShowName, Xc, Yc)

            Next
        Catch ex As Exception

        End Try

        ' Unlike the other layers, this call has no Try. An exception from it leaves the method
        ' before vehicles, grids and axes are drawn and before the pen and fonts are disposed.
        Call Pointloads_DrawPlan(MyN, PointLoads, g, MyG, _
                                 MyXo, MyYo, Xc, Yc, 0, MyI)

        Try
            Call DrawPlan_Vehicles(g, Vehicles, MyN, MyG, MyXo, MyYo, Xc, Yc, MyI)

        Catch ex As Exception

        End Try
        Try
            ' Surcharge grids are drawn only once stage MyN of the first design section has been
            ' calculated.
            If DesignSections(0).Stages(MyN).IsCalculated Then
                Call Draw_SurchargeGrids(g, 0, SurchargeGrids, MyN, MyG, MyI, MyXo, MyYo)
            End If
        Catch ex As Exception

        End Try

        Try
            Call DrawGraphAxesGR(g, MyWidth, MyHeight, MyXo, MyYo, MyG, StrFont9, StrFont9)

        Catch ex As Exception
        End Try
        MyPen.Dispose()
        StrFont.Dispose()
        StrFont9.Dispose()
        StrFont11.Dispose()
    End Sub
    '##########################################################################################
    Public Sub Draw_WallPerimeter(ByRef g As System.Drawing.Graphics, ByRef WP1 As WallPerimeter, ByRef MyW As Wall, _
                      ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                      ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef MyXo As Integer, ByRef MyYo As Integer, _
                                                                               ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, ByRef SCL As Double)
        ' Draws each segment of one wall perimeter that touches the window. The wall elements are
        ' drawn first through DrawPlan_WallSegment, then a dashed grey centre line with a red mark
        ' at each end on top of them.
        Dim TempX1 As Double
        Dim TempY1 As Double
        Dim TempX2 As Double
        Dim TempY2 As Double
        Dim TempUP As Boolean

        Dim Xis As Integer
        Dim Yis As Integer
        Dim Xif As Integer
        Dim Yif As Integer
        Dim TempC As Color = Color.LightGray
        Dim MyBrush As New System.Drawing.SolidBrush(TempC)
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.LightGray)
        MyPen.DashStyle = Drawing2D.DashStyle.Dash

        Dim i As Integer
        Dim MyS As Double = 2 / 24

        Dim MyDS As New DataSeriesSettings


        MyPen.Width = 2
        Dim TempUB As Integer = WP1.SEGS.GetUpperBound(0)
        MyDS.MarkStyle = 4
        MyDS.MarkSize = 5
        MyDS.ForeColor = Color.Red
        MyDS.BackColor = Color.White
        Dim Xo As Double
        Dim Yo As Double
        Dim C_Off As Double
        Dim DRAWn As Boolean = False
        For i = 0 To TempUB
            DRAWn = False
            ' Each endpoint is read from NV when its IsVar flag is set and from NN otherwise.
            If Not WP1.SEGS(i).IsVar1 Then
                TempX1 = NN(WP1.SEGS(i).N1).X
                TempY1 = NN(WP1.SEGS(i).N1).Y
            Else
                TempX1 = NV(WP1.SEGS(i).N1).X
                TempY1 = NV(WP1.SEGS(i).N1).Y
            End If


            If Not WP1.SEGS(i).IsVar2 Then
                TempX2 = NN(WP1.SEGS(i).N2).X
                TempY2 = NN(WP1.SEGS(i).N2).Y
            Else
                TempX2 = NV(WP1.SEGS(i).N2).X
                TempY2 = NV(WP1.SEGS(i).N2).Y
            End If

            Xo = 0.5 * (TempX1 + TempX2)
            Yo = 0.5 * (TempY1 + TempY2)
            ' An offset of minus half the wall width centres the elements on the perimeter line.
            C_Off = -MyW.W / 2
            ' TempUP starts False and is passed ByRef into DrawPlan_WallSegment, which toggles it
            ' for each element, so the alternation carries on across joined segments. It is reset
            ' to False only when a segment does not start at the previous segment's end node.
            If i >= 1 Then
                If WP1.SEGS(i).N1 <> WP1.SEGS(i - 1).N2 Then
                    TempUP = False
                End If
            End If

            ' A segment counts as visible when its midpoint or either endpoint falls inside the
            ' window.
            If Xo >= MyG.Xmin And Xo <= MyG.Xmax Then
                If Yo >= MyG.Ymin And Yo <= MyG.Ymax Then
                    DRAWn = True
                End If
            End If
            If TempX1 >= MyG.Xmin And TempX1 <= MyG.Xmax Then
                If TempY1 >= MyG.Ymin And TempY1 <= MyG.Ymax Then
                    DRAWn = True
                End If
            End If
            If TempX2 >= MyG.Xmin And TempX2 <= MyG.Xmax Then
                If TempY2 >= MyG.Ymin And TempY2 <= MyG.Ymax Then
                    DRAWn = True
                End If
            End If
            Try
                If DRAWn Then
                    Call DrawPlan_WallSegment(g, WP1.SEGS(i), MyW, NN, NV, MyG, MyI, MyHeight, MyWidth, MyXo, MyYo, SCLP, SCL, C_Off, TempUP)
                End If
            Catch ex As Exception

            End Try

            If DRAWn Then
                ' Maps world to screen: the X offset from Xmin is multiplied by ScaleX, and Y is
                ' measured down from Ymax. For example, Xmin 0, ScaleX 2, MyXo 10 and X 5 give
                ' pixel 20.
                Xis = MyXo + (TempX1 - MyG.Xmin) * MyG.ScaleX
                Yis = MyYo + (MyG.Ymax - TempY1) * MyG.ScaleY
                Xif = MyXo + (TempX2 - MyG.Xmin) * MyG.ScaleX
                Yif = MyYo + (MyG.Ymax - TempY2) * MyG.ScaleY
                g.DrawLine(MyPen, Xis, Yis, Xif, Yif)

                Call DrawMark(g, Xis, Yis, MyDS)
                Call DrawMark(g, Xif, Yif, MyDS)

            End If

        Next
        MyBrush.Dispose()
        MyPen.Dispose()

    End Sub
    Public Sub DrawPlan_WallSegment(ByRef g As System.Drawing.Graphics, ByRef WS As WallSegment, ByRef MyW As Wall, _
                      ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                      ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef Xo As Double, ByRef Yo As Double, ByRef SCLP As Double, _
                                                                                  ByRef SCL As Double, ByRef C_Off As Double, ByRef TempUP As Boolean)

        ' Places wall elements along one segment at spacing SM and, for wall type 0, draws lagging
        ' in each gap between neighbouring elements. Any exception, including the one raised for a
        ' zero-length segment, silently ends the drawing of this segment.
        Dim TempX1 As Double
        Dim TempY1 As Double
        Dim TempX2 As Double
        Dim TempY2 As Double
        Dim Temp_Offset As Double
        Dim TempBeta As Double

        Dim Xig As Integer
        Dim Yig As Integer

        Dim LL As Double
        Dim TempC As Color = Color.Empty

        Dim TempNO As Integer
        Dim i As Integer

        Dim TempAngleDeg As Double
        Dim InitOffset As Double

        Dim SM As Double

        Dim Lag_T As Double
        Dim LagWidth As Double
        Dim LagArch As Double

        Try

            If Not WS.IsVar1 Then
                TempX1 = NN(WS.N1).X
                TempY1 = NN(WS.N1).Y
            Else
                TempX1 = NV(WS.N1).X
                TempY1 = NV(WS.N1).Y
            End If
            If Not WS.IsVar2 Then
                TempX2 = NN(WS.N2).X
                TempY2 = NN(WS.N2).Y
            Else
                TempX2 = NV(WS.N2).X
                TempY2 = NV(WS.N2).Y
            End If


            ' A zero-length segment has no direction, so it is dropped through the Catch at the
            ' end.
            If TempX1 = TempX2 And TempY1 = TempY2 Then
                Throw New Exception
            End If

            'Calculation of TempOffsets and TempL
            LL = Math.Sqrt((TempX2 - TempX1) ^ 2 + (TempY2 - TempY1) ^ 2)
            SM = MyW.S


            TempBeta = Mod_Math.FindAnglefromX(TempX2, TempY2, TempX1, TempY1)
            ' Elements are drawn turned 90 degrees from the segment direction.
            TempAngleDeg = TempBeta * 180 / Math.PI + 90
            Select Case MyW.WallType
                Case 0
                    Temp_Offset = 0

                Case 1
                    ' For type 1, the spacing is at least the sheet width b scaled by SCL/SCLP,
                    ' and the first element is shifted one spacing along the segment.
                    SM = Math.Max(SM, MyW.Sheet.b * SCL / SCLP)
                    Temp_Offset = SM

                Case 2
                    SM = MyW.S / 2
                    Temp_Offset = 0

                Case 3
                    Temp_Offset = 0 * MyW.S / 2

                Case 4
                    Temp_Offset = 0

                Case 5

                    Temp_Offset = 0


            End Select

            ' CInt rounds to the nearest whole number, with ties going to even. The exact quotient
            ' is kept on the next line so the count can be raised later.
            TempNO = CInt(LL / SM)
            Dim TEMPNOext As Double = LL / SM
            Select Case MyW.WallType
                Case 0

                    ' For type 0, the spacing is stretched so a whole number of gaps fits the
                    ' length exactly. For example, LL 12 and S 5 give TempNO 2, SM 6, and elements
                    ' at 0, 6 and 12.
                    SM = LL / Math.Max(TempNO, 1)
                    TEMPNOext = LL / SM
                Case 1
                    ' Type 1 uses one gap fewer, matching its start offset of one spacing.
                    TempNO = CInt(LL / SM - 1)
                    TEMPNOext = LL / SM - 1

            End Select

            ' Rounds the count up when the exact quotient is larger. With LL 10 and SM 3, CInt
            ' gives 3 and the quotient is 3.33, so TempNO becomes 4 and the loop draws five
            ' elements.
            If TEMPNOext > TempNO Then TempNO = TempNO + 1
            For i = 0 To TempNO



                ' Element i sits i*SM plus the start offset along the segment and C_Off across it,
                ' then is mapped to the screen with Y measured down from Ymax.
                Xig = Xo + MyG.ScaleX * (TempX1 + C_Off * Math.Sin(TempBeta) + (i * SM + Temp_Offset) * Math.Cos(TempBeta) - MyG.Xmin)
                Yig = Yo + MyG.ScaleY * (MyG.Ymax - TempY1 - (i * SM + Temp_Offset) * Math.Sin(TempBeta) + C_Off * Math.Cos(TempBeta))

                Call DrawPlan_WallSingle(g, MyW, TempAngleDeg, Xig, Yig, TempUP, SCL, SCLP, TempC)

                ' Flips TempUP after each element. Because TempUP is ByRef, the caller sees the
                ' final state and carries it into the next segment.
                If Not TempUP Then
                    TempUP = True
                Else
                    TempUP = False


                End If
            Next

            'Draw Timber or Concrete Lagging
            Dim X1 As Double
            InitOffset = Temp_Offset


            If MyW.WallType = 0 Then

                ' For lagging the direction is reversed: Y_off is the reversed element angle in
                ' radians, and TempBeta is rebuilt from that angle plus 90 degrees.
                TempAngleDeg = TempAngleDeg + 180
                Dim Y_off As Double = TempAngleDeg * Math.PI / 180
                TempBeta = TempAngleDeg + 90
                TempBeta *= Math.PI / 180
                i = 0
                Dim X_START As Double = TempX1 + C_Off * Math.Sin(TempBeta) + (i * SM + Temp_Offset) * Math.Cos(TempBeta)
                Dim Y_START As Double = TempY1 + (i * SM + Temp_Offset) * Math.Sin(TempBeta) - C_Off * Math.Cos(TempBeta)
                If MyW.LagType = 0 Then
                    ' Lagging thickness comes from the timber or concrete section table, converted
                    ' with ConvDX; concrete sections also supply an arch angle.
                    Lag_T = TimberLaggingSections(MyW.LagIndex_Timber).Thick * MODprojectInfo.GeneralInfo.ConvDX

                ElseIf MyW.LagType = 1 Then
                    Lag_T = ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.D * MODprojectInfo.GeneralInfo.ConvDX
                    LagArch = ConcreteLaggingSections(MyW.LagIndex_Conc).ArchAngle

                End If
                X1 = X_START + InitOffset * System.Math.Cos(Y_off) + (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP

                ' The lag width is the spacing minus twice the beam web thickness, in plan units.
                LagWidth = SM - MyW.Beam.tw * 2 * SCL / SCLP
                ' TempNO+1 beams leave TempNO gaps, and lag i is centred at SM/2 + i*SM along the
                ' segment.
                For i = 0 To TempNO - 1
                    X1 = TempX1 + C_Off * Math.Sin(TempBeta) + (i * SM + Temp_Offset) * Math.Cos(TempBeta)
                    ' TempY1 is reused for the Y of the lag centre; the segment start stays
                    ' available in Y_START.
                    TempY1 = Y_START + InitOffset * System.Math.Sin(Y_off) + (SM / 2 + i * SM - MyW.Beam.tw * SCL / SCLP) * Math.Sin(TempBeta) + (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP * Math.Sin(TempBeta - Math.PI / 2)


                    ' Each lagging position moves the lag centre across the segment, in direction
                    ' TempBeta minus 90 degrees, by a different mix of lag thickness, beam depth
                    ' and flange thickness.
                    Select Case MyW.LagPosition
                        Case BeamLaggingPosition.Behind

                            X1 = X_START + InitOffset * System.Math.Cos(Y_off) - 0 * Math.Cos(TempBeta - Math.PI / 2) + (SM / 2 + i * SM) * Math.Cos(TempBeta)


                        Case BeamLaggingPosition.Lagging_in_front_of_Beam

                            X1 = X_START + InitOffset * System.Math.Cos(Y_off) + (Lag_T + MyW.Beam.tf * SCL / SCLP) * Math.Cos(TempBeta - Math.PI / 2) + (SM / 2 + i * SM) * Math.Cos(TempBeta)


                        Case BeamLaggingPosition.Lagging_Skip

                            X1 = X_START + InitOffset * System.Math.Cos(Y_off) + (Lag_T * 0.5 + 0.5 * (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP) * Math.Cos(TempBeta - Math.PI / 2) + (SM / 2 + i * SM) * Math.Cos(TempBeta)

                        Case BeamLaggingPosition.Beam_in_front_of_Lag
                            X1 = X_START + InitOffset * System.Math.Cos(Y_off) + (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP * Math.Cos(TempBeta - Math.PI / 2) + (SM / 2 + i * SM) * Math.Cos(TempBeta)

                        Case BeamLaggingPosition.Lagging_Under_W_Shape
                            X1 = X_START + InitOffset * System.Math.Cos(Y_off) + (Lag_T + MyW.Beam.D * SCL / SCLP) * Math.Cos(TempBeta - Math.PI / 2) + (SM / 2 + i * SM) * Math.Cos(TempBeta)

                    End Select


                    ' The clip test uses the world coordinates of the lag centre, while the Xo and
                    ' Yo passed on are screen origins.
                    If TempY1 <= MyG.Ymax And TempY1 >= MyG.Ymin Then
                        If X1 >= MyG.Xmin And X1 <= MyG.Xmax Then
                            Select Case MyW.LagType
                                Case LaggingTypes.Timber_Lagging
                                    Call DrawPlan_TimberLagging(g, MyG, Lag_T, X1, TempY1, LagWidth, TempAngleDeg, Xo, Yo, Color.Brown, SCLP)

                                Case LaggingTypes.Concrete_Lagging
                                    Call DrawPlan_ConcreteLagging(g, MyG, Lag_T, X1, TempY1, LagWidth, TempAngleDeg, Xo, Yo, Color.Brown, SCLP, LagArch)

                            End Select
                        End If
                    End If


                Next

            End If

        Catch ex As Exception

        End Try

    End Sub

End Module
