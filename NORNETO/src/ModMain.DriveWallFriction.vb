' Recomputes, for one stage, the earth pressure values stored on the wall's springs on one side so
' that they account for friction between soil and wall. Each active spring with a positive soil
' friction angle has its Sa and R rescaled by the ratio of a Coulomb coefficient (with wall
' friction) to the Rankine coefficient (without it), and Sa also gets a cohesion term. At each
' depth index the spring above yw is handled first, then the one below it. A text report of the
' coefficients is appended to tempECHO each time the soil of the processed spring changes.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices

Partial Module ModMain


    ''' <summary>
    ''' MyN selects the stage slot in each spring's per-stage arrays. DR_Side is -1 for left and 1
    ''' for right, and any other value does nothing. Sa and R are overwritten in place, so calling
    ''' this twice for the same stage applies the correction twice. MySpaceS is the indent put
    ''' before every report line.
    ''' </summary>
    Public Sub Drive_ReCALC_WallFriction(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef tempECHO As String, ByRef MySpaceS As String)

        Dim iSpring As Integer = Nothing
        ' Wall friction angle in radians. It is declared once for the whole call and only set in
        ' cases 1 and 2, so with DFrictionType 0 it stays 0.
        Dim DFR As Double
        Dim i As Integer
        Dim FR As Double
        Dim Kr As Double
        Dim DL As Double
        Dim TauZ As Double
        Dim Ka As Double

        Dim cY As Double

        ' Soil index of the last reported spring. -1 matches no soil, so the first processed
        ' spring is always reported. The springs above and below yw share it, so soils that
        ' alternate between them are reported again each time.
        Dim SoilIndex As Integer = -1

        If DR_Side = -1 Then 'left


            Dim MyND As Integer = MyW.Nd

            ' Runs from 0 through Nd inclusive, so each spring array must hold Nd + 1 entries.
            For iSpring = 0 To MyND

                'spring with depth ABOVE yw
                If MyW.SpLI(iSpring).IsActive(MyN) Then

                    'if active

                    If MyW.SpLI(iSpring).Fr(MyN) > 0 Then

                        ' Fr is used as an angle in radians, and the report converts it with 180 /
                        ' Pi. The old R and Sa are read before they are overwritten so they can be
                        ' rescaled.
                        FR = MyW.SpLI(iSpring).Fr(MyN)
                        Ka = MyW.SpLI(iSpring).R(MyN)
                        TauZ = MyW.SpLI(iSpring).Sa(MyN)

                        ' DFrictionType chooses how the wall friction angle is found; any value
                        ' other than 1 or 2 leaves DFR unchanged.
                        Select Case MyW.DFrictionType

                            ' No wall friction: DFR stays 0, so DL equals Kr because cos²FR / (1 +
                            ' sin FR)² reduces to (1 - sin FR) / (1 + sin FR). Then cY is 0, and
                            ' Sa and R keep their values apart from a negative Sa being clipped to
                            ' 0.
                            Case 0

                            Case 1

                                ' DFRP is a percentage of the soil friction angle, e.g. DFRP 50
                                ' with FR 30 degrees gives DFR 15 degrees.
                                DFR = MyW.DFRP * FR / 100



                            ' A fixed wall friction angle in degrees, the same for every spring.
                            Case 2

                                'friction angle in rad                 
                                DFR = MyW.DFR * Math.PI / 180

                        End Select

                        ' Rankine active coefficient without wall friction; for FR 30 degrees, Kr
                        ' = 0.5 / 1.5 = 0.333.
                        Kr = (1 - Math.Sin(FR)) / (1 + Math.Sin(FR))
                        ' Coulomb active coefficient for a vertical wall with wall friction DFR;
                        ' the trailing Cos(DFR) cancels the one in the denominator. For FR 30 and
                        ' DFR 15 degrees, Sqrt(Sin 45 * Sin 30 / Cos 15) = 0.605, so DL = 0.75 /
                        ' 1.605² = 0.291.
                        DL = (Math.Cos(FR) * Math.Cos(FR)) / (Math.Cos(DFR) * Math.Pow((1 + Math.Sqrt((Math.Sin(DFR + FR) * Math.Sin(FR)) / Math.Cos(DFR))), 2)) * Math.Cos(DFR)
                        ' Cohesion correction for the change of coefficient. With the numbers
                        ' above, cY = 2c * (0.291 / 0.577 - 0.540) = -0.071c, and it is 0 whenever
                        ' DL equals Kr.
                        cY = 2 * MyW.SpLI(iSpring).c(MyN) * (DL / Math.Sqrt(Kr) - Math.Sqrt(DL))

                        ' Sa is scaled by DL / Kr (0.873 in the example) and shifted by cY, then
                        ' clipped so it never becomes negative.
                        MyW.SpLI(iSpring).Sa(MyN) = Math.Max(TauZ * DL / Kr + cY, 0)

                        ' R is scaled by the same ratio that Sa just changed by. With an old Sa of
                        ' zero that ratio cannot be formed, so the plain coefficient ratio DL / Kr
                        ' is used instead.
                        If TauZ = 0 Then
                            MyW.SpLI(iSpring).R(MyN) = Ka * DL / Kr
                        Else
                            MyW.SpLI(iSpring).R(MyN) = Ka * MyW.SpLI(iSpring).Sa(MyN) / TauZ
                        End If

                        ' Report only when the soil differs from the last reported spring. The
                        ' values printed belong to this spring, the first one in a run of the same
                        ' soil.
                        If Not SoilIndex = MyW.SpLI(iSpring).SoilIndex Then
                            tempECHO += vbCrLf
                            ' Soils is indexed by the spring's SoilIndex, so that index must be a
                            ' valid entry.
                            tempECHO += MySpaceS + "Soil type for left springs: " + Soils(MyW.SpLI(iSpring).SoilIndex).Name + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Soil Friction: FR = " + CStr(Math.Round(FR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Wall Friction: DFR = " + CStr(Math.Round(DFR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(Kr, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(DL, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cY, 3) & vbCrLf
                            SoilIndex = MyW.SpLI(iSpring).SoilIndex
                        End If
                    End If
                End If

                'spring with depth BELOW yw
                If MyW.SpLJ(iSpring).IsActive(MyN) Then

                    'if active         

                    If MyW.SpLJ(iSpring).Fr(MyN) > 0 Then

                        ' The spring below yw at the same depth index is rescaled the same way
                        ' from its own Fr, R and Sa. Its report also goes under the left-springs
                        ' heading.
                        FR = MyW.SpLJ(iSpring).Fr(MyN)
                        Ka = MyW.SpLJ(iSpring).R(MyN)
                        TauZ = MyW.SpLJ(iSpring).Sa(MyN)

                        Select Case MyW.DFrictionType

                            Case 0

                            Case 1

                                DFR = MyW.DFRP * FR / 100
                            Case 2

                                'friction angle in rad                 
                                DFR = MyW.DFR * Math.PI / 180

                        End Select

                        ' Same Rankine and Coulomb coefficients as above, computed from this
                        ' spring's friction angle.
                        Kr = (1 - Math.Sin(FR)) / (1 + Math.Sin(FR))
                        DL = (Math.Cos(FR) * Math.Cos(FR)) / (Math.Cos(DFR) * Math.Pow((1 + Math.Sqrt(Math.Sin(DFR + FR) * Math.Sin(FR) / Math.Cos(DFR))), 2)) * Math.Cos(DFR)
                        cY = 2 * MyW.SpLJ(iSpring).c(MyN) * (DL / Math.Sqrt(Kr) - Math.Sqrt(DL))

                        MyW.SpLJ(iSpring).Sa(MyN) = Math.Max(TauZ * DL / Kr + cY, 0)
                        If TauZ = 0 Then
                            MyW.SpLJ(iSpring).R(MyN) = Ka * DL / Kr
                        Else
                            MyW.SpLJ(iSpring).R(MyN) = Ka * MyW.SpLJ(iSpring).Sa(MyN) / TauZ
                        End If

                        If Not SoilIndex = MyW.SpLJ(iSpring).SoilIndex Then
                            tempECHO += vbCrLf
                            tempECHO += MySpaceS + "Soil type for left springs: " + Soils(MyW.SpLJ(iSpring).SoilIndex).Name + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Soil Friction: FR = " + CStr(Math.Round(FR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Wall Friction: DFR = " + CStr(Math.Round(DFR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(Kr, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(DL, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cY, 3) & vbCrLf
                            SoilIndex = MyW.SpLJ(iSpring).SoilIndex
                        End If
                    End If
                End If

            Next


        End If

        ' The right side mirrors the left, using SpRI for springs above yw and SpRJ for those
        ' below.
        If DR_Side = 1 Then 'right


            ' Start the soil report afresh so the first right spring processed is always reported.
            SoilIndex = -1

            'spring with depth ABOVE yw
            Dim MyND As Integer = MyW.Nd
            For iSpring = 0 To MyND

                If MyW.SpRI(iSpring).IsActive(MyN) Then

                    'if active
                    If MyW.SpRI(iSpring).Fr(MyN) > 0 Then

                        FR = MyW.SpRI(iSpring).Fr(MyN)
                        Ka = MyW.SpRI(iSpring).R(MyN)
                        TauZ = MyW.SpRI(iSpring).Sa(MyN)

                        Select Case MyW.DFrictionType

                            Case 0

                            Case 1

                                ' Same percentage rule as on the left side.
                                DFR = MyW.DFRP * FR / 100

                            Case 2

                                'friction angle in rad                 
                                DFR = MyW.DFR * Math.PI / 180
                        End Select

                        Kr = (1 - Math.Sin(FR)) / (1 + Math.Sin(FR))
                        DL = (Math.Cos(FR) * Math.Cos(FR)) / (Math.Cos(DFR) * Math.Pow((1 + Math.Sqrt(Math.Sin(DFR + FR) * Math.Sin(FR) / Math.Cos(DFR))), 2)) * Math.Cos(DFR)
                        cY = 2 * MyW.SpRI(iSpring).c(MyN) * (DL / Math.Sqrt(Kr) - Math.Sqrt(DL))

                        ' Same scaling and clipping as for the left springs: Sa becomes Max(Sa *
                        ' DL / Kr + cY, 0).
                        MyW.SpRI(iSpring).Sa(MyN) = Math.Max(TauZ * DL / Kr + cY, 0)
                        ' Same fallback to DL / Kr when the old Sa is zero, so no division by zero
                        ' occurs.
                        If TauZ = 0 Then
                            MyW.SpRI(iSpring).R(MyN) = Ka * DL / Kr
                        Else
                            MyW.SpRI(iSpring).R(MyN) = Ka * MyW.SpRI(iSpring).Sa(MyN) / TauZ
                        End If

                        ' Append a right-side soil block whenever the soil changes from the last
                        ' reported spring.
                        If Not SoilIndex = MyW.SpRI(iSpring).SoilIndex Then
                            tempECHO += vbCrLf
                            tempECHO += MySpaceS + "Soil type for right springs: " + Soils(MyW.SpRI(iSpring).SoilIndex).Name + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Soil Friction: FR = " + CStr(Math.Round(FR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Wall Friction: DFR = " + CStr(Math.Round(DFR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(Kr, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(DL, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cY, 3) & vbCrLf
                            SoilIndex = MyW.SpRI(iSpring).SoilIndex
                        End If
                    End If
                End If

                'spring with depth BELOW yw
                If MyW.SpRJ(iSpring).IsActive(MyN) Then

                    'if active

                    If MyW.SpRJ(iSpring).Fr(MyN) > 0 Then

                        FR = MyW.SpRJ(iSpring).Fr(MyN)
                        Ka = MyW.SpRJ(iSpring).R(MyN)
                        TauZ = MyW.SpRJ(iSpring).Sa(MyN)

                        Select Case MyW.DFrictionType
                            ' Case 0 again leaves DFR at 0, which gives DL = Kr for this spring.
                            Case 0
                            Case 1

                                DFR = MyW.DFRP * FR / 100

                            Case 2

                                'friction angle in rad                 
                                DFR = MyW.DFR * Math.PI / 180
                        End Select

                        Kr = (1 - Math.Sin(FR)) / (1 + Math.Sin(FR))
                        DL = (Math.Cos(FR) * Math.Cos(FR)) / (Math.Cos(DFR) * Math.Pow((1 + Math.Sqrt(Math.Sin(DFR + FR) * Math.Sin(FR) / Math.Cos(DFR))), 2)) * Math.Cos(DFR)
                        cY = 2 * MyW.SpRJ(iSpring).c(MyN) * (DL / Math.Sqrt(Kr) - Math.Sqrt(DL))

                        ' The right spring below yw gets the same Sa rescaling as the other three
                        ' arrays.
                        MyW.SpRJ(iSpring).Sa(MyN) = Math.Max(TauZ * DL / Kr + cY, 0)
                        If TauZ = 0 Then
                            MyW.SpRJ(iSpring).R(MyN) = Ka * DL / Kr
                        Else
                            MyW.SpRJ(iSpring).R(MyN) = Ka * MyW.SpRJ(iSpring).Sa(MyN) / TauZ
                        End If

                        ' This shares the right-side soil tracker with SpRI, so alternating soils
                        ' are reported again.
                        If Not SoilIndex = MyW.SpRJ(iSpring).SoilIndex Then
                            tempECHO += vbCrLf
                            tempECHO += MySpaceS + "Soil type for right springs: " + Soils(MyW.SpRJ(iSpring).SoilIndex).Name + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Soil Friction: FR = " + CStr(Math.Round(FR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Wall Friction: DFR = " + CStr(Math.Round(DFR * 180 / Math.PI, 2)) + vbCrLf
                            tempECHO += MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(Kr, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(DL, 3) & vbCrLf
                            tempECHO += MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cY, 3) & vbCrLf
                            SoilIndex = MyW.SpRJ(iSpring).SoilIndex
                        End If
                    End If
                End If

            Next

        End If

    End Sub

End Module
