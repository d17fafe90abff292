Partial Public Class FRM_Slabs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One Validating handler serves all these boxes. ValidatePositiveNumber throws for an empty,
    ''' non-numeric or negative entry, and bar counts must also be whole numbers. The thrown message
    ''' becomes the error text.
    ''' </summary>
    Private Sub TXT_SlabValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Bf.Validating, TXT_tf.Validating, TXT_Ixx.Validating, TXT_E.Validating, TXT_Fall.Validating, TXT_Fmax.Validating, TXT_Mmax.Validating, TXT_Cbot.Validating, TXT_Ctop.Validating, TXT_NRbot.Validating, TXT_NRtop.Validating, TXT_RV_As.Validating, TXT_RV_sH.Validating, TXT_RV_sV.Validating, TXT_Wload.Validating, TXT_RED_DS.Validating, TXT_RED_DSslab.Validating, TXT_RED_Dmax.Validating, TXT_RED_Smax.Validating, TXT_RED_Smin.Validating
        Try
            ValidatePositiveNumber(sender)
            ' A count is whole only if rounding leaves it unchanged. For example, 4 passes, while
            ' 3.5 rounds to 4, differs and is rejected.
            If (sender Is TXT_NRbot Or sender Is TXT_NRtop) AndAlso CDbl(sender.Text) <> Math.Round(CDbl(sender.Text)) Then
                Throw New Exception("Enter a whole number of bars")
            End If
        Catch ex As Exception
            ' Cancelling keeps focus in the box, and Validated does not run, so the invalid text
            ' never reaches the slab.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a box into the selected working slab (fields as GetSlabFromForm reads them) and
    ''' recalculates the capacities, except for the capacities themselves.
    ''' </summary>
    Private Sub TXT_SlabValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Bf.Validated, TXT_tf.Validated, TXT_Ixx.Validated, TXT_E.Validated, TXT_Fall.Validated, TXT_Fmax.Validated, TXT_Mmax.Validated, TXT_Cbot.Validated, TXT_Ctop.Validated, TXT_NRbot.Validated, TXT_NRtop.Validated, TXT_RV_As.Validated, TXT_RV_sH.Validated, TXT_RV_sV.Validated, TXT_Wload.Validated
        ' Clears any message left by a failed Validating on the same box.
        ErrorProvider1.SetError(sender, "")
        Dim k As Integer = LST_Slabs.SelectedIndex
        ' With no slab selected there is nowhere to store the value.
        If k < 0 Then Exit Sub
        Dim value As Double
        Try
            ' A value that does not convert is dropped silently and the slab keeps its old value.
            value = CDbl(sender.Text)
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            ' Dispatch is by control name, so these strings must match the box names exactly.
            Select Case sender.Name
                Case "TXT_Bf"
                    MySL1(k).Bf = value
                    ' Flange width is geometry, so the slab properties are recalculated before the
                    ' area, inertia and load boxes are refreshed from the slab below.
                    RecalculateSlabProperties(k)
                Case "TXT_tf"
                    MySL1(k).Tf = value
                    ' The web depth is kept equal to D minus Tf before the properties are
                    ' recalculated.
                    MySL1(k).Tw = MySL1(k).D - MySL1(k).Tf
                    RecalculateSlabProperties(k)
                Case "TXT_Ixx" : MySL1(k).Ixx = value
                Case "TXT_E" : MySL1(k).E = value
                ' The capacity boxes and the load box exit before Calc_SlabCapacities. Otherwise
                ' the recalculation would overwrite the value just typed into the capacity boxes.
                Case "TXT_Fall" : MySL1(k).Fall = value : Exit Sub
                Case "TXT_Fmax" : MySL1(k).Fmax = value : Exit Sub
                Case "TXT_Mmax" : MySL1(k).Mmax = value : Exit Sub
                ' Only the first layer, index 0, of each face is edited from this form.
                Case "TXT_Cbot" : MySL1(k).Cbot(0) = value
                Case "TXT_Ctop" : MySL1(k).Ctop(0) = value
                Case "TXT_NRbot"
                    MySL1(k).NRbot(0) = value
                    ' The face area is the bar area times the count, rounded to GeneralInfo.RoundA
                    ' decimals. For example, Ast 1.13 with 4 bars gives 4.52.
                    MySL1(k).AsBot(0) = Math.Round(MySL1(k).RBot(0).Ast * value, GeneralInfo.RoundA)
                    TXT_AsBot.Text = MySL1(k).AsBot(0)
                Case "TXT_NRtop"
                    MySL1(k).NRtop(0) = value
                    MySL1(k).AsTop(0) = Math.Round(MySL1(k).RTop(0).Ast * value, GeneralInfo.RoundA)
                    TXT_AsTop.Text = MySL1(k).AsTop(0)
                Case "TXT_RV_As" : MySL1(k).Rv.Ast = value
                Case "TXT_RV_sH" : MySL1(k).Sh = value
                Case "TXT_RV_sV" : MySL1(k).Sv = value
                Case "TXT_Wload" : MySL1(k).W = value : Exit Sub
            End Select
        Catch ex As Exception
            ' If storing fails, nothing further is refreshed or recalculated.
            Exit Sub
        End Try
        ' Only the two geometry boxes change area, inertia and load, so only they refresh those
        ' boxes.
        If sender Is TXT_Bf Or sender Is TXT_tf Then
            TXT_Afix.Text = MySL1(k).A
            TXT_Ixx.Text = MySL1(k).Ixx
            TXT_Wload.Text = MySL1(k).W
        End If
        Try
            ' Errors from the capacity calculation are ignored, and the capacity boxes keep what
            ' they showed before.
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Redesign limits of the section (shown by Update_RedesignItems).
    ''' </summary>
    Private Sub TXT_RED_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_RED_DS.Validated, TXT_RED_DSslab.Validated, TXT_RED_Dmax.Validated, TXT_RED_Smax.Validated, TXT_RED_Smin.Validated
        ' These limits belong to the current design section's first redesign entry, not to the
        ' selected slab, so no selection is needed.
        ErrorProvider1.SetError(sender, "")
        Try
            ' Text that does not convert throws here and is ignored, so nothing is stored.
            Dim value As Double = CDbl(sender.Text)
            Select Case sender.Name
                Case "TXT_RED_DS" : DesignSections(nSectionCur).DEEP_RED(0).SLB_DS = value
                Case "TXT_RED_DSslab" : DesignSections(nSectionCur).DEEP_RED(0).SLB_DSslab = value
                Case "TXT_RED_Dmax" : DesignSections(nSectionCur).DEEP_RED(0).SLB_Dmax = value
                Case "TXT_RED_Smax" : DesignSections(nSectionCur).DEEP_RED(0).SLB_Smax = value
                Case "TXT_RED_Smin" : DesignSections(nSectionCur).DEEP_RED(0).SLB_Smin = value
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CHK_RED_IncreaseSlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_RED_IncreaseSlab.Click
        ' Checked already holds the state after this click, and that state is stored directly.
        DesignSections(nSectionCur).DEEP_RED(0).SLB_Increase = CHK_RED_IncreaseSlab.Checked
    End Sub

    '--------------------------------------------------------------- strengths
    Private Sub CBX_Strength_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CBX_Fc.Validating, CBX_fy.Validating
        ' The strength boxes get the positive-number check only, with no whole-number rule.
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Also handling SelectedIndexChanged means a pick from the list applies at once, without
    ''' leaving the box.
    ''' </summary>
    Private Sub CBX_Fc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Fc.Validated, CBX_Fc.SelectedIndexChanged
        ErrorProvider1.SetError(sender, "")
        Dim k As Integer = LST_Slabs.SelectedIndex
        If k < 0 Then Exit Sub
        Try
            Dim fc As Double = CDbl(CBX_Fc.Text)
            ' An unchanged strength exits early. This skips the recalculation and keeps any
            ' modulus typed into TXT_E when the same strength validates again.
            If fc = MySL1(k).Fc Then Exit Sub
            MySL1(k).Fc = fc
            ' A picked strength also gives the modulus, as for the strut concrete fill.
            If CBX_Fc.SelectedIndex >= 0 Then
                ' Unit system 1 passes fc straight to ConcreteE. Other systems scale fc by 0.145
                ' before the call and divide the result by 0.145 after. For example, fc 25 is
                ' passed as 3.625. The result is rounded to a whole number.
                If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
                    MySL1(k).E = Math.Round(ConcreteE(fc), 0)
                Else
                    MySL1(k).E = Math.Round(ConcreteE(fc * 0.145) / 0.145, 0)
                End If
                TXT_E.Text = MySL1(k).E
            End If
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CBX_fy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_fy.Validated, CBX_fy.SelectedIndexChanged
        ErrorProvider1.SetError(sender, "")
        Dim k As Integer = LST_Slabs.SelectedIndex
        If k < 0 Then Exit Sub
        Try
            Dim fy As Double = CDbl(CBX_fy.Text)
            ' As for Fc, an unchanged value skips the recalculation.
            If fy = MySL1(k).Fy Then Exit Sub
            MySL1(k).Fy = fy
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception
        End Try
    End Sub

    '--------------------------------------------------------------- rebars
    Private Sub CBX_Rebar_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CBX_Rbot.Validating, CBX_Rtop.Validating
        Try
            ' A blank entry is allowed. Otherwise the bar must be one RebarFrom finds in Rebars,
            ' shown by a returned bar with a non-Nothing Name.
            If Trim(sender.Text) <> "" AndAlso RebarFrom(Rebars, CStr(sender.Text)).Name Is Nothing Then Throw New Exception("Enter a bar of the list")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub CBX_Rbot_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Rbot.SelectedIndexChanged, CBX_Rbot.Validated
        ErrorProvider1.SetError(sender, "")
        Dim k As Integer = LST_Slabs.SelectedIndex
        Dim kstr As String = CBX_Rbot.Text
        ' A blank bar name changes nothing, so the slab keeps its current bar.
        If k < 0 Or kstr = "" Then Exit Sub
        Try
            ' Both SelectedIndexChanged and Validated reach here, so the name comparison stops a
            ' second, identical recalculation.
            If kstr <> MySL1(k).RBot(0).Name Then
                MySL1(k).RBot(0) = RebarFrom(Rebars, kstr)
                ' The count comes from the count box, so the face area is the new bar's area times
                ' the count currently shown.
                MySL1(k).NRbot(0) = TXT_NRbot.Text
                MySL1(k).AsBot(0) = Math.Round(MySL1(k).RBot(0).Ast * MySL1(k).NRbot(0), GeneralInfo.RoundA)
                TXT_AsBot.Text = MySL1(k).AsBot(0)
                Calc_SlabCapacities(MySL1(k), k)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CBX_Rtop_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Rtop.SelectedIndexChanged, CBX_Rtop.Validated
        ErrorProvider1.SetError(sender, "")
        Dim k As Integer = LST_Slabs.SelectedIndex
        Dim kstr As String = CBX_Rtop.Text
        If k < 0 Or kstr = "" Then Exit Sub
        Try
            If kstr <> MySL1(k).RTop(0).Name Then
                MySL1(k).RTop(0) = RebarFrom(Rebars, kstr)
                ' Same steps as for the bottom bar, applied to the top face.
                MySL1(k).NRtop(0) = TXT_NRtop.Text
                MySL1(k).AsTop(0) = Math.Round(MySL1(k).RTop(0).Ast * MySL1(k).NRtop(0), GeneralInfo.RoundA)
                TXT_AsTop.Text = MySL1(k).AsTop(0)
                Calc_SlabCapacities(MySL1(k), k)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CBX_Rv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_Rv.SelectedIndexChanged
        Dim k As Integer = LST_Slabs.SelectedIndex
        ' The bar is replaced only when a list item is picked. Typed text does nothing here.
        If k < 0 Or CBX_Rv.SelectedIndex < 0 Then Exit Sub
        MySL1(k).Rv = RebarFrom(Rebars, CBX_Rv.SelectedItem)
        ' Setting the text does not raise Validated, so the capacities are not recalculated from
        ' this change.
        TXT_RV_As.Text = MySL1(k).Rv.Ast
    End Sub

    '--------------------------------------------------------------- buttons
    Private Sub BTN_Recalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Recalculate.Click
        Dim k As Integer = LST_Slabs.SelectedIndex
        If k < 0 Then Exit Sub
        ' This call is outside the Try, so an error from it stops the handler before the
        ' capacities and form are updated.
        RecalculateSlabProperties(k)
        Try
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception
        End Try
        ' The whole form is reloaded so every box matches the recalculated slab.
        UpdateSlabForm(MySL1(k))
    End Sub

    Private Sub BTN_FreeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_FreeColor.Click
        Dim k As Integer = LST_Slabs.SelectedIndex
        If k < 0 Then Exit Sub
        ' The dialog opens on the slab's colour. Cancelling leaves both the slab and the button
        ' unchanged.
        Dim CD As New ColorDialog
        CD.Color = MySL1(k).MyColor
        If CD.ShowDialog = DialogResult.OK Then
            MySL1(k).MyColor = CD.Color
            ' The button colour mirrors the slab, and GetSlabFromForm reads the colour back from
            ' this button.
            BTN_FreeColor.BackColor = CD.Color
        End If
    End Sub

End Class
