Public Class ResultsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A new US project through File > New (default wall, boring, one stage); Setup first sets
    ' options from the ribbon of the shown window. Then, as AnalysisTests does: conventional
    ' analysis only, no supports or structural design, stage i cut Hexc + 5 i below the wall top,
    ' the water table far below the tip (with Tieback, one tieback 2 ft below the top); CalculateALL.
    Private Shared Function Analyse(ByVal Hexc As Double, Optional ByVal Setup As Action(Of DeepMainElegant) = Nothing, Optional ByVal Tieback As Boolean = False) As DesignSection
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        If Setup IsNot Nothing Then Setup(W)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Supports = Nothing
        If Tieback Then
            ModMain.DesignSections(0) = DS
            ReDim ModMain.Tiebacks(0)
            ModMain.AddNewTieback(ModMain.DesignSections(0).Supports, DS.MyWall(0).X, DS.MyWall(0).Top - 2, DS.MyWall(0).X + 10, DS.MyWall(0).Top - 6, 5, ModMain.Tiebacks(0), 0, 0, -1, 0)
            DS = ModMain.DesignSections(0)
        End If
        For k As Integer = 0 To DS.Stages.GetUpperBound(0)
            DS.Stages(k).UseConventional = True
            DS.Stages(k).UseSprings = False
            For i As Integer = 0 To DS.Stages(k).SurfaceR.GetUpperBound(0)
                DS.Stages(k).SurfaceR(i).Y = DS.MyWall(0).Top - Hexc - 5 * k
            Next
            DS.Water(0).Z(k) = DS.MyWall(0).Top - 1000
            DS.Water(0).Zexc(k) = DS.MyWall(0).Top - 1000
        Next
        ModMain.DesignSections(0) = DS
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Return ModMain.DesignSections(0)
    End Function

    ' Earthquake switched on from the ribbon, Mononobe-Okabe, 0.2 g: the stage moment and
    ' the tieback force are larger than without; a non-number for the acceleration leaves it at 0.2.
    <Fact>
    Public Sub Seismic_MononobeRaisesMomentAndTiebackForce()
        Dim DS As DesignSection = Analyse(15, Nothing, True)
        Dim M0 As Double = AnalysisTests.MaxAbs(DS.MyWall(0).M, 0)
        Dim F0 As Double = Math.Abs(DS.Supports(0).Fx(0))
        DS = Analyse(15,
            Sub(W)
                TestUi.Press(W.CHK_UseSeismic)
                TestUi.Press(W.RBTM_EQ_Mononobe)
                W.RTXT_EQ_Ax.Text = "0.2"
                W.RTXT_EQ_Ax.Text = "x"
                GetType(DeepMainElegant).GetMethod("RTXT_EQ_Ax_KeyDown", TestProject.AllInstance).Invoke(W, New Object() {W.RTXT_EQ_Ax, New KeyEventArgs(Keys.Enter)})
            End Sub, True)
        Assert.True(DS.Stages(0).EQ_Use)
        Assert.Equal(5, DS.Stages(0).EQ_Method)
        Assert.Equal(0.2, DS.Stages(0).EQ_ax)
        Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).M, 0) > M0)
        Assert.True(F0 > 0 And Math.Abs(DS.Supports(0).Fx(0)) > F0)
    End Sub

    ' The seismic dialog opened from the ribbon on a stage with a stored custom wall height
    ' (Italian code R from factors) and ended with OK keeps that height, not the wall length.
    <Fact>
    Public Sub Seismic_DialogOkKeepsTheCustomWallHeight()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim DS As DesignSection = ModMain.DesignSections(0)
                DS.Stages(0).EQ_UseCustomHwall = True
                DS.Stages(0).EQ_Hwall = 12.5
                ModMain.DesignSections(0) = DS
                Assert.NotEqual(12.5, DS.MyWall(0).L)
                TestUi.PressWithDialog(Of FRM_SeismicNew)(W.RBTN_EQ_EditParatie, Sub(F) TestUi.Press(F.BTN_ok))
                Assert.True(ModMain.DesignSections(0).Stages(0).EQ_UseCustomHwall)
                Assert.Equal(12.5, ModMain.DesignSections(0).Stages(0).EQ_Hwall)
            End Sub)
    End Sub

    ' The basal and toe factors of safety are computed for the stage with the ribbon
    ' toggles on (as a new project has them); the basal toggle switched off, the basal factor is
    ' not computed, and the rotation toggle off stores the stage's choice.
    <Fact>
    Public Sub ToeAndBasal_ComputedOnlyWhenSwitchedOn()
        Dim ST As Stage = Analyse(15).Stages(0)
        Assert.True(ST.FS_BasalIsCalculated)
        Assert.Equal(3.324, ST.FS_BasalStability, 3)
        Assert.Equal(3.191, ST.ToeFS, 3)
        ST = Analyse(15, Sub(W)
                             TestUi.Press(W.TOG_BasalFS)
                             TestUi.Press(W.TOG_ToeFS_Rotation)
                         End Sub).Stages(0)
        Assert.False(ST.Calculate_BasalFS)
        Assert.False(ST.FS_BasalIsCalculated)
        Assert.False(ST.Use_FS_ROT)
    End Sub

    ' The moment diagram opened from the ribbon holds the computed moments of the stage,
    ' one point a wall node, against elevation.
    <Fact>
    Public Sub MomentDiagram_HoldsStageMoments()
        Dim DS As DesignSection = Analyse(15)
        TestUi.Press(TestProject.MainWindow(1).RibbonButtonForcesMoments)
        Assert.Empty(Application.OpenForms.OfType(Of FRM_ResultDiagram_new)())
        DS = Analyse(15)
        TestUi.Press(ModMain.MyMainForm.RibbonButtonForcesMoments)
        Dim F As FRM_ResultDiagram_new = Application.OpenForms.OfType(Of FRM_ResultDiagram_new)().Single()
        Try
            Dim C As ZedGraph.CurveItem = F.Graph.GraphControl.GraphPane.CurveList(0)
            Assert.Equal(DS.MyWall(0).M.GetUpperBound(0) + 1, C.Points.Count)
            Dim Mmax As Double = 0
            For i As Integer = 0 To C.Points.Count - 1
                Mmax = Math.Max(Mmax, Math.Abs(C.Points(i).X))
            Next
            Assert.Equal(AnalysisTests.MaxAbs(DS.MyWall(0).M, 0), Mmax, 1)
            Assert.Equal(DS.MyWall(0).Top, C.Points(0).Y)
        Finally
            F.Close()
        End Try
    End Sub

    ' The Clough displacement diagram and the cost by stage diagram opened from the ribbon are
    ' drawn on the window's graph, which keeps them once shown: the stage point and the three FS
    ' curves, and the five cost curves.
    <Fact>
    Public Sub CloughAndCostDiagrams_DrawnOnTheGraph()
        TestUi.RunSta(
            Sub()
                Analyse(15, Sub(W) ModMain.DesignSections(0).Stages(0).UseCost = True)
                Dim Main As DeepMainElegant = ModMain.MyMainForm
                Dim Counts As New List(Of Integer)
                For Each B As Control In {Main.RibbonButtonCloughDx, Main.RibbonButtonCostVsStage}
                    TestUi.Press(B)
                    Dim F As FRM_ResultDiagram_new = Application.OpenForms.OfType(Of FRM_ResultDiagram_new)().Single()
                    Counts.Add(F.Graph.GraphControl.GraphPane.CurveList.Count)
                    F.Close()
                Next
                For Each F As FRM_ResultDiagram In Application.OpenForms.OfType(Of FRM_ResultDiagram)().ToList()
                    F.Close()
                Next
                Assert.Equal({4, 5}, Counts.ToArray())
            End Sub)
    End Sub

    ' The diagram window opened from the ribbon offers its six diagram groups by name; Stability and
    ' its type "Toe FS: minimum" chosen by name draw the minimum toe factor of each stage (two
    ' stages), not the first type's (hydraulic heave) curve.
    <Fact>
    Public Sub DiagramWindow_DrawsTheDiagramChosenByName()
        Dim DS As DesignSection = Analyse(15, Sub(W) TestUi.Press(W.BTN_Stage_Add))
        Dim Main As DeepMainElegant = ModMain.MyMainForm
        Dim F As FRM_Diagrams = Nothing
        Try
            TestUi.Press(Main.RBTN_ShowDiagrams)
            F = Application.OpenForms.OfType(Of FRM_Diagrams)().Single()
            Assert.Equal(New String() {"Wall", "Wall elements", "Ground surface", "Stability", "Supports", "Clough 1989"}, F.boxDiagram.Items.Cast(Of String)().ToArray())
            F.boxDiagram.SelectedIndex = F.boxDiagram.Items.IndexOf("Stability")
            F.boxType.SelectedIndex = F.boxType.Items.IndexOf("Toe FS: minimum")
            Application.DoEvents()
            Assert.Equal("Minimum toe factor of safety", F.graph.GraphTitle)
            Dim C As ZedGraph.CurveItem = F.graph.GraphControl.GraphPane.CurveList.Single()
            Assert.Equal(2, C.Points.Count)
            For k As Integer = 0 To 1
                Assert.Equal(k, C.Points(k).X)
                Assert.Equal(DS.Stages(k).ToeFS, C.Points(k).Y, 6)
            Next
            Assert.NotEqual(DS.Stages(0).ToeFS, DS.Stages(1).ToeFS)
        Finally
            If F IsNot Nothing Then F.Close()
        End Try
    End Sub

    ' The summary page opened from the ribbon lists one row a stage with the computed
    ' maximum moment of the stage (two stages, the second cut deeper).
    <Fact>
    Public Sub SummaryPage_OneRowPerStageWithMaxMoment()
        TestUi.RunSta(
            Sub()
                Dim DS As DesignSection = Analyse(15, Sub(W) TestUi.Press(W.BTN_Stage_Add))
                Dim Rows As New List(Of String)
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tm.Tick,
                    Sub()
                        Dim F As FRM_SummaryPage = Application.OpenForms.OfType(Of FRM_SummaryPage)().FirstOrDefault()
                        If F Is Nothing OrElse Not F.Visible Then Exit Sub
                        Tm.Stop()
                        Try
                            For Each R As DataGridViewRow In F.DGV_WallVsStage.Rows
                                Rows.Add(CStr(R.Cells(0).Value))
                            Next
                        Finally
                            F.Close()
                        End Try
                    End Sub
                Tm.Start()
                TestUi.Press(ModMain.MyMainForm.RBTN_ShowSummary)
                Tm.Dispose()
                Assert.Equal(2, Rows.Count)
                For i As Integer = 0 To 1
                    Assert.Equal(AnalysisTests.MaxAbs(DS.MyWall(0).M, i), Math.Abs(CDbl(Rows(i))), 2)
                Next
                Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).M, 1) > AnalysisTests.MaxAbs(DS.MyWall(0).M, 0))
            End Sub)
    End Sub

    ' Copy Screen of the section view's menu and the ribbon's Copy item list (Wall) put their
    ' drawing on the clipboard in place of what was there (Mono's clipboard keeps no bitmap to
    ' read back) without an error; File > Print goes through PrintDocument and, with no printer
    ' here, reports that the view could not be printed.
    <Fact>
    Public Sub CopyAndPrint_TheSectionView()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim F As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
                Dim Before As Integer = TestUi.Messages.Count
                Clipboard.SetText("before")
                F.MNU_CopyScreen.PerformClick()
                Assert.False(Clipboard.ContainsText())
                Clipboard.SetText("before")
                W.CBX_DrawItemToGraphics.SelectedIndex = 0
                Assert.False(Clipboard.ContainsText())
                Assert.Equal(Before, TestUi.Messages.Count)
                TestUi.Press(W.ButtonPrint)
                SyncLock TestUi.Messages
                    Assert.Contains("The view could not be printed:" & vbNewLine & "No printers are installed.", TestUi.Messages.Last())
                End SyncLock
            End Sub)
    End Sub

    ' The results table opened from the ribbon at the second of two stages (the second cut
    ' deeper) shows the wall results of that stage, not those of stage 0.
    <Fact>
    Public Sub ResultsTable_ShowsTheCurrentStage()
        TestUi.RunSta(
            Sub()
                Dim DS As DesignSection = Analyse(15, Sub(W) TestUi.Press(W.BTN_Stage_Add))
                ModMain.DesignSections(0).StageCur = 1
                Dim Stage As Integer = -1
                Dim PerUL As Boolean
                Dim Cells As New List(Of String)
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tm.Tick,
                    Sub()
                        Dim F As FRM_TableResults = Application.OpenForms.OfType(Of FRM_TableResults)().FirstOrDefault()
                        If F Is Nothing OrElse Not F.Visible Then Exit Sub
                        Tm.Stop()
                        Try
                            Stage = F.CBX_StageN.SelectedIndex
                            PerUL = F.CHK_PerUL.Checked
                            For Each R As DataGridViewRow In F.DGR.Rows
                                For Each C As DataGridViewCell In R.Cells
                                    Cells.Add(CStr(C.Value))
                                Next
                            Next
                        Finally
                            F.Close()
                        End Try
                    End Sub
                Tm.Start()
                TestUi.Press(ModMain.MyMainForm.RBTN_Results_Tables)
                Tm.Dispose()
                Dim Expected As New List(Of String)
                Dim T(,) As String = Nothing
                ModMain.GenerateWallResultsTable(DS.MyWall(0), 1, T, DS.ProjectInfo, PerUL, True, True, DS.Stages(1).EQ_Use)
                For c As Integer = 2 To T.GetUpperBound(1)
                    For r As Integer = 1 To T.GetUpperBound(0)
                        Expected.Add(If(T(r, c) = "", " ", T(r, c)))
                    Next
                Next
                Assert.Equal(1, Stage)
                Assert.True(Cells.Count > 0)
                Assert.Equal(Expected, Cells)
            End Sub)
    End Sub


    ' The support dialog of a floor slab with results at stage 0 shows its left and right shear
    ' capacities (VultL 11, VultR 22) each in its own box.
    <Fact>
    Public Sub SlabSupportDialog_ShowsLeftAndRightShearCapacity()
        TestUi.RunSta(
            Sub()
                TestProject.MainWindow(1)
                Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
                ModMain.AddNewFloorSlab(ModMain.DesignSections(0).Supports, True, Wl.X + Wl.W, Wl.Top - 2, Wl.X + 20, Wl.Top - 2, 0, ModMain.Slabs(0), 0, 0)
                Dim N As Integer = ModMain.DesignSections(0).Supports.GetUpperBound(0)
                ModMain.DesignSections(0).Supports(N).ResultsExist(0) = True
                ModMain.DesignSections(0).Supports(N).VultL(0) = 11
                ModMain.DesignSections(0).Supports(N).VultR(0) = 22
                Dim Shown() As String = Nothing
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tm.Tick,
                    Sub()
                        Dim F As FRM_ModSupport = Application.OpenForms.OfType(Of FRM_ModSupport)().FirstOrDefault()
                        If F Is Nothing OrElse Not F.Visible Then Exit Sub
                        Tm.Stop()
                        Shown = {F.TXT_VcapL.Text, F.TXT_VCapR.Text}
                        F.Close()
                    End Sub
                Tm.Start()
                Dim Changed As Boolean
                Dim Frm As New FRM_ModSupport(N, 0, 0, Changed)
                Tm.Dispose()
                Assert.Equal({"11", "22"}, Shown)
            End Sub)
    End Sub

    ' Richards-Shi at 0.55 g on the new project's 30 deg soil: the acceleration angle
    ' atan(0.55) = 28.8 deg is below the friction angle, so the method runs and loads the wall.
    <Fact>
    Public Sub Seismic_RichardsShiAcceptsAnAccelerationBelowTheFrictionAngle()
        SyncLock TestUi.Messages
            TestUi.Messages.Clear()
        End SyncLock
        Dim DS As DesignSection = Analyse(15,
            Sub(W)
                TestUi.Press(W.CHK_UseSeismic)
                TestUi.Press(W.RBTM__EQ_RichardsShi)
                W.RTXT_EQ_Ax.Text = "0.55"
                GetType(DeepMainElegant).GetMethod("RTXT_EQ_Ax_KeyDown", TestProject.AllInstance).Invoke(W, New Object() {W.RTXT_EQ_Ax, New KeyEventArgs(Keys.Enter)})
            End Sub)
        Assert.Equal(1, DS.Stages(0).EQ_Method)
        Assert.Equal(0.55, DS.Stages(0).EQ_ax)
        SyncLock TestUi.Messages
            Assert.DoesNotContain(TestUi.Messages, Function(m) m.Contains("outside permissible limits"))
        End SyncLock
        Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).EQI, 0) > 0)
    End Sub
End Class
