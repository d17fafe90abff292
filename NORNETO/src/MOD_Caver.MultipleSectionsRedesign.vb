' Runs an external concrete section checker for one wall of a design section and turns its output
' into stress ratios. It also redesigns slab supports and builds lists of candidate slab sections.
' The wall routine writes a load action (.ACT) file and, for a reinforced-concrete wall, a checker
' input (.CIN) file. It runs the executable in the job folder, reads the results back into the
' wall, then applies per-stage factors of safety and either the minimum shear reinforcement checks
' or the allowable-stress crack checks. The support redesign searches every calculated design
' section for the same support, optimizes the slab for the stage with the highest stress ratio
' and, on success, recomputes that support's design everywhere it appears. The last two routines
' build the same one-line Asteel/Reinforcement/Size descriptions: one filters and sorts candidates
' by steel area, and the other rebuilds the text for a given slab list.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Diagnostics
Imports DEEPEX.Combinatorics
Imports NORNETO.MOD_SheetPiles
Imports NORNETO.MOD_AncoredWall
Imports NORNETO.MOD_SSI
Imports NORNETO.MODprojectInfo

Imports NORNETO.MOD_BoreHoles
Imports NORNETO.MOD_STRUCTURE
Imports System.IO

Partial Module MOD_Caver
    Partial Public Class CaverConcrete

#Region " Multiple Sections"

        ''' <summary>
        ''' File names are built as tempFile &amp; Jobname, so tempFile must end with a path
        ''' separator. The .ACT file is always written, but the checker run and all result reading
        ''' happen only when WallUsesRConcrete reports a reinforced-concrete member. MyFS holds one
        ''' factor per stage of the wall's stage list and must be at least that long.
        ''' </summary>
        Public Sub MultipleSections_GenerateFiles_DesignSectionOneWallwithFS(ByRef DS As MOD_DesignSections.DesignSection, ByRef iW As Integer, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef CC As MOD_Concrete.ConcreteCode, ByVal tempFile As String, ByVal Jobname As String, ByRef MyFS() As Double)
            Dim StrError As String
            Dim i As Integer
            Dim tempB As Boolean
            Dim tempD As Double

            ' For iW = 1 this gives "W1", the label handed to the .CIN builder below.
            Dim StrWall As String = "W" & CStr(iW)
            Dim str1 As String
            Dim strP As String = ParentDirectory
            ' Path of the checker executable under the program's parent directory, started only
            ' when UseCaverEXE is True.
            Dim FNames As String = strP & "cavr\caver.exe"

            Dim tempStr As String = ""
            'THIS IS THE LOADS ACTION FILE THAT WE NEED

            tempStr = "* LOAD ACTION FILE FOR WALL " & iW & "OF DESIGN SECTION " & DS.Name & vbCrLf
            Dim UseRC As Boolean = WallUsesRConcrete(DS.MyWall(iW), tempB, tempD, DS.ProjectInfo)

            If UseRC Then
                ' Appends the wall's per-stage results as the load actions the checker reads,
                ' passing MyFS along.
                tempStr = tempStr & PassWallResultsToActFile(DS.MyWall(iW), iW, True, DS.ProjectInfo.UnitSystem, MyFS)
            Else
                tempStr = tempStr & "* WALL " & iW & " DOES NOT HAVE A REINFORCED CONCRETE MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbCrLf
            End If

            ' File number 25 is opened, written and closed in one step, so the same number can be
            ' reused for the .CIN file below. OpenMode.Output replaces any file left by an earlier
            ' run.
            FileOpen(25, tempFile & Jobname & ".ACT", OpenMode.Output)
            PrintLine(25, tempStr)
            FileClose(25)
            If UseRC Then

                tempStr = MultipleSections_SetOneWallCaverFile(DS, iW, tempFile, StrWall, CC, Jobname)

                FileOpen(25, tempFile & Jobname & ".CIN", OpenMode.Output)
                PrintLine(25, tempStr)
                FileClose(25)
                ' The executable is started in this directory and given only the job name, so it
                ' finds the .ACT and .CIN files by relative path.
                My.Computer.FileSystem.CurrentDirectory = tempFile
                If UseCaverEXE = False Then
                    Try

                        Dim act_file As String
                        act_file = tempFile & Jobname
                        If ShowDebugMsg Then
                            tempStr = "Caver file for GenerateFiles_DesignSectionOneWall, dll: " & vbCrLf
                            tempStr = tempStr & act_file
                            MsgBox(tempStr, , "Note: Debug Message")
                        End If


                        Dim MAXSQMAT As String = "128"
                        'FOR Single WALL INPUT

                    Catch ex As Exception
                        MsgBox(ex.ToString, , "ERROR: Error with Caver.Dll")
                        Exit Sub
                    End Try
                Else
                    str1 = FNames & " " & tempFile
                    str1 = Chr(34) & FNames & Chr(34) & " " & Chr(34) & tempFile & Jobname & Chr(34)

                    Dim UNITS As String = "1234567890123456"
                    Dim [iS] As Integer
                    Try
                    Catch ex As Exception
                    End Try
                    ' Every exit from the Try below, including the Exit Sub on timeout or start
                    ' failure, passes through Finally, so the process object is disposed on all
                    ' paths.
                    Dim process As New Process()
                    process.StartInfo.FileName = FNames
                    process.StartInfo.UseShellExecute = False
                    ' Arguments are the job name, "-b 128" and the UNITS string. Standard input
                    ' and output are redirected, which requires UseShellExecute to be False as set
                    ' above.
                    process.StartInfo.Arguments = Jobname & " -b 128 " & UNITS
                    process.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
                    process.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    process.StartInfo.RedirectStandardInput = True
                    process.StartInfo.RedirectStandardOutput = True
                    Try
                        process.Start()
                        process.BeginOutputReadLine() ' drains the redirected output so the checker cannot block on a full pipe

                        ' Waits at most 70000 ms (70 s). If the program has not exited by then it
                        ' is stopped and no results are read.
                        If process.WaitForExit(70000) = True Then
                            ' The second, untimed wait returns only after asynchronous output
                            ' handling has finished, so no output reading is still pending when
                            ' the result files are read.
                            process.WaitForExit()
                        Else
                            Try
                                ' Kill can throw if the process exits between the timeout and this
                                ' call; that error is ignored and the routine still returns
                                ' without reading results.
                                process.Kill()
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If
                    Catch e1 As Exception
                        ' Raised by Start or the waits, for instance when the executable cannot be
                        ' found; the user is told and no results are read.
                        MessageBox.Show("Could not start process" & e1.ToString)
                        Exit Sub
                    Finally
                        process.Dispose()
                    End Try

                End If
            End If


            '################## READ OUTPUT FILE

            If Not UseRC Then Exit Sub

            ' Reading starts here: the checker output for Jobname in tempFile is loaded into the
            ' wall's Diaphragm slabs before allowable moments are computed for all stages.
            ReadSlabResults(DS.MyWall(iW).Diaphragm, tempFile, Jobname, DS.ProjectInfo.UnitSystem)



            WallAllowableMoments_STRChecksAllStages(DS.MyWall(iW))

            ' Only walls 0 and 1 get stage-wise factors: wall 0 loops over DS.Stages, wall 1 over
            ' DS.StagesR, and any other iW skips this step. A factor of exactly 1 is skipped, so
            ' with MyFS = {1, 1.5} only stage 1's moment and shear capacities are passed to the
            ' dividing routines.
            Select Case iW
                Case 0

                    For i = 0 To DS.Stages.GetUpperBound(0)
                        If MyFS(i) <> 1 Then
                            Mcap_DIVIDE(i, DS.MyWall(iW), MyFS(i))
                            Vcap_DIVIDE(i, DS.MyWall(iW), MyFS(i))
                        End If
                    Next

                Case 1
                    For i = 0 To DS.StagesR.GetUpperBound(0)
                        If MyFS(i) <> 1 Then
                            Mcap_DIVIDE(i, DS.MyWall(iW), MyFS(i))
                            Vcap_DIVIDE(i, DS.MyWall(iW), MyFS(i))
                        End If
                    Next
            End Select


            'THEN CHECK MOMENTS AND SUCH
            Dim nSlab As Integer = DS.MyWall(iW).Diaphragm.GetUpperBound(0)
            ' Every slab starts active; only the WallType 4 rule below can switch one off.
            Dim SlabIsActive(nSlab) As Boolean
            Dim BaseWallHasRebar As Boolean
            ' Filled per slab by the RAT file readers in the strength branch; the allowable branch
            ' does not use it.
            Dim Vc_ACI(nSlab) As Double
            Dim ExamineSlabForHighSeismic As Boolean
            ' ---------------------------------
            'READS AND PERFORMS FLEXURE CHECK
            ' ---------------------------------


            For i = 0 To nSlab
                SlabIsActive(i) = True
            Next
            'IF Checking section for EQ
            ExamineSlabForHighSeismic = CC.ExamineIfHighSeismicApplies(DS)


            'Read results and Generate STR
            BaseWallHasRebar = True
            ' For WallType 4 the base wall is treated as having no rebar, and any slab with zero
            ' Rv.Ast is marked inactive so the readers and shear checks below skip it.
            If DS.MyWall(iW).WallType = 4 Then
                'check cantilivered walls to make sure there are slaps on the wal
                BaseWallHasRebar = False
                For i = 0 To nSlab
                    If DS.MyWall(iW).Diaphragm(i).Rv.Ast = 0 Then
                        SlabIsActive(i) = False
                    End If
                Next
            End If

            ' Strength branch: ServiceStressesExistB is cleared, and ModMain.UseFullFileRead picks
            ' between two readers of the detailed RAT output; the FILE_ variant also takes
            ' DoNotUseBaseWall and IsActive.
            If CC.IsAllowable = False Then
                'Redo the code for code-level stresses here
                DS.MyWall(iW).ServiceStressesExistB = False
                'ReadDetailedRATfile_WallAllStages PASSES VC_ACI VARIABLE 
                If ModMain.UseFullFileRead = True Then
                    ReadDetailedRATfile_WallAllStages(tempFile, Jobname, DS.MyWall(iW).StressCheck, DS.MyWall(iW).StressCheckV, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, SlabIsActive, Vc_ACI, DS.MyWall(iW).SlabIndex, BaseWallHasRebar)
                Else
                    FILE_ReadDetailedRATfile_WallAllStages(tempFile, Jobname, DS.MyWall(iW).StressCheck, DS.MyWall(iW).StressCheckV, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, SlabIsActive, Vc_ACI, DS.MyWall(iW).SlabIndex, DS.MyWall(iW).DoNotUseBaseWall, DS.MyWall(iW).IsActive, BaseWallHasRebar)
                End If


                ' vMin and vmaxTemp receive per-slab values from ShearCap_ExamineMinReinforcement,
                ' and boolShearBelowMinC is False for a slab failing the minimum reinforcement
                ' check. Inactive slabs keep the default False but are never read.
                Dim vMin(nSlab) As Double, vmaxTemp(nSlab) As Double, boolShearBelowMinC(nSlab) As Boolean
                For i = 0 To nSlab
                    If SlabIsActive(i) = True Then
                        boolShearBelowMinC(i) = ShearCap_ExamineMinReinforcement(DS.MyWall(iW), Vc_ACI(i), DS.ProjectInfo, i, vMin(i), vmaxTemp(i))
                        ' This first pass lowers Shear_MinShearAreaCode to the smallest Vc_ACI of
                        ' the active slabs, starting from the value the wall already holds.
                        DS.MyWall(iW).Shear_MinShearAreaCode = Min(Vc_ACI(i), DS.MyWall(iW).Shear_MinShearAreaCode)
                    End If
                Next
                ' Starts True. A slab that fails the minimum sets it False below.
                DS.MyWall(iW).Shear_MeetsMinArea = True
                ' Second pass: each failing slab raises Shear_MinShearAreaCode again with Max.
                ' Example: wall value 10, active slabs with Vc_ACI 4 and 6, only the second
                ' failing; the first pass leaves 4 and this pass sets 6.
                For i = 0 To nSlab
                    If SlabIsActive(i) = True Then
                        If boolShearBelowMinC(i) = False Then
                            ' Shear_ShearAreaProvided is overwritten with vMin only for a failing
                            ' slab whose Vc_ACI exceeds vMin. With several such slabs, the last
                            ' one in index order wins.
                            DS.MyWall(iW).Shear_MeetsMinArea = False
                            'this is to account fo the cases when the reinforcemnt meets min as for part of the slab
                            'If Shear did not meet min for Part of the slab then we need to determine min vc for the whole section
                            If Vc_ACI(i) > vMin(i) Then DS.MyWall(iW).Shear_ShearAreaProvided = vMin(i)
                            DS.MyWall(iW).Shear_MinShearAreaCode = Max(DS.MyWall(iW).Shear_MinShearAreaCode, Vc_ACI(i))
                        End If
                    End If
                Next

                ' Shear spacing is examined after the minimum-area flags are set, then
                ' Wall_CombinedSTRChecks combines the stage results with MyFS.
                CC.ExamineWallShearSpacingMultipleSlabs(DS.MyWall(iW), DS.ProjectInfo, ExamineSlabForHighSeismic)
                Wall_CombinedSTRChecks(DS.MyWall(iW), MyFS, False, True)
            Else
                'NOTE: WE IGNORE VC_ACI FOR ALLOWABLE STRENGTH
                DS.MyWall(iW).ServiceStressesExistB = True
                ' Allowable branch: service stresses are flagged as present, and the allowable
                ' reader fills FIC, FIS and the stress ratios; no Vc_ACI values are produced.
                ReadDetailedRATfile_WallAllStagesAllowable(tempFile, Jobname, DS.MyWall(iW).FIC, DS.MyWall(iW).FIS, DS.MyWall(iW).StressCheck, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, SlabIsActive, DS.MyWall(iW).StressCheckV, DS.MyWall(iW), DS.MyWall(iW).SlabIndex, BaseWallHasRebar)
                'ExamineShearReinforcementWall
                Call CC.ExamineWallShearSpacingMultipleSlabs(DS.MyWall(iW), DS.ProjectInfo, ExamineSlabForHighSeismic)

                'Examine Crack widths
                Dim WallStages = If(iW = 1, DS.StagesR, DS.Stages)
                ' Crack widths are checked for each stage of StagesR for wall 1, or Stages
                ' otherwise, using that stage's long-term flag. An exception in one stage is
                ' ignored so the remaining stages are still checked.
                For i = 0 To WallStages.GetUpperBound(0)
                    Try
                        CC.ExamineCrackWidthsWall(DS.MyWall(iW), i, CC, StrError, DS.ProjectInfo, WallStages(i).UseLongTermConditions, DS)
                    Catch ex As Exception

                    End Try

                Next
                ' STRmax starts from zero before Wall_CombinedSTRChecks runs.
                DS.MyWall(iW).STRmax = 0

                Wall_CombinedSTRChecks(DS.MyWall(iW), MyFS, False, True)

            End If
        End Sub

        ''' <summary>
        ''' Returns True only when OptimizeSlab accepts a design for MySTRS(MyS.Index). It returns
        ''' False when no matching support has a positive stress ratio in an active stage, when
        ''' OptimizeSlab fails, or when an exception occurs while the loads are built or optimized.
        ''' MyResult is passed on to OptimizeSlab.
        ''' </summary>
        Public Function Redesign_SlabSupport(ByRef MyS As ModMain.Support, ByRef MySTRS() As Slab, ByRef MyResult As String, ByRef MyC As ConcreteCode, ByRef ConcreteCodeIndex As Integer, ByRef MyU As Integer, ByRef DS() As DesignSection, ByRef iSP As Integer, ByRef DS_Index As Integer, ByRef tempFile1 As String, ByRef JobName1 As String) As Boolean

            Dim [iS] As Integer
            Dim i As Integer, j As Integer, k As Integer, iSW_DS_MAX As Integer
            Dim jmax As Integer
            Dim PassVariables As Boolean = False

            'check to ssee material and concrete code are the same
            Dim MyListST As MOD_SteelBeams.Beam_Check
            Dim MyLoads() As MOD_Loads.BeamLoad
            ' The support's own index selects the slab in MySTRS that is redesigned.
            [iS] = MyS.Index
            Dim SST As Double = 0
            Dim SstressMax As Double = 0
            Dim iSstressMax As Integer
            Dim StageMax As Integer
            Dim boolEQ As Boolean = False


            Dim MySoilI As MOD_SoilCodes.General_SoilCode

            ' MySoilI's S array gets one element before it is handed to Return_TempUserCode in the
            ' update loop.
            ReDim MySoilI.S(0)
            Dim tempStrDefault As String
            Dim tempStr1 As String
            ' A tab character, passed with tempStrDefault to Update_SupportDesign.
            Dim tvalue As String = Chr(9)

            ' -1 marks that no governing support, section or stage has been found yet; the check
            ' after the search exits on it.
            iSstressMax = -1
            iSW_DS_MAX = -1
            StageMax = -1
            Dim MySec As Integer
            Dim MyUnits As ModMain.UnitConversion

            Dim tempRebarMat As Integer = MySTRS([iS]).ConcMatIndex
            Dim tempConcrete As Integer = MySTRS([iS]).RebarMatIndex
            Dim tempFS As Double = 1
            Dim Fz() As Double, Vxi() As Double, Vyi() As Double, Mxi() As Double, Myi() As Double, Mti() As Double


            'check to see how stresses are input in the wall and if MULTICODIDER ar NCCER

            'Note: We are going to use the shear from the first stage when DS.Stages(SWmax).UseMultipleCodes = True

            'FIRST FIND THE INDEX OF OUR SUPPORT--this only looks at indexes
            Try

                ' Search: in every calculated section, each support with the same Index and Type
                ' as MyS is scanned over the stages where MyS is active, keeping the largest
                ' StressCheck. An error inside one section is swallowed and the search moves on to
                ' the next section.
                For j = 0 To DS.GetUpperBound(0)
                    If DS(j).IsCalculated Then
                        Try
                            ' The stage count comes from the section's Stages, so MyS.IsActive and
                            ' the support's StressCheck, Fx and FS_ULT must cover that many
                            ' stages; an index out of range ends that section's scan through the
                            ' handler below.
                            jmax = DS(j).Stages.GetUpperBound(0)
                            For k = 0 To DS(j).Supports.GetUpperBound(0)
                                If DS(j).Supports(k).Index = MyS.Index And DS(j).Supports(k).Type = MyS.Type Then
                                    For i = 0 To jmax
                                        If MyS.IsActive(i) Then


                                            'Go to the stage And check the stresses
                                            'look only because all stresses will be the same as when checking walls

                                            'FOR ALL STRUCTURES EXAMINE ALL TYPES VS STRUCTURELOAD

                                            SST = Math.Max(SST, DS(j).Supports(k).Fx(i))
                                            ' The strict comparison means a ratio of 0 is never
                                            ' chosen and ties keep the earliest section, support
                                            ' and stage. Example: 0.8 in section 0 stage 2 and 1.1
                                            ' in section 1 stage 0 give iSW_DS_MAX = 1 and
                                            ' StageMax = 0.
                                            If DS(j).Supports(k).StressCheck(i) > SstressMax Then
                                                SstressMax = DS(j).Supports(k).StressCheck(i)
                                                iSstressMax = k
                                                iSW_DS_MAX = j
                                                StageMax = i
                                                tempFS = DS(j).Supports(k).FS_ULT(i)
                                            End If

                                        End If
                                    Next
                                End If
                            Next

                        Catch ex As Exception

                        End Try
                    End If
                Next

            Catch ex As Exception
            End Try

            ' No positive ratio was found, so the function ends with its default result of False.
            If iSstressMax < 0 Then Exit Function


            'Then check then spacing and size for that wall

            'go to the STR section


            'we have the highest stress 

            Dim SmaxBar As Double = DS(iSW_DS_MAX).DEEP_RED(0).SLB_MinBar.D
            ' Bar diameter bounds for OptimizeSlab are taken from the first DEEP_RED entry of the
            ' governing section.
            Dim SminBar As Double = DS(iSW_DS_MAX).DEEP_RED(0).SLB_MaxBar.D



            'note this program is used for multiple stages
            'set shear cap and moment cap

            If DS(iSW_DS_MAX).ExamineHighSeismicReinfRequire Then
                ' Seismic detailing is requested only when the section requires high-seismic
                ' checks and the governing stage uses EQ.
                If DS(iSW_DS_MAX).Stages(StageMax).EQ_Use Then boolEQ = True
            End If


            '2. get the loading
            '3. then size the wall
            With DS(iSW_DS_MAX).Supports(iSstressMax)


                'This function takes all the Summed loads of the support as opposed to each stage Individually

                'do x all x members first
                'then do the y
                Dim SfactorMoment As Double = 1
                Dim SF_AxialVx_Vy As Double = 1
                ' Fills the six force arrays for the governing support and stage; SfactorMoment
                ' and SF_AxialVx_Vy start at 1 and are passed by reference.
                DetermineSlabSupportCombinations(DS(iSW_DS_MAX).Supports(iSstressMax), StageMax, Fz, Vxi, Vyi, Mxi, Myi, Mti, SfactorMoment, SF_AxialVx_Vy)

                Try
                    'check to see if multiple slabs or not
                    Dim SD As Integer
                    ' All six arrays are indexed up to Fz's upper bound, so each must be at least
                    ' as long as Fz.
                    SD = Fz.GetUpperBound(0)
                    ReDim MyLoads(SD)
                    Dim SdF(SD) As Double

                    ' Mx is stored with its sign flipped and the other components as given. Every
                    ' SdF entry is 1, so no load reduction is applied.
                    For i = 0 To SD
                        'apply the load reduction factor
                        SdF(i) = 1
                        MyLoads(i).P = Fz(i)
                        MyLoads(i).Mx = -Mxi(i)
                        MyLoads(i).My = Myi(i)
                        MyLoads(i).T = Mti(i)
                        MyLoads(i).Vx = Vxi(i)
                        MyLoads(i).Vy = Vyi(i)
                    Next

                    ' OptimizeSlab works on MySTRS([iS]) with the governing section and the loads
                    ' above, and its Boolean result decides whether support designs are refreshed.
                    PassVariables = OptimizeSlab(MySTRS([iS]), False, MyC, ConcreteCodeIndex, boolEQ, DS(0).ProjectInfo, False, False, SdF, MyLoads, DS(iSW_DS_MAX), SmaxBar, SminBar, ModMain.RebarSteel, ModMain.Concrete, tempFile1, JobName1, MyResult)

                    ' Refresh: every matching support in every calculated section is redesigned
                    ' again for each stage where MyS is active, now using the optimized slab.
                    If PassVariables Then
                        'Redo after changing
                        'loop Define MyStringDefault Should be pass from before
                        'REDO LOOPS TO UPGRADE VARIABLES
                        For j = 0 To DS.GetUpperBound(0)
                            jmax = DS(j).Stages.GetUpperBound(0)
                            If DS(j).IsCalculated Then
                                ' With multiple codes, MySec becomes the index of the first
                                ' enabled Mult_Codes entry of stage 0. Otherwise it keeps its
                                ' earlier value, which is 0 until some section sets it.
                                If DS(j).Stages(0).UseMultipleCodes Then
                                    For k = 0 To DS(j).Stages(0).Mult_Codes.GetUpperBound(0)
                                        If DS(j).Stages(0).Mult_Codes(k) Then
                                            MySec = k
                                            Exit For
                                        End If
                                    Next
                                End If
                                Try
                                    For k = 0 To DS(j).Supports.GetUpperBound(0)
                                        If DS(j).Supports(k).Type = MyS.Type And DS(j).Supports(k).Index = MyS.Index Then
                                            For i = 0 To jmax
                                                'Check here to see if 1. Support Is Active
                                                Try
                                                    If MyS.IsActive(i) Then


                                                        'Go to the stage And check the stresses
                                                        'look only because all stresses will be the same as when checking walls

                                                        Return_TempUserCode(i, DS(j), MySec, MySoilI)
                                                        ' Return_TempUserCode is called with stage i, the
                                                        ' section, MySec and MySoilI before
                                                        ' Update_SupportDesign recomputes the support. The
                                                        ' wall passed is the one referenced by support iSP
                                                        ' of section j, and an error for one stage is
                                                        ' ignored.
                                                        Update_SupportDesign(i, DS(j).Supports, DS(j).MyWall(DS(j).Supports(iSP).WallIndex), ModBorings.Borings(DS(j).BoringIndex), DS(j).ProjectInfo.UnitSystem, MODsoils.Soils, MySoilI, DS(j), j, DS(j).UseCustomLineMode, False, tempStrDefault, tvalue)

                                                    End If
                                                Catch ex As Exception
                                                    'error with updating support design
                                                End Try

                                            Next
                                        End If
                                    Next
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try


            End With
            Return PassVariables


        End Function

        ''' <summary>
        ''' Keeps the Diaphragm entries whose StressCheckM and StressCheck are at most 1 in every
        ''' stage, sorts them by steel area ascending and optionally trims the list. MyList receives
        ''' diaphragm indexes, MyArea their areas from Slab_LongArea, and tempString their
        ''' descriptions. If no entry passes, all three arrays are left as passed in.
        ''' </summary>
        Public Sub SortWallSlabRedesignList(ByRef WL As ModMain.Wall, ByRef MyList() As Integer, ByRef MyArea() As Double, ByRef nMax As Integer, ByRef IsCircularB As Boolean, ByRef tempString() As String, ByRef MyI As ProjectInformation)
            Dim i As Integer, j As Integer, jmax As Integer, k As Integer, l As Integer
            Dim passS As Boolean
            Dim MAX_ListR As Integer = -1
            Dim areaL As Double

            jmax = WL.Diaphragm.GetUpperBound(0)
            ' The stage count for the ratio check comes from WL.IsActive, and both ratio arrays
            ' are indexed (diaphragm, stage).
            k = WL.IsActive.GetUpperBound(0)
            Dim RSTR() As Double
            Dim tempS As String
            For i = 0 To jmax
                'Go through the STR to see if ALL are less than 1.0
                'i.e. Go to each stage
                'First examine Interacton
                passS = True
                For j = 0 To k
                    ' A ratio above 1 in either array at any stage rejects the candidate; a ratio
                    ' of exactly 1 still passes.
                    If WL.StressCheckM(i, j) > 1 Then
                        passS = False
                        Exit For
                    End If
                    If WL.StressCheck(i, j) > 1 Then
                        passS = False
                        Exit For
                    End If
                Next
                If passS Then
                    MAX_ListR = MAX_ListR + 1
                    ' The arrays grow by one for each passing candidate, keeping the earlier
                    ' entries.
                    ReDim Preserve MyList(MAX_ListR), MyArea(MAX_ListR), tempString(MAX_ListR)
                    areaL = Slab_LongArea(WL.Diaphragm(i), IsCircularB)
                    MyList(MAX_ListR) = i
                    MyArea(MAX_ListR) = areaL
                    tempS = ""
                    tempS = "Asteel= " & Round(MyArea(MAX_ListR), MyI.RoundA) & " " & MyI.UnitA
                    ' PadRight(12) widens short area labels to 12 characters so the reinforcement
                    ' text lines up; longer labels are left whole.
                    tempS = tempS.PadRight(12)
                    tempS = tempS & ": Reinforcement= " & MOD_Slabs.Slab_ReturnReinforcementString(WL.Diaphragm(i), " ", IsCircularB)
                    tempS = tempS & ", Size:  D= " & Round(WL.Diaphragm(i).D, 3) & " " & MyI.UnitD & ", B= " & Round(WL.Diaphragm(i).Bf, 3) & " " & MyI.UnitD
                    tempString(MAX_ListR) = tempS
                End If
            Next

            'Now order it from smallest to largest
            If MAX_ListR > 0 Then
                ' Exchange sort: position k takes the smallest remaining area, and the diaphragm
                ' index and text are swapped with it so the three arrays stay aligned. It runs
                ' only when there are two or more entries.
                For k = 0 To MAX_ListR - 1
                    For l = k + 1 To MAX_ListR
                        If MyArea(k) > MyArea(l) Then
                            SwapValues(MyArea(k), MyArea(l))
                            SwapValues(MyList(k), MyList(l))
                            SwapValues(tempString(k), tempString(l))
                        End If
                    Next
                Next
                ' nMax is the last index kept, not a count: with five passing entries and nMax =
                ' 2, the three smallest remain, and a negative nMax keeps all. With a single
                ' passing entry this trim is skipped.
                If nMax >= 0 Then
                    MAX_ListR = Min(nMax, MAX_ListR)
                    ReDim Preserve MyList(MAX_ListR), MyArea(MAX_ListR), tempString(MAX_ListR)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds tempListS with one description per slab in SL, in the same format as
        ''' SortWallSlabRedesignList. MyA must have an entry for every slab, and any earlier
        ''' contents of tempListS are discarded.
        ''' </summary>
        Public Sub UpdateSlabsStringTemp(ByRef SL() As Slab, ByRef MyA() As Double, ByRef MyI As ProjectInformation, ByRef IsCircularB As Boolean, ByRef tempListS() As String)
            ReDim tempListS(SL.GetUpperBound(0))
            Dim tempS As String
            For i As Integer = 0 To SL.GetUpperBound(0)
                tempS = ""
                tempS = "Asteel= " & Round(MyA(i), MyI.RoundA) & " " & MyI.UnitA
                tempS = tempS.PadRight(12)
                tempS = tempS & ": Reinforcement= " & Slab_ReturnReinforcementString(SL(i), " ", IsCircularB)
                tempS = tempS & ", Size:  D= " & Round(SL(i).D, 3) & " " & MyI.UnitD & ", B= " & Round(SL(i).Bf, 3) & " " & MyI.UnitD
                tempListS(i) = tempS
            Next
        End Sub

#End Region

    End Class

End Module
