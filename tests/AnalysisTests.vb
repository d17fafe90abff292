Public Class AnalysisTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A new US-unit project through the program's File > New (default sheet-pile wall, the
    ' default boring of one soil, one stage), analysed by the conventional method only, without
    ' supports or structural design, with the ground on the right of the wall excavated Hexc
    ' below the wall top: a cantilever wall, one excavation stage.
    Private Function CantileverSection(ByVal Hexc As Double) As DesignSection
        TestProject.MainWindow(1)
        ModMain.DesignSections(0).DoNotPerformStructuralDesign = True
        ModMain.DesignSections(0).Supports = Nothing
        ' conventional analysis only; the ground on the right is cut Hexc below the wall top
        ModMain.DesignSections(0).Stages(0).UseConventional = True
        ModMain.DesignSections(0).Stages(0).UseSprings = False
        For i As Integer = 0 To ModMain.DesignSections(0).Stages(0).SurfaceR.GetUpperBound(0)
            ModMain.DesignSections(0).Stages(0).SurfaceR(i).Y = ModMain.DesignSections(0).MyWall(0).Top - Hexc
        Next
        ' water table far below the wall tip
        ModMain.DesignSections(0).Water(0).Z(0) = ModMain.DesignSections(0).MyWall(0).Top - 1000
        ModMain.DesignSections(0).Water(0).Zexc(0) = ModMain.DesignSections(0).MyWall(0).Top - 1000
        Return ModMain.DesignSections(0)
    End Function

    Friend Shared Function MaxAbs(ByVal A(,) As Double, ByVal iST As Integer) As Double
        Dim m As Double = 0
        For i As Integer = 0 To A.GetUpperBound(0)
            m = Math.Max(m, Math.Abs(A(i, iST)))
        Next
        Return m
    End Function

    ' CalculateALL on the cantilever section fills the wall moments, shears and displacements of
    ' the stage and its toe factor of safety, and marks stage and section calculated; a deeper cut
    ' gives a larger maximum moment.
    <Fact>
    Public Sub Cantilever_OneExcavation_FillsResults_DeeperCutLargerMoment()
        CantileverSection(15)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(DS.IsCalculated)
        Assert.True(DS.Stages(0).IsCalculated)
        Dim M15 As Double = MaxAbs(DS.MyWall(0).M, 0)
        Assert.True(M15 > 0)
        Assert.True(MaxAbs(DS.MyWall(0).VI, 0) > 0)
        Assert.True(MaxAbs(DS.MyWall(0).dx, 0) > 0)
        Assert.True(DS.Stages(0).ToeFS > 0 And DS.Stages(0).ToeFS < 100)

        CantileverSection(20)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        DS = ModMain.DesignSections(0)
        Assert.True(DS.Stages(0).IsCalculated)
        Assert.True(MaxAbs(DS.MyWall(0).M, 0) > M15)
    End Sub


    ' Metric slab rules: the shrinkage ratio of a 420 MPa bar is 0.108 over its strength in
    ' ksi (a 400 MPa bar stays at 0.002), and a bottom-face redesign that finds no layout for
    ' a moment far too large leaves the slab's covers, steel and depth as they were.
    <Fact>
    Public Sub MetricSlab_ShrinkageRatio_AndFailedRedesignKeepsTheSlab()
        TestProject.MainWindow(2)
        Dim Smax As Double
        Assert.Equal(0.108 / (420.0 * 0.145), MOD_Concrete.ShrinkageReinforcementRatio(0, 420.0, 30.0, 2, Smax), 4)
        Assert.Equal(0.002, MOD_Concrete.ShrinkageReinforcementRatio(0, 400.0, 30.0, 2, Smax), 6)
        Dim S As Slab
        CopySlab(ModMain.Slabs(0), S)
        S.D = 20 : S.Bf = 100 : S.Bw = 100 : S.Ctop(0) = 5 : S.Cbot(0) = 5
        S.RTop(0) = MOD_Concrete.Rebars(12) : S.RBot(0) = MOD_Concrete.Rebars(12)
        S.AsTop(0) = 3.0 : S.AsBot(0) = 3.0 : S.NRtop(0) = 2 : S.NRbot(0) = 2
        Dim FS As Double = 1.5, Lu As Double = 3
        Assert.False(MOD_Concrete.Redesign_WallSlab_Bottom(S, 10000000.0, 10, FS, Lu, MOD_Concrete.Rebars, 10, 20, 5, False, 40, 5, ModMain.DesignSections(0).MyInfo, ModMain.Concrete))
        Assert.Equal(5.0, S.Ctop(0), 6)
        Assert.Equal(5.0, S.Cbot(0), 6)
        Assert.Equal(3.0, S.AsTop(0), 6)
        Assert.Equal(3.0, S.AsBot(0), 6)
        Assert.Equal(20.0, S.D, 6)
    End Sub

    ' A full flow net under the cantilever section, with a uniform area surcharge on the retained
    ' side (left of the wall): its stress goes to the grid columns left of the wall, not to those
    ' right of it.
    <Fact>
    Public Sub FullFlowNet_SurchargeLeftOfWall_StressesOnlyTheLeftColumns()
        Dim DS As DesignSection = CantileverSection(15)
        DS.Water(0).Mode(0) = 3
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 5
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 20
        Dim Kept() As MOD_Surcharges.UniformAreaSurcharge = MOD_Surcharges.UniformAreaSurcharges
        Try
            MOD_Surcharges.UniformAreaSurcharges = {New MOD_Surcharges.UniformAreaSurcharge(0, 0, DS.MyWall(0).X - 10, DS.MyWall(0).Y, {DS.MyWall(0).Top}, 1, 1.0, "Q")}
            ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
            DS = ModMain.DesignSections(0)
            Dim Pw(,) As MODwater.GroundWaterPoint = DS.Stages(0).Pwp
            Dim qLeft As Double = 0, qRight As Double = 0
            For i As Integer = 0 To Pw.GetUpperBound(0)
                For j As Integer = 0 To Pw.GetUpperBound(1)
                    If Pw(i, j).X < DS.MyWall(0).X Then qLeft += Pw(i, j).qZ
                    If Pw(i, j).X > DS.MyWall(0).X + DS.MyWall(0).W Then qRight += Pw(i, j).qZ
                Next
            Next
            Assert.True(qLeft > 0)
            Assert.Equal(0.0, qRight)
        Finally
            MOD_Surcharges.UniformAreaSurcharges = Kept
        End Try
    End Sub

    ' After the analysis of a 15 ft cantilever, the unsupported length at a wall node above the cut
    ' is the wall top minus the node's elevation, fraction included (2.4, not 2), and the node's
    ' own elevation, passed by reference, is left as it was.
    <Fact>
    Public Sub UnsupportedLength_AtAFractionalNode_KeepsTheFraction()
        CantileverSection(15)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim k As Integer = 1
        W.EL(k) = W.Top - 2.4
        Dim Lu As Double = ModMain.Lu_Wall_At_I_wSupports(0, W, New ModMain.Support() {}, DS.Stages, W.EL(k), 0.0, 0, True)
        Assert.Equal(W.Top - 2.4, W.EL(k), 9)
        Assert.Equal(2.4, Lu, 6)
    End Sub

    ' A slab support active from the first stage, with 5 of top and 3 of bottom steel (metric,
    ' free length 10, ties factor 1.5): the stage's slab rebar weight is both faces' steel times
    ' the length, the factor and 0.000785 t per cm2 and m, and its material cost follows.
    <Fact>
    Public Sub SlabCost_RebarWeightCountsTopAndBottomSteel()
        TestProject.MainWindow(2)
        Dim Kept As Slab
        CopySlab(ModMain.Slabs(0), Kept)
        Try
            ModMain.Slabs(0).AsTop(0) = 5.0
            ModMain.Slabs(0).AsBot(0) = 3.0
            Dim SP(0) As ModMain.Support
            SP(0).Type = 3
            SP(0).IsActive = New Boolean() {True}
            SP(0).Index = 0
            SP(0).Lfree = 10
            Dim C As New MOD_COST.COST
            C.C_SLB.Mties = 1.5
            C.C_SLB.R_MAT = 1000
            C.C_SLB.Conventional = True
            Dim STC As New MOD_COST.StageCost
            Dim MyI As MODprojectInfo.ProjectInformation = ModMain.DesignSections(0).ProjectInfo
            MyI.UnitSystem = 2
            MOD_COST.CostCalc_Slabs(1, 1, SP, STC, C, 0, MyI)
            Assert.Equal((5.0 + 3.0) * 10 * 1.5 * 0.000785, STC.Qslab_Wrebar, 9)
            Assert.Equal(STC.Qslab_Wrebar * 1000, STC.Cslab_MAT_Rebar, 9)
        Finally
            ModMain.Slabs(0) = Kept
        End Try
    End Sub

    ' The springs' soil strengths of a stage in undrained mode 2 (initial short term - long term)
    ' under a code (XP P 94, case 0: F_C 1.25): the clay, not flagged undrained, is drained there,
    ' so its c is divided by F_C as in mode 0, on the four springs of a node, from the boring of
    ' one layer and of two, for all stages and for one stage, and from custom layer lines.
    <Fact>
    Public Sub SpringStrengths_ClayNotUndrainedInMode2_CohesionFactoredAsInMode0()
        CantileverSection(15)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim Fc As Double = MOD_SoilCodes.SoilCodes(5).S(0).F_C
        Assert.True(Fc > 1)
        DS.Stages(0).SoilCode_Use = True
        DS.Stages(0).SoilCode_Index = 5
        DS.Stages(0).SoilCode_Case = 0
        DS.Stages(0).UseMultipleCodes = False
        Dim B As Boring = ModBorings.Borings(DS.BoringIndex)
        For Each sL As Integer In {B.Layers(1), 2}
            MODsoils.Soils(sL).IsClay = True
            MODsoils.Soils(sL).IsUndrained = False
            MODsoils.Soils(sL).UseInVariation = True
            MODsoils.Soils(sL).c = 0.2
        Next
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim Expected As Double = 0.2 * DS.ProjectInfo.ConvC / Fc
        For nL As Integer = 1 To 2
            Dim Bn As Boring = B
            If nL = 2 Then
                ReDim Preserve Bn.EL(2), Bn.Layers(2), Bn.OCR(2), Bn.Ko(2), Bn.LayerName(2)
                Bn.EL(2) = DS.MyWall(0).Top - 5
                Bn.Layers(2) = 2
                Bn.OCR(2) = 1
                Bn.Nlayers = 2
            End If
            Dim LL As New ModBorings.SurfaceLine
            LL.GenerateFromDSAndBorings(Bn, DS, 0, 0.0, True)
            For Job As Integer = 0 To 3
                For Each Mode As Integer In {0, 2}
                    DS.Stages(0).UndrainedAnalysis = Mode
                    Dim W As Wall = DS.MyWall(0)
                    Select Case Job
                        Case 0 : ModMain.SetUp_SoilSpringStrengths_BASE(Bn, W, DS.Stages, DS.Water(0), MODsoils.Soils, Code, DS, False, 0)
                        Case 1 : ModMain.SetUp_SoilSpringStrengthsOneStage_BASE(0, Bn, W, DS.Stages(0), DS.Water(0), MODsoils.Soils, Code, DS, 0)
                        Case 2 : ModMain.SetUp_SoilSpringStrengthsCustomLayerLines(Bn, W, DS.Stages, DS.Water(0), MODsoils.Soils, Code, DS, False, 0)
                        Case 3 : ModMain.SetUp_SoilSpringStrengthsOneStage_CustomLine(0, Bn, W, DS.Stages(0), DS.Water(0), MODsoils.Soils, Code, DS, 0)
                    End Select
                    For Each c As Double In {W.SpLI(1).c(0), W.SpLJ(1).c(0), W.SpRI(1).c(0), W.SpRJ(1).c(0)}
                        Assert.True(Math.Abs(c - Expected) < 0.000000001, "layers " & nL & ", job " & Job & ", mode " & Mode & ": c " & c & " <> " & Expected)
                    Next
                Next
            Next
        Next
    End Sub

    ' Pier supports of a retaining wall, two alike at X 0 and 2 under a net moment of 100 and no
    ' axial load: with the driving side balanced (0) the moment is shared between them as with
    ' the left side (-1), -50 and +50, not lost.
    <Fact>
    Public Sub PierReactions_BalancedSide_ShareTheMoment()
        TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim Kept() As MOD_Struts.Strut = ModMain.Struts
        Try
            Dim P As MOD_Struts.Strut = Kept(0)
            P.A = 10 : P.E = 29000
            ModMain.Struts = {P}
            For Each Side As Integer In {-1, 0}
                Dim R As MOD_RT_WALL.RT_Wall
                R.y = {0.0} : R.Th = 2
                Dim SP(1) As ModMain.Support
                For k As Integer = 0 To 1
                    SP(k).Type = 2 : SP(k).Angle = 90 : SP(k).Index = 0 : SP(k).WallIndex = 0
                    SP(k).X = 2 * k : SP(k).Z = -5 : SP(k).S = 1 : SP(k).Lfree = 20
                    SP(k).IsActive = {True} : SP(k).IsPrestressed = {False}
                    SP(k).Fx = {0.0} : SP(k).FxST = {0.0} : SP(k).ResultsExist = {False}
                Next
                Dim Code As New MOD_SoilCodes.General_SoilCode
                Dim Cap, FXg, DXg As Double
                Dim D As Integer = Side
                Try
                    ' (the pier lateral loads that follow need a whole retaining wall)
                    MOD_RT_WALL.Calculate_PierType_SupportReactions(0, R, DS.MyWall(0), DS, DS.Stages(0), ModBorings.Borings(DS.BoringIndex), MODsoils.Soils, Code, SP, 100.0, 0.0, FXg, DXg, D, 0, 1, DS.Water(0), Cap, False)
                Catch ex As Exception
                End Try
                Assert.Equal(-50.0, SP(0).Fx(0), 6)
                Assert.Equal(50.0, SP(1).Fx(0), 6)
            Next
        Finally
            ModMain.Struts = Kept
        End Try
    End Sub

    ' A strip surcharge of 10 over a retaining wall's top line (not at the base) reaches the
    ' line's points in a stage numbered beyond the line's point count (stage 7, six points).
    <Fact>
    Public Sub RetainingWallSurcharge_LateStage_ReachesTheTopLine()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim Ground As Double = ModMain.Y_Surface(0, W.X - 3, DS.Stages(0), W)
        Dim R As MOD_RT_WALL.RT_Wall
        ReDim R.RL(0)
        R.RL(0).np = 5
        ReDim R.RL(0).xp(5), R.RL(0).yp(5), R.RL(0).IsAtBot(5), R.RL(0).IsKey(5)
        For i As Integer = 0 To 5
            R.RL(0).xp(i) = W.X - 5 + 0.8 * i
            R.RL(0).yp(i) = Ground
        Next
        MOD_RT_WALL.Redim_RT_Line(R.RL(0), 7)
        Dim S As New ModMain.Surcharge
        S.IsSurface = True
        S.IsActive = Enumerable.Repeat(True, 8).ToArray()
        S.X = {W.X - 6, W.X - 0.5}
        ReDim S.Z(1, 7), S.qZ(1, 7), S.qX(1, 7)
        For k As Integer = 0 To 7
            S.Z(0, k) = Ground : S.Z(1, k) = Ground
            S.qZ(0, k) = 10 : S.qZ(1, k) = 10
        Next
        DS.Surcharges = {S}
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        MOD_RT_WALL.Calc_RT_Wall_Sur(7, R, W, W.X, W.Top, DS.Stages(0), DS.Water(0), ModBorings.Borings(DS.BoringIndex), 2, MODsoils.Soils, DS, Code)
        Assert.Equal(10.0, R.RL(0).qy(0, 7), 6)
    End Sub

    ' Two line loads of 10 on the ground at the same X over the heel of the default retaining
    ' wall, both active in the stage: the wall's restraint lines take 20 in all, and still 20
    ' when the stage's line loads are placed a second time.
    <Fact>
    Public Sub RetainingWallLineLoads_SameSegment_Add()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim R As MOD_RT_WALL.RT_Wall
        MOD_RT_WALL.Set_Default_RTwall(R, W, DS.ProjectInfo)
        MOD_RT_WALL.Redim_RT_Wall_Param(R, 0)
        Dim L(1) As ModMain.LineLoad
        For k As Integer = 0 To 1
            L(k).IsActive = {True} : L(k).X = R.x(1) + 5
            L(k).Z = {ModMain.Y_Surface(0, L(k).X, DS.Stages(0), W)} : L(k).Pz = {10.0}
        Next
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        For Pass As Integer = 1 To 2
            MOD_RT_WALL.Calc_RT_Wall_QyLineLoads(0, R, DS.Stages(0), W, L, Code)
            Dim Total As Double = 0
            For j As Integer = 0 To R.RL.GetUpperBound(0)
                For i As Integer = 0 To R.RL(j).np
                    Total += R.RL(j).QLy(i, 0)
                Next
            Next
            Assert.Equal(20.0, Total, 6)
        Next
    End Sub

    ' A wall element reaching below the wall bottom (five elevations from the third node above
    ' the bottom, where the wall has three): the element still takes its share of the wall's
    ' axial load (10 at every node), not left out by an error on the moments.
    <Fact>
    Public Sub WallElementBelowWallBottom_TakesItsAxialShare()
        CantileverSection(15)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim iel As Integer = W.EL.GetUpperBound(0)
        For j As Integer = 0 To iel
            W.P(j, 0) = 10
        Next
        Dim E As New MOD_WallElements.WallElement
        E.IsActive = {True} : E.WallProperty = {0} : E.WallIndex = 0
        E.Top = W.EL(iel - 2) : E.Bottom = W.EL(iel) - 1
        E.ResetResultElements(4, 0)
        E.DistributeBaseWallMomentsToElements(W, 0, {E}, ModMain.WallSections, 0, DS.ProjectInfo, True, True)
        Assert.True(E.P(0, 0) > 0 And E.P(0, 0) <= 10)
    End Sub

    ' A stage where the wall itself is off and its one active element starts 4 below the wall
    ' top (nodes every 1 from the top at 10): the springs of every node above the element top
    ' are switched off, and the node at that top keeps only its J springs.
    <Fact>
    Public Sub WallElementTopBelowWallTop_SpringsAboveItAllOff()
        Dim W As ModMain.Wall
        W.Top = 10 : W.IsActive = {False}
        W.EL = {10.0, 9, 8, 7, 6, 5}
        ReDim W.SpLI(5), W.SpLJ(5), W.SpRI(5), W.SpRJ(5)
        For i As Integer = 0 To 5
            W.SpLI(i).IsActive = {True} : W.SpLJ(i).IsActive = {True}
            W.SpRI(i).IsActive = {True} : W.SpRJ(i).IsActive = {True}
        Next
        Dim E As New MOD_WallElements.WallElement
        E.IsActive = {True} : E.WallIndex = 0 : E.Top = 6
        E.DeactivateWallSpringsAboveCurrentWallTop(0, W, {E}, 0)
        For i As Integer = 0 To 5
            Assert.Equal(i > 4, W.SpLI(i).IsActive(0))
            Assert.Equal(i > 4, W.SpRI(i).IsActive(0))
            Assert.Equal(i > 3, W.SpLJ(i).IsActive(0))
            Assert.Equal(i > 3, W.SpRJ(i).IsActive(0))
        Next
    End Sub

    ' The resisting face's stress on a retaining wall's shear key (faces at the wall X and X + 1,
    ' 2 ft deep, below a 6 ft base 10 ft under the wall top) in stage 0 with the driving side Side.
    Private Shared Function ShearKeyResisting(ByVal Side As Integer, ByVal ST As Stage, ByVal Soils() As MODsoils.Soil) As Double
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim Y0 As Double = W.Top - 10
        Dim R As MOD_RT_WALL.RT_Wall
        R.B = 6
        R.x = {W.X - 2, W.X + 4, W.X + 4, W.X + 1, W.X + 1, W.X, W.X, W.X - 2}
        R.y = {Y0, Y0, Y0 - 2, Y0 - 2, Y0 - 4, Y0 - 4, Y0 - 2, Y0 - 2}
        ReDim R.RL(1)
        For f As Integer = 0 To 1
            R.RL(f).np = 2
            R.RL(f).xp = {W.X + f, W.X + f, W.X + f}
            R.RL(f).yp = {Y0 - 2, Y0 - 3, Y0 - 4}
            R.RL(f).IsKey = {True, True, True}
            R.RL(f).IsAtBot = {False, False, False}
            MOD_RT_WALL.Redim_RT_Line(R.RL(f), 0)
        Next
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        MOD_RT_WALL.Calculate_ShearKeyStresses(0, R, ST, Soils, DS.Water(0), W, Code, Side, ModBorings.Borings(DS.BoringIndex), DS, 1, False)
        ' the right face resists when the left side drives, the left face otherwise
        Return R.RL(If(Side < 0, 1, 0)).sxi(2, 0)
    End Function

    ' US units, a soil of 30 degrees: its cohesion (200) raises the passive stress on the key's
    ' resisting face by the same amount whichever side drives; Ko x M (1.5) gives 1.5 times plain
    ' Ko and Kp / FS (2) half of plain Kp there, not nothing or a negative stress.
    <Fact>
    Public Sub ShearKey_ResistingFace_CohesionUnitsAndResistanceOptions()
        CantileverSection(5)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim Soils() As MODsoils.Soil = CType(MODsoils.Soils.Clone(), MODsoils.Soil())
        Dim L As Integer = ModBorings.Borings(DS.BoringIndex).Layers(1)
        Soils(L).FR = 30
        Dim ST As Stage = DS.Stages(0)
        ST.EQ_Use = False : ST.UseWallFRP = False : ST.Resist_UseCaquot = False : ST.Resist_UseLancellotta = False
        ST.Resist_Kp = False : ST.Resist_Ko = False : ST.Resist_Ko_Custom = False : ST.Resist_KpMult = False
        Dim Rise(1) As Double
        For Each Side As Integer In {-1, 1}
            ST.Resist_Kp = True
            Soils(L).c = 0
            Dim Kp As Double = ShearKeyResisting(Side, ST, Soils)
            Soils(L).c = 200
            Rise((Side + 1) \ 2) = ShearKeyResisting(Side, ST, Soils) - Kp
            Soils(L).c = 0
            ST.Resist_Kp = False
            ST.Resist_KpMult = True : ST.Resist_KpDIV = 2
            Assert.True(Kp > 0)
            Assert.Equal(Kp / 2, ShearKeyResisting(Side, ST, Soils), 9)
            ST.Resist_KpMult = False
            ST.Resist_Ko = True
            Dim Ko As Double = ShearKeyResisting(Side, ST, Soils)
            ST.Resist_Ko = False
            ST.Resist_Ko_Custom = True : ST.Resist_Ko_M = 1.5
            Assert.True(Ko > 0)
            Assert.Equal(1.5 * Ko, ShearKeyResisting(Side, ST, Soils), 9)
            ST.Resist_Ko_Custom = False
        Next
        Assert.True(Rise(0) > 0)
        Assert.Equal(Rise(0), Rise(1), 9)
    End Sub

    ' The beam solution of a retaining wall's stem in the cantilever section (cut 15 ft, analysed
    ' first), its base at the cut, with one tieback 5 ft below that base: the stem stands as a
    ' cantilever fixed at its base, with the moments, shears and deflections it has when the
    ' tieback sits at the base itself, and the tieback takes no force (no index error).
    <Fact>
    Public Sub RetainingWallBeam_SupportBelowTheStemBase_StemIsACantilever()
        CantileverSection(15)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.RT_Wal = New MOD_RT_WALL.RT_Wall(0) {}
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim iStem As Integer = W.iExc(0)
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim Results As New List(Of Double())
        Dim Fx As New List(Of Double)
        For Each Z As Double In {W.EL(iStem), W.EL(iStem) - 5}
            Dim SP(0) As ModMain.Support
            SP(0).Type = 1 : SP(0).Angle = 15 : SP(0).WallIndex = 0 : SP(0).Z = Z : SP(0).S = 1
            SP(0).WallIndexEnd = -1 : SP(0).IsActive = {True} : SP(0).Fx = {0.0} : SP(0).FxST = {0.0} : SP(0).FxEND = {0.0}
            Dim ST As Stage = DS.Stages(0)
            Dim Echo As String = "", Space As String = ""
            ModMain.FEM_Solution_Fixed_RT_wall(0, W, ST, SP, DS.Water(0), ModBorings.Borings(DS.BoringIndex), -1, 1, iStem, 1, 0, DS, Code, 0, False, 1.0, Echo, Space)
            Dim Res As New List(Of Double)
            For i As Integer = 0 To W.Nd
                Res.AddRange({W.M(i, 0), W.VI(i, 0), W.dx(i, 0)})
            Next
            Results.Add(Res.ToArray())
            Fx.Add(SP(0).Fx(0))
        Next
        Assert.True(Math.Abs(Fx(0)) > 0)
        Assert.Equal(0.0, Fx(1))
        Assert.True(MaxAbs(W.M, 0) > 0)
        For k As Integer = 0 To Results(0).GetUpperBound(0)
            Assert.Equal(Results(0)(k), Results(1)(k), 9)
        Next
    End Sub

End Class
