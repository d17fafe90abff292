Public Class DrawingToolsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The strut tool by clicks: one on the wall, one in the excavation, make a level strut
    ' from the wall face (X + W) to the second click, and its editor opens; a second strut too. A
    ' first click off the wall places nothing.
    <Fact>
    Public Sub StrutTool_WallThenSecondClick_AddsStrutFromWallFace()
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                Tool(W.btnAddStrut) : ClickAt(V, 0.25, -2) : ClickAt(V, 8, -2)
                Tool(W.btnAddStrut) : ClickAt(V, 0.25, -4) : ClickAt(V, 10, -4)
                Tool(W.btnAddStrut) : ClickAt(V, 5, -3) : ClickAt(V, 9, -3)
            End Sub)
        Dim S() As ModMain.Support = ModMain.DesignSections(0).Supports
        Assert.Equal({"FRM_ModSupport", "FRM_ModSupport"}, Editors)
        Assert.True(S.Length = 2 And S.All(Function(P) P.Type = ModMain.SupportType.STRUT))
        Assert.Equal({0.5, -2, 7.5, 0.5, -4, 9.5}, {S(0).X, S(0).Z, Math.Round(S(0).Lfree, 1), S(1).X, S(1).Z, Math.Round(S(1).Lfree, 1)})
    End Sub

    ' The strip surcharge tool makes a strip from the first click to the second, on either
    ' side of the wall; a second click across the wall gives the side message. The surcharge
    ' table then lists both strips and its OK returns.
    <Fact>
    Public Sub SurchargeTool_TwoClicks_AddsStripBetweenThem_AndTableShowsThem()
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                Tool(W.btnToolSurcharge) : ClickAt(V, -8, 0) : ClickAt(V, -2, 0)
                Tool(W.btnToolSurcharge) : ClickAt(V, 2, 0) : ClickAt(V, 10, 0)
                Tool(W.btnToolSurcharge) : ClickAt(V, -4, 0) : ClickAt(V, 6, 0)
                Escape(V)
                TestUi.Press(W.RBTN_StripLoads_Table)
            End Sub)
        Dim S() As ModMain.Surcharge = ModMain.DesignSections(0).Surcharges
        Assert.Equal({"FRM_Surcharges_Man 2"}, Editors)
        Assert.Equal({-8.0, -2.0, 2.0, 10.0}, {Math.Round(S(0).X(0)), Math.Round(S(0).X(1)), Math.Round(S(1).X(0)), Math.Round(S(1).X(1))})
        Assert.Equal({"NORNETO: Second surcharge point must be on left side of wall."}, Messages())
    End Sub

    ' The footing and building tools take the clicked point (the click is at plan y = 0) and
    ' open their editors; two of each.
    <Fact>
    Public Sub FootingAndBuildingTools_Click_AddTheirItemsAtTheClick()
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                Tool(W.btnToolAddFooting) : ClickAt(V, -6, -1)
                Tool(W.btnToolAddFooting) : ClickAt(V, 8, -1)
                Tool(W.btnToolAddBldg) : ClickAt(V, -12, -1)
                Tool(W.btnToolAddBldg) : ClickAt(V, 12, -1)
            End Sub)
        Assert.Equal({"FRM_Footing", "FRM_Footing", "FRM_BuildingWiz", "FRM_BuildingWiz"}, Editors)
        Assert.Equal({-6.0, 0, 8, 0}, {Math.Round(ModMain.Footings(0).x), ModMain.Footings(0).y, Math.Round(ModMain.Footings(1).x), ModMain.Footings(1).y})
        Assert.Equal({-12.0, 12.0}, MOD_Buildings.Buildings.Select(Function(B) Math.Round(B.X0)))
    End Sub

    ' The soil reinforcement tool makes one reinforcement from the first click to the second
    ' (its editor opens), twice; the group tool fills the slope face between its two clicks; a
    ' click on the wall gives the wall message.
    <Fact>
    Public Sub SoilReinforcementTools_Clicks_AddReinforcementsAndGroup()
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                Tool(W.TOG_Draw_SoilReinforcement) : ClickAt(V, -1, -2) : ClickAt(V, -7, -2)
                Tool(W.TOG_Draw_SoilReinforcement) : ClickAt(V, -1, -4) : ClickAt(V, -7, -4)
                Slope()
                Tool(W.TOG_DrawSoilReinforcementGroup) : ClickAt(V, -15, -1) : ClickAt(V, -9, -5)
                Tool(W.TOG_Draw_SoilReinforcement) : ClickAt(V, 0.25, -2)
            End Sub)
        Dim R() As MOD_SoilReinforcement.SoilReinforcement = ModMain.DesignSections(0).SoilReinforcements
        Assert.Equal({"FRM_Soil_Reinforcement", "FRM_Soil_Reinforcement"}, Editors)
        Assert.Equal({-1.0, -2, -7, -2, -1, -4, -7, -4}, {Math.Round(R(0).X), R(0).Z, Math.Round(R(0).X2), R(0).Z2, Math.Round(R(1).X), R(1).Z, Math.Round(R(1).X2), R(1).Z2})
        Assert.True(R.Length > 2)
        Assert.Equal({"Warning: Nail cannot be added on a wall"}, Messages())
    End Sub

    ' The soil nail tool makes one nail from the first click to the second (its editor
    ' opens), twice; the nail group tool fills the slope face between its two clicks; a click on
    ' the wall gives the wall message.
    <Fact>
    Public Sub SoilNailTools_Clicks_AddNailsAndGroup()
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                Tool(W.btnAddNail) : ClickAt(V, -1, -2) : ClickAt(V, -7, -3)
                Tool(W.btnAddNail) : ClickAt(V, -1, -4) : ClickAt(V, -7, -5)
                Slope()
                Tool(W.btnAddNailGroup) : ClickAt(V, -15, -1) : ClickAt(V, -9, -5)
                Tool(W.btnAddNail) : ClickAt(V, 0.25, -2)
            End Sub)
        Dim N() As MOD_SlopeStabl.SoilNail = ModMain.DesignSections(0).SoilNails
        Assert.Equal({"FRM_SoilNail", "FRM_SoilNail"}, Editors)
        Assert.Equal({-1.0, -2, -7, -3, -1, -4, -7, -5}, {Math.Round(N(0).X), N(0).Z, Math.Round(N(0).X2), N(0).Z2, Math.Round(N(1).X), N(1).Z, Math.Round(N(1).X2), N(1).Z2})
        Assert.True(N.Length > 2)
        Assert.Equal({"Warning: Nail cannot be added on a wall"}, Messages())
    End Sub

    ' The prescribed condition tool puts a displacement on the wall centre line at the
    ' clicked level (its editor opens), twice, and a click off the wall places none; the wale
    ' beam tool puts a wale on the tieback clicked, for two tiebacks drawn by clicks.
    <Fact>
    Public Sub PrescribedAndWaleTools_Click_AddThemOnWallAndTieback()
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                Tool(W.BTN_PrescribedConditions) : ClickAt(V, 0.25, -5)
                Tool(W.BTN_PrescribedConditions) : ClickAt(V, 0.25, -8)
                Tool(W.BTN_PrescribedConditions) : ClickAt(V, 5, -6)
                Escape(V)
                Tool(W.btnAddTieback) : ClickAt(V, 0.25, -3) : ClickAt(V, -8, -6)
                Tool(W.btnAddTieback) : ClickAt(V, 0.25, -6) : ClickAt(V, -8, -9)
                Tool(W.btnAddWaleBeam) : ClickAt(V, 0, -3)
                Tool(W.btnAddWaleBeam) : ClickAt(V, 0, -6)
            End Sub)
        Dim DS As MOD_DesignSections.DesignSection = ModMain.DesignSections(0)
        Assert.Equal({"FRM_Prescribed", "FRM_Prescribed", "FRM_ModSupport", "FRM_ModSupport", "frm_Walebeam", "frm_Walebeam"}, Editors)
        Assert.Equal({0.25, -5, 1, 0.25, -8, 1}, {DS.PrescribedLoads(0).X, DS.PrescribedLoads(0).Z, DS.PrescribedLoads(0).iDIR, DS.PrescribedLoads(1).X, DS.PrescribedLoads(1).Z, DS.PrescribedLoads(1).iDIR})
        Assert.Equal({0, 1}, DS.WaleBeams.Select(Function(B) B.Supportindex))
        Assert.Equal({-3.0, -6.0}, DS.WaleBeams.Select(Function(B) B.z))
    End Sub

    ' The pointer over custom lines: on the first of two lines whose second has no detection
    ' path yet, the first is found and the second gets a path; moving off two lines of which the
    ' second was highlighted reports the change.
    <Fact>
    Public Sub SurfaceLineDetection_SeveralLines_EachLineOwnState()
        Dim L(1) As ModBorings.SurfaceLine
        For n As Integer = 0 To 1
            L(n) = New ModBorings.SurfaceLine
            L(n).PT = {New ModMain.Dpoint, New ModMain.Dpoint}
        Next
        L(0).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(0)
        L(0).DetectPath.GRP.AddRectangle(New Rectangle(0, 0, 10, 10))
        Dim Changed As Boolean = False
        Dim Lc() As Integer = Nothing, Ls() As Integer = Nothing
        Assert.True(MOD_NewDrawingFunctions.DetectSurfaceLineAndPointPixel(L, 5, 5, Changed, Lc, Ls))
        Assert.Equal({0}, Lc)
        Assert.NotNull(L(1).DetectPath)

        L(0).DetectPath.IsSelected = False
        L(1).DetectPath.GRP.AddRectangle(New Rectangle(20, 0, 10, 10))
        L(1).DetectPath.IsSelected = True
        Changed = False
        Assert.False(MOD_NewDrawingFunctions.DetectSurfaceLineAndPointPixel(L, 50, 50, Changed, Lc, Ls))
        Assert.False(L(1).DetectPath.IsSelected)
        Assert.True(Changed)
    End Sub

    ' The left ground of stage 0 made a slope face from (-16.67, 0) down to (-8.33, -6), level
    ' to the wall, for the nail and reinforcement groups (their heads go on the face).
    Private Shared Sub Slope()
        ModMain.DesignSections(0).Stages(0).SurfaceL(2).Y = -6
        ModMain.DesignSections(0).Stages(0).SurfaceL(3).Y = -6
    End Sub

    Private Shared Function Messages() As String()
        SyncLock TestUi.Messages
            Return TestUi.Messages.ToArray()
        End SyncLock
    End Function

    ' A new metric project on the shown main window with its drawing tools registered as the
    ' window's start registers them; Body then works the tools and the section view while a timer
    ' presses OK on each editor the program shows (they are modal). Returns the editors in order.
    Private Shared Function Draw(ByVal Body As Action(Of DeepMainElegant, FormMainNew)) As List(Of String)
        Dim Shown As New List(Of String)
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(2)
                ' Once per window, as its start does: a button's click handlers are not doubled.
                If Registered IsNot W Then
                    Registered = W
                    Register("PushAddStrut", W.btnAddStrut, W.Tool_Strut)
                    Register("PushAddTieback", W.btnAddTieback, W.Tool_Tieback)
                    Register("PushAddSurcharge", W.btnToolSurcharge, W.Tool_Surcharge)
                    Register("PushAddPointLoad", W.btnToolPointLoad, W.Tool_PointLoad)
                    Register("PushAddWallSurcharge", W.btnAddWallSurcharge, W.Tool_AddWallSurcharge)
                    Register("PushAddFooting", W.btnToolAddFooting, W.Tool_Footing)
                    Register("PushAddBuilding", W.btnToolAddBldg, W.Tool_AddBldg)
                    Register("PushAddPrescribed", W.BTN_PrescribedConditions, W.Tool_DrawLine)
                    Register("PushAddWaleBeam", W.btnAddWaleBeam, Nothing)
                    Register("PushAddSoilNail", W.btnAddNail, Nothing)
                    Register("PushAddSoilNailGroup", W.btnAddNailGroup, Nothing)
                    Register("PushAddSoilReinforcement", W.TOG_Draw_SoilReinforcement, Nothing)
                    Register("PushAddSoilReinforcementGroup", W.TOG_DrawSoilReinforcementGroup, Nothing)
                End If
                Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
                Escape(View)
                SyncLock TestUi.Messages
                    TestUi.Messages.Clear()
                End SyncLock
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 150}
                AddHandler Tm.Tick,
                    Sub()
                        Try
                            For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                Dim Ok As Control() = F.Controls.Find("BTNOk", True)
                                If F.Visible AndAlso F.Modal AndAlso Ok.Length > 0 Then
                                    Dim Grid As Control() = F.Controls.Find("DGR", True)
                                    Shown.Add(F.GetType().Name & If(Grid.Length > 0, " " & CType(Grid(0), DataGridView).Rows.Count, ""))
                                    TestUi.Press(Ok(0))
                                    If F.Visible Then Shown.Add("OK refused") : TestUi.Press(F.Controls.Find("BTNCancel", True)(0))
                                End If
                            Next
                        Catch
                        End Try
                    End Sub
                Tm.Start()
                Try
                    Body(W, View)
                Finally
                    Tm.Dispose()
                    DeepCommandManager.ResetAllCommand()
                End Try
            End Sub)
        Return Shown
    End Function

    Private Shared Registered As DeepMainElegant

    ' A drawing command with its ribbon toggle and tool button, as the window's start registers it.
    Private Shared Sub Register(ByVal Name As String, ByVal Ribbon As Elegant.Ui.ToggleButton, ByVal Button As ToolStripButton)
        DeepCommandManager.AddCommand(New DeepCommand(Name, False, Ribbon, Button))
    End Sub

    ' A ribbon drawing toggle pressed.
    Private Shared Sub Tool(ByVal Toggle As Control)
        TestUi.Press(Toggle)
    End Sub

    ' Escape in the command box: the command is dropped and a held point forgotten.
    Private Shared Sub Escape(ByVal View As FormMainNew)
        View.Key_Press(View.MTXT_Command, New KeyPressEventArgs(ChrW(Keys.Escape)))
    End Sub

    ' The left button pressed and let go on the shown section view at the model point (X, Z),
    ' after the mouse moved there; the screen point comes from the view's own transform.
    Private Shared Sub ClickAt(ByVal View As FormMainNew, ByVal X As Double, ByVal Z As Double)
        Dim G As MODgraphs.GraphSetting = ModMain.DesignSections(View.nSectionCur).GlobalXY
        Dim Xo As Integer = CInt(GetType(FormMainNew).GetField("Xo", TestProject.AllInstance).GetValue(View))
        Dim Zo As Integer = CInt(GetType(FormMainNew).GetField("Zo", TestProject.AllInstance).GetValue(View))
        Dim E As New MouseEventArgs(MouseButtons.Left, 1, CInt(Math.Round(Xo + (X - G.Xmin) * G.ScaleX)), CInt(Math.Round(Zo + (G.Ymax - Z) * G.ScaleY)), 0)
        For Each Name As String In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(Name, TestProject.AllInstance).Invoke(View, New Object() {E})
        Next
        Application.DoEvents()
    End Sub

    ' Dragging a surcharge point with the select tool at stage 1 of three: a point of a wall
    ' surcharge dropped 3 below the top takes that depth in every stage; the first point of an
    ' off-wall strip (-8 to -2, not on the surface) dropped at x -1, 2 below the top, becomes the
    ' second point once the two are swapped, and that point has the new depth, the other its old.
    <Fact>
    Public Sub SelectTool_DragSurchargePoint_SetsItsDepthInEveryStage()
        Dim Top As Double, Old() As Double = Nothing
        Draw(Sub(W As DeepMainElegant, V As FormMainNew)
                 TestUi.Press(W.BTN_Stage_Add) : TestUi.Press(W.BTN_Stage_Add)
                 ModMain.DesignSections(0).StageCur = 1
                 Top = ModMain.DesignSections(0).MyWall(0).Top
                 ModMain.AddNewWallSurcharge(ModMain.DesignSections(0).Surcharges, True, 0, Top - 1, 0, Top - 4, 10, 0, 0)
                 ModMain.AddNewSurfaceSurcharge(ModMain.DesignSections(0).Surcharges, -8, Top, -2, Top, 10, 0, 0)
                 ModMain.DesignSections(0).Surcharges(1).IsSurface = False
                 Old = {0, 1, 2}.Select(Function(k) ModMain.DesignSections(0).Surcharges(1).Z(1, k)).ToArray()
                 Register("PushSelect", Nothing, W.Tool_select)
                 DeepCommandManager.PushButton("PushSelect", True)
                 DragSurchargePoint(V, 0, 1, 0, 0, Top - 3)
                 DragSurchargePoint(V, 1, 0, -8, -1, Top - 2)
             End Sub)
        Dim S() As ModMain.Surcharge = ModMain.DesignSections(0).Surcharges
        For k As Integer = 0 To 2
            Assert.Equal({Top - 1, Top - 3}, {S(0).Z(0, k), Math.Round(S(0).Z(1, k), 1)})
            Assert.Equal({Old(k), Top - 2}, {S(1).Z(0, k), Math.Round(S(1).Z(1, k), 1)})
        Next
        Assert.Equal({-2.0, -1.0}, {S(1).X(0), Math.Round(S(1).X(1), 1)})
    End Sub

    ' Point J of surcharge I, picked at x X0 (the view's selection: SEL_T 6 is a surcharge
    ' point), dragged to the model point (X, Z) and let go.
    Private Shared Sub DragSurchargePoint(ByVal View As FormMainNew, ByVal I As Integer, ByVal J As Integer, ByVal X0 As Double, ByVal X As Double, ByVal Z As Double)
        Dim T As Type = GetType(FormMainNew)
        T.GetField("SEL_T", TestProject.AllInstance).SetValue(View, 6)
        T.GetField("SEL_i", TestProject.AllInstance).SetValue(View, I)
        T.GetField("SEL_j", TestProject.AllInstance).SetValue(View, J)
        T.GetField("Object_X", TestProject.AllInstance).SetValue(View, X0)
        ClickAt(View, X, Z)
    End Sub

    ' Through the drawing tool strip: a pressed tool button stays checked and its clicks
    ' place a tieback; a strip refused across the wall holds no click for the next tools, so the
    ' wall surcharge and the point load are placed by their own clicks.
    <Fact>
    Public Sub ToolStrip_TiebackThenLoads_AfterRefusedStrip()
        Dim Checked As Boolean
        Dim Editors As List(Of String) = Draw(
            Sub(W As DeepMainElegant, V As FormMainNew)
                W.Tool_Tieback.PerformClick() : Checked = W.Tool_Tieback.Checked
                ClickAt(V, 0.25, -3) : ClickAt(V, -8, -6)
                W.Tool_Surcharge.PerformClick() : ClickAt(V, -4, 0) : ClickAt(V, 6, 0)
                W.Tool_AddWallSurcharge.PerformClick() : ClickAt(V, 0.25, -1) : ClickAt(V, 0.25, -4)
                W.Tool_PointLoad.PerformClick() : ClickAt(V, -6, 0)
            End Sub)
        Dim DS As MOD_DesignSections.DesignSection = ModMain.DesignSections(0)
        Assert.True(Checked)
        Assert.Equal({"FRM_ModSupport"}, Editors)
        Assert.Equal({0.5, -3}, {DS.Supports(0).X, DS.Supports(0).Z})
        Assert.Equal({-1.0, -4}, {DS.Surcharges.Single().Z(0, 0), DS.Surcharges.Single().Z(1, 0)})
        Assert.Equal(-6.0, Math.Round(DS.LineLoads.Single().X))
    End Sub

End Class
