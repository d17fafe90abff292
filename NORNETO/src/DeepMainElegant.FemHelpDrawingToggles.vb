' Ribbon handlers for the main form that turn clicks and typed values into changes on the
' design-section model, and open help folders and sample files. Handlers that edit data first
' resolve the parent of the selected section with GetMyDSparent, while the current stage is still
' read from the selected section itself. They then write either through Update_Calc_CommandNewDS
' with a numeric option code or straight into the Stages/StagesR arrays. Afterwards they call
' ExamineAllLinks (or ExamineAllLinksSlope), refreshViews and Invalidate, so linked data and views
' catch up with the change. Drawing toggles only hand a named key and their pressed state to
' PushButton.
Imports NORNETO.BARS64
Imports NORNETO.TOOLS
Imports Elegant.Ui
Imports xcad
Imports CBIOS4NET
Partial Public Class DeepMainElegant
 Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Stores the wedge toggle's state as option code 32 on the parent section, starting from the
    ''' stage that is current in the selected section. Answering Yes sets sFil, which is passed on
    ''' to apply the value to all stages. Any exception is swallowed, and the links and views are
    ''' refreshed either way.
    ''' </summary>
    Private Sub TOG_OptimizeWedge_Click(sender As Object, e As EventArgs) Handles TOG_OptimizeWedge.Click
        Dim myuc As Integer = nDesignSection
        Dim PercP As Integer
        Dim PercSTD As Integer
        Dim st As String
        Dim answer As Integer
        myuc = GetMyDSparent(DesignSections, myuc)
        st = "Would you like to apply these settings to all stages?" & vbCrLf
        Dim newvalue As Boolean
        Dim sFil As Boolean
        Try
            newvalue = TOG_OptimizeWedge.Pressed
            answer = MsgBox(st, MsgBoxStyle.YesNo, "Warning: Apply change to all stages?")
            If answer = vbYes Then sFil = True Else sFil = False
            Dim SrcStep = DesignSections(nDesignSection).StageCur
            Dim ik As Integer
            Call Update_Calc_CommandNewDS(DesignSections(myuc), SrcStep, 32, newvalue, 0, sFil, False, 0, ik)
        Catch ex As Exception

        End Try
        ExamineAllLinks(myuc, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
#Region "2D Factor of Safety and initial tensions"
    ''' <summary>
    ''' The four K toggles share one pattern. KaC1 and KaC2 both send code 33, and KpC1 and KpC2
    ''' both send code 34. The eighth argument separates them: 0 for the C1 buttons and 1 for the C2
    ''' buttons.
    ''' </summary>
    Private Sub TOG_KaC1_Clicked(sender As Object, e As EventArgs) Handles TOG_KaC1.Click
        Dim myuc As Integer = nDesignSection
        Dim PercP As Integer
        Dim PercSTD As Integer
        Dim st As String
        Dim answer As Integer
        myuc = GetMyDSparent(DesignSections, myuc)
        st = "Would you like to apply these settings to all stages?" & vbCrLf
        Dim newvalue As Boolean
        Dim sFil As Boolean
        Try
            newvalue = TOG_KaC1.Pressed
            answer = MsgBox(st, MsgBoxStyle.YesNo, "Warning: Apply change to all stages?")
            If answer = vbYes Then sFil = True Else sFil = False
            Dim SrcStep = DesignSections(nDesignSection).StageCur
            Dim ik As Integer
            ' Code 33, index 0. ik is passed but never read afterwards in this handler.
            Call Update_Calc_CommandNewDS(DesignSections(myuc), SrcStep, 33, newvalue, 0, sFil, False, 0, ik)
        Catch ex As Exception

        End Try
        ExamineAllLinks(myuc, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TOG_KpC1_Clicked(sender As Object, e As EventArgs) Handles TOG_KpC1.Click
        Dim myuc As Integer = nDesignSection
        Dim PercP As Integer
        Dim PercSTD As Integer
        Dim st As String
        Dim answer As Integer
        myuc = GetMyDSparent(DesignSections, myuc)
        st = "Would you like to apply these settings to all stages?" & vbCrLf
        Dim newvalue As Boolean
        Dim sFil As Boolean
        Try
            newvalue = TOG_KpC1.Pressed
            answer = MsgBox(st, MsgBoxStyle.YesNo, "Warning: Apply change to all stages?")
            If answer = vbYes Then sFil = True Else sFil = False
            Dim SrcStep = DesignSections(nDesignSection).StageCur
            Dim ik As Integer
            Call Update_Calc_CommandNewDS(DesignSections(myuc), SrcStep, 34, newvalue, 0, sFil, False, 0, ik)
        Catch ex As Exception

        End Try
        ExamineAllLinks(myuc, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TOG_KaC2_Clicked(sender As Object, e As EventArgs) Handles TOG_KaC2.Click
        Dim myuc As Integer = nDesignSection
        Dim PercP As Integer
        Dim PercSTD As Integer
        Dim st As String
        Dim answer As Integer
        myuc = GetMyDSparent(DesignSections, myuc)
        st = "Would you like to apply these settings to all stages?" & vbCrLf
        Dim newvalue As Boolean
        Dim sFil As Boolean
        Try
            newvalue = TOG_KaC2.Pressed
            answer = MsgBox(st, MsgBoxStyle.YesNo, "Warning: Apply change to all stages?")
            If answer = vbYes Then sFil = True Else sFil = False
            Dim SrcStep = DesignSections(nDesignSection).StageCur
            Dim ik As Integer
            ' Same code as TOG_KaC1 (33), but with index 1 in place of 0.
            Call Update_Calc_CommandNewDS(DesignSections(myuc), SrcStep, 33, newvalue, 0, sFil, False, 1, ik)
        Catch ex As Exception

        End Try
        ExamineAllLinks(myuc, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TOG_KpC2_Clicked(sender As Object, e As EventArgs) Handles TOG_KpC2.Click
        Dim myuc As Integer = nDesignSection
        Dim PercP As Integer
        Dim PercSTD As Integer
        Dim st As String
        Dim answer As Integer
        myuc = GetMyDSparent(DesignSections, myuc)
        st = "Would you like to apply these settings to all stages?" & vbCrLf
        Dim newvalue As Boolean
        Dim sFil As Boolean
        Try
            newvalue = TOG_KpC2.Pressed
            answer = MsgBox(st, MsgBoxStyle.YesNo, "Warning: Apply change to all stages?")
            If answer = vbYes Then sFil = True Else sFil = False
            Dim SrcStep = DesignSections(nDesignSection).StageCur
            Dim ik As Integer
            ' Same code as TOG_KpC1 (34), but with index 1 in place of 0.
            Call Update_Calc_CommandNewDS(DesignSections(myuc), SrcStep, 34, newvalue, 0, sFil, False, 1, ik)
        Catch ex As Exception

        End Try
        ExamineAllLinks(myuc, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
#End Region

#Region "Details on FEM Wall Analysis"

    ''' <summary>
    ''' Copies the checkbox state into STRIP_UseParatie on every stage of the parent section, with
    ''' no prompt.
    ''' </summary>
    Private Sub CHK_UseStripParatie_Click(sender As Object, e As EventArgs) Handles CHK_UseStripParatie.Click
        Dim wal1 As Integer = -1
        Dim wal2 As Integer = -1
        Dim st As String
        Dim sqlSTUFF As String
        Dim uc1 As Integer
        Try
            uc1 = nDesignSection
            uc1 = GetMyDSparent(DesignSections, uc1)
            Dim SrcStep As Integer = DesignSections(nDesignSection).StageCur
            Dim myvalue As Integer = 0
            myvalue = CHK_UseWall.SelectedIndex
            myvalue = Math.Max(myvalue, 0)
            If CHK_UseWall.Items.Count > 1 Then
                ' When the list has at least two items and the first two are both checked, myvalue
                ' becomes 2; otherwise it keeps the selected index, floored at 0.
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    myvalue = 2
                End If
            End If
            Dim i As Integer
            Dim i0 As Integer = 0
            Dim i1 As Integer = DesignSections(uc1).Stages.GetUpperBound(0)
            ' The inner Try lets a failure partway through the loop keep the stages already
            ' written, and still lets the ribbon update below run.
            Try
                For i = i0 To i1
                    ' StagesR is written only when MyWall's upper bound is above 0, that is, when
                    ' the section holds more than one wall entry.
                    If DesignSections(uc1).MyWall.GetUpperBound(0) > 0 Then
                        DesignSections(uc1).Stages(i).STRIP_UseParatie = CHK_UseStripParatie.Checked
                        DesignSections(uc1).StagesR(i).STRIP_UseParatie = CHK_UseStripParatie.Checked
                    Else
                        DesignSections(uc1).Stages(i).STRIP_UseParatie = CHK_UseStripParatie.Checked
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Ribbon enabling follows stage 0's UseConventional flag, whichever stage is current.
            Call EnableConventionalRibbons(DesignSections(uc1).Stages(0).UseConventional, DesignSections(uc1))
        Catch ex As Exception

        End Try
        Call ExamineAllLinks(uc1, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Runs on both Validated and LostFocus, and the Enter key also calls it directly. The early
    ''' exit on an unchanged value keeps the user from being asked a second time when focus later
    ''' leaves the box.
    ''' </summary>
    Private Sub TXTmElastic_Validated(sender As Object, e As EventArgs) Handles TXT_mElastic.Validated, TXT_mElastic.LostFocus
        Dim wal1 As Integer = -1
        Dim st As String
        Dim i As Integer
        Dim i0, i1, ir As Integer
        Dim answer As Integer
        Dim SrcStep As Integer
        Dim MonolithicOption As Boolean
        Dim hOLD As Double
        Dim myvalue As Integer = 0
        Dim uc1 As Integer
        Try
            uc1 = nDesignSection
            uc1 = GetMyDSparent(DesignSections, uc1)
            SrcStep = DesignSections(nDesignSection).StageCur
            myvalue = 0
            myvalue = CHK_UseWall.SelectedIndex
            myvalue = Math.Max(myvalue, 0)
            ' Implicit String-to-Double conversion. Text that is not numeric throws, and the outer
            ' Catch then puts the stored value back into the box.
            hOLD = TXT_mElastic.Text
            ' The value is floored at 1, so typing 0.5 stores 1.
            hOLD = Math.Max(hOLD, 1)
            ' The comparison is against the parent section's current stage. When nothing changed,
            ' the handler leaves before the prompt and before the refresh at the end.
            If hOLD = DesignSections(uc1).Stages(SrcStep).mElasticLoads Then
                Exit Sub
            End If
            Dim stCaption As String
            ' LangNumber 1 selects the Italian caption and prompt; any other value selects
            ' English.
            If LangNumber = 1 Then
                stCaption = "ParatiePlus: Avviso"
                st = "Si raccomanda di applicare questa impostazione a tutte le fasi." & vbCrLf
                st = st & "Si desidera applicare impostazione a tutte le fasi?"
            Else
                stCaption = "Trench: Warning"
                st = "It is recommended to apply this setting for all stages." & vbCrLf
                st = st & "Would you like to apply this setting for all stages?"
            End If
            answer = MsgBox(st, MsgBoxStyle.YesNo, stCaption)
            ' No means only the current stage is written (i0 = ir = StageCur). Yes widens the
            ' range to stage 0 through the last stage of the parent section.
            i0 = DesignSections(nDesignSection).StageCur
            ir = i0
            If answer = vbYes Then
                i0 = 0
                ir = DesignSections(uc1).Stages.GetUpperBound(0)
            End If
            Try
                For i = i0 To ir
                    If DesignSections(uc1).MyWall.GetUpperBound(0) > 0 Then
                        DesignSections(uc1).Stages(i).mElasticLoads = hOLD
                        DesignSections(uc1).StagesR(i).mElasticLoads = hOLD
                    Else
                        DesignSections(uc1).Stages(i).mElasticLoads = hOLD
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Writes back the clamped value, so an entry of 0.5 shows as 1.
            TXT_mElastic.Text = hOLD
        Catch ex As Exception
            Try
                ' Fallback chain: restore the stored value, and if even that fails, show 1.
                TXT_mElastic.Text = DesignSections(uc1).Stages(SrcStep).mElasticLoads
            Catch ex0 As Exception
                TXT_mElastic.Text = 1
            End Try
        End Try

        Call ExamineAllLinks(uc1, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TXT_mElastic_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TXT_mElastic.KeyDown
        Dim stInputn As String
        Try
            stInputn = e.KeyValue.ToString
            ' KeyValue 13 is Enter. The validation handler is called with Nothing for its
            ' EventArgs, which it never reads.
            If stInputn = ("13") Then ' Code for Return/Enter key 
                ' in KeyPress (not KeyEventArgs e As KeyEventArgs), one can use e.KeyChar = Chr(13) instead
                ' VB KeyCodes  https://msdn.microsoft.com/en-us/library/system.windows.forms.keys(v=vs.71).aspx
                ' C# KeyCodes  https://msdn.microsoft.com/en-us/library/system.windows.forms.keys(v=vs.110).aspx
                TXTmElastic_Validated(sender, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unlike the modulus box, this one always writes the angle to every stage of the parent
    ''' section and asks nothing.
    ''' </summary>
    Private Sub TXTthetaLoad_Validated(sender As Object, e As EventArgs) Handles TXT_ThetaLoads.Validated, TXT_ThetaLoads.LostFocus
        Dim wal1 As Integer = -1
        Dim st As String
        Dim i As Integer
        Dim i0, i1 As Integer
        Dim answer As Integer
        Dim SrcStep As Integer
        Dim hOLD As Double
        Dim myvalue As Integer = 0
        Dim uc1 As Integer
        Try
            uc1 = nDesignSection
            uc1 = GetMyDSparent(DesignSections, uc1)
            SrcStep = DesignSections(nDesignSection).StageCur
            myvalue = 0
            myvalue = CHK_UseWall.SelectedIndex
            myvalue = Math.Max(myvalue, 0)
            hOLD = TXT_ThetaLoads.Text
            ' The value is clamped to the range 5 to 80: 90 becomes 80, and 2 becomes 5.
            hOLD = Math.Min(hOLD, 80)
            hOLD = Math.Max(hOLD, 5)
            ' Only the current stage is compared, so an unchanged value leaves without refreshing.
            If hOLD = DesignSections(uc1).Stages(SrcStep).STRIP_BETA Then
                Exit Sub
            End If
            i0 = 0
            i1 = DesignSections(uc1).Stages.GetUpperBound(0)
            Try
                For i = i0 To i1
                    If DesignSections(uc1).MyWall.GetUpperBound(0) > 0 Then
                        DesignSections(uc1).Stages(i).STRIP_BETA = hOLD
                        DesignSections(uc1).StagesR(i).STRIP_BETA = hOLD
                    Else
                        DesignSections(uc1).Stages(i).STRIP_BETA = hOLD
                    End If
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Try
                ' Reached only when conversion or indexing throws. The box then shows the stored
                ' STRIP_BETA, or 1 if that cannot be read either.
                TXT_ThetaLoads.Text = DesignSections(uc1).Stages(SrcStep).STRIP_BETA
            Catch ex0 As Exception
                TXT_ThetaLoads.Text = 1
            End Try
        End Try

        Call ExamineAllLinks(uc1, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TXTthetaLoad_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TXT_ThetaLoads.KeyDown
        Dim stInputn As String
        Try
            stInputn = e.KeyValue.ToString
            ' Enter key (KeyValue 13), handled the same way as in the modulus box.
            If stInputn = ("13") Then ' Code for Return/Enter key 
                TXTthetaLoad_Validated(sender, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Help, Support, Learning and external links"

    ''' <summary>
    ''' Opens Explorer on the documentation folder under ParentDirectory. The path is concatenated
    ''' directly, so ParentDirectory has to end with a separator. Any failure to start the process
    ''' is ignored.
    ''' </summary>
    Private Sub BTN_OpenDocs_Click(sender As Object, e As EventArgs) Handles BTN_OpenDocs.Click
        Try
            Dim path As String
            If LangNumber = 1 Then
                path = ParentDirectory & "Doc\ITA"
            Else
                path = ParentDirectory & "Doc\ENG"
            End If
            Process.Start("explorer.exe", path)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Points the shared OpenFileDialog1 at the limit-equilibrium examples for one OpenAFile call,
    ''' then restores the folder it had before.
    ''' </summary>
    Private Sub BTN_OpenExamplesClassic_Click(sender As Object, e As EventArgs) Handles BTN_OpenExamplesClassic.Click
        Dim st As String
        Try
            ' Saved before Reset, because Reset clears InitialDirectory along with the dialog's
            ' other properties.
            st = OpenFileDialog1.InitialDirectory
        Catch ex As Exception

        End Try
        Try
            OpenFileDialog1.Reset()
            OpenFileDialog1.InitialDirectory = ParentDirectory & "Examples\Limit_Equilibrium_Examples"
            ' FileName is set to the folder path itself, so the dialog opens with that folder as
            ' the name.
            OpenFileDialog1.FileName = OpenFileDialog1.InitialDirectory
        Catch ex As Exception

        End Try
        Try
            Call OpenAFile("")
        Catch ex As Exception
        End Try
        Try
            ' An empty saved folder is not restored, so after Reset the dialog is left with the
            ' examples folder.
            If st = "" Then
            Else
                OpenFileDialog1.InitialDirectory = st
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same scheme as BTN_OpenDocs, with the Tutorials subfolder.
    ''' </summary>
    Private Sub BTN_Tutorials_Click(sender As Object, e As EventArgs) Handles BTN_Tutorials.Click
        Try
            Dim path As String
            If LangNumber = 1 Then
                path = ParentDirectory & "Doc\ITA\Tutorials"
            Else
                path = ParentDirectory & "Doc\ENG\Tutorials"
            End If
            Process.Start("explorer.exe", path)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same save/reset/open/restore sequence as the classic-examples button. The folder here is the
    ''' technical-documentation directory for the active language.
    ''' </summary>
    Private Sub BTN_OpenExamplesNL_Click(sender As Object, e As EventArgs) Handles BTN_OpenExamplesNL.Click
        Dim st As String
        Try
            st = OpenFileDialog1.InitialDirectory
        Catch ex As Exception

        End Try
        Try
            OpenFileDialog1.Reset()
            If LangNumber = 1 Then
                OpenFileDialog1.InitialDirectory = ParentDirectory & "DOC\ITA\Documentazione tecnica"
            Else

                OpenFileDialog1.InitialDirectory = ParentDirectory & "DOC\ENG\Technical documentation"
            End If
            OpenFileDialog1.FileName = OpenFileDialog1.InitialDirectory
        Catch ex As Exception

        End Try
        Try
            Call OpenAFile("")
        Catch ex As Exception
        End Try
        Try
            If st = "" Then
            Else
                OpenFileDialog1.InitialDirectory = st
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Whatever FRM_Helical does must happen inside its constructor, because the instance is
    ''' disposed on the next line. After that, TREE_ALL is rebuilt with argument 31.
    ''' </summary>
    Private Sub BTN_Helical_Click(sender As Object, e As EventArgs) Handles BTN_Helical.Click
        Dim ff As New FRM_Helical(0, nDesignSection)
        ff.Dispose()
        Try
            Update_TreeALL(TREE_ALL, False, 31, True)
        Catch ex As Exception
        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the checkbox into the global option flag only. Nothing is refreshed here.
    ''' </summary>
    Private Sub CHK_IgnoreComments_Clicked(sender As Object, e As EventArgs) Handles CHK_IgnoreComments.Click
        OptionIgnoreParatieCommentsB = CHK_IgnoreComments.Checked
    End Sub

    ''' <summary>
    ''' Same scheme as BTN_OpenDocs, with the manuals subfolder, whose name differs by language.
    ''' </summary>
    Private Sub BTN_OpenTheoryMan_Click(sender As Object, e As EventArgs) Handles BTN_OpenTheoryMan.Click
        Try
            Dim path As String
            If LangNumber = 1 Then
                path = ParentDirectory & "Doc\ITA\Manuali"
            Else
                path = ParentDirectory & "Doc\ENG\Manuals"
            End If
            Process.Start("explorer.exe", path)
        Catch ex As Exception
        End Try
    End Sub

#Region "Deep View buttons"

    ''' <summary>
    ''' Hands the design-support mode to PushButton and then redraws. The drawing toggles below skip
    ''' the redraw.
    ''' </summary>
    Private Sub BTN_DES_Support_PressedChanged(sender As Object, e As EventArgs) Handles BTN_DES_Support.Click
        PushButton("PushDesignSupport", BTN_DES_Support.Pressed)
        refreshViews()
    End Sub
#End Region


    ''' <summary>
    ''' The form reference is not kept, so everything the dialog does has to happen when it is
    ''' constructed. Errors are ignored.
    ''' </summary>
    Private Sub BTN_Redesign_Options_Click(sender As Object, e As EventArgs) Handles BTN_Redesign_Options.Click
        Try
            Dim f = New FRM_RedesignOptions(nDesignSection)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BTN_WedgeOptions_Click(sender As Object, e As EventArgs) Handles BTN_WedgeOptions.Click
        ' 17 identifies this caller to RaiseQuickCalculationOptions.
        Dim Source = 17
        Try
            Call RaiseQuickCalculationOptions(Source)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Each drawing toggle below sends PushButton a fixed key plus its own pressed state.
    ''' PushButton decides what the key does and whether other modes are released.
    ''' </summary>
    Private Sub TogAddLeftWall_Click(sender As Object, e As EventArgs) Handles TOG_AddLeftWallBeam.Click
        PushButton("PushAddLeftWall", TOG_AddLeftWallBeam.Pressed)
    End Sub

    Private Sub TogAddRightWall_Click(sender As Object, e As EventArgs) Handles TOG_AddRightWallbeam.Click
        PushButton("PushAddRightWall", TOG_AddRightWallbeam.Pressed)
    End Sub

    Private Sub TOG_SLOPE_RECT_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_RECT.Click
        PushButton("PushAddSlopeRect", TOG_SLOPE_RECT.Pressed)
    End Sub

    Private Sub TOG_SLOPE_RADIUS_2P_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_RADIUS_2P.Click
        PushButton("PushAddSlopeRadius", TOG_SLOPE_RADIUS_2P.Pressed)
    End Sub

    Private Sub TOG_SLOPE_RSINGLE_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_Rsingle.Click
        PushButton("PushAddSlopeRadiusSingle", TOG_SLOPE_Rsingle.Pressed)
    End Sub

    Private Sub TOG_DRAWGWT_Click(sender As Object, e As EventArgs) Handles TOG_DrawGWT.Click
        PushButton("PushDrawWater", TOG_DrawGWT.Pressed)
    End Sub

    Private Sub TOG_DrawUserSlope_PressedChanged(sender As Object, e As EventArgs) Handles TOG_DrawUserSlope.Click
        PushButton("PushDrawCustomSlope", TOG_DrawUserSlope.Pressed)
    End Sub

    Private Sub TOG_SlopeDrawBlockPTS_Click(sender As Object, e As EventArgs) Handles TOG_SlopeDrawBlockPTS.Click
        PushButton("PushAddSlopeBlock", TOG_SlopeDrawBlockPTS.Pressed)
    End Sub

    Private Sub TOG_DrawPorePressureLine_PressedChanged(sender As Object, e As EventArgs) Handles TOG_DrawPorePressureLine.Click
        PushButton("PushDrawWaterPorePressureLine", TOG_DrawPorePressureLine.Pressed)
    End Sub

    Private Sub TOG_AutoDes_GEO_TB_PressedChanged(sender As Object, e As EventArgs) Handles TOG_AutoDes_GEO_TB.Click
        PushButton("PushAutoDesignGEO", TOG_AutoDes_GEO_TB.Pressed)
    End Sub

    Private Sub TOG_Slope_PickCenter_PressedChanged(sender As Object, e As EventArgs) Handles TOG_Slope_PickCenter.Click
        PushButton("PushAddSlopeCenter", TOG_Slope_PickCenter.Pressed)
    End Sub

    Private Sub TOG_AutoDesignWall_PressedChanged(sender As Object, e As EventArgs) Handles TOG_AutoDesignWall.Click
        PushButton("PushDesignWall", TOG_AutoDesignWall.Pressed)
    End Sub

    Private Sub btnAddWaleBeam_PressedChanged(sender As Object, e As EventArgs) Handles btnAddWaleBeam.Click
        PushButton("PushAddWaleBeam", btnAddWaleBeam.Pressed)
    End Sub

    ''' <summary>
    ''' Shared by six buttons whose Tag selects the slope surface mode. sender is late-bound, so Tag
    ''' and DefaultLargeImage are resolved at run time.
    ''' </summary>
    Private Sub BTN_SLP_SUR_Circle_Click(sender As Object, e As EventArgs) Handles BTN_SLP_SUR_CIRCULAR.Click,
            BTN_SLP_SUR_CIRC_ACTW.Click, BTN_SLP_SUR_CIRC_PASW.Click, BTN_SLP_SUR_CIRC_ACTPASW.Click,
             BTN_SLP_SUR_USER.Click, BTN_SLP_SUR_BLOCK.Click
        Dim i As Integer
        Dim myUC As Integer = nDesignSection
        myUC = GetMyDSparent(DesignSections, myUC)
        Dim UseUserSurface As Boolean
        Dim IncludeAct As Boolean
        Dim IncludePas As Boolean
        Dim UseBlockAnalysis As Boolean
        Try
            ' The flags are locals that start False, so each click resets all four. Tag 0 sets
            ' none of them, 1 sets IncludeAct, 2 sets IncludePas, 3 sets both, 4 sets both plus
            ' UseBlockAnalysis, and 5 sets UseUserSurface only. A Tag that does not convert to an
            ' integer throws and skips the writes.
            Select Case CInt(sender.Tag)
                Case 0
                    UseUserSurface = False
                Case 1
                    UseUserSurface = False
                    IncludeAct = True
                Case 2
                    UseUserSurface = False
                    IncludePas = True
                Case 3
                    IncludeAct = True
                    IncludePas = True
                Case 4
                    IncludeAct = True
                    IncludePas = True
                    UseBlockAnalysis = True
                Case 5
                    UseUserSurface = True
            End Select
            ' i is never assigned, so it keeps its default of 0 and only SlopeSR(0) of the parent
            ' section is written.
            DesignSections(myUC).SlopeSR(i).UseUserSurface = UseUserSurface
            DesignSections(myUC).SlopeSR(i).IncludeAct = IncludeAct
            DesignSections(myUC).SlopeSR(i).IncludePas = IncludePas
            DesignSections(myUC).SlopeSR(i).UseBlockAnalysis = UseBlockAnalysis

            ' The ribbon dropdown takes the clicked button's large image for both its large and
            ' its small image.
            BTN_SlopeSurfaceType.DefaultLargeImage = sender.DefaultLargeImage
            BTN_SlopeSurfaceType.DefaultSmallImage = sender.DefaultLargeImage
        Catch ex As Exception
        End Try
        ' Runs even when the Try failed, so the slope links and views are refreshed after every
        ' click.
        ExamineAllLinksSlope(myUC, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Four buttons choose how slope centres are given. Tag 0 selects a grid in exact coordinates,
    ''' 1 a single exact point, 2 a relative grid, and 3 a relative single point.
    ''' </summary>
    Private Sub BTN_SLP_CENTER_EXACT_Click(sender As Object, e As EventArgs) Handles BTN_SLP_CENTER_RECT.Click, BTN_SLP_CENTER_PT.Click,
        BTN_SLP_CENTER_RECT_REL.Click, BTN_SLP_CENTER_PT_REL.Click
        Dim i As Integer
        Dim myUC As Integer = nDesignSection
        myUC = GetMyDSparent(DesignSections, myUC)
        Dim UseCenterGrid As Boolean
        Dim UseSingleCenter As Boolean
        Dim UseExactCoords As Boolean
        Try
            Select Case CInt(sender.Tag)
                Case 0
                    UseExactCoords = True
                    UseCenterGrid = True
                Case 1
                    UseExactCoords = True
                    UseSingleCenter = True
                Case 2
                    UseCenterGrid = True
                Case 3
                    UseSingleCenter = True
            End Select
            ' Only two flags are stored. Grid mode is therefore recorded as UseSingleCenter =
            ' False, and UseCenterGrid itself is not saved. As above, i stays 0, so only
            ' SlopeSR(0) changes.
            DesignSections(myUC).SlopeSR(i).UseSingleCenter = UseSingleCenter
            DesignSections(myUC).SlopeSR(i).UseExactCoordinates = UseExactCoords

            ' As with the surface selector, both images of the dropdown take the clicked button's
            ' large image.
            BTN_SLP_CENTER_OPT.DefaultLargeImage = sender.DefaultLargeImage
            BTN_SLP_CENTER_OPT.DefaultSmallImage = sender.DefaultLargeImage
        Catch ex As Exception
        End Try
        ExamineAllLinksSlope(myUC, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

End Class
