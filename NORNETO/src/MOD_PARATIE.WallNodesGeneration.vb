' Builds text for a wall-analysis input deck: PAR_GEN_WALL_I turns a wall's section data into an
' equivalent moment of inertia per unit wall length, and the other functions return "NODE" and
' "prescribe" lines. PAR_GEN_WALL_I returns a number and also writes a readable calculation trace
' into CalcString1 by reference. That trace is written only while the module-level flag
' OptionIgnoreParatieCommentsB is False. PAR_ADD_NewNODE grows the caller's node array by
' reference, so repeated calls with the same array build one node list without duplicates.
' PAR_ADD_PRESCRIBED reads GeneralInfo for unit conversion and emits one line per run of
' consecutive active stages.
Imports System.Math

Partial Module MOD_PARATIE
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '<OptionITAGS colour="red">


    Function PAR_GEN_WALL_I(ByRef MyW As Wall, ByRef MyU As Integer, ByRef Ewall As Double, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef CalcString1 As String, ByRef tempSpace1 As String) As Double


        ' Computes the wall's bending stiffness as an equivalent inertia referred to Ewall. Each
        ' wall type sets TOTI to E × I × ConvEI, and the result is then divided by Ewall × ConvEL
        ' and by the spacing S. With these defaults, ConvEI × ConvDX² = (144/12⁴) × 144 = 1, so
        ' the squared offset term below needs no extra factor.
        Dim ConvEI As Double = 144.0 / (12.0 ^ 4) ' = .006944
        Dim ConvE As Double = 144.0
        Dim ConvDX As Double = 12.0

        ' TOTI accumulates the E × I × ConvEI product for the chosen wall type, and TOTIOFF holds
        ' only the pile-offset contribution that is added to it.
        Dim TOTI As Double = 0.0
        Dim TOTIOFF As Double = 0.0 'part of PilePierInneto diaphragm wall and Secant Wall calcs

        Dim BETA As Double
        Dim Dfi As Double
        Dim BFI As Double
        Dim AngRAD As Double
        Dim Estring As String
        Dim Istring As String

        ' Multiplier of 1 or 2 applied to flange width and Ixx before they are passed to
        ' Ieff_SecantWall, so a double channel counts both sections.
        Dim nsz As Double = 1.0
        Dim strUnitE As String
        Dim strUnitI As String

        If MyU = 2 Then
            ConvEI = 0.00001
            ConvDX = 100
            ConvE = 1000.0
        End If
        ' For MyU of 2 and above the factors come from MyI: ConvEI = ConvEL × ConvDX⁴ rounded to
        ' 15 decimals, ConvE is taken as is, and ConvDX becomes the reciprocal of MyI.ConvDX.
        If MyU >= 2 Then
            ConvEI = Math.Round(MyI.ConvEL * (MyI.ConvDX) ^ 4, 15)
            ConvE = MyI.ConvE
            ConvDX = 1 / MyI.ConvDX
        End If

        ' Unit labels carry a leading space so they can be appended directly to the rounded
        ' numbers in Estring and Istring.
        strUnitE = " " & MyI.UnitE
        strUnitI = " " & MyI.UnitI

        Select Case MyW.WallType
            Case 0 ' H-PILE WALL

                If (OptionIgnoreParatieCommentsB = False) Then
                    CalcString1 = "*Calculate equivalent Soldier Pile Ixx, "
                End If

                ' Without reinforcement the soldier pile is the steel section alone, so TOTI = Ixx
                ' × Esteel × ConvEI.
                If MyW.UseReinforcement = False Then
                    ' STEEL BEAM
                    If (OptionIgnoreParatieCommentsB = False) Then
                        CalcString1 = CalcString1 & "* with Steel Beam." & vbCrLf
                    End If
                    Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                    Istring = CStr(Math.Round(MyW.Beam.Ixx, 3)) & strUnitI
                    TOTI = MyW.Beam.Ixx * MyW.Esteel * ConvEI

                    ' DOUBLE CHANNEL
                    If MyW.Beam.IsChannel And MyW.UseDoubleChannel Then
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Wall uses two channels wall Ixx = 2 x Beam Ixx " & Istring & vbCrLf
                        End If
                        Istring = CStr(Math.Round(MyW.Beam.Ixx * 2, 3)) & strUnitI
                        ' Both stiffness and reported Ixx double for two channels. Istring is
                        ' printed before it is replaced, so the trace line above shows the
                        ' single-beam Ixx.
                        TOTI = TOTI * 2.0
                    End If

                    ' PILE OFFSET?
                    If MyW.UsePileOffset And MyW.PileOffsetRigidBehavior Then
                        ' Parallel-axis term, scaled by the effectiveness percentage: factor% × A
                        ' × E × ConvEI × (offset × ConvDX / 2)². Example with default units:
                        ' factor 50, A 10, Esteel 29000, offset 2 gives (2 × 12 / 2)² = 144.
                        ' Because ConvEI × 144 = 1, TOTIOFF = 0.5 × 10 × 29000 = 145000. The term
                        ' applies only when both UsePileOffset and PileOffsetRigidBehavior are
                        ' True.
                        TOTIOFF = (MyW.PileOffsetStiffnessFactor / 100.0) * MyW.Beam.A * MyW.Esteel * ConvEI * ((MyW.PileOffset * ConvDX / 2) ^ 2)
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Wall stiffness increased due to one pile offset according + (% effectiveness) * [Area * (Offset/2)^2] x Esteel = " & Math.Round(TOTIOFF, 4) & vbCrLf
                            CalcString1 = CalcString1 & "* Wall stiffness increase= " & MyW.PileOffsetStiffnessFactor & "% * " & Math.Round(MyW.Beam.A, 5) & " " & MyI.UnitA &
                            " *(0.5 " & Math.Round(MyW.PileOffset, 5) & " " & MyI.UnitL & " * " & ConvDX & ")^2 *" & MyW.Esteel & " * " & ConvEI & "=" & Math.Round(TOTIOFF, 4) & vbCrLf
                        End If
                        TOTI = TOTI + TOTIOFF
                        ' The reported Ixx becomes the equivalent inertia including the offset,
                        ' obtained by dividing the total back by E × ConvEI. It is rounded to 8
                        ' decimals and carries no unit label.
                        Istring = CStr(Math.Round(TOTI / (MyW.Esteel * ConvEI), 8))
                    End If
                Else
                    ' Reinforced and plain concrete piles compute TOTI identically as Econc ×
                    ' Diaphragm(0).Ixx; only the trace text differs. Diaphragm must hold an
                    ' element 0.
                    If MyW.UsePlainConcrete = False Then
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Concrete & Reinforcement." & vbCrLf
                        End If

                        Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                        Istring = CStr(Math.Round((MyW.Diaphragm(0).Ixx), 3)) & strUnitI
                        TOTI = MyW.Econc * MyW.Diaphragm(0).Ixx * ConvEI
                    Else
                        CalcString1 = CalcString1 & "* with Plain Concrete." & vbCrLf
                        Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Diaphragm(0).Ixx, 3)) & strUnitI
                        TOTI = MyW.Econc * MyW.Diaphragm(0).Ixx * ConvEI
                    End If

                    ' PILE OFFSET?
                    If MyW.UsePileOffset And MyW.PileOffsetRigidBehavior Then
                        ' Same offset rule as the steel case, using the concrete section area and
                        ' Econc instead of the beam area and Esteel.
                        TOTIOFF = (MyW.PileOffsetStiffnessFactor / 100.0) * MyW.Diaphragm(0).A * MyW.Econc * ConvEI * ((MyW.PileOffset * ConvDX / 2) ^ 2)
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Wall stiffness increased due to one pile offset according + (% effectiveness) * [Area * (Offset/2)^2] x Econc = " & Math.Round(TOTIOFF, 4) & vbCrLf
                            CalcString1 = CalcString1 & "* Wall stiffness increase= " & MyW.PileOffsetStiffnessFactor & "% * " & Math.Round(MyW.Diaphragm(0).A, 5) & " " & MyI.UnitA &
                            " *(0.5 " & Math.Round(MyW.PileOffset, 5) & " " & MyI.UnitL & " * " & ConvDX & ")^2 *" & MyW.Econc & " * " & ConvEI & "=" & Math.Round(TOTIOFF, 4) & vbCrLf
                        End If
                        TOTI = TOTI + TOTIOFF
                        Istring = CStr(Math.Round(TOTI / (MyW.Econc * ConvEI), 8))
                    End If
                End If

            Case 1 ' SHEET PILE
                If (OptionIgnoreParatieCommentsB = False) Then
                    CalcString1 = "*Calculate equivalent Steel Sheet Pile Ixx. x Wall Spacing " & vbCrLf
                End If
                Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                Istring = CStr(Math.Round(MyW.Sheet.Ixx, 5)) & " " & MyI.UnitI & "/" & MyI.UnitL & " x " & MyW.S & " " & MyI.UnitL & " = " & CStr(Math.Round(MyW.Sheet.Ixx * MyW.S, 3)) & strUnitI
                ' Sheet.Ixx is multiplied by the spacing S here, and the final division by S
                ' brings the value back to per unit wall length.
                TOTI = MyW.Sheet.Ixx * MyW.Esteel * MyW.S * ConvEI


            ' The two UseReinforcement blocks below exclude each other, so exactly one of them
            ' sets TOTI. This wall type adds no pile-offset term.
            Case 2 ' CIP SECANT PILE

                If (OptionIgnoreParatieCommentsB = False) Then
                    CalcString1 = "*Calculate equivalent Secant Pile Ixx, "
                End If

                If MyW.UseReinforcement = False Then  'SIZED WALL...only BEAM I
                    'pipe sections
                    If MyW.Beam.IsPipe = False Then
                        ' STEEL BEAM
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Steel Beam. Calculate Effective Ixx." & vbCrLf
                            CalcString1 = CalcString1 & "* Concrete assumed effective at: " & Math.Round(MyW.ConcreteEffectI, 3) & "%" & vbCrLf
                        End If

                        BFI = 0.0
                        ' Dfi is the beam depth scaled by MyI.ConvDX. When it is smaller than W,
                        ' BFI = sin(acos(Dfi/W)) × W = √(W² − Dfi²), the half chord of a circle of
                        ' radius W, scaled by ConvLD. Example: Dfi 0.6 and W 1.2 give 60°, sin
                        ' 0.866, so BFI = 1.039 × ConvLD. Otherwise Acos is never reached and the
                        ' concrete gets zero width.
                        Dfi = MyW.Beam.D * MyI.ConvDX
                        If Dfi < MyW.W Then 'Dsteel.d is less than the pile radius  MyW.D/2
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Considers effective Depth of steel beam= " & Math.Round(MyW.Beam.D, 3) & " " & MyI.UnitD & vbCrLf
                            End If
                            AngRAD = Acos(Dfi / MyW.W) 'radians
                            ' HALF OF THE OPENING EXISTS TO EACH FLANGE
                            BFI = Sin(AngRAD) * MyW.W * MyI.ConvLD
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Flange intesects pile diam. at angle of " & Math.Round(AngRAD * 180.0 / Math.PI, 3) & " deg" & vbCrLf
                                CalcString1 = CalcString1 & "* Effective width for concrete  " & Math.Round(BFI, 3) & " " & MyI.UnitD & vbCrLf
                            End If
                        Else
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Concrete Ignored in stiffness calculations, steel flange lies outside concrete." & vbCrLf
                            End If
                            BFI = 0.0
                        End If

                        Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                        Dim MomentoMaxSecant As Double
                        ' The larger absolute end moment is used only in the trace text; any
                        ' exception while reading the moments falls back to 0.
                        Try
                            MomentoMaxSecant = Math.Max(Math.Abs(MyW.MmaxN), Math.Abs(MyW.MmaxP))
                        Catch ex As Exception
                            MomentoMaxSecant = 0.0
                        End Try
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Equivalent Stiffness uses Moment equal to Mmax=" & Math.Round(MomentoMaxSecant, 3) & GeneralInfo.UnitM & vbCrLf
                        End If
                        ' Only bf and Ixx are scaled by nsz; the area A and web thickness tw are
                        ' passed to Ieff_SecantWall unscaled.
                        nsz = 1.0 'PER SINGOLO CHANNEL
                        If MyW.Beam.IsChannel And MyW.UseDoubleChannel Then   'per double channel
                            Istring = CStr(Math.Round(MyW.Beam.Ixx * 2, 3)) & strUnitI
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Wall uses two channels wall Ixx = 2 x Beam Ixx " & Istring & vbCrLf
                            End If
                            nsz = 2.0
                        End If
                        ' BETA is the effective inertia returned by Ieff_SecantWall for the given
                        ' concrete width BFI. It is multiplied by Esteel, so the concrete share is
                        ' carried inside BETA.
                        BETA = Ieff_SecantWall(BFI, MyW.Beam.D, MyW.Beam.tf, MyW.Beam.bf * nsz, MyW.Beam.Ixx * nsz, MyW.Beam.A, MyW.Beam.tw, MyW.Beam.E, MyW.Econc, MyW.Fc, 0, MyU, MyW.ConcreteEffectI)
                        Istring = CStr(Math.Round(BETA, 3)) & strUnitI
                        TOTI = MyW.Esteel * BETA * ConvEI
                    Else   'pipe section / use only pipe Ixx
                        ' A pipe uses its own Ixx alone, and no concrete contribution is added.
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Steel Pipe, use only pipe Ixx." & vbCrLf
                        End If
                        Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Beam.Ixx, 3)) & strUnitI
                        TOTI = MyW.Beam.Ixx * MyW.Esteel * ConvEI
                    End If
                End If

                ' CONCRETE STIFFNESS
                If MyW.UseReinforcement Then
                    ' A reinforced wall replaces the steel-based result entirely with Econc ×
                    ' Diaphragm(0).Ixx.
                    If MyW.UsePlainConcrete = False Then
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Concrete & Reinforcement." & vbCrLf
                        End If
                        Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Diaphragm(0).Ixx, 3)) & strUnitI
                        TOTI = MyW.Econc * MyW.Diaphragm(0).Ixx * ConvEI
                    Else
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Plain Concrete." & vbCrLf
                        End If
                        Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Diaphragm(0).Ixx, 3)) & strUnitI
                        TOTI = MyW.Econc * MyW.Diaphragm(0).Ixx * ConvEI
                    End If
                End If

            ' Works like the CIP case, with three differences: the concrete width is capped at the
            ' flange width, pile offset is applied in both the sized and reinforced branches, and
            ' the pipe trace text mentions concrete effectiveness.
            Case 3 ' DSM SECANT PILE

                If (OptionIgnoreParatieCommentsB = False) Then
                    CalcString1 = "*Calculate equivalent Secant Pile Ixx, "
                End If

                BFI = MyW.S
                Dfi = MyW.Beam.bf + 2 * MyW.Beam.D
                BFI = Min(BFI, Dfi)

                ' SIZED WALL
                If MyW.UseReinforcement = False Then  'SIZED WALL...only BEAM I
                    'pipe sections
                    If MyW.Beam.IsPipe = False Then
                        ' STEEL BEAM
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Steel Beam. Calculate Effective Ixx." & vbCrLf
                        End If

                        Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Steel Beam. Calculate Effective Ixx." & vbCrLf
                        End If
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Concrete assumed effective at: " & Math.Round(MyW.ConcreteEffectI, 3) & "%" & vbCrLf
                        End If

                        BFI = 0.0
                        Dfi = MyW.Beam.D * MyI.ConvDX
                        If Dfi < MyW.W Then 'Dsteel.d is less than the pile radius  MyW.D/2
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Considers effective Depth of steel beam= " & Math.Round(MyW.Beam.D, 3) & " " & MyI.UnitD & vbCrLf
                            End If
                            AngRAD = Acos(Dfi / MyW.W) 'radians
                            ' HALF OF THE OPENING EXISTS TO EACH FLANGE
                            BFI = Sin(AngRAD) * MyW.W * MyI.ConvLD
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Flange intesects pile diam. at angle of " & Math.Round(AngRAD * 180.0 / Math.PI, 3) & " deg" & vbCrLf
                                CalcString1 = CalcString1 & "* Effective width for concrete = min(" & Math.Round(BFI, 3) & ",bf= " & Math.Round(MyW.Beam.bf, 3) & ") " & MyI.UnitD & vbCrLf
                            End If
                            ' The effective concrete width never exceeds the flange width.
                            ' Example: a half chord of 1.039 with bf 0.3 gives BFI = 0.3.
                            BFI = Min(MyW.Beam.bf, BFI)
                        Else
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Concrete Ignored in stiffness calculations, steel flange lies outside concrete." & vbCrLf
                            End If
                            BFI = 0.0
                        End If

                        nsz = 1.0 'PER SINGOLO CHANNEL
                        If MyW.Beam.IsChannel And MyW.UseDoubleChannel Then   'per double channel
                            Istring = CStr(Math.Round(MyW.Beam.Ixx * 2, 3)) & strUnitI
                            If (OptionIgnoreParatieCommentsB = False) Then
                                CalcString1 = CalcString1 & "* Wall uses two channels wall Ixx = 2 x Beam Ixx " & Istring & vbCrLf
                            End If
                            nsz = 2.0
                        End If

                        BETA = Ieff_SecantWall(BFI, MyW.Beam.D, MyW.Beam.tf, MyW.Beam.bf * nsz, MyW.Beam.Ixx * nsz, MyW.Beam.A, MyW.Beam.tw, MyW.Beam.E, MyW.Econc, MyW.Fc, 0, MyU, MyW.ConcreteEffectI)
                        Istring = CStr(Math.Round(BETA, 3)) & strUnitI
                        TOTI = MyW.Esteel * BETA * ConvEI
                    Else   'pipe section
                        ' STEEL BEAM
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Steel Pipe, use pipe Ixx and concrete effective at: " & Math.Round(MyW.ConcreteEffectI, 3) & "%" & vbCrLf
                        End If
                        Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Beam.Ixx, 3)) & strUnitI
                        TOTI = MyW.Beam.Ixx * MyW.Esteel * ConvEI
                    End If

                    ' PILE OFFSET?
                    If MyW.UsePileOffset And MyW.PileOffsetRigidBehavior Then
                        ' For the sized wall the offset term uses the beam area and Esteel,
                        ' whether the section is a beam or a pipe.
                        TOTIOFF = (MyW.PileOffsetStiffnessFactor / 100.0) * MyW.Beam.A * MyW.Esteel * ConvEI * ((MyW.PileOffset * ConvDX / 2) ^ 2)
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Wall stiffness increased due to one pile offset according + (% effectiveness) * [Area * (Offset/2)^2] x Esteel = " & Math.Round(TOTIOFF, 4) & vbCrLf
                            CalcString1 = CalcString1 & "* Wall stiffness increase= " & MyW.PileOffsetStiffnessFactor & "% * " & Math.Round(MyW.Beam.A, 5) & " " & MyI.UnitA &
                             " *(0.5 " & Math.Round(MyW.PileOffset, 5) & " " & MyI.UnitL & " * " & ConvDX & ")^2 *" & MyW.Esteel & " * " & ConvEI & "=" & Math.Round(TOTIOFF, 4) & vbCrLf
                        End If
                        TOTI = TOTI + TOTIOFF
                        Istring = CStr(Math.Round(TOTI / (MyW.Esteel * ConvEI), 8))
                    End If
                End If

                ' UNSIZED WALL
                If MyW.UseReinforcement Then
                    If MyW.UsePlainConcrete = False Then
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Concrete & Reinforcement." & vbCrLf
                        End If
                        Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Diaphragm(0).Ixx, 3)) & strUnitI
                        TOTI = MyW.Econc * MyW.Diaphragm(0).Ixx * ConvEI
                    Else
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* with Plain Concrete." & vbCrLf
                        End If
                        Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                        Istring = CStr(Math.Round(MyW.Diaphragm(0).Ixx, 3)) & strUnitI
                        TOTI = MyW.Econc * MyW.Diaphragm(0).Ixx * ConvEI
                    End If

                    ' PILE OFFSET?
                    If MyW.UsePileOffset And MyW.PileOffsetRigidBehavior Then
                        ' The reinforced wall's offset term uses the diaphragm area and Econc,
                        ' matching the modulus used for TOTI above.
                        TOTIOFF = (MyW.PileOffsetStiffnessFactor / 100.0) * MyW.Diaphragm(0).A * MyW.Econc * ConvEI * ((MyW.PileOffset * ConvDX / 2) ^ 2)
                        If (OptionIgnoreParatieCommentsB = False) Then
                            CalcString1 = CalcString1 & "* Wall stiffness increased due to one pile offset according + (% effectiveness) * [Area * (Offset/2)^2] x Econc = " & Math.Round(TOTIOFF, 4) & vbCrLf
                            CalcString1 = CalcString1 & "* Wall stiffness increase= " & MyW.PileOffsetStiffnessFactor & "% * " & Math.Round(MyW.Diaphragm(0).A, 5) & " " & MyI.UnitA &
                            " *(0.5 " & Math.Round(MyW.PileOffset, 5) & " " & MyI.UnitL & " * " & ConvDX & ")^2 *" & MyW.Econc & " * " & ConvEI & "=" & Math.Round(TOTIOFF, 4) & vbCrLf
                        End If
                        TOTI = TOTI + TOTIOFF
                        Istring = CStr(Math.Round(TOTI / (MyW.Econc * ConvEI), 8))
                    End If
                End If


            Case 4 ' DSM  DIAPHRAGM
                If (OptionIgnoreParatieCommentsB = False) Then
                    CalcString1 = "*Calculate equivalent Diaphragm Wall Ixx, " & vbCrLf
                End If
                Estring = CStr(Math.Round(MyW.Econc, 3)) & strUnitE
                Istring = CStr(Math.Round(MyW.Diaphragm(0).Ixx, 3)) & strUnitI
                ' A diaphragm wall is plain concrete stiffness: Diaphragm(0).Ixx × Econc.
                TOTI = MyW.Diaphragm(0).Ixx * MyW.Econc * ConvEI

            Case 5 ' SPTC
                If (OptionIgnoreParatieCommentsB = False) Then
                    CalcString1 = "*Calculate equivalent SPTC Wall Ixx, " & vbCrLf
                    CalcString1 = CalcString1 & "* Concrete assumed effective at: " & Math.Round(MyW.ConcreteEffectI, 3) & "%" & vbCrLf
                End If
                Estring = CStr(Math.Round(MyW.Esteel, 3)) & strUnitE
                Istring = CStr(Math.Round(MyW.Beam.Ixx, 3)) & strUnitI
                ' Overwrites Diaphragm(0) depth, width and area on the caller's wall through ByRef
                ' MyW, so later code that reads these fields sees the values set here.
                MyW.Diaphragm(0).D = MyW.W * MyI.ConvLD
                MyW.Diaphragm(0).bf = MyW.S * MyI.ConvLD
                ' The TOTI that follows adds steel Ixx × Esteel to a rectangle bf × D³/12, reduced
                ' by ConcreteEffectI percent and multiplied by Econc, and scales the sum by
                ' ConvEI. Example: 50%, bf 1, D 0.6 gives 0.216/12 = 0.018, halved to 0.009.
                MyW.Diaphragm(0).A = MyW.Diaphragm(0).D * MyW.Diaphragm(0).bf
                ' L'etto from SPTC report
                TOTI = ConvEI * (MyW.Beam.Ixx * MyW.Esteel + MyW.ConcreteEffectI / 100.0 * (MyW.Diaphragm(0).bf * (MyW.Diaphragm(0).D ^ 3) / 12.0) * MyW.Econc)

            Case 6 ' PRACTICAL DIAPHRAGM

            Case 7 ' GEOJET

        End Select

        ' Dividing by Ewall × ConvEL yields an inertia that, paired with Ewall, reproduces the
        ' computed stiffness. A zero Ewall or S gives Infinity or NaN, because Double division
        ' does not raise an exception.
        TOTI = TOTI / (Ewall * MyI.ConvEL)

        ' RECALL THAT NOW EI MUST BE "PER WALL"
        TOTI = TOTI / MyW.S

        ' tempSpace1 is prefixed to the whole trace and to each summary line, which indents the
        ' block in the output deck.
        If (OptionIgnoreParatieCommentsB = False) Then
            CalcString1 = tempSpace1 & CalcString1
            CalcString1 = CalcString1 & tempSpace1 & "* Ewall= " & Estring & ", Stiffness Ixx= " & Istring & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "* Iequivalent= Ewall x Ixx x ConvEI / (Estandard x ConvEL x Wall Spacing) => " & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "* Iequivalent= " & Estring & " x " & Istring & " x " & CStr(ConvEI) & "/ (" & CStr(Math.Round(Ewall, 3)) & " x " & MyI.ConvEL & " x " & MyW.S & ")= " & Math.Round(TOTI, 5)
            CalcString1 = CalcString1 & tempSpace1 & " (" & MyI.UnitL & "^4/" & MyI.UnitL & ")" & vbCrLf
        End If

        Return TOTI
    End Function

    ''' <summary>
    ''' In Visual Basic a Nothing string compares equal to "", so the test passes and the function
    ''' returns a single "*" line.
    ''' </summary>
    Function PAR_GEN_NODES(ByRef SR() As Surcharge, ByRef LP() As LineLoad, ByVal nST As Integer, ByRef PR() As MOD_PrescribedConditions.PrescribedLoad, ByVal Windex As Integer, ByVal Wname As String, ByRef MyW As Wall) As String
        Dim ret As String = Nothing

        Dim n As Integer = -1
        Dim temp As String

        Dim MySRindex() As Integer
        Dim MySRfirstNode() As Double
        Dim UBlp As Integer
        Dim Ubsr As Integer
        Dim i As Integer
        Dim j As Integer

        Dim k As Integer

        Dim nLOAD As Integer

        Dim isMyNode As Boolean
        Dim pr1 As Integer

        If ret = "" Then
            ret = "*" & vbCrLf
        End If


        Return ret
    End Function

    ''' <summary>
    ''' Appends Z to myNZ when it is not already present and returns a "NODE index wall z" line for
    ''' it. It returns Nothing when Z is already in the list.
    ''' </summary>
    Function PAR_ADD_NewNODE(ByRef Z As Double, ByRef myNZ() As Double, ByRef Wname As String) As String
        Dim ret As String = Nothing
        Dim i As Integer
        Dim n As Integer
        Try
            ' GetUpperBound throws when myNZ is Nothing, which sends the first call for an empty
            ' list to the Catch block.
            n = myNZ.GetUpperBound(0)
            Dim Myfound As Boolean = True
            For i = 0 To n
                ' The duplicate check uses exact Double equality, so values that differ only by
                ' rounding count as distinct nodes.
                If myNZ(i) = Z Then
                    Myfound = False
                    GoTo ENDSUB
                End If
            Next i
            ' The new index is the old upper bound plus one. Example: with myNZ = {0, 1.5} and Z =
            ' 3 the result is "NODE 2 name 3", while Z = 1.5 returns Nothing.
            n = n + 1
            ReDim Preserve myNZ(n)
            myNZ(n) = Z
            ' Concatenating the Double Z uses the current culture's number format, including its
            ' decimal separator.
            ret = "NODE " & CStr(n) & " " & Wname & " " & Z & vbCrLf
ENDSUB:
        Catch ex As Exception
            ' Starts the list at index 0 holding only Z, and returns node 0.
            n = 0
            ReDim Preserve myNZ(0)
            myNZ(n) = Z
            ret = "NODE " & CStr(n) & " " & Wname & " " & Z & vbCrLf
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Writes one "prescribe" line per run of consecutive active stages for each prescribed
    ''' condition. Direction 3 is skipped.
    ''' </summary>
    Function PAR_ADD_PRESCRIBED(ByRef PR() As MOD_PrescribedConditions.PrescribedLoad, ByRef Wnames() As String, ByVal MyU As Integer) As String
        Dim ret As String = Nothing
        Dim i As Integer
        Dim n As Integer
        Dim j As Integer
        Dim k As Integer
        Dim [TYPE] As String = Nothing
        Dim H As Double = -1
        Dim StageIN As Integer
        Dim StageFIN As Integer


        Try
            n = PR.GetUpperBound(0)
            ' The stage count is taken from PR(0) and used for every entry, so each entry's
            ' IsActive array must be at least that long.
            k = PR(0).IsActive.GetUpperBound(0)

            For i = 0 To n
                'SKIP ALL MOMENTS
                If PR(i).iDIR = 3 Then GoTo NEXTI
                ' Type 0 maps to REL and 1 to ABS; any other Type keeps the text left from the
                ' previous entry.
                Select Case PR(i).Type
                    Case 0
                        [TYPE] = "REL"
                    Case 1
                        [TYPE] = "ABS"
                End Select
                ' H divides the value before output. Direction 1 uses GeneralInfo.ConvLD and
                ' direction 2 uses 1; any other direction keeps H from the previous entry,
                ' starting at -1.
                Select Case PR(i).iDIR
                    Case 1
                        H = GeneralInfo.ConvLD
                    Case 2
                        H = 1.0
                End Select
                ' MyU 1 and 2 override the direction-1 divisor with 12 and 100, and other MyU
                ' values keep ConvLD.
                Select Case MyU
                    Case 1
                        Select Case PR(i).iDIR
                            Case 1
                                H = 12.0
                            Case 2
                                H = 1.0
                        End Select
                    Case 2
                        Select Case PR(i).iDIR
                            Case 1
                                H = 100.0
                            Case 2
                                H = 1.0
                        End Select
                End Select

                ' Finds runs of active stages. Example: IsActive {F,T,T,F,T} opens a run at stage
                ' 1 and closes it at 2 when stage 3 is inactive. Stage 4 opens a new run that
                ' closes because it is the last stage. This emits stages "2 3" and "5 5" after the
                ' +1 shift.
                StageIN = -1
                StageFIN = -1
                For j = 0 To k
                    If PR(i).IsActive(j) And StageIN < 0 Then
                        StageIN = j
                    End If
                    If StageIN >= 0 Then
                        If PR(i).IsActive(j) = False Then
                            StageFIN = j - 1
                        End If
                        If PR(i).IsActive(j) = True And j = k Then
                            StageFIN = k
                        End If
                    End If
                    If StageIN >= 0 And StageFIN >= 0 Then
                        ' Line layout: wall name, Z, direction, value/H, REL or ABS, then first
                        ' and last stage, both 1-based.
                        ret = ret & "prescribe " & Wnames(PR(i).WallIndex) & " " & PR(i).Z & " " & PR(i).iDIR & " " & PR(i).VAL / H & " " & [TYPE] & " " & StageIN + 1 & " " & StageFIN + 1 & vbCrLf
                        StageIN = -1
                        StageFIN = -1
                    End If
                Next
NEXTI:
            Next

        Catch ex As Exception

        End Try

        ' Returns Nothing when no line was written. The empty Catch means an exception, such as a
        ' WallIndex outside Wnames, returns only the lines built before it.
        Return ret
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '</OptionITAGS>
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

End Module
