' Works out the axis limits and grid settings for one stage's wall result diagram, and draws
' support reaction leaders and the ground settlement profile onto a GDI+ Graphics surface.
' SetXaxisLIMS fills a GraphSetting with Y limits from the wall top and length, and with X limits
' from the selected result arrays. The drawing routines then read that setting's Xmin, Ymax,
' ScaleX and ScaleY to turn model coordinates into pixels, as Xo + (X - Xmin)*ScaleX and Yo +
' (Ymax - Z)*ScaleY, so the limits must be in place before drawing. Both drawing routines draw
' only when ReverseY is set, and they also read module-level display flags.
Imports NORNETO.DEEPEX
Imports NORNETO.Projects
Imports NORNETO.PROFILES
Imports NORNETO.PROJECT_UTILITIES
Imports NORNETO.General_calculations
Imports NORNETO.MODgraphs
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Slabs
Imports NORNETO.MOD_DesignSections
Imports NORNETO.DEEP
Partial Module ModMain
#Region "Global Variables"

#End Region 'Variables
#Region "Draw Diagrams"

    ''' <summary>
    ''' Sets GS's Y range from the wall's top and length, and its X range from every diagram code in
    ''' DRS for stage MyN. It also sets titles, grid spacing, pens and tick settings. Unit system 1
    ''' gets one set of grid steps and titles, and any value of 2 or more gets the other. Any other
    ''' value leaves GS's earlier grid values in place, and the X grid step must end up nonzero for
    ''' the rounding near the end.
    ''' </summary>
    Public Sub SetXaxisLIMS(ByRef MyW As Wall, _
                            ByVal MyN As Integer, _
                            ByVal DRS() As Integer, _
                             ByRef GS As GraphSetting, _
                            ByRef MyInfo As ProjectInformation)

        Dim i As Integer '-wall element index
        Dim j As Integer ' general counter
        Dim MaxX As Double, MinX As Double, MaxS As Double, MinS As Double, DX As Double
        Dim DX2 As Double
        Dim xTitle As String = ""
        Select Case MyInfo.UnitSystem
        Case 1
            GS.MajorGridY = 10.0#
            GS.MinorGridY = 2.0#
        Case Is >= 2
            GS.MajorGridY = 2.0#
            GS.MinorGridY = 1.0#
        End Select

        ' Rounds the wall top up past the next major grid line. For example, Top = 23 with a major
        ' step of 10 gives Int(2.3)*10 + 10 = 30.
        GS.Ymax = Int(MyW.Top / GS.MajorGridY) * GS.MajorGridY + GS.MajorGridY
        ' VB's Int rounds toward negative infinity, so a toe below zero moves further down. For
        ' example, Top = 23 and L = 40 give Int(-1.7) = -2, so Ymin = -20 - 10 = -30.
        GS.Ymin = Int((MyW.Top - MyW.L) / GS.MajorGridY) * GS.MajorGridY - GS.MajorGridY
        ' Both extremes start at zero, so the final X range always contains zero, even when every
        ' value is on one side.
        MaxS = 0.0#
        MinS = 0.0#
        ' Each DRS entry overwrites xTitle and the X grid steps, so the last entry decides them.
        ' The extremes keep building up across all entries.
        For j = 0 To DRS.GetUpperBound(0)


            Select Case DRS(j)
            Case 0
                Select Case MyInfo.UnitSystem
                Case Is = 1
                    xTitle = "Pressure (ksf)"
                    GS.MajorGridX = 0.5
                    GS.MinorGridX = 0.1
                Case Is >= 2
                    xTitle = "Pressure (" & MyInfo.UnitS & ")"
                    GS.MajorGridX = 100.0#
                    GS.MinorGridX = 25.0#
                End Select
                For i = 0 To MyW.Nd
                    DX = MyW.SpLI(i).R(MyN) + MyW.WpresL(i, MyN)
                    MaxS = Math.Max(DX, MaxS)
                    DX = MyW.SpLJ(i).R(MyN) + MyW.WpresL(i, MyN)
                    MaxS = Math.Max(DX, MaxS)
                    DX = MyW.SpRI(i).R(MyN) + MyW.WpresR(i, MyN)
                    MinS = Math.Max(DX, MinS)
                    DX = MyW.SpRJ(i).R(MyN) + MyW.WpresR(i, MyN)
                    MinS = Math.Max(DX, MinS)
                Next
                i = MyW.Nd

                MinS = MinS
            Case 1
                Select Case MyInfo.UnitSystem
                Case Is = 1
                    xTitle = "Pressure (ksf)"
                    GS.MajorGridX = 0.5
                    GS.MinorGridX = 0.1
                Case Is >= 2
                    xTitle = "Pressure (" & MyInfo.UnitS & ")"
                    GS.MajorGridX = 100.0#
                    GS.MinorGridX = 25.0#
                End Select
                For i = 0 To MyW.Nd
                    DX = MyW.SpLI(i).R(MyN)
                    MaxS = Math.Max(DX, MaxS)
                    DX = MyW.SpLJ(i).R(MyN)
                    MaxS = Math.Max(DX, MaxS)
                    DX = MyW.SpRI(i).R(MyN)
                    MinS = Math.Max(DX, MinS)
                    DX = MyW.SpRJ(i).R(MyN)
                    MinS = Math.Max(DX, MinS)
                Next
                MinS = MinS
            Case 2
                Select Case MyInfo.UnitSystem
                    Case Is = 1
                        xTitle = "Pressure (ksf)"
                        GS.MajorGridX = 0.5
                        GS.MinorGridX = 0.1
                    Case Is >= 2
                        xTitle = "Pressure (" & MyInfo.UnitS & ")"
                        GS.MajorGridX = 100.0#
                        GS.MinorGridX = 25.0#
                    End Select
                For i = 0 To MyW.Nd
                    DX = MyW.QpresI(i, MyN)
                    DX2 = MyW.QpresJ(i, MyN)
                    MaxS = Math.Max(Math.Abs(-DX), MaxS)
                    MaxS = Math.Max(Math.Abs(-DX2), MaxS)
                    MinS = Math.Max(DX, MinS)
                    MinS = Math.Max(DX2, MinS)
                Next
                MinS = MinS
            Case 3
                Select Case MyInfo.UnitSystem
                Case Is = 1
                    xTitle = "Pressure (ksf)"
                    GS.MajorGridX = 0.5
                    GS.MinorGridX = 0.1
                Case Is >= 2
                    xTitle = "Pressure (" & MyInfo.UnitS & ")"
                    GS.MajorGridX = 100.0#
                    GS.MinorGridX = 25.0#
                End Select
                For i = 0 To MyW.Nd
                    DX = MyW.WpresL(i, MyN)
                    MaxS = Math.Max(DX, MaxS)
                    DX = MyW.WpresR(i, MyN)
                    MinS = Math.Max(DX, MinS)
                Next
                MinS = MinS
            Case 4
                Select Case MyInfo.UnitSystem
                Case Is = 1
                    xTitle = "Wall Bending Moment (k-ft/ft)"
                    GS.MajorGridX = 50.0#
                    GS.MinorGridX = 10.0#
                Case Is >= 2
                    xTitle = "Wall Bending Moment (" & MyInfo.UnitM & "/" & MyInfo.UnitL & ")"
                    GS.MajorGridX = 100.0#
                    GS.MinorGridX = 25.0#
                End Select
                GS.UseMinorGridX = True
                For i = 0 To MyW.Nd
                    ' Moment, shear and deflection are signed, so MaxS follows the most negative
                    ' value (Math.Min) and MinS the most positive. Each value is divided by MyW.S
                    ' first.
                    DX = MyW.M(i, MyN) / MyW.S
                    MaxS = Math.Min(DX, MaxS)
                    MinS = Math.Max(DX, MinS)
                Next
                MinS = MinS
            Case 5
                Select Case MyInfo.UnitSystem
                Case Is = 1
                    xTitle = "Wall Shear (k/ft)"
                    GS.MajorGridX = 10.0#
                    GS.MinorGridX = 5.0#
                Case Is >= 2
                    xTitle = "Wall Shear (" & MyInfo.UnitF & "/" & MyInfo.UnitL & ")"
                    GS.MajorGridX = 10.0#
                    GS.MinorGridX = 5.0#
                End Select
                For i = 0 To MyW.Nd
                    DX = MyW.VJ(i, MyN) / MyW.S
                    MaxS = Math.Min(DX, MaxS)
                    MinS = Math.Max(DX, MinS)
                    DX = MyW.VI(i, MyN) / MyW.S
                    MaxS = Math.Min(DX, MaxS)
                    MinS = Math.Max(DX, MinS)
                Next
                MinS = MinS
            Case 6
                Select Case MyInfo.UnitSystem
                Case Is = 1
                    xTitle = "Lateral Wall Deflection (inch)"
                    GS.MajorGridX = 1.0#
                    GS.MinorGridX = 0.25
                Case Is >= 2
                    xTitle = "Lateral Wall Deflection (" & MyInfo.UnitD & ")"
                    GS.MajorGridX = 2.0#
                    GS.MinorGridX = 0.5
                End Select
                For i = 0 To MyW.Nd
                    DX = MyW.dx(i, MyN) / MyW.S
                    MaxS = Math.Min(DX, MaxS)
                    MinS = Math.Max(DX, MinS)
                Next
                MinS = MinS
            End Select


        Next
        ' Turns a positive left-side extreme into a negative one, so left-side values plot left of
        ' zero.
        If MaxS > 0 Then MaxS = -MaxS
        ' Rounds the left limit outward by one extra grid step. For example, MaxS = -3.7 with a
        ' 0.5 step gives Int(7.4) = 7, so -3.5 - 0.5 = -4.0.
        MaxS = -Int(Math.Abs(MaxS / GS.MajorGridX)) * GS.MajorGridX - GS.MajorGridX
        ' Rounds the right limit outward in the same way. For example, 1.2 with a 0.5 step gives
        ' Int(2.4)*0.5 + 0.5 = 1.5.
        MinS = Int(MinS / GS.MajorGridX) * GS.MajorGridX + GS.MajorGridX
        ' The accumulator names are swapped relative to their use: MinS holds the right, larger
        ' bound and MaxS the left, smaller bound.
        GS.Xmax = MinS
        GS.Xmin = MaxS
        ' Sets the Y grid again with the same steps as at the start, and adds the elevation title
        ' for the unit system.
        Select Case MyInfo.UnitSystem
        Case Is = 1
            GS.MajorGridY = 10.0#
            GS.MinorGridY = 2.0#
            GS.Ytitle = "Z(ft)"
        Case Is >= 2
            GS.MajorGridY = 2.0#
            GS.MinorGridY = 1.0#
            GS.Ytitle = "Z(m)"
        End Select
        GS.UseAutoScale = True
        ' Each call creates new Pen objects and assigns them to GS.
        GS.MajorGridPenX = New System.Drawing.Pen(Drawing.Color.DarkGray)
        GS.MajorGridPenX.Width = 1
        GS.MajorGridPenY = New System.Drawing.Pen(Drawing.Color.LightGray)
        GS.MajorGridPenY.Width = 1
        GS.MinorGridPenX = New System.Drawing.Pen(Drawing.Color.LightGray)
        GS.MinorGridPenX.Width = 1
        GS.MinorGridPenY = New System.Drawing.Pen(Drawing.Color.DarkGray)
        GS.MinorGridPenY.Width = 1
        GS.LegendLocate = 3
        GS.ShowLegend = True
        GS.TickSizeX = 10
        GS.TickSizeY = 10
        GS.UseMajorGridX = True
        GS.UseMajorGridY = True
        GS.UseMajorTickX = True
        GS.UseMajorTickY = True
        GS.UseMinorGridX = False
        GS.UseMinorGridY = False
        GS.UseMinorTickX = False
        GS.UseMinorTickY = False
        ' The X title carries the stage number and the title from the last DRS entry.
        GS.Xtitle = "Stage " & MyN & ": " & xTitle
    End Sub

    ''' <summary>
    ''' Draws a leader arrow for each support that is active in stage MyN, or for every support
    ''' while Show_Envelopes is on. Each leader's length is the reaction per unit width times
    ''' SCLDraw, and its label gives the value in UnitWL. Type 3 supports can also draw slab moment
    ''' and shear diagrams. Any exception stops the remaining supports without a message, and the
    ''' pen and brushes are still disposed afterwards.
    ''' </summary>
    Public Sub Draw_SupportR(ByRef g As System.Drawing.Graphics, _
                            ByRef MyW() As Wall, _
                            ByVal MyN As Integer, _
                            ByRef MySP() As Support, _
                            ByVal MyG As GraphSetting, _
                            ByVal SCLDraw As Double, _
                            ByVal Xo As Double, _
                            ByVal Yo As Double, _
                            ByRef DS As DesignSection, _
                            ByRef MyFont As Font, _
                            ByRef OptionDrawSlabMomentsB As Boolean, _
                            ByRef SCLmoment As Double, _
                            ByRef ShowTransparentB As Boolean, _
                            ByRef TranLevel As Integer, _
                            ByRef OptionDrawSlabShears As Boolean, _
                            ByRef SCLshear As Double)
        'Draws all the base supports
        Dim i As Integer, j As Integer
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Green, 2)
        Dim x As Integer, x0 As Integer, y As Integer, y0 As Integer
        Dim MyBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim MyBrush2 As New System.Drawing.SolidBrush(Color.Black)
        Dim s As String
        Dim P As Double, MaxP As Double
        Dim ang As Double, ang1 As Double
        Dim Offset As Double
        Dim SCLx As Double
        Dim SCLy As Double
        SCLx = MyG.ScaleX
        SCLy = MyG.ScaleY
        Dim Dx As Double, W As Double
        Dim sDX As String
        Try
        
        ' An empty support array gives an upper bound of -1, so the loop does not run.
        j = MySP.GetUpperBound(0)
        If MyG.ReverseY = True Then
            For i = 0 To j
                If MySP(i).IsActive(MyN) = True Or Show_Envelopes = True Then
                    MyPen.Color = Color.Green
                    MyPen.Width = 2
                    ' The support type sets the base direction ang, which is added to the
                    ' converted inclination P. Type 2 is drawn with a thicker, darker pen.
                    Select Case MySP(i).Type
                    Case 0
                        ang = -Math.PI * 2
                    Case 1
                        ang = Math.PI
                    Case 2
                        ang = Math.PI
                        If MySP(i).Angle = 90 Then ang = Math.PI
                        MyPen.Color = Color.DarkGreen
                        MyPen.Width = 3
                    Case 3
                        ang = Math.PI
                        ' Draws the slab diagram for the slab whose index is held in the support.
                        ' Any failure there is ignored so that the reaction leader is still drawn.
                        If OptionDrawSlabMomentsB = True Or OptionDrawSlabShears = True Then
                            Try : DrawFloorSlabMoments( _
                            g, Slabs(MySP(i).Index), MySP(i), MyN, Xo, Yo, MyG, _
                            DS.MyInfo, SCLmoment, _
                            ShowTransparentB, TranLevel, _
                            False, 0, MyFont, _
                            OptionDrawSlabMomentsB, OptionDrawSlabShears, SCLshear)
                            Catch ex As Exception
                            End Try
                        End If
                    Case 4
                        ang = 0
                        i = i
                    Case 5
                        ang = Math.PI

                    End Select

                    ' Inclinations of 0 and ±180 degrees are left as they are, because their
                    ' tangent is zero and needs no scaling.
                    P = MySP(i).Angle * Math.PI / 180 ' convert to radians
                    Try
                        If P <> 0.0# And MySP(i).Angle <> 180.0# And MySP(i).Angle <> -180 Then

                            ang1 = P
                            ' Changes the model angle into a screen angle when the X and Y pixel
                            ' scales differ. Atan only returns values between -90 and +90 degrees,
                            ' so a direction pointing left is restored on the next line. For
                            ' example, 135 degrees with equal scales gives Atan(-1) = -45 degrees;
                            ' its cosine is positive while cos(135) is negative, so P becomes 135
                            ' degrees.
                            P = Math.Atan(SCLy * Math.Tan(P) / SCLx)
                            If Math.Cos(ang1) < 0.0# And Math.Cos(P) > 0.0# Then P = P + Math.PI


                        End If

                    Catch ex As Exception
                    End Try
                    ' The stage reaction is divided by the support's S before it is drawn and
                    ' labelled.
                    Dx = MySP(i).Fx(MyN) / MySP(i).S
                    W = MyW(MySP(i).WallIndex).W
                    y0 = Yo + (MyG.Ymax - MySP(i).Z) * SCLy
                    ' y is the far end of the support: the support elevation less the vertical
                    ' projection of its free and fixed lengths. Assigning a Double to an Integer
                    ' rounds it to the nearest pixel.
                    y = Yo + (MyG.Ymax - MySP(i).Z - Math.Sin(P) * (MySP(i).Lfree + MySP(i).Lfix)) * SCLy
                    'end of wall
                    If MySP(i).WallIndex = 1 Then W = 0
                    x0 = Xo + (MyW(MySP(i).WallIndex).X + W - MyG.Xmin) * SCLx

                    x0 = Xo + (MySP(i).X - MyG.Xmin) * SCLx

                    ' The far end x runs back from the wall face by the horizontal projection of
                    ' the support length. W is the wall width, set to zero for wall index 1.
                    x = Xo + (MyW(MySP(i).WallIndex).X - Math.Cos(P) * (MySP(i).Lfix + MySP(i).Lfree) + W - MyG.Xmin) * SCLx
                    If MyW(MySP(i).WallIndex).WallType = 7 Then
                        x0 = Xo + (MySP(i).X - MyG.Xmin) * SCLx
                    End If
                    ' Without envelopes, one leader is drawn for the current stage. With the right
                    ' wall in use, a second leader can be drawn at the support's far end.
                    If Show_Envelopes = False And Show_GlobalEnvelopes = False Then
                        If DS.UseRightWall = False Then
                            ' The label shows the magnitude, while the signed Dx still sets the
                            ' length passed to DrawLeader.
                            DrawLeader(g, x0, y0, Dx * SCLDraw, ang + Math.PI - P, 10, 0, System.Math.Round(Math.Abs(Dx), 2).ToString + " " + DS.ProjectInfo.UnitWL, MyPen, MyFont, True)
                        Else
                            ' Supports that end on another wall use FxST. A negative type 3 value
                            ' is drawn as a positive magnitude with P set to 0, which changes the
                            ' leader direction.
                            If MySP(i).WallIndexEnd >= 0 Then
                                Dx = MySP(i).FxST(MyN) / MySP(i).S
                                If MySP(i).Type = 3 Then
                                    If Dx < 0 Then
                                        Dx = Math.Abs(Dx)
                                        P = 0
                                    End If
                                End If
                            Else
                                ' For type 4, a negative reaction is drawn as a positive magnitude
                                ' at P = π. For type 5, a negative reaction keeps its inclination
                                ' and is turned by half a turn.
                                Dx = MySP(i).Fx(MyN) / MySP(i).S
                                If MySP(i).Type = 4 Then
                                    If Dx < 0 Then
                                        Dx = Math.Abs(Dx)
                                        P = Math.PI
                                    End If
                                End If
                                If MySP(i).Type = 5 Then
                                    If Dx < 0 Then
                                        Dx = Math.Abs(Dx)
                                        P = P + Math.PI
                                    End If
                                End If
                            End If
                            DrawLeader(g, x0, y0, Dx * SCLDraw, ang + Math.PI - P, 10, 0, System.Math.Round(Dx, 2).ToString + " " + DS.ProjectInfo.UnitWL, MyPen, MyFont)
                            ' The end leader is drawn only when the support reaches a valid,
                            ' different wall. At wall index 1, a nonpositive end force for types
                            ' 1, 3 and 4 flips ang by π and uses its magnitude.
                            If MySP(i).WallIndexEnd <> MySP(i).WallIndex And MySP(i).WallIndexEnd >= 0 Then
                                Dx = MySP(i).FxEND(MyN) / MySP(i).S
                                If MySP(i).Type = 1 Or MySP(i).Type = 3 Or MySP(i).Type = 4 Then
                                    If MySP(i).WallIndexEnd = 1 Then
                                        If Dx <= 0 Then
                                            ang = ang + Math.PI
                                            Dx = Math.Abs(Dx)
                                        Else
                                            Dx = Dx
                                        End If
                                    End If
                                End If
                                DrawLeader(g, x, y, Dx * SCLDraw, ang - P, 10, 0, System.Math.Round(Dx, 2).ToString + " " + DS.ProjectInfo.UnitWL, MyPen, MyFont)
                            End If
                        End If
                    Else

                        ' In envelope mode the label starts with the current Dx and then gives
                        ' Rmax, adding Rmin only when it is nonzero. Dx is then replaced by Rmax,
                        ' so the leader's length shows the envelope maximum. RminGlobal is rounded
                        ' to a whole number here.
                        If Show_GlobalEnvelopes = False Then
                            s = System.Math.Round(Dx, 2).ToString & " " & DS.ProjectInfo.UnitWL
                            Dx = MySP(i).Rmax / MySP(i).S
                            s = s & ",(Rmax= " & System.Math.Round(Dx, 2).ToString & " " & DS.ProjectInfo.UnitWL
                            If MySP(i).Rmin <> 0 Then
                                s = s & ", Rmin= " & Math.Round(MySP(i).Rmin / MySP(i).S, 2).ToString & " " & DS.ProjectInfo.UnitWL + ")"

                            Else
                                s += ")"
                            End If
                        Else
                            s = System.Math.Round(Dx, 2).ToString & " " & DS.ProjectInfo.UnitWL
                            Dx = MySP(i).RmaxGlobal / MySP(i).S
                            s = s & ",(Rmax= " & System.Math.Round(Dx, 2).ToString & " " & DS.ProjectInfo.UnitWL
                            If MySP(i).RminGlobal <> 0 Then
                                s = s & ", Rmin= " & Math.Round(MySP(i).RminGlobal / MySP(i).S).ToString & " " & DS.ProjectInfo.UnitWL + ")"

                            Else
                                s += ")"
                            End If
                        End If
                        ' Envelope leaders start at the support point and use the same direction
                        ' rule as the single-stage leader.
                        DrawLeader(g, x0, y0, Dx * SCLDraw, Math.PI + ang - P, 10, 0, s, MyPen, MyFont)
                    End If
                    ' A nonzero horizontal load Flat is drawn as a separate horizontal leader,
                    ' offset 5 pixels to the side its sign points to. Its label gives the
                    ' magnitude.
                    If MySP(i).Flat(MyN) <> 0 Then
                        Dx = MySP(i).Flat(MyN) / MySP(i).S
                        sDX = System.Math.Round(Math.Abs(Dx), 2).ToString & " " & DS.ProjectInfo.UnitWL
                        If Dx <= 0.0# Then
                            P = -Math.PI
                            Offset = -5
                        Else
                            P = 0
                            Offset = 5
                        End If
                        DrawLeader(g, x0 + Offset, y0, Dx * SCLDraw, Math.PI + P, 10, 0, sDX, MyPen, MyFont)

                    End If
                End If
            Next i
        End If
        Catch ex As Exception
         
        End Try
        ' Dispose runs after the Try block, so the drawing objects are released whether or not the
        ' loop failed.
        MyPen.Dispose() : MyBrush.Dispose() : MyBrush2.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the settlement profile as a dark gray polyline. Each point's vertical screen position
    ''' is moved by its settlement times SCLDraw, so a positive settlement is drawn lower on screen.
    ''' The scale is halved on entry, can be set automatically, and is cut down when the profile
    ''' would reach below the plot's Ymin.
    ''' </summary>
    Public Sub Draw_Settlements(ByRef g As System.Drawing.Graphics, _
                            ByVal MyN As Integer, _
                            ByRef ST As Stage, _
                            ByVal MyG As GraphSetting, _
                            ByVal SCLDraw As Double, _
                            ByVal Xo As Double, _
                            ByVal Yo As Double)
        ' Nothing is drawn until the stage's settlement arrays have been calculated.
        If ST.SETTL_Calculated = False Then Exit Sub
        'Drawing Settlements..
        Dim i As Integer
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.DarkGray, 3)
        Dim x As Integer, x0 As Integer, y As Integer, y0 As Integer
        Dim x1 As Integer, y1 As Integer
        Dim MyFont As New Font("Arial", 8, Drawing.FontStyle.Regular)
        Dim MyBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim MyBrush2 As New System.Drawing.SolidBrush(Color.Black)
        Dim s As String
        Dim SCLX As Double, SCLy As Double
        SCLX = MyG.ScaleX
        SCLy = MyG.ScaleY
        Dim MinD As Integer, MaxD As Integer, MAXS As Double, MinS As Double
        Dim DU As String
        ' The divisor is 12 by default and is replaced by ConvLD for unit system 2 or higher.
        Dim MaxY As Double, ScaleFactor As Double = 12.0#

        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
            ScaleFactor = MODprojectInfo.GeneralInfo.ConvLD
        End If

        SCLDraw = SCLDraw / 2
        If MyG.ReverseY = True Then
            MAXS = 0.0#
            MinS = 0.0#
            MinD = 0
            MaxD = 0
            ' Finds the largest positive and the most negative settlement with their indices. Both
            ' start at zero, so an index stays 0 when no value of that sign is present.
            For i = 0 To ST.SETTL_dv.GetUpperBound(0)
                If ST.SETTL_dv(i) > MAXS Then
                    MAXS = ST.SETTL_dv(i)
                    MaxD = i
                End If
                If ST.SETTL_dv(i) < MinS Then
                    MinS = ST.SETTL_dv(i)
                    MinD = i
                End If

            Next i
            ' Without a positive settlement nothing is drawn, even when negative settlements
            ' exist. The drawing objects are disposed before leaving.
            If MAXS = 0.0# Then
                MyPen.Dispose() : MyFont.Dispose() : MyBrush.Dispose() : MyBrush2.Dispose()
                Exit Sub
            End If
            ' A negative SCLDraw asks for an automatic scale in which the largest settlement spans
            ' one tenth of the plot height. For example, Ymax - Ymin = 60, SCLy = 5 and MAXS = 0.6
            ' give 0.1*60*5/0.6 = 50.
            If SCLDraw < 0.0# Then
                SCLDraw = 0.1 * (MyG.Ymax - MyG.Ymin) * SCLy / MAXS
            End If
            ' Estimates the lowest elevation the profile would reach, measured from the first
            ' point's Y using the larger of the two extreme magnitudes.
            MaxY = ST.SETTL_xy(0).Y - Math.Max(Math.Abs(MinS), Math.Abs(MAXS)) * SCLDraw * SCLy / ScaleFactor
            'This will not result in reduced scale..   
            If MaxY < MyG.Ymin Then
                ' When that estimate falls below Ymin, the scale is reset so that MAXS takes half
                ' the pixel distance from the first point down to Ymin. For example, a 20-unit gap
                ' at SCLy = 5 with MAXS = 0.5 gives 0.5*100/0.5 = 100.
                SCLDraw = Math.Abs(ST.SETTL_xy(0).Y - MyG.Ymin) * SCLy
                If MAXS <> 0.0# Then
                    SCLDraw = 0.5 * SCLDraw / Math.Abs(MAXS)
                End If
            End If
            ' Point 0 is the start of the line. SETTL_xy must have at least as many entries as
            ' SETTL_dv, because both are read with the same index.
            y = Yo + (MyG.Ymax - ST.SETTL_xy(0).Y) * SCLy + ST.SETTL_dv(0) * SCLDraw
            x = Xo + (ST.SETTL_xy(0).X - MyG.Xmin) * SCLX
            Try
                x0 = x : y0 = y
                ' Joins each point to the one before it. An exception ends the line at that point
                ' without a message.
                For i = 1 To ST.SETTL_dv.GetUpperBound(0)
                    y1 = Yo + (MyG.Ymax - ST.SETTL_xy(i).Y) * SCLy + ST.SETTL_dv(i) * SCLDraw
                    x1 = Xo + (ST.SETTL_xy(i).X - MyG.Xmin) * SCLX
                    g.DrawLine(MyPen, x0, y0, x1, y1)
                    x0 = x1 : y0 = y1
                Next i
            Catch ex As Exception
            End Try
            ' When Show_MinMax is on, the largest settlement is labelled in red, to the left of
            ' and just below its displaced point.
            If Show_MinMax = True Then
                DU = MODprojectInfo.GeneralInfo.UnitD
                MyBrush.Color = Color.Red
                If Math.Abs(MAXS) > 0.0# Then

                    ' Uses the same mapping as the polyline, so the label sits at the displaced
                    ' point for index MaxD.
                    y1 = Yo + (MyG.Ymax - ST.SETTL_xy(MaxD).Y) * SCLy + MAXS * SCLDraw
                    x1 = Xo + (ST.SETTL_xy(MaxD).X - MyG.Xmin) * SCLX
                    ' detemine location
                    s = System.Math.Round(MAXS, 2).ToString + " " + DU
                    g.DrawString(s, MyFont, MyBrush, CType(x1 - 10, Single), CType(y1 + 3, Single))
                End If

            End If

        End If
        ' This disposal also covers the case where ReverseY is off and nothing was drawn.
        MyPen.Dispose() : MyFont.Dispose() : MyBrush.Dispose() : MyBrush2.Dispose()
    End Sub

#End Region 'Draw Diagrams
End Module
