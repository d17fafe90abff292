' Builds the text of an analysis input script for one wall with several reinforced sections,
' provides line-reading helpers for VB file numbers, and runs an interactive search for the
' lightest reinforcement of a slab or circular section. OptimizeSlab puts every candidate bar
' choice into a temporary one-wall DesignSection, one candidate per Diaphragm entry, and copies
' the same loads into each. It then calls file generation and Calculate_Menvelope and reads the
' StressCheckM and StressCheck ratios for every candidate and load case. The user picks from a
' sorted list, and the pick is copied back into MyS. If no candidate passes, the user may add bars
' and the search repeats.
Imports NORNETO.MODprojectInfo.GeneralInfo
Imports Microsoft.Office.Interop
Imports CBIOS.C4NET
Partial Module MOD_Caver

    Partial Public Class CaverConcrete

        ''' <summary>
        ''' Builds the script as one string in five parts: a files block, one section definition per
        ''' diaphragm, a block that computes each section, a structure block with elements per
        ''' stage, and a case and code block. Every block is closed by "fine". The .act, .ces and
        ''' .rat file names all derive from Jobname.
        ''' </summary>
        Public Function MultipleSections_SetOneWallCaverFile(ByRef DS As DesignSection, ByRef iW As Integer, ByRef tempFile As String, ByVal WallBasicDes As String, ByVal CC As ConcreteCode, ByVal Jobname As String) As String
            Dim S As String
            S = "*----------------------------------------------------------------" & vbCrLf
            S = S & "*** REINFORCED CONCRETE MEMBER ANALYSIS FOR WALL " & iW & " OF DESIGN SECTION " & DS.Name & vbCrLf
            S = S & "* select the ACTION file" & vbCrLf
            S = S & "files" & vbCrLf
            S = S & "* selezione della base dati nomefile.dtb" & vbCrLf
            S = S & "* call the .ACT file name" & vbCrLf
            S = S & "acti " & Jobname & ".act" & vbCrLf
            S = S & "* selection of extended print file" & vbCrLf
            S = S & "este " & Jobname & ".ces" & vbCrLf
            S = S & "* selection of RATIO file" & vbCrLf
            S = S & "ratio " & Jobname & ".rat" & vbCrLf
            S = S & "* end data set" & vbCrLf
            S = S & "fine" & vbCrLf
            S = S & "*----------------------------------------------------------------" & vbCrLf
            S = S & vbCrLf

            Dim ThisSectionS As String
            Dim ThisWallContainsRcShearReinf As Boolean
            Dim ThisWallShearReinfArea As Double
            Dim i As Integer
            Dim ThisSectionName As String
            Dim stage As Integer

            ' ND is the last diaphragm index, so sections run 0..ND and are named WallBasicDes-i.
            ' For example, base "W1" with three diaphragms gives W1-0, W1-1 and W1-2, and these
            ' names must match the ones used in the later blocks.
            Dim ND As Integer = DS.MyWall(iW).Diaphragm.GetUpperBound(0)
            S = S & "* Wall has multiple sections with different reinforcement" & vbCrLf
            ' ThisWallContainsRcShearReinf is reset only once, before the loop. WallHasAnyShearRC
            ' is sticky: once one section has shear area, every later section is generated with
            ' True, while earlier sections were generated with whatever held at their turn.
            ThisWallContainsRcShearReinf = False
            Dim WallHasAnyShearRC As Boolean = False
            For i = 0 To ND
                ' The area is reset before each call so no value carries over from the previous
                ' section.
                ThisWallShearReinfArea = 0.0
                WallUsesRConcrete(DS.MyWall(iW), ThisWallContainsRcShearReinf, ThisWallShearReinfArea, DS.ProjectInfo, i)
                If ThisWallShearReinfArea > 0.0 Then
                    WallHasAnyShearRC = True
                End If
                S = S & "* Generate wall section for concrete section " & i & vbCrLf
                ' Any wall type other than Diaphragm and PileCap always gets the shear flag. A
                ' zero shear area is raised to 0.000001 so that section generation always receives
                ' a nonzero area for these walls.
                If DS.MyWall(iW).WallType <> TypeOfWall.Diaphragm And DS.MyWall(iW).WallType <> TypeOfWall.PileCap Then
                    S = S & "* This is a pile wall, shear reinforcement must be specified in all cases" & vbCrLf
                    WallHasAnyShearRC = True
                    If ThisWallShearReinfArea = 0.0 Then
                        ThisWallShearReinfArea = 0.000001
                        S = S & "* Wall shear area is zero, however, program assumes minimal shear area: " & ThisWallShearReinfArea & " " & GeneralInfo.UnitA & "/" & GeneralInfo.UnitL & vbCrLf
                        S = S & "* to avoid calculation errors." & vbCrLf
                    End If
                End If
                ThisSectionName = WallBasicDes & "-" & i
                ' The section index i and the last index ND are passed along with the section's
                ' own slab and its E value, so the generator knows the section's position in the
                ' sequence.
                ThisSectionS = GenerateSectionFromSlabSI(ThisSectionName, DS.MyWall(iW).Diaphragm(i), ThisWallContainsRcShearReinf, DS.MyWall(iW).Esteel, DS.MyWall(iW).Diaphragm(i).E, DS.ProjectInfo, CC, WallHasAnyShearRC, ThisWallShearReinfArea, i, ND)
                S = S & ThisSectionS & vbCrLf & vbCrLf
            Next i

            ' Each section name is repeated here in the same 0..ND order as the definitions above.
            ' A section defined but not listed here would not be computed.
            S = S & "  " & CC.CaverDominiumDES & vbCrLf
            For i = 0 To ND
                S = S & "  nuovo" & vbCrLf ' new section name
                S = S & "  calcola " & WallBasicDes & "-" & i & " X" & vbCrLf 'section (using iter)= X = rettangolare = section X 
            Next
            S = S & "fine" & vbCrLf

            S = S & "* CHECKING open data set for checking operations" & vbCrLf
            S = S & "struttura" & vbCrLf
            S = S & vbCrLf
            ' Output is stage-major. For example, with 2 stages (second dimension of M) and 3
            ' sections, the blocks are stage 0 for sections 0, 1, 2, then stage 1 for sections 0,
            ' 1, 2.
            For stage = 0 To DS.MyWall(iW).M.GetUpperBound(1)
                For i = 0 To ND
                    ThisSectionName = WallBasicDes & "-" & i
                    ThisSectionS = IncludeWallElementsOneStage(DS.MyWall(iW), ThisSectionName, i, stage)
                    S = S & ThisSectionS & vbCrLf
                Next
            Next stage
            S = S & "fine" & vbCrLf
            ' A single load-case count is written, followed by the code block that GenerateCode
            ' builds from CC.
            S = S & "casi 1" & vbCrLf
            ThisSectionS = GenerateCode(CC)
            S = S & ThisSectionS & vbCrLf
            S = S & "fine" & vbCrLf

            MultipleSections_SetOneWallCaverFile = S
        End Function
        ''' <summary>
        ''' LineInput strips the line terminator, so vbCrLf is appended to give callers a full line.
        ''' The caller's counter n is reset to zero. LineInput throws EndOfStreamException at end of
        ''' file.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer)
            e = LineInput(nFILE) & vbCrLf
            n = 0
        End Sub
        ''' <summary>
        ''' First discards skipNlines lines; zero or a negative count skips none. Each discarded
        ''' read can hit end of file just like the final read.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer, ByRef skipNlines As Integer)
            Dim i As Integer
            For i = 0 To skipNlines - 1
                Dim a As String = LineInput(nFILE)
            Next
            e = LineInput(nFILE) & vbCrLf
            n = 0
        End Sub
        ''' <summary>
        ''' Returns True only when a candidate chosen by the user was copied into MyS, with MyResult
        ''' holding the old and new descriptions. In every other exit it returns False and leaves
        ''' MyS unchanged, apart from bar counts raised by accepted retries.
        ''' </summary>
        Public Function OptimizeSlab(ByRef MyS As Slab, ByRef IsCircularB As Boolean, ByRef MyC As ConcreteCode, ByRef CodeIndex As Integer, ByRef ExamineSeismicB As Boolean, ByRef MyI As ProjectInformation, ByRef L As Double, ByRef IncludeWeight As Boolean, ByRef MyFS() As Double, ByRef MyL() As BeamLoad, ByRef DS1 As DesignSection, ByRef MinReb As Double, ByRef MaxReb As Double, ByRef MREB() As StructuralMaterial, ByRef MCONC() As StructuralMaterial, ByVal tempFile1 As String, ByVal JobName1 As String, ByRef MyResult As String) As Boolean
            Dim NRtopOld As Integer
            Dim NTrials As Integer
            Dim NRows As Integer
            Dim i As Integer
            Dim MDL As Double
            Dim ND As Integer = MyL.GetUpperBound(0)
            Dim j1 As Integer
            Dim WarningExists As Boolean = False
            ' The local DS receives only the code settings from DS1. SizeStandard is then replaced
            ' by a value from the unit system: 2 when UnitSystem > 1, else 1. As a result, the
            ' SizeStandard = 0 branches below do not arise within this method.
            Dim DS As DesignSection
            '********************************************************************************

            DS.MySteelCode = DS1.MySteelCode
            DS.MySupportConcCodeALL = DS1.MySupportConcCodeALL
            DS.MySupportConcCodeULT = DS1.MySupportConcCodeULT
            DS.ConcCodeIndex = DS1.ConcCodeIndex
            DS.SizeStandard = DS1.SizeStandard
            If DS1.ProjectInfo.UnitSystem > 1 Then
                DS.SizeStandard = 2
            Else
                DS.SizeStandard = 1
            End If
            '********************************************************************************

            Dim nRebars As Integer = -1
            ' nRebars becomes the last candidate index. For rectangular sections, each in-range
            ' bar is paired with every in-range bar, so k matching bars give k*k candidates (3
            ' bars give nRebars = 8). Circular sections give k candidates. With no matching bar it
            ' stays -1 and the method exits with False.
            Dim NRtop As Integer = CInt(MyS.NRtop(0))
            Dim RebarDiameterMin As Double = MinReb
            Dim RebarDiameterMax As Double = MaxReb
            If IsCircularB = False Then
                'looks for zero tensile slab
                For j1 = 0 To Rebars.GetUpperBound(0)
                    If DS.SizeStandard = 0 Or Rebars(j1).Standard = DS.SizeStandard Then
                        If (Rebars(j1).D >= RebarDiameterMin And Rebars(j1).D <= RebarDiameterMax) Then
                            For i = 0 To Rebars.GetUpperBound(0)
                                If Rebars(i).Standard = DS.SizeStandard Or DS.SizeStandard = 0 Then
                                    If (Rebars(i).D >= MinReb And Rebars(i).D <= MaxReb) Then
                                        nRebars = nRebars + 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Else 'looks for only allowable number of rebars on top
                For i = 0 To Rebars.GetUpperBound(0)
                    If Rebars(i).Standard = DS.SizeStandard Or DS.SizeStandard = 0 Then
                        If (Rebars(i).D >= MinReb And Rebars(i).D <= MaxReb) Then
                            nRebars = nRebars + 1
                        End If
                    End If
                Next
            End If
            If nRebars < 0 Then
                Exit Function
            End If
            '********************************************************************************
            Dim iJOB As Integer
            '********************************************************************************

            Do
                ' Each pass rebuilds the whole design section from the current MyS. The loop ends
                ' when a choice is made, the user declines more bars, or the retry limit is
                ' exceeded.
                ND = MyL.GetUpperBound(0)
                With DS
                    ' ReDim without Preserve discards the previous pass's wall, leaving one
                    ' Diaphragm slot per candidate (nRebars + 1).
                    ReDim .MyWall(0)
                    ReDim .MyWall(0).Diaphragm(nRebars)
                    If IsCircularB = True Then
                        .MyWall(0).WallType = TypeOfWall.CircleSection
                        .MyWall(0).UseReinforcement = True
                    Else
                        .MyWall(0).WallType = TypeOfWall.Diaphragm
                    End If
                    .MyWall(0).Nd = nRebars
                    ResetProjectInfo(.ProjectInfo, GeneralInfo.UnitSystem)
                    .MyInfo = .ProjectInfo
                    ' This is called before EL, M, P, VI, VJ and SlabIndex are filled below, where
                    ' they are indexed by candidate and by load case 0..ND.
                    RedimensionWallParameters(.MyWall(0), ND, DS, False, 0, 0)
                    ReDim .MyWall(0).EL(nRebars)

                    ' NS and NT are the last bottom and top layer indexes. Only those layers get
                    ' the candidate bars; every other layer stays as CopySlab copied it from MyS.
                    Dim NS As Integer = MyS.RBot.GetUpperBound(0)
                    Dim NT As Integer = MyS.RTop.GetUpperBound(0)


                    ' MDL stays zero unless IncludeWeight is set. In that case it is the
                    ' simple-span self-weight moment W1*L^2/8; for example, W1 = 10 and L = 6 give
                    ' 45, which is added to every load case.
                    Dim W1 As Double
                    W1 = MyS.W
                    If IncludeWeight = True Then
                        W1 = W_Slab(MyS, MyI.UnitSystem, MyI, Concrete(MyS.ConcMatIndex).g)
                        MDL = W1 * L ^ 2 / 8.0#
                    End If

                    '********************************************************************************

                    .MyWall(0).UseMultipleSlabs = True ' this is very important !
                    '********************************************************************************

                    Dim iREBtop As Integer = -1
                    ' Candidates are ordered bottom-bar-major. With bars A, B, C, index 0 is
                    ' bottom A with top A, index 1 is bottom A with top B, and index 3 is bottom B
                    ' with top A. Every candidate gets the same loads: M = Mx + MxDL + MDL, P, and
                    ' Vx at both ends. EL holds the negated candidate index.
                    If IsCircularB = False Then
                        'looks for zero tensile slab
                        For j1 = 0 To Rebars.GetUpperBound(0)
                            If DS.SizeStandard = 0 Or Rebars(j1).Standard = DS.SizeStandard Then
                                If (Rebars(j1).D >= MinReb And Rebars(j1).D <= MaxReb) Then
                                    For i = 0 To Rebars.GetUpperBound(0)
                                        If Rebars(i).Standard = DS.SizeStandard Or DS.SizeStandard = 0 Then
                                            If (Rebars(i).D >= MinReb And Rebars(i).D <= MaxReb) Then
                                                iREBtop += 1
                                                CopySlab(MyS, .MyWall(0).Diaphragm(iREBtop))
                                                .MyWall(0).Diaphragm(iREBtop).RBot(NS).Name = Rebars(j1).Name
                                                .MyWall(0).Diaphragm(iREBtop).RBot(NS).D = Rebars(j1).D
                                                .MyWall(0).Diaphragm(iREBtop).RBot(NS).Ast = Rebars(j1).Ast
                                                .MyWall(0).Diaphragm(iREBtop).RTop(NT).Name = Rebars(i).Name
                                                .MyWall(0).Diaphragm(iREBtop).RTop(NT).D = Rebars(i).D
                                                .MyWall(0).Diaphragm(iREBtop).RTop(NT).Ast = Rebars(i).Ast
                                                .MyWall(0).EL(iREBtop) = -iREBtop
                                                If NT >= 1 Or NS >= 1 Then
                                                    .MyWall(0).Diaphragm(iREBtop).UseMultipleLayers = True
                                                Else
                                                    .MyWall(0).Diaphragm(iREBtop).UseMultipleLayers = False
                                                End If
                                                For iJOB = 0 To ND
                                                    .MyWall(0).M(iREBtop, iJOB) = MyL(iJOB).Mx + MyL(iJOB).MxDL + MDL
                                                    .MyWall(0).P(iREBtop, iJOB) = MyL(iJOB).P
                                                    .MyWall(0).VI(iREBtop, iJOB) = MyL(iJOB).Vx
                                                    .MyWall(0).VJ(iREBtop, iJOB) = MyL(iJOB).Vx
                                                    .MyWall(0).SlabIndex(iREBtop) = iREBtop
                                                Next iJOB
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Else
                        ' For circular sections the bottom bar is always Rebars(0), and only the
                        ' top bar varies. The top bar count is at least 4; for example, a count of
                        ' 3 becomes 4. It is read from layer 0 but written to layer NT. Loads here
                        ' are rounded to 3 decimals.
                        j1 = 0
                        NRtop = Math.Max(NRtop, 4)
                        For i = 0 To Rebars.GetUpperBound(0)
                            If Rebars(i).Standard = DS.SizeStandard Or DS.SizeStandard = 0 Then
                                If (Rebars(i).D >= MinReb And Rebars(i).D <= MaxReb) Then
                                    iREBtop += 1
                                    CopySlab(MyS, .MyWall(0).Diaphragm(iREBtop))
                                    .MyWall(0).Diaphragm(iREBtop).NRtop(NT) = NRtop
                                    .MyWall(0).Diaphragm(iREBtop).RBot(NS).Name = Rebars(j1).Name
                                    .MyWall(0).Diaphragm(iREBtop).RBot(NS).D = Rebars(j1).D
                                    .MyWall(0).Diaphragm(iREBtop).RBot(NS).Ast = Rebars(j1).Ast
                                    .MyWall(0).Diaphragm(iREBtop).RTop(NT).Name = Rebars(i).Name
                                    .MyWall(0).Diaphragm(iREBtop).RTop(NT).D = Rebars(i).D
                                    .MyWall(0).Diaphragm(iREBtop).RTop(NT).Ast = Rebars(i).Ast
                                    If NT >= 1 Then
                                        .MyWall(0).Diaphragm(iREBtop).UseMultipleLayers = True
                                    Else
                                        .MyWall(0).Diaphragm(iREBtop).UseMultipleLayers = False
                                    End If
                                    .MyWall(0).EL(iREBtop) = -iREBtop
                                    For iJOB = 0 To ND
                                        .MyWall(0).M(iREBtop, iJOB) = Math.Round(MyL(iJOB).Mx + MyL(iJOB).MxDL + MDL, 3)
                                        .MyWall(0).P(iREBtop, iJOB) = Math.Round(MyL(iJOB).P, 3)
                                        .MyWall(0).VI(iREBtop, iJOB) = Math.Round(MyL(iJOB).Vx, 3)
                                        .MyWall(0).VJ(iREBtop, iJOB) = Math.Round(MyL(iJOB).Vx, 3)
                                        .MyWall(0).SlabIndex(iREBtop) = iREBtop
                                    Next iJOB
                                End If
                            End If
                        Next
                    End If


                    ' Stages and IsActive are sized to the load cases, and every case is marked
                    ' active so none is skipped in the checks.
                    ReDim .Stages(ND)
                    ReDim .MyWall(0).IsActive(ND)
                    For iJOB = 0 To ND
                        .MyWall(0).IsActive(iJOB) = True
                    Next iJOB

                    ' After file generation and Calculate_Menvelope, the StressCheckM and
                    ' StressCheck ratios, indexed by candidate and load case, are read below.
                    ' minArea starts far above any real area so the first passing candidate sets
                    ' it.
                    MultipleSections_GenerateFiles_DesignSectionOneWallwithFS(DS, 0, MCONC, MREB, MyC, tempFile1, JobName1, MyFS)
                    Dim minArea As Double = 10000000000.0
                    Dim mj As Integer = -1
                    Dim IsOK As Boolean = False
                    Dim A As Double
                    Calculate_Menvelope(.MyWall(0), DS)
                    ' A candidate passes only when both ratios are at most 1.0 in every load case.
                    ' The first failure jumps past the area test. Among passing candidates the
                    ' smallest Slab_LongArea wins, and a tie keeps the lower index because the
                    ' test is strict.
                    For iREBtop = 0 To nRebars
                        IsOK = True
                        For iJOB = 0 To ND
                            If .MyWall(0).StressCheckM(iREBtop, iJOB) > 1.0# Then
                                IsOK = False
                                GoTo NextStage
                            End If
                            If .MyWall(0).StressCheck(iREBtop, iJOB) > 1.0# Then
                                IsOK = False
                                GoTo NextStage
                            End If
                        Next iJOB
                        If IsOK = True Then
                            A = Slab_LongArea(.MyWall(0).Diaphragm(iREBtop), IsCircularB)
                            If A < minArea Then
                                mj = iREBtop
                                minArea = A
                            End If
                        End If
NextStage:
                    Next iREBtop
                    ' mj only signals that some candidate passed; it is then replaced by the
                    ' user's pick. The pick comes from a sorted list of up to NELEM entries, and
                    ' cR.MyVAL indexes into WSlabListI. If the picked index is negative, nothing
                    ' is copied and the method still leaves the loop, returning False.
                    If mj >= 0 Then
                        Dim cR As FRM_OptimizeSlabsSelect

                        Dim NELEM As Integer = 10
                        Dim WSlabListI() As Integer
                        Dim WSlabListV() As Double
                        Dim WSlabListS() As String
                        SortWallSlabRedesignList(.MyWall(0), WSlabListI, WSlabListV, NELEM, IsCircularB, WSlabListS, MyI)
                        cR = New FRM_OptimizeSlabsSelect(WSlabListI, WSlabListV, WSlabListS)
                        mj = WSlabListI(cR.MyVAL)
                        If mj >= 0 Then
                            WarningExists = True
                            If IsCircularB = False Then
                                ' MyResult is built around the copy: first the old dimensions and
                                ' reinforcement, then the chosen candidate's.
                                MyResult = "Old slab was: " & "D= " & Math.Round(MyS.D, 3) & " " & MyI.UnitD & ", B= " & Math.Round(MyS.Bf, 3) & " " & MyI.UnitD & vbCrLf
                                MyResult = MyResult & Slab_ReturnReinforcementString(MyS, "             ", IsCircularB)
                                CopySlab(.MyWall(0).Diaphragm(mj), MyS)
                                ' The steel areas of the last layers are recomputed as bar count
                                ' times bar area, rounded to MyI.RoundA digits. For example, 5
                                ' bars of 2.01 give 10.05. Circular sections only update the top
                                ' area.
                                MyS.AsBot(NS) = Math.Round(MyS.NRbot(NS) * MyS.RBot(NS).Ast, MyI.RoundA)
                                MyS.AsTop(NT) = Math.Round(MyS.NRtop(NT) * MyS.RTop(NT).Ast, MyI.RoundA)
                                MyResult = MyResult & "New slab is (" & mj & "): " & "D= " & Math.Round(MyS.D, 3) & " " & MyI.UnitD & ", B= " & Math.Round(MyS.Bf, 3) & " " & MyI.UnitD & vbCrLf
                                MyResult = MyResult & Slab_ReturnReinforcementString(MyS, "             ", IsCircularB)
                            Else
                                MyResult = "Old concrete column was: " & "D= " & Math.Round(MyS.D, 3) & " " & MyI.UnitD & vbCrLf
                                MyResult = MyResult & Slab_ReturnReinforcementString(MyS, "             ", IsCircularB)
                                CopySlab(.MyWall(0).Diaphragm(mj), MyS)
                                MyS.AsTop(NT) = Math.Round(MyS.NRtop(NT) * MyS.RTop(NT).Ast, MyI.RoundA)
                                MyResult = MyResult & "New concrete column (" & mj & "): " & "D= " & Math.Round(MyS.D, 3) & " " & MyI.UnitD & vbCrLf
                                MyResult = MyResult & Slab_ReturnReinforcementString(MyS, "             ", IsCircularB)
                            End If
                        End If
                        Exit Do
                    Else
                        ' NTrials starts at zero, so the user is asked up to six times, while
                        ' NTrials <= 5. After that, only the failure text is shown and the loop
                        ' ends.
                        Dim STR As String


                        STR = "Optimization failed to find a proper section."
                        If NTrials <= 5 Then
                            If IsCircularB = False Then
                                NRows = CInt(MyS.NRbot(0))
                                NRtopOld = CInt(MyS.NRtop(0))
                                STR = STR & "Would you like to increase the number of bars from: " & vbCrLf
                                STR = STR & NRtopOld & " on top, " & NRows & " on bottom to" & vbCrLf
                                STR = STR & NRtopOld + 1 & " on top, and " & NRows + 1 & " on bottom?" & vbCrLf
                            Else
                                NRtopOld = NRtop
                                STR = STR & "Would you like to increase the number of bars from: " & NRtopOld & vbCrLf
                                STR = STR & "to : " & NRtopOld + 1 & "?" & vbCrLf
                            End If
                        End If
                        If NTrials <= 5 Then
                            Dim answer As MsgBoxResult = MsgBox(STR, MsgBoxStyle.YesNo, "Optimization: Routine failed to find proper reinforcement")
                            If answer = MsgBoxResult.Yes Then
                                ' Counts are raised on layer 0 from the values read above, and the
                                ' next pass rebuilds all candidates with them. The circular branch
                                ' also raises the local NRtop, which is floored at 4 again on the
                                ' next pass.
                                If IsCircularB = False Then
                                    MyS.NRbot(0) = NRows + 1
                                    MyS.NRtop(0) = NRtopOld + 1
                                Else
                                    NRtop += 1
                                    MyS.NRtop(0) = NRtopOld + 1
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            MsgBox(STR, MsgBoxStyle.OkOnly, "Optimization: Routine failed to find proper reinforcement")
                            Exit Do
                        End If
                        NTrials += 1
                    End If
                End With
            Loop
            ' WarningExists is set only in the branch that copies a chosen candidate into MyS.
            OptimizeSlab = WarningExists
        End Function
    End Class
End Module
