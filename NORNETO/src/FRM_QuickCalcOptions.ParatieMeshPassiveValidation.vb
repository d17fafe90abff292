' Checks three quick-calculation inputs on this form as focus leaves them: the iteration count,
' the mesh spacing and the maximum passive pressure. Each Validating handler converts the box text
' to a Double and may offer a suggested value in a Yes/No box. A value past a hard limit throws,
' and the handler's own catch cancels the focus change and shows the message through
' ErrorProvider1. Out-of-range mesh spacing only prompts the user. The passive pressure error is
' cleared in its Validated handler, which WinForms raises only when Validating was not cancelled.
Partial Public Class FRM_QuickCalcOptions
    Inherits System.Windows.Forms.Form

    Private Sub TXT_Paratie_Niter_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Paratie_Niter.Validating
        Dim UserVal As Double
        Dim msg As String
        Dim ans As Integer
        Dim minn As Double = 1
        Dim maxn As Double = 400

        Try
            ValidateNumber(sender)


            ' The text is converted to Double implicitly, so text that cannot convert throws and
            ' lands in the catch below.
            UserVal = sender.Text

            ' Values below 20 are only advised against: answering No keeps the typed value, such
            ' as 5, which then passes the range check.
            If UserVal < 20 Then
                msg = "Warning: It is recommended to have use " & vbCrLf
                msg &= "atleast 20 iterations." & vbCrLf
                msg &= "Would you like to use 20?"
                ans = MsgBox(msg, MsgBoxStyle.YesNo, _
                "Note: Recommended min value")
                ' UserVal is updated too, so the range check below tests the accepted 20.
                If ans = MsgBoxResult.Yes Then TXT_Paratie_Niter.Text = 20 : UserVal = 20
            End If


            ' Ranges are checked on the value in use, so 1 itself is rejected: only 2 to 400 pass.
            If UserVal <= minn Or UserVal > maxn Then
                msg = "NOTE: Maximum number of iterations must be between " & minn & " and " & maxn

                MsgBox(msg, MsgBoxStyle.OkOnly, "WARNING: INVALID VALUE")
                Throw New Exception(msg)
            End If


        Catch ex As Exception
            ' Cancelling keeps focus in the box until the value passes.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_DELTAZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Delta.Validating
        Try
            ValidatePositiveNumber(sender)


            Dim UserVal As Double
            Dim minz, maxz, settz As Double

            UserVal = sender.Text
            Dim msg As String
            Dim ans As Integer

            ' Unit system 2 and above uses the tighter range of 0.25 to 1 with 0.5 suggested, and
            ' lower systems use 0.25 to 2 with 1 suggested.
            If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
                minz = 0.25
                maxz = 1
                settz = 0.5
            Else
                minz = 0.25
                maxz = 2
                settz = 1
            End If


            ' Out-of-range spacing only prompts: for example, 3 under the wider range offers 1,
            ' and answering No keeps 3 without cancelling.
            If UserVal < minz Or UserVal > maxz Then
                msg = "Recommended mesh density (also used to subdivide the wall) " & vbCrLf
                msg &= "is between " & minz & " " & MODprojectInfo.GeneralInfo.UnitL & " and " & maxz & " " & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                msg &= "Would you like to use " & settz & " " & MODprojectInfo.GeneralInfo.UnitL & "?"
                ans = MsgBox(msg, MsgBoxStyle.YesNo, "Warning: Possible unreasonable value")
                If ans = MsgBoxResult.Yes Then TXT_Delta.Text = settz


            End If

            ' Clearing here removes any earlier error once the value is accepted.
            ErrorProvider1.SetError(sender, "")

        Catch ex As Exception
            ' This keeps focus in the box and shows the message beside it.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_MaxPassive_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_PassiveMaxPressure.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_MaxPassive_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_PassiveMaxPressure.Validating
        Try
            ValidateNumber(sender)


            Dim UserVal As Double

            UserVal = sender.Text

            ' Only negative values throw, so 0 and above are accepted.
            If UserVal < 0 Then
                Dim msg As String
                msg = "Max passive pressure must be greater than zero." & vbCrLf
                Throw New Exception(msg)
            End If


        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
End Class
