Partial Public Class DeepMainElegant

#Region "Crews, expenses, settings, project information, lists, batch, 2011 format"

    ''' <summary>
    ''' Crews of the construction team (wall installation crews first, as the cost form's wall
    ''' button opens them); after OK their average costs go to the unit costs of the project.
    ''' </summary>
    Private Sub RBTN_Crews_Click(sender As Object, e As EventArgs) Handles RBTN_Crews.Click
        Dim bOKPressed As Boolean
        Try
            Dim frm As New FRM_Crews(0, 0, bOKPressed, nDesignSection)
            If bOKPressed Then
                Pass_SelectedCrews_ToBasicCost(0, 0, DesignSections(nDesignSection).MyWall(0), TEAM, DEEP_COST(0))
            End If
            frm.Dispose()
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

    ''' <summary>
    ''' General expenses of the project (Expenses(0)); after OK the expense time line
    ''' (ExpenseTrack) is built again from all expenses.
    ''' </summary>
    Private Sub RBTN_Expenses_Click(sender As Object, e As EventArgs) Handles RBTN_Expenses.Click
        Try
            If Expenses Is Nothing Then SetDefaultExpenses()
            Dim f As New FRM_ItemTable("Expenses", GetType(Expense), Expenses(0).EXP)
            If f.ShowDialog(Me) = DialogResult.OK Then
                Expenses(0).EXP = f.GetItems(Of Expense)()
                If Expenses(0).EXP.Length = 0 Then SetDefaultExpenses()
                GenerateExpenseTracking(ExpenseTrack, Expenses)
            End If
            f.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnProjectInfo_Click(sender As Object, e As EventArgs) Handles btnProjectInfo.Click
        Dim f As New FRM_ProjectInfo("Project information", GeneralInfo)
        If f.ShowDialog(Me) = DialogResult.OK Then GeneralInfo = f.Info
        f.Dispose()
        refreshViews()
    End Sub

    ''' <summary>Information of the design section shown (its ProjectInfo and MyInfo).</summary>
    Private Sub btnDesignSectionInfo_Click(sender As Object, e As EventArgs) Handles btnDesignSectionInfo.Click
        Dim f As New FRM_ProjectInfo("Design section information: " & DesignSections(nDesignSection).Name, DesignSections(nDesignSection).ProjectInfo)
        If f.ShowDialog(Me) = DialogResult.OK Then
            DesignSections(nDesignSection).ProjectInfo = f.Info
            DesignSections(nDesignSection).MyInfo.Name = f.Info.Name
            DesignSections(nDesignSection).MyInfo.FileNumber = f.Info.FileNumber
            DesignSections(nDesignSection).MyInfo.Engineer = f.Info.Engineer
            DesignSections(nDesignSection).MyInfo.Company = f.Info.Company
            DesignSections(nDesignSection).MyInfo.CalcDate = f.Info.CalcDate
            DesignSections(nDesignSection).MyInfo.Description = f.Info.Description
        End If
        f.Dispose()
        refreshViews()
    End Sub

    ''' <summary>Program settings; OK writes TXTdata\Default.xml (FRM_Settings).</summary>
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        Dim f As New FRM_Settings()
        If f.ShowDialog(Me) = DialogResult.OK Then
            ' The autosave setting acts at once, as the start-up sets the timer.
            autosaveTimer.Interval = AutoSaveTime * 60 * 1000
            autosaveTimer.Enabled = AutoSave
        End If
        f.Dispose()
    End Sub

    ''' <summary>
    ''' User graphs (CustomUserGraphs, e.g. measured deflections): one row per graph with its design
    ''' section, wall, stages and points (MyZ elevations, MyVAL values); the active ones are drawn
    ''' with the deflection diagram (Draw_UserDeflections) and saved with the project.
    ''' </summary>
    Private Sub BTN_UserGraphs_Click(sender As Object, e As EventArgs) Handles BTN_UserGraphs.Click
        Dim f As New FRM_ItemTable("User graphs", GetType(CustomGraph), CustomUserGraphs)
        If f.ShowDialog(Me) = DialogResult.OK Then
            CustomUserGraphs = f.GetItems(Of CustomGraph)()
            If CustomUserGraphs.Length = 0 Then CustomUserGraphs = Nothing
        End If
        f.Dispose()
        refreshViews()
    End Sub

    Private Sub BTN_SteelStrips_Click(sender As Object, e As EventArgs) Handles BTN_SteelStrips.Click
        Dim f As New FRM_ItemTable("Steel strips", GetType(SteelStrip), SteelStrips)
        If f.ShowDialog(Me) = DialogResult.OK Then SteelStrips = f.GetItems(Of SteelStrip)()
        f.Dispose()
    End Sub

    Private Sub BTN_Geogrids_Click(sender As Object, e As EventArgs) Handles BTN_Geogrids.Click
        Dim f As New FRM_ItemTable("Geogrids", GetType(GeoGrid), GeoGrids)
        If f.ShowDialog(Me) = DialogResult.OK Then GeoGrids = f.GetItems(Of GeoGrid)()
        f.Dispose()
    End Sub

    Private Sub BTN_Geotextiles_Click(sender As Object, e As EventArgs) Handles BTN_Geotextiles.Click
        Dim f As New FRM_ItemTable("Geotextiles", GetType(Geotextile), Geotextiles)
        If f.ShowDialog(Me) = DialogResult.OK Then Geotextiles = f.GetItems(Of Geotextile)()
        f.Dispose()
    End Sub

    ''' <summary>Axial capacity settings of the piles (PileSettings(0), the one the analysis uses).</summary>
    Private Sub BTN_PileSettings_Click(sender As Object, e As EventArgs) Handles BTN_PileSettings.Click
        If PileSettings Is Nothing Then Reset_PileSettings(GeneralInfo.UnitSystem)
        Dim f As New FRM_ItemTable("Pile settings", GetType(PileSetting), PileSettings, False)
        If f.ShowDialog(Me) = DialogResult.OK AndAlso f.Items.Count > 0 Then
            PileSettings = f.GetItems(Of PileSetting)()
            ResetCalculatedDesignSection(DesignSections(nDesignSection), True)
        End If
        f.Dispose()
        refreshViews()
    End Sub

    ''' <summary>
    ''' Footings table: the footings (added on the section view) with their dimensions and position;
    ''' rows can be edited and deleted.
    ''' </summary>
    Private Sub RBTN_FootingTable_Click(sender As Object, e As EventArgs) Handles RBTN_FootingTable.Click
        Dim f As New FRM_ItemTable("Footings", GetType(MOD_Footings.Footing), ModMain.Footings, False)
        If f.ShowDialog(Me) = DialogResult.OK Then
            ModMain.Footings = f.GetItems(Of MOD_Footings.Footing)()
            If ModMain.Footings.Length = 0 Then ModMain.Footings = Nothing
            ResetCalculatedDesignSection(DesignSections(nDesignSection), True)
        End If
        f.Dispose()
        refreshViews()
    End Sub

    ''' <summary>
    ''' The project in the file format of the 2011 releases (version 8.191, the last 8.x format the
    ''' project writers and readers know; the slab writer writes the layout of 8.152 on, so an
    ''' earlier 8.x number would give a file that Open cannot read).
    ''' </summary>
    Private Sub BTN_SaveAsVersion2011_1_Click(sender As Object, e As EventArgs) Handles BTN_SaveAsVersion2011_1.Click
        SaveFileDialog2.Filter = ProjectFileFilter
        SaveFileDialog2.DefaultExt = "TR3D"
        SaveFileDialog2.AddExtension = True
        SaveFileDialog2.OverwritePrompt = True
        SaveFileDialog2.Title = "Save as 2011 version"
        If SaveFileDialog2.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim nF As Integer = FreeFile()
        Try
            FileOpen(nF, SaveFileDialog2.FileName, OpenMode.Output)
            GetMyInputToText_V8(8.191, DesignSections, GeneralInfo, False, "", Now.ToString(Globalization.CultureInfo.InvariantCulture), nF)
        Catch ex As Exception
            MsgBox("The file could not be saved:" & vbNewLine & SaveFileDialog2.FileName & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Trench: Error Saving File")
        Finally
            FileClose(nF)
        End Try
    End Sub

    Private Sub BTN_PerformBatchTesting_Click(sender As Object, e As EventArgs) Handles BTN_PerformBatchTesting.Click
        PerformBatchTesting(False)
    End Sub

    Private Sub BTN_PerformBatchTestingWithSave_Click(sender As Object, e As EventArgs) Handles BTN_PerformBatchTestingWithSave.Click
        PerformBatchTesting(True)
    End Sub

    ''' <summary>
    ''' Batch test: every project file (*.TR3D) of a folder is opened and all its design sections
    ''' analysed; the summary table of the sections (CreateSummaryTableAllDesignSectionsExtendedView,
    ''' 28 rows) is written as one block per file to BATCH_&lt;date&gt;.TXT in that folder, as
    ''' ScratchWriter.BatchReadCalcString reads it (&lt;START&gt;, &lt;FILE&gt;, &lt;DS&gt;,
    ''' &lt;CALCULATED&gt; or &lt;NOCALC&gt;, one tab-separated line per section, &lt;END&gt;), for
    ''' BTN_CompareBatchFiles. SaveB saves each analysed project too. The project open before
    ''' comes back afterwards.
    ''' </summary>
    Private Sub PerformBatchTesting(ByVal SaveB As Boolean)
        Dim dlg As New FolderBrowserDialog
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim Folder As String = dlg.SelectedPath
        Dim Files() As String = IO.Directory.GetFiles(Folder, "*.TR3D")
        If Files.Length = 0 Then
            MsgBox("The folder holds no project files:" & vbNewLine & Folder, MsgBoxStyle.OkOnly, "Trench: Batch Testing")
            Exit Sub
        End If
        Array.Sort(Files)
        Dim OldFile As String = MyProjectFilename
        Dim TempFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "BatchCurrentProject.TR3D")
        WriteProjectFile(TempFile)
        Dim BatchFile As String = IO.Path.Combine(Folder, "BATCH_" & Now.ToString("yyyyMMdd_HHmmss") & ".TXT")
        Dim Sb As New System.Text.StringBuilder
        For Each F As String In Files
            Dim Calculated As Boolean = True
            Dim S(,) As String = Nothing
            Try
                ReadProjectFile(F)
                For nSec As Integer = 0 To DesignSections.GetUpperBound(0)
                    CalculateALL(DesignSections(nSec), New TextBox, New TextBox, nSec, New ProgressBar, 0)
                    If Not DesignSections(nSec).IsCalculated Then Calculated = False
                Next
                CreateSummaryTableAllDesignSectionsExtendedView(DesignSections, S, False)
                If SaveB Then WriteProjectFile(F)
            Catch ex As Exception
                Calculated = False
            End Try
            Sb.Append("<START>" & vbNewLine & "<FILE>" & F & vbNewLine)
            If S IsNot Nothing Then
                Sb.Append("<DS>" & S.GetUpperBound(1) & vbNewLine)
                Sb.Append(If(Calculated, "<CALCULATED>", "<NOCALC>") & vbNewLine)
                For i As Integer = 0 To S.GetUpperBound(1)
                    For j As Integer = 0 To 27
                        Sb.Append(S(j, i) & vbTab)
                    Next
                    Sb.Append(vbNewLine)
                Next
            Else
                Sb.Append("<DS>0" & vbNewLine & "<NOCALC>" & vbNewLine)
            End If
            Sb.Append("<END>" & vbNewLine)
        Next
        IO.File.WriteAllText(BatchFile, Sb.ToString)
        Try
            OpenAFile(TempFile)
        Catch ex As Exception
        End Try
        MyProjectFilename = OldFile
        If OldFile = "" Then Me.Text = Me.Tag & "New Project" Else Me.Text = Me.Tag & OldFile
        MsgBox(Files.Length & " project files tested; results in" & vbNewLine & BatchFile, MsgBoxStyle.OkOnly, "Trench: Batch Testing")
    End Sub

#End Region

End Class
