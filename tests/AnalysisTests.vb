Public Class AnalysisTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A new project as CreateNewProject sets it up (US units, default sheet-pile wall, the default
    ' boring of one soil, one stage), analysed by the conventional method only, with the ground on
    ' the right of the wall excavated Hexc below the wall top: a cantilever wall, one excavation
    ' stage.
    Private Function CantileverSection(ByVal Hexc As Double) As DesignSection
        Dim DS As DesignSection
        Dim Unit As Integer = 1
        ModMain.SetNewUnitConversions(ModMain.UnitConvert)
        MODprojectInfo.ResetProjectInfo(DS.MyInfo, Unit)
        MODprojectInfo.ResetProjectInfo(DS.ProjectInfo, Unit)
        MODprojectInfo.GeneralInfo = DS.MyInfo
        ModMain.SetDefaultGlobal(DS.GlobalXY, DS.MyInfo)
        DS.ProjectInfo = DS.MyInfo
        DS.Name = "Base model"
        DS.UseRightWall = False
        DS.UseCustomLineMode = False
        DS.OptionNoTension = True
        DS.DoNotPerformStructuralDesign = True
        MOD_Materials.SetDefaultMaterials(Unit)
        MODsoils.ResetSoils(MODprojectInfo.GeneralInfo)
        ModBorings.ResetBorings()
        ModBorings.Borings(1).X = 50
        MOD_Concrete.SetUpUSrebars(MODprojectInfo.GeneralInfo.UnitSystem)
        MOD_Concrete.SetUpDesignCodes()
        MOD_SoilCodes.Set_DefaultSoilCodes(MOD_SoilCodes.SoilCodes)
        MOD_SoilCodes.Reset_SoilCode(MOD_SoilCodes.UserSoilCodes)
        ReDim DS.MyWall(0)
        ReDim DS.RT_Wal(0)
        ReDim DS.Surfaces(0)
        ReDim DS.Surfaces(0).Px(0)
        ReDim DS.Surfaces(0).Pz(0)
        ReDim DS.DEEP_RED(0)
        MOD_Concrete.SetDefaultConcreteCodes()
        ModMain.SetUpDefaultWall(DS.MyWall(0), MODprojectInfo.GeneralInfo, 0)
        ' model limits around the default wall (top 100 ft, 60 ft long), as the template sets them
        DS.ProjectInfo.Left = -60
        DS.ProjectInfo.Right = 60
        DS.ProjectInfo.Top = 110
        DS.ProjectInfo.Bottom = 20
        DS.MyInfo = DS.ProjectInfo
        ModBorings.DetermineSurface(DS.Surfaces(0), True, DS.MyWall(0), DS.GlobalXY, DS.MyInfo, ModBorings.Borings)
        ModBorings.DetermineLayers(DS.Surfaces, True, DS.MyWall(0), DS.GlobalXY, DS.MyInfo, ModBorings.Borings)
        ModMain.SetUpDefaultStages(DS.Stages, DS.Nstages, DS)
        ReDim DS.Water(0)
        MODwater.ResetWater(DS.Water, DS, MODprojectInfo.GeneralInfo)
        ModMain.SetDefaultSupports(DS.Supports, DS.Nstages, DS)
        DS.Supports = Nothing
        ReDim DS.SlopeSR(0)
        MOD_SlopeStabl.DefaultSlopeSearch(DS.SlopeSR(0), DS)
        DS.BoringIndex = 1
        ' conventional analysis only; the ground on the right is cut Hexc below the wall top
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - Hexc
        Next
        ' water table far below the wall tip
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        ReDim ModMain.DesignSections(0)
        ModMain.DesignSections(0) = DS
        Return DS
    End Function

    Private Function MaxAbs(ByRef A(,) As Double, ByVal iST As Integer) As Double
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

End Class
