Partial Public Class FRM_Calculations
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The values are read into the section by GetCalcData when OK is pressed, so the boxes are
    ''' only checked here.
    ''' </summary>
    Private Sub TXT_CalcValue_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_STAT_nIter.Validating, TXT_Confidence.Validating, TXT_HtriangBot.Validating, TXT_FSwall.Validating, TXT_ax.Validating, TXT_ay.Validating, TXT_EQ_B.Validating, TXT_EQ_Ptop.Validating, TXT_EQ_Pbot.Validating, TXT_EQ_Ru.Validating, TXT_RED_Toe_FS.Validating, TXT_RED_Toe_DL.Validating
        ' Any exception in this block cancels leaving the box and puts its message on the error
        ' icon. This includes an exception from ValidateNumber or from the text conversion.
        Try
            MOD_DesignSections.ValidateNumber(sender)
            Dim dValue As Double = sender.Text
            ' Checks are chosen by control name, so a box whose name matches no case only has to
            ' convert to a number.
            Select Case sender.Name
                Case "TXT_STAT_nIter"
                    ' Fractions and values below 1 are rejected. For example, 2.5 fails because
                    ' Math.Round gives 2.
                    If dValue < 1 Or dValue <> Math.Round(dValue) Then Throw New Exception("Number of iterations must be an integer of 1 or greater")
                Case "TXT_Confidence"
                    ' The value 1 itself is rejected and 100 is accepted. This check also shows a
                    ' message box before the error icon.
                    If dValue <= 1 Or dValue > 100 Then
                        Dim message As String = "NOTE: Confidence level must be between 1 and 100"
                        MsgBox(message, MsgBoxStyle.OkOnly, "WARNING: INVALID VALUE")
                        Throw New Exception(message)
                    End If
                Case "TXT_HtriangBot"
                    ' The range is enforced only while TXT_HtriangKa is enabled. The drive-method
                    ' option handlers disable it.
                    If TXT_HtriangKa.Enabled Then
                        If dValue < 0 Or dValue > 100 Then
                            Dim sError As String = "Triangular section of pressures must be " & vbNewLine
                            sError += "0 and 100 % of excavation height."
                            Throw New Exception(sError)
                        End If
                    End If
                Case "TXT_ax", "TXT_ay"
                    If dValue < 0 Then Throw New Exception("Seismic acceleration must be 0 or greater")
                Case "TXT_EQ_Ptop", "TXT_EQ_Pbot"
                    If dValue < 0 Then Throw New Exception("Seismic pressure must be 0 or greater")
                Case "TXT_EQ_Ru"
                    If dValue < 0 Then Throw New Exception("Ru must be 0 or greater")
                Case "TXT_FSwall", "TXT_EQ_B", "TXT_RED_Toe_FS", "TXT_RED_Toe_DL"
                    If dValue <= 0 Then Throw New Exception("Value must be greater than 0")
            End Select
        Catch ex As Exception
            ' Cancelling keeps focus in the box until its value passes.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_CalcValue_Validated(sender As Object, e As System.EventArgs) Handles TXT_STAT_nIter.Validated, TXT_Confidence.Validated, TXT_HtriangBot.Validated, TXT_FSwall.Validated, TXT_ax.Validated, TXT_ay.Validated, TXT_EQ_B.Validated, TXT_EQ_Ptop.Validated, TXT_EQ_Pbot.Validated, TXT_EQ_Ru.Validated, TXT_RED_Toe_FS.Validated, TXT_RED_Toe_DL.Validated
        ' Validated runs only after Validating did not cancel, so this clears any earlier error
        ' icon.
        ErrorProvider1.SetError(sender, "")
    End Sub

End Class
