' Reads a block-structured text results file from a wall and spring analysis and writes the values
' into a DesignSection. The values are wall node displacements, beam moments and shears, soil
' spring reactions and pressures, support forces and per-stage soil group totals.
' FILE_PAR_ResultsToDeep searches for a \NEWDATA marker, reads the block title and the header
' lines up to \START, and reduces the title to a fixed key. While doing so it pulls out the step,
' support or wall-element number. It then dispatches on that key and lets PAR_ToPARAM_upTo8_NEW
' read the data rows from the same file handle. The MIN/MAX displacement blocks set the node
' counts IEL and IELR and size the wall arrays, and later per-step beam and soil blocks write into
' those arrays. The soil group arrays gathered during the scan are turned into per-stage safety
' factors after the file is exhausted.
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections

Partial Module MOD_PARATIE


    ''' <summary>
    ''' MyU picks the displacement multiplier. DS is filled in place. TXT_Up receives progress
    ''' messages. nFILE is the open file number shared with every reader called here. The method
    ''' returns only after a read of the outer loop throws, so the caller must have the file open
    ''' and positioned before the result blocks.
    ''' </summary>
    Public Sub FILE_PAR_ResultsToDeep(ByVal MyU As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef TXT_Up As TextBox, ByRef nFILE As Integer)
        'Legge le incognite a partire dal file dei risultati
        'VERSIONE U: UNITA' DI MISURA
        'U=1 PIEDI
        'U=2 METRI
        Dim FF, FFF, aaa, aaaa, qFILE As String
        ' Fyp is the dump target for column slots that are not wanted (unused slots and the first
        ' column of history blocks), so its contents after any read carry no meaning.
        Dim CIx1(), ux(), ux_Slave(), Fyp(), Mf(), FsI1(), TfI1(), Fya(), Fyx(), Fyw(), Fix(), FsS1(), FsS2(), MxS1(), MxS2() As Double
        ' These per-stage soil group arrays are filled by the four SOIL ELEMENT GROUP blocks and
        ' read only after the loop, in the safety factor step; if a block is absent its array
        ' stays Nothing.
        Dim F0L(), R0L(), T0L(), X0L(), F0R(), R0R(), T0R(), X0R(), F1L(), R1L(), T1L(), X1L(), F1R(), R1R(), T1R(), X1R() As Double
        ' IEL and IELR keep their value across blocks: they are set by a displacement block and
        ' reused by later left and right wall blocks to size their buffers.
        Dim indiceR, i, j, j1, j11, j12, NN, NELS, NSEG, i1, i2, i3, IEL, IELR As Integer
        Dim iDS1 As Integer
        Dim iStrutSupport As Integer
        Dim iWallElement As Integer
        Dim nFileLen As Long
        Dim IsSlaveExisting As Boolean
        Dim iASK As Boolean = False
        Dim Moltiplicatorex As Double
        Dim dTmp, SignF, WallS As Double

        IsSlaveExisting = False
        ' The default is 1/ConvDX, but MyU 1 or 2 overrides it with 12 or 100; for example a
        ' displacement of 0.05 read with MyU=2 is stored as 5.0. Any other MyU keeps the
        ' ConvDX-based factor.
        Moltiplicatorex = 1 / DS.ProjectInfo.ConvDX 'in cm
        Select Case MyU
            Case 1
                Moltiplicatorex = 12
            Case 2
                Moltiplicatorex = 100
        End Select

        'I modelli per cui vengono letti i parametri hanno dimensioni in CM

        If (SlaveElementsExist(DS)) Then
            ' Decides the column layout of every displacement block: three columns with a slave
            ' displacement when true, two columns otherwise, and whether dxSlave arrays are
            ' allocated or cleared.
            IsSlaveExisting = True
        End If

        ' These hold the upper bound of each side's support name array, or -1 when that array was
        ' never filled.
        Dim StrIndexSupportL As Integer = -1
        Dim StrIndexSupportR As Integer = -1
        Dim StrIndexSupportT As Integer = -1
        ' Per side, PAR_DET_SUPPORTS fills four parallel arrays indexed by the support number read
        ' from a title: entry 2 gives the index into DS.Supports, entries 3 and 4 give the first
        ' stage and the end stage (exclusive) in which forces are copied.
        Dim iStrutSupportL1() As String
        Dim iStrutSupportL2() As Integer
        Dim iStrutSupportL3() As Integer
        Dim iStrutSupportL4() As Integer

        Dim iStrutSupportR1() As String
        Dim iStrutSupportR2() As Integer
        Dim iStrutSupportR3() As Integer
        Dim iStrutSupportR4() As Integer

        Dim iStrutSupportT1() As String
        Dim iStrutSupportT2() As Integer
        Dim iStrutSupportT3() As Integer
        Dim iStrutSupportT4() As Integer

        ' indiceR first carries the last stage index into PAR_DET_SUPPORTS; inside the loop it is
        ' reused as a character position.
        indiceR = DS.Stages.GetUpperBound(0)

        Try
            ' Side code 0 fills the L arrays used by the SPL support blocks; a failure leaves them
            ' Nothing and the count at -1.
            PAR_DET_SUPPORTS(DS.Supports, 0, iStrutSupportL1, iStrutSupportL2, iStrutSupportL3, iStrutSupportL4, indiceR)
        Catch ex As Exception
            StrIndexSupportL = -1
        End Try

        ' Right (side 1) and T (side -1) support arrays are built only when DS.MyWall has more
        ' than one entry; otherwise they stay Nothing.
        If (DS.MyWall.GetUpperBound(0) > 0) Then
            Try
                PAR_DET_SUPPORTS(DS.Supports, 1, iStrutSupportR1, iStrutSupportR2, iStrutSupportR3, iStrutSupportR4, indiceR)
            Catch ex As Exception
                StrIndexSupportR = -1
            End Try

            Try
                ' Side code -1 fills the T arrays that the SPB support and slab blocks use.
                PAR_DET_SUPPORTS(DS.Supports, -1, iStrutSupportT1, iStrutSupportT2, iStrutSupportT3, iStrutSupportT4, indiceR)
            Catch ex As Exception
                StrIndexSupportT = -1
            End Try
        End If

        Try
            ' GetUpperBound on an array that was never assigned throws, which is why each count
            ' falls back to -1 in its Catch.
            StrIndexSupportL = iStrutSupportL1.GetUpperBound(0)
        Catch ex As Exception
            StrIndexSupportL = -1
        End Try

        Try
            StrIndexSupportR = iStrutSupportR1.GetUpperBound(0)
        Catch ex As Exception
            StrIndexSupportR = -1
        End Try

        Try
            StrIndexSupportT = iStrutSupportT1.GetUpperBound(0)
        Catch ex As Exception
            StrIndexSupportT = -1
        End Try

        'legge le incognite dal file
        i = 0

        ' Outer scan: each pass reads one line and acts only if it opens a new data block; all
        ' other lines, including data rows of blocks with no matching case, are skipped here.
        Do
            Try
                ' This is the only exit of the scan: when the reader throws, taken as the end of
                ' the file, processing moves on to the post-loop steps.
                ReadFileLineAndResetN(qFILE, nFILE, i)
            Catch ex As Exception
                Exit Do
            End Try

            'individuazione dell'inizio linea
            indiceR = qFILE.IndexOf(vbCrLf, i)
            ' The line is cut at its first CRLF at or after position i, leaving the bare marker
            ' text for the comparison below.
            FF = qFILE.Substring(i, indiceR - i)

            ' Only "\NEWDATA" and "\NEWDATA ROTATED" start a block; both are handled identically.
            If FF = "\NEWDATA" Or FF = "\NEWDATA ROTATED" Then

            Else
                Continue Do
            End If

            'lettura della linea del titolo
            i = 0
            ' The line after the marker is the block title, read with i reset to 0.
            ReadFileLineAndResetN(FFF, nFILE, i)
            ' The last two characters (the line terminator) are dropped, then trailing blanks, so
            ' that a step number ends up in the final two characters the parsers below rely on.
            FFF = FFF.Substring(0, FFF.Length - 2)
            FFF = FFF.TrimEnd(" "c)
            aaa = ""
            iASK = False
            i = 0
            ' Header loop: reads lines until \START; any other header line is ignored except
            ' \NPOINTS.
            Do
                i = 0
                ReadFileLineAndResetN(FF, nFILE, i)

                indiceR = FF.IndexOf(vbCrLf, i)
                FF = FF.Substring(i, indiceR - i)

                If (FF.StartsWith("\NPOINTS ")) Then

                    ' NN is the text after the first blank; the kept leading blank does not stop
                    ' CInt, so "\NPOINTS 24" gives 24. NN keeps its previous value if a block has
                    ' no \NPOINTS line.
                    indiceR = FF.IndexOf(" ")
                    aaaa = FF.Substring(indiceR, FF.Length - indiceR)
                    NN = CInt(aaaa)

                ElseIf FF = "\START" Then
                    ' After \START the file is positioned at the first data row, which is where
                    ' PAR_ToPARAM_upTo8_NEW starts reading.
                    iASK = True
                    Exit Do
                End If

            Loop


            'SWITCH A seconda delle stringhe di selezione
            If FFF.StartsWith("\TITLE WALL Leftwall: DISPLACEMENTS AT STEP") Then
                ' The step number is read from the last two characters and turned zero-based: "AT
                ' STEP 7" gives " 7", then 7, then iDS1=6; "AT STEP 12" gives 11. Only two digits
                ' are read.
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                ' The title is replaced by its fixed prefix so the Select Case below can match it
                ' exactly, whatever step number followed.
                FFF = "\TITLE WALL Leftwall: DISPLACEMENTS AT STEP"

                'necessario per evitare fasi in eccesso
                If iDS1 > DS.Stages.GetUpperBound(0) Then
                    ' Only this title clamps the step to the last stage; the other per-step titles
                    ' use iDS1 as parsed.
                    iDS1 = DS.Stages.GetUpperBound(0)
                End If
            End If

            ' Same step parsing as above for the left beam block.
            If FFF.StartsWith("\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP"
            End If

            ' Same step parsing for the left beam block that the Leftwall_0 case handles.
            If FFF.StartsWith("\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_0 AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_0 AT STEP"
            End If

            ' For wall-element beam blocks both a step and an element number are parsed; for
            ' "...WEL_3 AT STEP 2" the element is 3 (text between "WEL_" and the next blank) and
            ' iDS1 is 1.
            If FFF.StartsWith("\TITLE WALL Leftwall: RESULTS FOR BEAMS WEL_") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")

                i2 = FFF.IndexOf("WEL_")
                i3 = FFF.IndexOf(" ", i2)
                iDS1 = CInt(aaaa)
                aaaa = FFF.Substring(i2 + 4, i3 - i2 - 4)
                iWallElement = CInt(aaaa)
                iDS1 = iDS1 - 1

                FFF = "\TITLE WALL Leftwall: RESULTS FOR BEAMS WEL_"
            End If

            ' Same as the WEL_ parsing, for right wall elements.
            If FFF.StartsWith("\TITLE WALL Rightwall: RESULTS FOR BEAMS WER_") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")

                i2 = FFF.IndexOf("WER_")
                i3 = FFF.IndexOf(" ", i2)
                iDS1 = CInt(aaaa)
                aaaa = FFF.Substring(i2 + 4, i3 - i2 - 4)
                iWallElement = CInt(aaaa)
                iDS1 = iDS1 - 1

                FFF = "\TITLE WALL Rightwall: RESULTS FOR BEAMS WER_"
            End If

            ' Step parsing for the left wall's left-side soil block.
            If FFF.StartsWith("\TITLE WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP"
            End If

            ' Step parsing for the left wall's right-side soil block.
            If FFF.StartsWith("\TITLE WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP"
            End If

            'QUESTI RIGUARDANO IL PUNTALE
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SUPPORT    SPL_") Then

                aaaa = "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"

                ' The support number is the text between the first underscore and the next blank,
                ' so "...SPL_4 ..." gives iStrutSupport 4. History blocks hold every stage, so
                ' iDS1 is left unchanged.
                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                FFF = "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"
            End If

            ' Anchor histories on the left are mapped to the SPL support key, so anchors and
            ' supports go through the same case and the same L arrays.
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR ANCHOR     SPL_") Then

                aaaa = "\\TITLE RESULT HISTORY FOR ANCHOR     SPL_"

                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                FFF = "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"
            End If

            ' Step parsing for the right wall displacement block.
            If FFF.StartsWith("\TITLE WALL Rightwall: DISPLACEMENTS AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Rightwall: DISPLACEMENTS AT STEP"
            End If

            ' Step parsing for the right wall beam block.
            If FFF.StartsWith("\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_BEAM AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_BEAM AT STEP"
            End If

            ' Step parsing for the Rightwall_0 beam block.
            If FFF.StartsWith("\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_0 AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_0 AT STEP"
            End If

            ' Step parsing for the right wall's left-side soil block.
            If FFF.StartsWith("\TITLE WALL Rightwall: RESULTS FOR SOIL 1_L AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_L AT STEP"
            End If

            ' Step parsing for the right wall's right-side soil block.
            If FFF.StartsWith("\TITLE WALL Rightwall: RESULTS FOR SOIL 1_R AT STEP") Then
                aaaa = FFF.Substring(FFF.Length - 2, 2)
                aaaa = aaaa.Replace(" ", "")
                iDS1 = CInt(aaaa)
                iDS1 = iDS1 - 1
                FFF = "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_R AT STEP"
            End If

            'QUESTI RIGUARDANO LA CONTROPARATIA
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SUPPORT    SPR_") Then

                aaaa = "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"

                ' Support number for right-side supports, parsed the same way as SPL.
                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                FFF = "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"
            End If

            'QUESTI RIGUARDANO LE BRACE
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SUPPORT    SPB_") Then

                aaaa = "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"

                ' Support number for SPB supports, which use the T arrays.
                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                FFF = "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"
            End If

            'QUESTI RIGUARDANO LE BRACE
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR STRUT SPB_") Then

                aaaa = "\TITLE RESULT HISTORY FOR STRUT SPB_"

                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                ' Strut histories are mapped to the SPB support key and share its case.
                FFF = "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"
            End If

            ' Slab histories keep their own key because their block has six columns, including
            ' shears and end moments.
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SLAB SPB_") Then

                aaaa = "\TITLE RESULT HISTORY FOR SLAB SPB_"

                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                FFF = "\TITLE RESULT HISTORY FOR SLAB SPB_"
            End If

            'QUESTI RIGUARDANO GLI ANCORAGGI
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR ANCHOR     SPR_") Then

                aaaa = "\\TITLE RESULT HISTORY FOR ANCHOR     SPR_"

                i1 = FFF.IndexOf("_", 0) + 1
                i2 = FFF.IndexOf(" ", i1)
                aaaa = FFF.Substring(i1, i2 - i1)

                iStrutSupport = CInt(aaaa)
                ' Right-side anchor histories are mapped to the SPR support key.
                FFF = "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"
            End If

            ' Soil group titles are cut to their prefix; no number is parsed because the rows run
            ' over stages.
            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_L") Then
                FFF = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_L"
            End If

            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_R") Then
                FFF = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_R"
            End If

            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_L") Then
                FFF = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_L"
            End If

            If FFF.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_R") Then
                FFF = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_R"
            End If

            'Procedura GET dei risultati

            Calc_Message = "Retrieving spring analysis results " & CStr(Math.Round(i * 100 / nFileLen, 1)) & " %" & ControlChars.CrLf
            ' The message shows the normalized key, so unmatched titles are visible in the
            ' progress text as well.
            Calc_Message = Calc_Message & "Stage: " & CStr(iDS1) & " Retrieving data from Soil spring solution" & FFF & ControlChars.CrLf

            ' Each message is put in front of the existing text, so the newest appears first and
            ' the text keeps growing; Refresh repaints the box at once while this loop keeps the
            ' thread busy.
            TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.CrLf

            TXT_Up.Refresh()

            ' Titles that match no case read no rows here; their data lines are then skipped by
            ' the outer loop while it looks for the next marker.
            Select Case FFF
                Case "\TITLE WALL Leftwall: MIN/MAX DISPLACEMENTS - ALL STEPS INCLUDED"
                    If (IsSlaveExisting = True) Then
                        ' With slaves three columns are read into CIx1, ux and ux_Slave; without
                        ' slaves two columns go to ux and CIx1, in that argument order.
                        PAR_ToPARAM_upTo8_NEW(CIx1, ux, ux_Slave, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE)
                    Else
                        PAR_ToPARAM_upTo8_NEW(ux, CIx1, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)
                    End If
                    ' IEL, the left wall node upper bound, is kept for the later left-wall beam
                    ' and soil blocks that size their buffers from it.
                    IEL = CIx1.GetUpperBound(0)
                    ' Arrays are resized only when the node count changes; ReDim without Preserve
                    ' clears every stored result of that wall for all stages.
                    Dim bResizeL As Boolean = (IEL <> DS.MyWall(0).EL.GetUpperBound(0))

                    If bResizeL Then
                        ReDim DS.MyWall(0).EL(IEL)
                    End If
                    ' Node elevations are copied from the file every time, whether or not a resize
                    ' happened.
                    For j = 0 To IEL
                        DS.MyWall(0).EL(j) = CIx1(j)
                    Next j

                    If bResizeL Then
                        ' Nd is updated only together with a resize, so an unchanged count leaves
                        ' the existing Nd in place.
                        DS.MyWall(0).Nd = IEL
                        ReDim DS.MyWall(0).MenvN(IEL), DS.MyWall(0).MenvP(IEL), DS.MyWall(0).Mcrack(IEL)
                        ' Per-node arrays get a second dimension running over all stages of
                        ' DS.Stages, indexed later by iDS1.
                        ReDim DS.MyWall(0).dx(IEL, DS.Stages.GetUpperBound(0))
                        If IsSlaveExisting = True Then
                            ReDim DS.MyWall(0).dxSlave(IEL, DS.Stages.GetUpperBound(0))
                        Else
                            ' Without slaves dxSlave is cleared so later code sees no slave
                            ' results.
                            DS.MyWall(0).dxSlave = Nothing
                        End If

                        ReDim DS.MyWall(0).M(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).VI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).VJ(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).SpLI(IEL)
                        ReDim DS.MyWall(0).SpLJ(IEL)
                        ReDim DS.MyWall(0).SpRI(IEL)
                        ReDim DS.MyWall(0).SpRJ(IEL)
                        ReDim DS.MyWall(0).SvL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SvR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SvTL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SvTR(IEL, DS.Stages.GetUpperBound(0))
                        'Modifica fatta su 06/08/2013
                        ReDim DS.MyWall(0).EQI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EQJ(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EQIw(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EQJw(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EI(IEL, DS.Stages.GetUpperBound(0))

                        'redim spring debug
                        Redim_WallSoilSprings(DS.MyWall(0), DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).WpresL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WpresR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).HTL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).HTR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).iHydL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).iHydR(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).QpresI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).QpresJ(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).TpresI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).TpresJ(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).P(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).PaxialCapCompressionGEO(IEL, DS.Stages.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(0).PaxialCapCompressionGEO_DES(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).PaxialCapTensionGEO(IEL, DS.Stages.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(0).PaxialCapTensionGEO_DES(IEL, DS.Stages.GetUpperBound(0))
                        ' These capacity and envelope arrays are per stage only, not per node.
                        ReDim DS.MyWall(0).PaxialBearingCap(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).PaxialBearingCap_DES(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).MultL(IEL, DS.Stages.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(0).MultR(IEL, DS.Stages.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(0).VultL(IEL, DS.Stages.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(0).VultR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EIeff(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).an(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).StressCheck(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).StressCheckV(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).StressCheckM(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).FIC(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).FIS(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).STRmaxMST(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).STRmaxVST(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).STRmaxST(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).Wnet(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WIL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WJL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WJ(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).DoNotUseBaseWall(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).FIC(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).FIS(IEL, DS.Stages.GetUpperBound(0))
                    End If

                    FF = FF

                Case "\TITLE WALL Leftwall: DISPLACEMENTS AT STEP"
                    If (IsSlaveExisting = True) Then
                        PAR_ToPARAM_upTo8_NEW(CIx1, ux, ux_Slave, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE)
                    Else
                        PAR_ToPARAM_upTo8_NEW(ux, CIx1, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)
                    End If

                    ' i3 is the node upper bound of the stored displacement array, compared with
                    ' the file's count below.
                    i3 = DS.MyWall(0).dx.GetUpperBound(0)

                    ' Resizes when either the elevation count or the displacement count from the
                    ' file differs from what the wall holds; this also recomputes IEL and Nd.
                    If CIx1.GetUpperBound(0) <> DS.MyWall(0).EL.GetUpperBound(0) Or ux.GetUpperBound(0) <> i3 Then
                        IEL = CIx1.GetUpperBound(0)
                        ReDim DS.MyWall(0).EL(IEL)
                        For j = 0 To IEL
                            DS.MyWall(0).EL(j) = CIx1(j)
                        Next j
                        DS.MyWall(0).Nd = IEL
                        ReDim DS.MyWall(0).MenvN(IEL), DS.MyWall(0).MenvP(IEL), DS.MyWall(0).Mcrack(IEL)
                        ReDim DS.MyWall(0).dx(IEL, DS.Stages.GetUpperBound(0))
                        If IsSlaveExisting = True Then
                            ReDim DS.MyWall(0).dxSlave(IEL, DS.Stages.GetUpperBound(0))
                        Else
                            DS.MyWall(0).dxSlave = Nothing
                        End If
                        ReDim DS.MyWall(0).M(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).VI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).VJ(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SpLI(IEL)
                        ReDim DS.MyWall(0).SpLJ(IEL)
                        ReDim DS.MyWall(0).SpRI(IEL)
                        ReDim DS.MyWall(0).SpRJ(IEL)
                        ReDim DS.MyWall(0).SvL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SvR(IEL, DS.Stages.GetUpperBound(0))

                        'Modifica fatta su 06/08/2013
                        ReDim DS.MyWall(0).EQI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EQJ(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EQIw(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EQJw(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SvTL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).SvTR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EI(IEL, DS.Stages.GetUpperBound(0))

                        'redim spring debug
                        Redim_WallSoilSprings(DS.MyWall(0), DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).WpresL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WpresR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).iHydL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).iHydR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).HTL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).HTR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).QpresI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).QpresJ(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).TpresI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).TpresJ(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).P(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).PaxialCapCompressionGEO(IEL, DS.Stages.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(0).PaxialCapCompressionGEO_DES(IEL, DS.Stages.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(0).PaxialCapTensionGEO(IEL, DS.Stages.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(0).PaxialCapTensionGEO_DES(IEL, DS.Stages.GetUpperBound(0))   '05/02/2014
                        ReDim DS.MyWall(0).PaxialBearingCap(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).PaxialBearingCap_DES(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).MultL(IEL, DS.Stages.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(0).MultR(IEL, DS.Stages.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(0).VultL(IEL, DS.Stages.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(0).VultR(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).EIeff(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).an(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).StressCheck(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).StressCheckV(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).StressCheckM(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).STRmaxMST(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).STRmaxVST(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).STRmaxST(DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).Wnet(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WIL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WJL(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WI(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).WJ(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).DoNotUseBaseWall(IEL, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(0).FIC(IEL, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(0).FIS(IEL, DS.Stages.GetUpperBound(0))

                    End If

                    FF = FF
                    ' Displacements are scaled and stored for the current step; the loop bound
                    ' comes from EL, so ux must have at least as many entries as the wall has
                    ' nodes.
                    For j = 0 To DS.MyWall(0).EL.GetUpperBound(0)
                        ux(j) *= Moltiplicatorex
                        DS.MyWall(0).dx(j, iDS1) = ux(j)
                    Next j

                    If (IsSlaveExisting = True) Then
                        ' dxSlave can still be Nothing when no resize allocated it, so it is
                        ' created on first use here.
                        If (DS.MyWall(0).dxSlave Is Nothing) Then
                            IEL = DS.MyWall(0).EL.GetUpperBound(0)
                            ReDim DS.MyWall(0).dxSlave(IEL, DS.Stages.GetUpperBound(0))
                        End If
                        For j = 0 To DS.MyWall(0).EL.GetUpperBound(0)
                            ux_Slave(j) *= Moltiplicatorex
                            DS.MyWall(0).dxSlave(j, iDS1) = ux_Slave(j)
                        Next j
                    End If
                    ' Marks the stage as having spring results.
                    DS.Stages(iDS1).SpringIsCalculated = True
                    FF = FF

                Case "\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP"

                    ' Buffers are sized from the point count of this block.
                    ReDim CIx1(NN - 1)
                    ReDim Mf(NN - 1)
                    ReDim FsI1(NN - 1)

                    i1 = IEL
                    PAR_ToPARAM_upTo8_NEW(CIx1, Mf, FsI1, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE)

                    FF = FF

                    i1 = CInt(NN / 2)

                    'Individuo il primo punto
                    j11 = Find_iAtEL(DS.MyWall(0), CIx1(0))
                    ' A negative lookup result is raised to 0, so the first point then lands on
                    ' the first node.
                    j11 = Math.Max(j11, 0)

                    'INVERSIONE
                    DS.MyWall(0).M(j11, iDS1) = -Mf(0) * DS.MyWall(0).S
                    ' The first point goes to the node found above with its sign reversed and
                    ' scaled by the wall's S; VI and VJ both take its shear.
                    DS.MyWall(0).VI(j11, iDS1) = -FsI1(0) * DS.MyWall(0).S
                    DS.MyWall(0).VJ(j11, iDS1) = -FsI1(0) * DS.MyWall(0).S

                    j1 = j11

                    ' Interior points come in pairs (j, j+1) that share one node. With NN=6 (upper
                    ' bound 5) the loop runs for j=1 and 3, filling nodes j11+1 and j11+2, and
                    ' point 5 goes to j11+3.
                    i1 = CIx1.GetUpperBound(0) - 2
                    For j = 1 To i1 Step 2

                        j1 = j1 + 1

                        ' Keeps whichever moment of the pair has the larger magnitude, the first
                        ' on a tie: Mf(j)=-12 and Mf(j+1)=8 give -12, stored as 12*S.
                        If Math.Abs(Mf(j)) >= Math.Abs(Mf(j + 1)) Then
                            If Mf(j) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        Else
                            If Mf(j + 1) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        End If

                        DS.MyWall(0).M(j1, iDS1) = -dTmp * DS.MyWall(0).S
                        ' VI takes the first shear of the pair and VJ the second, so both element
                        ' ends are kept.
                        DS.MyWall(0).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(0).S
                        DS.MyWall(0).VJ(j1, iDS1) = -FsI1(j + 1) * DS.MyWall(0).S
                    Next j

                    ' The last point fills the node after the last pair, with the same shear in VI
                    ' and VJ.
                    j = CIx1.GetUpperBound(0)
                    j1 = j1 + 1

                    DS.MyWall(0).M(j1, iDS1) = -Mf(j) * DS.MyWall(0).S
                    DS.MyWall(0).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(0).S
                    DS.MyWall(0).VJ(j1, iDS1) = -FsI1(j) * DS.MyWall(0).S

                    FF = FF

                Case "\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_0 AT STEP"

                    ' Buffers are sized from IEL, which a left displacement block must have set.
                    ReDim CIx1(IEL)
                    ReDim Mf(IEL)
                    ReDim FsI1(IEL)

                    ' NSEG, the UserBeams upper bound, is passed to the reader together with the
                    ' extra arguments used only by the two _0 beam cases.
                    NSEG = DS.MyWall(0).UserBeams.GetUpperBound(0)
                    PAR_ToPARAM_upTo8_NEW(CIx1, Mf, FsI1, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE, True, NSEG, 14)    'ridefinito in caso di trincee

                    FF = FF

                    'Individuo il primo punto
                    j11 = 0
                    ' The first point is placed at the node whose elevation equals Top exactly;
                    ' without an exact match it stays at node 0.
                    For j1 = 0 To DS.MyWall(0).EL.GetUpperBound(0)
                        If DS.MyWall(0).EL(j1) = DS.MyWall(0).Top Then
                            j11 = j1
                            Exit For
                        End If
                    Next j1

                    ' Same inversion, pairing and last-point rules as the Leftwall_BEAM case,
                    ' applied from node j11.
                    DS.MyWall(0).M(j11, iDS1) = -Mf(0) * DS.MyWall(0).S
                    DS.MyWall(0).VI(j11, iDS1) = -FsI1(0) * DS.MyWall(0).S
                    DS.MyWall(0).VJ(j11, iDS1) = -FsI1(0) * DS.MyWall(0).S

                    j1 = j11
                    i1 = CIx1.GetUpperBound(0) - 2
                    For j = 1 To i1 Step 2

                        j1 = j1 + 1

                        If Math.Abs(Mf(j)) >= Math.Abs(Mf(j + 1)) Then
                            If Mf(j) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        Else
                            If Mf(j + 1) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        End If

                        DS.MyWall(0).M(j1, iDS1) = -dTmp * DS.MyWall(0).S
                        DS.MyWall(0).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(0).S
                        DS.MyWall(0).VJ(j1, iDS1) = -FsI1(j + 1) * DS.MyWall(0).S
                    Next j

                    j = CIx1.GetUpperBound(0)
                    j1 = j1 + 1

                    DS.MyWall(0).M(j1, iDS1) = -Mf(j) * DS.MyWall(0).S
                    DS.MyWall(0).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(0).S
                    DS.MyWall(0).VJ(j1, iDS1) = -FsI1(j) * DS.MyWall(0).S

                    FF = FF

                Case "\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_0 AT STEP"  'In analogia rispetto al caso dei puntoni

                    ' Right wall counterpart of the Leftwall_0 case, sized from IELR and writing
                    ' into MyWall(1).
                    ReDim CIx1(IELR)
                    ReDim Mf(IELR)
                    ReDim FsI1(IELR)

                    NSEG = DS.MyWall(1).UserBeams.GetUpperBound(0)
                    PAR_ToPARAM_upTo8_NEW(CIx1, Mf, FsI1, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE, True, NSEG, 14)
                    FF = FF

                    'Individuo il primo punto
                    j12 = 0
                    ' Start node for the right wall is the exact match of its Top elevation, else
                    ' 0.
                    For j1 = 0 To DS.MyWall(1).EL.GetUpperBound(0)
                        If DS.MyWall(1).EL(j1) = DS.MyWall(1).Top Then
                            j12 = j1
                            Exit For
                        End If
                    Next j1

                    DS.MyWall(1).M(j12, iDS1) = -Mf(0) * DS.MyWall(1).S
                    DS.MyWall(1).VI(j12, iDS1) = -FsI1(0) * DS.MyWall(1).S
                    DS.MyWall(1).VJ(j12, iDS1) = -FsI1(0) * DS.MyWall(1).S

                    j1 = j12
                    i1 = CIx1.GetUpperBound(0) - 2
                    For j = 1 To i1 Step 2

                        j1 = j1 + 1

                        ' Same larger-magnitude rule for the pair's moment as on the left wall.
                        If Math.Abs(Mf(j)) >= Math.Abs(Mf(j + 1)) Then
                            If Mf(j) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        Else
                            If Mf(j + 1) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        End If
                        DS.MyWall(1).M(j1, iDS1) = -dTmp * DS.MyWall(1).S
                        DS.MyWall(1).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(1).S
                        DS.MyWall(1).VJ(j1, iDS1) = -FsI1(j + 1) * DS.MyWall(1).S
                    Next j

                    j = CIx1.GetUpperBound(0)
                    j1 = j1 + 1
                    DS.MyWall(1).M(j1, iDS1) = -Mf(j) * DS.MyWall(1).S
                    DS.MyWall(1).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(1).S
                    DS.MyWall(1).VJ(j1, iDS1) = -FsI1(j) * DS.MyWall(1).S

                    FF = FF

                Case "\TITLE WALL Leftwall: RESULTS FOR BEAMS WEL_"

                    ' Wall-element blocks are sized from NN and their rows are handed to the
                    ' element object instead of the wall arrays.
                    NSEG = NN - 1
                    ReDim CIx1(NSEG)
                    ReDim Mf(NSEG)
                    ReDim TfI1(NSEG)
                    ReDim FsI1(NSEG)
                    PAR_ToPARAM_upTo8_NEW(CIx1, Mf, FsI1, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, True, False, False, False, False, 3, nFILE)
                    NSEG = DS.Stages.GetUpperBound(0)
                    ' The element's results are reset only at the first step, so the step 1 block
                    ' must come before the others of the same element. CInt rounds half to even:
                    ' NN=7 gives 4, NN=6 gives 3.
                    If iDS1 = 0 Then
                        i1 = CInt(NN / 2)
                        DS.WallElements(iWallElement).ResetResultElements(i1, NSEG)
                    End If
                    ' The element stores this step's elevations, moments and shears itself.
                    DS.WallElements(iWallElement).PassParatieResults(iDS1, CIx1, Mf, FsI1)

                Case "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP"
                    'Sistemare le dimensioni dei vettori
                    ReDim CIx1(IEL)
                    ReDim Fya(IEL)
                    ReDim Fyx(IEL)
                    ReDim Fyw(IEL)

                    ' Four columns are read: elevation, then the three values stored below.
                    PAR_ToPARAM_upTo8_NEW(CIx1, Fya, Fyx, Fyw, Fyp, Fyp, Fyp, Fyp, True, True, True, True, False, False, False, False, 4, nFILE)

                    ' For each node the same reaction goes to both spring ends, and the two
                    ' pressures are also summed: Fya=30 and Fyw=10 give SvTL=40. Node indexes
                    ' follow CIx1, so the wall arrays must already be at least that size.
                    For j = 0 To CIx1.GetUpperBound(0)
                        DS.MyWall(0).SpLI(j).R(iDS1) = Fyx(j)
                        DS.MyWall(0).SpLJ(j).R(iDS1) = Fyx(j)
                        DS.MyWall(0).SvL(j, iDS1) = Fya(j)
                        DS.MyWall(0).WpresL(j, iDS1) = Fyw(j)
                        DS.MyWall(0).SvTL(j, iDS1) = Fyw(j) + Fya(j)
                    Next j

                Case "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP"
                    'Sistemare le dimensioni dei vettori
                    ReDim CIx1(IEL)
                    ReDim Fya(IEL)
                    ReDim Fyx(IEL)
                    ReDim Fyw(IEL)

                    PAR_ToPARAM_upTo8_NEW(CIx1, Fya, Fyx, Fyw, Fyp, Fyp, Fyp, Fyp, True, True, True, True, False, False, False, False, 4, nFILE)

                    ' Same storage as the 0_L case but into the right-side spring and pressure
                    ' arrays of the left wall.
                    For j = 0 To CIx1.GetUpperBound(0)
                        DS.MyWall(0).SpRI(j).R(iDS1) = Fyx(j)
                        DS.MyWall(0).SpRJ(j).R(iDS1) = Fyx(j)
                        DS.MyWall(0).SvR(j, iDS1) = Fya(j)
                        DS.MyWall(0).WpresR(j, iDS1) = Fyw(j)
                        DS.MyWall(0).SvTR(j, iDS1) = Fyw(j) + Fya(j)
                    Next j

                Case "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"  'LEGGE LE FORZE ESTERNE

                    ' History buffers hold one value per stage of DS.Stages.
                    ReDim Fix(DS.Stages.GetUpperBound(0))
                    ReDim Fyp(DS.Stages.GetUpperBound(0))

                    ' Column 1 is discarded into Fyp; column 2, the force history, goes into Fix.
                    PAR_ToPARAM_upTo8_NEW(Fyp, Fix, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)

                    j = j
                    For j = 0 To Fix.GetUpperBound(0)
                        ' Forces are copied only for stages from L3 (inclusive) to L4 (exclusive)
                        ' of this support; other stages of the support stay as they were.
                        If (iStrutSupportL3(iStrutSupport) <= j And iStrutSupportL4(iStrutSupport) > j) Then

                            ' The force is scaled by the support's S, then the sign is set by
                            ' Type: types 1, 2, 3 and 5 are reversed, while type 0 and any other
                            ' type keep the file sign. Fix=50, S=2.5, Type=1 gives Fx=-125.
                            DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j) = Fix(j) * DS.Supports(iStrutSupportL2(iStrutSupport)).S

                            If (DS.Supports(iStrutSupportL2(iStrutSupport)).Type = 0) Then
                                DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j) *= 1
                            End If
                            If (DS.Supports(iStrutSupportL2(iStrutSupport)).Type = 1) Then
                                dTmp = -1
                                DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j) *= dTmp
                            End If
                            If (DS.Supports(iStrutSupportL2(iStrutSupport)).Type = 3) Then
                                DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j) *= -1
                            End If
                            If (DS.Supports(iStrutSupportL2(iStrutSupport)).Type = 2) Then
                                dTmp = -1
                                DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j) *= Math.Round(dTmp, 3)
                            End If
                            If (DS.Supports(iStrutSupportL2(iStrutSupport)).Type = 5) Then
                                DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j) *= -1
                            End If

                            ' For these supports FxEND is zero and FxST takes the final signed
                            ' force.
                            DS.Supports(iStrutSupportL2(iStrutSupport)).FxEND(j) = 0

                            DS.Supports(iStrutSupportL2(iStrutSupport)).FxST(j) = DS.Supports(iStrutSupportL2(iStrutSupport)).Fx(j)

                        End If
                    Next j
                    j = j

                Case "\TITLE WALL Rightwall: MIN/MAX DISPLACEMENTS - ALL STEPS INCLUDED"    'SCRIVE SPOSTAMENTI

                    If (IsSlaveExisting = True) Then
                        PAR_ToPARAM_upTo8_NEW(CIx1, ux, ux_Slave, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE)
                    Else
                        PAR_ToPARAM_upTo8_NEW(ux, CIx1, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)
                    End If

                    ' IELR, the right wall node upper bound, is kept for later right-wall beam and
                    ' soil blocks.
                    IELR = CIx1.GetUpperBound(0)
                    Dim bResizeR As Boolean = (IELR <> DS.MyWall(1).EL.GetUpperBound(0))
                    If bResizeR Then
                        ReDim DS.MyWall(1).EL(IELR)
                    End If

                    ' Unlike the left wall case, elevations and Nd are updated here whether or not
                    ' a resize happens.
                    For j = 0 To IELR
                        DS.MyWall(1).EL(j) = CIx1(j)
                    Next j
                    DS.MyWall(1).Nd = IELR
                    If bResizeR Then

                        ReDim DS.MyWall(1).MenvN(IELR), DS.MyWall(1).MenvP(IELR), DS.MyWall(1).Mcrack(IELR)
                        ' The right wall's per-stage dimensions mainly come from DS.StagesR.
                        ReDim DS.MyWall(1).dx(IELR, DS.StagesR.GetUpperBound(0))
                        If IsSlaveExisting = True Then
                            ReDim DS.MyWall(1).dxSlave(IELR, DS.StagesR.GetUpperBound(0))
                        Else
                            DS.MyWall(1).dxSlave = Nothing
                        End If

                        ReDim DS.MyWall(1).M(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).VI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).VJ(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SpLI(IELR)
                        ReDim DS.MyWall(1).SpLJ(IELR)
                        ReDim DS.MyWall(1).SpRI(IELR)
                        ReDim DS.MyWall(1).SpRJ(IELR)
                        ReDim DS.MyWall(1).SvL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SvR(IELR, DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).SvTL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SvTR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EI(IELR, DS.StagesR.GetUpperBound(0))

                        'redim spring debug
                        Redim_WallSoilSprings(DS.MyWall(1), DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).WpresL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).WpresR(IELR, DS.StagesR.GetUpperBound(0))
                        'correzione per la verifica snervamento di paratia
                        ReDim DS.MyWall(1).iHydL(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).iHydR(IELR, DS.Stages.GetUpperBound(0))

                        'Modifica fatta su 06/08/2013
                        ReDim DS.MyWall(1).EQI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EQJ(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EQIw(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).EQJw(IELR, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(1).HTL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).HTR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).QpresI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).QpresJ(IELR, DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).TpresI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).TpresJ(IELR, DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).P(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).PaxialCapCompressionGEO(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialCapCompressionGEO_DES(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialCapTensionGEO(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialCapTensionGEO_DES(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialBearingCap(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).PaxialBearingCap_DES(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).MultL(IELR, DS.StagesR.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(1).MultR(IELR, DS.StagesR.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(1).VultL(IELR, DS.StagesR.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(1).VultR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EIeff(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).an(IELR, DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).StressCheck(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).StressCheckV(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).StressCheckM(IELR, DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).STRmaxMST(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).STRmaxVST(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).STRmaxST(DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).Wnet(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WIL(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WJL(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WI(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WJ(IELR, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(1).DoNotUseBaseWall(IELR, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(1).FIC(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).FIS(IELR, DS.Stages.GetUpperBound(0))
                    End If

                    FF = FF

                Case "\TITLE WALL Rightwall: DISPLACEMENTS AT STEP"    'SCRIVE SPOSTAMENTI

                    If (IsSlaveExisting = True) Then
                        PAR_ToPARAM_upTo8_NEW(CIx1, ux, ux_Slave, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE)
                    Else
                        PAR_ToPARAM_upTo8_NEW(ux, CIx1, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)
                    End If

                    ' Compares the file's displacement count with the stored displacement node
                    ' count.
                    i3 = ux.GetUpperBound(0)

                    ' A change in either count resizes every right wall array and recomputes IELR
                    ' and Nd.
                    If CIx1.GetUpperBound(0) <> DS.MyWall(1).EL.GetUpperBound(0) Or i3 <> DS.MyWall(1).dx.GetUpperBound(0) Then
                        IELR = CIx1.GetUpperBound(0)
                        ReDim DS.MyWall(1).EL(IELR)
                        For j = 0 To IELR
                            DS.MyWall(1).EL(j) = CIx1(j)
                        Next j
                        DS.MyWall(1).Nd = IELR
                        ReDim DS.MyWall(1).MenvN(IELR), DS.MyWall(1).MenvP(IELR), DS.MyWall(1).Mcrack(IELR)
                        ReDim DS.MyWall(1).dx(IELR, DS.StagesR.GetUpperBound(0))
                        If IsSlaveExisting = True Then
                            ReDim DS.MyWall(1).dxSlave(IELR, DS.StagesR.GetUpperBound(0))
                        Else
                            DS.MyWall(1).dxSlave = Nothing
                        End If

                        ReDim DS.MyWall(1).M(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).VI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).VJ(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SpLI(IELR)
                        ReDim DS.MyWall(1).SpLJ(IELR)
                        ReDim DS.MyWall(1).SpRI(IELR)
                        ReDim DS.MyWall(1).SpRJ(IELR)
                        ReDim DS.MyWall(1).SvL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SvR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SvTL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).SvTR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EI(IELR, DS.StagesR.GetUpperBound(0))

                        'redim spring debug
                        Redim_WallSoilSprings(DS.MyWall(1), DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).WpresL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).WpresR(IELR, DS.StagesR.GetUpperBound(0))
                        'correzione per la verifica snervamento di paratia
                        ReDim DS.MyWall(1).iHydL(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).iHydR(IELR, DS.Stages.GetUpperBound(0))

                        'Modifica fatta su 06/08/2013
                        ReDim DS.MyWall(1).EQI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EQJ(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EQIw(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).EQJw(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).HTL(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).HTR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).QpresI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).QpresJ(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).TpresI(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).TpresJ(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).P(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).PaxialCapCompressionGEO(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialCapCompressionGEO_DES(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialCapTensionGEO(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialCapTensionGEO_DES(IELR, DS.StagesR.GetUpperBound(0))  '05/02/2014
                        ReDim DS.MyWall(1).PaxialBearingCap(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).PaxialBearingCap_DES(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).MultL(IELR, DS.StagesR.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(1).MultR(IELR, DS.StagesR.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(1).VultL(IELR, DS.StagesR.GetUpperBound(0))  '04/02/2014
                        ReDim DS.MyWall(1).VultR(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).EIeff(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).an(IELR, DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).StressCheck(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).StressCheckV(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).StressCheckM(IELR, DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).FIC(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).FIS(IELR, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(1).STRmaxMST(DS.StagesR.GetUpperBound(0))
                        ReDim DS.MyWall(1).STRmaxVST(DS.StagesR.GetUpperBound(0))

                        ReDim DS.MyWall(1).Wnet(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WIL(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WJL(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WI(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).WJ(IELR, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(1).DoNotUseBaseWall(IELR, DS.Stages.GetUpperBound(0))

                        ReDim DS.MyWall(1).FIC(IELR, DS.Stages.GetUpperBound(0))
                        ReDim DS.MyWall(1).FIS(IELR, DS.Stages.GetUpperBound(0))
                    End If

                    FF = FF

                    ' Scaled right wall displacements are stored for the current step, bounded by
                    ' the wall's EL.
                    For j = 0 To DS.MyWall(1).EL.GetUpperBound(0)
                        ux(j) *= Moltiplicatorex
                        DS.MyWall(1).dx(j, iDS1) = ux(j)
                    Next j
                    'Salvataggio spostamenti slave
                    If (IsSlaveExisting = True) Then
                        ' dxSlave is created on first use when no resize has allocated it.
                        If (DS.MyWall(1).dxSlave Is Nothing) Then
                            IELR = DS.MyWall(1).EL.GetUpperBound(0)
                            ReDim DS.MyWall(1).dxSlave(IELR, DS.Stages.GetUpperBound(0))
                        End If
                        For j = 0 To DS.MyWall(1).EL.GetUpperBound(0)
                            ux_Slave(j) *= Moltiplicatorex
                            DS.MyWall(1).dxSlave(j, iDS1) = ux_Slave(j)
                        Next j
                    End If
                    ' The stage flag is set on DS.StagesR for the right wall.
                    DS.StagesR(iDS1).SpringIsCalculated = True
                    FF = FF

                Case "\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_BEAM AT STEP"

                    ReDim CIx1(NN - 1)
                    ReDim Mf(NN - 1)
                    ReDim FsI1(NN - 1)

                    PAR_ToPARAM_upTo8_NEW(CIx1, Mf, FsI1, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, False, False, False, False, False, 3, nFILE)

                    FF = FF

                    i1 = CInt(NN / 2)

                    'Individuo il primo punto
                    j12 = Find_iAtEL(DS.MyWall(1), DS.MyWall(1).Top)
                    ' The start node comes from the wall's Top elevation, raised to 0 if the
                    ' lookup is negative.
                    j12 = Math.Max(j12, 0)

                    DS.MyWall(1).M(j12, iDS1) = -Mf(0) * DS.MyWall(1).S
                    DS.MyWall(1).VI(j12, iDS1) = -FsI1(0) * DS.MyWall(1).S
                    DS.MyWall(1).VJ(j12, iDS1) = -FsI1(0) * DS.MyWall(1).S

                    j1 = j12
                    i1 = CIx1.GetUpperBound(0) - 2
                    For j = 1 To i1 Step 2

                        j1 = j1 + 1

                        'Prendere il massimo tra i due momenti
                        If Math.Abs(Mf(j)) >= Math.Abs(Mf(j + 1)) Then
                            If Mf(j) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        Else
                            If Mf(j + 1) <= 0 Then
                                dTmp = Math.Min(Mf(j), Mf(j + 1))
                            Else
                                dTmp = Math.Max(Mf(j), Mf(j + 1))
                            End If
                        End If

                        DS.MyWall(1).M(j1, iDS1) = -dTmp * DS.MyWall(1).S
                        DS.MyWall(1).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(1).S
                        DS.MyWall(1).VJ(j1, iDS1) = -FsI1(j + 1) * DS.MyWall(1).S
                    Next j

                    j1 = j1 + 1
                    j = CIx1.GetUpperBound(0)
                    ' The last node index is capped at the wall's last node; if it is 0, the last
                    ' row of M is used instead.
                    j1 = Math.Min(j1, DS.MyWall(1).EL.GetUpperBound(0))
                    If j1 = 0 Then j1 = DS.MyWall(1).M.GetUpperBound(0)

                    DS.MyWall(1).M(j1, iDS1) = -Mf(j) * DS.MyWall(1).S
                    DS.MyWall(1).VI(j1, iDS1) = -FsI1(j) * DS.MyWall(1).S
                    DS.MyWall(1).VJ(j1, iDS1) = -FsI1(j) * DS.MyWall(1).S

                    FF = FF

                ' Right wall soil blocks are sized from IELR and stored like the left wall ones.
                Case "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_L AT STEP"
                    'Sistemare le dimensioni dei vettori
                    ReDim CIx1(IELR)
                    ReDim Fya(IELR)
                    ReDim Fyx(IELR)
                    ReDim Fyw(IELR)

                    PAR_ToPARAM_upTo8_NEW(CIx1, Fya, Fyx, Fyw, Fyp, Fyp, Fyp, Fyp, True, True, True, True, False, False, False, False, 4, nFILE)

                    For j = 0 To CIx1.GetUpperBound(0)
                        DS.MyWall(1).SpLI(j).R(iDS1) = Fyx(j)
                        DS.MyWall(1).SpLJ(j).R(iDS1) = Fyx(j)
                        DS.MyWall(1).SvL(j, iDS1) = Fya(j)
                        DS.MyWall(1).WpresL(j, iDS1) = Fyw(j)
                        DS.MyWall(1).SvTL(j, iDS1) = Fyw(j) + Fya(j)
                    Next j

                Case "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_R AT STEP"
                    'Sistemare le dimensioni dei vettori
                    ReDim CIx1(IELR)
                    ReDim Fya(IELR)
                    ReDim Fyx(IELR)
                    ReDim Fyw(IELR)

                    PAR_ToPARAM_upTo8_NEW(CIx1, Fya, Fyx, Fyw, Fyp, Fyp, Fyp, Fyp, True, True, True, True, False, False, False, False, 4, nFILE)

                    For j = 0 To CIx1.GetUpperBound(0)
                        DS.MyWall(1).SpRI(j).R(iDS1) = Fyx(j)
                        DS.MyWall(1).SpRJ(j).R(iDS1) = Fyx(j)
                        DS.MyWall(1).SvR(j, iDS1) = Fya(j)
                        DS.MyWall(1).WpresR(j, iDS1) = Fyw(j)
                        DS.MyWall(1).SvTR(j, iDS1) = Fyw(j) + Fya(j)
                    Next j

                Case "\TITLE RESULT HISTORY FOR SUPPORT    SPR_" 'controparatie

                    ' Right-side support histories are sized from DS.StagesR.
                    ReDim Fix(DS.StagesR.GetUpperBound(0))
                    ReDim Fyp(DS.StagesR.GetUpperBound(0))

                    PAR_ToPARAM_upTo8_NEW(Fyp, Fix, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)

                    For j = 0 To Fix.GetUpperBound(0)
                        ' The stage window comes from the R arrays of this support.
                        If (iStrutSupportR3(iStrutSupport) <= j And iStrutSupportR4(iStrutSupport) > j) Then

                            ' Here the sign is reversed on Fix before scaling for types 1, 2, 3
                            ' and 5; FxEND is zero and FxST copies Fx, as for SPL.
                            If (DS.Supports(iStrutSupportR2(iStrutSupport)).Type = 1) Then
                                Fix(j) *= -1
                            End If
                            If (DS.Supports(iStrutSupportR2(iStrutSupport)).Type = 3) Then
                                Fix(j) *= -1
                            End If
                            If (DS.Supports(iStrutSupportR2(iStrutSupport)).Type = 2) Then
                                Fix(j) *= -1
                            End If
                            If (DS.Supports(iStrutSupportR2(iStrutSupport)).Type = 5) Then
                                Fix(j) *= -1
                            End If
                            DS.Supports(iStrutSupportR2(iStrutSupport)).Fx(j) = Fix(j) * DS.Supports(iStrutSupportR2(iStrutSupport)).S

                            DS.Supports(iStrutSupportR2(iStrutSupport)).FxEND(j) = 0

                            DS.Supports(iStrutSupportR2(iStrutSupport)).FxST(j) = DS.Supports(iStrutSupportR2(iStrutSupport)).Fx(j)

                        End If
                    Next j

                Case "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"  'Bracing

                    ReDim Fix(DS.StagesR.GetUpperBound(0))
                    ReDim Fyp(DS.StagesR.GetUpperBound(0))

                    PAR_ToPARAM_upTo8_NEW(Fyp, Fix, Fyp, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, False, False, False, False, False, False, 2, nFILE)

                    For j = 0 To Fix.GetUpperBound(0)
                        ' Bracing supports use the T arrays for the stage window and the
                        ' DS.Supports index.
                        If (iStrutSupportT3(iStrutSupport) <= j And iStrutSupportT4(iStrutSupport) > j) Then
                            SignF = 1
                            ' Type 0 keeps the sign, types 1 and 3 reverse it, and any other type
                            ' keeps SignF at 1.
                            Select Case DS.Supports(iStrutSupportT2(iStrutSupport)).Type
                                Case 0
                                    SignF = 1
                                Case 1
                                    SignF = -1
                                Case 3
                                    SignF = -1
                            End Select

                            DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j) = SignF * Fix(j) * DS.Supports(iStrutSupportT2(iStrutSupport)).S

                            ' For bracing, FxEND, FxST and Fx all hold the same signed force.
                            DS.Supports(iStrutSupportT2(iStrutSupport)).FxEND(j) = DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j)

                            DS.Supports(iStrutSupportT2(iStrutSupport)).FxST(j) = DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j)

                        End If
                    Next j

                Case "\TITLE RESULT HISTORY FOR SLAB SPB_"  'Bracing

                    ReDim Fix(DS.StagesR.GetUpperBound(0))
                    ReDim FsS1(DS.StagesR.GetUpperBound(0))
                    ReDim FsS2(DS.StagesR.GetUpperBound(0))
                    ReDim MxS1(DS.StagesR.GetUpperBound(0))
                    ReDim MxS2(DS.StagesR.GetUpperBound(0))
                    ReDim Fyp(DS.StagesR.GetUpperBound(0))

                    ' Six columns are read: the first discarded, then two shears, two moments and
                    ' the axial force.
                    PAR_ToPARAM_upTo8_NEW(Fyp, FsS1, FsS2, MxS1, MxS2, Fix, Fyp, Fyp, True, True, True, True, True, True, False, False, 6, nFILE)

                    j = j
                    For j = 0 To Fix.GetUpperBound(0)
                        If (iStrutSupportT3(iStrutSupport) <= j And iStrutSupportT4(iStrutSupport) > j) Then

                            ' The force is scaled by S and stored in FxEND, then FxST and Fx both
                            ' take its negation: Fix=20 and S=1 give FxEND=20 and FxST=Fx=-20.
                            DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j) = Fix(j) * DS.Supports(iStrutSupportT2(iStrutSupport)).S

                            DS.Supports(iStrutSupportT2(iStrutSupport)).FxEND(j) = DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j)

                            DS.Supports(iStrutSupportT2(iStrutSupport)).FxST(j) = -DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j)
                            DS.Supports(iStrutSupportT2(iStrutSupport)).Fx(j) *= -1

                            DS.Supports(iStrutSupportT2(iStrutSupport)).VL(j) = FsS1(j) * DS.Supports(iStrutSupportT2(iStrutSupport)).S
                            DS.Supports(iStrutSupportT2(iStrutSupport)).VR(j) = FsS2(j) * DS.Supports(iStrutSupportT2(iStrutSupport)).S

                            ' The left end moment is negated and the right one is not; both shears
                            ' keep the file sign.
                            DS.Supports(iStrutSupportT2(iStrutSupport)).ML(j) = -MxS1(j) * DS.Supports(iStrutSupportT2(iStrutSupport)).S
                            DS.Supports(iStrutSupportT2(iStrutSupport)).MR(j) = MxS2(j) * DS.Supports(iStrutSupportT2(iStrutSupport)).S

                        End If
                    Next j

                Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_L"

                    ReDim F0L(DS.Stages.GetUpperBound(0))
                    ReDim R0L(DS.Stages.GetUpperBound(0))
                    ReDim T0L(DS.Stages.GetUpperBound(0))
                    ReDim X0L(DS.Stages.GetUpperBound(0))
                    ReDim Fyp(DS.Stages.GetUpperBound(0))

                    ' Columns 2, 3, 5 and 6 are kept, into F0L, X0L, T0L and R0L; the rest go to
                    ' Fyp. These arrays are used only after the loop.
                    PAR_ToPARAM_upTo8_NEW(Fyp, F0L, X0L, Fyp, T0L, R0L, Fyp, Fyp, False, True, True, False, True, True, False, False, 6, nFILE)

                    j = j

                Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_R"

                    ReDim F0R(DS.Stages.GetUpperBound(0))
                    ReDim R0R(DS.Stages.GetUpperBound(0))
                    ReDim T0R(DS.Stages.GetUpperBound(0))
                    ReDim X0R(DS.Stages.GetUpperBound(0))
                    ReDim Fyp(DS.Stages.GetUpperBound(0))

                    ' Same layout for the left wall's right-side group.
                    PAR_ToPARAM_upTo8_NEW(Fyp, F0R, X0R, Fyp, T0R, R0R, Fyp, Fyp, False, True, True, False, True, True, False, False, 6, nFILE)

                    j = j

                Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_L"

                    ReDim F1L(DS.Stages.GetUpperBound(0))
                    ReDim R1L(DS.Stages.GetUpperBound(0))
                    ReDim T1L(DS.Stages.GetUpperBound(0))
                    ReDim X1L(DS.Stages.GetUpperBound(0))
                    ReDim Fyp(DS.Stages.GetUpperBound(0))

                    ' Same layout for the right wall's left-side group.
                    PAR_ToPARAM_upTo8_NEW(Fyp, F1L, X1L, Fyp, T1L, R1L, Fyp, Fyp, False, True, True, False, True, True, False, False, 6, nFILE)

                    j = j

                Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_R"

                    ReDim F1R(DS.Stages.GetUpperBound(0))
                    ReDim R1R(DS.Stages.GetUpperBound(0))
                    ReDim T1R(DS.Stages.GetUpperBound(0))
                    ReDim X1R(DS.Stages.GetUpperBound(0))
                    ReDim Fyp(DS.Stages.GetUpperBound(0))

                    ' Same layout for the right wall's right-side group.
                    PAR_ToPARAM_upTo8_NEW(Fyp, F1R, X1R, Fyp, T1R, R1R, Fyp, Fyp, False, True, True, False, True, True, False, False, 6, nFILE)

                    j = j

                ' Right wall element blocks, handled like the WEL_ case, including the reset at
                ' the first step.
                Case "\TITLE WALL Rightwall: RESULTS FOR BEAMS WER_"

                    NSEG = NN - 1
                    ReDim CIx1(NSEG)
                    ReDim Mf(NSEG)
                    ReDim TfI1(NSEG)
                    ReDim FsI1(NSEG)
                    PAR_ToPARAM_upTo8_NEW(CIx1, Mf, FsI1, Fyp, Fyp, Fyp, Fyp, Fyp, True, True, True, True, False, False, False, False, 3, nFILE)
                    NSEG = DS.Stages.GetUpperBound(0)
                    If iDS1 = 0 Then
                        i1 = CInt(NN / 2)
                        DS.WallElements(iWallElement).ResetResultElements(i1, NSEG)
                    End If
                    DS.WallElements(iWallElement).PassParatieResults(iDS1, CIx1, Mf, FsI1)

            End Select
        Loop

        'azzeramento delle molle dell'ultimo nodo
        Try
            ' The J-end spring reaction of the last left wall element is set to zero for every
            ' stage; any error, such as arrays never sized, is ignored. The right wall is not
            ' touched.
            NELS = DS.MyWall(0).SpLJ.GetUpperBound(0)
            For j = 0 To DS.Stages.GetUpperBound(0)
                DS.MyWall(0).SpLJ(NELS).R(j) = 0
                DS.MyWall(0).SpRJ(NELS).R(j) = 0
            Next j
        Catch ex As Exception
        End Try

        'fattori di sicurezza per fase
        For j = 0 To DS.Stages.GetUpperBound(0)
            ' Per stage, these steps turn the soil group totals into forces scaled by the wall's
            ' S; a missing group array throws and the Catch sets FS_Active to 0.
            Try
                WallS = DS.MyWall(0).S
                ' The side whose last surface point is at least as high as the first point of the
                ' other side is treated as the active side; the other side supplies the toe
                ' resisting and driving forces.
                If DS.Stages(j).SurfaceL(DS.Stages(j).SurfaceL.GetUpperBound(0)).Y >= DS.Stages(j).SurfaceR(0).Y Then
                    ' With T0L=40, F0L=30 and S=1, FS_Active_Theory=40, FS_Active_TRUE=30 and
                    ' FS_Active=0.75.
                    DS.Stages(j).FS_Active_Theory = T0L(j) * WallS
                    DS.Stages(j).FS_Active_TRUE = F0L(j) * WallS
                    DS.Stages(j).ToeFSmob_Fres = R0R(j) * WallS
                    DS.Stages(j).ToeFSmob_Fdr = F0R(j) * WallS
                Else
                    DS.Stages(j).FS_Active_Theory = T0R(j) * WallS
                    DS.Stages(j).FS_Active_TRUE = F0R(j) * WallS
                    DS.Stages(j).ToeFSmob_Fres = R0L(j) * WallS
                    DS.Stages(j).ToeFSmob_Fdr = F0L(j) * WallS
                End If
                ' Double division by zero gives Infinity or NaN instead of throwing, so a zero
                ' theoretical value is not caught here.
                DS.Stages(j).FS_Active = DS.Stages(j).FS_Active_TRUE / DS.Stages(j).FS_Active_Theory
            Catch ex As Exception
                DS.Stages(j).FS_Active = 0
            End Try
            Try
                ' On an error the previous ToeFS_Mob is kept, because the Catch is empty.
                DS.Stages(j).ToeFS_Mob = DS.Stages(j).ToeFSmob_Fres / DS.Stages(j).ToeFSmob_Fdr
            Catch ex As Exception
            End Try
            ' The right wall factors are computed only when DS.UseRightWall is set, using the 1_L
            ' and 1_R groups and the same side rule.
            If DS.UseRightWall Then
                Try
                    WallS = DS.MyWall(1).S
                    If DS.StagesR(j).SurfaceL(DS.StagesR(j).SurfaceL.GetUpperBound(0)).Y >= DS.StagesR(j).SurfaceR(0).Y Then
                        DS.StagesR(j).FS_Active_Theory = T1L(j) * WallS
                        DS.StagesR(j).FS_Active_TRUE = F1L(j) * WallS
                        DS.StagesR(j).ToeFSmob_Fdr = F1R(j) * WallS
                        DS.StagesR(j).ToeFSmob_Fres = R1R(j) * WallS
                    Else
                        DS.StagesR(j).FS_Active_Theory = T1R(j) * WallS
                        DS.StagesR(j).FS_Active_TRUE = F1R(j) * WallS
                        DS.StagesR(j).ToeFSmob_Fdr = F1L(j) * WallS
                        DS.StagesR(j).ToeFSmob_Fres = R1L(j) * WallS
                    End If
                    DS.StagesR(j).FS_Active = DS.StagesR(j).FS_Active_TRUE / DS.StagesR(j).FS_Active_Theory
                Catch ex As Exception
                    DS.StagesR(j).FS_Active = 0
                End Try
                Try
                    ' Toe ratio for the right wall stages; on error the old value stays.
                    DS.StagesR(j).ToeFS_Mob = DS.StagesR(j).ToeFSmob_Fres / DS.StagesR(j).ToeFSmob_Fdr
                Catch ex As Exception
                End Try
            End If
        Next j
        FF = FF
    End Sub

End Module
