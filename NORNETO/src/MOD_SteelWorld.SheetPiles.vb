' Searches a sheet-pile catalogue for sections that suit a given load and beam-check setup, has
' each candidate checked, and lets the user pick among the lightest passing ones.
' Optimize_Steel_SheetPile filters the catalogue by section modulus and copies the load and check
' settings into parallel per-candidate arrays. It then either writes and runs a SteelWorld job or
' converts the candidates to steel beams for the internal analyzer. The SteelWorld job is run by
' GenerateFiles_MultipleSheetPiles, which builds its input through
' SetMultipleSheetPileSteelWorldFile, Set_SheetSection and PassSheetPileToSteelWorld and reads the
' .ERT output back through ReadExtraRatioResults_MultipleSheetPiles. Results land in the
' Beam_Check array, whose StressCheck drives both the pass test and SortSteelBeamRedesignList, and
' every stage addresses a candidate by the same array position.
Option Strict Off
Option Explicit On

Partial Module MOD_SteelWorld
    Partial Public Class SteelWorld
        ''' <summary>
        ''' Returns True only after a passing section has been chosen; every GoTo L0 exit leaves the
        ''' default False and leaves MyS and MyB untouched. On success MyB receives the check
        ''' results of the chosen candidate and MyS the chosen pile carrying its catalogue
        ''' designation.
        ''' </summary>
        Function Optimize_Steel_SheetPile(ByRef MyS As SheetPile, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, ByRef MyC As Steel_Code, _
           ByVal KeepSameManufacturer As Boolean, ByVal ManufacturerName1 As String, _
            ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef SteelMatIndex As Integer, ByRef FS_DL As Double, _
            ByVal tempDir As String, ByVal JobName As String) _
            As Boolean
            Dim a As Integer
            Dim Z2 As Integer

            Dim mcp As Double
            Dim imax As Integer

            Dim j, k As Integer
            Dim DL1, DL2 As Double
            Dim Desire() As String

            Dim Depth(), Area() As Double
            Dim MyDes(), IDes(), IFDes() As String

            Dim UseMetric As Integer = 1
            Dim ConvMetric As Double = 1
            Dim ConvImperial As Double = 12
            Dim ConvF As Double = 1
            Dim UnitConv As UnitConversion

            Dim MyStr() As SheetPile
            Dim MyStr1 As SheetPile
            Dim MyBM() As Beam_Check
            Dim MyDes1 As String

            Dim MyWT() As Double
            Dim Mydim() As Double
            Dim MyCode() As Boolean
            Dim MyL1() As BeamLoad
            Dim MyPR() As Integer
            Dim MyPR1() As Integer
            Dim Mymat() As Integer

            ' A converter is built only for non-default unit systems; with MyU = 1 UnitConv stays
            ' unset and is not used, because the per-pile conversion below runs only for MyU >= 2.
            If MyU <> 1 Then UnitConv = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))

            ' Either condition loads the whole catalogue; otherwise only sections of
            ' ManufacturerName1 are loaded into the parallel Desire, IFDes, Depth, Area and MyWT
            ' arrays.
            If KeepSameManufacturer = False Or ManufacturerName1 = "N/A" Then
                Call UpdateSheetPileListFromDatabase_ARRAY(Desire, IFDes, Depth, Area, MyWT)
            Else
                Call UpdateSheetPileListFromDatabase_ARRAY(Desire, IFDes, Depth, Area, MyWT, ManufacturerName1)
            End If

            ' Candidate window on section modulus: a pile must have Sxx between half and three
            ' times the moment divided by the yield strength of the selected steel, after the
            ' project conversion factors. For example Mx = 100 with all factors 1 and Ft(0) = 50
            ' gives limits 1 and 6.
            Dim sxl1 As Double = 0.5 * MyL.Mx * MyI.ConvLD / (Steel(MyB.SteelIndex).Ft(0) * MyI.ConvE * MyI.ConvAE)
            Dim sxu1 As Double = 3 * MyL.Mx * MyI.ConvLD / (Steel(MyB.SteelIndex).Ft(0) * MyI.ConvE * MyI.ConvAE)

            ' Working arrays are sized for the whole catalogue first and trimmed to the accepted
            ' count after the loop; k2 is the last accepted position, so -1 means none yet.
            Z2 = Desire.GetUpperBound(0)
            ReDim MyDes(Z2)
            ReDim MyStr(Z2)
            ReDim MyBM(Z2)
            ReDim IDes(Z2)
            ReDim Mydim(Z2)
            ReDim MyCode(Z2)
            ReDim MyL1(Z2)
            ReDim Mymat(Z2)
            ReDim MyPR(Z2)
            Dim k2 As Integer = -1

            Try
                For k = 0 To Z2
                    ' Each catalogue entry is fetched in full and, for MyU >= 2, converted to the
                    ' working unit system before its Sxx is compared with the window.
                    Call GetSheetPileFromDatabase(Desire(k), MyStr1)
                    If MyU >= 2 Then Call ModifyUnits_SheetPile(MyStr1, UnitConv, False)

                    If MyStr1.Sxx >= sxl1 And MyStr1.Sxx <= sxu1 Then
                        ' Accepted piles are packed at position k2, so every per-candidate array
                        ' shares the same index. MyPR maps each element to its own section here,
                        ' which SetMultipleSheetPileSteelWorldFile relies on when it looks up
                        ' STR(STRindex(i)).
                        k2 += 1
                        MyStr(k2) = MyStr1
                        MyPR(k2) = k2
                        Mymat(k2) = SteelMatIndex
                        MyDes(k2) = Desire(k)
                        MyL1(k2).Mx = MyL.Mx
                        MyL1(k2).My = MyL.My
                        MyL1(k2).P = MyL.P
                        MyL1(k2).Vx = MyL.Vx
                        MyL1(k2).Vy = MyL.Vy
                        MyL1(k2).P = MyL.P
                        MyBM(k2).Ltotal = MyB.Ltotal
                        MyBM(k2).Ly = MyB.Ly
                        MyBM(k2).Lx = MyB.Lx
                        MyBM(k2).Lb = MyB.Lb
                        MyBM(k2).Kx = MyB.Kx
                        MyBM(k2).Ky = MyB.Ky
                        ' Self-weight is excluded from each candidate's check; the length,
                        ' buckling and moment-factor settings are copied from the caller's check.
                        MyBM(k2).IncludeWeight = False
                        MyBM(k2).SteelCode = MyB.SteelCode
                        MyBM(k2).SteelIndex = MyB.SteelIndex
                        MyBM(k2).UseAngleA = MyB.UseAngleA
                        MyBM(k2).AnA = MyB.AnA
                        MyBM(k2).AnB = MyB.AnB
                        MyBM(k2).Cb = MyB.Cb
                        MyBM(k2).CmX = MyB.CmX
                        MyBM(k2).CmY = MyB.CmY
                        MyWT(k2) = MyStr(k2).W
                        Depth(k2) = MyStr(k2).h

                        ' The working designation becomes the catalogue index followed by at most
                        ' two leading characters, e.g. index 12 with "AZ18" gives "12AZ"; these
                        ' short names label the SteelWorld sections and elements, and the full
                        ' catalogue name is restored on the chosen pile at the end.
                        MyStr(k2).Designation = k & MyDes(k2).Substring(0, Math.Min(2, MyDes(k2).Length))
                        IDes(k2) = MyStr(k2).Designation

                    End If
                Next k
            Catch ex As Exception
                ' Any exception ends the scan early; candidates accepted before it are kept.
                k = k
            End Try

            ' With no candidate in the window the function exits returning False; otherwise every
            ' array is trimmed to exactly k2 + 1 elements with contents kept.
            If k2 < 0 Then
                GoTo L0
            Else

                Z2 = k2

                ReDim Preserve MyDes(Z2)
                ReDim Preserve MyStr(Z2)
                ReDim Preserve MyBM(Z2)
                ReDim Preserve IDes(Z2)
                ReDim Preserve Mydim(Z2)
                ReDim Preserve MyCode(Z2)
                ReDim Preserve MyL1(Z2)
                ReDim Preserve Mymat(Z2)
                ReDim Preserve MyPR(Z2)

            End If

            Dim Sres1() As String
            Dim ssS() As Boolean
            Dim redS() As SteelBeam
            Dim redI As Integer

            ' Codes handled by SteelWorld are checked by the external job, which writes results
            ' back into MyBM; other codes go through the internal beam analyzer.
            If MyC.UsesSteelWorld = True Then
                Call GenerateFiles_MultipleSheetPiles(MyC.Index, MyL1, MyStr, Steel, MyI, _
                                                      tempDir, IDes, JobName, MyBM, _
                                               "Steel beam optimization for " & MyS.Designation, Mymat, MyPR)


            Else
                ReDim redS(Z2)
                For k = 0 To Z2
                    ' Each pile is turned into a SteelBeam using the first material's properties,
                    ' then Fy and E are replaced with those of the steel selected in MyB.
                    Call Transfer_Sheet_To_Beam(MyStr(k), redS(k), Steel(0).E, Steel(0).Ft(0), GeneralInfo.UnitSystem, 1)
                    redS(k).Fy = Steel(MyB.SteelIndex).Ft(0)
                    redS(k).E = Steel(MyB.SteelIndex).E
                Next k
                Call Analyze_SteelBeamsMultiple(redS, MyL1, MyBM, Sres1, MyC, MyI.UnitSystem, Mymat, False, ssS)
            End If

            ' Searches for the smallest Area(k) among checks whose StressCheck lies in (0, 1], so
            ' a ratio of zero counts as no result and an indexing failure on Area is ignored. This
            ' only establishes that at least one candidate passes, since redI is overwritten by
            ' the user's choice below.
            mcp = 10000000000.0#
            redI = -1
            For k = 0 To MyBM.GetUpperBound(0)
                If MyBM(k).StressCheck <= 1 And MyBM(k).StressCheck > 0 Then
                    Try
                        If Area(k) <= mcp Then
                            mcp = Area(k)
                            redI = k
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next k
            If redI < 0 Then GoTo L0

            Dim k1() As Integer
            Dim j1() As Double
            Dim jk2() As String
            Dim nmax As Integer = 10

            ' Builds up to nmax + 1 passing candidates sorted by ascending area, with display
            ' lines, and hands them to the selection form; k1 maps each listed row back to a
            ' candidate index.
            Call SortSteelBeamRedesignList(k1, MyStr, MyBM, j1, nmax, jk2, MyI, MyDes)

            Dim X4 As New FRM_OptimizeSlabsSelect(k1, j1, jk2)
            ' The form's MyVAL selects a row of the sorted list; a negative mapped index exits
            ' without changing the caller's data.
            redI = k1(X4.MyVAL)
            If redI < 0 Then GoTo L0
            MyB = MyBM(redI)

            ' The designation is reset from the short numbered label to the catalogue name before
            ' MyS is returned.
            MyDes1 = MyDes(redI)
            MyStr(redI).Designation = MyDes1
            MyS = MyStr(redI)
            MyS.Designation = MyDes1
            Optimize_Steel_SheetPile = True
L0:
        End Function


        ''' <summary>
        ''' Writes the job's .STW model and .ACT load files into tempDir, optionally runs steelw.exe
        ''' from the stlw folder under ParentDirectory, and reads the per-candidate ratios back into
        ''' MyBM from the .ERT file. File number 17 is used for writing and 217 for reading.
        ''' </summary>
        Sub GenerateFiles_MultipleSheetPiles(ByRef SteelCodeIndex As Integer, ByRef MyL() As BeamLoad, _
                     ByRef MySheet() As SheetPile, _
                     ByRef MSTL() As StructuralMaterial, ByRef MyI As ProjectInformation, _
                     ByVal tempDir As String, ByVal DES() As String, ByVal JobName As String, _
                     ByRef MyBM() As Beam_Check, ByRef MyDescribe As String, _
                     ByRef SteelMatIndex() As Integer, ByRef SteelBeamIndex() As Integer)


            Dim ST1, MAT() As String
            Dim TL1 As String
            Dim k2 As Integer
            Dim ExeName, ExePath, TmpPath As String

            ExeName = tempDir & JobName
            TmpPath = ParentDirectory
            ExePath = TmpPath & "stlw\steelw.exe"

            Call DeleteJobnameFiles(tempDir, JobName)
            ' The text returned here is discarded; SetMultipleSheetPileSteelWorldFile calls
            ' SetSteelMaterials again and embeds that result in the model text.
            TL1 = SetSteelMaterials(MSTL, MAT, MyI, True)
            TL1 = SetMultipleSheetPileSteelWorldFile(MySheet, MyI, tempDir, DES, MAT, MSTL, SteelCodeIndex, JobName, _
                                                     MyDescribe, SteelBeamIndex, SteelMatIndex, MyBM)


            FileOpen(17, ExeName & ".STW", OpenMode.Output)
            PrintLine(17, TL1)
            FileClose(17)
            ' The .ACT file name must match the FILE ACTIONS line written into the .STW file, both
            ' being JobName plus the extension.
            TL1 = "* LOAD ACTION FILE FOR BEAM " & MyDescribe & vbCrLf
            TL1 &= PassMultipleBeamResultsToActFile(MyL, MyBM, DES, MyDescribe, SteelBeamIndex)


            FileOpen(17, ExeName & ".ACT", OpenMode.Output)
            PrintLine(17, TL1)
            FileClose(17)

            ' The working directory is switched to tempDir before the executable runs.
            My.Computer.FileSystem.CurrentDirectory = tempDir

            ' When UseCaverEXE is set, steelw.exe is started hidden with the quoted job path and a
            ' fixed quoted third argument, and the call waits for it to finish before the results
            ' are read.
            If UseCaverEXE = False Then
            Else
                Dim jk6 As String = "1234567890123456"
                ST1 = Chr(34) & ExePath & Chr(34) & " " & Chr(34) & ExeName & Chr(34) & " " & Chr(34) & jk6 & Chr(34)

                TL1 = My.Computer.FileSystem.CurrentDirectory.ToString
                Shell(ST1, AppWinStyle.Hide, True)
                GoTo L0
            End If

            ' Without the executable, this block only shows the job path when ShowDebugMsg is set
            ' and then falls through to reading whatever .ERT file exists; an exception here skips
            ' result reading.
            Try
                Dim dll1, jk1, jk2, jk3, jk4, tp1, tp2 As String
                dll1 = ExeName
                jk2 = "128"
                If ShowDebugMsg = True Then
                    TL1 = "SteelWorld file for GenerateFiles_OneBeam, dll: " & vbCrLf
                    TL1 &= dll1
                    MsgBox(TL1, vbOKOnly, "Note: Debug Message")
                End If


            Catch ex As Exception

                MsgBox(ex.ToString, , "ERROR: Error with Caver.Dll")
                GoTo L1

            End Try

L0:
            ' File 217 is closed first in case an earlier read left it open; errors from closing
            ' an unopened file are ignored.
            Try

                FileClose(217)
            Catch ex As Exception

            End Try

            ' A missing or unreadable .ERT file is ignored, leaving MyBM as it was.
            Try

                FileOpen(217, ExeName & ".ERT", OpenMode.Input)
                Call ReadExtraRatioResults_MultipleSheetPiles(217, MyI.UnitSystem, MyBM)

            Catch ex As Exception

            End Try

            Try

                FileClose(217)
            Catch ex As Exception

            End Try
L1:
            k2 = k2

        End Sub

        ''' <summary>
        ''' Assembles the complete SteelWorld input text: header, units, materials, one section per
        ''' pile, one element per check, the stage inclusion, optional custom partial factors and
        ''' the CHECK command. Section names are the array index followed by the pile designation,
        ''' e.g. index 0 with "12AZ" gives "012AZ", and elements reference sections through
        ''' STRindex, so both parts use the same naming.
        ''' </summary>
        Function SetMultipleSheetPileSteelWorldFile(ByRef STR() As SheetPile, ByRef MyI As ProjectInformation, ByRef tempFile As String, _
                    ByVal MemberDes() As String, ByVal MatS() As String, ByRef MSTL() As StructuralMaterial, _
                    ByVal SteelCodeIndex As String, ByVal JobName As String, ByRef MyDescribe As String, _
                    ByRef STRindex() As Integer, ByVal SteelMatIndex() As Integer, ByRef MyBM() As Beam_Check) As String

            Dim k3, i, jk1, Z4 As Integer
            Dim TL1, MemSec As String
            Dim LuX, LuY, Lb As Double
            Dim MyGF As Boolean
            Dim Code1 As String

            Z4 = STR.GetUpperBound(0)
            TL1 = "* STEEL MEMBER ANALYSIS FOR A RANGE OF BEAMS " & MyDescribe & vbCrLf

            TL1 &= "DEFAULT TRACTION=1" & vbCrLf
            TL1 &= "FILE ACTIONS=" & JobName & ".ACT" & vbCrLf

            ' Unit system 1 writes force in kip regardless of MyI.UnitF; other systems use the
            ' project force unit.
            If MyI.UnitSystem = 1 Then
                TL1 &= "UNITS l=" & MyI.UnitL & " F= kip" & vbCrLf
            Else
                TL1 &= "UNITS l=" & MyI.UnitL & " F=" & MyI.UnitF & vbCrLf
            End If

            MemSec = SetSteelMaterials(MSTL, MatS, MyI, True)


            TL1 &= MemSec
            Z4 = STR.GetUpperBound(0)
            With MyI
                For i = 0 To Z4
                    TL1 &= "* SHEET DESIGNATION: " & STR(i).Designation & vbCrLf

                    Code1 = i & STR(i).Designation
                    MemSec = Set_SheetSection(Code1, STR(i), MyI)
                    TL1 &= MemSec
                Next i
            End With

            Z4 = MyBM.GetUpperBound(0)

            ' Elements follow MyBM order, so results read later map back to MyBM by position; each
            ' uses the material chosen by SteelMatIndex(i).
            For i = 0 To Z4
                LuX = MyBM(i).Lx
                LuY = MyBM(i).Ly
                Lb = MyBM(i).Lb

                k3 = STRindex(i)
                Code1 = k3 & STR(k3).Designation
                MemSec = PassSheetPileToSteelWorld(STR(k3), MemberDes(i), Code1, MatS(SteelMatIndex(i)), LuX, LuY, Lb, MyBM(i).Ltotal, MyDescribe)
                TL1 &= MemSec
                TL1 &= vbCrLf
            Next i

            MemSec = SetINCLUDE("ALL_STAGES", 1, 1, 1, 0, 0, 0)
            TL1 &= MemSec

            ' When the code asks for it, its own gamma factors are written as an EC3 line ahead of
            ' the check command.
            If SteelCodes(SteelCodeIndex).UseCustomGammaForSTLW = True Then
                TL1 &= vbCrLf
                TL1 &= "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " & SteelCodes(SteelCodeIndex).Name & vbCrLf
                TL1 &= "  EC3 gammaM0=" & SteelCodes(SteelCodeIndex).GammaM0 & " gammaM1=" & SteelCodes(SteelCodeIndex).GammaM1 & " gammaM2=" & SteelCodes(SteelCodeIndex).GammaM2 & vbCrLf
                TL1 &= vbCrLf

            End If
            Code1 = SetSteelCodeString(SteelCodeIndex, MyGF, True)

            MemSec = SetCHECK(JobName, Code1, "ALL_STAGES")
            TL1 &= MemSec

            SetMultipleSheetPileSteelWorldFile = TL1

        End Function

        ''' <summary>
        ''' Returns the element definition for one sheet pile, with effective lengths expressed as
        ''' fractions of the total length. Lb is overwritten with LuY, and because it is ByRef the
        ''' caller's variable changes too, so the lateral-torsional length always equals the
        ''' minor-axis length here.
        ''' </summary>
        Function PassSheetPileToSteelWorld(ByRef STR As SheetPile, ByRef DES As String, ByRef SHAPENAME As String, ByRef MAT As String, _
                    ByRef LuX As Double, ByRef LuY As Double, ByRef Lb As Double, ByRef Ltotal As Double, ByRef MyDescribe As String) As String

            Dim TL2, TL1 As String
            Dim mk2 As Boolean
            Dim mk3 As Boolean
            Dim mk4 As String
            Dim Dp1 As String
            Dim k2, k As Integer
            Dim Sec1 As String
            Dim L1(), L2(), L3(), L5() As Double

            mk2 = False
            mk3 = False
            mk4 = "H"
            Sec1 = SHAPENAME
            Lb = LuY
            ' k = 0 makes each array hold a single value and each loop run once, giving one
            ' element.
            k = 0

            ReDim L1(k)
            ReDim L2(k)
            ReDim L3(k)
            ReDim L5(k)

            For k2 = 0 To k
                L5(k2) = System.Math.Round(Ltotal, 3)
                Try

                    ' Ratios are rounded to three places and the lateral-torsional ratio is raised
                    ' to at least 0.5. For example LuX = 3, LuY = 1, Ltotal = 6 gives 0.5, 0.167
                    ' and 0.5; if the computation throws, all three ratios become 1.
                    L1(k2) = System.Math.Round(LuX / Ltotal, 3)
                    L2(k2) = System.Math.Round(LuY / Ltotal, 3)
                    L3(k2) = System.Math.Round(Lb / Ltotal, 3)
                    L3(k2) = System.Math.Max(L3(k2), 0.5)
                Catch ex As Exception

                    L1(k2) = 1
                    L2(k2) = 1
                    L3(k2) = 1

                End Try
            Next k2

            TL2 &= "* DEFINE STEEL ELEMENT FOR SHEET PILE: " & MyDescribe & vbCrLf


            For k2 = 0 To k
                Dp1 = DES
                TL1 &= SetElement(Dp1, Sec1, MAT, False, L5(k2), 1, L1(k2), L2(k2), L3(k2))
            Next k2

            ' The comment header is placed before the element line.
            TL1 = TL2 & TL1

            PassSheetPileToSteelWorld = TL1


        End Function

        ''' <summary>
        ''' Produces a section definition typed "U" when Shape is "U" and "Z" for every other shape.
        ''' Lengths are divided by ConvLD and area, modulus and inertia by its square, cube and
        ''' fourth power, so with ConvLD = 10 an Sxx of 2000 becomes 2. Alpha is passed unconverted.
        ''' </summary>
        Function Set_SheetSection(ByVal SecName As String, ByRef STR As SheetPile, ByRef MyI As ProjectInformation) As String


            Dim TP1, TL1 As String
            Dim Depth, Width, Tw, Tf, Area, Ixx, Sxx, Iyy, SecName1 As Double
            Dim TP2 As String
            Dim CM As Double = MyI.ConvLD

            TP2 = "Z"
            If STR.Shape = "U" Then TP2 = "U"

            Depth = System.Math.Round(STR.h / CM, 4)
            Tw = System.Math.Round(STR.Tw / CM, 5)
            Tf = System.Math.Round(STR.Tf / CM, 5)
            Width = System.Math.Round(STR.b / CM, 4)
            Sxx = System.Math.Round(STR.Sxx / (CM ^ 3), 8)
            Ixx = System.Math.Round(STR.Ixx / (CM ^ 4), 8)
            Area = System.Math.Round(STR.A / (CM ^ 2), 6)
            TL1 = SetSectionProperties(SecName, TP2, Depth, Width, Tw, Tf, Area, Ixx, Sxx, STR.Alpha)
            Set_SheetSection = TL1

        End Function

        ''' <summary>
        ''' Reads the fixed-width .ERT result blocks, one per MyBM entry in order, and stores axial
        ''' and bending capacities and the governing ratio. Capacities are converted from the second
        ''' unit system to MyU; for MyU = 2 the identity factors set above are used. A block whose
        ''' checked line doesn't start with "HEAD" leaves that entry unchanged, and any read or
        ''' parse error stops the loop, leaving later entries unchanged.
        ''' </summary>
        Sub ReadExtraRatioResults_MultipleSheetPiles(ByRef nFile As Integer, ByRef MyU As Integer, ByRef MyBM() As Beam_Check)
            Dim k As Integer
            Dim Rindex2 As Integer
            Dim MyString, TLine As String
            Dim pwa1, PMIN1, PMAX1, PaX1, PaY1, PtX1, PtY1, MaX1, MaY1, Mti1 As Double
            Dim TK1 As Double
            Dim DL3 As Double
            Dim TK As Double
            Dim RTE11 As Double
            Dim RT1, RT1a, RT2, RT3, RT3a, RT4, Rt5 As Double
            Dim PA1 As Double
            Dim Nend As Integer
            Dim MyMultiplier As Double
            Dim UnitConv As UnitConversion

            UnitConv.M = 1
            UnitConv.F = 1
            If MyU <> 2 Then UnitConv = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))


            Nend = MyBM.GetUpperBound(0)
            Try
                For k = 0 To Nend
                    ReadFileLineAndResetN(TLine, nFile, Rindex2, 6)
                    ReadFileLineAndResetN(TLine, nFile, Rindex2)
                    If TLine.Substring(0, 4) = "HEAD" Then
                        ReadFileLineAndResetN(TLine, nFile, Rindex2, 5)
                        ' Columns 16-23 hold a ratio; when it is zero the first ratio sum TK is 0,
                        ' otherwise it is PA1 + PaX1 + PaY1 read from columns 32-55.
                        MyString = TLine.Substring(16, 8)
                        RTE11 = CDbl(MyString)
                        If RTE11 = 0 Then
                            TK = 0
                        Else
                            MyString = TLine.Substring(32, 8)  'pa1
                            PA1 = CDbl(MyString)
                            MyString = TLine.Substring(40, 8)  'PaX  in HEAD
                            PaX1 = CDbl(MyString)
                            MyString = TLine.Substring(48, 8)  'PaY  in HEAD
                            PaY1 = CDbl(MyString)
                            MyString = TLine.Substring(56, 8)  'PtX1 in HEAD
                            PtX1 = CDbl(MyString)
                            MyString = TLine.Substring(64, 8)  'PtY1 in HEAD
                            PtY1 = CDbl(MyString)
                            MyString = TLine.Substring(72, 8)
                            Rt5 = CDbl(MyString)
                            TK = PA1 + PaX1 + PaY1
                        End If
                        ' Capacity columns: axial from 16-27 divided by 1000, and two moments from
                        ' 28-47 and 48-63 divided by 10^6.
                        ReadFileLineAndResetN(TLine, nFile, Rindex2, 2)
                        ' Axial capacity in this column is divided by 1000.
                        PMIN1 = CDbl(TLine.Substring(16, 12)) / 1000
                        MyString = TLine.Substring(28, 20)  'RT1
                        RT1 = CDbl(MyString)
                        RT1 /= 10 ^ 6
                        MyString = TLine.Substring(48, 16)
                        RT1a = CDbl(MyString)
                        RT1a /= 10 ^ 6
                        ReadFileLineAndResetN(TLine, nFile, Rindex2, 1)
                        MyString = TLine.Substring(16, 8)
                        MyString = TLine.Substring(32, 8)  'MaX1
                        MaX1 = CDbl(MyString)
                        MyString = TLine.Substring(40, 8)  ' MaY1 
                        MaY1 = CDbl(MyString)
                        MyString = TLine.Substring(48, 8)  ' RT2
                        RT2 = CDbl(MyString)
                        MyString = TLine.Substring(56, 8)
                        RT3 = CDbl(MyString)
                        MyString = TLine.Substring(64, 8)
                        RT3a = CDbl(MyString)
                        MyString = TLine.Substring(72, 8)
                        RT4 = CDbl(MyString)
                        ' The second ratio sum TK1 adds the values at columns 32, 40 and 48 of
                        ' this line.
                        TK1 = MaX1 + MaY1 + RT2
                        RedFileLineDummy:
                        ReadFileLineAndResetN(TLine, nFile, Rindex2, 2)
                        MyString = TLine.Substring(28, 20)
                        Mti1 = CDbl(MyString)
                        Mti1 /= 10 ^ 6
                        PMAX1 = CDbl(TLine.Substring(16, 12)) / 1000
                        pwa1 = CDbl(TLine.Substring(48, 16)) / 10 ^ 6
                        ' Each stored capacity is the smaller of the two values read, scaled by
                        ' the unit factor; StressCheck is the larger of the two ratio sums rounded
                        ' to three places.
                        MyBM(k).Pa = Math.Min(PMIN1, PMAX1) * UnitConv.F
                        MyBM(k).MaX = Math.Min(RT1, Mti1) * UnitConv.M
                        MyBM(k).MaY = System.Math.Min(RT1a, pwa1) * UnitConv.M
                        MyBM(k).StressCheck = System.Math.Round(Math.Max(TK, TK1), 3)
                        ReadFileLineAndResetN(TLine, nFile, Rindex2, 1)
                        MyString = TLine.Substring(24, 8)
                        RT4 = CDbl(MyString)
                        ' DL3 is never set in this method, so this only raises a negative RT4 to
                        ' zero.
                        RT4 = Math.Max(RT4, DL3)

                        ' If the ratio from columns 24-31 governs, capacities are reduced in
                        ' proportion and that ratio replaces StressCheck. For example StressCheck
                        ' 0.8 and RT4 1.0 give a multiplier of 0.8 and a final StressCheck of 1.0.
                        If RT4 > MyBM(k).StressCheck Then
                            MyMultiplier = MyBM(k).StressCheck / RT4
                            MyBM(k).Pa *= MyMultiplier
                            MyBM(k).MaX *= MyMultiplier
                            MyBM(k).MaY *= MyMultiplier
                            MyBM(k).StressCheck = RT4
                        End If
                        ReadFileLineAndResetN(TLine, nFile, Rindex2)
                        ReadFileLineAndResetN(TLine, nFile, Rindex2)

                    End If

                Next k


            Catch ex As Exception
                k = k
            End Try

        End Sub
        ''' <summary>
        ''' Collects the indices of checks with StressCheck in (0, 1], sorts them by ascending
        ''' section area and keeps the first nMax + 1, returning parallel arrays of indices, areas
        ''' and display lines. With no passing entry the output arrays are left as passed in.
        ''' </summary>
        Sub SortSteelBeamRedesignList(ByRef MyList() As Integer, ByRef MyBM() As SteelBeam, ByRef MyCH() As Beam_Check, ByRef MyArea() As Double, ByRef nMax As Integer, ByRef tempString() As String, _
        ByRef MyI As ProjectInformation, ByRef BEAM_DES() As String)
            Dim itop, j, i, k As Integer
            Dim Mpass As Boolean
            Dim ga() As Double
            Dim gtemp1 As Double

            itop = -1
            j = MyBM.GetUpperBound(0)
            For i = 0 To j
                Mpass = True
                If MyCH(i).StressCheck > 1 Or MyCH(i).StressCheck <= 0 Then
                    Mpass = False
                    GoTo L0
                End If

                If Mpass = True Then

                    itop += 1
                    ReDim Preserve MyList(itop)
                    ReDim Preserve MyArea(itop)
                    ReDim Preserve tempString(itop)
                    gtemp1 = MyBM(i).A
                    MyList(itop) = i
                    MyArea(itop) = gtemp1
                    ' Each display line starts with the rounded area and unit padded to 12
                    ' characters, followed by section name, Sxx and the stress ratio.
                    Dim ts1 As String = ""
                    ts1 = "Asteel= " & CStr(Math.Round(MyArea(itop), MyI.RoundA)) & " " & MyI.UnitA
                    ts1 = ts1.PadRight(12)
                    ts1 &= ", Section: " & BEAM_DES(i) & ", Sxx= " & CStr(Math.Round(MyBM(i).Sxx, 3)) & ", Stress check= " & CStr(Math.Round(MyCH(i).StressCheck, 3))
                    tempString(itop) = ts1

                End If
L0:
            Next i

            ' Zero or one entry needs no sorting or trimming.
            If itop <= 0 Then GoTo L1


            ' Exchange sort on area; swapping the index and text arrays alongside keeps all three
            ' aligned.
            For k = 0 To itop - 1
                For j = k + 1 To itop
                    If MyArea(k) > MyArea(j) Then
                        Call SwapValues(MyArea(k), MyArea(j))
                        Call SwapValues(MyList(k), MyList(j))
                        Call SwapValues(tempString(k), tempString(j))
                    End If
                Next j
            Next k


            If nMax < 0 Then GoTo L1

            ' itop is a last index, so keeping min(nMax, itop) leaves up to nMax + 1 entries; nMax
            ' = 10 keeps at most 11. A negative nMax keeps the full sorted list.
            itop = Math.Min(nMax, itop)


            ReDim Preserve MyList(itop)
            ReDim Preserve MyArea(itop)
            ReDim Preserve tempString(itop)


L1:

        End Sub

    End Class
End Module
