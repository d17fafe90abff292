' Recomputes driving-side earth pressures on a wall's spring sets for one stage index MyN and
' writes the results back into the springs' Sa and R arrays. DR_Side picks the side: -1 works on
' the left spring sets SpLI/SpLJ with inclinations BL, and 1 on the right sets SpRI/SpRJ with BR.
' Drive_ReCALC_WallFriction_With_Bwall rescales each active spring's stored pressures from a
' Rankine coefficient to a Coulomb coefficient that allows for wall inclination and wall friction,
' and appends a report to tempECHO. Drive_TwoStep replaces R with a two-level rectangular diagram
' split at the water level. Drive_Ka_BelowSubgrade copies Sa into R from the excavation node down.
Option Strict Off
Option Explicit On

Imports System.Math
Imports DEEPEX
Imports DEEPEX.DEEPcom
Imports DEEPEX.DEEPcom.ArrayHandling
Imports ZedGraph
Imports System.ComponentModel
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Printing
Imports Word = Microsoft.Office.Interop.Word

Partial Module ModMain
    'Calculation functions
    Public Sub Drive_ReCALC_WallFriction_With_Bwall(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef SetBtoVertical As Boolean, ByRef GetToHorizontal As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String)
        ' Rescales the stored pressures instead of rebuilding them. For each active spring with a
        ' positive friction angle, Sa is multiplied by kx/rank and a cohesion term is added, and R
        ' is scaled by the same ratio, so the inputs must already hold Rankine-based values for
        ' MyN. A DR_Side other than -1 or 1 changes nothing. SetBtoVertical forces B to 90
        ' degrees. GetToHorizontal sets HORF to Sin(B), but when MyST.UseWallFRA is true HORF is
        ' replaced by Sin(B - DFR).
        Dim s As Double
        Dim rank As Double
        Dim coul0 As Double
        Dim coul As Double
        Dim ForceFRESH As Double
        Dim FRESH As Double
        Dim HORF As Double
        Dim i As Integer
        Dim DFR As Double
        Dim Bwall As Double
        ' Soil index of the last spring reported to tempECHO. It is shared by all spring sets and
        ' both passes, so a report block is written only when the soil differs from the previously
        ' reported spring; the start value of -1 forces a report for the first processed spring.
        Dim LastEchoSoilIndex As Integer

        LastEchoSoilIndex = -1

        If DR_Side = -1 Then
            ' Nodes run from 0 through Nd inclusive, so each spring array must hold Nd + 1
            ' entries; B is read per node from BL, so the inclination may vary with depth.
            For i = 0 To MyW.Nd
                Bwall = MyW.BL(i)
                HORF = 1 'Factor, with which the normal component is multiplied to obtain the horizontal component, default = 1, for NEW CASE the vertical component of the position of the DRIVING earth pressures, must match the Bwall vertical value (so that all force are expressed in the same system.
                ' In this Coulomb form Pi/2 is a vertical face, where Sin(B) = 1 makes the
                ' inclined terms reduce to the vertical ones.
                If SetBtoVertical = True Then Bwall = PI / 2
                If GetToHorizontal = True Then HORF = Sin(Bwall)
                'Left springs, force side
                If (MyW.SpLI(i).IsActive(MyN)) Then 'Search only if points are active

                    ' Springs with a zero or negative friction angle keep their values, and no
                    ' report block is written for them.
                    If MyW.SpLI(i).Fr(MyN) > 0 Then
                        'Recall current values
                        FRESH = MyW.SpLI(i).Fr(MyN) 'Soil friction angle in rad
                        ' R and Sa are read before being overwritten, because the new R is derived
                        ' from the old R and the ratio of new to old Sa.
                        ForceFRESH = MyW.SpLI(i).R(MyN) 'Horizontal Spring force in kN/m2
                        s = MyW.SpLI(i).Sa(MyN) 'Vertical Spring force kN/m2

                        'Recalculate soil friction angle form wall friction angle
                        If MyST.UseWallFRA = True Then
                            If MyW.DFrictionType = 0 Then 'NO friction for the wall
                                DFR = 0
                            ElseIf MyW.DFrictionType = 1 Then 'WALL Friction defined in % of the Soil friction angle
                                ' DFRP is a percentage of the soil angle, so DFR stays in radians:
                                ' DFRP = 50 with FRESH = 30 degrees gives DFR = 15 degrees.
                                DFR = MyW.DFRP * FRESH / 100
                            ElseIf MyW.DFrictionType = 2 Then
                                ' A wall friction given directly in degrees is converted to
                                ' radians so it can be combined with FRESH and Bwall.
                                DFR = MyW.DFR * PI / 180
                            End If

                            ' Horizontal projection of a thrust acting at DFR from the normal of a
                            ' face inclined at B; for a vertical face this equals Cos(DFR).
                            HORF = Sin(Bwall - DFR)
                        Else
                            ' Without wall friction, the HORF set at the top of the node (1 or
                            ' Sin(B)) is kept.
                            DFR = 0
                        End If

                        'calculate coefficients:
                        rank = (1 - (Sin(FRESH))) / (1 + (Sin(FRESH)))
                        ' coul0 is the vertical-wall Coulomb coefficient and is only reported in
                        ' tempECHO; it does not enter the pressures. rank, computed just above, is
                        ' the Rankine coefficient that the stored pressures are divided by.
                        coul0 = (Cos(FRESH) * Cos(FRESH)) / ((Cos(DFR)) * (1 + (Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Cos(DFR))))) ^ 2)
                        coul = Coulomb_Ka(FRESH, Bwall, 0, DFR, True, False)
                        ' kx is the horizontal coefficient that replaces rank in the rescaling
                        ' below.
                        Dim kx As Double = coul * HORF
                        ' If s was formed as sigma*rank - 2c*Sqrt(rank), then s*kx/rank + cohdel
                        ' equals sigma*kx - 2c*Sqrt(kx), so the cohesion reduction is moved to the
                        ' new coefficient; when kx equals rank this term is zero. The Max on the
                        ' next statement stops the pressure from going below zero.
                        Dim cohdel As Double = 2 * MyW.SpLI(i).c(MyN) * ((kx / Sqrt(rank)) - Sqrt(kx))

                        'Set vertical earth pressure
                        MyW.SpLI(i).Sa(MyN) = Max(0, (s * kx / rank) + cohdel)

                        'Horizontal spring force
                        If 0 = s Then
                            ' With no stored Sa the ratio of new to old Sa is undefined, so R is
                            ' scaled by the coefficient ratio alone, without the cohesion term or
                            ' the clamp at zero.
                            MyW.SpLI(i).R(MyN) = ForceFRESH * kx / rank
                        Else
                            ' R follows Sa proportionally, including the cohesion term and the
                            ' clamp: s = 20, new Sa = 18 and R = 10 give R = 9. An Sa clamped to 0
                            ' also sets R to 0.
                            MyW.SpLI(i).R(MyN) = ForceFRESH * MyW.SpLI(i).Sa(MyN) / s
                        End If

                        ' Report block for a newly met soil; FR and DFR are converted from radians
                        ' to degrees for printing.
                        If LastEchoSoilIndex <> MyW.SpLI(i).SoilIndex Then
                            tempECHO = tempECHO & vbNewLine
                            tempECHO = tempECHO & MySpaceS & "Soil type for left springs: " & Soils(MyW.SpLI(i).SoilIndex).Name & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Soil Friction: FR = " & Math.Round(FRESH * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall Friction: DFR = " & Math.Round(DFR * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(rank, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul0, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with wall inclination, no wall friction and no surface inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul, 3) & vbNewLine
                            ' B is printed in radians, unlike the friction angles above.
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall inclintion Angle B = " & Math.Round(Bwall, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Horizontal component: Ka = kCoul * Sin(B - DFR) = " & Math.Round(kx, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cohdel, 3) & vbNewLine

                            'Remember what was the soil before
                            LastEchoSoilIndex = MyW.SpLI(i).SoilIndex
                        End If
                    End If
                End If
                'Right springs, force side
                If (MyW.SpLJ(i).IsActive(MyN)) Then 'Search only if points are active
                    If MyW.SpLJ(i).Fr(MyN) > 0 Then
                        'Recall current values
                        FRESH = MyW.SpLJ(i).Fr(MyN) 'Soil friction angle in rad
                        ForceFRESH = MyW.SpLJ(i).R(MyN) 'horizontal spring force in kN/m2
                        s = MyW.SpLJ(i).Sa(MyN)

                        'Recalculate soil friction angle form wall friction angle
                        If MyST.UseWallFRA = True Then
                            If MyW.DFrictionType = 0 Then 'NO friction for the wall
                                DFR = 0
                            ElseIf MyW.DFrictionType = 1 Then 'WALL Friction defined in % of the Soil friction angle
                                DFR = MyW.DFRP * FRESH / 100
                            ElseIf MyW.DFrictionType = 2 Then
                                DFR = MyW.DFR * PI / 180
                            End If
                            HORF = Sin(Bwall - DFR)
                        Else
                            DFR = 0
                        End If

                        'calculate coefficients:
                        rank = (1 - (Sin(FRESH))) / (1 + (Sin(FRESH)))
                        coul0 = (Cos(FRESH) * Cos(FRESH)) / ((Cos(DFR)) * (1 + (Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Cos(DFR))))) ^ 2)
                        ' Coulomb coefficient for a face at B with wall friction DFR and a level
                        ' surface. Example: FRESH = 30 degrees, B = 90 degrees, DFR = 0 gives
                        ' numerator Sin(120)^2 = 0.75 and denominator (1 + Sqrt(0.5 * 0.5))^2 =
                        ' 2.25, so coul = 0.333. That equals rank, so with HORF = 1 Sa changes
                        ' only by cohdel, which is 0 here.
                        coul = (Sin(Bwall + FRESH) * Sin(Bwall + FRESH)) / (Sin(Bwall) * Sin(Bwall) * Sin(Bwall - DFR) * (1 + Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Sin(Bwall - DFR) * Sin(Bwall)))) ^ 2)
                        Dim kx As Double = coul * HORF
                        Dim cohdel As Double = 2 * MyW.SpLJ(i).c(MyN) * ((kx / Sqrt(rank)) - Sqrt(kx))

                        'Set vertical earth pressure
                        MyW.SpLJ(i).Sa(MyN) = Max(0, (s * kx / rank) + cohdel)

                        'Horizontal spring force
                        If 0 = s Then
                            MyW.SpLJ(i).R(MyN) = ForceFRESH * kx / rank
                        Else
                            MyW.SpLJ(i).R(MyN) = ForceFRESH * MyW.SpLJ(i).Sa(MyN) / s
                        End If

                        If LastEchoSoilIndex <> MyW.SpLJ(i).SoilIndex Then
                            tempECHO = tempECHO & vbNewLine
                            tempECHO = tempECHO & MySpaceS & "Soil type for left springs: " & Soils(MyW.SpLJ(i).SoilIndex).Name & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Soil Friction: FR = " & Math.Round(FRESH * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall Friction: DFR = " & Math.Round(DFR * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(rank, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul0, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with wall inclination, no wall friction and no surface inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall inclintion Angle B = " & Math.Round(Bwall, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Horizontal component: Ka = kCoul * Sin(B - DFR) = " & Math.Round(kx, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cohdel, 3) & vbNewLine
                            'Remember what was the soil before
                            LastEchoSoilIndex = MyW.SpLJ(i).SoilIndex
                        End If
                    End If
                End If
            Next i
        End If

        ' The right pass repeats the left steps with BR and the SpRI/SpRJ sets; as a separate If,
        ' it runs only for DR_Side = 1.
        If DR_Side = 1 Then
            For i = 0 To MyW.Nd
                Bwall = MyW.BR(i)
                HORF = 1 'Factor, with which the normal component is multiplied to obtain the horizontal component, default = 1
                If SetBtoVertical = True Then Bwall = PI / 2
                ' As on the left, GetToHorizontal only matters when MyST.UseWallFRA is false,
                ' because the friction branch overwrites HORF.
                If GetToHorizontal = True Then HORF = Sin(Bwall)
                'Left springs, force side
                If (MyW.SpRI(i).IsActive(MyN)) Then 'Search only if points are active
                    If MyW.SpRI(i).Fr(MyN) > 0 Then
                        'Recall current values
                        FRESH = MyW.SpRI(i).Fr(MyN) 'Soil friction angle in rad
                        ForceFRESH = MyW.SpRI(i).R(MyN) 'Horizontal Spring force kN/m2
                        s = MyW.SpRI(i).Sa(MyN) 'Vertical Spring force kN/m2

                        'Recalculate soil friction angle form wall friction angle
                        If MyST.UseWallFRA = True Then
                            If MyW.DFrictionType = 0 Then 'NO friction for the wall
                                DFR = 0
                            ElseIf MyW.DFrictionType = 1 Then 'WALL Friction defined in % of the Soil friction angle
                                DFR = MyW.DFRP * FRESH / 100
                            ElseIf MyW.DFrictionType = 2 Then
                                DFR = MyW.DFR * PI / 180
                            End If

                            HORF = Sin(Bwall - DFR)
                        Else
                            DFR = 0
                        End If

                        'calculate coefficients:
                        rank = (1 - (Sin(FRESH))) / (1 + (Sin(FRESH)))
                        coul0 = (Cos(FRESH) * Cos(FRESH)) / ((Cos(DFR)) * (1 + (Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Cos(DFR))))) ^ 2)
                        coul = (Sin(Bwall + FRESH) * Sin(Bwall + FRESH)) / (Sin(Bwall) * Sin(Bwall) * Sin(Bwall - DFR) * (1 + Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Sin(Bwall - DFR) * Sin(Bwall)))) ^ 2)

                        Dim kx As Double = coul * HORF
                        Dim cohdel As Double = 2 * MyW.SpRI(i).c(MyN) * ((kx / Sqrt(rank)) - Sqrt(kx))
                        'Set vertical earth pressure
                        MyW.SpRI(i).Sa(MyN) = Max(0, (s * kx / rank) + cohdel)

                        'Horizontal spring force
                        If 0 = s Then
                            MyW.SpRI(i).R(MyN) = ForceFRESH * kx / rank
                        Else
                            MyW.SpRI(i).R(MyN) = ForceFRESH * MyW.SpRI(i).Sa(MyN) / s
                        End If

                        If LastEchoSoilIndex <> MyW.SpRI(i).SoilIndex Then
                            tempECHO = tempECHO & vbNewLine
                            tempECHO = tempECHO & MySpaceS & "Soil type for left springs: " & Soils(MyW.SpRI(i).SoilIndex).Name & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Soil Friction: FR = " & Math.Round(FRESH * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall Friction: DFR = " & Math.Round(DFR * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(rank, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul0, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with wall inclination, no wall friction and no surface inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall inclintion Angle B = " & Math.Round(Bwall, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Horizontal component: Ka = kCoul * Sin(B - DFR) = " & Math.Round(kx, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cohdel, 3) & vbNewLine
                            'Remember what was the soil before
                            LastEchoSoilIndex = MyW.SpRI(i).SoilIndex
                        End If
                    End If
                End If
                'Right springs, force side
                If (MyW.SpRJ(i).IsActive(MyN)) Then 'Search only if points are active
                    If MyW.SpRJ(i).Fr(MyN) > 0 Then
                        'Recall current values
                        FRESH = MyW.SpRJ(i).Fr(MyN) 'Soil friction angle in rad
                        ForceFRESH = MyW.SpRJ(i).R(MyN) 'Horizontal Spring force kN/m2
                        s = MyW.SpRJ(i).Sa(MyN) 'Vertical Spring force kN/m2

                        'Recalculate soil friction angle form wall friction angle
                        If MyST.UseWallFRA = True Then
                            If MyW.DFrictionType = 0 Then 'NO friction for the wall
                                DFR = 0
                            ElseIf MyW.DFrictionType = 1 Then 'WALL Friction defined in % of the Soil friction angle
                                DFR = MyW.DFRP * FRESH / 100
                            ElseIf MyW.DFrictionType = 2 Then
                                DFR = MyW.DFR * PI / 180
                            End If
                            HORF = Sin(Bwall - DFR)
                        Else
                            DFR = 0
                        End If

                        'calculate coefficients:
                        rank = (1 - (Sin(FRESH))) / (1 + (Sin(FRESH)))
                        coul0 = (Cos(FRESH) * Cos(FRESH)) / ((Cos(DFR)) * (1 + (Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Cos(DFR))))) ^ 2)
                        coul = (Sin(Bwall + FRESH) * Sin(Bwall + FRESH)) / (Sin(Bwall) * Sin(Bwall) * Sin(Bwall - DFR) * (1 + Sqrt((Sin(FRESH + DFR) * Sin(FRESH)) / (Sin(Bwall - DFR) * Sin(Bwall)))) ^ 2)

                        'Set earth pressure
                        Dim kx As Double = coul * HORF
                        Dim cohdel As Double = 2 * MyW.SpRJ(i).c(MyN) * ((kx / Sqrt(rank)) - Sqrt(kx))
                        ' Same rescaling as in the other sets; Max keeps the driving pressure from
                        ' going negative when a negative cohdel outweighs the scaled value.
                        MyW.SpRJ(i).Sa(MyN) = Max(0, (s * kx / rank) + cohdel)

                        'Horizontal spring force
                        If 0 = s Then
                            MyW.SpRJ(i).R(MyN) = ForceFRESH * kx / rank
                        Else
                            MyW.SpRJ(i).R(MyN) = ForceFRESH * MyW.SpRJ(i).Sa(MyN) / s
                        End If

                        If LastEchoSoilIndex <> MyW.SpRJ(i).SoilIndex Then
                            tempECHO = tempECHO & vbNewLine
                            tempECHO = tempECHO & MySpaceS & "Soil type for left springs: " & Soils(MyW.SpRJ(i).SoilIndex).Name & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Soil Friction: FR = " & Math.Round(FRESH * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall Friction: DFR = " & Math.Round(DFR * 180 / PI, 2) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Rankine Method: Ka= (1 - Sin(FR)) / (1 + Sin(FR)) = " & Math.Round(rank, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with no wall inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul0, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Coulomb Method with wall inclination, no wall friction and no surface inclination: Ka= (Cos(FR) * Cos(FR)) / (Cos(DFR) * (1 + Sqrt(Sin(DFR + FR) * Sin(FR) / Cos(DFR))) ^ 2) = " & Math.Round(coul, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Wall inclintion Angle B = " & Math.Round(Bwall, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Horizontal component: Ka = kCoul * Sin(B - DFR) = " & Math.Round(kx, 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & vbTab & " Correction of cohesion: C = 2 * C * (kCoul / Sqrt(kRank) - Sqrt(kCoul))= " & Math.Round(cohdel, 3) & vbNewLine
                            'Remember what was the soil before
                            LastEchoSoilIndex = MyW.SpRJ(i).SoilIndex
                        End If
                    End If
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the driving-side R values for stage MyN with a two-level apparent diagram,
    ''' whatever values they held before. It uses RM1*H above the water level and RM2*H below it,
    ''' and applies no driving pressure from node 0 down to the surface node iSur. Sa is not
    ''' touched, and H is only read. Example: RM1 = 0.5, RM2 = 0.3 and H = 10 give FR = 5 and FRw =
    ''' 3.
    ''' </summary>
    Public Sub Drive_TwoStep(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef H As Double, ByRef tempECHO As String, ByRef MySpaceS As String)
        Dim i As Integer
        Dim ZW As Double

        Dim FR As Double = ST.Drive_TwoStep_RM1 * H 'Earth pressure above water
        Dim FRw As Double = ST.Drive_TwoStep_RM2 * H 'Earth pressure below water
        tempECHO = tempECHO & MySpaceS & "* Driving earth pressures calculated with Two step rectangular apparent earth pressure diagram." & vbNewLine
        tempECHO = tempECHO & MySpaceS & "*     Earth pressures above water set to s1 = RM1 x H = " & Math.Round(ST.Drive_TwoStep_RM1, 5) & " x " & Math.Round(H, 4) & " = " & Math.Round(FR, 4) & vbNewLine
        tempECHO = tempECHO & MySpaceS & "*     Earth pressures below water set to s1 = RM1 x H = " & Math.Round(ST.Drive_TwoStep_RM2, 5) & " x " & Math.Round(H, 4) & " = " & Math.Round(FRw, 4) & vbNewLine

        ' The left side compares elevations with GWT.Z and the right side with GWT.Zexc; any
        ' DR_Side other than -1 takes the right-side branch.
        If DR_Side = -1 Then
            ZW = GWT.Z(MyN)
            ' Clears nodes 0 through iSur; node iSur is cleared here and then set again by the
            ' next loop.
            For i = 0 To MyW.iSur(MyN)
                MyW.SpLI(i).R(MyN) = 0 'Driving only below excavation
                MyW.SpLJ(i).R(MyN) = 0
            Next i

            'Set up RHe on the Left side
            For i = MyW.iSur(MyN) To MyW.Nd
                ' EL above ZW is treated as above water. The three tests exclude each other, so
                ' each node from iSur to Nd gets exactly one assignment.
                If MyW.EL(i) > ZW Then 'for springs above GWT
                    MyW.SpLI(i).R(MyN) = FR
                    MyW.SpLJ(i).R(MyN) = FR
                End If
                If MyW.EL(i) = ZW Then 'for springs at GWT
                    MyW.SpLI(i).R(MyN) = FR
                    MyW.SpLJ(i).R(MyN) = FRw
                End If
                If MyW.EL(i) < ZW Then 'for springs BELOW GWT
                    MyW.SpLI(i).R(MyN) = FRw
                    MyW.SpLJ(i).R(MyN) = FRw
                End If
            Next i

            'Set no R-Earth for top and bottom sp springs
            i = MyW.iSur(MyN)
            MyW.SpLI(i).R(MyN) = 0
            i = MyW.Nd
            MyW.SpLJ(i).R(MyN) = 0
        Else
            ' The right side takes the water level from Zexc instead of Z.
            ZW = GWT.Zexc(MyN)
            For i = 0 To MyW.iSur(MyN)
                MyW.SpRI(i).R(MyN) = 0 'Driving only below excavation
                MyW.SpRJ(i).R(MyN) = 0
            Next i

            'Set up RHe on the Right side
            For i = MyW.iSur(MyN) To MyW.Nd
                If MyW.EL(i) > ZW Then 'for springs above GWT
                    MyW.SpRI(i).R(MyN) = FR
                    MyW.SpRJ(i).R(MyN) = FR
                End If
                If MyW.EL(i) = ZW Then 'for springs at GWT
                    MyW.SpRI(i).R(MyN) = FR
                    MyW.SpRJ(i).R(MyN) = FRw
                End If
                If MyW.EL(i) < ZW Then 'for springs BELOW GWT
                    MyW.SpRI(i).R(MyN) = FRw
                    MyW.SpRJ(i).R(MyN) = FRw
                End If
            Next i

            'Set no R-Earth for top and bottom sp springs
            i = MyW.iSur(MyN)
            ' Same end treatment as on the left side.
            MyW.SpRI(i).R(MyN) = 0
            i = MyW.Nd
            MyW.SpRJ(i).R(MyN) = 0
        End If
    End Sub

    Public Sub Drive_Ka_BelowSubgrade(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef MyW As Wall)
        Dim i As Integer
        Dim tmp_Sa As Double

        If DR_Side = -1 Then
            'Left side
            tmp_Sa = MyW.SpLI(MyW.iExc(MyN)).R(MyN)
            For i = MyW.iExc(MyN) To MyW.Nd
                MyW.SpLI(i).R(MyN) = MyW.SpLI(i).Sa(MyN)
                MyW.SpLJ(i).R(MyN) = MyW.SpLJ(i).Sa(MyN)
            Next i
            MyW.SpLI(MyW.iExc(MyN)).R(MyN) = tmp_Sa
            ' Clearing the J spring at Nd matches the bottom-end treatment in Drive_TwoStep.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0
        Else
            'Right side
            tmp_Sa = MyW.SpRI(MyW.iExc(MyN)).R(MyN)
            ' The right side repeats the same steps on SpRI/SpRJ; any DR_Side other than -1 lands
            ' here.
            For i = MyW.iExc(MyN) To MyW.Nd
                MyW.SpRI(i).R(MyN) = MyW.SpRI(i).Sa(MyN)
                MyW.SpRJ(i).R(MyN) = MyW.SpRJ(i).Sa(MyN)
            Next i
            MyW.SpRI(MyW.iExc(MyN)).R(MyN) = tmp_Sa
            MyW.SpRJ(MyW.Nd).R(MyN) = 0
        End If
    End Sub
End Module
