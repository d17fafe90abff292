' Reads a slope-search settings record from delimited text into a SlopeSearch, and rescales
' slope-search, point and surface values between unit systems. String_ToSlopeSearch moves a cursor
' through the text and reads fields in a fixed order. Each later group of fields is read only when
' the file version MyVer is high enough; otherwise that group gets fixed defaults. The returned
' cursor lets a caller keep parsing after the record. The three ModifyUnits routines work
' separately from the parser: each multiplies values in place by factors from a UnitConversion and
' can round them to the digit counts it carries.
Imports Microsoft.VisualBasic.ControlChars
Imports DEEPEX_COMMON_LAYOUT_CONTROLS
Imports CBIOS4NET
Imports NORNETO.ModMain
Imports NORNETO.ModShared

Partial Friend Module MOD_SlopeStabl

    ''' <summary>
    ''' Returns the cursor position just past the record. Each field ends with DIVS, except the last
    ''' field on a line, which ends with vbNewLine. After a DIVS-ended field the cursor moves by the
    ''' field length plus one, and after a line end by plus two for the CR and LF of vbNewLine, so
    ''' DIVS must be a single character. Example: with DIVS "," and text "1.5,0,..." from nST 0,
    ''' A_act gets "1.5" and ST becomes 4.
    ''' </summary>
    Public Function String_ToSlopeSearch(ByRef S As SlopeSearch, ByRef E As String, ByRef nST As Integer, ByRef MyVer As Double, ByRef DIVS As String) As Integer
        Dim ST As Integer
        Dim mString As String
        ' Index of the final character of E, passed to each GetTextToChar call as its end bound;
        ' it is -1 for an empty string.
        Dim last As Object = E.Length - 1

        ST = nST
        mString = GetTextToChar(E, ST, last, DIVS, True)
        ' The text goes straight into each field, so where a field is not a string, Visual Basic
        ' converts it on assignment and the text must suit that field's type.
        S.A_act = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.A_pas = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.DX = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.IncludeAct = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.IncludePas = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.nIter = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.nMIN = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.nR = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.nX = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.nY = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        ' CType to Integer raises an InvalidCastException on text that is not a whole number,
        ' which ends the parse.
        S.R_FinType = CType(mString, Integer)
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.R_StartType = CType(mString, Integer)
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.Rf_EL = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.Rf_StrP = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.Rs_FromBot = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.Rs_FromSub = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.SUP_Type = CType(mString, Integer)
        ST = ST + mString.Length + 1
        ' Files from version 8.15 or earlier always get SUP_Type 2, whatever was stored. The
        ' stored field is still read above so the cursor stays lined up with the text.
        If MyVer <= 8.15 Then S.SUP_Type = 2
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.TOL = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.Type = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.UseWallShear = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.UseWallVult = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.VER_Ndiv = CType(mString, Integer)
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.VER_Type = CType(mString, Integer)
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.xL = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.xR = mString
        ST = ST + mString.Length + 1
        mString = GetTextToChar(E, ST, last, DIVS, True)
        S.yB = mString
        ST = ST + mString.Length + 1
        ' yT closes the first line, so this read stops at vbNewLine and the cursor skips both
        ' line-end characters.
        mString = GetTextToChar(E, ST, last, vbNewLine, True)
        S.yT = mString
        ST = ST + mString.Length + 2
        ' For files up to version 8.186, when the project's unit system is 2 or higher, a DX of 5
        ' or more is replaced by 1. For example, a stored DX of 10 becomes 1 while a DX of 4 is
        ' kept.
        If MyVer <= 8.186 Then
            If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
                If S.DX >= 5 Then
                    S.DX = 1
                End If
            End If
        End If


        ' Each later group is one text line that exists only from the version in its test onward.
        ' For older files nothing is read, so the cursor moves only past lines the file has. From
        ' version 4 a line holds the three L3D fields; this group has no Else, so older files
        ' leave those fields as they already were in S.
        If MyVer >= 4 Then
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.L3D_Type = CType(mString, Integer)
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.L3D_Ymin = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, vbNewLine, True)
            S.L3D_Yplus = mString
            ST = ST + mString.Length + 2
        End If


        ' From 8.155 a five-field line follows. The read order here differs from the order of the
        ' default assignments below; only the read order has to match the text.
        If MyVer >= 8.155 Then
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.Rotation = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.UseSingleCenter = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.UseSingleRadius = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.Option_IncreaseBaseShearDueToTiebacks = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, vbNewLine, True)
            S.rSingle = mString
            ST = ST + mString.Length + 2
        Else
            S.Rotation = 0
            S.UseSingleCenter = False
            S.UseSingleRadius = False
            S.rSingle = 40
            S.Option_IncreaseBaseShearDueToTiebacks = False
        End If

        ' From 8.156 the four MP_ values come on one line; older files get 1, 0, 1 and 1.
        If MyVer >= 8.156 Then
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.MP_FSinitial = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.MP_LamdaZero = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, DIVS, True)
            S.MP_mEXP = mString
            ST = ST + mString.Length + 1
            mString = GetTextToChar(E, ST, last, vbNewLine, True)
            S.MP_vEXP = mString
            ST = ST + mString.Length + 2
        Else
            S.MP_FSinitial = 1
            S.MP_LamdaZero = 0
            S.MP_mEXP = 1
            S.MP_vEXP = 1
        End If

        Dim aux As Integer

        ' From 8.166 parsing uses IndexOf and Substring directly, with the same cursor steps.
        ' Three lines follow: three flags; then Xc, Yc, DXX and DZZ; then the two radii and the
        ' two radius points. If a delimiter is missing after ST, IndexOf gives -1 and Substring
        ' raises an ArgumentOutOfRangeException.
        If MyVer >= 8.166 Then
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.UseExactCoordinates = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.UseExactRadius = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.UseRadiiPoints = mString
            ST = ST + mString.Length + 2
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Xc = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Yc = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.DXX = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.DZZ = mString
            ST = ST + mString.Length + 2
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.R_Start = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.R_Fin = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.RPstart.X = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.RPstart.Y = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.RPfinish.X = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.RPfinish.Y = mString
            ST = ST + mString.Length + 2

        Else
            S.UseExactCoordinates = False
            S.UseExactRadius = False
            S.UseRadiiPoints = False
            S.Xc = 0
            S.Yc = 20
            S.R_Start = 10
            S.R_Fin = 20
            S.DXX = 10
            S.DZZ = 10
            S.RPstart.X = 0
            S.RPstart.Y = -10
            S.RPfinish.X = 0
            S.RPfinish.Y = -20
        End If

        ' Versions are compared as Double values. A file of version 8.173 reads the tension-crack
        ' line, while one of 8.17 passes the 8.166 test but fails this one and takes the crack
        ' defaults.
        If MyVer >= 8.173 Then
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.UseTensionCrack = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Crack_FillWithWater = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Crack_Auto = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.Crack_Depth = mString
            ST = ST + mString.Length + 2
        Else
            S.UseTensionCrack = False
            S.Crack_FillWithWater = True
            S.Crack_Auto = False
            S.Crack_Depth = 0
        End If


        ' From 8.174 the block-analysis line holds six fields: the flag, the division count, and
        ' the X and Y of two points.
        If MyVer >= 8.174 Then
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.UseBlockAnalysis = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.BL_Ndiv = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.BL_PT1.X = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.BL_PT1.Y = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.BL_PT2.X = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.BL_PT2.Y = mString
            ST = ST + mString.Length + 2
        Else
            S.UseBlockAnalysis = False
            S.BL_Ndiv = 1
            S.BL_PT1.X = -20
            S.BL_PT2.X = +20
            S.BL_PT1.Y = -10
            S.BL_PT2.Y = -10
        End If

        ' From 8.175 the sweep line holds six fields, ending with Sweep_PasN before the line
        ' break.
        If MyVer >= 8.175 Then
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Sweep_Act = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Sweep_Pas = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Sweep_ActUse = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Sweep_PasUse = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(DIVS, ST)
            mString = E.Substring(ST, aux - ST)
            S.Sweep_ActN = mString
            ST = ST + mString.Length + 1
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.Sweep_PasN = mString
            ST = ST + mString.Length + 2

        Else
            S.Sweep_Act = 5
            S.Sweep_Pas = 5
            S.Sweep_ActUse = False
            S.Sweep_PasUse = False
            S.Sweep_ActN = 5
            S.Sweep_PasN = 5
        End If

        ' This line holds only UseUserSurface, so the search goes straight to vbNewLine.
        If MyVer >= 8.176 Then
            aux = E.IndexOf(vbNewLine, ST)
            mString = E.Substring(ST, aux - ST)
            S.UseUserSurface = mString
            ST = ST + mString.Length + 2
        Else
            S.UseUserSurface = False
        End If

        ' From 8.184 a one-field line follows, read again through GetTextToChar with the line
        ' break as terminator.
        If MyVer >= 8.184 Then
            mString = GetTextToChar(E, ST, last, vbNewLine, True)
            S.SoilNails_UseQskinTests = mString
            ST = ST + mString.Length + 2
        Else
            S.SoilNails_UseQskinTests = False
        End If

        ' The 9.043 fields are read by GetTextToCharNew. Unlike every step above, ST is not
        ' advanced here, so the returned position reflects these reads only if that call moves ST
        ' itself. The first two reads stop at DIVS, and the last is called without a terminator
        ' argument.
        If MyVer >= 9.043 Then
            S.SoilNails_CalculateMobilizationFromIteration = GetTextToCharNew(E, ST, DIVS)
            S.SoilNails_MobilizationInteractionFactor = GetTextToCharNew(E, ST, DIVS)
            S.SoilsNails_MinMobilizationFactor = GetTextToCharNew(E, ST)
        Else
            S.SoilNails_CalculateMobilizationFromIteration = False
            S.SoilNails_MobilizationInteractionFactor = 0
            S.SoilsNails_MinMobilizationFactor = 50
        End If

        ' After each newline-ended group, this position points just past the line break, so a
        ' caller can read the next record from it.
        Return ST
    End Function


    ''' <summary>
    ''' Multiplies the listed length settings of S by U.L in place. When DoRound is set, it then
    ''' rounds each one to U.rL decimal places. Math.Round with a digit count rounds midpoints to
    ''' even: with U.L 0.5 and rL 1, an xL of 7.25 becomes 3.625 and then 3.6. U.rL must be between
    ''' 0 and 15, or Math.Round throws.
    ''' </summary>
    Public Sub ModifyUnits_SlopeSearch(ByRef S As SlopeSearch, ByVal U As UnitConversion, ByVal DoRound As Boolean)

        S.DX *= U.L
        S.Rf_EL *= U.L
        S.Rf_StrP *= U.L
        S.Rs_FromBot *= U.L
        S.Rs_FromSub *= U.L
        S.xL *= U.L
        S.xR *= U.L
        S.yB *= U.L
        S.yT *= U.L
        S.L3D_Ymin *= U.L
        S.L3D_Yplus *= U.L
        S.rSingle *= U.L

        ' Rounding comes after all scaling, so each value is rounded once, already converted.
        If DoRound Then
            S.Rf_EL = Math.Round(S.Rf_EL, U.rL)
            S.Rf_StrP = Math.Round(S.Rf_StrP, U.rL)
            S.Rs_FromBot = Math.Round(S.Rs_FromBot, U.rL)
            S.Rs_FromSub = Math.Round(S.Rs_FromSub, U.rL)
            S.xL = Math.Round(S.xL, U.rL)
            S.xR = Math.Round(S.xR, U.rL)
            S.yB = Math.Round(S.yB, U.rL)
            S.yT = Math.Round(S.yT, U.rL)
            S.DX = Math.Round(S.DX, U.rL)
            S.L3D_Ymin = Math.Round(S.L3D_Ymin, U.rL)
            S.L3D_Yplus = Math.Round(S.L3D_Yplus, U.rL)
            S.rSingle = Math.Round(S.rSingle, U.rL)
        End If

    End Sub

    ''' <summary>
    ''' Scales one point's X and Y by U.L, with the same optional rounding to U.rL places.
    ''' </summary>
    Public Sub ModifyUnits_SlopePoint(ByRef S As SlopePoint, ByVal U As UnitConversion, ByVal DoRound As Boolean)

        S.X *= U.L
        S.Y *= U.L

        If DoRound Then
            S.X = Math.Round(S.X, U.rL)
            S.Y = Math.Round(S.Y, U.rL)
        End If

    End Sub

    ''' <summary>
    ''' Converts a slope surface's arrays in place. Coordinates and Ln use U.L; c, ut and ub use
    ''' U.S; the remaining arrays use U.F divided by U.L. The arrays in the first loop need at least
    ''' mC+1 entries and those in the second at least mC, or an IndexOutOfRangeException is raised.
    ''' </summary>
    Public Sub ModifyUnits_SlopeSurface(ByRef S As SlopeSurface, ByVal U As UnitConversion, ByVal DoRound As Boolean)

        Dim i As Integer
        Dim mU As Double
        Dim mC As Integer
        ' Ratio of the force factor to the length factor. For example, U.F 10 and U.L 2 give 5, so
        ' a Wn of 3 becomes 15.
        mU = U.F / U.L
        ' GetUpperBound(0) is the last index of xs, one less than its length. An empty xs gives
        ' -1, and then neither loop runs.
        mC = S.xs.GetUpperBound(0)
        For i = 0 To mC
            S.xs(i) *= U.L
            S.ys(i) *= U.L
            S.xt(i) *= U.L
            S.ytL(i) *= U.L
            S.ytR(i) *= U.L
            S.c(i) *= U.S
            S.ut(i) *= U.S
            S.ub(i) *= U.S
        Next
        ' This loop stops at mC-1, one short of the first loop, so a single-entry xs converts
        ' nothing here. Only indices 0 through mC-1 of these arrays are scaled.
        For i = 0 To mC - 1
            S.Wn(i) *= mU
            S.UtF(i) *= mU
            S.UlF(i) *= mU
            S.UlR(i) *= mU
            S.Tr(i) *= mU
            S.Nr(i) *= mU
            S.Qx(i) *= mU
            S.Qy(i) *= mU
            S.Ln(i) *= U.L
        Next
        ' Each value is rounded with the digit count for its factor: rL for coordinates and Ln, rS
        ' for c, ut and ub, and rF for the arrays scaled by mU.
        If DoRound Then
            For i = 0 To mC
                S.xs(i) = Math.Round(S.xs(i), U.rL)
                S.ys(i) = Math.Round(S.ys(i), U.rL)
                S.xt(i) = Math.Round(S.xt(i), U.rL)
                S.ytL(i) = Math.Round(S.ytL(i), U.rL)
                S.ytR(i) = Math.Round(S.ytR(i), U.rL)
                S.c(i) = Math.Round(S.c(i), U.rS)
                S.ut(i) = Math.Round(S.ut(i), U.rS)
                S.ub(i) = Math.Round(S.ub(i), U.rS)
            Next
            For i = 0 To mC - 1
                S.Wn(i) = Math.Round(S.Wn(i), U.rF)
                S.UtF(i) = Math.Round(S.UtF(i), U.rF)
                S.UlF(i) = Math.Round(S.UlF(i), U.rF)
                S.UlR(i) = Math.Round(S.UlR(i), U.rF)
                S.Tr(i) = Math.Round(S.Tr(i), U.rF)
                S.Nr(i) = Math.Round(S.Nr(i), U.rF)
                S.Qy(i) = Math.Round(S.Qy(i), U.rF)
                S.Qx(i) = Math.Round(S.Qx(i), U.rF)
                S.Ln(i) = Math.Round(S.Ln(i), U.rL)
            Next
        End If

    End Sub


End Module
