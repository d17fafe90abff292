' Converts crew prices and productivity between imperial and metric units and between currencies,
' and writes and reads a construction team's settings and nested crews as delimited text. Unit
' conversion divides the per-unit prices INST and MAT by a factor and multiplies PROD by the same
' factor. MODIFY_UNITS_TEAM applies a currency factor and this unit conversion to every crew
' nested under a team. TEAM_From_String reads back the layout TEAM_TO_STRING writes, in the same
' order, moving a cursor n passed by reference through the text. Each crew record in that text is
' parsed by Crew_From_String, which expects tab-separated fields.
Imports NORNETO.MOD_DesignSections

Partial Module MOD_ProjectManagement


    ''' <summary>
    ''' Rescales a crew by the currency factor CS.CUR.CONV, then changes its units. MyI = 2 converts
    ''' imperial labels to metric, MyI = 1 converts metric to imperial, and any other value skips
    ''' the unit step. The currency step runs whatever MyI is.
    ''' </summary>
    Public Sub MODIFY_DatabaseCREW_UNITS(ByRef C As Crew, ByRef CS As COST, ByRef MyI As Integer)
        '******************************
        Dim NewUnit As String
        Dim cF As Double


        Dim myConv As Double = 1.0#
        ' Only the prices MAT and INST are money, so only they scale here. PROD is left alone.
        ' Example: INST 12.5 with CONV 0.9 becomes 11.25.
        myConv = CS.CUR.CONV


        C.INST *= myConv
        C.MAT *= myConv

        C.INST = Math.Round(C.INST, 3)
        C.MAT = Math.Round(C.MAT, 3)

        ' Starting at 1 means a label that matches none of the tests below leaves the numbers
        ' unscaled.
        cF = 1.0#
        If MyI = 2 Then
            Try
                ' A null C.UN throws here, and the empty Catch then leaves the unit step undone.
                ' An empty C.UN gives an empty NewUnit, which skips the update below.
                NewUnit = C.UN.ToUpper

                ' Each matching test sets both the new label and cF, the number of metric units in
                ' one of the old units. Example: C.Y. becomes m^3 with cF = 0.7645548579840001.
                If NewUnit = "C.Y." Or NewUnit = "CY" Or NewUnit = "C.Y" Then
                    NewUnit = "m^3"
                    cF = 0.7645548579840001

                End If
                If NewUnit = "FT" Or NewUnit = "FEET" Or NewUnit = "L.F." Then
                    NewUnit = "m"
                    cF = 0.3048

                End If
                If NewUnit = "CF" Or NewUnit = "C.F." Or NewUnit = "FT^3" Or NewUnit = "FT3" Then
                    NewUnit = "m^3"
                    cF = 0.028316846592000004

                End If
                If NewUnit = "TONS" Or NewUnit = "TON" Then
                    NewUnit = "Ton"
                    cF = 0.908

                End If

                ' A price per unit divides by cF while PROD multiplies by it. Example: L.F. with
                ' INST 10 and PROD 100 becomes m with INST 10 / 0.3048 = 32.808 and PROD 30.48. A
                ' non-empty label that no test matched keeps cF = 1, so the values stay the same
                ' apart from rounding, but C.UN is stored in upper case.
                If NewUnit <> "" Then
                    C.INST *= 1 / cF
                    C.MAT *= 1 / cF

                    C.INST = Math.Round(C.INST, 3)
                    C.MAT = Math.Round(C.MAT, 3)

                    C.PROD *= cF
                    C.PROD = Math.Round(C.PROD, 3)

                    C.UN = NewUnit
                End If
            Catch ex As Exception

            End Try

        End If
        ' These factors are the reciprocals of those in the MyI = 2 branch: 1.307950619314392 = 1
        ' / 0.7645548579840001, 3.280839895013123 = 1 / 0.3048 and 1.1013215859030836 = 1 / 0.908.
        ' A round trip therefore returns the starting values, up to the 3-decimal rounding.
        If MyI = 1 Then
            Try
                NewUnit = C.UN.ToUpper

                If NewUnit = "M^3" Or NewUnit = "M3" Then
                    NewUnit = "C.Y."
                    cF = 1.307950619314392

                End If
                If NewUnit = "M" Or NewUnit = "METER" Or NewUnit = "METERS" Then
                    NewUnit = "ft"
                    cF = 3.280839895013123

                End If
                ' Cubic feet are already imperial, so the original label is kept as written and cF
                ' = 1 only rounds the values.
                If NewUnit = "CF" Or NewUnit = "C.F." Or NewUnit = "FT^3" Or NewUnit = "FT3" Then
                    NewUnit = C.UN
                    cF = 1.0#

                End If
                If NewUnit = "TONS" Or NewUnit = "TON" Then
                    NewUnit = "Ton"
                    cF = 1.1013215859030836

                End If

                If NewUnit <> "" Then
                    C.INST *= 1 / cF
                    C.MAT *= 1 / cF

                    C.INST = Math.Round(C.INST, 3)
                    C.MAT = Math.Round(C.MAT, 3)

                    C.PROD *= cF
                    C.PROD = Math.Round(C.PROD, 3)
                    C.UN = NewUnit
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Performs the same unit conversion as MODIFY_DatabaseCREW_UNITS, without the currency step.
    ''' Only one branch runs, because MyI is tested for 1 and 2 and cannot equal both.
    ''' </summary>
    Public Sub MODIFY_CREW_UNITS(ByRef MyI As Integer, ByRef C As Crew)
        '******************************
        Dim NewUnit As String
        Dim cF As Double = 1.0#


        If MyI = 2 Then
            Try
                NewUnit = C.UN.ToUpper

                If NewUnit = "C.Y." Or NewUnit = "CY" Or NewUnit = "C.Y" Then
                    NewUnit = "m^3"
                    cF = 0.7645548579840001

                End If
                If NewUnit = "FT" Or NewUnit = "FEET" Or NewUnit = "L.F." Then
                    NewUnit = "m"
                    cF = 0.3048

                End If
                If NewUnit = "CF" Or NewUnit = "C.F." Or NewUnit = "FT^3" Or NewUnit = "FT3" Then
                    NewUnit = "m^3"
                    cF = 0.028316846592000004

                End If
                If NewUnit = "TONS" Or NewUnit = "TON" Then
                    NewUnit = "Ton"
                    cF = 0.908

                End If

                If NewUnit <> "" Then
                    C.INST *= 1 / cF
                    C.MAT *= 1 / cF

                    C.INST = Math.Round(C.INST, 3)
                    C.MAT = Math.Round(C.MAT, 3)

                    C.PROD *= cF
                    C.PROD = Math.Round(C.PROD, 3)

                    C.UN = NewUnit
                End If
            Catch ex As Exception

            End Try
        End If


        If MyI = 1 Then
            Try
                NewUnit = C.UN.ToUpper

                If NewUnit = "M^3" Or NewUnit = "M3" Then
                    NewUnit = "C.Y."
                    cF = 1.307950619314392

                End If
                If NewUnit = "M" Or NewUnit = "METER" Or NewUnit = "METERS" Then
                    NewUnit = "ft"
                    cF = 3.280839895013123

                End If
                If NewUnit = "CF" Or NewUnit = "C.F." Or NewUnit = "FT^3" Or NewUnit = "FT3" Then
                    NewUnit = C.UN
                    cF = 1.0#

                End If
                If NewUnit = "TONS" Or NewUnit = "TON" Then
                    NewUnit = "Ton"
                    cF = 1.1013215859030836

                End If
                If NewUnit <> "" Then
                    C.INST *= 1 / cF
                    C.MAT *= 1 / cF

                    C.INST = Math.Round(C.INST, 3)
                    C.MAT = Math.Round(C.MAT, 3)

                    C.PROD *= cF
                    C.PROD = Math.Round(C.PROD, 3)

                    C.UN = NewUnit
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Walks every crew in the team's three-level hierarchy: team crews, then their SubCrews, then
    ''' each SubCrew's Crews. It applies the currency factor first and the unit conversion second.
    ''' Either step runs only when its flag is True.
    ''' </summary>
    Public Sub MODIFY_UNITS_TEAM(ByRef MyI As Integer, ByRef TM As ConstructionTeam, ByVal UnitsChanged As Boolean, ByVal CurrencyChanged As Boolean, ByVal CUR_F As Double)
        '*********************************************************************


        Dim MyUB As Integer = TM.Crews.GetUpperBound(0)
        Dim i As Integer, M As Integer


        Dim KF As Integer, KD As Integer, KK As Integer

        '************************************************
        If CurrencyChanged = True Then
            '*********************************************************
            For i = 0 To MyUB
                ' An empty array has upper bound -1, so the inner loop then does nothing.
                KF = TM.Crews(i).SubCrews.GetUpperBound(0)
                For KD = 0 To KF
                    KK = TM.Crews(i).SubCrews(KD).Crews.GetUpperBound(0)
                    For M = 0 To KK
                        ' CUR_F multiplies the prices directly. Example: MAT 40 with CUR_F 1.25
                        ' gives 50.
                        TM.Crews(i).SubCrews(KD).Crews(M).MAT *= CUR_F
                        TM.Crews(i).SubCrews(KD).Crews(M).INST *= CUR_F

                        TM.Crews(i).SubCrews(KD).Crews(M).MAT = Math.Round(TM.Crews(i).SubCrews(KD).Crews(M).MAT, 3)
                        TM.Crews(i).SubCrews(KD).Crews(M).INST = Math.Round(TM.Crews(i).SubCrews(KD).Crews(M).INST, 3)
                    Next
                Next
            Next
        End If
        '*********************************************************


        '************************************************
        If UnitsChanged = True Then
            '*********************************************************
            For i = 0 To MyUB
                KF = TM.Crews(i).SubCrews.GetUpperBound(0)
                For KD = 0 To KF
                    KK = TM.Crews(i).SubCrews(KD).Crews.GetUpperBound(0)
                    For M = 0 To KK
                        ' The array element is passed ByRef, so the conversion changes the stored
                        ' crew itself.
                        MODIFY_CREW_UNITS(MyI, TM.Crews(i).SubCrews(KD).Crews(M))


                    Next
                Next
            Next
        End If
        '********************************************************




    End Sub

    ''' <summary>
    ''' Appends the team to e rather than replacing it. Booleans concatenated this way come out as
    ''' True or False, the text that CBool reads back in TEAM_From_String.
    ''' </summary>
    Public Sub TEAM_TO_STRING(ByRef e As String, ByRef T As ConstructionTeam, ByRef DIVS As String, ByRef DS As DesignSection)
        '***************************************************
        Dim KF As Integer, KD As Integer, M As Integer
        Dim KG As Integer
        Dim NumCrews As Integer
        Dim KK As Integer
        Dim KH As Integer, kuk As Integer, Djbp As Integer

        '****************************************************
        e &= T.EXC_ChargeDownTime & DIVS & T.EXC_Toverlap & DIVS & T.TB_ChargeDownTime & DIVS & T.Use_EXC_Overlap & ControlChars.NewLine
        e &= T.Use_Wall_Delay_ALL & DIVS & T.Use_Wall_CONC_Delay & DIVS & T.Wall_Tdelay & DIVS & T.SLABS_UseCuring & DIVS & T.Slabs_Tcuring & ControlChars.NewLine
        e &= T.OVER_REG & DIVS & T.OVER_REG_USE & DIVS & T.OVER_SAT & DIVS & T.OVER_SAT_USE & DIVS & T.OVER_SUN & DIVS & T.OVER_SUN_USE & ControlChars.NewLine
        e &= T.SHIFTS_REG & DIVS & T.SAT_WORK & DIVS & T.SHIFTS_SAT & DIVS & T.SUN_WORK & DIVS & T.SHIFTS_SUN & ControlChars.NewLine
        '*****************************************************
        '*****************************************************
        NumCrews = T.Crews.GetUpperBound(0)
        ' Each count written is an array upper bound, one less than the number of elements. The
        ' reader passes it straight to ReDim.
        e &= NumCrews & ControlChars.NewLine
        For KF = 0 To NumCrews
            KG = T.Crews(KF).SubCrews.GetUpperBound(0)
            e &= KG & ControlChars.NewLine
            For KD = 0 To KG
                KK = T.Crews(KF).SubCrews(KD).Crews.GetUpperBound(0)
                e &= KK & ControlChars.NewLine
                For M = 0 To KK
                    ' The Ncrews entry goes on its own line just before each crew record. The
                    ' reader expects it there.
                    KH = T.Crews(KF).SubCrews(KD).Ncrews(M)
                    e &= KH & ControlChars.NewLine
                    Crew_To_String(e, T.Crews(KF).SubCrews(KD).Crews(M), DIVS)
                Next
            Next
        Next
        '****************************************************

        '*****************************************************
        '*****************************************************

        Try
            ' The IsActive arrays are sized to the design's stages before their bound is read. If
            ' the first attempt throws, the Catch tries the same call once more, and a second
            ' failure propagates. The bound comes from crew 0, so at least one crew must exist,
            ' and that length is used for every crew.
            Redim_ContructionTeamForStages(T, DS.Stages)
            kuk = T.Crews(0).IsActive.GetUpperBound(0)
        Catch ex As Exception
            Redim_ContructionTeamForStages(T, DS.Stages)
            kuk = T.Crews(0).IsActive.GetUpperBound(0)
        End Try

        e &= kuk & ControlChars.NewLine
        For KF = 0 To NumCrews
            For Djbp = 0 To kuk
                ' DIVS goes only between values, and a newline ends the row. The reader relies on
                ' this by expecting DIVS after every value but the last.
                e &= T.Crews(KF).IsActive(Djbp)
                If Djbp < kuk Then
                    e &= DIVS
                End If
            Next
            e &= ControlChars.NewLine
            KG = T.Crews(KF).SubCrews.GetUpperBound(0)
            For KD = 0 To KG
                For Djbp = 0 To kuk
                    e &= T.Crews(KF).SubCrews(KD).IsActive(Djbp)
                    If Djbp < kuk Then
                        e &= DIVS
                    End If
                Next
                e &= ControlChars.NewLine
                KK = T.Crews(KF).SubCrews(KD).Crews.GetUpperBound(0)
                For M = 0 To KK
                    For Djbp = 0 To kuk
                        e &= T.Crews(KF).SubCrews(KD).Crews(M).IsActive(Djbp)
                        If Djbp < kuk Then
                            e &= DIVS
                        End If
                    Next
                    e &= ControlChars.NewLine
                Next
            Next

        Next
        '****************************************************

    End Sub

    ''' <summary>
    ''' Parses text from position n in the layout TEAM_TO_STRING writes and leaves n just past the
    ''' last value it consumed. Arrays are resized with ReDim Preserve, so elements that already
    ''' exist keep their other fields.
    ''' </summary>
    Public Sub TEAM_From_String(ByRef e As String, ByRef n As Integer, ByRef T As ConstructionTeam, ByRef DIVS As String)
        '*******************************************************************
        Dim s As String
        Dim S1 As String
        Dim KF As Integer
        Dim NumCrews As Integer
        Dim KK As Integer
        Dim KG As Integer
        Dim n1 As Integer
        Dim nj As Integer
        Dim cF As Integer
        Dim i As Integer, KD As Integer, M As Integer
        '**********************************************************************
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.EXC_ChargeDownTime = CBool(s)
        ' The cursor skips one character after each field, so DIVS must be exactly one character
        ' long.
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.EXC_Toverlap = CDbl(s)
        n += s.Length + 1

        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.TB_ChargeDownTime = CBool(s)
        n += s.Length + 1

        ' ControlChars.NewLine is carriage return plus line feed, two characters, hence the +2
        ' after every field that ends a line.
        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)

        T.Use_EXC_Overlap = CBool(s)
        n += s.Length + 2

        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.Use_Wall_Delay_ALL = CBool(s)
        n += s.Length + 1

        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.Use_Wall_CONC_Delay = CBool(s)
        n += s.Length + 1

        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.Wall_Tdelay = CDbl(s)
        n += s.Length + 1

        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.SLABS_UseCuring = CBool(s)
        n += s.Length + 1


        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)

        T.Slabs_Tcuring = CDbl(s)
        n += s.Length + 2

        '****************************************
        '**********************************************
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.OVER_REG = CDbl(s)
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.OVER_REG_USE = CBool(s)
        n += s.Length + 1

        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.OVER_SAT = CDbl(s)
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.OVER_SAT_USE = CBool(s)
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.OVER_SUN = CDbl(s)
        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)

        T.OVER_SUN_USE = CBool(s)
        n += s.Length + 2




        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.SHIFTS_REG = CDbl(s)
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.SAT_WORK = CBool(s)
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.SHIFTS_SAT = CDbl(s)
        n += s.Length + 1
        n1 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n1 - n)

        T.SUN_WORK = CBool(s)
        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)

        T.SHIFTS_SUN = CDbl(s)
        n += s.Length + 2


        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)

        ' NumCrews is an upper bound, so the array gets NumCrews + 1 elements.
        NumCrews = CInt(s)
        n += s.Length + 2
        ReDim Preserve T.Crews(NumCrews)
        For i = 0 To NumCrews
            n1 = e.IndexOf(ControlChars.NewLine, n)
            s = e.Substring(n, n1 - n)
            KG = CInt(s)
            ReDim Preserve T.Crews(i).SubCrews(KG)
            n += s.Length + 2
            For KD = 0 To KG

                n1 = e.IndexOf(ControlChars.NewLine, n)
                s = e.Substring(n, n1 - n)
                KK = CInt(s)
                ReDim Preserve T.Crews(i).SubCrews(KD).Crews(KK)
                ReDim Preserve T.Crews(i).SubCrews(KD).Ncrews(KK)
                n += s.Length + 2
                For M = 0 To KK
                    n1 = e.IndexOf(ControlChars.NewLine, n)
                    s = e.Substring(n, n1 - n)
                    T.Crews(i).SubCrews(KD).Ncrews(M) = CInt(s)
                    n += s.Length + 2


                    ' Crew_From_String moves n past the whole crew record, including its closing
                    ' newline.
                    Crew_From_String(e, n, T.Crews(i).SubCrews(KD).Crews(M), DIVS)

                Next
            Next
        Next

        ' A single IsActive upper bound applies to every crew, subcrew and member, matching the
        ' single kuk the writer uses.
        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)
        nj = CInt(s)
        n += s.Length + 2

        For i = 0 To NumCrews


            ReDim Preserve T.Crews(i).IsActive(nj)
            For KF = 0 To nj
                ' Every value but the last is followed by DIVS (1 character). The last is followed
                ' by a newline (2 characters), and cF holds the length to skip.
                If KF < nj Then
                    cF = 1
                    S1 = DIVS
                Else
                    S1 = ControlChars.NewLine
                    cF = 2
                End If
                n1 = e.IndexOf(S1, n)
                s = e.Substring(n, n1 - n)
                ' Only this crew level guards the conversion. If CBool fails, n does not advance
                ' and the element keeps its prior value. The next value is then read from the same
                ' position.
                Try
                    T.Crews(i).IsActive(KF) = CBool(s)
                    n += s.Length + cF
                Catch ex As Exception
                    n += 0
                End Try
            Next


            KG = T.Crews(i).SubCrews.GetUpperBound(0)
            For KD = 0 To KG
                ReDim Preserve T.Crews(i).SubCrews(KD).IsActive(nj)
                For KF = 0 To nj
                    If KF < nj Then
                        cF = 1
                        S1 = DIVS
                    Else
                        S1 = ControlChars.NewLine
                        cF = 2
                    End If
                    n1 = e.IndexOf(S1, n)
                    s = e.Substring(n, n1 - n)
                    ' This level and the member level below have no guard, so invalid text throws
                    ' out of the method.
                    T.Crews(i).SubCrews(KD).IsActive(KF) = CBool(s)
                    n += s.Length + cF
                Next
                KK = T.Crews(i).SubCrews(KD).Crews.GetUpperBound(0)
                For M = 0 To KK
                    ReDim Preserve T.Crews(i).SubCrews(KD).Crews(M).IsActive(nj)
                    For KF = 0 To nj
                        If KF < nj Then
                            cF = 1
                            S1 = DIVS
                        Else
                            S1 = ControlChars.NewLine
                            cF = 2
                        End If
                        n1 = e.IndexOf(S1, n)
                        s = e.Substring(n, n1 - n)
                        T.Crews(i).SubCrews(KD).Crews(M).IsActive(KF) = CBool(s)
                        n += s.Length + cF
                    Next
                Next

            Next
        Next

        '****************************************************
        '***************************************************

    End Sub

    ''' <summary>
    ''' Reads one crew record starting at n, in this order: ID, Name, DES, PROD, UN and MAT, each
    ''' ending in a tab, then INST ending in a newline. It leaves n at the start of the next line.
    ''' The separator here is always a tab, whatever DIVS holds.
    ''' </summary>
    Public Sub Crew_From_String(ByRef e As String, ByRef n As Integer, ByRef C As Crew, ByRef DIVS As String)
        '************************************************************
        Dim n1 As Integer = n
        Dim s As String
        '************************************************************
        n1 = e.IndexOf(ControlChars.Tab, n)
        s = e.Substring(n, n1 - n)

        C.ID = s

        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.Tab, n)
        s = e.Substring(n, n1 - n)

        C.Name = s


        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.Tab, n)
        s = e.Substring(n, n1 - n)

        C.DES = s


        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.Tab, n)
        s = e.Substring(n, n1 - n)

        ' CDbl throws on text that is not a number, leaving the fields already set on C and n at
        ' the start of this field.
        C.PROD = CDbl(s)

        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.Tab, n)
        s = e.Substring(n, n1 - n)

        C.UN = s

        n += s.Length + 1
        n1 = e.IndexOf(ControlChars.Tab, n)
        s = e.Substring(n, n1 - n)

        C.MAT = CDbl(s)


        n += s.Length + 1
        ' INST is the last field, so its end is found at the newline, and the cursor skips two
        ' characters.
        n1 = e.IndexOf(ControlChars.NewLine, n)
        s = e.Substring(n, n1 - n)

        C.INST = CDbl(s)

        n += s.Length + 2

        '******************************************
    End Sub


End Module
