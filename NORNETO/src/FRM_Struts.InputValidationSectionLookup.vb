' Validation and entry handlers for the strut editing form, covering strut property boxes, pipe
' size search ranges, concrete strength and steel or pipe section choice. Each Validating handler
' first calls ValidatePositiveNumber, then applies its own cross-field or recalculation check, and
' routes any thrown exception to a Catch that cancels validation and shows the message through
' ErrorProvider1. The matching Validated handler runs only when validation passed; it clears that
' error and, for some fields, writes the value into MyST1 at the strut selected in LST_Struts.
' Struts holds the values a finished calculation used, and IsCalculated marks that state: a change
' against Struts asks MSG_ResetCalculation before results are dropped. Section entry goes through
' BeamSectionEnterNew or PipeSectionEnter, which rebuild the selected strut from a database
' section.
Imports System.ComponentModel
Imports DeepCEsr
Imports DEEPCore
Imports DeepSofT
Imports ModStatic
Imports MOD_Struts
Imports MOD_SteelBeams
Imports Translation
Imports MOD_Materials
Imports NORNETO.ModMain

Partial Public Class FRM_Struts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Without results (IsCalculated False), any value that passes ValidatePositiveNumber is
    ''' accepted; with results, a changed J prompts MSG_ResetCalculation, whose False answer cancels
    ''' and keeps focus in the box. For example, a stored J of 120 with 120 typed gives no prompt,
    ''' while 130 typed does.
    ''' </summary>
    Private Sub TXT_J_Validating(sender As Object, e As CancelEventArgs) Handles TXT_J.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim nCalcState As Boolean

            If IsCalculated = True Then
                Dim Index As Integer = LST_Struts.SelectedIndex

                Dim strutValue As Double = Struts(Index).J
                ' CDbl on late-bound text throws for non-numeric input, which the Catch turns into
                ' a cancelled validation with the message beside the box.
                Dim senderValue As Double = CDbl(sender.text)
                ' The numbers are compared, not the text, so retyping "120.0" for a stored 120
                ' does not prompt.
                If strutValue <> senderValue Then
                    nCalcState = MSG_ResetCalculation(IsCalculated)
                    If nCalcState = False Then
                        e.Cancel = True
                    Else
                        ' Once cleared, later edits in any field that checks IsCalculated skip the
                        ' comparison and the prompt.
                        IsCalculated = False
                        For a = 0 To LST_Struts.Items.Count - 1
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after TXT_W_Validating did not cancel, so the text reaching MyST1 has already
    ''' passed the positive-number check.
    ''' </summary>
    Private Sub TXT_W_Validated(sender As Object, e As System.EventArgs) Handles TXT_W.Validated
        Dim Index As Integer
        Dim SenderName As String

        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text

        Index = LST_Struts.SelectedIndex
        ' The string is converted implicitly to the W field's type on assignment.
        MyST1(Index).W = sender.Text
    End Sub
    ''' <summary>
    ''' Same reset rule as TXT_J_Validating, compared against the W stored in Struts for the
    ''' selected strut.
    ''' </summary>
    Private Sub TXT_W_Validating(sender As Object, e As CancelEventArgs) Handles TXT_W.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim nCalcState As Boolean

            If IsCalculated = True Then
                Dim Index As Integer = LST_Struts.SelectedIndex

                Dim strutValue As Double = Struts(Index).W
                Dim senderValue As Double = CDbl(sender.text)
                If strutValue <> senderValue Then
                    nCalcState = MSG_ResetCalculation(IsCalculated)
                    If nCalcState = False Then
                        e.Cancel = True
                    Else
                        IsCalculated = False
                        For a = 0 To LST_Struts.Items.Count - 1
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shared by both the minus and plus boxes; it only clears the error, and no value is stored
    ''' here.
    ''' </summary>
    Private Sub TXT_RED_Dplus_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_Dminus.Validated, TXT_RED_Dplus.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub

    ''' <summary>
    ''' Only the positive-number rule applies to these two boxes; no cross-field check is made.
    ''' </summary>
    Private Sub TXT_RED_Dplus_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_Dminus.Validating, TXT_RED_Dplus.Validating
        Try
            ValidatePositiveNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_RED_DP_Min_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_DPmin.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub
    ''' <summary>
    ''' Minimum diameter may equal the maximum but not exceed it, because the test is strictly
    ''' greater. With min 300 and max 200 the user gets a message box, and the Throw then reaches
    ''' the Catch, so the box is also flagged and focus stays.
    ''' </summary>
    Private Sub TXT_RED_DP_Min_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_DPmin.Validating
        Dim SenderValue As Double
        Dim Value2 As Double

        Try
            ValidatePositiveNumber(sender)
            SenderValue = CDbl(sender.text)
            ' A non-numeric maximum box makes CDbl throw here, so this minimum box is the one
            ' flagged.
            Value2 = CDbl(TXT_RED_DpMax.Text)

            If SenderValue > Value2 Then
                Dim emsg As String = "Minimum pipe diameter must be smaller than maximum diameter"
                Beep()
                MsgBox(emsg, MsgBoxStyle.OkOnly, "DEEP: Invalid Value")
                ' Throwing sends the case to the shared Catch, so cancelling and the error icon
                ' are handled in one place.
                Throw New Exception(emsg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_RED_DP_Max_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_DpMax.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub

    ''' <summary>
    ''' Mirror of the minimum check: with max 200 and min 300 it is rejected, and equal values pass.
    ''' </summary>
    Private Sub TXT_RED_DP_Max_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_DpMax.Validating
        Dim SenderValue As Double
        Dim Value2 As Double

        Try
            ValidatePositiveNumber(sender)
            SenderValue = CDbl(sender.text)
            Value2 = CDbl(TXT_RED_DPmin.Text)

            If SenderValue < Value2 Then
                Dim emsg As String = "Maximum pipe diameter must be greater than minimum diameter"
                Beep()
                MsgBox(emsg, MsgBoxStyle.OkOnly, "DEEP: Invalid Value")
                Throw New Exception(emsg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_RED_TP_Min_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_TpMin.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub
    ''' <summary>
    ''' Same rule as the diameter minimum, applied to wall thickness against TXT_RED_TpMax.
    ''' </summary>
    Private Sub TXT_RED_TP_Min_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_TpMin.Validating
        Dim SenderValue As Double
        Dim Value2 As Double

        Try
            ValidatePositiveNumber(sender)
            SenderValue = CDbl(sender.text)
            Value2 = CDbl(TXT_RED_TpMax.Text)

            If SenderValue > Value2 Then
                Dim emsg As String = "Minimum pipe wall thickness must be smaller than maximum wall thickness"
                Beep()
                MsgBox(emsg, MsgBoxStyle.OkOnly, "DEEP: Invalid Value")
                Throw New Exception(emsg)
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_RED_TP_Max_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_TpMax.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub


    ''' <summary>
    ''' Same rule as the diameter maximum, applied to wall thickness against TXT_RED_TpMin.
    ''' </summary>
    Private Sub TXT_RED_TP_Max_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_TpMax.Validating
        Dim SenderValue As Double
        Dim Value2 As Double

        Try
            ValidatePositiveNumber(sender)
            SenderValue = CDbl(sender.text)
            Value2 = CDbl(TXT_RED_TpMin.Text)

            If SenderValue < Value2 Then
                Dim emsg As String = "Maximum pipe wall thickness must be greater than minimum wall thickness"
                Beep()
                MsgBox(emsg, MsgBoxStyle.OkOnly, "DEEP: Invalid Value")
                Throw New Exception(emsg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_RED_DTP_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_Dtp.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub
    ''' <summary>
    ''' The thickness step may not exceed the span max − min. With max 20 and min 8 the span is 12,
    ''' so a step of 12.5 is rejected and 12 is accepted. If min exceeds max, the span is negative
    ''' and every positive step is rejected.
    ''' </summary>
    Private Sub TXT_RED_DTP_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_Dtp.Validating
        Dim SenderValue As Double
        Dim Value1 As Double
        Dim Value2 As Double

        Try
            ValidatePositiveNumber(sender)

            SenderValue = CDbl(sender.text)
            Value1 = CDbl(TXT_RED_TpMax.Text)
            Value2 = CDbl(TXT_RED_TpMin.Text)

            Value1 = Value1 - Value2

            If SenderValue > Value1 Then
                ' Math.Round only shortens the number shown in the message; the comparison used
                ' the unrounded span.
                Dim emsg As String = "Wall thickness step increase must be smaller than " & Math.Round(Value1, 3)
                Beep()
                MsgBox(emsg, MsgBoxStyle.OkOnly, "DEEP: Invalid Value")
                Throw New Exception(emsg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_RED_DR_Validated(sender As Object, e As System.EventArgs) Handles TXT_RED_DR.Validated
        Dim SenderName As String
        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub


    ''' <summary>
    ''' Same span rule for the diameter step. For example, 600 − 300 gives 300, so a step of 350 is
    ''' rejected.
    ''' </summary>
    Private Sub TXT_RED_DR_Validating(sender As Object, e As CancelEventArgs) Handles TXT_RED_DR.Validating
        Dim SenderValue As Double
        Dim Value1 As Double
        Dim Value2 As Double

        Try
            ValidatePositiveNumber(sender)

            SenderValue = CDbl(sender.text)
            Value1 = CDbl(TXT_RED_DpMax.Text)
            Value2 = CDbl(TXT_RED_DPmin.Text)

            Value1 = Value1 - Value2

            If SenderValue > Value1 Then
                Dim emsg As String = "Pipe diameter step increase must be smaller than " & Math.Round(Value1, 3)
                Beep()
                MsgBox(emsg, MsgBoxStyle.OkOnly, "DEEP: Invalid Value")
                Throw New Exception(emsg)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the combo text as the selected strut's FcConc once validation has passed.
    ''' </summary>
    Private Sub CBX_Fc_Validated(sender As Object, e As System.EventArgs) Handles CBX_Fc.Validated
        Dim SenderName As String
        Dim Index As Integer

        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
        Index = LST_Struts.SelectedIndex
        MyST1(Index).FcConc = sender.Text
    End Sub

    ''' <summary>
    ''' Same reset rule as TXT_J_Validating, compared against the FcConc stored in Struts.
    ''' </summary>
    Private Sub CBX_Fc__Validating(sender As Object, e As CancelEventArgs) Handles CBX_Fc.Validating

        Dim nCalcState As Boolean
        Dim Index As Integer
        Dim strutValue As Double
        Dim senderValue As Double
        Dim LastIndex As Integer

        Try
            ValidatePositiveNumber(sender)
            If IsCalculated = True Then
                Index = LST_Struts.SelectedIndex
                strutValue = Struts(Index).FcConc
                senderValue = CDbl(sender.text)
                If strutValue <> senderValue Then
                    nCalcState = MSG_ResetCalculation(IsCalculated)
                    If nCalcState = False Then
                        e.Cancel = True
                    Else
                        IsCalculated = False
                        LastIndex = LST_Struts.Items.Count - 1
                    End If
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets FcConc from the chosen item and derives Econc with ConcreteE, rounded to a whole
    ''' number. For unit system 1, ConcreteE gets fc directly. For unit system 2 or higher, fc is
    ''' multiplied by 0.145 before the call and the result divided by 0.145, so fc 30 calls
    ''' ConcreteE(4.35). For any other unit system value, neither branch runs and TXT_Econc shows
    ''' the unchanged Econc. Exceptions are swallowed.
    ''' </summary>
    Private Sub CBX_Fc_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CBX_Fc.SelectedIndexChanged
        Dim Selectionvalue As Double
        Dim Index As Integer = 0

        If CBX_Fc.SelectedIndex >= 0 Then

            Try
                Index = LST_Struts.SelectedIndex
                ' With no strut selected, SelectedIndex is -1, and this clamp sends the edit to
                ' the first strut.
                Index = Math.Max(Index, 0)
                Selectionvalue = CBX_Fc.SelectedItem
                ' The unit system is read from the first design section.
                If DesignSections(0).MyInfo.UnitSystem = 1 Then
                    MyST1(Index).FcConc = Selectionvalue
                    MyST1(Index).Econc = System.Math.Round(ConcreteE(Selectionvalue), 0)
                End If

                If DesignSections(0).MyInfo.UnitSystem >= 2 Then
                    MyST1(Index).FcConc = Selectionvalue
                    MyST1(Index).Econc = System.Math.Round(ConcreteE(Selectionvalue * 0.145) / 0.145, 0)
                End If
                ' Echoes the computed modulus so the box matches MyST1.
                TXT_Econc.Text = MyST1(Index).Econc
            Catch ex As Exception
            End Try
        End If
    End Sub



    Private Sub TXT_Econc_Validated(sender As Object, e As System.EventArgs) Handles TXT_Econc.Validated
        Dim SenderName As String
        Dim Index As Integer


        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text
    End Sub

    ''' <summary>
    ''' Only the positive-number rule applies; the converted value is not stored by this handler.
    ''' </summary>
    Private Sub TXT_Econc_Validating(sender As Object, e As CancelEventArgs) Handles TXT_Econc.Validating
        Dim sSla As String
        Dim sIzans As String
        Dim bCancel As Boolean
        Dim OrigSta As Double
        Dim sSender As Double
        Dim Oznaka As String

        Try
            ValidatePositiveNumber(sender)

            sSender = sender.text

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the checkbox state to the selected strut; any exception here is swallowed.
    ''' </summary>
    Private Sub CHK_FillConc_Validated(sender As Object, e As System.EventArgs) Handles CHK_FillWithConcrete.Validated
        Dim SenderName As String
        Dim Index As Integer

        ErrorProvider1.SetError(sender, "")
        SenderName = sender.text

        Try
            Index = LST_Struts.SelectedIndex
            MyST1(Index).FillWithConcrete = CHK_FillWithConcrete.Checked

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles SelectionChangeCommitted, so it runs only on a user choice and not when code sets
    ''' the combo text. The names are compared case-insensitively, so "w10x33" against a stored
    ''' "W10X33" gives no prompt. If the user refuses the reset, the combo reverts to the stored
    ''' section and the method returns before any section is loaded.
    ''' </summary>
    Private Sub CBX_SteelSection_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CBX_SteelSection.SelectionChangeCommitted
        Dim bCancel As Boolean

        Try

            Dim Index As Integer = LST_Struts.SelectedIndex
            Dim Selection As String = CBX_SteelSection.SelectedItem

            If IsCalculated = True Then
                Dim SelIndex As Integer = LST_Struts.SelectedIndex

                'DEEP current value for strut section
                If StrComp(Struts(SelIndex).Section.ToUpper, Selection.ToUpper, CompareMethod.Text) <> 0 Then
                    bCancel = MSG_ResetCalculation(IsCalculated)
                    If bCancel = False Then
                        CBX_SteelSection.Text = Struts(SelIndex).Section
                        Exit Sub
                    Else
                        IsCalculated = False
                        For a = 0 To LST_Struts.Items.Count - 1
                        Next
                    End If
                End If
            End If

            ' Loads the chosen section into MyST1 before the list label and name box are renamed.
            BeamSectionEnterNew(Selection)

            ' The list label and name box are updated only when a strut is selected.
            If Index < 0 Then Exit Sub

            LST_Struts.Items(Index) = Selection
            TXT_Name.Text = Selection

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the typed key is inserted, so Oznaka is the text already in the box,
    ''' upper-cased. A comma key strips existing commas, writes back the upper-cased text and
    ''' suppresses the comma; for example "w10,x33" becomes "W10X33". Enter commits that text as the
    ''' section.
    ''' </summary>
    Private Sub CBX_SteelSection_keypressed(Sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CBX_SteelSection.KeyPress
        Dim Oznaka As String
        Dim Index As Integer
        Oznaka = Sender.text
        Oznaka = Oznaka.ToUpper ' (5. 2. 2007.)
        If e.KeyChar = "," Then
            Oznaka = Oznaka.Replace(",", "")
            Sender.Text = Oznaka
            e.Handled = True
            Exit Sub
        End If
        ' Section and Name are set to the typed text first. BeamSectionEnterNew overwrites them
        ' with the database designation only when the lookup succeeds, otherwise the typed text
        ' remains.
        If e.KeyChar = Chr(13) Then
            Index = LST_Struts.SelectedIndex
            If Index < 0 Then Exit Sub
            MyST1(Index).Section = Oznaka
            MyST1(Index).Name = Oznaka
            CBX_SteelSection.Text = Oznaka
            TXT_Name.Text = Oznaka
            'Beam Section
            BeamSectionEnterNew(Oznaka)
        Else
            Oznaka = Oznaka
        End If
    End Sub


    ''' <summary>
    ''' Looks up the designation with GetSteelBeamFromDataBaseNew, using the metric-database flag
    ''' and the project unit system; on a failed lookup nothing is changed. On success,
    ''' Pass_Beam_To_Strut fills the strut from MyBeam, after which the saved material and shape
    ''' values are written back. Fmax and Fall are then derived from A and Fy, and the form and list
    ''' label are refreshed.
    ''' </summary>
    Private Sub BeamSectionEnterNew(Beamdesignation As String)
        Dim SelectedSection As String
        Dim MyBeam As SteelBeam
        SelectedSection = Beamdesignation
        Dim testRead51 As Boolean = ReadMetricSteelMemberDatabase


        Dim bOK As Boolean = GetSteelBeamFromDataBaseNew(SelectedSection, MyBeam, testRead51, MODprojectInfo.GeneralInfo.UnitSystem, True)

        If bOK = True Then
            Dim Index As Integer = LST_Struts.SelectedIndex


            ' E, Fy and the three shape flags are read before the copy and restored after it, so
            ' the values already on the strut are kept whatever Pass_Beam_To_Strut writes.
            Dim i As Double = MyST1(Index).E
            Dim j As Double = MyST1(Index).Fy

            Dim isflatini As Boolean = MyST1(Index).IsFlat
            Dim isBeamini As Boolean = MyST1(Index).IsBeam
            Dim isPipeini As Boolean = MyST1(Index).IsPipe

            'Strut is built from the beam section here
            Pass_Beam_To_Strut(MyBeam, MyST1(Index))
            MyST1(Index).Name = MyBeam.DES
            MyST1(Index).Section = MyBeam.DES
            MyST1(Index).E = i
            MyST1(Index).Fy = j
            MyST1(Index).Name = MyBeam.DES
            MyST1(Index).IsFlat = isflatini
            MyST1(Index).IsPipe = isPipeini
            MyST1(Index).IsBeam = isBeamini
            ' Fmax = 0.9·A·Fy·ConvE·ConvAE and Fall uses 0.6, both rounded to one decimal. With A
            ' 10, Fy 350 and both factors 1, Fmax is 3150 and Fall is 2100.
            MyST1(Index).Fmax = Math.Round(0.9 * MyST1(Index).A * MyST1(Index).Fy * _
                DesignSections(nDesignSection).ProjectInfo.ConvE * _
                DesignSections(nDesignSection).ProjectInfo.ConvAE, 1)
            MyST1(Index).Fall = Math.Round(0.6 * MyST1(Index).A * MyST1(Index).Fy * _
                DesignSections(nDesignSection).ProjectInfo.ConvE * _
                DesignSections(nDesignSection).ProjectInfo.ConvAE, 1)

            ' Refreshes the form's controls from the rebuilt strut.
            UpdateStrutForm(MyST1(Index))

            LST_Struts.Items(Index) = MyST1(Index).Name
        End If
    End Sub

    ''' <summary>
    ''' PipeSectionEnter is called outside the Try, so its exceptions are not swallowed here. Only
    ''' the list label and name update are guarded.
    ''' </summary>
    Private Sub CBX_Pipe_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CBX_Pipe.SelectedIndexChanged
        Dim MySel As String = CBX_Pipe.SelectedItem

        PipeSectionEnter(MySel)
        Try
            Dim Index As Integer = LST_Struts.SelectedIndex
            If Index < 0 Then Exit Sub
            LST_Struts.Items(Index) = MySel
            TXT_Name.Text = MySel
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same comma-stripping and Enter-commit rules as the steel section combo, loading through
    ''' PipeSectionEnter.
    ''' </summary>
    Private Sub CBX_Pipe_keypressed(Sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CBX_Pipe.KeyPress
        Dim Oznaka As String
        Dim Index As Integer
        Oznaka = Sender.text
        Oznaka = Oznaka.ToUpper ' (5. 2. 2007.)
        If e.KeyChar = "," Then
            Oznaka = Oznaka.Replace(",", "")
            Sender.Text = Oznaka
            e.Handled = True
            Exit Sub
        End If
        If e.KeyChar = Chr(13) Then
            Index = LST_Struts.SelectedIndex
            If Index < 0 Then Exit Sub
            MyST1(Index).Section = Oznaka
            MyST1(Index).Name = Oznaka
            CBX_Pipe.Text = Oznaka
            TXT_Name.Text = Oznaka
            'Beam Section
            PipeSectionEnter(Oznaka)
        Else
            Oznaka = Oznaka
        End If
    End Sub


End Class
