' Checks the numeric entries of the quick-calculation options form with paired WinForms Validating
' and Validated handlers. Each Validating handler runs inside Try, so any exception cancels the
' event, keeps focus on the box and shows the message through ErrorProvider1. The exception can
' come from the shared number checks, from converting the text, or from an explicit range test. A
' Validated handler runs only after validation passes; it clears that message, and some Validated
' handlers also rebalance linked boxes. Some limits are hard and throw, while others only offer a
' recommended value through a Yes/No box and never block; the two stage boxes limit each other and
' the stage count of the current design section.
Imports System.ComponentModel
Partial Public Class FRM_QuickCalcOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validated fires only when Validating was not cancelled, so clearing here removes a message
    ''' left by an earlier failed attempt.
    ''' </summary>
    Private Sub TXT_Pr1_Validated(sender As Object, e As EventArgs) Handles TXT_Pr1.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Validates the start stage as an integer index that cannot pass the end stage box or the last
    ''' stage of the current design section.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(sender As Object, e As CancelEventArgs) Handles TXT_Pr1.Validating
        Try
            ' Any exception raised by this shared check lands in the Catch below, so the box keeps
            ' focus.
            ValidatePositiveNumber(sender)
            ' The late-bound conversion rounds a decimal entry to the nearest integer, so 2.7
            ' becomes 3, and writing it back makes the box show the value that was checked; text
            ' that is not a number throws and is reported like a range error.
            Dim dValue As Integer = sender.Text
            sender.Text = dValue

            ' An empty or non-numeric end stage box makes this conversion throw, so the start
            ' stage cannot be accepted until TXT_Pr2 holds a number.
            Dim dMax As Integer = TXT_Pr2.Text
            ' The upper limit is the smaller of TXT_Pr2 and the last stage index. With TXT_Pr2 at 3
            ' and stages up to index 5, any start stage from 0 to 3 is accepted.
            dMax = Math.Min(dMax, DesignSections(nDesignSection).Stages.GetUpperBound(0))

            Dim dMin As Integer = 0
            ' Both bounds are inclusive: with dMax at 3, the values 0 to 3 pass and 4 is rejected
            ' with a message naming the allowed range.
            If (dValue < dMin) Or (dValue > dMax) Then
                Dim message As String = "Enter a stage between " & dMin & " and " & dMax
                Throw New Exception(message)
            End If
        Catch ex As Exception
            ' Cancelling keeps the caret in the invalid box, and the ErrorProvider icon carries
            ' the reason until a later Validated clears it.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr2_Validated(sender As Object, e As EventArgs) Handles TXT_Pr2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Validates the end stage against the start stage below it and the section's last stage index
    ''' above it.
    ''' </summary>
    Private Sub TXT_Pr2_Validating(sender As Object, e As CancelEventArgs) Handles TXT_Pr2.Validating
        Try
            ValidatePositiveNumber(sender)
            ' Same rounding and write-back as for the start stage, so the box always shows a whole
            ' stage number.
            Dim dValue As Integer = sender.Text
            sender.Text = dValue

            ' The upper limit depends only on the stage array of the current design section, not
            ' on the start stage box.
            Dim dMax As Integer = DesignSections(nDesignSection).Stages.GetUpperBound(0)

            ' The lower limit follows the start stage, and Math.Max keeps it from going below 0;
            ' with TXT_Pr1 at 2 and stages up to index 5, the values 2 to 5 are accepted.
            Dim dMin As Integer = TXT_Pr1.Text
            dMin = Math.Max(0, dMin)

            If (dValue < dMin) Or (dValue > dMax) Then
                Dim message As String = "Enter a stage between " & dMin & " and " & dMax
                Throw New Exception(message)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both trapezoid factor boxes. After either passes, it keeps the two
    ''' triangular-section percentages from reaching 100 by trimming the bottom share. For example,
    ''' a top of 70 and a bottom of 40 give 110, so the bottom becomes 30. A sum of exactly 100 also
    ''' enters the branch but writes back the same bottom value.
    ''' </summary>
    Private Sub TXT_KaTrapezoid_Validated(sender As Object, e As EventArgs) Handles TXT_KaTrapezoid.Validated, TXT_KaTrapezoid2.Validated
        ErrorProvider1.SetError(sender, "")
        Dim dHtopTrap As Double = TXT_HtriangKa.Text
        Dim dHbotTrap As Double = TXT_HtriangBot.Text
        If dHtopTrap + dHbotTrap >= 100 Then
            Dim dHbetweenTrap As Double = 100 - dHtopTrap
            TXT_HtriangBot.Text = dHbetweenTrap
        End If
    End Sub
    Private Sub TXT_KaTrapezoid_Validating(sender As Object, e As CancelEventArgs) Handles TXT_KaTrapezoid.Validating, TXT_KaTrapezoid2.Validating
        Try
            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' The sign check applies only while at least one of the two trapezoid boxes is
            ' enabled; otherwise any number passes.
            If TXT_KaTrapezoid.Enabled Or TXT_KaTrapezoid2.Enabled Then
                If dValue < 0 Then Throw New Exception("Trapezoidal factor must be greater than 0")
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rebalance as for the trapezoid boxes, but here the top share just edited is trimmed
    ''' instead: a top of 70 and a bottom of 40 make the top 60.
    ''' </summary>
    Private Sub TXT_HtriangKa_Validated(sender As Object, e As EventArgs) Handles TXT_HtriangKa.Validated
        ErrorProvider1.SetError(sender, "")
        Dim dHtopTrap As Double = TXT_HtriangKa.Text
        Dim dHbotTrap As Double = TXT_HtriangBot.Text
        If dHtopTrap + dHbotTrap >= 100 Then
            Dim dHbetweenTrap As Double = 100 - dHbotTrap
            TXT_HtriangKa.Text = dHbetweenTrap
        End If
    End Sub
    Private Sub TXT_HtriangKa_Validating(sender As Object, e As CancelEventArgs) Handles TXT_HtriangKa.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            If TXT_HtriangKa.Enabled Then
                ' Inclusive range in percent of excavation height: 0 and 100 pass, while -1 and
                ' 101 are rejected.
                If dValue < 0 Or dValue > 100 Then
                    Dim sError As String = "Triangular section of pressures must be " & vbNewLine
                    sError += "0 and 100 % of excavation height."
                    Throw New Exception(sError)
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_HtriangBot_Validated(sender As Object, e As EventArgs) Handles TXT_HtriangBot.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_HtriangBot_Validating(sender As Object, e As CancelEventArgs) Handles TXT_HtriangBot.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            If TXT_HtriangKa.Enabled Then
                ' Same inclusive 0 to 100 bound as the top share; the combined limit with the top
                ' share is applied only when the top or trapezoid boxes pass validation.
                If dValue < 0 Or dValue > 100 Then
                    Dim sError As String = "Triangular section of pressures must be " & vbNewLine
                    sError += "0 and 100 % of excavation height."
                    Throw New Exception(sError)
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_mCLAY_Validated(sender As Object, e As EventArgs) Handles TXT_mClays.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_mCLAY_Validating(sender As Object, e As CancelEventArgs) Handles TXT_mClays.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            If TXT_mClays.Enabled Then
                ' Three bands: 0 or less is rejected, values above 0 up to and including 0.2 bring
                ' up a prompt, and anything above 0.2 passes silently, so 0.2 itself still
                ' prompts.
                If dValue <= 0 Then
                    Dim sError As String = "Clay pressure multiplier for g x h x m " & vbNewLine
                    sError += "must be greater than 0"
                    Throw New Exception(sError)
                ElseIf (dValue <= 0.2) Then
                    Dim sError As String = "Clay pressure multiplier for g x h x m " & vbNewLine
                    sError += "is typically between 0.2 and 0.4" & vbNewLine
                    sError += "Would you like to use 0.2?"
                    ' Answering No keeps the typed value; either answer lets focus move on,
                    ' because nothing is thrown in this branch.
                    Dim response As Integer = MsgBox(sError, MsgBoxStyle.YesNo, "DEEP: Recommendation")
                    If response = vbYes Then TXT_mClays.Text = 0.2
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both two-step multiplier boxes: negative values are rejected and zero is
    ''' allowed.
    ''' </summary>
    Private Sub TXT_RM1(sender As Object, e As CancelEventArgs) Handles TXT_Drive_TwoStep_RM2.Validating, TXT_Drive_TwoStep_RM1.Validating
        Try
            Dim dot As String
            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            If TXT_mClays.Enabled Then
                If dValue < 0 Then
                    dot = "Multiplier must be 0 or greater"
                    Throw New Exception(dot)
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_KoPass_Validated(sender As Object, e As EventArgs) Handles TXT_KoPass.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_KoPass_Validating(sender As Object, e As CancelEventArgs) Handles TXT_KoPass.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' Only negative values are rejected while the box is enabled, so 0 is accepted.
            If TXT_KoPass.Enabled Then
                If dValue < 0 Then
                    Throw New Exception("Factor must be greater than 0")
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_KpDIV_Validated(sender As Object, e As EventArgs) Handles TXT_KpDiv.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_KpDIV_Validating(sender As Object, e As CancelEventArgs) Handles TXT_KpDiv.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            If TXT_KoPass.Enabled Then
                ' The limit is inclusive: 1 passes and 0.99 is rejected.
                If dValue < 1 Then
                    Throw New Exception("Factor must be greater equal than 1")
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_EQ_P_Validated(sender As Object, e As EventArgs) Handles TXT_EQ_Pbot.Validated, TXT_EQ_Ptop.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' One handler covers both the top and bottom seismic pressure boxes. The check runs whatever
    ''' the enabled state of the box, so any negative value is rejected.
    ''' </summary>
    Private Sub TXT_EQ_P_Validating(sender As Object, e As CancelEventArgs) Handles TXT_EQ_Pbot.Validating, TXT_EQ_Ptop.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            If dValue < 0 Then Throw New Exception("Seismic pressure must be 0 or greater")

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_EQ_Ru_Validated(sender As Object, e As EventArgs) Handles TXT_EQ_Ru.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_EQ_Ru_Validating(sender As Object, e As CancelEventArgs) Handles TXT_EQ_Ru.Validating
        Try

            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' As with the seismic pressures, this applies whether or not the box is enabled; 0
            ' passes and any negative value is rejected.
            If dValue < 0 Then Throw New Exception("Ru must be 0 or greater")

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_SettleDc_Validated(sender As Object, e As EventArgs) Handles TXT_SETTL_DcminF.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_SettleDc_Validating(sender As Object, e As CancelEventArgs) Handles TXT_SETTL_DcminF.Validating
        Try

            ' After the positivity check, the 0.25 to 0.5 band is advice only; declining either
            ' prompt keeps the value and validation still succeeds.
            ValidatePositiveNumber(sender)
            Dim dValue As Double = sender.Text
            Dim nOption As Integer
            'LIMITS: 0.25 , 0.5
            If dValue < 0.25 Then
                Dim sWarning As String = "Concave settlement factor" & vbNewLine
                sWarning += "recommended >= 0.25." & vbNewLine
                sWarning += "Would you like to use 0.25?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_DcminF.Text = 0.25
            End If
            ' Both tests use the value as typed, so replacing the text with 0.25 does not rerun
            ' the upper test, and 0.6 triggers only this second prompt.
            If dValue > 0.5 Then
                Dim sWarning As String = "Concave settlement factor" & vbNewLine
                sWarning += "recommended <= 0.50." & vbNewLine
                sWarning += "Would you like to use 0.50?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_DcminF.Text = 0.5
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_SettleDF_Validated(sender As Object, e As EventArgs) Handles TXT_SETTL_DsF.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_SettleDF_Validating(sender As Object, e As CancelEventArgs) Handles TXT_SETTL_DsF.Validating
        Try

            ValidatePositiveNumber(sender)
            Dim dValue As Double = sender.Text
            Dim nOption As Integer
            'LIMITS:1.2 , 1.5
            If dValue < 1.2 Then
                ' For example, 1.0 brings up the offer of 1.2; answering No keeps 1.0 and lets
                ' focus leave the box.
                Dim sWarning As String = "Sprandel settlement factor" & vbNewLine
                sWarning += "recommended >= 1.2" & vbNewLine
                sWarning += "Would you like to use 1.2?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_DsF.Text = 1.2
            End If
            If dValue > 1.5 Then
                Dim sWarning As String = "Sprandel settlement factor" & vbNewLine
                sWarning += "recommended <= 1.50." & vbNewLine
                sWarning += "Would you like to use 1.50?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_DsF.Text = 1.5
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_SettleiFP_Validated(sender As Object, e As EventArgs) Handles TXT_SETTL_iFP.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_SettleiFP_Validating(sender As Object, e As CancelEventArgs) Handles TXT_SETTL_iFP.Validating
        Try

            ValidatePositiveNumber(sender)
            Dim dValue As Double = sender.Text
            Dim nOption As Integer
            'LIMITS:4,5
            If dValue < 4 Then
                ' The limits 4 and 5 themselves pass silently, while 3.5 or 5.5 brings up the
                ' matching offer.
                Dim sWarning As String = "Inflection point settlement factor" & vbNewLine
                sWarning += "recommended >= 4" & vbNewLine
                sWarning += "Would you like to use 4?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_iFP.Text = 4
            End If
            If dValue > 5 Then
                Dim sWarning As String = "Inflection point settlement factor" & vbNewLine
                sWarning += "recommended <= 5." & vbNewLine
                sWarning += "Would you like to use 5?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_iFP.Text = 5
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_SettleND_Validated(sender As Object, e As EventArgs) Handles TXT_SETTL_nD.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_SettleND_Validating(sender As Object, e As CancelEventArgs) Handles TXT_SETTL_nD.Validating
        Try

            ValidatePositiveNumber(sender)
            Dim dValue As Double = sender.Text
            Dim nOption As Integer
            'LIMITS:5,30
            If dValue < 5 Then
                ' The point count is advisory between 5 and 30 inclusive; 3 offers 5, 40 offers
                ' 30, and either answer lets the value stand or be replaced without blocking.
                Dim sWarning As String = "Number of settelement points" & vbNewLine
                sWarning += "recommended >= 5" & vbNewLine
                sWarning += "Would you like to use 5?"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_nD.Text = 5
            End If
            If dValue > 30 Then
                Dim sWarning As String = "Number of settelement points" & vbNewLine
                sWarning += "recommended <= 30" & vbNewLine
                sWarning += "Would you like to use 30"
                nOption = MsgBox(sWarning, MsgBoxStyle.YesNo, "Warning: Recommendation")
                If nOption = vbYes Then TXT_SETTL_nD.Text = 30
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_mElastic_Validated(sender As Object, e As EventArgs) Handles TXT_mElastic.Validated
        ErrorProvider1.SetError(sender, "")
        TXT_mElastic.Text = sender.text
    End Sub

    Private Sub TXT_mElastic_Validating(sender As Object, e As CancelEventArgs) Handles TXT_mElastic.Validating
        Try
            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' A hard floor: values below 0.5 throw and keep focus, while exactly 0.5 moves on to
            ' the advisory check.
            If dValue < 0.5 Then
                Dim sError As String = "Multiplier of must be greater than 0.5." & vbNewLine
                Throw New Exception(sError)
            End If
            ' Values from 0.5 up to but excluding 1.5 bring up the offer of 1.5; for example, 1.0
            ' prompts, while 1.5 and above pass silently.
            If dValue < 1.5 Then
                Dim sError As String = "Typical multipliers are between 1 and 2." & vbNewLine
                sError += "Conservative assumtpions use 2." & vbNewLine
                sError += "Would you like to use 1.5?"
                Dim nOption As Integer = MsgBox(sError, MsgBoxStyle.YesNo, "DEEP: Recommended Values")
                If nOption = vbYes Then TXT_mElastic.Text = 1.5
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub

    Private Sub TXT_Angle_Validated(sender As Object, e As EventArgs) Handles TXT_STRIP_BETA.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Angle_Validating(sender As Object, e As CancelEventArgs) Handles TXT_STRIP_BETA.Validating
        Try
            Dim message As String
            Dim dMin As Double = 1
            Dim dMax As Double = 89
            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' The lower bound is exclusive and the upper bound inclusive: 1 is rejected, while 1.5
            ' and 89 are accepted and 89.1 is rejected.
            If (dValue <= dMin) Or (dValue > dMax) Then
                message = "NOTE: Angle has to be between " & dMin & " deg " & dMax & " deg"
                ' The message is shown both as a modal box and, through the thrown exception,
                ' beside the field.
                MsgBox(message, MsgBoxStyle.OkOnly, "WARNING: INVALID ANGLE")
                Throw New Exception(message)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub


    Private Sub TXT_Confidence_Validated(sender As Object, e As EventArgs) Handles TXT_Confidence.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Confidence_Validating(sender As Object, e As CancelEventArgs) Handles TXT_Confidence.Validating
        Try
            Dim message As String
            Dim dMin As Double = 1
            Dim dMax As Double = 100
            ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' Same half-open test as the angle: 1 is rejected, 100 is accepted and 100.5 is
            ' rejected.
            If (dValue <= dMin) Or (dValue > dMax) Then
                message = "NOTE: Confidence level must be between " & dMin & " deg " & dMax & " deg"
                MsgBox(message, MsgBoxStyle.OkOnly, "WARNING: INVALID VALUE")
                Throw New Exception(message)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears any error indicator on the iteration-count box once it passes validation.
    ''' </summary>
    Private Sub TXT_Paratie_Niter_Validated(sender As Object, e As EventArgs) Handles TXT_Paratie_Niter.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

End Class
