' Computes circular steel pipe section properties for the wall entry MyW1(nLST) and keeps the
' form's material choices in step with the entry selected in LST. A designation such as PM200X20,
' or a composite such as PM200X20+PP100X10, is parsed by PipeSectionEnter into diameter D1 and
' wall thickness T1 and converted to the design section's unit system. It then goes to
' UpdateMyPipeProp, or to UpdateMyPipePropWCoreBeam for a composite, which write every property
' into MyW1(nLST).Beam and refresh the form through UpdateSoldierPileForm. The thread-reduction
' checkbox handlers rerun UpdateMyPipeProp from the text boxes after asking the user. Combo box
' handlers store material indexes on the entry, and the property routines read Econc and Esteel
' back from the Concrete and Steel tables through those indexes.
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

    Private Sub CHK_UseThread_Validated(sender As Object, e As EventArgs) Handles CHK_ThreadPipeRed.Validated
        Dim D1 As Double, T1 As Double, ConcEffect As Double, Ans As Integer
        If CHK_IsPipe.Checked Then

            ' When the stored flag already matches the checkbox, nothing changed and no prompt is
            ' shown. Validating runs first and stores the new value, so the Validated handler then
            ' exits here instead of prompting a second time.
            If MyW1(nLST).UsePipeThread = CHK_ThreadPipeRed.Checked Then Exit Sub
            MyW1(nLST).UsePipeThread = CHK_ThreadPipeRed.Checked

            If LangNumber = 1 Then
                ' LangNumber 1 selects the Italian prompt text; any other value shows English.
                Ans = MsgBox("Si desidera ricalcolare le proprietà strutturali della sezione?", vbYesNo, "ParatiePlus: Avviso")
            Else
                Ans = MsgBox("Would you like to recalculate structural properties?", vbYesNo, "DEEP: Warning")
            End If
            If Ans = vbYes Then
                Try
                    ' Text goes to Double by implicit conversion. Non-numeric input throws, and
                    ' the empty Catch skips the recalculation while the new UsePipeThread value
                    ' stays stored.
                    D1 = TXT_Dsp.Text
                    T1 = TXT_TwSP.Text
                    ConcEffect = CDbl(TXT_ConcIeffect.Text)
                    UpdateMyPipeProp(D1, T1, Me.CHK_FillConc.Checked, ConcEffect)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same body as the Validated handler on the same checkbox; whichever handler first sees the
    ''' changed flag asks the question.
    ''' </summary>
    Private Sub CHK_UseThread_Validating(sender As Object, e As EventArgs) Handles CHK_ThreadPipeRed.Validating
        Dim D1 As Double, T1 As Double, ConcEffect As Double, Ans As Integer
        If CHK_IsPipe.Checked Then

            If MyW1(nLST).UsePipeThread = CHK_ThreadPipeRed.Checked Then Exit Sub
            MyW1(nLST).UsePipeThread = CHK_ThreadPipeRed.Checked

            If LangNumber = 1 Then
                Ans = MsgBox("Si desidera ricalcolare le proprietà strutturali della sezione?", vbYesNo, "ParatiePlus: Avviso")
            Else
                Ans = MsgBox("Would you like to recalculate structural properties?", vbYesNo, "DEEP: Warning")
            End If
            If Ans = vbYes Then
                Try
                    D1 = TXT_Dsp.Text
                    T1 = TXT_TwSP.Text
                    ConcEffect = CDbl(TXT_ConcIeffect.Text)
                    UpdateMyPipeProp(D1, T1, Me.CHK_FillConc.Checked, ConcEffect)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
    Private Sub EnableBeam(ByVal BoolBeam As Boolean, ByVal BoolPipe As Boolean)
        ' Only BoolBeam is read here: the four flange and fillet fields are enabled or disabled
        ' together.
        Me.TXT_Bf.Enabled = BoolBeam
        Me.TXT_kSP.Enabled = BoolBeam
        Me.TXT_rTSP.Enabled = BoolBeam
        Me.TXT_tf.Enabled = BoolBeam
    End Sub
    'IPE WITH CONC BEAM
    Public Sub UpdateMyPipeProp(ByVal D1 As Double, ByVal T1 As Double, ByVal FillWConcrete As Boolean, ByVal ConcEffect As Double)
        Dim R As Double = 1.0, R2 As Double = 0.0, R3 As Double
        ' R is the thread reduction factor, the TXT_ThreadReduce percentage divided by 100, so 85
        ' gives 0.85. This CDbl is outside any Try, so non-numeric text throws out of the sub
        ' before anything is written.
        If Me.CHK_ThreadPipeRed.Checked = True Then R = CDbl(Me.TXT_ThreadReduce.Text) / 100.0

        Dim I2 As Double, I22 As Double, B2 As Double
        Dim UnitSystem As Integer, U1 As UnitConversion


        With MyW1(nLST)
            ' If a material index is out of range, the exception is swallowed and the entry keeps
            ' its previous Econc and Esteel.
            Try
                .Econc = Concrete(MyW1(nLST).ConcMatIndex).E
                .Esteel = Steel(MyW1(nLST).SteelMatIndex).E
            Catch ex As Exception

            End Try
            ' Every I-beam dimension is filled from the pipe: bf equals the diameter, and tP, tw,
            ' tf and k all equal the wall thickness.
            .Beam.IsBeam = False
            .Beam.IsPipe = True
            .Beam.IsCustom = False
            .Beam.D = D1
            .Beam.bf = D1
            .Beam.tP = T1
            .Beam.tw = T1
            .Beam.tf = T1
            .Beam.k = T1

            ' Ixx is the steel ring alone and is not multiplied by R. Sxx does take R.
            .Beam.Ixx = PipeI(D1, T1, GeneralInfo.RoundDX)
            .Beam.Sxx = PipeSxx(D1, T1, GeneralInfo.RoundDX) * R
            If FillWConcrete Then

                ' The concrete core, diameter D1 - 2*T1, is turned into equivalent steel by the
                ' ConcEffect percentage and the ratio Econc/Esteel. Example: D1 = 20, T1 = 0.5
                ' gives a core of 19 and I2 = π·19^4/64 ≈ 6397; with ConcEffect 50 and a ratio of
                ' 0.125 this becomes ≈ 400.
                I2 = Math.PI * (D1 - 2 * T1) ^ 4 / 64
                I2 = I2 * (ConcEffect / 100) * .Econc / .Esteel

                If .UseCover Then
                    ' A cover ring is counted only when the cover width W times ConvLD exceeds D1.
                    ' Otherwise I22 stays 0, and Math.Max also keeps the ring term from going
                    ' negative.
                    If .W * GeneralInfo.ConvLD > D1 Then
                        Dim D2 As Double = .W * GeneralInfo.ConvLD
                        I22 = Math.PI * (Math.Max(D2 ^ 4 - D1 ^ 4, 0.0)) / 64
                        I22 = I22 * (ConcEffect / 100) * .Econc / .Esteel
                    End If
                End If

                ' The concrete terms are added without R. Iyy then copies the composite Ixx
                ' because the section is circular.
                .Beam.Ixx = .Beam.Ixx + I2 + I22
            End If
            .Beam.Iyy = .Beam.Ixx

            .Beam.Syy = .Beam.Sxx
            .Beam.A = PipeA(D1, T1, GeneralInfo.RoundDX) * R

            ' The core area is transformed by Econc/Esteel and added after R was applied to the
            ' steel area, so thread reduction never scales the concrete. Only a filled section is
            ' rounded to two decimals.
            If FillWConcrete Then B2 = Math.PI * (D1 - 2 * T1) ^ 2 / 4.0
            If FillWConcrete Then B2 = B2 * .Econc / .Esteel
            If FillWConcrete Then .Beam.A += B2
            If FillWConcrete Then .Beam.A = Math.Round(.Beam.A, 2)

            ' R scales the full composite inertia here, while A already holds the R-reduced steel
            ' area plus any transformed concrete.
            .Beam.rX = Math.Round(Radius_Gyration(.Beam.Ixx * R, .Beam.A), GeneralInfo.RoundDX)
            .Beam.rY = Math.Round(Radius_Gyration(.Beam.Iyy * R, .Beam.A), GeneralInfo.RoundDX)
            .Beam.Zxx = PipeZ(D1, T1, GeneralInfo.RoundDX) * R
            .Beam.Zyy = PipeZ(D1, T1, GeneralInfo.RoundDX) * R
            .Beam.J = PipeJ(D1, T1, GeneralInfo.RoundDX) * R
            .Beam.Cw = 1.0
            ' Weight is proportional to the total area, so a concrete fill adds weight in
            ' proportion to its transformed area.
            .Beam.W = .Beam.A / 144 * 490
            ' For unit systems 2 and up, weight is rescaled by the ratio of area factors and the
            ' ratio of weight factors, then rounded to UnitConvert(1).rW decimals.
            If DesignSections(nDesignSection).MyInfo.UnitSystem >= 2 Then
                .Beam.W *= UnitConvert(GeneralInfo.UnitSystem - 1).A / UnitConvert(0).A
                .Beam.W *= UnitConvert(0).W / UnitConvert(DesignSections(nDesignSection).MyInfo.UnitSystem - 1).W
                .Beam.W = Math.Round(.Beam.W, UnitConvert(1).rW)
            End If
            UnitSystem = DesignSections(nDesignSection).MyInfo.UnitSystem
            ' UnitConvert is indexed by UnitSystem - 1. The same entry is passed as both arguments
            ' to DetermineUnitConvertor before ModifyUnits_SteelBeam is applied to the beam.
            U1 = DetermineUnitConvertor(UnitConvert(UnitSystem - 1), UnitConvert(UnitSystem - 1))
            ModifyUnits_SteelBeam(.Beam, U1, True)
            UpdateSoldierPileForm(.Beam)
        End With
    End Sub
    'IPE WITH CONC BEAM
    Private Sub UpdateMyPipePropWCoreBeam(ByVal D1 As Double, ByVal T1 As Double, ByVal FillWConcrete As Boolean, ByVal CB As SteelBeam)
        ' Composite variant: the core beam CB's properties are added to the pipe's without the
        ' thread factor R.
        Dim R As Double = 1.0, R2 As Double = 0.0
        If Me.CHK_ThreadPipeRed.Checked = True Then R = CDbl(Me.TXT_ThreadReduce.Text) / 100.0

        Dim I2 As Double, I22 As Double, B2 As Double

        With MyW1(nLST)
            Try
                .Econc = Concrete(MyW1(nLST).ConcMatIndex).E
                .Esteel = Steel(MyW1(nLST).SteelMatIndex).E
            Catch ex As Exception

            End Try
            .Beam.IsBeam = False
            .Beam.IsPipe = True
            .Beam.IsCustom = False
            .Beam.D = D1
            .Beam.tP = T1
            .Beam.tw = T1
            .Beam.tf = T1
            .Beam.k = T1

            .Beam.Ixx = PipeI(D1, T1, GeneralInfo.RoundIX) + CB.Ixx
            .Beam.Iyy = PipeI(D1, T1, GeneralInfo.RoundIX) + CB.Iyy
            ' Both section moduli divide the R-reduced pipe inertia plus the core inertia by the
            ' outer radius 0.5*D1. Example: pipe I 1000, R 0.9, CB.Ixx 200, D1 20 gives (900 +
            ' 200)/10 = 110.
            .Beam.Sxx = Math.Round((PipeI(D1, T1, GeneralInfo.RoundSX) * R + CB.Ixx) / (0.5 * D1), GeneralInfo.RoundSX)
            .Beam.Syy = Math.Round((PipeI(D1, T1, GeneralInfo.RoundSX) * R + CB.Iyy) / (0.5 * D1), GeneralInfo.RoundSX)
            .Beam.A = PipeA(D1, T1, GeneralInfo.RoundA) * R + CB.A

            ' The fill area is the pipe interior minus CB.A, because the core beam occupies part
            ' of it. Here the fill changes only the area; no concrete inertia term is added.
            If FillWConcrete Then B2 = Math.PI * (D1 - 2 * T1) ^ 2 / 4.0 - CB.A
            If FillWConcrete Then B2 = B2 * .Econc / .Esteel
            If FillWConcrete Then .Beam.A += B2
            If FillWConcrete Then .Beam.A = Math.Round(.Beam.A, 2)

            ' The core inertia is removed, the pipe part is reduced by R, and the core is added
            ' back unreduced.
            .Beam.rX = Math.Round(Radius_Gyration((.Beam.Ixx - CB.Ixx) * R + CB.Ixx, .Beam.A), GeneralInfo.RoundDX)
            .Beam.rY = Math.Round(Radius_Gyration((.Beam.Iyy - CB.Iyy) * R + CB.Iyy, .Beam.A), GeneralInfo.RoundDX)
            .Beam.Zxx = Math.Round((PipeZ(D1, T1, GeneralInfo.RoundDX) * R + CB.Zxx), GeneralInfo.RoundSX)
            .Beam.Zyy = Math.Round(PipeZ(D1, T1, GeneralInfo.RoundDX) * R + CB.Zyy, GeneralInfo.RoundSX)
            ' J is rounded to one more decimal than RoundIX.
            .Beam.J = PipeJ(D1, T1, GeneralInfo.RoundIX + 1) * R + CB.J
            .Beam.Cw = 1.0 + CB.Cw
            .Beam.W = .Beam.A / 144 * 490
            ' This variant multiplies weight only by UnitConvert(1).W and does not call
            ' ModifyUnits_SteelBeam.
            If DesignSections(nDesignSection).MyInfo.UnitSystem >= 2 Then
                .Beam.W = .Beam.W * UnitConvert(1).W
                .Beam.W = Math.Round(.Beam.W, UnitConvert(1).rW)
            End If

            UpdateSoldierPileForm(.Beam)

        End With
    End Sub
    ''' <summary>
    ''' Accepts PM or CHS designations (read as millimetres) and PP designations, optionally
    ''' followed by + and a second section that is used as a core beam.
    ''' </summary>
    Private Sub PipeSectionEnter(ByVal PipeDesignation As String, ByVal FillConcB As Boolean)
        Dim EC As String
        Dim Pname As String = vbCrLf
        Dim Temp As SteelBeam
        Dim S1 As String = PipeDesignation.ToUpper
        Dim S2 As String, Word() As String
        'providing a cr_lf at the end is needed for correct string conversions
        S1 = S1.TrimEnd(" ")
        ' The appended vbCrLf is the end delimiter for reading the thickness, and it guarantees S1
        ' has at least two characters for the prefix read below.
        S1 = S1 & vbCrLf
        'providing a cr_lf at the end is needed for correct string conversions
        Dim MyIndex As Integer, L As Integer
        Dim Lstr As Integer = S1.Length
        Dim D1 As Double, T1 As Double
        EC = S1(0) & S1(1)
        'get the dimensions of the pipe as D1 & T1
        'PM200X20
        Dim S22 As String
        Dim CompTF As Boolean = False, MyindexC As Integer = -1
        ' The + is located in the original designation, while Lstr counts the trimmed text plus
        ' vbCrLf. For PM200X20+PP100X10, + sits at 8 and Lstr is 19, so S22 starts at 9 with
        ' length 8: PP100X10.
        MyindexC = PipeDesignation.IndexOf("+")
        ' The + must not be the first character and must leave room for a second designation after
        ' it.
        If MyindexC > 0 And MyindexC < Lstr - 4 Then
            S22 = PipeDesignation.Substring(MyindexC + 1, Lstr - 1 - MyindexC - 2)
            Try
                S2 = S1(MyindexC + 1) & S1(MyindexC + 2)
                CompTF = True
            Catch ex As Exception
                CompTF = False
            End Try
            ' A pipe core is parsed by the three-argument overload into Temp; any other name is
            ' looked up in the steel member database. Either failure clears CompTF, so the section
            ' is treated as a plain pipe.
            If StrComp(S2, "PM", vbTextCompare) = 0 Or StrComp(S2, "PP", vbTextCompare) = 0 Then
                S22 = S1.Substring(MyindexC + 1, Lstr - 1 - MyindexC - 1)
                Try
                    PipeSectionEnter(S22, False, Temp)
                Catch ex As Exception
                    CompTF = False
                End Try

            Else
                Try
                    GetSteelBeamFromDataBaseNew(S22, Temp, ReadMetricSteelMemberDatabase, GeneralInfo.UnitSystem, True)
                    CompTF = True
                Catch ex As Exception
                    CompTF = False
                End Try
            End If
        End If
        ' In a composite, the thickness is read up to the + instead of the line end.
        If CompTF Then Pname = "+"
        If StrComp(EC, "PM", vbTextCompare) = 0 Or S1.StartsWith("CHS") Then
            MyIndex = 2
            ' CHS has a three-letter prefix, so the diameter starts at index 3 instead of 2.
            If S1.StartsWith("CHS") Then MyIndex = 3
            EC = GetTextToChar(S1, MyIndex, Lstr, "X", 1)
            Try
                D1 = CDbl(EC)
            Catch ex As Exception
                ' Any parse failure jumps to SetSection, which records the designation but leaves
                ' every property as it was.
                GoTo SetSection
            End Try
            ' Skips past the diameter text and the X delimiter.
            MyIndex += EC.Length + 1
            EC = GetTextToChar(S1, MyIndex, Lstr, Pname, 1)
            Try
                T1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try
            ' A wall thicker than half the diameter is rejected.
            If T1 > D1 / 2 Then GoTo SetSection

            'Convert to imperial
            If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then
                ' Unit system 1 divides millimetres by 25.4, so PM200X20 gives D1 ≈ 7.874 and T1 ≈
                ' 0.787. Other systems divide by 10, then rescale by the Dx ratio.
                D1 = D1 / 25.4
                T1 = T1 / 25.4
            Else
                D1 = D1 / 10.0 * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
                T1 = T1 / 10.0 * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
            End If
        ElseIf StrComp(EC, "PP", vbTextCompare) = 0 Then
            MyIndex = 2
            EC = GetTextToChar(S1, MyIndex, Lstr, "X", 1)
            Try
                D1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try

            MyIndex += EC.Length + 1
            EC = GetTextToChar(S1, MyIndex, Lstr, Pname, 1)
            Try
                T1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try
            If T1 > D1 / 2 Then GoTo SetSection

            ' PP values are converted only for unit systems above 1, and they use UnitConvert(0)
            ' as the base.
            If DesignSections(nDesignSection).MyInfo.UnitSystem > 1 Then
                D1 = D1 * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
                T1 = T1 * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
            End If

        Else
            GoTo SetSection

        End If

        ' Read outside any Try, so non-numeric text throws before any property update.
        Dim ConcEffect As Double = CDbl(TXT_ConcIeffect.Text)
        If CompTF = False Then
            UpdateMyPipeProp(D1, T1, MyW1(nLST).FillWConcrete, ConcEffect)
        Else
            ' A composite always forces FillWConcrete to True on the entry, and that value is
            ' stored.
            MyW1(nLST).FillWConcrete = True
            UpdateMyPipePropWCoreBeam(D1, T1, MyW1(nLST).FillWConcrete, Temp)
        End If
        ' Beam.Name keeps the designation exactly as typed, not the upper-cased S1.
        MyW1(nLST).Beam.Name = PipeDesignation

        Dim UnitSystem As Integer
        UnitSystem = DesignSections(nDesignSection).MyInfo.UnitSystem

        ' Fmax is 0.9·A·Fy and Fall is 0.6·A·Fy, converted by ConvAE·ConvE and rounded to one
        ' decimal. Example: A 10, Fy 50 and both factors 1 give 450 and 300.
        MyW1(nLST).Beam.Fmax = Math.Round(0.9 * MyW1(nLST).Beam.A * MyW1(nLST).Beam.Fy * GeneralInfo.ConvAE * GeneralInfo.ConvE, 1)
        MyW1(nLST).Beam.Fall = Math.Round(0.6 * MyW1(nLST).Beam.A * MyW1(nLST).Beam.Fy * GeneralInfo.ConvAE * GeneralInfo.ConvE, 1)

        UpdateSoldierPileForm(MyW1(nLST).Beam)

SetSection:
        ' Reached on success and on every parse failure, so Section is always updated.
        MyW1(nLST).Beam.Section = PipeDesignation
    End Sub
    'IPE WITH CONC BEAM
    Private Sub PipeSectionEnter(ByVal PipeDesignation As String, ByVal FillConcB As Boolean, ByRef SB As SteelBeam)
        Dim EC As String
        Dim Pname As String = vbCrLf
        Dim S1 As String = PipeDesignation.ToUpper
        Dim S2 As String, Word() As String

        'providing a cr_lf at the end is needed for correct string conversions
        S1 = S1.TrimEnd(" ")
        S1 = S1 & vbCrLf
        'providing a cr_lf at the end is needed for correct string conversions
        Dim MyIndex As Integer, L As Integer
        Dim Lstr As Integer = S1.Length
        Dim D1 As Double, T1 As Double
        EC = S1(0) & S1(1)
        'get the dimensions of the pipe as D1 & T1
        'PM200X20
        Dim S22 As String
        Dim CompTF As Boolean = False, MyindexC As Integer = -1
        MyindexC = S1.IndexOf("+")
        If MyindexC > 0 And MyindexC < Lstr - 4 Then
            S22 = S1.Substring(MyindexC + 1, Lstr - 1)
            Try
                S2 = S1(MyindexC + 1) & S1(MyindexC + 2)
                CompTF = True
            Catch ex As Exception
                CompTF = False
            End Try
            If StrComp(S2, "PM", vbTextCompare) = 0 Or StrComp(S2, "PP", vbTextCompare) = 0 Then
            Else
            End If
        End If
        If StrComp(EC, "PM", vbTextCompare) = 0 Or S1.StartsWith("CHS") Then
            MyIndex = 2
            If S1.StartsWith("CHS") Then MyIndex = 3
            EC = GetTextToChar(S1, MyIndex, Lstr, "X", 1)
            Try
                D1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try
            MyIndex += EC.Length + 1
            EC = GetTextToChar(S1, MyIndex, Lstr, Pname, 1)
            Try
                T1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try
            If T1 > D1 / 2 Then GoTo SetSection

            'Convert to imperial
            If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then
                D1 = D1 / 25.4
                T1 = T1 / 25.4
            Else
                D1 = D1 / 10.0 * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
                T1 = T1 / 10.0 * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
            End If
        ElseIf StrComp(EC, "PP", vbTextCompare) = 0 Then
            MyIndex = 2
            EC = GetTextToChar(S1, MyIndex, Lstr, "X", 1)
            Try
                D1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try

            MyIndex += EC.Length + 1
            EC = GetTextToChar(S1, MyIndex, Lstr, Pname, 1)
            Try
                T1 = CDbl(EC)
            Catch ex As Exception
                GoTo SetSection
            End Try
            If T1 > D1 / 2 Then GoTo SetSection

            If DesignSections(nDesignSection).MyInfo.UnitSystem > 1 Then
                D1 = D1 * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
                T1 = T1 * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
            End If

        Else
            GoTo SetSection

        End If

        ' Uses the stored ConcreteEffectI instead of the TXT_ConcIeffect text box.
        UpdateMyPipeProp(D1, T1, FillConcB, MyW1(nLST).ConcreteEffectI)
        SB = MyW1(nLST).Beam
        UpdateSoldierPileForm(SB)

SetSection:
        ' After a parse failure only Section is set on SB; all other fields stay as passed in.
        SB.Section = PipeDesignation
    End Sub

#Region "Material Properties"

    'CONCREATE
    Private Sub CBX_ConcMat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_ConcMat.SelectedIndexChanged
        Dim i As Integer = CBX_ConcMat.SelectedIndex
        ' SelectedIndex maps directly into the Concrete table; -1 means nothing is selected.
        If i < 0 Then Exit Sub

        ' Only refreshes the display. The SelectedValueChanged handler is the one that stores the
        ' choice on the entry.
        Me.CBX_Fc.Text = Concrete(i).Fc
        Me.TXT_gConc.Text = Math.Round(Concrete(i).g, 3)
        Me.TXT_FcTP.Text = Concrete(i).FcTP
        Me.TXT_Econc.Text = Math.Round(Concrete(i).E, 3)
    End Sub
    Private Sub CBX_RebarMat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_RebarMat.SelectedIndexChanged
        Dim i As Integer = CBX_RebarMat.SelectedIndex
        If i < 0 Then Exit Sub
        ' The first Ft value of the chosen rebar steel is shown.
        CBX_fyRebar.Text = RebarSteel(i).Ft(0)
    End Sub
    ' Steel
    Private Sub CBX_SteelMat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_SteelMat.SelectedIndexChanged
        Dim i As Integer = CBX_SteelMat.SelectedIndex
        If i < 0 Then Exit Sub
        CBX_FySteel.Text = Steel(i).Ft(0)
        Me.TXT_Esteel.Text = Steel(i).E
        Me.TXT_gSteel.Text = Steel(i).g
    End Sub
    'CONCREATE
    Private Sub CBX_ConcMat_SelectedVALUEChanged(sender As Object, e As EventArgs) Handles CBX_ConcMat.SelectedValueChanged
        Dim i As Integer = CBX_ConcMat.SelectedIndex
        Dim J As Integer
        If i < 0 Then Exit Sub
        ' The material is stored on the entry selected in LST, not through nLST.
        J = Me.LST.SelectedIndex
        ' Econc is rounded to three decimals here, but UpdateMyPipeProp reloads the unrounded E
        ' from ConcMatIndex.
        MyW1(J).Econc = Math.Round(Concrete(i).E, 3)
        MyW1(J).ConcMatIndex = i
        Me.CBX_Fc.Text = Concrete(i).Fc
        Me.TXT_gConc.Text = Math.Round(Concrete(i).g, 3)
        Me.TXT_FcTP.Text = Concrete(i).FcTP
        Me.TXT_Econc.Text = Math.Round(Concrete(i).E, 3)
    End Sub
    Private Sub CBX_RebarMat_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBX_RebarMat.SelectedValueChanged
        Dim i As Integer = CBX_RebarMat.SelectedIndex
        Dim J As Integer
        If i < 0 Then Exit Sub
        J = Me.LST.SelectedIndex

        MyW1(J).ConcSteelIndex = i
        Me.CBX_fyRebar.Text = RebarSteel(i).Ft(0)
    End Sub
    Private Sub CBX_SteelMat_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBX_SteelMat.SelectedValueChanged
        Dim i As Integer = CBX_SteelMat.SelectedIndex
        Dim J As Integer
        If i < 0 Then Exit Sub
        J = Me.LST.SelectedIndex

        ' Storing SteelMatIndex is what makes UpdateMyPipeProp read this steel's E.
        MyW1(J).Esteel = Steel(i).E
        MyW1(J).SteelMatIndex = i
        Me.CBX_FySteel.Text = Steel(i).Ft(0)
        Me.TXT_Esteel.Text = Steel(i).E
        Me.TXT_gSteel.Text = Steel(i).g
    End Sub
    ' Timber

    Private Sub CBX_TimberMat_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBX_Timber.SelectedValueChanged
        Dim i As Integer = CBX_Timber.SelectedIndex
        Dim J As Integer, kTimber As Integer
        If i < 0 Then Exit Sub
        J = Me.LST.SelectedIndex

        ' The timber material is stored on the lagging section the entry points to, through
        ' LagIndex_Timber, not on the entry itself.
        kTimber = MyW1(J).LagIndex_Timber
        TimberLaggingSections(kTimber).TimberMat_Index = i
    End Sub


#End Region

    Private Sub CHK_UseThread_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
    End Sub
End Class
