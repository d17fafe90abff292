' Holds application-wide state as public module fields: edition and feature switches, display
' toggles, drawing-tool flags, shared arrays of walls, supports and materials, and the fonts and
' scale options read across the program. Two interpolatedColor overloads map a factor between 0
' and 1 onto a color gradient. SetPushButtonsTo sets every drawing-tool flag together.
' SetDefaultGlobal fills a graph setting from the project extents, and SetUpDefaultWall fills a
' wall record with starting values. SetUpDefaultWall reads the first entries of Concrete, Steel,
' RebarSteel and UnitConvert, so those arrays must be filled before it is called.
Partial Module ModMain
    ''' <summary>
    ''' Message text for rejected license credentials, split over two lines with vbNewLine.
    ''' </summary>
    Public tempsMG23 As String = _
               "The provided license credentials are incorrect." & vbNewLine & _
               "Please check each input and try again"
    Public MyProgName As String = "Trench"
    Public VersionRelease As Boolean = True
    'False for Testing Latest Code/Version
    Public MyTabsAreUpdatingNow As Boolean = False
    Public EnableTeamPic As Boolean = False
    Public EnableMSE As Boolean = False
    Public VersionUnlocked As Boolean = True
    Public VersionIsNetwork As Boolean = False
    Public MyVersion As Double = 9.058

    '   ================== GLOBAL OPTIONS ===================
    Public EnableLimitedVersion As Boolean = False
    ''' <summary>
    ''' Module fields initialize in declaration order, so MyVersion already holds its value when
    ''' this copy is taken.
    ''' </summary>
    Public MyInputVersion As Double = MyVersion

    Public MyMainForm As DeepMainElegant

    Public Show_SoilSpringParameters As Boolean
    Public Show_IntermediateSliceResults As Boolean
    Public Show_EuropeanBeamDimensions As Boolean

    ' ================== CUSTOMER CODE INFO ======================
    Public SetReleaseNumber As Integer = 90
    Public Enable3Ditems As Boolean = False     'Steel, Timber and Reinforced Concrete Design Codes
    Public EnableWalers As Boolean = False
    Public VersionDemo As Boolean = False
    Public Enable_RT_Wall As Boolean = False
    Public Enable2008Parameters As Boolean = True
    Public VersionEducational As Boolean = False
    Public EDUCATIONAL As String = "University "
    Public Enable_AllWalls As Boolean = False
    Public Enable_RT_WallOnly As Boolean = False
    Public Allow_RT_Wall As Boolean = True

    ''' <summary>
    ''' Declared with upper bound 36, so there are 37 flags, indices 0 through 36.
    ''' </summary>
    Public DrawMyResults(36) As Boolean

    Public IsCalculated As Boolean = False

    Public UnitConvert() As UnitConversion
    Public EnableSoilSpringParameters As Boolean = False
    Public EnableStructuralDesign As Boolean = True
    Public EnableWallFrictionAdjust As Boolean = True
    Public EnableSlopeAngleAdjust As Boolean = True
    Public EnableEqKpChanges As Boolean = True
    Public EnableSlopeItems As Boolean = False

    Public Codes() As MOD_Concrete.DesignCode
    ''' <summary>
    ''' Upper bound 12 gives 13 entries, indices 0 through 12.
    ''' </summary>
    Public SteelCodes(12) As MOD_SteelCodes.Steel_Code
    Public Global_IncludeResultsB As Boolean
    Public Global_IgnoreResultsB As Boolean
    Public MyProjectFilename As String
    Public UseFullFileRead As Boolean = False
    Public CancelCalculationNow As Boolean = False
    Public DefaultEngineer As String = "New Engineer"
    Public DefaultCompany As String = "New Company"
    Public ResetDefault As Boolean = False

    ''' <summary>
    ''' Springs, Materials and DEEP_COST each start with a single element at index 0, not as Nothing
    ''' like the undimensioned arrays around them.
    ''' </summary>
    Public Springs(0) As Spring
    Public Tiebacks() As Tieback
    Public Struts() As Strut
    Public Slabs() As Slab
    Public Materials(0) As StructuralMaterial
    Public MyReports() As PrintReport
    Public WallSections() As Wall
    Public RT_WallSections() As RT_Wall
    Public Concrete() As StructuralMaterial
    Public Steel() As StructuralMaterial
    Public RebarSteel() As StructuralMaterial
    Public Timber() As StructuralMaterial
    Public UserMat() As StructuralMaterial
    Public Footings() As Footing

    Public WriteTemporaryFilesInMyDocuments As Boolean = True
    ''' <summary>
    ''' Relative folder name that ends in a backslash, so a file name can be appended directly.
    ''' </summary>
    Public TemporaryFilesDirectory As String = "TrenchTemporaryFiles\"
    Public ParentDirectory As String
    Public DEEP_COST(0) As COST
    Public AutoSaveResultsB As Boolean = False
    Public SnapOn As Boolean = False
    Public ShowAxes As Boolean = True
    Public ZoomMoveButton As Boolean = False
    Public ShowGrid As Boolean = False
    Public GridOn As Boolean = False
    Public Snap As Double = 0.5
    Public CopyStage As Integer = -1
    Public Show_Soil_CF As Boolean = True
    Public Show_XY As Boolean = False
    Public Show_MinMax As Boolean = False
    Public Show_Envelopes As Boolean = False
    Public Show_AnalysisSummary As Boolean = True
    Public Show_AllBuildings As Boolean = False
    Public Show_Dimensions As Boolean = True
    Public Show_ToeFS As Boolean = False
    Public Show_Assumptions As Boolean = True
    Public Show_Reinforcement As Boolean = True
    Public Show_SliceResults As Boolean = False
    Public Show_KpKaValues As Boolean = False
    Public Show_WaterElevations As Boolean = True
    Public Auto_SoilKP As Boolean = True
    Public Auto_SoilKP_Caquot As Boolean = False
    Public nWINDEX As Integer = 0
    Public Show_SpringNONLEVEL As Boolean = True
    Public Show_SpringFiles As Boolean = False
    Public Show_InfoOnSide As Boolean = True
    Public Show_InfoOnSideInPrint As Boolean = False
    Public Show_WallRatiosAsDiagrams As Boolean = True
    Public Show_LinkedWarning As Boolean = True
    Public AnalyzeOneSection As Boolean = False
    Public PushSelect As Boolean
    Public PushDraw As Boolean
    Public PushErase As Boolean
    Public PushSplit As Boolean
    Public PushAddWall As Boolean
    Public PushAddTieback As Boolean
    Public PushAddStrut As Boolean
    Public PushAddRaker As Boolean
    Public PushAddSlab As Boolean
    Public PushAddFixity As Boolean
    Public PushAddSpring As Boolean
    Public PushAddSurcharge As Boolean
    Public PushAddPointLoad As Boolean
    Public PushAddWallSurcharge As Boolean
    Public PushAddWallLineLoad As Boolean
    Public PushExcavate As Boolean
    Public PushBackfill As Boolean
    Public PushAutodesign As Boolean
    Public PushAddFooting As Boolean
    Public PushAddBuilding As Boolean
    Public PushAddPrescribed As Boolean
    Public ResetClicks As Boolean
    Public ClickedX() As Double
    Public ClickedY() As Double
    Public UseClickedXY As Boolean
    Public ClickXY As Integer
    Public PrintReports() As PrintReport
    Public Calc_Message As String
    Public Anal_Msg As String
    Public LangIsUpdating As Boolean = False
    Public LangNumber As Integer = 0
    Public Show_Ratio_Combined As Boolean = False
    Public Show_Ratio_Moment As Boolean = False
    Public Show_Ratio_Shear As Boolean = False
    Public CalculationPhase As Integer = -1 ' NOT WORKING - NOT PHASED CALCULATION FOR NOW
    Public FileIsBeingOpened As Boolean = False
    Public UpdateTabViewsNow As Boolean = False
    Public UpdateGenTreeNow As Boolean = False
    Public XoGen As Integer = 60
    Public ZoGen As Integer = 120
    Public Show_GlobalEnvelopes As Boolean = False
    Public ShowTransparentModel As Boolean = True
    Public ShowTransparentLevel As Double = 50
    Public ShowTransparentMinWalls As Double = 50
    Public ShowTransparentMinSupports As Double = 30
    Public ShowResultLegend As Boolean = True
    Public ShowInfoOnSideInReports As Boolean = False
    Public ShowAssumptionsOnBottomReports As Boolean = True
    ''' <summary>
    ''' These fonts are created once, when the module initializes, and the same instances are shared
    ''' by every caller.
    ''' </summary>
    Public MyFontSmall As Font = New Font("Calibri", 7)
    Public MyFontMedium As Font = New Font("Calibri", 8)
    Public MyFontLarge As Font = New Font("Calibri", 10, FontStyle.Bold)
    Public ShowBoringOnSide As Boolean = True
    Public ShowDebugMsg As Boolean = False
    Public ReadMetricSteelMemberDatabase As Boolean = False
    Public SkipRedesignRoutines As Boolean = True
    Public HelicalAnchors() As Helical_Anchor
    Public Show_CapacityM As Boolean = True
    Public Show_CapacityV As Boolean = False
    Public DesignSections() As DesignSection
    Public nDesignSection As Integer
    Public SaveParatieFilesInWorkDirectory As Boolean = False
    Public UpdateTreeItem As Integer ' use when ExcavateShoreElement selected to see whether to pass click
    Public UpdateTreeAll As Boolean  '           so that location is OK
    Public DrawResultsSettings() As DataSeriesSettings
    Public ShowBoringLocation As Integer
    Public CurrentLanguage As MOD_Localization.Lang.Language
    Public UseWorkDirectory As Boolean = False
    Public WorkDirectory As String
    Public Show_SlopeSelectedSlice As Boolean = False
    Public Show_SlopeArrows As Boolean = True
    Public Show_SlopeNormal As Boolean = True
    Public Show_SlopeWater As Boolean = True
    Public Show_SlopeShear As Boolean = True
    Public Show_SlopeInterslice As Boolean = False
    Public Show_SlopeSideWater As Boolean = False
    Public Show_SlopeVALS As Boolean = False
    Public Show_SlopeCoordinates As Boolean = True
    Public Show_SlopeCriticalAssume As Boolean = True
    Public Show_BatchOptions As Boolean = False
    Public Show_SoilTestData As Boolean = False
    Public Use_GlobalKaKpMethod As Boolean = False
    Public ThrustModeAuto As Boolean
    Public ThrustUserMode As Integer
    Public Global_KaMethod As Integer
    Public Global_KpMethod As Integer
    Public OptionSetActualScale As Boolean
    Public OptionDrawPaperStyle As Boolean
    Public OptionSetCustomResultScale As Boolean
    Public OptionUseCustomResultPositions As Boolean
    Public ActualUserScale As Double = 500
    Public CustomResultUserScale As Double = 2
    Public PositionLeftWallResultsX As Double
    Public PositionRightWallResultsX As Double
    ''' <summary>
    ''' Uses a fixed three-color gradient, blue to green to red. Factor 0 gives blue, 0.5 gives
    ''' green and 1 gives red, with linear blending in between.
    ''' </summary>
    Public Function interpolatedColor(ByVal factor As Double) As Color
        Dim Colors() As Color = New Color() {Color.FromArgb(255, 0, 0, 255), Color.FromArgb(255, 0, 255, 0), Color.FromArgb(255, 255, 0, 0)}

        ' Out-of-range factors are clamped to the end colors, so the steps below only see values
        ' strictly between 0 and 1.
        If factor <= 0 Then Return Colors(Colors.GetLowerBound(0))
        If factor >= 1 Then Return Colors(Colors.GetUpperBound(0))
        ' Finds which pair of neighboring colors the factor falls between. With three colors the
        ' range is 2, so factor 0.75 gives floor(1.5) = 1, which is the green-to-red segment.
        Dim index As Integer = Math.Floor((Colors.GetUpperBound(0) - Colors.GetLowerBound(0)) * factor) + Colors.GetLowerBound(0)
        Dim Color1 As Color = Colors(index)
        Dim Color2 As Color
        If index < Colors.GetUpperBound(0) Then
            Color2 = Colors(index + 1)
        Else
            Color2 = Color1
        End If
        ' Offset is the width of one segment in factor units, 0.5 for three colors.
        Dim Offset As Double = 1.0 / (Colors.GetUpperBound(0) - Colors.GetLowerBound(0))
        ' Repeated subtraction leaves the position inside the current segment. For 0.75 this gives
        ' 0.25, and dividing by Offset below rescales it to 0.5.
        While factor >= Offset
            factor -= Offset
        End While
        factor /= Offset
        ' Blends each channel linearly from Color1 toward Color2. For 0.75, red and green are each
        ' 255 * 0.5 = 127.5, converted to an integer on the way into FromArgb, and blue is 0.
        ' Alpha is always 255.
        Return Color.FromArgb(255, Color2.R * factor + Color1.R * (1 - factor), Color2.G * factor + Color1.G * (1 - factor), Color2.B * factor + Color1.B * (1 - factor))
    End Function
    ''' <summary>
    ''' Same blending as the fixed-gradient overload, but over a palette the caller supplies. The
    ''' array is passed ByRef but only read.
    ''' </summary>
    Public Function interpolatedColor(ByVal factor As Double, ByRef colors() As System.Drawing.Color) As System.Drawing.Color
        ' A missing or empty palette yields black, and a one-color palette returns that color for
        ' any factor, so the segment arithmetic below never divides by a zero range.
        If colors Is Nothing Then Return Color.Black
        If colors.Length = 0 Then Return Color.Black
        If colors.Length = 1 Then Return colors(colors.GetLowerBound(0))

        If factor <= 0 Then Return colors(colors.GetLowerBound(0))
        If factor >= 1 Then Return colors(colors.GetUpperBound(0))
        ' With four colors the range is 3. Factor 0.5 gives index floor(1.5) = 1, Offset 1/3, and
        ' a remainder of 0.1667 that rescales to 0.5, which is halfway between colors 1 and 2.
        Dim index As Integer = Math.Floor((colors.GetUpperBound(0) - colors.GetLowerBound(0)) * factor) + colors.GetLowerBound(0)
        Dim Color1 As Color = colors(index)
        Dim Color2 As Color
        If index < colors.GetUpperBound(0) Then
            Color2 = colors(index + 1)
        Else
            Color2 = Color1
        End If
        Dim Offset As Double = 1.0 / (colors.GetUpperBound(0) - colors.GetLowerBound(0))
        While factor >= Offset
            factor -= Offset
        End While
        factor /= Offset
        Return Color.FromArgb(255, Color2.R * factor + Color1.R * (1 - factor), Color2.G * factor + Color1.G * (1 - factor), Color2.B * factor + Color1.B * (1 - factor))
    End Function
    ''' <summary>
    ''' Sets the listed drawing-tool flags to the same value, typically False to leave every tool
    ''' mode. ResetClicks, UseClickedXY and ClickXY are not touched here.
    ''' </summary>
    Public Sub SetPushButtonsTo(ByVal Val As Boolean)
        PushSelect = Val
        PushDraw = Val
        PushErase = Val
        PushSplit = Val
        PushAddFooting = Val
        PushAddWall = Val
        PushAddTieback = Val
        PushAddStrut = Val
        PushAddRaker = Val
        PushAddSlab = Val
        PushAddFixity = Val
        PushAddSpring = Val
        PushAddSurcharge = Val
        PushAddPointLoad = Val
        PushAddWallSurcharge = Val
        PushAddWallLineLoad = Val
        PushExcavate = Val
        PushBackfill = Val
        PushAutodesign = Val
        PushAddBuilding = Val
        PushAddPrescribed = Val
        ' Called after the flags are assigned, whichever value Val had.
        DeepCommandManager.ResetAllCommand()
    End Sub
    ''' <summary>
    ''' Fills MyG from the project bounds. MyG is passed ByRef, and its pens are replaced with new
    ''' instances on every call. X spans Left to Right, Y spans Bottom to Top, and auto-scaling is
    ''' switched on for both axes.
    ''' </summary>
    Public Sub SetDefaultGlobal(ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation) 'MODProject
        With MyG
            .Xmin = MyI.Left
            .Xmax = MyI.Right
            .UseAutoScale = True
            .UseAutoScaleX = True
            .UseAutoScaleY = True
            .Ymax = MyI.Top
            .Ymin = MyI.Bottom
            .XaxisPen = New Pen(Drawing.Color.Black)
            .YaxisPen = New Pen(Drawing.Color.Black)
            .XaxisPen.Width = 1
            .YaxisPen.Width = 1
            .UseAutoScale = True
            .ScaleX = 50
            .ScaleY = 50
            .UseMajorTickX = True
            .UseMinorTickX = True
            .TickSizeX = 10
            .UseMajorTickY = True
            .UseMinorTickY = True
            .TickSizeY = 10
            .UseMajorGridX = False
            .UseMinorGridX = False
            .MajorGridX = 10
            .MinorGridX = 2.5
            .UseMajorGridY = False
            .UseMinorGridY = False
            .MajorGridY = 10
            .MinorGridY = 2.5
            .ReverseX = False
            ' Only the Y axis is marked reversed. The X axis is not.
            .ReverseY = True
            .MajorGridPenX = New Pen(Drawing.Color.DarkGray)
            .MinorGridPenX = New Pen(Drawing.Color.Gray)
            .MajorGridPenX.Width = 1
            .MinorGridPenX.Width = 1
            .MajorGridPenY = New Pen(Drawing.Color.DarkGray)
            .MinorGridPenY = New Pen(Drawing.Color.Gray)
            .MajorGridPenY.Width = 1
            .MinorGridPenY.Width = 1
            ' Axis titles carry the project's length unit label, and the vertical axis is titled
            ' Z.
            .Xtitle = "X (" & MyI.UnitL & ")"
            .Ytitle = "Z (" & MyI.UnitL & ")"
            ' Replaces the fixed grid spacings set above with one tenth of each extent, and the
            ' minor grid is half of that. For Left 0 and Right 50, MajorGridX becomes 5 and
            ' MinorGridX becomes 2.5. Equal bounds would give a spacing of 0.
            .MajorGridX = Math.Round((MyI.Right - MyI.Left) / 10, 3)
            .MajorGridY = Math.Round((MyI.Top - MyI.Bottom) / 10, 3)
            .MinorGridX = Math.Round(.MajorGridX / 2, 3)
            .MinorGridY = Math.Round(.MajorGridY / 2, 3)
            .TickSizeX = 10
            .TickSizeY = 10
            .TickSizeXmin = 5
            .TickSizeYmin = 5
            .ShowLegend = True
            .LegendLocate = 3
        End With
    End Sub 'MODProject
    Public Sub SetDefaultWall(ByRef MyW As Wall, ByVal X As Double, ByVal L As Double, ByVal Ytop As Double, ByVal MyN As Integer) 'MODProject

    End Sub 'MODProject
    ''' <summary>
    ''' Builds a sheet-pile wall with default section, material and diaphragm values. The concrete
    ''' and steel properties come from the first entries of the shared material arrays. nST is the
    ''' highest stage index, so IsActive gets nST + 1 entries, all True.
    ''' </summary>
    Public Sub SetUpDefaultWall(ByRef MyW As Wall, ByRef MyI As ProjectInformation, ByVal nST As Integer)
        Dim UC, UD As Double
        UC = 1
        UD = 1
        ReDim MyW.IsActive(nST)
        Dim ist As Integer
        For ist = 0 To nST
            MyW.IsActive(ist) = True
        Next
        MyW.W = 1
        ' For unit systems at or above UnitedStates, the literal sizes below are scaled by the
        ' ratio of UnitConvert entry 0 to entry UnitSystem - 1. UC scales L and UD scales Dx, and
        ' the wall W value is halved. For the other systems both factors stay 1, so the literals
        ' are used as written.
        If MyI.UnitSystem >= MODprojectInfo.UnitSystemType.UnitedStates Then
            UC = UnitConvert(0).L / UnitConvert(MyI.UnitSystem - 1).L '/ lbs/lbs
            UD = UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
            MyW.W = 0.5
        End If
        MyW.Name = "Wall 1"
        MyW.WallType = MOD_Walls.WallTypeEnum.Sheet
        MyW.S = 1
        MyW.Sact = 1
        MyW.Spass = 1
        MyW.Nd = 200
        MyW.X = 0
        MyW.UsePileOffset = False
        MyW.PileOffset = 0
        MyW.PileOffsetStiffnessFactor = 0.0
        MyW.PileOffsetRigidBehavior = False
        MyW.IsSlave = False
        MyW.Top = 100
        MyW.L = 60
        ' Material properties are copied from index 0 of Concrete, Steel and RebarSteel, so each
        ' of those arrays must hold at least one entry.
        MyW.Econc = Concrete(0).E
        MyW.Fc = Concrete(0).Fc
        MyW.FcTP = Concrete(0).FcTP
        MyW.FyRebar = RebarSteel(0).Ft(0)
        MyW.FySteel = Steel(0).Ft(0)
        MyW.Esteel = Steel(0).E
        MyW.Beam.A = 1
        MyW.Beam.bf = MyI.ConvLD
        MyW.Beam.D = 12 * UD
        MyW.Beam.DES = "CUSTOM"
        MyW.Beam.Ixx = 1
        MyW.Beam.Iyy = 1
        MyW.Beam.k = 2
        MyW.Beam.Sxx = 1
        MyW.Beam.Syy = 1
        MyW.Beam.T = 10
        MyW.Beam.tf = 1
        MyW.Beam.tw = 1
        MyW.Beam.IsBeam = True
        MyW.Beam.IsComposite = False
        MyW.Beam.IsCustom = False
        MyW.Beam.IsFlat = False
        MyW.Beam.IsPipe = False
        ' Depends on Esteel and FySteel having been set above, so these two lines must stay after
        ' those assignments.
        MyW.Beam.E = MyW.Esteel
        MyW.Beam.Fy = MyW.FySteel
        MyW.LxUnbraced_Subgrade = 5
        ' Unbraced length uses the length factor UC, whereas section dimensions below use UD.
        MyW.Lb = Math.Round(3 * UC, 1)
        ' Area scales with the square of the dimension factor, while widths and thicknesses scale
        ' linearly.
        MyW.Sheet.A = Math.Round(10 * UD ^ 2, 1)
        MyW.Sheet.b = Math.Round(24 * UD, 2)
        MyW.Sheet.Country = "USA"
        MyW.Sheet.Designation = "CUSTOM"
        MyW.Sheet.h = Math.Round(24 * UD, 2)
        MyW.Sheet.HotRolled = "HR"
        MyW.Sheet.Interlock = " "
        MyW.Sheet.Ixx = 100
        MyW.Sheet.Manufacturer = " "
        MyW.Sheet.Shape = "Z"
        MyW.Sheet.Sxx = 50
        MyW.Sheet.Sxx = 50
        MyW.Sheet.Tf = Math.Round(0.5 * UD, 2)
        MyW.Sheet.Tw = Math.Round(0.5 * UD, 2)
        MyW.Sheet.W = 1
        MyW.Sheet.Alpha = 45
        ' The diaphragm array is resized to one element before it is reset. The index-0 layer
        ' values written below (AsBot, AsTop, Cbot, Ctop, NRbot, NRtop, RBot, RTop) need those
        ' arrays to hold an element at 0 after SlabResetReinforcementLayers runs.
        ReDim MyW.Diaphragm(0)
        MOD_Slabs.SlabResetReinforcementLayers(MyW.Diaphragm(0), 0, 0)
        MyW.Diaphragm(0).nLtop = 0
        MyW.Diaphragm(0).nLbot = 0

        MyW.Diaphragm(0).UseMultipleLayers = False
        MyW.UseMultipleSlabs = False
        ' One slab section spanning the whole wall. It must follow the assignment of L, so it
        ' takes the value 60.
        ReDim MyW.Lslabsection(0)
        MyW.Lslabsection(0) = MyW.L
        MyW.Diaphragm(0).D = Math.Round(24 * UD, 2)
        MyW.Diaphragm(0).Bf = MyI.ConvLD
        ' Gross area is computed from D and Bf, which are set on the two lines above, and is
        ' rounded to two decimals.
        MyW.Diaphragm(0).A = Math.Round(MyW.Diaphragm(0).D * MyW.Diaphragm(0).Bf, 2)
        MyW.Diaphragm(0).AsBot(0) = 1
        MyW.Diaphragm(0).AsTop(0) = 1
        MyW.Diaphragm(0).Bw = MyI.ConvLD
        MyW.Diaphragm(0).Cbot(0) = Math.Round(3 * UD, 2)
        MyW.Diaphragm(0).Ctop(0) = Math.Round(3 * UD, 2)
        MyW.Diaphragm(0).E = Concrete(0).E
        MyW.Diaphragm(0).Fall = 0
        MyW.Diaphragm(0).Fc = Concrete(0).Fc
        MyW.Diaphragm(0).Fmax = 0
        MyW.Diaphragm(0).Fy = RebarSteel(0).Ft(0)
        MyW.Diaphragm(0).IsRect = True
        MyW.Diaphragm(0).IsCustom = False
        MyW.Diaphragm(0).IsTbeam = False
        ' Ixx uses the web width and depth set above. Iyy uses fixed values of 24 and 12 that are
        ' not scaled by UD.
        MyW.Diaphragm(0).Ixx = Math.Round(I_rect(MyW.Diaphragm(0).Bw, MyW.Diaphragm(0).D), 0)
        MyW.Diaphragm(0).Iyy = Math.Round(I_rect(24, 12), 0)
        MyW.Diaphragm(0).Mmax = 0
        MyW.Diaphragm(0).Name = "CUSTOM"
        MyW.Diaphragm(0).NRbot(0) = 2
        MyW.Diaphragm(0).NRtop(0) = 2
        ' Both bars use entry 6 of Rebars, so that table must have at least seven entries.
        MyW.Diaphragm(0).RBot(0) = Rebars(6)
        MyW.Diaphragm(0).RTop(0) = Rebars(6)
        MyW.Diaphragm(0).Section = "CUSTOM"
        MyW.Diaphragm(0).Tf = Math.Round(24 * UD, 1)
        MyW.Diaphragm(0).Tw = 0
        MyW.Diaphragm(0).W = 0.3
        MyW.DFrictionType = 0
        MyW.DFR = 0
        MyW.adhesionPer = 0.66
        MyW.gConc = Concrete(0).g
        MyW.gSteel = Steel(0).g
        MyW.FcTP = Concrete(0).FcTP
        MyW.UseReinforcement = False
        MyW.UsePlainConcrete = False
        ' All four end restraints, rotation and translation at the top and bottom, start fixed.
        MyW.FIX_ROT_bot = True
        MyW.FIX_ROT_top = True
        MyW.FIX_TR_bot = True
        MyW.FIX_TR_top = True
        MyW.LagPositionUser = 0.0
        MyW.LagIndex_Conc = 0
        MyW.LagIndex_Timber = 0
        MyW.LagType = 0
        MyW.LagPosition = 0
    End Sub

End Module
