' Works out ultimate and allowable capacities and stress ratios, one construction stage at a time,
' for the supports of a design section that carry a reinforced-concrete slab.
' GenerateFiles_SlabSupportOneStage is the driver. It writes an action file and a concrete-section
' file under the job name, runs the external section solver, and reads back both the slab capacity
' envelope and the detailed ratio file. It then passes the results through
' DetermineSlabSupportRatios and the two SlabAllowableMoments_STRChecksStage overloads, and each
' of these writes into the same Support arrays for that stage. Several of these fields are written
' more than once, so the order of the calls decides which value is kept.
Partial Module MOD_Caver


    Partial Public Class CaverConcrete


        ''' <summary>
        ''' Handles a single support iSP at stage iStage. It leaves the stress ratio, ultimate and
        ''' allowable axial loads, moments and shear capacities in DS.Supports(iSP) for that stage.
        ''' FS_Envelope divides the allowable values, and a value of 1 leaves them equal to the
        ''' ultimate ones. Non-Type-3 supports return right after writing the .ACT file, and their
        ''' stage values are left unchanged.
        ''' </summary>
        Sub GenerateFiles_SlabSupportOneStage(ByRef DS As MOD_DesignSections.DesignSection, ByRef iSP As Int32, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef CC As MOD_Concrete.ConcreteCode, ByVal tempFile As String, ByVal DSindex As Int32, ByVal Jobname As String, ByVal iStage As Int32, ByVal PassMNtoSlabSectionB As Boolean, ByRef FS_Envelope As Double)


            '   0)  Make the necessary files
            '           *.CIN -  concrete section
            '           *.ACT  -  action files with action for each support (node records)
            '   1)  Run the section solver and read the slab capacity envelope
            '   2)  DO CHECKS to assign allowable and ultimate values for each support   MX,ALL,MX,ULT   PALL, PULT

            Dim I As Int32

            Dim temp() As String
            Dim kfact As Double
            Dim RowU As Int32
            Dim actfile, batName As String
            Dim arguments As String
            Dim CRES As Boolean

            Dim ALttl(), ALbtm(), PLttl() As Double
            Dim PTemp(), MTemp(), VLTemp(), VRTemp(), MLTemp(), MRTemp() As Double
            Dim MySlab As MOD_Slabs.Slab

            Dim MyFx, MyM, Myr As Double
            Dim RatioM, RatioComb As Double

            Dim FOSb As System.Double

            Dim tString() As String
            Dim itempCapRes(,), itempDemRes(,), imyresult(,), SBCres(,) As Double
            Dim currentDirectory, filename1 As String

            Dim RPT As Boolean

            Dim BatRanFlag As Boolean
            Dim MyJobName As String

            MyJobName = "SP" & iSP
            currentDirectory = ParentDirectory
            ' The path is joined with no separator added, so ParentDirectory has to end with its
            ' own trailing one.
            filename1 = currentDirectory + "cavr\caver.exe"

            '                    write *.ACT  output for the load combos
            actfile = "* LOAD ACTION FILE FOR SUPPORT " & iSP & ", at Elevation: " & Math.Round(DS.Supports(iSP).Z, 3) & " OF DESIGN SECTION " & DS.Name & vbCrLf
            ' Only Type 3 supports get loads, a .CIN file and a solver run. For other types the
            ' .ACT holds a note line and nothing is read back.
            If DS.Supports(iSP).Type = 3 Then CRES = True

            ' For a Type 3 support, the job's earlier output is deleted before new files are
            ' written, so the reads further down cannot pick up another support's results.
            If CRES = True Then
                ' write *.ACT with NODE # to apply loads on
                DeleteJobnameFiles(tempFile, Jobname)
                ' ConvertUnitsToMetric is passed as True, so the loads are scaled by the unit
                ' factors unless the project unit system is already 2.
                actfile &= PassSupportResultsToActFileOneStage(DS.Supports(iSP), iSP, True, DS.ProjectInfo.UnitSystem, iStage)

            Else
                actfile &= "* SUPPORT " & iSP & " DOES NOT HAVE A REINFORCED CONCRETE MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbCrLf
            End If

            ' File number 25 is opened, written and closed before it is used again for the .CIN
            ' file, so the two writes never overlap.
            FileOpen(25, tempFile & Jobname & ".ACT", OpenMode.Output)
            PrintLine(25, actfile)
            FileClose(25)
            ' Files left under this job name belong to another support: none is read for this one.
            If CRES = False Then Exit Sub

            ' OK NOW WRITE THE CIN FILE
            If CRES = True Then
                ' The section text comes from the module-level Slabs, Concrete and RebarSteel
                ' collections, and MyJobName ("SP" plus the support index) is passed along with
                ' it.
                actfile = SetOneSupportCaverFile(DS, iSP, tempFile, MyJobName, CC, Jobname, Slabs, Concrete, RebarSteel, False)

                FileOpen(25, tempFile & Jobname & ".CIN", OpenMode.Output)
                PrintLine(25, actfile)
                FileClose(25)

                ' The process working directory is taken from this setting, which lets the bare
                ' job name in the solver arguments resolve to the files just written.
                My.Computer.FileSystem.CurrentDirectory = tempFile

                If UseCaverEXE = True Then
                    batName = filename1 + " " + tempFile
                    batName = Chr(34) + filename1 + Chr(34) + " " + Chr(34) & tempFile & Jobname & Chr(34)
                    arguments = ("1234567890123456")
                    Try

                    Catch ex As Exception

                    End Try
                    Dim myProcess As New Process()

                    myProcess.StartInfo.FileName = filename1
                    myProcess.StartInfo.UseShellExecute = False

                    ' Only the job name is given, with no path. The solver finds its input files
                    ' through WorkingDirectory.
                    myProcess.StartInfo.Arguments = Jobname + " -b " + "128" + " " + arguments
                    myProcess.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
                    myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    myProcess.StartInfo.RedirectStandardInput = True
                    myProcess.StartInfo.RedirectStandardOutput = True

                    Try
                        myProcess.Start()
                        myProcess.BeginOutputReadLine() ' drains the redirected output so the checker cannot block on a full pipe
                        ' Blocks until the solver exits, so the result files read below are
                        ' complete before anyone opens them.
                        myProcess.WaitForExit()
                    Catch ex As Exception
                        ' When the solver cannot start, the routine returns with the files written
                        ' and no support values changed.
                        MessageBox.Show("Could not start process" + ex.ToString)
                        Exit Sub
                    End Try

                Else   ' DO NOT Use CaverEXE

                    Try

                        Dim testDLL As String = tempFile & Jobname
                        If ShowDebugMsg Then
                            actfile = "Caver file for GenerateFiles_SlabSupportOneStage, dll: " & vbCrLf
                            actfile &= testDLL

                            MsgBox(actfile, vbOKOnly, "Note: Debug Message")
                        End If

                        ' -b  128 for  isizeMax =512
                        Dim testB As String = "128"  '  for now always use 32bit code
                    Catch e As Exception
                        Return
                    End Try

                    I = I

                End If  'UseCaverEXE = True

            End If 'If CRES = True Then

            '  1)  Get the load combinations and the slab capacity envelope

            DetermineSlabSupportCombinations(DS.Supports(iSP), iStage, PTemp, MTemp, VLTemp, VRTemp, MLTemp, MRTemp, 1.0, 1.0)
            ' Every combination array below is sized from PTemp. DetermineSlabSupportRatios later
            ' reads rows 3 through 8, so at least nine combinations are needed.
            RowU = PTemp.GetUpperBound(0)

            ReDim ALttl(RowU)
            ReDim ALbtm(RowU)
            ReDim PLttl(RowU)

            If PassMNtoSlabSectionB = False Then
                ' MySlab is local here, so the envelope read in this branch is used for this
                ' support only and never reaches the shared Slabs array.
                ReadSlabResults(MySlab, tempFile, Jobname, DS.ProjectInfo.UnitSystem)
                ' The Support overload writes MxALL, MxULT, MyALL, MyULT, Pall and Pult. Most of
                ' these are overwritten further down, but MyALL and MyULT keep the values set
                ' here.
                SlabAllowableMoments_STRChecksStage(DS.Supports(iSP), MySlab, iStage, True)
                ' Fills ALttl, ALbtm and PLttl with one entry per load combination. These arrays
                ' feed DetermineSlabSupportRatios.
                UltimateMoments_STRChecksStageMultiplePoints(MySlab, True, PTemp, VRTemp, ALttl, ALbtm, PLttl)

            Else
                ' In this branch the envelope is read into the shared Slabs entry, so later users
                ' of that slab see it as well.
                ReadSlabResults(Slabs(DS.Supports(iSP).Index), tempFile, Jobname, DS.ProjectInfo.UnitSystem)
                UltimateMoments_STRChecksStageMultiplePoints(Slabs(DS.Supports(iSP).Index), True, PTemp, VRTemp, ALttl, ALbtm, PLttl)
            End If

            ' Read the RAT files
            ReDim itempCapRes(RowU, 0)
            ReDim itempDemRes(RowU, 0)
            ReDim SBCres(RowU, 0)
            ReDim imyresult(RowU, 0)
            BatRanFlag = False
            ' The flag becomes True only when the shared slab has Rv.Ast > 0 and both Sh and Sv
            ' are positive. It is checked on the Slabs entry even when MySlab was used above.
            If Slabs(DS.Supports(iSP).Index).Rv.Ast > 0 Then
                ' use average of AST and ASB as demand in STR Check
                If Slabs(DS.Supports(iSP).Index).Sh > 0 And Slabs(DS.Supports(iSP).Index).Sv > 0 Then
                    BatRanFlag = True
                End If

            End If 'If Slabs(DS.Supports(iSP).Index).Rv.Ast > 0 Then

            ReadDetailedRATfile_WallAllStages(tempFile, Jobname, itempDemRes, itempCapRes, imyresult, SBCres, DS.ProjectInfo.UnitSystem, BatRanFlag, FOSb, False)


            '         slot stress, bearing stress,
            DetermineSlabSupportRatios(DS.Supports(iSP), iStage, PLttl, itempDemRes, itempCapRes, imyresult, ALttl, ALbtm)


            ' Myr starts from the ratio DetermineSlabSupportRatios has just stored, and each check
            ' below can only raise it.
            Myr = DS.Supports(iSP).StressCheckSTR(iStage)
            MyFx = DS.Supports(iSP).Fx(iStage)
            MyM = DS.Supports(iSP).M(iStage)

            Dim Pall, PultComp, PullTension, Mult2, MultTopComp2, PallComb2, MultComb2 As Double

            ' normal algorithm is FS(pult)=  0.33*Pult/Fxsupport  and FS(Mudl)= 0.5*(Mult/Msupport)  stress check is max of the 3

            Try
                If PassMNtoSlabSectionB = False Then
                    ' If this call throws, every output stays at 0. That gives zero capacities and
                    ' therefore infinite or 100 ratios further down.
                    SlabAllowableMoments_STRChecksStage(MySlab, True, MyFx, MyM, Pall, PullTension, Mult2, MultTopComp2, PallComb2, MultComb2)
                Else
                    SlabAllowableMoments_STRChecksStage(Slabs(DS.Supports(iSP).Index), True, MyFx, MyM, Pall, PullTension, Mult2, MultTopComp2, PallComb2, MultComb2)
                End If
            Catch ex As Exception

            End Try

            ' The ultimate values are stored before the FS_Envelope scaling, so Pult and MxULT are
            ' never reduced by the factor.
            DS.Supports(iSP).PultSTR(iStage) = Pall
            DS.Supports(iSP).Pult(iStage) = Pall
            DS.Supports(iSP).MxULT(iStage) = Mult2

            If MyM < 0 Then DS.Supports(iSP).MxULT(iStage) = MultTopComp2 ' bottom tension

            ' Every capacity is divided by the factor. With FS_Envelope = 1.5, for example, Pall =
            ' 300 becomes 200 and MultComb2 = 90 becomes 60.
            If Not FS_Envelope = 1 Then
                Pall = Pall * (1 / FS_Envelope)
                PullTension = PullTension * (1 / FS_Envelope)
                Mult2 = Mult2 * (1 / FS_Envelope)
                MultTopComp2 = MultTopComp2 * (1 / FS_Envelope)
                PallComb2 = PallComb2 * (1 / FS_Envelope)
                MultComb2 = MultComb2 * (1 / FS_Envelope)
            End If


            DS.Supports(iSP).PallSTR(iStage) = Pall
            DS.Supports(iSP).Pall(iStage) = Pall


            ' MxALL takes the scaled bottom-face moment whatever the sign of MyM, while MxULT
            ' above switches to the top-face value when MyM is negative.
            DS.Supports(iSP).MxALL(iStage) = Mult2

            ' set the pult and pall ratios as well as the moments
            Try
                ' Compression (Fx >= 0) is measured against the scaled compressive capacity, and
                ' tension against the tensile one. Double division by zero yields Infinity or NaN
                ' instead of throwing.
                If MyFx >= 0 Then
                    PultComp = MyFx / Pall
                Else
                    PultComp = MyFx / PullTension
                End If
            Catch ex As Exception
                PultComp = 100
            End Try

            Myr = System.Math.Max(Myr, PultComp)

            ' MX   ult/all
            Try
                ' This moment ratio uses the unscaled MxULT, so FS_Envelope does not enter it.
                RatioM = MyM / DS.Supports(iSP).MxULT(iStage)
            Catch ex As Exception
                RatioM = 100
            End Try

            ' When an earlier ratio is infinite, it is replaced only by a moment ratio of at least
            ' 1. For example, Myr = Infinity with RatioM = 1.2 gives 1.2, but with RatioM = 0.8
            ' Myr stays Infinity.
            If Double.IsInfinity(Myr) = True Then
                If RatioM >= 1.0 Then Myr = RatioM
            Else
                Myr = System.Math.Max(Myr, RatioM)
            End If

            ' combined ratio = Sqrt(Fx^2 + M^2)/Sqrt(Pcomb^2 + Mcomb^2)
            Try
                ' The load vector length is divided by the scaled combined capacity length. For
                ' example, Fx = 30 and M = 40 give 50, Pcomb = 60 and Mcomb = 80 give 100, and the
                ' ratio is 0.5.
                RatioComb = System.Math.Sqrt((MyFx ^ 2 + MyM ^ 2)) / System.Math.Sqrt(PallComb2 ^ 2 + MultComb2 ^ 2)

            Catch ex As Exception
                RatioComb = 100
            End Try

            Myr = System.Math.Max(Myr, RatioComb)

            ' Taking the maximum with the stored value means this stage's ratio is never lowered
            ' below what DetermineSlabSupportRatios left.
            DS.Supports(iSP).StressCheckSTR(iStage) = System.Math.Max(Myr, DS.Supports(iSP).StressCheckSTR(iStage))

            DS.Supports(iSP).FS_ULT(iStage) = FS_Envelope

            ' With deep-shear codes on, these capacities, computed from the factored shears,
            ' replace the VultL and VultR picked by DetermineSlabSupportRatios.
            If CC.UseDeepShearCodes = True Then
                Dim VnLeft As Double = Vconc_Cap_Slab(Slabs(DS.Supports(iSP).Index), DS.Supports(iSP).VLfactored(iStage), DS.ProjectInfo)
                Dim VnRight As Double = Vconc_Cap_Slab(Slabs(DS.Supports(iSP).Index), DS.Supports(iSP).VRfactored(iStage), DS.ProjectInfo)
                DS.Supports(iSP).VultL(iStage) = VnLeft
                DS.Supports(iSP).VultR(iStage) = VnRight
            End If

        End Sub


        ''' <summary>
        ''' Stores the stage stress ratio as the largest of three things: the per-combination
        ''' maximum of STRatHOR(I) and STRratECC(I,0), and STRV rows 3 to 8. Rows 3 to 5 form the
        ''' left side and rows 6 to 8 the right side. For an inactive stage the ratio is set to 0,
        ''' and VultL, VultR and MxULTtop are left as they were.
        ''' </summary>
        Sub DetermineSlabSupportRatios(ByRef SP As Support, ByRef iST As Int32, ByRef STRatHOR() As Double, ByRef STRratECC(,) As Double, ByRef STRV(,) As Double, ByRef CAPV(,) As Double, ByRef MCAPU() As Double, ByRef PCAPU() As Double)
            Dim I As Int32
            Dim xx As Double
            Dim imyStressCheck As Double
            Dim tempV As Double
            Dim tempVC As Double
            Dim MinMomL, MinMomR As Double

            If SP.IsActive(iST) = True Then
                imyStressCheck = 0

                ' shear First!
                For I = 0 To STRatHOR.GetUpperBound(0)
                    ' xx begins at 0, the Double default, so an all-negative set of ratios gives
                    ' 0.
                    imyStressCheck = System.Math.Max(STRatHOR(I), STRratECC(I, 0))
                    xx = System.Math.Max(imyStressCheck, xx)
                Next I

                For I = 3 To 8
                    xx = System.Math.Max(STRV(I, 0), xx)
                Next I

                ' left side
                I = 3

                ' The left side starts from row 3. A later row wins only when its STRV is strictly
                ' larger, so on ties the earliest row's capacity is kept. For example, STRV values
                ' 0.4, 0.7, 0.7 pick row 4.
                tempV = STRV(I, 0)
                tempVC = CAPV(I, 0)
                MinMomL = Math.Abs(MCAPU(I))
                For I = 3 To 5
                    If STRV(I, 0) > tempV Then
                        tempV = STRV(I, 0)
                        tempVC = CAPV(I, 0)
                    End If
                    MinMomL = Math.Min(MinMomL, Math.Abs(MCAPU(I)))
                Next I

                ' The shear capacity stored is the CAPV of the governing row, not the smallest
                ' CAPV on that side.
                SP.VultL(iST) = tempVC

                ' right side
                I = 6
                tempV = STRV(I, 0)
                tempVC = CAPV(I, 0)
                MinMomR = Math.Abs(MCAPU(I))
                For I = 6 To 8
                    If STRV(I, 0) > tempV Then
                        tempV = STRV(I, 0)
                        tempVC = CAPV(I, 0)
                    End If

                    MinMomR = Math.Min(MinMomR, Math.Abs(MCAPU(I)))
                Next I
                SP.VultR(iST) = tempVC
                ' MxULTtop is the smallest absolute MCAPU across rows 3 to 8, so the weakest of
                ' the six combinations governs.
                SP.MxULTtop(iST) = Math.Min(MinMomR, MinMomL)
            Else
                xx = 0
            End If

            SP.StressCheckSTR(iST) = xx


        End Sub

        ''' <summary>
        ''' Builds the action-file text with one record per stage. Each record carries the stage's
        ''' unfactored Fx and M, or zeros when the stage is inactive, and uses the stage index as
        ''' the case number.
        ''' </summary>
        Function PassSupportResultsToActFile(ByRef SP As Support, ByVal Sindex As Int32, ByRef ConvertUnitsToMetric As Boolean, ByRef MyU As Int32) As String
            ' take only unfactored actions of each stage and pass them to the action file
            Dim t1, I, J As Int32
            t1 = SP.IsActive.GetUpperBound(0)
            J = 0
            Dim i7, mystage As Int32
            Dim ForceVector(), mp2(), mey1(), Moldvector(), muy(), mre1() As Double
            ReDim Preserve ForceVector(1)
            ReDim Preserve mp2(1)
            ReDim Preserve mey1(1)
            ReDim Preserve Moldvector(1)
            ReDim Preserve muy(1)
            ReDim Preserve mre1(1)

            Dim temp As String
            Dim ActionFileContents, ActionFileLine As String
            Dim CRS As Integer
            Dim iSize As Int32 = 1000

            Dim ABunits As UnitConversion, udF As Double = 1, udL As Double = 1

            ' MyU = 2 maps to UnitConvert(1), which is the target unit itself, so conversion is
            ' skipped and both factors stay 1.
            If ConvertUnitsToMetric = True And MyU <> 2 Then
                ABunits = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(1))
                udF = ABunits.F
                udL = ABunits.M
            End If 'If ConvertUnitsToMetric = True And MyU <> 2 Then


            ActionFileContents = "UNIT      SIK" + vbCrLf

            For i7 = 0 To t1
                ActionFileContents &= "* STAGE " & i7 & " SUPPORT LOADS FOR SUPPORT " & Sindex & vbCrLf
                mystage = i7
                mey1(0) = 0
                ' mey1 is reset for each stage. An inactive stage still gets a record, with zero
                ' force and moment, so case numbers stay in step with the stage indices.
                If SP.IsActive(i7) = True Then
                    ' for compression
                    ForceVector(0) = SP.Fx(i7) * udF
                    Moldvector(0) = SP.M(i7) * udL
                Else
                    ForceVector(0) = 0
                    Moldvector(0) = 0
                End If

                ' The second vector entry copies the first, so the element gets the same action at
                ' both of its ends.
                ForceVector(1) = ForceVector(0)
                Moldvector(1) = Moldvector(0)
                mey1(1) = 0

                CRS = i7
                temp = CStr(CRS)
                ' temp is passed by reference and read back into CRS. The next stage sets CRS from
                ' i7 again, so nothing carries over between records.
                ActionFileLine = SetElementActionNoPOS(temp, 1, 0, ForceVector, mey1, mp2, mre1, Moldvector, muy)
                CRS = CInt(temp)
                ActionFileContents &= ActionFileLine

            Next i7

            Return ActionFileContents

        End Function
        ''' <summary>
        ''' Builds the action text for one stage only, with one case per load combination from
        ''' DetermineSlabSupportCombinations. The combinations are scaled by the unit factors.
        ''' </summary>
        Function PassSupportResultsToActFileOneStage(ByRef SP As Support, ByVal Sindex As Int32, ByRef ConvertUnitsToMetric As Boolean, ByRef MyU As Int32, ByVal iStage As Int32) As String
            Dim t1, I As Int32
            Dim CRS As Integer
            t1 = SP.IsActive.GetUpperBound(0)
            CRS = 0
            Dim i7, mystage As Int32
            Dim ForcesVectormax(), elev(), MomentsVectormax(), ClearstressRvector(), mvxr(), mvxl() As Double
            ReDim Preserve ForcesVectormax(1)
            ReDim Preserve elev(1)
            ReDim Preserve MomentsVectormax(1)
            ReDim Preserve ClearstressRvector(1)
            ReDim Preserve mvxr(1)
            ReDim Preserve mvxl(1)

            Dim temp As String
            Dim ActionFileContents, ActionFileLine As String
            Dim iSize As Int32 = 1000

            Dim ABunits As UnitConversion, udF As Double = 1, udL As Double = 1

            If ConvertUnitsToMetric = True And MyU <> 2 Then
                ABunits = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(1))
                udF = ABunits.F
                udL = ABunits.M
            End If 'If ConvertUnitsToMetric = True And MyU <> 2 Then


            ActionFileContents = "UNIT      SIK" + vbCrLf

            i7 = iStage
            ActionFileContents &= "* STAGE " & i7 & " SUPPORT LOADS FOR SUPPORT " & Sindex & vbCrLf
            mystage = i7
            MomentsVectormax(0) = 0

            ' for compression uses the maximum Vleft, Vright, and M
            Dim PtempArray() As Double, Mtemparray() As Double, VLtemp() As Double, VRtemp() As Double, MLtemp() As Double, MRtemp() As Double

            ' udL and udF are passed here, so the combination arrays come back already in the
            ' target units.
            DetermineSlabSupportCombinations(SP, i7, PtempArray, Mtemparray, VLtemp, VRtemp, MLtemp, MRtemp, udL, udF)

            If SP.IsActive(i7) = False Then
                ' do nothing to Fx
                ForcesVectormax(0) = 0
                ClearstressRvector(0) = 0
            End If
            ' Case numbers start at 1 (I + 1), so combination 0 is case 1.
            For I = 0 To PtempArray.GetUpperBound(0)
                ForcesVectormax(0) = PtempArray(I)
                ' use only compression
                ForcesVectormax(0) = System.Math.Max(ForcesVectormax(0), 0)
                ClearstressRvector(0) = VRtemp(I)
                MomentsVectormax(0) = Mtemparray(I)
                ' Any moment with magnitude up to 10 is written as +10, whatever its sign. For
                ' example, -4 becomes 10, while 10.5 is kept.
                If Math.Abs(MomentsVectormax(0)) <= 10 Then MomentsVectormax(0) = 10

                ForcesVectormax(1) = ForcesVectormax(0)
                ClearstressRvector(1) = ClearstressRvector(0)
                elev(1) = elev(0)
                MomentsVectormax(1) = MomentsVectormax(0)

                CRS = I + 1
                temp = CStr(CRS)
                ActionFileLine = SetElementActionNoPOS(temp, 1, 0, ForcesVectormax, MomentsVectormax, elev, mvxl, ClearstressRvector, mvxr)
                CRS = CInt(temp)
                ActionFileContents &= ActionFileLine

            Next I

            Return ActionFileContents

        End Function
        ''' <summary>
        ''' Runs the Support overload for every stage index. One Try wraps the whole loop, so an
        ''' exception in one stage skips every stage after it.
        ''' </summary>
        Sub SlabAllowableMoments_STRChecksAllStages(ByRef MySLB As Slab, ByRef MySP As Support)
            Dim I As Int32
            Try

                For I = 0 To MySP.IsActive.GetUpperBound(0)
                    SlabAllowableMoments_STRChecksStage(MySP, MySLB, I, True)
                Next I

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Reads the zero-load axial and moment capacities from the slab envelope. For an active
        ''' stage with a nonzero Fx or M, it refines them against the actual loads, either
        ''' separately or by the load-vector method. It then writes one moment value to MxALL,
        ''' MxULT, MyALL and MyULT, and one axial value to Pall, PallSTR, Pult and PultSTR.
        ''' </summary>
        Sub SlabAllowableMoments_STRChecksStage(ByRef MySP As Support, ByRef MySLB As Slab, ByRef iST As Int32, ByRef UseCombinedMethodB As Boolean)
            Dim I, J As Int32

            ' These locals are Object, so they stay Nothing if an envelope call throws, and they
            ' convert to 0 when assigned to the Double locals below.
            Dim PallAt0, Pallmax, MallAtMx, MxAtPpos As Object

            Try

                DetermineAllowableAxialLoadFromEnvelope(MySLB, PallAt0, Pallmax, 0.0R, False)


            Catch ex As Exception

            End Try
            Try
                ' At P = 0, MxAtPpos becomes the default moment and PallAt0 the default axial
                ' value. These are stored for inactive stages and for stages with zero loads.
                DetermineAllowableMomentsFromEnvelope(MySLB, MxAtPpos, MallAtMx, 0.0R, True)

            Catch ex As Exception

            End Try

            Try
                Dim PallComb2, PallAtMx, MallComb2, MallAtP As Double
                For J = 0 To MySP.IsActive.GetUpperBound(0)
                    MallComb2 = MallAtMx
                    MallAtP = MxAtPpos
                    PallAtMx = PallAt0
                    PallComb2 = PallAt0
                    If MySP.IsActive(iST) = True Then
                        ' Only a stage with both Fx and M equal to 0 skips refinement and keeps
                        ' the zero-load capacities.
                        If MySP.Fx(iST) = 0 And MySP.M(iST) = 0 Then
                        Else
                            ' The separate method looks up the moment capacity at the actual Fx
                            ' and the axial capacity at the actual M. A failure in either lookup
                            ' sets that pair to 0.
                            If UseCombinedMethodB = False Then

                                Try
                                    DetermineAllowableMomentsFromEnvelope(MySLB, MallAtP, MallComb2, MySP.Fx(iST), True)
                                Catch ex As Exception
                                    MallComb2 = 0
                                    MallAtP = 0
                                End Try
                                Try
                                    DetermineAllowableAxialLoadFromEnvelope(MySLB, PallComb2, PallAtMx, MySP.M(iST), True)
                                Catch ex As Exception
                                    PallComb2 = 0
                                    PallAtMx = 0

                                End Try


                            Else
                                ' The combined method takes both capacities from the envelope
                                ' along the actual load vector (M, Fx).
                                DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(MySLB, PallAtMx, MallAtP, PallComb2, MallComb2, MySP.M(iST), MySP.Fx(iST), True)
                            End If
                        End If
                    End If
                    ' Every moment field, including the y-axis fields, receives the same MallAtP.
                    MySP.MxALL(iST) = MallAtP
                    MySP.MxULT(iST) = MallAtP
                    MySP.MyALL(iST) = MallAtP
                    MySP.MyULT(iST) = MallAtP

                    MySP.Pall(iST) = PallAtMx
                    MySP.PallSTR(iST) = PallAtMx
                    MySP.Pult(iST) = PallAtMx
                    MySP.PultSTR(iST) = PallAtMx

                Next J
            Catch ex As Exception

            End Try

        End Sub


        ''' <summary>
        ''' Works out capacities from the slab envelope alone and returns them through its ByRef
        ''' outputs, leaving any Support untouched. Compressive and tensile axial capacity are found
        ''' at the current moment, and bottom and top moment capacity at the current axial load. The
        ''' combined capacity along the load vector is added when ExamineCombinedMethodB is set.
        ''' </summary>
        Sub SlabAllowableMoments_STRChecksStage(ByRef MySLB As Slab, ByRef ExamineCombinedMethodB As Boolean, ByRef Paxial As Double, ByRef MXcurrent As Double, ByRef PultCompAtMx As Double, ByRef PultTensionAtMx As Double, ByRef MxUltBotAtP As Double, ByRef MxUltTopAtP As Double, ByRef PultComb As Double, ByRef MultComb As Double)
            ' only the capacity envelope can be used to determine the allowable axial loads and moments
            Dim PultcompAtM0, PullTenAtM0, MxTopAtM0, MxBotAtM0 As Object
            Dim PcompAtMx, PtensAtMx, MxTopAtPx, MxBotAtPx, PcombUlt, PcombTens, McombTop, McombUlt As Double

            ' The zero-load values serve as defaults. If a call throws, its Object outputs stay
            ' Nothing and convert to 0.
            Try
                DetermineAllowableAxialLoadFromEnvelope(MySLB, PultcompAtM0, PullTenAtM0, 0.0R, False)
            Catch ex As Exception

            End Try
            Try
                DetermineAllowableMomentsFromEnvelope(MySLB, MxBotAtM0, MxTopAtM0, 0.0R, False)
            Catch ex As Exception

            End Try

            MxTopAtPx = MxTopAtM0
            MxBotAtPx = MxBotAtM0
            PtensAtMx = PullTenAtM0
            PcompAtMx = PultcompAtM0

            ' Refinement runs when either load is nonzero. A failing lookup zeroes that pair
            ' instead of falling back to the zero-load defaults.
            If Paxial <> 0 Or MXcurrent <> 0 Then
                Try
                    DetermineAllowableMomentsFromEnvelope(MySLB, MxBotAtPx, MxTopAtPx, Paxial, False)
                Catch ex As Exception
                    MxTopAtPx = 0
                    MxBotAtPx = 0
                End Try
                Try
                    DetermineAllowableAxialLoadFromEnvelope(MySLB, PcompAtMx, PtensAtMx, MXcurrent, False)
                Catch ex As Exception
                    PcompAtMx = 0
                    PtensAtMx = 0
                End Try
            End If

            ' The combined values start from the zero-load capacities. They are refined only when
            ' Paxial is nonzero, so a pure moment keeps the zero-load combined values.
            If ExamineCombinedMethodB = True Then
                McombUlt = MxBotAtM0
                PcombUlt = PultcompAtM0
                McombTop = MxTopAtM0
                PcombTens = PullTenAtM0
                If Paxial <> 0 Then
                    Try
                        DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(MySLB, PcombUlt, McombUlt, PcombTens, McombTop, MXcurrent, Paxial, False)
                    Catch ex As Exception

                    End Try
                End If
            End If

            PultCompAtMx = PcompAtMx
            PultTensionAtMx = PtensAtMx
            MxUltBotAtP = MxBotAtPx
            MxUltTopAtP = MxTopAtPx
            ' PultComb and MultComb are written only when the combined method is examined.
            ' Otherwise the caller's variables keep whatever they held.
            If ExamineCombinedMethodB = True Then
                PultComb = PcombUlt
                MultComb = McombUlt
            End If


        End Sub



    End Class

End Module
