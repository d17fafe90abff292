' Validation and commit handlers for the soldier-pile and wall inputs on the wall form. Each
' Validating handler checks the typed text and, on failure, sets e.Cancel and shows the message
' through ErrorProvider1. That keeps focus on the control and stops its Validated handler from
' running. Validated handlers clear the error and write the value into MyW1(nLST), the wall
' selected in the list. The width handler also recomputes section area, inertia and water/active
' spacing, and updates the linked text boxes. Steel designation changes go through
' ScanAndUpdateSoldierPileDesignation, and both section combos are then set to the same text.
Imports System.ComponentModel

Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

#Region " Validators SoldierPiles"
    ''' <summary>
    ''' Shared by TXT_Dwall and TXT_SP_Clays_M. ValidatePositiveNumber receives the text, not the
    ''' control, and any exception it raises becomes the visible error.
    ''' </summary>
    Private Sub TXT_Dwall_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_Dwall.Validating, TXT_SP_Clays_M.Validating
        Try
            ValidatePositiveNumber(sender.text)
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only after TXT_Dwall_Validating passed. It stores the new width W and rebuilds the
    ''' first diaphragm entry's properties for the selected wall type. Values are read from and
    ''' written back to the text boxes through late binding on sender and implicit string/Double
    ''' conversion.
    ''' </summary>
    Private Sub TXT_Dwall_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Dwall.Validated
        'If the diaphragm is a cast-in-place wall than D=W
        Dim Index As Integer
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim dd As Double
        Dim W1, DD1, DD2 As Double
        Dim SameW As Boolean
        ' The length factor defaults to 12 and becomes ConvLD when the project unit system is 2 or
        ' higher.
        Dim ConvLDRnd As Double = 12
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then ConvLDRnd = MODprojectInfo.GeneralInfo.ConvLD
        SameW = False

        W1 = sender.text
        ' SameW is True when the typed width differs from the stored W. It must be read before the
        ' next line overwrites W, and it later decides whether to offer recalculation for
        ' concrete-filled pipes.
        If (W1 <> MyW1(nLST).W) Then SameW = True
        MyW1(nLST).W = sender.Text

        If Me.RB_DiaphragmWall.Checked Then
            ' This is overwritten below by the converted depth when the diaphragm is rectangular,
            ' so W remains in TXT_D only for non-rectangular sections.
            TXT_D.text = CStr(MyW1(nLST).W)
            'update the desing section
            Index = 0

            If (MyW1(nLST).Diaphragm(Index).IsRect) Then
                MyW1(nLST).Diaphragm(Index).D = MyW1(nLST).W * ConvLDRnd
                ' D ends up as W*ConvLD if either the general or the design-section unit system is
                ' 2 or higher; otherwise it is W*12.
                If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then MyW1(nLST).Diaphragm(Index).D = MyW1(nLST).W * MODprojectInfo.GeneralInfo.ConvLD
                ' Width is the spacing S times ConvLD, with no fallback to 12. For example, Bf =
                ' 10 and D = 2 give A = 20 and Ixx = 10*8/12 ≈ 6.67.
                MyW1(nLST).Diaphragm(Index).Bf = MyW1(nLST).S * MODprojectInfo.GeneralInfo.ConvLD
                MyW1(nLST).Diaphragm(Index).Bw = MyW1(nLST).Diaphragm(Index).Bf
                MyW1(nLST).Diaphragm(Index).Tw = 0

                MyW1(nLST).Diaphragm(Index).A = MyW1(nLST).Diaphragm(Index).Bf * MyW1(nLST).Diaphragm(Index).D
                MyW1(nLST).Diaphragm(Index).Ixx = MyW1(nLST).Diaphragm(Index).Bf * MyW1(nLST).Diaphragm(Index).D ^ 3 / 12.0
                TXT_Afix.text = MyW1(nLST).Diaphragm(Index).A
                TXT_Ixx.text = MyW1(nLST).Diaphragm(Index).Ixx
                TXT_D.text = MyW1(nLST).Diaphragm(Index).D

            End If
        End If
        If RB_SecantPile.Checked Or RB_TangentPile.Checked Or RB_SoldierPile.Checked Then
            If CHK_UseReinf.Checked Then
                TXT_D.text = CStr(MyW1(nLST).W)
                ' Swater becomes min(W, S), and Sact is then clamped into [Swater, S]. For
                ' example, W = 2, S = 6 and Sact = 1 give Swater = 2 and Sact = 2.
                MyW1(nLST).Swater = System.Math.Min(MyW1(nLST).W, MyW1(nLST).S)
                MyW1(nLST).Sact = System.Math.Max(MyW1(nLST).Sact, MyW1(nLST).Swater)
                MyW1(nLST).Sact = System.Math.Min(MyW1(nLST).Sact, MyW1(nLST).S)

                TXT_Swater.text = MyW1(nLST).Swater
                TXT_Sact.text = MyW1(nLST).Sact


                ' Only the first diaphragm entry is updated.
                Index = 0

                If Not CHK_Plain.Checked Then
                    If (MyW1(nLST).Diaphragm(Index).IsRect) Then
                        MyW1(nLST).Diaphragm(Index).D = MyW1(nLST).W * ConvLDRnd
                        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then MyW1(nLST).Diaphragm(Index).D = MyW1(nLST).W * MODprojectInfo.GeneralInfo.ConvLD
                        MyW1(nLST).Diaphragm(Index).Bf = MyW1(nLST).Diaphragm(Index).D
                        MyW1(nLST).Diaphragm(Index).Tw = 0

                        ' The section is treated as a circle of diameter D. With D = 24, A =
                        ' π*576/4 ≈ 452.39 and Ixx = π*331776/64 ≈ 16286.02.
                        MyW1(nLST).Diaphragm(Index).A = Math.PI * MyW1(nLST).Diaphragm(Index).D ^ 2 / 4
                        MyW1(nLST).Diaphragm(Index).Ixx = Math.PI * MyW1(nLST).Diaphragm(Index).D ^ 4 / 64
                        TXT_Afix.text = CStr(MyW1(nLST).Diaphragm(Index).A)
                        TXT_Ixx.text = CStr(MyW1(nLST).Diaphragm(Index).Ixx)
                        TXT_D.text = CStr(MyW1(nLST).Diaphragm(Index).D)


                    End If
                Else
                    ' Plain (CHK_Plain) branch. Rectangular non-secant sections get the same
                    ' circular formulas, but the displayed values are rounded to 2 decimals.
                    If (MyW1(nLST).Diaphragm(Index).IsRect And Not RB_SecantPile.Checked) Then
                        MyW1(nLST).Diaphragm(Index).D = MyW1(nLST).W * ConvLDRnd
                        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then MyW1(nLST).Diaphragm(Index).D = MyW1(nLST).W * MODprojectInfo.GeneralInfo.ConvLD
                        MyW1(nLST).Diaphragm(Index).Bf = MyW1(nLST).Diaphragm(Index).D
                        MyW1(nLST).Diaphragm(Index).Tw = 0

                        MyW1(nLST).Diaphragm(Index).A = Math.PI * MyW1(nLST).Diaphragm(Index).D ^ 2 / 4
                        MyW1(nLST).Diaphragm(Index).Ixx = Math.PI * MyW1(nLST).Diaphragm(Index).D ^ 4 / 64
                        TXT_Afix.text = CStr(Math.Round(MyW1(nLST).Diaphragm(Index).A, 2))
                        TXT_Ixx.text = CStr(Math.Round(MyW1(nLST).Diaphragm(Index).Ixx, 2))
                        TXT_D.text = CStr(Math.Round(MyW1(nLST).Diaphragm(Index).D, 2))

                    ElseIf RB_SecantPile.Checked Then 'please note W is Pile Dia S is the spacing
                        ' For secant piles W is read as diameter and S as spacing, and both are
                        ' converted with the same factor. After the call, DD1 is used as the area
                        ' and dd as the inertia, rounded to 1 decimal in both the model and the
                        ' text boxes.
                        Dim DSec As Double = MyW1(nLST).W * ConvLDRnd
                        Dim SSec As Double = MyW1(nLST).S * ConvLDRnd
                        Call SecantCirclesProperties(DSec, SSec, DD1, DD2, dd)

                        MyW1(nLST).Diaphragm(0).A = Math.Round(DD1, 1)
                        MyW1(nLST).Diaphragm(0).Ixx = Math.Round(dd, 1)

                        TXT_D.text = CStr(Math.Round(DSec, 2))
                        TXT_Afix.text = CStr(Math.Round(DD1, 1))
                        TXT_Ixx.text = CStr(Math.Round(dd, 1))

                    End If

                End If
            Else
                'Modify to add that in case the section is a pipe then w must be equal to D
                If (CHK_IsPipe.Checked And CHK_FillConc.Checked) Then
                    'first must update the D concrete core based on the user specification
                    'if the W changes then we must reset the properties of the section for the beam analyis
                    If SameW Then
                        Dim Msg As String = "Would you like to recalculate structural properties?"
                        Dim Title As String = "DeepXcav: Warning"
                        ' LangNumber 1 switches the prompt to Italian.
                        If LangNumber = 1 Then
                            Msg = "Si desidera ricalcolare le proprietà strutturali della sezione?"
                            Title = "ParatiePlus: Avviso"
                        End If

                        If MsgBox(Msg, MsgBoxStyle.YesNo, Title) = MsgBoxResult.Yes Then
                            ' If any of the three fields fails to convert, the pipe update is
                            ' skipped and the error message is shown.
                            Try
                                Dim DoutSP As Double = CDbl(Me.TXT_Dsp.Text)
                                Dim TwSP As Double = CDbl(Me.TXT_TwSP.Text)
                                Dim coff As Double = CDbl(Me.TXT_ConcIeffect.Text)

                                Call UpdateMyPipeProp(DoutSP, TwSP, CHK_FillConc.Checked, coff)
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly, Title)
                            End Try

                        End If
                    End If

                    ' Beam depth scaled by RoundDX is compared with W, both rounded to 3 decimals.
                    ' Only a mismatch resets Swater to W and re-clamps Sact. Because the Min with
                    ' S comes last, S caps Sact even when W exceeds S.
                    If System.Math.Round(MyW1(nLST).Beam.D * MODprojectInfo.GeneralInfo.RoundDX, 3) <> System.Math.Round(MyW1(nLST).W, 3) Then
                        MyW1(nLST).Swater = MyW1(nLST).W
                        MyW1(nLST).Sact = System.Math.Max(MyW1(nLST).Sact, MyW1(nLST).Swater)
                        MyW1(nLST).Sact = System.Math.Min(MyW1(nLST).Sact, MyW1(nLST).S)

                        TXT_Swater.text = MyW1(nLST).Swater
                        TXT_Sact.text = MyW1(nLST).Sact
                    End If

                End If
            End If
        End If
        ' Runs on every branch, so the concrete cover always reflects the new W. Invalidate
        ' triggers a repaint of the form's drawing.
        UpdateConcreteCoverSoldierPile(MyW1(nLST))
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Stores the text straight into SP_ClaysM with no further processing. The positive-number
    ''' check was done by the shared TXT_Dwall_Validating handler.
    ''' </summary>
    Private Sub TXT_SP_ClaysM_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_SP_Clays_M.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer

        MyW1(nLST).SP_ClaysM = sender.Text

    End Sub
    ''' <summary>
    ''' ValidateNumber is given the control itself, unlike ValidatePositiveNumber, which takes its
    ''' text.
    ''' </summary>
    Private Sub TXT_TOP_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_Top.Validating
        Try
            ValidateNumber(sender)
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Top elevation is stored as typed. TXT_PassEL_Validating reads TXT_Top directly, so the
    ''' passive-elevation range follows the box contents.
    ''' </summary>
    Private Sub TXT_TOP_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Top.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        MyW1(nLST).Top = sender.Text
    End Sub
    Private Sub TXT_Y_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_Y.Validating
        Try
            ValidateNumber(sender)
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    Private Sub TXT_Y_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Y.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        MyW1(nLST).Y = sender.Text
    End Sub
    ''' <summary>
    ''' Accepts X only inside the project limits shrunk by a margin: 120/12 = 10 ft for unit system
    ''' 1, or 3 m for unit system 2 and higher. For example, with Left = 0 and Right = 100 in
    ''' metric, X must lie in [3, 97], so 98 is rejected.
    ''' </summary>
    Private Sub TXT_Xwall_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_Xwall.Validating
        Try
            ValidateNumber(sender)
            'check the project coordinate next
            'Get the current xwall value
            Dim currentX As Double = sender.text
            Dim MinX As Double
            Dim MaxX As Double
            Dim txtOut As String
            Dim dStr As String
            If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
                MaxX = DesignSections(nSectionCur).ProjectInfo.Right - 120 / 12
                MinX = DesignSections(nSectionCur).ProjectInfo.Left + 120 / 12
                dStr = "10 ft"
            End If
            If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
                MaxX = DesignSections(nSectionCur).ProjectInfo.Right - 3
                MinX = DesignSections(nSectionCur).ProjectInfo.Left + 3
                dStr = "3 m"
            End If
            If (currentX > MaxX Or currentX < MinX) Then
                txtOut = "Wall x must be within " & dStr & " from left and right project limits "
                txtOut = txtOut & "You will have to readjust the project coordinates first to use this xWall."
                ' The user sees the message box first, and the thrown exception then puts the same
                ' text on the error provider and cancels the focus change.
                MsgBox(txtOut, MsgBoxStyle.OkOnly, "DEEP: X Coordinate Outside Range")
                Throw New Exception(txtOut)
            End If

        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    Private Sub TXT_Xwall_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Xwall.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        MyW1(nLST).X = sender.Text
    End Sub
    ''' <summary>
    ''' The cut-off elevation must lie between the wall top and the top minus the wall length. With
    ''' Top = 100 and Lwall = 30 the range is [70, 100], so 65 fails. Non-numeric Top or length text
    ''' makes CDbl throw, and that message is shown instead.
    ''' </summary>
    Private Sub TXT_PassEL_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_PassElev.Validating
        Try
            ValidateNumber(sender)
            Dim testVal As Double = sender.text
            Dim val1 As Double = CDbl(TXT_Top.Text)
            Dim val2 As Double = CDbl(TXT_Lwall.Text)
            'check that this number is between top and tip elevaitons
            If (testVal > val1 Or testVal < (val1 - val2)) Then
                Dim msg As String = "Cut-off passive elevation must be betweeb top and bottom of wall."
                Throw New Exception(msg)
            End If

        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    Private Sub TXT_PassEL_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_PassElev.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        MyW1(nLST).ELpass = sender.Text
    End Sub
    ''' <summary>
    ''' Wall friction must be in [0, 90] degrees. Values above 30 need confirmation through an
    ''' OK/Cancel box.
    ''' </summary>
    Private Sub TXT_DFR_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_DFR.Validating
        Try
            ValidateNumber(sender)

            Dim testA As Double = sender.Text
            If testA < 0 Then Throw New Exception("Enter a positive value")
            If testA > 90 Then Throw New Exception("Must be less than 90 degrees")
            If testA > 30 Then
                Dim msg As String = "Typical wall friction values are smaller than 30 degrees." & vbCrLf
                Dim xres As Integer
                msg = msg & "Do you want to keep this value?"
                xres = MsgBox(msg, MsgBoxStyle.OkCancel, "Unreasonable wall friction angle")
                ' MsgBox returns 1 for OK. On Cancel the text is replaced with 20 and validation
                ' passes, so 20 is the value that proceeds.
                If xres = 1 Then
                    'keep the value
                Else
                    sender.text = 20
                End If
            End If
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only clears the error; the friction value is not written to MyW1 here.
    ''' </summary>
    Private Sub TXT_DFR_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_DFR.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
    End Sub
    ''' <summary>
    ''' Shared by the adhesion and friction percentage boxes. Each must be between 0 and 100
    ''' inclusive.
    ''' </summary>
    Private Sub TXT_DFRP_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_AdhesionPER.Validating, TXT_DFRpercent.Validating
        Try
            ValidateNumber(sender)
            Dim testA As Double = sender.Text
            If testA < 0 Then Throw New Exception("Enter a positive value")
            If testA > 100 Then Throw New Exception("Must be smaller or equal than 100%")
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub

    Private Sub TXT_DFRP_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_AdhesionPER.Validated, TXT_DFRpercent.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
    End Sub

    ''' <summary>
    ''' Shared by both steel-section combos. The designation text is assigned to Beam.DES, and any
    ''' exception from that assignment is shown on the combo rather than propagated.
    ''' </summary>
    Private Sub CBX_STEELSECTION_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_SteelSection.Validated, CBX_SoldierPile1.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        Try
            MyW1(nLST).Beam.DES = txtOut
        Catch ex As Exception
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
        Invalidate()
    End Sub
    Private Sub CBX_STEELSECTION_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CBX_SteelSection.Validating, CBX_SoldierPile1.Validating
        Dim SectionIndex As Integer = 0
        Dim txtOut As String
        Dim PipeIndex As Integer = 0

        Try
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Key value 13 is Enter. Pressing it in either steel combo or the pipe combo rescans the
    ''' designation, mirrors the resulting text into both steel combos and refreshes the concrete
    ''' cover. Any exception stops the remaining steps without a message.
    ''' </summary>
    Private Sub CBX_STEELSECTION_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CBX_SteelSection.KeyDown, CBX_SoldierPile1.KeyDown, CBX_Pipe.KeyDown
        Dim index As Integer
        Dim nset As String
        If (e.KeyValue.ToString = "13") Then
            Try
                nset = sender.text
                Call ScanAndUpdateSoldierPileDesignation(nset, sender)
                CBX_SteelSection.Text = nset
                CBX_SoldierPile1.Text = nset
                index = LST.SelectedIndex()
                UpdateConcreteCoverSoldierPile(MyW1(nLST))
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same update as pressing Enter, but driven by the pipe combo text, with the button as sender.
    ''' </summary>
    Private Sub CBX_STEELPipe_Apply(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Pipe_ApplySection.Click
        Try
            Dim index As Integer
            Dim nset As String = CBX_Pipe.Text
            Call ScanAndUpdateSoldierPileDesignation(nset, sender)
            CBX_SteelSection.Text = nset
            CBX_SoldierPile1.Text = nset
            index = LST.SelectedIndex()
            UpdateConcreteCoverSoldierPile(MyW1(nLST))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the steel-section combo text into both combos. Unlike the pipe and key paths, it
    ''' does not refresh the concrete cover.
    ''' </summary>
    Private Sub CBX_BEam_Apply(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Beam_Reload.Click
        Try
            Dim index As Integer
            Dim nset As String = CBX_SteelSection.Text
            Call ScanAndUpdateSoldierPileDesignation(nset, sender)
            CBX_SteelSection.Text = nset
            CBX_SoldierPile1.Text = nset
            index = LST.SelectedIndex()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_Asp_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_Asp.Validating
        Try
            ValidatePositiveNumber(sender.text)
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    Private Sub TXT_Asp_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Asp.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        ' Area is written directly to Beam.A, bypassing ScanAndUpdateSoldierPileDesignation.
        MyW1(nLST).Beam.A = sender.Text
        Try
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_BFsp_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TXT_Bfsp.Validating
        Try
            ValidatePositiveNumber(sender.text)
        Catch exc As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, exc.Message)
        End Try
    End Sub
    Private Sub TXT_Bfsp_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Bfsp.Validated
        ErrorProvider1.SetError(sender, "")
        Dim txtOut As String = sender.text
        Dim ix As Integer
        ' Flange width is stored first, so AutoDimensionWall sees the new value when
        ' auto-dimensioning is checked.
        MyW1(nLST).Beam.bf = sender.Text
        If CHK_AutoDimension.Checked Then
            AutoDimensionWall(MyW1(nLST).WallType, MyW1(nLST), AskAutoDimensionSpacingB)
        End If


        Me.Invalidate()
    End Sub


#End Region
End Class
