' Builds the input files for caver.exe for one wall of a design section, runs it, and reads its
' ratio results back into the wall. GenerateFiles_DesignSectionOneWall drives the work. It always
' writes the load action (.ACT) file. For a reinforced concrete wall it also writes the command
' (.CIN) file from SetOneWallCaverFile and starts the executable when UseCaverEXE is set. It then
' reads the results and applies per-stage factors, shear checks and crack checks. The Include*
' functions emit the element-range blocks, numbering each stage's elements in its own block of
' 1000. All files share the folder tempFile and the base name Jobname.
Option Strict Off
Option Explicit On
Imports NORNETO.ModMain
Imports DeepExCloud
Partial Module MOD_Caver
    Partial Public Class CaverConcrete


        Public Sub GenerateFiles_DesignSectionOneWall(ByRef DS As DesignSection, ByRef iW As Integer, ByRef MCONC() As StructuralMaterial, ByRef MREB() As StructuralMaterial, ByRef CC As MOD_Concrete.ConcreteCode, ByVal tempFile As String, ByVal DSindex As Integer, ByVal Jobname As String, ByRef UserSoilCodeIndex1 As Integer) 'iW -> active wall of the design section

            ' Wname, e.g. "W0" for wall 0, names the section in the command file and is the target
            ' of its arma line.
            Dim Wname As String = "W" & iW

            Dim CaverPath As String

            CaverPath = ParentDirectory
            ' Plain concatenation, so ParentDirectory must already end with a path separator for
            ' this to form a valid executable path.
            CaverPath = CaverPath + "cavr\caver.exe"
            Dim FName As String
            ' FName accumulates the whole .ACT text, starting with this header line.
            FName = "* LOAD ACTION FILE FOR WALL " & iW & "OF DESIGN SECTION " & DS.Name & vbCrLf


            Dim B As Boolean
            Dim Tc As Boolean
            Dim Sc As Double

            Dim Fs() As Double  'one factor per stage
            Dim ST As Integer

            Dim SOILc As General_SoilCode
            SOILc.S = New SoilCodeCase(0) {}
            Dim Temp As String
            ' B tells whether the wall has a reinforced concrete member; only then are loads
            ' prescribed, a command file written and the checker started.
            B = WallUsesRConcrete(DS.MyWall(iW), Tc, Sc, DS.ProjectInfo)
            If B = True Then
                DeleteJobnameFiles(tempFile, Jobname)
                ReDim Fs(DS.Stages.GetUpperBound(0))
                ' Single-code case: the soil code for each stage is fetched into SOILc by
                ' Return_TempUserCode.
                If DS.Stages(0).UseMultipleCodes = False Then
                    For ST = 0 To DS.Stages.GetUpperBound(0) ' for each stage
                        Fs(ST) = 1.0#
                        Temp = ""
                        ' Factors apply only to non-allowable codes; with allowable codes every
                        ' stage keeps Fs = 1 and no note is written.
                        If CC.IsAllowable = False Then
                            If DS.Stages(ST).UseWallFS Then
                                Fs(ST) = DS.Stages(ST).FS_STR_Wall
                                Temp = "*Stage: " & ST & " User specified FS for ultimate walls : Wall loads multiplied by FS= " & Fs(ST) & " in action file for ratio check." & vbCrLf
                            End If
                            ' The soil code setting is checked after the stage setting, so it
                            ' overrides it. Temp is reassigned, so only the note for the winning
                            ' factor is written: stage FS 1.3 with soil F_Wall 1.35 gives Fs =
                            ' 1.35 and one note.
                            Return_TempUserCode(ST, DS, UserSoilCodeIndex1, SOILc)
                            If SOILc.S(0).UseWallFS Then
                                Fs(ST) = SOILc.S(0).F_Wall
                                Temp = "*Stage: " & ST & " Design Approach setting controls wall loads multiplied by FS= " & Fs(ST) & " in action file for ratio check." & vbCrLf
                            End If
                            If Temp <> "" Then FName = FName & Temp
                        End If
                    Next ST
                Else

                    ' Clamp before indexing UserSoilCodes; the parameter is ByRef, so the caller
                    ' also sees 0 afterwards.
                    If UserSoilCodeIndex1 < 0 Then UserSoilCodeIndex1 = 0

                    For ST = 0 To DS.Stages.GetUpperBound(0) ' for each stage
                        Fs(ST) = 1.0#
                        Temp = ""
                        If CC.IsAllowable = False Then
                            If DS.Stages(ST).UseWallFS Then
                                Fs(ST) = DS.Stages(ST).FS_STR_Wall
                                Temp = "*Stage: " & ST & " User specified FS for ultimate walls : Wall loads multiplied by FS= " & Fs(ST) & " in action file for ratio check." & vbCrLf
                            End If
                            Return_TempUserCode(ST, DS, UserSoilCodeIndex1, SOILc)
                            ' In this branch the soil factor comes from the UserSoilCodes entry at
                            ' UserSoilCodeIndex1, the same entry for every stage, rather than from
                            ' SOILc.
                            If UserSoilCodes(UserSoilCodeIndex1).S(0).UseWallFS Then
                                Fs(ST) = UserSoilCodes(UserSoilCodeIndex1).S(0).F_Wall
                                Temp = "*Stage: " & ST & " User Design Approach (" & UserSoilCodeIndex1 & ") setting controls wall loads multiplied by FS= " & Fs(ST) & " in action file for ratio check." & vbCrLf
                            End If
                            If Temp <> "" Then FName = FName & Temp
                        End If

                    Next ST
                End If
                ' The per-stage factors are passed along with the wall results, matching the notes
                ' written above.
                FName = FName & PassWallResultsToActFile(DS.MyWall(iW), iW, True, DS.ProjectInfo.UnitSystem, Fs)
            Else
                ' A non-concrete wall still gets an all-ones factor array, since Fs is indexed
                ' later without regard to B.
                ReDim Fs(DS.Stages.GetUpperBound(0))
                For ST = 0 To DS.Stages.GetUpperBound(0) : Fs(ST) = 1.0# : Next ST
                FName = FName & "* WALL " & iW & " DOES NOT HAVE A REINFORCED CONCRETE MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbCrLf
            End If

            ' The .ACT file is written in both cases, so for a non-concrete wall it holds only the
            ' header and the note.
            FileOpen(25, tempFile & Jobname & ".ACT", OpenMode.Output)
            PrintLine(25, FName)
            FileClose(25)

            ' Without a concrete member no command file is written and the checker is not started;
            ' control jumps straight to reading results.
            If B = False Then GoTo AfterRAT

            ' The command text names Jobname.act, .ces and .rat without a folder, which is why the
            ' current directory is switched to tempFile next.
            FName = SetOneWallCaverFile(DS, iW, tempFile, Wname, CC, Jobname)
            FileOpen(25, tempFile & Jobname & ".CIN", OpenMode.Output)
            PrintLine(25, FName)
            FileClose(25)

            ' This changes the process-wide current directory; the same value becomes the
            ' checker's working directory below.
            My.Computer.FileSystem.CurrentDirectory = tempFile
            If UseCaverEXE = False Then GoTo usedll

            ' Passed unchanged as the last command-line argument.
            Dim ss As String = "1234567890123456"

            Dim CaverProc As New System.Diagnostics.Process

            CaverProc.StartInfo.FileName = CaverPath
            CaverProc.StartInfo.UseShellExecute = False
            CaverProc.StartInfo.Arguments = Jobname & " -b 128 " & ss
            CaverProc.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory

            CaverProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            CaverProc.StartInfo.RedirectStandardInput = True
            CaverProc.StartInfo.RedirectStandardOutput = True

            Try
                CaverProc.Start()
                CaverProc.BeginOutputReadLine() ' drains the redirected output so the checker cannot block on a full pipe
                ' WaitForExit returns after at most 70 s. On a timeout the checker is stopped and
                ' the code goes on to read whatever .RAT output exists.
                If CaverProc.WaitForExit(70000) = False Then 'waits for exit
                    Try
                        CaverProc.Kill()
                        CaverProc.WaitForExit()
                    Catch
                    End Try
                End If
            Catch CaverProcErr As Exception
                ' When the process cannot start, the method returns here, so nothing is read into
                ' the wall; the Finally block still disposes the process object.
                MessageBox.Show("Could not start process" & CaverProcErr.ToString)
                Exit Sub
            Finally
                CaverProc.Dispose()
            End Try


            GoTo AfterRAT

' Reached when UseCaverEXE is off; this block only shows an optional debug message with the job
' path, then falls through to reading results.
usedll:
            Try
                Dim FileNamej As String = tempFile & Jobname
                If ShowDebugMsg = True Then
                    FName = "Caver file for GenerateFiles_DesignSectionOneWall, dll: " & vbCrLf
                    FName &= FileNamej
                    MsgBox(FName, , "Note: Debug Message")
                End If
            Catch Err As Exception
                MsgBox(Err.ToString, , "ERROR: Error with Caver.Dll")
                Exit Sub
            End Try

AfterRAT:


            ' Reading starts here on every path that does not exit early, whether or not the
            ' checker ran in this call.
            ReadSlabResults(DS.MyWall(iW).Diaphragm(0), tempFile, Jobname, DS.ProjectInfo.UnitSystem)
            WallAllowableMoments_STRChecksAllStages(DS.MyWall(iW))
            ' Wall 0 takes its factors from DS.Stages and wall 1 from DS.StagesR; for any other iW
            ' no capacity is divided. These factors are set whatever CC.IsAllowable is and always
            ' read SOILc. Fs is sized from DS.Stages, so the wall 1 loop relies on StagesR having
            ' no more stages than Stages.
            Select Case iW
                Case 0
                    For ST = 0 To DS.Stages.GetUpperBound(0)
                        If DS.MyWall(iW).IsActive(ST) = True Then
                            Fs(ST) = 1.0#
                            If DS.Stages(ST).UseWallFS And DS.Stages(ST).FS_STR_Wall <> 1.0# Then Fs(ST) = DS.Stages(ST).FS_STR_Wall
                            Return_TempUserCode(ST, DS, UserSoilCodeIndex1, SOILc)
                            If SOILc.S(0).UseWallFS = True Then Fs(ST) = SOILc.S(0).F_Wall
                            ' Capacities are touched only when the stage factor differs from 1.
                            If Fs(ST) <> 1.0# Then
                                Mcap_DIVIDE(ST, DS.MyWall(iW), Fs(ST))
                                Vcap_DIVIDE(ST, DS.MyWall(iW), Fs(ST))
                            End If

                        End If
                    Next ST
                Case 1
                    For ST = 0 To DS.StagesR.GetUpperBound(0)
                        If DS.MyWall(iW).IsActive(ST) = True Then
                            Fs(ST) = 1.0#
                            If DS.StagesR(ST).UseWallFS And DS.StagesR(ST).FS_STR_Wall <> 1.0# Then Fs(ST) = DS.StagesR(ST).FS_STR_Wall
                            Return_TempUserCode(ST, DS, UserSoilCodeIndex1, SOILc)
                            If SOILc.S(0).UseWallFS = True Then Fs(ST) = SOILc.S(0).F_Wall
                            If Fs(ST) <> 1.0# Then
                                Mcap_DIVIDE(ST, DS.MyWall(iW), Fs(ST))
                                Vcap_DIVIDE(ST, DS.MyWall(iW), Fs(ST))
                            End If
                        End If
                    Next ST
            End Select

            Dim ShearSc As Double
            Dim CHK4shear As Boolean = True
            Dim CHKseismic As Boolean = False
            Dim CHKshearreq As Boolean = True
            'FOR SHEAR WALL WITH NO REINFORCEMENT! CANNOT DO A DIFFERENT APPROACH SINCE RAT FILE MAY CHANGE
            CHKseismic = CC.ExamineIfHighSeismicApplies(DS)
            ' Shear walls never require shear reinforcement (CHKshearreq False). A shear wall with
            ' zero shear steel area also skips shear-reinforcement checks altogether (CHK4shear
            ' False).
            If DS.MyWall(iW).WallType = WallTypeEnum.SHEARWALL Then
                CHKshearreq = False
                If DS.MyWall(iW).Diaphragm(0).Rv.Ast = 0.0# Then
                    CHK4shear = False 'means no shear reinforcement
                End If
            End If

            ' For non-allowable codes, results are read as stress ratios and the wall is marked as
            ' having no service stresses.
            If CC.IsAllowable = False Then
                DS.MyWall(iW).ServiceStressesExistB = False
                ' Both readers fill the same outputs; only the FILE_ variant also receives
                ' DoNotUseBaseWall. ShearSc starts unset and is passed ByRef, and
                ' ShearCap_ExamineMinReinforcement uses whatever the reader leaves in it.
                If UseFullFileRead = True Then
                    ReadDetailedRATfile_WallAllStages(tempFile, Jobname, DS.MyWall(iW).StressCheck, DS.MyWall(iW).StressCheckV, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, CHK4shear, ShearSc, CHKshearreq)
                Else
                    FILE_ReadDetailedRATfile_WallAllStages(tempFile, Jobname, DS.MyWall(iW).StressCheck, DS.MyWall(iW).StressCheckV, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, CHK4shear, ShearSc, DS.MyWall(iW).DoNotUseBaseWall, CHKshearreq)
                End If
                ' With a single slab the shear spacing check runs only when CHK4shear holds; with
                ' multiple slabs it always runs.
                If DS.MyWall(iW).UseMultipleSlabs = False Then
                    If CHK4shear = True Then
                        'set account for DS.MyWall(iW).ShearCapDue2MinReinf(ST) Based on PCA 
                        ShearCap_ExamineMinReinforcement(DS.MyWall(iW), ShearSc, DS.ProjectInfo)
                        CC.ExamineWallShearSpacing(DS.MyWall(iW), DS.ProjectInfo, CHKseismic) 'pass shear spacing to DS.MyWall(iW).Diaphragm(0).Rv.Ast_Temp
                    End If
                Else
                    CC.ExamineWallShearSpacingMultipleSlabs(DS.MyWall(iW), DS.ProjectInfo, CHKseismic)
                End If
                ' Fs is rebuilt from DS.Stages and SOILc for each active stage, with the soil
                ' setting taking precedence; inactive stages keep the value left by the earlier
                ' loops.
                For ST = 0 To DS.Stages.GetUpperBound(0)
                    If DS.MyWall(iW).IsActive(ST) = True Then
                        Fs(ST) = 1.0#
                        Temp = ""
                        If DS.Stages(ST).UseWallFS Then Fs(ST) = DS.Stages(ST).FS_STR_Wall
                        Return_TempUserCode(ST, DS, UserSoilCodeIndex1, SOILc)
                        If SOILc.S(0).UseWallFS = True Then Fs(ST) = SOILc.S(0).F_Wall
                        If Fs(ST) <> 1.0# Then
                            Vcap_DIVIDE(ST, DS.MyWall(iW), Fs(ST))
                        End If

                    End If
                Next ST
                ' The combined checks use the factors just rebuilt.
                Wall_CombinedSTRChecks(DS.MyWall(iW), Fs, False)
            Else
                ' For allowable codes, service stresses FIC and FIS are read as well, so the wall
                ' is marked as having them.
                DS.MyWall(iW).ServiceStressesExistB = True
                FILE_ReadDetailedRATfile_WallAllStagesAllowable(tempFile, Jobname, DS.MyWall(iW).FIC, DS.MyWall(iW).FIS, DS.MyWall(iW).StressCheck, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, CHK4shear, DS.MyWall(iW).StressCheckV, DS.MyWall(iW), DS.MyWall(iW).DoNotUseBaseWall, CHKshearreq)
                If DS.MyWall(iW).UseMultipleSlabs = False Then
                    If CHK4shear = True Then
                        'set account for DS.MyWall(iW).ShearCapDue2MinReinf(ST) Based on PCA 
                        ShearCap_ExamineMinReinforcement(DS.MyWall(iW), ShearSc, DS.ProjectInfo)
                        CC.ExamineWallShearSpacing(DS.MyWall(iW), DS.ProjectInfo, CHKseismic)
                    End If
                Else
                    CC.ExamineWallShearSpacingMultipleSlabs(DS.MyWall(iW), DS.ProjectInfo, CHKseismic)
                End If
                ' CRdata collects the crack-width report for all active stages.
                Dim CRdata As String = ""
                For ST = 0 To DS.Stages.GetUpperBound(0)
                    If DS.MyWall(iW).IsActive(ST) = True Then
                        Fs(ST) = 1.0#
                        Temp = ""
                        If DS.Stages(ST).UseWallFS Then Fs(ST) = DS.Stages(ST).FS_STR_Wall
                        Return_TempUserCode(ST, DS, UserSoilCodeIndex1, SOILc)
                        If SOILc.S(0).UseWallFS = True Then Fs(ST) = SOILc.S(0).F_Wall
                        If Fs(ST) <> 1.0# Then
                            Vcap_DIVIDE(ST, DS.MyWall(iW), Fs(ST))
                        End If
                        CRdata = CRdata & "* Examine Cracking for Wall " & iW & " stage " & ST & vbCrLf

                        Try
                            ' The long-term flag comes from StagesR for wall 1 and from Stages
                            ' otherwise. An exception is swallowed so one failing stage does not
                            ' stop the others, and its end marker is still written.
                            CC.ExamineCrackWidthsWall(DS.MyWall(iW), ST, CC, CRdata, DS.ProjectInfo, If(iW = 1, DS.StagesR(ST), DS.Stages(ST)).UseLongTermConditions, DS)
                        Catch

                        End Try
                        CRdata = CRdata & "* End Cracking for Wall " & iW & " stage " & ST & vbCrLf
                        CRdata = CRdata & vbCrLf

                    End If
                Next ST
                ' CRdata is non-empty as soon as any stage is active, since each active stage adds
                ' marker lines.
                If CRdata <> "" Then

                    Try
                        ' Closes file number 192 first in case an earlier call left it open; the
                        ' error raised when it is not open is ignored.
                        FileClose(192)
                    Catch

                    End Try

                    Try
                        FileOpen(192, tempFile & Jobname & ".CRACK", OpenMode.Output)
                        ' WriteLine writes the report as one quoted string field, unlike the
                        ' PrintLine calls used for the .ACT and .CIN files.
                        WriteLine(192, CRdata)
                    Catch

                    End Try

                    Try
                        FileClose(192)
                    Catch

                    End Try

                End If

                Wall_CombinedSTRChecks(DS.MyWall(iW), Fs, False)


            End If


            ' With deep shear codes, shear capacity is updated for every stage, active or not,
            ' from that stage's axial values. PI2 is sized from EL, so Nd must not exceed EL's
            ' upper bound.
            If CC.UseDeepShearCodes = True Then
                Dim ei As Integer
                ei = DS.MyWall(iW).EL.GetUpperBound(0)
                Dim PI2(ei) As Double
                Dim k As Integer
                For ST = 0 To DS.Stages.GetUpperBound(0)
                    For k = 0 To DS.MyWall(iW).Nd
                        PI2(k) = DS.MyWall(iW).P(k, ST)
                    Next k
                    ' Fs(ST) is whatever the last factor loop above left for this stage.
                    Update_WallCapacity_V(DS.MyWall(iW), PI2, ST, DS.ProjectInfo.UnitSystem, DS, iW, True, Fs(ST), CC.Index)
                Next ST
            End If

        End Sub
        ''' <summary>
        ''' Returns the full .CIN command text. It starts with a files block naming the .act, .ces
        ''' and .rat files by Jobname. Next comes a section definition with the dominium line and a
        ''' calcola command, then a struttura block listing the checked elements. It ends with a
        ''' single case built from the concrete code. Each block closes with a fine line.
        ''' </summary>
        Public Function SetOneWallCaverFile(ByRef DS As DesignSection, ByRef iW As Integer, ByRef tempFile As String, ByVal WallBasicDes As String, ByVal CC As MOD_Concrete.ConcreteCode, ByVal Jobname As String) As String

            Dim Caverfile As String

            Caverfile = "*----------------------------------------------------------------" & vbCrLf
            Caverfile = Caverfile & "*** REINFORCED CONCRETE MEMBER ANALYSIS FOR WALL " & iW & " OF DESIGN SECTION " & DS.Name & vbCrLf

            Caverfile = Caverfile & "* select the ACTION file" & vbCrLf
            Caverfile = Caverfile & "files" & vbCrLf
            Caverfile = Caverfile & "* selezione della base dati nomefile.dtb" & vbCrLf
            Caverfile = Caverfile & "* call the .ACT file name" & vbCrLf
            Caverfile = Caverfile & "acti " & Jobname & ".act" & vbCrLf
            Caverfile = Caverfile & "* selection of extended print file" & vbCrLf
            Caverfile = Caverfile & "este " & Jobname & ".ces" & vbCrLf
            Caverfile = Caverfile & "* selection of RATIO file" & vbCrLf
            Caverfile = Caverfile & "ratio " & Jobname & ".rat" & vbCrLf

            Caverfile = Caverfile & "* end data set" & vbCrLf
            Caverfile = Caverfile & "fine" & vbCrLf
            Caverfile = Caverfile & "*----------------------------------------------------------------" & vbCrLf
            Caverfile = Caverfile & vbCrLf

            Dim SectionData As String
            Dim B As Boolean
            Dim Tc As Boolean
            Dim Sc As Double
            ' Here the second output argument lands in B, in the position where the driver
            ' receives Tc, and the return value is dropped; Tc is derived instead from Sc being
            ' positive.
            WallUsesRConcrete(DS.MyWall(iW), B, Sc, DS.ProjectInfo)
            If Sc > 0.0# Then Tc = True
            ' Any wall type other than SHEARWALL or PILE_ANCH_WALL is treated as a pile wall and
            ' always gets shear reinforcement; a zero shear area is raised to 1e-6 so the section
            ' still carries a nonzero value.
            If DS.MyWall(iW).WallType <> WallTypeEnum.SHEARWALL And DS.MyWall(iW).WallType <> WallTypeEnum.PILE_ANCH_WALL Then
                Caverfile = Caverfile & "* This is a pile wall, shear reinforcement must be specified in all cases" & vbCrLf
                Tc = True
                If Sc = 0.0# Then
                    Sc = 0.000001
                    ' The units in this note come from MODprojectInfo rather than from
                    ' DS.ProjectInfo.
                    Caverfile = Caverfile & "* Wall shear area is zero, however, program assumes minimal shear area: " & Sc & " " & MODprojectInfo.GeneralInfo.UnitA & "/" & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                    Caverfile = Caverfile & "* to avoid calculation errors." & vbCrLf
                End If
            End If
            SectionData = GenerateSectionFromSlabSI(WallBasicDes, DS.MyWall(iW).Diaphragm(0), B, DS.MyWall(iW).Esteel, DS.MyWall(iW).Diaphragm(0).E, DS.ProjectInfo, CC, Tc, Sc)
            Caverfile = Caverfile & SectionData & vbCrLf



            ' CaverDominiumDES is inserted verbatim from the concrete code.
            Caverfile = Caverfile & "  " & CC.CaverDominiumDES & vbCrLf

            Caverfile = Caverfile & "  nuovo" & vbCrLf
            ' WallBasicDes names the section here and is referenced again by the arma line of the
            ' element block, so both must carry the same text.
            Caverfile = Caverfile & "  calcola " & WallBasicDes & " X" & vbCrLf
            Caverfile = Caverfile & "fine" & vbCrLf
            Caverfile = Caverfile & "* CHECKING open data set for checking operations" & vbCrLf

            Caverfile = Caverfile & "struttura" & vbCrLf
            Caverfile = Caverfile & vbCrLf

            ' The returned element block already ends with its own fine line.
            SectionData = IncludeWallElementsAllStages(DS.MyWall(iW), WallBasicDes)
            Caverfile = Caverfile & SectionData & vbCrLf

            ' A single case follows, with its data generated from the concrete code.
            Caverfile = Caverfile & "casi 1" & vbCrLf
            SectionData = GenerateCode(CC)
            Caverfile = Caverfile & SectionData & vbCrLf

            Caverfile = Caverfile & "fine" & vbCrLf

            SetOneWallCaverFile = Caverfile
        End Function
        ''' <summary>
        ''' Emits one includi range per stage column of MyW.M, numbering stage MI's elements from
        ''' 1000*MI + 1. For example, M with upper bounds (24, 2) gives [1-25], [1001-1025] and
        ''' [2001-2025]. A stage with more than 1000 elements would make the ranges overlap. On an
        ''' exception the lines built so far are kept and fine is still appended.
        ''' </summary>
        Public Function IncludeWallElementsAllStages(ByRef MyW As Wall, ByRef SectionArmaDes As String) As String
            Dim SectionData As String
            Dim MJ As Integer
            Dim MI As Integer
            Dim WallDiv As Integer = 1000
            Dim indexstart As Integer
            Dim indexStop As Integer
            Try
                MJ = MyW.M.GetUpperBound(0)
                For MI = 0 To MyW.M.GetUpperBound(1)
                    indexstart = WallDiv * MI + 1
                    indexStop = WallDiv * MI + (MJ + 1)
                    SectionData = SectionData & "includi [" & indexstart & "-" & indexStop & "]" & vbCrLf
                Next MI

                SectionData = SectionData & "sezioni 1 2" & vbCrLf
                SectionData = SectionData & "arma " & SectionArmaDes & vbCrLf & vbCrLf
            Catch
            End Try

            SectionData = SectionData & "fine" & vbCrLf
            IncludeWallElementsAllStages = SectionData
        End Function
        ''' <summary>
        ''' Like the overload above, but limited to the first contiguous run of elements whose
        ''' SlabIndex equals iSLB, and with no closing fine line. If no element matches, the
        ''' function returns Nothing.
        ''' </summary>
        Public Function IncludeWallElementsAllStages(ByRef MyW As Wall, ByRef SectionArmaDes As String, ByRef iSLB As Integer) As String

            Dim SectionData As String
            Dim MJ As Integer
            Dim MI As Integer
            Dim WallDiv As Integer = 1000
            Dim indexstart As Integer
            Dim indexStop As Integer
            Try
                Dim iFirstEA As Integer = -1
                Dim iLastEA As Integer
                'update jan 23 for first slab
                MJ = MyW.M.GetUpperBound(0)
                iLastEA = MJ
                ' Finds the first element belonging to the slab.
                For MI = 0 To MJ
                    If MyW.SlabIndex(MI) = iSLB Then
                        iFirstEA = MI
                        GoTo ExamineLast
                    End If
                Next MI
                GoTo DoNotExamine
ExamineLast:
                'added sept 29 2017
                For MI = iFirstEA To MJ
                    If MyW.SlabIndex(MI) <> iSLB Then
                        iLastEA = MI - 1
                        GoTo DoExamine
                    End If
                Next MI
                If iFirstEA < 0 Then GoTo DoNotExamine
                iLastEA = MJ


DoExamine:
                ' One range per stage column, offset by 1000 per stage as in the first overload.
                For MI = 0 To MyW.M.GetUpperBound(1)
                    indexstart = WallDiv * MI + (iFirstEA + 1)
                    indexStop = WallDiv * MI + (iLastEA + 1)
                    SectionData = SectionData & "includi [" & indexstart & "-" & indexStop & "]" & vbCrLf
                Next MI

                SectionData = SectionData & "sezioni 1 2" & vbCrLf
                SectionData = SectionData & "arma " & SectionArmaDes & vbCrLf & vbCrLf
            Catch
            End Try


DoNotExamine:
            IncludeWallElementsAllStages = SectionData
        End Function
        ''' <summary>
        ''' Uses the same slab search as the overload above but emits a single range, for stage iST
        ''' only. For example, elements 2 to 4 at stage 2 give [2003-2005].
        ''' </summary>
        Public Function IncludeWallElementsOneStage(ByRef MyW As Wall, ByRef SectionArmaDes As String, ByRef iSLB As Integer, ByRef iST As Integer) As String

            Dim SectionData As String
            Dim MJ As Integer
            Dim MI As Integer
            Dim WallDiv As Integer = 1000
            Dim indexstart As Integer
            Dim indexStop As Integer
            Try
                Dim iFirstEA As Integer = -1
                Dim iLastEA As Integer
                'update jan 23 for first slab
                MJ = MyW.M.GetUpperBound(0)
                iLastEA = MJ
                For MI = 0 To MJ
                    If MyW.SlabIndex(MI) = iSLB Then
                        iFirstEA = MI
                        GoTo ExamineLast
                    End If
                Next MI
                GoTo DoNotExamine
ExamineLast:
                'added sept 29 2017
                For MI = iFirstEA To MJ
                    If MyW.SlabIndex(MI) <> iSLB Then
                        iLastEA = MI - 1
                        GoTo DoExamine
                    End If
                Next MI
                If iFirstEA < 0 Then GoTo DoNotExamine
                iLastEA = MJ


DoExamine:
                ' The stage index alone sets the 1000-block offset.
                MI = iST ' mj per iT
                indexstart = WallDiv * MI + (iFirstEA + 1)
                indexStop = WallDiv * MI + (iLastEA + 1)
                SectionData = SectionData & "includi [" & indexstart & "-" & indexStop & "]" & vbCrLf
                SectionData = SectionData & "sezioni 1 2" & vbCrLf
                SectionData = SectionData & "arma " & SectionArmaDes & vbCrLf & vbCrLf
            Catch

            End Try


DoNotExamine:
            IncludeWallElementsOneStage = SectionData
        End Function
        ''' <summary>
        ''' Covers every element of MyW.MI for stage iST: with upper bound 9 and iST 1 it emits
        ''' [1001-1010].
        ''' </summary>
        Public Function IncludeWallElementsOneStage(ByRef MyW As WallElement, ByRef SectionArmaDes As String, ByRef iST As Integer) As String

            Dim SectionData As String
            Dim MJ As Integer
            Dim MI As Integer
            Dim WallDiv As Integer = 1000
            Dim indexstart As Integer
            Dim indexStop As Integer
            Try

                MJ = MyW.MI.GetUpperBound(0)
                indexstart = 0
                indexStop = MJ
                'added sept 29 2017
                indexStop = MJ
                MI = iST ' mj per iT
                indexstart = WallDiv * MI + (indexstart + 1)
                indexStop = WallDiv * MI + (indexStop + 1)
                SectionData = SectionData & "includi [" & indexstart & "-" & indexStop & "]" & vbCrLf
                SectionData = SectionData & "sezioni 1 2" & vbCrLf
                SectionData = SectionData & "arma " & SectionArmaDes & vbCrLf & vbCrLf
            Catch

            End Try

            IncludeWallElementsOneStage = SectionData
        End Function
        ''' <summary>
        ''' Emits one range covering all loads, numbered from 1 with no stage offset; four loads
        ''' give [1-4]. If MyL is Nothing, the exception is swallowed and Nothing is returned.
        ''' </summary>
        Public Function IncludeElementsBeamLoad(ByRef MyL() As BeamLoad, ByRef SectionArmaDes As String, ByRef iST As Integer) As String

            Dim SectionData As String
            Dim MJ As Integer

            Dim indexstart As Integer
            Dim indexStop As Integer
            Try
                MJ = MyL.GetUpperBound(0)

                indexstart = 1
                indexStop = 1 + MJ

                SectionData = SectionData & "includi [" & indexstart & "-" & indexStop & "]" & vbCrLf
                SectionData = SectionData & "sezioni 1 2" & vbCrLf
                SectionData = SectionData & "arma " & SectionArmaDes & vbCrLf & vbCrLf
            Catch

            End Try

            IncludeElementsBeamLoad = SectionData
        End Function
    End Class


End Module
