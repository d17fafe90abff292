Public Class EnginesTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A project from the shown main window (metric, or US in ft when asked): two soils, the
    ' default wall, one tieback 1.5 m below the top and three stages (Add Stage on the ribbon)
    ' cut 2, 4 and Hexc m on the right, all by the spring (non-linear) method.
    Friend Shared Function TiebackModel(ByVal Hexc As Double, Optional ByVal UnitSystem As Integer = 2) As DesignSection
        Dim W As DeepMainElegant = TestProject.MainWindow(UnitSystem)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim B As Boring = ModBorings.Borings(DS.BoringIndex)
        ReDim Preserve B.EL(2), B.Layers(2), B.OCR(2), B.Ko(2), B.LayerName(2)
        B.EL(2) = DS.MyWall(0).Top - 5
        B.Layers(2) = 2
        B.OCR(2) = 1
        B.Nlayers = 2
        ModBorings.Borings(DS.BoringIndex) = B
        ModMain.DesignSections(0) = DS
        AddNewTieback(ModMain.DesignSections(0).Supports, DS.MyWall(0).X, DS.MyWall(0).Top - 1.5, DS.MyWall(0).X + 10, DS.MyWall(0).Top - 5, 5, ModMain.Tiebacks(0), 0, 0, -1, 1)
        DS = ModMain.DesignSections(0)
        Dim Cut() As Double = {2, 4, Hexc}
        For iST As Integer = 0 To 2
            DS.Stages(iST).UseConventional = False
            DS.Stages(iST).UseSprings = True
            For i As Integer = 0 To DS.Stages(iST).SurfaceR.GetUpperBound(0)
                DS.Stages(iST).SurfaceR(i).Y = DS.MyWall(0).Top - Cut(iST)
            Next
        Next
        ModMain.DesignSections(0) = DS
        Return DS
    End Function

    ' Spring-model engine (ParatieFiles\wgen, PMain, ppara stand-in): CalculateALL writes the
    ' .d (US units: the wall from 100 down to 40 ft at X 0; the tieback not modelled as a wire),
    ' runs the three programs and reads the .XYE back: every stage gets wall displacements
    ' and moments, the tieback its force from the stage it is added; a deeper last cut gives a
    ' larger tieback force and moment in that stage.
    <Fact>
    Public Sub SpringModel_ThreeStagesWithTieback_ResultsFromTheEngine_FollowTheCut()
        TiebackModel(6, 1)
        ModMain.Tiebacks(0).UseWire = False
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(IO.File.Exists(MOD_PARATIE.PARATIE_TemporaryDirectory & "DS0.XYE"))
        For iST As Integer = 0 To 2
            Assert.True(DS.Stages(iST).SpringIsCalculated)
            Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).dx, iST) > 0)
            Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).M, iST) > 0)
        Next
        Assert.Equal(0.0, DS.Supports(0).Fx(0))
        Dim F6 As Double = Math.Abs(DS.Supports(0).Fx(2))
        Dim M6 As Double = AnalysisTests.MaxAbs(DS.MyWall(0).M, 2)
        Assert.True(F6 > Math.Abs(DS.Supports(0).Fx(1)) And Math.Abs(DS.Supports(0).Fx(1)) > 0)

        TiebackModel(8, 1)
        ModMain.Tiebacks(0).UseWire = False
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        DS = ModMain.DesignSections(0)
        Assert.True(DS.Stages(2).SpringIsCalculated)
        Assert.True(Math.Abs(DS.Supports(0).Fx(2)) > F6)
        Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).M, 2) > M6)
    End Sub

    ' Concrete checker (cavr\caver.exe stand-in): CalculateALL writes the concrete wall's .CIN
    ' and .ACT under the concrete code, runs the checker and reads every stage's ratios back from
    ' its .RAT; bars of twice the diameter give a smaller ratio. With the wall's axial load on (all
    ' stages), its .COU envelope gives the wall below the tieback, in compression, nearly the moment
    ' capacity of the unloaded top.
    <Fact>
    Public Sub ConcreteChecker_WallRatiosFromTheRAT_FollowTheBars()
        TiebackModel(6)
        TestUi.AnswerYes()
        TestUi.Press(ModMain.MyMainForm.CHK_IncludeAxial)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(IO.File.Exists(MOD_Caver.CaverTempFilesDirectory & "0-WL0.RAT"))
        Dim R1 As Double = AnalysisTests.MaxAbs(DS.MyWall(0).StressCheck, 2)
        Assert.True(R1 > 0 And R1 < 100)
        Assert.True(DS.MyWall(0).MultL(20, 2) > 0.98 * DS.MyWall(0).MultL(0, 2))

        TiebackModel(6)
        DS = ModMain.DesignSections(0)
        DS.MyWall(0).Diaphragm(0).RTop(0).D *= 2
        DS.MyWall(0).Diaphragm(0).RBot(0).D *= 2
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        DS = ModMain.DesignSections(0)
        Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).StressCheck, 2) < R1 * 0.5)
    End Sub

    ' Slab support check by the concrete checker (GenerateFiles_SlabSupportOneStage, as the
    ' support design calls it): a floor slab checked under job "SP" gets its moment and shear
    ' capacities from the .COU and .RAT; a tieback checked next under the same job name has no
    ' concrete member, so it keeps its own capacities and the slab section keeps its envelope
    ' (nothing is read from the slab's files).
    <Fact>
    Public Sub SlabSupportCheck_TiebackAfterSlabUnderTheSameJob_ReadsNoSlabFiles()
        TiebackModel(6)
        Dim Wl As Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewFloorSlab(ModMain.DesignSections(0).Supports, False, Wl.X + Wl.W, Wl.Top - 3, Wl.X - 20, Wl.Top - 3, 0, ModMain.Slabs(0), 0, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim iSL As Integer = DS.Supports.GetUpperBound(0)
        Assert.Equal(3, DS.Supports(iSL).Type)
        Assert.NotEqual(3, DS.Supports(0).Type)
        For Each i As Integer In {0, iSL}
            DS.Supports(i).IsActive(2) = True
            DS.Supports(i).Fx(2) = 100
            DS.Supports(i).M(2) = 10
            ReDim DS.Supports(i).StressCheckSTR(2)
        Next
        Dim C As New MOD_Caver.CaverConcrete
        Dim Code As MOD_Concrete.ConcreteCode = MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex)
        C.GenerateFiles_SlabSupportOneStage(DS, iSL, ModMain.Concrete, ModMain.RebarSteel, Code, MOD_Caver.CaverTempFilesDirectory, 0, "SP", 2, True, 1.0)
        Assert.True(DS.Supports(iSL).MxULT(2) > 0 And DS.Supports(iSL).VultL(2) > 0)
        Assert.True(ModMain.Slabs(0).Menv.Length > 1)
        ModMain.Slabs(0).Menv = {0.0}
        DS.Supports(0).MxULT(2) = 3
        DS.Supports(0).VultL(2) = 5
        C.GenerateFiles_SlabSupportOneStage(DS, 0, ModMain.Concrete, ModMain.RebarSteel, Code, MOD_Caver.CaverTempFilesDirectory, 0, "SP", 2, True, 1.0)
        Assert.Equal(3.0, DS.Supports(0).MxULT(2))
        Assert.Equal(5.0, DS.Supports(0).VultL(2))
        Assert.Equal({0.0}, ModMain.Slabs(0).Menv)
    End Sub

    ' Steel checker (stlw\steelw.exe stand-in): CalculateALL writes the soldier pile wall's .STW
    ' and .ACT under a steel code, runs the checker and reads every stage's ratios and moment
    ' capacities back from its .ERT; the larger HEB400 gives a smaller ratio and a larger capacity,
    ' and a US project gets the HEB300's moment capacity in kip ft.
    <Fact>
    Public Sub SteelChecker_SoldierPileRatiosFromTheERT_FollowTheSection()
        Dim R(2), Mu(2) As Double
        Dim Sections() As String = {"HEB300", "HEB400", "HEB300"}
        For k As Integer = 0 To 2
            TiebackModel(6, If(k = 2, 1, 2))
            Dim DS As DesignSection = ModMain.DesignSections(0)
            DS.MyWall(0).WallType = 0
            DS.MyWall(0).UseReinforcement = False
            Assert.True(GetSteelBeamFromDataBaseNew(Sections(k), DS.MyWall(0).Beam, ReadMetricSteelMemberDatabase, GeneralInfo.UnitSystem, True))
            DS.MySteelCode = 5
            ModMain.DesignSections(0) = DS
            ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
            DS = ModMain.DesignSections(0)
            Assert.True(IO.File.Exists(MOD_SteelWorld.SteelWorldTempFiles & "0_WL0.ERT"))
            R(k) = AnalysisTests.MaxAbs(DS.MyWall(0).StressCheck, 2)
            Mu(k) = DS.MyWall(0).MultL(0, 2)
        Next
        Assert.True(R(0) > 0 And R(0) < 100)
        Assert.True(R(1) < R(0) And R(1) > 0)
        Assert.True(Mu(1) > Mu(0) And Mu(0) > 0)
        Assert.True(Math.Abs(Mu(2) * 1.356 / Mu(0) - 1) < 0.01)
    End Sub


    ' Spring model with "write temporary files in My Documents" switched off (Settings) after the
    ' temporary folders were set up: the .d is still written where the caller puts it
    ' (PARATIE_TemporaryDirectory & job name), so wgen, PMain and ppara must run in that folder
    ' and every stage gets results. Fails on the original (TempPath empty: setting the working
    ' folder throws) and on the mend as committed (TempPath = program folder: wgen finds no .d).
    <Fact>
    Public Sub SpringModel_TempFilesNotInMyDocuments_EngineStillRuns()
        TiebackModel(6, 1)
        ModMain.Tiebacks(0).UseWire = False
        ModMain.WriteTemporaryFilesInMyDocuments = False
        Try
            ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Finally
            ModMain.WriteTemporaryFilesInMyDocuments = True
        End Try
        Dim DS As DesignSection = ModMain.DesignSections(0)
        For iST As Integer = 0 To 2
            Assert.True(DS.Stages(iST).SpringIsCalculated)
            Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).M, iST) > 0)
        Next
    End Sub

    ' Spring model on a machine whose number format has a decimal comma (Italian), the last
    ' stage seismic (ax 0.15, Wood): the .d handed to the engine writes every number with a decimal
    ' point, the eqk line too, as the engine reads them, and the engine's results read back are
    ' those of a machine with a decimal point.
    <Fact>
    Public Sub SpringModel_DecimalCommaLocale_EngineInputUsesPoints()
        TiebackModel(6, 1)
        ModMain.Tiebacks(0).UseWire = False
        ModMain.DesignSections(0).Stages(2).EQ_Use = True
        ModMain.DesignSections(0).Stages(2).EQ_ax = 0.15
        ModMain.DesignSections(0).Stages(2).EQ_Method = 4
        ModMain.DesignSections(0).Stages(2).EQ_WallIsRigid = False
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim M2 As Double = AnalysisTests.MaxAbs(ModMain.DesignSections(0).MyWall(0).M, 2)
        Dim Kept As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Try
            ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Kept
        End Try
        Dim D As String = IO.File.ReadAllText(MOD_PARATIE.PARATIE_TemporaryDirectory & "DS0.d")
        Assert.Contains("eqk 0.15 ", D)
        Assert.DoesNotMatch("\d,\d", D)
        Assert.Equal(M2, AnalysisTests.MaxAbs(ModMain.DesignSections(0).MyWall(0).M, 2), 6)
    End Sub

    ' In-house steel check, LRFD 2nd (steel code 1), as SteelWall_Mcapacity asks it
    ' (Mall_SteelBeam, no axial load): a W14X90 of Fy 50 has a noncompact flange (bf/2tf 10.2 >
    ' 65/sqrt(50) = 9.19); braced only every 60 ft, past Lr, it must keep a moment capacity, below
    ' the one it has braced every 20 ft (Mux_LRFD_2 set none past Lr: 0, the ratio NaN).
    <Fact>
    Public Sub InHouseSteelCheck_NoncompactBeamPastLr_KeepsMomentCapacity()
        TestProject.MainWindow(1)
        Dim BM As MOD_SteelBeams.SteelBeam
        Assert.True(GetSteelBeamFromDataBaseNew("W14X90", BM, False, 1, True))
        BM.Fy = 50
        BM.E = 29000
        Dim cK As MOD_SteelBeams.Beam_Check
        cK.Kx = 1 : cK.Ky = 1 : cK.CmX = 1 : cK.CmY = 1 : cK.Cb = 1 : cK.AnA = 90
        cK.Lx = 60 : cK.Ly = 60 : cK.Lb = 60
        Dim M60 As Double = MOD_SteelBeams.Mall_SteelBeam(BM, ModMain.SteelCodes(1), cK, 0, 1, 0, 0)
        cK.Lx = 20 : cK.Ly = 20 : cK.Lb = 20
        Dim M20 As Double = MOD_SteelBeams.Mall_SteelBeam(BM, ModMain.SteelCodes(1), cK, 0, 1, 0, 0)
        Assert.True(M60 > 0 And M60 < M20, M60 & " / " & M20)
    End Sub

    ' The spring model's Kp/Ka setup of one layer in one stage, its seismic form, on the clay layer
    ' of a new project analysed undrained (stage mode 1): the constant-volume (Caquot) Kp downhill
    ' and at the boring is the layer's KpCV, as uphill. With multiple codes, the uphill Su note
    ' shows the FS_DriveEarth that divides Su, not FS_RES.
    <Fact>
    Public Sub SpringModelLayerKpKa_SeismicForm_ClayLayerUndrained()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim B As Boring = ModBorings.Borings(DS.BoringIndex)
        Dim sL As Integer = B.Layers(1)
        MODsoils.Soils(sL).IsClay = True
        MODsoils.Soils(sL).Su = 60
        MODsoils.Soils(sL).KpP = 3.0
        MODsoils.Soils(sL).KpCV = 4.5
        Dim ST As Stage = DS.Stages(0)
        ST.UndrainedAnalysis = 1
        ST.SoilCode_Use = False
        ST.UseMultipleCodes = False
        Dim I As MODprojectInfo.ProjectInformation = DS.ProjectInfo
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim GWT As MODwater.GroundWater = DS.Water(0)
        Dim N As Integer = 0, iL As Integer = 1, W As Wall = DS.MyWall(0)
        Dim IsClay, IsUnd, StdM, ActEq, Conv, WarnU, WarnD, CLM, AlphaDR, AlphaR, FrA, FrP, EQ As Boolean
        Dim FRB, FRU, FRD, CEB, CEU, CED, SUBase, SUU, SUD, KPU, KPD, KAU, KAD, KPB, KAB, DFRD, DFRU As Double
        Dim KPcvU, KPcvD, KAcvU, KAcvD, KPcvB, KAcvB, KpPKU, KpPKD, KaPKU, KaPKD, KpPKB, KaPKB As Double
        Dim BetaU, BetaD, Ax, Ay As Double
        Dim sKpU, sKpD, sKaU, sKaD, sSu, sC, sCode As String
        MOD_PARATIE.PARATIE_SetLayerKpKaForStage(N, B, iL, MODsoils.Soils, ST, W, 0, I, Code, DS, GWT, IsClay, IsUnd,
            FRB, FRU, FRD, CEB, CEU, CED, SUBase, SUU, SUD, KPU, KPD, KAU, KAD, KPB, KAB, sKpU, sKpD, sKaU, sKaD, sSu, sC,
            sCode, StdM, DFRD, DFRU, ActEq, Conv, WarnU, WarnD, CLM, KPcvU, KPcvD, KAcvU, KAcvD, KPcvB, KAcvB,
            KpPKU, KpPKD, KaPKU, KaPKD, KpPKB, KaPKB, BetaU, BetaD, AlphaDR, AlphaR, FrA, FrP, EQ, Ax, Ay)
        Assert.True(IsClay And IsUnd)
        Assert.Equal(4.5, KPcvU)
        Assert.Equal(4.5, KPcvD)
        Assert.Equal(4.5, KPcvB)

        ' One user code in the multiple-codes mode: F_Su 1.2, F_DriveEarth 1.25, F_RES 1.5.
        Dim Kept() As MOD_SoilCodes.General_SoilCode = MOD_SoilCodes.UserSoilCodes
        Try
            Dim U As New MOD_SoilCodes.General_SoilCode
            ReDim U.S(0)
            MOD_SoilCodes.Reset_SoilCode(U)
            U.S(0).F_Su = 1.2 : U.S(0).F_DriveEarth = 1.25 : U.S(0).F_RES = 1.5
            MOD_SoilCodes.UserSoilCodes = {U}
            MODsoils.Soils(sL).UseInVariation = True
            ST.UseMultipleCodes = True
            ReDim ST.Mult_Codes(0)
            ST.Mult_Codes(0) = True
            MOD_PARATIE.PARATIE_SetLayerKpKaForStage(N, B, iL, MODsoils.Soils, ST, W, 0, I, Code, DS, GWT, IsClay, IsUnd,
                FRB, FRU, FRD, CEB, CEU, CED, SUBase, SUU, SUD, KPU, KPD, KAU, KAD, KPB, KAB, sKpU, sKpD, sKaU, sKaD, sSu, sC,
                sCode, StdM, DFRD, DFRU, ActEq, Conv, WarnU, WarnD, CLM, KPcvU, KPcvD, KAcvU, KAcvD, KPcvB, KAcvB,
                KpPKU, KpPKD, KaPKU, KaPKD, KpPKB, KaPKB, BetaU, BetaD, AlphaDR, AlphaR, FrA, FrP, EQ, Ax, Ay)
            Assert.Equal(40.0, SUU, 6)
            Assert.Contains("SuUphill= Su_base / (FS_Su x FS_DriveEarth) = 60/(1.2 x 1.25) = 40", sSu)
        Finally
            MOD_SoilCodes.UserSoilCodes = Kept
        End Try
    End Sub

    ' The steel checker's extra ratio file (.ERT) of sheet piles, read by
    ' ReadExtraRatioResults_MultipleSheetPiles: the pile's axial capacity is the smaller one of
    ' its two capacity rows (columns 17-28, / 1000) and its minor axis moment capacity the smaller
    ' one of columns 49-64 (/ 10^6), as ReadExtraRatioResults_OneBeam reads the same rows. A VB
    ' file number belongs to the assembly that opens it, so the file is opened (and closed) under
    ' the program's numbers by the runtime's own open.
    <Fact>
    Public Sub SheetPileRatioFile_GivesAxialAndMinorMomentCapacities()
        Dim Caps As Func(Of Integer, Integer, Integer, String) = Function(P, Mx, My) Space(16) & CStr(P).PadLeft(12) & CStr(Mx).PadLeft(20) & CStr(My).PadLeft(16)
        Dim Ratios As String = Space(16) & "       1" & Space(8) & "       0       0       0       0       0       0"
        Dim L As New List(Of String)
        For i As Integer = 1 To 7 : L.Add("*") : Next
        L.Add("HEAD")
        For i As Integer = 1 To 5 : L.Add("*") : Next
        L.AddRange({Ratios, "*", "*", Caps(500000, 80000000, 30000000), "*", Ratios, "*", "*", Caps(400000, 90000000, 20000000), "*"})
        L.AddRange({"RATIO2".PadRight(24) & "       0", "*", "*"})
        Dim F As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(F, L)
        Dim BM(0) As MOD_SteelBeams.Beam_Check
        Dim Program As Reflection.Assembly = GetType(MOD_SteelWorld.SteelWorld).Assembly
        Dim Hidden As Reflection.BindingFlags = Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic
        GetType(FileSystem).GetMethod("vbIOOpenFile", Hidden).Invoke(Nothing, New Object() {Program, 217, F, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1})
        Try
            Dim SW As New MOD_SteelWorld.SteelWorld
            SW.ReadExtraRatioResults_MultipleSheetPiles(217, 2, BM)
        Finally
            GetType(FileSystem).GetMethod("CloseAllFiles", Hidden, Nothing, {GetType(Reflection.Assembly)}, Nothing).Invoke(Nothing, New Object() {Program})
        End Try
        Assert.Equal(400.0, BM(0).Pa, 6)
        Assert.Equal(80.0, BM(0).MaX, 6)
        Assert.Equal(20.0, BM(0).MaY, 6)
    End Sub

    ' A sand layer (30 deg, Kp 3) of stage 0 with a driving side (the right grade 3 m below the
    ' top), 10 deg of wall friction (type 2), the passive switch on and the active switch off, by
    ' the actual equations: the uphill passive Kp takes the passive switch, so it has the same
    ' 10 deg and the same Kp as the downhill passive Kp, in the seismic form and the stage form.
    <Fact>
    Public Sub LayerKpKa_UphillPassive_TakesThePassiveWallFrictionSwitch()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim B As Boring = ModBorings.Borings(DS.BoringIndex)
        Dim sL As Integer = B.Layers(1)
        MODsoils.Soils(sL).IsClay = False
        MODsoils.Soils(sL).FR = 30
        MODsoils.Soils(sL).KpP = 3.0
        Dim ST As Stage = DS.Stages(0)
        ST.SoilCode_Use = False
        ST.UseMultipleCodes = False
        ST.UseWallFRA = False
        ST.UseWallFRP = True
        For k As Integer = 0 To ST.SurfaceR.GetUpperBound(0)
            ST.SurfaceR(k).Y = DS.MyWall(0).Top - 3
        Next
        Dim I As MODprojectInfo.ProjectInformation = DS.ProjectInfo
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim GWT As MODwater.GroundWater = DS.Water(0)
        Dim N As Integer = 0, iL As Integer = 1, W As Wall = DS.MyWall(0)
        W.DFrictionType = 2 : W.DFR = 10
        Dim IsClay, IsUnd, StdM, Conv, WarnU, WarnD, CLM, AlphaDR, AlphaR, EQ As Boolean
        Dim ActEq As Boolean = True, FrA As Boolean = False, FrP As Boolean = True
        Dim FRB, FRU, FRD, CEB, CEU, CED, SUBase, SUU, SUD, KPU, KPD, KAU, KAD, KPB, KAB, DFRD, DFRU As Double
        Dim KPcvU, KPcvD, KAcvU, KAcvD, KPcvB, KAcvB, KpPKU, KpPKD, KaPKU, KaPKD, KpPKB, KaPKB As Double
        Dim BetaU, BetaD, Ax, Ay, FRcvB, FRcvU, FRcvD, FRpkB, FRpkU, FRpkD As Double
        Dim sKpU, sKpD, sKaU, sKaD, sSu, sC, sCode As String
        MOD_PARATIE.PARATIE_SetLayerKpKaForStage(N, B, iL, MODsoils.Soils, ST, W, 0, I, Code, DS, GWT, IsClay, IsUnd,
            FRB, FRU, FRD, CEB, CEU, CED, SUBase, SUU, SUD, KPU, KPD, KAU, KAD, KPB, KAB, sKpU, sKpD, sKaU, sKaD, sSu, sC,
            sCode, StdM, DFRD, DFRU, ActEq, Conv, WarnU, WarnD, CLM, KPcvU, KPcvD, KAcvU, KAcvD, KPcvB, KAcvB,
            KpPKU, KpPKD, KaPKU, KaPKD, KpPKB, KaPKB, BetaU, BetaD, AlphaDR, AlphaR, FrA, FrP, EQ, Ax, Ay)
        Assert.Equal(10.0, DFRD)
        Assert.Equal(10.0, DFRU)
        Assert.True(KPD > 3.5)
        Assert.Equal(KPD, KPU, 6)

        MOD_PARATIE.PARATIE_SetLayerKpKaForStage(N, B, iL, MODsoils.Soils, ST, W, 0, I, Code, DS, GWT, IsClay, IsUnd,
            FRB, FRU, FRD, CEB, CEU, CED, SUBase, SUU, SUD, KPU, KPD, KAU, KAD, KPB, KAB, sKpU, sKpD, sKaU, sKaD, sSu, sC,
            sCode, StdM, DFRD, DFRU, ActEq, Conv, WarnU, WarnD, CLM, KPcvU, KPcvD, KAcvU, KAcvD, KPcvB, KAcvB,
            KpPKU, KpPKD, KaPKU, KaPKD, KpPKB, KaPKB, FRcvB, FRcvU, FRcvD, FRpkB, FRpkU, FRpkD, "", ST, 0)
        Assert.Equal(10.0, DFRD)
        Assert.Equal(10.0, DFRU)
        Assert.True(KPD > 3.5)
        Assert.Equal(KPD, KPU, 6)
    End Sub

    ' In-house ASD 1989 check of a W10X49 of Fy 50 braced every 5 ft (within Lc): its flange,
    ' bf/2tf = 10/(2 x 0.56) = 8.9, is within 65/sqrt(50) = 9.19, so compact, and the allowable
    ' bending is F1-1, 0.66 Fy = 33 ksi (bf/tf 17.9 would make it slender, at 0.6 Fy).
    <Fact>
    Public Sub InHouseAsdCheck_RolledBeamFlange_IsCompact()
        TestProject.MainWindow(1)
        Dim BM As MOD_SteelBeams.SteelBeam
        Assert.True(GetSteelBeamFromDataBaseNew("W10X49", BM, False, 1, True))
        BM.Fy = 50
        BM.E = 29000
        Dim cK As MOD_SteelBeams.Beam_Check
        cK.Kx = 1 : cK.Ky = 1 : cK.CmX = 1 : cK.CmY = 1 : cK.Cb = 1
        cK.Lx = 5 : cK.Ly = 5 : cK.Lb = 5
        Dim L As MOD_Loads.BeamLoad
        L.Mx = 50
        Dim Result As String = ""
        MOD_SteelBeams.ASD_BeamCheck(BM, ModMain.SteelCodes(0), L, cK, Result)
        Assert.Contains("Section has compact flange", Result)
        Assert.Equal(33.0, cK.Fbx, 6)
    End Sub

    ' In-house ASD 1989 combined check with a small axial load (fa/Fa below 0.15): H1-3, the plain
    ' sum fa/Fa + fbx/Fbx + fby/Fby without Cm or amplification. P 10 on A 10 (fa 1, Fa 20: 0.05)
    ' and Mx 10 kip ft on Sxx 24 (fbx 5, Fbx 20: 0.25) give 0.30 also with CmX 0.6.
    <Fact>
    Public Sub InHouseAsdCheck_SmallAxialLoad_H1_3IsThePlainSum()
        Dim BM As MOD_SteelBeams.SteelBeam
        BM.A = 10 : BM.Sxx = 24 : BM.Syy = 8 : BM.E = 29000 : BM.Fy = 50 : BM.rX = 4 : BM.rY = 2
        Dim cK As MOD_SteelBeams.Beam_Check
        cK.Kx = 1 : cK.Ky = 1 : cK.Lx = 20 : cK.Ly = 20 : cK.CmX = 0.6 : cK.CmY = 0.6
        cK.Fa = 20 : cK.Fbx = 20 : cK.Fby = 20
        Dim C As MOD_SteelCodes.Steel_Code
        Dim EQ As String = ""
        Assert.Equal(0.3, MOD_SteelBeams.Check_SteelBeam_ASD(BM, cK, C, EQ, 10, 10, 0), 6)
        Assert.Equal("fa/Fa<=0.15 ASD H1-3", EQ)
    End Sub

    ' Pipe strut optimization (SteelWorld, the in-house ASD check) with the redesign options'
    ' pipe diameter step at 0: the diameters 6 to 12 in take the default step of 2 in, the
    ' passing pipes are listed and the one picked (the first) comes back, in place of a loop that
    ' never leaves 6 in.
    <Fact>
    Public Sub PipeOptimization_ZeroDiameterStep_TakesTheDefaultStep()
        TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim BM As MOD_SteelBeams.SteelBeam
        BM.IsPipe = True : BM.D = 6 : BM.tP = 0.25
        Dim L As MOD_Loads.BeamLoad
        L.P = 20
        Dim cK As MOD_SteelBeams.Beam_Check
        cK.Kx = 1 : cK.Ky = 1 : cK.CmX = 1 : cK.CmY = 1 : cK.Cb = 1
        cK.Lx = 10 : cK.Ly = 10 : cK.Lb = 10
        Dim Listed As Integer = -1
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tm.Tick,
            Sub()
                Dim F As FRM_OptimizeSlabsSelect = Application.OpenForms.OfType(Of FRM_OptimizeSlabsSelect)().FirstOrDefault()
                If F Is Nothing OrElse Not F.Visible Then Exit Sub
                Tm.Stop()
                Listed = F.LST.Items.Count
                TestUi.Press(F.BTNOk)
            End Sub
        Tm.Start()
        Dim Found As Boolean = New MOD_SteelWorld.SteelWorld().Optimize_Steel_Pipe(BM, L, cK, "", ModMain.SteelCodes(0), False, False, 12, 6, 0, 0.25, 0.5, 0.125, 1, DS.ProjectInfo, 0, 1.0, MOD_SteelWorld.SteelWorldTempFiles, "OPT_SP0")
        Tm.Dispose()
        Assert.True(Found)
        Assert.True(Listed > 3, CStr(Listed))
        Assert.Equal(0.0, BM.D Mod 2, 6)

        ' The in-house twin (steel codes without SteelWorld), with both steps at 0, as well.
        BM.D = 6 : BM.tP = 0.25
        Assert.True(MOD_SteelBeams.Optimize_Steel_Pipe(BM, L, cK, "", ModMain.SteelCodes(0), False, False, 12, 6, 0, 0.25, 0.5, 0, 1, DS.ProjectInfo, 0))
        Assert.Equal("PP6x0.25", BM.DES)
    End Sub

    ' A strut of E 29000 and A 10, in a project of unit factors 1.
    Private Shared Function StrutForTest(ByRef I As MODprojectInfo.ProjectInformation) As MOD_Struts.Strut
        I.ConvLD = 1 : I.ConvE = 1 : I.ConvAE = 1
        Dim S As MOD_Struts.Strut
        S.E = 29000 : S.A = 10
        Return S
    End Function

    ' The strut (L 240, Fo 50, FmaxC 150) pushed to dx 0.12 holds FmaxC; its plastic offset is
    ' what lies beyond the yield elongation 100 x 240 / 290000 = 0.0828, so back at dx 0.10 it
    ' carries 50 + 290000 x (0.10 - 0.0372) / 240 = 125.9.
    <Fact>
    Public Sub StrutResistance_PastFmaxC_PlasticOffsetBeyondTheYieldElongation()
        Dim I As MODprojectInfo.ProjectInformation
        Dim S As MOD_Struts.Strut = StrutForTest(I)
        Dim dP As Double = 0
        Assert.Equal(150.0, MOD_Struts.Strut_R(0, S, 0.12, 0, 50, 240, 150, -150, dP, I), 6)
        Assert.Equal(0.12 - 24000.0 / 290000.0, dP, 9)
        Assert.Equal(50 + 290000.0 * (0.1 - dP) / 240, MOD_Struts.Strut_R(0, S, 0.1, 0, 50, 240, 150, -150, dP, I), 6)
    End Sub

    ' Pushed on from 0.12 to 0.15 it yields again, and the offset grows to 0.15 - 0.0828.
    <Fact>
    Public Sub StrutResistance_SecondYield_PlasticOffsetAddsUp()
        Dim I As MODprojectInfo.ProjectInformation
        Dim S As MOD_Struts.Strut = StrutForTest(I)
        Dim dP As Double = 0
        MOD_Struts.Strut_R(0, S, 0.12, 0, 50, 240, 150, -150, dP, I)
        Assert.Equal(150.0, MOD_Struts.Strut_R(0, S, 0.15, 0, 50, 240, 150, -150, dP, I), 6)
        Assert.Equal(0.15 - 24000.0 / 290000.0, dP, 9)
    End Sub

    ' The displacement for a strut resistance is the inverse of Strut_R: from dx0 1 and plastic
    ' offset 0.01, 125 needs 75 x 240 / 290000 more, and does not yield; 200 (over FmaxC 150)
    ' does, in compression only.
    <Fact>
    Public Sub StrutDisplacement_ForAResistance_InvertsTheResistance()
        Dim I As MODprojectInfo.ProjectInformation
        Dim S As MOD_Struts.Strut = StrutForTest(I)
        Dim C, T As Boolean
        Dim dx As Double = MOD_Struts.Strut_Dx(0, S, 125, 1, 50, 240, 150, -150, 0.01, C, T, I)
        Assert.Equal(1.01 + 75 * 240 / 290000.0, dx, 9)
        Assert.False(C Or T)
        Dim dP As Double = 0.01
        Assert.Equal(125.0, MOD_Struts.Strut_R(0, S, dx, 1, 50, 240, 150, -150, dP, I), 6)
        MOD_Struts.Strut_Dx(0, S, 200, 1, 50, 240, 150, -150, 0.01, C, T, I)
        Assert.True(C)
        Assert.False(T)
    End Sub

    ' The torsion constant of a pipe is its polar moment, twice I: OD 10 and wall 0.5 give
    ' pi/32 x (10^4 - 9^4) = 337.6.
    <Fact>
    Public Sub PipeTorsionConstant_IsThePolarMoment()
        Assert.Equal(2 * MOD_Struts.PipeI(10, 0.5, 4), MOD_Struts.PipeJ(10, 0.5, 3), 3)
    End Sub

    ' Slab stiffness of a plain concrete strip (A 100, no bars, E 3000, L 10 ft): 0.12 in of
    ' shortening carries 0.12 x 100 x 3000 / 120 = 300, and 300 takes it back to 0.12.
    <Fact>
    Public Sub SlabResistanceAndDisplacement_PlainConcreteArea()
        Dim SL As MOD_Slabs.Slab
        SL.A = 100 : SL.E = 3000 : SL.Fmax = 1000
        SL.AsTop = {0.0} : SL.AsBot = {0.0}
        Assert.Equal(300.0, MOD_Slabs.Slab_R(0, 0.12, SL, 10, 10, 0), 6)
        Assert.Equal(0.12, MOD_Slabs.Slab_Dx(0, 300, SL, 10, 10, 0), 9)
    End Sub

    ' The active wedge search of the wedge Ka (ActiveWedgeForce_AtXZ, behind the GEN WEDGES
    ' command) on the layer lines of a new project (ground 0, water 5 down, 30 deg soil), on the
    ' right of the wall.
    Private Shared Function WedgeSearch(ByVal Depth As Double) As Func(Of MODsoils.Soil(), Tuple(Of Double, Double(), Double))
        TestProject.MainWindow(2)
        Dim LL As New ModBorings.SurfaceLine
        LL.GenerateFromDSAndBorings(ModBorings.Borings(ModMain.DesignSections(0).BoringIndex), ModMain.DesignSections(0), 0, 0.0, True)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim N As Integer = 0, Side As Integer = 1
        Dim W As Wall = DS.MyWall(0)
        Dim GWT As MODwater.GroundWater = DS.Water(0)
        Dim X As Double = DS.Stages(0).SurfaceR(0).X, Z As Double = W.Top - Depth
        Return Function(Soils)
                   Dim Xw(), Zw(), F(), Fcv(), Fpk() As Double
                   Dim Xc, Zc, FcvMax, FpkMax As Double
                   Dim R As Double = MOD_PARATIE.ActiveWedgeForce_AtXZ(N, W, Side, GWT, X, Z, DS.Stages(0), DS.Stages(0), DS, Soils, Code,
                       Xw, Zw, F, Xc, Zc, True, False, Fcv, Fpk, FcvMax, FpkMax)
                   Return Tuple.Create(R, Xw, X)
               End Function
    End Function

    ' 8 down, with the project's soils it gives a wedge force; given a soil list without them,
    ' the failing soil lookup reaches the caller, which shows it, instead of coming back as a
    ' wedge force of 0.
    <Fact>
    Public Sub ActiveWedgeForce_SoilLookupFails_ErrorReachesTheCaller()
        Dim Wedge As Func(Of MODsoils.Soil(), Tuple(Of Double, Double(), Double)) = WedgeSearch(8)
        Assert.True(Wedge(MODsoils.Soils).Item1 > 0)
        Assert.ThrowsAny(Of Exception)(Function() Wedge(New MODsoils.Soil() {}))
    End Sub

    ' 3 down, above the water: the trial wedges reach the ground from 1.25 x 3 x tan(45 - 30/2)
    ' out, in steps of 2% of the depth, to 0.75 x 3 x tan(30) (the Rankine range on the depth
    ' below the ground), and the largest force is positive.
    <Fact>
    Public Sub ActiveWedgeForce_AboveTheWater_RangeFollowsTheDepthBelowTheGround()
        Dim R As Tuple(Of Double, Double(), Double) = WedgeSearch(3)(MODsoils.Soils)
        Dim T As Double = 3 * Math.Tan(Math.PI / 6)
        Assert.True(R.Item1 > 0)
        Assert.Equal(1.25 * T, R.Item2.First() - R.Item3, 6)
        Assert.InRange(R.Item2.Last() - R.Item3, 0.75 * T - 0.000001, 0.75 * T + 0.06)
    End Sub

    ' A passive slip line (Rx_Pass_NEW) steeper than 90 deg - phi: 5 down over 1 across (79 deg)
    ' in soils of phi 35 deg and some cohesion. The mechanism fails on its first slice, so the
    ' result is 0 with MyDIR -1, with the clay passes on (and their cv and peak results) as
    ' without them.
    <Fact>
    Public Sub PassiveResultant_SlipLineTooSteep_ClayPassesStopAsTheMainPass()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        For k As Integer = 0 To MODsoils.Soils.GetUpperBound(0)
            MODsoils.Soils(k).IsClay = False
            MODsoils.Soils(k).FR = 35
            MODsoils.Soils(k).c = 10
        Next
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim B As Boring = ModBorings.Borings(DS.BoringIndex)
        Dim W As Wall = DS.MyWall(0)
        Dim GWT As MODwater.GroundWater = DS.Water(0)
        Dim X As Double = DS.Stages(0).SurfaceR(0).X
        Dim Y As Double = DS.Stages(0).SurfaceR(0).Y - 5
        Dim U As Integer = DS.ProjectInfo.UnitSystem
        For Each Clay As Boolean In {False, True}
            Dim Dir, DirCv, DirPk As Integer
            Dim Cv, Pk As Double
            Dim R As Double = MOD_PARATIE.Rx_Pass_NEW(0, W, GWT, 1, Y, X, X + 1, DS.Stages(0), DS.Stages(0), B, 0, 0.1, 0, Dir, U, MODsoils.Soils, Code, DS,
                False, Clay, Cv, Pk, DirCv, DirPk)
            Assert.Equal(0.0, R)
            Assert.Equal(-1, Dir)
            If Clay Then
                Assert.Equal(0.0, Cv)
                Assert.Equal(-1, DirCv)
                Assert.Equal(0.0, Pk)
                Assert.Equal(-1, DirPk)
            End If
        Next
    End Sub

    ' Paratie strip surcharges (PAR_SURCHARGES_TO_STRIP) of a surface surcharge 2 to 8 left of
    ' the wall on all three stages, when the driving side changes between stages: the strip is
    ' written, 2 from the wall and 6 wide, for the stages driven from the left only, whichever
    ' side the last stage has.
    <Fact>
    Public Sub StripSurcharges_DrivingSideChangesByStage_StripOnTheLeftDrivenStages()
        Dim Window As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(Window.BTN_Stage_Add)
        TestUi.Press(Window.BTN_Stage_Add)
        ModMain.DesignSections(0).StageCur = 0
        ModMain.DesignSections(0).Surcharges = Nothing
        Dim X0 As Double = ModMain.DesignSections(0).MyWall(0).X
        Dim Top As Double = ModMain.DesignSections(0).MyWall(0).Top
        ModMain.AddNewSurfaceSurcharge(ModMain.DesignSections(0).Surcharges, X0 - 8, Top, X0 - 2, Top, 10, 0, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim B As Boring = ModBorings.Borings(DS.BoringIndex)
        ' The STRIP lines only; the load factor notes come before them.
        Dim Strips As Func(Of Integer(), String()) = Function(Sides) CStr(MOD_PARATIE.PAR_SURCHARGES_TO_STRIP(DS.Surcharges, DS.Stages, DS.MyWall(0), 0, "W1", -1, -1, DS, 0, B,
            MODsoils.Soils, Sides, "")).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(L) Not L.StartsWith("*")).ToArray()
        Dim S() As String = Strips({-1, -1, 1})
        Assert.Single(S)
        Assert.StartsWith("STRIP W1 1 2 2 6 ", S(0))
        S = Strips({1, -1, -1})
        Assert.Single(S)
        Assert.StartsWith("STRIP W1 2 3 2 6 ", S(0))
    End Sub

    ' The spring model's support definitions (PAR_GEN_SUPPORTS) of a tieback whose rebar material
    ' is not in the material list: the error reaches the caller (which shows "Error generating .d
    ' file") instead of a list without the tieback. As a helical anchor, the support is written
    ' from its own section in either orientation, and its VARIABLE line follows its own wire flag.
    <Fact>
    Public Sub SupportDefinitions_MissingMaterialFails_HelicalAnchorFromItsOwnSection()
        Dim Window As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(Window.BTN_Stage_Add)
        ModMain.DesignSections(0).StageCur = 0
        Dim X0 As Double = ModMain.DesignSections(0).MyWall(0).X
        Dim Top As Double = ModMain.DesignSections(0).MyWall(0).Top
        AddNewTieback(ModMain.DesignSections(0).Supports, X0, Top - 1.5, X0 + 10, Top - 5, 5, ModMain.Tiebacks(0), 0, 0, -1, 1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim SP() As Support = DS.Supports
        Dim k As Integer = SP.GetUpperBound(0)
        SP(k).Index = 0
        Dim Mats() As String = Enumerable.Range(0, 100).Select(Function(j) "M" & j).ToArray()
        Dim NoMats() As String = {}
        Dim Gen As Func(Of Integer, String(), String) = Function(T, MRS) MOD_PARATIE.PAR_GEN_SUPPORTS(SP, T, "W1", {"A1"}, {k}, {0}, "MAT", 2, DS.ProjectInfo,
            Mats, Mats, MRS, "E", Mats, "", DS)
        Assert.Contains("WIRE A1 W1 ", Gen(0, Mats))
        Assert.ThrowsAny(Of Exception)(Function() Gen(0, NoMats))

        SP(k).IsHelicalAnchor = True
        ' A new project keeps the tieback sections' wire flag, so both flags are put back.
        Dim KeptH As Boolean = ModMain.HelicalAnchors(0).MyTB.UseWire, KeptT As Boolean = ModMain.Tiebacks(0).UseWire
        Try
            ModMain.HelicalAnchors(0).MyTB.UseWire = True
            ModMain.Tiebacks(0).UseWire = False
            Assert.Contains("*Helical anchor support", Gen(0, Mats))
            Assert.Contains("*Helical anchor support", Gen(1, Mats))
            Assert.Equal("", MOD_PARATIE.PAR_GenerateVariableFor_SingleSupport(1, "A1", 0, 1, SP(k), ""))
            ModMain.HelicalAnchors(0).MyTB.UseWire = False
            ModMain.Tiebacks(0).UseWire = True
            Assert.StartsWith("VARIABLE A1 ", MOD_PARATIE.PAR_GenerateVariableFor_SingleSupport(1, "A1", 0, 1, SP(k), ""))
        Finally
            ModMain.HelicalAnchors(0).MyTB.UseWire = KeptH
            ModMain.Tiebacks(0).UseWire = KeptT
        End Try
    End Sub
End Class
