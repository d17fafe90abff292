' Runs combined strength checks for wall elements against concrete section interaction envelopes,
' and drives one slab analysis through the external Caver checker. The two
' WallElement_CombinedSTRChecks overloads first read each active element's zero-load axial and
' moment capacities. Then, for each load case, they ask the envelope routines for capacities at
' that load and store the largest of three demand-to-capacity ratios in MyW.StressCheck.
' GenerateFiles_OneSlabGeneral writes the .ACT load file, computes a shear steel area, builds the
' .CIN input text with SetOneSlabCaverFile, runs caver.exe in tempFile, then reads its result
' files and runs the shear, crack and STR checks for the design method in CC. Both input files
' must exist before the process starts, and results are read only after it exits.
Option Strict Off
Option Explicit On

Imports NORNETO.ModMain
Partial Module MOD_Caver
    Partial Public Class CaverConcrete

        ''' <summary>
        ''' Fills MyW.StressCheck(i, j) for each load case i and each element j whose
        ''' HasConcreteB(j) and MyW.IsActive(j) are both True; other cells are left untouched.
        ''' Sections come from WSEC(IX).Diaphragm(0), where IX is j itself, or MyW.WallProperty(j)
        ''' when UseWallSectionB is set. MyFS(j) divides every capacity, so a stored ratio above 1
        ''' means the demand exceeds capacity / FS.
        ''' </summary>
        Public Sub WallElement_CombinedSTRChecks(ByRef MyW As MOD_WallElements.WallElement, ByVal WSEC() As ModMain.Wall, ByRef MyFS() As Double, ByRef ResetChecksB As Boolean, ByRef HasConcreteB() As Boolean, ByRef UseWallSectionB As Boolean)

            'Check ultimate moments
            Dim i, j, IX As Integer
            ' NumX is the last element index, and HasConcreteB, MyFS and the second dimension of
            ' MyW.P, MyW.MI and MyW.StressCheck are indexed by the same j. An index past their end
            ' throws; in the second pass the outer Try swallows it and ends the checks for all
            ' remaining elements.
            Dim NumX As Integer = MyW.IsActive.GetUpperBound(0)
            Dim TempN(NumX) As Double
            Dim TempM(NumX) As Double

            Dim MuNegTop, MuPosTop, NuNegTop, NuPosTop As Double
            Dim MuNegTopNSF, MuPosTopNSF, NuNegTopNSF, NuPosTopNSF As Double

            ' Declared As Object and passed ByRef to the envelope routine; if a call fails they
            ' stay Nothing, which becomes 0 when later assigned to a Double under Option Strict
            ' Off.
            Dim TempNegN(NumX) As Object
            Dim TempPosN(NumX) As Object

            Dim Nu, Mu, STR As Double
            Dim MuStr1, MuStr2, NuStr1, VuStr1 As Double
            Dim MnSTR1, MnSTR2 As Double
            Dim STR1, STR2, STR3 As Double

            Dim Factor As Double
            ' First pass: one capacity set per element at zero load, computed once and reused as
            ' the starting values for every load case in the second pass.
            For i = 0 To NumX
                If HasConcreteB(i) And MyW.IsActive(i) Then
                    '   this code enters capacities into TempN and TempM matrices. 

                    If Not UseWallSectionB Then
                        IX = i
                    Else
                        IX = MyW.WallProperty(i)
                    End If

                    'negative N,M envelope - bottom

                    Try
                        ' Axial capacities at zero moment go into TempNegN(i) and TempPosN(i); an
                        ' exception leaves them unset and is ignored.
                        MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(WSEC(IX).Diaphragm(0), TempNegN(i), TempPosN(i), 0.0#, False)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Moment capacities at zero axial load. The second argument slot (TempM)
                        ' is later read as the positive moment capacity and the third (TempN) as
                        ' the negative one, matching how the per-load call fills MuPosTop and
                        ' MuNegTop.
                        MOD_Slabs.DetermineAllowableMomentsFromEnvelope(WSEC(IX).Diaphragm(0), TempM(i), TempN(i), 0.0, True)
                    Catch ex As Exception

                    End Try

                End If

            Next i


            'Check ultimate moments
            Dim NumL As Integer = MyW.MI.GetUpperBound(0)
            ' A single Try wraps the whole second pass, so an exception not caught by an inner Try
            ' stops the checks for this and every later element and leaves their StressCheck cells
            ' as they were.
            Try
                For j = 0 To NumX
                    If HasConcreteB(j) And MyW.IsActive(j) Then

                        If Not UseWallSectionB Then
                            IX = j
                        Else
                            IX = MyW.WallProperty(j)
                        End If

                        For i = 0 To NumL

                            Nu = MyW.P(i, j)
                            ' The moment sign is flipped before use, so a negative MI value gives
                            ' Mu > 0 and selects the positive moment capacity in the second
                            ' condition.
                            Mu = -MyW.MI(i, j)
                            STR = 0

                            ' Start from the zero-load capacities. They stay in force whenever Nu
                            ' or Mu is zero, because then no envelope call is made for this load
                            ' case.
                            MuNegTop = TempN(j)
                            MuPosTop = TempM(j)
                            NuNegTop = TempNegN(j)
                            NuPosTop = TempPosN(j)

                            ' The NSF set is seeded from the same four values in a different order
                            ' and then overwritten by the load-vector call. Its first two outputs,
                            ' MuPosTopNSF and MuNegTopNSF, are the ones the first and third
                            ' conditions use.
                            MuNegTopNSF = TempM(j)
                            NuPosTopNSF = TempN(j)
                            MuPosTopNSF = TempNegN(j)
                            NuNegTopNSF = TempPosN(j)

                            '20221111
                            If Nu = 0.0 Then
                                'Note, it should be ok to skip checks for elements without axial load
                            Else
                                ' Capacity lookups at the actual load run only when both Nu and Mu
                                ' are nonzero; with Nu nonzero and Mu zero, the zero-load values
                                ' are used unchanged.
                                If Mu <> 0.0 Then
                                    Try
                                        ' Moment capacities at this axial load. On failure both
                                        ' become 0, and dividing the nonzero Mu by 0 in the second
                                        ' condition gives an infinite ratio rather than an
                                        ' exception.
                                        MOD_Slabs.DetermineAllowableMomentsFromEnvelope(WSEC(IX).Diaphragm(0), MuPosTop, MuNegTop, Nu, False)
                                    Catch ex As Exception
                                        MuPosTop = 0.0
                                        MuNegTop = 0.0
                                    End Try
                                    Try
                                        ' Axial capacities at this moment; on failure both become
                                        ' 0.
                                        MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(WSEC(IX).Diaphragm(0), NuNegTop, NuPosTop, Mu, False)
                                    Catch ex As Exception
                                        NuNegTop = 0.0
                                        NuPosTop = 0.0
                                    End Try

                                    Try
                                        ' Capacity point along the load vector (Mu, Nu). A failure
                                        ' here is ignored, leaving the NSF values seeded above.
                                        MOD_Slabs.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(WSEC(IX).Diaphragm(0), MuPosTopNSF, MuNegTopNSF, NuNegTopNSF, NuPosTopNSF, Mu, Nu, False)

                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                            ' Copies keep the raw capacities apart from the versions scaled by the
                            ' safety factor below.
                            MnSTR1 = NuNegTop
                            MnSTR2 = NuPosTop
                            MuStr2 = MuPosTop
                            MuStr1 = MuNegTop
                            VuStr1 = MuPosTopNSF
                            NuStr1 = MuNegTopNSF


                            ' With no axial load, the load-vector capacity is replaced: VuStr1
                            ' becomes 0 and NuStr1 the magnitude of the moment capacity on the
                            ' side of Mu, so the third condition reduces to |Mu| / |moment
                            ' capacity|.
                            If Nu = 0.0 Then
                                VuStr1 = 0.0
                                If Mu >= 0.0 Then
                                    NuStr1 = Math.Abs(MuPosTop)
                                Else
                                    NuStr1 = Math.Abs(MuNegTop)
                                End If
                            End If

                            ' Factor applies the safety factor. For example, MyFS(j) = 1.5 scales
                            ' a moment capacity of 120 to 80, so Mu = 30 gives STR2 = 30 / 80 =
                            ' 0.375. MyFS(j) = 0 would make Factor Infinity.
                            If MyFS(j) <> 1 Then
                                Factor = 1 / MyFS(j)
                                MnSTR1 = MnSTR1 * Factor
                                MnSTR2 = MnSTR2 * Factor
                                MuStr2 = MuStr2 * Factor
                                MuStr1 = MuStr1 * Factor
                                VuStr1 = VuStr1 * Factor
                                NuStr1 = NuStr1 * Factor
                            End If

                            'First condition
                            Try
                                ' First condition, the axial ratio. For Nu >= 0 it divides by
                                ' MuPosTopNSF / MyFS(j) directly, which equals the scaled VuStr1
                                ' except when Nu = 0, where VuStr1 was zeroed. A zero Double
                                ' divisor gives Infinity, or NaN for 0 / 0, instead of throwing,
                                ' and a NaN carries through Math.Max into STR.
                                If Nu >= 0 Then
                                    STR1 = Nu / (MuPosTopNSF / MyFS(j))
                                Else
                                    STR1 = Nu / MnSTR2
                                End If
                            Catch ex As Exception
                                STR1 = 100.0
                            End Try

                            STR = Math.Max(STR, STR1)
                            'Second condition
                            Try
                                ' Second condition: the moment ratio against the capacity on the
                                ' side that the sign of Mu selects.
                                If Mu >= 0 Then
                                    STR2 = Mu / MuStr2
                                Else
                                    STR2 = Mu / MuStr1
                                End If
                            Catch ex As Exception
                                STR2 = 100.0
                            End Try
                            STR = Math.Max(STR, STR2)

                            'third condition
                            Try
                                ' Third condition: load magnitude over capacity-point magnitude.
                                ' For example, Nu = 30 and Mu = 40 against VuStr1 = 60 and NuStr1
                                ' = 80 give 50 / 100 = 0.5.
                                STR3 = Math.Sqrt(Nu ^ 2 + Mu ^ 2) / Math.Sqrt(VuStr1 ^ 2 + NuStr1 ^ 2)
                            Catch ex As Exception
                                STR3 = 100.0
                            End Try
                            STR = Math.Max(STR, STR3)

                            ' With ResetChecksB False, the cell keeps the largest ratio seen so
                            ' far, so repeated calls over several load sets build an envelope.
                            ' Pass True on the first call, or values from earlier runs persist.
                            If ResetChecksB Then
                                MyW.StressCheck(i, j) = STR
                            Else
                                MyW.StressCheck(i, j) = Math.Max(STR, MyW.StressCheck(i, j))
                            End If

                        Next i


                    End If
                Next j
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Same procedure as the overload above, but each element j uses the slab WSEC(j) directly:
        ''' there is no WallProperty mapping and no UseWallSectionB flag, so WSEC must hold an entry
        ''' for every checked element index.
        ''' </summary>
        Public Sub WallElement_CombinedSTRChecks(ByRef MyW As MOD_WallElements.WallElement, ByVal WSEC() As MOD_Slabs.Slab, ByRef MyFS() As Double, ByRef ResetChecksB As Boolean, ByRef HasConcreteB() As Boolean)

            'Check ultimate moments
            Dim i, j, IX As Integer
            Dim NumX As Integer = MyW.IsActive.GetUpperBound(0)
            Dim TempN(NumX) As Double
            Dim TempM(NumX) As Double

            Dim MuNegTop, MuPosTop, NuNegTop, NuPosTop As Double
            Dim MuNegTopNSF, MuPosTopNSF, NuNegTopNSF, NuPosTopNSF As Double

            Dim TempNegN(NumX) As Object
            Dim TempPosN(NumX) As Object

            Dim Nu, Mu, STR As Double
            Dim MuStr1, MuStr2, NuStr1, VuStr1 As Double
            Dim MnSTR1, MnSTR2 As Double
            Dim STR1, STR2, STR3 As Double

            Dim Factor As Double
            For i = 0 To NumX
                If HasConcreteB(i) And MyW.IsActive(i) Then
                    '   this code enters capacities into TempN and TempM matrices. 
                    IX = i
                    'negative N,M envelope - bottom
                    Try
                        ' Zero-moment axial capacities for slab WSEC(i); failures leave the Object
                        ' slots as Nothing, which reads as 0 later.
                        MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(WSEC(IX), TempNegN(i), TempPosN(i), 0.0#, False)
                    Catch ex As Exception

                    End Try
                    Try
                        MOD_Slabs.DetermineAllowableMomentsFromEnvelope(WSEC(IX), TempM(i), TempN(i), 0.0, True)
                    Catch ex As Exception

                    End Try

                End If

            Next i


            'Check ultimate moments
            Dim NumL As Integer = MyW.MI.GetUpperBound(0)
            ' As in the first overload, any exception not caught inside ends the checks for all
            ' remaining elements.
            Try
                For j = 0 To NumX
                    If HasConcreteB(j) And MyW.IsActive(j) Then
                        ' IX always equals j here, so sections are looked up by element index.
                        IX = j
                        For i = 0 To NumL

                            Nu = MyW.P(i, j)
                            Mu = -MyW.MI(i, j)
                            STR = 0

                            MuNegTop = TempN(j)
                            MuPosTop = TempM(j)
                            NuNegTop = TempNegN(j)
                            NuPosTop = TempPosN(j)

                            MuNegTopNSF = TempM(j)
                            NuPosTopNSF = TempN(j)
                            MuPosTopNSF = TempNegN(j)
                            NuNegTopNSF = TempPosN(j)

                            '20221111
                            If Nu = 0.0 Then
                                'Note, it should be ok to skip checks for elements without axial load
                            Else
                                If Mu <> 0.0 Then
                                    Try
                                        MOD_Slabs.DetermineAllowableMomentsFromEnvelope(WSEC(IX), MuPosTop, MuNegTop, Nu, False)
                                    Catch ex As Exception
                                        MuPosTop = 0.0
                                        MuNegTop = 0.0
                                    End Try
                                    Try
                                        MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(WSEC(IX), NuNegTop, NuPosTop, Mu, False)
                                    Catch ex As Exception
                                        NuNegTop = 0.0
                                        NuPosTop = 0.0
                                    End Try

                                    Try
                                        MOD_Slabs.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(WSEC(IX), MuPosTopNSF, MuNegTopNSF, NuNegTopNSF, NuPosTopNSF, Mu, Nu, False)


                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                            MnSTR1 = NuNegTop
                            MnSTR2 = NuPosTop
                            MuStr2 = MuPosTop
                            MuStr1 = MuNegTop
                            VuStr1 = MuPosTopNSF
                            NuStr1 = MuNegTopNSF


                            If Nu = 0.0 Then
                                VuStr1 = 0.0
                                If Mu >= 0.0 Then
                                    NuStr1 = Math.Abs(MuPosTop)
                                Else
                                    NuStr1 = Math.Abs(MuNegTop)
                                End If
                            End If

                            If MyFS(j) <> 1 Then
                                Factor = 1 / MyFS(j)
                                MnSTR1 = MnSTR1 * Factor
                                MnSTR2 = MnSTR2 * Factor
                                MuStr2 = MuStr2 * Factor
                                MuStr1 = MuStr1 * Factor
                                VuStr1 = VuStr1 * Factor
                                NuStr1 = NuStr1 * Factor
                            End If

                            'First condition
                            Try
                                If Nu >= 0 Then
                                    STR1 = Nu / (MuPosTopNSF / MyFS(j))
                                Else
                                    STR1 = Nu / MnSTR2
                                End If
                            Catch ex As Exception
                                STR1 = 100.0
                            End Try

                            STR = Math.Max(STR, STR1)
                            'Second condition
                            Try
                                If Mu >= 0 Then
                                    STR2 = Mu / MuStr2
                                Else
                                    STR2 = Mu / MuStr1
                                End If
                            Catch ex As Exception
                                STR2 = 100.0
                            End Try
                            STR = Math.Max(STR, STR2)

                            'third condition
                            Try
                                ' Example with Nu = 0, Mu = -50, a zero-load negative moment
                                ' capacity of -200 and MyFS(j) = 1: VuStr1 = 0 and NuStr1 = 200,
                                ' so STR3 = 50 / 200 = 0.25, and STR2 = -50 / -200 = 0.25.
                                STR3 = Math.Sqrt(Nu ^ 2 + Mu ^ 2) / Math.Sqrt(VuStr1 ^ 2 + NuStr1 ^ 2)
                            Catch ex As Exception
                                STR3 = 100.0
                            End Try
                            STR = Math.Max(STR, STR3)

                            If ResetChecksB Then
                                MyW.StressCheck(i, j) = STR
                            Else
                                MyW.StressCheck(i, j) = Math.Max(STR, MyW.StressCheck(i, j))
                            End If

                        Next i


                    End If
                Next j
            Catch ex As Exception

            End Try

        End Sub
        '20220610
        Public Sub GenerateFiles_OneSlabGeneral(ByRef SL As MOD_Slabs.Slab, ByRef IsCircularB As Boolean, ByVal TreatAsSlabB As Boolean, MyLoads() As MOD_Loads.BeamLoad, ByRef MyBMbase As MOD_Concrete.Concrete_Check, ByRef MyBM() As MOD_Concrete.Concrete_Check, ByRef ExamineSeismicB As Boolean, _
                                                           ByRef UseLongTermConditionsB As Boolean, ByRef MyFS As Double, ByRef MyCrackAllowLong As Double, ByRef MyCrackAllowShort As Double, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef CC As MOD_Concrete.ConcreteCode, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal tempFile As String, _
                                                           ByVal Jobname As String)

            Dim Ashear As Double
            '20220615
            Dim IsRectB As Boolean
            Dim UseShearOfOneLayer As Boolean

            ' Path is passed to SetOneSlabCaverFile as the section designation, so the generated
            ' .CIN names the section Temp.
            Dim Path As String = "Temp"
            Dim Line As String
            Dim Command As String

            Dim ParentDir As String = ModMain.ParentDirectory
            ' ParentDirectory is concatenated directly, so it must end with a path separator.
            Dim EXE As String = ParentDir & "cavr\caver.exe"

            ' GetUpperBound(0) is the last index, so for loads 0..n the header reports n.
            Line = "Slab analysis with given loads by user with number of loads = " & MyLoads.GetUpperBound(0) & vbCrLf
            Dim FillNew As Boolean = True
            ' The returned text becomes the whole .ACT file written below.
            Command = PassBeamLoadsToActFile(MyLoads, FillNew, MyI.UnitSystem, MyFS, Line)
            ' Runs before the new .ACT and .CIN files are written, so it cannot remove them.
            DeleteJobnameFiles(tempFile, Jobname)

            ' File number 25 is opened and closed around each write; it must not be held open
            ' elsewhere when this runs.
            FileOpen(25, tempFile & Jobname & ".ACT", OpenMode.Output)
            PrintLine(25, Command)
            FileClose(25)

            Dim BeamLineInCaver As Integer = 0
            Dim Ast As Double
            Dim ShearArea As Double
            Dim IsRatioFileNecessary As Boolean = False
            Dim ActionFileLine As String
            ' UseShearOfOneLayer is True only for non-circular sections. It is later passed as
            ' IsRectB, so circular sections take the pile-wall branch of SetOneSlabCaverFile.
            If IsCircularB = False Then
                UseShearOfOneLayer = True
            End If

            With SL.Rv
                ' With a zero vertical reinforcement area, ShearArea stays 0 and no ratio-file
                ' shear check is requested.
                If .Ast = 0.0 Then
                    'Need to accunt for shear distributing elements
                Else
                    If IsCircularB = True Then
                        Try
                            ' Circular section: two legs per stirrup over the spacing Sv converted
                            ' by ConvDX. A zero result is raised to 0.00001, so with steel present
                            ' IsRatioFileNecessary becomes True.
                            ShearArea = 2 * SL.Rv.Ast / (SL.Sv * MyI.ConvDX)
                        Catch
                            ShearArea = 0.0
                        End Try
                        If ShearArea = 0 Then
                            ShearArea = 0.00001
                        End If

                    Else
                        'only one shear reinf layer
                        Try
                            ' Rectangular section: Bf / Sh legs across the width. For example, Bf
                            ' = 1000, Sh = 200, Ast = 100, Sv = 150 and ConvDX = 1 give (5 * 100)
                            ' / 150 = 3.33.
                            ShearArea = ((SL.Bf / SL.Sh) * SL.Rv.Ast) / (SL.Sv * MyI.ConvDX)
                        Catch
                            ShearArea = 0.0
                        End Try
                    End If
                End If
            End With

            ' Decided before SetOneSlabCaverFile can raise a zero shear area to its minimum, so
            ' that minimum does not request the ratio-file shear check.
            If ShearArea > 0.0 Then
                IsRatioFileNecessary = True
            End If
            ' ShearArea is passed ByRef and can come back as 0.000001 for a circular section with
            ' no shear steel.
            ActionFileLine = SetOneSlabCaverFile(SL, ShearArea, UseShearOfOneLayer, MyLoads, tempFile, Path, _
                                                                            CC, MREB, MCONC, Jobname, MyI) '20250527
            ' The .CIN text refers to Jobname.act, so both files share the Jobname prefix in
            ' tempFile.
            FileOpen(25, tempFile & Jobname & ".CIN", OpenMode.Output)
            PrintLine(25, ActionFileLine)
            FileClose(25)


            '  Call the Dominio generator
            My.Computer.FileSystem.CurrentDirectory = tempFile


            '20220810
            If UseCaverEXE = False Then
                'Use dll instead of exe
            Else
                'Run the Caver EXE
                Command = EXE & " " & tempFile
                Command = Chr(34) & EXE & Chr(34) & " " & Chr(34) & tempFile & Jobname & Chr(34)

                Dim PaddedSerialNumber As String
                PaddedSerialNumber = "1234567890123456"
                Try
                Catch ex As Exception

                End Try

                Dim Proc As New Process
                Proc.StartInfo.FileName = EXE
                Proc.StartInfo.UseShellExecute = False

                'caver.exe jobname -b #partition -s #serial
                Proc.StartInfo.Arguments = Jobname & " -b 128 " & PaddedSerialNumber

                ' Uses the current directory set to tempFile above, and the Jobname in the
                ' arguments is resolved against it.
                Proc.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
                Proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                Proc.StartInfo.RedirectStandardInput = True
                Proc.StartInfo.RedirectStandardOutput = True
                Try
                    Proc.Start()
                    Proc.BeginOutputReadLine() ' drains the redirected output so the checker cannot block on a full pipe
                    ' This waits at most 70 seconds. If the process has not exited by then, it is
                    ' stopped and no results are read.
                    If Not Proc.WaitForExit(70000) Then
                        Proc.Kill()
                        MessageBox.Show("Process did not finish in time")
                        Proc.Dispose()
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' A start failure shows the exception text and returns before any result file
                    ' is read.
                    MessageBox.Show("Could not start process" & ex.ToString)
                    Proc.Dispose()
                    Exit Sub '20250527
                End Try
                Proc.Dispose()

                ' Jumps past the library branch to read the files caver.exe has just written.
                GoTo RunCaverComplete
            End If

            ' Library branch: it only shows an optional debug message naming the job path before
            ' execution reaches the result readers.
            Try

                Dim JobnameNext As String = tempFile & Jobname
                If ModMain.ShowDebugMsg = True Then
                    Command = "Caver file for GenerateFiles_OneSlabGeneral, dll: " & vbCrLf
                    Command = Command & JobnameNext
                    MsgBox(Command, vbOKOnly, "Note: Debug Message")
                End If

                Dim Serial As String = "128"
            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "ERROR: Error with Caver.Dll") '20250529
                Exit Sub
            End Try

            BeamLineInCaver = BeamLineInCaver

RunCaverComplete:
            Dim SLResults As MOD_Slabs.Slab
            ' ReadSlabResults fills SLResults from the job's result files, and the STR checks
            ' below run on SLResults, not on SL.
            ReadSlabResults(SLResults, tempFile, Jobname, MyI.UnitSystem)

            Dim NumLoads As Integer = MyLoads.GetUpperBound(0)

            ' CC.IsAllowable chooses between the strength path and the allowable path; only the
            ' allowable path checks crack widths and writes Jobname.CRACK.
            If CC.IsAllowable = False Then
                FILE_ReadDetailedRATfile_Slab(tempFile, Jobname, MyBM, MyI.UnitSystem, IsRatioFileNecessary, Ashear)

                If IsRatioFileNecessary = True Then
                    ' On this path the minimum-shear check runs only when shear steel was
                    ' modelled; the allowable path runs it unconditionally and passes TreatAsSlabB
                    ' instead of False.
                    ShearCapSlab_ExamineMinReinforcement(SL, Ashear, MyI, UseShearOfOneLayer, False, MyBMbase.Shear_MinShearAreaCode, MyBMbase.Shear_ShearAreaProvided)
                End If
                CC.ExamineSlabShearSpacing(SL, MyI, ExamineSeismicB, UseShearOfOneLayer, MyBMbase)

                ' Both STR routines write into MyBM; the safety factor MyFS is applied in the
                ' combined check.
                SlabAllowableMoments_STRChecks(SLResults, MyLoads, MyBM)
                Slab_CombinedSTRChecks(SLResults, MyLoads, MyBM, MyFS, False)

            Else

                FILE_ReadDetailedRATfile_SlabAllowable(tempFile, Jobname, MyBM, MyI.UnitSystem, IsRatioFileNecessary, MyLoads)
                ShearCapSlab_ExamineMinReinforcement(SL, Ashear, MyI, UseShearOfOneLayer, TreatAsSlabB, MyBMbase.Shear_MinShearAreaCode, MyBMbase.Shear_ShearAreaProvided)
                CC.ExamineSlabShearSpacing(SL, MyI, ExamineSeismicB, UseShearOfOneLayer, MyBMbase)

                ' The header and footer lines are always appended, so the test below always passes
                ' and the .CRACK file is written even when the crack check throws.
                Dim CrackCheckLine As String = ""
                CrackCheckLine = CrackCheckLine & "* Examine Cracking for slab " & vbCrLf
                Try
                    CC.ExamineCrackWidthsSlab(SL, MyLoads, MyBMbase, MyBM, CC, IsCircularB, CrackCheckLine, MyI, UseLongTermConditionsB, MyCrackAllowLong, MyCrackAllowShort)
                Catch ex As Exception

                End Try
                CrackCheckLine = CrackCheckLine & "* End Cracking for slab" & vbCrLf
                CrackCheckLine = CrackCheckLine & vbCrLf

                If CrackCheckLine <> "" Then
                    Try
                        ' Closing file number 192 first keeps a handle left open earlier from
                        ' making FileOpen fail; an error from closing an unopened number is
                        ' ignored.
                        FileClose(192)
                    Catch ex As Exception

                    End Try
                    Try
                        FileOpen(192, tempFile & Jobname & ".CRACK", OpenMode.Output)
                        ' WriteLine writes the string as a quoted field, so the .CRACK file holds
                        ' the report between double quotes.
                        WriteLine(192, CrackCheckLine)
                    Catch ex As Exception

                    End Try
                    Try
                        FileClose(192)
                    Catch ex As Exception

                    End Try
                End If

                SlabAllowableMoments_STRChecks(SLResults, MyLoads, MyBM)
                Slab_CombinedSTRChecks(SLResults, MyLoads, MyBM, MyFS, False)

            End If

        End Sub
        ''' <summary>
        ''' Builds the complete Caver input text for one slab: a files block naming Jobname.act,
        ''' .ces and .rat, the section definition, the domain command from CC, a structure block
        ''' with the load elements, one checking case, and the code block from GenerateCode. Ashear
        ''' is ByRef, so the minimum set for a non-rectangular section changes the caller's
        ''' variable.
        ''' </summary>
        Public Function SetOneSlabCaverFile(ByRef SL As MOD_Slabs.Slab, ByRef Ashear As Double, ByRef IsRectB As Boolean, ByRef MyLoads() As MOD_Loads.BeamLoad, ByRef tempFile As String, _
                                            MyBasicDes As String, CC As MOD_Concrete.ConcreteCode, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef MCONC() As MOD_Materials.StructuralMaterial, _
                                            Jobname As String, ByRef MyI As MODprojectInfo.ProjectInformation) As String

            Dim Line As String
            Line = "*----------------------------------------------------------------" & vbCrLf
            Line = Line & "*** REINFORCED CONCRETE MEMBER ANALYSIS FOR A SLAB " & SL.Name & vbCrLf
            Line = Line & "*** Basic designation " & MyBasicDes & vbCrLf
            Line = Line & "* select the ACTION file" & vbCrLf
            Line = Line & "files" & vbCrLf
            Line = Line & "* selezione della base dati nomefile.dtb" & vbCrLf
            Line = Line & "* call the .ACT file name" & vbCrLf
            ' The file names carry no directory, so Caver must run with tempFile as its working
            ' directory to find them.
            Line = Line & "acti " & Jobname & ".act" & vbCrLf
            Line = Line & "* selection of extended print file" & vbCrLf
            Line = Line & "este " & Jobname & ".ces" & vbCrLf
            Line = Line & "* selection of RATIO file" & vbCrLf
            Line = Line & "ratio " & Jobname & ".rat" & vbCrLf
            Line = Line & "* end data set" & vbCrLf
            Line = Line & "fine" & vbCrLf
            Line = Line & "*----------------------------------------------------------------" & vbCrLf
            Line = Line & vbCrLf
            ' Prepare Dominio and Veloce for use.  These are two programs
            ' Dominio defines the section.  Veloce checks the beam for different code requirements
            Dim temp As String

            Dim IsTiedB As Boolean

            Dim ExteriorMemberB As Boolean
            Dim InclFlange As Boolean
            '------------------------------------------------------------------------------------------------------------------
            If Ashear > 0 Then
                IsTiedB = True
            End If
            If IsRectB = False Then    'pile wall, shear reinf in all cases
                Line = Line & "* This is a pile wall, shear reinforcement must be specified in all cases" & vbCrLf
                IsTiedB = True

                If Ashear = 0.0 Then
                    ' Forced positive so the pile-wall section always has tie steel; the two
                    ' comment lines record the assumed value inside the input file.
                    Ashear = 0.000001   '20220617
                    Line = Line & "* Wall shear area is zero, however, program assumes minimal shear area: " & Ashear & " " & GeneralInfo.UnitA & "/" & GeneralInfo.UnitL & vbCrLf
                    Line = Line & "* to avoid calculation errors." & vbCrLf
                End If

            End If

            Dim MyBasicDesAdd As String

            ' Section geometry and steel use the rebar and concrete moduli picked by the slab's
            ' material indices, under the designation MyBasicDes that the calcola command and the
            ' load elements also use.
            temp = GenerateSectionFromSlabSI(MyBasicDes, SL, IsRectB, MREB(SL.RebarMatIndex).E, MCONC(SL.ConcMatIndex).E, MyI, CC, IsTiedB, Ashear)
            Line = Line & temp & vbCrLf
            '------------------------------------------------------------------------------------------------------------------



            Line = Line & "  " & CC.CaverDominiumDES & vbCrLf

            Line = Line & "  nuovo" & vbCrLf
            ' Requests the domain computation for section MyBasicDes.
            Line = Line & "  calcola " & MyBasicDes & " X" & vbCrLf
            Line = Line & "fine" & vbCrLf
            Line = Line & "* CHECKING open data set for checking operations" & vbCrLf
            Line = Line & "struttura" & vbCrLf & vbCrLf    'complete

            ' The load elements for section MyBasicDes are generated from MyLoads and placed
            ' inside the struttura block.
            temp = IncludeElementsBeamLoad(MyLoads, MyBasicDes, 0)

            Line = Line & temp & vbCrLf
            Line = Line & "fine" & vbCrLf
            Line = Line & "casi 1" & vbCrLf

            '----------------------------------------------------------------------------------------
            temp = GenerateCode(CC)
            Line = Line & temp & vbCrLf
            Line = Line & "fine" & vbCrLf

            Return Line
        End Function


    End Class


End Module
