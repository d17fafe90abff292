Partial Public Class DeepMainElegant

#Region "Result display toggles"

    ''' <summary>
    ''' Stores the pressed state of a result toggle into DrawMyResults slot nParam and redraws,
    ''' as RBTN_Results_Global_Click does. The flag is set before refreshViews, which reads it.
    ''' </summary>
    Private Sub SetResultSlotFromToggle(ByVal nParam As Integer, ByVal BisPressed As Boolean)
        DrawMyResults(nParam) = BisPressed
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ' Lateral stresses (slot 0): RBTN_Results_Sht_Wall_Click is in DeepMainElegant.ProjectFilesOptionWorkers.vb.

    ''' <summary>Total vertical stresses, slot 1.</summary>
    Private Sub RBTN_Results_Svt_Wall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Svt_Wall.Click
        SetResultSlotFromToggle(1, RBTN_Results_Svt_Wall.Pressed)
    End Sub

    ''' <summary>Effective vertical stresses, slot 2.</summary>
    Private Sub RBTN_Results_Sve_Wall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Sve_Wall.Click
        SetResultSlotFromToggle(2, RBTN_Results_Sve_Wall.Pressed)
    End Sub

    ''' <summary>
    ''' Net line load on the wall, slot 3 (drawn as "NetLineLoadonWall" in ModMain.DrawResults).
    ''' </summary>
    Private Sub RBTN_Results_Wlineload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Wlineload.Click
        SetResultSlotFromToggle(3, RBTN_Results_Wlineload.Pressed)
    End Sub

    ''' <summary>
    ''' Net water pressures, slot 4 (drawn by Draw_NetWaterStresses in ModMain.DrawResults).
    ''' </summary>
    Private Sub RBTN_Results_WaterNet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_WaterNet.Click
        SetResultSlotFromToggle(4, RBTN_Results_WaterNet.Pressed)
    End Sub

    ''' <summary>Water pressures, slot 6.</summary>
    Private Sub RBTN_Results_Uwall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Uwall.Click
        SetResultSlotFromToggle(6, RBTN_Results_Uwall.Pressed)
    End Sub

    ''' <summary>Surcharge pressures, slot 7.</summary>
    Private Sub RBTN_Results_q_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_q.Click
        SetResultSlotFromToggle(7, RBTN_Results_q.Pressed)
    End Sub

    ''' <summary>Moments, slot 8.</summary>
    Private Sub RBTN_Results_WallM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_WallM.Click
        SetResultSlotFromToggle(8, RBTN_Results_WallM.Pressed)
    End Sub

    ''' <summary>Shear, slot 9.</summary>
    Private Sub RBTN_Results_Shear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Shear.Click
        SetResultSlotFromToggle(9, RBTN_Results_Shear.Pressed)
    End Sub

    ''' <summary>Deflections, slot 10.</summary>
    Private Sub RBTN_Results_Displacement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Displacement.Click
        SetResultSlotFromToggle(10, RBTN_Results_Displacement.Pressed)
    End Sub

    ''' <summary>Support reactions, slot 13.</summary>
    Private Sub RBTN_Results_SupportR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_SupportR.Click
        SetResultSlotFromToggle(13, RBTN_Results_SupportR.Pressed)
    End Sub

    ''' <summary>Flow-net grid, slot 14.</summary>
    Private Sub RBTN_Results_WaterGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_WaterGrid.Click
        SetResultSlotFromToggle(14, RBTN_Results_WaterGrid.Pressed)
    End Sub

    ''' <summary>Seismic pressures, slot 23.</summary>
    Private Sub RBTN_Results_EQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_EQ.Click
        SetResultSlotFromToggle(23, RBTN_Results_EQ.Pressed)
    End Sub

    ''' <summary>
    ''' Settlement diagram, slot 24 ("draw Settlement Diagram" in ModMain.DrawResults).
    ''' </summary>
    Private Sub RBTN_Results_Settlement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Settlement.Click
        SetResultSlotFromToggle(24, RBTN_Results_Settlement.Pressed)
    End Sub

    ''' <summary>
    ''' Axial force diagram, slot 28 ("draw Axial Force Diagram" in ModMain.DrawResults).
    ''' </summary>
    Private Sub RBTN_Results_Axial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Axial.Click
        SetResultSlotFromToggle(28, RBTN_Results_Axial.Pressed)
    End Sub

    ''' <summary>
    ''' Hydraulic gradient, slot 29 ("HydraulicGradient" in ModMain.DrawResults).
    ''' </summary>
    Private Sub RBTN_Results_iHYD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_iHYD.Click
        SetResultSlotFromToggle(29, RBTN_Results_iHYD.Pressed)
    End Sub

    ''' <summary>
    ''' Structural ratio diagram. Slots 30 to 32 are rewritten from Show_Ratio_Combined, _Moment
    ''' and _Shear on every redraw (ModMain.DrawResultAxes), so a slot set here would be lost; the button shows
    ''' the combined ratio (slot 30) through its flag and keeps TOG_RAT_COMB in step.
    ''' </summary>
    Private Sub RBTN_Results_STR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_STR.Click
        Show_Ratio_Combined = RBTN_Results_STR.Pressed
        TOG_RAT_COMB.Pressed = Show_Ratio_Combined
        SetResultSlotFromToggle(30, Show_Ratio_Combined)
    End Sub

    ''' <summary>
    ''' The five contour plots exclude each other: the clicked one takes its pressed state and the
    ''' other four are released, buttons and ResultType slots together.
    ''' </summary>
    Private Sub RBTN_Results_Contours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        RBTN_Results_Ucontours.Click, RBTN_Results_Whead.Click, RBTN_Results_UpliftFS.Click, RBTN_Results_SveContours.Click, RBTN_Results_SVTcontours.Click
        Dim BisPressed As Boolean = sender.Pressed
        Dim Bpress As Boolean = BisPressed And sender Is RBTN_Results_Ucontours
        Dim Bhead As Boolean = BisPressed And sender Is RBTN_Results_Whead
        Dim Bfs As Boolean = BisPressed And sender Is RBTN_Results_UpliftFS
        Dim Bsve As Boolean = BisPressed And sender Is RBTN_Results_SveContours
        Dim Bsvt As Boolean = BisPressed And sender Is RBTN_Results_SVTcontours
        Try
            CheckStateContourButtons(Bpress, Bhead, Bfs, Bsve, Bsvt, DrawMyResults)
        Catch ex As Exception
        End Try
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
