' Provides the seismic-options handlers for this form. It computes Italian DM-08 horizontal and
' vertical seismic coefficients from wall height, design displacement, soil class and several site
' factors. It also refreshes the soil factor S when the soil class changes, and shows or hides the
' zone and soil-category controls for the selected code. Values are read from text boxes by
' implicit Double conversion, passed to MOD_Seismic routines, and written back rounded to three
' decimals. The soil-class handler calls the other-options click handler with e = Nothing, so that
' handler's errors come back to the caller's message box.
Imports System.ComponentModel
Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    Private Sub BTN_R_DM08_ITA_Calc_Clicked(sender As Object, e As System.EventArgs) Handles BTN_R_DM08_Calculate.Click

        ' Set to 1 only for the missing-displacement case, so the Catch can tell that case apart
        ' from conversion or calculation errors.
        Dim ErrorNumber As Integer

        Try

            ' Get data
            Dim S_Hwall As Double = TXT_Hwall.Text
            ' Text is converted implicitly to Double. A blank or non-numeric entry throws here,
            ' and the outer Catch shows the message.
            Dim S_ITAUs As Double = TXT_ITA_Us.Text
            Dim soil As String = LST_EQ_SoilClass.SelectedItem

            ' Check
            If S_ITAUs = 0 Then
                ' The warning is shown here, and the throw then skips the calculation. Because
                ' ErrorNumber is 1, the Catch only moves focus to the displacement box and shows
                ' no second message.
                ErrorNumber = 1
                Dim st As String = "You must specify a design displacement first" & vbCrLf
                st = st & "in order to use the Italian 08 equations."
                MsgBox(st, MsgBoxStyle.OkOnly, "Warning: Data Missing")
                Throw New Exception
            End If

            ' Calc values
            Dim a, b As Double
            ' If either DM-08 routine fails, its factor falls back to 1, so the calculation
            ' continues instead of aborting.
            Try : a = MOD_Seismic.DM08_EQ_a(S_Hwall, MODprojectInfo.GeneralInfo.UnitSystem, soil) : Catch rr As Exception : a = 1 : End Try
            Try : b = MOD_Seismic.DM08_EQ_b(S_ITAUs, MODprojectInfo.GeneralInfo.UnitSystem) : Catch rr As Exception : b = 1 : End Try
            ' Beta is forced to 1 on every DM-08 calculation, the same value CodeOptionsChanged1
            ' enforces for the Italian code.
            TXT_EQ_B.Text = 1

            ' ===============================================================
            Dim A_0, S, S_h As Double
            A_0 = TXT_AxBase.Text
            S = TXT_EQ_S.Text
            S_h = TXT_EQ_St.Text
            Dim I As Double = TXT_EQ_I.Text
            Dim Ax, Ay As Double
            ' Ax and Ay are read before the rounded results overwrite them below. The vertical
            ' ratio therefore comes from the previous values: for example, Ax = 0.1 and Ay = 0.05
            ' give PercVert = 0.5.
            Ax = TXT_Ax.Text
            Ay = TXT_Ay.Text
            Dim PercVert As Double

            ' If we can com[pare the two alpha factors, do it.
            ' Other wise, set to 1 (taken as horizontal)   
            If Ax <> 0 Then
                PercVert = Ay / Ax
            Else
                PercVert = 1
            End If

            ' Calculate basic EQ
            Dim EQ_Value As Double = A_0 * S * S_h * Math.Max(b * a, 0.2) * I
            ' EQ is rounded before R is derived, so R is computed from the rounded value shown to
            ' the user.
            EQ_Value = Math.Round(EQ_Value, 3)
            Dim EQ_Value_v As Double
            EQ_Value_v = EQ_Value * PercVert

            ' Calc R
            Dim S_R As Double
            ' Floating-point division by zero gives Infinity or NaN rather than an exception, so
            ' the next line is what sets R to 1 when EQ is 0.
            Try : S_R = Math.Round(A_0 * S * S_h * I / EQ_Value, 3) : Catch jj As Exception : S_R = 1 : End Try
            If EQ_Value = 0 Then S_R = 1
            TXT_EQ_R.Text = S_R
            '=================================================
            ' Correct and round R and s.f.

            EQ_Value_v = Math.Round(EQ_Value_v, 3)

            ' Round
            TXT_Ax.Text = EQ_Value
            ' Both results are written back, so their ratio stays at PercVert (up to rounding) and
            ' a repeated click keeps the same vertical share.
            TXT_Ay.Text = EQ_Value_v

            ' Alpha factors
            TXT_ITA_bFactor.Text = Math.Round(b, 3)
            TXT_ITA_aFactor.Text = Math.Round(a, 3)

        Catch ex As Exception
            ' Only the deliberate missing-displacement exception gets focus handling; any other
            ' error shows its message.
            If ErrorNumber = 1 Then
                TXT_ITA_Us.Focus()
            Else
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Warning")
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Runs only when code-based accelerations are checked and IsUpdatingB is false, and only after
    ''' the user confirms. It then updates S from the soil-category tags, or from the DM-08 routine
    ''' when code index 1 is selected.
    ''' </summary>
    Private Sub LST_EQ_SoilClass_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles LST_EQ_SoilClass.SelectedValueChanged
        Try
            If CHK_EQ_UseCodeAx.Checked And Not IsUpdatingB Then
                ' Get Ss Factor automatic
                Dim soilClass As String = LST_EQ_SoilClass.SelectedIndex
                If soilClass > 0 Then
                    Dim Msg As String
                    Dim MsgTitle As String
                    If LangNumber = 1 Then
                        MsgTitle = "Avviso: Aggiornare la categoria del sottosuolo?"
                        Msg = "La categoria del sottosuolo è cambiata." & vbCrLf
                        Msg &= "Si desidera aggiornare automaticamente il fattore S?"
                    Else
                        MsgTitle = "Warning: Update Soil Site Factor?"
                        Msg = "Soil type class changed." & vbCrLf
                        Msg &= "Would you like to automatically update the S factor?"
                    End If
                    Dim rs1 As MsgBoxResult = MsgBox(Msg, MsgBoxStyle.YesNo, MsgTitle)

                    If rs1 = MsgBoxResult.Yes Then
                        Dim S_Value As Double
                        Dim EQcode As String = LST_EQ_Code.SelectedIndex
                        Select Case EQcode
                            ' With no code selected, S comes from the Tag of the matching category
                            ' control. An index above 6 matches no case and writes 0.
                            Case "-1"
                                Select Case soilClass
                                    Case "1"
                                        S_Value = S_CatA.Tag
                                    Case "2"
                                        S_Value = S_CatB.Tag
                                    Case "3"
                                        S_Value = S_CatC.Tag
                                    Case "4"
                                        S_Value = S_CatD.Tag
                                    Case "5"
                                        S_Value = S_CatE.Tag
                                    Case "6"
                                        S_Value = S_catF.Tag
                                End Select

                                TXT_EQ_S.Text = S_Value
                            Case "1"
                                ' Passing e = Nothing makes the handler rethrow conversion or
                                ' DM-08 errors, which the Catch below then reports.
                                S_CatOtherOptions_Click(S_CatOtherOptions, Nothing)
                        End Select

                        Dim MsgTitle2 As String
                        If LangNumber = 1 Then
                            MsgTitle2 = "Avviso: Ricalcolo accelerazioni"
                            Msg = "Ricalcolare manualmente le accelerazioni di progetto"
                        Else
                            Msg = "Please recalculate your design accelerations manually."
                            MsgTitle2 = "Warning: Recalculate accelerations"
                        End If
                        ' The reminder is shown for every code index once the user answers Yes;
                        ' the accelerations themselves are not recalculated here.
                        MsgBox(Msg, MsgBoxStyle.OkOnly, MsgTitle2)

                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Warning")
        End Try

    End Sub

    ''' <summary>
    ''' Setup Form according to the selected Codes
    ''' </summary>
    ''' <remarks></remarks>
    Sub CodeOptionsChanged1(ByVal n As Integer)

        ' All flags start False. Only BoolCatButton and BoolZoneOther are set below, so the six
        ' soil categories and Zone1–Zone5 end up hidden and disabled for every n.
        Dim BoolCatA As Boolean
        Dim BoolCatB As Boolean
        Dim BoolCatC As Boolean
        Dim BoolCatD As Boolean
        Dim BoolCatE As Boolean
        Dim BoolCatF As Boolean
        Dim BoolCatButton As Boolean
        Dim BoolZoneOther As Boolean
        Dim BoolZone1 As Boolean
        Dim BoolZone2 As Boolean
        Dim BoolZone3 As Boolean
        Dim BoolZone4 As Boolean
        Dim BoolZone5 As Boolean
        Dim RzoneA, RZoneB, RZoneC, RZoneD, RZoneE As Double
        Dim NameZoneOther, nameCatButton As String
        ' Defaults to 1 so the beta check only triggers after a real value is read from the box.
        Dim FormatCheckBetaOff As Double = 1

        ' Errors in this block are swallowed, and the visibility updates below still run with
        ' whatever flags were set before the failure.
        Try
            nameCatButton = "Other options"
            NameZoneOther = "Other options"
            Select Case n
                Case 1
                    BoolCatButton = True
                    nameCatButton = "Calculate from ITA DM-08, Table 3.2V"
                    BoolZoneOther = True
                    NameZoneOther = "From ITA DM-08 Seimic net"
                    If LangNumber = 1 Then
                        nameCatButton = "Calcola da ITA DM-08, Tabella 3.2V"
                        NameZoneOther = "Da ITA DM-08, Reticolo Sismico"
                    End If
                    ' These values go only into the zone Tags below. For any n other than 1 the
                    ' Tags get 0, and RZoneE is never assigned, so Zone5.Tag is always 0.
                    RzoneA = 0.35
                    RZoneB = 0.25
                    RZoneC = 0.15
                    RZoneD = 0.05

                    FormatCheckBetaOff = TXT_EQ_B.Text
                    ' The warning and reset happen only when beta is not 1, code accelerations are
                    ' checked and code index 1 is selected.
                    If FormatCheckBetaOff <> 1 And CHK_EQ_UseCodeAx.Checked Then
                        If CHK_EQ_UseCodeAx.Checked And LST_EQ_Code.SelectedIndex = 1 Then
                            Dim smes As String = "Warning: Italian Code used. Beta Semirigid changed to 1"
                            If LangNumber = 1 Then
                                smes = "Attenzione: Normativa Italiana in uso. Beta = 1" & vbCrLf
                            End If
                            MsgBox(smes, MsgBoxStyle.OkOnly, "Warning: Code Value Change")
                            TXT_EQ_B.Text = 1
                        End If
                    End If

            End Select
        Catch ex As Exception
        End Try

        '----------------------------------------
        ' Visible and enabled
        '----------------------------------------
        ZoneOther.Visible = BoolZoneOther
        ZoneOther.Enabled = BoolZoneOther
        ZoneOther.Text = NameZoneOther

        Zone1.Tag = RzoneA
        Zone2.Tag = RZoneB
        Zone3.Tag = RZoneC
        Zone4.Tag = RZoneD
        Zone5.Tag = RZoneE

        ' Each soil-category control is shown and enabled together, so a hidden control can never
        ' be selected.
        S_CatA.Enabled = BoolCatA
        S_CatA.Visible = BoolCatA
        S_CatB.Enabled = BoolCatB
        S_CatB.Visible = BoolCatB
        S_CatC.Enabled = BoolCatC
        S_CatC.Visible = BoolCatC
        S_CatD.Enabled = BoolCatD
        S_CatD.Visible = BoolCatD
        S_CatE.Enabled = BoolCatE
        S_CatE.Visible = BoolCatE
        S_catF.Enabled = BoolCatF
        S_catF.Visible = BoolCatF

        ' The category button shows for n = 1 with the DM-08 caption; its click handler computes
        ' S.
        S_CatOtherOptions.Visible = BoolCatButton
        S_CatOtherOptions.Enabled = BoolCatButton
        S_CatOtherOptions.Text = nameCatButton

        Zone1.Visible = BoolZone1
        Zone1.Enabled = BoolZone1
        Zone2.Visible = BoolZone2
        Zone2.Enabled = BoolZone2
        Zone3.Visible = BoolZone3
        Zone3.Enabled = BoolZone3
        Zone4.Visible = BoolZone4
        Zone4.Enabled = BoolZone4
        Zone5.Visible = BoolZone5
        Zone5.Enabled = BoolZone5

        ' The Fo label and box are tied to the DM-08 zone option, because only the DM-08
        ' soil-factor routine reads Fo.
        LAB_Fo.Visible = BoolZoneOther
        TXT_EQ_Fo.Visible = BoolZoneOther

    End Sub

    Private Sub S_CatOtherOptions_Click(sender As Object, e As System.EventArgs) Handles S_CatOtherOptions.Click

        ' Ax and Fo are converted in their own Try, and errors are reported to the user. When e is
        ' Nothing, errors are passed back to the caller instead. This handler is also called
        ' directly from the soil-class change with e = Nothing.
        If CHK_EQ_UseCodeAx.Checked Then
            Dim Ax As Double
            Dim Fo As Double
            Try
                Ax = TXT_AxBase.Text
                Fo = TXT_EQ_Fo.Text
            Catch ex As Exception
                If e Is Nothing Then Throw
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Warning")
                Exit Sub
            End Try

            ' Only code index 1 computes S here; any other index leaves TXT_EQ_S unchanged.
            Dim EQcode As Integer = LST_EQ_Code.SelectedIndex

            Select Case EQcode
                Case 1
                    Try
                        Dim Sitefacto As Double
                        Dim Soilclass As String = LST_EQ_SoilClass.Text
                        ' The soil class is passed as its displayed text, not its index, together
                        ' with Fo and the base acceleration.
                        Sitefacto = MOD_Seismic.DM08_EQ_SsFactor(Soilclass, Fo, Ax)
                        TXT_EQ_S.Text = Math.Round(Sitefacto, 3)
                    Catch ex As Exception
                        If e Is Nothing Then Throw
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Warning")
                    End Try
            End Select

        End If

    End Sub

    Private Sub BTN_ok_Click(sender As Object, e As System.EventArgs) Handles BTN_ok.Click
        ' The form is hidden rather than closed, so the caller can still read GetValues and the
        ' control values after ShowDialog returns.
        GetValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTN_cancel_Click(sender As Object, e As System.EventArgs) Handles BTN_cancel.Click
        ' Cancel leaves GetValues unchanged.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        ' Localizes the form first, then each item of every context menu, keyed by the form's
        ' Name.
        Call MOD_Localization.InitFormLocale(Me)
        ' Init Toolstrips in menus
        For Each t As Windows.Forms.ToolStripItem In CNTM_Abase.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
        For Each t As Windows.Forms.ToolStripItem In CNTM_Importance.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
        For Each t As Windows.Forms.ToolStripItem In CNTM_R.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
        For Each t As Windows.Forms.ToolStripItem In CNTM_S.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
        For Each t As Windows.Forms.ToolStripItem In CNTM_Stopo.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
        For Each t As Windows.Forms.ToolStripItem In CNTM_VmaxByAmax.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
        For Each t As Windows.Forms.ToolStripItem In ContextMenuStrip1.Items : Call MOD_Localization.InitToolMenuItem(t, Name) : Next
    End Sub

    Private Sub TXT_EQ_RU_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_EQ_Ru.Validating

        Try
            ' The entry must be a number from 0 to 1. On failure the error text is attached and
            ' e.Cancel keeps focus in the box.
            MOD_DesignSections.ValidateNumber(TXT_EQ_Ru, 0, 1, " ")
        Catch ex As Exception
            ErrorProvider1.SetError(sender, ex.ToString)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after validation passes, so clearing the error here removes any earlier marker.
    ''' </summary>
    Private Sub TXT_EQ_RU_Validated(sender As System.Object, e As System.EventArgs) Handles TXT_EQ_Ru.Validated
        ' Reset error
        ErrorProvider1.SetError(sender, "")
    End Sub


End Class
