Partial Public Class DeepMainElegant

#Region "Other buttons: analysis, sections, stages"

    ''' <summary>
    ''' Runs the analysis on the worker thread; the worker reads AnalyzeOneSection to choose
    ''' between all sections and the current one.
    ''' </summary>
    Private Sub btnCalcAll_Click(sender As Object, e As EventArgs) Handles btnCalcAll.Click
        AnalyzeOneSection = False
        AnalyzeWithThreading()
    End Sub

    Private Sub btnCalcSelected_Click(sender As Object, e As EventArgs) Handles btnCalcSelected.Click
        AnalyzeOneSection = True
        AnalyzeWithThreading()
    End Sub

    ''' <summary>
    ''' Slope stability is part of the analysis of the section (stage flag
    ''' AnalyzeSlopeStability), so the button analyses the section shown.
    ''' </summary>
    Private Sub BTN_SlopeCalculate_Click(sender As Object, e As EventArgs) Handles BTN_SlopeCalculate.Click
        AnalyzeOneSection = True
        AnalyzeWithThreading()
    End Sub

    ''' <summary>Mirror of btnMoveUp_Click: moves the current section one place down.</summary>
    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        Dim nMax, iCur, iDown As Integer
        Dim sTitle, sMessage As String
        nMax = DesignSections.GetUpperBound(0)
        If nMax = 0 Then
            sTitle = "Warning: Operation not valid."
            sMessage = "You must have atleast one design section to complete this operation"
            MsgBox(sMessage, vbOKOnly, sTitle)
            Exit Sub
        End If
        iCur = nDesignSection
        ' The last section cannot move down.
        If iCur < nMax Then
            iDown = iCur + 1
            sTitle = "Warning: Move design section down?"
            sMessage = "This action will move design section " + CStr(iCur) + ": " + DesignSections(iCur).Name + vbNewLine
            sMessage = sMessage + "to position " + CStr(iDown) + vbNewLine
            sMessage = sMessage + "Would you like to proceed?"
            Dim response = MsgBox(sMessage, MsgBoxStyle.YesNo, sTitle)
            If response = vbYes Then
                MoveDesignSection(DesignSections, iCur, iDown)
                RenameSectionTabs()
                UpdateGenTreeNow = True
                Me.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a section has moved: each view keeps its section index, so its tab takes the name
    ''' of the section now there.
    ''' </summary>
    Friend Sub RenameSectionTabs()
        For Each T As TabPage In TabControlDesignSection.TabPages
            If tabFormHash.ContainsKey(T) Then T.Text = DesignSections(tabFormHash(T).nSectionCur).Name
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the section list, the tree, the ribbon and the views after a wizard has changed
    ''' the model.
    ''' </summary>
    Private Sub RefreshAfterModelChange()
        Try
            Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)
        Catch ex As Exception
        End Try
        Try
            Update_TreeALL(TREE_ALL, False, 0, True)
        Catch ex As Exception
        End Try
        Try
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur))
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RBTN_Wizard_Click(sender As Object, e As EventArgs) Handles RBTN_Wizard.Click
        Try
            Dim f As New FRM_Wizard(nDesignSection)
            Try
                f.Dispose()
            Catch
            End Try
        Catch ex As Exception
        End Try
        RefreshAfterModelChange()
    End Sub

    ''' <summary>
    ''' The 3D wizard calls finishWizard3D itself when it ends.
    ''' </summary>
    Private Sub RBTN_Wizard3D_Click(sender As Object, e As EventArgs) Handles RBTN_Wizard3D.Click
        Dim ok As Boolean = False
        Try
            Dim f As New FRM_3Dwizard(nDesignSection, nWINDEX, ok, Me)
        Catch ex As Exception
        End Try
        RefreshAfterModelChange()
    End Sub

    Private Sub RBTN_ShowDiagrams_Click(sender As Object, e As EventArgs) Handles RBTN_ShowDiagrams.Click, BTN_TrenchResults.Click
        Try
            Dim nSec As Integer = nDesignSection
            Dim f As New FRM_Diagrams(nSec)
            f.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Seismic options of the current stage; nWINDEX 1 edits the right wall.
    ''' </summary>
    Private Sub RBTN_EQ_EditParatie_Click(sender As Object, e As EventArgs) Handles RBTN_EQ_EditParatie.Click
        Dim ds, [iS] As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            [iS] = DesignSections(nDesignSection).StageCur
            Dim f As New FRM_SeismicNew([iS], nWINDEX = 1, False, ds)
        Catch ex As Exception
        End Try
        Try
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages([iS]))
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Elastic load options (page 7: strip loads with the elastic solution, TXT_mElastic group).
    ''' </summary>
    Private Sub RBTN_ElasticLoadOoptions_Click(sender As Object, e As EventArgs) Handles RBTN_ElasticLoadOoptions.Click
        Try
            RaiseQuickCalculationOptions(7)
        Catch ex As Exception
        End Try
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>Options of the automatic redesign (optimisation) of the section.</summary>
    Private Sub RBTN_OptimizeOptions_Click(sender As Object, e As EventArgs) Handles RBTN_OptimizeOptions.Click
        Try
            Dim f = New FRM_RedesignOptions(nDesignSection)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Statistical parameters (page 9: iterations and confidence of the statistical analysis).
    ''' </summary>
    Private Sub RBTN_StatisticalSoilParam_Click(sender As Object, e As EventArgs) Handles RBTN_StatisticalSoilParam.Click
        Try
            RaiseQuickCalculationOptions(9)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RBTN_StripLoads_Table_Click(sender As Object, e As EventArgs) Handles RBTN_StripLoads_Table.Click
        Try
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            Dim nSec As Integer = nDesignSection
            Dim f As New FRM_Surcharges_Man([iS], nSec)
            f.Dispose()
        Catch ex As Exception
        End Try
        ExamineAllLinks(GetMyDSparent(DesignSections, nDesignSection), DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Opens the support editor on the first support of the section; the editor moves between
    ''' supports itself.
    ''' </summary>
    Private Sub RBTN_SupportsTable_Click(sender As Object, e As EventArgs) Handles RBTN_SupportsTable.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            If DesignSections(ds).Supports Is Nothing Then
                MsgBox("This design section has no supports.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            Dim sp As Integer = 0
            Dim changed As Boolean = False
            Dim f As New FRM_ModSupport(sp, DesignSections(nDesignSection).StageCur, ds, changed)
            If changed Then ResetCalculatedDesignSection(DesignSections(ds), False)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Duration (days) of the current stage: the end date follows, and every later stage starts
    ''' when the one before ends, as the wizard builds the stage times.
    ''' </summary>
    Private Sub RBTN_StageTimes_Click(sender As Object, e As EventArgs) Handles RBTN_StageTimes.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            Dim FRM As New FRM_GenericInput("Stage duration", "Duration of stage " & [iS] & " (days):", CStr(DesignSections(ds).Stages([iS]).Stage_Duration))
            If FRM.ShowDialog = Windows.Forms.DialogResult.OK And FRM.getValue <> "" Then
                Dim tempD As Double = CDbl(FRM.getValue)
                If tempD >= 0 Then
                    With DesignSections(ds)
                        .Stages([iS]).Stage_Duration = tempD
                        .Stages([iS]).Stage_EndDate = DateAdd(DateInterval.Day, .Stages([iS]).Stage_Duration, .Stages([iS]).Stage_StartDate)
                        For i As Integer = [iS] + 1 To .Stages.GetUpperBound(0)
                            .Stages(i).Stage_StartDate = .Stages(i - 1).Stage_EndDate
                            .Stages(i).Stage_EndDate = DateAdd(DateInterval.Day, .Stages(i).Stage_Duration, .Stages(i).Stage_StartDate)
                        Next
                    End With
                End If
            End If
            FRM.Dispose()
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Checks the model of the section shown and lists what was found.
    ''' </summary>
    Private Sub BTN_IntegrityCheck_Click(sender As Object, e As EventArgs) Handles BTN_IntegrityCheck.Click
        Dim echo As String = ""
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            CheckModelIntegrity(DesignSections(ds), echo, True)
        Catch ex As Exception
        End Try
        If echo = "" Then echo = "No problems were found."
        MsgBox(echo, MsgBoxStyle.OkOnly, "Trench: Model integrity check")
        refreshViews()
    End Sub

    ''' <summary>
    ''' Links the section shown to another section (its parent), as the code-case generator links
    ''' the sections it creates; index 0 and up, and not itself.
    ''' </summary>
    Private Sub BTN_LinkDS_Click(sender As Object, e As EventArgs) Handles BTN_LinkDS.Click
        Dim nCur As Integer = nDesignSection
        Try
            Dim FRM As New FRM_GenericInput("Link design section", "Index of the design section to link " & nCur & ": " & DesignSections(nCur).Name & " to:", "0")
            If FRM.ShowDialog = Windows.Forms.DialogResult.OK And FRM.getValue <> "" Then
                Dim k As Integer = CInt(FRM.getValue)
                If k < 0 Or k > DesignSections.GetUpperBound(0) Or k = nCur Then
                    MsgBox("Enter the index of another design section.", MsgBoxStyle.OkOnly, "Warning: Cannot Perform Operation")
                ElseIf DesignSections(k).LinkToDesignSection Then
                    MsgBox("Design section " & k & " is itself linked; select a non-linked section.", MsgBoxStyle.OkOnly, "Warning: Cannot Perform Operation")
                Else
                    DesignSections(nCur).LinkToDesignSection = True
                    DesignSections(nCur).LinkIndex = k
                    ExamineAllLinks(k, DesignSections)
                End If
            End If
            FRM.Dispose()
        Catch ex As Exception
        End Try
        RefreshAfterModelChange()
    End Sub

    ''' <summary>
    ''' One linked section per case of the soil code of the current stage.
    ''' </summary>
    Private Sub BTN_GenerateAllDS_Click(sender As Object, e As EventArgs) Handles BTN_GenerateAllDS.Click
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If Not DesignSections(ds).Stages([iS]).SoilCode_Use Then
                MsgBox("The current stage uses no soil code.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            GenerateSoilCodeSections(DesignSections(ds).Stages([iS]).SoilCode_Index)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stage commands of the ribbon run the stage menu of the section tab shown, so the tab's
    ''' stage strip is rebuilt the same way.
    ''' </summary>
    Private Sub BTN_Stage_Add_Click(sender As Object, e As EventArgs) Handles BTN_Stage_Add.Click
        Try
            tabFormHash(TabControlDesignSection.SelectedTab).AddStageToolStripMenuItem.PerformClick()
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub BTN_Stage_Insert_Click(sender As Object, e As EventArgs) Handles BTN_Stage_Insert.Click
        Try
            tabFormHash(TabControlDesignSection.SelectedTab).InsertStageToolStripMenuItem.PerformClick()
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub BTN_Stage_Delete_Click(sender As Object, e As EventArgs) Handles BTN_Stage_Delete.Click
        Try
            tabFormHash(TabControlDesignSection.SelectedTab).DeleteStageToolStripMenuItem.PerformClick()
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    Private Sub BTN_Stage_Copy_Click(sender As Object, e As EventArgs) Handles BTN_Stage_Copy.Click
        Try
            CopyStage = DesignSections(nDesignSection).StageCur
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pastes the surfaces and methods of the copied stage onto the current stage of the section
    ''' shown (both walls with two walls).
    ''' </summary>
    Private Sub BTN_Stage_Paste_Click(sender As Object, e As EventArgs) Handles BTN_Stage_Paste.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If CopyStage < 0 Or CopyStage > DesignSections(ds).Stages.GetUpperBound(0) Then
                MsgBox("Copy a stage first.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            If CopyStage = [iS] Then Exit Sub
            CopyStage_Surfaces(DesignSections(ds).Stages(CopyStage), DesignSections(ds).Stages([iS]), True)
            If DesignSections(ds).UseRightWall And DesignSections(ds).MyWall.GetUpperBound(0) > 0 Then
                CopyStage_Surfaces(DesignSections(ds).StagesR(CopyStage), DesignSections(ds).StagesR([iS]), True)
            End If
            ResetCalculatedDesignSection(DesignSections(ds), False)
            Update_GenTreeStageAssumptions(ds, [iS], DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

#Region "Other buttons: solver files and reports"

    ''' <summary>
    ''' The newest solver file with extension Ext of the section shown, from the folder the
    ''' non-linear run copies its files to (project folder\project name\Paratie\DSn_Files, or the
    ''' same under the work directory). Empty when there is none.
    ''' </summary>
    Private Function FindSectionSolverFile(ByVal Ext As String) As String
        Try
            If MyProjectFilename = "" Then Return ""
            Dim k As Integer = MyProjectFilename.LastIndexOf("\")
            Dim MyTxt As String
            If Not UseWorkDirectory Then
                MyTxt = MyProjectFilename.Substring(0, k + 1)
            Else
                MyTxt = WorkDirectory & "\"
            End If
            Dim PName As String = MyProjectFilename.Substring(k + 1)
            k = PName.LastIndexOf(".")
            If k > 0 Then PName = PName.Substring(0, k)
            MyTxt = MyTxt & PName & "\Paratie\DS" & nDesignSection & "_Files\"
            If Not IO.Directory.Exists(MyTxt) Then Return ""
            Dim Newest As String = ""
            Dim tNewest As Date = Date.MinValue
            For Each f As String In IO.Directory.GetFiles(MyTxt, "*." & Ext)
                If IO.File.GetLastWriteTime(f) > tNewest Then
                    tNewest = IO.File.GetLastWriteTime(f)
                    Newest = f
                End If
            Next
            Return Newest
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Sub OpenSectionSolverFile(ByVal Ext As String)
        Dim f As String = FindSectionSolverFile(Ext)
        If f = "" Then
            MsgBox("No " & Ext & " file of this design section was found." & vbCrLf &
                   "The solver files are kept only when they are copied to the project directory.", MsgBoxStyle.OkOnly, "Trench: Warning")
            Exit Sub
        End If
        Try
            Process.Start("notepad.exe", f)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RBTN_PAR_ShowInput_Click(sender As Object, e As EventArgs) Handles RBTN_PAR_ShowInput.Click
        OpenSectionSolverFile("INP")
    End Sub

    Private Sub RBTN_PAR_ShowOutput_Click(sender As Object, e As EventArgs) Handles RBTN_PAR_ShowOutput.Click
        OpenSectionSolverFile("OUT")
    End Sub

    Private Sub RBTN_PAR_ShowXYE_Click(sender As Object, e As EventArgs) Handles RBTN_PAR_ShowXYE.Click
        OpenSectionSolverFile("XYE")
    End Sub

    ''' <summary>The calculation log written by the scratch writer.</summary>
    Private Sub BTN_OpenScratch_Click(sender As Object, e As EventArgs) Handles BTN_OpenScratch.Click
        Try
            Dim f As String = MOD_ScratchWriter.MyScratch.DestinationFile
            If f Is Nothing OrElse f = "" OrElse Not IO.File.Exists(f) Then
                MsgBox("No calculation log was found.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            Process.Start("notepad.exe", f)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Shows a report in the print preview; Nothing (a failed report) shows nothing.</summary>
    Private Sub PreviewReport(ByVal xr As DevExpress.XtraReports.UI.XtraReport)
        Try
            If Not xr Is Nothing Then xr.ShowPreviewDialog()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_REP_Print_Current_Click(sender As Object, e As EventArgs) Handles BTN_REP_Print_Current.Click
        Dim rep As New MOD_Reports.PrintReport
        Try
            PreviewReport(createCurrentScreenReport(nDesignSection, DesignSections(nDesignSection).StageCur, rep))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_REP_Print_DSreport_Click(sender As Object, e As EventArgs) Handles BTN_REP_Print_DSreport.Click
        Dim rep As New MOD_Reports.PrintReport
        Try
            PreviewReport(createSectionReport(nDesignSection, rep, True))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_REP_Print_AllDS_Click(sender As Object, e As EventArgs) Handles BTN_REP_Print_AllDS.Click
        Dim rep As New MOD_Reports.PrintReport
        Try
            PreviewReport(createAllSectionsReport(rep, True))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_REP_Print_DSreportALL_Click(sender As Object, e As EventArgs) Handles BTN_REP_Print_DSreportALL.Click
        Try
            If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate
            PreviewReport(createReportFromTemplateAllDS(FRM_Reports.defaultTemplate, True))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_REP_Print_QuickSummary_Click(sender As Object, e As EventArgs) Handles BTN_REP_Print_QuickSummary.Click
        Try
            If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate
            PreviewReport(createReportQuickSummary(nDesignSection, True, True))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_REP_PrintSummary_Click(sender As Object, e As EventArgs) Handles BTN_REP_PrintSummary.Click
        Try
            If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate
            PreviewReport(createReportQuickSummaryAllDS())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Report options (FRM_Reports keeps them in its shared default template); both buttons open
    ''' the same dialog.
    ''' </summary>
    Private Sub BTN_REP_Options_Click(sender As Object, e As EventArgs) Handles BTN_REP_Options.Click, BTN_REP_FullOptions.Click
        Try
            Dim f As New FRM_Reports()
            f.ShowDialog()
            f.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Compares two batch result files and opens the comparison (written next to the first).
    ''' </summary>
    Private Sub BTN_CompareBatchFiles_Click(sender As Object, e As EventArgs) Handles BTN_CompareBatchFiles.Click
        Try
            Dim dlg As New OpenFileDialog
            dlg.Title = "First batch file"
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim F1 As String = dlg.FileName
            dlg.Title = "Second batch file"
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim F2 As String = dlg.FileName
            Dim MyDIR1 As String = IO.Path.GetDirectoryName(F1) & "\"
            MOD_ScratchWriter.MyScratch.CompareBatchFiles(F1, F2, MyDIR1)
        Catch ex As Exception
            MsgBox("The batch files could not be compared:" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Trench: Warning")
        End Try
    End Sub

#End Region

#Region "Other buttons: trench, soil nails, reinforcements"

    ''' <summary>
    ''' The trench combinations are shown for creating and editing them; OK analyses them.
    ''' </summary>
    Private Sub BTN_AnalyzeTrench_Click(sender As Object, e As EventArgs) Handles BTN_AnalyzeTrench.Click
        Try
            Dim f As New FRM_SlurryCombinations(GetMyDSparent(DesignSections, nDesignSection))
            If Not f.GetValues Then Exit Sub
            If MOD_SlurryTrench.SLcomb Is Nothing Then
                MsgBox("No trench combinations are defined.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            Dim slr As New MOD_SlurryTrench.SlurryCombination
            slr.AnalyzeTrenchStabilityT(MOD_SlurryTrench.SLcomb, DesignSections)
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The trench combination table, drawn on a page-sized picture (no printer is needed).
    ''' </summary>
    Private Sub BTN_Trench_TableResults_Click(sender As Object, e As EventArgs) Handles BTN_Trench_TableResults.Click
        Try
            If MOD_SlurryTrench.SLcomb Is Nothing Then Exit Sub
            Dim Page As New Bitmap(850, 1100)
            Using g As Graphics = Graphics.FromImage(Page)
                g.Clear(Color.White)
                TrenchTable_PrintPage(Me, New System.Drawing.Printing.PrintPageEventArgs(g, New Rectangle(50, 50, 750, 1000), New Rectangle(0, 0, 850, 1100), Nothing))
            End Using
            Dim f As New Form With {.Text = BTN_Trench_TableResults.Text, .Size = New Size(880, 700), .AutoScroll = True}
            f.Controls.Add(New PictureBox With {.Image = Page, .Size = Page.Size})
            f.Show(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The factor of safety tables of the calculated trench combinations (GenerateFSTHtable).</summary>
    Private Sub TOG_SLURRY_FS_TABLES_Click(sender As Object, e As EventArgs) Handles TOG_SLURRY_FS_TABLES.Click
        Try
            For Each f As FRM_TrenchTables In Application.OpenForms.OfType(Of FRM_TrenchTables)().ToList()
                f.Close()
            Next
            If TOG_SLURRY_FS_TABLES.Pressed And MOD_SlurryTrench.SLcomb IsNot Nothing Then
                Dim f As New FRM_TrenchTables(MOD_SlurryTrench.SLcomb)
                f.Show(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TrenchTable_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try
            Dim slr As New MOD_SlurryTrench.SlurryCombination
            slr.PrintSlurryCombinations(MOD_SlurryTrench.SLcomb, ev.MarginBounds.Left, ev.MarginBounds.Top, ev)
        Catch ex As Exception
        End Try
        ev.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Acts on every soil nail of the section shown: Action 0 activates and 1 deactivates them in
    ''' the current stage, 2 includes and 3 ignores their shear.
    ''' </summary>
    Private Sub ActOnSoilNails(ByVal Action As Integer)
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(ds).SoilNails Is Nothing Then Exit Sub
            For Each N As MOD_SlopeStabl.SoilNail In DesignSections(ds).SoilNails
                Select Case Action
                    Case 0
                        N.IsActive([iS]) = True
                    Case 1
                        N.IsActive([iS]) = False
                    Case 2
                        N.IncludeShear = True
                    Case 3
                        N.IncludeShear = False
                End Select
            Next
            ResetCalculatedDesignSection(DesignSections(ds), True)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub BTN_NailsActivate_Click(sender As Object, e As EventArgs) Handles BTN_NailsActivate.Click
        ActOnSoilNails(0)
    End Sub

    Private Sub BTN_NailsDeactivate_Click(sender As Object, e As EventArgs) Handles BTN_NailsDeactivate.Click
        ActOnSoilNails(1)
    End Sub

    Private Sub BTN_NailsIncludeShear_Click(sender As Object, e As EventArgs) Handles BTN_NailsIncludeShear.Click
        ActOnSoilNails(2)
    End Sub

    Private Sub BTN_NailsIgnoreShear_Click(sender As Object, e As EventArgs) Handles BTN_NailsIgnoreShear.Click
        ActOnSoilNails(3)
    End Sub

    ''' <summary>
    ''' Erases one kind of slope element of the section shown after the user confirms: 0 soil
    ''' nails, 1 soil reinforcements, 2 MSE walls.
    ''' </summary>
    Private Sub EraseSlopeElements(ByVal Kind As Integer)
        Dim ds As Integer
        Dim sWhat As String = "soil nails"
        If Kind = 1 Then sWhat = "soil reinforcements"
        If Kind = 2 Then sWhat = "MSE walls"
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            If MsgBox("Would you like to erase all " & sWhat & " of design section " & DesignSections(ds).Name & "?", MsgBoxStyle.YesNo, "Trench: Warning") <> MsgBoxResult.Yes Then Exit Sub
            Select Case Kind
                Case 0
                    DesignSections(ds).SoilNails = Nothing
                Case 1
                    DesignSections(ds).SoilReinforcements = Nothing
                Case 2
                    DesignSections(ds).MSEwalls = Nothing
            End Select
            ResetCalculatedDesignSection(DesignSections(ds), False)
            Update_TreeALL(TREE_ALL, False, 0, True)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub BTN_NailsErase_Click(sender As Object, e As EventArgs) Handles BTN_NailsErase.Click
        EraseSlopeElements(0)
    End Sub

    Private Sub BTN_SoilR_EraseAll_Click(sender As Object, e As EventArgs) Handles BTN_SoilR_EraseAll.Click
        EraseSlopeElements(1)
    End Sub

    Private Sub BTN_EraseMSEwalls_Click(sender As Object, e As EventArgs) Handles BTN_EraseMSEwalls.Click
        EraseSlopeElements(2)
    End Sub

    ''' <summary>
    ''' Moves every soil nail of the section shown onto the ground surface of the current stage.
    ''' </summary>
    Private Sub BTN_RepositionNails_Click(sender As Object, e As EventArgs) Handles BTN_RepositionNails.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            Dim ext As Double = 0
            If DesignSections(ds).SoilNails Is Nothing Then Exit Sub
            ' RepositionNails is a member of the nail class; the first nail runs it for all.
            DesignSections(ds).SoilNails(0).RepositionNails(DesignSections(ds).SoilNails, DesignSections(ds), [iS], ext)
            ResetCalculatedDesignSection(DesignSections(ds), True)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

End Class
