Partial Public Class FRM_Struts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks whether the calculated results may be discarded. Returns the new calculation state
    ''' wanted by the user: True = proceed (results will be reset), False = keep the results.
    ''' With no results there is nothing to ask and True is returned.
    ''' </summary>
    Private Function MSG_ResetCalculation(ByVal CalcState As Boolean) As Boolean
        If CalcState = False Then Return True
        Dim Message As String = "This action will reset project results." & vbCrLf & "Do you want to proceed?"
        Dim ms As String = "DeepXcav: Warning"
        ' LangNumber 1 switches both caption and message to Italian; any other value keeps the
        ' English text.
        If LangNumber = 1 Then
            ms = "ParatiePlus: Avviso"
            Message = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf & "Si desidera procedere?"
        End If
        ' Closing the box counts as Cancel, so only an explicit OK returns True and lets the
        ' caller drop the results.
        Return (MsgBox(Message, MsgBoxStyle.OkCancel, ms) = MsgBoxResult.Ok)
    End Function

    ''' <summary>
    ''' Unit labels of the strut properties.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal MyI As MODprojectInfo.ProjectInformation)
        LAB_L1.Text = MyI.UnitD
        LAB_L2.Text = MyI.UnitD
        LAB_L3.Text = MyI.UnitD
        LAB_L4.Text = MyI.UnitD
        LAB_L5.Text = MyI.UnitD
        LAB_L6.Text = MyI.UnitD
        LAB_L7.Text = MyI.UnitD
        LAB_L8.Text = MyI.UnitD
        LAB_A1.Text = MyI.UnitA
        LAB_I1.Text = MyI.UnitI
        LAB_I2.Text = MyI.UnitI
        LAB_I3.Text = MyI.UnitI
        LAB_Sx1.Text = MyI.UnitSxx
        LAB_Sx2.Text = MyI.UnitSxx
        LAB_Sx3.Text = MyI.UnitSxx
        LAB_Sx4.Text = MyI.UnitSxx
        ' The warping constant has length to the sixth power, so its caption is the length unit
        ' followed by "6".
        LAB_Cw.Text = MyI.UnitD & "6"
        LAB_W.Text = MyI.UnitWL
        LAB_E.Text = MyI.UnitE
        LAB_Fy.Text = MyI.UnitFy
        ' Concrete strength shares the yield-stress unit, and the concrete modulus shares the
        ' steel modulus unit.
        LAB_Fc1.Text = MyI.UnitFy
        LAB_Fc2.Text = MyI.UnitE
        LAB_F1.Text = MyI.UnitF
        LAB_F2.Text = MyI.UnitF
    End Sub

    ''' <summary>
    ''' Fills every box of the form from one strut.
    ''' </summary>
    Private Sub UpdateStrutForm(ByVal ST As MOD_Struts.Strut)
        TXT_Name.Text = ST.Name
        ' The type flags are tested in order: a strut with both IsPipe and IsBeam set shows as a
        ' pipe, and it shows as custom only when neither is set.
        If ST.IsPipe Then
            ' Setting Checked from code raises RB_SectionType_CheckedChanged, which enables the
            ' matching inputs. It does not raise Click, so RB_SectionType_Click does not rewrite
            ' the strut's flags.
            RB_IsPipe.Checked = True
            CBX_Pipe.Text = ST.Section
        ElseIf ST.IsBeam Then
            RB_IsBeam.Checked = True
            CBX_SteelSection.Text = ST.Section
        Else
            RB_IsCustom.Checked = True
        End If
        ' Assigning Text from code raises neither Validating nor Validated, so filling the boxes
        ' writes nothing back into MyST1.
        TXT_D.Text = CStr(ST.D)
        TXT_Bf.Text = CStr(ST.bf)
        TXT_tf.Text = CStr(ST.tf)
        TXT_Tw.Text = CStr(ST.tw)
        TXT_k.Text = CStr(ST.k)
        TXT_Afix.Text = CStr(ST.A)
        TXT_Ixx.Text = CStr(ST.Ixx)
        TXT_Iyy.Text = CStr(ST.Iyy)
        TXT_Sxx.Text = CStr(ST.Sxx)
        TXT_Syy.Text = CStr(ST.Syy)
        TXT_Zxx.Text = CStr(ST.Zxx)
        TXT_Zyy.Text = CStr(ST.Zyy)
        TXT_rX.Text = CStr(ST.rX)
        TXT_rY.Text = CStr(ST.rY)
        TXT_rT.Text = CStr(ST.rT)
        TXT_J.Text = CStr(ST.J)
        TXT_Cw.Text = CStr(ST.Cw)
        TXT_W.Text = CStr(ST.W)
        TXT_E.Text = CStr(ST.E)
        TXT_Fy.Text = CStr(ST.Fy)
        TXT_Fall.Text = CStr(ST.Fall)
        TXT_Fmax.Text = CStr(ST.Fmax)
        CHK_FillWithConcrete.Checked = ST.FillWithConcrete
        CBX_Fc.Text = CStr(ST.FcConc)
        TXT_Econc.Text = CStr(ST.Econc)
        ' Setting Checked here does not raise Click, so the ModelAsElastic handler is not run by
        ' the refresh.
        CHK_ModelAsElastic.Checked = ST.ModelAsElastic
        BTN_FreeColor.BackColor = ST.MyColor
        ' Only exactly 0 or exactly 90 selects a fixed option. Their CheckedChanged handlers write
        ' that angle into the selected strut and lock TXT_AngleB; any other angle selects the
        ' custom option.
        If ST.Rotation = 0 Then
            RB_IsVertical.Checked = True
        ElseIf ST.Rotation = 90 Then
            RB_IsFlat.Checked = True
        Else
            RB_RotateCustom.Checked = True
        End If
        TXT_AngleB.Text = CStr(ST.Rotation)
    End Sub

    Private Sub LST_Struts_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LST_Struts.SelectedIndexChanged
        Dim I As Integer = LST_Struts.SelectedIndex
        ' Clearing the selection leaves the boxes showing the last strut displayed.
        If I < 0 Then Exit Sub
        UpdateStrutForm(MyST1(I))
    End Sub

    ''' <summary>
    ''' Value of the strut field shown by a numeric box.
    ''' </summary>
    Private Function StrutFieldValue(ByRef ST As MOD_Struts.Strut, ByVal BoxName As String) As Double
        ' The box is matched by its control name. Names not listed, such as TXT_Bf, return 0.
        Select Case BoxName
            Case "TXT_Afix" : Return ST.A
            Case "TXT_D" : Return ST.D
            Case "TXT_Tw" : Return ST.tw
            Case "TXT_tf" : Return ST.tf
            Case "TXT_k" : Return ST.k
            Case "TXT_E" : Return ST.E
            Case "TXT_Fy" : Return ST.Fy
            Case "TXT_Fall" : Return ST.Fall
            Case "TXT_Fmax" : Return ST.Fmax
            Case "TXT_Ixx" : Return ST.Ixx
            Case "TXT_Iyy" : Return ST.Iyy
            Case "TXT_Sxx" : Return ST.Sxx
            Case "TXT_Syy" : Return ST.Syy
            Case "TXT_Zxx" : Return ST.Zxx
            Case "TXT_Zyy" : Return ST.Zyy
            Case "TXT_J" : Return ST.J
        End Select
        Return 0
    End Function

    Private Sub TXT_StrutProperty_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Afix.Validating, TXT_D.Validating, TXT_Tw.Validating, TXT_tf.Validating, TXT_k.Validating, TXT_E.Validating, TXT_Fy.Validating, TXT_Fall.Validating, TXT_Fmax.Validating, TXT_Ixx.Validating, TXT_Iyy.Validating, TXT_Sxx.Validating, TXT_Syy.Validating, TXT_Zxx.Validating, TXT_Zyy.Validating
        ' Any exception thrown by ValidatePositiveNumber or by the CDbl below cancels the focus
        ' change and shows its message beside the box.
        Try
            ValidatePositiveNumber(sender)
            If IsCalculated = True Then
                Dim Index As Integer = LST_Struts.SelectedIndex
                ' The bound check uses Struts, whose length can differ from MyST1's. An index
                ' beyond it is accepted without a prompt.
                If Index >= 0 And Index <= Struts.GetUpperBound(0) Then
                    ' The typed value is compared with the entry in Struts, not in MyST1. Retyping
                    ' the same number, for example 10 over an A of 10, asks nothing.
                    If StrutFieldValue(Struts(Index), sender.Name) <> CDbl(sender.text) Then
                        ' Declining cancels the focus change, so the box keeps focus and the
                        ' results are kept.
                        If MSG_ResetCalculation(IsCalculated) = False Then
                            e.Cancel = True
                        Else
                            IsCalculated = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_StrutProperty_Validated(sender As Object, e As System.EventArgs) Handles TXT_Afix.Validated, TXT_D.Validated, TXT_Tw.Validated, TXT_tf.Validated, TXT_k.Validated, TXT_E.Validated, TXT_Fy.Validated, TXT_Fall.Validated, TXT_Fmax.Validated, TXT_Ixx.Validated, TXT_Iyy.Validated, TXT_Sxx.Validated, TXT_Syy.Validated, TXT_Zxx.Validated, TXT_Zyy.Validated, TXT_J.Validated
        ' This clears any message left by the matching Validating handler.
        ErrorProvider1.SetError(sender, "")
        Dim I As Integer = LST_Struts.SelectedIndex
        If I < 0 Then Exit Sub
        Dim V As Double
        Try
            ' Text that does not parse leaves the strut unchanged. Validating normally stops that
            ' case before this runs.
            V = CDbl(sender.Text)
        Catch ex As Exception
            Exit Sub
        End Try
        Select Case sender.Name
            ' Changing A alone leaves Fmax and Fall as they were; only the TXT_Fy case recomputes
            ' them.
            Case "TXT_Afix" : MyST1(I).A = V
            Case "TXT_D" : MyST1(I).D = V
            Case "TXT_Tw"
                MyST1(I).tw = V
                ' For pipes, tP and tw must stay equal, as PipeSectionEnter sets both from the
                ' same thickness.
                If MyST1(I).IsPipe Then MyST1(I).tP = V
            Case "TXT_tf" : MyST1(I).tf = V
            Case "TXT_k" : MyST1(I).k = V
            Case "TXT_E" : MyST1(I).E = V
            Case "TXT_Fy"
                MyST1(I).Fy = V
                ' Capacities follow the yield stress as in CBX_SteelMat_SelectedIndexChanged.
                MyST1(I).Fmax = Math.Round(0.9 * MyST1(I).A * MyST1(I).Fy, 1)
                MyST1(I).Fall = Math.Round(0.6 * MyST1(I).A * MyST1(I).Fy, 1)
                ' Example: A = 20 and Fy = 300 give Fmax 5400 and Fall 3600, which become 540 and
                ' 360 in metric.
                If DesignSections(nDesignSection).MyInfo.UnitSystem >= 2 Then 'Metric
                    MyST1(I).Fmax = Math.Round(MyST1(I).Fmax * 0.1, 2)
                    MyST1(I).Fall = Math.Round(MyST1(I).Fall * 0.1, 2)
                End If
                ' These assignments come from code, so the Fmax and Fall boxes do not validate
                ' again. A value typed into them later overrides the computed one until Fy
                ' changes.
                TXT_Fmax.Text = CStr(MyST1(I).Fmax)
                TXT_Fall.Text = CStr(MyST1(I).Fall)
            Case "TXT_Fall" : MyST1(I).Fall = V
            Case "TXT_Fmax" : MyST1(I).Fmax = V
            Case "TXT_Ixx" : MyST1(I).Ixx = V
            Case "TXT_Iyy" : MyST1(I).Iyy = V
            Case "TXT_Sxx" : MyST1(I).Sxx = V
            Case "TXT_Syy" : MyST1(I).Syy = V
            Case "TXT_Zxx" : MyST1(I).Zxx = V
            Case "TXT_Zyy" : MyST1(I).Zyy = V
            Case "TXT_J" : MyST1(I).J = V
        End Select
    End Sub

    ''' <summary>
    ''' Strut names must be given and unique in the list.
    ''' </summary>
    Private Sub TXT_Name_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Name.Validating
        Try
            ' Names are trimmed before the check, and the comparison ignores case, so "Strut1" and
            ' "STRUT1" clash.
            Dim S As String = Trim(TXT_Name.Text)
            If S = "" Then Throw New Exception("Enter a name")
            Dim I As Integer = LST_Struts.SelectedIndex
            For j As Integer = 0 To LST_Struts.Items.Count - 1
                If j <> I And StrComp(CStr(LST_Struts.Items(j)), S, CompareMethod.Text) = 0 Then
                    Throw New Exception("Name already used by another strut")
                End If
            Next
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Name_Validated(sender As Object, e As System.EventArgs) Handles TXT_Name.Validated
        ErrorProvider1.SetError(sender, "")
        Dim I As Integer = LST_Struts.SelectedIndex
        If I < 0 Then Exit Sub
        MyST1(I).Name = Trim(TXT_Name.Text)
        ' The list row is rewritten so it shows the same trimmed name stored in the strut.
        LST_Struts.Items(I) = MyST1(I).Name
    End Sub

    ''' <summary>
    ''' Shows the beam list, the pipe list or neither; flange inputs only for beams.
    ''' </summary>
    Private Sub RB_SectionType_CheckedChanged(sender As Object, e As System.EventArgs) Handles RB_IsBeam.CheckedChanged, RB_IsPipe.CheckedChanged, RB_IsCustom.CheckedChanged
        ' This is bound to all three buttons, so a change of type runs it for both the button
        ' losing the check and the one gaining it. Both runs give the same result.
        CBX_SteelSection.Enabled = RB_IsBeam.Checked
        CBX_Pipe.Enabled = RB_IsPipe.Checked
        ' Pipes are described by D and thickness only, so the flange width, flange thickness and k
        ' boxes are locked for them.
        TXT_Bf.Enabled = RB_IsBeam.Checked Or RB_IsCustom.Checked
        TXT_tf.Enabled = RB_IsBeam.Checked Or RB_IsCustom.Checked
        TXT_k.Enabled = RB_IsBeam.Checked Or RB_IsCustom.Checked
        ' BTN_ApplySection_Click only handles the pipe and beam lists, so Apply is off for custom
        ' sections.
        BTN_ApplySection.Enabled = Not RB_IsCustom.Checked
    End Sub

    ''' <summary>
    ''' Only Beam and Pipe clicks are bound here, and Click follows user action only. Programmatic
    ''' checks from UpdateStrutForm therefore never rewrite the flags.
    ''' </summary>
    Private Sub RB_SectionType_Click(sender As Object, e As System.EventArgs) Handles RB_IsBeam.Click, RB_IsPipe.Click
        Dim I As Integer = LST_Struts.SelectedIndex
        If I < 0 Then Exit Sub
        MyST1(I).IsBeam = RB_IsBeam.Checked
        MyST1(I).IsPipe = RB_IsPipe.Checked
        ' IsCustom is set only when neither catalogue type is checked, which keeps exactly one of
        ' the three flags True.
        MyST1(I).IsCustom = Not (RB_IsBeam.Checked Or RB_IsPipe.Checked)
    End Sub

    Private Sub BTN_FreeColor_Click(sender As Object, e As System.EventArgs) Handles BTN_FreeColor.Click
        Dim I As Integer = LST_Struts.SelectedIndex
        If I < 0 Then Exit Sub
        ' The dialog opens on the strut's current colour. Cancel leaves both the strut and the
        ' button unchanged.
        Dim CD As New ColorDialog
        CD.Color = MyST1(I).MyColor
        If CD.ShowDialog = DialogResult.OK Then
            MyST1(I).MyColor = CD.Color
            BTN_FreeColor.BackColor = CD.Color
        End If
    End Sub

End Class
