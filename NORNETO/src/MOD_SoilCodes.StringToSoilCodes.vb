' Reads a block of soil-code definitions out of a delimited text buffer into an array of
' General_SoilCode records, each holding a name and an array S of sub-entries with factor and flag
' fields. A shared cursor n moves through the text as each field is read. The cursor is advanced
' past the field length plus its terminator: one character for DIVS and two for a CR+LF newline.
' MyVer decides which fields exist in the text; fields that are absent get fixed defaults or
' copies of fields read earlier, so the order of reading must match the order of writing exactly.
Partial Module MOD_SoilCodes

    ''' <summary>
    ''' e is the whole text and n is the starting offset; on return n points just past the last
    ''' consumed text, so a caller can go on parsing from there. U is replaced, not appended to.
    ''' </summary>
    Public Sub StringToSoilCodes(ByRef e As String, ByRef n As Integer, ByRef U() As General_SoilCode, ByRef DIVS As String, ByRef MyVer As Double)
        Dim a As Integer
        Dim c As Integer
        Dim b As Integer

        ' The first line holds the upper bound of U. If no newline follows n, IndexOf returns -1
        ' and Substring throws ArgumentOutOfRangeException.
        a = e.IndexOf(ControlChars.NewLine, n)
        Dim s1 As String
        s1 = e.Substring(n, a - n)
        ' Implicit string-to-Integer conversion; non-numeric text throws InvalidCastException. The
        ' same holds for every later numeric, Double or Boolean assignment from s1.
        c = s1
        ' Adds 2 to step over the CR+LF. For example, n = 0 and the text "2" + CR+LF gives s1 =
        ' "2", c = 2 and n = 3.
        n = n + s1.Length + 2
        ' c is an upper bound, so c = 2 creates three entries, 0 to 2, and the loop below fills
        ' all of them.
        ReDim U(c)

        For k = 0 To c
            ' Each soil code starts with its name, terminated by DIVS.
            a = e.IndexOf(DIVS, n)
            s1 = e.Substring(n, a - n)
            U(k).Name = s1
            ' The + 1 assumes DIVS is a single character. A longer separator would leave n inside
            ' it.
            n = n + s1.Length + 1

            ' The rest of the name line is the upper bound of this code's S array.
            a = e.IndexOf(ControlChars.NewLine, n)
            s1 = e.Substring(n, a - n)
            b = s1
            n = n + s1.Length + 2
            ' b is also an upper bound, so S gets b + 1 entries.
            ReDim Preserve U(k).S(b)

            For m = 0 To b
                ' The fixed leading fields of every entry are Name followed by eight factors,
                ' F_ANCH_P through F_Su, each ended by DIVS.
                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).Name = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_ANCH_P = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_ANCH_T = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_C = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_EQ = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_Fr = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_LP = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_LV = s1
                n = n + s1.Length + 1

                a = e.IndexOf(DIVS, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_Su = s1
                n = n + s1.Length + 1


                ' These two factors are present for versions in [8.0785, 8.08) and from 8.085 on.
                ' Versions from 8.08 up to, but not including, 8.085 take the defaults of 1 below.
                If MyVer >= 8.0785 And MyVer < 8.08 Then
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_gDSTAB = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_gSTAB = s1
                    n = n + s1.Length + 1
                ElseIf MyVer >= 8.085 Then
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_gDSTAB = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_gSTAB = s1
                    n = n + s1.Length + 1
                Else
                    U(k).S(m).F_gDSTAB = 1
                    U(k).S(m).F_gSTAB = 1
                End If

                ' F_RES uses different bounds from the block above. For example, MyVer = 8.09
                ' reads F_gDSTAB and F_gSTAB but defaults F_RES to 1.
                If MyVer >= 8.0785 And MyVer < 8.08 Then
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_RES = s1
                    n = n + s1.Length + 1
                ElseIf MyVer >= 8.095 Then
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_RES = s1
                    n = n + s1.Length + 1
                Else
                    U(k).S(m).F_RES = 1
                End If

                ' F_Wall always closes the first line of an entry, whatever the version.
                a = e.IndexOf(ControlChars.NewLine, n)
                s1 = e.Substring(n, a - n)
                U(k).S(m).F_Wall = s1
                n = n + s1.Length + 2

                ' From 8.103 on, a second line follows with five more factors.
                If MyVer >= 8.103 Then
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_DriveEarth = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_HYDgDST = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_HYDgSTAB = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_WaterDR = s1
                    n = n + s1.Length + 1

                    'release v8.103
                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_WaterRES = s1
                    n = n + s1.Length + 2
                Else
                    U(k).S(m).F_DriveEarth = 1
                    U(k).S(m).F_HYDgDST = 1
                    U(k).S(m).F_HYDgSTAB = 1
                    U(k).S(m).F_WaterDR = 1
                    U(k).S(m).F_WaterRES = 1
                End If

                'v8v110
                If MyVer > 8.108 Then
                    ' The comparison is strict, so 8.108 itself takes the defaults: F_LPfavor = 1
                    ' and F_LVfavor = 0.
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_LPfavor = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_LVfavor = s1
                    n = n + s1.Length + 2
                Else
                    U(k).S(m).F_LPfavor = 1
                    U(k).S(m).F_LVfavor = 0
                End If

                ' Each of the next four optional values sits alone on its own line.
                If MyVer >= 8.116 Then
                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).UseWallFS = s1
                    n = n + s1.Length + 2
                Else
                    U(k).S(m).UseWallFS = False
                End If

                If MyVer >= 8.12 Then
                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).AllowFSgeoUSER = s1
                    n = n + s1.Length + 2
                Else
                    U(k).S(m).AllowFSgeoUSER = True
                End If

                If MyVer >= 8.125 Then
                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).IsService = s1
                    n = n + s1.Length + 2
                Else
                    U(k).S(m).IsService = False
                End If

                If MyVer >= 8.134 Then
                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_Qskin = s1
                    n = n + s1.Length + 2
                Else
                    ' The default copies F_Su, which is why F_Su must already have been read at
                    ' this point.
                    U(k).S(m).F_Qskin = U(k).S(m).F_Su
                End If

                ' A three-factor line: bearing, sliding and slope.
                If MyVer >= 8.15 Then
                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_Bearing = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(DIVS, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_Sliding = s1
                    n = n + s1.Length + 1

                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_Slope = s1
                    n = n + s1.Length + 2

                Else
                    U(k).S(m).F_Bearing = 1.0
                    U(k).S(m).F_Sliding = 1.0
                    U(k).S(m).F_Slope = 1.0
                End If

                If MyVer >= 8.18 Then
                    a = e.IndexOf(ControlChars.NewLine, n)
                    s1 = e.Substring(n, a - n)
                    U(k).S(m).F_QskinNails = s1
                    n = n + s1.Length + 2
                Else
                    ' This falls back to F_Qskin, whether read or defaulted, so this step has to
                    ' come after the F_Qskin step.
                    U(k).S(m).F_QskinNails = U(k).S(m).F_Qskin
                End If

                ' Up to and including 8.181, the nail factors are copied from the plain F_Fr, F_C
                ' and F_Su values.
                If MyVer <= 8.181 Then
                    U(k).S(m).F_FrNailM = U(k).S(m).F_Fr
                    U(k).S(m).F_CnailM = U(k).S(m).F_C
                    U(k).S(m).F_SuNailM = U(k).S(m).F_Su
                    U(k).S(m).F_PL = 1
                    U(k).S(m).F_EksB = 1
                Else
                    ' From this point on, fields go through GetTextToCharNew with n passed in. The
                    ' end-of-line terminator is given as ControlChars.Cr rather than the full
                    ' newline used above.
                    U(k).S(m).F_PL = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).F_EksB = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).F_FrNailM = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).F_CnailM = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).F_SuNailM = GetTextToCharNew(e, n, ControlChars.Cr)
                End If

                'Soil Extended
                If MyVer >= 8.189 Then
                    ' Read for MyVer >= 8.189.
                    U(k).S(m).UseFS_STR_Nails = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_STR_NAILS = GetTextToCharNew(e, n, ControlChars.Cr)
                Else
                    U(k).S(m).UseFS_STR_Nails = False
                    U(k).S(m).FS_STR_NAILS = 1.0
                End If

                'sll v8v1191 
                If MyVer <= 8.189 Then
                    ' The condition overlaps the block above at exactly 8.189. Such a file reads
                    ' the nail structural values but defaults all four drive factors.
                    U(k).S(m).Description = " "
                    U(k).S(m).UseCustomFS_DriveActive = False
                    U(k).S(m).UseCustomFS_DriveAtRest = False
                    U(k).S(m).FS_DriveActive = 1.0
                    U(k).S(m).FS_DriveAtRest = 1.0
                Else
                    ' Two flags followed by two factors, the last ending the line.
                    U(k).S(m).UseCustomFS_DriveActive = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).UseCustomFS_DriveAtRest = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_DriveActive = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_DriveAtRest = GetTextToCharNew(e, n, ControlChars.Cr)
                End If


                ' Versions below 9.042 default every reinforcement and facing factor to 1.0 and
                ' every flag to False.
                If MyVer < 9.042 Then ' v9v042
                    U(k).S(m).DivideRatEnd = False

                    U(k).S(m).UseFS_STR_SoinNailFacing = False
                    U(k).S(m).FS_STR_SoilNailFacing = 1.0
                    U(k).S(m).FS_STR_SoilNailFacingPermanent = 1.0

                    U(k).S(m).UseSoilReinf_FS = False
                    U(k).S(m).FS_SteelStrip_Static = 1.0
                    U(k).S(m).FS_SteelStrip_Eq = 1.0
                    U(k).S(m).FS_SteelGrid_Static = 1.0
                    U(k).S(m).FS_SteelGrid_Eq = 1.0
                    U(k).S(m).FS_Geosynthetics_Static = 1.0
                    U(k).S(m).FS_Geosynthetics_Eq = 1.0


                Else
                    ' The order here must match the writer: DivideRatEnd, the facing flag and two
                    ' factors, then the reinforcement flag and six static/earthquake factors.
                    U(k).S(m).DivideRatEnd = GetTextToCharNew(e, n, DIVS)

                    U(k).S(m).UseFS_STR_SoinNailFacing = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_STR_SoilNailFacing = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_STR_SoilNailFacingPermanent = GetTextToCharNew(e, n, DIVS)

                    U(k).S(m).UseSoilReinf_FS = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_SteelStrip_Static = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_SteelStrip_Eq = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_SteelGrid_Static = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_SteelGrid_Eq = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_Geosynthetics_Static = GetTextToCharNew(e, n, DIVS)
                    U(k).S(m).FS_Geosynthetics_Eq = GetTextToCharNew(e, n, ControlChars.Cr)
                End If
                If MyVer >= 9.044 Then ' v9v044
                    ' A single flag on its own line, present from 9.044 on.
                    U(k).S(m).UseGlobalMultiplierInParatie = GetTextToCharNew(e, n, ControlChars.Cr)
                Else
                    U(k).S(m).UseGlobalMultiplierInParatie = False
                End If


            Next m
            ' Any exception raised while setting up PileR is discarded, so parsing moves on to the
            ' next soil code.
            Try
                If MyVer <= 8.15 Then
                    ' Files up to 8.15 get three PileResistanceFactors entries built with 0. Newer
                    ' files leave PileR unchanged here.
                    ReDim U(k).PileR(2)
                    For i1 As Integer = 0 To 2
                        U(k).PileR(i1) = New PileResistanceFactors(0)
                    Next
                Else

                End If

            Catch ex2 As Exception
            End Try

        Next k
    End Sub

End Module
