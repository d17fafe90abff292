Public Class PlanTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Presses the ribbon's Area Load, then in the plan view moves the mouse to each plan point
    ' and clicks it (pixels from the view's own plan-to-screen mapping) and ends with Enter in the
    ' command box; the area dialog that opens is closed.
    Private Shared Sub DrawArea(ByVal W As DeepMainElegant, ByVal X() As Double, ByVal Y() As Double)
        TestUi.Press(W.btnAddUniformAreaLoad)
        Dim Plan As FRM_DrawPlanNew = W.TabControlDesignSection.SelectedTab.Controls.OfType(Of FRM_DrawPlanNew)().First()
        Plan.Refresh()
        Dim G As MODgraphs.GraphSetting = CType(GetType(FRM_DrawPlanNew).GetField("myG", TestProject.AllInstance).GetValue(Plan), MODgraphs.GraphSetting)
        Dim Scale As Double = CDbl(GetType(FRM_DrawPlanNew).GetField("SCLP", TestProject.AllInstance).GetValue(Plan))
        For i As Integer = 0 To X.GetUpperBound(0)
            Dim M As New MouseEventArgs(MouseButtons.Left, 1, CInt(60 + (X(i) - G.Xmin) * Scale), CInt(60 + (G.Ymax - Y(i)) * Scale), 0)
            For Each Name As String In {"OnMouseMove", "OnMouseDown", "OnMouseClick", "OnMouseUp"}
                GetType(Control).GetMethod(Name, TestProject.AllInstance).Invoke(Plan, New Object() {M})
            Next
        Next
        Dim Tm As New Timer With {.Interval = 100}
        AddHandler Tm.Tick, Sub()
                                Dim F As FRM_AreaSurcharge = Application.OpenForms.OfType(Of FRM_AreaSurcharge)().FirstOrDefault()
                                If F IsNot Nothing AndAlso F.Visible Then Tm.Stop() : F.Close()
                            End Sub
        Tm.Start()
        GetType(Control).GetMethod("OnKeyDown", TestProject.AllInstance).Invoke(Plan.MTXT_Command.Control, New Object() {New KeyEventArgs(Keys.Enter)})
        Tm.Dispose()
        Application.DoEvents()
    End Sub

    ' An area load drawn on the 2D plan from four clicks and Enter has the four clicked
    ' corners; a second one is added after it; a single click and Enter adds none.
    <Fact>
    Public Sub Plan_AreaLoadFromFourClicks()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        Try
            ' The command as the window's constructor (behind the licence check) registers it.
            DeepCommandManager.AddCommand(New DeepCommand("PushAddUniformAreaLoad", False, W.btnAddUniformAreaLoad, Nothing))
            MOD_Surcharges.UniformAreaSurcharges = Nothing
            Dim X0 As Double = ModMain.DesignSections(0).MyWall(0).X
            Dim Y0 As Double = ModMain.DesignSections(0).MyWall(0).Y
            For n As Integer = 0 To 1
                Dim X() As Double = {X0 - 10 - n * 5, X0 - 2, X0 - 2, X0 - 10 - n * 5}
                Dim Y() As Double = {Y0 - 5, Y0 - 5, Y0 + 5, Y0 + 5}
                DrawArea(W, X, Y)
                Assert.Equal(n, MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0))
                Dim U As MOD_Surcharges.UniformAreaSurcharge = MOD_Surcharges.UniformAreaSurcharges(n)
                Assert.Equal(3, U.X.GetUpperBound(0))
                For i As Integer = 0 To 3
                    Assert.True(Math.Abs(U.X(i) - X(i)) < 0.1 And Math.Abs(U.Y(i) - Y(i)) < 0.1)
                Next
            Next
            DrawArea(W, {X0 - 5}, {Y0})
            Assert.Equal(1, MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0))
            Assert.False(DeepCommandManager.IsActive("PushAddUniformAreaLoad"))
        Finally
            ' The plan tab is closed, as the user closes it, so the next tests see the section tabs only.
            For Each P As TabPage In W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Where(Function(T) T.Controls.OfType(Of FRM_DrawPlanNew)().Any()).ToList()
                W.TabControlDesignSection.TabPages.Remove(P)
                P.Dispose()
            Next
        End Try
    End Sub

    ' Copy Image of the top view, with the second of two stages' tab shown, draws over the
    ' screen's plot area: the view keeps the bounds its screen drawing gave it.
    <Fact>
    Public Sub Plan_CopyImage_KeepsTheScreenPlotArea()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        TestUi.Press(W.BTN_Stage_Add)
        Try
            TestUi.Press(W.TLSTR_TopView)
            Dim Plan As FRM_DrawPlanNew = W.TabControlDesignSection.SelectedTab.Controls.OfType(Of FRM_DrawPlanNew)().First()
            Plan.TBC_Stages.SelectedIndex = 1
            Plan.Refresh()
            Dim F As Reflection.FieldInfo = GetType(FRM_DrawPlanNew).GetField("myG", TestProject.AllInstance)
            Dim G0 As MODgraphs.GraphSetting = CType(F.GetValue(Plan), MODgraphs.GraphSetting)
            Plan.CTNM_Copy.PerformClick()
            Dim G1 As MODgraphs.GraphSetting = CType(F.GetValue(Plan), MODgraphs.GraphSetting)
            Assert.Equal({G0.Xmin, G0.Xmax, G0.Ymin, G0.Ymax}, {G1.Xmin, G1.Xmax, G1.Ymin, G1.Ymax})
        Finally
            For Each P As TabPage In W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Where(Function(T) T.Controls.OfType(Of FRM_DrawPlanNew)().Any()).ToList()
                W.TabControlDesignSection.TabPages.Remove(P)
                P.Dispose()
            Next
        End Try
    End Sub

    ' 3D text of an anchor row along a 10 m wale (offset 1, spacing 1) aimed at a second node:
    ' ten AnchorSimple records, numbered ID_0 to ID_9.
    <Fact>
    Public Sub Gen3D_AnchorsAlongWaleToNode_OneRecordEach()
        TestProject.MainWindow(2)
        Dim NN(2) As MOD_Draw2DPlan.NODE
        NN(1).X = 10
        NN(2).X = 5 : NN(2).Y = -20 : NN(2).Z = -10
        Dim WL(0) As MOD_Wales.WaleSegment
        WL(0).N1 = 0 : WL(0).N2 = 1 : WL(0).Z = -2 : WL(0).SP_Index = -1
        Dim WP(0) As MOD_Draw2DPlan.WallPerimeter
        Dim S As MOD_Draw2DPlan.Anchor3D
        S.UseWale1 = True : S.UseNode2 = True : S.N2 = 2 : S.Xoff1 = 1 : S.Lfix = 5
        S.UserActive = True : S.IsActive = {True}
        Dim DS() As DesignSection = {ModMain.DesignSections(0)}
        Dim T As String = MOD_Draw2DPlan.GEN3D_Anchor3D(0, "7", S, NN, DS, WP, WL, 2, Nothing, Nothing)
        Assert.NotNull(T)
        Assert.Equal(10, T.Split({"AnchorSimple"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("ID: 7_0" & vbCrLf, T)
        Assert.Contains("ID: 7_9" & vbCrLf, T)
    End Sub

    ' A beam wale with the automatic angle on the second support of a section (inclinations 10
    ' and 30) takes that support's 30.
    <Fact>
    Public Sub Gen3D_WaleAutoAngle_FromItsOwnSupport()
        TestProject.MainWindow(2)
        Dim WS() As MOD_Wales.WaleSection = Nothing
        MOD_Wales.SetDefaultWales(WS)
        WS(0).Auto_Angle = True
        Dim D As DesignSection = ModMain.DesignSections(0)
        ReDim D.Supports(1)
        D.Supports(0).Angle = 10
        D.Supports(1).Angle = 30
        Dim NN(1) As MOD_Draw2DPlan.NODE
        NN(1).X = 10
        Dim WL As MOD_Wales.WaleSegment
        WL.N1 = 0 : WL.N2 = 1 : WL.Z = -2 : WL.SP_Index = 1
        WL.UserActive = True : WL.IsActive = {True}
        Dim WP(0) As MOD_Draw2DPlan.WallPerimeter
        Dim T As String = MOD_Draw2DPlan.GEN3D_Wale3D(0, "1", WL, WS, NN, Nothing, WP, {D}, 2, Nothing)
        Assert.Contains("angles: 30" & vbCrLf, T)
    End Sub

    ' A row of anchors (spacing 1, offset 0.5) along a wall perimeter segment of variable nodes
    ' from (0,0) to (10,0), aimed at a second wale of fixed nodes 3 long: only the three anchors
    ' that fit the second wale are drawn, at x 0.5, 1.5 and 2.5.
    <Fact>
    Public Sub Plan_AnchorRowOnSegment_CappedBySecondWaleOfFixedNodes()
        TestProject.MainWindow(2)
        Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewTieback(ModMain.DesignSections(0).Supports, Wl.X, Wl.Top - 2, Wl.X + 10, Wl.Top - 6, 5, ModMain.Tiebacks(0), 0, 0, -1, 0)
        ModMain.DesignSections(0).Supports(0).S = 1
        Dim NN(3) As MOD_Draw2DPlan.NODE, NV(1) As MOD_Draw2DPlan.NODE_VAR
        NV(1).X = 10
        NN(2).Y = -20 : NN(3).X = 3 : NN(3).Y = -20
        Dim WP(0) As MOD_Draw2DPlan.WallPerimeter
        WP(0).SEGS = {New MOD_Draw2DPlan.WallSegment With {.N1 = 0, .N2 = 1, .IsVar1 = True, .IsVar2 = True}}
        Dim WS(1) As MOD_Wales.WaleSegment
        WS(0).UseWallSegment = True : WS(0).Z = -2 : WS(0).SP_Index = 0
        WS(1).N1 = 2 : WS(1).N2 = 3 : WS(1).Z = -2 : WS(1).SP_Index = -1
        Dim S As MOD_Draw2DPlan.Anchor3D
        S.UseWale1 = True : S.WS_Index1 = 0 : S.UseWale2 = True : S.WS_Index2 = 1 : S.UseNode2 = True
        S.AutoGEN = True : S.Xoff1 = 0.5 : S.Lfree = 5 : S.Lfix = 5 : S.UserActive = True : S.IsActive = {True}
        Dim TB() As MOD_Tiebacks.Tieback = {ModMain.Tiebacks(0)}
        TB(0).StrandColor = Color.Red
        Dim G As New MODgraphs.GraphSetting
        G.Xmin = -5 : G.Ymin = -5 : G.ScaleX = 10 : G.ScaleY = 10
        ' The single-anchor drawing reads the plan's own wales and perimeters; they are put back after.
        Dim KeptWS() As MOD_Wales.WaleSegment = MOD_Draw2DPlan.WaleSegments, KeptWP() As MOD_Draw2DPlan.WallPerimeter = MOD_Draw2DPlan.WallPerimeters
        MOD_Draw2DPlan.WaleSegments = WS : MOD_Draw2DPlan.WallPerimeters = WP
        Dim Bmp As New Bitmap(200, 200)
        Using Gr As Graphics = Graphics.FromImage(Bmp)
            Gr.Clear(Color.White)
            MOD_Draw2DPlan.DrawPlan_3DAnchors(Gr, 0, {S}, TB, ModMain.DesignSections, WP, WS, NN, 0, 0, 0, G, ModMain.DesignSections(0).MyInfo, NV)
        End Using
        MOD_Draw2DPlan.WaleSegments = KeptWS : MOD_Draw2DPlan.WallPerimeters = KeptWP
        ' Anchor j's head is at pixel (55 + 10 j, 50); the tieback's inclination (158 deg) turns its
        ' strand up from there.
        Dim Drawn() As Boolean = {0, 1, 2, 3, 4}.Select(Function(j) Bmp.GetPixel(55 + 10 * j, 40).ToArgb() <> Color.White.ToArgb()).ToArray()
        Bmp.Dispose()
        Assert.Equal({True, True, True, False, False}, Drawn)
    End Sub

    ' A plan at 10 pixels a foot from X 0 and Y 20, in a US project, with one member drawn
    ' along plan north from (10, 2), 10 long: its axis runs down pixel column 100 from row 180
    ' to row 80. True when the pixel 12 to its left at mid length is drawn.
    Private Shared Function DrawnTwelveLeftOfAxis(ByVal Draw As Action(Of Graphics, MODgraphs.GraphSetting, MODprojectInfo.ProjectInformation, ModMain.Support)) As Boolean
        Dim G As New MODgraphs.GraphSetting
        G.Xmin = 0 : G.Xmax = 20 : G.Ymin = 0 : G.Ymax = 20 : G.ScaleX = 10 : G.ScaleY = 10
        Dim I As MODprojectInfo.ProjectInformation = ModMain.DesignSections(0).MyInfo
        I.UnitSystem = 1
        Dim SP As ModMain.Support
        SP.Lfree = 10 : SP.S = 10 : SP.IsActive = {True} : SP.IsPrestressed = {False}
        Using Bmp As New Bitmap(200, 200)
            Using Gr As Graphics = Graphics.FromImage(Bmp)
                Gr.Clear(Color.White)
                Draw(Gr, G, I, SP)
            End Using
            Return Bmp.GetPixel(88, 130).ToArgb() <> Color.White.ToArgb()
        End Using
    End Function

    ' An inclined floor slab in plan is as wide as its section's Bf (48 in, 20 pixels each side),
    ' whatever the rotation of the first strut of the project (90, which would show its 12 in D).
    <Fact>
    Public Sub Plan_InclinedFloorSlab_WidthOfItsSection()
        TestProject.MainWindow(1)
        Dim Kept() As MOD_Struts.Strut = ModMain.Struts
        Try
            Dim P As MOD_Struts.Strut = Kept(0)
            P.Rotation = 90
            ModMain.Struts = {P}
            Dim SL As MOD_Slabs.Slab
            SL.Bf = 48 : SL.D = 12 : SL.MyColor = Color.Gray
            Assert.True(DrawnTwelveLeftOfAxis(Sub(Gr, G, I, SP) MOD_Slabs.DrawPlan_FloorSlab(Gr, SP, SL, 0, 0, 0, 2.0, G, I, 0.0, 10.0, Math.PI / 2)))
        Finally
            ModMain.Struts = Kept
        End Try
    End Sub

    ' An inclined strut in plan is drawn with its own section, a 48 in pipe (20 pixels each
    ' side), not the project's first strut, a 6 in pipe.
    <Fact>
    Public Sub Plan_InclinedStrut_WidthOfItsOwnSection()
        TestProject.MainWindow(1)
        Dim Kept() As MOD_Struts.Strut = ModMain.Struts
        Try
            Dim Narrow As MOD_Struts.Strut = Kept(0)
            Narrow.IsBeam = False : Narrow.IsCustom = False : Narrow.IsPipe = True : Narrow.D = 6 : Narrow.tP = 0.5 : Narrow.Rotation = 0
            Dim Wide As MOD_Struts.Strut = Narrow
            Wide.D = 48
            ModMain.Struts = {Narrow, Wide}
            Dim DS As DesignSection = ModMain.DesignSections(0)
            Assert.True(DrawnTwelveLeftOfAxis(Sub(Gr, G, I, SP) MOD_Struts.DrawPlan_Strut(Gr, SP, ModMain.Struts(1), 0, 0, 0, 2.0, G, I, DS, 10.0, Math.PI / 2)))
        Finally
            ModMain.Struts = Kept
        End Try
    End Sub

End Class
