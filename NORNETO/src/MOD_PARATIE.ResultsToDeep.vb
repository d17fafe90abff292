' Reads the text output of a spring (subgrade reaction) wall analysis and stores it in a
' DesignSection: node elevations, per-stage displacements, bending moments and shears, soil spring
' reactions and stresses on each side, support force histories, and soil element group histories.
' The string is scanned line by line for blocks that open with "\NEWDATA". The line after the
' marker is a title that names the quantity and often carries a step number or support ID. The
' lines from "\START" to "\END" form the numeric body, which PAR_ToPARAM_upTo8 parses into arrays.
' Block order matters: a min/max or displacement block of a wall sets its node count and resizes
' its arrays, and the later beam and soil blocks of that wall index into them. After parsing, the
' bottom spring reactions are zeroed and per-stage force ratios are computed from the soil group
' histories.
Partial Module MOD_PARATIE
    ''' <summary>
    ''' s is the whole solver output, with lines ending in CR LF, since the cursor always skips two
    ''' characters after each newline. MyU picks the factor applied to displacements. DS is changed
    ''' in place. TXT_Up receives progress text, with each new message put in front of the old text.
    ''' Support IDs in history titles are resolved through tables that PAR_DET_SUPPORTS builds
    ''' before the scan starts.
    ''' </summary>
    Public Sub PAR_ResultsToDeep(ByRef s As String, ByVal MyU As Integer, ByRef DS As DesignSection, ByRef TXT_Up As TextBox)
        '----------------------------------------------------------------------------------------------------------
        'READ RESULTS OF SPRING SOLUTION FROM A STRING s THEN ASSIGN TO STAGES
        Dim sline As String
        Dim title As String
        Dim sres As String
        Dim EL() As Double, dx() As Double, M() As Double, Fv() As Double
        Dim Istr As Integer, I As Integer, j As Integer
        Dim Wpres() As Double, VL() As Double, VR() As Double
        ' Scratch array passed in every slot whose column is not wanted, sometimes in several
        ' slots of the same call, so its contents after a call carry no meaning.
        Dim dummy() As Double
        Dim ID As Integer, Stage As Integer
        Dim k As Integer, pos As Integer
        Dim r() As Double, p() As Double
        Dim istart As Integer, iend As Integer, maxstage As Integer
        Dim Nd As Integer, NdR As Integer
        Dim ND2 As Integer
        ' Becomes True once "\START" is seen in the current block. Only lines after that point are
        ' collected into sres.
        Dim ISTAGrit As Boolean = False
        Dim conv As Double

        ' Support lookup tables filled by PAR_DET_SUPPORTS, one set per support group. For a
        ' support ID read from a title, ParM(ID) is its index in DS.Supports, and a stage j is
        ' written only when ParFirst(ID) <= j < ParLast(ID). The plain set serves SPL_ titles, the
        ' R set serves SPR_ titles, and the C set serves SPB_ and slab titles.
        Dim ParSec() As String, ParM() As Integer, ParFirst() As Integer, ParLast() As Integer
        Dim ParSecR() As String, ParMR() As Integer, ParFirstR() As Integer, ParLastR() As Integer
        Dim ParSecC() As String, ParMC() As Integer, ParFirstC() As Integer, ParLastC() As Integer

        ' Per-stage histories from the soil element group blocks: the plain names belong to group
        ' 0 and the names ending in 1 belong to group 1, with L and R naming the side. They stay
        ' Nothing when their block is absent, and the ratio step at the end then falls into its
        ' Catch.
        Dim FtrueL() As Double, FwL() As Double, FthL() As Double, FresL() As Double
        Dim FtrueR() As Double, FwR() As Double, FthR() As Double, FresR() As Double
        Dim FtrueL1() As Double, FwL1() As Double, FthL1() As Double, FresL1() As Double
        Dim FtrueR1() As Double, FwR1() As Double, FthR1() As Double, FresR1() As Double

        ' Used only for the progress percentage.
        Dim LenS As Long = s.Length
        ' The default factor is 1/ConvDX. MyU = 1 replaces it with 12 and MyU = 2 with 100, so
        ' with MyU = 2 a parsed displacement of 0.015 is stored as 1.5.
        conv = 1 / DS.ProjectInfo.ConvDX
        Select Case MyU
            Case 1
                conv = 12
            Case 2
                conv = 100
        End Select

        ' These hold the upper bounds of the three support tables, or -1 when a table could not be
        ' built.
        Dim lL As Integer = -1
        Dim lR As Integer = -1
        Dim lC As Integer = -1

        'parsing results
        maxstage = DS.Stages.GetUpperBound(0)
        Try
            ' Group 0 table. Any exception is swallowed and ParSec stays unallocated, which the
            ' bound check below turns into -1.
            PAR_DET_SUPPORTS(DS.Supports, 0, ParSec, ParM, ParFirst, ParLast, maxstage)
        Catch ex As Exception
            lL = -1
        End Try
        ' The right-wall (1) and SPB_ (-1) tables are built only when DS.MyWall has more than one
        ' element.
        If DS.MyWall.GetUpperBound(0) > 0 Then
            Try
                PAR_DET_SUPPORTS(DS.Supports, 1, ParSecR, ParMR, ParFirstR, ParLastR, maxstage)
            Catch ex As Exception
                lR = -1
            End Try
            Try
                PAR_DET_SUPPORTS(DS.Supports, -1, ParSecC, ParMC, ParFirstC, ParLastC, maxstage)
            Catch ex As Exception
                lC = -1
            End Try
        End If

        ' GetUpperBound on an array that was never allocated throws, so each of these Try blocks
        ' maps a missing table to -1.
        Try
            lL = ParSec.GetUpperBound(0)
        Catch ex As Exception
            lL = -1
        End Try
        Try
            lR = ParSecR.GetUpperBound(0)
        Catch ex As Exception
            lR = -1
        End Try
        Try
            lC = ParSecC.GetUpperBound(0)
        Catch ex As Exception
            lC = -1
        End Try

        ' k is the read cursor into s and always points at the start of the next line. Istr is the
        ' total length, used to stop the scan.
        k = 0
        Istr = s.Length
        'searching spring analysis results 
        While k >= 0

            ' IndexOf gives -1 when no newline is left, and pos equals k on an empty line. In both
            ' cases pos - k <= 0 and the whole scan ends.
            pos = s.IndexOf(ControlChars.NewLine, k)   '' GET STRUCTURE OF STRING
            If pos - k <= 0 Then
                Exit While '' END OF STRING
            End If
            sline = s.Substring(k, pos - k)
            ' Skips the two-character CR LF. A cursor at or past the end means no block can
            ' follow.
            k = pos + 2
            If k >= Istr Then
                Exit While
            End If
            ' Only a line that is exactly "\NEWDATA" or "\NEWDATA ROTATED" starts a block. Every
            ' other line is passed over until the next marker.
            If sline.Equals("\NEWDATA") Or sline.Equals("\NEWDATA ROTATED") Then
            Else
                Continue While '' NOT A SUCCESSFULL SPRING SOLUTION OR TO BE SKIPPED: LOOK FOR ANOTHER STARTING \NEWDATA
            End If

            ' The title is the line right after the marker. Trailing blanks are trimmed so that a
            ' step number, when present, sits in the last two characters.
            pos = s.IndexOf(ControlChars.NewLine, k)   '' GET RESULTS TITLES
            title = s.Substring(k, pos - k)
            title = title.TrimEnd(" ")
            k = pos + 2

            ' Each block starts with an empty body and with collection switched off until its
            ' "\START" line.
            sres = ""
            ISTAGrit = False
            istart = k

            ''get the full string defining single stage results
            While (k >= 0)
                ' Lines before "\START" are dropped. From "\START" on, every line, including the
                ' closing "\END", is appended to sres with its newline. If "\END" comes before
                ' "\START", the loop exits with sres empty and the block is skipped.
                pos = s.IndexOf(ControlChars.NewLine, k)
                sline = s.Substring(k, pos - k)       ' reads output for single stage
                k = pos + 2
                If sline = "\START" Then
                    ISTAGrit = True
                Else
                    'put values in stages
                    If ISTAGrit Then
                        sres = sres & sline & ControlChars.NewLine
                    End If

                    ' When the input runs out before "\END", control jumps past all processing to
                    ' the spring and ratio fix-ups. This partial block and anything after it are
                    ' ignored.
                    If k >= Istr AndAlso sline <> "\END" Then
                        GoTo done
                    End If
                    If sline = "\END" Then
                        Exit While
                    End If
                End If
            End While

            ' Only blocks that collected some body text are interpreted.
            If sres <> "" Then

                'remove carriage at the bottom
                sres = sres.Replace(ControlChars.NewLine, " " & ControlChars.NewLine)  '' NEEDED BY READ_HISTORY_RESULTS
                ' After a space has been inserted before every newline, this turns the closing
                ' marker back into plain "\END". Data lines end in " " plus newline, while the
                ' terminator keeps its exact text.
                sres = sres.Replace("\END ", "\END")

                'GET THE CORRECT TITLE

                If title.StartsWith("\TITLE WALL Leftwall: DISPLACEMENTS AT STEP") Then   '' get results related to LEFT WALL
                    ' The step number is the last two characters of the trimmed title, with a
                    ' blank removed for one-digit steps. For example, "...AT STEP 7" gives " 7",
                    ' then "7", so Stage = 6 in zero-based DS.Stages. The title is then cut back
                    ' to its fixed prefix so the Select Case below can match it for any step.
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Leftwall: DISPLACEMENTS AT STEP"
                    ' Only the left-wall displacement title clamps the stage to the last defined
                    ' stage. A step of 12 with stages 0..9 is stored at 9.
                    If Stage > DS.Stages.GetUpperBound(0) Then
                        Stage = DS.Stages.GetUpperBound(0)
                    End If
                End If

                ' Beam results for the left wall: the stage is taken the same way, but without
                ' clamping.
                If title.StartsWith("\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP"
                End If

                ' Soil results on the two sides of the left wall use group 0 (0_L and 0_R), and
                ' the stage is read the same way.
                If title.StartsWith("\TITLE WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP"
                End If

                If title.StartsWith("\TITLE WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP"
                End If

                ' A support history title carries an ID between the first underscore and the next
                ' blank. For example, "...SPL_3 ..." gives the text "3" and ID = 3, which indexes
                ' the group 0 tables. No stage is read, because the body holds one row per stage.
                If title.StartsWith("\TITLE RESULT HISTORY FOR SUPPORT    SPL_") Then
                    Dim sname As String
                    sname = "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"
                End If
                ' Anchor histories on the left take their ID the same way and are then renamed to
                ' the SPL_ support title, so they share the support branch and its sign rules by
                ' support Type.
                If title.StartsWith("\TITLE RESULT HISTORY FOR ANCHOR     SPL_") Then
                    Dim sname As String
                    sname = "\\TITLE RESULT HISTORY FOR ANCHOR     SPL_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"
                End If

                '' GET RESULTS RELATED TO RIGHT WALL 
                If title.StartsWith("\TITLE WALL Rightwall: DISPLACEMENTS AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Rightwall: DISPLACEMENTS AT STEP"
                End If

                If title.StartsWith("\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_BEAM AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_BEAM AT STEP"
                End If


                ' Soil results on the two sides of the right wall use group 1 (1_L and 1_R).
                If title.StartsWith("\TITLE WALL Rightwall: RESULTS FOR SOIL 1_L AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_L AT STEP"
                End If

                If title.StartsWith("\TITLE WALL Rightwall: RESULTS FOR SOIL 1_R AT STEP") Then
                    Dim sstage As String = title.Substring(title.Length - 2, 2)
                    sstage = sstage.Replace(" ", "")
                    Stage = CInt(sstage)
                    Stage = Stage - 1
                    title = "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_R AT STEP"
                End If


                ' SPR_ support histories resolve their ID through the right-wall (R) tables.
                If title.StartsWith("\TITLE RESULT HISTORY FOR SUPPORT    SPR_") Then
                    Dim sname As String
                    sname = "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"
                End If

                ' SPB_ support histories resolve their ID through the C tables built for group -1.
                If title.StartsWith("\TITLE RESULT HISTORY FOR SUPPORT    SPB_") Then
                    Dim sname As String
                    sname = "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"

                End If
                ' Strut histories are renamed to the SPB_ support title, so they share the sign
                ' handling by support Type.
                If title.StartsWith("\TITLE RESULT HISTORY FOR STRUT SPB_") Then
                    Dim sname As String
                    sname = "\TITLE RESULT HISTORY FOR STRUT SPB_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"

                End If
                ' Slab histories keep their own title, because their body has more columns (shears
                ' and moments as well as the force).
                If title.StartsWith("\TITLE RESULT HISTORY FOR SLAB SPB_") Then
                    Dim sname As String
                    sname = "\TITLE RESULT HISTORY FOR SLAB SPB_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SLAB SPB_"
                End If
                ' Right anchor histories are renamed to the SPR_ support title, where Fx is only
                ' scaled and keeps the sign it was read with.
                If title.StartsWith("\TITLE RESULT HISTORY FOR ANCHOR     SPR_") Then
                    Dim sname As String
                    sname = "\\TITLE RESULT HISTORY FOR ANCHOR     SPR_"
                    Dim pos1 As Integer = title.IndexOf("_", 0) + 1
                    Dim imax As Integer = title.IndexOf(" ", pos1)
                    sname = title.Substring(pos1, imax - pos1)
                    ID = CInt(sname)
                    title = "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"
                End If
                'RESULTS RELATED TO HYDRAULIC ELEMENTS
                If title.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_L") Then
                    title = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_L"
                End If
                If title.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_R") Then
                    title = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_R"
                End If
                If title.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_L") Then
                    title = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_L"
                End If
                If title.StartsWith("\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_R") Then
                    title = "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_R"
                End If

                ' The percentage is the cursor position over the total length: k = 5000 of 20000
                ' shows 25 %. Stage is whatever the last step-bearing title set, so history blocks
                ' show an earlier step. Refresh repaints the box while the scan is still running.
                Calc_Message = "Retrieving spring analysis results " & Math.Round(k * 100 / LenS, 1) & " %" & ControlChars.NewLine
                Calc_Message = Calc_Message & "Stage: " & Stage & " Retrieving data from Soil spring solution" & title & ControlChars.NewLine
                TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                TXT_Up.Refresh()

                ' Each case matches a normalized title from above. PAR_ToPARAM_upTo8 reads the
                ' block body into the arrays whose flags are True.
                Select Case title
                    Case "\TITLE WALL Leftwall: MIN/MAX DISPLACEMENTS - ALL STEPS INCLUDED"
                        ' Reads displacements and elevations over all steps. Nd becomes the node
                        ' upper bound that the later left beam and soil blocks use for their
                        ' buffers and last node.
                        PAR_ToPARAM_upTo8(dx, EL, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)

                        Nd = EL.GetUpperBound(0)
                        ND2 = DS.MyWall(0).EL.GetUpperBound(0)
                        ' A change in node count resizes EL and then reallocates every per-node
                        ' and per-node-per-stage result array of the left wall. ReDim without
                        ' Preserve clears any values they held.
                        If Nd <> ND2 Then
                            ReDim DS.MyWall(0).EL(Nd)

                        End If
                        ' Elevations are copied whether or not a resize happened, so EL always
                        ' matches the latest parsed geometry.
                        For I = 0 To Nd
                            DS.MyWall(0).EL(I) = EL(I)
                        Next
                        If Nd <> ND2 Then
                            DS.MyWall(0).Nd = Nd
                            ReDim DS.MyWall(0).MenvN(Nd)
                            ReDim DS.MyWall(0).MenvP(Nd)
                            ReDim DS.MyWall(0).Mcrack(Nd)
                            ReDim DS.MyWall(0).dx(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).M(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VJ(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).SpLI(Nd)
                            ReDim DS.MyWall(0).SpLJ(Nd)
                            ReDim DS.MyWall(0).SpRI(Nd)
                            ReDim DS.MyWall(0).SpRJ(Nd)

                            ReDim DS.MyWall(0).SvL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).SvR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).SvTL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).SvTR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).EQI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EQJ(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EQIw(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EQJw(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).EI(Nd, DS.Stages.GetUpperBound(0))

                            Redim_WallSoilSprings(DS.MyWall(0), DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WpresL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WpresR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).HTL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).HTR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).iHydL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).iHydR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).QpresI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).QpresJ(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).TpresI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).TpresJ(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).P(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).MultL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).MultR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VultL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VultR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).EIeff(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).an(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).StressCheck(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).StressCheckV(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).StressCheckM(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).STRmaxMST(DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).STRmaxVST(DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).STRmaxST(DS.Stages.GetUpperBound(0))

                            'water pressure
                            ReDim DS.MyWall(0).Wnet(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).WIL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WJL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WJ(Nd, DS.Stages.GetUpperBound(0))


                        End If

                    ' Per-step displacements. The arrays are reallocated only when the parsed node
                    ' count differs from EL or from the first dimension of dx. Nd is updated only
                    ' in that case, so otherwise it keeps the value from an earlier block.
                    Case "\TITLE WALL Leftwall: DISPLACEMENTS AT STEP"
                        PAR_ToPARAM_upTo8(dx, EL, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)
                        ND2 = DS.MyWall(0).dx.GetUpperBound(0)
                        ' This is the path taken when no min/max block came first, or when it set
                        ' a different node count. The reallocation list matches the min/max case.
                        If EL.GetUpperBound(0) <> DS.MyWall(0).EL.GetUpperBound(0) Or dx.GetUpperBound(0) <> ND2 Then
                            '' THIS STAGE IS THE FIRST FROM INPUT GEOMETRY EXTRACTION
                            Nd = EL.GetUpperBound(0)
                            ReDim DS.MyWall(0).EL(Nd)
                            For I = 0 To Nd
                                DS.MyWall(0).EL(I) = EL(I)
                            Next
                            DS.MyWall(0).Nd = Nd
                            ReDim DS.MyWall(0).MenvN(Nd)
                            ReDim DS.MyWall(0).MenvP(Nd)
                            ReDim DS.MyWall(0).Mcrack(Nd)
                            ReDim DS.MyWall(0).dx(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).M(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VJ(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).SpLI(Nd)
                            ReDim DS.MyWall(0).SpLJ(Nd)
                            ReDim DS.MyWall(0).SpRI(Nd)
                            ReDim DS.MyWall(0).SpRJ(Nd)

                            ReDim DS.MyWall(0).SvL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).SvR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).EQI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EQJ(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).EQIw(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EQJw(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).SvTL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).SvTR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EI(Nd, DS.Stages.GetUpperBound(0))

                            Redim_WallSoilSprings(DS.MyWall(0), DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WpresL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WpresR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).iHydL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).iHydR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).HTL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).HTR(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).QpresI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).QpresJ(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).TpresI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).TpresJ(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).P(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).MultL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).MultR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VultL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).VultR(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).EIeff(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).an(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).StressCheck(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).StressCheckV(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).StressCheckM(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).STRmaxMST(DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).STRmaxVST(DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).STRmaxST(DS.Stages.GetUpperBound(0))

                            'water pressure
                            ReDim DS.MyWall(0).Wnet(Nd, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(0).WIL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WJL(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WI(Nd, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(0).WJ(Nd, DS.Stages.GetUpperBound(0))
                        End If

                        ' Each displacement is scaled by conv before it is stored in column Stage.
                        ' With conv = 100, 0.012 becomes 1.2. The loop runs over the wall's EL, so
                        ' the parsed dx needs at least that many rows.
                        For I = 0 To DS.MyWall(0).EL.GetUpperBound(0)
                            dx(I) = dx(I) * conv
                            DS.MyWall(0).dx(I, Stage) = dx(I)
                        Next
                        ' Marks the stage as having spring results, once its displacements are
                        ' stored.
                        DS.Stages(Stage).SpringIsCalculated = True

                    ' The beam body has one row at the top node, then row pairs, then a last row.
                    ' Every value is negated and multiplied by the wall's S. Row 0 fills node 0,
                    ' with its shear used for both VI and VJ.
                    Case "\TITLE WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP"
                        ReDim EL(Nd)
                        ReDim M(Nd)
                        ReDim Fv(Nd)
                        PAR_ToPARAM_upTo8(EL, M, Fv, dummy, dummy, dummy, dummy, dummy, True, True, True, False, False, False, False, False, 3, 0, sres)
                        DS.MyWall(0).M(0, Stage) = -M(0) * DS.MyWall(0).S
                        DS.MyWall(0).VI(0, Stage) = -Fv(0) * DS.MyWall(0).S
                        DS.MyWall(0).VJ(0, Stage) = -Fv(0) * DS.MyWall(0).S
                        ' For example, with EL upper bound 9, iend is 6 and j takes 1, 3 and 5.
                        ' Nodes 1, 2 and 3 then take M and VI from rows 1, 3 and 5 and VJ from
                        ' rows 2, 4 and 6.
                        istart = 1
                        iend = EL.GetUpperBound(0) - 3
                        For j = 1 To iend Step 2
                            DS.MyWall(0).M(istart, Stage) = -M(j) * DS.MyWall(0).S
                            DS.MyWall(0).VI(istart, Stage) = -Fv(j) * DS.MyWall(0).S
                            DS.MyWall(0).VJ(istart, Stage) = -Fv(j + 1) * DS.MyWall(0).S
                            istart = istart + 1
                        Next
                        ' The last parsed row always goes to node Nd, whatever the number of pairs
                        ' the loop consumed.
                        j = EL.GetUpperBound(0)
                        istart = Nd
                        DS.MyWall(0).M(istart, Stage) = -M(j) * DS.MyWall(0).S
                        DS.MyWall(0).VI(istart, Stage) = -Fv(j) * DS.MyWall(0).S
                        DS.MyWall(0).VJ(istart, Stage) = -Fv(j) * DS.MyWall(0).S

                    Case "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP"
                        ReDim EL(Nd)
                        ReDim VL(Nd)
                        ReDim p(Nd)
                        ReDim Wpres(Nd)
                        PAR_ToPARAM_upTo8(EL, VL, p, Wpres, dummy, dummy, dummy, dummy, True, True, True, True, False, False, False, False, 4, 0, sres)
                        For j = 0 To EL.GetUpperBound(0)
                            DS.MyWall(0).SpLI(j).R(Stage) = p(j)
                            DS.MyWall(0).SpLJ(j).R(Stage) = p(j)
                            DS.MyWall(0).SvL(j, Stage) = VL(j)
                            DS.MyWall(0).WpresL(j, Stage) = Wpres(j)
                            DS.MyWall(0).SvTL(j, Stage) = Wpres(j) + VL(j)
                        Next

                    ' Same layout for the right side of the left wall, written into the SpR
                    ' springs and the R-side stress arrays.
                    Case "\TITLE WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP"

                        ReDim EL(Nd)
                        ReDim VL(Nd)
                        ReDim p(Nd)
                        ReDim Wpres(Nd)
                        PAR_ToPARAM_upTo8(EL, VL, p, Wpres, dummy, dummy, dummy, dummy, True, True, True, True, False, False, False, False, 4, 0, sres)
                        For j = 0 To EL.GetUpperBound(0)
                            DS.MyWall(0).SpRI(j).R(Stage) = p(j)
                            DS.MyWall(0).SpRJ(j).R(Stage) = p(j)
                            DS.MyWall(0).SvR(j, Stage) = VL(j)
                            DS.MyWall(0).WpresR(j, Stage) = Wpres(j)
                            DS.MyWall(0).SvTR(j, Stage) = Wpres(j) + VL(j)
                        Next

                    ' One row per stage, with the second column as the force. Values are written
                    ' only for stages where the support is active. Fx is r times the support's S,
                    ' with the sign kept for Type 0 and flipped for Types 1, 2 and 3. For example,
                    ' r = 10, S = 2 and Type 2 give Fx = FxST = -20 and FxEND = 0.
                    Case "\TITLE RESULT HISTORY FOR SUPPORT    SPL_"
                        ReDim r(DS.Stages.GetUpperBound(0))
                        ReDim dummy(DS.Stages.GetUpperBound(0))
                        ' dummy is sized to the stage count first, because it takes the first
                        ' column.
                        PAR_ToPARAM_upTo8(dummy, r, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)
                        For j = 0 To r.GetUpperBound(0)
                            If ParFirst(ID) <= j And ParLast(ID) > j Then
                                DS.Supports(ParM(ID)).Fx(j) = r(j) * DS.Supports(ParM(ID)).S
                                If DS.Supports(ParM(ID)).Type = 0 Then
                                    DS.Supports(ParM(ID)).Fx(j) = DS.Supports(ParM(ID)).Fx(j) * (1.0)
                                End If
                                If DS.Supports(ParM(ID)).Type = 1 Then
                                    DS.Supports(ParM(ID)).Fx(j) = DS.Supports(ParM(ID)).Fx(j) * (-1.0)
                                End If
                                If DS.Supports(ParM(ID)).Type = 3 Then
                                    DS.Supports(ParM(ID)).Fx(j) = DS.Supports(ParM(ID)).Fx(j) * (-1)
                                End If
                                If DS.Supports(ParM(ID)).Type = 2 Then '' anchor
                                    DS.Supports(ParM(ID)).Fx(j) = DS.Supports(ParM(ID)).Fx(j) * (-1.0)
                                End If
                                DS.Supports(ParM(ID)).FxEND(j) = 0
                                DS.Supports(ParM(ID)).FxST(j) = DS.Supports(ParM(ID)).Fx(j)
                            End If
                        Next

                    ' Right-wall counterpart of the min/max block. NdR is always assigned here.
                    ' Most stage dimensions come from StagesR, while the hydraulic, water and some
                    ' other arrays use DS.Stages. Only this wall also gets the axial capacity
                    ' arrays.
                    Case "\TITLE WALL Rightwall: MIN/MAX DISPLACEMENTS - ALL STEPS INCLUDED"
                        PAR_ToPARAM_upTo8(dx, EL, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)

                        NdR = EL.GetUpperBound(0)
                        ND2 = DS.MyWall(1).EL.GetUpperBound(0)
                        If NdR <> ND2 Then
                            ReDim DS.MyWall(1).EL(NdR)
                        End If
                        For I = 0 To NdR
                            DS.MyWall(1).EL(I) = EL(I)
                        Next
                        DS.MyWall(1).Nd = NdR
                        If NdR <> ND2 Then
                            ReDim DS.MyWall(1).MenvN(NdR)
                            ReDim DS.MyWall(1).MenvP(NdR)
                            ReDim DS.MyWall(1).Mcrack(NdR)
                            ReDim DS.MyWall(1).dx(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).M(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VJ(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).SpLI(NdR)
                            ReDim DS.MyWall(1).SpLJ(NdR)
                            ReDim DS.MyWall(1).SpRI(NdR)
                            ReDim DS.MyWall(1).SpRJ(NdR)

                            ReDim DS.MyWall(1).SvL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).SvR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).SvTL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).SvTR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EI(NdR, DS.StagesR.GetUpperBound(0))

                            Redim_WallSoilSprings(DS.MyWall(1), DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).WpresL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).WpresR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).iHydL(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).iHydR(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).EQI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EQJ(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EQIw(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).EQJw(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).HTL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).HTR(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).QpresI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).QpresJ(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).TpresI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).TpresJ(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).P(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).PaxialCapCompressionGEO(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialCapCompressionGEO_DES(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialCapTensionGEO(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialCapTensionGEO_DES(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialBearingCap(DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialBearingCap_DES(DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).MultL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).MultR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VultL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VultR(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).EIeff(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).an(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).StressCheck(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).StressCheckV(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).StressCheckM(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).STRmaxMST(DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).STRmaxVST(DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).STRmaxST(DS.StagesR.GetUpperBound(0))

                            'water pressure
                            ReDim DS.MyWall(1).Wnet(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).WIL(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).WJL(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).WI(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).WJ(NdR, DS.Stages.GetUpperBound(0))
                        End If

                    ' Per-step displacements of the right wall. The arrays are reallocated when
                    ' the parsed node count differs from EL or from the first dimension of dx, as
                    ' on the left. The stored values use conv, and completion is flagged on
                    ' StagesR.
                    Case "\TITLE WALL Rightwall: DISPLACEMENTS AT STEP"
                        PAR_ToPARAM_upTo8(dx, EL, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)
                        ND2 = dx.GetUpperBound(0)
                        If EL.GetUpperBound(0) <> DS.MyWall(1).EL.GetUpperBound(0) Or ND2 <> DS.MyWall(1).dx.GetUpperBound(0) Then
                            NdR = EL.GetUpperBound(0)
                            ReDim DS.MyWall(1).EL(NdR)
                            For I = 0 To NdR
                                DS.MyWall(1).EL(I) = EL(I)
                            Next
                            DS.MyWall(1).Nd = NdR
                            ReDim DS.MyWall(1).MenvN(NdR)
                            ReDim DS.MyWall(1).MenvP(NdR)
                            ReDim DS.MyWall(1).Mcrack(NdR)
                            ReDim DS.MyWall(1).dx(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).M(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VJ(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).SpLI(NdR)
                            ReDim DS.MyWall(1).SpLJ(NdR)
                            ReDim DS.MyWall(1).SpRI(NdR)
                            ReDim DS.MyWall(1).SpRJ(NdR)

                            ReDim DS.MyWall(1).SvL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).SvR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).SvTL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).SvTR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EI(NdR, DS.StagesR.GetUpperBound(0))

                            Redim_WallSoilSprings(DS.MyWall(1), DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).WpresL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).WpresR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).iHydL(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).iHydR(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).EQI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EQJ(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EQIw(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).EQJw(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).HTL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).HTR(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).QpresI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).QpresJ(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).TpresI(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).TpresJ(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).P(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).PaxialCapCompressionGEO(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialCapCompressionGEO_DES(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialCapTensionGEO(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialCapTensionGEO_DES(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialBearingCap(DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).PaxialBearingCap_DES(DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).MultL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).MultR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VultL(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).VultR(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).EIeff(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).an(NdR, DS.StagesR.GetUpperBound(0))

                            ReDim DS.MyWall(1).StressCheck(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).StressCheckV(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).StressCheckM(NdR, DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).STRmaxMST(DS.StagesR.GetUpperBound(0))
                            ReDim DS.MyWall(1).STRmaxVST(DS.StagesR.GetUpperBound(0))

                            'water pressure
                            ReDim DS.MyWall(1).Wnet(NdR, DS.Stages.GetUpperBound(0))

                            ReDim DS.MyWall(1).WIL(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).WJL(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).WI(NdR, DS.Stages.GetUpperBound(0))
                            ReDim DS.MyWall(1).WJ(NdR, DS.Stages.GetUpperBound(0))
                        End If

                        For I = 0 To DS.MyWall(1).EL.GetUpperBound(0)
                            dx(I) = dx(I) * conv
                            DS.MyWall(1).dx(I, Stage) = dx(I)
                        Next
                        DS.StagesR(Stage).SpringIsCalculated = True

                    ' Same row-to-node mapping as the left beam block, using NdR and the right
                    ' wall's S.
                    Case "\TITLE WALL Rightwall: RESULTS FOR BEAMS Rightwall_BEAM AT STEP"
                        ReDim EL(NdR)
                        ReDim M(NdR)
                        ReDim Fv(NdR)
                        PAR_ToPARAM_upTo8(EL, M, Fv, dummy, dummy, dummy, dummy, dummy, True, True, True, False, False, False, False, False, 3, 0, sres)
                        DS.MyWall(1).M(0, Stage) = -M(0) * DS.MyWall(1).S
                        DS.MyWall(1).VI(0, Stage) = -Fv(0) * DS.MyWall(1).S
                        DS.MyWall(1).VJ(0, Stage) = -Fv(0) * DS.MyWall(1).S
                        istart = 1
                        iend = EL.GetUpperBound(0) - 3
                        For j = 1 To iend Step 2
                            DS.MyWall(1).M(istart, Stage) = -M(j) * DS.MyWall(1).S
                            DS.MyWall(1).VI(istart, Stage) = -Fv(j) * DS.MyWall(1).S
                            DS.MyWall(1).VJ(istart, Stage) = -Fv(j + 1) * DS.MyWall(1).S
                            istart = istart + 1
                        Next
                        j = EL.GetUpperBound(0)
                        istart = NdR
                        DS.MyWall(1).M(istart, Stage) = -M(j) * DS.MyWall(1).S
                        DS.MyWall(1).VI(istart, Stage) = -Fv(j) * DS.MyWall(1).S
                        DS.MyWall(1).VJ(istart, Stage) = -Fv(j) * DS.MyWall(1).S

                    ' Soil results on the left side of the right wall, stored the same way as
                    ' group 0 (p into both springs, VL and Wpres and their sum), without S
                    ' scaling.
                    Case "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_L AT STEP"
                        ReDim EL(NdR)
                        ReDim VL(NdR)
                        ReDim p(NdR)
                        ReDim Wpres(NdR)
                        PAR_ToPARAM_upTo8(EL, VL, p, Wpres, dummy, dummy, dummy, dummy, True, True, True, True, False, False, False, False, 4, 0, sres)
                        For j = 0 To EL.GetUpperBound(0)
                            DS.MyWall(1).SpLI(j).R(Stage) = p(j)
                            DS.MyWall(1).SpLJ(j).R(Stage) = p(j)
                            DS.MyWall(1).SvL(j, Stage) = VL(j)
                            DS.MyWall(1).WpresL(j, Stage) = Wpres(j)
                            DS.MyWall(1).SvTL(j, Stage) = Wpres(j) + VL(j)
                        Next

                    ' Soil results on the right side of the right wall, written into its SpR
                    ' springs and R-side arrays.
                    Case "\TITLE WALL Rightwall: RESULTS FOR SOIL 1_R AT STEP"
                        ReDim EL(NdR)
                        ReDim VL(NdR)
                        ReDim p(NdR)
                        ReDim Wpres(NdR)
                        PAR_ToPARAM_upTo8(EL, VL, p, Wpres, dummy, dummy, dummy, dummy, True, True, True, True, False, False, False, False, 4, 0, sres)
                        For j = 0 To EL.GetUpperBound(0)
                            DS.MyWall(1).SpRI(j).R(Stage) = p(j)
                            DS.MyWall(1).SpRJ(j).R(Stage) = p(j)
                            DS.MyWall(1).SvR(j, Stage) = VL(j)
                            DS.MyWall(1).WpresR(j, Stage) = Wpres(j)
                            DS.MyWall(1).SvTR(j, Stage) = Wpres(j) + VL(j)
                        Next

                    ' SPR_ histories: the force is only scaled by S, with no sign change by Type,
                    ' and FxEND is zero.
                    Case "\TITLE RESULT HISTORY FOR SUPPORT    SPR_"
                        ReDim r(DS.StagesR.GetUpperBound(0))
                        ReDim dummy(DS.StagesR.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, r, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)
                        For j = 0 To r.GetUpperBound(0)
                            If ParFirstR(ID) <= j And ParLastR(ID) > j Then
                                DS.Supports(ParMR(ID)).Fx(j) = r(j) * DS.Supports(ParMR(ID)).S
                                DS.Supports(ParMR(ID)).FxEND(j) = 0
                                DS.Supports(ParMR(ID)).FxST(j) = DS.Supports(ParMR(ID)).Fx(j)
                            End If
                        Next

                    ' The sign factor ii is +1 for Type 0 and for any type not listed, and -1 for
                    ' Types 1 and 3. FxEND and FxST both equal Fx. For example, r = 5, S = 1.5 and
                    ' Type 1 give -7.5 in all three.
                    Case "\TITLE RESULT HISTORY FOR SUPPORT    SPB_"
                        ReDim r(DS.StagesR.GetUpperBound(0))
                        ReDim dummy(DS.StagesR.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, r, dummy, dummy, dummy, dummy, dummy, dummy, True, True, False, False, False, False, False, False, 2, 0, sres)
                        For j = 0 To r.GetUpperBound(0)
                            If ParFirstC(ID) <= j And ParLastC(ID) > j Then
                                Dim ii As Double = 1
                                Select Case DS.Supports(ParMC(ID)).Type
                                    Case 0
                                        ii = 1.0
                                    Case 1
                                        ii = -1.0
                                    Case 3
                                        ii = -1
                                End Select
                                DS.Supports(ParMC(ID)).Fx(j) = ii * r(j) * DS.Supports(ParMC(ID)).S
                                DS.Supports(ParMC(ID)).FxEND(j) = DS.Supports(ParMC(ID)).Fx(j)
                                DS.Supports(ParMC(ID)).FxST(j) = DS.Supports(ParMC(ID)).Fx(j)
                            End If
                        Next

                    ' The slab body gives shears VL and VR, two moments and the force r, in that
                    ' order after the first column. FxEND keeps +r*S, while FxST and the final Fx
                    ' both hold -r*S. For example, r = 12 and S = 1 give FxEND = 12 and Fx = FxST
                    ' = -12. ML is the negated fourth column, and MR is the fifth column, both
                    ' times S.
                    Case "\TITLE RESULT HISTORY FOR SLAB SPB_"
                        ReDim r(DS.StagesR.GetUpperBound(0))
                        ReDim VL(DS.StagesR.GetUpperBound(0))
                        ReDim VR(DS.StagesR.GetUpperBound(0))
                        ReDim M(DS.StagesR.GetUpperBound(0))
                        ReDim Fv(DS.StagesR.GetUpperBound(0))
                        ReDim dummy(DS.StagesR.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, VL, VR, M, Fv, r, dummy, dummy, True, True, True, True, True, True, False, False, 6, 0, sres)
                        For j = 0 To r.GetUpperBound(0)
                            If ParFirstC(ID) <= j And ParLastC(ID) > j Then
                                DS.Supports(ParMC(ID)).Fx(j) = r(j) * DS.Supports(ParMC(ID)).S
                                DS.Supports(ParMC(ID)).FxEND(j) = DS.Supports(ParMC(ID)).Fx(j)
                                DS.Supports(ParMC(ID)).FxST(j) = -DS.Supports(ParMC(ID)).Fx(j)
                                DS.Supports(ParMC(ID)).Fx(j) = DS.Supports(ParMC(ID)).Fx(j) * (-1.0)
                                DS.Supports(ParMC(ID)).VL(j) = VL(j) * DS.Supports(ParMC(ID)).S
                                DS.Supports(ParMC(ID)).VR(j) = VR(j) * DS.Supports(ParMC(ID)).S
                                DS.Supports(ParMC(ID)).ML(j) = -M(j) * DS.Supports(ParMC(ID)).S
                                DS.Supports(ParMC(ID)).MR(j) = Fv(j) * DS.Supports(ParMC(ID)).S
                            End If
                        Next

                    ' Group history bodies skip their first column. Columns 2, 3, 5 and 6 go to
                    ' the true force, Fw, the theoretical force and the resisting force, one value
                    ' per stage.
                    Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_L"
                        ReDim FtrueL(DS.Stages.GetUpperBound(0))
                        ReDim FresL(DS.Stages.GetUpperBound(0))
                        ReDim FthL(DS.Stages.GetUpperBound(0))
                        ReDim FwL(DS.Stages.GetUpperBound(0))
                        ReDim dummy(DS.Stages.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, FtrueL, FwL, dummy, FthL, FresL, dummy, dummy, False, True, True, False, True, True, False, False, 6, 0, sres)

                    Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 0_R"
                        ReDim FtrueR(DS.Stages.GetUpperBound(0))
                        ReDim FresR(DS.Stages.GetUpperBound(0))
                        ReDim FthR(DS.Stages.GetUpperBound(0))
                        ReDim FwR(DS.Stages.GetUpperBound(0))
                        ReDim dummy(DS.Stages.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, FtrueR, FwR, dummy, FthR, FresR, dummy, dummy, False, True, True, False, True, True, False, False, 6, 0, sres)

                    Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_L"
                        ReDim FtrueL1(DS.Stages.GetUpperBound(0))
                        ReDim FresL1(DS.Stages.GetUpperBound(0))
                        ReDim FthL1(DS.Stages.GetUpperBound(0))
                        ReDim FwL1(DS.Stages.GetUpperBound(0))
                        ReDim dummy(DS.Stages.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, FtrueL1, FwL1, dummy, FthL1, FresL1, dummy, dummy, False, True, True, False, True, True, False, False, 6, 0, sres)

                    Case "\TITLE RESULT HISTORY FOR SOIL ELEMENT GROUP 1_R"
                        ReDim FtrueR1(DS.Stages.GetUpperBound(0))
                        ReDim FresR1(DS.Stages.GetUpperBound(0))
                        ReDim FthR1(DS.Stages.GetUpperBound(0))
                        ReDim FwR1(DS.Stages.GetUpperBound(0))
                        ReDim dummy(DS.Stages.GetUpperBound(0))
                        PAR_ToPARAM_upTo8(dummy, FtrueR1, FwR1, dummy, FthR1, FresR1, dummy, dummy, False, True, True, False, True, True, False, False, 6, 0, sres)

                End Select
            End If
            ' Ends the scan once the cursor has moved past the end of the string.
            If k > Istr Then
                Exit While
            End If

        End While

' Also reached by the jump taken when a block has no "\END". For the left wall, the reactions of
' the last J spring on each side are set to zero for every stage. Any exception, such as springs
' never allocated, is ignored.
done:
        'sistemo gli SPBottom del wall
        Try

            Dim intb As Integer = DS.MyWall(0).SpLJ.GetUpperBound(0)
            For I = 0 To DS.Stages.GetUpperBound(0)
                DS.MyWall(0).SpLJ(intb).R(I) = 0
                DS.MyWall(0).SpRJ(intb).R(I) = 0
            Next
        Catch ex As Exception

        End Try

        ' Per stage, the side whose ground surface is higher supplies the active forces, and the
        ' opposite side supplies the toe resisting and driving forces. The test compares the last
        ' point of SurfaceL with the first point of SurfaceR, and an equal height counts as left.
        ' All forces are scaled by the wall's S.
        For I = 0 To DS.Stages.GetUpperBound(0)
            'active multiplier
            Try
                Dim sL As Double = DS.MyWall(0).S
                If DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y >= DS.Stages(I).SurfaceR(0).Y Then
                    DS.Stages(I).FS_Active_Theory = FthL(I) * sL
                    DS.Stages(I).FS_Active_TRUE = FtrueL(I) * sL
                    DS.Stages(I).ToeFSmob_Fres = FresR(I) * sL
                    DS.Stages(I).ToeFSmob_Fdr = FtrueR(I) * sL
                Else
                    'imm: finita scavo a destra
                    DS.Stages(I).FS_Active_Theory = FthR(I) * sL
                    DS.Stages(I).FS_Active_TRUE = FtrueR(I) * sL
                    DS.Stages(I).ToeFSmob_Fres = FresL(I) * sL
                    DS.Stages(I).ToeFSmob_Fdr = FtrueL(I) * sL
                End If
                ' FS_Active is true over theoretical: 30 over 40 gives 0.75. A missing history
                ' array throws, and FS_Active is then set to 0. A zero theoretical force gives
                ' Infinity or NaN rather than an exception.
                DS.Stages(I).FS_Active = DS.Stages(I).FS_Active_TRUE / DS.Stages(I).FS_Active_Theory
            Catch ex As Exception
                DS.Stages(I).FS_Active = 0
            End Try
            Try

                ' Toe ratio of resisting over driving force. An exception here leaves ToeFS_Mob as
                ' it was.
                DS.Stages(I).ToeFS_Mob = DS.Stages(I).ToeFSmob_Fres / DS.Stages(I).ToeFSmob_Fdr
            Catch ex As Exception
            End Try

            ' The right wall is evaluated only when UseRightWall is set. It uses StagesR(I) for
            ' every index of DS.Stages and the group 1 histories, and its sides are chosen the
            ' same way.
            If DS.UseRightWall Then
                Try
                    Dim sL As Double = DS.MyWall(1).S
                    If DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y >= DS.StagesR(I).SurfaceR(0).Y Then
                        DS.StagesR(I).FS_Active_Theory = FthL1(I) * sL
                        DS.StagesR(I).FS_Active_TRUE = FtrueL1(I) * sL
                        DS.StagesR(I).ToeFSmob_Fdr = FtrueR1(I) * sL
                        DS.StagesR(I).ToeFSmob_Fres = FresR1(I) * sL
                    Else
                        DS.StagesR(I).FS_Active_Theory = FthR1(I) * sL
                        DS.StagesR(I).FS_Active_TRUE = FtrueR1(I) * sL
                        DS.StagesR(I).ToeFSmob_Fdr = FtrueL1(I) * sL
                        DS.StagesR(I).ToeFSmob_Fres = FresL1(I) * sL
                    End If
                    ' Same ratio as for the left wall. A missing group 1 history makes it 0.
                    DS.StagesR(I).FS_Active = DS.StagesR(I).FS_Active_TRUE / DS.StagesR(I).FS_Active_Theory
                Catch ex As Exception
                    DS.StagesR(I).FS_Active = 0
                End Try
                Try

                    ' Toe ratio for the right wall. An exception leaves the previous value in
                    ' place.
                    DS.StagesR(I).ToeFS_Mob = DS.StagesR(I).ToeFSmob_Fres / DS.StagesR(I).ToeFSmob_Fdr
                Catch ex As Exception
                End Try


            End If
        Next


    End Sub


End Module
