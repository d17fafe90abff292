' Couples the program with an external steel member checker for one support at one stage, by
' writing its input files, running it and reading back the capacities it reports.
' Optimize_OneSupportOneStage clears old job files, writes the .STW input text and the .ACT load
' action file, runs steelw.exe when UseCaverEXE is set, and passes the .ERT lines to
' ReadExtraRatioResults_OneSupportOneStage. That parser writes axial force, moments and stress
' ratio into a Beam_Check and, when PassToStrutB is set, into the Support arrays for that stage.
' The other routines scale wall capacities per stage and assemble the input text for one strut.
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_SteelCodes

Partial Module MOD_SteelWorld
    Partial Public Class SteelWorld
        ''' <summary>
        ''' Parses only the first block that starts with a line reading exactly HEAD; every value is
        ''' read from fixed character columns, so each data line must be long enough for the widest
        ''' slice (column 72 plus 8 characters) or Substring throws.
        ''' </summary>
        Public Sub ReadExtraRatioResults_OneSupportOneStage(ByRef iST As Integer,
                                                            ByRef MySP As Support,
                                                            ByRef TS() As String,
                                                            ByRef MyU As Integer,
                                                            ByRef PassToAllowableB As Boolean,
                                                            ByRef PassToStrutB As Boolean,
                                                            ByRef MyBM As Beam_Check,
                                                            ByRef MySTR As Strut)

            Dim iLine As Integer
            Dim SFx As Double
            Dim SFy As Double

            ' With unit system 2 the factors stay at 1.0, so parsed values are stored as read; any
            ' other system converts from UnitConvert(1) into UnitConvert(MyU - 1).
            Dim UnitConvertor As New UnitConversion

            UnitConvertor.M = 1.0
            UnitConvertor.F = 1.0
            If MyU <> 2 Then
                UnitConvertor = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            End If
            iLine = 0
            For j = 0 To TS.GetUpperBound(0)
                If TS(j) = "HEAD" Then
                    ' Changing the loop variable skips the five header lines, and the next
                    ' increment makes the x-direction line the sixth line after HEAD.
                    j = j + 5
                    iLine = j

                    iLine = iLine + 1
                    Dim tmp As String = TS(iLine).Substring(16, 8)

                    Dim CLiQ As Double = CDbl(tmp)

                    ' A zero in columns 16 to 23 gives a zero x stress ratio; otherwise SFx is the
                    ' sum of the strut, pipe and brace fields at columns 32, 40 and 48, while the
                    ' later three fields do not enter it.
                    If CLiQ = 0 Then
                        SFx = 0
                    Else
                        tmp = TS(iLine).Substring(32, 8)
                        Dim StrutFx As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(40, 8)
                        Dim PipeFx As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(48, 8)
                        Dim BraceFx As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(56, 8)
                        Dim AeFx As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(64, 8)
                        Dim AiFx As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(72, 8)
                        Dim RotFx As Double = CDbl(tmp)

                        SFx = StrutFx + PipeFx + BraceFx
                    End If

                    ' The x-direction force and moment line is three lines below the x stress
                    ' line; the axial force is scaled by 1/1000 and both moments by 1/1,000,000
                    ' before use.
                    iLine = iLine + 3
                    tmp = TS(iLine).Substring(16, 12)
                    Dim Pu As Double = CDbl(tmp)

                    Pu = Pu / 1000.0
                    tmp = TS(iLine).Substring(28, 20)
                    Dim MxU As Double = CDbl(tmp)
                    MxU = MxU / 1000000.0

                    tmp = TS(iLine).Substring(48, 16)
                    Dim MyU1 As Double = CDbl(tmp)
                    MyU1 = MyU1 / 1000000.0

                    iLine = iLine + 1

                    ' Two more lines down is the y-direction stress line, laid out like the
                    ' x-direction one.
                    iLine = iLine + 1
                    tmp = TS(iLine).Substring(16, 8)

                    CLiQ = CDbl(tmp)

                    If CLiQ = 0 Then
                        SFy = 0
                    Else
                        tmp = TS(iLine).Substring(32, 8)

                        Dim StrutFy As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(40, 8)
                        Dim PipeFy As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(48, 8)
                        Dim BraceFy As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(56, 8)
                        Dim AeFy As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(64, 8)
                        Dim AiFy As Double = CDbl(tmp)
                        tmp = TS(iLine).Substring(72, 8)
                        Dim RotFy As Double = CDbl(tmp)

                        SFy = StrutFy + PipeFy + BraceFy
                    End If
                    iLine = iLine + 3
                    tmp = TS(iLine).Substring(16, 12)
                    Dim Pv As Double = CDbl(tmp)

                    Pv = Pv / 1000.0
                    tmp = TS(iLine).Substring(28, 20)
                    Dim MxV As Double = CDbl(tmp)
                    MxV = MxV / 1000000.0

                    tmp = TS(iLine).Substring(48, 16)
                    Dim MyV As Double = CDbl(tmp)
                    MyV = MyV / 1000000.0

                    iLine = iLine + 1

                    ' The smaller of each pair of x and y values is kept. For example, Pu = 250
                    ' and Pv = 180 after scaling give Pa = 180 times the force factor.
                    MyBM.Pa = Math.Min(Pu, Pv) * UnitConvertor.F
                    MyBM.MaX = Math.Min(MxU, MxV) * UnitConvertor.M
                    MyBM.MaY = Math.Min(MyU1, MyV) * UnitConvertor.M

                    ' For a beam laid flat the two moment capacities trade places, so MaX and MaY
                    ' follow the member's turned axes.
                    If MySTR.IsBeam = True And MySTR.IsFlat = True Then
                        Call SwapValues(MyBM.MaX, MyBM.MaY)
                    End If

                    ' The governing stress ratio is the larger of the two directions, rounded to
                    ' three decimals.
                    MyBM.StressCheck = Math.Round(Math.Max(SFx, SFy), 3)

                    ' The Support arrays for stage iST are written only when PassToStrutB is set;
                    ' PassToAllowableB chooses the allowable set over the ultimate set, and both
                    ' share StressCheckSTR.
                    If PassToStrutB Then
                        If PassToAllowableB = False Then
                            MySP.MxULT(iST) = MyBM.MaX
                            MySP.MyULT(iST) = MyBM.MaY
                            MySP.PultSTR(iST) = MyBM.Pa
                            MySP.StressCheckSTR(iST) = MyBM.StressCheck
                        Else
                            MySP.MxALL(iST) = MyBM.MaX
                            MySP.MyALL(iST) = MyBM.MaY
                            MySP.PallSTR(iST) = MyBM.Pa
                            MySP.StressCheckSTR(iST) = MyBM.StressCheck
                        End If
                    End If

                    ' Looks for the first later line whose first space-delimited token is
                    ' ENDCHECK, ignoring case; lines with no space or a leading space are passed
                    ' over.
                    j = iLine
                    For i = j + 1 To TS.GetUpperBound(0)
                        Dim iSpace As Integer = TS(i).IndexOf(" ")
                        If iSpace > 0 Then
                            Dim tmp2 As String = TS(i).Substring(0, iSpace)
                            If tmp2.ToUpper = "ENDCHECK" Then
                                iLine = i
                                GoTo 150
                            End If
                        End If
                    Next
                    ' With no ENDCHECK line the outer loop ends, so the values stored above stand
                    ' without any RATIO2 adjustment.
                    Exit For
150:
                    ' The RATIO2 line is expected three lines above ENDCHECK and the second ratio
                    ' on the line after it; a first token other than RATIO2 lets the outer loop
                    ' continue from the line after the y force line.
                    iLine = iLine - 3
                    Dim iSpace2 As Integer = TS(iLine).IndexOf(" ")
                    Dim tempStr As String = TS(iLine).Substring(0, iSpace2)
                    If tempStr.ToUpper <> "RATIO2" Then
                        j = j + 1
                    Else
                        ' Both ratios are read from columns 24 to 31, and the larger one governs.
                        tmp = TS(iLine).Substring(24, 8)
                        Dim Ratio2 As Double = CDbl(tmp)
                        tmp = TS(iLine + 1).Substring(24, 8)
                        Dim Ratio3 As Double = CDbl(tmp)

                        Ratio2 = Math.Max(Ratio2, Ratio3)
                        ' A larger extra ratio scales all capacities down by StressCheck / Ratio2.
                        ' For example, StressCheck 0.8 and Ratio2 1.0 give 0.8, so Pa = 180
                        ' becomes 144 and StressCheck becomes 1.0.
                        If Ratio2 > MyBM.StressCheck Then

                            CLiQ = MyBM.StressCheck / Ratio2

                            If PassToStrutB Then
                                If PassToAllowableB = False Then
                                    MySP.MxULT(iST) *= CLiQ
                                    MySP.MyULT(iST) *= CLiQ
                                    MySP.PultSTR(iST) *= CLiQ
                                    MySP.StressCheckSTR(iST) = Ratio2
                                Else
                                    MySP.MxALL(iST) *= CLiQ
                                    MySP.MyALL(iST) *= CLiQ
                                    MySP.PallSTR(iST) *= CLiQ
                                    MySP.StressCheckSTR(iST) = Ratio2
                                End If
                            End If

                            MyBM.Pa *= CLiQ
                            MyBM.MaX *= CLiQ
                            MyBM.MaY *= CLiQ
                            MyBM.StressCheck = Ratio2

                        End If
                        ' Once a RATIO2 line is handled, parsing stops whether or not it raised
                        ' the ratio.
                        GoTo 200
                    End If
                End If
            Next

200:
        End Sub
        ''' <summary>
        ''' Applies only to LRFD codes. For each active stage it chooses a wall factor and passes it
        ''' to Mcap_DIVIDE and Vcap_DIVIDE when it differs from 1.0.
        ''' </summary>
        Public Sub DivideWallCapsIfRequired(ByRef MyW As Wall,
                                        ByRef DS As DesignSection,
                                        ByRef MyC As Steel_Code,
                                        ByVal UserCodeIndex1 As Integer)
            If MyC.IsLRFD = False Then
                Exit Sub
            End If

            Dim F As Double = 1.0

            Try
                ' Stages are the second dimension of MyW.M. Any exception ends the loop at once
                ' and is swallowed by the empty Catch, so later stages are left as they are.
                For S = 0 To MyW.M.GetUpperBound(1)
                    If MyW.IsActive(S) = False Then GoTo SkipStage
                    ' F is reset for each stage so that a factor from one stage does not carry
                    ' into the next.
                    F = 1.0
                    If DS.Stages(S).UseWallFS Then
                        F = DS.Stages(S).FS_STR_Wall
                    End If
                    ' Later sources override earlier ones: the stage wall factor, then the soil
                    ' code case F_Wall, then case 0 of the user soil code. For example, a stage
                    ' factor of 1.5 with an enabled soil code F_Wall of 1.2 gives F = 1.2.
                    If DS.Stages(S).SoilCode_Use Then
                        Dim iSoilDes As Integer = DS.Stages(S).SoilCode_Index
                        Dim iSoilCase As Integer = DS.Stages(S).SoilCode_Case
                        If SoilCodes(iSoilDes).S(iSoilCase).UseWallFS Then
                            F = SoilCodes(iSoilDes).S(iSoilCase).F_Wall
                        End If
                    End If
                    If DS.Stages(S).UseMultipleCodes Then
                        If UserSoilCodes(UserCodeIndex1).S(0).UseWallFS Then
                            F = UserSoilCodes(UserCodeIndex1).S(0).F_Wall
                        End If

                    End If
                    ' A factor of exactly 1.0 means no division is needed, so the capacities are
                    ' left unchanged.
                    If F <> 1.0 Then
                        Call Mcap_DIVIDE(S, MyW, F)
                        Call Vcap_DIVIDE(S, MyW, F)
                    End If

SkipStage:
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' For pipe walls that include a concrete cap, compares the beam's stored area with the
        ''' area from PipeA. When the two differ, it passes their ratio to Vcap_DIVIDE for every
        ''' stage in W.M, active or not.
        ''' </summary>
        Public Sub DividePipeWallShearCapIfRequired(ByRef W As Wall)
            If W.Beam.IsPipe And W.PipesIncludeConcreteCap Then
                Dim CE As Double = PipeA(W.Beam.D, W.Beam.tP, 8)
                Dim TS As Double = W.Beam.A
                ' Rounding both areas to eight decimals keeps tiny floating-point differences from
                ' causing a division. For example, A = 30 and PipeA = 20 give F = 1.5.
                If Math.Round(TS, 8) = Math.Round(CE, 8) Then Exit Sub
                Dim F As Double = TS / CE
                For S = 0 To W.M.GetUpperBound(1)
                    Call Vcap_DIVIDE(S, W, F)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Each extension is deleted in its own Try, so a missing or locked file does not stop the
        ''' others. tempDIR is joined directly to Jobname, so it must already end with a path
        ''' separator.
        ''' </summary>
        Public Sub DeleteJobnameFiles(ByRef tempDIR As String,
                                      ByRef Jobname As String)
            Dim T As String

            'Delete *.act
            Try
                T = tempDIR & Jobname & ".act"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try
            'Delete *.ERT
            Try
                ' Removing an old .ERT matters because Optimize_OneSupportOneStage parses that
                ' file after the run, and a file left from an earlier job would otherwise be read
                ' as fresh results.
                T = tempDIR & Jobname & ".ERT"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try

            Try
                T = tempDIR & Jobname & ".EXT"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try

            Try
                T = tempDIR & Jobname & ".RAT"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try

            Try
                T = tempDIR & Jobname & ".SIN"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try

            Try
                T = tempDIR & Jobname & ".SOU"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try

            Try
                T = tempDIR & Jobname & ".STW"
                My.Computer.FileSystem.DeleteFile(T)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Runs one full check cycle for support iSP at stage iST; the results reach the caller
        ''' through SP and MyBM, which are updated by ReadExtraRatioResults_OneSupportOneStage.
        ''' </summary>
        Public Sub Optimize_OneSupportOneStage(ByRef SteelCodeIndex As Integer,
                                               ByRef SP As Support,
                                               ByRef STR As Strut,
                                               ByRef iSP As Integer,
                                               ByVal iST As Integer,
                                               ByRef MSTL() As StructuralMaterial,
                                               ByRef MyI As ProjectInformation,
                                               ByVal tempDir As String,
                                               ByVal DES As String,
                                               ByVal JobName As String,
                                               ByRef PassToALLowableB As Boolean,
                                               ByRef PassToStrutB As Boolean,
                                               ByRef MyBM As Beam_Check)

            Dim userName As String
            Dim MatS() As String
            Dim Str1 As String

            Dim TempFile As String = DES
            Dim strFile As String = tempDir & JobName
            Dim Caver As String

            Caver = ParentDirectory & "stlw\steelw.exe"
            ' Old job files are cleared first, so that the .ERT check below finds only output from
            ' this run.
            Call DeleteJobnameFiles(tempDir, JobName)

            ' The text returned here is replaced on the next line; MatS, as it stands after this
            ' call, is passed to the file builder.
            Str1 = SetSteelMaterials(MSTL, MatS, MyI, True)

            Str1 = SetOneSupportOneStageSteelWorldFile(SP, iSP, iST, STR, MyI, tempDir, DES, MatS, MSTL, SteelCodeIndex, JobName)

            ' The input file and the action file share file number 17, so each must be closed
            ' before the next FileOpen uses that number.
            FileOpen(17, strFile & ".STW", OpenMode.Output)
            PrintLine(17, Str1)
            FileClose(17)

            ' The .ACT name matches the FILE ACTIONS line that the input text points to.
            Str1 = "* LOAD ACTION FILE FOR SUPPORT " & iSP & vbNewLine
            Str1 &= PassSupportResultsToActFileOneStage(SP, iSP, STR.Rotation, DES, iST)
            FileOpen(17, strFile & ".ACT", OpenMode.Output)
            PrintLine(17, Str1)
            FileClose(17)

            ' The current directory is set to the job folder before the external program starts.
            My.Computer.FileSystem.CurrentDirectory = tempDir
            If UseCaverEXE Then
                userName = "1234567890123456"

                ' The command line is three quoted arguments: the executable path, the job path
                ' without the extension (with any quote marks stripped) and the userName string.
                Str1 = Chr(34) & Caver & Chr(34) & " " & Chr(34) & strFile.Replace(Chr(34), "") & Chr(34) & " " & Chr(34) & userName & Chr(34)
                TempFile = My.Computer.FileSystem.CurrentDirectory.ToString
                ' Wait is True, so this call blocks until the program exits and its .ERT output
                ' exists before it is read.
                Shell(Str1, vbHide, True)
            Else

                ' This branch starts no program; it only shows the job path when ShowDebugMsg is
                ' set, so the .ERT read below finds output only if some other step made it.
                Dim dll As String
                Dim Ver As String
                Try
                    dll = strFile
                    Ver = "128"
                    If ShowDebugMsg Then
                        Dim s As String = "SteelWorld file for GenerateFiles_OneSupportOneStage, dll: " & vbNewLine
                        s &= dll
                        MsgBox(s, 0, "Note: Debug Message")
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, 0, "ERROR: Error with Caver.Dll")
                    GoTo skip
                End Try
            End If

            Dim iline As Integer
            Dim Temp() As String

            Dim InFile As String
            InFile = strFile & ".ERT"
            ' If the result file cannot be read, found is False, and SP and MyBM keep their values
            ' from before the call.
            Dim found As Boolean = ReadFileToStringArray(InFile, Temp, 217)

            If found Then
                Call ReadExtraRatioResults_OneSupportOneStage(iST, SP, Temp, MyI.UnitSystem, PassToALLowableB, PassToStrutB, MyBM, STR)
            End If
skip:
            iline = 0

        End Sub
        ''' <summary>
        ''' Builds the checker input text for one strut at one stage and returns it without writing
        ''' any file. Its lines name the job's .ACT file, the units, materials, section and strut,
        ''' an ALL_STAGES include, optional EC3 gamma factors and the CHECK command.
        ''' </summary>
        Public Function Optimize_SetBeamRange(ByRef SP As Support,
                                              ByRef iSP As Integer,
                                              ByVal iST As Integer,
                                              ByRef STR As Strut,
                                              ByRef MyI As ProjectInformation,
                                              ByRef tempFile As String,
                                              ByVal StrutDes As String,
                                              ByVal MatS() As String,
                                              ByRef MSTL() As StructuralMaterial,
                                              ByVal SteelCodeIndex As String,
                                              ByVal JobName As String) As String

            Dim i, d, s As Integer

            Dim Beam() As String
            Dim Ad() As Double
            Dim Ix() As Double
            Dim Clip() As Double
            Dim Tnom() As Integer

            Dim LastBracket As Boolean = False

            Dim Str3 As String

            Dim iDA As Boolean = False

            Dim Condition As String

            Dim ASD_IBC_TimberP As Integer = 1

            Dim SectionLength As Double
            Dim FT_to_IN As Double = 12.0
            Dim CM3_TO_IN3 As Double = 1.0
            Dim CM4_TO_IN4 As Double = 1.0

            Dim MyU As UnitConversion
            Dim iU As Integer = MyI.UnitSystem

            ' The conversion target depends on the database: the non-metric database converts from
            ' unit systems 2 and above into UnitConvert(0), while the metric one converts any
            ' system other than 2 into UnitConvert(1).
            If (Not ReadMetricSteelMemberDatabase) Then
                If iU >= 2 Then
                    MyU = DetermineUnitConvertor(UnitConvert(iU - 1), UnitConvert(0))

                    Dim UI As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(iU - 1))

                    ' The volume factor is the cube of the reciprocal of the length factor; for
                    ' example, Dx = 2 gives 0.125.
                    CM3_TO_IN3 = 1.0 / Math.Pow(MyU.Dx, 3.0)
                    FT_to_IN = MyI.ConvLD
                    CM4_TO_IN4 = MyI.ConvE
                End If
            Else
                If iU <> 2 Then
                    MyU = DetermineUnitConvertor(UnitConvert(iU - 1), UnitConvert(1))

                    Dim UI As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(iU - 1))

                    CM3_TO_IN3 = 1.0 / Math.Pow(MyU.Dx, 3.0)
                    FT_to_IN = MyI.ConvLD
                    CM4_TO_IN4 = MyI.ConvE
                End If
            End If

            Dim NewS As Integer = 1
            ' Loads the section list for the size standard of the current design section (index
            ' nDesignSection) into the five parallel arrays.
            Call UpdateBeamListFromDataBase_ARRAY(Beam, Ad, Ix, Clip, Tnom, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, NewS)
            d = Beam.GetUpperBound(0)

            Dim tempd As Double

            ' The elevation is rounded to three decimals in the heading comment line.
            Dim Str1 As String = "* STEEL MEMBER ANALYSIS FOR SUPPORT " & iSP & ": at Elevation=" & Math.Round(SP.Z, 3) & ", STAGE: " & iST & vbNewLine
            Str1 &= "DEFAULT TRACTION=" & ASD_IBC_TimberP & vbNewLine


            Str1 &= "FILE ACTIONS=" & JobName & ".ACT" & vbNewLine

            ' Unit system 1 always uses kip as the force unit; any other system uses the project's
            ' force unit.
            If MyI.UnitSystem = 1 Then
                Str1 &= "UNITS l=" & MyI.UnitL & " F= kip" & vbNewLine
            Else
                Str1 &= "UNITS l=" & MyI.UnitL & " F=" & MyI.UnitF & vbNewLine
            End If

            Str3 = SetSteelMaterials(MSTL, MatS, MyI, True)
            Str1 &= Str3

            Str1 &= "* SUPPORT & " & iSP & ", DESIGNATION: " & STR.Name & vbNewLine
            ' The support number is prefixed to the strut name, so that the same strut name on
            ' different supports gives different section names.
            Dim UserSectionN As String = iSP & STR.Name

            Str3 = Set_BeamSection(UserSectionN, STR, MyI)
            Str1 &= Str3

            Str3 = PassStrutToSteelWorld(SP, iSP, STR, iST, StrutDes, UserSectionN, MatS(STR.SteelMatIndex))
            Str1 &= Str3


            ' The stage set name used here must match the one given to SetCHECK below, or the
            ' check would refer to an undefined include.
            Str3 = SetINCLUDE("ALL_STAGES", 1, 1, 1.0, 0, 0, 0)
            Str1 &= Str3

            ' Custom partial factors are written only for codes that request them.
            If SteelCodes(SteelCodeIndex).UseCustomGammaForSTLW Then
                Str1 &= vbNewLine
                Str1 &= "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " & SteelCodes(SteelCodeIndex).Name & vbNewLine
                Str1 &= "  EC3 gammaM0=" & SteelCodes(SteelCodeIndex).GammaM0 & " gammaM1=" & SteelCodes(SteelCodeIndex).GammaM1 & " gammaM2=" & SteelCodes(SteelCodeIndex).GammaM2 & vbNewLine
                Str1 &= vbNewLine
            End If


            Dim LineCounter As Integer = 0

            ' The condition string for the chosen steel code is built with LastBracket set to
            ' False and passed to the CHECK command.
            Condition = SetSteelCodeString(SteelCodeIndex, LastBracket, False)

            Str3 = SetCHECK(JobName, Condition, "ALL_STAGES")
            Str1 &= Str3

            Return Str1
        End Function
    End Class
End Module
