' Helpers that keep design sections consistent with the chosen design codes and prepare them for
' calculation. They clear calculated and reaction state, copy concrete, steel and geotechnical
' factors from GeneralCodeModes into a section's stages and into the global Tiebacks and
' HelicalAnchors arrays, and spawn linked sections, one per soil code case. Other routines build
' support load combinations, size and drive progress bars, create the temporary folders under My
' Documents and toggle stage activation flags. Most routines end in an empty Catch, so an
' exception stops the work wherever the loop had reached and leaves earlier assignments in place.
Imports System.IO
Imports NORNETO.MOD_Caver
Partial Module MOD_DesignSections
    ''' <summary>
    ''' Clears the slope-stability flag on every left stage and, when the right wall is used, on
    ''' every right stage, so slope results are recomputed. If Stages is not allocated, reading its
    ''' bound throws and the empty Catch ends the sub before the right stages are touched.
    ''' </summary>
    Public Sub ResetCalculatedDesignSectionSlope(ByRef DS As DesignSection)
        Try
            For [iS] = 0 To DS.Stages.GetUpperBound(0)
                DS.Stages([iS]).SlopeStabIsCalculated = False
            Next
            If DS.UseRightWall = True Then
                For [iS] = 0 To DS.StagesR.GetUpperBound(0)
                    DS.StagesR([iS]).SlopeStabIsCalculated = False
                Next
            End If
        Catch bug As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inactive stages of a support get Fx, FxEND and FxST set to zero. Because of On Error Resume
    ''' Next, a force array shorter than IsActive only skips the failing assignment, and the loops
    ''' continue.
    ''' </summary>
    Public Sub ResetSupportInactiveReactions(ByRef DS As DesignSection)
        '-----------------------------------------------------------------
        ' reset the reactions for the inactive supports to prevent problems in interpretation
        '-----------------------------------------------------------------
        On Error Resume Next
        If Not DS.Supports Is Nothing Then
            For i = 0 To DS.Supports.GetUpperBound(0)
                For j = 0 To DS.Supports(i).IsActive.GetUpperBound(0)
                    If DS.Supports(i).IsActive(j) = False Then
                        DS.Supports(i).Fx(j) = 0
                        DS.Supports(i).FxEND(j) = 0
                        DS.Supports(i).FxST(j) = 0
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reading the Stages bound only tests that the array exists. If it is missing, the exception
    ''' gives state 2. Otherwise the state is 1 when IsCalculated is set and stays 0 when it is not.
    ''' </summary>
    Public Sub Examine_CalculationStateDesignSection(ByRef DS As DesignSection)
        ' 0 = no exist.. 1 = done.. 2 = error
        Dim bSLOPEinstalled As Integer = 0
        Dim sta_UBOUND, sldone As Integer
        Try
            sta_UBOUND = DS.Stages.GetUpperBound(0)
            If DS.IsCalculated = True Then
                bSLOPEinstalled = 1
            End If
        Catch ex As Exception
            bSLOPEinstalled = 2
        End Try
        DS.CalculationState = bSLOPEinstalled
    End Sub
    ''' <summary>
    ''' Copies concrete and steel code indexes from GeneralCodeModes(GeneralType) onto DS and
    ''' resolves the tieback, helical and geotechnical safety factors. When MakeAllItemsConsistentB
    ''' is set, it writes them into the toe check, every stage and the global tieback and helical
    ''' arrays. PreselectGeoRecommend is ByRef, so a caller that loops over sections is asked to
    ''' choose a skin-resistance recommendation only once.
    ''' </summary>
    Public Sub PassStructuralCodeSettingsToDS(ByRef DS As DesignSection, ByRef GeneralType As Integer, ByRef MakeAllItemsConsistentB As Boolean, ByRef PreselectGeoRecommend As Integer)
        Dim ConcCodeIndex As Integer = 0
        Dim SteelCodeIndexALL As Integer = 0
        Dim SteelCodeIndexULT As Integer = 0
        Dim SteelCodeIndexSERV As Integer = 0
        Dim FSult, FSgeo, FSSteelCodeSrv As Double

        Dim MytiebackFULLSTR As Double = 0.6
        Dim MyhelicalSTR As Double = 0.6
        Dim MyhelicalFSserv As Double = 1.7
        Dim UnitConvertFactorE As Double ' 30000 ksi for steel
        Dim MyAllSTRcontstress As Double = 0.5
        Dim MyUltimateSTR As Double = 2
        Dim MyFSotoe_Classic As Double = 1.5
        'With General Code Settings Window Open
        'assign indexes from code source 
        ConcCodeIndex = GeneralCodeModes(GeneralType).CodeIndex_Wall_CONC
        ' ****** STEEL ****** SELECT code for Others (liner plated, ground anchors, stiff struts)
        SteelCodeIndexSERV = GeneralCodeModes(GeneralType).CodeIndex_SupportALL_STEEL
        SteelCodeIndexULT = GeneralCodeModes(GeneralType).CodeIndex_SupportULT_STEEL
        FSult = GeneralCodeModes(GeneralType).FS_ULT
        MytiebackFULLSTR = SteelCodes(SteelCodeIndexSERV).Rtb

        ' **** Steel Code Index for Wall Steel Section
        SteelCodeIndexALL = GeneralCodeModes(GeneralType).CodeIndex_Wall_STEEL
        FSgeo = GeneralCodeModes(GeneralType).FS_GEO
        MyhelicalFSserv = GeneralCodeModes(GeneralType).FS_ULTservice
        MyFSotoe_Classic = GeneralCodeModes(GeneralType).FS_MinClassicToe

        DS.ConcCodeIndex = ConcCodeIndex
        DS.MySupportConcCodeALL = ConcCodeIndex
        DS.MySupportConcCodeULT = ConcCodeIndex
        DS.MySteelCode = SteelCodeIndexALL
        DS.SteelCodeIndex = SteelCodeIndexALL
        DS.MySupportSteelCodeALL = SteelCodeIndexSERV
        DS.MySupportSteelCodeULT = SteelCodeIndexULT
        ' assign method to design section
        MytiebackFULLSTR = SteelCodes(SteelCodeIndexSERV).Rtb
        ' The high-strength factor comes from the support steel code just stored on DS (the SERV
        ' index). A code mode with Use_CustomFSallSTRtiebacks replaces both steel-code factors
        ' with its own values.
        MyhelicalSTR = SteelCodes(DS.MySupportSteelCodeALL).RtbFULT
        If GeneralCodeModes(GeneralType).Use_CustomFSallSTRtiebacks Then
            MytiebackFULLSTR = GeneralCodeModes(GeneralType).FS_TiebackSTR
            MyhelicalSTR = GeneralCodeModes(GeneralType).FS_TiebackSTRhighstrength
        End If
        ' Factor for helical anchors, floored at 0.5. For example, a tieback factor of 0.6 gives
        ' 0.54, while 0.5 gives 0.45, which is raised to 0.5.
        MyAllSTRcontstress = Math.Max(0.9 * MytiebackFULLSTR, 0.5)
        Dim iR, nR As Integer
        ' ****** GROUND ANCHOR SKIN RESISTANCE
        If GeneralCodeModes(GeneralType).HasFS_GeoCustomRecommendations Then
            If GeneralCodeModes(GeneralType).HasFS_GeoCustomRecommendations Then
                ' A non-negative value from an earlier call is used directly as the index into
                ' FS_GeoRecommend, without a range check.
                If PreselectGeoRecommend >= 0 Then ' list has been already selected
                    nR = PreselectGeoRecommend
                Else
                    Dim mytitle As String
                    Dim myVALUES, myprompt As String
                    ' create a form to select
                    myprompt = "Design code has multiple recommendations for skin resistance of ground anchors, please select one."
                    myVALUES = "Multiple recommendations for skin resistance of ground anchors."
                    nR = GeneralCodeModes(GeneralType).FS_GeoRecommend.GetUpperBound(0)
                    Dim sList(nR) As String
                    For i = 0 To nR
                        ' Each entry is padded with spaces and cut to 15 characters, so the value
                        ' column lines up before the description. "FS.qSkin = " takes 11 of them,
                        ' so a rounded value such as 1.333 is shown as "1.33".
                        sList(i) = "FS.qSkin = " & Math.Round(GeneralCodeModes(GeneralType).FS_GeoRecommend(i), 3) & "                                 "
                        sList(i) = sList(i).Substring(0, 15)
                        sList(i) = sList(i) & ": " & GeneralCodeModes(GeneralType).FS_GeoDescribe(i)
                    Next
                    Dim frmSelect As FRM_OptimizeSlabsSelect = New FRM_OptimizeSlabsSelect(sList, myVALUES, myprompt)
                    ' Any negative MyVAL selects entry 0. The choice is written back through
                    ' PreselectGeoRecommend for later calls.
                    nR = Math.Max(frmSelect.MyVAL, 0)
                    PreselectGeoRecommend = nR
                End If

                ' The chosen recommendation replaces the FS_GEO value read earlier. Without
                ' recommendations, FS_GEO stays in effect.
                FSgeo = GeneralCodeModes(GeneralType).FS_GeoRecommend(nR)
            End If

        End If
        If MakeAllItemsConsistentB = True Then
            Try
                ' DEEP_RED(0), the toe factor and the stage loop share one Try, so a failure here
                ' also skips every stage assignment below.
                DS.DEEP_RED(0).Toe_FS = MyFSotoe_Classic
                ' also assign user department limitations
                If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
                    ' The toe limit is 1 when the project unit system is 1 and 0.5 for any other
                    ' system.
                    DS.DEEP_RED(0).Toe_DL = 1
                Else
                    DS.DEEP_RED(0).Toe_DL = 0.5
                End If
                nR = DS.Stages.GetUpperBound(0)
                For [iS] = 0 To nR
                    DS.Stages([iS]).Use_UserTiebackGEOFS = True
                    DS.Stages([iS]).FS_TiebackGEO = FSgeo
                    DS.Stages([iS]).FS_TiebackSTR = MyhelicalSTR
                    DS.Stages([iS]).UseWallFS = True
                    ' The wall factor starts at the code mode's FS_ULTservice. It is replaced by
                    ' FS_ULT when the stage's soil code case has UseWallFS set.
                    DS.Stages([iS]).FS_STR_Wall = MyhelicalFSserv


                    If DS.Stages([iS]).SoilCode_Use = True Then
                        Dim SoilMode, soilcase As Integer
                        SoilMode = DS.Stages([iS]).SoilCode_Index
                        soilcase = DS.Stages([iS]).SoilCode_Case
                        If SoilCodes(SoilMode).S(soilcase).UseWallFS = True Then DS.Stages([iS]).FS_STR_Wall = FSult
                    End If

                    ' StagesR is indexed with the left-stage bound, so it needs at least as many
                    ' entries as Stages. Otherwise the Catch ends the loop at that stage. Each
                    ' right stage copies the wall factor already chosen for the left stage at the
                    ' same index.
                    If DS.UseRightWall = True Then
                        DS.StagesR([iS]).Use_UserTiebackGEOFS = True
                        DS.StagesR([iS]).FS_TiebackGEO = FSgeo
                        DS.StagesR([iS]).FS_TiebackSTR = MyhelicalSTR
                        DS.StagesR([iS]).UseWallFS = True
                        DS.StagesR([iS]).FS_STR_Wall = DS.Stages([iS]).FS_STR_Wall
                    End If

                Next
            Catch bug As Exception


            End Try
            Dim HighstressLimit As Double
            HighstressLimit = 120
            ' The limit of 120 is scaled by the ratio of E in unit table 0 to E in the project's
            ' table (UnitSystem - 1), which puts it in the project's units. With UnitSystem = 1,
            ' the ratio is 1 and the limit stays 120.
            HighstressLimit *= UnitConvert(0).E / UnitConvert(DS.ProjectInfo.UnitSystem - 1).E
            Try
                For i = 0 To Tiebacks.GetUpperBound(0)
                    ' Every entry of the global Tiebacks array is updated, not only those used by
                    ' this section. Tiebacks with Fy above the limit take the high-strength factor
                    ' as AllSTR.
                    Tiebacks(i).FSgeo = FSgeo
                    Tiebacks(i).AllSTR = MytiebackFULLSTR
                    If Tiebacks(i).Fy > HighstressLimit Then Tiebacks(i).AllSTR = MyhelicalSTR
                    ' Fmax uses the ULT support steel code's Rtb. Fall uses MytiebackFULLSTR even
                    ' where AllSTR was switched to the high-strength factor. Both are rounded to 2
                    ' decimals.
                    Tiebacks(i).Fmax = Math.Round(MOD_Tiebacks.TiebackFmax(Tiebacks(i), DS.ProjectInfo, SteelCodes(DS.MySupportSteelCodeULT).Rtb), 2)
                    Tiebacks(i).Fall = Math.Round(MOD_Tiebacks.TiebackFmax(Tiebacks(i), DS.ProjectInfo, MytiebackFULLSTR), 2)
                Next
            Catch bug As Exception
            End Try
            Try ''- 04/06/2016 : spiral capacity rule
                ' Helical anchors get the resolved geotechnical factor and the floored factor from
                ' above, not the tieback factors.
                For i = 0 To HelicalAnchors.GetUpperBound(0)
                    HelicalAnchors(i).MyTB.FSgeo = FSgeo
                    HelicalAnchors(i).MyTB.AllSTR = MyAllSTRcontstress
                Next
            Catch bug As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Adds one linked copy of section nDES for each case of soil code CodeIndex and applies that
    ''' case to the copy. A section that is itself linked triggers a warning, then a throw into the
    ''' empty Catch, so nothing is added. Sections are added through the global DesignSections while
    ''' the DS argument is used for indexing, so both must refer to the same array.
    ''' </summary>
    Public Sub GenerateAllSoilCodeCases(ByRef DS() As DesignSection, ByRef nDES As Integer, ByRef CodeIndex As Integer)
        Dim iCode, qDESind, NCases, CODE_USED As Integer
        Dim myFirstName, ProbText As String
        Dim nDScheck As Integer = nDES
        Try
            If DS(nDES).LinkToDesignSection = True Then
                ProbText = "Section is linked to design section " & DS(nDES).LinkIndex & ":" & DS(DS(nDES).LinkIndex).Name & vbCrLf
                ProbText += "Please select a non-linked section to perform this operation."
                MsgBox(ProbText, MsgBoxStyle.OkOnly, "Warning: Cannot Perform Operation")
                Throw New System.Exception
            End If
            NCases = SoilCodes(CodeIndex).S.GetUpperBound(0)
            ' <<<<<- Flag: Code Mode- Case Condition (now calls)
            For iCode = 0 To NCases

                ' The copy for case iCode is addressed as nDES + 1 + iCode. For example, with nDES
                ' = 2 and three cases, sections 3, 4 and 5 get the cases, each named "2: <code>:
                ' <case>" and linked back to section 2.
                qDESind = nDES + 1 + iCode
                ADD_DesignSection(DesignSections, nDES, True) ' fixed 02/28/2017 (nDES is set back to original value, so use nDES once)
                ' nDES is passed ByRef to the calls, so it is restored after each one. The name,
                ' link index and next iteration must all use the original section index.
                nDES = nDScheck
                AnalisysCodeSelection(CodeIndex, iCode, 6, True, False, qDESind)
                nDES = nDScheck
                DS(qDESind).Name = nDES & ": " & SoilCodes(CodeIndex).Name & ": " & SoilCodes(CodeIndex).S(iCode).Name
                DS(qDESind).BoringIndex = DS(qDESind).BoringIndex
                DS(qDESind).LinkToDesignSection = True
                DS(qDESind).LinkIndex = nDES
            Next

        Catch bug As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the relevant service concrete code only when all of these hold: ConcCodeIndex1 has a
    ''' relevant opposite code and is not allowable; under multiple codes, case 0 of the user soil
    ''' code is a service case; and no stage uses a soil code with index above 0. Each failed check
    ''' throws into the empty Catch, which returns ConcCodeIndex1 unchanged. Stages(0) must exist,
    ''' or the result is also unchanged.
    ''' </summary>
    Public Function ExamineIfServiceConcreteCodeCanBeApplied(ByRef DS As DesignSection, ByRef ConcCodeIndex1 As Integer, ByRef UserCodeIndex1 As Integer) As Integer
        Dim OutputCode As Integer = ConcCodeIndex1
        Dim IsUnassigned As Boolean = False
        Dim DescodeHasService As Boolean
        Dim ServCodeIndex As Integer = -1
        Dim st As Integer
        Try
            If ConcreteCodes(ConcCodeIndex1).HasRelevantOppositeCode And
                ConcreteCodes(ConcCodeIndex1).IsAllowable = False Then
                ServCodeIndex = ConcreteCodes(ConcCodeIndex1).RelevantCodeIndex
            Else
                Throw New System.Exception
            End If
            If DS.Stages(0).UseMultipleCodes Then
                If UserSoilCodes(UserCodeIndex1).S(0).IsService Then
                    If Not ServCodeIndex < 0 Then

                    End If
                Else
                    Throw New System.Exception
                End If
            End If
            For st = 0 To DS.Stages.GetUpperBound(0)
                ' A single stage using a soil code with index above 0 is enough to keep the
                ' original concrete code.
                If DS.Stages(st).SoilCode_Use And DS.Stages(st).SoilCode_Index > 0 Then
                    IsUnassigned = False
                    Throw New System.Exception
                End If
            Next

            ' ******* could potentially replace 28-classic with 29 *******
            IsUnassigned = True
            OutputCode = ServCodeIndex
        Catch bug As Exception
        End Try
        Return OutputCode
    End Function
    ''' <summary>
    ''' Type picks the source of the behavior: 0 reads Tiebacks, 1 and 2 both read Struts, 4 is
    ''' rigid, 5 depends on SpringIsElastoplasticB. Any other Type, or an index outside the arrays,
    ''' returns "N/A".
    ''' </summary>
    Public Function GetSupportBehaviorString(ByRef Type As Integer, ByRef MyIndex As Integer, ByRef Windex As Integer, ByRef WindexEnd As Integer, ByRef SpringIsElastoplasticB As Boolean) As String
        ' This function gets information on support behavior
        Dim myString As String = "N/A"
        Try
            Select Case Type
                Case 0  ' from tieback bahavior
                    If Tiebacks(MyIndex).UseWire Then
                        myString = "Linear elastic"
                    Else
                        myString = "Linear elastic-perfectly plastic"
                    End If
                Case 1
                    If Struts(MyIndex).ModelAsElastic Then
                        myString = "Linear elastic"
                    Else
                        myString = "Linear elastic-perfectly plastic"
                    End If
                Case 2
                    If Struts(MyIndex).ModelAsElastic Then
                        myString = "Linear elastic"
                    Else
                        myString = "Linear elastic-perfectly plastic"
                    End If
                Case 3
                    ' When WindexEnd is negative the support is elastic-plastic. When both wall
                    ' indexes are set and differ, for example 0 and 1, it is linear elastic. Equal
                    ' indexes, such as 0 and 0, or a negative Windex with WindexEnd set, keep
                    ' "N/A".
                    If WindexEnd < 0 Then
                        myString = "Linear elastic-perfectly plastic"
                    End If
                    If WindexEnd >= 0 And Windex >= 0 Then
                        If Not Windex = WindexEnd Then
                            myString = "Linear elastic"
                        End If
                    End If

                Case 4
                    myString = "Fixed reaction (Rigid)"
                Case 5
                    If SpringIsElastoplasticB = False Then
                        myString = "Linear elastic spring"
                    Else
                        myString = "Elastoplastic spring"
                    End If

            End Select
        Catch bug As Exception
        End Try
        Return myString
    End Function
    ''' <summary>
    ''' Builds the temporary folder tree under My Documents plus TemporaryFilesDirectory and creates
    ''' any missing folder. It then publishes the paths to the module-level globals at the end. When
    ''' WriteTemporaryFilesInMyDocuments is false it exits before touching the globals. Any error
    ''' shows a message box, and the globals keep their earlier values.
    ''' </summary>
    Public Sub ExamineTemporaryFileDirectory()
        Dim ParatieDirectory, CaverTempFiles, SteelWorldFilesDirectory, COPYFILE, ParatieTempName As String
        Dim CaverTempName, SteelTempName, CopyFileName, ScratchFilesDirectory, ScratchTempName, BackupFilesDirectory As String
        Dim ImportCPTdirectory As String
        ParatieTempName = "Paratie\"
        CaverTempName = "Concrete\"
        SteelTempName = "Steel\"
        BackupFilesDirectory = "Backup\"
        ScratchTempName = "ScratchFiles\"
        ImportCPTdirectory = "ImportCPT\"
        Try
            CopyFileName = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString
            ' Path parts are joined by plain concatenation, so every fixed folder name carries its
            ' own trailing backslash.
            CopyFileName &= "\"
            ParatieDirectory = CopyFileName
            If WriteTemporaryFilesInMyDocuments = False Then
                Exit Sub
            End If
            CaverTempFiles = CopyFileName
            CaverTempFiles &= TemporaryFilesDirectory

            ParatieTempName = CaverTempFiles & ParatieTempName

            CaverTempName = CaverTempFiles & CaverTempName
            SteelTempName = CaverTempFiles & SteelTempName
            BackupFilesDirectory = CaverTempFiles & BackupFilesDirectory
            ScratchFilesDirectory = CaverTempFiles & ScratchTempName
            ImportCPTdirectory = CaverTempFiles & ImportCPTdirectory
            If Not My.Computer.FileSystem.DirectoryExists(CaverTempFiles) Then
                My.Computer.FileSystem.CreateDirectory(CaverTempFiles)
                CopyFileName = ParatieDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(ParatieTempName) Then
                My.Computer.FileSystem.CreateDirectory(ParatieTempName)
                CopyFileName = ParatieDirectory
            End If
            ' may 09, add default finp.txt file for text calculation
            Try
                COPYFILE = ParentDirectory & "TempFiles\" & "finp.txt"
                ' CopyFile without overwrite throws when the target exists. The inner Catch
                ' therefore keeps an existing finp.txt, and a missing source does not stop folder
                ' creation.
                My.Computer.FileSystem.CopyFile(COPYFILE, ParatieTempName & "\finp.txt")
            Catch bug As Exception
            End Try
            If Not My.Computer.FileSystem.DirectoryExists(CaverTempName) Then
                My.Computer.FileSystem.CreateDirectory(CaverTempName)
                CopyFileName = ParatieDirectory
            End If

            If Not My.Computer.FileSystem.DirectoryExists(SteelTempName) Then
                My.Computer.FileSystem.CreateDirectory(SteelTempName)
                CopyFileName = ParatieDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(BackupFilesDirectory) Then
                My.Computer.FileSystem.CreateDirectory(BackupFilesDirectory)
                CopyFileName = ParatieDirectory
            End If

            If Not My.Computer.FileSystem.DirectoryExists(ScratchFilesDirectory) Then
                My.Computer.FileSystem.CreateDirectory(ScratchFilesDirectory)
                ' The scratch destination is set whether the folder was just created or already
                ' existed.
                MyScratch.DestinationFolder = ScratchFilesDirectory
                CopyFileName = ParatieDirectory
            Else
                MyScratch.DestinationFolder = ScratchFilesDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(ImportCPTdirectory) Then
                My.Computer.FileSystem.CreateDirectory(ImportCPTdirectory)
                CopyFileName = ParatieDirectory
            Else
                ' cept is per project "copy"
            End If


            ' SAVE permanent string values
            SteelWorldTempFiles = SteelTempName
            CaverTempFilesDirectory = CaverTempName
            PARATIE_TemporaryDirectory = ParatieTempName ' &"\" no longer has "\"
            BackUp_Directory = BackupFilesDirectory
            MOD_ImportCPT.ImportCPTdirectory = ImportCPTdirectory


        Catch bug As Exception
            MsgBox("Error with temporary directory" & vbCrLf & bug.ToString, MsgBoxStyle.OkOnly, "DeepXcav: Error")
        End Try

    End Sub
    ''' <summary>
    ''' Sums progress steps for every section when DS_Index is negative, or for that one section
    ''' otherwise. A section with a conventional wall adds its stage count, counted twice when the
    ''' right wall is used; a section using springs adds 8 more. For example, a conventional 5-stage
    ''' section with a right wall (10) and a springs-only section (8) give BarMaxValue 18 with
    ''' increment 1.
    ''' </summary>
    Public Sub DetermineProgressBarValue(ByRef DS() As DesignSection, ByRef DS_Index As Integer, ByRef BarIncrement As Double, ByRef BarMaxValue As Integer, ByRef StandardizeTo100 As Boolean)
        ' DS_index = -1 All else a specific value
        Dim i, CaseCount, UBDS, j, SLOPEDONE, NextSt As Integer
        Dim SubTotal As Integer = 0
        Try

            If DS_Index < 0 Then
                CaseCount = 0
                UBDS = DS.GetUpperBound(0)
            ElseIf Not DS_Index < 0 Then
                CaseCount = DS_Index
                UBDS = DS_Index
            End If

            For i = CaseCount To UBDS
                ' do not include non-conventional walls
                If DS(i).Stages(0).UseConventional = True Then
                    NextSt = DS(i).Stages.GetUpperBound(0) + 1
                    SubTotal += NextSt ' add for each stage
                    If DS(i).UseRightWall = True Then
                        ' The right wall is counted with the left Stages bound, not with StagesR.
                        NextSt = DS(i).Stages.GetUpperBound(0) + 1
                        SubTotal += NextSt ' add for each stage
                    End If
                End If
                If DS(i).Stages(0).UseSprings Then
                    SubTotal += 8
                End If


            Next
            BarMaxValue = SubTotal
            BarIncrement = 1
            ' With standardizing, the maximum becomes 100 and the increment becomes 0.01.
            If StandardizeTo100 = True Then
                BarMaxValue = 100
                BarIncrement *= 0.01
            End If
        Catch bug As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A value outside the bar's Minimum to Maximum range makes ProgressBar.Value throw; the Catch
    ''' leaves the bar unchanged. Refresh and DoEvents repaint it during long calculations, but
    ''' DoEvents also processes pending UI events, so callers can be re-entered.
    ''' </summary>
    Public Sub UpdateProgressBar(ByRef PBAR As ProgressBar, ByRef VAL As Integer)
        Try
            PBAR.Value = VAL
            PBAR.Invalidate()
            PBAR.Refresh()
            Application.DoEvents()
        Catch bug As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each call resizes the six arrays to 9 entries (0 to 8), which clears them. VY1, MYY1 and MT1
    ''' always stay zero. An inactive support leaves all combinations at zero.
    ''' </summary>
    Public Sub DetermineSlabSupportCombinations(ByRef SP As Support, ByRef iST As Integer, ByRef NA1() As Double, ByRef VX1() As Double, ByRef VY1() As Double, ByRef MX1() As Double, ByRef MYY1() As Double, ByRef MT1() As Double, ByRef ConvM As Double, ByRef ConvF As Double)
        Dim nLoadComb As Integer = 8
        If SP.uBottom(iST) > 0 Then
        End If
        ReDim NA1(nLoadComb) : ReDim VX1(nLoadComb) : ReDim VY1(nLoadComb) : ReDim MX1(nLoadComb) : ReDim MYY1(nLoadComb) : ReDim MT1(nLoadComb)
        If SP.IsActive(iST) Then

            Dim i As Integer = 0

            ' if user puts in nan in interaction, then reset to zero
            If Double.IsNaN(SP.MCFactored(iST)) Then
                ' A NaN top moment is zeroed in the support itself, since SP is passed ByRef.
                SP.MCFactored(iST) = 0
            End If
            ' ********** TOP
            NA1(i) = 0.0 : MX1(i) = SP.MCFactored(iST) * ConvM : VX1(i) = 0.0
            i += 1
            NA1(i) = SP.Fx(iST) * ConvF : MX1(i) = SP.MCFactored(iST) * ConvM : VX1(i) = 0.0
            i += 1
            NA1(i) = SP.Fx(iST) * SP.FS_ULT(iST) * ConvF : MX1(i) = SP.MCFactored(iST) * ConvM : VX1(i) = 0.0

            ' *********  LEFT
            i += 1
            NA1(i) = 0.0 : MX1(i) = SP.MLfactored(iST) * ConvM : VX1(i) = SP.VLfactored(iST) * ConvF
            i += 1
            NA1(i) = SP.Fx(iST) * ConvF : MX1(i) = SP.MLfactored(iST) * ConvM : VX1(i) = SP.VLfactored(iST) * ConvF
            i += 1
            NA1(i) = SP.Fx(iST) * SP.FS_ULT(iST) * ConvF : MX1(i) = SP.MLfactored(iST) * ConvM : VX1(i) = SP.VLfactored(iST) * ConvF
            ' *********  RIGHT
            i += 1
            NA1(i) = 0.0 : MX1(i) = SP.MRfactored(iST) * ConvM : VX1(i) = SP.VRfactored(iST) * ConvF
            i += 1
            NA1(i) = SP.Fx(iST) * ConvF : MX1(i) = SP.MRfactored(iST) * ConvM : VX1(i) = SP.VRfactored(iST) * ConvF
            i += 1
            NA1(i) = SP.Fx(iST) * SP.FS_ULT(iST) * ConvF : MX1(i) = SP.MRfactored(iST) * ConvM : VX1(i) = SP.VRfactored(iST) * ConvF

            If SP.uBottom(iST) > 0 Then
            End If
        Else

        End If


    End Sub
    ''' <summary>
    ''' Ratio of the (P, M) vector length to the (Pult, Mult) vector length. For example, P = 30 and
    ''' M = 40 give 50; Pult = 60 and Mult = 80 give 100; the ratio is 0.5. Double division does not
    ''' throw, so zero ultimates yield Infinity or NaN, not 100.
    ''' </summary>
    Public Function CombinedCheckMP(ByRef Paxial As Double, ByRef MxCurrent As Double, ByRef PultComb As Double, ByRef MultComb As Double) As Double
        Dim outputval ' maximum of 1 is (if less than 1)
        Try

            outputval = Math.Sqrt(Paxial ^ 2 + MxCurrent ^ 2) / Math.Sqrt(PultComb ^ 2 + MultComb ^ 2)
        Catch bug As Exception
            outputval = 100
        End Try
        Return outputval
    End Function
    ''' <summary>
    ''' Deletes every support, line load, surcharge, prescribed load, moment load and wall element
    ''' tied to wall index 1. Each delete resizes the array, so after one delete the GoTo restarts
    ''' the scan with a fresh bound. A block ends when a pass finds nothing, or when the array is
    ''' missing and the Catch moves on to the next block. For example, supports on walls 0, 1, 0, 1
    ''' lose index 3, then index 1, and the third pass finds none.
    ''' </summary>
    Public Sub RemoveSecondWallItems(ByRef DS As DesignSection, ByRef nDES As Integer)
        Dim y, NLOADS As Integer
L1:
        Try
            NLOADS = DS.Supports.GetUpperBound(0)
            For y = NLOADS To 0 Step -1
                ' A support is removed if either its start or its end is on wall 1.
                If DS.Supports(y).WallIndexEnd = 1 Or DS.Supports(y).WallIndex = 1 Then
                    Erase_Support(y, DS.Supports, DS, True)
                    GoTo L1
                End If
            Next
        Catch bug As Exception

        End Try
L2:
        Try
            NLOADS = DS.LineLoads.GetUpperBound(0)
            For y = NLOADS To 0 Step -1
                ' Line loads and surcharges must also be flagged as on a wall; a load with
                ' WallIndex 1 but not on a wall is kept.
                If DS.LineLoads(y).IsOnWall = True And DS.LineLoads(y).WallIndex = 1 Then
                    Erase_LineLoad(y, DS.LineLoads)
                    GoTo L2
                End If
            Next
        Catch bug As Exception

        End Try
L3:
        Try
            NLOADS = DS.Surcharges.GetUpperBound(0)
            For y = NLOADS To 0 Step -1
                If DS.Surcharges(y).IsOnWall = True And DS.Surcharges(y).WallIndex = 1 Then
                    Erase_Surcharge(y, DS.Surcharges)
                    GoTo L3
                End If
            Next
        Catch bug As Exception

        End Try
L4:
        Try
            NLOADS = DS.PrescribedLoads.GetUpperBound(0)
            For y = NLOADS To 0 Step -1
                If DS.PrescribedLoads(y).WallIndex = 1 Then
                    Delete_PrescribedLoad(DS.PrescribedLoads, y)
                    GoTo L4
                End If
            Next
        Catch bug As Exception

        End Try
L5:
        Try
            NLOADS = DS.MomentLoads.GetUpperBound(0)
            For y = NLOADS To 0 Step -1
                If DS.MomentLoads(y).WallIndex = 1 Then
                    DS.MomentLoads(y).DeleteMomentLoad(DS.MomentLoads, y)
                    GoTo L5
                End If
            Next
        Catch bug As Exception

        End Try
L6:
        Try
            NLOADS = DS.WallElements.GetUpperBound(0)
            For y = NLOADS To 0 Step -1
                If DS.WallElements(y).WallIndex = 1 Then
                    DeleteWallElement(DS.WallElements, y, DS, nDES)
                    GoTo L6
                End If
            Next
        Catch bug As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the selected curve arrays from sender by late binding and interpolates Y at MyXval.
    ''' Only on success does it set MyYval, rounded to RoundDigits. The text box receives the
    ''' unrounded value. On failure or an exception, both are left unchanged.
    ''' </summary>
    Public Sub InterpolateValuesFromCorrelationControl(ByRef sender As Object, ByRef MyXval As Double, ByRef MyYval As Double, ByRef TXT As Object, RoundDigits As Integer)
        Dim myX(), myY() As Double
        Dim iLEFT As Boolean
        Dim MYYmod As Double
        Try
            myX = sender.selectedCurveXValues
            myY = sender.selectedCurveYValues
            iLEFT = Find_VALatX(myX, myY, MyXval, MYYmod, 0)
            If iLEFT Then
                MyYval = Math.Round(MYYmod, RoundDigits)
                TXT.Text = MYYmod
            End If
        Catch bugd As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sets IsActive on sender (late bound) over a stage range chosen by MyMenuTag. The range end
    ''' NS is clamped to the lower of nST and the IsActive bound, but iST is not clamped. An index
    ''' past the bound throws, and flags set before it stay set. For example, tag 4 with iST = 2 and
    ''' NS = 5 activates stages 2 through 5. Tag 3 or an unknown tag changes nothing.
    ''' </summary>
    Public Sub HandleItemActivationByIntegerCode(ByRef sender As Object, ByRef iST As Integer, ByRef nST As Integer, ByRef MyMenuTag As Integer)
        Dim NS As Integer
        Dim X, st, EnSt As Integer
        Dim ToggleVal As Boolean = False
        Dim MakeChange As Boolean = False
        Try
            NS = CInt(CType(sender, Object).IsActive.GetUpperBound(0))
            NS = Math.Min(nST, NS)
            Select Case MyMenuTag
                Case 1 ' Activate Stage I% only
                    st = iST
                    EnSt = iST
                    ToggleVal = True
                    MakeChange = True
                Case 2 ' DisActivate Stage I% only
                    st = iST
                    EnSt = iST
                    ToggleVal = False
                    MakeChange = True
                Case 3 ' do nothing

                Case 4 ' Activate All after Stage I% (inclusive)
                    st = iST
                    EnSt = NS
                    ToggleVal = True
                    MakeChange = True
                Case 5 ' DisActivate All after Stage I% (inclusive)
                    st = iST
                    EnSt = NS
                    ToggleVal = False
                    MakeChange = True

                Case 6 ' Activate All up to and including Stage I%
                    st = 0
                    EnSt = iST
                    ToggleVal = True
                    MakeChange = True
                Case 7 ' DisActivate All up to and including Stage I%
                    st = 0
                    EnSt = iST
                    ToggleVal = False
                    MakeChange = True
                Case 8 ' Activate All stages
                    st = 0
                    EnSt = NS
                    ToggleVal = True
                    MakeChange = True
                Case 9 ' DisActivate All stages
                    st = 0
                    EnSt = NS
                    ToggleVal = False
                    MakeChange = True
            End Select
            If MakeChange = True Then
                For X = st To EnSt
                    CType(sender, Object).IsActive(X) = ToggleVal
                Next
            End If

        Catch bugsub As Exception

        End Try
    End Sub


End Module
