' Sizes a wall's spacing fields from its section geometry, then checks and stores the wall's
' edited inputs. AutoDimensionWall picks formulas by the wall code n and the current section's
' unit system. It writes the rounded results to the wall and its text boxes, and ends at
' EnablePassiveStools on both paths, including when the user declines. Each Validating handler
' uses ValidatePositiveNumber and cancels the focus change on error. The matching Validated
' handlers clear the ErrorProvider and copy the text into MyW1(nLST), the wall selected in LST,
' and BTNOk_Click decides whether GetValues is set before hiding the form.
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MyW is passed ByRef, so the caller's wall receives the new W, S, Sact, Spass and Swater. For
    ''' case 5 the first diaphragm's depth can grow as well. A code n that no Case matches, such as
    ''' 6, leaves the spacings untouched but still rounds them and rewrites the text boxes.
    ''' </summary>
    Private Sub AutoDimensionWall(ByVal n As Integer, ByRef MyW As Wall, ByRef AskAutoDimensionSpacingB As Boolean)
        Dim iAnswer As Boolean = True

        Dim Msg As String

        ' When AskAutoDimensionSpacingB is False the prompt is skipped and the spacings are always
        ' recomputed. LangNumber 1 shows the Italian wording and any other value shows English.
        If AskAutoDimensionSpacingB = True Then
            If LangNumber <> 1 Then
                Msg = "Would you like to change the basic wall spacing?" & vbCrLf
                Msg = Msg & "(Spacing S, Passive spacing Spass, active Sact)"
                If MsgBox(Msg, MsgBoxStyle.YesNo, "Option: Autodimension spacing?") = MsgBoxResult.No Then
                    iAnswer = False
                    ' Declining jumps past every spacing assignment and text box update, so only
                    ' EnablePassiveStools runs.
                    GoTo UpdateStools
                End If
            Else
                Msg = "Si desidera aggiornare la spaziatura della paratia?" & vbCrLf
                Msg = Msg & "(S, larghezza zona spinta passiva, larghezza zona spinta attiva)"
                If MsgBox(Msg, MsgBoxStyle.YesNo, "Opzione: aggiornamento automatico spaziatura paratia") = MsgBoxResult.No Then
                    iAnswer = False
                    GoTo UpdateStools
                End If
            End If
        End If
        Dim CF As Double = GeneralInfo.ConvLD
        '****************************************************************
        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            ' Formulas for UnitSystem 1 divide section depths by 12. The flange comparisons in
            ' case 0 still go through CF.
            Select Case n
                Case 0
                    If Not MyW.UseReinforcement Then
                        MyW.W = Math.Round(MyW.Beam.D / 12, 2)
                        If Not MyW.Beam.IsPipe Then
                            ' S is raised only when it is narrower than the flange, and then it is
                            ' set to 1.2 times the flange. With bf 6 and CF 12, an S of 0.4 is
                            ' below 0.5, so S becomes 0.6 and Sact becomes 0.5.
                            If MyW.S < MyW.Beam.bf / CF Then MyW.S = Math.Round(MyW.Beam.bf / CF * 1.2, 2)
                            If MyW.Beam.IsChannel And MyW.UseDoubleChannel Then
                                MyW.Sact = Math.Round((2 * MyW.Beam.bf + MyW.ChannelOffset) / CF, 2)
                            Else
                                MyW.Sact = Math.Round(MyW.Beam.bf / CF, 2)
                            End If
                        Else
                            ' For a pipe the outer size W serves as the active width, and S is
                            ' kept at least that wide.
                            MyW.S = Math.Max(MyW.W, MyW.S)
                            MyW.Sact = MyW.W
                        End If

                        MyW.Swater = MyW.Sact
                        ' Spass is capped at three times Sact. In the example above, Spass =
                        ' Min(0.6, 1.5) = 0.6.
                        MyW.Spass = Math.Min(MyW.S, MyW.Sact * 3)
                    Else
                        ' A reinforced wall takes its width from the first diaphragm's depth, and
                        ' an S below 1.5 is replaced by 6.
                        MyW.W = Math.Round(MyW.Diaphragm(0).D / 12, 2)
                        If MyW.S < 1.5 Then MyW.S = 6
                        MyW.Sact = Math.Round(MyW.Diaphragm(0).D / 12, 2)
                        MyW.Swater = MyW.Sact
                        MyW.Spass = Math.Min(MyW.S, MyW.Sact * 3)
                    End If

                ' For sheet walls W follows the sheet height, and every spacing is fixed at 1.
                Case 1
                    MyW.W = Math.Round(MyW.Sheet.h / 12, 2)
                    MyW.S = 1
                    MyW.Sact = 1
                    MyW.Spass = 1
                    MyW.Swater = 1
                Case 2
                    If Not MyW.UseReinforcement Then
                        ' W is the flange-to-depth diagonal plus 3 before dividing. With D 16 and
                        ' bf 12: Sqrt(256 + 144) = 20, plus 3 gives 23, and 23/12 rounds to 1.92,
                        ' so S = 2 × 1.92 − 1 = 2.84. Max keeps S at 1 or more.
                        MyW.W = Math.Round(((MyW.Beam.D ^ 2 + MyW.Beam.bf ^ 2) ^ 0.5 + 3) / 12, 2)
                        MyW.S = 2 * MyW.W - 1
                        MyW.S = Math.Max(MyW.S, 1)
                        MyW.Sact = MyW.S
                        MyW.Spass = MyW.S
                    Else
                        ' The reinforced branch keeps the W already on the wall and only derives
                        ' the spacings from it.
                        MyW.S = MyW.W * 2 - 1
                        MyW.Sact = MyW.S
                        MyW.Spass = MyW.S
                    End If
                    MyW.Swater = MyW.S
                Case 3
                    If Not MyW.UseReinforcement Then
                        ' Case 3 uses the same diagonal width, but all spacings equal W instead of
                        ' 2W − 1.
                        MyW.W = Math.Round(((MyW.Beam.D ^ 2 + MyW.Beam.bf ^ 2) ^ 0.5 + 3) / 12, 2)
                        MyW.S = MyW.W
                        MyW.Sact = MyW.S
                        MyW.Spass = MyW.W
                    Else
                        MyW.S = MyW.W
                        MyW.Sact = MyW.W
                        MyW.Spass = MyW.W
                    End If
                    MyW.Swater = MyW.W
                Case 4
                    ' Case 4 takes W from the first diaphragm's depth and every spacing from its
                    ' Bf, kept to three decimals.
                    MyW.W = Math.Round(MyW.Diaphragm(0).D / 12, 2)
                    MyW.S = Math.Round(MyW.Diaphragm(0).Bf / 12, 3)
                    MyW.Spass = MyW.S
                    MyW.Sact = MyW.S
                    MyW.Swater = MyW.S
                Case 5
                    MyW.W = Math.Round(MyW.Diaphragm(0).D / 12, 2)
                    ' W becomes the larger of the diaphragm depth and the beam's diagonal width.
                    MyW.W = Math.Max(MyW.W, Math.Round(((MyW.Beam.D ^ 2 + MyW.Beam.bf ^ 2) ^ 0.5 + 3) / 12, 2))
                    ' The first diaphragm's depth is raised when needed, so it is at least W
                    ' converted back with the same divisor. Shallower walls are never made
                    ' thinner.
                    MyW.Diaphragm(0).D = Math.Max(Math.Round(MyW.W * 12, 1), MyW.Diaphragm(0).D)
                    MyW.S = MyW.S
                    ' Only an S below 1.5 is replaced, using three times W capped at 5. With W
                    ' 1.2, S becomes Min(5, 3.6) = 3.6.
                    If MyW.S < 1.5 Then MyW.S = Math.Min(5, Math.Round(3 * MyW.W, 2))
                    MyW.Spass = MyW.S
                    MyW.Sact = MyW.S
                    MyW.Swater = MyW.S
                ' Case 7 resets every spacing to 1 and leaves W as it was.
                Case 7
                    MyW.S = 1
                    MyW.Sact = 1
                    MyW.Spass = 1
                    MyW.Swater = 1
            End Select
        End If
        '****************************************************************
        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then
            Select Case n
                Case 0
                    If Not MyW.UseReinforcement Then

                        MyW.W = Math.Round(MyW.Beam.D / CF, 2)
                        If Not MyW.Beam.IsPipe Then
                            If MyW.S < MyW.Beam.bf / CF Then MyW.S = Math.Round(MyW.Beam.bf / CF * 1.2, 2)
                            If MyW.Beam.IsChannel And MyW.UseDoubleChannel Then
                                MyW.Sact = Math.Round((2 * MyW.Beam.bf + MyW.ChannelOffset) / CF, 2)
                            Else
                                MyW.Sact = Math.Round(MyW.Beam.bf / CF, 2)
                            End If
                        Else
                            MyW.S = Math.Max(MyW.W, MyW.S)
                            MyW.Sact = MyW.W
                        End If
                        MyW.Swater = MyW.Sact
                        MyW.Spass = Math.Min(MyW.S, MyW.Sact * 3)
                    Else
                        MyW.W = Math.Round(MyW.Diaphragm(0).D / CF, 2)
                        ' Here a small S is raised only to 0.3, whereas the UnitSystem 1 branch
                        ' jumps to 6.
                        If MyW.S < 0.3 Then MyW.S = 0.3
                        MyW.Sact = Math.Round(MyW.Diaphragm(0).D / CF, 2)
                        MyW.Spass = Math.Min(MyW.S, MyW.Sact * 3)
                        MyW.Swater = MyW.Sact
                    End If
                Case 1
                    MyW.W = Math.Round(MyW.Sheet.h / CF, 2)
                    MyW.S = 1
                    MyW.Sact = 1
                    MyW.Spass = 1
                    MyW.Swater = 1

                Case 2
                    If Not MyW.UseReinforcement Then
                        MyW.W = Math.Round(((MyW.Beam.D ^ 2 + MyW.Beam.bf ^ 2) ^ 0.5 + 3) / CF, 2)
                        ' Example with D 400, bf 300 and CF 1000: the diagonal 500 plus 3 is 503,
                        ' which gives W 0.5. S = 1 − 0.25 = 0.75, which Math.Round to one decimal
                        ' turns into 0.8.
                        MyW.S = 2 * MyW.W - 0.25
                        MyW.S = Math.Round(MyW.S, 1)
                        MyW.Sact = MyW.S
                        MyW.Spass = MyW.S
                    Else
                        MyW.S = MyW.W * 2 - 0.25
                        MyW.S = Math.Round(MyW.S, 1)
                        MyW.Sact = MyW.S
                        MyW.Spass = MyW.S
                    End If
                    MyW.Swater = MyW.S
                Case 3
                    If Not MyW.UseReinforcement Then
                        MyW.W = Math.Round(((MyW.Beam.D ^ 2 + MyW.Beam.bf ^ 2) ^ 0.5 + 3) / CF, 2)
                        MyW.S = MyW.W
                        MyW.Sact = MyW.S
                        MyW.Spass = MyW.W
                    Else
                        MyW.S = MyW.W
                        MyW.Sact = MyW.W
                        MyW.Spass = MyW.W
                    End If
                    MyW.Swater = MyW.S
                Case 4
                    MyW.W = Math.Round(MyW.Diaphragm(0).D / CF, 2)
                    MyW.S = Math.Round(MyW.Diaphragm(0).Bf / CF, 3)
                    MyW.Spass = MyW.S
                    MyW.Sact = MyW.S
                    MyW.Swater = MyW.S
                Case 5
                    MyW.W = Math.Round(MyW.Diaphragm(0).D / CF, 2)
                    MyW.W = Math.Max(MyW.W, Math.Round(((MyW.Beam.D ^ 2 + MyW.Beam.bf ^ 2) ^ 0.5 + 3) / CF, 2))
                    MyW.Diaphragm(0).D = Math.Max(Math.Round(MyW.W * CF, 1), MyW.Diaphragm(0).D)
                    MyW.S = MyW.S
                    ' An S below 0.3 is replaced by three times W, capped at 1.5.
                    If MyW.S < 0.3 Then MyW.S = Math.Min(1.5, Math.Round(3 * MyW.W, 2))
                    MyW.Spass = MyW.S
                    MyW.Sact = MyW.S
                    MyW.Swater = MyW.S
                Case 7
                    MyW.S = 1
                    MyW.Sact = 1
                    MyW.Spass = 1
                    MyW.Swater = 1
            End Select
        End If
        ' All spacings are kept to three decimals before being shown, so the text boxes and the
        ' wall hold the same values.
        MyW.S = Math.Round(MyW.S, 3)
        MyW.Spass = Math.Round(MyW.Spass, 3)
        MyW.Sact = Math.Round(MyW.Sact, 3)
        MyW.Swater = Math.Round(MyW.Swater, 3)
        ' Doubles are assigned to Text through implicit string conversion.
        TXT_Sact.Text = MyW.Sact
        TXT_Swall.Text = MyW.S
        TXT_Spas.Text = MyW.Spass
        TXT_Swater.Text = MyW.Swater
UpdateStools:
        ' This runs whether or not the spacings were recomputed, so the passive elements always
        ' reflect the wall's current state.
        EnablePassiveStools(MyW)
    End Sub

    ''' <summary>
    ''' GetValues is set without a prompt when nothing has been calculated. After a calculation, OK
    ''' (result 1) also clears the form's and the current stage's IsCalculated flags.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If IsCalculated Then
            Dim Msg As String
            Dim iAnswer As Integer
            If LangNumber = 1 Then
                Msg = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                Msg = Msg & "Si desidera procedere?"
                iAnswer = MsgBox(Msg, MsgBoxStyle.OkCancel, "ParatiePlus: Avviso")
            Else
                Msg = "This action will reset project results." & vbCrLf
                Msg = Msg & "Do you want to proceed?"
                iAnswer = MsgBox(Msg, MsgBoxStyle.OkCancel, "DEEP: WARNING")
            End If

            ' If the warning is cancelled, GetValues and both flags stay as they were, yet the
            ' form still closes with DialogResult OK.
            If iAnswer = 1 Then
                GetValues = True
                IsCalculated = False
                DesignSections(nSectionCur).Stages(StageCur).IsCalculated = False
            End If
        Else
            GetValues = True
        End If
        ' Hide leaves the form instance alive, so its fields stay readable after the dialog
        ' returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' Cancel sets neither GetValues nor any flag.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Each material list is filled inside its own Try, so a failure in one leaves the remaining
    ''' lists to be filled. Errors are swallowed without any message.
    ''' </summary>
    Private Sub UpdateMaterials1()
        Dim n As Integer
        Try
            UpdateMaterialList(CBX_ConcMat, Concrete)
        Catch ex As Exception
        End Try
        Try
            UpdateMaterialList(CBX_SteelMat, Steel)
        Catch ex As Exception

        End Try

        Try
            UpdateMaterialList(CBX_RebarMat, RebarSteel)
        Catch ex As Exception

        End Try

        Try
            UpdateMaterialList(CBX_Timber, Timber)
        Catch ex As Exception
        End Try

        Try
            ' User entries are listed as "index: name", so list position matches the UserMat
            ' index. If UserMat cannot be read, the list stays cleared.
            User_Mat.Items.Clear()
            For n = 0 To UserMat.GetUpperBound(0)
                User_Mat.Items.Add(CStr(n) & ": " & UserMat(n).Name)
            Next n
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The messages thrown here become the ErrorProvider text in the Validating handlers.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As String)
        If sender.Length = 0 Then
            Throw New Exception("This is a required field")
        ElseIf Not IsNumeric(sender) Then
            Throw New Exception("Enter a numeric value")
        Else
            ' The sign test uses the unrounded value, and zero is accepted.
            If CDbl(sender) < 0 Then
                Throw New Exception("Enter a positive value")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The control overload writes "0" back into an empty box so later numeric conversions succeed.
    ''' Non-numeric text throws.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        ElseIf Not IsNumeric(sender.Text) Then
            Throw New Exception("Enter a numeric value")
        End If
    End Sub
    Private Sub ValidateNumber(ByVal sender As String)
        If sender.Length = 0 Then
            sender = "0"
        ElseIf Not IsNumeric(sender) Then
            Throw New Exception("Enter a numeric value")
        End If
    End Sub

    Private Sub TXT_Name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        ErrorProvider1.SetError(sender, "")
        Dim x1 As String = sender.text
        ' An empty name is stored as a single space, so the LST entry is never an empty string.
        If x1 = "" Then x1 = " "
        MyW1(nLST).Name = x1
        LST.Items(nLST) = MyW1(nLST).Name
    End Sub

    Private Sub TXT_Wnd_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Wnd.Validated
        ErrorProvider1.SetError(sender, "")
        Dim x1 As String = sender.text
        ' Int floors the numeric text, so 120.7 is stored as 120 nodes.
        MyW1(nLST).Nd = Int(sender.Text)
    End Sub

    Private Sub TXT_Wnd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Wnd.Validating
        Try
            ValidatePositiveNumber(sender.text)
            Dim t As Integer = sender.text
            ' The minimum node count defaults to 100 and drops to 60 when stage 0 uses springs. It
            ' drops to 50 when springs are combined with more than one wall and UseRightWall.
            Dim NdMin As Integer = 100
            If DesignSections(nSectionCur).Stages(0).UseSprings Then
                NdMin = 60
            End If
            If DesignSections(nSectionCur).MyWall.GetUpperBound(0) > 0 And DesignSections(nSectionCur).UseRightWall Then
                If DesignSections(nSectionCur).Stages(0).UseSprings Then
                    NdMin = 50
                    Try
                        If DesignSections(nSectionCur).Surcharges.GetUpperBound(0) > 0 Then
                            NdMin = 50
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' A value below the minimum is not rejected. The text is reset to NdMin, so the
            ' Validated handler then stores the minimum.
            If t < NdMin Then
                Dim Msg As String
                Msg = "Minimum value of wall nodes is " & NdMin
                MsgBox(Msg, MsgBoxStyle.OkOnly, "DEEP: WARNING")
                TXT_Wnd.Text = NdMin
            End If
        Catch ex As Exception
            ' Empty, non-numeric or negative text, or text that fails the Integer conversion,
            ' keeps focus in the box and shows the message beside it.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_gConc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_gConc.Validated
        ErrorProvider1.SetError(sender, "")
        Dim x1 As String = sender.text
        MyW1(nLST).gConc = sender.Text
    End Sub
    Private Sub TXT_gSteel_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_gSteel.Validated
        ErrorProvider1.SetError(sender, "")
        Dim x1 As String = sender.text
        MyW1(nLST).gSteel = sender.text
    End Sub
    ''' <summary>
    ''' One handler validates both unit-weight boxes, and zero is accepted as a valid value.
    ''' </summary>
    Private Sub TXT_gconc_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_gSteel.Validating, TXT_gConc.Validating
        Try
            ValidatePositiveNumber(sender.text)
            Dim t As Double = sender.text

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_DELTA_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Delta.Validated
        ErrorProvider1.SetError(sender, "")
        Dim x1 As String = sender.text
        ' The text is converted implicitly on assignment. This runs only after
        ' TXT_DELTA_Validating has let focus leave.
        MyW1(nLST).DELTA = sender.Text
    End Sub

    ''' <summary>
    ''' DELTA follows the same rule as the unit weights: it is required, numeric and not negative.
    ''' </summary>
    Private Sub TXT_DELTA_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Delta.Validating
        Try
            ValidatePositiveNumber(sender.text)

            Dim t As Double = sender.text

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
End Class
