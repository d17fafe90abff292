' Runs the nonlinear elastoplastic spring analysis of one design section through three external
' console programs, then loads their results back into the section. The generated model text goes
' to a ".d" file and a command script to a ".kbd" file. wgen, PMain and ppara then run in that
' order, each waiting for the previous one to end, and the exported ".XYE" table is read into the
' walls. With results loaded, the left wall and, when used, the right wall get per-stage spring
' and earthquake arrays, surcharges, water pressures and basal and passive safety factors, and
' forces can be scaled by a global multiplier. Progress goes to TXT_Up, PBAR and the scratch log,
' journal messages are shown last, and the run files can be copied into a per-project folder.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO


Partial Module MOD_PARATIE
    ' ALL PARATIE CALC SUBs SHOULD BE DEFINED HERE
    Function PARATIE_RunFile(s As String, MyJobName As String, ByRef MySoils() As MODsoils.Soil, ByRef SoilCodeIndex1 As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef TXT_Up As System.Windows.Forms.TextBox, _
     ByRef nDES As Integer, ByRef PBAR As System.Windows.Forms.ProgressBar, ByRef PBARbase As Integer, ByRef UseCustomLineMode As Boolean) As Boolean
        Dim EQ_Message As String
        ' The culture's decimal separator decides two conversions: commas become points in the
        ' text written to the .d file, and points become commas in the .XYE text read back.
        Dim DecimalChar As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim m_Pex As Double
        Dim TempSc As MOD_SoilCodes.General_SoilCode
        Dim TempPath As String
        'INIT IMPACTS
        Dim aSurcharge() As Integer
        ' These per-stage arrays, and aSurcharge above, are filled by
        ' CalculateImpactStressesForPARATIE only when the right wall is used. Otherwise they stay
        ' Nothing. They are passed to the .d generator and, after the solution, drive the final
        ' wall-load placement indexed by stage number.
        Dim aWall() As Integer
        Dim aDistance() As Double
        Dim aPressure() As Double
        Dim aSurchargeWidth() As Double
        Dim aSurchargeAngle() As Double
        Dim aOffset() As Double
        Dim aInfluence() As Boolean
        Dim aLoad() As Double
        Dim dVal As Double
        ' Left (L) and right (R) wall copies of the vertical stress and water arrays. They are
        ' taken before the classic vertical stresses are recalculated for earthquake stages and
        ' are written back once the stage loops finish.
        Dim SaveL1(,) As Double, SaveL2(,) As Double, SaveL3(,) As Double, SaveL4(,) As Double, SaveL5(,) As Double, SaveL6(,) As Double
        Dim SaveR1(,) As Double, SaveR2(,) As Double, SaveR3(,) As Double, SaveR4(,) As Double, SaveR5(,) As Double, SaveR6(,) As Double
        Dim EQ_Dynamic As Boolean
        Dim b As String
        Dim MyTxt As String
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        Dim FILE1 As String
        Dim MyDrawPath As String
        Dim MessageTXT As String
        Dim INPUTLINE As String
        Dim TABLINE As String
        Dim strPassword As String
        Dim DRIVE_Side As Integer
        Dim Line_nD As Integer
        Dim Line_NDIVS As Integer
        Dim EQ_WallRigid As Boolean
        Dim AnyEQ As Boolean
        Dim EQ_Use As Boolean
        Dim STRIP_Paratie As Boolean
        Dim EQ_WallFlexible As Boolean
        Dim DriveEarthMultiplier As Double
        Dim DirExists As Boolean

        ' Becomes True once the main Try block completes, which includes the case where the
        ' results could not be read and the inner handler reported it. It stays False only when an
        ' exception reaches the outer handler.
        Dim RetVal As Boolean = False
        Dim RPath As String = "C:\Program Files\PeldeRo\Paratie7.0\"
        RPath = "C:\Program Files\ZalreRel\DEEP08-Contractor\ParatieFiles\"
        RPath = "C:\ZalreRel\Visual Studio Software Development\Visual Studio Projects\DEEP-PARATIE08\DEEP\ParatieFiles\"

        ' These starting tool paths are replaced inside the Try with paths under PARATIE_FOLDER
        ' before any tool is started.
        Dim Pmain As String = RPath & "Pmain.exe"
        Dim PPARA As String = RPath & "ppara.exe"
        Dim wgen As String = RPath & "wgen.exe"
        ' Later steps read TempSc.S(0) after Return_TempUserCode fills it, so the array needs
        ' element 0 from the start.
        ReDim TempSc.S(0)
        ' Starts at zero and is passed to every Calc_ALL_WallSurcharges call, for both walls and
        ' all stages.
        Dim CNT As Integer = 0
        ' Command script written to the .kbd file before wgen runs. Its lines are separated by CR
        ' LF, and wgen is started with the "kbd" argument.
        Dim tempStr As String = "set country english" & vbCrLf
        tempStr &= "read" & vbCrLf
        tempStr &= "gdev hpgl dummy" & vbCrLf
        tempStr &= "End" & vbCrLf
        tempStr &= "s" & vbCrLf
        ' Progress step per pass, with eight passes in total. Example: 4 stages (upper bound 3)
        ' gives 0.5 per pass, so pass 8 puts the bar at PBARbase + 4, one unit per stage.
        Dim dFraction As Double = (DS.Stages.GetUpperBound(0) + 1) / 8.0
        Dim nPass As Integer = 0
        ' Indentation prefix for messages in the scratch log and for the calculation helpers that
        ' accept it.
        Dim MyTAB As String = vbTab & vbTab
        ' Writes a banner into the scratch log so this section's messages can be told apart from
        ' earlier ones.
        MOD_ScratchWriter.MyScratch.WriteMSG(" " & vbCrLf & " ")
        MessageTXT = "********************************************************************************"
        MOD_ScratchWriter.MyScratch.WriteMSG(MessageTXT)
        MOD_ScratchWriter.MyScratch.WriteMSG(MessageTXT)
        MessageTXT = "** START NON-LINEAR ELASTOPLASTIC SOLUTION FOR DESIGN SECTION " & DS.Name
        MOD_ScratchWriter.MyScratch.WriteMSG(MessageTXT)

        Try
            FILE1 = ModMain.ParentDirectory
            ' With the setting off, the tools run in the folder the caller wrote s into.
            If ModMain.WriteTemporaryFilesInMyDocuments Then
                TempPath = PARATIE_TemporaryDirectory
            Else
                ' Removes the job name from the end of the full path of s to get its folder.
                ' Example: s = "D:\runs\JOB1" with MyJobName "JOB1" gives "D:\runs\". This assumes
                ' s ends with MyJobName.
                TempPath = IO.Path.GetFullPath(s)
                TempPath = TempPath.Substring(0, TempPath.Length - MyJobName.Length)
            End If
            ' Each name is appended straight onto PARATIE_FOLDER, so that value must end with a
            ' path separator.
            wgen = PARATIE_FOLDER & "wgen.exe"
            Pmain = PARATIE_FOLDER & "PMain.exe"
            PPARA = PARATIE_FOLDER & "ppara.exe"
            If ModMain.Show_SpringFiles Then MsgBox("PARATIE FILE LOCATIONS" & vbCrLf & wgen & vbCrLf & Pmain & vbCrLf & PPARA)
            ' Applies the clay limit to the soils of the section's boring before the model text is
            ' generated from them.
            PARATIE_CLAY_FcvFpeakLimit(ModBorings.Borings(DS.BoringIndex), MySoils)
            ' Impact stresses from loads near the second wall are needed only for two-wall
            ' sections. Any failure leaves the impact arrays unset and is not reported.
            If DS.UseRightWall Then
                Try
                    MessageTXT = ""
                    CalculateImpactStressesForPARATIE(DS, aSurcharge, aDistance, aPressure, aSurchargeWidth, aInfluence, aWall, aSurchargeAngle, aOffset, aLoad, m_Pex, MyTAB)
                    If MessageTXT <> "" Then
                        MOD_ScratchWriter.MyScratch.WriteMSG(MessageTXT)
                        MessageTXT = ""
                    End If
                Catch ex As Exception
                End Try
            End If
            ' Old outputs are deleted first so a stale .XYE from an earlier run is never read. It
            ' also makes the later existence test of .XYE meaningful: a missing file means the
            ' tools produced no results. Each delete ignores a missing file.
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".d")
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".D51")
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".INP")
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".OUT")
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".DTB")
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".JOU")
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(TempPath & MyJobName & ".XYE")
            Catch ex As Exception
            End Try
            ' New messages are put in front of the existing text, so the latest step appears at
            ' the top of TXT_Up.
            ModMain.Calc_Message = "Final spring model generation" & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            ' Spring results are marked as not calculated before the run. If the run fails, the
            ' flags are not left showing an earlier result.
            For j = 0 To DS.Stages.GetUpperBound(0)
                DS.Stages(j).SpringIsCalculated = False
                If DS.UseRightWall Then DS.StagesR(j).SpringIsCalculated = False
            Next
            b = ""
            Try
                ' Builds the whole model text in memory. If this throws, a message box is shown
                ' and b stays empty, so an empty .d file is still written and the tools still run.
                b = Generate_PARAGEN_FILE_NEW(DS.MyWall, DS.Stages, DS.Supports, DS.Water(0), DS.ProjectInfo, ModBorings.Borings(DS.BoringIndex), False, MySoils, SoilCodeIndex1, DS, aInfluence, aWall, aDistance, aPressure, aSurchargeWidth, ModMain.Concrete, ModMain.Steel, ModMain.RebarSteel, ModMain.UserMat, nDES, aSurchargeAngle, aOffset, aLoad, OptionIgnoreParatieCommentsB, UseCustomLineMode)
                nPass = 1
                MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
                PBAR.Refresh()
            Catch ex As Exception
                MsgBox("Error generating .d file" & vbCrLf & ex.ToString(), MsgBoxStyle.OkOnly, "Error: Generation of .d file")
            End Try
            ' The external tools read points as decimal marks. Example: "12,5" becomes "12.5".
            ' Every comma in the text is replaced.
            If DecimalChar = "," Then b = b.Replace(",", ".")
            Try
                ' Closes anything left open on file number 15 so the FileOpen below does not fail
                ' on a busy file number.
                FileClose(15)
            Catch ex As Exception
            End Try
            ' The .d and .kbd files are written at s, while the tools run in TempPath. The two
            ' places match when TempPath was derived from s.
            FileOpen(15, s & ".d", OpenMode.Output)
            PrintLine(15, b)
            FileClose(15)
            Try
                FileClose(15)
            Catch ex As Exception
            End Try
            FileOpen(15, s & ".kbd", OpenMode.Output)
            PrintLine(15, tempStr)
            FileClose(15)
            ' The wgen and PMain commands name files only by job name, so they are resolved
            ' relative to this working directory.
            My.Computer.FileSystem.CurrentDirectory = TempPath
            MyDrawPath = TempPath
            MyTxt = wgen & " " & MyJobName & " kbd < " & MyJobName & ".d"
            ' The second form, with the tool path in quotes, replaces the first so that paths with
            ' spaces stay one argument.
            MyTxt = """" & wgen & """ " & MyJobName & " kbd < " & MyJobName & ".d"
            ModMain.Calc_Message = "Call wgen: " & MyTxt & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            ' Hidden window, and Wait = True blocks until wgen exits, so PMain never starts before
            ' the model files exist.
            Shell(MyTxt, AppWinStyle.Hide, True)
            nPass = 2
            MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
            PBAR.Refresh()
            ModMain.Calc_Message = "Final spring model analysis" & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            nPass = 3
            MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
            PBAR.Refresh()
            ' The command actually run is the second form below, which passes strPassword in place
            ' of SOLV. The progress text still shows this first form.
            MyTxt = """" & Pmain & """ " & MyJobName & " SOLV > tempjb1"
            ModMain.Calc_Message = "Call Para: " & MyTxt & vbCrLf
            strPassword = "1234567890123456"
            MyTxt = """" & Pmain & """ " & MyJobName & " " & strPassword & " > tempjb1"
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            ' Blocks until the solver finishes. Nothing checks its exit code; success is judged
            ' later only by whether the .XYE file can be opened.
            Shell(MyTxt, AppWinStyle.Hide, True)
            nPass = 4
            MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
            PBAR.Refresh()
            ModMain.Calc_Message = "Final spring model output generation" & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            nPass = 5
            MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
            MyTxt = PPARA & " " & TempPath & MyJobName & " export"
            ' Unlike the other two tools, ppara receives the job as a full quoted path in
            ' TempPath, followed by the export keyword.
            MyTxt = """" & PPARA & """ """ & TempPath & MyJobName & """ export"
            ModMain.Calc_Message = "Call PostPara: " & MyTxt & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            ' Blocks until the export finishes, so the .XYE file is complete before it is read
            ' below.
            Shell(MyTxt, AppWinStyle.Hide, True)
            nPass = 6
            MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
            ModMain.Calc_Message = "Final spring model output retrieval" & vbCrLf
            ModMain.Calc_Message &= "Please wait." & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
            ' Opening the .XYE file throws when the tools produced no export. Control then goes to
            ' the exRead handler, which decides between a read error and a non-converged model.
            Try
                TABLINE = ""
                INPUTLINE = ""
                MyTxt = TempPath & MyJobName & ".XYE"
                FileOpen(16, MyTxt, OpenMode.Input)
                ' In full-read mode the whole file is collected into one string and parsed from
                ' memory. Otherwise FILE_PAR_ResultsToDeep reads straight from file number 16.
                If ModMain.UseFullFileRead Then
                    Do While Not EOF(16)
                        INPUTLINE = LineInput(16)
                        TABLINE = TABLINE & INPUTLINE & vbCrLf
                    Loop
                    ' The reverse of the conversion done before writing: points become commas so
                    ' the parser can read numbers in the current culture.
                    If DecimalChar = "," Then TABLINE = TABLINE.Replace(".", ",")
                    ModMain.Calc_Message = "Read Paratie results: " & MyTxt & vbCrLf
                    TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
                    TXT_Up.Refresh()
                    PAR_ResultsToDeep(TABLINE, DS.ProjectInfo.UnitSystem, DS, TXT_Up)
                Else
                    FILE_PAR_ResultsToDeep(DS.ProjectInfo.UnitSystem, DS, TXT_Up, 16)
                End If
                Try
                    FileClose(16)
                Catch ex As Exception
                End Try
                nPass = 7
                MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
                Try
                    ' The node count comes from the upper bound of dx, and the Poisson arrays get
                    ' Nd + 1 slots. Example: dx with 101 entries gives Nd = 100, so nPoissonI
                    ' spans 0..100 and EQI is 101 by the number of stages.
                    DS.MyWall(0).Nd = DS.MyWall(0).dx.GetUpperBound(0)
                    Line_nD = DS.MyWall(0).Nd
                    ReDim DS.MyWall(0).nPoissonI(DS.MyWall(0).Nd)
                    ReDim DS.MyWall(0).nPoissonJ(DS.MyWall(0).Nd)
                    ReDim DS.MyWall(0).SpLI(DS.MyWall(0).Nd).IsActive(DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).SpLJ(DS.MyWall(0).Nd).IsActive(DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).SpRI(DS.MyWall(0).Nd).IsActive(DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).SpRJ(DS.MyWall(0).Nd).IsActive(DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).EQI(Line_nD, DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).EQJ(Line_nD, DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).EQIw(Line_nD, DS.Stages.GetUpperBound(0))
                    ReDim DS.MyWall(0).EQJw(Line_nD, DS.Stages.GetUpperBound(0))
                    ' Recomputes the Poisson values into the arrays just sized. Any failure in
                    ' this block is ignored and the left wall keeps whatever was set before the
                    ' failure.
                    ModMain.ReSet_PoissonVALS(ModBorings.Borings(DS.BoringIndex), DS.MyWall(0), DS.Stages, DS.Water(0), MySoils, DS.ProjectInfo)
                Catch ex As Exception
                End Try
                ' The right wall is handled only when it is enabled and a second wall entry
                ' exists. This block has no own handler, so an error here goes to the exRead
                ' handler.
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    DS.MyWall(1).Nd = DS.MyWall(1).dx.GetUpperBound(0)
                    Line_NDIVS = DS.MyWall(1).Nd
                    ReDim DS.MyWall(1).nPoissonI(DS.MyWall(1).Nd)
                    ReDim DS.MyWall(1).nPoissonJ(DS.MyWall(1).Nd)
                    ReDim DS.MyWall(1).SpLI(DS.MyWall(1).Nd).IsActive(DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).SpLJ(DS.MyWall(1).Nd).IsActive(DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).SpRI(DS.MyWall(1).Nd).IsActive(DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).SpRJ(DS.MyWall(1).Nd).IsActive(DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).EQI(Line_NDIVS, DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).EQJ(Line_NDIVS, DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).EQIw(Line_NDIVS, DS.StagesR.GetUpperBound(0))
                    ReDim DS.MyWall(1).EQJw(Line_NDIVS, DS.StagesR.GetUpperBound(0))
                    ModMain.ReSet_PoissonVALS(ModBorings.Borings(DS.BoringIndex), DS.MyWall(1), DS.StagesR, DS.Water(1), MySoils, DS.ProjectInfo)
                End If
                ' Finds each stage's excavation index for each wall. A lookup that throws records
                ' 0 for that stage.
                For j = 0 To DS.Stages.GetUpperBound(0)
                    Try
                        DS.MyWall(0).iExc(j) = ModMain.Find_iExc(DS.MyWall(0), DS.Stages(j))
                    Catch ex As Exception
                        DS.MyWall(0).iExc(j) = 0
                    End Try
                    If DS.UseRightWall Then
                        Try
                            DS.MyWall(1).iExc(j) = ModMain.Find_iExc(DS.MyWall(1), DS.StagesR(j))
                        Catch ex As Exception
                            DS.MyWall(1).iExc(j) = 0
                        End Try
                    End If
                Next
                ' The stage-0 setting decides the strip option for every stage.
                STRIP_Paratie = DS.Stages(0).STRIP_UseParatie
                AnyEQ = False
                ' Only when some stage on either wall uses earthquakes are the arrays saved and
                ' the classic vertical stresses recalculated. The saved copies are written back
                ' after the stage loops below.
                If STRIP_Paratie Then
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        If DS.Stages(j).EQ_Use Then AnyEQ = True
                        If DS.UseRightWall Then
                            If DS.StagesR(j).EQ_Use Then AnyEQ = True
                        End If
                    Next
                    If AnyEQ Then
                        Paratie_CopyWallVerticalAndWaterArrays(DS.MyWall(0), SaveL1, SaveL2, SaveL3, SaveL4, SaveL5, SaveL6, False)
                        If DS.UseRightWall Then
                            Paratie_CopyWallVerticalAndWaterArrays(DS.MyWall(1), SaveR1, SaveR2, SaveR3, SaveR4, SaveR5, SaveR6, False)
                        End If
                        Paratie_CalculateClassicVerticalStresses(DS, DS.MyWall, DS.Stages, DS.Water(0), ModBorings.Borings(DS.BoringIndex), MySoils, DS.ProjectInfo, SoilCodeIndex1, UseCustomLineMode)
                    End If
                End If
                ' Left wall, stage by stage: spring strengths first, then surcharges, net water
                ' pressures, flow and gradient checks, and basal safety factor. Each stage reloads
                ' the temporary soil code it uses.
                Try
                    ModMain.SetUp_SoilSpringStrengths(ModBorings.Borings(DS.BoringIndex), DS.MyWall(0), DS.Stages, DS.Water(0), MySoils, MOD_SoilCodes.UserSoilCodes(SoilCodeIndex1), DS, False, 0, UseCustomLineMode)
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        ModMain.Return_TempUserCode(j, DS, SoilCodeIndex1, TempSc)
                        DRIVE_Side = DS.Stages(j).DR_Side
                        EQ_WallRigid = True
                        EQ_WallFlexible = False
                        EQ_Use = DS.Stages(j).EQ_Use
                        ' Earthquake methods 4 and 6 select a flexible, dynamic wall, but
                        ' EQ_WallIsRigid overrides that. Example: method 6 with the rigid flag set
                        ' ends rigid and non-dynamic.
                        If DS.Stages(j).EQ_Use Then
                            EQ_Dynamic = False
                            If DS.Stages(j).EQ_Method = 4 Or DS.Stages(j).EQ_Method = 6 Then
                                EQ_WallRigid = False
                                EQ_WallFlexible = True
                                EQ_Dynamic = True
                            End If
                            If DS.Stages(j).EQ_WallIsRigid Then
                                EQ_WallRigid = True
                                EQ_WallFlexible = False
                                EQ_Dynamic = False
                            End If
                        End If
                        ' A zero earthquake factor in the stage's soil code turns earthquake
                        ' loading off, even when the stage asks for it.
                        If TempSc.S(0).F_EQ = 0 Then EQ_Use = False
                        ModMain.Calc_ALL_WallSurcharges(j, DS.MyWall(0), DS.Stages(j), ModBorings.Borings(DS.BoringIndex), DS.ProjectInfo, DS.Water(0), True, EQ_Use, EQ_WallFlexible, DRIVE_Side, 0, MySoils, DS, TempSc, False, 1.0, EQ_Dynamic, EQ_Message, CNT, False, True, True, False, False, STRIP_Paratie, UseCustomLineMode, MyTAB)
                        ' Net water pressures are placed after the surcharges for the same stage,
                        ' with the stage's drive side.
                        MODwater.Place_NetWaterPressuresToWall(j, DS.MyWall(0), DRIVE_Side, 1.0, 1.0, True)
                        Try
                            ' The simple-flow hydraulic check runs only for stages whose water
                            ' mode is 2. Its failure is ignored.
                            If DS.Water(0).Mode(j) = 2 Then MODwater.Calculate_FShyd_SimpleFlow(j, DS.Stages(j), DS.MyWall(0), DS.Water(0), TempSc.S(0), DS.ProjectInfo)
                        Catch ex As Exception
                        End Try
                        Try
                            MODwater.HydraulicGradient_Calculate(DS.MyWall(0), j, DS.Water(0), DS.ProjectInfo)
                        Catch ex As Exception
                        End Try
                        Try
                            ' The stage-0 UseConventional flag applies to all stages. The flag is
                            ' cleared before the calculation, so a failure leaves the basal FS
                            ' marked as not calculated.
                            If Not DS.Stages(0).UseConventional Then
                                DS.Stages(j).FS_BasalIsCalculated = False
                                If DS.Stages(j).Calculate_BasalFS And DS.Stages(j).WallIsActive Then
                                    MOD_ScratchWriter.MyScratch.WriteMSG(vbCrLf & MyTAB & "1st wall Stage: " & j & ", calculate basal FS after non-linear solution")
                                    MessageTXT = ""
                                    DS.Stages(j).FS_BasalStability = MOD_BasalFS.Calculate_BasalFSIndex(j, DS.MyWall(0), ModBorings.Borings(DS.BoringIndex), DS.Stages(j), DS.Stages(j), DS.Water(0), DS.ProjectInfo, MySoils, TempSc, DS, dVal, UseCustomLineMode, MessageTXT, MyTAB)
                                    DS.Stages(j).FS_BasalIsCalculated = True
                                    MOD_ScratchWriter.MyScratch.WriteMSG(MessageTXT)
                                End If
                            End If
                        Catch ex As Exception
                            DS.Stages(j).FS_BasalIsCalculated = False
                        End Try
                    Next
                Catch ex As Exception
                End Try
                ' Right wall, same steps as the left. The loop bound comes from DS.Stages, so
                ' StagesR must have at least as many entries.
                Try
                    If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                        ModMain.SetUp_SoilSpringStrengths(ModBorings.Borings(DS.BoringIndex), DS.MyWall(1), DS.StagesR, DS.Water(1), MySoils, MOD_SoilCodes.UserSoilCodes(SoilCodeIndex1), DS, False, 1, UseCustomLineMode)
                        For j = 0 To DS.Stages.GetUpperBound(0)
                            DRIVE_Side = DS.StagesR(j).DR_Side
                            ModMain.Return_TempUserCode(j, DS, SoilCodeIndex1, TempSc)
                            EQ_WallRigid = True
                            EQ_WallFlexible = False
                            EQ_Use = DS.StagesR(j).EQ_Use
                            If DS.StagesR(j).EQ_Use Then
                                EQ_Dynamic = False
                                If DS.StagesR(j).EQ_Method = 4 Or DS.StagesR(j).EQ_Method = 6 Then
                                    EQ_WallRigid = False
                                    EQ_WallFlexible = True
                                    EQ_Dynamic = True
                                End If
                                If DS.StagesR(j).EQ_WallIsRigid Then
                                    EQ_WallRigid = True
                                    EQ_WallFlexible = False
                                    EQ_Dynamic = False
                                End If
                            End If
                            If TempSc.S(0).F_EQ = 0 Then EQ_Use = False
                            ModMain.Calc_ALL_WallSurcharges(j, DS.MyWall(1), DS.StagesR(j), ModBorings.Borings(DS.BoringIndex), DS.ProjectInfo, DS.Water(1), True, EQ_Use, EQ_WallFlexible, DRIVE_Side, 1, MySoils, DS, TempSc, False, 1.0, EQ_Dynamic, EQ_Message, CNT, False, True, True, False, False, STRIP_Paratie, UseCustomLineMode, MyTAB)
                            MODwater.Place_NetWaterPressuresToWall(j, DS.MyWall(1), DRIVE_Side, 1.0, 1.0, True)
                            Try
                                If DS.Water(1).Mode(j) = 2 Then MODwater.Calculate_FShyd_SimpleFlow(j, DS.StagesR(j), DS.MyWall(1), DS.Water(1), TempSc.S(0), DS.ProjectInfo)
                            Catch ex As Exception
                            End Try
                            Try
                                MODwater.HydraulicGradient_Calculate(DS.MyWall(1), j, DS.Water(1), DS.ProjectInfo)
                            Catch ex As Exception
                            End Try
                            Try
                                If Not DS.Stages(0).UseConventional Then
                                    DS.StagesR(j).FS_BasalIsCalculated = False
                                    If DS.StagesR(j).Calculate_BasalFS And DS.StagesR(j).WallIsActive Then
                                        MOD_ScratchWriter.MyScratch.WriteMSG(vbCrLf & MyTAB & "2nd wall (right) Stage: " & j & ", calculate basal FS after non-linear solution")
                                        MessageTXT = ""
                                        ' The right stage is paired with the matching left stage
                                        ' as the second stage argument.
                                        DS.StagesR(j).FS_BasalStability = MOD_BasalFS.Calculate_BasalFSIndex(j, DS.MyWall(1), ModBorings.Borings(DS.BoringIndex), DS.StagesR(j), DS.Stages(j), DS.Water(1), DS.ProjectInfo, MySoils, TempSc, DS, dVal, UseCustomLineMode, MessageTXT, MyTAB)
                                        DS.StagesR(j).FS_BasalIsCalculated = True
                                        MOD_ScratchWriter.MyScratch.WriteMSG(MessageTXT)
                                    End If
                                End If
                            Catch ex As Exception
                                DS.StagesR(j).FS_BasalIsCalculated = False
                            End Try
                        Next
                    End If
                Catch ex As Exception
                End Try
                ' Writes the saved vertical stress and water arrays back over the classic values
                ' used for the earthquake stages.
                Try
                    If AnyEQ Then
                        Paratie_CopyWallVerticalAndWaterArrays(DS.MyWall(0), SaveL1, SaveL2, SaveL3, SaveL4, SaveL5, SaveL6, True)
                        If DS.UseRightWall Then
                            Paratie_CopyWallVerticalAndWaterArrays(DS.MyWall(1), SaveR1, SaveR2, SaveR3, SaveR4, SaveR5, SaveR6, True)
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error placing initial paratie stress results to walls" & vbCrLf & ex.ToString(), MsgBoxStyle.OkOnly, "ERROR: Copying initial wall stresses")
                End Try
                ' Marks every stage as calculated on both walls. This happens even if some
                ' per-stage steps above failed and were skipped.
                Try
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        DS.Stages(j).IsCalculated = True
                        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.StagesR(j).IsCalculated = True
                    Next
                Catch ex As Exception
                End Try
                DriveEarthMultiplier = 1.0
                Try
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        ModMain.Return_TempUserCode(j, DS, SoilCodeIndex1, TempSc)
                        MessageTXT = ""
                        ' For stages with conventional FS, the mobilized passive FS is computed
                        ' for each wall. Both walls share the same MessageTXT buffer.
                        If DS.Stages(j).PARATIE_UseConventionalFS Then
                            Try
                                DS.Stages(j).ToeFS_Mob = FSpassive_Mobilized(j, DS.Stages(j), DS.MyWall(0), 0, DS.ProjectInfo, DS, DS.Water(0), MySoils, ModBorings.Borings(DS.BoringIndex), TempSc, TXT_Up, DS.Stages(j).ToeFSmob_Fres, DS.Stages(j).ToeFSmob_Fdr, UseCustomLineMode, MyTAB, MessageTXT)
                                If DS.UseRightWall Then
                                    DS.StagesR(j).ToeFS_Mob = FSpassive_Mobilized(j, DS.StagesR(j), DS.MyWall(1), 1, DS.ProjectInfo, DS, DS.Water(1), MySoils, ModBorings.Borings(DS.BoringIndex), TempSc, TXT_Up, DS.StagesR(j).ToeFSmob_Fres, DS.StagesR(j).ToeFSmob_Fdr, UseCustomLineMode, MyTAB, MessageTXT)
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        ' Pmain is reused here as a text buffer for the check report. The tool has
                        ' already run, so its path is no longer needed. The buffer is written to
                        ' the log and cleared.
                        If TempSc.S(0).DivideRatEnd Then
                            Pmain = ""
                            DS.Stages(j).ToeFS_Mob = FS_PassiveCheckAllWall(DS, DS.Stages(j).DR_Side, j, 0, Pmain, MyTAB, TempSc)
                            If DS.UseRightWall Then
                                DS.StagesR(j).ToeFS_Mob = FS_PassiveCheckAllWall(DS, DS.StagesR(j).DR_Side, j, 1, Pmain, MyTAB, TempSc)
                            End If
                            MOD_ScratchWriter.MyScratch.WriteMSG(Pmain)
                            Pmain = ""
                        End If
                        DriveEarthMultiplier = 1.0
                        ' Scales this stage's wall moments and shears, support reactions and
                        ' active wall-element forces by F_DriveEarth. Example: with F_DriveEarth =
                        ' 1.3, a moment of 100 becomes 130. Each stage is scaled once per call.
                        If TempSc.S(0).UseGlobalMultiplierInParatie Then
                            DriveEarthMultiplier = TempSc.S(0).F_DriveEarth
                            ModMain.Calc_Message = "Multiply Wall moment/shear and support reactions from PARATIE analysis by m= " & DriveEarthMultiplier & vbCrLf
                            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
                            TXT_Up.Refresh()
                            ModMain.Multiply_WallM(DS.MyWall(0), j, DriveEarthMultiplier)
                            ModMain.Multiply_WallV(DS.MyWall(0), j, DriveEarthMultiplier)
                            If DS.UseRightWall Then
                                ModMain.Multiply_WallM(DS.MyWall(1), j, DriveEarthMultiplier)
                                ModMain.Multiply_WallV(DS.MyWall(1), j, DriveEarthMultiplier)
                            End If
                            Try
                                For m = 0 To DS.Supports.GetUpperBound(0)
                                    ModMain.Multiply_SupportR(DS.Supports(m), j, DriveEarthMultiplier)
                                Next
                            Catch ex As Exception
                            End Try
                            If DS.WallElements IsNot Nothing Then
                                For m = 0 To DS.WallElements.GetUpperBound(0)
                                    If DS.WallElements(m).IsActive(j) Then
                                        DS.WallElements(m).Multiply_WallM(DS.WallElements(m), j, DriveEarthMultiplier)
                                        DS.WallElements(m).Multiply_WallV(DS.WallElements(m), j, DriveEarthMultiplier)
                                    End If
                                Next
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' First every conventional-FS stage gets FS_Active = -1 and zero components. If
                ' the computation in the next loop fails, -1 remains as the marker.
                Try
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        If DS.Stages(j).PARATIE_UseConventionalFS Then
                            DS.Stages(j).FS_Active = -1.0
                            DS.Stages(j).FS_Active_TRUE = 0.0
                            DS.Stages(j).FS_Active_Theory = 0.0
                            If DS.UseRightWall Then
                                DS.StagesR(j).FS_Active = -1.0
                                DS.StagesR(j).FS_Active_TRUE = 0.0
                                DS.StagesR(j).FS_Active_Theory = 0.0
                            End If
                        End If
                    Next
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        If DS.Stages(j).PARATIE_UseConventionalFS Then
                            ModMain.Return_TempUserCode(j, DS, SoilCodeIndex1, TempSc)
                            Try
                                DS.Stages(j).FS_Active = FSparatie_TrueVsActive(j, DS.Stages(j), DS.MyWall(0), 0, DS.ProjectInfo, DS, DS.Water(0), MySoils, ModBorings.Borings(DS.BoringIndex), TempSc, TXT_Up, DS.Stages(j).FS_Active_Theory, DS.Stages(j).FS_Active_TRUE, UseCustomLineMode)
                            Catch ex As Exception
                            End Try
                            Try
                                If DS.UseRightWall Then
                                    DS.StagesR(j).FS_Active = FSparatie_TrueVsActive(j, DS.StagesR(j), DS.MyWall(1), 1, DS.ProjectInfo, DS, DS.Water(1), MySoils, ModBorings.Borings(DS.BoringIndex), TempSc, TXT_Up, DS.StagesR(j).FS_Active_Theory, DS.StagesR(j).FS_Active_TRUE, UseCustomLineMode)
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' Places the stored impact loads on the wall chosen per stage. For aWall(j) = 0
                ' the load goes on the left wall with a negative width; otherwise it goes on the
                ' right wall with a positive width.
                If DS.UseRightWall Then
                    Try
                        For j = 0 To DS.Stages.GetUpperBound(0)
                            If aInfluence(j) Then
                                If aWall(j) = 0 Then
                                    ModMain.PlaceWallLoadOnWallSurcharge(j, DS.MyWall(0), 0.0, aDistance(j), -aSurchargeWidth(j), aPressure(j), 1.0)
                                Else
                                    ModMain.PlaceWallLoadOnWallSurcharge(j, DS.MyWall(1), 0.0, aDistance(j), aSurchargeWidth(j), aPressure(j), 1.0)
                                End If
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If
                nPass = 8
                MOD_DesignSections.UpdateProgressBar(PBAR, CInt(PBARbase + nPass * dFraction))
                FileClose(16)
            Catch exRead As Exception
                FileClose(16)
                If My.Computer.FileSystem.FileExists(TempPath & MyJobName & ".XYE") Then
                    ModMain.Calc_Message = "ERROR OPENING PARATIE ANALYSIS RESULTS for design section:" & nDES & vbCrLf
                    TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
                    TXT_Up.Refresh()
                Else
                    Pmain = "Spring model collapses or does not converge. Results not available."
                    ' Element-count threshold for the suggestion: 200, or 110 when the upper bound
                    ' of the surcharge array is above 0. Example: 150 wall elements with two
                    ' surcharges exceeds 110 and adds the suggestion.
                    n = 200
                    Try
                        If DS.Surcharges.GetUpperBound(0) > 0 Then n = 110
                    Catch ex2 As Exception
                    End Try
                    If DS.MyWall(0).Nd > n Then Pmain &= vbCrLf & "Wall 0 may have too many elements (nD)." & vbCrLf & "Suggestion: Reduce to 100."
                    If DS.UseRightWall Then
                        If DS.MyWall(1).Nd > n Then Pmain &= vbCrLf & "Right Wall may have too many elements (nD)." & vbCrLf & "Suggestion: Reduce to 100."
                    End If
                    ' The non-convergence advice is shown only when STAT_Use is off.
                    If Not DS.STAT_Use Then
                        ModMain.Calc_Message = Pmain & vbCrLf & "Change project parameters to obtain results." & vbCrLf
                        TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
                        TXT_Up.Refresh()
                    End If
                End If
                ' With no usable results, the spring flags are cleared again for both walls.
                Try
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        DS.Stages(j).SpringIsCalculated = False
                        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.StagesR(j).SpringIsCalculated = False
                    Next
                Catch ex2 As Exception
                End Try
            End Try
            RetVal = True
        Catch ex As Exception
            ' Errors that escape the inner handlers end up here, and RetVal stays False.
            ModMain.Calc_Message = "Error in the spring model analysis for design section:" & nDES & ": " & ex.Message & vbCrLf
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
        End Try
        Try
            ' Journal messages from the .JOU file are shown whether or not the analysis succeeded.
            ModMain.Calc_Message = PARATIE_getOutFileMessages(TempPath & MyJobName & ".JOU", DS, True, True)
            TXT_Up.Text = ModMain.Calc_Message & TXT_Up.Text & vbCrLf
            TXT_Up.Refresh()
        Catch ex As Exception
        End Try
        Try
            ' Files are copied only when the section asks for it or a work directory is in use.
            ' Exit Try skips straight to the return.
            If Not DS.CopyParatieDirectory And Not ModMain.UseWorkDirectory Then Exit Try
            ' Splits the project file name into its folder and its base name without extension.
            ' Example: "D:\proj\Wall.ext" with nDES = 3 gives the target
            ' "D:\proj\Wall\Paratie\DS3_Files\", or the work directory in place of "D:\proj\". A
            ' name without a dot makes Substring throw, which the outer handler absorbs.
            If ModMain.MyProjectFilename <> "" Then
                k = ModMain.MyProjectFilename.LastIndexOf("\")
                If Not ModMain.UseWorkDirectory Then
                    MyTxt = ModMain.MyProjectFilename.Substring(0, k + 1)
                    PPARA = ModMain.MyProjectFilename.Substring(k + 1, ModMain.MyProjectFilename.Length - k - 1)
                    k = PPARA.LastIndexOf(".")
                    PPARA = PPARA.Substring(0, k)
                Else
                    MyTxt = ModMain.WorkDirectory & "\"
                    k = ModMain.MyProjectFilename.LastIndexOf("\")
                    PPARA = ModMain.MyProjectFilename.Substring(k + 1, ModMain.MyProjectFilename.Length - k - 1)
                    k = PPARA.LastIndexOf(".")
                    PPARA = PPARA.Substring(0, k)
                End If
                MyTxt = MyTxt & PPARA & "\Paratie\"
                DirExists = My.Computer.FileSystem.DirectoryExists(MyTxt)
                If Not DirExists Then My.Computer.FileSystem.CreateDirectory(MyTxt)
                MyTxt = MyTxt & "DS" & nDES & "_Files\"
                DirExists = My.Computer.FileSystem.DirectoryExists(MyTxt)
                If Not DirExists Then
                    My.Computer.FileSystem.CreateDirectory(MyTxt)
                Else
                    ' An existing folder is emptied of earlier copies because CopyFile without the
                    ' overwrite flag throws when the target file already exists.
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".d")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".D51")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".INP")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".OUT")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".DTB")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".JOU")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.DeleteFile(MyTxt & MyJobName & ".XYE")
                    Catch ex As Exception
                    End Try
                End If
                ' Each run file is copied on its own. One that the tools did not produce is
                ' skipped without stopping the others.
                Try
                    PPARA = MyTxt & MyJobName & ".d"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".d", PPARA)
                Catch ex As Exception
                End Try
                Try
                    PPARA = MyTxt & MyJobName & ".D51"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".D51", PPARA)
                Catch ex As Exception
                End Try
                Try
                    PPARA = MyTxt & MyJobName & ".INP"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".INP", PPARA)
                Catch ex As Exception
                End Try
                Try
                    PPARA = MyTxt & MyJobName & ".OUT"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".OUT", PPARA)
                Catch ex As Exception
                End Try
                Try
                    PPARA = MyTxt & MyJobName & ".DTB"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".DTB", PPARA)
                Catch ex As Exception
                End Try
                Try
                    PPARA = MyTxt & MyJobName & ".JOU"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".JOU", PPARA)
                Catch ex As Exception
                End Try
                Try
                    PPARA = MyTxt & MyJobName & ".XYE"
                    My.Computer.FileSystem.CopyFile(TempPath & MyJobName & ".XYE", PPARA)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        ' Returns True when the main sequence finished, including the reported no-results case.
        Return RetVal
    End Function


End Module
