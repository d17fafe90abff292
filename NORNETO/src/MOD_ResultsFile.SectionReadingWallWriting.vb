Imports NORNETO.MOD_DesignSections

Partial Module MOD_ResultsFile


    Partial Public Class ResultsFile


        ''' <summary>
        ''' Reads one design section's results in the fixed order they were written: walls, wall
        ''' element panels, supports, wale beams, stage results, settlement, flownet, slope and soil
        ''' nails. e holds the current line and nC the read position in it. Any change to block
        ''' order or header lines must match the file layout, or every later read is misaligned.
        ''' </summary>
        Public Sub ReadFileOneDS(ByRef DS As MOD_DesignSections.DesignSection, ByRef nC As Integer, ByRef e As String, _
                                    ByRef D As String, ByRef MyVER As Double, ByRef PG As System.Windows.Forms.ProgressBar, ByRef nFile As Integer)

            Dim n As Integer
            Dim i As Integer
            Dim nST As Integer
            Dim s As String
            Dim CP As Char = ":"

            'set progress bar increment value
            n = PG.Value

            'read first line (ver)
            ReadFileLineAndResetN(e, nFile, nC)
            ' The version text is read past and discarded; MyVER from the caller is what the block
            ' readers receive.
            s = GetTextToCharNew(e, nC, ControlChars.Cr)

            'read next line (design section calculation state)
            ReadFileLineAndResetN(e, nFile, nC)
            DS.CalculationState = GetTextToCharNew(e, nC, ControlChars.Cr)

            'read next line (empty line)
            'do not need the info, just read to empty line txt string
            ReadFileLineAndResetN(e, nFile, nC)
            ' Skips the text before the first D; the stage count is the rest of this same line, so
            ' these two reads must stay together.
            s = GetTextToCharNew(e, nC, D)

            'read number of stages recorded in results file
            nST = GetTextToCharNew(e, nC, ControlChars.Cr)

            'read main wall results
            For i = 0 To nST
                ' nST is an upper bound, so nST + 1 walls are read (stages 0 to nST). DS.MyWall
                ' needs at least that many entries, and a count of -1 reads none.
                ReadWallResults(DS.MyWall(i), nC, e, MyVER, D, DS, PG, n, nFile, i)
            Next

            'read next line (empty line)
            'do not need the info, just read to empty line txt string
            ReadFileLineAndResetN(e, nFile, nC)
            s = GetTextToCharNew(e, nC, D)
            'read number of wall element panels in results file
            Dim nWE As Integer
            ' A value of -1 marks a section with no wall element panels, and the loop is then
            ' skipped; otherwise nWE + 1 panels are read.
            nWE = GetTextToCharNew(e, nC, ControlChars.Cr)
            'read main wall element results
            If nWE >= 0 Then
                For i = 0 To nWE
                    ReadWallElementResults(DS.WallElements(i), nC, e, MyVER, D, DS, PG, n, nFile, i)
                Next
            End If

            '***read SUPPORT results
            ReadFileLineAndResetN(e, nFile, nC)
            ' Section header line, read only to move past it.
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadSupportResults(DS.Supports, nC, e, MyVER, D, nFile)

            n = n + 1
            UpdateProgressBar(PG, n)
            PG.Refresh()

            ' Two header lines come before the wale beam block.
            ReadFileLineAndResetN(e, nFile, nC)  'beam head
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadWaleBeam_Results(nC, e, MyVER, D, DS, PG, n, nFile)

            n = n + 1
            UpdateProgressBar(PG, n)
            PG.Refresh()


            '-read stage results
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)

            ' The stage reader is started with nC at 0.
            nC = 0
            ReadStageResultsDS(DS, nC, e, MyVER, D, nFile)

            n = n + 1
            UpdateProgressBar(PG, n)
            PG.Refresh()


            ReadFileLineAndResetN(e, nFile, nC) 'beam head
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadStageSettlementResults(DS.Stages, nC, e, MyVER, D, nFile)

            n += 1
            UpdateProgressBar(PG, n)
            PG.Refresh()

            ' Right wall settlement results are in the file only when UseRightWall is set, so this
            ' flag must match the one in force when the file was written.
            If DS.UseRightWall Then
                ReadFileLineAndResetN(e, nFile, nC) 'beam head
                GetTextToCharNew(e, nC, ControlChars.Cr)
                ReadStageSettlementResults(DS.StagesR, nC, e, MyVER, D, nFile)
                n += 1
                UpdateProgressBar(PG, n)
                PG.Refresh()
            End If


            ReadFileLineAndResetN(e, nFile, nC) 'beam head
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadFlownetResults(DS.Stages, nC, e, MyVER, D, nFile)

            n += 1
            UpdateProgressBar(PG, n)
            PG.Refresh()

            ' Same rule as for settlement: right wall flownet results are present only when
            ' UseRightWall is set.
            If DS.UseRightWall Then
                ReadFileLineAndResetN(e, nFile, nC) 'beam head
                GetTextToCharNew(e, nC, ControlChars.Cr)
                ReadFlownetResults(DS.StagesR, nC, e, MyVER, D, nFile)
                n += 1
                UpdateProgressBar(PG, n)
                PG.Refresh()
            End If

            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)

            i = i
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadSlopeOneDesignSection(DS, nC, e, MyVER, D, nFile)

            'slope stability
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            nC = 0
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            ReadSoilNailOneDS(DS, nC, e, MyVER, D, nFile)
            ReadFileLineAndResetN(e, nFile, nC)
            GetTextToCharNew(e, nC, ControlChars.Cr)
            nC = 0
        End Sub


        '*******************************************************************
        '*******************************************************************
        'print results for one stage
        'results exist in bottom 5 strips, all input exists
        'will print wp-haul,M,Mmax,Mmin,V,Vmax,Vmin,HTL,HTR,WpresL,WpresR,Wnet,iHydL,iHydR,r&Theta,Pmax,Pmin,SvL,SvR,SvTL,SvTR,EQI,EQJ,EQIw,EQJw,EI,EIeff,EIw,WI and WJ
        Public Sub WriteWallResults(ByRef MyW As ModMain.Wall, ByRef e As String, ByRef MyVER As Double, ByRef D As String, _
                 ByRef Pg As System.Windows.Forms.ProgressBar, ByRef PVAL As Integer, ByRef nFile As Integer)

            'the wall holds all the results
            'NOT paneled->panels are never considered after the results are found
            'each stage of excavation is considered separately
            'it is reasonable to include the results for all stages (wall is deepend and only then failiure controls)
            'each stage of excavation should be considered with the water tables, staged Sav and resting pressures happening in the specific stage
            'each stage cannot be of longer length than the wall itself
            'conclusion--stages should be noted as [nC][nST] for nC<=nST

            'Ignore the left and right water grids and the left and right Sv grids from waleBeam file
            'SUMMARY OF RESULTS
            'VI,VJ,F,HT,WpresL,WpresR,Wnet

            'write the wall identifier and number of stages the wall has
            'include the left water data
            Dim nST As Integer
            Dim nEL As Integer
            Try
                nEL = MyW.M.GetUpperBound(0)
                nST = MyW.M.GetUpperBound(1)
                ' Appended to whatever the caller already put in e. Example: 50 elements and 4
                ' stages with D = "," give "49,3", since both are upper bounds.
                e &= nEL & D & nST
            Catch ex As Exception
                ' Reached when M is Nothing. The -1 pair is written as this wall's count line, no
                ' further sections are written for this wall and the progress bar is not moved.
                e &= "-1" & D & "-1"
                PrintLine(nFile, e) : e = ""
                Exit Sub
            End Try


            ' This count line has elements first, while the table section writes stages first.
            PrintLine(nFile, e)
            e = ""

            WriteWallEnvelopeResultsToText(MyW, e, MyVER, D)
            'print the wall results table to a string and update the progress in a single line
            PVAL = PVAL + 1
            UpdateProgressBar(Pg, PVAL)
            Pg.Refresh()
            ' Each section is closed by a "*  " line.
            e &= "*  "
            PrintLine(nFile, e)
            e = ""

            WriteWallShearRequirements(MyW, e, MyVER, D)
            PVAL = PVAL + 1
            UpdateProgressBar(Pg, PVAL)
            Pg.Refresh()
            e &= "*  "
            PrintLine(nFile, e)
            e = ""

            WriteWallTableSummaryItems(MyW, e, MyVER, D)
            PVAL = PVAL + 1
            UpdateProgressBar(Pg, PVAL)
            Pg.Refresh()
            e &= "*  "
            PrintLine(nFile, e)
            e = ""

            ' Writes straight to nFile and advances PVAL once per stage itself. e is still empty
            ' here, so only the closing "*  " line follows.
            WriteWallTableResultsToText(MyW, MyVER, D, Pg, PVAL, nFile)
            e &= "*  "
            PrintLine(nFile, e)
            e = ""
            WriteWallSoilSpringResultsToText(MyW, MyVER, D, Pg, PVAL, nFile)
            e &= "*  "
            PrintLine(nFile, e)
            e = ""
        End Sub


        '***************************************************************
        '***************************************************************
        Public Sub WriteWallTableResultsToText(ByRef W As ModMain.Wall, ByRef MyVER As Double, ByRef D As String,
            ByRef PG As System.Windows.Forms.ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer)

            'write text to export from the table, frm main form
            'get the list showing wall results only to designer

            Dim s As String
            Dim sb As New System.Text.StringBuilder
            ' Writes one block per stage: a title, a heading row, a units row, then one row per
            ' element, with each column taken from W at (element, stage). Adds nST + 1 to PVAL on
            ' both the result and the no-result path.
            Dim nST As Integer
            Dim iSt As Integer
            Dim nEL As Integer
            Dim iEL As Integer
            Dim tU As String = MODprojectInfo.GeneralInfo.UnitF
            Dim lU As String = MODprojectInfo.GeneralInfo.UnitM
            Dim lD As String = MODprojectInfo.GeneralInfo.UnitD
            Dim tS As String = MODprojectInfo.GeneralInfo.UnitS
            Dim SX As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
            Dim LS As String = MODprojectInfo.GeneralInfo.UnitL

            'write the wall tag
            s = s & "* Wall " & W.Name & ", table of results"
            PrintLine(nFILE, s)
            s = ""

            'write stage and number of elements data 
            'only for result DATA (not geometry)
            'to facilitate opening the text file in a spreadsheet

            Try
                nEL = W.M.GetUpperBound(0)
                nST = W.M.GetUpperBound(1)
                ' A zero-length dimension gives an upper bound of -1. Throwing sends such a wall
                ' to the no-results marker below.
                If nST < 0 Or nEL < 0 Then Throw New Exception()
                ' The order here is stages then elements, the reverse of the count line written in
                ' WriteWallResults.
                s &= nST & D & nEL
                sb.Append(s).Append(vbNewLine)
                s = ""

                'write information to designer
                'dxSlave is available
                Dim MYB As Boolean
                ' When dxSlave is present, every data row gets one extra column, and the
                ' True/False line below tells a reader whether to expect it.
                If W.dxSlave Is Nothing Then
                    MYB = False
                Else
                    MYB = True
                End If

                s &= MYB & D
                sb.Append(s).Append(vbNewLine)
                s = ""

                'VERIFY THAT UPPER GRIDS ARE OF THE BOTTOM GRIDS PROPER SIZE
                If Not W.FIC.GetUpperBound(0) = nEL Then
                    ReDim W.FIC(nEL, nST)
                End If
                If Not W.FIS.GetUpperBound(0) = nEL Then
                    ReDim W.FIS(nEL, nST)
                End If


                For iSt = 0 To nST
                    s = s & "* Wall Results: " & W.Name & ", Stage " & iSt & ", for wall spacing " & W.S & vbNewLine

                    'write the first line: headings
                    s = s & "EL" & D
                    s = s & "M" & D
                    s = s & "VI" & D
                    s = s & "VJ" & D
                    s = s & "dx" & D
                    If MYB Then s = s & "dxSlave" & D
                    s = s & "P" & D
                    s = s & "HTL" & D
                    s = s & "HTR" & D
                    s = s & "WpresL" & D
                    s = s & "WpresR" & D
                    s = s & "Wnet" & D
                    s = s & "iHydL" & D
                    s = s & "iHydR" & D
                    s = s & "TpresI" & D
                    s = s & "TpresJ" & D
                    ' WpresL and WpresR appear a second time, and the data row writes the same
                    ' arrays again at this position, so headings and values stay aligned.
                    s = s & "WpresL" & D
                    s = s & "WpresR" & D
                    s = s & "QpresI" & D
                    s = s & "QpresJ" & D

                    s = s & "SvL" & D
                    s = s & "SvR" & D
                    s = s & "SvTL" & D
                    s = s & "SvTR" & D

                    s = s & "EQI" & D
                    s = s & "EQJ" & D
                    s = s & "EQIw" & D
                    s = s & "EQJw" & D

                    s = s & "MultL" & D
                    s = s & "MultR" & D
                    s = s & "VultL" & D
                    s = s & "VultR" & D

                    s = s & "EI" & D
                    s = s & "EIeff" & D

                    'maxRAD is not important
                    s = s & "an" & D

                    s = s & "WI" & D
                    s = s & "WJ" & D
                    s = s & "WIL" & D
                    s = s & "WJL" & D
                    s = s & "STR" & D
                    s = s & "STRM" & D
                    s = s & "STRV" & D
                    s = s & "FIC" & D
                    s &= "FIS" & vbNewLine

                    'write the next line: UNITS
                    s = s & LS & D
                    s = s & lU & D
                    s = s & tU & D
                    s = s & tU & D
                    s = s & lD & D
                    If MYB Then s = s & lD & D
                    s = s & tU & D
                    s = s & LS & D
                    s = s & LS & D

                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D

                    s = s & "-" & D
                    s = s & "-" & D

                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D

                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D

                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D
                    s = s & tS & D

                    s = s & tS & D
                    s = s & tS & D

                    s = s & lU & D
                    s = s & lU & D
                    s = s & lU & D
                    s = s & lU & D

                    s = s & "-" & D
                    s = s & "-" & D
                    s = s & "RAD" & D
                    s = s & tU & D
                    s = s & tU & D
                    s = s & SX & D
                    s = s & SX & D
                    s = s & "-" & D
                    s = s & "-" & D
                    s = s & "-" & D
                    s = s & "-" & D

                    s &= "-"
                    sb.Append(s).Append(vbNewLine)
                    s = ""

                    ' nEL + 1 rows per stage, starting with element 0.
                    For iEL = 0 To nEL
                        'element data
                        s = s & W.EL(iEL) & D
                        s = s & W.M(iEL, iSt) & D
                        s = s & W.VI(iEL, iSt) & D
                        s = s & W.VJ(iEL, iSt) & D
                        s = s & W.dx(iEL, iSt) & D
                        If MYB Then s = s & W.dxSlave(iEL, iSt) & D

                        'major water pressure results
                        s = s & W.P(iEL, iSt) & D
                        s = s & W.HTL(iEL, iSt) & D
                        s = s & W.HTR(iEL, iSt) & D
                        s = s & W.WpresL(iEL, iSt) & D
                        s = s & W.WpresR(iEL, iSt) & D
                        s = s & W.Wnet(iEL, iSt) & D
                        s = s & W.iHydL(iEL, iSt) & D
                        s = s & W.iHydR(iEL, iSt) & D
                        s = s & W.TpresI(iEL, iSt) & D
                        s = s & W.TpresJ(iEL, iSt) & D
                        s = s & W.WpresL(iEL, iSt) & D
                        s = s & W.WpresR(iEL, iSt) & D
                        s = s & W.QpresI(iEL, iSt) & D
                        s = s & W.QpresJ(iEL, iSt) & D

                        'spring capacity
                        s = s & W.SvL(iEL, iSt) & D
                        s = s & W.SvR(iEL, iSt) & D
                        s = s & W.SvTL(iEL, iSt) & D
                        s = s & W.SvTR(iEL, iSt) & D

                        'interface forces and water adjustments
                        s = s & W.EQI(iEL, iSt) & D
                        s = s & W.EQJ(iEL, iSt) & D
                        s = s & W.EQIw(iEL, iSt) & D
                        s = s & W.EQJw(iEL, iSt) & D

                        'interior forces and capacities
                        s = s & W.MultL(iEL, iSt) & D
                        s = s & W.MultR(iEL, iSt) & D
                        s = s & W.VultL(iEL, iSt) & D
                        s = s & W.VultR(iEL, iSt) & D

                        'wall constants
                        s = s & W.EI(iEL, iSt) & D
                        s = s & W.EIeff(iEL, iSt) & D
                        'maxRAD is not important
                        s = s & W.an(iEL, iSt) & D

                        'overburden adjustment
                        s = s & W.WI(iEL, iSt) & D
                        s = s & W.WJ(iEL, iSt) & D
                        s = s & W.WIL(iEL, iSt) & D
                        s = s & W.WJL(iEL, iSt) & D

                        'interface stress check
                        s = s & W.StressCheck(iEL, iSt) & D
                        s = s & W.StressCheckM(iEL, iSt) & D
                        s = s & W.StressCheckV(iEL, iSt) & D

                        s = s & W.FIC(iEL, iSt) & D
                        s &= W.FIS(iEL, iSt)
                        sb.Append(s).Append(vbNewLine)
                        s = ""

                    Next
                    ' One progress step per stage.
                    PVAL = PVAL + 1
                    UpdateProgressBar(PG, PVAL)
                    PG.Refresh()
                Next
                Print(nFILE, sb.ToString())
            Catch ex As Exception
                ' The -1 pair uses the same stage-then-element order as a valid count line.
                s = ""
                nST = -1
                nEL = -1
                s = s & nST & D & nEL & vbNewLine
                s &= "* results for this wall do not exist."
                PrintLine(nFILE, s)
                s = ""
                ' Uses the class field, because the local nST has just been set to -1.
                PVAL = PVAL + (Me.nST + 1)
                UpdateProgressBar(PG, PVAL)
                PG.Refresh()
            End Try

        End Sub

        '*************************************************************************

        Public Sub WriteWallTableSummaryItems(ByRef W As ModMain.Wall, ByRef e As String, ByRef MyVER As Double, ByRef D As String)


            ' Writes one row per stage, 0 to nST, of stage maxima and Lag values. The count line
            ' holds the upper bound, so 3 means four rows. Every per-stage array used below needs
            ' at least nST + 1 entries.
            Dim i As Integer
            Dim nST As Integer
            Dim tU As String = MODprojectInfo.GeneralInfo.UnitF
            Dim lU As String = MODprojectInfo.GeneralInfo.UnitM
            Dim lD As String = MODprojectInfo.GeneralInfo.UnitD
            Dim tS As String = MODprojectInfo.GeneralInfo.UnitS
            Dim SX As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
            Dim LS As String = MODprojectInfo.GeneralInfo.UnitL

            '*********
            'original load distribution iExc and last stage considered
            'iSur coorespond to each of the stages
            'Mmax,Mmin,Vmax,Vmin,Pmax,Pmin and STRmax
            'refers to each of the stages within the Max Stage bounds
            'Lag values are values between nominal and iExc=nST (last/deepest stage bounds)
            e = e & "* Wall " & W.Name & ", table of summary and other results" & vbNewLine
            Dim nStart As Integer = e.Length

            Try
                'write stage and whether results exist
                nST = W.M.GetUpperBound(1)
                ' A missing stage dimension (upper bound -1) is written as the -1 marker followed
                ' by a comment line.
                If nST < 0 Then Throw New Exception()
                e &= nST & vbNewLine

                'write the titles
                e &= "Stage" & D
                e &= "iExc" & D
                e &= "iSur" & D
                e &= "MmaxST" & D
                e &= "MminST" & D
                e &= "VmaxST" & D
                e &= "VminST" & D
                e &= "PmaxST" & D
                e &= "PminST" & D

                e &= "STRmaxMST" & D
                e &= "STRmaxVST" & D
                e &= "STRmaxST" & D

                e &= "LagPressure" & D
                e &= "LagMcap" & D
                e &= "LagVcap" & D
                e &= "LagM" & D
                e &= "LagV" & D
                e &= "LagFSv" & D
                e &= "LagFSm" & D
                e &= "LagP" & vbNewLine

                For i = 0 To nST
                    e &= i & D
                    e &= W.iExc(i) & D
                    e &= W.iSur(i) & D
                    e &= W.MmaxST(i) & D
                    e &= W.MminST(i) & D
                    e &= W.VmaxST(i) & D
                    e &= W.VminST(i) & D
                    e &= W.PmaxST(i) & D
                    e &= W.PminST(i) & D
                    e &= W.STRmaxMST(i) & D
                    e &= W.STRmaxVST(i) & D
                    e &= W.STRmaxST(i) & D
                    e &= W.LagPressure(i) & D
                    e &= W.LagMcap(i) & D
                    e &= W.LagVcap(i) & D
                    e &= W.LagM(i) & D
                    e &= W.LagV(i) & D
                    e &= W.LagFSv(i) & D
                    e &= W.LagFSm(i) & D
                    e &= W.LagP(i) & vbNewLine
                Next
            Catch ex As Exception
                e = e.Substring(0, nStart)
                nST = -1
                e &= nST & vbNewLine
                e &= "* results for this wall do not exist." & vbNewLine
            End Try

        End Sub

        'write out the shear reinforcement check results
        Public Sub WriteWallShearRequirements(ByRef W As ModMain.Wall, ByRef e As String, ByRef MyVER As Double, ByRef D As String)

            ' Writes one heading row and one value row per wall, with Boolean fields written as
            ' True or False. There is no exception handling here, so a failure reaches the caller.
            e &= "* Shear reinforcement check results, S= reinforcement spacing" & vbNewLine

            e &= "Checked" & D
            e &= "MeetMinA" & D
            e &= "MinACode" & D
            e &= "MaxS_V" & D
            e &= "MinS_V" & D
            e &= "Meet_S" & D
            e &= "MinSize" & D
            e &= "Meet_MinSize" & vbNewLine

            e &= W.Shear_ReinforcementIsChecked & D
            e &= W.Shear_MeetsMinArea & D
            e &= W.Shear_MinShearAreaCode & D
            e &= W.Shear_MaxSpaceV & D
            e &= W.Shear_MinSpaceV & D
            e &= W.Shear_MeetsSpacing & D
            e &= W.Shear_MinSize & D
            e &= W.Shear_MeetsMinSize & vbNewLine


        End Sub

    End Class

End Module
