' Builds text blocks for an external steel design program's input files (element definitions,
' section properties and stage-by-stage load actions) and reads its text output back. Section
' properties are divided by the project's length conversion factor, raised to the power that
' matches each property's dimension, before they are formatted. Load text is built one stage at a
' time into a single string, with "*" header lines. The wall driver writes the model (.STW) and
' action (.ACT) files, runs the executable through Shell when UseCaverEXE is set, and then reads
' the .ERT result lines back into the wall. The readers use VB file numbers opened with FileOpen
' and close them before returning; when parsing fails they return False instead of throwing.
Imports System.Math
Imports NORNETO.ModMain


Partial Module MOD_SteelWorld

    Partial Public Class SteelWorld


        ''' <summary>
        ''' Emits one action block per stage, numbered from 0 to the upper bound of SP.FX, so
        ''' SP.IsActive and SP.M need at least as many entries. The element name is SupDesignation,
        ''' an underscore and the stage index: "ST3" at stage 2 becomes "ST3_2". Inactive stages
        ''' still get a block, with zero loads.
        ''' </summary>
        Public Function PassSupportResultsToActFileAllStages(ByRef SP As Support, ByRef SPindex As Integer, ByRef THETA As Double, ByRef SupDesignation As String) As String
            Dim Axialload(1) As Double
            Dim BeamLoad(1) As Double
            Dim AxialDisp(1) As Double
            Dim Moment(1) As Double
            Dim Bending(1) As Double
            Dim shear(1) As Double
            Dim LO(1) As Double

            Dim i As Integer
            Dim STR As String
            Dim BIG_STR As String
            For i = 0 To SP.FX.GetUpperBound(0)
                BIG_STR = BIG_STR & "* STAGE " & i & " SUPPORT " & SPindex & " LOADS" & vbCrLf
                If SP.IsActive(i) = True Then
                    AxialLoad(0) = SP.FX(i)
                    ' Only the magnitude of the moment is passed on: an M of -12 becomes 12.
                    Moment(0) = Math.Abs(SP.M(i))
                    shear(0) = 0
                    BeamLoad(0) = 0
                    LO(0) = 0
                    ' The test for THETA is exact, so 89.999 leaves the values in place. With a
                    ' moment of 12 and the shear just set to 0, both are handed to SwapValues, the
                    ' same call used for the unbraced lengths of rotated struts.
                    If THETA = 90 Then
                        SwapValues(Moment(0), shear(0))
                    End If
                Else
                    AxialLoad(0) = 0
                    Moment(0) = 0
                    shear(0) = 0
                    BeamLoad(0) = 0
                    LO(0) = 0
                End If
                ' Both entries of each two-entry array carry the same axial, moment and shear
                ' values. Only entry 1 gets a free length, SP.Lfree rounded to three decimals.
                ' AxialDisp and Bending keep the zeros they were declared with.
                AxialLoad(1) = AxialLoad(0)
                Moment(1) = Moment(0)
                shear(1) = shear(0)
                BeamLoad(1) = 0
                LO(1) = Math.Round(SP.Lfree, 3)
                STR = SetElementAction(SupDesignation & "_" & i, 1, 1, AxialLoad, BeamLoad, AxialDisp, Bending, Moment, shear, LO)
                BIG_STR = BIG_STR & STR
            Next i
            PassSupportResultsToActFileAllStages = BIG_STR
        End Function

        ''' <summary>
        ''' Each property is divided by MyI.ConvLD raised to its dimension: lengths by CF, area by
        ''' CF^2, section moduli by CF^3, inertia and J by CF^4, and Cw by CF^6. With CF = 25.4, a D
        ''' of 254 gives d = 10 and an A of 6451.6 gives area = 10.
        ''' </summary>
        Public Function Set_BeamSection(ByVal SecName As String, ByRef STR As Strut, ByRef MyI As ProjectInformation) As String
            Dim CF As Double = MyI.ConvLD

            Dim BIG_STR As String
            If STR.IsPipe = False Then
                Dim STR_CBuck As String
                Dim d As Double = Math.Round(STR.D / CF, 4)
                Dim tw As Double = Math.Round(STR.tw / CF, 4)
                Dim tf As Double = Math.Round(STR.tf / CF, 4)
                Dim bftop As Double = Math.Round(STR.bf / CF, 4)
                ' k0 is the distance k beyond the web thickness. With k = 30, tw = 10 and CF = 10
                ' it is 2.
                Dim k0 As Double = Math.Round((STR.k - STR.tw) / CF, 4)
                Dim area As Double = Math.Round(STR.A / CF ^ 2, 9)
                Dim Ixx As Double = Math.Round(STR.Ixx / CF ^ 4, 9)
                Dim Iyy As Double = Math.Round(STR.Iyy / CF ^ 4, 9)
                Dim J As Double = Math.Round(STR.J / CF ^ 4, 9)
                Dim Sxx As Double = Math.Round(STR.Sxx / CF ^ 3, 9)
                Dim Syy As Double = Math.Round(STR.Syy / CF ^ 3, 9)
                Dim Zxx As Double = Math.Round(STR.Zxx / CF ^ 3, 9)
                Dim Zyy As Double = Math.Round(STR.Zyy / CF ^ 3, 9)
                ' Cw scales with the sixth power of length, so it keeps 15 decimals; fewer would
                ' round small converted values away.
                Dim cw_inch As Double = Math.Round(STR.Cw / CF ^ 6, 15)
                ' The same flange width and thickness are passed for both the top and the bottom
                ' flange, which describes a section with equal flanges.
                BIG_STR = SetSectionProperties(SecName, d, tw, bftop, tf, bftop, tf, k0, area, Ixx, Iyy, J, Sxx, Syy, Zxx, Zyy, cw_inch)
            Else
                Dim d As Double = Math.Round(STR.D / CF, 4)
                Dim tw As Double = Math.Round(STR.tw / CF, 4)
                Dim tf As Double = Math.Round(STR.tf / CF, 4)
                Dim bftop As Double = Math.Round(STR.bf / CF, 4)
                Dim k0 As Double = Math.Round((STR.tw - STR.k) / CF, 4)
                Dim tP As Double = Math.Round(STR.tP / CF, 4)
                Dim area As Double = Math.Round(STR.A / CF ^ 2, 5)
                ' In the pipe branch the moduli are passed across axes: STR.Sxx goes in as Syy,
                ' STR.Syy as Sx, STR.Zxx as Zy and STR.Zyy as Zxx. Ixx and Iyy keep their own
                ' axes.
                Dim Syy As Double = Math.Round(STR.Sxx / CF ^ 3, 8)
                Dim Zy As Double = Math.Round(STR.Zxx / CF ^ 3, 8)
                Dim Ixx As Double = Math.Round(STR.Ixx / CF ^ 4, 8)
                Dim Sx As Double = Math.Round(STR.Syy / CF ^ 3, 8)
                Dim Zxx As Double = Math.Round(STR.Zyy / CF ^ 3, 8)
                Dim Iyy As Double = Math.Round(STR.Iyy / CF ^ 4, 8)
                Dim J As Double = Math.Round(STR.J / CF ^ 4, 8)
                ' The pipe overload of SetSectionProperties gets only the depth, the wall
                ' thickness tP and the section constants, rounded to 5 or 8 decimals instead of 9.
                BIG_STR = SetSectionProperties(SecName, d, tP, area, Ixx, Iyy, J, Syy, Sx, Zy, Zxx)
            End If

            Set_BeamSection = BIG_STR

        End Function

        ''' <summary>
        ''' Works like the Strut overload, except that a non-pipe channel goes to
        ''' SetSectionPropertiesChannel. That call receives UseDoubleChannel and the fixed value
        ''' held in temp, and gets no flange duplicates or Cw.
        ''' </summary>
        Public Function Set_BeamSection(ByVal SecName As String, ByRef STR As SteelBeam, ByRef MyI As ProjectInformation, ByRef UseDoubleChannel As Boolean) As String
            Dim CF As Double = MyI.ConvLD

            Dim BIG_STR As String
            If STR.IsPipe = False Then
                Dim STR_CBuck As String
                Dim d As Double = Math.Round(STR.D / CF, 4)
                Dim tw As Double = Math.Round(STR.tw / CF, 4)
                Dim tf As Double = Math.Round(STR.tf / CF, 4)
                Dim bftop As Double = Math.Round(STR.bf / CF, 4)
                Dim k0 As Double = Math.Round((STR.k - STR.tw) / CF, 4)
                Dim area As Double = Math.Round(STR.A / CF ^ 2, 9)
                Dim Ixx As Double = Math.Round(STR.Ixx / CF ^ 4, 9)
                Dim Iyy As Double = Math.Round(STR.Iyy / CF ^ 4, 9)
                Dim J As Double = Math.Round(STR.J / CF ^ 4, 9)
                Dim Sxx As Double = Math.Round(STR.Sxx / CF ^ 3, 9)
                Dim Syy As Double = Math.Round(STR.Syy / CF ^ 3, 9)
                Dim Zxx As Double = Math.Round(STR.Zxx / CF ^ 3, 9)
                Dim Zyy As Double = Math.Round(STR.Zyy / CF ^ 3, 9)
                Dim cw_inch As Double = Math.Round(STR.Cw / CF ^ 6, 15)
                If STR.IsChannel = False Then
                    BIG_STR = SetSectionProperties(SecName, d, tw, bftop, tf, bftop, tf, k0, area, Ixx, Iyy, J, Sxx, Syy, Zxx, Zyy, cw_inch)
                Else

                    Dim temp As Double = 0.15
                    BIG_STR = SetSectionPropertiesChannel(SecName, d, tw, bftop, tf, k0, area, Ixx, Iyy, J, Sxx, Syy, Zxx, Zyy, UseDoubleChannel, temp)
                End If

            Else
                ' The pipe branch is the same as the pipe branch of the Strut overload, including
                ' the moduli passed across axes.
                Dim d As Double = Math.Round(STR.D / CF, 4)
                Dim tw As Double = Math.Round(STR.tw / CF, 4)
                Dim tf As Double = Math.Round(STR.tf / CF, 4)
                Dim bftop As Double = Math.Round(STR.bf / CF, 4)
                Dim k0 As Double = Math.Round((STR.tw - STR.k) / CF, 4)
                Dim tP As Double = Math.Round(STR.tP / CF, 4)
                Dim area As Double = Math.Round(STR.A / CF ^ 2, 5)
                Dim Syy As Double = Math.Round(STR.Sxx / CF ^ 3, 8)
                Dim Zy As Double = Math.Round(STR.Zxx / CF ^ 3, 8)
                Dim Ixx As Double = Math.Round(STR.Ixx / CF ^ 4, 8)
                Dim Sx As Double = Math.Round(STR.Syy / CF ^ 3, 8)
                Dim Zxx As Double = Math.Round(STR.Zyy / CF ^ 3, 8)
                Dim Iyy As Double = Math.Round(STR.Iyy / CF ^ 4, 8)
                Dim J As Double = Math.Round(STR.J / CF ^ 4, 8)
                BIG_STR = SetSectionProperties(SecName, d, tP, area, Ixx, Iyy, J, Syy, Sx, Zy, Zxx)
            End If

            Set_BeamSection = BIG_STR

        End Function

        ''' <summary>
        ''' Writes the element definition for one strut at stage MyN. The effective length factors
        ''' are unbraced lengths divided by SP.Lfree. Example: Lfree = 10, LuV = 5, LuH = 4, custom
        ''' lengths on, rotation 0 gives KX = 0.5, KY = 0.4 and KlGross = max(0.4, 0.5) = 0.5.
        ''' </summary>
        Public Function PassStrutToSteelWorld(ByVal SP As Support, ByRef iSP As Integer, ByRef STR As Strut, ByRef MyN As Integer, ByRef DES As String, ByRef SHAPENAME As String, ByRef MAT As String) As String
            Dim isSingle As Boolean = False
            Dim CheckLocalBuckling As Boolean = False
            Dim ShapeT As String = "H"
            Dim CF As Double
            Dim ETEXT As String
            Dim h As Integer
            Dim j As Integer

            Dim StrutShapeName As String = SHAPENAME

            Dim ULx As Double = SP.Lfree
            Dim kF As Double
            Dim ULy As Double = SP.Lfree
            Dim kR As Double
            Dim KX() As Double
            Dim KlGross() As Double
            Dim KY() As Double
            Dim Lag() As Double

            'last 12/26/2008
            kR = SP.Lfree

            ' Without custom unbraced lengths both directions use the free length, so every factor
            ' before the floor is 1.
            If SP.UseCustomUnbraced Then
                ULx = SP.LuV
                ULy = SP.LuH
            End If


            ' An exact rotation of 90 exchanges the vertical and horizontal unbraced lengths
            ' before the factors are formed.
            If STR.Rotation = 90 Then
                SwapValues(ULx, ULy)
            End If
            'Added rotation feauter on 12/26/2008
            '0 is about Y-Y
            kR = ULy


            ' Each factor array has a single entry, and both j loops run exactly once.
            ReDim KX(0 To 0)
            ReDim KlGross(0 To 0)
            ReDim KY(0 To 0)
            ReDim Lag(0 To 0)
            For j = 0 To 0
                Lag(j) = Math.Round(SP.Lfree, 3)
                Try
                    ' Dividing a Double by zero yields Infinity or NaN, not an exception. The
                    ' explicit throw routes a zero free length into the Catch, which sets all
                    ' three factors to 1.
                    If SP.Lfree = 0 Then Throw New DivideByZeroException()
                    KX(j) = Math.Round(ULx / SP.Lfree, 3)
                    KY(j) = Math.Round(ULy / SP.Lfree, 3)
                    KlGross(j) = Math.Round(kR / SP.Lfree, 3)
                    ' KlGross never goes below 0.5, so a horizontal unbraced length shorter than
                    ' half the free length is raised to that floor.
                    KlGross(j) = Math.Max(KlGross(j), 0.5) 'changed from 1/3 on 042312
                Catch ex As Exception
                    'incase its infinity or something
                    KX(j) = 1
                    KY(j) = 1
                    KlGross(j) = 1
                End Try
            Next j

            ETEXT = ETEXT & "* DEFINE STEEL STRUT ELEMENT FOR STRUT SUPPORT: " & iSP & ", Elev= " & Math.Round(SP.Z, 3) & vbCrLf
            'Now define the stage
            ETEXT = ETEXT & "* STAGE: " & MyN & vbCrLf
            For j = 0 To 0
                Dim STR_SelectTube As String = DES
                ' DES names the element and SHAPENAME the shape. The rounded free length in Lag is
                ' the element length, and the three factors follow it.
                ETEXT = ETEXT & SetElement(STR_SelectTube, StrutShapeName, MAT, False, Lag(j), 1, KX(j), KY(j), KlGross(j))

            Next j
            PassStrutToSteelWorld = ETEXT

        End Function

        ''' <summary>
        ''' Returns True whenever PurgeReadOutPutFile finishes without throwing, whatever it
        ''' returns. If the first open of file number 8 fails, the number is closed and the open
        ''' retried once; a second failure propagates to the caller.
        ''' </summary>
        Public Function ReadSteelWorldOutPutFile(ByRef tempFile As String, ByRef TS() As String) As Boolean
            Dim S_AllFile As String
            Dim tempS As String
            Dim g As Boolean
            Dim ErrorCheck As Boolean
            Try
                FileOpen(8, tempFile, OpenMode.Input)
            Catch ex As Exception
                FileClose(8)
                FileOpen(8, tempFile, OpenMode.Input)
            End Try
            g = False
            ' Lines are rejoined with vbCrLf whatever their original endings, so the page parser
            ' can rely on CRLF separators and on the text ending with one.
            Do Until EOF(8)
                tempS = LineInput(8)
                S_AllFile = S_AllFile & tempS & vbCrLf
            Loop
            Try
                ErrorCheck = PurgeReadOutPutFile(S_AllFile, TS)
                g = True
            Catch ex As Exception
            End Try
            Try
                FileClose(8)
            Catch ex As Exception
            End Try
            ReadSteelWorldOutPutFile = g
        End Function


        ''' <summary>
        ''' Returns the file's lines in TS, numbered from 0 and without line breaks, and returns
        ''' False on any exception. For lines "A" and "BC" the text is "A" CRLF "BC" CRLF and h = 1.
        ''' The split finds "A" at index 0 to 1 and "BC" at index 3 to 5. An empty file leaves h =
        ''' -1 and a zero-length TS, and still returns True.
        ''' </summary>
        Public Function ReadFileToStringArray(ByRef tempFile As String, ByRef TS() As String, ByVal FileN As Integer) As Boolean
            Dim S_AllFile As String
            Dim tempS As String
            Dim h As Integer
            Dim g As Boolean
            Dim ErrorCheck As Boolean
            g = False

            Try

                ' Closing first frees the number if an earlier failed read left it open; errors
                ' from this close are ignored.
                Try
                    FileClose(FileN)
                Catch ex As Exception

                End Try

                Try
                    FileOpen(FileN, tempFile, OpenMode.Input)
                Catch ex As Exception
                    FileClose(FileN)
                    FileOpen(FileN, tempFile, OpenMode.Input)
                End Try

                h = -1
                Do Until EOF(FileN)
                    tempS = LineInput(FileN)
                    S_AllFile = S_AllFile & tempS & vbCrLf
                    h = h + 1
                Loop
                ' h counts the lines read minus one, so TS gets exactly one entry per line.
                ReDim TS(0 To h)
                Dim kNextIDX As Integer
                Dim kPreviousIDX As Integer
                Dim j As Integer
                kPreviousIDX = 0
                kNextIDX = 0
                For j = 0 To h
                    kNextIDX = S_AllFile.IndexOf(vbCrLf, kPreviousIDX)

                    TS(j) = S_AllFile.Substring(kPreviousIDX, kNextIDX - kPreviousIDX)
                    ' Adding 2 skips the two-character CRLF, so the next search starts at the next
                    ' line.
                    kPreviousIDX = kNextIDX + 2
                Next j

                g = True
            Catch ex As Exception

            End Try
            Try
                FileClose(FileN)
            Catch ex As Exception

            End Try
            ReadFileToStringArray = g
            Exit Function

        End Function


        ''' <summary>
        ''' Collects every line of a paged report except page headers. Pages start with Chr(12).
        ''' From each form feed the next 15 line breaks are skipped, and the lines after them are
        ''' appended to TS until a line starting with Chr(12) restarts the skip. If no form feed
        ''' appears from index 3 on, IDX1 is -1 and the first IndexOf throws.
        ''' ReadSteelWorldOutPutFile catches that and returns False.
        ''' </summary>
        Public Function PurgeReadOutPutFile(ByRef S As String, ByRef TS() As String) As Boolean
            Dim EndN As Integer = S.Length
            Dim tempS As String
            Dim FirstIdx As Integer
            Dim IDX1 As Integer
            Dim PAGEIDX As Integer
            Dim PageLen As Integer
            Dim i As Integer
            Dim g As Boolean = False
            Dim tN As Integer
            tN = -1

            IDX1 = 1
            PAGEIDX = S.IndexOf(vbFormFeed, 3)
            IDX1 = PAGEIDX
            '1. Find the Chr(12)
Again:
            'Going to the next line as long as the first one will be moved in place
            For i = 0 To 14
                ' Running out of line breaks while skipping a header ends collection with what has
                ' been gathered so far.
                PAGEIDX = S.IndexOf(vbCrLf, IDX1)
                If PAGEIDX < 0 Then GoTo Paylast
                IDX1 = PAGEIDX + 2
            Next i


Lina:
            '2. First we try to find out if first character is a Chr(12)
            tempS = S.Substring(IDX1, 1)
            ' A line that starts with a form feed begins a new page. Going back to Again counts
            ' the 15 header line breaks from that form feed.
            If tempS = Chr(12) Then
                tempS = ""
                GoTo Again
            End If

            '3. Find out what happens next
            PAGEIDX = S.IndexOf(vbCrLf, IDX1)

            '4. Get the substring
            If PAGEIDX >= 0 Then
                '5. for now our only ending case, the first for lines of each page is continuation of data
                tN += 1
                ReDim Preserve TS(0 To tN)
                ' The stored line runs from IDX1 up to the break, without the CRLF.
                TS(tN) = S.Substring(IDX1, PAGEIDX - IDX1)
            End If

            ' Text from ReadSteelWorldOutPutFile always ends in CRLF. The last break found
            ' therefore puts IDX1 at EndN, which ends the scan here.
            IDX1 = PAGEIDX + 2
            If IDX1 > EndN - 1 Then
                GoTo Paylast
            End If
            GoTo Lina
Paylast:
            ' tN starts at -1, so True needs at least two collected lines; a single line returns
            ' False.
            If tN > 0 Then
                g = True
            End If
            PurgeReadOutPutFile = g

        End Function


        ''' <summary>
        ''' Reads nID + 1 integers that follow the first DIV_Char. Each is closed by the next
        ''' DIV_Char, and the last one by a space. Then two fixed-column numbers follow. With
        ''' DIV_Char "-", nID = 1 and S starting "E-3-7 ", j starts at 2, ID(0) = 3 and ID(1) = 7.
        ''' ID must hold at least nID + 1 entries. On failure False is returned, and any IDs already
        ''' parsed stay in ID.
        ''' </summary>
        Public Function AnalyzeSteelWorldResultString(ByRef DES As String, ByRef S As String, ByRef nID As Integer, ByRef ID() As Integer, ByRef RB As Double, ByRef RR As Double, ByRef DIV_Char As String) As Boolean
            Dim j As Integer
            Dim i As Integer
            Dim k As Integer
            Dim kNextDIV As Integer
            Dim g As Boolean = False
            Dim tempS As String

            Try

                'No need to have Idx from zero because ID() renumbers element
                j = S.IndexOf(DIV_Char, k) + 1
                For i = 0 To nID
                    If i < nID Then
                        kNextDIV = S.IndexOf(DIV_Char, j + 1)
                    Else
                        ' The last ID ends at the next space instead of at a delimiter.
                        kNextDIV = S.IndexOf(" ", j + 1)
                    End If

                    tempS = S.Substring(j, kNextDIV - j)
                    ID(i) = CInt(tempS)
                    'there is a problem here depending on the size of the number
                    j = kNextDIV + 1
                Next i
                ' RR comes from the six characters at index 70 and RB from the six at index 87.
                ' CDbl parses them with the current culture.
                tempS = S.Substring(70, 6)
                RR = CDbl(tempS)
                tempS = S.Substring(87, 6)
                RB = CDbl(tempS)
                g = True
            Catch ex As Exception

            End Try
            AnalyzeSteelWorldResultString = g

        End Function

        ''' <summary>
        ''' Runs one wall analysis in order. It builds the materials, deletes the old job files,
        ''' writes JobName.STW, writes JobName.ACT, runs the executable when UseCaverEXE is set, and
        ''' reads JobName.ERT back into the wall. tempDIR, JobName and the extension are joined
        ''' directly, so tempDIR must end with a separator.
        ''' </summary>
        Public Sub GenerateFiles_DesignSectionWallOneElementPerStage(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef MSTL() As StructuralMaterial, ByVal tempDIR As String, ByVal JobName As String, ByVal Windex As Integer, ByVal UseStageMultipliersB As Boolean, ByRef UserSoilCodeIndex1 As Integer)
            Dim tempS As String
            Dim MatList() As String
            Dim WI As Integer
            Dim tempD As Double
            Dim ResultLines() As String
            Dim BIG_STR As String
            Dim g As Boolean
            Dim iStage As Integer
            Dim iP As Integer
            Dim ExePath As String
            ' ExePath is ParentDirectory joined directly to the relative path, so ParentDirectory
            ' must end with a separator.
            Dim AppDir As String = ParentDirectory
            ExePath = AppDir & "stlw\steelw.exe"
            ' SetSteelMaterials fills MatList, which the model builder below receives.
            BIG_STR = SetSteelMaterials(MSTL, MatList, DS.ProjectInfo, True)
            Dim FileBase As String
            Dim UseMultipliers As Boolean
            Dim KeyCode As String
            Try
                ' File number 17 is closed first in case it was left open; it is then reused for
                ' both the .STW and the .ACT writes.
                FileClose(17)
            Catch ex As Exception
            End Try
            DeleteJobnameFiles(tempDIR, JobName)
            BIG_STR = SetOneWallOneElementSteelWorldFile(DS, DS_Index, Windex, tempDIR, "WL", MatList, MSTL, CStr(DS.MySteelCode), JobName)
            FileBase = tempDIR & JobName
            FileOpen(17, FileBase & ".STW", OpenMode.Output)
            PrintLine(17, BIG_STR)
            FileClose(17)
            UseMultipliers = False
            If UseStageMultipliersB Then
                ' Stage multipliers are used only when the caller asks for them and the selected
                ' steel code is LRFD.
                If SteelCodes(DS.MySteelCode).IsLRFD Then UseMultipliers = True
            End If
            BIG_STR = "* LOAD ACTION FILE FOR WALL WINDEX OF DESIGN SECTION No:" & DS_Index & ", Name:" & DS.Name & vbCrLf
            WI = Windex
            ' Loads are written only for a wall that WallUsesSteel accepts; otherwise the action
            ' file holds just a note line.
            g = WallUsesSteel(DS.MyWall(WI), tempD, tempS)
            If g Then
                BIG_STR = BIG_STR & PassWallActionToOneElementAllStages("WL" & WI, DS.MyWall(WI), UseMultipliers, DS)
            Else
                BIG_STR = BIG_STR & "* WALL " & WI & " DOES NOT HAVE A STEEL MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbCrLf
            End If
            FileOpen(17, FileBase & ".ACT", OpenMode.Output)
            PrintLine(17, BIG_STR)
            FileClose(17)
            KeyCode = "1234567890123456"
            ' Each of the three arguments is quoted so that paths with spaces survive: the
            ' executable, the file base without extension, and the key.
            tempS = """" & ExePath & """ """ & FileBase & """ """ & KeyCode & """"
            My.Computer.FileSystem.CurrentDirectory = tempDIR
            If UseCaverEXE Then
                BIG_STR = My.Computer.FileSystem.CurrentDirectory.ToString()
                ' With Wait set to True, Shell blocks until the program exits, so the .ERT read
                ' below sees its finished output.
                Shell(tempS, AppWinStyle.Hide, True)
            Else
                Try
                    Dim FileRoot As String = tempDIR & JobName
                    Dim BufferSize As String = "128"
                    If ShowDebugMsg Then
                        BIG_STR = "SteelWorld file for GenerateFiles_DesignSectionWallOneWallElementPerStage, dll: " & vbCrLf
                        BIG_STR &= FileRoot
                        MsgBox(BIG_STR, MsgBoxStyle.OkOnly, "Note: Debug Message")
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "ERROR: Error with Caver.Dll")
                    Exit Sub
                End Try
            End If

            ' If the .ERT file cannot be read, the wall is left unchanged.
            g = ReadFileToStringArray(FileBase & ".ERT", ResultLines, 218)
            If g Then
                ' Windex 0 reads against DS.Stages and Windex 1 against DS.StagesR. Any other
                ' Windex skips the ratio read but still reaches the capacity steps.
                If Windex = 0 Then
                    ReadRatioResults_WallOneElementAllStages(DS.MyWall(Windex), ResultLines, DS.ProjectInfo.UnitSystem, DS.Stages, True)
                ElseIf Windex = 1 Then
                    ReadRatioResults_WallOneElementAllStages(DS.MyWall(Windex), ResultLines, DS.ProjectInfo.UnitSystem, DS.StagesR, True)
                End If
                Try
                    If DS.MyWall(Windex).WallType = 1 Then
                        Dim Pvals(DS.MyWall(Windex).P.GetUpperBound(0)) As Double
                        For iStage = 0 To DS.Stages.GetUpperBound(0)
                            For iP = 0 To Pvals.GetUpperBound(0)
                                Pvals(iP) = DS.MyWall(Windex).P(iP, iStage)
                            Next iP
                        Next iStage
                    End If
                Catch ex As Exception
                End Try
                ' Capacities are divided only when stage multipliers went into the written
                ' actions. The pipe shear step runs whenever results were read.
                If UseMultipliers Then DivideWallCapsIfRequired(DS.MyWall(Windex), DS, SteelCodes(DS.MySteelCode), UserSoilCodeIndex1)
                DividePipeWallShearCapIfRequired(DS.MyWall(Windex))
            End If
            Try
                FileClose(112)
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' The multiplier for each stage starts at 1. It becomes FS_STR_Wall when multipliers are
        ''' on and the stage uses UseWallFS, and WallType 1 with a spacing other than 1 multiplies
        ''' it by 1/S. FS_STR_Wall = 1.5 with S = 2 gives 0.75. EN is True whenever either rule
        ''' applied.
        ''' </summary>
        Public Function PassWallActionToOneElementAllStages(ByRef Wdesignation As String, ByRef W As Wall, ByRef UseMultiplierB As Boolean, ByRef DS As DesignSection) As String
            Dim i As Integer
            Dim BIG_S As String
            Dim tempS As String
            Try
                ' Stages run along the second dimension of W.M, so DS.Stages needs at least N1 + 1
                ' entries.
                Dim N1 As Integer = W.M.GetUpperBound(1)

                Dim S_Multiply As Double = 1
                Dim EN As Boolean
                For i = 0 To N1
                    S_Multiply = 1
                    EN = False
                    If UseMultiplierB = True And DS.Stages(i).UseWallFS = True Then
                        S_Multiply = DS.Stages(i).FS_STR_Wall
                        EN = True
                    End If
                    ' The spacing test is exact, so an S of exactly 1.0 leaves the multiplier
                    ' unchanged.
                    If W.WallType = 1 And W.S <> 1.0 Then
                        'then we need to adjust it because our element is the total
                        ' 1 / S gives us linear footage
                        BIG_S = BIG_S & "* Multiplier adjusted for sheet pile wall spacing different than 1" & vbCrLf
                        EN = True
                        S_Multiply = S_Multiply * (1 / W.S)
                        BIG_S = BIG_S & "*Stage: " & i & " Results multiplied for sheet pile wall spacing different than 1, by M= " & Math.Round(S_Multiply, 5) & vbCrLf

                    End If
                    tempS = PassWallActionStageToOneElement(Wdesignation, i, W, EN, S_Multiply)
                    BIG_S = BIG_S & tempS
                Next i
                Exit Try

            Catch ex As Exception
                ' On any error all stage text built so far is replaced by one line naming the
                ' stage that failed.
                BIG_S = "*ERROR GENERATING ACTIONS ELEMENTS FOR " & Wdesignation & ", Stage No. " & i & vbCrLf
            End Try
            PassWallActionToOneElementAllStages = BIG_S
        End Function


    End Class

End Module
