Partial Public Class FRM_Wizard
    Inherits System.Windows.Forms.Form

    ' Unit system (1..6) the wizard's boxes are currently expressed in.
    Private WizUnitSystem As Integer = 1

#Region "Members called by the constructor"

    ''' <summary>
    ''' Delegates the translation of the form's texts to the shared localization module, which
    ''' receives the form itself.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Section lists of the wall page: soldier-pile beams and sheet piles (as FRM_Wall).
    ''' </summary>
    Private Sub UpdateShapeLists()
        ' Each list is filled in its own Try, so an exception while reading the sheet-pile data
        ' leaves that list as it is and the beam list is still filled.
        Try
            MOD_SheetPiles.PopulateSheetPileList(CBX_SheetPile1)
        Catch ex As Exception
        End Try
        Try
            ' The beam list follows the size standard of the current design section, so the wizard
            ' offers the same shapes as that section's wall editor.
            MOD_SteelBeams.UpdateBeamListFromDataBase(CBX_SoldierPile1, DesignSections(nSectionCur).SizeStandard, ModMain.ReadMetricSteelMemberDatabase, False, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Initial values: the wall of the section (MyW1, in the section's units) and the default
    ''' dimensions of the designer (English values) converted to unit system MyU.
    ''' </summary>
    Private Sub Initialize_Wiz(ByVal MyU As Integer)
        ' A unit system of zero or below is taken as 1 (English), so the conversion in
        ' SetUnitDefaults never looks up UnitConvert(-1).
        WizUnitSystem = Math.Max(MyU, 1)
        Try
            ' Copies the wizard's wall (MyW1) into the boxes as they are, in the section's own
            ' units; a failure leaves the remaining boxes at their designer values.
            TXT_Top.Text = MyW1.Top
            TXT_Hwall.Text = MyW1.L
            TXT_Dwall.Text = MyW1.W
            TXT_Swall.Text = MyW1.S
            TXT_Sact.Text = MyW1.Sact
            TXT_Spas.Text = MyW1.Spass
            CBX_SoldierPile1.Text = MyW1.Beam.DES
            CBX_SheetPile1.Text = MyW1.Sheet.Designation
        Catch ex As Exception
        End Try

        ' Excavation depth, width and water level from the last stage of the section.
        Try
            ' The excavation geometry is taken from the last stage of the current section, which
            ' is the deepest stage the wizard starts from.
            Dim DS As DesignSection = DesignSections(nSectionCur)
            Dim ST As Stage = DS.Stages(DS.Stages.GetUpperBound(0))
            ' The excavation level is the lower of the last point of the left surface and the
            ' first point of the right surface.
            Dim Zexc As Double = Math.Min(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y)
            Dim D As Double = MyW1.Top - Zexc
            ' A depth outside the range (0, L) falls back to two thirds of the wall length, e.g. a
            ' 30 long wall gets D = 20.
            If D <= 0 Or D >= MyW1.L Then D = MyW1.L * 2.0 / 3.0
            TXT_D.Text = Math.Round(D, 2)
            ' The width is the distance from the wall's right face (X + W) to the project's right
            ' boundary; when none is left it becomes twice the wall length.
            Dim B As Double = DS.ProjectInfo.Right - (MyW1.X + MyW1.W)
            If B <= 0 Then B = 2.0 * MyW1.L
            TXT_B.Text = Math.Round(B, 2)
            TXT_GWT.Text = Math.Round(DS.Water(0).Z(0), 2)
        Catch ex As Exception
        End Try

        ' Soldier piles, and any type not listed here, select the soldier-pile button.
        Select Case MyW1.WallType
            Case MOD_Wall.E_WallType.SheetPile : RB_SheetPile.Checked = True
            Case MOD_Wall.E_WallType.SecantPile : RB_SecantPile.Checked = True
            Case MOD_Wall.E_WallType.TangentPile : RB_TangentPile.Checked = True
            Case MOD_Wall.E_WallType.DiaphragmWall : RB_DiaphragmWall.Checked = True
            Case MOD_Wall.E_WallType.SPTcorrectedWall : RB_SPTCWall.Checked = True
            Case MOD_Wall.E_WallType.CustomWall : RB_Custom.Checked = True
            Case Else : RB_SoldierPile.Checked = True
        End Select

        ' Defaults first, then the unit labels, then the enabling, which depends on the buttons
        ' just checked.
        SetUnitDefaults(WizUnitSystem)
        UpdateWizardUnits(WizUnitSystem)
        UpdateWizardEnabling()
    End Sub

    ''' <summary>
    ''' The unit-dependent default inputs (designer values are English: ft, ksf, k/in).
    ''' </summary>
    Private Sub SetUnitDefaults(ByVal MyU As Integer)
        ' English (unit system 1) keeps the designer values with factor 1 and one decimal; every
        ' other system converts from English and rounds to two decimals.
        Dim fL As Double = 1, fS As Double = 1, fK As Double = 1, nR As Integer = 1
        If MyU >= 2 Then
            Dim CU As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
            fL = CU.L
            fS = CU.S
            ' The spring stiffness is a force per length, so its factor is the force factor over
            ' the length factor.
            fK = CU.F / CU.Dx
            nR = 2
        End If
        ' With a length factor of 0.3048, for example, the 15 default becomes Math.Round(4.572, 2)
        ' = 4.57.
        TXT_Lb.Text = Math.Round(15 * fL, nR)
        TXT_Lfix.Text = Math.Round(25 * fL, nR)
        TXT_S.Text = Math.Round(10 * fL, nR)
        TXT_h.Text = Math.Round(10 * fL, nR)
        TXT_h2.Text = Math.Round(2 * fL, nR)
        TXT_D1.Text = Math.Round(8 * fL, nR)
        TXT_CantD.Text = Math.Round(10 * fL, nR)
        TXT_LQ1.Text = Math.Round(10 * fL, nR)
        TXT_LQ2.Text = Math.Round(10 * fL, nR)
        TXT_LQ_Triang.Text = Math.Round(15 * fL, nR)
        ' Surcharge pressures always keep three decimals, whatever the unit system.
        TXT_q1.Text = Math.Round(0.24 * fS, 3)
        TXT_q2.Text = Math.Round(0.1 * fS, 3)
        TXT_Qtriang.Text = Math.Round(0.3 * fS, 3)
        TXT_K.Text = Math.Round(100 * fK, 0)
    End Sub

    ''' <summary>
    ''' Unit labels of the pages: lengths, surcharge pressures and spring stiffness.
    ''' </summary>
    Private Sub UpdateWizardUnits(ByVal MyU As Integer)
        Dim MyI As MODprojectInfo.ProjectInformation
        ' A throwaway project information record filled for unit system MyU supplies the unit
        ' names; the section's own record is not touched.
        MODprojectInfo.ResetProjectInfo(MyI, MyU)
        ' A label in the array that does not exist is skipped rather than raising an exception.
        For Each L As Label In New Label() {LAB_L1, LAB_L2, LAB_L3, LAB_L4, LAB_L5, LAB_L6, LAB_L7, LAB_L8, LAB_L9, LAB_L10, LAB_L11, LAB_L12, LAB_L13, LAB_L14, LAB_L15, LAB_L16, Label37}
            If L IsNot Nothing Then L.Text = MyI.UnitL
        Next
        LAB_Q1.Text = MyI.UnitS
        LAB_Q2.Text = MyI.UnitS
        LAB_Q3.Text = MyI.UnitS
        ' The spring stiffness unit is built as force over displacement, e.g. "k/in".
        LAB_SP1.Text = MyI.UnitF & "/" & MyI.UnitD
    End Sub

    ''' <summary>
    ''' Enables the inputs that belong to the options chosen (UI only: the Wizard* routines of
    ''' ModMain read the buttons themselves).
    ''' </summary>
    Private Sub UpdateWizardEnabling()
        ' Wall type: the section lists and the separate active/passive spacings.
        CBX_SoldierPile1.Enabled = RB_SoldierPile.Checked And Not CHK_UseExistingWall.Checked
        ' A section list can be used only for its own wall type, and not when an existing wall
        ' section is taken instead.
        CBX_SheetPile1.Enabled = RB_SheetPile.Checked And Not CHK_UseExistingWall.Checked
        ' Separate active and passive spacings apply only to soldier piles; other types get both
        ' from the wall spacing in RB_WallType_Changed.
        TXT_Sact.Enabled = RB_SoldierPile.Checked
        TXT_Spas.Enabled = RB_SoldierPile.Checked
        BTN_Edit_RT_Wall.Visible = RB_RT_Wall.Checked
        CBX_WallSections.Enabled = CHK_UseExistingWall.Checked
        ' An existing wall section brings its own type and section.
        GroupBox2.Enabled = Not CHK_UseExistingWall.Checked
        ' Both group boxes are disabled together when an existing wall is used, since its type and
        ' section come with it.
        GroupBox6.Enabled = Not CHK_UseExistingWall.Checked

        ' Analysis: the spring stages exist only with the non-linear (Paratie) analysis.
        CHK_Springs.Enabled = RB_Paratie.Checked Or RB_AnalysisBoth.Checked

        ' Supports.
        Dim HasSupports As Boolean = Not RB_Cantilever.Checked
        PAN_Tiebacks.Visible = RB_Tieback.Checked
        CBX_TiebackFreeLength.Visible = RB_Tieback.Checked
        LAB_TBFR.Visible = RB_Tieback.Checked
        ' The fixed length and the tieback angle can be typed only when the free-length list has
        ' its first item selected or nothing selected.
        TXT_Lfix.Enabled = RB_Tieback.Checked And CBX_TiebackFreeLength.SelectedIndex <= 0
        TXT_Angle.Enabled = RB_Tieback.Checked And CBX_TiebackFreeLength.SelectedIndex <= 0
        TXT_AngleB.Enabled = RB_Raker.Checked
        CHK_RakersToSamePoint.Enabled = RB_Raker.Checked
        TXT_Lb.Enabled = RB_Tieback.Checked Or RB_Raker.Checked
        ' Spring supports take their stiffness from TXT_K.
        PAN_Springs.Visible = RB_Spring.Checked
        ' Support spacing means nothing for a cantilever, which has no supports.
        TXT_S.Enabled = HasSupports

        ' Support elevations: automatic (EFG_SUP1) or tabulated (EFG_SUP2); none for a cantilever.
        EFG_SUP1.Visible = HasSupports And RB_SUP_EL1.Checked
        ' At most one of the two elevation inputs is visible, and neither for a cantilever.
        EFG_SUP2.Visible = HasSupports And RB_SUP_EL2.Checked
        GRB_1.Enabled = HasSupports
        ' With equal spacing only the number of supports is typed; otherwise the first depth and
        ' the spacing are.
        TXT_Nsupports.Enabled = CHK_EquallySpace.Checked
        TXT_D1.Enabled = Not CHK_EquallySpace.Checked
        TXT_h.Enabled = Not CHK_EquallySpace.Checked

        ' Surcharges.
        TXT_Qtriang.Enabled = RB_Q_triangular.Checked
        ' Each surcharge input is enabled only for its own surcharge shape.
        TXT_LQ_Triang.Enabled = RB_Q_triangular.Checked
        TXT_q1.Enabled = RB_Q_twoStep.Checked
        TXT_q2.Enabled = RB_Q_twoStep.Checked
        TXT_LQ1.Enabled = RB_Q_twoStep.Checked
        TXT_LQ2.Enabled = RB_Q_twoStep.Checked

        ' Codes.
        CBX_SoilCode.Enabled = Not RB_Code_No.Checked
        ' A single case can be chosen only in the one-case option; linking and the base case
        ' belong only to the all-in-design-section option.
        CBX_SoilCodeCase.Enabled = RB_Code_OneCase.Checked
        CHK_LinkDesignSection.Enabled = RB_Code_ALLinDS.Checked
        CHK_CreateBaseCase.Enabled = RB_Code_ALLinDS.Checked
    End Sub

#End Region

#Region "Navigation"

    Private Sub BTN_Previous_Click(sender As Object, e As EventArgs) Handles BTN_Previous.Click
        ' Stays on the first page; page changes update the buttons in
        ' TBC_Wizard_SelectedIndexChanged.
        If TBC_Wizard.SelectedIndex > 0 Then TBC_Wizard.SelectedIndex -= 1
    End Sub

    ''' <summary>
    ''' Next page; on the last page the model is built from the wizard and the form closes.
    ''' </summary>
    Private Sub BTN_Next_Click(sender As Object, e As EventArgs) Handles BTN_Next.Click
        ' Before the last page Next only turns the page; nothing is validated or built.
        If TBC_Wizard.SelectedIndex < TBC_Wizard.TabCount - 1 Then
            TBC_Wizard.SelectedIndex += 1
            Exit Sub
        End If
        ' ValidateChildren runs the Validating handlers of every control, and any one that cancels
        ' keeps the form open with its error shown.
        If Not Me.ValidateChildren() Then Exit Sub
        GetValues = True
        ' The "both" option turns on the conventional and the spring analysis together.
        Dim UseConventional As Boolean = RB_Conventional.Checked Or RB_AnalysisBoth.Checked
        Dim UseSprings As Boolean = RB_Paratie.Checked Or RB_AnalysisBoth.Checked
        Try
            ' The model is built into the current design section: its first wall, stages, project
            ' information, first water table and the section itself.
            Launch_Wizard_Model(Me, DesignSections(nSectionCur).MyWall(0), MyW1, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo,
                                DesignSections(nSectionCur).Water(0), DesignSections(nSectionCur), nSectionCur, UseConventional, UseSprings)
        Catch ex As Exception
            ' A build error is only reported; the form still closes with OK below.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "DEEP: Wizard")
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub TBC_Wizard_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TBC_Wizard.SelectedIndexChanged
        ' Previous is hidden on the first page, and on the last page Next reads Finish (Fine when
        ' LangNumber is 1).
        BTN_Previous.Visible = TBC_Wizard.SelectedIndex > 0
        If TBC_Wizard.SelectedIndex >= TBC_Wizard.TabCount - 1 Then
            BTN_Next.Text = If(LangNumber = 1, "Fine", "Finish")
        Else
            BTN_Next.Text = If(LangNumber = 1, "Avanti", "Next")
        End If
    End Sub

#End Region

#Region "Options"

    ''' <summary>
    ''' Unit system from the Tag (1 English ... 6 consistent SI): unit labels and the default
    ''' inputs follow it.
    ''' </summary>
    Private Sub RB_Units_CheckedChanged(sender As Object, e As EventArgs) Handles RB_English.CheckedChanged, RB_English.Click, RB_Metric.CheckedChanged, RB_Metric.Click, RB_Metric1.CheckedChanged, RB_Metric1.Click, RB_Metric2.CheckedChanged, RB_Metric2.Click, RB_Metric3.CheckedChanged, RB_Metric3.Click, RB_Metric4.CheckedChanged, RB_Metric4.Click
        ' Every unit button raises both Click and CheckedChanged, and the button losing its check
        ' raises CheckedChanged too; only the checked button goes on.
        If Not sender.Checked Then Exit Sub
        Dim U As Integer
        Try
            ' A Tag that does not convert to an integer leaves the units unchanged.
            U = CInt(sender.Tag)
        Catch ex As Exception
            Exit Sub
        End Try
        ' The second event of a Click/CheckedChanged pair finds the system already set and stops
        ' here, so the defaults are not reset twice.
        If U = WizUnitSystem Then Exit Sub
        WizUnitSystem = U
        UpdateWizardUnits(U)
        ' While the form is being filled by code the labels change but the default values are
        ' kept, so loaded values are not overwritten.
        If Not FormIsUpdating Then SetUnitDefaults(U)
    End Sub

    ''' <summary>
    ''' Every option change only re-runs UpdateWizardEnabling, which reads all the buttons at once.
    ''' </summary>
    Private Sub RB_Options_Changed(sender As Object, e As EventArgs) Handles RB_Conventional.CheckedChanged, RB_Conventional.Click, RB_Paratie.CheckedChanged, RB_Paratie.Click, RB_AnalysisBoth.CheckedChanged, RB_AnalysisBoth.Click,
            RB_Tieback.Click, RB_Tieback.CheckedChanged, RB_Strut.Click, RB_Raker.Click, RB_Raker.CheckedChanged, RB_Slab.Click, RB_Spring.Click, RB_Fixed.Click,
            RB_Cantilever.CheckedChanged, RB_SUP_EL1.Click, RB_SUP_EL2.Click, CHK_EquallySpace.CheckedChanged, CHK_EquallySpace.Click,
            RB_Q_triangular.Click, RB_Q_twoStep.Click, RB_Code_No.Click, RB_Code_OneCase.Click, RB_Code_AllinOne.Click, RB_Code_ALLinDS.Click,
            CHK_ModelHalf.Click, CHK_UseRight.Click, CHK_LinkDesignSection.Click, CHK_UseExistingWall.Click, CBX_TiebackFreeLength.SelectedIndexChanged
        UpdateWizardEnabling()
    End Sub

    ''' <summary>
    ''' Wall type of the wizard's wall: the buttons' CheckedChanged lays the page out, Click (and
    ''' a change made by code) stores the type.
    ''' </summary>
    Private Sub RB_WallType_Changed(sender As Object, e As EventArgs) Handles RB_SoldierPile.CheckedChanged, RB_SoldierPile.Click, RB_SheetPile.CheckedChanged, RB_SheetPile.Click, RB_SecantPile.CheckedChanged, RB_SecantPile.Click, RB_TangentPile.CheckedChanged, RB_TangentPile.Click, RB_DiaphragmWall.CheckedChanged, RB_DiaphragmWall.Click, RB_SPTCWall.CheckedChanged, RB_SPTCWall.Click, RB_RT_Wall.CheckedChanged, RB_Custom.Click
        ' A button losing its check stores nothing; RB_RT_Wall reacts only to CheckedChanged and
        ' RB_Custom only to Click.
        If sender.Checked Then
            Select Case sender.Name
                Case "RB_SoldierPile" : MyW1.WallType = MOD_Wall.E_WallType.SoldierPile
                Case "RB_SheetPile" : MyW1.WallType = MOD_Wall.E_WallType.SheetPile
                Case "RB_SecantPile" : MyW1.WallType = MOD_Wall.E_WallType.SecantPile
                Case "RB_TangentPile" : MyW1.WallType = MOD_Wall.E_WallType.TangentPile
                Case "RB_DiaphragmWall" : MyW1.WallType = MOD_Wall.E_WallType.DiaphragmWall
                Case "RB_SPTCWall" : MyW1.WallType = MOD_Wall.E_WallType.SPTcorrectedWall
                Case "RB_RT_Wall" : MyW1.WallType = MOD_Wall.E_WallType.RT_Wall
                Case "RB_Custom" : MyW1.WallType = MOD_Wall.E_WallType.CustomWall
            End Select
            ' Continuous walls have one spacing.
            If Not RB_SoldierPile.Checked Then
                TXT_Sact.Text = TXT_Swall.Text
                TXT_Spas.Text = TXT_Swall.Text
            End If
        End If
        UpdateWizardEnabling()
    End Sub

    Private Sub CBX_SoilCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_SoilCode.SelectedIndexChanged
        ' The case list is always emptied first, so no selection (index -1) leaves it empty.
        CBX_SoilCodeCase.Items.Clear()
        Try
            Dim i As Integer = CBX_SoilCode.SelectedIndex
            If i < 0 Then Exit Sub
            For j As Integer = 0 To SoilCodes(i).S.GetUpperBound(0)
                CBX_SoilCodeCase.Items.Add(SoilCodes(i).S(j).Name)
            Next
            ' The first case is selected so a case is set whenever the code has any.
            If CBX_SoilCodeCase.Items.Count > 0 Then CBX_SoilCodeCase.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Sections"

    Private Sub CBX_Section_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles CBX_SoldierPile1.Validating, CBX_SheetPile1.Validating
        Try
            ' A disabled list, i.e. one for another wall type, passes even when empty.
            If sender.Enabled AndAlso Trim(sender.Text) = "" Then Throw New Exception("This is a required field")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen soldier-pile beam into the wizard's wall.
    ''' </summary>
    Private Sub CBX_SoldierPile1_Validated(sender As Object, e As EventArgs) Handles CBX_SoldierPile1.SelectedIndexChanged, CBX_SoldierPile1.Validated
        ' Handles both a selection change and validation, so the error set by
        ' CBX_Section_Validating is cleared either way.
        ErrorProvider1.SetError(sender, "")
        If FormIsUpdating Then Exit Sub
        Dim MyDES As String = Trim(CBX_SoldierPile1.Text)
        ' A blank entry or the designation already loaded (compared ignoring case) reads nothing
        ' from the database.
        If MyDES = "" Or StrComp(MyDES, MyW1.Beam.DES, CompareMethod.Text) = 0 Then Exit Sub
        Try
            Dim MyBM As SteelBeam
            ' The beam is read in the general unit system; when it is not found the wall keeps its
            ' previous beam.
            If GetSteelBeamFromDataBaseNew(MyDES, MyBM, ModMain.ReadMetricSteelMemberDatabase, GeneralInfo.UnitSystem, True) Then
                ' As the wall dialog: the section's name and the wall's steel strength and modulus
                MyBM.Section = MyBM.DES
                ' The database beam takes the wall's steel strength and modulus instead of its
                ' own.
                MyBM.Fy = MyW1.FySteel
                MyBM.E = MyW1.Esteel
                MyW1.Beam = MyBM
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen sheet pile into the wizard's wall (as FRM_Wall.SectionGetSheet).
    ''' </summary>
    Private Sub CBX_SheetPile1_Validated(sender As Object, e As EventArgs) Handles CBX_SheetPile1.SelectedIndexChanged, CBX_SheetPile1.Validated
        ErrorProvider1.SetError(sender, "")
        If FormIsUpdating Then Exit Sub
        Dim MyDES As String = Trim(CBX_SheetPile1.Text)
        If MyDES = "" Or StrComp(MyDES, MyW1.Sheet.Designation, CompareMethod.Text) = 0 Then Exit Sub
        Try
            Dim MySheet As MOD_SheetPiles.SheetPile
            ' The sheet pile is read with English values and converted below when the section uses
            ' another unit system.
            GetSheetPileFromDatabase(MyDES, MySheet)
            If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then
                Dim TempUnit As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(DesignSections(nSectionCur).MyInfo.UnitSystem - 1))
                ModifyUnits_SheetPile(MySheet, TempUnit, True)
                ' The wall thickness is the sheet height divided by the section's ConvLD; in
                ' English it is the height as read.
                MyW1.W = MySheet.h / DesignSections(nSectionCur).MyInfo.ConvLD
            Else
                MyW1.W = MySheet.h
            End If
            MyW1.Sheet = MySheet
            ' SheetPileChanged is raised and the thickness box shows the new value, so the box and
            ' MyW1.W agree.
            SheetPileChanged = True
            TXT_Dwall.Text = MyW1.W
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Tabulated supports"

    ''' <summary>
    ''' Columns: 0 support depth below the top, 1 excavation depth below the top (both read by
    ''' the Wizard* routines), 2 support elevation (shown).
    ''' </summary>
    Private Sub DGR_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DGR.CellValidating
        ' Only the two depth columns are typed and checked; the elevation column is computed.
        If e.ColumnIndex > 1 Then Exit Sub
        ' The empty placeholder row at the bottom is not validated, so the user can leave the
        ' grid.
        If DGR.Rows(e.RowIndex).IsNewRow Then Exit Sub
        Try
            ValidatePositiveText(CStr(e.FormattedValue))
            DGR.Rows(e.RowIndex).ErrorText = ""
        Catch ex As Exception
            e.Cancel = True
            DGR.Rows(e.RowIndex).ErrorText = ex.Message
        End Try
    End Sub

    Private Sub DGR_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DGR.CellValidated
        ' Rows filled by code (GridsAreUpdatingB) and edits to column 1 leave the elevation alone.
        If GridsAreUpdatingB Or e.ColumnIndex <> 0 Then Exit Sub
        Try
            ' Elevation = top of wall minus support depth, e.g. top 100 and depth 12.5 give 87.5.
            DGR.Item(2, e.RowIndex).Value = Math.Round(CDbl(TXT_Top.Text) - CDbl(DGR.Item(0, e.RowIndex).Value), 3)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A row added by the user continues the spacing of the rows above it.
    ''' </summary>
    Private Sub DGR_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DGR.UserAddedRow
        ' e.Row is the placeholder row, so r is the row the user has just started; at least one
        ' row must be above it.
        Dim r As Integer = e.Row.Index - 1
        If r < 1 Then Exit Sub
        Try
            ' The flag stops DGR_CellValidated from recomputing while this code writes the cells.
            GridsAreUpdatingB = True
            Dim D0 As Double = CDbl(DGR.Item(0, r - 1).Value)
            Dim H0 As Double = CDbl(DGR.Item(1, r - 1).Value)
            ' The new depth adds the last step again: depths 3 and 7 give 11; with a single row
            ' above at 4 the step is the depth itself, giving 8.
            Dim Dnew As Double = D0 + If(r >= 2, D0 - CDbl(DGR.Item(0, r - 2).Value), D0)
            If DGR.Item(0, r).Value Is Nothing OrElse CStr(DGR.Item(0, r).Value) = "" Then DGR.Item(0, r).Value = Math.Round(Dnew, 3)
            ' The excavation keeps the previous row's offset below its support: support 7 with
            ' excavation 9 gives 11 and 13.
            If DGR.Item(1, r).Value Is Nothing OrElse CStr(DGR.Item(1, r).Value) = "" Then DGR.Item(1, r).Value = Math.Round(CDbl(DGR.Item(0, r).Value) + (H0 - D0), 3)
            DGR.Item(2, r).Value = Math.Round(CDbl(TXT_Top.Text) - CDbl(DGR.Item(0, r).Value), 3)
        Catch ex As Exception
        End Try
        ' The flag is cleared outside the Try, so an exception above cannot leave the validation
        ' turned off.
        GridsAreUpdatingB = False
    End Sub

    ''' <summary>
    ''' At least one support row is kept.
    ''' </summary>
    Private Sub DGR_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles DGR.UserDeletingRow
        ' The placeholder row for new entries is not counted as a support.
        Dim nRows As Integer = DGR.Rows.Count - If(DGR.AllowUserToAddRows, 1, 0)
        If nRows <= 1 Then e.Cancel = True
    End Sub

#End Region

#Region "Text boxes"

    ''' <summary>
    ''' Empty, then non-numeric, then negative is checked; zero passes.
    ''' </summary>
    Private Sub ValidatePositiveText(ByVal s As String)
        If s.Length = 0 Then Throw New Exception("This is a required field")
        If Not IsNumeric(s) Then Throw New Exception("Enter a numeric value")
        If CDbl(s) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    ''' <summary>
    ''' Each box raises its own message, which ErrorProvider1 shows next to it while e.Cancel keeps
    ''' the focus there.
    ''' </summary>
    Private Sub TXT_Wizard_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Hwall.Validating, TXT_B.Validating, TXT_D.Validating, TXT_Dwall.Validating, TXT_Sact.Validating, TXT_Spas.Validating, TXT_Lb.Validating, TXT_Lfix.Validating, TXT_S.Validating, TXT_K.Validating, TXT_h.Validating, TXT_h2.Validating, TXT_h2B.Validating, TXT_D1.Validating, TXT_CantD.Validating, TXT_DUR.Validating, TXT_q1.Validating, TXT_q2.Validating, TXT_Qtriang.Validating, TXT_LQ1.Validating, TXT_LQ2.Validating, TXT_LQ_Triang.Validating, TXT_Top.Validating, TXT_Nsupports.Validating, TXT_Angle.Validating, TXT_AngleB.Validating
        Try
            Dim s As String = Trim(sender.Text)
            Select Case sender.Name
                ' The top elevation may be negative, so it is only required to be numeric.
                Case "TXT_Top"
                    If s.Length = 0 Then Throw New Exception("This is a required field")
                    If Not IsNumeric(s) Then Throw New Exception("Enter a numeric value")
                Case "TXT_Nsupports"
                    ValidatePositiveText(s)
                    ' The number of supports must be a whole number of at least 1: 2.5 or 0 are
                    ' rejected.
                    If CDbl(s) < 1 Or CDbl(s) <> Math.Round(CDbl(s)) Then Throw New Exception("Enter a whole number of 1 or more")
                Case "TXT_Angle", "TXT_AngleB"
                    ValidatePositiveText(s)
                    ' Angles pass from 0 to 90 degrees inclusive.
                    If CDbl(s) > 90 Then Throw New Exception("Angle must be between 0 and 90 deg")
                Case Else
                    ValidatePositiveText(s)
            End Select
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Wizard_Validated(sender As Object, e As EventArgs) Handles TXT_Hwall.Validated, TXT_B.Validated, TXT_D.Validated, TXT_Dwall.Validated, TXT_Sact.Validated, TXT_Lb.Validated, TXT_Lfix.Validated, TXT_S.Validated, TXT_K.Validated, TXT_h.Validated, TXT_h2.Validated, TXT_h2B.Validated, TXT_D1.Validated, TXT_CantD.Validated, TXT_DUR.Validated, TXT_q1.Validated, TXT_q2.Validated, TXT_Qtriang.Validated, TXT_LQ1.Validated, TXT_LQ2.Validated, TXT_LQ_Triang.Validated, TXT_Top.Validated, TXT_Nsupports.Validated, TXT_Angle.Validated, TXT_AngleB.Validated
        ' Clears the message left by TXT_Wizard_Validating once the box is valid.
        ErrorProvider1.SetError(sender, "")
        ' The wall thickness is not read by Wizard_GetMyWall: it is kept in the wizard's wall.
        If sender Is TXT_Dwall Then
            Try
                ' A value that does not convert leaves MyW1.W as it was.
                MyW1.W = CDbl(TXT_Dwall.Text)
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region

End Class
