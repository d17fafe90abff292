Partial Module MOD_SteelWorld
    Partial Public Class SteelWorld

        ''' <summary>
        ''' Material block of the steel checker input. MatS(i) receives the name of MSTL(i), the
        ''' name the ELEMEN records give as MATERIAL='...' (the grades are those of the checker's
        ''' material library stlw\materlib.CSV, chosen on the steel page of the materials form).
        ''' With WriteListB the materials are listed as comment lines; the checker reads no other
        ''' material record from this file.
        ''' </summary>
        Public Function SetSteelMaterials(ByRef MSTL() As StructuralMaterial, ByRef MatS() As String, ByRef MyI As ProjectInformation, ByVal WriteListB As Boolean) As String
            Dim i As Integer
            Dim s As String = ""
            If MSTL Is Nothing Then
                MatS = New String() {}
                Return s
            End If
            ReDim MatS(MSTL.GetUpperBound(0))
            For i = 0 To MSTL.GetUpperBound(0)
                MatS(i) = ""
                If MSTL(i).Name IsNot Nothing Then MatS(i) = MSTL(i).Name.Trim.Replace("'", "")
                If WriteListB Then
                    s = s & "* STEEL MATERIAL " & i & ": " & MatS(i) & vbCrLf
                End If
            Next i
            Return s
        End Function

        ''' <summary>
        ''' True when the wall section is checked as a steel member: a sheet pile (WallType 1), or a
        ''' soldier, secant or tangent pile (WallType 0, 2, 3) whose member is a steel beam rather
        ''' than reinforced concrete. D returns the basic unbraced length of the member (Wall.Lb),
        ''' S the shape type of its section record ("Z"/"U" sheet, "TUBO" pipe, "C" channel, "H").
        ''' </summary>
        Public Function WallUsesSteel(ByRef MyW As Wall, ByRef D As Double, ByRef S As String) As Boolean
            Dim UsesS As Boolean = False
            Select Case MyW.WallType
                Case 1
                    UsesS = True
                    S = "Z"
                    If MyW.Sheet.Shape = "U" Then S = "U"
                Case 0, 2, 3
                    If MyW.UseReinforcement = False Then
                        UsesS = True
                        If MyW.Beam.IsPipe Then
                            S = "TUBO"
                        ElseIf MyW.Beam.IsChannel Then
                            S = "C"
                        Else
                            S = "H"
                        End If
                    End If
            End Select
            If UsesS Then D = MyW.Lb
            Return UsesS
        End Function

        ''' <summary>True when the section of the wall element is a steel member in any active stage.</summary>
        Public Function WallElementUsesSteel(ByVal WEL As WallElement, ByRef WallSections() As Wall) As Boolean
            Dim iST As Integer
            Dim D As Double
            Dim S As String = ""
            If WEL Is Nothing OrElse WEL.IsActive Is Nothing OrElse WallSections Is Nothing Then Return False
            For iST = 0 To WEL.IsActive.GetUpperBound(0)
                If WEL.IsActive(iST) Then
                    If WallUsesSteel(WallSections(WEL.WallProperty(iST)), D, S) Then Return True
                End If
            Next iST
            Return False
        End Function

        ''' <summary>Section (shape) record of a wall: sheet pile section or steel beam section.</summary>
        Public Function SetWallSection(ByRef SecName As String, ByRef W As Wall, ByRef MyI As ProjectInformation) As String
            If W.WallType = 1 Then
                Return Set_SheetSection(SecName, W.Sheet, MyI)
            Else
                Return Set_BeamSection(SecName, W.Beam, MyI, W.UseDoubleChannel)
            End If
        End Function

        ''' <summary>
        ''' Element and supports of wall iW at stage MyN, named DES &amp; iW &amp; "_" &amp; MyN (the
        ''' names PassWallResultsToActFile writes the loads to), checked with the section's steel
        ''' code.
        ''' </summary>
        Public Function PassWallToSteelWorld(ByRef DS As DesignSection, ByRef iW As Integer, ByRef MyN As Integer, ByRef DES As String, ByRef SHAPENAME As String, ByRef MAT As String) As String
            Return PassWallToSteelWorldOneElementOneStage(DS, iW, MyN, DES, SHAPENAME, MAT, SteelCodes(DS.MySteelCode))
        End Function

        ''' <summary>
        ''' Action blocks of a wall for every stage (stage count from the second dimension of W.M),
        ''' element names Wdesignation &amp; "_" &amp; stage. Sheet pile loads per unit length are
        ''' scaled by 1 / S when the spacing differs from 1, as in
        ''' PassWallActionToOneElementAllStages.
        ''' </summary>
        Public Function PassWallResultsToActFile(ByRef W As Wall, ByVal Wdesignation As String) As String
            Dim i As Integer
            Dim BIG_S As String = ""
            Dim S_Multiply As Double
            Dim EN As Boolean
            Try
                For i = 0 To W.M.GetUpperBound(1)
                    S_Multiply = 1
                    EN = False
                    If W.WallType = 1 And W.S <> 1.0 Then
                        BIG_S = BIG_S & "* Multiplier adjusted for sheet pile wall spacing different than 1" & vbCrLf
                        EN = True
                        S_Multiply = 1 / W.S
                        BIG_S = BIG_S & "*Stage: " & i & " Results multiplied for sheet pile wall spacing different than 1, by M= " & Math.Round(S_Multiply, 5) & vbCrLf
                    End If
                    BIG_S = BIG_S & PassWallActionStageToOneElement(Wdesignation, i, W, EN, S_Multiply)
                Next i
            Catch ex As Exception
                BIG_S = "*ERROR GENERATING ACTIONS ELEMENTS FOR " & Wdesignation & ", Stage No. " & i & vbCrLf
            End Try
            Return BIG_S
        End Function

        ''' <summary>
        ''' Reads the summary lines (.SIN) of the elements DES_stage: the larger of the two ratios
        ''' of each line becomes the stress check of every node of the wall in that stage. Lines
        ''' of other elements, and lines that do not parse, are skipped.
        ''' </summary>
        Public Sub ReadResult_OneWall(ByVal DES As String, ByRef W As Wall, ByRef TS() As String)
            Dim IE(0) As Integer
            Dim i, j, iST As Integer
            Dim RB, RR As Double
            If TS Is Nothing Then Exit Sub
            Try
                For i = 0 To TS.GetUpperBound(0)
                    If TS(i) Is Nothing Then Continue For
                    If Not TS(i).TrimStart().StartsWith(DES & "_", StringComparison.OrdinalIgnoreCase) Then Continue For
                    If AnalyzeSteelWorldResultString(DES, TS(i), 0, IE, RB, RR, "_") Then
                        iST = IE(0)
                        If iST < 0 OrElse iST > W.StressCheck.GetUpperBound(1) Then Continue For
                        For j = 0 To W.StressCheck.GetUpperBound(0)
                            W.StressCheck(j, iST) = Math.Round(Math.Max(RB, RR), 3)
                        Next j
                    End If
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Checker input for one support in one stage: header, units, materials, the strut
        ''' section, the strut element (named StrutDes), the ALL_STAGES category, optional partial
        ''' factors and the CHECK command (same layout as Optimize_SetBeamRange).
        ''' </summary>
        Public Function SetOneSupportOneStageSteelWorldFile(ByRef SP As Support, ByRef iSP As Integer, ByVal iST As Integer, ByRef STR As Strut, ByRef MyI As ProjectInformation, ByRef tempFile As String, ByVal StrutDes As String, ByVal MatS() As String, ByRef MSTL() As StructuralMaterial, ByVal SteelCodeIndex As Integer, ByVal JobName As String) As String
            Dim Str3 As String
            Dim LastBracket As Boolean = False
            Dim Str1 As String = "* STEEL MEMBER ANALYSIS FOR SUPPORT " & iSP & ": at Elevation=" & Math.Round(SP.Z, 3) & ", STAGE: " & iST & vbNewLine
            Str1 &= "DEFAULT TRACTION=1" & vbNewLine
            Str1 &= "FILE ACTIONS=" & JobName & ".ACT" & vbNewLine
            If MyI.UnitSystem = 1 Then
                Str1 &= "UNITS l=" & MyI.UnitL & " F= kip" & vbNewLine
            Else
                Str1 &= "UNITS l=" & MyI.UnitL & " F=" & MyI.UnitF & vbNewLine
            End If

            Str3 = SetSteelMaterials(MSTL, MatS, MyI, True)
            Str1 &= Str3

            Str1 &= "* SUPPORT & " & iSP & ", DESIGNATION: " & STR.Name & vbNewLine
            Dim UserSectionN As String = iSP & STR.Name
            Str3 = Set_BeamSection(UserSectionN, STR, MyI)
            Str1 &= Str3

            Str3 = PassStrutToSteelWorld(SP, iSP, STR, iST, StrutDes, UserSectionN, MatS(STR.SteelMatIndex))
            Str1 &= Str3

            Str3 = SetINCLUDE("ALL_STAGES", 1, 1, 1.0, 0, 0, 0)
            Str1 &= Str3

            If SteelCodes(SteelCodeIndex).UseCustomGammaForSTLW Then
                Str1 &= vbNewLine
                Str1 &= "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " & SteelCodes(SteelCodeIndex).Name & vbNewLine
                Str1 &= "  EC3 gammaM0=" & SteelCodes(SteelCodeIndex).GammaM0 & " gammaM1=" & SteelCodes(SteelCodeIndex).GammaM1 & " gammaM2=" & SteelCodes(SteelCodeIndex).GammaM2 & vbNewLine
                Str1 &= vbNewLine
            End If

            Dim Condition As String = SetSteelCodeString(SteelCodeIndex, LastBracket, False)
            Str3 = SetCHECK(JobName, Condition, "ALL_STAGES")
            Str1 &= Str3
            Return Str1
        End Function

        ''' <summary>
        ''' Load block of one support in stage iST for the element SupDesignation (the strut
        ''' element written by PassStrutToSteelWorld), loads as in
        ''' PassSupportResultsToActFileAllStages.
        ''' </summary>
        Public Function PassSupportResultsToActFileOneStage(ByRef SP As Support, ByRef SPindex As Integer, ByRef THETA As Double, ByRef SupDesignation As String, ByRef iST As Integer) As String
            Dim AxialLoad(1) As Double
            Dim BeamLoad(1) As Double
            Dim AxialDisp(1) As Double
            Dim Moment(1) As Double
            Dim Bending(1) As Double
            Dim shear(1) As Double
            Dim LO(1) As Double
            Dim BIG_STR As String

            BIG_STR = "* STAGE " & iST & " SUPPORT " & SPindex & " LOADS" & vbCrLf
            If SP.IsActive(iST) = True Then
                AxialLoad(0) = SP.FX(iST)
                Moment(0) = Math.Abs(SP.M(iST))
                shear(0) = 0
                If THETA = 90 Then
                    SwapValues(Moment(0), shear(0))
                End If
            End If
            BeamLoad(0) = 0
            LO(0) = 0
            AxialLoad(1) = AxialLoad(0)
            Moment(1) = Moment(0)
            shear(1) = shear(0)
            BeamLoad(1) = 0
            LO(1) = Math.Round(SP.Lfree, 3)
            BIG_STR = BIG_STR & SetElementAction(SupDesignation, 1, 1, AxialLoad, BeamLoad, AxialDisp, Bending, Moment, shear, LO)
            Return BIG_STR
        End Function

        ''' <summary>
        ''' Load blocks of several beam checks: check i loads MyL(i) on element DES(i) over
        ''' MyBM(i).Ltotal (the elements written by SetMultipleBeamsSteelWorldFile /
        ''' SetMultipleSheetPileSteelWorldFile in the same order).
        ''' </summary>
        Public Function PassMultipleBeamResultsToActFile(ByRef MyL() As BeamLoad, ByRef MyBM() As Beam_Check, ByRef DES() As String, ByRef MyDescribe As String, ByRef SteelBeamIndex() As Integer) As String
            Dim i As Integer
            Dim s As String = ""
            Dim THETA As Double = 0.0
            Dim Ltotal As Double
            Dim noBeam As SteelBeam
            For i = 0 To MyBM.GetUpperBound(0)
                Ltotal = MyBM(i).Ltotal
                s = s & PassBeamResultsToActFile(noBeam, MyL(i), THETA, Ltotal, DES(i), MyDescribe)
            Next i
            Return s
        End Function

        ''' <summary>
        ''' Reads the extra ratio file (.ERT, open as nFile) of several beams: the k-th HEAD
        ''' block is read into MyBM(k) by ReadExtraRatioResults_OneBeam. Checks without a block
        ''' keep their values.
        ''' </summary>
        Public Sub ReadExtraRatioResults_MultipleBeams(ByVal nFile As Integer, ByRef MyU As Integer, ByRef MyBM() As Beam_Check)
            Dim lines As New List(Of String)
            Dim heads As New List(Of Integer)
            Dim i, k, last As Integer
            Do Until EOF(nFile)
                Dim l As String = LineInput(nFile)
                If l = "HEAD" Then heads.Add(lines.Count)
                lines.Add(l)
            Loop
            Dim noBeam As SteelBeam
            For k = 0 To Math.Min(heads.Count, MyBM.Length) - 1
                If k < heads.Count - 1 Then
                    last = heads(k + 1) - 1
                Else
                    last = lines.Count - 1
                End If
                Dim block(last - heads(k)) As String
                For i = heads(k) To last
                    block(i - heads(k)) = lines(i)
                Next i
                Try
                    ReadExtraRatioResults_OneBeam(block, MyU, MyBM(k), noBeam)
                Catch ex As Exception
                End Try
            Next k
        End Sub

        ''' <summary>
        ''' Steel check of one wall element, one checker run per active stage whose section is a
        ''' steel member: the stage's section (WallSections(WEL.WallProperty(stage))) with the
        ''' element's geometry and results is written as wall Windex of the design section
        ''' (element WL&lt;Windex&gt;_&lt;stage&gt;), the .ERT is read back and the capacities and
        ''' stress checks are stored in the element for that stage.
        ''' </summary>
        Public Sub GenerateFiles_WallElementOneElementPerStage(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef MSTL() As StructuralMaterial, ByVal tempDIR As String, ByVal JobName As String, ByVal Windex As Integer, ByVal UseStageMultipliersB As Boolean, ByRef UserSoilCodeIndex1 As Integer, ByVal WEL As WallElement, ByRef iWEL As Integer, ByRef WallSections() As Wall)
            Dim iST, i As Integer
            Dim MatList() As String
            Dim tempD As Double
            Dim tempS As String = ""
            Dim BIG_STR As String
            Dim ExePath As String = ParentDirectory & "stlw\steelw.exe"
            Dim UseMultipliers As Boolean = False
            If UseStageMultipliersB Then
                If SteelCodes(DS.MySteelCode).IsLRFD Then UseMultipliers = True
            End If
            Dim IUBE As Integer = WEL.EL.GetUpperBound(0)

            For iST = 0 To WEL.IsActive.GetUpperBound(0)
                If Not WEL.IsActive(iST) Then Continue For
                Dim Wsec As Wall = WallSections(WEL.WallProperty(iST))
                If Not WallUsesSteel(Wsec, tempD, tempS) Then Continue For

                ' Wall of this stage: section properties, element geometry and results
                Dim Wst As Wall
                CopyWall(Wsec, Wst, 0, False, False, False, False, False, DS, False, 0, False, False, False, 1, False)
                WEL.CopyToWall(Wst)
                Wst.Nd = IUBE
                WEL.CopyToWallResults(Wst, iST)
                Dim StageW As Stage
                If Windex = 1 Then StageW = DS.StagesR(iST) Else StageW = DS.Stages(iST)
                Try
                    Wst.iExc(iST) = ModMain.Find_iExc(Wst, StageW)
                Catch ex As Exception
                End Try

                Dim DSW As DesignSection = DS
                DSW.MyWall = CType(DS.MyWall.Clone(), Wall())
                DSW.MyWall(Windex) = Wst

                Dim StageJob As String = JobName & "_" & iST
                Dim FileBase As String = tempDIR & StageJob
                Try
                    FileClose(17)
                Catch ex As Exception
                End Try
                DeleteJobnameFiles(tempDIR, StageJob)

                ' input file
                Dim SecName As String = "WLSEC" & Windex
                BIG_STR = "*** STEEL MEMBER ANALYSIS FOR WALL ELEMENT " & iWEL & " (" & WEL.Name & "), WALL " & Windex _
                          & " OF DESIGN SECTION No:" & DS_Index & ", Name:" & DS.Name & ", STAGE: " & iST & vbCrLf
                BIG_STR &= "DEFAULT TRACTION=1" & vbCrLf
                BIG_STR &= "FILE ACTIONS=" & StageJob & ".ACT" & vbCrLf
                If DS.ProjectInfo.UnitSystem = 1 Then
                    BIG_STR &= "UNITS l=" & DS.ProjectInfo.UnitL & " F= kip" & vbCrLf
                Else
                    BIG_STR &= "UNITS l=" & DS.ProjectInfo.UnitL & " F=" & DS.ProjectInfo.UnitF & vbCrLf
                End If
                BIG_STR &= SetSteelMaterials(MSTL, MatList, DS.ProjectInfo, True) & vbCrLf
                If Wst.WallType <> 1 Then
                    BIG_STR &= "* WALL ELEMENT " & iWEL & ", DESIGNATION, STEEL BEAM " & Wst.Beam.DES & vbCrLf
                Else
                    BIG_STR &= "* WALL ELEMENT " & iWEL & ", DESIGNATION, SHEET PILE " & Wst.Sheet.Designation & vbCrLf
                End If
                BIG_STR &= SetWallSection(SecName, Wst, DS.ProjectInfo)
                BIG_STR &= PassWallToSteelWorldOneElementOneStage(DSW, Windex, iST, "WL", SecName, MatList(Wst.SteelMatIndex), SteelCodes(DS.MySteelCode))
                BIG_STR &= SetINCLUDE("ALL_STAGES", 1, 1, 1, 0, 0, 0)
                If SteelCodes(DS.MySteelCode).UseCustomGammaForSTLW = True Then
                    BIG_STR &= vbCrLf
                    BIG_STR &= "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " & SteelCodes(DS.MySteelCode).Name & vbCrLf
                    BIG_STR &= "  EC3 gammaM0=" & SteelCodes(DS.MySteelCode).GammaM0 & " gammaM1=" & SteelCodes(DS.MySteelCode).GammaM1 _
                               & " gammaM2=" & SteelCodes(DS.MySteelCode).GammaM2 & vbCrLf
                    BIG_STR &= vbCrLf
                End If
                Dim bCheckService As Boolean
                Dim bSheetPile As Boolean = (Wst.WallType = 1)
                BIG_STR &= SetCHECK(StageJob, SetSteelCodeString(DS.MySteelCode, bCheckService, bSheetPile), "ALL_STAGES")
                FileOpen(17, FileBase & ".STW", OpenMode.Output)
                PrintLine(17, BIG_STR)
                FileClose(17)

                ' action file (loads multiplied by the stage wall factor when asked for, and
                ' scaled by 1 / S for sheet piles not at unit spacing)
                Dim S_Multiply As Double = 1
                Dim EN As Boolean = False
                Dim F_Stage As Double = 1
                If UseMultipliers And DS.Stages(iST).UseWallFS Then
                    F_Stage = DS.Stages(iST).FS_STR_Wall
                    S_Multiply = F_Stage
                    EN = True
                End If
                BIG_STR = "* LOAD ACTION FILE FOR WALL ELEMENT " & iWEL & " OF DESIGN SECTION No:" & DS_Index & ", Name:" & DS.Name & vbCrLf
                If Wst.WallType = 1 And Wst.S <> 1.0 Then
                    BIG_STR &= "* Multiplier adjusted for sheet pile wall spacing different than 1" & vbCrLf
                    EN = True
                    S_Multiply = S_Multiply * (1 / Wst.S)
                End If
                BIG_STR &= PassWallActionStageToOneElement("WL" & Windex, iST, Wst, EN, S_Multiply)
                FileOpen(17, FileBase & ".ACT", OpenMode.Output)
                PrintLine(17, BIG_STR)
                FileClose(17)

                ' run the checker
                My.Computer.FileSystem.CurrentDirectory = tempDIR
                If UseCaverEXE Then
                    Dim KeyCode As String = "1234567890123456"
                    Shell("""" & ExePath & """ """ & FileBase & """ """ & KeyCode & """", AppWinStyle.Hide, True)
                Else
                    If ShowDebugMsg Then
                        MsgBox("SteelWorld file for GenerateFiles_WallElementOneElementPerStage, dll: " & vbCrLf & FileBase, MsgBoxStyle.OkOnly, "Note: Debug Message")
                    End If
                End If

                ' read back into a one-stage wall and store in the element's stage iST
                Dim ResultLines() As String
                If Not ReadFileToStringArray(FileBase & ".ERT", ResultLines, 218) Then Continue For
                Dim Wres As Wall
                CopyWall(Wsec, Wres, 0, False, False, False, False, False, DS, False, 0, False, False, False, 1, False)
                ReDim Wres.IsActive(0)
                Wres.IsActive(0) = True
                ReDim Wres.EL(IUBE)
                ReDim Wres.M(IUBE, 0)
                ReDim Wres.P(IUBE, 0)
                ReDim Wres.VI(IUBE, 0)
                ReDim Wres.VJ(IUBE, 0)
                ReDim Wres.MultL(IUBE, 0)
                ReDim Wres.MultR(IUBE, 0)
                ReDim Wres.VultL(IUBE, 0)
                ReDim Wres.VultR(IUBE, 0)
                ReDim Wres.StressCheck(IUBE, 0)
                ReDim Wres.StressCheckM(IUBE, 0)
                ReDim Wres.StressCheckV(IUBE, 0)
                For i = 0 To IUBE
                    Wres.EL(i) = WEL.EL(i)
                    Wres.M(i, 0) = WEL.MI(i, iST)
                    Wres.P(i, 0) = WEL.P(i, iST)
                    Wres.VI(i, 0) = WEL.VI(i, iST)
                    Wres.VJ(i, 0) = WEL.VJ(i, iST)
                Next i
                Wres.Nd = IUBE
                Wres.Top = WEL.Top
                Wres.L = WEL.Top - WEL.Bottom
                Dim OneStage() As Stage = {StageW}
                Try
                    ReadRatioResults_WallOneElementAllStages(Wres, ResultLines, DS.ProjectInfo.UnitSystem, OneStage, True)
                    ' capacities back to unfactored loads
                    If F_Stage <> 1.0 Then
                        Mcap_DIVIDE(0, Wres, F_Stage)
                        Vcap_DIVIDE(0, Wres, F_Stage)
                    End If
                    DividePipeWallShearCapIfRequired(Wres)
                    For i = 0 To IUBE
                        WEL.MultL(i, iST) = Wres.MultL(i, 0)
                        WEL.MultR(i, iST) = Wres.MultR(i, 0)
                        WEL.VultL(i, iST) = Wres.VultL(i, 0)
                        WEL.VultR(i, iST) = Wres.VultR(i, 0)
                        WEL.StressCheck(i, iST) = Wres.StressCheck(i, 0)
                        WEL.StressCheckM(i, iST) = Wres.StressCheckM(i, 0)
                        WEL.StressCheckV(i, iST) = Wres.StressCheckV(i, 0)
                    Next i
                Catch ex As Exception
                End Try
            Next iST
        End Sub

    End Class
End Module
