''' <summary>
''' Manages wale sections (steel beams or concrete slabs) and the segments that place them, covering
''' defaults, text storage, material strengths, plan width, unit conversion and the list of sections
''' that design sections use. WaleSectionToString writes a name/type line, a line of scalar fields,
''' then the beam text and the slab text, and StringToWaleSection must read them back in exactly
''' that order. StringToWaleSection moves a shared cursor through the string so the caller can keep
''' reading after it. SetDefaultWales and WaleSectionsPassFyFc both read strengths from the shared
''' Steel, RebarSteel and Concrete tables.
''' </summary>
Module MOD_Wales

    Public Structure BoundaryCondition
        Dim UseLocalR As Boolean
        Dim RX As Boolean
        Dim RY As Boolean
    End Structure

    ''' <summary>
    ''' Type selects the geometry: WaleSection_PlanWidth reads BM when Type is 0 and SL when Type is
    ''' 1.
    ''' </summary>
    Public Structure WaleSection
        Dim Name As String 'A#
        Dim Type As Integer  'Steel,Concrete, Composite
        Dim BM As SteelBeam  'Steel Beam Section 
        Dim IsChannel As Boolean
        Dim InclineWithTiebacks As Boolean
        Dim SL As Slab        'Slab Section
        Dim UseMultipleBeams As Boolean
        Dim nBeams As Integer
        Dim Cclear As Double
        Dim Beta As Double
        Dim Auto_Angle As Boolean
        Dim Auto_Internal As Boolean

        Dim IsCapBeam As Boolean

        Dim Fc As Double
        Dim FyRebar As Double
        Dim FySteel As Double
        Dim ConcMatIndex As Integer
        Dim RebarMatIndex As Integer
        Dim SteelMatIndex As Integer
    End Structure

    Public Structure WaleSegment
        Dim Name As String
        Dim WP_Index As Integer
        Dim SP_Index As Integer
        Dim WS_Index As Integer
        Dim WL_Index As Integer
        Dim UseWallSegment As Boolean
        Dim Z As Double
        Dim AutoZ As Boolean
        Dim N1 As Integer
        Dim N2 As Integer
        Dim RM1 As Integer
        Dim RV1 As Integer
        Dim RP1 As Integer
        Dim RM2 As Integer
        Dim RV2 As Integer
        Dim RP2 As Integer
        Dim IsVar1 As Boolean
        Dim IsVar2 As Boolean
        Dim UserActive As Boolean
        Dim IsActive() As Boolean
    End Structure

    ''' <summary>
    ''' Replaces the whole array with one default section, so any existing entries are discarded.
    ''' </summary>
    Sub SetDefaultWales(ByRef W() As WaleSection)
        ReDim W(0)
        W(0).InclineWithTiebacks = False
        W(0).IsChannel = False
        W(0).nBeams = 1
        W(0).Type = 0
        W(0).Name = "Wale 0"
        Call SlabResetReinforcementLayers(W(0).SL, 0, 0)
        W(0).SL.RTop(0).Name = "#6"
        W(0).SL.RBot(0).Name = "#6"
        W(0).SL.RBot(0).Name = " "
        W(0).SL.RTop(0).Name = " "
        W(0).BM.DES = " "
        W(0).BM.D = 30.0#
        W(0).BM.bf = 30.0#
        W(0).BM.tf = 3.0#
        W(0).BM.tw = 3.0#
        W(0).BM.Sxx = 50#
        W(0).BM.Syy = 25#
        W(0).BM.Zxx = 50#
        W(0).BM.Zyy = 25#
        W(0).BM.Ixx = 50#
        W(0).BM.Iyy = 25#
        W(0).IsChannel = False
        W(0).BM.IsChannel = False

        W(0).SL.D = 40.0#
        W(0).SL.Bf = 40.0#
        W(0).SL.Bw = 40.0#
        W(0).SL.Cbot(0) = 5.0#
        W(0).SL.Ctop(0) = 5.0#
        ' Gross slab area from the defaults, 40 x 40 = 1600, worked out before any unit
        ' conversion.
        W(0).SL.A = W(0).SL.D * W(0).SL.Bf
        W(0).Beta = 90.0#

        W(0).Auto_Internal = True
        ' The defaults are written in the units of UnitConvert(1), which matches UnitSystem 2; for
        ' any other system they are scaled and rounded into the project's units.
        If MODprojectInfo.GeneralInfo.UnitSystem <> 2 Then
            Dim U As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1))
            ModifyUnits_WaleSection(W(0), U, True)
        End If
        W(0).ConcMatIndex = 0
        W(0).RebarMatIndex = 0
        W(0).SteelMatIndex = 0
        ' The strengths are read after the conversion, so they come straight from entry 0 of each
        ' material table and are not rescaled.
        W(0).Fc = Concrete(0).Fc
        W(0).FyRebar = RebarSteel(0).Ft(0)
        W(0).FySteel = Steel(0).Ft(0)
    End Sub

    ''' <summary>
    ''' W is ByRef, so filling in blank names and copying DES into BM.Name and BM.Section also
    ''' changes the caller's structure.
    ''' </summary>
    Function WaleSectionToString(ByRef W As WaleSection, DIVS As String, ByRef MyVER As Double) As String
        Dim S As String
        If W.Name = "" Then W.Name = " "
        S = W.Name & DIVS & W.Type & vbCrLf 'A#
        S = S & W.Auto_Angle & DIVS & W.Auto_Internal & DIVS & W.Beta & DIVS & W.Cclear & DIVS
        S = S & W.Fc & DIVS & W.FyRebar & DIVS & W.FySteel & DIVS
        S = S & W.InclineWithTiebacks & DIVS & W.IsCapBeam & DIVS & W.IsChannel & DIVS
        S = S & W.nBeams & DIVS & W.UseMultipleBeams & vbCrLf
        Dim WS As String

        If W.BM.DES = "" Then W.BM.DES = " "
        W.BM.Name = W.BM.DES
        W.BM.Section = W.BM.DES

        SteelBeamToString(WS, W.BM, DIVS, MyVER)
        S = S & WS
        WS = ""
        ' If the slab cannot be written, its reinforcement is reset to fresh layers with "#6" bars
        ' and written again, so a damaged slab never stops the save.
        Try
            If W.SL.Name = "" Then W.SL.Name = " "
            SlabToString(WS, W.SL, DIVS)
        Catch ex As Exception
            WS = ""
            Call SlabResetReinforcementLayers(W.SL, 0, 0)
            W.SL.RTop(0).Name = "#6"
            W.SL.RBot(0).Name = "#6"
            SlabToString(WS, W.SL, DIVS)
        End Try


        S = S & WS
        Return S
    End Function

    ''' <summary>
    ''' Reads the fields in the order WaleSectionToString wrote them, leaving n just past the slab
    ''' text. Each step adds 1 for a single-character DIVS or 2 for vbCrLf. A missing separator
    ''' makes IndexOf return -1, and the Substring call then throws.
    ''' </summary>
    Function StringToWaleSection(ByRef sLine As String, ByRef n As Integer, ByRef P As WaleSection, ByRef DIVS As String, ByRef MyVER As Double)
        Dim I As Integer = sLine.IndexOf(DIVS, n)
        Dim s As String = sLine.Substring(n, I - n)
        P.Name = s
        n = n + s.Length + 1

        I = sLine.IndexOf(vbCrLf, n)
        s = sLine.Substring(n, I - n)
        P.Type = CType(s, Integer) 'A#
        n = n + s.Length + 2

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.Auto_Angle = CType(s, Boolean)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.Auto_Internal = CType(s, Boolean)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.Beta = CType(s, Double)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.Cclear = CType(s, Double)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.Fc = CType(s, Double)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.FyRebar = CType(s, Double)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.FySteel = CType(s, Double)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.InclineWithTiebacks = CType(s, Boolean)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.IsCapBeam = CType(s, Boolean)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.IsChannel = CType(s, Boolean)
        n = n + s.Length + 1

        I = sLine.IndexOf(DIVS, n)
        s = sLine.Substring(n, I - n)
        P.nBeams = CType(s, Integer)
        n = n + s.Length + 1

        I = sLine.IndexOf(vbCrLf, n)
        s = sLine.Substring(n, I - n)
        P.UseMultipleBeams = CType(s, Boolean)
        n = n + s.Length + 2

        ' The beam and slab parsers return the next cursor position, which chains the reads
        ' together.
        n = StringToSteelBeam(sLine, n, P.BM, DIVS, MyVER)
        n = StringToSlab(sLine, n, P.SL, DIVS, MyVER)

    End Function

    ''' <summary>
    ''' Clamps each material index to the top of its table and copies the strengths into BM.Fy,
    ''' SL.Fy and SL.Fc. For example, a SteelMatIndex of 5 with a Steel upper bound of 2 becomes 2.
    ''' The section's own Fc, FyRebar and FySteel are left unchanged.
    ''' </summary>
    Sub WaleSectionsPassFyFc(ByRef W() As WaleSection)
        ' A failing statement is skipped, so a bad entry keeps whatever strengths it had before.
        On Error Resume Next
        Dim I As Integer
        Dim Jm, Jr, Jc As Integer
        Jm = Steel.GetUpperBound(0)
        Jr = RebarSteel.GetUpperBound(0)
        Jc = Concrete.GetUpperBound(0)
        For I = 0 To W.GetUpperBound(0)
            W(I).SteelMatIndex = Math.Min(W(I).SteelMatIndex, Jm)
            W(I).ConcMatIndex = Math.Min(W(I).ConcMatIndex, Jc)
            W(I).RebarMatIndex = Math.Min(W(I).RebarMatIndex, Jr)
            W(I).BM.Fy = Steel(W(I).SteelMatIndex).Ft(0)
            W(I).SL.Fy = RebarSteel(W(I).RebarMatIndex).Ft(0)
            W(I).SL.Fc = Concrete(W(I).ConcMatIndex).Fc
        Next
    End Sub

    ''' <summary>
    ''' Gives the plan width of the rotated rectangle, which is A*|cos B| + D*|sin B|. For example,
    ''' A=28 and D=20 give 20 at 90 degrees and 14+17.32=31.32 at 60 degrees. Any Type other than 0
    ''' or 1 gives 0.
    ''' </summary>
    Function WaleSection_PlanWidth(ByRef W As WaleSection, BETA As Double, UserBeta As Boolean) As Double
        Dim A, D As Double
        Select Case W.Type
            Case 0
                If W.IsChannel = False Then
                    A = W.BM.bf
                    D = W.BM.D
                Else
                    A = W.BM.bf
                    D = W.BM.D
                End If
            Case 1
                A = W.SL.Bf
                D = W.SL.D
        End Select
        If W.UseMultipleBeams Then
            ' Total width of side-by-side beams, for example bf=12, nBeams=2 and Cclear=4 give
            ' 12*2+4=28.
            A = A * W.nBeams + W.Cclear * (W.nBeams - 1)
        End If
        Dim HT As Double = D
        Dim B As Double = W.Beta
        ' When UserBeta is set, the BETA argument replaces the section's stored angle.
        If UserBeta Then B = BETA
        B = B * (Math.PI / 180)
        HT = A * Math.Abs(Math.Cos(B)) + D * Math.Abs(Math.Sin(B))
        Return HT
    End Function

    ''' <summary>
    ''' Beam and slab dimensions go through their own converters, and only Cclear is scaled here,
    ''' rounded to U.rDx digits when DoRound is set.
    ''' </summary>
    Sub ModifyUnits_WaleSection(ByRef W As WaleSection, ByRef U As UnitConversion, DoRound As Boolean)
        ModifyUnits_SteelBeam(W.BM, U, DoRound)
        ModifyUnits_Slab(W.SL, U, DoRound)
        W.Cclear *= U.Dx
        If DoRound Then W.Cclear = Math.Round(W.Cclear, U.rDx)
    End Sub

    ''' <summary>
    ''' Appends each WaleBeams index to Iused, growing it one element at a time and keeping
    ''' duplicates. It returns True only if at least one index was added, so an empty or Nothing
    ''' list gives False.
    ''' </summary>
    Function UsedWaleSections(ByRef DS As DesignSection, ByRef Iused() As Integer) As Boolean
        Dim J As Integer
        Dim I As Integer
        If Iused Is Nothing Then
            J = -1
        Else
            J = Iused.GetUpperBound(0)
        End If
        If DS.WaleBeams Is Nothing Then Return False
        For I = 0 To DS.WaleBeams.GetUpperBound(0)
            J = J + 1
            ReDim Preserve Iused(J)
            Iused(J) = DS.WaleBeams(I).Index
            UsedWaleSections = True
        Next

    End Function

    ''' <summary>
    ''' Iused is not cleared first, so new indices are added after any it already holds.
    ''' </summary>
    Function UsedWaleSectionsInAllDesignSections(ByRef DS() As DesignSection, ByRef Iused() As Integer) As Boolean

        Dim I, ISIZE As Integer
        ISIZE = DS.GetUpperBound(0)
        Dim N = DS.GetUpperBound(0)

        For I = 0 To N
            Dim B As Boolean = UsedWaleSections(DS(I), Iused)
            If B Then UsedWaleSectionsInAllDesignSections = True
        Next I

        ' The clean-up runs only when some section added an index. It calls
        ' Array_removeDuplicates, then drops -1 entries, looping backwards so each removal leaves
        ' the unvisited lower indices in place.
        If UsedWaleSectionsInAllDesignSections = True Then
            Dim ib As Integer = Array_removeDuplicates(Iused)
            For I = Iused.GetUpperBound(0) To 0 Step -1
                If Iused(I) = -1 Then Array_RemoveItem(Iused, I)
            Next

        End If

    End Function

    ''' <summary>
    ''' Module-wide array of wale sections; the routines above take their arrays as parameters and
    ''' do not read this field.
    ''' </summary>
    Public WaleSections() As WaleSection

End Module
