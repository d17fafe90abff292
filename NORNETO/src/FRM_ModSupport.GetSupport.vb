' Copies the support-editing controls into a Support object for one construction stage, and runs
' the form's event handlers. GetSupport first fixes the support type from the radio buttons, then
' reads the lengths, angle and spacing that apply to that type, then writes the per-stage arrays
' for prestress, slab load, thermal load and plug treatment. The handlers show, hide or enable
' controls when options change, and rebuild CBX_Index after a library editor runs.
' UpdateStatusParatie refreshes the behaviour label, and UpdateMomentEnv plots the slab envelope
' and fills the DGV_SLabs table. All of these share the module-level DesignSections, nSectionCur,
' MySP and MyStage1.
Imports ZedGraph

Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only IsActive is written for stage MyN alone. The other per-stage arrays are filled over the
    ''' stage range chosen by the prestress radio buttons.
    ''' </summary>
    Private Sub GetSupport(ByRef MySPT As Support, ByVal MyN As Integer)
        '' READ ACTION 1:
        MySPT.IsActive(MyN) = CHK_Active.Checked ''Note that the support "active" is usually defined from the automatchGeometru or user constuction routine


        '' READ ACTION 2:
        Dim i, j As Integer
        ' The checks below run in order, so a later checked radio overrides an earlier one. If no
        ' radio is checked, the type stays 4.
        Dim iType As Integer = 4 ''fix end support

        If RB_Tieback.Checked = True Then iType = 0
        If RB_Strut.Checked = True Then iType = 1
        If RB_Raker.Checked = True Then iType = 2
        If RB_Slab.Checked = True Then iType = 3
        If RB_Fixed.Checked = True Then iType = 4
        If RB_Spring.Checked = True Then iType = 5

        MySPT.IsSlave = CHK_IsSlave.Checked
        MySPT.IsHelicalAnchor = CHK_IsHelical.Checked

        MySPT.AllowTension = CHK_AllowTension.Checked

        ' Types 0 to 3 take the library entry chosen in CBX_Index. Fixed and spring supports have
        ' no library entry, so their Index is 0. Rakers, fixed and spring supports lose any end
        ' wall (WallIndexEnd = -1), but tiebacks, struts and slabs keep the WallIndexEnd they
        ' already had.
        Select Case iType
            Case 0

                MySPT.Index = CBX_Index.SelectedIndex

            Case 1

                MySPT.Index = CBX_Index.SelectedIndex

            Case 2

                MySPT.Index = CBX_Index.SelectedIndex
                MySPT.WallIndexEnd = -1

            Case 3

                MySPT.Index = CBX_Index.SelectedIndex

            Case 4

                MySPT.Index = 0
                MySPT.WallIndexEnd = -1

            Case 5

                MySPT.Index = 0
                MySPT.WallIndexEnd = -1

        End Select

        ' Type is written only after the Index/WallIndexEnd step above.
        MySPT.Type = iType ''iType = 0 TIEBACK, 1 STRUT, 2 RAKER, 3 SLAB, 4 FIXED/FIXED

        '' READ ACTION 3:
        ''Define the Support Free Length, Fixed Length, Incline Angle and Spacing

        Dim iP1, iP2 As Integer
        ' The text boxes are assigned straight to Doubles by implicit conversion, so non-numeric
        ' text raises an exception here rather than being defaulted.
        Dim TempLfree, TempLFix, TempAngle, TempS As Double

        Select Case iType ''iType = 0 TIEBACK, 1 STRUT, 2 RAKER, 3 SLAB, 4 FIXED/FIXED
            Case 0 'TieBack

                TempLfree = TXT_Lfree.Text
                TempLFix = TXT_Lfix.Text
                TempAngle = TXT_Angle.Text
                TempS = TXT_S.Text

            Case 1 'Strut

                TempLfree = TXT_Lfree.Text
                TempLFix = 0.0#
                TempAngle = -180 'SET AUTOMATIC
                TempS = TXT_S.Text

                ' A strut with a start wall and no end wall may take the user's angle. The check
                ' uses the WallIndexEnd left in place by the Select above.
                If MySPT.WallIndexEnd < 0 And MySPT.WallIndex >= 0 Then
                    'Defined underneath cantilever wall
                    TempAngle = TXT_Angle.Text
                    ' Only near-horizontal angles are kept: the rounded |cos| must equal 1, so the
                    ' angle must be within about 1.8° of 0 or 180. For example, 1° gives cos
                    ' 0.99985, which rounds to 1.000 and is kept; 5° gives 0.996, which is below 1
                    ' and is replaced by the automatic -180.
                    If Math.Round(Math.Abs(Math.Cos(TempAngle * Math.PI / 180.0#)), 3) < 1 Then
                        TempAngle = -180 'SET AUTOMATIC
                    End If
                End If

                ' The automatic length is twice the distance from the wall's right face to the
                ' section's right edge. For example, Xmax 30, wall X 10 and W 1 give 2 × (30 − 11)
                ' = 38. The wall is taken from MySP.WallIndex.
                If CHK_AutoLength.Checked = True And TXT_Lfree.Enabled = True Then
                    TempLfree = 2 * (DesignSections(nSectionCur).GlobalXY.Xmax - (DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W))
                End If

            Case 2 'Raker

                TempLfree = TXT_Lfree.Text
                TempLFix = 0.0#
                TempAngle = TXT_Angle.Text
                TempS = TXT_S.Text

            Case 3 'Slab

                TempLfree = TXT_Lfree.Text
                TempLFix = 0.0#
                ' A slab always uses spacing 1 and the automatic angle, unless the cantilever
                ' branch below accepts a horizontal user angle.
                TempAngle = -180#
                TempS = 1.0#

                If MySPT.WallIndexEnd < 0 And MySPT.WallIndex >= 0 Then
                    'Defined underneath cantilever wall
                    TempAngle = TXT_Angle.Text
                    If Math.Round(Math.Abs(Math.Cos(TempAngle * Math.PI / 180.0#)), 3) < 1 Then
                        TempAngle = -180 'SET AUTOMATIC
                    End If
                End If

                If CHK_AutoLength.Checked = True And TXT_Lfree.Enabled = True Then
                    TempLfree = 2 * (DesignSections(nSectionCur).GlobalXY.Xmax - (DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W))
                End If

            Case 4 'Fixed /Fixed

                ' A fixed support ignores the length, angle and spacing boxes and stores unit
                ' lengths and spacing with zero angle.
                TempLfree = 1.0#
                TempLFix = 1.0#
                TempAngle = 0.0#
                TempS = 1.0#

            Case 5 'Spring

                ' A spring keeps the user's angle and spacing, but its lengths are fixed at 1.
                TempLfree = 1.0#
                TempLFix = 1.0#
                TempAngle = TXT_Angle.Text
                TempS = TXT_S.Text

        End Select

        ' These values are read for every support type, whether or not their text boxes are
        ' enabled.
        MySPT.AnglePlane = TXT_AngleB.Text
        MySPT.kROT = TXT_Krot.Text
        MySPT.kT = TXT_K.Text

        MySPT.FSP_MAX = TXT_FSP_MAX.Text
        MySPT.FSP_MIN = TXT_FSP_MIN.Text


        MySPT.Lfree = TempLfree  '' Free Length
        MySPT.Lfix = TempLFix    '' Fixed Length
        MySPT.Angle = TempAngle  '' Angle of incline
        MySPT.S = TempS          '' Spacing (only with back calculation options)

        MySPT.X = TXT_X.Text
        MySPT.Z = TXT_Z.Text




        MySPT.UseElastoPlastic = CHK_NonLinear.Checked
        MySPT.UseMaterialStiff = CHK_ELPL_UseMaterial.Checked
        MySPT.ELPL_stiff = TXT_ELPL_Stiff.Text

        ' This writes to MySP, not MySPT. The BTN_SlabPin and BTN_SlabFix handlers set this
        ' control to 0 or 100.
        MySP.MomentEffective = CType(SLAB_EffectI.Value, Double)

        ''READ ACTION 4:
        ''define the prestress and slab loads -if any

        For i = 0 To DesignSections(nSectionCur).Nstages
            ' The auto-length flag is set on every stage from 0 to Nstages, not just stage MyN.
            MySPT.AutoLength(i) = CHK_AutoLength.Checked
        Next

        ' TempAngle is reused here to hold the prestress value for the stage loops below.
        TempAngle = TXT_Prestress.Text ''prestress


        If RB_PrestThisStage.Checked = True Then '' Apply to only this stage
            MySPT.IsPrestressed(MyN) = CHK_AdjustPrestress.Checked
            MySPT.Prestress(MyN) = TempAngle

            ' If writing wL or ThermalE fails (for example, the array is shorter than the stage
            ' index), both arrays are resized to Nstages with their contents kept, and the write
            ' is repeated.
            Try
                MySPT.wL(MyN) = TXT_LLslab.Text
                MySPT.ThermalE(MyN) = TXT_ThermalE.Text
            Catch ex As Exception
                ReDim Preserve MySPT.wL(DesignSections(nSectionCur).Nstages)
                ReDim Preserve MySPT.ThermalE(DesignSections(nSectionCur).Nstages)

                MySPT.wL(MyN) = TXT_LLslab.Text
                MySPT.ThermalE(MyN) = TXT_ThermalE.Text
            End Try

            MySPT.TreatSlabAsPlug(MyN) = CHK_TreatAsBaseSlab.Checked
        End If

        If RB_PrestFromTo.Checked = True Then '' Apply from - to

            ' The from/to stages are cut to whole numbers. IsPrestressed is set only at the first
            ' stage, while Prestress, wL, ThermalE and TreatSlabAsPlug are set for every stage in
            ' the range. If iP1 > iP2, the loop does nothing.
            iP1 = Int(TXT_Pr1.Text)
            iP2 = Int(TXT_Pr2.Text)
            ' IsPrestressed is indexed with the raw iP1 from the text box; no check against the
            ' array bounds happens first.
            MySPT.IsPrestressed(iP1) = CHK_AdjustPrestress.Checked

            For i = iP1 To iP2
                MySPT.Prestress(i) = TempAngle
                Try
                    MySPT.wL(i) = TXT_LLslab.Text

                    MySPT.ThermalE(i) = TXT_ThermalE.Text
                    MySPT.TreatSlabAsPlug(i) = CHK_TreatAsBaseSlab.Checked
                Catch ex As Exception
                    ReDim Preserve MySPT.wL(DesignSections(nSectionCur).Nstages)
                    ReDim Preserve MySPT.ThermalE(DesignSections(nSectionCur).Nstages)

                    MySPT.wL(i) = TXT_LLslab.Text
                    MySPT.ThermalE(i) = TXT_ThermalE.Text
                    MySPT.TreatSlabAsPlug(i) = CHK_TreatAsBaseSlab.Checked
                End Try
            Next

        End If


        If RB_PrestALL.Checked = True Then '' ALL

            iP1 = 0
            ' "All" means every index of IsActive, including stages where the support is inactive.
            iP2 = MySPT.IsActive.GetUpperBound(0)

            Dim IsFirstActive As Boolean = False

            For i = iP1 To iP2

                ' Only the first active stage gets the IsPrestressed flag. Prestress is written
                ' for every stage either way.
                If IsFirstActive = False And MySPT.IsActive(i) = True Then
                    MySPT.IsPrestressed(i) = CHK_AdjustPrestress.Checked
                    IsFirstActive = True
                    MySPT.Prestress(i) = TempAngle
                Else
                    MySPT.Prestress(i) = TempAngle
                End If

                Try
                    MySPT.wL(i) = TXT_LLslab.Text
                    MySPT.ThermalE(i) = TXT_ThermalE.Text
                    ' Each pass writes the plug flag for stage MyN, not for stage i.
                    MySPT.TreatSlabAsPlug(MyN) = CHK_TreatAsBaseSlab.Checked
                Catch ex As Exception
                    ReDim Preserve MySPT.wL(DesignSections(nSectionCur).Nstages)
                    ReDim Preserve MySPT.ThermalE(DesignSections(nSectionCur).Nstages)

                    MySPT.wL(i) = TXT_LLslab.Text
                    MySPT.ThermalE(i) = TXT_ThermalE.Text
                    MySPT.TreatSlabAsPlug(MyN) = CHK_TreatAsBaseSlab.Checked
                End Try
            Next

        End If

        ''apply on "all" stages to eliminate cases where the user sets different activation scenarios for each stage
        ''but keeps the same slab load
        If CHK_Slab_ApplySameLoad.Checked = True Then
            ' This overwrites wL for every stage, whatever prestress scope was chosen above. An
            ' exception stops the loop and is ignored, so later stages keep their old load.
            Try
                iP2 = MySPT.IsActive.GetUpperBound(0)
                For i = 0 To iP2
                    MySPT.wL(i) = TXT_LLslab.Text
                Next
            Catch ex As Exception

            End Try
        End If


        If CHK_UserUnbraced.Checked = True Then MySPT.UseCustomUnbraced = True Else MySPT.UseCustomUnbraced = False


        ' For a slab, the code compares each stage's plug flag with the checkbox. If the user
        ' answers Yes, every stage is overwritten, so later stages match and no further prompts
        ' appear. If the user answers No, the question is asked again for each remaining stage
        ' that differs.
        If MySPT.Type = 3 Then 'checks if the stage administration of the slab wall is uniform
            Dim sMsg As String
            For i = 0 To MySPT.IsActive.GetUpperBound(0)
                If MySPT.TreatSlabAsPlug(i) <> CHK_TreatAsBaseSlab.Checked Then
                    sMsg = "The concrete slab is not treated the same way for all stages." + vbNewLine
                    If CHK_TreatAsBaseSlab.Checked = True Then
                        sMsg += "Would you like to include the slab weight on the vertical stress for all stages?"
                    Else
                        sMsg += "Would you like to ignore the slab weight on the vertical stress for all stages?"
                    End If

                    If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Apply same slab setting?") = MsgBoxResult.Yes Then
                        For j = 0 To MySPT.IsActive.GetUpperBound(0)
                            MySPT.TreatSlabAsPlug(j) = CHK_TreatAsBaseSlab.Checked
                        Next
                    End If
                End If
            Next
        End If

        ' A SelectedIndex of -1 (nothing selected) is stored as is.
        MySPT.MatType = CBX_MatType.SelectedIndex
        MySPT.MatIndex = CBX_ELPL_MatIndex.SelectedIndex

        MySPT.LuH = TXT_LuH.Text
        MySPT.LuV = TXT_LuV.Text
        MySPT.Rfix = TXT_Rfix.Text

        ' Only the second combo entry marks the support as permanent. Any other index, including
        ' -1, stores False.
        If CBX_Permanent.SelectedIndex = 1 Then MySPT.IsPermanent = True Else MySPT.IsPermanent = False

    End Sub


    ''' <summary>
    ''' In nonlinear mode the force limits are enabled and the rotational stiffness is disabled. The
    ''' material-based stiffness controls appear only when CHK_ELPL_UseMaterial is also checked. For
    ''' a spring support, the prestress options group is enabled only in nonlinear mode.
    ''' </summary>
    Private Sub CHK_NonLinear_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_NonLinear.CheckedChanged

        Dim showELPL As Boolean = False

        If CHK_NonLinear.Checked = True Then

            TXT_FSP_MAX.Enabled = True
            TXT_FSP_MIN.Enabled = True

            TXT_Krot.Enabled = False

            CHK_ELPL_UseMaterial.Visible = True

            If CHK_ELPL_UseMaterial.Checked = True Then showELPL = True Else showELPL = False

            If RB_Spring.Checked = True Then GRB_PrestressOptions.Enabled = True


        Else

            CHK_ELPL_UseMaterial.Visible = False

            TXT_Krot.Enabled = True
            TXT_FSP_MAX.Enabled = False
            TXT_FSP_MIN.Enabled = False
            If RB_Spring.Checked = True Then GRB_PrestressOptions.Enabled = False
        End If

        LAB_ELPL1.Visible = showELPL
        LAB_ELPL2.Visible = showELPL
        LAB_ELPL3.Visible = showELPL
        LAB_ELPL4.Visible = showELPL
        CBX_ELPL_MatIndex.Visible = showELPL
        CBX_MatType.Visible = showELPL
        TXT_ELPL_Stiff.Visible = showELPL


    End Sub

    ''' <summary>
    ''' Opens the library editor for the selected support type, then rebuilds CBX_Index from that
    ''' library, because the editor may have added, removed or renamed entries. Fixed and spring
    ''' supports skip all branches. Any exception is swallowed, and the behaviour label is refreshed
    ''' afterwards in every case.
    ''' </summary>
    Private Sub RBTN_EditSection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RBTN_EditSection.Click


        Try

            Dim iSpix1 As Integer = CBX_Index.SelectedIndex

            ' The index is clamped to 0 (when nothing is selected) and to the library's upper
            ' bound before the editor is constructed.
            iSpix1 = Math.Max(iSpix1, 0)
            If RB_Tieback.Checked = True Then
                ' The helical library is used only when helical anchors are enabled and the
                ' helical box is checked. Otherwise the tieback library is used.
                If EnableHelicalAnchors = False Or CHK_IsHelical.Checked = False Then
                    iSpix1 = Math.Min(iSpix1, Tiebacks.GetUpperBound(0))

                    Dim objLoad1 As New FRM_Tiebacks(MyStage1, nSectionCur, iSpix1)
                    CBX_Index.Items.Clear()
                    Dim MyNT As Integer = Tiebacks.GetUpperBound(0)
                    Dim i As Integer
                    For i = 0 To MyNT
                        CBX_Index.Items.Add(Tiebacks(i).Name)
                    Next
                    ' The upper bound is read again after the editor has run. If entries were
                    ' deleted so that the old index no longer exists, the selection falls back to
                    ' the first item.
                    If iSpix1 <= MyNT Then
                        MySPIndex = iSpix1
                        CBX_Index.SelectedIndex = MySPIndex
                    Else
                        MySPIndex = 0
                        CBX_Index.SelectedIndex = 0
                    End If
                Else
                    iSpix1 = Math.Min(iSpix1, HelicalAnchors.GetUpperBound(0))

                    Dim objLoad1 As New FRM_Helical(iSpix1, nSectionCur)

                    CBX_Index.Items.Clear()
                    Dim MyNT As Integer = HelicalAnchors.GetUpperBound(0)
                    Dim i As Integer
                    For i = 0 To MyNT
                        CBX_Index.Items.Add(HelicalAnchors(i).Name)
                    Next
                    If iSpix1 <= MyNT Then
                        MySPIndex = iSpix1
                        CBX_Index.SelectedIndex = MySPIndex
                    Else
                        MySPIndex = 0
                        CBX_Index.SelectedIndex = 0
                    End If

                End If
                ' Exit Try skips the strut and slab branches once the tieback branch has run.
                Exit Try
            End If

            ' Struts and rakers share the Struts library.
            If (RB_Strut.Checked = True Or RB_Raker.Checked = True) Then
                iSpix1 = Math.Min(iSpix1, Struts.GetUpperBound(0))

                Dim objLoad1 As New FRM_Struts(iSpix1)

                CBX_Index.Items.Clear()
                Dim MyNT As Integer = Struts.GetUpperBound(0)
                Dim i As Integer
                For i = 0 To MyNT
                    CBX_Index.Items.Add(Struts(i).Name)
                Next
                If iSpix1 <= MyNT Then
                    MySPIndex = iSpix1
                    CBX_Index.SelectedIndex = MySPIndex
                Else
                    MySPIndex = 0
                    CBX_Index.SelectedIndex = 0
                End If
                Exit Try
            End If


            If RB_Slab.Checked = True Then
                iSpix1 = Math.Min(iSpix1, Slabs.GetUpperBound(0))

                Dim objLoad1 As New FRM_Slabs(nSectionCur, iSpix1, False)

                CBX_Index.Items.Clear()
                Dim MyNT As Integer = Slabs.GetUpperBound(0)
                Dim i As Integer
                For i = 0 To MyNT
                    CBX_Index.Items.Add(Slabs(i).Name)
                Next
                If iSpix1 <= MyNT Then
                    MySPIndex = iSpix1
                    CBX_Index.SelectedIndex = MySPIndex
                Else
                    MySPIndex = 0
                    CBX_Index.SelectedIndex = 0
                End If
                Exit Try
            End If


        Catch ex As Exception

        End Try

        Try
            UpdateStatusParatie()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Refills the material list from the library matching the chosen type (steel, concrete, rebar
    ''' or user) and selects the first entry. This assumes the refilled list is not empty.
    ''' </summary>
    Private Sub CBX_MatType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_MatType.SelectedValueChanged
        UpdateMaterialListFrom4Types(CBX_ELPL_MatIndex, CBX_MatType.SelectedIndex, Steel, Concrete, RebarSteel, UserMat)
        CBX_ELPL_MatIndex.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The material controls are shown only when nonlinear mode and use-material are both on. The
    ''' direct stiffness boxes TXT_K and TXT_Krot are enabled exactly when those controls are
    ''' hidden.
    ''' </summary>
    Private Sub CHK_ELPL_UseMaterial_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_ELPL_UseMaterial.CheckedChanged

        Dim visible As Boolean
        If CHK_NonLinear.Checked Then
            visible = CHK_ELPL_UseMaterial.Checked
        Else
            visible = False
        End If


        Dim backsorting As Boolean
        If visible Then backsorting = False Else backsorting = True


        TXT_K.Enabled = backsorting
        TXT_Krot.Enabled = backsorting

        LAB_ELPL1.Visible = visible
        LAB_ELPL2.Visible = visible
        LAB_ELPL3.Visible = visible
        LAB_ELPL4.Visible = visible
        CBX_ELPL_MatIndex.Visible = visible
        CBX_MatType.Visible = visible
        TXT_ELPL_Stiff.Visible = visible
        TXT_ELPL_Stiff.Enabled = visible
    End Sub
    Private Sub CBX_ELPL_MatIndex_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_ELPL_MatIndex.SelectedIndexChanged
        ' A SelectedIndex of -1 (no selection) is stored as 0.
        tempMatIndex = Math.Max(0, CBX_ELPL_MatIndex.SelectedIndex)
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub


    ''' <summary>
    ''' Writes the behaviour label only for sections whose first stage uses springs. The label text
    ''' is its Tag followed by the string from GetSupportBehaviorString. Unlike GetSupport, the type
    ''' here defaults to 0 when no radio is checked. Errors leave the label unchanged.
    ''' </summary>
    Private Sub UpdateStatusParatie()

        If DesignSections(nSectionCur).Stages(0).UseSprings = False Then Exit Sub


        Dim iType As Integer

        If RB_Tieback.Checked = True Then iType = 0
        If RB_Strut.Checked = True Then iType = 1
        If RB_Raker.Checked = True Then iType = 2
        If RB_Slab.Checked = True Then iType = 3
        If RB_Fixed.Checked = True Then iType = 4
        If RB_Spring.Checked = True Then iType = 5

        Dim iIndex As Integer = CBX_Index.SelectedIndex

        Dim sBehavior As String = "N/A"

        Try
            If DesignSections(nSectionCur).Stages(0).UseSprings = True Then
                sBehavior = GetSupportBehaviorString(iType, iIndex, MySP.WallIndex, MySP.WallIndexEnd, CHK_NonLinear.Checked)
                LAB_ParatieBehave.Text = LAB_ParatieBehave.Tag & sBehavior
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles SelectedValueChanged, so the label follows every change to the selected library
    ''' entry.
    ''' </summary>
    Private Sub CBX_Index_SelectionCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_Index.SelectedValueChanged
        Try
            UpdateStatusParatie()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Plots the slab envelope and the slab reactions on the correlation picker. When several
    ''' reaction points exist, it also fills DGV_SLabs with the combined checks. Everything after
    ''' the curve reset is inside one Try, so a failure partway leaves whatever was drawn up to that
    ''' point.
    ''' </summary>
    Private Sub UpdateMomentEnv(ByRef SLB As Slab, ByVal iSLB As Integer, ByRef FX() As Double, ByRef MX() As Double, _
                                ByRef Shor As Double, ByRef FS As Double)


        Dim i, N, N1 As Integer

        Try
            CorrelationValuePicker1.clearCurves()
        Catch ex As Exception

        End Try

        Dim HasEnv As Boolean = False
        Dim MyLegend(3) As String
        Dim s1 As String

        Try

            N = SLB.Menv.GetUpperBound(0)

            Dim FSlab() As Double = New Double(N) {}
            Dim MSlab() As Double = New Double(N) {}

            Dim FSlabFS() As Double = New Double(N) {}
            Dim MSlabFS() As Double = New Double(N) {}


            ' k stays 1 when the envelope has a single point, so the reactions below are then
            ' plotted unscaled.
            Dim k As Double = 1

            If N > 0 Then

                ' Both envelope series are divided by Shor. With Double arithmetic, a Shor of 0
                ' gives infinite values instead of an exception.
                k = 1 / Shor
                For i = 0 To N
                    FSlab(i) = SLB.Menv(i) * k
                    MSlab(i) = SLB.Nenv(i) * k
                Next

                HasEnv = True
                ' i here is the value left after the loop, which is N + 1.
                s1 = "Slab Ultimate: " & i & ": " & SLB.Name
                CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve(s1, Color.DarkOrange, FSlab, MSlab))


                ' A second curve is added only when FS exceeds 1. For example, with FS 1.5, a
                ' value of 300 becomes 200.
                If FS > 1.0 Then
                    For i = 0 To N
                        FSlabFS(i) = FSlab(i) / FS
                        MSlabFS(i) = MSlab(i) / FS
                    Next
                    s1 = "Slab with FS: " & Math.Round(FS, 3)
                    CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve(s1, Color.Red, FSlabFS, MSlabFS))
                End If

            End If

            ' Multiple reaction points give the full curve plus the check table. A single point
            ' gives only a line from the origin.
            If FX.GetUpperBound(0) > 0 Then

                Dim F0(FX.GetUpperBound(0)), M0(FX.GetUpperBound(0)) As Double

                Dim N0 As Integer = F0.GetUpperBound(0)
                For i = 0 To N0

                    F0(i) = FX(i) * k
                    M0(i) = MX(i) * k

                Next


                CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve("Slab Reactions Center", Color.Black, M0, F0), True)

                Dim ShearE(), ShearP(), Moment(), FSG(), FSS(), FST() As Double
                DetermineSlabSupportCombinations(MySP, MyStage1, ShearE, ShearP, Moment, FSG, FSS, FST, 1, 1)

                ' The unit suffix is appended only if it is not already there, so repeated calls
                ' do not stack suffixes on the headers.
                If Not DGV_SLabs.Columns(0).HeaderText.EndsWith(" (" & GeneralInfo.UnitF & ")") Then DGV_SLabs.Columns(0).HeaderText += " (" & GeneralInfo.UnitF & ")"
                If Not DGV_SLabs.Columns(1).HeaderText.EndsWith(" (" & GeneralInfo.UnitM & ")") Then DGV_SLabs.Columns(1).HeaderText += " (" & GeneralInfo.UnitM & ")"
                If Not DGV_SLabs.Columns(2).HeaderText.EndsWith(" (" & GeneralInfo.UnitF & ")") Then DGV_SLabs.Columns(2).HeaderText += " (" & GeneralInfo.UnitF & ")"
                DGV_SLabs.Rows.Clear()
                Dim tempConcrete As New CaverConcrete

                N = ShearE.GetUpperBound(0)
                Dim EastC(N), PGC(N), FSG1(N) As Double

                ' Fills EastC, PGC and FSG1 for each combination from the slab at MySP.Index. FSG1
                ' is shown in the fourth column.
                tempConcrete.UltimateMoments_STRChecksStageMultiplePoints(Slabs(MySP.Index), True, ShearE, FSG, EastC, PGC, FSG1)

                For i = 0 To ShearE.GetUpperBound(0)

                    MyLegend(0) = Math.Round(ShearE(i), GeneralInfo.RoundF)
                    MyLegend(1) = Math.Round(FSG(i), GeneralInfo.RoundM)
                    MyLegend(2) = Math.Round(ShearP(i), GeneralInfo.RoundF)
                    MyLegend(3) = Math.Round(FSG1(i), 3)

                    DGV_SLabs.Rows.Add(MyLegend)

                    DGV_SLabs.Rows(DGV_SLabs.Rows.Count - 1).HeaderCell.Value = i.ToString()

                Next

                DGV_SLabs.Visible = True
                DGV_SLabs.ReadOnly = False

                'Plot Ultimate Moment for the current stage
                CorrelationValuePicker1.GraphControl.GraphPane.AddCurve("Combined Ultimate Checks (Stage " & MyStage1 & ")", FSG, ShearE, Color.Blue, ZedGraph.SymbolType.Diamond)

            Else

                ' Element 0 of each array is left at 0, so the curve runs from the origin to the
                ' single reaction point (MX(0), FX(0)).
                Dim Mcen(1) As Double
                Dim FCen(1) As Double

                Mcen(1) = MX(0)
                FCen(1) = FX(0)

                CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve("Slab Reactions", Color.Black, Mcen, FCen), True)

            End If

            CorrelationValuePicker1.showCheckShowMarkers(True)
        Catch ex As Exception

        End Try

        ' These steps run outside the Try, so the symbol size and the redraw happen even after a
        ' plotting error.
        CorrelationValuePicker1.SymbolSize = 5

        CorrelationValuePicker1.Invalidate()

    End Sub


    Private Sub BTN_SlabPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SlabPin.Click
        SLAB_EffectI.Value = 0
    End Sub

    Private Sub BTN_SlabFix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SlabFix.Click
        SLAB_EffectI.Value = 100
    End Sub

    ''' <summary>
    ''' Handles Click, not CheckedChanged, so only user clicks rebuild the list. In the tieback
    ''' branch no item is selected after Items.Clear, so SelectedIndex stays -1 until the user picks
    ''' one.
    ''' </summary>
    Private Sub CHK_IsHelical_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_IsHelical.Click


        Try

            If RB_Tieback.Checked = True Then
                CBX_Index.Items.Clear()
                Dim MyN As Integer
                Dim iC As Integer
                If CHK_IsHelical.Checked = True And EnableHelicalAnchors = True Then
                    MyN = HelicalAnchors.GetUpperBound(0)
                    For iC = 0 To MyN
                        CBX_Index.Items.Add(HelicalAnchors(iC).Name)
                    Next
                    CBX_Index.SelectedIndex = 0
                Else
                    MyN = Tiebacks.GetUpperBound(0)
                    For iC = 0 To MyN
                        CBX_Index.Items.Add(Tiebacks(iC).Name)
                    Next
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Both slave buttons share this handler. Each button's Tag is converted to Boolean by late
    ''' binding, so it must hold a value that converts.
    ''' </summary>
    Private Sub BTN_SlaveNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SlaveNo.Click, BTN_SlaveYes.Click
        Dim iSlave As Boolean = sender.tag
        Me.CHK_IsSlave.Checked = iSlave
    End Sub

End Class
