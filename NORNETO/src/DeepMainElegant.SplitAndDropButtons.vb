Partial Public Class DeepMainElegant

#Region "Split buttons and drop-down buttons"

    ''' <summary>
    ''' Opens FRM_QuickCalcOptions on OptionPage for the current stage of the section shown, then
    ''' fills the ribbon again, as the soil-code drop-down does. A page below 0 opens nothing.
    ''' </summary>
    Private Sub OpenQuickOptionsPage(ByVal OptionPage As Integer)
        Dim [iS] As Integer
        Try
            [iS] = DesignSections(nDesignSection).StageCur
            If OptionPage >= 0 Then
                Dim f As New FRM_QuickCalcOptions([iS], False, True, nDesignSection, OptionPage)
            End If
        Catch ex As Exception
        End Try
        Try
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages([iS]))
        Catch ex As Exception
        End Try
        ExamineAllLinks(GetMyDSparent(DesignSections, nDesignSection), DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Options of the driving pressure method in use: page 0 trapezoid Ka, 1 Peck, 2 FHWA,
    ''' 3 two-step rectangle (the pages whose Drive_ values FRM_QuickCalcOptions writes). Ka, Ko and
    ''' user pressures have no option page.
    ''' </summary>
    Private Sub RibbonDrop_Drive_ButtonClick(sender As Object, e As EventArgs) Handles RibbonDrop_Drive.ButtonClick
        Dim nPage As Integer = -1
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            With DesignSections(ds).Stages([iS])
                If .Drive_KaTrapezoid Then nPage = 0
                If .Drive_Peck Then nPage = 1
                If .Drive_FHWA Then nPage = 2
                If .Drive_TwoStep_Rect Then nPage = 3
            End With
        Catch ex As Exception
        End Try
        OpenQuickOptionsPage(nPage)
    End Sub

    ''' <summary>
    ''' Options of the resisting pressure method in use: page 4 Kp divided by FS, 10 Ko
    ''' multiplier, 13 the Kp method (Rankine, Coulomb, Caquot, Lancellotta).
    ''' </summary>
    Private Sub RibbonDrop_Resist_ButtonClick(sender As Object, e As EventArgs) Handles RibbonDrop_Resist.ButtonClick
        Dim nPage As Integer = -1
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            With DesignSections(ds).Stages([iS])
                If .Resist_Kp Then nPage = 13
                If .Resist_Ko_Custom Then nPage = 10
                If .Resist_KpMult Then nPage = 4
            End With
        Catch ex As Exception
        End Try
        OpenQuickOptionsPage(nPage)
    End Sub

    ''' <summary>
    ''' Options of the analysis type: the non-linear (springs) options when springs are used,
    ''' otherwise the wedge options of the limit-equilibrium analysis.
    ''' </summary>
    Private Sub RibbonDrop_AnalysisType_ButtonClick(sender As Object, e As EventArgs) Handles RibbonDrop_AnalysisType.ButtonClick
        Dim nPage As Integer = 17
        Try
            If DesignSections(nDesignSection).Stages(0).UseSprings Then nPage = calculationToPerform.NL
        Catch ex As Exception
        End Try
        OpenQuickOptionsPage(nPage)
    End Sub

    ''' <summary>
    ''' Left-wall twin of RibbonDrop_RES2_FrictionMode_Click: the Caquot friction options of
    ''' Stages.
    ''' </summary>
    Private Sub RibbonDrop_RES_FrictionMode_DoubleClick(sender As Object, e As EventArgs) Handles RibbonDrop_RES_FrictionMode.DoubleClick
        Dim i As Integer = nDesignSection
        Dim ds As Integer = GetMyDSparent(DesignSections, i)
        Try
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(ds).Stages([iS]).UseWallFRP = True And DesignSections(ds).Stages([iS]).Resist_UseCaquot = True Then
                Dim f As New FRM_QuickCalcOptions([iS], False, False, ds, calculationToPerform.FricAngle)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>Toe stability options (page 21: passive, rotation and embedment FS).</summary>
    Private Sub SPLT_ToeFS_ButtonClick(sender As Object, e As EventArgs) Handles SPLT_ToeFS.ButtonClick
        OpenQuickOptionsPage(21)
    End Sub

    ''' <summary>Settlement options (page 6).</summary>
    Private Sub SPLT_Settlements_ButtonClick(sender As Object, e As EventArgs) Handles SPLT_Settlements.ButtonClick
        OpenQuickOptionsPage(6)
    End Sub

    ''' <summary>
    ''' The drop-down holds the trench result and table buttons; its main part runs the trench
    ''' stability analysis they show.
    ''' </summary>
    Private Sub SPLT_Trench_ButtonClick(sender As Object, e As EventArgs) Handles SPLT_Trench.ButtonClick
        BTN_AnalyzeTrench_Click(sender, e)
    End Sub

    ''' <summary>The default report is the report of the section shown.</summary>
    Private Sub SPLT_Reports_ButtonClick(sender As Object, e As EventArgs) Handles SPLT_Reports.ButtonClick
        BTN_REP_Print_DSreport_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Imports CPT logs with MOD_ImportCPT.ImportCPT.ImportFile, which reads them through the
    ''' geologismiki library; the main part of the CPT button and its geologismiki item do the same.
    ''' </summary>
    Private Sub BTN_CPT_ButtonClick(sender As Object, e As EventArgs) Handles BTN_CPT.ButtonClick, BTN_ImportGeologismiki.Click
        Try
            Dim imp As New MOD_ImportCPT.ImportCPT
            imp.ImportFile()
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    ''' <summary>
    ''' Turns the imported CPT logs into borings and soils (one soil per sample), with the mean
    ''' values (no statistical reduction).
    ''' </summary>
    Private Sub BTN_ExtractCPTtoBorings_Click(sender As Object, e As EventArgs) Handles BTN_ExtractCPTtoBorings.Click
        Try
            If MOD_ImportCPT.CPTlogs Is Nothing Then
                MsgBox("No CPT logs have been imported.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            Dim imp As New MOD_ImportCPT.ImportCPT
            Dim Istart As Integer = 0
            Dim Nfinish As Integer = MOD_ImportCPT.CPTlogs.GetUpperBound(0)
            ' The logs start at the wall top of the section shown, and their borings stand at the wall.
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim H_EL As Double = DesignSections(ds).MyWall(0).Top
            Dim DoRound As Boolean = True
            Dim TempM As Double = 0
            Dim FirstNew As Integer = Borings.GetUpperBound(0) + 1
            imp.GenerateSoilsFromCPT(Borings, Soils, MOD_ImportCPT.CPTlogs, Istart, Nfinish, H_EL, DoRound, TempM)
            For i As Integer = FirstNew To Borings.GetUpperBound(0)
                Borings(i).X = DesignSections(ds).MyWall(0).X
            Next
            Nsoils = Soils.GetUpperBound(0)
            Nborings = Borings.GetUpperBound(0)
            Update_TreeALL(TREE_ALL, False, 1, True)
            Update_TreeALL(TREE_ALL, False, 2, True)
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    ''' <summary>
    ''' Imports a DXF file into the section shown (ground surface, layer lines, water and soil
    ''' nails) with ModBorings.ImportDXFslope.
    ''' </summary>
    Private Sub BTN_ImportDXF_ButtonClick(sender As Object, e As EventArgs) Handles BTN_ImportDXF.ButtonClick
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim imp As New ModBorings.ImportDXFslope
            imp.ImportToDesignSection(DesignSections(ds))
            ResetCalculatedDesignSection(DesignSections(ds), False)
            Update_TreeALL(TREE_ALL, False, 0, True)
            UpdateNewGUIdesignSection(DesignSections(ds), DesignSections(ds).Stages(DesignSections(ds).StageCur))
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Structural material changes of the current stage: the editor adds and edits them.
    ''' </summary>
    Private Sub BTN_STR_MatChange2_ButtonClick(sender As Object, e As EventArgs) Handles BTN_STR_MatChange2.ButtonClick, BTN_Edit_STRmatChanges.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            Dim FRMMATchanges As New FRM_matChange(ds, [iS])
            Try
                FRMMATchanges.Dispose()
            Catch
            End Try
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Erases the material changes of the current stage (AllStagesB False) or all of them.
    ''' </summary>
    Private Sub EraseMaterialChanges(ByVal AllStagesB As Boolean)
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(ds).MAT_Changes Is Nothing Then Exit Sub
            Dim sMessage As String = "Would you like to erase the structural material changes of stage " & [iS] & "?"
            If AllStagesB Then sMessage = "Would you like to erase all structural material changes?"
            If MsgBox(sMessage, MsgBoxStyle.YesNo, "Trench: Warning") <> MsgBoxResult.Yes Then Exit Sub
            If AllStagesB Then
                DesignSections(ds).MAT_Changes = Nothing
            Else
                Dim Kept As New List(Of MOD_Materials.MaterialChange)
                For Each M As MOD_Materials.MaterialChange In DesignSections(ds).MAT_Changes
                    If M.ActStage <> [iS] Then Kept.Add(M)
                Next
                ' An empty list is stored as Nothing, as the project reader does for a section
                ' without changes.
                If Kept.Count = 0 Then
                    DesignSections(ds).MAT_Changes = Nothing
                Else
                    DesignSections(ds).MAT_Changes = Kept.ToArray
                End If
            End If
            ResetCalculatedDesignSection(DesignSections(ds), False)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    Private Sub BTN_STRmatChange_Erase_Click(sender As Object, e As EventArgs) Handles BTN_STRmatChange_Erase.Click
        EraseMaterialChanges(False)
    End Sub

    Private Sub BTN_STRmatChange_EraseAll_Click(sender As Object, e As EventArgs) Handles BTN_STRmatChange_EraseAll.Click
        EraseMaterialChanges(True)
    End Sub

#End Region

End Class
