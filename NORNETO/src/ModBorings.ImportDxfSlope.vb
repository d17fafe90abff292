' Turns named layers from an imported DXF drawing into a design section's geometry: ground and
' soil boundary lines, water surfaces per construction stage, and soil nails. Afterwards it fits
' the stage surfaces and wall positions around the imported ground line. The importers compare
' layer names without regard to case and never read entry 0 of the layer name array. Each match
' goes to ImportPolylineDXFtoSurfaceLine, which finds the polyline by layer name and builds a
' SurfaceLine from it. ImportToLayerLinesAndSurface has to run before AdjustStageSurfaces, because
' AdjustStageSurfaces returns at once unless custom line mode is on, and it treats LayerLines(0)
' as the ground line.
Imports NORNETO.ModMain
Imports NORNETO.MOD_NewDrawingFunctions
Imports NORNETO.MODsoils
Imports NORNETO.MODwater
Partial Module ModBorings
    Partial Public Class ImportDXFslope
        ''' <summary>
        ''' Rebuilds DS.LayerLines in two passes. The first pass imports each layer named SURFACE or
        ''' LAYER_0 as the ground line with Index 1. The second appends every other LAYER_ name in
        ''' list order, with Index set to Ic+1 but never above the upper bound of Soils. Example:
        ''' names {_, "Surface", "Layer_1", "Layer_2"} give LayerLines(0) "Surface layer", (1)
        ''' "Layer_1" with Index 2 and (2) "Layer_2" with Index 3, when Soils has an upper bound of
        ''' 3 or more.
        ''' </summary>
        Public Sub ImportToLayerLinesAndSurface(ByRef D As sgXCVlib.dxfImport, ByRef MyLayers() As String, ByRef DS As MOD_DesignSections.DesignSection)
            Dim I As Integer, Ic As Integer, Id As Integer, i_surface As Integer, Ist As Integer, Iu_max As Integer
            Dim jj As Integer, MyIndex As Integer, Ist_surf As Integer
            '--------------------------
            Iu_max = Soils.GetUpperBound(0)
            ' i_surface stays -1 when no surface layer exists, so the second pass then skips no
            ' position.
            i_surface = -1
            Ic = -1
            Ist = DS.Stages.GetUpperBound(0)
            ' With no layer names the method returns before the reset below, so the existing
            ' LayerLines and custom line mode stay as they were.
            If MyLayers Is Nothing Then Exit Sub
            Id = MyLayers.GetUpperBound(0)
            'Address surface line first
            DS.LayerLines = Nothing
            DS.UseCustomLineMode = False
            ' The loop starts at 1, so entry 0 of MyLayers is never read.
            For I = 1 To Id
                If MyLayers(I).ToUpper = "SURFACE" Or MyLayers(I).ToUpper = "LAYER_0" Then '-----surface line
                    Ic += 1
                    ReDim Preserve DS.LayerLines(Ic)
                    ' The hint is one less than the name's position and never below 1.
                    ' ImportPolylineDXFtoSurfaceLine replaces it whenever the import has a
                    ' polyline array with a matching layer.
                    MyIndex = I - 1
                    MyIndex = System.Math.Max(MyIndex, 1)
                    ImportPolylineDXFtoSurfaceLine(D, MyLayers(I), MyIndex, DS.LayerLines(Ic))
                    ' LAYER_0 also begins with LAYER_, so recording its position keeps the second
                    ' pass from importing it again.
                    i_surface = I
                    Ist = DS.Stages.GetUpperBound(0)
                    DS.LayerLines(Ic).MyName = "Surface layer"
                    ' ResetPropertyNamesIndexST gets the stage upper bound, read again after the
                    ' import.
                    DS.LayerLines(Ic).ResetPropertyNamesIndexST(Ist)
                    DS.LayerLines(Ic).GeneralType = 1
                    DS.LayerLines(Ic).Index = 1 : DS.LayerLines(Ic).UseAllStages = False
                    DS.LayerLines(Ic).ReverseIfRequired()
                End If
            Next I
            I = 0
            '-----all layerlines
            For I = 1 To Id
                ' Any name that begins with LAYER_ qualifies, whatever follows the underscore, and
                ' the full name becomes the line's MyName.
                If MyLayers(I).ToUpper.StartsWith("LAYER_") Then 'other layerlines
                    'NOTE: Only import layers that follow the format Layer_i where i is a number
                    If Not I = i_surface Then
                        Ic += 1
                        ' A failure anywhere in importing or configuring this line is caught, and
                        ' the slot just added is removed again, so LayerLines ends up holding only
                        ' completed lines.
                        Try
                            ReDim Preserve DS.LayerLines(Ic)
                            MyIndex = System.Math.Max(I - 1, 1)
                            ImportPolylineDXFtoSurfaceLine(D, MyLayers(I), MyIndex, DS.LayerLines(Ic))
                            Ist = DS.Stages.GetUpperBound(0)
                            DS.LayerLines(Ic).MyName = MyLayers(I)
                            DS.LayerLines(Ic).ResetPropertyNamesIndexST(Ist)
                            DS.LayerLines(Ic).GeneralType = 1
                            'Jun 21/10 MOD:
                            DS.LayerLines(Ic).Index = System.Math.Min(Ic + 1, Iu_max)
                            DS.LayerLines(Ic).UseAllStages = False
                            DS.LayerLines(Ic).ReverseIfRequired()
                        Catch ex As Exception
                            ' When the failed slot was the only one, LayerLines goes back to
                            ' Nothing rather than an empty array, which keeps it consistent with
                            ' Ic = -1.
                            Ic -= 1
                            If Ic >= 0 Then
                                ReDim Preserve DS.LayerLines(Ic)
                            Else
                                DS.LayerLines = Nothing
                            End If
                        End Try
                    End If
                End If
            Next I
            ' After both passes Ic is the upper bound of LayerLines, so custom line mode is
            ' switched on only when at least one line was imported; AdjustStageSurfaces relies on
            ' this flag.
            If Not Ic < 0 Then DS.UseCustomLineMode = True
        End Sub

        ''' <summary>
        ''' Builds the water surfaces of Water(0), one SurfaceLine per stage. A layer named WATER is
        ''' imported into stage 0 and copied to stages 1 to Ist. Then each WATER_n layer overwrites
        ''' stage n with its own polyline, so per-stage layers win because their pass runs second.
        ''' Example with Ist = 2 and layers WATER and WATER_2: stages 0 and 1 hold copies of WATER,
        ''' and stage 2 holds WATER_2.
        ''' </summary>
        Public Sub ImportToWaterLayer(ByRef D As sgXCVlib.dxfImport, ByRef MyLayers() As String, ByRef DS As MOD_DesignSections.DesignSection)
            Dim I As Integer, Ic As Integer, Id As Integer, i_surface As Integer, Ist As Integer, Iu_max As Integer
            Dim jj As Integer, MyIndex As Integer = -1, Ist_surf As Integer, K As Integer
            Dim Layer As String
            '----------------------------------------------------------------------------------------
            Iu_max = Soils.GetUpperBound(0)
            i_surface = -1
            Ic = -1
            Ist = DS.Stages.GetUpperBound(0)
            ' As in the layer line import, nothing is cleared when no names are given.
            If MyLayers Is Nothing Then Exit Sub
            Id = MyLayers.GetUpperBound(0)
            'Address surface line first
            '--------------------------
            DS.Water(0).CustomSurface = Nothing
            For I = 1 To Id
                If MyLayers(I).ToUpper = "WATER" Then '-----surface line
                    '----Create new Water layer---------------------------------------------------
                    Ic += 1
                    ' Only slot 0 exists at this point, and a later WATER match would overwrite
                    ' it.
                    ReDim Preserve DS.Water(0).CustomSurface(0)
                    ' Unlike the layer line import, this hint is not clamped to 1 and can be 0.
                    ' The polyline search replaces it whenever the layer name is found.
                    MyIndex = I - 1
                    ImportPolylineDXFtoSurfaceLine(D, MyLayers(I), MyIndex, DS.Water(0).CustomSurface(0))
                    i_surface = I
                    Ist = DS.Stages.GetUpperBound(0)
                    '//Copy the water surface to all stages----------------------------------------------------
                    Redim_WaterStages(DS.Water(0), Ist)
                    DS.Water(0).CustomSurface(0).MyName = "Water stage " & 0
                    DS.Water(0).CustomSurface(0).ResetPropertyNamesIndexST(Ist)
                    DS.Water(0).CustomSurface(0).GeneralType = 1
                    DS.Water(0).CustomSurface(0).Index = 0 : DS.Water(0).CustomSurface(0).UseAllStages = False
                    DS.Water(0).CustomSurface(0).ReverseIfRequired()
                    DS.Water(0).UseCustomSurface(0) = True
                    ' With a single stage the surface stays only in slot 0.
                    If Ist > 0 Then
                        ReDim Preserve DS.Water(0).CustomSurface(Ist)
                        For K = 1 To Ist
                            ' Each later stage gets its own new SurfaceLine, filled through Copy
                            ' from stage 0, then renamed and flagged to use its custom surface.
                            DS.Water(0).CustomSurface(K) = New SurfaceLine
                            DS.Water(0).CustomSurface(0).Copy(DS.Water(0).CustomSurface(0), DS.Water(0).CustomSurface(K))
                            DS.Water(0).CustomSurface(K).MyName = "Water stage " & K
                            DS.Water(0).UseCustomSurface(K) = True
                            DS.Water(0).CustomSurface(K).Index = 0
                        Next K
                    End If
                End If
            Next I
            I = 0
            '-----Add other water layers
            For I = 1 To Id
                If MyLayers(I).ToUpper.StartsWith("WATER_") Then
                    If Not I = i_surface Then
                        jj = MyLayers(I).Length - 1
                        Layer = MyLayers(I).Substring(6, jj - 5)
                        ' The text after "WATER_" is taken as a stage number. For example
                        ' "WATER_3" gives Substring(6, 1) = "3", which is stage 3. Layers whose
                        ' suffix is not an integer from 0 to Ist are skipped.
                        If Not Integer.TryParse(Layer, Ic) OrElse Ic < 0 OrElse Ic > Ist Then Continue For
                        ' Without a WATER layer the stage array is still Nothing, so all Ist+1
                        ' slots are created empty before any one of them is filled.
                        If DS.Water(0).CustomSurface Is Nothing Then
                            ReDim Preserve DS.Water(0).CustomSurface(Ist)
                            For K = 0 To Ist : DS.Water(0).CustomSurface(K) = New SurfaceLine : Next
                            Redim_WaterStages(DS.Water(0), Ist)
                        End If
                        ' Here the name's own position is passed as the hint, not the position
                        ' minus one as in the first pass.
                        MyIndex = I
                        ' When the polyline cannot be read, the slot keeps the surface it already
                        ' had (the WATER copy or an empty line), but it is still flagged, renamed
                        ' and reset below.
                        ImportPolylineDXFtoSurfaceLine(D, MyLayers(I), MyIndex, DS.Water(0).CustomSurface(Ic))
                        DS.Water(0).CustomSurface(Ic).ReverseIfRequired()
                        DS.Water(0).UseCustomSurface(Ic) = True
                        DS.Water(0).CustomSurface(Ic).MyName = MyLayers(I)
                        DS.Water(0).CustomSurface(Ic).ResetPropertyNamesIndexST(Ist)
                        ' Per-stage water lines get GeneralType 0, whereas the line imported from
                        ' WATER into stage 0 gets 1.
                        DS.Water(0).CustomSurface(Ic).GeneralType = 0
                        DS.Water(0).CustomSurface(Ic).Index = 0 : DS.Water(0).CustomSurface(Ic).UseAllStages = False
                    End If
                End If
            Next I
        End Sub

        ''' <summary>
        ''' Fits the stage ground surfaces and wall positions around LayerLines(0), according to
        ''' PlaceSelectType. Type -1 puts a wall at the left end of the ground line, 1 puts one at
        ''' the right end, 2 cuts the ground at a wall starting at Xwall1, 3 also adds a right wall
        ''' at Xwall2, and 0 leaves the surfaces alone. It then sets the drawing extents in
        ''' ProjectInfo and MyInfo. Xwall1 and Xwall2 are ByRef, so the swap for type 3 reaches the
        ''' caller.
        ''' </summary>
        Public Sub AdjustStageSurfaces(ByRef UseWallsB As Boolean, ByRef DS As MOD_DesignSections.DesignSection, ByRef PlaceSelectType As Integer, ByRef Xwall1 As Double, ByRef Xwall2 As Double)
            Dim TopRight As Double, TopLeft As Double, Ybottom As Double, Ytop As Double, Xmin As Double, Xmax As Double, ZminWall As Double, Zmax As Double, WallBot As Double
            Dim SurfZ As Double
            '------------------------------------------------------
            If PlaceSelectType = 3 Then
                If Xwall1 > Xwall2 Then
                    SurfZ = Xwall1
                    Xwall1 = Xwall2
                    Xwall2 = SurfZ
                End If
            End If
            If DS.UseCustomLineMode Then
                ' TopLeft and TopRight are the X extent of the ground line and Ytop is its highest
                ' point. Ybottom is the lowest point of the last layer line.
                TopRight = DS.LayerLines(0).ReturnMaxX : TopLeft = DS.LayerLines(0).ReturnMinX
                Ytop = DS.LayerLines(0).ReturnMaxZ
                Ybottom = DS.LayerLines(DS.LayerLines.GetUpperBound(0)).ReturnMinZ
            Else
                ' Without imported layer lines there is no ground line to work from, so stage
                ' surfaces, walls and extents stay as they were.
                Exit Sub
            End If
            Dim Istn As Integer
            Istn = DS.Stages.GetUpperBound(0)
            Dim I As Integer, i1d As Integer, i2d As Integer
            Select Case PlaceSelectType
                Case -1 '------Project limited to RIGHT only---------------------------------------------------------------------
                    'JUL 18 2012
                    '------shift layers to the wall's right end
                    i1d = DS.LayerLines(0).PT.GetUpperBound(0)
                    i2d = 0
                    ' PassToDpoints takes the first index before the last, so i2d = 0 and then i1d
                    ' copy the whole line.
                    Call PassToDpoints(i2d, i1d, DS.LayerLines(0), DS.Stages(0).SurfaceR)
                    ReDim DS.Stages(0).SurfaceL(1)
                    DS.Stages(0).SurfaceL(1).X = TopLeft - DS.MyWall(0).W
                    DS.Stages(0).SurfaceL(0).X = DS.Stages(0).SurfaceL(1).X - 5
                    DS.Stages(0).SurfaceL(0).Y = DS.LayerLines(0).PT(0).Y
                    DS.Stages(0).SurfaceL(1).Y = DS.Stages(0).SurfaceL(0).Y
                    DS.MyWall(0).X = DS.Stages(0).SurfaceL(1).X
                    DS.MyWall(0).Top = DS.Stages(0).SurfaceL(1).Y
                    Call DS.LayerLines(0).InsertPoint(DS.LayerLines(0), 0, DS.Stages(0).SurfaceL(0).X, DS.Stages(0).SurfaceL(0).Y)
                    ' Every later stage starts from the same left and right surfaces as stage 0.
                    If Istn > 0 Then
                        For I = 1 To Istn
                            Call Copy_Surface(DS.Stages(0).SurfaceL, DS.Stages(I).SurfaceL)
                            Call Copy_Surface(DS.Stages(0).SurfaceR, DS.Stages(I).SurfaceR)
                        Next I
                    End If
                    Dim SZ As SurfaceLine
                    ' Each layer line that begins to the right of the strip's outer end gets a
                    ' flat lead-in point at that X, at its own first Y, so all boundaries reach
                    ' the new left edge. The ground line already starts there and is not extended
                    ' again.
                    For Each SZ In DS.LayerLines
                        i1d = SZ.PT.GetUpperBound(0)
                        If SZ.PT(0).X > DS.Stages(0).SurfaceL(0).X Then
                            Zmax = SZ.PT(0).Y
                            Call SZ.InsertPoint(SZ, 0, DS.Stages(0).SurfaceL(0).X, Zmax)
                        End If
                    Next
                ' Type 0 changes no surfaces, and the extents below use whatever stage 0 already
                ' holds.
                Case 0 '------Project limited to left and right walls----------------------------------------------------
                Case 1 '-----Project limited to LEFT only----------------------------------------------------------------
                    ' Mirror of type -1: all ground points go to SurfaceL, and a flat strip is
                    ' built to the right of TopRight. Example: TopRight = 20, width 1 and last
                    ' ground Y = 8 give SurfaceR (21,8),(26,8), the wall at X = 20, and both strip
                    ' points appended to the ground line.
                    i1d = DS.LayerLines(0).PT.GetUpperBound(0)
                    i2d = 0
                    Call PassToDpoints(i2d, i1d, DS.LayerLines(0), DS.Stages(0).SurfaceL)
                    ReDim DS.Stages(0).SurfaceR(1)
                    DS.Stages(0).SurfaceR(0).X = TopRight + DS.MyWall(0).W
                    DS.Stages(0).SurfaceR(1).X = DS.Stages(0).SurfaceR(0).X + 5
                    DS.Stages(0).SurfaceR(0).Y = DS.LayerLines(0).PT(i1d).Y
                    DS.Stages(0).SurfaceR(1).Y = DS.Stages(0).SurfaceR(0).Y
                    DS.MyWall(0).X = TopRight
                    DS.MyWall(0).Top = DS.Stages(0).SurfaceR(0).Y
                    ReDim Preserve DS.LayerLines(0).PT(i1d + 2)
                    DS.LayerLines(0).PT(i1d + 1).X = DS.Stages(0).SurfaceR(0).X
                    DS.LayerLines(0).PT(i1d + 2).X = DS.Stages(0).SurfaceR(1).X
                    DS.LayerLines(0).PT(i1d + 1).Y = DS.LayerLines(0).PT(i1d).Y
                    DS.LayerLines(0).PT(i1d + 2).Y = DS.LayerLines(0).PT(i1d).Y
                    If Istn > 0 Then
                        For I = 1 To Istn
                            Call Copy_Surface(DS.Stages(0).SurfaceL, DS.Stages(I).SurfaceL)
                            Call Copy_Surface(DS.Stages(0).SurfaceR, DS.Stages(I).SurfaceR)
                        Next I
                    End If
                    Dim SZ As SurfaceLine
                    ' Layer lines that end short of the strip's far end are lengthened by one flat
                    ' point at that X.
                    For Each SZ In DS.LayerLines
                        i1d = SZ.PT.GetUpperBound(0)
                        If SZ.PT(i1d).X < DS.Stages(0).SurfaceR(1).X Then
                            ReDim Preserve SZ.PT(i1d + 1)
                            SZ.PT(i1d + 1).X = DS.Stages(0).SurfaceR(1).X
                            SZ.PT(i1d + 1).Y = SZ.PT(i1d).Y
                        End If
                    Next
                Case 2 '------------------------------------------------------------------------------------------------------
                    '//Shift surface from both walls' locations
                    Dim i1ds As Integer, jjd As Integer, XwR As Double
                    '//Left wall
                    i1d = DS.LayerLines(0).PT.GetUpperBound(0)
                    i1ds = i1d - 1
                    For I = 0 To i1ds
                        If Xwall1 > DS.LayerLines(0).PT(I).X And Xwall1 <= DS.LayerLines(0).PT(I + 1).X Then
                            ReDim DS.Stages(0).SurfaceL(I + 1)
                            For jjd = 0 To I
                                DS.Stages(0).SurfaceL(jjd).X = DS.LayerLines(0).PT(jjd).X
                                DS.Stages(0).SurfaceL(jjd).Y = DS.LayerLines(0).PT(jjd).Y
                            Next
                            DS.Stages(0).SurfaceL(I + 1).X = Xwall1
                            DS.Stages(0).SurfaceL(I + 1).Y = DS.LayerLines(0).Y_Surface(Xwall1)
                            DS.MyWall(0).X = DS.Stages(0).SurfaceL(I + 1).X
                            DS.MyWall(0).Top = DS.Stages(0).SurfaceL(I + 1).Y
                            Exit For
                        End If
                    Next I
                    ' The right-hand ground starts at the wall's far face, and the test is closed
                    ' on the left. Continuing the example with width 2, XwR = 14 matches I = 1, so
                    ' SurfaceR gets X 14 (interpolated by Y_Surface), 20 and 30.
                    XwR = Xwall1 + DS.MyWall(0).W
                    For I = 0 To i1ds
                        If XwR >= DS.LayerLines(0).PT(I).X And XwR < DS.LayerLines(0).PT(I + 1).X Then
                            ReDim DS.Stages(0).SurfaceR(i1d - I)
                            DS.Stages(0).SurfaceR(0).X = XwR
                            DS.Stages(0).SurfaceR(0).Y = DS.LayerLines(0).Y_Surface(XwR)
                            For jjd = 1 To i1d - I
                                DS.Stages(0).SurfaceR(jjd).X = DS.LayerLines(0).PT(jjd + I).X
                                DS.Stages(0).SurfaceR(jjd).Y = DS.LayerLines(0).PT(jjd + I).Y
                            Next
                            Exit For
                        End If
                    Next I
                    If Istn > 0 Then
                        For I = 1 To Istn
                            Call Copy_Surface(DS.Stages(0).SurfaceL, DS.Stages(I).SurfaceL)
                            Call Copy_Surface(DS.Stages(0).SurfaceR, DS.Stages(I).SurfaceR)
                        Next I
                    End If
                Case 3 '-----Project limited between left and right walls---------------------------------------------------
                    'NOTE: Rigth wall is not created fully in this routine
                    Dim i1ds As Integer, jjd As Integer, XwR As Double
                    '//Left wall
                    i1d = DS.LayerLines(0).PT.GetUpperBound(0)
                    i1ds = i1d - 1
                    For I = 0 To i1ds
                        If Xwall1 > DS.LayerLines(0).PT(I).X And Xwall1 <= DS.LayerLines(0).PT(I + 1).X Then
                            ReDim DS.Stages(0).SurfaceL(I + 1)
                            For jjd = 0 To I
                                DS.Stages(0).SurfaceL(jjd).X = DS.LayerLines(0).PT(jjd).X
                                DS.Stages(0).SurfaceL(jjd).Y = DS.LayerLines(0).PT(jjd).Y
                            Next
                            DS.Stages(0).SurfaceL(I + 1).X = Xwall1
                            DS.Stages(0).SurfaceL(I + 1).Y = DS.LayerLines(0).Y_Surface(Xwall1)
                            DS.MyWall(0).X = DS.Stages(0).SurfaceL(I + 1).X
                            DS.MyWall(0).Top = DS.Stages(0).SurfaceL(I + 1).Y
                            Exit For
                        End If
                    Next I
                    XwR = Xwall1 + DS.MyWall(0).W
                    For I = 0 To i1ds
                        If XwR >= DS.LayerLines(0).PT(I).X And XwR < DS.LayerLines(0).PT(I + 1).X Then
                            ReDim DS.Stages(0).SurfaceR(i1d - I)
                            DS.Stages(0).SurfaceR(0).X = XwR
                            DS.Stages(0).SurfaceR(0).Y = DS.LayerLines(0).Y_Surface(XwR)
                            For jjd = 1 To i1d - I
                                DS.Stages(0).SurfaceR(jjd).X = DS.LayerLines(0).PT(I + jjd).X
                                DS.Stages(0).SurfaceR(jjd).Y = DS.LayerLines(0).PT(I + jjd).Y
                            Next
                            Exit For
                        End If
                    Next I
                    '//Right wall
                    Dim Istp As Integer
                    ' SurfaceR now runs from the left wall's far face to the end of the ground
                    ' line, and it is cut at Xwall2 below.
                    Istp = DS.Stages(0).SurfaceR.GetUpperBound(0)
                    DS.UseRightWall = True
                    ' Only stage 0 of StagesR is created here. MyWall and Water grow to two
                    ' entries so that index 1 belongs to the right wall.
                    ReDim Preserve DS.StagesR(0)
                    ReDim Preserve DS.MyWall(1) : ReDim Preserve DS.Water(1)
                    ' The right wall starts as a copy of the left wall, and its length L is then
                    ' copied explicitly.
                    Call CopyWall(DS.MyWall(0), DS.MyWall(1), Istn, True, False, False, False, False, DS, False, 0, True, True, True, 0, True)
                    DS.MyWall(1).L = DS.MyWall(0).L
                    ReDim Preserve DS.MyWallIndex(1)
                    ReDim Preserve DS.MyRT_WallIndex(1)
                    ' UseRT_Wall is reallocated without Preserve, so both of its entries return to
                    ' their type's default value.
                    ReDim DS.UseRT_Wall(1)
                    DS.MyWall(1).Name = "Right wall"
                    DS.MyWallIndex(1) = DS.MyWallIndex(0)
                    ' The right wall's water gets its own stage arrays and takes over the left
                    ' wall's water and its stage 0 custom surface when one exists.
                    Redim_WaterStages(DS.Water(1), Istn)
                    DS.Water(1).CustomSurface(0) = New SurfaceLine
                    Call CopyWater(DS.Water(0), DS.Water(1), True, True)
                    If DS.Water(0).CustomSurface IsNot Nothing Then DS.Water(0).CustomSurface(0).Copy(DS.Water(0).CustomSurface(0), DS.Water(1).CustomSurface(0))
                    DS.Water(1).UseCustomSurface(0) = DS.Water(0).UseCustomSurface(0)
                    ' Finds the segment containing Xwall2, moves that segment's end point onto the
                    ' ground at Xwall2 and drops every point after it. Example with Xwall2 = 25:
                    ' SurfaceR X 14, 20, 30 matches I = 1 and becomes 14, 20, 25, and the right
                    ' wall sits at X 25.
                    For I = 0 To Istp - 1
                        If Xwall2 > DS.Stages(0).SurfaceR(I).X And Xwall2 <= DS.Stages(0).SurfaceR(I + 1).X Then
                            DS.Stages(0).SurfaceR(I + 1).X = Xwall2
                            DS.Stages(0).SurfaceR(I + 1).Y = DS.LayerLines(0).Y_Surface(Xwall2)
                            ReDim Preserve DS.Stages(0).SurfaceR(I + 1)
                            DS.MyWall(1).X = DS.Stages(0).SurfaceR(I + 1).X
                            DS.MyWall(1).Top = DS.Stages(0).SurfaceR(I + 1).Y
                            Exit For
                        End If
                    Next I
                    Istp = DS.Stages(0).SurfaceR.GetUpperBound(0)
                    ' The ground between the walls is shared: the right wall's left-hand surface
                    ' is the trimmed SurfaceR of the left wall.
                    ReDim DS.StagesR(0).SurfaceL(Istp)
                    For I = 0 To Istp
                        DS.StagesR(0).SurfaceL(I) = DS.Stages(0).SurfaceR(I)
                    Next
                    ' The right wall's right-hand ground starts at its far face. With width 2, XwR
                    ' = 27 matches ground segment I = 2 and gives points at X 27 and 30.
                    XwR = Xwall2 + DS.MyWall(1).W
                    For I = 0 To i1ds
                        If XwR >= DS.LayerLines(0).PT(I).X And XwR < DS.LayerLines(0).PT(I + 1).X Then
                            ReDim DS.StagesR(0).SurfaceR(i1d - I)
                            DS.StagesR(0).SurfaceR(0).X = XwR
                            DS.StagesR(0).SurfaceR(0).Y = DS.LayerLines(0).Y_Surface(XwR)
                            For jjd = 1 To i1d - I
                                DS.StagesR(0).SurfaceR(jjd).X = DS.LayerLines(0).PT(I + jjd).X
                                DS.StagesR(0).SurfaceR(jjd).Y = DS.LayerLines(0).PT(I + jjd).Y
                            Next
                            Exit For
                        End If
                    Next I
                    ' Only the left wall's stages are copied to the later stages here.
                    If Istn > 0 Then
                        For I = 1 To Istn
                            Call Copy_Surface(DS.Stages(0).SurfaceL, DS.Stages(I).SurfaceL)
                            Call Copy_Surface(DS.Stages(0).SurfaceR, DS.Stages(I).SurfaceR)
                        Next
                    End If
            End Select
            ' The bottom reaches at least the left wall's toe (top minus length), and each
            ' vertical extent then gets a margin of 10. Example: Ytop 50, deepest layer 20, wall
            ' top 48 and length 30 give a toe at 18, so Top = 60 and Bottom = 8.
            Ybottom = System.Math.Min(Ybottom, DS.MyWall(0).Top - DS.MyWall(0).L)
            DS.ProjectInfo.Top = Ytop + 10
            DS.ProjectInfo.Bottom = Ybottom - 10
            ' The horizontal extents are the outer ends of stage 0's left and right surfaces, with
            ' no margin.
            DS.ProjectInfo.Left = DS.Stages(0).SurfaceL(0).X
            DS.ProjectInfo.Right = DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X
            ' Missing detection paths are created with all four arguments zero. Errors here, such
            ' as there being no custom water surface, are ignored so that the extents below still
            ' get set.
            Try
                If DS.Water(0).CustomSurface(0).DetectPath Is Nothing Then DS.Water(0).CustomSurface(0).DetectPath = New DetectionPath(0, 0, 0, 0)
                If DS.UseRightWall Then
                    If DS.Water(1).CustomSurface(0).DetectPath Is Nothing Then DS.Water(1).CustomSurface(0).DetectPath = New DetectionPath(0, 0, 0, 0)
                End If
            Catch ex As Exception
            End Try
            ' When UseRightWall is set, whether here or earlier, the right extent comes from the
            ' right wall's right-hand surface. Stage data also go from Stages(0) to StagesR(0)
            ' through CopyStage_Methods.
            If DS.UseRightWall Then
                DS.ProjectInfo.Right = DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X
                Call CopyStage_Methods(DS.Stages(0), DS.StagesR(0), True, True, False)
            End If
            ' MyInfo receives the same four extents as ProjectInfo.
            DS.MyInfo.Left = DS.ProjectInfo.Left
            DS.MyInfo.Right = DS.ProjectInfo.Right
            DS.MyInfo.Top = DS.ProjectInfo.Top
            DS.MyInfo.Bottom = DS.ProjectInfo.Bottom
        End Sub

        ''' <summary>
        ''' Copies points i1 to i2 of S into DP, which is reallocated to i2 - i1 + 1 entries
        ''' starting at 0. Example: i1 = 2 and i2 = 4 give DP(0..2) = PT(2..4). Both indexes must
        ''' lie within S.PT, and neither is changed even though they are ByRef.
        ''' </summary>
        Public Sub PassToDpoints(ByRef i1 As Integer, ByRef i2 As Integer, ByRef S As SurfaceLine, ByRef DP() As Dpoint)
            '-------------------------------------------
            Dim I As Integer, Il As Integer, Il_max As Integer
            Il_max = S.PT.GetUpperBound(0)
            Il = i2 - i1
            ReDim DP(Il)
            Il = -1
            For I = i1 To i2
                Il = Il + 1
                DP(Il).X = S.PT(I).X
                DP(Il).Y = S.PT(I).Y
            Next
        End Sub

        ''' <summary>
        ''' Clears DS.SoilNails, then passes each line of the first layer whose name starts with
        ''' NAILS to AddSoilNail, with JJ starting at 0. Each line is ordered so its first point is
        ''' the higher end, or the right end when the line is level. Without a NAILS layer the
        ''' method returns right after the clearing.
        ''' </summary>
        Public Sub ImportSoilNails(ByRef D As sgXCVlib.dxfImport, ByRef MyLayers() As String, ByRef DS As MOD_DesignSections.DesignSection)
            Dim I As Integer, lay As String, MyIndex As Integer, N As Integer
            Dim stn As Integer, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, JJ As Integer
            '--------------------------------------------------------------------
            DS.SoilNails = Nothing
            For I = 1 To MyLayers.GetUpperBound(0)
                ' Only the first matching layer is used, because the GoTo leaves the search at
                ' that point.
                If MyLayers(I).ToUpper.StartsWith("NAILS") Then lay = (MyLayers(I)) : GoTo here
            Next I
            Exit Sub
here:       N = D.countlinesInLayer((lay))
            MyIndex = -1 : stn = DS.Stages.GetUpperBound(0) : JJ = 0
            ' Lines in the layer are fetched by position, from 1 to the count reported for that
            ' layer.
            For I = 1 To N
                Dim Xv(1) As Double, Yv(1) As Double
                MyIndex = I
                Dim RES As String = D.getLinesFromLayer(lay, MyIndex, Xv, Yv)
                ' Example: endpoints (5,10) and (8,6) give X1,Y1 = (5,10) and X2,Y2 = (8,6), and
                ' level endpoints (2,4) and (7,4) put (7,4) first.
                If Yv(1) = Yv(0) Then
                    If Xv(0) > Xv(1) Then
                        X1 = Xv(0) : Y1 = Yv(0)
                        X2 = Xv(1) : Y2 = Yv(1)
                    Else
                        X1 = Xv(1) : Y1 = Yv(1)
                        X2 = Xv(0) : Y2 = Yv(0)
                    End If
                Else
                    If Yv(1) < Yv(0) Then
                        X1 = Xv(0) : Y1 = Yv(0)
                        X2 = Xv(1) : Y2 = Yv(1)
                    Else
                        X1 = Xv(1) : Y1 = Yv(1)
                        X2 = Xv(0) : Y2 = Yv(0)
                    End If
                End If
                Call AddSoilNail(DS, JJ, X1, Y1, X2, Y2)
            Next I
        End Sub

        ''' <summary>
        ''' Fills S from a polyline on the named layer. The caller's MyIndex is only a fallback:
        ''' when the import holds a polyline array, the first entry from position 1 whose layer
        ''' matches the name, ignoring case, supplies the index instead. MyIndex is ByVal, so the
        ''' caller never sees that change. S is replaced by a new SurfaceLine only when
        ''' getPolylinesFromLayer reports OK, and otherwise keeps its previous value.
        ''' </summary>
        Public Sub ImportPolylineDXFtoSurfaceLine(ByRef D As sgXCVlib.dxfImport, ByRef MyName As String, ByVal MyIndex As Integer, ByRef S As SurfaceLine)
            Dim X(1) As Double, Y(1) As Double, rr As String, I As Integer
            '//Account for index classification errors
            If D.polylineArray IsNot Nothing Then
                Dim Id As Integer = D.polylineArray.GetUpperBound(0)
                For I = 1 To Id
                    ' Empty slots are skipped, and position 0 is never examined.
                    If D.polylineArray(I) IsNot Nothing Then
                        If D.polylineArray(I).layer.ToUpper = MyName.ToUpper Then 'This should stop at the first layer in the cluster
                            MyIndex = I
                            Exit For
                        End If
                    End If
                Next
            End If
            rr = D.getPolylinesFromLayer(MyName, MyIndex, X, Y)
            If rr = "OK" Then
                S = New SurfaceLine
                S.GenerateFromXYvalues(X, Y, False, 0, 0)
            End If
        End Sub

    End Class
    ''' <summary>
    ''' The array fields are declared without bounds, so each is Nothing in a new Boring until code
    ''' ReDims it. Nlayers is a separate count that nothing here ties to those lengths.
    ''' </summary>
    Public Structure Boring
        Public Name As String
        Public EL() As Double   '-------- Layer Top elevations
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Layers() As Integer	'===== Soil Layer Index
        Public OCR() As Double
        Public Ko() As Double
        Public LayerName() As String
        Public Nlayers As Integer
        Public DetectPath As DetectionPath
    End Structure

    ''' <summary>
    ''' Px and Pz start as Nothing in a new Cluster until they are dimensioned elsewhere.
    ''' </summary>
    Public Structure Cluster
        Public IsAuto As Boolean	'not used
        Public TouchesWall As Boolean
        Public Px() As Double	'********found in a Enevlope structure
        Public Pz() As Double	'********found in a Enevlope structure
        Public SoilN As Integer
    End Structure
    ''' <summary>
    ''' Px and Pz are Object arrays, so each coordinate slot can hold any value, and numbers stored
    ''' there are boxed.
    ''' </summary>
    Public Structure Surface
        Public IsAuto As Boolean
        Public Px() As Object
        Public Pz() As Object
    End Structure

End Module
