' Checks the numeric entries of the building wizard as the user leaves each text box, and shows or
' clears a per-box error marker through ErrorProvider1. A box's Validating handler runs first. It
' calls ValidateNumber or ValidatePositiveNumber, converts the text to a number and applies that
' field's range rule. Any exception cancels the focus change and puts the exception message on the
' box. When Validating is not cancelled, the box's Validated handler, where one exists, runs next
' and clears that message; for floor and column counts it also rewrites the text as a whole
' number. Handlers reach the box through late binding on sender, so every sender must expose a
' Text property.
Imports System.ComponentModel

Partial Public Class FRM_BuildingWiz
    Inherits System.Windows.Forms.Form

#Region " Code Added by Project Converter "

#End Region

#Region "validate contents of TEXT - added after conversion"
    'The same text validating code is called for many text boxes
    'To handle the call to the validation routine we use "event" routines which are associated
    'with more than one event.

    Private Sub TXT_GradeEL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_GradeEL.Validated
        ' Runs only after TXT_Grade_Validating did not cancel, so any message left by an earlier
        ' failed entry is removed here.
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_nF_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_nFL.Validated, TXT_nFLbase.Validated, TXT_nCOLx.Validated, TXT_nCOLy.Validated

        ' Clearing comes first so the marker goes away even when the rewrite below fails.
        ErrorProvider1.SetError(sender, "")

        'This code forces whole numbers to be of the format nn by attempting to
        'change the text e.g, try converting 1 to 1. strips leading zeros
        Dim V As Integer

        ' A text that CInt cannot convert, or one beyond Integer range, raises here; the empty
        ' Catch then leaves the text exactly as typed.
        Try
            ' CInt rounds a fractional text to the nearest whole number, with halves going to the
            ' even one: "007" becomes 7, "2.5" becomes 2 and "3.5" becomes 4.
            V = CInt(sender.Text)
            ' Assigning the Integer back through late binding turns it into its plain string form,
            ' so the box then shows the rounded count.
            sender.Text = V
        Catch ex As Exception

        End Try

    End Sub
    Private Sub TXT_Xwidth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Xwidth.Validated, TXT_Ywidth.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_LL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_DLbas.Validated, TXT_DLsup.Validated, TXT_LLbas.Validated, TXT_LLsup.Validated
        ErrorProvider1.SetError(sender, "")

    End Sub
    ''' <summary>
    ''' Its Handles list holds the same boxes as TXT_A_DENS_Validating; a box added to one list and
    ''' not the other would keep a stale error marker or lose its range check.
    ''' </summary>
    Private Sub TXT_A_DENS_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
         TXT_ColSec_A.Validated, TXT_COL_DENS.Validated, TXT_WI_Dens.Validated, _
          TXT_WB_Dens.Validated, TXT_WS_Dens.Validated, TXT_FLB_A.Validated, TXT_FLB_DENS.Validated, TXT_GRB_A.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Clears markers for the same section and footing sizes that TXT_FLB_Bx_Validating,
    ''' TXT_FootBX_Validating and TXT_GRB_Bx_Validating check.
    ''' </summary>
    Private Sub TXT_BX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
         TXT_ColSec_Bx.Validated, TXT_ColSec_By.Validated, TXT_ColSec_R.Validated, _
          TXT_GRB_Bx.Validated, TXT_GRB_By.Validated, TXT_FootBx.Validated, TXT_FootBy.Validated, _
          TXT_FLB_Bx.Validated, TXT_FLB_By.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_T_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
      TXT_FootT.Validated, TXT_BaseSlabT.Validated, TXT_FloorT.Validated, TXT_FloorTbas.Validated, _
       TXT_Twall_BAS.Validated, TXT_Twall_SUP.Validated, TXT_Twall_INT.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_PER_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    TXT_WI_PerOpen.Validated, TXT_WS_PerOpen.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub
#End Region

#Region "validate contents of TEXT - original pre-conversion code"

    ''' <summary>
    ''' Origin coordinates have no range rule of their own beyond ValidateNumber and the conversion,
    ''' so negative values pass.
    ''' </summary>
    Private Sub TXT_X_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xo.Validating
        Try
            ValidateNumber(sender)
            ' The conversion is itself a check: text that cannot become a Double throws, and the
            ' Catch handles it like a broken rule.
            Dim V As Double = sender.Text
        Catch ex As Exception
            ' Setting Cancel keeps focus in the box until the entry is fixed. The message shown
            ' comes from whichever step threw: ValidateNumber, the conversion or a range rule.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Y_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Yo.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Both heights go through the stricter ValidatePositiveNumber instead of ValidateNumber.
    ''' </summary>
    Private Sub TXT_H_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Hb.Validating, TXT_H.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim V As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Grade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_GradeEL.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try
    End Sub
    Private Sub TXT_nF_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_nFL.Validating, TXT_nFLbase.Validating

        Try
            ValidateNumber(sender)
            Dim VAL As Double = sender.Text
            ' Zero floors passes. A fraction such as 1.5 also passes here, and TXT_nF_Validated
            ' then rewrites it as 2.
            If VAL < 0 Then Throw New Exception("Numnber of floors must be 0 or greater")


        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Xwidth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xwidth.Validating, TXT_Ywidth.Validating

        Try
            ' Widths rely only on ValidatePositiveNumber and the conversion, with no upper limit.
            ValidatePositiveNumber(sender)
            Dim VAL As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_nCOL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_nCOLx.Validating, TXT_nCOLy.Validating

        Try
            ValidatePositiveNumber(sender)
            Dim V As Double = sender.Text
            ' Example: "1" and "1.9" both fail this rule, while "2.4" passes and TXT_nF_Validated
            ' then rounds it to 2.
            If V < 2 Then Throw New Exception("Number of columns must be 2 or greater")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try

    End Sub
    Private Sub TXT_LL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_LLbas.Validating, TXT_DLbas.Validating, TXT_LLsup.Validating, TXT_DLsup.Validating

        Try

            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' Only negative loads are rejected; an entry of 0 passes this rule.
            If V < 0 Then Throw New Exception("Load must be greater than 0")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Tfloor_Validating(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs) _
     Handles TXT_FloorTbas.Validating, TXT_BaseSlabT.Validating, TXT_FloorT.Validating
        Try
            ' Floor and slab thicknesses use ValidatePositiveNumber, while footing and wall
            ' thicknesses use ValidateNumber plus a test for negatives.
            ValidatePositiveNumber(sender)
            Dim VAL As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FLB_Bx_Validating(ByVal sender As Object, _
                                 ByVal e As System.ComponentModel.CancelEventArgs) _
                                 Handles TXT_FLB_By.Validating, TXT_FLB_Bx.Validating, _
                                 TXT_ColSec_By.Validating, TXT_ColSec_Bx.Validating, TXT_ColSec_R.Validating
        Try
            ' Beam and column section sizes have no range rule here beyond ValidatePositiveNumber
            ' and the conversion.
            ValidatePositiveNumber(sender)
            Dim VAL As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_A_DENS_Validating(ByVal sender As Object, _
                                    ByVal e As System.ComponentModel.CancelEventArgs) _
                                    Handles TXT_COL_DENS.Validating, TXT_FLB_DENS.Validating, _
                                    TXT_FLB_A.Validating, TXT_ColSec_A.Validating, _
                                     TXT_WS_Dens.Validating, TXT_WB_Dens.Validating, _
                                     TXT_WI_Dens.Validating, TXT_GRB_A.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' Only values below zero are rejected, so 0 passes for every area and density in the
            ' Handles list.
            If V < 0 Then Throw New Exception("Value must be greater than 0")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FootBX_Validating(ByVal sender As Object, _
                                 ByVal e As System.ComponentModel.CancelEventArgs) _
                                 Handles TXT_FootBy.Validating, TXT_FootBx.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' Footing plan sizes accept 0 and reject only negative values.
            If V < 0 Then Throw New Exception("Value must be greater than 0")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FootT_Validating(ByVal sender As Object, _
                                 ByVal e As System.ComponentModel.CancelEventArgs) _
                                 Handles TXT_FootT.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' A thickness of exactly 0 passes this rule.
            If V < 0 Then Throw New Exception("Footing thickness must be greater or equal to 0")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_GRB_Bx_Validating(ByVal sender As Object, _
                                     ByVal e As System.ComponentModel.CancelEventArgs) _
                                     Handles TXT_GRB_By.Validating, TXT_GRB_Bx.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' The same test as the footing sizes: 0 passes and negatives fail.
            If V < 0 Then Throw New Exception("Value must be greater than 0")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_WALL_T_Validating(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs) _
     Handles TXT_Twall_BAS.Validating, TXT_Twall_INT.Validating, TXT_Twall_SUP.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' Applies to all three wall groups alike; 0 passes.
            If V < 0 Then Throw New Exception("Wall thickness must be 0 or greater")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PERCENT_Validating(ByVal sender As Object, _
                                     ByVal e As System.ComponentModel.CancelEventArgs) _
                                         Handles TXT_WS_PerOpen.Validating, TXT_WI_PerOpen.Validating
        Try
            ValidateNumber(sender)
            Dim V As Double = sender.Text
            ' Both ends are allowed: 0 and 100 pass, while -0.5 and 100.5 fail.
            If V < 0 Or V > 100 Then Throw New Exception("Percentage must be between 0 and 100")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_THETA_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Theta.Validated
        ' Clears the marker left by TXT_THETA_Validating once an angle has passed its range test.
        ErrorProvider1.SetError(sender, "")
    End Sub
    Private Sub TXT_THETA_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Theta.Validating
        Try
            ValidateNumber(sender)
            ' Converting straight to Integer rounds a fractional entry, so "45.6" becomes 46 and
            ' "-90.4" becomes -90, which then passes the range test.
            Dim V As Integer = sender.Text
            sender.Text = V ' make sure that integer numbers don't have mixed alphanumeric
            Dim MaxT As Integer = 90
            Dim MinT As Integer = -90
            Dim ERRmess As String
            ' The text is rewritten before this test, so an entry of 120.4 is shown as 120 beside
            ' the error. Both limits are inclusive.
            If V < MinT Or V > MaxT Then
                ERRmess = "Please use angle between -90 and 90 degrees"
                Throw New Exception(ERRmess)
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

#End Region

    Private Sub InitFormLocale() 'automation for foreign language distr.
        ' Hands the whole form to MOD_Localization.InitFormLocale.
        MOD_Localization.InitFormLocale(Me)
    End Sub


End Class
