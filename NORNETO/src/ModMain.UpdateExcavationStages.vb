' Draws one excavation stage of a design section onto a Graphics surface: the layers, borings,
' water, walls, loads, supports and results, then the legends, assumption and code tables,
' dimensions and labels. The routine first sizes the plot area so that side tables have room, fits
' the section extents to it through MyG, and derives the arrow scales for loads. It then paints
' back to front, so that the soil and water fills come before walls, loads and supports, and the
' text comes last. Two cursors place the side items: Pt4 moves along the row of result legends and
' Zmax moves down the column of side tables. Most steps run inside their own Try block, so a
' failing element is left out and the rest of the picture is still drawn.
Imports System.Math
Partial Module ModMain

    ''' <summary>
    ''' MyN selects the stage in DS.Stages and DS.StagesR, and Xo and Zo are the pixel origin of the
    ''' model. MyWidth and MyHeight give the whole drawing area, and MyDrawMyResults holds the
    ''' result switches by index. Fonts made here for print output are disposed at the end.
    ''' Module-level switches such as Show_Assumptions, ShowBoringOnSide and Show_Envelopes are read
    ''' directly.
    ''' </summary>
    Public Sub UpdateExcavationStages(ByRef DS As MOD_DesignSections.DesignSection, ByRef g As System.Drawing.Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyS As Stage, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef MyG As MODgraphs.GraphSetting, ByRef MyN As Integer, ByVal Xo As Integer, ByVal Zo As Integer, ByVal ShowInfoOnSideB As Boolean, ByVal Show_AssumptionsInBottomB As Boolean, ByRef UseScreenFontsB As Boolean, ByRef MyDrawMyResults() As Boolean, ByRef DSindex As Integer)
    'Draws displays of the excavation stages for deep excavation scenario
        Dim ShowFillPatterns As Boolean
        Dim ShowTransparencyValue As Integer
        Dim ShowTransparencyLow As Integer
        Dim PosY As Integer
        Dim bdim As Integer
        Dim Val1 As Double = 20
        Dim Val2 As Double = 20
        If (DS.MyInfo.UnitSystem >= 2) Then Val1 = 0.5
        Dim tx As String
        ' Zmax is where the next side table starts vertically. It starts 40 pixels above the
        ' origin and is pushed down later by legends and by each table as it is drawn.
        Dim Zmax As Integer = Zo - 40
        Dim mydim As Integer = 7
        Dim Pt3, Pt4 As System.Drawing.Point
        Dim legcount As Integer = -1
        ' leg_xshift is the horizontal step between legend bars. It becomes negative when the
        ' legends are laid out from the right edge towards the left.
        Dim leg_xshift As Integer = 80
        Dim ShowResult1 As Boolean = False
        Dim ShowResult2 As Boolean
        Dim ResultsShown As Boolean = False
        Dim leg_yshift As Integer = 180
        Dim ShowRotatedText As Boolean = False
        Dim ShowResultTables As Boolean = False
        ' MyWidth2 and MyHeight2 are the area handed to SetDrawingScales. They shrink when a table
        ' or a note needs room, while MyWidth and MyHeight stay the full size for the later calls.
        Dim MyWidth2 As Integer = MyWidth
        Dim MyHeight2 As Integer = MyHeight
        ' TableWidth is the width in pixels of the side table column. It is taken off MyWidth2 and
        ' is also passed to the general assumption table.
        Dim TableWidth As Integer = 220
        Dim MyLayerFont As System.Drawing.Font
        Dim MyFont As System.Drawing.Font
        Dim MyTitleFont As System.Drawing.Font
        Dim ColorCol As System.Drawing.Color

        Pt3 = New System.Drawing.Point
        Pt4 = New System.Drawing.Point

        ' On screen the shared module fonts are reused. For any other target, smaller Calibri
        ' fonts are created here and disposed at the end of the routine.
        If (UseScreenFontsB = True) Then
            MyLayerFont = MyFontSmall
            MyFont = MyFontMedium
            MyTitleFont = MyFontLarge
        Else
            MyLayerFont = New System.Drawing.Font("Calibri", 6)
            MyFont = New System.Drawing.Font("Calibri", 8)
            MyTitleFont = New System.Drawing.Font("Calibri", 10)
        End If

        'Result tables width (Assigned outside or inside the design section plot)
        ShowResult1 = False

        'Determine if result tables can be shown (if water or soil results are assigned)
        If (Show_Assumptions = False) Then
            'Soil Input Properties
            If (DS.Stages(MyN).SoilCode_Use = True) Or (DS.Stages(MyN).UseMultipleCodes = True) Then ShowResult1 = True
            'Water Results
            If (DS.Stages(MyN).FlowNetIsCalculated = True) Then
                ' With a calculated flow net, result indices 11, 12, 15, 16 and 17 each draw a
                ' water shading with a legend, so any one of them needs table room.
                If (MyDrawMyResults(12) = True) Then ShowResultTables = True
                If (MyDrawMyResults(11) = True) Then ShowResultTables = True
                If (MyDrawMyResults(16) = True) Then ShowResultTables = True
                If (MyDrawMyResults(17) = True) Then ShowResultTables = True
                If (MyDrawMyResults(15) = True) Then ShowResultTables = True
            End If
            If (DS.IsCalculated = True) Then
                ShowResult2 = False
                ' Index 25 turns on support results. Those results, like the force ratio and the
                ' factor of safety indices 35 and 36, need table room as well.
                If (MyDrawMyResults(25) = True) Then
                    ShowResult2 = True
                    ShowResultTables = True
                End If
                If (Show_Ratio_Combined = True) Or (ShowResult2 = True) Or (Show_Ratio_Moment = True) Or (Show_Ratio_Shear = True) Then ShowResultTables = True
                'Factor of safety
                If (MyDrawMyResults(35) = True) Or (MyDrawMyResults(36) = True) Then ShowResultTables = True
            End If
            ' Outside assumption mode, room is reserved on the right only when a soil code is used
            ' or some result table is shown.
            If (ShowResultTables = True) Then ShowResult1 = True
        Else
            'Assumption note is to be drawn on the right side of the drawing area
            MyWidth2 = (MyWidth - TableWidth - 40)

            'Results
            If (DS.Stages(MyN).FlowNetIsCalculated = True) Then
                If (MyDrawMyResults(12) = True) Then ShowResultTables = True
                If (MyDrawMyResults(11) = True) Then ShowResultTables = True
                If (MyDrawMyResults(16) = True) Then ShowResultTables = True
                If (MyDrawMyResults(17) = True) Then ShowResultTables = True
                If (MyDrawMyResults(15) = True) Then ShowResultTables = True
            End If
            If (DS.IsCalculated = True) Then
                ShowResult2 = False
                If (MyDrawMyResults(25) = True) Then
                    ShowResult2 = True
                    ShowResultTables = True
                End If
                If (Show_Ratio_Combined = True) Or (ShowResult2 = True) Or (Show_Ratio_Moment = True) Or (Show_Ratio_Shear = True) Then ShowResultTables = True
                'Factor of safety
                If (MyDrawMyResults(35) = True) Or (MyDrawMyResults(36) = True) Then ShowResultTables = True
            End If

        End If

        ' Reserves TableWidth + 20 pixels for tables. For example, MyWidth 1000 leaves 760 for the
        ' model. Pt4.Y is still 0 at this point, so Zmax becomes 140.
        If (ShowResult1 = True) Then
            MyWidth2 = (MyWidth - TableWidth - 20)
            Zmax = Pt4.Y + 140
        End If


        'Show legend and results
        Pt3.X = MyWidth2 + 35
        Pt4.X = Pt3.X
        Pt4.Y = Zo - 20
        ' When info is not shown on the side, the model gets the full width back. Legends then
        ' start 80 pixels in from the right edge, below the origin, and step leftwards. For
        ' example, with Xo 50 and MyWidth 1000 they are placed at X 970, 890, 810.
        If (ShowInfoOnSideB = False) Then
            'New drawing location
            MyWidth2 = MyWidth
            Pt4.X = Xo + MyWidth - leg_xshift
            Pt4.Y = Zo + 20
            leg_xshift = -leg_xshift
            ShowRotatedText = False
        End If

        'Check the number of lines used to show table on the right side or below the incremental stage
        If (DS.Stages(MyN).SoilCode_Use = True) Or (DS.Stages(MyN).UseMultipleCodes = True) Then
            If (ShowInfoOnSideB = False) Then
                If (Show_AssumptionsInBottomB = False) Then
                Else
                    MyHeight2 = MyHeight2 - 50
                End If
            End If
        End If

        'Set scales
        With MyG
            ' The section extents from DS.MyInfo become the graph range, and SetDrawingScales fits
            ' this range into the reduced width and height.
            .Xmax = DS.MyInfo.Right
            .Xmin = DS.MyInfo.Left
            .Ymax = DS.MyInfo.Top
            .Ymin = DS.MyInfo.Bottom
            ' With bottom placement a further 20 pixels are removed. For example, MyHeight 600
            ' with a soil code becomes 530, and with Zo 50 the scaling height is 480.
            If (ShowInfoOnSideB = False) And (Show_AssumptionsInBottomB = True) Then
                MyHeight2 = MyHeight2 + -20
            End If
            Call SetDrawingScales(MyG, MyWidth2, MyHeight2 - Zo, 40, 50)
        End With

        'Determine the drawing scale
        Val1 = DetermineLoadDrawingScale(MyN, DS, MyG, False, True)
        Val2 = DetermineLoadDrawingScale(MyN, DS, MyG, True, False) * 1.25
        ' When result axes share the drawing, both load scales are cut to a third, so that 12
        ' becomes 4. This keeps load arrows from crowding the result plots.
        If (ResultAxesDisplayed(DS, MyN, DrawMyResults) = True) Then
            Val1 = Val1 / 3
            Val2 = Val2 / 3
        End If

        ResultsShown = ResultsAreShown(DS, MyN, MyDrawMyResults)

        ' Fill patterns and transparency are only turned on for a calculated section in
        ' transparent mode. Otherwise they keep their defaults of False and 0.
        If (DS.IsCalculated = True) And (ShowTransparentModel = True) Then
            ShowFillPatterns = ResultsShown
            ShowTransparencyValue = CInt(ShowTransparentLevel)
            ' The lighter transparency used for surcharges and line loads is 25 below the main
            ' level and never below 0. For example, a level of 100 gives 75 and a level of 20
            ' gives 0.
            ShowTransparencyLow = Max(ShowTransparencyValue - 25, 0)
        End If

        ' OptionFlag is shared by both DrawMyBorings calls and by the result legend call at the
        ' end.
        Dim OptionFlag As Boolean = False

        'Boring is drawn on the side
        Try
            ' In custom line mode with the boring on the side, the boring becomes a soil property
            ' table at Xo+40, Zo+30. Nothing is drawn when Show_Soil_CF is off. The table is also
            ' skipped when the toe safety factor, drawn at Xo+20, Zo+30, would occupy the same
            ' place.
            If (ShowBoringOnSide = True) And (DS.UseCustomLineMode = True) Then
                'The boring is drawn as a table
                'Do not draw table on the side if the slope and safety factors are drawn
                If (Show_Soil_CF = True) Then
                    If (DS.Stages(MyN).IsCalculated = True) And (Show_ToeFS = True) Then
                    Else
                        Call DS.LayerLines(0).DrawSoilPropertyTable(g, DS, MyN, Xo + 40, Zo + 30, DS.ProjectInfo, MyG, MyLayerFont, System.Drawing.Color.White)
                    End If
                End If
            Else
                'Draw the boring intersecting with the model
                Call DrawMyBorings(g, MyWidth, MyHeight, Borings, MyG, DS.MyInfo, Xo, Zo, MyN, DS, ShowFillPatterns, ShowTransparencyValue, MyFont, MyLayerFont, ShowBoringOnSide, OptionFlag)
            End If
        Catch ex As Exception
        End Try

        If (DS.UseCustomLineMode = True) Then
        Else
            'Draw the layers
            Try
                ' WallType 7 is a retaining wall. That case uses the overload that also takes the
                ' matching RT_Wal entry.
                If (DS.MyWall(0).WallType <> 7) Then
                    Call DrawLayers(g, MyWidth, MyHeight, DS.Stages(MyN), DS.MyWall(0), MyG, DS.MyInfo, Xo, Zo, DS.BoringIndex, ShowFillPatterns, ShowTransparencyValue, DS.UseRightWall, DS.ProjectInfo.Bottom)
                Else
                    Call DrawLayers(g, MyWidth, MyHeight, DS.Stages(MyN), DS.MyWall(0), MyG, DS.MyInfo, Xo, Zo, DS.BoringIndex, DS.RT_Wal(0), ShowFillPatterns, ShowTransparencyValue, DS.UseRightWall, DS.ProjectInfo.Bottom)
                End If
            Catch ex5 As Exception

            End Try
            Try
                ' The right wall uses its own stage list StagesR and MyWall(1). It passes False as
                ' the right-wall flag, so the right side is not drawn twice.
                If (DS.UseRightWall = True) Then
                    If (DS.MyWall(1).WallType <> 7) Then
                        Call DrawLayers(g, MyWidth, MyHeight, DS.StagesR(MyN), DS.MyWall(1), MyG, DS.MyInfo, Xo, Zo, DS.BoringIndex, ShowFillPatterns, ShowTransparencyValue, False, DS.ProjectInfo.Bottom)
                    Else
                        Call DrawLayers(g, MyWidth, MyHeight, DS.StagesR(MyN), DS.MyWall(1), MyG, DS.MyInfo, Xo, Zo, DS.BoringIndex, DS.RT_Wal(1), ShowFillPatterns, ShowTransparencyValue, False, DS.ProjectInfo.Bottom)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        Try
            If (DS.UseCustomLineMode = True) Then
                ' Custom soil layers are drawn for DS.StageCur rather than MyN. Pore pressure
                ' lines are drawn in every mode.
                Call DrawCustomSoilLayers(g, MyG, DS.StageCur, DS, Xo, Zo, ShowFillPatterns, ShowTransparencyValue)
                Call DrawCustomLayerLines(g, DS, MyG, Xo, Zo, MyFontSmall)
            End If

            Call DrawPorePressureLines(g, DS, MyG, Xo, Zo, MyLayerFont, MyN)
        Catch ex As Exception

        End Try

        'Boring is drawn on the side
        Try
            If (ShowBoringOnSide = True) And (DS.UseCustomLineMode = True) Then
            Else
                'Draw the borings
                Call DrawMyBorings(g, MyWidth, MyHeight, Borings, MyG, DS.MyInfo, Xo, Zo, MyN, DS, ShowFillPatterns, ShowTransparencyValue, MyFont, MyLayerFont, ShowBoringOnSide, OptionFlag)
            End If
        Catch exIE As Exception
        End Try

        'Lining effect
        Try
            ' The lining effect depends on the per-stage flag in the first water record only.
            If (DS.Water(0).UseLining(MyN) = True) Then Draw_LiningEffectOnModel(g, MyN, DS, MyG, Xo, Zo, ShowFillPatterns, ShowTransparencyValue)
        Catch ex As Exception
        End Try

        Try
            'Draw the surface
            Call DrawStageSurface(g, Xo, Zo, DS.Stages(MyN), DS.MyInfo, MyG, DS, MyLayerFont)
        Catch ex4 As Exception

        End Try
        Try
            If (DS.UseRightWall = True) Then
                'Draw the surface
                Call DrawStageSurface(g, Xo, Zo, DS.StagesR(MyN), DS.MyInfo, MyG, DS, MyLayerFont)
            End If
        Catch ex3 As Exception

        End Try

        ' Water result shadings need both a calculated section and a calculated flow net for the
        ' stage. Each one draws its own legend at Pt4 and then moves Pt4 on by one step.
        If (DS.IsCalculated = False) Then
        Else

            'Left-Hand-Side Water results
            'Pore Pressure and Seepage Gradients
            If (DS.Stages(MyN).FlowNetIsCalculated = True) Then
                If (MyDrawMyResults(11) = True) Then
                    Try
                        Call MODwater.DrawGWTshadesU(g, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, DS.MyInfo, Xo, Zo, DS, Pt4.X, Pt4.Y)
                        ' ShowRotatedText is False throughout this routine, so legends always step
                        ' by leg_xshift horizontally. legcount records that at least one legend
                        ' was drawn.
                        If (ShowRotatedText = False) Then
                            Pt4.X = Pt4.X + leg_xshift
                        Else
                            Pt4.Y = Pt4.Y + leg_yshift
                        End If
                        legcount = legcount + 1
                    Catch ex3 As Exception
                    End Try
                End If
                If (MyDrawMyResults(12) = True) Then
                    Try
                        Call MODwater.DrawGWTshades(g, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, DS.MyInfo, Xo, Zo, DS, Pt4.X, Pt4.Y, MyN)
                        If (ShowRotatedText = False) Then
                            Pt4.X = Pt4.X + leg_xshift
                        Else
                            Pt4.Y = Pt4.Y + leg_yshift
                        End If
                        legcount = legcount + 1
                    Catch ex2 As Exception
                    End Try
                End If
                ' The groundwater grid draws no legend, so Pt4 and legcount stay unchanged.
                If (MyDrawMyResults(14) = True) Then
                    Try
                        Call MODwater.DrawGroundWaterGrid(g, DS.Stages(MyN).Pwp, MyG, DS.MyInfo, Xo, Zo)
                    Catch ex As Exception
                    End Try
                End If
            End If
            'Saturated vertical stress (SVT)
            If (DS.Stages(MyN).FlowNetIsCalculated = True) Then
                ' Unlike the shadings above, these three calls have no Try of their own. An
                ' exception from them ends the routine before the walls and loads are drawn.
                If (MyDrawMyResults(15) = True) Then
                    Call MODwater.DrawGWTshades_SVT(g, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, DS.MyInfo, Xo, Zo, MyN, DS.Stages(MyN), DS, Pt4.X, Pt4.Y)
                    If (ShowRotatedText = False) Then
                        Pt4.X = Pt4.X + leg_xshift
                    Else
                        Pt4.Y = Pt4.Y + leg_yshift
                    End If
                    legcount = legcount + 1
                End If
            End If
            'Saturated vertical effective stress (SVE)
            If (DS.Stages(MyN).FlowNetIsCalculated = True) Then
                If (MyDrawMyResults(16) = True) Then
                    Call MODwater.DrawGWTshades_SVE(g, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, DS.MyInfo, Xo, Zo, MyN, DS.Stages(MyN), DS, Pt4.X, Pt4.Y)
                    If (ShowRotatedText = False) Then
                        Pt4.X = Pt4.X + leg_xshift
                    Else
                        Pt4.Y = Pt4.Y + leg_yshift
                    End If
                    legcount = legcount + 1
                End If
            End If
            'Factor of safety with seepage
            If (DS.Stages(MyN).FlowNetIsCalculated = True) Then
                If (MyDrawMyResults(17) = True) Then
                    Call MODwater.DrawGWTshades_FS(g, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, DS.MyInfo, Xo, Zo, MyN, DS.Stages(MyN), DS, Pt4.X, Pt4.Y)
                    If (ShowRotatedText = False) Then
                        Pt4.X = Pt4.X + leg_xshift
                    Else
                        Pt4.Y = Pt4.Y + leg_yshift
                    End If
                    legcount = legcount + 1
                End If
            End If
        End If

        Try
            ' With one wall, the water table runs across the whole project from Left to Right.
            If (DS.UseRightWall = False) Then
                'Draw the ground water table intersection
                Call DrawGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, Xo, Zo, MyG, DS.MyInfo, DS.MyWall(0), True, DS.ProjectInfo.Left, DS.ProjectInfo.Right, ShowFillPatterns, ShowTransparencyValue, MyLayerFont)
            Else
                ' The two-wall case needs a second MyWall entry. When the center water level
                ' matches, the left water runs from the left stage surface to the right wall, and
                ' the right water runs from the right stage surface start to the project edge.
                If (DS.MyWall.GetUpperBound(0) > 0) Then
                    If (DS.StagesR(MyN).UseDifferentCenterWaterEL = False) Then
                        'Draw the ground water table intersection
                        Call DrawGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, Xo, Zo, MyG, DS.MyInfo, DS.MyWall(0), True, DS.Stages(MyN).SurfaceL(0).X, DS.MyWall(1).X, ShowFillPatterns, ShowTransparencyValue, MyLayerFont)
                        Call DrawGroundWaterTable(g, DS.Water(1), DS.StagesR(MyN), MyN, Xo, Zo, MyG, DS.MyInfo, DS.MyWall(1), True, DS.StagesR(MyN).SurfaceL(0).X, DS.ProjectInfo.Right, ShowFillPatterns, ShowTransparencyValue, MyLayerFont)
                    Else
                        '+++ LHS
                        Dim Xlim As Double
                        Dim Xlim2 As Double

                        'Add the groundwater on the LHS First
                        Xlim = 0.6 * (DS.MyWall(1).X - DS.StagesR(MyN).SurfaceL(0).X) + DS.StagesR(MyN).SurfaceL(0).X
                        Xlim2 = 0.4 * (DS.MyWall(1).X - DS.StagesR(MyN).SurfaceL(0).X) + DS.StagesR(MyN).SurfaceL(0).X
                        'Draw the ground water table intersection
                        Call DrawGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, Xo, Zo, MyG, DS.MyInfo, DS.MyWall(0), True, DS.Stages(MyN).SurfaceL(0).X, Xlim2, ShowFillPatterns, ShowTransparencyValue, MyLayerFont)
                        Call DrawGroundWaterTable(g, DS.Water(1), DS.StagesR(MyN), MyN, Xo, Zo, MyG, DS.MyInfo, DS.MyWall(1), True, Xlim, DS.ProjectInfo.Right, ShowFillPatterns, ShowTransparencyValue, MyLayerFont)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        'Draw Lefthand side wall
        Select Case (DS.MyWall(0).WallType)
            ' Wall types below 7 use the general wall drawing and type 7 uses the retaining wall
            ' drawing. Any type above 7 matches neither case and draws no wall.
            Case Is < 7
                'All walls but retaining walls
                Call DrawMyWall(g, DS.MyWall(0), MyG, Xo, Zo, ShowFillPatterns, ShowTransparencyValue, MyLayerFont, MyN, DSindex)
                'primary wall
            Case (7) 'Retaining walls
                Call Draw_RetainingWall(g, MyG, Xo, Zo, DS.RT_Wal(0), Show_Reinforcement, MyI.UnitSystem, GeneralInfo, DS.MyWall(0).IsActive(MyN), Show_Dimensions)

        End Select


        'Draw the righthand side wall
        If (DS.MyWall.GetUpperBound(0) = 1) And (DS.UseRightWall = True) Then
            Select Case (DS.MyWall(1).WallType)
                Case Is < 7
                    'All walls but retaining walls
                    Call DrawMyWall(g, DS.MyWall(1), MyG, Xo, Zo, ShowFillPatterns, ShowTransparencyValue, MyLayerFont, MyN, DSindex)
                    'secondary wall
                Case (7) 'Retaining walls
                    Call Draw_RetainingWall(g, MyG, Xo, Zo, DS.RT_Wal(1), Show_Reinforcement, MyI.UnitSystem, GeneralInfo, DS.MyWall(1).IsActive(MyN), Show_Dimensions)
            End Select
        End If

        'Draw Element walls
        Try
            For J As Integer = 0 To DS.WallElements.GetUpperBound(0)
                ' Element walls are drawn only in the stages where they are active.
                If (DS.WallElements(J).IsActive(MyN) = True) Then
                    Call DS.WallElements(J).Draw(g, MyN, WallSections, MyG, Xo, Zo, ShowFillPatterns, ShowTransparencyValue, MyLayerFont, DS)
                End If
            Next
        Catch ex As Exception
        End Try

        ' The spring setting of stage 0 decides for every stage whether the cut depth marks are
        ' drawn.
        If (DS.Stages(0).UseSprings = True) Then
            Call Draw_Zcut(g, DS.MyWall(0), DS.Stages(MyN), MyG, Xo, Zo, ShowFillPatterns, ShowTransparencyValue, MyLayerFont, Show_Assumptions)
            If (DS.UseRightWall = True) Then Call Draw_Zcut(g, DS.MyWall(1), DS.StagesR(MyN), MyG, Xo, Zo, ShowFillPatterns, ShowTransparencyValue, MyLayerFont, Show_Assumptions)
        End If

        Try
            'Draw footings
            Call Draw_Footings(g, Footings, MyN, MyG, Xo, Zo, DS.MyInfo, DS)
        Catch ex As Exception
        End Try

        Try
            'Draw Buildings
            Dim L1 As Double = DS.MyWall(0).L / 2
            ' Buildings are filtered by a half-length of the wall measured from the wall's Y.
            Call Draw_Buildings2D(MyN, g, Buildings, MyG, Xo, Zo, DS.MyInfo, DS.MyWall(0).Y, Show_AllBuildings, L1)
        Catch ex As Exception
        End Try

        Try
            'Draw all surcharges
            Call DrawSurcharges(g, DS.Surcharges, DS.Stages, DS.StagesR, MyN, Xo, Zo, MyG, DS.MyInfo, Val1, DS, ShowFillPatterns, ShowTransparencyLow, MyFont)
        Catch ex As Exception
        End Try

        Try
            'Line loads
            Call DrawLineLoads(g, DS.LineLoads, MyN, Xo, Zo, MyG, DS.MyInfo, Val2, ShowFillPatterns, ShowTransparencyLow, MyFont)
        Catch ex As Exception
        End Try

        Try
            For J As Integer = 0 To DS.PrescribedLoads.GetUpperBound(0)
                Call Draw_PrescribedLoad(g, DS.PrescribedLoads(J), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Zo, DS.MyInfo, Val2, MyFont)
            Next
        Catch ex As Exception
        End Try
        Try
            'Moment load
            Call DS.MomentLoads(0).DrawAll(g, DS.MomentLoads, MyN, MyG, Xo, Zo, DS.MyInfo, Val1, MyFont)
        Catch ex As Exception
        End Try

        Try
            'Uniform area surcharge
            For J As Integer = 0 To UniformAreaSurcharges.GetUpperBound(0)
                Call UniformSurcharge_Draw(MyN, g, UniformAreaSurcharges(J), DS.MyWall(0).Y, Xo, Zo, MyG, DS.MyInfo, Val1, MyFont)
            Next
        Catch ex As Exception

        End Try
        Try
            'determine the point load locations
            Dim DistV As Double = 0.5 * Max(20 * DS.MyWall(0).W, (DS.MyWall(0).Top - Min(DS.Stages(MyN).SurfaceR(0).Y, DS.Stages(MyN).SurfaceR(DS.Stages(MyN).SurfaceR.GetUpperBound(0)).Y)))
            'point load
            Call Pointloads_Draw(g, PointLoads, MyN, Xo, Zo, MyG, DS.MyInfo, Val2, DS.MyWall(0).Y - DistV, DS.MyWall(0).Y + DistV, MyFont)
        Catch ex As Exception

        End Try

        'vehicles
        Dim DistH As Double = DS.MyWall(0).L * 0.5
        Try
            ' Vehicles are shown within half the wall length of the wall's Y, on both sides.
            Call Vehicles_DrawSection(g, MyN, Vehicles, MyG, Xo, Zo, -1, -1, DS.MyInfo, DS.MyWall(0).Y - DistH, DS.MyWall(0).Y + DistH)
        Catch ex As Exception
        End Try

        'Draw the supports
        bdim = 0
        Try
            ' ShowResult1 and ShowResult2 are reused from here on to mean support results are
            ' drawn. That requires switch 25 and both a calculated section and a calculated stage.
            ShowResult1 = False
            ShowResult2 = False
            If (MyDrawMyResults(25) = False) Then
            Else
                If (DS.IsCalculated = True) And (DS.Stages(MyN).IsCalculated = True) Then
                    ShowResult1 = True
                    ShowResult2 = True
                    'see if envelope shows results
                    If (Show_Envelopes = True) Then bdim = 1
                    If (Show_GlobalEnvelopes = True) Then bdim = 2
                End If
            End If
            ' The same result flag and bdim are passed to the supports, soil nails, wale beams,
            ' reinforcements and facings, so all of these show results together.
            Call DrawSupports(g, DS.Supports, MyG, DS.MyInfo, Xo, Zo, Val1, MyN, ShowFillPatterns, ShowTransparencyValue, ShowResult1, bdim, MyFont, DS)
        Catch ex As Exception

        End Try

        Try
            'Draw soil nails
            Call DrawSoilNails(DS, MyN, g, Xo, Zo, MyG, DS.MyInfo, ShowFillPatterns, ShowTransparencyValue, ShowResult1, bdim, MyFont)
        Catch ex As Exception

        End Try
        ' Wale beams have no Try of their own, so a failure here ends the routine.
        Call Draw_WaleBeams(g, DS, MyG, Xo, Zo, MyN, ShowResult1, Show_Envelopes, Show_GlobalEnvelopes)
        Try
            'Draw soil reinforcements
            Call DrawSoilReinforcements(DS, MyN, g, Xo, Zo, MyG, DS.MyInfo, ShowFillPatterns, ShowTransparencyValue, ShowResult1, bdim, MyFont)
        Catch ex As Exception

        End Try

        Try
            'Draw soil nail facings
            Call DrawSoilNailFacings(DS, MyN, g, Xo, Zo, MyG, DS.MyInfo, ShowFillPatterns, ShowTransparencyValue, ShowResult1, bdim, MyFont)
        Catch ex As Exception

        End Try

        Try
            If (Show_SoilSpringParameters = True) And (DS.IsCalculated = True) Then Draw_SpringProp(g, MyN, DS.MyWall(0), MyG, Val2, Xo, Zo)
        Catch ex As Exception

        End Try

        If (Show_Assumptions = True) Then
            If (DS.Stages(MyN).AnalyzeSlopeStability = True) Then
                ' The slope search grid is only an assumption overlay. It is drawn for stages set
                ' to analyze slope stability.
                Call DrawSlopeGrid(g, DS.SlopeSR(0), DS.GlobalXY, DS.MyInfo, Xo, Zo, DS, 0, Show_SlopeCoordinates, MyLayerFont, False, MyN)
            End If
        End If

        Try
            'Show user report table
            Call Draw_MyResults(MyN, g, Xo, Zo, MyWidth, MyHeight, DS, False, MyFont, MyLayerFont, Show_SlopeVALS, False, MyDrawMyResults, DSindex)
        Catch ex As Exception

        End Try

        If (DS.IsCalculated = True And DS.Stages(MyN).IsCalculated = True) Then
            Try
                ' ShowResult2 here is the support result flag set above, so the ratio legend also
                ' appears with support results. Later assignments win, so Shear takes the title
                ' over Mom. and Mom. over Comb. DS.STRmax sets the upper end of the scale.
                If (Show_Ratio_Combined = True) Or (ShowResult2 = True) Or (Show_Ratio_Moment = True) Or (Show_Ratio_Shear = True) Then
                    'Maximum force ratio
                    tx = "RAT"
                    If (Show_Ratio_Combined = True) Then tx = "RAT(Comb)"
                    If (Show_Ratio_Moment = True) Then tx = "RAT(Mom.)"
                    If (Show_Ratio_Shear = True) Then tx = "RAT(Shear)"
                    Call DrawShadeMeasureWithInterColorUpperLimit1(g, Pt4.X, Pt4.Y, 15, 130, DS.STRmax, tx, 8, MyLayerFont)
                    If (ShowRotatedText = False) Then
                        Pt4.X = Pt4.X + leg_xshift
                    Else
                        Pt4.Y = Pt4.Y + leg_yshift
                    End If

                    legcount = legcount + 1
                End If
            Catch ex49 As Exception
            End Try
        End If

        ' Once any legend is drawn, side tables start 140 pixels below the legend row. In side
        ' mode that row is Zo-20, so the tables start at Zo+120.
        If (legcount >= 0) Then
            If (ShowRotatedText = False) Then
                Zmax = Pt4.Y + 140
            Else
            End If
        End If

        ' The table text color is yellow on screen and white otherwise.
        ColorCol = System.Drawing.Color.White
        If (UseScreenFontsB = True) Then ColorCol = System.Drawing.Color.Yellow

        If (Show_Assumptions = True) Then

            'Show design assumptions and codes
            Try
                ' Assumptions go in one of three places. Without side or bottom placement they go
                ' above and left of the model with the seismic note, with bottom placement they go
                ' below it, and otherwise they go in the side column at Zmax.
                If (ShowInfoOnSideB = False) Then
                    If (Show_AssumptionsInBottomB = False) Then
                        'Show water table and design water properties
                        Call Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 60, Zo - 60, Xo - 60, DS.Water(0), DS.ProjectInfo, DS, MyLayerFont)
                        'Show seismic information
                        Try
                            If (DS.Stages(MyN).EQ_Use = True) Then Call Draw_SeismicAccel(g, MyN, DS.Stages(MyN), DS.GlobalXY, Xo, Zo - 60, Xo + MyWidth, MyFont)
                        Catch ex2 As Exception
                        End Try
                    Else
                        ' PosY is 10 pixels below the bottom of the scaled model. For example, Zo
                        ' 50, a range of 40 and ScaleY 10 give 460.
                        PosY = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.ScaleY + 10)
                        Call Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 20, PosY, Xo - 20, DS.Water(0), DS.ProjectInfo, DS, MyLayerFont)
                    End If
                Else
                    Call Draw_GeneralAssumptionTableOnSide(g, MyN, DS, Pt3.X, Zmax, TableWidth, mydim, MyFont, MyFont, False, ColorCol, DSindex)
                End If
            Catch ex2 As Exception
            End Try

        End If

        ' This leaves a 10 pixel gap before the code tables in the side column.
        Zmax = Zmax + 10

        'draw Soil code table and other user defined codes
        Try
            ' A single soil code goes below the model, or into the side column. The multiple-code
            ' case is handled separately below.
            If (DS.Stages(MyN).SoilCode_Use = True) And (DS.Stages(MyN).UseMultipleCodes = False) Then
                If (ShowInfoOnSideB = False) Then
                    If (Show_AssumptionsInBottomB = False) Then
                        'Show water table and design water properties
                        PosY = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.ScaleY - 80)
                        Call Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, PosY, Xo + 40, False, MyLayerFont)
                    Else
                        PosY = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.ScaleY + 40)
                        Call Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, PosY, Xo - 60, False, MyLayerFont)
                    End If
                Else
                    'Show table on the side
                    Call Draw_SoilCodeTableOnSide(g, SoilCodes(DS.Stages(MyN).SoilCode_Index), DS.Stages(MyN).SoilCode_Case, Pt3.X, Zmax, 100, mydim, MyFont, MyFont, False, ColorCol, DS)
                    ' Each side table moves Zmax down by (mydim + 7) * 19 + 20, which is 286
                    ' pixels with mydim 7, so the next table starts below it.
                    Zmax = Zmax + (mydim + 7) * 19 + 20
                End If
            End If

            'Draw use defined codes
            If (DS.Stages(MyN).UseMultipleCodes = True) Then
                ' Placement here depends on the bottom flag alone. One line is counted per
                ' selected code, and each one lifts the table 15 pixels. For example, three codes
                ' with MyHeight 600 and Zo 50 put it at Y 505.
                If (Show_AssumptionsInBottomB = False) Then
                    Dim LineCount As Integer = 0
                    For K As Integer = 0 To DS.Stages(MyN).Mult_Codes.GetUpperBound(0)
                        If (DS.Stages(MyN).Mult_Codes(K) = True) Then LineCount = LineCount + 1
                    Next
                    Call Draw_UserDesignCodesG(g, DS.Stages(MyN), UserSoilCodes, 6, MyWidth - 600, MyHeight + Zo - 100 - 15 * LineCount, 300, MyFont, MyFont)
                Else
                    'Show usercode table on the side
                    Call Draw_UserSoilCodeTableOnSide(g, DS.Stages(MyN).Mult_Codes, UserSoilCodes, Pt3.X, Zmax, 100, mydim, MyFont, MyFont, False, ColorCol, DS)
                    Zmax = Zmax + (mydim + 7) * 19 + 20
                End If
            End If
        Catch ex2 As Exception
        End Try

        If (Show_Dimensions = True) Then
            Try
                'show stage dimensions
                Call Draw_StageDimensions(g, MyN, MyLayerFont, MyG, DS.MyWall(0), DS.Stages(MyN), DS.Supports, Xo, Zo, DS.MyInfo, DS, MyFont)
            Catch ex As Exception
            End Try
        End If

        'Show distributed pressures acting on the model
        If (Show_Assumptions = True) Then
            Try
                ' Pressure notes are drawn only for non-retaining walls that are active in this
                ' stage.
                If (DS.MyWall(0).WallType <> 7) And (DS.MyWall(0).IsActive(MyN) = True) Then

                    If (DS.UseRightWall = False) Then
                        Call DrawMyWallNote(g, DS.MyWall(0), MyG, Xo, Zo, MyHeight, MyWidth, True, DS, 0, MyN, MyLayerFont, 0, True)
                    Else
                        Call DrawMyWallNote(g, DS.MyWall(0), MyG, Xo, Zo, MyHeight, MyWidth, True, DS, 0, MyN, MyLayerFont, 0, True)
                    End If

                End If

                ' The right wall note gets a placement value of 1. With the boring on the side, it
                ' gets 0 instead when the left stage's lower surface level at its wall is below
                ' the right stage's.
                If (DS.UseRightWall = True) And (DS.MyWall(1).WallType <> 7) And (DS.MyWall(1).IsActive(MyN) = True) Then
                    Dim tmp As Integer = 1
                    If (ShowBoringOnSide = True) Then
                        Dim EL1 = Min(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y)
                        Dim EL2 = Min(DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y, DS.StagesR(MyN).SurfaceR(0).Y)
                        If (EL1 < EL2) Then tmp = 0
                    End If

                    Call DrawMyWallNote(g, DS.MyWall(1), MyG, Xo, Zo, MyHeight, MyWidth, True, DS, 1, MyN, MyLayerFont, tmp, True)
                End If
            Catch ex As Exception
            End Try
        End If

        'show additional soil behavior parameters
        If (Show_KpKaValues = True) And (ResultsShown = False) Then
            Try
                If (DS.UseCustomLineMode = True) Then
                    GoTo JMP0
                Else

                    If (DS.Stages(MyN).IsCalculated = True And MyDrawMyResults(13) = True) Then
                    Else
                        Call DrawSoilKp(MyN, g, Borings(DS.BoringIndex), MyG, Xo, Zo, DS.Stages(MyN), DS.MyWall(0), Soils, DS, DS.Water(0), MyLayerFont, 0, DS.Stages(MyN))
                        If (DS.UseRightWall = True) Then
                            Call DrawSoilKp(MyN, g, Borings(DS.BoringIndex), MyG, Xo, Zo, DS.StagesR(MyN), DS.MyWall(1), Soils, DS, DS.Water(1), MyLayerFont, 1, DS.StagesR(MyN))
                        End If
                    End If

                End If
' JMP0 marks the end of the Kp/Ka block. The custom line mode jump lands here so that nothing in
' the block is drawn.
JMP0:
            Catch ex As Exception
            End Try
        End If

        'Show the elevations of soil stages and walls
        Try
            ' Surface and wall elevations are labelled for every stage, calculated or not.
            Call Draw_SurfaceEL_nextToWalls(g, MyN, DS, MyG, MyI, Xo, Zo)
        Catch ex As Exception
        End Try


        'show design factor of safety for stage (the smallest factor of safety)
        Try
            If (DS.Stages(MyN).IsCalculated = True) Then
                If (Show_ToeFS = True) Then
                    Call Draw_ToeFS(g, DS.Stages(MyN), DS.MyWall(0), MyN, 8, Xo + 20, Zo + 30, False, MyLayerFont)

                    If DS.UseRightWall Then
                        Call Draw_ToeFS(g, DS.StagesR(MyN), DS.MyWall(1), MyN, 8, Xo + 120, Zo + 30, False, MyLayerFont)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' The result legend needs both the stage and the section to be calculated. It reads
            ' the module-level DrawMyResults rather than the MyDrawMyResults parameter.
            If (ShowResultLegend = True) Then
                If (DS.Stages(MyN).IsCalculated = True) And (DS.IsCalculated = True) Then
                    Call DrawDesignSectionResultLegend(g, DS.GlobalXY, Zo, Zo + 30, MyWidth, DrawMyResults, DrawResultsSettings, True, MyLayerFont, OptionFlag)
                End If
            End If
        Catch ex As Exception
        End Try

        'Draw dimension lines
        If (ShowAxes = True) Then
            Try
                'Draw graph axes
                Call DrawGraphAxes(g, Xo, Zo, MyG, MyFont, MyFont)
            Catch ex As Exception
            End Try
        End If

        'Show name of section down low
        Try

            ' A linked section shows the name of its parent, taken from DesignSections at
            ' LinkIndex.
            If (DS.LinkToDesignSection = False) Then
                Call DrawSectionName(g, MyWidth, MyHeight, Xo, Zo, DS.Name, MyTitleFont)
            Else
                tx = DS.Name & "(PARENT: " & DesignSections(DS.LinkIndex).Name & ")"
                Call DrawSectionName(g, MyWidth, MyHeight, Xo, Zo, tx, MyTitleFont)
            End If
        Catch ex As Exception
        End Try

        Try
            ' While excavate or backfill is active and a point has been clicked, a black preview
            ' of the operation is drawn at the clicked point.
            If (PushExcavate = True) And (ClickXY > 0) And (UseClickedXY = True) Then
                Call DrawExcavate(g, ClickedX, ClickedY, MyN, Xo, Zo, MyG, DS.MyInfo, DS, System.Drawing.Color.Black)
            End If
        Catch ex As Exception

        End Try

        Try
            If (PushBackfill = True) And (ClickXY > 0) And (UseClickedXY = True) Then
                Call DrawExcavate(g, ClickedX, ClickedY, MyN, Xo, Zo, MyG, DS.MyInfo, DS, System.Drawing.Color.Black)
            End If
        Catch ex As Exception

        End Try

        ' Only the print fonts created at the start are disposed. The shared screen fonts must
        ' stay alive for later calls.
        If (UseScreenFontsB = False) Then
            MyLayerFont.Dispose()
            MyFont.Dispose()
            MyTitleFont.Dispose()
        End If

    End Sub
End Module
