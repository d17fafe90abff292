' Produces the input files for one wall element's reinforced concrete check, runs the external
' caver.exe checker on them, and reads its results back into the WallElement.
' GenerateFiles_DesignSectionOneWallElement decides per stage index whether the section is
' reinforced concrete, writes an .ACT load file, and builds the .CIN command file with
' SetOneWallElementCaverFile. After the run it reads slab and ratio results from the same
' temporary folder. It then fills allowable moments through the two WallElementAllowableMoments
' routines and scales capacities by the per-stage wall factor. The section names written to the
' .CIN file ("W" & iW & "-" & index) must line up with the per-index arrays the readers fill, so
' the order of indexes is shared across every step.
Imports System.Runtime.CompilerServices
Imports NORNETO.MOD_Concrete
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.MOD_DeepsoilCodes
Partial Module MOD_Caver

    Partial Public Class CaverConcrete
        ''' <summary>
        ''' Runs the whole check for wall element WEL in a fixed order: classify each stage index as
        ''' concrete or not, write .ACT and .CIN into tempFile, run caver.exe, read .rat and slab
        ''' results, then update WEL's moment, shear and, under allowable codes, crack and
        ''' service-stress results. It returns early without touching WEL's results when no index
        ''' uses reinforced concrete, when the checker cannot start, or when it times out. tempFile
        ''' is used as a folder prefix, so it must end with a path separator.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)> _
        Public Sub GenerateFiles_DesignSectionOneWallElement(ByRef WEL As WallElement, ByRef WSEC As Wall(), ByRef iW As Integer, ByRef MCONC() As StructuralMaterial, ByRef MREB() As StructuralMaterial, ByRef CC As ConcreteCode, ByVal tempFile As String, ByVal DSindex As Integer, ByVal Jobname As String, ByRef UserSoilCodeIndex1 As Integer, ByRef DS As DesignSection)
            'This sub writes all necessary files for one wall element
            'this was copied from GenerateFiles_DesignSectionWallElements
            'Nov 30, 2018
            'A seperate sub was created for each wall to carry out the calculations and reading because the difficulty in determining which slabs belong to which wall was proving to be impossible.
            'Design section slabs have some names that are similar but different... for example Slab 10 and Slab 10-2
            Dim HasRCB As Boolean
            ' Filled again for each stage by Return_TempUserCode, and only its first entry S(0) is
            ' read afterwards.
            Dim DSoilCode As General_SoilCode
            Dim Wcir As Double

            Dim Wcur As Wall
            Dim GlobalAmp As Double() 'this is for handling the wall load factor used to increase acting wall loads due to uneven soil layer.
            Dim addition As String
            '06-23-04 : this section generates SHTPACT.ACT file for reinforced concrete of a design section.
            'THIS IS A MODIFIED FILE FROM GenerateCaverFilesDesignSection NOV 26, 2018
            '************************************''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim WallFullDes As String = "W" & CStr(iW)
            '***********************
            Dim FILENAME As String
            Dim CaverTitle As String
            Dim TITLE As String
            ' The checker path is built from ParentDirectory, so caver.exe has to sit in the cavr
            ' subfolder of it.
            Dim CaverEXE As String = ParentDirectory & "cavr\caver.exe"

            ' TITLE builds up the full text of the .ACT file: this header, any factor notes for
            ' each stage, then the loads from PassWallElementResultsToActFile.
            TITLE = "* LOAD ACTION FILE FOR WALL ELEMENT " & CStr(iW) & "named: " & WEL.Name & vbNewLine

            'ICONC.DLG to assign program default concrete
            Dim stypeC As Integer

            'slab dim
            Dim UB1 As Integer = WEL.IsActive.GetUpperBound(0)

            ' Every per-index array holds UB1 + 1 entries, one for each index of WEL.IsActive, and
            ' the same index picks the wall section through WEL.WallProperty.
            Dim ShearArea(UB1) As Double
            Dim ConcreteB(UB1) As Boolean
            Dim UseConc(UB1) As Boolean
            Dim consecIndex(UB1) As Integer
            Dim NoPrescribedLoadsActive(UB1) As Boolean
            Dim SectionDepth(UB1) As Double
            Dim HasConcreteB(UB1) As Boolean

            Dim J, I, K As Integer

            ' consecIndex simply maps each index to itself. HasRCB ends up True as soon as any one
            ' index has reinforced concrete.
            For I1 = 0 To UB1
                consecIndex(I1) = I1
                HasConcreteB(I1) = WallUsesRConcrete(WSEC(WEL.WallProperty(I1)), ConcreteB(I1), ShearArea(I1), DS.ProjectInfo)

                If HasConcreteB(I1) = True Then
                    UseConc(I1) = True
                    ' A type 4 wall whose first diaphragm has zero Ast still counts as concrete
                    ' for loads, but UseConc turns False, so the minimum-reinforcement check later
                    ' skips that index.
                    If WSEC(WEL.WallProperty(I1)).WallType = 4 Then
                        If WSEC(WEL.WallProperty(I1)).Diaphragm(0).Rv.Ast = 0 Then
                            UseConc(I1) = False
                        End If
                    End If
                    HasRCB = True
                End If
                ' An index without ConcreteB is flagged so the .rat readers treat it as having no
                ' prescribed loads.
                NoPrescribedLoadsActive(I1) = False
                If ConcreteB(I1) = False Then
                    NoPrescribedLoadsActive(I1) = True
                End If
            Next

            'this must be dimensioned
            ReDim DSoilCode.S(0)
            If HasRCB = True Then

                ' Old job files are removed first so the readers below cannot pick up results from
                ' an earlier run with the same Jobname.
                DeleteJobnameFiles(tempFile, Jobname)
                ' GlobalAmp holds one load factor per index. It stays 1 when no factor of safety
                ' applies or when the concrete code is allowable.
                ReDim GlobalAmp(UB1)
                '06-27-04
                'do a loop through all stages and add on the wall multipliers if necessary 'Sept 26, 2019
                If DS.Stages(0).UseMultipleCodes = False Then

                    For ii1 = 0 To DS.Stages.GetUpperBound(0)
                        GlobalAmp(ii1) = 1
                        addition = ""

                        ' The soil-code factor is checked after the stage factor and overwrites
                        ' it. With stage FS_STR_Wall 1.2 and soil F_Wall 1.35 the factor is 1.35,
                        ' and only the soil-code note goes into the title because addition is
                        ' reassigned.
                        If CC.IsAllowable = False Then
                            If DS.Stages(ii1).UseWallFS = True Then
                                GlobalAmp(ii1) = DS.Stages(ii1).FS_STR_Wall
                                addition = "*Stage: " & CStr(ii1) & " User specified FS for ultimate walls : Wall loads multiplied by FS= " & CStr(GlobalAmp(ii1)) & " in action file for ratio check." & vbNewLine
                            End If
                            Return_TempUserCode(ii1, DS, UserSoilCodeIndex1, DSoilCode)
                            If DSoilCode.S(0).UseWallFS = True Then '' was Ssoil(0)
                                GlobalAmp(ii1) = DSoilCode.S(0).F_Wall
                                addition = "*Stage: " & CStr(ii1) & " Design Approach setting controls wall loads multiplied by FS= " & CStr(GlobalAmp(ii1)) & " in action file for ratio check." & vbNewLine
                            End If
                            If addition <> "" Then TITLE += addition
                        End If

                    Next
                Else
                    ' A negative index is clamped to 0, because this branch reads
                    ' UserSoilCodes(UserSoilCodeIndex1) directly rather than the filled DSoilCode.
                    UserSoilCodeIndex1 = Math.Max(0, UserSoilCodeIndex1)
                    For ii1 = 0 To DS.Stages.GetUpperBound(0)
                        GlobalAmp(ii1) = 1
                        addition = ""

                        If CC.IsAllowable = False Then
                            If DS.Stages(ii1).UseWallFS = True Then
                                GlobalAmp(ii1) = DS.Stages(ii1).FS_STR_Wall
                                addition = "*Stage: " & CStr(ii1) & " User specified FS for ultimate walls : Wall loads multiplied by FS= " & CStr(GlobalAmp(ii1)) & " in action file for ratio check." & vbNewLine
                            End If
                            Return_TempUserCode(ii1, DS, UserSoilCodeIndex1, DSoilCode)
                            If UserSoilCodes(UserSoilCodeIndex1).S(0).UseWallFS = True Then '' was Ssoil(0)
                                GlobalAmp(ii1) = UserSoilCodes(UserSoilCodeIndex1).S(0).F_Wall
                                addition = "*Stage: " & CStr(ii1) & " User Design Approach (" & CStr(UserSoilCodeIndex1) & ") setting controls wall loads multiplied by FS= " & CStr(GlobalAmp(ii1)) & " in action file for ratio check." & vbNewLine
                            End If
                            If addition <> "" Then TITLE += addition
                        End If
                    Next
                End If


                ' The factors are handed over with the loads so the acting wall loads in the .ACT
                ' file are multiplied before the ratio check.
                TITLE += PassWallElementResultsToActFile(WEL, iW, True, DS.ProjectInfo.UnitSystem, GlobalAmp)
            Else

                TITLE += "* WALL ELEMENT " & CStr(iW) & " DOES NOT HAVE A REINFORCED CONCRETE MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbNewLine

                ' With no reinforced concrete index the sub ends here, so neither .ACT nor .CIN is
                ' written and caver.exe is not run.
                Exit Sub
            End If
            ' OpenMode.Output creates or overwrites the file, and file number 25 is closed before
            ' it is reused for the .CIN file.
            FILENAME = tempFile & Jobname & ".ACT"
            FileOpen(25, FILENAME, OpenMode.Output)
            PrintLine(25, TITLE)
            FileClose(25)
            '************************
            'CIN file generation Nov 26, 2018
            '06-17
            If HasRCB = False Then Exit Sub
            ' The .CIN text names Jobname.act, .ces and .rat, so all three files live in the same
            ' folder under the same job name.
            TITLE = SetOneWallElementCaverFile(WEL, iW, tempFile, WallFullDes, CC, Jobname, HasConcreteB, DS.ProjectInfo)
            FILENAME = tempFile & Jobname & ".CIN"
            FileOpen(25, FILENAME, OpenMode.Output)
            PrintLine(25, TITLE)
            FileClose(25)
            'Directory must be set to be the temporary file
            My.Computer.FileSystem.CurrentDirectory = tempFile
            ' The current directory has just been set to tempFile, and the process below uses it
            ' as its working directory, so the bare Jobname argument resolves to the files just
            ' written.
            If UseCaverEXE = True Then
                '06-27-04
                '*****CAVER COMMAND (address of the command) corresponds to SHRDAC.BAT of SHTP program about line 4110*****************
                CaverTitle = CaverEXE & " " & tempFile
                ' The quoted command line replaces the one above it, but only the StartInfo
                ' settings below are used to launch the checker.
                CaverTitle = """" & CaverEXE & """" & " " & """" & tempFile & Jobname & """"

                '*****RUNNING CAVER PROGRAM*******BASIC MEMORY IS DETERMINED HERE AS WELL, CENTAMUR=128*
                '06-03-04
                Dim CaverCode As String
                CaverCode = "1234567890123456"  'output of default value 

                Try
                Catch ex As Exception
                End Try
                Dim So As New System.Diagnostics.Process
                So.StartInfo.FileName = CaverEXE
                So.StartInfo.UseShellExecute = False
                ' The checker gets the job name without a folder or extension, followed by the
                ' fixed switch and code string.
                So.StartInfo.Arguments = Jobname & " -b 128 " & CaverCode
                So.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
                So.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                So.StartInfo.RedirectStandardInput = True
                So.StartInfo.RedirectStandardOutput = True

                Try
                    So.Start()
                    So.BeginOutputReadLine() ' drains the redirected output so the checker cannot block on a full pipe
                    ' WaitForExit returns after at most 70,000 ms (70 s). If the checker has
                    ' not finished by then, it is stopped and no results are read.
                    If So.WaitForExit(70000) = False Then
                        Try
                            So.Kill()
                            So.WaitForExit()
                        Catch exk As Exception
                        End Try
                        ' After a timeout the process is killed, and waiting again makes sure it
                        ' has ended. The sub then returns, so WEL keeps its earlier values.
                        Exit Sub
                    End If
                Catch exc As Exception
                    'Catch all exceptions for example when the executable isn't found. 
                    MessageBox.Show("Could not start process" & exc.ToString)
                    ' Exit Sub inside Try still runs the Finally block, so the Process object is
                    ' disposed on every path.
                    Exit Sub
                Finally
                    So.Dispose()
                End Try
            Else
                ' When UseCaverEXE is False no checker is launched here. Only a debug message may
                ' be shown, and the result readers below then depend on files already in tempFile.
                Try

                    Dim CaverJobPath As String = tempFile & Jobname

                    If ShowDebugMsg Then
                        TITLE = "Caver file for GenerateFiles_DesignSectionOneWall, dll: " & vbNewLine
                        TITLE += CaverJobPath
                        MsgBox(TITLE, Global.Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "Note: Debug Message")
                    End If

                    Dim cTestMem As String = "128"

                Catch ex As Exception
                    MsgBox(ex.ToString, Global.Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "ERROR: Error with Caver.Dll")
                    Exit Sub
                End Try
            End If
            '*****************************************************************************
            Dim Slabs(WEL.IsActive.GetUpperBound(0)) As Slab
            ' One Slab is read per index, and index J pairs with section "W" & iW & "-" & J in the
            ' .CIN file.
            ReadSlabResults(Slabs, tempFile, Jobname, DS.ProjectInfo.UnitSystem)

            ' Fills WEL.MultL and WEL.MultR from each slab's moment envelope at the element's P
            ' values.
            WallElementAllowableMoments_STRChecksAllStages(WEL, HasConcreteB, Slabs)

            ' WallIndex 0 takes factors from DS.Stages and 1 from DS.StagesR. Any other value
            ' skips this scaling.
            Select Case WEL.WallIndex
                Case 0
                    For ii = 0 To DS.Stages.GetUpperBound(0)
                        GlobalAmp(ii) = 1
                        ' The soil-code factor again wins over the stage factor. A factor of 1.5
                        ' is passed to Mcap_DIVIDE and Vcap_DIVIDE, while a factor of exactly 1
                        ' skips both calls.
                        If DS.Stages(ii).UseWallFS = True And DS.Stages(ii).FS_STR_Wall <> 1 Then GlobalAmp(ii) = DS.Stages(ii).FS_STR_Wall
                        Return_TempUserCode(ii, DS, UserSoilCodeIndex1, DSoilCode)
                        If DSoilCode.S(0).UseWallFS = True Then GlobalAmp(ii) = DSoilCode.S(0).F_Wall
                        If WEL.IsActive(ii) = True Then
                            If WallUsesRConcrete(WSEC(WEL.WallProperty(ii)), HasRCB, Wcir, DS.ProjectInfo) = True Then
                                If GlobalAmp(ii) <> 1 Then
                                    WEL.Mcap_DIVIDE(ii, GlobalAmp(ii))
                                    WEL.Vcap_DIVIDE(ii, GlobalAmp(ii))
                                End If
                            End If
                        End If
                    Next
                Case 1
                    For ii = 0 To DS.StagesR.GetUpperBound(0)
                        GlobalAmp(ii) = 1
                        If DS.StagesR(ii).UseWallFS = True And DS.StagesR(ii).FS_STR_Wall <> 1 Then GlobalAmp(ii) = DS.StagesR(ii).FS_STR_Wall
                        Return_TempUserCode(ii, DS, UserSoilCodeIndex1, DSoilCode)
                        If DSoilCode.S(0).UseWallFS = True Then GlobalAmp(ii) = DSoilCode.S(0).F_Wall
                        If WEL.IsActive(ii) = True Then
                            If WallUsesRConcrete(WSEC(WEL.WallProperty(ii)), HasRCB, Wcir, DS.ProjectInfo) = True Then
                                If GlobalAmp(ii) <> 1 Then
                                    WEL.Mcap_DIVIDE(ii, GlobalAmp(ii))
                                    WEL.Vcap_DIVIDE(ii, GlobalAmp(ii))
                                End If
                            End If
                        End If
                    Next
            End Select


            Dim UseHighSeismic As Boolean = False
            ' The seismic flag only affects the shear spacing check further down.
            UseHighSeismic = CC.ExamineIfHighSeismicApplies(DS)

            Dim UB7 As Integer
            UB7 = WEL.MI.GetUpperBound(0)
            ' Result grids have one row per entry of WEL.MI and one column per stage index,
            ' matching WEL's VultL and VultR layout.
            Dim MYLLCC As Double(,) = New Double(UB7, UB1) {}
            Dim MYRRCC As Double(,) = New Double(UB7, UB1) {}
            Dim MYLLt As Double(,) = New Double(UB7, UB1) {}
            Dim MYRRt As Double(,) = New Double(UB7, UB1) {}
            Dim SUP As Double(,) = New Double(UB7, UB1) {}
            Dim INF As Double(,) = New Double(UB7, UB1) {}
            Dim FISall As Double(,) = New Double(UB7, UB1) {}
            Dim FICall As Double(,) = New Double(UB7, UB1) {}
            Dim HasLoad As Boolean(,) = New Boolean(UB7, UB1) {}

            'NEED TO GET THE ALLOWABLE MOMENTS EXTRACTED BEFORE ROMAN II DEFAULT
            If CC.IsAllowable = False Then
                ' UseFullFileRead chooses between two .rat readers. Only the second one also
                ' receives HasLoad, IsActive and NoPrescribedLoadsActive.
                If UseFullFileRead = True Then
                    ReadDetailedRATfile_WallAllStages(tempFile, Jobname, MYLLCC, MYRRCC, MYLLt, MYRRt, DS.ProjectInfo.UnitSystem, UseConc, SectionDepth, consecIndex, False)
                Else
                    FILE_ReadDetailedRATfile_WallElementAllStages(tempFile, Jobname, MYLLCC, MYRRCC, MYLLt, MYRRt, DS.ProjectInfo.UnitSystem, UseConc, SectionDepth, consecIndex, HasLoad, WEL.IsActive, NoPrescribedLoadsActive)
                End If

                For J = 0 To UB1
                    If WEL.IsActive(J) = True And HasConcreteB(J) = True Then
                        If UseConc(J) = True Then
                            ShearCap_ExamineMinReinforcement(WEL, SectionDepth(J), DS.ProjectInfo, WSEC(WEL.WallProperty(J)), J)
                        End If
                        ' The Try lets the copy stop without an error if WEL's shear arrays are
                        ' smaller than the grids read from the file.
                        Try

                            For I1 = 0 To MYLLt.GetUpperBound(0)
                                WEL.VultL(I1, J) = MYLLt(I1, J)
                                WEL.VultR(I1, J) = MYRRt(I1, J)
                            Next
                        Catch ex1 As Exception
                        End Try
                    End If
                Next J

                '*************JULY 19, 2018*************EXAMINE VULT for SHEAR SPACING
                CC.ExamineWallShearSpacing(WEL, DS.ProjectInfo, UseHighSeismic, HasConcreteB, WSEC, UseConc)

                'apply FS before comparison for safety
                For ISTG = 0 To DS.Stages.GetUpperBound(0)
                    ' The factor is rebuilt for every stage with the same precedence, soil code
                    ' over stage, and only active concrete stages have their shear capacity scaled
                    ' before the combined check.
                    GlobalAmp(ISTG) = 1
                    addition = ""

                    If DS.Stages(ISTG).UseWallFS = True Then
                        GlobalAmp(ISTG) = DS.Stages(ISTG).FS_STR_Wall

                    End If
                    Return_TempUserCode(ISTG, DS, UserSoilCodeIndex1, DSoilCode)
                    If DSoilCode.S(0).UseWallFS = True Then '' was Ssoil(0)
                        GlobalAmp(ISTG) = DSoilCode.S(0).F_Wall


                    End If

                    If WEL.IsActive(ISTG) = True And HasConcreteB(ISTG) = True Then
                        WEL.Vcap_DIVIDE(ISTG, GlobalAmp(ISTG))
                    End If
                Next

                ' The combined checks get the final factors so the results can be compared with
                ' the scaled capacities.
                WallElement_CombinedSTRChecks(WEL, Slabs, GlobalAmp, False, HasConcreteB)
            Else
                ' Under an allowable code the reader also returns service stresses FICall and
                ' FISall, and it writes moments straight into WEL.
                FILE_ReadDetailedRATfile_WallElementAllStagesAllowable(tempFile, Jobname, FICall, FISall, MYLLCC, MYLLt, MYRRt, DS.ProjectInfo.UnitSystem, UseConc, MYRRCC, WEL, consecIndex, NoPrescribedLoadsActive)
                '*************JULY 19, 2018*************EXAMINE VULT for SHEAR SPACING

                For J = 0 To UB1
                    If WEL.IsActive(J) = True And HasConcreteB(J) = True Then
                        If UseConc(J) = True Then
                            ShearCap_ExamineMinReinforcement(WEL, SectionDepth(J), DS.ProjectInfo, WSEC(WEL.WallProperty(J)), J)

                        End If

                    End If
                Next J

                '*************JULY 19, 2018*************EXAMINE VULT for SHEAR SPACING

                CC.ExamineWallShearSpacing(WEL, DS.ProjectInfo, UseHighSeismic, HasConcreteB, WSEC, UseConc)
                Dim strIN As String

                ' strIN collects the crack-width text of all stages and stays empty when no stage
                ' is both active and concrete.
                strIN = "" 'need to track stage diff
                For ISTG = 0 To DS.Stages.GetUpperBound(0)
                    ' Here the factor stays 1 for inactive or non-concrete stages. This matters
                    ' because the whole GlobalAmp array goes to WallElement_CombinedSTRChecks.
                    GlobalAmp(ISTG) = 1
                    addition = ""
                    If WEL.IsActive(ISTG) = True And HasConcreteB(ISTG) = True Then
                        ' Marks that service stresses for this stage come from this run.
                        WEL.ServiceStressesExistB(ISTG) = True
                        Try
                            For ii = 0 To WEL.FIC.GetUpperBound(0)
                                WEL.FIC(ii, ISTG) = FICall(ii, ISTG)
                                WEL.FIS(ii, ISTG) = FISall(ii, ISTG)
                            Next

                        Catch ex1 As Exception
                        End Try

                        'Jan 16, 2020 added to correct shear spacings for given stages
                        Try
                            For I1 = 0 To MYLLt.GetUpperBound(0)
                                WEL.VultL(I1, ISTG) = MYLLt(I1, ISTG)
                                WEL.VultR(I1, ISTG) = MYRRt(I1, ISTG)
                            Next
                        Catch ex1 As Exception

                        End Try

                        If DS.Stages(ISTG).UseWallFS = True Then
                            GlobalAmp(ISTG) = DS.Stages(ISTG).FS_STR_Wall
                        End If
                        Return_TempUserCode(ISTG, DS, UserSoilCodeIndex1, DSoilCode)
                        If DSoilCode.S(0).UseWallFS = True Then '' was Ssoil(0)
                            GlobalAmp(ISTG) = DSoilCode.S(0).F_Wall

                        End If


                        If WEL.IsActive(ISTG) = True And HasConcreteB(ISTG) = True Then
                            WEL.Vcap_DIVIDE(ISTG, GlobalAmp(ISTG))
                        End If
                        ' Each stage's crack text is wrapped in start and end marker lines, and a
                        ' failure inside ExamineCrackWidthsWallElement is ignored so the other
                        ' stages still run.
                        strIN += "* Examine Cracking for Wall element " & CStr(iW) & " stage " & CStr(ISTG) & vbNewLine
                        Try
                            CC.ExamineCrackWidthsWallElement(WEL, ISTG, CC, strIN, DS.ProjectInfo, DS.Stages(ISTG).UseLongTermConditions, DS, WSEC(WEL.WallProperty(ISTG)))
                        Catch ex As Exception
                        End Try

                        strIN += "* End Cracking for Wall " & CStr(iW) & " stage " & CStr(ISTG) & vbNewLine
                        strIN += vbNewLine
                    End If

                Next


                If strIN <> "" Then 'we did not find the concrete properties and this is not crucial
                    Try
                        ' File number 192 is closed first in case an earlier call left it open,
                        ' since FileOpen would fail on a number that is still in use.
                        FileClose(192)
                    Catch ex As Exception
                    End Try
                    Try
                        FileOpen(192, tempFile & Jobname & ".CRACK", OpenMode.Output)
                        ' WriteLine writes the whole text as one quoted string, not as separate
                        ' plain lines.
                        WriteLine(192, strIN)
                    Catch ex As Exception
                    End Try
                    Try
                        FileClose(192)
                    Catch ex As Exception

                    End Try

                End If

                WallElement_CombinedSTRChecks(WEL, Slabs, GlobalAmp, False, HasConcreteB)
            End If

            ' The deep-shear step recomputes shear capacity for each concrete stage on a temporary
            ' Wall built from WEL.
            If CC.UseDeepShearCodes = True Then
                Dim UBEL As Integer = WEL.EL.GetUpperBound(0)
                Dim MZERO(UBEL) As Double
                ' Wcur is created from WEL once, then refreshed from the wall section, materials
                ' and stage results inside the loop.
                WEL.CopyToWall(Wcur)
                For itst = 0 To WEL.IsActive.GetUpperBound(0)
                    If HasConcreteB(itst) = True Then

                        ' iExc is set from the stage before the section data is copied in.
                        Wcur.iExc(itst) = ModMain.Find_iExc(Wcur, DS.Stages(itst))

                        For PP = 0 To UBEL
                            ' MZERO takes this stage's P values, one per entry of WEL.EL.
                            MZERO(PP) = WEL.P(PP, itst) 'Nov 29, 2006
                        Next PP

                        'walls must be updated with the walls section information
                        CopyWall(ModMain.WallSections(WEL.WallProperty(itst)), Wcur, 0, False, False, False, False, False, DS, False, 0, False, False, False, 1, False)

                        PassWallMat(Wcur, ModMain.Steel, ModMain.Concrete, ModMain.RebarSteel)
                        Wcur.Nd = WEL.EL.GetUpperBound(0)
                        ' The stage results are copied into Wcur just before the capacity update
                        ' so it works on this stage's values with this stage's factor.
                        WEL.CopyToWallResults(Wcur, itst)

                        Update_WallCapacity_V(Wcur, MZERO, itst, DS.MyInfo.UnitSystem, DS, WEL.WallIndex, True, GlobalAmp(itst), DS.ConcCodeIndex)

                        ' Only the shear capacity goes back into WEL, so the moment capacities
                        ' found earlier are kept.
                        WEL.CopyWallCapToElementShearOnly(Wcur, itst)

                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Returns the full .CIN command text: a files block, one section definition per index, a
        ''' calculation line per section, a structure block, and the code block from GenerateCode.
        ''' Names like "W3-0" and "W3-1" tie these blocks together, and non-concrete indexes reuse
        ''' the first concrete index's section so every index still has a definition.
        ''' </summary>
        Public Function SetOneWallElementCaverFile(ByRef WEL As WallElement, ByRef iW As Integer, ByRef tempFile As String, ByVal WallBasicDes As String, CC As ConcreteCode, Jobname As String, ByRef UsesConcrete() As Boolean, ByRef MyI As ProjectInformation) As String
            '22-07-04 This new sub writes CIN file. It replaces the Function "Write_CAVFile".
            'INPUT CAVER FILE
            Dim Output As String = "*----------------------------------------------------------------" & vbNewLine
            Output += "*** REINFORCED CONCRETE MEMBER ANALYSIS FOR WALL ELEMENT " & CStr(iW) & ": name = " & WEL.Name & vbNewLine
            Output += "* select the ACTION file" & vbNewLine
            ' Each block opens with a keyword and ends with "fine". Lines starting with "*" are
            ' comments inside the .CIN file.
            Output += "files" & vbNewLine
            Output += "* selezione della base dati nomefile.dtb" & vbNewLine
            Output += "* call the .ACT file name" & vbNewLine
            Output += "acti " & Jobname & ".act" & vbNewLine
            Output += "* selection of extended print file" & vbNewLine
            Output += "este " & Jobname & ".ces" & vbNewLine
            Output += "* selection of RATIO file" & vbNewLine
            Output += "ratio " & Jobname & ".rat" & vbNewLine
            Output += "* end data set" & vbNewLine
            Output += "fine" & vbNewLine
            Output += "*----------------------------------------------------------------" & vbNewLine
            Output += vbNewLine

            Dim i, J, TotalNumberOfWallElements As Integer
            TotalNumberOfWallElements = WEL.IsActive.GetUpperBound(0)

            Dim Selected1 As Integer
            ' Selected1 stays 0 if no index uses concrete, so section 0 then serves as the
            ' fallback.
            For J = 0 To TotalNumberOfWallElements
                If UsesConcrete(J) = True Then
                    Selected1 = WEL.WallProperty(J)
                    Exit For
                End If
            Next
            Dim TH As Boolean
            Dim DT As Double
            Dim Examineddt As Boolean
            Dim OutputString, WallIdentity As String
            ' DT, TH and Examineddt are declared outside the loop and keep their values from the
            ' previous index unless WallUsesRConcrete sets them again.
            For J = 0 To TotalNumberOfWallElements
                If UsesConcrete(J) = True Then
                    'just use the first wall section concrete property for deffinitions as long as its dia, fc and fy
                    i = WEL.WallProperty(J)
                    WallUsesRConcrete(WallSections(i), TH, DT, MyI)
                    If DT > 0 Then Examineddt = True
                    ' Wall types other than 4 and 7 always have shear reinforcement checked, with
                    ' a shear area of at least 0.000001 so the checker never receives zero.
                    If WallSections(WEL.WallProperty(J)).WallType <> 4 And WallSections(WEL.WallProperty(J)).WallType <> 7 Then
                        Output += "* This is a pile wall, shear reinforcement must be specified in all cases" & vbNewLine
                        Examineddt = True
                        If DT = 0 Then
                            DT = 0.000001
                            Output += "* Wall shear area is zero, however, program assumes minimal shear area: " + CStr(DT) + " " + GeneralInfo.UnitA + "/" + GeneralInfo.UnitL + vbNewLine
                            Output += "* to avoid calculation errors." + vbNewLine
                        End If
                    End If
                Else
                    ' A non-concrete index reuses the fallback section and the DT left over from
                    ' the previous index, raised to 0.000001 if it is zero.
                    i = Selected1
                    If DT = 0 Then
                        DT = 0.000001
                        Output += "* Wall shear area is zero, however, program assumes minimal shear area: " + CStr(DT) + " " + GeneralInfo.UnitA + "/" + GeneralInfo.UnitL + vbNewLine
                        Output += "* to avoid calculation errors." + vbNewLine
                    End If
                End If
                Dim slabFS, slabB As Boolean
                ' Only index 0 is marked as the first section and only the last index as the final
                ' one. With a single index both flags are True.
                If J = 0 Then slabFS = True Else slabFS = False
                If J = TotalNumberOfWallElements Then slabB = True Else slabB = False
                'slabFS = TRUE for first slab section
                'slabB = true for last section of a slab.
                'Aug 21, 2018 we must created the rectangles due to skewed nature of sheeting
                WallIdentity = WallBasicDes & "-" & CStr(J)
                ' The section is written from the chosen wall section's first diaphragm together
                ' with its own steel and concrete moduli.
                OutputString = GenerateSectionFromSlabSI(WallIdentity, WallSections(i).Diaphragm(0), TH, WallSections(i).Esteel, WallSections(i).Econc, MyI, CC, Examineddt, DT, slabFS, slabB)

                Output += OutputString + vbNewLine

            Next
            ' The code-specific domain setting comes before "nuovo" and the list of sections to
            ' compute.
            Output += "  " + CC.CaverDominiumDES + vbNewLine
            Output += "  nuovo" & vbNewLine

            For i = 0 To TotalNumberOfWallElements
                ' One "calcola" line per index, using the same names as the section definitions
                ' above.
                Output += "  calcola " & WallBasicDes & "-" & CStr(i) & " X" & vbNewLine
            Next
            Output += "fine" & vbNewLine
            Output += "* CHECKING open data set for checking operations" & vbNewLine
            Output += "struttura" + vbNewLine
            Output += vbNewLine

            ' The structure block adds each index's element data under the same section name.
            For J = 0 To WEL.IsActive.GetUpperBound(0)
                OutputString = IncludeWallElementsOneStage(WEL, WallBasicDes & "-" & CStr(J), J)
                Output += OutputString & vbNewLine
            Next
            Output += "fine" & vbNewLine
            ' A single case is declared before the code parameters from GenerateCode.
            Output += "casi 1" & vbNewLine
            OutputString = GenerateCode(CC)
            Output += OutputString & vbNewLine
            Output += "fine" & vbNewLine
            Return Output

        End Function

        ''' <summary>
        ''' For each stage that is active and has concrete, it fills allowable moments by calling
        ''' the per-stage routine once for every column of MultL. It passes slab J and uses J as the
        ''' stage index. An exception stops the remaining columns for that outer stage only.
        ''' </summary>
        Sub WallElementAllowableMoments_STRChecksAllStages(ByRef MyW As WallElement, ByRef HasConcreteB() As Boolean, ByRef WSEC() As Slab)
            Dim iST, J, UB As Integer
            UB = MyW.IsActive.GetUpperBound(0)
            For itst = 0 To UB
                If MyW.IsActive(itst) = False Then Continue For
                If HasConcreteB(itst) = False Then Continue For
                'set iST for loop
                iST = itst
                Try
                    ' The second dimension of MultL decides how many slabs and indexes are
                    ' visited, so WSEC must have at least that many entries.
                    For J = 0 To MyW.MultL.GetUpperBound(1)
                        WallElementAllowableMoments_STRChecksStage(MyW, WSEC(J), HasConcreteB, J)
                    Next J
                Catch ex As Exception
                End Try
            Next 'Itst
        End Sub

        ''' <summary>
        ''' Fills column iST of MultL and MultR from the slab's moment envelope at each row's P
        ''' value, and does nothing for an inactive or non-concrete index.
        ''' </summary>
        Sub WallElementAllowableMoments_STRChecksStage(ByRef MyW As WallElement, ByRef WSEC As Slab, ByRef HasConcreteB() As Boolean, ByRef iST As Integer)
            If MyW.IsActive(iST) = False Then Exit Sub
            If HasConcreteB(iST) = False Then Exit Sub
            Dim J As Integer
            Dim ZZB, ZZC As Object
            Try
                ' The envelope at zero load is worked out once before the loop and reused for
                ' every row whose P is zero. If this call fails, ZZB and ZZC stay Nothing, which
                ' converts to 0.
                DetermineAllowableMomentsFromEnvelope(WSEC, ZZC, ZZB, 0, True)
            Catch ex As Exception
            End Try
            Dim Mpt, Mor As Double
            Try
                For J = 0 To MyW.MultL.GetUpperBound(0)
                    'don't get stuck with assuming the moment is really big
                    If MyW.P(J, iST) = 0 Then
                        ' Rows with zero load use the values from the zero-load call instead of
                        ' calling the envelope again.
                        Mpt = ZZB
                        Mor = ZZC
                    Else
                        Try
                            ' The load-dependent call fills Mor and Mpt, and a failure sets both
                            ' to 0 for that row only.
                            DetermineAllowableMomentsFromEnvelope(WSEC, Mor, Mpt, MyW.P(J, iST), True)
                        Catch ex As Exception
                            Mpt = 0
                            Mor = 0
                        End Try
                    End If
                    ' The third output of the envelope call goes to MultL and the second to MultR,
                    ' in the same order as the zero-load call.
                    MyW.MultL(J, iST) = Mpt
                    MyW.MultR(J, iST) = Mor

                Next J
            Catch ex2 As Exception
            End Try

        End Sub
    End Class

End Module
