' Handles the round-pipe inputs on the wall form for the current wall MyW1(nLST). Radio buttons
' switch between typing a custom diameter and thickness and picking a section from the catalogue
' combo. The diameter and thickness boxes are checked in Validating, which cancels and keeps focus
' on bad input. Validated then writes the value into the wall's beam, builds the designation,
' fills the section properties, refreshes the form and recomputes the soldier pile cover. Because
' Validating always runs first, the Validated handlers assume the text converts to a number.
Imports NORNETO.ModMain
Imports NORNETO.ModUtilities
Imports NORNETO.MODprojectInfo
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

#Region "Beam Form Calculations"

    ''' <summary>
    ''' Refreshes the soldier pile combo from the pipe database only when the wall uses a steel beam
    ''' that is also a pipe. Other steel shapes and non-steel girders leave the combo as it is.
    ''' </summary>
    Private Sub UpdateSteelComboFromWallTypeClass(ByRef W As WallTypeClass)

        'Only need to update if Wall Girder is Steel
        If W.UsesSteelBeam = False Then Exit Sub

        If W.IsSteelPipe Then
            UpdatePipeListFromDB(vbTab, CBX_SoldierPile1, MODprojectInfo.GeneralInfo.UnitSystem)
        End If

    End Sub
    ''' <summary>
    ''' The thread-reduction panel is shown exactly while the checkbox is ticked.
    ''' </summary>
    Private Sub CHK_ThreadPipeRed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_ThreadPipeRed.CheckedChanged
        PAN_PipeThreadReduce.Visible = CHK_ThreadPipeRed.Checked
    End Sub

    ''' <summary>
    ''' Catalogue mode enables the section combo and the apply button and locks the custom dimension
    ''' panel. Custom mode below does the reverse.
    ''' </summary>
    Private Sub RB_PipeType1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_PipeType1.CheckedChanged
        '2)Beam commercial dimensions
        If RB_PipeType1.Checked Then
            CBX_Pipe.Enabled = True
            PAN_PipeType0.Enabled = False
            BTN_Pipe_ApplySection.Enabled = True
        End If
    End Sub

    Private Sub RB_PipeType_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_PipeType_0.CheckedChanged
        '2)Beam commercial dimensions

        If RB_PipeType_0.Checked Then
            CBX_Pipe.Enabled = False
            PAN_PipeType0.Enabled = True
            BTN_Pipe_ApplySection.Enabled = False
        End If
    End Sub

    Private Sub RB_PipeType_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_PipeType_0.Click
        ' The custom flag on the wall is changed here on Click, not in CheckedChanged.
        If RB_PipeType_0.Checked Then MyW1(nLST).PipeIsCustom = True
    End Sub
    Private Sub RB_PipeType_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_PipeType1.Click
        ' A catalogue section is refused while the thickness is still zero. The form switches back
        ' to custom mode, moves focus to the diameter box and leaves PipeIsCustom unchanged.
        ' LangNumber 1 selects the Italian message.
        If MyW1(nLST).Beam.tP = 0 Then
            If LangNumber = 1 Then MsgBox("Occorre definire uno spessore del palo prima di selezionare una sezione da archivio ", , "ParatiePlus: Avviso") Else MsgBox("You must define an initial pipe thickness before selecting a default section", , "DeepXcav: Data required")
            RB_PipeType_0.Checked = True
            TXT_Pipe_OD.Focus()
            Exit Sub
        Else
            If RB_PipeType1.Checked Then MyW1(nLST).PipeIsCustom = False
        End If

    End Sub

    Private Sub TXT_tP_Validated(sender As Object, e As EventArgs) Handles TXT_Pipe_Tp.Validated
        'For some inputs must repeat data entry hence added correctiveInputRepeat

        ErrorProvider1.SetError(sender, "")
        Dim correctiveInputRepeat As Integer

        Dim tag1 As String = sender.text
        Dim U As Double = sender.Text
        Dim D1 As Double = MyW1(nLST).Beam.D
        ' Only a changed thickness rebuilds the designation and section properties. Retyping the
        ' same value skips the rebuild and the cover update.
        If U <> MyW1(nLST).Beam.tP Then

            MyW1(nLST).Beam.tP = U

            'build pipe designation from top diameter 
            tag1 = ConstructPipeDesignation(GeneralInfo, D1, U)

            'fill the section properties
            PipeSectionEnter(tag1, CHK_FillConc.Checked, MyW1(nLST).Beam)

            ' The designation is stored on the beam only after PipeSectionEnter has used it
            ' together with the concrete-fill flag.
            MyW1(nLST).Beam.DES = tag1
            UpdateMyWallForm(MyW1(nLST))
            UpdateConcreteCoverSoldierPile(MyW1(nLST))
        End If
        Me.Invalidate()
    End Sub

    Private Sub TXT_tP_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Pipe_Tp.Validating
        Try

            ValidatePositiveNumber(sender.text)

            ' Twice the thickness cannot exceed the diameter. For example, D = 0.5 allows a
            ' thickness of at most 0.25.
            Dim Maxtp As Double = MyW1(nLST).Beam.D * 0.5 'for a round pipe
            Dim U As Double = sender.Text

            If U > Maxtp Then Throw New Exception("Pipe thickness must be smaller than diameter")
            If U <= 0 Then Throw New Exception("Pipe thickness must > 0 ")

        Catch ex As Exception

            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pipe_OD_Validated(sender As Object, e As EventArgs) Handles TXT_Pipe_OD.Validated
        'For some inputs must repeat data entry
        'corrections are applied on exit (validated)

        ErrorProvider1.SetError(sender, "")
        Dim CorrectiveInputRepeat As Integer

        Dim tag1 As String = sender.text
        Dim U As Double = sender.Text
        Dim T1 As Double = MyW1(nLST).Beam.tP
        Dim D1 As Double = MyW1(nLST).Beam.D

        If U <> MyW1(nLST).Beam.D Then

            MyW1(nLST).Beam.D = U
            ' D1 was read before the change, so it must take the new diameter before the
            ' designation is built.
            D1 = U ' we need the new value of D

            tag1 = ConstructPipeDesignation(GeneralInfo, D1, T1)

            PipeSectionEnter(tag1, CHK_FillConc.Checked, MyW1(nLST).Beam)

            MyW1(nLST).Beam.DES = tag1
            UpdateMyWallForm(MyW1(nLST))

            ' The beam diameter is taken from the box again after UpdateMyWallForm, and the box is
            ' rewritten from it, so the typed diameter is kept.
            MyW1(nLST).Beam.D = sender.Text
            'reset text input
            TXT_Pipe_OD.Text = MyW1(nLST).Beam.D

            ' Auto-dimensioning runs only after a real diameter change and only when its checkbox
            ' is ticked.
            If CHK_AutoDimension.Checked Then _
                AutoDimensionWall(MyW1(nLST).WallType, MyW1(nLST), AskAutoDimensionSpacingB)
        End If

        ' The cover is recomputed even when the diameter did not change.
        UpdateConcreteCoverSoldierPile(MyW1(nLST))
        Me.Invalidate()

    End Sub
    Private Sub TXT_PipeOD_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Pipe_OD.Validating
        Try
            ValidatePositiveNumber(sender.text)
            Dim U As Double = sender.text
            ' The stored thickness is clamped before Validated runs. For example, tP 0.3 with a
            ' new OD of 0.4 becomes 0.2, and the thickness box is updated to match.
            MyW1(nLST).Beam.tP = Math.Min(MyW1(nLST).Beam.tP, 0.5 * U)
            TXT_Pipe_Tp.Text = MyW1(nLST).Beam.tP

        Catch ex As Exception

            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' In SI the raw diameter and thickness are joined with a "PP" prefix, so 0.5 and 0.01 give
    ''' "PP0.5X0.01". Other unit systems scale both values by DimFactor.Dx times 10, round them to
    ''' one decimal and use a "CHS" prefix.
    ''' </summary>
    Private Function ConstructPipeDesignation(ByRef MyU As ProjectInformation, ByRef OD1 As Double, ByRef TP1 As Double) As String
        Dim Tag1 As String
        Dim D As Double = OD1
        Dim U As Double = TP1

        If MyU.UnitSystem = enuUnitSystem.SI Then
            Tag1 = "PP" & OD1 & "X" & TP1
        Else
            ' UnitConvert is indexed by the enum value minus one.
            Dim DimFactor = DetermineUnitConvertor(UnitConvert(MyU.UnitSystem - 1), UnitConvert(enuUnitSystem.SI - 1))
            D *= DimFactor.Dx * 10
            U *= DimFactor.Dx * 10
            'round to 1 decimal
            D = Math.Round(D, 1)
            U = Math.Round(U, 1)

            Tag1 = "CHS" & CStr(D) & "X" & CStr(U)
        End If

        Return Tag1
    End Function

    Private Sub UpdateConcreteCoverSoldierPile(ByRef MyW As Wall)
        On Error GoTo L0
        Dim U As Double
        ' The cover is the wall width in display units minus the pipe diameter, floored at zero. A
        ' width of 0.8 and a diameter of 0.6 give 0.2, while a diameter of 0.9 gives 0.
        U = Math.Max(MyW.W * GeneralInfo.ConvLD - MyW.Beam.D, 0)
        ' The result is rounded to RoundDX decimals. Any error jumps to L0 and leaves the box
        ' unchanged.
        TXT_SPcover.Text = Math.Round(U, GeneralInfo.RoundDX)
L0:
    End Sub
    Private Sub CHK_PipesIncludeConcreteCap_Click(sender As Object, e As EventArgs) Handles CHK_PipesIncludeConcreteCap.Click
        Try
            MyW1(nLST).PipesIncludeConcreteCap = CHK_PipesIncludeConcreteCap.Checked
        Catch ex As Exception
        End Try
    End Sub

#End Region 'Beam Form Calculations


End Class
