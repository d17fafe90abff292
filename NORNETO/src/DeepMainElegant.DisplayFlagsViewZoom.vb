Partial Public Class DeepMainElegant

#Region "Display flags, view and zoom"

    ''' <summary>
    ''' Soil layer table (soil CF). The ribbon button and its toolbar twin are kept in step by
    ''' UpdateShowButtons.
    ''' </summary>
    Private Sub RBTN_Show_CF_Click(sender As Object, e As EventArgs) Handles RBTN_Show_CF.Click, ToolBarButton45NN.Click
        Show_Soil_CF = sender.Pressed
        UpdateShowButtons()
        refreshViews()
    End Sub

    ''' <summary>
    ''' Keeps the ribbon twin in step only; the flag is written on Click.
    ''' </summary>
    Private Sub ToolBarButton45NN_PressedChanged(sender As Object, e As EventArgs) Handles ToolBarButton45NN.PressedChanged
        If RBTN_Show_CF.Pressed <> ToolBarButton45NN.Pressed Then RBTN_Show_CF.Pressed = ToolBarButton45NN.Pressed
    End Sub

    Private Sub RBTN_ShowXY_Click(sender As Object, e As EventArgs) Handles RBTN_ShowXY.Click, ToolBarButton46NN.Click
        Show_XY = sender.Pressed
        RBTN_ShowXY.Pressed = Show_XY
        ToolBarButton46NN.Pressed = Show_XY
        refreshViews()
    End Sub

    Private Sub RBTN_Show_Dim_Click(sender As Object, e As EventArgs) Handles RBTN_Show_Dim.Click, ToolBarButton47NN.Click
        Show_Dimensions = sender.Pressed
        UpdateShowButtons()
        refreshViews()
    End Sub

    Private Sub RBTN_Show_Assumptions_Click(sender As Object, e As EventArgs) Handles RBTN_Show_Assumptions.Click, TLB_ShowAssumptions.Click
        Show_Assumptions = sender.Pressed
        UpdateShowButtons()
        refreshViews()
    End Sub

    Private Sub btnAxesOnOff_Click(sender As Object, e As EventArgs) Handles btnAxesOnOff.Click, btnAxesOn2.Click
        ShowAxes = sender.Pressed
        UpdateShowButtons()
        refreshViews()
    End Sub

    ''' <summary>
    ''' ShowGrid draws the grid and GridOn keeps it on; both follow the button.
    ''' </summary>
    Private Sub btnGRID_Click(sender As Object, e As EventArgs) Handles btnGRID.Click
        ShowGrid = btnGRID.Pressed
        GridOn = btnGRID.Pressed
        refreshViews()
    End Sub

    Private Sub btnSNAP_Click(sender As Object, e As EventArgs) Handles btnSNAP.Click, RBTN_Snap.Click
        SnapOn = sender.Pressed
        btnSNAP.Pressed = SnapOn
        RBTN_Snap.Pressed = SnapOn
        refreshViews()
    End Sub

    ''' <summary>
    ''' Asks for the snap step (model units) and stores it in Snap when it is a positive number.
    ''' </summary>
    Private Sub btnSnapOption_Click(sender As Object, e As EventArgs) Handles btnSnapOption.Click
        Dim sTitle As String = "Snap Options"
        Dim sMessage As String = "Insert the snap step:"
        If LangNumber = 1 Then
            sTitle = "Opzioni Snap"
            sMessage = "Inserire il passo di snap:"
        End If
        Try
            Dim FRM As New FRM_GenericInput(sTitle, sMessage, CStr(Snap))
            If FRM.ShowDialog = Windows.Forms.DialogResult.OK And FRM.getValue <> "" Then
                Dim tempD As Double = CDbl(FRM.getValue)
                If tempD > 0 Then Snap = tempD
            End If
            FRM.Dispose()
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub TOG_RAT_COMB_Click(sender As Object, e As EventArgs) Handles TOG_RAT_COMB.Click
        Show_Ratio_Combined = TOG_RAT_COMB.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_RAT_Moment_Click(sender As Object, e As EventArgs) Handles TOG_RAT_Moment.Click
        Show_Ratio_Moment = TOG_RAT_Moment.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_RAT_Shear_Click(sender As Object, e As EventArgs) Handles TOG_RAT_Shear.Click
        Show_Ratio_Shear = TOG_RAT_Shear.Pressed
        refreshViews()
    End Sub

    ''' <summary>Trench FS diagrams, 2D (slot 35) and 3D (slot 36).</summary>
    Private Sub TOG_FS2D_Click(sender As Object, e As EventArgs) Handles TOG_FS2D.Click
        DrawMyResults(35) = TOG_FS2D.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_FS3D_Click(sender As Object, e As EventArgs) Handles TOG_FS3D.Click
        DrawMyResults(36) = TOG_FS3D.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Transparency of the drawing: the toggle shows the scroll bar, the scroll bar sets the level.
    ''' </summary>
    Private Sub BTN_ShowTransparent_Click(sender As Object, e As EventArgs) Handles BTN_ShowTransparent.Click
        Transparent_HScrollBar1.Visible = BTN_ShowTransparent.Pressed
        Transparent_HScrollBar1.Enabled = BTN_ShowTransparent.Pressed
        If BTN_ShowTransparent.Pressed Then Transparent_HScrollBar1.Value = CInt(ShowTransparentLevel)
    End Sub

    Private Sub Transparent_HScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles Transparent_HScrollBar1.ValueChanged
        If ShowTransparentLevel = Transparent_HScrollBar1.Value Then Exit Sub
        ShowTransparentLevel = Transparent_HScrollBar1.Value
        refreshViews()
    End Sub

    ''' <summary>Result legend on or off (ShowResultLegend, read by every legend call).</summary>
    Private Sub MNU_LegendOn_Click(sender As Object, e As EventArgs) Handles MNU_LegendOn.Click
        ShowResultLegend = True
        refreshViews()
    End Sub

    Private Sub MNU_LegendOff_Click(sender As Object, e As EventArgs) Handles MNU_LegendOff.Click
        ShowResultLegend = False
        refreshViews()
    End Sub

    ''' <summary>
    ''' Placement of the stacked result diagrams of the section shown. Draw_MyXaxis reads -1
    ''' (stacked to the left), 1 (to the right) and 0 (zero on the wall, over it); a new section
    ''' starts with -1 for the left and 1 for the right wall.
    ''' </summary>
    Private Sub SetStackDiagrams(ByVal TypeL As Integer, ByVal TypeR As Integer)
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            DesignSections(ds).StackDiagramsTypeL = TypeL
            DesignSections(ds).StackDiagramsTypeR = TypeR
            ExamineAllLinks(ds, DesignSections)
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub MNU_DIS_Left_Click(sender As Object, e As EventArgs) Handles MNU_DIS_Left.Click
        SetStackDiagrams(-1, -1)
    End Sub

    Private Sub MNU_DIS_Right_Click(sender As Object, e As EventArgs) Handles MNU_DIS_Right.Click
        SetStackDiagrams(1, 1)
    End Sub

    Private Sub MNU_DIS_LeftRight_Click(sender As Object, e As EventArgs) Handles MNU_DIS_LeftRight.Click
        SetStackDiagrams(-1, 1)
    End Sub

    Private Sub MNU_DIS_Over_Click(sender As Object, e As EventArgs) Handles MNU_DIS_Over.Click
        SetStackDiagrams(0, 0)
    End Sub

    ''' <summary>
    ''' Drawing style of one result series: FillB fills the area between wall and diagram
    ''' (FIVE_POINTS_AREA), otherwise a line only; ArrowsB adds the value arrows. FillAlphaFactor
    ''' scales the transparency of the fill brush.
    ''' </summary>
    Private Sub SetResultSeriesStyle(ByVal n As Integer, ByVal FillB As Boolean, ByVal ArrowsB As Boolean, ByVal FillAlphaFactor As Double)
        Try
            If FillB Then
                DrawResultsSettings(n).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA
            Else
                DrawResultsSettings(n).CustomType = MODgraphs.DScustomType.SIMPLE_LINE
            End If
            DrawResultsSettings(n).FillSeries = FillB
            DrawResultsSettings(n).ShowArrows = ArrowsB
            If FillB Then
                Dim C As Color = DrawResultsSettings(n).MyPen.Color
                ' The fill keeps the transparency the series has (75 at start-up, see
                ' ResetResultDataSeriesSettings), scaled by FillAlphaFactor.
                Dim A0 As Integer = 75
                If Not DrawResultsSettings(n).MyFillBrush Is Nothing Then A0 = DrawResultsSettings(n).MyFillBrush.Color.A
                Dim A As Integer = CInt(Math.Min(255, Math.Max(0, A0 * FillAlphaFactor)))
                DrawResultsSettings(n).MyFillBrush = New SolidBrush(Color.FromArgb(A, C.R, C.G, C.B))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Moment and shear diagrams (series 8 and 9) as lines.</summary>
    Private Sub MNU_DIS_M_Lines_Click(sender As Object, e As EventArgs) Handles MNU_DIS_M_Lines.Click
        SetResultSeriesStyle(8, False, False, 1)
        SetResultSeriesStyle(9, False, False, 1)
        refreshViews()
    End Sub

    ''' <summary>Moment and shear diagrams filled with the result transparency.</summary>
    Private Sub MNU_DIS_M_Shade_Click(sender As Object, e As EventArgs) Handles MNU_DIS_M_Shade.Click
        SetResultSeriesStyle(8, True, False, 1)
        SetResultSeriesStyle(9, True, False, 1)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Moment and shear diagrams filled and drawn with their value lines. The series settings
    ''' hold no gradient brush, so the fill is a lighter shade with the value lines over it.
    ''' </summary>
    Private Sub MNU_DIS_M_Gradient_Click(sender As Object, e As EventArgs) Handles MNU_DIS_M_Gradient.Click
        SetResultSeriesStyle(8, True, True, 0.5)
        SetResultSeriesStyle(9, True, True, 0.5)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Pressure series: lateral 0, vertical 1 and 2, water 6, surcharge 7, seismic 23.
    ''' </summary>
    Private Sub SetPressureSeriesStyle(ByVal FillB As Boolean, ByVal ArrowsB As Boolean)
        For Each n As Integer In New Integer() {0, 1, 2, 6, 7, 23}
            SetResultSeriesStyle(n, FillB, ArrowsB, 1)
        Next
        refreshViews()
    End Sub

    Private Sub MNU_DIS_PRESS_Lines_Click(sender As Object, e As EventArgs) Handles MNU_DIS_PRESS_Lines.Click
        SetPressureSeriesStyle(False, False)
    End Sub

    Private Sub MNU_DIS_PRESS_LinesArrows_Click(sender As Object, e As EventArgs) Handles MNU_DIS_PRESS_LinesArrows.Click
        SetPressureSeriesStyle(False, True)
    End Sub

    Private Sub MNU_DIS_PRESS_Fill_Click(sender As Object, e As EventArgs) Handles MNU_DIS_PRESS_Fill.Click
        SetPressureSeriesStyle(True, False)
    End Sub

    Private Sub MNU_DIS_PRESS_Fill_Arrows_Click(sender As Object, e As EventArgs) Handles MNU_DIS_PRESS_Fill_Arrows.Click
        SetPressureSeriesStyle(True, True)
    End Sub

    ''' <summary>
    ''' Zooms the section drawn in the active tab by factor Z (below 1 zooms in), as the mouse
    ''' wheel does in FormMainNew.
    ''' </summary>
    Private Sub ZoomActiveView(ByVal Z As Double)
        Try
            Dim nSec As Integer = nDesignSection
            Try
                nSec = tabFormHash(TabControlDesignSection.SelectedTab).nSectionCur
            Catch ex As Exception
            End Try
            Zoom_InOut(DesignSections(nSec).MyInfo, Z, DesignSections(nSec))
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub RBTN_ZoomIn_Click(sender As Object, e As EventArgs) Handles RBTN_ZoomIn.Click, ToolBarButton45N.Click
        ZoomActiveView(1 / 1.1)
    End Sub

    Private Sub RBTN_ZoomOut_Click(sender As Object, e As EventArgs) Handles RBTN_ZoomOut.Click, ToolBarButton46N.Click
        ZoomActiveView(1.1)
    End Sub

    ''' <summary>
    ''' Back to the project extents: the view window takes the section's project limits again.
    ''' </summary>
    Private Sub RBTN_ZoomAll_Click(sender As Object, e As EventArgs) Handles RBTN_ZoomAll.Click, ToolBarButton48N.Click
        Try
            Dim nSec As Integer = nDesignSection
            Try
                nSec = tabFormHash(TabControlDesignSection.SelectedTab).nSectionCur
            Catch ex As Exception
            End Try
            DesignSections(nSec).MyInfo = DesignSections(nSec).ProjectInfo
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub ToolBarButton47N_Click(sender As Object, e As EventArgs) Handles ToolBarButton47N.Click
        PushButton("ZoomMoveButton", ToolBarButton47N.Pressed)
    End Sub

    ''' <summary>
    ''' Opens, or brings forward, a plan tab. IsProjectPlanB True shows the plan of the whole
    ''' project (stages up to the largest count of all sections), False the top view of the
    ''' section shown. Same steps as btnAddUniformAreaLoad_Click.
    ''' </summary>
    Private Sub OpenPlanTab(ByVal Caption As String, ByVal IsProjectPlanB As Boolean)
        Try
            For Each T As TabPage In TabControlDesignSection.TabPages
                If T.Text = Caption Then
                    TabControlDesignSection.SelectTab(T)
                    T.Focus()
                    Exit Sub
                End If
            Next
            Dim panel1 As New FRM_DrawPlanNew(nDesignSection, IsProjectPlanB)
            Dim tabPage1 As New TabPage(Caption)
            tabPage1.Controls.Add(panel1)
            TabControlDesignSection.TabPages.Add(tabPage1)
            TabControlDesignSection.SelectTab(tabPage1)
            DesignSections(nDesignSection).TabContainer = tabPage1
            panel1.Dock = DockStyle.Fill
        Catch ex As Exception
        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' "Top View" is the plan of the section shown (IsProjectPlan False).
    ''' </summary>
    Private Sub TLSTR_TopView_Click(sender As Object, e As EventArgs) Handles TLSTR_TopView.Click
        OpenPlanTab("Top View", False)
    End Sub

    ''' <summary>
    ''' "2D Plan" is the plan of the whole project (IsProjectPlan True).
    ''' </summary>
    Private Sub TLSTR_2Dplan_Click(sender As Object, e As EventArgs) Handles TLSTR_2Dplan.Click
        OpenPlanTab("2D Plan", True)
    End Sub

    ''' <summary>
    ''' Writes the 3D model of every stage to Temp3Dfiles and opens the file with the program the
    ''' system associates with it.
    ''' </summary>
    Private Sub TLSTR_3D_Click(sender As Object, e As EventArgs) Handles TLSTR_3D.Click, MNU_Gen3D.Click
        Dim FileBaseS As String = "Model3D"
        Try
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If Generate3Dtempfiles([iS], False, FileBaseS) Then
                Process.Start(ParentDirectory & "Temp3Dfiles\" & FileBaseS & ".ddt")
            Else
                MsgBox("The 3D model files could not be written.", MsgBoxStyle.OkOnly, "Trench: Warning")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prints the view of the active tab.
    ''' </summary>
    Private Sub RBTN_Print_Screen_Click(sender As Object, e As EventArgs) Handles RBTN_Print_Screen.Click
        Try
            tabFormHash(TabControlDesignSection.SelectedTab).PrintMy1()
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
