Public Class DesignSectionsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' With four sections (the last linked to the first), deleting the second from the ribbon
    ' keeps the names and links of the other three.
    <Fact>
    Public Sub RibbonDeleteSection_KeepsTheOtherSections()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        For i = 1 To 3
            TestUi.Press(W.btnDesignSectionAdd)
        Next
        ModMain.DesignSections(3).LinkToDesignSection = True
        ModMain.DesignSections(3).LinkIndex = 0
        W.LST_Sections.SelectedIndices.Clear()
        W.LST_Sections.SelectedIndices.Add(1)
        Application.DoEvents()
        Answering(Sub() TestUi.Press(W.btnDeleteSection), "Yes")
        Assert.Equal(New String() {"Base model", "New Section 2", "New Section 3"}, ModMain.DesignSections.Select(Function(S) S.Name).ToArray())
        Assert.True(ModMain.DesignSections(2).LinkToDesignSection)
        Assert.Equal(0, ModMain.DesignSections(2).LinkIndex)
        Assert.Equal(3, W.TabControlDesignSection.TabPages.Count)
    End Sub

    ' Move model (ribbon) to a wall top of 10 moves the wall, the soil layers of the
    ' section's boring, the supports and the ground surfaces of every stage by 10; a wall top that
    ' is no number is refused by the dialog.
    <Fact>
    Public Sub RibbonMoveModel_MovesWallSoilsSupportsAndSurfaces()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        ModMain.AddNewFixity(ModMain.DesignSections(0).Supports, False, 0.5, -2, 0, 0)
        ModMain.AddNewFixity(ModMain.DesignSections(0).Supports, False, 0.5, -5, 0, 1)
        Dim DS As MOD_DesignSections.DesignSection = ModMain.DesignSections(0)
        Dim Top As Double = DS.MyWall(0).Top
        Dim Layer As Double = ModBorings.Borings(DS.BoringIndex).EL(1)
        Dim Ground As Double = DS.Stages(1).SurfaceL(0).Y
        Dim Refused As String = Nothing
        Answering(Sub() TestUi.Press(W.BTN_MoveModel), "OK",
                  Sub(F)
                      Dim L As FRM_LEVEL = CType(F, FRM_LEVEL)
                      L.TXT_EL.Text = "ten"
                      L.BTNOk.PerformClick()
                      Refused = L.ErrorProvider1.GetError(L.TXT_EL)
                      L.TXT_EL.Text = CStr(Top + 10)
                      L.BTNOk.PerformClick()
                  End Sub)
        DS = ModMain.DesignSections(0)
        Assert.Equal("Enter a numeric value", Refused)
        Assert.Equal(Top + 10, DS.MyWall(0).Top, 6)
        Assert.Equal(Layer + 10, ModBorings.Borings(DS.BoringIndex).EL(1), 6)
        Assert.Equal(Ground + 10, DS.Stages(1).SurfaceL(0).Y, 6)
        Assert.Equal(New Double() {8, 5}, DS.Supports.Select(Function(S) S.Z).ToArray())
    End Sub

    ' A new metric project's wall (concrete panel 0.5 m) survives the wall library's OK; a
    ' wall element added from the tree opens its editor, which refuses a bottom above the top
    ' and stores the bottom entered; a second element gets its own index.
    <Fact>
    Public Sub WallLibraryOk_KeepsTheWall_AndTreeAddsWallElements()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Answering(Sub() TestUi.Press(W.btnWalls), "OK", Sub(F) CType(F, FRM_Wall).BTNOk.PerformClick())
        Assert.Equal(4, ModMain.DesignSections(0).MyWall(0).WallType)
        Assert.Equal(0.5, ModMain.DesignSections(0).MyWall(0).W, 6)
        ' The tree menu's Add on wall 0 (Design sections > section 0 > Walls > wall 0).
        Dim Refused As String = Nothing
        For Each Bottom As String In {"-8", "-6"}
            W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(0).Nodes(0).Nodes(1).Nodes(0)
            Answering(Sub() W.CNTM_R_Add.PerformClick(), "OK",
                      Sub(F)
                          Dim Q As FRM_QuickWall = CType(F, FRM_QuickWall)
                          Q.TXT_Bottom.Focus()
                          Q.TXT_Bottom.Text = "5"
                          Q.TXT_Name.Focus()
                          If Refused Is Nothing Then Refused = Q.ErrorProvider1.GetError(Q.TXT_Bottom)
                          Q.TXT_Bottom.Text = Bottom
                          Q.TXT_Name.Focus()
                          TestUi.Press(Q.BTNok)
                      End Sub)
        Next
        Dim Elements = ModMain.DesignSections(0).WallElements
        Assert.StartsWith("Bottom elevation < Top", Refused)
        Assert.Equal(New Double() {-8, -6}, Elements.Select(Function(E) E.Bottom).ToArray())
        Assert.Equal(New Double() {8, 6}, Elements.Select(Function(E) E.L).ToArray())
    End Sub

    ' In the wall element editor's stage grid, choosing another wall section for a stage shows
    ' that section's thickness in the row of that stage.
    <Fact>
    Public Sub WallElementGrid_ShowsTheThicknessOfTheSectionChosen()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        ReDim Preserve ModMain.WallSections(1)
        ModMain.WallSections(1) = ModMain.WallSections(0)
        ModMain.WallSections(1).Name = "Thick"
        ModMain.WallSections(1).Diaphragm = CType(ModMain.WallSections(0).Diaphragm.Clone(), Slab())
        ModMain.WallSections(1).Diaphragm(0).Ixx *= 8
        Dim Shown As New List(Of Object)
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(0).Nodes(0).Nodes(1).Nodes(0)
        Answering(Sub() W.CNTM_R_Add.PerformClick(), "OK",
                  Sub(F)
                      Dim Q As FRM_QuickWall = CType(F, FRM_QuickWall)
                      Q.DGR.Item(1, 0).Value = "1: Thick"
                      Shown.Add(Q.DGR.Item(2, 0).Value)
                      Shown.Add(Q.DGR.Item(2, 1).Value)
                      TestUi.Press(Q.BTNcancel)
                  End Sub)
        Assert.Equal(New Object() {1.0, 0.5}, Shown.ToArray())
    End Sub

    ' The ribbon's Edit Section renames the second section in the list, its tab and the
    ' tree; an empty name is refused.
    <Fact>
    Public Sub RibbonEditSection_RenamesListTabAndTree()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.btnDesignSectionAdd)
        For Each Name As String In {"North", ""}
            Answering(Sub() TestUi.Press(W.btnEditSection), "OK",
                      Sub(F)
                          CType(F, FRM_GenericInput).TXT_Value.Text = Name
                          TestUi.Press(CType(F, FRM_GenericInput).BTNOk)
                      End Sub)
        Next
        Assert.Equal("North", ModMain.DesignSections(1).Name)
        Assert.Equal(New String() {"Base model", "North"}, W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Select(Function(T) T.Text).ToArray())
        Assert.Equal("1: North", W.LST_Sections.Items(1).Text)
        Assert.Equal("North", W.TREE_ALL.Nodes(0).Nodes(1).Text)
    End Sub

    ' Up and Down swap two sections and each tab then shows the name of the section its view
    ' holds, so Edit Section on the first tab after the move renames the section of that tab;
    ' MOVE DS 0 TO 2, typed in the section view's command box with three sections, likewise.
    <Fact>
    Public Sub RibbonMoveSection_TabsShowTheMovedSections()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.btnDesignSectionAdd)
        Answering(Sub() TestUi.Press(W.btnMoveUp), "Yes")
        W.TabControlDesignSection.SelectedIndex = 0
        Application.DoEvents()
        Answering(Sub() TestUi.Press(W.btnEditSection), "OK",
                  Sub(F)
                      CType(F, FRM_GenericInput).TXT_Value.Text = "North"
                      TestUi.Press(CType(F, FRM_GenericInput).BTNOk)
                  End Sub)
        Assert.Equal(New String() {"North", "Base model"}, ModMain.DesignSections.Select(Function(S) S.Name).ToArray())
        Assert.Equal(New String() {"North", "Base model"}, W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Select(Function(T) T.Text).ToArray())
        Answering(Sub() TestUi.Press(W.btnMoveDown), "Yes")
        Assert.Equal(New String() {"Base model", "North"}, W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Select(Function(T) T.Text).ToArray())
        TestUi.Press(W.btnDesignSectionAdd)
        TestUi.TypeCommand(W.tabFormHash(W.TabControlDesignSection.SelectedTab), "MOVE DS 0 TO 2")
        Assert.Equal(New String() {"New Section 2", "North", "Base model"}, W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Select(Function(T) T.Text).ToArray())
    End Sub

    ' In the wall library, the custom (user defined) wall chosen from the wall type gallery hides
    ' the structural materials group, which it does not use, and OK stores a wall of type 6.
    <Fact>
    Public Sub WallLibrary_CustomWallHidesTheMaterialsGroup()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Before As Boolean, After As Boolean = True
        TestUi.PressWithDialog(Of FRM_Wall)(W.btnWalls,
            Sub(D)
                Before = D.EfgGroupBox6.Visible
                D.GAL_SoldierPiles.SelectedItem = D.GAL_SoldierPiles.Items(25)
                Application.DoEvents()
                After = D.EfgGroupBox6.Visible
                TestUi.Press(D.BTNOk)
            End Sub)
        Assert.True(Before)
        Assert.False(After)
        Assert.Equal(6, ModMain.DesignSections(0).MyWall(0).WallType)
    End Sub

    ' Two walls tied by one support (wall 0 to wall 1) with the left wall the lower one (left
    ' and right ground of the left wall 5 below the top, the right wall's right ground at the
    ' top): the dead man check works on the right wall's stage and leaves the left wall's
    ' toe factor and driving force as they were.
    <Fact>
    Public Sub DeadManCheck_LeftWallLower_WorksOnTheRightWallsStage()
        Dim Window As DeepMainElegant = TestProject.MainWindow(1)
        Window.MNU_UseRightWall.Pressed = False
        TestUi.Press(Window.MNU_UseRightWall)
        Window.MNU_UseRightWall.Pressed = False
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim Top As Double = DS.MyWall(0).Top
        For i As Integer = 0 To DS.Stages(0).SurfaceL.GetUpperBound(0)
            DS.Stages(0).SurfaceL(i).Y = Top - 5
        Next
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = Top - 5
        Next
        For i As Integer = 0 To DS.StagesR(0).SurfaceL.GetUpperBound(0)
            DS.StagesR(0).SurfaceL(i).Y = Top - 5
        Next
        For i As Integer = 0 To DS.StagesR(0).SurfaceR.GetUpperBound(0)
            DS.StagesR(0).SurfaceR(i).Y = Top
        Next
        DS.Stages(0).WallIsActive = True
        DS.StagesR(0).WallIsActive = True
        DS.Stages(0).ToeFSrot = 2.5
        DS.Stages(0).ToeFSpas_Fdr = 40
        ReDim DS.Supports(0)
        With DS.Supports(0)
            .WallIndex = 0 : .WallIndexEnd = 1 : .Z = Top - 6 : .S = 1
            .IsActive = {True} : .Fx = {0.0} : .FxST = {0.0} : .FxEND = {0.0}
        End With
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        MOD_DesignSections.DeadManWallAdjust(0, DS, False, ModBorings.Borings(DS.BoringIndex), Code, 0, False, 1.0, "", False, "")
        Assert.Equal(2.5, DS.Stages(0).ToeFSrot)
        Assert.Equal(40.0, DS.Stages(0).ToeFSpas_Fdr)
        Assert.True(DS.StagesR(0).Use_FS_PAS)
    End Sub

    ' The horizontal stress at a point 8 left of the wall, 3 below the ground, from a building
    ' footing 5 left of the wall (a surface point load of 100): counted when the side left of the
    ' footing is asked for, nothing when only the side right of it is.
    <Fact>
    Public Sub HorizontalStressFromBuildings_FollowsTheSide()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim W As ModMain.Wall = DS.MyWall(0)
        Dim Ground As Double = ModMain.Y_Surface(0, W.X - 5, DS.Stages(0), W)
        Dim F As MOD_Footings.Footing
        MOD_Footings.Default_Footing(W.X - 5, Ground, F, 0, 0, DS.Stages, 2, W, 0)
        F.y = W.Y : F.IsSurface = True : F.TreatAsPointLoad(0) = True : F.P(0) = 100
        Dim B As MOD_Buildings.Building
        ReDim B.Foot(0, 0)
        B.Foot(0, 0) = F
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim Sx(1) As Double
        For Each Side As Integer In {-1, 1}
            Dim x As Double = W.X - 8, y As Double = W.Y, z As Double = Ground - 3, v As Double = 0.3, Theta As Double = 0
            Dim DR As Integer = -1, Warn As Boolean
            Sx((Side + 1) \ 2) = MOD_DesignSections.Calculate_SX3D_AtPoint(0, {B}, Nothing, Nothing, Nothing, x, y, z, v, DS.Stages(0), W, DS, Side, Theta, Code, DR, 0, False, 1.0, False, Warn)
        Next
        Assert.True(Sx(0) > 0)
        Assert.Equal(0.0, Sx(1))
    End Sub

    ' Runs Body (a press that opens the program's dialogs) answering its message boxes with the
    ' button named and filling each other dialog with Dialog. The message-box closer of TestUi
    ' waits on its lock meanwhile.
    Private Shared Sub Answering(ByVal Body As Action, ByVal Button As String, Optional ByVal Dialog As Action(Of Form) = Nothing)
        Dim Done As Boolean = False
        Dim Seen As New HashSet(Of Form)
        Dim Answerer As New System.Threading.Thread(
            Sub()
                Do Until Done
                    System.Threading.Thread.Sleep(20)
                    Try
                        For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If Seen.Contains(F) OrElse Not F.Visible OrElse Not F.Modal Then Continue For
                            Seen.Add(F)
                            Dim Box As Form = F
                            If F.GetType().Name = "MessageBoxForm" Then
                                Box.BeginInvoke(New MethodInvoker(Sub() Box.Controls.OfType(Of Button)().First(Function(B) B.Text.Replace("&", "") = Button).PerformClick()))
                            ElseIf Dialog IsNot Nothing Then
                                Box.BeginInvoke(New MethodInvoker(Sub() Dialog(Box)))
                            End If
                        Next
                    Catch
                    End Try
                Loop
            End Sub)
        Answerer.IsBackground = True
        System.Threading.Monitor.Enter(TestUi.Messages)
        Try
            Answerer.Start()
            Body()
        Finally
            Done = True
            System.Threading.Monitor.Exit(TestUi.Messages)
        End Try
    End Sub

    ' Move model (ribbon) moves the supports group and the surcharges group; a prescribed load,
    ' moved in the first, must move by the shift once, not twice.
    <Fact>
    Public Sub RibbonMoveModel_MovesPrescribedLoadOnce()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        ReDim ModMain.DesignSections(0).PrescribedLoads(0)
        ModMain.DesignSections(0).PrescribedLoads(0).X = 0.25
        ModMain.DesignSections(0).PrescribedLoads(0).Z = -5
        Dim Top As Double = ModMain.DesignSections(0).MyWall(0).Top
        Answering(Sub() TestUi.Press(W.BTN_MoveModel), "OK",
                  Sub(F)
                      Dim L As FRM_LEVEL = CType(F, FRM_LEVEL)
                      L.TXT_EL.Text = CStr(Top + 10)
                      L.BTNOk.PerformClick()
                  End Sub)
        Assert.Equal(5.0, ModMain.DesignSections(0).PrescribedLoads(0).Z, 6)
        Assert.Equal(0.25, ModMain.DesignSections(0).PrescribedLoads(0).X, 6)
    End Sub

End Class
