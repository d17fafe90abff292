' Computes the axial force that a tieback of type 0 carries for a given head displacement DX. Its
' fixed length is split into nF segments, and each node gets a limit skin friction from tf_R plus
' a nonlinear friction–displacement law built from the soil's E, v and m. Each outer trial sets a
' displacement at the start of the fixed length. A forward pass then spreads that displacement
' toward the tip, and a backward pass sums friction into a force, repeated until the force
' settles. The trial displacement is then corrected until it plus the free-length elongation
' matches DX. Both functions read the shared Tiebacks array through MyTB.Index and take conversion
' factors from DS.ProjectInfo.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module ModMain

    ''' <summary>
    ''' Returns the converged force, a capped or last-trial force after 100 trials, or 0 when
    ''' MyTB.Type is not 0, because a VB function with no assignment returns its default.
    ''' </summary>
    Public Function Tieback_R(ByVal MyN As Integer, ByVal DX As Double, ByRef MyTB As ModMain.Support, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MYW As Wall, ByVal MyB As Boring, ByVal nF As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double
        Dim b As Integer
        Dim ua As Integer, ub As Integer, uc As Integer

        Dim X(nF) As Double
        Dim Y(nF) As Double
        Dim S(nF) As Double
        Dim R(nF) As Double
        Dim SminBar(nF) As Double
        Dim SmaxBar(nF) As Double
        Dim B0(nF) As Double
        Dim B1(nF) As Double
        Dim Pult(nF) As Double
        Dim K0(nF) As Double
        Dim GMOD(nF) As Double
        Dim G(nF) As Double
        Dim M(nF) As Double
        Dim Eh(nF) As Double
        Dim Sd(nF) As Double
        Dim Sf(nF) As Double, Alfa As Double, Kp As Double, V As Double, Err As Double, ErrTol As Double, Lpullout As Double, L As Double, L2 As Double, L3 As Double, R2 As Double, Ss As Double, Pmax As Double, Pxz As Double, SC As Double, SCB As Double, T As Double, U As Double
        Dim MyS As Soil, MySoil As Soil
        Dim Lfix As Double, LayerId As Integer
        Dim a As Double, Em As Double, FR As Double, Ffr As Double

        a = MyTB.Angle * Pi / 180.0#
        Dim ConvU As Double = 1000.0#
        Dim ConvL As Double = 12.0#

        ' The project factors always replace the 1000 and 12 defaults above.
        ConvL = DS.ProjectInfo.ConvLD
        ConvU = DS.ProjectInfo.ConvC

        If MyTB.Type = 0 Then
            'Compute Load Transfer for all nF sections along fixed length
            X(0) = MyTB.X - MyTB.Lfree * Cos(a)
            ' Node 0 lies one free length back from the head along the tieback inclination; later
            ' nodes continue in the same direction toward the tip.
            Y(0) = MyTB.Z - MyTB.Lfree * Sin(a)

            '// Extract fixed length surface node location -----------------------
            Lfix = MyTB.Lfix / nF
            ' Eh is multiplied by PI wherever friction is summed, so it acts as the diameter in
            ' the perimeter term; every node reuses this one value.
            Eh(0) = Tiebacks(MyTB.Index).Dfix / ConvL

            '// Preprocessing ----------------------------------------
            If UseCustomLineMode Then
                ' In custom line mode the boring is regenerated at this X before each soil and
                ' layer lookup.
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X(0), DS, MyB, MySoils)
            End If
            MyS = SoilAt_XYZ(MyN, X(0), Y(0), MyST, MyB, MYW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
            LayerId = LayerAt_XYZ(MyN, X(0), Y(0), MyST, MyB, MYW, DS, False)
            ' A node outside every layer gets S and K0 of 0 and GMOD of 0, so its G later
            ' evaluates to NaN and is forced to 0.
            If LayerId >= 0 Then
                S(0) = tf_R(MyN, X(0), Y(0), MyTB.Angle, Eh(0), MyST, GWT, MYW, MyB, MyU, MySoils, tempUserCode, DS, False, UseSlopeCodeB)
                ' Shear modulus G = E / (2(1 + v)).
                GMOD(0) = MySoils(MyB.Layers(LayerId)).E / (2 * (1 + MySoils(MyB.Layers(LayerId)).v))
                M(0) = MySoils(MyB.Layers(LayerId)).m
                ' K0 = 2^-m, so for m = 0.5, G equals about 0.707·S when R reaches 0.5·S/GMOD.
                K0(0) = 1 / 2 ^ M(0)

            Else
                S(0) = 0
                K0(0) = 0
                M(0) = 1
            End If

            For b = 1 To nF

                ' For example, with Lfix = 5 and nF = 10, nodes are 0.5 apart and node 10 is at
                ' the tip.
                X(b) = X(0) - Lfix * Cos(a) * b
                Y(b) = Y(0) - Lfix * Sin(a) * b

                Eh(b) = Eh(0)
                '----------------------------------------------
                '// >>>>> Preprocessing <<<<<
                '----------------------------------------------
                If UseCustomLineMode Then
                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X(b), DS, MyB, MySoils)
                End If
                MyS = SoilAt_XYZ(MyN, X(b), Y(b), MyST, MyB, MYW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                '------------------------------------------
                LayerId = LayerAt_XYZ(MyN, X(b), Y(b), MyST, MyB, MYW, DS, False)
                If LayerId >= 0 Then
                    S(b) = tf_R(MyN, X(b), Y(b), MyTB.Angle, Tiebacks(MyTB.Index).Dfix, MyST, GWT, MYW, MyB, MyU, MySoils, tempUserCode, DS, False, UseSlopeCodeB)
                    GMOD(b) = MySoils(MyB.Layers(LayerId)).E / (2 * (1 + MySoils(MyB.Layers(LayerId)).v))
                    M(b) = MySoils(MyB.Layers(LayerId)).m
                    K0(b) = 1 / 2 ^ M(b)
                Else
                    S(b) = 0
                    K0(b) = 0
                    M(b) = 1
                End If
            Next b

            '// Define the calculation discretization and factors
            Dim nSteps As Integer = 20
            ' The first trial displacement at the fixed-length start is 1/20 of DX.
            Dim Dd As Double = DX / nSteps
            Dim Cte As Double = 4.0# * ConvL
            Dim LFreeX As Double = MyTB.Lfree * ConvL
            Dim stopTol As Double = 0.02
            Dim RTol As Double = 0.02
            Dim iterPno As Integer = 0
            Dim iterTrial As Integer = 0
            Dim tempFU As Double
            For b = 0 To nF - 1
                ' tempFU is the friction-based upper bound on force: the sum over segments of
                ' Lfix·π·(S·Eh at both segment ends).
                tempFU = tempFU + Lfix * PI * (S(b) * Eh(b) + S(b + 1) * Eh(b + 1))
            Next b

            ' F0 is assigned when inner passes exceed 100, but the loop still continues, so a
            ' later exit can overwrite it.
            Dim F0 As Double = -2000.0#
            Dim Asoil As Double = Tiebacks(MyTB.Index).Afree * Tiebacks(MyTB.Index).Efree                 'PRELIMINAR
            Dim EAfree As Double = Tiebacks(MyTB.Index).Afree * Tiebacks(MyTB.Index).Efree

            ' Pult holds displacements along the fixed length, not loads.
            Pult(0) = Dd
            R(0) = Pult(0) / (Eh(0) * Cte)
            Try
                ' Mobilised friction grows as a power m of normalised displacement, is capped at
                ' the limit S, and becomes 0 on NaN or any exception.
                G(0) = K0(0) * S(0) * (R(0) / (0.5 * S(0) / GMOD(0))) ^ M(0)
                G(0) = Min(S(0), G(0))
                If Double.IsNaN(G(0)) Then G(0) = 0
            Catch ex As Exception
                G(0) = 0
            End Try
            ' G(1) is still zero here, so only node 0 contributes to the first force estimate.
            SminBar(0) = SminBar(0) + PI * (G(0) * Eh(0) + G(1) * Eh(1)) * Lfix

            Dim TempU As Double = SminBar(0)

            Do
                iterPno = iterPno + 1
                For b = 1 To nF
                    ' Ss is the elastic shortening F·L/EA of the segment under the force carried
                    ' at the previous node.
                    Ss = SminBar(b - 1) * Lfix * ConvL / Asoil
                    Pult(b) = Pult(b - 1) - Ss
                    ' Positive displacement continues the pass; zero stops it; negative means the
                    ' segment shortening overshot, so the previous force is scaled down before
                    ' stopping.
                    If Pult(b) > 0.0# Then
                        Try
                            R(b) = (Pult(b) / (Eh(b) * Cte))
                            G(b) = K0(b) * S(b) * (R(b) / (0.5 * S(b) / GMOD(b))) ^ M(b)
                            G(b) = Min(S(b), G(b))
                            If Double.IsNaN(G(b)) Then G(b) = 0
                            SminBar(b) = SminBar(b - 1) - PI * (G(b) * Eh(b) + G(b - 1) * Eh(b - 1)) * Lfix
                            ' Force is not allowed to become negative along the anchor.
                            SminBar(b) = Max(SminBar(b), 0)
                        Catch ex As Exception
                            G(b) = 0
                        End Try
                    ElseIf Pult(b) = 0 Then
                        Exit For
                    ElseIf Pult(b) < 0 Then
                        Try
                            SminBar(b - 1) = SminBar(b - 1) * (Pult(b - 1) - Abs(Pult(b)) / Pult(b - 1))
                        Catch ex As Exception
                            SminBar(b - 1) = SminBar(b - 1)
                        End Try
                        Exit For
                    End If

                Next b

                ' The backward pass rebuilds the force from the tip, adding each segment's
                ' mobilised friction, so SminBar(0) ends as the total at the fixed-length start.
                For b = nF - 1 To 0 Step -1
                    SminBar(b) = SminBar(b + 1) + PI * (G(b) * Eh(b) + G(b + 1) * Eh(b + 1)) * Lfix
                Next b
                ' A force above the friction bound is capped and accepted without another inner
                ' pass.
                If SminBar(0) > tempFU Then
                    SminBar(0) = tempFU
                    TempU = SminBar(0)
                ElseIf SminBar(0) >= (1 - stopTol) * TempU And SminBar(0) <= (1 + stopTol) * TempU Then
                    TempU = SminBar(0)
                Else
                    If iterPno > 100 Then
                        Tieback_R = F0
                    Else
                        TempU = SminBar(0)
                        Continue Do
                    End If
                End If

                ' Each outer trial compares total head displacement with DX.
                iterTrial = iterTrial + 1

                ' Ss is the free-length elongation T·L/EA.
                Ss = TempU * LFreeX / EAfree
                Alfa = Pult(0) + Ss
                Err = DX - Alfa
                ' A trial is accepted when the total displacement is within 2% of DX.
                If Abs(Err) <= RTol * DX Then
                    Tieback_R = TempU
                    Exit Function
                Else
                    If (Alfa > 0) Then
                        ' This scales Pult(0) by DX/Alfa. For DX = 1, Pult(0) = 0.05 and Ss =
                        ' 0.15: Alfa = 0.2, Err = 0.8, and Pult(0) becomes 0.25.
                        Pult(0) = Pult(0) + Err * Pult(0) / Alfa
                        SminBar(0) = SminBar(0) + SminBar(0) * ((Err - Pult(0)) / Alfa)
                        TempU = SminBar(0)
                    Else
                        ' With a non-positive total, a third of the error is added directly.
                        Pult(0) = Pult(0) + Err / 3
                        SminBar(0) = SminBar(0)
                    End If

                End If

                TempU = SminBar(0)
                ' G(0) must match the new start displacement before the next forward pass.
                R(0) = Pult(0) / (Eh(0) * Cte)
                Try
                    G(0) = K0(0) * S(0) * (R(0) / (0.5 * S(0) / GMOD(0))) ^ M(0)
                    G(0) = Min(S(0), G(0))
                    If Double.IsNaN(G(0)) Then G(0) = 0
                Catch ex As Exception
                    G(0) = 0
                End Try
                ' After 100 trials the last force is returned unconverged.
                If iterTrial > 100 Then
                    Tieback_R = TempU
                    Exit Function
                End If
                ' The inner pass counter restarts for each trial.
                iterPno = 0
            Loop
        End If

    End Function

    ''' <summary>
    ''' Returns the limit skin friction at (X, Y): a normal stress from SVE and the layer's Ko,
    ''' combined Mohr–Coulomb style with the soil's friction angle and cohesion.
    ''' </summary>
    Public Function tf_R(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal A As Double, ByVal D As Double, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MYW As Wall, ByVal MyB As Boring, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double

        'Return skin friction of tieback

        Dim B As Integer, SC As Double, SCB As Double, R As Double, SU As Double, U As Double, Alfa As Double, K2 As Double, L0 As Double, L1 As Double, L2 As Double, L3 As Double, SIGMAN As Double
        Dim ua As Integer, ub As Integer
        Dim MyAlfa As Double, B1 As Double, b2 As Double, MyS As Soil, Div As Double, Ksi As Integer, Kp As Double, EPL As Double
        Dim Em As Double, FR As Double, Ffr As Double
        Dim Sp As Double, Ssn As Double, Tfc As Double, Tf1 As Double, Tt As Double, Tf As Double, LayerId As Integer, KofX As Double

        Alfa = A * Pi / 180.0#
        Dim ConvU As Double = 1000.0#
        ' Because ConvU is 1/ConvC, dividing cohesion by it multiplies c by ConvC.
        ConvU = 1.0# / DS.ProjectInfo.ConvC

        '----------------------------------------------
        '  EL nivel freatico
        '----------------------------------------------
        SC = Water_EL(MyN, GWT, X, MYW.X)

        ' The water level and value from Water_EL and Water_U are inputs to SVE.
        SCB = Water_U(MyN, GWT, X, Y, MYW.X, MyU, DS.ProjectInfo, DS)

        If UseCustomLineMode Then           '30009 - PRELIMINAR 30009
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, MyB, MySoils)
        End If
        ' The SVE result is used directly as a stress in the normal-stress average below.
        Kp = SVE(MyN, X, Y, SC, SCB, MyST, MyB, MYW, True, MyU, MySoils, DS, True, False, MOD_SoilCodes.SoilCodes(0), False)
        MyS = SoilAt_XYZ(MyN, X, Y, MyST, MyB, MYW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)

        LayerId = LayerAt_XYZ(MyN, X, Y, MyST, MyB, MYW, DS, False)
        If LayerId >= 0 Then
            ' KofX is the SVE result times the layer's Ko, or 0 outside any layer.
            KofX = Kp * MyB.Ko(LayerId)
        Else
            KofX = 0
        End If

        ' A horizontal tieback (angle 0) gives Kp/2; a vertical one gives |KofX|.
        SIGMAN = (Abs(Kp * Cos(Alfa)) + Abs(KofX * Sin(Alfa)) + Abs(KofX * Sin(Alfa))) / 2.0#
        ' Skin friction = normal stress · tan(friction angle) + converted cohesion.
        SU = SIGMAN * System.Math.Tan(MyS.FR * Pi / 180.0#) + MyS.c / ConvU
        tf_R = SU

    End Function

End Module
