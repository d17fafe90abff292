' Checks member strength and minimum shear reinforcement for slabs and walls, and runs the
' external solver for one wall of a design section. UltimateMoments_STRChecksStageMultiplePoints
' turns envelope capacities into one strength ratio per load point. The ShearCap overloads compare
' a provided shear area with a unit-converted minimum area.
' MultipleSections_GenerateFiles_DesignSectionOneWall writes the .ACT and .CIN input files into
' tempFile, starts caver.exe, and then reads the result files back. It then adjusts capacities by
' stage factors and runs either strength checks or crack-width checks, so the input files must
' exist before the solver runs and its output must exist before the readers run.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO


Partial Module MOD_Caver
    Partial Public Class CaverConcrete
        ''' <summary>
        ''' FX holds axial loads and MX holds moments, one pair per point, and MX, MxULT, Pult and
        ''' STRrat must reach at least the upper bound of FX. Each point gets the moment capacity
        ''' stored in MxULT, the axial capacity in Pult and the governing ratio in STRrat.
        ''' UseCombinedMethodB picks between two methods. The first takes the larger of the separate
        ''' axial and moment ratios. The second divides the length of the load vector by the length
        ''' of the capacity vector.
        ''' </summary>
        Public Sub UltimateMoments_STRChecksStageMultiplePoints(ByRef MySLB As Slab, ByRef UseCombinedMethodB As Boolean, ByRef FX() As Double, ByRef MX() As Double, ByRef MxULT() As Double, ByRef Pult() As Double, ByRef STRrat() As Double)
            '++++++++++++++++++++++++++++++++++++
            'ArrayFilled at array number : AtIndex
            '++++++++++++++++++++++++++++++++++++
            Dim AtIndex As Integer
            ' These are Object under Option Strict Off, so a value still Nothing after a failed
            ' envelope call converts to 0 when it is copied into a Double below.
            Dim MR121, MR120, MR11, MR0 As Object
            Try
                ' The zero-moment axial capacities from this call become the default Pult for
                ' points that are skipped or that fail later.
                DetermineAllowableAxialLoadFromEnvelope(MySLB, MR121, MR120, 0, False)
            Catch ex As Exception

            End Try
            Try
                ' The zero-axial moment capacities from this call become the default MxULT for
                ' skipped points.
                DetermineAllowableMomentsFromEnvelope(MySLB, MR0, MR11, 0, True)
            Catch ex As Exception
            End Try
            Try
                Dim MR121A As Double
                Dim MR120A As Double
                Dim MR0B As Double
                Dim MR121B As Double
                Dim MsDENOMabs As Double
                Dim MsNUMabs01 As Double
                Dim PMSrat01 As Double
                Dim PMsRatAbs As Double
                Dim MsRatAbs As Double
                For AtIndex = 0 To FX.GetUpperBound(0)
                    ' These are reset at every point, so a capacity found for one point never
                    ' carries over to the next.
                    MR0B = MR11
                    MR121B = MR0
                    MR120A = MR120
                    MR121A = MR121
                    MsDENOMabs = MR120A
                    MsNUMabs01 = MR121B
                    ' A point with no load keeps a ratio of 0.
                    PMSrat01 = 0
                    PMsRatAbs = 0
                    MsRatAbs = 0
                    ' A point with both load and moment at zero jumps straight to the output
                    ' lines, so it gets the zero-load default capacities and a ratio of 0.
                    If FX(AtIndex) = 0 And MX(AtIndex) = 0 Then GoTo nextind
                    If UseCombinedMethodB = False Then
                        Try
                            ' The moment capacity is evaluated at this point's axial load, and a
                            ' failure zeroes both sides.
                            DetermineAllowableMomentsFromEnvelope(MySLB, MR121B, MR0B, FX(AtIndex), True)
                        Catch ex As Exception
                            MR0B = 0
                            MR121B = 0
                        End Try
                        Try
                            ' The axial capacity is evaluated at this point's moment, and a
                            ' failure zeroes both sides.
                            DetermineAllowableAxialLoadFromEnvelope(MySLB, MR121A, MR120A, MX(AtIndex), True)
                        Catch ex As Exception
                            MR121A = 0
                            MR120A = 0
                        End Try

                        ' The sign of the moment selects which side of the envelope to use, with
                        ' MR121B for zero or positive moments and MR0B for negative ones.
                        If MX(AtIndex) >= 0 Then
                            MsNUMabs01 = MR121B
                        Else
                            MsNUMabs01 = MR0B
                        End If

                        ' The sign of the axial load likewise selects the side. Abs keeps the
                        ' denominator positive, so the ratio depends only on magnitudes.
                        If FX(AtIndex) >= 0 Then
                            MsDENOMabs = System.Math.Abs(MR120A)
                        Else
                            MsDENOMabs = System.Math.Abs(MR121A)
                        End If
                        '---Determine controlling ratio!---
                        Try
                            PMsRatAbs = System.Math.Abs(FX(AtIndex) / MsDENOMabs)
                            MsRatAbs = System.Math.Abs(MX(AtIndex) / MsNUMabs01)
                            ' Example: FX=50 against Pult=200 gives 0.25, and MX=30 against
                            ' MxULT=60 gives 0.5, so the point's ratio is 0.5.
                            PMSrat01 = System.Math.Max(PMsRatAbs, MsRatAbs)
                            ' A 0/0 division yields NaN rather than an exception, so it is mapped
                            ' here to 100, which marks the point as failing.
                            If Double.IsNaN(PMSrat01) Then PMSrat01 = 100
                        Catch ex As Exception
                            PMSrat01 = 100
                        End Try
                    Else 'combined method B
                        Try
                            ' A single call returns both the axial and the moment capacity along
                            ' the direction of this point's load vector.
                            DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(MySLB, MsDENOMabs, MsNUMabs01, MR121A, MR0B, MX(AtIndex), FX(AtIndex), True)
                        Catch ex As Exception
                            MsDENOMabs = 0
                            MsNUMabs01 = 0
                        End Try
                        '---Determine controlling ratio!---
                        Try
                            ' Example: MX=30 and FX=40 give a load length of 50, and capacities of
                            ' 80 and 60 give a capacity length of 100, so the ratio is 0.5.
                            PMSrat01 = System.Math.Sqrt(System.Math.Pow(MX(AtIndex), 2) + System.Math.Pow(FX(AtIndex), 2)) / (System.Math.Sqrt((System.Math.Pow(MsDENOMabs, 2)) + (System.Math.Pow((MsNUMabs01), 2))))
                        Catch ex As Exception
                            PMSrat01 = 100
                        End Try
                    End If
' Both the skipped points and the computed points reach this label, so every index up to the bound
' of FX is written unless an exception ends the outer Try first.
nextind:
                    MxULT(AtIndex) = MsNUMabs01
                    Pult(AtIndex) = MsDENOMabs
                    STRrat(AtIndex) = PMSrat01
                Next
            Catch ex As Exception
            End Try
        End Sub

      
#Region " CHECKS "

        ''' <summary>
        ''' Gets the provided shear area Ab from WallUsesRConcrete and converts AminShear into the
        ''' checked unit system when UnitSystem is not 2. It stores both areas on the wall, sets the
        ''' pass flag when Ab is at least the minimum, and marks the wall as checked.
        ''' </summary>
        Public Function ShearCap_ExamineMinReinforcement(ByRef W As Wall, ByRef AminShear As Double, ByRef MyI As ProjectInformation) As Boolean
            'Must be called once prior to Phi application
            'vertical shear check
            'note cvr side is added
            'note MIN SHEAR AREA Shear,ReinforcementIsChecked,Shear_MeetsMinArea()
            Dim UsesRConc As Boolean
            Dim Ab As Double
            WallUsesRConcrete(W, UsesRConc, Ab, MyI)
            '++++++++++++++++++++++++++++++

            Dim UnitConvert01 As UnitConversion

            '-----DETERMINE SHEAR REINFORCEMENT-----
            Dim As_min As Double = AminShear
            Dim fc As Double = 1
            Dim D As Double = 1
            Dim KeepInC As Double = 10
            'do unit conversion in units that design code will be checked:

            If MyI.UnitSystem <> 2 Then
                UnitConvert01 = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyI.UnitSystem - 1))
                fc = UnitConvert01.fc
                D = UnitConvert01.D
                KeepInC *= UnitConvert01.D
                ' The minimum is scaled by the area-to-length conversion. For example, with A=100
                ' and L=10 a minimum of 0.5 becomes 5.
                As_min *= (UnitConvert01.A / UnitConvert01.L)
            End If
            'IF WALL IS TYPE 4

            If W.WallType = 4 Then
                ' A type-4 wall whose first diaphragm is treated as a slab gets a minimum of 0, so
                ' any non-negative provided area passes.
                If W.Diaphragm(0).TreatAsSlab = True Then As_min = 0
            End If
            'note: Leave wall minimum shear reinforcement unchanged.  Do not chnage to max shear
            'For wall Max Shear area is set as all the shear reinforcement placed in the wall.  It is
            'used on for DR in the Slab1_ extension by the program.  It is not randamentally correct, and
            'should be changed.
            W.Shear_MinShearAreaCode = As_min
            W.Shear_ShearAreaProvided = Ab

            ' An area exactly equal to the minimum counts as passing.
            If Ab >= As_min Then
                W.Shear_MeetsMinArea = True
            Else
                W.Shear_MeetsMinArea = False
            End If
            ' This flag records that the check ran, separately from whether it passed.
            W.Shear_ReinforcementIsChecked = True
            Return W.Shear_MeetsMinArea
        End Function
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Public Function ShearCap_ExamineMinReinforcement(ByRef W As Wall, ByRef AminShear As Double, ByRef MyI As ProjectInformation, ByRef iSLB As Integer, ByRef AshearProvided As Double, ByRef MinShearAreaCode As Double)
            'OVERLOADED
            'vertical shear check
            'note cvr side is added
            Dim UsesRConc As Boolean
            Dim Ab As Double
            ' Unlike the first overload, this one passes iSLB through to WallUsesRConcrete, and
            ' the type-4 test below reads diaphragm iSLB instead of diaphragm 0.
            WallUsesRConcrete(W, UsesRConc, Ab, MyI, iSLB)
            '++++++++++++++++++++++++++++++

            Dim UnitConvert01 As UnitConversion

            '-----DETERMINE SHEAR REINFORCEMENT-----
            Dim As_min As Double = AminShear
            Dim fc As Double = 1
            Dim D As Double = 1
            Dim KeepInC As Double = 10
            'do unit conversion in units that design code will be checked:

            If MyI.UnitSystem <> 2 Then
                UnitConvert01 = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyI.UnitSystem - 1))
                fc = UnitConvert01.fc
                D = UnitConvert01.D
                KeepInC *= UnitConvert01.D
                As_min *= (UnitConvert01.A / UnitConvert01.L)
            End If
            'IF WALL IS TYPE 4

            If W.WallType = 4 Then
                ' Only the diaphragm being checked can zero the minimum here.
                If W.Diaphragm(iSLB).TreatAsSlab = True Then As_min = 0
            End If
            'note: Leave wall minimum shear reinforcement unchanged.  Do not chnage to max shear
            'For wall Max Shear area is set as all the shear reinforcement placed in the wall.  It is
            'used on for DR in the Slab1_ extension by the program.  It is not randamentally correct, and
            'should be changed.
            W.Shear_MinShearAreaCode = As_min
            W.Shear_ShearAreaProvided = Ab
            ' The provided and minimum areas also return through ByRef, so a caller looping over
            ' diaphragms can keep each result. The return type is undeclared, so the Boolean comes
            ' back as Object.
            MinShearAreaCode = As_min
            AshearProvided = Ab

            If Ab >= As_min Then
                W.Shear_MeetsMinArea = True
            Else
                W.Shear_MeetsMinArea = False
            End If
            W.Shear_ReinforcementIsChecked = True
            Return W.Shear_MeetsMinArea
        End Function
        ''' <summary>
        ''' Uses WSEC, the parent wall, for the provided area and for the type-4 test. The results
        ''' go into slot MyN of the element's per-item arrays.
        ''' </summary>
        Public Function ShearCap_ExamineMinReinforcement(ByRef W As WallElement, ByRef AminShear As Double, ByRef MyI As ProjectInformation, ByRef WSEC As Wall, ByRef MyN As Integer) As Boolean
            'vertical shear check
            'note cvr side is added
            Dim UsesRConc As Boolean
            Dim Ab As Double
            WallUsesRConcrete(WSEC, UsesRConc, Ab, MyI)
            '++++++++++++++++++++++++++++++

            Dim UnitConvert01 As UnitConversion

            '-----DETERMINE SHEAR REINFORCEMENT-----
            Dim As_min As Double = AminShear
            Dim fc As Double = 1
            Dim D As Double = 1
            Dim KeepInC As Double = 10
            'do unit conversion in units that design code will be checked:

            If MyI.UnitSystem <> 2 Then
                UnitConvert01 = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyI.UnitSystem - 1))
                fc = UnitConvert01.fc
                D = UnitConvert01.D
                KeepInC *= UnitConvert01.D
                As_min *= (UnitConvert01.A / UnitConvert01.L)
            End If
            'IF WALL IS TYPE 4

            If WSEC.WallType = 4 Then
                If WSEC.Diaphragm(0).TreatAsSlab = True Then As_min = 0
            End If
            'note: Leave wall minimum shear reinforcement unchanged.  Do not chnage to max shear
            'For wall Max Shear area is set as all the shear reinforcement placed in the wall.  It is
            'used on for DR in the Slab1_ extension by the program.  It is not randamentally correct, and
            'should be changed.
            W.Shear_MinShearAreaCode(MyN) = As_min
            W.Shear_ShearAreaProvided(MyN) = Ab

            If Ab >= As_min Then
                W.Shear_MeetsMinArea(MyN) = True
            Else
                W.Shear_MeetsMinArea(MyN) = False
            End If
            W.Shear_ReinforcementIsChecked(MyN) = True
            Return W.Shear_MeetsMinArea(MyN)
        End Function
        ''' <summary>
        ''' Unlike the wall overloads, this one computes the provided area itself from the slab's Rv
        ''' bars and writes nothing to the slab. The results return only through the two ByRef areas
        ''' and the Boolean return value.
        ''' </summary>
        Public Function ShearCapSlab_ExamineMinReinforcement(ByRef W As Slab, ByRef AminShear As Double, ByRef MyI As ProjectInformation, ByRef IsRectB As Boolean, ByRef TreatAsSlabB As Boolean, ByRef MyShear_MinShearAreaCode As Double, ByRef MyShear_ShearAreaProvided As Double) As Boolean
            Dim UnitConvert01 As UnitConversion
            Dim As_min As Double = AminShear
            Dim MeetsMinArea As Boolean
            ' If Rv.Ast is 0, Ab keeps its default of 0, so any positive minimum fails.
            Dim Ab As Double
            'vertical shear check
            'note cvr side is added
            'includes section dependent spacing factor
            'Penultimate stage

            'note: From Canada CSA code 3.23.19 Shear requirements
            '-----------------------------------------------------
            'Sv and Sh are specifically defined as the following:
            'Sh=transverse spacing between wall reinforcement
            'Sv=longitudinal spacing between rein. shear carrying elements
            '-----------------------------------------------------
            Dim fc As Double = 1
            Dim D As Double = 1
            Dim KeepInC As Double = 10
            'do unit conversion in units that design code will be checked:
            If W.Rv.Ast = 0 Then
            ElseIf IsRectB = False Then
                Try
                    ' Example: Ast=1, Sv=200 and ConvDX=1 give 2*1/200, which is 0.01 per unit
                    ' length.
                    Ab = 2 * W.Rv.Ast / (W.Sv * MyI.ConvDX)
                Catch ex As Exception
                    Ab = 0
                End Try
            Else
                Try
                    ' The Bf/Sh factor counts how many bar lines fit across the width. For
                    ' example, Bf=1000, Sh=250, Ast=1, Sv=200 and ConvDX=1 give 4*1/200, which is
                    ' 0.02.
                    Ab = (W.Bf / W.Sh) * W.Rv.Ast / (W.Sv * MyI.ConvDX)
                Catch ex As Exception
                    Ab = 0
                End Try
            End If
            ' Only As_min is converted, and Ab is left in the units it was computed in.
            If MyI.UnitSystem <> 2 Then
                UnitConvert01 = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyI.UnitSystem - 1))
                fc = UnitConvert01.fc
                D = UnitConvert01.D
                KeepInC *= UnitConvert01.D
                'Shear input are not in units of per area unless affected by the dimension of shear (A/L),
                'shown here.
                As_min *= (UnitConvert01.A / UnitConvert01.L)
            End If
            ' The slab-treatment flag can zero the minimum only for rectangular sections.
            If IsRectB Then
                If TreatAsSlabB Then As_min = 0
            End If
            MyShear_MinShearAreaCode = As_min
            MyShear_ShearAreaProvided = Ab

            If Ab >= As_min Then
                MeetsMinArea = True
            Else
                MeetsMinArea = False
            End If
            Return MeetsMinArea
        End Function
#End Region 'CHECKS

        ''' <summary>
        ''' Builds the load action text with a factor of safety for each stage and writes the .ACT
        ''' file. For a reinforced concrete wall it also writes the .CIN file and runs caver.exe in
        ''' tempFile. It then reads slab results and stress files, divides capacities for factored
        ''' stages, checks minimum shear area per diaphragm, and finishes with either strength
        ''' checks or crack-width checks, depending on CC.IsAllowable.
        ''' </summary>
        Public Sub MultipleSections_GenerateFiles_DesignSectionOneWall(ByRef DS As DesignSection, ByRef iW As Integer, ByRef MCONC() As StructuralMaterial, ByRef MREB() As StructuralMaterial, ByRef CC As ConcreteCode, ByVal tempFile As String, ByVal DSindex As Integer, ByVal Jobname As String, ByRef UserSoilCodeIndex1 As Integer)
            ' Holds one factor of safety per stage, where 1 means unfactored. It is refilled
            ' before each later use.
            Dim FSstage(DS.Stages.GetUpperBound(0)) As Double
            Dim ActText As String = ""
            Dim CinText As String
            Dim RATE As String
            Dim Rein_LayerMDR() As String
            Dim WallName As String = "W" & iW
            Dim name1 As String
            Dim WallExtCode As String
            WallExtCode = ParentDirectory
            ' The solver executable is expected in the cavr folder under ParentDirectory.
            name1 = WallExtCode & "cavr\caver.exe"
            Dim LoadActIntro As String = "* LOAD ACTION FILE FOR WALL " & iW & "OF DESIGN SECTION " & DS.Name & vbCrLf
            Dim UseRConc As Boolean
            Dim Ldtemp_PrestorODepth As Double
            Dim ND As Integer
            Dim stages As Integer
            ' The Boolean result decides whether loads are written and whether the solver runs at
            ' all.
            UseRConc = WallUsesRConcrete(DS.MyWall(iW), Nothing, Nothing, DS.ProjectInfo)
            Dim ReqRatioDSC As String
            Dim UserCode1 As General_SoilCode
            ' Gives S one element, so S(0) can be read after Return_TempUserCode fills the
            ' temporary code.
            ReDim UserCode1.S(0)
            '-----------------------------------------------------------------
            'CAVER FILE AND RUN
            If UseRConc Then
                '++++++++++++
                Try
                    ' A failure to assign slab indices is ignored at this point, but the same call
                    ' is repeated before the .CIN file is built.
                    AssignSlabIndexToWall(DS.MyWall(iW))
                Catch ex As Exception
                End Try
                '++++++++++++
                DeleteJobnameFiles(tempFile, Jobname)
                ReDim FSstage(DS.Stages.GetUpperBound(0))
                ' The first stage's UseMultipleCodes flag chooses the branch for every stage.
                If DS.Stages(0).UseMultipleCodes = False Then
                    '++########   BY STAGE   ########++
                    For stages = 0 To DS.Stages.GetUpperBound(0)
                        FSstage(stages) = 1
                        ActText = ""
                        ' Allowable (service) codes leave every stage factor at 1.
                        If CC.IsAllowable = False Then
                            If DS.Stages(stages).UseWallFS = True Then
                                FSstage(stages) = DS.Stages(stages).FS_STR_Wall
                                ActText = "*Stage: " & stages & " User specified FS for ultimate walls : Wall loads multiplied by FS= " & FSstage(stages) & " in action file for ratio check." & vbCrLf
                            End If
                            ' The design-approach factor is tested after the stage factor, so it
                            ' overrides it. For example, a stage FS of 1.35 and an approach F_Wall
                            ' of 1.5 give 1.5, and only the second message is kept.
                            Return_TempUserCode(stages, DS, UserSoilCodeIndex1, UserCode1)
                            If UserCode1.S(0).UseWallFS = True Then
                                FSstage(stages) = UserCode1.S(0).F_Wall
                                ActText = "*Stage: " & stages & " Design Approach setting controls wall loads multiplied by FS= " & FSstage(stages) & " in action file for ratio check." & vbCrLf
                            End If
                            ' Only the last message set for each stage is added to the header.
                            If ActText <> "" Then LoadActIntro += (ActText)
                        End If
                    Next
                Else
                    'MULTICODES
                    UserSoilCodeIndex1 = System.Math.Max(0, UserSoilCodeIndex1)
                    For stages = 0 To DS.Stages.GetUpperBound(0)
                        FSstage(stages) = 1
                        ActText = ""
                        If CC.IsAllowable = False Then
                            If DS.Stages(stages).UseWallFS = True Then
                                FSstage(stages) = DS.Stages(stages).FS_STR_Wall
                                ActText = "*Stage: " & stages & " User specified FS for ultimate walls : Wall loads multiplied by FS= " & FSstage(stages) & " in action file for ratio check." & vbCrLf
                            End If
                            Return_TempUserCode(stages, DS, UserSoilCodeIndex1, UserCode1)
                            ' In this branch the factor comes from the UserSoilCodes entry
                            ' directly rather than from UserCode1.
                            If UserSoilCodes(UserSoilCodeIndex1).S(0).UseWallFS = True Then
                                FSstage(stages) = UserSoilCodes(UserSoilCodeIndex1).S(0).F_Wall
                                ActText = "*Stage: " & stages & " User Design Approach (" & UserSoilCodeIndex1 & ") setting controls wall loads multiplied by FS= " & FSstage(stages) & " in action file for ratio check." & vbCrLf
                            End If
                            If ActText <> "" Then LoadActIntro += (ActText)
                        End If
                    Next
                End If
                '---########----###----########---############-------
                LoadActIntro += PassWallResultsToActFile(DS.MyWall(iW), iW, True, DS.ProjectInfo.UnitSystem, FSstage)
            Else
                LoadActIntro += "* WALL " & iW & " DOES NOT HAVE A REINFORCED CONCRETE MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbCrLf
            End If
            '---loadact file---
            FileOpen(25, tempFile & Jobname & ".ACT", OpenMode.Output)
            PrintLine(25, LoadActIntro)
            FileClose(25)
            ' Only reinforced concrete walls get a .CIN file and a solver run.
            If UseRConc = False Then
            Else
                '++++++++++++
                AssignSlabIndexToWall(DS.MyWall(iW))
                '++++++++++++
                CinText = MultipleSections_SetOneWallCaverFile(DS, iW, tempFile, WallName, CC, Jobname)
                FileOpen(25, tempFile & Jobname & ".CIN", OpenMode.Output)
                PrintLine(25, CinText)
                FileClose(25)
                ' The current directory is set to tempFile because the solver process below takes
                ' it as its working directory and receives only Jobname.
                My.Computer.FileSystem.CurrentDirectory = tempFile
                If UseCaverEXE = False Then
                    Dim dllfileC As String
                    Dim dllParameter As String
                    Try
                        dllfileC = tempFile & Jobname
                        If ShowDebugMsg Then
                            CinText = "Caver file for GenerateFiles_DesignSectionOneWall, dll: " & vbCrLf
                            CinText += dllfileC
                            MsgBox(CinText, MsgBoxStyle.OkOnly, "Note: Debug Message")
                        End If
                        dllParameter = "128"
                    Catch ex As Exception
                        MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Error with Caver.Dll")
                        ' Leaving here skips all the result reading and checks below.
                        Exit Sub
                    End Try
                Else
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    RATE = name1 & " " & tempFile
                    RATE = """" & name1 & """" & " """ & tempFile & Jobname & """"
                    Dim buffer As String = "1234567890123456"
                    Try
                    Catch ex As Exception

                    End Try
                    Dim CaverProcess As New Process
                    CaverProcess.StartInfo.FileName = name1
                    '--------------------------------------
                    CaverProcess.StartInfo.UseShellExecute = False
                    ' The solver receives Jobname, the -b 128 option and the buffer string as its
                    ' arguments.
                    CaverProcess.StartInfo.Arguments = Jobname & " -b 128 " & buffer
                    CaverProcess.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
                    CaverProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    ' UseShellExecute is False so that both streams can be redirected.
                    CaverProcess.StartInfo.RedirectStandardInput = True
                    CaverProcess.StartInfo.RedirectStandardOutput = True
                    Try
                        CaverProcess.Start()
                        ' Standard output is drained as it arrives so the solver cannot block on it.
                        CaverProcess.BeginOutputReadLine()
                        ' After 70000 ms (70 s) the wait returns; a solver still running is stopped
                        ' and the method goes on to read the result files.
                        If Not CaverProcess.WaitForExit(70000) Then
                            Try
                                CaverProcess.Kill()
                                CaverProcess.WaitForExit()
                            Catch ex As Exception
                            End Try
                        End If
                    Catch e As Exception
                        ' If the solver cannot start, the method shows the error and returns
                        ' before reading any results.
                        MessageBox.Show("Could not start process" & e.ToString)
                        Exit Sub
                    Finally
                        ' Finally disposes the process object on every path, including the Exit
                        ' Sub above.
                        CaverProcess.Dispose()
                    End Try
                End If
            End If
            ' The results are read from the files named by tempFile and Jobname, and this line
            ' sits outside the reinforced concrete test.
            ReadSlabResults(DS.MyWall(iW).Diaphragm, tempFile, Jobname, DS.ProjectInfo.UnitSystem)
            WallAllowableMoments_STRChecksAllStages(DS.MyWall(iW))
            ' Wall 0 takes its factors from Stages and wall 1 from StagesR. Any other iW gets no
            ' capacity division.
            Select Case iW
                Case 0
                    For stages = 0 To DS.Stages.GetUpperBound(0)
                        'NOTE: Should wall be Reactv or Ultimate. Slab is ultimate working values.
                        'if allowable,must work out how Wall interacts in reactv and ult capacities
                        'need to do for DiaphragmAlt as well. Cannot use Ultimate capacities for allowable analysis! 
                        FSstage(stages) = 1
                        ' The approach factor from UserCode1 is read after the stage factor, so it
                        ' wins when both apply. The two divide calls run only when the final
                        ' factor differs from 1.
                        If DS.Stages(stages).UseWallFS = True And DS.Stages(stages).FS_STR_Wall <> 1 Then FSstage(stages) = DS.Stages(stages).FS_STR_Wall
                        Return_TempUserCode(stages, DS, UserSoilCodeIndex1, UserCode1)
                        If UserCode1.S(0).UseWallFS = True Then FSstage(stages) = UserCode1.S(0).F_Wall
                        If FSstage(stages) <> 1 Then
                            Mcap_DIVIDE(stages, DS.MyWall(iW), FSstage(stages))
                            Vcap_DIVIDE(stages, DS.MyWall(iW), FSstage(stages))
                        End If
                    Next
                    'DiaphragmAlt for Wall case is done in acivate wall
                Case 1
                    '!?!?!?!?!?!?!?!?!?!?!?!!?!?!?!?!?!?!?!?!?
                    'NOTE! DOES NOT DIVIDE VULTLEFT AND VULTRIGHT ETC.
                    '!?!?!?!?!?!?!?!?!?!?!?!!?!?!?!?!?!?!?!?!?!?
                    For stages = 0 To DS.StagesR.GetUpperBound(0)
                        'NOTE: Should wall be Reactv or Ultimate. Slab is ultimate working values.
                        FSstage(stages) = 1
                        If DS.StagesR(stages).UseWallFS = True And DS.StagesR(stages).FS_STR_Wall <> 1 Then FSstage(stages) = DS.StagesR(stages).FS_STR_Wall
                        Return_TempUserCode(stages, DS, UserSoilCodeIndex1, UserCode1)
                        If UserCode1.S(0).UseWallFS = True Then FSstage(stages) = UserCode1.S(0).F_Wall
                        If FSstage(stages) <> 1 Then
                            Mcap_DIVIDE(stages, DS.MyWall(iW), FSstage(stages))
                            Vcap_DIVIDE(stages, DS.MyWall(iW), FSstage(stages))
                        End If
                    Next
            End Select
            ' UseAstStgk and UseV_ASTk are sized per diaphragm, and every diaphragm starts as
            ' included in the shear check.
            ND = DS.MyWall(iW).Diaphragm.GetUpperBound(0)
            Dim UseAstStgk(ND) As Boolean
            Dim UseV_HighSeism As Boolean = False
            Dim UseV_ASTk(ND) As Double

            For stages = 0 To ND
                UseAstStgk(stages) = True
            Next
            UseV_HighSeism = CC.ExamineIfHighSeismicApplies(DS)
            Dim UseMY As Boolean = True 'MY should only be used in Mcap if shear evaluation is used!, not anchors!
            ' For type-4 walls UseMY is cleared, and any diaphragm without Rv bars is left out of
            ' the minimum shear check.
            If DS.MyWall(iW).WallType = 4 Then
                UseMY = False
                For stages = 0 To ND
                    If DS.MyWall(iW).Diaphragm(stages).Rv.Ast = 0 Then UseAstStgk(stages) = False
                Next
            End If
            If CC.IsAllowable = False Then
                '+++++++++++++++STRENGTH CHECKS++++++++++++++++++++++
                DS.MyWall(iW).ServiceStressesExistB = False
                ' Both readers fill StressCheck, StressCheckV, VultL and VultR, along with the
                ' per-diaphragm minimum areas in UseV_ASTk. The second reader also receives
                ' DoNotUseBaseWall and IsActive.
                If UseFullFileRead = True Then
                    ReadDetailedRATfile_WallAllStages(tempFile, Jobname, DS.MyWall(iW).StressCheck, DS.MyWall(iW).StressCheckV, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, UseAstStgk, UseV_ASTk, DS.MyWall(iW).SlabIndex, UseMY)
                Else
                    FILE_ReadDetailedRATfile_WallAllStages(tempFile, Jobname, DS.MyWall(iW).StressCheck, DS.MyWall(iW).StressCheckV, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, UseAstStgk, UseV_ASTk, DS.MyWall(iW).SlabIndex, DS.MyWall(iW).DoNotUseBaseWall, DS.MyWall(iW).IsActive, UseMY)
                End If

                ' ReqAs receives each diaphragm's provided area through AshearProvided, and
                ' ReturnReqAs receives its converted minimum.
                Dim ReqAs(ND) As Double
                Dim ReturnReqAs(ND) As Double
                Dim UseReturnReqAs(ND) As Boolean
                For stages = 0 To ND
                    If UseAstStgk(stages) = True Then

                        'Routine examines all shear, not for any given stage.
                        UseReturnReqAs(stages) = ShearCap_ExamineMinReinforcement(DS.MyWall(iW), UseV_ASTk(stages), DS.ProjectInfo, stages, ReqAs(stages), ReturnReqAs(stages))
                        ' The overload has already overwritten the wall's minimum area, and this
                        ' line replaces it with the smaller of that value and the diaphragm's
                        ' input minimum.
                        DS.MyWall(iW).Shear_MinShearAreaCode = System.Math.Min(UseV_ASTk(stages), DS.MyWall(iW).Shear_MinShearAreaCode)
                    End If
                Next
                ' Starts True. The loop below sets it False for any failing diaphragm and adjusts
                ' the provided and minimum areas.
                DS.MyWall(iW).Shear_MeetsMinArea = True
                For stages = 0 To ND
                    If UseAstStgk(stages) = True Then
                        If UseReturnReqAs(stages) = False Then
                            DS.MyWall(iW).Shear_MeetsMinArea = False
                            ' For a failing diaphragm, the wall's provided area is set to that
                            ' diaphragm's area whenever its input minimum exceeds it.
                            If UseV_ASTk(stages) > ReqAs(stages) Then DS.MyWall(iW).Shear_ShearAreaProvided = ReqAs(stages)
                            ' The wall's minimum area rises to the largest input minimum among the
                            ' failing diaphragms.
                            DS.MyWall(iW).Shear_MinShearAreaCode = System.Math.Max(DS.MyWall(iW).Shear_MinShearAreaCode, UseV_ASTk(stages))
                        End If
                    End If
                Next
                ' Spacing checks run after the minimum area flags are settled, taking high-seismic
                ' rules into account when they apply.
                CC.ExamineWallShearSpacingMultipleSlabs(DS.MyWall(iW), DS.ProjectInfo, UseV_HighSeism)

                '---Determine STR---
                'Note because the active laterals of wall differ stage to stage
                'we can not use the a few common values of Laterals for all stages. This makes it possible
                'to allow the STR check to be perfermed at every stage independently.
                'NOT robust enough to handle different shear areas by stage
                For stages = 0 To DS.Stages.GetUpperBound(0)
                    ' The stage factors are rebuilt here with the design-approach factor
                    ' overriding the stage factor. This branch runs only for non-allowable codes,
                    ' so there is no IsAllowable test.
                    FSstage(stages) = 1
                    ActText = ""
                    If DS.Stages(stages).UseWallFS = True Then FSstage(stages) = DS.Stages(stages).FS_STR_Wall
                    Return_TempUserCode(stages, DS, UserSoilCodeIndex1, UserCode1)
                    If UserCode1.S(0).UseWallFS = True Then FSstage(stages) = UserCode1.S(0).F_Wall
                Next
                ' The combined strength checks use the final per-stage factors.
                Wall_CombinedSTRChecks(DS.MyWall(iW), FSstage, False, True)
                '+++++++++++++++SERVICE CHECKS++++++++++++++++++++++
            Else
                ' The allowable branch marks that service stresses exist and reads them with the
                ' allowable reader.
                DS.MyWall(iW).ServiceStressesExistB = True
                ReadDetailedRATfile_WallAllStagesAllowable(tempFile, Jobname, DS.MyWall(iW).FIC, DS.MyWall(iW).FIS, DS.MyWall(iW).StressCheck, DS.MyWall(iW).VultL, DS.MyWall(iW).VultR, DS.ProjectInfo.UnitSystem, UseAstStgk, DS.MyWall(iW).StressCheckV, DS.MyWall(iW), DS.MyWall(iW).SlabIndex, UseMY)
                CC.ExamineWallShearSpacingMultipleSlabs(DS.MyWall(iW), DS.ProjectInfo, UseV_HighSeism)

                For stages = 0 To DS.Stages.GetUpperBound(0)
                    ' Inactive stages are skipped and keep whatever factor earlier loops left in
                    ' FSstage.
                    If DS.MyWall(iW).IsActive(stages) = True Then
                        FSstage(stages) = 1
                        ActText = ""
                        If DS.Stages(stages).UseWallFS = True Then FSstage(stages) = DS.Stages(stages).FS_STR_Wall
                        Return_TempUserCode(stages, DS, UserSoilCodeIndex1, UserCode1)
                        If UserCode1.S(0).UseWallFS = True Then FSstage(stages) = UserCode1.S(0).F_Wall

                        Try
                            ' Wall 1 takes its long-term flag from StagesR and every other wall
                            ' from Stages. Any exception from the crack check is ignored for that
                            ' stage.
                            CC.ExamineCrackWidthsWall(DS.MyWall(iW), stages, CC, ActText, DS.ProjectInfo, If(iW = 1, DS.StagesR(stages), DS.Stages(stages)).UseLongTermConditions, DS)
                        Catch ex As Exception
                        End Try
                        ' Only stages that produce crack text are recorded, each one preceded by a
                        ' stage header.
                        If ActText <> "" Then
                            ReqRatioDSC = ReqRatioDSC & "* Analysis for stage " & stages & vbCrLf
                            ReqRatioDSC = ReqRatioDSC & ActText & vbCrLf
                        End If
                    End If
                Next
                ' The .CRACK file is written only when some stage produced text.
                If ReqRatioDSC <> "" Then
                    Try
                        ' File number &HC0S is closed first in case it is still open, and the
                        ' error from closing a file that is not open is ignored.
                        FileClose(&HC0S)
                    Catch ex As Exception
                    End Try
                    Try
                        FileOpen(&HC0S, tempFile & Jobname & ".CRACK", OpenMode.Output)
                        WriteLine(&HC0S, ReqRatioDSC)
                    Catch ex As Exception
                    End Try
                    Try
                        FileClose(&HC0S)
                    Catch ex As Exception
                    End Try
                End If
                ' STRmax is cleared so the combined checks below set it from this run alone.
                DS.MyWall(iW).STRmax = 0
                Wall_CombinedSTRChecks(DS.MyWall(iW), FSstage, False, True)
            End If
            ' With deep shear codes, each stage copies column stages of P into MyV for items 0 to
            ' Nd and passes it to Update_WallCapacity_V along with that stage's factor.
            If CC.UseDeepShearCodes = True Then
                Dim Nel As Integer = DS.MyWall(iW).EL.GetUpperBound(0)
                ' MyV is sized by the upper bound of EL, while the loop below fills only up to Nd.
                Dim MyV(Nel) As Double
                Dim m As Integer
                For stages = 0 To DS.Stages.GetUpperBound(0)
                    For m = 0 To DS.MyWall(iW).Nd
                        MyV(m) = DS.MyWall(iW).P(m, stages)
                    Next
                    Update_WallCapacity_V(DS.MyWall(iW), MyV, stages, DS.ProjectInfo.UnitSystem, DS, iW, True, FSstage(stages), CC.Index)
                Next
            End If
        End Sub
    End Class
End Module
