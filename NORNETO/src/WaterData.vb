' A modal dialog edits the groundwater settings for one stage of a design section and writes them
' back over a chosen range of stages. The second constructor fills the controls from the section's
' Water records and shows the form modally. When the dialog returns, GetWater copies the controls
' back and ExamineAllLinks re-runs, but only if OK set GetValues. Validating handlers keep the
' numeric boxes well formed and keep the From/To stage range inside 0..Nstages and in order.
' CheckedChanged handlers enable or show the inputs that match the chosen water mode and table
' type.
Imports NORNETO.ModMain

Public Class WaterData
    ''' <summary>
    ''' Only BTNok_Click sets this to True. The constructor reads it after ShowDialog returns to
    ''' decide whether anything is saved.
    ''' </summary>
    Public GetValues As Boolean = False
    ''' <summary>
    ''' Index into the section's Water array of the record that supplies mode, table type and unit
    ''' weight when the form is filled.
    ''' </summary>
    Dim nW1 As Integer
    Dim StageCur As Integer
    Dim nSectionCur As Integer

    ''' <summary>
    ''' Builds the controls and exports them into the given XML node for localization. It loads no
    ''' section data and does not show the form.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Covers the whole life of the dialog: it fills the controls, blocks in ShowDialog until OK or
    ''' Cancel hides the form, then saves if requested and disposes.
    ''' </summary>
    Public Sub New(ByRef UseRSide As Object, ByVal nW As Object, ByVal nSectionCur1 As Object, ByVal MyN As Object, ByRef Sender As Object)
        ' Must be set before UpdateMyUnits, because that call and later lines index DesignSections
        ' with it.
        nSectionCur = CInt(nSectionCur1)
        InitializeComponent()
        InitFormLocale()
        UpdateMyUnits(DesignSections(nSectionCur).MyInfo)
        StageCur = CInt(MyN)
        Me.Text = Me.Text & " Stage: " & MyN
        ' The To box starts at the stage count, so a From/To range initially reaches the last
        ' stage.
        TXT_Pr2.Text = CStr(DesignSections(nSectionCur).Nstages)
        nW1 = CInt(nW)
        ' With a right wall, the second-wall group is shown and the region group is relabelled as
        ' the centre region, in Italian when LangNumber is 1.
        If DesignSections(CInt(nSectionCur1)).UseRightWall = False Then
        Else
            GRB_WALL2.Visible = True
            GRB_R.Text = "Center Region Water"
            If LangNumber = 1 Then GRB_R.Text = "Acqua zona centrale"
        End If
        Dim UseRWALL As Boolean = False
        If nW1 = 1 Then UseRWALL = True
        UpdateMyWaterForm(DesignSections(CInt(nSectionCur1)).Water, CInt(MyN), UseRWALL, nW1, DesignSections(nSectionCur))
        ' In trench-only mode the region group is locked and the table type is forced to subgrade.
        ' Checking that button fires RB_GWTatSubgrade_CheckedChanged, which disables the
        ' dewatering and excavation-level boxes.
        If MOD_SlurryTrench.EnableOnlyTrench Then
            GRB_R.Enabled = False
            RB_GWTatSubgrade.Checked = True
        End If
        Me.ShowDialog()
        ' Cancel, or declining the reset prompt, leaves GetValues False, so the section's water
        ' data is left untouched.
        If GetValues Then
            GetWater(Me, DesignSections(CInt(nSectionCur1)).Water, CInt(MyN), nW1, DesignSections(nSectionCur))
            MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ' Empty and non-numeric text are rejected. CDbl keeps the sign, so "-0.4" is rejected and
        ' zero passes.
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim PR As Double
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
        If IsNum Then
            PR = CDbl(sender.Text)
            If PR < 0 Then Throw New Exception("Enter a positive value")
        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, empty text becomes "0" instead of an error, and negative
    ''' values pass. Used by the hydrostatic-level box and TXT_Wexc.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            Dim s As String = sender.Text
            Dim IsNum As Boolean = IsNumeric(s)
            If Not IsNum Then Throw New Exception("Enter a numeric value")
        End If
    End Sub

    ''' <summary>
    ''' Runs only after Validating passed, so it clears any earlier error icon.
    ''' </summary>
    Private Sub TXThydrostaticwater_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXBhydrostaticWater.Validated, TXT_Wexc.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXThydrostaticwater_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXBhydrostaticWater.Validating, TXT_Wexc.Validating
        Try
            ' On a thrown message, Cancel keeps focus in the box and the message appears on the
            ' ErrorProvider.
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXTgw_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXTgw.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXTgw_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXTgw.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr1.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr1.Validating
        Dim N As Integer
        Dim msg As String
        Dim Nmax, Nmin As Integer
        Try
            ValidatePositiveNumber(sender)
            ' CInt rounds, so "2.6" is stored back into the box as 3, and the range check uses the
            ' rounded value.
            N = CInt(sender.Text)
            sender.Text = N
            ' A non-numeric To box makes this CInt throw. The message then shows on the From box.
            Nmax = CInt(TXT_Pr2.Text)
            ' From is bounded by the smaller of the To box and the stage count. Order against To is
            ' also checked when the To box is validated.
            Nmax = Math.Min(Nmax, DesignSections(nSectionCur).Nstages)
            Nmin = 0
            ' Example: To box 5 and 4 stages give Nmax 4, so entering 6 shows "Enter a stage
            ' between 0 and 4".
            If N < Nmin Or N > Nmax Then
                msg = "Enter a stage between " & Nmin & " and " & Nmax
                Throw New Exception(msg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr2.Validating
        Dim N As Integer
        Dim msg As String
        Dim Nmax, Nmin As Integer
        Try
            ValidatePositiveNumber(sender)
            N = CInt(sender.Text)
            sender.Text = N
            Nmax = DesignSections(nSectionCur).Nstages
            ' The lower bound is the From value, at least 0. Example: From 2 with 6 stages rejects
            ' 1 with "between 2 and 6".
            Nmin = CInt(TXT_Pr1.Text)
            Nmin = Math.Max(0, Nmin)
            If N < Nmin Or N > Nmax Then
                msg = "Enter a stage between " & Nmin & " and " & Nmax
                Throw New Exception(msg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' LAB_g gets the UnitDS unit and the five other labels get the length unit.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal MyI As MODprojectInfo.ProjectInformation)
        LAB_g.Text = MyI.UnitDS
        Lab_L1.Text = MyI.UnitL
        LAB_L2.Text = MyI.UnitL
        LAB_L3.Text = MyI.UnitL
        LAB_L4.Text = MyI.UnitL
        LAB_L5.Text = MyI.UnitL
    End Sub

    ''' <summary>
    ''' Mode, table type and unit weight come from record nW1. Levels, dewatering depth and the
    ''' lining, update and constant-head flags come from record 0. Record 1 supplies the right
    ''' excavation level only when the array has more than one entry, and the centre level and right
    ''' update flag only when the section uses a right wall.
    ''' </summary>
    Private Sub UpdateMyWaterForm(ByRef MyWW() As MODwater.GroundWater, ByVal MyN As Integer, ByVal UseRWALL As Boolean, ByVal nW1 As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        ' Hydrostatic is checked first so that a stored mode outside 1..4 still leaves one mode
        ' selected.
        RBwaterHydrostatic.Checked = True
        Select Case MyWW(nW1).Mode(MyN)
            Case 1
                RBwaterHydrostatic.Checked = True
            Case 2
                RBwaterSimple.Checked = True
            Case 3
                RBwaterFull.Checked = True
            Case 4
                RB_User.Checked = True
        End Select
        TXTgw.Text = CStr(MyWW(nW1).g)
        TXBhydrostaticWater.Text = CStr(MyWW(0).Z(MyN))
        ' Type codes 0, 1 and 2 map to subgrade, dewatered and general. Any other code leaves the
        ' radio buttons as they were.
        If MyWW(nW1).Type(MyN) = 0 Then RB_GWTatSubgrade.Checked = True
        If MyWW(nW1).Type(MyN) = 1 Then RB_Dewater.Checked = True
        If MyWW(nW1).Type(MyN) = 2 Then RB_GWTgeneral.Checked = True
        TXT_Dewater.Text = CStr(MyWW(0).Dexc(MyN))
        TXT_Wexc.Text = CStr(MyWW(0).Zexc(MyN))
        If MyWW.GetUpperBound(0) > 0 Then TXT_ELR.Text = CStr(MyWW(1).Zexc(MyN))
        CHK_UpdateL.Checked = MyWW(0).UpdatePressures(MyN)
        CHK_UseLining.Checked = MyWW(0).UseLining(MyN)
        ' Visibility of both update boxes depends only on the first stage's UseSprings.
        If Not DS.Stages(0).UseSprings Then
            CHK_UpdateL.Visible = False
            CHK_UpdateR.Visible = False
        End If
        If DS.UseRightWall Then
            CHK_CenterEL.Checked = DS.StagesR(MyN).UseDifferentCenterWaterEL
            TXT_ELC.Text = CStr(MyWW(1).Z(MyN))
            CHK_UpdateR.Checked = MyWW(1).UpdatePressures(MyN)
        Else
            ' Without a right wall the form is narrowed to 369 pixels.
            Me.Width = 369
        End If
        CHK_ConstantHead.Checked = MyWW(0).ConstantHead(MyN)
        TXT_Stage.Text = CStr(MyN) & ": " & DS.Stages(MyN).Name
    End Sub

    Private Sub GetWater(ByRef Sender As WaterData, ByRef MyW() As MODwater.GroundWater, ByVal MyN As Integer, ByVal nW1 As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        Dim i, iW, j As Integer
        ' The radio buttons below override these typed values: All gives 0..Nstages, This stage
        ' gives MyN..MyN, and From/To keeps the boxes as typed.
        Dim N1 As Integer = CInt(TXT_Pr1.Text)
        Dim N2 As Integer = CInt(TXT_Pr2.Text)
        ' Nstages is reset to the Stages upper bound before being used as both the array size and
        ' the end of the All range.
        DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        Dim NS As Integer
        Dim Nst As Integer = DesignSections(nSectionCur).Nstages
        If RB_PrestALL.Checked Then
            N1 = 0
            N2 = DesignSections(nSectionCur).Nstages
        End If
        If RB_PrestThisStage.Checked Then
            N1 = MyN
            N2 = MyN
        End If
        If RB_PrestFromTo.Checked Then
            N1 = N1
            N2 = N2
        End If
        ' Every Water record's per-stage arrays are resized to Nst+1 entries, keeping existing
        ' values, so each index up to N2 exists. Example: Stages upper bound 3 gives arrays 0..3,
        ' and All writes stages 0 to 3.
        For iW = 0 To MyW.GetUpperBound(0)
            ' The unit weight is one value per record, not per stage, and is applied to every
            ' record.
            MyW(iW).g = CDbl(Sender.TXTgw.Text)
            ReDim Preserve MyW(iW).Dexc(Nst)
            ReDim Preserve MyW(iW).Type(Nst)
            ReDim Preserve MyW(iW).Z(Nst)
            ReDim Preserve MyW(iW).Zexc(Nst)
            ReDim Preserve MyW(iW).Mode(Nst)
            ReDim Preserve MyW(iW).UseLining(Nst)
            ReDim Preserve MyW(iW).UpdatePressures(Nst)
            ReDim Preserve MyW(iW).ConstantHead(Nst)
            ReDim Preserve MyW(iW).CustomSurface(Nst)
            ReDim Preserve MyW(iW).UseCustomSurface(Nst)
            ReDim Preserve MyW(iW).UsePorePressureLines(Nst)
            ' Mode, type and the three flags are written identically to every record for each
            ' stage in the range. Levels are set per record below.
            For i = N1 To N2
                If Sender.RBwaterHydrostatic.Checked Then MyW(iW).Mode(i) = 1
                If Sender.RBwaterSimple.Checked Then MyW(iW).Mode(i) = 2
                If Sender.RBwaterFull.Checked Then MyW(iW).Mode(i) = 3
                If Sender.RB_User.Checked Then MyW(iW).Mode(i) = 4
                If Sender.RB_GWTatSubgrade.Checked Then MyW(iW).Type(i) = 0
                If Sender.RB_Dewater.Checked Then MyW(iW).Type(i) = 1
                If Sender.RB_GWTgeneral.Checked Then MyW(iW).Type(i) = 2
                MyW(iW).UseLining(i) = CHK_UseLining.Checked
                MyW(iW).UpdatePressures(i) = CHK_UpdateL.Checked
                MyW(iW).ConstantHead(i) = CHK_ConstantHead.Checked
                ' Zexc starts at Z. Subgrade lowers it to the lowest SurfaceR Y of the stage;
                ' dewatered lowers it to that lowest Y minus Dexc; general takes TXT_Wexc.
                ' Example: Z 10, surface Ys 8 and 6, Dexc 1 gives 6 for subgrade and 5 for
                ' dewatered.
                If iW = 0 Then
                    MyW(0).Z(i) = CDbl(Sender.TXBhydrostaticWater.Text)
                    MyW(0).Dexc(i) = CDbl(TXT_Dewater.Text)
                    MyW(0).Zexc(i) = MyW(0).Z(i)
                    If RB_GWTatSubgrade.Checked Then
                        NS = DesignSections(nSectionCur).Stages(i).SurfaceR.GetUpperBound(0)
                        For j = 0 To NS
                            MyW(0).Zexc(i) = Math.Min(MyW(0).Zexc(i), DesignSections(nSectionCur).Stages(i).SurfaceR(j).Y)
                        Next
                    End If
                    If RB_Dewater.Checked Then
                        NS = DesignSections(nSectionCur).Stages(i).SurfaceR.GetUpperBound(0)
                        For j = 0 To NS
                            MyW(0).Zexc(i) = Math.Min(MyW(0).Zexc(i), DesignSections(nSectionCur).Stages(i).SurfaceR(j).Y - MyW(0).Dexc(i))
                        Next
                    End If
                    If RB_GWTgeneral.Checked Then MyW(0).Zexc(i) = CDbl(TXT_Wexc.Text)
                End If
                ' The outer loop has already finished record 0 for every stage, so its Dexc and
                ' Zexc are current here. Records above 1 receive only the shared fields.
                If iW = 1 Then
                    ' This replaces the left update flag written a few lines above with the
                    ' right-side checkbox.
                    MyW(iW).UpdatePressures(i) = CHK_UpdateR.Checked
                    MyW(iW).UseLining(i) = CHK_UseLining.Checked
                    MyW(iW).UseCustomSurface(i) = MyW(0).UseCustomSurface(i)
                    MyW(1).Dexc(i) = MyW(0).Dexc(i)
                    MyW(1).Zexc(i) = CDbl(TXT_ELR.Text)
                    DS.StagesR(i).UseDifferentCenterWaterEL = CHK_CenterEL.Checked
                    ' Unless a separate centre level is requested, the centre water level equals
                    ' record 0's computed excavation-side level.
                    If Not CHK_CenterEL.Checked Then
                        MyW(1).Z(i) = MyW(0).Zexc(i)
                    Else
                        MyW(1).Z(i) = CDbl(TXT_ELC.Text)
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' When results exist, saving requires confirmation. Confirming clears the calculated flags
        ' of the section and the current stage, while declining still closes the dialog without
        ' saving.
        If IsCalculated Then
            Dim msg As String
            Dim Resp As Integer
            If LangNumber = 1 Then
                msg = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                msg &= "Si desidera procedere?"
                Beep()
                Resp = MsgBox(msg, MsgBoxStyle.OkCancel, "ParatiePlus: Avviso")
            Else
                msg = "This action will reset project results." & vbCrLf
                msg &= "Do you want to proceed?"
                Beep()
                Resp = MsgBox(msg, MsgBoxStyle.OkCancel, "DEEP: WARNING")
            End If
            If Resp = MsgBoxResult.Ok Then
                GetValues = True
                DesignSections(nSectionCur).IsCalculated = False
                DesignSections(nSectionCur).Stages(StageCur).IsCalculated = False
            End If
        Else
            GetValues = True
        End If
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' GetValues stays False, so the constructor skips GetWater.
    ''' </summary>
    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Each table-type handler enables only the text box that GetWater reads for that type. The
    ''' unchecked button's event is ignored because the newly checked button's handler sets both
    ''' boxes.
    ''' </summary>
    Private Sub RB_GWTatSubgrade_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_GWTatSubgrade.CheckedChanged
        If RB_GWTatSubgrade.Checked Then
            TXT_Dewater.Enabled = False
            TXT_Wexc.Enabled = False
        End If
    End Sub

    Private Sub RB_Dewater_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Dewater.CheckedChanged
        If RB_Dewater.Checked Then
            TXT_Dewater.Enabled = True
            TXT_Wexc.Enabled = False
        End If
    End Sub

    Private Sub RB_GWTgeneral_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_GWTgeneral.CheckedChanged
        If RB_GWTgeneral.Checked Then
            TXT_Dewater.Enabled = False
            TXT_Wexc.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Creates FRM_CustomUpress for the current stage and section with the flag False, then
    ''' disposes it, ignoring any error from Dispose.
    ''' </summary>
    Private Sub BNT_User_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_UserNew.Click
        Dim FRM As New FRM_CustomUpress(StageCur, False, nSectionCur)
        Try
            FRM.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Both custom-pressure buttons are usable only while the user mode is selected.
    ''' </summary>
    Private Sub RB_User_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_User.CheckedChanged
        BTN_UserNew.Enabled = RB_User.Checked
        BTN_2ndWallUser.Enabled = RB_User.Checked
    End Sub

    ''' <summary>
    ''' The second-wall variant runs only when the section has more than one wall, and passes True.
    ''' </summary>
    Private Sub BNT_User2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_2ndWallUser.Click
        If DesignSections(nSectionCur).MyWall.GetUpperBound(0) > 0 Then
            Dim FRM As New FRM_CustomUpress(StageCur, True, nSectionCur)
            Try
                FRM.Dispose()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The centre-level inputs are shown only when checked, matching GetWater, which then reads
    ''' TXT_ELC instead of copying record 0's level.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_CenterEL.CheckedChanged
        TXT_ELC.Visible = CHK_CenterEL.Checked
        LAB_L5.Visible = CHK_CenterEL.Checked
        LAB_W2_ELC.Visible = CHK_CenterEL.Checked
        Panel3.Visible = CHK_CenterEL.Checked
    End Sub

    Private Sub RBwaterFull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBwaterFull.CheckedChanged
        ' Only visible in full mode, though GetWater stores its checked state whatever the mode.
        CHK_ConstantHead.Visible = RBwaterFull.Checked
    End Sub

    ''' <summary>
    ''' Any lining toggle shows both update boxes, including ones UpdateMyWaterForm hid because the
    ''' first stage has no springs.
    ''' </summary>
    Private Sub CHK_UseLining_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseLining.CheckedChanged
        CHK_UpdateL.Visible = True
        CHK_UpdateR.Visible = True
    End Sub
End Class
