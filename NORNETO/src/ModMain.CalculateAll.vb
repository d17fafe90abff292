Partial Module ModMain

    ''' <summary>
    ''' Analyses one design section, all of its stages, as ThreadPanel.CalculateAllT asks for it.
    ''' The order is: reset of the old results and the pre-analysis warnings, set-up of the wall
    ''' nodes, water levels and soil springs, then per stage the soil and water stresses, the
    ''' surcharge and footing stresses, the driving and resisting pressures, the wall and support
    ''' solution and the toe and basal safety factors (CalculateStage), the interaction of two
    ''' walls, the non-linear spring engine where the section asks for it, the structural checks of
    ''' wall and supports, Clough displacements and settlements, slope stability, the envelopes,
    ''' trench stability, cost, statistics and the post-analysis warnings.
    ''' tbStatus collects the log (newest text first, as the routines below write it) and tbStatus0
    ''' receives the start/end line of every stage. STR_ConnectionID is not used by the analysis.
    ''' </summary>
    Public Sub CalculateALL(ByRef DS As MOD_DesignSections.DesignSection, ByRef tbStatus As TextBox, ByRef tbStatus0 As TextBox,
                            ByRef nSec As Integer, ByRef ProgressBar1 As ProgressBar, ByRef STR_ConnectionID As Integer)
        Dim i As Integer, k As Integer, w As Integer
        Dim nST As Integer
        Dim nLast As Integer
        Dim PBARbase As Integer
        Dim BarIncrement As Double
        Dim BarMax As Integer
        Dim UseCustomLineMode As Boolean = DS.UseCustomLineMode
        Dim tempUserCode As MOD_SoilCodes.General_SoilCode
        Dim tempInfo As MODprojectInfo.ProjectInformation
        Dim tempSoils() As MODsoils.Soil
        Dim MySpaceS As String = vbTab & vbTab
        Dim UseSprings As Boolean
        Dim UseConventional As Boolean
        Dim nWalls As Integer = 0
        Dim CodeList As New List(Of Integer)
        Dim SoilCodeIndex1 As Integer = 0

        ReDim tempUserCode.S(0)
        nST = DS.Stages.GetUpperBound(0)
        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then nWalls = 1
        UseConventional = DS.Stages(0).UseConventional
        UseSprings = DS.Stages(0).UseSprings
        ' "Solve until stage": the stages after the chosen one are left not calculated.
        nLast = nST
        If DS.OptionSolveUntilStage Then nLast = Math.Max(0, Math.Min(DS.OptionSolveUntilStageNumber, nST))

        Try
            MOD_ScratchWriter.MyScratch.StartFile(nSec)
        Catch ex As Exception
        End Try
        CALCALL_Message(tbStatus, "Design section " & nSec & ": " & DS.Name & ", start of analysis" & vbCrLf)

        ' The progress bar runs over the stages of both walls and the 8 passes of the spring
        ' engine (DetermineProgressBarValue), plus one step for the work after the stages.
        Try
            DetermineProgressBarValue(DesignSections, nSec, BarIncrement, BarMax, False)
        Catch ex As Exception
        End Try
        If BarMax < nST + 1 Then BarMax = (nST + 1) * (nWalls + 1)
        Try
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = BarMax + 1
            ProgressBar1.Value = 0
        Catch ex As Exception
        End Try

        '1. Reset the previous results and flags (the program-wide IsCalculated keeps what the
        '   sections analysed before this one gave)
        Dim OtherSectionsCalculated As Boolean = IsCalculated
        ResetCalculated(DS.Stages, 0, True)
        If nWalls = 1 Then ResetCalculated(DS.StagesR, 0, True)
        IsCalculated = OtherSectionsCalculated
        DS.IsCalculated = False
        DS.STRmax = 0.0#
        For i = 0 To nST
            DS.Stages(i).CostIsCalculated = False
            DS.Stages(i).FS_BasalIsCalculated = False
            If nWalls = 1 Then
                DS.StagesR(i).CostIsCalculated = False
                DS.StagesR(i).FS_BasalIsCalculated = False
            End If
        Next
        ResetCalculatedDesignSectionSlope(DS)
        Try
            PerformPreWarningTests(DS, MOD_Warnings.StandardWarnings, nSec, True)
        Catch ex As Exception
        End Try

        '2. Active wall top and bottom of every stage
        Try
            SetStageWallActivations(DS)
        Catch ex As Exception
        End Try

        tempInfo = DS.ProjectInfo
        tempSoils = MODsoils.Soils

        '3. Soil codes: with multiple codes every included user code is analysed in turn and
        '   the wall and support results become the envelope of all of them.
        If DS.Stages(0).UseMultipleCodes Then
            Try
                PassZeroStageMultipleCodeSettingsToAllStages(DS)
            Catch ex As Exception
            End Try
            Try
                For k = 0 To Math.Min(DS.Stages(0).Mult_Codes.GetUpperBound(0), MOD_SoilCodes.UserSoilCodes.GetUpperBound(0))
                    If DS.Stages(0).Mult_Codes(k) Then CodeList.Add(k)
                Next
            Catch ex As Exception
            End Try
        End If
        If CodeList.Count = 0 Then CodeList.Add(-1)

        '4. Statistical analysis: the stages are run with soils varied about their mean values and
        '   the extremes of every run are kept in Stage.STAT
        Try
            SetUP_AllStageStatistics(DS.Stages, DS.STAT_nITER, DS.Supports, DS.STAT_Use)
        Catch ex As Exception
        End Try
        If DS.STAT_Use And UseConventional Then
            Dim nI As Integer
            For nI = 0 To DS.STAT_nITER
                Try
                    CALCALL_Message(tbStatus, "Statistical analysis: run " & nI + 1 & " of " & DS.STAT_nITER + 1 & vbCrLf)
                    ReDim tempSoils(MODsoils.Soils.GetUpperBound(0))
                    For i = 0 To MODsoils.Soils.GetUpperBound(0)
                        tempSoils(i) = MODsoils.Soils(i)
                    Next
                    MODsoils.SOIL_AllSoilsStatistical(MODsoils.Soils, tempSoils, 0)
                    CALCALL_SetUpWalls(DS, tempSoils, nWalls, UseCustomLineMode)
                    PBARbase = 0
                    CALCALL_RunStages(DS, CodeList(0), nLast, nWalls, tempSoils, tempInfo, tbStatus, tbStatus0, nSec, ProgressBar1, PBARbase, UseCustomLineMode, MySpaceS)
                    CALC_StageStatistics(DS.Stages, DS.MyWall(0), DS.Supports, nI)
                Catch ex As Exception
                    MOD_ScratchWriter.MyScratch.WriteMSG("Statistical run " & nI & " failed: " & ex.Message)
                End Try
            Next
            tempSoils = MODsoils.Soils
        End If

        '5. The stages, once per soil code
        Dim Menv(,) As Double = Nothing, VIenv(,) As Double = Nothing, VJenv(,) As Double = Nothing, ELenv() As Double = Nothing, DXenv(,) As Double = Nothing
        Dim FSrot() As Double = Nothing, FSpas() As Double = Nothing, FSemb() As Double = Nothing, FSbas() As Double = Nothing
        Dim MenvR(,) As Double = Nothing, VIenvR(,) As Double = Nothing, VJenvR(,) As Double = Nothing, ELenvR() As Double = Nothing, DXenvR(,) As Double = Nothing
        Dim FSrotR() As Double = Nothing, FSpasR() As Double = Nothing, FSembR() As Double = Nothing, FSbasR() As Double = Nothing
        Dim Rmax(,) As Double = Nothing, Rmin(,) As Double = Nothing, RmaxST(,) As Double = Nothing, RminST(,) As Double = Nothing, RmaxEND(,) As Double = Nothing, RminEND(,) As Double = Nothing
        Dim nSP As Integer = -1
        Try
            nSP = DS.Supports.GetUpperBound(0)
        Catch ex As Exception
            nSP = -1
        End Try
        If nSP >= 0 Then
            ReDim Rmax(nSP, nST), Rmin(nSP, nST), RmaxST(nSP, nST), RminST(nSP, nST), RmaxEND(nSP, nST), RminEND(nSP, nST)
        End If

        Dim iCode As Integer
        For iCode = 0 To CodeList.Count - 1
            SoilCodeIndex1 = Math.Max(CodeList(iCode), 0)
            If CodeList(iCode) >= 0 Then
                CALCALL_Message(tbStatus, "Analysis with soil code: " & MOD_SoilCodes.UserSoilCodes(CodeList(iCode)).Name & vbCrLf)
            End If
            CALCALL_SetUpWalls(DS, tempSoils, nWalls, UseCustomLineMode)
            PBARbase = 0
            If UseConventional Or UseSprings Then
                CALCALL_RunStages(DS, CodeList(iCode), nLast, nWalls, tempSoils, tempInfo, tbStatus, tbStatus0, nSec, ProgressBar1, PBARbase, UseCustomLineMode, MySpaceS)
                '   automatic design of the toe (redesign options): the stages without an active
                '   support deepen the wall until the toe safety factor is reached, and all stages
                '   are analysed again with the new length
                If DS.DEEP_RED(0).Use_Toe_FS AndAlso CALCALL_OptimizeToe(DS, CodeList(iCode), nLast, tempSoils, tempInfo, tbStatus, tbStatus0, nSec, ProgressBar1, UseCustomLineMode) Then
                    '   the trials left their toe as the active wall bottom of the stages
                    SetStageWallActivations(DS)
                    CALCALL_SetUpWalls(DS, tempSoils, nWalls, UseCustomLineMode)
                    PBARbase = 0
                    CALCALL_RunStages(DS, CodeList(iCode), nLast, nWalls, tempSoils, tempInfo, tbStatus, tbStatus0, nSec, ProgressBar1, PBARbase, UseCustomLineMode, MySpaceS)
                End If
                '   with several codes, Clough displacements and settlements before the envelope
                '   replaces the stage solution of the wall
                If CodeList.Count > 1 Then
                    Return_TempUserCode(0, DS, SoilCodeIndex1, tempUserCode)
                    CALCALL_CloughAndSettlements(DS, nWalls, tempSoils, tempUserCode, UseCustomLineMode, MySpaceS)
                End If
            End If

            If CodeList.Count > 1 Then
                ' Envelope of the codes analysed so far; the last code writes it back to the wall
                ' and to the stage safety factors.
                Dim LastCode As Boolean = (iCode = CodeList.Count - 1)
                Try
                    Calculate_CompositeWallEnvelopes(DS.MyWall(0), Menv, VIenv, VJenv, ELenv, DXenv, LastCode, FSrot, FSpas, FSemb, FSbas, DS.Stages, DS, 0)
                    If nWalls = 1 Then
                        Calculate_CompositeWallEnvelopes(DS.MyWall(1), MenvR, VIenvR, VJenvR, ELenvR, DXenvR, LastCode, FSrotR, FSpasR, FSembR, FSbasR, DS.StagesR, DS, 1)
                    End If
                Catch ex As Exception
                    MOD_ScratchWriter.MyScratch.WriteMSG("Envelope of soil codes failed: " & ex.Message)
                End Try
                If nSP >= 0 Then
                    Calculate_RsupportMaxMin(DS.Supports, DS.Stages, Rmax, Rmin, RmaxST, RminST, RmaxEND, RminEND)
                    If LastCode Then Copy_EnvelopesToSupportReactions(DS.Supports, DS.Stages, Rmax, Rmin, RmaxST, RminST, RmaxEND, RminEND)
                End If
            End If
        Next
        PBARbase = (nST + 1) * (nWalls + 1)
        If Not UseConventional Then PBARbase = 0

        '6. Non-linear (elasto-plastic) spring model in the outside engine
        If UseSprings Then
            Dim JobName As String = "DS" & nSec
            Dim EngineFound As Boolean = True
            Try
                EngineFound = My.Computer.FileSystem.FileExists(MOD_PARATIE.PARATIE_FOLDER & "wgen.exe") And
                              My.Computer.FileSystem.FileExists(MOD_PARATIE.PARATIE_FOLDER & "PMain.exe") And
                              My.Computer.FileSystem.FileExists(MOD_PARATIE.PARATIE_FOLDER & "ppara.exe")
            Catch ex As Exception
                EngineFound = False
            End Try
            CALCALL_Message(tbStatus, "Non-linear spring model analysis, job " & JobName & vbCrLf)
            Try
                MOD_PARATIE.PARATIE_RunFile(MOD_PARATIE.PARATIE_TemporaryDirectory & JobName, JobName, tempSoils, SoilCodeIndex1, DS, tbStatus, nSec, ProgressBar1, PBARbase, UseCustomLineMode)
            Catch ex As Exception
                CALCALL_Message(tbStatus, "Spring model analysis error: " & ex.Message & vbCrLf)
            End Try
            If Not EngineFound Then
                Dim InputWritten As String = ""
                If My.Computer.FileSystem.FileExists(MOD_PARATIE.PARATIE_TemporaryDirectory & JobName & ".d") Then
                    InputWritten = " The input file " & MOD_PARATIE.PARATIE_TemporaryDirectory & JobName & ".d was written."
                End If
                CALCALL_Message(tbStatus, "The non-linear spring engine (wgen.exe, PMain.exe, ppara.exe) was not found in " &
                                MOD_PARATIE.PARATIE_FOLDER & "." & InputWritten & " Spring model results are not available." & vbCrLf)
            End If
            ' Stages analysed only by the spring model have no results when the engine gave none.
            For i = 0 To nST
                If DS.Stages(i).UseSprings And Not DS.Stages(i).SpringIsCalculated And Not DS.Stages(i).UseConventional Then DS.Stages(i).IsCalculated = False
                If nWalls = 1 Then
                    If DS.StagesR(i).UseSprings And Not DS.StagesR(i).SpringIsCalculated And Not DS.StagesR(i).UseConventional Then DS.StagesR(i).IsCalculated = False
                End If
            Next
            PBARbase += 8
        End If
        For i = nLast + 1 To nST
            DS.Stages(i).IsCalculated = False
            If nWalls = 1 Then DS.StagesR(i).IsCalculated = False
        Next

        If Not DS.Stages(0).IsCalculated Then
            CALCALL_Message(tbStatus, "Design section " & nSec & ": no results." & vbCrLf)
            Examine_CalculationStateDesignSection(DS)
            Try
                MOD_ScratchWriter.MyScratch.CloseFile()
            Catch ex As Exception
            End Try
            Exit Sub
        End If

        '7. Structural checks of the wall and of the supports; with automatic design of the
        '   supports they are first redesigned for the forces of the stages
        Return_TempUserCode(0, DS, SoilCodeIndex1, tempUserCode)
        If DS.Auto_Redesign_Supports And nSP >= 0 Then
            Try
                Dim OldSections As String = CALCALL_SupportSections(DS)
                Support_Redesign(DS.DEEP_RED(0), DS.Stages, DS.Supports, DS.MyWall(0), ModBorings.Borings(DS.BoringIndex), DS.Water(0), DS.ProjectInfo, tempSoils, tempUserCode, DesignSections, nSec, UseCustomLineMode)
                CALCALL_Message(tbStatus, "Automatic design of the supports: " & OldSections & " redesigned to " & CALCALL_SupportSections(DS) & vbCrLf)
                '   capacities and checks of the redesigned supports, as the stages give them
                For i = 0 To nLast
                    Return_TempUserCode(i, DS, SoilCodeIndex1, tempUserCode)
                    Update_SupportDesign(i, DS.Supports, DS.MyWall(0), ModBorings.Borings(DS.BoringIndex), tempInfo.UnitSystem, tempSoils, tempUserCode, DS, nSec, UseCustomLineMode, False, "", MySpaceS)
                Next
                Return_TempUserCode(0, DS, SoilCodeIndex1, tempUserCode)
            Catch ex As Exception
                CALCALL_Message(tbStatus, "Automatic design of the supports failed: " & ex.Message & vbCrLf)
            End Try
        End If
        If Not DS.DoNotPerformStructuralDesign Then
            For w = 0 To nWalls
                Try
                    CALCALL_Message(tbStatus, "Structural checks, wall " & w & vbCrLf)
                    Calculate_DesignSectionWallCapacities(DS, tempUserCode, nST, w, tbStatus, nSec, SoilCodeIndex1, UseCustomLineMode)
                Catch ex As Exception
                    MOD_ScratchWriter.MyScratch.WriteMSG("Structural checks of wall " & w & " failed: " & ex.Message)
                End Try
            Next
        End If

        '   with automatic design of the wall, the required wall section of every wall
        If DS.Auto_Redesign_Wall Then
            If DS.ReqWall Is Nothing OrElse DS.ReqWall.GetUpperBound(0) < nWalls Then ReDim Preserve DS.ReqWall(nWalls), DS.ReqWall_IsDetermined(nWalls)
            For w = 0 To nWalls
                Try
                    DS.ReqWall_IsDetermined(w) = DET_ReqWall(DS.MyWall(w), If(w = 0, DS.Stages, DS.StagesR), DS.ReqWall(w), DS.Supports, DS.DEEP_RED(0), DS.ProjectInfo, DS.STAT_Use, DS, SoilCodeIndex1, w)
                    If DS.ReqWall_IsDetermined(w) Then CALCALL_Message(tbStatus, "Automatic design, required section of wall " & w & ": " & RETURN_WallStringSTR(DS.ReqWall(w), ", ", DS.ProjectInfo.UnitSystem, DS.ProjectInfo, DS, w, True) & vbCrLf)
                Catch ex As Exception
                    DS.ReqWall_IsDetermined(w) = False
                End Try
            Next
        End If

        '8. Clough displacements and settlements (one soil code: after the spring solution)
        If CodeList.Count = 1 Then CALCALL_CloughAndSettlements(DS, nWalls, tempSoils, tempUserCode, UseCustomLineMode, MySpaceS)

        '9. Global (slope) stability and the envelopes of the support reactions and of the wall
        DS.IsCalculated = True
        IsCalculated = True
        '   with automatic design of the wall, the required sections replace the walls
        '   (Redesign_AllWallSections reads the calculated sections) and are checked again
        If DS.Auto_Redesign_Wall AndAlso Redesign_AllWallSections(DesignSections, WallSections, False, nSec) Then
            For w = 0 To nWalls
                Try
                    CALCALL_Message(tbStatus, "Automatic design, wall " & w & " redesigned to: " & RETURN_WallStringSTR(DS.MyWall(w), ", ", DS.ProjectInfo.UnitSystem, DS.ProjectInfo, DS, w, True) & vbCrLf)
                    If Not DS.DoNotPerformStructuralDesign Then Calculate_DesignSectionWallCapacities(DS, tempUserCode, nST, w, tbStatus, nSec, SoilCodeIndex1, UseCustomLineMode)
                Catch ex As Exception
                    MOD_ScratchWriter.MyScratch.WriteMSG("Structural checks of redesigned wall " & w & " failed: " & ex.Message)
                End Try
            Next
        End If
        '   global (slope) stability of the stages that ask for it, before the envelopes: they
        '   take the section's FS slope, the lowest of the stages, from the critical surfaces
        Dim Slope As New MOD_SlopeStabl.SlidingSurface
        For i = 0 To nLast
            If DS.Stages(i).AnalyzeSlopeStability And EnableSlopeItems Then
                Try
                    CALCALL_Message(tbStatus, "Slope stability, stage " & i & vbCrLf)
                    Slope.CalculateForOneStage(i, DS, tbStatus)
                Catch ex As Exception
                    DS.Stages(i).SlopeStabIsCalculated = False
                    MOD_ScratchWriter.MyScratch.WriteMSG("Slope stability of stage " & i & " failed: " & ex.Message)
                End Try
            End If
        Next
        Try
            ResetSupportInactiveReactions(DS)
            If nSP >= 0 Then Calculate_RsupportEnvelopes(DS.Supports, DS)
        Catch ex As Exception
        End Try
        For w = 0 To nWalls
            Try
                Calculate_Menvelope(DS.MyWall(w), DS)
            Catch ex As Exception
            End Try
            Try
                Calculate_MenvelopeGlobal(nSec, DesignSections, w)
            Catch ex As Exception
            End Try
        Next
        Try
            If DS.WallElements IsNot Nothing Then DS.WallElements(0).SetEnvelopes(DS.WallElements, DS)
        Catch ex As Exception
        End Try

        '10. Trench (slurry panel) stability of the combinations set on this section
        If MOD_SlurryTrench.EnableTrench Then
            Try
                Dim AnyComb As Boolean = False
                For i = 0 To SLcomb.GetUpperBound(0)
                    If SLcomb(i) IsNot Nothing AndAlso SLcomb(i).DSindex = nSec Then AnyComb = True
                Next
                If AnyComb Then
                    CALCALL_Message(tbStatus, "Trench stability" & vbCrLf)
                    SLcomb(0).AnalyzeTrenchStabilityT(SLcomb, DesignSections)
                End If
            Catch ex As Exception
            End Try
        End If

        '11. Cost estimate and construction schedule
        For i = 0 To nLast
            If DS.Stages(i).UseCost Then
                Try
                    MOD_COST.Calculate_StageCost(i, DS.Stages, DS.MyWall, DS.Supports, DS.Water(0), ModBorings.Borings(DS.BoringIndex), DEEP_COST(0), DS.ProjectInfo, DS)
                    DS.Stages(i).CostIsCalculated = True
                    If nWalls = 1 Then
                        DS.StagesR(i).Cost_S = DS.Stages(i).Cost_S
                        DS.StagesR(i).CostIsCalculated = True
                    End If
                Catch ex As Exception
                    DS.Stages(i).CostIsCalculated = False
                    MOD_ScratchWriter.MyScratch.WriteMSG("Cost of stage " & i & " failed: " & ex.Message)
                End Try
            End If
        Next
        If DS.Stages(0).UseAutoSchedule Then
            Try
                MOD_ProjectManagement.AUTO_SCHEDULE(DS.Stages, DS.MyWall(0), DS.ProjectInfo, DEEP_COST(0), MOD_ProjectManagement.TEAM, DS.Water(0), ModBorings.Borings(DS.BoringIndex), tempSoils, tempUserCode, DS)
            Catch ex As Exception
            End Try
        End If

        '12. Statistics: confidence levels of the statistical runs
        If DS.STAT_Use And UseConventional Then
            Try
                CALC_ConfidenceLevels(DS.Stages, DS.MyWall(0), DS.Supports, DS.STAT_Confidence, DS)
            Catch ex As Exception
            End Try
        End If

        '13. Summary of all sections and the warnings of this one
        Try
            GlobalResultSummary.Reset(GlobalResultSummary, GeneralInfo)
            GlobalResultSummary.ExamineDesignSections(GlobalResultSummary, DesignSections, GeneralInfo)
        Catch ex As Exception
        End Try
        Try
            PerformPostAnalysisWarningChecks(DS, DS.MyWarnings, MOD_Warnings.StandardWarnings, nSec)
        Catch ex As Exception
        End Try
        Examine_CalculationStateDesignSection(DS)

        UpdateProgressBar(ProgressBar1, ProgressBar1.Maximum)
        CALCALL_Message(tbStatus, "Design section " & nSec & ": " & DS.Name & ", analysis completed" & vbCrLf)
        Try
            MOD_ScratchWriter.MyScratch.CloseFile()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clough system-stiffness displacements and the settlements behind each wall. They read the
    ''' soil springs of the stage solution, so they run before the wall results are replaced by an
    ''' envelope of several soil codes.
    ''' </summary>
    Private Sub CALCALL_CloughAndSettlements(ByRef DS As MOD_DesignSections.DesignSection, ByVal nWalls As Integer, ByRef tempSoils() As MODsoils.Soil,
                                            ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String)
        Dim w As Integer
        Dim tempECHO As String
        For w = 0 To nWalls
            Try
                tempECHO = ""
                If w = 0 Then
                    CLOUGH_MOD_ALLstages(DS.MyWall(0), DS.Stages, DS.Supports, ModBorings.Borings(DS.BoringIndex), 0, DS.ProjectInfo.UnitSystem, tempSoils, tempUserCode, DS, UseCustomLineMode, tempECHO, MySpaceS)
                    CALC_SETTLEMENTS_ALLstages(DS.Stages, DS.Supports, DS.MyWall(0), ModBorings.Borings(DS.BoringIndex), 0, DS.ProjectInfo.UnitSystem, tempSoils, tempUserCode, DS, UseCustomLineMode, tempECHO, MySpaceS)
                Else
                    CLOUGH_MOD_ALLstages(DS.MyWall(1), DS.StagesR, DS.Supports, ModBorings.Borings(DS.BoringIndex), 1, DS.ProjectInfo.UnitSystem, tempSoils, tempUserCode, DS, UseCustomLineMode, tempECHO, MySpaceS)
                    CALC_SETTLEMENTS_ALLstages(DS.StagesR, DS.Supports, DS.MyWall(1), ModBorings.Borings(DS.BoringIndex), 1, DS.ProjectInfo.UnitSystem, tempSoils, tempUserCode, DS, UseCustomLineMode, tempECHO, MySpaceS)
                End If
                If tempECHO <> "" Then MOD_ScratchWriter.MyScratch.WriteMSG(tempECHO)
            Catch ex As Exception
            End Try
        Next
        If nWalls = 1 Then
            Try
                Combine_SETTLEMENTS_AllStages(DS.Stages, DS.StagesR)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Builds the wall nodes, the per-stage result arrays, the water levels and the soil springs
    ''' of the left wall (RedimALLParameters) and, with two walls, the same for the right wall.
    ''' </summary>
    Private Sub CALCALL_SetUpWalls(ByRef DS As MOD_DesignSections.DesignSection, ByRef MySoils() As MODsoils.Soil, ByVal nWalls As Integer, ByRef UseCustomLineMode As Boolean)
        Dim tempUserCode As MOD_SoilCodes.General_SoilCode
        ReDim tempUserCode.S(0)
        Return_TempUserCode(0, DS, 0, tempUserCode)
        RedimALLParameters(tempUserCode, DS, UseCustomLineMode)
        If nWalls = 1 Then
            Try
                Dim nSupports As Integer = DS.Supports.GetUpperBound(0)
                SetUpWallElevations(DS.MyWall(1), DS.Supports, DS.StagesR, ModBorings.Borings(DS.BoringIndex), 1, DS, True)
            Catch ex As Exception
                SetUpWallElevationsNoSupports(DS.MyWall(1), DS.StagesR, ModBorings.Borings(DS.BoringIndex), DS, 1, True)
            End Try
            Try
                RedimensionWallParameters(DS.MyWall(1), DS.StagesR.GetUpperBound(0), DS, True, 1, 1)
            Catch ex As Exception
            End Try
            Try
                MODwater.Set_GroundWaterEL(DS.Water(1), 1, DS.Nstages, DS)
            Catch ex As Exception
            End Try
            Try
                SetUp_SoilSpringStrengths(ModBorings.Borings(DS.BoringIndex), DS.MyWall(1), DS.StagesR, DS.Water(1), MySoils, tempUserCode, DS, True, 1, UseCustomLineMode)
            Catch ex As Exception
            End Try
            Try
                SetUp_SoilSprings_AtRest(0, DS.MyWall(1))
                Reset_SoilSprings(0, DS.MyWall(1))
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs CalculateStage for every stage up to nLast, left wall first (two-wall flow nets are
    ''' computed during the left-wall pass), then the right wall, then the impact of each wall on
    ''' the other. CodeIndex is the user soil code analysed (-1 = the stage's own code).
    ''' </summary>
    Private Sub CALCALL_RunStages(ByRef DS As MOD_DesignSections.DesignSection, ByVal CodeIndex As Integer, ByVal nLast As Integer, ByVal nWalls As Integer,
                                  ByRef MySoils() As MODsoils.Soil, ByRef MyI As MODprojectInfo.ProjectInformation,
                                  ByRef tbStatus As TextBox, ByRef tbStatus0 As TextBox, ByRef nSec As Integer, ByRef PBAR As ProgressBar, ByRef PBARbase As Integer,
                                  ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String)
        Dim i As Integer
        Dim nST As Integer = DS.Stages.GetUpperBound(0)
        Dim tempUserCode As MOD_SoilCodes.General_SoilCode
        Dim CodeForStage As Integer = Math.Max(CodeIndex, 0)
        Dim BaseR As Integer = nST + 1
        ReDim tempUserCode.S(0)

        For i = 0 To nLast
            Return_TempUserCode(i, DS, CodeForStage, tempUserCode)
            CalculateStage(i, DS.MyWall(0), DS.Stages(i), DS.Supports, DS.Water(0), ModBorings.Borings(DS.BoringIndex), MyI, 0, MySoils, tempUserCode, DS, tbStatus, -1, nSec, tbStatus0, PBAR, PBARbase, UseCustomLineMode)
            If CodeIndex >= 0 Then CALCALL_MarkCode(DS.Stages(i), CodeIndex)
            If nWalls = 1 Then
                Return_TempUserCode(i, DS, CodeForStage, tempUserCode)
                CalculateStage(i, DS.MyWall(1), DS.StagesR(i), DS.Supports, DS.Water(1), ModBorings.Borings(DS.BoringIndex), MyI, 1, MySoils, tempUserCode, DS, tbStatus, -1, nSec, tbStatus0, PBAR, BaseR, UseCustomLineMode)
                If CodeIndex >= 0 Then CALCALL_MarkCode(DS.StagesR(i), CodeIndex)
            End If
        Next
        If nWalls = 1 Then
            Dim ImpactWindex1() As Integer = Nothing
            Try
                Return_TempUserCode(0, DS, CodeForStage, tempUserCode)
                CalculateImpactStresses(CodeForStage, DS.Supports, MySoils, MyI, tempUserCode, DS, tbStatus, ImpactWindex1, nSec, tbStatus0, PBAR, PBARbase, UseCustomLineMode, MySpaceS)
            Catch ex As Exception
                MOD_ScratchWriter.MyScratch.WriteMSG("Impact of the walls on each other: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toe embedment of the left wall for the stages with no active support
    ''' (Optimize_ToeEmbedment_NoSupports, step and safety factor of DEEP_RED(0)); the deepest
    ''' toe found is kept, not above the wall's toe when a stage has a support. True when a stage was optimised
    ''' (its trials changed the wall arrays).
    ''' </summary>
    Private Function CALCALL_OptimizeToe(ByRef DS As MOD_DesignSections.DesignSection, ByVal CodeIndex As Integer, ByVal nLast As Integer, ByRef MySoils() As MODsoils.Soil,
                                         ByRef MyI As MODprojectInfo.ProjectInformation, ByRef tbStatus As TextBox, ByRef tbStatus0 As TextBox, ByRef nSec As Integer,
                                         ByRef PBAR As ProgressBar, ByRef UseCustomLineMode As Boolean) As Boolean
        Dim i, j As Integer
        Dim L0 As Double = DS.MyWall(0).L
        Dim Lmax As Double = 0
        Dim AnySupported As Boolean = False
        Dim Tried As Boolean = False
        Dim PBARbase As Integer = 0
        Dim tempUserCode As MOD_SoilCodes.General_SoilCode
        ReDim tempUserCode.S(0)
        For i = 0 To nLast
            Dim HasSupport As Boolean = False
            Try
                For j = 0 To DS.Supports.GetUpperBound(0)
                    If DS.Supports(j).IsActive(i) Then HasSupport = True
                Next
            Catch ex As Exception
            End Try
            If HasSupport Then AnySupported = True
            If Not HasSupport Then
                Tried = True
                Return_TempUserCode(i, DS, Math.Max(CodeIndex, 0), tempUserCode)
                Try
                    If Optimize_ToeEmbedment_NoSupports(i, DS.MyWall(0), DS.Stages, DS.Water(0), ModBorings.Borings(DS.BoringIndex), DS.DEEP_RED(0), MyI, 0, MySoils, tempUserCode, DS, tbStatus, -1, nSec, UseCustomLineMode, tbStatus0, PBAR, PBARbase) Then
                        Lmax = Math.Max(Lmax, DS.MyWall(0).L)
                        CALCALL_Message(tbStatus, "Automatic design, toe of stage " & i & ": wall length " & DS.MyWall(0).L & " " & MyI.UnitL & ", toe FS= " & Math.Round(DS.Stages(i).ToeFS, 3) & vbCrLf)
                    End If
                Catch ex As Exception
                End Try
            End If
        Next
        '   a stage with a support is not analysed here, so its wall is not shortened
        If Lmax = 0 Or AnySupported Then Lmax = Math.Max(Lmax, L0)
        DS.MyWall(0).L = Lmax
        Return Tried
    End Function

    ''' <summary>Names of the sections of the supports, as the automatic design reports them.</summary>
    Private Function CALCALL_SupportSections(ByRef DS As MOD_DesignSections.DesignSection) As String
        Dim S As String = ""
        For Each SP As Support In DS.Supports
            Try
                Select Case SP.Type
                    Case 0 : S &= Tiebacks(SP.Index).Name & " (" & Tiebacks(SP.Index).Nstrands & " strands); "
                    Case 1, 2 : S &= Struts(SP.Index).Section & "; "
                    Case 3 : S &= "RE " & Slabs(SP.Index).D & " x " & Slabs(SP.Index).Bw & "; "
                End Select
            Catch ex As Exception
            End Try
        Next
        Return S
    End Function

    ''' <summary>
    ''' Records that the results of user soil code CodeIndex are part of a conventional stage.
    ''' </summary>
    Private Sub CALCALL_MarkCode(ByRef ST As Stage, ByVal CodeIndex As Integer)
        Try
            If ST.Mult_CodesIsIncluded Is Nothing OrElse ST.Mult_CodesIsIncluded.GetUpperBound(0) < CodeIndex Then ReDim Preserve ST.Mult_CodesIsIncluded(CodeIndex)
            ST.Mult_CodesIsIncluded(CodeIndex) = ST.UseConventional And Not ST.UseSprings
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Puts a message at the top of the log box, as the stage routines do, and in the scratch log.
    ''' </summary>
    Private Sub CALCALL_Message(ByRef TXT As TextBox, ByVal Msg As String)
        Calc_Message = Msg
        Try
            MOD_ScratchWriter.MyScratch.WriteMSG(Msg)
            TXT.Text = Msg & TXT.Text
            TXT.Refresh()
        Catch ex As Exception
        End Try
    End Sub

End Module
