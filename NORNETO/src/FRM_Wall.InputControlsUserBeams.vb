Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

#Region "Members called by the form"

    ''' <summary>
    ''' Enables the longitudinal reinforcement inputs of the concrete section (RebarsB) and the
    ''' multiple-reinforcement table (MultipleB). Plain concrete calls it with (False, False).
    ''' </summary>
    Private Sub EnableRebars(ByVal RebarsB As Boolean, ByVal MultipleB As Boolean)
        ' The two flags act independently: CHK_Plain_CheckedChanged passes (True, False) for
        ' reinforced concrete, which opens the single-layer bar, count, area, cover, yield and
        ' material inputs while the multiple-reinforcement grid stays locked.
        CBX_Rbot.Enabled = RebarsB
        CBX_Rtop.Enabled = RebarsB
        TXT_NRbot.Enabled = RebarsB
        TXT_NRtop.Enabled = RebarsB
        TXT_AsBot.Enabled = RebarsB
        TXT_AsTop.Enabled = RebarsB
        TXT_Cbot.Enabled = RebarsB
        TXT_Ctop.Enabled = RebarsB
        CBX_fyRebar.Enabled = RebarsB
        CBX_RebarMat.Enabled = RebarsB
        DGV_MultipleReinforcement.Enabled = MultipleB
    End Sub

    ''' <summary>
    ''' Fills the user-beam grid of a custom wall from W1.UserBeams, in the layout GetWall reads
    ''' back: top, "index: material", I, bottom release, top release, thickness.
    ''' </summary>
    Private Sub Create_TableCols(ByRef W1 As Wall)
        ' The index of each release name is its ERC code, and GetUserBeamsFromGrid maps the text
        ' back with Array.IndexOf over the same list, so both arrays must keep these four strings
        ' in this order.
        Dim i, k As Integer
        Dim Releases() As String = {"None", "Shear", "Moment", "All"}
        ' The rows are cleared before the Nothing check, so a wall without user beams shows an
        ' empty grid rather than the rows of the wall shown before it.
        DGR1.Rows.Clear()
        If W1.UserBeams Is Nothing Then Exit Sub
        For i = 0 To W1.UserBeams.GetUpperBound(0)
            DGR1.Rows.Add()
            DGR1.Item(0, i).Value = W1.UserBeams(i).Ztop
            ' The stored material index is clamped into 0..UserMat upper bound. For example, index
            ' 7 with an upper bound of 4 shows material 4, and -1 shows material 0. The combo list
            ' is checked separately below because it may hold fewer items than UserMat, and in
            ' that case the cell is left blank.
            k = Math.Max(Math.Min(W1.UserBeams(i).UserMatIndex, UserMat.GetUpperBound(0)), 0)
            If k < User_Mat.Items.Count Then DGR1.Item(1, i).Value = User_Mat.Items(k)
            DGR1.Item(2, i).Value = W1.UserBeams(i).I
            ' Release codes are clamped into 0..3 before indexing, so a stored code of 5 shows
            ' "All" and -2 shows "None" instead of raising an index error.
            DGR1.Item(3, i).Value = Releases(Math.Max(Math.Min(W1.UserBeams(i).ERC1, 3), 0))
            DGR1.Item(4, i).Value = Releases(Math.Max(Math.Min(W1.UserBeams(i).ERC2, 3), 0))
            DGR1.Item(5, i).Value = W1.UserBeams(i).t
        Next
    End Sub

    ''' <summary>
    ''' A reinforced soldier pile is a drilled concrete pile: offers to size the concrete section
    ''' from the pile diameter W, as the wall-thickness box does.
    ''' </summary>
    Private Sub Ask_ForChangeOfReinforcedConcreteProperties()
        Dim Msg As String, Title As String
        ' A LangNumber of 1 selects the Italian prompt and title; any other value falls back to
        ' English.
        If LangNumber = 1 Then
            Msg = "Si desidera aggiornare le proprietà della sezione in calcestruzzo armato dal diametro del palo?"
            Title = "ParatiePlus: Avviso"
        Else
            Msg = "Would you like to update the reinforced concrete section properties from the pile diameter?"
            Title = "DEEP: Warning"
        End If
        ' Only Yes re-runs the thickness handler with TXT_Dwall as sender, so the section is
        ' rebuilt from that box's current text exactly as when the user leaves it; No leaves the
        ' stored section untouched.
        If MsgBox(Msg, MsgBoxStyle.YesNo, Title) = MsgBoxResult.Yes Then
            TXT_Dwall_Validated(TXT_Dwall, EventArgs.Empty)
        End If
    End Sub

#End Region

#Region "Numeric boxes"

    Private Sub TXT_WallValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Afix.Validating, TXT_Bf.Validating, TXT_Bw.Validating, TXT_D.Validating, TXT_tf.Validating, TXT_Ixx.Validating, TXT_AsBot.Validating, TXT_AsTop.Validating, TXT_Cbot.Validating, TXT_Ctop.Validating, TXT_NRbot.Validating, TXT_NRtop.Validating, TXT_RV_As.Validating, TXT_RV_sV.Validating, TXT_RV_sH.Validating, TXT_Econc.Validating, TXT_Esteel.Validating, TXT_FcTP.Validating, TXT_ConcIeffect.Validating, TXT_ThreadReduce.Validating, TXT_Dsp.Validating, TXT_TwSP.Validating, TXT_tfSP.Validating, TXT_kSP.Validating, TXT_IxxSP.Validating, TXT_IyySP.Validating, TXT_SxxSP.Validating, TXT_SyySP.Validating, TXT_hSheet.Validating, TXT_bSheet.Validating, TXT_TwSheet.Validating, TXT_TfSheet.Validating, TXT_IxxSheet.Validating, TXT_SxxSheet.Validating, TXT_Asheet.Validating, TXT_AlphaSheet.Validating, TXT_Swall.Validating, TXT_Sact.Validating, TXT_Spas.Validating, TXT_Lb.Validating, TXT_LxUnbrace1.Validating, TXT_LxUnbrace2.Validating
        Try
            ' Any exception from ValidatePositiveNumber or from the extra checks below cancels the
            ' focus change and shows its message beside the box, so TXT_WallValue_Validated only
            ' ever runs for accepted text.
            ValidatePositiveNumber(sender.Text)
            ' Bar counts must be whole numbers: 2.4 is rejected because it differs from its
            ' rounded value 2, while 3 passes.
            If (sender Is TXT_NRbot Or sender Is TXT_NRtop) AndAlso CDbl(sender.Text) <> Math.Round(CDbl(sender.Text)) Then
                Throw New Exception("Enter a whole number of bars")
            End If
            ' Thread reduction is a percentage, so 120 is rejected even though it is positive.
            If sender Is TXT_ThreadReduce AndAlso CDbl(sender.Text) > 100 Then
                Throw New Exception("Value must be <= 100 %")
            End If
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a box into the wall being edited, in the field GetWall reads it into (or, for the
    ''' boxes GetWall does not read, the field UpdateMyWallForm shows).
    ''' </summary>
    Private Sub TXT_WallValue_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Afix.Validated, TXT_Bf.Validated, TXT_Bw.Validated, TXT_D.Validated, TXT_tf.Validated, TXT_Ixx.Validated, TXT_AsBot.Validated, TXT_AsTop.Validated, TXT_Cbot.Validated, TXT_Ctop.Validated, TXT_NRbot.Validated, TXT_NRtop.Validated, TXT_RV_As.Validated, TXT_RV_sV.Validated, TXT_RV_sH.Validated, TXT_Econc.Validated, TXT_Esteel.Validated, TXT_FcTP.Validated, TXT_ConcIeffect.Validated, TXT_ThreadReduce.Validated, TXT_Dsp.Validated, TXT_TwSP.Validated, TXT_tfSP.Validated, TXT_kSP.Validated, TXT_IxxSP.Validated, TXT_IyySP.Validated, TXT_SxxSP.Validated, TXT_SyySP.Validated, TXT_hSheet.Validated, TXT_bSheet.Validated, TXT_TwSheet.Validated, TXT_TfSheet.Validated, TXT_IxxSheet.Validated, TXT_SxxSheet.Validated, TXT_Asheet.Validated, TXT_AlphaSheet.Validated, TXT_Swall.Validated, TXT_Sact.Validated, TXT_Spas.Validated, TXT_Swater.Validated, TXT_Lb.Validated, TXT_LxUnbrace1.Validated, TXT_LxUnbrace2.Validated
        ' The error clears first, so a message left by an earlier rejected entry disappears once
        ' the text passes.
        ErrorProvider1.SetError(sender, "")
        Dim V As Double
        Try
            ' Text that does not convert leaves the wall unchanged and also skips the pipe
            ' recalculation, auto-dimensioning and repaint below.
            V = CDbl(sender.Text)
        Catch ex As Exception
            Exit Sub
        End Try
        ' These flags are set inside the Select and acted on after it, so recalculation runs once,
        ' after the new value is stored. Each flag is true only when the value actually changed,
        ' so re-validating the same text does not trigger a recalculation.
        Dim PipeRecalc As Boolean = False
        Dim AutoDim As Boolean = False
        Try
            ' Every case writes into the wall currently being edited, MyW1(nLST). An exception
            ' inside is swallowed, so a partly applied case keeps whatever it had already stored.
            With MyW1(nLST)
                Select Case sender.Name
                    Case "TXT_Afix" : .Diaphragm(0).A = V
                    Case "TXT_Bf" : .Diaphragm(0).Bf = V
                    Case "TXT_Bw" : .Diaphragm(0).Bw = V
                    Case "TXT_D"
                        .Diaphragm(0).D = V
                        ' The web depth is D minus the flange thickness, floored at zero. For
                        ' example, D 0.8 and Tf 0.3 give Tw 0.5, while Tf 1.0 gives 0.
                        .Diaphragm(0).Tw = Math.Max(.Diaphragm(0).D - .Diaphragm(0).Tf, 0)
                        ' A rectangle takes its area and inertia from Bf·D, as TXT_Dwall_Validated.
                        If .Diaphragm(0).IsRect Then
                            .Diaphragm(0).A = .Diaphragm(0).Bf * .Diaphragm(0).D
                            ' For example, Bf 1.0 and D 0.6 give A 0.6 and Ixx 1.0·0.216/12 =
                            ' 0.018.
                            .Diaphragm(0).Ixx = .Diaphragm(0).Bf * .Diaphragm(0).D ^ 3 / 12.0
                            ' Both boxes are overwritten so the displayed area and inertia match
                            ' the stored ones; any values typed there earlier are replaced.
                            TXT_Afix.Text = .Diaphragm(0).A
                            TXT_Ixx.Text = .Diaphragm(0).Ixx
                        End If
                    Case "TXT_tf"
                        .Diaphragm(0).Tf = V
                        ' This uses the same rule as TXT_D, so Tw stays consistent whichever of D
                        ' or Tf was changed last.
                        .Diaphragm(0).Tw = Math.Max(.Diaphragm(0).D - .Diaphragm(0).Tf, 0)
                    Case "TXT_Ixx" : .Diaphragm(0).Ixx = V
                    Case "TXT_AsBot" : .Diaphragm(0).AsBot(0) = V
                    Case "TXT_AsTop" : .Diaphragm(0).AsTop(0) = V
                    Case "TXT_Cbot" : .Diaphragm(0).Cbot(0) = V
                    Case "TXT_Ctop" : .Diaphragm(0).Ctop(0) = V
                    Case "TXT_NRbot"
                        .Diaphragm(0).NRbot(0) = V
                        ' A new bar count recomputes the steel area as single-bar area × count,
                        ' rounded to GeneralInfo.RoundA decimals. For example, 3.14 × 4 gives
                        ' 12.56. The area box is then overwritten, replacing any hand-typed area.
                        .Diaphragm(0).AsBot(0) = Math.Round(.Diaphragm(0).RBot(0).Ast * V, GeneralInfo.RoundA)
                        TXT_AsBot.Text = .Diaphragm(0).AsBot(0)
                    Case "TXT_NRtop"
                        .Diaphragm(0).NRtop(0) = V
                        .Diaphragm(0).AsTop(0) = Math.Round(.Diaphragm(0).RTop(0).Ast * V, GeneralInfo.RoundA)
                        TXT_AsTop.Text = .Diaphragm(0).AsTop(0)
                    Case "TXT_RV_As" : .Diaphragm(0).Rv.Ast = V
                    Case "TXT_RV_sV" : .Diaphragm(0).Sv = V
                    Case "TXT_RV_sH" : .Diaphragm(0).Sh = V
                    Case "TXT_Econc"
                        ' The concrete modulus is kept both on the wall and on the concrete
                        ' section, and the steel modulus below likewise on the beam section, so
                        ' the two copies stay equal.
                        .Econc = V
                        .Diaphragm(0).E = V
                    Case "TXT_Esteel"
                        .Esteel = V
                        .Beam.E = V
                    Case "TXT_FcTP" : .FcTP = V
                    Case "TXT_ConcIeffect"
                        ' The comparison is made before the assignment; otherwise the flag would
                        ' always be False.
                        PipeRecalc = (.ConcreteEffectI <> V)
                        .ConcreteEffectI = V
                    Case "TXT_ThreadReduce"
                        ' A thread-reduction change triggers a recalculation only while the thread
                        ' reduction option is checked; the value is stored either way.
                        PipeRecalc = (.ThreadReduce <> V) And CHK_ThreadPipeRed.Checked
                        .ThreadReduce = V
                    Case "TXT_Dsp"
                        PipeRecalc = (.Beam.D <> V)
                        .Beam.D = V
                    Case "TXT_TwSP"
                        ' Only a pipe stores the box as the pipe wall thickness tP; the web
                        ' thickness tw always takes it.
                        If CHK_IsPipe.Checked Then
                            PipeRecalc = (.Beam.tP <> V)
                            .Beam.tP = V
                        End If
                        .Beam.tw = V
                    Case "TXT_tfSP" : .Beam.tf = V
                    Case "TXT_kSP" : .Beam.k = V
                    Case "TXT_IxxSP" : .Beam.Ixx = V
                    Case "TXT_IyySP" : .Beam.Iyy = V
                    Case "TXT_SxxSP" : .Beam.Sxx = V
                    Case "TXT_SyySP" : .Beam.Syy = V
                    Case "TXT_hSheet" : .Sheet.h = V
                    Case "TXT_bSheet" : .Sheet.b = V
                    Case "TXT_TwSheet" : .Sheet.Tw = V
                    Case "TXT_TfSheet" : .Sheet.Tf = V
                    Case "TXT_IxxSheet" : .Sheet.Ixx = V
                    Case "TXT_SxxSheet" : .Sheet.Sxx = V
                    Case "TXT_Asheet" : .Sheet.A = V
                    Case "TXT_AlphaSheet" : .Sheet.Alpha = V
                    Case "TXT_Swall"
                        ' Changes to any of the three spacings ask for auto-dimensioning, which
                        ' runs after the Select. The water spacing is not one of them.
                        AutoDim = (.S <> V)
                        .S = V
                    Case "TXT_Sact"
                        AutoDim = (.Sact <> V)
                        .Sact = V
                    Case "TXT_Spas"
                        AutoDim = (.Spass <> V)
                        .Spass = V
                    Case "TXT_Swater" : .Swater = V
                    Case "TXT_Lb" : .Lb = V
                    Case "TXT_LxUnbrace1"
                        .LxUnbraced_Subgrade = V
                        ' Setting Text does not raise the other box's Validated event, which fires
                        ' only when focus leaves a control, so the two boxes copy each other
                        ' without looping.
                        TXT_LxUnbrace2.Text = sender.Text
                    Case "TXT_LxUnbrace2"
                        ' The sheet-pile box shows the same unbraced length as the soldier-pile box
                        ' (UpdateMyWallForm); GetWall reads the latter, so both are kept in step.
                        .LxUnbraced_Subgrade = V
                        TXT_LxUnbrace1.Text = sender.Text
                End Select
            End With
        Catch ex As Exception
        End Try

        ' Pipe sections are recalculated from diameter, thickness, fill and effective inertia.
        If PipeRecalc And CHK_IsPipe.Checked And Not InitVals Then
            Try
                ' The section is rebuilt from the texts currently in the diameter, thickness and
                ' effective-inertia boxes plus the fill check box, not from V alone. If any of
                ' those boxes fails to convert, the recalculation is skipped without a message.
                UpdateMyPipeProp(CDbl(TXT_Dsp.Text), CDbl(TXT_TwSP.Text), CHK_FillConc.Checked, CDbl(TXT_ConcIeffect.Text))
            Catch ex As Exception
            End Try
        End If
        If AutoDim And CHK_AutoDimension.Checked And Not InitVals Then
            ' Unlike the wall-type buttons, which pass False, a spacing change passes
            ' AskAutoDimensionSpacingB as the third argument.
            AutoDimensionWall(MyW1(nLST).WallType, MyW1(nLST), AskAutoDimensionSpacingB)
        End If
        ' The repaint lets whatever the form draws pick up the new values.
        Me.Invalidate()
    End Sub

#End Region

#Region "Combo boxes"

    Private Sub CBX_Strength_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CBX_Fc.Validating, CBX_fyRebar.Validating, CBX_FySteel.Validating
        Try
            ' Strength combos accept typed values, so they go through the same positive-number
            ' check as the text boxes.
            ValidatePositiveNumber(sender.Text)
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fc and rebar yield also store on SelectedIndexChanged, so a pick from the list takes effect
    ''' at once; steel yield stores only on Validated. InitVals blocks writes while the form fills
    ''' the boxes itself.
    ''' </summary>
    Private Sub CBX_Strength_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_Fc.Validated, CBX_Fc.SelectedIndexChanged, CBX_fyRebar.Validated, CBX_fyRebar.SelectedIndexChanged, CBX_FySteel.Validated
        ErrorProvider1.SetError(sender, "")
        If InitVals Then Exit Sub
        Try
            ' Text that is not a number raises an exception that is swallowed, so the stored
            ' strength stays as it was.
            Dim V As Double = CDbl(sender.Text)
            Select Case sender.Name
                Case "CBX_Fc" : MyW1(nLST).Fc = V
                Case "CBX_fyRebar" : MyW1(nLST).FyRebar = V
                Case "CBX_FySteel" : MyW1(nLST).FySteel = V
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A typed bar must be one of the bar list.
    ''' </summary>
    Private Sub CBX_Rebar_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CBX_Rbot.Validating, CBX_Rtop.Validating
        Try
            ' Blank text passes; otherwise the typed name is rejected when RebarFrom returns a bar
            ' whose Name is Nothing.
            If Trim(sender.Text) <> "" AndAlso RebarFrom(Rebars, CStr(sender.Text)).Name Is Nothing Then Throw New Exception("Enter a bar of the list")
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as CBX_Rtop/Rbot_SelectedIndexChanged, for a typed bar.
    ''' </summary>
    Private Sub CBX_Rebar_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_Rbot.Validated, CBX_Rtop.Validated
        ErrorProvider1.SetError(sender, "")
        Dim kstr As String = sender.Text
        ' Blank text keeps the bar already stored.
        If Trim(kstr) = "" Then Exit Sub
        Try
            With MyW1(nLST).Diaphragm(0)
                If sender Is CBX_Rtop Then
                    ' The bar is replaced only when the name differs from the stored one, so
                    ' re-validating the same bar does not overwrite a hand-edited area.
                    If kstr <> .RTop(0).Name Then
                        .RTop(0) = RebarFrom(Rebars, kstr)
                        .NRtop(0) = TXT_NRtop.Text
                        ' The area is bar area × the count in TXT_NRtop, rounded to
                        ' GeneralInfo.RoundA decimals. For example, 2.01 × 5 gives 10.05.
                        .AsTop(0) = Math.Round(.RTop(0).Ast * .NRtop(0), GeneralInfo.RoundA)
                        TXT_AsTop.Text = .AsTop(0)
                    End If
                Else
                    If kstr <> .RBot(0).Name Then
                        .RBot(0) = RebarFrom(Rebars, kstr)
                        .NRbot(0) = TXT_NRbot.Text
                        .AsBot(0) = Math.Round(.RBot(0).Ast * .NRbot(0), GeneralInfo.RoundA)
                        TXT_AsBot.Text = .AsBot(0)
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CBX_SheetPile_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CBX_SheetPile.Validating, CBX_SheetPile1.Validating
        Try
            ' A sheet-pile designation is required, so blank text cancels leaving the box.
            If Trim(sender.Text) = "" Then Throw New Exception("This is a required field")
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A designation typed in either sheet-pile box is loaded from the database (as on Enter).
    ''' </summary>
    Private Sub CBX_SheetPile_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_SheetPile.Validated, CBX_SheetPile1.Validated
        ErrorProvider1.SetError(sender, "")
        If InitVals Then Exit Sub
        Dim MyDES As String = sender.Text
        Try
            ' StrComp with CompareMethod.Text ignores case, so a designation differing from the
            ' stored one only in letter case is not reloaded. The sender is passed on, so
            ' SectionGetSheet knows which of the two boxes was used.
            If StrComp(MyDES, MyW1(nLST).Sheet.Designation, CompareMethod.Text) <> 0 Then SectionGetSheet(MyDES, sender)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Check boxes and radio buttons"

    Private Sub CHK_IsPipe_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_IsPipe.Validated
        ' The early exit skips repeat validations that change nothing. IsBeam is always set to the
        ' opposite of IsPipe.
        If MyW1(nLST).Beam.IsPipe = CHK_IsPipe.Checked Then Exit Sub
        MyW1(nLST).Beam.IsPipe = CHK_IsPipe.Checked
        MyW1(nLST).Beam.IsBeam = Not CHK_IsPipe.Checked
    End Sub

    Private Sub CHK_IsSpiral_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_IsSpiral.Click
        ' Click fires only on user clicks, so filling the form by code does not write this flag
        ' back.
        MyW1(nLST).Diaphragm(0).IsSpiral = CHK_IsSpiral.Checked
    End Sub

    Private Sub CHK_Plain_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_Plain.Click, CHK_Plain.Validated
        ' The handler runs on both Click and Validated; the guard makes the second call a no-op
        ' once the flag matches.
        If MyW1(nLST).UsePlainConcrete = CHK_Plain.Checked Then Exit Sub
        MyW1(nLST).UsePlainConcrete = CHK_Plain.Checked
        ' The picture changes only for reinforced walls: image 10 when plain, image 9 otherwise.
        If CHK_UseReinf.Checked Then
            If CHK_Plain.Checked Then
                PBX_WallType.Image = ImageList1.Images.Item(10)
            Else
                PBX_WallType.Image = ImageList1.Images.Item(9)
            End If
        End If
        Me.Invalidate()
    End Sub

    Private Sub CHK_Plain_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_Plain.CheckedChanged
        ' Rebar inputs are switched only when reinforcement is both checked and enabled. Plain
        ' concrete locks all of them. Otherwise, the single-layer inputs open and shear inputs
        ' follow the stored UseReinforcement. The Bf box is disabled in both cases.
        If CHK_UseReinf.Checked And CHK_UseReinf.Enabled Then
            If CHK_Plain.Checked Then
                EnableRebars(False, False)
            Else
                EnableRebars(True, False)
                SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)
            End If
            TXT_Bf.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stores the flag, then lays the form out again with the handler of the chosen wall type.
    ''' </summary>
    Private Sub CHK_UseReinf_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_UseReinf.Click, CHK_UseReinf.Validated
        ' The guard matches CHK_Plain_Click, so the Click and Validated events together lay the
        ' form out only once per real change.
        If MyW1(nLST).UseReinforcement = CHK_UseReinf.Checked Then Exit Sub
        MyW1(nLST).UseReinforcement = CHK_UseReinf.Checked
        ' A soldier pile re-runs both its Click and CheckChanged handlers, while secant and
        ' tangent piles re-run only CheckChanged. Any other type enables the reinforced parameters
        ' only when reinforcement is on, and sets the shear inputs from the flag either way.
        If RB_SoldierPile.Checked Then
            RB_SoldierPile_Click(RB_SoldierPile, e)
            RB_SoldierPile_CheckChanged(RB_SoldierPile, e)
        ElseIf RB_SecantPile.Checked Then
            RB_SecantPile_CheckChanged(RB_SecantPile, e)
        ElseIf RB_TangentPile.Checked Then
            RB_TangentPile_CheckChanged(RB_TangentPile, e)
        Else
            If MyW1(nLST).UseReinforcement Then EnableWallTypeParameters(False, False, True, MyW1(nLST).UseMultipleSlabs)
            SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)
        End If
        Me.Invalidate()
    End Sub

    Private Sub CHK_RED_IncreaseSlab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_RED_IncreaseSlab.CheckedChanged
        ' Dmax and DSslab are editable only while the increase option is checked.
        TXT_RED_Dmax.Enabled = CHK_RED_IncreaseSlab.Checked
        TXT_RED_DSslab.Enabled = CHK_RED_IncreaseSlab.Checked
    End Sub

    Private Sub CHK_UsePassiveEL_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UsePassiveEL.CheckedChanged
        ' The passive elevation box and its label appear and are enabled only while the option is
        ' checked.
        TXT_PassElev.Enabled = CHK_UsePassiveEL.Checked
        TXT_PassElev.Visible = CHK_UsePassiveEL.Checked
        LAB_L7.Visible = CHK_UsePassiveEL.Checked
    End Sub

    ''' <summary>
    ''' The wall type follows the clicked button (the layout is done by its CheckChanged handler).
    ''' </summary>
    Private Sub RB_WallType_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RB_SheetPile.Click, RB_SecantPile.Click, RB_TangentPile.Click, RB_DiaphragmWall.Click, RB_SPTCWall.Click, RB_Custom.Click, RB_RT_Wall.Click
        ' The guard ignores a click that leaves the button unchecked, so only the newly selected
        ' type is written.
        If sender.Checked = False Then Exit Sub
        Select Case sender.Name
            Case "RB_SheetPile" : MyW1(nLST).WallType = MOD_Wall.E_WallType.SheetPile
            Case "RB_SecantPile" : MyW1(nLST).WallType = MOD_Wall.E_WallType.SecantPile
            Case "RB_TangentPile" : MyW1(nLST).WallType = MOD_Wall.E_WallType.TangentPile
            Case "RB_DiaphragmWall" : MyW1(nLST).WallType = MOD_Wall.E_WallType.DiaphragmWall
            Case "RB_SPTCWall" : MyW1(nLST).WallType = MOD_Wall.E_WallType.SPTcorrectedWall
            Case "RB_Custom" : MyW1(nLST).WallType = MOD_Wall.E_WallType.CustomWall
            Case "RB_RT_Wall" : MyW1(nLST).WallType = MOD_Wall.E_WallType.RT_Wall
        End Select
        ' RT walls are never auto-dimensioned here; the other types are, unless the form is still
        ' filling its boxes.
        If CHK_AutoDimension.Checked And Not InitVals And Not sender Is RB_RT_Wall Then
            AutoDimensionWall(MyW1(nLST).WallType, MyW1(nLST), False)
        End If
        Me.Invalidate()
    End Sub

    Private Sub RB_RT_Wall_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RB_RT_Wall.CheckedChanged
        ' The RT wall editor button is visible and usable only while the RT wall type is selected.
        BTN_Edit_RT_Wall.Enabled = RB_RT_Wall.Checked
        BTN_Edit_RT_Wall.Visible = RB_RT_Wall.Checked
    End Sub

    Private Sub BTN_Edit_RT_Wall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Edit_RT_Wall.Click
        Dim ok As Boolean = False
        Try
            ' The height and path are updated only when ok is True after FRM_RT_Wall has been
            ' constructed with it.
            Dim frm As New FRM_RT_Wall(True, ok, nSectionCur, MyWindex)
            If ok Then
                ' The height comes from TXT_Lwall's text. A non-numeric value throws, the
                ' exception is swallowed, and the path is then not updated.
                DesignSections(nSectionCur).RT_Wal(MyWindex).H = CDbl(TXT_Lwall.Text)
                MOD_RT_WALL.Set_RT_WallPath(DesignSections(nSectionCur).RT_Wal(MyWindex), MyW1(nLST), DesignSections(nSectionCur).ProjectInfo)
            End If
        Catch ex As Exception
        End Try
        Me.Invalidate()
    End Sub

#End Region

#Region "User beams of a custom wall"

    Private Sub DGR1_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DGR1.CellValidating
        Select Case e.ColumnIndex
            Case 0, 2, 5
                Try
                    If e.ColumnIndex = 0 Then
                        If Not IsNumeric(e.FormattedValue) Then Throw New Exception("Enter a numeric value")
                    Else
                        ValidatePositiveNumber(CStr(e.FormattedValue))
                    End If
                    ' Clearing the row error on success removes a message left by an earlier
                    ' rejected cell.
                    DGR1.Rows(e.RowIndex).ErrorText = ""
                Catch ex As Exception
                    e.Cancel = True
                    DGR1.Rows(e.RowIndex).ErrorText = ex.Message
                End Try
        End Select
    End Sub

    Private Sub DGR1_CellValidated(sender As Object, e As EventArgs) Handles DGR1.CellValidated, DGR1.Validated
        ' Outside form filling, every accepted cell edit and every exit from the grid rebuilds the
        ' whole UserBeams array from the grid.
        If InitVals Then Exit Sub
        GetUserBeamsFromGrid(MyW1(nLST))
    End Sub

    ''' <summary>
    ''' The user-beam part of GetWall: one beam per grid row, sorted from the top down and joined
    ''' end to end.
    ''' </summary>
    Private Sub GetUserBeamsFromGrid(ByRef W1 As Wall)
        Dim i, j, k As Integer
        Dim matText As String
        Dim UU As ModMain.UserBeam
        Dim Releases() As String = {"None", "Shear", "Moment", "All"}
        ' j is the last row index. An empty grid exits here and leaves the wall's previous
        ' UserBeams in place.
        j = DGR1.Rows.Count - 1
        If j < 0 Then Exit Sub
        Try
            ' Beams are built in a local array and assigned to the wall only at the end, so a
            ' conversion failure in any cell, such as an empty one, leaves W1.UserBeams unchanged.
            Dim UB(j) As ModMain.UserBeam
            For i = 0 To j
                UB(i).Ztop = DGR1.Item(0, i).Value
                Try
                    matText = DGR1.Item(1, i).Value.ToString
                    ' The index is the number before the colon, so "3: material" gives 3. A value
                    ' with no colon or no number falls back to 0.
                    k = CInt(matText.Substring(0, matText.IndexOf(":")))
                Catch ex As Exception
                    k = 0
                End Try
                ' The index is capped at UserMat's upper bound before E is copied from that
                ' material, so a stale index cannot read past the array.
                k = Math.Min(k, UserMat.GetUpperBound(0))
                UB(i).UserMatIndex = k
                UB(i).E = UserMat(k).E
                UB(i).I = DGR1.Item(2, i).Value
                ' Array.IndexOf returns -1 for unknown text, which Math.Max turns into 0 ("None").
                UB(i).ERC1 = Math.Max(Array.IndexOf(Releases, CStr(DGR1.Item(3, i).Value)), 0)
                UB(i).ERC2 = Math.Max(Array.IndexOf(Releases, CStr(DGR1.Item(4, i).Value)), 0)
                UB(i).t = DGR1.Item(5, i).Value
            Next
            ' This exchange sort orders the beams by Ztop, highest first. For example, tops of 2,
            ' 10 and 5 become 10, 5 and 2.
            For i = 0 To j - 1
                For k = i + 1 To j
                    If UB(i).Ztop < UB(k).Ztop Then
                        UU = UB(i) : UB(i) = UB(k) : UB(k) = UU
                    End If
                Next
            Next
            For i = 0 To j - 1
                ' Each bottom is set to the next beam's top, so the segments join end to end
                ' without gaps or overlaps.
                UB(i).Zbot = UB(i + 1).Ztop
            Next
            ' The last segment ends at the wall toe, Top − L, unless its own top is already lower.
            ' For example, with Top 0 and L 12, a top of -8 gives a bottom of -12, while a top of
            ' -15 keeps -15.
            UB(j).Zbot = Math.Min(UB(j).Ztop, W1.Top - W1.L)
            W1.UserBeams = UB
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The grid does not let the user add rows: a new segment starts as a copy of the last one
    ''' (or the whole wall with the first user material) placed halfway down the remaining length.
    ''' </summary>
    Private Sub AddRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddRowToolStripMenuItem.Click
        ' n is the row count before the add, so it is the index of the new row.
        Dim n As Integer = DGR1.Rows.Count
        DGR1.Rows.Add()
        Try
            If n = 0 Then
                DGR1.Item(0, n).Value = MyW1(nLST).Top
                If User_Mat.Items.Count > 0 Then DGR1.Item(1, n).Value = User_Mat.Items(0)
                DGR1.Item(2, n).Value = 1.0
                DGR1.Item(3, n).Value = "None"
                DGR1.Item(4, n).Value = "None"
                DGR1.Item(5, n).Value = 1.0
            Else
                Dim ZtopLast As Double = CDbl(DGR1.Item(0, n - 1).Value)
                ' For example, with the last top at -4, Top 0 and L 12, the toe is -12 and the new
                ' top is (-4 − 12)/2 = -8, rounded to 3 decimals.
                DGR1.Item(0, n).Value = Math.Round((ZtopLast + (MyW1(nLST).Top - MyW1(nLST).L)) / 2, 3)
                ' Material, I, both releases and thickness are copied from the previous row.
                For c As Integer = 1 To 5
                    DGR1.Item(c, n).Value = DGR1.Item(c, n - 1).Value
                Next
            End If
        Catch ex As Exception
        End Try
        ' The wall is rebuilt at once, so the new segment is sorted in and the bottoms are
        ' re-chained even without a cell edit.
        GetUserBeamsFromGrid(MyW1(nLST))
    End Sub

#End Region

End Class
