' Runs the quick-calculation options dialog: it confirms or cancels the options, switches the
' soil-code controls between no code, one code case and several codes, and opens the soil-code and
' surface-line editors. On OK with results already present, the user must confirm, and the
' calculated flags on the form and on each stage of the current design section are cleared before
' GetValues is set. The soil-code editor gets the first case of every entry in UserSoilCodes as
' parallel arrays plus the current stage's flags. If MyFlag is True afterwards, the editor's
' arrays rebuild UserSoilCodes and resize the Mult_Codes flags of every stage in every design
' section. Both buttons hide the dialog instead of closing it, so the caller can still read
' GetValues and the controls.
Partial Public Class FRM_QuickCalcOptions
    Inherits System.Windows.Forms.Form

    Private Sub RBTN_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_OK_.Click


        ' Results already exist, so changing options would make them stale; the user is asked
        ' first and the reset happens only on OK.
        If IsCalculated = True Then
            Dim MSG As String
            MSG = "This action will reset calculated results." & vbCrLf
            MSG = MSG & "Do you want to proceed?"
            Dim iResponse As Integer

            Dim nStage As Integer

            Beep()
            iResponse = MsgBox(MSG, MsgBoxStyle.OkCancel, "DEEP WARNING")
            If iResponse = 1 Then '--This corresponds to YES answer (OK)
                IsCalculated = False
                ' Each stage of the current design section is marked uncalculated, so no stage
                ' keeps results computed with the old options.
                For nStage = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
                    DesignSections(nDesignSection).Stages(nStage).IsCalculated = False
                Next
                GetValues = True
                ' DialogResult ends the modal ShowDialog; Hide keeps the controls alive, so the caller can
                ' still read the chosen options.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Hide()
            Else
                ' Declining the warning keeps the existing results, sets GetValues False and ends
                ' the dialog as cancelled.
                GetValues = False
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Hide()
            End If

        Else
            ' No results exist yet, so there is nothing to reset and the options are accepted
            ' directly.
            GetValues = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End If

    End Sub

    Private Sub RBTN_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_Cancel_.Click
        ' GetValues is left as it is here; the caller should rely on DialogResult to tell Cancel
        ' apart.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Bound to both CheckedChanged and Click, so the handler can run twice; the Checked test
    ''' ignores the event raised when this button is unchecked.
    ''' </summary>
    Private Sub RB_Code_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Code_No.CheckedChanged, RB_Code_No.Click
        If RB_Code_No.Checked = True Then
            ' No code: the case label and edit button are hidden and both combos are disabled, but
            ' the case combo's visibility is not changed.
            LAB_SoilCase.Visible = False
            CBX_SoilCodeCase.Enabled = False
            CBX_SoilCode.Enabled = False
            RBTN_SCODES_EDIT.Visible = False
        End If
    End Sub

    Private Sub RB_Code_OneCase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Code_OneCase.CheckedChanged, RB_Code_OneCase.Click
        ' One case: both combos are enabled, so the user picks a code and then one of its cases.
        If RB_Code_OneCase.Checked = True Then
            LAB_SoilCase.Visible = True
            CBX_SoilCodeCase.Visible = True
            CBX_SoilCodeCase.Enabled = True
            CBX_SoilCode.Enabled = True
            RBTN_SCODES_EDIT.Visible = False
        End If
    End Sub

    Private Sub RB_Code_Multi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Code_Multi.CheckedChanged, RB_Code_Multi.Click
        ' Several codes: the combos are disabled and the edit button is shown, because the active
        ' codes are then chosen as flags in the soil-code editor.
        If RB_Code_Multi.Checked = True Then
            LAB_SoilCase.Visible = True
            CBX_SoilCodeCase.Visible = True
            CBX_SoilCodeCase.Enabled = False
            CBX_SoilCode.Enabled = False
            RBTN_SCODES_EDIT.Visible = True
        End If
    End Sub


    Private Sub CBX_SoilCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_SoilCode.SelectedIndexChanged

        Dim iRz, k As Integer

        ' SelectedIndex is -1 when nothing is selected; SoilCodes(-1) then throws and the catch
        ' leaves the case list empty.
        iRz = CBX_SoilCode.SelectedIndex

        Try

            ' Clearing first keeps cases of the previously chosen code from staying in the list.
            CBX_SoilCodeCase.Items.Clear()

            For k = 0 To SoilCodes(iRz).S.GetUpperBound(0)
                CBX_SoilCodeCase.Items.Add(SoilCodes(iRz).S(k).Name)
            Next

            ' Selects the first case by default; e.g. a code with three cases fills items 0 to 2
            ' and shows item 0. A code with no cases leaves the list empty, and this line then
            ' throws, which the catch ignores.
            CBX_SoilCodeCase.SelectedIndex = 0

        Catch ex As Exception

        End Try


    End Sub

    Private Sub RBTN_SCODES_EDIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_SCODES_EDIT.Click

        Dim X As Integer
        Dim Y As Integer
        ' An upper bound of N gives N+1 slots, one per user soil code, so index X matches
        ' UserSoilCodes(X).
        Dim TmpSoilcode(UserSoilCodes.GetUpperBound(0)) As General_SoilCode
        Dim TmpSoilcodeFlags(UserSoilCodes.GetUpperBound(0)) As Boolean
        ' A second copy of the flags; this one is handed to the editor and read back later.
        Dim TmpSoilcodeFlagsActive() As Boolean

        Dim SC_Name() As String
        Dim SC_Case() As String
        Dim SC_F_Fr() As Double
        Dim SC_F_C() As Double
        Dim SC_F_Su() As Double
        Dim SC_F_Wall() As Double
        Dim SC_F_ANCH_T() As Double
        Dim SC_F_ANCH_P() As Double
        Dim SC_F_LV() As Double
        Dim SC_F_LP() As Double
        Dim SC_F_EQ() As Double
        Dim SC_F_gDSTAB() As Double
        Dim SC_F_gSTAB() As Double
        Dim SC_F_RES() As Double
        Dim SC_F_DriveEarth() As Double
        Dim SC_F_WaterDR() As Double
        Dim SC_F_WaterRES() As Double
        Dim SC_F_HYDgDST() As Double
        Dim SC_F_HYDgSTAB() As Double
        Dim SC_ParatieMultipliersFromGlobals() As Boolean

        Dim MyFlag As Boolean = False  '--- If Is_OK flued from Soilcodes Edit form

        Dim frmSC As FRM_SoilCodes

        '-----------------------------------------------------------------------------------------
        '--- Make a copy of the Soil Codes to support the INPUT in FRM_SoilCodes
        '--- As long as INPUT of that FORM is numeric
        '-----------------------------------------------------------------------------------------

        '---- Be careful: This procedure should be adjuted ANY time that SoilCods type is changed
        '----- To MIMIMIZE the work, make a copy HERE of the Global Soil Code variable 'UserSoilCodes'
        '----- and pass this copy to the FRM_SoilCodes form ...

        '-----------------------------------------------------------------------------------------
        '--- THIS ALSO SERVES TO UPDATE GLOBAL SOIL CODES STORED IN UserSoilCodes
        '-----------------------------------------------------------------------------------------

        With DesignSections(nDES)

            ' For each code, its on/off flag comes from the current stage: left-wall Stages, or
            ' StagesR when the section uses a right wall.
            For X = 0 To UserSoilCodes.GetUpperBound(0)
                ReDim Preserve TmpSoilcode(X).S(0)
                TmpSoilcode(X) = UserSoilCodes(X)
                If DesignSections(nDesignSection).UseRightWall = False Then
                    TmpSoilcodeFlags(X) = (.Stages(.StageCur).Mult_Codes(X))
                Else
                    TmpSoilcodeFlags(X) = (.StagesR(.StageCur).Mult_Codes(X))
                End If
            Next

            '--- The FRM SoilCodes LIST box CANNOT DISPLAY boolean variables
            '--- Careful ; Make an UPDATE of the copy just made ... you will need it in a while

            ReDim TmpSoilcodeFlagsActive(TmpSoilcodeFlags.GetUpperBound(0))
            For X = 0 To TmpSoilcodeFlags.GetUpperBound(0)
                ' TmpSoilcodeFlags keeps the original values while the editor works on this copy.
                TmpSoilcodeFlagsActive(X) = TmpSoilcodeFlags(X)
            Next

            '------------------------------------------------------------
            '--- Make a backup of the USER SOILCODES ARRAY STRUCTURE

            ReDim SC_Name(TmpSoilcode.GetUpperBound(0))
            ' Every parallel array shares TmpSoilcode's bound, so index X names the same code in
            ' all of them.
            ReDim SC_Case(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_Fr(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_C(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_Su(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_Wall(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_ANCH_T(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_ANCH_P(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_LV(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_LP(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_EQ(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_gDSTAB(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_gSTAB(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_RES(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_DriveEarth(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_WaterDR(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_WaterRES(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_HYDgDST(TmpSoilcode.GetUpperBound(0))
            ReDim SC_F_HYDgSTAB(TmpSoilcode.GetUpperBound(0))
            ReDim SC_ParatieMultipliersFromGlobals(TmpSoilcode.GetUpperBound(0))

            ' Only case S(0) of each code is flattened; the editor never sees any later cases.
            For X = 0 To TmpSoilcode.GetUpperBound(0)
                SC_Name(X) = TmpSoilcode(X).Name
                SC_Case(X) = TmpSoilcode(X).S(0).Name
                SC_F_Fr(X) = TmpSoilcode(X).S(0).F_Fr
                SC_F_C(X) = TmpSoilcode(X).S(0).F_C
                SC_F_Su(X) = TmpSoilcode(X).S(0).F_Su
                SC_F_Wall(X) = TmpSoilcode(X).S(0).F_Wall
                SC_F_ANCH_T(X) = TmpSoilcode(X).S(0).F_ANCH_T
                SC_F_ANCH_P(X) = TmpSoilcode(X).S(0).F_ANCH_P
                SC_F_LV(X) = TmpSoilcode(X).S(0).F_LV
                SC_F_LP(X) = TmpSoilcode(X).S(0).F_LP
                SC_F_EQ(X) = TmpSoilcode(X).S(0).F_EQ
                SC_F_gDSTAB(X) = TmpSoilcode(X).S(0).F_gDSTAB
                SC_F_gSTAB(X) = TmpSoilcode(X).S(0).F_gSTAB
                SC_F_RES(X) = TmpSoilcode(X).S(0).F_RES
                SC_F_DriveEarth(X) = TmpSoilcode(X).S(0).F_DriveEarth
                SC_F_WaterDR(X) = TmpSoilcode(X).S(0).F_WaterDR
                SC_F_WaterRES(X) = TmpSoilcode(X).S(0).F_WaterRES
                SC_F_HYDgDST(X) = TmpSoilcode(X).S(0).F_HYDgDST
                SC_F_HYDgSTAB(X) = TmpSoilcode(X).S(0).F_HYDgSTAB
                SC_ParatieMultipliersFromGlobals(X) = (TmpSoilcode(X).S(0).UseGlobalMultiplierInParatie)
            Next

            ' After construction the code reads MyFlag and the same flag and value arrays back,
            ' taking their contents as the edited soil codes.
            frmSC = New FRM_SoilCodes(TmpSoilcodeFlagsActive, SC_Name, SC_Case, SC_F_Fr, _
                                      SC_F_C, SC_F_Su, SC_F_Wall, _
                                      SC_F_ANCH_T, SC_F_ANCH_P, _
                                      SC_F_LV, SC_F_LP, _
                                      SC_F_EQ, MyFlag, _
                                      SC_F_gSTAB, SC_F_gDSTAB, _
                                      SC_F_RES, SC_F_WaterDR, _
                                      SC_F_WaterRES, SC_F_HYDgSTAB, _
                                      SC_F_HYDgDST, SC_F_DriveEarth, _
                                      SC_ParatieMultipliersFromGlobals)

            '--------------------------------------------------------------------------
            '--- THE SOIL CODES EDITOR HAS RUN
            '--- Just have to update the GLOBAL VARIABLES relating to SoilCODES
            '----- And they are UserSoilCodes and the internal stages multipliers
            '--------------------------------------------------------------------------

            Try
                ' UserSoilCodes and stage flags are rewritten only when MyFlag is True; otherwise
                ' the editor's changes are dropped.
                If MyFlag = True Then

                    '--- The FORM RETURNED TMPSoilcodeFlags ... retrieve their values

                    ReDim TmpSoilcode(SC_Name.GetUpperBound(0))
                    ReDim TmpSoilcodeFlags(SC_Name.GetUpperBound(0))
                    ' ReDim without Preserve discards the old codes. The new count comes from
                    ' SC_Name, so codes added or removed in the editor change the size of
                    ' UserSoilCodes.
                    ReDim UserSoilCodes(SC_Name.GetUpperBound(0))

                    For X = 0 To SC_Name.GetUpperBound(0)

                        ' Each rebuilt entry gets a single case slot, so S(0) exists before its
                        ' fields are written.
                        ReDim Preserve TmpSoilcode(X).S(0)
                        ReDim Preserve UserSoilCodes(X).S(0)
                        TmpSoilcodeFlags(X) = TmpSoilcodeFlagsActive(X)

                        TmpSoilcode(X).Name = SC_Name(X)

                        TmpSoilcode(X).S(0).Name = SC_Case(X)
                        TmpSoilcode(X).S(0).F_ANCH_P = SC_F_ANCH_P(X)
                        TmpSoilcode(X).S(0).F_ANCH_T = SC_F_ANCH_T(X)
                        TmpSoilcode(X).S(0).F_C = SC_F_C(X)
                        TmpSoilcode(X).S(0).F_EQ = SC_F_EQ(X)
                        TmpSoilcode(X).S(0).F_Fr = SC_F_Fr(X)
                        TmpSoilcode(X).S(0).F_LP = SC_F_LP(X)
                        TmpSoilcode(X).S(0).F_LV = SC_F_LV(X)
                        TmpSoilcode(X).S(0).F_Su = SC_F_Su(X)
                        TmpSoilcode(X).S(0).F_Wall = SC_F_Wall(X)
                        TmpSoilcode(X).S(0).F_gDSTAB = SC_F_gDSTAB(X)
                        TmpSoilcode(X).S(0).F_gSTAB = SC_F_gSTAB(X)
                        TmpSoilcode(X).S(0).F_RES = SC_F_RES(X)
                        TmpSoilcode(X).S(0).F_DriveEarth = SC_F_DriveEarth(X)
                        TmpSoilcode(X).S(0).F_WaterDR = SC_F_WaterDR(X)
                        TmpSoilcode(X).S(0).F_WaterRES = SC_F_WaterRES(X)
                        TmpSoilcode(X).S(0).F_HYDgDST = SC_F_HYDgDST(X)
                        TmpSoilcode(X).S(0).F_HYDgSTAB = SC_F_HYDgSTAB(X)
                        TmpSoilcode(X).S(0).UseGlobalMultiplierInParatie = (SC_ParatieMultipliersFromGlobals(X))
                        ' The code and its case are both written back, so UserSoilCodes(X) ends up
                        ' with the editor's values for that index.
                        UserSoilCodes(X) = TmpSoilcode(X)
                        UserSoilCodes(X).S(0) = TmpSoilcode(X).S(0)
                    Next

                    '--- Resize the stage multiplier flags of all design sections

                    For Y = 0 To DesignSections.GetUpperBound(0)
                        ' Every stage of every design section is resized to the new code count so
                        ' that Mult_Codes indices stay aligned with UserSoilCodes. Preserve keeps
                        ' the surviving flags: going from 4 to 5 codes keeps indices 0 to 3, and
                        ' index 4 starts False.
                        For X = 0 To DesignSections(Y).Stages.GetUpperBound(0)
                            ReDim Preserve DesignSections(Y).Stages(X).Mult_Codes(TmpSoilcodeFlags.GetUpperBound(0))
                            If DesignSections(Y).UseRightWall = True Then
                                ' Right-wall stages are resized only in sections that use a right
                                ' wall, with the same index X as the left-wall stage.
                                ReDim Preserve DesignSections(Y).StagesR(X).Mult_Codes(TmpSoilcodeFlags.GetUpperBound(0))
                            End If
                        Next
                    Next

                    ' Only the current design section receives the editor's flags; the other
                    ' sections keep their preserved, resized flags.
                    With DesignSections(nDesignSection)

                        '--- Update Stage Multipliers
                        For X = 0 To .Stages.GetUpperBound(0)
                            For Y = 0 To TmpSoilcodeFlags.GetUpperBound(0)
                                ' The same flag set goes to every stage of the section, not just
                                ' the current stage it was read from.
                                .Stages(X).Mult_Codes(Y) = TmpSoilcodeFlags(Y)
                            Next
                            If .UseRightWall = True Then
                                For Y = 0 To TmpSoilcodeFlags.GetUpperBound(0)
                                    .StagesR(X).Mult_Codes(Y) = TmpSoilcodeFlags(Y)
                                Next
                            End If
                        Next

                    End With
                End If

            Catch ex As Exception
                '--- THIS SHOULD NOT HAPPEN
            End Try


            Try
                ' Disposal has its own Try, so a failure here cannot undo or interrupt the updates
                ' already made.
                frmSC.Dispose()
            Catch ex As Exception

            End Try


        End With
    End Sub

    Private Sub CHK_SolveUntilStage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_SolveUntilStage.CheckedChanged

        ' The stage limit combo can only be used while the option is checked.
        CBX_SolveUntilStage.Enabled = CHK_SolveUntilStage.Checked

    End Sub

    Private Sub InitFormLocale()

        ' Delegates to the shared localization module so this form's captions follow the current
        ' language.
        Call MOD_Localization.InitFormLocale(Me)

    End Sub

    Private Sub CHK_LimitPassive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_LimitPassive.CheckedChanged

        ' The maximum passive pressure can only be entered while limiting is checked.
        TXT_PassiveMaxPressure.Enabled = CHK_LimitPassive.Checked

    End Sub

    Private Sub CHK_UserDrivingSide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UserDrivingSide.CheckedChanged

        ' The problem type combo is both shown and enabled only while the user chooses the driving
        ' side.
        CBX_ProblemType.Visible = CHK_UserDrivingSide.Checked
        CBX_ProblemType.Enabled = CHK_UserDrivingSide.Checked

    End Sub

    Private Sub BTN_LayerLinesModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_LayerLinesModify.Click
        Try

            '--- Call the SurfaceLine EDITOR and return the LayerLine
            Dim sl As Integer
            ' With no layer line selected this is -1; indexing LayerLines then throws, the catch
            ' swallows it, and no editor opens.
            sl = CBX_LayerLines.SelectedIndex
            Dim frm As FRM_EditSurfaceLine
            ' The editor receives the selected layer line, its design section, the section index
            ' nDES and 0; this handler reads nothing back from it.
            frm = New FRM_EditSurfaceLine(DesignSections(nDES).LayerLines(sl), DesignSections(nDES), nDES, 0)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click

    End Sub

End Class
