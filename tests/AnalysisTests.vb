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

End Class
