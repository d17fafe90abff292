' Handles the tieback safety-factor inputs, the moment and shear capacity toggles, the
' service-concrete toggle and the cracking panel on the main form. Each handler works on the
' parent of the selected design section, found with GetMyDSparent. Stage-wise edits ask whether to
' cover every stage and then write into that parent's stage arrays. Most handlers end with
' ExamineAllLinks, refreshViews and Invalidate so the links and drawings pick up the new values.
' Errors are caught and ignored, so a failed step leaves earlier writes in place.
Imports System.Windows.Forms, System.Drawing, System.Drawing.Drawing2D, System.Globalization
Imports System, System.Runtime.InteropServices, System.IO, System.Math
Imports NorneTo.MOD_SoilCodes
Imports NorneTo.MOD_Properties_SoilProps
Imports NorneTo.MOD_XS_StrPhase
Imports NorneTo.MOD_DesignSections
Imports NorneTo.MOD_Concrete

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Private Sub TXT_GEO_TB_FS_KeyPressed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TXT_Tieback_FS_Geo.KeyDown
        Dim MyCode As String
        Dim Ea As EventArgs
        Try
            MyCode = e.KeyValue.ToString
            ' KeyValue 13 is Enter. Pressing it runs the geotechnical validation handler at once,
            ' passing Ea, which is still Nothing. Other keys fall through to normal editing.
            If MyCode = "13" Then
                TXT_TB_FS_GEO_Validated(sender, Ea)
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub CHK_Use_Custom_FS_TBSTR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_Use_Custom_FS_TBSTR.CheckedChanged
        ' The structural factor box can be edited only while the custom checkbox is ticked.
        ' CheckedChanged also fires when code sets Checked, not only on a click.
        TXT_Tieback_FS_STR.Enabled = CHK_Use_Custom_FS_TBSTR.Checked


    End Sub

    Private Sub CHK_Use_Custom_FS_TBSTR_Click(sender As Object, e As EventArgs) Handles CHK_Use_Custom_FS_TBSTR.Click
        Dim i, j As Integer
        Dim nC As Integer = -1
        Dim tb As Boolean
        Dim tString As String
        Dim tTitle As String
        Dim bApplyToAllStages As Boolean
        Dim yCode As Integer


        Try


            ' i is the parent section that receives the change, while j is the current stage of
            ' the section selected in the form.
            i = nDesignSection
            i = GetMyDSparent(DesignSections, i)
            j = DesignSections(nDesignSection).StageCur

            tb = CHK_Use_Custom_FS_TBSTR.Checked

            yCode = 0
            tString = "Would you like to apply this change to all stages?"


            tTitle = "Warning: Apply to all stages?"
            ' LangNumber 1 swaps the prompt and title for Italian text. Any other value keeps the
            ' English text.
            If LangNumber = 1 Then
                tTitle = "ParatiePlus: Avviso"
                tString = "Si desidera applicare la modifica a tutte le fasi?"
            End If


            ' Answering No leaves bApplyToAllStages False, so only stage j is passed as the
            ' target.
            If MsgBox(tString, MsgBoxStyle.YesNo, tTitle) = MsgBoxResult.Yes Then bApplyToAllStages = True

            nC = 38

            ' NumWS is 2 when the parent uses a right wall and 0 otherwise. It is forwarded with
            ' command code nC and the checkbox state tb.
            Dim NumWS As Integer = 0
            If DesignSections(i).UseRightWall Then
                NumWS = 2
            End If

            Update_Calc_CommandNewDS(DesignSections(i), j, nC, tb, NumWS, bApplyToAllStages, False, yCode, 0)

            Try

                With Me
                    Update_GenTreeStageAssumptions(i, j, DesignSections, .TREE_ALL)
                End With

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        ' This sits outside both Try blocks, so links are re-examined even if the update or the
        ' tree refresh threw.
        ExamineAllLinks(i, DesignSections)

        refreshViews()
        Me.Invalidate()

    End Sub

    Private Sub TXT_TB_FS_STR_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_Tieback_FS_STR.Validated, TXT_Tieback_FS_STR.LostFocus
        Dim i, j, SS, SSe, tnS As Integer
        Dim nAnswer As Integer
        Dim nC As Integer = -1
        Dim strOut As String
        Dim tempP As Double
        Dim ctrlIndex As Integer


        Try

            i = nDesignSection
            i = GetMyDSparent(DesignSections, i)
            ' tnS is kept so the Catch below can restore the stored value of the current stage.
            tnS = DesignSections(nDesignSection).StageCur

            ctrlIndex = 0
            ctrlIndex = CHK_UseWall.SelectedIndex
            ctrlIndex = Max(ctrlIndex, 0)

            ' The text is converted implicitly to Double. Non-numeric text throws here and jumps
            ' to the outer Catch, which leaves every stage unchanged.
            tempP = TXT_Tieback_FS_STR.Text
            ' The value is clamped to 0.05–0.95. For example, 1.2 becomes 0.95 and 0.01 becomes
            ' 0.05.
            tempP = Min(tempP, 0.95)
            tempP = Max(tempP, 0.05)

            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    ctrlIndex = 2
                End If
            End If

            Dim tString As String

            If LangNumber = 1 Then
                tString = "ParatiePlus: Avviso"
                strOut = "Si raccomanda di applicare questa impostazione a tutte le fasi." + vbCrLf
                strOut += "Si desidera applicare impostazione a tutte le fasi"
            Else
                tString = "Trench: Warning"
                strOut = "It is recommended to apply this setting for all stages." + vbCrLf
                strOut += "Would you like to apply this setting for all stages?"
            End If

            nAnswer = MsgBox(strOut, MsgBoxStyle.YesNo, tString)
            ' By default the range is just the current stage. Answering Yes widens it to stages 0
            ' through the parent's last stage index.
            SS = DesignSections(nDesignSection).StageCur
            SSe = SS

            If nAnswer = vbYes Then
                SS = 0
                SSe = DesignSections(i).Stages.GetUpperBound(0)

            End If

            Try


                Dim j0 As Integer = SS
                Dim j1 As Integer = SSe


                For j = j0 To j1

                    ' An upper bound above 0 means more than one wall entry. In that case the
                    ' right-wall stages (StagesR) get the same factor as the left.
                    If DesignSections(i).MyWall.GetUpperBound(0) > 0 Then
                        DesignSections(i).Stages(j).FS_TiebackSTR = tempP
                        DesignSections(i).StagesR(j).FS_TiebackSTR = tempP
                    Else
                        DesignSections(i).Stages(j).FS_TiebackSTR = tempP

                    End If
                Next j

            Catch ex As Exception
            End Try

            ' The clamped value is written back to the box, so typing 1.2 shows 0.95.
            TXT_Tieback_FS_STR.Text = tempP

        Catch ex As Exception
            ' On bad input the box reverts to the stored factor. If that lookup also fails, it
            ' shows 0.6.
            Try
                TXT_Tieback_FS_STR.Text = DesignSections(i).Stages(tnS).FS_TiebackSTR
            Catch ex2 As Exception
                TXT_Tieback_FS_STR.Text = 0.6
            End Try
        End Try

        ExamineAllLinks(i, DesignSections)
        refreshViews()
        Me.Invalidate()

    End Sub

    Private Sub TXT_TB_FS__STR_KeyPressed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TXT_Tieback_FS_STR.KeyDown
        Dim MyCode As String
        Dim Ea As EventArgs
        Try
            MyCode = e.KeyValue.ToString
            If MyCode = "13" Then
                ' Same Enter handling as for the geotechnical box, but routed to the structural
                ' validation handler.
                TXT_TB_FS_STR_Validated(sender, Ea)
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' AddDisable and tb go straight to Enabled. Code mode enables group 29 and disables group 54;
    ''' without it both are enabled. The add items follow AllowUserToDeleteAddDS only in code mode,
    ''' and delete always stays enabled.
    ''' </summary>
    Private Sub EnableSetCodeModeItems(ByVal UseCodeMode As Object, ByVal CodeModeIndex As Object)

        Dim AddDisable As Boolean = False
        Dim tb As Boolean = False
        Dim DeleteDisable As Boolean = True

        Try
            ' UseCodeMode is an Object, so this comparison is late-bound.
            If UseCodeMode = True Then

                tb = False
                ' If GeneralCodeModes(CodeModeIndex) throws, AddDisable stays False and
                ' DeleteDisable stays True. Group 29 is then disabled while the add items stay
                ' enabled.
                DeleteDisable = GeneralCodeModes(CodeModeIndex).AllowUserToDeleteAddDS
                AddDisable = True
            Else
                AddDisable = True
                tb = True
            End If


        Catch ex As Exception
        End Try

        RibbonGroup29.Enabled = AddDisable
        RibbonGroup54.Enabled = tb
        MNU_Section_Add.Enabled = DeleteDisable
        MNU_Sections_AddAsNew.Enabled = DeleteDisable
        Me.btnDesignSectionAdd.Enabled = DeleteDisable
        MNU_Section_DEL.Enabled = True


    End Sub


    Private Sub TOG_ShowMcap_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_ShowMcap.Click
        ' The capacity display flags are shared state that refreshViews reads when redrawing.
        Show_CapacityM = TOG_ShowMcap.Pressed
        refreshViews()

    End Sub
    Private Sub TOG_ShowVcap_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_ShowVcap.Click
        Show_CapacityV = TOG_ShowVcap.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_ConsiderServiceConc_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TOG_ConsiderServiceConc.Click
        Dim bNewSetting As Boolean
        Dim tString As String
        Dim j, i0, i, nS As Integer
        Dim nC As Integer = -1
        Dim bApplyToAll As Boolean
        Dim CommandOK As Integer


        Try

            i = nDesignSection
            i = GetMyDSparent(DesignSections, i)
            nS = DesignSections.GetUpperBound(0)

            bNewSetting = TOG_ConsiderServiceConc.Pressed

            CommandOK = 0
            'Ask to apply to all design sections?
            tString = "Would you like to apply this change to all design sections?"

            ' This prompt has no Italian variant, unlike the stage prompts above.
            If MsgBox(tString, MsgBoxStyle.YesNo, "Warning: Apply to all design sections?") = MsgBoxResult.Yes Then bApplyToAll = True

            ' With Yes, the loop covers sections 0 to nS and i ends as nS. Otherwise it covers
            ' only the parent section i.
            If bApplyToAll Then
                i0 = 0
                i = nS
            Else
                i0 = i
                nS = i
            End If


            Dim j0 As Integer = i0
            Dim j1 As Integer = i
            For j = j0 To j1
                DesignSections(j).UseServiceConcreteCodeIfApplicable = bNewSetting
                ' Each changed section is passed to ResetCalculatedDesignSection right after its
                ' flag is set.
                ResetCalculatedDesignSection(DesignSections(j), False)
            Next

            ' The cracking group shows only when the toggle is on and section i's concrete code
            ' enables cracking parameters. If the index lookup throws, the visibility is left
            ' unchanged.
            If bNewSetting Then
                GROUP_Cracking.Visible = (ConcreteCodes(DesignSections(i).ConcCodeIndex).EnableCrackingParameters)
            Else
                GROUP_Cracking.Visible = False
            End If

        Catch ex As Exception

        End Try


        ExamineAllLinks(i, DesignSections)

        refreshViews()
        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' Both arguments are ByRef but never assigned, so callers' variables stay as they were.
    ''' </summary>
    Private Sub EnableCrackingBox(ByRef nD As Integer, ByRef tempB As Boolean)

        Try
            If tempB Then
                ' This applies the same visibility rule as the service-concrete toggle, here for
                ' section nD.
                GROUP_Cracking.Visible = (ConcreteCodes(DesignSections(nD).ConcCodeIndex).EnableCrackingParameters)
            Else
                GROUP_Cracking.Visible = False
            End If

        Catch ex As Exception
        End Try

    End Sub

End Class
