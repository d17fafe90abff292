' Collects the choices for building a 3D model in a modal dialog, then runs the generation from
' the shared model arrays (Perimeters3D, DesignSections, Surfaces3D, WallPerimeters, NODES,
' NODES_VAR). The second constructor fills the combo boxes, calls ShowDialog, and after the dialog
' closes reads the controls and passes them to Gen3D_ModelWizard. It reports success through its
' ByRef MyB argument. The GenModelB flag links the OK button to the generation step. Validating
' handlers hold focus on bad numeric input and flag it with ErrorProvider1, and the Click handlers
' enable or disable dependent controls.
Imports NORNETO.MOD_Draw2DPlan

Public Class FRM_3Dwizard

    ''' <summary>
    ''' Set True only in BTNOk_Click and read by the second constructor once ShowDialog returns;
    ''' Cancel or closing the window leaves it False, so no model is generated and MyB is not
    ''' touched.
    ''' </summary>
    Private GenModelB As Boolean = False
    Public askShow3D As Boolean = False
    ''' <summary>
    ''' Assigned by the second constructor and used by BTNOk_Click to call finishWizard3D; the first
    ''' constructor leaves it Nothing.
    ''' </summary>
    Public deepMainRef As DeepMainElegant = Nothing

    ''' <summary>
    ''' Builds the form without loading any model data and hands it, with xDoc and node, to
    ''' AddControlFormToXml; nothing is generated on this path.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    ' This subroutine generates the necessary 3D elements for the DEEP 3D model
    '  to generate the 3D model the % use the latest 3D surface and the
    '  latest 3D perimeter
    Public Sub New(ByVal nSection1 As Integer, ByVal iWall As Integer, ByRef MyB As Boolean, ByRef mainRef As DeepMainElegant)
        Dim ip, nPer As Integer
        Dim is_var As Boolean
        Dim m_message As String

        ' Stored before ShowDialog because BTNOk_Click calls back through it while the dialog is
        ' open.
        deepMainRef = mainRef

        InitializeComponent()
        InitFormLocale()

        Try
            ' GetUpperBound throws when Perimeters3D is Nothing; the Catch then disables OK so
            ' generation cannot start. With three perimeters nPer is 2 and the last one is
            ' preselected, which fires CBX_Per_SelectedIndexChanged and fills TXT_X, TXT_Y and
            ' TXT_Z.
            nPer = Perimeters3D.GetUpperBound(0)
            For ip = 0 To nPer
                CBX_Per.Items.Add(Perimeters3D(ip).Name)
            Next ip
            CBX_Per.SelectedIndex = nPer
            CBX_Per.Enabled = True
        Catch ex As Exception
            CBX_Per.Enabled = False
            BTNOk.Enabled = False
            MsgBox("You need to have at least one perimeter available in order to generate a model", , "DEEP: Warning")
        End Try

        Update_DS_List(DesignSections)
        ' Setting the section index fires CBX_DS_SelectedIndexChanged, which rebuilds CBX_WI, so
        ' the wall index can only be set after this.
        CBX_DS.SelectedIndex = nSection1
        CBX_WI.SelectedIndex = iWall
        Update_SUR3Dlist(Surfaces3D)
        Update_WallPerimeterCBX(WallPerimeters)

        Try
            ' An empty Catch is enough because Update_WallPerimeterCBX has already switched to a
            ' new wall perimeter when WallPerimeters is Nothing.
            CBX_WP.SelectedIndex = WallPerimeters.GetUpperBound(0)
        Catch ex As Exception

        End Try
        CBX_WI.SelectedIndex = iWall

        ' Blocks until OK or Cancel hides the form; the code below then runs inside this
        ' constructor, and the form is disposed before New returns, so results travel through MyB
        ' and the shared arrays.
        Me.ShowDialog()

        ' ***** Read Data from Form controls
        Dim per1 As Integer
        Dim nWall As Integer
        Dim nSec As Integer
        ' A value of -1 is passed to Gen3D_ModelWizard when no existing surface (nSurf) or wall
        ' perimeter (nWP1) is chosen.
        Dim nSurf As Integer = -1
        Dim nWP1 As Integer = -1
        Dim is_easy As Boolean = False
        Dim isRightSurfLevels As Boolean = False

        Try
            If GenModelB Then
                ' start to fill information required for 3D model

                per1 = Math.Max(CBX_Per.SelectedIndex, 0)
                nSec = Math.Max(CBX_DS.SelectedIndex, 0)
                nWall = Math.Max(CBX_WI.SelectedIndex, 0)
                isRightSurfLevels = CHK_GenAllWales.Checked
                If RB_NewWallPerimeter.Checked Then
                    nWP1 = -1
                Else
                    nWP1 = Math.Max(CBX_WP.SelectedIndex, 0)
                End If
                If RB_Sur0.Checked Then
                    nSurf = Math.Max(CBX_SUR.SelectedIndex, 0)
                Else
                    nSurf = -1
                End If

                is_var = CHK_ResetEL.Checked

                ' add data if easy option is selected
                Dim Initial_stage As Integer
                Dim ShapeTypeRectangular As Boolean = False

                If CHK_Easy.Checked Then
                    ' is_easy becomes True only when a fresh perimeter is appended below, and it
                    ' is passed on to the perimeter builders.
                    is_easy = False

                    If CHK_NewPer.Checked Then
                        ' Grows the shared perimeter array by one, e.g. upper bound 2 becomes 3,
                        ' named "Excavation perimeter 3", and per1 is redirected to it. A Nothing
                        ' array makes GetUpperBound throw into the outer Catch.
                        nPer = Perimeters3D.GetUpperBound(0)
                        nPer = nPer + 1
                        ReDim Preserve Perimeters3D(nPer)
                        Perimeters3D(nPer).Name = "Excavation perimeter " & nPer
                        per1 = nPer
                        is_easy = True
                    End If

                    ' CDbl throws on text that is not numeric; the outer Catch reports it and sets
                    ' MyB False. ShapeTypeRectangular is set True only on this branch.
                    If RB_Rect.Checked Then
                        ShapeTypeRectangular = True
                        Dim xs, ys, zs, dxb, dyb, thetas As Double
                        xs = CDbl(TXT_X.Text)
                        ys = CDbl(TXT_Y.Text)
                        zs = CDbl(TXT_Z.Text)
                        dxb = CDbl(TXT_DX.Text)
                        dyb = CDbl(TXT_DY.Text)
                        thetas = CDbl(TXT_Theta.Text)
                        Gen3D_WizardRectPerimeter(Perimeters3D(per1), NODES, NODES_VAR, xs, ys, zs, dxb, dyb, thetas, is_easy)
                    End If

                    If RB_Circ.Checked Then
                        Dim xs, ys, zs, rs As Double
                        Dim Ns As Integer
                        xs = CDbl(TXT_X.Text)
                        ys = CDbl(TXT_Y.Text)
                        zs = CDbl(TXT_Z.Text)
                        rs = CDbl(TXT_R.Text)
                        ' CInt rounds, so "7.6" gives 8 segments.
                        Ns = CInt(TXT_Rsegs.Text)
                        Gen3D_WizardCircularPerimeter(Perimeters3D(per1), NODES, NODES_VAR, xs, ys, zs, rs, Ns, is_easy)
                    End If
                End If
                ' load solution stage value
                Initial_stage = CInt(TXT_StageZero.Text)
                ' A negative stage is raised to 0. CInt uses banker's rounding, so "2.5" becomes
                ' 2.
                If Initial_stage < 0 Then
                    Initial_stage = 0
                End If
                Gen3D_ModelWizard(per1, nSurf, nWP1, DesignSections(nSec), nSec, nWall, Perimeters3D, NODES, NODES_VAR, WallPerimeters, WaleSegments, Surfaces3D, is_var, Initial_stage, ShapeTypeRectangular, isRightSurfLevels)

                ' Reached only when Gen3D_ModelWizard returns without throwing.
                MyB = True
            End If
        Catch ex As Exception
            m_message = "Error in 3D wizard model generation." & vbCrLf
            ' ex.ToString adds the exception type and stack trace to the message.
            m_message += ex.ToString
            MsgBox(m_message, , "DEEP: Error in 3D model Wizard")
            MyB = False
        End Try

        ' ***** dispose of form
        Try
            ' Disposal errors are ignored so the constructor still returns normally.
            Me.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears the list first, so repeated calls do not duplicate entries. There is no Try here, so
    ''' a Nothing array throws out to the constructor's caller.
    ''' </summary>
    Private Sub Update_DS_List(ByRef DS() As DesignSection)
        Dim i, iL As Integer

        CBX_DS.Items.Clear()

        iL = DS.GetUpperBound(0)
        For i = 0 To iL
            CBX_DS.Items.Add(DS(i).Name)
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds the wall list for the chosen section. If that section's MyWall is Nothing, the
    ''' exception is swallowed after CBX_WI has already been cleared, leaving it empty.
    ''' </summary>
    Private Sub CBX_DS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_DS.SelectedIndexChanged
        Dim i, iL, ids As Integer

        ids = CBX_DS.SelectedIndex

        Try
            If ids >= 0 Then
                CBX_WI.Items.Clear()
                iL = DesignSections(ids).MyWall.GetUpperBound(0)
                For i = 0 To iL
                    CBX_WI.Items.Add(DesignSections(ids).MyWall(i).Name)
                Next i
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each entry is shown as "index: name", e.g. "0: Wall A", and the last one is selected. If WP
    ''' is Nothing, the Catch falls back to a new wall perimeter. The list is not cleared first.
    ''' </summary>
    Private Sub Update_WallPerimeterCBX(ByRef WP() As WallPerimeter)
        Dim i, iL, id As Integer

        Try
            id = WP.GetUpperBound(0)
            iL = WP.GetUpperBound(0)
            For i = 0 To iL
                CBX_WP.Items.Add(CStr(i) & ": " & WP(i).Name)
            Next i

            CBX_WP.SelectedIndex = id
        Catch ex As Exception
            RB_NewWallPerimeter.Checked = True
        End Try
    End Sub

    ''' <summary>
    ''' With two or more surfaces (id &gt;= 1) RB_SUR2 becomes the default; with exactly one,
    ''' RB_Sur0 does. For three surfaces, id is 2, RB_SUR2 is checked, and the third surface is
    ''' selected. If S is Nothing, the list is disabled and RB_SUR2 is forced.
    ''' </summary>
    Private Sub Update_SUR3Dlist(ByRef S() As Surface3D)
        Dim i, iL, id As Integer

        Try
            id = S.GetUpperBound(0)
            iL = id
            For i = 0 To iL
                CBX_SUR.Items.Add(S(i).Name)
            Next i

            If id >= 1 Then
                RB_SUR2.Checked = True
            Else
                RB_Sur0.Checked = True
            End If

            CBX_SUR.SelectedIndex = id
        Catch ex As Exception
            CBX_SUR.Enabled = False
            RB_SUR2.Enabled = False
            RB_SUR2.Checked = True
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a new wall perimeter disables the existing-perimeter list and ticks CHK_NewPer.
    ''' Reading the upper bound serves only to throw when WallPerimeters is Nothing, which keeps the
    ''' list disabled.
    ''' </summary>
    Private Sub RB_NewWallPerimeter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RB_NewWallPerimeter.Checked Then
            CBX_WP.Enabled = False
            CHK_NewPer.Checked = True
        Else
            Try
                Dim nx As Integer = WallPerimeters.GetUpperBound(0)
                CBX_WP.Enabled = True
            Catch ex As Exception
                CBX_WP.Enabled = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' RB_SUR2 means no existing surface index is sent (nSurf = -1), so the list is disabled. If
    ''' Surfaces3D is Nothing, both the RB_Sur0 option and the list are turned off.
    ''' </summary>
    Private Sub RB_SUR2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim nx As Integer = Surfaces3D.GetUpperBound(0)
            If RB_SUR2.Checked Then
                CBX_SUR.Enabled = False
            Else
                CBX_SUR.Enabled = True
            End If
        Catch ex As Exception
            RB_Sur0.Enabled = False
            CBX_SUR.Enabled = False
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Must be set before the dialog ends, because the constructor checks it right after
        ' ShowDialog.
        GenModelB = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
        ' ShowDialog returns only after this handler finishes, so finishWizard3D runs before the
        ' constructor reads the controls and generates the model.
        deepMainRef.finishWizard3D(Me)
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' GenModelB stays False, so the constructor skips generation.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub CHK_Easy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CHK_Easy.Checked Then
            GRB_Easy.Enabled = True
        Else
            GRB_Easy.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The circular shape needs a radius and a segment count; the rectangular shape needs DX, DY
    ''' and a rotation angle, so each set is enabled only for its shape.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RB_Circ.Checked Then
            TXT_R.Enabled = True
            TXT_Rsegs.Enabled = True
            TXT_DX.Enabled = False
            TXT_DY.Enabled = False
            TXT_Theta.Enabled = False
        Else
            TXT_R.Enabled = False
            TXT_Rsegs.Enabled = False
            TXT_DX.Enabled = True
            TXT_DY.Enabled = True
            TXT_Theta.Enabled = True
        End If
    End Sub

    Private Sub CBX_Per_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_Per.SelectedIndexChanged
        Dim per1 As Integer = -1

        Try
            per1 = CBX_Per.SelectedIndex
            ' Any selected perimeter, index 0 included, copies its first node into the reference
            ' point.
            If per1 >= 0 Then
                ' IsVAR(0) decides which node array holds the first node. For NODES_VAR, the first
                ' entry of its Z array is used. Any error, such as an empty N1, is swallowed and
                ' the text boxes keep their values.
                If Perimeters3D(per1).IsVAR(0) = False Then
                    TXT_X.Text = NODES(Perimeters3D(per1).N1(0)).X
                    TXT_Y.Text = NODES(Perimeters3D(per1).N1(0)).Y
                    TXT_Z.Text = NODES(Perimeters3D(per1).N1(0)).Z
                Else
                    TXT_X.Text = NODES_VAR(Perimeters3D(per1).N1(0)).X
                    TXT_Y.Text = NODES_VAR(Perimeters3D(per1).N1(0)).Y
                    TXT_Z.Text = NODES_VAR(Perimeters3D(per1).N1(0)).Z(0)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CHK_NewPer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Acts only while CHK_Easy is ticked. A new perimeter forces a new wall perimeter and
        ' locks GroupBox2. Unticking it offers existing wall perimeters again only when the array
        ' has entries; an empty array has upper bound -1 and still forces a new one.
        If CHK_Easy.Checked Then
            If CHK_NewPer.Checked Then
                GroupBox2.Enabled = False
                RB_NewWallPerimeter.Checked = True
                RB_UseExistingWallPerimeter.Enabled = False
                CBX_WP.Enabled = False
            Else
                GroupBox2.Enabled = True

                Try
                    Dim nx As Integer = WallPerimeters.GetUpperBound(0)
                    If nx >= 0 Then
                        RB_UseExistingWallPerimeter.Enabled = True
                        CBX_WP.Enabled = True
                    Else
                        RB_NewWallPerimeter.Checked = True
                        RB_NewWallPerimeter.Enabled = True
                        RB_UseExistingWallPerimeter.Enabled = False
                        CBX_WP.Enabled = False
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Throws with a message that the caller shows through ErrorProvider1. CDbl keeps the sign, so
    ''' "-0.4" is rejected.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ' sender is late bound, so .Text is resolved at run time. The empty-text check comes
        ' before IsNumeric, so a blank field gets the "required" message, and zero is accepted.
        Dim Test As Double
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        Dim tmp_string As String = sender.Text
        If IsNumeric(tmp_string) = False Then
            Throw New Exception("Enter a numeric value")
        End If
        If IsNumeric(tmp_string) = True Then
            Test = CDbl(sender.Text)
            If Test < 0 Then
                Throw New Exception("Enter a positive value")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blank text is replaced with "0" rather than rejected; no range check is made.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        Dim Test As Long
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            Dim tmp_string As String = sender.Text
            If IsNumeric(tmp_string) = False Then
                Throw New Exception("Enter a numeric value")
            End If
        End If
    End Sub

    Private Sub TXT_dim_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Rsegs.Validated, TXT_R.Validated, TXT_Theta.Validated, TXT_StageZero.Validated, TXT_X.Validated, TXT_Y.Validated, TXT_Z.Validated, TXT_DX.Validated, TXT_DY.Validated
        ' Clears the error icon once the control passes its Validating handler.
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_coord_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Y.Validating, TXT_Z.Validating
        Try
            ' Coordinates may be negative or blank (blank becomes 0); only non-numeric text
            ' cancels the focus change.
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_DX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_DX.Validating, TXT_DY.Validating, TXT_R.Validating
        Dim default_min_value As Double
        Dim Screen_Message As String
        Dim tmp_value As Double
        Try
            ValidatePositiveNumber(sender)
            ' check test value
            Select Case GeneralInfo.UnitSystem
                Case ENUMS.UnitSystem_Type.SI_MKS_UNITS
                    default_min_value = 4
                Case ENUMS.UnitSystem_Type.Imperial_FPS_Units
                    default_min_value = 2
            End Select

            tmp_value = sender.text
            If tmp_value < default_min_value Then
                Screen_Message = "Typical dimensions are greater than " & default_min_value & vbCrLf
                Screen_Message += "Would you like to use " & default_min_value & "?"
                If MsgBox(Screen_Message, MsgBoxStyle.YesNo, "DEEP: Recommendation") = 6 Then
                    sender.text = default_min_value
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Rsegs_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Rsegs.Validating
        Dim default_min_value As Double
        Dim Screen_Message As String
        ' Assigning the text to an Int32 rounds it, e.g. "7.6" becomes 8, and the rounded value is
        ' written back. A value such as "4" prompts, and Yes replaces it with 6.
        Dim tmp_value As Int32
        Try
            ValidatePositiveNumber(sender)
            ' check test value
            default_min_value = 6

            tmp_value = sender.text
            If tmp_value < default_min_value Then
                Screen_Message = "Typically " & default_min_value & " or more segments are used for circular shafts." & vbCrLf
                Screen_Message += "Would you like to use " & default_min_value & " number of segments?"
                If MsgBox(Screen_Message, MsgBoxStyle.YesNo, "DEEP: Recommendation") = 6 Then
                    tmp_value = default_min_value
                End If
            End If
            sender.text = tmp_value
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_THETA_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Theta.Validating
        Dim min_value, max_value As Double
        Dim Screen_Message As String
        Dim tmp_value As Double
        Try
            ValidateNumber(sender)
            ' check test value
            min_value = -360
            max_value = 360

            tmp_value = sender.text
            ' The bounds are inclusive, so 360 and -360 pass and 400 is rejected. A blank angle
            ' becomes 0 first.
            If tmp_value < min_value Or tmp_value > max_value Then
                Screen_Message = "Rotation angle must be between 360 and -360 degrees" & vbCrLf
                Throw (New Exception(Screen_Message))
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_StageZero_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_StageZero.Validating
        Dim default_min_value As Double
        Dim Screen_Message As String
        Dim tmp_value As Int32
        Try
            ValidateNumber(sender)
            ' check test value
            default_min_value = 6
            tmp_value = sender.text
            ' A negative stage is reset to "0" and still raises an error, so the field shows 0 and
            ' keeps focus until it is left again. A decimal such as "2.5" is stored back as 2
            ' through Int32 conversion.
            If tmp_value < 0 Then
                Screen_Message = "Initial stage must be Zero or greater."
                sender.text = 0
                Throw (New Exception(Screen_Message))
            End If
            sender.text = tmp_value
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to Click, and applies the same enable rule for GRB_Easy as CHK_Easy_CheckedChanged.
    ''' </summary>
    Private Sub CheckBox1_Click(sender As System.Object, e As System.EventArgs) Handles CHK_Easy.Click
        If CHK_Easy.Checked Then
            GRB_Easy.Enabled = True
        Else
            GRB_Easy.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Wired to Click, and applies the same rule as CHK_NewPer_CheckedChanged, so the two must be
    ''' kept in step.
    ''' </summary>
    Private Sub CheckBox1_Click_1(sender As System.Object, e As System.EventArgs) Handles CHK_NewPer.Click
        If CHK_Easy.Checked Then
            If CHK_NewPer.Checked Then
                GroupBox2.Enabled = False
                RB_NewWallPerimeter.Checked = True
                RB_UseExistingWallPerimeter.Enabled = False
                CBX_WP.Enabled = False
            Else
                GroupBox2.Enabled = True

                Try
                    Dim nx As Integer = WallPerimeters.GetUpperBound(0)
                    If nx >= 0 Then
                        RB_UseExistingWallPerimeter.Enabled = True
                        CBX_WP.Enabled = True
                    Else
                        RB_NewWallPerimeter.Checked = True
                        RB_NewWallPerimeter.Enabled = True
                        RB_UseExistingWallPerimeter.Enabled = False
                        CBX_WP.Enabled = False
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The circle fields are enabled and the rectangle fields disabled, mirroring RB_Rect_Click.
    ''' </summary>
    Private Sub RadioButton2_Click(sender As System.Object, e As System.EventArgs) Handles RB_Circ.Click
        TXT_R.Enabled = True
        TXT_Rsegs.Enabled = True
        TXT_DX.Enabled = False
        TXT_DY.Enabled = False
        TXT_Theta.Enabled = False
    End Sub

    Private Sub RB_Rect_Click(sender As System.Object, e As System.EventArgs) Handles RB_Rect.Click
        TXT_R.Enabled = False
        TXT_Rsegs.Enabled = False
        TXT_DX.Enabled = True
        TXT_DY.Enabled = True
        TXT_Theta.Enabled = True
    End Sub

    ''' <summary>
    ''' Click twin of RB_NewWallPerimeter_CheckedChanged, with the same rule.
    ''' </summary>
    Private Sub RadioButton2_Click_1(sender As System.Object, e As System.EventArgs) Handles RB_NewWallPerimeter.Click
        If RB_NewWallPerimeter.Checked Then
            CBX_WP.Enabled = False
            CHK_NewPer.Checked = True
        Else
            Try
                Dim nx As Integer = WallPerimeters.GetUpperBound(0)
                CBX_WP.Enabled = True
            Catch ex As Exception
                CBX_WP.Enabled = False
            End Try
        End If
    End Sub

    Private Sub RadioButton1_Click(sender As System.Object, e As System.EventArgs) Handles RB_UseExistingWallPerimeter.Click
        ' Tests RB_NewWallPerimeter rather than this button, so both wall-perimeter buttons follow
        ' one rule: the list is enabled whenever the new option is off and WallPerimeters is not
        ' Nothing.
        If RB_NewWallPerimeter.Checked Then
            CBX_WP.Enabled = False
            CHK_NewPer.Checked = True
        Else
            Try
                Dim nx As Integer = WallPerimeters.GetUpperBound(0)
                CBX_WP.Enabled = True
            Catch ex As Exception
                CBX_WP.Enabled = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both surface buttons share one rule: the list is enabled only when RB_SUR2 is unchecked and
    ''' Surfaces3D exists.
    ''' </summary>
    Private Sub RadioButton2_Click_2(sender As System.Object, e As System.EventArgs) Handles RB_SUR2.Click
        Try
            Dim nx As Integer = Surfaces3D.GetUpperBound(0)
            If RB_SUR2.Checked Then
                CBX_SUR.Enabled = False
            Else
                CBX_SUR.Enabled = True
            End If
        Catch ex As Exception
            RB_Sur0.Enabled = False
            CBX_SUR.Enabled = False
        End Try

    End Sub

    Private Sub RadioButton1_Click_1(sender As System.Object, e As System.EventArgs) Handles RB_Sur0.Click
        Try
            Dim nx As Integer = Surfaces3D.GetUpperBound(0)
            If RB_SUR2.Checked Then
                CBX_SUR.Enabled = False
            Else
                CBX_SUR.Enabled = True
            End If
        Catch ex As Exception
            RB_Sur0.Enabled = False
            CBX_SUR.Enabled = False
        End Try
    End Sub

    ' ***************************************
    ' Localization Code
    ' ***************************************
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
