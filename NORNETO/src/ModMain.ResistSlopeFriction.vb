Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports CombinationBuild.MODbridgeCombinations
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Xml.XPath
Imports DevExpress.XtraReports.UI
Imports DEEPEX_AUX
Imports MetaDataFE_AUX


Partial Module ModMain


#Region "CA 7.4 to 7.6"

    ''' <summary>
    ''' Computes passive pressure for every active spring on one side of the wall for stage MyN,
    ''' accounting for surface slope ALPHArad and wall friction. DR_Side 1 handles the left springs
    ''' (SpLI and SpLJ, with BL and SvL), and -1 handles the right springs. The result is written
    ''' into Sp and R of each spring, and a sample calculation per soil layer is appended to
    ''' tempECHO.
    ''' </summary>
    Public Sub Resist_Kp_Alpha_DFR(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef DR_Side As Integer, ByRef ALPHArad As Double, ByRef EQ_No As Integer, ByVal SetBtoVertical As Boolean, ByVal GetToHorizontal As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode)
        'This subroutine will calculate the Kp coefficient accounting for a surface angle ALPHArad and wall friction DFR.
        'This equation (actully "equations") are built for a ALPHA positive about a horizontal line at the base of the wall as the equation supports only a clockwise looking at the R.S. definition 
        'of surface angle (and the subroutine assumes ALPHA is in the correct clockwise R.S. positive orienation. If the method was changed to the counterclockwise (Desing codes) orientation, you
        'must simply add PI to ALPHA, then the equation will work correctly. If a clockwise ALPHA of 270 degrees is considered in the Deep 2009 code, this will become a counter-clockwise of 90
        'degress and can be considered in the method here. We are not simply sutracting PI to ALPHA as this sometimes gives a negative result.

        'The wedge analysis always uses the earth pressure squared equations for both Ka or Kp, but this should only be considered approximate
        '32 deg FR, DFR of 12 deg, KA.S =  .2147 & KA.H= .2256
        '32 deg FR, DFR of 12 deg, KP.S = 3.0624 & KP.H = 2.9044
        'The DLL supports the Lancellota now.

        Dim delta As Double
        Dim Kp As Double
        Dim J As Integer
        Dim Fr As Double, R As Double, Sa As Double
        Dim FactorForSeismic_FOS As Double
        Dim dF As Double, BetaW As Double
        Dim ArgS As String
        Dim Kp_Lessen As Double = 1
        ' These stay zero unless the stage uses EQ, so non-seismic runs pass zero acceleration to
        ' Coulomb and Lancellota. The seismic echo lines are also skipped in that case.
        Dim ax As Double, az As Double
        Dim LastSoilIndex As Integer = -1

        'We need to adjust Kp to the horizontal.

        'This got complicated because we are considering dynamics (seismic pore press, FEQ accel direction and possible FI applied surface affects in leu of the backpressure earth pressure.
        'The next several lines is so the earth pressure part coming back in will display correctly in the DEEP_09 echo.

        If MyST.EQ_Use Then
            'For now We will simply allow the dipping of the EQ accelation ang ax from vertical to cause the pushing over in one direction. 
            ' Currently the KP EQUATION WITH ANGLE DOES NOT ALLOW FOR EQ SIN/COS, so we need to reflect into the Kp to allow the correct sense of the EQ

            az = -MyST.EQ_ay
            ' The horizontal acceleration changes sign with DR_Side, so the same stage
            ' acceleration pushes toward the wall on either side. Both components are negated and
            ' scaled by the factor of the first code entry only. Example: EQ_ax = 0.2, DR_Side =
            ' -1 and F_EQ = 0.5 give ax = -0.2 x -1 x 0.5 = 0.1.
            ax = -MyST.EQ_ax * DR_Side
            ax *= tempUserCode.S(0).F_EQ
            az *= tempUserCode.S(0).F_EQ
        End If

        If DR_Side = 1 Then

            ' Runs from node 0 through Nd inclusive, so every per-node array needs Nd + 1 entries.
            For J = 0 To MyW.Nd
                BetaW = MyW.BL(J)
                delta = 1.0#
                ' Forcing 90 degrees replaces the wall inclination for Coulomb only, since the
                ' other methods never receive BetaW.
                If SetBtoVertical Then BetaW = PI / 2.0#
                If GetToHorizontal Then delta = Sin(BetaW)

                'LEFT SIDE------------------------------------------
                If MyW.SpLI(J).IsActive(MyN) Then 'SoilIndexUsed

                    Fr = MyW.SpLI(J).Fr(MyN)
                    R = MyW.SpLI(J).R(MyN)
                    Sa = MyW.SpLI(J).Sa(MyN)


                    ' When UseWallFRP is set and DFrictionType is not 0, 1 or 2, dF keeps the
                    ' value from the previous spring, or 0 on the first.
                    If MyST.UseWallFRP Then
                        'use the continuous wall friction check. See Coulomb and Rankine, either on
                        '       the BS or the PY surfaces.
                        Select Case MyW.DFrictionType
                            Case 0 'design code No wall friction
                                dF = 0.0#
                            Case 1 'design code static wall friction (expressed as Percent of the soils
                                '           used, or percent of the respective surface being checked.  This is
                                '           currently used for the RT and CB sliding sections.
                                dF = MyW.DFRP * Fr / 100.0#
                            Case 2 'design code static wall friction (expressed as an angle
                                '           used, or either on the BS or the PY surfaces depending
                                '           on what is being checked.
                                dF = MyW.DFR * PI / 180.0#
                        End Select

                        delta = Sin(BetaW - dF) ' ALPHA= -ALPHA, so sign changes
                    Else
                        dF = 0.0#

                    End If
                    ' Only Coulomb receives the wall angle BetaW. Only Coulomb and Lancellota
                    ' receive ax and az, so method 1 carries no seismic effect, and the echo says
                    ' so. An EQ_No outside 0 to 2 leaves Kp from the previous spring, or 0 on the
                    ' first.
                    Select Case EQ_No
                        Case 0
                            Kp = Coulomb_Kp(MyW.SpLI(J).Fr(MyN), ALPHArad, BetaW, dF, True, GetToHorizontal, ax, az)
                        Case 1
                            If MyST.Resist_CaquotEquation Then
                                Kp = Caquot_Kp(MyW.SpLI(J).Fr(MyN), dF, ALPHArad, True, GetToHorizontal)
                            Else
                                Kp = Kp_ButteeTable(ALPHArad, dF, MyW.SpLI(J).Fr(MyN), True, GetToHorizontal)
                            End If
                        Case 2
                            'approximate answer based on lancelotta's general solution.
                            Kp = Lancellota_Kp(MyW.SpLI(J).Fr(MyN), ALPHArad, dF, True, GetToHorizontal, ax, az)
                    End Select
                    FactorForSeismic_FOS = 1.0#

                    ' With zero soil friction and a sloping surface, Kp is replaced by the
                    ' wedge-area ratio for 45 degrees. This overrides whichever method EQ_No
                    ' picked, so any seismic reduction from Coulomb or Lancellota is dropped. The
                    ' echo below warns about this whenever ax or az is nonzero.
                    If MyW.SpLI(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                        FactorForSeismic_FOS = TriangleAreaRatioWithBhorizontal(PI / 4.0, ALPHArad) '.7853981633974483
                        Kp = FactorForSeismic_FOS

                    End If



                    ' Passive pressure = Kp x sv' + 2 c sqrt(Kp), floored at zero. Example: Kp =
                    ' 3.0, sv' = 50, c = 10 gives 150 + 20 x 1.732 = 184.64. Kp is the horizontal
                    ' value when GetToHorizontal is set, because that flag is passed to every
                    ' method.
                    R = Max(MyW.SvL(J, MyN) * Kp + 2.0# * MyW.SpLI(J).c(MyN) * System.Math.Sqrt(Kp), 0.0#)

                    'means we are working with a new soil layer or the last run of one.
                    If MyW.SpLI(J).SoilIndex <> LastSoilIndex Or J = MyW.Nd Then
                        tempECHO = tempECHO & MySpaceS & "* Sample resisting pressure calculations Elevation: " & CStr(Round(MyW.EL(J), 3)) & MODprojectInfo.GeneralInfo.UnitL & VB.vbNewLine
                        ' Fr, ALPHArad and dF are held in radians and converted to degrees only
                        ' for the report.
                        tempECHO = tempECHO & MySpaceS & "*     Soil: " & Soils(MyW.SpLI(J).SoilIndex).Name & ", Soil Friction= " & CStr(Round(MyW.SpLI(J).Fr(MyN) * 180.0# / PI, 2)) & "deg, Surface angle= " & CStr(Round(ALPHArad * 180 / PI, 2)) & "deg, wall friction DFR= " & CStr(Round(dF * 180.0# / PI, 2)) & "deg" & VB.vbNewLine
                        If ax <> 0.0# Or az <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Seismic Ax= " & CStr(Round(ax, 3)) & "g, Az= " & CStr(Round(az, 3)) & "g" & VB.vbNewLine
                        End If
                        ' ArgS is only set here, so when GetToHorizontal is false the label has no
                        ' suffix.
                        If GetToHorizontal Then ArgS = ".Horizontal"

                        If MyW.SpLI(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Approximate solution: Soil likely a clay, with surface angle Kp = wedge area 45 degrees/ theoretical wedge area zero degrees => Kp= " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            ' Lancellota (case 2) takes ax and az, so only the other methods get
                            ' this warning.
                            If Not (ax = 0.0# And az = 0.0#) Then
                                tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                            End If

                        Else
                            Select Case EQ_No
                                Case 0
                                    tempECHO = tempECHO & MySpaceS & "*     Coulomb method: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                Case 1
                                    If MyST.Resist_CaquotEquation Then
                                        tempECHO = tempECHO & MySpaceS & "*     Caquot-Kerisel equation: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    Else
                                        tempECHO = tempECHO & MySpaceS & "*     Buttee table interpolate (Caquot-Kerisel) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    End If
                                    If Not (ax = 0.0# And az = 0.0#) Then
                                        tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                                    End If
                                Case 2
                                    tempECHO = tempECHO & MySpaceS & "*     Lancellota equation (includes seismic) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            End Select
                        End If
                        ' The printed value uses the square root of Kp, matching R above.
                        tempECHO = tempECHO & MySpaceS & "*  sh.passive = kP.hor x sv' + 2 x c' (kP.hor)^2 = " & CStr(Round(Kp, 3)) & " x " & CStr(Round(MyW.SvL(J, MyN), 3)) & " + 2 x " & CStr(Round(MyW.SpLI(J).c(MyN), 3)) & " x (" & CStr(Round(Kp, 3)) & ")^0.5 = " & CStr(Round(R, 3)) & " " & MODprojectInfo.GeneralInfo.UnitS & VB.vbNewLine
                        tempECHO = tempECHO & VB.vbNewLine


                        LastSoilIndex = MyW.SpLI(J).SoilIndex
                    End If

                    ' Sp and R both receive the clamped passive pressure for stage MyN.
                    MyW.SpLI(J).Sp(MyN) = R
                    MyW.SpLI(J).R(MyN) = R
                End If

                'Shear resisting push in the other resisting springs with wall friction.
                'LEFT SIDE------------------------------------------
                If MyW.SpLJ(J).IsActive(MyN) Then 'SoilIndexUsed

                    Fr = MyW.SpLJ(J).Fr(MyN)
                    R = MyW.SpLJ(J).R(MyN)
                    Sa = MyW.SpLJ(J).Sa(MyN)


                    If MyST.UseWallFRP Then
                        'use the continuous wall friction check. See Coulomb and Rankine, either on
                        '       the BS or the PY surfaces.
                        Select Case MyW.DFrictionType
                            Case 0 'design code No wall friction
                                dF = 0.0#
                            Case 1 'design code static wall friction (expressed as Percent of the soils
                                '           used, or percent of the respective surface being checked.  This is
                                '           currently used for the RT and CB sliding sections.
                                dF = MyW.DFRP * Fr / 100.0#
                            Case 2 'design code static wall friction (expressed as an angle
                                '           used, or either on the BS or the PY surfaces depending
                                '           on what is being checked.
                                dF = MyW.DFR * PI / 180.0#
                        End Select

                    Else

                        dF = 0.0#

                    End If
                    Select Case EQ_No
                        Case 0
                            Kp = Coulomb_Kp(MyW.SpLJ(J).Fr(MyN), ALPHArad, BetaW, dF, True, GetToHorizontal, ax, az)
                        Case 1
                            If MyST.Resist_CaquotEquation Then
                                Kp = Caquot_Kp(MyW.SpLJ(J).Fr(MyN), dF, ALPHArad, True, GetToHorizontal)
                            Else
                                Kp = Kp_ButteeTable(ALPHArad, dF, MyW.SpLJ(J).Fr(MyN), True, GetToHorizontal)
                            End If
                        Case 2
                            'approximate answer based on lancelotta's general solution.
                            Kp = Lancellota_Kp(MyW.SpLJ(J).Fr(MyN), ALPHArad, dF, True, GetToHorizontal, ax, az)
                    End Select
                    FactorForSeismic_FOS = 1.0#
                    If MyW.SpLJ(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                        FactorForSeismic_FOS = TriangleAreaRatioWithBhorizontal(PI / 4.0, ALPHArad) '.7853981633974483
                        Kp = FactorForSeismic_FOS

                    End If


                    R = Max(MyW.SvL(J, MyN) * Kp + 2.0# * MyW.SpLJ(J).c(MyN) * System.Math.Sqrt(Kp), 0.0#)

                    'means we are working with a new soil layer.
                    If MyW.SpLJ(J).SoilIndex <> LastSoilIndex Then
                        tempECHO = tempECHO & MySpaceS & "* Sample resisting pressure calculations Elevation: " & CStr(Round(MyW.EL(J), 3)) & MODprojectInfo.GeneralInfo.UnitL & VB.vbNewLine
                        tempECHO = tempECHO & MySpaceS & "*     Soil: " & Soils(MyW.SpLJ(J).SoilIndex).Name & ", Soil Friction= " & CStr(Round(MyW.SpLJ(J).Fr(MyN) * 180.0# / PI, 2)) & "deg, Surface angle= " & CStr(Round(ALPHArad * 180 / PI, 2)) & "deg, wall friction DFR= " & CStr(Round(dF * 180.0# / PI, 2)) & "deg" & VB.vbNewLine
                        If ax <> 0.0# Or az <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Seismic Ax= " & CStr(Round(ax, 3)) & "g, Az= " & CStr(Round(az, 3)) & "g" & VB.vbNewLine
                        End If
                        If GetToHorizontal Then ArgS = ".Horizontal"

                        If MyW.SpLJ(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Approximate solution: Soil likely a clay, with surface angle Kp = wedge area 45 degrees/ theoretical wedge area zero degrees => Kp= " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            If Not (ax = 0.0# And az = 0.0#) Then
                                tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                            End If


                        Else
                            Select Case EQ_No
                                Case 0
                                    tempECHO = tempECHO & MySpaceS & "*     Coulomb method: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                Case 1
                                    If MyST.Resist_CaquotEquation Then
                                        tempECHO = tempECHO & MySpaceS & "*     Caquot-Kerisel equation: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    Else
                                        tempECHO = tempECHO & MySpaceS & "*     Buttee table interpolate (Caquot-Kerisel) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    End If
                                    If Not (ax = 0.0# And az = 0.0#) Then
                                        tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                                    End If
                                Case 2
                                    tempECHO = tempECHO & MySpaceS & "*     Lancellota equation (includes seismic) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            End Select
                        End If
                        tempECHO = tempECHO & MySpaceS & "*  sh.passive = kP.hor x sv' + 2 x c' (kP.hor)^2 = " & CStr(Round(Kp, 3)) & " x " & CStr(Round(MyW.SvL(J, MyN), 3)) & " + 2 x " & CStr(Round(MyW.SpLJ(J).c(MyN), 3)) & " x (" & CStr(Round(Kp, 3)) & ")^0.5 = " & CStr(Round(R, 3)) & " " & MODprojectInfo.GeneralInfo.UnitS & VB.vbNewLine
                        tempECHO = tempECHO & VB.vbNewLine
                        LastSoilIndex = MyW.SpLJ(J).SoilIndex
                    End If

                    MyW.SpLJ(J).Sp(MyN) = R
                    MyW.SpLJ(J).R(MyN) = R
                End If

            Next J
            MyW.SpLJ(MyW.Nd).R(MyN) = 0.0# 'at toe of shaft
        End If

        ' Mirror of the left side, using BR, SvR and the right springs. A DR_Side other than 1 or
        ' -1 changes nothing and appends no echo.
        If DR_Side = -1 Then

            For J = 0 To MyW.Nd
                BetaW = MyW.BR(J)
                delta = 1.0#
                If SetBtoVertical Then BetaW = PI / 2.0#
                If GetToHorizontal Then delta = Sin(BetaW)

                'RIGHT SIDE------------------------------------------
                If MyW.SpRI(J).IsActive(MyN) Then 'SoilIndexUsed

                    Fr = MyW.SpRI(J).Fr(MyN)
                    R = MyW.SpRI(J).R(MyN)
                    Sa = MyW.SpRI(J).Sa(MyN)


                    If MyST.UseWallFRP Then
                        'use the continuous wall friction check. See Coulomb and Rankine, either on
                        '       the BS or the PY surfaces.
                        Select Case MyW.DFrictionType
                            Case 0 'design code No wall friction
                                dF = 0.0#
                            Case 1 'design code static wall friction (expressed as Percent of the soils
                                '           used, or percent of the respective surface being checked.  This is
                                '           currently used for the RT and CB sliding sections.
                                dF = MyW.DFRP * Fr / 100.0#
                            Case 2 'design code static wall friction (expressed as an angle
                                '           used, or either on the BS or the PY surfaces depending
                                '           on what is being checked.
                                dF = MyW.DFR * PI / 180.0#
                        End Select

                        delta = Sin(BetaW - dF) ' ALPHA= -ALPHA, so sign changes
                    Else
                        dF = 0.0#

                    End If

                    Select Case EQ_No
                        Case 0
                            Kp = Coulomb_Kp(MyW.SpRI(J).Fr(MyN), ALPHArad, BetaW, dF, True, GetToHorizontal, ax, az)
                        Case 1
                            If MyST.Resist_CaquotEquation Then
                                Kp = Caquot_Kp(MyW.SpRI(J).Fr(MyN), dF, ALPHArad, True, GetToHorizontal)
                            Else
                                Kp = Kp_ButteeTable(ALPHArad, dF, MyW.SpRI(J).Fr(MyN), True, GetToHorizontal)
                            End If
                        Case 2
                            'approximate answer based on lancelotta's general solution.
                            Kp = Lancellota_Kp(MyW.SpRI(J).Fr(MyN), ALPHArad, dF, True, GetToHorizontal, ax, az)
                    End Select
                    FactorForSeismic_FOS = 1.0#
                    ' Same zero-friction override as on the left side; it discards any seismic
                    ' effect from the method chosen.
                    If MyW.SpRI(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                        FactorForSeismic_FOS = TriangleAreaRatioWithBhorizontal(PI / 4.0, ALPHArad)
                        Kp = FactorForSeismic_FOS

                    End If


                    R = Max(MyW.SvR(J, MyN) * Kp + 2.0# * MyW.SpRI(J).c(MyN) * System.Math.Sqrt(Kp), 0.0#)

                    'means we are working with a new soil layer or the last run of one.
                    If MyW.SpRI(J).SoilIndex <> LastSoilIndex Or J = MyW.Nd Then
                        tempECHO = tempECHO & MySpaceS & "* Sample resisting pressure calculations Elevation: " & CStr(Round(MyW.EL(J), 3)) & MODprojectInfo.GeneralInfo.UnitL & VB.vbNewLine
                        tempECHO = tempECHO & MySpaceS & "*     Soil: " & Soils(MyW.SpRI(J).SoilIndex).Name & ", Soil Friction= " & CStr(Round(MyW.SpRI(J).Fr(MyN) * 180.0# / PI, 2)) & "deg, Surface angle= " & CStr(Round(ALPHArad * 180 / PI, 2)) & "deg, wall friction DFR= " & CStr(Round(dF * 180.0# / PI, 2)) & "deg" & VB.vbNewLine
                        If ax <> 0.0# Or az <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Seismic Ax= " & CStr(Round(ax, 3)) & "g, Az= " & CStr(Round(az, 3)) & "g" & VB.vbNewLine
                        End If
                        If GetToHorizontal Then ArgS = ".Horizontal"

                        If MyW.SpRI(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Approximate solution: Soil likely a clay, with surface angle Kp = wedge area 45 degrees/ theoretical wedge area zero degrees => Kp= " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            If Not (ax = 0.0# And az = 0.0#) Then
                                tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                            End If

                        Else
                            Select Case EQ_No
                                Case 0
                                    tempECHO = tempECHO & MySpaceS & "*     Coulomb method: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                Case 1
                                    If MyST.Resist_CaquotEquation Then
                                        tempECHO = tempECHO & MySpaceS & "*     Caquot-Kerisel equation: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    Else
                                        tempECHO = tempECHO & MySpaceS & "*     Buttee table interpolate (Caquot-Kerisel) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    End If
                                    If Not (ax = 0.0# And az = 0.0#) Then
                                        tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                                    End If
                                Case 2
                                    tempECHO = tempECHO & MySpaceS & "*     Lancellota equation (includes seismic) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            End Select
                        End If
                        tempECHO = tempECHO & MySpaceS & "*  sh.passive = kP.hor x sv' + 2 x c' (kP.hor)^2 = " & CStr(Round(Kp, 3)) & " x " & CStr(Round(MyW.SvR(J, MyN), 3)) & " + 2 x " & CStr(Round(MyW.SpRI(J).c(MyN), 3)) & " x (" & CStr(Round(Kp, 3)) & ")^0.5 = " & CStr(Round(R, 3)) & " " & MODprojectInfo.GeneralInfo.UnitS & VB.vbNewLine
                        tempECHO = tempECHO & VB.vbNewLine


                        LastSoilIndex = MyW.SpRI(J).SoilIndex
                    End If

                    MyW.SpRI(J).Sp(MyN) = R
                    MyW.SpRI(J).R(MyN) = R
                End If

                'Shear resisting push in the other resisting springs with wall friction.
                'RIGHT SIDE------------------------------------------
                If MyW.SpRJ(J).IsActive(MyN) Then 'SoilIndexUsed

                    Fr = MyW.SpRJ(J).Fr(MyN)
                    R = MyW.SpRJ(J).R(MyN)
                    Sa = MyW.SpRJ(J).Sa(MyN)


                    If MyST.UseWallFRP Then
                        'use the continuous wall friction check. See Coulomb and Rankine, either on
                        '       the BS or the PY surfaces.
                        Select Case MyW.DFrictionType
                            Case 0 'design code No wall friction
                                dF = 0.0#
                            Case 1 'design code static wall friction (expressed as Percent of the soils
                                '           used, or percent of the respective surface being checked.  This is
                                '           currently used for the RT and CB sliding sections.
                                dF = MyW.DFRP * Fr / 100.0#
                            Case 2 'design code static wall friction (expressed as an angle
                                '           used, or either on the BS or the PY surfaces depending
                                '           on what is being checked.
                                dF = MyW.DFR * PI / 180.0#
                        End Select

                        delta = Sin(BetaW - dF) ' ALPHA= -ALPHA, so sign changes
                    Else
                        dF = 0.0#

                    End If

                    Select Case EQ_No
                        Case 0
                            Kp = Coulomb_Kp(MyW.SpRJ(J).Fr(MyN), ALPHArad, BetaW, dF, True, GetToHorizontal, ax, az)
                        Case 1
                            If MyST.Resist_CaquotEquation Then
                                Kp = Caquot_Kp(MyW.SpRJ(J).Fr(MyN), dF, ALPHArad, True, GetToHorizontal)
                            Else
                                Kp = Kp_ButteeTable(ALPHArad, dF, MyW.SpRJ(J).Fr(MyN), True, GetToHorizontal)
                            End If
                        Case 2
                            'approximate answer based on lancelotta's general solution.
                            Kp = Lancellota_Kp(MyW.SpRJ(J).Fr(MyN), ALPHArad, dF, True, GetToHorizontal, ax, az)
                    End Select
                    FactorForSeismic_FOS = 1.0#
                    If MyW.SpRJ(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                        FactorForSeismic_FOS = TriangleAreaRatioWithBhorizontal(PI / 4.0, ALPHArad)
                        Kp = FactorForSeismic_FOS

                    End If


                    R = Max(MyW.SvR(J, MyN) * Kp + 2.0# * MyW.SpRJ(J).c(MyN) * System.Math.Sqrt(Kp), 0.0#)

                    'means we are working with a new soil layer.
                    If MyW.SpRJ(J).SoilIndex <> LastSoilIndex Then
                        tempECHO = tempECHO & MySpaceS & "* Sample resisting pressure calculations Elevation: " & CStr(Round(MyW.EL(J), 3)) & MODprojectInfo.GeneralInfo.UnitL & VB.vbNewLine
                        tempECHO = tempECHO & MySpaceS & "*     Soil: " & Soils(MyW.SpRJ(J).SoilIndex).Name & ", Soil Friction= " & CStr(Round(MyW.SpRJ(J).Fr(MyN) * 180.0# / PI, 2)) & "deg, Surface angle= " & CStr(Round(ALPHArad * 180 / PI, 2)) & "deg, wall friction DFR= " & CStr(Round(dF * 180.0# / PI, 2)) & "deg" & VB.vbNewLine
                        If ax <> 0.0# Or az <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Seismic Ax= " & CStr(Round(ax, 3)) & "g, Az= " & CStr(Round(az, 3)) & "g" & VB.vbNewLine
                        End If
                        If GetToHorizontal Then ArgS = ".Horizontal"

                        If MyW.SpRJ(J).Fr(MyN) = 0.0# And ALPHArad <> 0.0# Then
                            tempECHO = tempECHO & MySpaceS & "*     Approximate solution: Soil likely a clay, with surface angle Kp = wedge area 45 degrees/ theoretical wedge area zero degrees => Kp= " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            If Not (ax = 0.0# And az = 0.0#) Then
                                tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                            End If


                        Else
                            Select Case EQ_No
                                Case 0
                                    tempECHO = tempECHO & MySpaceS & "*     Coulomb method: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                Case 1
                                    If MyST.Resist_CaquotEquation Then
                                        tempECHO = tempECHO & MySpaceS & "*     Caquot-Kerisel equation: Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    Else
                                        tempECHO = tempECHO & MySpaceS & "*     Buttee table interpolate (Caquot-Kerisel) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                                    End If
                                    If Not (ax = 0.0# And az = 0.0#) Then
                                        tempECHO = tempECHO & MySpaceS & "*     IMPORTANT: EQUATION DOES NOT INCLUDE REDUCTION FOR SEISMIC EFFECTS." & VB.vbNewLine
                                    End If
                                Case 2
                                    tempECHO = tempECHO & MySpaceS & "*     Lancellota equation (includes seismic) Kp" & ArgS & " = " & CStr(Round(Kp, 3)) & VB.vbNewLine
                            End Select
                        End If
                        tempECHO = tempECHO & MySpaceS & "*  sh.passive = kP.hor x sv' + 2 x c' (kP.hor)^2 = " & CStr(Round(Kp, 3)) & " x " & CStr(Round(MyW.SvR(J, MyN), 3)) & " + 2 x " & CStr(Round(MyW.SpRJ(J).c(MyN), 3)) & " x (" & CStr(Round(Kp, 3)) & ")^0.5 = " & CStr(Round(R, 3)) & " " & MODprojectInfo.GeneralInfo.UnitS & VB.vbNewLine
                        tempECHO = tempECHO & VB.vbNewLine
                        LastSoilIndex = MyW.SpRJ(J).SoilIndex
                    End If

                    MyW.SpRJ(J).Sp(MyN) = R
                    MyW.SpRJ(J).R(MyN) = R
                End If

            Next J
            ' Only the R of the right J spring at the toe node is cleared; Sp keeps its value.
            MyW.SpRJ(MyW.Nd).R(MyN) = 0.0# 'at toe of shaft

        End If

    End Sub


#End Region


End Module
