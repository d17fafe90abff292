' Computes structural capacities for one wall of a design section across every stage, and rebuilds
' wall 0's elevation, water and soil-spring state. Calculate_DesignSectionWallCapacities resizes
' the per-node, per-stage result arrays and fills axial loads. It then sends the wall to one
' capacity engine: SteelWorld files for steel walls, RT wall or Caver files for reinforced
' concrete, or per-stage moment and shear updates otherwise. Timber lagging design, secant-pile
' shear, spring-solution support checks and wall-element capacities follow in that order, and
' labelled jumps let the RT wall path skip straight past lagging. Option Strict Off allows the
' late-bound calls on TXT_UP, which is typed Object.
Option Strict Off
Option Explicit On

Imports NORNETO.MOD_BraceForces
Imports NORNETO.MOD_BracedCutSupportWall
Imports NORNETO.MOD_Caver
Imports NORNETO.MOD_Concrete
Imports NORNETO.MOD_DeepWall
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Lagging
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_Pressures
Imports NORNETO.MOD_RebarCut
Imports NORNETO.MOD_RT_WALL
Imports NORNETO.MOD_ScratchWriter
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.MOD_Stages
Imports NORNETO.MOD_SteelWorld
Imports NORNETO.MOD_Strut
Imports NORNETO.MOD_StrutForces
Imports NORNETO.MOD_SupportForces
Imports NORNETO.ModBorings
Imports ZedGraph
Imports MSWord = Microsoft.Office.Interop.Word

Partial Module ModMain

#Region "    Support Capacities (Land)"



    ''' <summary>
    ''' Windex selects the wall, and 1 with DS.UseRightWall means the right wall, which uses
    ''' DS.StagesR. Each progress message is prepended to TXT_UP.Text, so the newest shows first.
    ''' </summary>
    Public Sub Calculate_DesignSectionWallCapacities(ByRef DS As DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef nStages As Integer, ByVal Windex As Integer, ByRef TXT_UP As Object, ByVal DSindex As Integer, ByRef UserSoilCodeIndex1 As Integer, ByRef UseCustomLineMode As Boolean)

        Dim i As Integer
        Dim SF_STR As Double
        Dim ConcCodeIndex1_DesignALT As Integer

        Dim SF_STRk As Double
        Dim UseWallFS As Boolean
        Dim tempFullUserCode As General_SoilCode
        Dim UseCaver As Boolean

        SF_STR = 1.0
        ' Gives tempFullUserCode a one-entry case array seeded from the first soil code, so S(0)
        ' is valid before Return_TempUserCode fills it per stage.
        tempFullUserCode.S = New SoilCodeCase(0) {}
        SF_STRk = 1.0
        tempFullUserCode.S(0) = SoilCodes(0).S(0)
        UseCaver = False
        Dim debug As String
        debug = vbTab

        '2019-06-09
        Dim oldNnodes As Integer
        ' Nd is reset to the upper bound of the wall's M array, and oldNnodes keeps the previous
        ' count for the stress-check arrays below. If reading Nd throws, oldNnodes stays 0 and Nd
        ' is unchanged.
        Try
            oldNnodes = DS.MyWall(Windex).Nd
            DS.MyWall(Windex).Nd = DS.MyWall(Windex).M.GetUpperBound(0)
        Catch ex As Exception

        End Try
        'AXIAL STUFF
        ReDim DS.MyWall(Windex).DoNotUseBaseWall(DS.MyWall(Windex).Nd, nStages)
        ' Each result array is sized (node, stage), so it holds Nd+1 by nStages+1 entries.
        ReDim DS.MyWall(Windex).MultL(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).MultR(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).VultL(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).VultR(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).P(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).PaxialCapCompressionGEO(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).PaxialCapTensionGEO(DS.MyWall(Windex).Nd, nStages)
        ReDim DS.MyWall(Windex).PaxialBearingCap(nStages)
        ' These arrays use the node count from before the reset above, not the new Nd.
        ReDim DS.MyWall(Windex).StressCheck(oldNnodes, nStages)
        ReDim DS.MyWall(Windex).StressCheckV(oldNnodes, nStages)
        ReDim DS.MyWall(Windex).StressCheckM(oldNnodes, nStages)
        ReDim DS.MyWall(Windex).STRmaxMST(nStages)
        ReDim DS.MyWall(Windex).STRmaxVST(nStages)
        ReDim DS.MyWall(Windex).FIC(oldNnodes, nStages)
        ReDim DS.MyWall(Windex).FIS(oldNnodes, nStages)
        'axial stuff
        'Determine The Slab List indexes for finding the corresponding pressure control point entry
        AssignSlabIndexToWall(DS.MyWall(Windex))

        ' For each stage, base-wall structural elements above the current wall top are switched
        ' off, using element 0 to run the routine over the whole list. A failure in one stage is
        ' ignored so the other stages still run.
        If Not DS.WallElements Is Nothing Then
            Dim iStage As Integer
            For iStage = 0 To DS.Stages.GetUpperBound(0)
                Try
                    DS.WallElements(0).DeactivateBaseWallSTRaboveCurrentWallTop(iStage, DS.MyWall(Windex), DS.WallElements, Windex)
                Catch ex As Exception

                End Try
            Next
        End If
        Dim inode As Integer
        Dim M() As Double

        For i = 0 To DS.Stages.GetUpperBound(0)
            ' M is recreated with Nd+1 zeros for every stage, so Calc_AxialWallLoad starts from a
            ' clean buffer.
            ReDim M(DS.MyWall(Windex).Nd)
            'Assign the traditional method of axial capacity calc
            If DS.Stages(i).UseWallAxial = True Then
                Calc_AxialWallLoad(i, DS, Windex, M) 'Generic Concrete Code Case
            Else
                ' With wall axial load turned off for the stage, every node's axial load is set to
                ' zero so later capacity checks see no compression.
                For inode = 0 To DS.MyWall(Windex).Nd
                    DS.MyWall(Windex).P(inode, i) = 0.0#
                Next
            End If
        Next

        Dim MySSWarch2 As New SteelWorld
        Dim MYssWfolder2 As String
        ' Temporary SteelWorld files go under the program folder unless the user chose the
        ' documents location.
        MYssWfolder2 = ParentDirectory & "stlw\tempfiles\"
        If WriteTemporaryFilesInMyDocuments = True Then
            MYssWfolder2 = SteelWorldTempFiles
        End If
        Dim MyssKey2 As String
        ' For example, design section 3 and wall 1 give the key "3_WL1".
        MyssKey2 = DSindex & "_WL" & Windex


        'this section checks to see if the wall uses steel
        Dim tempLRFDsteel As Boolean
        Dim tempWallUsesSteel As Boolean
        Dim tempSteelCodeString As String
        tempLRFDsteel = False
        ' Only the steel sheet pile type asks SetSteelCodeString for the LRFD form, and the call
        ' also sets tempWallUsesSteel by reference.
        If DS.MyWall(Windex).WallType = DesignWallType.SteelSheetPile_X Then
            tempLRFDsteel = True
        End If
        tempSteelCodeString = MySSWarch2.SetSteelCodeString(DS.MySteelCode, tempWallUsesSteel, tempLRFDsteel)


        ' The steel path runs only when the wall has steel and the steel code supports it.
        ' Otherwise the concrete path handles the wall.
        If MySSWarch2.WallUsesSteel(DS.MyWall(Windex), 0.0#, " ") = True And tempWallUsesSteel = True Then

            Try

                MySSWarch2.GenerateFiles_DesignSectionWallOneElementPerStage(DS, DSindex, Steel, MYssWfolder2, MyssKey2, Windex, True, UserSoilCodeIndex1)

            Catch ex As Exception
                i = i
                If ShowDebugMsg Then
                    MsgBox(ex.ToString)
                End If
            End Try

            ' UseCaver marks that an external engine produced the capacities, which later enables
            ' the secant-pile shear step.
            UseCaver = True

        Else 'Caver

            Dim x40Text_MyFile As String '2018-11-06
            Dim MyD_Key As String '2018-11-06

            Dim MyCaver As New CaverConcrete

            ' Starts from the section's concrete code, which the service-code check below may
            ' replace.
            ConcCodeIndex1_DesignALT = DS.ConcCodeIndex
            x40Text_MyFile = ParentDirectory & "cavr\tempfiles\"
            If WriteTemporaryFilesInMyDocuments = True Then
                x40Text_MyFile = CaverTempFilesDirectory
            End If
            MyD_Key = DSindex & "-WL" & Windex 'need to use the number to avoid duplicates as the name can be the same

            Dim My_Strength As Double
            Dim IstrengthIsk As Boolean

            '2017-11-09 added inside the else - want to check for R codes first
            Dim DoCalcs As Boolean
            ' DoCalcs is True when the wall is reinforced concrete that Caver can design. The call
            ' also returns the strength and its basis by reference.
            DoCalcs = MyCaver.WallUsesRConcrete(DS.MyWall(Windex), IstrengthIsk, My_Strength, DS.ProjectInfo)

            ' Cleared before any capacity path runs, so stale service stresses from an earlier run
            ' are not reported.
            DS.MyWall(Windex).ServiceStressesExistB = False

            Try
                ' When an RT wall is used with a Caver-enabled code, the RT routine gives moment
                ' capacities for all stages and control jumps to 60101. That skips Caver
                ' generation, the fallback loop and lagging design, and UseCaver stays False. If
                ' the RT call throws, the Catch falls through to 226600 and the normal path runs.
                If DS.UseRT_Wall(Windex) = True And ConcreteCodes(DS.ConcCodeIndex).UseCaver = True Then
                    Call RTwall_MomentCapacitiesAllStages(DS.RT_Wal(Windex), DS, DSindex, Windex, ConcreteCodes(ConcCodeIndex1_DesignALT), Concrete, RebarSteel) '2019-02-07 add the concrete codes
                    GoTo 60101
                Else
                    GoTo 226600
                End If

            Catch ex As Exception

            End Try
226600:

            If DoCalcs = True And ConcreteCodes(DS.ConcCodeIndex).UseCaver = True Then
                If DS.UseServiceConcreteCodeIfApplicable = True Then
                    ' May switch to a service concrete code. The index then feeds both Caver
                    ' generation here and shear updates in the fallback loop.
                    ConcCodeIndex1_DesignALT = ExamineIfServiceConcreteCodeCanBeApplied(DS, ConcCodeIndex1_DesignALT, UserSoilCodeIndex1)
                End If


                ' Walls split into several slabs need the multi-section generator.
                If DS.MyWall(Windex).UseMultipleSlabs = False Then
                    MyCaver.GenerateFiles_DesignSectionOneWall(DS, Windex, Concrete, RebarSteel, ConcreteCodes(ConcCodeIndex1_DesignALT), x40Text_MyFile, DSindex, MyD_Key, UserSoilCodeIndex1)

                Else
                    MyCaver.MultipleSections_GenerateFiles_DesignSectionOneWall(DS, Windex, Concrete, RebarSteel, ConcreteCodes(ConcCodeIndex1_DesignALT), x40Text_MyFile, DSindex, MyD_Key, UserSoilCodeIndex1)
                End If
                UseCaver = True
            Else


                ' Fallback when Caver is not used: moment and shear capacity are updated stage by
                ' stage inside the program. Stages where the wall is inactive are skipped.
                For i = 0 To DS.Stages.GetUpperBound(0)

                    If DS.MyWall(Windex).IsActive(i) = False Then
                        GoTo 220301
                    End If

                    Calc_Message = "Calculating  structural capacity Wall: " & Windex & ": " & DS.MyWall(Windex).Name & vbCrLf
                    TXT_UP.Text = Calc_Message & TXT_UP.Text
                    MyScratch.WriteMSG("        " & Calc_Message)
                    TXT_UP.Refresh()


                    ' The factor starts at 1.0 each stage, the stage wall factor replaces it, and
                    ' the stage soil code's F_Wall replaces that. For example, a stage FS of 1.5
                    ' with a code F_Wall of 2.0 gives SF_STR = 2.0.
                    SF_STR = 1.0#
                    UseWallFS = False
                    If DS.Stages(i).UseWallFS = True Then
                        UseWallFS = True
                        SF_STR = DS.Stages(i).FS_STR_Wall
                    End If
                    Call Return_TempUserCode(i, DS, UserSoilCodeIndex1, tempFullUserCode)
                    If tempFullUserCode.S(0).UseWallFS = True Then
                        '2018-12-04 - was using master design code, now noted, need to use the StageCode!
                        UseWallFS = True
                        SF_STR = tempFullUserCode.S(0).F_Wall  'replace the stage wall factor

                        Calc_Message = "Stage: " & i & " Design approach setting takes precedent: Ultimate Wall Cap divided by FS = " & SF_STR & "(if applicable)" & vbCrLf
                        TXT_UP.Text = Calc_Message & TXT_UP.Text
                        TXT_UP.Refresh()
                        MyScratch.WriteMSG("        " & Calc_Message)
                    End If

                    If DS.Stages(0).UseSprings = True Then
                        If tempFullUserCode.S(0).F_DriveEarth > 1.0# Then
                        End If
                    End If

                    'Updated below 2019-02-20
                    For inode = 0 To DS.MyWall(Windex).Nd
                        ' M is reused to carry this stage's axial load per node into the moment
                        ' and shear updates.
                        M(inode) = DS.MyWall(Windex).P(inode, i)
                    Next inode
                    ' Side flag 1 and StagesR apply only to the right wall. Every other case uses
                    ' side 0 and the left stages.
                    If Windex = 1 And DS.UseRightWall = True Then
                        Call Update_WallCapacity_M(DS.MyWall(Windex), M, i, DS.ProjectInfo, 1, DS.StagesR(i), DS, Concrete, RebarSteel, UseWallFS, SF_STR)
                    Else
                        Call Update_WallCapacity_M(DS.MyWall(Windex), M, i, DS.ProjectInfo, 0, DS.Stages(i), DS, Concrete, RebarSteel, UseWallFS, SF_STR)

                    End If
                    ' Shear uses ConcCodeIndex1_DesignALT, which on this path still equals
                    ' DS.ConcCodeIndex.
                    Call Update_WallCapacity_V(DS.MyWall(Windex), M, i, DS.ProjectInfo.UnitSystem, DS, Windex, UseWallFS, SF_STR, ConcCodeIndex1_DesignALT)
220301:
                Next
            End If


        End If

        ' Lagging design runs only if some wall of the section is timber lagging. When there is no
        ' right wall, only wall 0 is checked.
        If DS.UseRightWall = False Then
            If DS.MyWall(0).WallType <> DesignWallType.Lagging_Timber Then GoTo 60101
        Else
            If DS.MyWall(0).WallType <> DesignWallType.Lagging_Timber And DS.MyWall(1).WallType <> DesignWallType.Lagging_Timber Then GoTo 60101
        End If
        Calc_Message = "Walls have lagging - examine loads and capacity" & vbCrLf
        TXT_UP.Text = Calc_Message & TXT_UP.Text
        MyScratch.WriteMSG("        " & Calc_Message)
        TXT_UP.Refresh()

        For i = 0 To DS.Stages.GetUpperBound(0)

            SF_STR = 1.0#
            UseWallFS = False
            If DS.Stages(i).UseWallFS = True Then
                UseWallFS = True
                SF_STR = DS.Stages(i).FS_STR_Wall
            End If
            Call Return_TempUserCode(i, DS, UserSoilCodeIndex1, tempFullUserCode)
            If tempFullUserCode.S(0).UseWallFS = True Then
                '2018-12-04 - was using master design code, now noted, need to use the StageCode!
                UseWallFS = True
                SF_STR = tempFullUserCode.S(0).F_Wall  'replace the stage wall factor
                Calc_Message = "Stage: " & i & " Design approach setting takes precedent: Ultimate Wall Cap divided by FS = " & SF_STR & "(if applicable)" & vbCrLf
                TXT_UP.Text = Calc_Message & TXT_UP.Text
                TXT_UP.Refresh()
                MyScratch.WriteMSG("        " & Calc_Message)
            End If

            ' SF_STRk is the larger of the wall factor and a driving-earth factor above 1. For
            ' example, SF_STR 1.0 and F_DriveEarth 1.3 give 1.3, while F_DriveEarth 1.0 leaves it
            ' at 1.0.
            SF_STRk = SF_STR
            If tempFullUserCode.S(0).F_DriveEarth > 1.0# Then
                SF_STRk = Math.Max(SF_STRk, tempFullUserCode.S(0).F_DriveEarth)
            End If


            ' Wall 0 lagging is designed on every call whatever Windex is. Wall 1 lagging is
            ' designed only when this call is for the right wall.
            If DS.MyWall(0).WallType = DesignWallType.Lagging_Timber Then
                Call MOD_Lagging.Lagging_Design(DS.MyWall(0), i, DS.Stages(i), TimberLaggingSections, ConcreteLaggingSections, DS.ProjectInfo, UseWallFS, SF_STRk)
            End If
            If Windex = 1 And DS.UseRightWall = True Then
                If DS.MyWall(1).WallType = DesignWallType.Lagging_Timber Then
                    Call MOD_Lagging.Lagging_Design(DS.MyWall(1), i, DS.StagesR(i), TimberLaggingSections, ConcreteLaggingSections, DS.ProjectInfo, UseWallFS, SF_STRk)
                End If
            End If

        Next
60101:


        ' Secant pile walls whose capacities came from an external engine get plain-pile shear
        ' capacity for every stage.
        If DS.MyWall(Windex).WallType = DesignWallType.SecantPile_X And UseCaver = True Then 'Calc  pilegeo
            For i = 0 To DS.Stages.GetUpperBound(0)
                SF_STR = 1.0#
                UseWallFS = False
                If DS.Stages(i).UseWallFS = True Then
                    UseWallFS = True
                    SF_STR = DS.Stages(i).FS_STR_Wall
                End If

                Call Return_TempUserCode(i, DS, UserSoilCodeIndex1, tempFullUserCode)
                If tempFullUserCode.S(0).UseWallFS = True Then
                    '2018-12-04 - was using master design code, now noted, need to use the StageCode!
                    UseWallFS = True
                    SF_STR = tempFullUserCode.S(0).F_Wall  'replace the stage wall factor
                    Calc_Message = "Stage: " & i & " Design approach setting takes precedent: Ultimate Wall Cap divided by FS = " & SF_STR & "(if applicable)" & vbCrLf
                    TXT_UP.Text = Calc_Message & TXT_UP.Text
                    TXT_UP.Refresh()
                    MyScratch.WriteMSG("        " & Calc_Message)
                End If

                SF_STRk = SF_STR
                If tempFullUserCode.S(0).F_DriveEarth > 1.0# Then
                    SF_STRk = Math.Max(SF_STRk, tempFullUserCode.S(0).F_DriveEarth)
                End If

                ' Only SF_STR is passed here. SF_STRk is computed in this loop but not used.
                Call Vcapacity_PlainPileWall(i, DS.MyWall(Windex), DS.ProjectInfo.UnitSystem, DS.ProjectInfo, True, SF_STR)
            Next

        End If
        'this section gets the support capacities for corner braces and plain piles
        '################################################################################
        Dim tempStageUserCode As New General_SoilCode
        Dim tempSOILspringString As String
        Dim temp_ConcCodeIndex1 As Integer

        ' Seeded from the caller's code and then overwritten per stage by Return_TempUserCode
        ' before each support update.
        tempStageUserCode.S = New SoilCodeCase(0) {}
        tempStageUserCode.S(0) = tempUserCode.S(0)

        For i = 0 To DS.Stages.GetUpperBound(0)
            ' Support capacity checks run only when stage 0 uses soil springs. Both branches make
            ' the same calls and differ only in their UseMultipleCodes test.
            If DS.Stages(i).UseMultipleCodes = 0 And DS.Stages(0).UseSprings = True Then
                Try
                    Calc_Message = "Update support capacity checks for soil spring solution for wall & " & Windex & ",stage: " & i & vbCrLf

                    TXT_UP.Text = Calc_Message & TXT_UP.Text
                    TXT_UP.Refresh()
                    MyScratch.WriteMSG("        " & Calc_Message)

                    'UseCustomLineMode - whether or not clell or center of arm is used
                    Call Return_TempUserCode(i, DS, UserSoilCodeIndex1, tempStageUserCode)
                    ' Updates support design for stage i against the section's boring and the
                    ' stage code. tempSOILspringString is passed unset and debug holds a tab.
                    Call Update_SupportDesign(i, DS.Supports, DS.MyWall(Windex), ModBorings.Borings(DS.BoringIndex), MODprojectInfo.GeneralInfo.UnitSystem, MODsoils.Soils, tempStageUserCode, DS, DSindex, UseCustomLineMode, False, tempSOILspringString, debug)
                Catch ex As Exception

                End Try
            ElseIf DS.Stages(i).UseMultipleCodes = True And DS.Stages(0).UseSprings = True Then

                Try
                    Calc_Message = "Update support capacity checks for soil spring solution for wall & " & Windex & ",stage: " & i & vbCrLf
                    TXT_UP.Text = Calc_Message & TXT_UP.Text
                    TXT_UP.Refresh()
                    MyScratch.WriteMSG("        " & Calc_Message)

                    'UseCustomLineMode - whether or not clell or center of arm is used
                    Call Return_TempUserCode(i, DS, UserSoilCodeIndex1, tempStageUserCode)
                    Call Update_SupportDesign(i, DS.Supports, DS.MyWall(Windex), ModBorings.Borings(DS.BoringIndex), MODprojectInfo.GeneralInfo.UnitSystem, MODsoils.Soils, tempStageUserCode, DS, DSindex, UseCustomLineMode, False, tempSOILspringString, debug)

                Catch ex As Exception

                End Try
            End If
            'end support capacitites
            '################################################################################-=

        Next

        'Update the wall elements
        Try
            'see if this is a wall that has wall elements
            temp_ConcCodeIndex1 = DS.ConcCodeIndex
            ' Wall elements get their own service-code choice, separate from the one made for
            ' Caver.
            If DS.UseServiceConcreteCodeIfApplicable = True Then
                temp_ConcCodeIndex1 = ExamineIfServiceConcreteCodeCanBeApplied(DS, temp_ConcCodeIndex1, UserSoilCodeIndex1)
            End If

            ' If DS.WallElements is Nothing, GetUpperBound throws and the outer Catch skips every
            ' element.
            For i = 0 To DS.WallElements.GetUpperBound(0)
                Try
                    ' Only elements attached to this wall are recalculated. A failure in one
                    ' element does not stop the rest.
                    If DS.WallElements(i).WallIndex = Windex Then
                        DS.WallElements(i).CalculateCapacity(i, UserSoilCodeIndex1, DS, DSindex, ConcreteCodes(temp_ConcCodeIndex1))
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds wall 0's elevations, parameters, groundwater, spring strengths, support results and
    ''' springs in a fixed order. Each step has its own Try, so a failure is kept only in tempMSG
    ''' and the later steps still run.
    ''' </summary>
    Public Sub RedimALLParameters(ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim tempMSG As String
        Dim nSupports As Integer
        'update support since in some cases the spring details are showing zero as changes were made since the support was last updated and the spring function brought things back into sync
        Try
            ' Reading the support count throws when DS.Supports is Nothing, which sends control to
            ' the no-supports elevation setup.
            nSupports = DS.Supports.GetUpperBound(0)
            Call SetUpWallElevations(DS.MyWall(0), DS.Supports, DS.Stages, Borings(DS.BoringIndex), 0, DS, True)
        Catch ex As Exception
            tempMSG = ex.ToString
            Call SetUpWallElevationsNoSupports(DS.MyWall(0), DS.Stages, Borings(DS.BoringIndex), DS, 0, True)
        End Try

        Try
            ' Resizes wall 0's parameters to the current stage count so that the water and spring
            ' steps that follow have arrays to fill.
            Call RedimensionWallParameters(DS.MyWall(0), DS.Stages.GetUpperBound(0), DS, True, 0, 0)
        Catch ex As Exception
            tempMSG = ex.ToString
        End Try
        '2019-05-22 - water moved up here since the step below changes this stuff
        Try
            ' Sets groundwater for wall 0 over DS.Nstages stages.
            Call MODwater.Set_GroundWaterEL(DS.Water(0), 1, DS.Nstages, DS)

        Catch ex As Exception
            tempMSG = ex.ToString
        End Try

        ' Spring strengths depend on the elevations and water set above, so this must follow them.
        Try

            ' Uses DS.BoringIndex, as the elevation setup above does.
            Call SetUp_SoilSpringStrengths(Borings(DS.BoringIndex), DS.MyWall(0), DS.Stages, DS.Water(0), MODsoils.Soils, tempUserCode, DS, True, 0, UseCustomLineMode)

        Catch ex As Exception
            tempMSG = ex.ToString
        End Try


        Try
            ' Support result arrays are sized to the stage count so later per-stage support checks
            ' can index them.
            REDIM_Support_Results(DS.Stages.GetUpperBound(0), DS.Supports)
        Catch ex As Exception
            tempMSG = ex.ToString
        End Try


        Try
            ' At-rest springs are set up before the reset call that follows.
            Call SetUp_SoilSprings_AtRest(0, DS.MyWall(0))
        Catch ex As Exception
            tempMSG = ex.ToString
        End Try

        Try
            Call Reset_SoilSprings(0, DS.MyWall(0))
        Catch ex As Exception
            tempMSG = ex.ToString
        End Try
    End Sub

#End Region

End Module
