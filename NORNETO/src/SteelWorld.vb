' These routines build the input files for an external steel member checker, run it, and read its
' utilization and capacity results back into Beam_Check objects, either for one beam or for a
' range of beams. GenerateFiles_OneBeam and GenerateFiles_MultipleBeams each write a .STW
' definition and a .ACT actions file. The .STW holds units, materials, sections, elements, include
' and check commands, and both files are named tempDir & JobName plus the extension. When
' UseCaverEXE is set, they then start steelw.exe and wait for it, and afterwards parse the .ERT
' output. Element lines come from PassBeamToSteelWorld, which turns member lengths into fractions
' of the total length, and action lines come from PassBeamResultsToActFile. The designation passed
' as DES appears in both files, and it is what ties an element to its actions.
Imports System.Math
Imports NORNETO.MOD_Math


Partial Module MOD_SteelWorld
    Partial Public Class SteelWorld

        ''' <summary>
        ''' Generates a SteelWorld input file (*.STW) for a single steel beam.
        ''' </summary>
        ''' <param name="SteelCodeIndex">Index of selected Steel Code</param>
        ''' <param name="MyL">Beam point load (action)</param>
        ''' <param name="MyBeam">Beam section to be checked</param>
        ''' <param name="MSTL">Array containing the project materials</param>
        ''' <param name="MyI">Project Information</param>
        ''' <param name="tempDir">Directory to save input and output files</param>
        ''' <param name="DES">Name of the structure force envelope (a load designation comprising a description containing the substring "_N", where N is the index of the member in the structure (or group)</param>
        ''' <param name="JobName">Name of the analysis process</param>
        ''' <param name="MyBM">Instance of the Beam_Check class that will receive the beam utilization ratio check</param>
        ''' <param name="MyDescribe">Character string containing a description of the analysis to be performed</param>
        ''' <param name="SteelMatIndex">Index of the steel material of the beam within the project material library</param>
        ''' <param name="IsDoubleChannelB">Flag that indicates a B2C section</param>
        Public Sub GenerateFiles_OneBeam(ByRef SteelCodeIndex As Integer, ByRef MyL As BeamLoad, ByRef MyBeam As SteelBeam, ByRef MSTL() As StructuralMaterial, ByRef MyI As ProjectInformation, ByVal tempDir As String, ByVal DES As String, ByVal JobName As String, ByRef MyBM As Beam_Check, ByRef MyDescribe As String, ByRef SteelMatIndex As Integer, ByRef IsDoubleChannelB As Boolean)

            Dim STR() As SteelBeam                  ' Steel elements

            Dim c() As String
            Dim stlw As String
            Dim Caver As String
            Dim MyCmd As String
            Dim retv As Boolean
            Dim Str2() As String
            Dim MemberDES As String
            Dim fname As String
            Dim s As String
            Dim IERR As Integer
            Dim I, J, K As Integer

            MemberDES = DES
            ' fname is the job path without an extension, and the .STW, .ACT and .ERT paths are
            ' all built by appending to it. Because this is plain concatenation, tempDir must
            ' already end with a path separator.
            fname = tempDir & JobName
            Dim ParentDirectory As String = ModMain.ParentDirectory
            ' ParentDirectory is also concatenated directly, so it must end with a separator for
            ' the executable path under the stlw folder to be valid.
            stlw = ParentDirectory & "stlw\steelw.exe"
            DeleteJobnameFiles(tempDir, JobName)
            'Define Materials
            s = SetSteelMaterials(MSTL, c, MyI, True)
            Dim Ltotal As Double = MyBM.Ltotal            ' member L
            ' The name becomes both the section name and the designation comment in the .STW. An
            ' empty name falls back to the beam's DES so that the section is still named.
            If MyBeam.Name = "" Then MyBeam.Name = MyBeam.DES
            s = SetOneBeamSteelWorldFile(MyBeam, MyI, tempDir, DES, c, MSTL, SteelCodeIndex, JobName, MyDescribe, SteelMatIndex, MyBM, Ltotal, IsDoubleChannelB)

            ' File number 17 is opened and closed for the .STW and then reused for the .ACT. It
            ' must be closed each time before it is reopened. OpenMode.Output replaces any
            ' existing file.
            FileOpen(17, fname & ".STW", OpenMode.Output)
            PrintLine(17, s)
            FileClose(17)

            'Write the ACT file
            Dim ZFC As Double
            s = "* LOAD ACTION FILE FOR BEAM " & MyDescribe & vbCrLf
            ' The beam's Rotation is passed as THETA. A value of exactly 90 swaps the two moments
            ' in the actions, matching the LuX/LuY swap that PassBeamToSteelWorld makes for the
            ' same rotation.
            s = s & PassBeamResultsToActFile(MyBeam, MyL, MyBeam.Rotation, MyBM.Ltotal, DES, MyDescribe)
            FileOpen(17, fname & ".ACT", OpenMode.Output)
            PrintLine(17, s)
            FileClose(17)

            ' The .STW names its actions file as JobName.ACT without a folder. Making tempDir the
            ' current directory lets that bare name resolve next to the .STW.
            My.Computer.FileSystem.CurrentDirectory = tempDir
            If UseCaverEXE = True Then
                Dim NULLPWORD As String = "1234567890123456"
                ' The command line has three arguments: the executable path, the extensionless job
                ' path, and a fixed third argument. Each is wrapped in Chr(34) double quotes so
                ' that paths containing spaces stay intact.
                MyCmd = Chr(34) & stlw & Chr(34) & " " & Chr(34) & fname & Chr(34) & " " & Chr(34) & NULLPWORD & Chr(34)
                s = My.Computer.FileSystem.CurrentDirectory.ToString
                ' With Wait set to True, Shell blocks until the checker exits, so the .ERT read
                ' below sees the finished output. AppWinStyle.Hide keeps the checker's window
                ' hidden.
                Shell(MyCmd, AppWinStyle.Hide, True)
            Else
                ' No process is started in this branch. When ShowDebugMsg is set, it only displays
                ' the job path.
                Try  'Calls the dll
                    Dim retfile As String = fname
                    Dim AX As String = "128"
                    If ShowDebugMsg = True Then
                        s = "SteelWorld file for GenerateFiles_OneBeam, dll: " & vbCrLf
                        s = s & retfile
                        MsgBox(s, MsgBoxStyle.OkOnly, "Note: Debug Message")
                    End If
                Catch e As Exception
                    MsgBox(e.ToString, , "ERROR: Error with Caver.Dll")
                    ' On an exception, control jumps past the result reading, and MyBM keeps the
                    ' values it had before this call.
                    GoTo SkipRead
                End Try
            End If

            'Read Extra ratio results
            Dim FRES As String
            FRES = fname & ".ERT"
            ' The .ERT lines are loaded into Str2 through file number 217. MyBM and MyBeam are
            ' updated only when the read reports success, so a missing .ERT leaves the previous
            ' check values in place.
            retv = ReadFileToStringArray(FRES, Str2, 217)
            If retv = True Then ReadExtraRatioResults_OneBeam(Str2, MyI.UnitSystem, MyBM, MyBeam)

SkipRead:
            IERR = IERR

        End Sub

        ''' <summary>
        ''' Returns the string containing the STW file data for a single beam check.
        ''' </summary>
        Public Function SetOneBeamSteelWorldFile(ByRef STR As SteelBeam, ByRef MyI As ProjectInformation, ByRef tempFile As String, ByVal StrutDes As String, ByVal MatS() As String, ByRef MSTL() As StructuralMaterial, ByVal SteelCodeIndex As String, ByVal JobName As String, ByRef MyDescribe As String, ByVal SteelMatIndex As Integer, ByRef MyBM As Beam_Check, ByVal Ltotal As Double, ByRef IsDoubleChannelB As Boolean) As String

            Dim c, retStr As String

            ' The string is assembled in a fixed order: header, defaults, actions file link,
            ' units, materials, section, element, include, optional partial factors, and check
            ' command.
            retStr = "* STEEL MEMBER ANALYSIS FOR SUPPORT " & MyDescribe & vbCrLf
            retStr = retStr & "DEFAULT TRACTION=1" & vbCrLf
            ' This name must match the .ACT file that GenerateFiles_OneBeam writes. Both derive it
            ' from the same JobName.
            retStr = retStr & "FILE ACTIONS=" & JobName & ".ACT" & vbCrLf

            Dim IsMixedEffectiveLength As Boolean
            Dim LuX As Double = MyBM.Lx    'LX of the steel beam
            Dim LuY As Double = MyBM.Ly  ' LY of the steel beam
            Dim Lb As Double = MyBM.Lb
            ' Unit system 1 always writes kip as the force unit. Any other system uses the
            ' project's UnitF, and the length unit is taken from UnitL in both cases.
            If MyI.UnitSystem = 1 Then
                retStr = retStr & "UNITS l=" & MyI.UnitL & " F= kip" & vbCrLf
            Else
                retStr = retStr & "UNITS l=" & MyI.UnitL & " F=" & MyI.UnitF & vbCrLf
            End If
            Dim i As Integer
            Dim Str3() As SteelBeam
            Dim Str2() As String
            Dim MATT() As String
            Dim s As String

            'Define Materials
            s = SetSteelMaterials(MSTL, MatS, MyI, True)
            retStr = retStr & s

            'Define member(s)
            retStr = retStr & "* BEAM DESIGNATION: " & STR.Name & vbCrLf
            Dim ShapeName As String = STR.Name
            ' The same ShapeName goes to Set_BeamSection and to PassBeamToSteelWorld, so the
            ' element line refers to the section defined just above. IsDoubleChannelB marks a B2C
            ' section for the section writer.
            s = Set_BeamSection(ShapeName, STR, MyI, IsDoubleChannelB)
            retStr = retStr & s

            ' MatS(SteelMatIndex) selects the material name from the names that SetSteelMaterials
            ' filled in, so SteelMatIndex must be within MatS's bounds.
            s = PassBeamToSteelWorld(STR, StrutDes, ShapeName, MatS(SteelMatIndex), LuX, LuY, Lb, Ltotal, MyDescribe)
            retStr = retStr & s

            ' The ALL_STAGES name given here is the same force group that the CHECK command below
            ' is run against.
            s = SetINCLUDE("ALL_STAGES", 1, 1)
            retStr = retStr & s

            ' SteelCodeIndex arrives as a String and is converted implicitly to index SteelCodes.
            ' The EC3 partial factor line is written only when the selected code asks for custom
            ' values.
            If SteelCodes(SteelCodeIndex).UseCustomGammaForSTLW = True Then
                retStr = retStr & vbCrLf
                retStr = retStr & "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " & SteelCodes(SteelCodeIndex).Name & vbCrLf
                retStr = retStr & "  EC3 gammaM0=" & SteelCodes(SteelCodeIndex).GammaM0 & " gammaM1=" & SteelCodes(SteelCodeIndex).GammaM1 & " gammaM2=" & SteelCodes(SteelCodeIndex).GammaM2 & vbCrLf
                retStr = retStr & vbCrLf
            End If
            ' IsMixedEffectiveLength is never assigned in this function, so it is passed with its
            ' default value of False.
            c = SetSteelCodeString(SteelCodeIndex, IsMixedEffectiveLength, False)
            'CHECK JOBNAME FORCE=ALL_STAGES STEELCODE=Eurocode ALLOWSTRESSES=no
            s = SetCHECK(JobName, c, "ALL_STAGES")
            retStr = retStr & s

            SetOneBeamSteelWorldFile = retStr

        End Function

        ''' <summary>
        ''' Returns the string containing the data from a single beam load action (point load) applied to a beam element.
        ''' </summary>
        Public Function Pass_BeamLoad(ByRef MyBeam As SteelBeam, ByRef MyL As BeamLoad, ByRef DES As String, ByRef matS As String, ByRef MyI As ProjectInformation, ByRef MyDescribe As String, ByVal LuX As Double, ByVal LuY As Double, ByVal Lb As Double, ByVal Ltotal As Double, ByRef IsDoubleChannelB As Boolean) As String

            ' retStr starts as Nothing, which VB concatenation treats as an empty string. This
            ' block therefore contains only units, section and element lines, with no header,
            ' materials or check commands.
            Dim retStr As String
            If MyI.UnitSystem = 1 Then
                retStr = retStr & "UNITS l=" & MyI.UnitL & " F= kip" & vbCrLf
            Else
                retStr = retStr & "UNITS l=" & MyI.UnitL & " F=" & MyI.UnitF & vbCrLf
            End If
            retStr = retStr & "* Pass loads for beam: " & MyDescribe & vbCrLf


            Dim s As String
            'define members
            Dim ShapeName As String = MyBeam.Name
            ' As in the single beam file, the shape name is shared by the section and element
            ' lines so that the element finds its section.
            s = Set_BeamSection(ShapeName, MyBeam, MyI, IsDoubleChannelB)
            retStr = retStr & s

            s = PassBeamToSteelWorld(MyBeam, DES, ShapeName, matS, LuX, LuY, Lb, Ltotal, MyDescribe)
            retStr = retStr & s


            Pass_BeamLoad = retStr

        End Function


        ''' <summary>
        ''' Returns the string containing the data from a single beam load action (point load) applied to a beam element (for SteelWorld action file).
        ''' </summary>
        ''' <param name="MyB">Instance of the SteelBeam class</param>
        ''' <param name="MyL">Instance of the BeamLoad class</param>
        ''' <param name="SupDesignation">Force envelope designation to which the MyL action belongs to.</param>
        Public Function PassBeamResultsToActFile(ByRef MyB As SteelBeam, ByRef MyL As BeamLoad, ByRef THETA As Double, ByRef Ltotal As Double, ByRef SupDesignation As String, ByRef MyDescribe As String) As String
            ' Each action array has two stations along the member. Index 0 is at the start, where
            ' beta is 0, and index 1 is at the end, where beta is the total length.
            Dim Pu() As Double
            ReDim Preserve Pu(1)    '; % Matrix of pu's
            Dim Vu() As Double
            ReDim Preserve Vu(1)
            Dim Vy() As Double
            ReDim Preserve Vy(1)
            Dim Mux() As Double
            ReDim Preserve Mux(1)
            Dim Muy() As Double
            ReDim Preserve Muy(1)
            Dim Muz() As Double
            ReDim Preserve Muz(1)
            Dim beta() As Double
            ReDim Preserve beta(1)
            Dim Retstring As String
            Dim s As String
            s = s & "* " & MyDescribe & " LOADS" & vbCrLf

            Pu(0) = MyL.P     'actions costant along Beam
            ' The moments combine the live and dead load parts (Mx + MxDL, My + MyDL). The axial
            ' force and moments are the same at both stations.
            Mux(0) = MyL.Mx + MyL.MxDL
            Muy(0) = MyL.My + MyL.MyDL
            Vy(0) = MyL.Vy
            Vu(0) = MyL.Vx
            beta(0) = 0.0

            'Support Rotated
            If THETA = 90.0 Then SwapValues(Mux(0), Muy(0))

            ' The end station copies the start values after any rotation swap, so a rotated beam
            ' has swapped moments at both ends. Shears are given only at the start; the end values
            ' are zero.
            Pu(1) = Pu(0)
            Mux(1) = Mux(0)
            Muy(1) = Muy(0)
            Vy(1) = 0.0
            Vu(1) = 0.0
            ' The end position is rounded to three decimals. For example, an Ltotal of 6.12345
            ' gives 6.123.
            beta(1) = Math.Round(Ltotal, 3)

            ' Muz is never filled, so it keeps the zeros that ReDim gave it. SupDesignation must
            ' equal the element designation used in the .STW for the actions to attach to that
            ' element.
            Retstring = SetElementAction(SupDesignation, 1, 1, Pu, Vy, Vu, Muz, Mux, Muy, beta)
            s = s & Retstring

            PassBeamResultsToActFile = s
        End Function

        ''' <summary>
        ''' Every line of TS is tested with AnalyzeSteelWorldResultString, and StressCheck is
        ''' overwritten on each pass. The final value therefore comes from the last line: the larger
        ''' of the two ratios if that line matched, otherwise 1000. Any exception ends the loop
        ''' silently and keeps the value set most recently.
        ''' </summary>
        Public Sub ReadResult_BeamOneLoad(ByRef DES As String, ByRef MyBM As Beam_Check, ByRef TS() As String)
            Dim IE(0) As Integer
            Dim i As Integer
            Dim retVal As Boolean
            Dim TipicalRatio_1 As Double
            Dim TipicalRatio_2 As Double

            Try
                For i = 0 To TS.GetUpperBound(0)
                    retVal = AnalyzeSteelWorldResultString(DES, TS(i), 0, IE, TipicalRatio_1, TipicalRatio_2, "_")
                    If retVal = True Then
                        MyBM.StressCheck = Math.Max(TipicalRatio_2, TipicalRatio_1)
                    Else
                        ' A value of 1000 lies far above a utilization of 1, so it marks a line
                        ' whose result could not be matched.
                        MyBM.StressCheck = 1000.0
                    End If

                Next i
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns the steel element to be passed to the SteelWorld dll (STW file).
        ''' </summary>
        Public Function PassBeamToSteelWorld(ByRef STR As SteelBeam, ByRef DES As String, ByRef SHAPENAME As String, ByRef MAT As String, ByRef LuX As Double, ByRef LuY As Double, ByRef Lb As Double, ByRef Ltotal As Double, ByRef MyDescribe As String) As String

            Dim IsMemberRoot As Boolean = False
            Dim IncludeAllowableStresses As Boolean = False
            Dim s, Supportcode, partialRetStr As String
            Dim HR As String = "H"

            Dim OutLx As String
            Dim OutRetStr As String
            Dim MyName As String = SHAPENAME
            Dim MyIndex As Integer
            Dim i As Integer
            'Rotate the beam in SteelWorld
            If STR.Rotation = 90.0 Then SwapValues(LuX, LuY)
            ' After the rotation swap, the unbraced length Lb is replaced by LuY, so the incoming
            ' Lb value is not used. LuX, LuY and Lb are ByRef, which means the swap also changes
            ' the caller's variables.
            Lb = LuY
            ' With i set to 0, each array holds exactly one entry, and both loops below run once.
            i = 0
            Dim MyLuX(i) As Double
            Dim MyLuY(i) As Double
            Dim MyLb(i) As Double
            Dim MyL(i) As Double

            For MyIndex = 0 To i    '.. only one element

                MyL(MyIndex) = Math.Round(Ltotal, 3)
                Try
                    ' Lengths are written as fractions of Ltotal rounded to three decimals, with
                    ' Lb's fraction raised to at least 0.5. For example, LuX = 3000 with Ltotal =
                    ' 6000 gives 0.5, and Lb = 2000 gives 0.333, which is raised to 0.5.
                    MyLuX(MyIndex) = Math.Round(LuX / Ltotal, 3)
                    MyLuY(MyIndex) = Math.Round(LuY / Ltotal, 3)
                    MyLb(MyIndex) = Math.Round(Lb / Ltotal, 3)
                    MyLb(MyIndex) = Math.Max(MyLb(MyIndex), 0.5)

                Catch ex As System.Exception
                    ' If the ratio calculation throws, all three fractions fall back to 1.0,
                    ' meaning the full member length.
                    MyLuX(MyIndex) = 1.0
                    MyLuY(MyIndex) = 1.0
                    MyLb(MyIndex) = 1.0
                End Try

            Next MyIndex

            'Write the Steel elements and check group
            partialRetStr = partialRetStr & "* DEFINE STEEL ELEMENT FOR BEAM: " & MyDescribe & vbCrLf
            For MyIndex = 0 To i
                Supportcode = DES
                ' The element line combines the designation DES, the section name, the material
                ' name, the rounded total length, and the three length fractions computed above.
                OutRetStr = OutRetStr & SetElement(Supportcode, MyName, MAT, False, MyL(MyIndex), 1.0, MyLuX(MyIndex), MyLuY(MyIndex), MyLb(MyIndex))
            Next

            PassBeamToSteelWorld = partialRetStr & OutRetStr

        End Function

        ''' <summary>
        ''' Reads the outputs of the GenerateFiles_OneBeam sub.
        ''' </summary>
        Public Sub ReadExtraRatioResults_OneBeam(ByRef TS() As String, ByRef MyU As Integer, ByRef MyBM As Beam_Check, ByRef MySTR As SteelBeam)
            Dim UDC As UnitConversion
            Dim colPosition, Xstart As Integer
            Dim Nr, Nr2 As Integer
            Dim slen As Integer
            Dim MyString As String
            Dim l1 As Integer
            Dim MyKN As Double
            Dim Str1() As String
            Dim XX, Xo As Double
            Dim WX, WY, JX1, JX2 As Double
            Dim AX1, AX2 As Double
            Dim BX1, BX2 As Double
            Dim CX1, CX2 As Double
            Dim JY1, JY2, JZ1, JZ2 As Double
            Dim RX1, RX2, RX3, RX4 As Double
            Dim RY1, RY2, RY3, RY4 As Double
            Dim RZ1, RZ2, RZ3, RZ4 As Double
            Dim LuS1ip, LuS2ip As Double
            Dim LuSCip As Double
            Dim TipicalRatio_1, TipicalRatio_2, TipicolTaglio As Double

            ' Unit system 2 keeps factors of 1, so results are used as read. For other systems,
            ' the factors convert from UnitConvert(1) to UnitConvert(MyU - 1); for example, MyU =
            ' 1 converts to UnitConvert(0).
            UDC.M = 1.0
            UDC.F = 1.0
            If MyU <> 2 Then
                UDC = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            End If

            'Read Result for this member
            For Nr = 0 To TS.GetUpperBound(0)
                ' The output is read by fixed line offsets and character columns from a line that
                ' is exactly "HEAD". The first data row is six lines below it, because of Nr + 5
                ' and then + 1.
                If TS(Nr) = "HEAD" Then

                    'Read Parameters from IPE ACTIONS
                    Nr = Nr + 5
                    Nr2 = Nr
                    Nr2 = Nr2 + 1
                    ' If the 8-character field at column 16 is zero, the ratio WX is 0. Otherwise
                    ' WX is the sum of the fields at columns 32, 40 and 48; for example, 0.20 +
                    ' 0.30 + 0.10 gives 0.60. The strings are converted to Double implicitly.
                    MyString = TS(Nr2).Substring(16, 8)
                    XX = MyString
                    If XX = 0 Then  'all the axil forces null
                        WX = 0.0                                    'therefore all ratio sets to 0
                    Else
                        MyString = TS(Nr2).Substring(32, 8)
                        AX1 = MyString
                        MyString = TS(Nr2).Substring(40, 8)
                        BX1 = MyString
                        MyString = TS(Nr2).Substring(48, 8)
                        CX1 = MyString
                        MyString = TS(Nr2).Substring(56, 8)
                        JX1 = MyString
                        MyString = TS(Nr2).Substring(64, 8)
                        JY1 = MyString
                        MyString = TS(Nr2).Substring(72, 8)
                        JZ1 = MyString
                        WX = AX1 + BX1 + CX1
                    End If

                    ' Three lines further down are the capacities for the first set. The field at
                    ' column 16 is divided by 1000 into LuS1ip, which later becomes Pa. The fields
                    ' at columns 28 and 48 are divided by 1000000 into RX1 and RY1; for example,
                    ' 125000000 becomes 125.
                    Nr2 = Nr2 + 3
                    MyString = TS(Nr2).Substring(16, 12)
                    LuS1ip = MyString
                    LuS1ip = LuS1ip / 1000     'LuX unbraced length constraint moment
                    MyString = TS(Nr2).Substring(28, 20)
                    RX1 = MyString
                    RX1 = RX1 / 1000000
                    MyString = TS(Nr2).Substring(48, 16)
                    RY1 = MyString
                    RY1 = RY1 / 1000000

                    ' The next line holds two values, each divided by 1000. They later become the
                    ' shear capacities VcapYY (from Xo) and VcapXX (from LuSCip).
                    Nr2 = Nr2 + 1
                    MyString = TS(Nr2).Substring(16, 12)
                    'Vcor1
                    Xo = MyString
                    Xo = Xo / 1000

                    MyString = TS(Nr2).Substring(28, 20)
                    'Ratio%
                    LuSCip = MyString
                    LuSCip = LuSCip / 1000 'Unbraced length

                    ' The second set, used for WY, RX2, RY2 and LuS2ip, follows with the same
                    ' column layout as the first.
                    Nr2 = Nr2 + 1
                    MyString = TS(Nr2).Substring(16, 8)
                    XX = MyString
                    If XX = 0 Then   'all the axil forces null
                        WY = 0.0                                    'therefore all ratio sets to 0
                    Else
                        MyString = TS(Nr2).Substring(32, 8)
                        AX2 = MyString
                        MyString = TS(Nr2).Substring(40, 8)
                        BX2 = MyString
                        MyString = TS(Nr2).Substring(48, 8)
                        CX2 = MyString
                        MyString = TS(Nr2).Substring(56, 8)
                        JX2 = MyString
                        MyString = TS(Nr2).Substring(64, 8)
                        JY2 = MyString
                        MyString = TS(Nr2).Substring(72, 8)
                        JZ2 = MyString
                        WY = AX2 + BX2 + CX2
                    End If
                    Nr2 = Nr2 + 3
                    MyString = TS(Nr2).Substring(16, 12)
                    LuS2ip = MyString
                    LuS2ip = LuS2ip / 1000     'LuX unbraced length constraint moment
                    MyString = TS(Nr2).Substring(28, 20)
                    RX2 = MyString
                    RX2 = RX2 / 1000000
                    MyString = TS(Nr2).Substring(48, 16)
                    RY2 = MyString
                    RY2 = RY2 / 1000000

                    Nr2 = Nr2 + 1

                    'insert here the data found on the results to MyBM
                    MyBM.Pa = Min(LuS1ip, LuS2ip) * UDC.F
                    MyBM.MaX = Min(RX1, RX2) * UDC.M
                    MyBM.MaY = Min(RY1, RY2) * UDC.M
                    ' For beams flagged both IsBeam and IsFlat, the two moment capacities are
                    ' exchanged after reading.
                    If MySTR.IsBeam = True And MySTR.IsFlat = True Then
                        'swapping Mx and My
                        'because SteelWorld as problems with auto-recognizing these data
                        'maybe (if the NORNETO geometry is changed the code should be updated
                        SwapValues(MyBM.MaX, MyBM.MaY)
                    End If
                    ' StressCheck is the larger of WX and WY, rounded to three decimals.
                    MyBM.StressCheck = Math.Round(Max(WX, WY), 3)
                    MyBM.VcapXX = LuSCip * UDC.F
                    MyBM.VcapYY = Xo * UDC.F
                    ' Read Ratio2
                    Nr = Nr2
                    ' The loop scans forward for the first line whose leading space-delimited word
                    ' is ENDCHECK. A token counts only when a space follows it. If no such line
                    ' exists, Exit For ends the read, keeping the values already stored.
                    For Nr2 = Nr + 1 To TS.GetUpperBound(0)
                        l1 = TS(Nr2).IndexOf(" ")
                        If l1 > 0 Then
                            MyString = TS(Nr2).Substring(0, l1)
                            If MyString.ToUpper = "ENDCHECK" Then
                                slen = Nr2
                                GoTo ReadRatio2
                            End If
                        End If
                    Next Nr2
                    Exit For
ReadRatio2:
                    ' The RATIO2 row is expected three lines above ENDCHECK, and its partner row
                    ' directly below it, each with a ratio at column 24. If that row is not
                    ' RATIO2, scanning continues for a later HEAD line.
                    Nr2 = slen - 3
                    l1 = TS(Nr2).IndexOf(" ")
                    MyString = TS(Nr2).Substring(0, l1)
                    If MyString.ToUpper <> "RATIO2" Then
                        Nr = Nr + 1
                        Continue For
                    End If
                    MyString = TS(Nr2).Substring(24, 8)
                    TipicalRatio_1 = MyString
                    MyString = TS(Nr2 + 1).Substring(24, 8)
                    TipicalRatio_2 = MyString
                    TipicalRatio_1 = Math.Max(TipicalRatio_1, TipicalRatio_2)
                    ' A larger RATIO2 scales all three capacities by StressCheck / ratio before
                    ' replacing StressCheck. For example, with StressCheck = 0.8 and a ratio of
                    ' 1.0, MyKN = 0.8, Pa goes from 240 to 192, and StressCheck becomes 1.0.
                    If TipicalRatio_1 > MyBM.StressCheck Then
                        MyKN = MyBM.StressCheck / TipicalRatio_1

                        MyBM.Pa *= MyKN
                        MyBM.MaX *= MyKN
                        MyBM.MaY *= MyKN
                        MyBM.StressCheck = TipicalRatio_1
                    End If
                    ' Only the first HEAD block that reaches this point is applied.
                    Exit For

                End If
            Next Nr


        End Sub

        ''' <summary>
        ''' Generates a SteelWorld input file (*.STW) for a range of steel beams.
        ''' </summary>
        Public Sub GenerateFiles_MultipleBeams(ByRef SteelCodeIndex As Integer, ByRef MyL() As BeamLoad, ByRef MyBeam() As SteelBeam, ByRef MSTL() As StructuralMaterial, ByRef MyI As ProjectInformation, ByVal tempDir As String, ByVal DES() As String, ByVal JobName As String, ByRef MyBM() As Beam_Check, ByRef MyDescribe As String, ByRef SteelMatIndex() As Integer, ByRef SteelBeamIndex() As Integer, ByRef IsDoubleChannelB As Boolean)

            Dim c() As String
            Dim stlw As String
            Dim MyCmd As String
            Dim fname As String
            Dim s As String
            Dim IERR As Integer

            fname = tempDir & JobName
            Dim ParentDirectory As String = ModMain.ParentDirectory
            stlw = ParentDirectory & "stlw\steelw.exe"
            DeleteJobnameFiles(tempDir, JobName)
            'Define Materials
            s = SetSteelMaterials(MSTL, c, MyI, True)
            ' SteelBeamIndex maps each check in MyBM to its section in MyBeam, so several checks
            ' can share one section.
            s = SetMultipleBeamsSteelWorldFile(MyBeam, MyI, tempDir, DES, c, MSTL, SteelCodeIndex, JobName, MyDescribe, SteelBeamIndex, SteelMatIndex, MyBM, IsDoubleChannelB)

            FileOpen(17, fname & ".STW", OpenMode.Output)
            PrintLine(17, s)
            FileClose(17)

            'Write the ACT file
            s = "* LOAD ACTION FILE FOR BEAM " & MyDescribe & vbCrLf
            s = s & PassMultipleBeamResultsToActFile(MyL, MyBM, DES, MyDescribe, SteelBeamIndex)
            FileOpen(17, fname & ".ACT", OpenMode.Output)
            PrintLine(17, s)
            FileClose(17)

            My.Computer.FileSystem.CurrentDirectory = tempDir
            ' The external run and the wait for it are the same as in GenerateFiles_OneBeam, using
            ' this job's file names.
            If UseCaverEXE = True Then
                Dim NULLPWORD As String = "1234567890123456"
                MyCmd = Chr(34) & stlw & Chr(34) & " " & Chr(34) & fname & Chr(34) & " " & Chr(34) & NULLPWORD & Chr(34)
                s = My.Computer.FileSystem.CurrentDirectory.ToString
                Shell(MyCmd, AppWinStyle.Hide, True)
            Else
                Try  'Calls the dll
                    Dim retfile As String = fname
                    Dim AX As String = "128"
                    If ShowDebugMsg = True Then
                        s = "SteelWorld file for GenerateFiles_OneBeam, dll: " & vbCrLf
                        s = s & retfile
                        MsgBox(s, MsgBoxStyle.OkOnly, "Note: Debug Message")
                    End If
                Catch e As Exception
                    MsgBox(e.ToString, , "ERROR: Error with Caver.Dll")
                    GoTo SkipRead
                End Try
            End If

            'Read Extra ratio results
            Try
                ' File number 217 is closed first in case it is still open from an earlier read.
                ' Any error from that close is ignored.
                FileClose(217)
            Catch ex As Exception
            End Try
            ' A missing or unreadable .ERT sets the stress ratio of every check in MyBM to 1000.
            Try
                FileOpen(217, fname & ".ERT", OpenMode.Input)
                ReadExtraRatioResults_MultipleBeams(217, MyI.UnitSystem, MyBM)
            Catch ex As Exception
                ' This catch also handles exceptions raised partway through parsing, so values
                ' already read are overwritten with 1000 as well.
                For n As Integer = 0 To MyBM.GetUpperBound(0)
                    MyBM(n).StressCheck = 1000.0
                Next n
            End Try
            Try
                ' The file is closed again whether or not the read succeeded, which frees number
                ' 217 for the next job.
                FileClose(217)
            Catch ex As Exception
            End Try

SkipRead:
            IERR = IERR

        End Sub

        ''' <summary>
        ''' Returns the string containing the STW file data for a range of beams.
        ''' </summary>
        Public Function SetMultipleBeamsSteelWorldFile(ByRef STR() As SteelBeam, ByRef MyI As ProjectInformation, ByRef tempFile As String, ByVal MemberDes() As String, ByVal MatS() As String, ByRef MSTL() As StructuralMaterial, ByVal SteelCodeIndex As String, ByVal JobName As String, ByRef MyDescribe As String, ByRef STRindex() As Integer, ByVal SteelMatIndex() As Integer, ByRef MyBM() As Beam_Check, ByRef IsDoubleChannelB As Boolean) As String

            Dim retStr, s, c As String
            Dim IsMixedEffectiveLength As Boolean
            Dim i As Integer
            Dim nMax As Integer = STR.GetUpperBound(0)

            retStr = "* STEEL MEMBER ANALYSIS FOR A RANGE OF BEAMS " & MyDescribe & vbCrLf
            retStr = retStr & "DEFAULT TRACTION=1" & vbCrLf
            retStr = retStr & "FILE ACTIONS=" & JobName & ".ACT" & vbCrLf
            If MyI.UnitSystem = 1 Then
                retStr = retStr & "UNITS l=" & MyI.UnitL & " F= kip" & vbCrLf
            Else
                retStr = retStr & "UNITS l=" & MyI.UnitL & " F=" & MyI.UnitF & vbCrLf
            End If

            'Define Materials
            s = SetSteelMaterials(MSTL, MatS, MyI, True)
            retStr = retStr & s

            'Define member sections
            nMax = STR.GetUpperBound(0)
            Dim LuX, LuY, Lb As Double
            Dim ShapeName As String
            Dim k As Integer
            For i = 0 To nMax
                retStr = retStr & "* BEAM DESIGNATION: " & STR(i).Name & vbCrLf
                ' Section names carry the array index as a prefix; for example, index 2 with name
                ' "B1" becomes "2B1". This keeps the names distinct even when two beams share a
                ' name.
                ShapeName = i & STR(i).Name
                s = Set_BeamSection(ShapeName, STR(i), MyI, IsDoubleChannelB)
                retStr = retStr & s
            Next i

            'Define members
            nMax = MyBM.GetUpperBound(0)
            ' One element is written per check. MyBM, MemberDes, SteelMatIndex and STRindex are
            ' indexed in parallel, so each needs at least as many entries as MyBM.
            For i = 0 To nMax
                LuX = MyBM(i).Lx
                LuY = MyBM(i).Ly
                Lb = MyBM(i).Lb
                k = STRindex(i)
                ' Building the name as k & STR(k).Name reproduces the prefixed section name from
                ' the loop above, so each element refers to its defined section.
                ShapeName = k & STR(k).Name
                ' LuX, LuY and Lb are reloaded from MyBM(i) on every pass. Any swap that
                ' PassBeamToSteelWorld makes through its ByRef parameters therefore does not carry
                ' over to the next element.
                s = PassBeamToSteelWorld(STR(k), MemberDes(i), ShapeName, MatS(SteelMatIndex(i)), LuX, LuY, Lb, MyBM(i).Ltotal, MyDescribe)
                retStr = retStr & s
                retStr = retStr & vbCrLf
            Next i

            s = SetINCLUDE("ALL_STAGES", 1, 1)
            retStr = retStr & s

            If SteelCodes(SteelCodeIndex).UseCustomGammaForSTLW = True Then
                retStr = retStr & vbCrLf
                retStr = retStr & "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " & SteelCodes(SteelCodeIndex).Name & vbCrLf
                retStr = retStr & "  EC3 gammaM0=" & SteelCodes(SteelCodeIndex).GammaM0 & " gammaM1=" & SteelCodes(SteelCodeIndex).GammaM1 & " gammaM2=" & SteelCodes(SteelCodeIndex).GammaM2 & vbCrLf
                retStr = retStr & vbCrLf
            End If
            ' As in the single beam file, IsMixedEffectiveLength is passed with its default value
            ' of False, and the check runs on the ALL_STAGES group.
            c = SetSteelCodeString(SteelCodeIndex, IsMixedEffectiveLength, False)
            s = SetCHECK(JobName, c, "ALL_STAGES")
            retStr = retStr & s

            SetMultipleBeamsSteelWorldFile = retStr

        End Function


    End Class

End Module
