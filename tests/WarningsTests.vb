Public Class WarningsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    Private Shared Window As DeepMainElegant

    ' A new US project analysed by the conventional method with the right side cut Hexc below the
    ' wall top (no supports, no structural design).
    Private Shared Sub AnalyseCantilever(ByVal Hexc As Double)
        Window = TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Supports = Nothing
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - Hexc
        Next
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        ModMain.DesignSections(0) = DS
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
    End Sub

    ' The warnings list opened from the ribbon, as its lines.
    Private Shared Function ShownWarnings() As List(Of String)
        Dim Lines As New List(Of String)
        Dim Ticks As Integer = 0
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tm.Tick,
            Sub()
                Ticks += 1
                Dim F As FRM_ShowWarnings = Application.OpenForms.OfType(Of FRM_ShowWarnings)().FirstOrDefault()
                If F Is Nothing OrElse Not F.Visible Then
                    If Ticks > 100 Then Tm.Stop()
                    Exit Sub
                End If
                Tm.Stop()
                For Each N As TreeNode In F.TREE_Warnings.Nodes(0).Nodes
                    Lines.Add(N.Text)
                Next
                F.Close()
            End Sub
        Tm.Start()
        TestUi.Press(Window.RBTN_ShowWarnings)
        Tm.Dispose()
        Return Lines
    End Function

    ' A stage cut below the wall tip is listed with the table's toe warnings (its texts
    ' from TXTdata\Warnings\Warnings_Tab_English.txt); a shallow cut with a deep wall gives none.
    <Fact>
    Public Sub CutBelowWallTip_ListsToeWarnings()
        TestProject.MainWindow(1)
        Dim Wall As Double = ModMain.DesignSections(0).MyWall(0).L
        AnalyseCantilever(Wall + 5)
        Dim Lines As List(Of String) = ShownWarnings()
        Assert.Contains(Lines, Function(s) s.EndsWith("Low toe safety factor against rotation (1st wall), Stage: 0"))
        Assert.Equal("1.5", ModMain.DesignSections(0).MyWarnings.First(Function(w) w.BaseID = 12).ValueRec)

        AnalyseCantilever(5)
        Lines = ShownWarnings()
        Assert.DoesNotContain(Lines, Function(s) s.Contains("toe safety factor"))
    End Sub

    ' A single-wall section whose basal heave FS is computed lists no basal heave warning for a
    ' right wall it does not have.
    <Fact>
    Public Sub SingleWallBasalFS_NoRightWallWarning()
        Window = TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Supports = Nothing
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        DS.Stages(0).Calculate_BasalFS = True
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - 5
        Next
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        ModMain.DesignSections(0) = DS
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Assert.False(ModMain.DesignSections(0).UseRightWall)
        Assert.True(ModMain.DesignSections(0).Stages(0).FS_BasalIsCalculated)
        Dim Ws = ModMain.DesignSections(0).MyWarnings
        If Ws IsNot Nothing Then Assert.DoesNotContain(Ws, Function(w) w.BaseID = 20 AndAlso w.WLindex = 1)
    End Sub
End Class
