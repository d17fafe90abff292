' Edits the earthquake (EQ_) settings of one stage in a modal dialog. The constructor loads the
' stage from the shared DesignSections array into the controls through Update_CalcForm, then sets
' the caption, wall height and unit labels. It shows itself modally and, when GetValues is set,
' passes the stage index and flags to GetCalcData and refreshes bitmaps and links, then disposes
' itself. The method radio-button handlers keep a single method checked and enable or show only
' the inputs that method uses. Because Update_CalcForm checks those buttons, their handlers also
' run during loading, and the manual methods read PARATIE_OKB, which the constructor sets first.
Imports System.Math
Imports NORNETO.ModMain
Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds, shows and disposes the dialog in one call. MyN picks the stage, and EditRight picks
    ''' StagesR over Stages. EditBoth changes the caption and is passed on to GetCalcData, and nDES
    ''' is the section whose parent is resolved below. The caller gets back an object that is
    ''' already disposed.
    ''' </summary>
    Public Sub New(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByVal nDES As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Me.EditRight1 = EditRight
        EditBoth1 = EditBoth
        ' MypDS starts as nDES and is replaced by the parent section from GetMyDSparent. Wall
        ' lengths, Ru visibility and the updates after closing all use this parent, while
        ' PARATIE_OKB below reads nDES itself.
        Dim MypDS As Integer = nDES : MypDS = GetMyDSparent(DesignSections, MypDS)


        ' PARATIE_OKB must be set before Update_CalcForm, because checking RB_WoodManual or
        ' RB_User there runs handlers that read it to enable the automatic water option.
        If DesignSections(nDES).Stages(0).UseSprings Then
            PARATIE_OKB = True
        Else
            PARATIE_OKB = False
        End If

        If EditRight = False Then
            ' The stage comes from the section at the shared index nDesignSection; MypDS is passed
            ' only for the spring-based visibility checks.
            Update_CalcForm(DesignSections(nDesignSection).Stages(MyN), MypDS)

        Else
            Update_CalcForm(DesignSections(nDesignSection).StagesR(MyN), MypDS)

        End If
        If EditBoth = True Then
            If LangNumber = 1 Then
                Me.Text = Me.Text + " per entrambe le paratie"
            Else
                Me.Text = Me.Text + " for Both Walls"
            End If

            ' When both walls are edited, the first wall's length is the one shown.
            If Not CHK_ItaManual.Checked Then TXT_Hwall.Text = CStr(DesignSections(MypDS).MyWall(0).L)
        Else
            If Not CHK_ItaManual.Checked Then TXT_Hwall.Text = CStr(DesignSections(MypDS).MyWall(0).L)
            If EditRight = True Then

                If LangNumber = 1 Then
                    Me.Text = Me.Text + " per paratia destra"
                Else
                    Me.Text = Me.Text + " for 2nd Wall ONLY"
                End If
                ' For the second wall, the right wall's length overwrites the first wall's length
                ' written just above.
                If Not CHK_ItaManual.Checked Then TXT_Hwall.Text = CStr(DesignSections(MypDS).MyWall(1).L)

            End If
            ' The first-wall caption is added only when the section has a right wall; a
            ' single-wall section keeps the plain title.
            If DesignSections(MypDS).UseRightWall = True And EditRight = False Then
                If LangNumber = 1 Then
                    Me.Text = Me.Text + " per paratia sinistra"
                Else
                    Me.Text = Me.Text + " for 1st Wall ONLY"
                End If

            End If
        End If
        ' Acceleration and velocity units are built from the length unit; for example, a length
        ' unit of "m" gives "m/sec2" and "m/sec".
        LAB_Amax.Text = MODprojectInfo.GeneralInfo.UnitL + "/sec2"
        LAB_Vmax.Text = MODprojectInfo.GeneralInfo.UnitL + "/sec"

        LAB_DX1.Text = MODprojectInfo.GeneralInfo.UnitD
        LAB_S1.Text = MODprojectInfo.GeneralInfo.UnitS
        LAB_S2.Text = MODprojectInfo.GeneralInfo.UnitS

        Label13.Text = MODprojectInfo.GeneralInfo.UnitL
        Label14.Text = MODprojectInfo.GeneralInfo.UnitD
        IsUpdatingB = False
        ' The form is sized to its buttons: height ends 30 pixels below BTN_ok, and width ends 20
        ' pixels past BTN_cancel. For example, BTN_cancel at X 400 with width 80 gives a width of
        ' 500.
        Height = BTN_ok.Location.Y + BTN_ok.Height + 30
        Width = BTN_cancel.Location.X + BTN_cancel.Width + 20


        ' ShowDialog blocks until the form closes; only when GetValues is True afterwards are the
        ' edited values written back.
        ShowDialog()
        If GetValues Then

            ' Any exception from the bitmap refresh or GetCalcData is caught and dropped, so
            ' ExamineAllLinks still runs. If UpdateBitmapsNow throws, GetCalcData is skipped.
            Try
                UpdateBitmapsNow(DesignSections, False, MypDS)
                GetCalcData(MyN, EditRight, EditBoth, DesignSections(MypDS))
            Catch ex As Exception
            End Try
            ExamineAllLinks(MypDS, DesignSections)

        End If
        ' Dispose runs whether or not the values were accepted.
        Dispose()
    End Sub

    ''' <summary>
    ''' Copies each EQ_ field of MyST into its control. The method buttons are checked before
    ''' CHK_EQ_UseCodeAx and LST_EQ_Code are loaded, so the code-index test in their handlers sees
    ''' the controls' earlier state, not this stage's.
    ''' </summary>
    Private Sub Update_CalcForm(ByRef MyST As Stage, ByVal nDES As Integer)
        Me.CH_UseEQ.Checked = MyST.EQ_Use
        Me.TXT_EQ_Ptop.Text = MyST.EQ_Utop
        Me.TXT_EQ_Pbot.Text = MyST.EQ_Ubot
        Me.TXT_EQ_Ztop.Text = MyST.EQ_Ztop
        Me.TXT_EQ_Zbot.Text = MyST.EQ_Zbot
        Me.TXT_EQ_Ru.Text = MyST.EQ_Ru

        ' EQ_kFlag 1, 0 and -1 select pervious, impervious and automatic water; any other value
        ' leaves the three buttons as they were.
        If MyST.EQ_kFlag = 1 Then
            RB_EQ_Pervious.Checked = True
        ElseIf MyST.EQ_kFlag = 0 Then
            RB_EQ_Impervious.Checked = True
        ElseIf MyST.EQ_kFlag = -1 Then
            RB_EQwatAuto.Checked = True
        End If


        Me.TXT_Ax.Text = MyST.EQ_ax
        Me.TXT_Ay.Text = MyST.EQ_ay
        Me.TXT_EQ_B.Text = MyST.EQ_B
        Me.TXT_AxBase.Text = MyST.EQ_aHbase

        Me.TXT_EQ_S.Text = MyST.EQ_S
        Me.TXT_EQ_I.Text = MyST.EQ_Gamma
        Me.TXT_EQ_R.Text = MyST.EQ_R
        Me.TXT_EQ_St.Text = MyST.EQ_St
        Me.TXT_EQ_Dx.Text = MyST.EQ_DXallowDes
        Me.TXT_aMax.Text = MyST.EQ_aMax
        Me.TXT_Vmax.Text = MyST.EQ_vMax
        Me.TXT_VmaxByAmax.Text = MyST.EQ_VmaxByAmax

        ' Ru and the pervious/impervious buttons are shown only when the section's first stage
        ' uses springs; the method handlers fired below can change this visibility again.
        Me.LAB_EQ_ExcessRu.Visible = DesignSections(nDES).Stages(0).UseSprings
        Me.TXT_EQ_Ru.Visible = DesignSections(nDES).Stages(0).UseSprings
        Me.RB_EQ_Impervious.Visible = DesignSections(nDES).Stages(0).UseSprings
        Me.RB_EQ_Pervious.Visible = DesignSections(nDES).Stages(0).UseSprings

        ' One of RB_EQtoHexc and RB_EQtoBottom is always checked, depending on EQ_Hexc.
        If MyST.EQ_Hexc = True Then
            RB_EQtoHexc.Checked = True

        Else
            RB_EQtoBottom.Checked = True
        End If
        ' Codes 0 to 6 map to the seven method buttons, and checking one runs its handler, which
        ' clears the rest and sets the related groups. A code outside 0 to 6 checks none and
        ' leaves the earlier state.
        Select Case MyST.EQ_Method
            Case 0
                RB_Semirigid.Checked = True
            Case 1
                RB_RichardsShi.Checked = True
            Case 2
                RB_BuildingCode.Checked = True
            Case 3
                RB_User.Checked = True
            Case 4
                RB_WoodAutomatic.Checked = True
            Case 5
                RB_Mononobe_Okabe.Checked = True
            Case 6
                RB_WoodManual.Checked = True
        End Select

        Me.CHK_EQ_UseCodeAx.Checked = MyST.EQ_UseCodeAx
        Me.LST_EQ_Code.Enabled = MyST.EQ_UseCodeAx
        Me.LST_EQ_SoilClass.Enabled = MyST.EQ_UseCodeAx

        ' NoArgs is never assigned, so the handlers called below receive Nothing as their
        ' EventArgs.
        Dim NoArgs As System.EventArgs

        Try
            ' The soil class list is filled for the stored code before the code list is selected;
            ' a failure here is swallowed and leaves the list unchanged.
            UpdateSoilTypeClassForCode(MyST.EQ_CodeIndex, LST_EQ_SoilClass)
        Catch ex As Exception
        End Try
        ' These two lines sit outside any Try, so an EQ_CodeIndex that is negative or past the
        ' last item throws out of Update_CalcForm and the constructor.
        LST_EQ_Code.SelectedIndex = MyST.EQ_CodeIndex
        LST_EQ_Code.Text = LST_EQ_Code.Items(MyST.EQ_CodeIndex)
        Try
            LST_EQ_SoilClass.Text = MyST.EQ_SoilType
        Catch ex As Exception
        End Try

        Try
            If MyST.EQ_WallIsRigid Then
                RB_Wall_Rigid.Checked = True
            Else
                RB_Wall_Flexible.Checked = True
            End If
        Catch ex As Exception
        End Try
        Try
            ' For R methods 1 to 3 the handler is also called directly, so its setup runs even
            ' when the button was already checked and no CheckedChanged was raised. Code 0 relies
            ' only on the button's own events.
            Select Case MyST.EQ_Rmethod
                Case 0
                    Me.RB_R_User.Checked = True
                Case 1
                    Me.RB_R_BuildingCode.Checked = True
                    RB_R_BuildingCode_Click(RB_R_BuildingCode, NoArgs)
                Case 2
                    Me.RB_R_LiaoWhitman.Checked = True
                    Me.RB_R_LiaoWhitman_CheckedChanged(RB_R_LiaoWhitman, NoArgs)
                Case 3
                    Me.RB_R_RichardsElms.Checked = True
                    Me.RB_R_RichardsElms_CheckedChanged(RB_R_RichardsElms, NoArgs)
            End Select
        Catch ex As Exception
        End Try
        ' A stored custom height replaces the wall length only in this step. The wall-length
        ' assignments after Update_CalcForm are skipped when a custom height is used.
        Try
            If MyST.EQ_UseCustomHwall Then
                TXT_Hwall.Text = MyST.EQ_Hwall
            End If
            TXT_ITA_aFactor.Text = MyST.EQ_ITA_alpha
            TXT_ITA_bFactor.Text = MyST.EQ_ITA_beta
            TXT_ITA_Us.Text = MyST.EQ_ITA_Us
        Catch ex As Exception
        End Try
        CHK_IncludeWallInertia.Checked = MyST.EQ_UseWallInertia
        CHK_ItaManual.Checked = MyST.EQ_UseCustomHwall
        TXT_EQ_Fo.Text = MyST.EQ_Fo
        CHK_EQ_HydroPressures.Checked = MyST.EQ_HydroDynamic_UsePressures

    End Sub


    ''' <summary>
    ''' Each method handler is wired to both CheckedChanged and Click, so one click can run it
    ''' twice; the settings it applies are the same each time. A call with Checked False, raised
    ''' when another handler clears this button, does nothing.
    ''' </summary>
    Private Sub RB_SemiRigid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Semirigid.CheckedChanged, RB_Semirigid.Click
        ' sender is read late-bound, so Checked is resolved at run time on whichever radio button
        ' raised the event.
        If sender.Checked = True Then  'Semirigid Newmark Displacement Method (OKB)
            ' The other six method buttons are cleared by hand, which keeps one method selected
            ' whether or not they share a container.
            RB_Mononobe_Okabe.Checked = False
            RB_BuildingCode.Checked = False
            RB_RichardsShi.Checked = False
            RB_WoodAutomatic.Checked = False 'Wood (OKB)
            RB_WoodManual.Checked = False 'Wood (OKB)
            RB_User.Checked = False
            EFG_Water.Enabled = False
            EFG_Depth.Enabled = True
            TXT_EQ_B.Enabled = True
            EFG7_UserEQ.Visible = False
            TXT_EQ_B.Enabled = True
            ' Semirigid hides Ru and its label and disables the water buttons and automatic water,
            ' while leaving the pervious/impervious buttons visible.
            Dim YesnoX As Boolean = False
            RB_EQ_Impervious.Visible = True
            RB_EQ_Pervious.Visible = True
            RB_EQ_Impervious.Enabled = YesnoX
            RB_EQ_Pervious.Enabled = YesnoX
            Me.LAB_EQ_ExcessRu.Visible = False
            RB_EQwatAuto.Enabled = False
            TXT_EQ_Ru.Enabled = YesnoX
            TXT_EQ_Ru.Visible = YesnoX
            Me.LAB_EQ_ExcessRu.Visible = YesnoX

            ' When code accelerations are used with the second code in LST_EQ_Code (index 1), B is
            ' forced to 1 and locked. The Richards-Shi and automatic Wood handlers repeat this
            ' block.
            If CHK_EQ_UseCodeAx.Checked = True And LST_EQ_Code.SelectedIndex = 1 Then
                TXT_EQ_B.Enabled = False
                TXT_EQ_B.Text = 1
            End If


            ' The GRB3 groups are enabled here only for a flexible wall; with a rigid wall they
            ' keep their earlier state.
            If RB_Wall_Flexible.Checked Then
                GRB3.Enabled = True
                GRB3B.Enabled = True
                GRB3C.Enabled = True

            End If
        End If

    End Sub

    Private Sub RB_RichardsShi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_RichardsShi.CheckedChanged, RB_RichardsShi.Click

        If sender.Checked = True Then  'Richards Shi (OKB)
            RB_Semirigid.Checked = False  'Semirigid Newmark Displacement Method (OKB)
            RB_Mononobe_Okabe.Checked = False
            RB_BuildingCode.Checked = False
            RB_WoodAutomatic.Checked = False 'Wood (OKB)
            RB_WoodManual.Checked = False 'Wood (OKB)
            RB_User.Checked = False
            ' Unlike semirigid, Richards-Shi enables the water group and automatic water and shows
            ' Ru with its label.
            EFG_Water.Enabled = True
            EFG_Depth.Enabled = True
            TXT_EQ_B.Enabled = True
            EFG7_UserEQ.Visible = False
            RB_EQwatAuto.Enabled = False
            Dim YesnoX As Boolean = True
            RB_EQ_Impervious.Visible = True
            RB_EQ_Pervious.Visible = True
            RB_EQ_Impervious.Enabled = YesnoX
            RB_EQ_Pervious.Enabled = YesnoX
            RB_EQwatAuto.Enabled = YesnoX
            RB_EQwatAuto.Visible = YesnoX
            TXT_EQ_Ru.Enabled = YesnoX
            TXT_EQ_Ru.Visible = YesnoX
            Me.LAB_EQ_ExcessRu.Visible = YesnoX

            If CHK_EQ_UseCodeAx.Checked = True And LST_EQ_Code.SelectedIndex = 1 Then
                TXT_EQ_B.Enabled = False
                TXT_EQ_B.Text = 1
            End If

            If RB_Wall_Flexible.Checked Then
                GRB3.Enabled = True
                GRB3B.Enabled = True
                GRB3C.Enabled = True

            End If
        End If

    End Sub

    Private Sub RB_WoodAutomatic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_WoodAutomatic.CheckedChanged, RB_WoodAutomatic.Click
        If sender.Checked = True Then 'Wood (OKB)
            RB_Semirigid.Checked = False  'Semirigid Newmark Displacement Method (OKB)
            RB_Mononobe_Okabe.Checked = False
            RB_BuildingCode.Checked = False
            RB_RichardsShi.Checked = False
            RB_WoodManual.Checked = False
            RB_User.Checked = False
            EFG_Water.Enabled = True
            EFG_Water.Visible = True
            RB_EQ_Impervious.Visible = True
            RB_EQ_Pervious.Enabled = True
            RB_EQ_Impervious.Enabled = True
            RB_EQ_Pervious.Visible = True
            RB_EQ_Pervious.Enabled = True
            TXT_EQ_Ru.Visible = True
            TXT_EQ_Ru.Enabled = True
            Me.LAB_EQ_ExcessRu.Visible = True
            EFG_Depth.Enabled = True
            TXT_EQ_B.Enabled = True
            EFG7_UserEQ.Visible = False
            RB_EQwatAuto.Enabled = True
            If CHK_EQ_UseCodeAx.Checked = True And LST_EQ_Code.SelectedIndex = 1 Then
                TXT_EQ_B.Enabled = False
                TXT_EQ_B.Text = 1
            End If

            ' Automatic Wood enables GRB3 but disables GRB3B and GRB3C whatever the wall type.
            GRB3.Enabled = True
            GRB3B.Enabled = False
            GRB3C.Enabled = False

        End If
    End Sub

    Private Sub RB_BuildingCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_BuildingCode.CheckedChanged, RB_BuildingCode.Click
        If sender.Checked = True Then  '  Code Method (OKB)
            RB_Semirigid.Checked = False  'Semirigid Newmark Displacement Method (OKB)
            RB_Mononobe_Okabe.Checked = False
            RB_RichardsShi.Checked = False
            RB_WoodAutomatic.Checked = False 'Wood (OKB)
            RB_WoodManual.Checked = False 'Wood (OKB)
            RB_User.Checked = False
            ' The building code method disables the water, depth and B inputs and leaves the water
            ' and Ru buttons as they were.
            EFG_Water.Enabled = False
            EFG_Depth.Enabled = False
            TXT_EQ_B.Enabled = False
            EFG7_UserEQ.Visible = False

            If RB_Wall_Flexible.Checked Then
                GRB3.Enabled = True
                GRB3B.Enabled = True
                GRB3C.Enabled = True

            End If

        End If
    End Sub



    Private Sub RB_WoodManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_WoodManual.CheckedChanged, RB_WoodManual.Click
        If sender.Checked = True Then 'Wood (OKB)
            RB_Semirigid.Checked = False  'Semirigid Newmark Displacement Method (OKB)
            RB_Mononobe_Okabe.Checked = False
            RB_BuildingCode.Checked = False
            RB_RichardsShi.Checked = False
            RB_WoodAutomatic.Checked = False
            RB_User.Checked = False
            EFG_Water.Enabled = True
            EFG_Depth.Enabled = False
            TXT_EQ_B.Enabled = False


            ' Manual Wood shows the user input group and disables depth and B.
            EFG7_UserEQ.Visible = True
            EFG7_UserEQ.Enabled = True

            ' Automatic water is not kept for this method: if it is checked, pervious replaces it,
            ' and the option is re-enabled only when PARATIE_OKB is True.
            If RB_EQwatAuto.Checked = True Then
                RB_EQwatAuto.Checked = False
                RB_EQwatAuto.Enabled = False
                RB_EQ_Pervious.Checked = True
            End If
            RB_EQwatAuto.Enabled = PARATIE_OKB
            Me.Label22.Visible = PARATIE_OKB
            RB_EQ_Impervious.Visible = True
            RB_EQ_Pervious.Enabled = True
            RB_EQ_Impervious.Enabled = True
            RB_EQ_Pervious.Visible = True
            TXT_EQ_Ru.Enabled = PARATIE_OKB
            Me.LAB_EQ_ExcessRu.Visible = PARATIE_OKB

        End If


    End Sub

    ''' <summary>
    ''' Follows the manual Wood pattern, but Ru is always disabled, and GRB3B and GRB3C are disabled
    ''' only for a flexible wall.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_User.CheckedChanged, RB_User.Click
        If sender.Checked = True Then
            RB_Semirigid.Checked = False  'Semirigid Newmark Displacement Method (OKB)
            RB_Mononobe_Okabe.Checked = False
            RB_BuildingCode.Checked = False
            RB_RichardsShi.Checked = False
            RB_WoodAutomatic.Checked = False 'Wood (OKB)
            RB_WoodManual.Checked = False
            EFG_Water.Enabled = True
            EFG_Depth.Enabled = False
            TXT_EQ_B.Enabled = False
            EFG7_UserEQ.Visible = True

            EFG7_UserEQ.Enabled = True
            If RB_EQwatAuto.Checked = True Then
                RB_EQwatAuto.Checked = False
                RB_EQwatAuto.Enabled = False
                RB_EQ_Pervious.Checked = True
            End If
            RB_EQwatAuto.Enabled = PARATIE_OKB
            Me.Label22.Visible = PARATIE_OKB
            RB_EQ_Impervious.Visible = True
            RB_EQ_Pervious.Enabled = True
            RB_EQ_Impervious.Enabled = True
            RB_EQ_Pervious.Visible = True
            TXT_EQ_Ru.Enabled = False
            Me.LAB_EQ_ExcessRu.Visible = False


            If RB_Wall_Flexible.Checked Then
                GRB3.Enabled = True
                GRB3B.Enabled = False
                GRB3C.Enabled = False

            End If
        End If
    End Sub


    Private Sub RB_MononobeOkabe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Mononobe_Okabe.CheckedChanged, RB_Mononobe_Okabe.Click
        If sender.Checked = True Then 'Mononobe Okabe (OKB)
            RB_Semirigid.Checked = False  'Semirigid Newmark Displacement Method (OKB)
            RB_BuildingCode.Checked = False
            RB_RichardsShi.Checked = False
            RB_WoodAutomatic.Checked = False 'Wood (OKB)
            RB_WoodManual.Checked = False 'Wood (OKB)
            RB_User.Checked = False
            EFG_Water.Enabled = True
            EFG_Depth.Enabled = True
            ' Mononobe-Okabe locks B and hides PANEL_Ru and Label22, while keeping the Ru text,
            ' automatic water and the water buttons enabled.
            TXT_EQ_B.Enabled = False
            EFG7_UserEQ.Visible = False
            RB_EQwatAuto.Enabled = False
            Dim YesnoX As Boolean = True
            RB_EQ_Impervious.Visible = True
            RB_EQ_Pervious.Visible = True
            RB_EQ_Impervious.Enabled = YesnoX
            RB_EQ_Pervious.Enabled = YesnoX

            RB_EQwatAuto.Enabled = YesnoX
            RB_EQwatAuto.Visible = YesnoX
            Label22.Visible = False
            TXT_EQ_Ru.Enabled = YesnoX
            TXT_EQ_Ru.Visible = YesnoX
            PANEL_Ru.Visible = False
            Me.LAB_EQ_ExcessRu.Visible = YesnoX
            If RB_Wall_Flexible.Checked Then
                GRB3.Enabled = True
                GRB3B.Enabled = True
                GRB3C.Enabled = True

            End If

        End If
    End Sub

End Class
