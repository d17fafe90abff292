Public Class ModelInputTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Runs a box's Validating as the focus change does; True when the box refuses its text.
    Private Shared Function Refused(ByVal C As Control) As Boolean
        Dim e As New System.ComponentModel.CancelEventArgs
        GetType(Control).GetMethod("OnValidating", TestProject.AllInstance).Invoke(C, New Object() {e})
        If Not e.Cancel Then GetType(Control).GetMethod("OnValidated", TestProject.AllInstance).Invoke(C, New Object() {EventArgs.Empty})
        Return e.Cancel
    End Function

    ' File > New sets up one section of one stage with the default soils and boring and the
    ' wall of its unit system: US in feet and pcf, metric in metres and kN/m3.
    <Fact>
    Public Sub NewProject_InEachUnitSystem()
        TestProject.MainWindow(1)
        For Each U As Object() In {New Object() {1, "ft", 60.0, 120.0}, New Object() {2, "m", 15.0, 18.84}}
            TestProject.NewProject(CInt(U(0)))
            Dim DS As DesignSection = ModMain.DesignSections(0)
            Assert.Equal(0, ModMain.DesignSections.GetUpperBound(0))
            Assert.Equal(0, DS.Stages.GetUpperBound(0))
            Assert.Equal(CInt(U(0)), DS.ProjectInfo.UnitSystem)
            Assert.Equal(CStr(U(1)), DS.MyInfo.UnitL)
            Assert.Equal(CDbl(U(2)), DS.MyWall(0).L)
            Assert.Equal(7, MODsoils.Soils.GetUpperBound(0))
            Assert.Equal(CDbl(U(3)), MODsoils.Soils(1).gt)
            Assert.Equal(1, ModBorings.Borings.GetUpperBound(0))
            Assert.Equal(1, DS.BoringIndex)
        Next
    End Sub

    ' The boring editor adds a second boring with two layers; a second layer above the
    ' first is refused, and after OK the section uses the new boring.
    <Fact>
    Public Sub Borings_SecondBoringWithTwoLayers()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim nB As Integer = ModBorings.Borings.GetUpperBound(0)
                Dim StillOpen As Boolean = False
                TestUi.PressWithDialog(Of LayerData)(W.btnBorings,
                    Sub(F)
                        TestUi.Press(F.BTN_AddBoring)
                        F.TXT_Name.Text = "B-2"
                        TestUi.Press(F.BTN_AddLayer)
                        F.DGR.Rows(1).Cells(0).Value = "105"
                        TestUi.Press(F.BTNOk)
                        StillOpen = F.Visible
                        F.DGR.Rows(1).Cells(0).Value = "90"
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.True(StillOpen)
                Dim B As ModBorings.Boring = ModBorings.Borings(nB + 1)
                Assert.Equal("B-2", B.Name)
                Assert.Equal(2, B.Nlayers)
                Assert.Equal(100.0, B.EL(1))
                Assert.Equal(90.0, B.EL(2))
                Assert.Equal(nB + 1, ModMain.DesignSections(0).BoringIndex)
            End Sub)
    End Sub

    ' The ribbon level boxes move the left and right ground surface of the current stage;
    ' a non-number typed in the left box leaves the surface where it was.
    <Fact>
    Public Sub GroundSurface_LevelBoxes()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        Dim ST As Stage
        W.RTXT_SurfaceEL_EL.Text = "98"
        W.RTXT_SurfaceEL_R.Text = "85"
        ST = ModMain.DesignSections(0).Stages(0)
        Assert.True(ST.SurfaceL.All(Function(P) P.Y = 98))
        Assert.True(ST.SurfaceR.All(Function(P) P.Y = 85))
        W.RTXT_SurfaceEL_EL.Text = "abc"
        GetType(DeepMainElegant).GetMethod("RTXT_SurfaceEL_EL_KeyDown", TestProject.AllInstance).Invoke(W, New Object() {W.RTXT_SurfaceEL_EL, New KeyEventArgs(Keys.Enter)})
        ST = ModMain.DesignSections(0).Stages(0)
        Assert.True(ST.SurfaceL.All(Function(P) P.Y = 98))
    End Sub

    ' The water dialog stores the level and unit weight for all stages; a negative unit
    ' weight is refused.
    <Fact>
    Public Sub Water_LevelAndUnitWeightForAllStages()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                TestUi.Press(W.BTN_Stage_Add)
                Dim NegativeRefused As Boolean = False
                TestUi.PressWithDialog(Of WaterData)(W.btnWater,
                    Sub(F)
                        F.TXTgw.Text = "-62.4"
                        NegativeRefused = Refused(F.TXTgw)
                        F.TXTgw.Text = "64"
                        Assert.False(Refused(F.TXTgw))
                        F.TXBhydrostaticWater.Text = "93"
                        Assert.False(Refused(F.TXBhydrostaticWater))
                        F.RB_PrestALL.Checked = True
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.True(NegativeRefused)
                Dim Wt As MODwater.GroundWater = ModMain.DesignSections(0).Water(0)
                Assert.Equal(64.0, Wt.g)
                Assert.Equal(New Double() {93, 93}, Wt.Z)
            End Sub)
    End Sub

    ' A new slab section gets the depth typed (its area and inertia follow); an empty
    ' depth is refused. The bottom cover typed for it leaves the slab it was copied from as
    ' it was, and the form read back keeps the depth and gives the shear bar the diameter of
    ' its area.
    <Fact>
    Public Sub Slabs_NewSlabSection()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim nS As Integer = ModMain.Slabs.GetUpperBound(0)
                Dim Cover As Double = ModMain.Slabs(nS).Cbot(0)
                Dim EmptyRefused As Boolean = False
                TestUi.PressWithDialog(Of FRM_Slabs)(W.btnSlabs,
                    Sub(F)
                        TestUi.Press(F.RBTN_New1)
                        F.RB_IsRect.Checked = True
                        F.TXT_D.Text = ""
                        EmptyRefused = Refused(F.TXT_D)
                        F.TXT_D.Text = "1.5"
                        Assert.False(Refused(F.TXT_D))
                        F.TXT_Cbot.Text = CStr(Cover + 1)
                        Assert.False(Refused(F.TXT_Cbot))
                        F.TXT_RV_As.Text = "0.31"
                        Assert.False(Refused(F.TXT_RV_As))
                        GetType(FRM_Slabs).GetMethod("GetSlabFromForm", TestProject.AllInstance).Invoke(F, New Object() {nS + 1})
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.True(EmptyRefused)
                Assert.Equal(nS + 1, ModMain.Slabs.GetUpperBound(0))
                Dim S As Slab = ModMain.Slabs(nS + 1)
                Assert.Equal(1.5, S.D)
                Assert.Equal(Math.Round(S.Bf * 1.5, 2), S.A)
                Assert.Equal(Math.Round(S.Bf * 1.5 ^ 3 / 12, 2), S.Ixx)
                Assert.Equal(Cover + 1, S.Cbot(0))
                Assert.Equal(Cover, ModMain.Slabs(nS).Cbot(0))
                Assert.Equal(Math.Sqrt(4 * 0.31 / Math.PI), S.Rv.D, 6)
            End Sub)
    End Sub

    ' Concretes added from the database get their modulus in the project's units (US:
    ' ksi from the MPa stored: 31476 and 32837 MPa); a negative strength is refused, and the
    ' strength typed is stored in the concrete added last (which the dialog shows).
    <Fact>
    Public Sub Materials_ConcreteAddedWithModulus()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim nC As Integer = ModMain.Concrete.GetUpperBound(0)
                Dim Fc0 As Double = ModMain.Concrete(0).Fc
                Dim NegativeRefused As Boolean = False
                TestUi.PressWithDialog(Of FRM_StructuralMaterials)(W.btnMaterialConcrete,
                    Sub(F)
                        F.CBX_Conc.Text = "C25/30"
                        TestUi.Press(F.BTN_Add_Conc)
                        F.CBX_Conc.Text = "C30/37"
                        TestUi.Press(F.BTN_Add_Conc)
                        F.TXT_Fc.Text = "-4"
                        NegativeRefused = Refused(F.TXT_Fc)
                        F.TXT_Fc.Text = "5"
                        Assert.False(Refused(F.TXT_Fc))
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.True(NegativeRefused)
                Assert.Equal(nC + 2, ModMain.Concrete.GetUpperBound(0))
                Assert.Equal(Fc0, ModMain.Concrete(0).Fc)
                Assert.Equal("C25/30", ModMain.Concrete(nC + 1).Name)
                Assert.Equal(4561.7, ModMain.Concrete(nC + 1).E, 1)
                Assert.Equal("C30/37", ModMain.Concrete(nC + 2).Name)
                Assert.Equal(4759.0, ModMain.Concrete(nC + 2).E, 1)
                ' the strength typed goes to the concrete shown, the one added last
                Assert.Equal(5.0, ModMain.Concrete(nC + 2).Fc)
            End Sub)
    End Sub

    ' The steel grid shows each steel's yield strength. A steel added as a grid row, or with
    ' New the next time, starts as a copy of the last one, and the strength typed for it leaves
    ' that one as it was; so do a rebar steel and a timber added with New.
    <Fact>
    Public Sub Materials_NewMaterialKeepsTheOneItCopies()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim nS As Integer = ModMain.Steel.GetUpperBound(0)
                Dim Fy As Double = ModMain.Steel(nS).Ft(0)
                Dim Shown As Object = Nothing
                TestUi.PressWithDialog(Of FRM_StructuralMaterials)(W.btnSteel,
                    Sub(F)
                        Shown = F.DGR_Steel.Item(1, nS).Value
                        F.DGR_Steel.Rows.Add()
                        GetType(FRM_StructuralMaterials).GetMethod("DGR_Steel_AddRow", TestProject.AllInstance).Invoke(F, New Object() {F.DGR_Steel, New DataGridViewRowEventArgs(F.DGR_Steel.Rows(nS + 1))})
                        F.DGR_Steel.Item(1, nS + 1).Value = "300"
                        GetType(FRM_StructuralMaterials).GetMethod("DGR_Steel_CellValidated", TestProject.AllInstance).Invoke(F, New Object() {F.DGR_Steel, New DataGridViewCellEventArgs(1, nS + 1)})
                        TestUi.Press(F.BTNOk)
                    End Sub)
                TestUi.PressWithDialog(Of FRM_StructuralMaterials)(W.btnSteel,
                    Sub(F)
                        TestUi.Press(F.BTNNew)
                        F.TXT_S_fy.Text = "350"
                        Assert.False(Refused(F.TXT_S_fy))
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.Equal(CObj(Fy), Shown)
                Assert.Equal(nS + 2, ModMain.Steel.GetUpperBound(0))
                Assert.Equal(Fy, ModMain.Steel(nS).Ft(0))
                Assert.Equal(300.0, ModMain.Steel(nS + 1).Ft(0))
                Assert.Equal(350.0, ModMain.Steel(nS + 2).Ft(0))

                Dim nR As Integer = ModMain.RebarSteel.GetUpperBound(0)
                Dim FyR As Double = ModMain.RebarSteel(nR).Ft(0)
                Dim nT As Integer = ModMain.Timber.GetUpperBound(0)
                Dim FtT As Double = ModMain.Timber(nT).Ft(0)
                TestUi.PressWithDialog(Of FRM_StructuralMaterials)(W.btnReinforcementSteel,
                    Sub(F)
                        TestUi.Press(F.BTNNew)
                        F.TXT_R_Fy.Text = CStr(FyR + 10)
                        Assert.False(Refused(F.TXT_R_Fy))
                        TestUi.Press(F.BTNOk)
                    End Sub)
                TestUi.PressWithDialog(Of FRM_StructuralMaterials)(W.btnMaterialTimber,
                    Sub(F)
                        TestUi.Press(F.BTNNew)
                        F.TXT_W_Ftu.Text = CStr(FtT + 1)
                        Assert.False(Refused(F.TXT_W_Ftu))
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.Equal(FyR, ModMain.RebarSteel(nR).Ft(0))
                Assert.Equal(FyR + 10, ModMain.RebarSteel(nR + 1).Ft(0))
                Assert.Equal(FtT, ModMain.Timber(nT).Ft(0))
                Assert.Equal(FtT + 1, ModMain.Timber(nT + 1).Ft(0))
            End Sub)
    End Sub

    ' The slab dialog names the strengths fck/fyk for the Eurocode 2 bar sizes and fc'/fy for
    ' the others.
    <Fact>
    Public Sub Slabs_StrengthLabelsFollowTheSizeStandard()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Dim Labels As New List(Of String)
                For Each Standard As Integer In {1, 2}
                    ModMain.DesignSections(0).SizeStandard = Standard
                    TestUi.PressWithDialog(Of FRM_Slabs)(W.btnSlabs,
                        Sub(F)
                            Labels.Add(F.Label16.Text & " " & F.Label5.Text)
                            TestUi.Press(F.BTNCancel)
                        End Sub)
                Next
                Assert.Equal({"fc' fy", "fck fyk"}, Labels)
            End Sub)
    End Sub

    ' Cost options: the well length typed is stored with OK.
    <Fact>
    Public Sub CostOptions_WellLengthTypedIsStored()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                TestUi.PressWithDialog(Of FRM_COST)(W.RBTN_CostOptions,
                    Sub(F)
                        F.TXT_Wells_ST_D.Text = "35"
                        TestUi.Press(F.BTNOk)
                    End Sub)
                Assert.Equal(35.0, ModMain.DEEP_COST(0).C_WTR.Wells_ST_D)
            End Sub)
    End Sub

    ' The steel section list of channels only, for the US standard (1): the C channels of the
    ' database, not the U channels of the European standard (2).
    <Fact>
    Public Sub SteelSectionList_ChannelsOnly_OfTheStandardAsked()
        TestProject.MainWindow(1)
        Dim Box As New ComboBox
        MOD_SteelBeams.UpdateBeamListFromDataBase(Box, 1, False, True, False)
        Assert.Equal({"C10X30", "C12X30", "C15X40"}, Box.Items.Cast(Of String)().ToArray())
        Box.Dispose()
    End Sub
End Class
