' Lets the user edit the struts of the current design section, each kept in the MyST1 array and
' always addressed by LST_Struts.SelectedIndex. A pipe designation typed by the user is parsed
' into a diameter and wall thickness. These are converted to the unit system of
' DesignSections(nDesignSection) and turned into section properties, weight and capacities. The
' button handlers add, delete or recalculate struts, or close the dialog. The material combo
' handlers copy values from the Concrete and Steel lists into text boxes and into the selected
' strut, so UpdateMaterials1 has to fill those combos first.
Partial Public Class FRM_Struts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts "PM&lt;D&gt;X&lt;t&gt;" or "CHS&lt;D&gt;X&lt;t&gt;" in millimetres and
    ''' "PP&lt;D&gt;X&lt;t&gt;" in inches. For "PM168.3X7.1", the diameter is read from index 2 up
    ''' to the X, giving "168.3". The index then moves to 2+5+1=8, and "7.1" is read up to the line
    ''' end. An unknown prefix, unparsable number or wall thicker than half the diameter jumps to
    ''' SetSection. In that case only the Section name of the strut changes.
    ''' </summary>
    Private Sub PipeSectionEnter(ByVal PipeDesignation As String)

        Dim PipeDesString As String
        ' Upper-casing makes the prefix and the X separator case-insensitive, and the appended
        ' vbCrLf is the terminator the thickness read stops at.
        PipeDesString = PipeDesignation.ToUpper
        PipeDesString = PipeDesString.TrimEnd(" "c) & vbCrLf

        Dim StrString As String
        Dim I As Integer
        Dim DiameterPipe, tPipe As Double
        Dim L As Integer = PipeDesString.Length

        ' Because vbCrLf is always appended, the string has at least two characters, so even an
        ' empty designation can be indexed here.
        StrString = CStr(PipeDesString(0)) & CStr(PipeDesString(1))               'Standard Metric Pipe

        If StrComp(StrString, "PM", CompareMethod.Text) = 0 Or PipeDesString.StartsWith("CHS") Then

            ' For CHS the index is moved past the three-letter prefix.
            I = 2
            If PipeDesString.StartsWith("CHS") Then
                I = 3
            End If

            StrString = GetTextToChar(PipeDesString, I, L, "X", True) 'Read DIAMETER
            Try
                DiameterPipe = CDbl(StrString)  'Diameter Pipe
            Catch
                GoTo SetSection
            End Try

            I = I + StrString.Length + 1
            StrString = GetTextToChar(PipeDesString, I, L, vbCrLf, True) 'Read Thickness
            Try
                tPipe = CDbl(StrString)
            Catch
                GoTo SetSection
            End Try

            ' A wall thicker than half the diameter would leave a negative bore, so such input
            ' keeps only the name.
            If tPipe > DiameterPipe / 2 Then GoTo SetSection      'NOT A VALID INPUT
            'CONVERT !
            If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then  'ENGLISH
                ' In the English system, millimetres are divided by 25.4, so 168.3 mm becomes
                ' about 6.626 in.
                DiameterPipe = DiameterPipe / 25.4    'to INCH
                tPipe = tPipe / 25.4                  'to INCH
            Else                                        'METRIC --> Convert from mm to Current
                ' Otherwise millimetres become centimetres, then are scaled by the ratio of the Dx
                ' factor of system 2 to that of the project's current system.
                DiameterPipe = DiameterPipe / 10 * UnitConvert(1).Dx / UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).Dx

                tPipe = tPipe / 10 * UnitConvert(1).Dx / UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).Dx
            End If

        ElseIf StrComp(StrString, "PP", CompareMethod.Text) = 0 Then     'Standard English Pipe
            I = 2
            StrString = GetTextToChar(PipeDesString, I, L, "X", True)  'Read DIAMETER
            Try
                DiameterPipe = CDbl(StrString)  'Diameter Pipe
            Catch
                GoTo SetSection
            End Try

            I = I + StrString.Length + 1
            StrString = GetTextToChar(PipeDesString, I, L, vbCrLf, True) 'Read Thickness
            Try
                tPipe = CDbl(StrString)
            Catch
                GoTo SetSection
            End Try

            If tPipe > DiameterPipe / 2 Then GoTo SetSection   'NOT A VALID INPUT


            ' PP dimensions are inches and are rescaled only when the design section is not in the
            ' English system.
            If DesignSections(nDesignSection).MyInfo.UnitSystem > 1 Then  'METRIC
                DiameterPipe = DiameterPipe * UnitConvert(0).Dx / UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).Dx
                tPipe = tPipe * UnitConvert(0).Dx / UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).Dx
            End If
        Else
            GoTo SetSection
        End If

        ' SelectedIndex is -1 when nothing is selected, so the result is clamped to the first
        ' strut.
        I = LST_Struts.SelectedIndex
        I = Math.Max(I, 0)

        MyST1(I).IsPipe = True
        MyST1(I).IsBeam = False
        MyST1(I).IsCustom = False
        MyST1(I).D = DiameterPipe
        MyST1(I).tP = tPipe
        MyST1(I).tw = tPipe
        ' A pipe is symmetric, so the y values copy the x values. Each property is rounded to the
        ' digit count GeneralInfo gives for its kind.
        MyST1(I).Ixx = PipeI(DiameterPipe, tPipe, GeneralInfo.RoundIX)
        MyST1(I).Iyy = MyST1(I).Ixx
        MyST1(I).Sxx = PipeSxx(DiameterPipe, tPipe, GeneralInfo.RoundSX)
        MyST1(I).Syy = MyST1(I).Sxx
        MyST1(I).A = PipeA(DiameterPipe, tPipe, GeneralInfo.RoundA)
        MyST1(I).rX = Math.Round(Radius_Gyration(MyST1(I).Ixx, MyST1(I).A), GeneralInfo.RoundDX)
        MyST1(I).rY = Math.Round(Radius_Gyration(MyST1(I).Iyy, MyST1(I).A), GeneralInfo.RoundDX)
        MyST1(I).Zxx = PipeZ(DiameterPipe, tPipe, GeneralInfo.RoundSX)
        MyST1(I).Zyy = PipeZ(DiameterPipe, tPipe, GeneralInfo.RoundSX)
        MyST1(I).J = PipeJ(DiameterPipe, tPipe, GeneralInfo.RoundIX)
        MyST1(I).Cw = 1
        ' Area in square inches divided by 144 gives square feet, and times 490 lb per cubic foot
        ' it gives weight per foot. For example, A=10 gives about 34.03.
        MyST1(I).W = MyST1(I).A / 144 * 490   'Pound Per Foot
        MyST1(I).Name = PipeDesignation

        'Check IF We Need To CONVERT
        Dim Unum As Integer = DesignSections(nDesignSection).MyInfo.UnitSystem
        If Unum >= 2 Then        'We are in metric : Need to convert from Lb/ft

            ' The weight is rescaled by the area ratio and then the weight ratio between the
            ' English system and the active systems.
            MyST1(I).W = MyST1(I).W * (UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).A / UnitConvert(0).A)
            MyST1(I).W = MyST1(I).W * (UnitConvert(0).W / UnitConvert(DesignSections(nDesignSection).MyInfo.UnitSystem - 1).W)
        End If

        Dim Uconverterx As ModMain.UnitConversion
        ' The converter is built from the design section's unit system to itself.
        Uconverterx = DetermineUnitConvertor(UnitConvert(Unum - 1), UnitConvert(Unum - 1))

        Dim E As Double = MyST1(I).E

        ' When the project system is 4 and the weight rounds to zero at the converter's precision,
        ' ModifyUnits_SteelStrut is not called.
        If MODprojectInfo.GeneralInfo.UnitSystem = 4 And Math.Round(MyST1(I).W, Uconverterx.rW) = 0 Then
        Else

            ModifyUnits_SteelStrut(MyST1(I), Uconverterx, True)
        End If

        ' Fmax is 0.9·A·Fy and Fall is 0.6·A·Fy, times the project conversion factors, to one
        ' decimal. A=10 and Fy=50 give 450 and 300 before those factors.
        MyST1(I).Fmax = Math.Round(0.9 * MyST1(I).A * MyST1(I).Fy * DesignSections(nDesignSection).ProjectInfo.ConvE * DesignSections(nDesignSection).ProjectInfo.ConvAE, 1)
        MyST1(I).Fall = Math.Round(0.6 * MyST1(I).A * MyST1(I).Fy * DesignSections(nDesignSection).ProjectInfo.ConvE * DesignSections(nDesignSection).ProjectInfo.ConvAE, 1)

        UpdateStrutForm(MyST1(I))

' Reached both after a successful parse and from every rejected input, so Section always holds the
' text as typed.
SetSection:
        I = LST_Struts.SelectedIndex
        I = Math.Max(I, 0)
        MyST1(I).Section = PipeDesignation

    End Sub
    ''' <summary>
    ''' Applies an explicit diameter and thickness to the selected strut, rounding every property to
    ''' RoundDX and the radii to 2 places. SelectedIndex is used unclamped, so a strut must be
    ''' selected.
    ''' </summary>
    Sub UpdateMyPipeProp(ByVal D1 As Double, ByVal T1 As Double)
        Dim I As Integer = LST_Struts.SelectedIndex
        MyST1(I).IsBeam = False
        MyST1(I).IsPipe = True
        MyST1(I).IsCustom = False
        MyST1(I).D = D1
        MyST1(I).tP = T1
        MyST1(I).tw = T1
        MyST1(I).Ixx = PipeI(D1, T1, GeneralInfo.RoundDX)
        MyST1(I).Iyy = MyST1(I).Ixx
        MyST1(I).Sxx = PipeSxx(D1, T1, GeneralInfo.RoundDX)
        MyST1(I).Syy = MyST1(I).Sxx
        MyST1(I).A = PipeA(D1, T1, GeneralInfo.RoundDX)
        MyST1(I).rX = Math.Round(Radius_Gyration(MyST1(I).Ixx, MyST1(I).A), 2)
        MyST1(I).rY = Math.Round(Radius_Gyration(MyST1(I).Iyy, MyST1(I).A), 2)
        MyST1(I).Zxx = PipeZ(D1, T1, GeneralInfo.RoundDX)
        MyST1(I).Zyy = PipeZ(D1, T1, GeneralInfo.RoundDX)
        MyST1(I).J = PipeJ(D1, T1, GeneralInfo.RoundDX)
        MyST1(I).Cw = 1
        MyST1(I).W = MyST1(I).A / 144 * 490   'Pound Per Foot

        'Check IF We Need To CONVERT
        Dim Unum As Integer = DesignSections(nDesignSection).MyInfo.UnitSystem
        If Unum >= 2 Then
            ' In metric, the lb/ft weight is divided by the active system's weight factor and
            ' rounded to its rW digits.
            MyST1(I).W *= (1 / UnitConvert(Unum - 1).W)
            MyST1(I).W = Math.Round(MyST1(I).W, UnitConvert(Unum - 1).rW)
        End If

        UpdateStrutForm(MyST1(I))

    End Sub

    ''' <summary>
    ''' Routes the combo text to the pipe or beam parser according to the checked radio button. Any
    ''' exception is discarded, leaving the strut as it was.
    ''' </summary>
    Private Sub BTN_ApplySection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_ApplySection.Click

        Dim SelSection As String
        Try

            If RB_IsPipe.Checked Then
                SelSection = CBX_Pipe.Text
                Call PipeSectionEnter(SelSection)
            End If

            If RB_IsBeam.Checked Then
                SelSection = CBX_SteelSection.Text
                Call BeamSectionEnterNew(SelSection)
            End If

        Catch er As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only refreshes the text boxes from the typed values and never writes to MyST1. Unparsable D
    ''' or thickness give 0, and an unparsable Fy gives 0.
    ''' </summary>
    Private Sub BTN_Recalculate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Recalculate.Click

        If Me.RB_IsPipe.Checked Then
            Dim D1, T1, Fy1 As Double
            Try
                D1 = CDbl(TXT_D.Text)
                T1 = CDbl(TXT_Tw.Text)
            Catch
                D1 = 0
                T1 = 0
            End Try
            Try
                Fy1 = CDbl(TXT_Fy.Text)
            Catch
                Fy1 = 0
            End Try

            TXT_Afix.Text = CStr(PipeA(D1, T1, GeneralInfo.RoundDX))
            TXT_Ixx.Text = CStr(PipeI(D1, T1, GeneralInfo.RoundDX))
            TXT_Iyy.Text = CStr(PipeI(D1, T1, GeneralInfo.RoundDX))
            TXT_Sxx.Text = CStr(PipeSxx(D1, T1, GeneralInfo.RoundDX))
            TXT_Syy.Text = TXT_Sxx.Text

            TXT_Fmax.Text = CStr(Math.Round(0.9 * Fy1 * PipeA(D1, T1, GeneralInfo.RoundDX), 1))
            TXT_Fall.Text = CStr(Math.Round(0.6 * Fy1 * PipeA(D1, T1, GeneralInfo.RoundDX), 1))

            ' In metric, the capacities are recomputed with the ConvAE factor.
            If DesignSections(nDesignSection).MyInfo.UnitSystem >= 2 Then 'Metric
                TXT_Fmax.Text = CStr(Math.Round(0.9 * Fy1 * PipeA(D1, T1, GeneralInfo.RoundDX) * GeneralInfo.ConvAE, 1))
                TXT_Fall.Text = CStr(Math.Round(0.6 * Fy1 * PipeA(D1, T1, GeneralInfo.RoundDX) * GeneralInfo.ConvAE, 1))
            End If

        End If

    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' When results exist, the user must confirm. Only on OK are GetValues set and the current
        ' stage's IsCalculated flag cleared.
        If IsCalculated Then        'Warning
            Dim Message As String
            Message = "This action will reset project results." & vbCrLf
            Message = Message & "Do you want to proceed?"
            Dim Msg As Integer
            Dim ms As String
            ms = "DeepXcav: Warning"
            ' Language 1 swaps both the caption and the message for the Italian text.
            If LangNumber = 1 Then
                ms = "ParatiePlus: Avviso"
                Message = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                Message = Message & "Si desidera procedere?"
            End If

            Msg = MsgBox(Message, MsgBoxStyle.OkCancel, ms)
            If Msg = MsgBoxResult.Ok Then
                GetValues = True
                IsCalculated = False
                DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False

            End If
        Else
            GetValues = True
        End If

        ' The dialog closes with OK whichever answer was given to the warning.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Appends a copy of the last strut, named with its new index. An upper bound of 2 gives index
    ''' 3 and "New-Strut3", which is then selected and shown.
    ''' </summary>
    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_New1.Click

        Dim Count1 As Integer = MyST1.GetUpperBound(0)
        ReDim Preserve MyST1(Count1 + 1)
        MyST1(Count1 + 1) = MyST1(Count1)
        MyST1(Count1 + 1).Name = "New-Strut" & CStr(Count1 + 1)
        LST_Struts.Items.Add(MyST1(Count1 + 1).Name)
        LST_Struts.SelectedIndex = Count1 + 1
        UpdateStrutForm(MyST1(Count1 + 1))

    End Sub
    ''' <summary>
    ''' Shifts the entries after the selected one down by one and shrinks the array. Count1&gt;0
    ''' means the last remaining strut is never removed.
    ''' </summary>
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_Delete1.Click

        Dim Count1 As Integer = MyST1.GetUpperBound(0)
        Dim I As Integer
        Dim Index As Integer = LST_Struts.SelectedIndex
        If Count1 > 0 And Index >= 0 Then
            For I = Index To Count1 - 1
                MyST1(I) = MyST1(I + 1)
            Next
            ReDim Preserve MyST1(Count1 - 1)
            LST_Struts.Items.RemoveAt(Index)
        End If

    End Sub
    Private Sub RB_RotateCustom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_RotateCustom.CheckedChanged
        ' Custom rotation re-enables the angle box that the vertical and flat options disable.
        If RB_RotateCustom.Enabled Then TXT_AngleB.Enabled = True
    End Sub
    ''' <summary>
    ''' Vertical fixes the rotation at 0 and flat fixes it at 90, each locking the angle box.
    ''' </summary>
    Private Sub RB_IsVertical_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_IsVertical.CheckedChanged
        Dim I As Integer = LST_Struts.SelectedIndex
        If RB_IsVertical.Checked And I >= 0 Then
            TXT_AngleB.Text = CStr(0)
            MyST1(I).Rotation = 0
            MyST1(I).IsFlat = False
            TXT_AngleB.Enabled = False
        End If
    End Sub

    Private Sub RB_IsFlat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_IsFlat.CheckedChanged
        Dim I As Integer = LST_Struts.SelectedIndex
        If RB_IsFlat.Checked And I >= 0 Then
            TXT_AngleB.Text = "90"
            MyST1(I).Rotation = 90
            MyST1(I).IsFlat = True
            TXT_AngleB.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the redesign limits and the keep-same flag into their controls.
    ''' </summary>
    Private Sub Update_RedesignItems(ByVal R As MOD_Redesign.DEEP_Redesign)

        TXT_RED_Dplus.Text = CStr(R.STR_Dplus)
        TXT_RED_Dminus.Text = CStr(R.STR_Dminus)
        TXT_RED_DpMax.Text = CStr(R.STR_DPmax)
        TXT_RED_DPmin.Text = CStr(R.STR_DPmin)
        TXT_RED_Dtp.Text = CStr(R.STR_TP_DT)
        If R.STR_KeepSame Then CHK_RED_KeepSame.Checked = True Else CHK_RED_KeepSame.Checked = False

    End Sub

    Private Sub CHK_RED_KeepSame_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RED_KeepSame.CheckedChanged

        ' The keep-same group is editable only while its box is checked.
        If CHK_RED_KeepSame.Checked Then
            GRB_KeepSame.Enabled = True
        Else
            GRB_KeepSame.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Each list has its own Try, so a failure on concrete does not stop the steel list from
    ''' filling.
    ''' </summary>
    Private Sub UpdateMaterials1()

        Try
            UpdateMaterialList(CBX_ConcMat, Concrete)
        Catch ex As Exception

        End Try
        Try
            UpdateMaterialList(CBX_SteelMat, Steel)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs on both validation and value change. It copies the chosen concrete's Fc and E into the
    ''' form, then stores the material index and all four moduli on the selected strut. Any parse
    ''' error is swallowed.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_ConcMat.Validated, CBX_ConcMat.SelectedValueChanged

        Dim NumMat As Integer = CBX_ConcMat.SelectedIndex
        If NumMat >= 0 Then
            Try

                CBX_Fc.Text = CStr(Concrete(NumMat).Fc)
                TXT_Econc.Text = CStr(Math.Round(Concrete(NumMat).E, 2))
                Dim Fc As String = CStr(sender.text)

                Dim I As Integer = LST_Struts.SelectedIndex
                MyST1(I).ConcMatIndex = NumMat
                MyST1(I).Fy = CDbl(TXT_Fy.Text)
                MyST1(I).FcConc = CDbl(CBX_Fc.Text)
                MyST1(I).E = CDbl(TXT_E.Text)
                MyST1(I).Econc = CDbl(TXT_Econc.Text)


            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Stores the steel index and copies its first strength and E into the form and the strut, then
    ''' recomputes the capacities.
    ''' </summary>
    Private Sub CBX_SteelMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_SteelMat.Validated, CBX_SteelMat.SelectedValueChanged
        Dim NumMat As Integer = CBX_SteelMat.SelectedIndex
        If NumMat >= 0 Then

            Try

                Dim I As Integer = LST_Struts.SelectedIndex
                MyST1(I).SteelMatIndex = NumMat
                TXT_Fy.Text = CStr(Steel(NumMat).Ft(0))
                TXT_E.Text = CStr(Math.Round(Steel(NumMat).E, 2))
                Dim Stext As String = CStr(sender.text)
                MyST1(I).Fy = CDbl(TXT_Fy.Text)
                If IsNumeric(CBX_Fc.Text) Then MyST1(I).FcConc = CDbl(CBX_Fc.Text)
                MyST1(I).E = CDbl(TXT_E.Text)
                If IsNumeric(TXT_Econc.Text) Then MyST1(I).Econc = CDbl(TXT_Econc.Text)

                Try
                    MyST1(I).Fmax = Math.Round(0.9 * MyST1(I).A * MyST1(I).Fy, 1)
                    MyST1(I).Fall = Math.Round(0.6 * MyST1(I).A * MyST1(I).Fy, 1)

                    ' In metric, the capacities are multiplied by 0.1 and kept to 2 decimals. A=10
                    ' and Fy=345 give Fmax 3105, which becomes 310.5.
                    If DesignSections(nDesignSection).MyInfo.UnitSystem >= 2 Then 'Metric

                        MyST1(I).Fmax = MyST1(I).Fmax * 0.1
                        MyST1(I).Fall = MyST1(I).Fall * 0.1
                        MyST1(I).Fall = Math.Round(MyST1(I).Fall, 2)
                        MyST1(I).Fmax = Math.Round(MyST1(I).Fmax, 2)
                    End If
                    TXT_Fmax.Text = CStr(MyST1(I).Fmax)
                    TXT_Fall.Text = CStr(MyST1(I).Fall)
                    UpdateStrutForm(MyST1(I))

                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub CHK_ManualEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_ManualEdit.CheckedChanged

        If sender.Checked = True Then
            EfgGroupBox4.Enabled = True
        Else
            EfgGroupBox4.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Fires on index change and only refreshes the Fy and E text boxes, leaving the strut
    ''' unchanged.
    ''' </summary>
    Private Sub CBX_SteelMat_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_SteelMat.SelectedIndexChanged

        Dim NumMat As Integer = CBX_SteelMat.SelectedIndex
        If NumMat >= 0 Then

            Try

                TXT_Fy.Text = CStr(Steel(NumMat).Ft(0))
                TXT_E.Text = CStr(Math.Round(Steel(NumMat).E, 2))

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' When the flag is set, relabels the property captions with h, b, Iy, Iz and similar symbols.
    ''' It never restores the defaults.
    ''' </summary>
    Private Sub UpdateEUdesignations(ByRef ShowEUdim As Boolean)

        If ShowEUdim = False Then Exit Sub
        D_D.Text = "h"
        D_bf.Text = "b"
        D_Cw.Text = "Iw"
        D_Ixx.Text = "Iy"
        D_Iyy.Text = "Iz"
        D_j.Text = "It"
        D_rx.Text = "iy"
        D_ry.Text = "iz"
        D_rT.Text = "it"
        D_Sxx.Text = "Wel.y"
        D_Syy.Text = "Wel.z"
        D_Zxx.Text = "Wpl.y"
        D_Zyy.Text = "Wpl.z"

    End Sub

    ''' <summary>
    ''' Bound to Click, it stores the box's state on the selected strut, and errors are ignored.
    ''' </summary>
    Private Sub CHK_ModelAsElastic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles CHK_ModelAsElastic.Click
        Try
            Dim I As Integer = LST_Struts.SelectedIndex
            MyST1(I).ModelAsElastic = CHK_ModelAsElastic.Checked

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hands this form to the localization module to set its captions.
    ''' </summary>
    Private Sub InitFormLocale()
        Dim frm As Form
        frm = Me
        MOD_Localization.InitFormLocale(frm)
    End Sub
End Class
