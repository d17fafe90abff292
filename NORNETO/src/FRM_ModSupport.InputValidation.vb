' Checks the support editor's numeric inputs and switches its controls when the support type or
' prestress options change. Each text box has a Validating handler that parses and range-checks
' the entry. On any exception it sets e.Cancel and shows the message through ErrorProvider1. The
' paired Validated handler clears that error once the entry passes. The tieback and strut handlers
' fill CBX_Index from the Tiebacks, HelicalAnchors or Struts arrays and enable or hide controls
' from the current section's unit system, spring setting and wall indexes.
Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

#Region "K validating functions"

   ''' <summary>
   ''' Parses the free length and, for a tieback only, offers to raise a short value to a typical
   ''' minimum: 15 in English units, otherwise 5. For example, 3 with metric units prompts, and Yes
   ''' replaces the text with 5. No is not an error, so the short value stays and the check still
   ''' passes. Only a parse failure cancels validation.
   ''' </summary>
   Private Sub TXT_Lfree_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Lfree.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim Lfree As Double = CDbl(sender.Text)
            Dim str, strTitle As String
            Dim sMsg As Integer
            strTitle = "DeepXcav: Warning"
            ' LangNumber 1 switches both the dialog title and the message text to Italian.
            If (LangNumber = 1) Then strTitle = "ParatiePlus: Avviso"

            If DesignSections(nSectionCur).MyInfo.UnitSystem = enUnitSystem.English Then
                ' The rule applies only when RB_Tieback is checked, so a strut with a short free
                ' length passes without a prompt.
                If Lfree < 15 And RB_Tieback.Checked Then
                    str = "NOTE: Typical Tieback free lengths >= 15 ft " & vbNewLine
                    str = str & "Do you want to use 15 ft?"
                    If (LangNumber = 1) Then
                        str = "Normalmente la lunghezza del trefolo è >= 15 ft." & vbNewLine
                        str &= "Si vuole impostare 15 ft ?"
                    End If
                    sMsg = MsgBox(str, MsgBoxStyle.YesNo, strTitle)
                    If sMsg = MsgBoxResult.Yes Then
                        ' Only the text is rewritten. The local Lfree keeps the typed value, but
                        ' nothing later in this method reads it.
                        sender.Text = 15
                    End If
                End If

            Else
                If Lfree < 5 And RB_Tieback.Checked Then
                    str = "NOTE: Typical Tieback free lengths >= 5 m " & vbNewLine
                    str = str & "Do you want to use 5 m?"
                    If (LangNumber = 1) Then
                        str = "Normalmente la lunghezza del trefolo è >= 5 m." & vbNewLine
                        str &= "Si vuole impostare 5 m ?"
                    End If
                    sMsg = MsgBox(str, MsgBoxStyle.YesNo, strTitle)
                    If sMsg = MsgBoxResult.Yes Then
                        sender.Text = 5
                    End If
                End If
            End If
        Catch excp As Exception
            ' Cancelling keeps focus in the box and suppresses Validated, so the error icon stays
            ' until a valid value is entered.
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
   End Sub
   Private Sub TXT_Lfix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Lfix.Validated
      ' Runs only after Validating finishes without cancelling, so it removes any error left from
      ' an earlier failed attempt.
      ErrorProvider1.SetError(sender, "")
   End Sub
   ''' <summary>
   ''' Does the same as the free-length check, but for the fixed length, with the same thresholds of
   ''' 15 in English units and 5 otherwise. The dialog here is shown without a caption argument, so
   ''' strTitle is built but not passed.
   ''' </summary>
   Private Sub TXT_Lfix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Lfix.Validating
      Try
         ValidatePositiveNumber(sender)
         Dim LFix As Double = CDbl(sender.Text)
        Dim str, strTitle As String
        Dim sMsg As Integer
        strTitle = "DeepXcav: Warning"
        If (LangNumber = 1) Then strTitle = "ParatiePlus: Avviso"
         If DesignSections(nSectionCur).MyInfo.UnitSystem = enUnitSystem.English Then
            If Lfix < 15 And RB_Tieback.Checked Then
                str = "NOTE: Typical Tieback fixed lengths >= 15 ft " & vbNewLine
                str = str & "Do you want to use 15 ft?"
                If (LangNumber = 1) Then
                    str = "Normalmente la lunghezza del bulbo è >= 15 ft" & vbNewLine
                    str &= "Si vuole impostare 15 ft ?"
                End If
                sMsg = MsgBox(str, MsgBoxStyle.YesNo)
                If sMsg = MsgBoxResult.Yes Then
                    sender.Text = 15
                End If
            End If
         Else
            If Lfix < 5 And RB_Tieback.Checked Then
                str = "NOTE: Typical Tieback fixed lengths >= 5 m " & vbNewLine
                str = str & "Do you want to use 5 m?"
                If (LangNumber = 1) Then
                    str = "Normalmente la lunghezza del bulbo è >= 5 m." & vbNewLine
                    str &= "Si vuole impostare 5 m ?"
                End If
                sMsg = MsgBox(str, MsgBoxStyle.YesNo)
                If sMsg = MsgBoxResult.Yes Then
                    sender.Text = 5
                End If
            End If
         End If
      Catch excp As Exception
         e.Cancel = True
         ErrorProvider1.SetError(sender, excp.Message)
      End Try
   End Sub
   ''' <summary>
   ''' One Validated handler serves all three stiffness boxes, so adding a box to the Handles lists
   ''' here and in TXT_K_Validating gives it the same behaviour.
   ''' </summary>
   Private Sub TXT_K_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_K.Validated, TXT_Krot.Validated, TXT_ELPL_Stiff.Validated
      ErrorProvider1.SetError(sender, "")
   End Sub
   ''' <summary>
   ''' Accepts zero or any positive stiffness. The general number check runs first, then the sign is
   ''' tested, so 0 passes and -1 is rejected with the thrown message.
   ''' </summary>
   Private Sub TXT_K_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_K.Validating, TXT_Krot.Validating, TXT_ELPL_Stiff.Validating
      Try
         ValidateNumber(sender)
         Dim K As Double = CDbl(sender.Text)
         If K < 0 Then Throw New System.Exception("0 or positive number required.")
      Catch excp As Exception
         e.Cancel = True
         ErrorProvider1.SetError(sender, excp.Message)
      End Try
   End Sub
#End Region
   Private Sub TXT_Prestress_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Prestress.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Only checks that the prestress parses as a number. No sign or range limit is applied, so
    ''' negative values pass.
    ''' </summary>
    Private Sub TXT_Prestress_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Prestress.Validating
        Try
            ValidateNumber(sender)
            Dim Prestress As Double = CDbl(sender.Text)
        Catch excp As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
    End Sub

    Private Sub TXT_Pr1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr1.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Checks the first stage box. The value is converted with CInt and written back, so a decimal
    ''' entry is rounded to a whole stage (for example 2.7 becomes 3). It must then lie between 0
    ''' and the smaller of the second stage box and the section's stage count.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr1.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim val As Integer = CInt(sender.Text)
            sender.Text = val

            Dim sMsg As String
            ' CInt on TXT_Pr2 can throw if that box does not hold a number, and the Catch then
            ' blocks leaving this box as well.
            Dim minSP As Integer = CInt(TXT_Pr2.Text)
            ' minSP ends up as the upper limit and MaxSP as the lower one. Example: end stage 3
            ' and Nstages 6 accept 0 to 3.
            minSP = Math.Min(minSP, DesignSections(nSectionCur).Nstages)

            Dim MaxSP As Integer = 0
            If (val < MaxSP) Or (val > minSP) Then
                sMsg = "Enter a stage between " & MaxSP & " and " & minSP

                Throw New System.Exception(sMsg)
            End If
        Catch excp As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
    End Sub

    Private Sub TXT_Pr2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr2.Validating
        Try
            ' Checks the second stage box in the same way as the first. Here the value must lie
            ' from the first stage box, floored at 0, up to Nstages. For example, Pr1 = 2 and
            ' Nstages = 6 accept 2 to 6.
            ValidatePositiveNumber(sender)
            Dim val As Integer = CInt(sender.Text)
            sender.Text = val

            Dim sMsg As String
            Dim maxSP As Integer = DesignSections(nSectionCur).Nstages
            Dim minSP As Integer = CInt(TXT_Pr1.Text)
            ' Math.Max keeps the lower bound from going negative even if TXT_Pr1 holds a negative
            ' whole number.
            minSP = Math.Max(0, minSP)

            If (val < minSP) Or (val > maxSP) Then
                sMsg = "Enter a stage between " & minSP & " and " & maxSP

                Throw New System.Exception(sMsg)
            End If
        Catch excp As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
    End Sub

    Private Sub TXT_LuH_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_LuH.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' The horizontal and vertical unbraced lengths only need to parse as positive numbers. The
    ''' parsed value is not kept, and any exception from the helper or CDbl cancels validation.
    ''' </summary>
    Private Sub TXT_LuH_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_LuH.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim LuH As Double = CDbl(sender.Text)
        Catch excp As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
    End Sub

    Private Sub TXT_LuV_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_LuV.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_LuV_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_LuV.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim LuV As Double = CDbl(sender.Text)
        Catch excp As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
    End Sub

    Private Sub TXT_Angle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Angle.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Checks the support angle in degrees in stages. Values outside -269 to 360 are rejected
    ''' outright. On a wall that is not vertical, exactly 90, 270 or -90 is rejected. Angles inside
    ''' the open bands 80 to 100, -100 to -80 and 260 to 280 ask for confirmation.
    ''' </summary>
    Private Sub TXT_Angle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Angle.Validating
        Dim Angle As Double
        Dim sMsg As String
        Dim n As Integer
        Dim AngleMin As Double = -269, AngleMax As Double = 360
        Try
            ValidateNumber(sender)
            Angle = CDbl(sender.Text)

            If Angle < AngleMin Or Angle > AngleMax Then
                sMsg = "NOTE: Angle has to be between " & AngleMin & " deg " & AngleMax & " deg"
                ' The message box tells the user at once, and the throw then makes the Catch
                ' cancel validation and set the error icon with the same text.
                MsgBox(sMsg, MsgBoxStyle.OkOnly, "DEEP: INVALID ANGLE")
                Throw New System.Exception(sMsg)
            End If

            'If the wall is vertical, no need to estimate angle, ... 160806
            If DesignSections(nSectionCur).MyWall(DesignSections(nSectionCur).Supports(MySPindexNew).WallIndex).WallType <> uiWallType.wVertical Then
                ' Only these three exact values count as vertical, so 89.9 is not rejected here
                ' but is caught by the near-vertical prompt below.
                If Angle = 90 Or Angle = 270 Or Angle = -90 Then
                    sMsg = "NOTE: Support is vertical!"
                    MsgBox(sMsg, MsgBoxStyle.OkOnly, "DEEP: INVALID ANGLE")
                    Throw New System.Exception(sMsg)
                End If
            End If

            ' OkCancel returns 1 for OK, so any other answer throws and the field stays in error.
            ' For example, 85 with Cancel is rejected, while 85 with OK is kept. A vertical wall
            ' with exactly 90 also reaches this prompt.
            If Angle < 100 And Angle > 80 Then
                sMsg = "NOTE: Support is nearly vertical!" & vbCrLf
                sMsg = sMsg & "Do you want to keep this value?"
                n = (MsgBox(sMsg, MsgBoxStyle.OkCancel, "DEEP: NEAR VERTICAL ANGLE"))
                If n <> 1 Then Throw New System.Exception("NEAR VERTICAL ANGLE")
            End If

            If Angle > -100 And Angle < -80 Then
                sMsg = "NOTE: Support is nearly vertical!" & vbCrLf
                sMsg = sMsg & "Do you want to keep this value?"
                n = (MsgBox(sMsg, MsgBoxStyle.OkCancel, "DEEP: NEAR VERTICAL ANGLE"))
                If n <> 1 Then Throw New System.Exception("NEAR VERTICAL ANGLE")
            End If

            If Angle < 280 And Angle > 260 Then
                sMsg = "NOTE: Support is nearly vertical!" & vbCrLf
                sMsg = sMsg & "Do you want to keep this value?"
                n = (MsgBox(sMsg, MsgBoxStyle.OkCancel, "DEEP: NEAR VERTICAL ANGLE"))
                If n <> 1 Then Throw New System.Exception("NEAR VERTICAL ANGLE")
            End If

        Catch excp As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, excp.Message)
        End Try
    End Sub

    Private Sub TXT_Rfix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Rfix.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Checks the effective percentage of the fixed length. Negative values are rejected. Values
    ''' above 100 or below 25 are accepted, but the user is offered the nearest limit: 120 offers
    ''' 100, and 10 offers 25.
    ''' </summary>
    Private Sub TXT_Rfix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Rfix.Validating
        Dim Rfix As Double

                Dim sMsg As String

                '=========================IMPOSTO SEMPRE RFIX COME % IN METRICO
                Dim RfixMin As Double = 25.0, RfixMax As Double = 100, RfixZero As Double = 0

                Try
                    ValidateNumber(sender)
                    Rfix = CDbl(sender.Text)

                    If Rfix < RfixZero Then
                        sMsg = "Note: effective percent of fixed length must be >" & RfixZero & " % of Lfix"
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, "Warning: Invalid Value")
                        Throw New System.Exception(sMsg)
                    End If
                    If Rfix > RfixMax Then
                        sMsg = "Typical effectiveness values between " & RfixMin & "% and " & RfixMax & vbCrLf
                        sMsg = sMsg & "Would you like to use " & RfixMax & "%?"

                        Dim n As Integer = (MsgBox(sMsg, MsgBoxStyle.YesNo, "Note: Possible unreasonable values"))
                        ' After Yes only the text changes. Rfix keeps the typed value, so a value
                        ' over 100 cannot also trigger the below-25 prompt.
                        If n = MsgBoxResult.Yes Then sender.text = RfixMax
                    End If

                    If Rfix < RfixMin Then
                        sMsg = "Typical effectiveness values between " & RfixMin & "% and " & RfixMax & vbCrLf
                        sMsg = sMsg & "Would you like to use " & RfixMin & "%?"
                        Dim n As Integer = (MsgBox(sMsg, MsgBoxStyle.YesNo, "Note: Possible unreasonable values"))
                        If n = MsgBoxResult.Yes Then sender.text = RfixMin
                    End If

                Catch excp As Exception
                    e.Cancel = True
                    ErrorProvider1.SetError(sender, excp.Message)
                End Try


    End Sub
   ''' <summary>
   ''' One Validated handler clears the error for both the slab load box and the thermal box. Each
   ''' box has its own Validating handler, and both only require a parsable number.
   ''' </summary>
   Private Sub TXT_wL_e_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_LLslab.Validated, TXT_ThermalE.Validated
      ErrorProvider1.SetError(sender, "")
   End Sub

   Private Sub TXT_wL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_LLslab.Validating
      Try
         ValidateNumber(sender)
         Dim wL As Double = CDbl(sender.Text)
      Catch excp As Exception
         e.Cancel = True
         ErrorProvider1.SetError(sender, excp.Message)
      End Try
   End Sub
   Private Sub TXT_thermal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_ThermalE.Validating
      Try
         ValidateNumber(sender)
         Dim alpha As Double = CDbl(sender.Text)
      Catch excp As Exception
         e.Cancel = True
         ErrorProvider1.SetError(sender, excp.Message)
      End Try
   End Sub
   ''' <summary>
   ''' The prestress group is enabled only for an active support that is not fixed. Unchecking also
   ''' clears CHK_AdjustPrestress, whose handler then disables TXT_Prestress, so no prestress edit
   ''' remains open.
   ''' </summary>
   Private Sub CHK_Active_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Active.CheckedChanged
      If CHK_Active.Checked Then
         If Not RB_Fixed.Checked Then
            GRB_PrestressOptions.Enabled = True
            GRB_PrestressOptions.Enabled = True
         End If
      Else
         GRB_PrestressOptions.Enabled = False
         GRB_PrestressOptions.Enabled = False
         CHK_AdjustPrestress.Checked = False
      End If
   End Sub
   Private Sub CHK_AdjustPrestress_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_AdjustPrestress.CheckedChanged
      If CHK_AdjustPrestress.Checked Then
         TXT_Prestress.Enabled = True
      Else
         TXT_Prestress.Enabled = False
      End If
   End Sub


   ''' <summary>
   ''' When the tieback type is selected, this fills CBX_Index with the anchor names and configures
   ''' the controls for anchors. The helical option is offered only when EnableHelicalAnchors is
   ''' set. When it is set and CHK_IsHelical is checked, the list comes from HelicalAnchors instead
   ''' of Tiebacks. When the button is cleared, the Rfix fields and the helical check box are
   ''' hidden.
   ''' </summary>
   Private Sub RB_Tieback_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Tieback.CheckedChanged
      If RB_Tieback.Checked Then
         CBX_Index.Items.Clear()
            If EnableHelicalAnchors = True Then
                CHK_IsHelical.Enabled = True
            Else
                CHK_IsHelical.Enabled = False
            End If

            ' ShowStrutSlabBoxes is called with all flags False for tiebacks, while the strut
            ' branch passes True, False, True, False.
            ShowStrutSlabBoxes(False, False, False, False)

            Try
                Dim sTieName As String
                Dim MaxSP As Integer, cont As Integer

                If EnableHelicalAnchors = False Then
                    MaxSP = Tiebacks.GetUpperBound(0)
                    For cont = 0 To MaxSP
                        CBX_Index.Items.Add(Tiebacks(cont).Name)
                    Next
                Else
                    If CHK_IsHelical.Checked Then
                        'helical
                        MaxSP = HelicalAnchors.GetUpperBound(0)
                        For cont = 0 To MaxSP
                            CBX_Index.Items.Add(HelicalAnchors(cont).Name)
                        Next
                    Else
                        MaxSP = Tiebacks.GetUpperBound(0)
                        For cont = 0 To MaxSP
                            sTieName = Tiebacks(cont).Name
                            ' Blank tieback names are filled in as "Anchor" plus the array index,
                            ' for example "Anchor 2". This happens only on this branch, so the
                            ' plain branch above lists blank names as they are.
                            If sTieName = "" Then
                                Tiebacks(cont).Name = "Anchor " & cont
                            End If
                            CBX_Index.Items.Add(Tiebacks(cont).Name)
                        Next
                    End If
                    CHK_IsHelical.Visible = True
                End If

                ' Restores the previous selection when its index still exists in the new list.
                ' Otherwise the first entry is selected, which assumes the list is not empty.
                If MySPIndex <= MaxSP Then
                    CBX_Index.SelectedIndex = MySPIndex
                Else
                    CBX_Index.SelectedIndex = 0
                End If
                EnableGRBoxes(False)
                ' The X box shows the right edge of the support's wall, its X plus its width W.
                TXT_X.Text = CStr(DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W) 'X
                TXT_Lfix.Enabled = True
                TXT_Lfree.Enabled = True
                CBX_Index.Enabled = True
                CHK_NonLinear.Enabled = False
                TXT_Angle.Enabled = True
                TXT_LLslab.Enabled = False
                GRB_Unbraced.Enabled = False
                CHK_UserUnbraced.Checked = False
                CHK_UserUnbraced.Enabled = False
                TXT_LLslab.Enabled = False
                TXT_K.Enabled = False
                RBTN_EditSection.Enabled = True
                GRB_PrestressOptions.Enabled = True

                ' The Rfix fields are shown only when the first stage uses springs.
                If DesignSections(nSectionCur).Stages(0).UseSprings Then
                    LAB_Rfix1.Visible = True
                    LAB_Rfix2.Visible = True
                    TXT_Rfix.Visible = True
                Else
                    LAB_Rfix1.Visible = False
                    LAB_Rfix2.Visible = False
                    TXT_Rfix.Visible = False
                End If

            Catch ex As Exception 'ClassExceptions
                ' Any failure while filling or configuring unchecks the tieback button. That
                ' raises this handler again and runs the Else branch, which hides the Rfix and
                ' helical controls.
                RB_Tieback.Checked = False
            End Try
            CHK_AutoLength.Enabled = False
            GroupBox1.Enabled = False

            If DesignSections(nSectionCur).UseRightWall Then
                ' A support is two-sided when both wall indexes are set and differ. Then the fixed
                ' length is disabled and the Rfix fields are hidden, overriding the spring-based
                ' choice above. When both indexes point to the same wall, the fixed length stays
                ' editable.
                If (MySP.WallIndexEnd >= 0) And (MySP.WallIndex >= 0) Then  'two sided
                    If MySP.WallIndex = MySP.WallIndexEnd Then
                        TXT_Lfix.Enabled = True
                    Else
                        TXT_Lfix.Enabled = False
                        LAB_Rfix1.Visible = False
                        LAB_Rfix2.Visible = False
                        TXT_Rfix.Visible = False
                    End If
                Else
                    TXT_Lfix.Enabled = True
                End If
            Else
                TXT_Lfix.Enabled = True
            End If

            SLAB_EffectI.Enabled = False
            DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled

            ' The first argument of DisableNotApplicableItemsForTwoWalls is 0 here and 1 in the
            ' strut handler.
            DisableNotApplicableItemsForTwoWalls(0, MySP)
        Else
            LAB_Rfix1.Visible = False
            LAB_Rfix2.Visible = False
            TXT_Rfix.Visible = False
            CHK_IsHelical.Enabled = False
            CHK_IsHelical.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' When the strut type is selected, this fills CBX_Index from Struts and configures the
    ''' controls for struts. The fixed length and angle are disabled, and the unbraced-length
    ''' controls are enabled. Clearing the button only hides CHK_AllowTension.
    ''' </summary>
    Private Sub RB_Strut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Strut.CheckedChanged
        Dim MaxSP As Integer, cont As Integer
        Dim bShowFactors As Boolean = False
        If RB_Strut.Checked Then

            CHK_AllowTension.Visible = True
            ShowStrutSlabBoxes(True, False, True, False)

            CBX_Index.Items.Clear()
            Try 'ClassExceptions
                MaxSP = Struts.GetUpperBound(0)
                For cont = 0 To MaxSP
                    CBX_Index.Items.Add(Struts(cont).Name)
                Next

                If MySPIndex <= MaxSP Then
                    CBX_Index.SelectedIndex = MySPIndex
                Else
                    CBX_Index.SelectedIndex = 0
                End If

                EnableGRBoxes(False)
                TXT_X.Text = CStr(DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W)
                TXT_Lfix.Enabled = False
                TXT_Lfree.Enabled = True
                CBX_Index.Enabled = True
                CHK_NonLinear.Enabled = False
                TXT_Angle.Enabled = False
                TXT_LLslab.Enabled = False
                GRB_Unbraced.Enabled = True
                Label21.Visible = True
                TXT_LuH.Visible = True
                LAB_L9.Visible = True
                CHK_UserUnbraced.Enabled = True
                TXT_LLslab.Enabled = False
                TXT_K.Enabled = False
                RBTN_EditSection.Enabled = True

                GRB_PrestressOptions.Enabled = True

                ' The Rfix factors are shown only with springs and only for a one-wall support.
                ' That is either a section without a right wall, or a current support whose
                ' WallIndexEnd is negative.
                If DesignSections(nSectionCur).Stages(0).UseSprings Then
                    If Not DesignSections(nSectionCur).UseRightWall Then
                        bShowFactors = True
                    Else

                        If DesignSections(nSectionCur).Supports(MySPindexNew).WallIndexEnd < 0 Then
                            bShowFactors = True
                        End If

                    End If
                Else
                    bShowFactors = False
                End If

                CHK_AutoLength.Visible = True
                GroupBox1.Enabled = False
                If DesignSections(nSectionCur).UseRightWall Then
                    ' A strut spanning two different walls hides CHK_AutoLength. It enables
                    ' GroupBox1 only when the first stage uses springs. In every other case
                    ' GroupBox1 stays disabled.
                    If (MySP.WallIndexEnd >= 0) And (MySP.WallIndex >= 0) Then  'two sided
                        If MySP.WallIndex <> MySP.WallIndexEnd Then
                            CHK_AutoLength.Visible = False
                            If DesignSections(nSectionCur).Stages(0).UseSprings Then GroupBox1.Enabled = True
                        End If
                    End If
                End If

                LAB_Rfix1.Visible = bShowFactors
                LAB_Rfix2.Visible = bShowFactors
                TXT_Rfix.Visible = bShowFactors

                SLAB_EffectI.Enabled = False
                DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled

                DisableNotApplicableItemsForTwoWalls(1, MySP)

            Catch ex As Exception 'ClassExceptions
                ' A failure unchecks the strut button. That re-enters this handler and runs the
                ' Else branch, which hides CHK_AllowTension.
                RB_Strut.Checked = False
            End Try
            ' Runs after both success and failure, so the angle box is always disabled once strut
            ' is selected.
            TXT_Angle.Enabled = False

        Else
            CHK_AllowTension.Visible = False

        End If
    End Sub
End Class
