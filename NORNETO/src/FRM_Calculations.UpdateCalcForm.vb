Partial Public Class FRM_Calculations
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stage calculation settings of stage MyN: loads the stage (StagesR when EditRight), shows
    ''' the dialog modally and disposes it before returning. The section is written back by
    ''' GetCalcData only when OK set GetValues, so cancelling leaves it untouched.
    ''' </summary>
    Public Sub New(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByVal nDES As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        EditRight1 = EditRight
        EditBoth1 = EditBoth
        nSectionCur = GetMyDSparent(DesignSections, nDES)

        RB_PrestThisStage.Text = RB_PrestThisStage.Text & " (" & MyN & ")"

        If EditRight = False Then
            Update_CalcForm(DesignSections(nSectionCur).Stages(MyN), nSectionCur)
        Else
            Update_CalcForm(DesignSections(nSectionCur).StagesR(MyN), nSectionCur)
        End If

        If EditBoth = True Then
            If LangNumber = 1 Then
                Me.Text = Me.Text + " per entrambe le paratie"
            Else
                Me.Text = Me.Text + " for Both Walls"
            End If
        Else
            If EditRight = True Then
                If LangNumber = 1 Then
                    Me.Text = Me.Text + " per paratia destra"
                Else
                    Me.Text = Me.Text + " for 2nd Wall ONLY"
                End If
            End If
            If DesignSections(nSectionCur).UseRightWall = True And EditRight = False Then
                If LangNumber = 1 Then
                    Me.Text = Me.Text + " per paratia sinistra"
                Else
                    Me.Text = Me.Text + " for 1st Wall ONLY"
                End If
            End If
        End If

        ' The stage range runs over the left-wall stages, as GetCalcData's "all stages" does.
        Nst = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        TXT_Pr2.Text = Nst
        If Nst > 1 Then
            TXT_Pr1.Text = 1
        Else
            TXT_Pr1.Text = 0
        End If

        Enable2008()

        ' The constructor blocks here until the dialog is hidden by OK or Cancel.
        ShowDialog()

        If GetValues = True Then
            ' GetCalcData resizes the code flags of every section and rewrites UserSoilCodes, so
            ' all sections are redrawn.
            UpdateBitmapsNow(DesignSections, True, nSectionCur)
            GetCalcData(MyN, EditRight, EditBoth, DesignSections(nSectionCur))
            ExamineAllLinks(nSectionCur, DesignSections)
        End If

        Dispose()
    End Sub

    ''' <summary>
    ''' Shows the stage MyST and the section settings of DesignSections(nDES), control by control
    ''' as GetCalcData reads them back. The working soil codes SL1 are a copy of UserSoilCodes and
    ''' LC1 holds the stage's Mult_Codes flag of each of them.
    ''' </summary>
    Private Sub Update_CalcForm(ByRef MyST As Stage, ByVal nDES As Integer)
        Dim i As Integer

        With DesignSections(nDES)
            CHK_Stat.Checked = .STAT_Use
            TXT_STAT_nIter.Text = .STAT_nITER
            TXT_Confidence.Text = .STAT_Confidence
            CHK_STAT_AutoSTRConfidence.Checked = .STAT_AutoSTRconfidence

            CHK_Redesign_Supports.Checked = .Auto_Redesign_Supports
            CHK_Redesign_Wall.Checked = .Auto_Redesign_Wall
            Try
                CHK_RED_ToeFS.Checked = .DEEP_RED(0).Use_Toe_FS
                TXT_RED_Toe_FS.Text = .DEEP_RED(0).Toe_FS
                TXT_RED_Toe_DL.Text = .DEEP_RED(0).Toe_DL
            Catch ex As Exception
            End Try
            CHK_ControlESP.Checked = .ControlESP
            CHK_UseSlopeFSbasal.Checked = .UseSlopeFSforClough
        End With

        ' One flag per user soil code; a stage without flags yet leaves them False.
        ReDim SL1(UserSoilCodes.GetUpperBound(0))
        ReDim LC1(UserSoilCodes.GetUpperBound(0))
        For i = 0 To UserSoilCodes.GetUpperBound(0)
            SL1(i) = UserSoilCodes(i)
            Try
                LC1(i) = MyST.Mult_Codes(i)
            Catch ex As Exception
                LC1(i) = False
            End Try
        Next

        ' Conventional first: unticking the springs forces it on when both would be off.
        RB_Conventional.Checked = MyST.UseConventional
        CHK_SoilSpring.Checked = MyST.UseSprings
        RB_FE.Checked = MyST.UseFE

        CHK_STRIP_Paratie.Checked = MyST.STRIP_UseParatie
        TXT_STRIP_BETA.Text = MyST.STRIP_BETA

        Select Case MyST.UndrainedAnalysis
            Case 0 : RB_Undrain_0.Checked = True
            Case 1 : RB_Undrain_1.Checked = True
            Case 2 : RB_Undrain_2.Checked = True
        End Select

        If MyST.Drive_Ka Then RB_ActiveDrive.Checked = True
        If MyST.Drive_Ko Then RB_AtRestDrive.Checked = True
        If MyST.Drive_Peck Then RB_Peck.Checked = True
        If MyST.Drive_KaTrapezoid Then RB_Ka_Trapezoid.Checked = True
        If MyST.Drive_TwoStep_Rect Then RB_Drive_TwoStep.Checked = True
        If MyST.Drive_Custom Then RB_DR_User.Checked = True
        If MyST.Drive_FHWA Then RB_FHWA.Checked = True

        TXT_KaTrapezoid.Text = MyST.Drive_Ka_Mult
        TXT_HtriangKa.Text = MyST.Drive_Ka_Htri
        TXT_HtriangBot.Text = MyST.Drive_Ka_HtriBot
        TXT_Drive_TwoStep_RM1.Text = MyST.Drive_TwoStep_RM1
        TXT_Drive_TwoStep_RM2.Text = MyST.Drive_TwoStep_RM2
        CHK_DR_ZeroBelowSub.Checked = MyST.Drive_Zero_BelowSubgrade
        CHK_DR_KaBelowSub.Checked = MyST.Drive_ForceKaBelowSubgrade
        TXT_mClays.Text = MyST.mClay

        If MyST.Resist_Ko Then RB_KoPass.Checked = True
        If MyST.Resist_Kp Then RB_Passive.Checked = True
        If MyST.Resist_Ko_Custom Then RB_KoPassCustom.Checked = True
        If MyST.Resist_KpMult Then RB_KpDIV.Checked = True
        TXT_KoPass.Text = MyST.Resist_Ko_M
        TXT_KpDIV.Text = MyST.Resist_KpDIV

        If MyST.FixedEarth Then RB_FixedEarth.Checked = True
        If MyST.FreeEarth Then RB_FreeEarth.Checked = True

        If MyST.Multi_Auto Then RB_AutoSupports.Checked = True
        If MyST.Multi_Fixed Then RB_FixedSupports.Checked = True
        CHK_PreviousDX.Checked = MyST.Mutli_PreviousDx
        CHK_Distribute_SP_Force.Checked = MyST.Multi_DistributeF

        CHK_UseWallFRA.Checked = MyST.UseWallFRA
        CHK_UseWallFRP.Checked = MyST.UseWallFRP
        CHK_WallAxial.Checked = MyST.UseWallAxial
        CHK_UseWallFS.Checked = MyST.UseWallFS
        TXT_FSwall.Text = MyST.FS_STR_Wall

        CHK_AnalyzeSlope.Checked = MyST.AnalyzeSlopeStability

        CHK_UseSeismic.Checked = MyST.EQ_Use
        TXT_ax.Text = MyST.EQ_ax
        TXT_ay.Text = MyST.EQ_ay
        TXT_EQ_B.Text = MyST.EQ_B
        ' A stored index outside the building-code list leaves it without a selection.
        Try
            LST_EQ_BldgCode.SelectedIndex = MyST.EQ_CodeIndex
        Catch ex As Exception
        End Try
        Select Case MyST.EQ_Method
            Case 0 : RB_EQ_0.Checked = True
            Case 1 : RB_EQ_1.Checked = True
            Case 2 : RB_EQ_2.Checked = True
            Case 3 : RB_EQ3.Checked = True
        End Select
        CHK_EQ_Hexc.Checked = MyST.EQ_Hexc
        TXT_EQ_Ptop.Text = MyST.EQ_Utop
        TXT_EQ_Pbot.Text = MyST.EQ_Ubot
        TXT_EQ_Ztop.Text = MyST.EQ_Ztop
        TXT_EQ_Zbot.Text = MyST.EQ_Zbot
        TXT_EQ_Ru.Text = MyST.EQ_Ru
        If MyST.EQ_kFlag = 1 Then
            RB_EQ_Pervious.Checked = True
        ElseIf MyST.EQ_kFlag = 0 Then
            RB_EQ_Impervious.Checked = True
        End If

        CHK_FS_PAS.Checked = MyST.Use_FS_PAS
        CHK_FS_ROT.Checked = MyST.Use_FS_ROT
        CHK_FS_Embed.Checked = MyST.Use_FS_Embed

        CHK_EstBasalFS.Checked = MyST.Calculate_BasalFS
        CHK_EstClough.Checked = MyST.Clough_Calculate
        CHK_CloughFactors.Checked = MyST.Clough_Factors

        ' Selecting a code fills its cases (CBX_SoilCode_SelectedIndexChanged), so the case is set
        ' after the code. A stored index outside the lists leaves the selection as it is.
        For i = 0 To SoilCodes.GetUpperBound(0)
            CBX_SoilCode.Items.Add(SoilCodes(i).Name)
        Next
        Try
            CBX_SoilCode.SelectedIndex = MyST.SoilCode_Index
            CBX_SoilCodeCase.SelectedIndex = MyST.SoilCode_Case
        Catch ex As Exception
        End Try
        ' Multiple codes come last: ticking them unticks the single code.
        CHK_UseSoilCode.Checked = MyST.SoilCode_Use
        CHK_UseMultipleCodes.Checked = MyST.UseMultipleCodes

        CHK_Resist_Caquot.Checked = MyST.Resist_UseCaquot

        CHK_SETTL_Calc.Checked = MyST.SETTL_Calc
        CHK_SETTL_SpringClough.Checked = MyST.SETTL_Spring_Clough
        TXT_SETTL_nD.Text = MyST.SETTL_nD
        TXT_SETTL_DcminF.Text = MyST.SETTL_DcminF
        TXT_SETTL_DsF.Text = MyST.SETTL_DsF
        TXT_SETTL_iFP.Text = MyST.SETTL_iFP

        TXT_mElastic.Text = MyST.mElasticLoads

        CHK_EstimateCosts.Checked = MyST.UseCost

    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' New calculation settings make existing results stale; with results present the user is
        ' asked first, and Cancel there keeps both the results and the old settings.
        If IsCalculated = True Then
            Dim MSG As String
            MSG = "This action will reset calculated results." & vbCrLf
            MSG = MSG & "Do you want to proceed?"
            Dim iResponse As Integer
            Dim nStage As Integer

            Beep()
            iResponse = MsgBox(MSG, MsgBoxStyle.OkCancel, "DEEP WARNING")
            If iResponse = 1 Then
                IsCalculated = False
                For nStage = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
                    DesignSections(nDesignSection).Stages(nStage).IsCalculated = False
                Next
                GetValues = True
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Hide()
            Else
                GetValues = False
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Hide()
            End If
        Else
            GetValues = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        GetValues = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
