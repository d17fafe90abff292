' Reads whitespace-separated numeric tables from a text file already opened by number, one line
' per row, into up to eight parallel Double arrays until a line reading exactly "\END". One
' overload can also carry on past a set number of "\END" markers, joining the rows of later blocks
' onto the same arrays. ReadFileLineAndResetN supplies each line with a trailing newline and
' resets the caller's parse cursor, and both parsers depend on that. A clay check offers to lower
' each clay layer's FRpeak and recompute its Rankine coefficients. A test routine lists equivalent
' wedge Ka and Kp values in a message box.
Imports System.Web
Imports ModBorings
Imports MODsoils
Imports MOD_SoilCodes
Imports MOD_DesignSections
Imports ModMain
Imports MOD_Piles
Partial Module MOD_PARATIE
    ''' <summary>
    ''' Row J of the file lands at index J of each array, and nPARAM tokens are read per line. A
    ''' parameter array is resized and written only when its RedimK flag is True and nPARAM reaches
    ''' its position. Each line must hold at least nPARAM numbers. The block must end with "\END"
    ''' before end of file, because the reader does not stop on its own.
    ''' </summary>
    Public Function PAR_ToPARAM_upTo8_NEW(ByRef PAR1() As Double, ByRef PAR2() As Double, ByRef PAR3() As Double, ByRef PAR4() As Double, ByRef PAR5() As Double, ByRef PAR6() As Double, ByRef PAR7() As Double, ByRef PAR8() As Double, _
                          ByVal Redim1 As Boolean, ByVal Redim2 As Boolean, ByVal Redim3 As Boolean, ByVal Redim4 As Boolean, ByVal Redim5 As Boolean, ByVal Redim6 As Boolean, ByVal Redim7 As Boolean, ByVal Redim8 As Boolean, ByVal nPARAM As Integer, ByRef nFILE As Integer) As Integer

        Dim J, s, t, YesWallOpt As Integer
        Dim sj, sl, sT2 As String
        Dim EL1, EL2, EL3, EL4, EL5, EL6, EL7, EL8 As String 'STRING OF ELEMENTS TO BE PARSED
        Dim PARAM11, PARAM2, PARAM3, PARAM4, PARAM5, PARAM6, PARAM7, PARAM8 As String 'STRING OF PARAMETERS EXTRACTED FROM ELn
        Dim Op1 As Integer
        Dim buffer As String
        Dim r As Boolean
        'NOT USED YET

        If Redim1 And nPARAM >= 1 Then ReDim Preserve PAR1(0)
        ' These calls shrink each array to a single element, keeping index 0. If the first line is
        ' already "\END", the arrays keep that one element while no row was read, so array length
        ' alone cannot tell an empty block from a one-row block.
        If Redim2 And nPARAM >= 2 Then ReDim Preserve PAR2(0)
        If Redim3 And nPARAM >= 3 Then ReDim Preserve PAR3(0)
        If Redim4 And nPARAM >= 4 Then ReDim Preserve PAR4(0)
        If Redim5 And nPARAM >= 5 Then ReDim Preserve PAR5(0)
        If Redim6 And nPARAM >= 6 Then ReDim Preserve PAR6(0)
        If Redim7 And nPARAM >= 7 Then ReDim Preserve PAR7(0)
        If Redim8 And nPARAM >= 8 Then ReDim Preserve PAR8(0)

        ' J starts one below zero so that the first data line increments it to index 0.
        J = -1

21:     Op1 = 0
        ' The reader sets Op1 back to 0, so every line is parsed from its first character.
        ReadFileLineAndResetN(buffer, nFILE, Op1)
        ' input -->buffer


        s = buffer.IndexOf(vbNewLine, Op1)

        ' s is the position of the newline the reader appended, so EL1 is the bare line. The
        ' "\END" test is an exact match: a line with surrounding spaces or in lower case is parsed
        ' as data.
        EL1 = buffer.Substring(Op1, s - Op1)

        'STOP AT THE \END LINE
        If EL1 = "\END" Then GoTo 22
        ' The two appended spaces guarantee the last token is followed by a space, so IndexOf(" ")
        ' below finds its end. For example, "1.5 2" becomes "1.5 2  " plus newline, and the second
        ' token ends at index 5.
        buffer = EL1 & "  " & vbNewLine
        ' The engine writes decimal points; CDbl below reads the machine's separator.
        If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then buffer = buffer.Replace(".", ",")


        J = J + 1

        ' ReDim Preserve grows each array by one element per row and keeps the earlier rows.
        If Redim1 And nPARAM >= 1 Then ReDim Preserve PAR1(J)
        If Redim2 And nPARAM >= 2 Then ReDim Preserve PAR2(J)
        If Redim3 And nPARAM >= 3 Then ReDim Preserve PAR3(J)
        If Redim4 And nPARAM >= 4 Then ReDim Preserve PAR4(J)
        If Redim5 And nPARAM >= 5 Then ReDim Preserve PAR5(J)
        If Redim6 And nPARAM >= 6 Then ReDim Preserve PAR6(J)
        If Redim7 And nPARAM >= 7 Then ReDim Preserve PAR7(J)
        If Redim8 And nPARAM >= 8 Then ReDim Preserve PAR8(J)


        'READ VALUES UNTIL EOL
23:     sj = buffer.Substring(Op1, 1)
        ' Only the space character counts as a separator; a tab stays inside a token and makes
        ' CDbl fail.
        If sj = " " Then
            Op1 = Op1 + 1
            GoTo 23
        End If

        ' If the line has fewer than nPARAM tokens, the skip loop stops on the carriage return,
        ' IndexOf returns -1 and the Substring below throws.
        t = buffer.IndexOf(" ", Op1)

        PARAM11 = buffer.Substring(Op1, t - Op1)
        ' PAR1 is written even when Redim1 is False, so in that case the caller must already have
        ' sized PAR1 to hold every row.
        PAR1(J) = CDbl(PARAM11)
        Op1 = t + 1


        'READ UNTIL END OF LINE

        If nPARAM = 1 Then GoTo 10

24:     PARAM2 = buffer.Substring(Op1, 1)
        If PARAM2 = " " Then
            Op1 = Op1 + 1
            GoTo 24
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM2 = buffer.Substring(Op1, t - Op1)
        ' When Redim2 is False the token is still stepped over but its value is discarded; the
        ' same holds for the later parameters.
        If Redim2 Then
            PAR2(J) = CDbl(PARAM2)
            sT2 = sT2 & PARAM2 & vbNewLine
        End If

        Op1 = t + 1
        If nPARAM = 2 Then GoTo 10

25:     PARAM3 = buffer.Substring(Op1, 1)
        If PARAM3 = " " Then
            Op1 = Op1 + 1
            GoTo 25
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM3 = buffer.Substring(Op1, t - Op1)
        If Redim3 Then PAR3(J) = CDbl(PARAM3)

        Op1 = t + 1
        If nPARAM = 3 Then GoTo 10

26:     PARAM4 = buffer.Substring(Op1, 1)
        If PARAM4 = " " Then
            Op1 = Op1 + 1
            GoTo 26
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM4 = buffer.Substring(Op1, t - Op1)
        If Redim4 Then PAR4(J) = CDbl(PARAM4)

        Op1 = t + 1
        If nPARAM = 4 Then GoTo 10

27:     PARAM5 = buffer.Substring(Op1, 1)
        If PARAM5 = " " Then
            Op1 = Op1 + 1
            GoTo 27
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM5 = buffer.Substring(Op1, t - Op1)
        If Redim5 Then PAR5(J) = CDbl(PARAM5)

        Op1 = t + 1
        If nPARAM = 5 Then GoTo 10

28:     PARAM6 = buffer.Substring(Op1, 1)
        If PARAM6 = " " Then
            Op1 = Op1 + 1
            GoTo 28
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM6 = buffer.Substring(Op1, t - Op1)
        If Redim6 Then PAR6(J) = CDbl(PARAM6)

        Op1 = t + 1
        If nPARAM = 6 Then GoTo 10

29:     PARAM7 = buffer.Substring(Op1, 1)
        If PARAM7 = " " Then
            Op1 = Op1 + 1
            GoTo 29
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM7 = buffer.Substring(Op1, t - Op1)
        If Redim7 Then PAR7(J) = CDbl(PARAM7)

        Op1 = t + 1
        If nPARAM = 7 Then GoTo 10

30:     PARAM8 = buffer.Substring(Op1, 1)
        If PARAM8 = " " Then
            Op1 = Op1 + 1
            GoTo 30
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM8 = buffer.Substring(Op1, t - Op1)
        If Redim8 Then PAR8(J) = CDbl(PARAM8)

        Op1 = t + 1

10:     t = buffer.IndexOf(vbNewLine, Op1) + 2

        ' Any tokens beyond the first nPARAM on a line are ignored.
        Op1 = t
        GoTo 21
        'STOP AT THE \END LINE
22:
        ' The read that found "\END" had just set Op1 to 0, so the value returned is 0; callers
        ' get the row count from the arrays' upper bound.
        Return Op1

    End Function
    ''' <summary>
    ''' Parses rows like the overload above. When OptionSkipEndsB is True it passes the first
    ''' SkipEnds "\END" markers, skipping up to SkipLines + 2 lines after each one looking for a
    ''' "\START" line, and stops at the next "\END" after that.
    ''' </summary>
    Public Function PAR_ToPARAM_upTo8_NEW(ByRef PAR1() As Double, ByRef PAR2() As Double, ByRef PAR3() As Double, ByRef PAR4() As Double, ByRef PAR5() As Double, ByRef PAR6() As Double, ByRef PAR7() As Double, ByRef PAR8() As Double, _
                          ByVal Redim1 As Boolean, ByVal Redim2 As Boolean, ByVal Redim3 As Boolean, ByVal Redim4 As Boolean, ByVal Redim5 As Boolean, ByVal Redim6 As Boolean, ByVal Redim7 As Boolean, ByVal Redim8 As Boolean, ByVal nPARAM As Integer, ByRef nFILE As Integer _
                          , ByRef OptionSkipEndsB As Boolean, ByRef SkipEnds As Integer, ByRef SkipLines As Integer) As Integer

        Dim J, s, t, YesWallOpt As Integer
        Dim sj, sl, sT2 As String
        Dim EL1, EL2, EL3, EL4, EL5, EL6, EL7, EL8 As String 'STRING OF ELEMENTS TO BE PARSED
        Dim PARAM11, PARAM2, PARAM3, PARAM4, PARAM5, PARAM6, PARAM7, PARAM8 As String 'STRING OF PARAMETERS EXTRACTED FROM ELn
        Dim Op1 As Integer
        Dim buffer As String
        Dim r As Boolean
        ' Counts the "\END" markers already passed in this call; it is compared with SkipEnds.
        Dim nSkipEnds As Integer = 0
        'NOT USED YET


        If Redim1 And nPARAM >= 1 Then ReDim Preserve PAR1(0)
        If Redim2 And nPARAM >= 2 Then ReDim Preserve PAR2(0)
        If Redim3 And nPARAM >= 3 Then ReDim Preserve PAR3(0)
        If Redim4 And nPARAM >= 4 Then ReDim Preserve PAR4(0)
        If Redim5 And nPARAM >= 5 Then ReDim Preserve PAR5(0)
        If Redim6 And nPARAM >= 6 Then ReDim Preserve PAR6(0)
        If Redim7 And nPARAM >= 7 Then ReDim Preserve PAR7(0)
        If Redim8 And nPARAM >= 8 Then ReDim Preserve PAR8(0)

        J = -1

21:
        Op1 = 0

        ReadFileLineAndResetN(buffer, nFILE, Op1)
        s = buffer.IndexOf(vbNewLine, Op1)

        ' Here the separator replacement is applied to EL1 before the "\END" test; "\END" contains
        ' no dot, so the test is unaffected.
        EL1 = buffer.Substring(Op1, s - Op1)
        ' The engine writes decimal points; CDbl below reads the machine's separator.
        If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then EL1 = EL1.Replace(".", ",")

        ' With the option off, this behaves exactly like the overload without skip parameters.
        If OptionSkipEndsB = False Then
            'STOP AT THE \END LINE
            If EL1 = "\END" Then GoTo 22
            buffer = EL1 & "  " & vbNewLine
        Else
            'BEGINS AND SKIP THE FIRST SkipLines after skipEnds of \END-%START   
            If EL1 = "\END" Then
                'I Skip a \Start-End block
                If nSkipEnds < SkipEnds Then
                    ' Example: with SkipEnds = 1 and SkipLines = 1, the first "\END" sets the
                    ' count to 1 and scans at most 3 lines for "\START". The next "\END" finds 1
                    ' not below 1 and ends the read.
                    nSkipEnds = nSkipEnds + 1
                    'And start again and go to the beginning of next \Start-End block
                    For i = 1 To SkipLines + 2
                        'Here i should jump after SkipLines after \END - \START
                        ReadFileLineAndResetN(buffer, nFILE, Op1)
                        ' The "\START" line itself is consumed, so the next read at 21 takes the
                        ' first data line of the new block. If no "\START" appears within the
                        ' scanned lines, the line after them is read as data.
                        If buffer.StartsWith("\START") Then GoTo 21
                    Next
                    GoTo 21
                Else
                    GoTo 22
                End If
            End If
            buffer = EL1 & "  " & vbNewLine
        End If


        ' J is not reset when a block is skipped, so rows from every passed block and the final
        ' block are concatenated in file order.
        J = J + 1

        If Redim1 And nPARAM >= 1 Then ReDim Preserve PAR1(J)
        If Redim2 And nPARAM >= 2 Then ReDim Preserve PAR2(J)
        If Redim3 And nPARAM >= 3 Then ReDim Preserve PAR3(J)
        If Redim4 And nPARAM >= 4 Then ReDim Preserve PAR4(J)
        If Redim5 And nPARAM >= 5 Then ReDim Preserve PAR5(J)
        If Redim6 And nPARAM >= 6 Then ReDim Preserve PAR6(J)
        If Redim7 And nPARAM >= 7 Then ReDim Preserve PAR7(J)
        If Redim8 And nPARAM >= 8 Then ReDim Preserve PAR8(J)


        'READ VALUES UNTIL EOL
23:     sj = buffer.Substring(Op1, 1)
        If sj = " " Then
            Op1 = Op1 + 1
            GoTo 23
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM11 = buffer.Substring(Op1, t - Op1)
        PAR1(J) = CDbl(PARAM11)
        Op1 = t + 1


        'READ UNTIL END OF LINE

        If nPARAM = 1 Then GoTo 10

24:     PARAM2 = buffer.Substring(Op1, 1)
        If PARAM2 = " " Then
            Op1 = Op1 + 1
            GoTo 24
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM2 = buffer.Substring(Op1, t - Op1)
        If Redim2 Then
            PAR2(J) = CDbl(PARAM2)
            sT2 = sT2 & PARAM2 & vbNewLine
        End If

        Op1 = t + 1
        If nPARAM = 2 Then GoTo 10

25:     PARAM3 = buffer.Substring(Op1, 1)
        If PARAM3 = " " Then
            Op1 = Op1 + 1
            GoTo 25
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM3 = buffer.Substring(Op1, t - Op1)
        If Redim3 Then PAR3(J) = CDbl(PARAM3)

        Op1 = t + 1
        If nPARAM = 3 Then GoTo 10

26:     PARAM4 = buffer.Substring(Op1, 1)
        If PARAM4 = " " Then
            Op1 = Op1 + 1
            GoTo 26
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM4 = buffer.Substring(Op1, t - Op1)
        If Redim4 Then PAR4(J) = CDbl(PARAM4)

        Op1 = t + 1
        If nPARAM = 4 Then GoTo 10

27:     PARAM5 = buffer.Substring(Op1, 1)
        If PARAM5 = " " Then
            Op1 = Op1 + 1
            GoTo 27
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM5 = buffer.Substring(Op1, t - Op1)
        If Redim5 Then PAR5(J) = CDbl(PARAM5)

        Op1 = t + 1
        If nPARAM = 5 Then GoTo 10

28:     PARAM6 = buffer.Substring(Op1, 1)
        If PARAM6 = " " Then
            Op1 = Op1 + 1
            GoTo 28
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM6 = buffer.Substring(Op1, t - Op1)
        If Redim6 Then PAR6(J) = CDbl(PARAM6)

        Op1 = t + 1
        If nPARAM = 6 Then GoTo 10

29:     PARAM7 = buffer.Substring(Op1, 1)
        If PARAM7 = " " Then
            Op1 = Op1 + 1
            GoTo 29
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM7 = buffer.Substring(Op1, t - Op1)
        If Redim7 Then PAR7(J) = CDbl(PARAM7)

        Op1 = t + 1
        If nPARAM = 7 Then GoTo 10

30:     PARAM8 = buffer.Substring(Op1, 1)
        If PARAM8 = " " Then
            Op1 = Op1 + 1
            GoTo 30
        End If

        t = buffer.IndexOf(" ", Op1)

        PARAM8 = buffer.Substring(Op1, t - Op1)
        If Redim8 Then PAR8(J) = CDbl(PARAM8)

        Op1 = t + 1

10:
        t = buffer.IndexOf(vbNewLine, Op1) + 2

        Op1 = t
        GoTo 21
        'STOP AT THE \END LINE
22:
        ' As in the other overload, Op1 was reset by the last read, so this returns 0.
        Return Op1

    End Function

    ''' <summary>
    ''' Appends a newline so the parsers can find the line end with IndexOf(vbNewLine), and resets
    ''' the caller's cursor to 0. LineInput raises an exception once the file is exhausted.
    ''' </summary>
    Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer)
        e = LineInput(nFILE) + vbNewLine
        n = 0
    End Sub
    Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer, ByRef skipNlines As Integer)
        ' Discards skipNlines lines before reading; zero or a negative count discards none.
        For i = 0 To skipNlines - 1
            'Skip N lines
            Dim Nskip = LineInput(nFILE)
        Next
        e = LineInput(nFILE) + vbNewLine
        n = 0
    End Sub

    ''' <summary>
    ''' Flags clay layers whose critical-state angle FRcv is not above the peak angle FRpeak. If the
    ''' user agrees, it replaces FRpeak with a reduced angle and recomputes KaP and KpP from it.
    ''' </summary>
    Public Sub PARATIE_CLAY_FcvFpeakLimit(ByRef MyB As Boring, ByRef SL() As Soil)
        Dim sMSG As String
        Dim LMax, ss As Integer
        Dim bCheck As Boolean
        Try
            ' Layers are scanned from index 1, so the layer at index 0 is never checked or
            ' changed.
            LMax = MyB.Layers.GetUpperBound(0)
            For ss = 1 To LMax
                If SL(MyB.Layers(ss)).IsClay Then
                    ' Because the test is <=, a peak angle equal to or larger than FRcv is
                    ' flagged, not only an equal one.
                    If SL(MyB.Layers(ss)).FRcv <= SL(MyB.Layers(ss)).FRpeak Then
                        bCheck = True
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        
        ' Exceptions in the scan are swallowed. A layer flagged before the exception still
        ' triggers the prompt, and if the upper bound could not be read, LMax stays 0 and nothing
        ' happens.
        If bCheck Then
            sMSG = "One or more clay layers has Fcv = Fpeak " & vbNewLine
            sMSG = sMSG + "this might result in the model not converging." & vbNewLine
            sMSG = sMSG + "It is recommended to use a smaller Fpeak than Fcv (see theory manual)" & vbNewLine
            sMSG = sMSG + "Use typical Fpeak = Fcv/ 1.5 when applicable (KaPeak and KpPeak will also be recalculated)?"
            If MsgBox(sMSG, MsgBoxStyle.YesNo, "Warning: Fcv = Fpeak for clay") = MsgBoxResult.Yes Then
                For ss = 1 To LMax
                    If SL(MyB.Layers(ss)).IsClay Then
                        If SL(MyB.Layers(ss)).FRcv <= SL(MyB.Layers(ss)).FRpeak Then
                            ' The tangent of FRcv is divided by 1.5 and converted back to degrees,
                            ' rounded to 3 decimals. For example, FRcv = 30 gives tan 0.5774, then
                            ' 0.3849, and FRpeak = 21.052.
                            SL(MyB.Layers(ss)).FRpeak = Math.Round(Math.Atan(Math.Tan(SL(MyB.Layers(ss)).FRcv * Math.PI / 180) / 1.5) * 180 / Math.PI, 3)
                            ' KaP and KpP are recomputed from the new FRpeak, with 0 as the second
                            ' argument, so they match the changed angle.
                            SL(MyB.Layers(ss)).KaP = Rankine_Ka(SL(MyB.Layers(ss)).FRpeak, 0)
                            SL(MyB.Layers(ss)).KpP = Rankine_Kp(SL(MyB.Layers(ss)).FRpeak, 0)
                        End If
                    End If
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Computes equivalent active and then passive wedge coefficients for wall iW on side DR_Side,
    ''' using the soil code chosen for MyN. It shows each index's values, with the critical-state
    ''' and peak variants, in one message box.
    ''' </summary>
    Public Sub GenerateEquivalentKaKpTest(ByRef DS As DesignSection, ByRef MyN As Integer, ByRef iW As Integer, ByRef DR_Side As Integer, ByVal MySoils() As Soil)

        Dim KaWedge(), KpWedge(), KpCV(), KpPK(), KaCV(), KaPK() As Double
        Dim RXpassCV(), RXpassPK(), RXpass(), RXactCV(), RXactPK(), RXact() As Double
        Dim Xcrit(), Zcrit(), cNew() As Double
        Dim XcritP(), ZcritP(), cNewP() As Double
        Dim j, jMAX As Integer
        Dim MySoilCode As General_SoilCode
        Dim MSG As String
        Dim bIsLayered As Boolean = True
        Dim sOut1, sOut2 As String


        ' MySoilCode is filled here and passed to both wedge calculations below.
        Return_TempUserCode(MyN, DS, 0, MySoilCode)
        GenerateEquivalentKa(MyN, DS, DR_Side, DS.MyWall(iW), iW, KaWedge, MySoils, MySoilCode, RXact, Xcrit, Zcrit, cNew, bIsLayered, True, RXactCV, RXactPK, KaCV, KaPK, sOut1, sOut2)
        ' Rows are listed from index 1, so index 0 is not shown. cNew, Xcrit, Zcrit and the RX,
        ' KaCV and KaPK arrays must have at least as many elements as KaWedge.
        jMAX = KaWedge.GetUpperBound(0)
        For j = 1 To jMAX
            MSG = MSG + "KaWedge(" + j.ToString + ")=" + Math.Round(KaWedge(j), 3).ToString + ", cNew= " + Math.Round(cNew(j), 3).ToString + ", Xcrit= " + Math.Round(Xcrit(j), 3).ToString + _
                                                                       ", Zcrit= " + Math.Round(Zcrit(j), 3).ToString + " RXact= " + Math.Round(RXact(j), 2).ToString + vbNewLine
            MSG = MSG + "        KaCV= " + Math.Round(KaCV(j), 3).ToString + ", KaPK= " + Math.Round(KaPK(j), 3).ToString + ", RXactCV= " + Math.Round(RXactCV(j), 2).ToString + ", RXactPK= " + Math.Round(RXactPK(j), 2).ToString + vbNewLine
        Next
        ' The passive run reuses sOut1 and sOut2, overwriting what the active run left in them.
        GenerateEquivalentKp(MyN, DS, DR_Side, DS.MyWall(iW), iW, KpWedge, MySoils, MySoilCode, RXpass, XcritP, ZcritP, cNewP, bIsLayered, True, RXpassCV, RXpassPK, KpCV, KpPK, sOut1, sOut2)
        jMAX = KpWedge.GetUpperBound(0)
        MSG = MSG + vbNewLine
        For j = 1 To jMAX
            MSG = MSG + "KpWedge(" + j.ToString + ")=" + Math.Round(KpWedge(j), 3).ToString + ", cNew= " + Math.Round(cNewP(j), 3).ToString + ", XcritP= " + Math.Round(XcritP(j), 3).ToString + _
                                                                                                                                    ", ZcritP= " + Math.Round(ZcritP(j), 3).ToString + " RXpass= " + Math.Round(RXpass(j), 2).ToString + vbNewLine
            MSG = MSG + "        KpCV= " + Math.Round(KpCV(j), 3).ToString + ", KpPK= " + Math.Round(KpPK(j), 3).ToString + ", RXpassCV= " + Math.Round(RXpassCV(j), 2).ToString + ", RXpassPK= " + Math.Round(RXpassPK(j), 2).ToString + vbNewLine
        Next
        ' K values, cNew and the critical coordinates are shown to 3 decimals and the RX values to
        ' 2.
        MsgBox(MSG, , "Wedge Ka Test")
    End Sub

End Module
