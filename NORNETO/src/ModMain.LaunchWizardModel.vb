' Builds a complete model in design section DS from the choices on the wizard form. It sets the
' unit system, wall, supports, stages, surcharges, an optional right wall, stored wall sections,
' plot axes and tiebacks, and it can add extra design sections for each soil code case. One sub
' calls its helpers in a fixed order, and many of them read or write module-level arrays such as
' DesignSections, WallSections, SoilCodes, Borings and GeneralInfo. Stages must exist before
' surcharges, pressures and right-wall duplication, and the wall section must be stored before
' wall indices are written. Most steps catch and ignore their own errors, and the outer handler
' shows anything that escapes.
#Region "Imports"
Imports System.Drawing
Imports Microsoft
Imports System.Data.OleDb

Imports System.Math
#End Region

Partial Module ModMain

#Region "Declarations"
#End Region

#Region "Subroutines"
    ''' <summary>
    ''' Runs the wizard's model generation in order, writing into DS and the shared arrays. nDes is
    ''' the index of DS in DesignSections, and extra sections are added or linked relative to it.
    ''' tempB1 and tempB2 become each stage's UseConventional and UseSprings flags.
    ''' </summary>
    Public Sub Launch_Wizard_Model(ByRef FRM As FRM_Wizard, ByRef W As Wall, ByRef MyW1 As Wall, ByRef S() As Stage, ByRef INF As ProjectInformation, ByRef GWT As GroundWater, ByRef DS As DesignSection, ByRef nDes As Integer, ByRef tempB1 As Boolean, ByRef tempB2 As Boolean)
        Dim j As Integer, m As Integer, n As Integer
        Dim MySoilCode_IsFound As Boolean
        Dim SoilCodeDSnumber() As Integer, ii As Integer, sp As Integer, nc As Integer
        Dim IsLinkedToFirstSection() As Boolean, ncc As Integer
        Dim LinkedSlopeCase() As Integer
        Dim I3 As Integer
        Dim Fuu As Integer, fi As Integer, S7 As String, i As Integer, k As Integer
        Dim nc_BaseSect As Integer

        'OTHER CONTROL PARAMETERS
        Dim nc_SoilCode As Integer
        Dim S5 As String

        Dim SectionToLinkTo As Integer
        Dim SelectedWallSection As Integer = -1


        ' Starts as the global unit system, so it is kept if no unit radio button is checked. The
        ' values are 1 for English and 2 to 6 for the metric options.
        Dim wh1 As Integer = GeneralInfo.UnitSystem
        Dim Epit As Double


        Try
            ' The user's unit choice is honoured only when a single design section exists. With
            ' more sections, the existing unit system stays so the sections agree.
            If DesignSections.GetUpperBound(0) > 0 Then
                'More than one section: keep the current unit system
            Else
                'Choose the current unit system selected by the user
                If FRM.RB_English.Checked = True Then wh1 = 1
                If FRM.RB_Metric.Checked = True Then wh1 = 2
                If FRM.RB_Metric1.Checked = True Then wh1 = 3
                If FRM.RB_Metric2.Checked = True Then wh1 = 4
                If FRM.RB_Metric3.Checked = True Then wh1 = 5
                If FRM.RB_Metric4.Checked = True Then wh1 = 6
                ' ModifyUnitsNew takes zero-based unit indices, hence the minus one on both sides.
                ' Switching from English (1) to the first metric option (2) passes 0 and 1.
                If Not wh1 = GeneralInfo.UnitSystem Then
                    'CONVERT ALL USER INPUT SO PROGRAM CAN DO NEW UNITS!!!
                    Call ModifyUnitsNew(GeneralInfo.UnitSystem - 1, wh1 - 1, UnitConvert, True, DesignSections)
                End If
            End If
            ' and design section
            DS.ProjectInfo.UnitSystem = wh1

            'Retrieve user input for master wall section
            Call Wizard_GetMyWall(FRM, W, MyW1, DS.ProjectInfo)
            'PASS "WallSections()" information (if one has been selected) into DS.MyWall()
            If FRM.CHK_UseExistingWall.Checked = True Then
                ' Clamps the combo index into the WallSections range. An unselected combo (-1)
                ' becomes 0, and an index above the upper bound becomes the last section.
                SelectedWallSection = FRM.CBX_WallSections.SelectedIndex
                SelectedWallSection = Max(SelectedWallSection, 0)
                SelectedWallSection = Min(SelectedWallSection, WallSections.GetUpperBound(0))
                CopyWall(WallSections(SelectedWallSection), DS.MyWall(0), 0, True, False, False, False, False, DS, False, 0, False, False, False, 0, False)
            End If

            'Dump all elements of wall (in case they exist)
            DS.WallElements = Nothing
            ' Clears old elements and wale beams so nothing from a previous model stays attached
            ' to the new wall.
            DS.WaleBeams = Nothing

            'Find the new model dimensions (top, bottom, left, right)
            Call WizardModelDimensions(W, FRM, DS, wh1)
            'set default global grid steps
            Call ResetProjectInfo(DS.ProjectInfo, wh1)
            ' MyInfo gets the freshly reset project info, so both describe the same extents and
            ' unit system.
            DS.MyInfo = DS.ProjectInfo

            'SUPPORTS
            If FRM.RB_Cantilever.Checked = False Then
                'Re-imensionalize the support array to what it will be
                Try
                    ' GetUpperBound throws when Supports is Nothing. The handler then sizes the
                    ' array with RedimMySupports and runs WizardSupports a second time.
                    nc = DS.Supports.GetUpperBound(0)
                    Call WizardSupports(DS.Supports, FRM, DS)
                Catch ex As Exception
                    'if is empty (or 2 times is empty), dimensionalize MySupports 
                    ' with one array consisting of nothing
                    Call RedimMySupports(DS)

                    'Then try the WizardSupports again
                    Call WizardSupports(DS.Supports, FRM, DS)

                End Try
            Else
                'Do not redimensionalize "Supports" array, which is equal to nothing
                Try
                    ' A cantilever has no supports, so the array is left as Nothing.
                    DS.Supports = Nothing
                Catch ex As Exception

                End Try
            End If

            'Designate the support location to be in the same location as regards wall
            Try
                ' Every support starts on wall 0 with WallIndexEnd -1. When Supports is Nothing,
                ' GetUpperBound throws and the loop is skipped.
                Fuu = DS.Supports.GetUpperBound(0)
                For f = 0 To Fuu
                    DS.Supports(f).WallIndex = 0
                    DS.Supports(f).WallIndexEnd = -1
                Next f
            Catch ex As Exception

            End Try

            'STAGES
            Call WizardStages(FRM, S, INF, GWT, DS, tempB1, tempB2)
            ' nc is the last stage index. WizardSurcharges receives it, and the pressure loop
            ' below covers stages 0 to nc.
            nc = DS.Stages.GetUpperBound(0)

            'SURCHARGES
            Call WizardSurcharges(FRM, nc, W, DS)
            'Designate the surcharge location to be in the same location as regards wall
            Try
                Fuu = DS.Surcharges.GetUpperBound(0)
                For f = 0 To Fuu
                    DS.Surcharges(f).WallIndex = 0
                Next f
            Catch ex As Exception

            End Try
            'Loop nc since nd (stages) = nc+1
            For i = 0 To nc
                ' Builds custom pressures for stage S(i) from wall W. It relies on S holding at
                ' least nc+1 entries.
                Call GenerateCustomPressures(S(i), W)
            Next i

            'TIME STAGES
            Call WizardTimeStages(FRM, S)

            'Overwrite everything as to not be confused
            For f = 0 To S.GetUpperBound(0)
                ' Clears all result flags so results from before the wizard ran are not treated as
                ' current.
                S(f).IsCalculated = False
                S(f).CostIsCalculated = False
                S(f).SlopeStabIsCalculated = False
                S(f).FlowNetIsCalculated = False
            Next f

            nc = DS.Stages.GetUpperBound(0)
            For i = 0 To nc
                ' Names run "Stage 0", "Stage 1" and so on, matching the array index.
                DS.Stages(i).Name = "Stage " & i
                DS.Stages(i).UseConventional = tempB1
                DS.Stages(i).UseSprings = tempB2
                DS.Stages(i).IncludeInReport = True

            Next i

            ' Add a wall to the right side if requested in the beginning
            If FRM.CHK_UseRight.Checked = True Then
                Dim myWallUpperB As Integer
                Try
                    ' myWallUpperB is never assigned, so it is 0 and only DS.MyWall(0) is kept.
                    ' StagesR is then sized to match the left stages.
                    ReDim Preserve DS.MyWall(myWallUpperB)
                    ReDim DS.StagesR(DS.Stages.GetUpperBound(0))
                Catch ex As Exception
                    MsgBox(ex.ToString, , "Warning: Wizard Error for Two Walls")
                End Try

                DS.UseRightWall = True

                Try
                    For i = 0 To DS.Stages.GetUpperBound(0)
                        ' Moves the last point of each right surface to the right wall face. With
                        ' wall X = 0, W = 0.6 and a TXT_B of 10, X becomes 10.6. If TXT_B is not
                        ' numeric, CDbl throws and the remaining stages keep their points.
                        DS.Stages(i).SurfaceR(DS.Stages(i).SurfaceR.GetUpperBound(0)).X = DS.MyWall(0).X + DS.MyWall(0).W + CDbl(FRM.TXT_B.Text)
                    Next i
                Catch ex As Exception
                End Try


                ' The code below reads DS.MyWall(1), so ADD_RIGHTWALL is expected to leave a
                ' second wall at index 1.
                Call ADD_RIGHTWALL(DS.MyWall, DS.Stages, DS.StagesR, DS.ProjectInfo, DS)
                i = 0

                Try
' Types 1 and 3 are marked as ending on wall 1. Other left-wall supports are copied onto wall 1 at
' its mid-width. In the Case Else branch, GoTo restarts the loop at i = sp + 1, which picks up the
' new upper bound. Copies have WallIndex 1, so they are never duplicated again.
LOOP_SUP:           For sp = i To DS.Supports.GetUpperBound(0)
                        If DS.Supports(sp).Type = 1 Or DS.Supports(sp).Type = 3 Then
                            DS.Supports(sp).WallIndexEnd = 1
                        Else
                            If DS.Supports(sp).WallIndex = 0 And DS.Supports(sp).WallIndexEnd = -1 Then
                                'Add new support and move it
                                I3 = DS.Supports.GetUpperBound(0)
                                ' Epit keeps the source support's angle, which the new copy's
                                ' angle is derived from.
                                Epit = DS.Supports(sp).Angle
                                I3 = I3 + 1
                                ReDim Preserve DS.Supports(I3)
                                'copy original over
                                DS.Supports(I3) = DS.Supports(sp)
                                'now move it to desired loc
                                DS.Supports(I3).X = DS.MyWall(1).X + DS.MyWall(1).W / 2

                                DS.Supports(I3).WallIndex = 1
                                DS.Supports(I3).WallIndexEnd = -1

                                i = sp + 1
                                Select Case DS.Supports(sp).Type
                                    Case 0
                                        ' For types 0 and 2 the angle becomes 180 minus the
                                        ' original, so 15 becomes 165 and -20 becomes 200.
                                        DS.Supports(I3).Angle = 180 - Epit

                                    Case 2
                                        DS.Supports(I3).Angle = 180 - Epit

                                    Case Else
                                        If Epit < 90 And Epit > -90 Then
                                            ' Epit equals the source support's angle, so this
                                            ' gives Epit+90, for example 30 becomes 120. Angles
                                            ' of exactly 90, -90 or 270 fall through to Epit+180.
                                            DS.Supports(I3).Angle = Epit + 90
                                        Else
                                            If Epit > 90 And Epit < 270 Then
                                                ' An original angle of 120 becomes 30.
                                                DS.Supports(I3).Angle = Epit - 90
                                            Else
                                                If Epit > -270 And Epit < -90 Then
                                                    ' An original angle of -120 becomes 60. Angles
                                                    ' outside every range, such as 300, also take this
                                                    ' +180 branch.
                                                    DS.Supports(I3).Angle = Epit + 180
                                                Else
                                                    DS.Supports(I3).Angle = Epit + 180
                                                End If
                                            End If
                                        End If
                                        GoTo LOOP_SUP
                                End Select
                            End If
                        End If
                    Next sp
                Catch ex2 As Exception

                End Try
            Else
                DS.UseRightWall = False

            End If

            '--------------------------------------------------
            'STORE THE WALL SECTION
            Dim S2 As Integer, ns As Integer, ni As Integer, nInsert As Integer
            ' A new wall is saved into WallSections. With only one design section it overwrites
            ' entry 0. Otherwise it is appended: an upper bound of 2 becomes 3, and the entry is
            ' named "Wall section 3".
            If Not FRM.CHK_UseExistingWall.Checked Then
                If DesignSections.GetUpperBound(0) = 0 Then
                    CopyWall(DS.MyWall(0), WallSections(0), 0, True, False, False, False, False, DS, False, 0, False, False, False, 0, False)
                    WallSections(0).Name = "Wall section 0"
                    nInsert = 0
                Else
                    'If more than one, then we must increase the array of wall sections
                    nInsert = WallSections.GetUpperBound(0)
                    ReDim Preserve WallSections(nInsert + 1)
                    nInsert = nInsert + 1
                    CopyWall(DS.MyWall(0), WallSections(nInsert), 0, True, False, False, False, False, DS, False, 0, False, False, False, 1, False)
                    WallSections(nInsert).Name = "Wall section " & nInsert
                End If
            Else
                'If using existing wall, then use whatever index it was
                nInsert = SelectedWallSection
            End If

            ' S2 is the last stage index and ns the last wall index. They size each wall's
            ' per-stage IsActive flags.
            S2 = DS.Stages.GetUpperBound(0)
            ns = DS.MyWall.GetUpperBound(0)

            '------------------------------------------------------------------
            ReDim Preserve DS.MyWallIndex(ns)
            ' MyRT_WallIndex is only resized here and is not filled in this sub.
            ReDim Preserve DS.MyRT_WallIndex(ns)
            For sp = 0 To ns
                'Default ALL walls to have 
                'whether active for analysis

                ReDim DS.MyWall(sp).IsActive(S2)

                'def store index in data base
                DS.MyWallIndex(sp) = nInsert
                For f = 0 To S2
                    DS.MyWall(sp).IsActive(f) = True
                Next f
            Next sp
            '------------------------------------------------------------------

            'IF A RIGHT WALL EXISTED, NAME ITS STAGES
            ns = DS.Stages.GetUpperBound(0)
            If DS.UseRightWall = True Then
                For f = 0 To ns
                    ' Right-side stages are named and flagged like the left ones. IncludeInReport
                    ' is not set on them here.
                    DS.StagesR(f).Name = "Stage " & f
                    DS.StagesR(f).UseConventional = tempB1
                    DS.StagesR(f).UseSprings = tempB2
                Next f
            End If

            ResetProjectInfo(DS.ProjectInfo, wh1)
            ResetProjectInfo(DS.MyInfo, wh1)
            ' The global GeneralInfo is also reset to the chosen unit system, so it matches this
            ' design section.
            ResetProjectInfo(GeneralInfo, wh1)

            ' Grid spacing is 2/1 for the metric unit systems (2 or higher) and 10/5 for English
            ' (1).
            If DS.MyInfo.UnitSystem >= 2 Then
                DS.GlobalXY.MajorGridY = 2.0
                DS.GlobalXY.MinorGridY = 1.0
                DS.GlobalXY.MajorGridX = 2.0
                DS.GlobalXY.MinorGridX = 1.0
            Else
                DS.GlobalXY.MajorGridY = 10.0
                DS.GlobalXY.MinorGridY = 5.0
                DS.GlobalXY.MajorGridX = 10.0
                DS.GlobalXY.MinorGridX = 5.0
            End If

            ' The plot window uses the project extents. Axis titles take the length unit, giving
            ' "X (" & UnitL & ")".
            DS.MyInfo = DS.ProjectInfo
            DS.GlobalXY.Xmin = DS.ProjectInfo.Left
            DS.GlobalXY.Xmax = DS.ProjectInfo.Right
            DS.GlobalXY.Ymax = DS.ProjectInfo.Top
            DS.GlobalXY.Ymin = DS.ProjectInfo.Bottom
            DS.GlobalXY.Xtitle = "X" & " (" & DS.MyInfo.UnitL & ")"
            DS.GlobalXY.Ytitle = "Z" & " (" & DS.MyInfo.UnitL & ")"
            ' Only LangNumber 1 gets the Italian prompt. Both branches then do the same boring
            ' update.
            If LangNumber = 1 Then
                S7 = "Si desidera aggiornare la stratigrafia?"
                If MsgBox(S7, MsgBoxStyle.YesNo, "ParatiePlus: Avviso") = MsgBoxResult.Yes Then


                    ' When the boring's Layers upper bound is 1, EL(1) is set to the wall top.
                    If ModBorings.Borings(DS.BoringIndex).Layers.GetUpperBound(0) = 1 Then
                        ModBorings.Borings(DS.BoringIndex).EL(1) = DS.MyWall(0).Top
                    End If


                    ' Any effect comes from constructing LayerData with the boring index and nDes.
                    ' The instance is disposed right away, and a Dispose failure is ignored.
                    Dim LayerData As New LayerData(DS.BoringIndex, nDes, True)
                    Try
                        LayerData.Dispose()
                    Catch ex As Exception
                    End Try
                End If
            Else
                S7 = "Would you like to readjust the soil layer elevations?"
                If MsgBox(S7, MsgBoxStyle.YesNo, "Option: Adjust Boring?") = MsgBoxResult.Yes Then


                    If ModBorings.Borings(DS.BoringIndex).Layers.GetUpperBound(0) = 1 Then
                        ModBorings.Borings(DS.BoringIndex).EL(1) = DS.MyWall(0).Top
                    End If

                    Dim LayerData As New LayerData(DS.BoringIndex, nDes, True)
                    Try
                        LayerData.Dispose()
                    Catch ex As Exception
                    End Try

                End If

            End If

            'TIEBACKS
            Dim TB_Design As Double, TB_Prestress As Double, TB_Estimate As Boolean
            Dim TiebackMethod As Integer
            Try
                If FRM.RB_Tieback.Checked Then
                    ' Tieback properties are generated only when estimation or prestress inclusion
                    ' is ticked. Non-numeric design or prestress text throws, and generation is
                    ' silently skipped.
                    If FRM.CHK_TB_EST.Checked Or FRM.CHK_IncludePrestressTiebacks.Checked Then
                        TB_Estimate = FRM.CHK_TB_EST.Checked
                        TB_Design = CDbl(FRM.TXT_TBdesign.Text)
                        TB_Prestress = CDbl(FRM.TXT_TBprestress.Text)
                        Call Wizard_GenerateTiebackProperties_Prestress(TB_Design, TB_Prestress, DS, DS.Stages.GetUpperBound(0), ModBorings.Borings(DS.BoringIndex), TB_Estimate, FRM.CHK_IncludePrestressTiebacks.Checked)
                    End If
                End If
            Catch ex As Exception
            End Try

            If FRM.RB_Tieback.Checked Then
                ' Combo index 0 or -1 skips auto-sizing. Index 1 maps to method 0, index 2 to
                ' method 1, and so on.
                If Not FRM.CBX_TiebackFreeLength.SelectedIndex < 1 Then
                    TiebackMethod = FRM.CBX_TiebackFreeLength.SelectedIndex - 1
                    DS.AutoTiebackMethod = TiebackMethod
                    Try
                        Call AutoSizeTiebackSupports(DS, Soils, ModBorings.Borings(DS.BoringIndex), TiebackMethod, DS.UseCustomLineMode)
                    Catch ex As Exception
                    End Try
                End If
            End If

            'GENERATE ANALYSIS SECTIONS AND CODES
            '-----------------------------------
            ni = -1

            If Not FRM.RB_Code_ALLinDS.Checked Then
                ' m and n have not been assigned yet, so they hold 0 when passed here.
                Call Wizard_GenerateSoilCodes(FRM, DS, m, n)
            Else
                Try
                    m = FRM.CBX_SoilCode.SelectedIndex
                    nc_SoilCode = SoilCodes(m).S.GetUpperBound(0)

                    ' Without a base case, case 0 is written into DS itself (index nDes). Each
                    ' later case gets a new or linked section.
                    If Not FRM.CHK_CreateBaseCase.Checked Then
                        'If base case is not generated, then create all cases here
                        For n = 0 To nc_SoilCode
                            ' Slope-only cases get no section of their own. They set
                            ' MySoilCode_IsFound, and the last such case is kept in nc_BaseSect.
                            If Not SoilCodes(m).S(n).UseOnlyInSlope Then 'cannot use specific slope code cases
                                S5 = ""
                                j = nDes
                                If n > 0 Then
                                    ' j is overwritten in both branches below. With nDes = 2, no
                                    ' linking, the last index at 2 and three cases, the sections
                                    ' are 2, 3 and 4.
                                    j = nDes + n
                                    SectionToLinkTo = -1
                                    If FRM.CHK_LinkDesignSection.Checked Then
                                        S5 = nDes & ": "
                                        ' A section already linked to nDes with the same code and
                                        ' case is reused and refreshed from nDes instead of being
                                        ' added.
                                        SectionToLinkTo = ReturnLinkedDSindexWithSameSoilCode(DesignSections, nDes, m, n)
                                    End If
                                    If SectionToLinkTo < 0 Then
                                        Call ADD_DesignSection(DesignSections, True)
                                        j = DesignSections.GetUpperBound(0)
                                    Else
                                        j = SectionToLinkTo
                                        Call Copy_DesignSection(DesignSections(nDes), DesignSections(j), True, True, True, True, True, True, False, False, False, True)
                                    End If
                                End If

                                DesignSections(j).Name = S5 & SoilCodes(m).Name & ": " & SoilCodes(m).S(n).Name
                                DesignSections(j).BoringIndex = DS.BoringIndex

                                Try
                                    Call Wizard_GenerateSoilCodes(FRM, DesignSections(j), m, n)
                                Catch ex As Exception
                                    ' A failure for one case is swallowed so the remaining cases
                                    ' still get their sections.
                                    n = n
                                End Try

                                ni = ni + 1
                                ' These three arrays run in parallel by ni: section index, whether
                                ' the case links to a specific slope case, and that slope case.
                                ReDim Preserve SoilCodeDSnumber(ni), IsLinkedToFirstSection(ni), LinkedSlopeCase(ni)
                                SoilCodeDSnumber(ni) = j
                                IsLinkedToFirstSection(ni) = SoilCodes(m).S(n).LinkCaseToSpecificSlopeCase
                                LinkedSlopeCase(ni) = SoilCodes(m).S(n).SlopeLinkCase

                                ' Case 0 is nDes itself, so only later cases can be linked back to
                                ' it.
                                If FRM.CHK_LinkDesignSection.Checked And n > 0 Then
                                    DesignSections(j).LinkToDesignSection = True
                                    DesignSections(j).LinkIndex = nDes
                                Else
                                    DesignSections(j).LinkToDesignSection = False
                                    DesignSections(j).LinkIndex = -1
                                End If
                            Else
                                MySoilCode_IsFound = True
                                nc_BaseSect = n
                            End If
                        Next n
                    Else
                        'If base section is generated, then it should be copied and cases should be replaced
                        Try
                            ' The base section takes case 0 and is then set through
                            ' AnalisysCodeSelection as the service section. Every non-slope case,
                            ' case 0 included, then gets a separate section.
                            Call Wizard_GenerateSoilCodes(FRM, DesignSections(nDes), m, 0)
                        Catch ex As Exception
                            n = n
                        End Try

                        'Loop over design section updating information
                        Call AnalisysCodeSelection(m, 0, 6, False, False, nDes)
                        DesignSections(nDes).Name = "Base Section - Service"
                        For n = 0 To nc_SoilCode
                            If Not SoilCodes(m).S(n).UseOnlyInSlope Then 'cannot use specific slope code cases
                                S5 = ""
                                ' Only a placeholder, since both branches below replace j.
                                j = nDes + 1 + n
                                SectionToLinkTo = -1
                                If FRM.CHK_LinkDesignSection.Checked Then
                                    S5 = nDes & ": "
                                    SectionToLinkTo = ReturnLinkedDSindexWithSameSoilCode(DesignSections, nDes, m, n)
                                End If
                                If SectionToLinkTo < 0 Then
                                    Call ADD_DesignSection(DesignSections, True)
                                    j = DesignSections.GetUpperBound(0)
                                Else
                                    j = SectionToLinkTo
                                    Call Copy_DesignSection(DesignSections(nDes), DesignSections(j), True, True, True, True, True, True, False, False, False, True)
                                End If
                                DesignSections(j).Name = S5 & SoilCodes(m).Name & ": " & SoilCodes(m).S(n).Name
                                DesignSections(j).BoringIndex = DS.BoringIndex

                                Try
                                    Call Wizard_GenerateSoilCodes(FRM, DesignSections(j), m, n)
                                Catch ex As Exception
                                    n = n
                                End Try

                                ni = ni + 1
                                ReDim Preserve SoilCodeDSnumber(ni), IsLinkedToFirstSection(ni), LinkedSlopeCase(ni)
                                SoilCodeDSnumber(ni) = j
                                IsLinkedToFirstSection(ni) = SoilCodes(m).S(n).LinkCaseToSpecificSlopeCase
                                LinkedSlopeCase(ni) = SoilCodes(m).S(n).SlopeLinkCase

                                ' Unlike the branch above, every generated section is linked to
                                ' the base section here when linking is ticked.
                                If FRM.CHK_LinkDesignSection.Checked Then
                                    DesignSections(j).LinkToDesignSection = True
                                    DesignSections(j).LinkIndex = nDes
                                Else
                                    DesignSections(j).LinkToDesignSection = False
                                    DesignSections(j).LinkIndex = -1
                                End If

                            Else
                                MySoilCode_IsFound = True
                                nc_BaseSect = n
                            End If
                        Next n
                    End If

                    ' The prompt appears only if the code has a slope-only case and at least one
                    ' section was generated.
                    If MySoilCode_IsFound And ni >= 0 Then
                        'Ask if the user wants to apply the slope stability approach to all
                        Dim MyMsg1 As String
                        ' Only LangNumber 1 selects the Italian text. Every other value gets
                        ' English.
                        If LangNumber = 1 Then
                            MyMsg1 = "Optione: Design sectioni codice di stabilita"
                            S5 = "Utente il codice di stabilita globale a la " & vbCrLf
                            S5 = S5 & "tutti nuove sectioni di scavo?" & vbCrLf
                            S5 = S5 & "(Applica DA: " & SoilCodes(m).Name & ", Case: " & SoilCodes(m).S(nc_BaseSect).Name & ")"
                        Else
                            MyMsg1 = "Option: Design section global stability approach"
                            S5 = "This design norm has at least one design approach dedicated for slope stability." & vbCrLf
                            S5 = S5 & "Would you like to use this approach for all newly generated design sections?" & vbCrLf
                            S5 = S5 & "(Apply slope code Design approach: " & SoilCodes(m).Name & ", Case: " & SoilCodes(m).S(nc_BaseSect).Name & ")"
                        End If


                        If MsgBox(S5, MsgBoxStyle.YesNo, MyMsg1) = MsgBoxResult.Yes Then
                            For fi = 0 To ni
                                ' Sections not tied to a specific slope case get the slope-only
                                ' case nc_BaseSect. Others get their own LinkedSlopeCase. GoTo
                                ' 1917 skips to the next section.
                                If Not IsLinkedToFirstSection(fi) Then
                                    'Individual design sections
                                    DesignSections(SoilCodeDSnumber(fi)).SlopeSR(0).UseCustomSoilCode = True
                                    DesignSections(SoilCodeDSnumber(fi)).SlopeSR(0).SoilCode_Case = nc_BaseSect
                                    DesignSections(SoilCodeDSnumber(fi)).SlopeSR(0).SoilCode_Index = m

                                    GoTo 1917
                                End If
                                DesignSections(SoilCodeDSnumber(fi)).SlopeSR(0).UseCustomSoilCode = True
                                DesignSections(SoilCodeDSnumber(fi)).SlopeSR(0).SoilCode_Case = LinkedSlopeCase(fi)
                                DesignSections(SoilCodeDSnumber(fi)).SlopeSR(0).SoilCode_Index = m
1917:
                            Next fi

                        End If

                    End If

                Catch ex As Exception

                End Try
            End If 'Generate code or not

            'If using default sections, then give design sections the default codes based on structural code setting
            If Not FRM.RB_STR_KeepCurrentSettings.Checked Then
                Dim DoNothing9 As Integer = -1
                Dim MyStrCode As Integer = 0
                If FRM.RB_STR_ASD.Checked Then MyStrCode = 1 'ASD
                If FRM.RB_STR_LRFD.Checked Then MyStrCode = 2 'LRFD
                If FRM.RB_STR_Italian_08.Checked Then MyStrCode = 3 'Italian 2008
                Try
                    For I3 = 0 To DesignSections.GetUpperBound(0)
                        Call PassStructuralCodeSettingsToDS(DesignSections(I3), MyStrCode, True, DoNothing9)
                    Next I3
                Catch ex As Exception

                End Try
            End If

            'CHECK COMPATIBILITY
            If Not ni < 0 Then
                If SoilCodes(m).HasGeneralCodeMode Then
                    I3 = SoilCodes(m).GeneralCodeMode
                    S5 = ""
                    S5 = "The current design standards appear to be inconsistent with the Design Approach combinations (Load combinations)." & vbCrLf
                    S5 = S5 & "Would you like to apply the suggested structural and other settings?" & vbCrLf
                    If GeneralCodeModes(I3).ExamineDSconsistentWithCodeMode(DesignSections(SoilCodeDSnumber(ni)), S5) Then
                        S7 = "Warning: Possible inconsistent standards"
                        ' On yes, every design section, not only the generated ones, gets the code
                        ' mode's structural settings and has its calculated results reset.
                        If MsgBox(S5, MsgBoxStyle.YesNo, S7) = MsgBoxResult.Yes Then

                            Dim Nth2 As Integer = -1
                            For I3 = 0 To DesignSections.GetUpperBound(0)
                                'ALL CODES
                                Call PassStructuralCodeSettingsToDS(DesignSections(I3), SoilCodes(m).GeneralCodeMode, True, Nth2)

                                'RESET
                                Call ResetCalculatedDesignSection(DesignSections(I3), False)

                            Next I3


                        End If

                    End If

                End If


            End If

        Catch ex As Exception
            ' Steps after the failing one are skipped, but changes already made to DS and the
            ' shared arrays remain.
            MsgBox(ex.ToString, , "DEEP: Wizard Error")

        End Try

    End Sub
#End Region

End Module
