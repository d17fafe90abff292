''' <summary>
''' Builds the table of steel design codes: each code's name, resistance factors, load factors,
''' minimum BetaT rule and the designations used for SteelWorld checks. It also maps a code index to
''' its SteelWorld designation and raises beta arrays to a code's minimum. The array position is a
''' code's identity: Set_SteelDesign_Codes writes entries 0 to 12 and stamps each with that Index,
''' and UseSteelWorld uses the same numbering in its Select Case. CheckMinSteelCodeBeta reads
''' UsesMinBetaT and BetaTmin from one filled record. Records hold only default values until
''' Set_SteelDesign_Codes has filled them.
''' </summary>
Module MOD_SteelCodes

    Structure Steel_Code

        Dim Name As String

        ''' <summary>
        ''' The Boolean fields are assigned 0 or 1 below; Visual Basic converts nonzero to True and
        ''' 0 to False.
        ''' </summary>
        Dim IsService As Boolean
        Dim IsLRFD As Boolean

        Dim Ra, RbX, RbY, Rv As Double

        Dim Rtb As Double

        ''' <summary>
        ''' In entries 5 and 7 to 12 this is set equal to Rtb; the other entries give it its own
        ''' value.
        ''' </summary>
        Dim RtbFULT As Double
        Dim Index As Integer

        Dim LF_DL, LF_LL As Double
        Dim UsesMinBetaT As Boolean
        ''' <summary>
        ''' Every entry sets 0.5, but CheckMinSteelCodeBeta applies it only when UsesMinBetaT is
        ''' True, which is entries 5, 9 and 12.
        ''' </summary>
        Dim BetaTmin As Double

        Dim SteelWorldDES As String
        Dim SteelWorldDESsheet As String

        Dim UsesSteelWorld As Boolean

        Dim UseCustomGammaForSTLW As Boolean
        ''' <summary>
        ''' Only entry 12 sets these, together with UseCustomGammaForSTLW.
        ''' </summary>
        Dim GammaM0, GammaM1, GammaM2 As Double

    End Structure

    ''' <summary>
    ''' Arrays are reference types, so writes through this ByVal parameter still fill the caller's
    ''' array. The array needs an upper bound of at least 12, or an IndexOutOfRangeException
    ''' escapes, since nothing here catches it. UB from GetUpperBound is overwritten before use, so
    ''' entries past 12 are never touched.
    ''' </summary>
    Sub Set_SteelDesign_Codes(ByVal MyC As Steel_Code())
        Dim UB As Integer = MyC.GetUpperBound(0)

        MyC(0).Name = "ASD 1989" ''' commented from old deep codes

        MyC(0).IsService = 1
        MyC(0).IsLRFD = 0
        MyC(0).Ra = 0.6
        MyC(0).RbX = 0.66
        MyC(0).RbY = 0.66
        MyC(0).Rv = 0.4

        MyC(0).LF_DL = 1.0#
        MyC(0).LF_LL = 1.0#

        MyC(0).UsesMinBetaT = 0
        MyC(0).BetaTmin = 0.5


        MyC(0).Rtb = 0.6 ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(0).RtbFULT = 0.6

        MyC(0).UsesSteelWorld = 0
        MyC(0).SteelWorldDES = "AISCASD"
        MyC(0).SteelWorldDESsheet = "AISCASD"
        MyC(1).Name = "LRFD 2nd Edition 1997" ''' commented from old deep codes
        MyC(1).IsService = 0
        MyC(1).IsLRFD = 1
        MyC(1).Ra = 0.85
        MyC(1).RbX = 0.9
        MyC(1).RbY = 0.9
        MyC(1).Rv = 0.6
        MyC(1).LF_DL = 1.4
        MyC(1).LF_LL = 1.7
        MyC(1).UsesMinBetaT = 0
        MyC(1).BetaTmin = 0.5
        MyC(1).Rtb = 0.9 ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(1).RtbFULT = 0.8
        MyC(1).UsesSteelWorld = 0
        MyC(1).SteelWorldDES = "LRFD2"
        MyC(1).SteelWorldDESsheet = "LRFD2"
        MyC(2).Name = "LRFD 3rd Edition 2003"
        MyC(2).IsService = 0
        MyC(2).IsLRFD = 1
        MyC(2).Ra = 0.85
        MyC(2).RbX = 0.9
        MyC(2).RbY = 0.9
        MyC(2).Rv = 0.6
        MyC(2).LF_DL = 1.4
        MyC(2).LF_LL = 1.7
        MyC(2).UsesMinBetaT = 0
        MyC(2).BetaTmin = 0.5
        MyC(2).Rtb = 0.9 '''This R is ok; see Greg Deierlein for conservative Rb Values
        MyC(2).RtbFULT = 0.8
        MyC(2).UsesSteelWorld = 0
        MyC(2).SteelWorldDES = "LRFD3"
        MyC(2).SteelWorldDESsheet = "LRFD3"
        MyC(3).Name = "AASHTO 2000 SERVICE DESIGN"
        MyC(3).IsService = 1
        MyC(3).IsLRFD = 0
        MyC(3).Ra = 0.55
        MyC(3).RbX = 0.55
        MyC(3).RbY = 0.55
        MyC(3).Rv = 0.45
        MyC(3).LF_DL = 1.0#
        MyC(3).LF_LL = 1.0#
        MyC(3).UsesMinBetaT = 0
        MyC(3).BetaTmin = 0.5
        MyC(3).Rtb = 0.55 ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(3).RtbFULT = 0.8
        MyC(3).UsesSteelWorld = 0
        MyC(3).SteelWorldDES = "AASHTO2000_ALL"
        MyC(3).SteelWorldDESsheet = "AASHTO2000_ALL"
        MyC(4).Name = "AASHTO 2000 STRENGTH DESIGN"
        MyC(4).IsService = 0
        MyC(4).IsLRFD = 1
        MyC(4).Ra = 0.85
        MyC(4).RbX = 1
        MyC(4).RbY = 1
        MyC(4).Rv = 0.6
        MyC(4).LF_DL = 1.4
        MyC(4).LF_LL = 1.7
        MyC(4).UsesMinBetaT = 0
        MyC(4).BetaTmin = 0.5
        MyC(4).Rtb = 0.9 ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(4).RtbFULT = 0.8
        MyC(4).UsesSteelWorld = 0
        MyC(4).SteelWorldDES = "AASHTO2000_LRFD"
        MyC(4).SteelWorldDESsheet = "AASHTO2000_LRFD"

        UB = 5
        MyC(UB).Name = "EC3 2005" ''' commented from old deep codes
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0# '1.35
        MyC(UB).LF_LL = 1.0# '1.35
        MyC(UB).UsesMinBetaT = 1
        MyC(UB).BetaTmin = 0.5
        ' Round(1 / 1.15, 5) = 0.86957. Entries 8, 9, 10 and 12 use the same value, and RtbFULT
        ' copies it.
        MyC(UB).Rtb = System.Math.Round(1.0# / 1.15, 5) ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).RtbFULT = MyC(UB).Rtb 'fattore per verificare tutto con i valori delle tensioni ammissibili full plane
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "EC3"
        MyC(UB).SteelWorldDESsheet = "EC3P"

        ' This entry sets no SteelWorldDES, SteelWorldDESsheet or UsesSteelWorld, so they keep
        ' what the array already held: Nothing and False in a new array. UseSteelWorld still
        ' returns True for index 6.
        UB = 6
        MyC(UB).Name = "LRFD 13th"
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.2 '1.35
        MyC(UB).LF_LL = 1.6 '1.5
        MyC(UB).UsesMinBetaT = 0
        MyC(UB).BetaTmin = 0.5
        MyC(UB).Rtb = 0.9
        MyC(UB).RtbFULT = 0.8

        UB = 7
        MyC(UB).Name = "CNR UNI 10011 - s.l.u. (1988)"
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0# '1.35
        MyC(UB).LF_LL = 1.0# '1.35
        MyC(UB).UsesMinBetaT = 0
        MyC(UB).BetaTmin = 0.5
        ' Rtb and RtbFULT are both 0.6 here; RtbFULT is assigned last, after the designations.
        MyC(UB).Rtb = 0.6 ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "EC3ITALIA"
        MyC(UB).SteelWorldDESsheet = "EC3ITALIA"
        MyC(UB).RtbFULT = 0.6

        UB = 8
        MyC(UB).Name = "BS" ''' commented from old deep codes
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0#
        MyC(UB).LF_LL = 1.0#
        MyC(UB).UsesMinBetaT = 0
        MyC(UB).BetaTmin = 0.5
        MyC(UB).Rtb = System.Math.Round(1.0# / 1.15, 5) ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "BS"
        MyC(UB).SteelWorldDESsheet = "BS"
        MyC(UB).RtbFULT = MyC(UB).Rtb

        UB = 9
        MyC(UB).Name = "EC3-1992" ''' commented from old deep codes
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0#
        MyC(UB).LF_LL = 1.0#
        MyC(UB).UsesMinBetaT = 1
        MyC(UB).BetaTmin = 0.5
        MyC(UB).Rtb = System.Math.Round(1.0# / 1.15, 5) ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "EC3-92"
        MyC(UB).SteelWorldDESsheet = "EC3P"
        MyC(UB).RtbFULT = MyC(UB).Rtb

        UB = 10
        MyC(UB).Name = "CM66" ''' commented from old deep codes
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0#
        MyC(UB).LF_LL = 1.0#
        MyC(UB).UsesMinBetaT = 0
        MyC(UB).BetaTmin = 0.5
        MyC(UB).Rtb = System.Math.Round(1.0# / 1.15, 5) ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "CM66"
        MyC(UB).SteelWorldDESsheet = "EC3P"
        MyC(UB).RtbFULT = MyC(UB).Rtb

        UB = 11
        MyC(UB).Name = "CNR UNI 10011 - service"
        MyC(UB).IsService = 1
        MyC(UB).IsLRFD = 0
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0# '1.35
        MyC(UB).LF_LL = 1.0# '1.35
        MyC(UB).UsesMinBetaT = 0
        MyC(UB).BetaTmin = 0.5
        MyC(UB).Rtb = 0.6 ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "EC3"
        MyC(UB).SteelWorldDESsheet = "EC3P"
        MyC(UB).RtbFULT = MyC(UB).Rtb

        UB = 12
        MyC(UB).Name = "NTC 2008"
        MyC(UB).IsService = 0
        MyC(UB).IsLRFD = 1
        MyC(UB).Ra = 0.85
        MyC(UB).RbX = 1.0#
        MyC(UB).RbY = 1.0#
        MyC(UB).Rv = 0.6
        MyC(UB).LF_DL = 1.0# '1.35
        MyC(UB).LF_LL = 1.0# '1.35
        MyC(UB).UsesMinBetaT = 1
        MyC(UB).BetaTmin = 0.5
        MyC(UB).Rtb = System.Math.Round(1.0# / 1.15, 5) ''''I AISC ASD 89: G = 0.4 --> for regarding IPE sections, for W Shapes = 0.6
        MyC(UB).UsesSteelWorld = 1
        MyC(UB).SteelWorldDES = "EC3"
        MyC(UB).SteelWorldDESsheet = "EC3P"

        ' This is the only entry with custom gamma values. In a new array the others leave
        ' UseCustomGammaForSTLW False and the three gammas at 0.
        MyC(UB).UseCustomGammaForSTLW = 1

        MyC(UB).GammaM0 = 1.05#
        MyC(UB).GammaM1 = 1.05# 'vedi CNR DT 205
        MyC(UB).GammaM2 = 1.25#

        MyC(UB).RtbFULT = MyC(UB).Rtb

        Dim NI As Integer
        ' Index equals the array position for entries 0 to 12 only, because UB is 12 at this
        ' point.
        For NI = 0 To UB
            MyC(NI).Index = NI
        Next


    End Sub

    ''' <summary>
    ''' Returns True for indices 5 to 12 and False for 0 to 4 or any other value. CODEstring
    ''' receives the same designation as that entry's SteelWorldDES, except index 6 and any
    ''' out-of-range index, which leave it Nothing. SteelCodeIndex is only read.
    ''' </summary>
    Function UseSteelWorld(ByRef SteelCodeIndex As Integer, ByRef CODEstring As String) As Boolean
        Dim MyCODE As String = Nothing
        UseSteelWorld = False
        Select Case SteelCodeIndex
            Case 0
                MyCODE = "AISCASD"
                UseSteelWorld = 0
            Case 1
                MyCODE = "LRFD2"
            Case 2
                MyCODE = "LRFD3"
            Case 3
                MyCODE = "AASHTO2000_ALL"
            Case 4
                MyCODE = "AASHTO2000_LRFD"
            Case 5
                MyCODE = "EC3"
                UseSteelWorld = 1
            ' Index 6 sets no designation, so the caller gets Nothing together with True.
            Case 6
                UseSteelWorld = 1
            Case 7
                MyCODE = "EC3ITALIA"
                UseSteelWorld = 1
            Case 8
                MyCODE = "BS"
                UseSteelWorld = 1
            Case 9
                MyCODE = "EC3-92"
                UseSteelWorld = 1
            Case 10
                MyCODE = "CM66"
                UseSteelWorld = 1
            Case 11
                MyCODE = "EC3"
                UseSteelWorld = 1
            Case 12
                MyCODE = "EC3"
                UseSteelWorld = 1
        End Select
        CODEstring = MyCODE

    End Function

    ''' <summary>
    ''' Does nothing unless the code uses a minimum BetaT. When it does, each BETAT below BetaTmin
    ''' is raised to it and a note is appended to the matching tempECHO entry. For example, BETAT(2)
    ''' = 0.3 with BetaTmin 0.5 becomes 0.5. Zero BETAX and BETAY values become 0.005. The loop runs
    ''' over BETAT's range, so the other arrays must be at least as long. Otherwise an exception is
    ''' swallowed, and entries before the failing index stay changed.
    ''' </summary>
    Sub CheckMinSteelCodeBeta(ByRef MyC As Steel_Code, ByRef BETAX() As Double, ByRef BETAY() As Double, ByRef BETAT() As Double, ByRef tempECHO() As String)
        Try

            ' Comparing the Boolean with 0 means False. In that case the zero replacement for
            ' BETAX and BETAY is skipped as well.
            If MyC.UsesMinBetaT = 0 Then Exit Sub
            Dim NI As Integer
            For NI = 0 To BETAT.GetUpperBound(0)
                If BETAT(NI) < MyC.BetaTmin Then
                    tempECHO(NI) = tempECHO(NI) & "* Current code use min. BetaT = " & MyC.BetaTmin & vbNewLine
                    BETAT(NI) = MyC.BetaTmin
                End If
                ' Only an exact zero is replaced; negative or tiny values pass through unchanged.
                If BETAX(NI) = 0 Then
                    BETAX(NI) = 0.005
                End If
                If BETAY(NI) = 0 Then
                    BETAY(NI) = 0.005
                End If
            Next


        Catch ex As Exception

        End Try

    End Sub

End Module
