' Renders one design section for its current stage onto a Graphics surface. The drawing is painted
' in layers, later ones on top: borings and soil layers, stage surfaces, flow-net result shades,
' water tables, walls, loads, supports, reinforcement, slope regions, results, and finally side
' tables, titles and previews of the active drawing command. First the stage index is clamped to
' the selected tab, then the drawing width is set aside for a results panel, and then the scales
' are fixed before anything is drawn. Linked sections take their geometry from the parent section
' resolved at the start, while result-dependent items may switch to the section's own data through
' Iset. Most drawing steps sit in their own Try block, so a failure in one item leaves the rest of
' the picture intact.
Imports DeepCommandCleanTechnology
Imports System.Drawing.Drawing2D
Imports System.Math
Imports DEEPEX

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

#Region "DesignSection Drawing Routines"
    ''' <summary>
    ''' Paints section nSection. MyHeight is ByRef and is recomputed from the control height, so the
    ''' caller sees the new value. MyWidth is the full width; the part left for the model drawing is
    ''' derived from it as DW_Drawing.
    ''' </summary>
    Public Sub DrawProject(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, nSection As Integer)
        ' i is reused three ways: as a tab loop counter, as the line divisor for the font size,
        ' and as a loop counter again for surcharges and codes.
        Dim i As Integer
        Dim j As Integer
        Dim nIndex As Integer
        ' dx also has more than one use: first the computed pixel font size, later half the wall
        ' length for buildings.
        Dim dx As Double
        ' This shows StageCur before the clamp below; it is set again once the stage is
        ' clamped.
        STB.Panels(0).Text = "Stage: " & DesignSections(nSection).StageCur
        ' Reset on every repaint, before any drawing starts.
        MOD_DesignSections.WhatCalledMe = "CLEAR"
        STB.Panels(5).Text = "(" & GeneralInfo.UnitL & ", " & GeneralInfo.UnitD & ", " & GeneralInfo.UnitF & ")"
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim SoilDrawingScaleFactor As Integer = 125
        ' Load drawing routines get PrevSCL. It only differs from SoilDrawingScaleFactor once the
        ' transparent model is switched on.
        Dim PrevSCL As Integer = SoilDrawingScaleFactor
        Dim SoilTransparent As Boolean = False
        Dim Msg As String
        Dim DR_res As Boolean
        Dim DR_sec As Boolean
        Dim EpExcavation As Boolean
        ' Starting vertical position for the side tables. It is replaced when a results panel is
        ' reserved or when legends are stacked.
        Dim nBottomPos As Integer = Zo - 60
        Dim DyMSGold As Integer = 7
        Dim ResPointd As New Point
        Dim LegendPt As New Point
        Dim nIndexRes As Integer = -1
        ' Each result legend moves LegendPt by DYres pixels along X. In the horizontal-flow layout
        ' it moves by DYEL along Y instead.
        Dim DYres As Integer = 80
        Dim UseHrzFlowDir As Boolean = False
        Dim DYEL As Integer = 180
        Dim ResultsExist As Boolean = False
        Dim ResultsShown As Boolean = False
        Dim Bff As Font = ModMain.MyFontSmall
        Dim bFN1 As Font = ModMain.MyFontMedium
        Dim Lb1 As Font = ModMain.MyFontLarge
        Dim Lm1 As Font = ModMain.MyFontMedium
        Dim jskip As Integer
        ' Starts as the section itself and becomes the parent it links to. Geometry, stages, walls
        ' and loads are read from the parent; results stay on nSection.
        Dim nIndexParent As Integer = nSection
        Dim DW_Drawing As Integer
        Dim PS As GraphSetting
        Dim PH As ProjectInformation

        'NOTE: Sections can have right Wall Only
        'Also Parent Sections can be WALL only.                    so means ALL other links are links to this master 
        nIndexParent = MOD_DesignSections.GetMyDSparent(DesignSections, nIndexParent)
        ' A negative index means no parent was found, so the section acts as its own master.
        If nIndexParent < 0 Then nIndexParent = nSection

        ' Tab captions follow the parent's stage names. An exception, such as more stages than tab
        ' pages, is swallowed, so only the tabs that exist get renamed.
        Try
            For i = 0 To DesignSections(nIndexParent).Stages.GetUpperBound(0)
                TBC_Stages.TabPages(i).Text = DesignSections(nIndexParent).Stages(i).Name
            Next
        Catch ex As Exception

        End Try
        ' Follows the tab control and clamps to the section's stage range. With 3 stages (upper
        ' bound 2), a selected index of 5 becomes 2 and an index of -1 (no selection) becomes 0.
        If DesignSections(nSection).StageCur <> TBC_Stages.SelectedIndex Then
            DesignSections(nSection).StageCur = Min(TBC_Stages.SelectedIndex, DesignSections(nSection).Stages.GetUpperBound(0))
            DesignSections(nSection).StageCur = Max(DesignSections(nSection).StageCur, 0)
        End If
        ' From here on, j is the stage index used for every stage-dependent array on both this
        ' section and its parent.
        j = DesignSections(nSection).StageCur
        STB.Panels(0).Text = "Stage: " & j
        ' The plot extents are copied from MyInfo each time, so any earlier change to GlobalXY's
        ' bounds is overwritten here.
        With DesignSections(nSection)
            DesignSections(nSection).GlobalXY.Xmax = DesignSections(nSection).MyInfo.Right
            DesignSections(nSection).GlobalXY.Xmin = DesignSections(nSection).MyInfo.Left
            DesignSections(nSection).GlobalXY.Ymax = DesignSections(nSection).MyInfo.Top
            DesignSections(nSection).GlobalXY.Ymin = DesignSections(nSection).MyInfo.Bottom
            ' Unit systems 2 and up get metric axis titles and 1 gets feet. Any other value keeps
            ' whatever titles GlobalXY already had.
            If DesignSections(nSection).ProjectInfo.UnitSystem >= 2 Then
                DesignSections(nSection).GlobalXY.Xtitle = "X (m)"
                DesignSections(nSection).GlobalXY.Ytitle = "Z (m)"
            ElseIf DesignSections(nSection).ProjectInfo.UnitSystem = 1 Then
                DesignSections(nSection).GlobalXY.Xtitle = "X (ft)"
                DesignSections(nSection).GlobalXY.Ytitle = "Z (ft)"
            End If
        End With

        ' Wall activity for stage j is recomputed on the parent before drawing, for the left wall
        ' (side 0). The right wall (side 1) is recomputed only when it is used.
        DesignSections(nIndexParent).Stages(j).WallIsActive = WallIsActive(j, DesignSections(nIndexParent), 0)
        If DesignSections(nIndexParent).UseRightWall Then
            DesignSections(nIndexParent).StagesR(j).WallIsActive = WallIsActive(j, DesignSections(nIndexParent), 1)
        End If

        ' By default the model gets the whole width. The branches below shrink it to leave room
        ' for a results or table panel.
        DW_Drawing = MyWidth

        ' Width of the side panel used for legends and tables.
        Dim DW_Results As Integer = 220


        ' Available drawing height: what is left of the control after the toolbar height and the
        ' top offset Zo.
        MyHeight = Me.Height - ZB_Tlb - Zo


        ' Without the assumptions panel, the width shrinks only when soil codes or visible results
        ' set DR_sec. With assumptions on, it always shrinks by the panel plus a 40 px margin.
        If Show_Assumptions = False Then


            ' Soil code tables need the side panel even when there are no results.
            If DesignSections(nSection).Stages(j).SoilCode_Use Or DesignSections(nSection).Stages(j).UseMultipleCodes Then DR_sec = True

            ' These are the same result flags that later choose which flow-net shades are drawn.
            ' Each one adds a legend, so any of them means the side panel is needed.
            If DesignSections(nSection).Stages(j).FlowNetIsCalculated Then
                If DrawMyResults(12) Then ResultsExist = True 'GWT tr results
                If DrawMyResults(11) Then ResultsExist = True 'GWT tot results
                If DrawMyResults(16) Then ResultsExist = True
                If DrawMyResults(17) Then ResultsExist = True 'Factor of safety
                If DrawMyResults(15) Then ResultsExist = True
            End If 'ps check

            If DesignSections(nSection).IsCalculated Then
                Dim DRlocal As Boolean = False


                ' The colon makes both assignments run only when flag 25 is set.
                If DrawMyResults(25) Then DRlocal = True : ResultsExist = True

                If (Show_Ratio_Combined Or DRlocal Or Show_Ratio_Moment Or Show_Ratio_Shear) Then ResultsExist = True


                If (DrawMyResults(35) OrElse DrawMyResults(36)) Then ResultsExist = True

            End If 'ps check

            'conta al title block
            If ResultsExist Then DR_sec = True

        Else
            ' Example: MyWidth 1000 gives 1000 - 220 - 40 = 740 px for the model. If DR_sec is set
            ' below, this becomes 760.
            DW_Drawing = MyWidth - DW_Results - 40

            If DesignSections(nSection).Stages(j).FlowNetIsCalculated Then
                If DrawMyResults(12) Then ResultsExist = True 'GWT tr results
                If DrawMyResults(11) Then ResultsExist = True 'GWT tot results
                If DrawMyResults(16) Then ResultsExist = True
                If DrawMyResults(17) Then ResultsExist = True 'Factor of safety
                If DrawMyResults(15) Then ResultsExist = True
            End If 'ps check

            If DesignSections(nSection).IsCalculated Then
                Dim DRlocal As Boolean = False


                If DrawMyResults(25) Then DRlocal = True : ResultsExist = True

                If (Show_Ratio_Combined Or DRlocal Or Show_Ratio_Moment Or Show_Ratio_Shear) Then ResultsExist = True


                If (DrawMyResults(35) OrElse DrawMyResults(36)) Then ResultsExist = True

            End If 'ps check
        End If

        '''''''''''''''''''''
        If DesignSections(nSection).Stages(j).SoilCode_Use Or DesignSections(nSection).Stages(j).UseMultipleCodes Then

            ' On short views the medium font is replaced by one sized so the code table fits. The
            ' line count starts at 32, drops 5 for each of conventional and springs not used, and
            ' rises 5 for earthquake, plus 1. Example: both used, no EQ, gives 33 lines; 300 px
            ' free gives 300/33 = 9.09, truncated to 9 px. Heights below 7 px are raised to 7.
            If MyHeight - Zo < 370 Then 'It was 390
                i = 32

                If DesignSections(nSection).Stages(0).UseConventional = False Then i = i - 5
                If DesignSections(nSection).Stages(0).UseSprings = False Then i = i - 5
                If DesignSections(nSection).Stages(0).EQ_Use = True Then i = i + 5

                i = i + 1

                dx = (MyHeight - Zo - TBC_Stages.Height - STB.Height) / i
                dx = Int(dx)
                dx = Max(dx, 7)
                ' This font is created here and disposed at the end of the method, because it is
                ' not the shared medium font.
                Lm1 = New Font(ModMain.MyFontMedium.FontFamily, dx, FontStyle.Regular, GraphicsUnit.Pixel)

            End If

        End If

        ' When the panel is needed, the model width becomes MyWidth minus 240. With assumptions
        ' on, the tables start at LegendPt.Y + 140. LegendPt.Y is still at its initial value here
        ' and is only set two lines later.
        If DR_sec Then
            DW_Drawing = MyWidth - DW_Results - 20
            If Show_Assumptions Then
                nBottomPos = LegendPt.Y + 140
            Else
                nBottomPos = Zo
            End If
        End If

        ' Legends and side tables start 20 px to the right of the model area.
        ResPointd.X = DW_Drawing + 20
        LegendPt.X = ResPointd.X
        LegendPt.Y = Zo - 20

        If DesignSections(nSection).Stages(j).SoilCode_Use Or DesignSections(nSection).Stages(j).UseMultipleCodes Then

            'ridur LW per permettere grafico TR IN CASO MANCANO BRACING
            If MyHeight < 400 + DYEL + 20 And ResultsExist Then

                DW_Drawing = DW_Drawing - 80
                UseHrzFlowDir = True
                ResPointd.X = DW_Drawing + 80
                LegendPt.X = DW_Drawing + 20
                LegendPt.Y = Zo
                nBottomPos = Zo - 20
            End If

        End If 'ps code check

        'CALCULATES THE PRINTING POSITIONS AND SETS THE DRAWING SCALES ARRAY BASED ON THIS MEASUREMENTS
        'GlobalXY, dx, dy
        SetDrawingScales(DesignSections(nSection).GlobalXY, DW_Drawing, MyHeight, Xo, Zo)
        'drawing engine has set a standard drawing scale
        If OptionSetActualScale Then SetDrawingScaleActual(g, DesignSections(nSection).GlobalXY, GeneralInfo, ActualUserScale)


        'NOW GET THE DRAWINGSCALE NAMED SCLload & SCLlineload
        SCLLOAD = DetermineLoadDrawingScale(j, DesignSections(nSection), DesignSections(nSection).GlobalXY, False, True)
        ' The line-load scale is then enlarged 1.25× by the next statement. Both load scales are
        ' divided by 3 when result axes are shown, so load arrows do not cover the result graphs.
        SCLlineLoad = DetermineLoadDrawingScale(j, DesignSections(nSection), DesignSections(nSection).GlobalXY, True, False)

        'find the ratio with which the moment - forces graphs are scaled compared to the drawing scale
        SCLlineLoad *= 1.25              'Allows the graphs to be visible in a drawing view without overshadowing the soils
        'get a copy of Drawing scale object (for code efficiency only)
        With DesignSections(nSection)
            PS = .GlobalXY
            PH = .MyInfo
        End With

        If ResultAxesDisplayed(DesignSections(nSection), j, DrawMyResults) Then
            SCLLOAD = SCLLOAD / 3
            SCLlineLoad = SCLlineLoad / 3
        End If

        '''''''''''''''''''''BORING GROUP'''''''''''''''''''''''''''
        'Here we have set group and boring index 
        'Borings should be drawn according to those indexes,(not based on distance)
        'Boring distance array should be used in color interpolation for creating silhoutte

        ResultsShown = ResultsAreShown(DesignSections(nSection), j, DrawMyResults)
        'Check if the Base model should be transparentized 
        'put the boring "silhouette" behind everything 
        'brighter colors for items in the foreground

        If DesignSections(nSection).IsCalculated And ShowTransparentModel Then
            ' The soil becomes transparent only when results are actually displayed. The fill
            ' level then comes from the user setting. PrevSCL is 25 lower and floored at 0: a
            ' level of 100 gives 75, a level of 10 gives 0.
            SoilTransparent = ResultsShown

            SoilDrawingScaleFactor = ShowTransparentLevel
            PrevSCL = Max(SoilDrawingScaleFactor - 25, 0)
        End If

        'Draw the layers and the water table
        '+++++++++++++++++++++++++++++++++++++++++++++++
        g.SmoothingMode = SmoothingMode.None

        ' Filled by the boring drawing routine and later passed to the result legend.
        Dim SlIsUsed As Boolean = False

        'BORING SHADES DISPLAY ***********************************
        Try
            ' In custom-line mode with side borings, this first boring pass is skipped. Otherwise
            ' borings are drawn here, behind the layers, and drawn again after the layers with the
            ' same arguments.
            If ShowBoringOnSide And DesignSections(nIndexParent).UseCustomLineMode Then
                'done later
            Else
                DrawMyBorings(g, MyWidth, MyHeight, Borings, PS, PH, Xo, Zo, j, DesignSections(nIndexParent), SoilTransparent, SoilDrawingScaleFactor, bFN1, Bff, ShowBoringOnSide, SlIsUsed)
            End If
        Catch ex As Exception
            ' Only this boring pass reports its exception to the user. The other drawing blocks
            ' discard theirs.
            MessageBox.Show(ex.ToString)
        End Try

        'BORING SHADES BEHIND (PLOT)


        'GOOD BUT CONSIDER WATER ALTERNATE CASE????
        'DRAW ACTUAL LAYERS AND ALL STAGES SURFACES
        '-----------------------------------------


        If DesignSections(nSection).UseCustomLineMode Then
            'done later
        Else
            'POINT TO THE RIGHT WALL IF RightWall only.
            '''''''''''''''''''''''''
            Try
                ' Wall type 7 is drawn as a retaining wall. That overload of DrawLayers also
                ' receives the RT_Wal geometry, so the layers can follow the wall shape.
                If DesignSections(nSection).MyWall(0).WallType <> 7 Then
                    DrawLayers(g, MyWidth, MyHeight, DesignSections(nIndexParent).Stages(j), DesignSections(nIndexParent).MyWall(0), PS, PH, Xo, Zo, DesignSections(nIndexParent).BoringIndex, SoilTransparent, SoilDrawingScaleFactor, DesignSections(nIndexParent).UseRightWall, DesignSections(nIndexParent).ProjectInfo.Bottom)
                Else
                    DrawLayers(g, MyWidth, MyHeight, DesignSections(nIndexParent).Stages(j), DesignSections(nIndexParent).MyWall(0), PS, PH, Xo, Zo, DesignSections(nIndexParent).BoringIndex, DesignSections(nSection).RT_Wal(0), SoilTransparent, SoilDrawingScaleFactor, DesignSections(nIndexParent).UseRightWall, DesignSections(nIndexParent).ProjectInfo.Bottom)


                End If
            Catch ex As Exception
            End Try

            Try
                ' The right wall uses its own StagesR data and always passes False for the
                ' right-wall flag, so it does not draw the shared side again.
                If DesignSections(nIndexParent).UseRightWall Then
                    If DesignSections(nIndexParent).MyWall(1).WallType <> 7 Then

                        DrawLayers(g, MyWidth, MyHeight, DesignSections(nIndexParent).StagesR(j), DesignSections(nIndexParent).MyWall(1), PS, PH, Xo, Zo, DesignSections(nIndexParent).BoringIndex, SoilTransparent, SoilDrawingScaleFactor, False, DesignSections(nIndexParent).ProjectInfo.Bottom)
                    Else
                        DrawLayers(g, MyWidth, MyHeight, DesignSections(nIndexParent).StagesR(j), DesignSections(nIndexParent).MyWall(1), PS, PH, Xo, Zo, DesignSections(nIndexParent).BoringIndex, DesignSections(nIndexParent).RT_Wal(1), SoilTransparent, SoilDrawingScaleFactor, False, DesignSections(nIndexParent).ProjectInfo.Bottom)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        'draw the surface of the section.
        '-------------------------------

        'WHATEVER we just drew has to be axactly matched below
        'TOPO OLD!
        Try
            ' Custom-line sections get their layers here, after the standard layer pass was
            ' skipped above. Pore-pressure lines are drawn in both modes.
            If DesignSections(nIndexParent).UseCustomLineMode Then
                DrawCustomSoilLayers(g, PS, j, DesignSections(nIndexParent), Xo, Zo, SoilTransparent, SoilDrawingScaleFactor)
                DrawCustomLayerLines(g, DesignSections(nIndexParent), PS, Xo, Zo, MyFontSmall)
            End If
            DrawPorePressureLines(g, DesignSections(nIndexParent), PS, Xo, Zo, Bff, j)
        Catch ex As Exception

        End Try


        Try
            'MOVED ABOVE
            If ShowBoringOnSide And DesignSections(nIndexParent).UseCustomLineMode Then

            Else
                'DRAW ACTUAL BORING HERE
                DrawMyBorings(g, MyWidth, MyHeight, Borings, PS, PH, Xo, Zo, j, DesignSections(nIndexParent), SoilTransparent, SoilDrawingScaleFactor, bFN1, Bff, ShowBoringOnSide, SlIsUsed)
            End If
            'CUSTOM SOIL LAYERS **************************************************************************

            'Draws Actual BORING when wall on side is true. (intereference with active soil layers)

        Catch ex As Exception

        End Try

        Try
            ' Drawn after the layers so its effect shows on top of the soil fill.
            Call Draw_LiningEffectOnModel(g, j, DesignSections(nIndexParent), PS, Xo, Zo, SoilTransparent, SoilDrawingScaleFactor)
        Catch
        End Try

        '''''''''''''''''''' ** ORIGINAL SOIL LAYERING CODE ** '''''''''''''''''

        'now draw the surface of the section.


        Try
            ' Stage surfaces are drawn over the layers for the left side first, then for the right
            ' wall's StagesR when it is used.
            DrawStageSurface(g, Xo, Zo, DesignSections(nIndexParent).Stages(j), PH, PS, DesignSections(nIndexParent), Bff)
        Catch ex As Exception

        End Try

        Try
            If DesignSections(nIndexParent).UseRightWall Then
                DrawStageSurface(g, Xo, Zo, DesignSections(nIndexParent).StagesR(j), PH, PS, DesignSections(nIndexParent), Bff)
            End If
        Catch ex As Exception

        End Try


        ' Sections that have not been calculated jump past every flow-net result shade, straight
        ' to the water table drawing.
        If DesignSections(nSection).IsCalculated = False Then
            GoTo Output

        ElseIf DesignSections(nSection).Stages(j).FlowNetIsCalculated And DrawMyResults(11) Then 'GWT tot 

            Try
                ' Each legend drawn at LegendPt moves the anchor by DYres along X, or by DYEL
                ' along Y in the compact layout. nIndexRes counts legends, so a later step can
                ' tell whether any were placed.
                DrawGWTshadesU(g, DesignSections(nSection).MyWall(0), DesignSections(nSection).Stages(j).Pwp, PS, PH, Xo, Zo, DesignSections(nSection), LegendPt.X, LegendPt.Y)

                If Not UseHrzFlowDir Then
                    LegendPt.X += DYres
                Else
                    LegendPt.Y += DYEL
                End If

                nIndexRes += 1


            Catch ex As Exception
            End Try


        End If 'if flownet are calculated


        ' Flag 12 is tested on its own, so transient shades can be drawn together with the total
        ' shades above. Each one takes the next legend slot.
        If DesignSections(nSection).Stages(j).FlowNetIsCalculated And DrawMyResults(12) Then 'GWT tr 
            Try

                DrawGWTshades(g, DesignSections(nSection).MyWall(0), DesignSections(nSection).Stages(j).Pwp, PS, PH, Xo, Zo, DesignSections(nSection), LegendPt.X, LegendPt.Y, j)

                If Not UseHrzFlowDir Then
                    LegendPt.X += DYres
                Else
                    LegendPt.Y += DYEL
                End If
                nIndexRes += 1


            Catch ex As Exception
            End Try

        End If 'if flownet are calculated

        ' The three factor-of-safety shades below follow the same pattern. Each is drawn when its
        ' result flag is set and then advances the legend anchor.
        If DesignSections(nSection).Stages(j).FlowNetIsCalculated Then 'Factor of safety

            If DrawMyResults(15) Then 'FS Svt results

                DrawGWTshades_SVT(g, DesignSections(nSection).MyWall(0), DesignSections(nSection).Stages(j).Pwp, PS, PH, Xo, Zo, j, DesignSections(nSection).Stages(j), DesignSections(nSection), LegendPt.X, LegendPt.Y)
                If Not UseHrzFlowDir Then
                    LegendPt.X += DYres
                Else
                    LegendPt.Y += DYEL
                End If
                nIndexRes += 1
            End If

        End If


        If DesignSections(nSection).Stages(j).FlowNetIsCalculated Then
            If DrawMyResults(16) Then 'FS Sve results

                DrawGWTshades_SVE(g, DesignSections(nSection).MyWall(0), DesignSections(nSection).Stages(j).Pwp, PS, PH, Xo, Zo, j, DesignSections(nSection).Stages(j), DesignSections(nSection), LegendPt.X, LegendPt.Y)

                If Not UseHrzFlowDir Then
                    LegendPt.X += DYres
                Else
                    LegendPt.Y += DYEL
                End If
                nIndexRes += 1
            End If
        End If

        If DesignSections(nSection).Stages(j).FlowNetIsCalculated Then
            If DrawMyResults(17) Then 'FS  results

                DrawGWTshades_FS(g, DesignSections(nSection).MyWall(0), DesignSections(nSection).Stages(j).Pwp, PS, PH, Xo, Zo, j, DesignSections(nSection).Stages(j), DesignSections(nSection), LegendPt.X, LegendPt.Y)

                If Not UseHrzFlowDir Then
                    LegendPt.X += DYres
                Else
                    LegendPt.Y += DYEL
                End If
                nIndexRes += 1
            End If
        End If


        ' The groundwater grid places no legend, so it does not move LegendPt.
        If DesignSections(nSection).Stages(j).FlowNetIsCalculated And DrawMyResults(14) Then
            Try
                DrawGroundWaterGrid(g, DesignSections(nSection).Stages(j).Pwp, PS, PH, Xo, Zo)
            Catch ex As Exception
            End Try
        End If
Output:


        ' With a single wall, the water table spans the full project width, taken from the current
        ' section nSectionCur. With two walls, each side gets its own table, and the right one
        ' runs from the right stage's first surface point to the project's right edge.
        Try
            If DesignSections(nIndexParent).UseRightWall = False Then
                DrawGroundWaterTable(g, DesignSections(nIndexParent).Water(0), DesignSections(nIndexParent).Stages(j), j, Xo, Zo, PS, PH, DesignSections(nIndexParent).MyWall(0), True, DesignSections(nSectionCur).ProjectInfo.Left, DesignSections(nSectionCur).ProjectInfo.Right, SoilTransparent, SoilDrawingScaleFactor, Bff)
            Else
                If DesignSections(nIndexParent).MyWall.GetUpperBound(0) > 0 Then
                    If DesignSections(nIndexParent).StagesR(j).UseDifferentCenterWaterEL = False Then
                        DrawGroundWaterTable(g, DesignSections(nIndexParent).Water(0), DesignSections(nIndexParent).Stages(j), j, Xo, Zo, PS, PH, DesignSections(nIndexParent).MyWall(0), True, DesignSections(nIndexParent).Stages(j).SurfaceL(0).X, DesignSections(nIndexParent).MyWall(1).X, SoilTransparent, SoilDrawingScaleFactor, Bff)
                        DrawGroundWaterTable(g, DesignSections(nIndexParent).Water(1), DesignSections(nIndexParent).StagesR(j), j, Xo, Zo, PS, PH, DesignSections(nIndexParent).MyWall(1), True, DesignSections(nIndexParent).StagesR(j).SurfaceL(0).X, DesignSections(nIndexParent).ProjectInfo.Right, SoilTransparent, SoilDrawingScaleFactor, Bff)
                    Else
                        ' When the centre water level differs, the gap between the right stage's
                        ' first surface point and the right wall is split. The left table ends at
                        ' 40% of it and the right one starts at 60%. Example: a surface at X 10
                        ' and a wall at X 20 give an end at 14 and a start at 16.
                        Dim dx60 As Double = 0.6 * (DesignSections(nIndexParent).MyWall(1).X - DesignSections(nIndexParent).StagesR(j).SurfaceL(0).X) + DesignSections(nIndexParent).StagesR(j).SurfaceL(0).X
                        Dim dx40 As Double = 0.4 * (DesignSections(nIndexParent).MyWall(1).X - DesignSections(nIndexParent).StagesR(j).SurfaceL(0).X) + DesignSections(nIndexParent).StagesR(j).SurfaceL(0).X
                        DrawGroundWaterTable(g, DesignSections(nIndexParent).Water(0), DesignSections(nIndexParent).Stages(j), j, Xo, Zo, PS, PH, DesignSections(nIndexParent).MyWall(0), True, DesignSections(nIndexParent).Stages(j).SurfaceL(0).X, dx40, SoilTransparent, SoilDrawingScaleFactor, Bff)
                        DrawGroundWaterTable(g, DesignSections(nIndexParent).Water(1), DesignSections(nIndexParent).StagesR(j), j, Xo, Zo, PS, PH, DesignSections(nIndexParent).MyWall(1), True, dx60, DesignSections(nIndexParent).ProjectInfo.Right, SoilTransparent, SoilDrawingScaleFactor, Bff)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try


        ' Walls and everything drawn after them are anti-aliased.
        g.SmoothingMode = SmoothingMode.AntiAlias

        '''''''''''''''''''''''''''''''''''''''''wall
        Select Case DesignSections(nIndexParent).MyWall(0).WallType
            ' Types below 7 go to the general wall routine, and type 7 to the retaining-wall
            ' routine. Any type above 7 draws no wall here.
            Case Is < 7
                DrawMyWall(g, DesignSections(nIndexParent).MyWall(0), PS, Xo, Zo, SoilTransparent, SoilDrawingScaleFactor, Bff, j, nSection)
            Case 7
                'draw retaining wall
                Draw_RetainingWall(g, PS, Xo, Zo, DesignSections(nIndexParent).RT_Wal(0), Show_Reinforcement, GeneralInfo.UnitSystem, GeneralInfo, DesignSections(nIndexParent).MyWall(0).IsActive(j), Show_Dimensions)
        End Select
        ' The right wall is drawn only when exactly two walls exist and the right wall is enabled.
        If DesignSections(nIndexParent).MyWall.GetUpperBound(0) = 1 And DesignSections(nIndexParent).UseRightWall Then
            Select Case DesignSections(nIndexParent).MyWall(1).WallType
                Case Is < 7
                    DrawMyWall(g, DesignSections(nIndexParent).MyWall(1), PS, Xo, Zo, SoilTransparent, SoilDrawingScaleFactor, Bff, j, nSection)
                Case 7
                    'draw retaining wall
                    Draw_RetainingWall(g, PS, Xo, Zo, DesignSections(nIndexParent).RT_Wal(1), Show_Reinforcement, GeneralInfo.UnitSystem, GeneralInfo, DesignSections(nIndexParent).MyWall(1).IsActive(j), Show_Dimensions)
            End Select
        End If
        'Draw Wall Elements
        Try
            ' All wall elements share one Try, so an exception stops the remaining elements for
            ' this repaint.
            For jskip = 0 To DesignSections(nIndexParent).WallElements.GetUpperBound(0)
                DesignSections(nIndexParent).WallElements(jskip).Draw(g, j, WallSections, PS, Xo, Zo, SoilTransparent, SoilDrawingScaleFactor, Bff, DesignSections(nIndexParent))
            Next
        Catch ex As Exception

        End Try

        ' Whether springs are used is read from stage 0, not from stage j. Z-cuts are drawn for
        ' each wall in use.
        If DesignSections(nIndexParent).Stages(0).UseSprings Then
            Draw_Zcut(g, DesignSections(nIndexParent).MyWall(0), DesignSections(nIndexParent).Stages(j), PS, Xo, Zo, SoilTransparent, SoilDrawingScaleFactor, Bff, Show_Assumptions)
            If DesignSections(nIndexParent).UseRightWall Then
                Draw_Zcut(g, DesignSections(nIndexParent).MyWall(1), DesignSections(nIndexParent).StagesR(j), PS, Xo, Zo, SoilTransparent, SoilDrawingScaleFactor, Bff, Show_Assumptions)
            End If
        End If
        'Draw MSE walls MAY-18-2009
        DrawMSEWalls(DesignSections(nIndexParent), j, g, Xo, Zo, PS, PH, SoilTransparent, SoilDrawingScaleFactor, DR_sec, bFN1)

        DrawCustomSlopeSurfaces(g, DesignSections(nIndexParent), j, PS, PH, Xo, Zo)
        Try
            Draw_Footings(g, Footings, j, PS, Xo, Zo, PH, DesignSections(nIndexParent))
        Catch ex As Exception
        End Try


        Try
            ' Buildings are limited by half the left wall's length around its Y position.
            dx = DesignSections(nIndexParent).MyWall(0).L / 2.0
            Draw_Buildings2D(j, g, Buildings, PS, Xo, Zo, PH, DesignSections(nIndexParent).MyWall(0).Y, Show_AllBuildings, dx)
        Catch ex As Exception

        End Try
        '+++++++++++++++++++++++++++++++++++++++++++++++++++
        'Draw the supports...
        '+++++++++++++++++++++++++++++++++++++++++++++++++++
        'look to see if this stage has springs or bracings
        'reset current stage 

        Try
            ' Surcharges and line loads receive PrevSCL instead of the soil level, so in
            ' transparent mode they are drawn a little differently from the soil.
            DrawSurcharges(g, DesignSections(nIndexParent).Surcharges, DesignSections(nIndexParent).Stages, DesignSections(nIndexParent).StagesR, j, Xo, Zo, PS, PH, SCLLOAD, DesignSections(nIndexParent), SoilTransparent, PrevSCL, bFN1)
        Catch
        End Try

        Try
            DrawLineLoads(g, DesignSections(nIndexParent).LineLoads, j, Xo, Zo, PS, PH, SCLlineLoad, SoilTransparent, PrevSCL, bFN1)
        Catch ex As Exception

        End Try

        Try
            ' Prescribed loads receive only the X and Y scale factors, not the whole scale object.
            For nIndex = 0 To DesignSections(nIndexParent).PrescribedLoads.GetUpperBound(0)
                Draw_PrescribedLoad(g, DesignSections(nIndexParent).PrescribedLoads(nIndex), j, PS.ScaleX, PS.ScaleY, Xo, Zo, PH, SCLlineLoad, bFN1)
            Next
        Catch ex As Exception
        End Try
        Try
            ' DrawAll is called on the first moment load and given the whole array. With an empty
            ' array, the Try absorbs the error.
            DesignSections(nIndexParent).MomentLoads(0).DrawAll(g, DesignSections(nIndexParent).MomentLoads, j, PS, Xo, Zo, PH, SCLLOAD, bFN1)
        Catch ex As Exception
        End Try

        Try
            ' Area surcharges come from a shared module list rather than from the section, and
            ' each is drawn relative to the left wall's Y.
            For i = 0 To MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0)
                MOD_Surcharges.UniformSurcharge_Draw(j, g, MOD_Surcharges.UniformAreaSurcharges(i), DesignSections(nIndexParent).MyWall(0).Y, Xo, Zo, PS, PH, SCLLOAD, bFN1)
            Next
        Catch ex As Exception

        End Try

        Try
            Dim Ysurch As Double


            ' Point loads are kept to a band around the wall. Its half width is half of the larger
            ' of 20× wall thickness W and the wall top's height above the lower of two surface
            ' points. Example: W 0.5, Top 10 and a lowest surface Y of 2 give max(10, 8) × 0.5 =
            ' 5, so the band is Y - 5 to Y + 5.
            Ysurch = 0.5 * Max(20 * (DesignSections(nIndexParent).MyWall(0).W), DesignSections(nIndexParent).MyWall(0).Top - Min(DesignSections(nSection).Stages(j).SurfaceR(0).Y, DesignSections(nIndexParent).Stages(j).SurfaceR(DesignSections(nIndexParent).Stages(j).SurfaceR.GetUpperBound(0)).Y))
            'BUG FOR OVERLAPPING FREEWATER
            Pointloads_Draw(g, MOD_Surcharges.PointLoads, j, Xo, Zo, PS, PH, SCLlineLoad, DesignSections(nIndexParent).MyWall(0).Y - Ysurch, DesignSections(nIndexParent).MyWall(0).Y + Ysurch, bFN1)


        Catch ex As Exception

        End Try

        Try



            ' Vehicles are limited to a band of half the wall length on each side of the wall's Y.
            Dim Ls As Double = 0.5 * DesignSections(nIndexParent).MyWall(0).L
            Vehicles_DrawSection(g, j, MOD_Surcharges.Vehicles, PS, Xo, Zo, -1, -1, PH, DesignSections(nIndexParent).MyWall(0).Y - Ls, DesignSections(nIndexParent).MyWall(0).Y + Ls)


        Catch ex As Exception

        End Try

        Dim UseStage As Integer = 0
        ' By default, supports, nails and the other result-carrying items come from the parent
        ' section. They switch to nSection once that section and its stage j are calculated.
        Dim Iset As Integer = nIndexParent
        Try
            If DesignSections(nSection).IsCalculated And DesignSections(nSection).Stages(j).IsCalculated Then
                Iset = nSection
            End If
        Catch ex As Exception

        End Try

        Try
            'draw the supports
            ResultsExist = False
            ' Both flags are reset here and now mean "draw supports with results". Later calls
            ' (nails, reinforcements, wale beams and the ratio legend) read these new values.
            DR_sec = False

            ' If result flag 25 is off, supports are drawn without results: DR_sec stays False and
            ' UseStage stays 0.
            If DrawMyResults(25) = False Then GoTo SkipSoil
            ' MOD 9-20-12
            If DesignSections(nSection).IsCalculated And DesignSections(nSection).Stages(j).IsCalculated Then

                Iset = nSection

                ResultsExist = True : DR_sec = True

                ' UseStage chooses the result set for supports and the items after them: 0 for the
                ' current stage, 1 for envelopes, 2 for global envelopes. Global envelopes win
                ' when both options are on.
                If Show_Envelopes Then UseStage = 1
                If Show_GlobalEnvelopes Then UseStage = 2
            End If
SkipSoil:
            DrawSupports(g, DesignSections(Iset).Supports, PS, PH, Xo, Zo, SCLLOAD, j, SoilTransparent, SoilDrawingScaleFactor, DR_sec, UseStage, bFN1, DesignSections(nSection))

            '''''''''''''''''''''''''
        Catch
        End Try
        '===============================================================

        If Show_Ratio_Combined Or Show_Ratio_Moment Or Show_Ratio_Shear Then
            If DesignSections(nSection).IsCalculated And DesignSections(nSection).Stages(j).IsCalculated Then
                Iset = nSection
                ' The soil nail facings get EpExcavation, which is set only when ratios are shown
                ' and the stage's slope stability is calculated.
                If DesignSections(nSection).Stages(j).SlopeStabIsCalculated Then EpExcavation = True
            End If
        End If

        Call DrawSoilNailFacings(DesignSections(Iset), j, g, Xo, Zo, PS, PH, SoilTransparent, SoilDrawingScaleFactor, EpExcavation, UseStage, bFN1)

        Call DrawSoilNails(DesignSections(Iset), j, g, Xo, Zo, PS, PH, SoilTransparent, SoilDrawingScaleFactor, ResultsExist, UseStage, bFN1)
        Call DrawSoilReinforcements(DesignSections(Iset), j, g, Xo, Zo, PS, PH, SoilTransparent, SoilDrawingScaleFactor, ResultsExist, UseStage, bFN1)


        'draw external walebeams (2-2-17)
        Draw_WaleBeams(g, DesignSections(Iset), PS, Xo, Zo, j, ResultsExist, Show_Envelopes, Show_GlobalEnvelopes)

        Try


            If Show_SoilSpringParameters And IsCalculated Then Draw_SpringProp(g, j, DesignSections(Iset).MyWall(0), PS, SCLlineLoad, Xo, Zo)
        Catch
        End Try

        'draw the slope(s)
        If Show_Assumptions And DesignSections(nSection).Stages(j).AnalyzeSlopeStability Then
            'Temporary, fix for when slope stability is uncalculated
            DR_res = DeepCommandManager.IsActive("PushAddSlopeRect")

            ' While the slope-rectangle command is active, the slope grid and regions are skipped,
            ' and drawing continues with the results.
            If DR_res Then GoTo Nexti

            ResultsExist = True
            'We always want to see base grid, unless analysis has begun and is turned off
            If DesignSections(nSection).Stages(j).SlopeStabIsCalculated And DesignSections(nSection).IsCalculated Then
                ' The base grid is drawn with ResultsExist True unless slope results are
                ' calculated and result flag 18 or 19 is displayed.
                If DrawMyResults(19) Then ResultsExist = False
                If DrawMyResults(18) Then ResultsExist = False
            End If

            DrawSlopeGrid(g, DesignSections(nSection).SlopeSR(0), PS, PH, Xo, Zo, DesignSections(nIndexParent), 0, Show_SlopeCoordinates, Bff, ResultsExist, j)
            'If we are using the user defined surface, don't draw regions
            If DesignSections(nIndexParent).SlopeSR(0).UseUserSurface Then GoTo Nexti
            If DesignSections(nIndexParent).SlopeSR(0).UseBlockAnalysis Then
                DrawSlopeBlockRegion(g, DesignSections(nSection).SlopeSR(0), j, PS, PH, Xo, Zo, DesignSections(nSection), 0, Bff, Show_SlopeCoordinates)
                GoTo Nexti

            End If

            If DesignSections(Iset).SlopeSR(0).UseSingleRadius = False Then
                'Draw the circle...
                DrawSlopeCircleRegion(g, DesignSections(Iset).SlopeSR(0), j, PS, PH, Xo, Zo, DesignSections(Iset), 0, Bff, Show_SlopeCoordinates)
            End If
        End If 'if slope search was requested
Nexti:
        Try
            'place results near the wall
            Draw_MyResults(j, g, Xo, Zo, Width - Xo, Height - Zo, DesignSections(nSection), False, bFN1, Bff, Show_SlopeVALS, Show_SlopeSelectedSlice, DrawMyResults, Iset)


        Catch
        End Try

        If DesignSections(nSection).IsCalculated And DesignSections(nSection).Stages(j).IsCalculated Then
            Try
                ' DR_sec here is the value set in the supports step, so the ratio legend also
                ' appears when support results are drawn. For the label, the last flag that is set
                ' wins: shear over moment over combined, and plain "RAT" when no ratio flag is
                ' set.
                If (Show_Ratio_Combined Or DR_sec Or Show_Ratio_Moment Or Show_Ratio_Shear) Then
                    Msg = "RAT"
                    If Show_Ratio_Combined Then Msg = "RAT(Comb)"

                    If Show_Ratio_Moment Then Msg = "RAT(Mom.)"

                    If Show_Ratio_Shear Then Msg = "RAT(Shear)"
                    ' The legend is drawn at the current anchor and then takes a slot, like the
                    ' flow-net legends.
                    DrawShadeMeasureWithInterColorUpperLimit1(g, LegendPt.X, LegendPt.Y, 15, 130, DesignSections(nSection).STRmax, Msg, 8, Bff)

                    If Not UseHrzFlowDir Then
                        LegendPt.X += DYres
                    Else
                        LegendPt.Y += DYEL
                    End If
                    nIndexRes += 1
                End If
            Catch
            End Try

        End If

        If Show_Dimensions Then
            Try
                Draw_StageDimensions(g, j, bFN1, PS, DesignSections(nIndexParent).MyWall(0), DesignSections(nIndexParent).Stages(j), DesignSections(nIndexParent).Supports, Xo, Zo, PH, DesignSections(nIndexParent), bFN1)
            Catch
            End Try
        End If

        If Show_Assumptions Then
            Try
                If DesignSections(nIndexParent).MyWall(0).WallType <> 7 And DesignSections(nIndexParent).MyWall(0).IsActive(j) Then
                    ' With a right wall, the left note uses nSection's wall instead of the
                    ' parent's.
                    If DesignSections(nIndexParent).UseRightWall = False Then
                        Call DrawMyWallNote(g, DesignSections(nIndexParent).MyWall(0), PS, Xo, Zo, MyHeight, MyWidth, True, DesignSections(nSection), 0, j, Bff, 0, True)
                    Else
                        Call DrawMyWallNote(g, DesignSections(nSection).MyWall(0), PS, Xo, Zo, MyHeight, MyWidth, True, DesignSections(nSection), 0, j, Bff, 0, True)
                    End If

                End If
                If DesignSections(nSection).UseRightWall Then
                    If DesignSections(nSection).MyWall(1).WallType <> 7 And DesignSections(nSection).MyWall(1).IsActive(j) Then
                        Dim nE As Integer = 1
                        ' With borings on the side, the right wall note hides the boring elevation
                        ' (nE = 0) when the left stage's lower edge surface is below the right
                        ' stage's.
                        If ShowBoringOnSide Then
                            Dim dElL As Double
                            Dim DeLr As Double
                            dElL = Min(DesignSections(nSection).Stages(j).SurfaceL(DesignSections(nSection).Stages(j).SurfaceL.GetUpperBound(0)).Y, DesignSections(nSection).Stages(j).SurfaceR(0).Y)
                            DeLr = Min(DesignSections(nSection).StagesR(j).SurfaceL(DesignSections(nSection).StagesR(j).SurfaceL.GetUpperBound(0)).Y, DesignSections(nSection).StagesR(j).SurfaceR(0).Y)
                            If dElL < DeLr Then nE = 0   'Dont Show the Boring Elevation on Side.
                        End If
                        Call DrawMyWallNote(g, DesignSections(nSection).MyWall(1), PS, Xo, Zo, MyHeight, MyWidth, True, DesignSections(nSection), 1, j, Bff, nE, True)
                    End If
                End If
            Catch
            End Try


        End If 'assumptions informations

        If Show_KpKaValues AndAlso ResultsShown = False Then
            Try
                If DesignSections(nIndexParent).UseCustomLineMode Then
                    'DO NOTHING
                Else

                    ' Kp/Ka labels appear only when no results are shown, and only when the stage
                    ' is uncalculated or result flag 13 is off. Each side is labelled only while
                    ' its wall is active.
                    If DesignSections(nIndexParent).Stages(j).IsCalculated = 0 OrElse DrawMyResults(13) = 0 Then
                        If DesignSections(nIndexParent).Stages(j).WallIsActive Then DrawSoilKp(j, g, Borings(DesignSections(nIndexParent).BoringIndex), PS, Xo, Zo, DesignSections(nIndexParent).Stages(j), DesignSections(nSection).MyWall(0), Soils, DesignSections(nSection), DesignSections(nSection).Water(0), Bff, 0, DesignSections(nSection).Stages(j))

                        If DesignSections(nIndexParent).UseRightWall Then
                            If DesignSections(nIndexParent).StagesR(j).WallIsActive Then DrawSoilKp(j, g, Borings(DesignSections(nIndexParent).BoringIndex), PS, Xo, Zo, DesignSections(nIndexParent).StagesR(j), DesignSections(nIndexParent).MyWall(1), Soils, DesignSections(nSection), DesignSections(nIndexParent).Water(1), Bff, 1, DesignSections(nSection).Stages(j))
                        End If
                    End If
                End If
            Catch
            End Try
        End If

        Try
            Draw_SurfaceEL_nextToWalls(g, j, DesignSections(nIndexParent), PS, PH, Xo, Zo)
        Catch
        End Try


        '''''''''''''''''''''''''''''''
        If nIndexRes >= 0 Then
            ' In the default horizontal legend layout, tables drawn after any legend start 140 px
            ' below the legend row.
            If Not UseHrzFlowDir Then
                nBottomPos = LegendPt.Y + 140

            End If
        End If

        '**************************************************************************************************************
        'Draw Soil Codes Tables
        '**************************************************************************************************************
        Try
            If Show_Assumptions Then
                ' The general assumption table starts at the side-panel X and at nBottomPos.
                Call Draw_GeneralAssumptionTableOnSide(g, j, DesignSections(nSection), ResPointd.X, nBottomPos, DW_Results, DyMSGold, bFN1, Lm1, True, System.Drawing.Color.Yellow, nSection)


            End If
        Catch


        End Try
        Try
            If DesignSections(nSection).Stages(j).SoilCode_Use And DesignSections(nSection).Stages(j).UseMultipleCodes = False Then
                nBottomPos += 5
                ' Only one code table is drawn, because the single-code table requires
                ' UseMultipleCodes to be False. Each table moves nBottomPos down by (7 + 7) × 19 +
                ' 20 = 286 px plus the 5 px gap.
                Call Draw_SoilCodeTableOnSide(g, SoilCodes(DesignSections(nSection).Stages(j).SoilCode_Index), DesignSections(nSection).Stages(j).SoilCode_Case, ResPointd.X, nBottomPos, 100, DyMSGold, bFN1, Lm1, True, System.Drawing.Color.Yellow, DesignSections(nSectionCur))
                nBottomPos += (DyMSGold + 7) * 19 + 20

            End If

            If DesignSections(nSection).Stages(j).UseMultipleCodes Then
                Dim nNoOfCodes As Integer = 0
                ' Counts the selected codes.
                For i = 0 To DesignSections(nSection).Stages(j).Mult_Codes.GetUpperBound(0)
                    If DesignSections(nSection).Stages(j).Mult_Codes(i) Then nNoOfCodes += 1

                Next
                nBottomPos += 5

                Call Draw_UserSoilCodeTableOnSide(g, DesignSections(nSection).Stages(j).Mult_Codes, UserSoilCodes, ResPointd.X, nBottomPos, 150, DyMSGold, bFN1, Lm1, True, System.Drawing.Color.Yellow, DesignSections(nSectionCur))
                nBottomPos += (DyMSGold + 7) * 19 + 20
            End If

        Catch

        End Try

        Try
            If DesignSections(nIndexParent).UseCustomLineMode Then

                ' The soil property table appears only when the stage is uncalculated or the toe
                ' FS display is off.
                If Show_Soil_CF AndAlso (DesignSections(nIndexParent).Stages(j).IsCalculated = 0 OrElse Show_ToeFS = 0) Then
                    Dim Xt As Integer = Xo + 20
                    Dim Zop As Integer = Zo + 10
                    ' Table anchor: position 1 moves it to the far X edge of the project, 2 to the
                    ' far X and Y edges, 3 to the far Y edge only. Other values keep the default
                    ' near the origin.
                    Select Case DesignSections(nIndexParent).CustomSoilLineTablePosition
                        Case 1
                            Xt = Xo + (PH.Right - PH.Left) * PS.ScaleX - 10
                        Case 2
                            Xt = Xo + (PH.Right - PH.Left) * PS.ScaleX - 10
                            Zop = Zo + (PH.Top - PH.Bottom) * PS.ScaleY - 10
                        Case 3
                            Zop = Zo + (PH.Top - PH.Bottom) * PS.ScaleY - 10
                    End Select
                    DesignSections(nIndexParent).LayerLines(0).DrawSoilPropertyTable(g, DesignSections(nIndexParent), j, Xt, Zop, DesignSections(nIndexParent).ProjectInfo, PS, Bff, System.Drawing.Color.Yellow)
                End If
                DesignSections(nIndexParent).LayerLines(0).DrawSoilChanges(g, DesignSections(nIndexParent), j, Xo + 10, Zo, DesignSections(nIndexParent).ProjectInfo, PS, Bff, System.Drawing.Color.Yellow)
            End If
        Catch ex As Exception

        End Try

        Try
            If DesignSections(nSection).Stages(j).IsCalculated And Show_ToeFS Then
                ' Toe FS values are drawn near the top left: the left wall at Xo + 20 and the
                ' right wall 160 px further right.
                Draw_ToeFS(g, DesignSections(nSection).Stages(j), DesignSections(nSection).MyWall(0), j, 8, Xo + 20, Zo + 30, False, Bff)
                If DesignSections(nSection).UseRightWall Then Draw_ToeFS(g, DesignSections(nSection).StagesR(j), DesignSections(nSection).MyWall(1), j, 8, Xo + 180, Zo + 30, False, Bff)
            End If

        Catch ex As Exception

        End Try

        '******************************************************************************************************
        If ShowAxes Then
            Try
                DrawGraphAxes(g, Xo, Zo, PS, bFN1, bFN1)

            Catch

            End Try
        End If
        Try
            ' A linked section shows its parent's name, looked up by LinkIndex, after its own.
            If DesignSections(nSection).LinkToDesignSection = False Then
                DrawSectionName(g, DW_Drawing, MyHeight, Xo, Zo, DesignSections(nSection).Name, Lb1)
            Else
                Dim Sp As String = DesignSections(nSection).Name
                Sp &= " (PARENT: " & DesignSections(DesignSections(nSection).LinkIndex).Name & ")"
                DrawSectionName(g, DW_Drawing, MyHeight, Xo, Zo, Sp, Lb1)

            End If
        Catch ex As Exception

        End Try
        Try
            If ShowResultLegend AndAlso DesignSections(nSection).Stages(j).IsCalculated And DesignSections(nSection).IsCalculated Then
                ' The legend uses SlIsUsed from the boring drawing.
                DrawDesignSectionResultLegend(g, PS, Xo, Zo, ResPointd.X, DrawMyResults, DrawResultsSettings, True, bFN1, SlIsUsed)

            End If
        Catch ex As Exception

        End Try


        Try
            ' While an interactive command is active and points have been clicked, the shape in
            ' progress is previewed. Black is used for excavation, backfill, custom layers and
            ' slopes, blue for water lines and red for soil nail faces and MSE walls.
            If DeepCommandManager.IsActive("PushExcavate") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Black)
                TempLineDraw(g, PS, Xo, Zo, Pens.Black)
            End If

        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("PushBackfill") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Black)
                TempLineDraw(g, PS, Xo, Zo, Pens.Black)
            End If

        Catch ex As Exception

        End Try


        Try
            If DeepCommandManager.IsActive("PushDrawWater") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Blue)
                TempLineDraw(g, PS, Xo, Zo, Pens.Blue)
            End If

        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("PushDrawWaterPorePressureLine") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Blue)
                TempLineDraw(g, PS, Xo, Zo, Pens.Blue)
            End If

        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("PushDrawCustomLayer") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Black)
                TempLineDraw(g, PS, Xo, Zo, Pens.Black)
            End If

        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("PushDrawCustomSlope") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Black)
                TempLineDraw(g, PS, Xo, Zo, Pens.Black)
            End If

        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("PushAddSoilNailingFace") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Red)
                TempLineDraw(g, PS, Xo, Zo, Pens.Red)
            End If

        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("PushAddMSEWall") And ClickIs > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, j, Xo, Zo, PS, PH, DesignSections(nIndexParent), Color.Red)
                TempLineDraw(g, PS, Xo, Zo, Pens.Red)
            End If

        Catch ex As Exception

        End Try
        Try
            ' Temporary items get both load scales, so previews match the loads already drawn.
            DrawTemporaryItems(g, DesignSections(nIndexParent), j, PS, Xo, Zo, SCLLOAD, SCLlineLoad)
        Catch ex As Exception

        End Try

        'draw sections with selected paths
        If Not UserIsZooming Then
            Try
                DrawSelectedPaths(g, DesignSections(Iset), nSection, j, Color.Cyan)
            Catch ex As Exception

            End Try
        End If
        ' Disposes only the font created for the compact soil-code table. The shared medium font
        ' is left alone.
        If Lm1 IsNot ModMain.MyFontMedium Then Lm1.Dispose()
        ' The bitmap-update request is cleared on the current section nSectionCur, which need not
        ' be nSection.
        DesignSections(nSectionCur).UpdateBitmapsNow = False
        UserIsZooming = False

    End Sub

#End Region

End Class
