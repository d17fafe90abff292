' Creates, converts, saves, restores, compares and edits StructuralMaterial records held in the
' module's Steel, Concrete, RebarSteel, UserMat and Timber arrays. The steel, concrete, rebar and
' timber default builders write values in the system of UnitConvert(0). For a unit system MyU of 2
' or more they pass each record through Material_ModifyUnits with a convertor from UnitConvert(0)
' to UnitConvert(MyU - 1). Materials_ToString and String_ToMaterials write and read the arrays in
' one fixed order, and String_ToMaterial moves a shared ByRef cursor n through the text. The
' database readers load whole text files through file number 15 or 119, closing that number before
' opening it and again on exit.
Option Explicit On

Imports System.Windows.Forms
Partial Module MOD_Materials
    ''' <summary>
    ''' Rebuilds all five material arrays from scratch; each builder starts with ReDim without
    ''' Preserve, so any entries already held are discarded.
    ''' </summary>
    Public Sub SetDefaultMaterials(ByRef MyU As Integer)
        DefaultSteelMaterials(Steel, MyU)
        DefaultConcreteMaterials(Concrete, MyU)
        DefaultRebarMaterials(RebarSteel, MyU)
        DefaultUserMaterials(UserMat, MyU)
        DefaultTimberMaterials(Timber, MyU)
    End Sub
    ''' <summary>
    ''' Converts every record of M in place; an exception, such as GetUpperBound on a Nothing array,
    ''' ends the loop silently.
    ''' </summary>
    Public Sub ModifyUnits_Materials(ByRef M() As StructuralMaterial, ByRef U As UnitConversion, ByRef DoRound As Boolean)
        Try
            Dim Mm As Integer
            For Mm = 0 To M.GetUpperBound(0)
                Material_ModifyUnits(M(Mm), U, DoRound)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the two default structural steels, A-36 and A-50, in ksi and k/ft3, and converts them
    ''' when MyU is 2 or more.
    ''' </summary>
    Public Sub DefaultSteelMaterials(ByRef MyST() As MOD_Materials.StructuralMaterial, ByRef MyU As Integer)
        Dim Mx As Integer

        ReDim MyST(1)
        ' The arrays inside a new structure start as Nothing, so each gets one element before
        ' index 0 is written; Material_ToString and Material_ModifyUnits rely on the four arrays
        ' sharing one upper bound.
        For Mx = 0 To 1
            ReDim MyST(Mx).Ft(0)
            ReDim MyST(Mx).Fut(0)
            ReDim MyST(Mx).TH(0)
            ReDim MyST(Mx).Fta(0)
        Next

        MyST(0).Name = "A-36"
        MyST(0).Type = 0    'STEEL
        MyST(0).Index = 0   'Index used for current templates
        MyST(0).Fc = 36     'ksi
        MyST(0).Fb = 36     'ksi
        MyST(0).Ft(0) = 36      'ksi
        MyST(0).Fta(0) = 0
        MyST(0).Fv = 21     'ksi
        MyST(0).Fut(0) = 58     'ksi
        MyST(0).TH(0) = 0      'in with units of length (check k2dirCAM concrete/steel)
        MyST(0).g = 0.49    '0.49k/ft3 for steel
        MyST(0).E = 29000   'ksi
        MyST(0).v = 0.15
        MyST(0).kTemp = 0.1

        MyST(1).Name = "A-50"
        MyST(1).Type = 0   'STEEL
        MyST(1).Index = 1   'Index used for current templates
        MyST(1).Fc = 50     'ksi
        MyST(1).Fb = 50     'ksi
        MyST(1).Ft(0) = 50  'ksi
        MyST(1).Fta(0) = 0
        MyST(1).Fv = 36     'ksi
        MyST(1).g = 0.49    '0.49k/ft3 for steel
        MyST(1).E = 29000   'ksi
        MyST(1).v = 0.15
        MyST(1).kTemp = 0.1

        MyST(1).Fut(0) = 68     'ksi
        MyST(1).TH(0) = 0      'in with units of length (check k2dirCAM concrete/steel)

        ' Any error from the conversion is swallowed, and the records keep the values written
        ' above.
        Try
            ' MyU is a 1-based unit-system number: 1 keeps the values as written, and any higher
            ' value converts from UnitConvert(0) to UnitConvert(MyU - 1) with rounding.
            If MyU >= 2 Then
                Dim Uc As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
                For Mx = 0 To MyST.GetUpperBound(0)
                    Material_ModifyUnits(MyST(Mx), Uc, True)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds the 13 US structural steel grades: shared values are set first in a loop, then each
    ''' grade overrides Name, Fb, Ft(0) and Fut(0).
    ''' </summary>
    Public Sub StandardUsSteelMaterials(ByRef MyST() As MOD_Materials.StructuralMaterial, ByRef MyU As Integer)
        Dim Mx As Integer

        ReDim MyST(12)
        For Mx = 0 To 12
            ReDim MyST(Mx).TH(0)
            ReDim MyST(Mx).Fut(0)
            ReDim MyST(Mx).Ft(0)
            ReDim MyST(Mx).Fta(0)
            MyST(Mx).Type = 0    'STEEL
            MyST(Mx).Index = 0   'Index used for current templates
            MyST(Mx).Fc = 0
            MyST(Mx).Fb = 36     'ksi
            MyST(Mx).Ft(0) = 36      'ksi
            ' This rounded Fv comes from the loop's 36 ksi placeholder; the pass after the grade
            ' list replaces it for every grade.
            MyST(Mx).Fv = Math.Round(0.6 * MyST(Mx).Ft(0), 2)
            MyST(Mx).g = 0.49    '0.49k/ft3 for steel
            MyST(Mx).E = 29000   'ksi
            MyST(Mx).v = 0.15
            MyST(Mx).kTemp = 0.00000645
            MyST(Mx).TH(0) = 0      'in with units of length (check k2dirCAM concrete/steel)
            ' Fta(0) = -1 matches the value ResetMat and the obsolete-format reader give Fta(0).
            MyST(Mx).Fta(0) = -1
        Next

        Mx = 0
        MyST(Mx).Name = "A36"
        MyST(Mx).Fb = 36    'ksi
        ' Ft(0) follows Fb, so both hold the grade's yield value.
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 58     'ksi


        Mx = 1
        MyST(Mx).Name = "A529"
        MyST(Mx).Fb = 42     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 60  'ksi

        Mx = 2
        MyST(Mx).Name = "A441/42"
        MyST(Mx).Fb = 42     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 63  'ksi

        Mx = 3
        MyST(Mx).Name = "A441/46"
        MyST(Mx).Fb = 46     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 67  'ksi
        Mx = 4
        MyST(Mx).Name = "A441/50"
        MyST(Mx).Fb = 50     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 70  'ksi
        Mx = 5
        MyST(Mx).Name = "A572/42"
        MyST(Mx).Fb = 42     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 60  'ksi
        Mx = 6
        MyST(Mx).Name = "A572/50"
        MyST(Mx).Fb = 50     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 65  'ksi
        Mx = 7
        MyST(Mx).Name = "A572/60"
        MyST(Mx).Fb = 60     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 75  'ksi
        Mx = 8
        MyST(Mx).Name = "A572/65"
        MyST(Mx).Fb = 65     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 80  'ksi

        Mx = 9
        MyST(Mx).Name = "A242/42"
        MyST(Mx).Fb = 42     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 63  'ksi
        Mx = 10
        MyST(Mx).Name = "A242/46"
        MyST(Mx).Fb = 46     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 67  'ksi
        Mx = 11
        MyST(Mx).Name = "A242/50"
        MyST(Mx).Fb = 50     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 70  'ksi

        Mx = 12
        MyST(Mx).Name = "A588/50"
        MyST(Mx).Fb = 50     'ksi
        MyST(Mx).Ft(0) = MyST(Mx).Fb
        MyST(Mx).Fut(0) = 70  'ksi


        ' Shear allowable is 0.6 of Ft(0), unrounded: A572/50 gives 30 ksi and A441/46 gives 27.6
        ' ksi.
        For Mx = 0 To 12
            MyST(Mx).Fv = MyST(Mx).Ft(0) * 0.6
        Next

        Try
            If MyU >= 2 Then
                Dim Uc As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
                For Mx = 0 To MyST.GetUpperBound(0)
                    Material_ModifyUnits(MyST(Mx), Uc, True)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Estimates an ultimate strength from the yield value Ft(0) by a step lookup in a breakpoint
    ''' table chosen by unit system MyU. The result is in the same units as Ft(0).
    ''' </summary>
    Public Function SteelMaterial_FindFU(ByRef S As StructuralMaterial, ByRef MyU As Integer) As Double
        Dim MyFU, myFT, FuValue, Fud, Factor As Double
        Dim Fc(), Fu() As Double
        ' System 1 uses an 11-point table in ksi; Fc holds the yield breakpoints and Fu the
        ' ultimate value paired with each.
        If MyU = 1 Then
            myFT = S.Ft(0) 'ksi
            ReDim Fc(10)
            ReDim Fu(10)
            Fc(0) = 36
            Fc(1) = 40
            Fc(2) = 42
            Fc(3) = 46
            Fc(4) = 50
            Fc(5) = 55
            Fc(6) = 60
            Fc(7) = 65
            Fc(8) = 70
            Fc(9) = 90
            Fc(10) = 100
            Fu(0) = 58
            Fu(1) = 58
            Fu(2) = 58
            Fu(3) = 58
            Fu(4) = 64
            Fu(5) = 64
            Fu(6) = 76
            Fu(7) = 76
            Fu(8) = 88
            Fu(9) = 106
            Fu(10) = 118
            myFT = S.Ft(0)
        ElseIf MyU = 2 Then
            myFT = S.Ft(0) 'MPa
            ReDim Fc(2)
            ReDim Fu(2)
            Fu(0) = 360 'MPa
            Fu(1) = 430 'MPa
            Fu(2) = 510 'MPa
            Fc(0) = 240 'MPa
            Fc(1) = 300 'MPa
            Fc(2) = 360 'MPa
        Else 'Not MKS or MSs not to be used...By NOW!!!

            ' Other systems scale Ft(0) by the ratio of this system's fc factor to system 2's,
            ' look it up in the MPa table, and undo the scaling after the lookup.
            Factor = UnitConvert(MyU - 1).fc / UnitConvert(1).fc
            myFT = S.Ft(0) * Factor 'MPa
            ReDim Fc(2)
            ReDim Fu(2)
            Fu(0) = 360 'MPa
            Fu(1) = 430 'MPa
            Fu(2) = 510 'MPa
            Fc(0) = 240 'MPa
            Fc(1) = 300 'MPa
            Fc(2) = 360 'MPa
        End If

        Dim ms, i As Integer
        ms = Fc.GetUpperBound(0)


        ' At or below the first breakpoint the first Fu is used. Inside an interval (Fc(i),
        ' Fc(i+1)] the upper Fu(i+1) is taken with no interpolation. In ksi, 45 gives 58 and 50
        ' gives 64; in MPa, 250 gives 430.
        If myFT <= Fc(0) Then
            FuValue = Fu(0)
        ElseIf myFT >= Fc(ms) Then
            FuValue = Fu(ms)
            If FuValue < myFT Then
                FuValue = myFT * Fu(ms) / Fc(ms)
            End If
        Else
            For i = 0 To ms - 1
                If myFT > Fc(i) And myFT <= Fc(i + 1) Then
                    FuValue = Fu(i + 1)
                    Exit For
                End If
            Next
        End If
        ' The 1/Factor multiplier is rounded to three decimals before use, so the returned value
        ' carries that rounding.
        If MyU > 2 Then
            FuValue *= Math.Round((1 / Factor), 3)
        End If
        Return FuValue
    End Function
    ''' <summary>
    ''' Builds one placeholder user-defined material (Type 3) with zero strengths and E = 1, leaving
    ''' one zero element in each parallel array.
    ''' </summary>
    Public Sub DefaultUserMaterials(ByRef MyST() As MOD_Materials.StructuralMaterial, ByRef MyU As Integer)
        ReDim MyST(0)
        ReDim MyST(0).Ft(0)
        ReDim MyST(0).Fut(0)
        ReDim MyST(0).TH(0)
        ReDim MyST(0).Fta(0)
        MyST(0).Name = "User mat 0"
        MyST(0).Type = 3    'User defined
        MyST(0).Index = 0   'Index used for current templates
        MyST(0).Fc = 0
        MyST(0).Fb = 0
        MyST(0).Ft(0) = 0
        MyST(0).Fv = 0
        MyST(0).g = 0
        MyST(0).E = 1 'modulus of elasticity in US units
        MyST(0).v = 0
        MyST(0).kTemp = 0

    End Sub
    ''' <summary>
    ''' Builds 3, 4 and 5 ksi concretes whose Fb and Ft(0) are one tenth of Fc, with Fv and E from
    ''' ConcreteFv and ConcreteE, then converts them when MyU is 2 or more.
    ''' </summary>
    Public Sub DefaultConcreteMaterials(ByRef MyST() As MOD_Materials.StructuralMaterial, ByRef MyU As Integer)
        Dim Mx As Integer

        ReDim MyST(2)
        For Mx = 0 To 2
            ReDim MyST(Mx).Fut(0)
            ReDim MyST(Mx).Ft(0)
            ReDim MyST(Mx).TH(0)
            ReDim MyST(Mx).Fta(0)
        Next

        MyST(0).Name = "3 ksi Concrete"
        MyST(0).Type = 1    'Concrete
        MyST(0).Index = 0   'Index used for current templates
        MyST(0).Fc = 3
        ' FcTP is 10 for every default concrete, the same value the obsolete-format reader assigns
        ' when the field is absent.
        MyST(0).FcTP = 10
        MyST(0).Fb = 0.3
        MyST(0).Ft(0) = 0.3
        MyST(0).Fv = ConcreteFv(3)
        MyST(0).g = 0.15
        ' ConcreteE already rounds to two decimals, so this second rounding leaves the value
        ' unchanged: 3 ksi gives 3122.02.
        MyST(0).E = Math.Round(ConcreteE(3), 2)
        MyST(0).v = 0.15
        MyST(0).kTemp = 0.1

        MyST(1).Name = "4 ksi Conrete"
        MyST(1).Type = 1    'Concrete
        MyST(1).Index = 1   'Index used for current templates
        MyST(1).Fc = 4
        MyST(1).Fb = 0.4
        MyST(1).Ft(0) = 0.4
        MyST(1).Fv = ConcreteFv(4)
        MyST(1).g = 0.15
        MyST(1).E = Math.Round(ConcreteE(4), 2)
        MyST(1).v = 0.15
        MyST(1).kTemp = 0.1
        MyST(1).FcTP = 10


        MyST(2).Name = "5 ksi Conrete"
        MyST(2).Type = 1    'Concrete
        MyST(2).Index = 2   'Index used for current templates
        MyST(2).Fc = 5
        MyST(2).Fb = 0.5
        MyST(2).Ft(0) = 0.5
        MyST(2).Fv = ConcreteFv(5)
        MyST(2).g = 0.15
        MyST(2).E = Math.Round(ConcreteE(5), 2)
        MyST(2).v = 0.15
        MyST(2).kTemp = 0.1
        MyST(2).FcTP = 10

        Try
            If MyU >= 2 Then
                Dim Uc As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
                For Mx = 0 To MyST.GetUpperBound(0)
                    Material_ModifyUnits(MyST(Mx), Uc, True)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Takes f'c in ksi, converts it to psi, applies 57000 * sqrt(psi) and converts back to ksi,
    ''' rounded to two decimals: 4 ksi gives 57000 * 63.246 / 1000 = 3605.00.
    ''' </summary>
    Public Function ConcreteE(ByVal MyFc As Double) As Double
        Return Math.Round(57000 * (MyFc * 1000) ^ 0.5 / 1000, 2)
    End Function
    ''' <summary>
    ''' Returns sqrt(f'c in psi) expressed in ksi, unrounded: 3 ksi gives sqrt(3000) / 1000, about
    ''' 0.0548.
    ''' </summary>
    Public Function ConcreteFv(ByVal MyFc As Double) As Double
        Return (MyFc * 1000) ^ 0.5 / 1000
    End Function
    ''' <summary>
    ''' Builds five reinforcement grades whose Fc, Fb, Ft(0) and Fv all equal the grade strength in
    ''' ksi; only the first has Index 0, and the other four share Index 1.
    ''' </summary>
    Public Sub DefaultRebarMaterials(ByRef MyST() As MOD_Materials.StructuralMaterial, ByRef MyU As Integer)
        Dim Mx As Integer

        ReDim MyST(4)
        For Mx = 0 To 4
            ReDim MyST(Mx).Ft(0)
            ReDim MyST(Mx).Fut(0)
            ReDim MyST(Mx).TH(0)
            ReDim MyST(Mx).Fta(0)
        Next

        MyST(0).Name = "Grade 60"
        MyST(0).Type = 2    'REBAR
        MyST(0).Index = 0   'Index used for current templates
        MyST(0).Fc = 60     'ksi
        MyST(0).Fb = 60     'ksi
        MyST(0).Ft(0) = 60     'ksi
        MyST(0).Fv = 60     'ksi
        MyST(0).g = 0.49
        MyST(0).E = 29000   'ksi
        MyST(0).v = 0.15
        MyST(0).kTemp = 0.1


        MyST(1).Name = "Grade 75"
        MyST(1).Type = 2    'REBAR
        MyST(1).Index = 1   'Index used for current templates
        MyST(1).Fc = 75     'ksi
        MyST(1).Fb = 75     'ksi
        MyST(1).Ft(0) = 75     'ksi
        MyST(1).Fv = 75     'ksi
        MyST(1).g = 0.49
        MyST(1).E = 29000   'ksi
        MyST(1).v = 0.15
        MyST(1).kTemp = 0.1


        MyST(2).Name = "Grade 80"
        MyST(2).Type = 2    'REBAR
        MyST(2).Index = 1   'Index used for current templates
        MyST(2).Fc = 80     'ksi
        MyST(2).Fb = 80     'ksi
        MyST(2).Ft(0) = 80     'ksi
        MyST(2).Fv = 80     'ksi
        MyST(2).g = 0.49
        MyST(2).E = 29000   'ksi
        MyST(2).v = 0.15
        MyST(2).kTemp = 0.1

        MyST(3).Name = "Grade 150"
        MyST(3).Type = 2    'REBAR
        MyST(3).Index = 1   'Index used for current templates
        MyST(3).Fc = 150     'ksi
        MyST(3).Fb = 150     'ksi
        MyST(3).Ft(0) = 150     'ksi
        MyST(3).Fv = 150     'ksi
        MyST(3).g = 0.49
        MyST(3).E = 29000   'ksi
        MyST(3).v = 0.15
        MyST(3).kTemp = 0.1


        MyST(4).Name = "Strands 270 ksi"
        MyST(4).Type = 2    'REBAR
        MyST(4).Index = 1   'Index used for current templates
        MyST(4).Fc = 270     'ksi
        MyST(4).Fb = 270     'ksi
        MyST(4).Ft(0) = 270     'ksi
        MyST(4).Fv = 270     'ksi
        MyST(4).g = 0.49
        MyST(4).E = 29000   'ksi
        MyST(4).v = 0.15
        MyST(4).kTemp = 0.1

        ' This conversion has no Try around it, unlike the other default builders, so an exception
        ' from it reaches the caller.
        If MyU >= 2 Then
            Dim Uc As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
            For Mx = 0 To MyST.GetUpperBound(0)
                Material_ModifyUnits(MyST(Mx), Uc, True)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Serializes one material with field separator DIVS, in a layout chosen by file version MyVer.
    ''' String_ToMaterial reads the same layout back, so a change to the field order must be made in
    ''' both.
    ''' </summary>
    Public Function Material_ToString(ByRef M As StructuralMaterial, ByRef DIVS As String, ByRef MyVer As Double) As String
        Dim TMP As String = M.Name
        ' An empty name is written as one space: String_ToMaterial steps past the name by its
        ' length plus one, and an empty name field would put it one character off.
        If TMP = "" Then TMP = " "
        Dim LOUT As String = ""
        ' Versions up to 8.082 write one line carrying only index 0 of Ft and Fut; TH and Fta are
        ' not written.
        If MyVer <= 8.082 Then
            LOUT += TMP & DIVS & M.E & DIVS & M.Fb & DIVS & M.Fc & DIVS & M.Ft(0) & DIVS & M.Fv & DIVS
            LOUT += M.g & DIVS & M.Index & DIVS & M.kTemp & DIVS & M.Type & DIVS & M.v & DIVS & M.FcTP & DIVS & M.Fut(0) & vbCrLf
        Else
            Dim i, ms, j As Integer
            Try
                ' Newer versions write a header line holding ms, the shared upper bound of the
                ' parallel arrays, then ms + 1 lines of Ft, Fut, TH and Fta. A Nothing Ft makes
                ' GetUpperBound throw, and the catch gives all four arrays one element; because M
                ' is ByRef, the caller's record changes too.
                ms = M.Ft.GetUpperBound(0)
            Catch ex As Exception
                ms = 0
                ReDim Preserve M.Ft(ms)
                ReDim Preserve M.Fut(ms)
                ReDim Preserve M.TH(ms)
                ReDim Preserve M.Fta(ms)
            End Try
            ' TH, and then Fta, are resized with Preserve to Ft's bound when their lengths differ,
            ' so the row loop can index them up to ms.
            Try
                j = M.TH.GetUpperBound(0)
                If j <> ms Then
                    Throw New Exception
                End If
            Catch ex As Exception
                j = ms
                ReDim Preserve M.TH(j)
            End Try
            Try
                j = M.Fta.GetUpperBound(0)
                If j <> ms Then
                    Throw New Exception
                End If
            Catch ex As Exception
                j = ms
                ReDim Preserve M.Fta(j)
            End Try

            LOUT += TMP & DIVS & ms & DIVS & M.E & DIVS & M.Fb & DIVS & M.Fc & DIVS & M.Fv & DIVS
            LOUT += M.g & DIVS & M.Index & DIVS & M.kTemp & DIVS & M.Type & DIVS & M.v & DIVS & M.FcTP & vbCrLf
            ' A record whose arrays have two elements writes ms = 1 and two row lines after the
            ' header.
            For i = 0 To ms
                LOUT += M.Ft(i) & DIVS & M.Fut(i) & DIVS & M.TH(i) & DIVS & M.Fta(i) & vbCrLf
            Next
        End If
        Return LOUT
    End Function
    ''' <summary>
    ''' Parses one material starting at index n of e and leaves n just past the consumed text,
    ''' including each line's CRLF, so consecutive calls read consecutive records. Numeric fields
    ''' are assigned from strings by implicit conversion, which throws on text that is not a number.
    ''' A missing separator makes IndexOf return -1, and Substring then throws. EG is never read, so
    ''' the record keeps whatever EG it held before.
    ''' </summary>
    Public Sub String_ToMaterial(ByRef M As StructuralMaterial, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        Dim k As Integer = e.IndexOf(DIVS, n)
        Dim temp As String = e.Substring(n, k - n)
        If temp = "" Then temp = " "
        M.Name = temp
        n += temp.Length + 1
        ' The obsolete single-line layout gets one-element arrays; TH(0) stays 0, and Fta(0) is
        ' set to -1 below.
        If MyVER <= 8.082 Then 'obsolete format
            ReDim M.Ft(0)
            ReDim M.TH(0)
            ReDim M.Fut(0)
            ReDim M.Fta(0)
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.E = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Fb = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Fc = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Ft(0) = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Fv = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.g = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Index = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.kTemp = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Type = temp
            n += temp.Length + 1
            ' For versions from 8.08 to 8.082 the line ends with v, FcTP and Fut(0). Before 8.08
            ' it ends at v, FcTP becomes 10 and Fut(0) becomes 0, which String_ToMaterials later
            ' replaces for steel through SteelMaterial_FindFU.
            If MyVER >= 8.08 Then
                k = e.IndexOf(DIVS, n)
                temp = e.Substring(n, k - n)
                M.v = temp
                n += temp.Length + 1
                k = e.IndexOf(DIVS, n)
                temp = e.Substring(n, k - n)
                M.FcTP = temp
                n += temp.Length + 1
                k = e.IndexOf(vbCrLf, n)
                temp = e.Substring(n, k - n)
                M.Fut(0) = temp
                n += temp.Length + 2
            Else
                k = e.IndexOf(vbCrLf, n)
                temp = e.Substring(n, k - n)
                M.v = temp
                n += temp.Length + 2
                M.FcTP = 10
                M.Fut(0) = 0
            End If

            M.Fta(0) = -1
        Else 'current
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            ' ms is the upper bound that Material_ToString wrote; a negative value means no row
            ' lines follow, and the arrays then get one element each.
            Dim ms As Integer = temp
            n += temp.Length + 1
            If ms >= 0 Then
                ReDim M.Fut(ms)
                ReDim M.TH(ms)
                ReDim M.Ft(ms)
                ReDim M.Fta(ms)
            Else
                ReDim M.Fut(0)
                ReDim M.TH(0)
                ReDim M.Ft(0)
                ReDim M.Fta(0)
            End If
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.E = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Fb = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Fc = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Fv = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.g = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Index = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.kTemp = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.Type = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            M.v = temp
            n += temp.Length + 1

            ' FcTP is the last header field, so the search is for CRLF and the cursor skips two
            ' characters.
            k = e.IndexOf(vbCrLf, n)
            temp = e.Substring(n, k - n)
            M.FcTP = temp
            n += temp.Length + 2

            ' Each row line holds Ft, Fut, TH and Fta for one array index, in that order.
            If ms >= 0 Then
                For i As Integer = 0 To ms
                    k = e.IndexOf(DIVS, n)
                    temp = e.Substring(n, k - n)
                    M.Ft(i) = temp
                    n += temp.Length + 1
                    k = e.IndexOf(DIVS, n)
                    temp = e.Substring(n, k - n)
                    M.Fut(i) = temp
                    n += temp.Length + 1
                    k = e.IndexOf(DIVS, n)
                    temp = e.Substring(n, k - n)
                    M.TH(i) = temp
                    n += temp.Length + 1
                    k = e.IndexOf(vbCrLf, n)
                    temp = e.Substring(n, k - n)
                    M.Fta(i) = temp
                    n += temp.Length + 2
                Next
            Else
                ' With no rows, Ft, Fut and Fta all take Fb, and TH is set to 999.9.
                M.Ft(0) = M.Fb
                M.Fut(0) = M.Fb
                M.TH(0) = 999.9
                M.Fta(0) = M.Fb
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the header line, then for each group an upper-bound line followed by its records:
    ''' concrete, rebar, steel, and, from version 8.101, user and timber. A Nothing array is written
    ''' as -1 with no records after it.
    ''' </summary>
    Public Function Materials_ToString(ByRef DIVS As String, ByRef MyVer As Double) As String
        Dim i As Integer
        Dim j As Integer
        Dim LOUT As String = "START STRUCTURAL MATERIALS" & vbCrLf
        'output concrete
        Dim ts(1) As String
        Dim temp As String
        Try
            j = Concrete.GetUpperBound(0)
        Catch ex As Exception
            j = -1
        End Try
        LOUT += j & vbCrLf
        If j >= 0 Then
            For i = 0 To j
                temp = Material_ToString(Concrete(i), DIVS, MyVer)
                LOUT += temp
            Next
        End If
        'output rebarsteel
        Try
            j = RebarSteel.GetUpperBound(0)
        Catch ex As Exception
            j = -1
        End Try
        LOUT += j & vbCrLf
        If j >= 0 Then
            For i = 0 To j
                temp = Material_ToString(RebarSteel(i), DIVS, MyVer)
                LOUT += temp
            Next
        End If
        'output steel
        Try
            j = Steel.GetUpperBound(0)
        Catch ex As Exception
            j = -1
        End Try
        LOUT += j & vbCrLf
        If j >= 0 Then
            For i = 0 To j
                temp = Material_ToString(Steel(i), DIVS, MyVer)
                LOUT += temp
            Next
        End If
        ' Files older than 8.101 carry no user or timber groups; String_ToMaterials rebuilds
        ' defaults for them instead.
        If MyVer >= 8.101 Then
            'output user materials
            Try
                j = UserMat.GetUpperBound(0)
            Catch ex As Exception
                j = -1
            End Try
            LOUT += j & vbCrLf
            If j >= 0 Then
                For i = 0 To j
                    temp = Material_ToString(UserMat(i), DIVS, MyVer)
                    LOUT += temp
                Next
            End If
            'output timber
            Try
                j = Timber.GetUpperBound(0)
            Catch ex As Exception
                j = -1
            End Try
            LOUT += j & vbCrLf
            If j >= 0 Then
                For i = 0 To j
                    temp = Material_ToString(Timber(i), DIVS, MyVer)
                    LOUT += temp
                Next
            End If

        End If
        Return LOUT
    End Function
    ''' <summary>
    ''' Reads the block written by Materials_ToString from position n and advances n past it; the
    ''' first line is skipped without checking its text. Each group's count line m is the array's
    ''' upper bound. A negative m leaves the existing array untouched. Otherwise ReDim Preserve
    ''' sizes the array to m + 1 before every entry is parsed over, so EG, which String_ToMaterial
    ''' never sets, keeps its earlier value.
    ''' </summary>
    Public Sub String_ToMaterials(ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double, ByRef MyU As Integer)
        Dim k As Integer = e.IndexOf(vbCrLf, n)
        Dim ts As String = e.Substring(n, k - n)
        n += ts.Length + 2
        k = e.IndexOf(vbCrLf, n)
        Dim temp As String = e.Substring(n, k - n)
        Dim m As Integer = temp
        Dim j As Integer
        Dim ms As Integer
        n += temp.Length + 2
        'read concrete materials
        If m >= 0 Then
            ReDim Preserve Concrete(m)
            For j = 0 To m
                String_ToMaterial(Concrete(j), e, n, DIVS, MyVER)
            Next
        End If
        'read rebar steel
        k = e.IndexOf(vbCrLf, n)
        temp = e.Substring(n, k - n)
        m = temp
        n += temp.Length + 2
        If m >= 0 Then
            ReDim Preserve RebarSteel(m)
            For j = 0 To m
                String_ToMaterial(RebarSteel(j), e, n, DIVS, MyVER)
            Next
        End If
        'read steel
        k = e.IndexOf(vbCrLf, n)
        temp = e.Substring(n, k - n)
        m = temp
        n += temp.Length + 2
        If m >= 0 Then
            ReDim Preserve Steel(m)
            For j = 0 To m
                String_ToMaterial(Steel(j), e, n, DIVS, MyVER)
                ' A steel read with Fut(0) = 0, as pre-8.08 files give, gets an estimate from its
                ' yield value in unit system MyU.
                If Steel(j).Fut(0) = 0 Then
                    Steel(j).Fut(0) = SteelMaterial_FindFU(Steel(j), MyU)
                End If
            Next
        End If
        If MyVER >= 8.101 Then
            'read user materials
            k = e.IndexOf(vbCrLf, n)
            temp = e.Substring(n, k - n)
            m = temp
            n += temp.Length + 2
            If m >= 0 Then
                ReDim Preserve UserMat(m)
                For j = 0 To m
                    String_ToMaterial(UserMat(j), e, n, DIVS, MyVER)
                Next
            End If
            'read timber
            k = e.IndexOf(vbCrLf, n)
            temp = e.Substring(n, k - n)
            m = temp
            n += temp.Length + 2
            If m >= 0 Then
                ReDim Preserve Timber(m)
                For j = 0 To m
                    String_ToMaterial(Timber(j), e, n, DIVS, MyVER)
                Next
            End If
        Else
            ' For pre-8.101 files, user and timber materials are rebuilt as defaults in the unit
            ' system of DesignSections(0)'s project info.
            DefaultUserMaterials(UserMat, ModMain.DesignSections(0).ProjectInfo.UnitSystem)
            DefaultTimberMaterials(Timber, ModMain.DesignSections(0).ProjectInfo.UnitSystem)
        End If
    End Sub
    ''' <summary>
    ''' Converts one record in place. Stresses (Fc, Fb, Fv and every Ft, Fut and Fta element) scale
    ''' by U.fc, TH by U.Dx, E by U.E and g by U.S / U.L; v, kTemp, FcTP and EG are left as they
    ''' are. The loops run to Ft's upper bound, so Fut, Fta and TH must be at least that long.
    ''' </summary>
    Public Sub Material_ModifyUnits(ByRef S As StructuralMaterial, ByRef U As UnitConversion, ByRef DoRound As Boolean)
        Dim i, ms As Integer

        S.Fc *= U.fc
        S.Fb *= U.fc
        ' A Nothing Ft means the record was never sized; all four arrays get one zero element so
        ' the loops have an index to work on.
        If S.Ft Is Nothing Then
            ReDim S.Ft(0)
            ReDim S.Fut(0)
            ReDim S.Fta(0)
            ReDim S.TH(0)
        End If
        ms = S.Ft.GetUpperBound(0)
        For i = 0 To ms
            S.Fut(i) *= U.fc
            S.Ft(i) *= U.fc
            S.Fta(i) *= U.fc
            S.TH(i) *= U.Dx
        Next
        S.Fv *= U.fc
        S.E *= U.E
        S.g *= U.S / U.L
        ' Rounding digits come from the convertor: rfc for stresses, rDx for TH, rE for E and rS
        ' for g.
        If DoRound Then
            S.Fc = Math.Round(S.Fc, U.rfc)
            S.Fb = Math.Round(S.Fb, U.rfc)
            For i = 0 To ms
                S.Fut(i) = Math.Round(S.Fut(i), U.rfc)
                S.Ft(i) = Math.Round(S.Ft(i), U.rfc)
                S.Fta(i) = Math.Round(S.Fta(i), U.rfc)
                S.TH(i) = Math.Round(S.TH(i), U.rDx)
            Next
            S.Fv = Math.Round(S.Fv, U.rfc)
            S.E = Math.Round(S.E, U.rE)
            S.g = Math.Round(S.g, U.rS)
        End If
    End Sub
    ''' <summary>
    ''' Compares two records field by field after rounding each value to three decimals, so 50.0004
    ''' and 50.0002 match. Name and Index are ignored, and a Type mismatch returns False at once.
    ''' </summary>
    Public Function IsSameMaterial(ByRef M1 As StructuralMaterial, ByRef M2 As StructuralMaterial, ByRef CheckFU As Boolean) As Boolean
        Dim TMP As Boolean = False
        If M1.Type <> M2.Type Then Return TMP
        ' Steel compares Ft(0), E and g; concrete compares Fc, E, g and FcTP; rebar compares Ft(0)
        ' and E. For steel and rebar, Fut(0) is also compared when CheckFU is True. Timber
        ' compares only E, and user materials or any other type never match.
        Select Case M1.Type
            Case 0 'Steel
                If Math.Round(M1.Ft(0), 3) <> Math.Round(M2.Ft(0), 3) Then Exit Select
                If CheckFU Then
                    If Math.Round(M1.Fut(0), 3) <> Math.Round(M2.Fut(0), 3) Then Exit Select
                End If
                If Math.Round(M1.E, 3) <> Math.Round(M2.E, 3) Then Exit Select
                If Math.Round(M1.g, 3) <> Math.Round(M2.g, 3) Then Exit Select
                TMP = True
            Case 1 'Concrete
                If Math.Round(M1.Fc, 3) <> Math.Round(M2.Fc, 3) Then Exit Select
                If Math.Round(M1.E, 3) <> Math.Round(M2.E, 3) Then Exit Select
                If Math.Round(M1.g, 3) <> Math.Round(M2.g, 3) Then Exit Select
                If Math.Round(M1.FcTP, 3) <> Math.Round(M2.FcTP, 3) Then Exit Select
                TMP = True
            Case 2 'Rebar
                If Math.Round(M1.Ft(0), 3) <> Math.Round(M2.Ft(0), 3) Then Exit Select
                If CheckFU Then
                    If Math.Round(M1.Fut(0), 3) <> Math.Round(M2.Fut(0), 3) Then Exit Select
                End If
                If Math.Round(M1.E, 3) <> Math.Round(M2.E, 3) Then Exit Select
                TMP = True
            Case 3 'User
            Case 4 'Timber
                If Math.Round(M1.E, 3) <> Math.Round(M2.E, 3) Then Exit Select
                TMP = True
        End Select
        Return TMP
    End Function
    ''' <summary>
    ''' Resets a record to an unnamed steel with one-element arrays and all values zero, except
    ''' Fta(0) = -1.
    ''' </summary>
    Public Sub ResetMat(ByRef MyST As StructuralMaterial)
        MyST.Name = "NO NAME"
        ReDim MyST.Ft(0)
        ReDim MyST.Fut(0)
        ReDim MyST.TH(0)
        ReDim MyST.Fta(0)
        MyST.Type = 0
        MyST.Index = 0
        MyST.Fc = 0
        MyST.Fb = 0
        MyST.Ft(0) = 0
        MyST.Fut(0) = 0
        MyST.Fv = 0
        MyST.g = 0
        MyST.E = 0
        MyST.EG = 0
        MyST.v = 0
        MyST.kTemp = 0
        MyST.FcTP = 0
        MyST.TH(0) = 0
        MyST.Fta(0) = -1

    End Sub
    ''' <summary>
    ''' Fills any control exposing Items.Clear and Items.Add, reached late bound through Object,
    ''' with the names in M in order. Errors are ignored, so a Nothing array leaves the list cleared
    ''' and empty.
    ''' </summary>
    Public Sub UpdateMaterialList(ByRef L As Object, ByRef M() As StructuralMaterial) 'FORM load routines
        Dim n, j As Integer
        Try
            L.Items.Clear()
        Catch ex As Exception
        End Try
        Try
            j = M.GetUpperBound(0)
            For n = 0 To j
                L.Items.Add(M(n).Name)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Type 0 lists M1, 1 lists M2, 2 lists M3 and 3 lists M4; any other type, timber's 4 included,
    ''' leaves the control as it is.
    ''' </summary>
    Public Sub UpdateMaterialListFrom4Types(ByRef sender As Object, ByVal MatType As Integer, ByRef M1() As StructuralMaterial, ByRef M2() As StructuralMaterial, ByRef M3() As StructuralMaterial, ByRef M4() As StructuralMaterial)
        Try
            Select Case MatType
                Case 0 'Steel
                    UpdateMaterialList(sender, M1)
                Case 1 'Concrete
                    UpdateMaterialList(sender, M2)
                Case 2 'Rebar
                    UpdateMaterialList(sender, M3)
                Case 3 'User
                    UpdateMaterialList(sender, M4)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes entry n by copying each later entry one place down with Copy_Material and shrinking
    ''' the array by one; removing the only entry sets M to Nothing. For M = {A, B, C} and n = 0, B
    ''' and C move down and the result is {B, C}. Exceptions are swallowed.
    ''' </summary>
    Public Sub Delete_Material(ByRef M() As StructuralMaterial, ByRef n As Integer)
        Try
            Dim j, last As Integer
            last = M.GetUpperBound(0)
            If n < last And n >= 0 Then
                For j = n To last - 1
                    Copy_Material(M(j + 1), M(j))
                Next
            ElseIf n = last Then
            End If

            If last - 1 >= 0 Then
                ReDim Preserve M(last - 1)
            Else
                M = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies every field of M1 into M2, resizing M2's parallel arrays to M1's Ft bound and copying
    ''' elements one by one, so M2 ends up with its own arrays rather than M1's.
    ''' </summary>
    Public Sub Copy_Material(ByVal M1 As StructuralMaterial, ByRef M2 As StructuralMaterial)
        Dim Mz, mtemp As Integer
        Try
            ' If M1.Ft is Nothing, the catch gives both records one-element arrays and mtemp stays
            ' 0; M1 is ByVal, so its resized arrays do not reach the caller.
            mtemp = M1.Ft.GetUpperBound(0)
            ReDim Preserve M2.Ft(mtemp)
            ReDim Preserve M2.Fut(mtemp)
            ReDim Preserve M2.TH(mtemp)
            ReDim Preserve M2.Fta(mtemp)
        Catch ex As Exception
            ReDim Preserve M1.Ft(0)
            ReDim Preserve M1.Fut(0)
            ReDim Preserve M1.TH(0)
            ReDim Preserve M1.Fta(0)
            ReDim Preserve M2.Ft(0)
            ReDim Preserve M2.TH(0)
            ReDim Preserve M2.Fut(0)
            ReDim Preserve M2.Fta(0)
        End Try

        M2.Name = M1.Name
        M2.Type = M1.Type
        M2.Index = M1.Index
        M2.Fc = M1.Fc
        M2.FcTP = M1.FcTP
        M2.Fb = M1.Fb
        M2.Fv = M1.Fv
        M2.E = M1.E
        M2.EG = M1.EG
        M2.v = M1.v
        M2.g = M1.g
        M2.kTemp = M1.kTemp
        For Mz = 0 To mtemp
            M2.Ft(Mz) = M1.Ft(Mz)
            M2.Fut(Mz) = M1.Fut(Mz)
            M2.TH(Mz) = M1.TH(Mz)
            M2.Fta(Mz) = M1.Fta(Mz)
        Next
    End Sub
    ''' <summary>
    ''' Looks up a material by name, ignoring case, in a semicolon-separated database file and fills
    ''' M from the first matching row, returning True when one is found. Data rows start at the
    ''' fourth line. Each row holds Name;E;EG;v;kTemp;g followed by repeated groups TH;Fut;Ft;Fta,
    ''' one group per array element. If no row matches, M is left unchanged.
    ''' </summary>
    Public Function Material_fromSteelWDatabase(ByRef Name As String, ByRef DataBaseFile As String, ByRef M As StructuralMaterial, ByRef MyU As Integer) As Boolean
        Dim LOUT, t1, TMP() As String
        Dim HasReturn As Boolean = False
        Dim j, k, nLines, Ends, ifc, Ldb, i As Integer
        Dim temp As String
        Dim IsEnd As Boolean = False
        Try
            ' File number 15 is closed first in case an earlier reader left it open.
            FileClose(15)
        Catch ex As Exception
        End Try

        Try
            FileOpen(15, DataBaseFile, OpenMode.Input)
        Catch ex As Exception
            GoTo EXIT_Material_fromSteelWDatabase
        End Try

        nLines = -1

        Do While Not EOF(15)
            temp = LineInput(15)
            nLines = nLines + 1
            ReDim Preserve TMP(nLines)
            TMP(nLines) = temp
            LOUT += temp & vbCrLf
        Loop

        j = 0
        j = TMP.GetUpperBound(0) - 3

        ifc = -1

        ' Each row is made to end with a semicolon plus CRLF, checking only the last character, so
        ' every field is closed by a semicolon and the group loop can stop at the CRLF.
        For Ldb = 3 To TMP.GetUpperBound(0)
            t1 = TMP(Ldb).Substring(TMP(Ldb).Length() - 1, 1)
            If t1 = ";" Then
                TMP(Ldb) += vbCrLf
            Else
                TMP(Ldb) += ";" & vbCrLf
            End If

            ' The name is the text before the first semicolon.
            j = TMP(Ldb).IndexOf(";")
            t1 = TMP(Ldb).Substring(0, j)

            If t1.ToUpper = Name.ToUpper Then
                M.Name = t1
                j += 1
                k = TMP(Ldb).IndexOf(";", j)
                t1 = TMP(Ldb).Substring(j, k - j)
                M.E = t1
                j = k + 1
                k = TMP(Ldb).IndexOf(";", j)
                t1 = TMP(Ldb).Substring(j, k - j)
                M.EG = t1
                j = k + 1
                k = TMP(Ldb).IndexOf(";", j)
                t1 = TMP(Ldb).Substring(j, k - j)
                M.v = t1
                j = k + 1
                k = TMP(Ldb).IndexOf(";", j)
                t1 = TMP(Ldb).Substring(j, k - j)
                M.kTemp = t1
                j = k + 1
                k = TMP(Ldb).IndexOf(";", j)
                t1 = TMP(Ldb).Substring(j, k - j)
                M.g = t1
                M.g *= 9.806
                M.g = Math.Round(M.g, 1)
                j = k + 1

                ' Each pass adds one element to all four arrays with Preserve, so after the loop
                ' their length equals the number of groups, and longer arrays M held are cut back.
                ' A row with two groups ends with ifc = 1.
                Do
                    ifc = ifc + 1
                    ReDim Preserve M.TH(ifc)
                    ReDim Preserve M.Fut(ifc)
                    ReDim Preserve M.Ft(ifc)
                    ReDim Preserve M.Fta(ifc)
                    k = TMP(Ldb).IndexOf(";", j)
                    t1 = TMP(Ldb).Substring(j, k - j)
                    M.TH(ifc) = t1
                    M.TH(ifc) *= 0.1 'mm to cm

                    j = k + 1
                    k = TMP(Ldb).IndexOf(";", j)
                    t1 = TMP(Ldb).Substring(j, k - j)
                    M.Fut(ifc) = t1
                    j = k + 1
                    k = TMP(Ldb).IndexOf(";", j)
                    t1 = TMP(Ldb).Substring(j, k - j)
                    M.Ft(ifc) = t1
                    j = k + 1
                    k = TMP(Ldb).IndexOf(";", j)
                    t1 = TMP(Ldb).Substring(j, k - j)

                    M.Fta(ifc) = t1
                    j = k + 1
                    ' After the last group, j sits on the appended CRLF, which ends the parse and
                    ' marks the lookup as found.
                    Ends = TMP(Ldb).IndexOf(vbCrLf)
                    If Ends <= j Then
                        HasReturn = True
                        GoTo EXIT_Material_fromSteelWDatabase
                    End If
                Loop
            End If

        Next

EXIT_Material_fromSteelWDatabase:

        If HasReturn Then
            ' Database values are taken as stored in unit system 2, UnitConvert(1); any other
            ' target system converts them with rounding.
            If Not MyU = 2 Then
                Dim Uconv As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
                Material_ModifyUnits(M, Uconv, True)
            End If
        End If

        Try
            FileClose(15)
        Catch ex As Exception

        End Try

        Return HasReturn

    End Function
    ''' <summary>
    ''' Fills Names with the text before the first semicolon of every line from the fourth on, in
    ''' file order, using file number 15 as Material_fromSteelWDatabase does.
    ''' </summary>
    Public Function Material_ReadNamesfromSteelWDatabase(ByRef Names() As String, ByRef DataBaseFile As String) As Boolean
        Dim LOUT, t1, TMP() As String
        Dim HasReturn As Boolean = False
        Dim j, k, m, Ends, ifc, Ldb, i As Integer
        Dim temp As String
        Dim IsEnd As Boolean = False
        Try
            FileClose(15)
        Catch ex As Exception
        End Try

        Try
            FileOpen(15, DataBaseFile, OpenMode.Input)
        Catch ex As Exception
            GoTo EXIT_Material_ReadNamesfromSteelWDatabase
        End Try

        m = -1

        Do While Not EOF(15)
            temp = LineInput(15)
            m = m + 1
            ReDim Preserve TMP(m)
            TMP(m) = temp
            LOUT += temp & vbCrLf
        Loop

        j = 0
        j = TMP.GetUpperBound(0) - 3
        ' A file with n lines gives n - 3 names, one per data row.
        ReDim Names(j)

        For Ldb = 3 To TMP.GetUpperBound(0)
            TMP(Ldb) += vbCrLf
            j = TMP(Ldb).IndexOf(";")
            t1 = TMP(Ldb).Substring(0, j)
            Names(Ldb - 3) = t1
        Next

EXIT_Material_ReadNamesfromSteelWDatabase:

        Try
            FileClose(15)
        Catch ex As Exception

        End Try

        Return HasReturn

    End Function
    ''' <summary>
    ''' Builds two timber grades of Type 4 in the same base system as the other defaults and
    ''' converts them when MyU is 2 or more.
    ''' </summary>
    Public Sub DefaultTimberMaterials(ByRef MyST() As MOD_Materials.StructuralMaterial, ByRef MyU As Integer)
        Dim Mx As Integer

        ReDim MyST(1)
        For Mx = 0 To 1
            ReDim MyST(Mx).Ft(0)
            ReDim MyST(Mx).Fut(0)
            ReDim MyST(Mx).TH(0)
            ReDim MyST(Mx).Fta(0)
        Next

        MyST(0).Name = "Construction Timber"
        MyST(0).Type = 4
        MyST(0).Index = 0
        MyST(0).Fc = 1.2
        MyST(0).Fb = 1.6
        MyST(0).Ft(0) = 1.4
        MyST(0).Fta(0) = 1.4
        MyST(0).Fv = 0.8
        MyST(0).Fut(0) = 1.6
        MyST(0).TH(0) = 0
        MyST(0).g = 0.05
        MyST(0).E = 1000
        MyST(0).v = 0.15
        MyST(0).kTemp = 0.1

        MyST(1).Name = "Regular grade"
        MyST(1).Type = 4
        MyST(1).Index = 1
        MyST(1).Fc = 0.8
        MyST(1).Fb = 1.0
        MyST(1).Ft(0) = 1.0
        MyST(1).Fta(0) = 1.0
        MyST(1).Fv = 0.6
        MyST(1).g = 0.05
        MyST(1).E = 800
        MyST(1).v = 0.15
        MyST(1).kTemp = 0.1
        MyST(1).Fut(0) = 1.0
        MyST(1).TH(0) = 0

        Try
            If MyU >= 2 Then
                Dim Uc As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
                For Mx = 0 To MyST.GetUpperBound(0)
                    Material_ModifyUnits(MyST(Mx), Uc, True)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears combo box L and lists names from the tab-separated concrete database under
    ''' ParentDirectory, skipping its first line. Standard 0 lists every row; otherwise only rows
    ''' whose second column equals Standard are listed. A row that fails to parse is skipped by the
    ''' inner Try.
    ''' </summary>
    Public Function ConcreteMaterials_ReadDataBaseList(ByRef L As ComboBox, ByRef Standard As Integer) As Boolean
        Dim LOUT, dum, t1, TMP() As String
        Dim HasReturn As Boolean = False
        Dim j, ds, k, m, b1, ds1, unitsFrom As Integer
        Dim temp As String
        Dim DataBaseFile As String = ParentDirectory & "cavr\ConcreteMaterialData.txt"
        Dim IsEnd As Boolean = False
        Try
            ' File number 119 is also used by the reinforcement readers, so it is closed before
            ' opening.
            FileClose(119)
        Catch ex As Exception
        End Try

        Try
            FileOpen(119, DataBaseFile, OpenMode.Input)
        Catch ex As Exception
            GoTo EXIT_Concrete_ReadDataBaseList
        End Try

        m = -1

        Do While Not EOF(119)
            temp = LineInput(119)
            m = m + 1
            ReDim Preserve TMP(m)
            TMP(m) = temp
            LOUT += temp & vbCrLf
        Loop

        j = 0
        Try
            L.Items.Clear()
        Catch ex As Exception
        End Try

        Try
            For ds = 1 To m
                Try
                    j = TMP(ds).IndexOf(vbTab)
                    b1 = j + 1
                    t1 = TMP(ds).Substring(0, j)
                    k = TMP(ds).IndexOf(vbTab, b1)
                    unitsFrom = TMP(ds).Substring(b1, k - b1)

                    If Standard = 0 Then
                        L.Items.Add(t1)
                    Else
                        If Standard = unitsFrom Then
                            L.Items.Add(t1)
                        End If
                    End If

                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception
        End Try

EXIT_Concrete_ReadDataBaseList:

        Try
            FileClose(119)
        Catch ex As Exception

        End Try

        Return HasReturn

    End Function
    ''' <summary>
    ''' Finds the concrete row named DES, ignoring case, with the same Standard filter as
    ''' ConcreteMaterials_ReadDataBaseList. It then sets M's Name, Fc, E, g and FcTP and converts
    ''' them into MyI's unit system; other fields of M keep their earlier values. Returns True only
    ''' when a row was found and converted.
    ''' </summary>
    Public Function ConcreteMaterials_GetFromDataBase(ByRef DES As String, ByRef Standard As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef M As StructuralMaterial) As Boolean
        Dim LOUT, dum, t1, TMP() As String
        Dim HasReturn As Boolean = False
        Dim j, ds, k, nLines, b1, ds1, unitsFrom As Integer
        Dim DataBaseFile As String = ParentDirectory & "cavr\ConcreteMaterialData.txt"
        Dim IsEnd As Boolean = False
        Dim temp As String
        Dim MName As String
        Dim dm1, fc, E, G, dN As Double
        Try
            FileClose(119)
        Catch ex As Exception
        End Try

        Try
            FileOpen(119, DataBaseFile, OpenMode.Input)
        Catch ex As Exception
            GoTo EXIT_Concrete_GetFromDataBase
        End Try

        nLines = -1

        Do While Not EOF(119)
            temp = LineInput(119)
            nLines = nLines + 1
            ReDim Preserve TMP(nLines)
            ' Each stored line gets CRLF appended, so the last column ends before it.
            TMP(nLines) = temp & vbCrLf
            LOUT += temp & vbCrLf
        Loop

        j = 0
        Try
            For ds = 1 To nLines
                Try
                    j = TMP(ds).IndexOf(vbTab)
                    b1 = j + 1
                    MName = TMP(ds).Substring(0, j)
                    k = TMP(ds).IndexOf(vbTab, b1)
                    dum = TMP(ds).Substring(b1, k - b1)
                    unitsFrom = dum
                    If Standard = 0 Then
                        If MName.ToUpper = DES.ToUpper Then GoTo FOUND_Concrete_GetFromDataBase
                    Else
                        If Standard = unitsFrom Then
                            If MName.ToUpper = DES.ToUpper Then GoTo FOUND_Concrete_GetFromDataBase
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            ' Reaching here means no row matched, and the function returns False.
            GoTo EXIT_Concrete_GetFromDataBase
FOUND_Concrete_GetFromDataBase:
            'found name
            j = TMP(ds).IndexOf(vbTab, 0)
            b1 = j + 1
            MName = TMP(ds).Substring(0, j)
            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            unitsFrom = dum
            b1 = b1 + (dum.Length + 1)


            ' The third column overwrites unitsFrom, so the conversion source is that column's
            ' system number, not the Standard column read just before.
            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            unitsFrom = dum
            b1 = b1 + (dum.Length + 1)


            ' The columns that follow are fc, E, the value stored in g, and FcTP last.
            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            fc = dum
            b1 = b1 + (dum.Length + 1)


            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            E = dum
            b1 = b1 + (dum.Length + 1)

            k = TMP(ds).IndexOf(vbTab, b1)
            G = TMP(ds).Substring(b1, k - b1)
            b1 = b1 + (dum.Length + 1)

            ' The last column is taken from the last tab up to the LF appended at read time.
            k = TMP(ds).Length - 1
            b1 = TMP(ds).LastIndexOf(vbTab)
            dum = TMP(ds).Substring(b1, k - b1)
            dN = dum

            ' unitsFrom and MyI.UnitSystem are both 1-based, hence the -1 on each index into
            ' UnitConvert.
            Dim Uct As UnitConversion = DetermineUnitConvertor(UnitConvert(unitsFrom - 1), UnitConvert(MyI.UnitSystem - 1))
            M.Name = MName
            M.Fc = fc
            M.FcTP = dN
            M.g = G
            M.E = E
            MOD_Buildings.ModifyUnits_STRMaterial(M, Uct, True)
            HasReturn = True
        Catch ex As Exception
        End Try
EXIT_Concrete_GetFromDataBase:

        Try
            FileClose(119)
        Catch ex As Exception

        End Try

        Return HasReturn
    End Function
    ''' <summary>
    ''' Lists names the same way as ConcreteMaterials_ReadDataBaseList, reading the reinforcement
    ''' database file.
    ''' </summary>
    Public Function ReinforcementMaterials_ReadDataBaseList(ByRef L As ComboBox, ByRef Standard As Integer) As Boolean
        Dim LOUT, dum, t1, TMP() As String
        Dim HasReturn As Boolean = False
        Dim j, ds, k, m, b1, ds1, unitsFrom As Integer
        Dim temp As String
        Dim DataBaseFile As String = ParentDirectory & "cavr\ReinforcementMaterialData.txt"
        Dim IsEnd As Boolean = False
        Try
            FileClose(119)
        Catch ex As Exception
        End Try
        Dim brun As Boolean = False
        Try
            FileOpen(119, DataBaseFile, OpenMode.Input)
        Catch ex As Exception
            GoTo EXIT_Reinforcement_ReadDataBaseList
        End Try

        m = -1

        Do While Not EOF(119)
            temp = LineInput(119)
            m = m + 1
            ReDim Preserve TMP(m)
            TMP(m) = temp
            LOUT += temp & vbCrLf
        Loop

        j = 0
        Try
            L.Items.Clear()
        Catch ex As Exception
        End Try

        Try
            For ds = 1 To m
                Try
                    j = TMP(ds).IndexOf(vbTab)
                    b1 = j + 1
                    t1 = TMP(ds).Substring(0, j)
                    k = TMP(ds).IndexOf(vbTab, b1)
                    unitsFrom = TMP(ds).Substring(b1, k - b1)

                    If Standard = 0 Then
                        L.Items.Add(t1)
                    Else
                        If Standard = unitsFrom Then
                            L.Items.Add(t1)
                        End If
                    End If

                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception
        End Try

EXIT_Reinforcement_ReadDataBaseList:

        Try
            FileClose(119)
        Catch ex As Exception

        End Try

        Return HasReturn

    End Function
    ''' <summary>
    ''' Finds the reinforcement row named DES as ConcreteMaterials_GetFromDataBase does. The columns
    ''' after the name are the Standard code, the source unit system, Fu, E and, last, the value
    ''' stored in g. Fu becomes both Ft(0) and Fb; Ft is reset to one element, while Fut, TH and Fta
    ''' are left as they were.
    ''' </summary>
    Public Function ReinforcementMaterials_GetFromDataBase(ByRef DES As String, ByRef Standard As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef M As StructuralMaterial) As Boolean
        Dim LOUT, dum, t1, TMP() As String
        Dim HasReturn As Boolean = False
        Dim j, ds, k, nLines, b1, ds1, unitsFrom As Integer
        Dim DataBaseFile As String = ParentDirectory & "cavr\ReinforcementMaterialData.txt"
        Dim IsEnd As Boolean = False
        Dim temp As String
        Dim MName As String
        Dim Fu, E, G As Double
        Try
            FileClose(119)
        Catch ex As Exception
        End Try
        Dim brun As Boolean = False
        Try
            FileOpen(119, DataBaseFile, OpenMode.Input)
        Catch ex As Exception
            GoTo EXIT_Reinforcement_GetFromDataBase
        End Try

        nLines = -1

        Do While Not EOF(119)
            temp = LineInput(119)
            nLines = nLines + 1
            ReDim Preserve TMP(nLines)
            TMP(nLines) = temp & vbCrLf
            LOUT += temp & vbCrLf
        Loop

        j = 0
        Try
            For ds = 1 To nLines
                Try
                    j = TMP(ds).IndexOf(vbTab)
                    b1 = j + 1
                    MName = TMP(ds).Substring(0, j)
                    k = TMP(ds).IndexOf(vbTab, b1)
                    dum = TMP(ds).Substring(b1, k - b1)
                    unitsFrom = dum
                    If Standard = 0 Then
                        If MName.ToUpper = DES.ToUpper Then GoTo FOUND_Reinforcement_GetFromDataBase
                    Else
                        If Standard = unitsFrom Then
                            If MName.ToUpper = DES.ToUpper Then GoTo FOUND_Reinforcement_GetFromDataBase
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            GoTo EXIT_Reinforcement_GetFromDataBase
FOUND_Reinforcement_GetFromDataBase:
            'found name
            j = TMP(ds).IndexOf(vbTab, 0)
            b1 = j + 1
            MName = TMP(ds).Substring(0, j)
            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            unitsFrom = dum
            b1 = b1 + (dum.Length + 1)


            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            unitsFrom = dum
            b1 = b1 + (dum.Length + 1)


            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            Fu = dum
            b1 = b1 + (dum.Length + 1)


            k = TMP(ds).IndexOf(vbTab, b1)
            dum = TMP(ds).Substring(b1, k - b1)
            E = dum
            b1 = b1 + (dum.Length + 1)

            k = TMP(ds).Length - 1
            b1 = TMP(ds).LastIndexOf(vbTab)
            dum = TMP(ds).Substring(b1, k - b1)
            G = dum

            Dim Uct As UnitConversion = DetermineUnitConvertor(UnitConvert(unitsFrom - 1), UnitConvert(MyI.UnitSystem - 1))
            M.Name = MName
            ReDim M.Ft(0)
            M.Ft(0) = Fu
            M.Fb = Fu
            M.g = G
            M.E = E
            MOD_Buildings.ModifyUnits_STRMaterial(M, Uct, True)
            HasReturn = True
        Catch ex As Exception
        End Try
EXIT_Reinforcement_GetFromDataBase:

        Try
            FileClose(119)
        Catch ex As Exception

        End Try

        Return HasReturn
    End Function
End Module
