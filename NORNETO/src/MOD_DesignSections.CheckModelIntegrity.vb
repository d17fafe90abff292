' Checks and repairs one design section and the shared section, material and soil tables before
' analysis, and builds a readable log of what it found or changed in tempECHO. The single routine
' works through the model in a fixed order. It first cleans the surface geometry of each stage,
' then fits the stage-sized arrays of surcharges, supports, wale beams and line loads to the stage
' count. Next come the wall, section, earthquake and water settings, and then, when CheckGlobalB
' is set, the global materials, soils and borings. Some fixes are silent, some ask through Yes/No
' message boxes, and some are only reported. Last, DS goes to a series of Examine helpers whose
' returned text is appended.
Partial Module MOD_DesignSections

    ''' <summary>
    ''' Changes DS and the module-level tables in place and returns its log through tempECHO, which
    ''' is cleared first so it holds only this call's messages. CheckGlobalB turns on the checks of
    ''' shared tables (materials, section areas, soils, borings, wall sections) that do not belong
    ''' to DS alone. Several branches open modal Yes/No message boxes, so the routine must run where
    ''' a user can answer them.
    ''' </summary>
    Public Sub CheckModelIntegrity(ByRef DS As MOD_DesignSections.DesignSection, ByRef tempECHO As String, ByRef CheckGlobalB As Boolean)
        Dim j As Integer, L As Integer
        Dim i As Integer, k As Integer, s As Integer, tot_stages As Integer, a As Integer, b As Integer, n As Integer
        Dim x As Boolean
        Dim IsActiveBnds As Integer, index As Integer, numtimes As Integer

        Dim sTitle As String, sMsg As String
        tempECHO = "" ' initialize variable that will not be zero
        numtimes = 0
        ' With Resume Next, any runtime error, such as GetUpperBound on an array that is Nothing,
        ' moves on to the following statement instead of aborting. Later checks therefore still
        ' run on a model that is only partly consistent.
        On Error Resume Next ' in case problems occur do not stop
        ' tot_stages is an upper bound, not a count: three stages give 2. The per-stage loops and
        ' resizes below all use this same bound.
        tot_stages = DS.Stages.GetUpperBound(0) ' This is the ubound of stages this should be the master
        'This section checks the surface points to make sure there are no identical consecutive points on the surface. Identical points cause problems in the analysis
        '-------------------------------------------------------------------------------------------------------------------------

        For L = 0 To tot_stages

' Removes consecutive duplicate points from the left surface of stage L. On a match the tail is
' shifted down one slot, the last slot is dropped, and the scan restarts from index 0 at this
' label. Example: (0,0),(1,2),(1,2),(3,1) with a=3 matches at i=1. The shift gives
' (0,0),(1,2),(3,1),(3,1), and ReDim to bound 2 leaves (0,0),(1,2),(3,1). A surface with a single
' point (a=0) skips the loop.
reSurfL:    a = DS.Stages(L).SurfaceL.GetUpperBound(0)
            For i = 0 To a - 1
                ' Both coordinates must be exactly equal; points that differ by any amount,
                ' however small, are kept.
                If DS.Stages(L).SurfaceL(i).X = DS.Stages(L).SurfaceL(i + 1).X And DS.Stages(L).SurfaceL(i).Y = DS.Stages(L).SurfaceL(i + 1).Y Then
                    numtimes += 1
                    For j = i To a - 1
                        DS.Stages(L).SurfaceL(j).X = DS.Stages(L).SurfaceL(j + 1).X
                        DS.Stages(L).SurfaceL(j).Y = DS.Stages(L).SurfaceL(j + 1).Y
                    Next
                    ' ReDim Preserve keeps the first a elements, dropping the last point, which is
                    ' now a copy of its neighbour.
                    ReDim Preserve DS.Stages(L).SurfaceL(a - 1)
                    ' The restart is needed because the loop bound a was fixed when the For began;
                    ' going on after shrinking would read past the new end.
                    GoTo reSurfL
                End If
            Next

' Same duplicate removal for the right surface of stage L, with nextL as its restart point.
nextL:      a = DS.Stages(L).SurfaceR.GetUpperBound(0)
            For i = 0 To a - 1
                If DS.Stages(L).SurfaceR(i).X = DS.Stages(L).SurfaceR(i + 1).X And DS.Stages(L).SurfaceR(i).Y = DS.Stages(L).SurfaceR(i + 1).Y Then
                    numtimes += 1
                    For j = i To a - 1
                        DS.Stages(L).SurfaceR(j).X = DS.Stages(L).SurfaceR(j + 1).X
                        DS.Stages(L).SurfaceR(j).Y = DS.Stages(L).SurfaceR(j + 1).Y
                    Next
                    ReDim Preserve DS.Stages(L).SurfaceR(a - 1)
                    GoTo nextL
                End If
            Next

            If DS.UseRightWall = True Then
' In a two-wall model, StagesR(L).SurfaceL is kept as a copy of Stages(L).SurfaceR.
reSurf:         n = DS.Stages(L).SurfaceR.GetUpperBound(0) ' n = dimension of the surface Right wall
                a = DS.StagesR(L).SurfaceL.GetUpperBound(0) ' a = dimension of the surface Right wall
                ' The copy happens only when the two bounds differ; arrays of equal length are
                ' left as they are.
                If n < a Or n > a Then ' If the dimensions are different, if n>a increase surface dimension for case L. If n<a reduce dimensions
                    For k = 0 To n
                        ' ReDim Preserve to n runs on every pass and keeps the same size after the
                        ' first; the assignment then copies point k from the left-wall stage.
                        ReDim Preserve DS.StagesR(L).SurfaceL(n)
                        DS.StagesR(L).SurfaceL(k) = DS.Stages(L).SurfaceR(k)
                    Next k
                End If
                ' Duplicate removal for the right wall's left surface.
                a = DS.StagesR(L).SurfaceL.GetUpperBound(0)
                For i = 0 To a - 1
                    If DS.StagesR(L).SurfaceL(i).X = DS.StagesR(L).SurfaceL(i + 1).X And DS.StagesR(L).SurfaceL(i).Y = DS.StagesR(L).SurfaceL(i + 1).Y Then
                        numtimes += 1
                        For j = i To a - 1
                            DS.StagesR(L).SurfaceL(j).X = DS.StagesR(L).SurfaceL(j + 1).X
                            DS.StagesR(L).SurfaceL(j).Y = DS.StagesR(L).SurfaceL(j + 1).Y
                        Next
                        ReDim Preserve DS.StagesR(L).SurfaceL(a - 1)
                        ' When the bound before removal was 2, the scan moves straight to the
                        ' right surface instead of restarting.
                        If a = 2 Then GoTo secR1
                        ' Jumping back to reSurf repeats the length comparison. After a removal
                        ' the shorter array no longer matches Stages(L).SurfaceR, which was
                        ' cleaned above, so it is copied again from there.
                        GoTo reSurf
                    End If
                Next
' Duplicate removal for the right wall's own right surface, restarting at secR1.
secR1:          a = DS.StagesR(L).SurfaceR.GetUpperBound(0)
                For i = 0 To a - 1
                    If DS.StagesR(L).SurfaceR(i).X = DS.StagesR(L).SurfaceR(i + 1).X And DS.StagesR(L).SurfaceR(i).Y = DS.StagesR(L).SurfaceR(i + 1).Y Then
                        numtimes += 1
                        For j = i To a - 1
                            DS.StagesR(L).SurfaceR(j).X = DS.StagesR(L).SurfaceR(j + 1).X
                            DS.StagesR(L).SurfaceR(j).Y = DS.StagesR(L).SurfaceR(j + 1).Y
                        Next
                        ReDim Preserve DS.StagesR(L).SurfaceR(a - 1)
                        ' With a bound of 2 before removal, the loop ends after this one removal
                        ' instead of scanning again.
                        If a = 2 Then Exit For
                        GoTo secR1
                    End If
                Next
            End If
        Next L

' numtimes counts removals over all stages and surfaces, so one line reports the total, e.g. "3
' identical surface points were found...".
secR2:  If numtimes >= 1 Then
            tempECHO = tempECHO & numtimes & " identical surface points were found. Issue fixed identical points deleted." & vbNewLine
        End If
        ' Set whether or not anything changed, so the section's pictures are flagged for update
        ' after every check.
        DS.UpdateBitmapsNow = True
        If DS.Surcharges IsNot Nothing Then
            ' Each surcharge's per-stage data is passed to Redim_SurchargeNstages when its
            ' IsActive bound differs from tot_stages in either direction, whether too short or too
            ' long.
            i = DS.Surcharges.GetUpperBound(0)
            For k = 0 To i
                IsActiveBnds = DS.Surcharges(k).IsActive.GetUpperBound(0)
                If IsActiveBnds < tot_stages Or IsActiveBnds > tot_stages Then ' if the surcharge was not resized during the variation or if it has been decreased
                    Redim_SurchargeNstages(DS.Surcharges(k), tot_stages)
                    tempECHO = tempECHO & "Surcharges: Difference between number of stages and active stages.Issue fixed" & vbNewLine
                End If
                ' qZ holds two values per stage: index 0 for the left side and 1 for the right.
                ' For field or surface surcharges that are not on a wall, a negative value is
                ' replaced by its absolute value (-10 becomes 10). One log line is written per
                ' side per stage.
                For L = 0 To tot_stages
                    If DS.Surcharges(k).IsOnWall = False Then
                        If DS.Surcharges(k).IsFieldSurcharge = True Or DS.Surcharges(k).IsSurface = True Then
                            If DS.Surcharges(k).qZ(0, L) < 0 Then
                                tempECHO = tempECHO & "left side direction of surcharge " & CStr(k) & " was negative and is corrected" & vbNewLine
                                DS.Surcharges(k).qZ(0, L) = -DS.Surcharges(k).qZ(0, L)
                            End If
                            If DS.Surcharges(k).qZ(1, L) < 0 Then
                                tempECHO = tempECHO & "right side direction of surcharge " & CStr(k) & " was negative and is corrected" & vbNewLine
                                DS.Surcharges(k).qZ(1, L) = -DS.Surcharges(k).qZ(1, L)
                            End If
                        End If
                    End If
                Next L
            Next k
        End If

        ' An index above the last wall section is reset; the left wall falls back to section 0.
        n = DS.MyWallIndex(0)
        If n > WallSections.GetUpperBound(0) Then
            DS.MyWallIndex(0) = 0
            tempECHO = tempECHO & "The wall index of left wall was greater than the number of wall sections. Property reset to 0. " & vbNewLine
        End If
        ' Same bound check for the right wall, with the fallback given below.
        n = DS.MyWallIndex(1)
        If n > WallSections.GetUpperBound(0) Then
            ' The right wall falls back to section 1 when it exists, otherwise to 0.
            DS.MyWallIndex(1) = Math.Min(1, WallSections.GetUpperBound(0))
            tempECHO = tempECHO & "The wall index of right wall was greater than the number of wall sections. Property reset to " & CStr(DS.MyWallIndex(1)) & ". " & vbNewLine
        End If

        'Call defining the checks for wall points to be used in the analysis.
        WallElementsIntegrityCheck(DS, tempECHO)

        For L = 0 To tot_stages ' loop through the stages
            ' Double.IsNaN catches NaN only; finite values and infinities pass unchanged. A NaN
            ' coefficient becomes 0, so the zero test below can act on it.
            If Double.IsNaN(DS.Stages(L).EQ_ax) Then
                DS.Stages(L).EQ_ax = 0
                tempECHO = tempECHO & "Ax for stage " & CStr(L) & " had a non numeric value. Issue fixed, the number is reset to zero" & vbNewLine
            End If
            If Double.IsNaN(DS.Stages(L).EQ_ay) Then
                DS.Stages(L).EQ_ay = 0
                tempECHO = tempECHO & "Az for stage " & CStr(L) & " had a non numeric value. Issue fixed, the number is reset to zero" & vbNewLine
            End If
            ' An earthquake flagged on a stage whose two coefficients are both zero is questioned.
            ' A Yes clears the flag on the left-wall stage and, in two-wall models, on the
            ' matching right-wall stage. A No leaves both unchanged and nothing is logged.
            If DS.Stages(L).EQ_Use = True Then
                If DS.Stages(L).EQ_ax = 0 And DS.Stages(L).EQ_ay = 0 Then
                    sMsg = "Ax and Az  for stage " & CStr(L) & " are zero while an earthquake is applied." & vbNewLine
                    sMsg = sMsg & "Would you like to not use an earthquake in this stage?"
                    sTitle = "Warning: Earthquake analysis settings"
                    ' This question comes once per affected stage; there is no answer-for-all
                    ' option here.
                    If MsgBox(sMsg, MsgBoxStyle.YesNo, sTitle) = MsgBoxResult.Yes Then
                        DS.Stages(L).EQ_Use = False
                        If DS.UseRightWall = True Then
                            DS.StagesR(L).EQ_Use = False
                        End If
                    End If
                End If
            End If
        Next L

        ' no fluid flow 2D is not available with non-linear stress analysis (same behavior as dsl flow stage)
        If DS.Stages(0).UseSprings Then
            ' Only stage 0 is examined. The warning is added to tempECHO before the question
            ' sentence is appended to sMsg, so the log holds the warning without the question.
            If DS.Water(0).Mode(0) = DataManager.enumWaterMode.FlowNet2D Then
                sTitle = "Warning: Water NL Analysis settings"
                sMsg = "User assumes water analysis with a 2D flownet in stage 0. "
                sMsg += "For non-linear analysis you should use simplified flow or hydrostatic in stage 0." & vbNewLine
                tempECHO = tempECHO & vbNewLine & sMsg & vbNewLine
                sMsg += "Would you like to switch to simplified 1D flow for stage 0 (otherwise model may not analyze)?"
                ' A Yes switches stage 0 to simplified flow for Water(0) and, in two-wall models,
                ' for Water(1). A No keeps the 2D flownet.
                If MsgBox(sMsg, MsgBoxStyle.YesNo, sTitle) = MsgBoxResult.Yes Then
                    sMsg = "User has switched to 1D simplified flow for stage 0"
                    tempECHO = tempECHO & sMsg & vbNewLine
                    DS.Water(0).Mode(0) = DataManager.enumWaterMode.Simplified
                    If DS.UseRightWall = True Then
                        DS.Water(1).Mode(0) = DataManager.enumWaterMode.Simplified
                    End If
                End If
            End If
        End If


        ' Each support is brought to the stage bound, given a positive spacing, pointed at an
        ' existing section of its type, and checked for end fixity.
        If DS.Supports IsNot Nothing Then ' check the supports for consistency
            n = DS.Supports.GetUpperBound(0) ' get the upper bound (number of supports)
            ' check tieback variables
            For k = 0 To n
                ' REDIM_Support_Parameters takes the stage bound first and the support second, the
                ' reverse of the argument order of Redim_SurchargeNstages above.
                IsActiveBnds = DS.Supports(k).IsActive.GetUpperBound(0)
                If IsActiveBnds < tot_stages Or IsActiveBnds > tot_stages Then ' if the support was not resized during the variation or if it has been decreased
                    REDIM_Support_Parameters(tot_stages, DS.Supports(k))
                    tempECHO = tempECHO & "Support" & CStr(k) & " : Difference between number of stages and active stages. Issue fixed" & vbNewLine
                End If

                ' Any spacing at or below zero, not only exactly zero, becomes 1.
                If DS.Supports(k).S <= 0 Then ' after variation the support spacing could = 0. 
                    tempECHO = tempECHO & "Support" & CStr(k) & " Horizontal spacing was zero. Issue fixed spacing set to 1" & vbNewLine
                    DS.Supports(k).S = 1 ' set s = 1 for that support
                End If

                ' check the sections the support is pointing to 
                index = DS.Supports(k).Index
                ' Type selects which section table Index refers to: 0 tiebacks, 1 and 2 struts, 3
                ' slabs. An index above that table's upper bound is reset to 0. Other type values
                ' get no section check.
                Select Case DS.Supports(k).Type
                    Case 0 ' Tieback support option
                        s = Tiebacks.GetUpperBound(0)
                        If s < index Then
                            DS.Supports(k).Index = 0
                            tempECHO = tempECHO & "Tieback support " & CStr(k) & " used a tieback section that did not exist. Issue fixed selected tieback section 0." & vbNewLine
                        End If
                    Case 1 ' Raker support option
                        s = Struts.GetUpperBound(0)
                        If s < index Then
                            DS.Supports(k).Index = 0
                            tempECHO = tempECHO & "Raker support " & CStr(k) & " used a strut section that did not exist. Issue fixed selected strut section 0." & vbNewLine
                        End If
                    Case 2 ' Strut support option
                        s = Struts.GetUpperBound(0)
                        If s < index Then
                            DS.Supports(k).Index = 0
                            tempECHO = tempECHO & "Strut support " & CStr(k) & " used a strut section that did not exist. Issue fixed selected strut section 0." & vbNewLine
                        End If
                        ' A negative WaleBeamIndexEnd means no wale beam is attached at the
                        ' strut's end. For such struts, an Rfix of 0 or less is replaced with 50,
                        ' the percent shown in the log.
                        If DS.Supports(k).WaleBeamIndexEnd < 0 Then '-- this checks if there is no walebeams connected at the end of the strut
                            If DS.Supports(k).Rfix <= 0 Then ' when variations are applied to structural parameters
                                DS.Supports(k).Rfix = 50 ' end deflection criteria effectiveness can generate issues 
                                tempECHO = tempECHO & "Strut support " & CStr(k) & " (on one wall) the user has selected zero length effectiveness (not acceptable). Value set to 50%" & vbNewLine
                            End If
                        End If
                    Case 3 ' Slab support option
                        s = Slabs.GetUpperBound(0)
                        If s < index Then
                            DS.Supports(k).Index = 0
                            tempECHO = tempECHO & "Slab support " & CStr(k) & " used a slab section that did not exist. Issue fixed selected slab section 0." & vbNewLine
                        End If
                        ' Runs after any index reset, so it uses slab section 0 when the original
                        ' index was out of range. The slab width Bf is converted with ConvDX and,
                        ' if wider than the spacing, becomes the new spacing. Example: Bf=2.5,
                        ' ConvDX=1 and S=2 give S=2.5, logged rounded to three decimals with the
                        ' length unit.
                        If Slabs(DS.Supports(k).Index).Bf * DS.ProjectInfo.ConvDX > DS.Supports(k).S Then
                            DS.Supports(k).S = Slabs(DS.Supports(k).Index).Bf * DS.ProjectInfo.ConvDX
                            tempECHO = tempECHO & "For support " & CStr(k) & ", the slab width was greater than the support spacing. Issue fixed slab spacing increased to " & Math.Round(DS.Supports(k).S, 3) & GeneralInfo.UnitL & vbNewLine
                        End If
                        ' Same end-fixity rule as for struts.
                        If DS.Supports(k).WaleBeamIndexEnd < 0 Then '-- this checks if there is no walebeams connected at the end of the strut
                            If DS.Supports(k).Rfix <= 0 Then ' when variations are applied to structural parameters
                                DS.Supports(k).Rfix = 50 ' end deflection criteria effectiveness can generate issues 
                                tempECHO = tempECHO & "Slab support " & CStr(k) & " (on one wall) the user has selected zero length effectiveness (not acceptable). Value set to 50%" & vbNewLine
                            End If
                        End If
                End Select
                ' Types 0, 1 and 2 (tieback, raker, strut) get the prestress check; slabs and any
                ' other type do not.
                If DS.Supports(k).Type < 3 Then
                    ExamineSupportPrestress(DS.Supports(k), k, tempECHO)
                End If
            Next k
        End If

        If DS.WaleBeams IsNot Nothing Then 'check the wall beams for consistency
            j = DS.WaleBeams.GetUpperBound(0) ' get the upper bound (number of wall beams)
            For k = 0 To j
                ' Wale beams only need IsActive matched to the stage bound. Growing adds default
                ' entries at the end; shrinking drops the trailing stages.
                IsActiveBnds = DS.WaleBeams(k).IsActive.GetUpperBound(0)
                If IsActiveBnds < tot_stages Or IsActiveBnds > tot_stages Then ' if the walebeam was not resized during the variation or if it has been decreased
                    ReDim Preserve DS.WaleBeams(k).IsActive(tot_stages)
                    tempECHO = tempECHO & "Walebeam " & CStr(k) & " : Difference between number of stages and active stages. Issue fixed" & vbNewLine
                End If
            Next k
        End If

        If DS.LineLoads IsNot Nothing Then 'check the line loads for consistency
            i = DS.LineLoads.GetUpperBound(0) ' get the upper bound (number of line loads)
            For k = 0 To i
                IsActiveBnds = DS.LineLoads(k).IsActive.GetUpperBound(0)
                ' Z, Px and Pz are resized together with IsActive, but only when IsActive's bound
                ' differs from tot_stages; their own bounds are not tested.
                If IsActiveBnds < tot_stages Or IsActiveBnds > tot_stages Then ' if the line load was not resized during the variation or if it has been decreased
                    ReDim Preserve DS.LineLoads(k).IsActive(tot_stages)
                    ReDim Preserve DS.LineLoads(k).Z(tot_stages)
                    ReDim Preserve DS.LineLoads(k).Px(tot_stages)
                    ReDim Preserve DS.LineLoads(k).Pz(tot_stages)
                    tempECHO = tempECHO & "Line Load " & CStr(k) & " : Difference between number of stages and active stages. Issue fixed." & vbNewLine
                End If
            Next k
        End If

        If CheckGlobalB Then
            ' In each material table a modulus of exactly zero is set to 1, so later use has a
            ' nonzero value, and the log asks for a correction. Negative values pass.
            i = Concrete.GetUpperBound(0)
            For k = 0 To i
                If Concrete(k).E = 0 Then
                    Concrete(k).E = 1
                    tempECHO = tempECHO & "Modulus of elasticity for concrete material " & CStr(k) & " was zero. The value is set to 1. Please correct." & vbNewLine
                End If
            Next
            i = Steel.GetUpperBound(0)
            For k = 0 To i
                If Steel(k).E = 0 Then
                    Steel(k).E = 1
                    tempECHO = tempECHO & "Modulus of elasticity for steel material " & CStr(k) & " was zero. The value is set to 1. Please correct." & vbNewLine
                End If
            Next
            i = RebarSteel.GetUpperBound(0)
            For k = 0 To i
                If RebarSteel(k).E = 0 Then
                    RebarSteel(k).E = 1
                    tempECHO = tempECHO & "Modulus of elasticity for rebar steel material " & CStr(k) & "  was zero. The value is set to 1. Please correct." & vbNewLine
                End If
            Next
            i = UserMat.GetUpperBound(0)
            For k = 0 To i
                If UserMat(k).E = 0 Then
                    UserMat(k).E = 1
                    tempECHO = tempECHO & "Modulus of elasticity for User defined material  " & CStr(k) & " was 0. The value is set to 1. Please correct." & vbNewLine
                End If
            Next

            ' Zero section areas are only reported, never changed.
            s = Tiebacks.GetUpperBound(0)
            For k = 0 To s
                If Tiebacks(k).Afree = 0 Then
                    tempECHO = tempECHO & "The area of tieback " & CStr(k) & " is 0. Please correct" & vbNewLine
                End If
            Next k

            s = Struts.GetUpperBound(0)
            For k = 0 To s
                If Struts(k).A = 0 Then
                    tempECHO = tempECHO & "The area of strut " & CStr(k) & " is 0. Please correct" & vbNewLine
                End If
            Next k

            s = Slabs.GetUpperBound(0)
            For k = 0 To s
                If Slabs(k).A = 0 Then
                    tempECHO = tempECHO & "The area of slab " & CStr(k) & " is 0. Please correct" & vbNewLine
                End If
            Next k
        End If

        ' Custom water in stage 0 becomes hydrostatic when stage 0 uses springs. This is checked
        ' for every Water entry, left wall at 0 and right wall at 1.
        For k = 0 To DS.Water.GetUpperBound(0)
            If DS.Water(k).Mode(0) = DataManager.enumWaterMode.Custom And DS.Stages(0).UseSprings = True Then
                tempECHO = tempECHO & "Water in stage 0, wall " & CStr(k) & " cannot be custom user defined. Water reset to Hydrostatic" & vbNewLine
                DS.Water(k).Mode(0) = DataManager.enumWaterMode.Hydrostatic
            End If
        Next
        ' ChoiceAll stays True until the user answers Yes once; from then on the same fix is
        ' applied to later soils without asking. A No keeps it True, so the next soil is asked
        ' again.
        Dim ChoiceAll As Boolean = True

        If CheckGlobalB Then
            If (DS.Stages(0).UseConventional = True) Then 'check the soil data for consistency for non-linear analysis
                i = Soils.GetUpperBound(0)
                ' Soil loops start at 1, so Soils(0) is never examined.
                For k = 1 To i
                    If Soils(k).IsClay = True Then ' This is the part refering to Ka, Kp,
                        'suggest increase the Ka value from to 0.2 from 0 (common in software or traditional ka
                        If Soils(k).MinK < 0.2 Then
                            ' Example: soils 2 and 5 are clays with MinK 0.1. Answering Yes for
                            ' soil 2 sets its MinK to 0.2, and soil 5 is then changed and logged
                            ' without a dialog.
                            If ChoiceAll = True Then
                                sMsg = "Clay Soil: " & Soils(k).Name & " minimum horizontal lateral earth pressure coefficient= 0" & vbNewLine
                                sMsg += "Would you like to set a minimu Ka = 0.2 (suggested)?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "WARNING: Soil not included in variation") = MsgBoxResult.Yes Then
                                    Soils(k).MinK = 0.2
                                    ChoiceAll = False
                                    tempECHO = tempECHO & sMsg & vbNewLine
                                End If
                            Else
                                sMsg = "Clay Soil: " & Soils(k).Name & " minimum horizontal lateral earth pressure coefficient set = 0.2" & vbNewLine
                                tempECHO = tempECHO & sMsg & vbNewLine
                                Soils(k).MinK = 0.2
                            End If
                        End If
                    End If
                Next k
            End If

            ' Reset so the variation question below is asked afresh, whatever was answered for
            ' MinK.
            ChoiceAll = True


            ' For a spring analysis, every soil from index 1 goes through the variation, Eur, clay
            ' or non-clay, Model, reference pressure and zero-coefficient checks in that order.
            If DS.Stages(0).UseSprings Then
                i = Soils.GetUpperBound(0)
                For k = 1 To i
                    ' Same ask-once-then-apply pattern as the MinK check, here for UseInVariation.
                    If Soils(k).UseInVariation = False Then
                        sMsg = "Soil: " & Soils(k).Name & " not included in variation (this means that the soil is not affected by design approach methods and other options)."
                        sMsg += "It is strongly recommended to include the soil within the parameter variation. Select yes to apply this setting (and for all soils)."
                        If ChoiceAll = True Then
                            If MsgBox(sMsg, MsgBoxStyle.YesNo, "WARNING: Soil not included in variation") = MsgBoxResult.Yes Then
                                Soils(k).UseInVariation = True
                                ChoiceAll = False
                                tempECHO = tempECHO & sMsg & vbNewLine
                            End If
                        Else
                            sMsg = "Soil: " & Soils(k).Name & " not included in variation (this means that the soil is not affected by design approach methods and other options)."
                            sMsg += "   soil included in variation according to previous selection."
                            tempECHO = tempECHO & sMsg & vbNewLine
                            Soils(k).UseInVariation = True
                        End If

                    End If

                    ' A NaN Eur is replaced with three times E (E=10000 gives Eur=30000). It runs
                    ' before the Model checks so their Eur<=E test compares numbers.
                    If Double.IsNaN(Soils(k).Eur) Then
                        sMsg = "Soil: " & Soils(k).Name & ", Eur is not numeric. Value changed to 3 x E = " & CStr(Math.Round(3 * Soils(k).E, 2))
                        tempECHO = tempECHO & sMsg & vbNewLine
                        Soils(k).Eur = 3 * Soils(k).E
                    End If

                    ' Two flags collect decisions for a clay. ChangedKp means KaP and KpP will be
                    ' recomputed from FRpeak; NewFac means KaCV and KpCV will be recomputed from
                    ' FRcv.
                    If Soils(k).IsClay = True Then ' This is the part refering to NL analysis of clays that has improved
                        Dim ChangedKp As Boolean = False
                        Dim NewFac As Boolean = False
                        ' A zero FRcv becomes 28 degrees and marks the constant-volume pair for
                        ' recomputation. This log text has no vbNewLine, so the next message
                        ' continues on the same line.
                        If Soils(k).FRcv = 0 Then
                            Soils(k).FRcv = 28
                            tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " FRcv was zero set new value FRcv = 28 deg (please change this value)"
                            NewFac = True
                        End If
                        'calculate and check the modified Keulan factor
                        'Kkl=0.35+2*(frcv-fr.peak)
                        If Soils(k).FRpeak >= Soils(k).FRcv Then
                            ' The peak angle must be below FRcv. The proposed value is
                            ' atan(tan(FRcv)/1.5) in degrees, rounded to three places. FRcv=28
                            ' gives tan 0.5317, divided by 1.5 is 0.3545, and atan gives about
                            ' 19.52 degrees.
                            sMsg = "Clay soil: " & Soils(k).Name & " FRpeak >= FRconstant.volume Change FRpeak to atan(tan(FrCV)/1.5) = " & CStr(Math.Round(Math.Atan(Math.Tan(Soils(k).FRcv * Math.PI / 180) / 1.5) * 180 / Math.PI, 3)) & " deg?"
                            If MsgBox(sMsg, MsgBoxStyle.YesNo, "Integrity check: Clay model issue non-linear analysis.") = MsgBoxResult.Yes Then
                                Soils(k).FRpeak = Math.Round(Math.Atan(Math.Tan(Soils(k).FRcv * Math.PI / 180) / 1.5) * 180 / Math.PI, 3)
                                tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " FRpeak >= FRconstant.volume Change FRpeak to atan(tan(FrCV)/1.5) = " & CStr(Math.Round(Soils(k).FRpeak, 3)) & " deg" & vbNewLine
                                ChangedKp = True
                            End If
                        End If
                        ' A zero FR is only reported, also without a newline.
                        If Soils(k).FR = 0 Then
                            tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " FR.effective = 0 (please change this value)"
                        End If

                        ' These consistency tests are skipped when FRpeak was just changed, since
                        ' the peak pair will be recomputed anyway.
                        If ChangedKp = False Then
                            ' KaP below KaCV, or KpP above KpCV, marks both pairs for
                            ' recomputation. KpP below 1 marks only the peak pair, and only if the
                            ' user agrees.
                            If Soils(k).KaP < Soils(k).KaCV Then
                                tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " KaP < KaCV, issue to be fixed" & vbNewLine
                                ChangedKp = True
                                NewFac = True
                            End If

                            If Soils(k).KpP < 1 Then
                                sMsg = "KpPeak is smaller than 1, this might be an indication that KpPeak is incorrect. " & vbNewLine
                                sMsg += "Would you like to recalculate KpPeak with Rankine from FrPeak?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                    tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " KpP < 1, possibly unrealistic value, issue to be fixed" & vbNewLine
                                    ChangedKp = True
                                End If
                            End If

                            If Soils(k).KpP > Soils(k).KpCV Then
                                tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " KpP > KpCV, issue to be fixed" & vbNewLine
                                ChangedKp = True
                                NewFac = True
                            End If
                        End If

                        ' KpCV below 1 is questioned only when the constant-volume pair is not
                        ' already marked.
                        If NewFac = False Then
                            If Soils(k).KpCV < 1 Then
                                sMsg = "KpCv is smaller than 1, this might be an indication that KpCV is incorrect. " & vbNewLine
                                sMsg += "Would you like to recalculate KpCV with Rankine from FRcv?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                    tempECHO = tempECHO & "Clay soil: " & Soils(k).Name & " KpCV < 1, possibly unrealistic value, issue to be fixed" & vbNewLine
                                    NewFac = True
                                End If
                            End If
                        End If

                        ' Recomputation waits until all tests are done. The CV pair is recomputed
                        ' first, then the peak pair, each rounded to three decimals.
                        If NewFac = True Then
                            tempECHO = tempECHO & "     KaCV and KpCV values changed to rankine for clay soil : " & Soils(k).Name & vbNewLine
                            Soils(k).KpCV = Math.Round(Rankine_Kp(Soils(k).FRcv, False), 3)
                            Soils(k).KaCV = Math.Round(Rankine_Ka(Soils(k).FRcv, False), 3)
                        End If

                        If ChangedKp = True Then
                            tempECHO = tempECHO & "     KaPeak and KpPeak values changed to rankine for clay soil : " & Soils(k).Name & vbNewLine
                            Soils(k).KpP = Math.Round(Rankine_Kp(Soils(k).FRpeak, False), 3)
                            Soils(k).KaP = Math.Round(Rankine_Ka(Soils(k).FRpeak, False), 3)
                        End If


                        ' Only with ControlESP on: a zero Eu is copied from E.
                        If DS.ControlESP = True Then
                            If Soils(k).Eu = 0 Then
                                Soils(k).Eu = Soils(k).E
                                tempECHO = tempECHO & "Soil " & Soils(k).Name & " Eu was zero, changed to E (please confirm value) " & vbNewLine
                            End If
                        End If

                        ' Models 0 and 1 check E and Eur; a No to the Eur question leaves Eur
                        ' unchanged. Model 2 checks f and kur, and raises kur to three times f
                        ' without asking (f=300 gives kur=900). Other model values get no
                        ' stiffness check.
                        Select Case Soils(k).Model
                            Case 0, 1 ' (generalized classic hyperbolic, 
                                If Soils(k).E = 0 Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & " E is zero, please correct" & vbNewLine
                                End If
                                If Soils(k).Eur <= Soils(k).E Then
                                    sMsg = "Eur is <= than E. Typically Eur = 3 x E. " & vbNewLine

                                    sMsg = sMsg & "Would you like to accept this changed valued for Eur for soil " & Soils(k).Name & " ?"
                                    If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                        tempECHO = tempECHO & "Soil " & Soils(k).Name & " Eur<= E, changed value to 3 x E (please confirm)." & vbNewLine
                                        Soils(k).Eur = Soils(k).E * 3
                                    End If
                                End If
                            Case 2 'Duncan Chang
                                If Soils(k).f = 0 Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & " Kvc is zero, please correct" & vbNewLine
                                End If
                                If Soils(k).kur <= Soils(k).f Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & " Kur<= E, changed value to 3 x Kvc (please confirm)." & vbNewLine
                                    Soils(k).kur = Soils(k).f * 3
                                End If
                        End Select

                        ' The Model 1 defaults for clay are aH=0 and aV=1. Both tests can fire for
                        ' one soil, because both-zero also satisfies Coefh=0 with Coefv<1. A No to
                        ' the first dialog therefore brings up the second with the same proposal.
                        If Soils(k).Model = 1 Then ' check 
                            If Soils(k).Coefh = 0 And Soils(k).Coefv = 0 Then
                                sMsg = "Coefficients aH =" & CStr(Soils(k).Coefh) & " for horizontal, and aV= " & CStr(Soils(k).Coefv) & " for vertical stress with hyperbolic model are both zero." & vbNewLine
                                sMsg = sMsg & "Typical values for clays are aH= 0 and aV=1." & vbNewLine
                                sMsg = sMsg & "Would you like to use these values for soil " & Soils(k).Name & " ?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & ", changed aH=0 and aV=1 for Hyperbolic model." & vbNewLine
                                    Soils(k).Coefh = 0
                                    Soils(k).Coefv = 1
                                End If
                            End If
                            If Soils(k).Coefh = 0 And Soils(k).Coefv < 1 Then
                                sMsg = "Coefficients aH =" & CStr(Soils(k).Coefh) & " for horizontal, and aV= " & CStr(Soils(k).Coefv) & " for vertical stress with hyperbolic model are both zero." & vbNewLine
                                sMsg = sMsg & "Typical values for clays are aH= 0 and aV=1." & vbNewLine
                                sMsg = sMsg & "Would you like to use these values for soil " & Soils(k).Name & " ?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & ", changed aH=0 and aV=1 for Hyperbolic model." & vbNewLine
                                    Soils(k).Coefh = 0
                                    Soils(k).Coefv = 1
                                End If
                            End If
                        End If
                    Else
                        ' Non-clay branch: zero friction angle together with zero cohesion is
                        ' reported, without a newline after the message.
                        If Soils(k).FR = 0 And Soils(k).c = 0 Then
                            tempECHO = tempECHO & "Soil: " & Soils(k).Name & " FR.effective = 0 and c'= 0 (please change this value)"
                        End If
                        Select Case Soils(k).Model
                            Case 0, 1 ' (generalized classic hyperbolic, 
                                If Soils(k).E = 0 Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & " E is zero, please correct" & vbNewLine
                                End If
                                If Soils(k).Eur <= Soils(k).E Then
                                    sMsg = "Eur is <= than E. Typically Eur = 3 x E. " & vbNewLine
                                    sMsg = sMsg & "Would you like to accept this changed valued for Eur for soil " & Soils(k).Name & " ?"
                                    If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                        tempECHO = tempECHO & "Soil " & Soils(k).Name & " Eur<= E, changed value to 3 x E (please confirm)." & vbNewLine
                                        Soils(k).Eur = Soils(k).E * 3
                                    End If
                                End If
                            Case 2 'Duncan Chang
                                If Soils(k).f = 0 Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & " Kvc is zero, please correct" & vbNewLine
                                End If
                                If Soils(k).kur <= Soils(k).f Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & " Kur<= E, changed value to 3 x Kvc (please confirm)." & vbNewLine
                                    Soils(k).kur = Soils(k).f * 3
                                End If
                        End Select
                        ' The Model 1 defaults for sand are aH=1 and aV=0. The same double prompt
                        ' can occur, since Coefh<1 with Coefv=0 also covers the both-zero case.
                        If Soils(k).Model = 1 Then ' check 
                            If Soils(k).Coefh = 0 And Soils(k).Coefv = 0 Then
                                sMsg = "Coefficients aH =" & CStr(Soils(k).Coefh) & " for horizontal, and aV= " & CStr(Soils(k).Coefv) & " for vertical stress with hyperbolic model are both zero." & vbNewLine
                                sMsg = sMsg & "Typical values for sand soils are aH= 1 and aV=0." & vbNewLine
                                sMsg = sMsg & "Would you like to use these values for soil " & Soils(k).Name & " ?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & ", changed aH=1 and aV=0 for Hyperbolic model." & vbNewLine
                                    Soils(k).Coefh = 1
                                    Soils(k).Coefv = 0
                                End If
                            End If
                            If Soils(k).Coefh < 1 And Soils(k).Coefv = 0 Then
                                sMsg = "Coefficients aH =" & CStr(Soils(k).Coefh) & " for horizontal, and aV= " & CStr(Soils(k).Coefv) & " for vertical stress with hyperbolic model are both zero." & vbNewLine
                                sMsg = sMsg & "Typical values for sand soils are aH= 1 and aV=0." & vbNewLine
                                sMsg = sMsg & "Would you like to use these values for soil " & Soils(k).Name & " ?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                    tempECHO = tempECHO & "Soil " & Soils(k).Name & ", changed aH=1 and aV=0 for Hyperbolic model." & vbNewLine
                                    Soils(k).Coefh = 1
                                    Soils(k).Coefv = 0
                                End If
                            End If
                        End If
                    End If

                    ' Reference pressure check for Model 1, clay or not. PaVar starts at 2. For
                    ' unit systems 2 and above it is 100 scaled by UnitConvert(1).S over the entry
                    ' for the project's unit system. The soil is flagged when Pref is below 0.7
                    ' times PaVar: 1.4 with the default, or 70 when the ratio is 1.
                    If Soils(k).Model = 1 Then
                        Dim PaVar As Double = 2
                        If (GeneralInfo.UnitSystem >= 2) Then
                            PaVar = 100
                            PaVar = PaVar * UnitConvert(1).S / UnitConvert(DS.ProjectInfo.UnitSystem - 1).S
                            PaVar = Math.Round(PaVar, 3)
                        End If
                        If Soils(k).Pref < 0.7 * PaVar Then
                            sMsg = "Reference stress Pa=" & CStr(Soils(k).Pref) & " appears to be very small. " & vbNewLine
                            sMsg = sMsg & "Typically most parameters are refenced to the Atmospheric pressure Pa= " & CStr(PaVar) & GeneralInfo.UnitS & vbNewLine
                            sMsg = sMsg & "Would you like to use this value for soil " & Soils(k).Name & " ?"
                            If MsgBox(sMsg, MsgBoxStyle.YesNo, "Warning: Change soil property?") = MsgBoxResult.Yes Then
                                ' The log shows PaVar rounded to a whole number, while Pref
                                ' receives the three-decimal value.
                                tempECHO = tempECHO & "Soil " & Soils(k).Name & ", change Pa to " & CStr(Math.Round(PaVar)) & vbNewLine
                                Soils(k).Pref = PaVar
                            End If
                        End If
                    End If

                    ' Zero coefficients are only reported: the constant-volume pair for clays, and
                    ' the peak pair for every soil.
                    If Soils(k).IsClay = True Then
                        If Soils(k).KaCV = 0 Then
                            tempECHO = tempECHO & "Soil " & Soils(k).Name & " KaCV= 0 is a clay please change this value." & vbNewLine
                        End If
                        If Soils(k).KpCV = 0 Then
                            tempECHO = tempECHO & "Soil " & Soils(k).Name & " KpCV= 0 is a clay please change this value." & vbNewLine
                        End If
                    End If

                    If Soils(k).KaP = 0 Then
                        tempECHO = tempECHO & "Soil " & Soils(k).Name & " KaPeak= 0 is a clay please change this value." & vbNewLine
                    End If
                    If Soils(k).KpP = 0 Then
                        tempECHO = tempECHO & "Soil " & Soils(k).Name & " KpPeak= 0 is a clay please change this value." & vbNewLine
                    End If
                Next k
            End If
        End If

        ' For a spring analysis, seismic loads are expected only in the last stage. The loop stops
        ' at tot_stages-1, so the last stage is never questioned. The first earlier stage with
        ' EQ_Use on triggers one question, and the jump to skipn1 ends the check whatever the
        ' answer.
        If DS.Stages(0).UseSprings = True Then
            tot_stages = DS.Stages.GetUpperBound(0)
            For L = 0 To tot_stages - 1
                If DS.Stages(L).EQ_Use = True Then
                    sTitle = "WARNING: SEISMIC LOADS NOT ON FINAL STAGE"
                    sMsg = "Seismic loads are included not in the final stage. It is recommended that for NL you apply SEISMIC only to the last stage." & vbNewLine
                    sMsg += "Would you like to not include the seismic loads according to the recommended guidelines for these stages (select yes)?"
                    ' With LangNumber 1, the title and message are replaced by translated text.
                    If LangNumber = 1 Then
                        sTitle = "Avviso: Carico sismico non applicato all’ultima fase"
                        sMsg = "Il carico sismico è stato applicato in una fase che non è l’ultima. Si desidera eliminarlo in corrispondenza delle altre fasi (consigliato, nel caso di un’analisi NL)? "
                    End If
                    If MsgBox(sMsg, MsgBoxStyle.YesNo, sTitle) = MsgBoxResult.Yes Then
                        ' A Yes clears EQ_Use on every stage except the last, including stages
                        ' already off, and logs one line per stage.
                        For j = 0 To tot_stages - 1
                            DS.Stages(j).EQ_Use = False
                            If DS.UseRightWall = True Then
                                DS.StagesR(j).EQ_Use = False
                            End If
                            tempECHO = tempECHO & "Seismic loads not included in stage " & CStr(j) & " to conform with standard guidelines" & vbNewLine
                        Next
                    End If
                    GoTo skipn1
                End If
            Next L
        End If
skipn1:
        ' Among soil change commands, only variable code 3 is examined; a zero value is reported
        ' together with the stage it acts at.
        If DS.Soil_Changes IsNot Nothing Then
            For k = 0 To DS.Soil_Changes.GetUpperBound(0)
                Select Case DS.Soil_Changes(k).VAR
                    Case 3 ' cohesion
                        If DS.Soil_Changes(k).VAL = 0 Then ' cohesion is = 0
                            tempECHO = tempECHO & "Soil change command " & CStr(k) & " uses c'=0 at stage " & CStr(DS.Soil_Changes(k).nACT) & ", please confirm." & vbNewLine
                        End If

                End Select



            Next k
        End If
        If CheckGlobalB = True Then
            ' Both borings and their layers start at index 1, so entry 0 of each is not compared.
            ' Each equal pair lowers the later layer by 0.1: EL(2)=EL(3)=10 makes EL(3)=9.9, and
            ' the next comparison uses the lowered value. Borings with a layer bound of 1 or less
            ' are skipped.
            For i = 1 To Borings.GetUpperBound(0)
                a = Borings(i).EL.GetUpperBound(0)
                If a > 1 Then
                    For j = 1 To a - 1
                        If Borings(i).EL(j) = Borings(i).EL(j + 1) Then
                            Borings(i).EL(j + 1) += -0.1
                            tempECHO = tempECHO & "Layer with identical elevations found in boring " & Borings(i).Name & ", moved layer " & CStr(j + 1) & " to EL. " & CStr(Borings(i).EL(j + 1)) & vbNewLine
                        End If
                    Next
                End If
            Next

            ' Concrete wall types 0, 2 and 3 with reinforcement on and plain concrete off have
            ' every diaphragm entry checked for zero shear steel area and for non-positive
            ' vertical spacing. Each failing entry adds a message; nothing is changed.
            For k = 0 To WallSections.GetUpperBound(0)
                Select Case WallSections(k).WallType
                    Case 0, 2, 3 ' reinforced concrete wall types
                        If WallSections(k).UseReinforcement = True And WallSections(k).UsePlainConcrete = False Then
                            IsActiveBnds = WallSections(k).Diaphragm.GetUpperBound(0)
                            For j = 0 To IsActiveBnds
                                If WallSections(k).Diaphragm(j).Rv.Ast = 0 Then
                                    ' if the section use reinforcement but diameter =0 
                                    tempECHO = tempECHO & "Wall section " & WallSections(k).Name & ", is reinforced concrete pile but has zero shear reinforcement. Issue not fixed please change." & vbNewLine
                                End If
                                If WallSections(k).Diaphragm(j).Sv <= 0 Then
                                    ' if the section use reinforcement but spacing = 0 
                                    tempECHO = tempECHO & "Wall section " & WallSections(k).Name & ", is reinforced concrete pile but vertical spacing Sv of reinforcement is zero. Issue not fixed." & vbNewLine
                                End If
                            Next
                        End If

                End Select
            Next k
        End If

        ' check if bond resistance = 0 for soils with tieback supports or soil nails
        If DS.Supports IsNot Nothing Then
            ' x is set by the first tieback support whose WallIndexEnd is -1, and only then are
            ' soil bond values checked.
            s = DS.Supports.GetUpperBound(0)
            For k = 0 To s
                If DS.Supports(k).Type = DataManager.enumSupport.Tieback Then
                    If DS.Supports(k).WallIndexEnd = -1 Then
                        x = True
                        Exit For
                    End If
                End If
            Next
        End If
        ' x starts False from its declaration, so without such a tieback no bond messages appear.
        If x = True Then
            s = Soils.GetUpperBound(0)
            For k = 1 To s
                If Soils(k).Bond = 0 Then
                    tempECHO = tempECHO & "Soil " & Soils(k).Name & ", has zero Ultimate bond resistance for tiebacks. please change." & vbNewLine
                End If
            Next
        End If
        x = False
        ' The presence of any soil nail list is enough for every soil from index 1 to be checked
        ' for zero nail bond.
        If DS.SoilNails IsNot Nothing Then
            s = Soils.GetUpperBound(0)
            For k = 1 To s
                If Soils(k).BondNails = 0 Then
                    tempECHO = tempECHO & "Soil " & Soils(k).Name & ", has zero Ultimate bond resistance for soil nails. Please change." & vbNewLine
                End If
            Next
        End If


        ' The remaining checks are helper functions whose returned text is appended to the log.
        ' sTitle is cleared before each call: if a call fails under Resume Next, the assignment is
        ' skipped and the previous helper's text is not appended a second time.
        sTitle = ""
        sTitle = ExamineWalerBeams(DS)

        If sTitle <> "" Then
            tempECHO = tempECHO & sTitle
        End If

        ' The water helpers receive tempECHO itself rather than returning text.
        ExamineCustomWaterIntegrity(DS, tempECHO)
        ExamineCustomSurfaceWaterSettings(DS, tempECHO)

        sTitle = ""
        sTitle = ExamineSameXpointsStage(DS)
        tempECHO = tempECHO & sTitle

        sTitle = ""
        sTitle = ExamineSlaveElementSettings(DS)
        tempECHO = tempECHO & sTitle

        sTitle = ""
        sTitle = Examine2ndStageNumberOfStages(DS)
        tempECHO = tempECHO & sTitle

        sTitle = ""
        sTitle = ExamineSurcharges(DS)
        tempECHO = tempECHO & sTitle

        sTitle = ""
        sTitle = ExamineDSnlSameSurfaceZeroStage(DS)
        tempECHO = tempECHO & sTitle

        sTitle = ""
        sTitle = ExamineWallBottomAndModelDimensions(DS)
        tempECHO = tempECHO & sTitle

    End Sub

End Module
