Public Class AnalysisJobsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' With Optimize supports and the toe auto-design ticked on the ribbon, the analysis
    ' redesigns the tieback for the forces of the stages, says so in the log and checks the new tieback;
    ' with Optimize wall ticked too (and thickening allowed in the redesign options), the diaphragm
    ' wall takes the required section, thicker, whose concrete check passes, and the log says so.
    <Fact>
    Public Sub J35_AutomaticDesign_InTheAnalysis_ChangesTiebackAndEmbedment()
        EnginesTests.TiebackModel(6)
        Dim W As DeepMainElegant = ModMain.MyMainForm
        ' the toe box is read while the first stage is by the conventional method
        ModMain.DesignSections(0).Stages(0).UseConventional = True
        TestUi.Press(W.CHK_Optimize_Supports)
        TestUi.Press(W.CHK_Toe_AutoDesign)
        TestUi.Press(W.CHK_Optimize_Wall)
        ModMain.DesignSections(0).DEEP_RED(0).WL_SLW_Increase = True
        ModMain.DesignSections(0).Stages(0).UseConventional = False
        Assert.True(ModMain.DesignSections(0).Auto_Redesign_Supports)
        Assert.True(ModMain.DesignSections(0).DEEP_RED(0).Use_Toe_FS)
        Dim TB As Integer = ModMain.DesignSections(0).Supports(0).Index
        Dim Strands As Double = ModMain.Tiebacks(TB).Nstrands
        Dim L0 As Double = ModMain.DesignSections(0).MyWall(0).L
        Dim D0 As Double = ModMain.DesignSections(0).MyWall(0).Diaphragm(0).D
        Dim Log As New TextBox
        ModMain.CalculateALL(ModMain.DesignSections(0), Log, New TextBox, 0, New ProgressBar, 0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Console.WriteLine(Log.Text)
        Console.WriteLine("strands " & Strands & " -> " & ModMain.Tiebacks(TB).Nstrands & ", L " & L0 & " -> " & DS.MyWall(0).L & " STR " & DS.Supports(0).StressCheckSTR(2))
        Assert.NotEqual(Strands, ModMain.Tiebacks(TB).Nstrands)
        Assert.True(DS.MyWall(0).L >= L0)
        Assert.Contains("Automatic design of the supports", Log.Text)
        Assert.True(DS.Supports(0).StressCheckSTR(2) <= 1.0)
        Assert.True(DS.MyWall(0).Diaphragm(0).D > D0)
        Assert.True(ModMain.WallSections(DS.MyWallIndex(0)).Diaphragm(0).D > D0)
        Assert.Contains("Automatic design, wall 0 redesigned to", Log.Text)
        Assert.True(AnalysisTests.MaxAbs(DS.MyWall(0).StressCheck, 2) <= 1.0)
    End Sub

    ' Max |M| of stage 0 of the left wall.
    Private Shared Function MaxMoment(ByRef Wl As ModMain.Wall) As Double
        Dim m As Double = 0
        For i As Integer = 0 To Wl.M.GetUpperBound(0)
            m = Math.Max(m, Math.Abs(Wl.M(i, 0)))
        Next
        Return m
    End Function

    ' Generate refuses a section with no loads; with one line load it makes its two
    ' permutations (unfavorable, favorable), Show lists them and OK keeps an edited name.
    ' Under EC7 DA-1/1 (variable load factors 1.5 and 0), the combination chosen in
    ' CBX_LoadCombs changes the moment of the 3 m cantilever stage.
    <Fact>
    Public Sub J31_LoadCombinations_GeneratedListedChosen_ChangeResults()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(2)
                TestUi.Press(W.BTN_GenerateLCpermutations)
                Assert.Null(LoadCombinations)
                Assert.Contains(TestUi.Messages, Function(M) M.Contains("no loads to combine"))
                Dim DS As DesignSection = ModMain.DesignSections(0)
                For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
                    DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - 3
                Next
                DS.Stages(0).UseSprings = False
                ModMain.DesignSections(0) = DS
                Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
                ModMain.AddNewSurfaceLineLoad(ModMain.DesignSections(0).LineLoads, True, Wl.X - 1, Wl.Top, 50, 0, 0)
                TestUi.Press(W.BTN_GenerateLCpermutations)
                Assert.Equal(1, LoadCombinations.GetUpperBound(0))
                Assert.Equal(2, W.CBX_LoadCombs.Items.Count)
                Assert.Equal(0, LoadCombinations(0).LineLoadFactors(0).Behave)
                Assert.Equal(1, LoadCombinations(1).LineLoadFactors(0).Behave)

                Dim Rows As Integer = -1
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tm.Tick,
                    Sub()
                        Dim F As FRM_LoadCombinations = Application.OpenForms.OfType(Of FRM_LoadCombinations)().FirstOrDefault()
                        If F Is Nothing OrElse Not F.Visible Then Exit Sub
                        Tm.Stop()
                        Rows = F.GRID.Rows.Count
                        F.GRID.Rows(1).Cells(0).Value = "Favorable load"
                        F.BTN_OK.PerformClick()
                        If F.Visible Then F.BTN_Cancel.PerformClick()
                    End Sub
                Tm.Start()
                TestUi.Press(W.BTN_ShowLoadCombinations)
                Tm.Dispose()
                Assert.Equal(2, Rows)
                Assert.Equal("Favorable load", LoadCombinations(1).Name)
                Assert.Equal("1: Favorable load", CStr(W.CBX_LoadCombs.Items(1)))

                TestUi.Press(W.CHK_UseLC)
                TestUi.Press(W.RBTM_SCODE_EUR1)
                Dim Mmax(1) As Double
                For c As Integer = 0 To 1
                    ' the user picks the combination in the list
                    W.CBX_LoadCombs.SelectedIndex = c
                    GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(W.CBX_LoadCombs.Controls.OfType(Of ComboBox)().First(), New Object() {EventArgs.Empty})
                    ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
                    Assert.Equal(c, ModMain.DesignSections(0).LoadCombinationIndex)
                    Mmax(c) = MaxMoment(ModMain.DesignSections(0).MyWall(0))
                Next
                Console.WriteLine("max moment, unfavorable " & Mmax(0) & ", favorable " & Mmax(1))
                Assert.True(Mmax(1) > 0)
                Assert.True(Mmax(0) > Mmax(1) * 1.2)
            End Sub)
    End Sub

    ' Analyze Trench shows the combinations; Add and OK create one for the section shown
    ' and analyse it; FS Tables shows its safety factor table; the table button opens without
    ' a printer.
    <Fact>
    Public Sub J39_TrenchCombination_CreatedAnalysed_FSTablesShown()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(2)
                MOD_SlurryTrench.SLcomb = Nothing
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tm.Tick,
                    Sub()
                        Dim F As FRM_SlurryCombinations = Application.OpenForms.OfType(Of FRM_SlurryCombinations)().FirstOrDefault()
                        If F Is Nothing OrElse Not F.Visible Then Exit Sub
                        Tm.Stop()
                        F.BTN_Add.PerformClick()
                        F.GRID.Rows(0).Cells(5).Value = "11.5"
                        F.BTN_OK.PerformClick()
                        If F.Visible Then F.BTN_Cancel.PerformClick()
                    End Sub
                Tm.Start()
                TestUi.Press(W.BTN_AnalyzeTrench)
                Tm.Dispose()
                Assert.Equal(0, MOD_SlurryTrench.SLcomb.GetUpperBound(0))
                Assert.Equal(11.5, MOD_SlurryTrench.SLcomb(0).Gsl)
                Assert.True(MOD_SlurryTrench.SLcomb(0).SLcombIsCalculated)
                Assert.True(MOD_SlurryTrench.SLcomb(0).FSpanel.Max() > 0)

                TestUi.Press(W.TOG_SLURRY_FS_TABLES)
                Dim T As FRM_TrenchTables = Application.OpenForms.OfType(Of FRM_TrenchTables)().FirstOrDefault()
                Assert.NotNull(T)
                Dim G As DataGridView = CType(CType(T.Controls(0), TabControl).TabPages(0).Controls(0), DataGridView)
                Assert.Equal("Safety factor", CStr(G.Rows(1).Cells(0).Value))
                TestUi.Press(W.TOG_SLURRY_FS_TABLES)
                Assert.Empty(Application.OpenForms.OfType(Of FRM_TrenchTables)())

                TestUi.Press(W.BTN_Trench_TableResults)
                Dim Table As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(F) F.Text = W.BTN_Trench_TableResults.Text)
                Assert.NotNull(Table)
                Table.Close()
            End Sub)
    End Sub

End Class
